Imports Xunit
Imports SubOrder = DORNERIO.doSubCategoryManager.EnumdoSubCategoryOrder

''' <summary>The reads the plug-in's profile designer, frame designer and library dialog make.</summary>
Public Class ReadTests

    Private Shared Function Column(ByVal t As DataTable, ByVal name As String) As List(Of String)
        Return t.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(name))).ToList()
    End Function

    Private Shared Function Text(ByVal blob As Object) As String
        Return System.Text.Encoding.UTF8.GetString(CType(blob, Byte()))
    End Function

    <Theory>
    <InlineData(doMD.DataBase.MSACCESS)>
    <InlineData(doMD.DataBase.SQLSERVER)>
    Public Sub PluginReadsTheLibrary(ByVal type As doMD.DataBase)
        Using db As New DbLIM(type)
            ' Categories that hold undeleted drawings, by name (category 4 has none).
            Dim cats As DataTable = db.MD.CategoryManager.getAllCategory_PDTreeview().Tables(0)
            Assert.Equal({"Aluminiumprofile", "Rahmenprofile", "Stahlprofile", "System"}, Column(cats, "CategoryName"))
            Assert.Equal({"3", "47", "2", "1"}, Column(cats, "CategoryIDP"))

            ' Subcategories as clsFrame/frmLib ask for them: by name, or by id.
            Dim byName As DataTable = db.MD.SubCategoryManager.getAlldoSubCategorys("*", "CategoryIDF=2 AND Deleted=0", SubOrder.Name).Tables(0)
            Assert.Equal({"HEA", "IPE", "Träger", "Winkel"}, Column(byName, "Name"))
            Dim byId As DataTable = db.MD.SubCategoryManager.getAlldoSubCategorys("*", "CategoryIDF=2", SubOrder.ByIDP).Tables(0)
            Assert.Equal({"20", "21", "22", "23"}, Column(byId, "SubCategoryIDP"))

            ' A subcategory's published drawings with parameters and descriptions, its DWG table and PDF pages.
            Dim list As DataSet = db.MD.DrawingLIBManager.getDrawingList(2, 21)
            Dim drawings As DataTable = list.Tables("DrawingList")
            Assert.Equal({"HEA100.dwg", "HEA120.dwg"}, Column(drawings, "NameOfDrawing"))
            Assert.Equal("Breitflanschträger HEA 120", drawings.Rows(1)("German"))
            Assert.Equal(114.0, CDbl(drawings.Rows(1)("Param5")))
            Assert.Equal({"101", "102", "104"}, Column(list.Tables("DWG"), "DrawingID"))
            Assert.Contains("DWG HEA120.dwg", Text(list.Tables("DWG").Rows(1)(3)))
            Assert.Equal({"12", "12"}, Column(list.Tables("PDF"), "PageNumber"))
            ' The SQL Server branch also reads the BMP table.
            Assert.Equal(type = doMD.DataBase.SQLSERVER, list.Tables.Contains("BMP"))

            ' The profile designer's list of a subcategory, and one drawing by id and by name with its DWG.
            Assert.Equal({"HEA100.dwg", "HEA120.dwg"}, Column(db.MD.DrawingLIBManager.getDrawingList_PD(2, 21).Tables(0), "NameOfDrawing"))
            Dim one As DataSet = db.MD.DrawingLIBManager.getDrawingList_PD(103)
            Assert.Equal("I-Träger IPE 100", one.Tables("DrawingList").Rows(0)("German"))
            Assert.Contains("DWG IPE100.dwg", Text(one.Tables(1).Rows(0)(3)))
            Dim named As DataSet = db.MD.DrawingLIBManager.getDrawingList_PD("HEA120.dwg")
            Assert.Equal("ST", named.Tables("DrawingList").Rows(0)("Param1"))
            Assert.Contains("DWG HEA120.dwg", Text(named.Tables(1).Rows(0)(3)))

            ' Parameter names per language and the substitutes, as clsSection looks them up.
            Dim languages As DataTable = db.MD.ParameterLanguageManager.getParameterLanguageList().Tables(0)
            Assert.Equal("Linientyp", languages.Select("ParamNr=2")(0)("German"))
            Dim substitutes As DataTable = db.MD.getAllParameterSubstitute().Tables(0)
            Assert.Equal("EDGE", substitutes.Select("ParamNr=2 AND ParamValue='1'")(0)("SubValue"))
        End Using
    End Sub

    <Theory>
    <InlineData(doMD.DataBase.MSACCESS)>
    <InlineData(doMD.DataBase.SQLSERVER)>
    Public Sub SearchInASubCategoryTakesItsChildren(ByVal type As doMD.DataBase)
        Using db As New DbLIM(type)
            ' Subcategory 20 (Träger) holds HEA (21) and IPE (22); the unpublished HEA 140 stays out.
            Dim found As DataSet = db.MD.DrawingLIBManager.getDrawingListFromSearch("tbDrawingParameters.Param1='ST'", 2, 20)
            Assert.Equal({"101", "102", "103"}, Column(found.Tables("DrawingList"), "DrawingIDP"))
            Assert.Equal({"101", "102", "103"}, Column(found.Tables("DWG"), "DrawingID"))
            Assert.Empty(db.Dialogs)
        End Using
    End Sub

    <Theory>
    <InlineData(doMD.DataBase.MSACCESS)>
    <InlineData(doMD.DataBase.SQLSERVER)>
    Public Sub DrawingsSharingANameKeepTheirOwnDwgRows(ByVal type As doMD.DataBase)
        Using db As New DbLIM(type)
            ' An update makes drawing 101 a second P50x50.dwg in IPE and 202 a second IPE100.dwg in HEA;
            ' their DWG rows stay in their old tables, so neither has one in its new table.
            Dim ds As DataSet = LiveUpdateTests.NewPackage()
            LiveUpdateTests.AddDrawing(ds, 101, 2, 22, "P50x50.dwg", "")
            LiveUpdateTests.AddDrawing(ds, 202, 2, 21, "IPE100.dwg", "")
            db.MD.LiveUpdateManager.addDrawingData(ds)

            For Each name As String In {"P50x50.dwg", "IPE100.dwg"}
                Dim got As DataSet = db.MD.DrawingLIBManager.getDrawingList_PD(name)
                Dim ids As List(Of String) = Column(got.Tables(0), "DrawingIDP")
                Assert.Equal(2, ids.Count)
                ' Row i of the DWG table is drawing i's, empty for a drawing without one.
                Assert.Equal(2, got.Tables(1).Rows.Count)
                For i As Integer = 0 To 1
                    Dim dwg As Object = got.Tables(1).Rows(i)(3)
                    If ids(i) = "101" OrElse ids(i) = "202" Then
                        Assert.IsType(Of DBNull)(dwg)
                    Else
                        Assert.Contains("DWG " & name, Text(dwg))
                    End If
                Next
            Next
            Assert.Empty(db.Dialogs)
        End Using
    End Sub

End Class
