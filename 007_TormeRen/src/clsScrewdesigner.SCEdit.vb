' Loads the block references of an existing screw assembly, picked on screen in a BricsCAD
' drawing, back into the designer's controls for editing. SCEdit replaces any old "Schraube"
' selection set and lets the user pick. It sorts the picked blocks into seven slots by their "Nr"
' attribute, then fills one control group per occupied slot: head, four washers and two nuts. Each
' group's material combo is filled from active "Hira" rows whose textl contains the part text,
' with LikeText escaping that text for the filter. Stored end points and insertion points then
' give Klemmlänge. Errors and the normal end both pass through the L0 handler.
Imports BricscadApp
Imports System.Math

Partial Public Class clsScrewdesigner
    Inherits UserControl

    ''' <summary>
    ''' Labels drive the flow: Nochmal restarts setup and selection, Sonst leaves at once, and L0 is
    ''' reached both by errors and by the normal end. Slot 0 of SchraubenAr feeds SchraubeBlock,
    ''' slots 1 to 4 feed Scheibe1Block to Scheibe4Block, and slots 5 and 6 feed Mutter1Block and
    ''' Mutter2Block.
    ''' </summary>
    Sub SCEdit()
        Dim ThisBlock As BricscadDb.AcadBlockReference
        Dim Attr
        Dim SQL As Object
        ' Seven slots, index 0 to 6, one per possible Nr value; a slot stays Nothing when no
        ' picked block carries that Nr.
        Dim SchraubenAr(6) As BricscadDb.AcadBlockReference
        Runedit = True
        PSG = True
        ' The handler is set before the Nochmal label, so it stays in force when control jumps
        ' back there for a new pick.
        On Error GoTo L0
Nochmal:
        AutoCADini()

        Dim Count As Int16
        Count = AcDoc.SelectionSets.Count
        Dim I
        If AcDoc.SelectionSets.Count > 0 Then
            For I = 0 To Count - 1
                If AcDoc.SelectionSets.Item(I).Name = "Schraube" Then
                    AcDoc.SelectionSets.Item("Schraube").Delete()
                    I = Count
                End If
            Next
        End If

        basInit.AcadActivate()
        Dim Auswahl As BricscadApp.AcadSelectionSet
        Auswahl = AcDoc.SelectionSets.Add("Schraube")
        ' SelectOnScreen waits for the user's pick; the picked references stay highlighted until
        ' the handler at the end removes the highlight.
        Auswahl.SelectOnScreen()
        Auswahl.Highlight(True)
        ' An empty first pick jumps past L0 to Sonst, so the routine ends with no message.
        If Auswahl.Count < 1 Then GoTo Sonst
Such:
        Cursor.Current = Cursors.WaitCursor
        ' DoEvents lets pending window messages run, so the wait cursor appears before the
        ' attribute loop starts.
        System.Windows.Forms.Application.DoEvents()
        ' If the set is empty at this point, it is deleted and the routine starts over at Nochmal,
        ' which reruns AutoCADini and asks for a new pick.
        If Auswahl.Count < 1 Then
            AcDoc.SelectionSets.Item("Schraube").Delete()
            GoTo Nochmal
        End If
        Err.Clear()
        Dim Loop1 As Int16
        Dim Nr As Int16

        ' Auswahl.Item takes an Object index, so the Int16 counter is passed through CObj.
        For Loop1 = 0 To Auswahl.Count - 1

            '-----------------Daten aus der Zeichnung holen ----------------

            ThisBlock = Auswahl.Item(CObj(Loop1))
            ' Nr is reset per block, so a block without a "Nr" attribute is skipped. A later block
            ' with the same Nr overwrites
            ' the earlier one. A value above 6 or a non-numeric value raises an error that is
            ' handled at L0.
            Attr = ThisBlock.GetAttributes
            Nr = -1
            ' GetAttributes returns a zero-based array, so UBound is the last index; every tag is
            ' checked, and if a block holds "Nr" twice, the last one wins.
            For I = 0 To UBound(Attr)
                If Attr(I).TagString = "Nr" Then
                    Nr = Attr(I).TextString
                End If
            Next I

            ' Only values from 0 up fill a slot; a negative Nr is skipped just like a missing tag.
            If Nr >= 0 Then SchraubenAr(Nr) = ThisBlock
        Next

        Cursor.Current = Cursors.Default
        Check_kopf.Visible = True
        Dim EPX As Double
        Dim EPY As Double
        Dim APX As Double
        Dim APY As Double
        ' SchraubeBlock is set even when slot 0 is empty. The insertion point read near the end
        ' then raises an error, and L0 shows the not-a-screw message.
        SchraubeBlock = SchraubenAr(0)
        If SchraubenAr(0) IsNot Nothing Then
            System.Windows.Forms.Application.DoEvents()
            PSG = True
            ' Attributes are read by position, not by tag. Index 0 gives Nummer, 3 fills
            ' nenncombo, 5 fills MaterialKopf, 6 and 5 feed Oberflaeche, 8 fills Text_Kopf, 10 to
            ' 13 fill EPX, EPY, APX and APY, 14 fills Ueberstand and 15 fills Check1. A block with
            ' fewer attributes raises an index error handled at L0.
            Attr = SchraubenAr(0).GetAttributes()
            Check1.CheckState = CShort(Attr(15).TextString)
            ' AllLoaded2 is cleared around each programmatic change to a control and set again
            ' afterwards. Any code that reads the flag while these values are written therefore
            ' sees False.
            AllLoaded2 = False
            Dim Schraubenangaben As String
            Dim Wert As String
            Schraubenangaben = Attr(0).TextString
            ' Mid$ from Len - 4 keeps the last five characters, and the next line keeps what
            ' follows the first underscore in them. For "SCR_0017" (length 8) the tail is "_0017",
            ' the value is "0017" and Nummer is 17. With no underscore in the tail, InStr gives 0
            ' and all five characters stay. Text shorter than five characters gives a start below
            ' 1, which Mid rejects with an error handled at L0.
            Wert = Mid$(Schraubenangaben, Len(Attr(0).TextString) - 4)
            Wert = Mid$(Wert, InStr(1, Wert, "_") + 1)
            Nummer = CDbl(Wert)
            Text_Kopf.Text = Attr(8).TextString
            Text_Kopf.Visible = True
            MaterialKopf.Text = Attr(5).TextString
            MaterialKopf.Visible = True
            oberflkopf.Visible = True
            nenncombo.Text = Attr(3).TextString
            nenncombo.Visible = True
            Ueberstand.Text = Attr(14).TextString
            oberflkopf.Text = Oberflaeche(Attr(6).TextString, Attr(5).TextString)

            AllLoaded2 = True
            ' EPX to APY are Doubles, so the attribute text is converted implicitly; non-numeric
            ' text ends at L0. The four values are used by the angle calculation after Resume1.
            EPX = Attr(10).TextString
            EPY = Attr(11).TextString
            APX = Attr(12).TextString
            APY = Attr(13).TextString
            Call ListViewFill()

            'Materialliste aus Datenbanktabelle
            Dim MateriaLst, Laenge As Object
            ' Zuweisung starts as Nothing, which InStr reads as an empty string, so the first
            ' parsed value is always added to the list.
            Dim Zuweisung As String

            Dim MatArr() As System.Data.DataRow
            Dim Dim1 As Integer
            Dim positionx As Int16
            Dim Materiall As Object
            ' Doubling single quotes keeps an apostrophe in the text from closing the filter
            ' literal, and brackets, * and % are bracketed so they match as themselves. The "*"
            ' wildcards turn the filter into a contains match.
            MateriaLst = "*" & LikeText(Attr(8).TextString) & "*"
            SQL = "textl Like '" & MateriaLst & "'"
            SQL = SQL & " and aktiv=true"
            ' Select returns the matching rows of the in-memory table as an array; with no match
            ' the loop does not run and the combo list is left as it was.
            MatArr = CurrentDB.Tables("Hira").Select(SQL)
            For Dim1 = 0 To MatArr.Count - 1
                Materiall = MatArr(Dim1).Item("textl")
                ' The entry is the text between the first and second comma, skipping the comma and
                ' the one character after it. For "Schraube, 8.8, verzinkt" the commas are at 9
                ' and 14, so Laenge is 14 - 9 - 2 = 3 and Mid from 11 gives "8.8".
                positionx = InStr(1, Materiall, ",")
                Laenge = InStr(positionx + 1, Materiall, ",")
                If Laenge > 0 Then
                    Laenge = (Laenge - positionx) - 2
                Else
                    ' With no second comma, up to ten characters are taken. With no comma at all,
                    ' positionx is 0, the second search finds nothing either, and Mid starts at
                    ' the second character.
                    Laenge = 10
                End If
                Materiall = Mid(Materiall, positionx + 2, Laenge)
                ' Val is positive only when the text starts with a positive number, so "8.8"
                ' becomes "Stahl 8.8" while "A2" is kept as it is.
                If Val(Materiall) > 0 Then Materiall = "Stahl " & Materiall
                ' Duplicates are found by search in the concatenation of earlier values.
                ' Each value is enclosed in line feeds, so only whole values match.
                If InStr(1, Zuweisung, vbLf & Materiall & vbLf) < 1 Then
                    MaterialKopf.Items.Add(Materiall)
                End If
                Zuweisung = Zuweisung & vbLf & Materiall & vbLf
            Next
            ' These three calls come after the material list is complete, with AllLoaded2 back at
            ' True.
            Call MaterialKopfN(True)
            Call oberflkopfN(True)
            Call nenncomboN()
            AllLoaded2 = False
            Check_kopf.CheckState = CheckState.Checked
            AllLoaded2 = True
        End If
        '---------------Scheibe1

        Dim Zweisung As String
        ' Zweisung is cleared before each washer and nut group, so duplicates are removed within
        ' one combo list and not across parts.
        Zweisung = ""
        If SchraubenAr(1) IsNot Nothing Then
            System.Windows.Forms.Application.DoEvents()
            Attr = SchraubenAr(1).GetAttributes()
            AllLoaded2 = False
            Text_S_o1.Text = Attr(8).TextString
            Text_S_o1.Visible = True
            ' Washer and nut groups pass attribute 5 through Material_korrektur, while the head
            ' group shows it unchanged. The washer lists also add no "Stahl" prefix.
            Material_S_o1.Text = Material_korrektur(Attr(5).TextString)
            Material_S_o1.Visible = True
            AllLoaded2 = True
            ' Keeping the reference in Scheibe1Block lets the point calculation at the end use
            ' this washer's insertion point.
            Scheibe1Block = SchraubenAr(1)
            '----------------Materialliste fuellen S_0
            Dim MatArr() As System.Data.DataRow
            Dim MateriaLst As Object
            Dim Materiall As Object
            Dim Dim3 As Integer
            Dim positionx As Int16
            Dim Laenge As Object
            MateriaLst = "*" & LikeText(Attr(8).TextString) & "*"
            SQL = "textl Like '" & MateriaLst & "'"
            SQL = SQL & " and aktiv=true"
            MatArr = CurrentDB.Tables("Hira").Select(SQL)
            For Dim3 = 0 To MatArr.Count - 1
                Materiall = MatArr(Dim3).Item("textl")
                positionx = InStr(1, Materiall, ",")
                Laenge = InStr(positionx + 1, Materiall, ",")
                If Laenge > 0 Then
                    Laenge = (Laenge - positionx) - 2
                Else
                    Laenge = 10
                End If
                Materiall = Mid(Materiall, positionx + 2, Laenge)
                If InStr(1, Zweisung, vbLf & Materiall & vbLf) < 1 Then
                    Material_S_o1.Items.Add(Materiall)
                End If
                Zweisung = Zweisung & vbLf & Materiall & vbLf
            Next
            ' Each follow-up call below comes after its own control is written with AllLoaded2
            ' cleared, and runs with the flag set again.
            Call Material_S_o1N()
            AllLoaded2 = False
            oberfl_S_o1.Text = Oberflaeche(Attr(6).TextString, Attr(5).TextString)
            oberfl_S_o1.Visible = True
            AllLoaded2 = True

            Call oberfl_S_o1N()
            AllLoaded2 = False
            nenncombo_S_o1.Text = Attr(3).TextString
            nenncombo_S_o1.Visible = True
            AllLoaded2 = True


            Call nenncombo_S_o1N()
            AllLoaded2 = False
            Check_S_o1.Visible = True
            Check_S_o1.CheckState = CheckState.Checked
            AllLoaded2 = True

        End If
        '------------End Scheibe1
        '----------------Scheibe_2_
        Zweisung = ""
        If SchraubenAr(2) IsNot Nothing Then
            System.Windows.Forms.Application.DoEvents()
            Attr = SchraubenAr(2).GetAttributes()
            AllLoaded2 = False
            Text_S_o2.Text = Attr(8).TextString
            Text_S_o2.Visible = True
            Material_S_o2.Text = Material_korrektur(Attr(5).TextString)
            Material_S_o2.Visible = True
            AllLoaded2 = True
            Scheibe2Block = SchraubenAr(2)
            '----------------Materialliste fuellen S_o2
            Dim Dim5 As Integer
            Dim positionx As Int16
            Dim Laenge As Object
            Dim MatArr() As System.Data.DataRow
            Dim MateriaLst As Object
            Dim Materiall As Object
            MateriaLst = "*" & LikeText(Attr(8).TextString) & "*"
            SQL = "textl Like '" & MateriaLst & "'"
            SQL = SQL & " and aktiv=true"
            MatArr = CurrentDB.Tables("Hira").Select(SQL)
            For Dim5 = 0 To MatArr.Count - 1
                Materiall = MatArr(Dim5).Item("textl")
                positionx = InStr(1, Materiall, ",")
                Laenge = InStr(positionx + 1, Materiall, ",")
                If Laenge > 0 Then
                    Laenge = (Laenge - positionx) - 2
                Else
                    Laenge = 10
                End If
                Materiall = Mid(Materiall, positionx + 2, Laenge)
                If InStr(1, Zweisung, vbLf & Materiall & vbLf) < 1 Then
                    Material_S_o2.Items.Add(Materiall)
                End If
                Zweisung = Zweisung & vbLf & Materiall & vbLf

            Next
            Call Material_S_o2N()
            AllLoaded2 = False
            oberfl_S_o2.Text = Oberflaeche(Attr(6).TextString, Attr(5).TextString)
            oberfl_S_o2.Visible = True
            AllLoaded2 = True

            Call oberfl_S_o2N()
            AllLoaded2 = False
            nenncombo_S_o2.Text = Attr(3).TextString
            nenncombo_S_o2.Visible = True
            AllLoaded2 = True

            Call nenncombo_S_o2N()
            AllLoaded2 = False
            Check_S_o2.Visible = True
            Check_S_o2.CheckState = CheckState.Checked
            AllLoaded2 = True

        End If
        '------------End Scheibe2

        '----------------Scheibe_3_
        Zweisung = ""
        If SchraubenAr(3) IsNot Nothing Then
            System.Windows.Forms.Application.DoEvents()
            Attr = SchraubenAr(3).GetAttributes()
            AllLoaded2 = False
            Text_S_u1.Text = Attr(8).TextString
            Text_S_u1.Visible = True
            Material_S_u1.Text = Material_korrektur(Attr(5).TextString)
            Material_S_u1.Visible = True
            AllLoaded2 = True
            Scheibe3Block = SchraubenAr(3)
            '----------------Materialliste fuellen
            Dim Dim7 As Integer
            Dim positionx As Int16
            Dim Laenge As Object
            Dim MatArr() As System.Data.DataRow
            Dim MateriaLst As Object
            Dim Materiall As Object
            MateriaLst = "*" & LikeText(Attr(8).TextString) & "*"
            SQL = " textl Like '" & MateriaLst & "'"
            SQL = SQL & " and aktiv=true"
            MatArr = CurrentDB.Tables("Hira").Select(SQL)
            For Dim7 = 0 To MatArr.Count - 1
                Materiall = MatArr(Dim7).Item("textl")
                positionx = InStr(1, Materiall, ",")
                Laenge = InStr(positionx + 1, Materiall, ",")
                If Laenge > 0 Then
                    Laenge = (Laenge - positionx) - 2
                Else
                    Laenge = 10
                End If
                Materiall = Mid(Materiall, positionx + 2, Laenge)
                If InStr(1, Zweisung, vbLf & Materiall & vbLf) < 1 Then
                    Material_S_u1.Items.Add(Materiall)
                End If
                Zweisung = Zweisung & vbLf & Materiall & vbLf
            Next
            Call Material_S_u1N()
            AllLoaded2 = False
            oberfl_S_u1.Text = Oberflaeche(Attr(6).TextString, Attr(5).TextString)
            oberfl_S_u1.Visible = True
            AllLoaded2 = True

            Call oberfl_S_u1N()
            AllLoaded2 = False
            nenncombo_S_u1.Text = Attr(3).TextString
            nenncombo_S_u1.Visible = True
            AllLoaded2 = True

            Call nenncombo_S_u1N()
            AllLoaded2 = False
            Check_S_u1.Visible = True
            Check_S_u1.CheckState = CheckState.Checked
            AllLoaded2 = True
        End If
        '------------End Scheibe3
        '----------------Scheibe_4_
        Zweisung = ""
        If SchraubenAr(4) IsNot Nothing Then
            System.Windows.Forms.Application.DoEvents()
            Attr = SchraubenAr(4).GetAttributes()
            AllLoaded2 = False
            Text_S_u2.Text = Attr(8).TextString
            Text_S_u2.Visible = True
            Material_S_u2.Text = Material_korrektur(Attr(5).TextString)
            Material_S_u2.Visible = True
            AllLoaded2 = True
            Scheibe4Block = SchraubenAr(4)

            '----------------Materialliste fuellen
            Dim Dim9 As Integer
            Dim positionx As Int16
            Dim Laenge As Object
            Dim MatArr() As System.Data.DataRow
            Dim MateriaLst As Object
            Dim Materiall As Object
            MateriaLst = "*" & LikeText(Attr(8).TextString) & "*"
            SQL = " textl Like '" & MateriaLst & "'"
            SQL = SQL & " and aktiv=true"
            MatArr = CurrentDB.Tables("Hira").Select(SQL)

            For Dim9 = 0 To MatArr.Count - 1
                Materiall = MatArr(Dim9).Item("textl")
                positionx = InStr(1, Materiall, ",")
                Laenge = InStr(positionx + 1, Materiall, ",")
                If Laenge > 0 Then
                    Laenge = (Laenge - positionx) - 2
                Else
                    Laenge = 10
                End If
                Materiall = Mid(Materiall, positionx + 2, Laenge)
                If InStr(1, Zweisung, vbLf & Materiall & vbLf) < 1 Then
                    Material_S_u2.Items.Add(Materiall)
                End If
                Zweisung = Zweisung & vbLf & Materiall & vbLf
            Next
            Call Material_S_u2N()
            AllLoaded2 = False
            oberfl_S_u2.Text = Oberflaeche(Attr(6).TextString, Attr(5).TextString)
            oberfl_S_u2.Visible = True
            AllLoaded2 = True

            Call oberfl_S_u2N()
            AllLoaded2 = False
            nenncombo_S_u2.Text = Attr(3).TextString
            nenncombo_S_u2.Visible = True
            AllLoaded2 = True

            Call nenncombo_S_u2N()
            AllLoaded2 = False
            Check_S_u2.Visible = True
            Check_S_u2.CheckState = CheckState.Checked
            AllLoaded2 = True
        End If
        '------------End Scheibe4
        '----------------Mutter1----------------------------
        Zweisung = ""
        If SchraubenAr(5) IsNot Nothing Then
            System.Windows.Forms.Application.DoEvents()
            Attr = SchraubenAr(5).GetAttributes()
            AllLoaded2 = False
            Text_M_1.Text = Attr(8).TextString
            Text_M_1.Visible = True
            Material_M_1.Text = Material_korrektur(Attr(5).TextString)
            Material_M_1.Visible = True
            AllLoaded2 = True
            Mutter1Block = SchraubenAr(5)
            '----------------Materialliste fuellen
            Dim Dim11 As Integer
            Dim positionx As Int16
            Dim Laenge As Object
            Dim MatArr() As System.Data.DataRow
            Dim MateriaLst As Object
            Dim Materiall As Object
            MateriaLst = "*" & LikeText(Attr(8).TextString) & "*"
            SQL = " textl Like '" & MateriaLst & "'"
            SQL = SQL & " and aktiv=true"
            MatArr = CurrentDB.Tables("Hira").Select(SQL)

            For Dim11 = 0 To MatArr.Count - 1
                Materiall = MatArr(Dim11).Item("textl")
                ' Nut rows search for a comma followed by a space, so a comma without a space
                ' before it is passed over. The +2 below then skips exactly that comma and space.
                positionx = InStr(1, Materiall, ", ")
                Laenge = InStr(positionx + 1, Materiall, ",")
                If Laenge > 0 Then
                    Laenge = (Laenge - positionx) - 2
                Else
                    Laenge = 10
                End If
                Materiall = Mid(Materiall, positionx + 2, Laenge)
                If Val(Materiall) > 0 Then Materiall = "Stahl " & Materiall
                If InStr(1, Zweisung, vbLf & Materiall & vbLf) < 1 Then
                    Material_M_1.Items.Add(Materiall)
                End If
                Zweisung = Zweisung & vbLf & Materiall & vbLf
            Next
            Call Material_M_1N()
            AllLoaded2 = False
            oberfl_M_1.Text = Oberflaeche(Attr(6).TextString, Attr(5).TextString)
            oberfl_M_1.Visible = True
            AllLoaded2 = True

            Call oberfl_M_1N()
            AllLoaded2 = False
            nenncombo_M_1.Text = Attr(3).TextString
            nenncombo_M_1.Visible = True
            AllLoaded2 = True

            Call nenncombo_M_1N()
            AllLoaded2 = False
            Check_M_1.Visible = True
            Check_M_1.CheckState = CheckState.Checked
            AllLoaded2 = True
        End If
        '------------End Mutter1
        '----------------Mutter_2_
        Zweisung = ""
        If SchraubenAr(6) IsNot Nothing Then
            System.Windows.Forms.Application.DoEvents()
            Attr = SchraubenAr(6).GetAttributes()
            AllLoaded2 = False
            Text_M_2.Text = Attr(8).TextString
            Text_M_2.Visible = True
            Material_M_2.Text = Material_korrektur(Attr(5).TextString)
            Material_M_2.Visible = True
            AllLoaded2 = True
            Mutter2Block = SchraubenAr(6)
            '----------------Materialliste fuellen
            Dim MatArr() As System.Data.DataRow
            Dim Dim13 As Integer
            Dim positionx As Int16
            Dim Laenge As Object
            Dim MateriaLst As Object
            Dim Materiall As Object
            MateriaLst = "*" & LikeText(Attr(8).TextString) & "*"
            SQL = " textl Like '" & MateriaLst & "'"
            SQL = SQL & " and aktiv=true"
            MatArr = CurrentDB.Tables("Hira").Select(SQL)
            For Dim13 = 0 To MatArr.Count - 1
                Materiall = MatArr(Dim13).Item("textl")
                positionx = InStr(1, Materiall, ", ")
                Laenge = InStr(positionx + 1, Materiall, ",")
                If Laenge > 0 Then
                    Laenge = (Laenge - positionx) - 2
                Else
                    Laenge = 10
                End If
                Materiall = Mid(Materiall, positionx + 2, Laenge)
                If Val(Materiall) > 0 Then Materiall = "Stahl " & Materiall
                If InStr(1, Zweisung, vbLf & Materiall & vbLf) < 1 Then
                    Material_M_2.Items.Add(Materiall)
                End If
                Zweisung = Zweisung & vbLf & Materiall & vbLf
            Next
            Call Material_M_2N()
            AllLoaded2 = False
            oberfl_M_2.Text = Oberflaeche(Attr(6).TextString, Attr(5).TextString)
            oberfl_M_2.Visible = True
            AllLoaded2 = True

            Call oberfl_M_2N()
            AllLoaded2 = False
            nenncombo_M_2.Text = Attr(3).TextString
            nenncombo_M_2.Visible = True
            AllLoaded2 = True

            Call nenncombo_M_2N()
            AllLoaded2 = False
            Check_M_2.Visible = True
            Check_M_2.CheckState = CheckState.Checked
            AllLoaded2 = True
        End If
        '------------End Mutter2

        P1(0) = SchraubeBlock.InsertionPoint(0)
        P1(1) = SchraubeBlock.InsertionPoint(1)
        P1(2) = 0.0#

        If Scheibe2Block IsNot Nothing Then
            P1(0) = Scheibe2Block.InsertionPoint(0)
            P1(1) = Scheibe2Block.InsertionPoint(1)
        End If
        If Scheibe1Block IsNot Nothing Then
            P1(0) = Scheibe1Block.InsertionPoint(0)
            P1(1) = Scheibe1Block.InsertionPoint(1)
        End If
Resume1:
        Dim Pt1(2) As Double
        Dim Pt2(2) As Double
        Dim Ptx As Object
        Dim Ycheck As Double
        Dim Deltax As Double
        Dim Laenge1 As Double
        Dim Kopflage As Double = 0.0#
        Dim Winkel As Double
        Dim Quadrant As Int16
        Dim ok As Boolean
        Dim Laenge2 As Double
        Dim Lage As Double
        ' Pt1 and Pt2 come from the screw's stored coordinates. Deltax and Ycheck are the
        ' components of the vector from Pt1 to Pt2, and Laenge1 is the Abstand between the two
        ' points.
        Pt1(0) = EPX
        Pt1(1) = EPY
        Pt1(2) = 0.0#
        Pt2(0) = APX
        Pt2(1) = APY
        Pt2(2) = 0.0#
        Deltax = Pt2(0) - Pt1(0)
        Ycheck = Pt2(1) - Pt1(1)
        Laenge1 = Abstand(Pt1, Pt2)
        P2(2) = 0.0#
        ' The four conditions split the vector's direction without overlap: Deltax > 0 and Ycheck
        ' >= 0 give 1, Ycheck < 0 and Deltax >= 0 give 2, Deltax < 0 and Ycheck <= 0 give 3,
        ' Ycheck > 0 and Deltax <= 0 give 4. Quadrant numbers thus run clockwise. A zero vector
        ' matches none, leaving Quadrant 0 and Winkel 0.
        If Deltax > 0 And Ycheck >= 0 Then
            Quadrant = 1
            Laenge2 = Deltax
            Lage = Ycheck
            ' Atan gives radians and the block's Rotation is added in radians before the sum is
            ' turned into degrees. Each fold of 90 degrees moves Quadrant back by one in the
            ' clockwise order, and Winkel ends below 90. Example: Deltax 3, Ycheck 4 and Rotation
            ' π/2 give 53.13 + 90 = 143.13 degrees, which folds to 53.13 in quadrant 4.
            Winkel = (Atan(Lage / Laenge2) + SchraubenAr(0).Rotation) * 180 / PI
            If Winkel >= 360 Then Winkel = Winkel - 360
            If Winkel >= 270 Then
                Winkel = Winkel - 270
                Quadrant = 2
            End If
            If Winkel >= 180 Then
                Winkel = Winkel - 180
                Quadrant = 3
            End If
            If Winkel >= 90 Then
                Winkel = Winkel - 90
                Quadrant = 4
            End If
            Kopflage = 0.0#
        End If
        If Ycheck < 0 And Deltax >= 0 Then
            Quadrant = 2
            Lage = Ycheck * -1
            Laenge2 = Deltax
            ' Here the ratio is Deltax over the negated Ycheck, so the angle is measured from the
            ' negative y axis toward positive x; the same turn is applied to Pt3 in quadrant 2
            ' below.
            Winkel = (Atan(Laenge2 / Lage) + SchraubenAr(0).Rotation) * 180 / PI
            If Winkel > 360 Then Winkel = Winkel - 360
            If Winkel >= 270 Then
                Winkel = Winkel - 270
                Quadrant = 3
            End If

            If Winkel >= 180 Then
                Winkel = Winkel - 180
                Quadrant = 4
            End If
            If Winkel >= 90 Then
                Winkel = Winkel - 90
                Quadrant = 1
            End If

            Kopflage = 270
        End If
        If Deltax < 0 And Ycheck <= 0 Then
            Quadrant = 3
            Laenge2 = Deltax * -1
            Lage = Ycheck * -1
            Winkel = (Atan(Lage / Laenge2) + SchraubenAr(0).Rotation) * 180 / PI
            If Winkel > 360 Then Winkel = Winkel - 360
            If Winkel >= 270 Then
                Winkel = Winkel - 270
                Quadrant = 4
            End If
            If Winkel >= 180 Then
                Winkel = Winkel - 180
                Quadrant = 1
            End If
            If Winkel >= 90 Then
                Winkel = Winkel - 90
                Quadrant = 2
            End If
            Kopflage = 180
        End If
        If Ycheck > 0 And Deltax <= 0 Then
            Quadrant = 4
            Laenge2 = Deltax * -1
            Lage = Ycheck
            ' As in quadrant 2, the ratio is inverted, and the angle is measured from the positive
            ' y axis toward negative x.
            Winkel = (Atan(Laenge2 / Lage) + SchraubenAr(0).Rotation) * 180 / PI
            If Winkel > 360 Then Winkel = Winkel - 360
            If Winkel >= 270 Then
                Winkel = Winkel - 270
                Quadrant = 1
            End If
            If Winkel >= 180 Then
                Winkel = Winkel - 180
                Quadrant = 2
            End If
            If Winkel >= 90 Then
                Winkel = Winkel - 90
                Quadrant = 3
            End If
            Kopflage = 90
        End If
        ok = Dreieck(Ptx, Laenge1, Winkel)
        ' After Dreieck runs with the length and folded angle, Pt3 is turned by quadrant before it
        ' is added to P1: unchanged in 1, 90 degrees clockwise in 2, 180 degrees in 3 and 90
        ' degrees counter-clockwise in 4. In quadrant 0, P2's x and y are not set here.
        If Quadrant = 1 Then
            P2(0) = P1(0) + Pt3(0)
            P2(1) = P1(1) + Pt3(1)
        End If
        If Quadrant = 2 Then
            P2(0) = P1(0) + Pt3(1)
            P2(1) = P1(1) - Pt3(0)
        End If
        If Quadrant = 3 Then
            P2(0) = P1(0) - Pt3(0)
            P2(1) = P1(1) - Pt3(1)
        End If
        If Quadrant = 4 Then
            P2(0) = P1(0) - Pt3(1)
            P2(1) = P1(1) + Pt3(0)
        End If
        ' Any nut or washer replaces the computed point with its insertion point. Because of the
        ' order of these tests, Scheibe3Block wins over Scheibe4Block, which wins over the two
        ' nuts.
        If Mutter2Block IsNot Nothing Then
            P2(0) = Mutter2Block.InsertionPoint(0)
            P2(1) = Mutter2Block.InsertionPoint(1)
        End If
        If Mutter1Block IsNot Nothing Then
            P2(0) = Mutter1Block.InsertionPoint(0)
            P2(1) = Mutter1Block.InsertionPoint(1)
        End If

        If Scheibe4Block IsNot Nothing Then
            P2(0) = Scheibe4Block.InsertionPoint(0)
            P2(1) = Scheibe4Block.InsertionPoint(1)
        End If
        If Scheibe3Block IsNot Nothing Then
            P2(0) = Scheibe3Block.InsertionPoint(0)
            P2(1) = Scheibe3Block.InsertionPoint(1)
        End If
        ' An x of exactly 0 makes SClengh fill Klemmlänge; a real point lying on x = 0 takes this
        ' branch too.
        If P2(0) = 0.0# Then
            Klemmlänge.Text = SClengh()
        Else
            Klemmlänge.Text = Abstand(P1, P2)
        End If
        Dim Editwert As Object = Nothing
        Dim Schraubenlaenge As Object
        ' Editwert is Nothing, so Runedit takes the default value of its type instead of the True
        ' set at the start.
        Runedit = Editwert
        Schraubenlaenge = SClengh()
        nenncombo.BackColor = ColorTranslator.FromOle(Weiss)
        Me.Laenge.Text = "L=" & Schraubenlaenge
        Me.Laenge.Visible = True
        Me.Katalog.Visible = True
        Me.Show()
        TestN()

' The normal path falls through here with Err.Number 0, which no Case matches, so only the
' unhighlight below runs. Cases are tested in order, so 380 is cleared silently before the general
' positive case. Negative numbers other than the first case show the number and its description.
L0:
        Select Case Err.Number
            Case Is = -2147352567
                MsgBox("Sie haben kein Objekt ausgewählt!", vbCritical + vbSystemModal, txScrewdesigner)
            Case Is = 380
                If Auswahl IsNot Nothing Then Auswahl.Highlight(False)
                Err.Clear()
            Case Is > 0
                MsgBox("Das gewählte Objekt ist keine Schraube oder beschädigt!", vbCritical + vbSystemModal, txScrewdesigner)
                If Auswahl IsNot Nothing Then Auswahl.Highlight(False)
            Case Is < 0
                MsgBox(Err.Number & " " & Err.Description, vbCritical + vbSystemModal, txScrewdesigner)
                If Auswahl IsNot Nothing Then Auswahl.Highlight(False)
        End Select
        If Auswahl IsNot Nothing Then Auswahl.Highlight(False)
Sonst:
    End Sub

    ''' <summary>
    ''' Example: 50%[a]'s becomes 50[%][[]a[]]''s. Characters are handled one at a time, so an empty
    ''' string gives an empty result.
    ''' </summary>
    Private Shared Function LikeText(ByVal s As String) As String
        Dim sb As New System.Text.StringBuilder()
        For Each c As Char In s
            Select Case c
                Case "["c, "]"c, "*"c, "%"c
                    sb.Append("[").Append(c).Append("]")
                Case "'"c
                    sb.Append("''")
                Case Else
                    sb.Append(c)
            End Select
        Next
        Return sb.ToString()
    End Function

End Class
