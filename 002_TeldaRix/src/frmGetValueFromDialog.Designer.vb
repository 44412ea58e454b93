<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGetValueFromDialog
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
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.txtSearchEntry_1 = New System.Windows.Forms.TextBox()
        Me.lblDialogInfoText = New System.Windows.Forms.Label()
        Me.dgvValueList = New System.Windows.Forms.DataGridView()
        Me.lblMultiSelectInfo = New System.Windows.Forms.Label()
        CType(Me.dgvValueList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(503, 448)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(152, 31)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "&Abbrechen"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.Location = New System.Drawing.Point(658, 448)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(152, 31)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'txtSearchEntry_1
        '
        Me.txtSearchEntry_1.BackColor = System.Drawing.Color.Beige
        Me.txtSearchEntry_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSearchEntry_1.Location = New System.Drawing.Point(12, 5)
        Me.txtSearchEntry_1.Name = "txtSearchEntry_1"
        Me.txtSearchEntry_1.Size = New System.Drawing.Size(210, 22)
        Me.txtSearchEntry_1.TabIndex = 3
        '
        'lblDialogInfoText
        '
        Me.lblDialogInfoText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDialogInfoText.Location = New System.Drawing.Point(9, 448)
        Me.lblDialogInfoText.Name = "lblDialogInfoText"
        Me.lblDialogInfoText.Size = New System.Drawing.Size(476, 31)
        Me.lblDialogInfoText.TabIndex = 4
        Me.lblDialogInfoText.Text = "-" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "-"
        '
        'dgvValueList
        '
        Me.dgvValueList.AllowUserToAddRows = False
        Me.dgvValueList.AllowUserToDeleteRows = False
        Me.dgvValueList.AllowUserToOrderColumns = True
        Me.dgvValueList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvValueList.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvValueList.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.dgvValueList.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        Me.dgvValueList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvValueList.EnableHeadersVisualStyles = False
        Me.dgvValueList.Location = New System.Drawing.Point(12, 34)
        Me.dgvValueList.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.dgvValueList.MultiSelect = False
        Me.dgvValueList.Name = "dgvValueList"
        Me.dgvValueList.ReadOnly = True
        Me.dgvValueList.RowHeadersVisible = False
        Me.dgvValueList.RowHeadersWidth = 10
        Me.dgvValueList.RowTemplate.Height = 20
        Me.dgvValueList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvValueList.Size = New System.Drawing.Size(798, 409)
        Me.dgvValueList.TabIndex = 0
        '
        'lblMultiSelectInfo
        '
        Me.lblMultiSelectInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMultiSelectInfo.Location = New System.Drawing.Point(643, 5)
        Me.lblMultiSelectInfo.Name = "lblMultiSelectInfo"
        Me.lblMultiSelectInfo.Size = New System.Drawing.Size(167, 22)
        Me.lblMultiSelectInfo.TabIndex = 4
        Me.lblMultiSelectInfo.Text = "Mehrfache Auswahl möglich"
        Me.lblMultiSelectInfo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblMultiSelectInfo.Visible = False
        '
        'frmGetValueFromDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(814, 482)
        Me.Controls.Add(Me.dgvValueList)
        Me.Controls.Add(Me.lblMultiSelectInfo)
        Me.Controls.Add(Me.lblDialogInfoText)
        Me.Controls.Add(Me.txtSearchEntry_1)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Navy
        Me.Name = "frmGetValueFromDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Wert über Dialog auswählen..."
        CType(Me.dgvValueList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents txtSearchEntry_1 As System.Windows.Forms.TextBox
    Friend WithEvents lblDialogInfoText As System.Windows.Forms.Label
    Public WithEvents dgvValueList As System.Windows.Forms.DataGridView
    Friend WithEvents lblMultiSelectInfo As System.Windows.Forms.Label
End Class
