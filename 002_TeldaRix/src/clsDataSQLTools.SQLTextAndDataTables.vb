Imports System.Collections.Generic

Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Globalization
Imports System.Data
Imports System.Data.Common
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices

Partial Public Class clsDataSQLTools

#Region "Create SQL-Texts"
   ''' <summary> tries to convert el. to equivalent sql-text-representation in vb </summary>
   ''' <param name="objVal"> el. to convert to equivalent text representation </param>
   ''' <param name="dbSystem">db-format to apply</param>
   ''' <param name="strDataTypeNameOrTypeCode">optional name or type of Fld, usefull, if FldTyp of the value is text or date and it's a DB like SQLite with his few datatypes; for number-values it's neutral</param>
   ''' <returns> sql-text-rep. by type of el. or $ERROR$ if an error occures </returns>
   ''' <remarks> 
   ''' If el. turns out not as known type, then it's tried the most functionality by ToString, 
   ''' but this would be not 100% right; it's up to the user tp ensure to push here allowed types 
   ''' </remarks>
   <ComVisible(False)>
   <DebuggerStepThrough()>
   Public Shared Function CreateSQLWhereForm(ByRef objVal As Object,
                                             ByRef dbSystem As DBSysEnum,
                                             <[Optional]> Optional ByRef strDataTypeNameOrTypeCode As String = "") As String
      Try

         Dim tc As TypeCode

         If String.IsNullOrEmpty(strDataTypeNameOrTypeCode) Then
            ' Without a type hint the runtime type decides. A Nothing value throws here and ends
            ' in "$ERROR$"; DBNull gives TypeCode.DBNull.
            tc = Type.GetTypeCode(objVal.GetType)

         Else

            ' A numeric text is read as a TypeCode number, e.g. "18" is TypeCode.String and "16"
            ' is TypeCode.DateTime. A text like "1.5" passes IsNumeric but makes Integer.Parse
            ' throw, which ends in "$ERROR$".
            If IsNumeric(strDataTypeNameOrTypeCode) Then
               tc = CType(Integer.Parse(strDataTypeNameOrTypeCode), TypeCode)
            Else
               ' Type.GetType needs a full name such as "System.String". For a name it cannot
               ' resolve it returns Nothing, and GetTypeCode(Nothing) yields TypeCode.Empty.
               tc = Type.GetTypeCode(Type.GetType(strDataTypeNameOrTypeCode))
            End If

         End If
         Return CreateSQLWhereForm(objVal, dbSystem, tc)

      Catch ex As Exception
         clsErrHandler.DisplayError(ex, "", clsErrHandler.ExHandlingModeEnum.DisplayMsg, clsEnums.OkProtectionLevelEnum.None, "")
         Return "$ERROR$"
      End Try
   End Function ' CreateSQLWhereForm

   ''' <summary>creates a link-text for the boolean-representation of access and sql-server </summary>
   ''' <param name="blnValue">value to create an SQL-text for</param>
   ''' <returns>true/false or 1/0</returns>
   ''' <remarks></remarks>
   <ComVisible(False)>
   <DebuggerStepThrough()>
   Public Shared Function CreateSQLBoolean(ByVal blnValue As Boolean, ByVal dbSystem As DBSysEnum) As String

      Select Case dbSystem
         Case DBSysEnum.MSAccess
            ' Access takes TRUE/FALSE; SQL Server and all other systems get 1/0.
            Return CStr(IIf(blnValue, "TRUE", "FALSE"))
         Case DBSysEnum.MSSQLServer
            Return CStr(IIf(blnValue, "1", "0"))
         Case Else
            Return CStr(IIf(blnValue, "1", "0"))
      End Select

   End Function

   ''' <summary>Create a linkstring for a SQL-statement of a date</summary>
   ''' <param name="dtmDateIn">date to convert to a sql-equivalent - "" on error </param>
   ''' <param name="DBSystem">db-system - decides about the escape-mechanism: f.ex "'" or "#" and the default-format</param>
   ''' <param name="blnWithoutTimePart">if true, only the date-part of the date-value is used</param>
   ''' <returns>quoted and converted date-SQl-String for cDBSystem mentioned</returns>
   ''' <remarks></remarks>
   <ComVisible(False)>
   <DebuggerStepThrough()>
   Public Shared Function CreateSQLDate(dtmDateIn As Date, ByVal DBSystem As DBSysEnum,
                                        <[Optional]> Optional blnWithoutTimePart As Boolean = False) As String

      Dim strEscapeChar As String = ""
      Dim strDelimDateTime As String = ""
      Dim strFormatDate As String = "yyyy-MM-dd"
      Dim strFormatTime As String = "HH:mm:ss"

      Try

         Select Case DBSystem
            Case DBSysEnum.MSAccess
               ' Access needs dates enclosed in "#" instead of quotes.
               strEscapeChar = "#"
               strDelimDateTime = " "

            Case DBSysEnum.MSSQLServer
               strEscapeChar = "'"
               ' SQL Server gets the ISO form with "T" and milliseconds, e.g.
               ' 'yyyy-MM-ddTHH:mm:ss.fff'. This form is read the same way whatever the server's
               ' date settings are.
               strDelimDateTime = "T"
               strFormatTime = "HH:mm:ss.fff"

            Case DBSysEnum.MySQL
               strEscapeChar = "'"
               strDelimDateTime = " "

            Case Else
               strEscapeChar = "'"
               strDelimDateTime = " "
         End Select

         ' Without the time part only "yyyy-MM-dd" is formatted.
         If blnWithoutTimePart Then
            strDelimDateTime = ""
            strFormatTime = ""
         End If

         Return strEscapeChar & dtmDateIn.ToString(strFormatDate & strDelimDateTime & strFormatTime, CultureInfo.InvariantCulture) & strEscapeChar
      Catch ex As Exception
         MsgBox(ex.Message & vbCrLf & ex.StackTrace)
         Return ""
      End Try
   End Function  ' CreateSQLDate

   ''' <summary>Create a linkstring for a SQL-statement of a date </summary>
   ''' <param name="objIn">date to convert to a sql-equivalent </param>
   ''' <param name="DBSystem">db-system - decides about the escape-mechanism: f.ex "'" or "#"</param>
   ''' <param name="strRetOnErr">return this value, if an error occurs</param>
   ''' <returns>quoted and converted date-SQl-String for DBSystem mentioned - if an err occured return strRetOnErr</returns>
   ''' <remarks></remarks>
   <ComVisible(False)>
   <DebuggerStepThrough()>
   Public Shared Function CreateSQLDate(ByVal objIn As Object, ByVal DBSystem As DBSysEnum,
                                        Optional strRetOnErr As String = "NULL") As String
      Try
         Dim objRet As Object

         ' DBNull and Nothing give the literal NULL, not strRetOnErr.
         If IsDBNull(objIn) = True Or (objIn Is Nothing) Then
            objRet = "NULL"
         ElseIf IsDate(objIn) Then
            objRet = CreateSQLDate(Convert.ToDateTime(objIn), DBSystem, False)
         Else
            ' A value that is not a date still goes through Convert.ToDateTime. Text is read in
            ' the current culture; if the conversion fails, a message is shown and strRetOnErr is
            ' returned.
            objRet = CreateSQLDate(Convert.ToDateTime(objIn), DBSystem, False)
         End If
         Return CStr(objRet)
      Catch ex As Exception
         MsgBox(ex.Message & vbCrLf & ex.StackTrace)
         Return strRetOnErr
      End Try
   End Function  ' CreateSQLDate

   ''' <summary>Create a linkstring for a SQL-statement of text-value</summary>
   ''' <param name="strTextIn">text to convert to SQL-equivalent text</param>
   ''' <param name="strRetIfNothing">return this value, if input-value is NULL (not DB-Null!) - the default is "NULL" (for SQL-Statements),
   ''' so that you would normally not need to consider this in the code </param>
   ''' <returns>quoted if there's no NO-DB-Null-value and converted text-SQl-String </returns>
   ''' <remarks></remarks>
   <ComVisible(False)>
   <DebuggerStepThrough()>
   Public Shared Function CreateSQLText(strTextIn As String, Optional strRetIfNothing As String = "NULL") As String

      Dim strRet As String = ""

      If strTextIn Is Nothing Then Return strRetIfNothing

      ' Each single quote is doubled so it stays inside the literal: it's becomes 'it''s'. An
      ' empty text gives ''.
      strRet = Replace(strTextIn, "'", "''", 1)   ' Shit-Chars sollen ja auch mitgehen!!!

      Return "'" & strRet & "'"

   End Function  ' CreateSQLText

   ''' <summary>Create a linkstring for a SQL-statement of text-value</summary>
   ''' <param name="objIn">text to convert to a sql-text-equivalent</param>
   ''' <param name="strRetIfNothing">return this value, if input-value is NULL (not DB-Null!) - the Def. is "NULL",
   ''' so that you would normally not need to consider this in the code </param>
   ''' <returns>quoted and converted text-SQl-String</returns>
   ''' <remarks></remarks>
   <ComVisible(False)>
   Public Shared Function CreateSQLText(ByVal objIn As Object, Optional strRetIfNothing As String = "NULL") As String

      Dim strRet As String = ""

      ' Here Nothing and DBNull always give the literal NULL, whatever strRetIfNothing holds.
      If IsDBNull(objIn) OrElse (objIn Is Nothing) Then
         strRet = "NULL"
      Else
         ' Numbers and dates are turned to text in the current culture.
         strRet = CreateSQLText(Convert.ToString(objIn), strRetIfNothing)
      End If

      Return strRet

   End Function  ' CreateSQLText

   ''' <summary>Create  number for a SQL-statement of a number</summary>
   ''' <param name="objIn">number to convert to a sql-text-equivalent</param>
   ''' <param name="strRetIfNothing">return this value, if input-value is NULL (not DB-Null!) - the default is "NULL", 
   ''' so that you would normally not need to consider this in the code</param>
   ''' <param name="strRetOnErr">return this value, if an error occurs - the default here is $ERROR$, more usefull, 
   ''' because errors should'n be hidden up to the db or net</param>
   ''' <returns>converted number-SQl-String</returns>
   ''' <remarks></remarks>
   <ComVisible(False)>
   <DebuggerStepThrough()>
   Public Shared Function CreateSQLNo(ByVal objIn As Object,
                                      Optional strRetIfNothing As String = "NULL",
                                      Optional strRetOnErr As String = "$ERROR$") As String
      Dim strRet As String = ""
      Dim i As Integer
      Dim strHelp As String = ""

      Try

         ' DBNull always gives the literal NULL; only Nothing is replaced by strRetIfNothing.
         If IsDBNull(objIn) Then
            strRet = "NULL"
         ElseIf objIn Is Nothing Then
            strRet = strRetIfNothing
         Else

            If objIn.GetType Is GetType(String) Then

               strHelp = objIn.ToString
               ' Commas become dots and every dot but the last is dropped, so the last separator
               ' counts as the decimal point: "1.234,56" and "1,234.56" both give "1234.56". A
               ' single separator is always decimal, so "1.234" stays 1.234, not 1234.
               strHelp = strHelp.Replace(",", ".")
               i = strHelp.LastIndexOf(".")

               ' A separator in first place (i = 0, as in ".5") is left as it is.
               If i > 0 Then
                  strHelp = strHelp.Substring(0, i).Replace(".", "") & strHelp.Substring(i)
               End If

               objIn = strHelp
            End If

            ' Invariant culture always gives "." as decimal point and no grouping. Decimal keeps
            ' its scale, so 12.50D gives "12.50". Values outside the decimal range or text that is
            ' not a number throw and end in strRetOnErr.
            strRet = Convert.ToDecimal(objIn, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)
         End If

         Return strRet
      Catch ex As Exception
         MsgBox(ex.Message & vbCrLf & ex.StackTrace)
         Return strRetOnErr
      End Try

   End Function  ' CreateSQLNo
#End Region

   Public Shared Function GetRecOnDataRowFldListValues(cnn As DbConnection,
                                                       strTblNameOrSelect As String,
                                                       strPrimKeyFldName As String,
                                                       drWithValues As DataRow,
                                                       strFldNameListForValues As String,
                                                       Optional intRetModeID As GetRecOnDataRowFldListValuesRetModeEnum = GetRecOnDataRowFldListValuesRetModeEnum.DataTable,
                                                       Optional strFldNameForRet As String = "",
                                                       Optional objRetIfRecNotExists As Object = Nothing,
                                                       Optional ConvertValuesToFldDataTypesArr() As System.Type = Nothing,
                                                       Optional ci As System.Globalization.CultureInfo = Nothing) As Object
      Dim lstFldNames As List(Of String) = Nothing
      Dim lstSqlParams As New List(Of Object)
      Dim ret As Object = Nothing
      Dim blnConvDataTypes As Boolean = False
      Dim i As Integer
      Dim cmd As DbCommand

      Try

         Select Case intRetModeID

            Case GetRecOnDataRowFldListValuesRetModeEnum.DataTable
               ' Mode DataTable turns a bare table name into SELECT * over that table; a full
               ' SELECT is used as given.
               If Not IsSelectStatement(strTblNameOrSelect, 8, False) Then strTblNameOrSelect = "SELECT * FROM " & strTblNameOrSelect
            Case GetRecOnDataRowFldListValuesRetModeEnum.FldValOfFirstFoundRec
               If IsSelectStatement(strTblNameOrSelect, 8, False) Then Throw New Exception("If ReturnMode is " & GetRecOnDataRowFldListValuesRetModeEnum.DataTable.ToString & " a table-name only must be given - not a select-statement; and a the column-name for the return-value!")
               ' In single-value mode only one column is selected, and it defaults to the
               ' primary-key field.
               If String.IsNullOrEmpty(strFldNameForRet) Then strFldNameForRet = strPrimKeyFldName
               strTblNameOrSelect = "SELECT " & strFldNameForRet & " FROM " & strTblNameOrSelect
            Case Else
               ' do nothing
         End Select

         blnConvDataTypes = ConvertValuesToFldDataTypesArr IsNot Nothing AndAlso
                            ConvertValuesToFldDataTypesArr.Length > 0   ' did we have some types to convert to?

         If blnConvDataTypes Then
            If ci Is Nothing Then ci = CultureInfo.InvariantCulture
         End If

         lstFldNames = clsString.ValueListStringToList(strFldNameListForValues.Replace(",", ";"), ";", True, True, True)

         i = 0
         ' The parameter list alternates name, value, name, value, in field-list order. The same
         ' index i picks the target type, so the type array needs an entry for every listed field.
         For Each fldName As String In lstFldNames
            lstSqlParams.Add(fldName)

            If Not blnConvDataTypes Then
               ' A field name missing from drWithValues throws, and the whole call returns
               ' Nothing.
               lstSqlParams.Add(drWithValues(fldName))
            Else   ' try to convert the value to the datatype mentioned
               Dim ValObj As Object = drWithValues(fldName)
               ' DBNull is passed on unconverted, because Convert.ChangeType cannot turn DBNull
               ' into a value type.
               If ValObj Is DBNull.Value Then
                  lstSqlParams.Add(ValObj)   ' add NULL-value
               Else
                  lstSqlParams.Add(Convert.ChangeType(ValObj, ConvertValuesToFldDataTypesArr(i), ci))
               End If
            End If

            i += 1
         Next

         ' ##### here's the core-command of this sub:
         '=> cnn, strSqlSELECT, strPrimaryKeyName, reccordArgs (key,value[,key2,val2[,key3,val3...]])
         cmd = BuildSelectCommand(cnn, strTblNameOrSelect, strPrimKeyFldName, lstSqlParams.ToArray)

         ' Any other mode builds the command but returns Nothing.
         Select Case intRetModeID
            Case GetRecOnDataRowFldListValuesRetModeEnum.DataTable
               ret = clsDataSQLTools.GetDataTable(cmd, DataTableGetByEnum.DataReaderLoad)

            Case GetRecOnDataRowFldListValuesRetModeEnum.FldValOfFirstFoundRec
               ' in this case just return the value(of the first found record or the given value) 
               ' of the first given fld from the list given in the arguments - per default strPrimKeyFldName was used for that...
               ret = clsDataSQLTools.DLookup(cmd, objRetIfRecNotExists)

         End Select


         Return ret

      Catch ex As Exception
         clsErrHandler.DisplayError(ex, "", clsErrHandler.ExHandlingModeEnum.DisplayMsg, clsEnums.OkProtectionLevelEnum.None, "")
         ' Nothing on error cannot be told apart from a missing record when objRetIfRecNotExists
         ' is left at Nothing.
         Return Nothing
      End Try
   End Function

   ''' <summary>returns a datatable by the contents of the sql-text or tablename given, here by a datareader and load
   ''' as simple and fast by default by default</summary>
   ''' <param name="cmd">sql-command to execute </param>
   ''' <param name="intGetBy">how should the datatable be filled</param>
   ''' <returns>the equivalent datatable (dt) or nothing on error </returns>
   ''' <remarks></remarks>
   Public Shared Function GetDataTable(cmd As DbCommand, Optional intGetBy As DataTableGetByEnum = DataTableGetByEnum.DataReaderLoad) As DataTable
      Dim Adapter As DbDataAdapter
      Dim ret As New DataTable
      Dim DataReader As DbDataReader
      Dim CnnWasOpened As CnnOpenRetEnum
      Try


         ' OpenCnn reports whether it opened the connection, so that only a connection opened here
         ' is closed again.
         CnnWasOpened = OpenCnn(cmd.Connection)    ' open connetion if not is already opened

         Select Case intGetBy
            Case DataTableGetByEnum.DataReaderLoad
               DataReader = cmd.ExecuteReader
               ret.Load(DataReader)

            Case DataTableGetByEnum.DataAdapterFill
               Adapter = CreateDataAdapterOnCommand(cmd)
               Adapter.Fill(ret)

            ' An unknown fill mode returns the empty table.
            Case Else
               ' do nothing
         End Select

         CloseCnnIfOpenedBefore(cmd.Connection, CnnWasOpened, False)        ' close Cnn, if open but not opened before

         Return ret

      Catch ex As Exception
         If cmd IsNot Nothing Then CloseCnnIfOpenedBefore(cmd.Connection, CnnWasOpened, False)
         clsErrHandler.DisplayError(ex, "", clsErrHandler.ExHandlingModeEnum.DisplayMsg, clsEnums.OkProtectionLevelEnum.None, "")
         Return Nothing
      End Try
   End Function  ' GetDataTable

   ''' <summary> returns a datatable by the contents of the table or a select-statement; 
   ''' optional in an existing dataset with one table as master or standalone</summary>
   ''' <param name="cnn">an db-connection in advance </param>
   ''' <param name="strTblNameOrSELECT">tablename or sql-stmt for the select-statement</param>
   ''' <param name="strWHERE">optional where-statement</param>
   ''' <param name="strOrderBy">sort order </param>
   ''' <param name="strTableName"> name for the resulting datatable, usefull when fill to Dataset </param>
   ''' <param name="ToDataSet">datasetname, if you want to save the table plus eventual other by later queries</param>
   ''' <param name="cmdSelect_ret">command for the select-statement of the rows to update - here just returned</param>
   ''' <param name="da_ret">instance to receive the da (of the correct provider); if mentioned to the right provider, it will be just used</param>
   ''' <param name="dt">if given and part of the dataset given, then this datatable will be used as existing table;
   ''' in any case the resulting datatable is returned here</param>
   ''' <param name="blnMergeToExistDataSetTbl"> if true and there's already a table with this name
   ''' in the dataset given, then once still exist records will be kept and new added or changed merged to them </param>
   ''' <param name="blnGetShemaOnly">just the datatable without records, so basically only the structure </param>
   ''' <returns> the datatable or nothing on error </returns>
   ''' <remarks></remarks>
   <ComVisible(False)>
   <DebuggerStepThrough()>
   Public Shared Function GetDataTable(ByVal cnn As DbConnection,
                                       ByVal strTblNameOrSELECT As String,
                                       <[Optional]> Optional strWHERE As String = "",
                                       <[Optional]> Optional strOrderBy As String = "",
                                       <[Optional]> Optional ByVal strTableName As String = "",
                                       <[Optional]> Optional ToDataSet As DataSet = Nothing,
                                       <[Optional]> Optional ByRef cmdSelect_ret As DbCommand = Nothing,
                                       <[Optional]> Optional ByRef da_ret As DbDataAdapter = Nothing,
                                       <[Optional]> Optional ByVal blnFillShema As Boolean = False,
                                       <[Optional]> Optional ByVal blnSetColumnProperties As Boolean = False,
                                       <[Optional]> Optional ByVal blnGetShemaOnly As Boolean = False,
                                       <[Optional]> Optional ByRef dt As DataTable = Nothing,
                                       Optional ByVal blnMergeToExistDataSetTbl As Boolean = False,
                                       <[Optional]> Optional ByVal blnSetColumnDescriptionIfSetProperties As Boolean = False) As DataTable

      Dim blnQueryOnTableOnly As Boolean
      Dim dbOrgCnnState As CnnOpenRetEnum
      Dim blnGetColInfoAflFill As Boolean = False
      Dim tblRet As DataTable = Nothing
      Dim ExistDT As DataTable = Nothing
      Dim WorkDt As DataTable = Nothing

      Try

         If String.IsNullOrEmpty(strTableName) Then strTableName = ""

         blnQueryOnTableOnly = Not IsSelectStatement(strTblNameOrSELECT, 8, False)

         If blnQueryOnTableOnly AndAlso strTableName.Length = 0 Then strTableName = strTblNameOrSELECT

         ' ##################################################
         ' check existing dt or test if dataset has such table
         ' ##################################################
         If ToDataSet IsNot Nothing Then
            ' A passed dt counts as the existing table only if it belongs to ToDataSet; otherwise
            ' the table is looked up by name.
            If dt IsNot Nothing Then
               If ToDataSet.Equals(dt.DataSet) Then
                  ExistDT = dt
               Else
                  ExistDT = Nothing
               End If
            End If

            If ExistDT Is Nothing Then
               If strTableName.Length > 0 Then      ' we have already some kind of defined this name...
                  ' The name indexer returns Nothing when the dataset has no such table, which
                  ' leads to a new table.
                  ExistDT = ToDataSet.Tables(strTableName)
               Else
                  ExistDT = Nothing
               End If
            End If
         Else
            ExistDT = Nothing
         End If


         ' Without the merge flag the old table leaves the dataset, and the freshly filled one
         ' takes its place under the same name. References the caller still holds point to the
         ' removed table.
         If ExistDT IsNot Nothing Then
            If Not blnMergeToExistDataSetTbl Then
               ToDataSet.Tables.Remove(ExistDT)
               ExistDT = Nothing
            End If
         End If
         ' ##################################################


         If blnQueryOnTableOnly Then
            ' A bare table name becomes "SELECT name.* FROM name".
            strTblNameOrSELECT = "SELECT " & strTblNameOrSELECT & ".* FROM " & strTblNameOrSELECT
         End If

         ' WHERE and ORDER BY are appended verbatim, so a passed SELECT must not already contain
         ' these clauses.
         If Not String.IsNullOrEmpty(strWHERE) Then
            strTblNameOrSELECT = strTblNameOrSELECT & " WHERE " & strWHERE
         End If

         If Not String.IsNullOrEmpty(strOrderBy) Then
            strTblNameOrSELECT = strTblNameOrSELECT & " ORDER BY " & strOrderBy
         End If

         If cmdSelect_ret Is Nothing Then
            cmdSelect_ret = cnn.CreateCommand     ' Get a Select-Command on our Cnn
            cmdSelect_ret.CommandText = strTblNameOrSELECT
         Else
            ' A passed command is rebound to cnn and gets the new text, so the caller's command is
            ' changed.
            If cmdSelect_ret.Connection IsNot cnn Then cmdSelect_ret.Connection = cnn
            cmdSelect_ret.CommandText = strTblNameOrSELECT
         End If

         If da_ret Is Nothing Then
            da_ret = CreateDataAdapterOnCommand(cmdSelect_ret)    ' try to get the right da to work filling the dt
         Else
            ' A passed adapter is kept and only gets the new select command.
            da_ret.SelectCommand = cmdSelect_ret
         End If

         dbOrgCnnState = OpenCnn(cnn)                                     ' open Cnn if not already opened

         If ExistDT Is Nothing Then
            WorkDt = New DataTable                             ' create a new datatable for the new Rows

            If blnFillShema Or blnGetShemaOnly Then

               Call da_ret.FillSchema(WorkDt, SchemaType.Source)

               If cnn.GetType Is GetType(OleDbConnection) Then
                  ' FillSchema ist zwar schneller als SetDataTableColumPropertiesOnDB,
                  ' hat aber den Nachteil, daß weniger Infos zurückgeliefert werden. Mit SetDataTableColumPropertiesOnDB läßt sich jedoch zumindest in Access feststellen,
                  ' ob ein Feld ein ColDefault-Value hat, daß in Zusammenhang mit DBNull-Problemen steht.

                  If Not blnSetColumnProperties Then
                     ' When column properties are set anyway further down, the column info is
                     ' fetched in that call instead of twice.
                     SetDataTableColumPropertiesOnDB(cnn, WorkDt, strTableName, SetDataTableColumDftValModeEnum.DontSet, False, True, False, True)
                  Else
                     blnGetColInfoAflFill = True
                  End If
               Else
                  blnGetColInfoAflFill = False
               End If

            End If

            If blnSetColumnProperties Then
               SetDataTableColumPropertiesOnDB(cnn, WorkDt, strTableName, SetDataTableColumDftValModeEnum.TryEvalDBColumnExprAndSetExpToExtendedProp, Not blnFillShema,
                                               blnGetColInfoAflFill, blnSetColumnDescriptionIfSetProperties, True)
            End If
         Else
            ' Clone copies only the structure, so the query fills a separate table first. Merge
            ' then matches rows on the primary key if there is one, and otherwise appends them.
            WorkDt = ExistDT.Clone        ' same structure as the existing table, to merge the rows later
         End If

         If strTableName.Length > 0 Then WorkDt.TableName = strTableName
         '
         ' Now fill this datatable by the given query 
         If Not blnGetShemaOnly Then da_ret.Fill(WorkDt)      ' select data and...fill dt
         '
         ' close the connection if it was not open by entry
         Call CloseCnnIfOpenedBefore(cnn, dbOrgCnnState, False)      ' close Cnn, if open but not opened before
         '

         If ExistDT IsNot Nothing AndAlso blnMergeToExistDataSetTbl Then
            ExistDT.Merge(WorkDt)
         End If

         If ToDataSet IsNot Nothing And ExistDT Is Nothing Then
            ToDataSet.Tables.Add(WorkDt)       ' add the new workDT to the dataset
            ' An unnamed table gets a default name from the dataset when it is added, and that
            ' name is taken over here.
            strTableName = WorkDt.TableName
         End If


         ' After a merge the caller gets the dataset's table back, also through dt, not the
         ' temporary one.
         If ExistDT Is Nothing Then
            dt = WorkDt
            tblRet = WorkDt
         Else
            dt = ExistDT
            tblRet = ExistDT
         End If

      Catch ex As Exception
         CloseCnnIfOpenedBefore(cnn, dbOrgCnnState, False)
         MsgBox(ex.Message & vbCrLf & ex.Source)
         tblRet = Nothing
      End Try

      Return tblRet

   End Function  ' GetDataTable

   ''' <summary>build a new datatable by filling this by a datareader
   ''' uses the datareader .load method and notice only to the fldnames, not to the datatypes,
   ''' enhanced by optional column type definition section, after it was filled </summary>
   ''' <param name="cnn">cnn to work at</param>
   ''' <param name="strTblNameOrSELECT">sql-query-text or the tablename - but it must be a Select-Statement, no update or similar
   ''' because the datareader works with a fwd-only-cursor</param>
   ''' <param name="strWHERE">optional where-statement </param>
   ''' <param name="strOrderBy">optional column list for the sort order</param>
   ''' <param name="strTableName">tablename if given, name of the table in the dataset - e.g to merge the content later to the datatable</param>
   ''' <param name="dt">datatable to put in and if there's no datatable, a new one is created and given back as result</param>
   ''' <param name="intLoadOption">in which way should the values be taken from the datareader to fill an existing datatable?
   ''' a negative value uses the default load</param>
   ''' <param name="blnApplySchema_NotReallyWorks">use the underlying schema in the reader (be aware to the primary-key
   ''' of the underlying sql-Query of the reader) or not -
   ''' at the moment it's not really working, so keep off it!!!</param>
   ''' <param name="strPrimKeyColNames">list of the primary-key-columns, separated by "," or ";"</param>
   ''' <returns></returns>
   ''' <remarks></remarks>
   Public Shared Function GetDataTableByReader(ByVal cnn As DbConnection,
                                               ByVal strTblNameOrSELECT As String,
                                               <[Optional]> Optional strWHERE As String = "",
                                               <[Optional]> Optional strOrderBy As String = "",
                                               <[Optional]> Optional ByVal strTableName As String = "",
                                               <[Optional]> Optional ByRef dt As DataTable = Nothing,
                                               Optional intLoadOption As LoadOption = CType(-1, LoadOption),
                                               Optional blnApplySchema_NotReallyWorks As Boolean = False,
                                               Optional strPrimKeyColNames As String = "") As DataTable

      Dim objDataReader As DbDataReader = Nothing
      Dim dbOrgCnnState As CnnOpenRetEnum
      Dim blnRetDtObjCreated As Boolean = False
      Dim dtShema As DataTable = Nothing
      Dim cmd As DbCommand
      Dim DtPrimKeyCollection As List(Of DataColumn)

      Try

         If dt Is Nothing Then
            blnRetDtObjCreated = True
            dt = New DataTable
         Else
            blnRetDtObjCreated = False
         End If

         If Not String.IsNullOrEmpty(strTableName) Then
            ' Tablename is set - nothing to do here
         Else
            If Not IsSelectStatement(strTblNameOrSELECT, 8, False) Then strTableName = strTblNameOrSELECT
         End If

         If Not String.IsNullOrEmpty(strTableName) Then
            dt.TableName = strTableName
         End If

         If Not IsSelectStatement(strTblNameOrSELECT, 8, False) Then
            strTblNameOrSELECT = "SELECT * FROM " & strTblNameOrSELECT
         End If

         If Not String.IsNullOrEmpty(strWHERE) Then
            strTblNameOrSELECT = strTblNameOrSELECT & " WHERE " & strWHERE
         End If

         If Not String.IsNullOrEmpty(strOrderBy) Then
            strTblNameOrSELECT = strTblNameOrSELECT & " ORDER BY " & strOrderBy
         End If

         dbOrgCnnState = OpenCnn(cnn)

         cmd = cnn.CreateCommand
         cmd.CommandText = strTblNameOrSELECT

         objDataReader = cmd.ExecuteReader
         ' The schema must be read before Load, because Load consumes the reader. It is read only
         ' for a table created here, since an existing table keeps its own column settings.
         If (blnRetDtObjCreated AndAlso blnApplySchema_NotReallyWorks) Then dtShema = objDataReader.GetSchemaTable()

         ' A table created here always uses the plain Load, which preserves changes by default. A
         ' negative option, the default -1, also means this plain Load.
         If intLoadOption < 0 OrElse blnRetDtObjCreated Then
            dt.Load(objDataReader)
         Else
            dt.Load(objDataReader, intLoadOption)
         End If
         objDataReader.Close()

         CloseCnnIfOpenedBefore(cnn, dbOrgCnnState, False)

         If dtShema IsNot Nothing Then
            DtPrimKeyCollection = New List(Of DataColumn)
            For Each oRow As DataRow In dtShema.Rows

               Dim colname As String = CStr(oRow("ColumnName"))
               Dim dtCol As DataColumn = dt.Columns(colname)

               If CBool(oRow("IsKey")) Then
                  DtPrimKeyCollection.Add(dtCol)
               End If
               dtCol.AllowDBNull = CBool(oRow("AllowDBNull"))

               ' MaxLength is set only for string columns, because other column types reject it.
               If Type.GetTypeCode(dtCol.DataType) = TypeCode.String Then dtCol.MaxLength = CType(oRow("ColumnSize"), Integer)


               dtCol.ReadOnly = CBool(oRow("IsReadOnly"))
               dtCol.Unique = CBool(oRow("IsUnique"))

               ' AutoIncrement is only ever switched on, never reset for columns that already have
               ' it.
               If CBool(oRow("IsAutoIncrement")) Then
                  dtCol.AutoIncrement = True
               End If
            Next

            ' All key columns the reader reports together form the key, in reader order. Setting a
            ' key on rows with duplicate values throws and the function returns Nothing.
            If DtPrimKeyCollection.Count > 0 Then
               dt.PrimaryKey = DtPrimKeyCollection.ToArray
            End If

         Else

            ' The explicit key list is used only when no reader schema was applied. Names may be
            ' separated by "," or ";" and are trimmed.
            If Not String.IsNullOrEmpty(strPrimKeyColNames) Then
               Dim lstPKCollection As New List(Of DataColumn)

               For Each strCol As String In strPrimKeyColNames.Replace(",", ";").Split(CChar(";"))
                  lstPKCollection.Add(dt.Columns(strCol.Trim))
               Next

               If lstPKCollection.Count > 0 Then
                  dt.PrimaryKey = lstPKCollection.ToArray
               End If
            End If

         End If

         Return dt

      Catch ex As Exception
         If objDataReader IsNot Nothing Then objDataReader.Close()
         CloseCnnIfOpenedBefore(cnn, dbOrgCnnState, False)
         clsErrHandler.DisplayError(ex, "", clsErrHandler.ExHandlingModeEnum.DisplayMsg, clsEnums.OkProtectionLevelEnum.None, "")
         Return Nothing
      End Try
   End Function  ' GetDataTableByReader

   Public Shared Function CreateDataAdapterOnCommand(ByRef cmd As DbCommand) As DbDataAdapter

      Dim DBTyp As Type = cmd.GetType

      ' The type must match exactly; derived or other provider commands throw, and the calling
      ' function's error handling catches it.
      If DBTyp = GetType(SqlCommand) Then
         Return New SqlClient.SqlDataAdapter(CType(cmd, SqlClient.SqlCommand))
      ElseIf DBTyp = GetType(OleDb.OleDbCommand) Then
         Return New OleDb.OleDbDataAdapter(CType(cmd, OleDbCommand))
      ElseIf DBTyp = GetType(Odbc.OdbcCommand) Then
         Return New Odbc.OdbcDataAdapter(CType(cmd, Odbc.OdbcCommand))
      Else
         Throw New Exception("Command-Typ " & cmd.GetType.FullName & " noch nicht implementiert")
      End If
   End Function  ' CreateDataAdapterOnCommand

End Class ' clsDataSQLTools
