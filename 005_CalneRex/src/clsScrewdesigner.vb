Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Math
Imports _2D_Objekterzeugung.ZwObjectCreationMgd
Imports ZWCAD
Imports ZwEventHandler

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally runs the base Dispose even if disposing the component list throws, so the
        ' control's window handle is still released.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator

    ''' <summary>
    ''' Raised to listeners outside the control. Nothing happens if no handler is attached.
    ''' </summary>
    Public Event DwgChanged As DwgChangedEventHandler
    Public Shadows RestoreMe As Boolean = False
    ''' <summary>
    ''' Short limits the row count to 32767.
    ''' </summary>
    Public Hiralevel As Short  'Anzahl der Zeilen

    ''' <summary>
    ''' Short tops out at 32767, so connection numbers above that overflow.
    ''' </summary>
    Public Nummer As Short 'Eindeutige Nummer für jede Verbindung. Im Dialog die Nummer des aktuellen Tabs
    Public Klasse As String 'Ein oder Zweiabschnitsschrauben
    Public stufe As String 'Durchgangsloch oder Gewindelöcher

    Public Schaft As Boolean 'gibt an, ob ein Dehnschaft vorhanden ist oder nicht
    ''' <summary>
    ''' Holds a drawing group, which can outlive this panel.
    ''' </summary>
    Public Kombination As ZWCAD.ZcadGroup

    '---------------------------------------------------------
    'Konstanten zur Farbsteuerung

    Public Const Gelb As Integer = 65535
    ''' <summary>
    ''' These two values are negative, unlike the other colour constants. Arithmetic that splits a
    ''' colour into red, green and blue bytes gives no meaningful result for them.
    ''' </summary>
    Public Const Weiss As Integer = -2147483643
    Public Const Grau As Integer = -2147483633
    ''' <summary>
    ''' Colour values put red in the low byte: Rot = 255 = &amp;H0000FF, Grün = 65280 =
    ''' &amp;H00FF00, Blau = 16711680 = &amp;HFF0000. Gelb = 65535 = &amp;H00FFFF is red plus green.
    ''' </summary>
    Public Const Rot As Integer = 255
    Public Const Grün As Integer = 65280
    Public Const Blau As Integer = 16711680
    Public Const Schwarz As Integer = 0

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    'Variablendefinitionen:


    'Überwachung des Vorganges auf Probleme
    Public MsgTitle As String = txScrewdesigner

    '---------------------------------------------------------
    'Notwendige Konstante
    Public Const Pi As Double = 3.141592654 '64-Bit-Wert double

    '---------------------------------------------------------
    'Variable für verschiedene Editiermodi
    Public Runedit As Boolean 'Normalmodus: False
    ''' <summary>
    ''' Quelle für den auszutauschenden Block. Muss im Script-Verzeichnis stehen
    ''' </summary>
    Public Blocksource As String
    '---------------------------------------------------------
    ''' <summary>
    ''' DataSet, wo die aktuelle Verbindung ausgelesen wird
    ''' </summary>
    Public CurrentDB As DataSet

    ''' <summary>
    ''' Identisches Dataset zur Referenzierung bei Änderungen der Verbindung
    ''' </summary>
    Public CurrentDB1 As DataSet
    '---------------------------------------------------------
    ''' <summary>
    ''' Array, um die Datensätze in verschiedenen Subs nutzen zu können
    ''' </summary>
    Public Dr() As DataRow
    '---------------------------------------------------------
    Public DWish As String 'gewünschte Schraube
    ''' <summary>
    ''' Set before inserting, because it decides whether the connection goes into a new window.
    ''' </summary>
    Public NewIn As Boolean 'Einfügung erfolgt in ein neues Fenster 
    Public PSG As Boolean 'Flag für Parallelschenkelgarnituren
    Public Flexodouble As Boolean = False 'flexodouble-Klemmenverbindungen
    '---------------------------------------------------------
    Public gruppe As String 'Von Access übergebene Gruppe der Verbindungen
    ''' <summary>
    ''' Both names start empty and are filled before any catalogue lookup is made.
    ''' </summary>
    Public dbName As String = "" 'Datenbank mit dem eigentlichen Katalog
    Public dbName_gesp As String = "" 'Kopie des gesperrten Katalogs für die Anzeige der Werte

    '---------------------------------------------------------
    Dim Pickstyle As Int32 'Kopie des Systemwertes für Pickstyle

    '---------------------------------------------------------
    Public zurueck As Boolean = False 'Angabe, ob Bildwechsel durch Reset- oder Back-Button
    '---------------------------------------------------------
    Public AllLoaded As Boolean = False
    '---------------------------------------------------------
    Public AllLoaded2 As Boolean = True
    '---------------------------------------------------------
    Public P1() As Double = New Double(2) {}
    ''' <summary>
    ''' Same three-element layout as P1. Index 2 is the Z coordinate.
    ''' </summary>
    Public P2() As Double = New Double(2) {}
    '---------------------------------------------------------
    Private LengthErr As Boolean = False 'Fehler bei zu großer Länge
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''


    '---------------------------------------------------------
    'Anstehende offene Fenster


    '---------------------------------------------------------
    'Zusätzliche Eigenschaftsdefinitionen

    Public SchraubeBlock As ZWCAD.ZcadBlockReference
    ''' <summary>
    ''' These references, like SchraubeBlock, point to objects in the drawing. Each stays Nothing
    ''' until its block has been inserted.
    ''' </summary>
    Public Scheibe1Block As ZWCAD.ZcadBlockReference
    Public Scheibe2Block As ZWCAD.ZcadBlockReference
    Public Scheibe3Block As ZWCAD.ZcadBlockReference
    Public Scheibe4Block As ZWCAD.ZcadBlockReference
    Public Mutter1Block As ZWCAD.ZcadBlockReference
    Public Mutter2Block As ZWCAD.ZcadBlockReference

    'Language
    Dim txP1 As String = "Startpunkt der Verbindung: "
    Dim txP2 As String = "Endpunkt der Verbindung: "
    Dim txScrewdesigner As String = "CALDATEC-Schraubendesigner"

    ''' <summary>
    ''' Message texts are kept in fields so that one place changes the wording. These fields are
    ''' instance fields and are not shared between panels.
    ''' </summary>
    Dim txDbNotFound As String = "Datenbank nicht gefunden"
    Dim t_Innensechskant As String = "Innensechskant- und Innensechsrund-Schrauben"
    Dim txNothingSelected As String = "Nichts gewählt"
    Dim txPurge As String = "Bereinigen"
    Dim txErrorDatabase As String = "Fehler in der Datenbank"
    Dim txFunctionSurface As String = "Funktion: Oberfläche"

    ''' <summary>
    ''' Three elements each, indices 0 to 2, the same as P1 and P2.
    ''' </summary>
    Dim Pt3() As Double = New Double(2) {}
    Dim Pt4() As Double = New Double(2) {}

    ''' <summary>
    ''' InitializeComponent must run before any control field is read. Until then every WithEvents
    ''' field above is Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
