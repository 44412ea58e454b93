<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDataViewer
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
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.dgv1 = New System.Windows.Forms.DataGridView
        Me.dgv1ContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Copy = New System.Windows.Forms.ToolStripMenuItem
        Me.btnExportAsXML = New System.Windows.Forms.Button
        Me.cbxExportXMLWithShema = New System.Windows.Forms.CheckBox
        Me.btnExportAsCSV = New System.Windows.Forms.Button
        Me.lblRecCountShow = New System.Windows.Forms.Label
        CType(Me.dgv1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.dgv1ContextMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgv1
        '
        Me.dgv1.AllowUserToAddRows = False
        Me.dgv1.AllowUserToDeleteRows = False
        Me.dgv1.AllowUserToOrderColumns = True
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.dgv1.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgv1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgv1.BackgroundColor = System.Drawing.Color.Gainsboro
        Me.dgv1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgv1.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.dgv1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        Me.dgv1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv1.ContextMenuStrip = Me.dgv1ContextMenu
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.WhiteSmoke
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.Navy
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgv1.DefaultCellStyle = DataGridViewCellStyle2
        Me.dgv1.GridColor = System.Drawing.Color.LightGray
        Me.dgv1.Location = New System.Drawing.Point(6, 5)
        Me.dgv1.Name = "dgv1"
        Me.dgv1.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.Gainsboro
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.Navy
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgv1.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.dgv1.RowHeadersWidth = 20
        Me.dgv1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv1.Size = New System.Drawing.Size(1086, 518)
        Me.dgv1.TabIndex = 4
        '
        'dgv1ContextMenu
        '
        Me.dgv1ContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Copy})
        Me.dgv1ContextMenu.Name = "dgv1ContextMenu"
        Me.dgv1ContextMenu.Size = New System.Drawing.Size(122, 26)
        '
        'Copy
        '
        Me.Copy.Name = "Copy"
        Me.Copy.Size = New System.Drawing.Size(121, 22)
        Me.Copy.Text = "Kopieren"
        '
        'btnExportAsXML
        '
        Me.btnExportAsXML.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnExportAsXML.Location = New System.Drawing.Point(6, 530)
        Me.btnExportAsXML.Name = "btnExportAsXML"
        Me.btnExportAsXML.Size = New System.Drawing.Size(150, 29)
        Me.btnExportAsXML.TabIndex = 5
        Me.btnExportAsXML.Text = "Als XML exportieren"
        Me.btnExportAsXML.UseVisualStyleBackColor = True
        '
        'cbxExportXMLWithShema
        '
        Me.cbxExportXMLWithShema.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbxExportXMLWithShema.AutoSize = True
        Me.cbxExportXMLWithShema.Location = New System.Drawing.Point(163, 536)
        Me.cbxExportXMLWithShema.Name = "cbxExportXMLWithShema"
        Me.cbxExportXMLWithShema.Size = New System.Drawing.Size(153, 18)
        Me.cbxExportXMLWithShema.TabIndex = 6
        Me.cbxExportXMLWithShema.Text = "mit XML-Schema-Daten"
        Me.cbxExportXMLWithShema.UseVisualStyleBackColor = True
        '
        'btnExportAsCSV
        '
        Me.btnExportAsCSV.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnExportAsCSV.Location = New System.Drawing.Point(362, 530)
        Me.btnExportAsCSV.Name = "btnExportAsCSV"
        Me.btnExportAsCSV.Size = New System.Drawing.Size(150, 29)
        Me.btnExportAsCSV.TabIndex = 7
        Me.btnExportAsCSV.Text = "Als CSV exportieren"
        Me.btnExportAsCSV.UseVisualStyleBackColor = True
        '
        'lblRecCountShow
        '
        Me.lblRecCountShow.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblRecCountShow.AutoSize = True
        Me.lblRecCountShow.Location = New System.Drawing.Point(1027, 530)
        Me.lblRecCountShow.Name = "lblRecCountShow"
        Me.lblRecCountShow.Size = New System.Drawing.Size(60, 14)
        Me.lblRecCountShow.TabIndex = 8
        Me.lblRecCountShow.Text = "RecCount"
        '
        'frmDataViewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1099, 568)
        Me.Controls.Add(Me.lblRecCountShow)
        Me.Controls.Add(Me.btnExportAsCSV)
        Me.Controls.Add(Me.cbxExportXMLWithShema)
        Me.Controls.Add(Me.btnExportAsXML)
        Me.Controls.Add(Me.dgv1)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Navy
        Me.Name = "frmDataViewer"
        Me.Text = "IXLARO Data-Viewer"
        CType(Me.dgv1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.dgv1ContextMenu.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents dgv1 As System.Windows.Forms.DataGridView
    Friend WithEvents btnExportAsXML As System.Windows.Forms.Button
    Friend WithEvents cbxExportXMLWithShema As System.Windows.Forms.CheckBox
    Friend WithEvents btnExportAsCSV As System.Windows.Forms.Button
    Friend WithEvents lblRecCountShow As System.Windows.Forms.Label
    Friend WithEvents dgv1ContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents Copy As System.Windows.Forms.ToolStripMenuItem

End Class
