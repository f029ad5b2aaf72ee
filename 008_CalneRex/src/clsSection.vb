' Holds the designer-generated half of a Windows Forms user control for a section-generation tool
' that works against a CAD application through GcadVbaLib. It declares the option controls
' (alignment radio buttons, direction buttons, dimension and centring check boxes) and the fields
' that hold the CAD objects, parameters and working lists shared with the control's other members.
' The constructor builds the controls, and Dispose releases the designer's component container
' before the base control.
Imports System.Math
Imports Microsoft.Office
Imports Microsoft.Office.Interop
Imports System.ComponentModel
Imports GcadVbaLib

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class clsSection
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base Dispose still runs if releasing the components container
        ' throws.
        Try
            ' Components are released only on an explicit Dispose (disposing True). The null check
            ' covers a container that was never created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handler methods attach to these controls through Handles clauses.
    ''' </summary>
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ToolTip2 As System.Windows.Forms.ToolTip
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton2_Licht As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1_Achse As System.Windows.Forms.RadioButton
    Friend WithEvents chkDimensions As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton_H_up As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_H_down As System.Windows.Forms.RadioButton
    Friend WithEvents Button_H_up As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Button_H_down As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Button_V_links As System.Windows.Forms.Button
    Friend WithEvents Button_V_rechts As System.Windows.Forms.Button
    Friend WithEvents RadioButton_V_rechts As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_V_links As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents CheckBox2_S_Y_N As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents CheckBox_zentrieren As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Both CAD references start as Nothing and must be assigned before any drawing call uses them.
    ''' </summary>
    Dim Acad As GcadVbaLib.GcadApplication 'Reverenz auf die ACAD-Anwendung
    Dim myDoc As GcadVbaLib.GcadDocument

    ''' <summary>
    ''' VB array bounds are inclusive upper indexes, so this is one row (index 0) by 23 columns (0
    ''' to 22).
    ''' </summary>
    Dim m_str_Parameters(0, 22) As String
    Dim m_dts_DrawingListDWGBMP As DataSet
    Dim m_dts_ParamStringTable As DataSet
    Public AllBlk As New ArrayList
    Public AllValues As New ArrayList
    Private Event DwgChanged As DwgChangedEventHandler
    Public RestoreMe As Boolean = False
    ''' <summary>
    ''' WithEvents lets handlers subscribe to events raised by this CADEvents instance.
    ''' </summary>
    Private WithEvents cev As CADEvents

    Dim SL As Boolean
    Dim SLDirections As Boolean = True 'normal Side direction, False = Reversed Side Direction
    Dim BottomAlign As Boolean
    Dim CentreAlign As Boolean
    Dim DrawingName As String
    ''' <summary>
    ''' German prompt texts, kept as fields so they can be replaced at runtime.
    ''' </summary>
    Dim txFirstPoint As String = "Erster Punkt:"
    Dim txSecondPoint As String = "Nächster Punkt:"
    Dim txInsertPoint As String = "Einfügepunkt angeben: "
    Public txTitleSection As String = "CALDATEC - Schnittgenerierung"
    Dim AcGruppe As GcadVbaLib.GcadGroup
    Dim AcGrpSection As GcadVbaLib.GcadGroup
    Dim xUpdate As Boolean = False
    Public ind As Short
    Public BlkIns As Integer = 0
    Public BlkIns2 As Integer = 0
    Public Lage As String
    Dim PT() As Double
    Dim SP1() As Double
    Dim SP2() As Double
    ''' <summary>
    ''' Declared with no As clause, so these three fields are typed Object and their members are
    ''' late-bound.
    ''' </summary>
    Dim Profil1
    Dim Profil2
    Dim Profil3
    ''' <summary>
    ''' Stays Nothing, not an empty array, until it is assigned, so callers must check for Nothing
    ''' before reading its length.
    ''' </summary>
    Dim bData() As String = Nothing
    Dim BName As String
    Dim vLnR As Boolean
    Dim vOnU As Boolean
    Dim bksw As Boolean = True
    Public ObjGlassList As New ArrayList
    Public ObjDimList As New ArrayList
    Public ObjGlass() As Object
    Public ObjectList As New ArrayList

    Public BKSWinkel As Double = 0
    Public Pa4 As New ArrayList
    Public Pa5 As New ArrayList
    Public Pa8 As New ArrayList
    Public gltotal As Double = 0
    Public d22 As Boolean = False

    Public sect As Boolean = False
    Public bwd As Integer = 1

    ''' <summary>
    ''' InitializeComponent creates the controls held in the WithEvents fields, so it must run
    ''' before any of them is touched.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
