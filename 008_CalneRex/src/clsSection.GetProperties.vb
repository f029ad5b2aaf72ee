' GetProperties walks a selection of block references and, for each, searches its block definition
' for nested references named TELVOVAN_DEF, TELVOVAN_DEF2 or TELVOVAN_DEF3. From each match it
' builds a string array of the nested attribute texts, then the outer reference's rotation in
' degrees, X and Y scale and insertion X and Y, and adds that array to AllValues. Along the way it
' sets the shared fields bksw, BKSWinkel and ObjGlass. InsertBlockSection writes a drawing stored
' as bytes in a dataset to the temp folder, inserts it on a layer built from two parameters,
' deletes the file and appends the new reference to AcGrpSection.
Option Explicit On

Imports GcadVbaLib

Partial Public Class clsSection
    Inherits System.Windows.Forms.UserControl

    Public Function GetProperties(ABlk As Object) As String()

        Dim Objblk As Object
        Dim Element As Object
        Dim Element2 As Object
        Dim Attribs() As Object
        Dim Blkname As String
        Dim Def As String
        Dim EffName As String
        Dim IsDyn As String
        Dim varAtt(1) As String
        Dim varAtt2(1) As String
        Def = ""
        EffName = ""
        IsDyn = ""
        Blkname = ""

        myDoc = Acad.ActiveDocument
        ' bksw as the cut set it (False in a UCS other than world); each marked element starts
        ' from it.
        Dim bkswCut As Boolean = bksw
        Try
            Dim in_i As Integer = 0

            For in_i = 0 To ABlk.count - 1

                Element = ABlk(in_i)
                Dim MarkerFound As Boolean = False
                Blkname = Element.Name
                Objblk = myDoc.Blocks.Item(Blkname)
                If Element.HasAttributes Then
                    Attribs = Element.GetAttributes

                    ' ObjGlass receives the outer reference's own attribute texts, so after the
                    ' loop it holds those of the last element that had attributes.
                    ReDim varAtt2(Attribs.Length - 1)
                    Dim J As Integer = 0

                    For J = 0 To Attribs.Length - 1
                        varAtt2(J) = Attribs(J).TextString

                    Next J
                    ObjGlass = varAtt2
                End If

                For Each Element2 In Objblk

                    Dim kind As String = "AcDbBlockReference"

                    If Element2.ObjectName = kind Then
                        Def = Element2.Name.ToUpper
                        If Def = "TELVOVAN_DEF" Or Def = "TELVOVAN_DEF2" Or Def = "TELVOVAN_DEF3" Then
                            IsDyn = Element2.Name
                            ' Outside "acad" no effective name or dynamic flag is read, so the
                            ' plain name and the text of False are used instead.
                            If xCAD = "acad" Then
                                EffName = Element.EffectiveName
                                IsDyn = Element.IsDynamicBlock
                            Else
                                EffName = Element.Name                    ' wenn nicht nur den Originalname übernehmen
                                IsDyn = CStr(False)
                            End If

                            If Element2.HasAttributes Then
                                Attribs = Element2.GetAttributes

                                ' The five extra slots follow the attributes: angle, X scale, Y
                                ' scale, X and Y. With 3 attributes, slots 0 to 2 are texts, 3 is
                                ' the angle, 4 and 5 the scales, 6 and 7 the point.
                                ReDim varAtt(Attribs.Length - 1 + 5)
                                MarkerFound = True
                                Dim I As Integer = 0


                                For I = 0 To Attribs.Length - 1

                                    varAtt(I) = Attribs(I).TextString

                                Next I
                                Dim WinkelValue As Double = 0.0
                                Dim JetztDeinDezimalsepperator As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                                Dim number As String = Element.rotation
                                number = Replace(number, ".", JetztDeinDezimalsepperator)
                                WinkelValue = Convert.ToDouble(number)
                                Dim WinkelDegValue As Double = CDbl(RadToDeg(WinkelValue).ToString)
                                WinkelDegValue = Math.Round(WinkelDegValue, 2)
                                varAtt(I) = CStr(WinkelDegValue)
                                Dim Winkel1 As Double = CDbl(varAtt(I))
                                varAtt(I + 1) = Element.XScaleFactor.ToString
                                varAtt(I + 2) = Element.YScaleFactor.ToString

                                Dim InsPt As Double() = Element.InsertionPoint
                                bksw = bkswCut
                                If bksw = False Then ' nur bei neuem Element prüfen in welchem rechtem Winkel es liegen muss
                                    ' The stored text is compared as a number: within 5 degrees of
                                    ' 0, 90, 180, 270 or 360 the element counts as lying on a
                                    ' right angle, and bksw becomes True.
                                    If varAtt(I) >= 265 And varAtt(I) <= 275 Or varAtt(I) >= 355 And varAtt(I) <= 360 Or varAtt(I) >= 0 And varAtt(I) <= 5 Or varAtt(I) >= 85 And varAtt(I) <= 95 Or varAtt(I) >= 175 And varAtt(I) <= 185 Then
                                        bksw = True
                                    End If
                                End If
                                ' With bksw True the world insertion point is stored unrounded;
                                ' otherwise it is translated from world to UCS and rounded to 4
                                ' decimals.
                                If bksw = True Then
                                    varAtt(I + 3) = CStr(InsPt(0))
                                    varAtt(I + 4) = CStr(InsPt(1))
                                Else
                                    Dim point As Double() = CType(myDoc.Utility.TranslateCoordinates(InsPt, GcadVbaLib.GcCoordinateSystem.gcWorld, GcadVbaLib.GcCoordinateSystem.gcUCS, 0), Double())
                                    point(0) = Math.Round(point(0), 4)
                                    point(1) = Math.Round(point(1), 4)
                                    varAtt(I + 3) = CStr(point(0))
                                    varAtt(I + 4) = CStr(point(1))
                                End If

                                If bksw = True Then
                                    ' Near a right angle no extra UCS rotation is needed, so
                                    ' BKSWinkel is 0.
                                    If varAtt(I) >= 265 And varAtt(I) <= 275 Or varAtt(I) >= 355 And varAtt(I) <= 360 Or varAtt(I) >= 0 And varAtt(I) <= 5 Or varAtt(I) >= 85 And varAtt(I) <= 95 Or varAtt(I) >= 175 And varAtt(I) <= 185 Then
                                        BKSWinkel = 0.0
                                    Else
                                        BKSWinkel = CDbl(RadToDeg(BKSWinkel))
                                        BKSWinkel = 0.0
                                        ' Each band maps the angle to its offset from the next
                                        ' lower right angle, kept positive by adding 360. For
                                        ' example 60 degrees gives 360 - (90 - 60) = 330 degrees.
                                        ' Angles outside every band, such as 30, leave BKSWinkel
                                        ' at 0.
                                        If varAtt(I) >= 45 And varAtt(I) < 85 Or
                                                varAtt(I) > 95 And varAtt(I) < 135 Then
                                            BKSWinkel = 360 - (90 - Winkel1)
                                        ElseIf varAtt(I) >= 135 And varAtt(I) < 175 Or
                                                varAtt(I) > 185 And varAtt(I) < 225 Then
                                            BKSWinkel = 360 - (180 - Winkel1)
                                        ElseIf varAtt(I) >= 225 And varAtt(I) < 265 Or
                                                varAtt(I) > 275 And varAtt(I) < 315 Then
                                            BKSWinkel = 360 - (270 - Winkel1)
                                        End If
                                        ' BKSWinkel is stored in radians.
                                        BKSWinkel = CDbl(DegToRad(BKSWinkel))
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next

                ' Added once per selected element in which a marker was found.
                If MarkerFound Then AllValues.Add(varAtt)
            Next

        Catch ex As Exception
            Throw
        End Try
        ' Returns only the last array. An exception goes on to the caller, which shows it.
        Return varAtt
    End Function

    Private Sub InsertBlockSection(ByVal DrawingName As String, ByVal InsPt() As Double, ByVal Ang As Double, ByVal X As Integer, ByVal Y As Integer)
        Dim newBlock As GcadVbaLib.GcadBlockReference
        Dim Param1 As String = ""
        Dim param2 As String = ""
        Dim blkRefObj(0) As GcadVbaLib.GcadEntity

        Dim Rad As Double
        Dim strDrawingName As String
        Dim MatchingLayer As Boolean
        Try
            ' Tables(1), row 0, column 3 holds the drawing as bytes, and Tables(0), row 0 supplies
            ' its file name and Param1.
            Dim byeImage() As Byte = CType(m_dts_DrawingListDWGBMP.Tables(1).Rows(0).Item(3), Byte())
            strDrawingName = CStr(Environ("TEMP") & "\") & m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("NameOfDrawing")
            Using myFile As New System.IO.FileStream(strDrawingName, System.IO.FileMode.Create, System.IO.FileAccess.Write)
                ' All bytes are written, since GetUpperBound plus one is the array length.
                myFile.Write(byeImage, 0, byeImage.GetUpperBound(0) + 1)
                myFile.Close()
            End Using
            Param1 = CStr(m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Param1") & "")
            param2 = m_str_Parameters(0, 2)
            ' A Param1 shorter than two characters, empty included, falls back to "AL", giving a
            ' layer such as "AL_" followed by the parameter.
            If Param1.Length < 2 Then Param1 = "AL"
            Dim strLayer As String = Param1 & "_" & param2


            '**** Check ob Layer vorhanden, wenn Nein erzeugen ************************************************************************
            MatchingLayer = False
            Dim i As Integer
            ' The layer names are compared exactly, case included, and the layer is added only
            ' when none matches.
            For i = 0 To myDoc.Layers.Count - 1
                If myDoc.Layers(i).Name = strLayer Then MatchingLayer = True
            Next i

            If Not MatchingLayer Then
                myDoc.Layers.Add(strLayer)
            End If

            Rad = DegToRad(Ang)

            ' X and Y serve as the X and Y scale factors, Z stays 1, and Ang is given in degrees
            ' and passed in radians.
            newBlock = myDoc.ModelSpace.InsertBlock(InsPt, strDrawingName, X, Y, 1, Rad)

            newBlock.Layer = strLayer

            ' The temp copy is deleted once InsertBlock has read the definition into the document.
            If IO.File.Exists(strDrawingName) Then
                IO.File.Delete(strDrawingName)
            End If



            newBlock.Update()

            blkRefObj(0) = CType(newBlock, GcadVbaLib.GcadEntity)
            ' Adding the reference to AcGrpSection keeps inserted sections together in one group.
            AcGrpSection.AppendItems(blkRefObj)

            AcGrpSection.Update()
        Catch ex As Exception
            ' Unlike GetProperties, this method reports any failure in a system-modal box and does
            ' not pass it on, so the caller goes on after an error.
            MsgBox("InsertBlock: " & Err.Description, MsgBoxStyle.SystemModal)
        End Try
    End Sub

End Class
