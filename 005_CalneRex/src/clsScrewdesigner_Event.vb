' Lets the user pick a bolt assembly of block references in the ZwCAD drawing and loads it back
' into this designer control for editing. SCEdit recreates the "Schraube" selection set and sorts
' the picked blocks into seven slots by their NR attribute. For each filled slot it copies the
' block's attributes into that slot's text, material, surface and size controls, and fills its
' material list from active rows of the Hira table, using a pattern escaped by LikeText. It then
' takes a start point from slot 0, 1 or 2 and an end point from slots 3 to 6, or from an offset
' built from the bolt's stored axis points, and shows Abstand of the two in Klemmlänge. Every
' runtime error jumps to label ZA, which also runs when the method finishes normally, and the
' selection is unhighlighted there.
Imports System.Convert
Imports ZwSoft
Imports ZwSoft.ZwCAD
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.Colors
Imports System.Runtime.InteropServices
Imports ZWApp = ZwSoft.ZwCAD.ApplicationServices.Application

Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

    Public Sub SCEdit()

        ' Indexes into the attribute array returned by GetAttributes, so every picked block must
        ' carry its attributes in this fixed order. A block with too few attributes raises an
        ' index error that ends at ZA. Positions 10 to 13, read by number further down, hold the
        ' bolt's two axis points.
        Const XECKE As Short = 0
        Const XNPRUEF As Short = 15
        Const XNENN As Short = 3
        Const XMATERIAL As Short = 5
        Const XUEBERST As Short = 14
        Const XNBEZ As Short = 8
        Const XOBERFLACHE As Short = 6

        Dim ss As Object = Nothing
        Dim SSet As ZWCAD.ZcadSelectionSet
        Dim iSet As Object
        Dim w1, w2 As Object
        Dim i2 As Short
        Dim total As Short
        Dim nt As Object = Nothing
        Dim zt As Object
        Dim n1, n2 As Object
        Dim oj1 As Object
        Dim row As DataRow()

        Dim Xb, Yb As Double
        Dim Xh, Yh As Double
        Dim alpha As Double
        Dim block1 As ZWCAD.ZcadBlockReference
        Dim alpha1 As Double
        Dim SB1block(6) As ZWCAD.ZcadBlockReference
        Dim attr As Object = Nothing
        Dim Attn As Object
        Dim nr As Short
        Dim dreh1 As Short
        Dim alpha3, dx, dy, dy1, as1, o1, dyx As Double
        Dim Pointz As Object
        Dim a1, a2 As String
        Dim dreh0Pt As Object = Nothing
        Dim erfolg As Boolean

        ' Both flags are set before anything else. RunEdit is given another value near the end of
        ' a run that completes.
        RunEdit = True
        PSG = True

        ' From here on any runtime error skips the remaining lines and continues at ZA, where
        ' Err.Number selects the message.
        On Error GoTo ZA

        ' The loop is left through Exit Do once at least one object is picked, or through Exit Sub
        ' when nothing is picked, so its body runs once.
        Do     ' Schleife nur bis Objekt gueltig ist

            'Schliessen alle offene Selektions
            AutoCADini()
            ' A set named Schraube may remain from an earlier call, and Add needs the name to be
            ' free. After the delete, iSet is pushed to total so the For ends instead of indexing
            ' the shrunken collection.
            total = AcDoc.SelectionSets.Count()
            If AcDoc.SelectionSets.Count > 0 Then
                For iSet = 0 To total - 1
                    If AcDoc.SelectionSets.Item(iSet).Name = "Schraube" Then
                        AcDoc.SelectionSets.Item("Schraube").Delete()
                        iSet = total
                    End If
                Next
            End If

            'Auswahl f. Bearbeitung
            AcadActivate()
            SSet = AcDoc.SelectionSets.Add("Schraube")

            'Konstruktion auswählen
            SSet.SelectOnScreen()

            ' Bis Abbruch
            SSet.Highlight(True)
            ' An empty pick returns here, before ZA, so no message is shown and no control is
            ' changed.
            If (SSet.Count < 1) Then Exit Sub
            Cursor.Current = Cursors.WaitCursor
            System.Windows.Forms.Application.DoEvents()
            If Not (SSet.Count < 1) Then Exit Do
            AcDoc.SelectionSets.Item("Schraube").Delete()

        Loop

        ' Initialisieren
        Err.Clear()

        'suche alle blocks und füllen sie in Arrays
        For i2 = 0 To SSet.Count - 1  'Die Select Addresse aller Blocks linie&kreis
            ' Every picked block is stored in the slot given by its "Nr" attribute. Slot 0 is the
            ' bolt, 1 and 2 give the start point and 3 to 6 the end point. A Nr outside 0..6, or
            ' one that is not numeric, raises an error and reaches the message at ZA. A block
            ' without Nr is left out. With a duplicate Nr the later block wins.
            block1 = SSet.Item(i2)
            attr = block1.GetAttributes
            ' -1 means no NR attribute was found on this block. If several attributes carry the
            ' tag, the last one sets nr.
            nr = -1
            For Attn = 0 To UBound(attr)
                If attr(Attn).TagString = "NR" Then nr = attr(Attn).TextString
            Next
            If nr >= 0 Then SB1block(nr) = block1
        Next

        Cursor.Current = Cursors.Default
        Check_kopf.Visible = True

        'Bedingungen bei der Inserblock option
        SchraubeBlock = SB1block(0)
        If SB1block(0) IsNot Nothing Then

            System.Windows.Forms.Application.DoEvents()
            PSG = True
            attr = SB1block(0).GetAttributes()

            'Abfrage BlockWerte
            Check1.CheckState = CShort(attr(XNPRUEF).TextString)
            ' AllLoaded2 is held False while controls are filled from attributes and set True
            ' again afterwards. The same bracket recurs for every slot below.
            AllLoaded2 = False
            a1 = attr(XECKE).TextString
            ' Nummer comes from the last five characters of the XECKE text, cut after the first
            ' underscore among them if there is one. For a text ending in "AB_12", the part after
            ' "_" is "12", so Nummer is 12. A text shorter than five characters gives Mid a start
            ' below 1, which raises an error.
            a2 = Mid(a1, Len(attr(XECKE).TextString) - 4)
            a2 = Mid(a2, InStr(1, a2, "_", CompareMethod.Binary) + 1)
            Nummer = CShort(CDbl(a2))
            Text_Kopf.Text = attr(XNBEZ).TextString
            Text_Kopf.Visible = True
            MaterialKopf.Text = attr(XMATERIAL).TextString
            MaterialKopf.Visible = True
            oberflkopf.Visible = True
            nenncombo.Text = attr(XNENN).TextString
            nenncombo.Visible = True
            Ueberstand.Text = attr(XUEBERST).TextString

            'Wert Sb muss die Attribute Wert Bekommen
            oberflkopf.Text = Oberflaeche(attr(XOBERFLACHE).TextString, attr(XMATERIAL).TextString)

            AllLoaded2 = True

            ' Axis points of the bolt, converted from attribute text to Double. They are used only
            ' for the direction calculation further down.
            Xb = attr(10).TextString
            Yb = attr(11).TextString
            Xh = attr(12).TextString
            Yh = attr(13).TextString
            ListViewFill()

            ' Single quotes are doubled so the name stays inside the string literal of the
            ' DataTable.Select filter, and brackets, * and % are bracketed so they match as
            ' themselves. The stars match the name anywhere in textl.
            w1 = "*" & LikeText(attr(XNBEZ).TextString) & "*"
            w2 = "textl Like '" & w1 & "'"

            w2 = w2 & " and aktiv=true"
            ' Select returns the matching rows as an array. With no match the loop below adds
            ' nothing to the list.
            row = CurrentDB.Tables("Hira").Select(w2)

            ' Each material is the text after the first comma, skipping the comma and the
            ' character after it, up to just before the next comma. For "M8, 8.8, verzinkt": n1 =
            ' 3, n2 = 8, zt = 3, and Mid from position 5 gives "8.8". Without a second comma, up
            ' to 10 characters are taken. Without any comma, n1 is 0 and the cut starts at the
            ' second character.
            For i1 As Integer = 0 To row.Count - 1
                oj1 = row(i1)("textl")
                n1 = InStr(1, oj1, ",")
                n2 = InStr(n1 + 1, oj1, ",")
                If n2 > 0 Then
                    zt = (n2 - n1) - 2
                Else
                    zt = 10
                End If
                oj1 = Mid(oj1, (n1 + 2), zt)
                ' A numeric grade such as "8.8" (Val above 0) becomes "Stahl 8.8". Textual
                ' materials, where Val gives 0, stay as they are.
                If Val(oj1) > 0 Then oj1 = "Stahl " & oj1
                ' nt collects every material already seen, each enclosed in separators, so a new
                ' entry is skipped only when it equals an earlier one.
                If InStr(1, nt, vbNullChar & oj1 & vbNullChar) < 1 Then MaterialKopf.Items.Add(oj1)
                nt = nt & vbNullChar & oj1 & vbNullChar
            Next i1

            ' These calls run only after the material list and the attribute texts are in place,
            ' and before Check_kopf is checked.
            MaterialKopfN(True)
            oberflkopfN(True)
            nenncomboN()
            AllLoaded2 = False
            Check_kopf.CheckState = CheckState.Checked
            AllLoaded2 = True
        End If

        'Schaftdurchmesser Einleisen
        nt = ""

        'Bedingungen bei der Inserblock option
        If SB1block(1) IsNot Nothing Then
            System.Windows.Forms.Application.DoEvents()
            attr = SB1block(1).GetAttributes()
            AllLoaded2 = False
            Text_S_o1.Text = attr(XNBEZ).TextString
            Text_S_o1.Visible = True

            'Wert Sb muss die Attribute Wert Bekommen
            Material_S_o1.Text = Material_korrektur(attr(XMATERIAL).TextString)
            Material_S_o1.Visible = True
            AllLoaded2 = True
            Scheibe1Block = SB1block(1)

            w1 = "*" & LikeText(attr(XNBEZ).TextString) & "*"
            w2 = "textl Like '" & w1 & "'"

            w2 = w2 & " and aktiv=true"
            row = CurrentDB.Tables("Hira").Select(w2)

            For i1 As Integer = 0 To row.Count - 1
                oj1 = row(i1)("textl")
                n1 = InStr(1, oj1, ",")
                n2 = InStr(n1 + 1, oj1, ",")
                If n2 > 0 Then
                    zt = (n2 - n1) - 2
                Else
                    zt = 10
                End If
                oj1 = Mid(oj1, (n1 + 2), zt)
                If InStr(1, nt, vbNullChar & oj1 & vbNullChar) < 1 Then Material_S_o1.Items.Add(oj1)
                nt = nt & vbNullChar & oj1 & vbNullChar
            Next i1
            Material_S_o1N()
            AllLoaded2 = False
            oberfl_S_o1.Text = Oberflaeche(attr(XOBERFLACHE).TextString, attr(XMATERIAL).TextString)
            oberfl_S_o1.Visible = True
            AllLoaded2 = True
            oberfl_S_o1N()
            AllLoaded2 = False
            nenncombo_S_o1.Text = attr(XNENN).TextString
            nenncombo_S_o1.Visible = True
            AllLoaded2 = True
            nenncombo_S_o1N()
            AllLoaded2 = False

            ' Check_S_o1
            Check_S_o1.Visible = True
            Check_S_o1.CheckState = CheckState.Checked

            AllLoaded2 = True
        End If

        'kopfauflage Einleisen
        nt = ""

        ' Same steps as slot 1, filling the _S_o2 controls and Scheibe2Block.
        If SB1block(2) IsNot Nothing Then
            System.Windows.Forms.Application.DoEvents()
            attr = SB1block(2).GetAttributes()
            AllLoaded2 = False
            Text_S_o2.Text = attr(XNBEZ).TextString
            Text_S_o2.Visible = True

            'Wert Sb muss die Attribute Wert Bekommen
            Material_S_o2.Text = Material_korrektur(attr(XMATERIAL).TextString)
            Material_S_o2.Visible = True
            AllLoaded2 = True
            Scheibe2Block = SB1block(2)

            w1 = "*" & LikeText(attr(XNBEZ).TextString) & "*"
            w2 = "textl Like '" & w1 & "'"

            w2 = w2 & " and aktiv=true"
            row = CurrentDB.Tables("Hira").Select(w2)

            For i1 As Integer = 0 To row.Count - 1
                oj1 = row(i1)("textl")
                n1 = InStr(1, oj1, ",")
                n2 = InStr(n1 + 1, oj1, ",")
                If n2 > 0 Then
                    zt = (n2 - n1) - 2
                Else
                    zt = 10
                End If
                oj1 = Mid(oj1, (n1 + 2), zt)
                If InStr(1, nt, vbNullChar & oj1 & vbNullChar) < 1 Then Material_S_o2.Items.Add(oj1)
                nt = nt & vbNullChar & oj1 & vbNullChar
            Next i1
            Material_S_o2N()
            AllLoaded2 = False
            oberfl_S_o2.Text = Oberflaeche(attr(XOBERFLACHE).TextString, attr(XMATERIAL).TextString)
            oberfl_S_o2.Visible = True
            AllLoaded2 = True
            oberfl_S_o2N()
            AllLoaded2 = False
            nenncombo_S_o2.Text = attr(XNENN).TextString
            nenncombo_S_o2.Visible = True
            AllLoaded2 = True
            nenncombo_S_o2N()
            AllLoaded2 = False

            Check_S_o2.Visible = True
            Check_S_o2.CheckState = CheckState.Checked

            AllLoaded2 = True

        End If

        'unterlegscheibe Einleisen
        nt = ""

        ' Same steps as slot 1, filling the _S_u1 controls and Scheibe3Block.
        If SB1block(3) IsNot Nothing Then
            System.Windows.Forms.Application.DoEvents()
            attr = SB1block(3).GetAttributes()
            AllLoaded2 = False
            Text_S_u1.Text = attr(XNBEZ).TextString
            Text_S_u1.Visible = True

            'Wert Sb muss die Attribute Wert Bekommen
            Material_S_u1.Text = Material_korrektur(attr(XMATERIAL).TextString)
            Material_S_u1.Visible = True
            AllLoaded2 = True
            Scheibe3Block = SB1block(3)

            w1 = "*" & LikeText(attr(XNBEZ).TextString) & "*"
            w2 = " textl Like '" & w1 & "'"

            w2 = w2 & " and aktiv=true"
            row = CurrentDB.Tables("Hira").Select(w2)

            For i1 As Integer = 0 To row.Count - 1
                oj1 = row(i1)("textl")
                n1 = InStr(1, oj1, ",")
                n2 = InStr(n1 + 1, oj1, ",")
                If n2 > 0 Then
                    zt = (n2 - n1) - 2
                Else
                    zt = 10
                End If
                oj1 = Mid(oj1, (n1 + 2), zt)
                If InStr(1, nt, vbNullChar & oj1 & vbNullChar) < 1 Then Material_S_u1.Items.Add(oj1)
                nt = nt & vbNullChar & oj1 & vbNullChar
            Next i1
            Material_S_u1N()
            AllLoaded2 = False
            oberfl_S_u1.Text = Oberflaeche(attr(XOBERFLACHE).TextString, attr(XMATERIAL).TextString)
            oberfl_S_u1.Visible = True
            AllLoaded2 = True
            oberfl_S_u1N()
            AllLoaded2 = False
            nenncombo_S_u1.Text = attr(XNENN).TextString
            nenncombo_S_u1.Visible = True
            AllLoaded2 = True
            nenncombo_S_u1N()
            AllLoaded2 = False

            Check_S_u1.Visible = True
            Check_S_u1.CheckState = CheckState.Checked

            AllLoaded2 = True

        End If

        'scheibeauflage Einleisen
        nt = ""

        ' Same steps as slot 1, filling the _S_u2 controls and Scheibe4Block.
        If SB1block(4) IsNot Nothing Then
            System.Windows.Forms.Application.DoEvents()
            attr = SB1block(4).GetAttributes()
            AllLoaded2 = False
            Text_S_u2.Text = attr(XNBEZ).TextString
            Text_S_u2.Visible = True

            'Wert Sb muss die Attribute Wert Bekommen
            Material_S_u2.Text = Material_korrektur(attr(XMATERIAL).TextString)
            Material_S_u2.Visible = True
            AllLoaded2 = True
            Scheibe4Block = SB1block(4)

            w1 = "*" & LikeText(attr(XNBEZ).TextString) & "*"
            w2 = " textl Like '" & w1 & "'"

            w2 = w2 & " and aktiv=true"
            row = CurrentDB.Tables("Hira").Select(w2)

            For i1 As Integer = 0 To row.Count - 1
                oj1 = row(i1)("textl")
                n1 = InStr(1, oj1, ",")
                n2 = InStr(n1 + 1, oj1, ",")
                If n2 > 0 Then
                    zt = (n2 - n1) - 2
                Else
                    zt = 10
                End If
                oj1 = Mid(oj1, (n1 + 2), zt)
                If InStr(1, nt, vbNullChar & oj1 & vbNullChar) < 1 Then Material_S_u2.Items.Add(oj1)
                nt = nt & vbNullChar & oj1 & vbNullChar
            Next i1
            Material_S_u2N()
            AllLoaded2 = False
            oberfl_S_u2.Text = Oberflaeche(attr(XOBERFLACHE).TextString, attr(XMATERIAL).TextString)
            oberfl_S_u2.Visible = True
            AllLoaded2 = True
            oberfl_S_u2N()
            AllLoaded2 = False
            nenncombo_S_u2.Text = attr(XNENN).TextString
            nenncombo_S_u2.Visible = True
            AllLoaded2 = True
            nenncombo_S_u2N()
            AllLoaded2 = False

            Check_S_u2.Visible = True
            Check_S_u2.CheckState = CheckState.Checked

            AllLoaded2 = True
        End If

        'mutter Einleisen
        nt = ""

        ' Same steps for slot 5, with two differences in the material cut: the first separator
        ' searched is ", " (comma and space), and numeric grades get the "Stahl" prefix.
        If SB1block(5) IsNot Nothing Then
            System.Windows.Forms.Application.DoEvents()
            attr = SB1block(5).GetAttributes()
            AllLoaded2 = False
            Text_M_1.Text = attr(XNBEZ).TextString
            Text_M_1.Visible = True

            'Wert Sb muss die Attribute Wert Bekommen
            Material_M_1.Text = Material_korrektur(attr(XMATERIAL).TextString)
            Material_M_1.Visible = True
            AllLoaded2 = True
            Mutter1Block = SB1block(5)

            w1 = "*" & LikeText(attr(XNBEZ).TextString) & "*"
            w2 = " textl Like '" & w1 & "'"

            w2 = w2 & " and aktiv=true"
            row = CurrentDB.Tables("Hira").Select(w2)

            For i1 As Integer = 0 To row.Count - 1
                oj1 = row(i1)("textl")
                ' A comma without a following space is not taken as the first separator. If no ",
                ' " exists, n1 is 0 and n2 finds the first comma. For "M8,8": zt = 1, the material
                ' is "8", and it becomes "Stahl 8".
                n1 = InStr(1, oj1, ", ")
                n2 = InStr(n1 + 1, oj1, ",")
                If n2 > 0 Then
                    zt = (n2 - n1) - 2
                Else
                    zt = 10
                End If
                oj1 = Mid(oj1, (n1 + 2), zt)
                If Val(oj1) > 0 Then oj1 = "Stahl " & oj1
                If InStr(1, nt, vbNullChar & oj1 & vbNullChar) < 1 Then Material_M_1.Items.Add(oj1)
                nt = nt & vbNullChar & oj1 & vbNullChar
            Next i1
            Material_M_1N()
            AllLoaded2 = False
            oberfl_M_1.Text = Oberflaeche(attr(XOBERFLACHE).TextString, attr(XMATERIAL).TextString)
            oberfl_M_1.Visible = True
            AllLoaded2 = True
            oberfl_M_1N()
            AllLoaded2 = False
            nenncombo_M_1.Text = attr(XNENN).TextString
            nenncombo_M_1.Visible = True
            AllLoaded2 = True
            nenncombo_M_1N()
            AllLoaded2 = False
            Check_M_1.Visible = True
            Check_M_1.CheckState = CheckState.Checked
            AllLoaded2 = True
        End If

        'mutter2 Einleisen
        nt = ""
        ' Same steps as slot 5, filling the _M_2 controls and Mutter2Block.
        If SB1block(6) IsNot Nothing Then
            System.Windows.Forms.Application.DoEvents()
            attr = SB1block(6).GetAttributes()
            AllLoaded2 = False
            Text_M_2.Text = attr(XNBEZ).TextString
            Text_M_2.Visible = True
            Material_M_2.Text = Material_korrektur(attr(XMATERIAL).TextString)
            Material_M_2.Visible = True
            AllLoaded2 = True
            Mutter2Block = SB1block(6)

            w1 = "*" & LikeText(attr(XNBEZ).TextString) & "*"
            w2 = " textl Like '" & w1 & "'"

            w2 = w2 & " and aktiv=true"
            row = CurrentDB.Tables("Hira").Select(w2)

            For i1 As Integer = 0 To row.Count - 1
                oj1 = row(i1)("textl")
                n1 = InStr(1, oj1, ", ")
                n2 = InStr(n1 + 1, oj1, ",")
                If n2 > 0 Then
                    zt = (n2 - n1) - 2
                Else
                    zt = 10
                End If
                oj1 = Mid(oj1, (n1 + 2), zt)
                If Val(oj1) > 0 Then oj1 = "Stahl " & oj1
                If InStr(1, nt, vbNullChar & oj1 & vbNullChar) < 1 Then Material_M_2.Items.Add(oj1)
                nt = nt & vbNullChar & oj1 & vbNullChar
            Next i1
            Material_M_2N()
            AllLoaded2 = False
            oberfl_M_2.Text = Oberflaeche(attr(XOBERFLACHE).TextString, attr(XMATERIAL).TextString)
            oberfl_M_2.Visible = True
            AllLoaded2 = True
            oberfl_M_2N()
            AllLoaded2 = False
            nenncombo_M_2.Text = attr(XNENN).TextString
            nenncombo_M_2.Visible = True
            AllLoaded2 = True
            nenncombo_M_2N()
            AllLoaded2 = False
            Check_M_2.Visible = True
            Check_M_2.CheckState = CheckState.Checked
            AllLoaded2 = True
        End If

        'Auslesen von position und Laenge und Klemmpunkte Schraube

        'Schraube Position X und Y und z
        P1(0) = SchraubeBlock.InsertionPoint(0)
        P1(1) = SchraubeBlock.InsertionPoint(1)
        P1(2) = 0.0

        'Abfrage Unterlegscheibe liegt
        If Scheibe2Block IsNot Nothing Then
            P1(0) = Scheibe2Block.InsertionPoint(0)
            P1(1) = Scheibe2Block.InsertionPoint(1)
        End If

        'Abfrage unterlegscheibe liegt oder nicht
        If Scheibe1Block IsNot Nothing Then
            P1(0) = Scheibe1Block.InsertionPoint(0)
            P1(1) = Scheibe1Block.InsertionPoint(1)
        End If

        'Bestimmund Winkel und Richtung Schraube
        Dim P1schaft(2) As Double
        Dim P2Kopf(2) As Double
        Dim P3(2) As Double
        alpha = 0

        'Schraube erste punkt
        P1schaft(0) = Xb
        P1schaft(1) = Yb
        P1schaft(2) = 0.0

        'Schraube zweite punkt
        P2Kopf(0) = Xh
        P2Kopf(1) = Yh
        P2Kopf(2) = 0.0

        ' Direction of the bolt axis from the point in attributes 10/11 to the point in attributes
        ' 12/13.
        dx = P2Kopf(0) - P1schaft(0)
        dy = P2Kopf(1) - P1schaft(1)
        as1 = Abstand(P1schaft, P2Kopf)
        P2(2) = 0
        'Bedingung Stelung der Zylinderschraube bestimmen und winkel errechnen
        If dx > 0 And dy >= 0 Then 'schraube liegt oben  Right
            dreh1 = 1
            o1 = dx
            dy1 = dy

            'Winkel drehung der schraube errechnen
            dyx = Math.Atan(dy1 / o1)
            alpha3 = (dyx + SB1block(0).Rotation) * 180 / Math.PI

            ' For a block rotation under 360°, at most one of the three steps below fires, because
            ' each subtraction leaves alpha3 under 90. Each quarter turn removed moves dreh1 one
            ' step back, wrapping from 1 to 4. Example: dx = dy = 1 gives 45°; with a rotation of
            ' 90°, alpha3 = 135, the 90 step applies, and the result is alpha3 = 45, dreh1 = 4.
            If alpha3 >= 360 Then alpha3 = alpha3 - 360

            If alpha3 >= 270 Then
                alpha3 = alpha3 - 270
                dreh1 = 2
            End If
            If alpha3 >= 180 Then
                alpha3 = alpha3 - 180
                dreh1 = 3
            End If
            If alpha3 >= 90 Then
                alpha3 = alpha3 - 90
                dreh1 = 4
            End If

            'Winkel der kopfauflage anpassen
            alpha = 0
        End If
        ' Here the angle is taken against the vertical component (o1 / dy1 instead of dy1 / o1),
        ' and the base direction is 2.
        If dy < 0 And dx >= 0 Then 'schraube liegt unten Right

            'Winkel drehung der schraube errechnen
            dreh1 = 2
            dy1 = dy * -1
            o1 = dx
            dyx = Math.Atan(o1 / dy1)
            alpha3 = (dyx + SB1block(0).Rotation) * 180 / Math.PI

            If alpha3 > 360 Then alpha3 = alpha3 - 360
            If alpha3 >= 270 Then
                alpha3 = alpha3 - 270
                dreh1 = 3
            End If
            If alpha3 >= 180 Then
                alpha3 = alpha3 - 180
                dreh1 = 4
            End If
            If alpha3 >= 90 Then
                alpha3 = alpha3 - 90
                dreh1 = 1
            End If

            'Winkel der kopfauflage anpassen
            alpha = 270
        End If
        ' Both components are negated so the arctangent stays in the first quadrant. The base
        ' direction is 3.
        If dx < 0 And dy <= 0 Then 'schraube liegt Links unten
            dreh1 = 3

            'Winkel drehung der schraube errechnen
            o1 = dx * -1
            dy1 = dy * -1
            dyx = Math.Atan(dy1 / o1)
            alpha3 = (dyx + SB1block(0).Rotation) * 180 / Math.PI

            If alpha3 > 360 Then alpha3 = alpha3 - 360
            If alpha3 >= 270 Then
                alpha3 = alpha3 - 270
                dreh1 = 4
            End If
            If alpha3 >= 180 Then
                alpha3 = alpha3 - 180
                dreh1 = 1
            End If
            If alpha3 >= 90 Then
                alpha3 = alpha3 - 90
                dreh1 = 2
            End If

            'Winkel der kopfauflage anpassen
            alpha1 = 180
        End If

        ' As in the second case, the angle is taken against the vertical component. The base
        ' direction is 4.
        If dy > 0 And dx <= 0 Then 'schraube liegt Links oben
            dreh1 = 4
            o1 = dx * -1
            dy1 = dy
            dyx = Math.Atan(o1 / dy1)

            alpha3 = (dyx + SB1block(0).Rotation) * 180 / Math.PI

            If alpha3 > 360 Then alpha3 = alpha3 - 360
            If alpha3 >= 270 Then
                alpha3 = alpha3 - 270
                dreh1 = 1
            End If
            If alpha3 >= 180 Then
                alpha3 = alpha3 - 180
                dreh1 = 2
            End If
            If alpha3 >= 90 Then
                alpha3 = alpha3 - 90
                dreh1 = 3
            End If

            alpha = 90
        End If

        ' Dreieck is called even when no quadrant case ran. Pt3 is read after this call, and dreh1
        ' decides how Pt3 is turned before it is added to P1.
        erfolg = Dreieck(dreh0Pt, as1, alpha3)

        'schraube Ausschrichten Punkt ermiteln einleisen P1
        If dreh1 = 1 Then
            P2(0) = P1(0) + Pt3(0)
            P2(1) = P1(1) + Pt3(1)
        End If

        If dreh1 = 2 Then
            P2(0) = P1(0) + Pt3(1)
            P2(1) = P1(1) - Pt3(0)
        End If

        If dreh1 = 3 Then
            P2(0) = P1(0) - Pt3(0)
            P2(1) = P1(1) - Pt3(1)
        End If

        If dreh1 = 4 Then
            P2(0) = P1(0) - Pt3(1)
            P2(1) = P1(1) + Pt3(0)
        End If

        'Abfrage Mutter2 liegt
        If Mutter2Block IsNot Nothing Then
            P2(0) = Mutter2Block.InsertionPoint(0)
            P2(1) = Mutter2Block.InsertionPoint(1)
        End If

        'Abfrage mutter1 liegt
        If Mutter1Block IsNot Nothing Then
            P2(0) = Mutter1Block.InsertionPoint(0)
            P2(1) = Mutter1Block.InsertionPoint(1)
        End If

        'Scheibe vier liegt
        If Scheibe4Block IsNot Nothing Then
            P2(0) = Scheibe4Block.InsertionPoint(0)
            P2(1) = Scheibe4Block.InsertionPoint(1)
        End If

        'Scheibe liegt
        If Scheibe3Block IsNot Nothing Then
            P2(0) = Scheibe3Block.InsertionPoint(0)
            P2(1) = Scheibe3Block.InsertionPoint(1)
        End If

        ' Without a direction and without an end block there is no end point, so the length from
        ' SClengh is shown instead.
        If dreh1 = 0 AndAlso Mutter2Block Is Nothing AndAlso Mutter1Block Is Nothing AndAlso Scheibe4Block Is Nothing AndAlso Scheibe3Block Is Nothing Then
            Klemmlänge.Text = SClengh()
        Else
            Klemmlänge.Text = Abstand(P1, P2)
        End If

        'Form einlisen
        RunEdit = ss
        ' ss is never assigned and is still Nothing on the line above, so RunEdit gets its type's
        ' default in place of the True set at the start. SClengh is evaluated again here for the
        ' "L=" label.
        Pointz = SClengh()

        nenncombo.BackColor = ColorTranslator.FromOle(Weiss)
        Laenge.Text = "L=" & Pointz
        Laenge.Visible = True
        Katalog.Visible = True
        ' The control is shown only after every slot's controls are filled. TestN runs last.
        Me.Show()

        TestN()

' Reached after a failure and also by falling through on normal completion. In the latter case
' Err.Number is 0, no Case matches, and only the final unhighlight runs.
ZA:
        Select Case Err.Number

            ' This negative code is listed before Case Is < 0, so it gets the "kein Objekt"
            ' message instead of the generic number-and-description one.
            Case -2147352567    'Ausserhalb vom Raster
                MsgBox("Sie haben kein Objekt ausgewählt!", vbCritical + vbSystemModal, txScrewdesigner)

            ' Code 380 only unhighlights and clears the error, without any message.
            Case 380
                If SSet IsNot Nothing Then SSet.Highlight(False)
                Err.Clear()

            Case Is > 0
                MsgBox("Das gewählte Objekt ist keine Schraube oder beschädigt!", vbCritical + vbSystemModal, txScrewdesigner)
                If SSet IsNot Nothing Then SSet.Highlight(False)

            Case Is < 0    ' Benutzerabbruch
                MsgBox(Err.Number & " " & Err.Description, vbCritical + vbSystemModal, txScrewdesigner)
                If SSet IsNot Nothing Then SSet.Highlight(False)

        End Select
        ' Runs on every path through ZA, including normal completion.
        If SSet IsNot Nothing Then SSet.Highlight(False)

    End Sub

    ''' <summary>
    ''' Returns s escaped for a quoted LIKE pattern in DataTable.Select. Each [, ], * and % is
    ''' wrapped as [c] so it matches itself, and each ' is doubled. For M8*40 it returns M8[*]40,
    ''' and for a'b it returns a''b. An empty input gives an empty result.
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
