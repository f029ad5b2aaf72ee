' Shared helpers for a Windows Forms program: open and save dialogs filtered by one extension, a
' lookup of position attributes for a drawing from an XML file stored beside it, and saving of
' control layout in the current user's registry. SaveControls and ReadControls walk a control tree
' depth-first and, for each control type, write or read string values through SaveKey and ReadKey.
' SaveKey and ReadKey build the same key path from ProgName, the control name and a value name.
' ReadPosXml loads its data through GetXmlRecordset and returns either a 17-element field array or
' a one-element array holding an empty string.
Imports Microsoft.VisualBasic
Imports System
Imports System.IO
Imports System.Data
Imports System.Windows.Forms

Namespace BribeRel
Module Common
    ''' <summary>
    ''' Read once when the module is first used, this forms the registry branch shared by SaveKey
    ''' and ReadKey, so a different product name leaves earlier saved settings unread.
    ''' </summary>
    Public ProgName As String = Application.ProductName
    'Die Funktion OpenFile füllt die OpenDialogBox mit den Daten des Verzeichnisses und der Dateiendung
    Public Function OpenFile(Optional Path As String = "", Optional Ext As String = "") As String
        Dim OpenFileDialog As OpenFileDialog
        Dim Filtertext As String = "File: "

        ' With no extension the filter matches all files. For Ext ".xml" the filter is "File:
        ' (*.xml)|*.xml", which is one description and one pattern, hence FilterIndex 1.
        If Ext = "" Then Ext = ".*"

        OpenFileDialog = New OpenFileDialog()
        OpenFileDialog.Title = ""
        If Not Path = "" Then OpenFileDialog.InitialDirectory = Path
        OpenFileDialog.Filter = Filtertext & " (*" & Ext & ")|*" & Ext
        OpenFileDialog.FilterIndex = 1
        OpenFileDialog.AddExtension = True
        OpenFileDialog.RestoreDirectory = True ' Verzeichnis nach Aufruf wiederherstellen
        ' Cancelling and an empty file name both return "", so callers test for "" instead of
        ' catching anything.
        If OpenFileDialog.ShowDialog() = DialogResult.OK Then
            If OpenFileDialog.FileName <> "" Then
                Debug.Print(OpenFileDialog.FileName)
                Return OpenFileDialog.FileName
            Else : Return ""
            End If
        Else : Return ""
        End If
    End Function
    'Die Funktion SaveFile füllt die SaveDialogBox mit den Daten des Verzeichnisses und der Dateiendung
    Public Function SaveFile(Optional Path As String = "", Optional Ext As String = "") As String
        Dim SaveFileDialog As SaveFileDialog
        Dim Filtertext As String = "File: "

        ' Builds the filter exactly as OpenFile does.
        If Ext = "" Then Ext = ".*"

        SaveFileDialog = New SaveFileDialog()
        SaveFileDialog.Title = ""
        If Not Path = "" Then SaveFileDialog.InitialDirectory = Path
        SaveFileDialog.Filter = Filtertext & " (*" & Ext & ")|*" & Ext
        SaveFileDialog.FilterIndex = 1
        SaveFileDialog.AddExtension = True
        SaveFileDialog.RestoreDirectory = True ' Verzeichnis nach Aufruf wiederherstellen
        ' Returns the chosen path, or "" on cancel; the file itself is neither created nor checked
        ' here.
        If SaveFileDialog.ShowDialog() = DialogResult.OK Then
            If SaveFileDialog.FileName <> "" Then
                Debug.Print(SaveFileDialog.FileName)
                Return SaveFileDialog.FileName
            Else : Return ""
            End If
        Else : Return ""
        End If
    End Function
    'Die Funktion liest die Posbeschriftung aus der zum Zeichnungsdraw gehörenden PosDB.
    Public Function ReadPosXml(ByVal DrawingPath As String, ByVal ObjectID As String) As String()
        ' Seventeen slots, indexes 0 to 16, one for each column copied below. A hit returns all of
        ' them, while every miss or error returns NoObj, whose Length of 1 lets callers tell the
        ' two apart.
        Dim retval(16) As String
        Dim NoObj() As String = {""}
        'Testen ob ein Pfad angegeben ist
        If DrawingPath = "" Then Return NoObj
        Dim fi As FileInfo = New FileInfo(DrawingPath)
        ' Drops the last four characters, which fits a dot plus three letters: a drawing Frame.abc
        ' leads to Frame_PosDB.xml in the same folder.
        Dim DraFile As String = Mid(fi.Name, 1, fi.Name.Length - 4) 'Dateiendung abschneiden
        Dim XmlFile As String = fi.Directory.FullName & "\" & DraFile & "_PosDB.xml"
        Dim found As Boolean = False
        Dim PosDB As New DataSet
        If File.Exists(XmlFile) Then
            ' GetXmlRecordset returns a DataSet on every path shown, with no rows if reading
            ' failed. An empty set makes Tables(0) throw inside the Try, which turns into NoObj.
            PosDB = GetXmlRecordset(XmlFile)
            If PosDB Is Nothing Then
            Else
                Try
                    ' i counts the rows walked in Tables(0) and picks the row at the same position
                    ' in the table named TableOfMBA_PosAttribute, so that table's rows are the
                    ' ones tested.
                    Dim i As Int32 = 0
                    For Each DataRow As DataRow In PosDB.Tables(0).Rows
                        DataRow = PosDB.Tables("TableOfMBA_PosAttribute").Rows(i)
                        ' Referenz lists handles split by ';' or ','; the ObjectID must be one
                        ' of them. The first matching row wins.
                        If Array.IndexOf(Convert.ToString(DataRow.Item("Referenz")).Split(";"c, ","c), ObjectID) >= 0 Then
                            found = True
                            ' The indexes, not the order of these assignments, fix the field order
                            ' in the result: PositionsNummer is slot 0 and ZusatzText is slot 1.
                            ' Convert.ToString turns DBNull into an empty string.
                            retval(1) = Convert.ToString(DataRow.Item("ZusatzText"))
                            retval(0) = Convert.ToString(DataRow.Item("PositionsNummer"))
                            retval(2) = Convert.ToString(DataRow.Item("Bezeichnung"))
                            retval(3) = Convert.ToString(DataRow.Item("BezLang"))
                            retval(4) = Convert.ToString(DataRow.Item("Material"))
                            retval(5) = Convert.ToString(DataRow.Item("Stück"))
                            retval(6) = Convert.ToString(DataRow.Item("Länge"))
                            retval(7) = Convert.ToString(DataRow.Item("WinkelLinks"))
                            retval(8) = Convert.ToString(DataRow.Item("WinkelRechts"))
                            retval(9) = Convert.ToString(DataRow.Item("Gewicht"))
                            retval(10) = Convert.ToString(DataRow.Item("Oberfläche"))
                            retval(11) = Convert.ToString(DataRow.Item("Bemerkung"))
                            retval(12) = Convert.ToString(DataRow.Item("Hauptposition"))
                            retval(13) = Convert.ToString(DataRow.Item("Breite"))
                            retval(14) = Convert.ToString(DataRow.Item("Höhe"))
                            retval(15) = Convert.ToString(DataRow.Item("Tiefe"))
                            retval(16) = Convert.ToString(DataRow.Item("ImportInStückliste"))
                            Exit For
                        End If
                        i = i + 1
                    Next
                Catch ex As Exception
                    ' A missing table or column lands here, so a malformed database looks the same
                    ' to callers as no match.
                    Return NoObj
                End Try
            End If
        End If
        If Not found Then Return NoObj
        Return retval
    End Function
    ''' <summary>
    ''' Loads an XML file into a new DataSet. The loop runs at most twice: a missing file sets the
    ''' ByRef argument to "", and the next pass takes the empty-path branch, so the caller's
    ''' variable is cleared as well. An empty path, a missing file and a read error all yield a
    ''' DataSet without rows rather than Nothing.
    ''' </summary>
    Private Function GetXmlRecordset(Optional ByRef XmlFile As String = "") As DataSet
        GetXmlRecordset = New DataSet
        Try
            Do
                If XmlFile = "" Then
                    GetXmlRecordset.Clear()
                    Exit Do
                Else
                    If File.Exists(XmlFile) Then
                        GetXmlRecordset.ReadXml(XmlFile)
                        Exit Do
                    Else
                        XmlFile = ""
                    End If
                End If
            Loop
        Catch ex As Exception
            GetXmlRecordset.Clear()
        End Try
    End Function
    Public Sub SaveKey(ByVal Cn As String, ByVal Name As String, ByVal Value As String)
        ' The value name is the last path segment, and set_Key_Value receives the full path. For
        ' control Split1 and name Distance, the key ends in ProgName\Split1 and the value is
        ' Distance.
        Dim ValueName As String = "Software\CALDATEC\" & ProgName & "\" & Cn & "\" & Name
        ' Erzeuge einen SubKey in der Registery
        Dim RegKey As String = "Software\CALDATEC\" & ProgName & "\" & Cn   ' access this key
        ' OpenSubKey opens the key read-only and returns Nothing when it is absent. The handle is
        ' closed at once because only the existence test is needed.
        Dim ExistingKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(RegKey)
        If ExistingKey Is Nothing Then
            create_Sub_Key(RegistryRoot.CurrentUser, RegKey)  ' create this key if it doesn't exist
        Else
            ExistingKey.Close()
        End If
        ' Speichern des Wertes im SubKey
        set_Key_Value(RegistryRoot.CurrentUser, ValueName, Value)
    End Sub
    Public Sub SaveControls(C As System.Windows.Forms.Control)
        ' Numbers and Booleans are passed to the String parameter and converted implicitly, so 250
        ' is stored as "250" and True as "True", the forms that ReadControls converts back.
        If TypeOf C Is SplitContainer Then 'Typ wenn SpliterContainer
            Dim SC As SplitContainer = CType(C, SplitContainer)
            SaveKey(SC.Name, "Distance", SC.SplitterDistance)
            SaveKey(SC.Name, "Width", SC.SplitterWidth)
        ElseIf TypeOf C Is ToolStrip Then 'Typ wenn Toolstrip
            Dim TS As ToolStrip = CType(C, ToolStrip)
            SaveKey(TS.Name, "Top", TS.Top)
            SaveKey(TS.Name, "Left", TS.Left)
        ElseIf TypeOf C Is TreeView Then 'Typ wenn TreeView
            Dim TV As TreeView = CType(C, TreeView)
            ' Only a selected node that has a Tag is stored, and the tag's text is what
            ' ReadControls later searches for.
            If TV.SelectedNode IsNot Nothing AndAlso TV.SelectedNode.Tag IsNot Nothing Then
                SaveKey(TV.Name, "Tag", TV.SelectedNode.Tag.ToString)
            End If
        ElseIf TypeOf C Is ComboBox Then 'Typ wenn ComboBox
            Dim CB As ComboBox = CType(C, ComboBox)
            ' SelectedIndex -1 is saved when nothing is selected.
            SaveKey(CB.Name, "Index", CB.SelectedIndex)
        ElseIf TypeOf C Is ListView Then 'Typ wenn ListView
            Dim LV As ListView = CType(C, ListView)
            If LV.SelectedItems.Count > 0 Then SaveKey(LV.Name, "Index", LV.SelectedItems(0).Index)
            ' Each column yields two values under its Name, its width with suffix W and its
            ' display position with suffix I, so columns need distinct names.
            For x As Int32 = 0 To LV.Columns.Count - 1
                SaveKey(LV.Name, LV.Columns(x).Name + "W", LV.Columns(x).Width)
                SaveKey(LV.Name, LV.Columns(x).Name + "I", LV.Columns(x).DisplayIndex)
            Next
        ElseIf TypeOf C Is DataGridView Then 'Typ wenn DataGridView
            Dim DG As DataGridView = CType(C, DataGridView)
            For x As Int32 = 0 To DG.Columns.Count - 1
                SaveKey(DG.Name, DG.Columns(x).Name + "W", DG.Columns(x).Width)
                SaveKey(DG.Name, DG.Columns(x).Name + "I", DG.Columns(x).DisplayIndex)
                ' Grid columns also store their visibility, with suffix V.
                SaveKey(DG.Name, DG.Columns(x).Name + "V", DG.Columns(x).Visible)
            Next
        ElseIf TypeOf C Is CheckBox Then 'Typ wenn CheckBox
            Dim CH As CheckBox = CType(C, CheckBox)
            SaveKey(CH.Name, "Checked", CH.Checked)
        End If
        ' Recursion covers every nested control depth-first. Values are keyed only by control
        ' Name, so two controls with the same Name write to the same values.
        If C.Controls.Count > 0 Then
            For Each cont As Control In C.Controls
                SaveControls(cont)
            Next
        End If
    End Sub
    Public Function ReadKey(ByVal Cn As String, ByVal Name As String) As String
        ' Builds the same path as SaveKey. Callers treat an empty string as no saved value and
        ' leave the control unchanged.
        Dim ValueName As String = "Software\CALDATEC\" & ProgName & "\" & Cn & "\" & Name
        Return read_value(RegistryRoot.CurrentUser, ValueName)
    End Function
    Private Function FindNodeByTag(ByVal Nodes As TreeNodeCollection, ByVal TagValue As String) As TreeNode
        ' Pre-order search: a node is tested before its children, so the first match in display
        ' order wins.
        For Each N As TreeNode In Nodes
            If N.Tag IsNot Nothing AndAlso N.Tag.ToString = TagValue Then Return N
            Dim Found As TreeNode = FindNodeByTag(N.Nodes, TagValue)
            If Found IsNot Nothing Then Return Found
        Next
        Return Nothing
    End Function
    Public Sub ReadControls(C As System.Windows.Forms.Control)
        Dim Value As String
        If TypeOf C Is SplitContainer Then 'Typ wenn SpliterContainer
            Dim SC As SplitContainer = CType(C, SplitContainer)
            Value = ReadKey(SC.Name, "Distance")
            ' Convert.ToInt16 limits restored sizes and positions to 32767, and larger or
            ' non-numeric stored text throws.
            If Value <> "" Then SC.SplitterDistance = Convert.ToInt16(Value)
            Value = ReadKey(SC.Name, "Width")
            If Value <> "" Then SC.SplitterWidth = Convert.ToInt16(Value)
        ElseIf TypeOf C Is ToolStrip Then 'Typ wenn Toolstrip
            Dim TS As ToolStrip = CType(C, ToolStrip)
            Value = ReadKey(TS.Name, "Top")
            If Value <> "" Then TS.Top = Convert.ToInt16(Value)
            Value = ReadKey(TS.Name, "Left")
            If Value <> "" Then TS.Left = Convert.ToInt16(Value)
        ElseIf TypeOf C Is TreeView Then 'Typ wenn TreeView
            Dim TV As TreeView = CType(C, TreeView)
            Value = ReadKey(TV.Name, "Tag")
            ' Selects the node whose Tag matches the saved value, so the nodes must be loaded
            ' before this runs.
            Dim SavedNode As TreeNode = Nothing
            If Value <> "" Then SavedNode = FindNodeByTag(TV.Nodes, Value)
            If SavedNode IsNot Nothing Then TV.SelectedNode = SavedNode
        ElseIf TypeOf C Is ComboBox Then 'Typ wenn ComboBox
            Dim CB As ComboBox = CType(C, ComboBox)
            Value = ReadKey(CB.Name, "Index")
            ' The combo box must already hold its items, because the stored index is applied as it
            ' is.
            If Value <> "" Then CB.SelectedIndex = Convert.ToInt16(Value)
        ElseIf TypeOf C Is ListView Then 'Typ wenn ListView
            Dim LV As ListView = CType(C, ListView)
            Dim IDCol, NameCol As System.Data.DataColumn
            Dim SqlDs As DataSet
            Dim SqlDtbl As DataTable

            SqlDs = New DataSet
            ' A scratch table pairs each column name with its saved display position so the
            ' positions can be applied in sorted order.
            SqlDtbl = New DataTable("Table1")
            SqlDs.Tables.Add(SqlDtbl)

            IDCol = New System.Data.DataColumn("Id")
            IDCol.DataType = System.Type.GetType("System.Int16")
            NameCol = New System.Data.DataColumn("Name")
            SqlDs.Tables(0).Columns.Add(IDCol)
            SqlDs.Tables(0).Columns.Add(NameCol)

            For x As Int32 = 0 To LV.Columns.Count - 1
                Dim SqlNewRow As System.Data.DataRow = SqlDs.Tables(0).NewRow
                SqlNewRow.Item(1) = LV.Columns(x).Name
                Value = ReadKey(LV.Name, LV.Columns(x).Name + "I")
                ' Columns without a saved position keep a null Id.
                If Value <> "" Then SqlNewRow.Item(0) = Value
                SqlDs.Tables(0).Rows.Add(SqlNewRow)
            Next
            Value = ReadKey(LV.Name, "Index")
            ' Items must already be loaded, because the saved index addresses LV.Items directly.
            If Value <> "" Then LV.Items(Convert.ToInt16(Value)).Selected = True
            For x As Int32 = 0 To LV.Columns.Count - 1
                Value = ReadKey(LV.Name, LV.Columns(x).Name + "W")
                ' Widths were saved as whole numbers, and the Double is narrowed back to Integer
                ' on assignment.
                If Value <> "" Then LV.Columns(x).Width = Convert.ToDouble(Value)
            Next
            ' Id is Int16 as in the DataGridView branch, so the sort is numeric and unsaved columns drop out.
            Dim rows() As DataRow = SqlDs.Tables(0).Select("Id>-1", "Id")
            ' Positions are applied in ascending order, lowest first. For example, saved B=0 and
            ' A=1 with C unsaved gives rows B then A, and C takes whatever slot remains.
            For x As Int32 = 0 To rows.Count - 1
                Dim ColName As String = rows(x).Item(1) 'Name der Spalte aus der Row mit Index x
                Dim IndexX As Integer = rows(x).Item(0)  'Value der Spalte aus der Row mit Index x
                LV.Columns(ColName).DisplayIndex = IndexX 'egal, der alte Index wird bereits bei der Zuweisung gelöscht
            Next
        ElseIf TypeOf C Is DataGridView Then 'Typ wenn DataGridView
            Dim DG As DataGridView = CType(C, DataGridView)
            Dim IDCol, NameCol As System.Data.DataColumn
            Dim SqlDs As DataSet
            Dim SqlDtbl As DataTable
            'Erstellen der temporären Datatabelle für die Sortierung
            SqlDs = New DataSet
            SqlDtbl = New DataTable("Table1")
            SqlDs.Tables.Add(SqlDtbl)
            'Definition der IDCol als Short, für Neusortierung kaum nötig
            IDCol = New System.Data.DataColumn("Id")
            IDCol.DataType = System.Type.GetType("System.Int16")
            NameCol = New System.Data.DataColumn("Name")
            SqlDs.Tables(0).Columns.Add(IDCol)
            SqlDs.Tables(0).Columns.Add(NameCol)

            For x As Int32 = 0 To DG.Columns.Count - 1
                Dim SqlNewRow As System.Data.DataRow = SqlDs.Tables(0).NewRow
                SqlNewRow.Item(1) = DG.Columns(x).Name
                Value = ReadKey(DG.Name, DG.Columns(x).Name + "I")
                If Value <> "" Then SqlNewRow.Item(0) = Value
                SqlDs.Tables(0).Rows.Add(SqlNewRow)
            Next
            For x As Int32 = 0 To DG.Columns.Count - 1
                Value = ReadKey(DG.Name, DG.Columns(x).Name + "W")
                If Value <> "" Then DG.Columns(x).Width = Convert.ToDouble(Value)
                Value = ReadKey(DG.Name, DG.Columns(x).Name + "V")
                ' Visible is restored from the text True or False written by SaveControls.
                If Value <> "" Then DG.Columns(x).Visible = CType(Value, Boolean)
            Next
            ' The filter drops rows whose Id stayed null, because a comparison with null is not
            ' true.
            Dim rows() As DataRow = SqlDs.Tables(0).Select("Id>-1", "Id")
            For x As Int32 = 0 To rows.Count - 1
                Dim ColName As String = rows(x).Item(1) 'Name der Spalte aus der Row mit Index x
                Dim IndexX As Integer = rows(x).Item(0)  'Value der Spalte aus der Row mit Index x
                DG.Columns(ColName).DisplayIndex = IndexX 'egal, der alte Index wird bereits bei der Zuweisung gelöscht
            Next
        ElseIf TypeOf C Is CheckBox Then 'Typ wenn CheckBox
            Dim CH As CheckBox = CType(C, CheckBox)
            Value = ReadKey(CH.Name, "Checked")
            If Value <> "" Then CH.Checked = CType(Value, Boolean)
        End If
        ' Children are restored after their parent, in the same depth-first order that
        ' SaveControls uses.
        If C.Controls.Count > 0 Then
            For Each cont As Control In C.Controls
                ReadControls(cont)
            Next
        End If
    End Sub
End Module
End Namespace
