''' <summary>
''' Setting DialogResult in either button handler closes a modally shown form and reports OK or
''' Cancel to the caller.
''' </summary>
Public Class frmGetNumValueFromDialog

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

End Class
