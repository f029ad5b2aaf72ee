' Rebuilds the layout panel for the active drawing. A reload finds the drawing's path, then loads
' either a small XML database kept in the drawing's folder (lite mode) or filtered datasets from
' the project database. It then enables or disables the controls depending on whether the drawing
' has a file row. In lite mode a "SMALLMODE" usage row records which user holds the XML file. A
' row held by another user locks the form and adds a red notice to ListView1, and UnlockXmlDb
' releases the current user's row. The database helper is either loaded by reflection from a DLL
' or created as an XML-backed helper.
#Region "Imports"

Imports GrxCAD.DatabaseServices
Imports GrxCAD.ApplicationServices
Imports GrxCAD.EditorInput
Imports GrxCAD.Geometry
Imports GrxCAD.Runtime
Imports Exception = GrxCAD.Runtime.Exception
Imports ComponentManager = GrxCAD.Runtime.ComponentManager
Imports Application = GrxCAD.ApplicationServices.Application

Imports gs = GrxCAD.GraphicsSystem
Imports Gem = GrxCAD.Geometry
Imports GrxCAD.Colors
Imports GrxCAD.Internal

Imports DBObjectCollection = GrxCAD.DatabaseServices.DBObjectCollection
Imports System.Reflection
Imports Microsoft.Win32

Imports ANT = GrxCAD
Imports System.Windows.Forms
Imports GrxCAD.Windows

Imports TELVOVAN.Convert
Imports TELVOVAN.Base
Imports GrxCAD.Interop
Imports GrxCAD.Interop.Common


#End Region

Partial Public Class clsLayouts
    Inherits System.Windows.Forms.UserControl

#Region "Form Variables"


#End Region


    Private Sub DbDrawingReload()
        ' A reload may start off the UI thread, so the sub calls itself again through a delegate
        ' on the control's thread, and Invoke waits for that call to finish.
        If Me.InvokeRequired Then
            Dim delg As New DelgDbReload(AddressOf DbDrawingReload)
            Me.Invoke(delg)
        Else
            ' LockForm shows this button again when another user holds the XML database.
            ToolStripButtonReload2.Visible = False
            Try
                Me.Cursor = Cursors.WaitCursor
                ' This flag stays True unless the lite-mode usage row belongs to another user. It
                ' controls both registering the folder, file and templates and locking the form
                ' further down.
                Dim UpdDbUsage As Boolean = True
                Dim FoundUsage As String = ""
                Debug.Print("Start DbDrawingReload: " & Now.ToString)

                ResetForm()
                ' This is empty when no document is open, so the code skips to the disabled-combo
                ' branch and GetKopfdaten receives an empty AnyLoc.
                MyDwg = GetActiveDwg()

                Dim AnyLoc As String = MyDwg
                If MyDwg <> "" Then
                    Dim FI As New System.IO.FileInfo(MyDwg)
                    Dim DI As New System.IO.DirectoryInfo(FI.DirectoryName)
                    ' The root of the drive, for example "C:\" for C:\Proj\A\x.dwg. It becomes the
                    ' prefix filter for the folder query.
                    Dim DwgLocation = DI.Root.Name

                    Dim txPath As String = FI.DirectoryName

                    ' When the document name is not an existing file, such as an unsaved drawing,
                    ' the location falls back to the user's documents folder and AnyLoc joins that
                    ' folder with the name.
                    If Not System.IO.File.Exists(MyDwg) Then
                        txPath =
                            Environment.GetFolderPath(
                                Environment.SpecialFolder.UserProfile) & "\documents"
                        DwgLocation = txPath

                        AnyLoc = txPath & "\" & MyDwg
                    End If

                    If LiteMode Then
                        ToolStripButtonUnlockXml.Visible = True
                        ' The small database is one XML file per folder, placed beside the drawing
                        ' or in the documents fallback folder.
                        Dim msdbfile As String = txPath & "\LayoutmanagerSmall.xml"
                        clsDbTools.xmlDb = msdbfile
                        clsDbTools.LoadDatabase()

                        ReloadDb(True)

                        clsDbTools.GetDataset("tbUsage", clsDbTools.dsUsage)

                        Dim ModeRows() As DataRow
                        ' Without a wildcard, "like" matches only rows whose Content is exactly
                        ' SMALLMODE.
                        ModeRows =
                            clsDbTools.dsUsage.Tables(0).Select(
                                "Content like 'SMALLMODE'")
                        ' No usage row exists yet, so the current user claims the XML file by
                        ' adding one and saving it.
                        If (ModeRows.Count = 0) Then
                            Dim ModeDataRow As DataRow
                            ModeDataRow = clsDbTools.dsUsage.Tables(0).NewRow
                            clsDbTools.dsUsage.Tables(0).Rows.Add(ModeDataRow)

                            ModeDataRow("Content") = "SMALLMODE"
                            ModeDataRow("CreateDate") = Now
                            ModeDataRow("Usr") = Environment.UserName
                            clsDbTools.UpdateDbChanges()
                        Else

                            ' The usernames are compared without regard to case, so the same user
                            ' reopening the drawing keeps ownership.
                            Dim Usage As String = ModeRows(0)("Usr")
                            FoundUsage = Usage
                            If Usage.ToLower <> Environment.UserName.ToLower Then
                                UpdDbUsage = False
                            End If
                        End If

                        ' Only the holder of the usage row registers the folder and file and loads
                        ' the templates.
                        If UpdDbUsage Then
                            clsDbTools.AddFolderToDb(txPath & "\", "")
                            clsDbTools.AddFileToDb(AnyLoc)

                            LoadPKTemplate()
                            LoadFormTemplate()
                        End If
                    Else
                        ToolStripButtonUnlockXml.Visible = False
                        With clsDbTools
                            ' Doubling the quotes keeps paths that contain apostrophes from
                            ' breaking the filter. The trailing % turns it into a prefix match, so
                            ' the query returns every folder on the drive and every file under the
                            ' parent folder.
                            .GetDataset("tbFolders", .dsFolders, "Location like '" & Replace(DwgLocation, "'", "''") & "%'")
                            Dim ParentFolder As String = clsDbTools.Searchparent(MyDwg)
                            .GetDataset("tbFiles", .dsFiles, "Location like '" & Replace(ParentFolder, "'", "''") & "%'")
                            .GetDataset("tbPluginData", .dsPluginData, "Plugin='Layoutmanager'")
                            .GetDataset("tbFunctions", .dsFunctions, "", "Order by Priority")
                            .GetDataset("tbNoteType", .dsNoteType, "", "Order by Id")
                        End With
                    End If

                    Dim FileRows() As DataRow
                    ' This is an exact match on the full path. A row means the drawing is
                    ' registered, so the controls are enabled and FirstLoad is cleared.
                    FileRows = clsDbTools.dsFiles.Tables(0).Select("Location like '" & Replace(AnyLoc, "'", "''") & "'")
                    If FileRows.Count > 0 Then
                        ComboBox1.Enabled = True
                        ToolStrip1.Enabled = True
                        ContextMenuStrip1.Enabled = True
                        ContextMenuStrip2.Enabled = True
                        FirstLoad = False
                    Else
                        ComboBox1.Enabled = False
                        FirstLoad = True
                    End If

                Else
                    ComboBox1.Enabled = False
                    FirstLoad = True
                End If
                GetKopfdaten(AnyLoc)
                FillList1()

                ' Another user holds the XML database, so the form is locked and a bold italic red
                ' entry naming that user is added.
                If Not UpdDbUsage Then

                    LockForm()
                    Dim item1 = New ListViewItem
                    item1.Text = txDbFile
                    item1.SubItems.Add(txXmlInUse & FoundUsage)
                    Dim fontItalic As New Font(item1.Font, FontStyle.Italic Or FontStyle.Bold)

                    item1.Font = fontItalic
                    item1.ForeColor = Color.Red

                    ListView1.Items.Add(item1)

                End If
                Debug.Print("Start DbDrawingReload-FillList: " & Now.ToString)
                FillList2()


                Debug.Print("End DbDrawingReload: " & Now.ToString)

            Catch ex As System.Exception
                ComboBox1.Enabled = False
                MsgBox("DbDrawingReload: " & Err.Description, vbSystemModal, txTitle)
                Debug.Print("DbDrawingReload Error: " & Err.Description)
            Finally
                Me.Cursor = Cursors.Default
                Debug.Print("DbDrawingReload Exiting")
            End Try

        End If
    End Sub

    ''' <summary>
    ''' The reload button is made visible so the user can try again after the other user releases
    ''' the database.
    ''' </summary>
    Private Sub LockForm()
        ToolStrip1.Enabled = False
        ContextMenuStrip1.Enabled = False
        ContextMenuStrip2.Enabled = False
        ListView1.Enabled = False
        ListView2.Enabled = False
        ToolStripButtonReload2.Visible = True
    End Sub

    Public Sub UnlockXmlDb()

        Try
            ' Errors are caught and ignored, so a failed release gives no feedback.
            Timer1.Stop()
            If LiteMode Then
                If clsDbTools.dsUsage Is Nothing Then Exit Sub
                Dim ModeRows() As DataRow
                Dim Owner As String = Environment.UserName
                ' Only a usage row owned by the current user is deleted. A claim held by another
                ' user is left as it is.
                ModeRows = clsDbTools.dsUsage.Tables(0).Select("Content like 'SMALLMODE' and Usr like '" & Replace(Owner, "'", "''") & "'")
                If (ModeRows.Count > 0) Then
                    ' Delete only marks the row, and UpdateDbChanges then writes the change to the
                    ' database.
                    ModeRows(0).Delete()
                    clsDbTools.UpdateDbChanges()
                End If

            End If

        Catch ex As Exception

        End Try
    End Sub

#Region "Database"


    ''' <summary>
    ''' Returns the document's Name, which is empty when no document is open. It also attaches to
    ''' the running application through COM to set Acad and MyDoc, and sets MyDoc to Nothing when
    ''' there is no document.
    ''' </summary>
    Private Function GetActiveDwg() As String

        Dim mdiActiveDocument As Document = Application.DocumentManager.MdiActiveDocument
        GetActiveDwg = ""
        If Not mdiActiveDocument Is Nothing Then
            GetActiveDwg = mdiActiveDocument.Name
            Acad = GetObject(, "GCAD.Application")
            MyDoc = Acad.ActiveDocument


        Else
            MyDoc = Nothing
        End If

    End Function


    ''' <summary>
    ''' Loads the assembly from the project application path and creates the helper by type name
    ''' through reflection. An empty path or any exception returns False.
    ''' </summary>
    Private Function GetDbTools() As Boolean

        Try
            Dim PathTobin As String = Common.GetPrjAppPath
            Dim dbFile As String = ""

            If PathTobin = "" Then Return False
            '**************** Load ANT Application DB ********************
            dbFile = PathTobin & "ANT_PrjDbTools.dll"

            Dim dll As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(dbFile)
            'loading call here
            clsDbTools = dll.CreateInstance("ANT_PrjDbTools.clsDbTools")


            Return True

        Catch ex As System.Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Only creates the XML helper and assigns its file path. Loading happens separately, as
    ''' DbDrawingReload does with LoadDatabase.
    ''' </summary>
    Private Function GetDbToolsXml(XmlDbfile As String) As Boolean

        Try

            clsDbTools = New basDbToolsXml
            clsDbTools.xmldb = XmlDbfile


            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function


#End Region


End Class
