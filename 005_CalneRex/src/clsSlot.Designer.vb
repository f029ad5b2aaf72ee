<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class clsSlot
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
        Me.GroupBoxSlot = New System.Windows.Forms.GroupBox()
        Me.LabelWidth = New System.Windows.Forms.Label()
        Me.TextBoxWidth = New System.Windows.Forms.TextBox()
        Me.LabelLength = New System.Windows.Forms.Label()
        Me.TextBoxLength = New System.Windows.Forms.TextBox()
        Me.LabelDepth = New System.Windows.Forms.Label()
        Me.TextBoxDepth = New System.Windows.Forms.TextBox()
        Me.BtnDraw = New System.Windows.Forms.Button()
        Me.GroupBoxView.SuspendLayout()
        Me.GroupBoxSlot.SuspendLayout()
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
        'GroupBoxSlot
        '
        Me.GroupBoxSlot.Controls.Add(Me.LabelWidth)
        Me.GroupBoxSlot.Controls.Add(Me.TextBoxWidth)
        Me.GroupBoxSlot.Controls.Add(Me.LabelLength)
        Me.GroupBoxSlot.Controls.Add(Me.TextBoxLength)
        Me.GroupBoxSlot.Controls.Add(Me.LabelDepth)
        Me.GroupBoxSlot.Controls.Add(Me.TextBoxDepth)
        Me.GroupBoxSlot.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBoxSlot.Location = New System.Drawing.Point(3, 121)
        Me.GroupBoxSlot.Size = New System.Drawing.Size(186, 102)
        Me.GroupBoxSlot.TabIndex = 1
        Me.GroupBoxSlot.TabStop = False
        Me.GroupBoxSlot.Text = "Langloch"
        Me.GroupBoxSlot.Name = "GroupBoxSlot"
        '
        'LabelWidth
        '
        Me.LabelWidth.AutoSize = True
        Me.LabelWidth.Location = New System.Drawing.Point(8, 23)
        Me.LabelWidth.Size = New System.Drawing.Size(100, 13)
        Me.LabelWidth.TabIndex = 0
        Me.LabelWidth.Text = "Breite"
        Me.LabelWidth.Name = "LabelWidth"
        '
        'TextBoxWidth
        '
        Me.TextBoxWidth.Location = New System.Drawing.Point(118, 20)
        Me.TextBoxWidth.Size = New System.Drawing.Size(60, 20)
        Me.TextBoxWidth.TabIndex = 1
        Me.TextBoxWidth.Text = "9"
        Me.TextBoxWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxWidth.Name = "TextBoxWidth"
        '
        'LabelLength
        '
        Me.LabelLength.AutoSize = True
        Me.LabelLength.Location = New System.Drawing.Point(8, 49)
        Me.LabelLength.Size = New System.Drawing.Size(100, 13)
        Me.LabelLength.TabIndex = 2
        Me.LabelLength.Text = "Länge"
        Me.LabelLength.Name = "LabelLength"
        '
        'TextBoxLength
        '
        Me.TextBoxLength.Location = New System.Drawing.Point(118, 46)
        Me.TextBoxLength.Size = New System.Drawing.Size(60, 20)
        Me.TextBoxLength.TabIndex = 3
        Me.TextBoxLength.Text = "30"
        Me.TextBoxLength.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxLength.Name = "TextBoxLength"
        '
        'LabelDepth
        '
        Me.LabelDepth.AutoSize = True
        Me.LabelDepth.Location = New System.Drawing.Point(8, 75)
        Me.LabelDepth.Size = New System.Drawing.Size(100, 13)
        Me.LabelDepth.TabIndex = 4
        Me.LabelDepth.Text = "Tiefe"
        Me.LabelDepth.Name = "LabelDepth"
        '
        'TextBoxDepth
        '
        Me.TextBoxDepth.Location = New System.Drawing.Point(118, 72)
        Me.TextBoxDepth.Size = New System.Drawing.Size(60, 20)
        Me.TextBoxDepth.TabIndex = 5
        Me.TextBoxDepth.Enabled = False
        Me.TextBoxDepth.Text = "10"
        Me.TextBoxDepth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxDepth.Name = "TextBoxDepth"
        '
        'BtnDraw
        '
        Me.BtnDraw.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnDraw.Location = New System.Drawing.Point(3, 231)
        Me.BtnDraw.Size = New System.Drawing.Size(186, 26)
        Me.BtnDraw.TabIndex = 2
        Me.BtnDraw.Text = "&Zeichnen"
        Me.BtnDraw.UseVisualStyleBackColor = True
        Me.BtnDraw.Name = "BtnDraw"
        '
        'clsSlot
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.BtnDraw)
        Me.Controls.Add(Me.GroupBoxSlot)
        Me.Controls.Add(Me.GroupBoxView)
        Me.Name = "clsSlot"
        Me.Size = New System.Drawing.Size(192, 483)
        Me.GroupBoxView.ResumeLayout(False)
        Me.GroupBoxView.PerformLayout()
        Me.GroupBoxSlot.ResumeLayout(False)
        Me.GroupBoxSlot.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBoxView As System.Windows.Forms.GroupBox
    Friend WithEvents RBAnsicht As System.Windows.Forms.RadioButton
    Friend WithEvents RBSchnitt As System.Windows.Forms.RadioButton
    Friend WithEvents CBMLinie As System.Windows.Forms.CheckBox
    Friend WithEvents CBVerdeckt As System.Windows.Forms.CheckBox
    Friend WithEvents CBBemassung As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBoxSlot As System.Windows.Forms.GroupBox
    Friend WithEvents LabelWidth As System.Windows.Forms.Label
    Friend WithEvents TextBoxWidth As System.Windows.Forms.TextBox
    Friend WithEvents LabelLength As System.Windows.Forms.Label
    Friend WithEvents TextBoxLength As System.Windows.Forms.TextBox
    Friend WithEvents LabelDepth As System.Windows.Forms.Label
    Friend WithEvents TextBoxDepth As System.Windows.Forms.TextBox
    Friend WithEvents BtnDraw As System.Windows.Forms.Button

End Class
