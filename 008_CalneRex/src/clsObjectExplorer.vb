' Designer-managed part of a user control that combines a tree view, a property list view, tool
' strips, context menus and image lists. The part declares those controls, the document, entity,
' filter, search and counter state, and a set of German default interface texts. Its Dispose
' override releases the designer's component container before handing off to the base control. The
' constructor runs InitializeComponent before anything else, so every WithEvents control exists
' before code or event handlers touch it.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class clsObjectExplorer
    Inherits System.Windows.Forms.UserControl

    'UserControl-Klasse überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure the base class still releases its window handle and child
        ' controls when disposing the component container throws.
        Try
            ' The container is disposed only on the explicit disposing path, because managed
            ' objects must not be touched during finalization. The Nothing check covers a form
            ' that never created a container.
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
    ''' Because these fields are declared WithEvents, Handles clauses attach to whichever instance
    ''' is currently assigned, and assigning a new control moves the handlers to it.
    ''' </summary>
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ToolStripContainer1 As System.Windows.Forms.ToolStripContainer
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents ListViewProperties As System.Windows.Forms.ListView
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonDelLayout As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonNewNote As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripPlugins As System.Windows.Forms.ToolStrip
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripButtonReload As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemProp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemIndex As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemImport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TreeViewObjects As System.Windows.Forms.TreeView
    Friend WithEvents ImageListTreeview As System.Windows.Forms.ImageList
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonUnselect As System.Windows.Forms.ToolStripButton
    Friend WithEvents LabelPos As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents LabelAttrib As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents ToolStripButtonSelect As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripComboBoxSearch As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripButtonBack As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonFor As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonLabelPos As System.Windows.Forms.ToolStripButton
    Friend WithEvents ContextMenuStrip3 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItemPos As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemShow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemUnmark As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImageListListview As System.Windows.Forms.ImageList
    Friend WithEvents PanelTreeStatus As System.Windows.Forms.Panel
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents ToolStripButtonUnvisible As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemAttrib As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemIdent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemDelContext As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButtonFilter As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents ButtonCollapse As System.Windows.Forms.Button
    Friend WithEvents ImageListButton As System.Windows.Forms.ImageList
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ToolStripButtonShowList As System.Windows.Forms.ToolStripButton
    Friend WithEvents ObjektAuswählenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Callers subscribe through the DwgChangedEventHandler delegate. Nothing is raised in this
    ''' part of the class.
    ''' </summary>
    Public Event DwgChanged As DwgChangedEventHandler
    ''' <summary>
    ''' Public and writable from outside the control, starting as False.
    ''' </summary>
    Public RestoreMe As Boolean = False
    ''' <summary>
    ''' The application, document and entity references are typed against the GcadVbaLib COM library
    ''' and stay Nothing until assigned.
    ''' </summary>
    Dim Acad As GcadVbaLib.GcadApplication
    Dim MyDoc As GcadVbaLib.GcadDocument
    Dim ActiveEnt As GcadVbaLib.GcadEntity
    ''' <summary>
    ''' Starts as an empty string instead of Nothing, so string comparisons and concatenations on it
    ''' cannot fail before a drawing is set.
    ''' </summary>
    Dim MyDwg As String = ""
    Dim FolderId As Integer = 0
    ''' <summary>
    ''' Declared WithEvents but not created here, so its Tick handlers only run once an instance is
    ''' assigned.
    ''' </summary>
    Dim WithEvents Timer1 As Timer
    ''' <summary>
    ''' FirstLoad is the only one of these three flags that starts as True.
    ''' </summary>
    Dim FirstLoad As Boolean = True
    Dim StopLoad As Boolean = False
    Dim ThreadWorking As Boolean = False
    Dim frmFilter As frmFilter
    Dim curNode As TreeNode = Nothing
    Dim Arch As String = ""
    Dim Bauh As String = ""
    Dim KommNo As String = ""
    Dim ProjectName As String = ""
    Dim Visum As String = ""
    Dim Datum As String = ""
    Dim Layoutstatus As LayoutStatus
    Dim frmlanguage As ANT_Trans.transLang
    ''' <summary>
    ''' Holds a thread reference that stays Nothing until a thread is created and assigned.
    ''' </summary>
    Dim th1 As Threading.Thread
    Dim clsObjName As clsObjName
    ''' <summary>
    ''' None of these ArrayList fields is constructed in this part, so each one must be assigned
    ''' with New before its first Add or Count.
    ''' </summary>
    Dim Greyone As ArrayList
    Dim EntList As ArrayList
    Dim ComboFilter As ArrayList
    Dim RemoveList As ArrayList
    Dim FastSearchNodes As ArrayList
    ''' <summary>
    ''' Starts at 0 alongside a FastSearchModified flag that starts as False.
    ''' </summary>
    Dim FastSearchPointer As Integer
    Dim FastSearchModified As Boolean = False
    ''' <summary>
    ''' Of the two frmFilter fields, only this one is WithEvents, so only events on this instance
    ''' can be handled through Handles clauses.
    ''' </summary>
    Dim WithEvents frmFilterDialog As frmFilter
    Dim tt1 As ToolTip
    ''' <summary>
    ''' The block and group totals and their filtered counterparts all start at zero. Each total is
    ''' a separate field, so any code that updates them must keep the pairs consistent itself.
    ''' </summary>
    Dim TotalBlocks As Integer = 0
    Dim TotalGroups As Integer = 0
    Dim TotalBlkGrp As Integer = 0
    Dim TotalFilterBlocks As Integer = 0
    Dim TotalFilterGroups As Integer = 0
    Dim TotalFilterBlkGrp As Integer = 0
    ''' <summary>
    ''' Starts at -1, which lies below every zero-based image list index.
    ''' </summary>
    Dim ImageId As Integer = -1
    Dim FilterName As String = ""
    Dim RemoveText As String = ""
    ''' <summary>
    ''' Both array fields stay Nothing until assigned, so their length cannot be read before then.
    ''' </summary>
    Dim FilterEntList As String()
    Dim FilterEntText As String = ""
    Dim BlkImages As Double()
    ''' <summary>
    ''' Events from the CADEvents object can be handled only after an instance is assigned to this
    ''' field.
    ''' </summary>
    Dim WithEvents cev As CADEvents

    ''' <summary>
    ''' The interface texts are ordinary fields rather than constants, so each one holds a German
    ''' default that can be overwritten at run time.
    ''' </summary>
    Dim txModulName As String = "ANTLOG - Objektexplorer"
    Dim txNoSelected As String = "Es ist kein Objekt ausgewählt"
    Dim txModelspace As String = "Modell"
    Dim txGroup As String = "Gruppe"
    Dim txBlock As String = "Block"
    Dim txDynBlock As String = "Dyn.Block"
    ''' <summary>
    ''' txKote and txQuo hold the same default text but are separate fields, so each can be replaced
    ''' on its own.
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
    ''' <summary>
    ''' Shown before an attribute edit, warning that dynamic fields are turned into static text.
    ''' </summary>
    Dim txWarning As String = "Vorsicht: Mit diesem Vorgang werden dynamische Felder in statischen Text umgewandelt!"
    Dim txBlkName As String = "Blockname"
    Dim txObjectId As String = "Objekt-ID"
    ''' <summary>
    ''' The two combo box texts are kept apart so that the filter combo and the search combo can
    ''' carry different tooltips or labels.
    ''' </summary>
    Dim txComboFilter As String = "Nur Objekte, welche der Auswahl entsprechen, anzeigen"
    Dim txComboSearch As String = "Schnellsuche"
    Dim txCollapse As String = "Erweiterte Anzeige schliessen"
    Dim txExpand As String = "Erweiterte Anzeige öffnen"
    Dim txTotalBlocks As String = "Total Blöcke"
    Dim txTotalGrp As String = "Total Gruppen"
    Dim txThereOf As String = "davon in Gruppen"
    Dim txNoObjects As String = "Keine Objekte geladen oder vorhanden!"

    ''' <summary>
    ''' InitializeComponent must run before any other member uses the controls, because every
    ''' control field above stays Nothing until it does.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
