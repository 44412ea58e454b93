''' <summary>
''' Progress window of clsWebClient: the caller moves pgb1 and writes lblValueInfoText1, and reads
''' CancelIndicator, which the cancel button sets.
''' </summary>
Public Class frmProgressBar

    Public Property CancelIndicator As Boolean = False

    ''' <summary>
    ''' Sets range and step of the bar, title and info text, shows the cancel button only when
    ''' blnShowCancelButton is set, and shows the form in the given mode.
    ''' </summary>
    Public Sub Init1(ByVal intMin As Integer, ByVal intMax As Integer, ByVal intStep As Integer,
                     ByVal strWindowTitle As String, ByVal strInfoText As String,
                     ByVal blnShowCancelButton As Boolean, ByVal intShowFormMode As clsEnums.ShowFormMode)
        pgb1.Minimum = intMin
        pgb1.Maximum = intMax
        pgb1.Step = intStep
        pgb1.Value = intMin
        Me.Text = strWindowTitle
        lblInfoText.Text = strInfoText
        lblValueInfoText1.Text = ""
        btnCancel.Visible = blnShowCancelButton
        CancelIndicator = False
        clsToolsDiv.ShowForm(Me, intShowFormMode)
    End Sub

    Public Sub CloseForm()
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        CancelIndicator = True
        btnCancel.Enabled = False
    End Sub

End Class
