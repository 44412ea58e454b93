''' <summary>
''' Password prompt of clsToolsDiv.GetPwdFromDialog: caption, masked input, OK and Cancel. The
''' buttons carry their DialogResult, so either closes the dialog.
''' </summary>
Public Class frmPwdDlg

End Class
