' Designer half of a WinForms user control that works with BricsCAD drawings. It releases the
' component container on disposal and declares the controls. It also holds public state that other
' methods read and write: drawing objects, data sets, picked points and flags. Private string
' fields supply German prompt and message texts. New sets the message title and then builds the
' controls, so the control fields stay Nothing until InitializeComponent has run.
Imports BricscadApp
Imports BricscadDb
Imports Teigha.Core
Imports Teigha.DatabaseServices
Imports System.Runtime.InteropServices.Marshal
Imports System.Data.OleDb

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base class disposes even if disposing the component container
        ' throws.
        Try
            ' Owned components are released only on an explicit Dispose (disposing True), not when
            ' called from finalization.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls; assigning a new instance moves the
    ''' bindings to it.
    ''' </summary>
    Friend WithEvents Image8 As System.Windows.Forms.PictureBox
    Friend WithEvents Image7 As System.Windows.Forms.PictureBox
    Friend WithEvents Image6 As System.Windows.Forms.PictureBox
    Friend WithEvents Image5 As System.Windows.Forms.PictureBox
    Friend WithEvents Image4 As System.Windows.Forms.PictureBox
    Friend WithEvents Image3 As System.Windows.Forms.PictureBox
    Friend WithEvents Image2 As System.Windows.Forms.PictureBox
    Friend WithEvents Image1 As System.Windows.Forms.PictureBox
    Friend WithEvents Blockname6 As System.Windows.Forms.Label
    Friend WithEvents Blockname5 As System.Windows.Forms.Label
    Friend WithEvents Blockname4 As System.Windows.Forms.Label
    Friend WithEvents _Label1_0 As System.Windows.Forms.Label
    Friend WithEvents _Label1_1 As System.Windows.Forms.Label
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ImageListIcon As System.Windows.Forms.ImageList
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ButtonFinish As System.Windows.Forms.Button
    Friend WithEvents ToolStrip3 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonEdit As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator

    Public Event DwgChanged As DwgChangedEventHandler
    Public RestoreMe As Boolean = False

    ''' <summary>
    ''' Because it is WithEvents, replacing this object detaches handlers from the old instance and
    ''' attaches them to the new one.
    ''' </summary>
    Friend WithEvents cev As CADEvents

    Public Hiralevel As Short
    Public Nummer As Integer
    Public Klasse As String

    Public stufe As String
    Public Schaft As Boolean
    Public Kombination As AcadGroup


    Public Const Grau = &H80000010
    Public Const Rot = &HFF
    Public Const Grün = &HFF00
    Public Const Blau = &HFF0000
    Public Const Schwarz = 0

    ''' <summary>
    ''' MsgTitle: txScrewdesigner is declared further down and still Nothing here, so New sets it
    ''' again.
    ''' </summary>
    Public MsgTitle As String = txScrewdesigner

    Public Const Pi = 3.141592654

    Public Runedit As Boolean

    Public Blocksource As String

    ''' <summary>
    ''' In VB this declaration gives both names the DataSet type, not only the last one.
    ''' </summary>
    Public CurrentDB, CurrentDB1 As DataSet
    Public NewIn As Boolean
    Public PSG As Boolean
    Public Flexodouble As Boolean = False
    Public gruppe As String
    Public dbName As String = ""
    Public dbName_gesp As String = "" 'für die gespeicherten Sätze 

    Private Pickstyle As Integer


    Public zurueck As Boolean = False

    ''' <summary>
    ''' The two load flags start with opposite values, so code testing them sees different defaults
    ''' before anything assigns them.
    ''' </summary>
    Public AllLoaded As Boolean = False
    Public AllLoaded2 As Boolean = True


    ''' <summary>
    ''' Each point array has three elements, indices 0 to 2.
    ''' </summary>
    Public P1(2) As Double
    Public P2(2) As Double

    Private LengthErr As Boolean = False

    ' Anbieten des Datenbankinhaltes
    Public Dr() As DataRow

    Public DWish As String


    ''' <summary>
    ''' These block references stay Nothing until assigned, so code using them must check before
    ''' access.
    ''' </summary>
    Public SchraubeBlock As AcadBlockReference
    Public Scheibe1Block As AcadBlockReference
    Public Scheibe2Block As AcadBlockReference
    Public Scheibe3Block As AcadBlockReference
    Public Scheibe4Block As AcadBlockReference
    Public Mutter1Block As AcadBlockReference
    Public Mutter2Block As AcadBlockReference

    ''' <summary>
    ''' Class-level Dim makes these private instance fields, initialized in declaration order when
    ''' the object is constructed.
    ''' </summary>
    Dim txP1 As String = "Startpunkt der Verbindung: "
    Dim txP2 As String = "Endpunkt der Verbindung: "

    Dim txScrewdesigner As String = "CALDATEC-Schraubendesigner"
    Dim txDbNotFound As String = "Datenbank nicht gefunden"
    Dim t_Innensechskant As String = "Innensechskant- und Innensechsrund-Schrauben"
    Dim txNothingSelected As String = "Nichts gewählt"
    Dim txPurge As String = "Bereinigen"
    Dim txErrorDatabase As String = "Fehler in der Datenbank"
    Dim txFunctionSurface As String = "Funktion: Oberfläche"

    Dim Pt3(2) As Double
    Dim Pt4(2) As Double

    Public Sub New()
        ' Field initializers have finished before this body runs, so txScrewdesigner now holds its
        ' text and the title gets a real value.
        MsgTitle = txScrewdesigner
        InitializeComponent()
    End Sub

End Class
