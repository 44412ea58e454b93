Imports System.Data.OleDb
Imports System.Data.Common

Partial Public Class clsDataSQLTools

#Region "Simple DB Access w/o Cnn-Param"

#End Region 'Simple DB Access w/o Cnn-Param

#Region "DB Access with given Cnn -Param"

#Region "GET Record/Table"

#Region "Get DataTable"

    ''' <summary>Gets a List(Of Object) with pairs of changed ColomnName and OriginalValue-/Current-Value stored in sequence in given list.
    ''' If selected via Par-Param each ColumnName is followed directly by the values based on the values selected via content of Par-Param.</summary>
    ''' <param name="dr">Datarow to scan for changed values in comparisation to the current values.</param>
    ''' <param name="intDataRowChangedColumnValuesRetMode">Try Get OriginalValue first? Or current Value? or both (first original then current)?</param>
    ''' <param name="SkipColumnNameList">Listing of Column Names to skip from value compare (PrimaryKey, immutable fix values, etc.)</param>
    ''' <returns>List(Of Object) with pairs of changed ColomnName and OriginalValue-/Current-Value stored in sequence in given list.</returns>
    <System.Runtime.InteropServices.ComVisible(False)>
    Public Shared Function GetDataRowChangedColumNamesAndValues(ByRef dr As System.Data.DataRow,
                                                                Optional intDataRowChangedColumnValuesRetMode As DataRowChangedColumnValuesRetModeEnum = DataRowChangedColumnValuesRetModeEnum.ColNameCurrentValue,
                                                                Optional SkipColumnNameList As List(Of String) = Nothing
                                                               ) As List(Of Object)

        Dim lst As New List(Of Object)
        Dim dt As System.Data.DataTable
        Dim blnColVal_Changed As Boolean
        Dim coldr As DataColumn
        Dim objOriginalValue, objNewValue As Object
        Dim blnHasSkipColumns As Boolean

        Try
            dt = dr.Table

            If dr.RowState = DataRowState.Detached OrElse dt Is Nothing Then Throw New Exception("Dir übergebene Datarow ist noch keiner DataTable zugeordnet!" & vbCrLf & "Dies ist erforderlich um die Spaltennamen der geänderten Spalten auszugeben.")

            blnHasSkipColumns = SkipColumnNameList IsNot Nothing AndAlso SkipColumnNameList.Count > 0

            'Only make investigation if both original and current values exist (e.g. Added or deleted rows do not have an original and a current value).
            If dr.HasVersion(DataRowVersion.Original) AndAlso dr.HasVersion(DataRowVersion.Current) Then
                For Each coldr In dt.Columns
                    If blnHasSkipColumns AndAlso
                        SkipColumnNameList.Contains(coldr.ColumnName) Then Continue For

                    objOriginalValue = dr(coldr.Ordinal, DataRowVersion.Original)
                    objNewValue = dr(coldr.Ordinal, DataRowVersion.Current)

                    blnColVal_Changed = (Not objNewValue.Equals(objOriginalValue))

                    If blnColVal_Changed Then
                        lst.Add(coldr.ColumnName)

                        If (intDataRowChangedColumnValuesRetMode And DataRowChangedColumnValuesRetModeEnum.ColNameOriginalValue) = DataRowChangedColumnValuesRetModeEnum.ColNameOriginalValue Then
                            lst.Add(objOriginalValue)
                        End If
                        If (intDataRowChangedColumnValuesRetMode And DataRowChangedColumnValuesRetModeEnum.ColNameCurrentValue) = DataRowChangedColumnValuesRetModeEnum.ColNameCurrentValue Then
                            lst.Add(objNewValue)
                        End If
                    End If
                Next
            Else
                'Only current value, e.g. added row
            End If

            'Rückgabeliste festlegen
            GetDataRowChangedColumNamesAndValues = lst
        Catch ex As Exception
            clsErrHandler.DisplayError(ex, "", clsErrHandler.ExHandlingModeEnum.StdExecDisplayOnly, clsEnums.OkProtectionLevelEnum.None, "")
            GetDataRowChangedColumNamesAndValues = Nothing
        End Try
    End Function

#End Region 'Get DataTable


    ''' <summary>Führt einen SELECT auf die Tabelle <paramref name="strTblNameOrSELECT"/> (oder strSELECT) aus und gibt bei Existenz von Datensätzen den Ersten als 
    ''' Hashtable zurück.
    ''' Bei keinen vorhandenen Datensätzen wird Nothing zurückgegeben.</summary>
    ''' <param name="cnn"></param>
    ''' <param name="strTblNameOrSELECT">Tabellenname von der die Daten abgefragt werden sollen, alternativ kann auch das komplette SELECT angegeben werden.</param>
    ''' <param name="strCrit">Optional: Bedingung für den SELECT.</param>
    ''' <returns>Erster Datensatz als Hashtable.</returns>
    ''' <remarks>Beispiel für den Aufruf: HashtableübergebeneMasterform = GetRecAsHashTableByReader(cnnGlobals, "tblWarengruppe", "AutoID = " & lngGroupParentAutoID)</remarks>
    <System.Runtime.InteropServices.ComVisible(False)>
    Public Shared Function GetRecAsHashTableByReader(ByVal cnn As System.Data.Common.DbConnection, ByVal strTblNameOrSELECT As String,
                                              ByVal strCrit As String) As System.Collections.Hashtable
        Dim rdr As System.Data.Common.DbDataReader = Nothing
        Dim enumConnOpenedBefore As clsDataSQLTools.CnnOpenRetEnum

        Try
            Dim ht As System.Collections.Hashtable

            Dim intFldIndex As Integer
            Dim cmd As System.Data.Common.DbCommand

            If Not clsDataSQLTools.IsSelectStatement(strTblNameOrSELECT, 8, False) Then
                strTblNameOrSELECT = "SELECT * FROM " & strTblNameOrSELECT
            End If

            If strCrit.Length > 0 Then
                strTblNameOrSELECT = strTblNameOrSELECT & " WHERE " & strCrit
            End If

            cmd = cnn.CreateCommand()
            cmd.CommandText = strTblNameOrSELECT
            enumConnOpenedBefore = clsDataSQLTools.OpenCnn(cnn)

            rdr = cmd.ExecuteReader()

            ht = New System.Collections.Hashtable(rdr.FieldCount)

            'Ersten Datensatz auslesen
            If rdr.HasRows = True Then
                rdr.Read()

                For intFldIndex = 0 To rdr.FieldCount - 1
                    ht.Add(rdr.GetName(intFldIndex), rdr.GetValue(intFldIndex))
                Next
            Else
                ht = Nothing
            End If

            rdr.Close()
            GetRecAsHashTableByReader = ht
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.Source)
            GetRecAsHashTableByReader = Nothing

        Finally
            If rdr IsNot Nothing AndAlso rdr.IsClosed = False Then rdr.Close()
            clsDataSQLTools.CloseCnnIfOpenedBefore(cnn, enumConnOpenedBefore, False)
        End Try
    End Function


    ''' <summary>Gibt den DataRecord <paramref name="objPrimKeyIDVal"/> aus der Tabelle <paramref name="strTblName"/> als 1-zeilige DataTable zurück.</summary>
    ''' <param name="cnn">Connection to DB </param>
    ''' <param name="strTblName">Tabellenname von dem der Record ausgelesen werden soll.</param>
    ''' <param name="strPrimKeyFldName">Name des Primärschlüssels um den Dataset aufzufinden.</param>
    ''' <param name="objPrimKeyIDVal">ID/Wert des Datenssatzes um den es sich zu Handeln hat. Der Datentyp der ID-Spalte ist dabei frei wählbar und hängt 
    ''' nur von <paramref name="strPrimKeyFldName"/> ab.
    ''' Ein Numerisches ID-Feld kann so mit einem Numerischen Datentyp definiert werden. Ein Textfeld kann daher auch mit einem String-Datentype definiert werden.
    ''' </param>
    ''' <param name="strFldList">Liste der Spalten die aus der Tabelle geladen werden sollen. Folgt dem Schema der Standard-Unmbenennungen für SELECT aufgrund identer Feldnamen.
    ''' <para>z.B.: "mber_DBArt AS DB, mber_DBName AS Name, mber_DBURLServer AS Server, mber_DBUser AS [User]"</para> </param> 
    ''' <returns>DataTable mit 0 oder eins Datensätzen.</returns>
    Public Shared Function GetRecAsDataTableByReader(ByVal cnn As System.Data.Common.DbConnection, ByVal strTblName As String,
                               strPrimKeyFldName As String, objPrimKeyIDVal As Object,
                               Optional ByVal strFldList As String = "*") As System.Data.DataTable

        Dim enumConnOpenedBefore As clsDataSQLTools.CnnOpenRetEnum
        Dim cmd As System.Data.Common.DbCommand
        Dim rdr As System.Data.Common.DbDataReader = Nothing
        Dim dt As New System.Data.DataTable(strTblName)
        Dim strSQL As String = ""

        Try
            Dim prmPrimKeyFldParam As System.Data.Common.DbParameter

            strSQL = "SELECT " & IIf(String.IsNullOrEmpty(strFldList), "*", strFldList) &
                       " FROM " & strTblName &
                       " WHERE " & strPrimKeyFldName & "=" & conPrimKeyValParamName

            cmd = cnn.CreateCommand()
            cmd.CommandText = strSQL

            prmPrimKeyFldParam = cmd.CreateParameter()
            prmPrimKeyFldParam.ParameterName = conPrimKeyValParamName
            prmPrimKeyFldParam.Value = objPrimKeyIDVal
            cmd.Parameters.Add(prmPrimKeyFldParam)
            enumConnOpenedBefore = clsDataSQLTools.OpenCnn(cnn)

            rdr = cmd.ExecuteReader()

            dt.Load(rdr)

            rdr.Close()

            'Return
            GetRecAsDataTableByReader = dt

        Catch ex As Exception
            clsErrHandler.DisplayError(ex, "", clsErrHandler.ExHandlingModeEnum.StdExecDisplayOnly, clsEnums.OkProtectionLevelEnum.None, "")
            GetRecAsDataTableByReader = Nothing
        Finally
            If rdr IsNot Nothing AndAlso rdr.IsClosed = False Then rdr.Close()
            CloseCnnIfOpenedBefore(cnn, enumConnOpenedBefore, False)
        End Try
    End Function

#End Region 'GET Record/Table

#Region "UPD/INS/DEL"

    ''' <summary>Speichert die vorhandenen Daten aller geänderten Datensätze aller Tabellen des übergebenen DataSets.
    ''' Sollte sich eine unzulässigen Cast ergeben, geben Sie die Anzahl der verwendeten Parameter für UPDATE bzw. nur für den INSERT an.</summary>
    ''' <param name="cnn">Connection-Objekt zum Schreiben der Datensätze.</param>
    ''' <param name="dt">DataTable aus der aktiven Datenquelle in der neue/geänderte Datensätze vorhanden sind.</param>
    ''' <param name="intDataPerm">Berechtigungen für die Ausführenden Aktionen.</param>
    ''' <param name="strTblName">Tabellenname in den die Daten geschrieben werden sollen.</param>
    ''' <param name="strPrimKeyFldName">Primärschlüssel-Spaltenname.</param>
    ''' <param name="intPrimKeyInsMode">Modus zur Verwaltung des Primärschlüssels wie im INSERT-Befehl zu handhaben (da bei manchen DB-Systemen Autowert)</param>
    ''' <param name="blnSkipDBNullValIfColumnHasDefault"><para>Legt fest, ob NULL-Werte bei Spalten mit Standardwerteinsetzung, Daten für den INSERT mitgegeben werden, 
    '''  oder ob der DefaultWert von der DB eingesetzt werden soll, indem das Schlüsselwort DEFAULT anstatt dem Wert NULL in INSERT-Befehl eingebunden wird.</para>
    '''  <para>DEFAULT <see cref="blnSkipDBNullValIfColumnHasDefault"/>=<c>True</c>, NULL-Werte werden als NULL eingesetzt (werden daher ignoriert, falls die DB eine Defaultwert-Belegung bietet.)
    ''' </para> <para><see cref="blnSkipDBNullValIfColumnHasDefault"/>=<c>False</c>, NULL-Werte werden mit Schlüsselwort DEFAULT eingesetzt (werden daher ignoriert, falls die DB eine Defaultwert-Belegung bietet.)
    ''' </para></param>
    ''' <param name="blnSetInsertedIdValues">Wurde der Parameter True übergeben? Die Autoinkrement-/Autowerte einfügen.</param>
    ''' <param name="blnSyncDataRowToDBValuesAfterIns">Wurde der Parameter True übergeben? Die DataRow mit allen Werten aus der DB synchronisieren 
    ''' (d.h. Die Werte in der DataRow werden durch die Werte ersetzt, die tatsächlich auch in der DB gespeichert wurden. 
    ''' (Sollte nur in Sonderfällen notwendig sein, da ein DataRow.refresh eigentlich die selben Werte zurück gibt, da ja erfolgreich in die DB geschrieben wurde 
    ''' (sonst würde DataRow.RowError nicht Nothing sein...)
    ''' Thanks to ADO.NET this function Is relative easy to implement. The datatable 's select function allows you to filter rows using a filter expression and In conjunction with thisfiltering on RowState you can use a simple function like:
    ''' ##VB.NET
    ''' Datatable.Select("some filter,FilterRowState.Deleted).
    '''  ##
    ''' Of course you would invoke this function for each possible rowstate (deleted,Added And Modified).
    ''' Also make sure you test the Select 's outcome first against NOTHING. Then the code will be like:
    ''' ##VB.NET
    ''' dim rowstate as FilterRowState = FilterRowState.Deleted
    ''' dim dr as datarow
    ''' dim drarr as datarow() = Datatable.Select("",rowstate)
    ''' if drarr isnot nothing
    '''   For Each dr In drarr
    '''   	'Here you would process the datatable based on the RowState.
    '''    Next
    ''' end if
    ''' ##
    ''' Now for each rowstate you basically use different code. Take the details below and twick it
    ''' and make it useable with multiple row selection from a Datatable
    ''' With regards to the different Row Versions a DataRow has; If you wish to process a DataRow only then you shouldwork with the different DataRowVersions too:
    ''' First, check for changes in the DataRow using HasChanges.
    ''' Then, test for the existence of the different DataRowVersions, using the following:
    ''' - Added row: Original DataRowVersion Not available (If you test for it in code it will Return an error !); CurrentRowVersion holds the value entered by the use.
    ''' - 	Modified Row: Both the original Row Version And the Current Row Version values are available (through IsNull And "Item(Column_Name, Data_Version_Name)").
    ''' - 	Deleted Row: Original DataRowVersion available.</param>
    ''' <param name="blnError">Mit True initialisieren, Rückgabe: True, wenn Fehler aufgetreten.</param>
    ''' <param name="blnPermMissing">Mit True initialisieren, Rückgabe: True, wenn die Berechtigung für irgend eine auszuführende Aufgabe fehlen.
    ''' False, wenn alle Aufgaben mit den gegebenen Berechtigungen ausgeführt werden können.
    ''' (Anmerkung: Es werden nicht spezifischere Exceptions als True zurück gegeben 
    ''' (z.B.: ob kein Updaterecht zur Anwendung oder kein Delete-Right, usw. vorhanden war.)</param>
    ''' <param name="blnShowPermMissingMsg">Beim Wert True: Wird eine entsprechende MsgBox angezeigt, wenn die Berechtigung für irgend eine auszuführende 
    ''' Aufgabe fehlt.</param>
    ''' <param name="intCntDel">Initial = -1, es wurde noch nicht versucht Datensätze zu löschen. Wenn Wert > -1, dann wurden so viele Datensätze versucht zu löschen.</param>
    ''' <param name="dtDel">Enthält die Liste der zu löschenden Datensätze. Falls anstatt der Löschung die Modifizierung als IsDeleted-Flag-Wer gesetzt wird,
    ''' können so die Daten für die nachfolgenden Schritte zum Update genutzt werden.</param>
    ''' <param name="intCntIns">Initial = -1, es wurde noch nicht versucht Datensätze einzufügen. Wenn Wert > -1, dann wurden so viele Datensätze versucht einzufügen.</param>
    ''' <param name="dtIns">Enthält die Liste der einzufügenden Datensätze. Nach dem Einfügen befinden sich hier also nur die erfolgreich eingefügten Datensätze.</param>
    ''' <param name="intCntUpd">Initial = -1, es wurde noch nicht versucht Datensätze zu aktualisieren. Wenn Wert > -1, dann wurden so viele Datensätze versucht zu aktualisieren.</param>
    ''' <param name="dtUpd">Enthält die Liste der zu aktualisierenden Datensätze. Nach dem Update befinden sich hier also nur die erfolgreich aktualiserten Datensätze.</param>
    ''' <param name="intDataActionExecOrder">Optional: Reihenfolge der Ausführung der Add/Delete/Update-Befehle. 
    ''' z.B. Initial = {clsDataSQLTools.DataActionEnum.Delete, clsDataSQLTools.DataActionEnum.Insert, clsDataSQLTools.DataActionEnum.Update}</param>
    ''' <param name="strInsertSort">Sortierung für das INSERT - Abarbeitungsreihenfolge der INSERT-Befehle. Optional. Default: Key Alphabetisch aufsteigend.</param>
    ''' <param name="strUpdateSort">Sortierung für das UPDATE - Abarbeitungsreihenfolge der UPDATE-Befehle. Optional. Default: Key Alphabetisch aufsteigend.</param>
    ''' <param name="strDeleteSort">Sortierung für das DELETE - Abarbeitungsreihenfolge der DELETE-Befehle. Optional. Default: Key Alphabetisch aufsteigend.</param>
    ''' <param name="strInsertFilter">Filter für das INSERT. Optional. </param>
    ''' <param name="strUpdateFilter">Filter für das UPDATE. Optional.</param>
    ''' <param name="strDeleteFilter">Filter für das DELETE. Optional.</param>
    ''' <param name="blnSyncDataRowToDBValuesAfterUpd">Wurde der Parameter True übergeben? Die DataRow mit allen Werten aus der DB synchronisieren 
    ''' (d.h. Die Werte in der DataRow werden durch die Werte ersetzt, die tatsächlich auch in der DB gespeichert wurden. 
    ''' (Sollte nur in Sonderfällen notwendig sein, da ein DataRow.refresh eigentlich die selben Werte zurück gibt, da ja erfolgreich in die DB geschrieben wurde 
    ''' (sonst würde DataRow.RowError nicht Nothing sein...)</param>
    ''' <remarks>Bei "normalen" wenigen Datensätzen macht das Laden der Datenquelle und anschließendes einzelnes Speichern Sinn.</remarks>
    Public Shared Sub SaveDataTableToDB(ByRef cnn As System.Data.Common.DbConnection, ByRef dt As System.Data.DataTable, intDataPerm As clsEnums.PermValEnum,
                                        Optional ByVal strTblName As String = "", Optional ByVal strPrimKeyFldName As String = "",
                                        Optional ByVal intPrimKeyInsMode As clsDataSQLTools.PrimKeyFldValueGenModeEnum = PrimKeyFldValueGenModeEnum.NotDefined,
                                        Optional ByVal blnSkipDBNullValIfColumnHasDefault As Boolean = True,
                                        Optional SkipColumnNameList As List(Of String) = Nothing,
                                        Optional ByVal blnSetInsertedIdValues As Boolean = True,
                                        Optional ByVal blnSyncDataRowToDBValuesAfterIns As Boolean = False,
                                        Optional ByVal blnSyncDataRowToDBValuesAfterUpd As Boolean = False,
                                        Optional ByRef blnError As Boolean = False,
                                        Optional ByRef blnPermMissing As Boolean = False,
                                        Optional ByVal blnShowPermMissingMsg As Boolean = True,
                                        Optional ByRef intCntDel As Integer = -1,
                                        Optional ByRef dtDel As System.Data.DataTable = Nothing,
                                        Optional ByRef intCntIns As Integer = -1,
                                        Optional ByRef dtIns As System.Data.DataTable = Nothing,
                                        Optional ByRef intCntUpd As Integer = -1,
                                        Optional ByRef dtUpd As System.Data.DataTable = Nothing,
                                        Optional ByVal intDataActionExecOrder() As DataActionEnum = Nothing,
                                        Optional ByVal strInsertSort As String = Nothing,
                                        Optional ByVal strUpdateSort As String = Nothing,
                                        Optional ByVal strDeleteSort As String = Nothing,
                                        Optional ByVal strInsertFilter As String = Nothing,
                                        Optional ByVal strUpdateFilter As String = Nothing,
                                        Optional ByVal strDeleteFilter As String = Nothing
                                        )


        Try
            Dim drarryDeleteRows(),
                drarryInsertRows(),
                drarryModifiedCurrentRows() As DataRow
            Dim lstSaveDeleteErrorPrimKeyVals As List(Of Object)
            Dim lstSaveInsertErrorPrimKeyVals As List(Of Object)
            Dim lstSaveUpdateErrorPrimKeyVals As List(Of Object)
            Dim intDataActionIDX As Integer

            If intDataActionExecOrder Is Nothing Then intDataActionExecOrder = {clsDataSQLTools.DataActionEnum.Delete, clsDataSQLTools.DataActionEnum.Insert, clsDataSQLTools.DataActionEnum.Update}

            If dt.PrimaryKey Is Nothing Then
                Throw New Exception("Die übergebene DataTable hat keinen PrimaryKey! Ein PrimaryKey ist für diese Funktion zwingende Voraussetzung!")

            ElseIf dt.PrimaryKey.Length > 1 Then
                Throw New Exception("Die übergebene DataTable hat einen PrimaryKey, der aus mehr als einem eindeutigen Feld besteht (Zusammengesetzter PrimaryKey)! Dies ist in dieser Funktion aktuell noch nicht implementiert, der PrimaryKey darf nur aus einer Spalte bestehen!")
            End If

            If String.IsNullOrEmpty(strTblName) Then strTblName = dt.TableName
            If String.IsNullOrEmpty(strPrimKeyFldName) Then strPrimKeyFldName = dt.PrimaryKey(0).ColumnName

            lstSaveDeleteErrorPrimKeyVals = New List(Of Object)
            lstSaveInsertErrorPrimKeyVals = New List(Of Object)
            lstSaveUpdateErrorPrimKeyVals = New List(Of Object)

            intCntDel = -1
            intCntIns = -1
            intCntUpd = -1

            dtDel = dt.Clone
            dtIns = dt.Clone
            dtUpd = dt.Clone

            'Durcharbeiten der Datensätze unter Berücksichtigung der Reihenfolge der Ausführung 
            'der Add/Delete/Update-Befehle...
            '
            For Each intDataActionIDX In intDataActionExecOrder
                Select Case intDataActionIDX
                    Case DataActionEnum.Delete
                        drarryDeleteRows = dt.Select(strDeleteFilter, strDeleteSort, DataViewRowState.Deleted)
                        intCntDel = 0

                        If drarryDeleteRows.Length = 0 Then
                            Exit Select
                        End If

                        If clsPermission.CheckPerm(intDataPerm, clsEnums.permLvlEnum.permLvl_Delete) = False Then
                            'Aktueller User hat KEIN Löschrecht.
                            blnPermMissing = True

                            If blnShowPermMissingMsg Then
                                MsgBox("Sie haben leider nicht die Berechtigung Datensätze zu löschen!",
                                    MsgBoxStyle.Exclamation, "Löschen von Datensätzen nicht möglich...")
                            End If

                            Exit Select
                        End If

                        Dim intRowsDeleted As Integer
                        Dim drDeleteRow As DataRow

                        Try
                            For Each drDeleteRow In drarryDeleteRows
                                intRowsDeleted = 0
                                intRowsDeleted = DeleteRecordInDB(cnn, drDeleteRow, strTblName, strPrimKeyFldName, Nothing)

                                If intRowsDeleted >= 0 Then
                                    intCntDel += 1

                                    'Datensatz in Datatable landen lassen
                                    dtDel.ImportRow(drDeleteRow)

                                    'Den Datensatz als gelöscht markieren
                                    drDeleteRow.AcceptChanges()
                                Else
                                    blnError = True
                                    lstSaveDeleteErrorPrimKeyVals.Add(drDeleteRow.Item(strPrimKeyFldName, DataRowVersion.Original))
                                    drDeleteRow.RowError = "Delete to Database failed!"
                                    drDeleteRow.RejectChanges()
                                End If
                            Next
                        Catch ex As Exception
                            blnError = True
                            clsErrHandler.DisplayError(ex, "", clsErrHandler.ExHandlingModeEnum.StdExecDisplayOnly, clsEnums.OkProtectionLevelEnum.None, "")
                        End Try

                    Case DataActionEnum.Insert
                        drarryInsertRows = dt.Select(strInsertFilter, strInsertSort, DataViewRowState.Added)
                        intCntIns = 0

                        If drarryInsertRows.Length = 0 Then
                            Exit Select
                        End If

                        If clsPermission.CheckPerm(intDataPerm, clsEnums.permLvlEnum.permLvl_Add) = False Then
                            'Aktueller User hat KEIN Addrecht.
                            blnPermMissing = True

                            If blnShowPermMissingMsg Then
                                MsgBox("Sie haben leider nicht die Berechtigung Datensätze einzufügen!",
                                       MsgBoxStyle.Exclamation, "Einfügen von Datensätzen nicht möglich...")
                            End If

                            Exit Select
                        End If

                        Const blnDoAcceptChanges As Boolean = False
                        Dim objLastID As Object

                        For Each drInsertSingleRow As DataRow In drarryInsertRows
                            Try

                                'Datensatz einfügen und bei Erfolg in neue Datatable dtIns übernehmen
                                objLastID = InsertRecordToDB(cnn, drInsertSingleRow, strTblName,
                                                             intPrimKeyInsMode, strPrimKeyFldName,
                                                             blnSkipDBNullValIfColumnHasDefault, SkipColumnNameList, blnSetInsertedIdValues, blnSyncDataRowToDBValuesAfterIns,
                                                             blnDoAcceptChanges, clsErrHandler.ExHandlingModeEnum.StdExecRaiseOnly, Nothing, Nothing)

                                If objLastID IsNot Nothing Then
                                    intCntIns += 1

                                    'Datensatz in Datatable landen lassen
                                    dtIns.ImportRow(drInsertSingleRow)

                                    'Den Datensatz als gespeichert markieren
                                    drInsertSingleRow.AcceptChanges()
                                Else
                                    blnError = True
                                    lstSaveInsertErrorPrimKeyVals.Add(drInsertSingleRow.Item(strPrimKeyFldName))
                                    drInsertSingleRow.RowError = "Insert to Database failed!"
                                End If

                            Catch ex As Exception
                                blnError = True
                                clsErrHandler.DisplayError(ex, "", clsErrHandler.ExHandlingModeEnum.StdExecDisplayOnly, clsEnums.OkProtectionLevelEnum.None, "")
                            End Try
                        Next

                    Case DataActionEnum.Update
                        drarryModifiedCurrentRows = dt.Select(strUpdateFilter, strUpdateSort, DataViewRowState.ModifiedCurrent)
                        intCntUpd = 0

                        If drarryModifiedCurrentRows.Length = 0 Then
                            Exit Select
                        End If

                        If clsPermission.CheckPerm(intDataPerm, clsEnums.permLvlEnum.permLvl_Edit) = False Then
                            'Aktueller User hat KEIN Editrecht.
                            blnPermMissing = True

                            If blnShowPermMissingMsg Then
                                MsgBox("Sie haben leider nicht die Berechtigung Datensätze zu ändern!",
                                       MsgBoxStyle.Exclamation, "Ändern von Datensätzen nicht möglich...")
                            End If

                            Exit Select
                        End If

                        Dim intRowsModified As Integer
                        'Datensatz existiert bereits --> Update
                        Try
                            For Each drModifiedCurrentRow As DataRow In drarryModifiedCurrentRows
                                intRowsModified = 0
                                intRowsModified = UpdateRecordToDB(cnn, drModifiedCurrentRow, strTblName,
                                                                   strPrimKeyFldName,
                                                                   SkipColumnNameList, blnSyncDataRowToDBValuesAfterUpd, Nothing)

                                If intRowsModified >= 0 Then
                                    intCntUpd += 1

                                    'Datensatz in Datatable landen lassen
                                    dtUpd.ImportRow(drModifiedCurrentRow)

                                    'Den Datensatz  markieren
                                    drModifiedCurrentRow.AcceptChanges()
                                Else
                                    blnError = True
                                    lstSaveUpdateErrorPrimKeyVals.Add(drModifiedCurrentRow.Item(strPrimKeyFldName))
                                    drModifiedCurrentRow.RowError = "Update to Database failed!"
                                    drModifiedCurrentRow.RejectChanges()

                                End If
                            Next

                        Catch ex As Exception
                            blnError = True
                            clsErrHandler.DisplayError(ex, "", clsErrHandler.ExHandlingModeEnum.StdExecDisplayOnly, clsEnums.OkProtectionLevelEnum.None, "")
                        End Try


                End Select
            Next
        Catch ex As Exception
            blnError = True
            clsErrHandler.DisplayError(ex, "", clsErrHandler.ExHandlingModeEnum.StdExecDisplayOnly, clsEnums.OkProtectionLevelEnum.None, "")
        End Try
    End Sub


#End Region 'UPD/INS/DEL

#End Region 'DB Access with given Cnn -Param

End Class
