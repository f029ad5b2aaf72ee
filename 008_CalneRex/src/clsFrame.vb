' Declares the designer half of a Windows Forms user control: the fields for its buttons, text
' boxes, labels, image lists, group boxes and tab pages, a DwgChanged event, two user32 window
' functions, and private state for points, sizes, divisions, a polyline boundary and an XML
' DataSet. The constructor calls InitializeComponent, and the control fields are meant to be used
' only after that call. Dispose frees the components container before the base control disposes
' itself. The German message strings are instance fields, so each control instance holds its own
' reassignable copy.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class clsFrame
    Inherits System.Windows.Forms.UserControl

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base class is disposed even if disposing the component
        ' container throws.
        Try
            ' disposing is False when the call comes from finalization, where other managed
            ' objects must not be touched; components stays Nothing when no container-owned
            ' component was ever added.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base UserControl releases its own resources here, after the owned components, so
            ' that the child parts are gone before the control itself.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets event procedures attach through Handles clauses, and Friend gives the rest
    ''' of the assembly access to each control; every field here starts as Nothing until the control
    ''' objects are created and assigned.
    ''' </summary>
    Friend WithEvents BtEscape As System.Windows.Forms.Button
    Friend WithEvents btDraw As System.Windows.Forms.Button
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    ''' <summary>
    ''' Nine picture buttons are declared in the order 1, 4, 7, 2, 5, 8, 3, 6, 9; the declaration
    ''' order has no effect on layout or behaviour.
    ''' </summary>
    Friend WithEvents btPic1 As System.Windows.Forms.Button
    Friend WithEvents btPic4 As System.Windows.Forms.Button
    Friend WithEvents btPic7 As System.Windows.Forms.Button
    Friend WithEvents btPic2 As System.Windows.Forms.Button
    Friend WithEvents btPic5 As System.Windows.Forms.Button
    Friend WithEvents btPic8 As System.Windows.Forms.Button
    Friend WithEvents btPic3 As System.Windows.Forms.Button
    Friend WithEvents btPic6 As System.Windows.Forms.Button
    Friend WithEvents btPic9 As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' These boxes hold raw text only, so any number entered must be parsed and checked before it
    ''' is used as a size or a division count.
    ''' </summary>
    Friend WithEvents txtTeilungH As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtMassH As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtBreite As System.Windows.Forms.TextBox
    Friend WithEvents txtMassV As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtTeilungV As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtHoehe As System.Windows.Forms.TextBox
    Friend WithEvents txtOb1 As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtLi1 As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtRe1 As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtUn1 As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtHo1 As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtVe1 As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents btOb As System.Windows.Forms.Button
    Friend WithEvents btLi As System.Windows.Forms.Button
    Friend WithEvents btRe As System.Windows.Forms.Button
    Friend WithEvents btUn As System.Windows.Forms.Button
    Friend WithEvents btHo As System.Windows.Forms.Button
    Friend WithEvents btVe As System.Windows.Forms.Button
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents btObS As System.Windows.Forms.Button
    Friend WithEvents btLiS As System.Windows.Forms.Button
    Friend WithEvents btReS As System.Windows.Forms.Button
    Friend WithEvents btUnS As System.Windows.Forms.Button
    Friend WithEvents btHoS As System.Windows.Forms.Button
    Friend WithEvents btVeS As System.Windows.Forms.Button
    Friend WithEvents txtTrans1 As System.Windows.Forms.TextBox
    Friend WithEvents txtTrans2 As System.Windows.Forms.TextBox
    Friend WithEvents txtOb2 As System.Windows.Forms.TextBox
    Friend WithEvents txtLi2 As System.Windows.Forms.TextBox
    Friend WithEvents txtRe2 As System.Windows.Forms.TextBox
    Friend WithEvents txtUn2 As System.Windows.Forms.TextBox
    Friend WithEvents txtHo2 As System.Windows.Forms.TextBox
    Friend WithEvents txtVe2 As System.Windows.Forms.TextBox
    Friend WithEvents chkMixed As System.Windows.Forms.CheckBox
    Friend WithEvents btnGetPoint As System.Windows.Forms.Button
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtPoint1 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents chkDimensions As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents txtDimStyle As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents txtScale As System.Windows.Forms.TextBox
    Friend WithEvents ChkClose As System.Windows.Forms.CheckBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtPoint2 As System.Windows.Forms.TextBox
    Friend WithEvents btnGetPoint2 As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents btnScriptSave As System.Windows.Forms.Button
    Friend WithEvents btnScriptGet As System.Windows.Forms.Button
    Friend WithEvents txtXmlFile As System.Windows.Forms.TextBox
    Friend WithEvents lblOffset As System.Windows.Forms.Label
    Friend WithEvents txtOffset As System.Windows.Forms.TextBox
    Friend WithEvents chkKlinkung As System.Windows.Forms.CheckBox
    Friend WithEvents btnReset As System.Windows.Forms.Button
    Friend WithEvents ButtonRefresh As System.Windows.Forms.Button
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents ButtonCopyP As System.Windows.Forms.Button
    ''' <summary>
    ''' One TabControl holds two pages, a frame page and a layer page, and each page hosts its own
    ''' group of inputs.
    ''' </summary>
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPageFrame As System.Windows.Forms.TabPage
    Friend WithEvents TabPageLayer As System.Windows.Forms.TabPage
    Friend WithEvents GroupBoxLayers As System.Windows.Forms.GroupBox
    Friend WithEvents TextBoxLay6 As System.Windows.Forms.TextBox
    Friend WithEvents ButtonLay6 As System.Windows.Forms.Button
    Friend WithEvents TextBoxLay5 As System.Windows.Forms.TextBox
    Friend WithEvents ButtonLay5 As System.Windows.Forms.Button
    Friend WithEvents TextBoxLay4 As System.Windows.Forms.TextBox
    Friend WithEvents ButtonLay4 As System.Windows.Forms.Button
    Friend WithEvents TextBoxLay3 As System.Windows.Forms.TextBox
    Friend WithEvents ButtonLay3 As System.Windows.Forms.Button
    Friend WithEvents TextBoxLay2 As System.Windows.Forms.TextBox
    Friend WithEvents ButtonLay2 As System.Windows.Forms.Button
    Friend WithEvents TextBoxLay1 As System.Windows.Forms.TextBox
    Friend WithEvents ButtonLay1 As System.Windows.Forms.Button
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents btS6 As System.Windows.Forms.Button
    Friend WithEvents btS5 As System.Windows.Forms.Button
    Friend WithEvents bt6 As System.Windows.Forms.Button
    Friend WithEvents btS4 As System.Windows.Forms.Button
    Friend WithEvents bt5 As System.Windows.Forms.Button
    Friend WithEvents btS3 As System.Windows.Forms.Button
    Friend WithEvents bt4 As System.Windows.Forms.Button
    Friend WithEvents btS2 As System.Windows.Forms.Button
    Friend WithEvents bt3 As System.Windows.Forms.Button
    Friend WithEvents btS1 As System.Windows.Forms.Button
    Friend WithEvents bt2 As System.Windows.Forms.Button
    Friend WithEvents bt1 As System.Windows.Forms.Button
    Friend WithEvents Label18 As System.Windows.Forms.Label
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
    ''' The handlers follow the signature of the DwgChangedEventHandler delegate; RaiseEvent on this
    ''' event does nothing when no handler is attached.
    ''' </summary>
    Public Event DwgChanged As DwgChangedEventHandler

    ''' <summary>
    ''' Declare with Lib "user32" binds to the Win32 functions of those names: OpenIcon restores a
    ''' minimized window and SetForegroundWindow brings a window to the front, and each returns
    ''' nonzero on success and takes a raw window handle.
    ''' </summary>
    Public Declare Function OpenIcon Lib "user32" (ByVal hwnd As IntPtr) As Integer
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As Integer
#Region "Load Form"
    ''' <summary>
    ''' Starts False, and the flag stays False until code assigns it.
    ''' </summary>
    Public RestoreMe As Boolean = False
    ''' <summary>
    ''' Nine public integers, all starting at 0; being Public fields, outside code can read or
    ''' overwrite them at any time.
    ''' </summary>
    Public OLk As Integer
    Public MLk As Integer
    Public ULk As Integer
    Public OMk As Integer
    Public MMk As Integer
    Public UMk As Integer
    Public ORk As Integer
    Public MRk As Integer
    Public URk As Integer
    ''' <summary>
    ''' Typed As Object, so member calls on these two fields are late-bound and resolved only at run
    ''' time.
    ''' </summary>
    Private m_dts_SubCategory As Object
    Private m_dts_Category As Object
    Public Category As String
    Public SubCategory As String
    ''' <summary>
    ''' Bounds 0 To 108 give 109 elements; each starts as Nothing, not as an empty string, until it
    ''' is assigned.
    ''' </summary>
    Private Par(0 To 108) As String
    ''' <summary>
    ''' With no As clause, this is a three-element Object array indexed 0 to 2, and every slot
    ''' starts as Nothing.
    ''' </summary>
    Private P1(0 To 2)
    Private File1 As String
    Private PrA As String
    Private PrB As String
    Private PrC As String
    Private PrD As String
    Private PrE As String
    Private PrF As String

    ''' <summary>
    ''' Both doubles start at 0 until they are set.
    ''' </summary>
    Private RaBreite As Double
    Private RaHoehe As Double

    ''' <summary>
    ''' Both integers start at 0, so any division by them needs a prior assignment or a check.
    ''' </summary>
    Private TeH As Integer
    Private TeV As Integer
    ''' <summary>
    ''' Two separate three-element Object arrays, indexed 0 to 2, declared in a single statement.
    ''' </summary>
    Private P1a(0 To 2), P1b(0 To 2)
    ''' <summary>
    ''' Initialised to True rather than to the Boolean default of False.
    ''' </summary>
    Private Whiped_Out As Boolean = True
    ''' <summary>
    ''' Starts as Nothing; code must assign a Graphics object before drawing through it.
    ''' </summary>
    Private Border As Graphics = Nothing
    ''' <summary>
    ''' Holds a lightweight polyline object from GcadVbaLib and starts as Nothing, so each use needs
    ''' a prior assignment or a Nothing check.
    ''' </summary>
    Private Bound1 As GcadVbaLib.GcadLWPolyline = Nothing
#End Region

#Region "CAD Events"

#End Region

#Region "Texte"
    ''' <summary>
    ''' These are fields rather than constants, so their texts can be reassigned at run time; only
    ''' txTelvovanFrame is Public, and the others are visible inside this class alone.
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
    ''' <summary>
    ''' Public, so the hosting code can read or replace this caption text.
    ''' </summary>
    Public txTelvovanFrame As String = "CALDATEC - Rahmendesigner"
    Private txCornerLeft As String = "Ansicht Ecke unten Links:"
    Private txSelectPoint As String = "Punkt im Feld wählen:"
    Private txNoBoundary As String = "Keine Umgrenzung gefunden.. "
    Private txRefresh As String = "Aktualisieren"
    Private txTakefrom As String = "Profile übernehmen"
    Private txSelectObject As String = "Objekt wählen"
#End Region


#Region "XML File"
    ''' <summary>
    ''' Remains Nothing until a DataSet is created or loaded into it, so any access to its tables
    ''' needs one first.
    ''' </summary>
    Private RsXml As DataSet
#End Region

    ''' <summary>
    ''' Any code added to this constructor must come after InitializeComponent, since the control
    ''' fields are still Nothing before that call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
