Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.Colors

Module basLayertools

    Public Function Init()

        Init = True

    End Function

    Public Function SetCurrentLayer(ByVal LayerName As String) As Boolean

        ' ====================================================================================================
        ' Description | Sets the current layer with layername
        ' ----------------------------------------------------------------------------------------------------
        ' Parameter   | LayerName : String - name of the layer to set to current
        ' Returns     | Bool; True if successful
        ' Date        | 28.03.2011
        ' ====================================================================================================

        ' GetDataBase
        Dim xDoc As ZwSoft.ZwCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument

        If xDoc Is Nothing Then
            ' No drawing open
            Return False
        End If

        Try

            ' CheckLayer creates the layer from the XML if it is missing. If the layer is in
            ' neither the drawing nor the XML, nothing is changed and the function returns False.
            If CheckLayer(LayerName, , False) = True Then

                ' on/thaw layer
                LayerChange(xLayerChange.LayerOn, LayerName, False)

                Dim db As Database = xDoc.Database

                Using t As Transaction = db.TransactionManager.StartTransaction()
                    ' The document lock is taken before anything is written and is held until the
                    ' commit.
                    Using lockDoc As DocumentLock = xDoc.LockDocument()
                        Dim layerTable As LayerTable = t.GetObject(db.LayerTableId, OpenMode.ForRead)
                        ' The indexer needs the layer to exist, which CheckLayer has just made
                        ' sure of.
                        db.Clayer = layerTable(LayerName)
                        t.Commit()
                    End Using
                End Using

                Return True
            End If
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
        End Try

        ' Reached when the layer could not be provided or a ZWCAD runtime exception was swallowed.
        Return False

    End Function

    ''' <summary>
    ''' Uberprüft und erstellt einen Layer, wenn er nicht vorhanden ist
    ''' </summary>
    ''' <param name="LayerName">Name des Layers für den Test</param>
    ''' <param name="MyDoc">Zu verwendendes (falsches ?) Dokument</param>
    Public Function CheckLayer(ByVal LayerName As String, _
                               Optional ByVal MyDoc As Object = Nothing, _
                               Optional ByVal NoChanges As Boolean = False) As Boolean

        ' ====================================================================================================
        ' Description | Checks the specified layer, if its there otherwise create it from CALDATEC-Layers.xml
        ' ----------------------------------------------------------------------------------------------------
        ' Parameter   | LayerName: String, Name of the Layer
        '             | MyDoc    : Object, actual used document
        ' Returns     | Bool; True if done without error
        ' Date        | 09.03.2011
        '    Geändert | 02.05.2011
        ' ====================================================================================================

        System.Diagnostics.Debug.Print("CheckLayer: " & Now.ToString)

        ' Test if layer allready exist
        If IsLayerExist(LayerName) = True Then

            ' Turn the layer on and unlock it
            If NoChanges = False Then LayerChange(xLayerChange.OnOffLocked, LayerName, False)
            Return True

        Else

            ' Layer existiert nicht, nun xml file zur kontrolle laden
            Dim curRows() As System.Data.DataRow

            ' The XML is reloaded when it was never loaded or when it loaded with no tables, so a
            ' missing file is looked for again on every call for an unknown layer.
            If Common.LayerXml Is Nothing Then
                ' Layer Data laden
                GetLayerXml()
            Else
                If Common.LayerXml.Tables.Count = 0 Then GetLayerXml()
            End If

            ' Layer in der xml Datei ermitteln
            Try
                ' Quotes are doubled so a name like A'B becomes 'A''B' and the filter stays valid.
                ' LIKE makes * and % in the name act as wildcards. Only the first matching row is
                ' used.
                curRows = Common.LayerXml.Tables(0).Select("Layername like '" & Replace(LayerName, "'", "''") & "'")
                If curRows.Count > 0 Then
                    Dim ColorIdx As Integer = CInt(curRows(0)("Color"))
                    Dim Linetyp As String = CStr(curRows(0)("Linetype"))

                    ' erstelle Layer ...
                    If CreateLayer(LayerName, Linetyp, ColorIdx, True) = True Then

                        ' Properties setzen
                        If IsDBNull(curRows(0)("Plottable")) Then
                            ' Wenn nichts im Wert steht, hat die änderung in der XML-Datei verzögert gewirkt und der 
                            ' Layer musste plotfähig sein, erst der zweite Aufruf hat den Layer anders eingestellt.
                            LayerProperty(xLayerProperty.Plottable, LayerName, "False")
                        Else
                            ' Only the exact text "True" keeps the layer plottable. Any other
                            ' value makes it non-plottable.
                            LayerProperty(xLayerProperty.Plottable, LayerName, CStr(curRows(0)("Plottable")))
                        End If

                        ' Empty columns leave the new layer's defaults untouched.
                        If Not IsDBNull(curRows(0)("FrozenViewport")) Then LayerProperty(xLayerProperty.FrozenViewport, LayerName, CStr(curRows(0)("FrozenViewport")))
                        If Not IsDBNull(curRows(0)("Description")) Then LayerProperty(xLayerProperty.Description, LayerName, CStr(curRows(0)("Description")))

                        ' Layer status setzen
                        If Not IsDBNull(curRows(0)("Frozen")) Then
                            ' A frozen request is refused with a message when the layer is the
                            ' current one.
                            If curRows(0)("Frozen") = "True" Then LayerChange(xLayerChange.Frozen, LayerName, True) Else LayerChange(xLayerChange.Frozen, LayerName, False)
                        End If

                        If Not IsDBNull(curRows(0)("LayerOn")) Then
                            ' The column is inverted: LayerOn "True" passes Disable = False, which
                            ' switches the layer on.
                            If curRows(0)("LayerOn") = "True" Then LayerChange(xLayerChange.OnOff, LayerName, False) Else LayerChange(xLayerChange.OnOff, LayerName, True)
                        End If

                        If Not IsDBNull(curRows(0)("Locked")) Then
                            If curRows(0)("Locked") = "True" Then LayerChange(xLayerChange.Locked, LayerName, True) Else LayerChange(xLayerChange.Locked, LayerName, False)
                        End If

                    End If

                    ' Returns True whenever an XML row matched, even if CreateLayer returned
                    ' False.
                    Return True ' Layer exist now or allready exist

                Else
                    ' Also reached when the XML has no matching row.
                    Return False ' layer is neither in the drawing or xml file
                End If

            Catch ex As System.Exception
                Return False ' Something went wrong
            End Try

        End If

    End Function

    Public Function IsLayerExist(ByVal LayerName As String) As Boolean

        ' ====================================================================================================
        ' Description | Checks layername existence
        ' ----------------------------------------------------------------------------------------------------
        ' Parameter   | LayerName : String - name of the layer to check
        ' Returns     | Bool, True if Layer exist
        ' Date        | 09.03.2011
        ' ====================================================================================================

        Try

            Dim doc As ZwSoft.ZwCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument

            If doc Is Nothing Then
                ' no drawing open
                Return False
            End If

            Dim db As Database = doc.Database

            Using t As Transaction = db.TransactionManager.StartTransaction()
                Dim layerTab As LayerTable = t.GetObject(db.LayerTableId, OpenMode.ForRead)

                ' The transaction is left without a commit because nothing was changed.
                If layerTab.Has(LayerName) = True Then
                    ' layer exist
                    Return True
                Else
                    ' layer nicht vorhanden
                    Return False
                End If

            End Using

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            ' Only ZWCAD runtime exceptions are mapped to False.
            Return False
        End Try


    End Function

    Public Sub GetLayerXml()

        ' ====================================================================================================
        ' Description | Loads the layer definitions as dataset
        ' ----------------------------------------------------------------------------------------------------
        ' Date        | 09.03.2011
        '    Geändert | 02.05.2011
        ' ====================================================================================================

        Common.LayerXml = New DataSet

        Dim XMLData As String
        Dim XMLFile As String

        Try

            XMLFile = AppPathTools & "\CALDATEC-Layers.xml"

            ' ist ein xml im Registry konfiguriert ?
            XMLData = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\MBA-Tools\clsLayers\XmlFile")

            ' The registry path wins only when it is set and the file exists. Otherwise the file
            ' next to the add-in is used.
            If Not XMLData = "" Then
                If System.IO.File.Exists(XMLData) Then
                    XMLFile = XMLData
                End If
            End If

            If System.IO.File.Exists(XMLFile) Then
                Common.LayerXml.ReadXml(XMLFile)
            Else
                ' xml datei layers fehlt
            End If

        Catch ex As System.Exception
            ' ignore errors
            Common.LayerXml = New DataSet
        End Try

    End Sub

    ''' <summary>
    ''' Defaults are ACI colour 9, linetype Continuous, plottable. Returns False when the layer
    ''' already exists, when no drawing is open, or on a runtime error.
    ''' </summary>
    Public Function CreateLayer(ByVal Layername As String, Optional ByVal Linetype As String = "Continuous", Optional ByVal CIdx As Integer = 9, Optional ByVal Plottable As Boolean = True) As Boolean

        ' ====================================================================================================
        ' Description | Creates a new layer with params
        ' ----------------------------------------------------------------------------------------------------
        ' Parameter   | Layername : String
        '             | Linetype  : String
        '             | Cidx      : Integer
        '             | Plottable : Boolean        
        ' Returns     | Bool; True if successfully
        ' Date        | 02.03.2011
        '    Geändert | 17.03.2011
        ' ====================================================================================================


        Try

            Dim doc As ZwSoft.ZwCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument

            If doc Is Nothing Then
                ' No drawing open
                Return False
            End If

            Dim db As Database = doc.Database

            Using t As Transaction = db.TransactionManager.StartTransaction()
                Dim layerTab As LayerTable = t.GetObject(db.LayerTableId, OpenMode.ForRead)

                If Not layerTab.Has(Layername) Then
                    ' Create Layer
                    Using lockDoc As DocumentLock = doc.LockDocument()
                        Dim tr As New LayerTableRecord

                        tr.Name = Layername
                        ' CIdx is an AutoCAD Color Index, 0 to 256.
                        tr.Color = ZwSoft.ZwCAD.Colors.Color.FromColorIndex(ZwSoft.ZwCAD.Colors.ColorMethod.ByAci, CIdx)

                        Dim Tlt As LinetypeTable = t.GetObject(db.LinetypeTableId, OpenMode.ForRead)
                        ' A linetype that is not loaded is skipped, and the record keeps its
                        ' default linetype.
                        If Tlt.Has(Linetype) Then tr.LinetypeObjectId = Tlt(Linetype)
                        tr.IsPlottable = Plottable

                        ' The table was opened for read. It must be upgraded before Add, or Add
                        ' throws.
                        layerTab.UpgradeOpen()
                        layerTab.Add(tr)
                        ' The new record has to be registered with the transaction after Add and
                        ' before Commit.
                        t.AddNewlyCreatedDBObject(tr, True)
                        t.Commit()

                        Return True
                    End Using
                Else
                    ' Layer existiert
                    Return False
                End If

            End Using

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Layer Properties ändern
    ''' </summary>
    ''' <param name="xOption">Art der änderung aus xLayerProperty</param>
    ''' <param name="Layername">Name des Layers dessen Eigenschaften zu ändern sind</param>
    ''' <param name="Value">Neuer Wert</param>
    Public Sub LayerProperty(ByVal xOption As Integer, ByVal Layername As String, ByVal Value As String)
        ' ====================================================================================================
        ' Description | Change Layer Properties by option
        ' ----------------------------------------------------------------------------------------------------
        ' Parameter   | xOption: xLayerProperty
        '             | Layername: String
        '             | Value: String
        ' Date        | 03.01.2011
        ' ====================================================================================================

        Dim doc As ZwSoft.ZwCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument

        If doc Is Nothing Then
            ' no drawing open

        Else

            Dim db As Database = doc.Database

            Try

                Using t As Transaction = db.TransactionManager.StartTransaction()
                    Dim layerTab As LayerTable = t.GetObject(db.LayerTableId, OpenMode.ForRead)

                    If layerTab.Has(Layername) Then
                        Using lockDoc As DocumentLock = doc.LockDocument()
                            Dim tr As LayerTableRecord = t.GetObject(layerTab(Layername), OpenMode.ForWrite)

                            Select Case xOption
                                Case xLayerProperty.Farbe ' Change color
                                    ' Value must be the text of an ACI number, for example "1".
                                    tr.Color = ZwSoft.ZwCAD.Colors.Color.FromColorIndex(ZwSoft.ZwCAD.Colors.ColorMethod.ByAci, CInt(Value))

                                Case xLayerProperty.Linientyp  ' Change LineType

                                    Dim Tlt As LinetypeTable = t.GetObject(db.LinetypeTableId, OpenMode.ForRead)
                                    If Tlt.Has(Value) Then
                                        If Not tr.IsWriteEnabled Then tr.UpgradeOpen()
                                        tr.LinetypeObjectId = Tlt(Value)
                                    End If

                                Case xLayerProperty.Description  ' Description
                                    tr.Description = Value

                                Case xLayerProperty.Layername   ' Rename Layer

                                    ' A rename onto a name that is already taken is ignored
                                    ' without notice.
                                    If Not layerTab.Has(Value) Then
                                        tr.Name = Value
                                    End If

                                Case xLayerProperty.FrozenViewport
                                    ' Only the exact text "True" sets the flag; any other value
                                    ' clears it.
                                    If Value = "True" Then
                                        tr.ViewportVisibilityDefault = True
                                    Else
                                        tr.ViewportVisibilityDefault = False
                                    End If

                                Case xLayerProperty.Plottable
                                    If Value = "True" Then
                                        tr.IsPlottable = True
                                    Else
                                        tr.IsPlottable = False
                                    End If

                            End Select

                            ' Commits even when xOption matched no case, which leaves the layer
                            ' unchanged.
                            t.Commit()
                        End Using
                    End If
                End Using

            Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Layer Status ändern
    ''' </summary>
    ''' <param name="xOption">Art der Änderung von xLayerChange</param>
    ''' <param name="Layername">Name des Layers</param>
    ''' <param name="Disable">Wert der Eigenschaft, fall False wird enabled => On, Unlock</param>
    Public Sub LayerChange(ByVal xOption As Integer, ByVal Layername As String, ByVal Disable As Boolean)
        ' ====================================================================================================
        ' Description | Change Layer Property
        ' ----------------------------------------------------------------------------------------------------
        ' Parameter   | xOption: xLayerChange
        '             | Layername: String
        '             | Disable: Boolean
        ' Date        | 03.01.2011
        ' ====================================================================================================

        Dim doc As ZwSoft.ZwCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument

        If doc Is Nothing Then
            ' no drawing open
            Exit Sub
        Else

            Dim db As Database = doc.Database
            ' CLAYER is read before the transaction, so the current-layer checks below use the
            ' state at call time.
            Dim CurrentLayer As String = Application.GetSystemVariable("CLAYER")

            Try
                Using t As Transaction = db.TransactionManager.StartTransaction()
                    Dim layerTab As LayerTable = t.GetObject(db.LayerTableId, OpenMode.ForRead)

                    ' Layer must exist
                    If layerTab.Has(Layername) Then
                        Using lockDoc As DocumentLock = doc.LockDocument()
                            Dim LayID As ZwSoft.ZwCAD.DatabaseServices.ObjectId = layerTab.Item(Layername)
                            Dim LayerTabRec As LayerTableRecord = t.GetObject(LayID, OpenMode.ForWrite)

                            Select Case xOption
                                Case xLayerChange.OnOff
                                    ' Layer On /Off
                                    LayerTabRec.IsOff = Disable 'True: ausschalten 'False: einschalten

                                Case xLayerChange.Frozen
                                    ' Layer einfrieren (Layer Prüfen!!!(Werkzeug 2)
                                    If CurrentLayer.ToLower = Layername.ToLower And Disable = True Then
                                        MsgBox(txFreezeCurrent, MsgBoxStyle.SystemModal)
                                    Else
                                        LayerTabRec.IsFrozen = Disable 'True: einfrieren 'False: tauen
                                    End If

                                Case xLayerChange.LayerOn
                                    ' Layer einschalten (Im gleichen Fenster wird bei eingefrorene Ebene
                                    '                unkommtiert das einfrieren aufgehoben!!!(Werkzeug 2)
                                    LayerTabRec.IsOff = Disable 'True: ausschalten 'False: einschalten
                                    If CurrentLayer.ToLower = Layername.ToLower And Disable = True Then
                                        MsgBox(txFreezeCurrent, MsgBoxStyle.SystemModal)
                                    Else
                                        ' unfreeze
                                        LayerTabRec.IsFrozen = Disable 'True: einfrieren 'False: tauen
                                    End If

                                Case xLayerChange.Locked
                                    ' Layer sperren
                                    LayerTabRec.IsLocked = Disable

                                ' This option leaves the frozen state unchanged.
                                Case xLayerChange.OnOffLocked
                                    ' Layer on/off/lock
                                    LayerTabRec.IsOff = Disable
                                    LayerTabRec.IsLocked = Disable

                                Case xLayerChange.LockedFrozen
                                    ' Layer locked/frozen
                                    LayerTabRec.IsLocked = Disable
                                    ' Layer einfrieren (Layer Prüfen!!!(Werkzeug 2)
                                    If CurrentLayer.ToLower = Layername.ToLower And Disable = True Then
                                        MsgBox(txFreezeCurrent, MsgBoxStyle.SystemModal)
                                    Else
                                        LayerTabRec.IsFrozen = Disable 'True: einfrieren 'False: tauen
                                    End If

                                ' Sets off, locked and frozen together. Only the freeze is skipped
                                ' for the current layer.
                                Case xLayerChange.CFL
                                    ' On/Off/Lock/Frozen
                                    LayerTabRec.IsOff = Disable
                                    LayerTabRec.IsLocked = Disable

                                    If CurrentLayer.ToLower = Layername.ToLower And Disable = True Then
                                        MsgBox(txFreezeCurrent, MsgBoxStyle.SystemModal)
                                    Else
                                        LayerTabRec.IsFrozen = Disable
                                    End If 'True: einfrieren 'False: tauen

                            End Select

                            t.Commit()
                        End Using
                    End If
                End Using


            Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            End Try

        End If

    End Sub

End Module
