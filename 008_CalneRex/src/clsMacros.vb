' Sets up the macro manager control when it loads: it settles where the macro XML database and the
' script folder live, keeping those paths in the current user's registry, offers a database update
' when a newer update file is present, and binds the profile table to the grid. Each stage runs in
' its own Try block and, when it succeeds, writes its name to the registry value lastStep, so that
' value shows how far the last load got. Order matters: the dataset and binding source are created
' first, and the grid is bound before the tree, list view and category combos are filled. A
' missing Macros.xml, a failing grid fill or a failing dbini ends the load early and leaves the
' later stages undone.
Imports System.Console
Imports System.Environment
Imports Microsoft.Win32
Imports gret = TELVOVAN_Lib.basReturnTypes
Imports gvar = TELVOVAN_Lib.basGlobalVars
Imports TELVOVAN_Lib
Imports System.Xml
Partial Public Class clsMacros
    Inherits System.Windows.Forms.UserControl

#Region "Declarations"
    ''' <summary>
    ''' Child controls and menu items are declared WithEvents so handlers in the class can attach to
    ''' them with Handles clauses.
    ''' </summary>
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

    Public Event DwgChanged As DwgChangedEventHandler

    Public WithEvents cev As CADEvents
#End Region

    Private Sub clsMacros_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub


#Region "LoadCategory"

    Private Sub clsMacros_Load(ByVal sender As Object, ByVal e As System.EventArgs)

        ' A new dataset, root node and binding source are created on every load, so a second load
        ' discards whatever the previous one held.
        dsMacro = New DataSet("dsMacro")
        tvRoot = New TreeNode
        dgDataBindingSource = New BindingSource
        ' The path stored under Macros\xmlpath wins; the default under the common application-data
        ' folder applies only when the stored value is empty.
        dbMacPath = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\xmlpath")
        If dbMacPath = "" Then
            dbMacPath = GetFolderPath(SpecialFolder.CommonApplicationData) & "\CALDATEC\Database\Macros.xml"
        End If

        ' The path is written back only when the file really exists, so a default that points at
        ' nothing is not stored; the Macros key is created first when OpenSubKey returns Nothing.
        If System.IO.File.Exists(dbMacPath) Then
            Using macKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\CALDATEC\Macros")
                If Not macKey Is Nothing Then
                    set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\xmlpath", dbMacPath)
                Else
                    create_Sub_Key(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros")
                    set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\xmlpath", dbMacPath)
                End If
            End Using
        Else
        End If
        ' DbUpdate runs before the update check and before the XML is read; a failure is shown but
        ' does not stop the load.
        Try
            DbUpdate()
            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\lastStep", "dbUpdate")
        Catch ex As Exception
            MsgBox("ErrorDbUpdate: " & Err.Description, MsgBoxStyle.SystemModal, txMacroManager)
        End Try


        Try
            Dim dbFileName As String
            Dim dbFileDate As String = ""
            Dim lastupddate As String
            Dim lastDate As Date

            ' The update file sits directly under CALDATEC, not in the Database folder that holds
            ' Macros.xml.
            dbFileName = GetFolderPath(SpecialFolder.CommonApplicationData) & "\CALDATEC\MacrosUpdate.xml"
            If System.IO.File.Exists(dbFileName) Then
                lastupddate = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\LastDbUpdate")
                If Len(lastupddate) <= 0 Then
                    lastupddate = "0"
                End If

                'check for file date - only load database if newer than the last load
                dbFileDate = Format(FileSystem.FileDateTime(dbFileName), "dd.MM.yyyy")
                ' With no stored value, "0" does not parse as a "dd.MM.yyyy" date, so the update
                ' offer always appears when no date has been stored yet. The dates are compared
                ' as dates, not as strings.
                If Not Date.TryParseExact(lastupddate, "dd.MM.yyyy", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, lastDate) _
                    OrElse FileSystem.FileDateTime(dbFileName).Date > lastDate Then
                    ' Only the date part is compared, so a file written later on the stored day
                    ' does not prompt, but one dated the next day does. Only a Yes opens
                    ' frmMacroUpdate, after transLang is initialised with Lang, the form and
                    ' xmlpath; the Using blocks dispose of both once the modal dialog closes.
                    If MsgBox(txNewDbFound, MsgBoxStyle.YesNo, txMacroManager) = MsgBoxResult.Yes Then
                        Using uf As New frmMacroUpdate
                            Using tl As New ANT_Trans.transLang
                                tl.Init(Lang, uf, xmlpath)
                                uf.ShowDialog()
                            End Using
                        End Using

                    End If
                End If
            End If

            ' Any exception in the update check is swallowed, and this lastStep write is then
            ' skipped as well.
            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\lastStep", "macrosUpdate")

        Catch ex As Exception

        End Try
        '******************************************************
        '*** Daten Einlesen und in datagrid anzeigen

        Try
            If System.IO.File.Exists(dbMacPath) Then 'Macros.xml
                ' Clearing first keeps ReadXml from merging the file's rows into rows already
                ' held.
                dsMacro.Clear()
                dsMacro.ReadXml(dbMacPath) 'Daten im dataset laden
                set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\lastStep", "readXML")
                With dgDataBindingSource
                    '.DataSource aus dem Dataset b


                    .DataSource = dsMacro.Tables("tbProfile")

                    ' String.Format with no arguments returns the text unchanged, so the grid
                    ' starts out showing only tbProfile rows whose MacroID is 0.
                    .Filter = String.Format("MacroID = 0") 'entspricht dem index

                End With
                DataGridView1.DataSource = dgDataBindingSource
                set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\lastStep", "datagridBinding")
            Else
                ' Without Macros.xml the load stops here, so the script folder, categories, tree,
                ' list view and expert flag are not set up.
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox("ErrorFillDatagrid: " & Err.Description, MsgBoxStyle.SystemModal, txMacroManager)
            Exit Sub
        End Try


        ' A stored script folder is used as it is; the default path ends with a backslash.
        FileMacPath = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\FileMacPath")  'Macro-Script-Files saved Path
        If FileMacPath = "" Then
            FileMacPath = GetFolderPath(SpecialFolder.CommonApplicationData) & "\CALDATEC\Macros\"
        End If

        ' The folder is created on demand, and lastStep records that this happened.
        If System.IO.Directory.Exists(FileMacPath) = False Then
            System.IO.Directory.CreateDirectory(FileMacPath)
            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\lastStep", "FolderMacPathCreated")
        End If
        '********************************
        'get cat and subcat from registry
        '

        Category = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame" & "\Category")
        If Category = "" Then Category = "47" '047 allgemein Beleuchtung
        ' The Frame key is created when it is missing, before the values are written back, so both
        ' Category and SubCategory are stored even when they came from the defaults.
        Using frameKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\CALDATEC\Frame")
            If frameKey Is Nothing Then
                create_Sub_Key(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame")
            End If
        End Using
        set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\Category", Category)
        SubCategory = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame" & "\SubCategory")
        If SubCategory = "" Then SubCategory = "1144" 'allgemein 
        set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\SubCategory", SubCategory)
        txtInput.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right

        Node = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\Node")

        Try
            ' The list view columns are set up before LoadTree; a failure in either is only
            ' reported and the load goes on.
            SetUpListViewColumns()

            LoadTree()
            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\lastStep", "ListView+TreeView")
        Catch ex As Exception
            MsgBox("ErrorLoadingTree: " & Err.Description, MsgBoxStyle.SystemModal, txMacroManager)
        End Try

        Try
            ' Apart from the grid fill, dbini is the only later stage whose failure ends the load,
            ' so the expert label and the category combos are then left as they were.
            dbini()
            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\lastStep", "LIM-DatabaseLoaded")
        Catch ex As Exception
            MsgBox("ErrorDbInit: " & Err.Description, MsgBoxStyle.SystemModal, txMacroManager)
            Exit Sub
        End Try

        Dim expfname As String
        expfname = AppPath & "\expert.txt"

        ' Expert becomes True only when the first line is exactly "1"; a missing file or any other
        ' value leaves it unchanged, and a read error sets it to False.
        If System.IO.File.Exists(expfname) Then
            Try
                Using reader As IO.StreamReader = New IO.StreamReader(expfname)

                    Dim expertValue As String
                    expertValue = reader.ReadLine()

                    If expertValue = "1" Then
                        Expert = True
                    End If
                    reader.Close()
                End Using
            Catch ex As Exception
                Expert = False
            End Try
        End If

        If Expert Then
            lblExpert.Visible = True
        Else
            lblExpert.Visible = False
        End If
        ' det holds the letter of the last stage reached, so the message names the failing step:
        ' ErrorFillCategory_A means Fill_Category failed, _B means Fill_SubCategory failed, and _C
        ' means the registry write failed.
        Dim det As String = "A"
        Try
            Fill_Category(Category)
            det = "B"
            Fill_SubCategory(Category, SubCategory)
            det = "C"
            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\lastStep", "ComboCategoryLoaded")
        Catch ex As Exception
            MsgBox("ErrorFillCategory_" & det & ": " & Err.Description, MsgBoxStyle.SystemModal, txMacroManager)

        End Try

    End Sub

#End Region 'LoadCategory


End Class
