''' <summary>
''' T23: Mono shows the balloon tip of a tray icon as a window of its own (NotifyIcon's
''' BalloonWindow) with the text; it closes it after ten seconds at the earliest, so the test closes it.
''' </summary>
Public Class NotifyIconTests
    <Fact>
    Public Sub BalloonTipShowsText()
        Dim strErr As String = ""
        Dim tmrErr As Timer = AnswerForm(Of frmErrorDisplay)(Sub(frm)
                                                                 strErr = Ctl(Of TextBox)(frm, "txtErrorString").Text
                                                                 frm.Dispose()
                                                             End Sub)
        Dim ni As New clsNotifyIcon
        Try
            ni.ShowBaloonTipInfo("Text aus T23", "Titel T23", 1, clsNotifyIcon.ToolTipIconEnum.warningIco)
            Dim frmBalloon As Form = Nothing
            Assert.True(PumpUntil(Function()
                                      frmBalloon = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType.Name = "BalloonWindow" AndAlso f.Visible)
                                      Return frmBalloon IsNot Nothing
                                  End Function, 5))
            Assert.Equal("Text aus T23", frmBalloon.Text)
            Assert.Equal("", strErr)
        Finally
            tmrErr.Dispose()
            ' Mono would dispose the tray icon only when the test run ends, and fail then without X.
            CType(GetType(clsNotifyIcon).GetField("_ni", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(ni), IDisposable)?.Dispose()
        End Try
    End Sub
End Class
