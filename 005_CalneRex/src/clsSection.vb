' Declares a Windows Forms user control that carries the options and working state for generating
' sections in a ZWCAD drawing. The designer-managed controls are WithEvents fields, so their
' Handles clauses bind automatically once the constructor has built them. Dispose tears down the
' component container before the base control. The remaining fields keep state between operations:
' CAD interop handles, a parameter buffer, datasets, group references, point arrays and ArrayLists
' collecting blocks, values and created objects.
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Colors

Imports System.Collections.Generic
Imports System.Math
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class clsSection
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes MyBase.Dispose run even if disposing the component container throws.
        Try
            ' The container is released only on an explicit Dispose call (disposing True), and the
            ' Nothing check covers a container that was never created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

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
    ''' Acad and myDoc hold COM interop handles to the ZWCAD application and a document, so calls
    ''' through them go across COM.
    ''' </summary>
    Dim Acad As ZWCAD.ZcadApplication
    Dim myDoc As ZWCAD.ZcadDocument

    ''' <summary>
    ''' The bounds (0, 22) give one row of 23 string slots, indices 0 through 22.
    ''' </summary>
    Dim m_str_Parameters(0, 22) As String ' Zwischenspeicher Array mit allen notwendigen Parametern
    Dim m_dts_DrawingListDWGBMP As DataSet ' DataSet mit Profildaten
    Dim m_dts_ParamStringTable As DataSet
    Public AllBlk As New ArrayList
    Public AllValues As New ArrayList

    ''' <summary>
    ''' Subscribers receive the arguments defined by the DwgChangedEventHandler delegate.
    ''' </summary>
    Public Event DwgChanged As DwgChangedEventHandler
    Public RestoreMe As Boolean = False

    ''' <summary>
    ''' Because cev is WithEvents, assigning a CADEvents instance wires any Handles clauses for its
    ''' events, and reassigning it moves them to the new instance.
    ''' </summary>
    Friend WithEvents cev As CADEvents
    Dim SL As Boolean
    Dim SLDirections As Boolean = True
    Dim BottomAlign As Boolean
    Dim CentreAlign As Boolean
    Dim DrawingName As String
    ''' <summary>
    ''' The prompt strings are instance fields rather than constants, so they can be replaced at run
    ''' time.
    ''' </summary>
    Dim txFirstPoint As String = "Erster Punkt:"
    Dim txSecondPoint As String = "Nächster Punkt:"
    Dim txInsertPoint As String = "Einfügepunkt angeben: "
    Public txTitleSection As String = "ANTLOG - Schnittgenerierung"

    Dim AcGruppe As ZWCAD.ZcadGroup
    Dim AcGrpSection As ZWCAD.ZcadGroup

    Dim xUpdate As Boolean = False
    Public ind As Short
    Public BlkIns As Integer = 0
    Public BlkIns2 As Integer = 0
    Public Lage As String
    Dim PT() As Double
    Dim SP1() As Double
    Dim SP2() As Double
    ''' <summary>
    ''' Declared without a type, so Profil3 is Object and member access on it is late-bound.
    ''' </summary>
    Dim Profil3
    ''' <summary>
    ''' bData starts as Nothing, so it must be checked before it is indexed.
    ''' </summary>
    Dim bData() As String = Nothing
    Dim BName As String
    Dim vLnR As Boolean
    Dim vOnU As Boolean
    Dim bksw As Boolean = True
    Public ObjGlassList As New ArrayList
    Public ObjDimList As New ArrayList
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
    ''' Field initializers such as the ArrayLists run before this body, so they already exist while
    ''' the controls are being built.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
