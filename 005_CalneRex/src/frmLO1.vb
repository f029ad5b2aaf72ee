' Declares the designer half of a Windows Forms dialog that holds references to a ZWCAD
' application and document. It declares the dialog's controls and Power Packs drawing shapes, plus
' the public and private fields that share values between calls. Those fields include
' three-element Double arrays, sizes, block names and user-facing message texts. The constructor
' lets the field initializers run, sets the message title and then builds the controls. Dispose
' releases the component container before handing cleanup to the base form.
Imports ZwSoft.ZwCAD
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmLO1
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    ''' <summary>
    ''' Order matters here: MyBase.New runs first, then Visual Basic runs every field initializer in
    ''' declaration order, and only then the rest of this body. The control fields are declared
    ''' without New, so they hold Nothing until something assigns them; no code that touches a
    ''' control may run before InitializeComponent.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        ' Field initializers run top to bottom, so MsgTitel's initializer reads txTitle before
        ' txTitle's own initializer has given it text, which leaves MsgTitel as Nothing. This
        ' assignment runs after all initializers, so it is what gives MsgTitel the title string.
        MsgTitel = txTitle
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' The component container is released only on an explicit Dispose (Disposing = True). On
        ' the finalizer path (Disposing = False), other managed objects may already be gone, so
        ' they are left alone.
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' The base call runs in both cases, so the form's own window handle and its child controls
        ' are released even when the components container is Nothing.
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' WithEvents lets handler methods subscribe through Handles clauses, and assigning a new
    ''' control to one of these fields moves those handlers to it. Public fields are reachable from
    ''' outside the form, while Friend ones are reachable only inside this assembly.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents _Option2_0 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_1 As System.Windows.Forms.RadioButton
    Public WithEvents cmbBorhole As System.Windows.Forms.ComboBox
    Public WithEvents _Option1_1 As System.Windows.Forms.RadioButton
    Public WithEvents Text9 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' RectangleShape and LineShape come from the Visual Basic Power Packs and are not ordinary
    ''' controls. They are painted by the ShapeContainer that is their parent.
    ''' </summary>
    Public WithEvents _Shape1_1 As Microsoft.VisualBasic.PowerPacks.RectangleShape
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents Check1 As System.Windows.Forms.CheckBox
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Text5 As System.Windows.Forms.TextBox
    Public WithEvents Text4 As System.Windows.Forms.TextBox
    Public WithEvents Text3 As System.Windows.Forms.TextBox
    Public WithEvents Text2 As System.Windows.Forms.TextBox
    Public WithEvents Text1 As System.Windows.Forms.TextBox
    Public WithEvents Text6 As System.Windows.Forms.TextBox
    Public WithEvents _Option1_0 As System.Windows.Forms.RadioButton
    Public WithEvents _Shape1_0 As Microsoft.VisualBasic.PowerPacks.RectangleShape
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents Combo1 As System.Windows.Forms.ComboBox
    Public WithEvents _Option1_3 As System.Windows.Forms.RadioButton
    Public WithEvents txtWinkel As System.Windows.Forms.TextBox
    Public WithEvents Command4 As System.Windows.Forms.Button
    Friend WithEvents Command3 As System.Windows.Forms.Button
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Frame1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents _Label6_1 As System.Windows.Forms.Label
    Friend WithEvents _Label6_2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Frame4 As System.Windows.Forms.GroupBox
    Friend WithEvents _Label9_3 As System.Windows.Forms.Label
    Friend WithEvents _Label9_2 As System.Windows.Forms.Label
    Friend WithEvents Shape4 As Microsoft.VisualBasic.PowerPacks.RectangleShape
    Friend WithEvents Line26 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents _Line24_0 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents Line25 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents Line23 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents Line22 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents Line21 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents Line20 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents Line19 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents _Label9_1 As System.Windows.Forms.Label
    Friend WithEvents _Label9_0 As System.Windows.Forms.Label
    Friend WithEvents _Shape3_1 As Microsoft.VisualBasic.PowerPacks.RectangleShape
    Friend WithEvents _Shape3_0 As Microsoft.VisualBasic.PowerPacks.RectangleShape
    Friend WithEvents Line8 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents Line10 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents Line11 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents Line12 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents Line4 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents Line5 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents Line6 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents Line7 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents Line9 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents _Label6_0 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents _Line17_5 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents _Line17_4 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents Line18 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents _Line17_3 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents _Line17_2 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents _Line17_1 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents _Line17_0 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents Line16 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents Line15 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents Line14 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents _Line13_3 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents _Line13_2 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents _Line13_1 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents _Line13_0 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents Line3 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents Line2 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents Line1 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents Shape2 As Microsoft.VisualBasic.PowerPacks.RectangleShape
    ''' <summary>
    ''' Each ShapeContainer is a real control that hosts and paints a group of Power Packs shapes. A
    ''' shape appears only once its parent is set to one of these containers.
    ''' </summary>
    Friend WithEvents ShapeContainer5 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents ShapeContainer4 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents ShapeContainer3 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents ShapeContainer2 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
#End Region

    ''' <summary>
    ''' ZWCAD COM objects for the application and its document. They are Public and have no
    ''' initializer, so they stay Nothing until code assigns them.
    ''' </summary>
    Public myApp As ZWCAD.ZcadApplication
    Public myDoc As ZWCAD.ZcadDocument
    ''' <summary>
    ''' New Double(2) gives an upper bound of 2, so each of these arrays has three elements (indices
    ''' 0, 1 and 2) that all start at zero.
    ''' </summary>
    Public ErsterPunkt() As Double = New Double(2) {}
    Public endPunkt() As Double = New Double(2) {}
    Public radWin As Double

    Public T_Mass As Double
    ''' <summary>
    ''' Short and Integer fields hold whole numbers only, so assigning a fractional Double to them
    ''' rounds it under Visual Basic's conversion rules.
    ''' </summary>
    Public Teiler As Short
    Public DurchM As Double
    Public Winkel As Boolean
    Public Abstand As Double
    Public Abstand1 As Integer
    Public Breite As Integer
    Public Lange As Integer
    Public Punkt1() As Double = New Double(2) {}
    Public Punkt() As Double = New Double(2) {}
    Public ID As Boolean
    ''' <summary>
    ''' Fields declared As Object are late bound, so member calls and conversions on them are
    ''' checked only at run time and fail there if the value does not fit.
    ''' </summary>
    Public TLang As Object
    Public BL_Pfad As String
    Public BL_NAME As String
    Public Block_Name As String
    Public BL_Winkel As Double
    Public PT As Object
    Public PT2 As Object
    Public PTw1 As Object
    Public PTw11 As Object
    Public PTw2 As Object
    Public PTw22 As Object

    Public LF As String
    Public Pfad As String
    Public MsgTitel As String = txTitle
    Private objGrp As ZWCAD.ZcadGroup
    ''' <summary>
    ''' The array is declared without a size, so it is Nothing until code allocates it with ReDim or
    ''' assigns an array to it.
    ''' </summary>
    Private objEnts() As ZWCAD.ZcadEntity

    Public ABMass As RetTyp

    Private x As Short
    ''' <summary>
    ''' These per-instance message texts are fixed when the initializers run. Because they follow
    ''' MsgTitel in declaration order, none of them has a value yet when MsgTitel's initializer
    ''' runs.
    ''' </summary>
    Private txTitle As String = "TELVOVAN Einteilung"
    Private txDrawing As String = "Zeichnung"
    Private txSelectFile As String = "Datei wählen"
    Private txNoEmpty As String = "Keine Leereingabe erlaubt"
    Private txNoNull As String = "Keine Null-Eingabe erlaubt"
    Private txFirstPoint As String = "Erster Punkt: "
    Private txSecondPoint As String = "Zweiter Punkt: "
    Private txAutoCADErr As String = "AutoCAD reagiert nicht"
    Private txBorhole As String = "Bohrung"
    Private txLong As String = "Langloch"
    Private txScrewHole As String = "Gewinde"
End Class
