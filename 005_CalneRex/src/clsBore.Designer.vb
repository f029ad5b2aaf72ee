<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class clsBore
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBoxView = New System.Windows.Forms.GroupBox()
        Me.RBAnsicht = New System.Windows.Forms.RadioButton()
        Me.RBSchnitt = New System.Windows.Forms.RadioButton()
        Me.CBMLinie = New System.Windows.Forms.CheckBox()
        Me.CBVerdeckt = New System.Windows.Forms.CheckBox()
        Me.CBBemassung = New System.Windows.Forms.CheckBox()
        Me.GroupBoxBore = New System.Windows.Forms.GroupBox()
        Me.LabelDiameter = New System.Windows.Forms.Label()
        Me.TextBoxDiameter = New System.Windows.Forms.TextBox()
        Me.LabelDepth = New System.Windows.Forms.Label()
        Me.TextBoxDepth = New System.Windows.Forms.TextBox()
        Me.CBSackloch = New System.Windows.Forms.CheckBox()
        Me.LabelTipAngle = New System.Windows.Forms.Label()
        Me.TextBoxTipAngle = New System.Windows.Forms.TextBox()
        Me.CBSenkloch = New System.Windows.Forms.CheckBox()
        Me.LabelCsDiameter = New System.Windows.Forms.Label()
        Me.TextBoxCsDiameter = New System.Windows.Forms.TextBox()
        Me.LabelCsAngle = New System.Windows.Forms.Label()
        Me.TextBoxCsAngle = New System.Windows.Forms.TextBox()
        Me.CBGewinde = New System.Windows.Forms.CheckBox()
        Me.LabelThread = New System.Windows.Forms.Label()
        Me.TextBoxThread = New System.Windows.Forms.TextBox()
        Me.BtnDraw = New System.Windows.Forms.Button()
        Me.GroupBoxView.SuspendLayout()
        Me.GroupBoxBore.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBoxView
        '
        Me.GroupBoxView.Controls.Add(Me.RBAnsicht)
        Me.GroupBoxView.Controls.Add(Me.RBSchnitt)
        Me.GroupBoxView.Controls.Add(Me.CBMLinie)
        Me.GroupBoxView.Controls.Add(Me.CBVerdeckt)
        Me.GroupBoxView.Controls.Add(Me.CBBemassung)
        Me.GroupBoxView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBoxView.Location = New System.Drawing.Point(3, 3)
        Me.GroupBoxView.Size = New System.Drawing.Size(186, 112)
        Me.GroupBoxView.TabIndex = 0
        Me.GroupBoxView.TabStop = False
        Me.GroupBoxView.Text = "Darstellung"
        Me.GroupBoxView.Name = "GroupBoxView"
        '
        'RBAnsicht
        '
        Me.RBAnsicht.AutoSize = True
        Me.RBAnsicht.Checked = True
        Me.RBAnsicht.Location = New System.Drawing.Point(8, 18)
        Me.RBAnsicht.Size = New System.Drawing.Size(120, 17)
        Me.RBAnsicht.TabIndex = 0
        Me.RBAnsicht.TabStop = True
        Me.RBAnsicht.Text = "Ansicht"
        Me.RBAnsicht.UseVisualStyleBackColor = True
        Me.RBAnsicht.Name = "RBAnsicht"
        '
        'RBSchnitt
        '
        Me.RBSchnitt.AutoSize = True
        Me.RBSchnitt.Location = New System.Drawing.Point(96, 18)
        Me.RBSchnitt.Size = New System.Drawing.Size(120, 17)
        Me.RBSchnitt.TabIndex = 1
        Me.RBSchnitt.Text = "Schnitt"
        Me.RBSchnitt.UseVisualStyleBackColor = True
        Me.RBSchnitt.Name = "RBSchnitt"
        '
        'CBMLinie
        '
        Me.CBMLinie.AutoSize = True
        Me.CBMLinie.Checked = True
        Me.CBMLinie.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CBMLinie.Location = New System.Drawing.Point(8, 42)
        Me.CBMLinie.Size = New System.Drawing.Size(120, 17)
        Me.CBMLinie.TabIndex = 2
        Me.CBMLinie.Text = "Mittellinie"
        Me.CBMLinie.UseVisualStyleBackColor = True
        Me.CBMLinie.Name = "CBMLinie"
        '
        'CBVerdeckt
        '
        Me.CBVerdeckt.AutoSize = True
        Me.CBVerdeckt.Location = New System.Drawing.Point(8, 64)
        Me.CBVerdeckt.Size = New System.Drawing.Size(120, 17)
        Me.CBVerdeckt.TabIndex = 3
        Me.CBVerdeckt.Text = "verdeckt zeichnen"
        Me.CBVerdeckt.UseVisualStyleBackColor = True
        Me.CBVerdeckt.Name = "CBVerdeckt"
        '
        'CBBemassung
        '
        Me.CBBemassung.AutoSize = True
        Me.CBBemassung.Location = New System.Drawing.Point(8, 86)
        Me.CBBemassung.Size = New System.Drawing.Size(120, 17)
        Me.CBBemassung.TabIndex = 4
        Me.CBBemassung.Text = "Bemassung"
        Me.CBBemassung.UseVisualStyleBackColor = True
        Me.CBBemassung.Name = "CBBemassung"
        '
        'GroupBoxBore
        '
        Me.GroupBoxBore.Controls.Add(Me.LabelDiameter)
        Me.GroupBoxBore.Controls.Add(Me.TextBoxDiameter)
        Me.GroupBoxBore.Controls.Add(Me.LabelDepth)
        Me.GroupBoxBore.Controls.Add(Me.TextBoxDepth)
        Me.GroupBoxBore.Controls.Add(Me.CBSackloch)
        Me.GroupBoxBore.Controls.Add(Me.LabelTipAngle)
        Me.GroupBoxBore.Controls.Add(Me.TextBoxTipAngle)
        Me.GroupBoxBore.Controls.Add(Me.CBSenkloch)
        Me.GroupBoxBore.Controls.Add(Me.LabelCsDiameter)
        Me.GroupBoxBore.Controls.Add(Me.TextBoxCsDiameter)
        Me.GroupBoxBore.Controls.Add(Me.LabelCsAngle)
        Me.GroupBoxBore.Controls.Add(Me.TextBoxCsAngle)
        Me.GroupBoxBore.Controls.Add(Me.CBGewinde)
        Me.GroupBoxBore.Controls.Add(Me.LabelThread)
        Me.GroupBoxBore.Controls.Add(Me.TextBoxThread)
        Me.GroupBoxBore.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBoxBore.Location = New System.Drawing.Point(3, 121)
        Me.GroupBoxBore.Size = New System.Drawing.Size(186, 262)
        Me.GroupBoxBore.TabIndex = 1
        Me.GroupBoxBore.TabStop = False
        Me.GroupBoxBore.Text = "Bohrung"
        Me.GroupBoxBore.Name = "GroupBoxBore"
        '
        'LabelDiameter
        '
        Me.LabelDiameter.AutoSize = True
        Me.LabelDiameter.Location = New System.Drawing.Point(8, 23)
        Me.LabelDiameter.Size = New System.Drawing.Size(100, 13)
        Me.LabelDiameter.TabIndex = 0
        Me.LabelDiameter.Text = "Durchmesser"
        Me.LabelDiameter.Name = "LabelDiameter"
        '
        'TextBoxDiameter
        '
        Me.TextBoxDiameter.Location = New System.Drawing.Point(118, 20)
        Me.TextBoxDiameter.Size = New System.Drawing.Size(60, 20)
        Me.TextBoxDiameter.TabIndex = 1
        Me.TextBoxDiameter.Text = "9"
        Me.TextBoxDiameter.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxDiameter.Name = "TextBoxDiameter"
        '
        'LabelDepth
        '
        Me.LabelDepth.AutoSize = True
        Me.LabelDepth.Location = New System.Drawing.Point(8, 49)
        Me.LabelDepth.Size = New System.Drawing.Size(100, 13)
        Me.LabelDepth.TabIndex = 2
        Me.LabelDepth.Text = "Tiefe"
        Me.LabelDepth.Name = "LabelDepth"
        '
        'TextBoxDepth
        '
        Me.TextBoxDepth.Location = New System.Drawing.Point(118, 46)
        Me.TextBoxDepth.Size = New System.Drawing.Size(60, 20)
        Me.TextBoxDepth.TabIndex = 3
        Me.TextBoxDepth.Text = "10"
        Me.TextBoxDepth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxDepth.Name = "TextBoxDepth"
        '
        'CBSackloch
        '
        Me.CBSackloch.AutoSize = True
        Me.CBSackloch.Location = New System.Drawing.Point(8, 74)
        Me.CBSackloch.Size = New System.Drawing.Size(120, 17)
        Me.CBSackloch.TabIndex = 4
        Me.CBSackloch.Text = "Sackloch"
        Me.CBSackloch.UseVisualStyleBackColor = True
        Me.CBSackloch.Name = "CBSackloch"
        '
        'LabelTipAngle
        '
        Me.LabelTipAngle.AutoSize = True
        Me.LabelTipAngle.Location = New System.Drawing.Point(8, 99)
        Me.LabelTipAngle.Size = New System.Drawing.Size(100, 13)
        Me.LabelTipAngle.TabIndex = 5
        Me.LabelTipAngle.Text = "Spitzenwinkel"
        Me.LabelTipAngle.Name = "LabelTipAngle"
        '
        'TextBoxTipAngle
        '
        Me.TextBoxTipAngle.Location = New System.Drawing.Point(118, 96)
        Me.TextBoxTipAngle.Size = New System.Drawing.Size(60, 20)
        Me.TextBoxTipAngle.TabIndex = 6
        Me.TextBoxTipAngle.Enabled = False
        Me.TextBoxTipAngle.Text = "118"
        Me.TextBoxTipAngle.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxTipAngle.Name = "TextBoxTipAngle"
        '
        'CBSenkloch
        '
        Me.CBSenkloch.AutoSize = True
        Me.CBSenkloch.Location = New System.Drawing.Point(8, 124)
        Me.CBSenkloch.Size = New System.Drawing.Size(120, 17)
        Me.CBSenkloch.TabIndex = 7
        Me.CBSenkloch.Text = "Senkbohrung"
        Me.CBSenkloch.UseVisualStyleBackColor = True
        Me.CBSenkloch.Name = "CBSenkloch"
        '
        'LabelCsDiameter
        '
        Me.LabelCsDiameter.AutoSize = True
        Me.LabelCsDiameter.Location = New System.Drawing.Point(8, 149)
        Me.LabelCsDiameter.Size = New System.Drawing.Size(100, 13)
        Me.LabelCsDiameter.TabIndex = 8
        Me.LabelCsDiameter.Text = "Senkdurchmesser"
        Me.LabelCsDiameter.Name = "LabelCsDiameter"
        '
        'TextBoxCsDiameter
        '
        Me.TextBoxCsDiameter.Location = New System.Drawing.Point(118, 146)
        Me.TextBoxCsDiameter.Size = New System.Drawing.Size(60, 20)
        Me.TextBoxCsDiameter.TabIndex = 9
        Me.TextBoxCsDiameter.Enabled = False
        Me.TextBoxCsDiameter.Text = "18"
        Me.TextBoxCsDiameter.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxCsDiameter.Name = "TextBoxCsDiameter"
        '
        'LabelCsAngle
        '
        Me.LabelCsAngle.AutoSize = True
        Me.LabelCsAngle.Location = New System.Drawing.Point(8, 175)
        Me.LabelCsAngle.Size = New System.Drawing.Size(100, 13)
        Me.LabelCsAngle.TabIndex = 10
        Me.LabelCsAngle.Text = "Senkwinkel"
        Me.LabelCsAngle.Name = "LabelCsAngle"
        '
        'TextBoxCsAngle
        '
        Me.TextBoxCsAngle.Location = New System.Drawing.Point(118, 172)
        Me.TextBoxCsAngle.Size = New System.Drawing.Size(60, 20)
        Me.TextBoxCsAngle.TabIndex = 11
        Me.TextBoxCsAngle.Enabled = False
        Me.TextBoxCsAngle.Text = "90"
        Me.TextBoxCsAngle.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxCsAngle.Name = "TextBoxCsAngle"
        '
        'CBGewinde
        '
        Me.CBGewinde.AutoSize = True
        Me.CBGewinde.Location = New System.Drawing.Point(8, 200)
        Me.CBGewinde.Size = New System.Drawing.Size(120, 17)
        Me.CBGewinde.TabIndex = 12
        Me.CBGewinde.Text = "Gewinde"
        Me.CBGewinde.UseVisualStyleBackColor = True
        Me.CBGewinde.Name = "CBGewinde"
        '
        'LabelThread
        '
        Me.LabelThread.AutoSize = True
        Me.LabelThread.Location = New System.Drawing.Point(8, 225)
        Me.LabelThread.Size = New System.Drawing.Size(100, 13)
        Me.LabelThread.TabIndex = 13
        Me.LabelThread.Text = "Gewindedurchmesser"
        Me.LabelThread.Name = "LabelThread"
        '
        'TextBoxThread
        '
        Me.TextBoxThread.Location = New System.Drawing.Point(118, 222)
        Me.TextBoxThread.Size = New System.Drawing.Size(60, 20)
        Me.TextBoxThread.TabIndex = 14
        Me.TextBoxThread.Enabled = False
        Me.TextBoxThread.Text = "10"
        Me.TextBoxThread.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxThread.Name = "TextBoxThread"
        '
        'BtnDraw
        '
        Me.BtnDraw.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnDraw.Location = New System.Drawing.Point(3, 391)
        Me.BtnDraw.Size = New System.Drawing.Size(186, 26)
        Me.BtnDraw.TabIndex = 2
        Me.BtnDraw.Text = "&Zeichnen"
        Me.BtnDraw.UseVisualStyleBackColor = True
        Me.BtnDraw.Name = "BtnDraw"
        '
        'clsBore
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.BtnDraw)
        Me.Controls.Add(Me.GroupBoxBore)
        Me.Controls.Add(Me.GroupBoxView)
        Me.Name = "clsBore"
        Me.Size = New System.Drawing.Size(192, 483)
        Me.GroupBoxView.ResumeLayout(False)
        Me.GroupBoxView.PerformLayout()
        Me.GroupBoxBore.ResumeLayout(False)
        Me.GroupBoxBore.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBoxView As System.Windows.Forms.GroupBox
    Friend WithEvents RBAnsicht As System.Windows.Forms.RadioButton
    Friend WithEvents RBSchnitt As System.Windows.Forms.RadioButton
    Friend WithEvents CBMLinie As System.Windows.Forms.CheckBox
    Friend WithEvents CBVerdeckt As System.Windows.Forms.CheckBox
    Friend WithEvents CBBemassung As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBoxBore As System.Windows.Forms.GroupBox
    Friend WithEvents LabelDiameter As System.Windows.Forms.Label
    Friend WithEvents TextBoxDiameter As System.Windows.Forms.TextBox
    Friend WithEvents LabelDepth As System.Windows.Forms.Label
    Friend WithEvents TextBoxDepth As System.Windows.Forms.TextBox
    Friend WithEvents CBSackloch As System.Windows.Forms.CheckBox
    Friend WithEvents LabelTipAngle As System.Windows.Forms.Label
    Friend WithEvents TextBoxTipAngle As System.Windows.Forms.TextBox
    Friend WithEvents CBSenkloch As System.Windows.Forms.CheckBox
    Friend WithEvents LabelCsDiameter As System.Windows.Forms.Label
    Friend WithEvents TextBoxCsDiameter As System.Windows.Forms.TextBox
    Friend WithEvents LabelCsAngle As System.Windows.Forms.Label
    Friend WithEvents TextBoxCsAngle As System.Windows.Forms.TextBox
    Friend WithEvents CBGewinde As System.Windows.Forms.CheckBox
    Friend WithEvents LabelThread As System.Windows.Forms.Label
    Friend WithEvents TextBoxThread As System.Windows.Forms.TextBox
    Friend WithEvents BtnDraw As System.Windows.Forms.Button

End Class
