<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectVersion
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboBoxLanguage = New System.Windows.Forms.ComboBox()
        Me.GroupBoxPrice = New System.Windows.Forms.GroupBox()
        Me.rbPttoChile = New System.Windows.Forms.RadioButton()
        Me.rbChileMonedaFuerte = New System.Windows.Forms.RadioButton()
        Me.rbPrecioUF = New System.Windows.Forms.RadioButton()
        Me.rbPrecioDolar = New System.Windows.Forms.RadioButton()
        Me.chkChileOnlyPtto = New System.Windows.Forms.CheckBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.GroupBoxPrice.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "CAD"
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.Location = New System.Drawing.Point(90, 12)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(190, 21)
        Me.ComboBox1.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "Sprache"
        '
        'ComboBoxLanguage
        '
        Me.ComboBoxLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxLanguage.Location = New System.Drawing.Point(90, 39)
        Me.ComboBoxLanguage.Name = "ComboBoxLanguage"
        Me.ComboBoxLanguage.Size = New System.Drawing.Size(190, 21)
        Me.ComboBoxLanguage.TabIndex = 1
        '
        'GroupBoxPrice
        '
        Me.GroupBoxPrice.Controls.Add(Me.rbPttoChile)
        Me.GroupBoxPrice.Controls.Add(Me.rbChileMonedaFuerte)
        Me.GroupBoxPrice.Controls.Add(Me.rbPrecioUF)
        Me.GroupBoxPrice.Controls.Add(Me.rbPrecioDolar)
        Me.GroupBoxPrice.Controls.Add(Me.chkChileOnlyPtto)
        Me.GroupBoxPrice.Location = New System.Drawing.Point(12, 70)
        Me.GroupBoxPrice.Name = "GroupBoxPrice"
        Me.GroupBoxPrice.Size = New System.Drawing.Size(268, 90)
        Me.GroupBoxPrice.Visible = False
        '
        'rbPttoChile
        '
        Me.rbPttoChile.Location = New System.Drawing.Point(8, 16)
        Me.rbPttoChile.Name = "rbPttoChile"
        Me.rbPttoChile.Size = New System.Drawing.Size(120, 17)
        '
        'rbChileMonedaFuerte
        '
        Me.rbChileMonedaFuerte.Location = New System.Drawing.Point(134, 16)
        Me.rbChileMonedaFuerte.Name = "rbChileMonedaFuerte"
        Me.rbChileMonedaFuerte.Size = New System.Drawing.Size(120, 17)
        '
        'rbPrecioUF
        '
        Me.rbPrecioUF.Location = New System.Drawing.Point(8, 39)
        Me.rbPrecioUF.Name = "rbPrecioUF"
        Me.rbPrecioUF.Size = New System.Drawing.Size(120, 17)
        '
        'rbPrecioDolar
        '
        Me.rbPrecioDolar.Location = New System.Drawing.Point(134, 39)
        Me.rbPrecioDolar.Name = "rbPrecioDolar"
        Me.rbPrecioDolar.Size = New System.Drawing.Size(120, 17)
        '
        'chkChileOnlyPtto
        '
        Me.chkChileOnlyPtto.Location = New System.Drawing.Point(8, 62)
        Me.chkChileOnlyPtto.Name = "chkChileOnlyPtto"
        Me.chkChileOnlyPtto.Size = New System.Drawing.Size(246, 17)
        '
        'Button1
        '
        Me.Button1.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Button1.Location = New System.Drawing.Point(124, 72)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "OK"
        '
        'Button2
        '
        Me.Button2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button2.Location = New System.Drawing.Point(205, 72)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 3
        Me.Button2.Text = "Abbrechen"
        '
        'frmSelectVersion
        '
        Me.AcceptButton = Me.Button1
        Me.CancelButton = Me.Button2
        Me.ClientSize = New System.Drawing.Size(292, 107)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ComboBoxLanguage)
        Me.Controls.Add(Me.GroupBoxPrice)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSelectVersion"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CAD"
        Me.GroupBoxPrice.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxLanguage As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBoxPrice As System.Windows.Forms.GroupBox
    Friend WithEvents rbPttoChile As System.Windows.Forms.RadioButton
    Friend WithEvents rbChileMonedaFuerte As System.Windows.Forms.RadioButton
    Friend WithEvents rbPrecioUF As System.Windows.Forms.RadioButton
    Friend WithEvents rbPrecioDolar As System.Windows.Forms.RadioButton
    Friend WithEvents chkChileOnlyPtto As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
End Class
