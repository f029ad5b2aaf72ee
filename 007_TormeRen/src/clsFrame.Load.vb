' The load handler restores the frame's size, division counts, close option and chosen category
' and subcategory from per-user registry values under the Frame key, writing the category defaults
' back so the stored values match what is in use. After database setup and an XML recordset load,
' it fills two combo boxes from data sets returned by the g_obj_MD managers, filtering
' subcategories by the category id. Seven picture buttons each cycle their image key through two
' or three states and copy the state number into a matching field such as OLk or MLk. An escape
' button deletes the current Bound1 object and releases it.
#Region "Imports"

Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Colors
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports BricscadApp = Bricscad.ApplicationServices.Application


Imports Microsoft.Win32

Imports Teigha.Runtime
Imports Bricscad.Runtime
Imports Bricscad.Windows
Imports Bricscad.PlottingServices


Imports DORNERIO

Imports ANTReg
Imports ANTCheck

Imports Teigha.GraphicsInterface
Imports Bricscad.GraphicsInterface

Imports System.Data
Imports System.Data.SqlClient


Imports System.Math

Imports Bricscad.Internal

Imports CalneRex

#End Region


Partial Public Class clsFrame
    Inherits System.Windows.Forms.UserControl

#Region "  cev"
    ''' <summary>
    ''' Declared WithEvents so procedures in this class can attach to its events with a Handles
    ''' clause; it is not assigned in this file.
    ''' </summary>
    Public WithEvents cev As CADEvents
#End Region


    Private Sub frmFrame_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A fresh DataSet is created on every load, so anything held in RsXml before is dropped.
        RsXml = New DataSet("RsXml")

        ToolTip1.SetToolTip(ButtonRefresh, txRefresh)
        ToolTip1.SetToolTip(ButtonCopyP, txTakefrom)
        ' Any exception from dbini is swallowed, so the form still loads its registry settings
        ' when database setup fails.
        Try
            Call dbini()
        Catch ex As Exception
        End Try

        ' An empty result from read_value is replaced by the default "47" before anything else
        ' uses Category.
        Category = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\Category")
        If Category = "" Then
            Category = "47"
        End If

        ' The key is opened only to test whether it exists and is closed at once; if it is missing
        ' it is created first, and in both cases Category is written back.
        Dim frameKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\CALDATEC\Frame")
        If Not (frameKey Is Nothing) Then
            frameKey.Close()
            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\Category", Category)
        Else
            create_Sub_Key(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame")
            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\Category", Category)
        End If
        ' By this point the Frame key exists, so SubCategory, defaulting to "1144", is written
        ' back without a check.
        SubCategory = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\SubCategory")
        If SubCategory = "" Then
            SubCategory = "1144"
        End If
        set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\SubCategory", SubCategory)


        If read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\RaBreite") <> "" Then
            RaBreite = Convert.ToDouble(read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\RaBreite"))
            If RaBreite > 0 Then
                txtBreite.Text = RaBreite.ToString
            End If
        End If

        If read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\RaHoehe") <> "" Then
            RaHoehe = Convert.ToDouble(read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\RaHoehe"))
            If RaHoehe > 0 Then
                txtHoehe.Text = RaHoehe.ToString
            End If
        End If

        ' Convert.ToInt16 throws OverflowException for values outside -32768 to 32767.
        If read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\TeH") <> "" Then
            TeH = Convert.ToInt16(read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\TeH"))
            If TeH > 0 Then
                txtTeilungH.Text = TeH.ToString
            End If
        End If

        If read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\TeV") <> "" Then
            TeV = Convert.ToInt16(read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\TeV"))
            If TeV > 0 Then
                txtTeilungV.Text = TeV.ToString
            End If
        End If

        ' Only the exact string "1" ticks the box; any other value leaves it in its designer
        ' state.
        If read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\Close") = "1" Then
            ChkClose.Checked = True
        End If

        GetXmlRecordset("")

        ' The category list is filled first, then the subcategories for the same Category id
        ' string.
        Call Fill_Category(Category)
        Call Fill_SubCategory(Category, SubCategory)
        ' The test is on the text, so "1" matches but "01" does not.
        If txtTeilungH.Text = "1" Then
            txtVe1.Enabled = True
            txtVe1.Visible = False
        End If
        If txtTeilungV.Text = "1" Then
            txtHo1.Enabled = True
            txtHo1.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Column 1 gives the display text and column 0 the id, which is compared as a string with
    ''' Category; if no id matches, nothing is selected.
    ''' </summary>
    Private Sub Fill_Category(ByVal Category As String)

        m_dts_Category = g_obj_MD.CategoryManager.getAllCategory_PDTreeview

        ComboBox1.Items.Clear()

        If Not m_dts_Category Is Nothing Then

            If m_dts_Category.Tables(0).Rows.Count > 0 Then
                Dim i As Long = 0

                For i = 0 To m_dts_Category.Tables(0).Rows.Count - 1
                    ComboBox1.Items.Add(m_dts_Category.Tables(0).Rows(i).Item(1))

                    If m_dts_Category.Tables(0).Rows(i).Item(0).ToString = Category Then
                        ComboBox1.SelectedItem = m_dts_Category.Tables(0).Rows(i).Item(1)
                    End If
                Next
            End If
        End If
    End Sub

    Private Sub Fill_SubCategory(ByVal Category As String, ByVal SubCategory As String)

        ' Category is concatenated straight into the filter, which keeps rows that are not deleted
        ' and whose SubCategoryIDF is 0, ordered alphabetically.
        m_dts_SubCategory = g_obj_MD.SubCategoryManager.getAlldoSubCategorys("*", _
                 "CategoryIDF=" & Category & " AND Deleted=0 AND SubCategoryIDF=0", _
                  DORNERIO.doSubCategoryManager.EnumdoSubCategoryOrder.alphabetically)

        ComboBox2.Items.Clear()

        If Not m_dts_SubCategory Is Nothing Then

            If m_dts_SubCategory.Tables(0).Rows.Count > 0 Then
                Dim i As Long = 0

                For i = 0 To m_dts_SubCategory.Tables(0).Rows.Count - 1
                    ComboBox2.Items.Add(m_dts_SubCategory.Tables(0).Rows(i).Item(1))

                    If m_dts_SubCategory.Tables(0).Rows(i).Item(0).ToString = SubCategory Then
                        ComboBox2.SelectedItem = m_dts_SubCategory.Tables(0).Rows(i).Item(1)
                    End If
                Next
                ' When the stored id matches no row, for example 1144 under a category that lacks
                ' it, the first entry is selected instead.
                If ComboBox2.SelectedItem = Nothing Then
                    ComboBox2.SelectedIndex = 0
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Setting Bound1 to Nothing after Delete makes a second click do nothing.
    ''' </summary>
    Private Sub BtEscape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtEscape.Click
        If Not Bound1 Is Nothing Then
            Bound1.Delete()
            Bound1 = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Cycles OL1 → OL2 → OL3 → OL1 and keeps OLk equal to the shown number; any other ImageKey
    ''' changes neither the key nor OLk.
    ''' </summary>
    Private Sub btPic1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btPic1.Click
        If btPic1.ImageKey = "OL1.bmp" Then
            btPic1.ImageKey = "OL2.bmp"
            OLk = 2
        ElseIf btPic1.ImageKey = "OL2.bmp" Then
            btPic1.ImageKey = "OL3.bmp"
            OLk = 3
        ElseIf btPic1.ImageKey = "OL3.bmp" Then
            btPic1.ImageKey = "OL1.bmp"
            OLk = 1
        End If
    End Sub
    ''' <summary>
    ''' Two-state toggle between ML1 and ML2, with MLk following the image.
    ''' </summary>
    Private Sub btPic2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btPic2.Click
        If btPic2.ImageKey = "ML1.bmp" Then
            btPic2.ImageKey = "ML2.bmp"
            MLk = 2
        ElseIf btPic2.ImageKey = "ML2.bmp" Then
            btPic2.ImageKey = "ML1.bmp"
            MLk = 1
        End If
    End Sub
    ''' <summary>
    ''' Same three-state cycle as btPic1, for the UL images and ULk.
    ''' </summary>
    Private Sub btPic3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btPic3.Click
        If btPic3.ImageKey = "UL1.bmp" Then
            btPic3.ImageKey = "UL2.bmp"
            ULk = 2
        ElseIf btPic3.ImageKey = "UL2.bmp" Then
            btPic3.ImageKey = "UL3.bmp"
            ULk = 3
        ElseIf btPic3.ImageKey = "UL3.bmp" Then
            btPic3.ImageKey = "UL1.bmp"
            ULk = 1
        End If
    End Sub
    ''' <summary>
    ''' Two-state toggle, OMk following OM1 and OM2.
    ''' </summary>
    Private Sub btPic4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btPic4.Click
        If btPic4.ImageKey = "OM1.bmp" Then
            btPic4.ImageKey = "OM2.bmp"
            OMk = 2
        ElseIf btPic4.ImageKey = "OM2.bmp" Then
            btPic4.ImageKey = "OM1.bmp"
            OMk = 1
        End If
    End Sub
    ''' <summary>
    ''' Two-state toggle, MMk following MM1 and MM2.
    ''' </summary>
    Private Sub btPic5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btPic5.Click
        If btPic5.ImageKey = "MM1.bmp" Then
            btPic5.ImageKey = "MM2.bmp"
            MMk = 2
        ElseIf btPic5.ImageKey = "MM2.bmp" Then
            btPic5.ImageKey = "MM1.bmp"
            MMk = 1
        End If
    End Sub
    ''' <summary>
    ''' Two-state toggle, UMk following UM1 and UM2.
    ''' </summary>
    Private Sub btPic6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btPic6.Click
        If btPic6.ImageKey = "UM1.bmp" Then
            btPic6.ImageKey = "UM2.bmp"
            UMk = 2
        ElseIf btPic6.ImageKey = "UM2.bmp" Then
            btPic6.ImageKey = "UM1.bmp"
            UMk = 1
        End If
    End Sub
    ''' <summary>
    ''' Three-state cycle OR1 → OR2 → OR3 → OR1, with ORk matching.
    ''' </summary>
    Private Sub btPic7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btPic7.Click
        If btPic7.ImageKey = "OR1.bmp" Then
            btPic7.ImageKey = "OR2.bmp"
            ORk = 2
        ElseIf btPic7.ImageKey = "OR2.bmp" Then
            btPic7.ImageKey = "OR3.bmp"
            ORk = 3
        ElseIf btPic7.ImageKey = "OR3.bmp" Then
            btPic7.ImageKey = "OR1.bmp"
            ORk = 1
        End If
    End Sub

End Class
