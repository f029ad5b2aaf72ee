' Drives a CAD dialog that places a row of holes, threaded holes, slots or a chosen block along a
' line, and can dimension the row. The total length, edge distances and count in the text boxes
' feed berechnen, which derives the spacing T_Mass and only then enables Command1. Command1 turns
' the stored angle into radians, sets the Winkel flag and runs the routine for the checked option.
' Block places one insert plus Teiler more and, when Check1 is ticked, calls Bemassung. Bemassung
' builds aligned dimensions at two offsets taken from the dimension settings, gathers them in
' objEnts and appends them to objGrp.
Option Strict Off
Option Explicit On

Imports ZWCAD
Imports ZwSoft.ZwCAD
Imports ZwSoft.ZwCAD.DatabaseServices.DbObject
Imports ZwSoft.ZwCAD.EditorInput
Imports Microsoft.VisualBasic.PowerPacks
Partial Public Class frmLO1
    Inherits System.Windows.Forms.Form

	Public Const Pi As Double = 3.141592653589793

	''' <summary>
	''' Label8 is the source of the block name: Combo1 and Command3 write to it, and Block passes
	''' its text to InsertBlock.
	''' </summary>
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents _Shape1_3 As Microsoft.VisualBasic.PowerPacks.RectangleShape
	Public WithEvents _Option1_2 As System.Windows.Forms.RadioButton
	Public WithEvents _Shape1_2 As Microsoft.VisualBasic.PowerPacks.RectangleShape
	Public WithEvents Label5 As System.Windows.Forms.Label

	''' <summary>
	''' Choosing an entry copies its text into Label8, so that entry becomes the block name Block
	''' inserts.
	''' </summary>
	Private Sub Combo1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo1.SelectedIndexChanged
		Label8.Text = Combo1.Text
	End Sub

	''' <summary>
	''' The angle is saved to the registry before use, so Form1_Load can restore it next time.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        SaveSetting("M2000", "M2LO", "Winkel", Me.txtWinkel.Text)
		' Degrees become radians here, for example 90 / 180 * Pi = 1.5708; Block later adds this
		' value to radWin.
		BL_Winkel = Val(txtWinkel.Text) / 180 * Pi
		AcadActivate()
        If _Option2_0.Checked Then
            Winkel = True
        End If
        If _Option2_1.Checked Then
            Winkel = False
        End If
        ' The option checks are independent Ifs, so each checked option runs its routine; the
        ' Option handlers try to keep only one checked.
        If _Option1_0.Checked Then
            Loch()
        End If
        If _Option1_1.Checked Then
            GewLoch()
        End If
        If _Option1_2.Checked Then
            Schlitz()
        End If
        If _Option1_3.Checked Then
            Call Block()
        End If
        Cursor.Current = Cursors.Default
	End Sub

	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		Me.Close()
	End Sub

	''' <summary>
	''' Switches the dialog to block mode, then lets the user pick a .dwg file whose full path is
	''' shown in Label8 and later used as the block name.
	''' </summary>
	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
		Dim Name As String
		Dim Path As String
		_Option1_0.Checked = False
		_Option1_1.Checked = False
		_Option1_2.Checked = False
		_Option1_3.Checked = True
		_Shape1_0.Visible = False
		_Shape1_1.Visible = False
		_Shape1_2.Visible = False
		_Shape1_3.Visible = True
		Command4.Enabled = True
        txtWinkel.Enabled = True
		Dim OFDial As New System.Windows.Forms.OpenFileDialog
        OFDial.Filter = txDrawing & " (*.dwg)|*.dwg"
		OFDial.RestoreDirectory = True
		OFDial.Title = txSelectFile
		OFDial.Multiselect = False
		If OFDial.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
			Try
				Path = OFDial.FileName
				Name = OFDial.SafeFileName
				Label8.Text = Path
			Catch exep As Exception
				MsgBox(Err.Description, vbSystemModal, txTitle)
				Exit Sub
			End Try
		Else
			' Cancelling leaves block mode selected but keeps the earlier Label8 text.
			Exit Sub
		End If

	End Sub

	''' <summary>
	''' Steps the angle through 0, 90, 180, 270 and back to 0. An empty box becomes 0, and any other
	''' number also resets to 0 through the first Is &lt;&gt; test.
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
			Case Else
		End Select
	End Sub

	Private Sub Form1_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' TLang is shown with three decimals and serves as the total length that berechnen divides
		' up.
		Me.Text5.Text = (Format(TLang, "0.000")).ToString
		Me.txtWinkel.Text = GetSetting("M2000", "M2LO", "Winkel", 0)
		_Shape1_0.Visible = True
		Command4.Enabled = False
        txtWinkel.Enabled = False
		' Command1 stays disabled until berechnen has produced a spacing once.
		Command1.Enabled = False
        Me.cmbBorhole.Text = "1"
        Me._Option1_0.Checked = True
    End Sub

	''' <summary>
	''' Spacing = (total length - (start edge + end edge)) / count. For example, Text5 = 1000, Text2
	''' = 50, Text3 = 50 and Text4 = 9 give 900 / 9 = 100, and Label5 shows "9 x 100".
	''' </summary>
	Sub berechnen()
		'Berechnet den T-Nutabstand
        On Error GoTo Fehler
        T_Mass = (Val(Me.Text5.Text) - (Val(Me.Text2.Text) + Val(Me.Text3.Text))) / Val(Me.Text4.Text)
        ' Rounding to three decimals keeps the displayed value equal to the one Bemassung and
        ' Block step by.
        T_Mass = Format(T_Mass, "0.000")
        Me.Label5.Text = Text4.Text & " x " & T_Mass
        Command1.Enabled = True
' The label is reached on success too; Err.Number is 0 then, so the Select does nothing.
Fehler:
        Select Case Err.Number
            Case 0
            Case Else
                MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.SystemModal Or MsgBoxStyle.Critical, MsgTitel)
                Err.Clear()
        End Select
    End Sub

	''' <summary>
	''' Each of these four handlers keeps one option checked, highlights its matching shape and
	''' enables the angle controls only for block mode.
	''' </summary>
	Private Sub Option0_CheckedChanged()

		If _Option1_0.Checked Then
			_Option1_1.Checked = False
			_Option1_2.Checked = False
			_Option1_3.Checked = False
			Command4.Enabled = False
            txtWinkel.Enabled = False
            _Shape1_0.Visible = True
			_Shape1_1.Visible = False
			_Shape1_2.Visible = False
			_Shape1_3.Visible = False
		End If
	End Sub

	Private Sub Option1_CheckedChanged()

		If _Option1_1.Checked Then
			_Option1_0.Checked = False
			_Option1_2.Checked = False
			_Option1_3.Checked = False
			Command4.Enabled = False
            txtWinkel.Enabled = False
            _Shape1_0.Visible = False
			_Shape1_1.Visible = True
			_Shape1_2.Visible = False
			_Shape1_3.Visible = False

		End If
	End Sub

	Private Sub Option2_CheckedChanged()
		If _Option1_2.Checked Then
			_Option1_0.Checked = False
			_Option1_1.Checked = False
			_Option1_3.Checked = False
			Command4.Enabled = False
            txtWinkel.Enabled = False
            _Shape1_0.Visible = False
			_Shape1_1.Visible = False
			_Shape1_2.Visible = True
			_Shape1_3.Visible = False

		End If
	End Sub

	Private Sub Option3_CheckedChanged()
		If _Option1_3.Checked Then
			_Option1_0.Checked = False
			_Option1_1.Checked = False
			_Option1_2.Checked = False
			Command4.Enabled = True
            txtWinkel.Enabled = True
            _Shape1_0.Visible = False
			_Shape1_1.Visible = False
			_Shape1_2.Visible = False
			_Shape1_3.Visible = True
			' BlkInDwg runs only when block mode is chosen, under a wait cursor.
			Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
			BlkInDwg()
			Cursor.Current = Cursors.Default

		End If
	End Sub

	''' <summary>
	''' Any call forces the slot option, whatever was checked before.
	''' </summary>
	Private Sub Option2_0_CheckedChanged()
		_Option1_0.Checked = False
		_Option1_1.Checked = False
		_Option1_2.Checked = True
		_Option1_3.Checked = False
	End Sub

	Private Sub Text2_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text2.TextChanged
		' Copying the start distance into the end distance keeps both edges equal by default.
		' Setting Text3 also raises its TextChanged, so berechnen runs twice here.
		Text3.Text = Text2.Text
		berechnen()
	End Sub

	Private Sub Text3_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text3.TextChanged
		berechnen()
	End Sub

	Private Sub Text4_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text4.TextChanged
		' An empty or zero count is refused with a message, because berechnen divides by it.
		If Text4.Text = "" Then
            MsgBox(Me.txNoEmpty, MsgBoxStyle.SystemModal, Me.txTitle)
        ElseIf Val(Text4.Text) = 0 Then
            MsgBox(Me.txNoEmpty, MsgBoxStyle.SystemModal, Me.txTitle)
        Else
            berechnen()
        End If
    End Sub

    Private Sub Text4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text4.Enter
        berechnen()
    End Sub

    '------------------------ Bemassung Lochabstand -----------------------------------------------
    Sub Bemassung()
        Dim i As Short
        Dim j As Short
        Dim xId As Object = Nothing
        Dim Lay_Dim As String
        Dim neuMass As ZWCAD.ZcadDimension
        Dim stPunkt(2) As Double
        Dim enPunkt(2) As Double
        Dim textmass As ZWCAD.ZcadDimStyle
        Dim ErsterPunkt1(2) As Double
        Dim DimLinePoint_Lochreihe(2) As Double
        Dim DimLinePoint_Lochreihe1(2) As Double
        '****************************************  19.02.2011 Error abfangen

        On Error GoTo ErrorHandler

        Dim BmTeiler As Short

        Dim MassTEil As Short

        Dim MSP As Double

        ' DIMSCALE and DIMDLI fix both dimension line offsets. With DIMDLI 3.75 and DIMSCALE 1,
        ' BmTeiler = 11.25, stored in a Short as 11, and MassTEil = 11 - 3.75 = 7.25, stored as 7.
        MSP = Me.myDoc.GetVariable("DIMSCALE")

        textmass = myDoc.ActiveDimStyle

        Dim corr As Double
        corr = Me.myDoc.GetVariable("DIMDLI")
        BmTeiler = corr * 3 * MSP
        MassTEil = (BmTeiler - MSP * corr)


        ' Layer names come from the active style; MBP_Lead2 to MBP_Lead4 all share Lead_2, and
        ' unknown styles use their own name.
        Select Case textmass.Name
            Case "MBP_DIM1"
                Lay_Dim = "DIM_1"
            Case "MBP_DIM2"
                Lay_Dim = "DIM_2"
            Case "MBP_DIM3"
                Lay_Dim = "DIM_3"
            Case "MBP_DIM4"
                Lay_Dim = "DIM_4"
            Case "MBP_Lead1"
                Lay_Dim = "Lead_1"
            Case "MBP_Lead2"
                Lay_Dim = "Lead_2"
            Case "MBP_Lead3"
                Lay_Dim = "Lead_2"
            Case "MBP_Lead4"
                Lay_Dim = "Lead_2"
            Case Else
                Lay_Dim = textmass.Name

        End Select
        Me.BemWinkel(BmTeiler)
        If Lay_Dim = "" Then
            ' An empty style name falls back to layer "0".
            Lay_Dim = 0
        End If

        ' The first dimension spans PT to endPunkt and sits at the larger BmTeiler offset; ABMass
        ' is read after BemWinkel has been called with that offset.
        Call winkel1(PT, endPunkt, Abstand1)
        stPunkt(0) = Me.ErsterPunkt(0) + ABMass.MassA
        stPunkt(1) = Me.ErsterPunkt(1) - ABMass.MassB
        stPunkt(2) = Me.ErsterPunkt(2)
        System.Windows.Forms.Application.DoEvents()
89:
        ' From here on, any error jumps to 90. If objEnts is not yet allocated, UBound fails, 90
        ' creates a one-element array and Resume Next carries on.
        On Error GoTo 90
        i = UBound(objEnts)
        neuMass = myDoc.ModelSpace.AddDimAligned(PT, Me.endPunkt, stPunkt)
        Call myDoc.Layers.Add(Lay_Dim)
        neuMass.Layer = Lay_Dim
        ReDim Preserve objEnts(UBound(objEnts) + 1)
        objEnts(UBound(objEnts)) = neuMass
        ' The chain below uses the smaller MassTEil offset. Each segment starts where the previous
        ' dimension line point ended, with PTw2 and PTw1 as the X and Y step from the last winkel1
        ' call.
        Me.BemWinkel(MassTEil)
        Call Me.winkel1(PT, endPunkt, Abstand1)
        ErsterPunkt1(0) = ErsterPunkt(0)
        ErsterPunkt1(1) = ErsterPunkt(1)
        ErsterPunkt1(2) = ErsterPunkt(2)

        DimLinePoint_Lochreihe(0) = Me.ErsterPunkt(0) + PTw2
        DimLinePoint_Lochreihe(1) = Me.ErsterPunkt(1) + PTw1
        DimLinePoint_Lochreihe(2) = Me.ErsterPunkt(2)

        enPunkt(0) = Me.ErsterPunkt(0) + ABMass.MassA
        enPunkt(1) = Me.ErsterPunkt(1) - ABMass.MassB
        enPunkt(2) = Me.ErsterPunkt(2)

        neuMass = myDoc.ModelSpace.AddDimAligned(ErsterPunkt1, DimLinePoint_Lochreihe, enPunkt)
        ReDim Preserve objEnts(UBound(objEnts) + 1)
        objEnts(UBound(objEnts)) = neuMass
        neuMass.Layer = Lay_Dim

        ' One segment per spacing, so the chain has start edge, Teiler spacings and end edge, with
        ' no gaps.
        For j = 1 To Teiler  'Nutabstände
            Call Me.winkel1(PT, endPunkt, T_Mass)
            ErsterPunkt1(0) = DimLinePoint_Lochreihe(0)
            ErsterPunkt1(1) = DimLinePoint_Lochreihe(1)
            ErsterPunkt1(2) = DimLinePoint_Lochreihe(2)
            DimLinePoint_Lochreihe(0) = DimLinePoint_Lochreihe(0) + PTw2
            DimLinePoint_Lochreihe(1) = DimLinePoint_Lochreihe(1) + PTw1
            DimLinePoint_Lochreihe(2) = DimLinePoint_Lochreihe(2)
            enPunkt(0) = Me.ErsterPunkt(0) + ABMass.MassA
            enPunkt(1) = Me.ErsterPunkt(1) - ABMass.MassB
            enPunkt(2) = Me.ErsterPunkt(2)

            neuMass = myDoc.ModelSpace.AddDimAligned(ErsterPunkt1, DimLinePoint_Lochreihe, enPunkt)
            ReDim Preserve objEnts(UBound(objEnts) + 1)
            objEnts(UBound(objEnts)) = neuMass
            neuMass.Layer = Lay_Dim
            xId = xId + T_Mass
        Next

        'Buchst-Abstand

        Call winkel1(PT, endPunkt, Text3.Text)
        ErsterPunkt1(0) = DimLinePoint_Lochreihe(0)
        ErsterPunkt1(1) = DimLinePoint_Lochreihe(1)
        ErsterPunkt1(2) = DimLinePoint_Lochreihe(2)

        DimLinePoint_Lochreihe(0) = DimLinePoint_Lochreihe(0) + PTw2
        DimLinePoint_Lochreihe(1) = DimLinePoint_Lochreihe(1) + PTw1
        DimLinePoint_Lochreihe(2) = DimLinePoint_Lochreihe(2)
        enPunkt(0) = Me.ErsterPunkt(0) + ABMass.MassA
        enPunkt(1) = Me.ErsterPunkt(1) - ABMass.MassB
        enPunkt(2) = Me.ErsterPunkt(2)
        ReDim Preserve objEnts(UBound(objEnts) + 1)
        neuMass = myDoc.ModelSpace.AddDimAligned(ErsterPunkt1, DimLinePoint_Lochreihe, enPunkt)
        objEnts(UBound(objEnts)) = neuMass
        neuMass.Layer = Lay_Dim

        '--------------------

        If Val(Me.Text1.Text) > 0 Then
            Call winkel1(PT, endPunkt, Abstand1)
            ErsterPunkt1(0) = Me.ErsterPunkt(0) + PTw2
            ErsterPunkt1(1) = Me.ErsterPunkt(1) + PTw1
            ErsterPunkt1(2) = Me.ErsterPunkt(2)

            Call winkel1(PT, endPunkt, Abstand1, Abstand)
            DimLinePoint_Lochreihe1(0) = Me.ErsterPunkt(0) + PTw2
            DimLinePoint_Lochreihe1(1) = Me.ErsterPunkt(1) + PTw1
            DimLinePoint_Lochreihe1(2) = Me.ErsterPunkt(2)

            enPunkt(0) = Me.ErsterPunkt(0) + ABMass.MassA - MassTEil
            enPunkt(1) = Me.ErsterPunkt(1) - ABMass.MassB - MassTEil
            enPunkt(2) = Me.ErsterPunkt(2)

            neuMass = myDoc.ModelSpace.AddDimAligned(ErsterPunkt1, DimLinePoint_Lochreihe1, enPunkt)
            ReDim Preserve objEnts(UBound(objEnts) + 1)
            objEnts(UBound(objEnts)) = neuMass
            neuMass.Layer = Lay_Dim
        End If

        ' All dimensions gathered in objEnts are added to objGrp in one call.
        objGrp.AppendItems(objEnts)


        Exit Sub
        '-------------------------
ErrorHandler:
        Select Case Err.Number
        Case 0
            Exit Sub
        Case Else
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default


            MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, MsgTitel)

            Err.Clear()

        End Select

90:     If Err.Number > 0 Then
            ReDim objEnts(0)
            Resume Next
        End If

    End Sub


    '************************************************************************************************
    ' Sub Block
    '************************************************************************************************
    Sub Block()

        On Error GoTo Fehler

        Dim BlkName As String
        Dim BlockIns2 As ZWCAD.ZcadBlockReference
        Dim j As Object
        Dim BlkPT(2) As Double
        Dim BlkPT1(2) As Double

        BlkName = Label8.Text 'Blockname

        Teiler = Text4.Text 'Anzahl Teiler
        DurchM = Text6.Text / 2 'DurchMesser
        Abstand = Text1.Text 'Abstand
        Abstand1 = Text2.Text
        ' The user angle is added to the current radWin, so the inserts turn relative to the row
        ' direction.
        radWin = radWin + BL_Winkel

        ' The first insert sits at Abstand1 plus Abstand along the row from ErsterPunkt.
        Call winkel1(PT, PT2, Abstand1, Abstand)
        BlkPT(0) = Me.ErsterPunkt(0) + PTw2
        BlkPT(1) = Me.ErsterPunkt(1) + PTw1
        BlkPT(2) = Val(0)
        BlockIns2 = myDoc.ModelSpace.InsertBlock(BlkPT, BlkName, 1, 1, 1, radWin)
        Call winkel1(PT, PT2, T_Mass)
        BlkPT1(0) = BlkPT(0) + PTw2
        BlkPT1(1) = BlkPT(1) + PTw1
        BlkPT1(2) = Val(0)
        Dim x As Object = T_Mass
        ' Each pass inserts at BlkPT1, then moves BlkPT1 to the next multiple of T_Mass from
        ' BlkPT. For example, Teiler 3 and T_Mass 100 place inserts at 0, 100, 200 and 300.
        For j = 1 To Teiler
            BlockIns2 = myDoc.ModelSpace.InsertBlock(BlkPT1, BlkName, 1, 1, 1, radWin)
            x = x + T_Mass
            Call winkel1(PT, PT2, x) 'Winkel 90
            BlkPT1(0) = BlkPT(0) + PTw2
            BlkPT1(1) = BlkPT(1) + PTw1
            BlkPT1(2) = BlkPT(2)
        Next

        If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
            Call Bemassung()
        End If

' Reached on success too. The form closes either way, and a message is shown only for a real
' error.
Fehler:

        Select Case Err.Number
        Case 0
            Me.Close()
            Exit Sub
        Case Else

            MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, MsgTitel)
            Err.Clear()
            Me.Close()
            Exit Sub
        End Select

    End Sub

    '*****************************************************************


    Sub Main()

        Try

            ' The CAD connection is set up before Nimm_Obj; any failure in either is only
            ' reported.
            ACADINIT()
            Call Me.Nimm_Obj()

        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal)
        End Try


    End Sub

End Class
