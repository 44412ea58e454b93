Option Explicit On

Imports System.Data.Common
Imports System.Data.OleDb
Imports System.Data.OleDb.OleDbSchemaGuid
Imports System.Data.SqlClient
Imports TeldaRix.clsErrHandler

Partial Public Class clsDataSQLTools

#Region "Declarations"
#End Region

    ''' <summary> clsDataSQLTools: Reads from DB Column Properties (Default Value Expression), Max-Length, Allow-DBNull and DescriptionValue from DB </summary>
    ''' <param name="cnn">DB-Connection</param>
    ''' <param name="dt">DataTable to set Column Properties from DB</param>
    ''' <param name="strSrcTableName">Optional (When not supplied dt.TableName is used for DB Search) DB-Table-Name to read Column Properties from DB from</param>
    ''' <param name="intSetDataTableColumDftValModeID">Optional Default = TryEvalDBColumnExprAndSetExpToExtendedProp ==> mode to choose how to apply the DBColumnDefaultsExpression to the DataTable</param>
    ''' <param name="blnSetTextMaxLen">Optional Default = False ==> Should the dt.Column's be truncated to If DB constraint 'MaxLen' is set to the DB's MaxLen, default value False</param>
    ''' <param name="blnSetAllowDBNull">Optional Default = False ==> Should the dt.Column's be set to If DB constraint 'IsNullable' is set to the DB's IsNullable, default value False</param>
    ''' <param name="blnSetDescriptionToExtendedProp">Optional Default = False ==> Determines whether to read the "Description" FieldValue from DB and Write the resulting Value to the DataColumn's Extended Property "Description"</param>
    ''' <param name="blnSetActiveInputRequiredInfoToExtendedProp">Optional Default = True ==> Determines whether to write a flag (Is Active Input required) to the DataColumn's Extended Property "ActiveInputRequired" </param>
    ''' <returns>
    ''' ==> returns 0 when processed (or when there is nothing to do), -1 on error.
    ''' </returns>
    ''' <remarks></remarks>
    <System.Runtime.InteropServices.ComVisible(False)> _
    <System.Diagnostics.DebuggerStepThrough()> _
    Public Shared Function SetDataTableColumPropertiesOnDB( _
                                           ByVal cnn As DbConnection, _
                                           ByVal dt As DataTable, _
                                           Optional ByVal strSrcTableName As String = "", _
                                           Optional ByVal intSetDataTableColumDftValModeID As SetDataTableColumDftValModeEnum = SetDataTableColumDftValModeEnum.TryEvalDBColumnExprAndSetExpToExtendedProp, _
                                           Optional ByVal blnSetTextMaxLen As Boolean = False, _
                                           Optional ByVal blnSetAllowDBNull As Boolean = False, _
                                           Optional ByVal blnSetDescriptionToExtendedProp As Boolean = False, _
                                           Optional ByVal blnSetActiveInputRequiredInfoToExtendedProp As Boolean = True) As Int32
        Dim dtSrc As New DataTable
        Dim col As DataColumn
        Dim varDftVal As Object = Nothing
        Dim i As Int32

        Dim enuOpenRet As CnnOpenRetEnum
        Dim enuDBSystemID As DBSysEnum = DBSysEnum.NotDefined
        Dim rowSrc As DataRow
        Dim dr As SqlClient.SqlDataReader = Nothing

        i = 0
        Try
            ' The mode converts to False only when it is zero. With no flag set, there is nothing
            ' to do and the connection is never touched.
            If clsToolsDiv.AreAllValuesFalse(New Boolean() {CBool(intSetDataTableColumDftValModeID), blnSetAllowDBNull, blnSetTextMaxLen, blnSetDescriptionToExtendedProp, blnSetActiveInputRequiredInfoToExtendedProp}) Then
                SetDataTableColumPropertiesOnDB = 0
                Exit Function
            Else
                If strSrcTableName.Length = 0 Then strSrcTableName = dt.TableName
                enuOpenRet = OpenCnn(cnn)
                enuDBSystemID = GetDBSystemIDFromConnectionType(cnn)
                Select Case cnn.GetType
                    Case GetType(OleDbConnection)
                        '--------------------------------------------------------------------------------
                        'NOT SUPPORTED BY .NET-OleDBConnection.GetSchema-Method!
                        'CAUSE .NET OleDBConnection currently does NOT deliver SERIAL (so .NET "ACCESS"
                        ' OleDBProvider does NOT support SERIAL and does NOT support the IDENTITY (Autoincrement PropertyValue of a Column)!
                        '--------------------------------------------------------------------------------

                        Dim cnnOleDB As OleDbConnection = CType(cnn, OleDbConnection)
                        ' The restriction order is catalog, schema, table, column; only the table
                        ' name is restricted.
                        dtSrc = cnnOleDB.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, strSrcTableName, Nothing})

                    Case GetType(SqlClient.SqlConnection)
                        Dim cnnSQLClient As SqlClient.SqlConnection = CType(cnn, SqlConnection)
                        Dim strSQLCmd As String
                        ' The aliases match the OLE DB COLUMNS schema rowset names, so the loop
                        ' below reads both sources with the same column names. Only TABLE_NAME is
                        ' filtered, so a same-named table in another schema adds rows as well, and
                        ' the later schema's values overwrite the earlier ones.
                        strSQLCmd = "SELECT TABLE_SCHEMA, TABLE_NAME, COLUMN_NAME, DATA_TYPE, CHARACTER_MAXIMUM_LENGTH, IIF(IS_NULLABLE='YES',1,0) AS IS_NULLABLE, COLUMN_DEFAULT, NUMERIC_PRECISION, NUMERIC_SCALE, CAST(IIF(COLUMN_DEFAULT IS NULL,0,1) AS bit) AS COLUMN_HASDEFAULT, " & _
                                    "	  (SELECT ep.value FROM sys.extended_properties AS ep WHERE ep.major_id=OBJECT_ID(c.TABLE_SCHEMA + '.' + c.TABLE_NAME) AND ep.minor_id=c.ORDINAL_POSITION AND ep.name='MS_DESCRIPTION') AS DESCRIPTION " & _
                                   "FROM INFORMATION_SCHEMA.COLUMNS AS c " & _
                                   "WHERE TABLE_NAME=@TableName " & _
                                   "ORDER BY TABLE_SCHEMA, TABLE_NAME, ORDINAL_POSITION"

                        ' Debug.Print is compiled in only for debug builds.
                        Debug.Print(strSQLCmd)

                        Dim cmd As New SqlClient.SqlCommand(strSQLCmd, cnnSQLClient)
                        cmd.Parameters.AddWithValue("@TableName", strSrcTableName)
                        dr = cmd.ExecuteReader
                        ' Load infers the column types from the reader: IS_NULLABLE becomes an
                        ' integer and COLUMN_HASDEFAULT a Boolean.
                        dtSrc.Load(dr)
                        dr.Close()
                        dr = Nothing
                    Case Else
                        Throw New Exception("Connection-Type not implemented: " & cnn.GetType.Name)
                End Select
                ' The connection is released before the loop, which works only on the loaded
                ' schema rows in dtSrc.
                Call CloseCnnIfOpenedBefore(cnn, enuOpenRet, False)

                For Each rowSrc In dtSrc.Rows
                    col = Nothing

                    Try
                        ' A schema column with no matching DataColumn is skipped, so dt may hold
                        ' fewer columns than the DB table.
                        col = dt.Columns(rowSrc("COLUMN_NAME"))
                        If col Is Nothing Then Continue For
                    Catch ex As Exception
                        Continue For
                    End Try

                    ' IS_NULLABLE is a Boolean from OLE DB and a 0/1 integer from the SQL query;
                    ' CBool handles both.
                    If blnSetAllowDBNull Then col.AllowDBNull = CBool(rowSrc("IS_NULLABLE"))

                    ' The mode is a set of flags; each part is tested on its own, so evaluation
                    ' and storing the raw expression can be turned on independently.
                    If (intSetDataTableColumDftValModeID And SetDataTableColumDftValModeEnum.TryEvalDBColumnExpr) = SetDataTableColumDftValModeEnum.TryEvalDBColumnExpr _
                        AndAlso _
                        CBool(rowSrc("COLUMN_HASDEFAULT")) Then

                        'Note: setting the DataColumn.DefaultValue already applies
                        '      the DefaultVal to all AddNew'd Rows! In doing so
                        '      the applying of default value makes NO difference,
                        '      if a defaultval is specified explicitly or the defaultval
                        '      is applied by setting DataColumn.DefaultValue!
                        Dim blnParseFailed As Boolean = False
                        ' The flag must be False before every call, because EvalColumnDefaultVal
                        ' only ever sets it to True outside its DateTime branches. Without this
                        ' reset, a failure on one column would block the default of every later
                        ' column.
                        blnParseFailed = False
                        varDftVal = rowSrc("COLUMN_DEFAULT")
                        ' Side effects are turned off here (no apply, no row), so the value is
                        ' written to the column only below and only on success. A date function is
                        ' evaluated once, at this call, so every row added later gets that same
                        ' timestamp.
                        varDftVal = EvalColumnDefaultVal(intDBSystemID:=enuDBSystemID, _
                                                         objDftValExpr:=varDftVal, _
                                                         col:=col, _
                                                         objRetOnError:=Nothing, _
                                                         blnNothing2DBNullValue:=True, _
                                                         blnEvalDateFunction2DateVal:=True, _
                                                         blnApplyValOnParseSuccess:=False, _
                                                         ApplyToThisDataRow:=Nothing, _
                                                         blnRetInfo_ParseFailed:=blnParseFailed)

                        Try
                            ' The DefaultValue setter throws when the value can't be converted to
                            ' the column type. The error is shown and the loop goes on with the
                            ' next column.
                            If Not blnParseFailed Then col.DefaultValue = varDftVal
                        Catch ex As Exception
                            Call DisplayError(ex)
                        End Try
                    Else
                        ' This clears any earlier DefaultValue when evaluation is turned off or
                        ' the DB column has no default. When the parse fails, the existing
                        ' DefaultValue is left unchanged.
                        If col.DefaultValue IsNot DBNull.Value Then col.DefaultValue = DBNull.Value

                    End If

                    ' The raw expression and HasDefault are stored even when evaluation failed, so
                    ' callers still see the DB text.
                    If (intSetDataTableColumDftValModeID And SetDataTableColumDftValModeEnum.SetDBColulumnExprToExtendedProp) = SetDataTableColumDftValModeEnum.SetDBColulumnExprToExtendedProp Then
                        If Not col.ExtendedProperties.ContainsKey("HasDefault") Then
                            col.ExtendedProperties.Add("HasDefault", CBool(rowSrc("COLUMN_HASDEFAULT")))
                        Else
                            col.ExtendedProperties("HasDefault") = CBool(rowSrc("COLUMN_HASDEFAULT"))
                        End If
                        If Not col.ExtendedProperties.ContainsKey(conDBColumnDftValExprDataColumnExtendedPropName) Then
                            col.ExtendedProperties.Add(conDBColumnDftValExprDataColumnExtendedPropName, rowSrc("COLUMN_DEFAULT"))
                        Else
                            col.ExtendedProperties(conDBColumnDftValExprDataColumnExtendedPropName) = rowSrc("COLUMN_DEFAULT")
                        End If
                    End If

                    If blnSetTextMaxLen Then
                        If Type.GetTypeCode(col.DataType) = TypeCode.String Then
                            Dim varMaxLen As Object
                            varMaxLen = rowSrc("CHARACTER_MAXIMUM_LENGTH")

                            ' IsNumeric rejects DBNull for non-text columns. The > 0 test skips
                            ' the -1 that SQL Server reports for (max) types, which would
                            ' otherwise be an invalid MaxLength.
                            If IsNumeric(varMaxLen) AndAlso varMaxLen > 0 Then
                                col.MaxLength = CInt(varMaxLen)
                            End If
                        End If
                    End If

                    If blnSetDescriptionToExtendedProp Then
                        ' A NULL description leaves any existing DESCRIPTION property unchanged.
                        If Not rowSrc("DESCRIPTION") Is DBNull.Value Then
                            If Not col.ExtendedProperties.ContainsKey("DESCRIPTION") Then
                                col.ExtendedProperties.Add("DESCRIPTION", rowSrc("DESCRIPTION"))
                            Else
                                col.ExtendedProperties.Item("DESCRIPTION") = rowSrc("DESCRIPTION")
                            End If
                        End If
                    End If

                    If blnSetActiveInputRequiredInfoToExtendedProp Then
                        Dim blnActiveInputRequired As Boolean
                        ' Input is required only when nothing else can supply a value: the column
                        ' is not AutoIncrement, has no DB default and is not nullable.
                        ' AutoIncrement comes from the DataTable, not from the DB.
                        blnActiveInputRequired = (Not col.AutoIncrement _
                                                    AndAlso _
                                                  Not CBool(rowSrc("COLUMN_HASDEFAULT")) _
                                                    AndAlso _
                                                  Not CBool(rowSrc("IS_NULLABLE")))
                        If Not col.ExtendedProperties.ContainsKey("ActiveInputRequired") Then
                            col.ExtendedProperties.Add("ActiveInputRequired", blnActiveInputRequired)
                        Else
                            col.ExtendedProperties.Item("ActiveInputRequired") = blnActiveInputRequired
                        End If
                    End If


                Next
            End If


            ' i is never changed, so 0 is returned whenever the loop finishes.
            SetDataTableColumPropertiesOnDB = i
        Catch ex As Exception
            ' A reader left open by the error and the connection opened here are closed.
            If Not dr Is Nothing Then dr.Close()
            Call CloseCnnIfOpenedBefore(cnn, enuOpenRet, False)
            Call DisplayError(ex)
            ' On -1, the columns processed before the error keep their new settings.
            SetDataTableColumPropertiesOnDB = -1
        End Try
    End Function

    ''' <summary> clsDataSQLTools: Tries to evaluate the Default-Value-Expression for a Column of a DB-Table as it is provided from DB-System, if it is a valid expression for the appropriate DB-System and is Datatype-compatible to the Column</summary>
    ''' <param name="intDBSystemID"><see cref="DBSysEnum"></see>Required: enumeration member which specifies for which DB-System the DB-Column will be modelled</param>
    ''' <param name="objDftValExpr">Required: DefaultValueExpression as retrieved from DB (DB-System specific expression)</param>
    ''' <param name="col">Required: DataColumn for which the DefaultValueExpression is evaluated</param>
    ''' <param name="objRetOnError">Optional, Default = Nothing: Return Value when the expression can't be evaluated to a datatype-compatible default value for the column: If blnNothing2DBNullValue=True and objRetOnError is Nothing then DBNull.Value is returned</param>
    ''' <param name="blnNothing2DBNullValue">Optional, Default = True: If the specified Default value is Nothing and blnNothing2DBNullValue=True then DBNull.Value is returned</param>
    ''' <param name="blnEvalDateFunction2DateVal">Optional, Default = True: If the DefaultValueExpression is a recognized Date-Function for the specified DB-System and datatype-comaptible values can be returned from a Datetime- or a String-DataColumn, then the current date/time value is calculated and returned</param>
    ''' <param name="blnApplyValOnParseSuccess">Optional, Default = False: If the DefaultValueExpression is successfully evaluated to a datatype-compatible value for the Column then the Column's DefaultValue-Property will set to the value</param>
    ''' <param name="ApplyToThisDataRow">Optional: If a valid DataRow is passed, then the evaluated default column value is set to the DataRow column identified by the DataRow.Table.Columns(col.Ordinal) expression</param>
    ''' <param name="blnRetInfo_ParseFailed">Optional: Can be used as a ByRef variable, to retrieve afterwards the information if the evaluation of the DefaultValueExpression was successful or not</param>
    ''' <returns>
    ''' ==> returns the evaluated default value, if parse has been successful, otherwise, objRetOnError (or DBNull.Value if objRetOnError is nothing and blnNothing2DBNullValue is True) ; Sets blnRetInfo_ParseFailed to True (or only when passed as arg: also sets this parameter to True)
    ''' </returns>
    ''' <remarks></remarks>
    <System.Runtime.InteropServices.ComVisible(False)> _
    Public Shared Function EvalColumnDefaultVal( _
                                       intDBSystemID As DBSysEnum, _
                                       ByVal objDftValExpr As Object, _
                                       ByVal col As DataColumn, _
                                       Optional ByVal objRetOnError As Object = Nothing, _
                                       Optional ByVal blnNothing2DBNullValue As Boolean = True, _
                                       Optional ByVal blnEvalDateFunction2DateVal As Boolean = True, _
                                       Optional ByVal blnApplyValOnParseSuccess As Boolean = False, _
                                       Optional ByVal ApplyToThisDataRow As DataRow = Nothing, _
                                       Optional ByRef blnRetInfo_ParseFailed As Boolean = False _
                                               ) As Object
        Dim objRet As Object
        ' Starting from objRetOnError means any branch that succeeds without assigning a value
        ' returns objRetOnError, or DBNull.Value when that is Nothing. The DateTime branches with
        ' blnEvalDateFunction2DateVal = False work this way.
        Dim objColDft As Object = objRetOnError


        Dim enuColDataTypeTypeCode As TypeCode
        Dim typColDataTyp As Type

        Try
            ' A DB NULL expression returns at once, ignoring objRetOnError and leaving
            ' blnRetInfo_ParseFailed unchanged.
            If objDftValExpr Is DBNull.Value Then Return DBNull.Value

            If objDftValExpr Is Nothing Then
                objRet = IIf(blnNothing2DBNullValue, DBNull.Value, Nothing)
                Return objRet
            Else
                typColDataTyp = col.DataType
                enuColDataTypeTypeCode = Type.GetTypeCode(typColDataTyp)

                Select Case intDBSystemID
                    Case DBSysEnum.MSSQLServer
                        '**SQL Server!

                        '=====================================================================
                        '=== DBMS: MS-SQL-Server....

                        Select Case enuColDataTypeTypeCode
                            Case TypeCode.Boolean
                                If objDftValExpr.ToString.StartsWith("((") _
                                        AndAlso _
                                    objDftValExpr.ToString.EndsWith("))") Then
                                    ' SQL Server stores defaults wrapped in parentheses. Trim
                                    ' strips every leading and trailing bracket, so "((1))"
                                    ' becomes "1" and "((-1))" becomes "-1"; any nonzero number
                                    ' gives True.
                                    objDftValExpr = objDftValExpr.ToString.Trim(New Char() {"("c, ")"c})

                                    If IsNumeric(objDftValExpr) Then
                                        objColDft = IIf(CInt(objDftValExpr) = 0, False, True)
                                    Else
                                        blnRetInfo_ParseFailed = True
                                    End If
                                Else
                                    blnRetInfo_ParseFailed = True
                                End If

                            Case TypeCode.DateTime
                                If blnEvalDateFunction2DateVal Then
                                    ' The whole expression is compared after upper-casing, so
                                    ' "(getdate())" matches, but any other spacing or a cast
                                    ' around the function does not. The value is taken at
                                    ' evaluation time.
                                    Select Case objDftValExpr.ToString.ToUpper        '  ' es gibt aber auch (cast([datentypausdruck] ...
                                        Case "(GETDATE())", _
                                             "(SYSDATETIME())", _
                                             "(SYSUTCDATETIME())", _
                                             "(GETUTCDATE())", _
                                             "(SYSDATETIMEOFFSET())", _
                                             "(CURRENT_TIMESTAMP())"
                                            objColDft = Now        'Funktionswert von Datum/Zeit verwenden
                                        Case Else
                                            blnRetInfo_ParseFailed = True
                                    End Select
                                Else
                                    blnRetInfo_ParseFailed = False
                                    objDftValExpr = Nothing        'Alle Default-Werte von DateTime-Cols sind somit auf Null zu setzen... ==> DBNull.Value
                                End If

                            Case TypeCode.Byte, TypeCode.Int16, TypeCode.UInt16, _
                                    TypeCode.Int32, TypeCode.UInt32, _
                                    TypeCode.Int64, TypeCode.UInt64, _
                                    TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                                If objDftValExpr.ToString.StartsWith("((") _
                                        AndAlso _
                                    objDftValExpr.ToString.EndsWith("))") Then
                                    objDftValExpr = objDftValExpr.ToString.Trim(New Char() {"("c, ")"c})

                                    If Double.TryParse(objDftValExpr.ToString, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, Nothing) Then
                                        ' For example, "((1.5))" becomes "1.5" and is then
                                        ' converted to the column type, 1.5 for a Double column.
                                        ' The server writes the number with a decimal dot, so it
                                        ' is read in the invariant culture, not the current one.
                                        objColDft = Convert.ChangeType(objDftValExpr, col.DataType, Globalization.CultureInfo.InvariantCulture)
                                    Else
                                        blnRetInfo_ParseFailed = True
                                    End If

                                Else
                                    blnRetInfo_ParseFailed = True
                                End If

                            Case TypeCode.String
                                ' Only a quoted literal in brackets is accepted here; a function
                                ' default such as "(newid())" on a text column fails to parse.
                                If objDftValExpr.ToString.StartsWith("(") _
                                        AndAlso _
                                    objDftValExpr.ToString.EndsWith("')") Then
                                    ' For a text default, "('abc')" becomes "'abc'" and the quotes
                                    ' are removed below, giving abc. "(N'abc')" first becomes
                                    ' "N'abc'", then loses the N prefix.
                                    objDftValExpr = objDftValExpr.ToString.Trim(New Char() {"("c, ")"c})
                                    If objDftValExpr.ToString.StartsWith("N'") Then
                                        objDftValExpr = objDftValExpr.ToString.Substring(1, objDftValExpr.ToString.Length - 1)
                                    End If
                                    If objDftValExpr.ToString.StartsWith("'") AndAlso objDftValExpr.ToString.EndsWith("'") Then
                                        objDftValExpr = objDftValExpr.ToString.Substring(1, objDftValExpr.ToString.Length - 2)
                                    End If
                                    objColDft = objDftValExpr.ToString.Replace("''", "'")

                                Else
                                    blnRetInfo_ParseFailed = True
                                End If

                            Case Else
                                Select Case typColDataTyp
                                    Case GetType(Guid)
                                        Select Case objDftValExpr.ToString.ToUpper        '  ' es gibt aber auch (cast([datentypausdruck] ...
                                            Case "(NEWID())"
                                                objColDft = System.Guid.NewGuid        'Funktionswert von Guid verwenden
                                            Case Else
                                                blnRetInfo_ParseFailed = True
                                        End Select

                                    Case Else
                                        blnRetInfo_ParseFailed = True
                                End Select
                        End Select

                    Case DBSysEnum.MSAccess
                        '**Ms Access!

                        '=== DBMS: MS-Access ====================================================
                        Select Case enuColDataTypeTypeCode
                            Case TypeCode.Boolean
                                ' Access stores Yes/No defaults as words or as -1/0, so both
                                ' spellings are accepted.
                                Select Case objDftValExpr.ToString.ToUpper
                                    Case "FALSE", "NO", "OFF", "0"
                                        objColDft = False
                                    Case "TRUE", "YES", "ON", "-1", "1"
                                        objColDft = True
                                    Case Else
                                        ' Any other number follows the rule that nonzero is True,
                                        ' e.g. "2" gives True.
                                        If IsNumeric(objDftValExpr) Then
                                            objColDft = IIf(CInt(objDftValExpr) = 0, False, True)
                                        Else
                                            blnRetInfo_ParseFailed = True
                                        End If
                                End Select

                            Case TypeCode.DateTime
                                'MS-Access ==> Datum/Uhrzeit
                                '==> Datum/Uhrzeit als Datum/Uhrzeit-Wert
                                '==> sr-DB-Rückgabewert "=DATE()", "=NOW()"
                                '==> DateTime-Wert...

                                If blnEvalDateFunction2DateVal Then
                                    Select Case objDftValExpr.ToString.ToUpper
                                        ' The German function names are accepted alongside the
                                        ' English ones.
                                        Case "=DATE()", "=DATUM()"
                                            objColDft = Date.Today        'Funktionswert von Datum verwenden
                                        Case "=NOW()", "=JETZT()"
                                            objColDft = clsDateTime.GetDateTimeOnSecond(True)        'Funktionswert von Datum/Zeit verwenden
                                        Case Else
                                            blnRetInfo_ParseFailed = True
                                    End Select
                                Else
                                    blnRetInfo_ParseFailed = False
                                    objDftValExpr = Nothing        'Alle Default-Werte von DateTime-Cols sind somit auf Null zu setzen... ==> DBNull.Value
                                End If

                            Case TypeCode.Byte, TypeCode.Int16, TypeCode.UInt16, _
                                    TypeCode.Int32, TypeCode.UInt32, _
                                    TypeCode.Int64, TypeCode.UInt64, _
                                    TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                                'MS-Access ==> Zahlen
                                'MS-Access ==> Autowert ==> primärschlüssel
                                'MS-Access ==> Zahl

                                '==> Zahlenwert (mit Dezimalpunkt gespeichert, daher invariant gelesen)
                                If Double.TryParse(objDftValExpr.ToString, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, Nothing) Then
                                    objColDft = Convert.ChangeType(objDftValExpr, col.DataType, Globalization.CultureInfo.InvariantCulture)
                                Else
                                    blnRetInfo_ParseFailed = True
                                End If

                            Case TypeCode.String
                                ' Text of the form "=name()" is treated as a function and fails to
                                ' parse. Any other text is taken as stored, with no quote
                                ' stripping.
                                If objDftValExpr.ToString.StartsWith("=") _
                                        AndAlso _
                                    objDftValExpr.ToString.EndsWith("()") Then
                                    blnRetInfo_ParseFailed = True
                                Else
                                    objColDft = objDftValExpr.ToString()
                                End If

                            Case Else
                                If typColDataTyp Is GetType(Guid) Then
                                    Select Case objDftValExpr.ToString.ToUpper
                                        Case "GENGUID()"
                                            objColDft = Guid.NewGuid
                                        Case Else
                                            blnRetInfo_ParseFailed = True
                                    End Select
                                Else
                                    blnRetInfo_ParseFailed = True
                                End If
                        End Select

                    Case Else
                        ' This is caught below, so an unsupported DB system returns objRetOnError,
                        ' or DBNull.Value, without setting the parse-failed flag.
                        Throw New Exception("Das DB-System " & intDBSystemID.ToString & " ist nicht implementiert!")

                End Select

                If Not blnRetInfo_ParseFailed Then
                    If blnApplyValOnParseSuccess Then
                        Try
                            col.DefaultValue = objColDft
                        Catch ex As Exception
                            Call DisplayError(ex)
                        End Try

                    End If

                    If ApplyToThisDataRow IsNot Nothing Then
                        ' AutoIncrement columns are never written to the row, so the value
                        ' generated for them is kept.
                        If Not col.AutoIncrement Then
                            ApplyToThisDataRow(col.Ordinal) = objColDft
                        End If
                    End If

                    ' A Nothing result becomes DBNull.Value when blnNothing2DBNullValue is True,
                    ' because a DataColumn takes DBNull.Value rather than Nothing.
                    objRet = IIf((objColDft IsNot Nothing) <> True AndAlso blnNothing2DBNullValue, DBNull.Value, objColDft)
                Else
                    objRet = IIf((objRetOnError IsNot Nothing) <> True AndAlso blnNothing2DBNullValue, DBNull.Value, objRetOnError)
                End If
            End If

            Return objRet
        Catch ex As Exception
            Call DisplayError(ex)

            Return IIf((objRetOnError IsNot Nothing) <> True AndAlso blnNothing2DBNullValue, DBNull.Value, objRetOnError)
        End Try

    End Function

    ''' <summary>
    ''' clsDataSQLTools: Sets the DataTableColumn-SchemaInfo property of a given datatable for the PrimarKeyColumn's Names defined in the Underlying Database
    ''' </summary>
    ''' <param name="cnn">DB-Connection</param>
    ''' <param name="dt">DataTable to set Primary Key Column(s) from Database</param>
    ''' <param name="strSrcTableName">Optional (When not supplied dt.TableName is used for DB-Search)DB-Table from which to read the Primary-Key column names from DB</param>
    ''' <returns>
    ''' ==> True if successful, otherwise False
    ''' </returns>
    ''' <remarks></remarks>
    <System.Runtime.InteropServices.ComVisible(False)> _
    Public Shared Function SetDataTablePrimKey(ByVal cnn As DbConnection, ByVal dt As DataTable, Optional ByVal strSrcTableName As String = "") As Boolean
        Dim lstCols As New List(Of DataColumn)

        Dim lstPrimKeyColsNames As List(Of String)
        Dim strPrimKeyColName As String
        Try

            If strSrcTableName.Length = 0 Then strSrcTableName = dt.TableName
            lstPrimKeyColsNames = clsDBStructureInfo.GetDBTablePrimKeyColumnNames(cnn, strSrcTableName, Nothing, Nothing)

            For Each strPrimKeyColName In lstPrimKeyColsNames
                ' The names come from the DB, so a key column that is missing from dt gives a
                ' Nothing entry here.
                lstCols.Add(dt.Columns(strPrimKeyColName))
            Next

            ' An empty list removes the primary key. Setting the key throws when existing rows
            ' hold duplicate or null key values; False is returned in that case.
            dt.PrimaryKey = lstCols.ToArray

            Return True

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.Source)

            Return False
        End Try
    End Function

    ''' <summary><para>clsDataSQLTools: Gets the primary key value from a DataRow as and object</para></summary>
    ''' <param name="dr">DataRow from which to retrieve the value(s) of the PrimaryKey column(s)</param>
    ''' <returns>
    ''' ==> An object value or an array of object values that represent the PrimaryKey Column(s) of the underlying DataTable!
    ''' ==> NOTHING is returned if any Exception occured!
    ''' </returns>
    ''' <remarks>
    ''' <para>return type: object | object(0,..,n-1) (n - DataTable.PrimKey.Length)  ==> depending on Tbl.PrimKey.Length 1 | >1 - if PrimKey Defined - NOTHING - if PrimKey is not defined</para></remarks>
    <System.Runtime.InteropServices.ComVisible(False)> _
    Public Shared Function GetDataRowPrimKeyVal(ByRef dr As DataRow) As Object
        Dim colPrimKeyArr() As DataColumn
        Dim i As Int32
        Try
            ' Reading a deleted row throws, so a deleted row gives Nothing.
            colPrimKeyArr = dr.Table.PrimaryKey

            ' One key column returns a scalar. Several return an array in PrimaryKey order, the
            ' order DataRowCollection.Find expects.
            Select Case colPrimKeyArr.Length
                Case 1
                    Return dr.Item(colPrimKeyArr(0).ColumnName)
                Case 0
                    ' Nothing is returned both when there is no key and on error, so callers can't
                    ' tell the two apart.
                    Return Nothing
                Case Else
                    Dim objRet() As Object
                    ReDim objRet(colPrimKeyArr.Length - 1)

                    For i = 0 To colPrimKeyArr.Length - 1
                        objRet(i) = dr.Item(colPrimKeyArr(i).ColumnName)
                    Next

                    Return objRet
            End Select

        Catch ex As Exception
            Call DisplayError(ex)
            Return Nothing
        End Try

    End Function
End Class
