' Links layouts of the drawing open in a running GCAD instance to rows in datasets shared through
' clsLayouts.clsDbTools, and reads and stores title-block attribute values. Lookups resolve a
' drawing's file row by its path with GetDrawingId, then find the layout's document row by layout
' name and that drawing id. Tag allocation comes from Layoutmanager option rows, where a parent
' row's ID is the IDF of its children and a child's ValNumber is a slot index.
' ReadAttribAllocation builds the slot array that SaveAttributesToDb consumes. Most methods
' refresh the public dataset fields from clsDbTools before querying, but ImportPk reads dsOptions
' as it stands, so ReadAttribAllocation or SaveAttributesToDb must have set it first.
Imports System
Imports System.Data
Imports System.IO
Imports gMap.Generic
Imports gmdb
Imports GcadVbaLib
Imports System.Runtime.InteropServices.Marshal
Imports TELVOVAN_Library.basCAD
Imports TELVOVAN_Library.Common
Public Class basLayouts
    ''' <summary>
    ''' Plugin option rows: tag allocations, ATTRIB names and imported PK headers. Only
    ''' ReadAttribAllocation and SaveAttributesToDb assign it.
    ''' </summary>
    Public dsOptions As DataSet
    Public dsFolderData As DataSet
    Public dsFolders As DataSet
    Public dsFiles As DataSet
    Public dsDocuments As DataSet
    Public dsDocumentsData As DataSet
     ''' <summary>
     ''' Tries the suffixes (2) to (200) in order and returns the first free one. For example "Plan"
     ''' gives "Plan(2)", or "Plan(3)" if "Plan(2)" is taken. When all 199 names are taken it
     ''' returns "", which callers must handle.
     ''' </summary>
     Public Function GetNewLayoutName(Document As String, FolderId As Integer) As String
        Dim Proposal As String = ""
        For i As Integer = 2 To 200
            Proposal = Document & "(" & i.ToString & ")"
            If Not CheckLayoutName(Proposal, FolderId) Then Return Proposal
        Next
        Return ""
    End Function
    ''' <summary>
    ''' Returns True when the name is taken. A name counts as taken if a document row belongs to any
    ''' file in the folder, or if the active drawing already has a layout of that name.
    ''' </summary>
    Public Function CheckLayoutName(LayoutName As String, FolderId As Integer) As Boolean

        dsFiles = clsLayouts.clsDbTools.dsfiles
        dsDocuments = clsLayouts.clsDbTools.dsDocuments

        ' The tables are loaded only while the shared dataset has no tables, so later calls reuse
        ' the rows already loaded.
        If dsFiles.Tables.Count = 0 Then clsLayouts.clsDbTools.GetDataset("tbFiles", clsLayouts.clsDbTools.dsFiles)
        If dsDocuments.Tables.Count = 0 Then clsLayouts.clsDbTools.GetDataset("tbDocuments", clsLayouts.clsDbTools.dsDocuments)

        ' GetObject without a path attaches to an already running instance and throws if none is
        ' running.
        Dim thisAppG As GcadApplication = GetObject(, "GCAD.Application")
        Dim thisDwg As GcadDocument = thisAppG.ActiveDocument
        Dim InList As Boolean = False
        Dim DocList As New ArrayList

        'Exist Document in the folder
        Dim Rows() As DataRow = dsFiles.Tables(0).Select("MemberOf=" & FolderId)
        ' Collects the Id of every file row in the folder; document rows point to these through
        ' MemberOf.
        If Rows.Count > 0 Then
            For j As Integer = 0 To Rows.Count - 1
                DocList.Add(Rows(j).Item("Id"))
            Next
        End If
        ' A folder with no file rows adds no documents, so only the open drawing's layouts are
        ' checked.


        'Check Name
        For j As Integer = 0 To DocList.Count - 1
            ' Document rows keep the layout name in Item, and their MemberOf is a file Id from
            ' DocList.
            Rows = dsDocuments.Tables(0).Select("MemberOf=" & DocList(j))
            If Rows.Count > 0 Then
                For r As Integer = 0 To Rows.Count - 1
                    If Rows(r).Item("Item") = LayoutName Then Return True
                Next
            End If
        Next

        ' Also checks the live drawing, so a layout not yet written to the database still blocks
        ' its name.
        For l As Integer = 0 To thisDwg.Layouts.Count - 1
            Dim lay As GcadLayout = thisDwg.Layouts(l)
            If lay.Name = LayoutName Then Return True
        Next

        Return False
    End Function
    ''' <summary>
    ''' Returns the attributes of the first block reference in the active paper space whose Name
    ''' matches and that has attributes. It returns Nothing when there is no match or any exception
    ''' is raised. It matches Name, whereas GetBlockByName matches EffectiveName.
    ''' </summary>
    Public Function ReadPkAttributes(BlockName As String) As Array
        Dim Attributes As Array
        Dim thisAppG As GcadApplication = GetObject(, "GCAD.Application")
        Try
            Dim thisDwg As GcadDocument = thisAppG.ActiveDocument
            Dim thisBlock As GcadBlockReference
            For Each objB As GcadObject In thisDwg.PaperSpace
                If objB.ObjectName = "AcDbBlockReference" Then
                    thisBlock = DirectCast(objB, GcadBlockReference)
                    If thisBlock.Name = BlockName And thisBlock.HasAttributes Then
                        Attributes = thisBlock.GetAttributes
                        Return Attributes
                    End If
                End If
            Next

        Catch ex As Exception
            Return Nothing
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Reads a numeric id from the last [..] in Tex and builds a 100-slot tag array. Child option
    ''' rows (IDF = id) put their ValChar at slot ValNumber. Slot 98 then gets the id as text and
    ''' slot 99 the ValChar of the row whose ID is the id. It returns Nothing if the id does not
    ''' parse or the id has no child rows.
    ''' </summary>
    Public Function ReadAttribAllocation(Tex As String) As Array
        dsOptions = clsLayouts.clsDbTools.dsPluginData
        Dim ATR(99) As String
        Dim TagString As String
        Dim s As String = ""
        TagString = ""

        Dim rows() As DataRow

        Dim tex_imie As String = ""
        Try
            ' Mid is 1-based while LastIndexOf is 0-based, hence the +2. For "Header [12]": "[" is
            ' at 7, so Mid starts at 9, and the length is 10 - 7 - 1 = 2, giving "12".
            tex_imie = Mid(Tex, Tex.LastIndexOf("[") + 2, Tex.LastIndexOf("]") - Tex.LastIndexOf("[") - 1)
            ' Convert throws on non-numeric text and so ends in Nothing. The result is kept as a
            ' string so it can be joined into the Select filters.
            s = Convert.ToInt32(tex_imie)
        Catch ex As Exception
            Return Nothing
        End Try

        rows = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and ID=" & s)
        If rows.Count > 0 Then TagString = rows(0)("ValChar")

        rows = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and IDF=" & s)
        If rows.Count > 0 Then

            Dim i As Integer
            Dim TagText As String
            Dim intStr As Integer

            For i = 0 To rows.Count - 1
                TagText = rows(i)("ValChar")
                intStr = rows(i)("ValNumber")
                ' Rows with ValNumber 99 or above are skipped, because slot 99 is filled with the
                ' header text below.
                If intStr < 99 Then ATR(intStr) = TagText
            Next
            ATR(98) = s
            ATR(99) = TagString
            Return ATR

        Else
            Return Nothing
        End If

    End Function
    ''' <summary>
    ''' For each attribute in AllAttrib, it finds every slot in ArrAttrib whose tag equals the
    ''' attribute's TagString. It then updates or inserts a data row for tbDocId at that slot,
    ''' holding the attribute's TextString. Pending changes are committed before loading and again
    ''' after writing.
    ''' </summary>
    Public Sub SaveAttributesToDb(ArrAttrib As Array, AllAttrib As Object, tbDocId As Integer, Ds As DataSet)
        clsLayouts.clsDbTools.UpdateDbChanges()
        dsOptions = clsLayouts.clsDbTools.dsPluginData
        ' Loads only this document's data rows. A dataset passed in Ds is used instead of the
        ' loaded one.
        clsLayouts.clsDbTools.GetDataset("tbDocumentsData", clsLayouts.clsDbTools.dsDocumentsData, "IDF=" & tbDocId)

        Dim row() As DataRow
        Dim TagString As String
        Dim AttribNumber As Integer
        Dim ProjectAttrName As String
        Dim Row_ As DataRow
        Dim ro(), ro2() As DataRow

        If Ds Is Nothing Then
            dsDocumentsData = clsLayouts.clsDbTools.dsDocumentsData
        Else
            dsDocumentsData = Ds
        End If
        For i As Integer = 0 To AllAttrib.Length - 1
            ' The first ATTRIB option row is the parent whose children give project attribute
            ' names per slot.
            row = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and Allocation like 'ATTRIB'")

            TagString = AllAttrib(i).TagString
            For j As Integer = 0 To ArrAttrib.Length - 1
                If Not IsNothing(ArrAttrib(j)) Then
                    If ArrAttrib(j).ToString = TagString Then
                        ' The default name is the slot, e.g. "X3" for slot 3. It is replaced when
                        ' an ATTRIB child row has ValNumber 3.
                        ProjectAttrName = "X" & j.ToString

                        'Get item from ProjectAttributes
                        If row.Count > 0 Then
                            AttribNumber = row(0)("Id")
                            ro = dsOptions.Tables(0).Select("IDF=" & AttribNumber & " and ValNumber=" & j)
                            If ro.Count > 0 Then ProjectAttrName = ro(0)("ValChar")
                        End If
                        'Seak in DbProject tab for existing/new row
                        ro2 = dsDocumentsData.Tables(0).Select("Plugin like 'Layoutmanager' and IDF=" & tbDocId & " and ValNumber=" & j)
                        ' The key is document plus slot, so saving again overwrites the value
                        ' instead of duplicating it.
                        If ro2.Count = 0 Then
                            'make new row
                            Row_ = dsDocumentsData.Tables(0).NewRow
                            'Add row
                            dsDocumentsData.Tables(0).Rows.Add(Row_)
                        Else
                            Row_ = ro2(0)
                        End If
                        'Set values
                        Row_("IDF") = tbDocId
                        Row_("Item") = ProjectAttrName
                        Row_("Plugin") = "Layoutmanager"
                        Row_("ValChar") = AllAttrib(i).TextString
                        Row_("ValNumber") = j
                        ' The key seed combines the document id with the current millisecond.
                        Row_("ukey") = Common.CreateUKey("x" & tbDocId.ToString & Format(Now, "fff"))
                    End If
                End If
            Next
        Next
        clsLayouts.clsDbTools.UpdateDbTable(dsDocumentsData, Nothing)
        clsLayouts.clsDbTools.UpdateDbChanges()

    End Sub

    ''' <summary>
    ''' Returns the ValNumber of the layout's document row, or 0 when no row matches. Single quotes
    ''' in the name are doubled so it fits the filter's string literal.
    ''' </summary>
    Public Function GetHeaderID(ActiveDwg As String, LayoutName As String) As Integer
        dsDocuments = clsLayouts.clsDbTools.dsDocuments
        Dim Row() As DataRow = dsDocuments.Tables(0).Select("Location like 'Layoutmanager' and Item like '" & Replace(LayoutName, "'", "''") & "' and MemberOf=" & GetDrawingId(ActiveDwg))
        If Row.Count > 0 Then
            Return Row(0)("ValNumber")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Same match as GetHeaderID, but returns the document row's own Id, or 0 when not found.
    ''' </summary>
    Public Function GetLayoutID(ByVal ActiveDwg As String, ByVal LayoutName As String) As Integer
        dsDocuments = clsLayouts.clsDbTools.dsDocuments
        Dim Row() As DataRow = dsDocuments.Tables(0).Select("Location like 'Layoutmanager' and Item like '" & Replace(LayoutName, "'", "''") & "' and MemberOf=" & GetDrawingId(ActiveDwg))
        If Row.Count > 0 Then
            Return Row(0)("Id")
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Matches the drawing's full path against tbFiles Location. It returns 0 when there is no row,
    ''' the Id is null, or the query throws; in the last case it also shows a message box. A 0 here
    ''' makes GetHeaderID and GetLayoutID find nothing.
    ''' </summary>
    Public Function GetDrawingId(ByVal ActiveDwg As String) As Integer
        dsFiles = clsLayouts.clsDbTools.dsfiles
        Dim LocalisationDrawing As String = ""
        Dim tbOldId As Integer = 0
        Try
            Dim Row() As DataRow = dsFiles.Tables(0).Select("Location like '" & Replace(ActiveDwg, "'", "''") & "'")
            If Row.Count > 0 Then
                If Not IsDBNull(Row(0)("Id")) Then
                    tbOldId = Row(0)("Id")
                End If
            End If

        Catch ex As Exception
            MsgBox("GetDrawingId: " & Err.Description, MsgBoxStyle.SystemModal)
            Return 0
        End Try
        Return tbOldId
    End Function
    ''' <summary>
    ''' Like GetDrawingId, but returns the file row's Item, or "" on any miss or error.
    ''' </summary>
    Public Function GetDrawingName(ActiveDwg As String) As String
        dsFiles = clsLayouts.clsDbTools.dsfiles
        Dim LocalisationDrawing As String = ""
        Dim tbOldName As String = ""
        Try
            Dim Row() As DataRow = dsFiles.Tables(0).Select("Location like '" & Replace(ActiveDwg, "'", "''") & "'")
            If Row.Count > 0 Then
                If Not IsDBNull(Row(0)("Item")) Then
                    tbOldName = Row(0)("Item")
                End If
            End If

        Catch ex As Exception
            MsgBox("GetDrawingId: " & Err.Description, MsgBoxStyle.SystemModal)
            Return tbOldName
        End Try
        Return tbOldName
    End Function
    ''' <summary>
    ''' Walks the layout's own block and returns the first reference whose EffectiveName matches, or
    ''' Nothing.
    ''' </summary>
    Public Function GetBlockByName(BlockName As String, myLayout As GcadLayout) As GcadBlockReference
        Dim thisAppG As GcadApplication = GetObject(, "GCAD.Application")
        Dim thisDwg As GcadDocument = thisAppG.ActiveDocument
        Dim tB As GcadBlockReference = Nothing
        For Each objB As GcadEntity In myLayout.Block
            If objB.ObjectName = "AcDbBlockReference" Then
                tB = DirectCast(objB, GcadBlockReference)
                If tB.EffectiveName = BlockName Then
                    Return tB
                End If
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Imports a title-block definition from an XML dataset. Its PK row with Id=1 names a file, and
    ''' that row's IDF=1 rows hold the tag slots. Nothing is added if the file name already exists
    ''' as a PK option or no ATTRIB option row exists.
    ''' </summary>
    Public Sub ImportPk(XmlFile As String)
        Try
            Dim ParentId As Integer = 0
            Dim FileName As String = ""
            Dim ro() As DataRow
            If Not XmlFile = "" Then

                Dim dsImportData As New DataSet
                Dim xmlSettings As New System.Xml.XmlReaderSettings
                ' Prohibiting DTDs and clearing the resolver stops the reader from loading
                ' external content.
                xmlSettings.DtdProcessing = System.Xml.DtdProcessing.Prohibit
                xmlSettings.XmlResolver = Nothing
                Using xmlReader As System.Xml.XmlReader = System.Xml.XmlReader.Create(XmlFile, xmlSettings)
                    dsImportData.ReadXml(xmlReader)
                End Using
                ro = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and Allocation like 'ATTRIB'")
                If ro.Count > 0 Then
                    ParentId = ro(0)("ID")
                Else
                    Exit Sub
                End If
                Dim ro2() As DataRow = dsImportData.Tables(0).Select("Allocation like 'PK' and Plugin like 'Layoutmanager' and Id=1")
                If ro2.Count > 0 Then
                    FileName = ro2(0).Item("Item")
                    Dim LogoPath As String = FileName
                    ' A bare file name is copied from the application folder to the common data
                    ' folder if it is not there yet. It is then stored as a %programdata% path;
                    ' names with a folder are kept as given.
                    If Not FileName.Contains("\") Then
                        Dim pathToxml As String = basInit.AppPath & "\"
                        Dim pathDir = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\Documents\"
                        If Not IO.Directory.Exists(pathDir) Then IO.Directory.CreateDirectory(pathDir)
                        If Not IO.File.Exists(pathDir & FileName) And IO.File.Exists(pathToxml & FileName) Then IO.File.Copy(pathToxml & FileName, pathDir & FileName, True)
                        LogoPath = "%programdata%\CALDATEC\Documents\" & FileName
                    End If
                    Dim rowCh() As DataRow = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and Allocation like 'PK' and Item like '" & Replace(FileName, "'", "''") & "'")
                    If rowCh.Count = 0 Then
                        Dim NewRow As DataRow = dsOptions.Tables(0).NewRow
                        NewRow("Item") = FileName
                        NewRow("Plugin") = "Layoutmanager"
                        NewRow("Allocation") = "PK"
                        NewRow("ValChar") = LogoPath
                        NewRow("ukey") = ro2(0)("ukey")
                        NewRow("ValBoolean") = True
                        dsOptions.Tables(0).Rows.Add(NewRow)
                        ' The header is committed before it is selected again, so its ID can serve
                        ' as the IDF of the child rows.
                        clsLayouts.clsDbTools.UpdateDbChanges()

                        Dim rowNew() As DataRow = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and Allocation like 'PK' and Item like '" & Replace(FileName, "'", "''") & "'")
                        If rowNew.Count > 0 Then
                            Dim ParentNewId As Integer = rowNew(0)("ID")
                            Dim rowData() As DataRow = dsImportData.Tables(0).Select("Plugin like 'Layoutmanager' and IDF=1")
                            If rowData.Count > 0 Then
                                For i As Integer = 0 To rowData.Count - 1
                                    Dim NewDataRow As DataRow = dsOptions.Tables(0).NewRow
                                    NewDataRow("IDF") = ParentNewId.ToString
                                    NewDataRow("Plugin") = "Layoutmanager"
                                    NewDataRow("ValChar") = rowData(i)("ValChar")
                                    NewDataRow("ValNumber") = rowData(i)("ValNumber")
                                    NewDataRow("ukey") = rowData(i)("ukey")
                                    dsOptions.Tables(0).Rows.Add(NewDataRow)
                                    clsLayouts.clsDbTools.UpdateDbChanges()
                                Next
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any failure, including dsOptions not yet being set, only shows a message. Rows
            ' committed before the failure stay in place.
            MsgBox("Import Header: " & Err.Description, MsgBoxStyle.SystemModal)
        End Try
    End Sub
End Class
