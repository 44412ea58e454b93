<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDataGridEditorBasic
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.dgvMyGrid = New System.Windows.Forms.DataGridView()
        Me.lblTopLeft = New System.Windows.Forms.Label()
        Me.lblBottomRight = New System.Windows.Forms.Label()
        Me.lblTopRight = New System.Windows.Forms.Label()
        Me.pnlNewSaveDeleteCancelButtons = New System.Windows.Forms.Panel()
        Me.btnRejectAllChanges = New System.Windows.Forms.Button()
        Me.btnSaveToDatabase = New System.Windows.Forms.Button()
        Me.btnDeleteRecord = New System.Windows.Forms.Button()
        Me.btnNewRecord = New System.Windows.Forms.Button()
        CType(Me.dgvMyGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlNewSaveDeleteCancelButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgvMyGrid
        '
        Me.dgvMyGrid.AllowUserToOrderColumns = True
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.dgvMyGrid.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvMyGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvMyGrid.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvMyGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvMyGrid.Location = New System.Drawing.Point(3, 51)
        Me.dgvMyGrid.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.dgvMyGrid.Name = "dgvMyGrid"
        Me.dgvMyGrid.RowHeadersWidth = 25
        Me.dgvMyGrid.Size = New System.Drawing.Size(978, 571)
        Me.dgvMyGrid.TabIndex = 6
        '
        'lblTopLeft
        '
        Me.lblTopLeft.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTopLeft.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblTopLeft.Location = New System.Drawing.Point(3, 5)
        Me.lblTopLeft.Name = "lblTopLeft"
        Me.lblTopLeft.Size = New System.Drawing.Size(620, 42)
        Me.lblTopLeft.TabIndex = 11
        '
        'lblBottomRight
        '
        Me.lblBottomRight.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblBottomRight.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblBottomRight.Location = New System.Drawing.Point(389, 629)
        Me.lblBottomRight.Name = "lblBottomRight"
        Me.lblBottomRight.Size = New System.Drawing.Size(592, 28)
        Me.lblBottomRight.TabIndex = 12
        '
        'lblTopRight
        '
        Me.lblTopRight.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTopRight.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblTopRight.Location = New System.Drawing.Point(629, 5)
        Me.lblTopRight.Name = "lblTopRight"
        Me.lblTopRight.Size = New System.Drawing.Size(352, 42)
        Me.lblTopRight.TabIndex = 13
        '
        'pnlNewSaveDeleteCancelButtons
        '
        Me.pnlNewSaveDeleteCancelButtons.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnlNewSaveDeleteCancelButtons.Controls.Add(Me.btnRejectAllChanges)
        Me.pnlNewSaveDeleteCancelButtons.Controls.Add(Me.btnSaveToDatabase)
        Me.pnlNewSaveDeleteCancelButtons.Controls.Add(Me.btnDeleteRecord)
        Me.pnlNewSaveDeleteCancelButtons.Controls.Add(Me.btnNewRecord)
        Me.pnlNewSaveDeleteCancelButtons.Location = New System.Drawing.Point(3, 625)
        Me.pnlNewSaveDeleteCancelButtons.Name = "pnlNewSaveDeleteCancelButtons"
        Me.pnlNewSaveDeleteCancelButtons.Size = New System.Drawing.Size(380, 34)
        Me.pnlNewSaveDeleteCancelButtons.TabIndex = 14
        '
        'btnRejectAllChanges
        '
        Me.btnRejectAllChanges.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnRejectAllChanges.Location = New System.Drawing.Point(282, 0)
        Me.btnRejectAllChanges.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnRejectAllChanges.Name = "btnRejectAllChanges"
        Me.btnRejectAllChanges.Size = New System.Drawing.Size(95, 34)
        Me.btnRejectAllChanges.TabIndex = 13
        Me.btnRejectAllChanges.Text = "Abbrechen"
        Me.btnRejectAllChanges.UseVisualStyleBackColor = True
        '
        'btnSaveToDatabase
        '
        Me.btnSaveToDatabase.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnSaveToDatabase.Location = New System.Drawing.Point(188, 0)
        Me.btnSaveToDatabase.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnSaveToDatabase.Name = "btnSaveToDatabase"
        Me.btnSaveToDatabase.Size = New System.Drawing.Size(95, 34)
        Me.btnSaveToDatabase.TabIndex = 14
        Me.btnSaveToDatabase.Text = "Speichern"
        Me.btnSaveToDatabase.UseVisualStyleBackColor = True
        '
        'btnDeleteRecord
        '
        Me.btnDeleteRecord.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnDeleteRecord.Location = New System.Drawing.Point(94, 0)
        Me.btnDeleteRecord.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnDeleteRecord.Name = "btnDeleteRecord"
        Me.btnDeleteRecord.Size = New System.Drawing.Size(95, 34)
        Me.btnDeleteRecord.TabIndex = 12
        Me.btnDeleteRecord.Text = "Löschen"
        Me.btnDeleteRecord.UseVisualStyleBackColor = True
        '
        'btnNewRecord
        '
        Me.btnNewRecord.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnNewRecord.Location = New System.Drawing.Point(0, 0)
        Me.btnNewRecord.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnNewRecord.Name = "btnNewRecord"
        Me.btnNewRecord.Size = New System.Drawing.Size(95, 34)
        Me.btnNewRecord.TabIndex = 11
        Me.btnNewRecord.Text = "Neu"
        Me.btnNewRecord.UseVisualStyleBackColor = True
        '
        'frmDataGridEditorBasic
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(984, 661)
        Me.Controls.Add(Me.pnlNewSaveDeleteCancelButtons)
        Me.Controls.Add(Me.lblTopRight)
        Me.Controls.Add(Me.lblBottomRight)
        Me.Controls.Add(Me.lblTopLeft)
        Me.Controls.Add(Me.dgvMyGrid)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Navy
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "frmDataGridEditorBasic"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "IXLARO-DataGrid-Editor"
        CType(Me.dgvMyGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlNewSaveDeleteCancelButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents dgvMyGrid As System.Windows.Forms.DataGridView
    Public WithEvents lblTopLeft As System.Windows.Forms.Label
    Public WithEvents lblBottomRight As System.Windows.Forms.Label
    Public WithEvents lblTopRight As System.Windows.Forms.Label
    Public WithEvents pnlNewSaveDeleteCancelButtons As System.Windows.Forms.Panel
    Public WithEvents btnRejectAllChanges As System.Windows.Forms.Button
    Public WithEvents btnSaveToDatabase As System.Windows.Forms.Button
    Public WithEvents btnDeleteRecord As System.Windows.Forms.Button
    Public WithEvents btnNewRecord As System.Windows.Forms.Button
End Class
