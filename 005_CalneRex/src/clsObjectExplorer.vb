' Holds the state and shutdown logic of a Windows Forms user control that works against a ZWCAD
' document. It keeps references to the CAD application, the document and one entity, plus a worker
' thread, filter and fast-search lists, and block and group counters. It also raises a DwgChanged
' event and stores German default labels for its interface. The constructor builds the controls
' through InitializeComponent, so the designer fields below stay Nothing until it has run.
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Security.Permissions

Imports ZW3D.ZcadConst
Imports ZWCAD
Imports ZW3D

Imports System
Imports System.Threading
Imports System.Threading.Thread
Imports System.Drawing.Graphics
Imports System.Drawing.Drawing2D

Imports Microsoft.Win32

Imports CalneRex.ModZBlock
Imports CalneRex.ModZBlockAttributes
Imports CalneRex.TELVOVAN_CustomEntity
Imports CalneRex.clsProcessEvents

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class clsObjectExplorer
    Inherits System.Windows.Forms.UserControl

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base class is disposed even if disposing the component
        ' container throws.
        Try
            ' When disposing is False the call comes from finalization, so managed components are
            ' left alone. A container that was never created is skipped.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' This runs last and always, so the control's own resources are released after its
            ' child components.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses attach to these controls, and assigning a new instance moves
    ''' those handlers along with it.
    ''' </summary>
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents ButtonCollapse As System.Windows.Forms.Button
    Friend WithEvents ImageListButton As System.Windows.Forms.ImageList
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ToolStripButtonShowList As System.Windows.Forms.ToolStripButton
    Friend WithEvents ObjektAuswählenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

#Region "Events"
    ''' <summary>
    ''' Eigenes Event-Handling für Dokumentenwechsel
    ''' </summary>
    ''' <remarks></remarks>
    Public Event DwgChanged As DwgChangedEventHandler
#End Region

#Region "Deklarationen"
    Public RestoreMe As Boolean = False

    ''' <summary>
    ''' These CAD references start as Nothing, so any member access before they are assigned raises
    ''' NullReferenceException.
    ''' </summary>
    Private Acad As ZWCAD.ZcadApplication
    Private MyDoc As ZWCAD.ZcadDocument
    Private ActiveEnt As ZWCAD.ZcadEntity
    Private MyDwg As String = ""
    Private FolderId As Integer = 0
    Private FirstLoad As Boolean = True
    Private StopLoad As Boolean = False
    Private ThreadWorking As Boolean = False

    Private frmFilter As frmFilter

    Private curNode As TreeNode = Nothing
    ''' <summary>
    ''' At class level, Dim declares a Private field, the same as the Private declarations around
    ''' it.
    ''' </summary>
    Dim Arch As String = ""
    Dim Bauh As String = ""
    Dim KommNo As String = ""
    Dim ProjectName As String = ""
    Dim Visum As String = ""
    Dim Datum As String = ""
    Dim Layoutstatus As LayoutStatus

    Private frmlanguage As ANT_Trans.transLang
    Private th1 As Thread
    Private clsObjName As clsObjName
    ''' <summary>
    ''' These ArrayLists hold untyped Object elements, so callers must cast what they read. They are
    ''' Nothing until instances are created.
    ''' </summary>
    Private Greyone As ArrayList
    Private EntList As ArrayList
    Private ComboFilter As ArrayList
    Private RemoveList As ArrayList
    Private FastSearchNodes As ArrayList
    ''' <summary>
    ''' This index into FastSearchNodes starts at 0, the first entry, and is only meaningful while
    ''' that list is non-empty.
    ''' </summary>
    Private FastSearchPointer As Integer
    Private FastSearchModified As Boolean = False
    Private tt1 As ToolTip
    ''' <summary>
    ''' Each counter starts at zero. The Filter variants count the same categories as their
    ''' unfiltered partners: blocks, groups, and the combined block-group figure.
    ''' </summary>
    Private TotalBlocks As Integer = 0
    Private TotalGroups As Integer = 0
    Private TotalBlkGrp As Integer = 0
    Private TotalFilterBlocks As Integer = 0
    Private TotalFilterGroups As Integer = 0
    Private TotalFilterBlkGrp As Integer = 0
    ''' <summary>
    ''' The value -1 lies outside valid ImageList indices, which begin at 0.
    ''' </summary>
    Private ImageId As Integer = -1
    Private FilterName As String = ""
    Private RemoveText As String = ""
    ''' <summary>
    ''' This array stays Nothing until it is assigned, so reading its Length first would throw.
    ''' </summary>
    Private FilterEntList() As String
    Private FilterEntText As String = ""
    Private BlkImages() As Double

    ''' <summary>
    ''' These labels are mutable fields rather than constants, so they can be reassigned at run time
    ''' to change the displayed text.
    ''' </summary>
    Private txModulName As String = "ANTLOG - Objektexplorer"
    Private txNoSelected As String = "Es ist kein Objekt ausgewählt"
    Private txModelspace As String = "Modell"
    Private txGroup As String = "Gruppe"
    Private txBlock As String = "Block"
    Private txDynBlock As String = "Dyn.Block"
    Private txKote As String = "Kote"
    Private txLayer As String = "Layer"
    Private txColor As String = "Farbe"
    Private txLinetype As String = "Linientyp"
    Private txPos As String = "Position"
    Private txMaterial As String = "Material"
    Private txNumber As String = "Stück"
    Private txLength As String = "Länge"
    Private txAngL As String = "Winkel links"
    Private txAngR As String = "Winkel rechts"
    Private txWeight As String = "Gewicht"
    Private txSurface As String = "Oberfläche"
    Private txRemark As String = "Bemerkung"
    Private txMain As String = "Hauptposition"
    Private txWidth As String = "Breite"
    Private txHeight As String = "Höhe"
    Private txDepth As String = "Tiefe"
    Private txImport As String = "Import in Stückliste"
    Private txSelect As String = "Objekt wählen.. "
    Private txShowAll As String = "Alle anzeigen"
    Private txOtherGroup As String = "Andere Gruppe"
    Private txStair As String = "Treppenstufen"
    Private txSheet As String = "Blechschnitt"
    Private txSheetFlat As String = "Blechabwicklung"
    Private txBlktext As String = "Beschriftung"
    Private txFillprf As String = "Profilfüllung"
    Private txGlass As String = "Glas"
    Private txProfile As String = "Profil"
    Private txPut As String = "Dichtfuge"
    Private txScrGrp As String = "Schraubenverbindung"
    Private txScrew As String = "Schraube"
    ''' <summary>
    ''' This label holds the same text as txKote.
    ''' </summary>
    Private txQuo As String = "Kote"
    Private txRow As String = "Einteilung"
    Private txCut As String = "Schnitt"
    Private txLine As String = "Schnittlinie"
    Private txPlate As String = "Kopfplatte"
    Private txFastSearch As String = "Schnellsuche"
    Private txVisible As String = "Sichtbar"
    Private txYes As String = "Ja"
    Private txNo As String = "Nein"
    Private txClosed As String = "Geschlossen"
    Private txAttribEdit As String = "Attribut bearbeiten"
    Private txWarning As String = "Vorsicht: Mit diesem Vorgang werden dynamische Felder in statischen Text umgewandelt!"
    Private txBlkName As String = "Blockname"
    Private txObjectId As String = "Objekt-ID"
    Private txComboFilter As String = "Nur Objekte, welche der Auswahl entsprechen, anzeigen"
    Private txComboSearch As String = "Schnellsuche"
    Private txCollapse As String = "Erweiterte Anzeige schliessen"
    Private txExpand As String = "Erweiterte Anzeige öffnen"
    Private txTotalBlocks As String = "Total Blöcke"
    Private txTotalGrp As String = "Total Gruppen"
    Private txThereOf As String = "davon in Gruppen"
    Private txNoObjects As String = "Keine Objekte geladen oder vorhanden!"
#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
