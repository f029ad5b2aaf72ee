<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectLayouts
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelectLayouts))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabelDrawing = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ListViewLayouts = New System.Windows.Forms.ListView()
        Me.ColumnHeaderLayout = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeaderFormat = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeaderText1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeaderText2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButtonSelectAll = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.ButtonCancel, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ButtonOk, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(213, 283)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(179, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ButtonCancel.Location = New System.Drawing.Point(3, 3)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(83, 23)
        Me.ButtonCancel.TabIndex = 1
        Me.ButtonCancel.Text = "Cancel"
        '
        'ButtonOk
        '
        Me.ButtonOk.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ButtonOk.Location = New System.Drawing.Point(92, 3)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(84, 23)
        Me.ButtonOk.TabIndex = 0
        Me.ButtonOk.Text = "Start"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Dock = System.Windows.Forms.DockStyle.Top
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabelDrawing})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 0)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(396, 22)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 1
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabelDrawing
        '
        Me.ToolStripStatusLabelDrawing.Name = "ToolStripStatusLabelDrawing"
        Me.ToolStripStatusLabelDrawing.Size = New System.Drawing.Size(13, 17)
        Me.ToolStripStatusLabelDrawing.Text = ".."
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Magenta
        Me.ImageList1.Images.SetKeyName(0, "Layout.ico")
        Me.ImageList1.Images.SetKeyName(1, "Check16.ico")
        Me.ImageList1.Images.SetKeyName(2, "warning.bmp")
        Me.ImageList1.Images.SetKeyName(3, "NoAction.bmp")
        '
        'ListViewLayouts
        '
        Me.ListViewLayouts.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListViewLayouts.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeaderLayout, Me.ColumnHeaderFormat, Me.ColumnHeaderText1, Me.ColumnHeaderText2})
        Me.ListViewLayouts.FullRowSelect = True
        Me.ListViewLayouts.GridLines = True
        Me.ListViewLayouts.Location = New System.Drawing.Point(0, 50)
        Me.ListViewLayouts.Name = "ListViewLayouts"
        Me.ListViewLayouts.ShowItemToolTips = True
        Me.ListViewLayouts.Size = New System.Drawing.Size(396, 227)
        Me.ListViewLayouts.SmallImageList = Me.ImageList1
        Me.ListViewLayouts.StateImageList = Me.ImageList1
        Me.ListViewLayouts.TabIndex = 4
        Me.ListViewLayouts.UseCompatibleStateImageBehavior = False
        Me.ListViewLayouts.View = System.Windows.Forms.View.Details
        '
        'ColumnHeaderLayout
        '
        Me.ColumnHeaderLayout.Text = "Layout"
        Me.ColumnHeaderLayout.Width = 90
        '
        'ColumnHeaderFormat
        '
        Me.ColumnHeaderFormat.Text = "Format"
        Me.ColumnHeaderFormat.Width = 50
        '
        'ColumnHeaderText1
        '
        Me.ColumnHeaderText1.Text = "Text 1"
        Me.ColumnHeaderText1.Width = 140
        '
        'ColumnHeaderText2
        '
        Me.ColumnHeaderText2.Text = "Text 2"
        Me.ColumnHeaderText2.Width = 140
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonSelectAll, Me.ToolStripSeparator1})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 22)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(396, 25)
        Me.ToolStrip1.TabIndex = 5
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripButtonSelectAll
        '
        Me.ToolStripButtonSelectAll.Image = My.Resources.Resources.MultiSelect
        Me.ToolStripButtonSelectAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonSelectAll.Name = "ToolStripButtonSelectAll"
        Me.ToolStripButtonSelectAll.Size = New System.Drawing.Size(73, 22)
        Me.ToolStripButtonSelectAll.Text = "Select all"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'frmSelectLayouts
        '
        Me.AcceptButton = Me.ButtonOk
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(396, 316)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.ListViewLayouts)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSelectLayouts"
        Me.Text = "Import Layouts - Please select"
        Me.TopMost = True
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabelDrawing As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ListViewLayouts As System.Windows.Forms.ListView
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonSelectAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ColumnHeaderLayout As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderFormat As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderText1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderText2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
End Class
