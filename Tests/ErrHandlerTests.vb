''' <summary>
''' The error window is modal: a Forms timer on the test thread reads and closes it, typing its
''' OK-protection code first.
''' </summary>
Public Class ErrHandlerTests
    Private ReadOnly _lstSeen As New List(Of frmErrorDisplay)
    Private _strText As String = ""
    Private _blnOKEnabledBeforeCode As Boolean
    Private _strCodeShown As String = ""

    Private Sub AnswerErrorWindow()
        Dim tmr As New Timer With {.Interval = 200}
        AddHandler tmr.Tick, Sub()
                                 Dim frm As frmErrorDisplay = Application.OpenForms.OfType(Of frmErrorDisplay).FirstOrDefault
                                 If frm Is Nothing Then Return
                                 ' A window that a wrong code keeps open is closed without it, so the test fails, not hangs.
                                 If _lstSeen.Contains(frm) Then tmr.Stop() : frm.Dispose() : Return
                                 _lstSeen.Add(frm)
                                 _strText = frm.Controls("txtErrorString").Text
                                 _blnOKEnabledBeforeCode = frm.Controls("btnOK").Enabled
                                 _strCodeShown = frm.Controls("lblOkProtectionCode").Text
                                 frm.Controls("txtOkProtectionCodeInp").Text = frm.OkProtectionCode
                                 DirectCast(frm.Controls("btnOK"), Button).PerformClick()
                                 If Not frm.Visible Then tmr.Stop()
                             End Sub
        tmr.Start()
    End Sub

    <Fact>
    Public Sub ShowsWindowWithoutRethrow()
        AnswerErrorWindow()
        clsErrHandler.DisplayError(New InvalidOperationException("kaputt"), "Beim Speichern", clsErrHandler.ExHandlingModeEnum.ShowMsgOnly)
        Assert.Single(_lstSeen)
        Assert.StartsWith("Beim Speichern", _strText)
        Assert.Contains("System.InvalidOperationException: kaputt", _strText)
        Assert.True(_blnOKEnabledBeforeCode)
        Assert.Equal("", _lstSeen(0).OkProtectionCode)
    End Sub

    <Fact>
    Public Sub RethrowFlagOfCallerRethrowsAfterCodeIsTyped()
        AnswerErrorWindow()
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() clsDataSQLTools.BuildCritString(objFldNamesAndValuesCrit:={"A"}, blnRethrowException:=True))
        Assert.Contains("Die Anzahl der Elemente", ex.Message)
        Assert.Single(_lstSeen)
        Assert.False(_blnOKEnabledBeforeCode)
        Assert.Matches("^[0-9]$", _lstSeen(0).OkProtectionCode)
        Assert.Equal(_lstSeen(0).OkProtectionCode, _strCodeShown)

        AnswerErrorWindow()
        Assert.Equal("1=2", clsDataSQLTools.BuildCritString(objFldNamesAndValuesCrit:={"A"}, blnRethrowException:=False))
        Assert.Equal(2, _lstSeen.Count)
    End Sub

    <Fact>
    Public Sub RaiseOnlyModeRethrowsWithoutWindow()
        Dim exIn As New ArgumentException("x")
        Assert.Same(exIn, Assert.Throws(Of ArgumentException)(Sub() clsErrHandler.DisplayError(exIn, "", clsErrHandler.ExHandlingModeEnum.StdExecRaiseOnly)))
    End Sub
End Class
