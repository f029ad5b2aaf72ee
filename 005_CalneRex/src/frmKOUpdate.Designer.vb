<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmKOUpdate
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.GroupBoxRef = New System.Windows.Forms.GroupBox()
        Me.LabelRefY = New System.Windows.Forms.Label()
        Me.TextBoxRefY = New System.Windows.Forms.TextBox()
        Me.ButtonPickRef = New System.Windows.Forms.Button()
        Me.LabelRefLevel = New System.Windows.Forms.Label()
        Me.TextBoxRefLevel = New System.Windows.Forms.TextBox()
        Me.LabelFactor = New System.Windows.Forms.Label()
        Me.TextBoxFactor = New System.Windows.Forms.TextBox()
        Me.LabelDecimals = New System.Windows.Forms.Label()
        Me.TextBoxDecimals = New System.Windows.Forms.TextBox()
        Me.GroupBoxScope = New System.Windows.Forms.GroupBox()
        Me.RadioButtonAll = New System.Windows.Forms.RadioButton()
        Me.RadioButtonSelection = New System.Windows.Forms.RadioButton()
        Me.LabelResult = New System.Windows.Forms.Label()
        Me.ButtonUpdate = New System.Windows.Forms.Button()
        Me.ButtonClose = New System.Windows.Forms.Button()
        Me.GroupBoxRef.SuspendLayout()
        Me.GroupBoxScope.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBoxRef
        '
        Me.GroupBoxRef.Controls.Add(Me.LabelRefY)
        Me.GroupBoxRef.Controls.Add(Me.TextBoxRefY)
        Me.GroupBoxRef.Controls.Add(Me.ButtonPickRef)
        Me.GroupBoxRef.Controls.Add(Me.LabelRefLevel)
        Me.GroupBoxRef.Controls.Add(Me.TextBoxRefLevel)
        Me.GroupBoxRef.Controls.Add(Me.LabelFactor)
        Me.GroupBoxRef.Controls.Add(Me.TextBoxFactor)
        Me.GroupBoxRef.Controls.Add(Me.LabelDecimals)
        Me.GroupBoxRef.Controls.Add(Me.TextBoxDecimals)
        Me.GroupBoxRef.Location = New System.Drawing.Point(12, 12)
        Me.GroupBoxRef.Size = New System.Drawing.Size(300, 130)
        Me.GroupBoxRef.TabIndex = 0
        Me.GroupBoxRef.TabStop = False
        Me.GroupBoxRef.Text = "Referenz"
        Me.GroupBoxRef.Name = "GroupBoxRef"
        '
        'LabelRefY
        '
        Me.LabelRefY.AutoSize = True
        Me.LabelRefY.Location = New System.Drawing.Point(8, 23)
        Me.LabelRefY.Size = New System.Drawing.Size(130, 13)
        Me.LabelRefY.TabIndex = 0
        Me.LabelRefY.Text = "Y der Referenzhöhe"
        Me.LabelRefY.Name = "LabelRefY"
        '
        'TextBoxRefY
        '
        Me.TextBoxRefY.Location = New System.Drawing.Point(150, 20)
        Me.TextBoxRefY.Size = New System.Drawing.Size(80, 20)
        Me.TextBoxRefY.TabIndex = 1
        Me.TextBoxRefY.Text = "0"
        Me.TextBoxRefY.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxRefY.Name = "TextBoxRefY"
        '
        'ButtonPickRef
        '
        Me.ButtonPickRef.Location = New System.Drawing.Point(236, 19)
        Me.ButtonPickRef.Size = New System.Drawing.Size(40, 23)
        Me.ButtonPickRef.TabIndex = 2
        Me.ButtonPickRef.Text = "..."
        Me.ButtonPickRef.UseVisualStyleBackColor = True
        Me.ButtonPickRef.Name = "ButtonPickRef"
        '
        'LabelRefLevel
        '
        Me.LabelRefLevel.AutoSize = True
        Me.LabelRefLevel.Location = New System.Drawing.Point(8, 49)
        Me.LabelRefLevel.Size = New System.Drawing.Size(130, 13)
        Me.LabelRefLevel.TabIndex = 3
        Me.LabelRefLevel.Text = "Kote der Referenzhöhe"
        Me.LabelRefLevel.Name = "LabelRefLevel"
        '
        'TextBoxRefLevel
        '
        Me.TextBoxRefLevel.Location = New System.Drawing.Point(150, 46)
        Me.TextBoxRefLevel.Size = New System.Drawing.Size(80, 20)
        Me.TextBoxRefLevel.TabIndex = 4
        Me.TextBoxRefLevel.Text = "0"
        Me.TextBoxRefLevel.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxRefLevel.Name = "TextBoxRefLevel"
        '
        'LabelFactor
        '
        Me.LabelFactor.AutoSize = True
        Me.LabelFactor.Location = New System.Drawing.Point(8, 75)
        Me.LabelFactor.Size = New System.Drawing.Size(130, 13)
        Me.LabelFactor.TabIndex = 5
        Me.LabelFactor.Text = "Einheitenfaktor"
        Me.LabelFactor.Name = "LabelFactor"
        '
        'TextBoxFactor
        '
        Me.TextBoxFactor.Location = New System.Drawing.Point(150, 72)
        Me.TextBoxFactor.Size = New System.Drawing.Size(80, 20)
        Me.TextBoxFactor.TabIndex = 6
        Me.TextBoxFactor.Text = "0.001"
        Me.TextBoxFactor.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxFactor.Name = "TextBoxFactor"
        '
        'LabelDecimals
        '
        Me.LabelDecimals.AutoSize = True
        Me.LabelDecimals.Location = New System.Drawing.Point(8, 101)
        Me.LabelDecimals.Size = New System.Drawing.Size(130, 13)
        Me.LabelDecimals.TabIndex = 7
        Me.LabelDecimals.Text = "Nachkommastellen"
        Me.LabelDecimals.Name = "LabelDecimals"
        '
        'TextBoxDecimals
        '
        Me.TextBoxDecimals.Location = New System.Drawing.Point(150, 98)
        Me.TextBoxDecimals.Size = New System.Drawing.Size(80, 20)
        Me.TextBoxDecimals.TabIndex = 8
        Me.TextBoxDecimals.Text = "3"
        Me.TextBoxDecimals.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxDecimals.Name = "TextBoxDecimals"
        '
        'GroupBoxScope
        '
        Me.GroupBoxScope.Controls.Add(Me.RadioButtonAll)
        Me.GroupBoxScope.Controls.Add(Me.RadioButtonSelection)
        Me.GroupBoxScope.Location = New System.Drawing.Point(12, 148)
        Me.GroupBoxScope.Size = New System.Drawing.Size(300, 50)
        Me.GroupBoxScope.TabIndex = 1
        Me.GroupBoxScope.TabStop = False
        Me.GroupBoxScope.Text = "Koten"
        Me.GroupBoxScope.Name = "GroupBoxScope"
        '
        'RadioButtonAll
        '
        Me.RadioButtonAll.AutoSize = True
        Me.RadioButtonAll.Checked = True
        Me.RadioButtonAll.Location = New System.Drawing.Point(8, 20)
        Me.RadioButtonAll.Size = New System.Drawing.Size(120, 17)
        Me.RadioButtonAll.TabIndex = 0
        Me.RadioButtonAll.TabStop = True
        Me.RadioButtonAll.Text = "Alle im Modellbereich"
        Me.RadioButtonAll.UseVisualStyleBackColor = True
        Me.RadioButtonAll.Name = "RadioButtonAll"
        '
        'RadioButtonSelection
        '
        Me.RadioButtonSelection.AutoSize = True
        Me.RadioButtonSelection.Location = New System.Drawing.Point(170, 20)
        Me.RadioButtonSelection.Size = New System.Drawing.Size(120, 17)
        Me.RadioButtonSelection.TabIndex = 1
        Me.RadioButtonSelection.Text = "Auswahl"
        Me.RadioButtonSelection.UseVisualStyleBackColor = True
        Me.RadioButtonSelection.Name = "RadioButtonSelection"
        '
        'LabelResult
        '
        Me.LabelResult.Location = New System.Drawing.Point(12, 207)
        Me.LabelResult.Size = New System.Drawing.Size(300, 15)
        Me.LabelResult.TabIndex = 2
        Me.LabelResult.Text = ""
        Me.LabelResult.Name = "LabelResult"
        '
        'ButtonUpdate
        '
        Me.ButtonUpdate.Location = New System.Drawing.Point(126, 230)
        Me.ButtonUpdate.Size = New System.Drawing.Size(90, 23)
        Me.ButtonUpdate.TabIndex = 3
        Me.ButtonUpdate.Text = "&Aktualisieren"
        Me.ButtonUpdate.UseVisualStyleBackColor = True
        Me.ButtonUpdate.Name = "ButtonUpdate"
        '
        'ButtonClose
        '
        Me.ButtonClose.Location = New System.Drawing.Point(222, 230)
        Me.ButtonClose.Size = New System.Drawing.Size(90, 23)
        Me.ButtonClose.TabIndex = 4
        Me.ButtonClose.Text = "&Schliessen"
        Me.ButtonClose.UseVisualStyleBackColor = True
        Me.ButtonClose.Name = "ButtonClose"
        '
        'frmKOUpdate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonClose
        Me.ClientSize = New System.Drawing.Size(324, 265)
        Me.Controls.Add(Me.ButtonClose)
        Me.Controls.Add(Me.ButtonUpdate)
        Me.Controls.Add(Me.LabelResult)
        Me.Controls.Add(Me.GroupBoxScope)
        Me.Controls.Add(Me.GroupBoxRef)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmKOUpdate"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Koten aktualisieren"
        Me.TopMost = True
        Me.GroupBoxRef.ResumeLayout(False)
        Me.GroupBoxRef.PerformLayout()
        Me.GroupBoxScope.ResumeLayout(False)
        Me.GroupBoxScope.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBoxRef As System.Windows.Forms.GroupBox
    Friend WithEvents LabelRefY As System.Windows.Forms.Label
    Friend WithEvents TextBoxRefY As System.Windows.Forms.TextBox
    Friend WithEvents ButtonPickRef As System.Windows.Forms.Button
    Friend WithEvents LabelRefLevel As System.Windows.Forms.Label
    Friend WithEvents TextBoxRefLevel As System.Windows.Forms.TextBox
    Friend WithEvents LabelFactor As System.Windows.Forms.Label
    Friend WithEvents TextBoxFactor As System.Windows.Forms.TextBox
    Friend WithEvents LabelDecimals As System.Windows.Forms.Label
    Friend WithEvents TextBoxDecimals As System.Windows.Forms.TextBox
    Friend WithEvents GroupBoxScope As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonAll As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonSelection As System.Windows.Forms.RadioButton
    Friend WithEvents LabelResult As System.Windows.Forms.Label
    Friend WithEvents ButtonUpdate As System.Windows.Forms.Button
    Friend WithEvents ButtonClose As System.Windows.Forms.Button

End Class
