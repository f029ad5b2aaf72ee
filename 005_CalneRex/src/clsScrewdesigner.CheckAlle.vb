' Fills the part list in steps, gets a part's code from the "hira" table, and resets or clears the
' parts of the screw joint in this control. ListViewFill uses Hiralevel and the shared row array
' Dr to choose which active "Hira" rows to show: level 1 lists all rows of that level, and levels
' 2 and 3 keep only rows whose Hira starts with the prefix from the current selection. RetRs also
' replaces Dr, so the code that runs after it sees new rows. The toolbar and finish handlers call
' FinishEditing before ZurückN and Katzuruek, so the shared state is reset before anything else
' runs. Check_alle then runs one Check routine per part; each one deletes the part's drawing block
' and hides its controls when the part is unchecked or hidden.
Imports TELVOVAN.Funktionen

Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

#Region "Declarations"

#End Region

    ''' <summary>
    ''' Rebuilds ListView from the "Hira" table rows for the current Hiralevel. When it ends, Dr
    ''' holds the rows that were just listed, and the next deeper level reads its prefix from Dr(0).
    ''' </summary>
    Sub ListViewFill()
        Dim IpX As String
        Dim Imagekey As String = ""
        Dim Textlx As String = ""
        Dim LI As ListViewItem
        Dim ZPos, ZposA, NBZ As Object
        Dim AlleNamen As String = ""
        Dim Namenx(100) As String


        On Error GoTo err_

        ListView.Items.Clear()
        Select Case Hiralevel
            Case Is = 1
                IpX = "Hiralevel=" & Format(Hiralevel) & " and aktiv = true"
                Dr = CurrentDB.Tables("Hira").Select(IpX)

                If Dr.Count > 0 Then
                    For Ix = 0 To Dr.Count - 1
                        Imagekey = CType(Dr(Ix).Item("Bild"), String)
                        LI = ListView.Items.Add(Imagekey, CType(Dr(Ix).Item("TextL"), String), Imagekey)
                    Next
                End If


            Case Is = 2

                Dim HIRA As Object
                If zurueck Then
                    HIRA = Mid(Hirafeld.Text, 1, 10)
                Else
                    ' Dr(0) is the first row left in Dr by an earlier step, for example the query
                    ' at the end of RetRs. Its Hira value becomes the like-prefix for this level.
                    HIRA = Dr(0).Item("Hira")
                End If

                IpX = "Hiralevel=" & Format(Hiralevel) & " and aktiv = true and hira like '" & HIRA & "*'"
                Dr = CurrentDB.Tables("hira").Select(IpX)
                If Dr.Count > 0 Then
                    For Ix = 0 To Dr.Count - 1
                        Imagekey = CType(Dr(Ix).Item("Bild"), String)
                        LI = ListView.Items.Add(Imagekey, CType(Dr(Ix).Item("TextL"), String), Imagekey)


                    Next
                End If
            Case Is = 3
                ' The prefix comes from Dr(0) as it stands before the new query, so Dr must hold
                ' at least one row at this point.
                IpX = "Hiralevel=" & Format(Hiralevel) & " and aktiv = true and hira like '" & Dr(0).Item("Hira") & "*'"

                Dr = CurrentDB.Tables("hira").Select(IpX)
                If Dr.Count > 0 Then
                    For Ix = 0 To Dr.Count - 1

                        ' Takes the name between " - " and the next ", " in TextL. For "Kopf - X
                        ' 10, M8", ZPos = 5 and ZposA = 12, so Mid(s, 8, 12-3-5) gives "X 10".
                        ZPos = InStr(1, CType(Dr(Ix).Item("TextL"), String), " - ")
                        ZposA = InStr(ZPos, CType(Dr(Ix).Item("TextL"), String), ", ")
                        Imagekey = Mid(CType(Dr(Ix).Item("TextL"), String), ZPos + 3, ZposA - 3 - ZPos)
                        ' AlleNamen is a space-joined list of names already seen. InStr checks for
                        ' a substring, so a name contained in an earlier name is skipped too. At
                        ' this level, the name is both the item key and the item text, and the
                        ' image comes from Bild.
                        If InStr(1, AlleNamen, Imagekey) = 0 Then
                            Textlx = CType(Dr(Ix).Item("Bild"), String)
                            If Not Imagekey.IndexOf("DIN 960") > -1 Then
                                LI = ListView.Items.Add(Imagekey, Imagekey, Textlx)
                            End If
                        End If
                        ' Each name is added to AlleNamen, including skipped "DIN 960" names and
                        ' duplicates.
                        AlleNamen = AlleNamen & " " & Imagekey
                    Next
                End If
        End Select

        ' Errors are ignored from here on, so an empty list does not fail when item 0 is selected.
        On Error Resume Next
        ListView.Items(0).Selected = True
        Exit Sub
err_:
        Select Case Err.Number
            ' Error 35601 shows the nothing-selected message instead of the raw error text. Error
            ' 0 is passed over silently.
            Case 35601
                MsgBox(txNothingSelected, MsgBoxStyle.SystemModal, txScrewdesigner & " - " & txPurge)
            Case 0
            Case Else
                MsgBox((Err.Number & Space(1) & Err.Description), _
                MsgBoxStyle.SystemModal + MsgBoxStyle.Critical, txScrewdesigner & " - " & txPurge)
                Err.Clear()
                Exit Sub
        End Select
    End Sub
    ''' <summary>
    ''' Linear search of liste from Suchbeginn to Suchende, inclusive. It returns the first index
    ''' whose element equals Suchbegriff as a string, or 9999 when there is no match. For example, a
    ''' search for "B" in {"A","B","B"} over 0..2 returns 1.
    ''' </summary>
    Function Inliste(ByRef liste As Object, ByRef Suchbegriff As Object, ByRef Suchbeginn As Object, ByRef Suchende As Object) As Short

        Dim gefunden As Short
        Dim lx As Short
        gefunden = 9999
        For lx = Suchbeginn To Suchende
            If liste(lx) = CStr(Suchbegriff) Then
                gefunden = lx
                Exit For
            End If
        Next lx
        Inliste = gefunden


    End Function
    Private Sub ToolStripButtonNew_Click(sender As Object, e As EventArgs) Handles ToolStripButtonNew.Click

        BtnNewClick()

    End Sub
    ''' <summary>
    ''' Starts a new joint: the shared state is reset first, then the points are fetched again and
    ''' the clamp length is set to Abstand of the new P1 and P2.
    ''' </summary>
    Private Sub BtnNewClick()

        FinishEditing()

        ZurückN()
        Katzuruek(False)
        Hiralevel = 1

        PunkteHolen()
        Klemmlänge.Text = Abstand(P1, P2).ToString()


    End Sub

    ''' <summary>
    ''' Uses the same reset sequence as BtnNewClick, then hands over to SCEdit at level 1 instead of
    ''' fetching points.
    ''' </summary>
    Private Sub ToolStripButtonEdit_Click(sender As Object, e As EventArgs) Handles ToolStripButtonEdit.Click
        FinishEditing()
        ZurückN()
        Katzuruek(False)

        Hiralevel = 1
        SCEdit()

    End Sub

    Private Sub ButtonFinish_Click(sender As Object, e As EventArgs) Handles ButtonFinish.Click


        FinishEditing()
        ZurückN()
        Katzuruek(False)

        ' AllLoaded2 is cleared while Ueberstand is set to 5, then restored. The Check routines
        ' use the same bracket around their control changes.
        AllLoaded2 = False
        Ueberstand.Text = 5
        AllLoaded2 = True

        ListView.Enabled = True


    End Sub

    ''' <summary>
    ''' With OnlyZero set, the start button colour is reset only at Hiralevel 0. Otherwise it is
    ''' always reset.
    ''' </summary>
    Sub Katzuruek(Optional ByVal OnlyZero As Boolean = False)

        If OnlyZero Then
            If Hiralevel = 0 Then
                ToolStripButtonStart.BackColor = System.Drawing.Color.FromKnownColor(Drawing.KnownColor.Control)
            End If
        Else
            ToolStripButtonStart.BackColor = System.Drawing.Color.FromKnownColor(Drawing.KnownColor.Control)
        End If
    End Sub

    ''' <summary>
    ''' AllLoaded stays False for the whole reset and is set True only at the end. P1 and P2 go back
    ''' to the origin, Dr is emptied, and the block references are set to Nothing without calling
    ''' Delete. Deleting the drawing objects is left to the Check routines.
    ''' </summary>
    Sub FinishEditing()

        AllLoaded = False
        Dr = Nothing
        P1(0) = 0.0#
        P1(1) = 0.0#
        P1(2) = 0.0#

        P2(0) = 0.0#
        P2(1) = 0.0#
        P2(2) = 0.0#


        Klemmlänge.Text = "0"
        Hiralevel = 1
        Nummer = 0
        Schaft = False
        DWish = 0
        NewIn = False
        SchraubeBlock = Nothing
        Scheibe1Block = Nothing
        Scheibe2Block = Nothing
        Scheibe3Block = Nothing
        Scheibe4Block = Nothing
        Mutter1Block = Nothing
        Mutter2Block = Nothing

        ToolStripComboBox1.Text = "Gespeicherte Verbindungen"

        AllLoaded = True
    End Sub


    ''' <summary>
    ''' Runs the part checks in a fixed order: head, nuts, upper washers, lower washers. The first
    ''' error stops the remaining checks and shows one message.
    ''' </summary>
    Sub Check_alle()

        On Error GoTo err_
        Check_kopfN()
        Check_M_1N()
        Check_M_2N()
        Check_S_o1N()
        Check_S_o2N()
        Check_S_u1N()
        Check_S_u2N()
        Err.Clear()
        Exit Sub

err_:

        MsgBox(Err.Number & Space(1) & Err.Description,
                            MsgBoxStyle.SystemModal + MsgBoxStyle.Critical, txScrewdesigner & " - Check_alle")
        Err.Clear()
        Exit Sub


    End Sub

    Sub Check_kopfN()
        ' When the head is unchecked or hidden, its block is deleted and errors from Delete are
        ' ignored. Its controls are then hidden and emptied. TestN runs in either case.
        If Check_kopf.CheckState = 0 Or Check_kopf.Visible = False Then
            On Error Resume Next
            If SchraubeBlock IsNot Nothing Then SchraubeBlock.Delete()
            SchraubeBlock = Nothing
            On Error GoTo 0

            AllLoaded2 = False
            Check_kopf.Visible = False
            Check_kopf.CheckState = 0
            Text_Kopf.Visible = False
            Text_Kopf.Text = ""
            MaterialKopf.Visible = False
            oberflkopf.Visible = False
            nenncombo.Items.Clear()
            nenncombo.BackColor = ColorTranslator.FromOle(Weiss)

            nenncombo.Visible = False
            Laenge.Text = ""

            Laenge.Visible = False
            AllLoaded2 = True

            ListsichtN()
        End If

        If Check_kopf.CheckState = 1 Then

        End If

        TestN()
    End Sub
    Sub Check_M_1N()
        Dim l As Object
        l = Nothing
        ' This local Laenge hides the control of the same name, which is why the label is reached
        ' through Me.Laenge. It stays 0 unless SClengh is called.
        Dim Laenge As Double

        If Check_M_1.CheckState = 0 Or Check_M_1.Visible = False Then
            If Mutter1Block IsNot Nothing Then
                Mutter1Block.Delete()
                Mutter1Block = Nothing
            End If
            On Error GoTo 0
            AllLoaded2 = False
            Check_M_1.Visible = False
            Check_M_1.CheckState = 0
            Text_M_1.Visible = False
            Text_M_1.Text = ""
            Material_M_1.Visible = False
            oberfl_M_1.Visible = False
            nenncombo_M_1.Items.Clear()
            oberfl_M_1.Items.Clear()
            Material_M_1.Items.Clear()

            nenncombo_M_1.Visible = False
            D5.Text = "0"
            AllLoaded2 = True

            ListsichtN()
        End If

        ' l is Nothing, so SClengh runs only when Runedit equals Nothing. Otherwise the label
        ' reads "L=0".
        If Runedit = l Then
            Laenge = SClengh()
        End If
        Me.Laenge.Text = "L=" & CType(Laenge, String)
    End Sub
    Sub Check_M_2N()
        Dim l As Object
        l = Nothing
        Dim Laenge As Double


        ' Same clearing as for the first nut. Here tab_M2 is also emptied, and D6 is reset to "0".
        If Check_M_2.CheckState = 0 Or Check_M_2.Visible = False Then
            If Mutter2Block IsNot Nothing Then
                Mutter2Block.Delete()
                Mutter2Block = Nothing
            End If
            On Error GoTo 0
            AllLoaded2 = False
            Check_M_2.Visible = False
            Check_M_2.CheckState = 0
            Text_M_2.Visible = False
            Text_M_2.Text = ""
            Material_M_2.Visible = False
            oberfl_M_2.Visible = False
            nenncombo_M_2.Visible = False
            tab_M2.Text = ""
            D6.Text = "0"
            nenncombo_M_2.Items.Clear()
            oberfl_M_2.Items.Clear()
            Material_M_2.Items.Clear()
            AllLoaded2 = True

            ListsichtN()
        End If

        If Runedit = l Then
            Laenge = SClengh()
        End If
        Me.Laenge.Text = "L=" & CType(Laenge, String)
    End Sub
    Sub Check_S_o1N()
        Dim l As Object
        l = Nothing
        Dim Laenge As Double

        ' Unlike the nut routines, this one refreshes the length label only inside the branch, so
        ' it changes only when this washer is cleared.
        If Check_S_o1.CheckState = 0 Or Check_S_o1.Visible = False Then
            On Error Resume Next
            If Scheibe1Block IsNot Nothing Then
                Scheibe1Block.Delete()
                Scheibe1Block = Nothing
            End If
            On Error GoTo 0
            AllLoaded2 = False
            Check_S_o1.Visible = False
            Check_S_o1.CheckState = 0
            Text_S_o1.Visible = False
            Text_S_o1.Text = ""
            Material_S_o1.Visible = False
            oberfl_S_o1.Visible = False
            nenncombo_S_o1.Visible = False
            tab_So1.Text = ""
            D1.Text = "0"
            AllLoaded2 = True
            ListsichtN()


            If Runedit = l Then
                Laenge = SClengh()

            End If
            Me.Laenge.Text = "L=" & CType(Laenge, String)
        End If
    End Sub
    Sub Check_S_o2N()
        Dim l As Object
        l = Nothing
        ' x stays Nothing when SClengh is not called, so the label becomes just "L=" and not
        ' "L=0".
        Dim x As Object
        x = Nothing
        If Check_S_o2.CheckState = 0 Or Check_S_o2.Visible = False Then
            On Error Resume Next
            If Scheibe2Block IsNot Nothing Then
                Scheibe2Block.Delete()
                Scheibe2Block = Nothing
            End If
            On Error GoTo 0
            AllLoaded2 = False
            Check_S_o2.Visible = False
            Check_S_o2.CheckState = 0
            Text_S_o2.Visible = False
            Text_S_o2.Text = ""
            Material_S_o2.Visible = False
            oberfl_S_o2.Visible = False
            nenncombo_S_o2.Visible = False
            tab_So2.Text = ""
            D2.Text = "0"
            AllLoaded2 = True
            ListsichtN()
            If Runedit = l Then
                x = SClengh()
            End If
            Laenge.Text = "L=" & x
        End If

    End Sub
    Sub Check_S_u1N()
        Dim l As Object
        l = Nothing
        Dim Laenge As Double

        ' Clears the first lower washer when it is unchecked or hidden. ListsichtN and the length
        ' refresh then run whether or not it was cleared.
        If Check_S_u1.CheckState = 0 Or Check_S_u1.Visible = False Then
            If Scheibe3Block IsNot Nothing Then
                Scheibe3Block.Delete()
                Scheibe3Block = Nothing
            End If
            On Error GoTo 0
            AllLoaded2 = False
            Check_S_u1.Visible = False
            Check_S_u1.CheckState = 0
            Text_S_u1.Visible = False
            Text_S_u1.Text = ""
            Material_S_u1.Visible = False
            oberfl_S_u1.Visible = False
            nenncombo_S_u1.Visible = False
            tab_Su1.Text = ""
            D3.Text = "0"
            AllLoaded2 = True

        End If
        ListsichtN()

        If Runedit = l Then
            Laenge = SClengh()
        End If
        Me.Laenge.Text = "L=" & CType(Laenge, String)
    End Sub
    Sub Check_S_u2N()
        Dim l As Object
        l = Nothing
        Dim Laenge As Double

        ' Same as the first lower washer, applied to Scheibe4Block, tab_Su2 and D4.
        If Check_S_u2.CheckState = 0 Or Check_S_u2.Visible = False Then

            If Scheibe4Block IsNot Nothing Then
                Scheibe4Block.Delete()
                Scheibe4Block = Nothing
            End If
            On Error GoTo 0
            AllLoaded2 = False
            Check_S_u2.Visible = False
            Check_S_u2.CheckState = 0
            Text_S_u2.Visible = False
            Text_S_u2.Text = ""
            Material_S_u2.Visible = False
            oberfl_S_u2.Visible = False
            nenncombo_S_u2.Visible = False
            tab_Su2.Text = ""
            D4.Text = "0"
            AllLoaded2 = True

        End If
        ListsichtN()

        If Runedit = l Then
            Laenge = SClengh()
        End If
        Me.Laenge.Text = "L=" & CType(Laenge, String)
    End Sub
    ''' <summary>
    ''' Returns characters 7 to 10 of the Hira code from the first row whose textl contains name and
    ''' whose bild matches Bild, or "" when no row matches. For Hira "ABCDEF1234XY" the result is
    ''' "1234".
    ''' </summary>
    Function RetRs(ByRef name As String, ByRef Bild As String) As String

        Dim r() As DataRow

        RetRs = ""

        Dim ZL = "textl like '*" & name & "*' and bild like '" & Bild & "'"
        r = CurrentDB.Tables("hira").Select(ZL)
        If r.Count > 0 Then
            RetRs = Mid(r(0).Item("Hira").ToString, 7, 4)
        End If

        ' As a side effect, Dr is replaced by every active row whose textl contains name, whatever
        ' its Bild. ListViewFill later reads its prefix from Dr(0).
        Dim x As Object = ("*" & name & "*")
        Dim ZLx As Object = "textl like '" & x & "'" & " and aktiv = true"

        Dr = CurrentDB.Tables("hira").Select(ZLx)

    End Function

End Class
