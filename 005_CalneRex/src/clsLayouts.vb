' Declares the designer-side half of a Windows Forms user control: control fields, disposal, and
' the constructor, plus the state the control keeps about a ZWCAD application and document. The
' fields hold the CAD application, document and drawing name, two timers, project header values,
' two DataSets and German interface text. The constructor builds the controls through
' InitializeComponent. The Dispose override frees the designer container before the base control
' is released. The WithEvents fields let event handlers bind to these controls, timers and CAD
' events through Handles clauses.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class clsLayouts
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure MyBase.Dispose still runs when disposing the component container
        ' throws, so the control's own handle and resources are still released.
        Try
            ' When disposing is False the call comes from the finalizer, and managed objects must
            ' not be touched then. The container stays Nothing when the designer never created
            ' one, hence the check.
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
    ''' Declaring these WithEvents lets handler methods use Handles clauses. Because of that,
    ''' replacing a control instance at runtime moves its handlers to the new object automatically.
    ''' </summary>
    Friend WithEvents ListView2 As System.Windows.Forms.ListView
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonNewLayout As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonDelLayout As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonNewIndex As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripPlugins As System.Windows.Forms.ToolStrip
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripButtonReload As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents ToolStripButtonCopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonProperties As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonReadAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonNewDwg As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripMenuItemProp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemIndex As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemImport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonSettings As System.Windows.Forms.ToolStripButton
    Friend WithEvents TextBoxListview As System.Windows.Forms.TextBox
    Friend WithEvents ToolStripButtonUnlockXml As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonReload2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ImageListMain As System.Windows.Forms.ImageList
    Friend WithEvents ButtonModel As System.Windows.Forms.Button

    ''' <summary>
    ''' Listeners must use the signature of DwgChangedEventHandler. They attach through AddHandler
    ''' or a WithEvents reference to this control.
    ''' </summary>
    Public Event DwgChanged As DwgChangedEventHandler
    Public RestoreMe As Boolean = False

    ''' <summary>
    ''' Assigning a new object to cev detaches the Handles-bound handlers from the previous object
    ''' and attaches them to the new one, so the handlers never watch two sources at once.
    ''' </summary>
    Public WithEvents cev As CADEvents
    ''' <summary>
    ''' Both COM references stay Nothing until assigned, so code using Acad or MyDoc depends on that
    ''' assignment having happened first.
    ''' </summary>
    Dim Acad As ZWCAD.ZcadApplication 'Interface-Verweis
    Dim MyDoc As ZWCAD.ZcadDocument
    Dim MyDwg As String = ""

    Dim FolderId As Integer = 0
    ''' <summary>
    ''' Being WithEvents, the Tick handlers of both timers bind through Handles clauses and follow
    ''' any reassignment of the timer fields.
    ''' </summary>
    Dim WithEvents Timer1 As Timer
    Dim WithEvents Timer2 As Timer
    ''' <summary>
    ''' Starts True so the first load can be told apart from later loads.
    ''' </summary>
    Dim FirstLoad As Boolean = True
    Dim ReloadCombo As Boolean = False
    Dim Arch As String = ""
    Dim Bauh As String = ""
    Dim KommNo As String = ""
    Dim ProjectName As String = ""
    Dim Visum As String = ""
    Dim Datum As String = ""
    Dim CurrentLayoutStatus As LayoutStatus
    Dim LiteMode As Boolean = False
    Dim lvItem As ListViewItem

    ''' <summary>
    ''' The counter starts at zero and the running flag at False on every new instance of the
    ''' control.
    ''' </summary>
    Dim TimerErrorCount As Integer = 0
    Dim Timer1Running As Boolean = False

    ''' <summary>
    ''' Both DataSets are Nothing until assigned, so code reading them must run after they are
    ''' filled.
    ''' </summary>
    Private dsDocumentsDataList As DataSet
    Private dsDocumentsList As DataSet

    ''' <summary>
    ''' The interface strings are instance fields with German defaults rather than constants, so
    ''' each can be overwritten after construction.
    ''' </summary>
    Dim txArch As String = "Architekt"
    Dim txBauh As String = "Bauherr"
    Dim txPrjNo As String = "Projektnummer"
    Dim txPrjName As String = "Projekt-Bezeichnung"
    Dim txVisum As String = "Erstellt von"
    Dim txDate As String = "Erstellt am"

    Dim txNumberName As String = "Nummer/Name"
    Dim txIndex As String = "Index"
    Dim txUser As String = "Benutzer"
    Dim txChangeDate As String = "Geändert"
    Dim txCreateDate As String = "Erstellt"
    Dim txDeadline As String = "Termin"
    Dim txID As String = "ID"
    Dim txFileId As String = "Datei"

    Dim txFromFolder As String = "Ganzes Projekt"
    Dim txFromFile As String = "Ausgewählte Datei"
    Dim txCurrentDwg As String = "Aktuelle Zeichnung"
    Dim txDeleteAllDocuments As String = "Ausgewählte Layouts auch in der Zeichnung löschen?"
    Dim txNoSelected As String = "Es ist kein Layout ausgewählt"
    Dim txPath As String = "Pfad"
    Dim txSaveFile As String = "Bitte speichern Sie die Zeichnung zuerst in die Datenbank"
    Dim txClose As String = "Schliessen"

    Dim txTotalLayouts As String = "Total Layouts gefunden"
    Dim txTotalHeaders As String = "Total Planköpfe erkannt"
    Dim txTotalZeroAttrib As String = "Total Planköpfe ohne Attribute"
    ''' <summary>
    ''' Shown to the user as a single message, so it stays one string literal.
    ''' </summary>
    Dim txHelpImport As String = "Hinweis: Alle benutzten Planköpfe müssen unter 'Extras, Optionen, Layoutmanager, Planköpfe' konfiguriert werden. Andernfalls kann das Programm nicht feststellen, welche Attribute zu welchem Wert gehören. Wenn Sie Layouts ohne Plankopf haben, ist dies kein Fehler."
    Dim txNoError As String = "Einlesen fehlerfrei abgeschlossen"
    Dim txDescr1 As String = "Bezeichnung 1"
    Dim txDescr2 As String = "Bezeichnung 2"
    Dim txLos As String = "Los"
    Dim txDbError As String = "Datenbank-Modul konnte nicht geladen werden"
    Dim txLightMode As String = "Möchten Sie im Small-Modus starten?"
    Dim txWriteProtectedAcad As String = "Achtung: Zeichnung ist schreibgeschützt!"
    Dim txErrorDrawing As String = "Die Zeichnung ist beschädigt oder in einem anderen Format gespeichert"
    Dim txErrorOther As String = "Zeichnung kann nicht geladen werden"
    Dim txLayoutError As String = "Layout kann nicht geladen werden"
    Dim txEscape As String = "Abbrechen"

    Dim txWorking As String = "Bitte warten, Programm arbeitet.."
    Dim txDbFile As String = "Datenbankdatei"
    Dim txXmlInUse As String = "in Verwendung von "
    Dim txInfoSmallmode As String = "Falls Sie den Projektmanager mit der Zeichnungsverwaltung verwenden, schalten Sie den Small-Modus bitte NICHT ein."
    Dim txDocMissed As String = "Das Dokument existiert nicht in dieser Datei"
    Dim txModelspace As String = "Modell"
    Dim txTitle As String = "CALDATEC - Layoutmanager"
    Dim txSavefirst As String = "Bitte speichern Sie zuerst die Zeichnung!"

    ''' <summary>
    ''' Until InitializeComponent has run, every control field declared above is Nothing, so no
    ''' other code in the constructor may touch the controls before this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
