' Sets up the frame control when it loads. It initialises the database layer, then restores the
' category, subcategory, frame dimensions, divisions and close option from the current user's
' registry, writing the two category values back. It fills both category combo boxes from the data
' layer. The picture-button handlers step each button's image key through two or three states and
' store the matching state number in a class field. The escape handler deletes and releases
' Bound1.
Imports Microsoft.Win32

Imports ANDR = Ansicht_Drucken
Imports lim = DORNERIO
Imports sec = Security
Imports dlg = Dialogs
Imports dskctrl = DesktopControls
Imports dien = TELVOVAN_Dienstleistungen
Imports ita = ImTaVerwaltung

Partial Public Class clsFrame
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Declared WithEvents so methods of the class can attach to its events with Handles.
    ''' </summary>
    Public WithEvents cev As CADEvents

    Private Sub frmFrame_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' A new, empty DataSet is created on every load, before GetXmlRecordset fills it.
        RsXml = New DataSet("RsXml")
        '*************************
        ToolTip1.SetToolTip(Me.ButtonRefresh, txRefresh)
        ToolTip1.SetToolTip(Me.ButtonCopyP, txTakefrom)

        ' A failure here is only shown in a message box, and loading then continues with the
        ' registry reads and combo filling.
        Try
            basInit.dbini()
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try

        ' An empty result means no value is stored, so the default "47" applies. That default is
        ' written back, so the next load reads it.
        Category = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\Category")

        If Category = "" Then
            Category = "47"
        End If

        ' The key is opened only to check that it exists and is closed at once. If it is missing,
        ' it is created first; both branches then write Category.
        Dim frameKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\CALDATEC\Frame")
        If frameKey IsNot Nothing Then
            frameKey.Close()
            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\Category", Category)
        Else
            create_Sub_Key(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame")
            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\Category", Category)
        End If

        ' Works like Category with the default "1144", except the write-back happens without an
        ' existence check.
        SubCategory = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\SubCategory")
        If SubCategory = "" Then
            SubCategory = "1144"
        End If
        set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\SubCategory", SubCategory)


        If Not read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\RaBreite") = "" Then
            RaBreite = Convert.ToDouble(read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\RaBreite"))
            If RaBreite > 0 Then
                txtBreite.Text = RaBreite.ToString
            End If
        End If

        If Not read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\RaHoehe") = "" Then
            RaHoehe = Convert.ToDouble(read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\RaHoehe"))
            If RaHoehe > 0 Then
                txtHoehe.Text = RaHoehe.ToString
            End If
        End If

        ' Convert.ToInt16 throws on text outside -32768..32767 or text that is not an integer.
        ' Only positive counts reach the text box.
        If Not read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\TeH") = "" Then
            TeH = Convert.ToInt16(read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\TeH"))
            If TeH > 0 Then
                txtTeilungH.Text = TeH.ToString
            End If
        End If

        If Not read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\TeV") = "" Then
            TeV = Convert.ToInt16(read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\TeV"))
            If TeV > 0 Then
                txtTeilungV.Text = TeV.ToString
            End If
        End If

        ' Only the exact string "1" checks the box; any other value leaves its designer state.
        If read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\Close") = "1" Then ChkClose.Checked = True

        GetXmlRecordset("")

        Fill_Category(Category) ' categories ComboBox
        Fill_SubCategory(Category, SubCategory)

        ' A horizontal division count of 1 hides txtVe1 but leaves it enabled. For example, a
        ' stored TeH of 1 yields "1" here. The vertical count does the same to txtHo1.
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
    ''' Fills ComboBox1 with column 1 of each row in the first table. It selects the row whose
    ''' column 0, as text, equals Category; if several rows match, the last one wins. A Nothing
    ''' dataset or an empty table leaves the list empty.
    ''' </summary>
    Private Sub Fill_Category(ByVal Category As String)

        m_dts_Category = basInit.g_obj_MD.CategoryManager.getAllCategory_PDTreeview

        ComboBox1.Items.Clear()

        If Not m_dts_Category Is Nothing Then

            If m_dts_Category.Tables(0).Rows.Count > 0 Then

                Dim i As Long

                '''' Liste füllen
                For i = 0 To CType(m_dts_Category.Tables(0).Rows.Count - 1, Long)
                    ComboBox1.Items.Add(m_dts_Category.Tables(0).Rows(i)(1))

                    If m_dts_Category.Tables(0).Rows(i)(0).ToString = Category Then
                        ComboBox1.SelectedItem = m_dts_Category.Tables(0).Rows(i)(1)
                    End If

                Next i

            End If

        End If

    End Sub

    ''' <summary>
    ''' Non-numeric Category text fails TryParse and leaves CategoryID at 0, so the filter then asks
    ''' for CategoryIDF=0.
    ''' </summary>
    Private Sub Fill_SubCategory(ByVal Category As String, ByVal SubCategory As String)

        Dim CategoryID As Long
        Long.TryParse(Category, CategoryID)

        ' Keeps only rows that are not deleted and whose SubCategoryIDF is 0. The manager call
        ' orders them by name.
        Dim SearchCriteria As String = "CategoryIDF=" & CategoryID.ToString & " AND Deleted=0 AND SubCategoryIDF=0"

        m_dts_SubCategory = basInit.g_obj_MD.SubCategoryManager.getAlldoSubCategorys("*", SearchCriteria, lim.doSubCategoryManager.EnumdoSubCategoryOrder.Name)

        ComboBox2.Items.Clear()

        If Not m_dts_SubCategory Is Nothing Then

            If m_dts_SubCategory.Tables(0).Rows.Count > 0 Then

                Dim i As Long

                '''' Liste füllen
                For i = 0 To CType(m_dts_SubCategory.Tables(0).Rows.Count - 1, Long)
                    ' Items are display values from column 1, matched against SubCategory through
                    ' the column 0 ids.
                    ComboBox2.Items.Add(m_dts_SubCategory.Tables(0).Rows(i)(1))

                    If m_dts_SubCategory.Tables(0).Rows(i)(0).ToString = SubCategory Then
                        ComboBox2.SelectedItem = m_dts_SubCategory.Tables(0).Rows(i)(1)
                    End If

                Next i

                ' If no id matches, the first item is selected. For example, a stored "1144"
                ' absent from the list gives index 0.
                If ComboBox2.SelectedItem = Nothing Then
                    ComboBox2.SelectedIndex = 0
                End If

            End If

        End If

    End Sub


    Private Sub BtEscape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtEscape.Click

        ' Setting Bound1 to Nothing after Delete makes a second click do nothing.
        If Not Bound1 Is Nothing Then Bound1.Delete() : Bound1 = Nothing

    End Sub

    ''' <summary>
    ''' Cycles OL1 → OL2 → OL3 → OL1 and sets OLk to 2, 3, 1 in step. An image key outside this set
    ''' leaves both the key and OLk unchanged.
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
    ''' Two-state toggle between ML1 and ML2, keeping MLk at 1 or 2 to match.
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
    ''' Three-state cycle UL1 → UL2 → UL3 → UL1 with ULk following as 2, 3, 1.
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
    ''' Toggles OM1 and OM2, keeping OMk at 1 or 2.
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
    ''' Toggles MM1 and MM2, keeping MMk at 1 or 2.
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
    ''' Toggles UM1 and UM2, keeping UMk at 1 or 2.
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
    ''' Three-state cycle OR1 → OR2 → OR3 → OR1 with ORk following as 2, 3, 1.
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

    ''' <summary>
    ''' Toggles MR1 and MR2, keeping MRk at 1 or 2. An unexpected key changes nothing.
    ''' </summary>
    Private Sub btPic8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btPic8.Click
        If btPic8.ImageKey = "MR1.bmp" Then
            btPic8.ImageKey = "MR2.bmp"
            MRk = 2
        ElseIf btPic8.ImageKey = "MR2.bmp" Then
            btPic8.ImageKey = "MR1.bmp"
            MRk = 1
        End If
    End Sub

End Class
