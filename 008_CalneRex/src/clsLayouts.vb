Imports System.ComponentModel
Imports System.Threading.Thread
Imports GlobalDB
Imports GlobalDB.gdb
Imports GlobalTools
Imports LayoutManagerTools
Imports TaskTools
Imports ANTCheckReg
Imports ANT_Trans
Imports Microsoft.Win32
Imports GcadParts
Imports GdbParts
Imports Gref = GcadVbaLib.GcadBlockReference
Imports GcadVbaLib

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class clsLayouts
    Inherits System.Windows.Forms.UserControl

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are only disposed on an explicit Dispose call; when disposing is False,
            ' managed objects must not be touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs in Finally so the base control's own cleanup still happens when disposing a
            ' component throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend WithEvents lets any code in the same assembly reach these controls, and a Handles
    ''' clause on one of them follows the field: assigning a different control to the field rehooks
    ''' that handler, and setting the field to Nothing unhooks it.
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

    ' *************** Event ***************
    Public Event DwgChanged As DwgChangedEventHandler

    ''' <summary>
    ''' RestoreMe is Public, so code outside the control can read or set it directly; it starts
    ''' False until something sets it.
    ''' </summary>
    Public RestoreMe As Boolean = False
    ''' <summary>
    ''' Acad and MyDoc are declared without New, so they hold Nothing until assigned, and any member
    ''' that calls into them before that fails with a NullReferenceException.
    ''' </summary>
    Dim Acad As GcadVbaLib.GcadApplication
    Dim MyDoc As GcadVbaLib.GcadDocument
    ''' <summary>
    ''' MyDwg starts as an empty string rather than Nothing, so String methods and comparisons on it
    ''' work before anything is stored in it.
    ''' </summary>
    Dim MyDwg As String = ""
    Private FolderId As Integer = 0

    ''' <summary>
    ''' This is True only until something clears it, so a check on it separates the first load from
    ''' later ones.
    ''' </summary>
    Dim FirstLoad As Boolean = True
    Dim ReloadCombo As Boolean = False

    ''' <summary>
    ''' These six strings also start empty rather than Nothing, for the same reason as MyDwg:
    ''' calling String members on them before a value arrives does not throw.
    ''' </summary>
    Dim Arch As String = ""
    Dim Bauh As String = ""
    Dim KommNo As String = ""
    Dim ProjectName As String = ""
    Dim Visum As String = ""
    Dim Datum As String = ""
    ''' <summary>
    ''' Layoutstatus has no initializer, so it holds the default value of LayoutStatus until
    ''' assigned.
    ''' </summary>
    Dim Layoutstatus As LayoutStatus
    Dim LiteMode As Boolean = False

    ''' <summary>
    ''' lvItem is a class field rather than a local, so the ListViewItem it last pointed at stays
    ''' reachable from every member of the class between calls.
    ''' </summary>
    Dim lvItem As ListViewItem
    ''' <summary>
    ''' TimerErrorCount starts at 0 on each new instance; as a plain Integer, increments past
    ''' Integer.MaxValue throw an OverflowException unless the project removes integer overflow
    ''' checks.
    ''' </summary>
    Dim TimerErrorCount As Integer = 0
    ''' <summary>
    ''' This starts False, so the first tick never sees a run as already in progress.
    ''' </summary>
    Private Timer1Running As Boolean = False

    ' new datatable
    Private dsDocumentsDataList As DataSet
    ''' <summary>
    ''' Both DataSets are declared without New, so each is Nothing until a member creates or assigns
    ''' one, and reading Tables on either before that throws.
    ''' </summary>
    Private dsDocumentsList As DataSet

#Region "Language"
    ' form and controls
    Private txArch As String = "Architekt"
    ''' <summary>
    ''' The texts in this region are Private fields, not Const, so each one can be reassigned at run
    ''' time to replace its German default.
    ''' </summary>
    Private txBauh As String = "Bauherr"
    Private txPrjNo As String = "Projektnummer"
    Private txPrjName As String = "Projekt-Bezeichnung"
    Private txVisum As String = "Erstellt von"
    Private txDate As String = "Erstellt am"
    Private txNumberName As String = "Nummer/Name"
    Private txIndex As String = "Index"
    Private txUser As String = "Benutzer"
    Private txChangeDate As String = "Geändert"
    Private txCreateDate As String = "Erstellt"
    Private txDeadline As String = "Termin"
    Private txID As String = "ID"
    Private txFileId As String = "Datei"
    ''' <summary>
    ''' The default texts of txFromFolder and txFromFile name the whole project and a selected file
    ''' as a pair of choices, so changing one without the other leaves the two choices in different
    ''' languages.
    ''' </summary>
    Private txFromFolder As String = "Ganzes Projekt"
    Private txFromFile As String = "Ausgewählte Datei"
    Private txCurrentDwg As String = "Aktuelle Zeichnung"
    ''' <summary>
    ''' This text is worded as a yes/no question, so a replacement must stay a question for which a
    ''' Yes or No answer makes sense.
    ''' </summary>
    Private txDeleteAllDocuments As String = "Ausgewählte Layouts auch in der Zeichnung löschen?"
    Private txNoSelected As String = "Es ist kein Layout ausgewählt"
    Private txPath As String = "Pfad"
    Private txSaveFile As String = "Bitte speichern Sie die Zeichnung zuerst in die Datenbank"
    Private txClose As String = "Schliessen"
    Private txTotalLayouts As String = "Total Layouts gefunden"
    Private txTotalHeaders As String = "Total Planköpfe erkannt"
    Private txTotalZeroAttrib As String = "Total Planköpfe ohne Attribute"
    Private txHelpImport As String = "Hinweis: Alle benutzten Planköpfe müssen unter 'Extras, Optionen, Layoutmanager, Planköpfe' konfiguriert werden. Andernfalls kann das Programm nicht feststellen, welche Attribute zu welchem Wert gehören. Wenn Sie Layouts ohne Plankopf haben, ist dies kein Fehler."
    Private txNoError As String = "Einlesen fehlerfrei abgeschlossen"
    Private txDescr1 As String = "Bezeichnung 1"
    Private txDescr2 As String = "Bezeichnung 2"
    Private txLos As String = "Los"
    Private txDbError As String = "Datenbank-Modul konnte nicht geladen werden"
    ''' <summary>
    ''' This text is also a yes/no question; txInfoSmallmode below is its matching warning, which
    ''' advises against small mode when the project manager's drawing management is used.
    ''' </summary>
    Private txLightMode As String = "Möchten Sie im Small-Modus starten?"
    Private txWriteProtectedAcad As String = "Achtung: Zeichnung ist schreibgeschützt!"
    Private txErrorDrawing As String = "Die Zeichnung ist beschädigt oder in einem anderen Format gespeichert"
    Private txErrorOther As String = "Zeichnung kann nicht geladen werden"
    Private txLayoutError As String = "Layout kann nicht geladen werden"
    Private txEscape As String = "Abbrechen"
    Private txWorking As String = "Bitte warten, Programm arbeitet.."
    Private txDbFile As String = "Datenbankdatei"
    ''' <summary>
    ''' The trailing space is part of the text, so keep it when replacing it, or whatever follows
    ''' will run into the last word.
    ''' </summary>
    Private txXmlInUse As String = "in Verwendung von "
    Private txInfoSmallmode As String = "Falls Sie den Projektmanager mit der Zeichnungsverwaltung verwenden, schalten Sie den Small-Modus bitte NICHT ein."
    Private txDocMissed As String = "Das Dokument existiert nicht in dieser Datei"
    Private txModelspace As String = "Modell"
    ''' <summary>
    ''' Like every text in this region, the title is a field default, so any text read before a
    ''' replacement is assigned shows the German wording.
    ''' </summary>
    Private txTitle As String = "ANTLOG - Layoutmanager"
    ''' <summary>
    ''' txSavefirst is close in meaning to txSaveFile, which asks the user to save into the database
    ''' rather than just to save, so keep the two distinct when translating.
    ''' </summary>
    Private txSavefirst As String = "Bitte speichern Sie zuerst die Zeichnung!"
#End Region

    ''' <summary>
    ''' InitializeComponent creates every control field above, so any code added before this call
    ''' sees those fields as Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
