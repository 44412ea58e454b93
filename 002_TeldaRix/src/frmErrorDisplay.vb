''' <summary>
''' Shows an error text that the user can copy to the clipboard, and can block closing until a
''' protection code is typed. CheckOkProtection is the single gate for this. It passes when
''' OkProtectionLevel is NoProtection. Otherwise it compares the typed input with OkProtectionCode,
''' ignoring case. The TextChanged handler uses it to enable OK, and FormClosing uses it to cancel
''' any close, so callers set both properties before showing the form. OnLoad binds the code label
''' so the expected code is visible.
''' </summary>
Public Class frmErrorDisplay

    Public Property OkProtectionLevel As clsEnums.OkProtectionLevelEnum = clsEnums.OkProtectionLevelEnum.NoProtection
    Public Property OkProtectionCode As String = ""

    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
        Try
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    Private Sub btnCopy2Clipboard_Click(sender As System.Object, e As System.EventArgs) Handles btnCopy2Clipboard.Click
        Try
            My.Computer.Clipboard.SetText(txtErrorString.Text)
            MsgBox("Error-Text in die Zwischenablage kopiert.")
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub


    Private Sub txtOkProtectionCodeInp_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtOkProtectionCodeInp.TextChanged
        Try
            Dim l_bOK As Boolean = CheckOkProtection()
            ' OK stays enabled only while the current input passes the check.
            btnOK.Enabled = l_bOK
            ' Wenn OK-Protection-Code eingegeben und OK-Button enabled: setze Fokus darauf!
            If l_bOK AndAlso OkProtectionLevel > clsEnums.OkProtectionLevelEnum.NoProtection Then
                btnOK.Select()
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    Private Function CheckOkProtection() As Boolean
        Try
            If OkProtectionLevel > clsEnums.OkProtectionLevelEnum.NoProtection Then
                ' Ordinal, case-insensitive comparison, so an input of "ab12" matches a code of
                ' "AB12".
                Return txtOkProtectionCodeInp.Text.Equals(OkProtectionCode, StringComparison.OrdinalIgnoreCase)
            End If
            ' Any level not above NoProtection passes without input.
            Return True
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
            ' An exception counts as a failed check, so closing stays blocked.
            Return False
        End Try
    End Function

    Private Sub frmErrorDisplay_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Ist OK-Protection bestanden, prüfe ob Code korrekt eingegeben und erlaube dann erst das Schließen des Dialogs:
            If Not CheckOkProtection() Then
                MsgBox("Bitte zunächst den OK-Protection-Code eingeben!")
                ' Cancelling here blocks every close path, including btnOK's Me.Close() and the
                ' window's close box.
                e.Cancel = True
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    Protected Overrides Sub OnLoad(e As System.EventArgs)
        Try
            ' The label's Text follows this form's OkProtectionCode property, so the required code
            ' is shown.
            lblOkProtectionCode.DataBindings.Add("Text", Me, "OkProtectionCode")
            MyBase.OnLoad(e)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub

End Class
