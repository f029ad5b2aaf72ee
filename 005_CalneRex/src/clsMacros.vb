' Sets up the macro manager user control when it loads, preparing its data, registry settings and
' views in a fixed sequence. It finds the macro XML database from a stored registry path or a
' default under the common application data folder, and writes that path back to the registry. It
' runs a database update and offers a macro update when a newer update file exists. It then loads
' the XML into a DataSet bound to the grid, makes sure the macro folder and category settings
' exist, builds the list and tree views, initialises the other database, checks for expert mode
' and fills the category lists. After each step succeeds it overwrites the registry value
' "lastStep" with that step's name, so after a failure the value names the last step that
' finished.
Imports Microsoft.Win32
Imports System.IO
Imports System.Xml
Imports System.Data.OleDb
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports LimitsObjectEnabler
Imports CalneRex.LIM

Partial Public Class clsMacros
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents TreeView As System.Windows.Forms.TreeView
    Friend WithEvents TreeNodeImageList As System.Windows.Forms.ImageList
    Friend WithEvents ListViewLargeImageList As System.Windows.Forms.ImageList
    Friend WithEvents ListViewSmallImageList As System.Windows.Forms.ImageList
    Friend WithEvents CheckBoxFolder As System.Windows.Forms.CheckBox
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuNewCat As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNewFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRename As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuScript As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNewScript As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMacro As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButtonAddFile As System.Windows.Forms.ToolStripButton
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents ToolStripContainer3 As System.Windows.Forms.ToolStripContainer
    Friend WithEvents ToolStrip4 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonAddImage As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonOpenImage As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonDeleteImage As System.Windows.Forms.ToolStripButton
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonScale1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonZoom As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonReadFromDwg As System.Windows.Forms.ToolStripButton

    'Event DrawingChanged Raised
    Public Event DwgChanged As DwgChangedEventHandler
    'CAD Events -- over the main application - actions occour with it's documents
    Public WithEvents cev As CADEvents

    Private Sub clsMacros_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave


    End Sub

    Private Sub clsMacros_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        dsMacro = New DataSet("dsMacro")
        tvRoot = New TreeNode
        dgDataBindingSource = New BindingSource
        ' A blank registry value means no path is stored yet, and the default path below is used.
        dbMacPath = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\xmlpath")


        '-------------------------------------------------------------------------------------------------------------------------
        ' STEP 1 -> dbMacro.xml load or create db file
        '-------------------------------------------------------------------------------------------------------------------------
        If dbMacPath = "" Then
            dbMacPath = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\Database\Macros.xml"
        End If

        If IO.File.Exists(dbMacPath) Then
            ' OpenSubKey returns Nothing when the key is missing, so the Macros key is created
            ' before the path is written. The path is only saved when the file really exists, so a
            ' missing default path is never stored.
            Using macKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\CALDATEC\Macros")
                If Not macKey Is Nothing Then
                    set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\xmlpath", dbMacPath)
                Else
                    ' We have to create the key
                    create_Sub_Key(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros")
                    set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\xmlpath", dbMacPath)
                End If
            End Using

        Else
        End If

        '-------------------------------------------------------------------------------------------------------------------------
        ' STEP 2 -> Determine paths for database creation & load
        '-------------------------------------------------------------------------------------------------------------------------
        Try
            ' A failure here is reported but loading goes on. Because the following line is
            ' skipped, "lastStep" keeps its earlier value.
            DbUpdate()
            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\lastStep", "dbUpdate")

        Catch ex As Exception
            MsgBox("ErrorDbUpdate: " & Err.Description, MsgBoxStyle.SystemModal, txMacroManager)
        End Try

        '-------------------------------------------------------------------------------------------------------------------------
        ' STEP 2b: -> UpdateMacro
        '-------------------------------------------------------------------------------------------------------------------------
        Try

            Dim UpdatePath$ = ""
            Dim MacrosUpdatePath$ = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\MacrosUpdate.xml"

            If IO.File.Exists(MacrosUpdatePath) Then

                ' An empty stored value is replaced by "0". "0" fails TryParseExact, so the string
                ' comparison decides instead. Any formatted date such as "dd.MM.yyyy" sorts above
                ' "0", so the update prompt appears whenever the update file exists.
                Dim LastMacrosUpdate$ = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\LastDbUpdate")
                If Len(LastMacrosUpdate) <= 0 Then LastMacrosUpdate = "0"
                UpdatePath = Format(FileSystem.FileDateTime(MacrosUpdatePath), "dd.MM.yyyy")
                Dim lastDate As Date
                Dim isNewer As Boolean = UpdatePath > LastMacrosUpdate
                ' When the stored value parses, a date comparison replaces the string comparison.
                ' Only the day of the file's timestamp counts, so a file written on the stored day
                ' is not treated as newer.
                If Date.TryParseExact(LastMacrosUpdate, "dd.MM.yyyy", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, lastDate) Then isNewer = FileSystem.FileDateTime(MacrosUpdatePath).Date > lastDate
                If isNewer Then
                    If MsgBox(txNewDbFound, MsgBoxStyle.YesNo, txMacroManager) = MsgBoxResult.Yes Then
                        ' The update form is translated by the transLang helper before it is shown
                        ' modally. Both are disposed when the dialog closes.
                        Using frm As New frmMacroUpdate
                            Using t As New ANT_Trans.transLang
                                t.Init(Lang, frm, xmlpath)
                                frm.ShowDialog()
                            End Using
                        End Using
                    End If
                End If

            End If
            '-------------------------------------------------------------------------------------------------------------------------

            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\lastStep", "macrosUpdate")

        Catch ex As Exception

        End Try

        '-------------------------------------------------------------------------------------------------------------------------
        ' STEP 3 -> Read XML file into the first DataSet 
        '-------------------------------------------------------------------------------------------------------------------------
        Try
            If IO.File.Exists(dbMacPath) Then
                ' Clearing first keeps rows from an earlier load from mixing with the file's rows.
                dsMacro.Clear()
                dsMacro.ReadXml(dbMacPath)
                set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\lastStep", "readXML")

                dgDataBindingSource.DataSource = dsMacro.Tables("tbProfile")
                ' With this filter the grid at first shows only tbProfile rows whose MacroID is 0.
                ' String.Format with no arguments returns the text unchanged.
                dgDataBindingSource.Filter = String.Format("MacroID = 0")
                Me.DataGridView1.DataSource = dgDataBindingSource
                set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\lastStep", "datagridBinding")
            Else
                ' Without the XML file the rest of the load is skipped: the macro folder is not
                ' created, and the tree, categories and expert flag are not set up.
                Exit Sub
            End If

        Catch ex As Exception
            MsgBox("ErrorFillDatagrid: " & Err.Description, MsgBoxStyle.SystemModal, txMacroManager)
            ' A failure while reading or binding also ends the load, since the later steps need
            ' the filled DataSet.
            Exit Sub
        End Try

        '-------------------------------------------------------------------------------------------------------------------------
        ' STEP 5 ->Load Paths for MacFolder MacFile
        '-------------------------------------------------------------------------------------------------------------------------

        FileMacPath = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\FileMacPath")
        If FileMacPath = "" Then
            ' The default path ends with a backslash, so file names can be appended to it
            ' directly.
            FileMacPath = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\Macros\"
        End If

        If Not IO.Directory.Exists(FileMacPath) Then
            IO.Directory.CreateDirectory(FileMacPath)
            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\lastStep", "FolderMacPathCreated")
        End If

        '-------------------------------------------------------------------------------------------------------------------------
        ' STEP 6 ->Load MacroPath
        '-------------------------------------------------------------------------------------------------------------------------

        Category = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\Category")
        ' The fallback values "47" and "1144" are written back to the registry, so later reads
        ' find a value. The Frame key is created first if it is missing.
        If Category = "" Then Category = "47"
        Using frameKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\CALDATEC\Frame")
            If frameKey Is Nothing Then create_Sub_Key(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame")
        End Using
        set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\Category", Category)
        SubCategory = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\SubCategory")
        If SubCategory = "" Then SubCategory = "1144"
        set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\SubCategory", SubCategory)

        ' Right alignment places the input box at the far end of its tool strip.
        txtInput.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right

        Node = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\Node")

        '-------------------------------------------------------------------------------------------------------------------------
        ' STEP 7 ->Building ListView and TreeView 
        '-------------------------------------------------------------------------------------------------------------------------

        Try
            ' The list view columns are set up before the tree is loaded. A failure in either one
            ' is reported without stopping the later steps.
            SetUpListViewColumns()
            LoadTree()
            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\lastStep", "ListView+TreeView")
        Catch ex As Exception
            MsgBox("ErrorLoadingTree: " & Err.Description, MsgBoxStyle.SystemModal, txMacroManager)
        End Try

        '-------------------------------------------------------------------------------------------------------------------------
        ' STEP 8 ->Control LIM2000 Database existant 
        '-------------------------------------------------------------------------------------------------------------------------
        Try
            ' A failure here ends the load, so the expert check and the category lists are
            ' skipped.
            dbini()
            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\lastStep", "LIM-DatabaseLoaded")
        Catch ex As Exception
            MsgBox("ErrorDbInit: " & Err.Description, MsgBoxStyle.SystemModal, txMacroManager)
            Exit Sub
        End Try

        '------------------------------------------------------------------------------------------------------------------------ 
        'STEP 9 --> Expert Mode
        '-------------------------------------------------------------------------------------------------------------------------
        Dim pathExp As String = AppPath & "\expert.txt"

        If File.Exists(pathExp) Then
            Try
                ' Only a first line that is exactly "1" switches expert mode on. Any other content
                ' leaves Expert as it was, and a read error sets it to False.
                Using readWhat As New IO.StreamReader(pathExp)
                    Dim str As String = readWhat.ReadLine
                    If str = "1" Then Expert = True
                    readWhat.Close()
                End Using
            Catch ex As Exception
                Expert = False
            End Try
        End If

        ' The label reflects the final Expert value, whichever way it was reached.
        If Expert Then lblExpert.Visible = True Else lblExpert.Visible = False

        '-------------------------------------------------------------------------------------------------------------------------
        ' STEP 10 --> Load 
        '-----------------------------------------------------------------------------------------------------------------------
        Dim ErrStep$ = "A"
        Try
            Fill_Category(Category)
            ErrStep = "B"
            ' The subcategory list is filled after the category list and is given both values.
            Fill_SubCategory(Category, SubCategory)
            ErrStep = "C"
            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\lastStep", "ComboCategoryLoaded")
        Catch ex As Exception
            MsgBox("ErrorFillCategory_" & ErrStep & ": " & Err.Description, MsgBoxStyle.SystemModal, txMacroManager)
        End Try


    End Sub

End Class
