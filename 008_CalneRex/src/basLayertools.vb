' Manages the layers of the active drawing: it checks whether a layer exists, recreates missing
' layers from an XML definition file, sets layer properties and on, frozen and locked states, and
' makes a layer current. SetCurrentLayer calls CheckLayer, which either adjusts an existing layer
' or loads the shared LayerXml dataset through GetLayerXml and rebuilds the layer with
' CreateLayer, LayerProperty and LayerChange. Each database access opens its own transaction, and
' writes also take a document lock. CAD runtime errors are caught and either reported as False or
' silently dropped.
Imports GrxCAD.ApplicationServices
Imports GrxCAD.DatabaseServices
Imports GrxCAD.EditorInput

Module basLayertools
    ''' <summary>
    ''' Returns True without touching any state. With no return type declared, the result is an
    ''' Object.
    ''' </summary>
    Public Function Init()
        Return True
    End Function

    ''' <summary>
    ''' Returns True only when CheckLayer finds or rebuilds the layer and the Clayer change commits.
    ''' When CheckLayer fails, execution reaches the end of the function and returns the Boolean
    ''' default, False.
    ''' </summary>
    Function SetCurrentLayer(ByVal LayerName As String) As Boolean
        Dim MyDoc As Document = GrxCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        If MyDoc Is Nothing Then Return False
        Try
            If CheckLayer(LayerName) = True Then
                ' Option 3 with Disable False clears IsOff and IsFrozen, so the layer is on and
                ' thawed before it becomes current. CheckLayer's option 5 has already unlocked an
                ' existing layer.
                LayerChange(3, LayerName, False)
                Dim acCurDb As Database = MyDoc.Database
                Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                    Using acDocLock As DocumentLock = MyDoc.LockDocument()
                        ' Open the Layer table
                        Dim acLyrTbl As LayerTable
                        acLyrTbl = acTrans.GetObject(acCurDb.LayerTableId, OpenMode.ForRead)
                        ' Only the Clayer variable is written here. The layer table stays open for
                        ' read, and the commit happens while the document lock is still held.
                        acCurDb.Clayer = acLyrTbl.Item(LayerName)
                        acTrans.Commit()
                    End Using
                End Using
                Return True
            End If
        Catch ex As GrxCAD.Runtime.Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns True if the layer exists or a matching XML row is found, and False if no definitions
    ''' are loaded, no row matches, or a CAD runtime error occurs.
    ''' </summary>
    Function CheckLayer(ByVal LayerName As String, _
    Optional ByVal MyDoc As Object = Nothing, _
    Optional ByVal NoChanges As Boolean = False) As Boolean
        Debug.Print("CheckLayer: " & Now.ToString)
        ' Check Layer and ReCreate Layer if missing
        If IsLayerExist(LayerName) = True Then
            ' Option 5 with Disable False clears IsOff and IsLocked, so an existing layer is
            ' switched on and unlocked but its frozen state is kept. NoChanges True leaves it
            ' untouched.
            If NoChanges = False Then LayerChange(5, LayerName, False)
            Return True
        Else
            ' LayerXml is shared module state loaded on demand. It is reloaded when it was never
            ' loaded or a previous load left it with no tables, so a definition file that appears
            ' later is picked up on the next miss.
            If LayerXml Is Nothing Then
                GetLayerXml()
            Else
                If LayerXml.Tables.Count = 0 Then GetLayerXml()
            End If
            ' Still no tables means there was no readable definition file, so the layer cannot be
            ' rebuilt.
            If LayerXml.Tables.Count = 0 Then Return False
            Try
                ' Single quotes are doubled so the name stays one literal in the DataTable filter;
                ' for example, Wall's becomes 'Wall''s'. The match uses LIKE, and only the first
                ' matching row is used.
                Dim dr() As System.Data.DataRow = LayerXml.Tables(0).Select("Layername like '" & Replace(LayerName, "'", "''") & "'")
                If dr.Count > 0 Then
                    ' Layer create
                    Dim ColorIdx As Integer = CType(dr(0)!Color, Integer)
                    Dim LineType As String = CType(dr(0)!Linetype, String)
                    If CreateLayer(LayerName, LineType, ColorIdx) Then
                        ' Plottable is always written. A missing value makes the layer
                        ' non-plottable, which overrides the True default that CreateLayer just
                        ' applied.
                        If IsDBNull(dr(0)!Plottable) = True Then LayerProperty(6, LayerName, "False") _
                        Else LayerProperty(6, LayerName, CStr(dr(0)!Plottable))
                        ' Frozen in VP
                        If IsDBNull(dr(0)!FrozenViewport) = False Then _
                        LayerProperty(5, LayerName, CStr(dr(0)!FrozenViewport))
                        ' Layer Description
                        If IsDBNull(dr(0)!Description) = False Then _
                        LayerProperty(3, LayerName, CStr(dr(0)!Description))
                        ' Layer Frozen
                        If IsDBNull(dr(0)!Frozen) = False Then
                            ' "True" freezes the layer through option 2, and any other text thaws
                            ' it.
                            If dr(0)!Frozen = "True" Then
                                LayerChange(2, LayerName, True)
                            Else
                                LayerChange(2, LayerName, False)
                            End If
                        End If
                        ' Layer On
                        If IsDBNull(dr(0)!LayerOn) = False Then
                            ' LayerOn is the inverse of IsOff: "True" passes Disable False, and
                            ' "False" calls LayerChange(1, name, True), which switches the layer
                            ' off.
                            If dr(0)!LayerOn = "True" Then
                                LayerChange(1, LayerName, False)
                            Else
                                LayerChange(1, LayerName, True)
                            End If
                        End If
                        ' Layer Locked
                        If IsDBNull(dr(0)!Locked) = False Then
                            If dr(0)!Locked = "True" Then
                                LayerChange(4, LayerName, True)
                            Else
                                LayerChange(4, LayerName, False)
                            End If
                        End If
                    End If
                    ' True is returned once a row matched, whatever CreateLayer returned. The
                    ' property steps above run only after a successful creation.
                    Return True
                Else
                    Return False
                End If
            Catch ex As GrxCAD.Runtime.Exception
                Return False
            End Try
        End If
    End Function

    ''' <summary>
    ''' Nothing is written, so the transaction is disposed without a commit. A missing document or a
    ''' CAD runtime error also yields False.
    ''' </summary>
    Function IsLayerExist(ByVal LayerName As String) As Boolean
        Try
            Dim acDoc As Document = GrxCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            If acDoc Is Nothing Then Return False
            Dim acCurDb As Database = acDoc.Database
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acLyrTbl As LayerTable
                acLyrTbl = acTrans.GetObject(acCurDb.LayerTableId, OpenMode.ForRead)
                If acLyrTbl.Has(LayerName) = True Then Return True
                Return False
            End Using
        Catch ex As GrxCAD.Runtime.Exception
            Return False
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Replaces LayerXml with a new dataset. The file next to AppPathTools is the default, and a
    ''' per-user registry value overrides it only when that value is non-empty and names an existing
    ''' file. If no file exists, the dataset keeps zero tables, which CheckLayer treats as failure.
    ''' </summary>
    Sub GetLayerXml()
        LayerXml = New DataSet
        Try
            Dim ToolsLayerXmlFile As String = AppPathTools & "\CALDATEC-Layers.xml"
            Dim UsrToolsLayerXmlFile As String = _
            read_value(RegistryRoot.CurrentUser, _
                "Software\CALDATEC\TELVOVAN-Tools\clsLayers\XmlFile")
            If UsrToolsLayerXmlFile <> "" Then
                If IO.File.Exists(UsrToolsLayerXmlFile) Then _
                ToolsLayerXmlFile = UsrToolsLayerXmlFile
            End If
            If IO.File.Exists(ToolsLayerXmlFile) Then _
            LayerXml.ReadXml(ToolsLayerXmlFile)
        Catch ex As System.Exception
            ' Any exception during reading leaves a fresh empty dataset, so partly read tables are
            ' never kept.
            LayerXml = New DataSet
        End Try
    End Sub

    ''' <summary>
    ''' Adds the layer only when the name is absent. It returns False if the layer already exists,
    ''' no document is open, or a CAD runtime error occurs. Defaults are the Continuous linetype,
    ''' ACI colour 9 and plottable.
    ''' </summary>
    Function CreateLayer(ByVal Layername As String, _
    Optional ByVal Linetype As String = "Continuous", _
    Optional ByVal CIdx As Integer = 9, _
    Optional ByVal Plottable As Boolean = True) As Boolean
        Try
            Dim acDoc As Document = GrxCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            If acDoc Is Nothing Then Return False
            Dim acCurDb As Database = acDoc.Database
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acLyrTbl As LayerTable
                acLyrTbl = acTrans.GetObject(acCurDb.LayerTableId, OpenMode.ForRead)
                ' The table is opened for read and upgraded to write only when a record is
                ' actually added.
                If acLyrTbl.Has(Layername) = False Then
                    ' The layer LayerName does not exist so create it
                    Using acDocLock As DocumentLock = acDoc.LockDocument()
                        ' Create a new layer table record and name it
                        Dim acLyrTblRec As New LayerTableRecord
                        acLyrTblRec.Name = Layername
                        ' Set the layer color
                        acLyrTblRec.Color = _
                            GrxCAD.Colors.Color.FromColorIndex(GrxCAD.Colors.ColorMethod.ByAci, CShort(CIdx))
                        ' Set the linetype of the layer
                        Dim acLineTypTbl As LinetypeTable
                        acLineTypTbl = acTrans.GetObject(acCurDb.LinetypeTableId, OpenMode.ForRead)
                        ' An unloaded linetype is skipped, and the new record keeps its default
                        ' linetype.
                        If acLineTypTbl.Has(Linetype) = True Then
                            acLyrTblRec.LinetypeObjectId = acLineTypTbl(Linetype)
                        End If
                        ' set Plottable
                        acLyrTblRec.IsPlottable = Plottable
                        ' Upgrade the layer table so that you can write to it
                        acLyrTbl.UpgradeOpen()
                        ' Append the layer to the Layer Table
                        acLyrTbl.Add(acLyrTblRec)
                        ' The record is registered with the transaction after Add so that the
                        ' commit below persists it.
                        acTrans.AddNewlyCreatedDBObject(acLyrTblRec, True)
                        ' Commit the transaction
                        acTrans.Commit()
                        Return True
                    End Using
                Else
                    Return False
                End If
            End Using
        Catch ex As GrxCAD.Runtime.Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' xOption selects one property set from the Value string: 1 colour as an ACI integer, 2
    ''' linetype if loaded, 3 description, 4 rename, 5 ViewportVisibilityDefault, 6 plottable. A
    ''' missing document or layer does nothing, and an unknown option commits with no change.
    ''' </summary>
    Sub LayerProperty(ByVal xOption As Integer, _
    ByVal Layername As String, _
    ByVal Value As String)
        Dim acDoc As Document = GrxCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        If acDoc Is Nothing Then Exit Sub
        Dim acCurDb As Database = acDoc.Database
        Try
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acLyrTbl As LayerTable
                acLyrTbl = acTrans.GetObject(acCurDb.LayerTableId, OpenMode.ForRead)
                If acLyrTbl.Has(Layername) = True Then
                    Using acDocLock As DocumentLock = acDoc.LockDocument()
                        ' The record is opened for write up front, so each case assigns directly.
                        Dim acLyrTblRec As LayerTableRecord = DirectCast(acTrans.GetObject(acLyrTbl(Layername), OpenMode.ForWrite), LayerTableRecord)
                        Dim acLineTypTbl As LinetypeTable
                        Select Case xOption
                            Case 1 ' Change Color
                                acLyrTblRec.Color = GrxCAD.Colors.Color.FromColorIndex(GrxCAD.Colors.ColorMethod.ByAci, CShort(CInt(Value)))
                            Case 2 ' Change Linetype
                                acLineTypTbl = acTrans.GetObject(acCurDb.LinetypeTableId, OpenMode.ForRead)
                                If acLineTypTbl.Has(Value) = True Then
                                    If Not acLyrTblRec.IsWriteEnabled Then acLyrTblRec.UpgradeOpen()
                                    acLyrTblRec.LinetypeObjectId = acLineTypTbl(Value)
                                End If
                            Case 3 ' Change Description
                                acLyrTblRec.Description = Value
                            Case 4 ' Change Layername
                                ' A rename to a name already in the table is skipped, so two
                                ' records never share a name.
                                If acLyrTbl.Has(Value) = False Then acLyrTblRec.Name = Value
                            Case 5 ' Frozen in Viewports New Layers
                                ' Only the exact text "True" sets the flag; "true", "1" or an
                                ' empty string all give False.
                                If Value = "True" Then acLyrTblRec.ViewportVisibilityDefault = True _
                                Else acLyrTblRec.ViewportVisibilityDefault = False
                            Case 6 ' Plottable
                                If Value = "True" Then acLyrTblRec.IsPlottable = True _
                                Else acLyrTblRec.IsPlottable = False
                        End Select
                        acTrans.Commit()
                    End Using
                End If
            End Using
        Catch ex As GrxCAD.Runtime.Exception
        End Try
    End Sub

    ''' <summary>
    ''' xOption picks the flags: 1 off, 2 frozen, 3 off and frozen, 4 locked, 5 off and locked, 6
    ''' locked and frozen, 7 all three. Disable True sets them and False clears them. Other values
    ''' change nothing.
    ''' </summary>
    Sub LayerChange(ByVal xOption As Integer, _
    ByVal Layername As String, _
    ByVal Disable As Boolean)
        Dim acDoc As Document = GrxCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        If acDoc Is Nothing Then Exit Sub
        Dim acCurDb As Database = acDoc.Database
        Dim CurrLayer As String = ""
        ' The current layer name is read before the transaction so the freeze steps can refuse to
        ' freeze it.
        CurrLayer = CStr(GrxCAD.ApplicationServices.Application.GetSystemVariable("CLAYER"))
        Try
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acLyrTbl As LayerTable
                acLyrTbl = acTrans.GetObject(acCurDb.LayerTableId, OpenMode.ForRead)
                If acLyrTbl.Has(Layername) = True Then
                    Using acDocLock As DocumentLock = acDoc.LockDocument()
                        Dim acLyrTblID As ObjectId = acLyrTbl(Layername)
                        Dim acLyrTblRec As LayerTableRecord = DirectCast(acTrans.GetObject(acLyrTblID, OpenMode.ForWrite), LayerTableRecord)
                        Select Case xOption
                            Case 1
                                acLyrTblRec.IsOff = Disable
                            Case 2
                                ' The name check ignores case. Only freezing the current layer is
                                ' blocked, with a system-modal message; thawing it proceeds.
                                If CurrLayer.ToLower = Layername.ToLower And Disable = True Then
                                    MsgBox(txFreezeCurrent, MsgBoxStyle.SystemModal)
                                Else
                                    acLyrTblRec.IsFrozen = Disable
                                End If
                            Case 3
                                acLyrTblRec.IsOff = Disable
                                If CurrLayer.ToLower = Layername.ToLower And Disable = True Then
                                    MsgBox(txFreezeCurrent, MsgBoxStyle.SystemModal)
                                Else
                                    acLyrTblRec.IsFrozen = Disable
                                End If
                            Case 4
                                acLyrTblRec.IsLocked = Disable
                            Case 5
                                acLyrTblRec.IsOff = Disable
                                acLyrTblRec.IsLocked = Disable
                            Case 6
                                acLyrTblRec.IsLocked = Disable
                                If CurrLayer.ToLower = Layername.ToLower And Disable = True Then
                                    MsgBox(txFreezeCurrent, MsgBoxStyle.SystemModal)
                                Else
                                    acLyrTblRec.IsFrozen = Disable
                                End If
                            Case 7
                                acLyrTblRec.IsOff = Disable
                                acLyrTblRec.IsLocked = Disable
                                ' The other flags still apply. For example, LayerChange(7, current
                                ' layer, True) turns the layer off and locks it but leaves it
                                ' thawed.
                                If CurrLayer.ToLower = Layername.ToLower And Disable = True Then
                                    MsgBox(txFreezeCurrent, MsgBoxStyle.SystemModal)
                                Else
                                    acLyrTblRec.IsFrozen = Disable
                                End If
                        End Select
                        ' One commit per call applies all flags chosen by the option together.
                        acTrans.Commit()
                    End Using
                End If
            End Using
        Catch ex As GrxCAD.Runtime.Exception
        End Try
    End Sub

End Module
