' Draws vertical rotated dimensions for a section of stacked profiles into the CAD model space and
' collects them in the group AcGrpSection. Text values from Profil1, Profil2, bData and each entry
' of ObjDimList are converted using the current culture's decimal separator and rounded to four
' places. They then become Y coordinates of extension points at the X position Px(0). The number
' in column 10 of a record, falling in 140..220 or in 320..360/0..40, decides which columns give
' the base value and whether column 2 is added or subtracted. Points are built in the UCS and,
' unless bksw is set, translated to world coordinates before each dimension is created.
' ObjDimList's entry count chooses between three extra dimensions for exactly two entries and
' per-entry plus per-pair dimensions for three or more.
Imports System.Globalization

Partial Public Class clsSection
	Inherits System.Windows.Forms.UserControl

	''' <summary>
	''' bL is used as a column index into bData, Profil1, Profil2 and every ObjDimList entry. The
	''' method also reads bData(2) and bData(14) and Px(0), so every record needs at least 15
	''' columns. All dimensions go on layer BemLayer and are rotated by 90 plus BKSWinkel degrees,
	''' so they measure distances along the UCS Y axis turned by BKSWinkel.
	''' </summary>
	Private Sub DimensionVertikal_Licht(ByVal bData() As String, ByVal Px() As Double, ByVal bL As Integer, ByVal BemLayer As String)
		'******************************************************
		' bData: Array mit Werten von Profil1 und Profil2
		' Px: Pnkt. unt. Profilmitte
		' bL: WinkelL/ I-Profil(0), U_Profil(1), WinkelR(2)
		'******************************************************
		Dim i As Integer
		' Set True only when Profil2's column 10 lies in the 320..360/0..40 band, and False in the
		' 140..220 band. It keeps its default False otherwise. It decides whether the main
		' dimension's lower point includes Profil2(2).
		Dim oDimYes As Boolean
		Dim oDimMain As GcadVbaLib.GcadDimension 'Haupt
		Dim oDimMain2, oDimMain2b As GcadVbaLib.GcadDimension 'Ofs. Hoehe
		Dim oDimMain3, oDimMain3b As GcadVbaLib.GcadDimension 'Ofs. Tiefe
		Dim oDimRadiusLow As GcadVbaLib.GcadDimension 'Radien Unterflansch
		Dim oDimRadiusUp As GcadVbaLib.GcadDimension 'Radien Oberflansch
		Dim oDimVerstb As GcadVbaLib.GcadDimension
		Dim oObjDim() As GcadVbaLib.GcadEntity
		Dim oDimList As ArrayList
		Dim FlOffs As Double
		' Px4 and ArrayTmp are the two ends of the main dimension and Px5 is its line location.
		' Px6 and PxO1 are the intermediate points used only when there are exactly two profiles.
		' Px7 and Px8 are the ends of each pair dimension.
		Dim Px3(2), Px4(2), Px5(2), Px6(2), Px7(2), Px8(2), PxO1(2) As Double
		Dim PLuO1(2), PLuO2(2), PLuU1(2), PLuU2(2) As Double
		Dim PoVst(2) As Double
		Dim ArrayTmp() As Double
		Dim tg1, tg2, tg3, tg4 As Double
		Dim gr_t As Double
		Dim msoffs As Double
		Dim gtsw, genau_Teil As String
		Dim s1, s2, s3, s4, genau As String
		Dim Steg1, Steg2 As Double
		Dim P_a, P_c As Double
		Dim ArrayObj(2) As Object
		ReDim ArrayTmp(2)
		' ProfList refers to the same ArrayList object as ObjDimList, not a copy. Each entry is
		' indexed by column like Profil1 and Profil2.
		Dim ProfList As ArrayList = ObjDimList

		' msoffs scales the fixed offsets 42 and 7 into drawing units. When ACADVER reads above
		' 17.0, it uses the inverse of the annotation scale; for example, CANNOSCALEVALUE 0.5
		' gives msoffs 2. Otherwise it uses DIMSCALE directly. Val reads only the leading number
		' of the version string.
		If Val(CStr(myDoc.GetVariable("ACADVER"))) > 17.0 Then
			msoffs = 1.0 / myDoc.GetVariable("CANNOSCALEVALUE")
		Else
			msoffs = 1.0 * myDoc.GetVariable("DIMSCALE")
		End If
		ReDim oObjDim(0)

		oDimList = New ArrayList

		FlOffs = Profil1(bL) - Profil2(bL)

		'0. pruefe Vorhandensein
		s1 = Pa4(0)
		s2 = Pa5(0)
		s3 = Profil1(7)
		Steg1 = 0
		Steg2 = 0
		If s1 <> "" Then Steg1 = System.Convert.ToDouble(s1)
		If s2 <> "" Then Steg2 = System.Convert.ToDouble(s2)
		Dim Stegmitte As Double = 0
		' Profil1(7) = "1" takes half of Steg2, and any other value takes half of Steg1. For
		' example, Steg1 = 10 gives Stegmitte = 5.
		If s3 = "1" Then
			Stegmitte = Steg2 / 2
		Else
			Stegmitte = Steg1 / 2
		End If
		' P_a is Profil1's base height. In the 140..220 band it is column 14 alone; in the
		' 320..360/0..40 band it is column 14 plus column 2. If neither band matches, P_a stays 0.
		If System.Convert.ToDouble(Profil1(10)) >= 140 And System.Convert.ToDouble(Profil1(10)) <= 220 Then
			P_a = System.Convert.ToDouble(Replace(Profil1(14), ".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, 1, -1, CompareMethod.Binary))
		End If
		If (System.Convert.ToDouble(Profil1(10)) >= 320 And System.Convert.ToDouble(Profil1(10)) <= 360) _
		Or (System.Convert.ToDouble(Profil1(10)) >= 0 And System.Convert.ToDouble(Profil1(10)) <= 40) Then
			genau = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
			'Punkt mit Variable vom Numberformat ersetzen
			s1 = Profil1(14)
			s1 = Replace(s1, ".", genau, 1, -1, CompareMethod.Binary)
			tg1 = System.Convert.ToDouble(s1)
			'Punkt mit Variable vom Numberformat ersetzen
			s1 = Profil1(2)
			s1 = Replace(s1, ".", genau, 1, -1, CompareMethod.Binary)
			tg2 = System.Convert.ToDouble(s1)
			tg1 = System.Math.Round(tg1, 4)
			tg2 = System.Math.Round(tg2, 4)
			P_a = tg1 + tg2
		End If
		' P_c is Profil2's column 14 in both bands. Only oDimYes records which band matched, and
		' P_c stays 0 if neither matches.
		If (System.Convert.ToDouble(Profil2(10)) >= 320 And System.Convert.ToDouble(Profil2(10)) <= 360) _
		Or (System.Convert.ToDouble(Profil2(10)) >= 0 And System.Convert.ToDouble(Profil2(10)) <= 40) Then
			P_c = System.Convert.ToDouble(Replace(Profil2(14), ".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, 1, -1, CompareMethod.Binary))
			oDimYes = True
		End If
		If System.Convert.ToDouble(Profil2(10)) >= 140 And System.Convert.ToDouble(Profil2(10)) <= 220 Then
			genau = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
			'Punkt mit Variable vom Numberformat ersetzen
			s1 = Profil2(14)
			s1 = Replace(s1, ".", genau, 1, -1, CompareMethod.Binary)
			tg1 = System.Convert.ToDouble(s1)
			'Punkt mit Variable vom Numberformat ersetzen
			s1 = Profil2(2)
			s1 = Replace(s1, ".", genau, 1, -1, CompareMethod.Binary)
			tg2 = System.Convert.ToDouble(s1)
			tg1 = System.Math.Round(tg1, 4)
			tg2 = System.Math.Round(tg2, 4)
			P_c = tg1
			oDimYes = False
		End If

		' For example, P_c = 300 and P_a = 250 give FlOffs = 50. This shifts the upper main point
		' down by the difference between the two profiles' bases.
		FlOffs = P_c - P_a

		' Example with bData(bL) = 200, Profil2(2) = 10, Profil1(2) = 12 and FlOffs = 50. The
		' lower point's Y is 210 here (200 in the Else branch), and Px4's Y is 200 - 50 - 12 = 138
		' in both branches. Both points share the X of Px(0).
		If oDimYes Then
			ArrayTmp(0) = System.Math.Round(Px(0), 4)
			genau = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
			s1 = bData(bL)
			'Punkt mit Variable vom Numberformat ersetzen
			s1 = Replace(s1, ".", genau, 1, -1, CompareMethod.Binary)
			tg1 = System.Convert.ToDouble(s1)
			'Punkt mit Variable vom Numberformat ersetzen
			s2 = Profil2(2)
			s2 = Replace(s2, ".", genau, 1, -1, CompareMethod.Binary)
			tg2 = System.Convert.ToDouble(s2)
			'Punkt mit Variable vom Numberformat ersetzen
			s3 = Profil1(2)
			s3 = Replace(s3, ".", genau, 1, -1, CompareMethod.Binary)
			tg3 = System.Convert.ToDouble(s3)
			tg1 = System.Math.Round(tg1, 4)
			tg2 = System.Math.Round(tg2, 4)
			tg3 = System.Math.Round(tg3, 4)
			ArrayTmp(1) = tg1 + tg2
			ArrayTmp(2) = 0
			Px4(0) = Px(0)
			Px4(0) = System.Math.Round(Px4(0), 4)
			Px4(1) = tg1 - FlOffs - tg3
			Px4(2) = 0
		Else
			ArrayTmp(0) = System.Math.Round(Px(0), 4)
			genau = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
			s1 = bData(bL)
			'Punkt mit Variable vom Numberformat ersetzen
			s1 = Replace(s1, ".", genau, 1, -1, CompareMethod.Binary)
			tg1 = System.Convert.ToDouble(s1)
			'Punkt mit Variable vom Numberformat ersetzen
			s2 = Profil2(2)
			s2 = Replace(s2, ".", genau, 1, -1, CompareMethod.Binary)
			tg2 = System.Convert.ToDouble(s2)
			'Punkt mit Variable vom Numberformat ersetzen
			s3 = Profil1(2)
			s3 = Replace(s3, ".", genau, 1, -1, CompareMethod.Binary)
			tg3 = System.Convert.ToDouble(s3)
			tg1 = System.Math.Round(tg1, 4)
			tg2 = System.Math.Round(tg2, 4)
			tg3 = System.Math.Round(tg3, 4)
			ArrayTmp(1) = tg1
			ArrayTmp(2) = 0
			Px4(0) = Px(0)
			Px4(0) = System.Math.Round(Px4(0), 4)
			Px4(1) = tg1 - FlOffs - tg3
			Px4(2) = 0
		End If

		' SLDirections puts the dimension lines on the negative X side, and otherwise on the
		' positive X side. Px5, the main dimension's location, sits 42*msoffs plus the half web
		' away from Px(0). PoVst, used by all other dimensions, sits 7*msoffs closer. With Px(0) =
		' 0, msoffs = 1 and Stegmitte = 5, Px5(0) = -47 and PoVst(0) = -40.
		If SLDirections Then
			genau_Teil = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
			gtsw = bData(14)
			'Punkt mit Variable vom Numberformat ersetzen
			gtsw = Replace(gtsw, ".", genau_Teil, 1, -1, CompareMethod.Binary)
			gr_t = System.Convert.ToDouble(gtsw)
			gr_t = System.Math.Round(gr_t, 4)
			' Without CentreAlign, the half-web term is dropped and the offset is measured from
			' Px(0) itself.
			If Not CentreAlign Then Stegmitte = 0
			Px5(0) = Px(0) - 42 * msoffs - Stegmitte
			Px5(0) = System.Math.Round(Px5(0), 4)
			Px5(1) = gr_t
			Px5(2) = 0
			PoVst(0) = Px5(0) + 7 * msoffs
			PoVst(0) = System.Math.Round(PoVst(0), 4)
			PoVst(1) = Px5(1)
			PoVst(2) = Px5(2)
			' PoVst is translated here, not in the later Try block, because the per-profile and
			' pair dimensions built before that block already use it as their line location.
			If Not bksw Then
				PoVst = myDoc.Utility.TranslateCoordinates(PoVst, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)
				PoVst(0) = System.Math.Round(PoVst(0), 4)
				PoVst(1) = System.Math.Round(PoVst(1), 4)
			End If
		Else
			genau_Teil = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
			gtsw = bData(14)
			'Punkt mit Variable vom Numberformat ersetzen
			gtsw = Replace(gtsw, ".", genau_Teil, 1, -1, CompareMethod.Binary)
			gr_t = System.Convert.ToDouble(gtsw)
			gr_t = System.Math.Round(gr_t, 4)
			If Not CentreAlign Then Stegmitte = 0
			Px5(0) = Px(0) + 42 * msoffs + Stegmitte
			Px5(0) = System.Math.Round(Px5(0), 4)
			Px5(1) = gr_t
			Px5(2) = 0
			PoVst(0) = Px5(0) - 7 * msoffs
			PoVst(0) = System.Math.Round(PoVst(0), 4)
			PoVst(1) = Px5(1)
			PoVst(2) = Px5(2)
			If Not bksw Then
				PoVst = myDoc.Utility.TranslateCoordinates(PoVst, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)
				PoVst(0) = System.Math.Round(PoVst(0), 4)
				PoVst(1) = System.Math.Round(PoVst(1), 4)
			End If
		End If

		' Px6 is Profil1(2) away from Px4 along Y. In the 140..220 band it lies below Px4 when
		' there are more than two profiles and above Px4 otherwise; in the 320..360/0..40 band it
		' always lies above. In any other band Px6 keeps its zero coordinates.
		If Profil1(10) >= 140 And Profil1(10) <= 220 Then
			If ProfList.Count > 2 Then
				s1 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
				s2 = Profil1(2)
				'Punkt mit Variable vom Numberformat ersetzen
				s2 = Replace(s2, ".", s1, 1, -1, CompareMethod.Binary)
				tg2 = System.Convert.ToDouble(s2)
				tg2 = System.Math.Round(tg2, 4)
				Px6(0) = Px4(0)
				Px6(1) = Px4(1) - tg2
				Px6(2) = Px4(2)
			Else
				s1 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
				s2 = Profil1(2)
				'Punkt mit Variable vom Numberformat ersetzen
				s2 = Replace(s2, ".", s1, 1, -1, CompareMethod.Binary)
				tg2 = System.Convert.ToDouble(s2)
				tg2 = System.Math.Round(tg2, 4)
				Px6(0) = Px4(0)
				Px6(1) = Px4(1) + tg2
				Px6(2) = Px4(2)
			End If
		Else
			If (Profil1(10) >= 320 And Profil1(10) <= 360) _
			Or (Profil1(10) >= 0 And Profil1(10) <= 40) Then
				s1 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
				s2 = Profil1(2)
				'Punkt mit Variable vom Numberformat ersetzen
				s2 = Replace(s2, ".", s1, 1, -1, CompareMethod.Binary)
				tg2 = System.Convert.ToDouble(s2)
				tg2 = System.Math.Round(tg2, 4)
				Px6(0) = Px4(0)
				Px6(1) = Px4(1) + tg2
				Px6(2) = Px4(2)
			End If
		End If

		' PxO1 is Profil2(2) away from the main dimension's lower point. In the 140..220 band it
		' lies above that point when there are more than two profiles and below it otherwise. In
		' the 320..360/0..40 band it lies bData(2) below. In any other band PxO1 stays at zero.
		If Profil2(10) >= 140 And Profil2(10) <= 220 Then
			If ProfList.Count > 2 Then
				s1 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
				s2 = Profil2(2)
				'Punkt mit Variable vom Numberformat ersetzen
				s2 = Replace(s2, ".", s1, 1, -1, CompareMethod.Binary)
				tg2 = System.Convert.ToDouble(s2)
				tg2 = System.Math.Round(tg2, 4)
				PxO1(0) = ArrayTmp(0)
				PxO1(1) = ArrayTmp(1) + tg2
				PxO1(2) = ArrayTmp(2)
			Else
				s1 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
				s2 = Profil2(2)
				'Punkt mit Variable vom Numberformat ersetzen
				s2 = Replace(s2, ".", s1, 1, -1, CompareMethod.Binary)
				tg2 = System.Convert.ToDouble(s2)
				tg2 = System.Math.Round(tg2, 4)
				PxO1(0) = ArrayTmp(0)
				PxO1(1) = ArrayTmp(1) - tg2
				PxO1(2) = ArrayTmp(2)
			End If
		Else
			If (Profil2(10) >= 320 And Profil2(10) <= 360) _
			Or (Profil2(10) >= 0 And Profil2(10) <= 40) Then
				genau = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
				'Punkt mit Variable vom Numberformat ersetzen
				s1 = bData(2)
				s1 = Replace(s1, ".", genau, 1, -1, CompareMethod.Binary)
				tg1 = System.Convert.ToDouble(s1)
				tg1 = System.Math.Round(tg1, 4)
				PxO1(0) = ArrayTmp(0)
				PxO1(1) = ArrayTmp(1) - tg1
				PxO1(2) = ArrayTmp(2)
			End If
		End If


		' The body does work only when ObjDimList holds three or more entries. Each qualifying
		' entry then gets one dimension spanning its own column 2 thickness.
		For i = 0 To ProfList.Count - 1
			If ProfList.Count > 2 Then
				' VB evaluates And before Or, so this reads as (320..360) Or (0..40). Both halves
				' are always evaluated, since And and Or do not short-circuit.
				If System.Convert.ToDouble(ProfList.Item(i)(10)) >= 320 And System.Convert.ToDouble(ProfList.Item(i)(10)) <= 360 _
				Or System.Convert.ToDouble(ProfList.Item(i)(10)) >= 0 And System.Convert.ToDouble(ProfList.Item(i)(10)) <= 40 Then
					genau = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
					s1 = ProfList.Item(i)(2)
					'Punkt mit Variable vom Numberformat ersetzen
					s1 = Replace(s1, ".", genau, 1, -1, CompareMethod.Binary)
					tg1 = System.Convert.ToDouble(s1)
					s2 = ProfList.Item(i)(bL)
					'Punkt mit Variable vom Numberformat ersetzen
					s2 = Replace(s2, ".", genau, 1, -1, CompareMethod.Binary)
					tg2 = System.Convert.ToDouble(s2)
					tg1 = System.Math.Round(tg1, 4)
					tg2 = System.Math.Round(tg2, 4)
					' In this band the entry's bL value is the lower point and the upper point is
					' column 2 above it. The X values come from ArrayTmp(0) and Px4(0), which both
					' equal the rounded Px(0) at this point.
					PLuU1(0) = ArrayTmp(0)
					PLuU1(1) = tg2
					PLuU1(2) = ArrayTmp(2)
					PLuO1(0) = Px4(0)
					PLuO1(1) = PLuU1(1) + tg1
					PLuO1(2) = Px4(2)
					If Not bksw Then
						PLuU1 = myDoc.Utility.TranslateCoordinates(PLuU1, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)
						PLuO1 = myDoc.Utility.TranslateCoordinates(PLuO1, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)
						PLuU1(0) = System.Math.Round(PLuU1(0), 4)
						PLuU1(1) = System.Math.Round(PLuU1(1), 4)
						PLuO1(0) = System.Math.Round(PLuO1(0), 4)
						PLuO1(1) = System.Math.Round(PLuO1(1), 4)
					End If
					oDimVerstb = myDoc.ModelSpace.AddDimRotated(PLuU1, PLuO1, PoVst, Trigo.DegToRad(90 + BKSWinkel))
					oDimVerstb.Layer = BemLayer
					oDimList.Add(oDimVerstb)
				Else
					' Outside the 320..360/0..40 band, column 14 is the upper point and the other
					' end lies column 2 below it.
					s1 = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
					s2 = ProfList.Item(i)(14)
					'Punkt mit Variable vom Numberformat ersetzen
					s2 = Replace(s2, ".", s1, 1, -1, CompareMethod.Binary)
					tg2 = System.Convert.ToDouble(s2)
					s3 = ProfList.Item(i)(2)
					'Punkt mit Variable vom Numberformat ersetzen
					s3 = Replace(s3, ".", s1, 1, -1, CompareMethod.Binary)
					tg3 = System.Convert.ToDouble(s3)
					tg2 = System.Math.Round(tg2, 4)
					tg3 = System.Math.Round(tg3, 4)
					PLuU1(0) = ArrayTmp(0)
					PLuU1(1) = tg2
					PLuU1(2) = ArrayTmp(2)
					PLuO1(0) = Px4(0)
					PLuO1(1) = PLuU1(1) - tg3
					PLuO1(2) = Px4(2)
					If Not bksw Then
						PLuU1 = myDoc.Utility.TranslateCoordinates(PLuU1, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)
						PLuO1 = myDoc.Utility.TranslateCoordinates(PLuO1, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)
						PLuU1(0) = System.Math.Round(PLuU1(0), 4)
						PLuU1(1) = System.Math.Round(PLuU1(1), 4)
						PLuO1(0) = System.Math.Round(PLuO1(0), 4)
						PLuO1(1) = System.Math.Round(PLuO1(1), 4)
					End If
					oDimVerstb = myDoc.ModelSpace.AddDimRotated(PLuU1, PLuO1, PoVst, Trigo.DegToRad(90 + BKSWinkel))
					oDimVerstb.Layer = BemLayer
					oDimList.Add(oDimVerstb)
				End If
			End If
		Next

		' After the For loop above, i holds ProfList.Count; for example, 3 entries leave i = 3.
		' This test therefore means three or more entries, and with zero entries i is 0.
		If i > 2 Then
			' Each adjacent pair (i, i + 1) gets one dimension spanning the gap between them.
			' Which columns give the two Y values depends on both entries' column 10 bands.
			For i = 0 To ProfList.Count - 2
				If System.Convert.ToDouble(ProfList.Item(i)(10)) >= 320 And System.Convert.ToDouble(ProfList.Item(i)(10)) <= 360 _
				Or System.Convert.ToDouble(ProfList.Item(i)(10)) >= 0 And System.Convert.ToDouble(ProfList.Item(i)(10)) <= 40 Then
					' When both entries are in the band, the gap runs from the top of entry i
					' (column 14 plus column 2) to column 14 of entry i + 1.
					If System.Convert.ToDouble(ProfList.Item(i + 1)(10)) >= 320 And System.Convert.ToDouble(ProfList.Item(i + 1)(10)) <= 360 _
						Or System.Convert.ToDouble(ProfList.Item(i + 1)(10)) >= 0 And System.Convert.ToDouble(ProfList.Item(i + 1)(10)) <= 40 Then
						genau = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
						'Punkt mit Variable vom Numberformat ersetzen
						s1 = ProfList.Item(i + 1)(14)
						s1 = Replace(s1, ".", genau, 1, -1, CompareMethod.Binary)
						tg1 = System.Convert.ToDouble(s1)
						'Punkt mit Variable vom Numberformat ersetzen
						s2 = ProfList.Item(i)(14)
						s2 = Replace(s2, ".", genau, 1, -1, CompareMethod.Binary)
						tg2 = System.Convert.ToDouble(s2)
						'Punkt mit Variable vom Numberformat ersetzen
						s3 = ProfList.Item(i)(2)
						s3 = Replace(s3, ".", genau, 1, -1, CompareMethod.Binary)
						tg3 = System.Convert.ToDouble(s3)
						tg1 = System.Math.Round(tg1, 4)
						tg2 = System.Math.Round(tg2, 4)
						tg3 = System.Math.Round(tg3, 4)
						Px8(0) = ArrayTmp(0)
						Px8(1) = tg1
						Px8(2) = ArrayTmp(2)
						Px7(0) = ArrayTmp(0)
						Px7(1) = tg2 + tg3
						Px7(2) = ArrayTmp(2)
						If Not bksw Then
							Px8 = myDoc.Utility.TranslateCoordinates(Px8, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)
							Px7 = myDoc.Utility.TranslateCoordinates(Px7, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)
							Px8(0) = System.Math.Round(Px8(0), 4)
							Px8(1) = System.Math.Round(Px8(1), 4)
							Px7(0) = System.Math.Round(Px7(0), 4)
							Px7(1) = System.Math.Round(Px7(1), 4)
						End If
						oDimMain3 = myDoc.ModelSpace.AddDimRotated(Px8, Px7, PoVst, Trigo.DegToRad(90 + BKSWinkel))
						oDimMain3.Layer = BemLayer
						oDimList.Add(oDimMain3)
					Else
						' Entry i + 1 lies outside the band, so its end is column 14 minus column
						' 2. Entry i's end is still column 14 plus column 2.
						genau = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
						'Punkt mit Variable vom Numberformat ersetzen
						s1 = ProfList.Item(i + 1)(14)
						s1 = Replace(s1, ".", genau, 1, -1, CompareMethod.Binary)
						tg1 = System.Convert.ToDouble(s1)
						'Punkt mit Variable vom Numberformat ersetzen
						s2 = ProfList.Item(i + 1)(2)
						s2 = Replace(s2, ".", genau, 1, -1, CompareMethod.Binary)
						tg2 = System.Convert.ToDouble(s2)
						'Punkt mit Variable vom Numberformat ersetzen
						s3 = ProfList.Item(i)(14)
						s3 = Replace(s3, ".", genau, 1, -1, CompareMethod.Binary)
						tg3 = System.Convert.ToDouble(s3)
						'Punkt mit Variable vom Numberformat ersetzen
						s4 = ProfList.Item(i)(2)
						s4 = Replace(s4, ".", genau, 1, -1, CompareMethod.Binary)
						tg4 = System.Convert.ToDouble(s4)
						tg1 = System.Math.Round(tg1, 4)
						tg2 = System.Math.Round(tg2, 4)
						tg3 = System.Math.Round(tg3, 4)
						tg4 = System.Math.Round(tg4, 4)
						Px8(0) = ArrayTmp(0)
						Px8(1) = tg1 - tg2
						Px8(2) = ArrayTmp(2)
						Px7(0) = ArrayTmp(0)
						Px7(1) = tg3 + tg4
						Px7(2) = ArrayTmp(2)
						If Not bksw Then
							Px8 = myDoc.Utility.TranslateCoordinates(Px8, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)
							Px7 = myDoc.Utility.TranslateCoordinates(Px7, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)
							Px8(0) = System.Math.Round(Px8(0), 4)
							Px8(1) = System.Math.Round(Px8(1), 4)
							Px7(0) = System.Math.Round(Px7(0), 4)
							Px7(1) = System.Math.Round(Px7(1), 4)
						End If
						oDimMain3 = myDoc.ModelSpace.AddDimRotated(Px8, Px7, PoVst, Trigo.DegToRad(90 + BKSWinkel))
						oDimMain3.Layer = BemLayer
						oDimList.Add(oDimMain3)
					End If
				Else
					' Column 10 values are compared as stored, without the numeric conversion used
					' elsewhere. When they are equal, entry i + 1's end is its bL value minus
					' column 2; otherwise both ends are the plain bL values.
					If ProfList.Item(i + 1)(10) = ProfList.Item(i)(10) Then
						genau = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
						'Punkt mit Variable vom Numberformat ersetzen
						s1 = ProfList.Item(i + 1)(bL)
						s1 = Replace(s1, ".", genau, 1, -1, CompareMethod.Binary)
						tg1 = System.Convert.ToDouble(s1)
						'Punkt mit Variable vom Numberformat ersetzen
						s2 = ProfList.Item(i + 1)(2)
						s2 = Replace(s2, ".", genau, 1, -1, CompareMethod.Binary)
						tg2 = System.Convert.ToDouble(s2)
						'Punkt mit Variable vom Numberformat ersetzen
						s3 = ProfList.Item(i)(bL)
						s3 = Replace(s3, ".", genau, 1, -1, CompareMethod.Binary)
						tg3 = System.Convert.ToDouble(s3)
						'Punkt mit Variable vom Numberformat ersetzen
						s4 = ProfList.Item(i)(2)
						s4 = Replace(s4, ".", genau, 1, -1, CompareMethod.Binary)
						tg4 = System.Convert.ToDouble(s4)
						tg1 = System.Math.Round(tg1, 4)
						tg2 = System.Math.Round(tg2, 4)
						tg3 = System.Math.Round(tg3, 4)
						tg4 = System.Math.Round(tg4, 4)
						Px8(0) = ArrayTmp(0)
						Px8(1) = tg1 - tg2
						Px8(2) = ArrayTmp(2)
						Px7(0) = ArrayTmp(0)
						Px7(1) = tg3
						Px7(2) = ArrayTmp(2)
						If Not bksw Then
							Px8 = myDoc.Utility.TranslateCoordinates(Px8, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)
							Px7 = myDoc.Utility.TranslateCoordinates(Px7, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)
							Px8(0) = System.Math.Round(Px8(0), 4)
							Px8(1) = System.Math.Round(Px8(1), 4)
							Px7(0) = System.Math.Round(Px7(0), 4)
							Px7(1) = System.Math.Round(Px7(1), 4)
						End If
						oDimMain3 = myDoc.ModelSpace.AddDimRotated(Px8, Px7, PoVst, Trigo.DegToRad(90 + BKSWinkel))
						oDimMain3.Layer = BemLayer
						oDimList.Add(oDimMain3)
					Else
						genau = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
						'Punkt mit Variable vom Numberformat ersetzen
						s1 = ProfList.Item(i + 1)(bL)
						s1 = Replace(s1, ".", genau, 1, -1, CompareMethod.Binary)
						tg1 = System.Convert.ToDouble(s1)
						'Punkt mit Variable vom Numberformat ersetzen
						s2 = ProfList.Item(i)(bL)
						s2 = Replace(s2, ".", genau, 1, -1, CompareMethod.Binary)
						tg2 = System.Convert.ToDouble(s2)
						tg1 = System.Math.Round(tg1, 4)
						tg2 = System.Math.Round(tg2, 4)
						Px8(0) = ArrayTmp(0)
						Px8(1) = tg1
						Px8(2) = ArrayTmp(2)
						Px7(0) = ArrayTmp(0)
						Px7(1) = tg2
						Px7(2) = ArrayTmp(2)
						If Not bksw Then
							Px8 = myDoc.Utility.TranslateCoordinates(Px8, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)
							Px7 = myDoc.Utility.TranslateCoordinates(Px7, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)
							Px8(0) = System.Math.Round(Px8(0), 4)
							Px8(1) = System.Math.Round(Px8(1), 4)
							Px7(0) = System.Math.Round(Px7(0), 4)
							Px7(1) = System.Math.Round(Px7(1), 4)
						End If
						oDimMain3 = myDoc.ModelSpace.AddDimRotated(Px8, Px7, PoVst, Trigo.DegToRad(90 + BKSWinkel))
						oDimMain3.Layer = BemLayer
						oDimList.Add(oDimMain3)
					End If
				End If
			Next
		End If

		' The remaining points are moved from UCS to world only when bksw is False. Only X and Y
		' are rounded afterward, and Z keeps the translated value.
		Try
			If Not bksw Then
				ArrayTmp = myDoc.Utility.TranslateCoordinates(ArrayTmp, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)
				Px4 = myDoc.Utility.TranslateCoordinates(Px4, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)
				Px5 = myDoc.Utility.TranslateCoordinates(Px5, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)
				Px6 = myDoc.Utility.TranslateCoordinates(Px6, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)
				PxO1 = myDoc.Utility.TranslateCoordinates(PxO1, GcadVbaLib.GcCoordinateSystem.gcUCS, GcadVbaLib.GcCoordinateSystem.gcWorld, 0)
				ArrayTmp(0) = System.Math.Round(ArrayTmp(0), 4)
				ArrayTmp(1) = System.Math.Round(ArrayTmp(1), 4)
				Px4(0) = System.Math.Round(Px4(0), 4)
				Px4(1) = System.Math.Round(Px4(1), 4)
				Px5(0) = System.Math.Round(Px5(0), 4)
				Px5(1) = System.Math.Round(Px5(1), 4)
				Px6(0) = System.Math.Round(Px6(0), 4)
				Px6(1) = System.Math.Round(Px6(1), 4)
				PxO1(0) = System.Math.Round(PxO1(0), 4)
				PxO1(1) = System.Math.Round(PxO1(1), 4)
			End If
			' The main dimension runs from ArrayTmp to Px4, with its line at Px5, farther out than
			' PoVst. It is created on every run that reaches this block.
			oDimMain = myDoc.ModelSpace.AddDimRotated(ArrayTmp, Px4, Px5, Trigo.DegToRad(90 + BKSWinkel))
			oDimMain.Layer = BemLayer
			oDimList.Add(oDimMain)
			' With exactly two profiles, three dimensions are chained at PoVst. They run from
			' ArrayTmp to PxO1, PxO1 to Px6, and Px6 to Px4, splitting the main span into parts.
			If ProfList.Count = 2 Then

				oDimMain2 = myDoc.ModelSpace.AddDimRotated(PxO1, Px6, PoVst, Trigo.DegToRad(90 + BKSWinkel))
				oDimMain2.Layer = BemLayer
				oDimList.Add(oDimMain2)

				oDimMain2b = myDoc.ModelSpace.AddDimRotated(ArrayTmp, PxO1, PoVst, Trigo.DegToRad(90 + BKSWinkel))
				oDimMain2b.Layer = BemLayer
				oDimList.Add(oDimMain2b)

				oDimMain3b = myDoc.ModelSpace.AddDimRotated(Px6, Px4, PoVst, Trigo.DegToRad(90 + BKSWinkel))
				oDimMain3b.Layer = BemLayer
				oDimList.Add(oDimMain3b)
			End If
		Catch ex As Exception
			' Any failure while translating or adding shows the error text. Dimensions already
			' added to oDimList are kept and still go into the group below.
			MsgBox(Err.Description, MsgBoxStyle.SystemModal)
		End Try
		' The list is copied into an array of entities because AppendItems is passed an array.
		ReDim oObjDim(oDimList.Count - 1)
		For j As Integer = 0 To oDimList.Count - 1
			oObjDim(j) = oDimList.Item(j)
		Next j
		' AcGrpSection is shared with the rest of the class. Update is called after appending so
		' the group reflects the new dimensions.
		AcGrpSection.AppendItems(oObjDim)
		AcGrpSection.Update()
		' BKSWinkel is read as degrees throughout this method and is left converted to radians on
		' exit. Whatever reads it next gets the radian value.
		BKSWinkel = Trigo.DegToRad(BKSWinkel)
	End Sub
End Class
