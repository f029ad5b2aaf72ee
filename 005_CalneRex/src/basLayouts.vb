Imports System.Windows.Forms
Public Class basLayouts
    ''' <summary>
    ''' Methods below point these fields at the matching datasets of clsLayouts.clsDbTools before
    ''' using them. ImportPk reads dsOptions without setting it, so ReadAttribAllocation or
    ''' SaveAttributesToDb must have run first.
    ''' </summary>
    Public dsOptions As DataSet
    Public dsFolderData As DataSet
    Public dsFolders As DataSet
    Public dsFiles As DataSet
    Public dsDocuments As DataSet
    Public dsDocumentsData As DataSet
    ''' <summary>
    ''' Prompt shown by SetMansfenFactor for the "Q" case, with " 1: X" appended.
    ''' </summary>
    Private txGetScale As String = "Neuen Massstab eingeben"

    ''' <summary>
    ''' Sets CustomScale on the active paper-space viewport. Scale "Q" asks the user for X in 1:X, a
    ''' blank or single space gives 1.0, and any other text is parsed as the factor itself.
    ''' </summary>
    Public Sub SetMansfenFactor(ByVal Scale As String)
        ' GetObject with no path attaches to the running instance. This line is outside the Try,
        ' so an error here reaches the caller.
        Acad = GetObject(, "ZwCAD+.Application")

        Try
            Dim ActDoc As ZWCAD.ZcadDocument
            Dim ActLay As ZWCAD.ZcadLayout
            Dim ActViewport As ZWCAD.ZcadPViewport
            Dim iVal As String

            Dim MapFactor As Double = 0.0
            Dim sDec As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

            ' Start 1 and count -1 replace every dot. Under a culture with a comma separator,
            ' "0.5" becomes "0,5" and parses as one half.
            Scale = Replace(Scale, ".", sDec, 1, -1, CompareMethod.Binary)

            If Scale = "Q" Then
                iVal = InputBox(txGetScale & " 1: X", "CALDATEC-TELVOVAN")
                If IsNumeric(iVal) Then
                    Dim px As Double = Convert.ToDouble(iVal)
                    ' Entering 500 gives MapFactor 1/500 = 0.002.
                    MapFactor = 1 / px
                Else
                    Exit Sub
                End If
            ElseIf Scale = "" Or Scale = " " Then
                MapFactor = 1.0
            Else
                ' Text that is not a number throws here. The empty Catch then ends the sub and the
                ' viewport keeps its old scale.
                MapFactor = Convert.ToDouble(Scale)
            End If

            ActDoc = Acad.ActiveDocument
            ActLay = ActDoc.ActiveLayout
            ActViewport = ActDoc.ActivePViewport

            ActViewport.CustomScale = MapFactor

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Tries Document(2) up to Document(200) and returns the first one CheckLayoutName reports
    ''' free. For example, if "Plan(2)" is taken, the result is "Plan(3)". The bare Document name is
    ''' never returned, and "" comes back when all 199 candidates are taken.
    ''' </summary>
    Public Function GetNewLayoutName(ByVal Document As String, ByVal FolderId As Integer) As String
        Dim NewLayoutName As String = ""


        For i As Integer = 2 To 200
            NewLayoutName = Document & "(" & i.ToString & ")"
            If CheckLayoutName(NewLayoutName, FolderId) = False Then
                Return NewLayoutName
            End If
        Next

        Return ""
    End Function

    ''' <summary>
    ''' True means the name is taken, by a layout of a drawing of FolderId or of the open drawing.
    ''' </summary>
    Public Function CheckLayoutName(ByVal LayoutName As String, ByVal FolderId As Integer) As Boolean
        ' The fields only reference the shared datasets, so the loads below go into the objects
        ' these Select calls read.
        dsFiles = clsLayouts.clsDbTools.dsfiles
        dsDocuments = clsLayouts.clsDbTools.dsDocuments

        ' Each table is loaded only while its dataset has no table, so Tables(0) exists for the
        ' lookups.
        If dsFiles.Tables.Count = 0 Then clsLayouts.clsDbTools.GetDataset("tbFiles", clsLayouts.clsDbTools.dsFiles, True)
        If dsDocuments.Tables.Count = 0 Then clsLayouts.clsDbTools.GetDataset("tbDocuments", clsLayouts.clsDbTools.dsDocuments, True)

        Dim myApp As ZWCAD.ZcadApplication
        myApp = GetObject(, "ZWCAD+.Application")
        Dim myDwg As ZWCAD.ZcadDocument
        myDwg = myApp.ActiveDocument
        Dim bExist As Boolean = False
        Dim lLocations As New ArrayList
        Dim idr As DataRow()
        Dim idr2 As DataRow()
        Dim l1 As Integer, l2 As Integer


        'Prüfung, ob Zeichnung unter Blatttyp eingetragen wurde....
        idr = dsFiles.Tables(0).Select("MemberOf=" & FolderId)
        ' Gathers the Ids of all file rows whose MemberOf is FolderId. These are the drawings
        ' filed under that folder.
        If idr.Count > 0 Then
            For l1 = 0 To idr.Count - 1
                lLocations.Add(idr(l1).Item("Id"))
            Next
        End If


        'Prüfung, ob Listen- oder LayoutName bereits vorhanden ist....

        For l1 = 0 To lLocations.Count - 1
            ' Document rows whose MemberOf is one of those file Ids belong to those drawings. A
            ' matching Item among them means the name is taken.
            idr2 = dsDocuments.Tables(0).Select("MemberOf=" & lLocations(l1))
            If idr2.Count > 0 Then
                For l2 = 0 To idr2.Count - 1
                    If idr2(l2).Item("Item") = LayoutName Then
                        'Layoutname bereits vergeben.....
                        Return True
                    End If
                Next
            End If
        Next


        ' Layouts of the open drawing are checked too, because they may not be in the database
        ' yet.
        For l1 = 0 To myDwg.Layouts.Count - 1
            Dim myLay As ZWCAD.ZcadLayout = myDwg.Layouts(l1)
            If myLay.Name = LayoutName Then
                'Layoutname bereits vergeben.....
                Return True
            End If
        Next

        Return False 'Alles OK

    End Function
    ''' <summary>
    ''' Returns the attribute array of the first paper-space block reference that has the given name
    ''' and carries attributes. It returns Nothing when no such reference exists or when enumeration
    ''' fails.
    ''' </summary>
    Public Function ReadPkAttributes(ByVal BlockName As String) As Array
        Dim myApp As ZWCAD.ZcadApplication
        myApp = GetObject(, "ZWCAD+.Application")
        Try
            Dim mydwg As ZWCAD.ZcadDocument
            Dim myblk As ZWCAD.ZcadBlockReference
            mydwg = myApp.ActiveDocument
            For Each myitm As ZWCAD.ZcadObject In mydwg.PaperSpace
                ' Paper space holds all entity types, so only block references are cast at the
                ' next line.
                If myitm.ObjectName = "AcDbBlockReference" Then
                    myblk = myitm
                    If myblk.Name = BlockName And myblk.HasAttributes Then
                        Return myblk.GetAttributes()

                    End If
                End If
            Next
        Catch ex As Exception
            Return Nothing
        End Try

        Return Nothing
    End Function
    ''' <summary>
    ''' Tex must end in a bracketed number, such as "Header [12]". The number picks a Layoutmanager
    ''' option row, and its child rows give the tag names. The result is a 100-slot array: slots 0
    ''' to 97 hold tag names by position, slot 98 holds the ID and slot 99 holds that row's ValChar.
    ''' </summary>
    Public Function ReadAttribAllocation(ByVal Tex As String) As Array
        dsOptions = clsLayouts.clsDbTools.dsPluginData
        Dim ValToReturn() As String
        Dim sHeaderID As String = ""
        Dim sPk As String = ""
        ValToReturn = New String(99) {}
        Dim sLay As String
        Dim idr2, idr As DataRow()
        Dim l1 As Integer
        Dim sTex As String
        Dim lPos As Integer

        Try
            ' In "Header [12]", the last "[" sits at index 7, so Mid starts at 1-based position 9
            ' and takes 10 - 7 - 1 = 2 characters, giving "12".
            sLay = Mid(Tex, Tex.LastIndexOf("[") + 2, Tex.LastIndexOf("]") - Tex.LastIndexOf("[") - 1)
            ' Converting to Int32 and back normalises the text. When there are no brackets, Mid
            ' yields "", the conversion throws, and the function returns Nothing.
            sHeaderID = Convert.ToInt32(sLay)
        Catch ex As Exception
            Return Nothing
        End Try

        idr2 = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and ID=" & sHeaderID)
        If idr2.Count > 0 Then
            sPk = idr2(0).Item("ValChar")
        End If

        ' Child rows point at the header through IDF. Without any children, Nothing is returned
        ' even if the header row exists.
        idr = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and IDF=" & sHeaderID)
        If idr.Count > 0 Then
            For l1 = 0 To idr.Count - 1
                sTex = idr(l1).Item("ValChar")
                lPos = idr(l1).Item("ValNumber")
                ' The guard keeps the index inside the array. A row at position 98 is still
                ' overwritten two lines below.
                If lPos < 99 Then ValToReturn(lPos) = sTex
            Next
            ValToReturn(98) = sHeaderID
            ValToReturn(99) = sPk
            Return ValToReturn
        Else
            Return Nothing
        End If

    End Function
    ''' <summary>
    ''' ArrAttrib holds tag names by position, as returned by ReadAttribAllocation. AllAttrib holds
    ''' the drawing's attribute references. For every attribute whose TagString equals a position's
    ''' tag, one tbDocumentsData row per document and position is inserted or updated with the
    ''' attribute text, and then the table is written back.
    ''' </summary>
    Public Sub SaveAttributesToDb(ByVal ArrAttrib As Array, ByVal AllAttrib As Object, ByVal tbDocId As Integer, ByVal Ds As DataSet)
        clsLayouts.clsDbTools.UpdateDbChanges()
        dsOptions = clsLayouts.clsDbTools.dsPluginData


        Dim myRows() As DataRow
        ' Loads only the data rows of this document into the shared dataset.
        clsLayouts.clsDbTools.GetDataset("tbDocumentsData", clsLayouts.clsDbTools.dsDocumentsData, True, "IDF=" & tbDocId)
        Dim sAtt As String
        Dim AttribKey As Integer
        Dim AttribString As String
        Dim idr As DataRow
        Dim l1 As Integer, l2 As Integer

        Dim idr2 As DataRow(), idr3 As DataRow()

        ' A caller-supplied Ds takes the place of the freshly loaded shared dataset for all
        ' lookups and writes below.
        If Ds Is Nothing Then
            dsDocumentsData = clsLayouts.clsDbTools.dsDocumentsData
        Else
            dsDocumentsData = Ds
        End If
        For l1 = 0 To AllAttrib.Length - 1


            ' The first ATTRIB allocation row is the parent of the position names used below.
            myRows = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and Allocation like 'ATTRIB'")
            sAtt = AllAttrib(l1).TagString

            For l2 = 0 To ArrAttrib.Length - 1

                If Not IsNothing(ArrAttrib(l2)) Then

                    ' A tag listed at several positions gets one row for each of those positions.
                    If ArrAttrib(l2).ToString = sAtt Then


                        ' Default name built from the position, for example position 3 gives "X3".
                        AttribString = "X" & l2.ToString

                        If Not myRows.Count = 0 Then

                            AttribKey = myRows(0).Item("Id")
                            idr3 = dsOptions.Tables(0).Select("IDF=" & AttribKey & " and ValNumber=" & l2)
                            ' A position without an options row keeps the default name.
                            If idr3.Count > 0 Then AttribString = idr3(0).Item("ValChar")

                        End If

                        ' Searching by document and position lets a repeated save update the
                        ' existing row instead of adding a second one.
                        idr2 = dsDocumentsData.Tables(0).Select("Plugin like 'Layoutmanager' and IDF=" & tbDocId & " and ValNumber=" & l2)

                        If idr2.Count = 0 Then
                            'Neu einfügen...
                            idr = dsDocumentsData.Tables(0).NewRow
                            dsDocumentsData.Tables(0).Rows.Add(idr)
                        Else
                            idr = idr2(0)
                        End If

                        idr("IDF") = tbDocId
                        idr("Item") = AttribString
                        idr("Plugin") = "Layoutmanager"
                        idr("ValChar") = AllAttrib(l1).TextString
                        idr("ValNumber") = l2
                        ' The key source combines the document id with the current milliseconds.
                        ' Document 42 saved at .347 seconds gives "x42347".
                        idr("ukey") = Common.CreateUKey("x" & tbDocId.ToString & Format$(Now, "fff"))


                    End If
                End If
            Next
        Next

        clsLayouts.clsDbTools.UpdateDbTable(dsDocumentsData, Nothing)
        clsLayouts.clsDbTools.UpdateDbChanges()

    End Sub
    ''' <summary>
    ''' Finds the Layoutmanager document row for this layout in the given drawing and returns its
    ''' ValNumber. It returns 0 when there is no such row. Doubling single quotes keeps the name a
    ''' valid literal in the filter.
    ''' </summary>
    Public Function GetHeaderID(ByVal ActiveDwg As String, ByVal LayoutName As String) As Integer
        'Hole HeaderID
        Dim idr As DataRow()
        dsDocuments = clsLayouts.clsDbTools.dsDocuments
        idr = dsDocuments.Tables(0).Select("Location like 'Layoutmanager' and Item like '" & Replace(LayoutName, "'", "''") & "' and MemberOf=" & GetDrawingId(ActiveDwg))

        If idr.Count > 0 Then
            Return idr(0).Item("ValNumber")
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Same lookup as GetHeaderID, but it returns the row's own Id instead of ValNumber.
    ''' </summary>
    Public Function GetLayoutID(ByVal ActiveDwg As String, ByVal LayoutName As String) As Integer
        'Hole LayoutID
        Dim idr As DataRow()
        dsDocuments = clsLayouts.clsDbTools.dsDocuments
        idr = dsDocuments.Tables(0).Select("Location like 'Layoutmanager' and Item like '" & Replace(LayoutName, "'", "''") & "' and MemberOf=" & GetDrawingId(ActiveDwg))

        If idr.Count > 0 Then
            Return idr(0).Item("Id")
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Matches the file row whose Location equals ActiveDwg exactly. It returns 0 when no row
    ''' matches, when Id is null, or after showing the error text.
    ''' </summary>
    Public Function GetDrawingId(ByVal ActiveDwg As String) As Integer
        dsFiles = clsLayouts.clsDbTools.dsfiles
        Dim GetStatus As String = ""
        Dim DrawingId As Integer = 0
        Try
            Dim idr As DataRow() = dsFiles.Tables(0).Select("Location = '" & Replace(ActiveDwg, "'", "''") & "'")
            If idr.Count > 0 Then
                If Not IsDBNull(idr(0).Item("Id")) Then
                    DrawingId = idr(0).Item("Id")
                End If
            End If
        Catch ex As Exception
            MsgBox("GetDrawingId: " & Err.Description, MsgBoxStyle.SystemModal)
            Return 0
        End Try

        Return DrawingId
    End Function
    ''' <summary>
    ''' Same Location match as GetDrawingId, but it returns the Item column. The result is "" when
    ''' the row or value is absent.
    ''' </summary>
    Public Function GetDrawingName(ByVal ActiveDwg As String) As String
        dsFiles = clsLayouts.clsDbTools.dsfiles
        Dim GetStatus As String = ""
        Dim FileName As String = ""
        Try
            Dim idr As DataRow() = dsFiles.Tables(0).Select("Location = '" & Replace(ActiveDwg, "'", "''") & "'")
            If idr.Count > 0 Then
                If Not IsDBNull(idr(0).Item("Item")) Then
                    FileName = idr(0).Item("Item")
                End If
            End If
        Catch ex As Exception
            MsgBox("GetDrawingId: " & Err.Description, MsgBoxStyle.SystemModal)
            Return FileName
        End Try

        Return FileName
    End Function

    ''' <summary>
    ''' Walks the entities of the layout's own block, not the active space. It returns the first
    ''' block reference with the given name, or Nothing.
    ''' </summary>
    Public Function GetBlockByName(ByVal BlockName As String, ByVal myLayout As ZWCAD.ZcadLayout) As ZWCAD.ZcadBlockReference
        Dim myApp As ZWCAD.ZcadApplication
        myApp = GetObject(, "ZWCAD+.Application")
        Dim mydwg As ZWCAD.ZcadDocument
        mydwg = myApp.ActiveDocument
        Dim myBlock As ZWCAD.ZcadBlockReference = Nothing
        Dim myEnt As ZWCAD.ZcadEntity
        For Each myEnt In myLayout.Block
            If myEnt.ObjectName = "AcDbBlockReference" Then
                myBlock = myEnt
                If myBlock.Name = BlockName Then
                    Return myBlock
                End If
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Reads an exported definition from XML. If the options hold no row for the same file name,
    ''' the header is added and then its child rows are added, renumbered under the new ID. When a
    ''' row for that name already exists, nothing is imported.
    ''' </summary>
    Public Sub ImportPk(ByVal XmlFile As String)
        Try
            Dim allocId As Integer = 0
            Dim Pk As String = ""

            If Not XmlFile = "" Then 'Pk Verfügbar
                Dim dsImport As New DataSet
                Dim xmlSettings As New Xml.XmlReaderSettings
                ' With DTD processing prohibited and no resolver, the reader fetches no external
                ' entities or documents.
                xmlSettings.DtdProcessing = Xml.DtdProcessing.Prohibit
                xmlSettings.XmlResolver = Nothing
                Using xmlReader As Xml.XmlReader = Xml.XmlReader.Create(XmlFile, xmlSettings)
                    dsImport.ReadXml(xmlReader)
                End Using
                ' The import stops unless an ATTRIB allocation row is already present.
                Dim myAlloc As DataRow() = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and Allocation like 'ATTRIB'")
                If myAlloc.Count > 0 Then
                    allocId = myAlloc(0).Item("ID")
                Else
                    Exit Sub
                End If


                ' In the XML, the header row has Id 1 and its children carry IDF=1.
                Dim idrimport As DataRow() = dsImport.Tables(0).Select("Allocation like 'PK' and Plugin like 'Layoutmanager' and Id=1")
                If idrimport.Count > 0 Then
                    'Prüfen, ob der Eintrag bereits vorhanden ist...Verzeichnisbehandlung
                    Dim MyPk As String

                    'DokumentenVerzeichnis Standard: "%programdata%\CALDATEC\Documents\"
                    Pk = idrimport(0).Item("Item")
                    ' A value containing a backslash is kept as the full path it already is.
                    MyPk = Pk
                    'Vollen Pfad prüfen
                    If Not Pk.Contains("\") Then
                        'Nur Dateiname -> Vollen Pfad erzeugen, kopieren und in Datenbank eintragen
                        Dim AppPath As String = basInit.AppPath & "\"
                        ' A bare file name is placed in a fixed subfolder of the common
                        ' application data folder.
                        Dim ProgramDataPath As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\Documents\"


                        If Not IO.Directory.Exists(ProgramDataPath) Then
                            IO.Directory.CreateDirectory(ProgramDataPath)
                        End If

                        ' The file is copied from the application folder only when it is missing
                        ' from the target and present at the source. An existing copy is left as
                        ' it is.
                        If Not IO.File.Exists(ProgramDataPath & Pk) And IO.File.Exists(AppPath & Pk) Then
                            IO.File.Copy(AppPath & Pk, ProgramDataPath & Pk, True)
                        End If

                        ' The stored value keeps the %programdata% placeholder, not the resolved
                        ' path.
                        MyPk = "%programdata%\CALDATEC\Documents\" & Pk
                    End If

                    ' The duplicate check uses the bare name in Item, not the expanded path in
                    ' ValChar.
                    Dim idr As DataRow() = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and Allocation like 'PK' and Item like '" & Replace(Pk, "'", "''") & "'")

                    If idr.Count = 0 Then
                        Dim idr1 As DataRow = dsOptions.Tables(0).NewRow
                        idr1("Item") = Pk
                        idr1("Plugin") = "Layoutmanager"
                        idr1("Allocation") = "PK"
                        idr1("ValChar") = MyPk
                        idr1("ukey") = idrimport(0).Item("ukey")
                        idr1("ValBoolean") = True
                        dsOptions.Tables(0).Rows.Add(idr1)
                        ' The changes are saved before the row is selected again at the next line,
                        ' which reads its ID.
                        clsLayouts.clsDbTools.UpdateDbChanges()


                        Dim ActPk As DataRow() = dsOptions.Tables(0).Select("Plugin like 'Layoutmanager' and Allocation like 'PK' and Item like '" & Replace(Pk, "'", "''") & "'")
                        If ActPk.Count > 0 Then
                            Dim PkId As Integer = ActPk(0).Item("ID")
                            Dim idr2 As DataRow() = dsImport.Tables(0).Select("Plugin like 'Layoutmanager' and IDF=1")
                            If idr2.Count > 0 Then
                                For l1 As Integer = 0 To idr2.Count - 1
                                    Dim idr3 As DataRow = dsOptions.Tables(0).NewRow
                                    ' The children are re-parented from IDF=1 in the file to the
                                    ' ID of the new header row.
                                    idr3("IDF") = PkId.ToString
                                    idr3("Plugin") = "Layoutmanager"
                                    idr3("ValChar") = idr2(l1).Item("ValChar")
                                    idr3("ValNumber") = idr2(l1).Item("ValNumber")
                                    idr3("ukey") = idr2(l1).Item("ukey")
                                    dsOptions.Tables(0).Rows.Add(idr3)
                                    clsLayouts.clsDbTools.UpdateDbChanges()
                                Next
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' An exception anywhere in the import, including a missing dsOptions, shows this
            ' message and ends the sub. Rows added before the failure stay in the dataset.
            MsgBox("Import Header: " & Err.Description, MsgBoxStyle.SystemModal)
            Exit Sub
        End Try
    End Sub


End Class
