Partial Public Class clsSection
    Inherits System.Windows.Forms.UserControl

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(clsSection))
        Me.ButtonSelect = New System.Windows.Forms.Button()
        Me.ToolStripContainer1 = New System.Windows.Forms.ToolStripContainer()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.CheckBox_zentrieren = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.CheckBox2_S_Y_N = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Button_V_links = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Button_V_rechts = New System.Windows.Forms.Button()
        Me.RadioButton_V_rechts = New System.Windows.Forms.RadioButton()
        Me.RadioButton_V_links = New System.Windows.Forms.RadioButton()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Button_H_down = New System.Windows.Forms.Button()
        Me.Button_H_up = New System.Windows.Forms.Button()
        Me.RadioButton_H_up = New System.Windows.Forms.RadioButton()
        Me.RadioButton_H_down = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RadioButton2_Licht = New System.Windows.Forms.RadioButton()
        Me.RadioButton1_Achse = New System.Windows.Forms.RadioButton()
        Me.chkDimensions = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me._Text2_1 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me._Text1_1 = New System.Windows.Forms.TextBox()
        Me._Text2_0 = New System.Windows.Forms.TextBox()
        Me.Text3 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me._Text1_0 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CheckBox1_Y_N = New System.Windows.Forms.CheckBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTip2 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolStripContainer1.ContentPanel.SuspendLayout()
        Me.ToolStripContainer1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonSelect
        '
        Me.ButtonSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonSelect.Location = New System.Drawing.Point(177, 5)
        Me.ButtonSelect.Name = "ButtonSelect"
        Me.ButtonSelect.Size = New System.Drawing.Size(78, 23)
        Me.ButtonSelect.TabIndex = 0
        Me.ButtonSelect.Text = " Zeichnen"
        Me.ButtonSelect.UseVisualStyleBackColor = True
        '
        'ToolStripContainer1
        '
        '
        'ToolStripContainer1.ContentPanel
        '
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.GroupBox5)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.GroupBox2)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.Panel1)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.StatusStrip1)
        Me.ToolStripContainer1.ContentPanel.Size = New System.Drawing.Size(270, 597)
        Me.ToolStripContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripContainer1.Name = "ToolStripContainer1"
        Me.ToolStripContainer1.Size = New System.Drawing.Size(270, 622)
        Me.ToolStripContainer1.TabIndex = 1
        Me.ToolStripContainer1.Text = "ToolStripContainer1"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.CheckBox_zentrieren)
        Me.GroupBox5.Controls.Add(Me.Label6)
        Me.GroupBox5.Controls.Add(Me.CheckBox2_S_Y_N)
        Me.GroupBox5.Controls.Add(Me.GroupBox4)
        Me.GroupBox5.Controls.Add(Me.Label5)
        Me.GroupBox5.Controls.Add(Me.GroupBox3)
        Me.GroupBox5.Controls.Add(Me.GroupBox1)
        Me.GroupBox5.Location = New System.Drawing.Point(11, 148)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(250, 256)
        Me.GroupBox5.TabIndex = 68
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Schnittgenerierung"
        '
        'CheckBox_zentrieren
        '
        Me.CheckBox_zentrieren.AutoSize = True
        Me.CheckBox_zentrieren.Checked = True
        Me.CheckBox_zentrieren.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_zentrieren.Location = New System.Drawing.Point(174, 51)
        Me.CheckBox_zentrieren.Name = "CheckBox_zentrieren"
        Me.CheckBox_zentrieren.Size = New System.Drawing.Size(64, 17)
        Me.CheckBox_zentrieren.TabIndex = 69
        Me.CheckBox_zentrieren.Text = "Ja/Nein"
        Me.CheckBox_zentrieren.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(7, 54)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(89, 13)
        Me.Label6.TabIndex = 68
        Me.Label6.Text = "Schnitt zentrieren"
        '
        'CheckBox2_S_Y_N
        '
        Me.CheckBox2_S_Y_N.AutoSize = True
        Me.CheckBox2_S_Y_N.Checked = True
        Me.CheckBox2_S_Y_N.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox2_S_Y_N.Location = New System.Drawing.Point(174, 23)
        Me.CheckBox2_S_Y_N.Name = "CheckBox2_S_Y_N"
        Me.CheckBox2_S_Y_N.Size = New System.Drawing.Size(64, 17)
        Me.CheckBox2_S_Y_N.TabIndex = 6
        Me.CheckBox2_S_Y_N.Text = "Ja/Nein"
        Me.CheckBox2_S_Y_N.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Button_V_links)
        Me.GroupBox4.Controls.Add(Me.Button_V_rechts)
        Me.GroupBox4.Controls.Add(Me.RadioButton_V_rechts)
        Me.GroupBox4.Controls.Add(Me.RadioButton_V_links)
        Me.GroupBox4.Location = New System.Drawing.Point(10, 140)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(230, 48)
        Me.GroupBox4.TabIndex = 67
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Vertikalschnitt"
        '
        'Button_V_links
        '
        Me.Button_V_links.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_V_links.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Button_V_links.ImageIndex = 2
        Me.Button_V_links.ImageList = Me.ImageList1
        Me.Button_V_links.Location = New System.Drawing.Point(205, 14)
        Me.Button_V_links.Name = "Button_V_links"
        Me.Button_V_links.Size = New System.Drawing.Size(22, 22)
        Me.Button_V_links.TabIndex = 15
        Me.Button_V_links.Text = " "
        Me.Button_V_links.UseVisualStyleBackColor = True
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Magenta
        Me.ImageList1.Images.SetKeyName(0, "FillUpYside.bmp")
        Me.ImageList1.Images.SetKeyName(1, "FillDown.bmp")
        Me.ImageList1.Images.SetKeyName(2, "FillLeft.bmp")
        Me.ImageList1.Images.SetKeyName(3, "FillRight.bmp")
        '
        'Button_V_rechts
        '
        Me.Button_V_rechts.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_V_rechts.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Button_V_rechts.ImageIndex = 3
        Me.Button_V_rechts.ImageList = Me.ImageList1
        Me.Button_V_rechts.Location = New System.Drawing.Point(205, 14)
        Me.Button_V_rechts.Name = "Button_V_rechts"
        Me.Button_V_rechts.Size = New System.Drawing.Size(22, 22)
        Me.Button_V_rechts.TabIndex = 2
        Me.Button_V_rechts.Text = " "
        Me.Button_V_rechts.UseVisualStyleBackColor = True
        Me.Button_V_rechts.Visible = False
        '
        'RadioButton_V_rechts
        '
        Me.RadioButton_V_rechts.AutoSize = True
        Me.RadioButton_V_rechts.Location = New System.Drawing.Point(100, 19)
        Me.RadioButton_V_rechts.Name = "RadioButton_V_rechts"
        Me.RadioButton_V_rechts.Size = New System.Drawing.Size(81, 17)
        Me.RadioButton_V_rechts.TabIndex = 1
        Me.RadioButton_V_rechts.Text = "nach rechts"
        Me.RadioButton_V_rechts.UseVisualStyleBackColor = True
        '
        'RadioButton_V_links
        '
        Me.RadioButton_V_links.AutoSize = True
        Me.RadioButton_V_links.Checked = True
        Me.RadioButton_V_links.Location = New System.Drawing.Point(10, 19)
        Me.RadioButton_V_links.Name = "RadioButton_V_links"
        Me.RadioButton_V_links.Size = New System.Drawing.Size(73, 17)
        Me.RadioButton_V_links.TabIndex = 0
        Me.RadioButton_V_links.TabStop = True
        Me.RadioButton_V_links.Text = "nach links"
        Me.RadioButton_V_links.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(7, 26)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(86, 13)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Schnitt zeichnen"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Button_H_down)
        Me.GroupBox3.Controls.Add(Me.Button_H_up)
        Me.GroupBox3.Controls.Add(Me.RadioButton_H_up)
        Me.GroupBox3.Controls.Add(Me.RadioButton_H_down)
        Me.GroupBox3.Location = New System.Drawing.Point(10, 86)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(230, 48)
        Me.GroupBox3.TabIndex = 66
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Horizontalschnitt"
        '
        'Button_H_down
        '
        Me.Button_H_down.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_H_down.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Button_H_down.ImageIndex = 1
        Me.Button_H_down.ImageList = Me.ImageList1
        Me.Button_H_down.Location = New System.Drawing.Point(205, 14)
        Me.Button_H_down.Name = "Button_H_down"
        Me.Button_H_down.Size = New System.Drawing.Size(22, 22)
        Me.Button_H_down.TabIndex = 15
        Me.Button_H_down.Text = " "
        Me.Button_H_down.UseVisualStyleBackColor = True
        '
        'Button_H_up
        '
        Me.Button_H_up.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_H_up.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Button_H_up.ImageIndex = 0
        Me.Button_H_up.ImageList = Me.ImageList1
        Me.Button_H_up.Location = New System.Drawing.Point(205, 14)
        Me.Button_H_up.Name = "Button_H_up"
        Me.Button_H_up.Size = New System.Drawing.Size(22, 22)
        Me.Button_H_up.TabIndex = 2
        Me.Button_H_up.Text = " "
        Me.Button_H_up.UseVisualStyleBackColor = True
        Me.Button_H_up.Visible = False
        '
        'RadioButton_H_up
        '
        Me.RadioButton_H_up.AutoSize = True
        Me.RadioButton_H_up.Location = New System.Drawing.Point(100, 19)
        Me.RadioButton_H_up.Name = "RadioButton_H_up"
        Me.RadioButton_H_up.Size = New System.Drawing.Size(78, 17)
        Me.RadioButton_H_up.TabIndex = 1
        Me.RadioButton_H_up.Text = "nach Oben"
        Me.RadioButton_H_up.UseVisualStyleBackColor = True
        '
        'RadioButton_H_down
        '
        Me.RadioButton_H_down.AutoSize = True
        Me.RadioButton_H_down.Checked = True
        Me.RadioButton_H_down.Location = New System.Drawing.Point(10, 19)
        Me.RadioButton_H_down.Name = "RadioButton_H_down"
        Me.RadioButton_H_down.Size = New System.Drawing.Size(81, 17)
        Me.RadioButton_H_down.TabIndex = 0
        Me.RadioButton_H_down.TabStop = True
        Me.RadioButton_H_down.Text = "nach Unten"
        Me.RadioButton_H_down.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioButton2_Licht)
        Me.GroupBox1.Controls.Add(Me.RadioButton1_Achse)
        Me.GroupBox1.Controls.Add(Me.chkDimensions)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 194)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(230, 48)
        Me.GroupBox1.TabIndex = 63
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Bemassung"
        '
        'RadioButton2_Licht
        '
        Me.RadioButton2_Licht.AutoSize = True
        Me.RadioButton2_Licht.Location = New System.Drawing.Point(174, 19)
        Me.RadioButton2_Licht.Name = "RadioButton2_Licht"
        Me.RadioButton2_Licht.Size = New System.Drawing.Size(48, 17)
        Me.RadioButton2_Licht.TabIndex = 52
        Me.RadioButton2_Licht.Text = "Licht"
        Me.RadioButton2_Licht.UseVisualStyleBackColor = True
        '
        'RadioButton1_Achse
        '
        Me.RadioButton1_Achse.AutoSize = True
        Me.RadioButton1_Achse.Checked = True
        Me.RadioButton1_Achse.Location = New System.Drawing.Point(114, 19)
        Me.RadioButton1_Achse.Name = "RadioButton1_Achse"
        Me.RadioButton1_Achse.Size = New System.Drawing.Size(55, 17)
        Me.RadioButton1_Achse.TabIndex = 52
        Me.RadioButton1_Achse.TabStop = True
        Me.RadioButton1_Achse.Text = "Achse"
        Me.RadioButton1_Achse.UseVisualStyleBackColor = True
        '
        'chkDimensions
        '
        Me.chkDimensions.AutoSize = True
        Me.chkDimensions.Checked = True
        Me.chkDimensions.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDimensions.Location = New System.Drawing.Point(10, 19)
        Me.chkDimensions.Name = "chkDimensions"
        Me.chkDimensions.Size = New System.Drawing.Size(98, 17)
        Me.chkDimensions.TabIndex = 21
        Me.chkDimensions.Text = "Mit Bemassung"
        Me.chkDimensions.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me._Text2_1)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me._Text1_1)
        Me.GroupBox2.Controls.Add(Me._Text2_0)
        Me.GroupBox2.Controls.Add(Me.Text3)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me._Text1_0)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.CheckBox1_Y_N)
        Me.GroupBox2.Location = New System.Drawing.Point(11, 25)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(250, 107)
        Me.GroupBox2.TabIndex = 64
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Schnittbezeichnung"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(181, 82)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(10, 13)
        Me.Label3.TabIndex = 22
        Me.Label3.Text = "-"
        '
        '_Text2_1
        '
        Me._Text2_1.AcceptsReturn = True
        Me._Text2_1.BackColor = System.Drawing.SystemColors.Window
        Me._Text2_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._Text2_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._Text2_1.Location = New System.Drawing.Point(193, 79)
        Me._Text2_1.MaxLength = 0
        Me._Text2_1.Name = "_Text2_1"
        Me._Text2_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Text2_1.Size = New System.Drawing.Size(37, 20)
        Me._Text2_1.TabIndex = 6
        Me._Text2_1.Text = "A"
        Me._Text2_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 82)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(66, 13)
        Me.Label2.TabIndex = 21
        Me.Label2.Text = "Beschriftung"
        '
        '_Text1_1
        '
        Me._Text1_1.AcceptsReturn = True
        Me._Text1_1.BackColor = System.Drawing.SystemColors.Window
        Me._Text1_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._Text1_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._Text1_1.Location = New System.Drawing.Point(142, 79)
        Me._Text1_1.MaxLength = 0
        Me._Text1_1.Name = "_Text1_1"
        Me._Text1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Text1_1.Size = New System.Drawing.Size(37, 20)
        Me._Text1_1.TabIndex = 5
        Me._Text1_1.Text = "A"
        Me._Text1_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        '_Text2_0
        '
        Me._Text2_0.AcceptsReturn = True
        Me._Text2_0.BackColor = System.Drawing.SystemColors.Window
        Me._Text2_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._Text2_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._Text2_0.Location = New System.Drawing.Point(193, 79)
        Me._Text2_0.MaxLength = 0
        Me._Text2_0.Name = "_Text2_0"
        Me._Text2_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Text2_0.Size = New System.Drawing.Size(37, 20)
        Me._Text2_0.TabIndex = 3
        Me._Text2_0.Text = "A"
        Me._Text2_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Text3
        '
        Me.Text3.AcceptsReturn = True
        Me.Text3.BackColor = System.Drawing.SystemColors.Window
        Me.Text3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text3.Location = New System.Drawing.Point(177, 51)
        Me.Text3.MaxLength = 0
        Me.Text3.Name = "Text3"
        Me.Text3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text3.Size = New System.Drawing.Size(53, 20)
        Me.Text3.TabIndex = 20
        Me.Text3.Text = "7"
        Me.Text3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(7, 54)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(88, 16)
        Me.Label4.TabIndex = 19
        Me.Label4.Tag = "925"
        Me.Label4.Text = "Texthöhe"
        '
        '_Text1_0
        '
        Me._Text1_0.AcceptsReturn = True
        Me._Text1_0.BackColor = System.Drawing.SystemColors.Window
        Me._Text1_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._Text1_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._Text1_0.Location = New System.Drawing.Point(142, 79)
        Me._Text1_0.MaxLength = 0
        Me._Text1_0.Name = "_Text1_0"
        Me._Text1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Text1_0.Size = New System.Drawing.Size(37, 20)
        Me._Text1_0.TabIndex = 2
        Me._Text1_0.Text = "A"
        Me._Text1_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Schnittlinie zeichnen"
        '
        'CheckBox1_Y_N
        '
        Me.CheckBox1_Y_N.AutoSize = True
        Me.CheckBox1_Y_N.Checked = True
        Me.CheckBox1_Y_N.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox1_Y_N.Location = New System.Drawing.Point(174, 23)
        Me.CheckBox1_Y_N.Name = "CheckBox1_Y_N"
        Me.CheckBox1_Y_N.Size = New System.Drawing.Size(64, 17)
        Me.CheckBox1_Y_N.TabIndex = 3
        Me.CheckBox1_Y_N.Text = "Ja/Nein"
        Me.CheckBox1_Y_N.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ButtonSelect)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 541)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(270, 34)
        Me.Panel1.TabIndex = 2
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 575)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(270, 22)
        Me.StatusStrip1.TabIndex = 1
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'clsSection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ToolStripContainer1)
        Me.Name = "clsSection"
        Me.Size = New System.Drawing.Size(270, 622)
        Me.ToolStripContainer1.ContentPanel.ResumeLayout(False)
        Me.ToolStripContainer1.ContentPanel.PerformLayout()
        Me.ToolStripContainer1.ResumeLayout(False)
        Me.ToolStripContainer1.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ButtonSelect As System.Windows.Forms.Button
    Friend WithEvents ToolStripContainer1 As System.Windows.Forms.ToolStripContainer
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CheckBox1_Y_N As System.Windows.Forms.CheckBox
    Public WithEvents Label4 As System.Windows.Forms.Label
End Class
