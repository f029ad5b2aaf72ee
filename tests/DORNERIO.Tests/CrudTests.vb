Imports Xunit

''' <summary>
''' Each manager's add / edit / get / search / delete on its table, through doMD as the
''' plug-in holds it, with DATABASE_TYPE Access and SQL Server (every manager has one branch each).
''' </summary>
Public Class CrudTests

    ''' <summary>
    ''' A fixed date with no time part, written as LastUpdateDate and compared back exactly. Later
    ''' tests shift it by days or hours to check that those parts survive too.
    ''' </summary>
    Private Shared ReadOnly Day As New Date(2025, 3, 1)

    ''' <summary>
    ''' Blob payloads are UTF-8 text, so a failed comparison shows readable content. Assert.Equal
    ''' compares the byte arrays element by element.
    ''' </summary>
    Private Shared Function Bytes(ByVal s As String) As Byte()
        Return System.Text.Encoding.UTF8.GetBytes(s)
    End Function

    ''' <summary>
    ''' Every theory runs twice, once per DataBase value. Each run calls the same manager method,
    ''' which chooses its Access or SQL Server branch from the type given to DbLIM.
    ''' </summary>
    <Theory>
    <InlineData(doMD.DataBase.MSACCESS)>
    <InlineData(doMD.DataBase.SQLSERVER)>
    Public Sub Categories(ByVal type As doMD.DataBase)
        ' The test only adds ID 5 and relies on category 2 already being present, which the last
        ' assertion reads.
        Using db As New DbLIM(type)
            Dim m As doCategoryManager = db.MD.CategoryManager
            Dim c As doCategory = m.getNewdoCategory()
            c.CategoryIDP = 5
            c.Name = "Glas"
            c.Remarks = "Verglasung"
            c.ICON = Bytes("ICON")
            c.Published = 1
            c.LastUpdateDate = Day
            m.adddoCategory(c)

            Dim got As doCategory = m.getdoCategory(5)
            Assert.Equal("Glas", got.Name)
            Assert.Equal(Bytes("ICON"), got.ICON)
            Assert.Equal(CByte(1), got.Published)
            Assert.Equal(Day, got.LastUpdateDate)
            ' The test expects getMaxCount_Category to report Day, the LastUpdateDate just
            ' written, which is a date and not a count.
            Assert.Equal(Day, m.getMaxCount_Category())

            got.Name = "Glasprofile"
            Assert.True(m.editdoCategory(got))
            ' The search filter uses the column name CategoryName, while the object exposes the
            ' same value as Name. The text is passed as a raw condition.
            Assert.Equal(5L, m.searchdoCategory("CategoryName='Glasprofile'").CategoryIDP)

            ' Deleting a category keeps the row and sets Deleted to 1, so getdoCategory(5) still
            ' returns it. Category 2, which was not deleted, keeps 0.
            Assert.True(m.deletedoCategory(5))
            Assert.Equal(CByte(1), m.getdoCategory(5).Deleted)
            Assert.Equal(CByte(0), m.getdoCategory(2).Deleted)
        End Using
    End Sub

    <Theory>
    <InlineData(doMD.DataBase.MSACCESS)>
    <InlineData(doMD.DataBase.SQLSERVER)>
    Public Sub SubCategories(ByVal type As doMD.DataBase)
        ' Only add, get, edit and search are exercised here. Subcategory 24 is placed under
        ' category 2 with SubCategoryIDF 20.
        Using db As New DbLIM(type)
            Dim m As doSubCategoryManager = db.MD.SubCategoryManager
            Dim s As doSubCategory = m.getNewdoSubCategory()
            s.SubCategoryIDP = 24
            s.Name = "HEB"
            s.CategoryIDF = 2
            s.SubCategoryIDF = 20
            s.Published = 1
            s.LastUpdateDate = Day
            m.adddoSubCategory(s)

            Dim got As doSubCategory = m.getdoSubCategory(24)
            Assert.Equal("HEB", got.Name)
            Assert.Equal(20L, got.SubCategoryIDF)
            Assert.Equal(Day, got.LastUpdateDate)

            got.Remarks = "Breitflansch, verstärkt"
            Assert.True(m.editdoSubCategory(got))
            ' Trim lets the comparison ignore padding on the stored remark. The comma and umlaut
            ' must come back unchanged.
            Assert.Equal("Breitflansch, verstärkt", m.getdoSubCategory(24).Remarks.Trim())
            Assert.Equal(24L, m.searchdoSubCategory("Name='HEB' AND CategoryIDF=2").SubCategoryIDP)
        End Using
    End Sub

    ''' <summary>A collection for SaveData, which takes the drawings of a CollectionBase.</summary>
    Private Class Drawings
        Inherits CollectionBase
        ''' <summary>
        ''' Items go through CollectionBase's protected List, which is what SaveData reads.
        ''' </summary>
        Public Sub Add(ByVal d As doDrawingLibrary)
            List.Add(d)
        End Sub
    End Class

    <Theory>
    <InlineData(doMD.DataBase.MSACCESS)>
    <InlineData(doMD.DataBase.SQLSERVER)>
    Public Sub DrawingLibraryWithBlobTables(ByVal type As doMD.DataBase)
        ' Drawing blobs live in per-subcategory tables named from category and subcategory:
        ' category 2 and subcategory 21 give [2|21D] for DWG and [2|21B] for BMP.
        Using db As New DbLIM(type)
            Dim m As doDrawingLibraryManager = db.MD.DrawingLIBManager
            Dim d As doDrawingLibrary = m.getNewdoDrawingLibrary()
            d.DrawingIDP = 106
            d.CategoryIDF = 2
            d.SubCategoryIDF = 21
            d.NameOfDrawing = "HEA160.dwg"
            d.Remarks = "neu"
            d.Published = 1
            d.DrawingSize = 19
            d.Extra2 = ""
            d.DWG = Bytes("DWG HEA160.dwg")
            d.BMP = Bytes("BMP HEA160.dwg")
            ' The parameter row travels inside the drawing object, so adding the drawing also
            ' stores Param1 and Param2 under parameter ID 1106.
            d.m_obj_DrawingParameter.DrawingParametersIDP = 1106
            d.m_obj_DrawingParameter.Param1 = "HEA"
            d.m_obj_DrawingParameter.Param2 = 160
            m.adddoDrawingLibrary(d)

            ' Access keeps the caller's id; SQL Server takes the next key of tbAutoID.
            Dim id As Long = If(type = doMD.DataBase.SQLSERVER, 301, 106)
            Assert.Equal(id, d.DrawingIDP)
            Dim got As doDrawingLibrary = m.getdoDrawingLibrary(id)
            Assert.Equal("HEA160.dwg", got.NameOfDrawing)
            ' SortOrder is derived from the stored ID times 100: 106 gives 10600 under Access, and
            ' 301 gives 30100 under SQL Server.
            Assert.Equal(id * 100.0, got.SortOrder)
            Assert.Equal("HEA", got.m_obj_DrawingParameter.Param1)
            Assert.Equal(160.0, got.m_obj_DrawingParameter.Param2)
            ' db.Scalar returns the blob column as bytes, compared with the DWG given before the
            ' add.
            Assert.Equal(Bytes("DWG HEA160.dwg"), db.Scalar("SELECT BinaryDrawingDWG FROM [2|21D] WHERE DrawingID=" & id))
            ' Only the Access branch writes the BMP table.
            Assert.Equal(If(type = doMD.DataBase.SQLSERVER, 0L, 1L), db.Scalar("SELECT COUNT(*) FROM [2|21B] WHERE DrawingID=" & id))
            Assert.Equal(id, m.searchdoDrawingLibrary("NameOfDrawing='HEA160.dwg'").DrawingIDP)

            ' The edit is checked only on SQL Server. Both the row's remark and the DWG in [2|21D]
            ' are replaced.
            If type = doMD.DataBase.SQLSERVER Then
                ' The SQL Server branch edits the row and its DWG (the Access branch writes nothing).
                got.Remarks = "geändert"
                got.DWG = Bytes("DWG HEA160 v2")
                m.EditdoDrawingLibrary(got)
                Assert.Equal("geändert", m.getdoDrawingLibrary(id).Remarks)
                Assert.Equal(Bytes("DWG HEA160 v2"), db.Scalar("SELECT BinaryDrawingDWG FROM [2|21D] WHERE DrawingID=" & id))
            End If

            ' Deleting goes through SaveData: the row stays, unpublished and deleted; its blobs go.
            got.changeMode(doDrawingLibrary.MMode.Delete)
            ' SaveData takes a CollectionBase, so the single deleted drawing is wrapped in the
            ' Drawings helper.
            Dim batch As New Drawings
            batch.Add(got)
            m.SaveData(batch)
            Dim row As DataRow = db.Query("SELECT Deleted, Published FROM tbDrawingLibrary WHERE DrawingIDP=" & id).Rows(0)
            ' The delete mode is a soft delete on the row, Deleted 1 and Published 0. The COUNT
            ' checks that follow show the blob row itself is removed.
            Assert.Equal({1L, 0L}, {CLng(row(0)), CLng(row(1))})
            Assert.Equal(0L, db.Scalar("SELECT COUNT(*) FROM [2|21D] WHERE DrawingID=" & id))
            ' Drawings 101 and 102 share the table [2|21D] and keep their blobs, so the removal is
            ' limited to the deleted drawing's ID.
            Assert.Equal(2L, db.Scalar("SELECT COUNT(*) FROM [2|21D] WHERE DrawingID IN (101, 102)"))
        End Using
    End Sub

    ''' <summary>
    ''' Only the last changeMode call counts. Delete followed by None leaves 101 untouched, while a
    ''' copy of 102 given a new ID and name and set to Add is inserted.
    ''' </summary>
    <Theory>
    <InlineData(doMD.DataBase.MSACCESS)>
    <InlineData(doMD.DataBase.SQLSERVER)>
    Public Sub DrawingModeSetFromOutsideDecidesWhatSaveDataDoes(ByVal type As doMD.DataBase)
        Using db As New DbLIM(type)
            Dim m As doDrawingLibraryManager = db.MD.DrawingLIBManager
            Dim kept As doDrawingLibrary = m.getdoDrawingLibrary(101)
            kept.changeMode(doDrawingLibrary.MMode.Delete)
            kept.changeMode(doDrawingLibrary.MMode.None)
            Dim copy As doDrawingLibrary = m.getdoDrawingLibrary(102)
            copy.DrawingIDP = 107
            copy.NameOfDrawing = "Kopie.dwg"
            copy.DWG = Bytes("DWG Kopie.dwg")
            copy.BMP = Bytes("BMP Kopie.dwg")
            copy.changeMode(doDrawingLibrary.MMode.Add)
            Dim batch As New Drawings
            batch.Add(kept)
            batch.Add(copy)
            m.SaveData(batch)
            ' Drawing 101 still has Deleted 0, so the earlier Delete mode was not acted on.
            Assert.Equal(0L, CLng(db.Scalar("SELECT Deleted FROM tbDrawingLibrary WHERE DrawingIDP=101")))
            Assert.NotNull(m.searchdoDrawingLibrary("NameOfDrawing='Kopie.dwg'"))
        End Using
    End Sub

    ''' <summary>
    ''' addDWGBMP receives the category and subcategory separately from the DataSet rows.
    ''' Subcategory 23 has no blob table before this call.
    ''' </summary>
    <Theory>
    <InlineData(doMD.DataBase.MSACCESS)>
    <InlineData(doMD.DataBase.SQLSERVER)>
    Public Sub DrawingBlobArrivesInANewBlobTable(ByVal type As doMD.DataBase)
        Using db As New DbLIM(type)
            Dim m As doDrawingLibraryManager = db.MD.DrawingLIBManager
            ' Drawing 105 (category 2, subcategory 23) is unpublished until its DWG arrives; 2|23 has no table yet.
            Dim blobs As New DataSet
            ' The column order matters: getDrawingList_PD returns the blob as the fourth column
            ' (index 3) of its second table.
            Dim t As DataTable = blobs.Tables.Add("DWG")
            t.Columns.Add("DrawingID", GetType(Integer))
            t.Columns.Add("CategoryID", GetType(Integer))
            t.Columns.Add("SubCategoryID", GetType(Integer))
            t.Columns.Add("BinaryDrawingDWG", GetType(Byte()))
            t.Rows.Add(105, 2, 23, Bytes("DWG L50x5.dwg"))
            m.addDWGBMP(2, 23, blobs)

            Dim one As DataSet = m.getDrawingList_PD(105)
            Assert.Equal("DWG L50x5.dwg", System.Text.Encoding.UTF8.GetString(CType(one.Tables(1).Rows(0)(3), Byte())))
            ' Once its DWG has arrived, drawing 105 shows up in the subcategory list, which holds
            ' only L50x5.dwg.
            Assert.Equal({"L50x5.dwg"}, m.getDrawingList_PD(2, 23).Tables(0).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("NameOfDrawing"))))

            ' The table takes the next drawing of the subcategory as well.
            Dim d As doDrawingLibrary = m.getNewdoDrawingLibrary()
            d.DrawingIDP = 106
            d.CategoryIDF = 2
            d.SubCategoryIDF = 23
            d.NameOfDrawing = "L60x6.dwg"
            d.Published = 1
            d.Extra2 = ""
            d.DWG = Bytes("DWG L60x6.dwg")
            d.m_obj_DrawingParameter.DrawingParametersIDP = 1106
            m.adddoDrawingLibrary(d)
            ' The new table [2|23D] now holds two rows, 105 from addDWGBMP and 106 from
            ' adddoDrawingLibrary.
            Assert.Equal(2L, db.Scalar("SELECT COUNT(*) FROM [2|23D]"))
        End Using
    End Sub

    ''' <summary>
    ''' Unlike categories, parameter rows are hard-deleted: getdoDrawingParameters returns Nothing
    ''' afterwards, while seeded row 1105 remains.
    ''' </summary>
    <Theory>
    <InlineData(doMD.DataBase.MSACCESS)>
    <InlineData(doMD.DataBase.SQLSERVER)>
    Public Sub DrawingParameters(ByVal type As doMD.DataBase)
        Using db As New DbLIM(type)
            Dim m As doDrawingParametersManager = db.MD.DrawingParameterManager
            Dim p As doDrawingParameters = m.getNewdoDrawingParameter()
            p.DrawingParametersIDP = 1110
            p.DrawingLibraryIDF = 105
            p.Param1 = "L"
            p.Param2 = 60
            p.Param3 = "S355"
            ' Param4 is a Single, and 60.5 is exactly representable, so equality holds after the
            ' round trip.
            p.Param4 = 60.5F
            p.LastUpdateDate = Day
            m.adddoDrawingParameters(p)

            Dim got As doDrawingParameters = m.getdoDrawingParameters(1110)
            Assert.Equal("L", got.Param1)
            Assert.Equal(60.5F, got.Param4)
            got.Param3 = "S275"
            got.LastUpdateDate = Day.AddDays(1)
            Assert.True(m.editdoDrawingParameters(got))
            Assert.Equal(1110L, m.SearchdoDrawingParameters("Param3='S275'").DrawingParametersIDP)
            ' The date written by the edit is read raw from the table, one day after Day, to
            ' confirm that edit stores it.
            Assert.Equal(Day.AddDays(1), CDate(db.Scalar("SELECT LastUpdateDate FROM tbDrawingParameters WHERE DrawingParametersIDP=1110")))

            Assert.True(m.deletedoDrawingParameters(1110))
            Assert.Null(m.getdoDrawingParameters(1110))
            Assert.NotNull(m.getdoDrawingParameters(1105))
        End Using
    End Sub

    <Theory>
    <InlineData(doMD.DataBase.MSACCESS)>
    <InlineData(doMD.DataBase.SQLSERVER)>
    Public Sub DrawingParameterEditKeepsTheRest(ByVal type As doMD.DataBase)
        Using db As New DbLIM(type)
            Dim m As doDrawingParametersManager = db.MD.DrawingParameterManager
            Dim got As doDrawingParameters = m.getdoDrawingParameters(1103)
            ' The embedded single quotes check that the edit keeps quote characters inside the
            ' value intact.
            got.Param3 = "IPE 100 'alt'"
            ' Day plus 14.5 hours is 14:30 on the same day, so the time of day must survive the
            ' edit as well.
            got.LastUpdateDate = Day.AddHours(14.5)
            Assert.True(m.editdoDrawingParameters(got))
            ' What the edit sets comes back as it was given; the fields it leaves alone stay.
            got = m.getdoDrawingParameters(1103)
            ' Param10 holds the text "5,7" with a decimal comma, and Param21 holds "I". Together
            ' with Param11 and Param12 these fields were not set by the test, and each keeps its
            ' seeded value.
            Assert.Equal({"IPE 100 'alt'", "5,7", "I"}, {got.Param3, got.Param10, got.Param21})
            Assert.Equal({4.1, 7.0}, {got.Param11, got.Param12})
            Assert.Equal(Day.AddHours(14.5), got.LastUpdateDate)
        End Using
    End Sub

    <Theory>
    <InlineData(doMD.DataBase.MSACCESS)>
    <InlineData(doMD.DataBase.SQLSERVER)>
    Public Sub ParameterDescriptions(ByVal type As doMD.DataBase)
        Using db As New DbLIM(type)
            ' Seeded description 5105 belongs to parameter 1105. The new one, 5106, points at the
            ' same parameter.
            Dim m As dotbParameterDescriptionLangmanager = db.MD.ParameterDesciptionLang
            Dim d As dotbParameterDescriptionLang = m.getNewdotbParameterDescriptionLang()
            d.descriptionIDP = 5106
            d.drawingparameterIDF = 1105
            d.German = "Winkelstahl"
            d.English = "Angle"
            d.LastUpdateDate = Day
            m.adddotbParameterDescriptionLang(d)

            Dim got As dotbParameterDescriptionLang = m.getdotbParameterDescriptionLang(5106)
            Assert.Equal("Winkelstahl", got.German)
            got.French = "Cornière"
            got.LastUpdateDate = Day
            Assert.True(m.editddotbParameterDescriptionLang(got))
            Assert.Equal("Cornière", m.searchdotbParameterDescriptionLang("German='Winkelstahl'").French)
            ' getAlldotbParameterDescriptionLang takes a column list and a filter. Exactly one row
            ' matches parameter 1105 with English 'Angle'.
            Assert.Equal(1, m.getAlldotbParameterDescriptionLang("*", "drawingparameterIDF=1105 AND English='Angle'").Tables(0).Rows.Count)

            Assert.True(m.deletedotbParameterDescriptionLang(5106))
            Assert.Null(m.getdotbParameterDescriptionLang(5106))
            Assert.NotNull(m.getdotbParameterDescriptionLang(5105))
        End Using
    End Sub

    <Theory>
    <InlineData(doMD.DataBase.MSACCESS)>
    <InlineData(doMD.DataBase.SQLSERVER)>
    Public Sub PdfLibraryAndAliases(ByVal type As doMD.DataBase)
        Using db As New DbLIM(type)
            Dim m As dotbDrawingLibrary_PDFmanager = db.MD.DrawingPDFManager
            Dim p As dotbDrawingLibrary_PDF = m.getNewdotbDrawingLibrary_PDF()
            p.DrawingLibraryPDFIDP = 4
            p.DrawingLibraryIDF = 201
            p.PDFFileName = "Alu.pdf"
            p.PageNumber = 3
            p.BookMark = "Pfosten"
            p.Folder = "Kataloge"
            p.LastUpdateDate = Day
            m.adddotbDrawingLibrary_PDF(p)
            ' Access keeps the caller's id; SQL Server takes the next key of tbAutoID.
            Dim id As Integer = If(type = doMD.DataBase.SQLSERVER, 11, 4)
            ' The manager writes the ID it actually used back into the object, so p carries 11 or
            ' 4 after the add.
            Assert.Equal(id, p.DrawingLibraryPDFIDP)

            Dim got As dotbDrawingLibrary_PDF = m.getdotbDrawingLibrary_PDF(id)
            Assert.Equal("Alu.pdf", got.PDFFileName)
            got.PageNumber = 5
            Assert.True(m.editddotbDrawingLibrary_PDF(got))
            ' PageNumber comes back as a Short, so the expected 5 is converted with CShort.
            Assert.Equal(CShort(5), m.searchdotbDrawingLibrary_PDF("PDFFileName='Alu.pdf'").PageNumber)
            Dim download As DataTable = m.getAllPDFLibrary_Download(3).Tables(0)
            ' The download list for 3 returns the file name in upper case in its first column, and
            ' "Aluminiumprofile" in its second.
            Assert.Equal({"ALU.PDF", "Aluminiumprofile"}, {CStr(download.Rows(0)(0)), CStr(download.Rows(0)(1))})

            Dim am As dotbPDFAliasmanager = db.MD.PDFAliasManager
            Dim a As dotbPDFAlias = am.getNewdotbPDFAlias()
            a.PDFAliasIDP = 2
            a.PDFFileName = "Alu.pdf"
            a.AliasName = "Alu-Katalog"
            a.FileDate = New Date(2024, 5, 1)
            a.CRC32 = "0B1C2D3E"
            a.FileSize = 2048
            a.LastUpdateDate = Day
            am.adddotbPDFAlias(a)
            Dim alias2 As dotbPDFAlias = am.getdotbPDFAlias(2)
            Assert.Equal(New Date(2024, 5, 1), alias2.FileDate)
            alias2.AliasName = "Aluminium-Katalog"
            Assert.True(am.editddotbPDFAlias(alias2))
            ' PDFAliasIDP is compared as an Integer, and the search finds the alias by its changed
            ' name.
            Assert.Equal(2, am.searchdotbPDFAlias("AliasName='Aluminium-Katalog'").PDFAliasIDP)
            Dim perCategory As DataTable = am.getAllPDFAlias_CategoryWise(3).Tables(0)
            ' The per-category alias list names its columns FileName and Alias and keeps the file
            ' name's original case, unlike the download list.
            Assert.Equal({"Alu.pdf", "Aluminium-Katalog"}, {CStr(perCategory.Rows(0)("FileName")), CStr(perCategory.Rows(0)("Alias"))})

            Assert.True(m.deletedotbDrawingLibrary_PDF(id))
            Assert.Null(m.getdotbDrawingLibrary_PDF(id))
            Assert.NotNull(m.getdotbDrawingLibrary_PDF(3))
            Assert.True(am.deletedotbPDFAlias(2))
            Assert.Null(am.getdotbPDFAlias(2))
            Assert.NotNull(am.getdotbPDFAlias(1))
        End Using
    End Sub

    <Theory>
    <InlineData(doMD.DataBase.MSACCESS)>
    <InlineData(doMD.DataBase.SQLSERVER)>
    Public Sub ParameterSubstitutes(ByVal type As doMD.DataBase)
        Using db As New DbLIM(type)
            Dim m As dotbParamSubstmanager = db.MD.ParamSubstituteManager
            Dim s As dotbParamSubst = m.getNewdotbParamSubst()
            s.ParamNr = 3
            s.ParamValue = "S355"
            s.SubValue = "S355J2"
            s.SV_German = "S355J2"
            s.LastUpdateDate = Day
            m.adddotbParamSubst(s)

            ' A substitute is fetched by the triple of parameter number, parameter value and
            ' substitute value, not by one ID.
            Dim got As dotbParamSubst = m.getdotbParamSubst(3, "S355", "S355J2")
            Assert.Equal(Day, got.LastUpdateDate)
            got.SV_French = "S355J2 (FR)"
            Assert.True(m.editddotbParamSubst(got))
            Assert.Equal("S355J2 (FR)", m.searchdotbParamSubst("ParamNr=3 AND ParamValue='S355'").SV_French)
            ' getAllParameterSubstitute sits on doMD itself. Two rows means the new substitute
            ' plus the seeded (2, "1", "EDGE").
            Assert.Equal(2, db.MD.getAllParameterSubstitute().Tables(0).Rows.Count)

            ' Deleting by parameter number removes that number's substitutes, the others stay.
            Assert.True(m.deletedotbParamSubst(3))
            Assert.Null(m.getdotbParamSubst(3, "S355", "S355J2"))
            Assert.NotNull(m.getdotbParamSubst(2, "1", "EDGE"))
        End Using
    End Sub

    <Theory>
    <InlineData(doMD.DataBase.MSACCESS)>
    <InlineData(doMD.DataBase.SQLSERVER)>
    Public Sub SupplierExclusions(ByVal type As doMD.DataBase)
        Using db As New DbLIM(type)
            Dim m As dotbSupplierExclusionmanager = db.MD.SupplierExclusionManager
            Dim e As dotbSupplierExclusion = m.getNewdotbSupplierExclusion()
            e.FirstThreeNumbers = 104
            e.SupplierNumbers = "103"
            e.LastUpdateDate = Day
            ' Exclusions are keyed by FirstThreeNumbers. SupplierNumbers is a plain string,
            ' extended below to a semicolon list.
            m.adddotbSupplierExclusion(e)

            Dim got As dotbSupplierExclusion = m.getdotbSupplierExclusion(104)
            Assert.Equal("103", got.SupplierNumbers)
            got.SupplierNumbers = "103;105"
            Assert.True(m.editddotbSupplierExclusion(got))
            Assert.Equal(104, m.searchdotbSupplierExclusion("SupplierNumbers='103;105'").FirstThreeNumbers)
            Assert.Equal(2, m.getAllSupplierExclusion().Tables(0).Rows.Count)
            ' As with categories, the expected result is Day, the LastUpdateDate written by the
            ' add.
            Assert.Equal(Day, m.getMaxCount_SupplierExclusion())

            Assert.True(m.deletedotbSupplierExclusion(104))
            Assert.Null(m.getdotbSupplierExclusion(104))
            Assert.NotNull(m.getdotbSupplierExclusion(105))
        End Using
    End Sub

    <Theory>
    <InlineData(doMD.DataBase.MSACCESS)>
    <InlineData(doMD.DataBase.SQLSERVER)>
    Public Sub ZipAndNationLookups(ByVal type As doMD.DataBase)
        Using db As New DbLIM(type)
            ' Cities for country "D" come back in the order Berlin, München, Stuttgart, with
            ' München's ZIP in row 1.
            Dim zip As DataTable = db.MD.ZipManager.getAlldoZipEurope("D").Tables(0)
            Assert.Equal({"Berlin", "München", "Stuttgart"}, zip.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("City"))))
            Assert.Equal("80331", zip.Rows(1)("ZIP"))
            Dim nations As DataTable = db.MD.ZipManager.getAlldistinctCountry().Tables(0)
            ' Distinct countries come back once each, in the order A, CH, D.
            Assert.Equal({"A", "CH", "D"}, nations.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("NatShort"))))
        End Using
    End Sub

    <Theory>
    <InlineData(doMD.DataBase.MSACCESS)>
    <InlineData(doMD.DataBase.SQLSERVER)>
    Public Sub CategoryAddAfterAFailedAddIsStored(ByVal type As doMD.DataBase)
        Using db As New DbLIM(type)
            Dim m As doCategoryManager = db.MD.CategoryManager
            ' A new name under an ID that exists already: the insert itself fails.
            Dim c As doCategory = m.getNewdoCategory()
            c.CategoryIDP = 2
            c.Name = "Glas"
            c.LastUpdateDate = Day
            ' The add with ID 2 collides with the existing category and throws. The test only
            ' requires some exception.
            Assert.ThrowsAny(Of Exception)(Sub() m.adddoCategory(c))

            c = m.getNewdoCategory()
            c.CategoryIDP = 5
            c.Name = "Glas"
            c.LastUpdateDate = Day
            m.adddoCategory(c)
            ' The later add with ID 5 stores exactly one row, and category 2 still reads
            ' Stahlprofile, so the failed insert wrote nothing.
            Assert.Equal(1L, db.Scalar("SELECT COUNT(*) FROM tbCategory WHERE CategoryIDP=5"))
            Assert.Equal("Stahlprofile", db.Scalar("SELECT CategoryName FROM tbCategory WHERE CategoryIDP=2"))
        End Using
    End Sub

End Class
