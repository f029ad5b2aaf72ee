' Lets the user pick the blocks of a drawn screw joint in the open Gcad drawing and loads their
' attributes back into this control's fields for editing. SCEdit builds a selection set and files
' each picked block into one of seven slots by its "Nr" attribute. For each filled slot it copies
' attribute texts into that part's text, material, surface and size controls, lists materials from
' matching active rows of the Hira table, and calls the part's refresh methods. It then takes a
' start point from the screw or slot 1 and 2 blocks and an end point from slots 3 to 6 or from a
' quadrant-based offset, and shows the resulting clamp length. It finishes in an error handler
' that turns off the selection highlight; LikeText escapes attribute text before it goes into the
' Like filters.
Partial Public Class clsScrewdesigner
    Inherits UserControl

    ''' <summary>
    ''' Runs as one pass: selection, slot sorting, filling slots 0 to 6 in order, geometry, then the
    ''' shared errhand block. Normal completion also falls into errhand with Err.Number at zero, so
    ''' no case matches and only the final unhighlight runs.
    ''' </summary>
    Public Sub SCEdit()

        Dim strTempStg As Object

        Dim plLunter As Object
        Dim plLoer As Object

        Dim llEndH As Double
        Dim llAlpha As Double


        Dim llunq As Double

        Dim llY As Double
        Dim llX As Double
        Dim llZ As Double
        Dim counter As Short
        Dim Pick As Double
        Dim DeltaY As Double
        Dim DeltaX As Double

        Dim Winkel As Double
        Dim aLine() As Data.DataRow



        ' Slot index is the block's "Nr" attribute: 0 screw, 1 and 2 Scheibe1/2, 3 and 4
        ' Scheibe3/4, 5 and 6 Mutter1/2, as the later assignments show.
        Dim blocks(6) As GcadVbaLib.GcadBlockReference

        Runedit = True
        PSG = True

        On Error GoTo errhand

        Dim ssList As GcadVbaLib.GcadSelectionSet
        Dim rb As GcadVbaLib.GcadBlockReference
        Dim varAtt
        Dim banz As Short
        Dim fuzz As Double
        Dim dblPt1() As Double
        Dim dblPt2() As Double
        Dim dblP3() As Double

        Dim dblRot As Double

        Dim txt As Object
        Dim wrk As Object
        Dim count As Short

        Dim strlänge As Object


        Dim Aktion As String
        Dim Index As String

        Dim am As Object
        Dim strMaterial As Object
        Dim BlockNummer As Short

        Dim Quadrant As Short
        Dim Aw As Object
        Dim [Catch] As Boolean

        Do

            AutoCADini()

            ' The count is read before the loop because deleting the set shrinks the collection
            ' while the loop is running.
            count = AcDoc.SelectionSets.Count

            If AcDoc.SelectionSets.Count > 0 Then
                For i As Object = 0 To count - 1
                    If AcDoc.SelectionSets.Item(i).Name = "Schraube" Then

                        AcDoc.SelectionSets.Item("Schraube").Delete()
                        ' Setting the counter to count ends the loop right after the delete, so
                        ' the loop never indexes past the shortened collection.
                        i = count


                    End If
                Next
            End If



            AcadActivate()

            ' A fresh set with the same name is created each time; Add would raise an error if an
            ' old "Schraube" set were still there, which is why it is deleted first.
            ssList = AcDoc.SelectionSets.Add("Schraube")


            ' Blocks until the user finishes picking objects in the drawing.
            ssList.SelectOnScreen()


            ssList.Highlight(True)


            ' With nothing picked the method returns here without running errhand or the
            ' unhighlight at its end.
            If ssList.Count() < 1 Then
                Exit Sub
            End If

            Cursor.Current = Cursors.WaitCursor
            Application.DoEvents()

            ' A non-empty selection always leaves here, and an empty one has already returned, so
            ' the Do body runs once.
            If ssList.Count() >= 1 Then
                Exit Do
            End If

            AcDoc.SelectionSets.Item("Schraube").Delete()
        Loop
        ' Leaves Err.Number at zero, so the Select at errhand only reacts to errors raised after
        ' this point.
        Err.Clear()
        counter = 0
        For banz = counter To ssList.Count() - 1

            rb = ssList.Item(banz)

            varAtt = rb.GetAttributes

            ' If a block has no "Nr" tag, BlockNummer keeps the value from the previous block, or
            ' 0 for the first block, and the block overwrites that slot.
            For plAT As Object = 0 To UBound(varAtt)

                If varAtt(plAT).TagString = "Nr" Then

                    BlockNummer = varAtt(plAT).TextString


                End If

            Next





            ' A second block with the same Nr replaces the first. A number outside 0 to 6 raises
            ' an index error that errhand reports as a non-screw selection.
            blocks(BlockNummer) = rb


        Next


        Cursor.Current = Cursors.Default
        Check_kopf.Visible = True




        ' If no picked block has Nr 0 this is Nothing, and reading its insertion point for the
        ' geometry raises an error that errhand reports.
        SchraubeBlock = blocks(0)

        If blocks(0) IsNot Nothing = True Then


            Application.DoEvents()

            PSG = True
            varAtt = blocks(0).GetAttributes


            ' Attribute 15 holds the check state as text, for example "1" gives Checked.
            Check1.CheckState = CShort(varAtt(15).TextString())

            AllLoaded2 = False

            Aktion = varAtt(0).TextString
            ' Takes the last five characters of attribute 0 and keeps what follows the first
            ' underscore. For "Bolt_012": Len 8, so Mid from 4 gives "t_012", then "012", and
            ' Nummer becomes 12. With no underscore, InStr returns 0 and all five characters
            ' remain.
            Index = Mid(Aktion, (Len(varAtt(0).TextString)) - 4)

            Index = Mid(Index, InStr(1, Index, "_") + 1)

            Nummer = CDbl(Index)

            Text_Kopf.Text = varAtt(8).TextString

            Text_Kopf.Visible = True
            MaterialKopf.Text = varAtt(5).TextString
            MaterialKopf.Visible = True
            oberflkopf.Visible = True
            nenncombo.Text = varAtt(3).TextString
            nenncombo.Visible = True
            Ueberstand.Text = varAtt(14).TextString
            ' The surface text comes from Oberflaeche, which is given attribute 6 and the raw
            ' material from attribute 5.
            oberflkopf.Text = (Oberflaeche(tbOberflaeche:=varAtt(6).TextString, tbMaterial:=varAtt(5).TextString))


                AllLoaded2 = True


                ' Attributes 10 to 13 are text and are converted implicitly to Double. The
                ' geometry below uses them as two points: (llX, llY) and (llAlpha, llZ).
                llX = varAtt(10).TextString
                llY = varAtt(11).TextString
                llAlpha = varAtt(12).TextString
                llZ = varAtt(13).TextString

                ListViewFill()


            ' Builds a DataTable filter. For text "M10x40" it becomes "textl Like '*M10x40*' and
            ' aktiv=true", matching active rows whose textl contains the attribute text.
            txt = "*" & LikeText(varAtt(8).TextString) & "*"
            wrk = "textl Like '" & txt & "'"
            wrk = wrk & " and aktiv=true"

            ' Select returns an empty array when nothing matches, and then the material loop does
            ' not run.
            aLine = CurrentDB.Tables!Hira.Select(wrk)
            ' erster Eintrag für das M10


            For plAT = 0 To aLine.Count - 1

                strMaterial = aLine(plAT)("textl")


                ' The material is the text between the first and second comma, skipping one
                ' character after the first. For "M10x40, 8.8, verzinkt": commas at 7 and 12,
                ' length 12-7-2 = 3, and Mid from 9 gives "8.8".
                plLunter = InStr(1, strMaterial, ",")
                plLoer = InStr(plLunter + 1, strMaterial, ",")
                If plLoer > 0 Then

                    plLoer = plLoer - plLunter - 2
                Else
                    ' Without a second comma, up to ten characters after the first comma are
                    ' taken. Without any comma plLunter is 0, so the text starts at position 2.
                    plLoer = 10
                End If
                strMaterial = Mid(strMaterial, plLunter + 2, plLoer)

                ' A numeric material such as "8.8" gives Val 8.8 > 0, so it becomes "Stahl 8.8".
                ' Only the screw and the nut blocks apply this prefix; the washer loops add the
                ' raw text.
                If Val(strMaterial) > 0 Then
                    strMaterial = "Stahl " & strMaterial
                End If
                ' bestehenden Eintrag abfragen
                If Not MaterialKopf.Items.Contains(strMaterial) Then
                    ' The check looks for an equal entry already in the list, so each material
                    ' is listed once.
                    MaterialKopf.Items.Add(strMaterial)
                End If
                'Material zusammenbauen
                strTempStg = strTempStg & strMaterial
            Next plAT
            ' The refresh methods run with AllLoaded2 True, after the fields have been filled. The
            ' checkbox is then set with the flag False, and the flag is set True again afterwards.
            MaterialKopfN(True)
            oberflkopfN(True)
            nenncomboN()
            AllLoaded2 = False
            Check_kopf.CheckState = CheckState.Checked
            AllLoaded2 = True
        End If
        strTempStg = ""
        ' Slot 1 follows the screw's pattern, but its material text goes through
        ' Material_korrektur, while the head shows attribute 5 unchanged.
        If blocks(1) IsNot Nothing = True Then
            Application.DoEvents()


            varAtt = blocks(1).GetAttributes
            AllLoaded2 = False
            Text_S_o1.Text = varAtt(8).TextString

            Text_S_o1.Visible = True
            Material_S_o1.Text = Material_korrektur(tbMaterial:=varAtt(5).TextString)
            Material_S_o1.Visible = True
            AllLoaded2 = True

            ' Kept so that the geometry section can use this block's insertion point as the start
            ' of the clamp length.
            Scheibe1Block = blocks(1)
            '_____________________________________________________________________________________

            txt = "*" & LikeText(varAtt(8).TextString) & "*"
            wrk = "textl Like '" & txt & "'"
            wrk = wrk & " and aktiv=true"

            aLine = CurrentDB.Tables!Hira.Select(wrk)
            ' erster Eintrag für das M10


            For plAT = 0 To aLine.Count - 1

                strMaterial = aLine(plAT)("textl")
                plLunter = InStr(1, strMaterial, ",")
                plLoer = InStr(plLunter + 1, strMaterial, ",")
                If plLoer > 0 Then

                    plLoer = plLoer - plLunter - 2
                Else
                    plLoer = 10
                End If
                strMaterial = Mid(strMaterial, plLunter + 2, plLoer)
                ' bestehenden Eintrag abfragen
                If Not Material_S_o1.Items.Contains(strMaterial) Then


                    Material_S_o1.Items.Add(strMaterial)
                End If
                'Material zusammenbauen
                strTempStg = strTempStg & strMaterial
            Next plAT

            ' Each field is written with AllLoaded2 False, and the flag is set True again before
            ' that field's refresh call runs. Slots 2 to 6 repeat the same order: material,
            ' surface, nominal size, then the checkbox.
            Material_S_o1N()
            AllLoaded2 = False
            oberfl_S_o1.Text = (Oberflaeche(tbOberflaeche:=varAtt(6).TextString, tbMaterial:=varAtt(5).TextString))
            oberfl_S_o1.Visible = True
            AllLoaded2 = True
            oberfl_S_o1N()
            AllLoaded2 = False
            nenncombo_S_o1.Text = varAtt(3).TextString

            nenncombo_S_o1.Visible = True
            AllLoaded2 = True
            nenncombo_S_o1N()
            AllLoaded2 = False

            Check_S_o1.Visible = True
            Check_S_o1.CheckState = CheckState.Checked
            AllLoaded2 = True


        End If


        '_____________________________________________________________________________________________

        strTempStg = ""
        ' Slot 2 is handled like slot 1 and stored as Scheibe2Block for the start point.
        If blocks(2) IsNot Nothing = True Then
            Application.DoEvents()

            varAtt = blocks(2).GetAttributes


            AllLoaded2 = False
            Text_S_o2.Text = varAtt(8).TextString

            Text_S_o2.Visible = True
            Material_S_o2.Text = Material_korrektur(tbMaterial:=varAtt(5).TextString)

            Material_S_o2.Visible = True
            AllLoaded2 = True

            Scheibe2Block = blocks(2)

            'Die Scheibe in unten Kopf


            txt = "*" & LikeText(varAtt(8).TextString) & "*"
            wrk = "textl Like '" & txt & "'"
            wrk = wrk & " and aktiv=true"


            aLine = CurrentDB.Tables!Hira.Select(wrk)
            ' erster Eintrag für das M10


            For plAT = 0 To aLine.Count - 1

                strMaterial = aLine(plAT)("textl")
                plLunter = InStr(1, strMaterial, ",")
                plLoer = InStr(plLunter + 1, strMaterial, ",")
                If plLoer > 0 Then

                    plLoer = plLoer - plLunter - 2
                Else
                    plLoer = 10
                End If
                strMaterial = Mid(strMaterial, plLunter + 2, plLoer)
                ' bestehenden Eintrag abfragen
                If Not Material_S_o2.Items.Contains(strMaterial) Then
                    Material_S_o2.Items.Add(strMaterial)
                End If
                'Material zusammenbauen
                strTempStg = strTempStg & strMaterial
            Next plAT


            Material_S_o2N()
            AllLoaded2 = False
            oberfl_S_o2.Text = (Oberflaeche(tbOberflaeche:=varAtt(6).TextString, tbMaterial:=varAtt(5).TextString))

            oberfl_S_o2.Visible = True
            AllLoaded2 = True
            oberfl_S_o2N()

            AllLoaded2 = False

            nenncombo_S_o2.Text = varAtt(3).TextString

            nenncombo_S_o2.Visible = True
            AllLoaded2 = True
            nenncombo_S_o2N()
            AllLoaded2 = False

            Check_S_o2.Visible = True
            Check_S_o2.CheckState = CheckState.Checked


            AllLoaded2 = True
        End If


        '_____________________________________________________________________________________________


        strTempStg = ""
        ' Slot 3 is handled like slot 1. Its block, Scheibe3Block, is the last one checked for the
        ' end point.
        If blocks(3) IsNot Nothing = True Then

            Application.DoEvents()
            varAtt = blocks(3).GetAttributes
            AllLoaded2 = False
            Text_S_u1.Text = varAtt(8).TextString

            Text_S_u1.Visible = True
            Material_S_u1.Text = Material_korrektur(tbMaterial:=varAtt(5).TextString)
            Material_S_u1.Visible = True
            AllLoaded2 = True
            Scheibe3Block = blocks(3)

            'Die Scheibe in unten Mut


            txt = "*" & LikeText(varAtt(8).TextString) & "*"
            wrk = " textl Like '" & txt & "'"
            wrk = wrk & " and aktiv=true"

            aLine = CurrentDB.Tables!Hira.Select(wrk)
            ' erster Eintrag für das M10


            For plAT = 0 To aLine.Count - 1

                strMaterial = aLine(plAT)("textl")
                plLunter = InStr(1, strMaterial, ",")
                plLoer = InStr(plLunter + 1, strMaterial, ",")
                If plLoer > 0 Then

                    plLoer = plLoer - plLunter - 2
                Else
                    plLoer = 10
                End If
                strMaterial = Mid(strMaterial, plLunter + 2, plLoer)
                ' bestehenden Eintrag abfragen
                If Not Material_S_u1.Items.Contains(strMaterial) Then
                    Material_S_u1.Items.Add(strMaterial)
                End If
                'Material zusammenbauen
                strTempStg = strTempStg & strMaterial
            Next plAT

            Material_S_u1N()
            AllLoaded2 = False
            oberfl_S_u1.Text = (Oberflaeche(tbOberflaeche:=varAtt(6).TextString, tbMaterial:=varAtt(5).TextString))

            oberfl_S_u1.Visible = True
            AllLoaded2 = True
            oberfl_S_u1N()

            AllLoaded2 = False

            nenncombo_S_u1.Text = varAtt(3).TextString

            nenncombo_S_u1.Visible = True
            AllLoaded2 = True
            nenncombo_S_u1N()
            AllLoaded2 = False

            Check_S_u1.Visible = True
            Check_S_u1.CheckState = CheckState.Checked
            AllLoaded2 = True


        End If


        '_____________________________________________________________________________________________


        strTempStg = ""
        ' Slot 4 is handled like slot 1 and stored as Scheibe4Block for the end point.
        If blocks(4) IsNot Nothing = True Then


            Application.DoEvents()

            varAtt = blocks(4).GetAttributes
            AllLoaded2 = False
            Text_S_u2.Text = varAtt(8).TextString

            Text_S_u2.Visible = True
            Material_S_u2.Text = Material_korrektur(tbMaterial:=varAtt(5).TextString)


            Material_S_u2.Visible = True
            AllLoaded2 = True
            Scheibe4Block = blocks(4)

            'Die Scheibe in unten Mut


            txt = "*" & LikeText(varAtt(8).TextString) & "*"
            wrk = " textl Like '" & txt & "'"
            wrk = wrk & " and aktiv=true"


            aLine = CurrentDB.Tables!Hira.Select(wrk)
            ' erster Eintrag für das M10


            For plAT = 0 To aLine.Count - 1

                strMaterial = aLine(plAT)("textl")
                plLunter = InStr(1, strMaterial, ",")
                plLoer = InStr(plLunter + 1, strMaterial, ",")
                If plLoer > 0 Then

                    plLoer = plLoer - plLunter - 2
                Else
                    plLoer = 10
                End If
                strMaterial = Mid(strMaterial, plLunter + 2, plLoer)
                ' bestehenden Eintrag abfragen
                If Not Material_S_u2.Items.Contains(strMaterial) Then
                    Material_S_u2.Items.Add(strMaterial)
                End If
                'Material zusammenbauen
                strTempStg = strTempStg & strMaterial
            Next plAT
            Material_S_u2N()
            AllLoaded2 = False

            oberfl_S_u2.Text = (Oberflaeche(tbOberflaeche:=varAtt(6).TextString, tbMaterial:=varAtt(5).TextString))

            oberfl_S_u2.Visible = True
            AllLoaded2 = True
            oberfl_S_u2N()

            AllLoaded2 = False

            nenncombo_S_u2.Text = varAtt(3).TextString

            nenncombo_S_u2.Visible = True
            AllLoaded2 = True
            nenncombo_S_u2N()
            AllLoaded2 = False

            Check_S_u2.Visible = True
            Check_S_u2.CheckState = CheckState.Checked
            AllLoaded2 = True


        End If

        '____________________________________________________________________________________
        strTempStg = ""
        ' Slot 5 adds the "Stahl" prefix for numeric materials, as the screw does, and stores
        ' Mutter1Block.
        If blocks(5) IsNot Nothing = True Then
            Application.DoEvents()

            varAtt = blocks(5).GetAttributes
            AllLoaded2 = False


            Text_M_1.Text = varAtt(8).TextString

            Text_M_1.Visible = True
            Material_M_1.Text = Material_korrektur(tbMaterial:=varAtt(5).TextString)
            Material_M_1.Visible = True
            AllLoaded2 = True

            Mutter1Block = blocks(5)

            'Die Scheibe in unten Mutter 1


            txt = "*" & LikeText(varAtt(8).TextString) & "*"
            wrk = " textl Like '" & txt & "'"
            wrk = wrk & " and aktiv=true"


            aLine = CurrentDB.Tables!Hira.Select(wrk)
            ' erster Eintrag für das M10


            For plAT = 0 To aLine.Count - 1

                strMaterial = aLine(plAT)("textl")
                ' For nut rows the first separator must be a comma followed by a space. Rows with
                ' only a bare comma give plLunter 0, and the text then starts at position 2.
                plLunter = InStr(1, strMaterial, ", ")
                plLoer = InStr(plLunter + 1, strMaterial, ",")
                If plLoer > 0 Then

                    plLoer = plLoer - plLunter - 2
                Else
                    plLoer = 10
                End If
                strMaterial = Mid(strMaterial, plLunter + 2, plLoer)
                ' bestehenden Eintrag abfragen
                If Val(strMaterial) > 0 Then
                    strMaterial = "Stahl " & strMaterial
                End If

                If Not Material_M_1.Items.Contains(strMaterial) Then

                    Material_M_1.Items.Add(strMaterial)
                End If
                'Material zusammenbauen
                strTempStg = strTempStg & strMaterial
            Next plAT
            Material_M_1N()
            AllLoaded2 = False

            oberfl_M_1.Text = (Oberflaeche(tbOberflaeche:=varAtt(6).TextString, tbMaterial:=varAtt(5).TextString))
            oberfl_M_1.Visible = True
            AllLoaded2 = True

            oberfl_M_1N()

            AllLoaded2 = False

            nenncombo_M_1.Text = varAtt(3).TextString

            nenncombo_M_1.Visible = True
            AllLoaded2 = True
            nenncombo_M_1N()
            AllLoaded2 = False

            Check_M_1.Visible = True
            Check_M_1.CheckState = CheckState.Checked


            AllLoaded2 = True
        End If


        '____________________________________________________________________________________________

        strTempStg = ""
        ' Slot 6 is handled like slot 5 and stored as Mutter2Block.
        If blocks(6) IsNot Nothing = True Then
            Application.DoEvents()
            varAtt = blocks(6).GetAttributes
            AllLoaded2 = False
            Text_M_2.Text = varAtt(8).TextString

            Text_M_2.Visible = True

            Material_M_2.Text = Material_korrektur(tbMaterial:=varAtt(5).TextString)
            Material_M_2.Visible = True
            AllLoaded2 = True

            Mutter2Block = blocks(6)


            txt = "*" & LikeText(varAtt(8).TextString) & "*"
            wrk = " textl Like '" & txt & "'"
            wrk = wrk & " and aktiv=true"

            aLine = CurrentDB.Tables!Hira.Select(wrk)
            ' erster Eintrag für das M10


            For plAT = 0 To aLine.Count - 1

                strMaterial = aLine(plAT)("textl")
                plLunter = InStr(1, strMaterial, ", ")
                plLoer = InStr(plLunter + 1, strMaterial, ",")
                If plLoer > 0 Then

                    plLoer = plLoer - plLunter - 2
                Else
                    plLoer = 10
                End If
                strMaterial = Mid(strMaterial, plLunter + 2, plLoer)
                ' bestehenden Eintrag abfragen
                If Val(strMaterial) > 0 Then
                    strMaterial = "Stahl " & strMaterial
                End If

                If Not Material_M_2.Items.Contains(strMaterial) Then

                    Material_M_2.Items.Add(strMaterial)
                End If
                'Material zusammenbauen
                strTempStg = strTempStg & strMaterial
            Next plAT

            Material_M_2N()
            AllLoaded2 = False
            oberfl_M_2.Text = (Oberflaeche(tbOberflaeche:=varAtt(6).TextString, tbMaterial:=varAtt(5).TextString))
            oberfl_M_2.Visible = True
            AllLoaded2 = True

            oberfl_M_2N()

            AllLoaded2 = False

            nenncombo_M_2.Text = varAtt(3).TextString

            nenncombo_M_2.Visible = True


            AllLoaded2 = True
            nenncombo_M_2N()
            AllLoaded2 = False

            Check_M_2.Visible = True
            Check_M_2.CheckState = CheckState.Checked


            AllLoaded2 = True
        End If

        'Schraubengeom ermitteln

        P1(0) = SchraubeBlock.InsertionPoint(0)
        ' The start point P1 is the screw's insertion point. A present Scheibe2Block replaces it,
        ' and Scheibe1Block is checked last, so it takes precedence.
        P1(1) = SchraubeBlock.InsertionPoint(1)
        P1(2) = 0

        'Scheibe 2
        If Scheibe2Block Is Nothing = False Then
            P1(0) = Scheibe2Block.InsertionPoint(0)
            P1(1) = Scheibe2Block.InsertionPoint(1)
        End If
        'Scheibe 1
        If Scheibe1Block Is Nothing = False Then

            P1(0) = Scheibe1Block.InsertionPoint(0)
            P1(1) = Scheibe1Block.InsertionPoint(1)
        End If

        ReDim dblPt1(2)
        ReDim dblPt2(2)

        ReDim dblP3(2)

        Pick = 0

        ' The two points come from attributes 10 to 13 read in the screw section. If slot 0 was
        ' empty, execution has already jumped to errhand.
        dblPt1(0) = llX
        dblPt1(1) = llY

        dblPt1(2) = 0


        dblPt2(0) = llAlpha
        dblPt2(1) = llZ


        dblPt2(2) = 0


        ' DeltaY is the difference of the first coordinates and DeltaX the difference of the
        ' second, as the code assigns them.
        DeltaY = dblPt2(0) - dblPt1(0)
        DeltaX = dblPt2(1) - dblPt1(1)
        ' Winkel receives whatever Abstand returns for the two points and is passed to Dreieck
        ' together with the angle.
        Winkel = Abstand(dblPt1, dblPt2)

        P2(2) = 0


        'quarant  1
        If DeltaY > 0 And DeltaX >= 0 Then
            'Rotation bleibt gleich
            Quadrant = 1
            ' For nonzero deltas exactly one of the four quadrant tests matches. If both deltas
            ' are zero, none matches, and Quadrant and dblRot stay 0. Example: DeltaY 3, DeltaX 3,
            ' Rotation 0 gives Atan(1) = 0.785 rad, 45 degrees, Quadrant 1.
            fuzz = DeltaY
            llEndH = DeltaX
            ' Rotation is added in radians before the conversion to degrees. With Rotation pi/2
            ' the example gives 2.356 rad, 135 degrees, reduced to 45 with Quadrant 4.
            dblRot = ((Math.Atan(llEndH / fuzz)) + blocks(0).Rotation)
            dblRot = dblRot * 180 / Math.PI
            If dblRot >= 360 Then dblRot = dblRot - 360
            ' After a subtraction the angle is below 90, so at most one of these reductions fires.
            ' This branch reduces at 360 inclusive; the other three only when the angle exceeds
            ' 360.
            If dblRot >= 270 Then dblRot = dblRot - 270 : Quadrant = 2
            If dblRot >= 180 Then dblRot = dblRot - 180 : Quadrant = 3
            If dblRot >= 90 Then dblRot = dblRot - 90 : Quadrant = 4
            Pick = 0

        End If
        ' Quadrant  2
        If DeltaX < 0 And DeltaY >= 0 Then
            'Rotation + 90
            Quadrant = 2
            ' Both legs are made positive so that Atan gives an angle between 0 and 90 degrees
            ' inside the quadrant.
            llEndH = DeltaX * -1
            fuzz = DeltaY
            dblRot = ((Math.Atan(fuzz / llEndH)) + blocks(0).Rotation)
            dblRot = dblRot * 180 / Math.PI
            If dblRot > 360 Then dblRot = dblRot - 360
            If dblRot >= 270 Then dblRot = dblRot - 270 : Quadrant = 3
            If dblRot >= 180 Then dblRot = dblRot - 180 : Quadrant = 4
            If dblRot >= 90 Then dblRot = dblRot - 90 : Quadrant = 1
            Pick = 270
        End If

        ' Quadrant 3
        If DeltaY < 0 And DeltaX <= 0 Then
            'Rotation +180
            Quadrant = 3
            ' This branch sets llunq to 180; Pick is not changed here and stays at 0.
            fuzz = DeltaY * -1
            llEndH = DeltaX * -1
            dblRot = ((Math.Atan(llEndH / fuzz)) + blocks(0).Rotation)
            dblRot = dblRot * 180 / Math.PI
            If dblRot > 360 Then dblRot = dblRot - 360
            If dblRot >= 270 Then dblRot = dblRot - 270 : Quadrant = 4
            If dblRot >= 180 Then dblRot = dblRot - 180 : Quadrant = 1
            If dblRot >= 90 Then dblRot = dblRot - 90 : Quadrant = 2
            llunq = 180
        End If

        ' Quadrant 4
        If DeltaX > 0 And DeltaY <= 0 Then
            'Rotation +67,5
            Quadrant = 4
            ' For example, DeltaX 4 and DeltaY -4 give fuzz 4 and Atan(1) = 45 degrees plus the
            ' block rotation.
            fuzz = DeltaY * -1
            llEndH = DeltaX

            dblRot = ((Math.Atan(fuzz / llEndH)) + blocks(0).Rotation)
            dblRot = dblRot * 180 / Math.PI
            If dblRot > 360 Then dblRot = dblRot - 360
            If dblRot >= 270 Then dblRot = dblRot - 270 : Quadrant = 1
            If dblRot >= 180 Then dblRot = dblRot - 180 : Quadrant = 2
            If dblRot >= 90 Then dblRot = dblRot - 90 : Quadrant = 3
            Pick = 90

        End If

        ' Dreieck gets Aw, Winkel and the reduced angle. The result is kept in [Catch], and the
        ' offset below is read from Pt3.
        [Catch] = Dreieck(Aw, Winkel, dblRot)

        'Neue Loaction bestimmen



        If Quadrant = 1 Then ' alt 2
            ' P2 is P1 moved by Pt3, with the quadrant choosing signs and axis order like
            ' 90-degree turns. Q1 adds (Pt3(0), Pt3(1)), Q2 adds (Pt3(1), -Pt3(0)), Q3 adds
            ' (-Pt3(0), -Pt3(1)), and Q4 adds (-Pt3(1), Pt3(0)). With Quadrant 0 P2 is left
            ' unchanged.
            P2(0) = P1(0) + Pt3(0)
            P2(1) = P1(1) + Pt3(1)
        End If
        If Quadrant = 2 Then ' alt 3
            P2(0) = P1(0) + Pt3(1)
            P2(1) = P1(1) - Pt3(0)

        End If
        If Quadrant = 3 Then ' alt 4
            P2(0) = P1(0) - Pt3(0)
            P2(1) = P1(1) - Pt3(1)

        End If
        If Quadrant = 4 Then ' alt 1
            P2(0) = P1(0) - Pt3(1)
            P2(1) = P1(1) + Pt3(0)
        End If
        'Mutter2
        If Mutter2Block Is Nothing = False Then

            ' A present lower block replaces the computed end point. The checks run Mutter2,
            ' Mutter1, Scheibe4, Scheibe3, so the last present block in that order wins.
            P2(0) = Mutter2Block.InsertionPoint(0)
            P2(1) = Mutter2Block.InsertionPoint(1)
        End If

        'Mutter1
        If Mutter1Block Is Nothing = False Then
            P2(0) = Mutter1Block.InsertionPoint(0)
            P2(1) = Mutter1Block.InsertionPoint(1)
        End If
        'Scheibe 4
        If Scheibe4Block Is Nothing = False Then
            P2(0) = Scheibe4Block.InsertionPoint(0)
            P2(1) = Scheibe4Block.InsertionPoint(1)
        End If
        'Scheibe 3
        If Scheibe3Block Is Nothing = False Then
            P2(0) = Scheibe3Block.InsertionPoint(0)
            P2(1) = Scheibe3Block.InsertionPoint(1)
        End If

        'Schraubenlänge
        If P2(0) = 0 Then
            'Die Schraube wurde als Nippel gezeichnet.
            Klemmlänge.Text = SClengh()
        Else

            ' Only an exact zero in P2's first coordinate selects SClengh. Otherwise the clamp
            ' length is Abstand of the start and end points.
            Klemmlänge.Text = Abstand(P1, P2)

        End If
        Runedit = am

        ' The same SClengh result is shown again with an "L=" prefix in Laenge.
        strlänge = SClengh()

        ' Weiss is an OLE color value and is converted before it is assigned.
        nenncombo.BackColor = ColorTranslator.FromOle(Weiss)
        Laenge.Text = "L=" & strlänge
        Laenge.Visible = True
        Katalog.Visible = True
        Show()
        TestN()


errhand:
' errhand is reached both after an error and after normal completion.
Select Case Err.Number
            ' This error number is the case shown to the user as "no object selected".
            Case -2147352567
                MsgBox("Sie haben kein Objekt ausgewählt!", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner)
            ' Error 380 is cleared silently after turning off the highlight, without a message.
            Case 380
                If ssList IsNot Nothing Then ssList.Highlight(False)
                Err.Clear()

            ' Every other positive error, including a missing slot 0 or a Nr outside 0 to 6, is
            ' reported as a block that is not a screw or is damaged.
            Case Is > 0
                MsgBox("Das gewählte Objekt ist keine Schraube oder beschädigt!", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner)
                If ssList IsNot Nothing Then ssList.Highlight(False)

            ' Negative error numbers are shown with their number and description.
            Case Is < 0
                MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txScrewdesigner)
                If ssList IsNot Nothing Then ssList.Highlight(False)
        End Select

        ' Runs on every path through errhand, so the picked objects never stay highlighted once
        ' errhand has run.
        If ssList IsNot Nothing Then ssList.Highlight(False)


    End Sub

    ''' <summary>
    ''' Escapes text for a DataTable Like filter inside single quotes. Each character is copied,
    ''' except the special ones handled below.
    ''' </summary>
    Private Shared Function LikeText(ByVal s As String) As String
        Dim sb As New System.Text.StringBuilder()
        For Each c As Char In s
            Select Case c
                ' Brackets and the * and % wildcards are wrapped in brackets so they match
                ' literally, for example "M10*40" becomes "M10[*]40".
                Case "["c, "]"c, "*"c, "%"c
                    sb.Append("[").Append(c).Append("]")
                ' A single quote is doubled so it does not end the quoted literal, for example
                ' "O'Ring" becomes "O''Ring".
                Case "'"c
                    sb.Append("''")
                Case Else
                    sb.Append(c)
            End Select
        Next
        Return sb.ToString()
    End Function

End Class
