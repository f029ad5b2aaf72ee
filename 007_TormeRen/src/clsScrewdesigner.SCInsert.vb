' Draws a screw by its norm: the caption in Text_Kopf is turned into a "DIN ..." key, and the key
' picks one of several drawing routines by head type. Every routine gets the caller's points, W,
' Verd, Ueberstand and Matrix unchanged; any runtime error ends in a message box.
Imports Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6
Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

#Region "Declarationen"
#End Region

    Public Sub SCInsert(ByRef Pt1 As Object, ByRef Pt2 As Object, ByRef W As Double, ByRef Verd As Boolean,
                        ByRef Ueberstand As Double, ByRef Matrix As Object)

        ' Errors jump to Err_Renamed, which normal completion also reaches by falling through.
        On Error GoTo Err_Renamed

        Dim st As String
        Dim p As Short

        st = Text_Kopf.Text
        ' Captions without a "DIN" number get a made-up key so the second Select can match them.
        Select Case st
            Case "Fassadenschrauben selbstbohrend ohne Dichtscheibe"
                st = "DIN FaBo"

            Case "Fassadenschrauben selbstbohrend mit mont. Dichtscheibe"
                st = "DIN FaBoDi"

            Case "Fassadenschrauben mit Spitze ohne Dichtscheibe"
                st = "DIN FaSp"

            Case "Fassadenschrauben mit Spitze mit mont. Dichtscheibe"
                st = "DIN FaSpDi"

            Case "Fassadenschrauben ohne Spitze ohne Dichtscheibe"
                st = "DIN FaSt"

            Case "Fassadenschrauben ohne Spitze mit mont. Dichtscheibe"
                st = "DIN FaStDi"

            Case "Becherschrauben"
                st = "DIN Becher"

            Case "Linsenschrauben mit Innensechskant ISO 7380"
                st = "DIN 7380"

            Case Else
        End Select

        ' Everything before "DIN" is dropped, so "Norm DIN 933" gives p = 6 and st = "DIN 933".
        p = InStr(1, st, "DIN")
        st = Mid(st, p)

        ' Keys not listed here draw nothing and end without a message.
        Select Case st
            Case "DIN 933", "DIN 912", "DIN 7984",
                 "DIN 85 A", "DIN 84 A", "DIN 931", "DIN 912mS", "DIN 7984mS",
                 "DIN 7985 A", "DIN Becher", "DIN 316", "DIN 580", "DIN 7380",
                 "DIN 603", "DIN 6914"
                Metrisch(Pt1, Pt2, W, Verd, Ueberstand, Matrix)

            Case "DIN 7991", "DIN 963 A",
                 "DIN 964 A", "DIN 965 A", "DIN 966 A"
                Senkmetrisch(Pt1, Pt2, W, Verd, Ueberstand, Matrix)

            Case "DIN 7971 C", "DIN 7971 F", "DIN 7981 C", "DIN 7981 F",
                 "DIN 7976 C", "DIN FaSp", "DIN FaSt"
                Blechschraub_Flathead(Pt1, Pt2, W, Verd, Ueberstand, Matrix)

            Case "DIN 7972 C", "DIN 7973 C", "DIN 7982 C", "DIN 7983 C"
                Blechschraub_Senkhead(Pt1, Pt2, W, Verd, Ueberstand, Matrix)

            Case "DIN FaSpDi", "DIN FaStDi"
                Fassadenschraub(Pt1, Pt2, W, Verd, Ueberstand, Matrix)

            Case "DIN 7504 N", "DIN 7504 K",
                 "DIN FaBo", "DIN FaBoDi"
                ' Only this routine also receives the key, since it covers four different norms.
                BohrFlathead(Pt1, Pt2, W, Verd, Ueberstand, st, Matrix)

            Case "DIN 7504 P"
                BohrSenkhead(Pt1, Pt2, W, Verd, Ueberstand, Matrix)

            Case Else
        End Select

Err_Renamed:
        ' Err.Number 0 means no error was raised, so the routine returns silently.
        If Err.Number = 0 Then Exit Sub
        MsgBox(Err.Number & Space(1) & Err.Description, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, txScrewdesigner & " - SCInsert")
        ' Clears the error so it does not carry over to later checks of Err.
        Err.Clear()

    End Sub

End Class
