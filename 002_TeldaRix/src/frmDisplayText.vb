''' <summary>
''' Dialog that closes with an OK result and can copy its headline, a line of 25 dashes and the body
''' text to the clipboard.
''' </summary>
Public Class frmDisplayText

    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCopyToClipboard_Click(sender As System.Object, e As System.EventArgs) Handles btnCopyToClipboard.Click
        My.Computer.Clipboard.SetText(Me.lblHeadline.Text & vbNewLine & New String("-"c, 25) & vbNewLine & txtDisplayText.Text)
    End Sub
End Class
