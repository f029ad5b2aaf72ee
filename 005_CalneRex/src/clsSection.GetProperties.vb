' Reads each selected block reference that contains a marker block into a string array of marker
' attribute texts followed by rotation, scales and insertion point, and adds it to AllValues; it
' also inserts a section drawing held as bytes in a dataset into model space and adds it to the
' AcGrpSection group. GetProperties sets myDoc to the active document, and InsertBlockSection
' works on that same myDoc. GetProperties also writes the shared fields bksw, BKSWinkel and
' ObjGlass, which are read elsewhere in the class.
Option Strict Off
Option Explicit On

Imports System.IO
Imports ZWCAD
Imports TELVOVAN.Base

Partial Public Class clsSection
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Attribute texts of the selected block reference. It is replaced for each block that has
    ''' attributes, so after GetProperties it holds the last such block's texts.
    ''' </summary>
    Public ObjGlass As Object()

    ''' <summary>
    ''' Returns the array of the last selected block processed: its marker array, or a fresh
    ''' two-element array of Nothing if that block had no marker. An exception inside the loop is
    ''' rethrown unchanged.
    ''' </summary>
    Public Function GetProperties(ByVal ABlk As Object) As String()
        Dim aObj As Object
        Dim AllAttributes As Object()

        Dim arr(1) As String
        Dim aBlockName, aBlockName2 As String
        Dim aBlock, anEntity As Object
        Dim bCode, rCode As String
        Dim atts(1) As String
        Dim EffName As String
        Dim bFileType As String
        Dim ii_Code As Integer
        aBlockName2 = ""
        rCode = ""
        bCode = ""
        EffName = ""

        myDoc = Acad.ActiveDocument
        ' bksw as the cut set it (False in a UCS other than world); each marked block starts
        ' from it.
        Dim bkswCut As Boolean = bksw

        Try
            For i As Integer = 0 To ABlk.count - 1
                aObj = ABlk(i)
                ' ReDim without Preserve makes a new array, so the arrays already added to
                ' AllValues are not overwritten by this block's values.
                ReDim arr(1)
                Dim markerFound As Boolean = False
                aBlockName = aObj.Name
                ' The loop below walks the block definition's entities, not the reference's
                ' attributes.
                aBlock = myDoc.Blocks.Item(aBlockName)
                If aObj.HasAttributes Then
                    AllAttributes = aObj.GetAttributes
                    Dim o_ii As Integer = AllAttributes.Length - 1
                    ReDim atts(o_ii)
                    For ii As Integer = 0 To AllAttributes.Length - 1
                        atts(ii) = AllAttributes(ii).TextString
                    Next
                    ObjGlass = atts
                End If

                For Each obj As Object In aBlock
                    bFileType = "AcDbBlockReference"
                    If obj.ObjectName = bFileType Then
                        anEntity = obj
                        aBlockName2 = anEntity.Name.ToUpper
                        If aBlockName2 = "TELVOVAN_DEF" Or aBlockName2 = "TELVOVAN_DEF2" Or aBlockName2 = "TELVOVAN_DEF3" Then
                            rCode = anEntity.Name

                            If xCAD = "acad" Then
                                EffName = aObj.EffectiveName
                                rCode = aObj.IsDynamicBlock
                            Else
                                EffName = aObj.Name
                                rCode = False
                            End If

                            If anEntity.HasAttributes Then
                                AllAttributes = anEntity.GetAttributes
                                Dim o_ii As Integer = AllAttributes.Length - 1
                                ' Array layout for n marker attributes: indices 0 to n-1 hold the
                                ' texts, then n holds rotation in degrees, n+1 and n+2 the X and Y
                                ' scale, and n+3 and n+4 the insertion point. For example, 3
                                ' attributes give ReDim arr(7), which is eight slots.
                                ReDim arr(o_ii + 5)
                                markerFound = True
                                ' ii_Code is declared outside the For, so after the loop it equals
                                ' the attribute count, which is the index of the first slot after
                                ' the texts.
                                For ii_Code = 0 To AllAttributes.Length - 1
                                    arr(ii_Code) = AllAttributes(ii_Code).TextString
                                Next

                                Dim rot As Double = 0
                                Dim tr As String
                                Dim rotText As String
                                Dim rotN As Double
                                Dim rotDeg As Double

                                tr = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                                rotText = aObj.rotation
                                rotText = Replace(rotText, ".", tr)
                                rot = Convert.ToDouble(rotText)
                                rotN = RadToDeg(rot).ToString()
                                rotN = Math.Round(rotN, 2)
                                arr(ii_Code) = rotN
                                rotDeg = CDbl(arr(ii_Code))

                                arr(ii_Code + 1) = (aObj.XScaleFactor).ToString
                                arr(ii_Code + 2) = (aObj.YScaleFactor).ToString

                                Dim bPt() As Double = aObj.InsertionPoint

                                ' bksw is set for this block when its rotation is within 5 degrees
                                ' of 0, 90, 180, 270 or 360. The next marked block starts again from
                                ' the cut's value, and the last one's value is what stays.
                                bksw = bkswCut
                                If Not bksw Then
                                    ' Each window is 5 degrees either side of a right angle. For
                                    ' example, 92.5 falls in 85–95 and sets bksw, while 30 matches
                                    ' no window and leaves it False.
                                    If ((CDbl(arr(ii_Code)) >= 265 And CDbl(arr(ii_Code)) <= 275) Or (CDbl(arr(ii_Code)) >= 355 And CDbl(arr(ii_Code)) <= 360) Or (CDbl(arr(ii_Code)) >= 0 And CDbl(arr(ii_Code)) <= 5) Or (CDbl(arr(ii_Code)) >= 85 And CDbl(arr(ii_Code)) <= 95) Or (CDbl(arr(ii_Code)) >= 175 And CDbl(arr(ii_Code)) <= 185)) Then bksw = True
                                End If
                                If bksw Then
                                    arr(ii_Code + 3) = CStr(bPt(0))
                                    arr(ii_Code + 4) = CStr(bPt(1))
                                Else
                                    Dim nPt() As Double
                                    ' Without bksw, the world insertion point is expressed in the
                                    ' current UCS and rounded to 4 decimals. With bksw, the raw
                                    ' world coordinates are stored.
                                    nPt = myDoc.Utility.TranslateCoordinates(bPt, ZcCoordinateSystem.zcWorld, ZcCoordinateSystem.zcUCS, 0)
                                    nPt(0) = Math.Round(nPt(0), 4)
                                    nPt(1) = Math.Round(nPt(1), 4)
                                    arr(ii_Code + 3) = CStr(nPt(0))
                                    arr(ii_Code + 4) = CStr(nPt(1))
                                End If

                                If bksw Then
                                    ' This check is reached with an off-axis rotation only when
                                    ' bksw came from the cut's value. A near right-angle rotation
                                    ' always gives an angle of 0.
                                    If ((CDbl(arr(ii_Code)) >= 265 And CDbl(arr(ii_Code)) <= 275) Or (CDbl(arr(ii_Code)) >= 355 And CDbl(arr(ii_Code)) <= 360) Or (CDbl(arr(ii_Code)) >= 0 And CDbl(arr(ii_Code)) <= 5) Or (CDbl(arr(ii_Code)) >= 85 And CDbl(arr(ii_Code)) <= 95) Or (CDbl(arr(ii_Code)) >= 175 And CDbl(arr(ii_Code)) <= 185)) Then
                                        BKSWinkel = 0
                                    Else
                                        BKSWinkel = RadToDeg(BKSWinkel)
                                        BKSWinkel = 0

                                        ' Each branch adds a fixed offset: 270 plus the rotation
                                        ' for 45–135, 180 plus it for 135–225, and 90 plus it for
                                        ' 225–315. For example, a rotation of 60 gives 360 − 30 =
                                        ' 330 degrees. Rotations between 5 and 45 or between 315
                                        ' and 355 keep 0.
                                        If (CDbl(arr(ii_Code)) >= 45 And CDbl(arr(ii_Code)) < 85) Or (CDbl(arr(ii_Code)) > 95 And CDbl(arr(ii_Code)) < 135) Then
                                            BKSWinkel = 360 - (90 - rotDeg)
                                        ElseIf (CDbl(arr(ii_Code)) >= 135 And CDbl(arr(ii_Code)) < 175) Or (CDbl(arr(ii_Code)) > 185 And CDbl(arr(ii_Code)) < 225) Then
                                            BKSWinkel = 360 - (180 - rotDeg)
                                        ElseIf (CDbl(arr(ii_Code)) >= 225 And CDbl(arr(ii_Code)) < 265) Or (CDbl(arr(ii_Code)) > 275 And CDbl(arr(ii_Code)) < 315) Then
                                            BKSWinkel = 360 - (270 - rotDeg)
                                        End If
                                        BKSWinkel = DegToRad(BKSWinkel)

                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
                ' One array is added for each selected block in which a marker block was found.
                If markerFound Then AllValues.Add(arr)
            Next
        Catch ex As Exception
            Throw
        End Try
        Return arr
    End Function

    ''' <summary>
    ''' X and Y are passed as the X and Y scale factors of the insertion, with Z scale 1. Ang is in
    ''' degrees.
    ''' </summary>
    Private Sub InsertBlockSection(ByVal DrawingName As String, ByVal InsPt As Double(), ByVal Ang As Double, ByVal X As Integer, ByVal Y As Integer)
        Dim anEnt As ZcadBlockReference
        Dim aryEnts(0) As ZcadEntity
        Dim LayerPraefix As String = ""
        Dim Layer As String = ""
        Dim Rotation As Double
        Dim temp As String
        Dim i As Integer

        Try
            ' The drawing bytes are written to a file in the TEMP folder, named after
            ' NameOfDrawing, because InsertBlock takes a file path.
            Dim arrData As Byte() = m_dts_DrawingListDWGBMP.Tables(1).Rows(0)(3)
            temp = Environ("TEMP") & "\" & m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("NameOfDrawing")

            Using fs As New FileStream(temp, FileMode.Create, FileAccess.Write)
                fs.Write(arrData, 0, arrData.GetUpperBound(0) + 1)
            End Using

            LayerPraefix = m_dts_DrawingListDWGBMP.Tables(0).Rows(0).Item("Param1") & ""

            Layer = m_str_Parameters(0, 2)

            ' A prefix shorter than two characters, including an empty Param1, falls back to "AL".
            If LayerPraefix.Length < 2 Then LayerPraefix = "AL"

            Dim ActLayer As String
            ActLayer = LayerPraefix & "_" & Layer
            Dim layerFound As Boolean
            layerFound = False

            ' The name comparison is exact and case-sensitive. The loop keeps scanning after a
            ' match, and the layer is created only when no name matched.
            For i = 0 To myDoc.Layers.Count - 1
                If myDoc.Layers(i).Name = ActLayer Then
                    layerFound = True
                End If
            Next

            If Not layerFound Then myDoc.Layers.Add(ActLayer)

            Rotation = CDbl(DegToRad(Ang))

            anEnt = myDoc.ModelSpace.InsertBlock(InsPt, temp, X, Y, 1, (Rotation))

            anEnt.Layer = ActLayer

            ' The temporary file is removed once the reference has been inserted.
            If System.IO.File.Exists(temp) Then
                System.IO.File.Delete(temp)
            End If

            anEnt.Update()

            aryEnts(0) = anEnt

            ' The new reference joins the AcGrpSection group, so it belongs to the same selection
            ' group as the other section entities.
            AcGrpSection.AppendItems(aryEnts)
            AcGrpSection.Update()
        Catch ex As Exception
            ' If the failure happens before the path is built, temp is Nothing, which VB compares
            ' equal to "", so no delete is attempted.
            If temp <> "" AndAlso System.IO.File.Exists(temp) Then System.IO.File.Delete(temp)
            MsgBox("InsertBlock: " & Err.Description, MsgBoxStyle.SystemModal)
        End Try
    End Sub
End Class
