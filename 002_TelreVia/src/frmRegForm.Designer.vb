<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRegForm
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRegForm))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.StatusStripTop = New System.Windows.Forms.StatusStrip()
        Me.ToolStripSplitButtonLic = New System.Windows.Forms.ToolStripSplitButton()
        Me.TestversionAnfordnernToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SoftwareKaufenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabelInfo = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LabelPw = New System.Windows.Forms.Label()
        Me.TextBoxPrefix = New System.Windows.Forms.TextBox()
        Me.TextBoxSn = New System.Windows.Forms.TextBox()
        Me.LabelSn = New System.Windows.Forms.Label()
        Me.TextBoxPw = New System.Windows.Forms.TextBox()
        Me.LabelName = New System.Windows.Forms.Label()
        Me.TextBoxName = New System.Windows.Forms.TextBox()
        Me.LabelCompany = New System.Windows.Forms.Label()
        Me.TextBoxCompany = New System.Windows.Forms.TextBox()
        Me.LabelAdd1 = New System.Windows.Forms.Label()
        Me.TextBoxAdd1 = New System.Windows.Forms.TextBox()
        Me.LabelAdd2 = New System.Windows.Forms.Label()
        Me.TextBoxAdd2 = New System.Windows.Forms.TextBox()
        Me.LabelState = New System.Windows.Forms.Label()
        Me.ComboBoxState = New System.Windows.Forms.ComboBox()
        Me.ComboBoxZIP = New System.Windows.Forms.ComboBox()
        Me.LabelZip = New System.Windows.Forms.Label()
        Me.LabelRegion = New System.Windows.Forms.Label()
        Me.LabelCity = New System.Windows.Forms.Label()
        Me.ComboBoxRegion = New System.Windows.Forms.ComboBox()
        Me.ComboBoxCity = New System.Windows.Forms.ComboBox()
        Me.LabelTel = New System.Windows.Forms.Label()
        Me.TextBoxTel = New System.Windows.Forms.TextBox()
        Me.LabelFax = New System.Windows.Forms.Label()
        Me.TextBoxFax = New System.Windows.Forms.TextBox()
        Me.LabelEmail = New System.Windows.Forms.Label()
        Me.TextBoxEmail = New System.Windows.Forms.TextBox()
        Me.LabelRemarks = New System.Windows.Forms.Label()
        Me.TextBoxRemarks = New System.Windows.Forms.TextBox()
        Me.LabelAsterisk = New System.Windows.Forms.Label()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ComboBoxDisk = New System.Windows.Forms.ComboBox()
        Me.LabelDisk = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.ButtonProxy = New System.Windows.Forms.Button()
        Me.ButtonTrialversion = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.StatusStripTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(252, 404)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Abbrechen"
        '
        'StatusStripTop
        '
        Me.StatusStripTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.StatusStripTop.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSplitButtonLic, Me.ToolStripStatusLabel1, Me.ToolStripStatusLabelInfo})
        Me.StatusStripTop.Location = New System.Drawing.Point(0, 0)
        Me.StatusStripTop.Name = "StatusStripTop"
        Me.StatusStripTop.Size = New System.Drawing.Size(403, 22)
        Me.StatusStripTop.SizingGrip = False
        Me.StatusStripTop.TabIndex = 6
        Me.StatusStripTop.Text = "StatusStrip1"
        '
        'ToolStripSplitButtonLic
        '
        Me.ToolStripSplitButtonLic.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TestversionAnfordnernToolStripMenuItem, Me.SoftwareKaufenToolStripMenuItem})
        Me.ToolStripSplitButtonLic.Image = My.Resources.Resources.keys
        Me.ToolStripSplitButtonLic.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSplitButtonLic.Name = "ToolStripSplitButtonLic"
        Me.ToolStripSplitButtonLic.Size = New System.Drawing.Size(71, 20)
        Me.ToolStripSplitButtonLic.Text = "Lizenz"
        Me.ToolStripSplitButtonLic.ToolTipText = "Eine Seriennummer bekommen"
        '
        'TestversionAnfordnernToolStripMenuItem
        '
        Me.TestversionAnfordnernToolStripMenuItem.Name = "TestversionAnfordnernToolStripMenuItem"
        Me.TestversionAnfordnernToolStripMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.TestversionAnfordnernToolStripMenuItem.Text = "Testversion anfordnern"
        '
        'SoftwareKaufenToolStripMenuItem
        '
        Me.SoftwareKaufenToolStripMenuItem.Name = "SoftwareKaufenToolStripMenuItem"
        Me.SoftwareKaufenToolStripMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.SoftwareKaufenToolStripMenuItem.Text = "Software kaufen"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(10, 17)
        Me.ToolStripStatusLabel1.Text = "|"
        '
        'ToolStripStatusLabelInfo
        '
        Me.ToolStripStatusLabelInfo.Name = "ToolStripStatusLabelInfo"
        Me.ToolStripStatusLabelInfo.Size = New System.Drawing.Size(12, 17)
        Me.ToolStripStatusLabelInfo.Text = "-"
        '
        'LabelPw
        '
        Me.LabelPw.AutoSize = True
        Me.LabelPw.Location = New System.Drawing.Point(245, 34)
        Me.LabelPw.Name = "LabelPw"
        Me.LabelPw.Size = New System.Drawing.Size(50, 13)
        Me.LabelPw.TabIndex = 2
        Me.LabelPw.Text = "Passwort"
        '
        'TextBoxPrefix
        '
        Me.TextBoxPrefix.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TextBoxPrefix.Location = New System.Drawing.Point(108, 31)
        Me.TextBoxPrefix.Name = "TextBoxPrefix"
        Me.TextBoxPrefix.Size = New System.Drawing.Size(40, 20)
        Me.TextBoxPrefix.TabIndex = 0
        '
        'TextBoxSn
        '
        Me.TextBoxSn.Location = New System.Drawing.Point(154, 31)
        Me.TextBoxSn.Name = "TextBoxSn"
        Me.TextBoxSn.Size = New System.Drawing.Size(85, 20)
        Me.TextBoxSn.TabIndex = 1
        '
        'LabelSn
        '
        Me.LabelSn.AutoSize = True
        Me.LabelSn.Location = New System.Drawing.Point(12, 34)
        Me.LabelSn.Name = "LabelSn"
        Me.LabelSn.Size = New System.Drawing.Size(81, 13)
        Me.LabelSn.TabIndex = 2
        Me.LabelSn.Text = "Seriennummer *"
        '
        'TextBoxPw
        '
        Me.TextBoxPw.Location = New System.Drawing.Point(310, 31)
        Me.TextBoxPw.Name = "TextBoxPw"
        Me.TextBoxPw.Size = New System.Drawing.Size(85, 20)
        Me.TextBoxPw.TabIndex = 2
        '
        'LabelName
        '
        Me.LabelName.AutoSize = True
        Me.LabelName.Location = New System.Drawing.Point(12, 60)
        Me.LabelName.Name = "LabelName"
        Me.LabelName.Size = New System.Drawing.Size(42, 13)
        Me.LabelName.TabIndex = 2
        Me.LabelName.Text = "Name *"
        '
        'TextBoxName
        '
        Me.TextBoxName.Location = New System.Drawing.Point(108, 57)
        Me.TextBoxName.Name = "TextBoxName"
        Me.TextBoxName.Size = New System.Drawing.Size(287, 20)
        Me.TextBoxName.TabIndex = 3
        '
        'LabelCompany
        '
        Me.LabelCompany.AutoSize = True
        Me.LabelCompany.Location = New System.Drawing.Point(12, 86)
        Me.LabelCompany.Name = "LabelCompany"
        Me.LabelCompany.Size = New System.Drawing.Size(39, 13)
        Me.LabelCompany.TabIndex = 2
        Me.LabelCompany.Text = "Firma *"
        '
        'TextBoxCompany
        '
        Me.TextBoxCompany.Location = New System.Drawing.Point(108, 83)
        Me.TextBoxCompany.Name = "TextBoxCompany"
        Me.TextBoxCompany.Size = New System.Drawing.Size(287, 20)
        Me.TextBoxCompany.TabIndex = 4
        '
        'LabelAdd1
        '
        Me.LabelAdd1.AutoSize = True
        Me.LabelAdd1.Location = New System.Drawing.Point(12, 112)
        Me.LabelAdd1.Name = "LabelAdd1"
        Me.LabelAdd1.Size = New System.Drawing.Size(48, 13)
        Me.LabelAdd1.TabIndex = 2
        Me.LabelAdd1.Text = "Zusatz 1"
        '
        'TextBoxAdd1
        '
        Me.TextBoxAdd1.Location = New System.Drawing.Point(108, 109)
        Me.TextBoxAdd1.Name = "TextBoxAdd1"
        Me.TextBoxAdd1.Size = New System.Drawing.Size(287, 20)
        Me.TextBoxAdd1.TabIndex = 5
        '
        'LabelAdd2
        '
        Me.LabelAdd2.AutoSize = True
        Me.LabelAdd2.Location = New System.Drawing.Point(12, 138)
        Me.LabelAdd2.Name = "LabelAdd2"
        Me.LabelAdd2.Size = New System.Drawing.Size(48, 13)
        Me.LabelAdd2.TabIndex = 2
        Me.LabelAdd2.Text = "Zusatz 2"
        '
        'TextBoxAdd2
        '
        Me.TextBoxAdd2.Location = New System.Drawing.Point(108, 135)
        Me.TextBoxAdd2.Name = "TextBoxAdd2"
        Me.TextBoxAdd2.Size = New System.Drawing.Size(287, 20)
        Me.TextBoxAdd2.TabIndex = 6
        '
        'LabelState
        '
        Me.LabelState.AutoSize = True
        Me.LabelState.Location = New System.Drawing.Point(12, 164)
        Me.LabelState.Name = "LabelState"
        Me.LabelState.Size = New System.Drawing.Size(39, 13)
        Me.LabelState.TabIndex = 2
        Me.LabelState.Text = "Staat *"
        '
        'ComboBoxState
        '
        Me.ComboBoxState.FormattingEnabled = True
        Me.ComboBoxState.Location = New System.Drawing.Point(108, 161)
        Me.ComboBoxState.Name = "ComboBoxState"
        Me.ComboBoxState.Size = New System.Drawing.Size(105, 21)
        Me.ComboBoxState.TabIndex = 7
        '
        'ComboBoxZIP
        '
        Me.ComboBoxZIP.FormattingEnabled = True
        Me.ComboBoxZIP.Location = New System.Drawing.Point(290, 188)
        Me.ComboBoxZIP.Name = "ComboBoxZIP"
        Me.ComboBoxZIP.Size = New System.Drawing.Size(105, 21)
        Me.ComboBoxZIP.TabIndex = 10
        '
        'LabelZip
        '
        Me.LabelZip.AutoSize = True
        Me.LabelZip.Location = New System.Drawing.Point(245, 191)
        Me.LabelZip.Name = "LabelZip"
        Me.LabelZip.Size = New System.Drawing.Size(34, 13)
        Me.LabelZip.TabIndex = 2
        Me.LabelZip.Text = "PLZ *"
        '
        'LabelRegion
        '
        Me.LabelRegion.AutoSize = True
        Me.LabelRegion.Location = New System.Drawing.Point(12, 191)
        Me.LabelRegion.Name = "LabelRegion"
        Me.LabelRegion.Size = New System.Drawing.Size(48, 13)
        Me.LabelRegion.TabIndex = 2
        Me.LabelRegion.Text = "Region *"
        '
        'LabelCity
        '
        Me.LabelCity.AutoSize = True
        Me.LabelCity.Location = New System.Drawing.Point(245, 164)
        Me.LabelCity.Name = "LabelCity"
        Me.LabelCity.Size = New System.Drawing.Size(28, 13)
        Me.LabelCity.TabIndex = 2
        Me.LabelCity.Text = "Ort *"
        '
        'ComboBoxRegion
        '
        Me.ComboBoxRegion.FormattingEnabled = True
        Me.ComboBoxRegion.Location = New System.Drawing.Point(108, 188)
        Me.ComboBoxRegion.Name = "ComboBoxRegion"
        Me.ComboBoxRegion.Size = New System.Drawing.Size(105, 21)
        Me.ComboBoxRegion.TabIndex = 9
        '
        'ComboBoxCity
        '
        Me.ComboBoxCity.FormattingEnabled = True
        Me.ComboBoxCity.Location = New System.Drawing.Point(290, 161)
        Me.ComboBoxCity.Name = "ComboBoxCity"
        Me.ComboBoxCity.Size = New System.Drawing.Size(105, 21)
        Me.ComboBoxCity.TabIndex = 8
        '
        'LabelTel
        '
        Me.LabelTel.AutoSize = True
        Me.LabelTel.Location = New System.Drawing.Point(12, 218)
        Me.LabelTel.Name = "LabelTel"
        Me.LabelTel.Size = New System.Drawing.Size(43, 13)
        Me.LabelTel.TabIndex = 2
        Me.LabelTel.Text = "Telefon"
        '
        'TextBoxTel
        '
        Me.TextBoxTel.Location = New System.Drawing.Point(108, 215)
        Me.TextBoxTel.Name = "TextBoxTel"
        Me.TextBoxTel.Size = New System.Drawing.Size(287, 20)
        Me.TextBoxTel.TabIndex = 11
        '
        'LabelFax
        '
        Me.LabelFax.AutoSize = True
        Me.LabelFax.Location = New System.Drawing.Point(12, 244)
        Me.LabelFax.Name = "LabelFax"
        Me.LabelFax.Size = New System.Drawing.Size(42, 13)
        Me.LabelFax.TabIndex = 2
        Me.LabelFax.Text = "Telefax"
        '
        'TextBoxFax
        '
        Me.TextBoxFax.Location = New System.Drawing.Point(108, 241)
        Me.TextBoxFax.Name = "TextBoxFax"
        Me.TextBoxFax.Size = New System.Drawing.Size(287, 20)
        Me.TextBoxFax.TabIndex = 12
        '
        'LabelEmail
        '
        Me.LabelEmail.AutoSize = True
        Me.LabelEmail.Location = New System.Drawing.Point(12, 270)
        Me.LabelEmail.Name = "LabelEmail"
        Me.LabelEmail.Size = New System.Drawing.Size(43, 13)
        Me.LabelEmail.TabIndex = 2
        Me.LabelEmail.Text = "E-Mail *"
        '
        'TextBoxEmail
        '
        Me.TextBoxEmail.Location = New System.Drawing.Point(108, 267)
        Me.TextBoxEmail.Name = "TextBoxEmail"
        Me.TextBoxEmail.Size = New System.Drawing.Size(287, 20)
        Me.TextBoxEmail.TabIndex = 13
        '
        'LabelRemarks
        '
        Me.LabelRemarks.AutoSize = True
        Me.LabelRemarks.Location = New System.Drawing.Point(12, 323)
        Me.LabelRemarks.Name = "LabelRemarks"
        Me.LabelRemarks.Size = New System.Drawing.Size(73, 13)
        Me.LabelRemarks.TabIndex = 2
        Me.LabelRemarks.Text = "Bemerkungen"
        '
        'TextBoxRemarks
        '
        Me.TextBoxRemarks.Location = New System.Drawing.Point(108, 320)
        Me.TextBoxRemarks.Multiline = True
        Me.TextBoxRemarks.Name = "TextBoxRemarks"
        Me.TextBoxRemarks.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBoxRemarks.Size = New System.Drawing.Size(287, 58)
        Me.TextBoxRemarks.TabIndex = 15
        '
        'LabelAsterisk
        '
        Me.LabelAsterisk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelAsterisk.AutoSize = True
        Me.LabelAsterisk.Location = New System.Drawing.Point(12, 412)
        Me.LabelAsterisk.Name = "LabelAsterisk"
        Me.LabelAsterisk.Size = New System.Drawing.Size(172, 13)
        Me.LabelAsterisk.TabIndex = 2
        Me.LabelAsterisk.Text = "Eingabefelder mit * sind erforderlich"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Magenta
        Me.ImageList1.Images.SetKeyName(0, "networkConnections.bmp")
        '
        'ComboBoxDisk
        '
        Me.ComboBoxDisk.Enabled = False
        Me.ComboBoxDisk.FormattingEnabled = True
        Me.ComboBoxDisk.Location = New System.Drawing.Point(108, 293)
        Me.ComboBoxDisk.Name = "ComboBoxDisk"
        Me.ComboBoxDisk.Size = New System.Drawing.Size(259, 21)
        Me.ComboBoxDisk.TabIndex = 14
        '
        'LabelDisk
        '
        Me.LabelDisk.AutoSize = True
        Me.LabelDisk.Location = New System.Drawing.Point(12, 296)
        Me.LabelDisk.Name = "LabelDisk"
        Me.LabelDisk.Size = New System.Drawing.Size(63, 13)
        Me.LabelDisk.TabIndex = 17
        Me.LabelDisk.Text = "Datenträger"
        '
        'Button1
        '
        Me.Button1.Image = My.Resources.Resources.eventlogFailureAudit
        Me.Button1.Location = New System.Drawing.Point(373, 293)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(22, 22)
        Me.Button1.TabIndex = 18
        Me.Button1.UseVisualStyleBackColor = True
        '
        'ButtonProxy
        '
        Me.ButtonProxy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonProxy.ImageIndex = 0
        Me.ButtonProxy.ImageList = Me.ImageList1
        Me.ButtonProxy.Location = New System.Drawing.Point(213, 407)
        Me.ButtonProxy.Name = "ButtonProxy"
        Me.ButtonProxy.Size = New System.Drawing.Size(33, 23)
        Me.ButtonProxy.TabIndex = 16
        Me.ButtonProxy.UseVisualStyleBackColor = True
        '
        'ButtonTrialversion
        '
        Me.ButtonTrialversion.Location = New System.Drawing.Point(248, 31)
        Me.ButtonTrialversion.Name = "ButtonTrialversion"
        Me.ButtonTrialversion.Size = New System.Drawing.Size(147, 20)
        Me.ButtonTrialversion.TabIndex = 19
        Me.ButtonTrialversion.Text = "Seriennummer holen"
        Me.ButtonTrialversion.UseVisualStyleBackColor = True
        '
        'frmRegForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(403, 441)
        Me.Controls.Add(Me.ButtonTrialversion)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.LabelDisk)
        Me.Controls.Add(Me.ComboBoxDisk)
        Me.Controls.Add(Me.ButtonProxy)
        Me.Controls.Add(Me.ComboBoxCity)
        Me.Controls.Add(Me.ComboBoxZIP)
        Me.Controls.Add(Me.ComboBoxRegion)
        Me.Controls.Add(Me.ComboBoxState)
        Me.Controls.Add(Me.TextBoxPw)
        Me.Controls.Add(Me.LabelCity)
        Me.Controls.Add(Me.TextBoxAdd2)
        Me.Controls.Add(Me.LabelRegion)
        Me.Controls.Add(Me.LabelZip)
        Me.Controls.Add(Me.LabelState)
        Me.Controls.Add(Me.TextBoxRemarks)
        Me.Controls.Add(Me.TextBoxEmail)
        Me.Controls.Add(Me.TextBoxFax)
        Me.Controls.Add(Me.LabelAsterisk)
        Me.Controls.Add(Me.LabelRemarks)
        Me.Controls.Add(Me.TextBoxTel)
        Me.Controls.Add(Me.LabelEmail)
        Me.Controls.Add(Me.TextBoxAdd1)
        Me.Controls.Add(Me.LabelFax)
        Me.Controls.Add(Me.LabelAdd2)
        Me.Controls.Add(Me.LabelTel)
        Me.Controls.Add(Me.TextBoxCompany)
        Me.Controls.Add(Me.LabelAdd1)
        Me.Controls.Add(Me.TextBoxName)
        Me.Controls.Add(Me.LabelCompany)
        Me.Controls.Add(Me.TextBoxSn)
        Me.Controls.Add(Me.LabelName)
        Me.Controls.Add(Me.TextBoxPrefix)
        Me.Controls.Add(Me.LabelSn)
        Me.Controls.Add(Me.LabelPw)
        Me.Controls.Add(Me.StatusStripTop)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRegForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.StatusStripTop.ResumeLayout(False)
        Me.StatusStripTop.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents StatusStripTop As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabelInfo As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents LabelPw As System.Windows.Forms.Label
    Friend WithEvents TextBoxPrefix As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxSn As System.Windows.Forms.TextBox
    Friend WithEvents LabelSn As System.Windows.Forms.Label
    Friend WithEvents TextBoxPw As System.Windows.Forms.TextBox
    Friend WithEvents LabelName As System.Windows.Forms.Label
    Friend WithEvents TextBoxName As System.Windows.Forms.TextBox
    Friend WithEvents LabelCompany As System.Windows.Forms.Label
    Friend WithEvents TextBoxCompany As System.Windows.Forms.TextBox
    Friend WithEvents LabelAdd1 As System.Windows.Forms.Label
    Friend WithEvents TextBoxAdd1 As System.Windows.Forms.TextBox
    Friend WithEvents LabelAdd2 As System.Windows.Forms.Label
    Friend WithEvents TextBoxAdd2 As System.Windows.Forms.TextBox
    Friend WithEvents LabelState As System.Windows.Forms.Label
    Friend WithEvents ComboBoxState As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxZIP As System.Windows.Forms.ComboBox
    Friend WithEvents LabelZip As System.Windows.Forms.Label
    Friend WithEvents LabelRegion As System.Windows.Forms.Label
    Friend WithEvents LabelCity As System.Windows.Forms.Label
    Friend WithEvents ComboBoxRegion As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxCity As System.Windows.Forms.ComboBox
    Friend WithEvents LabelTel As System.Windows.Forms.Label
    Friend WithEvents TextBoxTel As System.Windows.Forms.TextBox
    Friend WithEvents LabelFax As System.Windows.Forms.Label
    Friend WithEvents TextBoxFax As System.Windows.Forms.TextBox
    Friend WithEvents LabelEmail As System.Windows.Forms.Label
    Friend WithEvents TextBoxEmail As System.Windows.Forms.TextBox
    Friend WithEvents LabelRemarks As System.Windows.Forms.Label
    Friend WithEvents TextBoxRemarks As System.Windows.Forms.TextBox
    Friend WithEvents ButtonProxy As System.Windows.Forms.Button
    Friend WithEvents LabelAsterisk As System.Windows.Forms.Label
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ComboBoxDisk As System.Windows.Forms.ComboBox
    Friend WithEvents LabelDisk As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ToolStripSplitButtonLic As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents TestversionAnfordnernToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SoftwareKaufenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ButtonTrialversion As System.Windows.Forms.Button

End Class
