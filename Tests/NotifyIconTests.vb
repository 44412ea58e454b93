''' <summary>
''' T23: Mono shows the balloon tip of a tray icon as a window of its own (NotifyIcon's
''' BalloonWindow) with the text; it closes it after ten seconds at the earliest, so the test closes it.
''' </summary>
Public Class NotifyIconTests
    <Fact>
    Public Sub BalloonTipShowsText()
        Dim strErr As String = ""
        AnswerForm(Of frmErrorDisplay)(Sub(frm)
                                           strErr = Ctl(Of TextBox)(frm, "txtErrorString").Text
                                           frm.Dispose()
                                       End Sub)
        Call (New clsNotifyIcon).ShowBaloonTipInfo("Text aus T23", "Titel T23", 1, clsNotifyIcon.ToolTipIconEnum.warningIco)
        Dim frmBalloon As Form = Nothing
        Assert.True(PumpUntil(Function()
                                  frmBalloon = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType.Name = "BalloonWindow" AndAlso f.Visible)
                                  Return frmBalloon IsNot Nothing
                              End Function, 5))
        Assert.Equal("Text aus T23", frmBalloon.Text)
        frmBalloon.Close()
        Assert.Equal("", strErr)
    End Sub
End Class
