Imports Xunit

''' <summary>LiveUpdate.addDrawingData applies an update package (drawings, parameters, descriptions).</summary>
Public Class LiveUpdateTests

    ''' <summary>
    ''' Every row the package helpers build carries this same value as LastUpdateDate, so a test can
    ''' compare what was stored against it, as PackageAddsEditsAndDeletes does for drawing 106.
    ''' </summary>
    Private Shared ReadOnly Day As New Date(2025, 3, 1)

    ''' <summary>An empty package: table 0 drawings, 1 parameters, 2 descriptions, as the update server sends them.</summary>
    Friend Shared Function NewPackage() As DataSet
        ' The helpers below reach the tables by position (Tables(0), Tables(1), Tables(2)), so the
        ' three Add calls must stay in this order: drawings, parameters, descriptions.
        Dim ds As New DataSet("Package")
        Dim t As DataTable = ds.Tables.Add("tbDrawingLibrary")
        ' Columns.Add with only a name makes a String column, so each value added later is kept as
        ' text. The order of these names must match the positional Rows.Add in AddDrawing.
        For Each c As String In {"DrawingIDP", "CategoryIDF", "SubCategoryIDF", "NameOfDrawing", "Remarks", "DrawingSize", "Deleted", "Extra2", "SortOrder", "LastUpdateDate"}
            t.Columns.Add(c)
        Next
        t = ds.Tables.Add("tbDrawingParameters")
        t.Columns.Add("DrawingParametersIDP")
        t.Columns.Add("DrawingLibraryIDF")
        ' This gives Param1 through Param21, 21 columns in all. AddParameter fills only Param1 to
        ' Param3 and leaves the rest DBNull.
        For i As Integer = 1 To 21
            t.Columns.Add("Param" & i)
        Next
        t.Columns.Add("LastUpdateDate")
        t.Columns.Add("Deleted")
        ' The column order matches AddDescription's positional Rows.Add: description id, parameter
        ' id, the four language texts, LastUpdateDate and Deleted.
        t = ds.Tables.Add("tbParameterDescriptionLang")
        For Each c As String In {"descriptionIDP", "drawingparameterIDF", "German", "English", "French", "Italian", "LastUpdateDate", "Deleted"}
            t.Columns.Add(c)
        Next
        Return ds
    End Function

    Friend Shared Sub AddDrawing(ByVal ds As DataSet, ByVal id As Integer, ByVal cat As Integer, ByVal subCat As Integer, ByVal name As String, ByVal remarks As String, Optional ByVal deleted As Integer = 0)
        ' DrawingSize is fixed at 19 and Extra2 is empty. SortOrder is derived as id * 100, so
        ' drawing 108 gets "10800", which NewDrawingKeepsItsNameRemarksAndSortOrder reads back. A
        ' deleted value of 1 asks the update to remove the drawing.
        ds.Tables(0).Rows.Add(id, cat, subCat, name, remarks, 19, deleted, "", id * 100, Day)
    End Sub

    Private Shared Sub AddParameter(ByVal ds As DataSet, ByVal id As Integer, ByVal drawing As Integer, ByVal type As String, ByVal size As Double, ByVal material As String, Optional ByVal deleted As Integer = 0)
        ' Unlike the other two helpers, this one sets cells by column name, so it does not depend
        ' on the column order in NewPackage. Any column it skips stays DBNull.
        Dim r As DataRow = ds.Tables(1).NewRow()
        r("DrawingParametersIDP") = id
        r("DrawingLibraryIDF") = drawing
        r("Param1") = type
        r("Param2") = size
        r("Param3") = material
        r("LastUpdateDate") = Day
        r("Deleted") = deleted
        ds.Tables(1).Rows.Add(r)
    End Sub

    Private Shared Sub AddDescription(ByVal ds As DataSet, ByVal id As Integer, ByVal parameter As Integer, ByVal german As String, ByVal english As String, Optional ByVal deleted As Integer = 0)
        ' The French and Italian texts are always left empty.
        ds.Tables(2).Rows.Add(id, parameter, german, english, "", "", Day, deleted)
    End Sub

    <Theory>
    <InlineData(doMD.DataBase.MSACCESS)>
    <InlineData(doMD.DataBase.SQLSERVER)>
    Public Sub PackageAddsEditsAndDeletes(ByVal type As doMD.DataBase)
        ' This one package mixes every kind of row. 106, 1106 and 5106 are new; 102, 1102 and 5102
        ' edit existing rows; 103, 1105 and 5201 carry Deleted=1.
        Using db As New DbLIM(type)
            Dim ds As DataSet = NewPackage()
            AddDrawing(ds, 106, 2, 22, "IPE120.dwg", "neu")
            AddDrawing(ds, 102, 2, 21, "HEA120.dwg", "überarbeitet")
            AddDrawing(ds, 103, 2, 22, "IPE100.dwg", "", deleted:=1)
            AddParameter(ds, 1106, 106, "IPE", 120, "S235")
            AddParameter(ds, 1102, 102, "HEA", 120, "S355")
            ' Parameter 1105 belongs to drawing 105, which is not in the package, so only the
            ' parameter and its description 5105 should go.
            AddParameter(ds, 1105, 105, "L", 50, "S235", deleted:=1)
            AddDescription(ds, 5106, 1106, "I-Träger IPE 120", "I-beam IPE 120")
            AddDescription(ds, 5102, 1102, "Breitflanschträger HEA 120", "HEA 120 wide flange beam")
            ' Description 5201 is deleted on its own; its parameter 1201 must survive, as the
            ' check further down expects.
            AddDescription(ds, 5201, 1201, "", "", deleted:=1)
            db.MD.LiveUpdateManager.addDrawingData(ds)

            ' The new drawing arrives unpublished (its DWG comes separately); the edited one keeps its state.
            Dim added As DataRow = db.Query("SELECT * FROM tbDrawingLibrary WHERE DrawingIDP=106").Rows(0)
            ' Published comes back as "0" for the new drawing even though the package has no
            ' Published column.
            Assert.Equal({"IPE120.dwg", "0", "0"}, {CStr(added("NameOfDrawing")), CStr(added("Published")), CStr(added("Deleted"))})
            Assert.Equal(Day, CDate(added("LastUpdateDate")))
            Assert.Equal("überarbeitet", db.MD.DrawingLIBManager.getdoDrawingLibrary(102).Remarks)
            Assert.Equal("S355", db.MD.DrawingParameterManager.getdoDrawingParameters(1102).Param3)
            Assert.Equal("IPE", db.MD.DrawingParameterManager.getdoDrawingParameters(1106).Param1)
            Assert.Equal("HEA 120 wide flange beam", db.MD.ParameterDesciptionLang.getdotbParameterDescriptionLang(5102).English)
            Assert.Equal("I-Träger IPE 120", db.MD.ParameterDesciptionLang.getdotbParameterDescriptionLang(5106).German)

            ' Drawing 103 goes with its DWG row, parameter, description and PDF page.
            Assert.Equal(0L, db.Scalar("SELECT COUNT(*) FROM tbDrawingLibrary WHERE DrawingIDP=103"))
            ' The DWG rows of category 2, subcategory 22 live in a table named from both ids.
            ' Drawing 103's row there must go with the drawing.
            Assert.Equal(0L, db.Scalar("SELECT COUNT(*) FROM [2|22D] WHERE DrawingID=103"))
            Assert.Equal(0L, db.Scalar("SELECT COUNT(*) FROM tbDrawingParameters WHERE DrawingLibraryIDF=103"))
            ' No package row names description 5103; it goes only because its drawing is deleted.
            Assert.Equal(0L, db.Scalar("SELECT COUNT(*) FROM tbParameterDescriptionLang WHERE descriptionIDP=5103"))
            Assert.Equal(0L, db.Scalar("SELECT COUNT(*) FROM tbDrawingLibrary_PDF WHERE DrawingLibraryIDF=103"))
            ' Parameter 1105 goes with its description; description 5201 goes alone.
            Assert.Equal(0L, db.Scalar("SELECT COUNT(*) FROM tbDrawingParameters WHERE DrawingParametersIDP=1105"))
            Assert.Equal(0L, db.Scalar("SELECT COUNT(*) FROM tbParameterDescriptionLang WHERE descriptionIDP IN (5105, 5201)"))
            Assert.Equal(1L, db.Scalar("SELECT COUNT(*) FROM tbDrawingParameters WHERE DrawingParametersIDP=1201"))
            ' Everything else stays.
            Assert.Equal(10L, db.Scalar("SELECT COUNT(*) FROM tbDrawingLibrary"))
            ' The edit of drawing 102 leaves the DWG table of subcategory 21 untouched, with its
            ' three rows.
            Assert.Equal(3L, db.Scalar("SELECT COUNT(*) FROM [2|21D]"))
            ' An empty Dialogs list shows that no message box was raised while the package was
            ' applied.
            Assert.Empty(db.Dialogs)
        End Using
    End Sub

    <Theory>
    <InlineData(doMD.DataBase.MSACCESS)>
    <InlineData(doMD.DataBase.SQLSERVER)>
    Public Sub SubCategoryPackageDeletesTheSubCategory(ByVal type As doMD.DataBase)
        Using db As New DbLIM(type)
            Dim ds As New DataSet("Package")
            Dim t As DataTable = ds.Tables.Add("tbSubCategory")
            For Each c As String In {"SubCategoryIDP", "Name", "Remarks", "CategoryIDF", "SubCategoryIDF", "Deleted", "Published", "LastUpdateDate"}
                t.Columns.Add(c)
            Next
            ' The row is subcategory 22 ("IPE") in category 2 under parent subcategory 20, with
            ' Deleted=1 and Published=1.
            t.Rows.Add(22, "IPE", "", 2, 20, 1, 1, Day)
            db.MD.SubCategoryManager.addLiveUpdateSubCategory(ds)

            ' Subcategory 22 is marked deleted and its drawing 103 goes with its parameter, description and PDF page.
            Assert.Equal(1L, db.Scalar("SELECT Deleted FROM tbSubCategory WHERE SubCategoryIDP=22"))
            Assert.Equal(0L, db.Scalar("SELECT COUNT(*) FROM tbDrawingLibrary WHERE DrawingIDP=103"))
            Assert.Equal(0L, db.Scalar("SELECT COUNT(*) FROM tbDrawingParameters WHERE DrawingParametersIDP=1103"))
            Assert.Equal(0L, db.Scalar("SELECT COUNT(*) FROM tbParameterDescriptionLang WHERE descriptionIDP=5103"))
            Assert.Equal(0L, db.Scalar("SELECT COUNT(*) FROM tbDrawingLibrary_PDF WHERE DrawingLibraryIDF=103"))
            ' Its sibling 21 under the same parent keeps its drawings.
            Assert.Equal(0L, db.Scalar("SELECT Deleted FROM tbSubCategory WHERE SubCategoryIDP=21"))
            ' Only the subcategory marked deleted loses drawings; its sibling 21 under the same
            ' parent keeps all three.
            Assert.Equal(3L, db.Scalar("SELECT COUNT(*) FROM tbDrawingLibrary WHERE SubCategoryIDF=21"))
            Assert.Empty(db.Dialogs)
        End Using
    End Sub

    <Theory>
    <InlineData(doMD.DataBase.MSACCESS)>
    <InlineData(doMD.DataBase.SQLSERVER)>
    Public Sub NewDrawingKeepsItsNameRemarksAndSortOrder(ByVal type As doMD.DataBase)
        Using db As New DbLIM(type)
            Dim ds As DataSet = NewPackage()
            ' Both the name and the remarks contain a single quote, and the assertion below
            ' expects them stored unchanged.
            AddDrawing(ds, 108, 2, 22, "O'Neil.dwg", "Kunde's Profil")
            db.MD.LiveUpdateManager.addDrawingData(ds)
            Dim added As DataRow = db.Query("SELECT * FROM tbDrawingLibrary WHERE DrawingIDP=108").Rows(0)
            ' The column is looked up as "sortorder"; DataRow name lookup falls back to a
            ' case-insensitive match. The value is 108 * 100 from AddDrawing.
            Assert.Equal({"O'Neil.dwg", "Kunde's Profil", "10800"}, {CStr(added("NameOfDrawing")), CStr(added("Remarks")), CStr(added("sortorder"))})
        End Using
    End Sub

    <Theory>
    <InlineData(doMD.DataBase.MSACCESS)>
    <InlineData(doMD.DataBase.SQLSERVER)>
    Public Sub PdfAliasPackageEditsAnAlias(ByVal type As doMD.DataBase)
        Using db As New DbLIM(type)
            Dim ds As New DataSet("Package")
            Dim t As DataTable = ds.Tables.Add("tbPDFAlias")
            For Each c As String In {"PDFAliasIDP", "PDFFileName", "AliasName", "FileDate", "CRC32", "Deleted", "LastUpdateDate", "FileSize"}
                t.Columns.Add(c)
            Next
            ' The package gives no file size.
            t.Rows.Add(1, "Stahlbau.pdf", "Stahlbau-Katalog 2025", New Date(2025, 2, 27), "4B6A0D32", 0, Day, DBNull.Value)
            db.MD.PDFAliasManager.addLiveUpdatePDFAlias(ds, db.Dir)

            Dim got As dotbPDFAlias = db.MD.PDFAliasManager.getdotbPDFAlias(1)
            Assert.Equal({"Stahlbau-Katalog 2025", "4B6A0D32"}, {got.AliasName, got.CRC32})
            Assert.Equal(New Date(2025, 2, 27), got.FileDate)
            Assert.Empty(db.Dialogs)
        End Using
    End Sub

    <Theory>
    <InlineData(doMD.DataBase.MSACCESS)>
    <InlineData(doMD.DataBase.SQLSERVER)>
    Public Sub DeletedDrawingTakesAllItsDescriptions(ByVal type As doMD.DataBase)
        Using db As New DbLIM(type)
            Dim ds As DataSet = NewPackage()
            ' The first package gives existing drawing 103 a second parameter, 1107, with its own
            ' description, 5107, and contains no drawing rows.
            AddParameter(ds, 1107, 103, "IPE", 100, "S355")
            AddDescription(ds, 5107, 1107, "I-Träger IPE 100 S355", "I-beam IPE 100 S355")
            db.MD.LiveUpdateManager.addDrawingData(ds)
            ds = NewPackage()
            ' The second package then deletes drawing 103. The check below needs both 5103 and
            ' 5107 gone, so the delete must reach the descriptions of every parameter of the
            ' drawing.
            AddDrawing(ds, 103, 2, 22, "IPE100.dwg", "", deleted:=1)
            db.MD.LiveUpdateManager.addDrawingData(ds)
            Assert.Equal(0L, db.Scalar("SELECT COUNT(*) FROM tbParameterDescriptionLang WHERE descriptionIDP IN (5103, 5107)"))
        End Using
    End Sub

    ''' <summary>A category package: the rows as the server's getCategory_LiveUpdate sends them (Select * from tbCategory).</summary>
    Private Shared Function NewCategoryPackage() As DataSet
        Dim ds As New DataSet("Package")
        Dim t As DataTable = ds.Tables.Add("tbCategory")
        For Each c As String In {"CategoryIDP", "CategoryName", "Remarks"}
            t.Columns.Add(c)
        Next
        ' ICON is the only typed column (Byte()); all the others hold text, like the drawing
        ' package.
        t.Columns.Add("ICON", GetType(Byte()))
        For Each c As String In {"Deleted", "Published", "LastUpdateDate"}
            t.Columns.Add(c)
        Next
        Return ds
    End Function

    <Theory>
    <InlineData(doMD.DataBase.MSACCESS)>
    <InlineData(doMD.DataBase.SQLSERVER)>
    Public Sub CategoryPackageDeletesTheCategory(ByVal type As doMD.DataBase)
        Using db As New DbLIM(type)
            Dim ds As DataSet = NewCategoryPackage()
            ' The positional values follow the column order above: id 2, name, remarks, no icon
            ' (DBNull), Deleted=1, Published=1, LastUpdateDate.
            ds.Tables(0).Rows.Add(2, "Stahlprofile", "warmgewalzte Profile", DBNull.Value, 1, 1, Day)
            db.MD.CategoryManager.addLiveUpdateCategory(ds)

            ' Category 2 is marked deleted; its subcategories and all its drawings go, with or without a PDF page.
            Assert.Equal(1L, db.Scalar("SELECT Deleted FROM tbCategory WHERE CategoryIDP=2"))
            Assert.Equal(0L, db.Scalar("SELECT COUNT(*) FROM tbSubCategory WHERE CategoryIDF=2"))
            Assert.Equal(0L, db.Scalar("SELECT COUNT(*) FROM tbDrawingLibrary WHERE CategoryIDF=2"))
            Assert.Equal(0L, db.Scalar("SELECT COUNT(*) FROM tbDrawingParameters WHERE DrawingLibraryIDF BETWEEN 101 AND 105"))
            Assert.Equal(0L, db.Scalar("SELECT COUNT(*) FROM tbParameterDescriptionLang WHERE drawingparameterIDF BETWEEN 1101 AND 1105"))
            ' The PDF page table is expected to be empty afterwards, so every PDF page row here
            ' belongs to a drawing of category 2.
            Assert.Equal(0L, db.Scalar("SELECT COUNT(*) FROM tbDrawingLibrary_PDF"))
            ' The other categories keep theirs.
            Assert.Equal(0L, db.Scalar("SELECT Deleted FROM tbCategory WHERE CategoryIDP=3"))
            ' The same count of 5 is left in each of the four tables once category 2's rows are
            ' gone.
            Assert.Equal(5L, db.Scalar("SELECT COUNT(*) FROM tbDrawingLibrary"))
            Assert.Equal(5L, db.Scalar("SELECT COUNT(*) FROM tbSubCategory"))
            Assert.Equal(5L, db.Scalar("SELECT COUNT(*) FROM tbDrawingParameters"))
            Assert.Equal(5L, db.Scalar("SELECT COUNT(*) FROM tbParameterDescriptionLang"))
            Assert.Empty(db.Dialogs)
        End Using
    End Sub

    <Theory>
    <InlineData(doMD.DataBase.MSACCESS)>
    <InlineData(doMD.DataBase.SQLSERVER)>
    Public Sub SubCategoryPackageDeletesDrawingsWithoutPdfPage(ByVal type As doMD.DataBase)
        Using db As New DbLIM(type)
            Dim ds As New DataSet("Package")
            Dim t As DataTable = ds.Tables.Add("tbSubCategory")
            For Each c As String In {"SubCategoryIDP", "Name", "Remarks", "CategoryIDF", "SubCategoryIDF", "Deleted", "Published", "LastUpdateDate"}
                t.Columns.Add(c)
            Next
            ' Subcategory 21 ("HEA") is marked deleted, which removes drawings 101, 102 and 104.
            t.Rows.Add(21, "HEA", "", 2, 20, 1, 1, Day)
            db.MD.SubCategoryManager.addLiveUpdateSubCategory(ds)

            ' Drawing 104 has no PDF page and goes with 101 and 102.
            Assert.Equal(0L, db.Scalar("SELECT COUNT(*) FROM tbDrawingLibrary WHERE SubCategoryIDF=21"))
            Assert.Equal(0L, db.Scalar("SELECT COUNT(*) FROM tbDrawingParameters WHERE DrawingParametersIDP=1104"))
            Assert.Equal(0L, db.Scalar("SELECT COUNT(*) FROM tbParameterDescriptionLang WHERE descriptionIDP=5104"))
            ' The expected 7 is the starting 10 drawings less the three of subcategory 21.
            Assert.Equal(7L, db.Scalar("SELECT COUNT(*) FROM tbDrawingLibrary"))
            Assert.Empty(db.Dialogs)
        End Using
    End Sub

    <Theory>
    <InlineData(doMD.DataBase.MSACCESS)>
    <InlineData(doMD.DataBase.SQLSERVER)>
    Public Sub CategoryPackageKeepsPublishedAsSent(ByVal type As doMD.DataBase)
        Using db As New DbLIM(type)
            Dim ds As DataSet = NewCategoryPackage()
            ' Categories 3 and 6 are sent with Published=0 and 7 with Published=1, all with
            ' Deleted=0. Each must be stored as sent and compared as a Byte.
            ds.Tables(0).Rows.Add(3, "Aluminiumprofile", "Fassadenprofile", DBNull.Value, 0, 0, Day)
            ds.Tables(0).Rows.Add(6, "Glas", "", DBNull.Value, 0, 0, Day)
            ds.Tables(0).Rows.Add(7, "Holz", "", DBNull.Value, 0, 1, Day)
            db.MD.CategoryManager.addLiveUpdateCategory(ds)

            Assert.Equal(CByte(0), db.MD.CategoryManager.getdoCategory(3).Published)
            Assert.Equal(CByte(0), db.MD.CategoryManager.getdoCategory(6).Published)
            Assert.Equal(CByte(1), db.MD.CategoryManager.getdoCategory(7).Published)
            Assert.Empty(db.Dialogs)
        End Using
    End Sub

End Class
