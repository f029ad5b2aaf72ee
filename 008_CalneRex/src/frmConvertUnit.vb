''' <summary>
''' A form that rescales the active ZWCAD drawing from one length unit to another. On load it fills
''' both unit combos and a checked list of five target areas. The Start button derives Fac from the
''' two selected units and runs Convert. Convert attaches to the running ZWCAD+ instance and scales
''' each checked area. Those areas are dimension styles, multileader styles, text styles, drawing
''' variables and every entity in the drawing.
''' </summary>
Public Class frmConvertUnit

    ''' <summary>
    ''' Ratio from the current unit to the destination unit. It stays 1 until ButtonStart_Click
    ''' computes it, and every scaling step in Convert multiplies by it.
    ''' </summary>
    Dim Fac As Double = 1

    'Language
    Dim txMm As String = "Millimeter"
    Dim txCm As String = "Zentimeter"
    Dim txM As String = "Meter"
    Dim txInch As String = "Zoll"
    Dim txDimensions As String = "Bemassungen"
    Dim txMleaders As String = "Multi-Leader"
    Dim txTextstyles As String = "Textstile"
    Dim txVariants As String = "Variablen"
    Dim txModelspace As String = "Ganzer Modellbereich"

    Private Sub frmConvertUnit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        FillCombo(ComboBoxCurrent)
        FillCombo(ComboBoxDestination)
        FillListview()

    End Sub

    Private Sub FillCombo(ByVal Cmb As ComboBox)

        ' Each entry pairs a label with its size in millimetres and a unit code, and Convert
        ' writes that code to INSUNITS. Index 0 (millimetres) is preselected.
        Cmb.Items.Add(New CmbItem(txMm, 1.0, 4))
        Cmb.Items.Add(New CmbItem(txInch, 25.4, 1))
        Cmb.Items.Add(New CmbItem(txCm, 10.0, 5))
        Cmb.Items.Add(New CmbItem(txM, 1000.0, 6))

        Cmb.SelectedIndex = 0

    End Sub

    Private Sub FillListview()

        Try

            ListView1.Items.Clear()

            ListView1.CheckBoxes = True

            ' Convert reads the list only by index (0 dimensions to 4 model space), so this order
            ' must stay in step with it.
            Dim txt(4) As String
            txt(0) = txDimensions
            txt(1) = txMleaders
            txt(2) = txTextstyles
            txt(3) = txVariants
            txt(4) = txModelspace

            For i As Integer = 0 To txt.Length - 1

                Dim item As New ListViewItem
                item.Text = txt(i)
                item.Checked = True
                ListView1.Items.Add(item)

            Next

            ListView1.Refresh()

        Catch ex As Exception

            MsgBox(Err.Description, MsgBoxStyle.SystemModal)

        Finally

        End Try

    End Sub

    Private Sub Convert()

        Try

            Cursor = Cursors.WaitCursor

            Dim AcadApp As ZWCAD.ZcadApplication
            Dim doc As ZWCAD.ZcadDocument

            ' Attaches to an already running ZWCAD+ instance. If none is running, the exception
            ' ends in the message box below.
            AcadApp = GetObject(, "ZWCAD+.Application")

            doc = AcadApp.ActiveDocument

            '"Bemassungen"
            If ListView1.Items(0).Checked Then

                Dim dimTyBase As ZWCAD.ZcadDimStyle = doc.ActiveDimStyle

                For Each dimTy As ZWCAD.ZcadDimStyle In doc.DimStyles

                    Dim DimTyName As String = dimTy.Name

                    ' Dimension variables act on the active style, so each style is made current,
                    ' its document overrides are scaled, and CopyFrom writes them back into the
                    ' style.
                    doc.ActiveDimStyle = dimTy

                    doc.SetVariable("DIMGAP", doc.GetVariable("DIMGAP") * Fac)
                    doc.SetVariable("DIMASZ", doc.GetVariable("DIMASZ") * Fac)
                    doc.SetVariable("DIMDLE", doc.GetVariable("DIMDLE") * Fac)
                    doc.SetVariable("DIMDLI", doc.GetVariable("DIMDLI") * Fac)
                    doc.SetVariable("DIMEXE", doc.GetVariable("DIMEXE") * Fac)
                    doc.SetVariable("DIMEXO", doc.GetVariable("DIMEXO") * Fac)

                    ' A tick size of zero is left alone and only positive values are scaled.
                    If doc.GetVariable("DIMTSZ") > 0 Then
                        doc.SetVariable("DIMTSZ", doc.GetVariable("DIMTSZ") * Fac)
                    End If

                    doc.SetVariable("DIMTXT", doc.GetVariable("DIMTXT") * Fac)

                    dimTy.CopyFrom(doc)

                Next

                ' Puts the style that was current before the loop back in place.
                doc.ActiveDimStyle = dimTyBase

            End If

            '"Multileader"
            If ListView1.Items(1).Checked Then

                ' Multileader styles are changed through the managed API, which needs a document
                ' lock and a transaction. Without Commit the changes are discarded when the
                ' transaction is disposed.
                Dim acedoc As ZwSoft.ZwCAD.ApplicationServices.Document = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
                Using acle As ZwSoft.ZwCAD.ApplicationServices.DocumentLock = acedoc.LockDocument()
                    Using acTr As ZwSoft.ZwCAD.DatabaseServices.Transaction = acedoc.Database.TransactionManager.StartTransaction()
                        Dim acMLeaderStyleTbl As ZwSoft.ZwCAD.DatabaseServices.DBDictionary = acTr.GetObject(acedoc.Database.MLeaderStyleDictionaryId, ZwSoft.ZwCAD.DatabaseServices.OpenMode.ForRead)
                        For Each acEntry As ZwSoft.ZwCAD.DatabaseServices.DBDictionaryEntry In acMLeaderStyleTbl
                            Dim acMLeaderStyleTblRec As ZwSoft.ZwCAD.DatabaseServices.MLeaderStyle = acTr.GetObject(acEntry.Value, ZwSoft.ZwCAD.DatabaseServices.OpenMode.ForWrite)
                            acMLeaderStyleTblRec.ArrowSize = acMLeaderStyleTblRec.ArrowSize * Fac
                            acMLeaderStyleTblRec.TextHeight = acMLeaderStyleTblRec.TextHeight * Fac
                        Next
                        acTr.Commit()
                    End Using
                End Using

            End If

            '"Textstyles"
            If ListView1.Items(2).Checked Then

                For Each textstyle As ZWCAD.ZcadTextStyle In doc.TextStyles

                    ' Styles with height zero keep it, so their height can still be chosen per
                    ' text.
                    If textstyle.Height > 0 Then
                        textstyle.Height = textstyle.Height * Fac
                    End If

                Next

            End If

            '"Variables"
            If ListView1.Items(3).Checked Then

                doc.SetVariable("LTSCALE", doc.GetVariable("LTSCALE") * Fac)

                doc.SetVariable("TEXTSIZE", doc.GetVariable("TEXTSIZE") * Fac)

                ' The inch item is the one with code 1: it sets imperial measurement (0), and all
                ' other units set metric (1).
                If ComboBoxDestination.SelectedItem.val = 1 Then
                    doc.SetVariable("MEASUREMENT", 0)
                    doc.SetVariable("MEASUREINIT", 0)
                Else
                    doc.SetVariable("MEASUREMENT", 1)
                    doc.SetVariable("MEASUREINIT", 1)
                End If


                Dim inUnit As Integer

                inUnit = ComboBoxDestination.SelectedItem.val

                doc.SetVariable("INSUNITS", inUnit)

                ' Picks a snap step from one destination unit expressed in millimetres. For
                ' millimetres, 1/1 = 1 gives snap 1, and for metres, 1/1000 = 0.001 gives 0.001.
                ' For inches, 1/25.4 ≈ 0.039 gives 0.01. Below 0.001 the snap would stay 0.
                Dim intU As Double = 1 / ComboBoxDestination.SelectedItem.Tag

                Dim snap As Double = 0

                If intU >= 1 Then
                    snap = 1
                ElseIf intU >= 0.1 Then
                    snap = 0.1
                ElseIf intU >= 0.01 Then
                    snap = 0.01
                ElseIf intU >= 0.001 Then
                    snap = 0.001
                End If

                Dim snapUnit(1) As Double
                snapUnit(0) = snap
                snapUnit(1) = snap

                doc.SetVariable("SNAPUNIT", snapUnit)

            End If

            If ListView1.Items(4).Checked Then

                'Tempäre Selection
                Dim selSet As ZWCAD.ZcadSelectionSet
                ' Selection set names must be unique in the document, so the current time is used
                ' as the name.
                selSet = doc.SelectionSets.Add(TimeOfDay)

                selSet.Clear()
                selSet.Select(ZWCAD.ZcSelect.zcSelectionSetAll)

                ' Switches to the world coordinate system so the base point (0,0,0) below is the
                ' world origin.
                doc.SendCommand("_UCS _W ")

                Dim basMitte(2) As Double
                basMitte(0) = 0
                basMitte(1) = 0
                basMitte(2) = 0

                Dim objTemp As ZWCAD.ZcadEntity

                For Each objTemp In selSet

                    ' A failure on one entity is ignored so the loop goes on with the rest.
                    Try

                        objTemp.ScaleEntity(basMitte, Fac)

                    Catch ex As Exception

                    End Try

                Next

                ' Removes the temporary selection set from the document.
                selSet.Delete()

            End If


        Catch ex As Exception

            MsgBox(Err.Description, MsgBoxStyle.SystemModal)

        Finally

            ' Runs after success or error, so the wait cursor never stays.
            Me.Cursor = Cursors.Default

        End Try

    End Sub

    Private Sub ButtonStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStart.Click

        Dim aktVal As Double = ComboBoxCurrent.SelectedItem.Tag
        Dim desVal As Double = ComboBoxDestination.SelectedItem.Tag

        ' Example: from inches (25.4) to millimetres (1.0), Fac = 25.4, so a text height of 0.18
        ' becomes 4.572.
        Fac = (aktVal / desVal)

        Convert()

    End Sub

End Class
