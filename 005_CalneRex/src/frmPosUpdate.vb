' Updates the position labels of an open ZWCAD drawing from an XML position list stored beside the
' drawing. PosUpdate attaches to the running CAD instance and walks the block definitions. For
' each one whose name contains "$'Pos", it takes the text between that prefix and the first "-" as
' an ID. ReadPosXml loads "<drawing>_PosDB.xml" through GetXmlRecordset and copies the first row
' whose Referenz holds that ID into the xml* fields. PosUpdate then writes those fields into
' nested TELVOVANPosPart3b attributes and their MText, or, in "-K" blocks, into number-like
' attributes; ObjectID must be set before each ReadPosXml call.
Option Explicit On
Option Compare Text ' the CAD hands attribute tags back in upper case; they are matched without regard to case

Imports System.Windows.Forms
Imports ZWCAD
Imports System.Diagnostics
Imports System.IO
Imports System.Linq

''' <summary>
''' Dialog that rewrites the TELVOVANPosPart3b attributes and MText of each "$'Pos" block from the
''' drawing's "_PosDB.xml" file while showing progress.
''' </summary>
Public Class frmPosUpdate


    'Allgemeine Objekte
    Dim RsXml As DataSet


    'Objekte der aktuellen Position
    Dim ObjectID As String = ""

    'Objekte aus Positionsdifinition
    Dim xmlZusatzText As String = "" _
    , xmlPositionsNummer As String = "" _
    , xmlBezeichnung As String = "" _
    , xmlBezLang As String = "" _
    , xmlMaterial As String = "" _
    , xmlStück As String = "" _
    , xmlLänge As String = "" _
    , xmlWinkelLinks As String = "" _
    , xmlWinkelRechts As String = "" _
    , xmlGewicht As String = "" _
    , xmlOberfläche As String = "" _
    , xmlBemerkung As String = "" _
    , xmlHauptposition As String = "" _
    , xmlBreite As String = "" _
    , xmlHöhe As String = "" _
    , xmlTiefe As String = "" _
    , XmlImportInStückliste As String = ""


    ''' <summary>
    ''' Set by PosUpdate when it attaches to the CAD; ReadPosXml reads myDoc's Path and Name, so it
    ''' can only run after PosUpdate has set it.
    ''' </summary>
    Public WithEvents myApp As ZcadApplication
    Public WithEvents myDoc As ZcadDocument

    ''' <summary>
    ''' Message texts shown in system-modal boxes; the first when no CAD instance is reachable, the
    ''' second when the block loop stops on an exception.
    ''' </summary>
    Dim txAcadNotLoaded As String = "AutoCAD ist nicht geladen"
    Dim txUpdateNotComplete As String = "Update konnte nicht abgeschlossen werden"


    ''' <summary>
    ''' Shows this form as a progress display while it rewrites every position block, then
    ''' regenerates the view and hides the form, whether or not the loop finished.
    ''' </summary>
    Sub PosUpdate()


        Dim iBlockCount As Integer = 0

        Dim oBlocks As Object
        Dim oBlock As ZcadBlock
        Dim oBlockRef As ZcadBlockReference


        Dim oBlockEntityName As String
        Dim oBlockRefName As String
        Dim oEntity As ZcadEntity

        ' These keep the attribute values as they were before overwriting. They are declared once
        ' for the whole run and only change when a matching tag is read. The MText pass runs only
        ' for a block whose attributes were rewritten in this run.
        Dim _PosNummer As String = ""
        Dim _Bezeichnung As String = ""
        Dim _BezLang As String = ""
        Dim _Material As String = ""
        Dim _Bemerkung As String = ""
        Dim _Gewicht As String = ""
        Dim _Oberfläche As String = ""
        Dim _Hauptposition As String = ""
        Dim _Breite As String = ""
        Dim _Höhe As String = ""
        Dim _WinkelLinks As String = ""
        Dim _WinkelRechts As String = ""
        Dim _Zusatz As String = ""
        Dim _Stück As String = ""
        Dim _Länge As String = ""
        Dim _Stückliste As String = ""



        ' Lower-case tag names that count as a position number in "-K" blocks; they are compared
        ' against the tag after ToLower, because Enumerable.Contains compares case-sensitively.
        Dim TxNumberTag() As String = {"num", "num.", "pos", "pos.", "1", "number", "nummer", "position"}


        'aktuell geöffneten Drawing holen
        Try
            ' GetObject with no path only attaches to an instance that is already running; if none
            ' is found, the sub ends here before the form is shown or anything is changed.
            myApp = CType(GetObject(, "ZWCAD+.Application"), ZcadApplication)
            myDoc = myApp.ActiveDocument
        Catch e As System.Exception
            MsgBox(txAcadNotLoaded, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, "CALDATEC-TELVOVAN")
            Exit Sub
        End Try


        ' Shown before the loop so the progress bar is visible while the blocks are processed.
        Me.Show()


        Try

            oBlocks = myDoc.Blocks
            iBlockCount = oBlocks.Count

            ' Maximum equals the block count and Value rises once per block, matched or not, so
            ' the bar is full after the last block.
            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = iBlockCount

            ' Access each block object in the blocks collection.
            For m = 0 To iBlockCount - 1

                ' Only block table records are handled; any other object in the collection just
                ' advances the progress bar.
                If oBlocks.Item(m).ObjectName = "AcDbBlockTableRecord" Then

                    oBlock = oBlocks.Item(m)

                    oBlockEntityName = oBlock.Name

                    'Zeiche positionsBlock bearbeiten
                    If InStr(oBlockEntityName, "$'Pos") > 0 Then

                        'zuerst das ObjectTag aus dem Blocknamen holen
                        Debug.Print(oBlockEntityName)
                        ' Example: "$'Pos1A2B-K" has "-" at zero-based index 9, so Mid from the
                        ' 1-based position 6 with length 9 - 5 = 4 gives "1A2B". This assumes the
                        ' name starts with "$'Pos"; a name with no "-" gives a negative length,
                        ' which Mid rejects, and the outer Catch ends the run.
                        Dim iStrichPos = oBlockEntityName.IndexOf("-")
                        ObjectID = Mid(oBlockEntityName, 6, iStrichPos - 5)

                        ' The same block definition, looked up again by name; its entities are
                        ' walked twice, once for attributes and once for MText.
                        Dim currBlock As ZcadBlock = myDoc.Blocks.Item(oBlock.Name)
                        ' Set only after a TELVOVANPosPart3b reference was rewritten, and it gates
                        ' the MText pass below.
                        Dim bAttUpdated As Boolean = False

                        For Each oEntity In currBlock

                            If oEntity.ObjectName = "AcDbBlockReference" Then

                                oBlockRef = CType(oEntity, ZcadBlockReference)
                                oBlockRefName = oBlockRef.Name

                                If oBlockRefName = "TELVOVANPosPart3b" Then

                                    'Prüft, ob es Attribute gibt
                                    If oBlockRef.HasAttributes = True Then
                                        'Liest die XML Daten ein
                                        If ReadPosXml() = True Then
                                            ' ReadPosXml has just reloaded the XML and filled the
                                            ' xml* fields for ObjectID; when it returns False,
                                            ' this reference keeps its old attribute values.
                                            Dim arAtt = oBlockRef.GetAttributes()

                                            For i = LBound(arAtt) To UBound(arAtt)
                                                ' Each listed tag saves its current text in the
                                                ' matching underscore variable before it is
                                                ' overwritten, so the MText pass can find the old
                                                ' text. Tags not listed keep their value.
                                                Select Case arAtt(i).tagstring
                                                    Case "Pos. Nr."
                                                        _PosNummer = arAtt(i).textstring
                                                        arAtt(i).textstring = xmlPositionsNummer

                                                    Case "Bezeichnung"
                                                        _Bezeichnung = arAtt(i).textstring
                                                        arAtt(i).textstring = xmlBezeichnung

                                                    Case "BezLang"
                                                        _BezLang = arAtt(i).textstring
                                                        arAtt(i).textstring = xmlBezLang

                                                    Case "Material"
                                                        _Material = arAtt(i).textstring
                                                        arAtt(i).textstring = xmlMaterial

                                                    Case "Stück"
                                                        _Stück = arAtt(i).textstring
                                                        arAtt(i).textstring = xmlStück

                                                    Case "Länge"
                                                        _Länge = arAtt(i).textstring
                                                        arAtt(i).textstring = xmlLänge

                                                    Case "Linker Winkel"
                                                        _WinkelLinks = arAtt(i).textstring
                                                        arAtt(i).textstring = xmlWinkelLinks

                                                    Case "Rechter Winkel"
                                                        _WinkelRechts = arAtt(i).textstring
                                                        arAtt(i).textstring = xmlWinkelRechts

                                                    Case "Zusatz Text"
                                                        _Zusatz = arAtt(i).textstring
                                                        arAtt(i).textstring = xmlZusatzText

                                                    Case "Gewicht"
                                                        _Gewicht = arAtt(i).textstring
                                                        arAtt(i).textstring = xmlGewicht

                                                    Case "Oberfläche"
                                                        _Oberfläche = arAtt(i).textstring
                                                        arAtt(i).textstring = xmlOberfläche

                                                    Case "Bemerkung"
                                                        _Bemerkung = arAtt(i).textstring
                                                        arAtt(i).textstring = xmlBemerkung

                                                    Case "Hauptposition"
                                                        _Hauptposition = arAtt(i).textstring
                                                        arAtt(i).textstring = xmlHauptposition

                                                    ' Gets the ID parsed from the block name rather than
                                                    ' a value from the XML row.
                                                    Case "Referenz"
                                                        'die VBA-Objekt-ID einfügen
                                                        arAtt(i).textstring = ObjectID

                                                    Case "Breite"
                                                        _Breite = arAtt(i).textstring
                                                        arAtt(i).textstring = xmlBreite

                                                    Case "Höhe"
                                                        _Höhe = arAtt(i).textstring
                                                        arAtt(i).textstring = xmlHöhe

                                                    Case "Länge"
                                                        _Länge = arAtt(i).textstring
                                                        arAtt(i).textstring = xmlLänge

                                                    Case "Stückliste"
                                                        _Stückliste = arAtt(i).textstring
                                                        arAtt(i).textstring = XmlImportInStückliste

                                                End Select

                                            Next i

                                            ' Writes the changed attributes back to the drawing;
                                            ' bAttUpdated becomes True even when no tag matched.
                                            oBlockRef.Update()
                                            bAttUpdated = True

                                        End If

                                    End If

                                ElseIf InStr(oBlockEntityName, "-K") > 0 Then

                                    ' Reached for any other block reference inside a "$'Pos" block
                                    ' whose name contains "-K". Only number-like tags get the
                                    ' position number, and bAttUpdated stays False.
                                    If oBlockRef.HasAttributes Then


                                        'Liest die XML Daten ein
                                        If ReadPosXml() = True Then

                                            Dim arAtt = oBlockRef.GetAttributes()

                                            For i = LBound(arAtt) To UBound(arAtt)

                                                ' Example: a tag "Pos." becomes "pos." and matches
                                                ' the list, while "Posnr" does not.
                                                If TxNumberTag.Contains(arAtt(i).tagstring.ToString.ToLower) Then
                                                    arAtt(i).textstring = xmlPositionsNummer
                                                End If

                                            Next i
                                        End If
                                    End If
                                End If

                            End If

                        Next

                        ' "-K" blocks never get the MText pass; other blocks get it only if an
                        ' attribute was rewritten above.
                        If InStr(oBlockEntityName, "-K") > 0 Then

                        ElseIf bAttUpdated Then

                            For Each oEntity In currBlock

                                If oEntity.ObjectName = "AcDbMText" Then

                                    Dim oMText As ZcadMText = CType(oEntity, ZcadMText)
                                    ' The replacements below run in order on the same string, each
                                    ' on the result of the one before.
                                    Dim InputText As String = oMText.TextString

                                    ' "C4;" and "C3;" are the ends of MText colour codes, so each
                                    ' old value is only matched right after its colour switch. An
                                    ' empty old value is skipped where the search string would be
                                    ' just the prefix.
                                    If _PosNummer <> "" Then InputText = Replace(InputText, "C4;" & _PosNummer & " ", "C4;" & xmlPositionsNummer & " ")
                                    ' Example: with old number "12" and new "15", "C4;12 " becomes
                                    ' "C4;15 ", but "C4;123 " is left alone because the space must
                                    ' follow the value directly.
                                    If _Zusatz <> "" Then InputText = Replace(InputText, "C4;" & _Zusatz & " ", "C4;" & xmlZusatzText & " ")

                                    If _Bezeichnung <> "" Then InputText = Replace(InputText, "C3;" & _Bezeichnung, "C3;" & xmlBezeichnung)
                                    If _Material <> "" Then InputText = Replace(InputText, "C3;-" & _Material, "C3;-" & xmlMaterial)
                                    If _Stück <> "" Then InputText = Replace(InputText, "C4; " & _Stück, "C4; " & xmlStück)
                                    If _Länge <> "" Then InputText = Replace(InputText, "C3;-" & _Länge, "C3;-" & xmlLänge)
                                    ' The angle, weight and surface patterns are bounded on both
                                    ' sides by fixed text. With an empty old value, for example,
                                    ' "C3;-°/" becomes "C3;-" plus the new left angle plus "°/".
                                    InputText = Replace(InputText, "C3;-" & _WinkelLinks & "°/", "C3;-" & xmlWinkelLinks & "°/")
                                    InputText = Replace(InputText, "°/" & _WinkelRechts & "°", "°/" & xmlWinkelRechts & "°")
                                    InputText = Replace(InputText, "C3;-" & _Gewicht & "kg/m", "C3;-" & xmlGewicht & "kg/m")
                                    InputText = Replace(InputText, "C3;-" & _Oberfläche & "mm2/m'", "C3;-" & xmlOberfläche & "mm2/m'")
                                    If _Bemerkung <> "" Then InputText = Replace(InputText, "C3;-" & _Bemerkung, "C3;-" & xmlBemerkung)

                                    ' Every MText in the block is written back and updated, even
                                    ' when no pattern matched.
                                    oMText.TextString = InputText
                                    oMText.Update()
                                End If
                            Next

                        End If

                    End If
                End If

                ' Counts every block, so an early exception leaves the bar part-filled.
                ProgressBar1.Value = ProgressBar1.Value + 1

            Next


        Catch e As System.Exception
            ' Blocks handled before the exception keep their changes; the remaining blocks are not
            ' visited.
            MsgBox(txUpdateNotComplete, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal)
        End Try


        ' Regenerates only the active viewport so the new texts appear. This runs after both a
        ' full and a stopped run.
        myDoc.Regen(ZcRegenType.zcActiveViewport)
        Me.Hide()

    End Sub


    ''' <summary>
    ''' Liest die Positionsdefinition aus der XML-Datei via ZW-Objekt-ID aus
    ''' </summary>
    Private Function ReadPosXml() As Boolean

        'XML-Teil

        Dim FileName As String
        Dim Xmldatei As String

        ' A fresh DataSet on each call means GetXmlRecordset always rereads the file, once for
        ' every matching block reference.
        RsXml = New DataSet("RsXml")

        FileName = myDoc.Path
        ' Drops the last four characters of the drawing name; for "Plan.dwg" this gives "Plan",
        ' and the file sought is "<Path>\Plan_PosDB.xml".
        Xmldatei = Mid(myDoc.Name, 1, myDoc.Name.Length - 4)

        Dim satzgefunden As Boolean

        Xmldatei = FileName & "\" & Xmldatei & "_PosDB.xml"

        satzgefunden = False
        ' A missing XML file returns False, and PosUpdate leaves the reference unchanged.
        If System.IO.File.Exists(Xmldatei) Then

            GetXmlRecordset(Xmldatei)

            If RsXml IsNot Nothing Then

                Try
                    Dim iRowsCount As Integer = 0

                    ' The loop variable is replaced by the row at index iRowsCount of the named
                    ' table. iRowsCount grows only on a miss, and a hit leaves the loop, so it
                    ' tracks the loop position. If that table is absent, the Nothing it returns
                    ' makes the access fail into the Catch.
                    For Each reRsPosition As DataRow In RsXml.Tables(0).Rows

                        reRsPosition = RsXml.Tables("TableOfTELVOVAN_PosAttribute").Rows(iRowsCount)

                        ' The first row whose Referenz (one handle, or a list split by ";" or ",")
                        ' holds ObjectID wins.
                        If Array.IndexOf(reRsPosition("Referenz").ToString().Split(";"c, ","c), ObjectID) >= 0 Then
                            'Die Objekt-ID istidentisch
                            satzgefunden = True
                            ' Each field is converted to String as it is read. A DBNull or missing
                            ' column throws into the Catch, which returns False after the fields
                            ' before it have already been replaced.
                            xmlZusatzText = reRsPosition("ZusatzText")

                            xmlPositionsNummer = reRsPosition("PositionsNummer")
                            xmlBezeichnung = reRsPosition("Bezeichnung")
                            xmlBezLang = reRsPosition("BezLang")
                            xmlMaterial = reRsPosition("Material")
                            xmlStück = reRsPosition("Stück")
                            xmlLänge = reRsPosition("Länge")
                            xmlWinkelLinks = reRsPosition("WinkelLinks")
                            xmlWinkelRechts = reRsPosition("WinkelRechts")
                            xmlGewicht = reRsPosition("Gewicht")
                            xmlOberfläche = reRsPosition("Oberfläche")
                            xmlBemerkung = reRsPosition("Bemerkung")
                            xmlHauptposition = reRsPosition("Hauptposition")
                            xmlBreite = reRsPosition("Breite")
                            xmlHöhe = reRsPosition("Höhe")
                            xmlTiefe = reRsPosition("Tiefe")

                            XmlImportInStückliste = reRsPosition("ImportInStückliste")

                            ' Sets the return value through the function name; Exit For skips the
                            ' remaining rows, so later rows with the same ID are ignored.
                            ReadPosXml = True
                            Exit For
                        Else
                            iRowsCount = iRowsCount + 1
                        End If
                    Next

                Catch ex As Exception
                    ' Any failure while scanning the rows gives False.
                    Return False
                End Try

            End If

        Else
            Return False

        End If

        ' The file exists but no row holds ObjectID; the xml* fields keep their earlier values,
        ' and PosUpdate does not use them because the result is False.
        If satzgefunden = False Then
            ReadPosXml = False
        Else

        End If

    End Function


    ''' <summary>
    ''' Fills RsXml from XmlFile. Because XmlFile is ByRef, the caller's path variable is cleared
    ''' when the file is missing. The loop runs at most twice: a path that exists reads the file,
    ''' and otherwise the next pass clears the set.
    ''' </summary>
    Private Sub GetXmlRecordset(Optional ByRef XmlFile As String = "")

        Try
            ' Data already present is kept and not read again; ReadPosXml always passes an empty
            ' set, so its calls always read.
            If RsXml.Tables.Count > 0 Then
                Exit Sub
            End If

            Do While True

                If XmlFile <> "" Then
                    If IO.File.Exists(XmlFile) Then
                        ' ReadXml infers the tables and columns from the file when the set has no
                        ' schema, which gives ReadPosXml its tables.
                        RsXml.ReadXml(XmlFile)
                        Exit Do
                    Else
                        ' Clearing the path sends the next pass into the Clear branch.
                        XmlFile = ""
                    End If
                Else
                    ' DataSet.Clear empties the rows but keeps any tables.
                    RsXml.Clear()
                    Exit Do
                End If

            Loop

        Catch ex As Exception
            ' After a failed read, the tables that were already built stay empty, so ReadPosXml
            ' finds no matching row or fails into its own Catch.
            RsXml.Clear()
        End Try

    End Sub


End Class
