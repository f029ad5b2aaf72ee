' Turns the screw type chosen in Text_Kopf into a DIN key and passes the points, width, flags,
' overhang and matrix to the drawing routine for that screw family. Descriptive names for facade
' screws, cup screws and ISO 7380 are first mapped to made-up "DIN ..." keys. Any text before
' "DIN" is then cut off. Errors from the mapping or from the called routines reach one handler,
' which shows a message box and clears them.
Option Explicit On

Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

#Region "Declarations"
#End Region

#Region " All about the screws "
    Sub SCInsert(ByRef Pt1 As Object, ByRef Pt2 As Object, ByRef W As Double, ByRef Verd As Boolean, ByRef Ueberstand As Double, ByRef Matrix As Object)
        On Error GoTo ErrHandler
        Dim DIN As String = Text_Kopf.Text
        Dim ABez As Short

        ' These descriptive names contain no "DIN", so they need their own keys before the
        ' trimming below can find one.
        Select Case DIN
            'Fassadenschrauben
            Case "Fassadenschrauben selbstbohrend ohne Dichtscheibe" : DIN = "DIN FaBo"
            Case "Fassadenschrauben selbstbohrend mit mont. Dichtscheibe" : DIN = "DIN FaBoDi"
            Case "Fassadenschrauben mit Spitze ohne Dichtscheibe" : DIN = "DIN FaSp"
            Case "Fassadenschrauben mit Spitze mit mont. Dichtscheibe" : DIN = "DIN FaSpDi"
            Case "Fassadenschrauben ohne Spitze ohne Dichtscheibe" : DIN = "DIN FaSt"
            Case "Fassadenschrauben ohne Spitze mit mont. Dichtscheibe" : DIN = "DIN FaStDi"

            Case "Becherschrauben" : DIN = "DIN Becher"
            Case "Linsenschrauben mit Innensechskant ISO 7380" : DIN = "DIN 7380"
            Case Else
        End Select

        ' Cuts everything before the first "DIN". For "Schraube DIN 933", InStr returns 10 and Mid
        ' leaves "DIN 933". A text without "DIN" gives 0, and Mid with start 0 raises an error
        ' that goes to ErrHandler.
        ABez = InStr(1, DIN, "DIN")
        DIN = Mid(DIN, ABez)

        Select Case DIN
            'Metrisch mit Außensechskant & Innensechskant
            'Metrisch mit Schlitz oder Kreuzschlitz
            'Metrisch mit Flachkopf (Rundkopf)
            Case "DIN 933", "DIN 912", "DIN 7984", "DIN 85 A", "DIN 84 A", _
                 "DIN 931", "DIN 912mS", "DIN 7984mS", "DIN 7985 A", _
                 "DIN Becher", "DIN 316", "DIN 580", _
                 "DIN 7380", "DIN 603", "DIN 6914"
                Metrisch(Pt1, Pt2, W, Verd, Ueberstand, Matrix)
            'Metrisch mit Senkkopf (Senkkopf)
            'Metrisch mit Tellerkopf (Linsenkopf)
            Case "DIN 7991", "DIN 963 A", _
                 "DIN 964 A", "DIN 965 A", "DIN 966 A"
                Senkmetrisch(Pt1, Pt2, W, Verd, Ueberstand, Matrix)
            'Blechschrauben mit Flachkopf
            'Fassadenschrauben ohne Dichtscheibe
            Case "DIN 7971 C", "DIN 7971 F", _
                 "DIN 7981 C", "DIN 7981 F", "DIN 7976 C", _
                 "DIN FaSp", "DIN FaSt"
                Blechschraub_Flathead(Pt1, Pt2, W, Verd, Ueberstand, Matrix)
            'Blechschraube Senkhead
            Case "DIN 7972 C", "DIN 7973 C", _
                 "DIN 7982 C", "DIN 7983 C"
                Blechschraub_Senkhead(Pt1, Pt2, W, Verd, Ueberstand, Matrix)
            Case "DIN FaSpDi", "DIN FaStDi"
                Fassadenschraub(Pt1, Pt2, W, Verd, Ueberstand, Matrix)
            'Bohren - Flathead
            Case "DIN 7504 N", "DIN 7504 K", _
                 "DIN FaBo", "DIN FaBoDi"
                ' Unlike the other routines, BohrFlathead also receives the key, which here is one
                ' of four values.
                BohrFlathead(Pt1, Pt2, W, Verd, Ueberstand, DIN, Matrix)
            Case "DIN 7504 P" 'Bohren - Senkhead
                BohrSenkhead(Pt1, Pt2, W, Verd, Ueberstand, Matrix)
            ' Unlisted keys draw nothing and raise no error.
            Case Else
        End Select

' Normal completion also falls through to this label, and Err.Number 0 then skips the message.
ErrHandler:
        Select Case Err.Number
            Case 0 'Kein Fehler
            Case Else
                MsgBox(Err.Number & Space(1) & Err.Description, vbSystemModal + vbCritical, txScrewdesigner & " - SCInsert")
                Err.Clear()
        End Select
    End Sub

#End Region

End Class
