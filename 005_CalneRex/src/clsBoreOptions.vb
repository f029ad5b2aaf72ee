' Lays out a row of holes in a running ZWCAD drawing. It attaches through COM, lets the user pick
' a block and two points, splits the distance between the points into edge distances, a count and
' a spacing, and inserts the block along that line with optional dimensions. The picked points
' give the length L1 and the angle W. Each recalculation reads Text1 to Text4 (start distance, end
' distance, count, spacing), writes them back and rebuilds the summary in TextBoxDim. ComboBox1
' index 0 spreads the remainder equally onto both edges, while indexes 1 to 3 keep the spacing and
' put the leftover gap XDim at the left, at the right or half on each end. BtnDraw lays everything
' out along X from P1 and then rotates it about P1 by W, so Bemassung must follow it and writes
' into the same group.
Imports System.Data.OleDb
Imports System.Math
Imports System.Object
Imports System.Collections
Imports System.Windows.Forms.DialogResult
Imports System.ComponentModel
Imports ZWDatabaseMgd
Imports ZwManaged
Imports ZWCAD

Imports TELVOVAN_Lib._Bodenbelaege.Bodenbelag
Imports TELVOVAN_Lib.TELVOVANHandler
Imports TELVOVAN_Lib.Trigo
Imports TELVOVAN_Lib.TELVOVANFileIO
Imports TELVOVAN_Lib.TELVOVANDatatables
''' <summary>
''' Methods share their state through the fields below rather than through parameters, so the order
''' in which the buttons are used decides what each method finds.
''' </summary>
Public Class clsBoreOptions

    Public myApp As ZcadApplication
    Public myDoc As ZcadDocument
    ''' <summary>
    ''' Up to five rotated dimensions from the last on-screen pick are kept here in pick order; any
    ''' further ones are not stored.
    ''' </summary>
    Dim dimtemp As ZcadDimension = Nothing
    Dim dimtemp2 As ZcadDimension = Nothing
    Dim dimtemp3 As ZcadDimension = Nothing
    Dim dimtemp4 As ZcadDimension = Nothing
    Dim dimtemp5 As ZcadDimension = Nothing
    ''' <summary>
    ''' Block name, or after Command3 a full file path, that BtnDraw inserts; Execute picks it
    ''' according to OtherBlock.
    ''' </summary>
    Public BlkName01 As String = ""
    ''' <summary>
    ''' Created anew on each BtnDraw run; Bemassung appends its dimensions to it as well, so a draw
    ''' must come before any dimensioning.
    ''' </summary>
    Dim AcGrpSection As ZcadGroup
    Dim objGrp As ZcadGroup
    ''' <summary>
    ''' Grows by one element per inserted block; slot 0 stays empty because ReDim gives the array
    ''' one element before the first append.
    ''' </summary>
    Dim objEnts() As ZcadEntity
    ''' <summary>
    ''' 0 means a fresh calculation from length and spacing; 1 to 4 name the box (Text1 to Text4)
    ''' the user just edited, whose value the next calculation keeps. ComboBox1_SelectedIndexChanged
    ''' sets it back to 0 after each run.
    ''' </summary>
    Dim inbearb As Integer = 0
    ''' <summary>
    ''' 0 after a pick of a BO/SL block with attributes; 1 after any other block or a file from
    ''' Command3. Execute uses it to choose between the passed name and OtherBlockname.
    ''' </summary>
    Dim OtherBlock As Integer = 0

    Dim OtherBlockname As String
    ''' <summary>
    ''' Leftover gap, shorter than one spacing, in modes 1 to 3; it is 0 when the row fits exactly
    ''' and always 0 in mode 0. BtnDraw and Bemassung place it according to comboselect.
    ''' </summary>
    Dim XDim As Double = 0
    ''' <summary>
    ''' Layer of the last object in the pick; BtnDraw moves each inserted block onto it.
    ''' </summary>
    Dim OtherLayer As String = ""
    Dim Act As Boolean = True
    ''' <summary>
    ''' Text of the attribute at index 6 of a picked BO/SL block; GetDiam reads it as
    ''' semicolon-separated fields.
    ''' </summary>
    Public Bodim As String
    ''' <summary>
    ''' Angle of the line P1 to P2 in radians, from Winkel; blocks and dimensions are rotated about
    ''' P1 by it.
    ''' </summary>
    Public W As Double = 0
    ''' <summary>
    ''' Rotation of each block about its own insertion point, taken in degrees from txtWinkel just
    ''' before drawing.
    ''' </summary>
    Public W2 As Double = 0
    ''' <summary>
    ''' Length of P1 to P2. Text5 mirrors it both ways: each calculation writes L1 into Text5, and
    ''' Text5_KeyDown parses the box back into L1.
    ''' </summary>
    Dim L1 As Double = 0
    Public P1(2) As Double
    Public P2(2) As Double
    ''' <summary>
    ''' True only while BtnPickBore's pick runs, so Attriloop raises GetAttri only for that pick.
    ''' </summary>
    Public GetHole As Boolean = False
    Public Ptemp(2) As Double
    Public ObjTemp As ZcadEntity = Nothing
    ''' <summary>
    ''' This class only raises these events; GetBlock comes from BtnPoints and GetAttri from
    ''' Attriloop.
    ''' </summary>
    Public Event GetBlock()
    Public Event GetAttri(bodim As String)
    ''' <summary>
    ''' Layout mode copied from ComboBox1.SelectedIndex (0 to 3); the draw and dimension loops
    ''' branch on it.
    ''' </summary>
    Public comboselect As Integer = 0

    ''' <summary>
    ''' Prompts and messages shown on the CAD command line and in message boxes.
    ''' </summary>
    Dim txfirstDrillPoint As String = "Erster Punkt: "
    Dim txlastDrillPoint As String = "Zweiter Punkt: "

    Dim txNoEmpty As String = "Keine Leereingabe erlaubt"
    Dim txTitle As String = "TELVOVAN Einteilung"
    Dim txFirstPoint As String = "Erster Punkt: "
    Dim txSecondPoint As String = "Zweiter Punkt: "

    Dim txWrongPoints As String = "Es wurden keine Punkte ausgewählt: "
    Dim txFailObject As String = "Kein gültiges Objekt ausgewählt"

    '-------------------------------------------------
    Dim txAllocate As String = "Verteilen"
    Dim txRestLeft As String = "Restmass links"
    Dim txRestRight As String = "Restmass rechts"
    Dim txLeftRight As String = "Restmass links und rechts"

    Dim txDrawing As String = "Zeichnung"
    Dim txSelectFile As String = "Datei wählen"

    ''' <summary>
    ''' Picks objects on screen to choose the block that will be drawn, and passes each picked
    ''' object through Attriloop.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles BtnPickBore.Click

        GetHole = True
selbegin:
        Me.ACADINIT()
        Dim seti As Short = myDoc.SelectionSets.Count  'Überprüfen ob eine "Ss1" in der Datei gibt
        Dim ss2 As ZcadSelectionSet

        ' An older "Loch" set is deleted so that Add can create it anew. Setting i to seti ends
        ' the loop after the delete, because the collection has just shrunk.
        If myDoc.SelectionSets.Count > 0 Then
            For i As Integer = 0 To seti - 1
                If myDoc.SelectionSets.Item(i).Name = "Loch" Then
                    myDoc.SelectionSets.Item("Loch").Delete()
                    i = seti
                End If ' Wenn eine "Ss1" exisitert, dann löschern
            Next
        End If
        ss2 = myDoc.SelectionSets.Add("Loch")
        ' Blocks until the user ends the selection in the CAD window.
        ss2.SelectOnScreen()
        ss2.Highlight(True)

        ' An empty pick returns here and leaves the block name and the other fields from the
        ' previous pick.
        If ss2.Count < 1 Then
            Exit Sub

        End If
        If ss2.Count < 1 Then
            Common.AcDoc.SelectionSets.Item("Loch").Delete()
            GoTo selbegin
        End If

        Dim objanz As Integer = 0
        Err.Clear()
        For cnt2 As Integer = 0 To ss2.Count - 1
            Dim OBJ As Object = ss2.Item(cnt2)
            ' Each object overwrites OtherLayer, so the layer of the last selected object wins.
            OtherLayer = OBJ.layer.ToString
            ' Rotated dimensions are filled into dimtemp to dimtemp5 in the order they are met.
            If OBJ.objectname.ToString = "AcDbRotatedDimension" Then
                If objanz = 0 Then
                    dimtemp = OBJ
                Else
                    If objanz = 1 Then
                        dimtemp2 = OBJ
                    Else
                        If objanz = 2 Then
                            dimtemp3 = OBJ
                        Else
                            If objanz = 3 Then
                                dimtemp4 = OBJ

                            Else
                                If objanz = 4 Then
                                    dimtemp5 = OBJ
                                End If
                            End If
                        End If
                    End If
                End If


                objanz = objanz + 1

            End If

            ' Every object goes through Attriloop, dimension or not; objects that are not blocks
            ' fail inside it and are dropped by its empty Catch.
            Attriloop(OBJ)


        Next
        Label8.Text = OtherBlockname

        Me.Cursor = Windows.Forms.Cursors.Default


        GetHole = False
        myDoc.Regen(ZcRegenType.zcActiveViewport)
    End Sub
    ''' <summary>
    ''' Splits Bodim at semicolons into Durchmesser, DurchmesserRohr, Rohrstärke, StartwertZ1,
    ''' EndwertZ1, Gefaelle, GefaelleProz, StartH, EndH, StartH1, EndH1, Einbauhöhe, StartH, EndH
    ''' and n, in that order. A field that IsNumeric rejects leaves its variable at 0.
    ''' </summary>
    Sub GetDiam()
        Dim n As Double
        Dim werk As String
        Dim Durchmesser As Double = 0.0
        Dim DurchmesserRohr As Double = 0.0
        Dim Rohrstärke As Double = 0.0
        Dim Einbauhöhe As Double = 0.0
        Dim StartwertZ1 As Double
        Dim EndwertZ1 As Double
        Dim Gefaelle As Double
        Dim GefaelleProz As Double
        Dim StartH As Double
        Dim EndH As Double
        Dim StartA As Double
        Dim StartH1 As Double
        Dim EndH1 As Double
        werk = ""
        ' Mid is 1-based and IndexOf is 0-based. For "12;30;…" IndexOf gives 2, Mid(…,1,2) takes
        ' "12", and Mid(…,IndexOf+2) below starts at character 4, just after the semicolon.
        werk = Mid(Bodim, 1, Bodim.IndexOf(";"))
        If IsNumeric(werk) Then
            Durchmesser = Convert.ToDouble(werk)
        End If
        ' If fewer semicolons are left than fields to read, IndexOf returns -1, and Mid with a
        ' negative length raises an ArgumentException that nothing here catches.
        Dim werk1 As String = Mid(Bodim, Bodim.IndexOf(";") + 2)
        'DurchmesserRohr
        werk = Mid(werk1, 1, werk1.IndexOf(";"))
        If IsNumeric(werk) Then
            DurchmesserRohr = Convert.ToDouble(werk)
        End If
        ' Each step cuts werk1 down to the text after its next semicolon, so the fields are
        ' consumed strictly in order and the position of a value decides its meaning.
        werk1 = Mid(werk1, werk1.IndexOf(";") + 2)

        werk = Mid(werk1, 1, werk1.IndexOf(";"))
        If IsNumeric(werk) Then

            Rohrstärke = Convert.ToDouble(werk)

        End If
        werk1 = Mid(werk1, werk1.IndexOf(";") + 2)


        werk = Mid(werk1, 1, werk1.IndexOf(";"))
        If IsNumeric(werk) Then

            StartwertZ1 = Convert.ToDouble(werk)

        End If
        werk1 = Mid(werk1, werk1.IndexOf(";") + 2)


        werk = Mid(werk1, 1, werk1.IndexOf(";"))
        If IsNumeric(werk) Then

            EndwertZ1 = Convert.ToDouble(werk)

        End If
        werk1 = Mid(werk1, werk1.IndexOf(";") + 2)


        werk = Mid(werk1, 1, werk1.IndexOf(";"))
        If IsNumeric(werk) Then

            Gefaelle = Convert.ToDouble(werk)

        End If
        werk1 = Mid(werk1, werk1.IndexOf(";") + 2)


        werk = Mid(werk1, 1, werk1.IndexOf(";"))
        ' From here some fields go through Convert.ToInt16, which parses the string as a whole
        ' number within Int16 range. A value such as "2.5" passes IsNumeric but raises a
        ' FormatException.
        If IsNumeric(werk) Then

            GefaelleProz = Convert.ToInt16(werk)

        End If
        werk1 = Mid(werk1, werk1.IndexOf(";") + 2)


        werk = Mid(werk1, 1, werk1.IndexOf(";"))
        If IsNumeric(werk) Then

            StartH = Convert.ToInt16(werk)

        End If
        werk1 = Mid(werk1, werk1.IndexOf(";") + 2)


        werk = Mid(werk1, 1, werk1.IndexOf(";"))
        If IsNumeric(werk) Then

            EndH = Convert.ToInt16(werk)

        End If

        werk1 = Mid(werk1, werk1.IndexOf(";") + 2)


        werk = Mid(werk1, 1, werk1.IndexOf(";"))
        If IsNumeric(werk) Then

            StartH1 = Convert.ToInt16(werk)
        End If
        werk1 = Mid(werk1, werk1.IndexOf(";") + 2)


        werk = Mid(werk1, 1, werk1.IndexOf(";"))
        If IsNumeric(werk) Then

            EndH1 = Convert.ToInt16(werk)

        End If
        werk1 = Mid(werk1, werk1.IndexOf(";") + 2)


        werk = Mid(werk1, 1, werk1.IndexOf(";"))
        If IsNumeric(werk) Then

            Einbauhöhe = Convert.ToDouble(werk)

        End If
        werk1 = Mid(werk1, werk1.IndexOf(";") + 2)


        werk = Mid(werk1, 1, werk1.IndexOf(";"))
        If IsNumeric(werk) Then

            StartH = Convert.ToInt16(werk)

        End If
        werk1 = Mid(werk1, werk1.IndexOf(";") + 2)


        werk = Mid(werk1, 1, werk1.IndexOf(";"))
        If IsNumeric(werk) Then

            EndH = Convert.ToInt16(werk)

        End If
        werk1 = Mid(werk1, werk1.IndexOf(";") + 2)


        ' Whatever remains after the last semicolon is taken whole as the final field.
        werk = (werk1)
        If IsNumeric(werk) Then

            n = werk.ToString
        End If
        StartA = 0
        StartH1 = 0
    End Sub
    ''' <summary>
    ''' block is typed Object, so each member call is late-bound. An object without GetAttributes or
    ''' insertionpoint throws at once, and the empty Catch leaves the fields set before the failure
    ''' as they are.
    ''' </summary>
    Sub Attriloop(block)
        Try
            Dim i
            Dim AttVal = block.GetAttributes
            Dim Blk As ZcadBlockReference = block
            ' P1 takes the insertion point of each picked block until GetInsertionPoints replaces
            ' it with the first picked point.
            P1 = Blk.insertionpoint
            ObjTemp = block
            Dim Blkdef As ZcadBlockReference = Nothing
            If Blk.ObjectName = "AcDbBlockReference" Then
                Blkdef = Blk
                Dim nameBlock As String = Blkdef.EffectiveName

                    ' A name shorter than two characters makes Substring throw, so such a block is
                    ' skipped by the Catch.
                    If nameBlock.Substring(0, 2) = "BO" Or nameBlock.Substring(0, 2) = "SL" Then
                        Dim bdef As ZcadBlock = myDoc.Blocks.Item(nameBlock)
                        If Blkdef.HasAttributes Then
                            i = Blkdef.GetAttributes()
                            BlkName01 = nameBlock
                            ' Index 6 needs at least seven attributes. With fewer, the Catch
                            ' leaves BlkName01 already set while Bodim keeps its earlier text.
                            Bodim = i(6).textstring
                            OtherBlock = 0
                            ' Outside BtnPickBore's pick the attribute text is stored, but no
                            ' event is raised.
                            If GetHole = True Then


                            RaiseEvent GetAttri(Bodim)
                            End If
                        Else
                            ' A BO or SL block without attributes is treated like any other block.
                            OtherBlock = 1
                            OtherBlockname = nameBlock


                        End If

                    Else
                        ' Any other block name goes into OtherBlockname, which Execute uses while
                        ' OtherBlock is 1.
                        Dim bdef As ZcadBlock = myDoc.Blocks.Item(nameBlock)
                        OtherBlockname = nameBlock
                        OtherBlock = 1


                    End If

            End If


        Catch : End Try
    End Sub


    ''' <summary>
    ''' Attaches to an already running ZWCAD instance through GetObject without a path, so it starts
    ''' none. On error 429, myApp and myDoc keep their earlier values (Nothing before the first
    ''' success), and the callers go on with them.
    ''' </summary>
    Sub ACADINIT()
        On Error GoTo L0
        myApp = GetObject(, "ZWCAD+.Application")

        If Not myApp.Visible Then

        End If
        myDoc = myApp.ActiveDocument
L0:
        Select Case Err.Number
            Case 0
            Case 429 ' ACAD not running
                Exit Sub
            Case Else 'Some other error
                Err.Clear()

        End Select
    End Sub
    ''' <summary>
    ''' Gets the angle by drawing a temporary line from P1 to P2, reading its Angle and deleting the
    ''' line. On any error it shows the error number and returns Nothing, which the caller's Double
    ''' turns into 0. W2 is set to a full turn here, but BtnDraw overwrites it from txtWinkel before
    ''' use.
    ''' </summary>
    Function Winkel()
        Dim LineW As ZcadLine
        On Error GoTo L0

        LineW = myDoc.ModelSpace.AddLine(P1, P2)
        Winkel = LineW.Angle
        W2 = DegToRad(360)
        LineW.Delete()
L0:
        Select Case Err.Number
            Case 0
            Case Else 'Some other error
                MsgBox(Err.Number & Space(1) & Err.Description, vbSystemModal + vbCritical, Err.Description & " - Winkel")
                Err.Clear()

        End Select

    End Function
    ''' <summary>
    ''' Chooses the block to draw, then starts the two-point pick that sets length, angle and the
    ''' recalculation.
    ''' </summary>
    Public Sub Execute(ByVal Blkname As String)

        If OtherBlock = 0 Then
            BlkName01 = Blkname

        Else
            BlkName01 = OtherBlockname

        End If

        GetInsertionPoints()
    End Sub

    ''' <summary>
    ''' Asks for two points and derives L1 and W from them, then recalculates the row for the
    ''' current mode.
    ''' </summary>
    Sub GetInsertionPoints()

        ACADINIT()

        Try
            P1 = myDoc.Utility.GetPoint(, txFirstPoint)
            If P1 Is Nothing Then
                Exit Sub
            End If
            ' The first point is translated from world to UCS coordinates before it serves as the
            ' base point for the second pick.
            Dim twcToUcs As Double() = myDoc.Utility.TranslateCoordinates(P1, ZcCoordinateSystem.zcWorld, ZcCoordinateSystem.zcUCS, 0)
            P2 = myDoc.Utility.GetPoint(twcToUcs, txlastDrillPoint)

            If P2 Is Nothing Then
                Exit Sub
            End If
            ' Rounding to four decimals means length and angle are computed from the rounded
            ' points.
            P1(0) = Math.Round(P1(0), 4)
            P1(1) = Math.Round(P1(1), 4)
            P1(2) = Math.Round(P1(2), 4)
            P2(0) = Math.Round(P2(0), 4)
            P2(1) = Math.Round(P2(1), 4)
            P2(2) = Math.Round(P2(2), 4)


            W = Winkel()

            Dim LineS As ZcadLine
            ' The length is read the same way as the angle, from a temporary line that is deleted
            ' again.
            LineS = myDoc.ModelSpace.AddLine(P1, P2)
            L1 = LineS.Length
            LineS.Delete()
            ' Writing Text5 fires Text5_KeyDown, which parses the box back into L1.
            Text5.Text = L1.ToString

            ' Called directly with Nothing arguments to rerun the calculation for the mode already
            ' selected.
            ComboBox1_SelectedIndexChanged(Nothing, Nothing)
        Catch ex As Exception
            ' Any exception from picking or measuring ends here with txWrongPoints.
            MsgBox(txWrongPoints, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal)

        End Try

    End Sub
    ''' <summary>
    ''' Mode 0: the spacing comes from Text4, and whatever length is left over is split equally onto
    ''' the start and end distance.
    ''' </summary>
    Sub BerechnenVerteilen()
        '***************************************************
        'Berechnung wenn Verteilt werden soll
        '***************************************************

        'Anzahl
        Dim Anzahl As Double
        'Abstand
        Dim Ra1 As Double
        Dim Ra2 As Double
        Dim xAnzahl As Double
        Dim xra As Double = 0.0#
        Dim xrest As Double = 0.0#
        Dim Laenge As Double
        Anzahl = ParseLocalDouble(Text1.Text)
        Ra1 = ParseLocalDouble(Text2.Text)
        xAnzahl = ParseLocalDouble(Text3.Text)
        xra = ParseLocalDouble(Text4.Text)
        Text5.Text = Strings.Format(L1.ToString, "")
        Laenge = ParseLocalDouble(Text5.Text)
        XDim = 0.0
        If inbearb = 0 Then
            ' Example: L=1000 and spacing 300 give 1000/300+1 = 4.33, truncated to 4 holes; the
            ' rest is 1000-900 = 100, so start and end distance are 50 each.
            xAnzahl = Laenge / xra + 1.0
            xAnzahl = Fix(xAnzahl)
            xrest = Laenge - xra * (xAnzahl - 1)
            ' A rest of exactly 0 happens when the spacings fill the length, such as L=900 with
            ' spacing 300. One hole is then dropped and the rest becomes 300, so the holes sit at
            ' 150, 450 and 750.
            If xrest = 0.0 Then
                xAnzahl = xAnzahl - 1
                xrest = Laenge - xra * (xAnzahl - 1)
            End If
            ' Anzahl is written to Text1, so in this method it holds the start distance, not a
            ' count.
            Anzahl = xrest / 2
            Ra1 = xrest / 2
        End If
        ' Start edited: the end distance is forced equal to it. Example: L=1000, start 100 and
        ' count 4 give a spacing of 800/3, shown as 266.67.
        If inbearb = 1 Then

            xAnzahl = Fix(xAnzahl)
            Ra1 = Anzahl
            xrest = Laenge - (Anzahl + Ra1)
            ' With a count of 1 the divisor is 0; Double division then gives a non-finite value
            ' instead of an exception, and that value goes into Text4.
            xra = xrest / (xAnzahl - 1)

        Else
            ' End edited: both edge distances are kept as typed, and the spacing fills the length
            ' between them.
            If inbearb = 2 Then
                xrest = Laenge - (Anzahl + Ra1)
                xra = xrest / (xAnzahl - 1)
            Else
                If inbearb = 3 Then
                    xAnzahl = Fix(xAnzahl)
                    xra = (Laenge - (Anzahl + Ra1)) / (xAnzahl - 1)

                Else
                    ' Spacing edited: it only sets the count. Example: L=1000, edges of 50 and
                    ' spacing 250 give 900/250+1 = 4.6, truncated to 4 holes, and the spacing is
                    ' rewritten as 900/3 = 300.
                    If inbearb = 4 Then
                        xAnzahl = (Laenge - (Anzahl + Ra1)) / xra
                        xAnzahl = xAnzahl + 1
                        xAnzahl = Fix(xAnzahl)

                        xra = (Laenge - (Anzahl + Ra1)) / (xAnzahl - 1)
                        xrest = xra * (xAnzahl - 1)
                        xrest = Laenge - xrest
                    End If
                End If
            End If
        End If
        ' Act is False while the boxes are written, so their TextChanged handlers do not start the
        ' recalculation again from values only partly written.
        Act = False
        ' Values are rounded to two decimals for display only; the next calculation parses these
        ' rounded texts.
        Text1.Text = Math.Round(Anzahl, 2)
        Text2.Text = Math.Round(Ra1, 2)
        Text3.Text = Math.Round(xAnzahl, 2)
        Text4.Text = Math.Round(xra, 2)
        Act = True
    End Sub
    ''' <summary>
    ''' Modes 1 to 3: Text1 and Text2 are the edge distances, Text3 the hole count and Text4 the
    ''' spacing. Full spacings are kept, and the leftover gap shorter than one spacing goes into
    ''' XDim.
    ''' </summary>
    Sub BerechnenRestLinksoderRechts()

        Dim Abstand As Double
        Dim Abstand1 As Double
        Dim Anzahl1 As Double
        Dim xAbstand1 As Double
        Dim xrest As Double = 0.0#
        Dim xra As Double = 0.0#
        Dim Laenge As Double
        Abstand = ParseLocalDouble(Text1.Text)
        Abstand1 = ParseLocalDouble(Text2.Text)
        Anzahl1 = ParseLocalDouble(Text3.Text)
        xAbstand1 = ParseLocalDouble(Text4.Text)
        Text5.Text = Strings.Format(L1.ToString, "")
        Laenge = ParseLocalDouble(Text5.Text)
        ' A typed count leaves no remainder, so none is kept from the previous calculation.
        XDim = 0.0
        If inbearb = 0 Then

            ' Example: L=1000, edges of 50 and spacing 250 give 900/250 = 3.6, truncated to 3
            ' gaps; xrest = 1000-750 = 250 and XDim = 250-100 = 150, so the count becomes 3+1+1 =
            ' 5 holes.
            Anzahl1 = (Laenge - (Abstand + Abstand1)) / xAbstand1
            Anzahl1 = Fix(Anzahl1)
            xrest = Laenge - xAbstand1 * Anzahl1
            XDim = xrest - (Abstand + Abstand1)
            ' xrest reaches 0 only when the spacings alone fill the whole length; one spacing is
            ' then given back and the remainder is worked out again.
            If xrest = 0.0 Then
                Anzahl1 = Anzahl1 - 1
                xrest = Laenge - xAbstand1 * Anzahl1
                XDim = xrest - (Abstand + Abstand1)
            End If
            ' A positive XDim is one more gap and so one more hole; the following +1 turns the
            ' number of gaps into a number of holes.
            If XDim > 0 Then
                Anzahl1 = Anzahl1 + 1
            End If
            Anzahl1 = Anzahl1 + 1
        End If
        If inbearb = 1 Then
            ' Start edited: the end distance is forced equal to it before the count is worked out,
            ' as in the fresh case.
            Abstand1 = Abstand
            Anzahl1 = (Laenge - (Abstand + Abstand1)) / xAbstand1
            Anzahl1 = Fix(Anzahl1)
            xrest = Laenge - xAbstand1 * Anzahl1
            XDim = xrest - (Abstand + Abstand1)
            If XDim > 0 Then
                Anzahl1 = Anzahl1 + 1
            End If
            Anzahl1 = Anzahl1 + 1

        Else
            If inbearb = 2 Then
                Anzahl1 = (Laenge - (Abstand + Abstand1)) / xAbstand1
                Anzahl1 = Fix(Anzahl1)
                xrest = Laenge - xAbstand1 * Anzahl1
                XDim = xrest - (Abstand + Abstand1)
                If XDim > 0 Then
                    Anzahl1 = Anzahl1 + 1
                End If
                Anzahl1 = Anzahl1 + 1
            Else
                ' Count edited: the spacing is spread over the inner length, for example L=1000,
                ' edges of 50 and a count of 4 give 900/3 = 300.
                If inbearb = 3 Then
                    Anzahl1 = Fix(Anzahl1)

                    xAbstand1 = (Laenge - (Abstand + Abstand1)) / (Anzahl1 - 1)
                Else
                    If inbearb = 4 Then
                        ' Spacing edited: as in the fresh case, but XDim is taken directly and the
                        ' count is not reduced when the fit is exact.
                        Anzahl1 = (Laenge - (Abstand + Abstand1)) / xAbstand1

                        Anzahl1 = Fix(Anzahl1)
                        XDim = Laenge - (Abstand + Abstand1) - Anzahl1 * xAbstand1
                        Anzahl1 = Anzahl1 + 1
                        If XDim > 0 Then
                            Anzahl1 = Anzahl1 + 1
                        End If

                    End If
                End If
            End If
        End If
        ' In "Restmass links und rechts" mode with a remainder, the remainder is split over both
        ' ends. That adds one gap and so one hole. A typed count leaves no remainder, so it stays
        ' as entered.
        If comboselect = 3 And XDim > 0 Then Anzahl1 = Anzahl1 + 1
        ' The boxes are written with Act off, as in BerechnenVerteilen.
        Act = False
        Text1.Text = Math.Round(Abstand, 2)
        Text2.Text = Math.Round(Abstand1, 2)
        Text3.Text = Math.Round(Anzahl1, 2)
        Text4.Text = Math.Round(xAbstand1, 2)
        Act = True
    End Sub
    ''' <summary>
    ''' Each of the four handlers records which box changed in inbearb and reruns the calculation
    ''' for the current mode; while Act is False, code is writing the boxes and they do nothing.
    ''' </summary>
    Private Sub Text1_KeyDown() Handles Text1.TextChanged
        If Not Act Then Exit Sub
        inbearb = 1
        ComboBox1_SelectedIndexChanged(Nothing, Nothing)
    End Sub
    Private Sub Text2__KeyDown() Handles Text2.TextChanged
        If Not Act Then Exit Sub
        inbearb = 2
        ComboBox1_SelectedIndexChanged(Nothing, Nothing)
    End Sub
    Private Sub Text3_KeyDown() Handles Text3.TextChanged
        If Not Act Then Exit Sub
        inbearb = 3
        ComboBox1_SelectedIndexChanged(Nothing, Nothing)
    End Sub
    Private Sub Text4_KeyDown() Handles Text4.TextChanged
        If Not Act Then Exit Sub
        inbearb = 4
        ComboBox1_SelectedIndexChanged(Nothing, Nothing)
    End Sub
    Private Sub Text5_KeyDown() Handles Text5.TextChanged
        ' L1 follows every change of the length box, so a typed length is used by the next
        ' calculation.
        L1 = Convert.ToDouble(Text5.Text)
    End Sub
    ''' <summary>
    ''' Averages the start and end distance into both boxes, so 40 and 60 become 50 each. Act is
    ''' off, so no recalculation follows and count and spacing stay as they were.
    ''' </summary>
    Private Sub BtnSpace_Click(sender As Object, e As EventArgs)
        Dim begsumme As Double
        Dim endsumme As Double
        Dim wert As String
        Act = False
        begsumme = ParseLocalDouble(Text1.Text)
        endsumme = ParseLocalDouble(Text2.Text)

        Dim zwischensumme As Double
        zwischensumme = (begsumme + endsumme) / 2
        zwischensumme = Math.Round(zwischensumme, 2)
        wert = Convert.ToString(zwischensumme)
        Text1.Text = wert
        Text2.Text = wert
        Act = True
    End Sub

    ''' <summary>
    ''' Recalculates for the stored mode and then raises GetBlock for whoever subscribes.
    ''' </summary>
    Private Sub BtnPoints_Click() Handles BtnPoints.Click
        ' Assigning the index ComboBox1 already has raises no SelectedIndexChanged, so the handler
        ' is also called directly.
        ComboBox1.SelectedIndex = comboselect
        ComboBox1_SelectedIndexChanged(Nothing, Nothing)

        RaiseEvent GetBlock()
    End Sub

    ''' <summary>
    ''' Inserts the row of blocks into a new group, then adds dimensions if CBBemassung is checked.
    ''' </summary>
    Private Sub BtnDraw_Click(sender As Object, e As EventArgs) Handles BtnDraw.Click

        Try

            Dim ax As Object = Nothing
            Dim start As Double = Convert.ToDouble(Text1.Text)
            Dim ende As Double = Convert.ToDouble(Text2.Text)
            Dim hohl As Double = Convert.ToDouble(Text6.Text)
            Dim ri As Integer = 1
            Dim XDimdou As Double = Convert.ToDouble(XDim)
            If Not XDimdou = 0 Then ri = 2
            Dim brhoz As Integer = Convert.ToInt16(Text3.Text)
            Dim abvoz As Double = Text4.Text
            Dim TextBlock(0) As ZcadEntity
            Dim GroupArrayTemp As Object
            Dim b As Object = New Object

            Dim strActiveLay As String = ""


            ' USERI1 is a per-drawing integer variable used here as a counter, so each draw gets a
            ' distinct group name together with the time stamp.
            GroupArrayTemp = myDoc.GetVariable("USERi1")
            myDoc.SetVariable("USERi1", GroupArrayTemp + 1)

            ReDim objEnts(0)


            AcGrpSection = myDoc.Groups.Add("LR" & GroupArrayTemp & "_" & Strings.Format(Now, "yyMMddHHmmss"))

            Dim a(2) As Double
            a(0) = 0.0#

            a(1) = 0.0#

            a(2) = 0.0#
            Dim BasePoint(2) As Double

            ' Blocks are laid out along +X from P1: the first sits at the start distance along X
            ' and at the Text6 offset along Y. Rotate about P1 by W then swings each one onto the
            ' picked line; with P1 at (0,0), W of 90° and start 50, the block goes from (50,0) to
            ' (0,50).
            BasePoint(0) = P1(0) + start
            BasePoint(1) = P1(1) + hohl
            BasePoint(2) = P1(2)
            For Each Block2 As Object In myDoc.Blocks
                If Block2.name = BlkName01 Then

                    ax = Block2
                End If

            Next
            Dim ValueofWZ As Double = 0.0


            Dim strWinkel As String

            strWinkel = txtWinkel.Text
            ' txtWinkel is in degrees; W2 turns each block about its own insertion point,
            ' separately from the row angle W.
            W2 = DegToRad(ParseLocalDouble(strWinkel))


            Dim ForwardWert As Double = 0.0
            ' ForwardWert is the gap that follows hole j1, so it moves the base point for the next
            ' insertion. In mode 0 every gap is the spacing.
            For j1 As Integer = 0 To brhoz - 1
                Dim objBlock As ZcadBlockReference = myDoc.ModelSpace.InsertBlock(BasePoint, BlkName01, 1, 1, 1, W2)
                If comboselect = 0 Then
                    ForwardWert = abvoz
                ElseIf comboselect = 1 Then
                    If j1 = 0 Then
                        If XDim > 0 Then
                            ForwardWert = XDim
                        Else
                            ForwardWert = abvoz
                        End If
                    Else
                        If j1 > 0 Then
                            ForwardWert = abvoz
                        End If
                    End If
                ElseIf comboselect = 2 Then
                    If XDim > 0 Then
                        If Not j1 = brhoz - 2 Then
                            ForwardWert = abvoz
                        Else
                            ForwardWert = XDim
                        End If

                    Else
                        ForwardWert = abvoz
                    End If
                ElseIf comboselect = 3 Then
                    If XDim > 0 Then
                        If j1 = brhoz - 2 Then
                            ForwardWert = XDim / 2
                        ElseIf j1 = 0 Then
                            ForwardWert = XDim / 2
                        Else
                            ForwardWert = abvoz
                        End If
                    Else
                        ForwardWert = abvoz
                    End If
                End If
                ' ReDim Preserve copies the array on each insertion to keep all blocks of this
                ' draw.
                ReDim Preserve objEnts(UBound(objEnts) + 1)
                objEnts(UBound(objEnts)) = objBlock
                BasePoint(0) = BasePoint(0) + ForwardWert
                BasePoint(1) = BasePoint(1)
                BasePoint(2) = BasePoint(2)
                ' Each block joins the group one at a time through a one-element array.
                TextBlock(0) = objBlock

                AcGrpSection.AppendItems(TextBlock)
                AcGrpSection.Update()
                ' The rotation is applied after insertion, so the base points above never need the
                ' angle.
                objBlock.Rotate(P1, W)
                objBlock.Update()

                ' In VB a String compared with Nothing also matches "", so an empty OtherLayer
                ' leaves the block on the layer it was inserted on.
                If Not OtherLayer = Nothing Then
                    objBlock.Layer = OtherLayer
                End If
            Next

        Catch ex As Exception
            MsgBox(txWrongPoints, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal)
        End Try


        ' Runs even after the Catch above, using whichever group AcGrpSection holds at that
        ' moment.
        If CBBemassung.CheckState = CheckState.Checked Then Bemassung()




    End Sub
    ''' <summary>
    ''' Adds an overall dimension, the two edge distances, one chained dimension per gap and the
    ''' Text6 offset. Each is drawn horizontally from P1 and rotated by W, exactly like the blocks.
    ''' </summary>
    Private Sub Bemassung()
        Dim dtxt As Short
        Dim dTextR As Short
        Dim d As Double
        Dim dimObj1 As ZcadDimension = Nothing
        Dim dimObj2 As ZcadDimension = Nothing

        Dim dimObj3 As ZcadDimension = Nothing

        Dim dimObj4 As ZcadDimension = Nothing
        Dim dimObj5 As ZcadDimension = Nothing
        Dim dimObj6 As ZcadDimension = Nothing

        Dim Target(2) As Double

        Dim arrayEnts() As ZcadEntity
        Dim Point1(2) As Double
        Dim Point2(2) As Double
        Dim Point3(2) As Double

        Dim dist(2) As Double
        Dim bDist(2) As Double
        Dim moveVect(2) As Double
        Dim wallDist(2) As Double

        Dim Point4(2) As Double
        Dim Point5(2) As Double
        Dim Point6(2) As Double
        Dim Point7(2) As Double
        Dim Point8(2) As Double
        Dim cDist(2) As Double
        Dim cPoint1(2) As Double
        Dim cPoint2(2) As Double
        Dim rDist(2) As Double
        Dim dimBase(2) As Double

        Dim StartHoledim As Double

        Dim deby As Double = ParseLocalDouble(Text1.Text)
        Dim deby2 As Double = ParseLocalDouble(Text2.Text)

        Dim bremsW1 As Double = ParseLocalDouble(Text3.Text)


        Dim bremsO1 As Double = ParseLocalDouble(Text4.Text)
        Dim LUL As Double = ParseLocalDouble(Text5.Text)    'Länge


        Dim Hohlkante As Double = ParseLocalDouble(Text6.Text)

        Dim scaledouble As Double
        Dim rGB As Integer

        Dim dimInFo As Object


        ' The count of holes becomes the count of gaps, which sets how many chained dimensions the
        ' loop draws.
        bremsW1 = bremsW1 - 1
        ReDim arrayEnts(0)
        Dim entList As New ArrayList

        Try
            ' ACADVER and "19.0" are compared as strings. Depending on the result, the scale comes
            ' from the annotation scale or from DIMSCALE.
            If (myDoc.GetVariable("ACADVER") > "19.0") Then
                scaledouble = 1 / myDoc.GetVariable("CANNOSCALEVALUE")

            Else
                scaledouble = 1 * myDoc.GetVariable("DIMSCALE")
            End If


            Dim styleOBJ As ZcadDimStyle
            styleOBJ = myDoc.ActiveDimStyle
            d = myDoc.GetVariable("DIMDLI")

            ' Example: DIMDLI 3.75 and scale 1 give dtxt = CShort(11.25) = 11 and dTextR =
            ' CShort(7.25) = 7. The overall dimension therefore sits one line step further from
            ' the line than the chain.
            dtxt = CShort(d * 3 * scaledouble)
            dTextR = CShort(dtxt - scaledouble * d)

            '**************************************************
            'Bemassung Linienabstand
            '**************************************************

            Point1(0) = P1(0)
            Point1(1) = P1(1)
            Point1(2) = P1(2)
            Point3(0) = P1(0) + L1
            Point3(1) = P1(1)
            Point3(2) = P1(2)
            wallDist(0) = P1(0)
            wallDist(1) = (P1(1) - dtxt)
            wallDist(2) = P1(2)
            ' The overall dimension spans L1 from P1, placed dtxt below it before the rotation.
            dimObj1 = myDoc.ModelSpace.AddDimRotated(Point3, Point1, wallDist, DegToRad(0))
            dimObj1.Layer = "DIM_Auto_ISO-N"
            dimObj1.Update()
            dimObj1.Rotate(P1, W)
            entList.Add(dimObj1)
            ' Point4 is the first hole, including the Text6 offset, so the start dimension
            ' measures to where the first block was inserted.
            Point4(0) = P1(0) + deby
            Point4(1) = P1(1) + Hohlkante
            Point4(2) = P1(2)

            Point5(0) = P1(0)
            Point5(1) = P1(1)
            Point5(2) = P1(2)
            dist(0) = P1(0)
            dist(1) = (P1(1) - dTextR)
            dist(2) = P1(2)
            ' A start distance of 0 would give a zero-length dimension, so none is drawn.
            If Not Point4(0) = Point5(0) Then
                dimObj2 = myDoc.ModelSpace.AddDimRotated(Point5, Point4, dist, DegToRad(0))
                dimObj2.Layer = "DIM_Auto_ISO-N"
                dimObj2.Update()
                dimObj2.Rotate(P1, W)
                entList.Add(dimObj2)
            End If
            ' The end distance is measured back from the end of the line; it is likewise skipped
            ' when it is 0.
            Point6(0) = Point3(0) - deby2
            Point6(1) = Point3(1)
            Point6(2) = Point3(2)

            If Not Point3(0) = Point6(0) Then
                dimObj3 = myDoc.ModelSpace.AddDimRotated(Point3, Point6, dist, DegToRad(0))
                dimObj3.Layer = "DIM_Auto_ISO-N"
                dimObj3.Update()
                dimObj3.Rotate(P1, W)
                entList.Add(dimObj3)

            End If

            Dim dimlinks As Double = 0
            Dim dimrechts As Double = 0
            ' dimlinks is the offset of the gap's start from the first hole, and dimrechts is the
            ' gap's width; dimlinks grows by one spacing per pass.
            For j As Integer = 1 To bremsW1

                If comboselect = 0 Or comboselect = 1 Then
                    If XDim > 0 Then

                        If j = 1 Then
                            dimrechts = XDim
                        ElseIf j = 2 Then
                            ' At j=2, dimlinks is reset to XDim because the first gap was XDim and
                            ' not a spacing. With XDim 150 and spacing 250, the chain is [50,200],
                            ' [200,450], [450,700], [700,950].
                            dimrechts = bremsO1
                            dimlinks = XDim
                        Else
                            dimrechts = bremsO1
                        End If
                    Else

                        dimrechts = bremsO1
                    End If
                ElseIf comboselect = 2 Then
                    If XDim > 0 Then
                        If j = 1 Then
                            dimrechts = bremsO1
                        ElseIf j = bremsW1 Then
                            dimrechts = XDim
                        Else
                            dimrechts = bremsO1
                        End If

                    Else

                        dimrechts = bremsO1
                    End If
                ElseIf comboselect = 3 Then
                    ' Remainder split: j=1 and j=bremsW1 are XDim/2, and j=2 restarts dimlinks at
                    ' XDim/2. With 6 holes this gives [50,125], [125,375] … [875,950].
                    If XDim > 0 Then
                        If j = 1 Then
                            dimrechts = XDim / 2
                        ElseIf j = 2 Then
                            dimlinks = XDim / 2
                            dimrechts = bremsO1
                        ElseIf j = bremsW1 Then
                            dimrechts = XDim / 2
                        Else
                            dimrechts = bremsO1
                        End If

                    Else

                        dimrechts = bremsO1
                    End If
                End If

                cPoint1(0) = Point1(0) + dimlinks + deby
                cPoint1(1) = Point1(1) + Hohlkante
                cPoint1(2) = Point1(2)

                cPoint2(0) = cPoint1(0) + dimrechts
                cPoint2(1) = cPoint1(1)
                cPoint2(2) = cPoint1(2)

                dimObj5 = myDoc.ModelSpace.AddDimRotated(cPoint2, cPoint1, dist, DegToRad(0))
                dimObj5.Layer = "DIM_Auto_ISO-N"
                dimObj5.Update()
                dimObj5.Rotate(P1, W)
                entList.Add(dimObj5)
                dimlinks = dimlinks + bremsO1
            Next

            ' The offset dimension is drawn vertically at 90°, from P1 to the first hole, left of
            ' the line.
            If Hohlkante > 0 Then

                rDist(0) = Point1(0) - dTextR
                rDist(1) = Point1(1)
                rDist(2) = Point1(2)
                dimObj6 = myDoc.ModelSpace.AddDimRotated(Point1, Point4, rDist, DegToRad(90))
                dimObj6.Layer = "DIM_Auto_ISO-N"
                dimObj6.Update()
                dimObj6.Rotate(P1, W)
                entList.Add(dimObj6)

            End If


            '*************************************
            ReDim arrayEnts(entList.Count - 1)
            For i As Integer = 0 To entList.Count - 1
                arrayEnts(i) = entList(i)
            Next

            ' The dimensions join the group of the last draw. Any exception earlier in the Try
            ' ends the method silently, and dimensions already created stay in the drawing outside
            ' the group.
            AcGrpSection.AppendItems(arrayEnts)
            AcGrpSection.Update()

        Catch ex As Exception
        End Try


    End Sub


    ''' <summary>
    ''' Runs the calculation for the chosen mode and builds a summary of the row; the string
    ''' subtractions rely on implicit conversion of the box texts to numbers.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        Dim adde As Integer
        Dim textadd As Integer
        Dim rihol As Integer
        Dim XDimdou As Double
        Dim XDimint As Double

        Dim XDimd As Double

        If ComboBox1.SelectedIndex = 0 Then
            comboselect = 0

            Text3.Enabled = True
            Text2.Enabled = True
            Text4.Enabled = False
            BerechnenVerteilen()
            ' Example: "50 + 3 x 300 + 50" for 4 holes.
            TextBoxDim.Text = Text1.Text & " + " & (Text3.Text - 1) & " x " & Text4.Text & " + " & Text2.Text
        Else
            If ComboBox1.SelectedIndex = 1 Then
                comboselect = 1

                Text3.Enabled = True
                Text4.Enabled = True
                Text2.Enabled = True
                BerechnenRestLinksoderRechts()
                rihol = 1
                XDimdou = Convert.ToDouble(XDim)
                If Not XDimdou = 0 Then rihol = 2
                ' With a remainder, the count loses two (the XDim gap and the gaps-to-holes step),
                ' so 5 holes show as "50 + 150 + 3 x 250 + 50".
                TextBoxDim.Text = Text1.Text & " + " & XDim.ToString & " + " & Text3.Text - rihol.ToString & " x " & Text4.Text & " + " & Text2.Text

            Else
                If ComboBox1.SelectedIndex = 2 Then
                    comboselect = 2

                    Text3.Enabled = True
                    Text4.Enabled = True
                    Text2.Enabled = True

                    BerechnenRestLinksoderRechts()

                    adde = 1
                    XDimint = Convert.ToDouble(XDim)
                    If Not XDimint = 0 Then adde = 2
                    ' Same count as mode 1, with the remainder written before the end distance:
                    ' "50 + 3 x 250 + 150 + 50".
                    TextBoxDim.Text = Text1.Text & " + " & (Text3.Text - adde.ToString) & " x " & Text4.Text & " + " & XDim.ToString & " + " & Text2.Text


                Else
                    If ComboBox1.SelectedIndex = 3 Then
                        comboselect = 3

                        Text3.Enabled = True
                        Text4.Enabled = True
                        Text2.Enabled = True
                        BerechnenRestLinksoderRechts()
                        textadd = 1

                        XDimd = Convert.ToDouble(XDim)
                        If Not XDimd = 0 Then textadd = 3
                        ' Mode 3 counts one extra hole for the split remainder, so 3 is
                        ' subtracted: 6 holes with XDim 150 give "50 + 75 + 3 x 250 + 75 + 50".
                        TextBoxDim.Text = Text1.Text & " + " & XDim.ToString / 2 & " + " & (Text3.Text - textadd.ToString) & " x " & Text4.Text & " + " & XDim.ToString / 2 & " + " & Text2.Text


                    End If
                End If
            End If
        End If
        ' Any later call without a box edit is a fresh calculation again.
        inbearb = 0


    End Sub


    ''' <summary>
    ''' Steps the block rotation through 0, 90, 180 and 270 and back to 0; an empty box or any other
    ''' number goes to 0.
    ''' </summary>
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click

        Select Case txtWinkel.Text
            Case ""
                txtWinkel.Text = 0
            Case 0
                txtWinkel.Text = 90
            Case 90
                txtWinkel.Text = 180
            Case 180
                txtWinkel.Text = 270
            Case 270
                txtWinkel.Text = 0
            Case Is <> 0
                txtWinkel.Text = 0
            Case Is <> 90
                txtWinkel.Text = 0
            Case Is <> 180
                txtWinkel.Text = 0
            Case Is <> 270
                txtWinkel.Text = 0
        End Select
    End Sub

    ''' <summary>
    ''' Lets the user choose a DWG file to insert as the block, instead of a picked block.
    ''' </summary>
    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        Command4.Enabled = True
        txtWinkel.Enabled = True
        ' Clearing OtherLayer leaves the inserted blocks on the layer they are inserted on, not on
        ' the layer of an earlier pick.
        OtherLayer = Nothing
        Dim strName As String
        Dim openFileDlg As New System.Windows.Forms.OpenFileDialog()

        openFileDlg.Filter = txDrawing & " (*.dwg)|*.dwg"
        openFileDlg.RestoreDirectory = True
        openFileDlg.Title = txSelectFile
        openFileDlg.Multiselect = False
        Dim theSaveToDir As String
        Dim result As DialogResult = openFileDlg.ShowDialog()
        If result = Windows.Forms.DialogResult.OK Then
            Try
                theSaveToDir = openFileDlg.FileName
                ' InsertBlock gets the full path, so a file outside the search path is found; the
                ' block takes the file's name.
                strName = openFileDlg.FileName
                BlkName01 = strName
                OtherBlockname = BlkName01
                ' With OtherBlock at 1, Execute keeps using this path instead of the name it is
                ' passed.
                OtherBlock = 1
                Label8.Text = theSaveToDir

            Catch ex As Exception
                MsgBox(Err.Description, vbSystemModal, txTitle)
                Return
            End Try

        Else
            Return

        End If
    End Sub

    Private Sub Command3_Click_1(sender As Object, e As EventArgs) Handles Command3.Click

    End Sub


    ''' <summary>
    ''' Forgets the chosen block and file and resets the rotation to 0; the next Execute then takes
    ''' the name it is passed.
    ''' </summary>
    Private Sub BtnClear_Click(sender As Object, e As EventArgs) Handles BtnClear.Click
        OtherBlockname = Nothing
        BlkName01 = Nothing
        OtherBlock = 0
        Label8.Text = Nothing
        txtWinkel.Text = "0"
    End Sub
End Class
