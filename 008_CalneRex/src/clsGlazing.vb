' A Windows Forms user control for choosing and placing glazing in GrxCAD drawings, declared as a
' partial class. It declares the on-screen controls, German prompt and message texts, datasets,
' and the point and angle state used for picking points. The constructor builds the control's
' layout through InitializeComponent, and Dispose releases the designer's component container
' before the base class cleans up. Option Explicit On means every variable used in the class must
' be declared.
Option Explicit On

Imports System.Data.OleDb
Imports GrxCAD.DatabaseServices
Imports GrxCAD.Geometry
Imports GrxCAD.EditorInput
Imports GrxCAD.ApplicationServices

Partial Public Class clsGlazing
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Listeners subscribe to this event with a handler whose signature is fixed by
    ''' DwgChangedEventHandler.
    ''' </summary>
    Public Event DwgChanged As DwgChangedEventHandler
    Public RestoreMe As Boolean = False
    ''' <summary>
    ''' Declared WithEvents, so handler methods bound with Handles clauses to cev are attached to
    ''' whatever object is assigned here and move with each new assignment.
    ''' </summary>
    Public WithEvents cev As CADEvents

    Private m_bln_UserValuesChanged As Boolean
#Region " Declarations "
    Private DsGlazing As DataSet
    Private l_dts_LinksDime As DataSet

#End Region
    Friend WithEvents rdbAnsicht As System.Windows.Forms.RadioButton
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Dim Glaze As String = ""
    Friend WithEvents Label21 As System.Windows.Forms.Label

    Private Bound1 As Polyline
    Private dbGlazePath As String = ""
    ''' <summary>
    ''' These Dim fields at class level are Private and keep the German texts for captions, prompts
    ''' and message boxes in one place.
    ''' </summary>
    Dim txGlazeProg As String = "CALDATEC-TELVOVAN Glasfüllung"
    Dim txAcadNotLoaded As String = "AutoCAD ist nicht geladen"
    ''' <summary>
    ''' txSaveOrNot and txWouldSave hold the same question text.
    ''' </summary>
    Dim txSaveOrNot As String = "Möchten Sie die noch ungesicherten Eingaben speichern?"
    Dim txNew As String = "Neu"
    Dim txBoundSelect As String = "Punkt für Umgrenzung wählen"
    Dim txPointSelect As String = "Punkte wählen"
    Dim txWouldSave As String = "Möchten Sie die noch ungesicherten Eingaben speichern?"
    Dim txDelete As String = "Löschen"
    Dim txSave As String = "Speichern"
    Dim txSaveOwnChanges As String = "Möchten Sie eigene Änderungen speichern?"
    Dim txFirstPoint As String = "Erster Punkt (Links):"
    Dim txSecondPoint As String = "Zweiter Punkt (Rechts):"
    Dim txAcadSlow As String = "AutoCAD reagiert nicht schnell genug.."
    Dim txEscape As String = "Abbruch"
    Dim txDescription As String = "Bitte eine Bezeichnung eingeben"
    ''' <summary>
    ''' Message text saying an entry with an existing name is rejected and not saved.
    ''' </summary>
    Dim txAlreadyExist As String = "Dieser Name wird bereits verwendet, bitte eine andere Bezeichnung eingeben. Der Eintrag wurde nicht gespeichert."
    ''' <summary>
    ''' Message text saying a zero value for the outer glass is not allowed and the entry is not
    ''' saved.
    ''' </summary>
    Dim txNullValue As String = "Null bei Glas aussen ist nicht zulässig. Der Eintrag wurde nicht gespeichert."


#Region " public Declarations "
    ''' <summary>
    ''' Public so code outside the control can read or set it; it starts as True, while BKSWinkel
    ''' starts at 0.0.
    ''' </summary>
    Public bksw As Boolean = True
    Public BKSWinkel As Double
#End Region

    ''' <summary>
    ''' Creates the control and lets the designer code build its child controls.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' Only GrxCAD.Runtime.Exception is caught here; any other exception from
        ' InitializeComponent passes on to the caller.
        Try
            'Das Formular dieses Bedienelements wird vom Windows Form-Designer benötigt.
            InitializeComponent()
        Catch ex As GrxCAD.Runtime.Exception
            ' After a caught CAD exception the constructor ends early, leaving only the controls
            ' that InitializeComponent had already created.
            Return
        End Try

        'Fügen Sie Initialisierungen nach dem Aufruf von InitializeComponent() hinzu.

    End Sub
    'Das UserControl überschreibt die Dispose-Methode, um die Komponentenliste zu bereinigen.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only on an explicit Dispose call, which is when it is valid to release
        ' other managed objects such as the component container.
        If disposing Then
            ' components stays Nothing unless the designer code created it, so the check prevents
            ' a null reference.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base class's cleanup runs on both paths, after the component container is handled.
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The controls are declared WithEvents so that event handlers with Handles clauses can attach
    ''' to them.
    ''' </summary>
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbGlasCategory As System.Windows.Forms.ComboBox
    Friend WithEvents cmbGlasSelection As System.Windows.Forms.ComboBox
    Friend WithEvents txtTotal As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents nmrLZR1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents nmrLZR2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents rdbProfile As System.Windows.Forms.RadioButton
    Friend WithEvents rdbPunk As System.Windows.Forms.RadioButton
    Friend WithEvents grpPunkt As System.Windows.Forms.GroupBox
    Friend WithEvents grpProfile As System.Windows.Forms.GroupBox
    Friend WithEvents btnZuruck As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnAbbrechen As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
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

    ''' <summary>
    ''' m_dts_Category and m_dts_Glaze start as Nothing and must be assigned before they are read.
    ''' </summary>
    Private m_dts_Category As DataSet
    Private m_dts_Glaze As DataSet
    ''' <summary>
    ''' Long is a 64-bit integer in VB.NET.
    ''' </summary>
    Private m_lng_FormWidth As Long
    Private Whiped_Out As Boolean
    Private m_bln_NewStart As Boolean
    ''' <summary>
    ''' pt1 and pt2 are plain Doubles that start at 0.0.
    ''' </summary>
    Private pt1 As Double
    Private pt2 As Double
    Private CAD As MBACAD
    Private GPL As GlasParameter
    Private GPR As GlasParameter
    Private angle As Double
    ''' <summary>
    ''' Point3d is a structure, so ept1 and ept2 begin at the origin (0, 0, 0) rather than Nothing.
    ''' </summary>
    Private ept1 As Point3d
    Private ept2 As Point3d
    ''' <summary>
    ''' The bound 2 gives three elements with indices 0, 1 and 2, each starting at 0.0.
    ''' </summary>
    Private DefultPoint(2) As Double
    ''' <summary>
    ''' Typed As Object, so Punkt1 and Punkt2 can hold any value and start as Nothing.
    ''' </summary>
    Private Punkt1 As Object
    Private Punkt2 As Object
    ''' <summary>
    ''' Boolean flag that starts as False.
    ''' </summary>
    Private m_bln_Zuruck As Boolean

End Class
