''' <summary>
''' File dialogs of the library's forms (frmDataViewer's exports).
''' </summary>
Public Class clsFileDialogs

    ''' <summary>
    ''' Asks for a file to save to, starting in strInitDir with strDftFileName, and returns its full
    ''' path; strFileExt is added when the name has none. Cancel and errors return strRetOnCancel.
    ''' </summary>
    Public Function SaveFileFromDialog(ByVal strInitDir As String,
                                       ByVal strTitle As String,
                                       ByVal strDftFileName As String,
                                       ByVal strFilter As String,
                                       ByVal strFileExt As String,
                                       Optional ByVal blnOverwritePrompt As Boolean = True,
                                       Optional ByVal strRetOnCancel As String = "") As String
        Try
            Using dlg As New SaveFileDialog
                dlg.InitialDirectory = strInitDir
                dlg.Title = strTitle
                dlg.FileName = strDftFileName
                dlg.Filter = strFilter
                dlg.DefaultExt = strFileExt
                dlg.AddExtension = True
                dlg.OverwritePrompt = blnOverwritePrompt
                If dlg.ShowDialog() = DialogResult.OK Then Return dlg.FileName
            End Using
        Catch ex As Exception
            clsErrHandler.DisplayError(ex)
        End Try
        Return strRetOnCancel
    End Function

End Class
