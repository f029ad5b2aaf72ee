Imports GrxCAD.Runtime
Imports GrxCAD.ApplicationServices
Imports GrxCAD.DatabaseServices
Imports GrxCAD.Geometry
Imports GrxCAD.EditorInput
Imports MBS.Common
Imports System.IO
Imports System.Text

Imports GcadVbaLib = GemCore_Express.Interop



Partial Module basCADComDotNET

#Region " Timer Function "
    Private WithEvents Timer1 As System.Windows.Forms.Timer
    ''' <summary>
    ''' TmpPoint carries the chosen point out of StretchBlock, which resets it to (0,0,0) before
    ''' each stretch.
    ''' </summary>
    Public TmpPoint As Point3d
    Private Timer1Running As Boolean = False
#End Region

#Region " Send Escape "
    Public Sub SendEscape()

    End Sub

#End Region

#Region "Send Command"
    Public Sub SendCommand(ByVal cmd As String)
        Try

            ' The command string goes to Common.SendCommandCom on the caller's thread, so commands
            ' sent one after another reach it in the order they were sent.
            Common.SendCommandCom(cmd)
        Catch ex As GrxCAD.Runtime.Exception
        Finally
        End Try
    End Sub
#End Region

#Region "    CheckCommand"
    Public Function CheckCommand() As String
        Dim vbl As String
        vbl = Application.GetSystemVariable("CMDNAMES")
        ' CMDNAMES is empty when no command is running, and "0" is returned then; otherwise the
        ' active command names are returned.
        If vbl <> "" Then
            Return vbl
        Else
            Return "0"
        End If
    End Function
#End Region

#Region " Pickfirst MBS.Common.AutoCAD functionality "

    Public Sub PFrieze()
        Try
            Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
            If ACDoc Is Nothing Then Exit Sub
            Dim ObjId As ObjectId = GetEntity(txSelectObject)
            Dim Ent As Entity = Nothing
            Dim layer As String = ""
            Using tr As Transaction = ACDoc.Database.TransactionManager.StartTransaction()
                Ent = tr.GetObject(ObjId, OpenMode.ForRead)
                If Not Ent Is Nothing Then layer = Ent.Layer
            End Using
            Debug.Print("**** PFrieze " & layer)
            ' layer stays empty when nothing could be read, and then nothing is frozen.
            If layer <> "" Then
                Dim TileMode As Integer = Application.GetSystemVariable("TILEMODE")
                Dim CVPort As Integer = Application.GetSystemVariable("CVPORT")
                ' TILEMODE 0 with CVPORT above 1 means a floating viewport is active in a layout;
                ' only then is the layer frozen in that viewport alone.
                If TileMode = 0 And CVPort > 1 Then
                    VPThawLayer(layer, True)
                Else
                    basLayertools.LayerChange(2, layer, True)
                End If
            End If


        Catch ex As GrxCAD.Runtime.Exception

        End Try
    End Sub
    Public Sub PThaw()
        Try
            Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
            If ACDoc Is Nothing Then Exit Sub
            Dim TileMode As Integer = Application.GetSystemVariable("TILEMODE")
            Dim CVPort As Integer = Application.GetSystemVariable("CVPORT")
            If TileMode = 0 And CVPort > 1 Then
                ' "*" thaws every layer in the current viewport.
                VPThawLayer("*", False)
            Else
                ' The first vbCr ends the layer name and the second ends the -LAYER option prompt.
                SendCommand("_-layer _t *" & vbCr & vbCr)
            End If
        Catch ex As GrxCAD.Runtime.Exception

        End Try
    End Sub
#End Region

#Region " PickfirstGstarCAD"

    ''' <summary>gibt den letzten Selektionssatz zurück</summary>
    Public Function PickfirstGstarCAD() As SelectionSet
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim edt As Editor = acDoc.Editor
        Dim db As Database = acDoc.Database

        ' SelectImplied succeeds only when objects were selected before the command; otherwise
        ' Nothing is returned.
        Dim Res As PromptSelectionResult = edt.SelectImplied()
        Dim ss As SelectionSet = Nothing
        If Common.AcDoc Is Nothing Then
            AcInit()
        End If
        If Res.Status = PromptStatus.OK Then
            Dim cadSs As GcadVbaLib.GcadSelectionSet
            cadSs = Common.AcDoc.PickfirstSelectionSet
            ' Once a pickfirst selection exists, the set returned is the one from SelectPrevious.
            Dim Res1 As PromptSelectionResult = edt.SelectPrevious()
            If Res1.Status = PromptStatus.OK Then
                ss = Res1.Value
            End If
        End If
        Return ss
    End Function
#End Region

#Region " Create Log File "
    Private Function CreateDataset(ByVal tablename As String) As DataSet

        Dim ds As New DataSet
        Dim dt As New DataTable(tablename)

        ds.Tables.Add(dt)
        dt.Columns.Add("id", GetType(System.Int64))
        dt.Columns.Add("name", GetType(System.String))
        dt.Columns.Add("value", GetType(System.String))
        dt.Columns.Add("type", GetType(System.Int16))

        ' The id column numbers rows 1, 2, 3 and so on in the order they are added.
        dt.Columns(0).AutoIncrement = True
        dt.Columns(0).AutoIncrementSeed = 1

        Return ds

    End Function


    Public Sub CreateLogFile()
        ' QAFLAGS is read first so Finally can restore it whatever happens.
        Dim QaFlag As Integer = Application.GetSystemVariable("QAFLAGS")

        Dim macLisp As String


        Try
            SendCommand("_.LOGFILEOFF" & vbCr)
            SetVariable("QAFLAGS", 2)

            ' In Lisp the string reads (command "_setvar" "?" "*"), which lists every system
            ' variable; LOGFILEON before it and LOGFILEOFF after it put that listing into the log
            ' file.
            macLisp = "(command""_setvar""""?""""*"")" & vbCrLf

            SendCommand("_.LOGFILEON" & vbCr)
            SendCommand(macLisp)
            SendCommand("_.LOGFILEOFF" & vbCr)
            ' GRAPHSCR brings the drawing window back after the text listing.
            SendCommand("_.GRAPHSCR" & vbCr)


        Catch ex As GrxCAD.Runtime.Exception

        Finally
            SendCommand("(setvar ""QAFLAGS"" " & QaFlag.ToString & ")(princ)" & vbCr)

        End Try

    End Sub
#End Region

#Region " Dyn Block Attributes handler"

    Public Sub SynchronizeAttributes(ByVal target As BlockTableRecord)
        ' We only want to proceed if we have a block
        If target Is Nothing Then
            Throw New ArgumentNullException("btr")
        End If
        ' Rebuilds the attribute references of every reference to target from its current
        ' attribute definitions. Stored values survive by tag, tags that are no longer defined
        ' disappear, and references reached through the anonymous records of a dynamic block are
        ' included.
        Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
        If ACDoc Is Nothing Then Exit Sub
        ' ResetAttributes has no transaction parameter and opens objects through the database's
        ' TransactionManager, so it must run while this transaction is open.
        Using tr As Transaction = target.Database.TransactionManager.StartTransaction()
            ' Lock the document if we're in Autocad
            Using lock As DocumentLock = ACDoc.LockDocument()

                ' Validate the transaction as this is needed
                ' for inserting objects in the database
                If tr Is Nothing Then
                    Throw New GrxCAD.Runtime.Exception(ErrorStatus.NoActiveTransactions)
                End If

                ' Get the attribute definitions in the
                ' original block
                Dim attDefClass As RXClass = RXObject.GetClass( _
                       GetType(AttributeDefinition))

                Dim attDefs As New List(Of AttributeDefinition)()
                For Each id As ObjectId In target
                    If id.ObjectClass = attDefClass Then
                        Dim attDef As AttributeDefinition = _
                              CType( _
                                    tr.GetObject(id, _
                                          OpenMode.ForRead), _
                                    AttributeDefinition)
                        ' Add any attribute definitions to our list
                        attDefs.Add(attDef)
                    End If
                Next

                ' Now we need to loop through the block references
                ' and give them attributes - we do this
                ' even if we've not added any attribute definitions
                ' in case any of the block references have attributes
                ' that need removing
                For Each brId As ObjectId In _
                      target.GetBlockReferenceIds(True, False)

                    Dim br As BlockReference = CType( _
                          tr.GetObject(brId, OpenMode.ForWrite), _
                          BlockReference)

                    ' We need to do similar when we handle dynamic blocks

                    ResetAttributes(br, attDefs)
                Next
                ' References to a dynamic block whose properties were changed point to anonymous
                ' block records, not to target, so GetBlockReferenceIds above does not return
                ' them. They are reached through GetAnonymousBlockIds and get the same
                ' definitions.
                If target.IsDynamicBlock Then
                    For Each id As ObjectId In _
                             target.GetAnonymousBlockIds

                        Dim tmpbtr As BlockTableRecord = CType( _
                              tr.GetObject(id, OpenMode.ForRead), _
                              BlockTableRecord)
                        ' for each dynamic block reference ...
                        For Each brId As ObjectId In _
                              tmpbtr.GetBlockReferenceIds(True, False)

                            ' ...Add attributes

                            Dim br As BlockReference = CType( _
                                  tr.GetObject(brId, _
                                        OpenMode.ForWrite), _
                                  BlockReference)

                            ResetAttributes(br, attDefs)
                        Next
                    Next
                End If
            End Using

            ' Commit the transaction
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Rebuilds every attribute reference of br from attDefs. Existing values are kept by tag,
    ''' references whose tag has no definition are erased and not created again, and tags without a
    ''' stored value keep the default text from SetAttributeFromBlock.
    ''' </summary>
    Private Sub ResetAttributes( _
          ByVal br As BlockReference, _
          ByVal attDefs As List(Of AttributeDefinition))
        Dim db As Database = br.Database
        Dim tm As TransactionManager = db.TransactionManager

        Dim attValues As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        ' Here we loop through the attribute references that
        ' already exist in the block reference, storing their values
        ' in the dictionary and erasing them
        For Each arId As ObjectId In br.AttributeCollection
            ' This check shouldn't strictly be necessary
            ' But it may be worth it if you're dealing with
            ' corrupt drawings
            If Not arId.IsErased Then
                Dim ar As AttributeReference = _
                      CType(tm.GetObject(arId, _
                            OpenMode.ForWrite), AttributeReference)

                ' Dictionary.Add throws ArgumentException when two attribute references of one
                ' block reference share a tag.
                attValues.Add(ar.Tag, ar.TextString)

                ' Erase the attribute reference
                ar.Erase()
            End If
        Next

        For Each attDef As AttributeDefinition In attDefs
            ' Create a new attribute reference based on the
            ' attribute definition
            Dim ar As New AttributeReference()
            ' SetAttributeFromBlock places the new reference using br's position, scale and
            ' rotation, so it lands where the definition sits inside the block.
            ar.SetAttributeFromBlock(attDef, br.BlockTransform)

            If Not (attValues Is Nothing OrElse Not attValues.ContainsKey(attDef.Tag)) Then
                ar.TextString = attValues(attDef.Tag.ToUpper)
            End If

            ' Add the new attribute reference to the block reference
            br.AttributeCollection.AppendAttribute(ar)

            ' The reference is appended to br before it is handed to the transaction: owner first,
            ' then AddNewlyCreatedDBObject.
            tm.AddNewlyCreatedDBObject(ar, True)
        Next
    End Sub

    ''' <summary>
    ''' Re-syncs the attribute references of every reference to BlkName with its current
    ''' definitions, and does nothing when no block of that name exists.
    ''' </summary>
    Public Sub DoAttUpdate(ByVal BlkName As String)

        Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
        If ACDoc Is Nothing Then Exit Sub
        Dim db As Database = ACDoc.Database
        ' Start the transaction
        Dim btr As BlockTableRecord = Nothing
        ' This transaction stays open while the attributes are synchronised and is committed so
        ' their changes are kept.
        Using tr As Transaction = db.TransactionManager.StartTransaction()

            ' Open the block table
            Dim bt As BlockTable
            bt = tr.GetObject(db.BlockTableId, _
                              OpenMode.ForRead)

            If bt.Has(BlkName) Then
                btr = tr.GetObject(bt(BlkName), OpenMode.ForRead)

            End If

            Using lock As DocumentLock = ACDoc.LockDocument()
                If Not btr Is Nothing Then SynchronizeAttributes(btr)
                tr.Commit()
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Writes attValues into the existing attribute references of br, matched by exact tag. Tags
    ''' missing from attValues or mapped to Nothing keep their text, and no references are added or
    ''' removed.
    ''' </summary>
    Public Sub UpdateAttributes(ByVal br As BlockReference, ByVal attValues As Dictionary(Of String, String))

        Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
        If ACDoc Is Nothing Then Exit Sub
        Dim db As Database = ACDoc.Database
        ' Start the transaction
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            ' Lock the document if we're in Autocad
            Using Lock As DocumentLock = ACDoc.LockDocument()
                ' Open the block table
                Dim bt As BlockTable
                bt = tr.GetObject(db.BlockTableId, _
                                  OpenMode.ForRead)

                ' br.Name is looked up in the block table only to learn whether the definition has
                ' any attributes.
                If bt.Has(br.Name) Then
                    Dim btr As BlockTableRecord
                    btr = tr.GetObject(bt(br.Name), _
                                        OpenMode.ForRead)
                    If btr.HasAttributeDefinitions Then
                        Dim br2 As BlockReference = tr.GetObject(br.Id, OpenMode.ForRead)
                        For Each arId As ObjectId In br2.AttributeCollection

                            If Not arId.IsErased Then
                                Dim ar As AttributeReference = _
                                      tr.GetObject(arId, _
                                        OpenMode.ForWrite)

                                If Not (attValues Is Nothing OrElse Not attValues.ContainsKey(ar.Tag)) Then
                                    If Not attValues(ar.Tag) Is Nothing Then ar.TextString = attValues(ar.Tag)
                                End If
                            End If
                        Next
                    End If
                End If
            End Using

            ' Commit the transaction
            tr.Commit()
        End Using
    End Sub
#End Region

#Region " GstarCAD Select Object"
    Public Sub SelectObjects(ByVal ObjHandle As String)

        Try

            Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
            If ACDoc Is Nothing Then Exit Sub
            Dim acCurDb As Database = ACDoc.Database

            Dim ed As Editor = ACDoc.Editor
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                Using lock As DocumentLock = ACDoc.LockDocument()
                    Dim ptr As String = ObjHandle
                    ' Convert.ToInt64 with base 16 reads the handle as hexadecimal, so "2A3"
                    ' becomes 675; text that is not hex raises FormatException.
                    Dim handleValue As New Handle(Convert.ToInt64(ptr, 16))
                    Dim objId As ObjectId = acCurDb.GetObjectId(False, handleValue, 0)
                    'objId kann zur weiteren Bearbeitung verwendet werden
                    Dim idArray(0) As ObjectId

                    idArray(0) = objId
                    ' SetImpliedSelection makes this object the pickfirst selection, as if the
                    ' user had picked it before a command.
                    ed.SetImpliedSelection(idArray)
                    acTrans.Commit()

                End Using
            End Using

        Catch ex As GrxCAD.Runtime.Exception

        End Try

    End Sub
#End Region

#Region " Update Polyline/Hatch "
    Public Sub UpdatePolyline(ByVal pl As Polyline, ByVal PlValues As Dictionary(Of String, String))

        Try
            Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
            If ACDoc Is Nothing Then Exit Sub
            Dim db As Database = ACDoc.Database
            ' Start the transaction
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                ' Lock the document if we're in Autocad
                Using lock As DocumentLock = ACDoc.LockDocument()
                    Dim pl2 As Polyline = tr.GetObject(pl.Id, OpenMode.ForWrite)
                    ' The layer is changed only when CheckLayer accepts the name; every other key
                    ' is optional and applied as given.
                    If PlValues.ContainsKey("Layer") Then
                        Dim layername As String = PlValues("Layer")
                        If basLayertools.CheckLayer(layername) Then
                            pl2.Layer = PlValues("Layer")
                        End If
                    End If
                    If PlValues.ContainsKey("Linetype") Then pl2.Linetype = PlValues("Linetype")
                    ' CInt and CDbl parse with the current culture, so under a German culture
                    ' "1,5" reads as 1.5 for LinetypeScale.
                    If PlValues.ContainsKey("ColorIndex") Then pl2.ColorIndex = CInt(PlValues("ColorIndex"))
                    If PlValues.ContainsKey("LinetypeScale") Then pl2.LinetypeScale = CDbl(PlValues("LinetypeScale"))
                    If PlValues.ContainsKey("Material") Then pl2.Material = PlValues("Material")


                End Using
                ' Commit the transaction
                tr.Commit()
            End Using
        Catch ex As GrxCAD.Runtime.Exception

        End Try
    End Sub
#End Region


    Public Function ConvertDoubleToPoint3D(ByVal Pt() As Double) As Point3d
        Try
            ' Arrays that are neither 2 nor 3 long fall through to the end of the function, which
            ' then returns the default Point3d (0,0,0). A 2-element array gets Z = 0.
            If Pt.Length = 3 Then
                Dim p3d As New Point3d(Pt(0), Pt(1), Pt(2))
                Return p3d
            ElseIf Pt.Length = 2 Then
                Dim p3d As New Point3d(Pt(0), Pt(1), 0)
                Return p3d
            End If
        Catch ex As GrxCAD.Runtime.Exception

        End Try
    End Function

    Public Function ConvertDoubleToPoint2D(ByVal Pt() As Double) As Point2d
        Try
            ' Only the first two values are read, so a 3D array loses its Z; an array shorter than
            ' 2 raises IndexOutOfRangeException.
            Dim p2d As New Point2d(Pt(0), Pt(1))
            Return p2d

        Catch ex As GrxCAD.Runtime.Exception

        End Try
    End Function
    Public Function ConvertPoint2DToPoint3D(ByVal Pt As Point2d) As Point3d
        Try
            Dim p3d As New Point3d(Pt(0), Pt(1), 0)
            Return p3d

        Catch ex As GrxCAD.Runtime.Exception

        End Try
    End Function
    Public Function ConvertPoint3DToPoint2D(ByVal Pt As Point3d) As Point2d
        Try
            Dim p2d As New Point2d(Pt(0), Pt(1))
            Return p2d

        Catch ex As GrxCAD.Runtime.Exception

        End Try
    End Function
    Public Function ConvertPoint3DToPointDouble(ByVal Pt As Point3d) As Double()
        Try
            Dim p3d(2) As Double
            p3d(0) = Pt(0)
            p3d(1) = Pt(1)
            p3d(2) = Pt(2)
            Return p3d

        Catch ex As GrxCAD.Runtime.Exception

        End Try
    End Function

    ''' <summary>
    ''' Treats pt as UCS coordinates and returns it in WCS. With the UCS origin at (10,0,0) and the
    ''' axes unrotated, (1,2,0) becomes (11,2,0).
    ''' </summary>
    Public Function TranslatePoint3DToWCS(ByVal pt As Point3d) As Point3d
        Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim mat As Matrix3d = New Matrix3d()
        Dim cs As CoordinateSystem3d = ACDoc.Editor.CurrentUserCoordinateSystem.CoordinateSystem3d


        ' Aligning the WCS axes onto the UCS axes gives the UCS-to-WCS transform, the same matrix
        ' as CurrentUserCoordinateSystem.
        mat = Matrix3d.AlignCoordinateSystem( _
            Point3d.Origin, Vector3d.XAxis, _
            Vector3d.YAxis, Vector3d.ZAxis, _
            cs.Origin, cs.Xaxis, cs.Yaxis, _
            cs.Zaxis)
        Dim p3d As Point3d = pt.TransformBy(mat)
        Return p3d
    End Function

    ''' <summary>
    ''' Inverse of TranslatePoint3DToWCS: with the UCS origin at (10,0,0), (11,2,0) becomes (1,2,0).
    ''' </summary>
    Public Function TranslatePoint3DToUCS(ByVal pt As Point3d) As Point3d
        Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim p3d As Point3d

        p3d = pt.TransformBy(ACDoc.Editor.CurrentUserCoordinateSystem.Inverse)
        Return p3d

    End Function

    Public Function TranslatePoint3DToMX(ByVal pt As Point3d, ByVal mx As Matrix3d) As Point3d

        Dim p3d As Point3d = pt.TransformBy(mx)

        Return p3d

    End Function

    ''' <summary>
    ''' Applies the UCS-to-WCS matrix to the entity itself, so geometry built from UCS numbers as if
    ''' they were WCS ends up at its UCS position.
    ''' </summary>
    Public Sub TranslateEntityToUCS(ByVal ent As Entity)

        Try
            Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
            Using tr As Transaction = ACDoc.Database.TransactionManager.StartTransaction()

                Using lock As DocumentLock = ACDoc.LockDocument()

                    Dim AutoEnt As Entity = tr.GetObject(ent.Id, OpenMode.ForWrite)

                    AutoEnt.TransformBy(ACDoc.Editor.CurrentUserCoordinateSystem)
                    tr.Commit()
                End Using
            End Using

        Catch ex As GrxCAD.Runtime.Exception

        End Try
    End Sub
    ''' <summary>Ermittelt für gegebene Objekt-ID die Blockreferenz</summary>
    ''' <param name="Id">Objekt-ID des Blocks; Eigenschaft oder Rückgabewert einer Funktion </param>
    ''' <returns>Gibt bei Erfolg Typ DatenbankServices.Blockreferenz zurück</returns>
    ''' <remarks>Mandatory: MBS.Common.AcDoc Abhängigkeiten: keine</remarks>
    Public Function GetBlockRefFromID(ByVal Id As ObjectId) As BlockReference
        ' Get the current document and database
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        If acDoc Is Nothing Then Return Nothing
        Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
            ' Open the block reference for read
            Dim acBlkRefID As BlockReference
            ' An id of any other object type makes this implicit cast throw InvalidCastException.
            acBlkRefID = acTrans.GetObject(Id, OpenMode.ForRead)

            Return acBlkRefID
        End Using
    End Function


    ''' <summary>Ermittelt den Namen für gegebene Objekt-ID des Blocks</summary>
    ''' <param name="Id">Objekt-ID des Blocks; Eigenschaft oder Rückgabewert einer Funktion </param>
    ''' <returns>Gibt bei Erfolg Typ String zurück</returns>
    ''' <remarks>Mandatory: MBS.Common.AcDoc Abhängigkeiten: keine</remarks>
    Public Function GetBlockNameFromID(ByVal Id As ObjectId) As String
        ' Get the current document and database
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        If acDoc Is Nothing Then Return Nothing
        Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
            ' Open the block reference for read
            Dim acBlkRefID As BlockReference
            acBlkRefID = acTrans.GetObject(Id, OpenMode.ForRead)

            Return acBlkRefID.Name
        End Using
    End Function

    ''' <summary>Ermittelt Punkt durch interaktive Angabe im aktuellen KO-System</summary>
    ''' <param name="Prompt">Abfrage in Befehlszeile </param>
    ''' <returns>Gibt bei Erfolg Typ Geometrie.Point3d zurück</returns>
    ''' <remarks>Mandatory: MBS.Common.AcDoc Abhängigkeiten: keine
    ''' <para>Siehe auch</para> <seealso cref="GetCornerUcs "/> 
    ''' <seealso cref="GetCornerUser"/></remarks>
    ''' 
    Public Function GetPointUser(ByVal Prompt As String, Optional ByVal PStart As Point3d = Nothing, Optional ByRef Picked As Boolean = False) As Point3d

        Picked = False
        Try
            Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
            If ACDoc Is Nothing Then Return Nothing
            Dim PtRes As PromptPointOptions = New PromptPointOptions("")

            PtRes.Message = Prompt
            PtRes.AllowNone = True
            ' Point3d = Nothing compares with (0,0,0), so a base point at the origin is treated as
            ' no base point.
            If Not PStart = Nothing Then
                PtRes.BasePoint = PStart
                PtRes.UseBasePoint = True
            End If

            Dim AcEd As Editor = ACDoc.Editor
            Dim AcPtRes As PromptPointResult = AcEd.GetPoint(PtRes)

            ' AllowNone lets the user press Enter. That status is not OK, so, like Escape, it
            ' falls through to the end and the default point (0,0,0) is returned; Picked tells
            ' that apart from a pick at the origin.
            Picked = (AcPtRes.Status = PromptStatus.OK)
            If AcPtRes.Status = PromptStatus.OK Then
                Dim AcPt3d As Point3d = AcPtRes.Value
                Return AcPt3d
            End If
        Catch ex As GrxCAD.Runtime.Exception

        End Try
    End Function

    ''' <summary>Ermittelt Punkt durch interaktive Angabe zweier Punkte im aktuellen KO-System</summary>
    ''' <param name="Prompt">Abfrage in Befehlszeile </param>
    ''' <param name="PStart">Basispunkt</param>
    ''' <returns>Gibt bei Erfolg Typ Geometrie.Point3d zurück</returns>
    ''' <remarks>Mandatory: MBS.Common.AcDoc Abhängigkeiten: keine
    ''' <para>Siehe auch</para> <seealso cref="GetPointUser"/> <seealso cref="GetCornerUCS"/> </remarks>
    ''' 

    Public Function GetCornerUser(ByVal Prompt As String, ByVal PStart As Point3d) As Point3d
        Try
            Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
            If ACDoc Is Nothing Then Return Nothing
            Dim PtRes As PromptPointResult = ACDoc.Editor.GetCorner(Prompt, PStart)
            ' Any status but OK, including Escape, falls through and returns (0,0,0).
            If PtRes.Status = PromptStatus.OK Then
                Dim AcPt3d As Point3d = PtRes.Value
                Return AcPt3d
            End If
        Catch ex As GrxCAD.Runtime.Exception

        End Try
    End Function

    ''' <summary>Ermittelt Punkt durch interaktive Angabe im aktuellen KO-System</summary>
    ''' <param name="Prompt">Abfrage in Befehlszeile </param>
    ''' <param name="PStart">Basispunkt</param>
    ''' <returns>Gibt bei Erfolg Typ Geometrie.Point3d zurück</returns>
    ''' <remarks>Mandatory: MBS.Common.AcDoc Abhängigkeiten: keine
    ''' <para>Siehe auch</para> <seealso cref=" GetPointUser"/> <seealso cref="GetCornerUser"/></remarks>
    ''' 
    Public Function GetCornerUCS(ByVal Prompt As String, ByVal PStart As Point3d, Optional ByRef Picked As Boolean = False) As Point3d
        ' Lets the user drag a 2 × 2 helper block, inserted at PStart and turned to the UCS, with
        ' StretchBlock. The block is then deleted and the chosen point is returned in UCS
        ' coordinates.
        Dim OrthoM As Integer = 0


        Dim pt As Point3d
        Try
            OrthoM = Application.GetSystemVariable("ORTHOMODE")
            ' ORTHOMODE is read before it is cleared so Finally can put the user's setting back,
            ' whether the drag succeeds or throws.
            SetVariable("ORTHOMODE", "0")
            Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
            ACDoc.Editor.WriteMessage(Prompt)
            Dim Diagonal As Boolean = False
            Dim y As Integer = PStart.Y
            Dim x As Integer = PStart.X
            Dim pm As New Point3d(2, 2, 0)
            Dim p0 As New Point3d(0, 0, 0)
            Dim BlkName As String = "RtAutoMansfen"
            Dim Layer As String = "0"

            Dim Pout3d As Point3d = New Point3d(0, 0, 0)
            ' The helper block is built only once per drawing. An empty definition with base
            ' (0,0,0) is created first; then a rectangle from (0,0) to (2,2) on layer 0 is drawn
            ' in the current space and moved into the block by AddObjectsToBlock.
            If Not IsBlockExist(BlkName) Then
                Dim pt3 As New Point3d(0, 0, 0)
                CreateBlock(pt3, BlkName)

                Dim Pl As Polyline

                Pl = DrawRectangle(p0, pm, Layer)
                SetLayer(Pl, Layer)

                Dim ents As New DBObjectCollection
                ents.Add(Pl)
                AddObjectsToBlock(BlkName, ents)
            End If

            Dim Ang As Double

            Dim UcsMx As Matrix3d = ACDoc.Editor.CurrentUserCoordinateSystem()
            Dim Cs As CoordinateSystem3d = UcsMx.CoordinateSystem3d
            ' GetAngleTo is unsigned, so the sign is taken from the Y component of the UCS X axis.
            ' A UCS turned 30° clockwise has X axis (0.866, -0.5) and gives -0.5236 rad, which
            ' turns the helper block with the UCS.
            Ang = Cs.Xaxis.GetAngleTo(Vector3d.XAxis)
            If Cs.Xaxis(1) < 0 Then Ang *= -1

            ' InsertBlock works in WCS while PStart is given in UCS.
            Dim Pin3d As Point3d = TranslatePoint3DToWCS(PStart)


            Dim Blk As BlockReference = InsertBlock(BlkName, Pin3d, Layer, 1, Ang)


            ' StretchBlock returns TmpPoint, which it resets before the stretch; the result is
            ' converted back to UCS below.
            Pout3d = StretchBlock(Blk, Nothing, Picked)
            Delete(Blk)

            Dim Pout As Point3d = TranslatePoint3DToUCS(Pout3d)
            Return Pout

        Catch ex As GrxCAD.Runtime.Exception
            ' pt was never assigned, so a GrxCAD exception returns (0,0,0).
            Return pt
        Finally
            SetVariable("ORTHOMODE", OrthoM)
        End Try
    End Function

    ''' <summary>Ermittelt die Objektgrösse eines Blocks</summary>
    ''' <param name="BlkName">Name des Blocks </param>
    ''' <param name="BlkHandle">Handle des Blocks</param>
    ''' <returns> Array mit Breite und Höhe</returns>
    ''' 
    Public Function GetBlockExtents(ByVal BlkName As String, ByVal BlkHandle As String) As Double()
        ' ObjSize is {width, height} of the reference's bounding box, so bounds (10,5) to (40,25)
        ' give {30, 20}. It stays {0, 0} with no document or when BlkName is not in the block
        ' table.
        Dim ObjSize(1) As Double
        Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
        If ACDoc Is Nothing Then Return ObjSize
        Dim db As Database = ACDoc.Database

        ' Start the transaction
        Using tr As Transaction = db.TransactionManager.StartTransaction()

            ' Open the block table
            Dim bt As BlockTable
            bt = tr.GetObject(db.BlockTableId,
                              OpenMode.ForRead)

            ' BlkName is only checked for existence; the handle alone picks which reference is
            ' measured.
            If bt.Has(BlkName) Then
                Dim handleValue As New Handle(Convert.ToInt64(BlkHandle, 16))
                Dim objId As ObjectId = _
                        db.GetObjectId(False, handleValue, 0)

                Dim BlkRef As BlockReference = tr.GetObject(objId, OpenMode.ForRead)
                Dim ext As Extents3d = BlkRef.Bounds
                Dim minpt As Point3d = ext.MinPoint
                Dim maxpt As Point3d = ext.MaxPoint
                Dim sx As Double = maxpt.X - minpt.X
                Dim sy As Double = maxpt.Y - minpt.Y
                ObjSize(0) = sx
                ObjSize(1) = sy
            End If
            tr.Dispose()
        End Using
        Return ObjSize

    End Function


    Public Function GetCurrentDrawingFullname() As String


        Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
        If ACDoc Is Nothing Then Return ""
        Dim HostApplication As HostApplicationServices = HostApplicationServices.Current
        ' For a drawing opened from disk, Document.Name carries the full path.
        Dim myString As String = ACDoc.Name
        Return myString

    End Function
#Region " Working with Layouts..."

    ''' <summary>Gibt das aktuelle Layout zurück.</summary>
    ''' <returns>Das aktuelle Layout als DatenbankService.Layout.Objekt</returns>
    ''' <remarks>Mandatory: GstarCAD_Dll_Interface.Common.AcDoc</remarks>
    Public Function GetCurrentLayout() As Layout

        Try
            ' Get the current document and database
            Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
            If ACDoc Is Nothing Then Return Nothing
            Dim db As Database = ACDoc.Database

            ' Get a reference to the Layout Manager
            Dim LayoutMngr As LayoutManager
            LayoutMngr = LayoutManager.Current()

            Using Tr As Transaction = db.TransactionManager.StartTransaction()

                ' Get the current layout
                Dim curLayout As Layout = Nothing
                Dim curLayoutName As String
                ' LayoutManager gives only the layout name; GetLayoutId turns it into the id of
                ' the Layout object.
                curLayoutName = LayoutMngr.CurrentLayout
                Dim curLayoutId As ObjectId = LayoutMngr.GetLayoutId(curLayoutName)
                curLayout = Tr.GetObject(curLayoutId, OpenMode.ForRead)
                Return curLayout
            End Using
        Catch ex As GrxCAD.Runtime.Exception

            Return Nothing
        End Try

    End Function

#End Region
    Public Function GetEntity(ByVal msg As String) As ObjectId

        Try
            ' Get the current document and database
            Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
            If ACDoc Is Nothing Then Return Nothing
            Dim ACCurDb As Database = ACDoc.Database

            ' Start a transaction
            Dim ed As Editor = ACDoc.Editor
            Dim entId As ObjectId = New ObjectId()

            Using acTrans As Transaction = ACCurDb.TransactionManager.StartTransaction()
                Dim opt As PromptEntityOptions = New PromptEntityOptions(msg)
                opt.SetRejectMessage(txWrongObject)
                ' With exact set to False, subclasses of Entity are accepted too, so any drawing
                ' object can be picked.
                opt.AddAllowedClass(GetType(Entity), False)
                Dim res As PromptEntityResult = ed.GetEntity(opt)

                If res.Status = PromptStatus.OK Then
                    entId = res.ObjectId
                End If
            End Using
            ' entId stays ObjectId.Null when the user cancels or picks nothing.
            Return entId
        Catch ex As System.Exception

        End Try
    End Function

    ''' <summary>Ermittelt den Blocknamen eines Entity</summary>
    ''' <param name="ent">Eigenschaft oder Rückgabewert einer Funktion </param>
    ''' <returns>Gibt bei Erfolg Zeichenfolge zurück</returns>
    ''' 
    Public Function GetBlockNameEntity(ByVal ent As Entity) As String

        Try
            Dim BlkName As String = ""
            ' Get the current document and database
            Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
            If ACDoc Is Nothing Then Return Nothing
            Dim ACCurDb As Database = ACDoc.Database
            Dim ed As Editor = ACDoc.Editor
            Dim CheckBlockRef As RXClass = RXObject.GetClass(GetType(BlockReference))

            Dim entId As ObjectId = ent.Id
            ' ObjectClass must equal BlockReference exactly, so classes derived from it fail this
            ' test and get the message box.
            If entId.ObjectClass = CheckBlockRef Then
                'Yes, process the blockreference
                Dim bref As BlockReference = CType(ent, BlockReference)
                BlkName = bref.Name
            Else
                ' SystemModal keeps the box above the CAD window until it is answered; the
                ' function then returns an empty string.
                MsgBox(txNotBlock, MsgBoxStyle.SystemModal)
            End If

            Return BlkName


        Catch ex As GrxCAD.Runtime.Exception
            Return ""
        End Try
    End Function

    ''' <summary> Gibt das letzte Objekt zurück.</summary>
    ''' <returns> Typ Datenbank.Services.Entity.</returns>
    ''' 
    Public Function GetLastObject() As Entity

        Try
            Dim key As String = ""
            ' Get the current document and database
            Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
            If ACDoc Is Nothing Then Return Nothing
            Dim ent As Entity = Nothing
            Dim ACCurDb As Database = ACDoc.Database

            Dim ed As Editor = ACDoc.Editor
            Dim entId As ObjectId


            ' SelectLast gives the most recently created visible object in the drawing; only its
            ' first id is used.
            Dim SelRes As PromptSelectionResult = ed.SelectLast
            If SelRes.Status = PromptStatus.OK Then

                Dim SelSet As SelectionSet = SelRes.Value
                entId = SelSet(0).ObjectId
                ' Start a transaction
                Using acTrans As Transaction = ACCurDb.TransactionManager.StartTransaction()
                    ent = acTrans.GetObject(entId, OpenMode.ForRead)
                End Using
                Return ent
            Else
                Return Nothing
            End If
        Catch ex As GrxCAD.Runtime.Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>Weist Entity neuen Layer  zu</summary>
    ''' <param name="ent">Entity</param>
    ''' <param name="Layername">Name des Layers</param>
    ''' <remarks></remarks>
    Public Sub SetLayer(ByVal ent As Entity, ByVal Layername As String)
        Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
        If ACDoc Is Nothing Then Exit Sub
        Dim db As Database = ACDoc.Database
        ' Start the transaction
        Dim AutoEnt As Entity
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            ' Lock the document if we're in Acad
            Using lock As DocumentLock = ACDoc.LockDocument()
                ' Commit runs only for a live, non-erased entity; otherwise the transaction is
                ' disposed and nothing changes.
                If Not ent Is Nothing Then
                    If Not ent.IsErased Then
                        AutoEnt = tr.GetObject(ent.Id, OpenMode.ForWrite)
                        If CheckLayer(Layername) Then AutoEnt.Layer = Layername
                        ' Commit the transaction
                        tr.Commit()
                    End If
                End If
            End Using
        End Using
    End Sub

    ''' <summary>Setzt ein Zeichnungslayout aktiv. Das Layout muss bereits vorhanden sein und
    ''' kann nicht atomatisch neu erstellt werden.</summary>
    ''' <param name="Layoutname">Name des Layouts
    ''' </param>
    ''' <returns>true, wenn erfolgreich, false, wenn Fehler oder das angegebene Layout nicht existiert.</returns>
    ''' 
    Public Function SetActiveLayout(ByVal Layoutname As String) As Boolean
        Try
            ' Get the current document and database
            Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
            If ACDoc Is Nothing Then Return False
            Dim db As Database = ACDoc.Database
            Using Tr As Transaction = db.TransactionManager.StartTransaction
                ' Switching layouts changes the database, so the document is locked around it.
                Using Lock As DocumentLock = ACDoc.LockDocument

                    Dim LayoutMngr As LayoutManager = LayoutManager.Current

                    LayoutMngr.CurrentLayout = Layoutname

                End Using
                Tr.Commit()
            End Using
            Return True
        Catch ex As GrxCAD.Runtime.Exception

            Return False
        End Try
    End Function
    ''' <summary>Setzt eine Systemvariable</summary>
    ''' <param name="VarName">Name der Systemvariable</param>
    ''' <param name="Val">Wert der Systemvariable</param>
    ''' 
    Public Function SetVariable(ByVal VarName As String, ByVal Val As String) As Boolean
        Try
            Dim ivb As Integer
            Dim dvb As Double
            ' Get the current document and database
            Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
            If ACDoc Is Nothing Then Return False
            Dim db As Database = ACDoc.Database
            Using Tr As Transaction = db.TransactionManager.StartTransaction
                Using Lock As DocumentLock = ACDoc.LockDocument
                    If IsNumeric(Val) Then
                        If InStr(Val, ".") Then
                            dvb = Convert.ToDouble(Val, System.Globalization.CultureInfo.InvariantCulture)
                            Application.SetSystemVariable(VarName, dvb)
                        Else
                            ivb = Convert.ToInt32(Val)
                            Application.SetSystemVariable(VarName, ivb)
                        End If
                    Else
                        Application.SetSystemVariable(VarName, Val)
                    End If
                End Using
                Tr.Commit()

            End Using
            Return True
        Catch ex As GrxCAD.Runtime.Exception
            Return False
        End Try
    End Function

    ''' <summary>Gibt für eine angegebene View-ID die View zurück (z. B. zur Veränderung)</summary>
    ''' <param name="ViewId">ID der aufzurufenden Ansicht. Eigenschaft oder Funktionswert einer anderen Funktion.</param>
    ''' <returns>Ansicht als DatenbankService.ViewTableRecord.Objekt.</returns>
    ''' <remarks>Mandatory: MBS.Common.AcDoc </remarks>
    ''' 
    Public Function GetViewTableRecord(ByVal ViewId As ObjectId) As ViewTableRecord

        Try
            ' Get the current document and database
            Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
            If ACDoc Is Nothing Then Return Nothing
            Dim db As Database = ACDoc.Database
            Using acTrans As Transaction = db.TransactionManager.StartTransaction()
                ' Reference the Named Views (View) table
                Dim ViewTbl As ViewTable
                ViewTbl = acTrans.GetObject(db.ViewTableId, OpenMode.ForRead)
                Dim curview As ViewTableRecord
                curview = acTrans.GetObject(ViewId, OpenMode.ForWrite)
                Return curview

            End Using
        Catch ex As GrxCAD.Runtime.Exception

            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Replaces any view and UCS named Name with a view centred on cp, twisted to the current UCS
    ''' and tied to a UCS record copied from it. Returns the new view's id, or Nothing.
    ''' </summary>
    Public Function CreateView(ByVal cp As Point3d, ByVal vpHeight As Double, ByVal vpWidth As Double, ByVal Name As String) As ObjectId


        Dim pCenter As Point2d
        Try
            ' Get the current document and database
            Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
            If ACDoc Is Nothing Then Return Nothing
            Dim db As Database = ACDoc.Database
            ' The centre is worked out from cp in WCS; the DCS centre and the twist are derived
            ' from it below.
            Dim pt As Point3d = TranslatePoint3DToWCS(cp)
            Dim p2d As Point2d = ConvertPoint3DToPoint2D(pt)
            pCenter = ConvertPoint3DToPoint2D(cp)

            Using acTrans As Transaction = db.TransactionManager.StartTransaction()
                Using lock As DocumentLock = ACDoc.LockDocument()

                    Dim vt As ViewTable = acTrans.GetObject(db.ViewTableId, OpenMode.ForRead)
                    ' A view of the same name is erased first, in its own transaction, which is
                    ' committed only when such a view existed.
                    If vt.Has(Name) = True Then
                        Dim vid As ObjectId = vt(Name)
                        Dim viewTableRec As ViewTableRecord _
                            = acTrans.GetObject(vid, OpenMode.ForWrite)
                        viewTableRec.Erase()
                        acTrans.Commit()
                    End If

                End Using
            End Using
            'Create the view
            Using acTrans As Transaction = db.TransactionManager.StartTransaction()
                Using lock As DocumentLock = ACDoc.LockDocument()
                    'Open the Ucs table
                    Dim ustb As UcsTable = acTrans.GetObject( _
                                            db.UcsTableId, _
                                            OpenMode.ForWrite)
                    ' A UCS record with the view's name is replaced by one copied from the current
                    ' UCS; SetUcs below ties the new view to it.
                    If ustb.Has(Name) Then

                        Dim ucsTrd As UcsTableRecord = acTrans.GetObject(
                            ustb(Name),
                            OpenMode.ForWrite)

                        ucsTrd.Erase()

                    End If
                    Dim ucsTblRec As New UcsTableRecord()

                    ucsTblRec.Name = Name
                    ucsTblRec.Origin = _
                            ACDoc.Editor.CurrentUserCoordinateSystem.CoordinateSystem3d. _
                            Origin
                    ucsTblRec.XAxis = _
                            ACDoc.Editor.CurrentUserCoordinateSystem.CoordinateSystem3d. _
                            Xaxis
                    ucsTblRec.YAxis = _
                            ACDoc.Editor.CurrentUserCoordinateSystem.CoordinateSystem3d. _
                            Yaxis
                    Dim vwDirection As Vector3d = _
                            ACDoc.Editor. _
                            CurrentUserCoordinateSystem.CoordinateSystem3d. _
                            Zaxis

                    ustb.Add(ucsTblRec)
                    acTrans.AddNewlyCreatedDBObject(ucsTblRec, True)

                    'Get the view table and add a new standard view to it
                    Dim vtab As ViewTable = _
                            acTrans.GetObject(db.ViewTableId, OpenMode.ForRead)

                    ' When a view of this name is still found, nothing is added and Nothing is
                    ' returned. The transaction is then disposed without Commit, so the UCS record
                    ' added above is discarded as well.
                    If Not vtab.Has(Name) Then

                        vtab.UpgradeOpen()

                        Dim acView As ViewTableRecord = _
                                ACDoc.Editor.GetCurrentView()


                        Dim vstdrd As New ViewTableRecord()

                        vstdrd.Name = Name
                        ' GetAngleTo is unsigned, from 0 to π. The sign comes from the Y component
                        ' of the UCS X axis, so a UCS turned 30° counterclockwise gives a view
                        ' twist of -0.5236.
                        Dim angle As Double = ucsTblRec.XAxis.GetAngleTo(Vector3d.XAxis)
                        If ucsTblRec.XAxis(1) > 0 Then
                            angle *= -1
                        End If

                        ' wzll and alfa are the polar radius and angle of pt. Both branches rotate
                        ' pt about the WCS origin by angle; the x < 0 branch mirrors because Asin
                        ' only yields angles between -90° and 90°. For example, pt (10,0) with the
                        ' UCS turned 90° counterclockwise gives angle -π/2 and a centre of
                        ' (0,-10).
                        Dim wzll As Double = System.Math.Sqrt((pt(0) ^ 2) + (pt(1) ^ 2))
                        Dim alfa As Double = Math.Asin(pt(1) / wzll)
                        Dim h As Double = 0
                        Dim v As Double = 0

                        If pt(0) < 0 Then
                            Dim teta As Double = alfa - angle
                            h = wzll * Math.Cos(teta) * -1
                            v = wzll * Math.Sin(teta)
                        Else
                            Dim teta As Double = alfa + angle
                            h = wzll * Math.Cos(teta)
                            v = wzll * Math.Sin(teta)
                        End If
                        Dim p2dnew As New Point2d(h, v)

                        vstdrd.ViewTwist = angle
                        vstdrd.CenterPoint = p2dnew
                        vstdrd.Height = vpHeight
                        vstdrd.Width = vpWidth
                        vstdrd.SetUcs(ucsTblRec.Id)
                        vtab.Add(vstdrd)
                        acTrans.AddNewlyCreatedDBObject(vstdrd, True)
                        acTrans.Commit()
                        Dim vid As ObjectId = vtab(Name)
                        Return vid
                    End If
                    Return Nothing
                End Using
            End Using
        Catch ex As GrxCAD.Runtime.Exception

            Return Nothing
        End Try
    End Function
    Private Sub LoadCuix(ByVal cuiFile As String)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument

        Dim CMDECHO As Object = Application.GetSystemVariable("CMDECHO")
        Dim FILEDIA As Object = Application.GetSystemVariable("FILEDIA")

        ' FILEDIA 0 makes cuiload read the file name from the command line instead of opening a
        ' file dialog. CMDECHO 0 keeps the echo off the command line. Both old values are kept for
        ' the restore below.
        Application.SetSystemVariable("CMDECHO", 0)
        Application.SetSystemVariable("FILEDIA", 0)

        Try
            ' The path is wrapped in quotes so a file name containing spaces reaches cuiload as
            ' one argument.
            doc.SendStringToExecute("_.cuiload """ & cuiFile & """" + vbCr, False, False, False)
        Catch ex As System.Exception

        End Try
        ' These restores are queued with SendStringToExecute behind the cuiload string, so they
        ' run only after it. Setting the variables back directly here would take effect before the
        ' queued cuiload runs.
        doc.SendStringToExecute("(Setvar ""FILEDIA"" " + FILEDIA.ToString() + ")(princ) ", False, False, False)
        doc.SendStringToExecute("(Setvar ""CMDECHO"" " + CMDECHO.ToString() + ")(princ) ", False, False, False)

    End Sub

#Region " Set MLeader-Styles on/off "
    ''' <summary>Aktiviert oder Deaktiviert alle MLeader-Styles</summary>
    ''' <remarks>MLeader-Layer wird auf Off oder On geschaltet</remarks>
    Public Sub MLeaderOnOff(ByVal Lon As Boolean)
        ' Only layers named exactly like a multileader style are switched on or off. Styles
        ' without such a layer are skipped, and the styles themselves are not changed. DrawMLeader
        ' puts new leaders on such a layer.
        Try
            ' Get the current document and database
            Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
            If ACDoc Is Nothing Then Exit Sub
            Dim db As Database = ACDoc.Database

            Using tr As Transaction = db.TransactionManager.StartTransaction

                Dim MLDict As DBDictionary = tr.GetObject(db.MLeaderStyleDictionaryId, OpenMode.ForRead)
                For Each MLS As DBDictionaryEntry In MLDict
                    Dim entry As MLeaderStyle = tr.GetObject(MLS.Value, OpenMode.ForRead, False)
                    Dim entryname As String = entry.Name
                    Using lock As DocumentLock = ACDoc.LockDocument()
                        Dim Lt As LayerTable = tr.GetObject(db.LayerTableId, OpenMode.ForRead)
                        If Lt.Has(entryname) Then
                            Dim ltrec As LayerTableRecord = tr.GetObject(Lt.Item(entryname), OpenMode.ForWrite)
                            If Lon Then
                                ltrec.IsOff = False
                            Else
                                ltrec.IsOff = True
                            End If
                        End If
                    End Using

                Next
                tr.Commit()
            End Using

        Catch ex As GrxCAD.Runtime.Exception

        Finally

        End Try


    End Sub
#End Region

    Public Function IsLayoutExist(ByVal LayoutName As String) As Boolean
        Try
            ' Get the current document and database
            Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
            If ACDoc Is Nothing Then Return False
            Dim db As Database = ACDoc.Database

            Using tr As Transaction = db.TransactionManager.StartTransaction

                Dim LayoutDict As DBDictionary = tr.GetObject(db.LayoutDictionaryId, OpenMode.ForRead)
                For Each ParamEntry As DBDictionaryEntry In LayoutDict
                    Dim ParamName As String = ParamEntry.Key
                    ' Layout names are compared without regard to case.
                    If ParamName.ToLower = LayoutName.ToLower Then
                        Return True
                    End If
                Next
            End Using

        Catch ex As GrxCAD.Runtime.Exception
            Return False
        Finally

        End Try
        Return False
    End Function
    Public Function IsBlockExist(ByVal BlockName As String) As Boolean
        Try
            ' Get the current document and database
            Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
            If ACDoc Is Nothing Then Return False
            ' A ".dwg" ending is cut off so a file name can be passed; "Door.dwg" is looked up as
            ' "Door".
            If InStr(BlockName, ".dwg") > 0 Then BlockName = BlockName.Substring(0, BlockName.Length - 4)
            Dim db As Database = ACDoc.Database

            Using tr As Transaction = db.TransactionManager.StartTransaction
                ' Open the Block table for read
                Dim AcBlkTbl As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                If AcBlkTbl.Has(BlockName) Then
                    Return True
                Else
                    Return False
                End If
            End Using

        Catch ex As GrxCAD.Runtime.Exception
            Return False
        Finally

        End Try

    End Function


#Region "Vorlagen-Programme"
    'Description: Der Befehl fertigt ein Grundgerüst für die Erstellung eines dynamischen Blockes
    Public Sub MakeDynBlkX(ByVal lx As Double, ByVal ly As Double, ByVal BlkName2 As String)
        ' Opens BlkName2 in the block editor through sent commands. It adds a linear parameter
        ' "Abstand" along X from 0,0 to (lx, 0), a base point parameter at 0,0, and two stretch
        ' actions, one framing each half of the block.
        Dim osm As Integer = 0
        Try
            Dim osmCurrent As Integer

            SendEscape()
            ' OSMODE is cleared so the points typed into the commands are not snapped to nearby
            ' geometry. osm keeps the old value only when it was above 0, and Finally restores it
            ' only then.
            osmCurrent = Application.GetSystemVariable("OSMODE")
            If osmCurrent > 0 Then
                osm = osmCurrent
                SetVariable("OSMODE", "0")
            End If
            ' ToString uses the current culture, so under a German culture 2.5 becomes "2,5". The
            ' comma is replaced because the command line expects "2.5".
            Dim strLx As String = Replace(lx.ToString, ",", ".")
            Dim strLy1, strLy2, strLy3, strLy4 As String
            ' Frame and label points around the block. For lx = 100 and ly = 50 they are strLy1
            ' "-500 -100 0.0", strLy2 "50 100 0.0", strLy3 "600 -100 0.0" and strLy4 "0.0 -12.5
            ' 0.0". The frame strLy3–strLy2 spans x 50 to 600, the right half, and strLy1–strLy2
            ' spans x -500 to 50, the left half.
            strLy1 = Replace((ly * -10).ToString, ",", ".") & " " & Replace((ly * -2).ToString, ",", ".") & " 0.0"
            strLy2 = Replace((lx / 2).ToString, ",", ".") & " " & Replace((ly * 2), ",", ".") & " 0.0"
            strLy3 = Replace((ly * 10 + lx).ToString, ",", ".") & " " & Replace((ly * -2), ",", ".") & " 0.0"
            strLy4 = "0.0 " & Replace((lx / 8 * -1).ToString, ",", ".") & " 0.0"

            Dim MakeDynBlkPl As String = "_-bedit " & BlkName2 'Erstellung des Dynamischen Blockes
            ' The linear parameter runs from 0,0 to (lx, 0) with its label at strLy4 below the
            ' block and 2 grips. The vbCr ends the typed label name before the points follow.
            Dim MakeDynBlkPm1 As String = "_bparameter" & _
                                    " _linear" & _
                                    " _l" & _
                                    " Abstand" & vbCr & "0,0" & _
                                    " (list " & strLx & " 0.0)" & _
                                    " (list " & strLy4 & ")" & _
                                    " 2"

            Dim MakeDynBlkPy1 As String = "_bactiontool" & _
                                    " _stretch" & _
                                    " (list " & strLy4 & ")" & _
                                    " (list " & strLx & " 0.0)" & _
                                    " (list " & strLy3 & ")" & _
                                    " (list " & strLy2 & ")" & _
                                    " _c" & _
                                    " (list " & strLy3 & ")" & _
                                    " (list " & strLy2 & ")" & _
                                    "  (list " & strLx & " 0.0)"  'Automatisches Rechteck 

            Dim MakeDynBlkP3 As String = "_bparameter" & _
                                    " _base" & _
                                    " 0,0"

            Dim MakeDynBlkPy2 As String = "_bactiontool" & _
                                    " _stretch" & _
                                    " (list " & strLy4 & ")" & _
                                    " 0,0" & _
                                    " (list " & strLy1 & ")" & _
                                    " (list " & strLy2 & ")" & _
                                    " _c" & _
                                    " (list " & strLy1 & ")" & _
                                    " (list " & strLy2 & ") "   'Automatischer Skalierungspreiz

            ' The parameter is created before the stretch actions attached to it, and _bsave comes
            ' before _bclose so the changes are saved before the editor closes.
            SendCommand(MakeDynBlkPl & vbCr) 'Erstellung des Dynamischen Blockes
            SendCommand(MakeDynBlkPm1 & vbCr)
            SendCommand(MakeDynBlkPy1 & vbCr)
            SendCommand(MakeDynBlkP3 & vbCr)
            SendCommand(MakeDynBlkPy2 & vbCr)
            SendCommand("_bsave" & vbCr)
            SendCommand("_bclose" & vbCr)

        Catch ex As GrxCAD.Runtime.Exception

        Finally
            If osm > 0 Then
                SendCommand("(setvar ""OSMODE"" " & osm.ToString & ")(princ)" & vbCr)
            End If
        End Try
    End Sub

    'Description: Der Befehl fertigt ein Grundgerüst für die Erstellung eines dynamischen Blockes
    Public Sub MakeDynBlkXY(ByVal lx As Double, ByVal ly As Double, ByVal BlkName2 As String)
        SendEscape()
        ' Like MakeDynBlkX, but with a width parameter "Breite" along X, a height parameter
        ' "Hoehe" along Y at x = lx, a pair of stretch actions for each, and a point parameter
        ' with a move action at the block centre. OSMODE is not changed here.
        Dim strLx As String = Replace(lx.ToString, ",", ".")
        Dim strLy As String = Replace(ly.ToString, ",", ".")
        Dim strLy1, strLy2, strLy3, strLy4, strLy5, strLy6, strLy7, strLy8, strLy9 As String
        strLy1 = Replace((ly * -10).ToString, ",", ".") & " " & Replace((ly * -2).ToString, ",", ".") & " 0.0"
        strLy2 = Replace((lx / 2).ToString, ",", ".") & " " & Replace((ly * 2), ",", ".") & " 0.0"
        strLy3 = Replace((ly * 10 + lx).ToString, ",", ".") & " " & Replace((ly * -2), ",", ".") & " 0.0"
        ' For lx = 100 and ly = 50: strLy4 "0.0 -10 0.0", strLy5 "120 0.0 0.0", strLy6 "600 25
        ' 0.0", strLy7 "-500 100 0.0", strLy8 "50 25 0.0", strLy9 "150 125 0.0". The frame
        ' strLy6–strLy7 spans y 25 to 100, the upper part, and strLy1–strLy6 spans y -100 to 25.
        strLy4 = "0.0 " & Replace((ly / 5 * -1).ToString, ",", ".") & " 0.0"
        strLy5 = Replace((lx / 5 + lx).ToString, ",", ".") & " 0.0 0.0"
        strLy6 = Replace((ly * 10 + lx).ToString, ",", ".") & " " & Replace((ly / 2), ",", ".") & " 0.0"
        strLy7 = Replace((ly * -10).ToString, ",", ".") & " " & Replace((ly * 2).ToString, ",", ".") & " 0.0"
        strLy8 = Replace((lx / 2).ToString, ",", ".") & " " & Replace((ly / 2).ToString, ",", ".") & " 0.0"
        strLy9 = Replace((lx / 2 + 100).ToString, ",", ".") & " " & Replace((ly / 2 + 100).ToString, ",", ".") & " 0.0"
        Dim MakeDynBlkPl As String = "_-bedit " & BlkName2
        Dim MakeDynBlkP3 As String = "_bparameter _base 0,0"
        Dim MakeDynBlkPm1 As String = "_bparameter" & _
                                      " _linear" & _
                                      " _l" & _
                                      " Breite" & vbCr & "0,0" & _
                                      " (list " & strLx & " 0.0)" & _
                                      " (list " & strLy4 & ")" & _
                                      " 2"
        Dim MakeDynBlkPm2 As String = "_bactiontool" & _
                                      " _stretch" & _
                                      " (list " & strLy4 & ")" & _
                                      " (list " & strLx & " 0.0)" & _
                                      " (list " & strLy3 & ")" & _
                                      " (list " & strLy2 & ")" & _
                                      " _c" & _
                                      " (list " & strLy3 & ")" & _
                                      " (list " & strLy2 & ")" & _
                                      "  (list " & strLx & " 0.0)"
        Dim MakeDynBlkPm3 As String = "_bactiontool" & _
                                      " _stretch" & _
                                      " (list " & strLy4 & ")" & _
                                      " 0,0" & _
                                      " (list " & strLy1 & ")" & _
                                      " (list " & strLy2 & ")" & _
                                      " _c" & _
                                      " (list " & strLy1 & ")" & _
                                      " (list " & strLy2 & ") "  'Automatischer Dehnpunkt
        Dim MakeDynBlkPm4 As String = "_bparameter _linear _l Hoehe" & vbCr & "(list " & strLx & " 0.0)" & _
                                      " (list " & strLx & " " & strLy & ") (list " & strLy5 & ") 2"
        Dim MakeDynBlkPm5 As String = "_bactiontool _stretch (list " & strLy5 & ") (list 0.0 " & strLy & ")" & _
                                      " (list " & strLy6 & ") (list " & strLy7 & ") _c (list " & strLy6 & ")" & _
                                      " (list " & strLy7 & ")  (list 0.0 " & strLx & ")"
        Dim MakeDynBlkPm6 As String = "_bactiontool _stretch (list " & strLy5 & ") 0,0 (list " & strLy1 & ")" & _
                                      " (list " & strLy6 & ") _c (list " & strLy1 & ") (list " & strLy6 & ") "
        ' The point parameter sits at the block centre strLy8, with its label at strLy9, 100 units
        ' up and to the right.
        Dim MakeDynBlkPm7 As String = "_bparameter _point (list " & strLy8 & ") (list " & strLy9 & ") 1"
        Dim MakeDynBlkPm8 As String = "_bactiontool _move (list " & strLy8 & ") _c (list " & strLy9 & ") (list " & strLy8 & ")" & vbCr
        ' Parameters are sent before the actions that refer to them, and the block is saved before
        ' the editor is closed.
        SendCommand(MakeDynBlkPl & vbCr)
        SendCommand(MakeDynBlkP3 & vbCr)
        SendCommand(MakeDynBlkPm7 & vbCr)
        SendCommand(MakeDynBlkPm8 & vbCr)
        SendCommand(MakeDynBlkPm1 & vbCr)
        SendCommand(MakeDynBlkPm4 & vbCr)
        SendCommand(MakeDynBlkPm2 & vbCr)
        SendCommand(MakeDynBlkPm5 & vbCr)
        SendCommand(MakeDynBlkPm3 & vbCr)
        SendCommand(MakeDynBlkPm6 & vbCr)
        SendCommand("_bsave" & vbCr)
        SendCommand("_bclose" & vbCr)

    End Sub

    Public Sub VPThawLayer(ByVal lname As String, ByVal Freeze As Boolean)

        ' Freezes or thaws layers in the current viewport only. The global layer state is not
        ' changed, and in Model nothing happens.
        Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
        If ACDoc Is Nothing Then Exit Sub
        Dim ed As Editor = ACDoc.Editor
        Dim acCurDb As Database = ACDoc.Database

        Try
            ' Start a transaction
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acLyrMgr As LayoutManager
                acLyrMgr = LayoutManager.Current
                Dim CurLayout As String = acLyrMgr.CurrentLayout.ToString
                If Not CurLayout = "Model" Then

                    ' Open the Layers table for read
                    Dim acLyrTbl As LayerTable
                    acLyrTbl = acTrans.GetObject(
                                        acCurDb.LayerTableId,
                                        OpenMode.ForRead, False)

                    Dim LayerId As ObjectId
                    Dim LayerIds As ObjectIdCollection = New ObjectIdCollection()
                    ' A trailing "*" means a case-insensitive prefix match: "Dim*" takes
                    ' "DIM-Text" and "dimension". "*" alone leaves an empty prefix and takes every
                    ' layer.
                    If lname.LastIndexOf("*") = lname.Length - 1 Then
                        Dim layer2 As String = lname.Substring(0, lname.Length - 1)
                        Dim ls As Integer = layer2.Length
                        For Each LayerId In acLyrTbl
                            Dim LayerTblRec As LayerTableRecord = acTrans.GetObject(LayerId, OpenMode.ForWrite)
                            Dim Layername As String = LayerTblRec.Name
                            If Layername.Length >= ls Then
                                Dim layer3 As String = Layername.Substring(0, ls)
                                If layer2.ToLower = layer3.ToLower Then
                                    LayerIds.Add(LayerId)
                                End If
                            End If
                        Next
                    Else

                        If acLyrTbl.Has(lname) Then
                            LayerId = acLyrTbl(lname)
                        Else
                            ' Exit Sub leaves the transaction without Commit, so nothing is
                            ' changed.
                            ed.WriteMessage("Layer: """ & lname & """ not available")
                            Exit Sub
                        End If
                        LayerIds.Add(LayerId)
                    End If

                    ' Get current Viewport ID
                    Dim vpId As ObjectId
                    ' A null id here means no viewport is active, and nothing is frozen or thawed.
                    vpId = ed.CurrentViewportObjectId

                    If vpId.IsNull Then
                        ed.WriteMessage("No Viewport current.")

                        Exit Sub
                    End If

                    ' Lock the document before altering the database
                    ' (in essence changing the current Viewport)
                    Using acDocLock As DocumentLock = ACDoc.LockDocument()
                        ' Open the current Viewport for write
                        Dim acVwpt As Viewport
                        acVwpt = acTrans.GetObject(vpId, OpenMode.ForWrite, False)
                        If Freeze Then
                            acVwpt.FreezeLayersInViewport(LayerIds.GetEnumerator())
                        Else
                            acVwpt.ThawLayersInViewport(LayerIds.GetEnumerator())
                        End If

                    End Using
                End If

                acTrans.Commit()

            End Using
        Catch ex As GrxCAD.Runtime.Exception

        Finally

        End Try
    End Sub
#End Region

#Region " Draw Objects "
    ''' <summary>Zeichnet eine Mehrfachführungslinie</summary>
    ''' <param name="P1">Wert einer Funktion oder Eigenschaft. Punkt der Führungslinie</param>
    ''' <param name="P2">Wert einer Funktion oder Eigenschaft. Position des Inhalts</param>
    ''' <param name="TextContent">Optional. Gibt an welche Textstring an der Endpunkt eingesetzt werden soll
    ''' <para>Standardwert: "".</para></param>
    ''' <param name="PosBlock">Optional. Gibt an das ein Block an der Endpunkt eingesetzt wird.</param>
    ''' <param name="Ang1">Optional. Gibt die Drehung des Blocks an der Endpunkt an</param>
    ''' <returns>bei Erfolg Typ Zeichnung.Mehrfachführungslinierung, sonst: null.</returns>

#Region "Draw MLeader"
    Public Function DrawMLeader(ByVal P1 As Object,
                                ByVal P2 As Object,
                                Optional ByVal TextContent As String = "",
                                Optional ByVal PosBlock As String = "",
                                Optional ByVal Ang1 As Double = 0) As MLeader

        Dim PntEnd() As Double = New Double(5) {}
        Dim PntMid() As Double = New Double(2) {}
        Dim PStart() As Double = New Double(2) {}
        Dim PtInd() As Double = New Double(2) {}

        Dim DimStyle As String
        Dim IsDimStyle As Boolean
        Dim ARet As MLeader = Nothing
        ' A layer named like the current multileader style, when CheckLayer accepts it, receives
        ' the new leader. This ties the leader to the layers that MLeaderOnOff switches.
        DimStyle = Application.GetSystemVariable("CMLEADERSTYLE")

        IsDimStyle = CheckLayer(DimStyle)

        ' P1 and P2 are read by index 0 to 2, so arrays of three doubles and Point3d values both
        ' work here.
        PStart(0) = P1(0)
        PStart(1) = P1(1)
        PStart(2) = P1(2)

        PtInd(0) = P2(0)
        PtInd(1) = P2(1)
        PtInd(2) = P2(2)

        PntMid(0) = 0
        PntMid(1) = 0
        PntMid(2) = 0

        Try
            ' Get the current document and database
            Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
            If ACDoc Is Nothing Then Return Nothing
            Dim ed As Editor = ACDoc.Editor
            Dim db As Database = ACDoc.Database

            ' Start a transaction
            Using lock As DocumentLock = ACDoc.LockDocument()
                Using acTrans As Transaction = db.TransactionManager.StartTransaction()

                    ' Open the Block table for read
                    Dim acBlkTbl As BlockTable
                    acBlkTbl = acTrans.GetObject(db.BlockTableId,
                                                 OpenMode.ForRead)
                    ' Open the Block table record Model space for write
                    Dim acBlkTblRec As BlockTableRecord
                    acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                                                    OpenMode.ForWrite)

                    'Actually draw Mleader here
                    ARet = New MLeader
                    Dim ALead As MText = New MText
                    ARet.SetDatabaseDefaults()
                    If IsDimStyle Then
                        ARet.Layer = DimStyle
                    End If
                    ' An empty PosBlock gives text content at P2. Otherwise the content is the
                    ' named block, and it is set only when that block is defined in the drawing.
                    If PosBlock = "" Then
                        ARet.ContentType = ContentType.MTextContent
                        ALead.SetDatabaseDefaults()
                        ALead.Contents = TextContent
                        ALead.Location = ConvertDoubleToPoint3D(PtInd)
                        ARet.MText = ALead
                    Else

                        If acBlkTbl.Has(PosBlock) Then
                            ARet.ContentType = ContentType.BlockContent
                            ARet.BlockContentId = acBlkTbl(PosBlock)
                            ARet.BlockPosition = ConvertDoubleToPoint3D(PtInd)
                            If Not Ang1 = 0 Then
                                ARet.BlockRotation = Ang1
                            End If
                        End If

                    End If

                    ' P1 is the arrow end of the single leader line; the content sits at P2.
                    ARet.AddLeaderLine(ConvertDoubleToPoint3D(PStart))

                    acBlkTblRec.AppendEntity(ARet)
                    acTrans.AddNewlyCreatedDBObject(ARet, True)


                    ' Save the new object to the database

                    acTrans.Commit()
                    Return ARet
                End Using
            End Using
        Catch ex As GrxCAD.Runtime.Exception
            Return Nothing

        End Try

    End Function
#End Region

#Region "Draw Linear dimension"
    Public Function DrawLinearDimension(ByVal P1() As Double,
                                        ByVal P2() As Double,
                                        ByVal P3() As Double,
                                        ByVal Rotation As Double,
                                        ByVal Layer As String) As RotatedDimension
        Dim IsDimStyle As Boolean

        Try
            ' Get the current document and database
            Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
            If ACDoc Is Nothing Then Return Nothing
            Dim ed As Editor = ACDoc.Editor
            Dim db As Database = ACDoc.Database

            IsDimStyle = CheckLayer(Layer)

            ' Start a transaction
            Using lock As DocumentLock = ACDoc.LockDocument()
                Using acTrans As Transaction = db.TransactionManager.StartTransaction()

                    ' Open the Block table for read
                    Dim acBlkTbl As BlockTable
                    acBlkTbl = acTrans.GetObject(db.BlockTableId,
                                                 OpenMode.ForRead)
                    ' Open the Block table record Model space for write
                    Dim acBlkTblRec As BlockTableRecord
                    acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                                                    OpenMode.ForWrite)

                    'Actually draw dimension here
                    Dim Acdim As New RotatedDimension
                        ' P1 and P2 are the extension line origins and P3 places the dimension
                        ' line; each needs three values. Rotation is in radians.
                        Acdim.XLine1Point = New Point3d(P1(0), P1(1), P1(2))
                        Acdim.XLine2Point = New Point3d(P2(0), P2(1), P2(2))
                        Acdim.Rotation = Rotation
                        Acdim.DimLinePoint = New Point3d(P3(0), P3(1), P3(2))
                        ' The dimension uses the drawing's current dimension style. It is made
                        ' non-annotative only when that style is non-annotative, and otherwise
                        ' keeps its default state.
                        Acdim.DimensionStyle = db.DimStyle
                        If IsDimStyle Then
                            Acdim.Layer = Layer
                        End If
                        Dim dimStyle As DimStyleTableRecord
                        dimStyle = acTrans.GetObject(db.DimStyle, OpenMode.ForRead)

                        If dimStyle.Annotative = AnnotativeStates.False Then
                            Acdim.Annotative = AnnotativeStates.False
                        End If

                        acBlkTblRec.AppendEntity(Acdim)
                        acTrans.AddNewlyCreatedDBObject(Acdim, True)

                        ' Save the new object to the database
                        acTrans.Commit()

                        Return Acdim

                End Using

            End Using
        Catch ex As GrxCAD.Runtime.Exception
            Return Nothing
        End Try
    End Function
#End Region

#Region "Draw LWPolyline"
    ''' <summary>Zeichnet eine LW-Polylinie durch Übergabe einer Eckenliste</summary>
    ''' <param name="PtList">Array mit Eckpunkten als Doublezahlen</param>
    ''' <param name="Closed">Geschlossen (True/False)</param> 
    ''' <returns>bei Erfolg Typ Zeichnung.Polylinierung, sonst: nothing.</returns>
    ''' <remarks>Mandatory: MBS.Common.AcDoc</remarks>
    ''' 
    Public Function DrawLWPolyline(ByVal PtList As Object, ByVal Closed As Boolean, Optional ByVal Layername As String = "0") As Polyline
        Try
            ' Get the current document and database
            Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
            If ACDoc Is Nothing Then Return Nothing
            Dim db As Database = ACDoc.Database

            ' Start a transaction
            Using acTrans As Transaction = db.TransactionManager.StartTransaction()
                Using lock As DocumentLock = ACDoc.LockDocument()

                    ' Open the Block table for read
                    Dim acBlkTbl As BlockTable
                    acBlkTbl = acTrans.GetObject(db.BlockTableId, _
                                                 OpenMode.ForRead)
                    Dim acBlkTblRec As BlockTableRecord
                    ' TILEMODE picks model space; otherwise paper space is used, even when a
                    ' floating viewport is active in the layout.
                    If db.TileMode Then
                        ' Open the Block table record Model space for write
                        acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                                                        OpenMode.ForWrite)
                    Else
                        ' Open the Block table record Paper space for write
                        acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.PaperSpace),
                                                        OpenMode.ForWrite)
                    End If

                    'Actually draw Lwpolyline here
                    Dim lw As Polyline = New Polyline

                    lw.SetDatabaseDefaults()

                    ' PtList is a flat list of x,y pairs, so {0,0, 10,0, 10,5} gives three
                    ' vertices; its length has to be even.
                    Dim acount As Integer = (PtList.Length / 2)
                    For idx = 0 To acount - 1
                        ' Bulge 0 and widths 0 give straight segments of no width.
                        lw.AddVertexAt(idx, _
                                       New Point2d(PtList(idx * 2), PtList(idx * 2 + 1)), _
                                       0.0, _
                                       0.0, _
                                       0.0)
                    Next
                    'CheckLayername
                    If CheckLayer(Layername) Then lw.Layer = Layername

                    If Closed = True Then
                        lw.Closed = True
                    End If
                    acBlkTblRec.AppendEntity(lw)
                    acTrans.AddNewlyCreatedDBObject(lw, True)

                    ' Save the new object to the database

                    acTrans.Commit()
                    Return lw

                End Using

            End Using
        Catch ex As GrxCAD.Runtime.Exception
            Return Nothing
        End Try
    End Function
#End Region

#Region "Draw point"
    ''' <summary>Zeichnet einen Punkt durch Übergabe der Punktkoordinaten.</summary>
    ''' <param name="ip">Punktkoordinaten als Geometrie.Point.</param>
    ''' <returns>bei Erfolg Typ Zeichnung.dbPunkt, sonst: nothing.</returns>
    ''' 
    Public Function AddPoint(ByVal ip As Point3d, Optional ByVal Layername As String = "0") As DBPoint
        Try
            ' Get the current document and database
            Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
            If ACDoc Is Nothing Then Return Nothing
            Dim db As Database = ACDoc.Database

            ' Start a transaction
            Using acTrans As Transaction = db.TransactionManager.StartTransaction()
                Using lock As DocumentLock = ACDoc.LockDocument()

                    ' Open the Block table for read
                    Dim acBlkTbl As BlockTable
                    acBlkTbl = acTrans.GetObject(db.BlockTableId, _
                                                 OpenMode.ForRead)
                    ' Open the Block table record of the current space for write
                    Dim acBlkTblRec As BlockTableRecord
                    If db.TileMode Then
                        acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                                                        OpenMode.ForWrite)
                    Else
                        acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.PaperSpace),
                                                        OpenMode.ForWrite)
                    End If
                    'Actually draw DBPoint here
                    Dim dbp As New DBPoint(ip)
                    If CheckLayer(Layername) Then dbp.Layer = Layername
                    acBlkTblRec.AppendEntity(dbp)
                    acTrans.AddNewlyCreatedDBObject(dbp, True)

                    ' Save the new object to the database

                    acTrans.Commit()
                    Return dbp
                End Using
            End Using
        Catch ex As GrxCAD.Runtime.Exception
            Return Nothing
        End Try
    End Function
#End Region

#Region " Create Block "
    ''' <summary>Erstellt in der Zeichnung eine neue, leere Blockdefinition</summary>
    ''' <param name="BasePoint">Basispunkt im Block als Typ Geometrie.Point3d</param>
    ''' <param name="BlkName">Name des Blocks.</param>
    ''' <param name="Explodable">Optional <para>Gibt an ob der Block explodeable sein soll.
    ''' Default-Wert: True</para></param>
    ''' <returns>bei Erfolg Typ DatenbankService.BlockTableRecord, sonst nothing</returns>
    ''' <remarks> 
    ''' <para>Siehe auch <seealso cref="AddObjectsToBlock"/></para>
    ''' <para>Diese Methode arbeitet ohne Datei(er)stellung</para>
    ''' </remarks>
    ''' 
    Public Function CreateBlock(ByVal BasePoint As Point3d, ByVal BlkName As String, Optional ByVal Explodable As Boolean = True) As BlockTableRecord

        Try

            ' Require a document
            Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
            If ACDoc Is Nothing Then Return Nothing
            Dim db As Database = ACDoc.Database

            Using acAcTrans As Transaction = db.TransactionManager.StartTransaction()

                Dim acAcBlkTbl As BlockTable = _
                    acAcTrans.GetObject(db.BlockTableId, OpenMode.ForRead)

                ' An existing name returns Nothing rather than the existing record. The new record
                ' stays empty until AddObjectsToBlock fills it.
                If Not acAcBlkTbl.Has(BlkName) Then
                    ' Create the block table record
                    ' Add a new block table record and set its origin and explodability
                    Dim acBlkTblRec As New BlockTableRecord()

                    acBlkTblRec.Name = BlkName

                    ' Set its explodable property
                    acBlkTblRec.Explodable = Explodable

                    ' Origin is the base point by which references of the block are placed.
                    acBlkTblRec.Origin = BasePoint

                    Using lock As DocumentLock = ACDoc.LockDocument()

                        ' Add it to the block table and the transaction
                        acAcBlkTbl.UpgradeOpen()
                        Dim objId As ObjectId

                        objId = acAcBlkTbl.Add(acBlkTblRec)
                        acAcTrans.AddNewlyCreatedDBObject(acBlkTblRec, True)

                        ' Save the new object to the database
                        acAcTrans.Commit()

                        Return acBlkTblRec
                    End Using
                Else
                    Return Nothing
                End If
            End Using
        Catch ex As GrxCAD.Runtime.Exception
            Return Nothing
        End Try
    End Function
#End Region

#Region " ObjectsToBlock "
    ''' <summary>Fügt Objekte zu einem vorhandenen Block hinzu</summary>
    ''' <param name="BlkName">Name des Zielblocks.</param>
    ''' <param name="ents">Elementsatz; Typ DBObjectCollection.</param>
    ''' <remarks>Die Objekte werden aus dem Layoutbereich in den Block übernommen.
    ''' Eine WBlock-Definition wird nicht benötigt.<para>Siehe auch: <seealso cref="CreateBlock"/></para></remarks>
    ''' 
    Public Sub AddObjectsToBlock(ByVal BlkName As String, ByVal ents As DBObjectCollection)

        Try

            ' Get the current document and database
            Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
            If ACDoc Is Nothing Then Exit Sub
            Dim db As Database = ACDoc.Database

            ' Start a transaction
            Using acAcTrans As Transaction = db.TransactionManager.StartTransaction()

                Dim acAcBlkTbl As BlockTable
                acAcBlkTbl = acAcTrans.GetObject(db.BlockTableId, _
                                                    OpenMode.ForRead)

                ' An unknown block name leaves everything as it was.
                If acAcBlkTbl.Has(BlkName) Then
                    Using lock As DocumentLock = ACDoc.LockDocument()
                        Dim objId As ObjectId = acAcBlkTbl(BlkName)

                        Dim acBlkTblRec As BlockTableRecord
                        acBlkTblRec = acAcTrans.GetObject(objId, _
                                                           OpenMode.ForWrite)

                        'Insert the objects into the blocktablerecord
                        Dim ObjsNew As ObjectIdCollection = New ObjectIdCollection()
                        For Each itm As Entity In ents
                            ObjsNew.Add(itm.Id)
                        Next

                        ' AssumeOwnershipOf moves the existing entities out of their current
                        ' owner, such as model space, into the block, so they no longer appear
                        ' there. Every item in ents must be an Entity that is already in the
                        ' database.
                        acBlkTblRec.AssumeOwnershipOf(ObjsNew)
                    End Using
                End If
                ' Save the changes to the database
                acAcTrans.Commit()
            End Using
        Catch ex As GrxCAD.Runtime.Exception

        End Try
    End Sub
#End Region

#Region " Insert Block "
    ''' <summary>Fügt in der Zeichnung einen Block ein, falls nötig aus einer Datei auf dem Suchpfad.</summary>
    ''' <param name="BlkName">Name des Blocks bzw. der Blockdatei.</param>
    ''' <param name="Ip">Einffügepunkt als Geometrie.Point3d</param>
    ''' <param name="Layer">Layer. Name des Layers, auf dem der Block eingefügt wird.</param>
    ''' <param name="Scale">Optional. Einffügemassstab. Default: 1</param>
    ''' <param name="Angle">Optional. Gibt die Einfügedrehung in Radians an. Default: 0</param>
    ''' <returns>Bei Erfolg Typ DatenbankService.BlockReference, sonst: nothing</returns>
    ''' <remarks>Ist der Block in der Zeichnung vorhanden, wird diese Definition verwendet. Andernfalls wird eine Datei
    ''' mit passendem Blocknamen auf dem Suchpfad des aktuellen CAD gesucht und eingefügt.
    ''' Der Block wird im aktuellen Bereich eingefügt.</remarks>
    ''' 
    Public Function InsertBlock(ByVal BlkName As String, ByVal Ip As Point3d, ByVal Layer As String, Optional ByVal Scale As Double = 1,
        Optional ByVal Angle As Double = 0) As BlockReference

        Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument


        Dim BlkRefId As ObjectId
        Dim BlkRef As BlockReference = Nothing


        Dim db As Database = ACDoc.Database
        Dim ed As Editor = ACDoc.Editor

        ' BlkDat is an empty side database with no document, which lets ReadDwgFile load a drawing
        ' file into it without opening that file in the editor.
        Using BlkDat As New Database(False, True)

            Dim BlkExist As Boolean = IsBlockExist(BlkName)

            Dim bn As String = BlkName
            ' bn always carries ".dwg" for the file search, and BlkName loses it for the
            ' block-table lookup. For example, "Door.dwg" and "Door" both look up block "Door" and
            ' search for "Door.dwg".
            If InStr(BlkName, ".dwg") = 0 Then
                bn = BlkName & ".dwg"
            Else
                BlkName = BlkName.Substring(0, BlkName.Length - 4)
            End If

            Dim pathFull As String = ""
            If Not BlkExist Then
                Try
                    ' The support search path is only searched when the drawing has no such block.
                    ' A failed search leaves pathFull empty, and the bare name is then tried as a
                    ' path.
                    pathFull = HostApplicationServices.Current.FindFile(bn, db, FindFileHint.Default)
                Catch ex As GrxCAD.Runtime.Exception

                End Try
            End If
            If pathFull = "" Then pathFull = BlkName
            ' Start a transaction
            Using acTrans As Transaction = db.TransactionManager.StartTransaction()
                Using lock As DocumentLock = ACDoc.LockDocument()
                    'Search Currentdrawing first
                    If BlkExist Then
                        Dim acBlkTbl As BlockTable
                        acBlkTbl = acTrans.GetObject(db.BlockTableId, OpenMode.ForRead)
                        BlkRefId = acBlkTbl(BlkName)
                    Else

                        If File.Exists(pathFull) Then

                            Dim DlgFlName As String = pathFull.Replace(
                                     "\", "\\")

                            BlkDat.ReadDwgFile(DlgFlName,
                                FileShare.Read, True, Nothing)
                            ' The new definition is named after the file, so a path ending in
                            ' Door.dwg becomes block "Door".
                            Dim bn2 As String = SymbolUtilityServices.GetBlockNameFromInsertPathName(pathFull)
                            ' With preserveSourceDatabase True the file's contents are copied into
                            ' a new block definition and BlkDat itself is left unchanged.
                            BlkRefId = db.Insert(bn2, BlkDat, True)
                            If BlkRefId.IsNull Then
                                ed.WriteMessage(vbLf & txErrorInsert)
                                Return Nothing
                            End If
                            If BlkDat.AnnotativeDwg Then
                                Dim btr As BlockTableRecord = acTrans.GetObject(BlkRefId, OpenMode.ForWrite)
                                Try
                                    btr.Annotative = AnnotativeStates.False
                                Finally
                                    If Not btr Is Nothing Then btr.Dispose()
                                End Try
                            End If
                        Else
                            Return Nothing
                        End If
                    End If


                    Dim acBlkTblRec As BlockTableRecord = Nothing

                    ' Unlike the drawing helpers here that choose by TILEMODE, the block goes into
                    ' the current space, so with a floating viewport active in a layout it lands
                    ' in model space.
                    acBlkTblRec = TryCast(acTrans.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                    BlkRef = New BlockReference(Ip, BlkRefId)
                    Dim acSca1 As Scale3d = New Scale3d(Scale)
                    BlkRef.ScaleFactors = acSca1
                    BlkRef.Rotation = Angle

                    'insert block into current space
                    acBlkTblRec.AppendEntity(BlkRef)
                    ' SetDatabaseDefaults runs after AppendEntity and before the layer is set, so
                    ' it does not overwrite the requested layer.
                    BlkRef.SetDatabaseDefaults()
                    If CheckLayer(Layer) Then BlkRef.Layer = Layer
                    ' Annotativ ?
                    If BlkDat.AnnotativeDwg Then
                        Dim OCM2 As ObjectContextManager = db.ObjectContextManager
                        Dim acpatternConMrc As ObjectContextCollection = OCM2.GetContextCollection(
                                       "ACDB_ANNOTATIONSCALES")
                        Dim objectContext As ObjectContext = acpatternConMrc.CurrentContext
                        BlkRef.AddContext(objectContext)
                    End If

                    acTrans.AddNewlyCreatedDBObject(BlkRef, True)

                    ' Commit the transaction
                    acTrans.Commit()

                End Using

            End Using
        End Using
        ' A new BlockReference carries no attribute references. DoAttUpdate builds them from the
        ' definition for this reference and for every other reference of the block, after the
        ' commit so the new reference is included.
        If Not BlkRef Is Nothing Then DoAttUpdate(BlkRef.Name)
        Return BlkRef

    End Function
#End Region

#Region " Create Group "
    Public Function CreateGroup(ByVal GrpName As String, ByVal Ents As DBObjectCollection) As Group

        Try

            ' Get the current document and database
            Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
            If ACDoc Is Nothing Then Return Nothing
            Dim db As Database = ACDoc.Database
            Dim grp As Group = Nothing
            ' Start a transaction
            Using acTrans As Transaction = db.TransactionManager.StartTransaction()
                Using Lock As DocumentLock = ACDoc.LockDocument()

                    ' Open the group dictionary for read
                    Dim acGrpDict As DBDictionary

                    acGrpDict = acTrans.GetObject(db.GroupDictionaryId, OpenMode.ForRead)

                    ' Check the symbol table name (required for groups)
                    SymbolUtilityServices.ValidateSymbolName(GrpName, False)

                    ' ValidateSymbolName above throws for a name that is not a valid symbol name.
                    ' A group name that already exists returns Nothing and adds nothing.
                    If Not acGrpDict.Contains(GrpName) Then

                        ' Create the group
                        grp = New Group(GrpName, True)
                        ' Group(name, True) makes the group selectable. The dictionary is opened
                        ' for write only once the name is known to be new.
                        acGrpDict.UpgradeOpen()
                        Dim grpId As ObjectId = acGrpDict.SetAt(GrpName, grp)

                        acTrans.AddNewlyCreatedDBObject(grp, True)
                        Dim acBlkTbl As BlockTable
                        acBlkTbl = acTrans.GetObject(db.BlockTableId, OpenMode.ForRead)
                        Dim acBlkTblRec As BlockTableRecord
                        If db.TileMode Then
                            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                                                            OpenMode.ForWrite)
                        Else
                            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.PaperSpace),
                                                            OpenMode.ForWrite)
                        End If
                        ' The group stores ids, so every entity in Ents must already be in the
                        ' database.
                        Dim grpObjs As ObjectIdCollection = New ObjectIdCollection()
                        For i As Integer = 0 To Ents.Count - 1
                            Dim acEntId As ObjectId = Ents(i).Id
                            grpObjs.Add(acEntId)
                        Next

                        ' Add the objects to the group
                        grp.InsertAt(0, grpObjs)
                    End If
                    ' Save the new object to the database

                    acTrans.Commit()

                End Using
            End Using
            Return grp
        Catch ex As GrxCAD.Runtime.Exception
            Return Nothing

        End Try
    End Function
#End Region

#Region "Draw rectangle Ipmin,ptm"
    ''' <summary>Zeichnet ein achsenparalleles Rechteck über Eckpunkte</summary>

    ''' <param name="pt1">Punkt 1 als Typ Geometrie.Point3d</param>
    ''' <param name="pt3">Eck- oder Breitenpunkt als Typ Geometrie.Point3d. Übergabeparameter. Wird ggf. angepaßt.</param>
    ''' <param name="Layername">Gibt an auf welchem Layer der Rahmen gezeichnet wird</param>
    ''' <param name="mode">0 oder 1; bezogen auf UCS oder WCS </param>
    ''' <returns>Die erzeugte Polylinie</returns>
    ''' <remarks>Mandatory: MBS.Common.AcDoc</remarks>
    ''' 

    Public Function DrawRectangle(ByVal pt1 As Point3d, ByRef pt3 As Point3d, ByVal Layername As String, Optional ByVal mode As Integer = 0) As Polyline


        ' Corners go pt1, (pt3.X, pt1.Y), pt3, (pt1.X, pt3.Y), so pt1 (0,0) and pt3 (2,2) give
        ' (0,0), (2,0), (2,2), (0,2). The polyline lies in the current space at elevation 0,
        ' whatever Z the points carry.
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        ' Get the current working database 
        Dim acCurDb As Database = acDoc.Database
        Dim ed As Editor = acDoc.Editor
        Dim objId As ObjectId
        Dim Pl As New Polyline(4)
        objId = ObjectId.Null

        ' Start a transaction
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            Dim p2dc As Point2dCollection = New Point2dCollection()
            Dim ptZw3d As Point3d = New Point3d(pt3.X, pt1.Y, pt1.Z)
            Dim ptDr3d As Point3d = New Point3d(pt1.X, pt3.Y, pt1.Z)
            ' Mode 1 treats the points as UCS and turns each corner to WCS separately, so the
            ' rectangle follows a rotated UCS. pt3 is ByRef, and the caller gets it back in WCS.
            If mode = 1 Then
                pt1 = TranslatePoint3DToWCS(pt1)
                ptZw3d = TranslatePoint3DToWCS(ptZw3d)
                pt3 = TranslatePoint3DToWCS(pt3)
                ptDr3d = TranslatePoint3DToWCS(ptDr3d)

            End If
            Dim p0 As Point2d = ConvertPoint3DToPoint2D(pt1)
            Dim pm As Point2d = ConvertPoint3DToPoint2D(ptZw3d)
            Dim p1 As Point2d = ConvertPoint3DToPoint2D(pt3)
            Dim p2 As Point2d = ConvertPoint3DToPoint2D(ptDr3d)

            p2dc.Add(p0)
            p2dc.Add(pm)
            p2dc.Add(p1)
            p2dc.Add(p2)
            Dim acnt As Integer = 0
            For Each p In p2dc
                Pl.AddVertexAt(acnt, p2dc(acnt), 0.0, 0.0, 0.0)
                acnt += 1
            Next
            Pl.Closed = True
            If Not Layername Is Nothing Then
                If CheckLayer(Layername) Then Pl.Layer = Layername
            End If
            Using Lock As DocumentLock = acDoc.LockDocument()
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = acTrans.GetObject(acCurDb.CurrentSpaceId,
                                                OpenMode.ForWrite)
                objId = acBlkTblRec.AppendEntity(Pl)
                acTrans.AddNewlyCreatedDBObject(Pl, True)
                'Commit and close transaction
                acTrans.Commit()
            End Using
        End Using
        Return Pl
    End Function
#End Region

    ''' <summary>
    ''' pMin and pMax both at (0,0,0) mean zoom to the drawing extents. A pCenter away from the
    ''' origin keeps the current view size and centres on it. dFactor scales the new width and
    ''' height, and 0 keeps the view size unchanged.
    ''' </summary>
    Public Sub Zoom(ByVal pMin As Point3d, ByVal pMax As Point3d, ByVal pCenter As Point3d, ByVal dFactor As Double)

        ' Get the current document and database
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        ' Get the current view port number
        Dim iCVPort As Integer = System.Convert.ToInt32(
                                           Application.GetSystemVariable("CVPORT"))
        If acCurDb.TileMode = True Then
            If pMin.Equals(New Point3d()) = True AndAlso
                 pMax.Equals(New Point3d()) = True Then
                pMin = acCurDb.Extmin
                pMax = acCurDb.Extmax
            End If
        Else
            ' CVPORT 1 is paper space itself, so the paper-space extents are used; a floating
            ' viewport uses the model extents.
            If iCVPort = 1 Then
                ' In paper space viewport
                If pMin.Equals(New Point3d()) = True AndAlso
                    pMax.Equals(New Point3d()) = True Then
                    pMin = acCurDb.Pextmin
                    pMax = acCurDb.Pextmax
                End If
            Else
                ' Not in viewport yet
                If pMin.Equals(New Point3d()) = True AndAlso
                    pMax.Equals(New Point3d()) = True Then
                    pMin = acCurDb.Extmin
                    pMax = acCurDb.Extmax
                End If
            End If
        End If

        ' Start a transaction
        Using acTrans As Transaction =
                    acCurDb.TransactionManager.StartTransaction()

            Dim acView As ViewTableRecord =
                           acDoc.Editor.GetCurrentView()
            Dim dWidth, dHeight As Double
            Dim pNewCentPt2d As Point2d

            ' Translate WCS coordinates to DCS
            Dim matWCS2DCS As Matrix3d = Matrix3d.PlaneToWorld(
                                               acView.ViewDirection)
            ' PlaneToWorld, the displacement to the target and the twist together form the
            ' DCS-to-WCS transform; its inverse below moves the extents into display coordinates.
            matWCS2DCS = Matrix3d.Displacement(acView.Target -
                         Point3d.Origin) * matWCS2DCS
            matWCS2DCS = Matrix3d.Rotation(-acView.ViewTwist,
                         acView.ViewDirection, acView.Target) * matWCS2DCS
            ' A pCenter away from the origin replaces pMin and pMax with the current view size
            ' placed around it.
            If pCenter.DistanceTo(Point3d.Origin) <> 0 Then
                pMin = New Point3d(pCenter.X - acView.Width / 2,
                                   pCenter.Y - acView.Height / 2, 0)
                pMax = New Point3d((acView.Width / 2) + pCenter.X,
                                    (acView.Height / 2) + pCenter.Y, 0)
            End If
            Dim ext As Extents3d = New Extents3d(pMin, pMax)

            ' Calculate the ratio between the width and height of the current view
            Dim viewRatio As Double
            viewRatio = acView.Width / acView.Height

            ' Tranform the extents of the view
            matWCS2DCS = matWCS2DCS.Inverse()
            ext.TransformBy(matWCS2DCS)

            ' Calculate the new width and height of the current view
            If pCenter.DistanceTo(Point3d.Origin) <> 0 Then
                dWidth = acView.Width
                dHeight = acView.Height
                If dFactor = 0 Then
                    ' Translate WCS coordinates to DCS
                    pCenter = pCenter.TransformBy(matWCS2DCS)
                End If

                ' Get the center of the view
                pNewCentPt2d = New Point2d(
                        pCenter.X,
                        pCenter.Y)
            Else

                ' Get the center of the view
                pNewCentPt2d = New Point2d(
                        (ext.MaxPoint.X + ext.MinPoint.X) * 0.5,
                         (ext.MaxPoint.Y + ext.MinPoint.Y) * 0.5)
                dWidth = ext.MaxPoint.X - ext.MinPoint.X
                dHeight = ext.MaxPoint.Y - ext.MinPoint.Y
            End If

            ' Check if the new width fits in the current view
            If dWidth > (dHeight * viewRatio) Then
                ' The height grows so a wide area still fits. Extents of 200 × 50 with a view
                ' ratio of 2 give a height of 100.
                dHeight = dWidth / viewRatio
            End If

            ' Resize and scale the view
            If dFactor <> 0 Then
                acView.Height = dHeight * dFactor
                acView.Width = dWidth * dFactor
            End If

            ' Set the center of the view
            acView.CenterPoint = pNewCentPt2d

            ' Set the current view
            acDoc.Editor.SetCurrentView(acView)

            ' Commit the changes
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>Erzeugt zu einer Polylinie einen parallelen Versatz </summary>
    ''' <param name="pl">Eigenschaft Polylinierung</param>
    ''' <param name="dist">Abstand für Versatz</param>
    ''' <returns>Die erzeugte Polylinie</returns>
    ''' <remarks>Mandatory: MBS.Common.AcDoc </remarks>
    ''' 
    Public Function Offset(ByVal pl As Polyline, ByVal dist As Double, Optional ByVal Layer As String = "$$") As Polyline

        ' Get the current document and database
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        If acDoc Is Nothing Then Return Nothing
        Dim pl1 As Polyline = Nothing
        Dim db As Database = acDoc.Database

        ' Start a transaction
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()
            Using Lock As DocumentLock = acDoc.LockDocument()

                ' Open the Block table for read
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(db.BlockTableId,
                                             OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                If db.TileMode Then
                    ' Open the Block table record Model space for write
                    acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                                                    OpenMode.ForWrite)
                Else
                    ' Open the Block table record paper space for write
                    acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.PaperSpace),
                                                    OpenMode.ForWrite)
                End If

                ' Offset the polyline and get the collection of new
                ' objects created as a result

                Dim objCol As DBObjectCollection
                ' GetOffsetCurves returns new curves outside the database, possibly several. Each
                ' one is appended and the last is returned, or Nothing when none come back. The
                ' side depends on the sign of dist.
                objCol = pl.GetOffsetCurves(dist)

                ' Add the offset object(s) to the space and
                ' the transaction
                For Each acEnt As Entity In objCol
                    acBlkTblRec.AppendEntity(acEnt)
                    acTrans.AddNewlyCreatedDBObject(acEnt, True)
                    ' "$$" stands for no layer given.
                    If Not Layer = "$$" Then
                        If CheckLayer(Layer) Then acEnt.Layer = Layer
                    End If
                    pl1 = acEnt
                Next

                ' Save the new object to the database

                acTrans.Commit()
            End Using
        End Using
        Return pl1
    End Function

    ''' <summary>Löscht Blockreferenz mit gegebener Objekt-ID aus der Zeichnung</summary>
    ''' <param name="Id">Objekt-ID des Blocks; Eigenschaft oder Rückgabewert einer Funktion </param>
    ''' <remarks>Mandatory: MBS.Common.AcDoc 
    ''' <para>Siehe auch.. <seealso cref="Delete"/></para></remarks>

    Public Sub DeleteBlockRefFromID(ByVal Id As ObjectId)
        ' Get the current document and database
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        If acDoc Is Nothing Then Exit Sub
        Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
            ' Open the block reference for write
            Dim acBlkRefID As BlockReference
            ' Delete opens its own transaction nested in this one, so the erase is kept only when
            ' this outer transaction commits too.
            acBlkRefID = acTrans.GetObject(Id, OpenMode.ForWrite)
            'Erases the entity
            Delete(acBlkRefID)

            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>Löscht Entity aus der Zeichnung</summary>
    ''' <param name="ent">Eigenschaft oder Rückgabewert einer Funktion </param>
    ''' <remarks>Mandatory: MBS.Common.AcDoc 
    ''' <para>Siehe auch</para> <seealso cref="DeleteBlockRefFromID"/> </remarks>
    ''' 
    Public Sub Delete(ByVal ent As Entity)

        ' Get the current document and database
        Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
        If ACDoc Is Nothing Then Exit Sub
        Dim db As Database = ACDoc.Database

        ' Start a transaction
        Dim AutoEnt As Entity
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            ' Lock the document if we're in Acad
            Using lock As DocumentLock = ACDoc.LockDocument()
                If Not ent Is Nothing Then
                    If Not ent.IsErased Then
                        AutoEnt = tr.GetObject(ent.Id, OpenMode.ForWrite)
                        AutoEnt.Erase()
                        ' Commit the transaction
                        tr.Commit()
                    End If
                End If
            End Using
        End Using
    End Sub

    ''' <summary>Kopiert ein Objekt von einem Ort an den anderen  innerhalb derselben Zeichnung.</summary>
    ''' <param name="ent">Eigenschaft oder Funktionswert einer anderen Funktion</param>
    ''' <param name="FromPoint">Quellpunkt vor dem Kopiervorgang.</param>
    ''' <param name="ToPoint">Endpunkt nach dem Kopiervorgang</param>
    ''' <param name="Layer">Layer. Falls angegeben, wird die Kopie auf den entsprechenden Layer gesetzt.</param>
    ''' <returns>bei Erfolg Typ Zeichnung.ZeichnungObjekt, sonst: nothing.</returns>
    ''' <remarks>Mandatory: MBS.Common.AcDoc </remarks>
    ''' 
    Public Function Copy(ByVal ent As Entity, Optional FromPoint As Point3d = Nothing, Optional ToPoint As Point3d = Nothing,
                         Optional ByVal Layer As String = "$$") As Entity
        ' Get the current document and database
        Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
        If ACDoc Is Nothing Then Return Nothing
        Dim db As Database = ACDoc.Database

        ' Start a transaction
        Dim AcRetEnt As Entity
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            ' Lock the document if we're in Acad
            Using lock As DocumentLock = ACDoc.LockDocument()
                ' Open the Block table for read
                Dim acBlkTbl As BlockTable
                acBlkTbl = tr.GetObject(db.BlockTableId, _
                                        OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                If db.TileMode Then
                    ' Open the Block table record Model space for write
                    acBlkTblRec = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                                                    OpenMode.ForWrite)
                Else
                    ' Open the Block table record paper space for write
                    acBlkTblRec = tr.GetObject(acBlkTbl(BlockTableRecord.PaperSpace),
                                                    OpenMode.ForWrite)
                End If
                ' Clone gives a copy outside the database, so it is appended and registered as
                ' new. It goes to model or paper space by TILEMODE, not to the space that holds
                ' ent.
                AcRetEnt = CType(ent.Clone, Entity)
                If Layer <> "$$" Then
                    Dim LayerExists As Boolean = CheckLayer(Layer)
                    If LayerExists Then AcRetEnt.Layer = Layer
                End If
                acBlkTblRec.AppendEntity(AcRetEnt)
                tr.AddNewlyCreatedDBObject(AcRetEnt, True)

                ' Commit the transaction
                tr.Commit()

                'Move Entity if points are given
                If Not FromPoint = Nothing And Not ToPoint = Nothing Then Move(AcRetEnt, FromPoint, ToPoint)

                Return AcRetEnt
            End Using
        End Using
    End Function

    ''' <summary>Moves an object/Entity.  </summary>
    ''' <param name="FromPoint">Base point.</param>
    ''' <param name="ToPoint">End point.</param>
    ''' <returns>Rückgabewert Boolean, True, wenn erfolgreich, false, wenn Fehler.</returns>
    ''' <remarks>Mandatory: MBS.Common.AcDoc </remarks>

    Public Function Move(ByVal ent As Entity, ByVal FromPoint As Point3d, ByVal ToPoint As Point3d) As Boolean
        Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
        If ACDoc Is Nothing Then Return False
        Try
            Dim AcCurDb As Database = ACDoc.Database
            Using tr As Transaction = AcCurDb.TransactionManager.StartTransaction()
                Using lock As DocumentLock = ACDoc.LockDocument()
                    ' Open the Block table for read
                    Dim acBlkTbl As BlockTable
                    acBlkTbl = tr.GetObject(AcCurDb.BlockTableId, _
                                            OpenMode.ForRead)
                    Dim AutoEnt As Entity = tr.GetObject(ent.Id, OpenMode.ForWrite)

                    ' FromPoint (1,1,0) and ToPoint (4,5,0) move the entity by (3,4,0).
                    Dim v As Vector3d = FromPoint.GetVectorTo(ToPoint)

                    AutoEnt.TransformBy(Matrix3d.Displacement(v))
                    ' Save the changes to the database

                    tr.Commit()
                    Return True
                End Using
            End Using
        Catch ex As GrxCAD.Runtime.Exception
            Return False
        End Try
    End Function

#Region " Add Attributes "
    ''' <summary>Fügt der Definition eines vorhandenen Blocks ein Attribut hinzu</summary>
    ''' <param name="Blockname">Blockdefinitionsname/Blockname</param>
    ''' <param name="height">Höhe des Attributtexts</param>
    ''' <param name="invisible">Ist das Attribut unsichtbar? (True/False)</param>
    ''' <param name="prompt">Einfügeaufforderung</param>
    ''' <param name="position">Position des Attribut texts als einfache Zuweisung oder als Rückgabewert einer Funktion</param>
    ''' <param name="tag">Attributkennung</param>
    ''' <param name="textstring">Attributtext</param>
    ''' <param name="layer">Layername in der Blockdefinition</param>
    ''' <returns>bei Erfolg Typ Zeichnung.Attributdefinition, sonst nothing</returns>
    ''' <remarks>Mandatory: MBS.Common.AcDoc </remarks>

    Public Function AddAttribute(ByVal Blockname As String,
                                 ByVal height As Double,
                                 ByVal invisible As Boolean,
                                 ByVal prompt As String,
                                 ByVal position As Point3d,
                                 ByVal tag As String,
                                 ByVal textstring As String,
                                 ByVal layer As String) As AttributeDefinition

        ' Get the current document and database
        Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
        If ACDoc Is Nothing Then Return Nothing
        Dim AcRet As AttributeDefinition
        Dim db As Database = ACDoc.Database

        ' Start a transaction
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            ' Lock the document before altering the database
            Using Lock As DocumentLock = ACDoc.LockDocument()
                Dim acBlkTbl As BlockTable = _
                    tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                If Not acBlkTbl.Has(Blockname) Then
                    Return Nothing
                End If
                Dim acId As ObjectId = acBlkTbl(Blockname)

                Dim acBlkTblRec As BlockTableRecord = _
                    tr.GetObject(acId, OpenMode.ForWrite)
                ' Add the new object to the block table record and the transaction
                AcRet = New AttributeDefinition()
                AcRet.Height = height
                AcRet.Visible = True
                AcRet.Invisible = invisible
                AcRet.Prompt = prompt
                AcRet.Position = position
                AcRet.Tag = tag
                AcRet.TextString = textstring
                AcRet.Verifiable = False
                If CheckLayer(layer) Then AcRet.Layer = layer

                acBlkTblRec.AppendEntity(AcRet)
                tr.AddNewlyCreatedDBObject(AcRet, True)

                ' Save the new object to the database

                tr.Commit()
                Return AcRet

            End Using

        End Using
    End Function

#End Region

    ''' <summary>Makiert (Highlight) Entity auf dem Bildschirm oder hebt Highlight auf.</summary>
    ''' <param name="id">Eigenschaft oder Funktionswert einer anderen Funktion</param>
    ''' <param name="UnHighlight">Optional. Bedeutung : true = Aufheben; false = setzen; Default: false</param>
    ''' <remarks>Mandatory: MBS.Common.AcDoc</remarks>
    ''' 
    Public Sub Highlight(ByVal id As ObjectId, Optional ByVal UnHighlight As Boolean = False)
        Dim ent As Entity = GetEntityFromId(id)
        If Not ent Is Nothing Then
            Highlight(ent, UnHighlight)
        End If
    End Sub

    Public Sub Highlight(ByVal ent As Entity, Optional ByVal UnHighlight As Boolean = False)
        ' Get the current document and database
        Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
        If ACDoc Is Nothing Then Exit Sub
        Dim db As Database = ACDoc.Database

        ' Start a transaction
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            ' Lock the document if we're in Acad
            Using lock As DocumentLock = ACDoc.LockDocument()
                Dim AutoEnt As Entity = tr.GetObject(ent.Id, OpenMode.ForWrite)
                Dim idArray(0) As ObjectId

                idArray(0) = ent.Id
                Dim entpath As FullSubentityPath
                ' A null subentity id in the path covers the whole entity.
                Dim subEntId As SubentityId = New SubentityId(SubentityType.Null, System.IntPtr.Zero)
                entpath = New FullSubentityPath(idArray, subEntId)
                If Not UnHighlight Then
                    ent.Highlight(entpath, True)
                Else
                    ent.Unhighlight(entpath, True)
                End If
                ' Commit the transaction
                tr.Commit()
            End Using
        End Using
    End Sub

    ''' <summary>Ermittelt Objekt für gegebene Id. Oft verwendeter Mechanismus zur Anpassung von Eigenschaften</summary>
    ''' <param name="id">Id des Objekts als Eigenschaft oder Rückgabewert einer Funktion</param>
    ''' <returns> Entity. Typ Zeichnung.ZeichnungObjekt.</returns>
    Public Function GetEntityFromId(ByVal id As ObjectId) As Entity

        ' Get the current document and database
        Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
        If ACDoc Is Nothing Then Return Nothing
        Dim entLine As Entity = Nothing
        Dim db As Database = ACDoc.Database

        ' Start a transaction
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()

            ' Open entity for read
            entLine = acTrans.GetObject(id, OpenMode.ForRead)
        End Using
        Return entLine
    End Function

    ''' <summary>Regeneriert die aktuelle Zeichnung.</summary>
    Public Sub Regen()

        Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
        If Not ACDoc Is Nothing Then
            ACDoc.Editor.Regen()
        End If

    End Sub

    ''' <summary>Zeichnet den aktuellen Bildschirm neu.</summary>
    Public Sub Redraw()

        Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
        If Not ACDoc Is Nothing Then
            ACDoc.Editor.UpdateScreen()
        End If

    End Sub

#Region "Polarpoints(Polarkoordinaten)"
    ''' <summary>Ermittelt einen Punkt für Polarkoordinaten auf XY-Ebene</summary>
    ''' <param name="pt">Bezugspunkt. Gibt an von wo die Entfernung angetragen wird. Geometrie.Point</param>
    ''' <param name="ang">Winkel in Bogenmass. 0° und 180° liegen auf der x-Achse, entsprechend 90° / 270° auf der y-Achse.</param>
    ''' <param name="dist">Entfernung vom Bezugspunkt.</param>
    ''' <returns>Result as Gemetrie.Point</returns>
    ''' 
    Public Function Polarpoint(ByVal pt As Point2d, ByVal ang As Double, ByVal dist As Double) As Point2d

        Try
            ' ang is in radians, counterclockwise from the X axis: pt (0,0), ang π/2 and dist 10
            ' give (0,10), up to rounding.
            Dim xpos As Double = pt.X + dist * System.Math.Cos(ang)
            Dim ypos As Double = pt.Y + dist * System.Math.Sin(ang)
            Dim PtRet As New Point2d(xpos, ypos)
            Return PtRet
        Catch ex As GrxCAD.Runtime.Exception
            Dim pt2d As New Point2d(0, 0)
            Return pt2d
        End Try

    End Function
#End Region

#Region " Move and Rotate "
    ''' <summary>Dragt Block interaktiv</summary>
    ''' <remarks></remarks>
    Public Sub BlockMoveAndRotate()

        Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = ACDoc.Editor
        Dim AcCurDb As Database = ACDoc.Database


        Dim Res As PromptEntityResult = ed.GetEntity("Select block ")
        If Res.Status = PromptStatus.OK Then
            ' Start a transaction
            Using acTrans As Transaction = AcCurDb.TransactionManager.StartTransaction()
                Dim Blk As BlockReference = acTrans.GetObject(Res.ObjectId, OpenMode.ForWrite)
                If Not Blk Is Nothing Then
                    Using acTrans2 As Transaction = AcCurDb.TransactionManager.StartTransaction()
                        Blk.Highlight()
                        acTrans2.Commit()
                    End Using
                    ' acTrans stays open during the jig, so an aborted drag rolls the block back;
                    ' changes are kept only when DragObject.Jig returns True.
                    If DragObject.Jig(Blk) Then
                        acTrans.Commit()
                    Else
                        acTrans.Abort()
                    End If
                End If
            End Using

        End If

    End Sub

    ''' <summary>Streckt Rechteck interaktiv. Basispunkt wird verwendet.</summary>
    Public Sub StretchRectang()
        Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = ACDoc.Editor
        Dim AcCurDb As Database = ACDoc.Database


        Dim Res As PromptEntityResult = ed.GetEntity("Select rectang ")
        If Res.Status = PromptStatus.OK Then
            ' Start a transaction
            Using acTrans As Transaction = AcCurDb.TransactionManager.StartTransaction()
                Dim Rec As Polyline = acTrans.GetObject(Res.ObjectId, OpenMode.ForWrite)
                If Not Rec Is Nothing Then
                    Using acTrans2 As Transaction = AcCurDb.TransactionManager.StartTransaction()
                        Rec.Highlight()
                        acTrans2.Commit()
                    End Using
                    ' As in BlockMoveAndRotate, the rectangle's changes are kept only when the
                    ' drag returns True.
                    If DragObjectUcs.Rectang(Rec) Then
                        acTrans.Commit()
                    Else
                        acTrans.Abort()
                    End If
                End If
            End Using

        End If
    End Sub


    ''' <summary>Streckt ausgewählten Block interaktiv. Basispunkt wird verwendet.</summary>
    ''' <param name="blk">Blockreferenz Optional</param>
    ''' <param name="ask">Abfrage in Befehlszeile</param>
    ''' <returns>Typ Geometrie.Point. Platzierungspunkt</returns>
    Public Function StretchBlock(Optional ByVal blk As BlockReference = Nothing, Optional ByVal ask As String = Nothing, Optional ByRef Stretched As Boolean = False) As Point3d
        Dim ACDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = ACDoc.Editor
        Dim AcCurDb As Database = ACDoc.Database
        ' TmpPoint is reset so a point from an earlier call is never returned; after
        ' StretchBlk.Stretch, its current value is the result.
        TmpPoint = Nothing
        If ask Is Nothing Then ask = "Select block "

        ' Start a transaction
        Using acTrans As Transaction = AcCurDb.TransactionManager.StartTransaction()
            Using Lock As DocumentLock = ACDoc.LockDocument()
                Dim BlkRef As BlockReference
                If Not blk Is Nothing Then
                    BlkRef = acTrans.GetObject(blk.Id, OpenMode.ForWrite)
                Else
                    Dim Res As PromptEntityResult = ed.GetEntity(ask)
                    ' Returning Nothing from a Point3d function gives (0,0,0) when the pick is
                    ' cancelled.
                    If Not Res.Status = PromptStatus.OK Then Return Nothing
                    BlkRef = acTrans.GetObject(Res.ObjectId, OpenMode.ForWrite)
                End If
                If Not BlkRef Is Nothing Then
                    Try
                        Stretched = StretchBlk.Stretch(BlkRef)
                        ' Commit is reached only when Stretch does not throw. Otherwise the
                        ' transaction is disposed, the block stays as it was, and (0,0,0) is
                        ' returned.
                        acTrans.Commit()
                        Return TmpPoint
                    Catch ex As GrxCAD.Runtime.Exception

                    End Try
                End If

            End Using

        End Using
    End Function
#End Region

#End Region

End Module
