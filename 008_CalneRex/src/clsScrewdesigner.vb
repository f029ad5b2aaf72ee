' Holds the state of a Windows Forms user control that works against a Gcad drawing through its
' application object and event source, plus two DataSets and their selected rows. Block references
' for screw, washers and nuts, points and flags sit in public fields that any caller can read or
' set. The constructor builds the designer controls first and then takes the message title from
' the German text field. Dispose frees the designer container before handing off to the base
' control.
Imports GcadVbaLib
Imports CalneRex.mdlDB
Imports CalneRex.mdlAutofunktionen
Imports CalneRex.mdlModWerkzeuge


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Listeners attach with AddHandler or a Handles clause, and their signature must match
    ''' DwgChangedEventHandler.
    ''' </summary>
    Public Event DwgChanged As DwgChangedEventHandler
    Public RestoreMe As Boolean = False
    ''' <summary>
    ''' With WithEvents, any Handles clause for cev moves to whatever object is assigned next, and
    ''' it stops when the field is set to Nothing.
    ''' </summary>
    Friend WithEvents cev As CADEvents
    Public Hiralevel As Short
    Public Nummer As Integer
    Public Klasse As String
    Public stufe As String
    Public Schaft As Boolean
    Public Kombination As GcadGroup

    '///////////////////////////////////////////////////////////////////////////////
    'Konstanten für Farben
    '//////////////////////////////////////////////////////////////////////////////

    Public Const Gelb = 65535
    Public Const Grau = -2147483633
    ''' <summary>
    ''' Colour values use the low byte for red, the next for green and the high byte for blue, so
    ''' Gelb's 65535 (&amp;HFFFF) is Rot plus Grün.
    ''' </summary>
    Public Const Rot = &HFF
    Public Const Grün = &HFF00
    Public Const Blau = &HFF0000
    Public Const Schwarz = &H0

    '///////////////////////////////////////////////////////////////////////////////
    'Konstanten
    '//////////////////////////////////////////////////////////////////////////////


    Public MsgTitle As String
    ''' <summary>
    ''' This Const has no type, so it is inferred as Double. It is rounded to nine decimals and
    ''' differs from Math.PI after that.
    ''' </summary>
    Public Const Pi = 3.141592654

    Public Runedit As Boolean
    Public Blocksource As String
    Public CurrentDB As DataSet

    Public CurrentDB1 As DataSet

    ''' <summary>
    ''' Holds no array until a value is assigned, so reading it before then gives Nothing.
    ''' </summary>
    Public Dr() As DataRow
    Public DWish As String
    Public NewIn As Boolean
    Public PSG As Boolean
    Public Flexodouble As Boolean = False

    Public gruppe As String
    Public dbName As String = ""
    Public dbName_gesp As String = ""
    Private Pickstyle As Integer
    Public zurueck As Boolean = False
    Public AllLoaded As Boolean = False
    Public AllLoaded2 As Boolean = True

    ''' <summary>
    ''' A VB bound of 2 gives three elements, indices 0 to 2, and the same holds for P2, Pt3 and
    ''' Pt4.
    ''' </summary>
    Public P1(2) As Double
    Public P2(2) As Double
    Private LengthErr As Boolean = False
    ''' <summary>
    ''' As a WithEvents field, any Handles clauses for the application's events bind to whichever
    ''' instance is assigned here.
    ''' </summary>
    Friend WithEvents AutoCAD As GcadApplication

    ''' <summary>
    ''' These seven references start as Nothing.
    ''' </summary>
    Public SchraubeBlock As GcadBlockReference
    Public Scheibe1Block As GcadBlockReference
    Public Scheibe2Block As GcadBlockReference
    Public Scheibe3Block As GcadBlockReference
    Public Scheibe4Block As GcadBlockReference
    Public Mutter1Block As GcadBlockReference
    Public Mutter2Block As GcadBlockReference

#Region "Translation"
    'Übersetzungen //////////////////////////////////////////////////////////////////////////////////////////
    Private txP1 As String = "Startpunkt der Verbindung: "
    Private txP2 As String = "Endpunkt der Verbindung: "
    Private txScrewdesigner As String = "CALDATEC-Schraubendesigner"
    Private txDbNotFound As String = "Datenbank nicht gefunden"
    Private t_Innensechskant As String = "Innensechskant- und Innensechsrund-Schrauben"
    Private txNothingSelected As String = "Nichts gewählt"
    Private txPurge As String = "Bereinigen"
    Private txErrorDatabase As String = "Fehler in der Datenbank"
    Private txFunctionSurface As String = "Funktion: Oberfläche"

#End Region

    Private Pt3(2) As Double
    Private Pt4(2) As Double

    Public Sub New()
        InitializeComponent()
        ' Runs after InitializeComponent, so the title is set only once the designer controls
        ' exist.
        MsgTitle = txScrewdesigner
    End Sub

    'Das UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure MyBase.Dispose runs even if disposing the component container throws.
        Try
            ' When disposing is False, the container is left alone and only the base class is
            ' called.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' These WithEvents fields let Handles clauses follow the designer's controls once
    ''' InitializeComponent assigns them.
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

End Class
