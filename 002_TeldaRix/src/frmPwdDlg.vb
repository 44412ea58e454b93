''' <summary>
''' Password prompt of clsToolsDiv.GetPwdFromDialog: caption, masked input, OK and Cancel.
''' </summary>
Public Class frmPwdDlg
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblDlgCaption As New Label With {.Location = New Point(12, 9), .Size = New Size(300, 40), .Text = "Passwort-Eingabe"}
    Friend WithEvents txtPwd As New TextBox With {.Location = New Point(12, 55), .Size = New Size(300, 22), .UseSystemPasswordChar = True, .TabIndex = 0}
    Friend WithEvents btnOK As New Button With {.Location = New Point(156, 90), .Size = New Size(75, 28), .Text = "&OK", .DialogResult = DialogResult.OK, .TabIndex = 1}
    Friend WithEvents btnCancel As New Button With {.Location = New Point(237, 90), .Size = New Size(75, 28), .Text = "&Abbrechen", .DialogResult = DialogResult.Cancel, .TabIndex = 2}

    Public Sub New()
        Me.Text = "Passwort"
        Me.ClientSize = New Size(324, 128)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Controls.AddRange({lblDlgCaption, txtPwd, btnOK, btnCancel})
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
    End Sub

End Class
