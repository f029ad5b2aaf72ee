<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class clsStair1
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
        Me.GroupBoxInput = New System.Windows.Forms.GroupBox()
        Me.LabelHeight = New System.Windows.Forms.Label()
        Me.TextBoxHeight = New System.Windows.Forms.TextBox()
        Me.LabelRisers = New System.Windows.Forms.Label()
        Me.TextBoxRisers = New System.Windows.Forms.TextBox()
        Me.LabelGoing = New System.Windows.Forms.Label()
        Me.TextBoxGoing = New System.Windows.Forms.TextBox()
        Me.LabelThickness = New System.Windows.Forms.Label()
        Me.TextBoxThickness = New System.Windows.Forms.TextBox()
        Me.GroupBoxResult = New System.Windows.Forms.GroupBox()
        Me.LabelRise = New System.Windows.Forms.Label()
        Me.LabelRiseValue = New System.Windows.Forms.Label()
        Me.LabelGoingRes = New System.Windows.Forms.Label()
        Me.LabelGoingValue = New System.Windows.Forms.Label()
        Me.LabelStep = New System.Windows.Forms.Label()
        Me.LabelStepValue = New System.Windows.Forms.Label()
        Me.LabelPitch = New System.Windows.Forms.Label()
        Me.LabelPitchValue = New System.Windows.Forms.Label()
        Me.LabelRun = New System.Windows.Forms.Label()
        Me.LabelRunValue = New System.Windows.Forms.Label()
        Me.ButtonCalc = New System.Windows.Forms.Button()
        Me.ButtonDraw = New System.Windows.Forms.Button()
        Me.GroupBoxInput.SuspendLayout()
        Me.GroupBoxResult.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBoxInput
        '
        Me.GroupBoxInput.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBoxInput.Controls.Add(Me.LabelHeight)
        Me.GroupBoxInput.Controls.Add(Me.TextBoxHeight)
        Me.GroupBoxInput.Controls.Add(Me.LabelRisers)
        Me.GroupBoxInput.Controls.Add(Me.TextBoxRisers)
        Me.GroupBoxInput.Controls.Add(Me.LabelGoing)
        Me.GroupBoxInput.Controls.Add(Me.TextBoxGoing)
        Me.GroupBoxInput.Controls.Add(Me.LabelThickness)
        Me.GroupBoxInput.Controls.Add(Me.TextBoxThickness)
        Me.GroupBoxInput.Location = New System.Drawing.Point(6, 6)
        Me.GroupBoxInput.Name = "GroupBoxInput"
        Me.GroupBoxInput.Size = New System.Drawing.Size(288, 130)
        Me.GroupBoxInput.TabIndex = 0
        Me.GroupBoxInput.TabStop = False
        Me.GroupBoxInput.Text = "Eingabe"
        '
        'LabelHeight
        '
        Me.LabelHeight.AutoSize = True
        Me.LabelHeight.Location = New System.Drawing.Point(8, 25)
        Me.LabelHeight.Name = "LabelHeight"
        Me.LabelHeight.Size = New System.Drawing.Size(100, 13)
        Me.LabelHeight.TabIndex = 0
        Me.LabelHeight.Text = "Geschosshöhe"
        '
        'TextBoxHeight
        '
        Me.TextBoxHeight.Location = New System.Drawing.Point(160, 22)
        Me.TextBoxHeight.Name = "TextBoxHeight"
        Me.TextBoxHeight.Size = New System.Drawing.Size(80, 20)
        Me.TextBoxHeight.TabIndex = 1
        Me.TextBoxHeight.Text = "2800"
        Me.TextBoxHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LabelRisers
        '
        Me.LabelRisers.AutoSize = True
        Me.LabelRisers.Location = New System.Drawing.Point(8, 51)
        Me.LabelRisers.Name = "LabelRisers"
        Me.LabelRisers.Size = New System.Drawing.Size(100, 13)
        Me.LabelRisers.TabIndex = 2
        Me.LabelRisers.Text = "Anzahl Steigungen"
        '
        'TextBoxRisers
        '
        Me.TextBoxRisers.Location = New System.Drawing.Point(160, 48)
        Me.TextBoxRisers.Name = "TextBoxRisers"
        Me.TextBoxRisers.Size = New System.Drawing.Size(80, 20)
        Me.TextBoxRisers.TabIndex = 3
        Me.TextBoxRisers.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LabelGoing
        '
        Me.LabelGoing.AutoSize = True
        Me.LabelGoing.Location = New System.Drawing.Point(8, 77)
        Me.LabelGoing.Name = "LabelGoing"
        Me.LabelGoing.Size = New System.Drawing.Size(100, 13)
        Me.LabelGoing.TabIndex = 4
        Me.LabelGoing.Text = "Auftritt"
        '
        'TextBoxGoing
        '
        Me.TextBoxGoing.Location = New System.Drawing.Point(160, 74)
        Me.TextBoxGoing.Name = "TextBoxGoing"
        Me.TextBoxGoing.Size = New System.Drawing.Size(80, 20)
        Me.TextBoxGoing.TabIndex = 5
        Me.TextBoxGoing.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LabelThickness
        '
        Me.LabelThickness.AutoSize = True
        Me.LabelThickness.Location = New System.Drawing.Point(8, 103)
        Me.LabelThickness.Name = "LabelThickness"
        Me.LabelThickness.Size = New System.Drawing.Size(100, 13)
        Me.LabelThickness.TabIndex = 6
        Me.LabelThickness.Text = "Plattendicke"
        '
        'TextBoxThickness
        '
        Me.TextBoxThickness.Location = New System.Drawing.Point(160, 100)
        Me.TextBoxThickness.Name = "TextBoxThickness"
        Me.TextBoxThickness.Size = New System.Drawing.Size(80, 20)
        Me.TextBoxThickness.TabIndex = 7
        Me.TextBoxThickness.Text = "150"
        Me.TextBoxThickness.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GroupBoxResult
        '
        Me.GroupBoxResult.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBoxResult.Controls.Add(Me.LabelRise)
        Me.GroupBoxResult.Controls.Add(Me.LabelRiseValue)
        Me.GroupBoxResult.Controls.Add(Me.LabelGoingRes)
        Me.GroupBoxResult.Controls.Add(Me.LabelGoingValue)
        Me.GroupBoxResult.Controls.Add(Me.LabelStep)
        Me.GroupBoxResult.Controls.Add(Me.LabelStepValue)
        Me.GroupBoxResult.Controls.Add(Me.LabelPitch)
        Me.GroupBoxResult.Controls.Add(Me.LabelPitchValue)
        Me.GroupBoxResult.Controls.Add(Me.LabelRun)
        Me.GroupBoxResult.Controls.Add(Me.LabelRunValue)
        Me.GroupBoxResult.Location = New System.Drawing.Point(6, 142)
        Me.GroupBoxResult.Name = "GroupBoxResult"
        Me.GroupBoxResult.Size = New System.Drawing.Size(288, 150)
        Me.GroupBoxResult.TabIndex = 1
        Me.GroupBoxResult.TabStop = False
        Me.GroupBoxResult.Text = "Ergebnis"
        '
        'LabelRise
        '
        Me.LabelRise.AutoSize = True
        Me.LabelRise.Location = New System.Drawing.Point(8, 24)
        Me.LabelRise.Name = "LabelRise"
        Me.LabelRise.Size = New System.Drawing.Size(100, 13)
        Me.LabelRise.TabIndex = 0
        Me.LabelRise.Text = "Steigung"
        '
        'LabelRiseValue
        '
        Me.LabelRiseValue.Location = New System.Drawing.Point(160, 24)
        Me.LabelRiseValue.Name = "LabelRiseValue"
        Me.LabelRiseValue.Size = New System.Drawing.Size(80, 13)
        Me.LabelRiseValue.TabIndex = 1
        Me.LabelRiseValue.Text = "-"
        Me.LabelRiseValue.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LabelGoingRes
        '
        Me.LabelGoingRes.AutoSize = True
        Me.LabelGoingRes.Location = New System.Drawing.Point(8, 48)
        Me.LabelGoingRes.Name = "LabelGoingRes"
        Me.LabelGoingRes.Size = New System.Drawing.Size(100, 13)
        Me.LabelGoingRes.TabIndex = 2
        Me.LabelGoingRes.Text = "Auftritt"
        '
        'LabelGoingValue
        '
        Me.LabelGoingValue.Location = New System.Drawing.Point(160, 48)
        Me.LabelGoingValue.Name = "LabelGoingValue"
        Me.LabelGoingValue.Size = New System.Drawing.Size(80, 13)
        Me.LabelGoingValue.TabIndex = 3
        Me.LabelGoingValue.Text = "-"
        Me.LabelGoingValue.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LabelStep
        '
        Me.LabelStep.AutoSize = True
        Me.LabelStep.Location = New System.Drawing.Point(8, 72)
        Me.LabelStep.Name = "LabelStep"
        Me.LabelStep.Size = New System.Drawing.Size(100, 13)
        Me.LabelStep.TabIndex = 4
        Me.LabelStep.Text = "Schrittmass 2h+g"
        '
        'LabelStepValue
        '
        Me.LabelStepValue.Location = New System.Drawing.Point(160, 72)
        Me.LabelStepValue.Name = "LabelStepValue"
        Me.LabelStepValue.Size = New System.Drawing.Size(80, 13)
        Me.LabelStepValue.TabIndex = 5
        Me.LabelStepValue.Text = "-"
        Me.LabelStepValue.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LabelPitch
        '
        Me.LabelPitch.AutoSize = True
        Me.LabelPitch.Location = New System.Drawing.Point(8, 96)
        Me.LabelPitch.Name = "LabelPitch"
        Me.LabelPitch.Size = New System.Drawing.Size(100, 13)
        Me.LabelPitch.TabIndex = 6
        Me.LabelPitch.Text = "Neigung"
        '
        'LabelPitchValue
        '
        Me.LabelPitchValue.Location = New System.Drawing.Point(160, 96)
        Me.LabelPitchValue.Name = "LabelPitchValue"
        Me.LabelPitchValue.Size = New System.Drawing.Size(80, 13)
        Me.LabelPitchValue.TabIndex = 7
        Me.LabelPitchValue.Text = "-"
        Me.LabelPitchValue.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LabelRun
        '
        Me.LabelRun.AutoSize = True
        Me.LabelRun.Location = New System.Drawing.Point(8, 120)
        Me.LabelRun.Name = "LabelRun"
        Me.LabelRun.Size = New System.Drawing.Size(100, 13)
        Me.LabelRun.TabIndex = 8
        Me.LabelRun.Text = "Lauflänge"
        '
        'LabelRunValue
        '
        Me.LabelRunValue.Location = New System.Drawing.Point(160, 120)
        Me.LabelRunValue.Name = "LabelRunValue"
        Me.LabelRunValue.Size = New System.Drawing.Size(80, 13)
        Me.LabelRunValue.TabIndex = 9
        Me.LabelRunValue.Text = "-"
        Me.LabelRunValue.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'ButtonCalc
        '
        Me.ButtonCalc.Location = New System.Drawing.Point(6, 300)
        Me.ButtonCalc.Name = "ButtonCalc"
        Me.ButtonCalc.Size = New System.Drawing.Size(140, 26)
        Me.ButtonCalc.TabIndex = 2
        Me.ButtonCalc.Text = "&Berechnen"
        Me.ButtonCalc.UseVisualStyleBackColor = True
        '
        'ButtonDraw
        '
        Me.ButtonDraw.Location = New System.Drawing.Point(154, 300)
        Me.ButtonDraw.Name = "ButtonDraw"
        Me.ButtonDraw.Size = New System.Drawing.Size(140, 26)
        Me.ButtonDraw.TabIndex = 3
        Me.ButtonDraw.Text = "&Zeichnen"
        Me.ButtonDraw.UseVisualStyleBackColor = True
        '
        'clsStair1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ButtonDraw)
        Me.Controls.Add(Me.ButtonCalc)
        Me.Controls.Add(Me.GroupBoxResult)
        Me.Controls.Add(Me.GroupBoxInput)
        Me.Name = "clsStair1"
        Me.Size = New System.Drawing.Size(300, 340)
        Me.GroupBoxInput.ResumeLayout(False)
        Me.GroupBoxInput.PerformLayout()
        Me.GroupBoxResult.ResumeLayout(False)
        Me.GroupBoxResult.PerformLayout()
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents GroupBoxInput As System.Windows.Forms.GroupBox
    Friend WithEvents LabelHeight As System.Windows.Forms.Label
    Friend WithEvents TextBoxHeight As System.Windows.Forms.TextBox
    Friend WithEvents LabelRisers As System.Windows.Forms.Label
    Friend WithEvents TextBoxRisers As System.Windows.Forms.TextBox
    Friend WithEvents LabelGoing As System.Windows.Forms.Label
    Friend WithEvents TextBoxGoing As System.Windows.Forms.TextBox
    Friend WithEvents LabelThickness As System.Windows.Forms.Label
    Friend WithEvents TextBoxThickness As System.Windows.Forms.TextBox
    Friend WithEvents GroupBoxResult As System.Windows.Forms.GroupBox
    Friend WithEvents LabelRise As System.Windows.Forms.Label
    Friend WithEvents LabelRiseValue As System.Windows.Forms.Label
    Friend WithEvents LabelGoingRes As System.Windows.Forms.Label
    Friend WithEvents LabelGoingValue As System.Windows.Forms.Label
    Friend WithEvents LabelStep As System.Windows.Forms.Label
    Friend WithEvents LabelStepValue As System.Windows.Forms.Label
    Friend WithEvents LabelPitch As System.Windows.Forms.Label
    Friend WithEvents LabelPitchValue As System.Windows.Forms.Label
    Friend WithEvents LabelRun As System.Windows.Forms.Label
    Friend WithEvents LabelRunValue As System.Windows.Forms.Label
    Friend WithEvents ButtonCalc As System.Windows.Forms.Button
    Friend WithEvents ButtonDraw As System.Windows.Forms.Button

End Class
