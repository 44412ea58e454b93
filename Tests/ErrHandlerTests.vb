''' <summary>
''' The error window is modal: FormsHelpers.AnswerForm reads and closes it, typing its
''' OK-protection code first.
''' </summary>
Public Class ErrHandlerTests
    ''' <summary>
    ''' Every error window answered is added, so the count shows how many windows opened.
    ''' </summary>
    Private ReadOnly _lstSeen As New List(Of frmErrorDisplay)
    Private _strText As String = ""
    ''' <summary>
    ''' Read before the code is typed, to show whether OK started locked.
    ''' </summary>
    Private _blnOKEnabledBeforeCode As Boolean
    Private _strCodeShown As String = ""

    Private Sub AnswerErrorWindow()
        AnswerForm(Of frmErrorDisplay)(Sub(frm)
                                           _lstSeen.Add(frm)
                                           _strText = Ctl(Of TextBox)(frm, "txtErrorString").Text
                                           _blnOKEnabledBeforeCode = Ctl(Of Button)(frm, "btnOK").Enabled
                                           _strCodeShown = Ctl(Of Label)(frm, "lblOkProtectionCode").Text
                                           ' Typing the form's own code unlocks OK. When the code
                                           ' is "", nothing changes.
                                           Ctl(Of TextBox)(frm, "txtOkProtectionCodeInp").Text = frm.OkProtectionCode
                                           Ctl(Of Button)(frm, "btnOK").PerformClick()
                                       End Sub)
    End Sub

    <Fact>
    Public Sub ShowsWindowWithoutRethrow()
        AnswerErrorWindow()
        clsErrHandler.DisplayError(New InvalidOperationException("kaputt"), "Beim Speichern", clsErrHandler.ExHandlingModeEnum.ShowMsgOnly)
        Assert.Single(_lstSeen)
        Assert.StartsWith("Beim Speichern", _strText)
        Assert.Contains("System.InvalidOperationException: kaputt", _strText)
        Assert.True(_blnOKEnabledBeforeCode)
        ' Without rethrow, no protection code is set and OK is usable at once.
        Assert.Equal("", _lstSeen(0).OkProtectionCode)
    End Sub

    <Fact>
    Public Sub RethrowFlagOfCallerRethrowsAfterCodeIsTyped()
        AnswerErrorWindow()
        ' A single value without a matching field makes a count mismatch. Because of the rethrow
        ' flag, the window demands a code before OK, and the exception then reaches the caller.
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() clsDataSQLTools.BuildCritString(objFldNamesAndValuesCrit:={"A"}, blnRethrowException:=True))
        Assert.Contains("Die Anzahl der Elemente", ex.Message)
        Assert.Single(_lstSeen)
        Assert.False(_blnOKEnabledBeforeCode)
        ' The code is exactly one digit, and the label shows the same digit.
        Assert.Matches("^[0-9]$", _lstSeen(0).OkProtectionCode)
        Assert.Equal(_lstSeen(0).OkProtectionCode, _strCodeShown)

        AnswerErrorWindow()
        ' Without rethrow, the same error still shows a window and the call returns "1=2".
        Assert.Equal("1=2", clsDataSQLTools.BuildCritString(objFldNamesAndValuesCrit:={"A"}, blnRethrowException:=False))
        Assert.Equal(2, _lstSeen.Count)
    End Sub

    <Fact>
    Public Sub RaiseOnlyModeRethrowsWithoutWindow()
        Dim exIn As New ArgumentException("x")
        ' No answerer is set up here, so this test relies on no window opening. Same checks that
        ' the very instance passed in is rethrown.
        Assert.Same(exIn, Assert.Throws(Of ArgumentException)(Sub() clsErrHandler.DisplayError(exIn, "", clsErrHandler.ExHandlingModeEnum.StdExecRaiseOnly)))
    End Sub
End Class
