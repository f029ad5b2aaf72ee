<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmScrKatalogseite
#Region "Windows Form-Designer"
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub

	Private components As System.ComponentModel.IContainer
#Region "Windows Form-Designer"
	' Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
	' Das Bearbeiten ist mit dem Windows Form-Designer möglich.  Das Bearbeiten mit dem Code-Editor ist nicht möglich.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmScrKatalogseite))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Oberfläche = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.MAterial = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Schraubenname = New System.Windows.Forms.Label()
        Me.DataGridViewCatalog = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.DataGridViewCatalog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Oberfläche
        '
        Me.Oberfläche.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Oberfläche.BackColor = System.Drawing.SystemColors.Control
        Me.Oberfläche.Cursor = System.Windows.Forms.Cursors.Default
        Me.Oberfläche.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Oberfläche.Location = New System.Drawing.Point(119, 60)
        Me.Oberfläche.Name = "Oberfläche"
        Me.Oberfläche.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Oberfläche.Size = New System.Drawing.Size(322, 20)
        Me.Oberfläche.TabIndex = 5
        Me.Oberfläche.Text = "Oberfläche"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(4, 60)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(100, 20)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Oberfläche:"
        '
        'MAterial
        '
        Me.MAterial.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MAterial.BackColor = System.Drawing.SystemColors.Control
        Me.MAterial.Cursor = System.Windows.Forms.Cursors.Default
        Me.MAterial.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MAterial.Location = New System.Drawing.Point(119, 35)
        Me.MAterial.Name = "MAterial"
        Me.MAterial.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MAterial.Size = New System.Drawing.Size(322, 20)
        Me.MAterial.TabIndex = 3
        Me.MAterial.Text = "Material"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(4, 35)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(100, 20)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Material:"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(4, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(100, 20)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Bezeichnung:"
        '
        'Schraubenname
        '
        Me.Schraubenname.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Schraubenname.BackColor = System.Drawing.SystemColors.Control
        Me.Schraubenname.Cursor = System.Windows.Forms.Cursors.Default
        Me.Schraubenname.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Schraubenname.Location = New System.Drawing.Point(119, 10)
        Me.Schraubenname.Name = "Schraubenname"
        Me.Schraubenname.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Schraubenname.Size = New System.Drawing.Size(322, 20)
        Me.Schraubenname.TabIndex = 0
        Me.Schraubenname.Text = "Schraubenname"
        '
        'DataGridViewCatalog
        '
        Me.DataGridViewCatalog.AllowUserToAddRows = False
        Me.DataGridViewCatalog.AllowUserToDeleteRows = False
        Me.DataGridViewCatalog.AllowUserToResizeColumns = False
        Me.DataGridViewCatalog.AllowUserToResizeRows = False
        Me.DataGridViewCatalog.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridViewCatalog.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewCatalog.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewCatalog.DefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridViewCatalog.Location = New System.Drawing.Point(7, 83)
        Me.DataGridViewCatalog.MultiSelect = False
        Me.DataGridViewCatalog.Name = "DataGridViewCatalog"
        Me.DataGridViewCatalog.ReadOnly = True
        Me.DataGridViewCatalog.RowHeadersWidth = 62
        Me.DataGridViewCatalog.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.DataGridViewCatalog.Size = New System.Drawing.Size(439, 301)
        Me.DataGridViewCatalog.TabIndex = 7
        '
        'Column1
        '
        Me.Column1.HeaderText = "Column1"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        '
        'Column2
        '
        Me.Column2.HeaderText = "Column2"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        '
        'frmScrKatalogseite
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(453, 391)
        Me.Controls.Add(Me.DataGridViewCatalog)
        Me.Controls.Add(Me.Oberfläche)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.MAterial)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Schraubenname)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(152, 171)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmScrKatalogseite"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Produkteübersicht"
        Me.TopMost = True
        CType(Me.DataGridViewCatalog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Oberfläche As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents MAterial As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Schraubenname As System.Windows.Forms.Label
    Friend WithEvents DataGridViewCatalog As System.Windows.Forms.DataGridView
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
#End Region 
#End Region
End Class
