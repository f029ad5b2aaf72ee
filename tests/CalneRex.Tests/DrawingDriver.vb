Imports System.Reflection
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Geometry
Imports ZwcadStandin

''' <summary>
''' Helpers of the command and palette tests: a layout viewport, a block to pick, modal dialogs
''' and tool strip clicks as a user makes them.
''' </summary>
Public MustInherit Class DrawingDriver

    ''' <summary>Switches to Layout1, adds a floating viewport at the scale and makes it active (CVPORT).</summary>
    Protected Shared Function MakeViewport(scale As Double) As ObjectId
        LayoutManager.Current.CurrentLayout = "Layout1"
        Dim vp As New Viewport()
        Using tr As Transaction = Db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = CType(tr.GetObject(Db.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim ps As BlockTableRecord = CType(tr.GetObject(bt(BlockTableRecord.PaperSpace), OpenMode.ForWrite), BlockTableRecord)
            vp.CenterPoint = New Point3d(200, 150, 0)
            vp.Width = 200
            vp.Height = 100
            ps.AppendEntity(vp)
            tr.AddNewlyCreatedDBObject(vp, True)
            vp.CustomScale = scale
            tr.Commit()
        End Using
        Application.SetSystemVariable("CVPORT", vp.Number)
        Return vp.ObjectId
    End Function

    ''' <summary>The viewport (read at once).</summary>
    Protected Shared Function ReadViewport(id As ObjectId) As Viewport
        Using tr As Transaction = Db.TransactionManager.StartTransaction()
            Return CType(tr.GetObject(id, OpenMode.ForRead), Viewport)
        End Using
    End Function

    ''' <summary>True when the layer is frozen in the viewport only (VP freeze, not the layer's own flag).</summary>
    Protected Shared Function FrozenInViewport(vpId As ObjectId, layerName As String) As Boolean
        Return ReadViewport(vpId).IsLayerFrozenInViewport(Layer(layerName).ObjectId)
    End Function

    Protected Shared Function HasDimStyle(name As String) As Boolean
        Using tr As Transaction = Db.TransactionManager.StartTransaction()
            Return CType(tr.GetObject(Db.DimStyleTableId, OpenMode.ForRead), DimStyleTable).Has(name)
        End Using
    End Function

    ''' <summary>The multileader style of that name, or Nothing.</summary>
    Protected Shared Function MLeaderStyleOf(name As String) As MLeaderStyle
        Using tr As Transaction = Db.TransactionManager.StartTransaction()
            Dim d As DBDictionary = CType(tr.GetObject(Db.MLeaderStyleDictionaryId, OpenMode.ForRead), DBDictionary)
            If Not d.Contains(name) Then Return Nothing
            Return CType(tr.GetObject(d.GetAt(name), OpenMode.ForRead), MLeaderStyle)
        End Using
    End Function

    ''' <summary>The entities of model space.</summary>
    Protected Shared Function ModelEntities() As List(Of Entity)
        Dim list As New List(Of Entity)
        Using tr As Transaction = Db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = CType(tr.GetObject(Db.BlockTableId, OpenMode.ForRead), BlockTable)
            For Each id As ObjectId In CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
                list.Add(CType(tr.GetObject(id, OpenMode.ForRead), Entity))
            Next
        End Using
        Return list
    End Function

    ''' <summary>The entity with the handle as the command line names it.</summary>
    Protected Shared Function EntityOf(handle As String) As Entity
        Using tr As Transaction = Db.TransactionManager.StartTransaction()
            Return CType(tr.GetObject(Db.GetObjectId(False, New Handle(Convert.ToInt64(handle, 16)), 0), OpenMode.ForRead), Entity)
        End Using
    End Function

    ''' <summary>Inserts the shipped section line drawing (install/schnittlinie.dwg: a line 0,0-0,100 and two strokes
    ''' of 10 to the right) as a block reference at the point; returns its handle.</summary>
    Protected Shared Function InsertSectionBlock(x As Double, y As Double, rotation As Double) As String
        Dim com As ZWCAD.ZcadDocument = CType(Application.DocumentManager.MdiActiveDocument.ZcadDocument, ZWCAD.ZcadDocument)
        Return com.ModelSpace.InsertBlock(New Double() {x, y, 0}, IO.Path.Combine(InstallDir, "schnittlinie.dwg"), 1, 1, 1, rotation).Handle
    End Function

    ''' <summary>Handles the next modal dialog (message box, input box, file dialog) when it opens, however late:
    ''' the action gets the form.</summary>
    Protected Shared Sub OnNextDialog(action As Action(Of Form))
        Dim t As New System.Windows.Forms.Timer()
        t.Interval = 100
        AddHandler t.Tick, Sub()
                               For Each f As Form In System.Windows.Forms.Application.OpenForms.Cast(Of Form)().ToList()
                                   If f.Modal AndAlso f.Visible Then
                                       t.Stop()
                                       action(f)
                                       Return
                                   End If
                               Next
                           End Sub
        t.Start()
    End Sub

    ''' <summary>Types the text into the dialog's text box and presses its OK button (an input box).</summary>
    Protected Shared Sub AnswerInputBox(f As Form, text As String)
        Dim box As Control = All(f).First(Function(c) TypeOf c Is TextBox)
        box.Text = text
        CType(All(f).First(Function(c) TypeOf c Is Button AndAlso c.Text = "OK"), Button).PerformClick()
    End Sub

    ''' <summary>The tool strip item of that name somewhere on the control.</summary>
    Protected Shared Function StripItem(owner As Control, name As String) As ToolStripItem
        Return All(owner).OfType(Of ToolStrip)().SelectMany(Function(s) s.Items.Cast(Of ToolStripItem)()).First(Function(i) i.Name = name)
    End Function

    ''' <summary>A left click on the item as the mouse makes it: move over it, press and release on its strip (raises
    ''' the strip's ItemClicked and the item's Click).</summary>
    Protected Shared Sub ClickStripItem(item As ToolStripItem)
        Dim strip As ToolStrip = item.Owner
        Dim x As Integer = item.Bounds.X + item.Bounds.Width \ 2
        Dim y As Integer = item.Bounds.Y + item.Bounds.Height \ 2
        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
        For Each m As String In {"OnMouseMove", "OnMouseDown", "OnMouseUp"}
            Dim b As MouseButtons = If(m = "OnMouseMove", MouseButtons.None, MouseButtons.Left)
            GetType(ToolStrip).GetMethod(m, flags, Nothing, {GetType(MouseEventArgs)}, Nothing).Invoke(strip, {New MouseEventArgs(b, 1, x, y, 0)})
        Next
    End Sub

    ''' <summary>Command strings sent from other threads (palette buttons) run on this thread, as in the host.</summary>
    Protected Shared Sub UseThisThreadAsHostThread()
        Dim ui As New Control()
        ui.CreateControl()
        Host.MainThreadControl = ui
    End Sub

End Class
