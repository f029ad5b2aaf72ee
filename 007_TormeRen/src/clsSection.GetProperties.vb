' Reads marker data out of selected block references and inserts a stored drawing as a block for a
' section. GetProperties walks each selected reference and reads that reference's own attributes
' into ObjGlass. It then looks inside the reference's block definition for nested TELVOVAN_DEF,
' TELVOVAN_DEF2 or TELVOVAN_DEF3 references, and turns each marker's attributes plus the outer
' reference's rotation, scales and insertion point into a string array for AllValues. It resets
' the shared bksw flag from its value on entry for every marker and may set BKSWinkel, so callers
' see both fields changed after it returns. InsertBlockSection writes drawing bytes from
' m_dts_DrawingListDWGBMP to a temp file, inserts that file as a block on a layer built from
' Param1 and m_str_Parameters(0, 2), and appends the new reference to the AcGrpSection group.
#Region "Imports"

Imports System.Math
Imports System.IO
Imports Microsoft.VisualBasic.ControlChars
Imports BricscadApp
Imports BricscadDb


#End Region

Partial Public Class clsSection
    Inherits System.Windows.Forms.UserControl


#Region "Properties"

#End Region

#Region "Functions"

    ''' <summary>
    ''' ABlk is indexed from 0 to count - 1, and every item is used late bound as a block reference
    ''' with Name, HasAttributes, rotation, scale and InsertionPoint members. The returned array is
    ''' the one built for the last marker read. When no marker is found, it is the initial
    ''' two-element array whose items are Nothing.
    ''' </summary>
    Public Function GetProperties(ByVal ABlk As Object) As String()
        Dim Obj As Object
        Dim varAttribArray() As Object
        Dim varObjArray() As Object
        Dim strBlkName, strObj, strNewLay, strParams(1), strVehParams(1), strBlkEffName, strStyle As String
        Dim d As Double
        Dim iArray As Integer

        strNewLay = ""
        strBlkName = ""
        strStyle = ""
        strBlkEffName = ""

        ' myDoc is a class field, and InsertBlockSection reads the same field without setting it.
        myDoc = Acad.ActiveDocument
        ' bksw as the cut set it (False in a UCS other than world); each marker starts from it.
        Dim bkswCut As Boolean = bksw

        Dim SymLay As Object
        Dim objVehPoly As Object
        Dim aryvar, aryvar2, varItem As Object
        Dim varitem2 As String
        Dim th, th2, i, ii, v, RegNumber As Integer
        Dim o, Veh, V2, rv, ACTList(), h() As Object

        Dim j As Integer = 0

        Try
            Dim k, l As Integer
            k = 0
            For k = 0 To ABlk.count - 1

                Obj = ABlk(k)
                Dim markerFound As Boolean = False
                strObj = (Obj.Name)
                ' This is the block definition of the selected reference, and its entities are
                ' searched below for nested markers.
                SymLay = myDoc.Blocks.Item(strObj)
                If Obj.HasAttributes Then
                    varAttribArray = Obj.GetAttributes
                    Dim uBound As Integer = varAttribArray.Length - 1
                    ' ReDim gives a fresh array sized to the attribute count, so ObjGlass holds
                    ' only the values of the last attributed reference. A reference without
                    ' attributes leaves ObjGlass as it was.
                    ReDim strParams(uBound)
                    Dim countdef As Integer = 0
                    For countdef = 0 To varAttribArray.Length - 1
                        strParams(countdef) = varAttribArray(countdef).TextString
                    Next
                    ObjGlass = strParams
                End If

                For Each varItem In SymLay
                    varitem2 = "AcDbBlockReference"
                    If varItem.ObjectName = varitem2 Then
                        o = varItem
                        ' Names are compared in upper case, so a marker matches whatever the case
                        ' of its name.
                        strNewLay = (o.Name).ToUpper

                        If strNewLay = "TELVOVAN_DEF" Or strNewLay = "TELVOVAN_DEF2" Or strNewLay = "TELVOVAN_DEF3" Then
                            strBlkName = o.Name
                            ' xCAD selects the host. For acad, the effective name and
                            ' dynamic-block flag come from the reference; otherwise its plain name
                            ' and the text False are used. Neither value is read again in this
                            ' method.
                            If xCAD = "acad" Then
                                strBlkEffName = Obj.EffectiveName
                                strBlkName = Obj.IsDynamicBlock
                            Else
                                strBlkEffName = Obj.Name
                                strBlkName = CStr(False)
                            End If


                            If o.HasAttributes Then

                                varObjArray = o.GetAttributes
                                Dim uBound As Integer = varObjArray.Length - 1
                                ' Five slots follow the attribute texts, and countPrevN3 ends
                                ' equal to the attribute count after the loop. With 3 attributes,
                                ' the texts sit at 0 to 2, the rotation in degrees at 3, the X and
                                ' Y scale at 4 and 5, and the insertion point X and Y at 6 and 7.
                                ReDim strVehParams(uBound + 5)
                                markerFound = True
                                Dim countPrevN3 As Integer = 0
                                For countPrevN3 = 0 To varObjArray.Length - 1
                                    strVehParams(countPrevN3) = varObjArray(countPrevN3).TextString
                                Next

                                Dim varVehwinkel As Double = 0
                                Dim PrevWink As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                                Dim strprev As String

                                strprev = Obj.rotation
                                strprev = Replace(strprev, ".", PrevWink)
                                varVehwinkel = Convert.ToDouble(strprev)

                                d = (RadToDeg(varVehwinkel)).ToString
                                ' The angle is rounded to two decimals, so 1.5708 rad gives about
                                ' 90, which falls in the 85 to 95 window below. The range checks
                                ' compare this stored text against numbers, converting it back to
                                ' Double under the current culture.
                                d = Math.Round(d, 2)
                                strVehParams(countPrevN3) = CStr(d)
                                ' bksw2 keeps the rounded angle as a number for the BKSWinkel
                                ' formulas.
                                Dim bksw2 As Double = strVehParams(countPrevN3)
                                strVehParams(countPrevN3 + 1) = (Obj.XScaleFactor).ToString
                                strVehParams(countPrevN3 + 2) = (Obj.YScaleFactor).ToString
                                Dim varSBInsPt() As Double = (Obj.InsertionPoint)

                                ' Insertion Point of Block Reference in World Coordinates
                                ' -------------------------------------------------------
                                bksw = bkswCut
                                If Not bksw Then
                                    ' bksw is set when this reference lies within 5 degrees of 0,
                                    ' 90, 180 or 270 (355 to 360 counts as near 0), and its marker
                                    ' keeps its insertion point in world coordinates. The next
                                    ' marker starts again from the cut's value.
                                    If (strVehParams(countPrevN3) >= 265 And strVehParams(countPrevN3) <= 275) _
                                       Or (strVehParams(countPrevN3) >= 355 And strVehParams(countPrevN3) <= 360) _
                                       Or (strVehParams(countPrevN3) >= 0 And strVehParams(countPrevN3) <= 5) _
                                       Or (strVehParams(countPrevN3) >= 85 And strVehParams(countPrevN3) <= 95) _
                                       Or (strVehParams(countPrevN3) >= 175 And strVehParams(countPrevN3) <= 185) _
                                       Then bksw = True
                                End If
                                If bksw Then
                                    strVehParams(countPrevN3 + 3) = CStr(varSBInsPt(0))
                                    strVehParams(countPrevN3 + 4) = CStr(varSBInsPt(1))
                                Else
                                    ' Otherwise the point is converted from world to the current
                                    ' UCS, with X and Y rounded to four decimals; the Z value is
                                    ' not stored.
                                    Dim varInsPtUCS() As Double = myDoc.Utility.TranslateCoordinates _
                                                                (varSBInsPt, _
                                                                BricscadDb.AcCoordinateSystem.acWorld, _
                                                                BricscadDb.AcCoordinateSystem.acUCS, _
                                                                False)
                                    varInsPtUCS(0) = Math.Round(varInsPtUCS(0), 4)
                                    varInsPtUCS(1) = Math.Round(varInsPtUCS(1), 4)
                                    strVehParams(countPrevN3 + 3) = CStr(varInsPtUCS(0))
                                    strVehParams(countPrevN3 + 4) = CStr(varInsPtUCS(1))

                                End If

                                ' BKSWinkel is only changed when bksw is True, either from the cut
                                ' or because the angle is near an axis. Otherwise it keeps its
                                ' previous value.
                                If bksw Then
                                    If (strVehParams(countPrevN3) >= 265 And strVehParams(countPrevN3) <= 275) _
                                        Or (strVehParams(countPrevN3) >= 355 And strVehParams(countPrevN3) <= 360) _
                                        Or (strVehParams(countPrevN3) >= 0 And strVehParams(countPrevN3) <= 5) _
                                        Or (strVehParams(countPrevN3) >= 85 And strVehParams(countPrevN3) <= 95) _
                                        Or (strVehParams(countPrevN3) >= 175 And strVehParams(countPrevN3) <= 185) Then
                                        ' Angles near an axis give no extra rotation.
                                        BKSWinkel = 0
                                    Else

                                        ' BKSWinkel is reset to 0 here, so angles between 5 and 45
                                        ' or between 315 and 355 degrees stay 0. Each other band
                                        ' adds the angle's offset from its axis to 360; for
                                        ' example, 60 degrees gives 360 - (90 - 60) = 330.
                                        BKSWinkel = RadToDeg(BKSWinkel)
                                        BKSWinkel = 0
                                        If (strVehParams(countPrevN3) >= 45 And strVehParams(countPrevN3) < 85) _
                                            Or (strVehParams(countPrevN3) > 95 And strVehParams(countPrevN3) < 135) Then
                                            BKSWinkel = 360 - (90 - bksw2)
                                        ElseIf (strVehParams(countPrevN3) >= 135 And strVehParams(countPrevN3) < 175) _
                                            Or (strVehParams(countPrevN3) > 185 And strVehParams(countPrevN3) < 225) Then
                                            BKSWinkel = 360 - (180 - bksw2)
                                        ElseIf (strVehParams(countPrevN3) >= 225 And strVehParams(countPrevN3) < 265) _
                                            Or (strVehParams(countPrevN3) > 275 And strVehParams(countPrevN3) < 315) Then
                                            BKSWinkel = 360 - (270 - bksw2)
                                        End If

                                        ' The degree result goes through DegToRad before it is
                                        ' left in the shared field.
                                        BKSWinkel = DegToRad(BKSWinkel)

                                    End If
                                End If
                            End If

                        End If
                    End If
                Next
                ' One entry is added per selected reference that has a marker with attributes.
                If markerFound Then AllValues.Add(strVehParams)
            Next
        Catch ex As Exception
            Throw
        End Try
        ' An error ends the loop and goes on to the caller, which shows it. The return value is
        ' the array of the last marker that was read.
        Return strVehParams

    End Function

    ''' <summary>
    ''' X and Y are passed to InsertBlock as the X and Y scale factors with a Z scale of 1, and Ang
    ''' is given in degrees. Errors are shown in a message box and are not passed on, unlike in
    ''' GetProperties.
    ''' </summary>
    Private Sub InsertBlockSection(ByVal DrawingName As String, _
                                   ByVal InsPt() As Double, _
                                   ByVal Ang As Double, _
                                   ByVal X As Integer, ByVal Y As Integer)

        Dim Winkel As Double
        Dim BlockReference As BricscadDb.AcadBlockReference
        Dim item(0) As BricscadDb.AcadEntity
        Dim GlProperty As String = ""
        Dim SeProperty As String = ""
        Dim StrSourceFileName As String = ""

        Try
            Dim bytContent() As Byte

            'Get BMP
            bytContent = m_dts_DrawingListDWGBMP.Tables(1).Rows(0).Item(3)

            ' Column 3 of the first row of table 1 holds the drawing bytes, and NameOfDrawing in
            ' table 0 names the file in TEMP that InsertBlock reads below.
            StrSourceFileName = _
                Environ("TEMP") & "\" & m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("NameOfDrawing")

            ' Write the contents of the bytContent Array    
            ' into a file. To do this, create a new 
            ' FileStream object. Set it to overwrite an     
            ' existing file.
            Using streamToWrite As New FileStream _
                (StrSourceFileName, _
                 FileMode.Create, _
                 FileAccess.Write)
                ' Write the array into the file. Provide an 
                ' offset of zero and the complete length of  
                ' bytContent as parameters.
                streamToWrite.Write(bytContent, 0, bytContent.GetUpperBound(0) + 1)
            End Using

            'Layer on which the block should be inserted
            GlProperty = m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Param1") & ""
            SeProperty = m_str_Parameters(0, 2)

            ' Appending an empty string turns a DBNull Param1 into an empty string, so a missing
            ' or one-character value falls back to AL. For example, Param1 GL with SeProperty S1
            ' gives layer GL_S1, while an empty Param1 gives AL_S1.
            If GlProperty.Length < 2 Then
                GlProperty = "AL"
            End If

            Dim strNewLay As String = GlProperty & "_" & SeProperty

            Dim blnLayerEx As Boolean = False
            Dim newLay As Object
            Dim i As Integer
            ' Each existing layer is compared by name, and a missing one is added before the
            ' reference is assigned to it.
            For i = 0 To myDoc.Layers.Count - 1
                newLay = myDoc.Layers.Cast(Of Object)().ElementAtOrDefault(i)
                If newLay.Name = strNewLay Then
                    blnLayerEx = True
                End If
            Next

            If blnLayerEx = False Then
                myDoc.Layers.Add(strNewLay)
            End If

            Winkel = DegToRad(Ang)
            ' Passing a file path as the block name makes InsertBlock load that drawing as the
            ' block definition.
            BlockReference = myDoc.ModelSpace.InsertBlock _
                (InsPt, StrSourceFileName, X, Y, 1, Winkel)
            BlockReference.Layer = strNewLay

            ' The temp file is removed once the block is inserted. The catch does the same, so a
            ' failed insert leaves no file behind.
            If File.Exists(StrSourceFileName) Then
                File.Delete(StrSourceFileName)
            End If
            BlockReference.Update()

            ' The single reference is wrapped in an array because AppendItems takes an array of
            ' entities.
            item(0) = BlockReference
            AcGrpSection.AppendItems(item)
            AcGrpSection.Update()

        Catch ex As Exception
            If StrSourceFileName <> "" AndAlso File.Exists(StrSourceFileName) Then
                File.Delete(StrSourceFileName)
            End If
            ' Err.Description carries the caught exception's message, which is shown instead of
            ' being rethrown.
            MsgBox("InsertBlock: " & Err.Description, MsgBoxStyle.SystemModal)
            Exit Sub

        End Try
    End Sub
#End Region


End Class
