' Draws a screw matching the header text shown in the control. The text is reduced to a DIN key,
' and that key picks one of several drawing routines. Each routine receives the caller's points,
' angle, flags, overhang and matrix as they were passed in. Errors end in a modal message box
' instead of being thrown.
Imports System.Math

Imports ZwSoft.ZwCAD.DatabaseServices

Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Runtime

Imports Autodesk.AutoCAD.Runtime

Imports ZwSoft.ZwCAD.Geometry

Imports TELVOVAN_Lib.LimCDll
Imports TELVOVAN_Lib.Translator

Imports TELVOVAN_Lib.Base
Imports TELVOVAN_Lib.Autokad
Imports TELVOVAN_Lib.Schraubenberechnung
Imports TELVOVAN_Lib.frmAuswahlListe

Imports Autodesk.AutoCAD
Partial Public Class clsScrewdesigner
	Inherits System.Windows.Forms.UserControl

	
	Public Sub SCInsert(ByRef Pt1 As Object, ByRef Pt2 As Object, ByRef W As Double, ByRef Verd As Boolean, ByRef Ueberstand As Double, ByRef Matrix As Object)
		On Error GoTo ERROR_Renamed
		Dim s As String = Text_Kopf.Text
		Dim i As Short
		
		' Descriptive names that carry no DIN number get a short key, so the match below can find
		' them.
		Select Case s
			Case "Fassadenschrauben selbstbohrend ohne Dichtscheibe"
				s = "DIN FaBo"
			Case "Fassadenschrauben selbstbohrend mit mont. Dichtscheibe"
				s = "DIN FaBoDi"
			Case "Fassadenschrauben mit Spitze ohne Dichtscheibe"
				s = "DIN FaSp"
			Case "Fassadenschrauben mit Spitze mit mont. Dichtscheibe"
				s = "DIN FaSpDi"
			Case "Fassadenschrauben ohne Spitze ohne Dichtscheibe"
				s = "DIN FaSt"
			Case "Fassadenschrauben ohne Spitze mit mont. Dichtscheibe"
				s = "DIN FaStDi"
			Case "Becherschrauben"
				s = "DIN Becher"
				'''''neu 19.03.2013''''''
			Case "Linsenschrauben mit Innensechskant ISO 7380"
				s = "DIN 7380"
				
		End Select
		
		' Keeps the text from the first "DIN" onward, so "xyz DIN 933" becomes "DIN 933"; if "DIN"
		' is absent, i is 0 and Mid fails, which lands in the message box.
		i = InStr(1, s, "DIN")
		s = Mid(s, i)
		
		' A key that matches no case draws nothing and shows no message.
		Select Case s
            Case "DIN 933", "DIN 912", "DIN 7984", "DIN 85 A", "DIN 84 A", "DIN 931", "DIN 912mS", "DIN 7984mS", "DIN 7985 A", "DIN Becher", "DIN 316", "DIN 580", "DIN 7380", "DIN 603", "DIN 6914"
                Metrisch(Pt1, Pt2, W, Verd, Ueberstand, Matrix)
            Case "DIN 7991", "DIN 963 A", "DIN 964 A", "DIN 965 A", "DIN 966 A"
                Senkmetrisch(Pt1, Pt2, W, Verd, Ueberstand, Matrix)
            Case "DIN 7971 C", "DIN 7971 F", "DIN 7981 C", "DIN 7981 F", "DIN 7976 C", "DIN FaSp", "DIN FaSt"
                Blechschraub_Flathead(Pt1, Pt2, W, Verd, Ueberstand, Matrix)
            Case "DIN 7972 C", "DIN 7973 C", "DIN 7982 C", "DIN 7983 C"
                Blechschraub_Senkhead(Pt1, Pt2, W, Verd, Ueberstand, Matrix)
            Case "DIN FaSpDi", "DIN FaStDi"
                Fassadenschraub(Pt1, Pt2, W, Verd, Ueberstand, Matrix)
            Case "DIN 7504 N", "DIN 7504 K", "DIN FaBo", "DIN FaBoDi"
                ' Only this routine also gets the key, since four keys share it.
                BohrFlathead(Pt1, Pt2, W, Verd, Ueberstand, s, Matrix)
            Case "DIN 7504 P"
                BohrSenkhead(Pt1, Pt2, W, Verd, Ueberstand, Matrix)
		End Select
		
' Reached on success too; Err.Number is then 0 and nothing is shown.
ERROR_Renamed: 
		If Err.Number <> 0 Then
			MsgBox(CStr(Err.Number) & Space(1) & Err.Description, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, txScrewdesigner & " - SCInsert")
			Err.Clear()
		End If
	End Sub
End Class
