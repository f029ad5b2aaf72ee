' Declares the fields and lifetime code of a Windows Forms user control that works against a
' BricsCAD application and document and lists drawing objects in a tree. The constructor builds
' the designer controls, and Dispose releases the component container before handing off to the
' base class. The remaining fields hold the active application, document and entity, flags for
' loading and threaded loading, filter and fast-search state, block and group counters, and
' default German captions for the user interface.
Option Strict Off
Option Explicit On

Imports BricscadApp
Imports BricscadDb


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class clsObjectExplorer
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' InitializeComponent must run first so that the designer-created controls exist before any
    ''' other code in the control uses them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base Dispose run even if disposing the component container throws.
        Try
            ' Components are released only on explicit disposal, when disposing is True, and not
            ' on the finalizer path; the Nothing check covers a control whose designer never
            ' created a container.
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
    ''' WithEvents lets Handles clauses bind to these controls' events, and assigning a new instance
    ''' to one of these fields moves the bound handlers to that instance.
    ''' </summary>
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents ButtonCollapse As System.Windows.Forms.Button
    Friend WithEvents ImageListButton As System.Windows.Forms.ImageList
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ToolStripButtonShowList As System.Windows.Forms.ToolStripButton
    Friend WithEvents ObjektAuswählenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Public Event DwgChanged As DwgChangedEventHandler
    Public RestoreMe As Boolean = False         'Damit die Plugin's wiederhergestellt werden
    Private Acad As BricscadApp.AcadApplication
    Private MyDoc As AcadDocument
    Private ActiveEnt As AcadEntity
    Private MyDwg As String = ""
    Private FolderId As Integer = 0

    ''' <summary>
    ''' These flags start in the state of a control that has never loaded a model, is not being
    ''' stopped and has no loading thread running.
    ''' </summary>
    Dim FirstLoad As Boolean = True         'Wenn Modell wurde noch nie geladen
    Dim StopLoad As Boolean = False         'Stopped Ladevorgang bei wechsel auf Layout Mode
    Dim ThreadWorking As Boolean = False    'Wird Ladenvorgang in einem Thread ausgeführt
    Dim frmFilter As frmFilter
    Dim curNode As TreeNode = Nothing
    Private Arch As String = ""
    Private Bauh As String = ""
    Private KommNo As String = ""
    Private ProjectName As String = ""
    Private Visum As String = ""
    Private Datum As String = ""

    Private Layoutstatus As LayoutStatus

    Private frmlanguage As ANT_Trans.transLang

    Private th1 As Threading.Thread    'Threading zum laden der Treeview

    Private clsObjName As clsObjName        'Objekt für Dokumentlayer erzeugen und prüfen!
    ''' <summary>
    ''' These ArrayLists are declared without New, so each one is Nothing until it is assigned and
    ''' must be created before any entries are added.
    ''' </summary>
    Private Greyone As ArrayList            'Listeneinträge welche ausgegraut dargestellt werden
    Private EntList As ArrayList            'List of Block entities
    Private ComboFilter As ArrayList        'Für die Comboboxsuche
    Private RemoveList As ArrayList
    Private FastSearchNodes As ArrayList    'Liste welche die Funde enthält
    ''' <summary>
    ''' FastSearchPointer starts at 0, which is the first index into FastSearchNodes once that list
    ''' holds any hits.
    ''' </summary>
    Private FastSearchPointer As Integer    'Aktueller Zähler für die Funde
    Private FastSearchModified As Boolean = False  'Search wurde modifiziert

    Private tt1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' All counters start at 0; according to their comments, the block totals include blocks that
    ''' sit inside groups.
    ''' </summary>
    Private TotalBlocks As Integer = 0      '(einschliesslich in Gruppen)
    Private TotalGroups As Integer = 0
    Private TotalBlkGrp As Integer = 0
    Private TotalFilterBlocks As Integer = 0      '(einschliesslich in Gruppen)
    Private TotalFilterGroups As Integer = 0
    Private TotalFilterBlkGrp As Integer = 0
    Private ImageId As Integer = -1
    Private FilterName As String = ""
    Private RemoveText As String = ""
    ''' <summary>
    ''' FilterEntList and BlkImages are arrays without a size, so they are Nothing until they are
    ''' assigned or ReDim'd.
    ''' </summary>
    Private FilterEntList() As String
    Private FilterEntText As String = ""
    Private BlkImages() As Double           'Array zur Anzeige der angezeigten Images

    ''' <summary>
    ''' The captions are instance fields rather than constants, so each control can replace their
    ''' German defaults at run time.
    ''' </summary>
    Dim txModulName As String = "ANTLOG - Objektexplorer"
    Dim txNoSelected As String = "Es ist kein Objekt ausgewählt"
    Dim txModelspace As String = "Modell"
    Dim txGroup As String = "Gruppe"
    Dim txBlock As String = "Block"
    Dim txDynBlock As String = "Dyn.Block"
    ''' <summary>
    ''' txKote and txQuo hold the same default text, and so do txFastSearch and txComboSearch, so
    ''' changing one of a pair does not change the other.
    ''' </summary>
    Dim txKote As String = "Kote"
    Dim txLayer As String = "Layer"
    Dim txColor As String = "Farbe"
    Dim txLinetype As String = "Linientyp"
    Dim txPos As String = "Position"
    Dim txMaterial As String = "Material"
    Dim txNumber As String = "Stück"
    Dim txLength As String = "Länge"
    Dim txAngL As String = "Winkel links"
    Dim txAngR As String = "Winkel rechts"
    Dim txWeight As String = "Gewicht"
    Dim txSurface As String = "Oberfläche"
    Dim txRemark As String = "Bemerkung"
    Dim txMain As String = "Hauptposition"
    Dim txWidth As String = "Breite"
    Dim txHeight As String = "Höhe"
    Dim txDepth As String = "Tiefe"
    Dim txImport As String = "Import in Stückliste"
    Dim txSelect As String = "Objekt wählen.. "
    Dim txShowAll As String = "Alle anzeigen"
    Dim txOtherGroup As String = "Andere Gruppe"
    Dim txStair As String = "Treppenstufen"
    Dim txSheet As String = "Blechschnitt"
    Dim txSheetFlat As String = "Blechabwicklung"
    Dim txBlktext As String = "Beschriftung"
    Dim txFillprf As String = "Profilfüllung"
    Dim txGlass As String = "Glas"
    Dim txProfile As String = "Profil"
    Dim txPut As String = "Dichtfuge"
    Dim txScrGrp As String = "Schraubenverbindung"
    Dim txScrew As String = "Schraube"
    Dim txQuo As String = "Kote"
    Dim txRow As String = "Einteilung"
    Dim txCut As String = "Schnitt"
    Dim txLine As String = "Schnittlinie"
    Dim txPlate As String = "Kopfplatte"
    Dim txFastSearch As String = "Schnellsuche"
    Dim txVisible As String = "Sichtbar"
    Dim txYes As String = "Ja"
    Dim txNo As String = "Nein"
    Dim txClosed As String = "Geschlossen"
    Dim txAttribEdit As String = "Attribut bearbeiten"
    Dim txWarning As String = "Vorsicht: Mit diesem Vorgang werden dynamische Felder in statischen Text umgewandelt!"
    Dim txBlkName As String = "Blockname"
    Dim txObjectId As String = "Objekt-ID"
    Dim txComboFilter As String = "Nur Objekte, welche der Auswahl entsprechen, anzeigen"
    Dim txComboSearch As String = "Schnellsuche"
    Dim txCollapse As String = "Erweiterte Anzeige schliessen"
    Dim txExpand As String = "Erweiterte Anzeige öffnen"
    Dim txTotalBlocks As String = "Total Blöcke"
    Dim txTotalGrp As String = "Total Gruppen"
    Dim txThereOf As String = "davon in Gruppen"
    Dim txNoObjects As String = "Keine Objekte geladen oder vorhanden!"

End Class
