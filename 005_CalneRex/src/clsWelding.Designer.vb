<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class clsWelding
    Inherits System.Windows.Forms.UserControl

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ToolStripContainer1 = New System.Windows.Forms.ToolStripContainer()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.CBGewinde = New System.Windows.Forms.CheckBox()
        Me.CBBemassung = New System.Windows.Forms.CheckBox()
        Me.CBSenkloch = New System.Windows.Forms.CheckBox()
        Me.CBSackloch = New System.Windows.Forms.CheckBox()
        Me.CBMLinie = New System.Windows.Forms.CheckBox()
        Me.CBVerdeckt = New System.Windows.Forms.CheckBox()
        Me.CBSchnitt = New System.Windows.Forms.CheckBox()
        Me.CBAnsicht = New System.Windows.Forms.CheckBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.BtnEdit = New System.Windows.Forms.Button()
        Me.BtnDraw = New System.Windows.Forms.Button()
        Me.ToolStripContainer1.ContentPanel.SuspendLayout()
        Me.ToolStripContainer1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStripContainer1
        '
        Me.ToolStripContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        '
        'ToolStripContainer1.ContentPanel
        '
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.GroupBox1)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.Panel1)
        Me.ToolStripContainer1.ContentPanel.Size = New System.Drawing.Size(192, 458)
        Me.ToolStripContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripContainer1.Name = "ToolStripContainer1"
        Me.ToolStripContainer1.Size = New System.Drawing.Size(192, 483)
        Me.ToolStripContainer1.TabIndex = 9
        Me.ToolStripContainer1.Text = "ToolStripContainer1"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.CBGewinde)
        Me.GroupBox1.Controls.Add(Me.CBBemassung)
        Me.GroupBox1.Controls.Add(Me.CBSenkloch)
        Me.GroupBox1.Controls.Add(Me.CBSackloch)
        Me.GroupBox1.Controls.Add(Me.CBMLinie)
        Me.GroupBox1.Controls.Add(Me.CBVerdeckt)
        Me.GroupBox1.Controls.Add(Me.CBSchnitt)
        Me.GroupBox1.Controls.Add(Me.CBAnsicht)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(158, 161)
        Me.GroupBox1.TabIndex = 23
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Bohrung"
        '
        'CBGewinde
        '
        Me.CBGewinde.AutoSize = True
        Me.CBGewinde.Location = New System.Drawing.Point(9, 40)
        Me.CBGewinde.Name = "CBGewinde"
        Me.CBGewinde.Size = New System.Drawing.Size(68, 17)
        Me.CBGewinde.TabIndex = 27
        Me.CBGewinde.Text = "Gewinde"
        Me.CBGewinde.UseVisualStyleBackColor = True
        '
        'CBBemassung
        '
        Me.CBBemassung.AutoSize = True
        Me.CBBemassung.Location = New System.Drawing.Point(9, 140)
        Me.CBBemassung.Name = "CBBemassung"
        Me.CBBemassung.Size = New System.Drawing.Size(81, 17)
        Me.CBBemassung.TabIndex = 26
        Me.CBBemassung.Text = "Bemassung"
        Me.CBBemassung.UseVisualStyleBackColor = True
        '
        'CBSenkloch
        '
        Me.CBSenkloch.AutoSize = True
        Me.CBSenkloch.Location = New System.Drawing.Point(9, 100)
        Me.CBSenkloch.Name = "CBSenkloch"
        Me.CBSenkloch.Size = New System.Drawing.Size(90, 17)
        Me.CBSenkloch.TabIndex = 25
        Me.CBSenkloch.Text = "Senkbohrung"
        Me.CBSenkloch.UseVisualStyleBackColor = True
        '
        'CBSackloch
        '
        Me.CBSackloch.AutoSize = True
        Me.CBSackloch.Location = New System.Drawing.Point(9, 120)
        Me.CBSackloch.Name = "CBSackloch"
        Me.CBSackloch.Size = New System.Drawing.Size(71, 17)
        Me.CBSackloch.TabIndex = 24
        Me.CBSackloch.Text = "Sackloch"
        Me.CBSackloch.UseVisualStyleBackColor = True
        '
        'CBMLinie
        '
        Me.CBMLinie.AutoSize = True
        Me.CBMLinie.Checked = True
        Me.CBMLinie.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CBMLinie.Location = New System.Drawing.Point(9, 80)
        Me.CBMLinie.Name = "CBMLinie"
        Me.CBMLinie.Size = New System.Drawing.Size(69, 17)
        Me.CBMLinie.TabIndex = 23
        Me.CBMLinie.Text = "Mittellinie"
        Me.CBMLinie.UseVisualStyleBackColor = True
        '
        'CBVerdeckt
        '
        Me.CBVerdeckt.AutoSize = True
        Me.CBVerdeckt.Checked = True
        Me.CBVerdeckt.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CBVerdeckt.Location = New System.Drawing.Point(9, 60)
        Me.CBVerdeckt.Name = "CBVerdeckt"
        Me.CBVerdeckt.Size = New System.Drawing.Size(114, 17)
        Me.CBVerdeckt.TabIndex = 22
        Me.CBVerdeckt.Text = "verdeckt zeichnen"
        Me.CBVerdeckt.UseVisualStyleBackColor = True
        '
        'CBSchnitt
        '
        Me.CBSchnitt.AutoSize = True
        Me.CBSchnitt.Location = New System.Drawing.Point(93, 20)
        Me.CBSchnitt.Name = "CBSchnitt"
        Me.CBSchnitt.Size = New System.Drawing.Size(59, 17)
        Me.CBSchnitt.TabIndex = 21
        Me.CBSchnitt.Text = "Schnitt"
        Me.CBSchnitt.UseVisualStyleBackColor = True
        '
        'CBAnsicht
        '
        Me.CBAnsicht.AutoSize = True
        Me.CBAnsicht.Checked = True
        Me.CBAnsicht.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CBAnsicht.Location = New System.Drawing.Point(9, 20)
        Me.CBAnsicht.Name = "CBAnsicht"
        Me.CBAnsicht.Size = New System.Drawing.Size(61, 17)
        Me.CBAnsicht.TabIndex = 20
        Me.CBAnsicht.Text = "Ansicht"
        Me.CBAnsicht.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.BtnEdit)
        Me.Panel1.Controls.Add(Me.BtnDraw)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 424)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(192, 34)
        Me.Panel1.TabIndex = 10
        '
        'BtnEdit
        '
        Me.BtnEdit.BackColor = System.Drawing.SystemColors.Control
        Me.BtnEdit.Cursor = System.Windows.Forms.Cursors.Default
        Me.BtnEdit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BtnEdit.Location = New System.Drawing.Point(7, 3)
        Me.BtnEdit.Name = "BtnEdit"
        Me.BtnEdit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BtnEdit.Size = New System.Drawing.Size(78, 24)
        Me.BtnEdit.TabIndex = 23
        Me.BtnEdit.Tag = "749"
        Me.BtnEdit.Text = "&Bearbeiten"
        Me.BtnEdit.UseVisualStyleBackColor = False
        '
        'BtnDraw
        '
        Me.BtnDraw.BackColor = System.Drawing.SystemColors.Control
        Me.BtnDraw.Cursor = System.Windows.Forms.Cursors.Default
        Me.BtnDraw.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BtnDraw.Location = New System.Drawing.Point(90, 3)
        Me.BtnDraw.Name = "BtnDraw"
        Me.BtnDraw.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BtnDraw.Size = New System.Drawing.Size(78, 24)
        Me.BtnDraw.TabIndex = 22
        Me.BtnDraw.Tag = "749"
        Me.BtnDraw.Text = "&Zeichnen"
        Me.BtnDraw.UseVisualStyleBackColor = False
        '
        'clsWelding
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ToolStripContainer1)
        Me.Name = "clsBore"
        Me.Size = New System.Drawing.Size(192, 483)
        Me.ToolStripContainer1.ContentPanel.ResumeLayout(False)
        Me.ToolStripContainer1.ResumeLayout(False)
        Me.ToolStripContainer1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolStripContainer1 As System.Windows.Forms.ToolStripContainer
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents CBAnsicht As System.Windows.Forms.CheckBox
    Friend WithEvents CBSchnitt As System.Windows.Forms.CheckBox
    Public WithEvents BtnDraw As System.Windows.Forms.Button
    Friend WithEvents CBSenkloch As System.Windows.Forms.CheckBox
    Friend WithEvents CBSackloch As System.Windows.Forms.CheckBox
    Friend WithEvents CBMLinie As System.Windows.Forms.CheckBox
    Friend WithEvents CBVerdeckt As System.Windows.Forms.CheckBox
    Friend WithEvents CBBemassung As System.Windows.Forms.CheckBox
    Friend WithEvents CBGewinde As System.Windows.Forms.CheckBox
    Public WithEvents BtnEdit As System.Windows.Forms.Button

End Class
