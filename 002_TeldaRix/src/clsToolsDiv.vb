Option Explicit On

Imports System.Data.Common
Imports Microsoft.VisualBasic.Interaction
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

''' <summary>
''' Shared members are not reachable through COM. The members COM clients need therefore have
''' instance versions, mostly named with a COM suffix, that forward to the shared ones.
''' </summary>
<ComClass()> _
<ComVisible(True)> _
Public Class clsToolsDiv

    ''' <summary>
    ''' The numbers are distinct but are not separate bits. SetToTrue (3) includes the bit of
    ''' WasTrueYet (1), so a bitwise test with And WasTrueYet is non-zero for both results; compare
    ''' with = instead.
    ''' </summary>
    Public Enum SetFlagToTrueRetEnum
        WasTrueYet = &H1
        SetToTrue = &H3
    End Enum

#Region "Dialogues..."
    ''' <summary>
    ''' Eine einfache Eingabeaufforderung, um ein Passwort zu erfassen
    ''' </summary>
    ''' <param name="strDlgCaption">Eine passende Aufforderung, die den Nutzer auffordert ein Password einzugeben</param>
    ''' <param name="intDlgResult">Das Ergebnis des Dialogs, ob er mit OK abgeschlossen wurde oder nicht</param>
    ''' <returns>Das eingegeben Passwort oder leer, wenn die Eingabe abgebrochen oder 'none' gewählt wurde.</returns>
    ''' <remarks></remarks>
    <System.Runtime.InteropServices.ComVisible(True)> _
    <DebuggerStepThrough()> _
    Public Function GetPwdFromDialog(Optional ByVal strDlgCaption As String = "Passwort-Eingabe", _
                                    Optional ByRef intDlgResult As clsEnums.DialogResultEnum = clsEnums.DialogResultEnum.None) As String
        Try
            ' Initialisierung
            Dim frm As frmPwdDlg = New frmPwdDlg

            ' Eingabeaufforderung setzen
            frm.lblDlgCaption.Text = strDlgCaption

            ' Eingabeaufforderung als StaticDialog anzeigen
            frm.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            frm.MinimizeBox = False
            frm.MaximizeBox = False
            ' ShowDialog blocks until the form closes, so DialogResult is final when read below.
            frm.ShowDialog()

            ' Rückgabewerte bereitstellen
            intDlgResult = CType(frm.DialogResult, clsEnums.DialogResultEnum)
            ' An OK with an empty field also returns "", so only intDlgResult tells a confirmed
            ' empty entry from a cancel. The cast above assumes clsEnums.DialogResultEnum uses the
            ' same numbers as DialogResult.
            If intDlgResult = clsEnums.DialogResultEnum.OK Then
                ' Ok, das Passwort wird geliefert
                GetPwdFromDialog = frm.txtPwd.Text
            Else
                ' Abgebrochen oder "none" --> leere Rückgabe
                GetPwdFromDialog = ""
            End If

            ' Aufräumen vor Verlassen und allozierten Speicherplatz freigeben; ein per ShowDialog
            ' angezeigtes Formular gibt erst Dispose frei.
            frm.Close()
            frm.Dispose()
            frm = Nothing

        Catch ex As Exception
            ' Error Handling
            ' ==============
            clsErrHandler.DisplayError(ex, , clsErrHandler.ExHandlingModeEnum.ShowMsg)
            ' An error also returns "", the same as a cancel. intDlgResult keeps the value it had
            ' unless the error came after it was set.
            Return ""

        End Try
    End Function

    ''' <summary>
    ''' Holt einen Wert aus einer Liste eines übergebenen DataTable-Objektes ab, um z.B. einen FK-Wert einzutragen,
    ''' weil ein Ablegen des PKs in einer einfachen ComboBox oder ListBox überflüssig ist.
    ''' </summary>
    ''' <param name="dt">Ein gefülltes DaatTableObjekt, welches die Daten liefert.</param>
    ''' <param name="strDialogInfoText">Ein Dialogtext, der möglichst sagt, welcher Eintrag oder was sonst erkannt werden soll.</param>
    ''' <param name="strWindowTitle">Eine Überschrift für das Dialog-Fenster.</param>
    ''' <param name="strRetValColIdxOrName">Ein Spalten-Index oder Spaltenname, dessen Wert als Funktions-Rückgabe-Wert geliefert wird.</param>
    ''' <param name="objDftVal">Ein Wert, der als Standardvorgabe falls gefunden in der Liste vorselektiert werden soll.</param>
    ''' <param name="strInvisibleColList">Kommagetrennte Liste der Spalten, die nicht angezeigt sondern aus technischer Sicht unsichtbar geschaltet werden sollen</param>
    ''' <param name="blnMultiSelect">Wird hier <c>True</c> übergeben, so kann aus der Liste per ctrl+click oder shift+click eine Multiselicktion vorgenommen werden</param>
    ''' <param name="objRetValOnCancel">Ein einzulesender Wert, der im Abbruchfall als Standard-Lese-Wert der Funktion gelten soll</param>
    ''' <param name="strDftSort">Der SQL Order-by-Klausulanteil, wenn die Abfrage sortiert werden soll (ohne ORDER BY das Wort ORDER BY.</param>
    ''' <param name="intShowFormMode">Ob als Dialog oder als normales Formular anzeigen?</param>
    ''' <param name="blnRet_DialogCancelled">In diesem Boolschen Wert wird als Referenz-Übergabe des Aufrufers, also <c>byRef</c>-:übergeben, 
    ''' festgehalten, ob der Dialog vom Benutzer mit OK oder Abbruch beendet wurde.
    ''' Dies kann sonst mit Dialog-Result verprüft werden, was bei Aufruf als Dialoge einfach ist, hier kann aber auch anders gearbeitet werden..</param>
    ''' <returns>Bei einfacher Wahl (nicht mit CTRL- oder Shift-Klick) wird der als Rückgabe gewünschte Wert im Rückgabetyp des untergeordneten Typs 
    ''' zurückgeliefert. 
    ''' <br/>Bei Mehrfachauswahl wird hier als Type <c>List[object]</c> übergeben. Für das COM-Interop 
    ''' wird hierbei ein String mit Semikolon-getrennten Werten übergeben.</returns>
    ''' <remarks></remarks>
    <System.Runtime.InteropServices.ComVisible(False)> _
    Public Shared Function GetValueFromDialog(ByVal dt As System.Data.DataTable, _
                                              Optional ByVal strDialogInfoText As String = "Bitte einen Eintrag aus der Liste auswählen.", _
                                              Optional ByVal strWindowTitle As String = "Eintrag auswählen...", _
                                              Optional ByVal strRetValColIdxOrName As String = "0", _
                                              Optional ByVal objDftVal As Object = Nothing, _
                                              Optional ByVal strInvisibleColList As String = "0", _
                                              Optional ByVal blnMultiSelect As Boolean = False, _
                                              Optional ByVal objRetValOnCancel As Object = Nothing, _
                                              Optional ByVal strDftSort As String = "", _
                                              Optional ByVal intShowFormMode As clsEnums.ShowFormMode = clsEnums.ShowFormMode.showDialog, _
                                              Optional ByRef blnRet_DialogCancelled As Boolean = False, _
                                              Optional ByVal intExHandlingMode As clsErrHandler.ExHandlingModeEnum = clsErrHandler.ExHandlingModeEnum.ShowMsgAndReThrow) As Object
        Try
            ' Dialog-Objekt instanzieren
            Dim dlg As New frmGetValueFromDialog

            ' Check auf Pflicht-Params
            If dt Is Nothing Then
                ' This path returns objRetValOnCancel without touching blnRet_DialogCancelled.
                MsgBox("Es fehlen die Angaben für Connection und/oder SELECT für die Auswahlliste!")
                Return objRetValOnCancel
            End If

            ' Eingabe-Parameter auf den Dialog übertragen
            dlg.WindowTitle = CStr(IIf(strWindowTitle.Length > 0, strWindowTitle, "Eintrag auswählen..."))
            dlg.DialogInfoText = strDialogInfoText
            dlg.MultiSelect = blnMultiSelect
            dlg.InvisibleColList = strInvisibleColList
            dlg.RetValColIdxOrName = strRetValColIdxOrName
            dlg.RetValOnCancel = objRetValOnCancel
            dlg.DftVal = objDftVal
            dlg.DftSort = strDftSort
            ' Tells the form that its rows come from the table set below, not from a connection
            ' and SELECT.
            dlg.CreateValueListMode = frmGetValueFromDialog.GetValueFromDialogCreateValueListModeEnum.DataTableGiven

            ' Daten einlesen lassen
            dlg.SetDataByDataTable(dt)

            ' Dialog vorbereiten
            dlg.ShowFormMode = intShowFormMode

            ' Dialog Anzeigen
            dlg.ShowForm()

            ' Im Modaldialog anzeige den Ret-Val aus dem Dialog abholen
            If intShowFormMode = clsEnums.ShowFormMode.showDialog Then
                ' DialogResult is meaningful only here, because only showDialog blocks until the
                ' form closes.
                If dlg.DialogResult = System.Windows.Forms.DialogResult.OK Then
                    ' Wert aus Feldinhalt von Audgewähltem Datensatz holen
                    blnRet_DialogCancelled = False
                    GetValueFromDialog = dlg.RetVal
                Else
                    blnRet_DialogCancelled = True
                    ' Cancel and every other non-OK result return objRetValOnCancel.
                    GetValueFromDialog = objRetValOnCancel
                End If
            Else
                ' Liefert als Modeless nur den HWnd zurück
                GetValueFromDialog = dlg.Handle
            End If
        Catch ex As Exception
            ' Error Handling
            ' ==============
            clsErrHandler.DisplayError(ex, , intExHandlingMode)
            ' On error the result is Nothing, not objRetValOnCancel, and blnRet_DialogCancelled is
            ' not set. This line runs only when DisplayError does not rethrow.
            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' Parameters are documented at GetValueFromDialogCOM, which forwards to this overload.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)> _
    Public Shared Function GetValueFromDialog(ByVal cnn As System.Data.Common.DbConnection, _
                                             ByVal strSQLSelect As String, _
                                             Optional ByVal strDialogInfoText As String = "Bitte einen Eintrag aus der Liste auswählen.", _
                                             Optional ByVal strWindowTitle As String = "Eintrag auswählen...", _
                                             Optional ByVal strRetValColIdxOrName As String = "0", _
                                             Optional ByVal objDftVal As Object = Nothing, _
                                             Optional ByVal strInvisibleColList As String = "0", _
                                             Optional ByVal blnMultiSelect As Boolean = False, _
                                             Optional ByVal objRetValOnCancel As Object = Nothing, _
                                             Optional ByVal strDftSort As String = "", _
                                             Optional ByVal intShowFormMode As clsEnums.ShowFormMode = clsEnums.ShowFormMode.showDialog, _
                                             Optional ByVal intCreateValueListMode As frmGetValueFromDialog.GetValueFromDialogCreateValueListModeEnum = frmGetValueFromDialog.GetValueFromDialogCreateValueListModeEnum.FromSqlOnFormLoad, _
                                             Optional ByRef blnRet_DialogCancelled As Boolean = False, _
                                             Optional ByVal intExHandlingMode As clsErrHandler.ExHandlingModeEnum = clsErrHandler.ExHandlingModeEnum.ShowMsgAndReThrow) As Object

        Try
            ' Daten einlesen lassen, wenn im Modus direkt einzulesen
            If intCreateValueListMode = frmGetValueFromDialog.GetValueFromDialogCreateValueListModeEnum.FromSqlOnFormLoad Then
                Dim dt As System.Data.DataTable = clsDataSQLTools.GetDataTableByReader(cnn, strSQLSelect)
                ' blnRet_DialogCancelled is passed on ByRef, so the caller's variable receives the
                ' result of the inner call.
                Return GetValueFromDialog(dt, strDialogInfoText, strWindowTitle, strRetValColIdxOrName, objDftVal, strInvisibleColList, blnMultiSelect, objRetValOnCancel, strDftSort, intShowFormMode, blnRet_DialogCancelled, intExHandlingMode)
            End If

            ' Dialog instanzieren und Parameter übertragen
            Dim dlg As New frmGetValueFromDialog

            ' Eingabe-Parameter auf den Dialog übertragen
            dlg.cnn = cnn
            dlg.SQLSelect = strSQLSelect
            dlg.WindowTitle = CStr(IIf(strWindowTitle.Length > 0, strWindowTitle, "Eintrag auswählen..."))
            dlg.DialogInfoText = strDialogInfoText
            dlg.MultiSelect = blnMultiSelect
            dlg.InvisibleColList = strInvisibleColList
            dlg.RetValColIdxOrName = strRetValColIdxOrName
            dlg.RetValOnCancel = objRetValOnCancel
            dlg.DftVal = objDftVal
            dlg.DftSort = strDftSort
            ' The steps below mirror the DataTable overload. A change to the result handling
            ' belongs in both places.
            dlg.CreateValueListMode = intCreateValueListMode

            ' Dialog vorbereiten
            dlg.ShowFormMode = intShowFormMode

            ' Dialog Anzeigen
            dlg.ShowForm()

            ' Im Modaldialog anzeige den Ret-Val aus dem Dialog abholen
            If intShowFormMode = clsEnums.ShowFormMode.showDialog Then
                If dlg.DialogResult = System.Windows.Forms.DialogResult.OK Then
                    ' Wert aus Feldinhalt von Audgewähltem Datensatz holen
                    blnRet_DialogCancelled = False
                    GetValueFromDialog = dlg.RetVal
                Else
                    blnRet_DialogCancelled = True
                    GetValueFromDialog = objRetValOnCancel
                End If
            Else
                ' Liefert als Modeless nur den HWnd zurück
                GetValueFromDialog = dlg.Handle
            End If

        Catch ex As Exception
            ' Error Handling
            ' ==============
            clsErrHandler.DisplayError(ex, , intExHandlingMode)
            Return Nothing

        End Try
    End Function
    ''' <summary>
    ''' Holt einen Wert aus einer Liste eines übergebenen Connections-Objektes ab, um z.B. einen FK-Wert einzutragen,
    ''' weil ein Ablegen des PKs in einer einfachen ComboBox oder ListBox überflüssig ist.
    ''' </summary>
    ''' <param name="cnn">Ein gültig geöffnetes Connection-Objekt, welches die Daten liefert.</param>
    ''' <param name="strSQLSelect">Ein gültiges SELECT-Statement oder eine gültige Abfrage, jedoch ohne ORDER-BY-Klausel, die über den Dftsort festgelegt wird.</param>
    ''' <param name="strDialogInfoText">Ein Dialogtext, der möglichst sagt, welcher Eintrag oder was sonst erkannt werden soll.</param>
    ''' <param name="strWindowTitle">Eine Überschrift für das Dialog-Fenster.</param>
    ''' <param name="strRetValColIdxOrName">Ein Spalten-Index oder Spaltenname, dessen Wert als Funktions-Rückgabe-Wert geliefert wird.</param>
    ''' <param name="objDftVal">Ein Wert, der als Standardvorgabe falls gefunden in der Liste vorselektiert werden soll.</param>
    ''' <param name="strInvisibleColList">Kommagetrennte Liste der Spalten, die nicht angezeigt sondern aus technischer Sicht unsichtbar geschaltet werden sollen</param>
    ''' <param name="blnMultiSelect">Wird hier <c>True</c> übergeben, so kann aus der Liste per ctrl+click oder shift+click eine Multiselicktion vorgenommen werden</param>
    ''' <param name="objRetValOnCancel">Ein einzulesender Wert, der im Abbruchfall als Standard-Lese-Wert der Funktion gelten soll</param>
    ''' <param name="strDftSort">Der SQL Order-by-Klausulanteil, wenn die Abfrage sortiert werden soll (ohne ORDER BY das Wort ORDER BY.</param>
    ''' <param name="intShowFormMode">Ob als Dialog oder als normales Formular anzeigen?</param>
    ''' <param name="intCreateValueListMode">Ob sofort einlesen oder erst beim Anzeigen</param>
    ''' <param name="blnRet_DialogCancelled">In diesem Boolschen Wert wird als Referenz-Übergabe des Aufrufers, also <c>byRef</c>-:übergeben, 
    ''' festgehalten, ob der Dialog vom Benutzer mit OK oder Abbruch beendet wurde.
    ''' Dies kann sonst mit Dialog-Result verprüft werden, was bei Aufruf als Dialoge einfach ist, hier kann aber auch anders gearbeitet werden..</param>
    ''' <param name="intExHandlingMode">Der Enum-Wert des Modus, wie mit Fehlersituationen umgegangen wird.</param>
    ''' <returns>Bei einfacher Wahl (nicht mit CTRL- oder Shift-Klick) wird der als Rückgabe gewünschte Wert im Rückgabetyp des untergeordneten Typs 
    ''' zurückgeliefert. 
    ''' <br/>Bei Mehrfachauswahl wird hier als Type <c>List[object]</c> übergeben. Für das COM-Interop 
    ''' wird hierbei ein String mit Semikolon-getrennten Werten übergeben.</returns>
    ''' <remarks></remarks>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Function GetValueFromDialogCOM(ByVal cnn As System.Data.Common.DbConnection, _
                                             ByVal strSQLSelect As String, _
                                             Optional ByVal strDialogInfoText As String = "Bitte einen Eintrag aus der Liste auswählen.", _
                                             Optional ByVal strWindowTitle As String = "Eintrag auswählen...", _
                                             Optional ByVal strRetValColIdxOrName As String = "0", _
                                             Optional ByVal objDftVal As Object = Nothing, _
                                             Optional ByVal strInvisibleColList As String = "0", _
                                             Optional ByVal blnMultiSelect As Boolean = False, _
                                             Optional ByVal objRetValOnCancel As Object = Nothing, _
                                             Optional ByVal strDftSort As String = "", _
                                             Optional ByVal intShowFormMode As clsEnums.ShowFormMode = clsEnums.ShowFormMode.showDialog, _
                                             Optional ByVal intCreateValueListMode As frmGetValueFromDialog.GetValueFromDialogCreateValueListModeEnum = frmGetValueFromDialog.GetValueFromDialogCreateValueListModeEnum.FromSqlOnFormLoad, _
                                             Optional ByRef blnRet_DialogCancelled As Boolean = False, _
                                             Optional ByVal intExHandlingMode As clsErrHandler.ExHandlingModeEnum = clsErrHandler.ExHandlingModeEnum.ShowMsgAndReThrow) As Object

        'objRetChk wird nur bei MultiValSelect benötigt um zu prüfen, ob eine Auswahl getroffen wurde.
        Dim objRetChk As Object = Nothing

        ' COM clients cannot take a List(Of Object), so a multi-select result is joined into one
        ' string below.
        objRetChk = GetValueFromDialog(cnn, strSQLSelect, strDialogInfoText, strWindowTitle, strRetValColIdxOrName, objDftVal, strInvisibleColList, blnMultiSelect, objRetValOnCancel, strDftSort, intShowFormMode, intCreateValueListMode, blnRet_DialogCancelled, intExHandlingMode)
        If blnMultiSelect = False Then
            ' Rückgabe ist bereits eingetragen. nur return muss mit erledigt werden:
            Return objRetChk
        Else
            ' Only a confirmed choice is a list. The cancel value, the Nothing of an error and the
            ' window handle of a modeless dialog are returned as given, not converted to a string.
            Dim lstRet As List(Of Object) = TryCast(objRetChk, List(Of Object))
            Dim strRet As String = ""
            If blnRet_DialogCancelled = False AndAlso lstRet IsNot Nothing Then
                For Each objItem As Object In lstRet
                    ' Example: values 3, 7 and 12 give "3;7;12;" before CutString trims the right
                    ' end. A value that itself contains ";" cannot be told apart after joining.
                    strRet &= objItem.ToString & ";"
                Next
                strRet = clsString.CutString(strRet, ";", clsEnums.CutStringLeftRightEnum.cutRight, True)
                Return strRet
            Else
                Return objRetChk
            End If
        End If
    End Function
    ''' <summary>
    ''' Holt einen Wert aus einer Liste eines Object-Arrays aus paarweise aufeinanderfolgenden ID;Anzeigewert-Pärchen.
    ''' </summary>
    ''' <param name="objIdsAndCaptionsArr">Ein Object-Array, welches eine Paarweise aufeinanderfolgend Mischliste aus [ID, Auswahlwert] enthält.</param>
    ''' <param name="strDialogInfoText">Der möglich spezifische und eindeutige Dialogtext, der sagt, was auswählt werden soll.</param>
    ''' <param name="strWindowTitle">Die Überschrift des Dialog-Fensters, der das Prompt in der Auswahl verwendet.</param>
    ''' <param name="objDftVal">Wenn ein Default-Option zu wählen ist, wird der Default-Wert einer ID hier eingetragen.</param>
    ''' <param name="blnMultiSelect">Wenn Mehrfachauswahl gestattet werden soll, muss dies mit einem <c>True</c> markiert werden.</param>
    ''' <param name="objRetValOnCancel">Falls beim Abbruch ein Rückgabewert verwendet werden soll, ist dieser Wert hier vor dem DialogCancel einzutragen</param>
    ''' <param name="strDftSort">Die Eigenschaft Dft-Sort wird als Sort-Anteil für das Datengrid verwendet, nach welchem sortiert angezeigt werden soll.</param>
    ''' <param name="intShowFormMode">Enum vom Typ clsEnums.ShowFormMode, der Dialogtyp, in welchem das Formular gezeigt werden soll.</param>
    ''' <param name="blnRet_DialogCancelled">Rückgabewert vom Typ Boolean, welcher byRef zurückliefert, ob der Dialog per CANCEL abgebrochen wurde.</param>
    ''' <param name="intExHandlingMode">Der Enum-Wert des Modus, wie mit Fehlersituationen umgegangen wird.</param>
    ''' <returns>Die ID des ausgewählten Eintrages</returns>
    ''' <remarks></remarks>
    Public Shared Function GetValueFromDialog(ByVal objIdsAndCaptionsArr() As Object, _
                                              Optional ByVal strDialogInfoText As String = "Bitte einen Eintrag aus der Liste auswählen.", _
                                              Optional ByVal strWindowTitle As String = "Eintrag auswählen...", _
                                              Optional ByVal objDftVal As Object = Nothing, _
                                              Optional ByVal blnMultiSelect As Boolean = False, _
                                              Optional ByVal objRetValOnCancel As Object = Nothing, _
                                              Optional ByVal strDftSort As String = "", _
                                              Optional ByVal intShowFormMode As clsEnums.ShowFormMode = clsEnums.ShowFormMode.showDialog, _
                                              Optional ByRef blnRet_DialogCancelled As Boolean = False, _
                                              Optional ByVal intExHandlingMode As clsErrHandler.ExHandlingModeEnum = clsErrHandler.ExHandlingModeEnum.ShowMsgAndReThrow) As Object

        Try
            Dim mydt As System.Data.DataTable = New System.Data.DataTable("ValueList")
            Dim mydc As System.Data.DataColumn

            ' Column types come from the first pair, so every ID must fit the type of element 0
            ' and every caption the type of element 1. A Nothing in either place throws, as does
            ' an array with fewer than two elements, and both cases end in the Catch.
            mydc = New System.Data.DataColumn("ID", objIdsAndCaptionsArr(0).GetType)
            mydt.Columns.Add(mydc)
            mydc = New System.Data.DataColumn("Auswahl", objIdsAndCaptionsArr(1).GetType)
            mydt.Columns.Add(mydc)

            ' Steps over pairs, and an odd last element has no caption and is skipped. Example:
            ' {1, "A", 2, "B", 3} gives rows (1, "A") and (2, "B").
            For i As Integer = 0 To objIdsAndCaptionsArr.Length - 2L Step 2
                mydt.Rows.Add(objIdsAndCaptionsArr(i), objIdsAndCaptionsArr(i + 1))
            Next

            ' The ID column is always the return column. "0" is passed as the invisible list, the
            ' same default the other overloads use.
            Return GetValueFromDialog(mydt, strDialogInfoText, strWindowTitle, "ID", objDftVal, "0", blnMultiSelect, objRetValOnCancel, strDftSort, intShowFormMode, blnRet_DialogCancelled, intExHandlingMode)

        Catch ex As Exception
            ' Error Handling
            ' ==============
            clsErrHandler.DisplayError(ex, , intExHandlingMode)
            Return Nothing

        End Try
    End Function
    ''' <summary>
    ''' Zeigt im Dialog einen numerischen Wert mit numerischer Auf/Ab-Stellhilfe an und liefert den eingegebenen Wert zurück.
    ''' Einzelne Einstellungen können optional festgelegt werden, müssen jedoch nicht genutzt werden.
    ''' </summary>
    ''' <param name="strPromt">Welche Eingabeaufforderung soll als Überschrift im Dialog-Fenster angezeigt werden?</param>
    ''' <param name="strWindowCaption">Welche Fensterüberschrift soll über dem Dialog-Fenster stehen</param>
    ''' <param name="intDecimalPlaces">Wieviel Nachkommastellen sollen eingegebene Zahlen aufweisen?</param>
    ''' <param name="decDftValue">Welcher Dezimalwert soll als Standard vorgegben werden?</param>
    ''' <param name="decMinValue">Welcher Minimalwert soll erreichbar sein?</param>
    ''' <param name="decMaxValue">Welcher Maximalwert soll erreichbar sein?</param>
    ''' <param name="decRetOnCancel">Was soll zurückgeben werden, wenn der Dialog abgebrochen wird?</param>
    ''' <returns>Der eingegebene Wert oder bei Abbruch der Wert aus decRetOnCancel</returns>
    ''' <remarks></remarks>
    <System.Runtime.InteropServices.ComVisible(False)> _
    Public Shared Function GetNumValueFromDialog(Optional ByVal strPromt As String = "Bitte numerischen Wert eingeben.", _
                                                 Optional ByVal strWindowCaption As String = "Numerischen Wert erfassen", _
                                                 Optional ByVal intDecimalPlaces As Integer = 0, _
                                                 Optional ByVal decDftValue As Decimal = 0, _
                                                 Optional ByVal decMinValue As Decimal = Decimal.MinValue, _
                                                 Optional ByVal decMaxValue As Decimal = Decimal.MaxValue, _
                                                 Optional ByVal decRetOnCancel As System.Nullable(Of Double) = Nothing) As System.Nullable(Of Decimal)
        ' Created before the Try so the Finally can close it on every path, including errors while
        ' the controls are set up.
        Dim dlg As New frmGetNumValueFromDialog
        ' Stays Nothing and becomes the cancel result when no decRetOnCancel was given. By
        ' default, therefore, a cancelled dialog and an error both return Nothing.
        Dim dNullableAlternativeOnCancel As System.Nullable(Of Decimal) = Nothing
        Dim decRetChk As System.Nullable(Of Decimal) = Nothing
        Try
            dlg.lblPromt.Text = strPromt
            dlg.Text = strWindowCaption
            dlg.ctlNumValue.DecimalPlaces = intDecimalPlaces
            ' Minimum and Maximum are set before Value, because NumericUpDown rejects a Value
            ' outside the current range with ArgumentOutOfRangeException. A default outside
            ' decMinValue..decMaxValue still fails, ends in the Catch and returns Nothing.
            dlg.ctlNumValue.Minimum = decMinValue
            dlg.ctlNumValue.Maximum = decMaxValue
            dlg.ctlNumValue.Value = decDftValue
            Dim strMinMaxValue As String = ""
            ' Decimal.MinValue and Decimal.MaxValue serve as "no bound", so only bounds the caller
            ' passed are shown. Example: 0 and 100 give "MIN Wert: 0 | MAX Wert: 100", and only a
            ' maximum of 100 gives "MAX Wert: 100".
            If decMinValue <> Decimal.MinValue Then
                strMinMaxValue = "MIN Wert: " & decMinValue.ToString
            End If
            If decMaxValue <> Decimal.MaxValue Then
                If Not String.IsNullOrEmpty(strMinMaxValue) Then
                    strMinMaxValue &= " | "
                End If
                strMinMaxValue &= "MAX Wert: " & decMaxValue.ToString
            End If
            dlg.lblMinMaxValInfo.Text = strMinMaxValue
            If Not String.IsNullOrEmpty(strMinMaxValue) Then
                dlg.lblMinMaxValInfo.BackColor = System.Drawing.Color.Khaki
            End If
            dlg.ShowDialog()
            If dlg.DialogResult = Windows.Forms.DialogResult.OK Then
                ' DecimalPlaces only shapes the displayed text, so Value can carry more digits
                ' than shown and is rounded next.
                decRetChk = dlg.ctlNumValue.Value
                ' AwayFromZero rounds halves outward. With 2 places 1.005 becomes 1.01, and with 0
                ' places -2.5 becomes -3 rather than the banker's -2.
                decRetChk = Decimal.Round(CDec(decRetChk), intDecimalPlaces, MidpointRounding.AwayFromZero)
                ' The message appears only when rounding changed the value.
                If decRetChk <> dlg.ctlNumValue.Value Then
                    MsgBox("Ihre Eingabe wurde auf " & intDecimalPlaces.ToString & " Decimalstellen gerundet!" & vbNewLine & _
                           "" & dlg.ctlNumValue.Value.ToString & " -> " & decRetChk.ToString)
                End If
            Else
                ' Abgebrochen --> decRetOnCancel-Wert als Ergebnis liefern:
                decRetChk = If(decRetOnCancel Is Nothing, dNullableAlternativeOnCancel, CDec(decRetOnCancel))
            End If

            Return decRetChk

        Catch ex As Exception
            ' Error Handling.
            ' ===============
            clsErrHandler.DisplayError(ex)
            Return Nothing

        Finally
            ' Runs after the return value is already computed, so closing the form cannot change
            ' it.
            dlg.Close()
            dlg = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Zeigt im Dialog einen numerischen Wert mit numerischer Auf/Ab-Stellhilfe an und liefert den eingegebenen Wert zurück.
    ''' Einzelne Einstellungen können optional festgelegt werden, müssen jedoch nicht genutzt werden.
    ''' </summary>
    ''' <param name="strPromt">Welche Eingabeaufforderung soll als Überschrift im Dialog-Fenster angezeigt werden?</param>
    ''' <param name="strWindowCaption">Welche Fensterüberschrift soll über dem Dialog-Fenster stehen</param>
    ''' <param name="intDecimalPlaces">Wieviel Nachkommastellen sollen eingegebene Zahlen aufweisen?</param>
    ''' <param name="decDftValue">Welcher Dezimalwert soll als Standard vorgegben werden?</param>
    ''' <param name="decMinValue">Welcher Minimalwert soll erreichbar sein?</param>
    ''' <param name="decMaxValue">Welcher Maximalwert soll erreichbar sein?</param>
    ''' <param name="decRetOnCancel">Was soll zurückgeben werden, wenn der Dialog abgebrochen wird?</param>
    ''' <returns>Der eingegebene Wert oder bei Abbruch der Wert aus decRetOnCancel</returns>
    ''' <remarks></remarks>
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Function GetNumValueFromDialogCOM(Optional ByVal strPromt As String = "Bitte numerischen Wert eingeben.", _
                                                 Optional ByVal strWindowCaption As String = "Numerischen Wert erfassen", _
                                                 Optional ByVal intDecimalPlaces As Integer = 0, _
                                                 Optional ByVal decDftValue As Decimal = 0, _
                                                 Optional ByVal decMinValue As Decimal = Decimal.MinValue, _
                                                 Optional ByVal decMaxValue As Decimal = Decimal.MaxValue, _
                                                 Optional ByVal decRetOnCancel As System.Nullable(Of Double) = Nothing) As System.Nullable(Of Decimal)
        Return GetNumValueFromDialog(strPromt, strWindowCaption, intDecimalPlaces, decDftValue, decMinValue, decMaxValue, decRetOnCancel)
    End Function

    ''' <summary>
    ''' Zeigt den Windows-Explorer des Benutzers
    ''' </summary>
    ''' <param name="vInitDirOrFileToSelect">Datei oder Verzeichnis im Windows-Explorer anzeigen</param>
    ''' <param name="intWindowStyle">Wie soll das Fenster angezeigt werden,</br>Gültige Werte für das Anzeigeformat:</br>
    ''' <c>MaximizedFocus</c></br><c>Maximized</c></br><c>Minimized</c>}</br><c>MinimizedNotActive</c></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.InteropServices.ComVisible(False)> _
    <DebuggerStepThrough()> _
    Public Shared Function ShowWinExplorer(Optional ByVal vInitDirOrFileToSelect As String = "", _
                                           Optional ByVal intWindowStyle As clsEnums.ProcessWindowStyleEnum = clsEnums.ProcessWindowStyleEnum.normal) As Boolean
        Try
            Dim strArguments As String
            ' File.Exists is False for folders and for empty or invalid paths, so all of those
            ' take the /root branch. An empty path gives /root,"".
            If System.IO.File.Exists(vInitDirOrFileToSelect) Then
                ' File anzeigen:
                strArguments = "/select,""" & vInitDirOrFileToSelect & """"
            Else
                ' Directory anzeigen - Argument für Explorer.exe anpassen:
                strArguments = "/root,""" & vInitDirOrFileToSelect & """"
            End If

            Dim prc As New Process
            prc.StartInfo.FileName = "explorer.exe"
            prc.StartInfo.Arguments = strArguments
            ' The clsEnums value is taken as a ProcessWindowStyle number, so both enums must share
            ' their numbering.
            prc.StartInfo.WindowStyle = intWindowStyle
            prc.Start()

            ' True only says explorer.exe was started. A missing path is not detected here.
            Return True

        Catch ex As Exception
            ' Fehler anzeigen.
            '=================
            clsErrHandler.DisplayError(ex, , clsErrHandler.ExHandlingModeEnum.ShowMsg)
            Return False

        End Try
    End Function
    ''' <summary>
    ''' Zeigt den Windows-Explorer des Benutzers
    ''' </summary>
    ''' <param name="vInitDirOrFileToSelect">Datei oder Verzeichnis im Windows-Explorer anzeigen</param>
    ''' <param name="intWindowStyle">Wie soll das Fenster angezeigt werden,</br>Gültige Werte für das Anzeigeformat:</br>
    ''' <c>MaximizedFocus</c></br><c>Maximized</c></br><c>Minimized</c>}</br><c>MinimizedNotActive</c></param>
    ''' <returns>Immer <c>True</c>, wenn der Befehl ausgeführt wurde.</returns>
    ''' <remarks></remarks>
    <System.Runtime.InteropServices.ComVisible(True)> _
    <DebuggerStepThrough()> _
    Public Function ShowWinExplorerCOM(Optional ByVal vInitDirOrFileToSelect As String = "", _
                                    Optional ByVal intWindowStyle As clsEnums.ProcessWindowStyleEnum = clsEnums.ProcessWindowStyleEnum.normal) As Boolean

        Return ShowWinExplorer(vInitDirOrFileToSelect, intWindowStyle)

    End Function


#End Region ' Dialogues...

#Region "Tools"

    ''' <summary>
    ''' Zeigt im heutigen .NET-Style Objekte im übergebenen Modus an, 
    ''' ersetzt also für Menschen gut lesbar die geheimnisvollen Konstanten 
    ''' <c>acDiaLog</c> oder <c>acMode</c> etc..
    ''' </summary>
    ''' <param name="F">Formular, welches angezeigt werden soll.</param>
    ''' <param name="intShowMode">Anzeigetyp aus ShowFormModeEnum</param>
    ''' <remarks></remarks>
    <System.Runtime.InteropServices.ComVisible(False)> _
    <DebuggerStepThrough()> _
    Public Shared Sub ShowForm(ByRef F As Form, _
                                       ByVal intShowMode As clsEnums.ShowFormMode)
        ' Only showDialog waits for the form to close, and the other modes return at once. An
        ' unknown mode does nothing.
        Select Case intShowMode
            ' dontShow hides the form but leaves it open.
            Case clsEnums.ShowFormMode.dontShow
                ' Formular nicht anzeigen
                F.Visible = False
            Case clsEnums.ShowFormMode.show
                ' Formular anzeigen - Sichtbar schalten
                F.Show()
            Case clsEnums.ShowFormMode.showTopLevel
                ' Formular anzeigen - Sichtbar schalten
                F.Show()
                F.TopLevel = True
            Case clsEnums.ShowFormMode.showDialog
                ' Formular anzeigen - Sichtbar schalten und als Dialog
                ' Dialogmodus verwenden: Funktion ShowDialog auf Form-Objekt anwenden
                F.ShowDialog()
        End Select
    End Sub

    ''' <summary>
    ''' Erzeugt Zufallsgenerierte Buchstaben-, oder Zeichen-Zahlen-Kombinationen zur Bildung eines Verifikationscodes und
    ''' beliefert ihn als String-Wert beim Aufruf der Funktion als Rückgabe.
    ''' </summary>
    ''' <param name="intOkProtectionLevel">Enum-Wert des Modus,welcher das Verfahren zur Zeichengenerierung beschreibt.</param>
    ''' <returns>Einen String mit dem erzeugten Code</returns>
    ''' <remarks>Der Standard-Code wird auch sonst angewandt, wenn eine Falscheingabe von intOkProtectionLevel vorliegt.</remarks>
    <System.Runtime.InteropServices.ComVisible(False)> _
    <DebuggerStepThrough()> _
    Public Shared Function CreateOkProtectionCode(ByVal intOkProtectionLevel As clsEnums.OkProtectionLevelEnum) As String
        Dim strOkCode As String = ""

        ' On any error the fixed text "???" comes back, and nothing is shown or thrown.
        Try
            Select Case intOkProtectionLevel
                Case clsEnums.OkProtectionLevelEnum.NoProtection
                    ' es muss kein Protection-Code erzeugt werden:
                    strOkCode = ""
                Case clsEnums.OkProtectionLevelEnum.OneDigit
                    ' 1-Ziffer Null bis 9 als Protection-Code
                    strOkCode = clsRandom.GetRandomNo(0, 9).ToString
                Case clsEnums.OkProtectionLevelEnum.TwoDigits
                    ' 2-Ziffern Zahlen 10 bis 99 als Protection-Code
                    strOkCode = clsRandom.GetRandomNo(10, 99).ToString
                Case clsEnums.OkProtectionLevelEnum.ThreeDigits
                    ' 3-Ziffern Zahlen 100 bis 999 als Protection-Code
                    strOkCode = clsRandom.GetRandomNo(100, 999).ToString

                Case clsEnums.OkProtectionLevelEnum.FourCharCode
                    ' 4 Zeichen als Code
                    strOkCode = clsRandom.CreateRandomCode(4, 1, "", "0,1,2,3,4,5,6,7,8,9,a,b,c,d,e,f,g,h,i,j,k,l,m,n,o,p,q,r,s,t,u,v,w,x,y,z", False)

                Case clsEnums.OkProtectionLevelEnum.FiveCharCode
                    ' 5 Zeichen als Code
                    strOkCode = clsRandom.CreateRandomCode(5, 1, "", "0,1,2,3,4,5,6,7,8,9,a,b,c,d,e,f,g,h,i,j,k,l,m,n,o,p,q,r,s,t,u,v,w,x,y,z", False)
                ' Unknown levels get the five-character code as well.
                Case Else
                    ' 5 Zeichen als Code, wenn Fehlparameter übergeben wurde und intOkProtectionLevel außerhalb der definierten Grenzen ist
                    strOkCode = clsRandom.CreateRandomCode(5, 1, "", "0,1,2,3,4,5,6,7,8,9,a,b,c,d,e,f,g,h,i,j,k,l,m,n,o,p,q,r,s,t,u,v,w,x,y,z", False)

            End Select

            ' Fertig, Code zuückliefern:
            Return strOkCode

        Catch exAny As Exception
            ' Fehler -> ??? zurückliefern.
            Return "???"

        End Try

    End Function

    ''' <summary>
    ''' Erzeugt Zufallsgenerierte Buchstaben-, oder Zeichen-Zahlen-Kombinationen zur Bildung eines Verifikationscodes und
    ''' beliefert ihn als String-Wert beim Aufruf der Funktion als Rückgabe.
    ''' </summary>
    ''' <param name="intOkProtectionLevel">Enum-Wert des Modus,welcher das Verfahren zur Zeichengenerierung beschreibt.</param>
    ''' <returns>Einen String mit dem erzeugten Code</returns>
    ''' <remarks>Der Standard-Code wird auch sonst angewandt, wenn eine Falscheingabe von intOkProtectionLevel vorliegt.</remarks>
    <System.Runtime.InteropServices.ComVisible(True)> _
    <DebuggerStepThrough()> _
    Public Function CreateOkProtectionCodeCOM(ByVal intOkProtectionLevel As clsEnums.OkProtectionLevelEnum) As String
        Return CreateOkProtectionCode(intOkProtectionLevel)
    End Function

#End Region ' Tools 

#Region "Instancing / Datenmanipulation"
    ''' <summary>
    ''' Erzeugt per Serialisierung eine neue, mit denselben Daten gefüllte Instanz des übergebenen Objektes.
    ''' Ist die Klasse oder ein Member nicht serialisierbar, wird der Fehler angezeigt.
    ''' </summary>
    ''' <param name="src">Instanz der Klasse mit einer Reihe gültiger Werte</param>
    ''' <returns>Eine in der Funktion mit Werten gefüllte neue Instanz.</returns>
    ''' <remarks>Creates a byte clone of your object in a way that is type neutral. 
    ''' So you can then cast it to what ever you want.</remarks>
    <System.Runtime.InteropServices.ComVisible(False)> _
    <DebuggerStepThrough()> _
    Public Shared Function CloneMeDeep(ByVal src As Object) As Object

        Try
            Using cloneStream As New MemoryStream
                Dim bf As New BinaryFormatter
                ' Every object reachable from src must be serializable. Otherwise the exception
                ' goes to the Catch and Nothing is returned.
                bf.Serialize(cloneStream, src)
                ' Serialize leaves the position at the end of the stream. Without rewinding,
                ' Deserialize would find nothing to read and fail.
                cloneStream.Seek(0, SeekOrigin.Begin)
                ' The copy has the same runtime type as src, so callers cast the Object back to
                ' it.
                Return bf.Deserialize(cloneStream)
            End Using

        Catch ex As Exception
            ' Error handling.
            '================
            clsErrHandler.DisplayError(ex)
            Return Nothing

        End Try

    End Function
#End Region ' Instancing / Datenmanipulation

#Region "Datenüberprüfung - Listenvergleiche"
    ''' <summary>
    ''' Prüft, ob die übergebene Liste einen beliebigen Wert enthält.
    ''' </summary>
    ''' <param name="objValue">Der zu überprüfende Wert.</param>
    ''' <param name="objValueList">Die zu prüfende Übergabeliste, hier als Infinite Parameter Array</param>
    ''' <returns>Ist einer der Werte vorhanden, wird <c>True</c> als Rückgabewert geliefert, sonst <c>False</c>.</returns>
    ''' <remarks>Die Liste muss vom Typ <c>System.Object</c> sein.</remarks>
    <System.Runtime.InteropServices.ComVisible(False)> _
    <DebuggerStepThrough()> _
    Public Shared Function IsAnyValueFromList(ByRef objValue As Object, _
                                              ByVal ParamArray objValueList() As Object) As Boolean

        Try
            Dim objCurrent As Object

            ' Checken, ob der Wert enthalten ist
            For Each objCurrent In objValueList
                ' Equals compares type and value, so an Integer 1 does not match a Long 1. A
                ' Nothing entry in the list throws and ends in the Catch with False. An empty list
                ' gives False.
                If objCurrent.Equals(objValue) Then Return True
            Next

            ' Keine Übereinstimmung --> Hier wird verlassen:
            Return False

        Catch ex As Exception
            ' Error handling.
            '================
            clsErrHandler.DisplayError(ex)
            Return False

        End Try

    End Function
    ''' <summary>
    ''' Prüft, ob die übergebene Liste einen beliebigen Wert enthält.
    ''' </summary>
    ''' <param name="strValue">Der zu überprüfende Wert.</param>
    ''' <param name="intStrCompMode">Der Wert, nach welchem Vergleichsmodus verglichen werden soll.</param>
    ''' <param name="strValueList">Die zu prüfende Übergabeliste, hier als Infinite Parameter Array</param>
    ''' <returns>Ist einer der Werte vorhanden, wird <c>True</c> als Rückgabewert geliefert, sonst <c>False</c>.</returns>
    ''' <remarks>Die Liste muss vom Typ <c>System.String</c> sein.</remarks>
    <System.Runtime.InteropServices.ComVisible(False)> _
    <DebuggerStepThrough()> _
    Public Shared Function IsAnyValueFromList(ByRef strValue As String, _
                                              ByVal intStrCompMode As System.StringComparison, _
                                              ByVal ParamArray strValueList() As String) As Boolean

        Try
            Dim StrCurrent As String

            ' Checken, ob der Wert enthalten ist
            For Each StrCurrent In strValueList
                ' A Nothing entry in the list throws and ends in False, and a Nothing strValue
                ' matches nothing. With StringComparison.OrdinalIgnoreCase, "abc" matches "ABC".
                If StrCurrent.Equals(strValue, intStrCompMode) Then Return True
            Next

            ' Keine Übereinstimmung --> Hier wird verlassen:
            Return False

        Catch ex As Exception
            ' Error handling.
            '================
            clsErrHandler.DisplayError(ex)
            Return False

        End Try

    End Function
    ''' <summary>
    ''' Prüft, ob die übergebene Liste einen beliebigen Wert enthält.
    ''' </summary>
    ''' <param name="intValue">Der zu überprüfende Wert.</param>
    ''' <param name="intValueList">Die zu prüfende Übergabeliste, hier als Infinite Parameter Array</param>
    ''' <returns>Ist einer der Werte vorhanden, wird <c>True</c> als Rückgabewert geliefert, sonst <c>False</c>.</returns>
    ''' <remarks>Die Liste muss vom Typ <c>System.Integer</c> sein.</remarks>
    <System.Runtime.InteropServices.ComVisible(False)> _
    <DebuggerStepThrough()> _
    Public Shared Function IsAnyValueFromList(ByRef intValue As Integer, _
                                              ByVal ParamArray intValueList() As Integer) As Boolean

        Try
            Dim intCurrent As Integer

            ' Checken, ob der Wert enthalten ist
            For Each intCurrent In intValueList
                If intCurrent.Equals(intValue) Then Return True
            Next

            ' Keine Übereinstimmung --> Hier wird verlassen:
            Return False

        Catch ex As Exception
            ' Error handling.
            '================
            clsErrHandler.DisplayError(ex)
            Return False

        End Try

    End Function
    ''' <summary>
    ''' Prüft, ob die übergebene Liste einen beliebigen Wert enthält.
    ''' </summary>
    ''' <param name="dtmValue">Der zu überprüfende Wert.</param>
    ''' <param name="dtmValueList">Die zu prüfende Übergabeliste, hier als Infinite Parameter Array</param>
    ''' <returns>Ist einer der Werte vorhanden, wird <c>True</c> als Rückgabewert geliefert, sonst <c>False</c>.</returns>
    ''' <remarks>Die Liste muss vom Typ <c>System.DateTime</c> sein.</remarks>
    <System.Runtime.InteropServices.ComVisible(False)> _
    <DebuggerStepThrough()> _
    Public Shared Function IsAnyValueFromList(ByRef dtmValue As DateTime, _
                                              ByVal ParamArray dtmValueList() As DateTime) As Boolean
        Try
            Dim dtmCurrent As DateTime

            ' Checken, ob der Wert enthalten ist
            For Each dtmCurrent In dtmValueList
                ' DateTime.Equals compares ticks only. A local and a UTC value with the same ticks
                ' match, while values one millisecond apart do not.
                If dtmCurrent.Equals(dtmValue) Then Return True
            Next

            ' Keine Übereinstimmung --> Hier wird verlassen:
            Return False

        Catch ex As Exception
            ' Error handling.
            '================
            clsErrHandler.DisplayError(ex)
            Return False

        End Try

    End Function
    ''' <summary>
    ''' Prüft, ob eine Einzeilige Verkettung von Boolschen Werten zu <c>True</c> aufgelöst wird und liefert das als Boolschen Wert zurück.
    ''' </summary>
    ''' <param name="blnExprList">Die Liste an Boolschen Werten, die überprüft werden sollen, als Infinite Parameter Array.</param>
    ''' <returns>Boolscher Wert. Ist irgend ein Wert aus der Liste <c>True</c>, wird <c>True</c> als Rückgabewert geliefert, 
    ''' sonst wird <c>False</c> geliefert.</returns>
    ''' <remarks>Die Liste muss vom Typ <c>System.Boolean</c> sein.</remarks>
    <System.Runtime.InteropServices.ComVisible(False)> _
    <DebuggerStepThrough()> _
    Public Shared Function IsAnyValueTrue(ByVal ParamArray blnExprList() As Boolean) As Boolean

        Try
            Dim blnCurrExpr As Boolean

            For Each blnCurrExpr In blnExprList
                ' An empty list gives False.
                If blnCurrExpr Then Return True
            Next
            ' Keine Übereinstimmung --> Hier wird verlassen:
            Return False

        Catch ex As Exception
            ' Error handling.
            '================
            clsErrHandler.DisplayError(ex)
            Return False

        End Try

    End Function
    ''' <summary>
    ''' Prüft, ob irgendeiner der Boolschen Werte als "NICHT TRUE" gesetzt ist, und liefert dann <c>True</c> als Rückgabewert. 
    ''' </summary>
    ''' <param name="blnExprList">Die Liste mit Werten vom Typ System.Boolean</param>
    ''' <returns>Boolschen Wert. Ist irgendein Wert gleich <c>False</c>, wird <c>True</c> als Rückgabewert geliefert, sonst <c>False</c>.</returns>
    ''' <remarks>Liste muss vom Typ <c>System.Boolean</c> sein.</remarks>
    <System.Runtime.InteropServices.ComVisible(False)> _
    <DebuggerStepThrough()> _
    Public Shared Function IsAnyValueFalse(ByVal ParamArray blnExprList() As Boolean) As Boolean

        Try
            Dim blnCurrExpr As Boolean

            For Each blnCurrExpr In blnExprList
                If Not blnCurrExpr Then Return True
            Next
            ' An empty list gives False. For the same list the result is always Not
            ' AreAllValuesTrue.
            Return False

        Catch ExAny As Exception
            ' Error handling.
            '================
            clsErrHandler.DisplayError(ExAny)
            Return False

        End Try

    End Function
    ''' <summary>
    ''' Prüft, ob alle Boolschen Werte in der Werteliste <c>True</c> ergeben.
    ''' </summary>
    ''' <param name="blnExprList">Liste der zu prüfenden Werte.</param>
    ''' <returns>Ergibt die Überprüfung immer <c>True</c>, so wird <c>True</c> zurückgegeben.
    ''' <br/>In allen anderen Fällen, also wenn irgendein Wert in der Liste nicht <c>True</c> ist, wird <c>False</c> geliefert.</returns>
    ''' <remarks>Umkehrfunktion von <see cref="AreAllValuesFalse"/>.</remarks>
    <System.Runtime.InteropServices.ComVisible(False)> _
    <DebuggerStepThrough()> _
    Public Shared Function AreAllValuesTrue(ByVal ParamArray blnExprList() As Boolean) As Boolean

        Try
            Dim blnCurrExpr As Boolean

            For Each blnCurrExpr In blnExprList
                If Not blnCurrExpr Then Return False
            Next
            ' An empty list gives True. For an empty list both this and AreAllValuesFalse return
            ' True, and for a mixed list both return False.
            Return True

        Catch ex As Exception
            ' Error handling.
            '================
            clsErrHandler.DisplayError(ex)
            Return False

        End Try

    End Function
    ''' <summary>
    ''' Prüft, ob alle Boolschen Werte in der Werteliste <c>False</c> ergeben.
    ''' </summary>
    ''' <param name="blnExprList">Liste der zu prüfenden Werte.</param>
    ''' <returns>Ergibt die Überprüfung immer <c>False</c>, so wird <c>True</c> zurückgegeben.
    ''' <br/>In allen anderen Fällen, also wenn irgendein Wert in der Liste nicht <c>False</c> ist, wird <c>False</c> geliefert.</returns>
    ''' <remarks>Umkehrfunktion von <see cref="AreAllValuesTrue"/>.</remarks>
    <System.Runtime.InteropServices.ComVisible(False)> _
    <DebuggerStepThrough()> _
    Public Shared Function AreAllValuesFalse(ByVal ParamArray blnExprList() As Boolean) As Boolean
        Try
            Dim blnCurrExpr As Boolean

            For Each blnCurrExpr In blnExprList
                If blnCurrExpr Then Return False
            Next
            ' An empty list gives True here as well.
            Return True

        Catch ex As Exception
            ' Error handling.
            '================
            clsErrHandler.DisplayError(ex)
            Return False

        End Try

    End Function
#End Region

#Region "Parameter-Packung Manipulation"
    ''' <summary>
    ''' Übergebe die erlaubte Anzahl von Objekten per Infinite Parameter Array.
    ''' Diese Funktion liest die Parameter aus und liefert als Rückgabewert ein Array.
    ''' </summary>
    ''' <param name="objItems">Die einzelnen Items, welche das unlimitierte Parameter-Array enthält.</param>
    ''' <returns>Das entpackte Parameter-Array als Array mittels Redim umkonfiguriert.</returns>
    ''' <remarks>Unterstützt die Entpackung von Object-Werten im Parameter-Array.</remarks>
    <System.Runtime.InteropServices.ComVisible(False)> _
    <DebuggerStepThrough()> _
    Public Shared Function ParamArrayToArray(ByVal ParamArray objItems() As Object) As Object()
        Dim arrRetVal() As Object = Nothing

        Try
            ' With no arguments this becomes an empty array (upper bound -1) and the loop is
            ' skipped. A caller passing an existing array gets a separate array back, but object
            ' elements still share their references.
            ReDim arrRetVal(objItems.Length - 1L)
            For i As Integer = 0L To arrRetVal.Length - 1L
                arrRetVal(i) = objItems(i)
            Next

            Return arrRetVal

        Catch ex As Exception
            '  Error Handling
            '  ==============
            clsErrHandler.DisplayError(ex)
            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' Übergebe die erlaubte Anzahl von Objekten per Infinite Parameter Array.
    ''' Diese Funktion liest die Parameter aus und liefert als Rückgabewert ein Array.
    ''' </summary>
    ''' <param name="strItems">Die einzelnen StringItems, welche das unlimitierte Parameter-Array enthält.</param>
    ''' <returns>Das entpackte Parameterarray als Array.</returns>
    ''' <remarks>Unterstützt die Entpackung von String-Werten im Parameter-Array</remarks>
    <System.Runtime.InteropServices.ComVisible(False)> _
    <DebuggerStepThrough()> _
    Public Shared Function ParamArrayToArray(ByVal ParamArray strItems() As String) As String()
        Try
            ' With no arguments the upper bound is -1, giving an empty array. The result is a
            ' separate array from the one passed in.
            Dim arrRetVal(strItems.Length - 1L) As String

            For i As Integer = 0L To arrRetVal.Length - 1L
                arrRetVal(i) = strItems(i)
            Next

            Return arrRetVal

        Catch ex As Exception
            '  Error Handling
            '  ==============
            clsErrHandler.DisplayError(ex)
            Return Nothing

        End Try

    End Function
    ''' <summary>
    ''' Übergebe die erlaubte Anzahl von Objekten per Infinite Parameter Array.
    ''' Diese Funktion liest die Parameter aus und liefert als Rückgabewert ein Array.
    ''' </summary>
    ''' <param name="intItems">Die einzelnen IntegerItems, welche das unlimitierte Parameter-Array enthält.</param>
    ''' <returns>Das entpackte Parameterarray als Array.</returns>
    ''' <remarks>Unterstützt die Entpackung von Integer-Werten im Parameter-Array</remarks>
    <System.Runtime.InteropServices.ComVisible(False)> _
    <DebuggerStepThrough()> _
    Public Shared Function ParamArrayToArray(ByVal ParamArray intItems() As Integer) As Integer()
        Try
            Dim arrRetVal(intItems.Length - 1L) As Integer

            For i As Integer = 0L To arrRetVal.Length - 1L
                arrRetVal(i) = intItems(i)
            Next

            Return arrRetVal

        Catch ex As Exception
            '  Error Handling
            '  ==============
            clsErrHandler.DisplayError(ex)
            Return Nothing

        End Try

    End Function
    ''' <summary>
    ''' Übergebe die erlaubte Anzahl von Objekten per Infinite Parameter Array.
    ''' Diese Funktion liest die Parameter aus und liefert als Rückgabewert ein Array.
    ''' </summary>
    ''' <param name="dblItems">Die einzelnen DoubleItems, welche das unlimitierte Parameter-Array enthält.</param>
    ''' <returns>Das entpackte Parameterarray als Array.</returns>
    ''' <remarks></remarks>
    <System.Runtime.InteropServices.ComVisible(False)> _
    <DebuggerStepThrough()> _
    Public Shared Function ParamArrayToArray(ByVal ParamArray dblItems() As Double) As Double()
        Try
            Dim arrRetVal(dblItems.Length - 1L) As Double

            For i As Integer = 0L To arrRetVal.Length - 1L
                arrRetVal(i) = dblItems(i)
            Next

            Return arrRetVal

        Catch ex As Exception
            '  Error Handling
            '  ==============
            clsErrHandler.DisplayError(ex)
            Return Nothing

        End Try

    End Function
    ''' <summary>
    ''' Übergebe die erlaubte Anzahl von Objekten per Infinite Parameter Array.
    ''' Diese Funktion liest die Parameter aus und liefert als Rückgabewert ein Array.
    ''' </summary>
    ''' <param name="dtmItems">Die einzelnen DateItems, welche das unlimitierte Parameter-Array enthält.</param>
    ''' <returns>Das entpackte Parameterarray als Array.</returns>
    ''' <remarks></remarks>
    <System.Runtime.InteropServices.ComVisible(False)> _
    <DebuggerStepThrough()> _
    Public Shared Function ParamArrayToArray(ByVal ParamArray dtmItems() As Date) As Date()
        Try
            Dim arrRetVal(dtmItems.Length - 1L) As Date

            For i As Integer = 0L To arrRetVal.Length - 1L
                arrRetVal(i) = dtmItems(i)
            Next

            Return arrRetVal

        Catch ex As Exception
            '  Error Handling
            '  ==============
            clsErrHandler.DisplayError(ex)
            Return Nothing

        End Try

    End Function
#End Region

#Region "Textanzeige"
    ''' <summary>
    ''' Zeigt einen Text mit Überschrift in einem eigenen Fenster im übergebenen Modus an.
    ''' </summary>
    ''' <param name="strTxt">Der anzuzeigende Text.</param>
    ''' <param name="strHeadline">Die Überschrift über dem Text.</param>
    ''' <param name="strWindowTitle">Die Fensterüberschrift. Bleibt sie leer, wird "Info.." verwendet.</param>
    ''' <param name="intShowMode">Anzeigetyp aus ShowFormModeEnum</param>
    ''' <param name="blnReadOnly">Wird hier <c>True</c> übergeben, kann der Text nicht bearbeitet werden.</param>
    ''' <returns>Das DialogResult des Fensters oder <c>None</c> im Fehlerfall.</returns>
    ''' <remarks></remarks>
    <System.Runtime.InteropServices.ComVisible(True)> _
    <DebuggerStepThrough()> _
    Public Shared Function DisplayText(ByVal strTxt As String, _
                                       ByVal strHeadline As String, _
                                       Optional ByVal strWindowTitle As String = "", _
                                       Optional ByVal intShowMode As clsEnums.ShowFormMode = clsEnums.ShowFormMode.show, _
                                       Optional ByVal blnReadOnly As Boolean = True) As System.Windows.Forms.DialogResult
        Dim frm As New frmDisplayText

        Try
            ' Fenstertitel festlegen
            If String.IsNullOrEmpty(strWindowTitle) Then strWindowTitle = "Info.."
            frm.Text = strWindowTitle

            ' Inhalte übertragen
            frm.lblHeadline.Text = strHeadline
            frm.txtDisplayText.Text = strTxt
            frm.txtDisplayText.ReadOnly = blnReadOnly

            ' Formular im gewünschten Modus anzeigen
            ShowForm(frm, intShowMode)

            ' With any mode but showDialog the form is still open here. This is then its current
            ' DialogResult, which is None unless something set it earlier.
            Return frm.DialogResult

        Catch ex As Exception
            '  Error Handling
            '  ==============
            clsErrHandler.DisplayError(ex)
            Return System.Windows.Forms.DialogResult.None

        End Try

    End Function
#End Region ' Textanzeige

#Region "Statusflags"
    ''' <summary>
    ''' Setzt einen übergebenen Flag zwecks Ausführungsunterdrückung.
    ''' </summary>
    ''' <param name="blnFlag">Der Flag als Referenz-Variable, welche als <c>ByRef</c> übergeben wird und anschließend 
    ''' gegebenenfalls auf <c>True</c> gesetzt und dann als Enum-Rückgabe <see cref="SetFlagToTrueRetEnum.SetToTrue"/> geliefert wird
    ''' oder der bereits zuvor schon gesetzt war <see cref="SetFlagToTrueRetEnum.WasTrueYet"/></param>
    ''' <returns>Einen Enum-Wert <see cref="SetFlagToTrueRetEnum.WasTrueYet"/> oder <see cref="SetFlagToTrueRetEnum.SetToTrue"/></returns>
    ''' <remarks></remarks>
    Public Shared Function SetFlagToTrue(ByRef blnFlag As Boolean) _
                        As SetFlagToTrueRetEnum
        ' Check and set are two plain steps on the caller's Boolean, with no locking. Pair each
        ' call with SetFlagToFalse and pass it the returned value, so that only the caller that
        ' set the flag clears it.
        If blnFlag = False Then
            ' ist noch nicht enabeled gewesen -> Normale Abarbeitung weiter:
            blnFlag = True
            Return SetFlagToTrueRetEnum.SetToTrue
        Else
            ' ist schon enabeled gewesen -> Code-Abbruch:
            Return SetFlagToTrueRetEnum.WasTrueYet
        End If

    End Function
    ''' <summary>
    ''' Setzt einen übergebenen Flag zwecks Ausführungsunterdrückung, wenn die entsprechenden kritischen Arbeiten zuende sind zurück auf <c>False</c>.
    ''' </summary>
    ''' <param name="blnFlag">Der Flag als Referenz-Variable, welche als <c>ByRef</c> übergeben wird und je nach Rückgabewert 
    ''' von <see cref="SetFlagToTrue"/> zurückgesetzt wird.</param>
    ''' <param name="SetFlagToTrueRet">Vorhergehend gelieferte Rückgabe von <see cref="SetFlagToTrue"/>.</param>
    ''' <param name="blnAlwaysSetToFalse">Ist diese Paramter gesetzt, wird der übergebene Flag auf <c>False</c> zurückgesetzt.
    ''' <br/>Bleibt er leer, wird nur zurückgesetzt, wenn SetFlagToTrueRet <see cref="SetFlagToTrueRetEnum.SetToTrue"/> enthält.</param>
    ''' <returns>Meldung, ob er Vorgang erfolgreich war <c>True</c> oder nicht (<c>False</c>).</returns>
    ''' <remarks></remarks>
    Public Shared Function SetFlagToFalse(ByRef blnFlag As Boolean, _
                                          ByRef SetFlagToTrueRet As SetFlagToTrueRetEnum, _
                                          Optional ByRef blnAlwaysSetToFalse As Boolean = False) As Boolean
        Try
            ' Only the call that actually switched the flag on clears it. A nested call that
            ' received WasTrueYet leaves the flag set, so the outer run stays guarded until it
            ' resets the flag itself. blnAlwaysSetToFalse overrides this and clears the flag in
            ' every case.
            If SetFlagToTrueRet = SetFlagToTrueRetEnum.SetToTrue OrElse blnAlwaysSetToFalse = True Then
                ' Flag zurücksetzen
                blnFlag = False
            End If
            Return True

        Catch ex As Exception
            ' Error handling.
            '================
            clsErrHandler.DisplayError(ex, , clsErrHandler.ExHandlingModeEnum.UseDefault)
            Return False

        End Try

    End Function
#End Region

#Region "SQL"
    ''' <summary>
    ''' Liest einen neuen gültigen Primär-Schlüssel ID-Num aus der per Parameter festgelegten Tabelle ein
    ''' </summary>
    ''' <param name="cnn">Geöffnetes Connection-Objekt, welches für die Ausführung von Daten-Operationen benutzt wird</param>
    ''' <param name="strFldName">Der Name des Feldes, welches den Primärwert darstellt.</param>
    ''' <param name="strTblName">Der Name der Tabelle, in welchem der Neue Primärwert gesucht werden soll.</param>
    ''' <param name="strCrit">Häufig muss die Suche nach Primärwerten jedoch unter einem Kriterium stattfinden, um z.B. alle Angebots-Nummern
    ''' nur aus Werten >99.999 hochzuholen, setzen Sie hier einfach eine passende Bedingung als Kriterium, z.B. wie folgt: <c>IDAngebot >= 100000</c></param>
    ''' <param name="intMinNum">Minimalnummer, welche Ergebnis sein kann.</param>
    ''' <param name="intAddVal">Soll nicht 1 auf die ermittelte Zahl aufgeschlagen werden, kann hier eine alternative Differenz angegeben werden.</param>
    ''' <param name="strPosOrNeg">Aufsteigende Primärwert-ID Nummer-Reihenfolge oder absteigend wählen? Gibbet: "POS" als Parameter für positiv aufsteigend,
    ''' "NEG" als Parameter für negativ absteigend. Default ist "POS"</param>
    ''' <returns>Eine ID für einen neuen Datensatz als Integer</returns>
    ''' <remarks>Der Programmierer ist selbst dafür verantwortlich, dass die ermittelte ID nicht zwischenzeitlich
    ''' an anderer Stelle erneut vergeben wird.</remarks>
    Public Shared Function GetNewIDNum(ByVal cnn As DbConnection, _
                                       ByVal strFldName As String, _
                                       ByVal strTblName As String, _
                                       Optional ByVal strCrit As String = "", _
                                       Optional ByVal intMinNum As Integer = 0, _
                                       Optional ByVal intAddVal As Integer = 1, _
                                       Optional ByVal strPosOrNeg As String = "Pos") As Integer

        ' Nothing for a Long is 0. When strPosOrNeg is neither "POS" nor "NEG" in any letter case,
        ' no branch below runs and 0 is returned without querying the database.
        Dim lonNewID As Long = Nothing

        ' SQL-Code erstellen
        Dim strSQL As String = "SELECT " & _
                                    IIf(strPosOrNeg.ToUpper.Equals("POS"), "MAX", "MIN") & _
                                    "(" & strFldName & ") FROM " & strTblName
        ' The field name, table name and criterion go into the SQL text unchanged, so each must
        ' already be valid SQL for the target database.
        If Not String.IsNullOrEmpty(strCrit) Then strSQL &= " WHERE " & strCrit

        If strPosOrNeg.ToUpper = "POS" Then
            ' Neue ID = Max (Alte ID) + AddVal
            lonNewID = CLng(clsNullAndNothing.DBNull2Value(clsDataSQLTools.DLookup(cnn, strSQL, 0), 0) + intAddVal)
            ' intMinNum 0 means no lower bound, so a floor of exactly 0 cannot be requested.
            If intMinNum <> 0 Then
                If lonNewID < intMinNum Then lonNewID = intMinNum
            End If
        ElseIf strPosOrNeg.ToUpper = "NEG" Then
            ' In NEG mode both intAddVal and intMinNum are used by magnitude. Positive values are
            ' negated so the sequence runs downward.
            If intAddVal > 0 Then intAddVal = -(intAddVal)
            ' Neue ID = Min (Alte ID) + AddVal
            lonNewID = CLng(clsNullAndNothing.DBNull2Value(clsDataSQLTools.DLookup(cnn, strSQL, 0), 0) + intAddVal)
            If intMinNum <> 0 Then
                If intMinNum > 0 Then intMinNum = -(intMinNum)
                ' The negated intMinNum acts as an upper bound here. intMinNum 100 turns into
                ' -100, so a computed -8 becomes -100.
                If lonNewID > intMinNum Then lonNewID = intMinNum
            End If
        End If

        ' Converting the Long to Integer throws OverflowException outside the Integer range. This
        ' function has no Try, so that exception and any database error reach the caller.
        Return CType(lonNewID, Integer)

    End Function
#End Region

#Region "ShellExecuteExOnForm"
    ''' <summary>
    ''' Ermittelt für einen übergebenen Datei-Erweiterungs-Code (z.B. ".TXT"), 
    ''' beide möglichen Codes <c>mit oder ohne .</c> werden akzeptiert, 
    ''' die in der Registry hinterlegte Anwendung.
    ''' </summary>
    ''' <param name="strFileExtension">Der Dateityp ohne Punkt oder mit punkt. BEIDES IST OK!</param>
    ''' <param name="strRet_AppName">App-Name, den Windows ausführt, Rückgabewert byRef.</param>
    ''' <param name="strFileFullPathForShell">Dateiname, der ausgeführt werden soll 
    ''' als FullPathFileName mit vollem Pfad.</param>
    ''' <param name="strRet_ShellOpenCmd">Fertiger Befehl, um die Datei wie per Doppelklick im Explorer zu öffnen, byRef</param>
    ''' <returns>Ist die Funktion erfolgreich, so wird <c>True</c> geliefert, sonst <c>False</c>. Der Inhalt der Rückgabe byRef-Werte 
    ''' ist bei einem Fehlschlag nicht verwendbar.</returns>
    ''' <remarks></remarks>
    Public Shared Function GetApplicationOnFileExtension(ByVal strFileExtension As String, _
                                                         ByRef strRet_AppName As String, _
                                                         Optional ByVal strFileFullPathForShell As String = "", _
                                                         Optional ByRef strRet_ShellOpenCmd As String = "") As Boolean
        ' Starts as given and gets a leading dot below, so "txt" and ".txt" both look up ".txt".
        Dim strExtSearch As String = strFileExtension
        Dim objSubKey As RegistryKey
        Dim strType As String = ""
        Dim strOpenCommand As String = ""

        Try
            ' Punkt davorsetzen, falls nicht erfolgt übergeben:
            If Not strFileExtension.StartsWith(".") Then strExtSearch = "." & strFileExtension

            ' Registry.ClassesRoot is HKEY_CLASSES_ROOT, the merged view of per-user and
            ' machine-wide file associations.
            Dim ClassesRootKey As RegistryKey = Registry.ClassesRoot
            ' OpenSubKey returns Nothing for an unknown extension, and GetValue(Nothing) returns
            ' Nothing when the key has no default value. Either case makes the next call throw,
            ' and this Try turns that into False.
            Try
                ' 1. Lese-Aktion
                ' Schlüssel der Dateierweiterung unter HKEY_CLASSES_ROOT öffnen
                objSubKey = ClassesRootKey.OpenSubKey(strExtSearch)
                ' Der Standardwert des Schlüssels liefert den Dateityp
                strType = objSubKey.GetValue(Nothing).ToString
                ' Schlüssel wieder freigeben
                objSubKey.Close()
            Catch ex As Exception
                ' Fehler: geöffneten Schlüssel trotzdem freigeben
                If objSubKey IsNot Nothing Then objSubKey.Close()
                Return False
            End Try

            ' The default value read above is the file type name, and its shell\open\command key
            ' holds the open command. A missing key or an empty default value again ends in False.
            Try
                ' 2. Lese-Aktion
                ' Open-Befehl des Dateityps unter HKEY_CLASSES_ROOT öffnen
                objSubKey = ClassesRootKey.OpenSubKey(strType & "\shell\open\command")
                ' Der Standardwert des Schlüssels liefert den Befehl
                strOpenCommand = objSubKey.GetValue(Nothing).ToString

                ' Schlüssel wieder freigeben
                objSubKey.Close()
            Catch ex As Exception
                ' Fehler: geöffneten Schlüssel trotzdem freigeben
                If objSubKey IsNot Nothing Then objSubKey.Close()
                Return False
            End Try

            ' Übergabe-Parameter Filename berücksichtigen und ggf als Kombi anbinden:
            Dim intSearchPos As Integer = strOpenCommand.IndexOf(" %1")
            ' Only the first " %1" with a leading space is matched. Everything from there on,
            ' including any further arguments, is dropped before the quoted path is appended.
            ' Example: app.exe %1 with path D:\a.txt gives AppName app.exe and command app.exe
            ' "D:\a.txt". A command written as app.exe "%1" contains no " %1", so it takes the
            ' other branch unchanged and its AppName still holds "%1".
            If intSearchPos > 0 Then
                strOpenCommand = strOpenCommand.Substring(0, intSearchPos)
                strRet_AppName = strOpenCommand
                ' Filename per "" eingerahmt dranhängen
                strOpenCommand = strOpenCommand & " " & Convert.ToChar(34) & strFileFullPathForShell & Convert.ToChar(34)
                ' strRet_ShellOpenCmd is written only when a path was given; otherwise it keeps
                ' the caller's value. strRet_AppName is set on every successful path.
                If Not String.IsNullOrEmpty(strFileFullPathForShell) Then
                    strRet_ShellOpenCmd = strOpenCommand
                End If
            Else
                strRet_AppName = strOpenCommand
                ' Filename per "" eingerahmt dranhängen
                If Not String.IsNullOrEmpty(strFileFullPathForShell) Then
                    strRet_ShellOpenCmd = strOpenCommand & " " & Convert.ToChar(34) & strFileFullPathForShell & Convert.ToChar(34)
                End If
            End If

            ' True means both registry reads succeeded. The file at strFileFullPathForShell is not
            ' checked.
            Return True

        Catch ex As Exception
            'Fehler- Keine Information beschaffbar.
            Return False

        End Try

    End Function
    ''' <summary>
    ''' Ermittelt für einen übergebenen Datei-Erweiterungs-Code (z.B. ".TXT"), 
    ''' beide möglichen Codes <c>mit oder ohne .</c> werden akzeptiert, 
    ''' die in der Registry hinterlegte Anwendung.
    ''' </summary>
    ''' <param name="strFileExtension">Der Dateityp ohne Punkt oder mit punkt. BEIDES IST OK!</param>
    ''' <param name="strRet_AppName">App-Name, den Windows ausführt, Rückgabewert byRef.</param>
    ''' <param name="strFileFullPathForShell">Dateiname, der ausgeführt werden soll 
    ''' als FullPathFileName mit vollem Pfad.</param>
    ''' <param name="strRet_ShellOpenCmd">Fertiger Befehl, um die Datei wie per Doppelklick im Explorer zu öffnen, byRef</param>
    ''' <returns>Ist die Funktion erfolgreich, so wird <c>True</c> geliefert, sonst <c>False</c>. Der Inhalt der Rückgabe byRef-Werte 
    ''' ist bei einem Fehlschlag nicht verwendbar.</returns>
    ''' <remarks></remarks>
    Public Function GetRegisteredApplicationOnFileExtensionCOM(ByVal strFileExtension As String, _
                                                         ByRef strRet_AppName As String, _
                                                         Optional ByVal strFileFullPathForShell As String = "", _
                                                         Optional ByRef strRet_ShellOpenCmd As String = "") As Boolean

        ' Instance wrapper for COM clients. It carries a different name from the shared function
        ' it forwards to.
        Return GetApplicationOnFileExtension(strFileExtension, strRet_AppName, strFileFullPathForShell, strRet_ShellOpenCmd)

    End Function

#End Region ' ShellExecuteExOnForm

End Class
