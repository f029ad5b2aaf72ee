' Handles the section button of a BricsCAD user control. It asks for a section line of up to 21
' picked points and stores them as flat X, Y, Z arrays in two coordinate forms. From the first
' segment it derives direction flags, and from the view twist it derives an angle. When
' CheckBox2_S_Y_N is checked, it fence-selects along the line, asks for an insertion point, and
' gathers block references and their nested NAME attributes through ReadAttributes, then passes
' the collected rows to CreateSection. It always draws the line with SchnittLinieZeichnen and
' steps the two label texts. The temporary selection set is deleted in the Finally block.
Imports BricscadApp
Imports BricscadDb
Imports System.Runtime.InteropServices

Partial Public Class clsSection
    Inherits System.Windows.Forms.UserControl

    Private Sub ButtonSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSelect.Click
        Dim SS As BricscadApp.AcadSelectionSet

        ' GetObject with an empty path attaches to an already running BricscadApp.AcadApplication,
        ' so BricsCAD must be running before the button is used.
        Acad = GetObject(, "BricscadApp.AcadApplication")
        myDoc = Acad.ActiveDocument
        ' PICKSTYLE 0 turns off group selection while points and objects are picked; it is set
        ' back to 1 on a failed first pick and in the Finally block.
        myDoc.SetVariable("PICKSTYLE", 0)

        Dim BlkRef As BricscadDb.AcadBlockReference
        Dim BabBld As AcadEntity
        Dim PP() As Double = Nothing
        SS = Nothing
        BlkRef = Nothing

        ' Every shared result list and flag is reset here, so rows and settings from an earlier
        ' click cannot mix into this run.
        ObjDimList.Clear()
        ObjGlassList.Clear()
        ObjectList.Clear()
        Pa4.Clear()
        Pa5.Clear()
        Pa8.Clear()

        BlkIns = 0
        BlkIns2 = 0
        BKSWinkel = 1
        bwd = 1
        sect = False
        bksw = True

        myDoc = Acad.ActiveDocument
        AllBlk.Clear()
        AllValues.Clear()

        '************************************************************
        'Zuerst alle Bauteile holen

        Call AcadActivate()

        Try
            ' GetPoint throws when the user cancels, so that path restores PICKSTYLE and leaves
            ' before any list is filled.
            PP = myDoc.Utility.GetPoint(, txFirstPoint)
        Catch ex As Exception
            myDoc.SetVariable("PICKSTYLE", 1)
            Exit Sub
        End Try

        If PP Is Nothing Then

        Else
            ' P1 is the pick translated from world to UCS. PT goes through a UCS-to-UCS
            ' translation, which leaves its values unchanged. P1 feeds Pd and PT feeds Pd1.
            Dim P1() As Double = myDoc.Utility.TranslateCoordinates(PP, AcCoordinateSystem.acWorld, AcCoordinateSystem.acUCS, 0)
            PT = myDoc.Utility.TranslateCoordinates(PP, AcCoordinateSystem.acUCS, AcCoordinateSystem.acUCS, 0)
            SP1 = PT

            Dim Pd1(2) As Double

            'Zweiten Punkt ermitteln

            PT(0) = System.Math.Round(PT(0), 4)
            PT(1) = System.Math.Round(PT(1), 4)
            Pd1(0) = PT(0)
            Pd1(1) = PT(1)
            Pd1(2) = 0
            'Neue Punkte einfügen
            Pd1(2) = PT(2)

            Dim Pd(2) As Double
            P1(0) = System.Math.Round(P1(0), 4)
            P1(1) = System.Math.Round(P1(1), 4)

            ' Pd starts with the UCS form of the first point and a Z of 0.
            Pd(0) = P1(0)
            Pd(1) = P1(1)
            Pd(2) = 0

            'Neue Punkte einfügen
            Dim PT2() As Double
            Dim i As Integer

            Try
                i = 0
                ' Each pass appends one X, Y, 0 triple to both lists. A cancelled pick ends the
                ' loop. The twenty-first pass ends the loop as well.
                Do While Not PP Is Nothing
                    Dim Punkte As Integer, Punkte2 As Integer
                    i = i + 1
                    If i > 20 Then
                        Exit Do
                    End If
                    Try

                        ' Passing P1 as base point draws the rubber band from the previous point;
                        ' P1 is replaced by PT2 on every pass.
                        SP2 = myDoc.Utility.GetPoint(P1, txSecondPoint)

                        PT2 = myDoc.Utility.TranslateCoordinates(SP2, AcCoordinateSystem.acWorld, AcCoordinateSystem.acUCS, 0)
                        SP2 = myDoc.Utility.TranslateCoordinates(SP2, AcCoordinateSystem.acUCS, AcCoordinateSystem.acUCS, 0)

                        ' Exit Sub inside the Try still runs the Finally block, so PICKSTYLE is
                        ' restored and the set deleted.
                        If SP2 Is Nothing Then
                            Exit Sub
                        End If
                        SP2(0) = System.Math.Round(SP2(0), 4)
                        SP2(1) = System.Math.Round(SP2(1), 4)

                        PT2(0) = System.Math.Round(PT2(0), 4)
                        PT2(1) = System.Math.Round(PT2(1), 4)

                        ' Punkte is the last index. Example: a length of 3 gives Punkte 2, ReDim
                        ' Preserve grows the array to index 5, and X, Y and 0 land in slots 3, 4
                        ' and 5.
                        Punkte = (Pd1.Length - 1)
                        ReDim Preserve Pd1(Punkte + 3)
                        'Neue Punkte einfügen
                        Pd1((Punkte) + 1) = SP2(0)
                        Pd1((Punkte) + 2) = SP2(1)
                        Pd1((Punkte) + 3) = 0

                        P1 = PT2

                        Punkte2 = (Pd.Length - 1)
                        ReDim Preserve Pd(Punkte2 + 3)
                        'Neue Punkte einfügen
                        Pd((Punkte2) + 1) = PT2(0)
                        Pd((Punkte2) + 2) = PT2(1)
                        Pd((Punkte2) + 3) = 0

                        P1 = PT2

                    Catch ex As Exception
                        PP = Nothing

                    End Try
                Loop
                Dim viewTwist As Object = Nothing

                ' The twist goes through RadToDeg, is taken from 360, rounded to four places and
                ' returned through DegToRad. Example: if RadToDeg yields 90, BKSWinkel becomes
                ' DegToRad(270).
                viewTwist = myDoc.GetVariable("viewtwist")
                Dim i2 As Double
                i2 = RadToDeg(viewTwist)

                BKSWinkel = i2
                BKSWinkel = 360 - i2

                BKSWinkel = System.Math.Round(BKSWinkel, 4)

                BKSWinkel = DegToRad(BKSWinkel)

                ' A length below 4 means only the first triple exists, because no second point was
                ' appended, so there is no line to work with.
                If Pd1.Length < 4 Then
                    Exit Sub
                End If

                Dim newX As String, newY As String
                Dim strX As String, strY As String, strZ As String
                Dim strX2 As String

                Dim dX1, dY1, dZ1, dX2, dY2 As Double

                Dim DiffX, DiffY As Double

                'Trennzeichen ermitteln
                Dim Separator As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

                ' Slots 0 and 1 are the first X and Y, and slots 3 and 4 the second X and Y, so
                ' dZ1 holds the second X and dX2 the second Y.
                strX = Pd1(0)
                strX = Replace(strX, ".", Separator)
                dX1 = Convert.ToDouble(strX)
                strY = Pd1(1)
                strY = Replace(strY, ".", Separator)
                dY1 = Convert.ToDouble(strY)

                strZ = Pd1(3)
                strZ = Replace(strZ, ".", Separator)
                dZ1 = Convert.ToDouble(strZ)

                strX2 = Pd1(4)
                strX2 = Replace(strX2, ".", Separator)
                dX2 = Convert.ToDouble(strX2)

                dX1 = System.Math.Round(dX1, 4)
                dY1 = System.Math.Round(dY1, 4)
                dZ1 = System.Math.Round(dZ1, 4)
                dX2 = System.Math.Round(dX2, 4)

                ' Only the first two points are rewritten. Both Z slots become 0, which replaces
                ' the Z taken from PT; later points stay as appended.
                Pd1(0) = dX1
                Pd1(1) = dY1
                Pd1(2) = 0
                Pd1(3) = dZ1
                Pd1(4) = dX2
                Pd1(5) = 0

                newX = Pd(0)
                newX = Replace(newX, ".", Separator)
                dX1 = Convert.ToDouble(newX)
                newY = Pd(1)
                newY = Replace(newY, ".", Separator)
                dY1 = Convert.ToDouble(newY)

                strX = Pd(3)
                strX = Replace(strX, ".", Separator)
                dX2 = Convert.ToDouble(strX)

                strX2 = Pd(4)
                strX2 = Replace(strX2, ".", Separator)
                dY2 = Convert.ToDouble(strX2)

                dX1 = System.Math.Round(dX1, 4)
                dY1 = System.Math.Round(dY1, 4)
                dX2 = System.Math.Round(dX2, 4)
                dY2 = System.Math.Round(dY2, 4)

                Pd(0) = dX1
                Pd(1) = dY1
                Pd(2) = 0
                Pd(3) = dX2
                Pd(4) = dY2
                Pd(5) = 0

                ' Example: first point (0, 0) and second point (10, 3) give DiffX 10, so vLnR is
                ' True. DiffY 3 makes vOnU False, and because 3 < 10, SL is True.
                DiffX = Pd1(3) - Pd1(0)

                If DiffX > 0 Then
                    vLnR = True
                Else
                    vLnR = False
                End If
                If DiffX < 0 Then
                    DiffX = DiffX * -1
                End If
                DiffY = Pd1(4) - Pd1(1)
                If DiffY > 0 Then
                    vOnU = False
                Else
                    vOnU = True
                End If
                If DiffY < 0 Then
                    DiffY = DiffY * -1
                End If
                If DiffY < DiffX Then
                    SL = True
                Else
                    SL = False
                End If

                Dim pex(2), Vektor(2) As Double

                ' The set name is built from the current time formatted as "yymmddHHmmss", so
                ' clicks in different seconds get different names.
                SS = myDoc.SelectionSets.Add("Sel" & Format(Now, "yymmddHHmmss"))

                'Verschnitt erzeugen
                If CheckBox2_S_Y_N.Checked = True Then
                    ' When the first X agrees in both arrays, the fence follows the picked values
                    ' in Pd1; otherwise it follows the UCS values in Pd, and bksw is cleared.
                    If Pd1(0) = Pd(0) Then
                        SS.SelectByPolygon(AcSelect.acSelectionSetFence, Pd1)
                    Else
                        SS.SelectByPolygon(AcSelect.acSelectionSetFence, Pd)
                        bksw = False

                    End If

                    Dim sWPoint() As Double, InsP2() As Double
                    Dim UCSp() As Double, myCol As ArrayList, ArCol2 As ArrayList, ArCol3 As ArrayList
                    Dim BlkCol As New ArrayList
                    ' Cancelling this pick throws to the outer Catch, which shows the message box;
                    ' Finally still runs.
                    sWPoint = myDoc.Utility.GetPoint(, txInsertPoint)

                    Dim seperator3 As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

                    Dim newZ As String, newZ2 As String
                    Dim dX, dY As Double
                    newZ = sWPoint(0)
                    newZ = Replace(newZ, ".", seperator3)
                    dX = Convert.ToDouble(newZ)
                    newZ2 = sWPoint(1)
                    newZ2 = Replace(newZ2, ".", seperator3)
                    dY = Convert.ToDouble(newZ2)

                    dX = System.Math.Round(dX, 4)
                    dY = System.Math.Round(dY, 4)

                    sWPoint(0) = dX
                    sWPoint(1) = dY
                    ' InsP2 gets the world-to-UCS form and UCSp the unchanged form; UCSp is what
                    ' CreateSection receives.
                    InsP2 = myDoc.Utility.TranslateCoordinates(sWPoint, AcCoordinateSystem.acWorld, AcCoordinateSystem.acUCS, 0)
                    UCSp = myDoc.Utility.TranslateCoordinates(sWPoint, AcCoordinateSystem.acUCS, AcCoordinateSystem.acUCS, 0)

                    UCSp(0) = System.Math.Round(UCSp(0), 4)
                    UCSp(1) = System.Math.Round(UCSp(1), 4)
                    InsP2(0) = System.Math.Round(InsP2(0), 4)
                    InsP2(1) = System.Math.Round(InsP2(1), 4)

                    myCol = New ArrayList
                    ArCol3 = New ArrayList
                    ArCol2 = New ArrayList

                    Dim UCSpo As String = ""

                    If Not BlkCol.Count = 0 Then
                        For j As Integer = 0 To BlkCol.Count - 1 Step 1
                            BabBld = BlkCol(j)
                            If BabBld.ObjectName = "AcDbBlockReference" Then
                                BlkRef = BabBld
                                Dim BlockTable As BricscadDb.AcadBlock
                                BlockTable = myDoc.Blocks.Item(BlkRef.Name)
                                If BlockTable Is Nothing Then
                                    Debug.Print("")

                                End If
                                BName = ""
                                For ii As Integer = 0 To BlockTable.Count - 1 Step 1
                                    Dim eneti As Object = BlockTable(ii)
                                    If eneti.ObjectName = "AcDbBlockReference" Or eneti.Objectname = "AcDbBlockInsert" Then
                                        ReadAttributes(eneti)

                                    End If
                                Next
                                AllBlk.Add(BlkRef)

                            End If

                        Next
                    Else
                        ' For each selected block reference, its definition is looked up by name.
                        ' Every nested block reference in the definition is passed to
                        ' ReadAttributes, and the outer reference is then added to AllBlk.
                        For j As Integer = 0 To SS.Count - 1 Step 1

                            BabBld = SS(j)
                            If BabBld.ObjectName = "AcDbBlockReference" Then
                                BlkRef = BabBld
                                Dim BlockTable As BricscadDb.AcadBlock
                                BlockTable = myDoc.Blocks.Item(BlkRef.Name)
                                If BlockTable Is Nothing Then
                                    Debug.Print("")

                                End If
                                ' Clearing BName first means a definition without a matching
                                ' nested block leaves it empty rather than keeping the previous
                                ' block's value.
                                BName = ""
                                For ii As Integer = 0 To BlockTable.Count - 1 Step 1
                                    Dim eneti As Object = BlockTable(ii)
                                    If eneti.ObjectName = "AcDbBlockReference" Or eneti.Objectname = "AcDbBlockInsert" Then
                                        ReadAttributes(eneti)
                                    End If
                                Next
                                AllBlk.Add(BlkRef)


                            End If

                        Next


                    End If

                    ' AllValues, emptied at the start, is read right after this call. Each entry
                    ' is indexed as a row: element 1 is a name, and elements 13 and 14 are numeric
                    ' text.
                    GetProperties(AllBlk)

                    Dim olis As Object = AllBlk
                    'Zuerst Profile gefunden?
                    For k As Integer = 0 To AllValues.Count - 1 Step 1
                        olis = AllValues(k)
                        myCol.Add(olis)
                        BName = olis(1).ToString
                        ' Only the first two characters decide the case. Example: a name starting
                        ' "PR" passes, and a one-character name yields just that character and
                        ' fails.
                        Dim ProfType As String = Mid(BName, 1, 2)
                        If ProfType = "PR" Or ProfType = "GE" Or ProfType = "BL" Or ProfType = "GL" Then
                            Dim Separator2 As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            Debug.Print("Found: " & BlkRef.Name)

                            Dim HNdl As String = BlkRef.Handle

                            If ProfType = "GL" Then
                                ObjGlassList.Add(ObjGlass)

                            End If
                            ' Elements 13 and 14 are normalized like the points, rounded, and
                            ' collected in ArCol2 and ArCol3 only for prefixed rows whose element
                            ' 14 is set.
                            If Not olis(14) Is Nothing Then

                                Dim tempZ As String, tempZ2 As String, dTmp1 As Double, dTmp2 As Double

                                tempZ = olis(13)
                                tempZ = Replace(tempZ, ".", Separator2)
                                dTmp1 = Convert.ToDouble(tempZ)
                                dTmp1 = System.Math.Round(dTmp1, 4)

                                tempZ2 = olis(14)
                                tempZ2 = Replace(tempZ2, ".", Separator2)
                                dTmp2 = Convert.ToDouble(tempZ2)
                                dTmp2 = System.Math.Round(dTmp2, 4)

                                ArCol2.Add(dTmp1)
                                ArCol3.Add(dTmp2)

                            End If


                        End If
                    Next

                    ArCol2.Sort()
                    ArCol3.Sort()

                    ' Both branches copy every row of myCol into ObjectList in order. SL only
                    ' chooses whether element 13 or element 14 is converted, and a value that
                    ' cannot be parsed throws to the outer Catch before CreateSection runs.
                    If SL = True Then

                        For m As Integer = 0 To myCol.Count - 1 Step 1
                            olis = myCol(m)

                            Dim dlaengei As Double
                            dlaengei = Convert.ToDouble(olis(13))
                            dlaengei = System.Math.Round(dlaengei, 4)

                            Dim dlaenge As Double

                            dlaenge = dlaengei
                            ObjectList.Add(olis)
                        Next
                    Else
                        For m As Integer = 0 To myCol.Count - 1 Step 1
                            olis = myCol(m)

                            Dim dlaengei As Double
                            dlaengei = Convert.ToDouble(olis(14))
                            dlaengei = System.Math.Round(dlaengei, 4)

                            Dim dlaenge As Double

                            dlaenge = dlaengei
                            ObjectList.Add(olis)

                        Next

                    End If

                    ' CreateSection runs only with at least one row; pex and Vektor are passed as
                    ' freshly declared three-element arrays of zeros.
                    If CheckBox2_S_Y_N.Checked = True Then
                        If ObjectList.Count > 0 Then
                            Call CreateSection(ObjectList, UCSp, pex, Vektor)

                        End If


                    End If

                End If
                ' This runs whether or not the checkbox is set, and receives every picked point,
                ' with the first two normalized as above.
                Call SchnittLinieZeichnen(Pd1)


                Dim Text1_1 As String = Me._Text1_1.Text
                Dim myText2_1 As String = Me._Text2_1.Text

                ' When the texts differ, the first becomes one AutoNumChar step from the second
                ' and the second a further step; when they match, both get the same single step
                ' and stay equal.
                If Not Text1_1 = myText2_1 Then
                    Dim t As String = AutoNumChar(myText2_1)
                    Me._Text1_1.Text = t
                    Me._Text2_1.Text = AutoNumChar(t)
                Else
                    Dim function1 As String = AutoNumChar(myText2_1)
                    Me._Text1_1.Text = function1
                    Me._Text2_1.Text = function1

                End If


            Catch ex As Exception
                ' SystemModal keeps the message in front of the CAD window; any failure after the
                ' second pick, including a cancelled insertion point, ends here.
                MsgBox("BtSelect: " & Err.Description, MsgBoxStyle.SystemModal)

            Finally
                ' Deleting the set removes the time-named selection set from the document's
                ' collection, so it does not build up across clicks.
                myDoc.SetVariable("PICKSTYLE", 1)
                If Not SS Is Nothing Then
                    SS.Delete()
                End If
            End Try

        End If
    End Sub
    ''' <summary>
    ''' This only reads blocks named TELVOVAN_DEF, TELVOVAN_DEF2 or TELVOVAN_DEF3, compared in upper
    ''' case. It writes the NAME attribute text into the field BName and swallows every exception.
    ''' </summary>
    Private Sub ReadAttributes(ByVal BLK2 As BricscadDb.AcadBlockReference)
        Dim enti As Object
        Dim BloName As String = ""
        Dim BName As String = ""

        Dim i As Integer = 0

        Try

            ' Upper-casing the name makes the comparison ignore case.
            BloName = BLK2.Name.ToUpper

            If BloName = "TELVOVAN_DEF" Or BloName = "TELVOVAN_DEF2" Or BloName = "TELVOVAN_DEF3" Then
                BName = BLK2.Name
                If BLK2.HasAttributes Then
                    enti = BLK2.GetAttributes
                    i = 0
                    ' The first pass only counts the attributes, and that count bounds the indexed
                    ' loop below.
                    For Each var In enti
                        If Err.Number = 13 Then
                            Err.Clear()
                            Exit Sub

                        End If
                        i = i + 1
                    Next
                    ' If several attributes carry the tag NAME, the last one read wins.
                    For j = 0 To i - 1

                        Debug.Print(enti(j).TagString & " = " & enti(j).TextString)
                        If enti(j).TagString = "NAME" Then
                            Me.BName = enti(j).TextString
                        End If
                    Next

                End If

            End If

        Catch ex As Exception

        End Try

    End Sub

End Class
