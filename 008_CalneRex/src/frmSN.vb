' Lets the user pick a section line in the running ZWCAD drawing and label both of its ends. Main
' attaches to ZWCAD through ACADINI and calls SchnittLinieZeichnen, which draws the polyline,
' stores its end points in PointFirst and PointLast, and creates the group AcGruppe. Main then
' shows the dialog. Command1 passes the chosen texts to BeschriftungEinfuegen, which inserts a
' marker block at each end and adds both to that same group. The group only exists after the line
' has been drawn, so the dialog must not be shown before that.
Imports ZWCAD


Partial Public Class frmSN
	''' <summary>
	''' Flat x, y, z of the first polyline vertex, used as the insertion point of the first block.
	''' </summary>
	Dim PointFirst(2) As Double
	''' <summary>
	''' Flat x, y, z of the last polyline vertex, used as the insertion point of the second block.
	''' </summary>
	Dim PointLast(2) As Double
	''' <summary>
	''' Orientation passed to Main: "h" picks the left/right block pair and anything else picks the
	''' upper/lower pair.
	''' </summary>
	Public Lage As String
	Dim AcGruppe As ZcadGroup
	''' <summary>
	''' Selects the visible frame and the block pair: 0 and 1 for "h", 2 and 3 otherwise.
	''' </summary>
	Public ind As Short
	''' <summary>
	''' Set while the text boxes are being synchronised, so the TextChanged handlers do not recurse.
	''' </summary>
	Dim xUpdate As Boolean = False
	Private txErrInsertBlock As String = "Fehler beim Block-Einfügen"
	Private txErrArgument As String = "Sie müssen das Programm mit Parameter starten!"
	Private txError As String = "Fehler"
	Private txAcadNotLoaded As String = "AutoCAD ist nicht geladen"
	Private txFirstPoint As String = "Erster Punkt:"
	Private txPoint As String = "Punkt"


	''' <summary>
	''' Hides the form before inserting so the drawing is reachable. It reads the text pair of the
	''' frame chosen by ind; Text3 is converted to the Double block scale.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Dim sT1 As String = ""
		Dim sT2 As String = ""
		Me.Hide()
		Select Case ind
			Case 0
				sT1 = _Text1_0.Text
				sT2 = _Text2_0.Text
			Case 1
				sT1 = _Text1_1.Text
				sT2 = _Text2_1.Text
			Case 2
				sT1 = _Text1_2.Text
				sT2 = _Text2_2.Text
			Case 3
				sT1 = _Text1_3.Text
				sT2 = _Text2_3.Text

		End Select
		BeschriftungEinfuegen(sT1, sT2, Text3.Text)
		Me.Close()
	End Sub

	Private Sub frmMain_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

	End Sub

	''' <summary>
	''' Block names default to the .dwg file name, so InsertBlock loads it from file. If a block
	''' with the bare name already exists in the drawing, that definition is reused. For example,
	''' with Lage "h" and ind 1 the pair is SB_L1/SB_R1. Both blocks are scaled by TH in X and Y,
	''' with a Z scale of 1 and no rotation.
	''' </summary>
	Private Sub BeschriftungEinfuegen(ByRef T1 As String, ByRef T2 As String, ByRef TH As Double)
		Dim Sb1 As String = ""
		Dim Sb2 As String = ""
		Dim TextH As Double
		Dim Block As ZcadBlock
		Dim Blockreference As ZcadBlockReference
		Dim Blockreference1 As ZcadBlockReference
		Dim Anzahl As Short
		Dim E1(1) As ZcadEntity

		TextH = TH
		Anzahl = AcDoc.Blocks.Count

		Try


            If Lage = "h" Then
                If ind = 0 Then
                    Sb1 = "SB_L.dwg"
                    For Each Block In AcDoc.Blocks
                        If Block.Name = "SB_L" Then
                            Sb1 = Block.Name
                        End If
                    Next
                    Sb2 = "SB_R.dwg"
                    For Each Block In AcDoc.Blocks
                        If Block.Name = "SB_R" Then
                            Sb2 = Block.Name
                        End If
                    Next
                ElseIf ind = 1 Then
                    Sb1 = "SB_L1.dwg"
                    For Each Block In AcDoc.Blocks
                        If Block.Name = "SB_L1" Then
                            Sb1 = Block.Name
                        End If
                    Next
                    Sb2 = "SB_R1.dwg"
                    For Each Block In AcDoc.Blocks
                        If Block.Name = "SB_R1" Then
                            Sb2 = Block.Name
                        End If
                    Next

                End If
            Else
                If ind = 2 Then
                    Sb1 = "SB_O1.dwg"
                    For Each Block In AcDoc.Blocks
                        If Block.Name = "SB_O1" Then
                            Sb1 = Block.Name
                        End If
                    Next
                    Sb2 = "SB_U1.dwg"
                    For Each Block In AcDoc.Blocks
                        If Block.Name = "SB_U1" Then
                            Sb2 = Block.Name
                        End If
                    Next
                ElseIf ind = 3 Then
                    Sb1 = "SB_O.dwg"
                    For Each Block In AcDoc.Blocks
                        If Block.Name = "SB_O" Then
                            Sb1 = Block.Name
                        End If
                    Next
                    Sb2 = "SB_U.dwg"
                    For Each Block In AcDoc.Blocks
                        If Block.Name = "SB_U" Then
                            Sb2 = Block.Name
                        End If
                    Next
                End If
            End If

		Catch ex As Exception
			MsgBox(txErrInsertBlock)
			Me.Close()
		End Try
		' Inserts into whichever space is active, matching where the line was drawn.
		If AcDoc.ActiveSpace = ZcActiveSpace.zcModelSpace Then
			Blockreference = AcDoc.ModelSpace.InsertBlock(PointFirst, Sb1, TextH, TextH, 1.0, 0.0)
			Blockreference1 = AcDoc.ModelSpace.InsertBlock(PointLast, Sb2, TextH, TextH, 1.0, 0.0)
		Else
			Blockreference = AcDoc.PaperSpace.InsertBlock(PointFirst, Sb1, TextH, TextH, 1.0, 0.0)
			Blockreference1 = AcDoc.PaperSpace.InsertBlock(PointLast, Sb2, TextH, TextH, 1.0, 0.0)
		End If
		Dim LayerVItxt As ZcadLayer
		' Item throws when the layer is missing, so the catch creates VI_TEXT with colour 121 and
		' a continuous linetype.
		Try
			LayerVItxt = AcDoc.Layers.Item("VI_TEXT")
		Catch ex As Exception
			LayerVItxt = AcDoc.Layers.Add("VI_TEXT")
			LayerVItxt.color = CType(121, ZcColor)
			LayerVItxt.Linetype = "Continuous"
		End Try
		Blockreference.Layer = "VI_TEXT"
		Blockreference1.Layer = "VI_TEXT"

		Dim R1 As Object = Blockreference.GetAttributes
		Dim R2 As Object = Blockreference1.GetAttributes
		' Only the first attribute of each block receives a text.
		R1(0).TextString = T1
		R2(0).TextString = T2

		E1(0) = Blockreference
		E1(1) = Blockreference1

		' Relies on AcGruppe having been created by SchnittLinieZeichnen during Main.
		AcGruppe.AppendItems(E1)

		AcDoc.Regen(ZcRegenType.zcActiveViewport)
	End Sub

	''' <summary>
	''' Aborts silently when picking the line was cancelled. An unknown L only shows a message, and
	''' the dialog still opens with no frame visible. The text size field is prefilled from the
	''' drawing's TEXTSIZE.
	''' </summary>
	Public Sub Main(ByVal L As String)
		Lage = L


		Try
			ACADINI()
		Catch ex As Exception
			MsgBox(Err.Description, MsgBoxStyle.SystemModal)
		End Try
		' Erste Linie
		If SchnittLinieZeichnen() = Nothing Then
			Exit Sub
		End If
		Frame1.Visible = False
		Frame2.Visible = False
		Frame3.Visible = False
		Frame4.Visible = False
		If Lage = "h" Then
			Frame1.Visible = True
			ind = 0
		ElseIf Lage = "v" Then
			Frame4.Visible = True
			ind = 3
		Else
			MsgBox(txErrArgument, MsgBoxStyle.SystemModal)
		End If

		Try
			Text3.Text = AcDoc.GetVariable("TEXTSIZE")
		Catch ex As Exception
			MsgBox(Err.Description, MsgBoxStyle.SystemModal)
			Exit Sub
		End Try
		Me.ShowDialog()

	End Sub

	''' <summary>
	''' Attaches to an already running ZWCAD instance through COM GetObject. If that fails, it
	''' reports the error and closes the form.
	''' </summary>
	Public Function ACADINI()
		On Error Resume Next

		Acad = GetObject(, "ZWCAD+.Application")
		If Err.Number Then
			MsgBox(txAcadNotLoaded, MsgBoxStyle.Critical, txError)
			Me.Close()
		End If
		AcDoc = Acad.ActiveDocument
		On Error GoTo 0

	End Function

	''' <summary>
	''' Returns Nothing when no line could be drawn and 1 on success. x always indexes the last
	''' stored coordinate. After the first point x=2 and NextUpper=5. A second point grows the array
	''' to 0..5 and sets x=5 and NextUpper=8. y counts the points picked.
	''' </summary>
	Public Function SchnittLinieZeichnen()
		Dim AcPoly As ZcadPolyline
		Dim PointArray() As Double
		Dim AcLayer As ZcadLayer
		Dim PointFromDraw As Object = Nothing
		Dim x As Short
		Dim y As Short
		Dim NextUpper As Short
		Dim E1(0) As ZcadEntity

		x = 0

		Try
			' Cancelling the first pick throws, which closes the form.
			PointFromDraw = AcDoc.Utility.GetPoint(, txFirstPoint)
		Catch ex As Exception
			Me.Close()
			Return Nothing
		End Try
		ReDim PointArray(2)
		Try
			PointArray(x) = PointFromDraw(0)
			x = x + 1
			PointArray(x) = PointFromDraw(1)
			x = x + 1
			PointArray(x) = PointFromDraw(2)
			y = 1
			NextUpper = x + 3
		Catch ex As Exception
			Return Nothing
		End Try
		Do
			Try
				' Each prompt uses the previous point as its base point. Ending input throws and
				' leaves the loop before the array is grown, so no empty vertex is added.
				PointFromDraw = AcDoc.Utility.GetPoint(PointFromDraw, " " & CStr(y + 1) & ". " & txPoint)
				'Re-Dimension Punkt
				ReDim Preserve PointArray(NextUpper)
				x = x + 1
				PointArray(x) = PointFromDraw(0)
				x = x + 1
				PointArray(x) = PointFromDraw(1)
				x = x + 1
				PointArray(x) = PointFromDraw(2)
				y = y + 1
				NextUpper = x + 3
			Catch ex As Exception
				Exit Do
			End Try
		Loop
		' A single point makes no line, so input ended after it aborts like a cancelled first pick.
		If y < 2 Then Return Nothing
		If AcDoc.ActiveSpace = ZcActiveSpace.zcModelSpace Then
			AcPoly = AcDoc.ModelSpace.AddPolyline(PointArray)
		Else
			AcPoly = AcDoc.PaperSpace.AddPolyline(PointArray)
		End If

		' A missing VI_CENT layer is created with colour 133 and the CENTER2 linetype. A failure
		' here is only reported.
		Try
			AcLayer = AcDoc.Layers.Item("VI_CENT")
		Catch ex As Exception

			Try
				AcLayer = AcDoc.Layers.Add("VI_CENT")
				AcLayer.color = CType(133, ZcColor)
				AcLayer.Linetype = "CENTER2"
			Catch ex1 As Exception
				MsgBox(Err.Description, MsgBoxStyle.SystemModal)
			End Try
		End Try
		AcPoly.Layer = "VI_CENT"
		' Ermittlung Anfang und Ende SCHNITTLINIE

		PointFirst(0) = AcPoly.Coordinates(0)
		PointFirst(1) = AcPoly.Coordinates(1)
		PointFirst(2) = AcPoly.Coordinates(2)
		' The last vertex sits at indices x-2 to x of the flat coordinate list.
		PointLast(2) = AcPoly.Coordinates(x)
		PointLast(1) = AcPoly.Coordinates(x - 1)
		PointLast(0) = AcPoly.Coordinates(x - 2)

		' Gruppieren
		Try
			Dim pkuser1 As Object
			' USERi1 acts as a per-drawing counter and is incremented for the next run. With
			' counter 4, the group name is "SN4_" followed by a 12-digit timestamp.
			pkuser1 = AcDoc.GetVariable("USERi1")
			AcDoc.SetVariable("USERi1", pkuser1 + 1)
			AcGruppe = AcDoc.Groups.Add("SN" & pkuser1 & "_" & Format(Now, "yyMMddHHmmss").ToString)
		Catch ex As Exception
			MsgBox(Err.Description, MsgBoxStyle.SystemModal)
		End Try

		E1(0) = AcPoly
		AcGruppe.AppendItems(E1)

		Return 1
	End Function
	''' <summary>
	''' The arrow buttons switch between the two frames of the same orientation and set the matching
	''' ind.
	''' </summary>
	Private Sub _Command2_0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Command2_0.Click
		Frame1.Visible = False
		Frame2.Visible = True
		ind = 1
	End Sub
	Private Sub _Command2_1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Command2_1.Click
		Frame1.Visible = True
		Frame2.Visible = False
		ind = 0
	End Sub
	Private Sub _Command2_2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Command2_2.Click
		Frame3.Visible = False
		Frame4.Visible = True
		ind = 3
	End Sub
	Private Sub _Command2_3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Command2_3.Click
		Frame3.Visible = True
		Frame4.Visible = False
		ind = 2
	End Sub

	''' <summary>
	''' Text from any first box is copied into all eight boxes, including the second ones.
	''' </summary>
	Private Sub _Text1_0_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Text1_0.TextChanged, _Text1_1.TextChanged, _Text1_2.TextChanged, _Text1_3.TextChanged
		If Not xUpdate Then
			xUpdate = True
			UpdateText1(sender.text)
		End If
	End Sub
	Private Sub UpdateText1(ByVal Txt1 As String)
		_Text1_0.Text = Txt1
		_Text1_1.Text = Txt1
		_Text1_2.Text = Txt1
		_Text1_3.Text = Txt1
		_Text2_0.Text = Txt1
		_Text2_1.Text = Txt1
		_Text2_2.Text = Txt1
		_Text2_3.Text = Txt1
		xUpdate = False
    End Sub

	''' <summary>
	''' Text from any second box is copied only into the second boxes, so both ends can carry
	''' different texts.
	''' </summary>
	Private Sub _Text2_3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Text2_3.TextChanged, _Text2_2.TextChanged, _Text2_1.TextChanged, _Text2_0.TextChanged
		If Not xUpdate Then
			xUpdate = True
			UpdateText2(sender.text)
		End If
	End Sub
	Private Sub UpdateText2(ByVal Txt1 As String)
		_Text2_0.Text = Txt1
		_Text2_1.Text = Txt1
		_Text2_2.Text = Txt1
		_Text2_3.Text = Txt1
		' Clearing the flag here re-enables the handlers after the property changes they triggered
		' have been ignored.
		xUpdate = False
    End Sub


End Class
