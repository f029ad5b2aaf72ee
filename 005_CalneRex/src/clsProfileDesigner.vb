Option Explicit On

Imports Microsoft.Win32
Imports System.Runtime.InteropServices.Marshal
Imports System.Data.OleDb
Imports System.Windows
Imports TELVOVAN = TELVOVAN_Lib.My.Resources
Imports hbs = ZwSoft.ZwCAD.Runtime.Extensions
Imports hb = ZwSoft.ZwCAD.ApplicationServices.Application
Imports ch = ZwSoft.ZwCAD.DatabaseServices
Imports hcg = ZwSoft.ZwCAD.Geometry
Imports hed = ZwSoft.ZwCAD.EditorInput
Imports hcol = ZwSoft.ZwCAD.Colors

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class clsProfileDesigner
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base class is disposed, and its window handle released, even
        ' if disposing a component throws.
        Try
            ' disposing is False when called from the finalizer. Other managed objects may already
            ' be finalized then, so the component container is only disposed on an explicit
            ' Dispose call.
            If disposing AndAlso components IsNot Nothing Then
                ' Disposes everything created with Me.components in InitializeComponent:
                ' ImageList1, ImageListIcons, ImageListTreeview, ContextMenuStrip1 and
                ' ContextMenuStrip2. Child controls are not in this container; the base call below
                ' disposes them through the control tree.
                components.Dispose()
            End If
        Finally
            ' Runs for both values of disposing. On an explicit Dispose, the base class also
            ' disposes the controls in Me.Controls (ToolStripContainer1 and StatusStrip1) and,
            ' through them, every nested control.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(clsProfileDesigner))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageListIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageListTreeview = New System.Windows.Forms.ImageList(Me.components)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ZuFavoritenHinzufügenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.BearbeitenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LöschenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripContainer1 = New System.Windows.Forms.ToolStripContainer()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton5 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton6 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton7 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton8 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton9 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton10 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton25 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton26 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton27 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton28 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton29 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton30 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton11 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton12 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton13 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton14 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton15 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton16 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton17 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton18 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton19 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton20 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton31 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton32 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStrip3 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton21 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton22 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton23 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton24 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton33 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton34 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton35 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton36 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton37 = New System.Windows.Forms.ToolStripButton()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainerTreeView = New System.Windows.Forms.SplitContainer()
        Me.TreeViewFunctions = New System.Windows.Forms.TreeView()
        Me.SplitContainerTv2 = New System.Windows.Forms.SplitContainer()
        Me.ListViewFavorites = New System.Windows.Forms.ListView()
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader()
        Me.TreeViewProfile = New System.Windows.Forms.TreeView()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.ButtonExpand = New System.Windows.Forms.Button()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.picDWG = New System.Windows.Forms.PictureBox()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.ListViewParameters = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.btnGetPoint2 = New System.Windows.Forms.Button()
        Me.LabelSelect = New System.Windows.Forms.Label()
        Me.ButtonDraw = New System.Windows.Forms.Button()
        Me.GroupBoxSettings = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBoxDist1 = New System.Windows.Forms.TextBox()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBoxDim = New System.Windows.Forms.TextBox()
        Me.CheckBox90 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDyn = New System.Windows.Forms.CheckBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.lblTitle = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblTitel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblSubCategoryID = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblDrawingName = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripDropDownButton1 = New System.Windows.Forms.ToolStripDropDownButton()
        Me.VorschauAnzeigenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FavoritenAnzeigenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DetailbereichAnzeigenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WerkzeugkästenAnzeigenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.ContextMenuStrip2.SuspendLayout()
        Me.ToolStripContainer1.ContentPanel.SuspendLayout()
        Me.ToolStripContainer1.TopToolStripPanel.SuspendLayout()
        Me.ToolStripContainer1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        Me.ToolStrip3.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainerTreeView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerTreeView.Panel1.SuspendLayout()
        Me.SplitContainerTreeView.Panel2.SuspendLayout()
        Me.SplitContainerTreeView.SuspendLayout()
        CType(Me.SplitContainerTv2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerTv2.Panel1.SuspendLayout()
        Me.SplitContainerTv2.Panel2.SuspendLayout()
        Me.SplitContainerTv2.SuspendLayout()
        Me.Panel6.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.picDWG, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel5.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBoxSettings.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'ImageListIcons
        '
        Me.ImageListIcons.ImageStream = CType(resources.GetObject("ImageListIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListIcons.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListIcons.Images.SetKeyName(0, "FillRight.bmp")
        Me.ImageListIcons.Images.SetKeyName(1, "FillUpYside.bmp")
        '
        'ImageListTreeview
        '
        Me.ImageListTreeview.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageListTreeview.ImageSize = New System.Drawing.Size(32, 32)
        Me.ImageListTreeview.TransparentColor = System.Drawing.Color.Transparent
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ZuFavoritenHinzufügenToolStripMenuItem})
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(196, 26)
        '
        'ZuFavoritenHinzufügenToolStripMenuItem
        '
        Me.ZuFavoritenHinzufügenToolStripMenuItem.Size = New System.Drawing.Size(195, 22)
        Me.ZuFavoritenHinzufügenToolStripMenuItem.Text = "Zu Favoriten hinzufügen"
        Me.ZuFavoritenHinzufügenToolStripMenuItem.Name = "ZuFavoritenHinzufügenToolStripMenuItem"
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BearbeitenToolStripMenuItem, Me.LöschenToolStripMenuItem})
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(131, 48)
        '
        'BearbeitenToolStripMenuItem
        '
        Me.BearbeitenToolStripMenuItem.Size = New System.Drawing.Size(130, 22)
        Me.BearbeitenToolStripMenuItem.Text = "Bearbeiten"
        Me.BearbeitenToolStripMenuItem.Name = "BearbeitenToolStripMenuItem"
        '
        'LöschenToolStripMenuItem
        '
        Me.LöschenToolStripMenuItem.Size = New System.Drawing.Size(130, 22)
        Me.LöschenToolStripMenuItem.Text = "Löschen"
        Me.LöschenToolStripMenuItem.Name = "LöschenToolStripMenuItem"
        '
        'ToolStripContainer1
        '
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.SplitContainer1)
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.ToolStrip1)
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.ToolStrip2)
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.ToolStrip3)
        Me.ToolStripContainer1.ContentPanel.Size = New System.Drawing.Size(350, 503)
        Me.ToolStripContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripContainer1.Size = New System.Drawing.Size(350, 578)
        Me.ToolStripContainer1.Name = "ToolStripContainer1"
        Me.ToolStripContainer1.TabIndex = 0
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton1, Me.ToolStripButton2, Me.ToolStripButton3, Me.ToolStripButton4, Me.ToolStripButton5, Me.ToolStripButton6, Me.ToolStripButton7, Me.ToolStripButton8, Me.ToolStripButton9, Me.ToolStripButton10, Me.ToolStripButton25, Me.ToolStripButton26, Me.ToolStripButton27, Me.ToolStripButton28, Me.ToolStripButton29, Me.ToolStripButton30})
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.Location = New System.Drawing.Point(3, 0)
        Me.ToolStrip1.Size = New System.Drawing.Size(340, 25)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.TabIndex = 0
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton1.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripButton1.Text = "1090"
        Me.ToolStripButton1.Name = "ToolStripButton1"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton2.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripButton2.Text = "1091"
        Me.ToolStripButton2.Name = "ToolStripButton2"
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton3.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripButton3.Text = "1092"
        Me.ToolStripButton3.Name = "ToolStripButton3"
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton4.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripButton4.Text = "1084"
        Me.ToolStripButton4.Name = "ToolStripButton4"
        '
        'ToolStripButton5
        '
        Me.ToolStripButton5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton5.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripButton5.Text = "1204"
        Me.ToolStripButton5.Name = "ToolStripButton5"
        '
        'ToolStripButton6
        '
        Me.ToolStripButton6.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton6.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripButton6.Text = "1089"
        Me.ToolStripButton6.Name = "ToolStripButton6"
        '
        'ToolStripButton7
        '
        Me.ToolStripButton7.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton7.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripButton7.Text = "1088"
        Me.ToolStripButton7.Name = "ToolStripButton7"
        '
        'ToolStripButton8
        '
        Me.ToolStripButton8.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton8.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripButton8.Text = "1110"
        Me.ToolStripButton8.Name = "ToolStripButton8"
        '
        'ToolStripButton9
        '
        Me.ToolStripButton9.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton9.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripButton9.Text = "1107"
        Me.ToolStripButton9.Name = "ToolStripButton9"
        '
        'ToolStripButton10
        '
        Me.ToolStripButton10.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton10.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripButton10.Text = "1127"
        Me.ToolStripButton10.Name = "ToolStripButton10"
        '
        'ToolStripButton25
        '
        Me.ToolStripButton25.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton25.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripButton25.Text = "1101"
        Me.ToolStripButton25.Name = "ToolStripButton25"
        '
        'ToolStripButton26
        '
        Me.ToolStripButton26.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton26.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripButton26.Text = "1095"
        Me.ToolStripButton26.Name = "ToolStripButton26"
        '
        'ToolStripButton27
        '
        Me.ToolStripButton27.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton27.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripButton27.Text = "1115"
        Me.ToolStripButton27.Name = "ToolStripButton27"
        '
        'ToolStripButton28
        '
        Me.ToolStripButton28.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton28.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripButton28.Text = "1119"
        Me.ToolStripButton28.Name = "ToolStripButton28"
        '
        'ToolStripButton29
        '
        Me.ToolStripButton29.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton29.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripButton29.Text = "1104"
        Me.ToolStripButton29.Name = "ToolStripButton29"
        '
        'ToolStripButton30
        '
        Me.ToolStripButton30.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton30.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripButton30.Text = "1103"
        Me.ToolStripButton30.Name = "ToolStripButton30"
        '
        'ToolStrip2
        '
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton11, Me.ToolStripButton12, Me.ToolStripButton13, Me.ToolStripButton14, Me.ToolStripButton15, Me.ToolStripButton16, Me.ToolStripButton17, Me.ToolStripButton18, Me.ToolStripButton19, Me.ToolStripButton20, Me.ToolStripButton31, Me.ToolStripButton32})
        Me.ToolStrip2.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip2.Location = New System.Drawing.Point(3, 25)
        Me.ToolStrip2.Size = New System.Drawing.Size(340, 25)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.TabIndex = 1
        '
        'ToolStripButton11
        '
        Me.ToolStripButton11.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton11.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripButton11.Text = "1154"
        Me.ToolStripButton11.Name = "ToolStripButton11"
        '
        'ToolStripButton12
        '
        Me.ToolStripButton12.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton12.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripButton12.Text = "1152"
        Me.ToolStripButton12.Name = "ToolStripButton12"
        '
        'ToolStripButton13
        '
        Me.ToolStripButton13.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton13.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripButton13.Text = "1188"
        Me.ToolStripButton13.Name = "ToolStripButton13"
        '
        'ToolStripButton14
        '
        Me.ToolStripButton14.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton14.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripButton14.Text = "1145"
        Me.ToolStripButton14.Name = "ToolStripButton14"
        '
        'ToolStripButton15
        '
        Me.ToolStripButton15.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton15.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripButton15.Text = "1167"
        Me.ToolStripButton15.Name = "ToolStripButton15"
        '
        'ToolStripButton16
        '
        Me.ToolStripButton16.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton16.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripButton16.Text = "1165"
        Me.ToolStripButton16.Name = "ToolStripButton16"
        '
        'ToolStripButton17
        '
        Me.ToolStripButton17.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton17.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripButton17.Text = "1151"
        Me.ToolStripButton17.Name = "ToolStripButton17"
        '
        'ToolStripButton18
        '
        Me.ToolStripButton18.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton18.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripButton18.Text = "1150"
        Me.ToolStripButton18.Name = "ToolStripButton18"
        '
        'ToolStripButton19
        '
        Me.ToolStripButton19.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton19.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripButton19.Text = "1161"
        Me.ToolStripButton19.Name = "ToolStripButton19"
        '
        'ToolStripButton20
        '
        Me.ToolStripButton20.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton20.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripButton20.Text = "1155"
        Me.ToolStripButton20.Name = "ToolStripButton20"
        '
        'ToolStripButton31
        '
        Me.ToolStripButton31.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton31.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripButton31.Text = "1450"
        Me.ToolStripButton31.Name = "ToolStripButton31"
        '
        'ToolStripButton32
        '
        Me.ToolStripButton32.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton32.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripButton32.Text = "1146"
        Me.ToolStripButton32.Name = "ToolStripButton32"
        '
        'ToolStrip3
        '
        Me.ToolStrip3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton21, Me.ToolStripButton22, Me.ToolStripButton23, Me.ToolStripButton24, Me.ToolStripButton33, Me.ToolStripButton34, Me.ToolStripButton35, Me.ToolStripButton36, Me.ToolStripButton37})
        Me.ToolStrip3.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip3.Location = New System.Drawing.Point(3, 50)
        Me.ToolStrip3.Size = New System.Drawing.Size(340, 25)
        Me.ToolStrip3.Name = "ToolStrip3"
        Me.ToolStrip3.TabIndex = 2
        '
        'ToolStripButton21
        '
        Me.ToolStripButton21.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton21.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripButton21.Text = "1678"
        Me.ToolStripButton21.Name = "ToolStripButton21"
        '
        'ToolStripButton22
        '
        Me.ToolStripButton22.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton22.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripButton22.Text = "1674"
        Me.ToolStripButton22.Name = "ToolStripButton22"
        '
        'ToolStripButton23
        '
        Me.ToolStripButton23.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton23.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripButton23.Text = "1676"
        Me.ToolStripButton23.Name = "ToolStripButton23"
        '
        'ToolStripButton24
        '
        Me.ToolStripButton24.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton24.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripButton24.Text = "1672"
        Me.ToolStripButton24.Name = "ToolStripButton24"
        '
        'ToolStripButton33
        '
        Me.ToolStripButton33.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton33.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripButton33.Text = "1677"
        Me.ToolStripButton33.Name = "ToolStripButton33"
        '
        'ToolStripButton34
        '
        Me.ToolStripButton34.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton34.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripButton34.Text = "1671"
        Me.ToolStripButton34.Name = "ToolStripButton34"
        '
        'ToolStripButton35
        '
        Me.ToolStripButton35.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton35.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripButton35.Text = "1679"
        Me.ToolStripButton35.Name = "ToolStripButton35"
        '
        'ToolStripButton36
        '
        Me.ToolStripButton36.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton36.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripButton36.Text = "1704"
        Me.ToolStripButton36.Name = "ToolStripButton36"
        '
        'ToolStripButton37
        '
        Me.ToolStripButton37.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton37.Size = New System.Drawing.Size(35, 22)
        Me.ToolStripButton37.Text = "1675"
        Me.ToolStripButton37.Name = "ToolStripButton37"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.SplitContainerTreeView)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel6)
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.SplitContainer1.Size = New System.Drawing.Size(350, 503)
        Me.SplitContainer1.SplitterDistance = 280
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.TabIndex = 0
        '
        'SplitContainerTreeView
        '
        Me.SplitContainerTreeView.Panel2.Controls.Add(Me.SplitContainerTv2)
        Me.SplitContainerTreeView.Panel2.Controls.Add(Me.TreeViewFunctions)
        Me.SplitContainerTreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerTreeView.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainerTreeView.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.SplitContainerTreeView.Size = New System.Drawing.Size(350, 250)
        Me.SplitContainerTreeView.SplitterDistance = 70
        Me.SplitContainerTreeView.Name = "SplitContainerTreeView"
        Me.SplitContainerTreeView.TabIndex = 0
        '
        'TreeViewFunctions
        '
        Me.TreeViewFunctions.Dock = System.Windows.Forms.DockStyle.Top
        Me.TreeViewFunctions.HideSelection = False
        Me.TreeViewFunctions.Location = New System.Drawing.Point(0, 0)
        Me.TreeViewFunctions.Size = New System.Drawing.Size(350, 80)
        Me.TreeViewFunctions.Name = "TreeViewFunctions"
        Me.TreeViewFunctions.TabIndex = 0
        '
        'SplitContainerTv2
        '
        Me.SplitContainerTv2.Panel1.Controls.Add(Me.ListViewFavorites)
        Me.SplitContainerTv2.Panel2.Controls.Add(Me.TreeViewProfile)
        Me.SplitContainerTv2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerTv2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainerTv2.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.SplitContainerTv2.Size = New System.Drawing.Size(350, 176)
        Me.SplitContainerTv2.SplitterDistance = 60
        Me.SplitContainerTv2.Name = "SplitContainerTv2"
        Me.SplitContainerTv2.TabIndex = 0
        '
        'ListViewFavorites
        '
        Me.ListViewFavorites.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3, Me.ColumnHeader4})
        Me.ListViewFavorites.ContextMenuStrip = Me.ContextMenuStrip2
        Me.ListViewFavorites.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListViewFavorites.FullRowSelect = True
        Me.ListViewFavorites.HideSelection = False
        Me.ListViewFavorites.Location = New System.Drawing.Point(0, 0)
        Me.ListViewFavorites.Size = New System.Drawing.Size(350, 60)
        Me.ListViewFavorites.UseCompatibleStateImageBehavior = False
        Me.ListViewFavorites.View = System.Windows.Forms.View.Details
        Me.ListViewFavorites.Name = "ListViewFavorites"
        Me.ListViewFavorites.TabIndex = 0
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Favoriten"
        Me.ColumnHeader3.Width = 300
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "ID"
        Me.ColumnHeader4.Width = 0
        '
        'TreeViewProfile
        '
        Me.TreeViewProfile.ContextMenuStrip = Me.ContextMenuStrip1
        Me.TreeViewProfile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeViewProfile.DrawMode = System.Windows.Forms.TreeViewDrawMode.OwnerDrawText
        Me.TreeViewProfile.HideSelection = False
        Me.TreeViewProfile.Location = New System.Drawing.Point(0, 0)
        Me.TreeViewProfile.Size = New System.Drawing.Size(350, 112)
        Me.TreeViewProfile.Name = "TreeViewProfile"
        Me.TreeViewProfile.TabIndex = 0
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.Label1)
        Me.Panel6.Controls.Add(Me.Button2)
        Me.Panel6.Controls.Add(Me.Button3)
        Me.Panel6.Controls.Add(Me.Button4)
        Me.Panel6.Controls.Add(Me.ButtonExpand)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel6.Location = New System.Drawing.Point(0, 250)
        Me.Panel6.Size = New System.Drawing.Size(350, 30)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 9)
        Me.Label1.Size = New System.Drawing.Size(33, 13)
        Me.Label1.Text = "Profil:"
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 0
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(44, 3)
        Me.Button2.Size = New System.Drawing.Size(72, 24)
        Me.Button2.Text = "Einfügen"
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button2.Name = "Button2"
        Me.Button2.TabIndex = 1
        '
        'Button3
        '
        Me.Button3.Enabled = False
        Me.Button3.Location = New System.Drawing.Point(120, 3)
        Me.Button3.Size = New System.Drawing.Size(72, 24)
        Me.Button3.Text = "Zeichnen"
        Me.Button3.UseVisualStyleBackColor = True
        Me.Button3.Name = "Button3"
        Me.Button3.TabIndex = 2
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(196, 3)
        Me.Button4.Size = New System.Drawing.Size(72, 24)
        Me.Button4.Text = "Wählen"
        Me.Button4.UseVisualStyleBackColor = True
        Me.Button4.Name = "Button4"
        Me.Button4.TabIndex = 3
        '
        'ButtonExpand
        '
        Me.ButtonExpand.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonExpand.Location = New System.Drawing.Point(280, 3)
        Me.ButtonExpand.Size = New System.Drawing.Size(66, 24)
        Me.ButtonExpand.Text = "Details"
        Me.ButtonExpand.UseVisualStyleBackColor = True
        Me.ButtonExpand.Name = "ButtonExpand"
        Me.ButtonExpand.TabIndex = 4
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.picDWG)
        Me.SplitContainer2.Panel1.Controls.Add(Me.Panel5)
        Me.SplitContainer2.Panel2.Controls.Add(Me.TabControl1)
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.SplitContainer2.Size = New System.Drawing.Size(350, 219)
        Me.SplitContainer2.SplitterDistance = 90
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.TabIndex = 0
        '
        'picDWG
        '
        Me.picDWG.BackColor = System.Drawing.Color.Black
        Me.picDWG.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picDWG.Location = New System.Drawing.Point(0, 0)
        Me.picDWG.Size = New System.Drawing.Size(314, 90)
        Me.picDWG.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picDWG.TabStop = False
        Me.picDWG.Name = "picDWG"
        Me.picDWG.TabIndex = 0
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.CheckBox2)
        Me.Panel5.Controls.Add(Me.CheckBox3)
        Me.Panel5.Controls.Add(Me.CheckBox1)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel5.Location = New System.Drawing.Point(314, 0)
        Me.Panel5.Size = New System.Drawing.Size(36, 90)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.TabIndex = 1
        '
        'CheckBox2
        '
        Me.CheckBox2.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox2.ImageIndex = 0
        Me.CheckBox2.ImageList = Me.ImageListIcons
        Me.CheckBox2.Location = New System.Drawing.Point(3, 3)
        Me.CheckBox2.Size = New System.Drawing.Size(30, 26)
        Me.CheckBox2.UseVisualStyleBackColor = True
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.TabIndex = 0
        '
        'CheckBox3
        '
        Me.CheckBox3.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox3.ImageIndex = 1
        Me.CheckBox3.ImageList = Me.ImageListIcons
        Me.CheckBox3.Location = New System.Drawing.Point(3, 31)
        Me.CheckBox3.Size = New System.Drawing.Size(30, 26)
        Me.CheckBox3.UseVisualStyleBackColor = True
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.TabIndex = 1
        '
        'CheckBox1
        '
        Me.CheckBox1.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox1.Location = New System.Drawing.Point(3, 59)
        Me.CheckBox1.Size = New System.Drawing.Size(30, 26)
        Me.CheckBox1.Text = "90°"
        Me.CheckBox1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox1.UseVisualStyleBackColor = True
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.TabIndex = 2
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(350, 125)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.ListViewParameters)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Size = New System.Drawing.Size(342, 99)
        Me.TabPage1.Text = "Parameter"
        Me.TabPage1.UseVisualStyleBackColor = True
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.TabIndex = 0
        '
        'ListViewParameters
        '
        Me.ListViewParameters.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.ListViewParameters.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListViewParameters.FullRowSelect = True
        Me.ListViewParameters.GridLines = True
        Me.ListViewParameters.Location = New System.Drawing.Point(0, 0)
        Me.ListViewParameters.Size = New System.Drawing.Size(342, 99)
        Me.ListViewParameters.UseCompatibleStateImageBehavior = False
        Me.ListViewParameters.View = System.Windows.Forms.View.Details
        Me.ListViewParameters.Name = "ListViewParameters"
        Me.ListViewParameters.TabIndex = 0
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Parameter"
        Me.ColumnHeader1.Width = 120
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Wert"
        Me.ColumnHeader2.Width = 200
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.btnGetPoint2)
        Me.TabPage2.Controls.Add(Me.LabelSelect)
        Me.TabPage2.Controls.Add(Me.ButtonDraw)
        Me.TabPage2.Controls.Add(Me.GroupBoxSettings)
        Me.TabPage2.AutoScroll = True
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Size = New System.Drawing.Size(342, 99)
        Me.TabPage2.Text = "Füllen"
        Me.TabPage2.UseVisualStyleBackColor = True
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.TabIndex = 1
        '
        'btnGetPoint2
        '
        Me.btnGetPoint2.Location = New System.Drawing.Point(6, 6)
        Me.btnGetPoint2.Size = New System.Drawing.Size(26, 23)
        Me.btnGetPoint2.Text = "+"
        Me.btnGetPoint2.UseVisualStyleBackColor = True
        Me.btnGetPoint2.Name = "btnGetPoint2"
        Me.btnGetPoint2.TabIndex = 0
        '
        'LabelSelect
        '
        Me.LabelSelect.AutoSize = True
        Me.LabelSelect.Location = New System.Drawing.Point(36, 11)
        Me.LabelSelect.Size = New System.Drawing.Size(98, 13)
        Me.LabelSelect.Text = "Umgrenzung wählen"
        Me.LabelSelect.Name = "LabelSelect"
        Me.LabelSelect.TabIndex = 1
        '
        'ButtonDraw
        '
        Me.ButtonDraw.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonDraw.Enabled = False
        Me.ButtonDraw.Location = New System.Drawing.Point(258, 6)
        Me.ButtonDraw.Size = New System.Drawing.Size(78, 23)
        Me.ButtonDraw.Text = "Zeichnen"
        Me.ButtonDraw.UseVisualStyleBackColor = True
        Me.ButtonDraw.Name = "ButtonDraw"
        Me.ButtonDraw.TabIndex = 2
        '
        'GroupBoxSettings
        '
        Me.GroupBoxSettings.Controls.Add(Me.Label2)
        Me.GroupBoxSettings.Controls.Add(Me.TextBoxDist1)
        Me.GroupBoxSettings.Controls.Add(Me.ComboBox1)
        Me.GroupBoxSettings.Controls.Add(Me.Label3)
        Me.GroupBoxSettings.Controls.Add(Me.TextBoxDim)
        Me.GroupBoxSettings.Controls.Add(Me.CheckBox90)
        Me.GroupBoxSettings.Controls.Add(Me.CheckBoxDyn)
        Me.GroupBoxSettings.Enabled = False
        Me.GroupBoxSettings.Location = New System.Drawing.Point(6, 34)
        Me.GroupBoxSettings.Size = New System.Drawing.Size(330, 100)
        Me.GroupBoxSettings.TabStop = False
        Me.GroupBoxSettings.Text = "Einstellungen"
        Me.GroupBoxSettings.Name = "GroupBoxSettings"
        Me.GroupBoxSettings.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 22)
        Me.Label2.Size = New System.Drawing.Size(46, 13)
        Me.Label2.Text = "Abstand:"
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 0
        '
        'TextBoxDist1
        '
        Me.TextBoxDist1.Location = New System.Drawing.Point(74, 19)
        Me.TextBoxDist1.Size = New System.Drawing.Size(60, 20)
        Me.TextBoxDist1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxDist1.Name = "TextBoxDist1"
        Me.TextBoxDist1.TabIndex = 1
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(140, 19)
        Me.ComboBox1.Size = New System.Drawing.Size(184, 21)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 49)
        Me.Label3.Size = New System.Drawing.Size(62, 13)
        Me.Label3.Text = "Aufteilung:"
        Me.Label3.Name = "Label3"
        Me.Label3.TabIndex = 3
        '
        'TextBoxDim
        '
        Me.TextBoxDim.Location = New System.Drawing.Point(74, 46)
        Me.TextBoxDim.ReadOnly = True
        Me.TextBoxDim.Size = New System.Drawing.Size(250, 20)
        Me.TextBoxDim.Name = "TextBoxDim"
        Me.TextBoxDim.TabIndex = 4
        '
        'CheckBox90
        '
        Me.CheckBox90.AutoSize = True
        Me.CheckBox90.Location = New System.Drawing.Point(9, 74)
        Me.CheckBox90.Size = New System.Drawing.Size(75, 17)
        Me.CheckBox90.Text = "90° drehen"
        Me.CheckBox90.UseVisualStyleBackColor = True
        Me.CheckBox90.Name = "CheckBox90"
        Me.CheckBox90.TabIndex = 5
        '
        'CheckBoxDyn
        '
        Me.CheckBoxDyn.AutoSize = True
        Me.CheckBoxDyn.Location = New System.Drawing.Point(140, 74)
        Me.CheckBoxDyn.Size = New System.Drawing.Size(80, 17)
        Me.CheckBoxDyn.Text = "Dynamisch"
        Me.CheckBoxDyn.UseVisualStyleBackColor = True
        Me.CheckBoxDyn.Name = "CheckBoxDyn"
        Me.CheckBoxDyn.TabIndex = 6
        '
        'TabPage3
        '
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Size = New System.Drawing.Size(342, 99)
        Me.TabPage3.Text = "Funktion"
        Me.TabPage3.UseVisualStyleBackColor = True
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.TabIndex = 2
        '
        'TabPage4
        '
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Size = New System.Drawing.Size(342, 99)
        Me.TabPage4.Text = "Optionen"
        Me.TabPage4.UseVisualStyleBackColor = True
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.TabIndex = 3
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblTitle, Me.lblTitel, Me.lblSubCategoryID, Me.lblDrawingName, Me.ToolStripDropDownButton1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 578)
        Me.StatusStrip1.Size = New System.Drawing.Size(350, 22)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.TabIndex = 1
        '
        'lblTitle
        '
        Me.lblTitle.Size = New System.Drawing.Size(0, 17)
        Me.lblTitle.Name = "lblTitle"
        '
        'lblTitel
        '
        Me.lblTitel.Size = New System.Drawing.Size(250, 17)
        Me.lblTitel.Spring = True
        Me.lblTitel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblTitel.Name = "lblTitel"
        '
        'lblSubCategoryID
        '
        Me.lblSubCategoryID.Size = New System.Drawing.Size(0, 17)
        Me.lblSubCategoryID.Visible = False
        Me.lblSubCategoryID.Name = "lblSubCategoryID"
        '
        'lblDrawingName
        '
        Me.lblDrawingName.Size = New System.Drawing.Size(0, 17)
        Me.lblDrawingName.Visible = False
        Me.lblDrawingName.Name = "lblDrawingName"
        '
        'ToolStripDropDownButton1
        '
        Me.ToolStripDropDownButton1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VorschauAnzeigenToolStripMenuItem, Me.FavoritenAnzeigenToolStripMenuItem, Me.DetailbereichAnzeigenToolStripMenuItem, Me.WerkzeugkästenAnzeigenToolStripMenuItem})
        Me.ToolStripDropDownButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripDropDownButton1.Size = New System.Drawing.Size(62, 20)
        Me.ToolStripDropDownButton1.Text = "Ansicht"
        Me.ToolStripDropDownButton1.Name = "ToolStripDropDownButton1"
        '
        'VorschauAnzeigenToolStripMenuItem
        '
        Me.VorschauAnzeigenToolStripMenuItem.Checked = True
        Me.VorschauAnzeigenToolStripMenuItem.CheckOnClick = True
        Me.VorschauAnzeigenToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.VorschauAnzeigenToolStripMenuItem.Size = New System.Drawing.Size(200, 22)
        Me.VorschauAnzeigenToolStripMenuItem.Text = "Vorschau anzeigen"
        Me.VorschauAnzeigenToolStripMenuItem.Name = "VorschauAnzeigenToolStripMenuItem"
        '
        'FavoritenAnzeigenToolStripMenuItem
        '
        Me.FavoritenAnzeigenToolStripMenuItem.Checked = True
        Me.FavoritenAnzeigenToolStripMenuItem.CheckOnClick = True
        Me.FavoritenAnzeigenToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.FavoritenAnzeigenToolStripMenuItem.Size = New System.Drawing.Size(200, 22)
        Me.FavoritenAnzeigenToolStripMenuItem.Text = "Favoriten anzeigen"
        Me.FavoritenAnzeigenToolStripMenuItem.Name = "FavoritenAnzeigenToolStripMenuItem"
        '
        'DetailbereichAnzeigenToolStripMenuItem
        '
        Me.DetailbereichAnzeigenToolStripMenuItem.Checked = True
        Me.DetailbereichAnzeigenToolStripMenuItem.CheckOnClick = True
        Me.DetailbereichAnzeigenToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DetailbereichAnzeigenToolStripMenuItem.Size = New System.Drawing.Size(200, 22)
        Me.DetailbereichAnzeigenToolStripMenuItem.Text = "Detailbereich anzeigen"
        Me.DetailbereichAnzeigenToolStripMenuItem.Name = "DetailbereichAnzeigenToolStripMenuItem"
        '
        'WerkzeugkästenAnzeigenToolStripMenuItem
        '
        Me.WerkzeugkästenAnzeigenToolStripMenuItem.Checked = True
        Me.WerkzeugkästenAnzeigenToolStripMenuItem.CheckOnClick = True
        Me.WerkzeugkästenAnzeigenToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.WerkzeugkästenAnzeigenToolStripMenuItem.Size = New System.Drawing.Size(200, 22)
        Me.WerkzeugkästenAnzeigenToolStripMenuItem.Text = "Werkzeugkästen anzeigen"
        Me.WerkzeugkästenAnzeigenToolStripMenuItem.Name = "WerkzeugkästenAnzeigenToolStripMenuItem"
        '
        'clsProfileDesigner
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Size = New System.Drawing.Size(350, 600)
        Me.Controls.Add(Me.ToolStripContainer1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Name = "clsProfileDesigner"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.GroupBoxSettings.ResumeLayout(False)
        Me.GroupBoxSettings.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        CType(Me.picDWG, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.PerformLayout()
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.Panel2.PerformLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.SplitContainerTv2.Panel1.ResumeLayout(False)
        Me.SplitContainerTv2.Panel1.PerformLayout()
        Me.SplitContainerTv2.Panel2.ResumeLayout(False)
        Me.SplitContainerTv2.Panel2.PerformLayout()
        CType(Me.SplitContainerTv2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerTv2.ResumeLayout(False)
        Me.SplitContainerTreeView.Panel1.ResumeLayout(False)
        Me.SplitContainerTreeView.Panel1.PerformLayout()
        Me.SplitContainerTreeView.Panel2.ResumeLayout(False)
        Me.SplitContainerTreeView.Panel2.PerformLayout()
        CType(Me.SplitContainerTreeView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerTreeView.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ToolStrip3.ResumeLayout(False)
        Me.ToolStrip3.PerformLayout()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ToolStripContainer1.ContentPanel.ResumeLayout(False)
        Me.ToolStripContainer1.ContentPanel.PerformLayout()
        Me.ToolStripContainer1.TopToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer1.TopToolStripPanel.PerformLayout()
        Me.ToolStripContainer1.ResumeLayout(False)
        Me.ToolStripContainer1.PerformLayout()
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    ''' <summary>
    ''' Designer fields are declared WithEvents so Handles clauses can bind to them. Assigning a new
    ''' instance to such a field moves those handlers to the new object, and assigning Nothing
    ''' detaches them.
    ''' </summary>
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    ''' <summary>
    ''' Fills the control above StatusStrip1. Its height of 578 plus the strip's 22 gives the
    ''' control height of 600. The three stacked 25 px tool strips in its top panel take 75 px,
    ''' which leaves the 503 px content panel for SplitContainer1.
    ''' </summary>
    Friend WithEvents ToolStripContainer1 As System.Windows.Forms.ToolStripContainer
    ''' <summary>
    ''' Horizontal split. Panel1 holds the tree area and the Panel6 button bar, and Panel2 holds the
    ''' preview and tabs. SplitterDistance 280 equals SplitContainerTreeView's 250 plus Panel6's 30.
    ''' </summary>
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    ''' <summary>
    ''' Its 219 px height is 503 minus 280 minus the default 4 px splitter. That also equals the 90
    ''' px preview panel, the 4 px splitter and the 125 px TabControl1.
    ''' </summary>
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    ''' <summary>
    ''' Docked at the bottom of SplitContainer1.Panel1 at y = 250, 30 px high, with its buttons laid
    ''' side by side at 76 px steps from x = 44.
    ''' </summary>
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    ''' <summary>
    ''' Starts with Enabled = False, like ButtonDraw; it stays unclickable until some code sets
    ''' Enabled to True.
    ''' </summary>
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    ''' <summary>
    ''' Holds 16 text-only buttons of 35 px each, which need 560 px against a strip width of 340.
    ''' With the ToolStrip default overflow, buttons that do not fit move into the overflow
    ''' drop-down.
    ''' </summary>
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    ''' <summary>
    ''' Each button shows only its Text, a four-digit number such as "1090". Button numbers do not
    ''' follow strip order: 25 to 30 follow 10 in ToolStrip1, 31 and 32 follow 20 in ToolStrip2, and
    ''' 33 to 37 follow 24 in ToolStrip3.
    ''' </summary>
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton5 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton6 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton7 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton8 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton9 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton10 As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' Second row at y = 25 with 12 buttons, 420 px in total.
    ''' </summary>
    Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton11 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton12 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton13 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton14 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton15 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton16 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton17 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton18 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton19 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton20 As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' Third row at y = 50 with 9 buttons, 315 px in total, the only row that fits its 340 px
    ''' width.
    ''' </summary>
    Friend WithEvents ToolStrip3 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton21 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton22 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton23 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton24 As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' With DrawMode OwnerDrawText, DrawNode is raised for each node label, so a handler must draw
    ''' the text or set DrawDefault; the control still draws lines, icons and selection itself.
    ''' Right-clicking opens ContextMenuStrip1.
    ''' </summary>
    Friend WithEvents TreeViewProfile As System.Windows.Forms.TreeView
    ''' <summary>
    ''' Details view with two columns, "Parameter" at 120 px and "Wert" at 200 px; GridLines and
    ''' FullRowSelect apply to the whole row.
    ''' </summary>
    Friend WithEvents ListViewParameters As System.Windows.Forms.ListView
    ''' <summary>
    ''' Zoom scales the image to fit while keeping its aspect ratio, and the black background fills
    ''' the unused margins. Docked Fill beside the 36 px Panel5, it is 350 - 36 = 314 px wide.
    ''' </summary>
    Friend WithEvents picDWG As System.Windows.Forms.PictureBox
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    ''' <summary>
    ''' Appearance.Button turns CheckBox2 and CheckBox3 into toggle buttons showing ImageListIcons
    ''' images 0 and 1, keyed "FillRight.bmp" and "FillUpYside.bmp". CheckBox1 shows the text "90°"
    ''' instead of an image.
    ''' </summary>
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    ''' <summary>
    ''' Zero width and no Spring. The neighbouring lblTitel has Spring = True, so it takes all the
    ''' width the other items leave free.
    ''' </summary>
    Friend WithEvents lblTitle As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblTitel As System.Windows.Forms.ToolStripStatusLabel
    ''' <summary>
    ''' lblSubCategoryID and lblDrawingName start with Visible = False, so any text assigned to them
    ''' is held in the strip without being shown.
    ''' </summary>
    Friend WithEvents lblSubCategoryID As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblDrawingName As System.Windows.Forms.ToolStripStatusLabel
    ''' <summary>
    ''' Its images come from the serialized ImageStream resource. SetKeyName only names the images
    ''' at indexes 0 and 1, so the index numbers in the stream decide which bitmap each key refers
    ''' to.
    ''' </summary>
    Friend WithEvents ImageListIcons As System.Windows.Forms.ImageList
    Friend WithEvents ToolStripButton25 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton26 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton27 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton28 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton29 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton30 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton31 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton32 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton33 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton34 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton35 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton36 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton37 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' Four pages: Parameter, Füllen, Funktion and Optionen. TabPage3 and TabPage4 are given no
    ''' child controls here.
    ''' </summary>
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    ''' <summary>
    ''' Panel2 holds SplitContainerTv2 (Fill) and TreeViewFunctions (Top, 80 px). Docking lays out
    ''' from the end of the Controls collection, so TreeViewFunctions, added second, takes the top
    ''' strip before the Fill control gets the rest.
    ''' </summary>
    Friend WithEvents SplitContainerTreeView As System.Windows.Forms.SplitContainer
    Friend WithEvents TreeViewFunctions As System.Windows.Forms.TreeView
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    ''' <summary>
    ''' Sits inside GroupBoxSettings, which starts disabled. Disabling a container disables every
    ''' child, so all seven settings controls stay inactive until the group box is enabled.
    ''' </summary>
    Friend WithEvents CheckBox90 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Anchored Top and Right, so it keeps its distance from the right edge when TabPage2 is
    ''' resized. It starts disabled.
    ''' </summary>
    Friend WithEvents ButtonDraw As System.Windows.Forms.Button
    Friend WithEvents CheckBoxDyn As System.Windows.Forms.CheckBox
    Friend WithEvents TextBoxDist1 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    ''' <summary>
    ''' DropDownList allows choosing only an existing item, with no typed text, and no items are
    ''' added here.
    ''' </summary>
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBoxSettings As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    ''' <summary>
    ''' ReadOnly, so the user cannot type into it; only code can set its text.
    ''' </summary>
    Friend WithEvents TextBoxDim As System.Windows.Forms.TextBox
    Friend WithEvents LabelSelect As System.Windows.Forms.Label
    Friend WithEvents btnGetPoint2 As System.Windows.Forms.Button
    Friend WithEvents ImageListTreeview As System.Windows.Forms.ImageList
    ''' <summary>
    ''' Anchored Top and Right at x = 280, so it follows the right edge of Panel6 while the other
    ''' three buttons stay put.
    ''' </summary>
    Friend WithEvents ButtonExpand As System.Windows.Forms.Button
    ''' <summary>
    ''' All four items use CheckOnClick and start checked. Each click flips Checked before the Click
    ''' event is raised.
    ''' </summary>
    Friend WithEvents ToolStripDropDownButton1 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents SplitContainerTv2 As System.Windows.Forms.SplitContainer
    Friend WithEvents VorschauAnzeigenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FavoritenAnzeigenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DetailbereichAnzeigenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WerkzeugkästenAnzeigenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' The "ID" column has width 0. The ID is stored in each row without being visible, beside the
    ''' 300 px "Favoriten" name column. Right-clicking opens ContextMenuStrip2 with Bearbeiten and
    ''' Löschen.
    ''' </summary>
    Friend WithEvents ListViewFavorites As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' Assigned as the ContextMenuStrip of TreeViewProfile; its single item reads "Zu Favoriten
    ''' hinzufügen".
    ''' </summary>
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ZuFavoritenHinzufügenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents BearbeitenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LöschenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' RaiseEvent on this event does nothing when no handler is attached, so raising it needs no
    ''' null check.
    ''' </summary>
    Public Event DwgChanged As DwgChangedEventHandler

    '' Mouse Events
    Private MouseDownX As Integer
    Private MouseDownY As Integer
    '##############################################
    Private m_dts_ParamLanguage As DataSet
    ''' <summary>
    ''' Like every DataSet field here, it stays Nothing until assigned, and reading its Tables
    ''' before then throws.
    ''' </summary>
    Private m_dts_SubCategory As DataSet
    Private m_dts_Category As DataSet
    Private m_dts_ParamStringTable As DataSet
    Private m_dts_SupplierExclusion As DataSet
    Private m_dts_DrawingList_TvTreeView As DataSet
    Private m_dts_DrawingListDWGBMP As DataSet

    '###################GetParam###################
    Private m_str_Parameters(,) As String
    ''' <summary>
    ''' DwgName, Profile and CateName are public fields with no property logic, so any caller can
    ''' overwrite them and no change notification is raised.
    ''' </summary>
    Public DwgName As String
    Public Profile As String
    Public CateName As String
    ''' <summary>
    ''' String parameters start as Nothing. VB treats Nothing as equal to "" in comparisons and
    ''' concatenation, but calling a member on it throws.
    ''' </summary>
    Public Param1 As String
    Public Param2 As String
    Public Param2T As String
    ''' <summary>
    ''' Double parameters start at 0, so an unset parameter cannot be told apart from one explicitly
    ''' set to 0.
    ''' </summary>
    Public Param4 As Double
    Public Param5 As Double
    Public Param6 As Double
    Public Param10 As Double
    Public Param11 As Double
    Public Param12 As Double
    Public Param13 As Double
    Public Param14 As Double
    Public Param15 As Double
    Public Param16 As Double
    Public Param17 As Double
    Public Param18 As Double
    Public Param21 As String
    Public Param22 As String

    ''' <summary>
    ''' Bitmap is IDisposable. The Dispose override above releases only the components container and
    ''' the control tree, not these two bitmap fields.
    ''' </summary>
    Public m_bmp_Preview As System.Drawing.Bitmap
    Public m_bmp_Preview1 As System.Drawing.Bitmap    'Neue Version
    '##############################################
    ''' <summary>
    ''' LastNode is Nothing until a node has been recorded, so dereferencing it requires a Nothing
    ''' check.
    ''' </summary>
    Private LastNode As TreeNode
    Private RsXml As DataSet
    '####################################################
    'Für Pfad Suche

    Private m_bln_DrawingFound As Boolean
    Private m_bln_Collaps As Boolean

    ''' <summary>
    ''' Declared As Object, so member calls on it bind at run time, and a wrong member name fails
    ''' only when the call runs.
    ''' </summary>
    Private Bound1 As Object
    ''' <summary>
    ''' Like ParamsNames, GlbList has no elements until it is sized, so indexing it earlier throws.
    ''' </summary>
    Private GlbList() As Double
    '
    Private DWGBMP As deg2bmpClass  '13.2.2013
    '#####################################################
    '###################Language Block#########################
    Private txMaterial As String = "Material"
    ''' <summary>
    ''' These captions are ordinary initialised fields, not constants, so they start with the German
    ''' defaults shown and can be reassigned at run time.
    ''' </summary>
    Private txUnit As String = "Linientyp"
    ''' <summary>
    ''' txParam3, txParam8 and txParam9 default to "?", which is what appears wherever they are used
    ''' unless they are reassigned.
    ''' </summary>
    Private txParam3 As String = "?"
    Private txWidth As String = "Breite mm"
    Private txHeight As String = "Höhe mm"
    Private txWeight As String = "Gewicht kg/m"
    Private txParam7 As String = "Ix cm4"
    Private txParam8 As String = "?"
    Private txParam9 As String = "?"
    Private txFlat As String = "Flansch-/Materialstärke"
    Private txBridge As String = "Stegdicke"
    Private txRad As String = "Radius"
    Private txSurface As String = "Oberfläche"
    Private txW1 As String = "W1"
    Private txW2 As String = "W2"
    Private txW3 As String = "W3"
    Private txFlatLeft As String = "Lappentiefe Links"
    Private txFlatRight As String = "Lappentiefe Rechts"
    Private txParam19 As String = "Glaseinstand Links"
    Private txParam20 As String = "Glaseinstand Rechts"
    Private txForm As String = "Profilform"
    Private txDescr As String = "Bezeichnung"
    ''' <summary>
    ''' Default caption text, initialised like the other fields in this block.
    ''' </summary>
    Private txProfiledesigner As String = "CALDATEC - Profildesigner"
    Private txSelectBlock As String = "Block wählen:"
    Private txNoBlockSelected As String = "Kein Profil Block ausgewählt!"
    Private txBoreWelding As String = "Bohrung / Schweissung"
    Private txBore As String = "Bohrung"
    Private txBoreLong As String = "Langloch"
    Private txThread As String = "Gewinde"
    Private txWelding As String = "Schweissung"
    Private txAllocate As String = "Verteilen"
    Private txRestLeft As String = "Restmass links"
    Private txRestRight As String = "Restmass rechts"
    Private txLeftRight As String = "Restmass links und rechts"
    ''' <summary>
    ''' Ends with a trailing space, as does txNoBoundary, so text appended directly after it stays
    ''' separated.
    ''' </summary>
    Private txSelectPoint As String = "Punkt wählen für Umgrenzung "
    Private txNoBoundary As String = "Keine Umgrenzung gefunden.. "
    Private txDetails As String = "Detailbereich ein- oder ausschalten"
    Private txFavorites As String = "Favoriten"
    Private txXmlFail As String = "Problem beim Zugriff auf die xml-Datei"
    Private txAlready As String = "Dieser Eintrag ist bereits vorhanden"
    ''' <summary>
    ''' Phrased as a question; it asks whether all marked entries should be deleted.
    ''' </summary>
    Private txDelete As String = "Wollen Sie alle markierten Einträge löschen?"
    Private txEditName As String = "Bezeichnung bearbeiten"
End Class
