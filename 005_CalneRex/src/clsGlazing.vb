' Declares the state of a WinForms user control hosted in ZwCAD for glass fillings: it subscribes
' to CAD events, holds glazing data sets and German prompt texts, and keeps picked points and a
' boundary polyline. The shown members keep this state in fields and free the designer component
' container on disposal.
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.Runtime
Partial Public Class clsGlazing
    Inherits UserControl

    ''' <summary>
    ''' Handlers must match the DwgChangedEventHandler delegate signature. Subscribers are called
    ''' only when the class raises this event.
    ''' </summary>
    Public Event DwgChanged As DwgChangedEventHandler

#Region "Declares"
    ''' <summary>
    ''' Because the field is WithEvents, methods declared with "Handles cev." are attached when an
    ''' object is assigned to it and detached when it is replaced or set to Nothing.
    ''' </summary>
    Public WithEvents cev As CADEvents
    Private m_bln_UserValuesChanged As Boolean
    ''' <summary>
    ''' Dim at class level makes both data sets Private. They start as Nothing until something
    ''' assigns them.
    ''' </summary>
    Dim DsGlazing, l_dts_LinksDime As DataSet
    Friend WithEvents rdbAnsicht As System.Windows.Forms.RadioButton
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Dim Glaze As String = ""
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Private Bound1 As Polyline
    Dim dbGlazePath As String = ""
    ''' <summary>
    ''' The user-facing prompts and messages are instance fields rather than constants, so each can
    ''' be reassigned at runtime without changing the code that shows it.
    ''' </summary>
    Private txGlazeProg As String = "CALDATEC-TELVOVAN Glasfüllung"
    Private txAcadNotLoaded As String = "AutoCAD ist nicht geladen"
    Private txSaveOrNot As String = "Möchten Sie die noch ungesicherten Eingaben speichern?"
    Private txNew As String = "Neu"
    Private txBoundSelect As String = "Punkt für Umgrenzung wählen"
    Private txPointSelect As String = "Punkte wählen"
    Private txWouldSave As String = "Möchten Sie die noch ungesicherten Eingaben speichern?"
    Private txDelete As String = "Löschen"
    Private txSave As String = "Speichern"
    Private txSaveOwnChanges As String = "Möchten Sie eigene Änderungen speichern?"
    Private txFirstPoint As String = "Erster Punkt (Links):"
    Private txSecondPoint As String = "Zweiter Punkt (Rechts):"
    Private txAcadSlow As String = "AutoCAD reagiert nicht schnell genug.."
    Private txEscape As String = "Abbruch"
    Private txDescription As String = "Bitte eine Bezeichnung eingeben"
    ''' <summary>
    ''' Both rejection messages say that the entry was not saved. Any code that shows them should
    ''' return before storing.
    ''' </summary>
    Private txAlreadyExist As String = "Dieser Name wird bereits verwendet, bitte eine andere Bezeichnung eingeben. Der Eintrag wurde nicht gespeichert."
    Private txNullValue As String = "Null bei Glas aussen ist nicht zulässig. Der Eintrag wurde nicht gespeichert."

    ''' <summary>
    ''' Starts False, so nothing is restored unless a caller sets it.
    ''' </summary>
    Public RestoreMe As Boolean = False

#End Region
    Public bksw As Boolean = True
    Public BKSWinkel As Double

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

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

    Private m_dts_Category As DataSet
    Private m_dts_Glaze As DataSet
    ''' <summary>
    ''' This is a Long, so assigning a form width (an Integer) widens it without loss.
    ''' </summary>
    Private m_lng_FormWidth As Long
    Private Whiped_Out As Boolean
    Private m_bln_NewStart As Boolean
    Private pt1 As Double
    Private pt2 As Double
    Private CAD As MBACAD
    Private GPL As GlasParameter
    Private GPR As GlasParameter
    Private angle As Double
    ''' <summary>
    ''' Point3d is a value type, so ept1 and ept2 hold the origin (0,0,0) until assigned, never
    ''' Nothing.
    ''' </summary>
    Private ept1 As Point3d
    Private ept2 As Point3d
    ''' <summary>
    ''' An upper bound of 2 gives three elements, indices 0 to 2, all initialised to 0.
    ''' </summary>
    Private DefultPoint(2) As Double
    ''' <summary>
    ''' These are typed as Object, so they accept any value. Reading them needs a cast, and they are
    ''' Nothing until assigned.
    ''' </summary>
    Private Punkt1 As Object
    Private Punkt2 As Object
    Private m_bln_Zuruck As Boolean

    ''' <summary>
    ''' An exception thrown by InitializeComponent is caught and rethrown, so construction fails on
    ''' it rather than leaving designer fields Nothing.
    ''' </summary>
    Public Sub New()
        Try
            InitializeComponent()
        Catch ex As Exception
            ' Throw without an argument rethrows the same exception and keeps its original stack
            ' trace.
            Throw
        End Try
    End Sub

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only on an explicit Dispose call. On the finalizer path, managed
        ' components may already be collected, so they are not touched.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs in both paths, which releases the control's window handle and the
        ' base class resources.
        MyBase.Dispose(disposing)
    End Sub
End Class
