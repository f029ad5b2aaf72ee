Imports Xunit

''' <summary>Bad calls the code checks for give the code's own error, and nothing is written.</summary>
Public Class ErrorTests

    ''' <summary>Runs the call and returns the error number (Err.Number) and message it raises.</summary>
    Private Shared Function Raised(ByVal a As Action) As Tuple(Of Integer, String)
        Try
            a()
        Catch ex As Exception
            Return Tuple.Create(Err.Number, ex.Message)
        End Try
        Throw New Xunit.Sdk.XunitException("no error raised")
    End Function

    <Theory>
    <InlineData(doMD.DataBase.MSACCESS)>
    <InlineData(doMD.DataBase.SQLSERVER)>
    Public Sub InsertValidationsRefuse(ByVal type As doMD.DataBase)
        Using db As New DbLIM(type)
            ' A category name that exists already.
            Dim c As doCategory = db.MD.CategoryManager.getNewdoCategory()
            c.CategoryIDP = 5
            c.Name = "Stahlprofile"
            Dim e As Tuple(Of Integer, String) = Raised(Sub() db.MD.CategoryManager.adddoCategory(c))
            Assert.Equal(10003, e.Item1)
            Assert.Contains("CategoryName Already Exist", e.Item2)
            Assert.Equal(0L, db.Scalar("SELECT COUNT(*) FROM tbCategory WHERE CategoryIDP=5"))

            ' A drawing in a category that does not exist.
            Dim d As doDrawingLibrary = db.MD.DrawingLIBManager.getNewdoDrawingLibrary()
            d.DrawingIDP = 107
            d.CategoryIDF = 9
            d.SubCategoryIDF = 21
            d.NameOfDrawing = "HEA180.dwg"
            d.DWG = {1}
            e = Raised(Sub() db.MD.DrawingLIBManager.adddoDrawingLibrary(d))
            Assert.Equal(11205, e.Item1)
            Assert.Contains("Category Data reference should Exists", e.Item2)

            ' A registration without a city.
            Dim r As dotbRegistration = RegistrationTests.NewRegistration(db.MD.RegistrationManager, "PWT1059999")
            r.City = ""
            e = Raised(Sub() db.MD.RegistrationManager.adddotbRegistration(r))
            Assert.Equal(10002, e.Item1)
            Assert.Contains("City name blank not allowed", e.Item2)
            Assert.Equal(0L, db.Scalar("SELECT COUNT(*) FROM tbRegistration"))
            Assert.Empty(db.Dialogs)
        End Using
    End Sub

    <Theory>
    <InlineData(doMD.DataBase.MSACCESS)>
    <InlineData(doMD.DataBase.SQLSERVER)>
    Public Sub BadPackageRowRollsBackThePackage(ByVal type As doMD.DataBase)
        Using db As New DbLIM(type)
            Dim ds As DataSet = LiveUpdateTests.NewPackage()
            LiveUpdateTests.AddDrawing(ds, 106, 2, 22, "IPE120.dwg", "neu")
            LiveUpdateTests.AddDrawing(ds, 102, 2, 21, "HEA120.dwg", "überarbeitet")
            LiveUpdateTests.AddDrawing(ds, 107, 2, 22, "12345", "")
            Dim e As Tuple(Of Integer, String) = Raised(Sub() db.MD.LiveUpdateManager.addDrawingData(ds))
            Assert.Equal(11200, e.Item1)
            Assert.Contains("Name Of Drawing Only Number Not Allowed.", e.Item2)
            ' The rows before the bad one are rolled back with it.
            Assert.Equal(0L, db.Scalar("SELECT COUNT(*) FROM tbDrawingLibrary WHERE DrawingIDP IN (106, 107)"))
            Assert.Equal("", db.Scalar("SELECT Remarks FROM tbDrawingLibrary WHERE DrawingIDP=102"))
            ' The library is usable afterwards (no transaction is left open).
            Assert.Equal(2, db.MD.DrawingLIBManager.getDrawingList_PD(2, 21).Tables(0).Rows.Count)
            Assert.Empty(db.Dialogs)
        End Using
    End Sub

    <Theory>
    <InlineData(doMD.DataBase.MSACCESS)>
    <InlineData(doMD.DataBase.SQLSERVER)>
    Public Sub FailedSingleDrawingUpdateRollsBack(ByVal type As doMD.DataBase)
        Using db As New DbLIM(type)
            Dim ds As DataSet = LiveUpdateTests.NewPackage()
            LiveUpdateTests.AddDrawing(ds, 106, 2, 22, "IPE120.dwg", "neu")
            LiveUpdateTests.AddDrawing(ds, 107, 2, 22, "IPE140.dwg", "neu")
            ' The first drawing's parameter row has the id of HEA 100's.
            ds.Tables(1).Rows.Add(1101, 106, "ST")
            ds.Tables(1).Rows.Add(1107, 107, "ST")
            Dim blobs As New DataSet
            blobs.Tables.Add().Columns.AddRange({New DataColumn("DrawingID"), New DataColumn("CategoryID"), New DataColumn("SubCategoryID"), New DataColumn("Blob", GetType(Byte()))})
            blobs.Tables(0).Rows.Add(107, 2, 22, New Byte() {1})
            Dim m As doDrawingLibraryManager = db.MD.DrawingLIBManager
            Raised(Sub() m.addDrawingLiveUpdate_New(ds.Tables(0).Rows(0), ds.Tables(1).Rows(0), New DataSet))
            ' The failed drawing is rolled back, and the next one is written and committed.
            m.addDrawingLiveUpdate_New(ds.Tables(0).Rows(1), ds.Tables(1).Rows(1), blobs)
            Assert.Equal(0L, db.Scalar("SELECT COUNT(*) FROM tbDrawingLibrary WHERE DrawingIDP=106"))
            Assert.Equal(1L, db.Scalar("SELECT Published FROM tbDrawingLibrary WHERE DrawingIDP=107"))
            Assert.Equal(1L, db.Scalar("SELECT COUNT(*) FROM [2|22D] WHERE DrawingID=107"))
        End Using
    End Sub

End Class
