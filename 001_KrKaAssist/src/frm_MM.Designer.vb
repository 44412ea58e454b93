<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_MM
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_MM))
        Me.btnInsertGPKrKa = New System.Windows.Forms.Button()
        Me.txtSBDBFullPath = New System.Windows.Forms.TextBox()
        Me.cbxUpdateKrKa = New System.Windows.Forms.CheckBox()
        Me.clbAus = New System.Windows.Forms.CheckedListBox()
        Me.btnCheckExistIK = New System.Windows.Forms.Button()
        Me.cbxSetGPGPGr = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtInvalidIKList = New System.Windows.Forms.TextBox()
        Me.lblCurIKProgressInfo = New System.Windows.Forms.Label()
        Me.btnSetKrKaGPVornameToIK = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cbxAddKrKaToGPGrKrKaSonderabrechnung = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnInsertGPKrKa
        '
        Me.btnInsertGPKrKa.Location = New System.Drawing.Point(8, 22)
        Me.btnInsertGPKrKa.Name = "btnInsertGPKrKa"
        Me.btnInsertGPKrKa.Size = New System.Drawing.Size(329, 70)
        Me.btnInsertGPKrKa.TabIndex = 0
        Me.btnInsertGPKrKa.Text = "Krankenkassen" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "für ausgewähle Ausschreibung(en)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "als GP einfüge" & _
    "n"
        Me.btnInsertGPKrKa.UseVisualStyleBackColor = True
        '
        'txtSBDBFullPath
        '
        Me.txtSBDBFullPath.BackColor = System.Drawing.SystemColors.Control
        Me.txtSBDBFullPath.Enabled = False
        Me.txtSBDBFullPath.ForeColor = System.Drawing.Color.DimGray
        Me.txtSBDBFullPath.Location = New System.Drawing.Point(22, 588)
        Me.txtSBDBFullPath.Name = "txtSBDBFullPath"
        Me.txtSBDBFullPath.Size = New System.Drawing.Size(827, 22)
        Me.txtSBDBFullPath.TabIndex = 1
        '
        'cbxUpdateKrKa
        '
        Me.cbxUpdateKrKa.AutoSize = True
        Me.cbxUpdateKrKa.Checked = True
        Me.cbxUpdateKrKa.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbxUpdateKrKa.Location = New System.Drawing.Point(8, 98)
        Me.cbxUpdateKrKa.Name = "cbxUpdateKrKa"
        Me.cbxUpdateKrKa.Size = New System.Drawing.Size(356, 32)
        Me.cbxUpdateKrKa.TabIndex = 4
        Me.cbxUpdateKrKa.Text = "Bezeichnung, Adresse etc. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "für existierende Krankenkassen-GP updaten (Suche über IK)"
        Me.cbxUpdateKrKa.UseVisualStyleBackColor = True
        '
        'clbAus
        '
        Me.clbAus.CheckOnClick = True
        Me.clbAus.FormattingEnabled = True
        Me.clbAus.Location = New System.Drawing.Point(22, 141)
        Me.clbAus.Name = "clbAus"
        Me.clbAus.Size = New System.Drawing.Size(284, 225)
        Me.clbAus.TabIndex = 5
        '
        'btnCheckExistIK
        '
        Me.btnCheckExistIK.Location = New System.Drawing.Point(14, 21)
        Me.btnCheckExistIK.Name = "btnCheckExistIK"
        Me.btnCheckExistIK.Size = New System.Drawing.Size(329, 42)
        Me.btnCheckExistIK.TabIndex = 6
        Me.btnCheckExistIK.Text = "Existierende IK-Nummern für Krankenkassen-GP auf Gültigkeit checken (Prüfziffer)"
        Me.btnCheckExistIK.UseVisualStyleBackColor = True
        '
        'cbxSetGPGPGr
        '
        Me.cbxSetGPGPGr.AutoSize = True
        Me.cbxSetGPGPGr.Checked = True
        Me.cbxSetGPGPGr.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbxSetGPGPGr.Location = New System.Drawing.Point(8, 136)
        Me.cbxSetGPGPGr.Name = "cbxSetGPGPGr"
        Me.cbxSetGPGPGr.Size = New System.Drawing.Size(542, 46)
        Me.cbxSetGPGPGr.TabIndex = 4
        Me.cbxSetGPGPGr.Text = resources.GetString("cbxSetGPGPGr.Text")
        Me.cbxSetGPGPGr.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Location = New System.Drawing.Point(19, 26)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(817, 84)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = resources.GetString("Label2.Text")
        '
        'txtInvalidIKList
        '
        Me.txtInvalidIKList.BackColor = System.Drawing.SystemColors.Control
        Me.txtInvalidIKList.Location = New System.Drawing.Point(14, 69)
        Me.txtInvalidIKList.Multiline = True
        Me.txtInvalidIKList.Name = "txtInvalidIKList"
        Me.txtInvalidIKList.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtInvalidIKList.Size = New System.Drawing.Size(495, 62)
        Me.txtInvalidIKList.TabIndex = 7
        '
        'lblCurIKProgressInfo
        '
        Me.lblCurIKProgressInfo.Location = New System.Drawing.Point(24, 215)
        Me.lblCurIKProgressInfo.Name = "lblCurIKProgressInfo"
        Me.lblCurIKProgressInfo.Size = New System.Drawing.Size(498, 22)
        Me.lblCurIKProgressInfo.TabIndex = 8
        Me.lblCurIKProgressInfo.Text = "---"
        '
        'btnSetKrKaGPVornameToIK
        '
        Me.btnSetKrKaGPVornameToIK.Location = New System.Drawing.Point(14, 148)
        Me.btnSetKrKaGPVornameToIK.Name = "btnSetKrKaGPVornameToIK"
        Me.btnSetKrKaGPVornameToIK.Size = New System.Drawing.Size(329, 42)
        Me.btnSetKrKaGPVornameToIK.TabIndex = 9
        Me.btnSetKrKaGPVornameToIK.Text = "Existierende Krankenkassen im Feld ""Vorname"" mit der IK belegen (leichteres Auffind" & _
    "en und Zuordnen)"
        Me.btnSetKrKaGPVornameToIK.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnSetKrKaGPVornameToIK)
        Me.GroupBox1.Controls.Add(Me.txtInvalidIKList)
        Me.GroupBox1.Controls.Add(Me.btnCheckExistIK)
        Me.GroupBox1.Location = New System.Drawing.Point(327, 382)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(562, 196)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Tools..."
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(22, 569)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(124, 14)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "SteriBase-Datenbank:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(22, 124)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(157, 14)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Ausschreibung(en) wählen:"
        '
        'cbxAddKrKaToGPGrKrKaSonderabrechnung
        '
        Me.cbxAddKrKaToGPGrKrKaSonderabrechnung.AutoSize = True
        Me.cbxAddKrKaToGPGrKrKaSonderabrechnung.Checked = True
        Me.cbxAddKrKaToGPGrKrKaSonderabrechnung.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbxAddKrKaToGPGrKrKaSonderabrechnung.Location = New System.Drawing.Point(8, 194)
        Me.cbxAddKrKaToGPGrKrKaSonderabrechnung.Name = "cbxAddKrKaToGPGrKrKaSonderabrechnung"
        Me.cbxAddKrKaToGPGrKrKaSonderabrechnung.Size = New System.Drawing.Size(508, 18)
        Me.cbxAddKrKaToGPGrKrKaSonderabrechnung.TabIndex = 4
        Me.cbxAddKrKaToGPGrKrKaSonderabrechnung.Text = "Gewählte Krankenkassen der Systemgruppe ""Krankenkasse mit Sonder-Taxe"" zuordnen."
        Me.cbxAddKrKaToGPGrKrKaSonderabrechnung.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cbxAddKrKaToGPGrKrKaSonderabrechnung)
        Me.GroupBox2.Controls.Add(Me.cbxSetGPGPGr)
        Me.GroupBox2.Controls.Add(Me.cbxUpdateKrKa)
        Me.GroupBox2.Controls.Add(Me.btnInsertGPKrKa)
        Me.GroupBox2.Controls.Add(Me.lblCurIKProgressInfo)
        Me.GroupBox2.Location = New System.Drawing.Point(327, 124)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(562, 241)
        Me.GroupBox2.TabIndex = 12
        Me.GroupBox2.TabStop = False
        '
        'frm_MM
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(901, 622)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.clbAus)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtSBDBFullPath)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Navy
        Me.Name = "frm_MM"
        Me.Text = "SteriBase Krankenkassen-Assistent"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnInsertGPKrKa As System.Windows.Forms.Button
    Friend WithEvents txtSBDBFullPath As System.Windows.Forms.TextBox
    Friend WithEvents cbxUpdateKrKa As System.Windows.Forms.CheckBox
    Friend WithEvents clbAus As System.Windows.Forms.CheckedListBox
    Friend WithEvents btnCheckExistIK As System.Windows.Forms.Button
    Friend WithEvents cbxSetGPGPGr As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtInvalidIKList As System.Windows.Forms.TextBox
    Friend WithEvents lblCurIKProgressInfo As System.Windows.Forms.Label
    Friend WithEvents btnSetKrKaGPVornameToIK As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cbxAddKrKaToGPGrKrKaSonderabrechnung As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox

End Class
