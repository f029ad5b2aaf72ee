Partial Class clsGlazing
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtLinksA As System.Windows.Forms.TextBox
    Friend WithEvents txtRechtsB As System.Windows.Forms.TextBox
    Friend WithEvents txtHöheC As System.Windows.Forms.TextBox
    Friend WithEvents picPunk As System.Windows.Forms.PictureBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents btnPunkt As System.Windows.Forms.Button
    Friend WithEvents btnProfRecht As System.Windows.Forms.Button
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents picProfile As System.Windows.Forms.PictureBox
    Friend WithEvents nmrInnen2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents nmrInnen1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents nmrAussen As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtGlasfalzleiste As System.Windows.Forms.TextBox
    Friend WithEvents txtInnendichtung As System.Windows.Forms.TextBox
    Friend WithEvents txtAussendichtung As System.Windows.Forms.TextBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnNew As System.Windows.Forms.Button
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents btnProfLinks As System.Windows.Forms.Button
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtprofLinksA As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents txtprofrechtsB As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtprofhoheC As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents txtProfLFalz As System.Windows.Forms.TextBox
    Friend WithEvents txtProfRFalz As System.Windows.Forms.TextBox
    Friend WithEvents btnGlasfalzleiste As System.Windows.Forms.Button
    Friend WithEvents btnInnendichtung As System.Windows.Forms.Button
    Friend WithEvents btnAussendchtung As System.Windows.Forms.Button
    Friend WithEvents dlgOpen As System.Windows.Forms.OpenFileDialog
End Class
