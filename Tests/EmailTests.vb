''' <summary>
''' T20: mails go to an SMTP receiver on 127.0.0.1: Python's smtpd DebuggingServer, which prints each
''' mail, here also with its envelope recipients (RCPT).
''' </summary>
Public Class EmailTests
    ''' <summary>
    ''' Format string for LocalServer. Doubled braces become single braces in the Python dict, and
    ''' {0} becomes the port. The subclass prints "RCPT" and the envelope recipients before
    ''' delegating to DebuggingServer, so BCC recipients show up in Output.
    ''' </summary>
    Private Const conSmtpd As String = "-W ignore -c ""import smtpd, asyncore; S = type('S', (smtpd.DebuggingServer,), {{'process_message': " &
        "lambda self, peer, frm, rcpt, data, **kw: print('RCPT', rcpt) or smtpd.DebuggingServer.process_message(self, peer, frm, rcpt, data)}}); " &
        "S(('127.0.0.1', {0}), None); asyncore.loop()"""

    <Fact>
    Public Sub SentAtOnceReachesServer()
        ' GetTempFileName creates an empty file that serves as the attachment.
        Dim strAtt As String = IO.Path.GetTempFileName()
        Using srv As New LocalServer(conSmtpd)
            ' The ";"-separated To list comes out in the header comma-joined, as the assertions
            ' below check.
            Assert.True((New clsEmail).SendEmail("an@example.org; cc2@example.org", "Betreff T20", "Hallo Welt", "127.0.0.1", "", "", srv.Port,
                                                 strAdrCC:="cc@example.org", strFromAdress:="ich@example.org", strFromName:="Ich",
                                                 strAttachmentFileFullPath:=strAtt))
            ' The server prints asynchronously, so the loop waits for the body. Output is the
            ' failure message.
            Assert.True(PumpUntil(Function() srv.Output.Contains("Hallo Welt")), srv.Output)
            Assert.Contains("Subject: Betreff T20", srv.Output)
            Assert.Contains("To: an@example.org, cc2@example.org", srv.Output)
            Assert.Contains("Cc: cc@example.org", srv.Output)
            Assert.Contains("From: ""Ich"" <ich@example.org>", srv.Output)
        End Using
        ' Once sent, and once failed (no server now), the attachment is closed again: Mono
        ' refuses a second open without sharing while a stream on the file is still open.
        IO.File.Open(strAtt, IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None).Dispose()
        ' Nothing listens on port 1, so sending fails. blnShowSendExceptions False returns False
        ' without a window.
        Assert.False((New clsEmail).SendEmail("an@example.org", "T20", "x", "127.0.0.1", "", "", 1, strFromAdress:="ich@example.org",
                                              strAttachmentFileFullPath:=strAtt, blnShowSendExceptions:=False))
        IO.File.Open(strAtt, IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None).Dispose()
        IO.File.Delete(strAtt)
    End Sub

    <Fact>
    Public Sub FormModeOpensFilledFormThatSendsWithCopyToMe()
        Using srv As New LocalServer(conSmtpd)
            Assert.True((New clsEmail).SendEmail("an@example.org", "Im Formular", "Text", "127.0.0.1", "", "", srv.Port, strFromAdress:="ich@example.org",
                                                 intSendMode:=clsEmail.EmailSendMode.ShowSendEmailForm, blnSendCopyToMe:=True))
            ' In form mode, SendEmail returns once the form is shown. Single also checks that
            ' exactly one such form is open.
            Dim frm As frmMailSend = Application.OpenForms.OfType(Of frmMailSend).Single
            Try
                Assert.True(frm.Visible)
                Assert.Equal("an@example.org", Ctl(Of TextBox)(frm, "txtTo").Text)
                Assert.Equal("Im Formular", Ctl(Of TextBox)(frm, "txtSubject").Text)
                Assert.Equal("ich@example.org", Ctl(Of TextBox)(frm, "txtFrom").Text)
                Assert.True(Ctl(Of CheckBox)(frm, "cbxSendCopyToMe").Checked)
                Ctl(Of TextBox)(frm, "txtBody").Text = "Im Formular geschrieben"
                Ctl(Of Button)(frm, "btnSend").PerformClick()
                Assert.True(PumpUntil(Function() srv.Output.Contains("Im Formular geschrieben")), srv.Output)
                ' After sending, the form is either disposed or hidden.
                Assert.True(frm.IsDisposed OrElse Not frm.Visible)
                ' The copy to me goes as BCC: only the envelope names it.
                Assert.Contains("RCPT ['an@example.org', 'ich@example.org']", srv.Output)
            Finally
                ' Disposed in Finally so that a failed assertion does not leave the form open for
                ' later tests.
                frm.Dispose()
            End Try
        End Using
    End Sub
End Class
