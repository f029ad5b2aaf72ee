<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class clsPowertools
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(clsPowertools))
        Me.ToolStripPowertools = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripButtonHelp = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton5 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripDimstyle = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButtonDims1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonDims2 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonDims3 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonDims4 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonDims5 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonDims6 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonDims7 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonDims8 = New System.Windows.Forms.ToolStripButton()
        Me.ImageListDimStyle = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLabel3 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripDimCmd = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButtonDimCmd1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonDimCmd2 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonDimCmd3 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonDimCmd4 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonDimCmd5 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonDimCmd6 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonDimCmd7 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonDimCmd8 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonDimCmd9 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonDimCmd10 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonDimCmd11 = New System.Windows.Forms.ToolStripButton()
        Me.ImageListDimCmdAc = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageListDimCmdZc = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLabel4 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripLayout = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButtonLa1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonLa2 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonLa3 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonLa4 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripComboBoxMsst = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripButtonLa5 = New System.Windows.Forms.ToolStripButton()
        Me.ImageListLock = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolStripPowertools.SuspendLayout()
        Me.ToolStripDimstyle.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.ToolStripDimCmd.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        Me.ToolStripLayout.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStripPowertools
        '
        Me.ToolStripPowertools.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripPowertools.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.ToolStripButtonHelp, Me.ToolStripButton1, Me.ToolStripButton4, Me.ToolStripButton5, Me.ToolStripButton3, Me.ToolStripSeparator1, Me.ToolStripLabel2})
        Me.ToolStripPowertools.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.ToolStripPowertools.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripPowertools.Name = "ToolStripPowertools"
        Me.ToolStripPowertools.Size = New System.Drawing.Size(258, 178)
        Me.ToolStripPowertools.TabIndex = 0
        Me.ToolStripPowertools.Text = "Caldatec Powertools"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Enabled = False
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(256, 15)
        Me.ToolStripLabel1.Text = "CALDATEC Powertools"
        Me.ToolStripLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripButtonHelp
        '
        Me.ToolStripButtonHelp.Image = My.Resources.Resources.Help_6522
        Me.ToolStripButtonHelp.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripButtonHelp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonHelp.Name = "ToolStripButtonHelp"
        Me.ToolStripButtonHelp.Size = New System.Drawing.Size(256, 20)
        Me.ToolStripButtonHelp.Text = "Hilfe"
        Me.ToolStripButtonHelp.ToolTipText = "Öffnete das Hilfe-Fenster"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(256, 20)
        Me.ToolStripButton1.Tag = "TELVOVAN_Objexplorer"
        Me.ToolStripButton1.Text = "Objektexplorer"
        Me.ToolStripButton1.ToolTipText = "Caldatec Objektexplorer für Gruppen und Blöcke"
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.Image = CType(resources.GetObject("ToolStripButton4.Image"), System.Drawing.Image)
        Me.ToolStripButton4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripButton4.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton4.Size = New System.Drawing.Size(256, 20)
        Me.ToolStripButton4.Tag = "TELVOVAN_Layers"
        Me.ToolStripButton4.Text = "Layersteuerung"
        Me.ToolStripButton4.ToolTipText = "Caldatec erweiterte Layersteuerung"
        '
        'ToolStripButton5
        '
        Me.ToolStripButton5.Image = CType(resources.GetObject("ToolStripButton5.Image"), System.Drawing.Image)
        Me.ToolStripButton5.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripButton5.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton5.Name = "ToolStripButton5"
        Me.ToolStripButton5.Size = New System.Drawing.Size(256, 20)
        Me.ToolStripButton5.Tag = "TELVOVAN_Layouts"
        Me.ToolStripButton5.Text = "Layoutmanager"
        Me.ToolStripButton5.ToolTipText = "Caldatec Layoutmanager"
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.Image = CType(resources.GetObject("ToolStripButton3.Image"), System.Drawing.Image)
        Me.ToolStripButton3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripButton3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.Size = New System.Drawing.Size(256, 20)
        Me.ToolStripButton3.Tag = "MBP_mview"
        Me.ToolStripButton3.Text = "Automansfen"
        Me.ToolStripButton3.ToolTipText = "Caldatec Modellansichtsfenster für Schnitte"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(256, 6)
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.Enabled = False
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New System.Drawing.Size(256, 15)
        Me.ToolStripLabel2.Text = "Bemaßungs-Stile"
        Me.ToolStripLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripDimstyle
        '
        Me.ToolStripDimstyle.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripDimstyle.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonDims1, Me.ToolStripButtonDims2, Me.ToolStripButtonDims3, Me.ToolStripButtonDims4, Me.ToolStripButtonDims5, Me.ToolStripButtonDims6, Me.ToolStripButtonDims7, Me.ToolStripButtonDims8})
        Me.ToolStripDimstyle.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.ToolStripDimstyle.Location = New System.Drawing.Point(0, 178)
        Me.ToolStripDimstyle.Name = "ToolStripDimstyle"
        Me.ToolStripDimstyle.Size = New System.Drawing.Size(258, 23)
        Me.ToolStripDimstyle.TabIndex = 1
        Me.ToolStripDimstyle.Text = "ToolStrip1"
        '
        'ToolStripButtonDims1
        '
        Me.ToolStripButtonDims1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonDims1.Image = CType(resources.GetObject("ToolStripButtonDims1.Image"), System.Drawing.Image)
        Me.ToolStripButtonDims1.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButtonDims1.Name = "ToolStripButtonDims1"
        Me.ToolStripButtonDims1.Size = New System.Drawing.Size(23, 20)
        Me.ToolStripButtonDims1.Tag = "TELVOVAN_PSDIMMAKE 1.0"
        Me.ToolStripButtonDims1.Text = "ToolStripButton2"
        Me.ToolStripButtonDims1.ToolTipText = "Bemaßungsstil 1:1"
        '
        'ToolStripButtonDims2
        '
        Me.ToolStripButtonDims2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonDims2.Image = CType(resources.GetObject("ToolStripButtonDims2.Image"), System.Drawing.Image)
        Me.ToolStripButtonDims2.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButtonDims2.Name = "ToolStripButtonDims2"
        Me.ToolStripButtonDims2.Size = New System.Drawing.Size(23, 20)
        Me.ToolStripButtonDims2.Tag = "TELVOVAN_PSDIMMAKE 0.5"
        Me.ToolStripButtonDims2.Text = "ToolStripButton2"
        Me.ToolStripButtonDims2.ToolTipText = "Bemaßungsstil 1:2"
        '
        'ToolStripButtonDims3
        '
        Me.ToolStripButtonDims3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonDims3.Image = CType(resources.GetObject("ToolStripButtonDims3.Image"), System.Drawing.Image)
        Me.ToolStripButtonDims3.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButtonDims3.Name = "ToolStripButtonDims3"
        Me.ToolStripButtonDims3.Size = New System.Drawing.Size(23, 20)
        Me.ToolStripButtonDims3.Tag = "TELVOVAN_PSDIMMAKE 0.2"
        Me.ToolStripButtonDims3.Text = "ToolStripButton2"
        Me.ToolStripButtonDims3.ToolTipText = "Bemaßungsstil 1:5"
        '
        'ToolStripButtonDims4
        '
        Me.ToolStripButtonDims4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonDims4.Image = CType(resources.GetObject("ToolStripButtonDims4.Image"), System.Drawing.Image)
        Me.ToolStripButtonDims4.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButtonDims4.Name = "ToolStripButtonDims4"
        Me.ToolStripButtonDims4.Size = New System.Drawing.Size(23, 20)
        Me.ToolStripButtonDims4.Tag = "TELVOVAN_PSDIMMAKE 0.1"
        Me.ToolStripButtonDims4.Text = "ToolStripButton2"
        Me.ToolStripButtonDims4.ToolTipText = "Bemaßungsstil 1:10"
        '
        'ToolStripButtonDims5
        '
        Me.ToolStripButtonDims5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonDims5.Image = CType(resources.GetObject("ToolStripButtonDims5.Image"), System.Drawing.Image)
        Me.ToolStripButtonDims5.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButtonDims5.Name = "ToolStripButtonDims5"
        Me.ToolStripButtonDims5.Size = New System.Drawing.Size(23, 20)
        Me.ToolStripButtonDims5.Tag = "TELVOVAN_PSDIMMAKE 0.05"
        Me.ToolStripButtonDims5.Text = "ToolStripButton2"
        Me.ToolStripButtonDims5.ToolTipText = "Bemaßungsstil 1:20"
        '
        'ToolStripButtonDims6
        '
        Me.ToolStripButtonDims6.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonDims6.Image = CType(resources.GetObject("ToolStripButtonDims6.Image"), System.Drawing.Image)
        Me.ToolStripButtonDims6.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButtonDims6.Name = "ToolStripButtonDims6"
        Me.ToolStripButtonDims6.Size = New System.Drawing.Size(23, 20)
        Me.ToolStripButtonDims6.Tag = "TELVOVAN_PSDIMMAKE 0.04"
        Me.ToolStripButtonDims6.Text = "ToolStripButton2"
        Me.ToolStripButtonDims6.ToolTipText = "Bemaßungsstil 1:25"
        '
        'ToolStripButtonDims7
        '
        Me.ToolStripButtonDims7.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonDims7.Image = CType(resources.GetObject("ToolStripButtonDims7.Image"), System.Drawing.Image)
        Me.ToolStripButtonDims7.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButtonDims7.Name = "ToolStripButtonDims7"
        Me.ToolStripButtonDims7.Size = New System.Drawing.Size(23, 20)
        Me.ToolStripButtonDims7.Tag = "TELVOVAN_PSDIMMAKE 0.02"
        Me.ToolStripButtonDims7.Text = "ToolStripButton2"
        Me.ToolStripButtonDims7.ToolTipText = "Bemaßungsstil 1:50"
        '
        'ToolStripButtonDims8
        '
        Me.ToolStripButtonDims8.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonDims8.Image = CType(resources.GetObject("ToolStripButtonDims8.Image"), System.Drawing.Image)
        Me.ToolStripButtonDims8.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButtonDims8.Name = "ToolStripButtonDims8"
        Me.ToolStripButtonDims8.Size = New System.Drawing.Size(23, 20)
        Me.ToolStripButtonDims8.Tag = "TELVOVAN_PSDIMMAKE 0.01"
        Me.ToolStripButtonDims8.Text = "ToolStripButton2"
        Me.ToolStripButtonDims8.ToolTipText = "Bemaßungsstil 1:100"
        '
        'ImageListDimStyle
        '
        Me.ImageListDimStyle.ImageStream = CType(resources.GetObject("ImageListDimStyle.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListDimStyle.TransparentColor = System.Drawing.Color.White
        Me.ImageListDimStyle.Images.SetKeyName(0, "bems001.bmp")
        Me.ImageListDimStyle.Images.SetKeyName(1, "bems002.bmp")
        Me.ImageListDimStyle.Images.SetKeyName(2, "bems005.bmp")
        Me.ImageListDimStyle.Images.SetKeyName(3, "bems010.bmp")
        Me.ImageListDimStyle.Images.SetKeyName(4, "bems020.bmp")
        Me.ImageListDimStyle.Images.SetKeyName(5, "bems025.bmp")
        Me.ImageListDimStyle.Images.SetKeyName(6, "bems050.bmp")
        Me.ImageListDimStyle.Images.SetKeyName(7, "bems100.bmp")
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator2, Me.ToolStripLabel3})
        Me.ToolStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 201)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(258, 26)
        Me.ToolStrip1.TabIndex = 2
        Me.ToolStrip1.Text = "Caldatec Powertools"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(256, 6)
        '
        'ToolStripLabel3
        '
        Me.ToolStripLabel3.Enabled = False
        Me.ToolStripLabel3.Name = "ToolStripLabel3"
        Me.ToolStripLabel3.Size = New System.Drawing.Size(256, 15)
        Me.ToolStripLabel3.Text = "Bemaßungs-Befehle"
        Me.ToolStripLabel3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripDimCmd
        '
        Me.ToolStripDimCmd.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripDimCmd.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonDimCmd1, Me.ToolStripButtonDimCmd2, Me.ToolStripButtonDimCmd3, Me.ToolStripButtonDimCmd4, Me.ToolStripButtonDimCmd5, Me.ToolStripButtonDimCmd6, Me.ToolStripButtonDimCmd7, Me.ToolStripButtonDimCmd8, Me.ToolStripButtonDimCmd9, Me.ToolStripButtonDimCmd10, Me.ToolStripButtonDimCmd11})
        Me.ToolStripDimCmd.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.ToolStripDimCmd.Location = New System.Drawing.Point(0, 227)
        Me.ToolStripDimCmd.Name = "ToolStripDimCmd"
        Me.ToolStripDimCmd.Size = New System.Drawing.Size(258, 23)
        Me.ToolStripDimCmd.TabIndex = 3
        Me.ToolStripDimCmd.Text = "Commands"
        '
        'ToolStripButtonDimCmd1
        '
        Me.ToolStripButtonDimCmd1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonDimCmd1.Image = CType(resources.GetObject("ToolStripButtonDimCmd1.Image"), System.Drawing.Image)
        Me.ToolStripButtonDimCmd1.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButtonDimCmd1.Name = "ToolStripButtonDimCmd1"
        Me.ToolStripButtonDimCmd1.Size = New System.Drawing.Size(23, 20)
        Me.ToolStripButtonDimCmd1.Tag = "b_lay _dimlinear"
        Me.ToolStripButtonDimCmd1.Text = "ToolStripButton2"
        Me.ToolStripButtonDimCmd1.ToolTipText = "Lineare Bemaßung"
        '
        'ToolStripButtonDimCmd2
        '
        Me.ToolStripButtonDimCmd2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonDimCmd2.Image = CType(resources.GetObject("ToolStripButtonDimCmd2.Image"), System.Drawing.Image)
        Me.ToolStripButtonDimCmd2.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButtonDimCmd2.Name = "ToolStripButtonDimCmd2"
        Me.ToolStripButtonDimCmd2.Size = New System.Drawing.Size(23, 20)
        Me.ToolStripButtonDimCmd2.Tag = "b_lay _dimaligned"
        Me.ToolStripButtonDimCmd2.Text = "ToolStripButton2"
        Me.ToolStripButtonDimCmd2.ToolTipText = "Ausgerichtete Bemaßung"
        '
        'ToolStripButtonDimCmd3
        '
        Me.ToolStripButtonDimCmd3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonDimCmd3.Image = CType(resources.GetObject("ToolStripButtonDimCmd3.Image"), System.Drawing.Image)
        Me.ToolStripButtonDimCmd3.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButtonDimCmd3.Name = "ToolStripButtonDimCmd3"
        Me.ToolStripButtonDimCmd3.Size = New System.Drawing.Size(23, 20)
        Me.ToolStripButtonDimCmd3.Tag = "b_lay _dimradius"
        Me.ToolStripButtonDimCmd3.Text = "ToolStripButton2"
        Me.ToolStripButtonDimCmd3.ToolTipText = "Radiusbemaßung"
        '
        'ToolStripButtonDimCmd4
        '
        Me.ToolStripButtonDimCmd4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonDimCmd4.Image = CType(resources.GetObject("ToolStripButtonDimCmd4.Image"), System.Drawing.Image)
        Me.ToolStripButtonDimCmd4.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButtonDimCmd4.Name = "ToolStripButtonDimCmd4"
        Me.ToolStripButtonDimCmd4.Size = New System.Drawing.Size(23, 20)
        Me.ToolStripButtonDimCmd4.Tag = "b_lay _dimjogged"
        Me.ToolStripButtonDimCmd4.Text = "ToolStripButton2"
        Me.ToolStripButtonDimCmd4.ToolTipText = "Verkürzte  Bemaßung"
        '
        'ToolStripButtonDimCmd5
        '
        Me.ToolStripButtonDimCmd5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonDimCmd5.Image = CType(resources.GetObject("ToolStripButtonDimCmd5.Image"), System.Drawing.Image)
        Me.ToolStripButtonDimCmd5.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButtonDimCmd5.Name = "ToolStripButtonDimCmd5"
        Me.ToolStripButtonDimCmd5.Size = New System.Drawing.Size(23, 20)
        Me.ToolStripButtonDimCmd5.Tag = "b_lay _dimdiameter"
        Me.ToolStripButtonDimCmd5.Text = "ToolStripButton2"
        Me.ToolStripButtonDimCmd5.ToolTipText = "Durchmesserbemaßung"
        '
        'ToolStripButtonDimCmd6
        '
        Me.ToolStripButtonDimCmd6.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonDimCmd6.Image = CType(resources.GetObject("ToolStripButtonDimCmd6.Image"), System.Drawing.Image)
        Me.ToolStripButtonDimCmd6.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButtonDimCmd6.Name = "ToolStripButtonDimCmd6"
        Me.ToolStripButtonDimCmd6.Size = New System.Drawing.Size(23, 20)
        Me.ToolStripButtonDimCmd6.Tag = "b_lay _dimangular"
        Me.ToolStripButtonDimCmd6.Text = "ToolStripButton2"
        Me.ToolStripButtonDimCmd6.ToolTipText = "Winkelbemaßung"
        '
        'ToolStripButtonDimCmd7
        '
        Me.ToolStripButtonDimCmd7.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonDimCmd7.Image = CType(resources.GetObject("ToolStripButtonDimCmd7.Image"), System.Drawing.Image)
        Me.ToolStripButtonDimCmd7.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButtonDimCmd7.Name = "ToolStripButtonDimCmd7"
        Me.ToolStripButtonDimCmd7.Size = New System.Drawing.Size(23, 20)
        Me.ToolStripButtonDimCmd7.Tag = "b_lay _dimarc"
        Me.ToolStripButtonDimCmd7.Text = "ToolStripButton2"
        Me.ToolStripButtonDimCmd7.ToolTipText = "Bogenbemaßung"
        '
        'ToolStripButtonDimCmd8
        '
        Me.ToolStripButtonDimCmd8.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonDimCmd8.Image = CType(resources.GetObject("ToolStripButtonDimCmd8.Image"), System.Drawing.Image)
        Me.ToolStripButtonDimCmd8.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButtonDimCmd8.Name = "ToolStripButtonDimCmd8"
        Me.ToolStripButtonDimCmd8.Size = New System.Drawing.Size(23, 20)
        Me.ToolStripButtonDimCmd8.Tag = "ml_lay _mleader"
        Me.ToolStripButtonDimCmd8.Text = "ToolStripButton2"
        Me.ToolStripButtonDimCmd8.ToolTipText = "Multi-Führungslinie"
        '
        'ToolStripButtonDimCmd9
        '
        Me.ToolStripButtonDimCmd9.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonDimCmd9.Image = CType(resources.GetObject("ToolStripButtonDimCmd9.Image"), System.Drawing.Image)
        Me.ToolStripButtonDimCmd9.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButtonDimCmd9.Name = "ToolStripButtonDimCmd9"
        Me.ToolStripButtonDimCmd9.Size = New System.Drawing.Size(23, 20)
        Me.ToolStripButtonDimCmd9.Tag = "b_lay _qdim"
        Me.ToolStripButtonDimCmd9.Text = "ToolStripButton2"
        Me.ToolStripButtonDimCmd9.ToolTipText = "Schnellbemaßung"
        '
        'ToolStripButtonDimCmd10
        '
        Me.ToolStripButtonDimCmd10.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonDimCmd10.Image = CType(resources.GetObject("ToolStripButtonDimCmd10.Image"), System.Drawing.Image)
        Me.ToolStripButtonDimCmd10.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButtonDimCmd10.Name = "ToolStripButtonDimCmd10"
        Me.ToolStripButtonDimCmd10.Size = New System.Drawing.Size(23, 20)
        Me.ToolStripButtonDimCmd10.Tag = "b_lay _dimcontinue"
        Me.ToolStripButtonDimCmd10.Text = "ToolStripButton2"
        Me.ToolStripButtonDimCmd10.ToolTipText = "Kettenbemaßung"
        '
        'ToolStripButtonDimCmd11
        '
        Me.ToolStripButtonDimCmd11.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonDimCmd11.Image = CType(resources.GetObject("ToolStripButtonDimCmd11.Image"), System.Drawing.Image)
        Me.ToolStripButtonDimCmd11.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButtonDimCmd11.Name = "ToolStripButtonDimCmd11"
        Me.ToolStripButtonDimCmd11.Size = New System.Drawing.Size(23, 20)
        Me.ToolStripButtonDimCmd11.Tag = "b_lay _dimbaseline"
        Me.ToolStripButtonDimCmd11.Text = "ToolStripButton2"
        Me.ToolStripButtonDimCmd11.ToolTipText = "Basislinienbemaßung"
        '
        'ImageListDimCmdAc
        '
        Me.ImageListDimCmdAc.ImageStream = CType(resources.GetObject("ImageListDimCmdAc.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListDimCmdAc.TransparentColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(243, Byte), Integer))
        Me.ImageListDimCmdAc.Images.SetKeyName(0, "AcDimBas16.bmp")
        Me.ImageListDimCmdAc.Images.SetKeyName(1, "AcDimCon16.bmp")
        Me.ImageListDimCmdAc.Images.SetKeyName(2, "AcDimArc16.bmp")
        Me.ImageListDimCmdAc.Images.SetKeyName(3, "AcDimAng16.bmp")
        Me.ImageListDimCmdAc.Images.SetKeyName(4, "AcDimDia16.bmp")
        Me.ImageListDimCmdAc.Images.SetKeyName(5, "AcDimJog16.bmp")
        Me.ImageListDimCmdAc.Images.SetKeyName(6, "AcDimRad16.bmp")
        Me.ImageListDimCmdAc.Images.SetKeyName(7, "AcDimLin16.bmp")
        Me.ImageListDimCmdAc.Images.SetKeyName(8, "AcDimali16.bmp")
        Me.ImageListDimCmdAc.Images.SetKeyName(9, "AcQdim16.bmp")
        Me.ImageListDimCmdAc.Images.SetKeyName(10, "AcMlCmd16.bmp")
        Me.ImageListDimCmdAc.Images.SetKeyName(11, "ico_Monitor16.bmp")
        Me.ImageListDimCmdAc.Images.SetKeyName(12, "Ico_Pan16.ico")
        Me.ImageListDimCmdAc.Images.SetKeyName(13, "ICO_Section.bmp")
        Me.ImageListDimCmdAc.Images.SetKeyName(14, "lou03.bmp")
        '
        'ImageListDimCmdZc
        '
        Me.ImageListDimCmdZc.ImageStream = CType(resources.GetObject("ImageListDimCmdZc.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListDimCmdZc.TransparentColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.ImageListDimCmdZc.Images.SetKeyName(0, "ZcDimBas16.bmp")
        Me.ImageListDimCmdZc.Images.SetKeyName(1, "ZcDimCon16.bmp")
        Me.ImageListDimCmdZc.Images.SetKeyName(2, "ZcDimArc16.bmp")
        Me.ImageListDimCmdZc.Images.SetKeyName(3, "ZcDimAng16.bmp")
        Me.ImageListDimCmdZc.Images.SetKeyName(4, "ZcDimDia16.bmp")
        Me.ImageListDimCmdZc.Images.SetKeyName(5, "ZcDimJog16.bmp")
        Me.ImageListDimCmdZc.Images.SetKeyName(6, "ZcDimRad16.bmp")
        Me.ImageListDimCmdZc.Images.SetKeyName(7, "ZcDimLin16.bmp")
        Me.ImageListDimCmdZc.Images.SetKeyName(8, "ZcDimali16.bmp")
        Me.ImageListDimCmdZc.Images.SetKeyName(9, "ZcQdim16.bmp")
        Me.ImageListDimCmdZc.Images.SetKeyName(10, "ZcMlCmd16.bmp")
        Me.ImageListDimCmdZc.Images.SetKeyName(11, "ico_Monitor16.bmp")
        Me.ImageListDimCmdZc.Images.SetKeyName(12, "Ico_Pan16.ico")
        Me.ImageListDimCmdZc.Images.SetKeyName(13, "ICO_Section.bmp")
        Me.ImageListDimCmdZc.Images.SetKeyName(14, "lou03.bmp")
        '
        'ToolStrip2
        '
        Me.ToolStrip2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator3, Me.ToolStripLabel4})
        Me.ToolStrip2.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.ToolStrip2.Location = New System.Drawing.Point(0, 250)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Size = New System.Drawing.Size(258, 26)
        Me.ToolStrip2.TabIndex = 4
        Me.ToolStrip2.Text = "Caldatec Powertools"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(256, 6)
        '
        'ToolStripLabel4
        '
        Me.ToolStripLabel4.Enabled = False
        Me.ToolStripLabel4.Name = "ToolStripLabel4"
        Me.ToolStripLabel4.Size = New System.Drawing.Size(256, 15)
        Me.ToolStripLabel4.Text = "Layout"
        Me.ToolStripLabel4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripLayout
        '
        Me.ToolStripLayout.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripLayout.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonLa1, Me.ToolStripButtonLa2, Me.ToolStripButtonLa3, Me.ToolStripButtonLa4, Me.ToolStripComboBoxMsst, Me.ToolStripButtonLa5})
        Me.ToolStripLayout.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.ToolStripLayout.Location = New System.Drawing.Point(0, 276)
        Me.ToolStripLayout.Name = "ToolStripLayout"
        Me.ToolStripLayout.Size = New System.Drawing.Size(258, 23)
        Me.ToolStripLayout.TabIndex = 5
        Me.ToolStripLayout.Text = "ToolStrip1"
        '
        'ToolStripButtonLa1
        '
        Me.ToolStripButtonLa1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonLa1.Image = CType(resources.GetObject("ToolStripButtonLa1.Image"), System.Drawing.Image)
        Me.ToolStripButtonLa1.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButtonLa1.Name = "ToolStripButtonLa1"
        Me.ToolStripButtonLa1.Size = New System.Drawing.Size(23, 20)
        Me.ToolStripButtonLa1.Tag = "telvovan_vpmake"
        Me.ToolStripButtonLa1.ToolTipText = "Einzelnes Ansichtsfenster"
        '
        'ToolStripButtonLa2
        '
        Me.ToolStripButtonLa2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonLa2.Image = CType(resources.GetObject("ToolStripButtonLa2.Image"), System.Drawing.Image)
        Me.ToolStripButtonLa2.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButtonLa2.Name = "ToolStripButtonLa2"
        Me.ToolStripButtonLa2.Size = New System.Drawing.Size(23, 20)
        Me.ToolStripButtonLa2.Tag = "'_-pan"
        Me.ToolStripButtonLa2.ToolTipText = "Pan Linear"
        '
        'ToolStripButtonLa3
        '
        Me.ToolStripButtonLa3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonLa3.Image = CType(resources.GetObject("ToolStripButtonLa3.Image"), System.Drawing.Image)
        Me.ToolStripButtonLa3.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButtonLa3.Name = "ToolStripButtonLa3"
        Me.ToolStripButtonLa3.Size = New System.Drawing.Size(23, 20)
        Me.ToolStripButtonLa3.Tag = "_regenall"
        Me.ToolStripButtonLa3.ToolTipText = "Alles Regenerieren"
        '
        'ToolStripButtonLa4
        '
        Me.ToolStripButtonLa4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonLa4.Image = CType(resources.GetObject("ToolStripButtonLa4.Image"), System.Drawing.Image)
        Me.ToolStripButtonLa4.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButtonLa4.Name = "ToolStripButtonLa4"
        Me.ToolStripButtonLa4.Size = New System.Drawing.Size(23, 20)
        Me.ToolStripButtonLa4.Tag = "_-insert schnittlinie.dwg "
        Me.ToolStripButtonLa4.ToolTipText = "Schnittlinie Abdeckung einfügen"
        '
        'ToolStripComboBoxMsst
        '
        Me.ToolStripComboBoxMsst.Enabled = False
        Me.ToolStripComboBoxMsst.Name = "ToolStripComboBoxMsst"
        Me.ToolStripComboBoxMsst.Size = New System.Drawing.Size(80, 23)
        Me.ToolStripComboBoxMsst.ToolTipText = "Ansichstfenstermaßstab"
        '
        'ToolStripButtonLa5
        '
        Me.ToolStripButtonLa5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonLa5.Enabled = False
        Me.ToolStripButtonLa5.Image = CType(resources.GetObject("ToolStripButtonLa5.Image"), System.Drawing.Image)
        Me.ToolStripButtonLa5.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonLa5.Name = "ToolStripButtonLa5"
        Me.ToolStripButtonLa5.Size = New System.Drawing.Size(23, 20)
        Me.ToolStripButtonLa5.ToolTipText = "Markierte oder aktives Ansichtsfenster Sperren/Entsperren"
        '
        'ImageListLock
        '
        Me.ImageListLock.ImageStream = CType(resources.GetObject("ImageListLock.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListLock.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListLock.Images.SetKeyName(0, "lockLight.png")
        Me.ImageListLock.Images.SetKeyName(1, "unlock.png")
        Me.ImageListLock.Images.SetKeyName(2, "lock3.png")
        Me.ImageListLock.Images.SetKeyName(3, "unlockLight.png")
        '
        'clsPowertools
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ToolStripLayout)
        Me.Controls.Add(Me.ToolStrip2)
        Me.Controls.Add(Me.ToolStripDimCmd)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.ToolStripDimstyle)
        Me.Controls.Add(Me.ToolStripPowertools)
        Me.Name = "clsPowertools"
        Me.Size = New System.Drawing.Size(258, 399)
        Me.ToolStripPowertools.ResumeLayout(False)
        Me.ToolStripPowertools.PerformLayout()
        Me.ToolStripDimstyle.ResumeLayout(False)
        Me.ToolStripDimstyle.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ToolStripDimCmd.ResumeLayout(False)
        Me.ToolStripDimCmd.PerformLayout()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.ToolStripLayout.ResumeLayout(False)
        Me.ToolStripLayout.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStripPowertools As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton5 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripDimstyle As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonDims1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ImageListDimStyle As System.Windows.Forms.ImageList
    Friend WithEvents ToolStripButtonDims2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonDims3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonDims4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonDims5 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonDims6 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonDims7 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonDims8 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripLabel3 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripDimCmd As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonDimCmd1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonDimCmd2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonDimCmd3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonDimCmd4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonDimCmd5 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonDimCmd6 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonDimCmd7 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonDimCmd8 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ImageListDimCmdAc As System.Windows.Forms.ImageList
    Friend WithEvents ImageListDimCmdZc As System.Windows.Forms.ImageList
    Friend WithEvents ToolStripButtonDimCmd9 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonDimCmd10 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonDimCmd11 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripLabel4 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripLayout As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonLa1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonLa2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonLa3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonLa4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripComboBoxMsst As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripButtonLa5 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ImageListLock As System.Windows.Forms.ImageList
    Friend WithEvents ToolStripButtonHelp As System.Windows.Forms.ToolStripButton

End Class
