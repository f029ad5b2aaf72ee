' Reloads this panel's data for the drawing that is active in the CAD application. The work runs
' on the UI thread. DbDrawingReload resolves the drawing path and then takes one of two routes. In
' lite mode it uses an XML database in the drawing's folder, guarded by a per-user usage row.
' Otherwise it loads filtered datasets from the database behind clsDbTools. It then enables the
' form or locks it. UnlockXmlDb releases this user's usage row, and GetDbTools or GetDbToolsXml
' set the clsDbTools backend that the reload relies on.
Imports System.IO

Partial Public Class clsLayouts
    Inherits System.Windows.Forms.UserControl


#Region "DB-Drawing load Processing"
    ''' <summary>
    ''' Touches controls, so a call from another thread re-enters itself through Invoke, which
    ''' blocks until the UI thread has run it.
    ''' </summary>
    Private Sub DbDrawingReload()
        If Me.InvokeRequired Then
            Dim d As New DelgDbReload(AddressOf DbDrawingReload)
            Me.Invoke(d)
        Else
            ' Hidden on every reload; LockForm shows it again only when loading is refused.
            ToolStripButtonReload2.Visible = False
            Try
                Me.Cursor = Cursors.WaitCursor
                Dim ContinueLoad As Boolean = True
                Dim UsedBy As String = ""
                Debug.Print("Start DbDrawingReload: " & Now.ToString)
                ResetForm()
                ' Empty when no document is open, which skips the whole database block below and
                ' leaves the combo disabled.
                MyDwg = GetActiveDwg()
                Dim Activedwg = MyDwg
                If Not MyDwg = "" Then
                    Dim fInfo As New FileInfo(MyDwg)
                    Dim dir As DirectoryInfo = New DirectoryInfo(fInfo.DirectoryName)
                    Dim dirroot = dir.Root.Name
                    Dim dirname = fInfo.DirectoryName
                    ' A name that is not an existing file, such as an unsaved "Drawing1.dwg", is
                    ' placed under the documents folder. That folder then serves as both directory
                    ' and root, so later lookups still use a full path.
                    If Not File.Exists(MyDwg) Then
                        dirname = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                        dirroot = dirname
                        Activedwg = dirname & "\" & MyDwg
                    End If
                    If LiteMode Then
                        'Acad Small mode (No Xref loading)
                        ToolStripButtonUnlockXml.Visible = True
                        ' One XML database per drawing folder, so drawings in the same folder
                        ' share it.
                        Dim XmlDb = dirname & "\LayoutmanagerSmall.xml"
                        clsDbTools.xmlDb = XmlDb
                        clsDbTools.LoadDatabase()
                        ReloadDb(True)
                        clsDbTools.GetDataset("tbUsage", clsDbTools.dsUsage)
                        Dim drResult As DataRow()
                        ' A SMALLMODE row acts as a lock. If none exists, this user claims it with
                        ' name and time and saves at once. If one exists and its user differs,
                        ' ignoring case, loading stops and UsedBy keeps the holder's name for the
                        ' message.
                        drResult = clsDbTools.dsUsage.Tables(0).Select("Content like 'SMALLMODE'")
                        If drResult.Count = 0 Then
                            Dim drNew As DataRow
                            drNew = clsDbTools.dsUsage.Tables(0).NewRow
                            clsDbTools.dsUsage.Tables(0).Rows.Add(drNew)
                            drNew("Content") = "SMALLMODE"
                            drNew("CreateDate") = Now
                            drNew("Usr") = Environment.UserName
                            clsDbTools.UpdateDbChanges()
                        Else
                            UsedBy = drResult(0)("Usr")
                            If UsedBy.ToLower <> Environment.UserName.ToLower Then
                                ContinueLoad = False
                            End If
                        End If
                        ' Registers the folder and drawing and loads both templates only while
                        ' this user holds the lock.
                        If ContinueLoad Then
                            clsDbTools.AddFolderToDb(dirname & "\", "")
                            clsDbTools.AddFileToDb(Activedwg)
                            'load pk template
                            LoadPKTemplate()
                            LoadFormTemplate()
                        End If
                    Else
                        ToolStripButtonUnlockXml.Visible = False
                        With clsDbTools
                            ' Quotes are doubled for the filter syntax, e.g. C:\O'Brien becomes
                            ' C:\O''Brien. Folders match by drive-root prefix and files by the
                            ' prefix that Searchparent returns.
                            .GetDataset("tbFolders", .dsFolders, "Location like '" & Replace(dirroot, "'", "''") & "%'")
                            Dim dbPrjPath As String = clsDbTools.Searchparent(MyDwg)
                            .GetDataset("tbFiles", .dsFiles, "Location like '" & Replace(dbPrjPath, "'", "''") & "%'")
                            .GetDataset("tbPluginData", .dsPluginData, "Plugin='Layoutmanager'")
                            .GetDataset("tbFunctions", .dsFunctions, "", "Order by Priority")
                            .GetDataset("tbNoteType", .dsNoteType, "", "Order by Id")
                        End With
                    End If


                    Dim drSearch() As DataRow
                    ' Exact path match. A hit enables the toolbar and menus and clears FirstLoad;
                    ' a miss disables only the combo and sets FirstLoad.
                    drSearch = clsDbTools.dsFiles.Tables(0).Select("Location = '" & Replace(Activedwg, "'", "''") & "'")
                    If drSearch.Count > 0 Then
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
                    'Not any dwg active
                    ComboBox1.Enabled = False
                    FirstLoad = True
                End If
                ' Also runs with an empty path when no drawing is open.
                GetKopfdaten(Activedwg)
                FillList1()
                ' Another user's lock disables the form and adds a red bold-italic row naming that
                ' user.
                If Not ContinueLoad Then
                    LockForm()
                    Dim li As New ListViewItem
                    li.Text = txDbFile
                    li.SubItems.Add(txXmlInUse & UsedBy)
                    Dim font As New Font(li.Font, FontStyle.Bold Or FontStyle.Italic)
                    li.Font = font
                    li.ForeColor = Color.Red
                    ListView1.Items.Add(li)
                End If
                'fill defpoints list
                Debug.Print("Start DbDrawingReload-FillList: " & Now.ToString)
                FillList2()
                Debug.Print("End DbDrawingReload: " & Now.ToString)
            Catch ex As System.Exception
                ' Any error disables the combo and reports it; Finally restores the cursor on
                ' every path.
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
    ''' Showing the reload button lets the user retry once the lock is released.
    ''' </summary>
    Private Sub LockForm()
        ToolStrip1.Enabled = False
        ContextMenuStrip1.Enabled = False
        ContextMenuStrip2.Enabled = False
        ListView1.Enabled = False
        ListView2.Enabled = False
        ToolStripButtonReload2.Visible = True
    End Sub
    ''' <summary>
    ''' Deletes only a lock row owned by the current user, leaving another user's row in place. It
    ''' exits when dsUsage was never loaded.
    ''' </summary>
    Public Sub UnlockXmlDb()
        Try
            Timer1.Stop()
            If LiteMode Then
                'Acad Small mode (No Xref loading)
                If clsDbTools.dsUsage Is Nothing Then Exit Sub
                Dim UsedBy As String
                UsedBy = Environment.UserName
                Dim drResult As DataRow()
                drResult = clsDbTools.dsUsage.Tables(0).Select("Content like 'SMALLMODE' and Usr like '" & Replace(UsedBy, "'", "''") & "'")
                If drResult.Count > 0 Then
                    drResult(0).Delete()
                    clsDbTools.UpdateDbChanges()
                End If
            End If
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
        End Try
    End Sub
    ''' <summary>
    ''' Besides returning the document name, it sets Acad from the running instance and MyDoc. MyDoc
    ''' is cleared when no document is open.
    ''' </summary>
    Private Function GetActiveDwg() As String
        GetActiveDwg = ""
        Dim AcadDoc As ZwSoft.ZwCAD.ApplicationServices.Document
        AcadDoc = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        If Not AcadDoc Is Nothing Then
            GetActiveDwg = AcadDoc.Name
            Acad = GetObject(, "ZWCAD+.Application")
            MyDoc = Acad.ActiveDocument
        Else
            MyDoc = Nothing
        End If
    End Function
    ''' <summary>
    ''' Loads the tools assembly by reflection and creates the type by name. It returns False when
    ''' the project path is empty or loading throws.
    ''' </summary>
    Private Function GetDbTools() As Boolean
        Try
            Dim Prjpath = Common.GetPrjAppPath()
            Dim PrjToolsPath = ""
            If Prjpath = "" Then Return False
            PrjToolsPath = Prjpath & "ANT_PrjDbTools.dll"

            Dim PrjToolsAssembly = Reflection.Assembly.LoadFrom(PrjToolsPath)
            clsDbTools = PrjToolsAssembly.CreateInstance("ANT_PrjDbTools.clsDbTools")
            Return True
        Catch ex As System.Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Only swaps in the XML backend and records the file; the file itself is read later by
    ''' LoadDatabase.
    ''' </summary>
    Private Function GetDbToolsXml(XmlDbfile As String) As Boolean
        Try
            clsDbTools = New basDbToolsXml
            clsDbTools.xmldb = XmlDbfile
            Return True
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            Return False
        End Try
    End Function
#End Region

End Class
