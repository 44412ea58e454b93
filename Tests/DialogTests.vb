''' <summary>
''' T25: each dialog, answered from a timer, returns what was chosen or typed, or its cancel value.
''' The list dialog's search filters on every visible column of the first visible column's type.
''' </summary>
Public Class DialogTests
    Implements IDisposable
    ''' <summary>
    ''' Text of every error window the constructor's answerer closes. The list tests assert it is
    ''' still empty at their end, so a hidden error fails them.
    ''' </summary>
    Private _strErr As String = ""
    Private _strNamesLeft As String = ""
    Private ReadOnly _tmrErr As Timer

    Public Sub New()
        ' The answerer starts before any dialog in the test opens. blnEvery keeps it answering
        ' each error window instead of stopping after the first one.
        _tmrErr = AnswerForm(Of frmErrorDisplay)(Sub(frm)
                                           ' Appends instead of assigning, so text from several
                                           ' windows all reaches the assertion.
                                           _strErr &= Ctl(Of TextBox)(frm, "txtErrorString").Text
                                           Ctl(Of Button)(frm, "btnOK").PerformClick()
                                       End Sub, blnEvery:=True)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Stops this test's error answerer so it cannot close windows that belong to a later test.
        _tmrErr.Dispose()
    End Sub

    ''' <summary>
    ''' Types each "|"-separated part of strSearch into the search box and leaves it, which filters,
    ''' notes the names left in _strNamesLeft, then picks row intPick and presses OK.
    ''' </summary>
    Private Sub SearchAndPick(ByVal strSearch As String, ByVal intPick As Integer)
        ' Only sets up a timer. The dialog is answered when the caller later opens it modally, so
        ' this must be called before the call that shows the list.
        AnswerForm(Of frmGetValueFromDialog)(Sub(frm)
                                                 Dim txt As TextBox = Ctl(Of TextBox)(frm, "txtSearchEntry_1")
                                                 ' A part after "|" runs a second search. For
                                                 ' example, "Mü|" searches "Mü" and then the empty
                                                 ' string.
                                                 For Each strPart As String In strSearch.Split("|"c)
                                                     ' The box gets focus first so that moving focus to
                                                     ' the grid afterwards makes it leave, which runs the
                                                     ' filter.
                                                     txt.Focus()
                                                     txt.Text = strPart
                                                     frm.dgvValueList.Focus()
                                                 Next
                                                 ' Read after the last part, so it holds the rows of
                                                 ' the final search. Every caller's data has a "Name"
                                                 ' column.
                                                 _strNamesLeft = String.Join(",", frm.dgvValueList.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("Name").Value))
                                                 ' Clearing first leaves only row intPick marked.
                                                 ' That index counts the filtered rows, so "mü"
                                                 ' leaving Müller and Schulz makes row 1 Schulz.
                                                 frm.dgvValueList.ClearSelection()
                                                 frm.dgvValueList.Rows(intPick).Selected = True
                                                 Ctl(Of Button)(frm, "btnOK").PerformClick()
                                             End Sub)
    End Sub

    <Fact>
    Public Sub ListFromDataTableSearchesVisibleTextColumns()
        Dim dt As New DataTable
        dt.Columns.Add("ID", GetType(Integer)) : dt.Columns.Add("Name", GetType(String)) : dt.Columns.Add("Ort", GetType(String))
        ' "mü" is found in Müller's name and in Schulz's town München, so only Meier drops out.
        ' This shows that both text columns are searched and that case is ignored.
        dt.Rows.Add(1, "Meier", "Berlin") : dt.Rows.Add(2, "Müller", "Hamburg") : dt.Rows.Add(3, "Schulz", "München")
        SearchAndPick("mü", 1)
        ' Starts True so the assertion shows the call itself reported no cancel.
        Dim blnCancelled As Boolean = True
        ' Row 1 of the two rows left is Schulz, whose ID column gives 3.
        Assert.Equal(3, clsToolsDiv.GetValueFromDialog(dt, strRetValColIdxOrName:="ID", blnRet_DialogCancelled:=blnCancelled))
        Assert.False(blnCancelled)
        Assert.Equal("Müller,Schulz", _strNamesLeft)
        Assert.Equal("", _strErr)
    End Sub

    <Fact>
    Public Sub ListFromSqlQueriesOnSearchInput()
        Using cnn = NewAccessDb("CREATE TABLE Kunde (ID INTEGER PRIMARY KEY, Name TEXT(50), Ort TEXT(50))",
                                "INSERT INTO Kunde VALUES (1, 'Meier', 'Berlin'), (2, 'Müller', 'Hamburg'), (3, 'Schulz', 'München')")
            ' With strDftSort "Name", Müller comes before Schulz, so row 0 of the query for "Mü"
            ' is Müller, ID 2.
            SearchAndPick("Mü", 0)
            Assert.Equal(2, clsToolsDiv.GetValueFromDialog(cnn, "SELECT ID, Name, Ort FROM Kunde", strDftSort:="Name",
                                                           intCreateValueListMode:=frmGetValueFromDialog.GetValueFromDialogCreateValueListModeEnum.FromSqlOnSearchInput))
            Assert.Equal("Müller,Schulz", _strNamesLeft)

            ' Rows loaded at start: a search, then an empty one, shows all rows again.
            SearchAndPick("Mü|", 2)
            ' The form is built directly to use FromSqlOnFormLoad. InvisibleColList "0" hides the
            ' ID column, and ShowForm in showDialog mode blocks until the answerer presses OK. Row
            ' 2 of the restored list is Schulz, ID 3.
            Using dlg As New frmGetValueFromDialog With {.cnn = cnn, .SQLSelect = "SELECT ID, Name, Ort FROM Kunde", .RetValColIdxOrName = "ID", .InvisibleColList = "0",
                                                          .CreateValueListMode = frmGetValueFromDialog.GetValueFromDialogCreateValueListModeEnum.FromSqlOnFormLoad, .ShowFormMode = clsEnums.ShowFormMode.showDialog}
                dlg.ShowForm()
                Assert.Equal("Meier,Müller,Schulz", _strNamesLeft)
                Assert.Equal(3, CInt(dlg.RetVal))
            End Using

            ' A cancelled multiple choice for COM gives the cancel value.
            AnswerForm(Of frmGetValueFromDialog)(Sub(frm) Ctl(Of Button)(frm, "btnCancel").PerformClick())
            ' With blnMultiSelect, cancel returns objRetValOnCancel, here "".
            Assert.Equal("", (New clsToolsDiv).GetValueFromDialogCOM(cnn, "SELECT ID, Name FROM Kunde", blnMultiSelect:=True, objRetValOnCancel:=""))
        End Using
        Assert.Equal("", _strErr)
    End Sub

    <Fact>
    Public Sub ListFromIdsAndCaptionsCancelled()
        AnswerForm(Of frmGetValueFromDialog)(Sub(frm) Ctl(Of Button)(frm, "btnCancel").PerformClick())
        Dim blnCancelled As Boolean = False
        ' The array alternates IDs and captions. blnCancelled starts False so the True afterwards
        ' proves the call set it.
        Assert.Equal("keiner", clsToolsDiv.GetValueFromDialog({1, "Eins", 2, "Zwei"}, objRetValOnCancel:="keiner", blnRet_DialogCancelled:=blnCancelled))
        Assert.True(blnCancelled)
    End Sub

    <Fact>
    Public Sub ListStaysOpenAfterOkWithNoRowMarked()
        ' OK with no row marked brings a message and must leave the list open: the answerer then
        ' closes the message, and at its next tick the list, which cancels it.
        AnswerForm(Of frmGetValueFromDialog)(Sub(frm)
                                                 frm.dgvValueList.ClearSelection()
                                                 Ctl(Of Button)(frm, "btnOK").PerformClick()
                                             End Sub)
        Dim blnCancelled As Boolean = False
        ' "keiner" and the cancel flag here come from the answerer's later close of the list, not
        ' from the OK press.
        Assert.Equal("keiner", clsToolsDiv.GetValueFromDialog({1, "Eins", 2, "Zwei"}, objRetValOnCancel:="keiner", blnRet_DialogCancelled:=blnCancelled))
        Assert.True(blnCancelled)
    End Sub

    <Fact>
    Public Sub NumberTypedOrCancelled()
        Dim strMinMax As String = ""
        AnswerForm(Of frmGetNumValueFromDialog)(Sub(frm)
                                                    ' Read inside the answer, while the form is still
                                                    ' open.
                                                    strMinMax = Ctl(Of Label)(frm, "lblMinMaxValInfo").Text
                                                    ' 12.5 lies between the bounds 0 and 100 that the
                                                    ' label shows from the last two arguments.
                                                    Ctl(Of NumericUpDown)(frm, "ctlNumValue").Value = 12.5D
                                                    Ctl(Of Button)(frm, "btnOK").PerformClick()
                                                End Sub)
        Assert.Equal(12.5D, clsToolsDiv.GetNumValueFromDialog("Menge?", "Menge", 1, 0, 0, 100))
        Assert.Equal("MIN Wert: 0 | MAX Wert: 100", strMinMax)

        AnswerForm(Of frmGetNumValueFromDialog)(Sub(frm) Ctl(Of Button)(frm, "btnCancel").PerformClick())
        ' Cancel returns decRetOnCancel, not the number shown.
        Assert.Equal(-1D, clsToolsDiv.GetNumValueFromDialog("Menge?", decRetOnCancel:=-1))
    End Sub

    <Fact>
    Public Sub PasswordTypedOrCancelled()
        Dim strCaption As String = ""
        AnswerForm(Of frmPwdDlg)(Sub(frm)
                                     strCaption = Ctl(Of Label)(frm, "lblDlgCaption").Text
                                     ' The caption argument of GetPwdFromDialog appears in
                                     ' lblDlgCaption, as the assertion below checks.
                                     Ctl(Of TextBox)(frm, "txtPwd").Text = "geheim"
                                     Ctl(Of Button)(frm, "btnOK").PerformClick()
                                 End Sub)
        Dim intResult As clsEnums.DialogResultEnum
        Assert.Equal("geheim", (New clsToolsDiv).GetPwdFromDialog("Passwort für Konto X", intResult))
        Assert.Equal(clsEnums.DialogResultEnum.OK, intResult)
        Assert.Equal("Passwort für Konto X", strCaption)

        AnswerForm(Of frmPwdDlg)(Sub(frm)
                                     ' Text typed before Cancel is not returned: the result is ""
                                     ' and the result flag is Cancel.
                                     Ctl(Of TextBox)(frm, "txtPwd").Text = "verworfen"
                                     Ctl(Of Button)(frm, "btnCancel").PerformClick()
                                 End Sub)
        Assert.Equal("", (New clsToolsDiv).GetPwdFromDialog("Passwort", intResult))
        Assert.Equal(clsEnums.DialogResultEnum.Cancel, intResult)
    End Sub

    <Fact>
    Public Sub TextShownAsDialog()
        Dim strShown As String = ""
        AnswerForm(Of frmDisplayText)(Sub(frm)
                                          ' Title, headline, text and the box's ReadOnly flag are
                                          ' joined with "|", so one assertion checks all four.
                                          strShown = frm.Text & "|" & frm.lblHeadline.Text & "|" & frm.txtDisplayText.Text & "|" & frm.txtDisplayText.ReadOnly
                                          Ctl(Of Button)(frm, "btnOK").PerformClick()
                                      End Sub)
        ' The window title asserted below is not among the arguments passed.
        Assert.Equal(DialogResult.OK, clsToolsDiv.DisplayText("Zeile 1", "Überschrift", "", clsEnums.ShowFormMode.showDialog))
        Assert.Equal("Info..|Überschrift|Zeile 1|True", strShown)
    End Sub
End Class
