' Gathers helper routines that drive a ZWCAD drawing through its .NET API. They read and write
' system variables, freeze and thaw layers, and create, insert and re-sync blocks and their
' attributes. They also convert and transform points, draw polylines, points, dimensions,
' boundaries and rectangles, build named views, zoom, and copy, move, erase, highlight or
' interactively stretch entities. Most routines fetch the active document, return early when none
' is open, start a transaction, lock the document before writing and commit at the end; many
' swallow ZWCAD runtime exceptions and return Nothing, False or a default value. Several chain
' together: InsertBlock re-syncs attributes through DoAttUpdate after its own commit, and
' GetCornerUCS builds a helper block, inserts it, stretches it and deletes the insert. The module
' compiles only when ZWCAD2014 or ZWCAD2015 is defined.
#If (ZWCAD2014 Or ZWCAD2015) Then
Imports MBA_Lib
Imports MBA_Lib.LibCommon
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput

Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.Runtime


Imports System.Runtime.InteropServices
Imports ZwSoft.ZwCAD


Module basCADComDotNET
#Const bmUNICODE = True


    ''' <summary>
    ''' Binds zds_queueexpr directly from the zwcad.exe host process; the Unicode modifier marshals
    ''' strExpr as a UTF-16 string, and the result comes back as a 32-bit integer.
    ''' </summary>
    Private Declare Unicode Function zds_queueexpr Lib "zwcad.exe" (ByVal strExpr As String) As Int32
    Private Timer1Running As Boolean = False


    ''' <summary>
    ''' Declared WithEvents, so a method in this module can attach to its Tick event with a Handles
    ''' clause; it holds Nothing until an instance is assigned.
    ''' </summary>
    Private WithEvents Timer1 As System.Windows.Forms.Timer


    ''' <summary>
    ''' Shown as the caption of the message box that DrawSingleBoundary raises when tracing yields
    ''' no boundary objects.
    ''' </summary>
    Public txMBA As String = "CALDATEC-MBA"


#Region "basInit"
    Public txtVersion As String = ""

    ''' <summary>
    ''' German user messages kept as public fields, so other code can read or overwrite them. In
    ''' this module txSelectObject is the prompt in PFrieze, txWrongObject the reject text in
    ''' GetEntity, txNotBlock the message in GetBlockNameEntity, txErrorInsert the failure line in
    ''' InsertBlock and txNotvalid the message in DrawSingleBoundary.
    ''' </summary>
    Public txIniFileNotFound As String = "INI-Datei wurde nicht gefunden oder ist unvollständig"
    Public txLimDbError As String = "Fehler bei Zugriff auf LIM-Datenbank"
    Public txLimited As String = "Diese Funktion ist mit dieser Lizenz nicht freigeschaltet"
    Public txDimSystem As String = "Sie verwenden Bemassungs-Stile ohne automatische Skalierung, d.h. pro Massstab einen anderen Stil. " & _
                                "Möchten Sie diese Methode auch für Führungslinien anwenden (empfohlen)?"
    Public txYes As String = "Ja"
    Public txNo As String = "Nein"
#End Region

#Region "basBlock"
    Public txDynBlock As String = "Mit der Bearbeitung wird dieser dynamische Block in einen statischen Block konvertiert. Möchten Sie fortfahren?"
#End Region

#Region "basBoundary"
    Public txNotvalid As String = "Keine gültige Umgrenzung gefunden"
#End Region

#Region "basSelection.vb"
    Public txWrongObject As String = "Ungültiges Objekt"
    Public txNotBlock As String = "Das Objekt ist keine Blockreferenz"
    Public txErrorInsert As String = "Block Einfügen fehlgeschlagen"

#Region "basDWG"
    Public txNoBoundary As String = "Keine Umgrenzung gefunden.. "
#End Region

    Public txSelectPoint As String = "Punkt wählen für Umgrenzung "

#End Region

    Public txSelectObject As String = "Objekt wählen"

    Public txFreezeCurrent As String = "Kann aktuellen Layer nicht frieren!"

    ''' <summary>
    ''' Module-wide point shared with the stretch code: StretchBlock resets it to (0,0,0) before
    ''' stretching and returns it after a successful stretch, so any value the stretch stores here
    ''' becomes StretchBlock's result.
    ''' </summary>
    Public TmpPoint As Point3d

    Public Sub SendEscape()
#If Win32 Then
        If IntPtr.Size = 8 Then
            Exit Sub
        End If
#End If

    End Sub


    ''' <summary>
    ''' Sends a command string through SendCommandCom with command echo suppressed, then restores
    ''' the user's CMDECHO setting whether or not the call failed.
    ''' </summary>
    Public Sub SendCommand(cmd As String)

        Dim cmdEcho As Integer
        ' GetSystemVariable returns an Object, and the assignment converts it implicitly to
        ' Integer. A saved 1 later reaches SetVariable as the string "1", which it sets back as
        ' Int32 1.
        cmdEcho = ZwSoft.ZwCAD.ApplicationServices.Application.GetSystemVariable("CMDECHO")
        SetVariable("CMDECHO", 0)
        Try

            SendCommandCom(cmd)


        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
        Finally
            ' Runs in Finally, so CMDECHO is restored after a swallowed ZWCAD exception as well as
            ' before any other exception type propagates to the caller.
            SetVariable("CMDECHO", cmdEcho)
        End Try

    End Sub

    ''' <summary>
    ''' Reports the names of the commands currently running according to CMDNAMES, and returns the
    ''' text "0" rather than an empty string when none is active, so callers compare against "0".
    ''' </summary>
    Public Function CheckCommand() As String
        Dim strName As String
        strName = ZwSoft.ZwCAD.ApplicationServices.Application.GetSystemVariable("CMDNAMES")

        If strName <> "" Then
            Return strName
        Else
            Return "0"
        End If
    End Function


#Region "Layer"


    ''' <summary>
    ''' Asks the user to pick an entity and freezes that entity's layer. In a paper-space layout
    ''' with a floating viewport active, the layer is frozen only in that viewport through
    ''' VPThawLayer; in every other case the layer name goes to LayerChange. Cancelling the pick
    ''' does nothing.
    ''' </summary>
    Public Sub PFrieze()
        Try

            Dim zcadDocument As ZwSoft.ZwCAD.ApplicationServices.Document
            zcadDocument = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            If zcadDocument Is Nothing Then Exit Sub

            Dim ent As Entity = GetEntity(txSelectObject)
            If Not ent Is Nothing Then
                Dim iVpActive As Integer = CInt(ZwSoft.ZwCAD.ApplicationServices.Application.GetSystemVariable("CVPORT"))
                Dim iTileMode As Integer = CInt(ZwSoft.ZwCAD.ApplicationServices.Application.GetSystemVariable("TILEMODE"))
                ' The branch depends on both variables. For TILEMODE 0 with CVPORT 2, the layer is
                ' frozen in the active viewport. For TILEMODE 0 with CVPORT 1 (the layout sheet
                ' itself), or for TILEMODE 1 (model space), LayerChange is called instead.
                If iTileMode = 0 And iVpActive > 1 Then
                    VPThawLayer(ent.Layer, True)
                Else
                    LayerChange(2, ent.Layer, True)

                End If
            End If

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
        End Try

    End Sub

    ''' <summary>
    ''' Reverses PFrieze for all layers. In an active floating viewport it thaws every layer in that
    ''' viewport only; otherwise it thaws all layers drawing-wide with the command-line LAYER
    ''' command.
    ''' </summary>
    Public Sub PThaw()
        Try
            Dim zcadDocument As ZwSoft.ZwCAD.ApplicationServices.Document
            zcadDocument = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            If zcadDocument Is Nothing Then Exit Sub

            Dim iTileMode As Integer = CInt(ZwSoft.ZwCAD.ApplicationServices.Application.GetSystemVariable("TILEMODE"))
            Dim iVpActive As Integer = CInt(ZwSoft.ZwCAD.ApplicationServices.Application.GetSystemVariable("CVPORT"))
            If iTileMode = 0 And iVpActive > 1 Then

                ' The "*" pattern sends VPThawLayer down its prefix branch with an empty prefix,
                ' which every layer name matches, so all layers are thawed in the active viewport.
                VPThawLayer("*", False)
            Else

                ' The underscore keeps the English command and option names, and the dash selects
                ' the command-line form of LAYER. The first carriage return ends the name input
                ' for Thaw, and the second ends the command.
                SendCommandCom("_-layer _t *" & vbCr & vbCr)
            End If
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
        End Try

    End Sub

#End Region

#Region "Utility"

    ''' <summary>
    ''' Builds a DataSet with a single table of id, name, value and type columns, as ReadVariables
    ''' uses to hold one row per system variable.
    ''' </summary>
    Private Function CreateDataset(tablename As String) As DataSet
        Dim ds As New DataSet()
        Dim variables As New DataTable(tablename)
        ds.Tables.Add(variables)

        With variables
            .Columns.Add("id", GetType(Long))
            .Columns.Add("name", GetType(String))
            .Columns.Add("value", GetType(String))
            .Columns.Add("type", GetType(Short))
        End With

        ' Declare an auto-increment id column.

        variables.Columns(0).AutoIncrement = True
        ' With the default step of 1, rows added without an id get 1, 2, 3 and so on in insertion
        ' order; ReadVariables relies on this and never sets id itself.
        variables.Columns(0).AutoIncrementSeed = 1

        Return ds
    End Function


    ''' <summary>
    ''' Writes a listing of all system variables into the command log. Logging is switched off,
    ''' QAFLAGS is changed, logging is switched on, the listing is sent and logging is switched off
    ''' again; QAFLAGS is restored in Finally.
    ''' </summary>
    Public Sub CreateLogFile()

        Dim _QAF As Integer
        ' Saved before any change, so the Finally block can put QAFLAGS back to the user's value
        ' even when one of the commands throws a ZWCAD exception.
        _QAF = ZwSoft.ZwCAD.ApplicationServices.Application.GetSystemVariable("QAFLAGS")

        Try
            ' The "_." prefix asks for the built-in English command, so a redefined or localized
            ' LOGFILEOFF does not change what runs.
            SendCommandCom("_.LOGFILEOFF" & vbCr)
            SetVariable("QAFLAGS", 2)
            ' The doubled quotes are VB escapes, so the text sent is (command"_setvar""?""*"), a
            ' LISP call that asks SETVAR to list every variable matching *. The trailing CR/LF
            ' submits it.
            Dim sCmd As String = "(command""_setvar""""?""""*"")" & vbCrLf

            ' The listing is sent only between this LOGFILEON and the LOGFILEOFF below, so the
            ' listing is the only command this call records in the log.
            SendCommandCom("_.LOGFILEON" & vbCr)

            SendCommandCom(sCmd)

            SendCommandCom("_.LOGFILEOFF" & vbCr)
            ' Switches back from the text window to the drawing area once the listing has been
            ' written.
            SendCommandCom("_.GRAPHSCR" & vbCr)

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
        Finally
            SetVariable("QAFLAGS", _QAF)
        End Try
    End Sub


    ''' <summary>
    ''' Builds a dataset of system variables by reading names from a log file and querying each
    ''' name's live value. It returns Nothing when no drawing is open, and an empty dataset when the
    ''' log file does not exist.
    ''' </summary>
    Public Function ReadVariables() As DataSet


        Dim zcadDocument As ZwSoft.ZwCAD.ApplicationServices.Document
        zcadDocument = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        If zcadDocument Is Nothing Then Return Nothing

        Dim _dataset = CreateDataset("variables")

        Dim iCount As Integer = 0

        Dim varDoubles As New ArrayList

        ' The log path is fixed to ZwCAD2014Var.log under AppPathTools, whatever the running
        ' version, and nothing here creates that file.
        Dim logfile As String = AppPathTools & "\ZwCAD2014Var.log"

        Dim vars As New ArrayList
        Dim sText As String = ""

        If System.IO.File.Exists(logfile) Then
            Dim sr As New System.IO.StreamReader(logfile)
            Try
                Dim _iCount As Integer = 0
                Dim _text As String = sr.ReadLine
                While Not _text Is Nothing
                    ' The first four lines of the log (counts 0 to 3) are skipped before any
                    ' parsing starts; the counter is only advanced after each read below.
                    If _iCount > 3 Then
                        ' IndexOf(" ") > 0 needs at least one character before the first space.
                        ' Lines without a space (-1) and lines that start with a space (0) are
                        ' ignored; otherwise the candidate name is everything before that first
                        ' space.
                        If _text.IndexOf(" ") > 0 Then
                            sText = _text.Substring(0, _text.IndexOf(" "))
                            Dim _up As Boolean = True

                            ' A token counts as a variable name only when upper-casing leaves it
                            ' unchanged. "ANGBASE" passes and "Befehl:" does not; a token with no
                            ' letters at all, such as "----", also passes.
                            If sText.ToUpper <> sText Then _up = False

                            ' "Befehl:" never reaches the first branch because of its lower-case
                            ' letters, so it falls to the ElseIf and ends the scan. ".LOGFILEON"
                            ' passes the case test but is excluded here, and it also ends the
                            ' scan.
                            If sText.Length > 0 And sText <> ".LOGFILEON" And _up Then
                                vars.Add(sText)
                            ElseIf sText = ".LOGFILEON" Or sText = "Befehl:" Then
                                Exit While
                            End If
                        End If
                    End If
                    _text = sr.ReadLine
                    _iCount += 1
                End While
            Catch ex As ZwSoft.ZwCAD.Runtime.Exception
                Debug.Print("1: " & Err.Description)
            Finally
                ' Closes the reader in Finally, so the log file is released even when a ZWCAD
                ' exception stops the scan part-way.
                sr.Close()
            End Try
            ' Values are not taken from the log text. Each collected name is queried live through
            ' GetVariable, so rows show the current settings, with points formatted as GetVariable
            ' renders them and unreadable values stored as "".
            For _iCount As Integer = 0 To vars.Count - 1
                Try


                    sText = vars.Item(_iCount)
                    If Not varDoubles.Contains(sText) Then
                        Dim _value As String = GetVariable(sText)
                        If sText = "LOGFILEMODE" Then _value = "0"
                        Dim _row = _dataset.Tables(0).NewRow

                        _row.Item("name") = sText
                        _row.Item("value") = _value
                        ' Only name, value and type are filled in. The id comes from the
                        ' auto-increment column, and type is 0 for every row.
                        _row.Item("type") = 0
                        _dataset.Tables(0).Rows.Add(_row)
                    End If
                Catch ex As ZwSoft.ZwCAD.Runtime.Exception
                    Debug.Print("2: " & Err.Description)
                End Try


            Next

        End If

        Return _dataset

    End Function


#End Region

#Region "Block"
    ''' <summary>
    ''' Updates all blockreferences in the Drawing with new Attributevalues 
    ''' </summary>
    ''' <param name="target"> Database-Entity to be updated</param>
    Public Sub SynchronizeAttributes(ByVal target As BlockTableRecord)
        ' Rebuilds the attribute references of every direct insert of the given block definition,
        ' so their attributes match the definition's current attribute definitions. Texts are
        ' carried over by tag, and the whole update runs in one transaction that commits at the
        ' end; a null definition throws before anything is opened.
        If target Is Nothing Then Throw New ArgumentNullException("btr")

        Dim zcadDocument As ZwSoft.ZwCAD.ApplicationServices.Document
        zcadDocument = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        If zcadDocument Is Nothing Then Exit Sub

        Using trans As Transaction = target.Database.TransactionManager.StartTransaction
            ' The document lock is needed because each block reference is opened for write. The
            ' lock is released at the end of this Using, just before Commit.
            Using zcadDocument.LockDocument

                If trans Is Nothing Then Throw New ZwSoft.ZwCAD.Runtime.Exception(ErrorStatus.NoActiveTransactions)

                ' Get the class for AttributeDefinitions - we need to filter for this
                Dim cAttDef As ZwSoft.ZwCAD.Runtime.RXClass = Runtime.RXObject.GetClass(GetType(AttributeDefinition))
                Dim attDefs As List(Of AttributeDefinition) = New List(Of AttributeDefinition)()
                ' Collect all the AttributeDefinitions of the block definition
                For Each ent As ObjectId In target
                    ' Compares runtime classes through the ObjectId without opening each entity.
                    ' Only entities whose class is exactly AttributeDefinition are opened and
                    ' collected, in the order the definition stores them.
                    If ent.ObjectClass = cAttDef Then
                        Dim attDef As AttributeDefinition = CType(trans.GetObject(ent, OpenMode.ForRead), AttributeDefinition)
                        ' Append our AttDefinition to the list
                        attDefs.Add(attDef)
                    End If
                Next


                ' With directOnly True, only references made directly to this definition are
                ' returned, not references to blocks that nest it. Each one is opened for write in
                ' the same transaction.
                For Each brId As ObjectId In target.GetBlockReferenceIds(True, False)
                    'Get all block references of specific block (target)
                    Dim br As BlockReference = CType(trans.GetObject(brId, OpenMode.ForWrite), BlockReference)
                    ' ResetAttributes works through the database's transaction manager, so it uses
                    ' trans, the transaction opened here, and relies on br already being open for
                    ' write.
                    ResetAttributes(br, attDefs)
                Next
            End Using

            trans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Replaces all attributes of one block reference. It stores each live attribute's text by tag
    ''' and erases it, then appends one new attribute per definition, placed and styled from the
    ''' definition, restoring the stored text where the tag matches. Tags that are new to the
    ''' definition get its default text; tags no longer defined disappear. It needs an active
    ''' transaction and br open for write.
    ''' </summary>
    Private Sub ResetAttributes(br As BlockReference, attDefs As List(Of ZwSoft.ZwCAD.DatabaseServices.AttributeDefinition))
        Dim tm As TransactionManager = br.Database.TransactionManager

        ' Start with a dictionary to store our pre-existing attributes
        Dim dict As Dictionary(Of String, String) = New Dictionary(Of String, String)()

        ' Loop through the existing attributes, storing their value in
        ' the dictionary and erasing them
        For Each arId As ObjectId In br.AttributeCollection
            If Not arId.IsErased Then
                Dim ar As AttributeReference = CType(tm.GetObject(arId, OpenMode.ForWrite), AttributeReference)
                ' Dictionary.Add throws ArgumentException when a reference holds two attributes
                ' with the same tag. Nothing catches it here or in SynchronizeAttributes, so the
                ' transaction is disposed without commit and no reference of the block changes.
                dict.Add(ar.Tag, ar.TextString)
                ar.Erase()
            End If
        Next

        ' Append an AttributeReference for each AttributeDefinition
        For Each attDef As AttributeDefinition In attDefs
            Dim ar As AttributeReference = New AttributeReference()

            ' SetAttributeFromBlock copies the definition's properties and maps them through the
            ' reference's transform, so position, rotation and scale follow where and how the
            ' block is inserted.
            ar.SetAttributeFromBlock(attDef, br.BlockTransform)
            ' Tag lookup uses the dictionary's default comparer, which is case-sensitive: an old
            ' attribute tagged "Name" does not pass its text to a definition tagged "NAME".
            If dict IsNot Nothing AndAlso dict.ContainsKey(attDef.Tag) Then
                ar.TextString = dict.Item(attDef.Tag)
            End If

            br.AttributeCollection.AppendAttribute(ar)
            ' AddNewlyCreatedDBObject must follow AppendAttribute. It registers the new attribute
            ' with the open transaction, so the commit in SynchronizeAttributes keeps it.
            tm.AddNewlyCreatedDBObject(ar, True)
        Next

    End Sub

    ''' <summary>
    ''' Looks up a block definition by name and re-syncs the attributes of all its references
    ''' through SynchronizeAttributes. An unknown name, or no open drawing, leaves the drawing
    ''' unchanged.
    ''' </summary>
    Public Sub DoAttUpdate(BlkName As String)

        Dim zcadDocument As ZwSoft.ZwCAD.ApplicationServices.Document
        zcadDocument = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        If zcadDocument Is Nothing Then Exit Sub

        Dim cadDatabase As Database
        cadDatabase = zcadDocument.Database
        Dim btr As BlockTableRecord = Nothing
        Using tr As Transaction = cadDatabase.TransactionManager.StartTransaction()
            Dim bt As BlockTable
            bt = CType(tr.GetObject(cadDatabase.BlockTableId, OpenMode.ForRead), BlockTable)
            If bt.Has(BlkName) Then btr = CType(tr.GetObject(bt.Item(BlkName), OpenMode.ForRead), BlockTableRecord)
            ' SynchronizeAttributes starts its own transaction while tr is still open, so its work
            ' is nested in tr and only becomes final when tr commits on the next line.
            If Not btr Is Nothing Then SynchronizeAttributes(btr)
            tr.Commit()
        End Using



    End Sub

    ''' <summary>
    ''' Changes the text of existing attributes on one block reference. Only tags that are keys in
    ''' attValues with a non-Nothing value are touched; other attributes keep their text, and none
    ''' are added or removed. Nothing happens when the block's definition is missing or has no
    ''' attribute definitions.
    ''' </summary>
    Public Sub UpdateAttributes(br As BlockReference, attValues As Dictionary(Of String, String))

        Dim zcadDocument As ZwSoft.ZwCAD.ApplicationServices.Document
        zcadDocument = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        If zcadDocument Is Nothing Then Exit Sub

        Dim cadDatabase As Database
        cadDatabase = zcadDocument.Database
        Using tr As Transaction = zcadDocument.Database.TransactionManager.StartTransaction()

            Using zcadDocument.LockDocument
                Dim bt As BlockTable
                bt = CType(tr.GetObject(cadDatabase.BlockTableId, OpenMode.ForRead), BlockTable)
                If bt.Has(br.Name) Then
                    Dim btr As BlockTableRecord = CType(tr.GetObject(bt.Item(br.Name), OpenMode.ForRead), BlockTableRecord)
                    If btr.HasAttributeDefinitions Then
                        'Update Attributesvalues

                        Dim blockr As BlockReference = CType(tr.GetObject(br.Id, OpenMode.ForRead), BlockReference)
                        For Each attId As ObjectId In blockr.AttributeCollection
                            If Not attId.IsErased Then
                                Dim attref As AttributeReference = CType(tr.GetObject(attId, OpenMode.ForWrite), AttributeReference)

                                ' Matching follows the comparer of the caller's dictionary. With
                                ' {"NR":"12"}, an attribute tagged NR gets "12", while one tagged
                                ' DATE keeps its text.
                                If Not attValues Is Nothing AndAlso attValues.ContainsKey(attref.Tag) Then
                                    If Not attValues(attref.Tag) Is Nothing Then
                                        attref.TextString = attValues(attref.Tag)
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

    ''' <summary>
    ''' Turns a hexadecimal handle string into an object id and makes that object the current
    ''' pickfirst selection. ZWCAD errors are swallowed.
    ''' </summary>
    Public Sub SelectObjects(ObjHandle As String)

        Try
            Dim zcadDocument As Document = Application.DocumentManager.MdiActiveDocument
            If zcadDocument Is Nothing Then Exit Sub

            Dim ZcadDb As Database = zcadDocument.Database
            Dim Ed As Editor = zcadDocument.Editor

            Dim Tr As Transaction = ZcadDb.TransactionManager.StartTransaction()

            Using Tr
                Using zcadDocument.LockDocument()

                    Dim sHandle As String = ObjHandle
                    ' The handle is parsed as base 16, so "1A3" becomes 419. Text that is not
                    ' hexadecimal throws FormatException, which is not a ZWCAD exception and
                    ' leaves this method.
                    Dim objHand As New Handle(Convert.ToInt64(sHandle, 16))
                    ' With createIfNotFound False, an unknown handle does not get a new id created
                    ' for it.
                    Dim objId As ObjectId = ZcadDb.GetObjectId(False, objHand, 0)

                    Dim arrayObjID(0) As ZwSoft.ZwCAD.DatabaseServices.ObjectId
                    arrayObjID(0) = objId
                    ' SetImpliedSelection makes this single object the pickfirst set, so the next
                    ' command that accepts a preselection acts on it.
                    Ed.SetImpliedSelection(arrayObjID)
                    Tr.Commit()
                    Exit Try
                End Using
            End Using
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
        End Try
    End Sub
#End Region

#Region "Polyline"
    ''' <summary>
    ''' Applies selected properties to a polyline from string values keyed "Layer", "Linetype",
    ''' "ColorIndex" and "LinetypeScale"; keys that are absent leave the property as it is. The
    ''' layer is only assigned when CheckLayer returns True for the given name.
    ''' </summary>
    Public Sub UpdatePolyline(pl As Polyline, PlValues As Dictionary(Of String, String))

        Try
            Dim zcadDocument As Document = Application.DocumentManager.MdiActiveDocument
            If zcadDocument Is Nothing Then Exit Sub

            Dim ZcadDb As Database = zcadDocument.Database

            Using Tr As Transaction = zcadDocument.Database.TransactionManager.StartTransaction()

                Using zcadDocument.LockDocument

                    ' The polyline is reopened for write by its Id in this transaction, so the
                    ' caller's pl may come from a finished transaction.
                    Dim NewPL As Polyline = CType(Tr.GetObject(pl.Id, OpenMode.ForWrite), Polyline)
                    Dim LayerName As String
                    If PlValues.ContainsKey("Layer") Then
                        LayerName = PlValues("Layer")

                        If CheckLayer(LayerName, Nothing, False) Then NewPL.Layer = PlValues("Layer")

                    End If

                    If PlValues.ContainsKey("Linetype") Then _
                                   NewPL.Linetype = PlValues("Linetype")

                    ' CInt turns "3" into colour index 3. Text that is not numeric throws
                    ' InvalidCastException, which is not a ZWCAD exception, so it leaves the
                    ' method uncaught.
                    If PlValues.ContainsKey("ColorIndex") Then _
                                   NewPL.ColorIndex = CInt(PlValues("ColorIndex"))

                    ' CDbl parses with the current culture, so under a German culture "0,5"
                    ' becomes 0.5. A non-numeric value throws InvalidCastException, which the
                    ' Catch below does not handle.
                    If PlValues.ContainsKey("LinetypeScale") Then _
                       NewPL.LinetypeScale = CDbl(PlValues("LinetypeScale"))


                    If PlValues.ContainsKey("Material") Then



                    End If
                End Using
                ' All property changes come before this single Commit. A ZWCAD exception on any of
                ' them leaves the polyline completely unchanged.
                Tr.Commit()


            End Using
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
        End Try
    End Sub

#End Region

#Region "Geometry"
    ''' <summary>
    ''' Three values give (x,y,z) and two give (x,y,0). Any other length falls past the If, and the
    ''' function returns the default Point3d (0,0,0); for example {1,2,3,4} yields the origin.
    ''' </summary>
    Public Function ConvertDoubleToPoint3D(Pt() As Double) As Point3d
        'Convert a Point Array to Point3d object. The parameter array can represent 2d point or 3d point.
        Try
            If Pt.Length = 3 Then
                Return New Point3d(Pt(0), Pt(1), Pt(2))
            ElseIf Pt.Length = 2 Then
                Return New Point3d(Pt(0), Pt(1), 0)
            End If
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception

        End Try
    End Function

    ''' <summary>
    ''' Uses the first two values and ignores the rest, so {1,2,3} gives (1,2). An array with fewer
    ''' than two values throws IndexOutOfRangeException, which the ZWCAD-only Catch does not handle.
    ''' </summary>
    Public Function ConvertDoubleToPoint2D(Pt() As Double) As Point2d

        'Convert a Point Array to Point2d object.

        Try
            Return New Point2d(Pt(0), Pt(1))
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception

        End Try
    End Function

    ''' <summary>
    ''' Places the 2D point on the XY plane with Z = 0, so (3,4) becomes (3,4,0).
    ''' </summary>
    Public Function ConvertPoint2DToPoint3D(Pt As Point2d) As Point3d
        'Convert a Point2d to Point3d object.

        Try
            Return New Point3d(Pt.Coordinate(0), Pt.Coordinate(1), 0)
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception

        End Try
    End Function


    ''' <summary>
    ''' Drops Z, projecting the point onto the XY plane: (3,4,9) becomes (3,4). DrawRectangle and
    ''' CreateView use this to get their 2D vertices and centres.
    ''' </summary>
    Public Function ConvertPoint3DToPoint2D(Pt As Point3d) As Point2d
        'Convert a Point3d to Point2d object.

        Try
            Return New Point2d(Pt.Coordinate(0), Pt.Coordinate(1))
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception

        End Try
    End Function

    Public Function ConvertPoint3DToPointDouble(Pt As Point3d) As Double()

        'Convert a Point3d to a Point Array.

        Try
            ' The bound 2 is the upper index, so p holds three elements for X, Y and Z.
            Dim p() As Double = New [Double](2) {}
            p(0) = Pt.Coordinate(0)
            p(1) = Pt.Coordinate(1)
            p(2) = Pt.Coordinate(2)

            Return p
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            Return Nothing

        End Try
    End Function

    ''' <summary>
    ''' Builds the matrix that maps the WCS axes onto the current UCS axes; applied to a point, it
    ''' turns UCS coordinates into WCS ones. With the UCS origin at (10,0,0) and unrotated axes,
    ''' (1,2,0) becomes (11,2,0). It throws when no drawing is open.
    ''' </summary>
    Public Function TranslatePoint3DToWCS(pt As Point3d) As Point3d
        'transforms a Point3d to WCS 

        Dim doc As ZwSoft.ZwCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
        Dim _mx As Matrix3d
        Dim _cs3d As CoordinateSystem3d


        _mx = New Matrix3d
        _cs3d = doc.Editor.CurrentUserCoordinateSystem.CoordinateSystem3d

        _mx = Matrix3d.AlignCoordinateSystem(Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, _
                                            Vector3d.ZAxis, _cs3d.Origin, _cs3d.Xaxis, _
                                            _cs3d.Yaxis, _cs3d.Zaxis)
        Return pt.TransformBy(_mx)

    End Function


    ''' <summary>
    ''' Applies the inverse of the current UCS matrix, undoing TranslatePoint3DToWCS: with the UCS
    ''' origin at (10,0,0), the WCS point (11,2,0) becomes (1,2,0).
    ''' </summary>
    Public Function TranslatePoint3DToUCS(pt As Point3d) As Point3d
        'transforms a Point3d to UCS 

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument

        Return pt.TransformBy(doc.Editor.CurrentUserCoordinateSystem.Inverse())

    End Function

    Public Function TranslatePoint3DToMX(pt As Point3d, mx As Matrix3d) As Point3d
        'transforms a Point3d by the given matrix 

        Dim pOut As Point3d = pt.TransformBy(mx)

        Return pOut
    End Function

    ''' <summary>
    ''' Transforms an entity by the current UCS matrix, treating its present WCS coordinates as if
    ''' they were UCS coordinates. With the UCS origin at (10,0,0), the entity shifts by +10 in X,
    ''' and calling it twice shifts it twice.
    ''' </summary>
    Public Sub TranslateEntityToUCS(ent As Entity)

        Try
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument

            Using tr As Transaction = doc.Database.TransactionManager.StartTransaction
                Using doc.LockDocument
                    Dim newEnt = CType(tr.GetObject(ent.Id, OpenMode.ForWrite), Entity)
                    newEnt.TransformBy(doc.Editor.CurrentUserCoordinateSystem)
                    tr.Commit()

                End Using
            End Using
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception

        End Try


    End Sub

#End Region

#Region "Get Functions"

    ''' <summary>
    ''' Opens the object as a BlockReference for reading and returns it, although the transaction is
    ''' disposed as the function returns. An Id that is not a block reference throws
    ''' InvalidCastException, and no drawing gives Nothing.
    ''' </summary>
    Public Function GetBlockRefFromID(Id As ZwSoft.ZwCAD.DatabaseServices.ObjectId) As ZwSoft.ZwCAD.DatabaseServices.BlockReference

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Return Nothing
        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction
            Dim _br As BlockReference
            _br = CType(tr.GetObject(Id, OpenMode.ForRead), BlockReference)
            Return _br

        End Using

    End Function


    ''' <summary>
    ''' Returns the BlockName of the object
    ''' </summary>
    Public Function GetBlockNameFromID(Id As ZwSoft.ZwCAD.DatabaseServices.ObjectId) As String

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Return Nothing

        ' Returns Nothing when no drawing is open and the reference's block name otherwise. The
        ' cast throws when the Id does not belong to a block reference.
        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction
            Dim _br As BlockReference
            _br = CType(tr.GetObject(Id, OpenMode.ForRead), BlockReference)
            Return _br.Name

        End Using

    End Function


    ''' <summary>
    ''' Prompts for a point, optionally rubber-banded from PStart, and sets Picked to tell a real
    ''' pick from a cancel, an Enter or a swallowed ZWCAD error.
    ''' </summary>
    Public Function GetPointUser(Prompt As String, Optional PStart As Point3d = Nothing, Optional ByRef Picked As Boolean = False) As Point3d
        'Asks the user to enter a point

        Picked = False
        Try

            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            If doc Is Nothing Then Return Nothing

            ' AllowNone lets the user press Enter. That produces a None status, which this
            ' function treats like a cancel.
            Dim _ppo As New PromptPointOptions("")
            _ppo.Message = Prompt
            _ppo.AllowNone = True

            ' Comparing a Point3d with Nothing tests it against (0,0,0). A base point at the
            ' origin therefore cannot be used; only a non-origin PStart starts the rubber band.
            If Not PStart = Nothing Then
                _ppo.BasePoint = PStart
                _ppo.UseBasePoint = True

            End If

            ' Gives keyboard focus to the drawing view before prompting, so the point prompt
            ' receives input.
            ZwSoft.ZwCAD.Internal.Utils.SetFocusToDwgView()

            Dim _ed As Editor = doc.Editor
            Dim ppr As PromptPointResult = _ed.GetPoint(_ppo)
            ' On cancel or an empty answer the function falls through and returns (0,0,0); Picked
            ' tells that apart from a real pick at the origin.
            Picked = (ppr.Status = PromptStatus.OK)
            If ppr.Status = PromptStatus.OK Then Return ppr.Value

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception

        End Try

    End Function


    ''' <summary>
    ''' Asks for the opposite corner of a rectangle rubber-banded from PStart and returns it. A
    ''' cancel returns (0,0,0), and unlike GetPointUser there is no flag to tell it apart from a
    ''' real corner.
    ''' </summary>
    Public Function GetCornerUser(Prompt As String, PStart As Point3d) As Point3d
        'Asks the user for a rectangle. Returns the second corner of the rectangle

        Try

            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            If doc Is Nothing Then Return Nothing


            ZwSoft.ZwCAD.Internal.Utils.SetFocusToDwgView()

            Dim ppr As PromptPointResult = doc.Editor.GetCorner(Prompt, PStart)
            If ppr.Status = PromptStatus.OK Then Return ppr.Value

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception

        End Try

    End Function

    ''' <summary>
    ''' Lets the user drag a rectangle aligned with the current UCS from PStart and returns the
    ''' dragged point in UCS coordinates. It does this by inserting a helper block, rotated to the
    ''' UCS, at PStart and stretching it; Picked reports whether the stretch succeeded.
    ''' </summary>
    Public Function GetCornerUCS(Prompt As String, PStart As Point3d, Optional ByRef Picked As Boolean = False) As Point3d
        'Asks the user for a rectangle. Returns the second corner of the rectangle

        Dim _ORTHOMODE As Integer = 0
        Try
            ' ORTHOMODE is saved and switched off for the drag; the Finally block restores it.
            _ORTHOMODE = ZwSoft.ZwCAD.ApplicationServices.Application.GetSystemVariable("ORTHOMODE")
            SetVariable("ORTHOMODE", 0)

            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            doc.Editor.WriteMessage(Prompt)

            'Orientation
            Dim ok As Boolean = False
            Dim y As Integer = PStart.Y
            Dim x As Integer = PStart.X
            Dim P2 As Point3d = New Point3d(2, 2, 0)
            Dim P1 As Point3d = New Point3d(0, 0, 0)
            Dim [cStr] As String = "RtAutoMansfen"
            Dim sLayer As String = "0"
            ' The helper block is built only once per drawing. Later calls reuse the definition
            ' already in the block table.
            If Not IsBlockExist([cStr]) Then
                Dim P0 As New Point3d(0, 0, 0)
                CreateBlock(P0, [cStr])
                Dim nPoly As Polyline

                ' In mode 0, DrawRectangle draws a 2 by 2 square from (0,0) to (2,2) in the
                ' current space. AddObjectsToBlock then moves it into the definition, so the
                ' block's base point is the square's lower-left corner.
                nPoly = DrawRectangle(P1, P2, sLayer, 0)
                SetLayer(nPoly, sLayer)
                Dim ents As New DBObjectCollection

                ents.Add(nPoly)

                AddObjectsToBlock([cStr], ents)

            End If



            Dim ed As Editor = doc.Editor
            Dim cs As Matrix3d = ed.CurrentUserCoordinateSystem

            Dim ucscs As CoordinateSystem3d = cs.CoordinateSystem3d

            ' GetAngleTo returns an unsigned angle between 0 and π, so the sign comes from the UCS
            ' X axis's Y component. A UCS rotated by +30° gives +0.5236 rad, one rotated by -30°
            ' gives -0.5236 rad.
            Dim ang As Double = ucscs.Xaxis.GetAngleTo(Vector3d.XAxis)
            If ucscs.Xaxis.Coordinate(1) < 0 Then ang = ang * -1

            ' PStart is taken as a UCS point and converted to WCS, so the insert lands where the
            ' user sees PStart.
            Dim _p1 As Point3d = TranslatePoint3DToWCS(PStart)

            ' Inserted at scale 1 with the UCS angle, so the helper square lines up with the UCS
            ' axes.
            Dim br As BlockReference = InsertBlock([cStr], _p1, sLayer, 1, ang)

            ' StretchBlock reopens the insert by Id, reports success through Picked and returns
            ' TmpPoint.
            Dim Pm As Point3d = StretchBlock(br, Nothing, Picked)
            ' The helper insert is erased whether or not the stretch succeeded; only the block
            ' definition stays in the drawing for the next call.
            Delete(br)
            ' A cancelled stretch returns the origin, unconverted.
            If Not Picked Then Return Nothing

            ' Pm is taken as a WCS point and expressed in the current UCS before it is returned.
            Dim Pret As Point3d = TranslatePoint3DToUCS(Pm)


            Return Pret

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception


        Finally
            ' Restores ORTHOMODE on every path; SetVariable receives the saved integer as text,
            ' for example "1", and sets it back as Int32.
            SetVariable("ORTHOMODE", _ORTHOMODE)

        End Try

    End Function

    ''' <summary>
    ''' Returns the width and height of the bounding box of the block reference found by handle. It
    ''' gives {0,0} when no drawing is open or no block named BlkName exists; BlkName only gates the
    ''' lookup, and the handle picks the entity.
    ''' </summary>
    Public Function GetBlockExtents(BlkName As String, BlkHandle As String) As Double()

        Dim _br As BlockReference

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument


        Dim _dExtents(1) As Double

        If doc Is Nothing Then Return _dExtents

        Dim _db As Database = doc.Database
        Dim _tr As Transaction = _db.TransactionManager.StartTransaction

        Try

            ' Oeffnen der Blocktabelle
            Dim _bt As BlockTable = DirectCast(_tr.GetObject(_db.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim _BtrId As ObjectId

            If _bt.Has(BlkName) Then

                ' The handle text is hexadecimal, so "2F" is handle 47.
                Dim EntId = New Handle(Convert.ToInt64(BlkHandle, 16))
                Dim _BlkArg = _db.GetObjectId(False, EntId, 0)

                _br = CType(_tr.GetObject(_BlkArg, OpenMode.ForRead), BlockReference)

                ' Ausdehnung der Blockreferenz
                Dim BlockExtent As Extents3d = CType(_br.Bounds, Extents3d)


                Dim _pMin As Point3d = BlockExtent.MinPoint
                Dim _pMax As Point3d = BlockExtent.MaxPoint

                ' Extents are in WCS, so a rotated block reports its axis-aligned box. For a
                ' minimum of (10,5) and a maximum of (40,25), the result is {30,20}.
                Dim _dWidth As Double = _pMax.X - _pMin.X
                Dim _dHeight As Double = _pMax.Y - _pMin.Y
                _dExtents(0) = _dWidth
                _dExtents(1) = _dHeight

            End If


        Finally
            ' The transaction is only disposed, never committed. Nothing is written, and because
            ' there is no Catch, any exception propagates after the disposal.
            If Not _tr Is Nothing Then
                _tr.Dispose()
            End If

        End Try
        Return _dExtents

    End Function

    ''' <summary>
    ''' Get from the current document its Windows file name 
    ''' </summary>
    ''' <returns>String - Windows name of current document</returns>
    Function GetCurrentDrawingFullname() As String
        Dim doc As ZwSoft.ZwCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument

        'Display the database name for the current document.
        If doc Is Nothing Then
            Return ""
        Else
            Dim hst As HostApplicationServices = HostApplicationServices.Current

            Dim docName = doc.Name

            Return docName
        End If

    End Function

    Public Function GetCurrentLayout() As Layout

        'get Layoutname
        Try
            ' Resolves the current layout's name to its Layout object. The object is opened for
            ' read in a transaction that ends as the function returns; a ZWCAD error gives
            ' Nothing.
            Dim doc As ZwSoft.ZwCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
            If doc Is Nothing Then Return Nothing

            Dim db As Database = doc.Database
            Dim lm As LayoutManager = LayoutManager.Current
            Dim tr As Transaction = db.TransactionManager.StartTransaction()

            Using tr
                Dim layId As ObjectId = lm.GetLayoutId(lm.CurrentLayout)
                Dim curLayout As Layout = CType(tr.GetObject(layId, OpenMode.ForRead), Layout)
                Return curLayout
            End Using

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception

            Return Nothing

        End Try

    End Function



    ''' <summary>
    ''' Get an Zwcad.Entity 
    ''' </summary>
    ''' <returns>Zwcad.Entity / Nothing</returns>
    Public Function GetEntity(msg As String) As Entity

        ' Prompts for any entity and returns it opened for read. Cancel, a missing drawing or a
        ' ZWCAD error gives Nothing, and the transaction it was read in has ended by the time it
        ' is returned.
        Dim cadDatabase As Database
        Dim Ed As Editor
        Dim pent As PromptEntityResult
        Dim pno1 As Entity = Nothing

        Try

            Dim zcadDocument As ZwSoft.ZwCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
            If zcadDocument Is Nothing Then Return Nothing

            cadDatabase = zcadDocument.Database
            Ed = zcadDocument.Editor

            ' Objekt uebernehmen/waehlen
            ZwSoft.ZwCAD.Internal.Utils.SetFocusToDwgView()

            Using Tr As Transaction = cadDatabase.TransactionManager.StartTransaction()
                Dim peo As New PromptEntityOptions(msg)
                peo.SetRejectMessage(txWrongObject)
                ' With exactMatch False, every class derived from Entity is accepted, so any
                ' pickable object passes and the reject message only shows for non-entities.
                peo.AddAllowedClass(GetType(Entity), False)

                pent = Ed.GetEntity(peo)
                If pent.Status = PromptStatus.OK Then
                    Dim id As ObjectId
                    id = pent.ObjectId
                    pno1 = CType(Tr.GetObject(id, OpenMode.ForRead), Entity)
                End If
            End Using


            Return pno1


        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            Return Nothing
        End Try

    End Function

    Public Function GetBlockNameEntity(ent As Entity) As String
        Try

            Dim _sResultat As String = ""


            Dim zcadDocument As ZwSoft.ZwCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
            If zcadDocument Is Nothing Then Return Nothing

            Dim cadDatabase As Database = zcadDocument.Database
            Dim Ed As Editor = zcadDocument.Editor


            ' Compares ToString with BlockReference's full type name. Object's default ToString
            ' gives exactly that name, so only plain block references match, and a subclass would
            ' report its own name.
            If ent.ToString = "ZwSoft.ZwCAD.DatabaseServices.BlockReference" Then
                Dim brf As BlockReference
                brf = CType(ent, BlockReference)
                _sResultat = brf.Name

            Else
                ' Any non-block entity, for example a line, shows txNotBlock and then returns "".
                ' A missing drawing returns Nothing instead.
                MsgBox(txNotBlock, MsgBoxStyle.SystemModal, Nothing)


            End If
            Return _sResultat

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            Return ""
        End Try

    End Function
    ''' <summary>
    ''' Get last added object.
    ''' </summary>
    ''' <remarks>Nothing if no object was found or any error occured.</remarks>
    Public Function GetLastObject() As Entity

        Dim _sResultat As String = ""

        ' Takes the object returned by SelectLast, the most recently added entity, and returns it
        ' opened for read. An empty drawing or a failed selection gives Nothing.
        Try

            Dim zcadDocument As ZwSoft.ZwCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
            If zcadDocument Is Nothing Then Return Nothing

            Dim pno1 As Entity = Nothing


            Dim cadDatabase As Database = zcadDocument.Database
            Dim Ed As Editor = zcadDocument.Editor
            Dim resPt As PromptSelectionResult
            ' Objekt uebernehmen/waehlen


            resPt = Ed.SelectLast()

            If resPt.Status = PromptStatus.OK Then
                Dim objIds As SelectionSet = resPt.Value
                ' Only the first entry of the selection set is used.
                Dim id As ObjectId = objIds(0).ObjectId

                Using Tr As Transaction = cadDatabase.TransactionManager.StartTransaction()
                    pno1 = CType(Tr.GetObject(id, OpenMode.ForRead), Entity)
                End Using
                Return pno1
            Else
                Return Nothing
            End If


        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            Return Nothing
        End Try

    End Function


#End Region

#Region "Set Functions"

    ''' <summary>
    ''' Moves an entity to the named layer when CheckLayer returns True for that name. The entity is
    ''' reopened by Id, so a copy from a finished transaction works; a Nothing or erased entity
    ''' leaves the transaction uncommitted.
    ''' </summary>
    Public Sub SetLayer(ent As Entity, Layername As String)
        Dim doc As ZwSoft.ZwCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Exit Sub

        Dim db As Database = doc.Database
        Using _tr As Transaction = db.TransactionManager.StartTransaction()
            Using doc.LockDocument
                If Not ent Is Nothing Then
                    If Not ent.IsErased Then

                        Dim _ent = CType(_tr.GetObject(ent.Id, OpenMode.ForWrite), Entity)
                        If CheckLayer(Layername, Nothing, False) Then _ent.Layer = Layername

                        ' The commit also runs when CheckLayer returned False; in that case no
                        ' property was changed, so nothing is altered.
                        _tr.Commit()

                    End If
                End If

            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Makes the named layout current. It returns False only when no drawing is open or a ZWCAD
    ''' runtime exception is thrown, and True otherwise.
    ''' </summary>
    Public Function SetActiveLayout(Layoutname As String) As Boolean

        Try
            Dim doc As ZwSoft.ZwCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
            If doc Is Nothing Then Return False

            Dim db As Database = doc.Database


            Using tr As Transaction = db.TransactionManager.StartTransaction()

                Using doc.LockDocument
                    Dim _layoutManager As LayoutManager = LayoutManager.Current
                    ' The layout switch goes through the layout manager, so the transaction itself
                    ' writes nothing; the document lock is held while the switch happens.
                    _layoutManager.CurrentLayout = Layoutname

                End Using
                tr.Commit()

            End Using


            Return True


        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            Return False
        End Try


    End Function
    ''' <summary>
    ''' Wrapper for SystemVariables setting 
    ''' </summary>
    ''' <param name="VarName">String - SysVarName</param>
    ''' <param name="Val">String - new value</param>
    ''' <returns>Boolean - true: OK,  false:Fail</returns>
    Public Function SetVariable(VarName As String, Val As String) As Boolean


        ' Converts the text value to the type it appears to be and sets the system variable under
        ' a document lock. It returns False when no drawing is open or a ZWCAD error occurs.
        Try

            Dim doc As ZwSoft.ZwCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
            If doc Is Nothing Then Return False


            Dim db As Database = doc.Database

            Using tr As Transaction = db.TransactionManager.StartTransaction()

                Using doc.LockDocument
                    ' A "." or "," makes a Double in either notation ("0.5" and "0,5" are 0.5), "2" is
                    ' set as Int32 2, and anything non-numeric is set as a string.
                    If IsNumeric(Val) Then
                        ' InStr returns a position or 0, and Or combines the two integers bitwise.
                        ' For "0.5", the result is 2 Or 0 = 2, which is non-zero and so True.
                        If InStr(Val, ".") Or InStr(Val, ",") Then
                            Dim dValue As Double = StringToDouble(Val)
                            Application.SetSystemVariable(VarName, dValue)
                        Else
                            ' A whole number outside the Int32 range, such as "3000000000", throws
                            ' OverflowException, and "1E3" throws FormatException. Neither is a
                            ' ZWCAD exception, so both escape to the caller.
                            Dim iValue As Integer = Convert.ToInt32(Val)
                            Application.SetSystemVariable(VarName, iValue)

                        End If

                    Else
                        Application.SetSystemVariable(VarName, Val)
                    End If
                End Using
                tr.Commit()

            End Using


            Return True

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            Return False

        End Try

    End Function
    ''' <summary>
    ''' Wrapper for SystemVariables getting 
    ''' </summary>
    ''' <param name="VarName">String - SysVarName to retrieve</param>
    ''' <returns>String - Value (simulated for 3D- and Point2d-Data) or "" if any error occured</returns>
    Public Function GetVariable(VarName As String) As String


        ' Reads a system variable as text. Points become "(x,y)" or "(x,y,z)" rounded to four
        ' decimals, other values use ToString, and Nothing, DBNull or a ZWCAD error give "".
        Try

            Dim varValue As Object = Nothing
            varValue = ZwSoft.ZwCAD.ApplicationServices.Application.GetSystemVariable(VarName)

            If Not varValue Is Nothing And Not IsDBNull(varValue) Then

                If varValue.GetType() Is GetType(Point2d) Then
                    Dim p2d As Point2d = CType(varValue, Point2d)
                    ' The Doubles are concatenated with the current culture, so Point2d(1.23456,
                    ' 2) becomes "(1.2346,2)" with a point decimal separator and "(1,2346,2)" with
                    ' a comma.
                    Return "(" & System.Math.Round(p2d.X, 4) & "," & System.Math.Round(p2d.Y, 4) & ")"
                ElseIf varValue.GetType() Is GetType(Point3d) Then
                    Dim p3d As Point3d = CType(varValue, Point3d)
                    Return "(" & System.Math.Round(p3d.X, 4) & "," & System.Math.Round(p3d.Y, 4) & "," & System.Math.Round(p3d.Z, 4) & ")"

                Else

                    Return varValue.ToString

                End If


            Else
                Return ""
            End If


        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            Return ""
        End Try

    End Function

    Public Function GetViewTableRecord(ViewId As ObjectId) As ViewTableRecord
        Dim _vCur As ViewTableRecord

        Try

            Dim doc As ZwSoft.ZwCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
            If doc Is Nothing Then Return Nothing

            Dim db As Database = doc.Database

            Using _tr As Transaction = db.TransactionManager.StartTransaction

                ' Get the the ViewTable object from the Database object
                Dim _vt As ViewTable = CType(_tr.GetObject(db.ViewTableId, _
                                                      OpenMode.ForRead), ViewTable)


                ' Get the ViewTableRecord object from the id
                _vCur = CType(_tr.GetObject(ViewId, _
                                                      OpenMode.ForWrite), ViewTableRecord)

                ' The view record is opened for write and returned after its transaction has been
                ' disposed. A ZWCAD error returns Nothing instead.
                Return _vCur

            End Using

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Creates or updates a ViewTableRecord
    ''' </summary>
    ''' <param name="cp">Point3d </param>
    ''' <param name="vpHeight">Double</param>
    ''' <param name="vpWidth">Double</param>
    ''' <param name="Name">String</param>
    ''' <returns>ObjectId of the new View;null if a View  by name already exist</returns>
    Public Function CreateView(cp As Point3d, vpHeight As Double, vpWidth As Double, Name As String) As ObjectId
        ' _OId is never assigned, so it holds ObjectId.Null. It is what the function returns when
        ' no drawing is open, on a ZWCAD error, and when the view name is still present after the
        ' erase step.
        Dim _OId As ObjectId
        Dim _vCur As ViewTableRecord
        Dim _pCenter As Point2d
        Dim _cp As Point3d
        Dim trId As ObjectId

        Try

            Dim doc As ZwSoft.ZwCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
            If doc Is Nothing Then Return _OId

            Dim db As Database = doc.Database


            ' cp is treated as a UCS point, and its WCS position is what the view centre
            ' calculation below rotates.
            _cp = TranslatePoint3DToWCS(cp)

            _pCenter = ConvertPoint3DToPoint2D(_cp)
            _pCenter = ConvertPoint3DToPoint2D(cp)


            'Remove view with same name
            Using _tr As Transaction = db.TransactionManager.StartTransaction

                Using doc.LockDocument
                    ' Get the the ViewTable object from the Database object
                    Dim _vt As ViewTable = CType(_tr.GetObject(db.ViewTableId, _
                                                          OpenMode.ForRead), ViewTable)

                    ' Erase an existing view with the same name
                    If _vt.Has(Name) Then
                        ' An existing view of the same name is erased first. This transaction
                        ' commits only in that case; otherwise it is disposed with nothing
                        ' changed.
                        Dim tmpId = _vt.Item(Name)
                        _vCur = CType(_tr.GetObject(tmpId, _
                                                              OpenMode.ForWrite), ViewTableRecord)
                        _vCur.Erase()
                        _tr.Commit()

                    End If


                End Using
            End Using



            Using _tr As Transaction = db.TransactionManager.StartTransaction

                Using doc.LockDocument


                    ' Update or create the UCS
                    Dim _utb As UcsTable = CType(_tr.GetObject(db.UcsTableId, _
                                             OpenMode.ForWrite), UcsTable)

                    ' Erasing the old UCS record first frees the name for the new record added
                    ' below, so the named UCS always reflects the current one.
                    If _utb.Has(Name) Then
                        Dim utr2 As UcsTableRecord = CType(_tr.GetObject(_utb.Item(Name), OpenMode.ForWrite), UcsTableRecord)
                        utr2.Erase()

                    End If

                    ' The new record copies the current UCS origin and its X and Y axes, which the
                    ' view refers to through SetUcs.
                    Dim utR As New UcsTableRecord()



                    utR.Name = Name
                    utR.Origin = doc.Editor.CurrentUserCoordinateSystem.CoordinateSystem3d.Origin
                    utR.XAxis = doc.Editor.CurrentUserCoordinateSystem.CoordinateSystem3d.Xaxis
                    utR.YAxis = doc.Editor.CurrentUserCoordinateSystem.CoordinateSystem3d.Yaxis
                    Dim _zaxis As Vector3d = doc.Editor.CurrentUserCoordinateSystem.CoordinateSystem3d.Zaxis

                    _utb.Add(utR)

                    _tr.AddNewlyCreatedDBObject(utR, True)


                    ' Get the the ViewTable object from the Database object
                    Dim _vt As ViewTable = CType(_tr.GetObject(db.ViewTableId, _
                                                          OpenMode.ForRead), ViewTable)



                    ' The view table was opened for read, so it is upgraded to write just before
                    ' the new record is added.
                    If Not _vt.Has(Name) Then

                        'Need to upgrade first
                        _vt.UpgradeOpen()

                        Dim _curView As ViewTableRecord = doc.Editor.GetCurrentView
                        _vCur = New ViewTableRecord
                        _vCur.Name = Name

                        ' GetAngleTo is unsigned, so the sign comes from the X axis's Y component.
                        ' A UCS rotated by +30° gives a twist of -0.5236 rad, and one rotated by
                        ' -30° gives +0.5236 rad.
                        Dim _tword As Double = utR.XAxis.GetAngleTo(Vector3d.XAxis)
                        If utR.XAxis.Coordinate(1) > 0 Then _tword = _tword * -1

                        ' The new view centre is the WCS centre rotated about the origin by the
                        ' twist. _hyp is its distance from the origin and nid its angle, and Asin
                        ' only yields -90°..90°. With _cp at the WCS origin, _hyp is 0 and the
                        ' angle is taken as 0, so the centre stays at the origin.
                        Dim _hyp As Double = Math.Sqrt(_cp.Coordinate(0) ^ 2 + _cp.Coordinate(1) ^ 2)
                        Dim nid As Double = If(_hyp = 0, 0, System.Math.Asin(_cp.Coordinate(1) / _hyp))

                        Dim Xne, Yne As Double

                        Xne = 0
                        Yne = 0

                        ' Because Asin cannot give angles beyond ±90°, points left of the Y axis
                        ' mirror X and subtract the twist. With a twist of -30°, _cp (10,0) gives
                        ' a centre of (8.66,-5), and _cp (-10,0) gives (-8.66,5); both equal _cp
                        ' rotated by the twist.
                        If _cp.Coordinate(0) < 0 Then
                            Dim cnew As Double = (nid - _tword)
                            Xne = _hyp * Math.Cos(cnew) * -1
                            Yne = _hyp * Math.Sin(cnew)
                        Else

                            Dim cnew As Double = (nid + _tword)
                            Xne = _hyp * Math.Cos(cnew)
                            Yne = _hyp * Math.Sin(cnew)

                        End If

                        Dim rot As Point2d = New Point2d(Xne, Yne)


                        ' The view twist and the rotated centre use the same angle, so the view
                        ' shows the area around cp turned to match the UCS.
                        _vCur.ViewTwist = _tword

                        _vCur.CenterPoint = rot
                        _vCur.Height = vpHeight
                        _vCur.Width = vpWidth


                        ' Linking the named UCS means restoring this view also restores that
                        ' coordinate system.
                        _vCur.SetUcs(utR.Id)

                        _vt.Add(_vCur)
                        _tr.AddNewlyCreatedDBObject(_vCur, True)
                        _tr.Commit()
                        trId = _vt.Item(Name)

                        Return trId

                    Else
                        Return _OId

                    End If


                End Using


            End Using

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            Return _OId
        End Try

    End Function


    ''' <summary>
    ''' Switches layers off or on by name: for each multileader style, a layer whose name equals the
    ''' style name is turned off when Lon is False and on when it is True. Styles without a matching
    ''' layer are skipped.
    ''' </summary>
    Public Sub MLeaderOnOff(Lon As Boolean)

        Try

            Dim doc As ZwSoft.ZwCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
            If doc Is Nothing Then Exit Sub

            Dim db As Database = doc.Database
            Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
                Dim _dict As DBDictionary
                _dict = CType(tr.GetObject(db.MLeaderStyleDictionaryId, OpenMode.ForRead), DBDictionary)
                For Each _entry As DBDictionaryEntry In _dict

                    Dim _ml As MLeaderStyle
                    _ml = CType(tr.GetObject(_entry.Value, OpenMode.ForRead, False), MLeaderStyle)
                    Dim sName As String = _ml.Name

                    Using doc.LockDocument
                        Dim lt As LayerTable
                        lt = CType(tr.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable)
                        ' The pairing is by name only. A style "Standard" controls a layer
                        ' "Standard" if one exists; no other relation between styles and layers is
                        ' used.
                        If lt.Has(sName) Then
                            Dim layerId As ObjectId
                            Dim layer As LayerTableRecord

                            layerId = lt(sName)
                            layer = CType(tr.GetObject(layerId, OpenMode.ForWrite), LayerTableRecord)
                            If Lon Then
                                layer.IsOff = False
                            Else
                                layer.IsOff = True

                            End If


                        End If
                    End Using

                Next

                ' One commit at the end, so a ZWCAD exception on any style discards the changes
                ' made to all layers.
                tr.Commit()

            End Using

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception


        End Try


    End Sub

    ''' <summary>
    ''' Checks the layout dictionary for a key equal to LayoutName ignoring case, so "layout1"
    ''' matches "Layout1".
    ''' </summary>
    Public Function IsLayoutExist(LayoutName As String) As Boolean

        Try

            Dim doc As ZwSoft.ZwCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
            If doc Is Nothing Then Return False

            Dim db As Database = doc.Database
            Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
                Dim _dict As DBDictionary
                _dict = CType(tr.GetObject(db.LayoutDictionaryId, OpenMode.ForRead), DBDictionary)
                For Each _entry As DBDictionaryEntry In _dict

                    Dim Name As String = _entry.Key
                    ' When the loop ends without a match, the function falls off its end and
                    ' returns Boolean's default, False.
                    If Name.ToLower = LayoutName.ToLower Then Return True


                Next

            End Using


        Catch ex As ZwSoft.ZwCAD.Runtime.Exception

            Return False
        End Try

    End Function
    Public Function IsBlockExist(BlockName As String) As Boolean
        Try

            Dim doc As ZwSoft.ZwCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
            If doc Is Nothing Then Return False

            ' InStr is case-sensitive here, so "Door.dwg" becomes "Door" while "Door.DWG" is
            ' looked up unchanged. Whenever ".dwg" occurs anywhere in the name, the last four
            ' characters are cut.
            If InStr(BlockName, ".dwg") > 0 Then BlockName = BlockName.Substring(0, BlockName.Length - 4)

            Dim db As Database = doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()


                ' Get the BlockTable object from the Database object
                Dim bt As BlockTable = CType(tr.GetObject(db.BlockTableId, _
                                                      OpenMode.ForRead), BlockTable)

                If bt.Has(BlockName) Then
                    Return True
                Else
                    Return False
                End If
            End Using


        Catch ex As ZwSoft.ZwCAD.Runtime.Exception

            Return False
        Finally

        End Try

    End Function

#End Region

#Region "Layer"
    ''' <summary>
    ''' Freezes the named layers in the active floating viewport when Freeze is True and thaws them
    ''' when it is False; in the Model layout it does nothing. A trailing "*" selects every layer
    ''' whose name starts with the text before it, ignoring case.
    ''' </summary>
    Public Sub VPThawLayer(lname As String, Freeze As Boolean)
        Dim doc As ZwSoft.ZwCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Exit Sub

        Dim db As Database
        Dim ed As ZwSoft.ZwCAD.EditorInput.Editor = doc.Editor

        Try
            db = doc.Database
            Using _tr As Transaction = db.TransactionManager.StartTransaction()

                Dim _lyid As ObjectId

                Dim _lm As LayoutManager = LayoutManager.Current()
                Dim _layout As Layout
                Dim _layId As ObjectId

                _layId = _lm.GetLayoutId(_lm.CurrentLayout)
                _layout = CType(_tr.GetObject(_layId, OpenMode.ForRead), Layout)

                ' Writes the current layout name to the command line before any change is made.
                ed.WriteMessage(vbLf & "Layout: {0}" & vbLf, _layout.LayoutName)

                ' "Model" is compared case-sensitively, and in that layout the transaction commits
                ' without changing anything.
                If _layout.LayoutName <> "Model" Then

                    Dim _LayerTable As LayerTable



                    _LayerTable = _tr.GetObject(db.LayerTableId, OpenMode.ForRead, False)

                    Dim acObjIdColl As ObjectIdCollection = New ObjectIdCollection()


                    ' An empty lname also passes this test, since -1 equals Length - 1.
                    ' Substring(0, -1) then throws ArgumentOutOfRangeException, which is not a
                    ' ZWCAD exception and leaves the method.
                    If lname.LastIndexOf("*") = lname.Length - 1 Then

                        Dim prname As String = lname.Substring(0, lname.Length - 1)
                        Dim pr As Integer = CInt(prname.Length)
                        For Each objId As ObjectId In _LayerTable

                            Dim acLyrTblRec As LayerTableRecord

                            acLyrTblRec = _tr.GetObject(objId, OpenMode.ForWrite)

                            Dim name As String = acLyrTblRec.Name


                            ' Names shorter than the prefix cannot match and are skipped. "A-*"
                            ' collects "A-WALL" and "a-door", and "*" collects every layer.
                            If name.Length >= pr Then

                                Dim _sub As String = name.Substring(0, pr)

                                If prname.ToLower = _sub.ToLower Then

                                    acObjIdColl.Add(objId)


                                End If

                            End If


                        Next

                    Else
                        ' A "*" that is not the last character is part of a literal name looked up
                        ' as it stands.
                        If _LayerTable.Has(lname) Then
                            _lyid = _LayerTable.Item(lname)

                        Else
                            ed.WriteMessage("Layer: " & Chr(34) & lname & Chr(34) & _
                                            " not available")
                            ' Leaving here disposes _tr without commit, so nothing is frozen or
                            ' thawed; the same holds for the exit when no viewport is current.
                            Exit Sub
                        End If

                        acObjIdColl.Add(_lyid)

                    End If


                    ' Retrieve the objectId of the current viewport

                    Dim objId1 As ObjectId = ed.CurrentViewportObjectId

                    ' Check for current space and tell user if not.

                    If objId1.IsNull Then
                        ed.WriteMessage("No Viewport current.")
                        Exit Sub
                    End If

                    ' To update an opbject inside Database we need a document lock

                    Using doc.LockDocument

                        Dim acVP As Viewport

                        acVP = _tr.GetObject(objId1, OpenMode.ForWrite, False)
                        If Freeze Then
                            ' The viewport methods take an enumerator over the collected ids and
                            ' apply the change to that viewport only, not to the layers globally.
                            acVP.FreezeLayersInViewport(acObjIdColl.GetEnumerator())
                        Else
                            acVP.ThawLayersInViewport(acObjIdColl.GetEnumerator())

                        End If
                    End Using
                End If

                _tr.Commit()
            End Using


        Catch ex As ZwSoft.ZwCAD.Runtime.Exception

        Finally
        End Try

    End Sub

#End Region

#Region "Draw Entities"
    ''' <summary>
    ''' Adds a rotated linear dimension to model space from three points given as arrays, using the
    ''' drawing's current dimension style. It returns Nothing when no drawing is open or on a ZWCAD
    ''' error.
    ''' </summary>
    Public Function DrawLinearDimension(P1 As Double(), P2 As Double(), P3 As Double(), Rotation As Double, Layer As String) As RotatedDimension


        Try

            Dim doc As ZwSoft.ZwCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
            If doc Is Nothing Then Return Nothing

            Dim ed As Editor = doc.Editor
            Dim cadDatabase As Database = doc.Database
            Dim _ok As Boolean = CheckLayer(Layer, Nothing, False)

            Using doc.LockDocument
                Using _tr As Transaction = cadDatabase.TransactionManager.StartTransaction()
                    'Get a reference to the model space block table record
                    Dim bt As BlockTable
                    Dim btr As BlockTableRecord

                    bt = CType(_tr.GetObject(cadDatabase.BlockTableId, OpenMode.ForRead), BlockTable)
                    ' The dimension always goes to model space, whatever TILEMODE is, unlike the
                    ' other drawing routines here.
                    btr = CType(_tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)

                    Using acAlign As RotatedDimension = New RotatedDimension()

                        ' Each array must hold at least three values, since Z is read. A 2-element
                        ' array throws IndexOutOfRangeException, which the ZWCAD-only Catch does
                        ' not handle.
                        acAlign.XLine1Point = New Point3d(P1(0), P1(1), P1(2))
                        acAlign.XLine2Point = New Point3d(P2(0), P2(1), P2(2))
                        ' Rotation is the angle of the dimension line in radians; the witness-line
                        ' points and DimLinePoint are used in WCS.
                        acAlign.Rotation = Rotation
                        acAlign.DimLinePoint = New Point3d(P3(0), P3(1), P3(2))
                        acAlign.DimensionStyle = cadDatabase.Dimstyle

                        If _ok Then acAlign.Layer = Layer

                        btr.AppendEntity(acAlign)
                        _tr.AddNewlyCreatedDBObject(acAlign, True)


                        _tr.Commit()
                        Return acAlign

                    End Using
                End Using
            End Using


        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' Draws a lightweight polyline from a flat array of alternating X and Y values, such as
    ''' {0,0,10,0,10,5} for three vertices. It goes into model space when TILEMODE is on and into
    ''' the layout's paper space otherwise.
    ''' </summary>
    Public Function DrawLWPolyline(PtList As Object, Closed As Boolean, Optional Layername As String = "0") As Polyline


        Try


            Dim zcadDocument As Document = Application.DocumentManager.MdiActiveDocument
            If zcadDocument Is Nothing Then Return Nothing

            Dim cadDatabase As Database = zcadDocument.Database

            Using _tr As Transaction = cadDatabase.TransactionManager.StartTransaction()

                Using zcadDocument.LockDocument
                    ' Open the Block table for read
                    Dim _bt As BlockTable = _tr.GetObject(cadDatabase.BlockTableId, OpenMode.ForRead)


                    Dim _btm As BlockTableRecord  'Modelspace Reference

                    ' TileMode True selects model space. In a layout this selects paper space,
                    ' even when a floating viewport is active.
                    If cadDatabase.TileMode Then
                        _btm = CType(_tr.GetObject(_bt(BlockTableRecord.ModelSpace), _
                                                     OpenMode.ForWrite), BlockTableRecord)

                    Else
                        _btm = CType(_tr.GetObject(_bt(BlockTableRecord.PaperSpace), _
                                                 OpenMode.ForWrite), BlockTableRecord)
                    End If

                    'Create a polyline
                    Dim _TrianglePline As Polyline = New Polyline()
                    _TrianglePline.SetDatabaseDefaults()


                    ' PtList is late-bound. Assigning the Double quotient to an Integer rounds
                    ' half to even, so Length 5 gives 2 vertices, and Length 7 gives 4, which then
                    ' reads past the array end.
                    Dim _eindex As Integer = PtList.Length / 2


                    For _index As Integer = 0 To _eindex - 1
                        ' Vertices are appended in array order, with zero bulge and zero start and
                        ' end widths.
                        _TrianglePline.AddVertexAt(_index, New Point2d(PtList(_index * 2), PtList(_index * 2 + 1)), 0.0, 0.0, 0.0)


                    Next

                    If CheckLayer(Layername, Nothing, False) Then _TrianglePline.Layer = Layername

                    _btm.AppendEntity(_TrianglePline)
                    _tr.AddNewlyCreatedDBObject(_TrianglePline, True)


                    _tr.Commit()

                    Return _TrianglePline

                End Using
            End Using

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Creates a DBPoint at ip in model or paper space, following TILEMODE, and sets the layer only
    ''' when CheckLayer accepts the name.
    ''' </summary>
    Public Function AddPoint(ip As ZwSoft.ZwCAD.Geometry.Point3d, Optional Layername As String = "0") As DBPoint
        Try

            Dim zcadDocument As Document = Application.DocumentManager.MdiActiveDocument
            If zcadDocument Is Nothing Then Return Nothing

            Dim cadDatabase As Database = zcadDocument.Database

            Using _tr As Transaction = cadDatabase.TransactionManager.StartTransaction()

                Using zcadDocument.LockDocument
                    ' Open the Block table for read
                    Dim _bt As BlockTable = _tr.GetObject(cadDatabase.BlockTableId, OpenMode.ForRead)


                    Dim _btm As BlockTableRecord  'Modelspace Reference

                    If cadDatabase.TileMode Then
                        _btm = CType(_tr.GetObject(_bt(BlockTableRecord.ModelSpace), _
                                                     OpenMode.ForWrite), BlockTableRecord)

                    Else
                        _btm = CType(_tr.GetObject(_bt(BlockTableRecord.PaperSpace), _
                                                 OpenMode.ForWrite), BlockTableRecord)
                    End If

                    'Create a point
                    Dim _p As New DBPoint(ip)

                    If CheckLayer(Layername, Nothing, False) Then _p.Layer = Layername

                    _btm.AppendEntity(_p)
                    _tr.AddNewlyCreatedDBObject(_p, True)


                    _tr.Commit()

                    Return _p

                End Using
            End Using

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            Return Nothing
        End Try

    End Function


#End Region

#Region "Block"
    ''' <summary>
    ''' Creates an empty block definition with the given name, base point and explodable flag. It
    ''' returns Nothing when the name is already taken, when no drawing is open or on a ZWCAD error.
    ''' </summary>
    Function CreateBlock(BasePoint As Point3d, BlkName As String, Optional Explodable As Boolean = True) As BlockTableRecord

        Try

            Dim zcadDocument As ZwSoft.ZwCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
            If zcadDocument Is Nothing Then Return Nothing

            Dim cadDatabase As Database = zcadDocument.Database

            Using tr As Transaction = cadDatabase.TransactionManager.StartTransaction()

                Dim bt As BlockTable
                bt = CType(tr.GetObject(cadDatabase.BlockTableId, OpenMode.ForRead), BlockTable)
                ' Check the block name, to see if it's not already in use
                If Not bt.Has(BlkName) Then

                    Dim btr As BlockTableRecord = New BlockTableRecord()
                    btr.Name = BlkName
                    btr.Explodable = Explodable
                    btr.Origin = BasePoint
                    Using zcadDocument.LockDocument()
                        ' The block table is opened for read and only upgraded to write once the
                        ' name has been checked, under the document lock.
                        bt.UpgradeOpen()
                        Dim id As ObjectId = bt.Add(btr)
                        tr.AddNewlyCreatedDBObject(btr, True)

                        tr.Commit()
                        Return btr

                    End Using

                Else

                    Return Nothing

                End If
            End Using


        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            Return Nothing
        End Try


    End Function

    ''' <summary>
    ''' Moves existing database entities into a block definition. The body is compiled only when the
    ''' ZWCAD symbol is defined; otherwise the method has no statements.
    ''' </summary>
    Public Sub AddObjectsToBlock(BlkName As String, ents As DBObjectCollection)
#If ZWCAD Then
        Try

            Dim zcadDocument As ZwSoft.ZwCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
            If zcadDocument Is Nothing Then Exit Sub

            Dim cadDatabase As Database = zcadDocument.Database

            Using tr As Transaction = cadDatabase.TransactionManager.StartTransaction()

                Dim bt As BlockTable
                bt = CType(tr.GetObject(cadDatabase.BlockTableId, _
                                               OpenMode.ForRead), BlockTable)

                ' Check whether the block exists
                If bt.Has(BlkName) Then
                    Using zcadDocument.LockDocument()
                        Dim ms As BlockTableRecord
                        ' Open the block definition


                        Dim id As ObjectId = bt.Item(BlkName)

                        ms = CType(tr.GetObject(id, OpenMode.ForWrite), BlockTableRecord)

                        ' In case the block table record will be used as a block,
                        ' call AssumeOwnershipOf
                        Dim _ids As ObjectIdCollection = New ObjectIdCollection

                        ' Every element must be an Entity already in the database, such as the
                        ' rectangle DrawRectangle returns, since its Id is what gets moved.
                        For Each ent As Entity In ents
                            _ids.Add(ent.Id)
                        Next


                        ' AssumeOwnershipOf takes the objects away from their current owner, so
                        ' the rectangle disappears from the space it was drawn in and lives only
                        ' in the block.
                        ms.AssumeOwnershipOf(_ids)

                    End Using

                End If

                tr.Commit()
            End Using


        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
        End Try

#End If
    End Sub

    ''' <summary>
    ''' Inserts a block into the current space. The definition comes from the drawing or, failing
    ''' that, from a .dwg file found on the search path. After committing, it re-syncs the
    ''' attributes of all references of that block; Nothing is returned when no file can be found or
    ''' the import fails.
    ''' </summary>
    Public Function InsertBlock(BlkName As String, Ip As ZwSoft.ZwCAD.Geometry.Point3d, Layer As String, Optional Scale As Double = 1, Optional Angle As Double = 0) As ZwSoft.ZwCAD.DatabaseServices.BlockReference
        Dim zcadDocument As ZwSoft.ZwCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
        Dim cadDatabase As Database = zcadDocument.Database

        Dim Ed As Editor = zcadDocument.Editor
        Dim NewBlockReference As BlockReference = Nothing

        ' An empty database without default objects or a document, used only as the source for
        ' reading the block file.
        Dim TmpDatabase As New Database(False, True)

        Try

            ' The existence check runs before the name is normalised, but IsBlockExist strips
            ' ".dwg" itself, so "Door" and "Door.dwg" give the same answer.
            Dim _ok As Boolean = IsBlockExist(BlkName)
            Dim fullpath As String = BlkName

            ' After this step fullpath always ends in ".dwg" for the file search and BlkName never
            ' does for the table lookup. "Door" gives fullpath "Door.dwg", and "Door.dwg" gives
            ' BlkName "Door".
            If InStr(BlkName, ".dwg") = 0 Then
                fullpath = BlkName & ".dwg"

            Else
                BlkName = BlkName.Substring(0, BlkName.Length - 4)

            End If

            Dim dwgpath As String = ""
            If Not _ok Then

                Try
                    ' FindFile searches the host's support paths. A lookup failure is swallowed,
                    ' and dwgpath stays "".
                    dwgpath = HostApplicationServices.Current.FindFile(fullpath, _
                                                                       cadDatabase, _
                                                                       FindFileHint.Default)
                Catch ex As ZwSoft.ZwCAD.Runtime.Exception

                End Try

            End If

            ' Without a file found, the bare block name becomes the path, so File.Exists below can
            ' still accept a relative name that happens to exist.
            If dwgpath = "" Then dwgpath = BlkName
            Using Tr As Transaction = cadDatabase.TransactionManager.StartTransaction()
                Dim sou As String

                Using zcadDocument.LockDocument()
                    Dim blkId As ObjectId
                    If _ok Then

                        Dim bTable As BlockTable = CType(Tr.GetObject(cadDatabase.BlockTableId, OpenMode.ForRead), BlockTable)
                        blkId = bTable.Item(BlkName)

                    Else
                        If System.IO.File.Exists(dwgpath) Then
                            sou = dwgpath.Replace("\", "\\")
                            TmpDatabase.ReadDwgFile(sou, System.IO.FileShare.Read, True, vbNullString)
                            ' The new definition is named after the file: "C:\blocks\Door.dwg"
                            ' becomes block "Door".
                            Dim blkName1 As String = SymbolUtilityServices.GetBlockNameFromInsertPathName(dwgpath)
                            ' Insert copies the file's model space into a new block definition. A
                            ' null id means the import failed, and the user gets txErrorInsert.
                            blkId = cadDatabase.Insert(blkName1, TmpDatabase, True)
                            If blkId.IsNull Then
                                Ed.WriteMessage(vbLf & txErrorInsert)

                                ' Returning here disposes the transaction uncommitted and
                                ' TmpDatabase in Finally, and skips DoAttUpdate.
                                Return Nothing
                            End If

                        Else
                            Return Nothing

                        End If
                    End If


                    Dim msId As BlockTableRecord = TryCast(Tr.GetObject(cadDatabase.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

                    NewBlockReference = New BlockReference(Ip, blkId)
                    ' A single value makes a uniform scale, so Scale 2 doubles the block in X, Y
                    ' and Z.
                    Dim _vector As New ZwSoft.ZwCAD.Geometry.Scale3d(Scale)


                    NewBlockReference.ScaleFactors = _vector

                    ' Angle is in radians, measured about the insertion point.
                    NewBlockReference.Rotation = Angle

                    msId.AppendEntity(NewBlockReference)

                    ' SetDatabaseDefaults runs after AppendEntity and so takes current layer,
                    ' colour and similar defaults; the layer assignment below overrides them when
                    ' CheckLayer accepts the name.
                    NewBlockReference.SetDatabaseDefaults()


                    If CheckLayer(Layer, Nothing, False) Then NewBlockReference.Layer = Layer


                    Tr.AddNewlyCreatedDBObject(NewBlockReference, True)

                    Tr.Commit()


                End Using
            End Using


        Finally
            If Not TmpDatabase Is Nothing Then TmpDatabase.Dispose()

        End Try

        ' Runs after the commit and outside the transaction. A reference built this way has no
        ' attribute references, and DoAttUpdate rebuilds them for every reference of this block,
        ' keeping existing texts by tag.
        If Not NewBlockReference Is Nothing Then DoAttUpdate(NewBlockReference.Name)

        Return NewBlockReference

    End Function

#End Region

#Region "Group"
    ''' <summary>
    ''' Creates a new selectable named group holding the given database entities. It returns Nothing
    ''' when the name is already used, when no drawing is open or on a ZWCAD error, including an
    ''' invalid name.
    ''' </summary>
    Public Function CreateGroup(GrpName As String, Ents As DBObjectCollection) As Group


        Try


            Dim zcadDocument As Document = Application.DocumentManager.MdiActiveDocument
            If zcadDocument Is Nothing Then Return Nothing

            Dim cadDatabase As Database = zcadDocument.Database
            Dim grp As Group = Nothing


            Using tr As Transaction = cadDatabase.TransactionManager.StartTransaction()

                Using zcadDocument.LockDocument()

                    ' Get the group dictionary and check if the name is not used.
                    Dim groupDict As DBDictionary = CType(tr.GetObject(cadDatabase.GroupDictionaryId, OpenMode.ForRead), DBDictionary)

                    ' ValidateSymbolName throws for a name with invalid characters; here that
                    ' surfaces as a ZWCAD exception, and the function returns Nothing.
                    SymbolUtilityServices.ValidateSymbolName(GrpName, False)
                    ' An existing group name leaves grp as Nothing, so the function commits
                    ' nothing new and returns Nothing without touching that group.
                    If Not groupDict.Contains(GrpName) Then
                        ' Everything is fine. Add the group.
                        grp = New Group(GrpName, True)
                        ' The group dictionary was opened for read and must be upgraded to write
                        ' before SetAt adds the new group.
                        groupDict.UpgradeOpen()
                        Dim objId As ObjectId = groupDict.SetAt(GrpName, grp)
                        tr.AddNewlyCreatedDBObject(grp, True)

                        ' Get the model space Or paper space block table record, depending on the TileMode.
                        Dim bt As BlockTable = CType(tr.GetObject(cadDatabase.BlockTableId, OpenMode.ForRead), BlockTable)
                        Dim btr As BlockTableRecord

                        If cadDatabase.TileMode Then
                            btr = CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                        Else
                            btr = CType(tr.GetObject(bt(BlockTableRecord.PaperSpace), OpenMode.ForWrite), BlockTableRecord)
                        End If

                        ' Loop through and insert each entity into the group.
                        Dim idColl As New ObjectIdCollection()
                        For i As Integer = 0 To Ents.Count - 1
                            Dim _obj As ObjectId = Ents(i).Id


                            idColl.Add(_obj)

                        Next

                        ' Adds all ids at position 0 in the order of Ents, so the group's order
                        ' matches the collection's.
                        grp.InsertAt(0, idColl)

                    End If
                    tr.Commit()
                    Return grp

                End Using
            End Using
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            Return Nothing

        End Try

    End Function

#End Region

#Region "Boundary"

    ''' <summary>
    ''' Traces a boundary around ip without island detection and returns the first traced object
    ''' when it is a polyline. When nothing is traced, the user gets a message box and the result is
    ''' Nothing.
    ''' </summary>
    Function DrawSingleBoundary(ip As ZwSoft.ZwCAD.Geometry.Point3d, Layer As String) As Polyline
        Dim ZcadDoc As ZwSoft.ZwCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument


        If ZcadDoc Is Nothing Then
            Return Nothing
        End If

        Dim ZcadDb As Database = ZcadDoc.Database

        Dim Result As Polyline


        Dim _retIds As ObjectIdCollection


        Try

            ' DrawBoundary has already added every traced object to the drawing. Only the first
            ' one is examined here, and the others stay in the drawing.
            _retIds = DrawBoundary(ip, False, Layer)
            If Not _retIds Is Nothing Then

                Using Tr1 As Transaction = ZcadDb.TransactionManager.StartTransaction()


                    If _retIds.Count > 0 Then

                        If Not IsNothing(_retIds(0)) Then

                            Dim Id As ObjectId = _retIds(0)

                            ' The check uses the DXF name of the object's class, so nothing has to
                            ' be opened when the first traced object is not a polyline.
                            If Id.ObjectClass.DxfName = "POLYLINE" Or Id.ObjectClass.DxfName = "LWPOLYLINE" Then
                                Dim BoundaryPL As Polyline = CType(Tr1.GetObject(Id, OpenMode.ForRead), Polyline)

                                Result = BoundaryPL


                            Else
                                Result = Nothing

                            End If

                        End If
                    Else
                        ' An empty id collection means TraceBoundary found no closed region around
                        ' ip.
                        MsgBox(txNotvalid, MsgBoxStyle.SystemModal, txMBA)
                        Result = Nothing

                    End If

                End Using
            Else
                Result = Nothing
            End If

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            Result = Nothing
        End Try

        Return Result

    End Function
    ''' <summary>
    ''' Get a Boundary-Polyline. Before, the Editor can specify the boundary's underlying objects.
    ''' </summary>
    ''' <param name="ip">Point3d reference into a bounded region</param>
    ''' <param name="DetectIslands">Boolean - True: Islands will be detected; false: Islands will be detected as a region</param>
    ''' <returns>ObjectIdCollection of the boundary objects on success; nothing: failed to get boundary</returns>
    Public Function DrawBoundary(ip As ZwSoft.ZwCAD.Geometry.Point3d, DetectIslands As Boolean, Layer As String) As ObjectIdCollection
        ' Traces boundary objects around ip and adds them to model or paper space, following
        ' TILEMODE, on the given layer. It returns their ids, an empty collection when nothing is
        ' traced, or Nothing on a ZWCAD error or when no drawing is open.
        Try


            Dim zcadDocument As ZwSoft.ZwCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
            If zcadDocument Is Nothing Then Return Nothing

            Dim cadDatabase As Database = zcadDocument.Database
            Dim cadEditor As ZwSoft.ZwCAD.EditorInput.Editor = zcadDocument.Editor

            Dim PlineIds As ObjectIdCollection = New ObjectIdCollection

            Using _tr As Transaction = cadDatabase.TransactionManager.StartTransaction()

                Using zcadDocument.LockDocument
                    ' TraceBoundary only computes new, unsaved objects; nothing appears in the
                    ' drawing until they are appended below.
                    Dim _ents As DBObjectCollection = cadEditor.TraceBoundary(ip, DetectIslands)

                    'Get a reference to the current layout block table record

                    Dim bt As BlockTable
                    Dim btr As BlockTableRecord

                    bt = CType(_tr.GetObject(cadDatabase.BlockTableId, OpenMode.ForRead), BlockTable)

                    If cadDatabase.TileMode Then
                        btr = CType(_tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                    Else
                        btr = CType(_tr.GetObject(bt(BlockTableRecord.PaperSpace), OpenMode.ForWrite), BlockTableRecord)
                    End If


                    ' When tracing returns Nothing, the transaction is disposed without commit and
                    ' the empty collection is returned; DrawSingleBoundary treats that as "no
                    ' valid boundary".
                    If Not _ents Is Nothing Then

                        ' Add the new objects to the block table record and the transaction
                        For Each obj As DBObject In _ents

                            Dim ent As Entity = CType(obj, Entity)

                            If ent IsNot Nothing Then

                                If CheckLayer(Layer, Nothing, False) Then ent.Layer = Layer
                                PlineIds.Add(btr.AppendEntity(ent))
                                _tr.AddNewlyCreatedDBObject(ent, True)

                            End If

                        Next

                        ' Commit the changes
                        _tr.Commit()

                    End If
                End Using
            End Using

            ' The ids come from AppendEntity, in the order TraceBoundary returned the objects.
            Return PlineIds
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            Return Nothing
        End Try

    End Function

#End Region

#Region "Rectangle"
    ''' <summary>
    ''' Draws a closed four-vertex polyline in the current space from two opposite corners. In mode
    ''' 1 both corners are taken as UCS points and converted to WCS first. pt3 is ByRef, so in that
    ''' mode the caller's variable receives the converted corner.
    ''' </summary>
    Function DrawRectangle(pt1 As Point3d, ByRef pt3 As Point3d, Layername As String, Optional mode As Integer = 0) As Polyline
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument

        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor


        Dim _pl As New Polyline(4)


        Dim EntName As ObjectId = ObjectId.Null


        Using _tr As Transaction = db.TransactionManager.StartTransaction()

            Dim _r As Integer

            Dim _tpp1, _tpp2, _tpp3, _tpp4 As Point2d
            ' The other two corners combine X and Y across the given ones. (0,0) and (2,2) give
            ' the vertices (0,0), (2,0), (2,2) and (0,2) in that order.
            Dim _p2 As New Point3d(pt3.X, pt1.Y, pt1.Z)
            Dim _p3 As New Point3d(pt1.X, pt3.Y, pt1.Z)

            Dim _coll As New Point2dCollection

            If mode = 1 Then
                ' Only mode 1 converts. Any other mode uses the coordinates as WCS unchanged.
                pt1 = TranslatePoint3DToWCS(pt1)
                _p2 = TranslatePoint3DToWCS(_p2)
                pt3 = TranslatePoint3DToWCS(pt3)
                _p3 = TranslatePoint3DToWCS(_p3)

            End If

            ' Z is dropped when each corner becomes a Point2d, so the rectangle lies in the plane
            ' of the polyline's default elevation, not at the corners' heights.
            _tpp1 = ConvertPoint3DToPoint2D(pt1)
            _tpp2 = ConvertPoint3DToPoint2D(_p2)
            _tpp3 = ConvertPoint3DToPoint2D(pt3)
            _tpp4 = ConvertPoint3DToPoint2D(_p3)


            _coll.Add(_tpp1)
            _coll.Add(_tpp2)
            _coll.Add(_tpp3)
            _coll.Add(_tpp4)

            _r = 0
            For Each _p As Object In _coll
                _pl.AddVertexAt(_r, _coll(_r), 0.0, 0.0, 0.0)
                _r = _r + 1
            Next



            _pl.Closed = True

            ' A Nothing layer name skips the layer check, and the polyline keeps the default
            ' layer.
            If Layername IsNot Nothing Then

                If CheckLayer(Layername, Nothing, False) Then _pl.Layer = Layername

            End If

            Dim _bte As BlockTableRecord

            Using doc.LockDocument
                ' CurrentSpaceId is model space, or the active layout's paper space, depending on
                ' where the user is working.
                _bte = _tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite)
                EntName = _bte.AppendEntity(_pl)
                _tr.AddNewlyCreatedDBObject(_pl, True)
                _tr.Commit()
            End Using


        End Using

        ' The polyline is returned after its transaction has ended; callers such as SetLayer and
        ' AddObjectsToBlock reopen it by Id.
        Return _pl

    End Function

#End Region

#Region "Erase"


#End Region

#Region "Extend"
    ''' <summary>
    ''' Zooms the current view to a window, or recentres it, with an optional size factor. When both
    ''' corners are (0,0,0), the window becomes the drawing extents that fit the current space. When
    ''' pCenter is not the origin, the view is centred on pCenter with its current width and height.
    ''' </summary>
    Public Sub Zoom(pMin As Point3d, pMax As Point3d, pCenter As Point3d, dFactor As Double)


        Dim doc As ZwSoft.ZwCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument

        Dim db As Database = doc.Database

        Dim actViewport = Convert.ToInt32(Application.GetSystemVariable("CVPORT"))

        ' Model space and floating viewports use the model extents, and the layout sheet itself
        ' (CVPORT 1) uses the paper extents.
        If db.TileMode Then

            If pMin.Equals(New Point3d) And pMax.Equals(New Point3d) Then
                pMin = db.Extmin
                pMax = db.Extmax

            End If


        ElseIf actViewport = 1 Then

            If pMin.Equals(New Point3d) And pMax.Equals(New Point3d) Then
                pMin = db.Pextmin
                pMax = db.Pextmax

            End If
        Else

            If pMin.Equals(New Point3d) And pMax.Equals(New Point3d) Then
                pMin = db.Extmin
                pMax = db.Extmax

            End If


        End If

        Using _tr As Transaction = db.TransactionManager.StartTransaction

            Using acView As ViewTableRecord = doc.Editor.GetCurrentView

                Dim iHeight As Double
                Dim iWidth As Double
                Dim _uMatrix As Matrix3d

                Dim extents As Extents3d
                Dim viewRatio As Double

                Dim viewCtr As Point2d

                ' Translate WCS coordinates to DCS

                _uMatrix = Matrix3d.PlaneToWorld(acView.ViewDirection)

                _uMatrix = Matrix3d.Displacement(acView.Target - Point3d.Origin) * _uMatrix


                _uMatrix = Matrix3d.Rotation(-acView.ViewTwist, acView.ViewDirection, _
                                               acView.Target) * _uMatrix


                ' A non-origin pCenter replaces any given corners with a window of the current
                ' view's size around it.
                If Not pCenter.DistanceTo(Point3d.Origin) = 0 Then

                    pMin = New Point3d(pCenter.X - (acView.Width / 2), _
                                                   pCenter.Y - (acView.Height / 2), 0)

                    pMax = New Point3d((acView.Width / 2) + pCenter.X, _
                                                      (acView.Height / 2) + pCenter.Y, 0)

                End If

                ' Create an Extents object using pMin and pMax

                extents = New Extents3d(pMin, pMax)

                ' Calculate the ratio between the width and height of the current view.

                viewRatio = acView.Width / acView.Height


                ' The matrix built above maps display coordinates to WCS; inverting it gives the
                ' WCS-to-display mapping applied to the extents.
                _uMatrix = _uMatrix.Inverse

                extents.TransformBy(_uMatrix)

                If Not pCenter.DistanceTo(Point3d.Origin) = 0 Then

                    iWidth = acView.Width   'sicherung
                    iHeight = acView.Height

                    ' Only a zero factor converts pCenter into display coordinates. With a
                    ' non-zero factor, pCenter is used as the view centre exactly as passed.
                    If dFactor = 0.0 Then pCenter = pCenter.TransformBy(_uMatrix)

                    viewCtr = New Point2d(pCenter.X, _
                                                      pCenter.Y)
                Else
                    ' Calculate the new width and height of the current view.
                    iWidth = extents.MaxPoint.X - _
                        extents.MinPoint.X

                    iHeight = extents.MaxPoint.Y - _
                        extents.MinPoint.Y

                    ' Get the center of the view.

                    ' It is tempting to use extents.Center, however,
                    ' this point may not appear centered in the
                    ' current viewport if the viewport is not
                    ' the same aspect ratio as the modelspace
                    ' extents.

                    viewCtr = New Point2d((extents.MaxPoint.X + _
                                                                    extents.MinPoint.X) * 0.5, _
                                                                   (extents.MaxPoint.Y + _
                                                                    extents.MinPoint.Y) * 0.5)
                End If

                ' Check to see if the new width fits in the current window

                If (iWidth > (iHeight * viewRatio)) Then iHeight = iWidth / viewRatio

                ' Check if the zoom should Zoom In, Zoom out Or do a Standard Zoom
                If Not dFactor = 0.0 Then
                    ' Before this, iHeight was raised when the window was wider than the view
                    ' ratio allows: a 200 by 100 view (ratio 2) fitting extents 300 by 100 gives
                    ' height 150. A factor of 1 fits the window, 2 shows twice the area and 0.5
                    ' half; a factor of 0 changes only the centre.
                    acView.Height = iHeight * dFactor

                    acView.Width = iWidth * dFactor
                End If

                ' Set the center of the view
                acView.CenterPoint = viewCtr
                ' The modified copy of the current view only takes effect when it is written back
                ' here.
                doc.Editor.SetCurrentView(acView)

            End Using

            ' Commit the changes
            _tr.Commit()

        End Using


    End Sub
    ''' <summary>
    ''' Offsets a polyline by dist and adds the resulting curves to model or paper space, following
    ''' TILEMODE. The last curve added is returned, or Nothing when none results. The default layer
    ''' "$$" is a marker that keeps the layer the offset curve inherits.
    ''' </summary>
    Public Function Offset(pl As Polyline, dist As Double, Optional Layer As String = "$$") As Polyline

        Dim doc As ZwSoft.ZwCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Return Nothing

        Dim Plout As Polyline = Nothing

        Dim cadDatabase As Database = doc.Database
        Using _tr As Transaction = cadDatabase.TransactionManager.StartTransaction()

            Using doc.LockDocument

                Dim bt As BlockTable = CType(_tr.GetObject(cadDatabase.BlockTableId, OpenMode.ForRead), BlockTable)

                '' Retrieve model space block table record

                Dim btr As BlockTableRecord

                If cadDatabase.TileMode Then

                    btr = CType(_tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)

                Else

                    btr = CType(_tr.GetObject(bt(BlockTableRecord.PaperSpace), OpenMode.ForWrite), BlockTableRecord)

                End If

                ' Create the offset curves

                Dim dbobjcoll As DBObjectCollection = CType(pl, Curve).GetOffsetCurves(dist)
                ' The side of the offset follows the sign of dist. Every curve returned is added,
                ' though only the last one reaches the caller.
                For Each dbob As Entity In dbobjcoll

                    btr.AppendEntity(dbob)

                    _tr.AddNewlyCreatedDBObject(dbob, True)
                    If Not Layer = "$$" Then

                        If CheckLayer(Layer, Nothing, False) Then dbob.Layer = Layer

                    End If

                    ' Plout is typed Polyline, so each curve is converted implicitly on
                    ' assignment.
                    Plout = dbob

                Next

                ' Commit the changes And dispose of the Transaction
                _tr.Commit()

            End Using
        End Using
        Return Plout
    End Function

#End Region
#Region "Erase"
    ''' <summary>
    ''' Erases a block reference by Id. Delete opens its own transaction nested inside this one, so
    ''' the erase becomes final only when this outer transaction commits.
    ''' </summary>
    Public Sub DeleteBlockRefFromID(Id As ZwSoft.ZwCAD.DatabaseServices.ObjectId)
        Dim doc As ZwSoft.ZwCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Exit Sub

        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction
            Dim oBR As BlockReference
            oBR = CType(tr.GetObject(Id, OpenMode.ForWrite), BlockReference)
            Delete(oBR)
            tr.Commit()

        End Using


    End Sub

    ''' <summary>
    ''' Erases an entity unless it is Nothing or already erased, reopening it by Id so a copy from a
    ''' finished transaction works. No drawing, Nothing or an erased entity leaves the drawing
    ''' unchanged.
    ''' </summary>
    Public Sub Delete(ent As Entity)
        Dim doc As ZwSoft.ZwCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Exit Sub

        Dim db As Database = doc.Database
        Using _tr As Transaction = db.TransactionManager.StartTransaction()
            Using doc.LockDocument
                If Not ent Is Nothing Then
                    If Not ent.IsErased Then

                        Dim _ent = CType(_tr.GetObject(ent.Id, OpenMode.ForWrite), Entity)

                        _ent.Erase()
                        _tr.Commit()

                    End If
                End If

            End Using
        End Using


    End Sub

    ''' <summary>
    ''' Clones an entity into model or paper space, following TILEMODE. It can put the clone on
    ''' another layer ("$$" keeps the source layer) and then move it from FromPoint to ToPoint.
    ''' </summary>
    Public Function Copy(ent As Entity, Optional FromPoint As Point3d = Nothing, Optional ToPoint As Point3d = Nothing, Optional Layer As String = "$$") As Entity
        Dim doc As ZwSoft.ZwCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Return Nothing


        Dim db As Database = doc.Database
        Using _tr As Transaction = db.TransactionManager.StartTransaction()
            Using doc.LockDocument


                Dim bt As BlockTable
                Dim btr As BlockTableRecord

                bt = _
                            _tr.GetObject(db.BlockTableId, OpenMode.ForRead)

                If db.TileMode Then

                    btr = _
                              _tr.GetObject(bt(BlockTableRecord.ModelSpace), _
                      OpenMode.ForWrite)
                Else

                    btr = _
                               _tr.GetObject(bt(BlockTableRecord.PaperSpace), _
                       OpenMode.ForWrite)
                End If

                ' Clone gives a new object that is not yet in the database; it becomes part of the
                ' drawing through AppendEntity and AddNewlyCreatedDBObject below.
                Dim _entco As Entity = CType(ent.Clone(), Entity)

                If Not Layer = "$$" Then

                    If CheckLayer(Layer, Nothing, False) Then _entco.Layer = Layer

                End If
                btr.AppendEntity(_entco)

                _tr.AddNewlyCreatedDBObject(_entco, True)
                _tr.Commit()

                ' Points equal to Nothing mean (0,0,0), so a move that starts or ends at the
                ' origin is skipped: From (0,0,0) to (5,0,0) leaves the copy in place. Move runs
                ' in its own transaction after this commit.
                If Not FromPoint = Nothing And Not ToPoint = Nothing Then
                    Move(_entco, FromPoint, ToPoint)
                End If

                Return _entco
            End Using
        End Using


    End Function

    ''' <summary>
    ''' Moves an entity by a displacement between two points and returns True on success. It returns
    ''' False when no drawing is open or a ZWCAD error is swallowed, because the function then ends
    ''' without a Return.
    ''' </summary>
    Public Function Move(ent As Entity, FromPoint As Point3d, ToPoint As Point3d) As Boolean

        Dim doc As ZwSoft.ZwCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Return False
        Try

            Dim db As Database = doc.Database
            Using _tr As Transaction = db.TransactionManager.StartTransaction()
                Using doc.LockDocument

                    Dim bt As BlockTable

                    bt = _
                         _tr.GetObject(db.BlockTableId, OpenMode.ForRead)


                    Dim _entto As Entity = _tr.GetObject(ent.Id, OpenMode.ForWrite)

                    Dim _acVecTransl As Vector3d
                    ' ZRXVERNUM is read as text, and "" when it cannot be read, and it picks the
                    ' direction of the displacement below.
                    Dim sV As String = GetVariable("ZRXVERNUM")

                    ' The comparison is character by character, so "2014.12" and "" both sort
                    ' before "2015.00". For From (0,0,0) and To (5,0,0), this branch gives the
                    ' vector (-5,0,0), and the other branch gives (5,0,0).
                    If sV < "2015.00" Then
                        _acVecTransl = ToPoint.GetVectorTo(FromPoint)
                    Else
                        _acVecTransl = FromPoint.GetVectorTo(ToPoint)

                    End If

                    ' A pure displacement matrix, so the entity's shape and orientation are kept.
                    _entto.TransformBy(Matrix3d.Displacement(_acVecTransl))
                    _tr.Commit()

                    Return True

                End Using
            End Using

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception

        End Try
    End Function

#End Region

#Region "Attributes"
    ''' <summary>
    ''' Adds an attribute definition to an existing block definition and returns it, or returns
    ''' Nothing when the block is missing. Existing references only show the new attribute after
    ''' their attributes are rebuilt, for example through DoAttUpdate.
    ''' </summary>
    Public Function AddAttribute(Blockname As String, height As Double, invisible As Boolean, prompt As String _
                                 , position As Point3d, tag As String, textstring As String, layer As String) As AttributeDefinition
        Dim doc As ZwSoft.ZwCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Return Nothing


        Dim db As Database = doc.Database
        Using _tr As Transaction = db.TransactionManager.StartTransaction

            Using doc.LockDocument

                Dim _bt As BlockTable
                _bt = DirectCast(_tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                If Not _bt.Has(Blockname) Then
                    Return Nothing

                End If

                Dim _btId As ObjectId
                Dim _btr As BlockTableRecord

                _btId = _bt.Item(Blockname)
                _btr = CType(_tr.GetObject(_btId, OpenMode.ForWrite), BlockTableRecord)


                Dim _at As New AttributeDefinition

                _at.Height = height
                ' Visible is always True. Whether the attribute shows in references is governed by
                ' the Invisible flag taken from the parameter.
                _at.Visible = True
                _at.Invisible = invisible
                _at.Prompt = prompt

                ' The position is in the block definition's own coordinates, relative to its base
                ' point.
                _at.Position = position


                _at.Tag = tag
                _at.TextString = textstring
                _at.Verifiable = False

                If CheckLayer(layer, Nothing, False) Then _at.Layer = layer

                _btr.AppendEntity(_at)
                _tr.AddNewlyCreatedDBObject(_at, True)

                _tr.Commit()
                Return _at
            End Using

        End Using

    End Function


#End Region

#Region "Highlight"
    ''' <summary>
    ''' Resolves the id with GetEntityFromId and forwards it to the entity overload. An id that is
    ''' not an entity makes that lookup throw InvalidCastException.
    ''' </summary>
    Public Sub Highlight(id As ObjectId, Optional UnHighlight As Boolean = False)
        Dim ent As Entity
        ent = GetEntityFromId(id)
        If Not ent Is Nothing Then
            Highlight(ent, UnHighlight)
        End If

    End Sub

    ''' <summary>
    ''' Highlights or unhighlights the whole entity. The entity is reopened for write by Id in its
    ''' own transaction under a document lock.
    ''' </summary>
    Public Sub Highlight(ent As Entity, Optional UnHighlight As Boolean = False)
        Dim doc As ZwSoft.ZwCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Exit Sub

        Dim db As Database = doc.Database

        Using _tr As Transaction = db.TransactionManager.StartTransaction()

            Using doc.LockDocument

                Dim _ent = CType(_tr.GetObject(ent.Id, OpenMode.ForWrite), Entity)
                Dim idArray(0) As ObjectId

                idArray(0) = ent.Id

                ' A null subentity in a path holding only this entity's id addresses the entity as
                ' a whole rather than one of its faces or edges.
                Dim subEntId As New SubentityId(SubentityType.Null, _
                                                IntPtr.Zero)

                Dim fullSubEntPath As New FullSubentityPath(idArray, subEntId)

                If Not UnHighlight Then
                    _ent.Highlight(fullSubEntPath, True)
                Else
                    _ent.Unhighlight(fullSubEntPath, True)

                End If

                _tr.Commit()

            End Using
        End Using

    End Sub


#End Region

#Region "Selection"
    ''' <summary>
    ''' Opens an object as an Entity for reading and returns it after the transaction has ended. A
    ''' non-entity id throws InvalidCastException, and no drawing gives Nothing.
    ''' </summary>
    Public Function GetEntityFromId(ByVal id As ObjectId) As Entity
        Dim doc As ZwSoft.ZwCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Return Nothing
        Dim ret As Entity = Nothing

        Dim db As Database = doc.Database

        Using _tr As Transaction = db.TransactionManager.StartTransaction()

            ret = CType(_tr.GetObject(id, OpenMode.ForRead), Entity)
        End Using

        Return ret

    End Function

#End Region

#Region "Screen"
    ''' <summary>
    ''' Regenerates the drawing's display from the database, for changes a screen refresh does not
    ''' pick up.
    ''' </summary>
    Public Sub Regen()
        Dim doc As ZwSoft.ZwCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
        If doc IsNot Nothing Then doc.Editor.Regen()

    End Sub

    ''' <summary>
    ''' Only repaints the screen without regenerating, which is cheaper than Regen.
    ''' </summary>
    Public Sub Redraw()
        Dim doc As ZwSoft.ZwCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
        If doc IsNot Nothing Then doc.Editor.UpdateScreen()

    End Sub

#End Region

#Region "Ortogonal"
    ''' <summary>
    ''' Returns the point at distance dist from pt in direction ang (radians, counter-clockwise from
    ''' X). For example, (1,1) with π/2 and 2 gives (1,3), up to rounding in the cosine.
    ''' </summary>
    Function Polarpoint(pt As Point2d, ang As Double, dist As Double) As Point2d
        Dim dX As Double
        Dim dY As Double

        Try

            dX = pt.X + dist * Math.Cos(ang)
            dY = pt.Y + dist * Math.Sin(ang)


            Return New Point2d(dX, dY)
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception

            Return New Point2d(0.0, 0.0)


        End Try

    End Function

#End Region

#Region "Stretch"
    ''' <summary>
    ''' Lets the user pick a block reference, highlights it and drags it through DragObject.Jig. A
    ''' successful jig commits the changes and a failed one aborts them. Picking anything but a
    ''' block reference throws InvalidCastException.
    ''' </summary>
    Public Sub BlockMoveAndRotate()

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor

        Dim db As Database = doc.Database
        Dim PEntOpt As PromptEntityResult = ed.GetEntity("Select block ")

        If PEntOpt.Status = PromptStatus.OK Then

            Using Tr As Transaction = db.TransactionManager.StartTransaction()

                Dim BlockRef As BlockReference = CType(Tr.GetObject(PEntOpt.ObjectId, OpenMode.ForWrite), BlockReference)
                If Not BlockRef Is Nothing Then
                    ' The highlight runs in a short transaction of its own, nested in Tr, before
                    ' the jig starts.
                    Using serviceTr As Transaction = db.TransactionManager.StartTransaction()
                        Highlight(BlockRef)
                        serviceTr.Commit()
                    End Using
                    Dim _sucess As Boolean = DragObject.Jig(BlockRef)

                    ' Aborting Tr discards every change made to BlockRef in this transaction, so a
                    ' failed jig leaves the block where it was.
                    If _sucess Then
                        Tr.Commit()
                    Else
                        Tr.Abort()
                    End If

                End If


            End Using

        End If
    End Sub

    ''' <summary>
    ''' Same pattern as BlockMoveAndRotate for a picked polyline: highlight, run
    ''' DragObjectUcs.Rectang, then commit on success or abort on failure.
    ''' </summary>
    Public Sub StretchRectang()

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor

        Dim db As Database = doc.Database
        Dim PEntOpt As PromptEntityResult = ed.GetEntity("Select rectang ")

        If PEntOpt.Status = PromptStatus.OK Then

            Using Tr As Transaction = db.TransactionManager.StartTransaction()


                Dim _plRect As Polyline = CType(Tr.GetObject(PEntOpt.ObjectId, OpenMode.ForWrite), Polyline)
                If Not _plRect Is Nothing Then
                    Using serviceTr As Transaction = db.TransactionManager.StartTransaction()
                        Highlight(_plRect)
                        serviceTr.Commit()
                    End Using
                    Dim _sucess As Boolean = DragObjectUcs.Rectang(_plRect)

                    If _sucess Then
                        Tr.Commit()
                    Else
                        Tr.Abort()
                    End If

                End If


            End Using

        End If
    End Sub

    ''' <summary>
    ''' Stretches a given block reference, or one the user picks, through StretchBlk.Stretch. On
    ''' success it commits and returns TmpPoint; on cancel, failure or a swallowed ZWCAD error it
    ''' returns (0,0,0).
    ''' </summary>
    Public Function StretchBlock(Optional blk As BlockReference = Nothing, Optional ask As String = Nothing, Optional ByRef Stretched As Boolean = False) As Point3d
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor

        Dim db As Database = doc.Database
        ' The reset means a result of (0,0,0) is also what a successful stretch returns when the
        ' stretch code leaves TmpPoint unset.
        TmpPoint = New Point3d

        If ask Is Nothing Then ask = "Select block "


        Using Tr As Transaction = db.TransactionManager.StartTransaction()
            Using doc.LockDocument


                Dim Block As BlockReference

                ' A given reference is reopened for write by Id, so callers such as GetCornerUCS
                ' can pass an insert from an already committed transaction.
                If Not blk Is Nothing Then
                    Block = CType(Tr.GetObject(blk.Id, OpenMode.ForWrite), BlockReference)
                Else

                    Dim PEntOpt As PromptEntityResult = ed.GetEntity(ask)

                    ' A cancelled pick returns the origin and leaves Stretched as the caller
                    ' passed it in.
                    If Not PEntOpt.Status = PromptStatus.OK Then Return Nothing

                    Block = CType(Tr.GetObject(PEntOpt.ObjectId, OpenMode.ForWrite), BlockReference)

                End If


                If Not Block Is Nothing Then

                    Try
                        Dim bStretch As Boolean = StretchBlk.Stretch(Block)
                        Stretched = bStretch
                        ' Stretched is set from the stretch result before the branch, so callers
                        ' learn of a failure even though the transaction is aborted.
                        If bStretch Then
                            Tr.Commit()
                            Return TmpPoint
                        Else
                            Tr.Abort()

                        End If

                    Catch ex As ZwSoft.ZwCAD.Runtime.Exception
                    End Try

                End If
            End Using

        End Using

        ' Reached after an aborted stretch or a swallowed error, and returns the default (0,0,0).
        Return Nothing

    End Function

#End Region

End Module
#End If
