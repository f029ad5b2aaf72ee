' Declares a Windows Forms user control for a BricsCAD frame designer, with its text boxes, state
' fields and German message texts. The constructor builds the controls through
' InitializeComponent, and Dispose releases the component container before the base control. Two
' shared wrappers turn a Long window handle into an IntPtr and call the user32 functions OpenIcon
' and SetForegroundWindow, so callers can restore and raise a window. A public DwgChanged event
' lets other code subscribe.
Imports System.Runtime.InteropServices

Imports BricscadApp
Imports BricscadDb
Imports BricscadEditor
Imports BricscadGeometry
Imports CadAddIns

Imports CALDATEC_diverse.TELVOVAN_Log
Imports CALDATEC_Vectors.Vectors
Imports CALDATEC_Polyline.Polyline

'========================================================= Befehl Frame  Rahmendesigner ==================================================

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class clsFrame
    Inherits System.Windows.Forms.UserControl

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure MyBase.Dispose still runs if disposing the component container
        ' throws.
        Try
            ' The container is released only on the explicit disposing path, not from a finalizer,
            ' and is skipped when no components were created.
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
    ''' WithEvents lets handlers bind to these controls with Handles clauses, and each of txt1 to
    ''' txt6 has a txt1b to txt6b partner declared below.
    ''' </summary>
    Friend WithEvents txt6 As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents txt5 As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents txt4 As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents txt3 As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents txt2 As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents txt1 As System.Windows.Forms.TextBox
    Friend WithEvents txt6b As System.Windows.Forms.TextBox
    Friend WithEvents txt5b As System.Windows.Forms.TextBox
    Friend WithEvents txt4b As System.Windows.Forms.TextBox
    Friend WithEvents txt3b As System.Windows.Forms.TextBox
    Friend WithEvents txt2b As System.Windows.Forms.TextBox
    Friend WithEvents txt1b As System.Windows.Forms.TextBox

    ''' <summary>
    ''' In a 32-bit process, New IntPtr(Long) throws OverflowException when hwnd is outside the
    ''' Int32 range, and the Integer result comes back widened to Long, nonzero when the window was
    ''' restored.
    ''' </summary>
    Public Shared Function OpenIcon(ByVal hwnd As Long) As Long
        Return NativeOpenIcon(New IntPtr(hwnd))
    End Function

    Private Declare Function NativeOpenIcon Lib "user32" Alias "OpenIcon" (ByVal hwnd As IntPtr) As Integer

    ''' <summary>
    ''' Uses the same handle conversion as OpenIcon, and the Integer result comes back as Long,
    ''' nonzero when Windows brought the window to the foreground.
    ''' </summary>
    Public Shared Function SetForegroundWindow(ByVal hwnd As Long) As Long
        Return NativeSetForegroundWindow(New IntPtr(hwnd))
    End Function

    Private Declare Function NativeSetForegroundWindow Lib "user32" Alias "SetForegroundWindow" (ByVal hwnd As IntPtr) As Integer

    ''' <summary>
    ''' Subscribers attach with AddHandler, and the handler signature comes from
    ''' DwgChangedEventHandler.
    ''' </summary>
    Public Event DwgChanged As DwgChangedEventHandler
    Public RestoreMe As Boolean = False
    ''' <summary>
    ''' Nine Integer fields in three rows of three, each starting at 0.
    ''' </summary>
    Public OLk, MLk, ULk As Integer
    Public OMk, MMk, UMk As Integer
    Public ORk, MRk, URk As Integer
    ''' <summary>
    ''' These are typed As Object, so member access on them is late bound.
    ''' </summary>
    Dim m_dts_SubCategory As Object
    Dim m_dts_Category As Object

    '*** Kopietexte "Hic mutabilis est liber" f. clsFrame ***

    Public Category As String
    Public SubCategory As String
    ''' <summary>
    ''' Bounds of 0 To 108 give 109 string slots, each Nothing until assigned.
    ''' </summary>
    Dim Par(0 To 108) As String
    ''' <summary>
    ''' Arrays declared without a type are Object arrays, and 0 To 2 gives three elements, as with
    ''' P1a and P1b.
    ''' </summary>
    Dim P1(0 To 2)
    Dim File1 As String
    Dim PrA, PrB, PrC, PrD, PrE, PrF As String
    Dim RaBreite As Double
    Dim RaHoehe As Double
    Dim TeH As Integer
    Dim TeV As Integer
    Dim P1a(0 To 2)
    Dim P1b(0 To 2)
    ''' <summary>
    ''' This flag starts True, unlike RestoreMe, which starts False.
    ''' </summary>
    Dim Whiped_Out As Boolean = True
    Dim Border As Graphics = Nothing
    ''' <summary>
    ''' This stays Nothing until a polyline is assigned, so code must check it before use.
    ''' </summary>
    Dim Bound1 As AcadLWPolyline = Nothing


    ''' <summary>
    ''' German message and prompt texts are kept as fields, and only txTelvovanFrame is Public, so
    ''' outside code can read or replace it.
    ''' </summary>
    Dim txMinHeight As String = "Minimale Höhe unterschritten!"
    Dim txSmallerThen1 As String = "Kleiner als 1 nicht erlaubt"
    Dim txMinWidth As String = "Minimale Breite unterschritten!"
    Dim txVariants As String = "Umgebungsvariablen einstellen"
    Dim txZoom As String = "Zoom auf ganze Elementgroesse"
    Dim txSendToDesigner As String = "Befehle an Profildesigner senden"
    Dim txPickboxSettings As String = "Pickbox-Einstellung speichern und auf Null setzen - Wegen Objektfang"
    Dim txCut As String = "Hier wird Gehrung geschnitten"
    Dim txCutT As String = "Klinkung der T-Stosse"
    Dim txLabelScale As String = "Hier wird Beschriftungs-Massstab eingestellt"
    Dim txChangeLayer As String = "Layer wechseln - TELVOVAN-Funktion"
    Dim txAddDimension As String = "Hier wird bemasst"
    Dim txZoomPrevious As String = "Zoom auf vorherige Einstellung"
    Dim txPickbox As String = "Pickbox-Einstellung wiederherstellen"
    Dim txSamePoint As String = "Achtung: Objekt wird an den gleichen Koordinaten erstellt wie zuletzt! Trotzdem Weiter?"
    Public txTelvovanFrame As String = "CALDATEC - Rahmendesigner"
    Dim txCornerLeft As String = "Ansicht Ecke unten Links:"
    Dim txSelectPoint As String = "Punkt im Feld wählen:"
    Dim txNoBoundary As String = "Keine Umgrenzung gefunden.. "
    Dim txRefresh As String = "Aktualisieren"
    Dim txTakefrom As String = "Profile übernehmen"
    Dim txSelectObject As String = "Objekt wählen"
    ''' <summary>
    ''' This holds Nothing until a DataSet is assigned.
    ''' </summary>
    Dim RsXml As Data.DataSet

    ''' <summary>
    ''' InitializeComponent has to run first so the controls declared above exist before any other
    ''' code uses them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
