<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmErrorDisplay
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
        Me.btnCopy2Clipboard = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.txtErrorString = New System.Windows.Forms.TextBox()
        Me.txtOkProtectionCodeInp = New System.Windows.Forms.TextBox()
        Me.lblOkProtectionCodeInfo = New System.Windows.Forms.Label()
        Me.lblOkProtectionCode = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btnCopy2Clipboard
        '
        Me.btnCopy2Clipboard.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCopy2Clipboard.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.btnCopy2Clipboard.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCopy2Clipboard.Location = New System.Drawing.Point(12, 342)
        Me.btnCopy2Clipboard.Name = "btnCopy2Clipboard"
        Me.btnCopy2Clipboard.Size = New System.Drawing.Size(87, 39)
        Me.btnCopy2Clipboard.TabIndex = 1
        Me.btnCopy2Clipboard.Text = "&Kopieren"
        Me.btnCopy2Clipboard.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOK.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.Location = New System.Drawing.Point(421, 343)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(141, 39)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'txtErrorString
        '
        Me.txtErrorString.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtErrorString.BackColor = System.Drawing.Color.LightYellow
        Me.txtErrorString.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtErrorString.Font = New System.Drawing.Font("Courier New", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtErrorString.ForeColor = System.Drawing.Color.Navy
        Me.txtErrorString.Location = New System.Drawing.Point(12, 12)
        Me.txtErrorString.Multiline = True
        Me.txtErrorString.Name = "txtErrorString"
        Me.txtErrorString.ReadOnly = True
        Me.txtErrorString.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtErrorString.Size = New System.Drawing.Size(550, 325)
        Me.txtErrorString.TabIndex = 3
        '
        'txtOkProtectionCodeInp
        '
        Me.txtOkProtectionCodeInp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOkProtectionCodeInp.BackColor = System.Drawing.Color.LightYellow
        Me.txtOkProtectionCodeInp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtOkProtectionCodeInp.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOkProtectionCodeInp.ForeColor = System.Drawing.Color.Navy
        Me.txtOkProtectionCodeInp.Location = New System.Drawing.Point(340, 359)
        Me.txtOkProtectionCodeInp.Name = "txtOkProtectionCodeInp"
        Me.txtOkProtectionCodeInp.Size = New System.Drawing.Size(75, 22)
        Me.txtOkProtectionCodeInp.TabIndex = 0
        '
        'lblOkProtectionCodeInfo
        '
        Me.lblOkProtectionCodeInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblOkProtectionCodeInfo.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOkProtectionCodeInfo.Location = New System.Drawing.Point(107, 343)
        Me.lblOkProtectionCodeInfo.Name = "lblOkProtectionCodeInfo"
        Me.lblOkProtectionCodeInfo.Size = New System.Drawing.Size(229, 38)
        Me.lblOkProtectionCodeInfo.TabIndex = 4
        Me.lblOkProtectionCodeInfo.Text = "-"
        '
        'lblOkProtectionCode
        '
        Me.lblOkProtectionCode.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblOkProtectionCode.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOkProtectionCode.Location = New System.Drawing.Point(342, 343)
        Me.lblOkProtectionCode.Name = "lblOkProtectionCode"
        Me.lblOkProtectionCode.Size = New System.Drawing.Size(72, 16)
        Me.lblOkProtectionCode.TabIndex = 5
        Me.lblOkProtectionCode.Text = "---"
        Me.lblOkProtectionCode.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frmErrorDisplay
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(574, 385)
        Me.Controls.Add(Me.lblOkProtectionCode)
        Me.Controls.Add(Me.lblOkProtectionCodeInfo)
        Me.Controls.Add(Me.txtOkProtectionCodeInp)
        Me.Controls.Add(Me.txtErrorString)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCopy2Clipboard)
        Me.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Navy
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmErrorDisplay"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Error-Display"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCopy2Clipboard As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents txtErrorString As System.Windows.Forms.TextBox
    Friend WithEvents txtOkProtectionCodeInp As System.Windows.Forms.TextBox
    Friend WithEvents lblOkProtectionCodeInfo As System.Windows.Forms.Label
    Friend WithEvents lblOkProtectionCode As System.Windows.Forms.Label
End Class
