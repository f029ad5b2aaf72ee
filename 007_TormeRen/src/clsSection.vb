' Partial user control whose fields hold its child controls and state for section generation in
' BricsCAD. The controls are grouped boxes of radio buttons, buttons and checkboxes, plus an image
' list. The constructor builds these controls through InitializeComponent. Dispose frees the
' component container before the base control is disposed. The remaining fields hold BricsCAD
' application and document references, drawing groups, point arrays, German prompt texts and lists
' of collected objects.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class clsSection
    Inherits System.Windows.Forms.UserControl

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure MyBase.Dispose still runs if disposing the component container
        ' throws.
        Try
            ' Components are released only on explicit disposal (disposing True), not on the
            ' finalizer path; the container stays Nothing when no components were registered.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents RadioButton2_Licht As RadioButton
    Friend WithEvents RadioButton1_Achse As RadioButton
    Friend WithEvents chkDimensions As CheckBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents RadioButton_H_up As RadioButton
    Friend WithEvents RadioButton_H_down As RadioButton
    Friend WithEvents Button_H_up As Button
    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents Button_H_down As Button
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents Button_V_links As Button
    Friend WithEvents Button_V_rechts As Button
    Friend WithEvents RadioButton_V_rechts As RadioButton
    Friend WithEvents RadioButton_V_links As RadioButton
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents Label5 As Label
    Friend WithEvents CheckBox2_S_Y_N As CheckBox
    Friend WithEvents Label6 As Label
    Friend WithEvents CheckBox_zentrieren As CheckBox

    ''' <summary>
    ''' COM references into BricsCAD: the application object and a document, held together for
    ''' drawing work.
    ''' </summary>
    Private Acad As BricscadApp.AcadApplication
    Private myDoc As BricscadApp.AcadDocument

    ''' <summary>
    ''' VB array bounds are inclusive, so this gives one row (index 0) with 23 columns (indexes 0 to
    ''' 22).
    ''' </summary>
    Dim m_str_Parameters(0, 22) As String
    Dim m_dts_DrawingListDWGBMP As DataSet
    Dim m_dts_ParamStringTable As DataSet

    Public AllBlk As New ArrayList
    Public AllValues As New ArrayList
    'Wird verwendet um DwgOpenChanged Problem zu fixen
    Public RestoreMe As Boolean = False

    Dim SL As Boolean
    ''' <summary>
    ''' SLDirections alone starts True; SL, BottomAlign and CentreAlign default to False.
    ''' </summary>
    Dim SLDirections As Boolean = True
    Dim BottomAlign As Boolean
    Dim CentreAlign As Boolean

    Dim DrawingName As String
    ''' <summary>
    ''' German prompt texts for point input; the title string is public so it can be read or
    ''' replaced from outside.
    ''' </summary>
    Dim txFirstPoint As String = "Erster Punkt:"
    Dim txSecondPoint As String = "Nächster Punkt:"
    Dim txInsertPoint As String = "Einfügepunkt angeben: "
    Public txTitleSection As String = "ANTLOG - Schnittgenerierung"

    Dim AcGruppe As BricscadDb.AcadGroup
    Dim AcGrpSection As BricscadDb.AcadGroup

    Dim xUpdate As Boolean = False
    Public ind As Short
    Public BlkIns As Integer = 0
    Public BlkIns2 As Integer = 0
    Public Lage As String
    Dim PT() As Double
    Dim SP1() As Double
    Dim SP2() As Double
    Dim Profil1 As Object
    Dim Profil2 As Object
    Dim Profil3 As Object
    ''' <summary>
    ''' Explicitly Nothing, so the array has no elements until it is assigned.
    ''' </summary>
    Dim bData() As String = Nothing
    Dim BName As String
    Dim vLnR As Boolean
    Dim vOnU As Boolean
    'Add 31.12.2015
    Dim bksw As Boolean = True
    Public ObjGlassList As New System.Collections.ArrayList
    Public ObjDimList As New System.Collections.ArrayList
    Public ObjGlass As Object()
    Public ObjectList As New System.Collections.ArrayList
    Public BKSWinkel As Double = 0
    Public Pa4 As New ArrayList
    Public Pa5 As New ArrayList
    Public Pa8 As New ArrayList
    Public gltotal As Double = 0
    Public d22 As Boolean = False
    Public sect As Boolean = False
    ''' <summary>
    ''' bwd starts at 1, unlike the other public counters, which start at 0.
    ''' </summary>
    Public bwd As Integer = 1

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
