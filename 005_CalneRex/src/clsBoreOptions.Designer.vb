<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class clsBoreOptions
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(clsBoreOptions))
        Me.ToolStripContainer1 = New System.Windows.Forms.ToolStripContainer()
        Me.BtnClear = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtWinkel = New System.Windows.Forms.TextBox()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Command3 = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.BtnPoints = New System.Windows.Forms.Button()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GBRandabstand = New System.Windows.Forms.GroupBox()
        Me.TextBoxDim = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Text4 = New System.Windows.Forms.TextBox()
        Me.CBBemassung = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Text6 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Text5 = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Text2 = New System.Windows.Forms.TextBox()
        Me.Text3 = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Text1 = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.BtnPickBore = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.BtnDraw = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolStripContainer1.ContentPanel.SuspendLayout()
        Me.ToolStripContainer1.SuspendLayout()
        Me.GBRandabstand.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStripContainer1
        '
        '
        'ToolStripContainer1.ContentPanel
        '
        Me.ToolStripContainer1.ContentPanel.BackColor = System.Drawing.Color.Transparent
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.BtnClear)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.Label5)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.txtWinkel)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.Command4)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.Command3)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.Label8)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.Label6)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.BtnPoints)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.ComboBox1)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.Label1)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.GBRandabstand)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.BtnPickBore)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.Panel1)
        Me.ToolStripContainer1.ContentPanel.Size = New System.Drawing.Size(192, 458)
        Me.ToolStripContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripContainer1.Name = "ToolStripContainer1"
        Me.ToolStripContainer1.Size = New System.Drawing.Size(192, 483)
        Me.ToolStripContainer1.TabIndex = 0
        Me.ToolStripContainer1.Text = "ToolStripContainer1"
        '
        'BtnClear
        '
        Me.BtnClear.Image = My.Resources.Resources.btndelete2
        Me.BtnClear.Location = New System.Drawing.Point(121, 50)
        Me.BtnClear.Name = "BtnClear"
        Me.BtnClear.Size = New System.Drawing.Size(25, 25)
        Me.BtnClear.TabIndex = 44
        Me.BtnClear.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(43, 56)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(72, 13)
        Me.Label5.TabIndex = 43
        Me.Label5.Text = "Block suchen"
        '
        'txtWinkel
        '
        Me.txtWinkel.AcceptsReturn = True
        Me.txtWinkel.BackColor = System.Drawing.SystemColors.Window
        Me.txtWinkel.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtWinkel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtWinkel.Location = New System.Drawing.Point(153, 19)
        Me.txtWinkel.MaxLength = 0
        Me.txtWinkel.Name = "txtWinkel"
        Me.txtWinkel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtWinkel.Size = New System.Drawing.Size(34, 20)
        Me.txtWinkel.TabIndex = 41
        Me.txtWinkel.Text = "0"
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.Color.Transparent
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
        Me.Command4.Location = New System.Drawing.Point(121, 17)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(28, 25)
        Me.Command4.TabIndex = 40
        Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command4.UseVisualStyleBackColor = False
        '
        'Command3
        '
        Me.Command3.BackColor = System.Drawing.Color.Transparent
        Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command3.Image = My.Resources.Resources.searchobj16
        Me.Command3.Location = New System.Drawing.Point(12, 50)
        Me.Command3.Name = "Command3"
        Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command3.Size = New System.Drawing.Size(25, 25)
        Me.Command3.TabIndex = 39
        Me.Command3.Tag = "919"
        Me.ToolTip1.SetToolTip(Me.Command3, "Block von HD einfügen")
        Me.Command3.UseVisualStyleBackColor = False
        '
        'Label8
        '
        Me.Label8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.Label8.Location = New System.Drawing.Point(9, 78)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(163, 15)
        Me.Label8.TabIndex = 42
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(42, 102)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(126, 13)
        Me.Label6.TabIndex = 29
        Me.Label6.Text = "Start- / Endpunkt wählen"
        '
        'BtnPoints
        '
        Me.BtnPoints.Image = CType(resources.GetObject("BtnPoints.Image"), System.Drawing.Image)
        Me.BtnPoints.Location = New System.Drawing.Point(12, 96)
        Me.BtnPoints.Name = "BtnPoints"
        Me.BtnPoints.Size = New System.Drawing.Size(25, 25)
        Me.BtnPoints.TabIndex = 28
        Me.BtnPoints.UseVisualStyleBackColor = True
        '
        'ComboBox1
        '
        Me.ComboBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Items.AddRange(New Object() {"Verteilen", "Restmass links", "Restmass rechts", "Restmass links und rechts"})
        Me.ComboBox1.Location = New System.Drawing.Point(12, 127)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(163, 21)
        Me.ComboBox1.TabIndex = 13
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(43, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(71, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Block wählen"
        '
        'GBRandabstand
        '
        Me.GBRandabstand.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GBRandabstand.Controls.Add(Me.TextBoxDim)
        Me.GBRandabstand.Controls.Add(Me.Label7)
        Me.GBRandabstand.Controls.Add(Me.Text4)
        Me.GBRandabstand.Controls.Add(Me.CBBemassung)
        Me.GBRandabstand.Controls.Add(Me.Label4)
        Me.GBRandabstand.Controls.Add(Me.Text6)
        Me.GBRandabstand.Controls.Add(Me.Label3)
        Me.GBRandabstand.Controls.Add(Me.Label2)
        Me.GBRandabstand.Controls.Add(Me.Text5)
        Me.GBRandabstand.Controls.Add(Me.Label11)
        Me.GBRandabstand.Controls.Add(Me.Text2)
        Me.GBRandabstand.Controls.Add(Me.Text3)
        Me.GBRandabstand.Controls.Add(Me.Label14)
        Me.GBRandabstand.Controls.Add(Me.Text1)
        Me.GBRandabstand.Controls.Add(Me.Label10)
        Me.GBRandabstand.Location = New System.Drawing.Point(14, 154)
        Me.GBRandabstand.Name = "GBRandabstand"
        Me.GBRandabstand.Size = New System.Drawing.Size(175, 246)
        Me.GBRandabstand.TabIndex = 31
        Me.GBRandabstand.TabStop = False
        Me.GBRandabstand.Text = "Einstellungen"
        '
        'TextBoxDim
        '
        Me.TextBoxDim.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxDim.Location = New System.Drawing.Point(9, 89)
        Me.TextBoxDim.Name = "TextBoxDim"
        Me.TextBoxDim.ReadOnly = True
        Me.TextBoxDim.Size = New System.Drawing.Size(154, 20)
        Me.TextBoxDim.TabIndex = 33
        Me.TextBoxDim.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(6, 141)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(55, 17)
        Me.Label7.TabIndex = 38
        Me.Label7.Tag = "745"
        Me.Label7.Text = "Abstand"
        '
        'Text4
        '
        Me.Text4.AcceptsReturn = True
        Me.Text4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text4.BackColor = System.Drawing.SystemColors.Window
        Me.Text4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text4.Location = New System.Drawing.Point(94, 138)
        Me.Text4.MaxLength = 0
        Me.Text4.Name = "Text4"
        Me.Text4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text4.Size = New System.Drawing.Size(69, 20)
        Me.Text4.TabIndex = 37
        Me.Text4.Text = "200"
        Me.Text4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'CBBemassung
        '
        Me.CBBemassung.AutoSize = True
        Me.CBBemassung.Checked = True
        Me.CBBemassung.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CBBemassung.Location = New System.Drawing.Point(9, 222)
        Me.CBBemassung.Name = "CBBemassung"
        Me.CBBemassung.Size = New System.Drawing.Size(81, 17)
        Me.CBBemassung.TabIndex = 27
        Me.CBBemassung.Text = "Bemassung"
        Me.CBBemassung.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(6, 189)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(55, 16)
        Me.Label4.TabIndex = 36
        Me.Label4.Tag = "745"
        Me.Label4.Text = "Einstand"
        '
        'Text6
        '
        Me.Text6.AcceptsReturn = True
        Me.Text6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text6.BackColor = System.Drawing.SystemColors.Window
        Me.Text6.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text6.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text6.Location = New System.Drawing.Point(94, 186)
        Me.Text6.MaxLength = 0
        Me.Text6.Name = "Text6"
        Me.Text6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text6.Size = New System.Drawing.Size(69, 20)
        Me.Text6.TabIndex = 35
        Me.Text6.Text = "0"
        Me.Text6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(6, 165)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(45, 17)
        Me.Label3.TabIndex = 34
        Me.Label3.Tag = "745"
        Me.Label3.Text = "Länge"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(6, 69)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(55, 17)
        Me.Label2.TabIndex = 33
        Me.Label2.Tag = "745"
        Me.Label2.Text = "Einteilung"
        '
        'Text5
        '
        Me.Text5.AcceptsReturn = True
        Me.Text5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text5.BackColor = System.Drawing.SystemColors.Control
        Me.Text5.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text5.Location = New System.Drawing.Point(94, 162)
        Me.Text5.MaxLength = 0
        Me.Text5.Name = "Text5"
        Me.Text5.ReadOnly = True
        Me.Text5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text5.Size = New System.Drawing.Size(69, 20)
        Me.Text5.TabIndex = 32
        Me.Text5.Text = "0"
        Me.Text5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(6, 45)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(84, 17)
        Me.Label11.TabIndex = 27
        Me.Label11.Tag = "745"
        Me.Label11.Text = "Abstand Rechts"
        '
        'Text2
        '
        Me.Text2.AcceptsReturn = True
        Me.Text2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text2.BackColor = System.Drawing.SystemColors.Window
        Me.Text2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text2.Location = New System.Drawing.Point(94, 42)
        Me.Text2.MaxLength = 0
        Me.Text2.Name = "Text2"
        Me.Text2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text2.Size = New System.Drawing.Size(69, 20)
        Me.Text2.TabIndex = 24
        Me.Text2.Text = "20"
        Me.Text2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Text3
        '
        Me.Text3.AcceptsReturn = True
        Me.Text3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text3.BackColor = System.Drawing.SystemColors.Window
        Me.Text3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text3.Location = New System.Drawing.Point(94, 114)
        Me.Text3.MaxLength = 0
        Me.Text3.Name = "Text3"
        Me.Text3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text3.Size = New System.Drawing.Size(69, 20)
        Me.Text3.TabIndex = 28
        Me.Text3.Text = "2"
        Me.Text3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label14.Location = New System.Drawing.Point(6, 117)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(45, 17)
        Me.Label14.TabIndex = 30
        Me.Label14.Tag = "745"
        Me.Label14.Text = "Anzahl"
        '
        'Text1
        '
        Me.Text1.AcceptsReturn = True
        Me.Text1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Text1.BackColor = System.Drawing.SystemColors.Window
        Me.Text1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text1.Location = New System.Drawing.Point(94, 18)
        Me.Text1.MaxLength = 0
        Me.Text1.Name = "Text1"
        Me.Text1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text1.Size = New System.Drawing.Size(69, 20)
        Me.Text1.TabIndex = 21
        Me.Text1.Text = "20"
        Me.Text1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(6, 21)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(80, 19)
        Me.Label10.TabIndex = 19
        Me.Label10.Tag = "745"
        Me.Label10.Text = "Abstand Links"
        '
        'BtnPickBore
        '
        Me.BtnPickBore.Image = My.Resources.Resources.bore
        Me.BtnPickBore.Location = New System.Drawing.Point(12, 19)
        Me.BtnPickBore.Name = "BtnPickBore"
        Me.BtnPickBore.Size = New System.Drawing.Size(25, 25)
        Me.BtnPickBore.TabIndex = 1
        Me.BtnPickBore.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.BtnDraw)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 424)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(192, 34)
        Me.Panel1.TabIndex = 11
        '
        'BtnDraw
        '
        Me.BtnDraw.BackColor = System.Drawing.Color.Transparent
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
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'clsBoreOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ToolStripContainer1)
        Me.Name = "clsBoreOptions"
        Me.Size = New System.Drawing.Size(192, 483)
        Me.ToolStripContainer1.ContentPanel.ResumeLayout(False)
        Me.ToolStripContainer1.ContentPanel.PerformLayout()
        Me.ToolStripContainer1.ResumeLayout(False)
        Me.ToolStripContainer1.PerformLayout()
        Me.GBRandabstand.ResumeLayout(False)
        Me.GBRandabstand.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolStripContainer1 As System.Windows.Forms.ToolStripContainer
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Public WithEvents BtnDraw As System.Windows.Forms.Button
    Friend WithEvents BtnPickBore As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents CBBemassung As System.Windows.Forms.CheckBox
    Friend WithEvents GBRandabstand As System.Windows.Forms.GroupBox
    Public WithEvents Text2 As System.Windows.Forms.TextBox
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Text3 As System.Windows.Forms.TextBox
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Text5 As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents BtnPoints As System.Windows.Forms.Button
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Text4 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Public WithEvents Text6 As System.Windows.Forms.TextBox
    Public WithEvents Text1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxDim As System.Windows.Forms.TextBox
    Public WithEvents txtWinkel As System.Windows.Forms.TextBox
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents Command3 As System.Windows.Forms.Button
    Public WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents BtnClear As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label

End Class
