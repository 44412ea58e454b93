' Sends e-mail in one of two ways chosen by intSendMode. SendImmediate builds a MailMessage from
' the arguments and sends it through an SmtpClient made by GetSMTPClient, while ShowSendEmailForm
' copies the raw arguments into a frmMailSend form and shows it. Address arguments are lists whose
' items may be separated by commas, semicolons or spaces, and attachments are a "|" separated list
' of file paths. Failures are reported through clsErrHandler.DisplayError and turn into a False
' result, and in immediate mode the SmtpClient is disposed before SendEmail returns.
Option Strict On
Option Explicit On

Imports System.Net.Mail
Imports System.Runtime.InteropServices

<Microsoft.VisualBasic.ComClass()> <System.Runtime.InteropServices.ComVisible(True)> _
Public Class clsEmail

    ''' <summary>
    ''' Values equal the MailPriority members, so the CType before sending and the CInt passed to
    ''' the form keep the same numbers.
    ''' </summary>
    <ComVisible(True)>
    Public Enum EmailPriority
        normal = MailPriority.Normal
        low = MailPriority.Low
        high = MailPriority.High
    End Enum

    <ComVisible(True)>
    Public Enum EmailSendMode
        SendImmediate = 1
        ShowSendEmailForm = 2
    End Enum


    ''' <summary>
    ''' Returns True after a successful send or after the form is shown, and False after any caught
    ''' error or an unknown send mode; in form mode True says nothing about whether the user sends
    ''' later.
    ''' </summary>
    <ComVisible(True)>
    Public Function SendEmail(
                ByVal strAdrTo As String,
                ByVal strSubject As String,
                ByVal strBody As String,
                ByVal strSMTPHost As String,
                ByVal strUsrName As String,
                ByVal strPWD As String,
                Optional ByVal intPort As Integer = 25,
                Optional ByVal blnSSL As Boolean = False,
                Optional ByVal strAdrCC As String = "",
                Optional ByVal strAdrBCC As String = "",
                Optional ByVal strFromAdress As String = "",
                Optional ByVal strFromName As String = "",
                Optional ByVal strReplyTo As String = "",
                Optional ByVal blnIsBodyHTML As Boolean = False,
                Optional ByVal intPriority As EmailPriority = EmailPriority.normal,
                Optional ByVal strAttachmentFileFullPath As String = "",
                Optional ByVal intSendMode As EmailSendMode = EmailSendMode.SendImmediate,
                Optional ByVal blnSendCopyToMe As Boolean = False,
                Optional ByVal intEmailFormShowFormMode As clsEnums.ShowFormMode = clsEnums.ShowFormMode.show,
    Optional ByVal strSearchEmail_CnnStr As String = "",
    Optional ByVal strSearchEmail_SQLSelect As String = "",
                Optional ByVal blnShowSendExceptions As Boolean = True) _
     As Boolean

        ' Declared before the Try, so that the Finally below can close its attachment files.
        Dim objEmail As New MailMessage

        Try

            Select Case intSendMode

                Case EmailSendMode.SendImmediate

                    ' Without a password, a user name triggers a password dialog; with neither,
                    ' the client gets an empty user name and password.
                    If strPWD.Length = 0 Then
                        If strUsrName.Length > 0 Then
                            'UsrName with PWD protection
                            strPWD = (New clsToolsDiv).GetPwdFromDialog("Bitte das Passwort für den email-Account-User: " & strUsrName)
                        Else
                            strPWD = ""
                        End If
                    End If

                    Dim objMailClient As SmtpClient = GetSMTPClient(strSMTPHost, strUsrName, strPWD, intPort, blnSSL)

                    ' The sender falls back to the account name when that looks like an address,
                    ' e.g. an empty strFromAdress and a user name containing "@" make that user
                    ' name the sender.
                    If Not strFromAdress.Contains("@") Then
                        If strUsrName.Contains("@") Then
                            strFromAdress = strUsrName
                        Else
                            strFromAdress = ""
                        End If
                    End If

                    Dim objFrom As New MailAddress(strFromAdress.Trim, strFromName)
                    objEmail.From = objFrom

                    ' Semicolons and spaces become commas before splitting, so "A; B" turns into
                    ' "A,,B"; the empty middle item fails the length check and two recipients are
                    ' added. An item that does not parse as a MailAddress throws a FormatException
                    ' into the outer Catch.
                    strAdrTo = strAdrTo.Replace(";", ",").Replace(" ", ",")
                    For i As Integer = 0 To strAdrTo.Split(","c).GetUpperBound(0)

                        If strAdrTo.Split(","c)(i).Trim.Length > 0 Then
                            Dim objTo As New MailAddress(strAdrTo.Split(","c)(i).Trim)
                            objEmail.To.Add(objTo)
                        End If

                    Next

                    ' CC and BCC follow the same splitting rules as the To list; an empty string
                    ' adds nobody.
                    If strAdrCC.Length > 0 Then

                        strAdrCC = strAdrCC.Replace(";", ",").Replace(" ", ",")
                        For i As Integer = 0 To strAdrCC.Split(","c).GetUpperBound(0)

                            If strAdrCC.Split(","c)(i).Trim.Length > 0 Then
                                Dim objCC As New MailAddress(strAdrCC.Split(","c)(i).Trim)
                                objEmail.CC.Add(objCC)
                            End If

                        Next

                    End If

                    If strAdrBCC.Length > 0 Then

                        strAdrBCC = strAdrBCC.Replace(";", ",").Replace(" ", ",")
                        For i As Integer = 0 To strAdrBCC.Split(","c).GetUpperBound(0)

                            If strAdrBCC.Split(","c)(i).Trim.Length > 0 Then
                                Dim objBCC As New MailAddress(strAdrBCC.Split(","c)(i).Trim)
                                objEmail.Bcc.Add(objBCC)
                            End If

                        Next

                    End If

                    ' The whole reply-to text, commas included, goes to ReplyToList.Add, which
                    ' parses a comma-separated list itself; text without an "@" sets no reply-to.
                    If strReplyTo.Contains("@") Then objEmail.ReplyToList.Add(strReplyTo.Replace(";", ",").Replace(" ", ","))

                    objEmail.Subject = strSubject
                    objEmail.IsBodyHtml = blnIsBodyHTML
                    objEmail.Body = strBody
                    objEmail.Priority = CType(intPriority, MailPriority)

                    ' Each "|" separated item is trimmed and opened as a file attachment; a path
                    ' that cannot be opened throws into the outer Catch, and the Finally still
                    ' closes the files already attached.
                    If strAttachmentFileFullPath.Length > 0 Then
                        'attachment mit "|" getrennt:
                        For i As Integer = 0 To strAttachmentFileFullPath.Split("|"c).GetUpperBound(0)
                            Dim objFilAttachment As New Attachment(strAttachmentFileFullPath.Split("|"c)(i).Trim)
                            objEmail.Attachments.Add(objFilAttachment)
                        Next
                    End If

                    'sending the mail
                    Try
                        ' Only errors of the send itself depend on blnShowSendExceptions; errors
                        ' before this point, such as malformed addresses, are always shown by the
                        ' outer Catch.
                        objMailClient.Send(objEmail)
                        Return True
                    Catch exSend As Exception
                        If blnShowSendExceptions Then clsErrHandler.DisplayError(exSend)
                        Return False
                    Finally
                        ' GetSMTPClient hands ownership of the client to this method, which
                        ' disposes it whether or not the send succeeded.
                        If objMailClient IsNot Nothing Then objMailClient.Dispose()
                    End Try

                Case EmailSendMode.ShowSendEmailForm

                    ' Show Form

                    Dim objFrmSndMail As New frmMailSend
                    ' The form receives the arguments unprocessed: address lists keep their
                    ' separators, an empty password is not prompted for here, and blnSendCopyToMe
                    ' and the two search settings are passed on only in this mode.
                    With objFrmSndMail.FormData
                        .AdrTo = strAdrTo
                        .Subject = strSubject
                        .Body = strBody
                        .SMTPHost = strSMTPHost
                        .UsrName = strUsrName
                        .PWD = strPWD
                        .Port = intPort
                        .SSL = blnSSL
                        .AdrCC = strAdrCC
                        .AdrBCC = strAdrBCC
                        .FromAdress = strFromAdress
                        .FromName = strFromName
                        .ReplyTo = strReplyTo
                        .IsBodyHTML = blnIsBodyHTML
                        .Priority = CInt(intPriority)
                        .AttachmentFileFullPath = strAttachmentFileFullPath
                        .SendCopyToMe = blnSendCopyToMe
                        .SearchEmail_CnnStr = strSearchEmail_CnnStr
                        .SearchEmail_SQLSelect = strSearchEmail_SQLSelect
                    End With
                    ' intEmailFormShowFormMode is a clsEnums.ShowFormMode value handed straight to
                    ' the form.
                    objFrmSndMail.ShowForm(intEmailFormShowFormMode)
                    Return True

                Case Else

                    ' Reached for numbers outside EmailSendMode, e.g. 0 passed by a COM caller.
                    MsgBox("Ungültiger SendMode " & CInt(intSendMode))
                    Return False

            End Select

        Catch ex As Exception

            clsErrHandler.DisplayError(ex)
            Return False

        Finally
            ' Closes the attachment files, also when a send or a later attachment fails. Mono's
            ' MailMessage.Dispose leaves them open, so the attachments are disposed first.
            objEmail.Attachments.Dispose()
            objEmail.Dispose()

        End Try

    End Function

    ''' <summary>
    ''' Builds an unsent SmtpClient for host, port, SSL and credentials, which the caller owns and
    ''' must dispose. A setter that rejects its value, such as a Port of 0 or below, lands in the
    ''' Catch and the result is Nothing.
    ''' </summary>
    Public Function GetSMTPClient(
        ByVal strSMTPHost As String,
        ByVal strUsrName As String,
        ByVal strPWD As String,
        Optional ByVal intPort As Integer = 25,
        Optional ByVal blnSSL As Boolean = False) _
     As SmtpClient

        Try

            Dim objMailClient As New SmtpClient
            objMailClient.Host = strSMTPHost
            objMailClient.Port = intPort
            objMailClient.EnableSsl = blnSSL
            objMailClient.Credentials = New System.Net.NetworkCredential(strUsrName, strPWD)

            Return objMailClient

        Catch ex As Exception

            clsErrHandler.DisplayError(ex)
            Return Nothing

        End Try

    End Function


End Class
