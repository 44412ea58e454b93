Option Explicit On

Imports System.Data.Common
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Reflection
Imports System.Collections.Generic

<ComClass(), ComVisible(True)>
Partial Public Class clsDataSQLTools

    ''' <summary>
    ''' System.Data.OleDb
    ''' </summary>
    ''' <remarks></remarks>
    Public Const conPvdrFactName_Dft As String = "System.Data.OleDb" 'benutze default für MS-Action

    ''' <summary>
    ''' System.Data.OleDb
    ''' </summary>
    ''' <remarks></remarks>
    Public Const conPvdrFactName_OleDB As String = "System.Data.OleDb"

    ''' <summary>
    ''' System.Data.SqlClient
    ''' </summary>
    ''' <remarks></remarks>
    Public Const conPvdrFactName_SqlClient As String = "System.Data.SqlClient"

    ''' <summary>
    ''' System.Data.Odbc
    ''' </summary>
    ''' <remarks></remarks>
    Public Const conPvdrFactName_ODBC As String = "System.Data.Odbc"

    ''' <summary>
    ''' System.Data.OracleClient
    ''' </summary>
    ''' <remarks></remarks>
    Public Const conPvdrFacName_Oracle As String = "System.Data.OracleClient"


    ''' <summary>
    ''' name from extended property of a DataColumn to store a expression to reset a field to a foreign value. 
    ''' Possible Values are: 
    ''' =.\columnName (allways in, maybe dep on value of first parameter)
    ''' =&lt;fixValue>
    '''  you can also set several fields with this column with that syntax: 
    '''  =[colNameX]=&lt;fixValue>; [colNameY]=&lt;fixValue>; [colNameZ]=&lt;fixValue>
    '''  thereby the column, that contains this expression is also set to &lt;fixValue>. 
    ''' e.g. "=5", ".\LKZ"
    ''' </summary>
    ''' <remarks></remarks>
    Public Const conDBColumnDftValExprDataColumnExtendedPropName As String = "DBColumnDftValExpr"

    ''' <summary>
    ''' Parameter in DbCommand, wenn Criteria auf Primary-Key-Field erzeugt werden. 
    ''' mit dem DataParameter.Value als Primary-Key-Value kann der Text dann gleich 
    ''' als Schreibweise zur Kombination mit User-Kriterien genutzt werden.
    ''' </summary>
    ''' <remarks></remarks>
    Public Const conPrimKeyValParamName As String = "@PrimKeyFldCritVal"


    ''' <summary>
    ''' Shared ADO.NET helpers map a DBSysEnum value to a provider factory, create connections and
    ''' connection strings, run scalar lookups, counts, value lists and action queries, and turn
    ''' values into SQL literal text. Instance methods marked ComVisible(True) wrap the shared ones
    ''' for COM callers and hand connections over inside clsCOMcnn. Every query helper brackets its
    ''' command with OpenCnn and CloseCnnIfOpenedBefore, passing the CnnOpenRetEnum from the first
    ''' call to the second, so a connection the caller had already opened stays open afterwards.
    ''' Many helpers catch exceptions, report them, and return a sentinel such as -1, Nothing or
    ''' "$ERROR$" instead of throwing. CreateCnn here picks the connection class from intDBSysID,
    ''' fills it with a string from BuildConnetionString, and returns it unopened.
    ''' </summary>
    <ComVisible(False)>
    Public Shared Function CreateCnn(intDBSysID As DBSysEnum, _
                                     strServerName As String, _
                                     strDBNameOrPath As String, _
                                     strUsrName As String, strUsrPwd As String, _
                                     Optional blnTrustedConnection As Boolean = False, _
                                     Optional strProviderName As String = "$UseDft$", _
                                     Optional intPort As Integer = 0) As DbConnection

        Dim cnn As DbConnection
        Dim strCnnStr As String
        Dim PvdrFact As DbProviderFactory = Nothing

        ' Only intDBSysID decides the connection class (SqlConnection for MSSQLServer,
        ' OleDbConnection for MSAccess); strProviderName changes only the text of the string.
        ' Other systems throw NotImplementedException from GetPvdrFactNameOnDBSysID, and this
        ' method does not catch it.
        cnn = GetCnnObjOnDBSysID(intDBSysID, PvdrFact)
        strCnnStr = ""
        ' For example, MSSQLServer with server "db1", database "Sales" and blnTrustedConnection
        ' True yields "Server=db1;Database=Sales;Trusted_Connection=True;". If building fails, the
        ' text "$ERROR$" is what gets assigned below.
        strCnnStr = BuildConnetionString(intDBSysID, _
                                         strServerName, strDBNameOrPath, strUsrName, strUsrPwd, _
                                         blnTrustedConnection:=blnTrustedConnection, _
                                         strProviderName:=strProviderName, _
                                         intPort:=intPort)
        cnn.ConnectionString = strCnnStr
        CreateCnn = cnn
    End Function


    <ComVisible(True)>
    Public Function CreateCnnCOM(intDBSysID As DBSysEnum, _
                                  strServerName As String, _
                                  strDBNameOrPath As String, _
                                  strUsrName As String, strUsrPwd As String, _
                                  Optional blnTrustedConnection As Boolean = False, _
                                  Optional strProviderName As String = "$UseDft$", _
                                  Optional intPort As Integer = 0) As clsCOMcnn

        ' A new clsCOMcnn is created first so the DbConnection, which is not COM-visible itself,
        ' can be handed to COM callers inside it.
        CreateCnnCOM = New clsCOMcnn
        CreateCnnCOM.Cnn = CreateCnn(intDBSysID, _
                                     strServerName, strDBNameOrPath, strUsrName, strUsrPwd, _
                                     blnTrustedConnection, strProviderName, intPort)

    End Function
    ''' <summary>
    ''' provider factory is cevered in connection. strProviderName must therefore not be submitted.
    ''' </summary>
    ''' <param name="intDBSysID"></param>
    ''' <param name="cnnStr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <ComVisible(False)>
    Public Shared Function CreateCnn(intDBSysID As DBSysEnum, cnnStr As String) As DbConnection

        ' The connection string is applied exactly as given. Because the DB system still chooses
        ' the class, cnnStr must use the keywords that provider accepts; for example, SqlClient
        ' rejects a Provider= entry.
        Dim cnn As DbConnection
        Dim PvdrFact As DbProviderFactory = Nothing

        cnn = GetCnnObjOnDBSysID(intDBSysID, PvdrFact)
        cnn.ConnectionString = cnnStr
        CreateCnn = cnn
    End Function

    ''' <summary>
    ''' COM counterpart of the string-based CreateCnn. It is an instance method because COM clients
    ''' call it on a clsDataSQLTools object.
    ''' </summary>
    <ComVisible(True)>
    Function CreateCnnCOM2(intDBSysID As DBSysEnum, cnnStr As String) As clsCOMcnn

        CreateCnnCOM2 = New clsCOMcnn
        CreateCnnCOM2.Cnn = clsDataSQLTools.CreateCnn(intDBSysID, cnnStr)
    End Function

    ''' <summary>
    ''' Resolves the invariant name, loads the factory from DbProviderFactories, and returns a new
    ''' connection with an empty connection string that has not been opened. The factory also comes
    ''' back through Ret_PvdrFact, so callers can create matching commands and parameters.
    ''' </summary>
    <ComVisible(True)>
    Public Shared Function GetCnnObjOnDBSysID(intDBSysID As DBSysEnum, _
                                              Optional ByRef Ret_PvdrFact As DbProviderFactory = Nothing) _
                                                  As DbConnection

        Dim strPvdrFactName As String

        strPvdrFactName = GetPvdrFactNameOnDBSysID(intDBSysID)
        ' DbProviderFactories.GetFactory throws if the invariant name is not registered in the
        ' running configuration.
        Ret_PvdrFact = DbProviderFactories.GetFactory(strPvdrFactName)

        GetCnnObjOnDBSysID = Ret_PvdrFact.CreateConnection
    End Function

    ''' <summary>
    ''' Same lookup as GetCnnObjOnDBSysID, but without creating a connection.
    ''' </summary>
    <ComVisible(False)>
    Public Shared Function GetPvdrFactOnDBSysID(intDBSysID As DBSysEnum) As DbProviderFactory

        Dim strPvdrFactName As String

        strPvdrFactName = GetPvdrFactNameOnDBSysID(intDBSysID)
        GetPvdrFactOnDBSysID = DbProviderFactories.GetFactory(strPvdrFactName)
    End Function

    <ComVisible(False)>
    Public Shared Function GetPvdrFactNameOnDBSysID(intDBSysID As DBSysEnum) As String
        ' Only two systems are mapped. MSAccess goes through conPvdrFactName_Dft, which holds the
        ' OleDb name. MySQL, NotDefined and anything else throw.
        Select Case intDBSysID
            Case clsDataSQLTools.DBSysEnum.MSSQLServer

                GetPvdrFactNameOnDBSysID = clsDataSQLTools.conPvdrFactName_SqlClient
            Case clsDataSQLTools.DBSysEnum.MSAccess

                GetPvdrFactNameOnDBSysID = clsDataSQLTools.conPvdrFactName_Dft
            Case Else
                Throw New NotImplementedException("das übergebene DBSystem ist nicht implementiert.")
        End Select
    End Function

    ''' <summary>
    ''' The return value tells the caller who owns the close: Opened means this call opened the
    ''' connection, and WasOpenYet means it must stay open. A Nothing connection returns
    ''' ErrorOccured without any message. A failing Open is reported through clsErrHandler and is
    ''' not rethrown.
    ''' </summary>
    <ComVisible(False), DebuggerStepThrough()>
    Public Shared Function OpenCnn(cnn As DbConnection) As CnnOpenRetEnum
        Try
            If cnn Is Nothing Then
                OpenCnn = CnnOpenRetEnum.ErrorOccured
                Exit Function
            End If

            ' Any state other than Open, including Broken, leads to an Open attempt; if that
            ' attempt throws, the result is ErrorOccured.
            If Not cnn.State = ConnectionState.Open Then
                cnn.Open()
                OpenCnn = CnnOpenRetEnum.Opened
            Else
                OpenCnn = CnnOpenRetEnum.WasOpenYet
            End If

        Catch ex As Exception
            clsErrHandler.DisplayError(ex, "")
            OpenCnn = CnnOpenRetEnum.ErrorOccured
        End Try
    End Function

    ''' <summary>
    ''' cnn is ByRef because, when it is Nothing, a new connection is created from clsPvdrFact using
    ''' intPvdrID and returned to the caller. strCnnStr is applied only to that new object; an
    ''' existing connection keeps its own string.
    ''' </summary>
    <ComVisible(False), DebuggerStepThrough()>
    Public Shared Function OpenCnn(ByRef cnn As DbConnection, intPvdrID As clsPvdrFact.PvdrFactEnum, strCnnStr As String) As CnnOpenRetEnum
        Dim PvdrFact As clsPvdrFact
        Try
            If cnn Is Nothing Then
                PvdrFact = New clsPvdrFact
                PvdrFact.SetProviderFactory(intPvdrID)
                cnn = PvdrFact.PvdrFact.CreateConnection
                cnn.ConnectionString = strCnnStr
            End If

            If Not cnn.State = ConnectionState.Open Then
                cnn.Open()
                OpenCnn = CnnOpenRetEnum.Opened
            Else
                OpenCnn = CnnOpenRetEnum.WasOpenYet
            End If

        Catch ex As Exception
            clsErrHandler.DisplayError(ex, "")
            OpenCnn = CnnOpenRetEnum.ErrorOccured
        End Try
    End Function

    ''' <summary>
    ''' Pairs with OpenCnn: only CnnOpenRetEnum.Opened, or blnAlwaysClose, leads to Close.
    ''' WasOpenYet and ErrorOccured leave the connection as it is. The result is True for a Nothing
    ''' connection too, and False only when Close throws.
    ''' </summary>
    <ComVisible(False), DebuggerStepThrough()>
    Public Shared Function CloseCnnIfOpenedBefore(cnn As DbConnection, CnnOpenRet As CnnOpenRetEnum, Optional blnAlwaysClose As Boolean = False) As Boolean
        Try
            If cnn Is Nothing Then
                CloseCnnIfOpenedBefore = True
                Exit Function
            End If

            ' For example, OpenCnn returning WasOpenYet for a form's shared connection means this
            ' call does nothing, so the caller's later commands still find the connection open.
            If CnnOpenRet = CnnOpenRetEnum.Opened OrElse blnAlwaysClose Then
                cnn.Close()
            End If

            CloseCnnIfOpenedBefore = True

        Catch ex As Exception
            clsErrHandler.DisplayError(ex, "")
            CloseCnnIfOpenedBefore = False
        End Try

    End Function

    ''' <summary>
    ''' Classifies a connection by its exact runtime type. Select Case compares Type objects for
    ''' equality, so a class derived from one of these three falls to Case Else and returns
    ''' NotImplemented.
    ''' </summary>
    <ComVisible(False), DebuggerStepThrough()>
    Shared Function GetDBSystemIDFromConnectionType(ByVal cnn As DbConnection) As DBSysEnum
        Try
            Select Case cnn.GetType
                Case GetType(SqlConnection)
                    Return DBSysEnum.MSSQLServer
                Case GetType(OleDbConnection)
                    With DirectCast(cnn, OleDbConnection)
                        ' The provider name is upper-cased, which makes the match
                        ' case-insensitive. For example, "Microsoft.ACE.OLEDB.12.0" becomes
                        ' "MICROSOFT.ACE.OLEDB.12.0", contains "MICROSOFT.ACE." and yields
                        ' MSAccess; "SQLNCLI11" yields MSSQLServer.
                        Dim strProvider As String = .Provider.ToUpper()
                        If strProvider.Contains("MICROSOFT.JET.") OrElse _
                            strProvider.Contains("MICROSOFT.ACE.") Then

                            Return DBSysEnum.MSAccess
                        ElseIf strProvider.Contains("SQLNCLI") OrElse _
                            strProvider.Contains("SQLOLEDB") Then

                            Return DBSysEnum.MSSQLServer
                        Else
                            Return DBSysEnum.NotImplemented
                        End If
                    End With
                Case GetType(OdbcConnection)
                    With DirectCast(cnn, OdbcConnection)
                        ' On a closed connection the driver is read from the Driver key of the
                        ' connection string; otherwise it is read from the open connection. A
                        ' DSN-only string has no Driver key, so the empty text matches neither
                        ' test and yields NotImplemented. For example, "{SQL Server}" contains
                        ' "SQL SERVER".
                        Dim strDriver As String = If(.State = ConnectionState.Closed, New OdbcConnectionStringBuilder(.ConnectionString).Driver, .Driver).ToUpper()
                        If strDriver.Contains("SQL SERVER") Then
                            Return DBSysEnum.MSSQLServer
                        ElseIf strDriver.Contains("MICROSOFT ACCESS") Then
                            Return DBSysEnum.MSAccess
                        Else
                            Return DBSysEnum.NotImplemented
                        End If
                    End With
                Case Else
                    Return DBSysEnum.NotImplemented
            End Select

        Catch ex As Exception
            ' NotDefined is kept apart from NotImplemented. A failure, for example a Nothing cnn
            ' throwing on GetType, is therefore distinguishable from a connection type that is
            ' simply not recognised.
            clsErrHandler.DisplayError(ex, "", clsErrHandler.ExHandlingModeEnum.DisplayMsg)
            Return DBSysEnum.NotDefined
        End Try

    End Function


    ''' <summary>
    ''' Returns the OLE DB Provider value that BuildConnetionString writes into the string. SQL
    ''' Server gets "" unless an OleDb connection is requested. The empty text suppresses the
    ''' Provider= key, which matches the SqlClient factory chosen by GetPvdrFactNameOnDBSysID.
    ''' </summary>
    <ComVisible(False)>
    Public Shared Function GetCnnProviderNameDft(dbSystem As DBSysEnum, Optional blnSqlServerAsOleDBCnn As Boolean = False) As String
        Select Case dbSystem

            Case DBSysEnum.MSAccess
                Return "Microsoft.Jet.OLEDB.4.0"

            Case DBSysEnum.MSSQLServer
                If blnSqlServerAsOleDBCnn Then
                    'sql server 2012-native-client:
                    Return "SQLNCLI11" 'sqlncli2011

                Else
                    Return "" 'maybe added later

                End If

            Case DBSysEnum.MySQL
                ' The literal "missing" is returned, not an empty string, so it would appear as
                ' "Provider=missing" if used.
                Return "missing"

            Case DBSysEnum.NotDefined
                Return "missing"

            Case Else
                Return "missing"

        End Select
    End Function

    ''' <summary>
    ''' Builds the string by concatenation for MSAccess and MSSQLServer only. Any other system shows
    ''' a message box, throws, is caught below, and returns "$ERROR$". Callers must therefore test
    ''' the result for "$ERROR$" rather than catching exceptions.
    ''' </summary>
    <ComVisible(False)>
    Public Shared Function BuildConnetionString(dbSystem As DBSysEnum, _
                                                strServerName As String, _
                                                strDBNameOrPath As String, _
                                                strUsrName As String, _
                                                strUsrPwd As String, _
                                                Optional blnTrustedConnection As Boolean = False, _
                                                Optional strProviderName As String = "", _
                                                Optional intPort As Integer = 0) As String
        Dim strRet As String = ""

        Try
            If String.IsNullOrEmpty(strServerName) Then
                'ohne Server bleibt ein relativer Access-Pfad lokal, statt Freigabe auf \\localhost:
                strServerName = If(dbSystem = DBSysEnum.MSAccess, "", "localhost")
            End If

            Select Case dbSystem
                Case DBSysEnum.MSAccess

                    ' A relative Access path is placed under the server as a UNC share. For
                    ' example, server "fs01" and "data\app.mdb" give "\\fs01\data\app.mdb". With
                    ' an empty server, Path.Combine returns the relative path unchanged. A fully
                    ' qualified path ignores the server.
                    If clsIO.PathIsFullQualifiedPath(strDBNameOrPath) = False Then
                        If Not String.IsNullOrEmpty(strServerName) AndAlso Not strServerName.StartsWith("\\") Then
                            strServerName = "\\" & strServerName
                        End If
                        strDBNameOrPath = Path.Combine(strServerName, strDBNameOrPath)
                    End If

                    ' Both "" and "$UseDft$" select the default; the second is how CreateCnn's own
                    ' default reaches this point.
                    If String.IsNullOrEmpty(strProviderName) OrElse _
                        strProviderName.Equals("$UseDft$", StringComparison.OrdinalIgnoreCase) Then
                        strProviderName = GetCnnProviderNameDft(dbSystem, False)
                    End If

                    ' strUsrName plays no part for Access. For example:
                    ' "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=\\fs01\data\app.mdb;".
                    strRet = "Provider=" & strProviderName & ";Data Source=" & strDBNameOrPath & ";"
                    ' A password, if given, is added as the Jet database password, not as a user
                    ' login.
                    If Not String.IsNullOrEmpty(strUsrPwd) Then
                        strRet = strRet & "Jet OLEDB:Database Password=" & strUsrPwd & ";"
                    End If
                    Return strRet

                Case DBSysEnum.MSSQLServer
                    If String.IsNullOrEmpty(strProviderName) OrElse _
                        strProviderName.Equals("$UseDft$", StringComparison.OrdinalIgnoreCase) Then
                        ' With the default, strProviderName becomes "", so the block below adds no
                        ' Provider= prefix.
                        strProviderName = GetCnnProviderNameDft(dbSystem, False)
                    End If

                    If Not String.IsNullOrEmpty(strProviderName) Then
                        'cnnstring beginnt mit providerName:
                        strRet = "Provider=" & strProviderName & ";"
                    End If

                    'der Port gehört in den Server-Teil ("Server=name,port"), ein Schlüsselwort Port kennt SQL Server nicht:
                    If intPort > 0 Then
                        ' For example, "db1" with port 1433 becomes "db1,1433". A port of 0 or
                        ' less leaves the server name unchanged.
                        strServerName = strServerName & "," & intPort.ToString
                    End If

                    ' Database is written without a trailing semicolon, because both branches
                    ' below start with ";".
                    strRet = strRet & "Server=" & strServerName & ";" & _
                                "Database=" & strDBNameOrPath

                    ' With SQL login, the result is for example
                    ' "Server=db1,1433;Database=Sales;Uid=u;Pwd=p;". Trusted mode drops both the
                    ' user name and the password.
                    If Not blnTrustedConnection Then
                        strRet = strRet & ";Uid=" & strUsrName & ";Pwd=" & strUsrPwd & ";"
                    Else
                        strRet = strRet & ";Trusted_Connection=True;"
                    End If

                    Return strRet

                Case DBSysEnum.MySQL
                    MsgBox("mysql-server connection noch nicht implementiert")
                    ' The exception is caught by this method's own handler, so callers receive
                    ' "$ERROR$" after two messages rather than an exception.
                    Throw New Exception("Connection-String für MySQL noch nicht implementiert!")

                Case Else
                    MsgBox("unbekanntes DB-System")
                    Throw New Exception("Connection-String für unbekanntes DB-System noch nicht implementiert!")

            End Select

        Catch ex As Exception
            clsErrHandler.DisplayError(ex, "", clsErrHandler.ExHandlingModeEnum.DisplayMsg)
            ' "$ERROR$" is the single failure marker for every branch of this method.
            Return "$ERROR$"
        End Try

    End Function

    ''' <summary>
    ''' COM wrapper. Its strProviderName default of "" has the same effect as "$UseDft$" in the
    ''' shared method.
    ''' </summary>
    <ComVisible(True)>
    Public Function BuildConnetionStringCOM(dbSystem As DBSysEnum, _
                                            strServerName As String, _
                                            strDBNameOrPath As String, _
                                            strUsrName As String, strUsrPwd As String, _
                                            Optional blnTrustedConnection As Boolean = False, _
                                            Optional strProviderName As String = "", _
                                            Optional intPort As Integer = 0) As String

        ' Arguments are forwarded by name for the optional parameters, so the shared method's
        ' defaults are never used here.
        BuildConnetionStringCOM = BuildConnetionString(dbSystem, strServerName, strDBNameOrPath, strUsrName, strUsrPwd, _
                                                       blnTrustedConnection:=blnTrustedConnection, _
                                                       strProviderName:=strProviderName, _
                                                       intPort:=intPort)

    End Function


    ''' <summary>
    ''' Uses the command's own connection. Unlike the other overloads, this one lets exceptions
    ''' propagate; Finally still restores the connection state. ExecuteScalar returns the first
    ''' column of the first row, or Nothing when there is no row.
    ''' </summary>
    <ComVisible(False), DebuggerStepThrough()>
    Public Shared Function DLookup(SelectCmd As DbCommand, Optional objRetIfRecNotExists As Object = Nothing) As Object
        Dim IsOpen As CnnOpenRetEnum

        IsOpen = clsDataSQLTools.OpenCnn(SelectCmd.Connection)
        Try
            DLookup = SelectCmd.ExecuteScalar
        Finally
            clsDataSQLTools.CloseCnnIfOpenedBefore(SelectCmd.Connection, IsOpen)
        End Try

        ' Only a missing row is replaced. A row whose value is NULL yields DBNull.Value, which is
        ' not Nothing and is returned as it is.
        If DLookup Is Nothing Then
            DLookup = objRetIfRecNotExists
        End If
    End Function

    ''' <summary>
    ''' Runs strSQL as a scalar query. Errors are shown in a message box and return Nothing, even
    ''' when objRetIfRecNotExists is set, so Nothing can mean either "no row" or "failure".
    ''' </summary>
    <ComVisible(False), DebuggerStepThrough()>
    Public Shared Function DLookup(cnn As DbConnection, strSQL As String, Optional ByRef objRetIfRecNotExists As Object = Nothing) As Object
        Dim IsOpen As CnnOpenRetEnum
        Try
            Dim Cmd As DbCommand
            Dim objRetVal As Object = Nothing

            Cmd = cnn.CreateCommand
            Cmd.CommandText = strSQL

            IsOpen = clsDataSQLTools.OpenCnn(cnn)
            objRetVal = Cmd.ExecuteScalar
            ' Closing happens here on success; the Catch repeats it, so the connection state is
            ' restored on both paths.
            clsDataSQLTools.CloseCnnIfOpenedBefore(cnn, IsOpen)

            ' The default is applied only if one was supplied; a Nothing default leaves the
            ' Nothing result as it is.
            If objRetVal Is Nothing AndAlso Not objRetIfRecNotExists Is Nothing Then
                objRetVal = objRetIfRecNotExists
            End If

            Return objRetVal
        Catch ex As System.Exception
            clsDataSQLTools.CloseCnnIfOpenedBefore(cnn, IsOpen)
            MsgBox(ex.Message & vbNewLine & ex.Source)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Assembles a SELECT from verbatim fragments. For example, ("Name", "tblCust", "ID=5", cnn,
    ''' "Name") gives "SELECT Name FROM tblCust WHERE ID=5 ORDER BY Name". strCrit must therefore
    ''' already be SQL text, such as the output of CreateSQLWhereForm.
    ''' </summary>
    <ComVisible(False), DebuggerStepThrough()>
    Public Shared Function DLookup(strFldNameOrExpr As String, _
                                    strTblNameDomain As String, _
                                    strCrit As String, _
                                    cnn As DbConnection, _
                                    Optional strOrderBy As String = "", _
                                    Optional ByRef objRetIfRecNotExists As Object = Nothing) As Object
        Dim strSQL As String

        strSQL = "SELECT " & strFldNameOrExpr & " FROM " & strTblNameDomain
        If Not String.IsNullOrEmpty(strCrit) Then
            strSQL = strSQL & " WHERE " & strCrit
        End If

        If Not String.IsNullOrEmpty(strOrderBy) Then
            strSQL = strSQL & " ORDER BY " & strOrderBy
        End If

        DLookup = clsDataSQLTools.DLookup(cnn, strSQL, objRetIfRecNotExists)
    End Function

    ''' <summary>
    ''' Looks up one field by a key value that is passed as a command parameter rather than as
    ''' literal text. The key value therefore needs no SQL formatting.
    ''' </summary>
    <ComVisible(False), DebuggerStepThrough()>
    Public Shared Function DLookup(cnn As DbConnection, _
                                    strTblName As String, strFldName As String, _
                                    strKeyFldName As String, objKeyFldValue As Object, _
                                    Optional ByRef objRetIfRecNotExists As Object = Nothing, _
                                    Optional ByRef strSortIfKeyFldNotUnique As String = "") _
                                    As Object
        Dim Cmd As DbCommand
        Dim objRetVal As Object = Nothing
        Dim IsOpen As CnnOpenRetEnum

        Try
            Cmd = cnn.CreateCommand

            ' For example, ("tblCust", "Name", "ID", 5) gives "SELECT Name FROM tblCust WHERE
            ' ID=@PrimKeyFldCritVal". When several rows match, ExecuteScalar takes the first one,
            ' so strSortIfKeyFldNotUnique decides which value is returned.
            Cmd.CommandText = _
                "SELECT " & strFldName & " FROM " & strTblName & _
                " WHERE " & strKeyFldName & "=" & conPrimKeyValParamName & _
                        If(String.IsNullOrEmpty(strSortIfKeyFldNotUnique), _
                           "", _
                           " ORDER BY " & strSortIfKeyFldNotUnique)

            'einsetzen des ID-Wertes als DBCmd-Parameter
            Dim prmKeyVal As DbParameter = Cmd.CreateParameter()
            With prmKeyVal
                ' The parameter name is the same constant that appears in the command text, so the
                ' single value is bound to that placeholder.
                .ParameterName = conPrimKeyValParamName
                .Value = objKeyFldValue
                Cmd.Parameters.Add(prmKeyVal)
            End With

            IsOpen = clsDataSQLTools.OpenCnn(cnn)
            objRetVal = Cmd.ExecuteScalar()
            clsDataSQLTools.CloseCnnIfOpenedBefore(cnn, IsOpen)

            If objRetVal Is Nothing AndAlso Not objRetIfRecNotExists Is Nothing Then
                objRetVal = objRetIfRecNotExists
            End If

            Return objRetVal

        Catch ex As System.Exception
            clsDataSQLTools.CloseCnnIfOpenedBefore(cnn, IsOpen)
            MsgBox(ex.Message & vbNewLine & ex.Source)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Counts rows of a table, or of a SELECT used as a derived table. Returns -1 on any error, so
    ''' callers can tell a failure from an empty result (0). strCrit must not be Nothing, because
    ''' its Length is read; an empty string means no filter.
    ''' </summary>
    <ComVisible(False), DebuggerStepThrough()>
    Public Shared Function CountRec(cnn As DbConnection, strTblNameOrSELECT As String, strCrit As String) As Integer
        Dim IsOpen As CnnOpenRetEnum

        Try
            Dim strSQL As String = ""
            ' Text that IsSelectStatement does not recognise as a SELECT is treated as a table
            ' name. For example, ("tblCust", "Land='DE'") gives "SELECT COUNT(*) FROM tblCust
            ' WHERE Land='DE'".
            If Not IsSelectStatement(strTblNameOrSELECT, 8, False) Then
                strSQL = "SELECT COUNT(*) FROM " & strTblNameOrSELECT
                If strCrit.Length > 0 Then
                    strSQL = strSQL & " WHERE " & strCrit
                End If
            Else
                'abgeleitete Tabelle mit Alias (SQL Server verlangt ihn), Kriterien außerhalb, da das SELECT schon ein WHERE haben kann:
                strSQL = "SELECT COUNT(*) FROM (" & strTblNameOrSELECT & ") AS qryCountRec"
                If strCrit.Length > 0 Then
                    strSQL = strSQL & " WHERE " & strCrit
                End If
            End If

            Dim cmd As DbCommand
            Dim intRet As Integer

            cmd = cnn.CreateCommand
            cmd.CommandText = strSQL

            IsOpen = clsDataSQLTools.OpenCnn(cnn)
            ' CInt converts the provider's COUNT result, whatever its numeric type, to Integer.
            intRet = CInt(cmd.ExecuteScalar)

            clsDataSQLTools.CloseCnnIfOpenedBefore(cnn, IsOpen)

            Return intRet

        Catch ex As System.Exception
            clsDataSQLTools.CloseCnnIfOpenedBefore(cnn, IsOpen)
            MsgBox(ex.Message & vbNewLine & ex.Source)
            Return -1
        End Try

    End Function

    <ComVisible(False), DebuggerStepThrough()>
    Public Shared Function RecordExists(cnn As DbConnection, strTblNameOrSELECT As String, strCrit As String) As Boolean
        ' Because CountRec returns -1 on error, a failure reads here as False, just like a missing
        ' record.
        Return CountRec(cnn, strTblNameOrSELECT, strCrit) > 0
    End Function

    <ComVisible(False), DebuggerStepThrough()>
    Public Shared Function RecordExists(cnn As DbConnection, strTblName As String, strKeyFldName As String, ByRef objKeyFldVal As Object) As Boolean
        ' Selects the key field itself, so a matching row always returns a non-Nothing value. No
        ' row, and also an error inside DLookup, both give Nothing and therefore False.
        Return Not (DLookup(cnn, strTblName, strKeyFldName, strKeyFldName, objKeyFldVal) Is Nothing)
    End Function

    ''' <summary>
    ''' creates a List of values from all Records in the Table.
    ''' </summary>
    ''' <param name="cnn"></param>
    ''' <param name="strFldName"></param>
    ''' <param name="strTblName"></param>
    ''' <param name="strCrit"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <ComVisible(False)>
    Public Shared Function GetListOfValuesObject(cnn As DbConnection, strFldName As String, strTblName As String, _
                                               Optional strCrit As String = "") As List(Of Object)

        ' Collects the first column of each row, in the order the database delivers them, since no
        ' ORDER BY is added. An empty result gives an empty list, never Nothing. Exceptions
        ' propagate after Finally has cleaned up.
        Dim ret As New List(Of Object)
        Dim cmd As DbCommand = cnn.CreateCommand
        Dim strSQL As String
        Dim rdr As DbDataReader = Nothing
        Dim IsOpen As CnnOpenRetEnum

        strSQL = "SELECT " & strFldName & " FROM " & strTblName
        If Not String.IsNullOrEmpty(strCrit) Then
            strSQL = strSQL & " WHERE " & strCrit
        End If
        cmd.CommandText = strSQL

        IsOpen = clsDataSQLTools.OpenCnn(cnn)
        Try
            rdr = cmd.ExecuteReader

            If rdr.HasRows Then
                Do While rdr.Read
                    ' NULL fields are added as DBNull.Value.
                    ret.Add(rdr(0))
                Loop
            End If
        Finally
            ' The reader is closed before the connection decision, so a connection that stays open
            ' (WasOpenYet) is free for the caller's next command.
            If rdr IsNot Nothing Then rdr.Close()
            clsDataSQLTools.CloseCnnIfOpenedBefore(cnn, IsOpen)
        End Try

        Return ret

    End Function

    ''' <summary>
    ''' Same flow as GetListOfValuesObject. CInt throws InvalidCastException on a NULL field, and it
    ''' rounds fractional values to even: 2.5 becomes 2 and 3.5 becomes 4.
    ''' </summary>
    <ComVisible(False)>
    Public Shared Function GetListOfValuesInteger(cnn As DbConnection, strFldName As String, _
                                               strTblName As String, _
                                               Optional strCrit As String = "") As List(Of Integer)

        Dim ret As New List(Of Integer)
        Dim cmd As DbCommand = cnn.CreateCommand
        Dim strSQL As String
        Dim rdr As DbDataReader = Nothing
        Dim IsOpen As CnnOpenRetEnum

        strSQL = "SELECT " & strFldName & " FROM " & strTblName
        If Not String.IsNullOrEmpty(strCrit) Then
            strSQL = strSQL & " WHERE " & strCrit
        End If
        cmd.CommandText = strSQL

        IsOpen = clsDataSQLTools.OpenCnn(cnn)
        Try
            rdr = cmd.ExecuteReader

            If rdr.HasRows Then
                Do While rdr.Read
                    ' A conversion error here leaves the loop through Finally, so the reader and
                    ' connection are still cleaned up before the exception reaches the caller.
                    ret.Add(CInt(rdr(0)))
                Loop
            End If
        Finally
            If rdr IsNot Nothing Then rdr.Close()
            clsDataSQLTools.CloseCnnIfOpenedBefore(cnn, IsOpen)
        End Try

        Return ret
        
    End Function

    ''' <summary>
    ''' Same flow as GetListOfValuesObject. CStr turns numbers into their text, but throws
    ''' InvalidCastException for a NULL field.
    ''' </summary>
    <ComVisible(False)>
    Public Shared Function GetListOfValuesString(cnn As DbConnection, strFldName As String, _
                                               strTblName As String, _
                                               Optional strCrit As String = "") As List(Of String)
        Dim ret As New List(Of String)
        Dim cmd As DbCommand = cnn.CreateCommand
        Dim strSQL As String
        Dim rdr As DbDataReader = Nothing
        Dim IsOpen As CnnOpenRetEnum

        strSQL = "SELECT " & strFldName & " FROM " & strTblName
        If Not String.IsNullOrEmpty(strCrit) Then
            strSQL = strSQL & " WHERE " & strCrit
        End If
        cmd.CommandText = strSQL

        IsOpen = clsDataSQLTools.OpenCnn(cnn)
        Try
            rdr = cmd.ExecuteReader

            If rdr.HasRows Then
                Do While rdr.Read
                    ret.Add(CStr(rdr(0)))
                Loop
            End If
        Finally
            If rdr IsNot Nothing Then rdr.Close()
            clsDataSQLTools.CloseCnnIfOpenedBefore(cnn, IsOpen)
        End Try

        Return ret
    End Function


    ''' <summary>
    ''' Returns the row count from ExecuteNonQuery, or -1 after a reported error. ExecuteNonQuery
    ''' also returns -1 for statements without a row count, so -1 alone does not prove a failure.
    ''' </summary>
    <ComVisible(False)>
    Public Shared Function SQLAction(cnn As DbConnection, strSQL As String) As Integer
        Dim IsOpen As CnnOpenRetEnum
        Try
            Dim cmd As DbCommand
            Dim intRecss As Integer

            cmd = cnn.CreateCommand
            cmd.Connection = cnn
            cmd.CommandText = strSQL

            IsOpen = clsDataSQLTools.OpenCnn(cnn)
            intRecss = cmd.ExecuteNonQuery()
            clsDataSQLTools.CloseCnnIfOpenedBefore(cnn, IsOpen)
            SQLAction = intRecss

        Catch ex As Exception
            clsDataSQLTools.CloseCnnIfOpenedBefore(cnn, IsOpen)
            clsErrHandler.DisplayError(ex, "", clsErrHandler.ExHandlingModeEnum.DisplayMsg)
            SQLAction = -1
        End Try

    End Function

    ''' <summary>
    ''' The parameters get no name, so they bind by their order in objParams. For example, (cnn,
    ''' "UPDATE tblCust SET Name=? WHERE ID=?", "Meier", 5) binds "Meier" to the first ? and 5 to
    ''' the second. A call with no extra values resolves to the two-argument overload.
    ''' </summary>
    <ComVisible(False)>
    Public Shared Function SQLAction(cnn As DbConnection, strSQL As String, ParamArray objParams() As Object) As Integer
        Dim IsOpen As CnnOpenRetEnum
        Try
            Dim cmd As DbCommand
            Dim intRecss As Integer
            Dim prm As DbParameter

            cmd = cnn.CreateCommand
            cmd.Connection = cnn
            cmd.CommandText = strSQL

            For Each objParamValue As Object In objParams
                prm = cmd.CreateParameter
                With prm
                    .Value = objParamValue
                    cmd.Parameters.Add(prm)
                End With
            Next objParamValue

            IsOpen = clsDataSQLTools.OpenCnn(cnn)
            intRecss = cmd.ExecuteNonQuery
            clsDataSQLTools.CloseCnnIfOpenedBefore(cnn, IsOpen)

            SQLAction = intRecss

        Catch ex As Exception
            clsDataSQLTools.CloseCnnIfOpenedBefore(cnn, IsOpen)
            clsErrHandler.DisplayError(ex, "", clsErrHandler.ExHandlingModeEnum.DisplayMsg)
            SQLAction = -1
        End Try

    End Function


    ''' <summary>
    ''' Turns a value into SQL literal text for criteria. Floats, strings, dates and booleans are
    ''' handed to CreateSQLNo, CreateSQLText, CreateSQLDate and CreateSQLBoolean; the date and
    ''' boolean forms depend on dbSystem. Unsupported types such as Char throw, are caught, and
    ''' return "$ERROR$".
    ''' </summary>
    <DebuggerStepThrough(), ComVisible(False)>
    Public Shared Function CreateSQLWhereForm(ByRef objVal As Object, _
                                              ByRef dbSystem As DBSysEnum, _
                                              ByRef intTypeCode As TypeCode) As String
        Try
            ' A negative intTypeCode asks for detection from objVal, and because the parameter is
            ' ByRef the caller receives the detected code. For example, passing CType(-1,
            ' TypeCode) with the Int32 5 returns "5" and sets the caller's variable to
            ' TypeCode.Int32. With objVal Nothing this throws and returns "$ERROR$".
            If CInt(intTypeCode) < 0 Then
                intTypeCode = Type.GetTypeCode(objVal.GetType)
            End If

            Select Case intTypeCode

                Case TypeCode.Int16, TypeCode.Int32, TypeCode.Int64
                    ' Integers need no separator handling, so their plain ToString text is used,
                    ' e.g. 42 becomes "42".
                    CreateSQLWhereForm = objVal.ToString

                Case TypeCode.SByte, TypeCode.Byte, TypeCode.UInt16, TypeCode.UInt32, TypeCode.UInt64
                    CreateSQLWhereForm = objVal.ToString

                    'Seit der .NET-Version 4.0 ist ein lokationsunabhängiger Punkt als
                    'Dezimaltrennzeichen gängig.
                    'Diese locationsunabhängigkeit gilt aber nur für die .ToString-Methode
                    'von Single, Double oder Decimal, nicht aber für die .TryParse, in der
                    'immer das Locale des Rechners berücksichtigt wird.
                    'Von daher muss mit CBNative (Common-Lib) gearbeitet werden.

                Case TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                    CreateSQLWhereForm = CreateSQLNo(objVal, "NULL", "$ERROR$")

                Case TypeCode.String
                    CreateSQLWhereForm = CreateSQLText(objVal, "NULL")

                Case TypeCode.DateTime
                    CreateSQLWhereForm = CreateSQLDate(objVal, dbSystem, "NULL")

                Case TypeCode.Boolean
                    CreateSQLWhereForm = CreateSQLBoolean(CBool(objVal), dbSystem)

                Case TypeCode.DBNull, TypeCode.Empty
                    ' DBNull and Empty both become the keyword NULL without quotes.
                    CreateSQLWhereForm = "NULL"

                Case Else
                    Throw New System.Exception("Der Datentyp - " & intTypeCode.ToString & " - ist noch nicht in dieser Function definiert!")

            End Select


        Catch ex As Exception
            clsErrHandler.DisplayError(ex, "", clsErrHandler.ExHandlingModeEnum.DisplayMsg)
            ' "$ERROR$" is the same failure marker that BuildConnetionString and CreateSQLNo's
            ' error argument use, so callers can test all of them alike.
            CreateSQLWhereForm = "$ERROR$"
        End Try

    End Function

End Class
