' On load, the control runs database initialisation and then fetches the parameter substitutes; it
' also declares the text boxes, tooltips, CAD event source and DwgChanged event used elsewhere in
' this partial class.
Option Strict Off
Option Explicit On

Imports TD_TELVOVAN = TormeRen.basDialogCreation
Imports CADEvents
Imports MvdE = TormeRen.basDrwFct
Partial Public Class clsSection
    Inherits System.Windows.Forms.UserControl

    Public WithEvents Text3 As System.Windows.Forms.TextBox
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents _Text2_0 As System.Windows.Forms.TextBox
    Public WithEvents _Text1_0 As System.Windows.Forms.TextBox
    Public WithEvents _Text2_1 As System.Windows.Forms.TextBox
    Public WithEvents ToolTip2 As System.Windows.Forms.ToolTip
    Public WithEvents _Text1_1 As System.Windows.Forms.TextBox

    Public Event DwgChanged As DwgChangedEventHandler

    ''' <summary>
    ''' WithEvents lets methods declared with Handles cev.&lt;event&gt; receive its events.
    ''' </summary>
    Public WithEvents cev As CADEvents

    Private Sub clsSection_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        'initialisiere DB

        dbini()

        ' Runs after dbini(), so the parameter substitutes are fetched only once initialisation
        ' has finished.
        m_dts_ParamStringTable = g_obj_MD.getAllParameterSubstitute()

    End Sub

End Class
