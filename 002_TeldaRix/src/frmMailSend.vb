''' <summary>
''' Send form of clsEmail.SendEmail's form mode: shows the mail from FormData for editing and sends
''' it through SendEmail's immediate mode.
''' </summary>
Public Class frmMailSend

    ''' <summary>
    ''' The mail and the SMTP account, as SendEmail passes them. The search settings are held for
    ''' the caller only; this form does not read them.
    ''' </summary>
    Public Class MailFormData
        Public Property AdrTo As String = ""
        Public Property Subject As String = ""
        Public Property Body As String = ""
        Public Property SMTPHost As String = ""
        Public Property UsrName As String = ""
        Public Property PWD As String = ""
        Public Property Port As Integer = 25
        Public Property SSL As Boolean = False
        Public Property AdrCC As String = ""
        Public Property AdrBCC As String = ""
        Public Property FromAdress As String = ""
        Public Property FromName As String = ""
        Public Property ReplyTo As String = ""
        Public Property IsBodyHTML As Boolean = False
        Public Property Priority As Integer = clsEmail.EmailPriority.normal
        Public Property AttachmentFileFullPath As String = ""
        Public Property SendCopyToMe As Boolean = False
        Public Property SearchEmail_CnnStr As String = ""
        Public Property SearchEmail_SQLSelect As String = ""
    End Class

    Public ReadOnly Property FormData As New MailFormData

    ''' <summary>
    ''' Fills the fields from FormData and shows the form in the given mode.
    ''' </summary>
    Public Sub ShowForm(ByVal intShowFormMode As clsEnums.ShowFormMode)
        txtFrom.Text = FormData.FromAdress
        txtTo.Text = FormData.AdrTo
        txtCC.Text = FormData.AdrCC
        txtBCC.Text = FormData.AdrBCC
        txtSubject.Text = FormData.Subject
        txtAttachment.Text = FormData.AttachmentFileFullPath
        txtBody.Text = FormData.Body
        cbxSendCopyToMe.Checked = FormData.SendCopyToMe
        clsToolsDiv.ShowForm(Me, intShowFormMode)
    End Sub

    ''' <summary>
    ''' Takes the fields back into FormData and sends at once; the form closes only when the mail
    ''' went out. A copy to me goes as BCC to the sender, or to the user name when the sender has
    ''' no "@".
    ''' </summary>
    Private Sub btnSend_Click(sender As System.Object, e As System.EventArgs) Handles btnSend.Click
        With FormData
            .FromAdress = txtFrom.Text
            .AdrTo = txtTo.Text
            .AdrCC = txtCC.Text
            .AdrBCC = txtBCC.Text
            .Subject = txtSubject.Text
            .AttachmentFileFullPath = txtAttachment.Text
            .Body = txtBody.Text
            .SendCopyToMe = cbxSendCopyToMe.Checked
            Dim strBCC As String = .AdrBCC
            If .SendCopyToMe Then strBCC &= "," & If(.FromAdress.Contains("@"), .FromAdress, .UsrName)
            If (New clsEmail).SendEmail(.AdrTo, .Subject, .Body, .SMTPHost, .UsrName, .PWD, .Port, .SSL, .AdrCC, strBCC,
                                        .FromAdress, .FromName, .ReplyTo, .IsBodyHTML, CType(.Priority, clsEmail.EmailPriority),
                                        .AttachmentFileFullPath, clsEmail.EmailSendMode.SendImmediate) Then
                Me.DialogResult = DialogResult.OK
                Me.Close()
            End If
        End With
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
