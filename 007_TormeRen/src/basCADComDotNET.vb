' Provides shared helpers for a BricsCAD .NET plug-in that work on the active drawing: sending
' command strings, reading and setting system variables, freezing and thawing layers, building and
' inserting blocks, rebuilding attributes, drawing polylines, leaders and dimensions, creating
' views and groups, and interactive picking. Most routines fetch MdiActiveDocument and return
' Nothing, False or an empty value when there is none. They open their own transaction, lock the
' document before writing and catch Teigha.Runtime.Exception. GetCornerUCS chains CreateBlock,
' DrawRectangle, AddObjectsToBlock, InsertBlock, StretchBlock and DeleteBlockRefFromID, and
' StretchBlock hands its result back through the module field TmpPoint.
Imports System.IO
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Runtime
Imports Teigha.Geometry


''' <summary>
''' Module members are shared by the whole plug-in. The fields below hold a re-entrancy flag and
''' timer for the menu polling, the point passed out of StretchBlock, and the German message texts
''' used in prompts and message boxes.
''' </summary>
Module basCADComDotNET

    'This module contains Routines that should be the Same in the .net-Version of ASF_CADTools


    Dim Timer1Running As Boolean = False
    ''' <summary>
    ''' WithEvents lets PowertoolsCuiTimer handle its Tick. LoadPowertoolsCui creates it on first
    ''' use. As a Windows Forms timer it raises Tick through the UI thread's message loop, not on a
    ''' worker thread.
    ''' </summary>
    Private WithEvents Timer1 As System.Windows.Forms.Timer

    ''' <summary>
    ''' StretchBlock resets this to the origin before each stretch and returns it after
    ''' StretchBlk.Stretch reports success, so it carries the stretch result out to callers such as
    ''' GetCornerUCS.
    ''' </summary>
    Public TmpPoint As Point3d

    ''' <summary>
    ''' User-facing texts. txMBA is the message box title in DrawSingleBoundary, txWrongObject the
    ''' reject message in GetEntity and txSelectObject the prompt in PFrieze. txNotBlock,
    ''' txErrorInsert and txNotvalid are the messages shown by GetBlockNameEntity, InsertBlock and
    ''' DrawSingleBoundary.
    ''' </summary>
    Public txMBA As String = "CALDATEC-MBA"
    Public txtVersion As String = ""
    Public txIniFileNotFound As String = "INI-Datei wurde nicht gefunden oder ist unvollständig"
    Public txLimDbError As String = "Fehler bei Zugriff auf LIM-Datenbank"
    Public txLimited As String = "Diese Funktion ist mit dieser Lizenz nicht freigeschaltet"
    Public txDimSystem As String = "Sie verwenden Bemassungs-Stile ohne automatische Skalierung, d.h. pro Massstab einen anderen Stil. Möchten Sie diese Methode auch für Führungslinien anwenden (empfohlen)?"
    Public txYes As String = "Ja"
    Public txNo As String = "Nein"
    Public txDynBlock As String = "Mit der Bearbeitung wird dieser dynamische Block in einen statischen Block konvertiert. Möchten Sie fortfahren?"
    Public txNotvalid As String = "Keine gültige Umgrenzung gefunden"
    Public txWrongObject As String = "Ungültiges Objekt"
    Public txNotBlock As String = "Das Objekt ist keine Blockreferenz"
    Public txErrorInsert As String = "Block Einfügen fehlgeschlagen"
    Public txNoBoundary As String = "Keine Umgrenzung gefunden.. "
    Public txSelectPoint As String = "Punkt wählen für Umgrenzung "
    Public txSelectObject As String = "Objekt wählen"
    Public txFreezeCurrent As String = "Kann aktuellen Layer nicht frieren!"


#Region "Sendkey-Routines"

    ''' <summary>
    ''' Sends the escape character twice through SendCommandCom, so a command waiting at a nested
    ''' prompt is cancelled along with the outer one. MakeDynBlkX and MakeDynBlkXY call this before
    ''' opening the block editor, so their scripted input does not land in a running command.
    ''' </summary>
    Public Sub SendEscape()
        'Cancel all
        SendCommandCom(Chr(27)) ' Cancel all
        SendCommandCom(Chr(27)) ' Cancel all
    End Sub

    ''' <summary>
    ''' Sends a command string with command echo suppressed. CMDECHO is read first, set to 0 for the
    ''' send, and written back in Finally, so a Teigha exception from SendCommandCom still leaves
    ''' the user's setting as it was. Callers end cmd with vbCr themselves. The saved Integer
    ''' reaches SetVariable as text: 1 becomes "1" and is written back as an Int32.
    ''' </summary>
    Public Sub SendCommand(ByVal cmd As String)
        Dim echo As Integer

        echo = Application.GetSystemVariable("CMDECHO")
        SetVariable("CMDECHO", 0)

        Try
            SendCommandCom(cmd)

        Catch ex As Teigha.Runtime.Exception

        Finally
            SetVariable("CMDECHO", echo)
        End Try

    End Sub

#End Region


#Region "Freeze / SnapMode / Thaw / Logging"

    ''' <summary>
    ''' Returns the active command names from CMDNAMES, or the string "0" when no command is
    ''' running. Callers therefore test for "0" rather than for an empty string.
    ''' </summary>
    Public Function CheckCommand() As String
        Dim tx As String = Application.GetSystemVariable("CMDNAMES")
        If tx <> "" Then Return tx
        Return "0"
    End Function

    ''' <summary>
    ''' Freezes the layer of an entity the user picks. In a paper-space layout with a floating
    ''' viewport active, the layer is frozen only in that viewport through VPThawLayer. Otherwise
    ''' LayerChange is called with mode 2. A cancelled pick, an unreadable entity or an empty layer
    ''' name ends the routine without changes.
    ''' </summary>
    Public Sub PFrieze()
        Dim Doc As Document
        Dim ent As Entity
        Dim EntID As ObjectId
        Dim laneu As String
        Dim tr As Transaction

        Try

            Doc = Application.DocumentManager.MdiActiveDocument
            If Doc Is Nothing Then Exit Sub

            'Entity selektieren
            EntID = GetEntity(txSelectObject)

            ent = Nothing
            laneu = ""
            'Objekt lesen
            tr = Doc.Database.TransactionManager.StartTransaction
            ' The entity is only read here, so the transaction is disposed without Commit. Only
            ' the layer name leaves this block.
            Try
                ent = tr.GetObject(EntID, OpenMode.ForRead)
                If Not ent Is Nothing Then
                    laneu = ent.Layer
                End If

            Finally
                If Not tr Is Nothing Then tr.Dispose()
            End Try

            If laneu = "" Then Exit Sub

            ' CVPORT 1 is the paper-space viewport itself. So TILEMODE 0 together with CVPORT
            ' above 1 means the user is working inside a floating viewport, where per-viewport
            ' freezing applies.
            Dim a As Integer = Application.GetSystemVariable("TILEMODE")
            Dim b As Integer = Application.GetSystemVariable("CVPORT")
            If a = 0 And b > 1 Then
                VPThawLayer(laneu, True)
            Else
                LayerChange(2, laneu, True)
            End If

        Catch ex As Teigha.Runtime.Exception

        End Try

    End Sub

    ''' <summary>
    ''' Undoes freezing. Inside a floating viewport, every layer is thawed in that viewport through
    ''' the pattern "*". Otherwise the -LAYER command thaws all layers globally: the first return
    ''' ends the name input and the second ends the command.
    ''' </summary>
    Public Sub PThaw()
        Dim Doc As Document
        Try
            Doc = Application.DocumentManager.MdiActiveDocument
            If Doc Is Nothing Then Exit Sub

            Dim a As Integer = Application.GetSystemVariable("TILEMODE")
            Dim b As Integer = Application.GetSystemVariable("CVPORT")
            If a = 0 And b > 1 Then
                VPThawLayer("*", False)
            Else
                SendCommandCom("_-layer _t *" + vbCr + vbCr)
            End If

        Catch ex As Teigha.Runtime.Exception

        End Try

    End Sub

    ''' <summary>
    ''' Builds the one-table DataSet filled by ReadVariables. id is an auto-incrementing Long
    ''' starting at 1, so added rows get 1, 2, 3 and so on without setting it. name and value hold
    ''' the variable name and its value as text; type is a Short that ReadVariables sets to 0.
    ''' </summary>
    Private Function CreateDataset(ByVal tablename As String) As DataSet
        Dim ds As New DataSet()

        Dim tbl As New DataTable(tablename)
        ds.Tables.Add(tbl)

        tbl.Columns.Add("id", GetType(Long))
        tbl.Columns.Add("name", GetType(String))
        tbl.Columns.Add("value", GetType(String))
        tbl.Columns.Add("type", GetType(Short))

        tbl.Columns.Item(0).AutoIncrement = True
        tbl.Columns.Item(0).AutoIncrementSeed = 1

        Return ds
    End Function


    ''' <summary>
    ''' Writes a listing of all system variables into the log file. Logging is switched off, QAFLAGS
    ''' is set to 2, logging is restarted, an AutoLISP SETVAR call lists the variables, and logging
    ''' is stopped again. QAFLAGS is read before the Try and restored in Finally. Each step goes
    ''' through SendCommand, so every command runs with CMDECHO 0.
    ''' </summary>
    Public Sub CreateLogFile()
        Dim isqua As Integer = Application.GetSystemVariable("QAFLAGS")
        Try
            SendCommand("_.LOGFILEOFF" + vbCr)
            SetVariable("QAFLAGS", 2)

            ' With the doubled quotes resolved, the text is (command"_setvar""?""*") followed by
            ' CR LF. It answers SETVAR's prompts with ? and then * so that every variable is
            ' listed.
            Dim exp As String = "(command""_setvar""""?""""*"")" + vbCrLf


            ' Restart the LOGFILE and list all variables
            SendCommand("_.LOGFILEON" + vbCr)
            SendCommand(exp)
            SendCommand("_.LOGFILEOFF" + vbCr)


            ' Returns the display to the graphics screen after the text listing.
            SendCommand("_.GRAPHSCR" + vbCr)


        Catch ex As Teigha.Runtime.Exception

        Finally
            SetVariable("QAFLAGS", isqua)
        End Try
    End Sub

    ''' <summary>
    ''' Returns a DataSet with one row per system variable name found in the log listing, holding
    ''' that variable's current value as text, or Nothing without a document. The log file is
    ''' deleted afterwards. Each value is read in its own Try, so one variable that cannot be read
    ''' is skipped without stopping the others.
    ''' </summary>
    Public Function ReadVariables() As DataSet
        Dim doc As Document
        doc = Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then
            Return Nothing
        End If
        Dim ds As DataSet = CreateDataset("variables")


        Dim counter As Integer = 0

        Dim lvariables As New ArrayList()

        ' Remember the name of the log file
        Dim strLogFilePath As String = Application.GetSystemVariable("LOGFILENAME")

        CreateLogFile()

        'Bricscad needs some time for completing the Logfile after Write
        For i As Integer = 0 To 50
            If File.Exists(strLogFilePath) Then
                Exit For
            Else
                System.Threading.Thread.Sleep(100)
            End If
        Next

        Dim lines As New ArrayList()

        Dim varname As String = ""

        If File.Exists(strLogFilePath) Then


            Dim objStreamReader As New StreamReader(strLogFilePath)
            Try
                Dim cnt As Integer = 0
                Dim Zeile As String = objStreamReader.ReadLine()

                While Not Zeile Is Nothing
                    ' The first four lines of the file (cnt 0 to 3) are passed over before parsing
                    ' starts.
                    If cnt > 3 Then
                        ' A candidate name is the text before the first space. A line starting
                        ' with a space gives IndexOf 0 and is ignored, and a line with no space
                        ' gives -1 and is ignored too. For example, "ANGBASE  0" yields ANGBASE.
                        If Zeile.IndexOf(" ") > 0 Then
                            varname = Zeile.Substring(0, Zeile.IndexOf(" "))

                            Dim validVar As Boolean = True

                            ' Only names written entirely in upper case count as variables.
                            ' Mixed-case text such as "Befehl:" fails this test and falls through
                            ' to the end check below.
                            If varname.ToUpper <> varname Then

                                validVar = False
                            End If

                            If varname.Length > 0 And Not varname = ".LOGFILEON" And validVar = True Then
                                lines.Add(varname)

                            ElseIf varname = ".LOGFILEON" Or varname = "Befehl:" Then
                                Exit While
                            End If

                        End If
                    End If
                    Zeile = objStreamReader.ReadLine()
                    cnt = cnt + 1

                End While

            Catch ex As Teigha.Runtime.Exception
                Debug.Print("1: " + Err.Description)

            Finally
                objStreamReader.Close()
            End Try

            For i As Integer = 0 To lines.Count - 1

                Try
                    varname = lines(i)

                    If Not lvariables.Contains(varname) Then

                        ' The value is read live from the application, not taken from the log
                        ' text. ToString turns numbers and points into their text form.
                        Dim sys As String = Application.GetSystemVariable(varname).ToString()

                        ' LOGFILEMODE is reported as "0" whatever its live value is.
                        If varname = "LOGFILEMODE" Then
                            sys = "0"
                        End If

                        Dim row As DataRow
                        row = ds.Tables(0).NewRow()
                        row("name") = varname
                        row("value") = sys
                        ' Every row read from the log gets type 0; id is filled by the column's
                        ' auto-increment.
                        row("type") = 0
                        ds.Tables(0).Rows.Add(row)
                    End If
                Catch ex As Teigha.Runtime.Exception
                    Debug.Print("2: " + Err.Description)
                End Try
            Next
            ' The log file is removed once all values have been collected, so each call starts
            ' from a fresh listing.
            File.Delete(strLogFilePath)
        End If


        Return ds

    End Function

#End Region


#Region "Layout-Import"

    ''' <summary>
    ''' Brings every reference of a block definition in line with the definition's attribute
    ''' definitions. Direct references, and for dynamic blocks the references of each anonymous
    ''' variant, have their attributes rebuilt by ResetAttributes, keeping texts whose tags still
    ''' exist. The work runs in one transaction on the definition's database and is committed after
    ''' the document lock is released. A Nothing target raises ArgumentNullException.
    ''' </summary>
    Public Sub SynchronizeAttributes(ByVal target As BlockTableRecord)
        If target Is Nothing Then
            Throw New ArgumentNullException("btr")
        End If

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument

        If doc Is Nothing Then
            Exit Sub
        End If

        Dim tr As Transaction = target.Database.TransactionManager.StartTransaction()

        Using tr

            Using doc.LockDocument()

                If tr Is Nothing Then
                    Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.NullPtr)
                End If
                'Collect all of the AttributeDefinition data
                Dim attDefIds As List(Of AttributeDefinition) = New List(Of AttributeDefinition)()
                Dim attDefClass As RXClass = RXObject.GetClass(GetType(AttributeDefinition))

                ' Checking ObjectClass on the id avoids opening every entity of the definition.
                ' Only AttributeDefinition entries are opened and collected, in definition order,
                ' and that order sets the order of the rebuilt attributes.
                For Each ob_ As ObjectId In target
                    If ob_.ObjectClass = attDefClass Then
                        Dim attDef As AttributeDefinition = CType(tr.GetObject(ob_, OpenMode.ForRead), AttributeDefinition)
                        attDefIds.Add(attDef)
                    End If
                Next

                'Apply the AttributeDefinitions to all directly-inserted BlckReferences
                For Each id As ObjectId In target.GetBlockReferenceIds(True, False)
                    Dim br As BlockReference = CType(tr.GetObject(id, OpenMode.ForWrite), BlockReference)
                    ResetAttributes(br, attDefIds)
                Next

                'Apply the AttributeDefinitions to all indirectly-inserted BlckReferences
                If target.IsDynamicBlock Then
                    For Each id As ObjectId In target.GetAnonymousBlockIds()
                        Dim anonBtr As BlockTableRecord = CType(tr.GetObject(id, OpenMode.ForRead), BlockTableRecord)

                        For Each id2 As ObjectId In anonBtr.GetBlockReferenceIds(True, False)
                            Dim br As BlockReference = CType(tr.GetObject(id2, OpenMode.ForWrite), BlockReference)
                            ResetAttributes(br, attDefIds)
                        Next
                    Next
                End If

            End Using
            tr.Commit()

        End Using

    End Sub

    ''' <summary>
    ''' Rebuilds the attributes of one block reference. Texts of existing, non-erased attributes are
    ''' saved by tag and those attributes are erased; then one new attribute is created per
    ''' definition, placed by the block transform and given the saved text when the tag matches.
    ''' Tags not in the definitions are dropped, and new tags show the default text. Objects are
    ''' opened through the database's TransactionManager, so a transaction must be active, as in
    ''' SynchronizeAttributes. Two existing attributes with the same tag make Dictionary.Add throw
    ''' an ArgumentException.
    ''' </summary>
    Private Sub ResetAttributes(ByVal br As BlockReference, ByVal attDefs As List(Of AttributeDefinition))
        'Get the Transaction for use later
        Dim tm As Teigha.DatabaseServices.TransactionManager = br.Database.TransactionManager
        'Store a dictionary of the existing attribute texts
        Dim attTexts As Dictionary(Of String, String) = New Dictionary(Of String, String)()

        For Each ob_ As ObjectId In br.AttributeCollection
            If Not ob_.IsErased Then
                Dim attRef As AttributeReference = CType(tm.GetObject(ob_, OpenMode.ForWrite), AttributeReference)
                attTexts.Add(attRef.Tag, attRef.TextString)
                attRef.Erase()
            End If
        Next
        'Add new AttributeReferences
        For Each attDef As AttributeDefinition In attDefs
            Dim attRef As AttributeReference = New AttributeReference()
            ' SetAttributeFromBlock copies the definition's properties and maps its position
            ' through BlockTransform, so the new attribute follows the reference's insertion
            ' point, scale and rotation.
            attRef.SetAttributeFromBlock(attDef, br.BlockTransform)

            If attTexts IsNot Nothing AndAlso attTexts.ContainsKey(attDef.Tag) Then
                attRef.TextString = attTexts(attDef.Tag)
            End If

            br.AttributeCollection.AppendAttribute(attRef)
            ' Each new attribute is announced to the transaction after it is appended, so it
            ' becomes part of the database when the surrounding transaction commits.
            tm.AddNewlyCreatedDBObject(attRef, True)

        Next

    End Sub

    ''' <summary>
    ''' Looks up a block definition by name and runs SynchronizeAttributes on it when it exists; an
    ''' unknown name does nothing. InsertBlock calls this after each insertion with the name of the
    ''' new reference.
    ''' </summary>
    Public Sub DoAttUpdate(ByVal BlkName As String)
        Dim btrec As Teigha.DatabaseServices.BlockTableRecord
        Dim db As Teigha.DatabaseServices.Database
        Dim doc As Bricscad.ApplicationServices.Document

        doc = Application.DocumentManager.MdiActiveDocument

        If doc Is Nothing Then
            Exit Sub
        End If

        db = doc.Database

        btrec = Nothing
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim blkTbl As Teigha.DatabaseServices.BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            If blkTbl.Has(BlkName) Then
                btrec = tr.GetObject(blkTbl(BlkName), OpenMode.ForRead)

                SynchronizeAttributes(btrec)
            End If

        End Using
    End Sub

    ''' <summary>
    ''' Writes texts into the attributes of one block reference, matched by tag. Each non-erased
    ''' attribute whose tag is a key of attValues with a value other than Nothing gets that value;
    ''' other attributes stay as they are. Nothing happens when the reference's block name is not in
    ''' the block table or its definition has no attribute definitions. Tag matching uses the
    ''' dictionary's comparer, which is case-sensitive for a default Dictionary(Of String, String).
    ''' </summary>
    Public Sub UpdateAttributes(ByVal brid As ObjectId, ByVal attValues As Dictionary(Of String, String))
        Dim db As Teigha.DatabaseServices.Database
        Dim doc As Bricscad.ApplicationServices.Document

        doc = Application.DocumentManager.MdiActiveDocument

        If doc Is Nothing Then
            Exit Sub
        End If

        db = doc.Database

        Dim tr As Transaction = doc.Database.TransactionManager.StartTransaction()

        Using tr

            Using doc.LockDocument()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)

                Dim br1 As BlockReference = tr.GetObject(brid, OpenMode.ForRead)

                Dim brname As String = br1.Name

                If bt.Has(brname) Then
                    Dim btr As BlockTableRecord = tr.GetObject(bt(brname), OpenMode.ForRead)

                    If btr.HasAttributeDefinitions Then
                        Dim br2 As BlockReference = tr.GetObject(brid, OpenMode.ForRead)

                        For Each id As ObjectId In br2.AttributeCollection
                            If Not id.IsErased Then
                                Dim attRef As AttributeReference = tr.GetObject(id, OpenMode.ForWrite)

                                If attValues IsNot Nothing AndAlso attValues.ContainsKey(attRef.Tag) Then
                                    If attValues(attRef.Tag) IsNot Nothing Then
                                        attRef.TextString = attValues(attRef.Tag)

                                    End If
                                End If
                            End If
                        Next
                    End If

                End If

            End Using
            tr.Commit()
        End Using
    End Sub

#End Region

    ''' <summary>
    ''' Puts a single object, given by its handle as hexadecimal text, into the implied (pickfirst)
    ''' selection, so the next command started can use it. For example, "2A" becomes handle 42. Text
    ''' that is not valid hexadecimal makes Convert.ToInt64 throw a FormatException, which
    ''' propagates to the caller.
    ''' </summary>
    Public Sub SelectObjects(ByVal ObjHandle As String)
        Dim Doc As Document
        Dim db As Teigha.DatabaseServices.Database
        Dim Ed As Editor
        Dim Tr As Transaction
        Try

            Doc = Application.DocumentManager.MdiActiveDocument
            If Doc Is Nothing Then
                Exit Sub
            End If

            db = Doc.Database

            Ed = Doc.Editor

            Tr = db.TransactionManager.StartTransaction()
            Try
                Using Doc.LockDocument()
                    Dim str As String
                    Dim retVid As ObjectId
                    Dim han As Handle

                    str = ObjHandle
                    han = New Teigha.DatabaseServices.Handle(Convert.ToInt64(str, 16))
                    ' The first argument False means no id is created for a handle the database
                    ' does not know.
                    retVid = db.GetObjectId(False, han, 0)
                    Dim o(0) As ObjectId
                    o(0) = retVid

                    Ed.SetImpliedSelection(o)

                    Tr.Commit()
                End Using
            Finally
                If Not Tr Is Nothing Then Tr.Dispose()
            End Try
        Catch ex As Teigha.Runtime.Exception

        End Try
    End Sub


#Region "Polyline-Properties"

    ''' <summary>
    ''' Applies property values given as text to a polyline, by the fixed keys Layer, Linetype,
    ''' ColorIndex, LinetypeScale and Material; a missing key leaves that property unchanged. The
    ''' polyline is reopened for write by its Id in a new transaction, so pl only supplies the id.
    ''' CInt and CDbl parse with the current culture, so "0,5" means one half under a German
    ''' culture.
    ''' </summary>
    Public Sub UpdatePolyline(ByVal pl As Polyline, ByVal PlValues As Dictionary(Of String, String))
        Dim Doc As Document
        Dim db As Teigha.DatabaseServices.Database
        Dim Tr As Transaction

        Try

            Doc = Application.DocumentManager.MdiActiveDocument
            If Doc Is Nothing Then
                Exit Sub
            End If

            db = Doc.Database

            Tr = Doc.Database.TransactionManager.StartTransaction()
            Try
                Using Doc.LockDocument()

                    Dim Plo As Polyline = Tr.GetObject(pl.Id, OpenMode.ForWrite)

                    If PlValues.ContainsKey("Layer") Then
                        Dim Layname As String = PlValues("Layer")
                        'CheckLayer creates the Layer if it's not yet existing
                        If CheckLayer(Layname, Nothing, False) Then
                            Plo.Layer = PlValues("Layer")
                        End If
                    End If

                    If PlValues.ContainsKey("Linetype") Then
                        Plo.Linetype = PlValues("Linetype")
                    End If

                    If PlValues.ContainsKey("ColorIndex") Then
                        Plo.ColorIndex = CInt(PlValues("ColorIndex"))
                    End If

                    If PlValues.ContainsKey("LinetypeScale") Then
                        Plo.LinetypeScale = CDbl(PlValues("LinetypeScale"))
                    End If

                    If PlValues.ContainsKey("Material") Then
                        Plo.Material = PlValues("Material")
                    End If

                End Using

                Tr.Commit()

            Finally
                If Not Tr Is Nothing Then Tr.Dispose()
            End Try
        Catch ex As Teigha.Runtime.Exception

        End Try


    End Sub

#End Region

#Region "Transformation"

    ''' <summary>
    ''' Turns a coordinate array into a Point3d. Three values map to X, Y and Z; two values map to X
    ''' and Y with Z set to 0. Any other length returns Nothing, which for the Point3d structure is
    ''' the origin (0,0,0), so a caller cannot tell it from a real origin.
    ''' </summary>
    Public Function ConvertDoubleToPoint3D(ByVal Pt() As Double) As Point3d
        Try

            If Pt.Length = 3 Then
                Dim p As New Point3d(Pt(0), Pt(1), Pt(2))
                Return p
            ElseIf Pt.Length = 2 Then
                Dim p As New Point3d(Pt(0), Pt(1), 0)
                Return p
            End If
        Catch ex As Teigha.Runtime.Exception

        End Try

        Return Nothing


    End Function

    ''' <summary>
    ''' Uses the first two entries of the array. A shorter array raises IndexOutOfRangeException,
    ''' which is not a Teigha exception and so propagates to the caller.
    ''' </summary>
    Public Function ConvertDoubleToPoint2D(ByVal Pt() As Double) As Point2d
        Try

            Dim p As New Point2d(Pt(0), Pt(1))
            Return p
        Catch ex As Teigha.Runtime.Exception

        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Places the 2D point in the XY plane at Z 0, so (3,4) gives (3,4,0).
    ''' </summary>
    Public Function ConvertPoint2DToPoint3D(ByVal Pt As Point2d) As Point3d
        Try

            Dim p As New Point3d(Pt.X, Pt.Y, 0)
            Return p
        Catch ex As Teigha.Runtime.Exception

        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Drops Z, so (3,4,5) gives (3,4).
    ''' </summary>
    Public Function ConvertPoint3DToPoint2D(ByVal Pt As Point3d) As Point2d

        Try
            Dim p As New Point2d(Pt.X, Pt.Y)
            Return p
        Catch ex As Teigha.Runtime.Exception

        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Returns a new three-element array {X, Y, Z}, the form ConvertDoubleToPoint3D accepts back.
    ''' </summary>
    Public Function ConvertPoint3DToPointDouble(ByVal Pt As Point3d) As Double()
        Try

            Dim d() As Double = {Pt.X, Pt.Y, Pt.Z}
            Return d
        Catch ex As Teigha.Runtime.Exception

        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Converts a point given in current UCS coordinates to WCS. The matrix maps the world axes
    ''' onto the UCS origin and axes, which is the same mapping as the UCS matrix itself. Example:
    ''' with the UCS origin at (10,0,0) and unrotated axes, UCS point (1,2,0) becomes WCS (11,2,0).
    ''' </summary>
    Public Function TranslatePoint3DToWCS(ByVal pt As Point3d) As Point3d
        Dim Doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim m As Matrix3d = New Matrix3d()
        Dim cs As CoordinateSystem3d = Doc.Editor.CurrentUserCoordinateSystem.CoordinateSystem3d

        m = Matrix3d.AlignCoordinateSystem(Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis, cs.Origin, cs.Xaxis, cs.Yaxis, cs.Zaxis)

        Dim p As Point3d = pt.TransformBy(m)
        Return p


    End Function

    ''' <summary>
    ''' Does the reverse of TranslatePoint3DToWCS by applying the inverted UCS matrix. With the UCS
    ''' from that example, WCS (11,2,0) becomes UCS (1,2,0).
    ''' </summary>
    Public Function TranslatePoint3DToUCS(ByVal pt As Point3d) As Point3d
        Dim Doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim UCS As Point3d = pt.TransformBy(Doc.Editor.CurrentUserCoordinateSystem.Inverse)
        Return UCS
    End Function

    ''' <summary>
    ''' Applies any given matrix to the point and returns the result; the argument is a structure
    ''' passed ByVal, so the caller's point stays the same.
    ''' </summary>
    Public Function TranslatePoint3DToMX(ByVal pt As Point3d, ByVal mx As Matrix3d) As Point3d
        Dim newp As Point3d = pt.TransformBy(mx)
        Return newp
    End Function

    ''' <summary>
    ''' Transforms an existing entity by the current UCS matrix. Geometry created with UCS values
    ''' used as world coordinates ends up where those values lie in the UCS. With the UCS origin at
    ''' (10,0,0), a line from (0,0,0) to (1,0,0) moves to (10,0,0)–(11,0,0). The change is committed
    ''' inside the document lock.
    ''' </summary>
    Public Sub TranslateEntityToUCS(ByVal entid As ObjectId)
        Try

            Dim Doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim Ent As Entity
            Dim Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Try
                Using Doc.LockDocument()

                    Ent = Tr.GetObject(entid, OpenMode.ForWrite)
                    Ent.TransformBy(Doc.Editor.CurrentUserCoordinateSystem)

                    Tr.Commit()
                End Using
            Finally
                If Not Tr Is Nothing Then Tr.Dispose()
            End Try
        Catch ex As Teigha.Runtime.Exception

        End Try

    End Sub

#End Region

#Region "Block-Routines"


    ''' <summary>
    ''' Opens the id for read and returns it as a BlockReference, or Nothing without a document. The
    ''' transaction is disposed without Commit, since nothing was changed.
    ''' </summary>
    Public Function GetBlockRefFromID(ByVal Id As ObjectId) As BlockReference
        Dim blkdef As BlockReference
        Dim Doc As Document = Application.DocumentManager.MdiActiveDocument

        If Doc Is Nothing Then Return Nothing
        Dim tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
        Try
            blkdef = tr.GetObject(Id, OpenMode.ForRead)
            Return blkdef

        Finally
            If Not tr Is Nothing Then tr.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Does the same lookup as GetBlockRefFromID but returns only Name, read while the transaction
    ''' is still open, or Nothing without a document.
    ''' </summary>
    Public Function GetBlockNameFromID(ByVal Id As ObjectId) As String
        Dim blkdef As BlockReference
        Dim Doc As Document = Application.DocumentManager.MdiActiveDocument

        If Doc Is Nothing Then Return Nothing
        Dim tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
        Try
            blkdef = tr.GetObject(Id, OpenMode.ForRead)
            Return blkdef.Name

        Finally
            If Not tr Is Nothing Then tr.Dispose()
        End Try

    End Function

#End Region

#Region "Userinput"
    ''' <summary>
    ''' Returns the picked point in UCS coordinates, or Nothing (the origin) on Enter, Esc or
    ''' without a document; Picked tells those apart from a pick at the origin. A PStart at exactly
    ''' the origin equals Nothing and so gives no base point or rubber band.
    ''' </summary>
    Public Function GetPointUser(ByVal Prompt As String, Optional ByVal PStart As Point3d = Nothing, Optional ByRef Picked As Boolean = False) As Point3d
        Dim Doc As Document
        Dim ed As Editor
        Dim pointoptions As PromptPointOptions
        Dim PntRes As PromptPointResult
        ' Picked is reset first, so every path that does not reach the OK check, including a
        ' Teigha exception, reports False.
        Picked = False
        Try
            Doc = Application.DocumentManager.MdiActiveDocument

            If Doc Is Nothing Then
                Return Nothing
            End If

            pointoptions = New PromptPointOptions("")

            pointoptions.Message = Prompt
            ' AllowNone lets Enter end the prompt with status None instead of prompting again.
            ' That status is not OK, so Enter is handled like a cancel.
            pointoptions.AllowNone = True
            If PStart <> Nothing Then
                pointoptions.BasePoint = PStart
                pointoptions.UseBasePoint = True
            End If

            ed = Doc.Editor

            PntRes = ed.GetPoint(pointoptions)

            Picked = (PntRes.Status = PromptStatus.OK)
            If PntRes.Status = PromptStatus.OK Then

                Dim Pt As Point3d = PntRes.Value
                Return Pt
            End If

        Catch ex As Teigha.Runtime.Exception


        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Shows a rectangle rubber band from PStart and returns the opposite corner as entered. On
    ''' cancel or without a document it returns Nothing, which is the origin.
    ''' </summary>
    Public Function GetCornerUser(ByVal Prompt As String, ByVal PStart As Point3d) As Point3d
        'Für Stretchdialog
        Dim Doc As Document
        Dim PntRes As PromptPointResult
        Try

            Doc = Application.DocumentManager.MdiActiveDocument

            If Doc Is Nothing Then Return Nothing

            PntRes = Doc.Editor.GetCorner(Prompt, PStart)

            If PntRes.Status = PromptStatus.OK Then

                Dim Pt As Point3d = PntRes.Value
                Return Pt
            End If

        Catch ex As Teigha.Runtime.Exception


        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Lets the user drag a rectangle aligned with the current UCS and returns the dragged point in
    ''' UCS coordinates. A helper block RtAutoMansfen, holding a 2 by 2 rectangle on layer 0, is
    ''' created if missing. It is then inserted at PStart rotated to the UCS X direction, stretched
    ''' through StretchBlock and erased again. ORTHOMODE is switched off for the drag and restored
    ''' in Finally, even after a Teigha exception.
    ''' </summary>
    Public Function GetCornerUCS(ByVal Prompt As String, ByVal PStart As Point3d) As Point3d
        '### Für : Ucsgeneral, Rechteck, increase, EBM, ...
        'Hier wird ein Block eingefügt (Ausgangsblock), um ein Objekt daranzuziehen

        ' Ort : Basis

        Dim blockname As String
        Dim scale As Double = 1
        Dim ort As Point3d
        Dim blkid As ObjectId
        Dim laenge, hoehe, lx, ly As Double
        Dim P1, P2 As Point3d
        Dim newpoint As Point3d
        Dim plid As ObjectId
        Dim ornt As Integer = 0
        Dim xc, yc As Integer
        Dim offp As Point3d
        Dim Newcord As CoordinateSystem3d
        Dim ang As Double

        Try
            ornt = Application.GetSystemVariable("ORTHOMODE")
            SetVariable("ORTHOMODE", 0)

            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            doc.Editor.WriteMessage(Prompt)
            Dim btexist As Boolean = False
            yc = PStart.Y
            xc = PStart.X
            offp = New Point3d(2, 2, 0)
            P1 = New Point3d(0, 0, 0)

            blockname = "RtAutoMansfen"
            Dim lname As String = "0"

            ' The helper block is built in this order. CreateBlock makes an empty definition with
            ' base point 0,0,0. DrawRectangle draws the rectangle from (0,0) to offp (2,2) in the
            ' current space, and SetLayer puts it on layer 0. AddObjectsToBlock then moves it from
            ' the current space into the definition, which it can only do once the definition
            ' exists.
            If Not IsBlockExist(blockname) Then
                Dim bp As Point3d = New Point3d(0, 0, 0)
                'Block anlegen
                Call CreateBlock(bp, blockname)
                plid = DrawRectangle(P1, offp, lname)
                SetLayer(plid, lname)
                Dim idcol As New ObjectIdCollection
                idcol.Add(plid)
                AddObjectsToBlock(blockname, idcol)

            End If

            Dim CurUcs As Matrix3d = doc.Editor.CurrentUserCoordinateSystem

            'Now load the geometric data from the UCS to get the rotation angle
            Newcord = CurUcs.CoordinateSystem3d
            ' GetAngleTo returns an unsigned angle between 0 and π, so the sign comes from the Y
            ' component of the UCS X axis. An X axis at -30° also gives 30°, and the check below
            ' turns it into -30° (in radians), so the block gets the UCS rotation.
            ang = Newcord.Xaxis.GetAngleTo(Vector3d.XAxis)  'Endrappert UCS/Ort muss rotiert werden

            ' damit automatisch nach rechts gezogen werden kann
            If Newcord.Xaxis.Coordinate(1) < 0 Then
                ang *= -1
            End If

            ' InsertBlock expects a WCS insertion point, while PStart is given in UCS.
            Dim pnt As Point3d = TranslatePoint3DToWCS(PStart)
            blkid = InsertBlock(blockname, pnt, lname, 1, ang)

            Dim newpt As Point3d = StretchBlock(blkid)
            ' The helper reference is erased before the result is converted, so only its
            ' definition stays in the drawing for the next call.
            DeleteBlockRefFromID(blkid)

            ' StretchBlock gives the origin on cancel; it is passed on unconverted.
            If newpt = Point3d.Origin Then Return Nothing

            Dim pt As Point3d = TranslatePoint3DToUCS(newpt)

            Return pt

        Catch ex As Teigha.Runtime.Exception

        Finally

            SetVariable("ORTHOMODE", ornt)

        End Try
        Return Nothing

    End Function

#End Region


#Region "Blockextents"
    ''' <summary>
    ''' Returns the width and height of a block reference's bounding box as {X size, Y size} in WCS.
    ''' For a rotated reference this is the size of the axis-aligned box around it. The reference is
    ''' found by its hexadecimal handle; BlkName is only checked to be defined. Without a document
    ''' or with an unknown name the result is {0, 0}. For example, bounds from (10,5) to (30,15)
    ''' give {20, 10}.
    ''' </summary>
    Public Function GetBlockExtents(ByVal BlkName As String, ByVal BlkHandle As String) As Double()
        Dim blkref As BlockReference
        Dim db As Teigha.DatabaseServices.Database

        Dim Doc As Document

        ' New Double(1) {} allocates two elements, both 0, which is what callers get when no
        ' measurement happens.
        Dim retVal As Double() = New Double(1) {}

        Doc = Application.DocumentManager.MdiActiveDocument

        If Doc Is Nothing Then
            Return retVal
        End If

        db = Doc.Database

        blkref = Nothing
        Using tr As Transaction = db.TransactionManager.StartTransaction()

            Dim blkTbl As Teigha.DatabaseServices.BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            If blkTbl.Has(BlkName) Then
                Dim str As String
                Dim retVid As ObjectId
                Dim han As Teigha.DatabaseServices.Handle

                str = BlkHandle
                han = New Teigha.DatabaseServices.Handle(Convert.ToInt64(str, 16))
                retVid = db.GetObjectId(False, han, 0)


                blkref = tr.GetObject(retVid, OpenMode.ForRead)

                Dim ext As Extents3d = blkref.Bounds

                Dim PMin As Point3d = ext.MinPoint

                Dim PMax As Point3d = ext.MaxPoint
                Dim l As Double = PMax.X - PMin.X
                Dim h As Double = PMax.Y - PMin.Y

                retVal(0) = l
                retVal(1) = h
            End If
        End Using

        Return retVal
    End Function
#End Region


#Region "getcurrentdrawingstuff"

    ''' <summary>
    ''' Returns Doc.Name, or an empty string without a document.
    ''' </summary>
    Public Function GetCurrentDrawingFullname() As String
        Dim Hap As HostApplicationServices
        Dim Doc As Document
        Dim fullname As String

        Doc = Application.DocumentManager.MdiActiveDocument

        If Doc Is Nothing Then
            Return ""
        End If

        Hap = Teigha.DatabaseServices.HostApplicationServices.Current
        fullname = Doc.Name
        Return fullname

    End Function


    ''' <summary>
    ''' Looks up the active layout by name through LayoutManager and opens its Layout object for
    ''' read. Returns Nothing without a document or when the lookup raises a Teigha exception.
    ''' </summary>
    Public Function GetCurrentLayout() As Teigha.DatabaseServices.Layout
        Dim lm As Teigha.DatabaseServices.LayoutManager
        Dim lay As Teigha.DatabaseServices.Layout
        Dim Db As Teigha.DatabaseServices.Database
        Dim Doc As Document
        Dim layoutname As String
        Dim layid As ObjectId
        Dim tr As Teigha.DatabaseServices.Transaction

        Try

            Doc = Application.DocumentManager.MdiActiveDocument

            If Doc Is Nothing Then Return Nothing

            Db = Doc.Database

            lm = Teigha.DatabaseServices.LayoutManager.Current

            tr = Db.TransactionManager.StartTransaction
            Try
                layoutname = lm.CurrentLayout

                layid = lm.GetLayoutId(layoutname)
                lay = tr.GetObject(layid, OpenMode.ForRead)
                Return lay

            Finally
                If Not tr Is Nothing Then tr.Dispose()
            End Try

        Catch ex As Teigha.Runtime.Exception

            Return Nothing
        End Try

    End Function


#End Region

#Region "Entity-Functions"

    ''' <summary>
    ''' Prompts for one entity with msg and returns its ObjectId. On cancel, without a document or
    ''' on a Teigha exception it returns Nothing, the null id. AddAllowedClass with exactMatch False
    ''' accepts Entity and every class derived from it; a rejected pick shows txWrongObject.
    ''' </summary>
    Public Function GetEntity(ByVal msg As String) As ObjectId

        Dim Doc As Document
        Dim Db As Teigha.DatabaseServices.Database
        Dim ed As Editor
        Dim retVid As ObjectId
        Dim Tr As Transaction
        Dim EntOptions As PromptEntityOptions
        Dim EntRes As PromptEntityResult

        Try
            Doc = Application.DocumentManager.MdiActiveDocument

            If Doc Is Nothing Then
                Return Nothing
            End If

            Db = Doc.Database

            ed = Doc.Editor

            retVid = Nothing
            Tr = Db.TransactionManager.StartTransaction()
            Try
                EntOptions = New PromptEntityOptions(msg)
                EntOptions.SetRejectMessage(txWrongObject)
                EntOptions.AddAllowedClass(GetType(Teigha.DatabaseServices.Entity), False)
                EntRes = ed.GetEntity(EntOptions)

                If EntRes.Status = PromptStatus.OK Then
                    retVid = EntRes.ObjectId
                End If

            Finally
                If Not Tr Is Nothing Then Tr.Dispose()
            End Try

            Return retVid

        Catch ex As Teigha.Runtime.Exception

        End Try

        Return Nothing


    End Function

    ''' <summary>
    ''' Returns the block name of a block reference entity. An entity whose class is not exactly
    ''' BlockReference gets a system-modal message and an empty string. Without a document the
    ''' result is Nothing, and on a Teigha exception "". Because the class is compared exactly,
    ''' classes derived from BlockReference count as not being blocks.
    ''' </summary>
    Public Function GetBlockNameEntity(ByVal ent As Entity) As String

        Dim rxc As RXClass
        Dim blkname As String
        Dim Db As Teigha.DatabaseServices.Database
        Dim blr As BlockReference
        Dim Doc As Document
        Dim ed As Editor
        Dim id As ObjectId

        Try
            blkname = ""

            Doc = Application.DocumentManager.MdiActiveDocument

            If Doc Is Nothing Then
                Return Nothing
            End If

            Db = Doc.Database

            ed = Doc.Editor

            rxc = RXObject.GetClass(GetType(BlockReference))

            id = ent.Id

            If id.ObjectClass = rxc Then
                blr = ent
                blkname = blr.Name

            Else
                MsgBox(txNotBlock, MsgBoxStyle.SystemModal)
            End If

            Return blkname

        Catch ex As Teigha.Runtime.Exception

            Return ""
        End Try


    End Function

    ''' <summary>
    ''' SelectLast supplies the set; only its first item is opened for read and returned, and the
    ''' transaction is then disposed without Commit.
    ''' </summary>
    Public Function GetLastObject() As Entity
        '### Gets the last Entity or Nothing if no last entity is Present

        Dim Doc As Document
        Dim Db As Teigha.DatabaseServices.Database
        Dim ed As Editor
        Dim ent As Entity
        Dim selres As PromptSelectionResult
        Dim selset As SelectionSet
        Dim selid As ObjectId
        Dim tr As Transaction
        Dim blkname As String

        Try
            blkname = ""
            Doc = Application.DocumentManager.MdiActiveDocument
            If Doc Is Nothing Then
                Return Nothing
            End If

            ent = Nothing
            Db = Doc.Database
            ed = Doc.Editor
            selres = ed.SelectLast
            If selres.Status = PromptStatus.OK Then
                selset = selres.Value
                selid = selset.Item(0).ObjectId
                tr = Db.TransactionManager.StartTransaction
                Try
                    ent = tr.GetObject(selid, OpenMode.ForRead)

                Finally
                    If Not tr Is Nothing Then tr.Dispose()
                End Try

                Return ent
            Else
                Return Nothing
            End If
        Catch ex As Teigha.Runtime.Exception

            Return Nothing
        End Try

    End Function


    ''' <summary>
    ''' Moves an entity to a layer. A null id does nothing, and an erased entity is left without a
    ''' commit. The transaction is committed even when CheckLayer returns False, in which case the
    ''' entity keeps its layer.
    ''' </summary>
    Public Sub SetLayer(ByVal ent As ObjectId, ByVal Layername As String)
        Dim Doc As Document = Application.DocumentManager.MdiActiveDocument

        If Doc Is Nothing Then Exit Sub

        Dim db As Teigha.DatabaseServices.Database = Doc.Database

        Dim tr As Transaction = db.TransactionManager.StartTransaction()

        Try
            Using Doc.LockDocument()
                Dim NoId As ObjectId

                ' NoId is a default ObjectId, that is ObjectId.Null, so this tests for a non-null
                ' id.
                If Not ent = NoId Then

                    Dim En As Entity = tr.GetObject(ent, OpenMode.ForWrite)

                    If Not En.IsErased Then
                        If (CheckLayer(Layername, Nothing, False)) Then
                            En.Layer = Layername
                        End If
                        tr.Commit()
                    End If
                End If
            End Using
        Finally
            If Not tr Is Nothing Then tr.Dispose()
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Switches the current layout by name through LayoutManager inside a document lock. Returns
    ''' True unless a Teigha exception occurs, and False without a document.
    ''' </summary>
    Public Function SetActiveLayout(ByVal Layoutname As String) As Boolean
        Dim doc As Document
        Dim Db As Teigha.DatabaseServices.Database
        Dim tr As Transaction
        Dim lm As LayoutManager

        Try
            doc = Application.DocumentManager.MdiActiveDocument

            If doc Is Nothing Then
                Return False
            End If

            Db = doc.Database

            tr = Db.TransactionManager.StartTransaction()

            Try
                Using doc.LockDocument()

                    lm = LayoutManager.Current
                    lm.CurrentLayout = Layoutname

                End Using

                tr.Commit()
            Finally
                If Not tr Is Nothing Then tr.Dispose()
            End Try

            Return True

        Catch ex As Teigha.Runtime.Exception

            Return False
        End Try


    End Function

    ''' <summary>
    ''' Sets a system variable from text and picks the value type from that text. Numeric text
    ''' containing "." is written as a Double, other numeric text as an Int32, and anything else as
    ''' a String. So "0.5" gives Double 0.5, "2" gives Int32 2 and "ABC" a string. Callers such as
    ''' SendCommand pass Integers, which VB turns into text first. Returns False without a document
    ''' or on a Teigha exception, and True otherwise.
    ''' </summary>
    Public Function SetVariable(ByVal VarName As String, ByVal Val As String) As Boolean
        Dim db As Teigha.DatabaseServices.Database
        Dim trans As Transaction
        Dim doc As Document
        Dim dVal As Double
        Dim iVal As Integer

        Try
            doc = Application.DocumentManager.MdiActiveDocument

            If doc Is Nothing Then
                Return False
            End If

            db = doc.Database

            trans = db.TransactionManager.StartTransaction()
            Try
                ' The document is locked for the change because calls may come from outside a
                ' command context.
                Using doc.LockDocument()

                    If IsNumeric(Val) Then
                        If (InStr(Val, ".") <> 0) Then
                            dVal = Convert.ToDouble(Val)
                            Application.SetSystemVariable(VarName, dVal)
                        Else
                            iVal = Convert.ToInt32(Val)
                            Application.SetSystemVariable(VarName, iVal)
                        End If

                    Else
                        Application.SetSystemVariable(VarName, Val)

                    End If

                End Using
                trans.Commit()
            Finally
                If Not trans Is Nothing Then trans.Dispose()
            End Try

            Return True

        Catch ex As Teigha.Runtime.Exception

            '### Normally, it can not produced that a null
            ' database or transaction could come. So no message.
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Opens a view table record by id for read and returns it; the view table itself is opened
    ''' first but only read. Returns Nothing without a document or on a Teigha exception.
    ''' </summary>
    Public Function GetViewTableRecord(ByVal ViewId As ObjectId) As ViewTableRecord

        Dim vtbl As Teigha.DatabaseServices.ViewTable
        Dim vtblr As ViewTableRecord
        Dim db As Teigha.DatabaseServices.Database
        Dim trans As Transaction
        Dim Doc As Document

        Try
            Doc = Application.DocumentManager.MdiActiveDocument

            If Doc Is Nothing Then
                Return Nothing
            End If

            db = Doc.Database

            trans = db.TransactionManager.StartTransaction
            Try
                vtbl = trans.GetObject(db.ViewTableId, OpenMode.ForRead)
                vtblr = trans.GetObject(ViewId, OpenMode.ForRead)
                Return vtblr

            Finally
                If Not trans Is Nothing Then trans.Dispose()
            End Try

        Catch ex As Teigha.Runtime.Exception

            Return Nothing
        End Try

    End Function
#Region "Views"

    ''' <summary>
    ''' Creates a named view whose UCS and twist follow the current UCS, centred on cp. Any view of
    ''' that name is erased first in its own transaction. Then any UCS record of that name is
    ''' replaced by one copied from the current UCS, and a new view record with the given height and
    ''' width is linked to it. Returns the new view's id, or Nothing when a view of that name is
    ''' still found, without a document, or on a Teigha exception.
    ''' </summary>
    Public Function CreateView(ByVal cp As Point3d, ByVal vpHeight As Double, ByVal vpWidth As Double, ByVal Name As String) As ObjectId

        Dim p2d As Point2d
        Dim cp2d As Point2d
        Dim Doc As Document
        Dim db As Teigha.DatabaseServices.Database
        Dim tvt As Teigha.DatabaseServices.Transaction
        Dim btsd As Teigha.DatabaseServices.ViewTable
        Dim pvtbtr As Teigha.DatabaseServices.ViewTableRecord

        Dim tcoord As Point3d

        Try

            Doc = Application.DocumentManager.MdiActiveDocument

            If Doc Is Nothing Then
                Return Nothing

            End If

            db = Doc.Database

            ' cp is a UCS point; tcoord is its WCS position, and the centre computation below
            ' starts from it.
            tcoord = TranslatePoint3DToWCS(cp)
            p2d = ConvertPoint3DToPoint2D(tcoord)

            cp2d = ConvertPoint3DToPoint2D(cp)

            tvt = db.TransactionManager.StartTransaction()

            Using tvt
                Dim vline2 As Teigha.DatabaseServices.ViewTable
                Using Doc.LockDocument()

                    vline2 = tvt.GetObject(db.ViewTableId, OpenMode.ForRead)

                    If vline2.Has(Name) Then
                        Dim tid As ObjectId = vline2(Name)
                        Dim viewtablerecord As ViewTableRecord = tvt.GetObject(tid, OpenMode.ForWrite)
                        viewtablerecord.Erase()

                        ' Commits only when a view was erased; otherwise the transaction is
                        ' disposed without changes.
                        tvt.Commit()

                    End If
                End Using
            End Using

            tvt = db.TransactionManager.StartTransaction()

            Dim ucsr As UcsTableRecord


            Using tvt

                Using Doc.LockDocument()

                    'UCS-switch
                    Dim ucst As UcsTable = tvt.GetObject(db.UcsTableId, OpenMode.ForWrite)
                    If ucst.Has(Name) Then
                        Dim ucstrecord As UcsTableRecord = tvt.GetObject(ucst(Name), OpenMode.ForWrite)
                        ucstrecord.Erase()
                    End If

                    ucsr = New UcsTableRecord
                    ucsr.Name = Name
                    ucsr.Origin = Doc.Editor.CurrentUserCoordinateSystem.CoordinateSystem3d.Origin
                    ucsr.XAxis = Doc.Editor.CurrentUserCoordinateSystem.CoordinateSystem3d.Xaxis
                    ucsr.YAxis = Doc.Editor.CurrentUserCoordinateSystem.CoordinateSystem3d.Yaxis
                    Dim vDir As Vector3d = Doc.Editor.CurrentUserCoordinateSystem.CoordinateSystem3d.Zaxis

                    ucst.Add(ucsr)

                    tvt.AddNewlyCreatedDBObject(ucsr, True)


                    btsd = tvt.GetObject(db.ViewTableId, OpenMode.ForRead)

                    ' When this branch is not taken, the second transaction is disposed without
                    ' Commit, so the new UCS record is discarded as well.
                    If Not btsd.Has(Name) Then

                        btsd.UpgradeOpen()

                        Dim currentView As ViewTableRecord = Doc.Editor.GetCurrentView()


                        Dim viewId As ObjectId

                        pvtbtr = New ViewTableRecord

                        pvtbtr.Name = Name

                        ' Angle is the UCS X direction's angle to the world X axis, negated when
                        ' that axis points upward (Y > 0). It is the negative of the UCS rotation:
                        ' a UCS rotated by +90° gives -π/2. It becomes the view twist and rotates
                        ' the centre point below.
                        Dim Angle As Double = ucsr.XAxis.GetAngleTo(Vector3d.XAxis)

                        If ucsr.XAxis.Coordinate(1) > 0 Then
                            Angle *= -1
                        End If

                        Dim laenge, hoehe As Double
                        Dim winkel, x, y, kx, ky As Double
                        Dim kp As Point2d

                        ' laenge is the XY distance of the WCS centre from the world origin.
                        ' winkel is its angle from Math.Asin, in the range -π/2 to π/2, set to 0
                        ' at the origin to avoid dividing by zero.
                        laenge = Math.Sqrt(tcoord.Coordinate(0) ^ 2 + tcoord.Coordinate(1) ^ 2)
                        hoehe = tcoord.Coordinate(1)
                        winkel = If(laenge = 0, 0, Math.Asin(tcoord.Coordinate(1) / (laenge)))

                        x = 0
                        y = 0
                        kx = 0
                        ky = 0

                        ' Asin cannot tell left from right, so points with negative X use the
                        ' mirrored angle. Their polar angle is π - winkel, with cos(π - a) =
                        ' -cos(a) and sin(π - a) = sin(a) for a = winkel - Angle. Both branches
                        ' therefore rotate the WCS point about the world origin by Angle.
                        If tcoord.Coordinate(0) < 0 Then
                            kx = winkel - Angle
                            x = laenge * Math.Cos(kx) * -1
                            y = laenge * Math.Sin(kx)
                        Else

                            kx = winkel + Angle

                            x = laenge * Math.Cos(kx)
                            y = laenge * Math.Sin(kx)

                        End If

                        ' kp is the WCS centre rotated by the negative UCS angle. Example: UCS
                        ' rotated 90°, Angle -π/2, centre at WCS (0,10). Then laenge is 10, winkel
                        ' π/2 and kx 0, which gives kp (10,0).
                        kp = New Point2d(x, y)

                        pvtbtr.ViewTwist = Angle
                        pvtbtr.CenterPoint = kp


                        pvtbtr.Height = vpHeight
                        pvtbtr.Width = vpWidth


                        ' Links the view to the UCS record added above through that record's id,
                        ' which exists only after the record was added to the UCS table.
                        pvtbtr.SetUcs(ucsr.Id)

                        btsd.Add(pvtbtr)

                        ' The id is looked up by name after Add, and the transaction is committed
                        ' while still inside the document lock.
                        Dim viewtbid As ObjectId = btsd.Item(Name)
                        tvt.Commit()
                        Return viewtbid

                    Else
                        Return Nothing
                    End If

                End Using
            End Using

        Catch ex As Teigha.Runtime.Exception

            Return Nothing
        End Try

    End Function

#End Region

    ''' <summary>
    ''' Starts the 2.5-second polling timer whose Tick is handled by PowertoolsCuiTimer. The timer
    ''' is created on the first call; a call while it is already running only sets Interval again.
    ''' </summary>
    Public Sub LoadPowertoolsCui()

        If Timer1 Is Nothing Then Timer1 = New System.Windows.Forms.Timer
        Timer1.Interval = 2500
        If Not Timer1.Enabled Then Timer1.Start()

    End Sub

    ''' <summary>
    ''' Runs on each timer tick and returns at once while a previous tick is still being processed
    ''' or any command is active (CMDNAMES not empty), so the work is done only at an idle command
    ''' line. Once a document is open the timer is stopped, ending the polling; without a document
    ''' it keeps ticking. A Teigha exception shows a system-modal message, and Finally clears the
    ''' running flag.
    ''' </summary>
    Private Sub PowertoolsCuiTimer() Handles Timer1.Tick

        If Timer1Running Then Exit Sub

        Dim cmname As String = Application.GetSystemVariable("CMDNAMES")
        If cmname <> "" Then Exit Sub

        Try
            Timer1Running = True

            Dim Doc As Document = Application.DocumentManager.MdiActiveDocument

            If Doc Is Nothing Then
                Timer1Running = False
                Exit Sub
            End If

            Dim cuiDE As String = AppPath + "\CaldatecPowertoolsDE.cuix"
            Dim cuiEN As String = AppPath + "\CaldatecPowertoolsEN.cuix"

            Dim act As String = Application.GetSystemVariable("MENUNAME") & ".cuix"

            Timer1.Stop()

        Catch ex As Teigha.Runtime.Exception
            MsgBox("Error loading Powertools.cuix: " + Err.Description, MsgBoxStyle.SystemModal)
        Finally
            Timer1Running = False
        End Try


    End Sub

    ''' <summary>
    ''' Loads a .cuix file through the CUILOAD command with CMDECHO and FILEDIA at 0, so the file
    ''' name is read from the command line without a file dialog. The old values are restored by
    ''' queued AutoLISP setvar calls, because strings given to SendStringToExecute run only after
    ''' the current code returns. A direct restore would happen before CUILOAD ran. For FILEDIA 1
    ''' the queued text is (Setvar "FILEDIA" 1)(princ) followed by a space that ends the input.
    ''' </summary>
    Private Sub LoadCuix(ByVal cuiFile As String)
        ' Alle switches zurücksetzen
        Dim Doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim cmde As Object = Application.GetSystemVariable("CMDECHO")

        Dim filedia As Object = Application.GetSystemVariable("FILEDIA")

        Application.SetSystemVariable("CMDECHO", 0)

        Application.SetSystemVariable("FILEDIA", 0)


        Try
            ' The path is wrapped in quotes so that a name containing spaces reaches CUILOAD as
            ' one value.
            Doc.SendStringToExecute("_.cuiload """ + cuiFile + """" + vbCr, False, False, False)

        Catch ex As System.Exception

        End Try

        Doc.SendStringToExecute("(Setvar ""FILEDIA"" " + filedia.ToString() + ")(princ) ", False, False, False)

        Doc.SendStringToExecute("(Setvar ""CMDECHO"" " + cmde.ToString() + ")(princ) ", False, False, False)

    End Sub

    ''' <summary>
    ''' Switches on or off each layer whose name equals the name of a multileader style in the
    ''' drawing; styles without such a layer are skipped. This pairs with DrawMLeader, which puts a
    ''' new leader on the layer named after the current style. All layer changes are committed
    ''' together after the loop.
    ''' </summary>
    Public Sub MLeaderOnOff(ByVal Lon As Boolean)

        'Set all MLeaderlayers on/off

        Try
            Dim Doc As Document
            Dim Db As Teigha.DatabaseServices.Database
            Dim tr As Transaction
            Dim mldict As DBDictionary

            Doc = Application.DocumentManager.MdiActiveDocument
            If Doc Is Nothing Then Exit Sub
            Db = Doc.Database

            tr = Db.TransactionManager.StartTransaction

            Try
                mldict = tr.GetObject(Db.MLeaderStyleDictionaryId, OpenMode.ForRead)

                For Each ent As DBDictionaryEntry In mldict

                    Dim mstyle As MLeaderStyle = tr.GetObject(ent.Value, OpenMode.ForRead, False)
                    Dim MName As String = mstyle.Name
                    Dim idl As ObjectId
                    ' The document is locked per style, only around the layer lookup and change.
                    Using Doc.LockDocument
                        Dim lt As LayerTable = tr.GetObject(Db.LayerTableId, OpenMode.ForRead)

                        If lt.Has(MName) Then
                            idl = lt.Item(MName)
                            Dim l1 As LayerTableRecord = tr.GetObject(idl, OpenMode.ForWrite)
                            If Lon Then
                                l1.IsOff = False
                            Else
                                l1.IsOff = True
                            End If
                        End If

                    End Using
                Next

                tr.Commit()

            Finally
                If Not tr Is Nothing Then tr.Dispose()
            End Try

        Catch ex As Teigha.Runtime.Exception

        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Compares each key of the layout dictionary with LayoutName, ignoring case, so "layout1"
    ''' finds "Layout1". Returns False without a document, when no key matches, or on a Teigha
    ''' exception.
    ''' </summary>
    Public Function IsLayoutExist(ByVal LayoutName As String) As Boolean


        ' Check if the layout exists
        Try
            Dim Doc As Document
            Dim db As Teigha.DatabaseServices.Database
            Dim tr As Transaction
            Dim layoutdictionary As DBDictionary


            Doc = Application.DocumentManager.MdiActiveDocument

            If Doc Is Nothing Then
                Return False
            End If

            db = Doc.Database

            tr = db.TransactionManager.StartTransaction()
            Try
                layoutdictionary = tr.GetObject(db.LayoutDictionaryId, OpenMode.ForRead)

                For Each ent As DBDictionaryEntry In layoutdictionary
                    Dim q As String = ent.Key
                    If q.ToLower() = LayoutName.ToLower() Then
                        Return True
                    End If
                Next
            Finally
                If Not tr Is Nothing Then tr.Dispose()
            End Try
        Catch ex As Teigha.Runtime.Exception

            Return False
        End Try

    End Function

    ''' <summary>
    ''' Tests the block table for a definition of the given name. A name containing ".dwg" first
    ''' loses its last four characters, so "Door.dwg" is checked as "Door", as InsertBlock also
    ''' strips that extension. Returns False without a document or on a Teigha exception.
    ''' </summary>
    Public Function IsBlockExist(ByVal BlockName As String) As Boolean


        ' Check if the block already exists
        Try
            Dim doc As Document
            Dim db As Teigha.DatabaseServices.Database
            Dim tr As Transaction
            Dim blkTbl As Teigha.DatabaseServices.BlockTable


            doc = Application.DocumentManager.MdiActiveDocument

            If doc Is Nothing Then
                Return False
            End If

            If InStr(BlockName, ".dwg") > 0 Then
                BlockName = BlockName.Substring(0, BlockName.Length - 4)
            End If

            db = doc.Database

            tr = db.TransactionManager.StartTransaction()
            Try
                blkTbl = tr.GetObject(db.BlockTableId, OpenMode.ForRead)

                If blkTbl.Has(BlockName) Then
                    Return True
                End If

                Return False

            Finally
                If Not tr Is Nothing Then tr.Dispose()
            End Try
        Catch ex As Teigha.Runtime.Exception

            Return False
        End Try


    End Function

    ''' <summary>
    ''' Turns an existing block definition into a dynamic block that stretches along X by scripting
    ''' the block editor. It adds a linear parameter "Abstand" from 0,0 to (lx,0) with two stretch
    ''' actions, one for each end, then saves the definition and closes the editor. Points are
    ''' written as AutoLISP (list x y z) expressions. Running commands are cancelled first. OSMODE
    ''' is set to 0 for the run and restored in Finally when it was non-zero.
    ''' </summary>
    Public Sub MakeDynBlkX(ByVal lx As Double, ByVal ly As Double, ByVal BlkName2 As String)
        ' Blocknamen und Längen wird aus dem Rectangleblock ausgelesen und hierher geschickt
        ' Wandbreite und Höhe wird abgeglichen, also für WandNormal addiert, für WandWinkel subtrahiert
        Dim osm As Integer = 0
        Try

            Dim bedit, bparameterl1, bactionl1, bparameterb, bactiontool, varisetlm1 As String


            SendEscape()

            osm = Application.GetSystemVariable("OSMODE")

            If osm > 0 Then
                osm = osm
                SetVariable("OSMODE", "0")
            End If

            ' Numbers are turned into text with the current culture, so a decimal comma is
            ' replaced by a point to give valid coordinates. lx 2.5 under a German culture becomes
            ' "2,5" and then "2.5".
            Dim slx As String = Replace(lx.ToString, ",", ".")

            ' Worked values for lx 80 and ly 10: p0xyh "-100 -20 0.0", pwbb "40 20 0.0", p1xyh
            ' "180 -20 0.0" and p0xy "0.0 -10 0.0". The first stretch action's corners p1xyh and
            ' pwbb span x 40 to 180 and y -20 to 20. The second's corners p0xyh and pwbb span x
            ' -100 to 40.
            Dim p0xyh As String = Replace((ly * -10).ToString, ",", ".") + " " + Replace((ly * -2).ToString, ",", ".") + " 0.0"

            Dim pwbb As String = Replace((lx / 2).ToString, ",", ".") + " " + Replace(ly * 2, ",", ".") + " 0.0"
            Dim p1xyh As String = Replace((ly * 10 + lx).ToString, ",", ".") + " " + Replace(ly * -2, ",", ".") + " 0.0"

            Dim p0xy As String = "0.0 " + Replace((lx / 8 * -1).ToString, ",", ".") + " 0.0"

            bedit = "_-bedit " + BlkName2
            bparameterl1 = "_bparameter _linear _l Abstand" + vbCr + "0,0 (list " + slx + " 0.0) (list " + p0xy + ") 2"
            bactionl1 = "_bactiontool _stretch (list " + p0xy + ") (list " + slx + " 0.0) (list " + p1xyh + ") (list " + pwbb + ") _c (list " + p1xyh + ") (list " +
                       pwbb + ")  (list " + slx + " 0.0)"
            bparameterb = "_bparameter _base 0,0"
            bactiontool = "_bactiontool _stretch (list " + p0xy + ") 0,0 (list " + p0xyh + ") (list " + pwbb + ") _c (list " + p0xyh + ") (list " + pwbb + ") "

            ' Each step is a separate SendCommand, so every string is sent with CMDECHO 0 and ends
            ' with a return. Parameters are created before the actions that refer to them, and the
            ' editor is saved before it is closed.
            SendCommand(bedit + vbCr)
            SendCommand(bparameterl1 + vbCr)
            SendCommand(bactionl1 + vbCr)
            SendCommand(bparameterb + vbCr)
            SendCommand(bactiontool + vbCr)
            SendCommand("_bsave" + vbCr)
            SendCommand("_bclose" + vbCr)

        Catch ex As Teigha.Runtime.Exception

        Finally
            If osm > 0 Then
                SetVariable("OSMODE", osm.ToString)
            End If

        End Try

    End Sub


    ''' <summary>
    ''' Does the same block-editor scripting as MakeDynBlkX, but in two directions. A linear
    ''' parameter "Breite" runs along X from 0,0 to (lx,0) and "Hoehe" along Y from (lx,0) to
    ''' (lx,ly), each with two stretch actions. A point parameter with a move action is added as
    ''' well. Unlike MakeDynBlkX it has no Try block and leaves OSMODE unchanged.
    ''' </summary>
    Public Sub MakeDynBlkXY(ByVal lx As Double, ByVal ly As Double, ByVal BlkName2 As String)
        ' Blocknamen und Längen wird aus dem Rectangleblock ausgelesen und hierher geschickt
        ' Wandbreite und Höhe wird abgeglichen, also für WandNormal addiert, für WandWinkel subtrahiert

        SendEscape()

        Dim bskal, bedit, bskall, bstretch, bstretchl, bparameterb, bactionlh1, bpback1, bactionlb1, bpback2,
            bactiontool, bactiontoolh, bparameterp, bactionp, varisetlm1, bparameterl1, bparameterl2,
            bpback3, bpback4, bactionl1, bactionl2 As String

        Dim Slx As String = Replace(lx.ToString, ",", ".")
        Dim Sly As String = Replace(ly.ToString, ",", ".")

        Dim p0xyh As String = Replace((ly * -10).ToString, ",", ".") + " " + Replace((ly * -2).ToString, ",", ".") + " 0.0"

        Dim pwbb As String = Replace((lx / 2).ToString, ",", ".") + " " + Replace(ly * 2, ",", ".") + " 0.0"
        Dim p1xyh As String = Replace((ly * 10 + lx).ToString, ",", ".") + " " + Replace(ly * -2, ",", ".") + " 0.0"

        ' Worked values for lx 80 and ly 10: p0xy "0.0 -2 0.0", p2xy "96 0.0 0.0", pwbh "180 5
        ' 0.0", p1xy "-100 20 0.0", p2xyp1 "40 5 0.0" and p2xyp2 "140 105 0.0". The point
        ' parameter therefore sits at half width and half height of the block.
        Dim p0xy As String = "0.0 " + Replace((ly / 5 * -1).ToString, ",", ".") + " 0.0"
        Dim p2xy As String = Replace((lx / 5 + lx).ToString, ",", ".") + " 0.0 0.0"

        Dim pwbh As String = Replace((ly * 10 + lx).ToString, ",", ".") + " " + Replace(ly / 2, ",", ".") + " 0.0"


        Dim p1xy As String = Replace((ly * -10).ToString, ",", ".") + " " + Replace((ly * 2).ToString, ",", ".") + " 0.0"
        Dim p2xyp1 As String = Replace((lx / 2).ToString, ",", ".") + " " + Replace((ly / 2).ToString, ",", ".") + " 0.0"
        Dim p2xyp2 As String = Replace((lx / 2 + 100).ToString, ",", ".") + " " + Replace((ly / 2 + 100).ToString, ",", ".") + " 0.0"

        bedit = "_-bedit " + BlkName2
        bparameterb = "_bparameter _base 0,0"
        bparameterl1 = "_bparameter _linear _l Breite" + vbCr + "0,0 (list " + Slx + " 0.0) (list " + p0xy + ") 2"
        bactionl1 = "_bactiontool _stretch (list " + p0xy + ") (list " + Slx + " 0.0) (list " + p1xyh + ") (list " + pwbb + ") _c (list " + p1xyh + ") (list " +
                   pwbb + ")  (list " + Slx + " 0.0)"
        bactiontool = "_bactiontool _stretch (list " + p0xy + ") 0,0 (list " + p0xyh + ") (list " + pwbb + ") _c (list " + p0xyh + ") (list " + pwbb + ") "

        bparameterl2 = "_bparameter _linear _l Hoehe" + vbCr + "(list " + Slx + " 0.0) (list " + Slx + " " + Sly + ") (list " + p2xy + ") 2"
        bactionl2 = "_bactiontool _stretch (list " + p2xy + ") (list 0.0 " + Sly + ") (list " + pwbh + ") (list " + p1xy + ") _c (list " + pwbh + ") (list " +
                    p1xy + ")  (list 0.0 " + Slx + ")"
        bactiontoolh = "_bactiontool _stretch (list " + p2xy + ") 0,0 (list " + p0xyh + ") (list " + pwbh + ") _c (list " + p0xyh + ") (list " + pwbh + ") "
        bparameterp = "_bparameter _point (list " + p2xyp1 + ") (list " + p2xyp2 + ") 1"
        bactionp = "_bactiontool _move (list " + p2xyp1 + ") _c (list " + p2xyp2 + ") (list " + p2xyp1 + ")" + vbCr

        ' The base point, and the point parameter with its move action, are set up before the two
        ' linear parameters. Each linear parameter exists before the stretch actions that use it.
        SendCommand(bedit + vbCr)
        SendCommand(bparameterb + vbCr)
        SendCommand(bparameterp + vbCr)
        SendCommand(bactionp + vbCr)

        SendCommand(bparameterl1 + vbCr)
        SendCommand(bparameterl2 + vbCr)
        SendCommand(bactionl1 + vbCr)
        SendCommand(bactiontool + vbCr)
        SendCommand(bactionl2 + vbCr)
        SendCommand(bactiontoolh + vbCr)
        SendCommand("_bsave" + vbCr)
        SendCommand("_bclose" + vbCr)

    End Sub

#Region "Viewporttemp"

    ''' <summary>
    ''' Freezes (Freeze True) or thaws layers in the current viewport only, leaving their global
    ''' state alone. lname is either an exact layer name or a prefix ending in "*": "A-*" matches
    ''' "A-WALL" and "a-door", ignoring case, and "*" alone matches every layer. Nothing is done on
    ''' the Model layout, for an unknown exact name (a message is written), or without a current
    ''' viewport. After the commit a REGEN is sent so the viewport shows the change.
    ''' </summary>
    Public Sub VPThawLayer(ByVal lname As String, ByVal Freeze As Boolean)
        Dim Doc As Document = Application.DocumentManager.MdiActiveDocument
        If Doc Is Nothing Then Exit Sub

        Dim ed As Editor = Doc.Editor
        Dim db As Teigha.DatabaseServices.Database = Doc.Database

        Try

            Using tr As Transaction = db.TransactionManager.StartTransaction()

                'Get a reference to the named layer's LayerTableRecord
                Dim lm As LayoutManager = LayoutManager.Current
                Dim lay As Layout = tr.GetObject(lm.GetLayoutId(lm.CurrentLayout), OpenMode.ForRead)
                ' Echoes the current layout name to the command line on each call.
                ed.WriteMessage(ControlChars.Lf & "Layout: {0}" & ControlChars.Lf, lay.LayoutName)

                If lay.LayoutName <> "Model" Then

                    Dim lt As LayerTable = tr.GetObject(db.LayerTableId, OpenMode.ForRead, False)

                    Dim layIds As New ObjectIdCollection()

                    Dim lid As ObjectId
                    Dim counter As Integer

                    ' A "*" counts as a wildcard only in the last position; anywhere else the
                    ' whole text is looked up as an exact name.
                    If lname.LastIndexOf("*") = lname.Length - 1 Then
                        Dim newname As String = lname.Substring(0, lname.Length - 1)
                        counter = newname.Length


                        For Each lid In lt
                            Dim ltr As LayerTableRecord = tr.GetObject(lid, OpenMode.ForWrite)

                            Dim name As String = ltr.Name

                            ' Let's find out if it can fit our pattern (it's the right
                            ' size, for starters)
                            If name.Length >= counter Then
                                Dim namefrag As String = name.Substring(0, counter)
                                If newname.ToLower() = namefrag.ToLower() Then
                                    layIds.Add(lid)
                                End If
                            End If
                        Next
                    Else
                        If (lt.Has(lname)) Then
                            lid = lt.Item(lname)
                        Else
                            ed.WriteMessage("Layer: """ + lname + """ not available")
                            ' Leaving here disposes the transaction without Commit, so nothing has
                            ' been changed and no REGEN is sent.
                            Exit Sub
                        End If
                        layIds.Add(lid)

                    End If

                    ' Remember the current Viewport

                    Dim vpid As ObjectId = ed.CurrentViewportObjectId

                    If vpid.IsNull Then
                        ed.WriteMessage("No Viewport current.")
                        Exit Sub
                    End If

                    ' Freeze or thaw the layers in the current viewport


                    Using Doc.LockDocument()

                        ' FreezeLayersInViewport and ThawLayersInViewport take an enumerator over
                        ' the collected layer ids and change only this viewport's list of frozen
                        ' layers.
                        Dim vp As Viewport = tr.GetObject(vpid, OpenMode.ForWrite, False)
                        If Freeze Then
                            vp.FreezeLayersInViewport(layIds.GetEnumerator())

                        Else
                            vp.ThawLayersInViewport(layIds.GetEnumerator())
                        End If

                    End Using

                End If

                tr.Commit()
            End Using

            SendCommandCom("_REGEN" + vbCr)

        Catch ex As Teigha.Runtime.Exception

        Finally

        End Try

    End Sub

#End Region
#Region "Drawentities"

    ''' <summary>
    ''' Creates a multileader in model space from two points, each an indexable object of three
    ''' values: P1 starts the leader line and P2 places the content. Without PosBlock the content is
    ''' TextContent as MText; with PosBlock the named block is the content at P2, rotated by Ang1
    ''' when non-zero. The leader goes on the layer named after the current multileader style when
    ''' CheckLayer accepts it. Returns the new leader, or Nothing without a document or on a Teigha
    ''' exception.
    ''' </summary>
    Public Function DrawMLeader(ByVal P1 As Object, ByVal P2 As Object, Optional ByVal TextContent As String = "", Optional ByVal PosBlock As String = "", Optional ByVal Ang1 As Double = 0) As MLeader
        Dim layok As Boolean
        Dim mlLayer As String
        Dim pStart(2) As Double
        Dim pEnd(2) As Double

        mlLayer = Application.GetSystemVariable("CMLEADERSTYLE")
        layok = CheckLayer(mlLayer, Nothing, False)

        pStart(0) = P1(0)
        pStart(1) = P1(1)
        pStart(2) = P1(2)
        pEnd(0) = P2(0)
        pEnd(1) = P2(1)
        pEnd(2) = P2(2)

        Try
            Dim Doc As Document = Application.DocumentManager.MdiActiveDocument

            If Doc Is Nothing Then
                Return Nothing
            End If

            Dim ed As Editor = Doc.Editor
            Dim db As Teigha.DatabaseServices.Database = Doc.Database

            Using Doc.LockDocument()
                Using tr As Transaction = db.TransactionManager.StartTransaction()

                    Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                    Dim curSpace As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                    Dim ml As MLeader = New MLeader
                    Dim mt As MText = New MText

                    ml.SetDatabaseDefaults()
                    If layok Then
                        ml.Layer = mlLayer
                    End If

                    ' When PosBlock names a block that is not defined, no content is set and the
                    ' leader is created with neither text nor block.
                    If PosBlock = "" Then
                        ml.ContentType = ContentType.MTextContent
                        mt.SetDatabaseDefaults()
                        mt.SetContentsRtf(TextContent)
                        mt.Location = ConvertDoubleToPoint3D(pEnd)
                        ml.MText = mt
                    Else
                        If bt.Has(PosBlock) Then
                            ml.ContentType = ContentType.BlockContent
                            ml.BlockContentId = bt(PosBlock)
                            ml.BlockPosition = ConvertDoubleToPoint3D(pEnd)
                            If Ang1 <> 0 Then
                                ml.BlockRotation = Ang1
                            End If
                        End If
                    End If

                    ml.AddLeaderLine(ConvertDoubleToPoint3D(pStart))

                    Dim mls As MLeaderStyle = tr.GetObject(db.MLeaderstyle, OpenMode.ForRead)
                    ' For a non-annotative current style the leader is made non-annotative as
                    ' well, with EnableAnnotationScale set.
                    If mls.Annotative = AnnotativeStates.False Then
                        ml.Annotative = AnnotativeStates.False
                        ml.EnableAnnotationScale = True
                    End If

                    curSpace.AppendEntity(ml)
                    tr.AddNewlyCreatedDBObject(ml, True)

                    tr.Commit()

                    Return ml

                End Using
            End Using
        Catch ex As Teigha.Runtime.Exception

            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Creates a rotated linear dimension in model space. P1 and P2 are the extension-line origins,
    ''' P3 a point on the dimension line and Rotation the dimension-line angle in radians; each
    ''' point is a three-element array. The current dimension style is used. When that style is not
    ''' annotative the dimension is made non-annotative too, and Layer is applied only if CheckLayer
    ''' returns True.
    ''' </summary>
    Public Function DrawLinearDimension(ByVal P1() As Double, ByVal P2() As Double, ByVal P3() As Double, ByVal Rotation As Double, ByVal Layer As String) As RotatedDimension


        Try
            Dim Doc As Document = Application.DocumentManager.MdiActiveDocument

            If Doc Is Nothing Then
                Return Nothing
            End If

            Dim ed As Editor = Doc.Editor
            Dim db As Teigha.DatabaseServices.Database = Doc.Database


            Dim layok As Boolean = CheckLayer(Layer, Nothing, False)
            Using Doc.LockDocument()
                Using tr As Transaction = db.TransactionManager.StartTransaction()

                    Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                    Dim curSpace As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                    Dim RotatedDim As RotatedDimension = New RotatedDimension

                    Using RotatedDim
                        RotatedDim.XLine1Point = New Point3d(P1(0), P1(1), P1(2))
                        RotatedDim.XLine2Point = New Point3d(P2(0), P2(1), P2(2))
                        RotatedDim.Rotation = Rotation
                        RotatedDim.DimLinePoint = New Point3d(P3(0), P3(1), P3(2))
                        RotatedDim.DimensionStyle = db.Dimstyle
                        If layok Then
                            RotatedDim.Layer = Layer
                        End If
                        Dim mtr As DimStyleTableRecord = tr.GetObject(db.Dimstyle, OpenMode.ForRead)
                        If mtr.Annotative = AnnotativeStates.False Then
                            RotatedDim.Annotative = AnnotativeStates.False
                        End If

                        curSpace.AppendEntity(RotatedDim)

                        tr.AddNewlyCreatedDBObject(RotatedDim, True)

                        tr.Commit()

                        Return RotatedDim
                    End Using

                End Using
            End Using
        Catch ex As Teigha.Runtime.Exception

            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Adds to paper space a viewport clipped by a closed polyline with vertices (20,20), (120,20),
    ''' (120,140) and (20,120); the fifth vertex repeats the first. The polyline is appended before
    ''' its Id is read, because an object gets its id only when added to the database. Does nothing
    ''' while TILEMODE is on.
    ''' </summary>
    Public Sub DrawViewportTest()
        '### Create a Viewport with independent boundary polyline
        'See also the .NET SDK for further properties to be set
        Dim Doc As Document
        Dim db As Teigha.DatabaseServices.Database
        Dim Tr As Transaction
        Dim Pl As Polyline
        Dim Bt As BlockTable
        Dim Btr As BlockTableRecord
        Dim Rectid As ObjectId
        Dim Vp As Viewport

        Try
            Doc = Application.DocumentManager.MdiActiveDocument

            If Doc Is Nothing Then Exit Sub

            db = Doc.Database

            If db.TileMode Then
                'You can't create Viewports in modelspace
                Exit Sub
            End If

            Tr = db.TransactionManager.StartTransaction

            Try
                Using Doc.LockDocument()
                    Bt = Tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                    Btr = Tr.GetObject(Bt(BlockTableRecord.PaperSpace), OpenMode.ForWrite)

                    Pl = New Polyline
                    Pl.SetDatabaseDefaults()
                    Pl.AddVertexAt(0, New Point2d(20, 20), 0, 0, 0)
                    Pl.AddVertexAt(1, New Point2d(120, 20), 0, 0, 0)
                    Pl.AddVertexAt(2, New Point2d(120, 140), 0, 0, 0)
                    Pl.AddVertexAt(3, New Point2d(20, 120), 0, 0, 0)
                    Pl.AddVertexAt(4, New Point2d(20, 20), 0, 0, 0)
                    Pl.Closed = True
                    Btr.AppendEntity(Pl)
                    Tr.AddNewlyCreatedDBObject(Pl, True)

                    Rectid = Pl.Id

                    Vp = New Viewport

                    Btr.AppendEntity(Vp)
                    Tr.AddNewlyCreatedDBObject(Vp, True)

                    Vp.NonRectClipEntityId = Rectid
                    Vp.NonRectClipOn = True

                    'Show the work :-)
                    Vp.On = True
                    Tr.Commit()
                End Using
            Finally
                If Not Tr Is Nothing Then Tr.Dispose()
            End Try
        Catch ex As Teigha.Runtime.Exception


        End Try

    End Sub

    ''' <summary>
    ''' Draws a lightweight polyline from a flat coordinate array x0, y0, x1, y1 and so on, so eight
    ''' numbers give four vertices. It goes into model space when TILEMODE is on and into the
    ''' paper-space block otherwise. Layername, "0" by default, is applied when CheckLayer accepts
    ''' it. Returns the new id, or Nothing (the null id) without a document or on a Teigha
    ''' exception.
    ''' </summary>
    Public Function DrawLWPolyline(ByVal PtList As Object, ByVal Closed As Boolean, Optional ByVal Layername As String = "0") As ObjectId
        '### Creates a LWPolyline

        Dim Doc As Document
        Dim db As Teigha.DatabaseServices.Database
        Dim Tr As Transaction
        Dim Pl As Polyline
        Dim Bt As BlockTable
        Dim Btr As BlockTableRecord
        Dim Plid As ObjectId
        Dim d2, c As Integer
        Dim newp As Point2d

        Try

            Doc = Application.DocumentManager.MdiActiveDocument
            If Doc Is Nothing Then
                Return Nothing
            End If

            db = Doc.Database

            Tr = db.TransactionManager.StartTransaction

            Try
                Using Doc.LockDocument

                    Bt = Tr.GetObject(db.BlockTableId, OpenMode.ForRead)

                    If db.TileMode Then
                        Btr = Tr.GetObject(Bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    Else
                        Btr = Tr.GetObject(Bt(BlockTableRecord.PaperSpace), OpenMode.ForWrite)
                    End If
                    Pl = New Polyline
                    Pl.SetDatabaseDefaults()

                    d2 = PtList.Length / 2
                    For c = 0 To d2 - 1

                        newp = New Point2d(PtList(c * 2), PtList(c * 2 + 1))
                        Pl.AddVertexAt(c, newp, 0, 0, 0)

                    Next


                    If (CheckLayer(Layername, Nothing, False)) Then
                        Pl.Layer = Layername
                    End If
                    If Closed Then Pl.Closed = True

                    Btr.AppendEntity(Pl)
                    ' Plid is read after AppendEntity, which is the call that assigns the object
                    ' id.
                    Plid = Pl.Id

                    Tr.AddNewlyCreatedDBObject(Pl, True)
                    Tr.Commit()

                    Return Plid
                End Using
            Finally
                If Not Tr Is Nothing Then Tr.Dispose()
            End Try
        Catch ex As Teigha.Runtime.Exception

        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Adds a DBPoint at ip to model space, or to the paper-space block when TILEMODE is off, on
    ''' Layername when CheckLayer accepts it. Returns the point object, or Nothing without a
    ''' document or on a Teigha exception.
    ''' </summary>
    Public Function AddPoint(ByVal ip As Point3d, Optional ByVal Layername As String = "0") As DBPoint
        '### Plots a point.

        Dim Doc As Document
        Dim db As Teigha.DatabaseServices.Database
        Dim Tr As Transaction
        Dim cspace As BlockTableRecord
        Dim Bt As BlockTable
        Dim Dbp As DBPoint

        Try
            Doc = Application.DocumentManager.MdiActiveDocument

            If Doc Is Nothing Then
                Return Nothing
            End If

            db = Doc.Database

            Tr = db.TransactionManager.StartTransaction

            Try
                Using Doc.LockDocument()

                    Bt = Tr.GetObject(db.BlockTableId, OpenMode.ForRead)

                    If db.TileMode Then
                        cspace = Tr.GetObject(Bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    Else
                        cspace = Tr.GetObject(Bt(BlockTableRecord.PaperSpace), OpenMode.ForWrite)
                    End If


                    Dbp = New DBPoint(ip)
                    If (CheckLayer(Layername, Nothing, False)) Then
                        Dbp.Layer = Layername
                    End If
                    cspace.AppendEntity(Dbp)

                    Tr.AddNewlyCreatedDBObject(Dbp, True)
                    Tr.Commit()

                    Return Dbp

                End Using
            Finally
                If Not Tr Is Nothing Then Tr.Dispose()
            End Try
        Catch ex As Teigha.Runtime.Exception

            Return Nothing
        End Try

    End Function


    ''' <summary>
    ''' Adds an empty block definition named BlkName with the given base point and explode setting,
    ''' and returns it. Returns Nothing when the name is already defined, without a document, or on
    ''' a Teigha exception. Entities are moved into it afterwards with AddObjectsToBlock.
    ''' </summary>
    Public Function CreateBlock(ByVal BasePoint As Point3d, ByVal BlkName As String, Optional ByVal Explodable As Boolean = True) As BlockTableRecord

        Dim Doc As Document
        Dim db As Teigha.DatabaseServices.Database
        Dim Tr As Transaction
        Dim Bt As BlockTable
        Dim Btr As BlockTableRecord


        Try
            Doc = Application.DocumentManager.MdiActiveDocument

            If Doc Is Nothing Then
                Return Nothing
            End If

            db = Doc.Database


            Tr = db.TransactionManager.StartTransaction()
            Try

                Bt = Tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                'Check if the block already exists and if not then
                'create it
                If Not (Bt.Has(BlkName)) Then

                    Btr = New BlockTableRecord
                    Btr.Name = BlkName
                    Btr.Explodable = Explodable
                    Btr.Origin = BasePoint

                    Using Doc.LockDocument()
                        ' The block table is reopened for write only when a record is actually
                        ' added, and the document is locked only for this step.
                        Bt.UpgradeOpen()
                        Dim b1id As ObjectId = Bt.Add(Btr)
                        Tr.AddNewlyCreatedDBObject(Btr, True)
                        Tr.Commit()

                        Return Btr
                    End Using

                Else

                    Return Nothing

                End If
            Finally
                If Not Tr Is Nothing Then Tr.Dispose()
            End Try
        Catch ex As Teigha.Runtime.Exception

            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' AssumeOwnershipOf moves the given database-resident entities from their current owner, such
    ''' as the current space, into the named definition; they are not copied. GetCornerUCS builds
    ''' its helper block this way. An unknown block name changes nothing, although the transaction
    ''' is still committed.
    ''' </summary>
    Public Sub AddObjectsToBlock(ByVal BlkName As String, ByVal idcol As ObjectIdCollection)
        'Objects are added to an existing Block (Block must be previously created)

        Try


            Dim Doc As Document
            Dim db As Teigha.DatabaseServices.Database
            Dim Tr As Transaction
            Dim Bt As BlockTable
            Dim Btr As BlockTableRecord
            Dim Entid As ObjectId

            Doc = Application.DocumentManager.MdiActiveDocument

            If Doc Is Nothing Then Exit Sub

            db = Doc.Database

            Tr = db.TransactionManager.StartTransaction()
            Try
                Bt = Tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                'Check if the block exists
                If (Bt.Has(BlkName)) Then
                    Using Doc.LockDocument()

                        Entid = Bt(BlkName)
                        Btr = Tr.GetObject(Entid, OpenMode.ForWrite)
                        Btr.AssumeOwnershipOf(idcol)

                    End Using
                End If
                Tr.Commit()
            Finally
                If Not Tr Is Nothing Then Tr.Dispose()
            End Try

        Catch ex As Teigha.Runtime.Exception

        End Try

    End Sub

    ''' <summary>
    ''' Inserts a reference of a block into the current space and returns its id. An already defined
    ''' block is used as is. Otherwise FindFile looks on the search paths for BlkName plus ".dwg",
    ''' or BlkName itself is taken as a path, and that drawing is read and inserted as a definition
    ''' named after the file. The reference gets uniform Scale, rotation Angle and, if CheckLayer
    ''' accepts it, Layer; then DoAttUpdate rebuilds the attributes of every reference of that
    ''' block. Returns the null id when the file is missing or Insert fails.
    ''' </summary>
    Public Function InsertBlock(ByVal BlkName As String, _
                                ByVal Ip As Point3d, _
                                ByVal Layer As String, _
                                Optional ByVal Scale As Double = 1, _
                                Optional ByVal Angle As Double = 0 _
                                ) As ObjectId
        'Erzeugt Blockreferenz und stellt Eigenschaften ein
        Dim db As Teigha.DatabaseServices.Database
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        db = doc.Database
        Dim ed As Editor = doc.Editor
        Dim id As ObjectId
        Dim layok As Boolean

        Dim br As BlockReference = Nothing
        Dim blockname As String = ""
        Dim retval As ObjectId = Nothing

        retval = Nothing

        ' The side database is created without a default drawing, since ReadDwgFile fills it, and
        ' without a document. It is disposed in Finally whether or not the insertion succeeds.
        Dim ObjectDb As New Teigha.DatabaseServices.Database(False, True)
        Try
            Dim exist As Boolean = IsBlockExist(BlkName)

            Dim BlkNamedwg As String = BlkName

            ' The name is normalised both ways: "Door" gives BlkNamedwg "Door.dwg" for the file
            ' search, and "Door.dwg" gives BlkName "Door" for the block table lookup.
            If InStr(BlkName, ".dwg") = 0 Then
                BlkNamedwg = BlkName + ".dwg"
            Else
                BlkName = BlkName.Substring(0, BlkName.Length - 4)
            End If

            Dim File3s As String = ""

            If Not exist Then
                Try
                    File3s = HostApplicationServices.Current.FindFile(BlkNamedwg, db, FindFileHint.Default)
                Catch ex As Teigha.Runtime.Exception

                End Try

            End If

            ' When FindFile finds nothing or throws, BlkName itself is tried below as a file path.
            If File3s = "" Then

                File3s = BlkName

            End If

            Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
                Using doc.LockDocument()
                    If exist Then
                        Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                        id = bt(BlkName)
                    ElseIf System.IO.File.Exists(File3s) Then

                        Dim fil3s As String = File3s.Replace("\", "\\")

                        ObjectDb.ReadDwgFile(fil3s, System.IO.FileShare.Read, True, Nothing)

                        Dim BlockName1 As String = Teigha.DatabaseServices.SymbolUtilityServices.GetBlockNameFromInsertPathName(File3s)

                        ' Database.Insert with preserveSourceDatabase True copies the side
                        ' drawing's model space into a new definition named BlockName1 and returns
                        ' its id; a null id means the insertion failed.
                        id = db.Insert(BlockName1, ObjectDb, True)

                        If id.IsNull Then
                            ed.WriteMessage(vbLf + txErrorInsert)
                            Return (Nothing)
                        End If

                        ' For an annotative source drawing the new definition is marked
                        ' non-annotative, while the reference below still receives the current
                        ' annotation scale as a context.
                        If ObjectDb.AnnotativeDwg Then

                            Using btr As BlockTableRecord = tr.GetObject(id, OpenMode.ForWrite)

                                btr.Annotative = AnnotativeStates.False

                            End Using
                        End If

                    Else
                        Return (Nothing)
                    End If

                    ' The reference goes into CurrentSpaceId, the space the user is working in,
                    ' whereas other routines here pick model or paper space by TILEMODE.
                    Dim btr1 As BlockTableRecord = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                    br = New BlockReference(Ip, id)
                    br.ScaleFactors = New Scale3d(Scale)
                    br.Rotation = Angle
                    btr1.AppendEntity(br)
                    ' SetDatabaseDefaults runs after AppendEntity and before the layer assignment,
                    ' so an accepted Layer still overrides the default layer.
                    br.SetDatabaseDefaults()

                    layok = CheckLayer(Layer, Nothing, False)

                    If layok Then
                        br.Layer = Layer
                    End If

                    blockname = br.Name

                    If ObjectDb.AnnotativeDwg Then
                        Dim ocm As ObjectContextManager = db.ObjectContextManager
                        Dim contextCollection As ObjectContextCollection =
                            ocm.GetContextCollection("ACDB_ANNOTATIONSCALES")
                        Dim curContext As ObjectContext = contextCollection.CurrentContext
                        br.AddContext(curContext)
                    End If
                    retval = br.ObjectId

                    tr.AddNewlyCreatedDBObject(br, True)
                    tr.Commit()
                End Using
            End Using
        Finally
            If Not ObjectDb Is Nothing Then ObjectDb.Dispose()
        End Try

        ' br is set only once the reference was created, and DoAttUpdate runs after the commit, so
        ' it works on the reference as stored.
        If Not br Is Nothing Then

            DoAttUpdate(blockname)

        End If

        Return retval

    End Function

    ''' <summary>
    ''' Creates a named, selectable group containing the given entities and returns it. The name is
    ''' validated first; an invalid name raises a Teigha exception, which is caught to return
    ''' Nothing. When a group of that name exists, nothing is created and Nothing is returned. The
    ''' entities must already be in the database, because only their Ids go into the group.
    ''' </summary>
    Public Function CreateGroup(ByVal GrpName As String, ByVal Ents As DBObjectCollection) As Group
        'Create New group and Add Entities
        Dim doc As Document
        Dim db As Teigha.DatabaseServices.Database
        Dim grp As Group
        Dim trans As Transaction
        Dim grpDict As DBDictionary
        Dim objId As ObjectId
        Dim objIds As ObjectIdCollection
        Dim id As ObjectId
        Dim btrecord As BlockTableRecord
        Dim Bt As BlockTable
        Dim cnt As Integer

        Try
            doc = Application.DocumentManager.MdiActiveDocument
            If doc Is Nothing Then
                Return Nothing
            End If

            db = doc.Database
            grp = Nothing

            trans = db.TransactionManager.StartTransaction
            Try
                Using doc.LockDocument

                    grpDict = trans.GetObject(db.GroupDictionaryId, OpenMode.ForRead)

                    ' If a group with the same name exists, we cannot add
                    ' a new group (with the provided name)

                    SymbolUtilityServices.ValidateSymbolName(GrpName, False)

                    If (Not grpDict.Contains(GrpName)) Then

                        'Now, create a group (with the default 'isSelectable' status)
                        'and add it to both the group & dictionary tables
                        grp = New Group(GrpName, True)
                        grpDict.UpgradeOpen()

                        ' SetAt stores the group in the group dictionary under GrpName.
                        ' AddNewlyCreatedDBObject then registers it with the transaction before
                        ' any entities are inserted.
                        objId = grpDict.SetAt(GrpName, grp)
                        trans.AddNewlyCreatedDBObject(grp, True)

                        'Middle steap: add entities to the Modelspace as well

                        Bt = trans.GetObject(db.BlockTableId, OpenMode.ForRead)
                        If db.TileMode Then
                            btrecord = trans.GetObject(Bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                        Else
                            btrecord = trans.GetObject(Bt(BlockTableRecord.PaperSpace), OpenMode.ForWrite)
                        End If


                        objIds = New ObjectIdCollection

                        For cnt = 0 To Ents.Count - 1
                            id = Ents(cnt).Id
                            objIds.Add(id)
                        Next

                        ' InsertAt(0, …) puts the ids at the start of the group, in the order of
                        ' Ents.
                        grp.InsertAt(0, objIds)

                        ' And finally return the newly created group, to
                        ' whomever called this command

                    End If

                    trans.Commit()

                End Using
            Finally
                If Not trans Is Nothing Then trans.Dispose()
            End Try

            Return grp

        Catch ex As Teigha.Runtime.Exception

            Return Nothing
        End Try
    End Function


#End Region

#Region "Boundary,Zoom,Offset"


    ''' <summary>
    ''' Calls DrawBoundary without island detection and returns the first result, opened for read,
    ''' when its DXF class is POLYLINE or LWPOLYLINE; any other class returns Nothing without a
    ''' message. An empty result shows the txNotvalid message titled txMBA and returns Nothing. A
    ''' Nothing result from DrawBoundary returns Nothing without a message.
    ''' </summary>
    Public Function DrawSingleBoundary(ByVal ip As Point3d, ByVal Layer As String) As Polyline
        '#### Anstelle von DrawBoundary, identisch aber hier wird nur ein Polyline zurückgegeben
        'Hier besteht die Chance , dass eine maximale Polyline vom Ort gefunden wird

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Return Nothing
        Dim db As Teigha.DatabaseServices.Database = doc.Database
        Dim idcol As ObjectIdCollection
        Dim id As ObjectId

        Try
            idcol = DrawBoundary(ip, False, Layer)

            If Not idcol Is Nothing Then


                Dim trans As Transaction = db.TransactionManager.StartTransaction()
                Try

                    If idcol.Count > 0 Then
                        If Not IsNothing(idcol.Item(0)) Then
                            id = idcol.Item(0)

                            'Entity ist nur eine Polyline oder LWPoluline
                            If id.ObjectClass.DxfName = "POLYLINE" Or id.ObjectClass.DxfName = "LWPOLYLINE" Then
                                Dim newp As Polyline = trans.GetObject(id, OpenMode.ForRead)
                                Return newp
                            Else
                                Return Nothing
                            End If


                        End If
                    End If

                    MsgBox(txNotvalid, MsgBoxStyle.SystemModal, txMBA)

                    Return Nothing

                Finally
                    If trans IsNot Nothing Then trans.Dispose()
                End Try

            Else
                Return Nothing

            End If

        Catch ex As Teigha.Runtime.Exception

            Return Nothing
        End Try


    End Function

    ''' <summary>
    ''' Appends each entity of the boundary collection ent to model space (TILEMODE on) or the
    ''' paper-space block, on Layer when CheckLayer accepts it, and returns their new ids. When ent
    ''' is Nothing no commit happens and the returned collection is empty. On a Teigha exception the
    ''' result is Nothing.
    ''' </summary>
    Public Function DrawBoundary(ByVal ip As Point3d, ByVal DetectIslands As Boolean, ByVal Layer As String) As ObjectIdCollection
        '# Input- Point ist the Point where the Boundary is to be searched
        '# Parameters may be set to 'Detectislands' e.a.
        Dim doc As Document
        Dim oid3, eid As ObjectId
        Dim idcol As ObjectIdCollection
        Dim db As Teigha.DatabaseServices.Database
        Dim objids As ObjectIdCollection
        Dim Ed As Editor

        Try

            doc = Application.DocumentManager.MdiActiveDocument

            If doc Is Nothing Then
                Return Nothing
            End If

            db = doc.Database
            Ed = doc.Editor


            Dim btr As BlockTableRecord
            Dim ent As DBObjectCollection
            objids = New ObjectIdCollection()
            Dim tra As Transaction = db.TransactionManager.StartTransaction()


            Try
                Using doc.LockDocument()

                    Dim Bc As BlockTable

                    Dim layok As Boolean
                    ent = Nothing


                    Bc = tra.GetObject(db.BlockTableId, OpenMode.ForRead)
                    If db.TileMode Then
                        btr = tra.GetObject(Bc(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    Else
                        btr = tra.GetObject(Bc(BlockTableRecord.PaperSpace), OpenMode.ForWrite)
                    End If


                    If (Not ent Is Nothing) Then

                        For Each ob As DBObject In ent

                            Dim Boundary As Entity = ob
                            If (Not Boundary Is Nothing) Then

                                'CreateBoundary

                                layok = CheckLayer(Layer, Nothing, False)
                                If layok Then
                                    Boundary.Layer = Layer

                                End If
                                objids.Add(btr.AppendEntity(Boundary))
                                tra.AddNewlyCreatedDBObject(Boundary, True)

                            End If
                        Next

                        tra.Commit()

                    End If

                End Using
            Finally
                If Not tra Is Nothing Then tra.Dispose()
            End Try
            Return objids

        Catch ex As Teigha.Runtime.Exception

            Return Nothing
        End Try

    End Function


    ''' <summary>
    ''' Draws a closed four-vertex polyline in the current space from two opposite corners, pt1 and
    ''' pt3. The other corners mix their coordinates, giving the order pt1, (pt3.X, pt1.Y), pt3,
    ''' (pt1.X, pt3.Y); corners (0,0) and (2,2) give (0,0), (2,0), (2,2), (0,2). With mode 1 the
    ''' corners are built in UCS and each is then converted to WCS, so the rectangle stays aligned
    ''' with the UCS axes. pt3 is ByRef, so the caller's pt3 then holds the WCS value.
    ''' </summary>
    Public Function DrawRectangle(ByVal pt1 As Point3d, ByRef pt3 As Point3d, ByVal Layername As String, Optional ByVal mode As Integer = 0) As ObjectId
        'The Rectangle is drawn as 4-side-Polyline
        'Mode: 0 - Parameters in WCS, 1 - Parameters in UCS

        Dim Doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Teigha.DatabaseServices.Database = Doc.Database
        Dim ed As Editor
        Dim Pl As Polyline
        Dim plid As ObjectId
        Dim i As Integer
        Dim ptcoll As Point2dCollection
        Dim p1, plu, plo, p3 As Point2d
        Dim p1u, p3o As Point3d

        ed = Doc.Editor

        Pl = New Polyline(4)
        plid = ObjectId.Null

        Dim Tr As Transaction = db.TransactionManager.StartTransaction

        Try

            ptcoll = New Point2dCollection

            p1u = New Point3d(pt3.X, pt1.Y, pt1.Z)
            p3o = New Point3d(pt1.X, pt3.Y, pt1.Z)


            If mode = 1 Then

                pt1 = TranslatePoint3DToWCS(pt1)
                p1u = TranslatePoint3DToWCS(p1u)
                pt3 = TranslatePoint3DToWCS(pt3)
                p3o = TranslatePoint3DToWCS(p3o)

            End If

            ' Z is dropped here, so the vertices lie in the polyline's own plane at its default
            ' elevation.
            p1 = ConvertPoint3DToPoint2D(pt1)

            plu = ConvertPoint3DToPoint2D(p1u)
            p3 = ConvertPoint3DToPoint2D(pt3)
            plo = ConvertPoint3DToPoint2D(p3o)

            ptcoll.Add(p1)
            ptcoll.Add(plu)
            ptcoll.Add(p3)
            ptcoll.Add(plo)

            i = 0
            For Each Pt As Point2d In ptcoll

                Pl.AddVertexAt(i, ptcoll(i), 0, 0, 0)
                i = i + 1

            Next

            Pl.Closed = True

            ' A Nothing layer name skips the layer check and leaves the polyline on its default
            ' layer.
            If Not Layername Is Nothing Then
                Dim layok As Boolean = CheckLayer(Layername, Nothing, False)
                If layok Then
                    Pl.Layer = Layername
                End If
            End If

            ' The polyline is filled before the lock is taken; only the append and the commit need
            ' it.
            Using Doc.LockDocument
                Dim Btr As BlockTableRecord = Tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite)
                plid = Btr.AppendEntity(Pl)
                Tr.AddNewlyCreatedDBObject(Pl, True)
                Tr.Commit()
            End Using
        Finally
            If Not Tr Is Nothing Then Tr.Dispose()
        End Try

        Return plid

    End Function


    ''' <summary>
    ''' Sets the current view to a window, to the drawing extents, or around a centre point. When
    ''' pMin and pMax are both the origin, the extents are used: model extents in model space or
    ''' inside a floating viewport, and paper extents in paper space (CVPORT 1). A non-origin
    ''' pCenter keeps the current view size around that point instead. dFactor scales the resulting
    ''' height and width; 0 leaves the view size unchanged.
    ''' </summary>
    Public Sub Zoom(ByVal pMin As Point3d, ByVal pMax As Point3d, ByVal pCenter As Point3d, ByVal dFactor As Double)
        'Modelspace:
        'Wenn pMin und pMax gleich 0 sind, Return soll die Zoomextends TRUE sein
        'Soll die Zoomextends FALSE sein, müssen die normalen Werte der pMin und pMax eingesetzt werden (normales Fenster)

        'Working in the paperspace

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Teigha.DatabaseServices.Database = doc.Database

        Dim cv As Integer = Convert.ToInt32(Application.GetSystemVariable("CVPORT"))

        If db.TileMode = True Then
            If pMin.Equals(New Point3d()) And pMax.Equals(New Point3d()) Then
                pMin = db.Extmin
                pMax = db.Extmax
            End If

        ElseIf (cv = 1) Then
            If pMin.Equals(New Point3d()) And pMax.Equals(New Point3d()) Then
                pMin = db.Pextmin
                pMax = db.Pextmax
            End If

        Else
            If pMin.Equals(New Point3d()) And pMax.Equals(New Point3d()) Then
                pMin = db.Extmin
                pMax = db.Extmax
            End If
        End If


        'get a reference to database table record of the active modelspace viewport
        Dim tr As Transaction = db.TransactionManager.StartTransaction()

        Try

            Dim vtr As ViewTableRecord = doc.Editor.GetCurrentView()

            Try

                Dim matUCS2WCS As Matrix3d

                ' These three steps build the DCS-to-WCS matrix of the current view: the plane of
                ' the view direction, moved to the target and turned by the twist. It is inverted
                ' below so that extents and centre are expressed in the view's own coordinates,
                ' which the view record's sizes and CenterPoint use.
                matUCS2WCS = Matrix3d.PlaneToWorld(vtr.ViewDirection)
                matUCS2WCS = Matrix3d.Displacement(vtr.Target - Point3d.Origin) * matUCS2WCS
                matUCS2WCS = Matrix3d.Rotation(-vtr.ViewTwist, vtr.ViewDirection, vtr.Target) * matUCS2WCS

                If Not (pCenter.DistanceTo(Point3d.Origin) = 0) Then
                    ' With a centre given, the window is the current view size around it. These
                    ' pMin and pMax only feed Extents, while width and height below come straight
                    ' from the view.
                    pMin = New Point3d(pCenter.X - vtr.Width / 2, pCenter.Y - vtr.Height / 2, 0)
                    pMax = New Point3d((vtr.Width / 2) + pCenter.X, (vtr.Height / 2) + pCenter.Y, 0)
                End If
                Dim Extents As New Extents3d(pMin, pMax)

                Dim dViewRatio As Double
                Dim width, height As Double
                Dim center As Point2d

                dViewRatio = (vtr.Width / vtr.Height)

                matUCS2WCS = matUCS2WCS.Inverse()
                Extents.TransformBy(matUCS2WCS)

                If Not (pCenter.DistanceTo(Point3d.Origin) = 0) Then
                    width = vtr.Width
                    height = vtr.Height
                    If dFactor = 0 Then
                        ' The centre is converted to view coordinates only when dFactor is 0; with
                        ' a non-zero dFactor pCenter is used as given.
                        pCenter = pCenter.TransformBy(matUCS2WCS)

                    End If

                    center = New Point2d(pCenter.X, pCenter.Y)
                Else
                    ' Taken from the extents in view coordinates: min (0,0) and max (300,100) give
                    ' width 300, height 100 and centre (150,50).
                    width = (Extents.MaxPoint.X - Extents.MinPoint.X)
                    height = (Extents.MaxPoint.Y - Extents.MinPoint.Y)

                    Dim xx As Double = ((Extents.MaxPoint.X + Extents.MinPoint.X) * 0.5)
                    Dim yy As Double = ((Extents.MaxPoint.Y + Extents.MinPoint.Y) * 0.5)
                    center = New Point2d(xx, yy)

                End If

                ' Keeps the whole width visible. With a view ratio of 2 and extents of 300 by 100,
                ' 300 is greater than 200, so height becomes 150. A narrower window such as 100 by
                ' 100 keeps its height.
                If (width > (height * dViewRatio)) Then
                    height = width / dViewRatio
                End If

                ' dFactor multiplies both sizes, so 1.1 adds a 10% margin and turns a 300 by 150
                ' window into 330 by 165.
                If Not (dFactor = 0) Then
                    vtr.Height = height * dFactor
                    vtr.Width = width * dFactor
                End If

                vtr.CenterPoint = center


                ' The modified record is applied with SetCurrentView and then disposed in Finally.
                ' The transaction only wraps the operation and carries no database changes.
                doc.Editor.SetCurrentView(vtr)

            Finally
                'dispose of view record
                If Not (vtr Is Nothing) Then
                    vtr.Dispose()
                End If

            End Try

            tr.Commit()

        Finally
            'dispose of transaction
            If Not (tr Is Nothing) Then
                tr.Dispose()
            End If

        End Try

    End Sub


    ''' <summary>
    ''' Creates offset curves of pl at distance dist, with the sign of dist choosing the side. All
    ''' of them are appended to model space (TILEMODE on) or the paper-space block. When Layer is
    ''' not the marker "$$", each curve goes on that layer if CheckLayer accepts it. Returns the
    ''' last curve, or Nothing when none was created or without a document.
    ''' </summary>
    Public Function Offset(ByVal pl As Teigha.DatabaseServices.Polyline, ByVal dist As Double, Optional ByVal Layer As String = "$$") As Teigha.DatabaseServices.Polyline

        'Multiple offsets are possible, the last one is returned

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument

        If (doc Is Nothing) Then Return Nothing

        Dim Db As Teigha.DatabaseServices.Database

        Db = doc.Database

        Dim pld As Teigha.DatabaseServices.Polyline

        pld = Nothing

        Dim tr As Transaction = Db.TransactionManager.StartTransaction
        Try

            Using doc.LockDocument()

                Dim bt As BlockTable = tr.GetObject(Db.BlockTableId, OpenMode.ForRead)

                Dim btr As BlockTableRecord

                If Db.TileMode Then
                    btr = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Else
                    btr = tr.GetObject(bt(BlockTableRecord.PaperSpace), OpenMode.ForWrite)
                End If

                Dim objs As DBObjectCollection

                objs = pl.GetOffsetCurves(dist)

                ' Each curve is appended and registered before its layer is set. It is then still
                ' open in the transaction, so the layer change is stored with the commit.
                For Each ent As Entity In objs
                    btr.AppendEntity(ent)
                    tr.AddNewlyCreatedDBObject(ent, True)

                    If Not Layer = "$$" Then
                        Dim layok As Boolean = CheckLayer(Layer, Nothing, False)
                        If layok Then
                            ent.Layer = Layer
                        End If
                    End If
                    pld = ent
                Next

                tr.Commit()

                Return pld
            End Using
        Finally
            'dispose of transaction
            If Not (tr Is Nothing) Then
                tr.Dispose()
            End If

        End Try


    End Function

#End Region

#Region "Entity-Move,Delete,Copy"
    ''' <summary>
    ''' Opens the reference for write and passes it to Delete, which erases it in a nested
    ''' transaction; the inner transaction commits first, then this one. GetCornerUCS uses this to
    ''' remove its temporary helper reference.
    ''' </summary>
    Public Sub DeleteBlockRefFromID(ByVal Id As ObjectId)

        Dim blkinst As BlockReference
        Dim Doc As Document = Application.DocumentManager.MdiActiveDocument

        If Doc Is Nothing Then
            Return
        End If

        Dim tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
        Try
            blkinst = tr.GetObject(Id, OpenMode.ForWrite)
            Delete(blkinst)
            tr.Commit()

        Finally
            If Not tr Is Nothing Then tr.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Reopens the entity by its Id for write in a new transaction and erases it inside a document
    ''' lock. With Nothing or an already erased entity the transaction is left uncommitted and the
    ''' drawing is unchanged.
    ''' </summary>
    Public Sub Delete(ByVal ent As Entity)
        '### Erases(!) the entity
        Dim Doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim Db As Teigha.DatabaseServices.Database
        Dim Tr As Transaction
        Dim Dent As Entity

        If Doc Is Nothing Then
            Exit Sub
        End If

        Db = Doc.Database

        Tr = Db.TransactionManager.StartTransaction()

        Try
            Using Doc.LockDocument()
                If Not ent Is Nothing Then
                    If Not ent.IsErased Then
                        Dent = Tr.GetObject(ent.Id, OpenMode.ForWrite)
                        Dent.Erase()
                        Tr.Commit()
                    End If
                End If

            End Using
        Finally
            If Not Tr Is Nothing Then Tr.Dispose()
        End Try

    End Sub


    ''' <summary>
    ''' Clone creates an unresident copy with the same properties. The copy is appended to model
    ''' space (TILEMODE on) or the paper-space block, so it lands there even when ent came from
    ''' another space. The move is done by Move in a nested transaction on the just-added copy,
    ''' before the outer commit.
    ''' </summary>
    Public Function Copy(ByVal ent As Entity, Optional ByVal FromPoint As Point3d = Nothing, _
                         Optional ByVal ToPoint As Point3d = Nothing, _
                         Optional ByVal Layer As String = "$$") As Entity
        '### Copies the supplied Entity of ent into the current database.
        'Layername: If no Layername is supplied, the entitiy is copied to it's original Layer
        'FromPoint, ToPoint: If Points are defined, the copied Entity is moved from FromPoint to ToPoint

        Dim Doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim Db As Teigha.DatabaseServices.Database
        Dim Tr As Transaction
        Dim Btr As BlockTableRecord
        Dim Bt As BlockTable
        Dim Dent As Entity
        Dim Nopoint As Point3d

        If Doc Is Nothing Then
            Return Nothing
        End If

        Db = Doc.Database

        Tr = Db.TransactionManager.StartTransaction

        Try
            Using Doc.LockDocument

                Bt = Tr.GetObject(Db.BlockTableId, OpenMode.ForRead)
                If Db.TileMode Then
                    Btr = Tr.GetObject(Bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Else
                    Btr = Tr.GetObject(Bt(BlockTableRecord.PaperSpace), OpenMode.ForWrite)
                End If

                Dent = ent.Clone

                If Not Layer = "$$" Then
                    Dim layok As Boolean = CheckLayer(Layer, Nothing, False)
                    If layok Then
                        Dent.Layer = Layer
                    End If
                End If

                Btr.AppendEntity(Dent)
                Tr.AddNewlyCreatedDBObject(Dent, True)

                ' Nopoint is the origin, so the move happens only when both points differ from
                ' (0,0,0). A move starting or ending exactly at the origin cannot be requested
                ' through Copy.
                If Not FromPoint = Nopoint And Not ToPoint = Nopoint Then
                    Move(Dent, FromPoint, ToPoint)
                End If
                Tr.Commit()

                Return Dent

            End Using
        Finally
            If Not Tr Is Nothing Then Tr.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Turns FromPoint (1,1,0) and ToPoint (4,5,0) into the vector (3,4,0) and applies it as a
    ''' displacement matrix. The entity is reopened for write by its Id, so ent only supplies the
    ''' Id. Returns True after the commit, and False without a document or on a Teigha exception.
    ''' </summary>
    Public Function Move(ByVal ent As Entity, ByVal FromPoint As Point3d, ByVal ToPoint As Point3d) As Boolean
        '### Uses a Displacement vector to move the entity.

        Dim Doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim Db As Teigha.DatabaseServices.Database
        Dim Tr As Transaction
        Dim Bt As BlockTable
        Dim Dent As Entity
        Dim Vec As Vector3d


        If Doc Is Nothing Then
            Return False
        End If

        Try

            Db = Doc.Database
            Tr = Db.TransactionManager.StartTransaction

            Try
                Using Doc.LockDocument


                    Bt = Tr.GetObject(Db.BlockTableId, OpenMode.ForRead)
                    Dent = Tr.GetObject(ent.Id, OpenMode.ForWrite)

                    Vec = FromPoint.GetVectorTo(ToPoint)
                    Dent.TransformBy(Matrix3d.Displacement(Vec))

                    Tr.Commit()

                    Return True

                End Using
            Finally
                If Not Tr Is Nothing Then Tr.Dispose()
            End Try
        Catch ex As Teigha.Runtime.Exception

            Return False
        End Try

    End Function

#End Region

#Region "Attributes"

    ' Add an attribute definition to a BlockTableRecord
    Public Function AddAttribute(ByVal Blockname As String, ByVal height As Double, ByVal invisible As Boolean, ByVal prompt As String, _
                                 ByVal position As Point3d, ByVal tag As String, ByVal textstring As String, _
                                 ByVal layer As String) As AttributeDefinition

        ' Builds an attribute definition with the given height, prompt, position, tag and default
        ' text. It is set visible, takes Invisible from the argument and is not verifiable. It is
        ' appended to the named definition and returned; the result is Nothing without a document
        ' or for an unknown block. Existing references get the new attribute only after their
        ' attributes are rebuilt, for example by DoAttUpdate.
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Teigha.DatabaseServices.Database

        If doc Is Nothing Then
            Return Nothing
        End If

        db = doc.Database

        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Using doc.LockDocument()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                If Not bt.Has(Blockname) Then
                    Return Nothing
                End If

                Dim btr As BlockTableRecord
                Dim id As ObjectId = bt(Blockname)
                btr = tr.GetObject(id, OpenMode.ForWrite)


                ' Create the attribute definition
                Dim adef As AttributeDefinition = New AttributeDefinition()
                adef.Height = height
                adef.Visible = True
                adef.Invisible = invisible
                adef.Prompt = prompt
                adef.Position = position
                adef.Tag = tag
                adef.TextString = textstring
                adef.Verifiable = False
                Dim layok As Boolean = CheckLayer(layer, Nothing, False)
                If layok Then
                    adef.Layer = layer
                End If
                ' in the Entities collection of the BlockTableRecord
                btr.AppendEntity(adef)

                ' and notify the transaction that a new object
                ' has been added
                tr.AddNewlyCreatedDBObject(adef, True)
                tr.Commit()
                Return adef
            End Using
        End Using
    End Function


    ''' <summary>
    ''' Resolves the id to an entity with GetEntityFromId and forwards to the Entity overload;
    ''' nothing happens when no entity comes back.
    ''' </summary>
    Public Sub Highlight(ByVal id As ObjectId, Optional ByVal UnHighlight As Boolean = False)
        Dim ent As Entity
        ent = GetEntityFromId(id)

        If Not ent Is Nothing Then
            Highlight(ent, UnHighlight)
        End If

    End Sub

#End Region

#Region "AutoCad-Entity"

    ''' <summary>
    ''' Highlights or unhighlights the whole entity. A path made of the entity's id and a Null
    ''' subentity id addresses the entity itself, not one of its parts. The entity is reopened for
    ''' write by Id and the transaction is committed.
    ''' </summary>
    Public Sub Highlight(ByVal ent As Entity, Optional ByVal UnHighlight As Boolean = False)
        'Highlights the selected entity 
        Dim Doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Teigha.DatabaseServices.Database
        Dim tr As Transaction
        Dim entnew As Entity
        Dim ids() As ObjectId
        Dim pat As FullSubentityPath
        Dim sei As SubentityId


        If Doc Is Nothing Then
            Exit Sub
        End If

        db = Doc.Database

        tr = db.TransactionManager.StartTransaction()

        Try
            Using Doc.LockDocument()
                entnew = tr.GetObject(ent.Id, OpenMode.ForWrite)
                ReDim ids(0)
                ids(0) = ent.Id
                sei = New SubentityId(SubentityType.Null, System.IntPtr.Zero)

                pat = New FullSubentityPath(ids, sei)

                If Not UnHighlight Then
                    entnew.Highlight(pat, True)
                Else
                    entnew.Unhighlight(pat, True)
                End If

                tr.Commit()

            End Using
        Finally
            If Not tr Is Nothing Then tr.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Opens the id for read and returns the object after the transaction is disposed, or Nothing
    ''' without a document.
    ''' </summary>
    Public Function GetEntityFromId(ByVal id As ObjectId) As Entity
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument

        If doc Is Nothing Then
            Return Nothing
        End If

        Dim ent As Entity = Nothing
        Dim db As Teigha.DatabaseServices.Database = doc.Database

        Using tr As Transaction = db.TransactionManager.StartTransaction()
            ent = tr.GetObject(id, OpenMode.ForRead)
        End Using

        Return ent
    End Function

    ''' <summary>
    ''' Regen recomputes the display from the drawing data, while Redraw below only refreshes the
    ''' screen through UpdateScreen. Both do nothing without a document.
    ''' </summary>
    Public Sub Regen()
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument

        If Not doc Is Nothing Then

            doc.Editor.Regen()
        End If

    End Sub

    Public Sub Redraw()
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument

        If Not doc Is Nothing Then
            doc.Editor.UpdateScreen()
        End If

    End Sub


    ''' <summary>
    ''' Returns the point at distance dist from pt in direction ang, measured in radians from the X
    ''' axis. For example, (1,1) with angle π/2 and distance 2 gives (1,3).
    ''' </summary>
    Public Function Polarpoint(ByVal pt As Point2d, ByVal ang As Double, ByVal dist As Double) As Point2d
        '### From ANT_Trans.dll
        Try

            Dim newx As Double = pt.X + (dist * Math.Cos(ang))
            Dim newy As Double = pt.Y + (dist * Math.Sin(ang))

            Dim newp As New Point2d(newx, newy)
            Return newp
        Catch ex As Teigha.Runtime.Exception
            Dim newp As New Point2d(0, 0)
            Return newp
        End Try
    End Function

#End Region

#Region "UserInput-Dialogs"

    ''' <summary>
    ''' Lets the user pick a block reference and drag it with DragObject.Jig. Changes made during
    ''' the jig are kept by committing the outer transaction only when Jig returns True, and
    ''' discarded by Abort otherwise. The reference is highlighted in a short nested transaction
    ''' before the jig starts.
    ''' </summary>
    Public Sub BlockMoveAndRotate()

        ' Get a reference to the Document in which we will work. 
        Dim Doc As Document = Application.DocumentManager.MdiActiveDocument

        ' Get a reference to its Editor object. 
        Dim ed As Editor = Doc.Editor

        ' Get a reference to the database of that document. 
        Dim Db As Teigha.DatabaseServices.Database = Doc.Database

        Dim pr As PromptEntityResult = ed.GetEntity("Select block ")

        If pr.Status = PromptStatus.OK Then
            ' Start a Transaction 
            Using tr As Transaction = Db.TransactionManager.StartTransaction()
                ' Open our BlockReference for write 
                Dim br As BlockReference = CType(tr.GetObject(pr.ObjectId, OpenMode.ForWrite), BlockReference)

                If Not br Is Nothing Then

                    Using tr1 As Transaction = Db.TransactionManager.StartTransaction
                        br.Highlight()
                        tr1.Commit()
                    End Using
                    If DragObject.Jig(br) Then
                        tr.Commit()
                    Else
                        tr.Abort()

                    End If
                End If
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Follows the same pattern as BlockMoveAndRotate for a picked polyline, using
    ''' DragObjectUcs.Rectang: commit when it returns True, abort otherwise.
    ''' </summary>
    Public Sub StretchRectang()
        'Rubberband for a Rectangle is shown

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument

        Dim ed As Editor = doc.Editor

        Dim db As Teigha.DatabaseServices.Database = doc.Database

        Dim pr As PromptEntityResult = ed.GetEntity("Select rectang ")


        If pr.Status = PromptStatus.OK Then

            Using tr As Transaction = db.TransactionManager.StartTransaction()

                Dim br As Polyline = CType(tr.GetObject(pr.ObjectId, OpenMode.ForWrite), Polyline)

                If Not br Is Nothing Then

                    Using tr1 As Transaction = db.TransactionManager.StartTransaction
                        br.Highlight()
                        tr1.Commit()
                    End Using

                    If DragObjectUcs.Rectang(br) Then

                        tr.Commit()
                    Else
                        tr.Abort()

                    End If
                End If
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Stretches the block reference blkid, or one the user picks with the prompt ask (default
    ''' "Select block "), through StretchBlk.Stretch. TmpPoint is reset to the origin first and is
    ''' returned after a successful stretch and commit. A cancelled pick, a False result or a Teigha
    ''' exception returns Nothing, the origin, with the transaction aborted or disposed.
    ''' GetCornerUCS relies on that origin result to detect a cancel.
    ''' </summary>
    Public Function StretchBlock(Optional ByVal blkid As ObjectId = Nothing, Optional ByVal ask As String = Nothing) As Point3d
        'Stretches the given block or a block selected by the user
        'ask is message to user
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument

        Dim ed As Editor = doc.Editor

        Dim db As Teigha.DatabaseServices.Database = doc.Database

        TmpPoint = New Point3d

        If ask Is Nothing Then ask = "Select block "

        Dim tr As Transaction = db.TransactionManager.StartTransaction()
        Try
            Using doc.LockDocument()
                Dim br As BlockReference

                ' blkid = Nothing compares against the null id, so an omitted argument leads to
                ' the user pick.
                If Not blkid = Nothing Then
                    'Block already defined
                    br = CType(tr.GetObject(blkid, OpenMode.ForWrite), BlockReference)
                Else
                    'Not yet defined, query the block
                    Dim pr As PromptEntityResult = ed.GetEntity(ask)
                    If Not pr.Status = PromptStatus.OK Then
                        Return Nothing
                    End If
                    br = CType(tr.GetObject(pr.ObjectId, OpenMode.ForWrite), BlockReference)
                End If

                If Not br Is Nothing Then


                    Try

                        If StretchBlk.Stretch(br) Then
                            tr.Commit()
                            Return TmpPoint
                        Else
                            tr.Abort()
                        End If

                    Catch ex As Teigha.Runtime.Exception

                    End Try
                End If
            End Using
        Finally
            If Not tr Is Nothing Then tr.Dispose()
        End Try

        Return Nothing

    End Function

#End Region

End Module
