''' <summary>
''' Form whose four buttons each pass one call to the DataMgr object, and which lets callers switch
''' those buttons on or off. DataMgr is created along with the form but has a public setter. Each
''' click reads the property at that moment, so assigning a different instance sends all later
''' clicks to it.
''' </summary>
Public Class frmDataGridEditorBasic
    Public Property DataMgr As clsDataMgrUI = New clsDataMgrUI

    Private Sub btnNewRecord_Click(sender As System.Object, e As System.EventArgs) Handles btnNewRecord.Click
        DataMgr.NewRecord()
    End Sub

    Private Sub btnDeleteRecord_Click(sender As System.Object, e As System.EventArgs) Handles btnDeleteRecord.Click
        DataMgr.DeleteRecord(Nothing, -1)
    End Sub

    Private Sub btnSaveToDatabase_Click(sender As System.Object, e As System.EventArgs) Handles btnSaveToDatabase.Click
        DataMgr.SaveToDB(True)
    End Sub

    Private Sub btnRejectAllChanges_Click(sender As System.Object, e As System.EventArgs) Handles btnRejectAllChanges.Click
        DataMgr.RejectAllChanges()
    End Sub


    ''' <summary>
    ''' A parameter left as Nothing keeps that button's current Enabled state, so
    ''' EnableDataActionButtons(blnSave:=False) disables only the save button.
    ''' </summary>
    Public Sub EnableDataActionButtons(Optional ByVal blnNew As Boolean? = Nothing,
                                       Optional ByVal blnSave As Boolean? = Nothing,
                                       Optional ByVal blnDelete As Boolean? = Nothing,
                                       Optional ByVal blnCancel As Boolean? = Nothing)

        If Not (blnNew Is Nothing) Then Me.btnNewRecord.Enabled = CBool(blnNew)
        If Not (blnSave Is Nothing) Then Me.btnSaveToDatabase.Enabled = CBool(blnSave)
        If Not (blnDelete Is Nothing) Then Me.btnDeleteRecord.Enabled = CBool(blnDelete)
        If Not (blnCancel Is Nothing) Then Me.btnRejectAllChanges.Enabled = CBool(blnCancel)

    End Sub

End Class
