Imports System.Data.Common
Imports System.Text

Partial Public Class clsDataSQLTools



    ''' <summary>
    ''' Fills the criteria parameters to the command object, both the ones for the filtering
    ''' as well as the ones to set the record.
    ''' </summary>
    ''' <param name="cmd"></param>
    ''' <param name="intDBSysID"></param>
    ''' <param name="strPrimKeyFldName"></param>
    ''' <param name="objPrimKeyVal"></param>
    ''' <param name="intFldNamesAndValuesCritCount"></param>
    ''' <param name="objFldNamesAndValuesForCrit"></param>
    ''' <param name="objMoreCritParamNamesAndValues"></param>
    ''' <param name="blnError"></param>
    ''' <returns>The Count of Parameters added to the command object. If an Error occurs, this returns -1 as error mark.</returns>
    ''' <remarks></remarks>
    Public Shared Function FillCritStringParameters(ByVal cmd As System.Data.Common.DbCommand,
                                                    ByRef intDBSysID As DBSysEnum,
                                                    ByRef strPrimKeyFldName As String,
                                                    ByVal objPrimKeyVal As Object,
                                                    ByRef blnUsePrimKeyCrit As Boolean,
                                                    ByRef intFldNamesAndValuesCritCount As Integer,
                                                    ByRef blnUseMoreCrit As Boolean,
                                                    ByRef blnMoreCritOperatorsGiven As Boolean,
                                                    ByVal objFldNamesAndValuesForCrit() As Object,
                                                    ByVal objMoreCritParamNamesAndValues() As Object,
                                                    ByRef blnError As Boolean) As Integer
        ' Adds the parameters that fill the placeholders in the crit string: the key value,
        ' then the field crits, then the extra crits. Returns how many were added, or -1 with
        ' blnError set if anything raises.
        Dim param As DbParameter = Nothing
        Dim intValCount As Integer = 0
        Dim i As Integer
        Dim intParamCount As Integer = 0
        Try

            ' A key value that is NULL or Nothing adds no parameter, and the count does not
            ' change.
            If blnUsePrimKeyCrit Then
                param = cmd.CreateParameter()
                param.ParameterName = conPrimKeyValParamName
                param.SourceColumn = strPrimKeyFldName
                ' For Access, a Date key value is cut to whole seconds so it compares equal to
                ' the stored value.
                If intDBSysID = DBSysEnum.MSAccess AndAlso
                   objPrimKeyVal.GetType Is GetType(Date) AndAlso
                   Not objPrimKeyVal Is DBNull.Value Then
                    '== for MS-Access we limit the time value to seconds and 
                    '   remove the milliseconds, else the crit value will not match
                    param.Value = clsDateTime.LimitDateTimeOnSeconds(CDate(objPrimKeyVal), True, Nothing)
                Else
                    param.Value = clsNullAndNothing.Nothing2DBNull(objPrimKeyVal)
                End If

                '== Check if the passed value is DBNull to set or not. If it's NULL and we pass this to the
                '   PrimKey Criteria, the WHERE-condition would always be false and throw an error (Where 1=2)
                If param.Value IsNot DBNull.Value Then
                    '== only add this parameter to the command if it's not NULL.!!!
                    cmd.Parameters.Add(param)
                    intParamCount += 1
                Else
                    '== Crit Value NULL is not added to the Crit Param collection.
                End If
            End If

            '== all needed search criteria for the field values and values are passed by
            '   parameters starting with index 2.
            '   Index 0 is the
            '      Fieldname/TableName/WHERE-Additions(later)...
            '   Index 1 is the strNewFldValue which is handled separately in the UpdateRecord Function
            Dim intCritParamCount As Integer
            ' Crit entries come in groups: (Name, Value) or (Name, Value, Operator). For
            ' example, {"City", "Bonn", "=", "Zip", "53", "LIKE"} is read with step 3 as two
            ' groups. Only the name and value are read here.
            intCritParamCount = IIf(blnMoreCritOperatorsGiven, 3, 2)
            intValCount = 0
            If intFldNamesAndValuesCritCount > 0 Then
                ' The loop reads i+1 for each group, so the array must hold whole groups. A
                ' trailing name without its value raises, and the call returns -1.
                For i = 0 To objFldNamesAndValuesForCrit.Length - 1 Step intCritParamCount
                    intValCount += 1

                    Dim strFldName As String = objFldNamesAndValuesForCrit(i)
                    Dim objValue As Object = clsNullAndNothing.Nothing2DBNull(objFldNamesAndValuesForCrit(i + 1))

                    '== Check if the passed value is DBNull to set or not. If it's NULL and we pass this to the
                    '   Crit-Filter, the WHERE-condition would always be false and throw an error (Where 1=2)
                    If objValue IsNot DBNull.Value Then
                        '== only add this parameter to the command if it's not NULL.!!!
                        param = cmd.CreateParameter()
                        ' intValCount counts every group, including NULL ones that are
                        ' skipped, so the suffix shows the group's position rather than how
                        ' many parameters were added. For example, if the second pair is NULL,
                        ' the third pair still gets "_CritVal_3".
                        param.ParameterName = "@" & strFldName & "_CritVal_" & intValCount.ToString
                        param.SourceColumn = strFldName

                        ' For Access, Date crit values are cut to whole seconds, as with the
                        ' key value.
                        If intDBSysID = DBSysEnum.MSAccess AndAlso
                           objValue.GetType Is GetType(Date) AndAlso
                           Not objValue Is DBNull.Value Then
                            '== for MS-Access we limit the time value to seconds and 
                            '   remove the milliseconds, else the crit value will not match
                            param.Value = clsDateTime.LimitDateTimeOnSeconds(CDate(objValue), True, Nothing)
                        Else
                            param.Value = objValue
                        End If
                        cmd.Parameters.Add(param)
                        intParamCount += 1
                    Else
                        '== Crit Value NULL is not added to the Crit Param collection.
                    End If
                Next
            End If


            '== now add all passed param-name / param-value pairs to the command as Crit-values
            If blnUseMoreCrit Then
                ' Pairs here are (ParamName, Value). Names are used as given, so they must
                ' already carry the @ and match the names in strMoreCrit. Unlike the other
                ' crits, NULL values are added here too.
                If Not objMoreCritParamNamesAndValues Is Nothing AndAlso
                   objMoreCritParamNamesAndValues.Length > 0 Then
                    For i = 0 To objMoreCritParamNamesAndValues.Length - 1 Step 2
                        Dim strParamName As String = objMoreCritParamNamesAndValues(i)
                        Dim objParamValue As Object = clsNullAndNothing.Nothing2DBNull(objMoreCritParamNamesAndValues(i + 1))
                        param = cmd.CreateParameter()
                        param.ParameterName = strParamName
                        ' For Access, Date values are cut to whole seconds, as with the other
                        ' crits.
                        If intDBSysID = DBSysEnum.MSAccess AndAlso
                           objParamValue.GetType Is GetType(Date) AndAlso
                           Not objParamValue Is DBNull.Value Then
                            '== for MS-Access we limit the time value to seconds and 
                            '   remove the milliseconds, else the crit value will not match
                            param.Value = clsDateTime.LimitDateTimeOnSeconds(CDate(objParamValue), True, Nothing)
                        Else
                            param.Value = objParamValue
                        End If
                        cmd.Parameters.Add(param)
                        intParamCount += 1
                    Next
                Else
                    '== do nothing
                End If
            Else
                '== do nothing
            End If

            ' The count includes the key parameter only when it was added, so callers cannot
            ' derive it from the input lengths.
            FillCritStringParameters = intParamCount

        Catch ex As Exception
            ' Callers check blnError rather than the -1, since a count of 0 is also valid.
            blnError = True
            clsErrHandler.DisplayError(ex)
            Return -1
        Finally

        End Try


    End Function


    ''' <summary>
    ''' Update a record in a DB - for a Switch variant ( e.g Access ) or for a SQL-Server.
    ''' Optional a value can be passed from the operator and will be set in the underlying
    ''' dataset- so it is possible to link this data SET with a grid or a form so the user
    ''' is updated instantly with the results.
    ''' Via strMoreCrit a customized filter clause can be passed, all filters in the
    ''' string must be on a passed field {p:NamOfField123}, where NamOfField123 is the
    ''' fieldname the user wants to add to his sql WHERE-condition. Based on the curent
    ''' DB-Type these {p:FldName} will be translated to ?, for MS SQLServer and MS Access
    ''' based DBs. If other types of DBs should be supported by these procedures, the
    ''' procedure MSS2AccessCrit must be enhanced/ modified.
    ''' All fieldnames in the Crit-Param strings and in the Fld-Name strings are checked
    ''' agains the FldNameBlackList and if they are there, they take decected and an
    ''' expected will be thrown.
    ''' If strPrimKeyFldName, strPrimKeyFld and FldNamesAndValuesForCrit are "", NULL or
    ''' of lenn 0 and also strMoreCrit = "" , an ERROR will be thrown EXCEPTION!!!, to
    ''' prevent the user from updating more than 000's of records by accident !!!.
    ''' If no records must be filtered, then a "1=1" (true) must be passed to secure the
    ''' statement.
    ''' </summary>
    ''' <param name="cnn">the OpenDB Connection</param>
    ''' <param name="objFldNamesAndValuesToSet">Param Array with Values and fieldnames to set.</param>
    ''' <param name="strTblName">the db tablename</param>
    ''' <param name="strPrimKeyFldName">case sensitive field name of the primary key field, key can be string or an integer</param>
    ''' <param name="objPrimKeyVal">the primary key value to use for the update</param>
    ''' <param name="objFldNamesAndValuesForCrit">Param Array with Values and fieldnames to build the crit for the fileter.</param>
    ''' <param name="strMoreCrit">a crit-string, combined with an AND to the other cteria</param>
    ''' <param name="objMoreCritParamNamesAndValues">params and values for customized crit strings. p's which all start with a @ sign.</param>
    ''' <param name="blnAllowExecWithoutCrit">
    ''' IF the update statement is executed OUTSIDE of a transaction, the update statement
    ''' can be executed without critera, so all records of a table will be updated.
    ''' So that this is not possible by mistake the explicit adding of this parameter is
    ''' forced that the statement can be exected. Secured by this the blnAllowExecWithoutCrit
    ''' must be true to be able to execute update records without crit.
    ''' </param>
    ''' <param name="ta"></param>
    ''' <returns>Returns the number of records updating by the Stmt</returns>
    ''' <history>
    ''' 19.02.2020  Fixed Bug: not adding MoreCrit in UpdateRecordToDB
    ''' </history>
    <System.Runtime.InteropServices.ComVisible(False)>
    Public Shared Function UpdateRecordToDB(ByVal cnn As System.Data.Common.DbConnection,
                                            ByVal objFldNamesAndValuesToSet() As Object,
                                            ByVal strTblName As String,
                                            Optional ByVal strPrimKeyFldName As String = "",
                                            Optional ByVal objPrimKeyVal As Object = Nothing,
                                            Optional ByVal objFldNamesAndValuesForCrit() As Object = Nothing,
                                            Optional ByVal strMoreCrit As String = "",
                                            Optional ByVal objMoreCritParamNamesAndValues() As Object = Nothing,
                                            Optional ByVal blnAllowExecWithoutCrit As Boolean = False,
                                            Optional ByVal ta As System.Data.Common.DbTransaction = Nothing) As Integer

        ' Builds and runs UPDATE [tbl] SET [f] = @f_SetVal_n, ... with an optional WHERE
        ' clause. Returns the rows affected, 0 when there is nothing to set, and -1 on any
        ' error after it is shown.
        Dim strSQL As New StringBuilder("")
        Dim intAddedParamCount As Integer
        Dim strFldNamesToSet() As String
        Dim intValCount As Integer
        Dim objOutValues() As Object
        Dim cmd As DbCommand = Nothing
        Dim objCnnOpenRet As CnnOpenRetEnum
        Dim intRecsUpdated As Integer = -1
        Dim strCritString As String = ""
        Dim blnUsePrimKeyCrit As Boolean = False
        Dim blnUseMoreCrit As Boolean = False
        Dim intFldNamesAndValuesCritCount As Integer
        Dim intDBSysID As DBSysEnum = DBSysEnum.NotDefined
        Dim blnAbortDueToError As Boolean = False
        Dim strFullCmd As String = ""
        Dim intCmdValCount As Integer = 0
        Dim strPrimKeyCritParamName As String  'only for access a parameter is used, for SQL Server a Variable can also be used
        Dim strCritDef As String
        Dim blnMoreCritOperatorsGiven As Boolean       '== if false, the crit count for objFldNamesAndValuesForCrit() (Name, Value) -> 2, if true (Name, Value, Operator) -> 3
        Dim param As DbParameter
        Try
            '== first test parameters for errors and correct counts ======================================================================================
            If objFldNamesAndValuesToSet Is Nothing OrElse
               objFldNamesAndValuesToSet.Length = 0 Then
                '== quit, no params to set are given ==
                Return 0
            ElseIf (objFldNamesAndValuesToSet.Length Mod 2) <> 0 Then
                ' Values to set are (Name, Value) pairs. For example, {"Qty", 5, "Price", 2.5}
                ' has 4 entries, so an odd count means a name lost its value.
                Throw New Exception("Die Anzahl der Parameter für die Liste der Feldnamen und deren Values muss immer eine gerade Anzahl sein, da zu jedem Feldnamen genau ein Value mit übergeben werden muss!" & vbNewLine &
                                    "Die Anzahl bei diesem Aufruf ist ungerade und beträgt " & objFldNamesAndValuesToSet.Length.ToString() & ".")
            End If
            If String.IsNullOrEmpty(strTblName) Then
                Throw New Exception("Für einen Update-Befehl muss ein Tabellenname übergeben werden! Dieser fehlt.")
            End If

            '== do build the string name for the primary key filter parameter, has to be done first to get the right name for the crit string generation. ==
            intDBSysID = GetDBSystemIDFromConnectionType(cnn)
            ' Any system id not above zero is treated as unknown, and nothing is sent to the
            ' database.
            If intDBSysID <= 0 Then
                Throw New Exception("Aus der Connection konnte das Datenbank-System nicht abgeleitet werden- bzw. das Datenbank-System ist nicht implementiert!")
            End If

            ' FillCritStringParameters always names the key parameter with this constant, so
            ' the crit string must be built with the same name or the key filter gets no
            ' value.
            strPrimKeyCritParamName = conPrimKeyValParamName
            '== for MS-Access as well as for MS-SQLServer we use the name of the parameter
            '   to create the filter which must be identically with the one in the command!

            '== Update all DB-Parameters to set into arrays, one for the fieldnames-list and one
            '   for the values to set, which correspond to the index of the fieldnames array.
            strCritDef = "1=2"
            strCritString = BuildCritString(strPrimKeyFldName,
                                            objPrimKeyVal,
                                            strPrimKeyCritParamName,
                                            objFldNamesAndValuesForCrit,
                                            strMoreCrit,
                                            objMoreCritParamNamesAndValues,
                                            blnMoreCritOperatorsGiven,
                                            blnUsePrimKeyCrit,
                                            intFldNamesAndValuesCritCount,
                                            blnUseMoreCrit,
                                            blnAbortDueToError, strCritDef, False)

            ' BuildCritString reports its failure through the ByRef blnAbortDueToError.
            If blnAbortDueToError Then
                Throw New Exception("Error bei der Generierung des SQL-Kriterien-Ausdrucks!" & vbNewLine &
                                                    "Der Update-Command wird nicht ausgeführt.")
            End If

            ' The guard fires only when there is no key crit, no field crit and no extra crit.
            ' With blnAllowExecWithoutCrit set, the WHERE clause is left out and every row of
            ' the table is updated.
            If Not blnUsePrimKeyCrit AndAlso intFldNamesAndValuesCritCount <= 0 AndAlso
               Not blnUseMoreCrit Then
                '== no crit at all given ==
                If Not blnAllowExecWithoutCrit Then
                    Throw New Exception("Das Ausführen der Datenbank-Update-Anweisung OHNE Angabe von Kriterien (WHERE...) ist aus Sicherheisgründen nur möglich, wenn zusätzlich der entsprechende 'Allow-Parameter' aktiv auf TRUE gesetzt wird!")
                End If
            End If

            ' Six entries give three fields: 6 / 2 = 3.
            intValCount = CInt(objFldNamesAndValuesToSet.Length / 2)
            ReDim strFldNamesToSet(intValCount - 1)
            ' Names sit at even indexes, and i - i / 2 equals i / 2. For example, i = 4 gives
            ' slot 2. Each name must be non-Nothing, or ToString raises and the call returns
            ' -1.
            For i As Integer = 0 To objFldNamesAndValuesToSet.Length - 1 Step 2
                strFldNamesToSet(i - i / 2) = objFldNamesAndValuesToSet(i).ToString.Trim
            Next

            ReDim objOutValues(intValCount - 1)
            ' Values sit at odd indexes. For example, i = 3 goes to slot (3 - 1) / 2 = 1, next
            ' to its name.
            For i As Integer = 1 To objFldNamesAndValuesToSet.Length - 1 Step 2
                If intDBSysID = DBSysEnum.MSAccess AndAlso
                   Not objFldNamesAndValuesToSet(i) Is Nothing AndAlso
                   Not objFldNamesAndValuesToSet(i) Is DBNull.Value AndAlso
                   objFldNamesAndValuesToSet(i).GetType Is GetType(Date) Then
                    '== bei Access löscht man alles ab den Sekunden und verwendet nur date+time bis auf die Sekunde genau, bei SQLSERVER kann man mit z.B. ...
                    '   if the target field is a DateTime2-Field, the filter and all must be limited on Seconds, and the milliseconds must be deleted.
                    objOutValues((i - 1) / 2) = clsDateTime.LimitDateTimeOnSeconds(CDate(objFldNamesAndValuesToSet(i)), True, Nothing)
                Else
                    objOutValues((i - 1) / 2) = clsNullAndNothing.Nothing2DBNull(objFldNamesAndValuesToSet(i))
                End If
            Next

            '== DO NOT FORGET THE PRIM KEY VALUE FOR THE WHERE clause, if strPrimKeyFldName and objPrimKeyVal is supplied ==
            strSQL.Append("UPDATE [" & strTblName & "] SET ")
            intCmdValCount = 0
            For i As Integer = 0 To strFldNamesToSet.Length - 1
                intCmdValCount += 1
                ' Set parameters are numbered from 1 and use "_SetVal_", so a field can be set
                ' and filtered in one command without a name clash. For example, "[Qty] =
                ' @Qty_SetVal_1".
                strSQL.Append("[" & strFldNamesToSet(i) & "] = ").Append("@" & strFldNamesToSet(i) & "_SetVal_" & intCmdValCount.ToString & ", ")
            Next
            '== trennende Kommas aus dem Stmnt entfernen === letzte zwei Zeichen entfeernen ==

            strSQL.Remove(strSQL.Length - 2, 2)     '= ", ".Length = 2
            ' With no crit string, no WHERE is added. This is reached only when the guard
            ' above allowed it.
            If Not String.IsNullOrEmpty(strCritString) Then
                strSQL.Append(vbNewLine & "WHERE" & vbNewLine & strCritString)
            End If


            cmd = cnn.CreateCommand
            cmd.CommandText = strSQL.ToString
            ' The transaction must belong to cnn. Otherwise ADO.NET refuses to run the
            ' command.
            If Not ta Is Nothing Then
                cmd.Transaction = ta
            End If
            ' Set parameters are added before the crit parameters because the SET clause comes
            ' before WHERE. The summary says placeholders become ? for Access, and OleDb binds
            ' ? by position, not by name, so this order must match the text.
            intCmdValCount = 0
            For i As Integer = 0 To objOutValues.Length - 1
                intCmdValCount += 1
                param = cmd.CreateParameter()
                param.ParameterName = "@" & strFldNamesToSet(i) & "_SetVal_" & intCmdValCount.ToString
                param.SourceColumn = strFldNamesToSet(i)
                param.Value = objOutValues(i)
                ' For Access, Decimal values are sent as DbType.Currency. A DBNull value has
                ' its own type and keeps the default.
                If intDBSysID = DBSysEnum.MSAccess Then
                    If objOutValues(i).GetType Is GetType(Decimal) Then
                        param.DbType = DbType.Currency
                    End If
                End If
                cmd.Parameters.Add(param)
            Next
            '== add the crit value parameters to the update string
            intAddedParamCount = FillCritStringParameters(cmd,
                                                          intDBSysID,
                                                          strPrimKeyFldName,
                                                          objPrimKeyVal,
                                                          blnUsePrimKeyCrit,
                                                          intFldNamesAndValuesCritCount,
                                                          blnUseMoreCrit,
                                                          blnMoreCritOperatorsGiven,
                                                          objFldNamesAndValuesForCrit,
                                                          objMoreCritParamNamesAndValues,
                                                          blnAbortDueToError)


            If blnAbortDueToError Then
                Throw New Exception("Error beim Füllen der Kriterien-Parameter für den Command!")
            End If

            ' The open state is kept so CloseCnnIfOpenedBefore can be given it after the
            ' command runs.
            objCnnOpenRet = OpenCnn(cnn)
            '== mit cmd.ExecuteNonquery() - Befehl wird, wenn vom DB-Typ unterstützt, der betroffene Record/Reocrds gleich verändert.
            intRecsUpdated = cmd.ExecuteNonQuery()
            CloseCnnIfOpenedBefore(cnn, objCnnOpenRet, False)

            Return intRecsUpdated
        Catch ex As Exception
            CloseCnnIfOpenedBefore(cnn, objCnnOpenRet, False)
            clsErrHandler.DisplayError(ex)
            ' -1 is returned for every failure. The error has already been shown, so callers
            ' only need to test the value.
            Return -1
        End Try

    End Function


    ''' <summary>
    ''' Update a record in a DB depending on the data in a given DataRow.
    ''' - for a Switch variant (i.e Access ) or for a SQL-Server.
    ''' The Where condition is filtered by the primary key and if not supplied by
    ''' the name and type of the index- or primary key of the given dataTable.
    ''' If the table name is not supplied, this will also be filled with the
    ''' dataTable Name of the given Data Row.
    ''' To improve the handling in a grouping situation, names or Columns to ignore
    ''' can be set with a list of columns to skip filling.
    ''' This avoids setting these cols to dbnull. So if in a fields grouping context
    ''' is added to the repeature filed, it may not be set to NULL, because to groups
    ''' will be combined via this field, so it must have a value so that the groups
    ''' can be splitted.
    ''' The values to set by this DB function, are the Current Values except the
    ''' PrimKeyValue for the criterial, which is taken from the original rows version.
    ''' This method is mainly for use with the dynamic dataset functions that allow
    ''' </summary>
    ''' <param name="cnn">the OpenDB Connection</param>
    ''' <param name="dr">the dataRow with the values to set and the dataset to update</param>
    ''' <param name="strTblName">the db tablename- optional. If not supplied the name of the underlying table is used.</param>
    ''' <param name="strPrimKeyFldName">
    ''' case sensitive field name of the primary key field, key can be string or an integer- optional. 
    ''' If not supplied, the index- or primary key from the underlying table is used.
    ''' </param>
    ''' <param name="SkipColumnNameList">if given these columns will not be set with the values from the row.</param>
    ''' <param name="blnSyncDataRowToDBValuesAfterUpd">
    ''' If this is set to TRUE the data row is updatet with the values from the DB (twice DB-Acess).
    ''' If it is set to false and Values in the data Row are changed by triggers or similar actions
    ''' in the DB, this DataRow may not correspond to the data in the DB and if another update with
    ''' this dataset row is issued, the from the user actions - and from the trigger actions changed
    ''' fields may be reset to the values from before the triggers recalculated them.
    ''' If this field is TRUE, then the fields recalculated or changed in the DB-Row are reflected
    ''' in the DataRow and can so be used to be reflected by the user GUI.
    ''' </param>
    ''' <returns>Returns the number of records updating by the Stmt</returns>
    ''' <history>
    ''' 06.01.2014  generated
    ''' </history>
    Public Shared Function UpdateRecordToDB(ByVal cnn As System.Data.Common.DbConnection,
                                            ByVal dr As System.Data.DataRow,
                                            Optional ByVal strTblName As String = "",
                                            Optional ByVal strPrimKeyFldName As String = "",
                                            Optional ByVal SkipColumnNameList As List(Of String) = Nothing,
                                            Optional ByVal blnSyncDataRowToDBValuesAfterUpd As Boolean = False,
                                            Optional ByVal ta As System.Data.Common.DbTransaction = Nothing) As Integer

        Dim objFldNamesAndValuesToSet() As Object = Nothing
        Dim lstFldNamesAndValuesToSet As New List(Of Object)
        Dim dc As DataColumn = Nothing
        Dim dt As DataTable = Nothing
        Dim objPrimKeyVal As Object = Nothing
        Dim lstKeyCrit As New List(Of Object)
        Dim intRecsUpdated As Integer

        Try

            ' The row must belong to a table, which supplies the table name and the key
            ' columns.
            dt = dr.Table
            If dt Is Nothing Then
                Throw New Exception("Die übergebene DataRow ist aktuell noch keiner DataTable zugeordnet!" & vbNewLine &
                                    "Dies ist für die Ausführung dieser Methode jedoch zwingend erforderlich!")
            End If
            If String.IsNullOrEmpty(strTblName) Then
                strTblName = dt.TableName
            End If

            ' Key columns are joined with commas, for example "OrderID,LineNo". With no
            ' primary key and no name passed, Substring gets length -1 and raises, so the call
            ' returns -1. A key of two or more columns is passed as name/value crits instead,
            ' for example {"OrderID", 5, "LineNo", 2}, and the joined name is dropped.
            If String.IsNullOrEmpty(strPrimKeyFldName) Then
                '== try to use the tables PRIMARY-KEY to get the key fields.
                For Each dc In dt.PrimaryKey
                    strPrimKeyFldName &= dc.ColumnName & ","
                    If dt.PrimaryKey.Length > 1 Then lstKeyCrit.AddRange({dc.ColumnName, dr.Item(dc, DataRowVersion.Original)})
                Next
                strPrimKeyFldName = strPrimKeyFldName.Substring(0, strPrimKeyFldName.Length - 1) '== remove the last , from the string.
                If lstKeyCrit.Count > 0 Then strPrimKeyFldName = ""
            End If
            ' The key value comes from the Original version, so a row whose key was edited in
            ' memory still finds its database record. A row in Added state has no Original
            ' version, and this line raises.
            If lstKeyCrit.Count = 0 Then objPrimKeyVal = dr.Item(strPrimKeyFldName, DataRowVersion.Original)

            '== get the current values and fill them to the params for the update
            lstFldNamesAndValuesToSet = GetDataRowChangedColumNamesAndValues(dr, DataRowChangedColumnValuesRetModeEnum.ColNameCurrentValue, SkipColumnNameList)

            ' The list is a flat name, value, name, value sequence, which is the layout the
            ' array overload expects.
            objFldNamesAndValuesToSet = lstFldNamesAndValuesToSet.ToArray


            ' Only the key crit, or the key columns' crits, is passed. If no column changed, the
            ' array is empty and the overload returns 0 without touching the database.
            intRecsUpdated = UpdateRecordToDB(cnn, objFldNamesAndValuesToSet, strTblName, strPrimKeyFldName, objPrimKeyVal,
                                              lstKeyCrit.ToArray, ta:=ta)

            ' The sync reads the key from the Current version, so after a key change it finds
            ' the row under its new key.
            If blnSyncDataRowToDBValuesAfterUpd Then
                '== Refresh the values from the DB to the datarow, so that if dataBase triggers have changed
                '   values from the update, they are also in the dataRow to avoid later overwriting of the trigger-values.
                '   Important in a dataSet-Filling environment, but may be also useful in other cases.
                '== example for changing values by a db-trigger: A value is only allowed to be set if all subvalues are 
                '   filled; e.g. if the firmname is updated, it only is allowed if firmname, postal code and city are not
                '   empty. If so the trigger will change the firmname to a correct state, named  ==<<[ InValid ]>>== that is 
                '   well known for the user and will prevent him from changing the record to run into problems.
                SyncDataRowToDBValues(cnn, dr, strTblName, strPrimKeyFldName)
            End If

            Return intRecsUpdated
        Catch ex As Exception
            clsErrHandler.DisplayError(ex)
            Return -1
        Finally

        End Try

    End Function



    '=======================================================================================================
    '== DataRow Based DB Rec - Functions
    '=======================================================================================================
    '== DB Update an entry with DataRow Value
    '=======================================================================================================

    '=======================================================================================================
    '== DB Delete an entry
    '=======================================================================================================

    Public Shared Function DeleteRecordInDB(ByVal cnn As System.Data.Common.DbConnection,
                                            ByVal strTblName As String,
                                            Optional ByVal strPrimKeyFldName As String = "",
                                            Optional ByVal objPrimKeyVal As Object = Nothing,
                                            Optional ByVal objFldNamesAndValuesForCrit() As Object = Nothing,
                                            Optional ByVal strMoreCrit As String = "",
                                            Optional ByVal objMoreCritParamNamesAndValues() As Object = Nothing,
                                            Optional ByVal blnAllowExecWithoutCrit As Boolean = False,
                                            Optional ByVal ta As System.Data.Common.DbTransaction = Nothing) As Integer

        ' Builds and runs DELETE FROM tbl with an optional WHERE clause. The table name is not
        ' bracketed here, so names that need brackets must carry them. Returns the rows
        ' deleted, or -1 on error.
        Dim strSQL As New StringBuilder("")
        Dim cmd As DbCommand
        Dim objCnnOpenRet As CnnOpenRetEnum
        Dim intRecsDeleted As Integer = -1
        Dim strCritString As String = ""
        Dim blnUsePrimKeyCrit As Boolean = False
        Dim intFldNamesAndValuesCritCount As Integer
        Dim blnUseMoreCrit As Boolean
        Dim blnMoreCritOperatorsGiven As Boolean
        Dim intDBSysID As DBSysEnum = DBSysEnum.NotDefined
        Dim blnAbortDueToError As Boolean = False
        Dim strFullCmd As String = ""
        Dim intCmdValCount As Integer = 0
        Dim strPrimKeyCritParamName As String  'only for access a parameter is used, for SQL Server a Variable can also be used
        Dim strCritDef As String
        Dim intAddedParamCount As Integer
        Try
            '== first test parameters for errors and correct counts ======================================================================================
            If String.IsNullOrEmpty(strTblName) Then
                Throw New Exception("Der Tabellenname muss beim Löschen eines Datensatzes angegeben werden!")
            End If


            intDBSysID = GetDBSystemIDFromConnectionType(cnn)
            If intDBSysID <= 0 Then
                Throw New Exception("Aus der Connection konnte das Datenbank-System nicht abgeleitet werden- bzw. das Datenbank-System ist nicht implementiert!")
            End If


            strPrimKeyCritParamName = conPrimKeyValParamName
            '== for MS-Access as well as for MS-SQLServer we use the name of the parameter
            '   to create the filter which must be identically with the one in the command!



            '== Update all DB-Parameters to set into arrays, one for the fieldnames-list and one
            '   for the values to set, which correspond to the index of the fieldnames array.
            strCritDef = "1=2"
            strCritString = BuildCritString(strPrimKeyFldName,
                                            objPrimKeyVal,
                                            strPrimKeyCritParamName,
                                            objFldNamesAndValuesForCrit,
                                            strMoreCrit,
                                            objMoreCritParamNamesAndValues,
                                            blnMoreCritOperatorsGiven,
                                            blnUsePrimKeyCrit,
                                            intFldNamesAndValuesCritCount,
                                            blnUseMoreCrit,
                                            blnAbortDueToError, strCritDef, False)
            If blnAbortDueToError Then
                Throw New Exception("Error bei der Generierung des SQL-Kriterien-Ausdrucks!" & vbNewLine &
                                    "Der Update-Command wird nicht ausgeführt.")
            End If


            ' The guard fires only when there is no key crit, no field crit and no extra crit.
            ' With blnAllowExecWithoutCrit set, the WHERE clause is left out and every row of
            ' the table is deleted.
            If Not blnUsePrimKeyCrit AndAlso intFldNamesAndValuesCritCount <= 0 AndAlso
               Not blnUseMoreCrit Then
                '== no crit at all given ==
                If Not blnAllowExecWithoutCrit Then
                    Throw New Exception("Das Ausführen der Datenbank-Delete-Anweisung OHNE Angabe von Kriterien (WHERE...) ist aus Sicherheisgründen nur möglich, wenn zusätzlich der entsprechende 'Allow-Parameter' aktiv auf TRUE gesetzt wird!")
                End If
            End If


            '== DO NOT FORGET THE PRIM KEY VALUE FOR THE WHERE clause, if strPrimKeyFldName and objPrimKeyVal is supplied ==
            strSQL.Append("DELETE FROM " & strTblName)

            If Not String.IsNullOrEmpty(strCritString) Then
                strSQL.Append(vbNewLine & "WHERE" & vbNewLine & strCritString)
            End If

            ' Debug.Print only writes in DEBUG builds. The text shows placeholders, not
            ' values.
            Debug.Print(strSQL.ToString)

            cmd = cnn.CreateCommand
            cmd.CommandText = strSQL.ToString
            If Not ta Is Nothing Then
                cmd.Transaction = ta
            End If

            intAddedParamCount = FillCritStringParameters(cmd,
                                                          intDBSysID,
                                                          strPrimKeyFldName,
                                                          objPrimKeyVal,
                                                          blnUsePrimKeyCrit,
                                                          intFldNamesAndValuesCritCount,
                                                          blnUseMoreCrit,
                                                          blnMoreCritOperatorsGiven,
                                                          objFldNamesAndValuesForCrit,
                                                          objMoreCritParamNamesAndValues,
                                                          blnAbortDueToError)


            If blnAbortDueToError Then
                Throw New Exception("Error beim Füllen der Kriterien-Parameter für den Command!")
            End If

            objCnnOpenRet = OpenCnn(cnn)
            '== mit cmd.ExecuteNonquery() - Befehl wird, wenn vom DB-Typ unterstützt, der betroffene Record/Reocrds gleich verändert.
            intRecsDeleted = cmd.ExecuteNonQuery()
            CloseCnnIfOpenedBefore(cnn, objCnnOpenRet, False)

            Return intRecsDeleted
        Catch ex As Exception
            CloseCnnIfOpenedBefore(cnn, objCnnOpenRet, False)
            clsErrHandler.DisplayError(ex)
            Return -1
        End Try

    End Function


    ''' <summary>
    ''' delete a record in the DB depending on the dataRow that will be deleted from the dataset.
    ''' If strTblName is not given the datRowChanged.table.tablename is used.
    ''' If strPrimKeyName is ot given the primary- or index-key is used for filtering the record.
    ''' </summary>
    ''' <param name="cnn">the connection to use</param>
    ''' <param name="dr">the datarow</param>
    ''' <param name="strTblName"></param>
    ''' <param name="strPrimKeyFldName"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' 06.01.2014  added Ta
    ''' </remarks>
    Public Shared Function DeleteRecordInDB(ByVal cnn As System.Data.Common.DbConnection,
                                            ByVal dr As System.Data.DataRow,
                                            Optional ByVal strTblName As String = "",
                                            Optional ByVal strPrimKeyFldName As String = "",
                                            Optional ByVal ta As System.Data.Common.DbTransaction = Nothing) As Integer
        Dim objPrimKeyVal As Object = Nothing
        Dim lstKeyCrit As New List(Of Object)
        Dim dt As DataTable = Nothing       '== the datatable from the dataRow, if data have to be determined.
        Try

            ' The table is fetched only when a name or key is missing, so a detached row works
            ' if both are passed.
            If String.IsNullOrEmpty(strTblName) Then
                dt = dr.Table
                If dt Is Nothing Then
                    Throw New Exception("Die übergebene DataRow ist aktuell noch keiner DataTable zugeordnet!" & vbNewLine &
                                        "Dies ist für die Ausführung dieser Methode jedoch zwingend erforderlich, wenn der Tabellenname nicht explizit übergeben wird!")
                End If
                strTblName = dt.TableName
            End If

            ' A key of two or more columns is passed as name/value crits, each column with its
            ' original value, and the joined name is dropped.
            If String.IsNullOrEmpty(strPrimKeyFldName) Then
                If dt Is Nothing Then dt = dr.Table
                For Each dcPrimKey As DataColumn In dt.PrimaryKey
                    strPrimKeyFldName &= dcPrimKey.ColumnName & ","
                    If dt.PrimaryKey.Length > 1 Then lstKeyCrit.AddRange({dcPrimKey.ColumnName, dr.Item(dcPrimKey, DataRowVersion.Original)})
                Next
                strPrimKeyFldName = strPrimKeyFldName.Substring(0, strPrimKeyFldName.Length - 1) '== remove the last , from the string.
                If lstKeyCrit.Count > 0 Then strPrimKeyFldName = ""
            End If
            ' A row marked Deleted only exposes its Original version, so reading the key from
            ' Original lets this work for deleted rows. An Added row has no Original version,
            ' and this line raises.
            If lstKeyCrit.Count = 0 Then objPrimKeyVal = dr.Item(strPrimKeyFldName, DataRowVersion.Original)

            Return DeleteRecordInDB(cnn, strTblName, strPrimKeyFldName, objPrimKeyVal, lstKeyCrit.ToArray, ta:=ta)
        Catch ex As Exception
            clsErrHandler.DisplayError(ex)
            Return -1
        Finally

        End Try
    End Function


    '=======================================================================================================
    '== DataRow Based DB Rec - Function
    '=======================================================================================================
    '== DB Delete an entry with DataRow Value
    '=======================================================================================================


    ''' <summary>
    ''' Reads the record data from the DB and reflects them to the DataRow.
    ''' Depending ont the parameter this is done on all columns or on a list of columns,
    ''' that must not exist in all tables but will be ignored if not.
    ''' </summary>
    ''' <param name="cnn">The connection to the DB</param>
    ''' <param name="dr">the datarow to sync</param>
    ''' <param name="strTblName">if empty or Null, the datarow table name property is used with the given primkey value</param>
    ''' <param name="strPrimKeyFldName">if empty or Null, the datarow primrary key is used to filter the DB-Record and get its values</param>
    ''' <param name="SkipColumnNameList">A ong list of columns that will be NOT synced.</param>
    ''' <param name="blnDoAcceptChanges"></param>
    ''' <param name="intDataRowVersionToUseForPrimKeyVal">The data of wich row version shall the PrimKey value be used to pull the values?</param>
    ''' <returns>The number of Values updated or -1 if an error occurs</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' 06.01.2014  added the SkipColumnNameList arr of fields to skip synch, also enabling updatev groupings to be viewd without ending in other gropoies due this primary key field being set to null
    ''' 17.02.2015  added missing return for -1 case
    ''' 19.04.2016  repaired an error in the value comparing
    ''' 28.04.2016  added the return of the Value-Transfer-Count
    ''' </history>
    <System.Runtime.InteropServices.ComVisible(False)>
    Public Shared Function SyncDataRowToDBValues(ByVal cnn As System.Data.Common.DbConnection,
                                                ByVal dr As System.Data.DataRow,
                                                Optional ByVal strTblName As String = "",
                                                Optional ByVal strPrimKeyFldName As String = "",
                                                Optional ByVal SkipColumnNameList As List(Of String) = Nothing,
                                                Optional ByVal blnDoAcceptChanges As Boolean = False,
                                                Optional ByVal intDataRowVersionToUseForPrimKeyVal As DataRowVersion = DataRowVersion.Current) As Integer

        Dim datReader As System.Data.Common.DbDataReader = Nothing
        Dim cmd As DbCommand
        Dim objCnnOpenRet As CnnOpenRetEnum
        Dim objAddP As DbParameter
        Dim dc As DataColumn
        Dim intValuesUpdated As Integer
        Try
            If String.IsNullOrEmpty(strTblName) Then
                strTblName = dr.Table.TableName
            End If
            If String.IsNullOrEmpty(strPrimKeyFldName) Then
                ' Only a single-column key is supported. A table with no primary key fails at
                ' PrimaryKey(0), and the call returns -1.
                If dr.Table.PrimaryKey.Length > 1 Then
                    Throw New Exception("Der Primary-Key der Tabelle besteht aus mehr als einem Feld. Dies wird derzeit von dieser Procedure noch nicht unterstützt!")
                Else
                    strPrimKeyFldName = dr.Table.PrimaryKey(0).ColumnName
                End If
            End If

            cmd = cnn.CreateCommand
            ' Names are put in as given, unbracketed. Only the key value is passed as a
            ' parameter.
            cmd.CommandText = "SELECT * FROM " & strTblName & " WHERE " & strPrimKeyFldName & " = " & conPrimKeyValParamName

            objAddP = cmd.CreateParameter
            objAddP.ParameterName = conPrimKeyValParamName
            objAddP.SourceColumn = strPrimKeyFldName
            ' A detached row, for example one from NewRow, keeps its values in the Proposed
            ' version, so that version is used for the key instead of the requested one.
            objAddP.Value = dr.Item(strPrimKeyFldName, CType(IIf(Not dr.RowState = DataRowState.Detached, intDataRowVersionToUseForPrimKeyVal, DataRowVersion.Proposed), DataRowVersion))
            cmd.Parameters.Add(objAddP)

            objCnnOpenRet = OpenCnn(cnn)
            datReader = cmd.ExecuteReader()
            If datReader.HasRows Then
                ' Only the first returned row is read. A non-unique key silently syncs from
                ' whichever row comes first.
                datReader.Read()    '== only one Record to sync. If more than one are returned, the primary key is not defined/ or not unique ==
                With datReader
                    Dim strFldName As String        '== temp holds the current fieldname ==
                    For i As Integer = 0 To .FieldCount - 1
                        strFldName = .GetName(i)
                        ' The string indexer returns Nothing for a column the table does not
                        ' have, so extra database fields are ignored.
                        dc = dr.Table.Columns(strFldName)
                        If Not dc Is Nothing Then
                            ' The key column is matched ignoring case, but
                            ' SkipColumnNameList.Contains is case-sensitive. Skip names must
                            ' match the reader's field name exactly.
                            If dc.ColumnName.Equals(strPrimKeyFldName, StringComparison.OrdinalIgnoreCase) Then
                                '== do not write/ touch the primKey-column ==
                            ElseIf Not SkipColumnNameList Is Nothing AndAlso
                                  SkipColumnNameList.Contains(strFldName) Then
                                '== ignoring this column
                            ElseIf Not dr.Item(dc.Ordinal).Equals(.GetValue(i)) Then
                                ' Only values that differ are written and counted. Writing
                                ' marks an unchanged attached row as Modified.
                                dr.Item(dc.Ordinal) = .GetValue(i)
                                intValuesUpdated += 1
                            End If
                        Else
                            '== this column does not exist in the Table/DataRow, ignore this ==
                        End If
                    Next
                End With
            Else
                '== no record in the db to synchronize with
            End If
            ' The reader is closed before the connection, since a connection with an open
            ' reader cannot be closed cleanly.
            datReader.Close()
            CloseCnnIfOpenedBefore(cnn, objCnnOpenRet, False)

            ' AcceptChanges makes the database values the new Original version. It is skipped
            ' for detached rows and when nothing was written.
            If blnDoAcceptChanges AndAlso intValuesUpdated > 0 AndAlso Not (dr.RowState = DataRowState.Detached) Then
                dr.AcceptChanges()
            End If

            Return intValuesUpdated
        Catch ex As Exception
            ' Values written before the error stay in the row even though -1 is returned. The
            ' reader and the connection this call opened are closed here as well.
            intValuesUpdated = -1
            If Not datReader Is Nothing Then datReader.Close()
            CloseCnnIfOpenedBefore(cnn, objCnnOpenRet, False)
            clsErrHandler.DisplayError(ex)
            Return intValuesUpdated
        End Try

    End Function


    ''' <summary>
    ''' Gets the id (counter) of the last inserted value in a table depending on the db-system that is in use.
    ''' </summary>
    ''' <param name="cnn">the connection to the base to use to get the ID.</param>
    ''' <param name="strIdentitySelect">If supplied and not equal to "", this identitySelect will be used to determine the last db-last-insert-id. Else based on the db-sys-type a stamdard select is used.</param>
    ''' <param name="intRetOnError">the returned val if an error occurs.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.InteropServices.ComVisible(False)>
    Public Shared Function GetDBLastIdentity(ByRef cnn As System.Data.Common.DbConnection,
                                             Optional ByRef strIdentitySelect As String = "",
                                             Optional ByVal intRetOnError As Integer = Integer.MinValue) As Integer



        Try
            Dim cmd As DbCommand
            Dim intLastID As Integer
            Dim intDBSyStemType As DBSysEnum = DBSysEnum.NotDefined

            cmd = cnn.CreateCommand

            intDBSyStemType = GetDBSystemIDFromConnectionType(cnn)

            ' strIdentitySelect is ByRef, so the default select chosen here is written back to
            ' the caller's variable.
            If String.IsNullOrEmpty(strIdentitySelect) Then
                Select Case intDBSyStemType
                    Case DBSysEnum.MSAccess
                        ' For Access, @@IDENTITY is the selector used to read the last counter
                        ' value.
                        strIdentitySelect = "SELECT @@IDENTITY"
                    Case DBSysEnum.MSSQLServer
                        ' This select runs as a batch of its own, where SCOPE_IDENTITY is NULL;
                        ' @@IDENTITY holds the session's last identity, which after a trigger
                        ' that inserts is the trigger's.
                        strIdentitySelect = "SELECT @@IDENTITY"
                    Case Else
                        strIdentitySelect = ""
                        Throw New Exception("Bitte übergeben Sie für die Function 'GetDBLastIdentity' den Identity-Select." & vbNewLine &
                                            "Dieser kann für den übergebenen Connection-Typ nicht automatisch ermittelt werden." & vbNewLine &
                                            cnn.GetType.Name())
                End Select
            Else
                '== use the given selector for further processing ==
            End If

            cmd.CommandText = strIdentitySelect

            ' This call does not open the connection, so the caller must have it open, on the
            ' same session as the insert. The scalar is converted to Integer. A DBNull result
            ' or a value outside Integer range raises, and intRetOnError is returned.
            intLastID = cmd.ExecuteScalar()

            Return intLastID


        Catch ex As Exception
            clsErrHandler.DisplayError(ex)
            Return intRetOnError
        Finally

        End Try

    End Function


    ''' <summary>
    ''' Check if a table with the given name exsists in a given dataset, with other words if the table was added to the dataset.
    ''' For Dynamic Client Side Datasets this can be used to determin if a child must be re-queried or not.
    ''' </summary>
    ''' <param name="ds">The DataSet including the table</param>
    ''' <param name="strTblName">the table to test</param>
    ''' <returns>True if exists, False if not</returns>
    ''' <remarks></remarks>
    <System.Runtime.InteropServices.ComVisible(False)>
    Public Shared Function TableExistsInDataSet(ByVal ds As System.Data.DataSet, ByVal strTblName As String) As Boolean

        Try
            ' Any exception, for example ds being Nothing, reads as not found.
            Return ds.Tables.Contains(strTblName)
        Catch ex As Exception
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Removes a dataTable with the given name from a given dataset.
    ''' </summary>
    ''' <param name="ds">the ds including the table to remove</param>
    ''' <param name="strTableName">the table to be removed</param>
    ''' <returns>True if removed or if the table did not exist, false if an EXCEPTION occurs.</returns>
    ''' <remarks></remarks>
    <System.Runtime.InteropServices.ComVisible(False)>
    Public Shared Function RemoveTableFromDataSet(ByVal ds As System.Data.DataSet, ByVal strTableName As String) As Boolean
        Try
            ' The collection raises ArgumentException for a name it does not hold, which
            ' counts as success here. It raises the same for a table it holds but may not
            ' remove, one in a relation or constraint; that table stays and False is returned.
            ds.Tables.Remove(strTableName)
            Return True
        Catch argEx As ArgumentException When Not ds.Tables.Contains(strTableName)
            '== tablename was not in dataset ==
            Return True
        Catch ex As Exception
            clsErrHandler.DisplayError(ex)
            Return False
        Finally

        End Try
    End Function


    ''' <summary>
    ''' Gets all table names of the tables that are contained in a data set.
    ''' These names can be used to check if a table is already added to the dst
    ''' or if it must be added (e.g. on opening of the collpsible node in the
    ''' schema tree.
    ''' </summary>
    ''' <param name="ds">the dataset to check.</param>
    ''' <param name="blnDoSortNames">If true, the tablenames will be sorted.</param>
    ''' <returns>a list with the tablenames or Nothing if an EXCEPTION occurs.</returns>
    ''' <remarks></remarks>
    <System.Runtime.InteropServices.ComVisible(False)>
    Public Shared Function GetDataSetTableLNameList(ByRef ds As System.Data.DataSet,
                                                    Optional ByVal blnDoSortNames As Boolean = True) As List(Of String)
        Dim ltTNames As New List(Of String)
        Dim tabWork As DataTable

        Try

            For Each tabWork In ds.Tables
                ltTNames.Add(tabWork.TableName)
            Next
            If blnDoSortNames Then
                ' Sort uses the default string comparer of the current culture.
                ltTNames.Sort()
            End If

            Return ltTNames
        Catch ex As Exception
            clsErrHandler.DisplayError(ex)
            Return Nothing
        End Try

    End Function


    ''' <summary>
    ''' FIND A DATARELATION IN A PASSED DATASET DEPENDING ON THE PASSED ARGUMENTS ==
    '''.
    ''' </summary>
    ''' <param name="ds">the dataset to be questioned</param>
    ''' <param name="strTblName">the parent tablename</param>
    ''' <param name="strFldName">the parent fieldname</param>
    ''' <param name="strChildTblName">the childtable name</param>
    ''' <param name="strChildFldName">the chld fieldname</param>
    ''' <param name="strRelName">if given only this relation name will be explicitly checked by the dataset. If the name does not return any relation the question data will be tested.</param>
    ''' <returns>A DataRelation Object or Nothing if it is not existing or no data are passed</returns>
    ''' <remarks></remarks>
    <System.Runtime.InteropServices.ComVisible(False)>
    Public Shared Function FindDataSetRelation(ByVal ds As System.Data.DataSet,
                                               ByVal strTblName As String,
                                               ByVal strFldName As String,
                                               ByVal strChildTblName As String,
                                               ByVal strChildFldName As String,
                                               Optional ByVal strRelName As String = "") As System.Data.DataRelation

        Dim relTmp As DataRelation = Nothing
        Dim blnFound As Boolean = False

        Try
            relTmp = Nothing

            ' strRelName must not be Nothing, or Length raises and Nothing is returned.
            If strRelName.Length > 0 Then
                ' The name indexer returns Nothing for an unknown name, so the search below
                ' still runs.
                relTmp = ds.Relations(strRelName)
            End If

            If Not relTmp Is Nothing Then
                Return relTmp
            Else
            End If

            For Each relTmp In ds.Relations

                System.Diagnostics.Debug.Print(relTmp.RelationName)

                ' Table and column names are compared ignoring case via ToUpper.
                If relTmp.ParentTable.TableName.ToUpper = strTblName.ToUpper Then
                    If relTmp.ChildTable.TableName.ToUpper = strChildTblName.ToUpper Then

                        ' Only the first parent and child column are compared, so a
                        ' multi-column relation matches on its first columns alone.
                        If relTmp.ParentColumns(0).ColumnName.ToUpper = strFldName.ToUpper Then
                            If relTmp.ChildColumns(0).ColumnName.ToUpper = strChildFldName.ToUpper Then
                                blnFound = True
                                Exit For
                            End If
                        End If
                    End If
                End If
            Next

            ' blnFound is needed because a For Each that runs to the end leaves relTmp on the
            ' last relation, which would otherwise be returned even though it does not match.
            If blnFound Then
                Return relTmp
            End If

            Return Nothing      '== nicht gefunden
        Catch ex As Exception
            clsErrHandler.DisplayError(ex)
            Return Nothing
        Finally

        End Try

    End Function


    ''' <summary>
    ''' RETURNS THE AUTO RELATION NAME FOR A RELATION THAT DEPENDS ON THE NAMES OF THE PASSED ARGUMENTS ==
    ''' </summary>
    ''' <param name="strTblName"></param>
    ''' <param name="strFldName"></param>
    ''' <param name="strChildTblName"></param>
    ''' <param name="strChildFldName"></param>
    ''' <param name="strTblFldSepChar"></param>
    ''' <param name="strTblTblSepChar"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.InteropServices.ComVisible(False)>
    Public Shared Function GetRelAutoName(ByVal strTblName As String,
                                       ByVal strFldName As String,
                                       ByVal strChildTblName As String,
                                       ByVal strChildFldName As String,
                                       Optional ByVal strTblFldSepChar As String = "_",
                                       Optional ByVal strTblTblSepChar As String = "__") _
                                                   As String

        ' For example, ("Order", "ID", "Line", "OrderID") with the default separators gives
        ' "Order_ID__Line_OrderID".
        GetRelAutoName = strTblName & strTblFldSepChar & strFldName & strTblTblSepChar & strChildTblName & strTblFldSepChar & strChildFldName

    End Function


End Class
