Partial Class clsGlazing
    Inherits System.Windows.Forms.UserControl

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(clsGlazing))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.rdbAnsicht = New System.Windows.Forms.RadioButton
        Me.rdbProfile = New System.Windows.Forms.RadioButton
        Me.rdbPunk = New System.Windows.Forms.RadioButton
        Me.btnSave = New System.Windows.Forms.Button
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.btnNew = New System.Windows.Forms.Button
        Me.txtTotal = New System.Windows.Forms.TextBox
        Me.nmrInnen2 = New System.Windows.Forms.NumericUpDown
        Me.nmrLZR2 = New System.Windows.Forms.NumericUpDown
        Me.nmrInnen1 = New System.Windows.Forms.NumericUpDown
        Me.nmrLZR1 = New System.Windows.Forms.NumericUpDown
        Me.nmrAussen = New System.Windows.Forms.NumericUpDown
        Me.cmbGlasSelection = New System.Windows.Forms.ComboBox
        Me.cmbGlasCategory = New System.Windows.Forms.ComboBox
        Me.grpPunkt = New System.Windows.Forms.GroupBox
        Me.picPunk = New System.Windows.Forms.PictureBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtHöheC = New System.Windows.Forms.TextBox
        Me.txtRechtsB = New System.Windows.Forms.TextBox
        Me.txtLinksA = New System.Windows.Forms.TextBox
        Me.btnPunkt = New System.Windows.Forms.Button
        Me.Label7 = New System.Windows.Forms.Label
        Me.grpProfile = New System.Windows.Forms.GroupBox
        Me.picProfile = New System.Windows.Forms.PictureBox
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.TextBox3 = New System.Windows.Forms.TextBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.txtprofhoheC = New System.Windows.Forms.TextBox
        Me.TextBox9 = New System.Windows.Forms.TextBox
        Me.TextBox8 = New System.Windows.Forms.TextBox
        Me.TextBox7 = New System.Windows.Forms.TextBox
        Me.btnGlasfalzleiste = New System.Windows.Forms.Button
        Me.btnInnendichtung = New System.Windows.Forms.Button
        Me.btnAussendchtung = New System.Windows.Forms.Button
        Me.txtGlasfalzleiste = New System.Windows.Forms.TextBox
        Me.txtInnendichtung = New System.Windows.Forms.TextBox
        Me.txtAussendichtung = New System.Windows.Forms.TextBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.txtProfLFalz = New System.Windows.Forms.TextBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.txtprofLinksA = New System.Windows.Forms.TextBox
        Me.btnProfLinks = New System.Windows.Forms.Button
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.txtProfRFalz = New System.Windows.Forms.TextBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.txtprofrechtsB = New System.Windows.Forms.TextBox
        Me.btnProfRecht = New System.Windows.Forms.Button
        Me.Label12 = New System.Windows.Forms.Label
        Me.btnZuruck = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnAbbrechen = New System.Windows.Forms.Button
        Me.dlgOpen = New System.Windows.Forms.OpenFileDialog
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.nmrInnen2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nmrLZR2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nmrInnen1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nmrLZR1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nmrAussen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpPunkt.SuspendLayout()
        CType(Me.picPunk, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.grpProfile.SuspendLayout()
        CType(Me.picProfile, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Controls.Add(Me.btnSave)
        Me.GroupBox1.Controls.Add(Me.btnNew)
        Me.GroupBox1.Controls.Add(Me.txtTotal)
        Me.GroupBox1.Controls.Add(Me.nmrInnen2)
        Me.GroupBox1.Controls.Add(Me.nmrLZR2)
        Me.GroupBox1.Controls.Add(Me.nmrInnen1)
        Me.GroupBox1.Controls.Add(Me.nmrLZR1)
        Me.GroupBox1.Controls.Add(Me.nmrAussen)
        Me.GroupBox1.Controls.Add(Me.cmbGlasSelection)
        Me.GroupBox1.Controls.Add(Me.cmbGlasCategory)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GroupBox1.Location = New System.Drawing.Point(23, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(411, 208)
        Me.GroupBox1.TabIndex = 12
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Glas Auswahl"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label6.Location = New System.Drawing.Point(28, 180)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(72, 13)
        Me.Label6.TabIndex = 16
        Me.Label6.Text = "Gesamtdicke:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label5.Location = New System.Drawing.Point(28, 60)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(79, 13)
        Me.Label5.TabIndex = 15
        Me.Label5.Text = "Scheibe Innen:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label4.Location = New System.Drawing.Point(28, 84)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(31, 13)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "LZR:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label3.Location = New System.Drawing.Point(28, 110)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(79, 13)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Scheibe Innen:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label2.Location = New System.Drawing.Point(28, 133)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(31, 13)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "LZR:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label1.Location = New System.Drawing.Point(28, 156)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(87, 13)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Scheibe Aussen:"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rdbAnsicht)
        Me.GroupBox2.Controls.Add(Me.rdbProfile)
        Me.GroupBox2.Controls.Add(Me.rdbPunk)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GroupBox2.Location = New System.Drawing.Point(182, 110)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(218, 88)
        Me.GroupBox2.TabIndex = 10
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Auswahl Methode"
        '
        'rdbAnsicht
        '
        Me.rdbAnsicht.AutoSize = True
        Me.rdbAnsicht.Location = New System.Drawing.Point(31, 63)
        Me.rdbAnsicht.Name = "rdbAnsicht"
        Me.rdbAnsicht.Size = New System.Drawing.Size(108, 17)
        Me.rdbAnsicht.TabIndex = 2
        Me.rdbAnsicht.TabStop = True
        Me.rdbAnsicht.Text = "Einsatz in Ansicht"
        Me.rdbAnsicht.UseVisualStyleBackColor = True
        '
        'rdbProfile
        '
        Me.rdbProfile.Location = New System.Drawing.Point(31, 42)
        Me.rdbProfile.Name = "rdbProfile"
        Me.rdbProfile.Size = New System.Drawing.Size(184, 16)
        Me.rdbProfile.TabIndex = 1
        Me.rdbProfile.Text = "Einsatz durch Profilauswahl"
        '
        'rdbPunk
        '
        Me.rdbPunk.Checked = True
        Me.rdbPunk.Location = New System.Drawing.Point(31, 20)
        Me.rdbPunk.Name = "rdbPunk"
        Me.rdbPunk.Size = New System.Drawing.Size(184, 16)
        Me.rdbPunk.TabIndex = 0
        Me.rdbPunk.TabStop = True
        Me.rdbPunk.Text = "Einsatz durch Punktauswahl"
        '
        'btnSave
        '
        Me.btnSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.btnSave.ImageKey = "Save"
        Me.btnSave.ImageList = Me.ImageList1
        Me.btnSave.Location = New System.Drawing.Point(286, 72)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(106, 24)
        Me.btnSave.TabIndex = 9
        Me.btnSave.Text = "Speichern"
        Me.btnSave.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "PointSelect")
        Me.ImageList1.Images.SetKeyName(1, "BoundSelect")
        Me.ImageList1.Images.SetKeyName(2, "ObjSelect")
        Me.ImageList1.Images.SetKeyName(3, "Delete")
        Me.ImageList1.Images.SetKeyName(4, "Save")
        Me.ImageList1.Images.SetKeyName(5, "Undo")
        Me.ImageList1.Images.SetKeyName(6, "Plus")
        Me.ImageList1.Images.SetKeyName(7, "BtnPlus")
        '
        'btnNew
        '
        Me.btnNew.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.btnNew.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnNew.ImageKey = "BtnPlus"
        Me.btnNew.ImageList = Me.ImageList1
        Me.btnNew.Location = New System.Drawing.Point(182, 72)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(95, 24)
        Me.btnNew.TabIndex = 8
        Me.btnNew.Text = "Neu"
        Me.btnNew.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'txtTotal
        '
        Me.txtTotal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTotal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtTotal.Location = New System.Drawing.Point(121, 178)
        Me.txtTotal.Name = "txtTotal"
        Me.txtTotal.ReadOnly = True
        Me.txtTotal.Size = New System.Drawing.Size(48, 20)
        Me.txtTotal.TabIndex = 7
        '
        'nmrInnen2
        '
        Me.nmrInnen2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nmrInnen2.DecimalPlaces = 2
        Me.nmrInnen2.Enabled = False
        Me.nmrInnen2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.nmrInnen2.Location = New System.Drawing.Point(121, 58)
        Me.nmrInnen2.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.nmrInnen2.Minimum = New Decimal(New Integer() {100000, 0, 0, -2147483648})
        Me.nmrInnen2.Name = "nmrInnen2"
        Me.nmrInnen2.Size = New System.Drawing.Size(48, 20)
        Me.nmrInnen2.TabIndex = 6
        '
        'nmrLZR2
        '
        Me.nmrLZR2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nmrLZR2.DecimalPlaces = 2
        Me.nmrLZR2.Enabled = False
        Me.nmrLZR2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.nmrLZR2.Location = New System.Drawing.Point(121, 82)
        Me.nmrLZR2.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.nmrLZR2.Minimum = New Decimal(New Integer() {100000, 0, 0, -2147483648})
        Me.nmrLZR2.Name = "nmrLZR2"
        Me.nmrLZR2.Size = New System.Drawing.Size(48, 20)
        Me.nmrLZR2.TabIndex = 5
        '
        'nmrInnen1
        '
        Me.nmrInnen1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nmrInnen1.DecimalPlaces = 2
        Me.nmrInnen1.Enabled = False
        Me.nmrInnen1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.nmrInnen1.Location = New System.Drawing.Point(121, 106)
        Me.nmrInnen1.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.nmrInnen1.Minimum = New Decimal(New Integer() {100000, 0, 0, -2147483648})
        Me.nmrInnen1.Name = "nmrInnen1"
        Me.nmrInnen1.Size = New System.Drawing.Size(48, 20)
        Me.nmrInnen1.TabIndex = 4
        '
        'nmrLZR1
        '
        Me.nmrLZR1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nmrLZR1.DecimalPlaces = 2
        Me.nmrLZR1.Enabled = False
        Me.nmrLZR1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.nmrLZR1.Location = New System.Drawing.Point(121, 130)
        Me.nmrLZR1.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.nmrLZR1.Minimum = New Decimal(New Integer() {100000, 0, 0, -2147483648})
        Me.nmrLZR1.Name = "nmrLZR1"
        Me.nmrLZR1.Size = New System.Drawing.Size(48, 20)
        Me.nmrLZR1.TabIndex = 3
        '
        'nmrAussen
        '
        Me.nmrAussen.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nmrAussen.DecimalPlaces = 2
        Me.nmrAussen.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.nmrAussen.Location = New System.Drawing.Point(121, 154)
        Me.nmrAussen.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.nmrAussen.Minimum = New Decimal(New Integer() {100000, 0, 0, -2147483648})
        Me.nmrAussen.Name = "nmrAussen"
        Me.nmrAussen.Size = New System.Drawing.Size(48, 20)
        Me.nmrAussen.TabIndex = 2
        '
        'cmbGlasSelection
        '
        Me.cmbGlasSelection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGlasSelection.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cmbGlasSelection.Location = New System.Drawing.Point(182, 24)
        Me.cmbGlasSelection.Name = "cmbGlasSelection"
        Me.cmbGlasSelection.Size = New System.Drawing.Size(210, 21)
        Me.cmbGlasSelection.TabIndex = 1
        '
        'cmbGlasCategory
        '
        Me.cmbGlasCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGlasCategory.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cmbGlasCategory.Location = New System.Drawing.Point(16, 24)
        Me.cmbGlasCategory.Name = "cmbGlasCategory"
        Me.cmbGlasCategory.Size = New System.Drawing.Size(152, 21)
        Me.cmbGlasCategory.TabIndex = 0
        '
        'grpPunkt
        '
        Me.grpPunkt.Controls.Add(Me.picPunk)
        Me.grpPunkt.Controls.Add(Me.GroupBox3)
        Me.grpPunkt.Controls.Add(Me.btnPunkt)
        Me.grpPunkt.Controls.Add(Me.Label7)
        Me.grpPunkt.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.grpPunkt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.grpPunkt.Location = New System.Drawing.Point(450, 224)
        Me.grpPunkt.Name = "grpPunkt"
        Me.grpPunkt.Size = New System.Drawing.Size(411, 208)
        Me.grpPunkt.TabIndex = 13
        Me.grpPunkt.TabStop = False
        Me.grpPunkt.Text = "Punktauswahl"
        '
        'picPunk
        '
        Me.picPunk.BackColor = System.Drawing.Color.Black
        Me.picPunk.Image = CType(resources.GetObject("picPunk.Image"), System.Drawing.Image)
        Me.picPunk.Location = New System.Drawing.Point(48, 99)
        Me.picPunk.Name = "picPunk"
        Me.picPunk.Size = New System.Drawing.Size(320, 100)
        Me.picPunk.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picPunk.TabIndex = 15
        Me.picPunk.TabStop = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.txtHöheC)
        Me.GroupBox3.Controls.Add(Me.txtRechtsB)
        Me.GroupBox3.Controls.Add(Me.txtLinksA)
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GroupBox3.Location = New System.Drawing.Point(16, 44)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(384, 48)
        Me.GroupBox3.TabIndex = 14
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Glaseinstand"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(285, 22)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(43, 13)
        Me.Label10.TabIndex = 5
        Me.Label10.Text = "Höhe C"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(140, 22)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(51, 13)
        Me.Label9.TabIndex = 4
        Me.Label9.Text = "Rechts B"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(16, 22)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(42, 13)
        Me.Label8.TabIndex = 3
        Me.Label8.Text = "Links A"
        '
        'txtHöheC
        '
        Me.txtHöheC.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtHöheC.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtHöheC.Location = New System.Drawing.Point(336, 20)
        Me.txtHöheC.Name = "txtHöheC"
        Me.txtHöheC.Size = New System.Drawing.Size(40, 20)
        Me.txtHöheC.TabIndex = 2
        Me.txtHöheC.Text = "5"
        '
        'txtRechtsB
        '
        Me.txtRechtsB.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtRechtsB.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtRechtsB.Location = New System.Drawing.Point(203, 20)
        Me.txtRechtsB.Name = "txtRechtsB"
        Me.txtRechtsB.Size = New System.Drawing.Size(40, 20)
        Me.txtRechtsB.TabIndex = 1
        Me.txtRechtsB.Text = "14"
        '
        'txtLinksA
        '
        Me.txtLinksA.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtLinksA.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtLinksA.Location = New System.Drawing.Point(70, 20)
        Me.txtLinksA.Name = "txtLinksA"
        Me.txtLinksA.Size = New System.Drawing.Size(40, 20)
        Me.txtLinksA.TabIndex = 0
        Me.txtLinksA.Text = "14"
        '
        'btnPunkt
        '
        Me.btnPunkt.BackColor = System.Drawing.SystemColors.Control
        Me.btnPunkt.ImageKey = "PointSelect"
        Me.btnPunkt.ImageList = Me.ImageList1
        Me.btnPunkt.Location = New System.Drawing.Point(96, 16)
        Me.btnPunkt.Name = "btnPunkt"
        Me.btnPunkt.Size = New System.Drawing.Size(32, 25)
        Me.btnPunkt.TabIndex = 12
        Me.btnPunkt.UseVisualStyleBackColor = False
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label7.Location = New System.Drawing.Point(134, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(258, 24)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "Punkte wählen"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'grpProfile
        '
        Me.grpProfile.Controls.Add(Me.picProfile)
        Me.grpProfile.Controls.Add(Me.GroupBox5)
        Me.grpProfile.Controls.Add(Me.GroupBox6)
        Me.grpProfile.Controls.Add(Me.GroupBox7)
        Me.grpProfile.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.grpProfile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.grpProfile.Location = New System.Drawing.Point(23, 224)
        Me.grpProfile.Name = "grpProfile"
        Me.grpProfile.Size = New System.Drawing.Size(411, 376)
        Me.grpProfile.TabIndex = 14
        Me.grpProfile.TabStop = False
        Me.grpProfile.Text = "Profilauswahl"
        '
        'picProfile
        '
        Me.picProfile.BackColor = System.Drawing.Color.Black
        Me.picProfile.Image = CType(resources.GetObject("picProfile.Image"), System.Drawing.Image)
        Me.picProfile.Location = New System.Drawing.Point(29, 263)
        Me.picProfile.Name = "picProfile"
        Me.picProfile.Size = New System.Drawing.Size(347, 104)
        Me.picProfile.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picProfile.TabIndex = 20
        Me.picProfile.TabStop = False
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.TextBox3)
        Me.GroupBox5.Controls.Add(Me.Label21)
        Me.GroupBox5.Controls.Add(Me.Label13)
        Me.GroupBox5.Controls.Add(Me.txtprofhoheC)
        Me.GroupBox5.Controls.Add(Me.TextBox9)
        Me.GroupBox5.Controls.Add(Me.TextBox8)
        Me.GroupBox5.Controls.Add(Me.TextBox7)
        Me.GroupBox5.Controls.Add(Me.btnGlasfalzleiste)
        Me.GroupBox5.Controls.Add(Me.btnInnendichtung)
        Me.GroupBox5.Controls.Add(Me.btnAussendchtung)
        Me.GroupBox5.Controls.Add(Me.txtGlasfalzleiste)
        Me.GroupBox5.Controls.Add(Me.txtInnendichtung)
        Me.GroupBox5.Controls.Add(Me.txtAussendichtung)
        Me.GroupBox5.Controls.Add(Me.Label18)
        Me.GroupBox5.Controls.Add(Me.Label17)
        Me.GroupBox5.Controls.Add(Me.Label16)
        Me.GroupBox5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GroupBox5.Location = New System.Drawing.Point(13, 125)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(379, 131)
        Me.GroupBox5.TabIndex = 19
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Abstände"
        '
        'TextBox3
        '
        Me.TextBox3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox3.Cursor = System.Windows.Forms.Cursors.Default
        Me.TextBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.TextBox3.Location = New System.Drawing.Point(273, 18)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.ReadOnly = True
        Me.TextBox3.Size = New System.Drawing.Size(94, 20)
        Me.TextBox3.TabIndex = 14
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label21.Location = New System.Drawing.Point(214, 20)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(46, 13)
        Me.Label21.TabIndex = 13
        Me.Label21.Text = "Bautiefe"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label13.Location = New System.Drawing.Point(32, 20)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(53, 13)
        Me.Label13.TabIndex = 13
        Me.Label13.Text = "Lappen C"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtprofhoheC
        '
        Me.txtprofhoheC.BackColor = System.Drawing.Color.Pink
        Me.txtprofhoheC.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtprofhoheC.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtprofhoheC.Location = New System.Drawing.Point(137, 18)
        Me.txtprofhoheC.Name = "txtprofhoheC"
        Me.txtprofhoheC.Size = New System.Drawing.Size(40, 20)
        Me.txtprofhoheC.TabIndex = 12
        '
        'TextBox9
        '
        Me.TextBox9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox9.Enabled = False
        Me.TextBox9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.TextBox9.Location = New System.Drawing.Point(217, 102)
        Me.TextBox9.Name = "TextBox9"
        Me.TextBox9.Size = New System.Drawing.Size(150, 20)
        Me.TextBox9.TabIndex = 11
        '
        'TextBox8
        '
        Me.TextBox8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox8.Enabled = False
        Me.TextBox8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.TextBox8.Location = New System.Drawing.Point(217, 74)
        Me.TextBox8.Name = "TextBox8"
        Me.TextBox8.Size = New System.Drawing.Size(150, 20)
        Me.TextBox8.TabIndex = 10
        '
        'TextBox7
        '
        Me.TextBox7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox7.Enabled = False
        Me.TextBox7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.TextBox7.Location = New System.Drawing.Point(217, 46)
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.Size = New System.Drawing.Size(150, 20)
        Me.TextBox7.TabIndex = 9
        '
        'btnGlasfalzleiste
        '
        Me.btnGlasfalzleiste.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnGlasfalzleiste.Enabled = False
        Me.btnGlasfalzleiste.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.btnGlasfalzleiste.Location = New System.Drawing.Point(177, 102)
        Me.btnGlasfalzleiste.Name = "btnGlasfalzleiste"
        Me.btnGlasfalzleiste.Size = New System.Drawing.Size(28, 21)
        Me.btnGlasfalzleiste.TabIndex = 8
        Me.btnGlasfalzleiste.Text = ". . ."
        '
        'btnInnendichtung
        '
        Me.btnInnendichtung.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnInnendichtung.Enabled = False
        Me.btnInnendichtung.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.btnInnendichtung.Location = New System.Drawing.Point(177, 74)
        Me.btnInnendichtung.Name = "btnInnendichtung"
        Me.btnInnendichtung.Size = New System.Drawing.Size(28, 21)
        Me.btnInnendichtung.TabIndex = 7
        Me.btnInnendichtung.Text = ". . ."
        '
        'btnAussendchtung
        '
        Me.btnAussendchtung.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnAussendchtung.Enabled = False
        Me.btnAussendchtung.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.btnAussendchtung.Location = New System.Drawing.Point(177, 46)
        Me.btnAussendchtung.Name = "btnAussendchtung"
        Me.btnAussendchtung.Size = New System.Drawing.Size(28, 21)
        Me.btnAussendchtung.TabIndex = 6
        Me.btnAussendchtung.Text = ". . ."
        '
        'txtGlasfalzleiste
        '
        Me.txtGlasfalzleiste.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtGlasfalzleiste.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtGlasfalzleiste.Location = New System.Drawing.Point(137, 102)
        Me.txtGlasfalzleiste.Name = "txtGlasfalzleiste"
        Me.txtGlasfalzleiste.Size = New System.Drawing.Size(40, 20)
        Me.txtGlasfalzleiste.TabIndex = 5
        '
        'txtInnendichtung
        '
        Me.txtInnendichtung.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtInnendichtung.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtInnendichtung.Location = New System.Drawing.Point(137, 74)
        Me.txtInnendichtung.Name = "txtInnendichtung"
        Me.txtInnendichtung.Size = New System.Drawing.Size(40, 20)
        Me.txtInnendichtung.TabIndex = 4
        '
        'txtAussendichtung
        '
        Me.txtAussendichtung.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAussendichtung.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtAussendichtung.Location = New System.Drawing.Point(137, 46)
        Me.txtAussendichtung.Name = "txtAussendichtung"
        Me.txtAussendichtung.Size = New System.Drawing.Size(40, 20)
        Me.txtAussendichtung.TabIndex = 3
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label18.Location = New System.Drawing.Point(32, 104)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(77, 13)
        Me.Label18.TabIndex = 2
        Me.Label18.Text = "Glasfalzleiste F"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label17.Location = New System.Drawing.Point(32, 76)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(85, 13)
        Me.Label17.TabIndex = 1
        Me.Label17.Text = "Innendichtung E"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label16.Location = New System.Drawing.Point(32, 48)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(94, 13)
        Me.Label16.TabIndex = 0
        Me.Label16.Text = "Aussendichtung D"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.txtProfLFalz)
        Me.GroupBox6.Controls.Add(Me.Label19)
        Me.GroupBox6.Controls.Add(Me.txtprofLinksA)
        Me.GroupBox6.Controls.Add(Me.btnProfLinks)
        Me.GroupBox6.Controls.Add(Me.Label11)
        Me.GroupBox6.Controls.Add(Me.Label15)
        Me.GroupBox6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GroupBox6.Location = New System.Drawing.Point(13, 20)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(179, 104)
        Me.GroupBox6.TabIndex = 19
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Links"
        '
        'txtProfLFalz
        '
        Me.txtProfLFalz.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtProfLFalz.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtProfLFalz.Location = New System.Drawing.Point(24, 73)
        Me.txtProfLFalz.Name = "txtProfLFalz"
        Me.txtProfLFalz.Size = New System.Drawing.Size(40, 20)
        Me.txtProfLFalz.TabIndex = 20
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label19.Location = New System.Drawing.Point(70, 75)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(46, 13)
        Me.Label19.TabIndex = 19
        Me.Label19.Text = "Falztiefe"
        '
        'txtprofLinksA
        '
        Me.txtprofLinksA.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtprofLinksA.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtprofLinksA.Location = New System.Drawing.Point(24, 48)
        Me.txtprofLinksA.Name = "txtprofLinksA"
        Me.txtprofLinksA.Size = New System.Drawing.Size(40, 20)
        Me.txtprofLinksA.TabIndex = 18
        '
        'btnProfLinks
        '
        Me.btnProfLinks.BackColor = System.Drawing.SystemColors.Control
        Me.btnProfLinks.Image = CType(resources.GetObject("btnProfLinks.Image"), System.Drawing.Image)
        Me.btnProfLinks.Location = New System.Drawing.Point(24, 20)
        Me.btnProfLinks.Name = "btnProfLinks"
        Me.btnProfLinks.Size = New System.Drawing.Size(32, 24)
        Me.btnProfLinks.TabIndex = 16
        Me.btnProfLinks.UseVisualStyleBackColor = False
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label11.Location = New System.Drawing.Point(70, 24)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(69, 13)
        Me.Label11.TabIndex = 17
        Me.Label11.Text = "Profilauswahl"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label15.Location = New System.Drawing.Point(70, 50)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(78, 13)
        Me.Label15.TabIndex = 3
        Me.Label15.Text = "Glaseinstand A"
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.txtProfRFalz)
        Me.GroupBox7.Controls.Add(Me.Label20)
        Me.GroupBox7.Controls.Add(Me.Label14)
        Me.GroupBox7.Controls.Add(Me.txtprofrechtsB)
        Me.GroupBox7.Controls.Add(Me.btnProfRecht)
        Me.GroupBox7.Controls.Add(Me.Label12)
        Me.GroupBox7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GroupBox7.Location = New System.Drawing.Point(213, 20)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(179, 104)
        Me.GroupBox7.TabIndex = 20
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Rechts"
        '
        'txtProfRFalz
        '
        Me.txtProfRFalz.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtProfRFalz.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtProfRFalz.Location = New System.Drawing.Point(24, 73)
        Me.txtProfRFalz.Name = "txtProfRFalz"
        Me.txtProfRFalz.Size = New System.Drawing.Size(40, 20)
        Me.txtProfRFalz.TabIndex = 22
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label20.Location = New System.Drawing.Point(70, 75)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(46, 13)
        Me.Label20.TabIndex = 21
        Me.Label20.Text = "Falztiefe"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label14.Location = New System.Drawing.Point(70, 50)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(78, 13)
        Me.Label14.TabIndex = 19
        Me.Label14.Text = "Glaseinstand B"
        '
        'txtprofrechtsB
        '
        Me.txtprofrechtsB.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtprofrechtsB.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtprofrechtsB.Location = New System.Drawing.Point(24, 48)
        Me.txtprofrechtsB.Name = "txtprofrechtsB"
        Me.txtprofrechtsB.Size = New System.Drawing.Size(40, 20)
        Me.txtprofrechtsB.TabIndex = 18
        '
        'btnProfRecht
        '
        Me.btnProfRecht.BackColor = System.Drawing.SystemColors.Control
        Me.btnProfRecht.Enabled = False
        Me.btnProfRecht.Image = CType(resources.GetObject("btnProfRecht.Image"), System.Drawing.Image)
        Me.btnProfRecht.Location = New System.Drawing.Point(24, 20)
        Me.btnProfRecht.Name = "btnProfRecht"
        Me.btnProfRecht.Size = New System.Drawing.Size(32, 24)
        Me.btnProfRecht.TabIndex = 16
        Me.btnProfRecht.UseVisualStyleBackColor = False
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label12.Location = New System.Drawing.Point(70, 24)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(69, 13)
        Me.Label12.TabIndex = 17
        Me.Label12.Text = "Profilauswahl"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnZuruck
        '
        Me.btnZuruck.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnZuruck.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.btnZuruck.Location = New System.Drawing.Point(23, 605)
        Me.btnZuruck.Name = "btnZuruck"
        Me.btnZuruck.Size = New System.Drawing.Size(75, 24)
        Me.btnZuruck.TabIndex = 15
        Me.btnZuruck.Text = "Zurück"
        '
        'btnOK
        '
        Me.btnOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.btnOK.Location = New System.Drawing.Point(191, 605)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 24)
        Me.btnOK.TabIndex = 16
        Me.btnOK.Text = "OK"
        '
        'btnAbbrechen
        '
        Me.btnAbbrechen.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnAbbrechen.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.btnAbbrechen.Location = New System.Drawing.Point(353, 605)
        Me.btnAbbrechen.Name = "btnAbbrechen"
        Me.btnAbbrechen.Size = New System.Drawing.Size(75, 24)
        Me.btnAbbrechen.TabIndex = 17
        Me.btnAbbrechen.Text = "Abbrechen"
        '
        'dlgOpen
        '
        Me.dlgOpen.DefaultExt = "MDB"
        Me.dlgOpen.Filter = "ACCESS DATABASE|*.mdb"
        Me.dlgOpen.Title = "Select LIM Database"
        '
        'clsGlazing
        '
        Me.Controls.Add(Me.grpPunkt)
        Me.Controls.Add(Me.btnAbbrechen)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnZuruck)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.grpProfile)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "clsGlazing"
        Me.Size = New System.Drawing.Size(838, 632)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.nmrInnen2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nmrLZR2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nmrInnen1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nmrLZR1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nmrAussen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpPunkt.ResumeLayout(False)
        CType(Me.picPunk, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.grpProfile.ResumeLayout(False)
        CType(Me.picProfile, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
