' Handles a button click that lets the user pick a chain of points in the running ZWCAD document,
' runs a fence selection through them, and gathers the block references it crosses. For each such
' reference it walks the block definition and calls ReadAttributes on nested references, which
' sets the shared field BName. After GetProperties(AllBlk), it reads the rows in AllValues into
' ObjectList. When the checkbox is set, it passes ObjectList to CreateSection at a second picked
' insert point. In every case that gets past the point picking, it then draws the section line and
' updates the two label text boxes. Much of the state lives in class fields (AllBlk, AllValues,
' ObjectList, BKSWinkel, SL, vLnR, vOnU, bksw, PT, SP1, SP2), and the click resets that state
' first.
Imports ZWCAD.ZcCoordinateSystem
Imports ZWCAD.ZcSelect

Partial Public Class clsSection
    Inherits System.Windows.Forms.UserControl


    Private Sub ButtonSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSelect.Click

        ' GetObject with an empty path attaches to an already running instance by its ProgID and
        ' throws if none is running, before any state below has been reset.
        Acad = GetObject(, "ZWCAD+.Application")
        myDoc = Acad.ActiveDocument
        Dim ViewPointU() As Double
        Dim ViewPointL() As Double
        ' PICKSTYLE stays 0 while picking and selecting. It is set back to 1 on the cancel path of
        ' the first pick and in the Finally block further down.
        myDoc.SetVariable("PICKSTYLE", 0)

        Dim secsel As ZWCAD.ZcadSelectionSet = Nothing
        Dim CurEnt As ZWCAD.ZcadBlockReference = Nothing
        Dim ent As ZWCAD.ZcadEntity

        ' These fields are cleared on every click, so results from an earlier run never mix into
        ' this one. BKSWinkel, bwd, sect and bksw get their starting values here.
        ObjDimList.Clear()
        ObjGlassList.Clear()
        ObjectList.Clear()

        Pa4.Clear()
        Pa5.Clear()
        Pa8.Clear()
        BlkIns = 0
        BlkIns2 = 0
        BKSWinkel = 1.0
        bwd = 1
        sect = False
        bksw = True

        myDoc = Acad.ActiveDocument
        AllBlk.Clear()
        AllValues.Clear()

        basInit.AcadActivate()

        Dim ptUser As Double() = Nothing

        Try
            ' Cancelling the first pick throws. The outer Try has not started yet, so PICKSTYLE is
            ' restored here before leaving.
            ptUser = myDoc.Utility.GetPoint(, txFirstPoint)
        Catch ex As Exception
            myDoc.SetVariable("PICKSTYLE", 1)
            Return
        End Try

        If ptUser Is Nothing Then
        Else

            ' Two copies of each point are kept. ViewPointL gets the point translated UCS to UCS,
            ' which leaves it as returned. ViewPointU gets it translated from world to UCS. Only X
            ' and Y are rounded to 4 places.
            Dim ptUserTrans As Double() = myDoc.Utility.TranslateCoordinates(ptUser, zcWorld, zcUCS, 0)
            PT = myDoc.Utility.TranslateCoordinates(ptUser, zcUCS, zcUCS, 0)
            SP1 = PT
            ReDim ViewPointL(2)
            PT(0) = Math.Round(PT(0), 4)
            PT(1) = Math.Round(PT(1), 4)

            ViewPointL(0) = PT(0)
            ViewPointL(1) = PT(1)
            ViewPointL(2) = 0
            ' The first point keeps its picked Z here, but index 2 is reset to 0 in the
            ' normalising step further down.
            ViewPointL(2) = PT(2)

            ReDim ViewPointU(2)
            ptUserTrans(0) = Math.Round(ptUserTrans(0), 4)
            ptUserTrans(1) = Math.Round(ptUserTrans(1), 4)

            ViewPointU(0) = ptUserTrans(0)
            ViewPointU(1) = ptUserTrans(1)
            ViewPointU(2) = 0

            Try

                Dim zaehler As Integer = 0
                ' Each pass appends x, y, 0 for one more point. The loop ends when GetPoint throws
                ' (Enter or Esc), which clears ptUser, or after 20 passes.
                Do While Not ptUser Is Nothing
                    zaehler = zaehler + 1
                    If zaehler > 20 Then Exit Do
                    Try

                        ' Each further pick uses the previous point, in its world-to-UCS form, as
                        ' its base point.
                        SP2 = myDoc.Utility.GetPoint(ptUserTrans, txSecondPoint)
                        Dim ptUser2Trans As Double() = myDoc.Utility.TranslateCoordinates(SP2, zcWorld, zcUCS, 0)


                        SP2 = myDoc.Utility.TranslateCoordinates(SP2, zcUCS, zcUCS, 0)
                        ' Returning from inside the outer Try still runs its Finally block, so
                        ' PICKSTYLE is restored.
                        If SP2 Is Nothing Then Return 'Exit Sub
                        SP2(0) = Math.Round(SP2(0), 4)
                        SP2(1) = Math.Round(SP2(1), 4)

                        ptUser2Trans(0) = Math.Round(ptUser2Trans(0), 4)
                        ptUser2Trans(1) = Math.Round(ptUser2Trans(1), 4)

                        ' This appends three slots per point. With only the first point, Length is
                        ' 3 and lastIndexL is 2, so ReDim grows the array to 6 elements and fills
                        ' indexes 3, 4 and 5.
                        Dim lastIndexL As Integer = ViewPointL.Length - 1
                        ReDim Preserve ViewPointL(lastIndexL + 3)
                        ViewPointL(lastIndexL + 1) = SP2(0)
                        ViewPointL(lastIndexL + 2) = SP2(1)
                        ViewPointL(lastIndexL + 3) = 0

                        ptUserTrans = ptUser2Trans

                        Dim lastIndexU As Integer = ViewPointU.Length - 1
                        ReDim Preserve ViewPointU(lastIndexU + 3)
                        ViewPointU(lastIndexU + 1) = ptUser2Trans(0)
                        ViewPointU(lastIndexU + 2) = ptUser2Trans(1)
                        ViewPointU(lastIndexU + 3) = 0

                        ptUserTrans = ptUser2Trans


                    Catch ex As Exception
                        ptUser = Nothing

                    End Try

                Loop
                Dim obj2 As Object = Nothing
                obj2 = myDoc.GetVariable("viewtwist")

                ' The angle is 360 minus the view twist in degrees, rounded to 4 places and
                ' converted back with DegToRad. For example, a twist that RadToDeg gives as 90
                ' yields 270 before the conversion.
                Dim al32 As Double = Trigo.RadToDeg(obj2)
                BKSWinkel = al32
                BKSWinkel = 360.0 - al32
                BKSWinkel = Math.Round(BKSWinkel, 4)
                BKSWinkel = Trigo.DegToRad(BKSWinkel)


                ' At least two picked points (6 elements) are needed. A single pick leaves Length
                ' at 3 and ends the run here, through the Finally block.
                If ViewPointL.Length < 4 Then Return

                ' Each of the first two points is turned into text, any "." is replaced with the
                ' current culture's decimal separator, and the text is parsed back and rounded to
                ' 4 places. Index 3 holds the second point's X and index 4 its Y, whatever the
                ' variable names say.
                Dim sep As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator


                Dim txViewPointLX As String
                Dim dViewPOINTLX As Double
                txViewPointLX = ViewPointL(0)
                txViewPointLX = Replace(txViewPointLX, ".", sep)
                dViewPOINTLX = Convert.ToDouble(txViewPointLX)

                Dim txViewPointLY As String
                Dim dViewPOINTLY As Double
                txViewPointLY = ViewPointL(1)
                txViewPointLY = Replace(txViewPointLY, ".", sep)
                dViewPOINTLY = Convert.ToDouble(txViewPointLY)

                Dim txViewPointLZ As String
                Dim dViewPointLZ As Double
                txViewPointLZ = ViewPointL(3)
                txViewPointLZ = Replace(txViewPointLZ, ".", sep)
                dViewPointLZ = Convert.ToDouble(txViewPointLZ)


                Dim txViewPoint2Y As String
                Dim dViewPOINT2Y As Double
                txViewPoint2Y = ViewPointL(4)
                txViewPoint2Y = Replace(txViewPoint2Y, ".", sep)
                dViewPOINT2Y = Convert.ToDouble(txViewPoint2Y)

                dViewPOINTLX = Math.Round(dViewPOINTLX, 4)
                dViewPOINTLY = Math.Round(dViewPOINTLY, 4)
                dViewPointLZ = Math.Round(dViewPointLZ, 4)
                dViewPOINT2Y = Math.Round(dViewPOINT2Y, 4)

                ViewPointL(0) = dViewPOINTLX
                ViewPointL(1) = dViewPOINTLY
                ViewPointL(2) = 0
                ViewPointL(3) = dViewPointLZ
                ViewPointL(4) = dViewPOINT2Y
                ViewPointL(5) = 0



                ' The same text round trip is applied to the first two points of the world-to-UCS
                ' list.
                Dim txViewPointUX As String
                Dim dViewPOINTUX As Double
                txViewPointUX = ViewPointU(0)
                txViewPointUX = Replace(txViewPointUX, ".", sep)
                dViewPOINTUX = Convert.ToDouble(txViewPointUX)

                Dim txViewPointUY As String
                Dim dViewPOINTUY As Double
                txViewPointUY = ViewPointU(1)
                txViewPointUY = Replace(txViewPointUY, ".", sep)
                dViewPOINTUY = Convert.ToDouble(txViewPointUY)

                Dim txViewPointUZ As String
                Dim dViewPointUZ As Double
                txViewPointUZ = ViewPointU(3)
                txViewPointUZ = Replace(txViewPointUZ, ".", sep)
                dViewPointUZ = Convert.ToDouble(txViewPointUZ)


                Dim txSP2UY As String
                Dim dSP2UY As Double
                txSP2UY = ViewPointU(4)
                txSP2UY = Replace(txSP2UY, ".", sep)
                dSP2UY = Convert.ToDouble(txSP2UY)

                dViewPOINTUX = Math.Round(dViewPOINTUX, 4)
                dViewPOINTUY = Math.Round(dViewPOINTUY, 4)
                dViewPointUZ = Math.Round(dViewPointUZ, 4)
                dSP2UY = Math.Round(dSP2UY, 4)

                ViewPointU(0) = dViewPOINTUX
                ViewPointU(1) = dViewPOINTUY
                ViewPointU(2) = 0
                ViewPointU(3) = dViewPointUZ
                ViewPointU(4) = dSP2UY
                ViewPointU(5) = 0


                ' Only the first segment sets direction flags. dx = x2 - x1 and dy = y2 - y1. vLnR
                ' is True when dx > 0, vOnU is True when dy <= 0, and SL is True when |dy| < |dx|.
                ' For example, (0,0) to (10,3) gives vLnR True, vOnU False and SL True.
                Dim SP1X5 As Double = ViewPointL(3) - ViewPointL(0)

                If SP1X5 > 0 Then vLnR = True Else vLnR = False
                If SP1X5 < 0 Then SP1X5 = SP1X5 * (-1)
                Dim SP1Y5 As Double = ViewPointL(4) - ViewPointL(1)
                If SP1Y5 > 0 Then vOnU = False Else vOnU = True
                If SP1Y5 < 0 Then SP1Y5 = SP1Y5 * (-1)

                If SP1Y5 < SP1X5 Then SL = True Else SL = False

                ' Both arrays get three Double elements, all zero, and are only passed on to
                ' CreateSection.
                Dim ipoints(2), opoints(2) As Double
                ' The selection set is named from the current time and is deleted again in the
                ' Finally block.
                secsel = myDoc.SelectionSets.Add("Sel" & Strings.Format(Now, "yymmddHHmmss"))

                If CheckBox2_S_Y_N.Checked = True Then

                    'Auswahl von Elementen

                    If ViewPointL(0) = ViewPointU(0) Then

                        secsel.SelectByPolygon(zcSelectionSetFence, ViewPointL)
                    Else
                        secsel.SelectByPolygon(zcSelectionSetFence, ViewPointU)
                        bksw = False
                    End If

                    Dim TransPoint2 As Double()


                    Dim myList As ArrayList = New ArrayList

                    ' This pick has no Try of its own, so cancelling it reaches the outer Catch
                    ' and shows the message box.
                    Dim TransPoint3 As Double() = myDoc.Utility.GetPoint(, txInsertPoint)

                    Dim sep2 As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator


                    Dim txViewPointInsX As String
                    Dim dViewPOINTInsX As Double
                    txViewPointInsX = TransPoint3(0)
                    txViewPointInsX = Replace(txViewPointInsX, ".", sep2)
                    dViewPOINTInsX = Convert.ToDouble(txViewPointInsX)

                    Dim txViewPointInsY As String
                    Dim dViewPOINTInsY As Double
                    txViewPointInsY = TransPoint3(1)
                    txViewPointInsY = Replace(txViewPointInsY, ".", sep2)
                    dViewPOINTInsY = Convert.ToDouble(txViewPointInsY)


                    dViewPOINTInsX = Math.Round(dViewPOINTInsX, 4)
                    dViewPOINTInsY = Math.Round(dViewPOINTInsY, 4)


                    TransPoint3(0) = dViewPOINTInsX
                    TransPoint3(1) = dViewPOINTInsY


                    Dim TransPoint4 As Double()


                    ' TransPoint2 is the insert point translated from world to UCS. TransPoint4 is
                    ' translated UCS to UCS, and only TransPoint4 is passed to CreateSection.
                    TransPoint2 = myDoc.Utility.TranslateCoordinates(TransPoint3, zcWorld, zcUCS, 0)

                    TransPoint4 = myDoc.Utility.TranslateCoordinates(TransPoint3, zcUCS, zcUCS, 0)

                    TransPoint4(0) = Math.Round(TransPoint4(0), 4)
                    TransPoint4(1) = Math.Round(TransPoint4(1), 4)


                    TransPoint2(0) = Math.Round(TransPoint2(0), 4)
                    TransPoint2(1) = Math.Round(TransPoint2(1), 4)


                    Dim BlkValues As ArrayList = New ArrayList
                    Dim sortiert As ArrayList = New ArrayList
                    Dim Abstand As ArrayList = New ArrayList
                    Dim MyCADPath As String = ""
                    If myList.Count <> 0 Then

                        For XXX As Integer = 0 To myList.Count - 1
                            ent = myList(XXX)

                            If ent.ObjectName = "AcDbBlockReference" Then

                                CurEnt = ent

                                Dim myBlockColl As ZWCAD.ZcadBlock = myDoc.Blocks.Item(CurEnt.Name)
                                If myBlockColl Is Nothing Then
                                    Debug.Print("")
                                End If
                                BName = ""
                                For XX As Integer = 0 To myBlockColl.Count - 1
                                    Dim blockItem As Object = myBlockColl(XX)
                                    If blockItem.ObjectName = "AcDbBlockReference" Or blockItem.Objectname = "AcDbBlockInsert" Then
                                        ReadAttributes(CType(blockItem, ZWCAD.ZcadBlockReference))
                                    End If
                                Next


                                AllBlk.Add(CurEnt)

                            End If
                        Next XXX


                    Else

                        ' For each selected block reference, every nested reference inside its
                        ' definition goes through ReadAttributes. The outer reference itself is
                        ' added to AllBlk once.
                        For XXX As Integer = 0 To secsel.Count - 1
                            ent = secsel(XXX)

                            If ent.ObjectName = "AcDbBlockReference" Then


                                CurEnt = ent

                                Dim myBlockColl As ZWCAD.ZcadBlock = myDoc.Blocks.Item(CurEnt.Name)
                                If myBlockColl Is Nothing Then
                                    Debug.Print("")
                                End If

                                BName = ""

                                For XX As Integer = 0 To myBlockColl.Count - 1
                                    Dim blockItem As Object = myBlockColl(XX)
                                    If blockItem.ObjectName = "AcDbBlockReference" Or blockItem.Objectname = "AcDbBlockInsert" Then
                                        ReadAttributes(CType(blockItem, ZWCAD.ZcadBlockReference))
                                    End If
                                Next


                                AllBlk.Add(CurEnt)

                            End If

                        Next XXX

                    End If

                    ' AllValues, cleared at the start of the click, is read right after
                    ' GetProperties runs on the collected references. Each row is indexed as an
                    ' array: element 1 is its name, and elements 13 and 14 are numbers.
                    GetProperties(AllBlk)
                    Dim obj3 As Object = AllBlk
                    For i As Integer = 0 To AllValues.Count - 1

                        obj3 = AllValues(i)


                        BlkValues.Add(obj3)
                        BName = (obj3(1)).ToString
                        Dim sub1 As String = Mid(BName, 1, 2)
                        ' Only rows whose name begins with PR, GE, BL or GL put their elements 13
                        ' and 14 into sortiert and Abstand. Both values are parsed with the same
                        ' separator round trip, and a row adds to the lists only when element 14
                        ' is set.
                        If sub1 = "PR" Or sub1 = "GE" Or sub1 = "BL" Or sub1 = "GL" Then
                            Dim sep5 As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            Debug.Print("Found: " & CurEnt.Name)
                            Dim MyCADPath2 As String = CurEnt.Handle
                            If sub1 = "GL" Then ObjGlassList.Add(ObjGlass)


                            If obj3(14) Is Nothing = False Then
                                Dim sep13 As String = CStr(obj3(13))
                                sep13 = Replace(sep13, ".", sep5)
                                Dim y13 As Double = Convert.ToDouble(sep13)

                                y13 = Math.Round(y13, 4)

                                Dim sep14 As String = CStr(obj3(14))
                                sep14 = Replace(sep14, ".", sep5)
                                Dim y14 As Double = Convert.ToDouble(sep14)

                                y14 = Math.Round(y14, 4)
                                sortiert.Add(y13)
                                Abstand.Add(y14)

                            End If
                        End If
                    Next
                    sortiert.Sort()
                    Abstand.Sort()

                    ' Both branches copy every row of BlkValues into ObjectList in the same order.
                    ' SL only decides whether element 13 or element 14 is converted and rounded. A
                    ' value that cannot be converted throws into the outer Catch.
                    If SL = True Then
                        For n As Integer = 0 To BlkValues.Count - 1
                            obj3 = BlkValues(n)
                            Dim kz As Double
                            kz = Convert.ToDouble(obj3(13))
                            kz = Math.Round(kz, 4)

                            Dim kz2 As Double = kz


                            ObjectList.Add(obj3)
                        Next
                    Else
                        For n As Integer = 0 To BlkValues.Count - 1
                            obj3 = BlkValues(n)
                            Dim kz As Double
                            kz = Convert.ToDouble(obj3(14))
                            kz = Math.Round(kz, 4)

                            Dim kz2 As Double = kz

                            ObjectList.Add(obj3)
                        Next
                    End If

                    If CheckBox2_S_Y_N.Checked = True Then
                        If ObjectList.Count > 0 Then
                            ' CreateSection is reached only with at least one row in ObjectList,
                            ' and receives the insert point from the UCS-to-UCS translation.
                            CreateSection(ObjectList, TransPoint4, ipoints, opoints)
                        End If
                    End If

                End If
                ' The section line is drawn from the points as picked, even when the fence used
                ' the translated list or the checkbox is off.
                SchnittLinieZeichnen(ViewPointL)
                Dim ab As String = _Text1_1.Text
                Dim bd As String = _Text2_1.Text

                ' When the two boxes differ, the first gets AutoNumChar of the second and the
                ' second gets AutoNumChar of that result. When they match, both get the same
                ' AutoNumChar of the second.
                If ab <> bd Then
                    Dim cd As String = Common.AutoNumChar(bd)
                    _Text1_1.Text = cd
                    _Text2_1.Text = Common.AutoNumChar(cd)
                Else
                    Dim cd As String = Common.AutoNumChar(bd)
                    _Text1_1.Text = cd
                    _Text2_1.Text = cd
                End If

            Catch ex As Exception

                ' Any error after the first pick, including a cancelled insert pick, ends up here
                ' and is shown system-modal using the legacy Err description.
                MsgBox("BtSelect: " & Err.Description, MsgBoxStyle.SystemModal)
            Finally
                myDoc.SetVariable("PICKSTYLE", 1)
                If secsel Is Nothing Then
                Else
                    ' A selection set that was created is removed here, so the timestamp-named set
                    ' does not stay in the document's SelectionSets collection.
                    secsel.Delete()
                End If

            End Try
        End If


    End Sub

    ''' <summary>
    ''' Acts only on references named TELVOVAN_DEF, TELVOVAN_DEF2 or TELVOVAN_DEF3, in any case. It
    ''' sets the field BName from the NAME tag, and the last NAME tag wins. Any exception is
    ''' swallowed, which leaves BName unchanged.
    ''' </summary>
    Private Sub ReadAttributes(ByVal BLK2 As ZWCAD.ZcadBlockReference)
        Dim Att As Object
        Dim obj1 As Object

        Dim AttName As String = ""
        Dim BlkName As String = ""
        Dim z As Integer = 0


        Try
            AttName = BLK2.Name.ToUpper
            If AttName = "TELVOVAN_DEF" Or AttName = "TELVOVAN_DEF2" Or AttName = "TELVOVAN_DEF3" Then
                BlkName = BLK2.Name
                If BLK2.HasAttributes Then
                    Att = BLK2.GetAttributes
                    z = 0
                    ' The attributes are counted into z before they are read by index. If the
                    ' legacy Err object reports number 13 (type mismatch) during the count, it is
                    ' cleared and the sub exits without changing BName.
                    For Each obj1 In Att
                        If Err.Number = 13 Then 'smth. went wrong reading attributes
                            Err.Clear()
                            Exit Sub
                        End If
                        z += 1
                    Next
                    ' Every tag and value pair is printed to the debug output, whether or not its
                    ' tag is NAME.
                    For i As Integer = 0 To z - 1
                        Debug.Print(Att(i).TagString & " = " & Att(i).TextString)
                        If Att(i).TagString = "NAME" Then BName = Att(i).TextString
                    Next
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
