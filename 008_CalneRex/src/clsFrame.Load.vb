' Sets up the frame control when it loads and handles its picture buttons. Loading creates an
' empty dataset, initialises the database layer and restores category, subcategory, width, height,
' divisions and the close option from the current user's Frame registry key. The category and
' subcategory are written back to that key. It then loads the recordset and fills the category
' combo before the subcategory combo, which is filtered by the chosen category. Each picture
' button click moves its image key to the next state and stores the matching number in a field.
Imports DORNERIO
Imports ANT_VB.Base
Imports ANT_VB.Base.Library

Imports gGeneralLib.XtremePropertyGrid

Imports ANT_Transfer.Classes
Imports ANT_Transfer.Commands


Imports ANT_CheckRegX.Classes


Imports MetaDataAPI

Imports ANT.Classes
Imports ANT.Forms
Imports Microsoft.Win32

Partial Public Class clsFrame
    Inherits System.Windows.Forms.UserControl

#Region "Declarations"
    ''' <summary>
    ''' Declared WithEvents, so methods of this class can handle its events with a Handles clause.
    ''' </summary>
    Public WithEvents cev As CADEvents


#End Region

    ''' <summary>
    ''' The order matters: the database layer must be initialised before Fill_Category and
    ''' Fill_SubCategory query it, and the registry values must be read before the combos look for
    ''' matching entries.
    ''' </summary>
    Private Sub frmFrame_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' A fresh dataset is created on every load, before GetXmlRecordset runs.
        RsXml = New DataSet("RsXml")

        ToolTip1.SetToolTip(ButtonRefresh, txRefresh)
        ToolTip1.SetToolTip(ButtonCopyP, txTakefrom)
        ' If initialisation fails, the message box is the only report and loading carries on.
        Try

            basInit.dbini()

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try

        'Momentane Kategorie abrufen
        Category = basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\Category")
        ' A missing or empty value falls back to "47", and this value is then written to the
        ' registry below.
        If Category = "" Then Category = "47"

        ' The key is opened only to test whether it exists, and Using releases the handle. Both
        ' branches write the same Category value, but the Else branch creates the key first.
        Using frameKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\CALDATEC\Frame")
        If frameKey IsNot Nothing Then
            'Existiert: neue Kategorie setzen
            basRegistry.set_Key_Value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\Category", Category)
        Else
            'Existiert nicht: erzeugen und Kategorie="47" setzen
            basRegistry.create_Sub_Key(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Frame")
            basRegistry.set_Key_Value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\Category", Category)
        End If
        End Using
        'Momentane SubKategorie abfragen
        SubCategory = basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\SubCategory")
        ' Same default-and-write-back pattern as Category, with "1144" as the fallback. No
        ' existence check is needed because the Frame key was ensured above.
        If SubCategory = "" Then SubCategory = "1144"

        basRegistry.set_Key_Value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\SubCategory", SubCategory)

        'Breite und Höhe aus Registry auslesen
        If basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\RaBreite") <> "" Then
            RaBreite = Convert.ToDouble(basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\RaBreite"))
            If RaBreite > 0 Then
                txtBreite.Text = RaBreite.ToString
            End If
        End If
        If basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\RaHoehe") <> "" Then
            RaHoehe = Convert.ToDouble(basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\RaHoehe"))
            If RaHoehe > 0 Then
                txtHoehe.Text = RaHoehe.ToString
            End If
        End If

        If basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\TeH") <> "" Then
            ' Convert.ToInt16 accepts only whole numbers from -32768 to 32767, so for example
            ' "2.5" or "40000" throws.
            TeH = Convert.ToInt16(basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\TeH"))
            If TeH > 0 Then
                txtTeilungH.Text = TeH.ToString
            End If
        End If

        If basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\TeV") <> "" Then
            TeV = Convert.ToInt16(basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\TeV"))
            If TeV > 0 Then
                txtTeilungV.Text = TeV.ToString()
            End If
        End If

        ' Only the exact string "1" checks the box. Any other value leaves it as designed.
        If basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\Frame\Close") = "1" Then
            ChkClose.Checked = True
        End If

        GetXmlRecordset("")

        Fill_Category(Category)
        Fill_SubCategory(Category, SubCategory)

        ' Both checks compare the text boxes after the registry restore, so they see either the
        ' saved division counts or the designer defaults.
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
    ''' Lists column 1 of each category row and selects the row whose column 0, as text, equals
    ''' Category. If several rows match, the last one stays selected. If none match, nothing is
    ''' selected.
    ''' </summary>
    Private Sub Fill_Category(ByVal Category As String)

        m_dts_Category = basInit.g_obj_MD.CategoryManager.getAllCategory_PDTreeview


        Me.ComboBox1.Items.Clear()
        If m_dts_Category IsNot Nothing Then


            If m_dts_Category.Tables(0).Rows.Count > 0 Then


                ' Rows with a Nothing value in column 1 would still be added, and the indexes stay
                ' in table order.
                For i As Long = 0 To m_dts_Category.Tables(0).Rows.Count - 1
                    Me.ComboBox1.Items.Add(m_dts_Category.Tables(0).Rows(i)(1))

                    If (m_dts_Category.Tables(0).Rows(i)(0).ToString = Category) Then
                        Me.ComboBox1.SelectedItem = (m_dts_Category.Tables(0).Rows(i)(1))
                    End If
                Next

            End If

        End If

    End Sub

    Private Sub Fill_SubCategory(ByVal Category As String, ByVal SubCategory As String)


        ' Val turns Category into a number before it goes into the filter, for example "47" gives
        ' "CategoryIDF=47 AND Deleted=0 AND SubCategoryIDF=0". Non-numeric text such as "x" gives
        ' CategoryIDF=0. InvariantCulture keeps a dot as the decimal separator.
        m_dts_SubCategory = basInit.g_obj_MD.SubCategoryManager.getAlldoSubCategorys(strWhat:="*", strWhere:="CategoryIDF=" & Val(Category).ToString(System.Globalization.CultureInfo.InvariantCulture) & " AND Deleted=0 AND SubCategoryIDF=0", OrderBY:=DORNERIO.doSubCategoryManager.EnumdoSubCategoryOrder.NULL)

        Me.ComboBox2.Items.Clear()
        If m_dts_SubCategory IsNot Nothing Then
            If m_dts_SubCategory.Tables(0).Rows.Count > 0 Then

                For i As Long = 0 To m_dts_SubCategory.Tables(0).Rows.Count - 1

                    Me.ComboBox2.Items.Add(m_dts_SubCategory.Tables(0).Rows(i)(1))

                    If (m_dts_SubCategory.Tables(0).Rows(i)(0).ToString = SubCategory) Then
                        Me.ComboBox2.SelectedItem = (m_dts_SubCategory.Tables(0).Rows(i)(1))
                    End If

                Next

                ' When the saved subcategory is not among the rows, for example 1144 under another
                ' category, the first entry is chosen, so the combo is never left empty while it
                ' has items.
                If Me.ComboBox2.SelectedItem = Nothing Then
                    Me.ComboBox2.SelectedIndex = 0
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Both statements after Then belong to the single-line If, so Bound1 is set to Nothing only
    ''' after it has been deleted. A second click does nothing.
    ''' </summary>
    Private Sub BtEscape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Bound1 IsNot Nothing Then Bound1.Delete() : Bound1 = Nothing

    End Sub


    ''' <summary>
    ''' Cycles through three states, OL1 to OL2 to OL3 and back to OL1, and keeps OLk equal to the
    ''' digit in the image key. Any other image key leaves both unchanged.
    ''' </summary>
    Private Sub btPic1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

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
    ''' Two-state toggle: ML1 and ML2 swap, and MLk follows as 2 or 1.
    ''' </summary>
    Private Sub btPic2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If btPic2.ImageKey = "ML1.bmp" Then

            btPic2.ImageKey = "ML2.bmp"
            MLk = 2

        ElseIf btPic2.ImageKey = "ML2.bmp" Then

            btPic2.ImageKey = "ML1.bmp"
            MLk = 1

        End If
    End Sub

    ''' <summary>
    ''' Three-state cycle like btPic1, with ULk following UL1, UL2 and UL3.
    ''' </summary>
    Private Sub btPic3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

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
    ''' Two-state toggle between OM1 and OM2, setting OMk to the new digit.
    ''' </summary>
    Private Sub btPic4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If btPic4.ImageKey = "OM1.bmp" Then

            btPic4.ImageKey = "OM2.bmp"
            OMk = 2

        ElseIf btPic4.ImageKey = "OM2.bmp" Then

            btPic4.ImageKey = "OM1.bmp"
            OMk = 1

        End If

    End Sub

    ''' <summary>
    ''' Two-state toggle between MM1 and MM2, setting MMk to the new digit.
    ''' </summary>
    Private Sub btPic5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If btPic5.ImageKey = "MM1.bmp" Then

            btPic5.ImageKey = "MM2.bmp"
            MMk = 2

        ElseIf btPic5.ImageKey = "MM2.bmp" Then

            btPic5.ImageKey = "MM1.bmp"
            MMk = 1

        End If

    End Sub


    ''' <summary>
    ''' Two-state toggle between UM1 and UM2, setting UMk to the new digit.
    ''' </summary>
    Private Sub btPic6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If btPic6.ImageKey = "UM1.bmp" Then

            btPic6.ImageKey = "UM2.bmp"
            UMk = 2

        ElseIf btPic6.ImageKey = "UM2.bmp" Then

            btPic6.ImageKey = "UM1.bmp"
            UMk = 1

        End If

    End Sub

    ''' <summary>
    ''' Three-state cycle like btPic1, so clicking on OR3 returns to OR1 and sets ORk to 1.
    ''' </summary>
    Private Sub btPic7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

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
