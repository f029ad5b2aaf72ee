' Holds the state of a Windows Forms user control that works with glass data and CAD geometry. It
' declares a drawing-change event, a CAD event source, data sets for the glass database,
' categories and selections, German prompt and message texts, child controls, and working geometry
' such as a boundary polyline and picked points. Construction runs InitializeComponent and lets
' any failure propagate unchanged. Disposal releases the component container before the base class
' cleans up.
Option Strict Off
Option Explicit On


Imports Teigha.Runtime

Imports TD = Teigha
Imports TV = Teigha.DatabaseServices
Imports TG = Teigha.Geometry
Imports System.Math
Imports Teigha.Colors

Partial Public Class clsGlazing
    Inherits System.Windows.Forms.UserControl
    Public Event DwgChanged As DwgChangedEventHandler

    ''' <summary>
    ''' Global Event Variable
    ''' </summary>
    ''' <remarks></remarks>
    Public WithEvents cev As CADEvents

    ''' <summary>
    ''' Merkt sich Werte des Dokumentes
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_bln_UserValuesChanged As Boolean

    ''' <summary>
    ''' Glasdatenbank
    ''' </summary>
    ''' <remarks></remarks>
    Dim DsGlazing As DataSet

    ''' <summary>
    ''' Links
    ''' </summary>
    ''' <remarks></remarks>
    Dim l_dts_LinksDime As DataSet
    Public RestoreMe As Boolean = False
    Friend WithEvents rdbAnsicht As System.Windows.Forms.RadioButton
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Dim Glaze As String = ""
    Friend WithEvents Label21 As System.Windows.Forms.Label

    'Glas
    Dim Bound1 As TV.Polyline
    'Global Variables
    Dim dbGlazePath As String = ""
    ''' <summary>
    ''' These German UI texts are ordinary instance fields, not constants, so each new control
    ''' starts with these defaults but code can replace them per instance.
    ''' </summary>
    Dim txGlazeProg As String = "CALDATEC-TELVOVAN Glasfüllung"
    Dim txAcadNotLoaded As String = "AutoCAD ist nicht geladen"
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
    Dim txAlreadyExist As String = "Dieser Name wird bereits verwendet, bitte eine andere Bezeichnung eingeben. Der Eintrag wurde nicht gespeichert."
    Dim txNullValue As String = "Null bei Glas aussen ist nicht zulässig. Der Eintrag wurde nicht gespeichert."

    ''' <summary>
    ''' Both fields are public so outside code can set them; BKSWinkel starts at 0 until assigned.
    ''' </summary>
    Public bksw As Boolean = True
    Public BKSWinkel As Double

    Public Sub New()
        ' Throw without an argument rethrows the original exception with its stack trace intact,
        ' so this block adds no handling and construction still fails to the caller.
        Try
            InitializeComponent()
        Catch ex As Exception
            Throw
        End Try
    End Sub

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only when disposing is True; when the finalizer calls
        ' this with False, the components are left alone and only the base class runs.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base Dispose runs last and on both paths, so the UserControl's own resources are
        ' released whatever the value of disposing.
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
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
    ''' As a Long this defaults to 0 until some code assigns a width.
    ''' </summary>
    Private m_lng_FormWidth As Long
    Private Whiped_Out As Boolean

    Dim m_bln_NewStart As Boolean
    Dim pt1 As Double
    Dim pt2 As Double

    Dim CAD As MBACAD
    Dim GPL As GlasParameter
    Dim GPR As GlasParameter
    Dim angle As Double
    Dim ept1 As TG.Point3d
    Dim ept2 As TG.Point3d
    ''' <summary>
    ''' Dim DefultPoint(2) gives three elements, indexes 0 through 2, each starting at 0.0.
    ''' </summary>
    Dim DefultPoint(2) As Double
    ''' <summary>
    ''' With Option Strict Off, these Object fields allow late-bound member calls and implicit
    ''' conversions, so type errors on them appear only at run time.
    ''' </summary>
    Dim Punkt1 As Object
    Dim Punkt2 As Object
    Dim m_bln_Zuruck As Boolean

End Class
