' Layer helpers for the active BricsCAD drawing: they check whether a layer exists, build a
' missing one from a layer definition table read from an XML file, set its properties and its
' on/off, frozen and locked states, and make it current. SetCurrentLayer drives the chain:
' CheckLayer either turns on and unlocks an existing layer, or looks the name up in the XML table
' and builds the layer with CreateLayer, LayerProperty and LayerChange. The loaded DataSet is
' shared through LayerXml, which GetLayerXml fills on first need. Drawing access goes through
' transactions on the active document, and most helpers swallow exceptions, so failure shows only
' as a False result or no change.
Imports System.IO
Imports System.Data
Imports Teigha.DatabaseServices
Imports Bricscad.EditorInput
Imports Bricscad.ApplicationServices

Module basLayertools

    ''' <summary>
    ''' Returns True and touches no state; it has no declared return type, so the result is an
    ''' Object.
    ''' </summary>
    Public Function Init()
        Init = True


    End Function

    ''' <summary>
    ''' Makes a layer current, creating it from the XML definitions first if needed; returns False
    ''' when no document is open, the layer is neither present nor defined, or any step throws.
    ''' </summary>
    Public Function SetCurrentLayer(LayerName As String) As Boolean
        Dim adoDoc As Document = Application.DocumentManager.MdiActiveDocument

        If adoDoc Is Nothing Then Return False


        Try
            ' For an existing layer, CheckLayer turns it on and unlocks it; LayerChange option 3
            ' with Disable False then turns it on and thaws it, because a frozen layer cannot be
            ' made current.
            If CheckLayer(LayerName) = True Then
                'LayerChange
                LayerChange(3, LayerName, False)
                'CurrentLayer
                Dim db As Database = adoDoc.Database
                Using tr As Transaction = db.TransactionManager.StartTransaction
                    ' The document lock is taken because Clayer writes to the database, which may
                    ' happen outside a command.
                    Using docLock = adoDoc.LockDocument

                        Dim lyrtbl As LayerTable = tr.GetObject(db.LayerTableId, OpenMode.ForRead)
                        db.Clayer = lyrtbl(LayerName)
                        tr.Commit()
                    End Using
                End Using
                Return True
            End If

        Catch ex As Exception

        End Try
        Return False

    End Function

    ''' <summary>
    ''' Returns True when the layer already exists or a definition row for it was found, False when
    ''' there is no matching row or an error occurs. With NoChanges True, an existing layer is only
    ''' checked.
    ''' </summary>
    Public Function CheckLayer(LayerName As String, Optional MyDoc As Object = Nothing, Optional NoChanges As Boolean = False) As Boolean

        'NoChnges True : An existing layer will just be checked to exist

        Debug.Print("CheckLayer: " & Now.ToString())

        If IsLayerExist(LayerName) Then
            If NoChanges = False Then
                ' Option 5 with Disable False turns the layer on and unlocks it, so a call with
                ' default arguments may undo a user's off or locked setting.
                LayerChange(5, LayerName, False)
            End If
            Return True
        End If

        Dim dRows() As DataRow


        ' The table is loaded lazily; an empty DataSet, for example after a missing file, triggers
        ' another load attempt on every call.
        If LayerXml Is Nothing Then
            GetLayerXml()
        ElseIf LayerXml.Tables.Count = 0 Then
            GetLayerXml()
        End If


        Try


            ' Single quotes are doubled so the name stays one string literal in the filter: a name
            ' like O'Neil becomes 'O''Neil'.
            dRows = LayerXml.Tables(0).Select("Layername like '" & Replace(LayerName, "'", "''") & "'")

            If dRows.Count > 0 Then

                ' Only the first matching row is used; Color is passed on as an ACI index and
                ' Linetype as a name that CreateLayer applies only if it is already loaded.
                Dim ColorIdx As Integer = dRows(0)("Color")
                Dim LineType As String = dRows(0)("Linetype")


                ' Properties and states are applied only when this call created the layer; the
                ' plot flag True passed here is then overwritten from the Plottable column.
                If CreateLayer(LayerName, LineType, ColorIdx, True) Then

                    ' Aktivere properties
                    If IsDBNull(dRows(0)("Plottable")) Then
                        ' A missing Plottable value makes the layer non-plottable.
                        LayerProperty(6, LayerName, "False")
                    Else
                        LayerProperty(6, LayerName, dRows(0)("Plottable"))
                    End If

                    If Not IsDBNull(dRows(0)("FrozenViewport")) Then
                        LayerProperty(5, LayerName, dRows(0)("FrozenViewport"))
                    End If
                    If Not IsDBNull(dRows(0)("Description")) Then
                        LayerProperty(3, LayerName, dRows(0)("Description"))
                    End If

                    If Not IsDBNull(dRows(0)("Frozen")) Then
                        ' Column values are compared with the exact text True; any other text
                        ' takes the else branch.
                        If dRows(0)("Frozen") = "True" Then
                            LayerChange(2, LayerName, True)
                        Else
                            LayerChange(2, LayerName, False)
                        End If

                    End If

                    If Not IsDBNull(dRows(0)("LayerOn")) Then
                        ' The on flag is inverted for LayerChange, whose Disable means off:
                        ' LayerOn True passes False, so IsOff becomes False.
                        If dRows(0)("LayerOn") = "True" Then
                            LayerChange(1, LayerName, False)

                        Else
                            LayerChange(1, LayerName, True)
                        End If
                    End If
                    If Not IsDBNull(dRows(0)("Locked")) Then
                        If dRows(0)("Locked") = "True" Then
                            LayerChange(4, LayerName, True)
                        Else
                            LayerChange(4, LayerName, False)
                        End If

                    End If
                End If
                Return True
            Else
                Return False
            End If
        Catch ex As Exception

            ' Any failure, including a table without the expected columns, gives False.
            Return False
        End Try



    End Function

    ''' <summary>
    ''' Read-only lookup in the active drawing's layer table; the transaction is disposed without a
    ''' commit, which is enough for reading, and a missing document or any error gives False.
    ''' </summary>
    Public Function IsLayerExist(LayerName As String) As Boolean

        Try
            Dim db As Database
            Dim adoDoc As Document = Application.DocumentManager.MdiActiveDocument
            If adoDoc Is Nothing Then Return False
            db = adoDoc.Database

            Using tr As Transaction = db.TransactionManager.StartTransaction
                Dim lyrTbl As LayerTable = tr.GetObject(db.LayerTableId, OpenMode.ForRead)
                If lyrTbl.Has(LayerName) Then
                    Return True
                Else
                    Return False
                End If
            End Using

        Catch ex As Exception
            Return False
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Replaces LayerXml with a fresh DataSet before loading, so a failed or skipped read leaves it
    ''' empty rather than holding older data.
    ''' </summary>
    Sub GetLayerXml()
        LayerXml = New DataSet

        Try

            ' Check om det ikke er defineret en anden i MBA-TOols setupen
            Dim LayerFile As String = AppPathTools & "\CALDATEC-Layers.xml"
            Dim LFile As String
            ' A non-empty registry path that points to an existing file overrides the default file
            ' in the tools folder; if neither file exists the DataSet stays empty.
            LFile = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\MBA-Tools\clsLayers\XmlFile")

            If LFile <> "" Then
                If File.Exists(LFile) Then LayerFile = LFile
            End If

            If File.Exists(LayerFile) Then

                LayerXml.ReadXml(LayerFile)

            End If
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Adds a layer record with the given linetype, ACI color (default 9) and plot flag. It returns
    ''' False when the layer already exists, no document is open or anything throws, so True means
    ''' this call created the layer.
    ''' </summary>
    Public Function CreateLayer(Layername As String, Optional Linetype As String = "Continuous", Optional CIdx As Integer = 9, Optional Plottable As Boolean = True) As Boolean


        ' Opretter arbejds lag såfremt det ikke eksistere
        Try

            Dim adoDoc As Document = Application.DocumentManager.MdiActiveDocument
            If adoDoc Is Nothing Then Return False
            Dim db As Database = adoDoc.Database



            Using tr As Transaction = db.TransactionManager.StartTransaction
                Dim lyrTbl As LayerTable = tr.GetObject(db.LayerTableId, OpenMode.ForRead)
                If Not lyrTbl.Has(Layername) Then

                    ' The lock is taken only on the branch that writes.
                    Using docLock = adoDoc.LockDocument


                        Dim newLayers As LayerTableRecord
                        newLayers = New LayerTableRecord
                        newLayers.Name = Layername

                        newLayers.Color = Teigha.Colors.Color.FromColorIndex(Teigha.Colors.ColorMethod.ByAci, CIdx)


                        ' linetype handling - shoud be transfered to ANT-Convert
                        Dim ltt As LinetypeTable

                        ltt = tr.GetObject(db.LinetypeTableId, OpenMode.ForRead)
                        ' An unknown linetype is not loaded here; the layer keeps the record's
                        ' default linetype.
                        If ltt.Has(Linetype) Then
                            newLayers.LinetypeObjectId = ltt(Linetype)
                        End If
                        newLayers.IsPlottable = Plottable


                        ' The table was opened for read, so it is upgraded before Add;
                        ' AddNewlyCreatedDBObject hands the new record to the transaction so
                        ' Commit stores it.
                        lyrTbl.UpgradeOpen()
                        lyrTbl.Add(newLayers)
                        tr.AddNewlyCreatedDBObject(newLayers, True)

                        tr.Commit()
                        Return True
                    End Using
                Else
                    Return False
                End If

            End Using



        Catch ex As Exception
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Sets one property of an existing layer from a string value: 1 ACI color, 2 linetype (only if
    ''' loaded), 3 description, 4 new name, 5 default viewport visibility, 6 plot flag. Nothing
    ''' happens if the layer is absent.
    ''' </summary>
    Public Sub LayerProperty(xOption As Integer, Layername As String, Value As String)
        Dim adoDoc As Document = Application.DocumentManager.MdiActiveDocument
        If adoDoc Is Nothing Then Exit Sub
        Dim db As Database

        db = adoDoc.Database

        Try
            Using tr As Transaction = db.TransactionManager.StartTransaction

                Dim lyrTbl As LayerTable = tr.GetObject(db.LayerTableId, OpenMode.ForRead)
                If lyrTbl.Has(Layername) Then


                    Using docLock = adoDoc.LockDocument
                        Dim lyr As LayerTableRecord
                        lyr = tr.GetObject(lyrTbl.Item(Layername), OpenMode.ForWrite)

                        Select Case xOption


                            Case 1
                                ' CInt throws on non-numeric text; the exception is caught below
                                ' and nothing is committed.
                                lyr.Color = Teigha.Colors.Color.FromColorIndex(Teigha.Colors.ColorMethod.ByAci, CInt(Value))


                            Case 2

                                Dim ltt As LinetypeTable
                                ltt = tr.GetObject(db.LinetypeTableId, OpenMode.ForRead)
                                If ltt.Has(Value) Then
                                    If Not lyr.IsWriteEnabled Then lyr.UpgradeOpen()
                                    lyr.LinetypeObjectId = ltt(Value)
                                End If




                                ' ANT-Convert composed name 20080418
                            Case 3
                                lyr.Description = Value

                                ' ANT-Kan-Start - LayerName 20080422
                            Case 4
                                ' Renaming is skipped when the target name is already in the
                                ' table.
                                If Not lyrTbl.Has(Value) Then
                                    lyr.Name = Value
                                End If

                            Case 5
                                ' Only the exact text True sets the flag; any other value clears
                                ' it.
                                If Value = "True" Then
                                    lyr.ViewportVisibilityDefault = True
                                Else
                                    lyr.ViewportVisibilityDefault = False
                                End If


                            Case 6
                                If Value = "True" Then
                                    lyr.IsPlottable = True
                                Else
                                    lyr.IsPlottable = False
                                End If

                        End Select

                        ' An unknown option code still commits, leaving the layer unchanged.
                        tr.Commit()

                    End Using

                End If
            End Using


        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Sets layer states where Disable True means off, frozen or locked: 1 off, 2 frozen, 3 off and
    ''' frozen, 4 locked, 5 off and locked, 6 locked and frozen, 7 all three. Unknown codes change
    ''' nothing.
    ''' </summary>
    Public Sub LayerChange(xOption As Integer, Layername As String, Disable As Boolean)
        Dim adoDoc As Document = Application.DocumentManager.MdiActiveDocument
        If adoDoc Is Nothing Then Exit Sub
        Dim db As Database
        Dim ClayerName As String

        db = adoDoc.Database
        ' The current layer name is read up front so the freeze guard can compare it
        ' case-insensitively with the target.
        ClayerName = Application.GetSystemVariable("CLAYER")

        Try
            Using tr As Transaction = db.TransactionManager.StartTransaction

                Dim lyrTbl As LayerTable = tr.GetObject(db.LayerTableId, OpenMode.ForRead)
                If lyrTbl.Has(Layername) Then

                    Using docLock = adoDoc.LockDocument

                        Dim LayerId As ObjectId = lyrTbl(Layername)
                        Dim lyr As LayerTableRecord = tr.GetObject(LayerId, OpenMode.ForWrite)


                        Select Case xOption


                            Case 1
                                lyr.IsOff = Disable

                            Case 2
                                ' The current layer cannot be frozen, so the user gets a message
                                ' instead. The other states of the option are still applied:
                                ' option 3 on the current layer turns it off but leaves it thawed.
                                If ClayerName.ToLower = Layername.ToLower And Disable = True Then
                                    MsgBox(basCADComDotNET.txFreezeCurrent, MsgBoxStyle.SystemModal)
                                Else
                                    lyr.IsFrozen = Disable
                                End If


                            Case 3
                                lyr.IsOff = Disable
                                If ClayerName.ToLower = Layername.ToLower And Disable = True Then
                                    MsgBox(basCADComDotNET.txFreezeCurrent, MsgBoxStyle.SystemModal)
                                Else
                                    lyr.IsFrozen = Disable
                                End If


                            Case 4
                                lyr.IsLocked = Disable

                            Case 5
                                lyr.IsOff = Disable
                                lyr.IsLocked = Disable

                            Case 6
                                lyr.IsLocked = Disable
                                If ClayerName.ToLower = Layername.ToLower And Disable = True Then
                                    MsgBox(basCADComDotNET.txFreezeCurrent, MsgBoxStyle.SystemModal)
                                Else
                                    lyr.IsFrozen = Disable
                                End If
                            Case 7
                                lyr.IsOff = Disable
                                lyr.IsLocked = Disable
                                If ClayerName.ToLower = Layername.ToLower And Disable = True Then
                                    MsgBox(basCADComDotNET.txFreezeCurrent, MsgBoxStyle.SystemModal)
                                Else
                                    lyr.IsFrozen = Disable
                                End If
                        End Select

                        tr.Commit()

                    End Using

                End If
            End Using


        Catch ex As Exception

        End Try


    End Sub

End Module
