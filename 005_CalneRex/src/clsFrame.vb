' Declares the state of a UserControl that works with ZWCAD drawing objects: Win32 calls for
' raising a window, a drawing-changed event, size and parameter fields, and user-facing German
' message texts. The constructor only builds the child controls, so every other field starts at
' its declared default.
Imports CalneRex.My.Resources
Imports Microsoft.Win32

Imports ANTCheckReg.ZW2015
Imports ANT.GetPath
Imports ANT.Language
Imports ANT.FileTools.General
Imports ANT.FileTools.Output
Imports ANT.Log
Imports ANT.Regedit
Imports ANT.Strings
Imports ANT.ComboBox
Imports ANT.ComboFct
Imports ANT.ImportXml
Imports ANT.Registry
Imports ANT.TextBox
Imports ANT.Win32API
Imports ANT.Index
Imports ANT.FileAccess
Imports ANT.Statistics
Imports ANT.Draw
Imports ANT.Draw.Draw.CustomProperties
Imports ANT.Draw.Classes
Imports ANT.Settings

Imports ZwManaged
Imports ZwManaged.CustomObjectData.Toolkit
Imports ZwManaged.CustomObjectData.Classes

Imports Teigha.Runtime

Imports ANT_Trans.VBA.modFehler

Imports CADEvents

Partial Public Class clsFrame

    Inherits UserControl

    ' Functions to bring an icon to the front, when process is active.
#Disable Warning IDE1006 ' Naming Styles
    ''' <summary>
    ''' OpenIcon restores a minimized window, so calling it before SetForegroundWindow lets the
    ''' window reappear and also take focus.
    ''' </summary>
    Public Declare Function OpenIcon Lib "user32" (ByVal hwnd As IntPtr) As Integer
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As Integer
#Enable Warning IDE1006 ' Naming Styles

    ''' <summary>
    ''' Listeners are told through this event when the drawing changes; the handler signature comes
    ''' from DwgChangedEventHandler.
    ''' </summary>
    Public Event DwgChanged As DwgChangedEventHandler

    Public RestoreMe As Boolean = False

    Public OLk, MLk, ULk As Integer
    Public OMk, MMk, UMk As Integer
    Public ORk, MRk, URk As Integer

    Private m_dts_SubCategory, m_dts_Category As Object

    ''' <summary>
    ''' VB sizes arrays by upper bound, so this starts with one slot (index 0) and must be ReDim'd
    ''' to hold more than one entry.
    ''' </summary>
    Private DwgFiles(0) As Object
    Public Category, SubCategory As String

    ''' <summary>
    ''' An upper bound of 108 gives 109 string slots, indexes 0 to 108.
    ''' </summary>
    Dim Par(108) As String

    ''' <summary>
    ''' Three slots, indexes 0 to 2; P1a and P1b below are sized the same way.
    ''' </summary>
    Dim P1(2) As Object

    'TEXT
    Private File1 As String
    Private PrA, PrB, PrC, PrD, PrE, PrF As String

    Private RaBreite, RaHoehe As Double
    Private TeH As Integer, TeV As Integer
    Private P1a(2), P1b(2) As Object

    Private Whiped_Out As Boolean = True

    Dim Border As System.Drawing.Graphics = Nothing
    ''' <summary>
    ''' Stays Nothing until a polyline is assigned, so any use must check for Nothing first.
    ''' </summary>
    Private Bound1 As ZWCAD.ZcadLWPolyline = Nothing

#Region "Language"
    ''' <summary>
    ''' These texts are fields, not constants, so they can be replaced at run time; txTelvovanFrame
    ''' is public.
    ''' </summary>
    Private txMinHeight As String = "Minimale Höhe unterschritten!"
    Private txSmallerThen1 As String = "Kleiner als 1 nicht erlaubt"
    Private txMinWidth As String = "Minimale Breite unterschritten!"
    Private txVariants As String = "Umgebungsvariablen einstellen"
    Private txZoom As String = "Zoom auf ganze Elementgroesse"
    Private txSendToDesigner As String = "Befehle an Profildesigner senden"
    Private txPickboxSettings As String = "Pickbox-Einstellung speichern und auf Null setzen - Wegen Objektfang"
    Private txCut As String = "Hier wird Gehrung geschnitten"
    Private txCutT As String = "Klinkung der T-Stosse"
    Private txLabelScale As String = "Hier wird Beschriftungs-Massstab eingestellt"
    Private txChangeLayer As String = "Layer wechseln - TELVOVAN-Funktion"
    Private txAddDimension As String = "Hier wird bemasst"
    Private txZoomPrevious As String = "Zoom auf vorherige Einstellung"
    Private txPickbox As String = "Pickbox-Einstellung wiederherstellen"
    Private txSamePoint As String = "Achtung: Objekt wird an den gleichen Koordinaten erstellt wie zuletzt! Trotzdem Weiter?"
    Public txTelvovanFrame As String = "CALDATEC - Rahmendesigner"
    Private txCornerLeft As String = "Ansicht Ecke unten Links:"
    Private txSelectPoint As String = "Punkt im Feld wählen:"
    Private txNoBoundary As String = "Keine Umgrenzung gefunden.. "
    Private txRefresh As String = "Aktualisieren"
    Private txTakefrom As String = "Profile übernehmen"
    Private txSelectObject As String = "Objekt wählen"
#End Region

    ''' <summary>
    ''' Stays Nothing until a DataSet is assigned.
    ''' </summary>
    Private RsXml As DataSet

    ''' <summary>
    ''' InitializeComponent creates the child controls, so it must run before any code touches them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
