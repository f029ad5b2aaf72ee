Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Data
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Bricscad.Windows

Imports Teigha.Colors
Imports Teigha.Geometry
Imports Teigha.DatabaseServices

Imports ANT_Trans

Imports DataTable = System.Data.DataTable
Imports DataColumn = System.Data.DataColumn
Imports DataRow = System.Data.DataRow

Module Common
    Public ProgName As String = System.Windows.Forms.Application.ProductName
    ''' <summary>
    ''' Set only after CheckReg succeeds, so CheckRegistration runs CheckReg once per session and
    ''' repeats it after a failure or an exception.
    ''' </summary>
    Public RegChecked As Boolean = False
    Public LayerXml As DataSet
    ''' <summary>
    ''' Guards Timer1_Tick against re-entry: a tick that finds it set returns at once, and the
    ''' Finally block of the tick always clears it.
    ''' </summary>
    Private Timer1Running As Boolean = False
    ''' <summary>
    ''' Stays True until the first timer tick that finds an active document with no command running,
    ''' which then sets it to False.
    ''' </summary>
    Public IsStarting As Boolean = True
    ''' <summary>
    ''' ce and cev refer to the same CADEvents object; cev is declared WithEvents so that the
    ''' Handles clauses on CmdEnded and ObjMod bind to it.
    ''' </summary>
    Public ce As CADEvents
    Private WithEvents cev As CADEvents
    ''' <summary>
    ''' Polls every two seconds until the application is ready for document handlers, then stops
    ''' itself in Timer1_Tick.
    ''' </summary>
    Private WithEvents Timer1 As Timer
    Public hp As HelpProvider
    ''' <summary>
    ''' Set by ObjMod when a viewport object changes while the user works inside a layout viewport,
    ''' and cleared by CmdEnded before it calls ScaleChanged, so one change triggers one rescale.
    ''' </summary>
    Private CannoscaleChanged As Boolean = False
    Private OldSize As Double = -0.01

    ''' <summary>
    ''' Shared COM handles to the application and its active document. Most methods here refresh
    ''' them with GetObject before use, so they always point at the document active at the time of
    ''' the call.
    ''' </summary>
    Public Acad As BricscadApp.AcadApplication
    Public AcDoc As BricscadApp.AcadDocument
    Public xCAD As String = "acad"

    ''' <summary>
    ''' Must run before any event handling: it creates the timer and the event object, and assigning
    ''' cev attaches CmdEnded and ObjMod. The help file comes from the tools folder for the PWT10
    ''' variant and from the application folder otherwise.
    ''' </summary>
    Public Sub Start()
        Timer1 = New Timer
        ce = New CADEvents
        ce.BaseEvents()
        cev = ce

        hp = New HelpProvider
        If txtVersion = "PWT10" Then
            hp.HelpNamespace = basInit.AppPathTools & "\antpwtde.chm"
        Else
            hp.HelpNamespace = basInit.AppPath & "\antpwtde.chm"
        End If

        ' With a 2000 ms interval, a start-up with no open document keeps ticking until one
        ' appears.
        Timer1.Interval = 2000
        If Timer1.Enabled = False Then Timer1.Start()
    End Sub

    ''' <summary>
    ''' Lets the user pick a point, runs the -BOUNDARY command there through COM and returns the new
    ''' entity if it is a polyline, otherwise Nothing. A helper point on layer 018_POINT is added
    ''' first, so the "last entity" read afterwards is either the new boundary or that helper point.
    ''' </summary>
    Public Function DrawBoundaryCom()
        Dim pucs As Point3d
        Dim res As Point3d = pucs
        Dim picked As Boolean
        Dim DxfBoundary As BricscadDb.AcadEntity = Nothing
        Dim DxfSel As BricscadApp.AcadSelectionSet = Nothing
        Dim PointId As DBPoint = Nothing
        DrawBoundaryCom = Nothing
        AcInit()
        Acad.Visible = True
        AcadActivate()
        ' The helper point always sits at the origin; only its existence matters, as a marker for
        ' the last-entity test below.
        Dim PointPu(2) As Double
        PointPu(0) = 0.0
        PointPu(1) = 0.0
        PointPu(2) = 0.0

        Try
            res = GetPointUser(txSelectPoint, pucs, picked)
            If picked Then
                Dim LayName As String = CStr(Bricscad.ApplicationServices.Application.GetSystemVariable("CLAYER"))
                ' The current layer is moved off 018_POINT so that a boundary created on the
                ' current layer cannot share the helper point's layer; otherwise the layer test
                ' below could not tell them apart.
                If LayName = "018_POINT" Then SetCurrentLayer("0")

                ' If CheckLayer reports False for the helper layer, nothing is drawn and Nothing
                ' is returned before any entity is added.
                If CheckLayer("018_POINT", Nothing, False) = False Then Return Nothing
                Dim P1Test As Point3d = ConvertDoubleToPoint3D(PointPu)
                PointId = AddPoint(P1Test, "018_POINT")


                Dim PointRes() As Double
                ' Only X and Y of the picked point are sent. For a pick at (12.5, 4, 0) the
                ' command line becomes "_-BOUNDARY", then "12.5,4", then two returns to finish the
                ' prompts.
                PointRes = ConvertPoint3DToPointDouble(res)

                AcDoc.SendCommand("_-BOUNDARY" & vbCr & PointRes(0) & "," & PointRes(1) & vbCr & vbCr)
                ' The selection set name comes from the current time so that it does not clash
                ' with existing sets; the Finally block deletes the set on every path, including
                ' the early Returns.
                DxfSel = AcDoc.SelectionSets.Add(Now.ToString)
                ' acSelectionSetLast selects the most recently added entity: the boundary if one
                ' was made, otherwise the helper point.
                DxfSel.Select(BricscadDb.AcSelect.acSelectionSetLast)
                DxfBoundary = DxfSel(0)

                ' The last entity lies on the helper layer only when BOUNDARY created nothing, for
                ' example when the pick was not inside a closed area.
                If DxfBoundary.Layer = "018_POINT" Then
                    Delete(PointId)
                    Return Nothing
                End If

                ' Only lightweight and classic polylines are accepted; any other object kind that
                ' BOUNDARY produces makes the function return Nothing.
                If DxfBoundary.ObjectName = "AcDbLightWeightPolyline" Or DxfBoundary.ObjectName = "AcDbPolyline" Then
                    DrawBoundaryCom = DxfBoundary
                    Delete(PointId)
                Else
                    Delete(PointId)
                    Return Nothing
                End If
            Else
            End If

            Return DrawBoundaryCom
        Catch ex As Exception
            ' On any error the helper point is removed if it exists, and a failure of that cleanup
            ' is ignored; the return value is whatever DrawBoundaryCom held at the time, normally
            ' Nothing.
            Try
                If Not PointId Is Nothing Then Delete(PointId)
            Catch ex2 As Exception
            End Try
            Return DrawBoundaryCom
        Finally
            If Not DxfSel Is Nothing Then DxfSel.Delete()
        End Try

    End Function

    ''' <summary>
    ''' Applies a pending annotation scale change only when a SETVAR command ends. The flag is
    ''' cleared before ScaleChanged runs, so a failure inside ScaleChanged cannot cause repeated
    ''' calls.
    ''' </summary>
    Private Sub CmdEnded(ByVal sender As Object, ByVal e As Bricscad.ApplicationServices.CommandEventArgs) Handles cev.CommandEnded
        If e.GlobalCommandName = "SETVAR" Then
            If (CannoscaleChanged) Then
                CannoscaleChanged = False
                ScaleChanged()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Any modification of a VIEWPORT object while TILEMODE is 0 and CVPORT is above 1 (working
    ''' inside a layout viewport) marks the scale as changed; errors, for example from an erased
    ''' object, are ignored.
    ''' </summary>
    Private Sub ObjMod(ByVal sender As Object, ByVal e As Teigha.DatabaseServices.ObjectEventArgs) Handles cev.ObjectModified
        Dim doc As Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Return
        Try
            Dim o As ObjectId = e.DBObject.Id
            If o.ObjectClass.DxfName = "VIEWPORT" Then
                Dim Tilemode As Integer = CInt(Bricscad.ApplicationServices.Application.GetSystemVariable("TILEMODE"))
                Dim CViewport As Integer = CInt(Bricscad.ApplicationServices.Application.GetSystemVariable("CVPORT"))
                If Tilemode = 0 And CViewport > 1 Then CannoscaleChanged = True

            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Turns the current annotation scale into a "1:n" name and, when CurAScale returns an entry
    ''' for it, refreshes the dimension style and layer through b_lay without making the layer
    ''' current. For CANNOSCALEVALUE "0.02": ActScale 0.02, 1/0.02 = 50, name "1:50".
    ''' </summary>
    Private Sub ScaleChanged()
        Dim doc As Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Return
        Dim ActScale As Double = -0.001

        Try
            Dim CurScale As String = CStr(Bricscad.ApplicationServices.Application.GetSystemVariable("CANNOSCALEVALUE"))
            ActScale = StringToDouble(CurScale)

            Dim NetTool As New CalneRex.AcNetTools
            Dim iscale As Double = Math.Round(CDbl(1 / ActScale), 2)
            Dim cdrt As String = "1" & ":" & iscale
            Dim AddScale = NetTool.CurAScale(cdrt, False)
            If Not AddScale Is Nothing Then b_lay(False, ActScale)
        Catch ex As Exception
        End Try
        Return
    End Sub
    ''' <summary>
    ''' Runs only when no command is active (CMDNAMES is empty) and no earlier tick is still
    ''' running. A tick without an active document leaves the timer running.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, e As EventArgs) Handles Timer1.Tick
        Dim Cmdnames As String
        If Timer1Running = True Then Return
        Cmdnames = CStr(Bricscad.ApplicationServices.Application.GetSystemVariable("CMDNAMES"))
        If Cmdnames <> "" Then Return
        Try
            Timer1Running = True
            Dim doc As Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            If doc Is Nothing Then
                Timer1Running = False
                Return
            End If
            ' Document handlers are installed once; an exception here skips Timer1.Stop below, so
            ' the next tick tries again.
            If cev.Started = False Then cev.AddDocumentHandlers()

            Timer1.Stop()
            IsStarting = False

        Catch ex As Exception
        Finally
            Timer1Running = False
        End Try
    End Sub

    ''' <summary>
    ''' Reader side of the command-file exchange written by SendCmdFile. It creates the temp folder
    ''' "MBACmd" if missing, executes every file whose name starts with "MBACmdFile" and returns
    ''' False if any file reports failure; an empty folder returns True.
    ''' </summary>
    Public Function CallCmdFiles() As Boolean
        Dim CmdDir As String = System.IO.Path.GetTempPath & "MBACmd"
        If System.IO.Directory.Exists(CmdDir) = False Then System.IO.Directory.CreateDirectory(CmdDir)

        Dim DirInfo As New System.IO.DirectoryInfo(CmdDir)
        Dim fileInfos As System.IO.FileInfo() = DirInfo.GetFiles()

        CallCmdFiles = True
        If fileInfos.Count > 0 Then
            For Idf As Integer = 0 To fileInfos.Count - 1
                Dim FileName = fileInfos(Idf).Name
                ' "MBACmdFile" is exactly ten characters, so the first ten characters of the name
                ' are compared with it.
                If FileName.Substring(0, 10) = "MBACmdFile" Then
                    If ExecuteXmlCmd(fileInfos(Idf).FullName) = False Then CallCmdFiles = False
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Replays one command file. Table 0 holds commands (Id, Command) and table 1 holds their
    ''' arguments, linked through Idf. Each command is dispatched by name; when all commands are
    ''' done the file is deleted, and Ok is returned only if that deletion succeeds.
    ''' </summary>
    Public Function ExecuteXmlCmd(ByVal XmlCmd As String) As Boolean
        Dim XmlRS As New DataSet
        XmlRS.ReadXml(XmlCmd)
        Dim args As ArrayList
        Dim Ok As Boolean = True
        Try
            For i As Integer = 0 To XmlRS.Tables(0).Rows.Count - 1
                Dim Idf As String = XmlRS.Tables(0).Rows(i).Item("Id")
                Dim Cmd As String = XmlRS.Tables(0).Rows(i).Item("Command")
                ' For command Id 3 the filter is "Idf=3". Rows come back in table order, which is
                ' the order SendCmdFile wrote the arguments, so argument positions are kept.
                Dim ArgRows() As DataRow = XmlRS.Tables(1).Select("Idf=" + Idf.ToString)
                args = New ArrayList
                If ArgRows.Count > 0 Then
                    For j As Integer = 0 To ArgRows.Count - 1
                        ' Type codes match SendCmdFile: 1 Integer, 2 Long, 3 Double, 4 String, 5
                        ' DateTime, 6 Boolean. A row with any other code adds no argument, which
                        ' shifts the positions of the arguments after it.
                        Dim Type As Integer = ArgRows(j)("Type")
                        If Type = 1 Then
                            args.Add(ArgRows(j)("ValInt"))
                        ElseIf Type = 2 Then
                            args.Add(ArgRows(j)("ValLong"))
                        ElseIf Type = 3 Then
                            args.Add(ArgRows(j)("ValDouble"))
                        ElseIf Type = 4 Then
                            args.Add(ArgRows(j)("ValString"))
                        ElseIf Type = 5 Then
                            args.Add(ArgRows(j)("ValDatetime"))
                        ElseIf Type = 6 Then
                            args.Add(ArgRows(j)("ValBoolean"))
                        End If
                    Next
                End If
                If Cmd = "DrawProfileGeometry" Then

                    ' Needs at least eleven arguments in this order: two strings, six doubles, one
                    ' integer and two doubles. Fewer arguments raise an exception, which sets Ok
                    ' to False and stops the remaining commands.
                    basMbaProfilPtber.DrawProfileGeometry(CStr(args(0)), CStr(args(1)), CDbl(args(2)), CDbl(args(3)), CDbl(args(4)), CDbl(args(5)), CDbl(args(6)), CDbl(args(7)), CInt(args(8)), CDbl(args(9)), CDbl(args(10)))
                ElseIf Cmd = "SaveAsDwg2000" Then
                    Dim Doc2 As Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
                    If Not Doc2 Is Nothing Then
                        Dim str As String = Doc2.Name
                        If Not Doc2.IsReadOnly Then
                            ' DwgVersion.AC1015 is the DWG 2000 format, and the file is saved over
                            ' its own name. A read-only document sets Ok to False and skips all
                            ' later commands in the file; with no active document the command is
                            ' silently skipped.
                            Doc2.Database.SaveAs(Doc2.Name, True, DwgVersion.AC1015, Doc2.Database.SecurityParameters)
                        Else
                            Ok = False
                            Exit For
                        End If
                    End If
                Else
                    ' Any other command name is typed on the command line followed by a carriage
                    ' return.
                    SendCommand(Cmd & vbCr)
                End If
            Next
        Catch ex As Exception
            Ok = False
        End Try
        ' The file is deleted even after a failed command, so it is not replayed on the next scan.
        ' If the file is already gone or cannot be deleted, the result is False.
        Try
            If System.IO.File.Exists(XmlCmd) = True Then
                System.IO.File.Delete(XmlCmd)
                Return Ok
            End If
        Catch ex As Exception
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Adds a scale only when CurAScale finds no entry for it. The same text serves as both name
    ''' and ratio, so "1:50" sends "_-scalelistedit", "_add", "1:50", "1:50", "_e". Any error is
    ''' ignored.
    ''' </summary>
    Public Sub AddScaleToList(ByVal CScale As String)
        Dim AcNet As CalneRex.AcNetTools
        Try
            AcNet = New CalneRex.AcNetTools
            Dim AScale = AcNet.CurAScale(CScale, False)
            If AScale Is Nothing Then
                Dim Str As String = "_-scalelistedit" & vbCr & "_add" & vbCr & CScale & vbCr & CScale & vbCr & "_e" & vbCr
                SendCommand(Str)
            End If
        Catch ex As Exception
        End Try
        Return
    End Sub

    ''' <summary>
    ''' Inverse of a scale factor, rounded to two decimals: 0.02 gives "1:50" and 0.3 gives
    ''' "1:3.33". The number is formatted in the current culture, so a comma-decimal culture yields
    ''' "1:3,33".
    ''' </summary>
    Public Function GetScale(ByVal scale As Double) As String
        Dim iscale As Double = Math.Round(CDbl(1 / scale), 2)
        Dim cdrt As String = "1" & ":" & iscale
        Return cdrt
    End Function

    ''' <summary>
    ''' Parses "a:b" into a/b rounded to six places, so "1:50" gives 0.02 and "2:1" gives 2. Dots
    ''' and commas in either part become the culture's decimal separator before conversion. Text
    ''' without a colon, or any parse error, returns 1.0.
    ''' </summary>
    Public Function GetFactor(ByVal Ctxt As String) As Double
        Dim res As Double = 1.0
        Dim res1 As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        Dim str As String
        Try
            If Ctxt.Contains(":") Then
                ' IndexOf is zero-based and Mid is one-based, so Mid(Ctxt, 1, IndexOf) takes
                ' exactly the text before the colon and Mid(Ctxt, IndexOf + 2) the text after it.
                str = Mid(Ctxt, 1, Ctxt.IndexOf(":"))
                str = Replace(str, ".", res1)
                str = Replace(str, ",", res1)
                Dim str2 As String = Mid(Ctxt, Ctxt.IndexOf(":") + 2)
                str2 = Replace(str2, ".", res1)
                str2 = Replace(str2, ",", res1)
                res = Convert.ToDouble(str) / Convert.ToDouble(str2)
                res = Math.Round(res, 6)
            Else
            End If
        Catch ex As Exception
        End Try
        Return res
    End Function

    ''' <summary>
    ''' Lists the block references in the block of the layout whose name matches Lay1.Name in the
    ''' given COM document. With no block references the result is a one-element array holding
    ''' Nothing, not an empty array.
    ''' </summary>
    Public Function GetAllBlocks(ByVal myDoc, ByVal Lay1) As Object()
        Dim CstObj As BricscadDb.AcadEntity
        Dim ArrList As New ArrayList
        Dim ObjTypes(0) As Object
        Dim laystr As String
        laystr = Lay1.Name
        Dim Doc1 As BricscadApp.AcadDocument
        Dim Lay As BricscadDb.AcadLayout
        Doc1 = myDoc
        Lay = Doc1.Layouts.Item(laystr)

        For Each CstObj In Lay.Block
            If CstObj.ObjectName = "AcDbBlockReference" Then ArrList.Add(CstObj)
        Next

        If ArrList.Count > 0 Then
            ReDim ObjTypes(ArrList.Count - 1)
            'Fill the array with the block references.
            For j As Integer = 0 To ArrList.Count - 1
                ObjTypes(j) = ArrList.Item(j)
            Next
        End If

        Return ObjTypes
    End Function

    ''' <summary>
    ''' Attaches to the running application through COM, refreshes the shared Acad and AcDoc handles
    ''' and sends the text unchanged; any failure is ignored.
    ''' </summary>
    Public Sub SendCommandCom(ByVal cmd As String)
        Try
            Acad = GetObject(, "BricscadApp.AcadApplication")
            AcDoc = Acad.ActiveDocument
            AcDoc.SendCommand(cmd)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writer side of the command-file exchange. Args is a flat list split evenly over the
    ''' commands, and the file is written with its schema so that ExecuteXmlCmd gets typed columns
    ''' back. With Waiting set, it blocks until the reader has deleted the file.
    ''' </summary>
    Public Function SendCmdFile(ByVal Waiting As Boolean, ByVal Cmd() As String, ByVal Args As System.Collections.ArrayList) As Boolean
        Dim j As Integer
        Try

            Dim CmdDir As String = System.IO.Path.GetTempPath & "MBACmd"
            ' The millisecond time stamp gives each file a separate name; CallCmdFiles picks it up
            ' by the "MBACmdFile" prefix.
            Dim CmdFile As String = CmdDir & "\MBACmdFile" & Format(Now, "yyMMddHHmmssfff") & ".xml"
            If System.IO.Directory.Exists(CmdDir) = False Then System.IO.Directory.CreateDirectory(CmdDir)

            Dim CmdRecordset As New DataSet
            CmdRecordset.Tables.Add(New DataTable("tbCommands"))
            CmdRecordset.Tables.Add(New DataTable("tbArguments"))

            With CmdRecordset.Tables("tbCommands")
                .Columns.Add(New DataColumn("Id", GetType(Integer)))
                .Columns.Add(New DataColumn("Command", GetType(String)))
            End With

            With CmdRecordset.Tables("tbArguments")
                .Columns.Add(New DataColumn("Id", GetType(Integer)))
                .Columns.Add(New DataColumn("Idf", GetType(Integer)))
                .Columns.Add(New DataColumn("Type", GetType(Integer)))
                .Columns.Add(New DataColumn("ValInt", GetType(Integer)))
                .Columns.Add(New DataColumn("ValLong", GetType(Long)))
                .Columns.Add(New DataColumn("ValDouble", GetType(Double)))
                .Columns.Add(New DataColumn("ValString", GetType(String)))
                .Columns.Add(New DataColumn("ValDatetime", GetType(DateTime)))
                .Columns.Add(New DataColumn("ValBoolean", GetType(Boolean)))
                ' Argument rows number themselves from 1; the link to their command goes through
                ' Idf, which holds the command Id (i + 1).
                .Columns(0).AutoIncrement = True
                .Columns(0).AutoIncrementSeed = 1
            End With

            ' Every command must get the same number of arguments. For two commands and six
            ' arguments each gets three; for two commands and five arguments 2.5 differs from
            ' CInt(2.5) = 2, so nothing is written and False is returned.
            Dim ArgNb = Args.Count / Cmd.Count()
            Dim ArgIm = CInt(ArgNb)
            If ArgNb <> ArgIm Then
                SendCmdFile = False
                Exit Function
            End If

            For i As Integer = 0 To Cmd.Count() - 1
                Dim IdArg As Integer = i + 1
                Dim CmdRow As DataRow = CmdRecordset.Tables.Item(0).NewRow()
                CmdRow("Id") = IdArg
                CmdRow("Command") = Cmd(i)

                CmdRecordset.Tables.Item(0).Rows.Add(CmdRow)

                ' Command i takes the consecutive slice from i*ArgIm to i*ArgIm + ArgIm - 1; with
                ' three arguments each, command 1 gets 3 to 5.
                For j = i * ArgIm To i * ArgIm + ArgIm - 1
                    Dim ArgRow As DataRow = CmdRecordset.Tables.Item(1).NewRow()
                    ArgRow("Idf") = IdArg

                    Dim Arg As Object = Args(j)
                    ' The type codes written here are the ones ExecuteXmlCmd decodes. An argument
                    ' of any other type still gets a row, but one with no Type value.
                    If Arg.GetType = GetType(Integer) Then
                        ArgRow("Type") = 1
                        ArgRow("ValInt") = CInt(Arg)
                    ElseIf Arg.GetType = GetType(Long) Then
                        ArgRow("Type") = 2
                        ArgRow("ValLong") = CLng(Arg)
                    ElseIf Arg.GetType = GetType(Double) Then
                        ArgRow("Type") = 3
                        ArgRow("ValDouble") = CDbl(Arg)
                    ElseIf Arg.GetType = GetType(String) Then
                        ArgRow("Type") = 4
                        ArgRow("ValString") = CStr(Arg)
                    ElseIf Arg.GetType = GetType(DateTime) Then
                        ArgRow("Type") = 5
                        ArgRow("ValDatetime") = CDate(Arg)
                    ElseIf Arg.GetType = GetType(Boolean) Then
                        ArgRow("Type") = 6
                        ArgRow("ValBoolean") = CBool(Arg)
                    End If

                    CmdRecordset.Tables.Item(1).Rows.Add(ArgRow)
                Next
            Next

            CmdRecordset.WriteXml(CmdFile, XmlWriteMode.WriteSchema)
            If Waiting Then
                ' Polls 101 times at 200 ms, about twenty seconds in all. True means the reader
                ' deleted the file; False means it is still there after the timeout.
                For j = 0 To 100
                    Threading.Thread.Sleep(200)

                    If System.IO.File.Exists(CmdFile) = False Then
                        SendCmdFile = True
                        Exit Function
                    End If
                Next
                SendCmdFile = False
                Exit Function
            End If

            SendCmdFile = True
        Catch ex As Exception
            ' After an exception the function shows the message and returns its default value,
            ' False.
            MsgBox("SendCmdFile: " & Err.Description, MsgBoxStyle.SystemModal)
        End Try
    End Function

    ''' <summary>
    ''' X selects the serial list: 1 the Pro list, 2 the Std list, and any other value the tools
    ''' list. The check compares the three characters at positions 4 to 6 of GetId(); for an Id
    ''' starting "ABCDEF" that is "DEF".
    ''' </summary>
    Public Function CheckRegistration(ByVal X As Integer, Optional ByVal Silent As Boolean = False) As Boolean
        If RegChecked = False Then
            Try
                ' A failed or throwing CheckReg returns False and leaves RegChecked unset, so the
                ' next call checks again.
                If CheckReg() = False Then Return False
                RegChecked = True
            Catch ex As Exception
                'License mismatch
                Return False
            End Try
        End If

        Try
            Dim ValidSN() As String = ValidSNTools
            If X = 1 Then
                ValidSN = ValidSNPro
            ElseIf X = 2 Then
                ValidSN = ValidSNStd
            End If

            Dim Regnr As String = GetId()
            Dim ValidCode As String = Regnr.Substring(3, 3)
            If Not ValidSN.Contains(ValidCode) Then
                'Limited version
                If Silent = False Then MsgBox(txLimited & vbCr & Regnr, MsgBoxStyle.SystemModal)
                Return False
            End If


            CheckRegistration = True

        Catch ex As Exception
            CheckRegistration = False
        End Try

    End Function

    ''' <summary>
    ''' Finds the install folder from the machine-wide uninstall entry of a fixed product key,
    ''' falling back to the Wow6432Node view when the native view lacks it. An empty InstallLocation
    ''' falls back to the folder of the file named in Readme, with a trailing backslash; otherwise
    ''' the result is "".
    ''' </summary>
    Public Function GetPrjAppPath() As String
        Dim str As String = "Software\Microsoft\Windows\CurrentVersion\Uninstall\"
        Dim RootFolder = "{DB290C30-10EF-43D4-ACA5-B607AC2A8A5E}"
        If Registry.LocalMachine.OpenSubKey(str & RootFolder) Is Nothing Then
            str = "Software\Wow6432Node\Microsoft\Windows\CurrentVersion\Uninstall\"
        End If
        Dim Rtpath As String = read_value(RegistryRoot.LocalMachine, str & RootFolder & "\InstallLocation")
        If Rtpath = "" Then
            Dim Readme = read_value(RegistryRoot.LocalMachine, str & RootFolder & "\Readme")
            If Readme = "" Then
                Return ""
            End If

            Dim TcmdFile As New System.IO.FileInfo(Readme)
            If TcmdFile.Exists Then
                Rtpath = TcmdFile.DirectoryName & "\"
            Else
                Rtpath = ""
            End If
        End If
        Return Rtpath
    End Function

    Function ValidateDate(ByVal Value As Object)
        ' Return DBNull if value is db null
        If IsDBNull(Value) Then Return DBNull.Value
        ' Return DBNull if not a date
        If Not IsDate(Value) Then Return DBNull.Value
        ' Return DBNull if date is out of range for SQL Server datetime
        Dim dateValue As DateTime = CDate(Value)
        ' Both bounds are exclusive: years 1901 to 2078 pass, while a date in 1900 or 2079 returns
        ' DBNull. A passing value is returned as the original object, not as the converted
        ' DateTime.
        If Not (dateValue.Year > 1900 And dateValue.Year < 2079) Then
            Debug.Print(Value.ToString)
            Return DBNull.Value
        End If

        Return Value
    End Function

    ''' <summary>
    ''' Only dots are turned into the culture's decimal separator, so "0.5" reads as 0.5 in a
    ''' comma-decimal culture; text that IsNumeric rejects gives 0.
    ''' </summary>
    Public Function StringToDouble(ByVal StringValue As String) As Double
        Dim Res As Double = 0.0
        Dim Ctxt As String = ""
        Dim res1 As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        Ctxt = Replace(StringValue, ".", res1)
        If IsNumeric(Ctxt) = True Then Res = Convert.ToDouble(Ctxt)

        Return Res
    End Function

    Public Sub PsDim(Optional ByVal scale As Double = 0)
        ' Create DimStyle for given ViewportScale
        Dim Tilemode As Integer = CInt(Bricscad.ApplicationServices.Application.GetSystemVariable("TILEMODE"))
        Dim CViewport As Integer = CInt(Bricscad.ApplicationServices.Application.GetSystemVariable("CVPORT"))


        ' Only a layout viewport (TILEMODE 0, CVPORT above 1) or model space (TILEMODE 1) does
        ' anything; paper space outside any viewport leaves the styles unchanged.
        If Tilemode = 0 And CViewport > 1 Then
            ' A zero argument means "use the viewport's own scale", so PsDim(0) takes the active
            ' viewport's CustomScale.
            If scale = 0 Then
                Dim Vp As BricscadDb.AcadPViewport = AcDoc.ActivePViewport
                'Get scale from Viewport
                scale = Vp.CustomScale
            End If
            psdimmake(scale)
        ElseIf Tilemode = 1 Then
            Dim CurScale As String = CStr(Bricscad.ApplicationServices.Application.GetSystemVariable("CANNOSCALEVALUE"))
            scale = StringToDouble(CurScale)
            ' An annotation scale of 0 or unparsable text falls back to 0.5 before psdimmake
            ' inverts it.
            If scale = 0 Then scale = 0.5
            psdimmake(scale)
        End If
    End Sub

    ''' <summary>
    ''' Creates or reuses an annotative multileader style named "ML_PS" plus floor(10*zoom + 0.1)
    ''' and makes it current. Zoom 50 gives "ML_PS500" and zoom 2.5 gives "ML_PS25"; the 0.1 keeps a
    ''' value like 2.4999 from dropping to 24.
    ''' </summary>
    Public Sub PsMlMake(ByVal zoom As Double)
        Dim StDimMlt As Double = 2.5
        Dim StTextHeight As Double = 5.0
        Dim Tblockname As String = "ML_PSTemplate"

        Try
            Dim zoomFactor As Double = zoom
            ' Unlike psdimmake, zoom is used here as a direct multiplier, not inverted.
            Dim ZoomFactorInt As Integer = CInt(Math.Floor(10 * zoomFactor + 0.1))
            Dim Mlstylename = "ML_PS" + ZoomFactorInt.ToString

            ' Get the current document and database
            Dim ActDoc As Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            Dim Ed As Editor = ActDoc.Editor
            Dim acCurDb As Database = ActDoc.Database

            ' Lock the document and start a transaction
            Using myDocLock As DocumentLock = ActDoc.LockDocument()

                Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()


                    Try
                        Dim acMLeaderStyleDict As DBDictionary = CType(
                       acTrans.GetObject(acCurDb.MLeaderStyleDictionaryId,
                                      OpenMode.ForRead), DBDictionary)
                        ' The base style starts as the current multileader style and is replaced
                        ' by ML_PSTemplate when the dictionary holds that style.
                        Dim aOsndId As ObjectId = acCurDb.MLeaderstyle
                        Dim acOsnd As MLeaderStyle = CType(acTrans.GetObject(aOsndId,
                        OpenMode.ForRead), MLeaderStyle)

                        If acMLeaderStyleDict.Contains("ML_PSTemplate") = True Then
                        Else
                            ' If the template style is missing, the template drawing is inserted
                            ' into model space and the reference erased at once, so only the
                            ' definitions it carries stay behind.
                            Dim strFileName As String = AppPath & "\" & Tblockname & ".dwg"
                            If System.IO.File.Exists(strFileName) Then
                                Dim Loc() As Double = {0.0, 0.0, 0.0}
                                Dim blkBrick92 As BricscadDb.AcadBlockReference =
                                    AcDoc.ModelSpace.InsertBlock(Loc, strFileName, 1, 1, 1, 0)
                                blkBrick92.Erase()
                            End If
                        End If


                        ' Write access is needed for SetAt below; the dictionary is checked again
                        ' here, after the possible template insert.
                        acMLeaderStyleDict.UpgradeOpen()
                        If acMLeaderStyleDict.Contains("ML_PSTemplate") = True Then
                            Dim aOsnd2Id As ObjectId = acMLeaderStyleDict.GetAt("ML_PSTemplate")
                            acOsnd = CType(acTrans.GetObject(aOsnd2Id,
                                     OpenMode.ForRead), MLeaderStyle)
                            ' Arrow size and text height come from the template when it exists;
                            ' otherwise the defaults 2.5 and 5.0 apply. Both are multiplied by
                            ' zoom, so zoom 50 gives arrow 125 and text 250 with the defaults.
                            StDimMlt = acOsnd.ArrowSize
                            StTextHeight = acOsnd.TextHeight
                        End If

                        If acMLeaderStyleDict.Contains(Mlstylename) = True Then
                        Else
                            ' Create a new MLeaderStyle
                            Dim acMlSt As MLeaderStyle =
                                New MLeaderStyle()


                            ' Add the new MLeaderStyle to the MleaderStyle
                            ' dictionary and the transaction
                            acMLeaderStyleDict.SetAt(Mlstylename, acMlSt)
                            ' CopyFrom copies everything from the base style; the lines that
                            ' follow then override annotative state, scale, sizes, text attachment
                            ' and text color.
                            acMlSt.CopyFrom(acOsnd)
                            acMlSt.Annotative = AnnotativeStates.True
                            acMlSt.Scale = 1.0
                            acMlSt.ArrowSize = StDimMlt * zoomFactor
                            acMlSt.TextHeight = StTextHeight * zoomFactor


                            acMlSt.TextAttachmentType = acOsnd.TextAttachmentType
                            acMlSt.TextColor = acOsnd.TextColor

                            acMLeaderStyleDict.DowngradeOpen()
                            ' Registering the new style with the transaction makes Commit store
                            ' it; an error before Commit shows a message, and the transaction is
                            ' disposed without committing.
                            acTrans.AddNewlyCreatedDBObject(acMlSt, True)
                        End If
                        Dim aOsnd3Id As ObjectId = acMLeaderStyleDict.GetAt(Mlstylename)
                        acCurDb.MLeaderstyle = aOsnd3Id
                        acTrans.Commit()


                    Catch ex As Exception
                        MsgBox("PsMlmake: " & Err.Description, MsgBoxStyle.SystemModal)
                    End Try
                End Using
            End Using
        Catch ex2 As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns the trailing run of digits when the name contains "DIM_PS" (case-sensitive):
    ''' "DIM_PS_A500" gives "500", while "DIM_PS" or a lower-case name gives "".
    ''' </summary>
    Public Function GetNuberFromStylename(ByVal dims As String) As String
        Dim StNumber As String = ""
        If dims.Contains("DIM_PS") Then
            Dim Nl As Integer = dims.Count
            For i = 0 To dims.Length - 1
                ' The walk starts at the last character and moves left, prepending digits until
                ' the first non-digit ends it.
                Nl = Nl - 1
                Dim strA As String = dims.Substring(Nl, 1)
                If IsNumeric(strA) Then
                    StNumber = strA & StNumber
                Else
                    Exit For
                End If
            Next
        End If
        Return StNumber
    End Function

    ''' <summary>
    ''' Builds a set of dimension styles for one viewport scale, named "DIM_PS" + suffix +
    ''' floor(10/zoom + 0.1), and makes it current. It also creates a layer with the same name and,
    ''' inside a layout viewport, freezes the other DIM_PS layers there. For zoom 0.02 the factor is
    ''' 50, so a style with no suffix is "DIM_PS500".
    ''' </summary>
    Public Sub psdimmake(ByVal zoom As Double)
        Dim Tblockname As String
        Try
            Acad = GetObject(, "BricscadApp.AcadApplication")

            AcDoc = Acad.ActiveDocument
            Tblockname = "DIM_PSTemplate"
            Dim Tplblock As String = Tblockname
            Dim attach4 As String = ""
            Dim dimstyle As String = CStr(AcDoc.GetVariable("DIMSTYLE"))
            Dim strPsfind As String = "DIM_PS"
            ' A current style containing "DIM_PSTemp" other than the template itself becomes the
            ' template, and the text after its first ten characters becomes the suffix, so
            ' "DIM_PSTempX" gives "X".
            If dimstyle.Contains("DIM_PSTemp") Then
                If Tblockname.ToLower <> dimstyle.ToLower Then
                    Tblockname = dimstyle
                    attach4 = dimstyle.Substring(10)
                End If
            Else
                ' Otherwise digits are stripped first: "DIM_PS_A500" becomes "DIM_PS_A", giving
                ' suffix "_A", with "DIM_PS_A500" itself as the template.
                Dim dstylename As String = ""
                For i = 0 To dimstyle.Length - 1
                    Dim strA As String = dimstyle.Substring(i, 1)
                    If Not IsNumeric(strA) Then
                        dstylename = dstylename & strA
                    End If
                Next
                If dstylename.Contains(strPsfind) Then
                    If dstylename.Length > 6 Then
                        attach4 = dstylename.Substring(6)
                        Tblockname = dimstyle
                    End If
                End If
            End If
            Dim Tilemode As Integer = CInt(AcDoc.GetVariable("TILEMODE"))
            Dim CViewport As Integer = CInt(AcDoc.GetVariable("CVPORT"))
            Dim zoomFactor As Double = 1 / zoom
            Dim ZoomFactorInt As Integer = CInt(Math.Floor(10 * zoomFactor + 0.1))
            Dim stylename = strPsfind & attach4 & ZoomFactorInt.ToString
            ' An existing style for this scale is just made current; in that case neither the
            ' scale list nor CANNOSCALE changes.
            If CheckDimstyle(stylename, AcDoc) = True Then
                AcDoc.ActiveDimStyle = AcDoc.DimStyles.Item(stylename)
            Else
                If CheckDimstyle(Tblockname, AcDoc) = True Then
                Else
                    Dim strFileName As String = AppPath & "\" & Tplblock & ".dwg"
                    ' A missing template is loaded by inserting the template drawing and erasing
                    ' the reference. If the style is still missing after that, an empty style of
                    ' that name is created.
                    If System.IO.File.Exists(strFileName) Then
                        Dim Loc() As Double = {0.0, 0.0, 0.0}
                        Dim blkBrick92 As BricscadDb.AcadBlockReference =
                            AcDoc.ModelSpace.InsertBlock(Loc, strFileName, 1, 1, 1, 0)
                        blkBrick92.Erase()
                    End If
                    If Not CheckDimstyle(Tblockname, AcDoc) Then
                        Dim Ds As BricscadDb.AcadDimStyle = AcDoc.DimStyles.Add(Tblockname)
                        Ds.CopyFrom(AcDoc.ModelSpace(0))
                    End If
                End If

                ' The endings are the base style plus the standard child-style suffixes: $2
                ' angular, $3 diameter, $4 radius, $7 leader.
                Dim stylendings(4) As String
                stylendings(0) = ""
                stylendings(1) = "$2"
                stylendings(2) = "$3"
                stylendings(3) = "$4"
                stylendings(4) = "$7"

                For i = 0 To stylendings.Count - 1
                    ' Each child is copied from the template's child of the same ending, made
                    ' active, given DIMSCALE equal to the viewport factor, and then refreshed from
                    ' the document so that the new DIMSCALE is stored in the style. A child the
                    ' template lacks makes that step fail silently.
                    Try
                        Dim DimStyleA As BricscadDb.AcadDimStyle = AcDoc.DimStyles.Add(stylename + stylendings(i))
                        DimStyleA.CopyFrom(AcDoc.DimStyles.Item(Tblockname + stylendings(i)))
                        DimStyleA.Name = stylename + stylendings(i)
                        AcDoc.ActiveDimStyle = AcDoc.DimStyles.Item(stylename + stylendings(i))
                        AcDoc.SetVariable("DIMSCALE", zoomFactor)
                        DimStyleA.CopyFrom(AcDoc)
                    Catch ex As Exception
                    End Try
                Next
                ' The base style ends up current, and its scale is added to the scale list and set
                ' as CANNOSCALE.
                AcDoc.ActiveDimStyle = AcDoc.DimStyles.Item(stylename)

                Dim CScale = GetScale(zoom)
                AddScaleToList(CScale)
                SetVariable("CANNOSCALE", CScale)
            End If

            If Not CheckLayer(stylename, AcDoc, False) Then CreateLayer(stylename, "Continuous", 9, True)

            If Tilemode = 0 And CViewport > 1 Then VPFreezeLayers(stylename, "dim_ps")
        Catch ex As Exception
            MsgBox("psdimmake: " & Err.Description, MsgBoxStyle.SystemModal)
        End Try
    End Sub


    ''' <summary>
    ''' Handles the viewport layers of the current style. The layer named after the style, and any
    ''' layer with the same prefix and the same trailing number, get VPThawLayer with False.
    ''' Prefixed layers with a different or missing number get True, except the style's own layer.
    ''' </summary>
    Public Sub VPFreezeLayers(ByVal stylename As String, ByVal FreezeLayers As String)
        'Thaw current Style in current Viewport
        If IsLayerExist(stylename) = True Then
            VPThawLayer(stylename, False)
            Dim laymid As BricscadDb.AcadLayer = AcDoc.Layers.Item(stylename)
            ' ViewportDefault is the COM layer setting that freezes the layer in newly created
            ' viewports.
            laymid.ViewportDefault = True
        End If
        'Then freeze all other dim_ps Styles in current Viewport
        Dim myVP As BricscadDb.AcadPViewport = AcDoc.ActivePViewport
        Dim Fl As Integer = FreezeLayers.Length


        Dim strNumber As String = GetNuberFromStylename(stylename)

        For Each Layer As BricscadDb.AcadLayer In AcDoc.Layers
            ' Names no longer than the prefix are skipped, so a bare "dim_ps" layer is never
            ' touched; the prefix test ignores case.
            If Layer.Name.Length > Fl Then
                Dim LStr As String = Layer.Name.Substring(0, Fl)
                If LStr.ToLower = FreezeLayers.ToLower Then
                    'Sort of layer Found
                    Dim NextLayer As Boolean = False
                    Dim NextPsStyle As Boolean = False
                    Dim laystr As String = GetNuberFromStylename(Layer.Name)
                    ' An empty number on either side counts as a mismatch. With style
                    ' "DIM_PS_A500", layer "DIM_PS500" matches and "DIM_PS200" does not.
                    If laystr <> "" And strNumber <> "" Then
                        If laystr = strNumber Then
                            NextLayer = True
                        End If
                    End If
                    If NextLayer = False Then
                        If Layer.Name.ToLower <> stylename.ToLower Then
                            VPThawLayer(Layer.Name, True)
                        End If
                    Else
                        VPThawLayer(Layer.Name, False)
                    End If
                    If NextPsStyle = True Then
                        Continue For
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' The name comparison ignores case; an empty style collection returns False.
    ''' </summary>
    Private Function CheckDimstyle(ByVal stylename As String, ByVal myDoc As BricscadApp.AcadDocument) As Boolean
        Dim DimList As BricscadDb.AcadDimStyles = myDoc.DimStyles
        For i = 0 To DimList.Count - 1
            Dim Dimstyle As BricscadDb.AcadDimStyle = DimList(i)
            Dim Dimstr As String = Dimstyle.Name
            If Dimstr.ToLower = stylename.ToLower Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Picks and usually activates the layer for the current dimension style. DIM_PS styles are
    ''' refreshed through PsDim first, and that can change DIMSTYLE, so the style is read again
    ''' before mapping. Returns the layer name, or "" on any error.
    ''' </summary>
    Public Function b_lay(Optional ByVal setcurrent As Boolean = True, Optional ByVal scale As Double = 0) As String
        Dim dimlayer As String  'Layer Name
        Dim Stylename As String ' dimstylename
        Dim ss As String
        Try

            Acad = GetObject(, "BricscadApp.AcadApplication")
            AcDoc = Acad.ActiveDocument
            Stylename = CStr(AcDoc.GetVariable("DIMSTYLE"))
            ss = Stylename
            ' Names of five characters or fewer are compared whole, since Substring(0, 6) needs at
            ' least six.
            If Stylename.Length > 5 Then
                ss = Stylename.Substring(0, 6)
            End If

            Dim Tilemode As Integer = CInt(AcDoc.GetVariable("TILEMODE"))
            Dim CViewport As Integer = CInt(AcDoc.GetVariable("CVPORT"))
            If ss.ToLower = "dim_ps" Then
                PsDim(scale)
            End If
            If Tilemode = 0 And CViewport > 1 Then
                If ss.ToLower = "dim_ps" Then
                Else
                    ' Inside a layout viewport a non-DIM_PS style gets VPThawLayer on the layer
                    ' named after the style.
                    VPThawLayer(Stylename, False)
                End If
            End If

            'Setting Paperspace Layer for normal dimensioning
            Stylename = CStr(AcDoc.GetVariable("DIMSTYLE"))
            dimlayer = Stylename
            ' The mbp styles map to short layer names, for example "mbp_dim2" to "dim_2" and
            ' "mbp_lead1" to "lead_1"; any other style uses a layer with its own name.
            If Stylename.ToLower = "mbp_dim1" Then dimlayer = "dim_1"
            If Stylename.ToLower = "mbp_dim2" Then dimlayer = "dim_2"
            If Stylename.ToLower = "mbp_dim3" Then dimlayer = "dim_3"
            If Stylename.ToLower = "mbp_dim4" Then dimlayer = "dim_4"
            If Stylename.ToLower = "mbp_lead1" Then dimlayer = "lead_1"
            If Stylename.ToLower = "mbp_lead2" Then dimlayer = "lead_2"
            If Stylename.ToLower = "mbp_lead3" Then dimlayer = "lead_3"
            ' Layers made here use color index 9 and a Continuous linetype.
            If CheckLayer(dimlayer, AcDoc, False) = False Then CreateLayer(dimlayer, "Continuous", 9, True)
            If setcurrent = True Then SetCurrentLayer(dimlayer)
            Return dimlayer
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Makes MVIEW current in model space and paper space. Inside a layout viewport it uses MVIEW2
    ''' instead; each layer is created with its own color index if missing.
    ''' </summary>
    Public Sub m_lay()
        Dim myCol As String  'Layer Name
        Acad = GetObject(, "BricscadApp.AcadApplication")
        AcDoc = Acad.ActiveDocument
        Dim Tilemode As Integer = CInt(AcDoc.GetVariable("TILEMODE"))
        Dim CViewport As Integer = CInt(AcDoc.GetVariable("CVPORT"))

        'Setting Machine Layer
        myCol = "MVIEW"
        If Tilemode = 0 And CViewport > 1 Then
            myCol = "MVIEW2"
            If CheckLayer(myCol, AcDoc, False) = False Then CreateLayer(myCol, "Continuous", 191, False)
        Else
            If CheckLayer(myCol, AcDoc, False) = False Then CreateLayer(myCol, "Continuous", 6, False)
        End If
        SetCurrentLayer(myCol)
    End Sub

    ''' <summary>
    ''' USERS3 holds the layer prefix and USERS4 the default suffix. An empty or "OFF" prefix does
    ''' nothing. A suffix of "", "edge" or "cont" is replaced by USERS4, or "EDGE" when USERS4 is
    ''' empty or "OFF": prefix "PART" with both empty gives "PART_EDGE".
    ''' </summary>
    Public Sub switch_lay(ByVal lint As String)
        Dim myCol As String  'Layer Name
        Acad = GetObject(, "BricscadApp.AcadApplication")
        AcDoc = Acad.ActiveDocument
        Dim dinam As String = CStr(AcDoc.GetVariable("USERS3"))   'x-name
        Dim dinam2 As String = CStr(AcDoc.GetVariable("USERS4"))   'x-switch
        If dinam = "" Then dinam = "OFF"
        If dinam <> "OFF" Then
            If lint = "" Or lint.ToLower = "edge" Or lint.ToLower = "cont" Then
                If dinam2 <> "" And dinam2 <> "OFF" Then
                    lint = dinam2
                Else
                    lint = "EDGE"
                End If
            End If

            myCol = dinam & "_" & lint

            If CheckLayer(myCol, AcDoc, False) = False Then CreateLayer(myCol, "Continuous", 0, True)
            SetCurrentLayer(myCol)
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Makes the WIPEOUT layer current, creating it with color index 27 when it is missing.
    ''' </summary>
    Public Sub w_lay()
        Dim myCol As String  'Layer Name
        Acad = GetObject(, "BricscadApp.AcadApplication")
        AcDoc = Acad.ActiveDocument
        myCol = "WIPEOUT"
        If CheckLayer(myCol, AcDoc, False) = False Then CreateLayer(myCol, "Continuous", 27, True)
        SetCurrentLayer(myCol)
    End Sub

    ''' <summary>
    ''' Picks the multileader layer. The viewport scale, or the model-space annotation scale, is
    ''' inverted into Zoom (default 0.5), so CustomScale 0.02 gives Zoom 50. That Zoom drives
    ''' PsMlMake before the layer named after the resulting style is made current.
    ''' </summary>
    Public Sub ml_lay()
        Dim ml As String  'Layer Name
        Dim CViewport As Integer
        Acad = GetObject(, "BricscadApp.AcadApplication")
        AcDoc = Acad.ActiveDocument
        Dim alang As New transLang
        Dim stylename As String = CStr(AcDoc.GetVariable("CMLEADERSTYLE"))
        ml = stylename
        Dim attachM4 As String = ""
        If stylename.Length > 2 Then attachM4 = stylename.Substring(0, 3)

        Dim Tilemode As Integer = CInt(AcDoc.GetVariable("TILEMODE"))
        CViewport = CInt(AcDoc.GetVariable("CVPORT"))
        Dim calcps As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        Dim Zoom As Double = 0.5
        If Tilemode = 0 And CViewport > 1 Then
            Dim Vp As BricscadDb.AcadPViewport = AcDoc.ActivePViewport
            'Get scale from Viewport
            Dim mxps As String = CStr(Vp.CustomScale)
            ' The scale text is normalised to the culture's decimal separator before the IsNumeric
            ' test, so a dot-formatted value still parses.
            mxps = Replace(mxps, ".", calcps)
            If IsNumeric(mxps) Then
                Zoom = 1 / Convert.ToDouble(mxps)
            End If
        ElseIf Tilemode = 1 Then
            Dim mxps As String = CStr(AcDoc.GetVariable("CANNOSCALEVALUE"))
            mxps = Replace(mxps, ".", calcps)
            If IsNumeric(mxps) Then Zoom = 1 / Convert.ToDouble(mxps)
        End If

        ' The current-user settings key is created up front so that the set_Key_Value calls below
        ' have a parent key.
        If Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\CALDATEC\MBA-Tools") Is Nothing Then
            create_Sub_Key(RegistryRoot.CurrentUser, "Software\CALDATEC\MBA-Tools")
        End If
        ' Styles already starting with "ml_" (any case) are always rebuilt for the scale; other
        ' styles are switched only when the dimension style is a DIM_PS one.
        If attachM4.ToLower = "ml_" Then
            PsMlMake(Zoom)
            stylename = CStr(AcDoc.GetVariable("CMLEADERSTYLE"))
        Else
            Dim Mllay As String = CStr(AcDoc.GetVariable("DIMSTYLE"))
            Dim GetMl As String = ""
            If Mllay.Length > 5 Then GetMl = Mllay.Substring(0, 6)
            If GetMl.ToLower = "dim_ps" Then

                ' Unless asking has been turned off, the user chooses. Yes stores
                ' AutoMlStyleChange "True" and builds the style, No stores "False", and the
                ' checkbox stops later prompts.
                Dim AskMlstyleC As String = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\MBA-Tools\AskMlStyleChange")
                If AskMlstyleC <> "False" Then
                    Using AskfrmMlStyle As New frmDialog
                        AskfrmMlStyle.TextBoxEnter.Visible = False
                        If xmlpath <> "" Then alang.Init(basInit.Lang, AskfrmMlStyle, basInit.xmlpath)
                        AskfrmMlStyle.Btn_OK_Dialog.Text = txYes
                        AskfrmMlStyle.btn_Escape_Dialog.Text = txNo
                        AskfrmMlStyle.LabelMessage.Height = AskfrmMlStyle.LabelMessage.Height + 30
                        AskfrmMlStyle.LabelMessage.Text = txDimSystem
                        AskfrmMlStyle.ShowDialog()
                        If AskfrmMlStyle.CheckBoxDisable.Checked = True Then
                            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\MBA-Tools\AskMlStyleChange", "False")
                        End If
                        If AskfrmMlStyle.DialogResult = DialogResult.OK Then
                            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\MBA-Tools\AutoMlStyleChange", "True")
                            PsMlMake(Zoom)
                            stylename = CStr(AcDoc.GetVariable("CMLEADERSTYLE"))
                        ElseIf AskfrmMlStyle.DialogResult = DialogResult.Cancel Then
                            set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\MBA-Tools\AutoMlStyleChange", "False")
                        End If
                    End Using
                Else
                    ' With prompting off, the stored AutoMlStyleChange answer decides, and only
                    ' the exact text "True" builds the style.
                    Dim AutoDimmlstyleC As String = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\MBA-Tools\AutoMlStyleChange")
                    If AutoDimmlstyleC = "True" Then
                        PsMlMake(Zoom)
                        stylename = CStr(AcDoc.GetVariable("CMLEADERSTYLE"))
                    End If
                End If
            End If
        End If
        If CheckLayer(stylename, AcDoc, False) = False Then
            CreateLayer(stylename, "Continuous", 9, True)
        End If
        SetCurrentLayer(stylename)


        Try
            ' Inside a layout viewport the other "ml_ps" layers are handled as for dimension
            ' styles; errors are ignored.
            If Tilemode = 0 And CViewport > 1 Then VPFreezeLayers(stylename, "ml_ps")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shared by the x_, k_ and p_ helpers: it creates the layer with color index 9 when missing
    ''' and makes it current.
    ''' </summary>
    Private Sub LayerMake(ByVal dimlayer As String)
        Acad = GetObject(, "BricscadApp.AcadApplication")
        AcDoc = Acad.ActiveDocument
        If CheckLayer(dimlayer, AcDoc, False) = False Then
            CreateLayer(dimlayer, "Continuous", 9, True)
        End If
        SetCurrentLayer(dimlayer)
    End Sub

    Public Sub x_lay()
        Dim dimlayer As String = "XREF"
        LayerMake(dimlayer)
    End Sub

    Public Sub k_lay()
        Dim dimlayer As String = "xline"
        LayerMake(dimlayer)
    End Sub

    ''' <summary>
    ''' 018_POINT is also the helper layer of DrawBoundaryCom, which moves the current layer off it
    ''' before drawing.
    ''' </summary>
    Public Sub p_lay()
        Dim dimlayer As String = "018_POINT"
        LayerMake(dimlayer)
    End Sub


    ''' <summary>
    ''' Moves the objects already selected when the call starts (the pickfirst set) onto layer Lay,
    ''' but only if that layer exists. An error stops the loop and leaves the objects already done
    ''' moved. SendEscape is called afterwards.
    ''' </summary>
    Public Sub ChangeObjectLayersCom(ByVal Lay As String)
        Acad = GetObject(, "BricscadApp.AcadApplication")
        AcDoc = Acad.ActiveDocument
        ' The named set is created and deleted at once; the variable is then pointed at the
        ' pickfirst set, which is the set deleted at the end.
        Dim SSet As BricscadApp.AcadSelectionSet = AcDoc.SelectionSets.Add("LayObj" & Now.ToString)
        SSet.Delete()
        Dim SetObj As BricscadDb.AcadEntity
        SSet = CType(AcDoc.PickfirstSelectionSet, BricscadApp.AcadSelectionSet)
        If (SSet.Count > 0) Then
            Try
                If IsLayerExist(Lay) Then
                    For newIntegerCounter As Integer = 0 To SSet.Count - 1
                        SetObj = SSet(newIntegerCounter)
                        SetObj.Layer = Lay
                        SetObj.Update()
                    Next
                End If
            Catch ex As Exception
            End Try
        End If
        SSet.Delete()
        SendEscape()
    End Sub
    ''' <summary>
    ''' Finds the entity by handle, zooms to its centre and highlights it, then returns the entity.
    ''' After a failure it returns whatever was found so far, Nothing if the handle lookup failed.
    ''' </summary>
    Public Function HighlightAndZoomSingleEntity(ByVal Ref As String)
        Acad = GetObject(, "BricscadApp.AcadApplication")
        Dim num_pick As Integer = 0
        Dim PickP(2) As Object
        Dim Lcsname As String = ""
        Dim ArrObj As BricscadDb.AcadEntity = Nothing
        Dim res2 As Object
        Dim doc As BricscadApp.AcadDocument
        Try
            doc = Acad.ActiveDocument
            Dim Geom As Object = Nothing
            Dim avpL As Object = Nothing
            ArrObj = doc.HandleToObject(Ref)
            ArrObj.GetBoundingBox(Geom, avpL)

            ' Both bounding-box corners are converted from world to current UCS coordinates,
            ' because ZOOM reads typed points in UCS.
            Geom = doc.Utility.TranslateCoordinates(Geom, BricscadDb.AcCoordinateSystem.acWorld, BricscadDb.AcCoordinateSystem.acUCS, 0)
            avpL = doc.Utility.TranslateCoordinates(avpL, BricscadDb.AcCoordinateSystem.acWorld, BricscadDb.AcCoordinateSystem.acUCS, 0)

            ' For a box from (0,0) to (20,10): rad1 = 10 and rad2 = 5, the centre is (10,5) and
            ' the zoom height is 10*rad1 = 100.
            Dim rad1 As Double = (avpL(0) - Geom(0)) / 2
            Dim rad2 As Double = (avpL(1) - Geom(1)) / 2


            PickP(0) = Geom(0) + rad1
            PickP(1) = Geom(1) + rad2
            PickP(2) = 0.0

            ' Commas are replaced by dots so that a comma-decimal culture still types "12.5,4" and
            ' not "12,5,4".
            Dim ProductInfo As String = Replace(PickP(0).ToString, ",", ".") & "," & Replace(PickP(1).ToString, ",", ".")
            Dim propX As Double = rad1 * 10
            Dim PropInfo As String = Replace(propX.ToString, ",", ".")
            doc.SendCommand("ZOOM _C " & ProductInfo & " " & PropInfo & " ")
            ArrObj.Highlight(True)
            res2 = ArrObj
        Catch ex As Exception
            res2 = ArrObj
        End Try
        Return res2
    End Function
    ''' <summary>
    ''' Selects all INSERT entities (DXF group 0) and highlights each block reference whose handle
    ''' text occurs anywhere in Ref, so one string can carry several handles. The selection set is
    ''' deleted in Finally.
    ''' </summary>
    Public Sub HighlightEntity(ByVal Ref As String)
        Acad = GetObject(, "BricscadApp.AcadApplication")
        Dim doc As BricscadApp.AcadDocument = Acad.ActiveDocument
        Dim num_pick As Integer = 0
        Dim Bric As BricscadDb.AcadBlockReference = Nothing
        Dim RefnB As String = ""
        Dim AcadE As BricscadDb.AcadEntity = Nothing
        Dim SketSet As BricscadApp.AcadSelectionSet = Nothing
        Try
            ' The set name carries a time-based hex suffix so that repeated calls do not reuse a
            ' name.
            SketSet = doc.SelectionSets.Add("Pos" & Hex(Format(Now, "yyMMddHHmmss")).ToString)
            SketSet.Clear()

            'Filter on block references
            Dim DxfGroup(0) As Short
            DxfGroup(0) = 0
            Dim DxfData(0) As Object
            DxfData(0) = "INSERT"

            SketSet.Select(BricscadDb.AcSelect.acSelectionSetAll, , , DxfGroup, DxfData)
            num_pick = SketSet.Count
            For i As Integer = 0 To num_pick - 1
                If SketSet.Item(i).ObjectName = "AcDbBlockReference" Then
                    Bric = SketSet.Item(i)
                    RefnB = Bric.Handle
                    If InStr(Ref, RefnB) > 0 Then Bric.Highlight(True)
                End If
            Next

        Catch ex As Exception
        Finally
            If Not SketSet Is Nothing Then SketSet.Delete()
        End Try
    End Sub

    Public Sub MLeaderOnOffCom(ByVal Lon As Boolean)
    End Sub

#Region "Files"
    ''' <summary>
    ''' Ext must include the dot: ".dwg" gives the filter "File:  (*.dwg)|*.dwg", and an empty Ext
    ''' shows all files. Cancel, an empty name or any error returns "".
    ''' </summary>
    Public Function OpenFile(Optional ByVal Path As String = "", Optional ByVal Ext As String = "") As String
        Dim Txt As String = "File: "
        Dim OFD As OpenFileDialog
        Try
            If Ext = "" Then Ext = ".*"
            OFD = New OpenFileDialog
            OFD.Title = ""
            If Path <> "" Then OFD.InitialDirectory = Path
            OFD.Filter = Txt & " (*" & Ext & ")|*" & Ext
            OFD.FilterIndex = 1
            OFD.AddExtension = True
            OFD.RestoreDirectory = True
            If OFD.ShowDialog = DialogResult.OK Then
                If OFD.FileName <> "" Then
                    Debug.Print(OFD.FileName)
                    Return OFD.FileName
                Else
                    Return ""
                End If
            Else
                Return ""
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Same filter rules as OpenFile, but without error handling: an exception from the dialog
    ''' reaches the caller.
    ''' </summary>
    Public Function SaveFile(Optional ByVal Path As String = "", Optional ByVal Ext As String = "") As String
        Dim Txt As String = "File: "
        If Ext = "" Then Ext = ".*"
        Dim SFD As New SaveFileDialog
        SFD.Title = ""
        If Path <> "" Then SFD.InitialDirectory = Path
        SFD.Filter = Txt & " (*" & Ext & ")|*" & Ext
        SFD.FilterIndex = 1
        SFD.AddExtension = True
        SFD.RestoreDirectory = True
        If SFD.ShowDialog = DialogResult.OK Then
            If SFD.FileName <> "" Then
                Debug.Print(SFD.FileName)
                Return SFD.FileName

            Else
                Return ""
            End If
        Else
            Return ""
        End If
    End Function

    'Read Positions from Position Xml File
    Public Function ReadPosXml(ByVal DrawingPath As String, ByVal ObjectID As String) As String()
        ' Looks up a position record in "<drawing name>_PosDB.xml" beside the drawing; "plan.dwg"
        ' gives "plan_PosDB.xml" in the same folder. The first row whose Referenz contains
        ' ObjectID fills a 17-element array. No file, no match or an error returns a one-element
        ' array holding "".
        Dim myArr(16) As String
        Dim myArr2(0) As String
        myArr2(0) = ""
        If DrawingPath = "" Then Return myArr2
        Dim Cname As String = DrawingPath
        Dim myCount As Integer
        Dim myFile As New IO.FileInfo(Cname)
        ' Dropping the last four characters assumes a dot and a three-letter extension.
        Dim myName As String = Mid(myFile.Name, 1, myFile.Name.Length - 4)
        Dim FullName As String = myFile.Directory.FullName & "\" & myName & "_PosDB.xml"

        Dim CheckFound As Boolean = False
        Dim xmlRS As New DataSet
        If System.IO.File.Exists(FullName) Then
            xmlRS = GetXmlRecordset(FullName)
            If Not xmlRS Is Nothing Then
                Try
                    myCount = 0
                    For Each xmlrow As DataRow In xmlRS.Tables(0).Rows
                        ' Rows are read by position from TableOfMBA_PosAttribute; the loop over
                        ' table 0 only supplies how many rows to try.
                        xmlrow = xmlRS.Tables.Item("TableOfMBA_PosAttribute").Rows(myCount)
                        If InStr(xmlrow("Referenz"), ObjectID) > 0 Then
                            CheckFound = True
                            myArr(1) = DbStr(xmlrow("ZusatzText"))
                            ' Index 0 is PositionsNummer and index 1 is ZusatzText; indexes 2 to
                            ' 16 follow the columns in the order written here, and DBNull fields
                            ' become "".
                            myArr(0) = DbStr(xmlrow("PositionsNummer"))
                            myArr(2) = DbStr(xmlrow("Bezeichnung"))
                            myArr(3) = DbStr(xmlrow("BezLang"))
                            myArr(4) = DbStr(xmlrow("Material"))
                            myArr(5) = DbStr(xmlrow("Stück"))
                            myArr(6) = DbStr(xmlrow("Länge"))
                            myArr(7) = DbStr(xmlrow("WinkelLinks"))
                            myArr(8) = DbStr(xmlrow("WinkelRechts"))
                            myArr(9) = DbStr(xmlrow("Gewicht"))
                            myArr(10) = DbStr(xmlrow("Oberfläche"))
                            myArr(11) = DbStr(xmlrow("Bemerkung"))
                            myArr(12) = DbStr(xmlrow("Hauptposition"))
                            myArr(13) = DbStr(xmlrow("Breite"))
                            myArr(14) = DbStr(xmlrow("Höhe"))
                            myArr(15) = DbStr(xmlrow("Tiefe"))
                            myArr(16) = DbStr(xmlrow("ImportInStückliste"))
                            Return myArr
                        Else
                            myCount = myCount + 1
                            Continue For
                        End If
                    Next
                Catch ex As Exception
                    Return myArr2
                End Try
            End If
        Else
            Return myArr2
        End If
        Return myArr2
    End Function

    Private Function DbStr(ByVal Value As Object) As String
        If IsDBNull(Value) Then Return ""
        Return CStr(Value)
    End Function

    ''' <summary>
    ''' Never returns Nothing: a missing file makes it clear the name and loop back, which yields an
    ''' empty DataSet, and a read error clears whatever was loaded.
    ''' </summary>
    Private Function GetXmlRecordset(Optional ByRef XmlFile As String = "") As DataSet
        Dim ds As New DataSet()
        Try
Start1:
            If XmlFile <> "" Then
                If System.IO.File.Exists(XmlFile) Then
                    ds.ReadXml(XmlFile)
                Else
                    XmlFile = ""
                    GoTo Start1
                End If
            Else
                ds.Clear()
            End If
        Catch ex As Exception
            ds.Clear()
        End Try
        Return ds
    End Function

#End Region

#Region "Registry"

    ''' <summary>
    ''' Values live under the current user at Software\&lt;vendor&gt;\ProgName\Cn\Name, with one
    ''' subkey per control key Cn. The subkey is created first when missing.
    ''' </summary>
    Sub SaveKey(ByVal Cn As String, ByVal Name As String, ByVal Value As String)
        Dim ValueName As String = "Software\CALDATEC\" & ProgName & "\" & Cn & "\" & Name
        Dim subkeyName As String = "Software\CALDATEC\" & ProgName & "\" & Cn
        If Microsoft.Win32.Registry.CurrentUser.OpenSubKey(subkeyName) Is Nothing Then
            create_Sub_Key(RegistryRoot.CurrentUser, subkeyName)
        End If

        set_Key_Value(RegistryRoot.CurrentUser, ValueName, Value)
    End Sub

    Sub DeleteKey(ByVal Cn As String, ByVal Name As String)
        Dim ValueName As String = "Software\CALDATEC\" & ProgName & "\" & Cn & "\" & Name
        delete_Key_Value(RegistryRoot.CurrentUser, ValueName, Name)
    End Sub

    ''' <summary>
    ''' Returns the bit values among 1 to 1024 that are set in Int. For Int in 0 to 2047, 2047 - Int
    ''' is the 11-bit complement, so a bit clear in Nr is set in Int. Int 68 gives Nr 1979 and the
    ''' list [4, 64]; Int 0 gives an empty list.
    ''' </summary>
    Public Function BytesArray(ByVal Int As Integer) As ArrayList
        Dim Nr As Integer
        Dim bArr As New ArrayList
        Dim AllInts() As String = {1, 2, 4, 8, 16, 32, 64, 128, 256, 512, 1024}
        Nr = 2047 - Int
        For Each Per In AllInts
            Dim Cr As Integer = Per
            If Not ((Nr And Cr) = Cr) Then bArr.Add(Cr)
        Next
        Return bArr
    End Function

    ''' <summary>
    ''' Saves control state recursively, with Exclude as a bit mask: 1 RadioButton, 2 CheckBox, 4
    ''' DataGridView, 8 ListView, 16 ComboBox, 32 TreeView, 64 ToolStrip, 128 SplitContainer, 256
    ''' grid sort. Children are visited even when the parent's own type is excluded.
    ''' </summary>
    Public Sub SaveControls(ByVal C As Control, Optional ByVal Exclude As Integer = 0)
        Dim ExclArr As ArrayList = BytesArray(Exclude)
        If TypeOf C Is SplitContainer And Not ExclArr.Contains(128) Then
            Dim mySc As SplitContainer = CType(C, SplitContainer)
            Dim My_Sc_Id As String = mySc.Name
            ' A Tag is appended to the key for SplitContainers and grids, so two controls with the
            ' same Name but different Tags keep separate settings.
            If Not mySc.Tag Is Nothing Then My_Sc_Id = My_Sc_Id & "_" & mySc.Tag.ToString
            If mySc.FixedPanel = FixedPanel.None Then
                SaveKey(My_Sc_Id, "FixedPanel", "None")
            ElseIf mySc.FixedPanel = FixedPanel.Panel1 Then
                SaveKey(My_Sc_Id, "FixedPanel", "Panel1")
            Else
                SaveKey(My_Sc_Id, "FixedPanel", "Panel2")
            End If
            SaveKey(My_Sc_Id, "Distance", mySc.SplitterDistance.ToString)
            If mySc.Panel1Collapsed Then
                SaveKey(My_Sc_Id, "Panel1Collapsed", "True")
            Else
                SaveKey(My_Sc_Id, "Panel1Collapsed", "False")
            End If
            If mySc.Panel2Collapsed Then
                SaveKey(My_Sc_Id, "Panel2Collapsed", "True")
            Else
                SaveKey(My_Sc_Id, "Panel2Collapsed", "False")
            End If
        ElseIf TypeOf C Is ToolStrip And Not ExclArr.Contains(64) Then
            Dim myTs As ToolStrip = CType(C, ToolStrip)
            SaveKey(myTs.Name, "Top", myTs.Top.ToString)
            SaveKey(myTs.Name, "Left", myTs.Left.ToString)
            ' The panel side is saved only when the strip sits in a panel of a ToolStripContainer;
            ' RestoreToolstrips and ReadControls read it back.
            If TypeOf myTs.Parent.Parent Is System.Windows.Forms.ToolStripContainer Then
                Dim myTsC As ToolStripContainer = CType(myTs.Parent.Parent, ToolStripContainer)
                If myTs.Parent Is myTsC.LeftToolStripPanel Then
                    SaveKey(myTs.Name, "Panel", "Left")
                ElseIf myTs.Parent Is myTsC.RightToolStripPanel Then
                    SaveKey(myTs.Name, "Panel", "Right")
                ElseIf myTs.Parent Is myTsC.BottomToolStripPanel Then
                    SaveKey(myTs.Name, "Panel", "Bottom")
                Else
                    SaveKey(myTs.Name, "Panel", "Top")
                End If
            End If

        ElseIf TypeOf C Is TreeView And Not ExclArr.Contains(32) Then
            Dim myTv As TreeView = CType(C, TreeView)
            If Not myTv.SelectedNode Is Nothing AndAlso Not myTv.SelectedNode.Tag Is Nothing Then SaveKey(myTv.Name, "Tag", myTv.SelectedNode.Tag.ToString)
        ElseIf TypeOf C Is ComboBox And Not ExclArr.Contains(16) Then
            Dim myCombo As ComboBox = CType(C, ComboBox)
            ' With nothing selected, -1 is stored, and restoring it clears the selection.
            SaveKey(myCombo.Name, "Index", myCombo.SelectedIndex.ToString)
        ElseIf TypeOf C Is ListView And Not ExclArr.Contains(8) Then
            Dim myListView As ListView = CType(C, ListView)
            If myListView.SelectedItems.Count > 0 Then
                SaveKey(myListView.Name, "Index", myListView.SelectedItems(0).Index.ToString)
            End If
            If myListView.Columns.Count > 0 Then
                For i = 0 To myListView.Columns.Count - 1
                    ' ListView columns are keyed by header text, so two columns with the same text
                    ' share one saved width and order.
                    SaveKey(myListView.Name, myListView.Columns(i).Text & "W", myListView.Columns(i).Width.ToString)
                    SaveKey(myListView.Name, myListView.Columns(i).Text & "I", myListView.Columns(i).DisplayIndex.ToString)
                Next
            End If
        ElseIf TypeOf C Is DataGridView And Not ExclArr.Contains(4) Then
            Dim myDgd As DataGridView = CType(C, DataGridView)
            If myDgd.Columns.Count > 0 Then
                For i = 0 To myDgd.Columns.Count - 1
                    Dim DgName As String = myDgd.Name
                    If Not myDgd.Tag Is Nothing Then DgName = DgName & "_" & myDgd.Tag.ToString
                    SaveKey(DgName, myDgd.Columns(i).Name & "W", myDgd.Columns(i).Width.ToString)
                    SaveKey(DgName, myDgd.Columns(i).Name & "I", myDgd.Columns(i).DisplayIndex.ToString)
                    SaveKey(DgName, myDgd.Columns(i).Name & "V", myDgd.Columns(i).Visible.ToString)
                    If Not ExclArr.Contains(256) Then
                        If myDgd.Columns(i) Is myDgd.SortedColumn Then
                            SaveKey(DgName, myDgd.Columns(i).Name & "S", myDgd.SortOrder.ToString)
                        Else
                            ' The sort key is removed for unsorted columns, so a sort saved
                            ' earlier is not restored after the user cleared it.
                            DeleteKey(DgName, myDgd.Columns(i).Name & "S")
                        End If
                    End If
                Next
            End If
        ElseIf TypeOf C Is CheckBox And Not ExclArr.Contains(2) Then
            Dim myCb As CheckBox = CType(C, CheckBox)
            SaveKey(myCb.Name, "Checked", myCb.Checked.ToString)
        ElseIf TypeOf C Is RadioButton And Not ExclArr.Contains(1) Then
            Dim myRb As RadioButton = CType(C, RadioButton)
            SaveKey(myRb.Name, "Checked", myRb.Checked.ToString)
        End If

        If C.Controls.Count > 0 Then
            For Each myC As Control In C.Controls
                SaveControls(myC, Exclude)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Only descendants of C are checked, not C itself. ReadControls restores these values even
    ''' when Exclude is set, since TextBox has no exclusion bit.
    ''' </summary>
    Public Sub SaveTextBoxValues(ByVal C As Control)
        For Each myC As Control In C.Controls
            If TypeOf myC Is TextBox Then SaveKey(myC.Name, "Text", myC.Text)
            If myC.Controls.Count > 0 Then SaveTextBoxValues(myC)
        Next
    End Sub

    ''' <summary>
    ''' Values are saved with the culture's date format, and ReadControls parses them back with the
    ''' same culture.
    ''' </summary>
    Public Sub SaveDateTimePicker(ByVal C As Control)
        For Each myC As Control In C.Controls
            If TypeOf myC Is DateTimePicker Then
                Dim myDp As DateTimePicker = CType(myC, DateTimePicker)
                SaveKey(myDp.Name, "Value", myDp.Value.ToString)
            End If
            If myC.Controls.Count > 0 Then SaveDateTimePicker(myC)
        Next
    End Sub

    ''' <summary>
    ''' read_value's result is passed through unchanged; callers treat "" as "nothing saved".
    ''' </summary>
    Public Function ReadKey(ByVal Cn As String, ByVal Name As String) As String
        Dim ValueName As String = "Software\CALDATEC\" & ProgName & "\" & Cn & "\" & Name
        Return read_value(RegistryRoot.CurrentUser, ValueName)
    End Function

    ''' <summary>
    ''' Only strips with a saved Top are moved. All of them are detached before any is reattached,
    ''' so each one is re-added to its saved panel in list order, and a missing panel entry means
    ''' the top panel.
    ''' </summary>
    Public Sub RestoreToolstrips(ByVal C As ToolStripContainer)
        Dim tsArr As New ArrayList
        For Each Ctrl As Control In C.Controls
            If TypeOf Ctrl Is ToolStripPanel Then
                For Each Tsx As Control In Ctrl.Controls
                    If TypeOf Tsx Is ToolStrip Then
                        Dim Ts As ToolStrip = CType(Tsx, ToolStrip)
                        Dim Top As String = ReadKey(Ts.Name, "Top")
                        If Top <> "" Then
                            'Restore Toolstrips existing in coming Dialogversion
                            tsArr.Add(Ts)

                        End If
                    End If
                Next
            End If
        Next
        For i As Integer = 0 To tsArr.Count - 1
            Dim Ts As ToolStrip = CType(tsArr(i), ToolStrip)
            Ts.Parent = Nothing
        Next
        For j As Integer = 0 To tsArr.Count - 1
            Dim Ts As ToolStrip = CType(tsArr(j), ToolStrip)
            Dim Panel As String = ReadKey(Ts.Name, "Panel")
            If Panel = "Left" Then
                Ts.Parent = C.LeftToolStripPanel
            ElseIf Panel = "Right" Then
                Ts.Parent = C.RightToolStripPanel
            ElseIf Panel = "Bottom" Then
                Ts.Parent = C.BottomToolStripPanel
            Else
                Ts.Parent = C.TopToolStripPanel
            End If
            Dim Top As String = ReadKey(Ts.Name, "Top")
            If Top <> "" Then Ts.Top = Convert.ToInt16(Top)
            Dim Left As String = ReadKey(Ts.Name, "Left")
            Try
                If Left <> "" Then Ts.Left = Convert.ToInt16(Left)
            Catch ex As Exception
            End Try

        Next
        Return
    End Sub

    Public Sub ReadControls(ByVal C As Control, Optional ByVal Exclude As Integer = 0)
        ' Zero means "default", which excludes ToolStrips (bit 64), since RestoreToolstrips
        ' handles those. A mask such as 512, which no control type uses, restores everything.
        If Exclude = 0 Then Exclude = 64
        Dim ExclArr As ArrayList = BytesArray(Exclude)
        ' Act_Cn names the control being processed so that the error message shows where reading
        ' stopped. An exception aborts this control and skips its children.
        Dim Act_Cn As String = ""
        Try
            If TypeOf C Is SplitContainer And Not ExclArr.Contains(128) Then
                Act_Cn = C.Name
                Dim mySc As SplitContainer = CType(C, SplitContainer)
                Dim My_Sc_Id As String = mySc.Name
                If Not mySc.Tag Is Nothing Then My_Sc_Id = My_Sc_Id & "_" & mySc.Tag.ToString
                Dim DistV As String = ReadKey(My_Sc_Id, "Distance")
                If DistV <> "" Then
                    Dim Dist As Integer = Convert.ToInt16(DistV)
                    If mySc.Orientation = Orientation.Vertical And mySc.FixedPanel = FixedPanel.Panel2 Then
                        mySc.SplitterDistance = Dist
                    Else
                        mySc.SplitterDistance = Dist
                    End If
                End If
                Dim P1State = ReadKey(My_Sc_Id, "Panel1Collapsed")
                If P1State = "True" Then
                    mySc.Panel1Collapsed = True
                End If
                Dim P2State = ReadKey(My_Sc_Id, "Panel2Collapsed")
                If P2State = "True" Then
                    mySc.Panel2Collapsed = True
                End If
            ElseIf TypeOf C Is ToolStrip And Not ExclArr.Contains(64) Then
                Act_Cn = C.Name
                Try
                    Dim myTs As ToolStrip = CType(C, ToolStrip)
                    Dim Panel As String = ReadKey(myTs.Name, "Panel")
                    If myTs.Parent.Parent.GetType Is GetType(System.Windows.Forms.ToolStripContainer) Then
                        Dim myTsC As ToolStripContainer = CType(myTs.Parent.Parent, ToolStripContainer)
                        If Not myTsC Is Nothing Then
                            If Panel = "Left" Then
                                myTs.Parent = myTsC.LeftToolStripPanel
                            ElseIf Panel = "Right" Then
                                myTs.Parent = myTsC.RightToolStripPanel
                            ElseIf Panel = "Bottom" Then
                                myTs.Parent = myTsC.BottomToolStripPanel
                            Else
                                myTs.Parent = myTsC.TopToolStripPanel
                            End If
                            myTsC.ResumeLayout() 'Fix Leave Hang ComboBox
                        End If
                    End If
                    Dim Top As String = ReadKey(myTs.Name, "Top")
                    If Top <> "" Then myTs.Top = Convert.ToInt16(Top)
                    Dim Left As String = ReadKey(myTs.Name, "Left")
                    Try
                        If Left <> "" Then myTs.Left = Convert.ToInt16(Left)
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    'Tag or name used for existing control!!!
                    MsgBox("ReadControls Toolstrip: " & Err.Description, MsgBoxStyle.SystemModal)
                End Try
            ElseIf TypeOf C Is TreeView And Not ExclArr.Contains(32) Then
                Act_Cn = C.Name
                Dim myTv As TreeView = CType(C, TreeView)
                If myTv.Nodes.Count > 0 Then
                    Dim Tg As String = ReadKey(myTv.Name, "Tag")
                    Try
                        Dim TgNode As TreeNode = Nothing
                        If Tg <> "" Then TgNode = FindNodeByTag(myTv.Nodes, Tg)
                        If Not TgNode Is Nothing Then myTv.SelectedNode = TgNode
                    Catch ex As Exception
                    End Try
                End If

            ElseIf TypeOf C Is ComboBox And Not ExclArr.Contains(16) Then
                Act_Cn = C.Name
                Dim myCombo As ComboBox = CType(C, ComboBox)
                If myCombo.Items.Count > 0 Then
                    Dim Idx As String = ReadKey(myCombo.Name, "Index")
                    Try
                        If Idx <> "" Then myCombo.SelectedIndex = Convert.ToInt16(Idx)
                    Catch ex As Exception
                    End Try
                End If
            ElseIf TypeOf C Is ListView And Not ExclArr.Contains(8) Then
                Act_Cn = C.Name
                Dim myListView As ListView = CType(C, ListView)
                If myListView.Columns.Count > 0 Then
                    ' The table collects each column's saved display index; columns without one
                    ' keep a null Id, which the "Id>-1" filter drops.
                    Dim HeadSet As New DataSet
                    Dim HeadTable As New DataTable("Table1")
                    HeadSet.Tables.Add(HeadTable)
                    Dim MyIntColumn As New DataColumn("Id")
                    Dim MyStringColumn As New DataColumn("Name")
                    MyIntColumn.DataType = GetType(Short)
                    HeadSet.Tables(0).Columns.Add(MyIntColumn)
                    HeadSet.Tables(0).Columns.Add(MyStringColumn)
                    For i = 0 To myListView.Columns.Count - 1
                        Act_Cn = C.Name & "-I"
                        Dim myHrow As DataRow = HeadSet.Tables(0).NewRow()
                        myHrow.Item(1) = myListView.Columns(i).Text
                        Dim Idx As String = ReadKey(myListView.Name, myListView.Columns(i).Text & "I").ToString
                        If Idx <> "" Then myHrow(0) = ReadKey(myListView.Name, myListView.Columns(i).Text & "I")
                        HeadSet.Tables(0).Rows.Add(myHrow)

                    Next
                    Dim SelIdx As String = ReadKey(myListView.Name, "Index")
                    Try
                        If SelIdx <> "" Then
                            Dim itInx As Integer = Convert.ToInt16(SelIdx)
                            ' A saved index at or beyond the current item count is ignored.
                            If myListView.Items.Count > itInx Then
                                If Not myListView.Items(Convert.ToInt16(SelIdx)) Is Nothing Then
                                    myListView.Items(Convert.ToInt16(SelIdx)).Selected = True
                                End If
                            End If
                        End If
                    Catch ex As Exception
                    End Try

                    For i = 0 To myListView.Columns.Count - 1
                        Act_Cn = C.Name & "-W"
                        Dim Wdt As String = ReadKey(myListView.Name, myListView.Columns(i).Text & "W")
                        If Wdt <> "" Then myListView.Columns(i).Width = Convert.ToInt16(Wdt)
                    Next

                    Act_Cn = C.Name & "-Id"
                    ' Applying display indexes in ascending order means each assignment places a
                    ' column before later ones are set.
                    Dim NTListAscSort() As DataRow = HeadSet.Tables(0).Select("Id>-1", "Id")
                    For j As Integer = 0 To NTListAscSort.Count - 1
                        Dim aLab As String = NTListAscSort(j).Item(1).ToString
                        If aLab <> "" Then
                            Dim aOrder As Integer = Convert.ToInt32(NTListAscSort(j).Item(0))
                            For Each col2 As ColumnHeader In myListView.Columns
                                If col2.Text = aLab Then
                                    col2.DisplayIndex = aOrder
                                End If
                            Next
                        End If
                    Next
                End If
            ElseIf TypeOf C Is DataGridView And Not ExclArr.Contains(4) Then
                Act_Cn = C.Name
                Dim myDgd As DataGridView = CType(C, DataGridView)
                Dim DgName As String = myDgd.Name
                If Not myDgd.Tag Is Nothing Then DgName = DgName & "_" & myDgd.Tag.ToString
                ' Grid columns are matched by Name and not by header text, using the same
                ' Tag-qualified key as SaveControls.
                If myDgd.Columns.Count > 0 Then
                    Dim HeadSet As New DataSet
                    Dim HeadTable As New DataTable("Table1")


                    HeadSet.Tables.Add(HeadTable)
                    Dim MyIntColumn As New DataColumn("Id")
                    Dim MyStringColumn As New DataColumn("Name")
                    MyIntColumn.DataType = GetType(Short)
                    HeadSet.Tables(0).Columns.Add(MyIntColumn)
                    HeadSet.Tables(0).Columns.Add(MyStringColumn)
                    For i = 0 To myDgd.Columns.Count - 1
                        Dim myHrow As DataRow = HeadSet.Tables(0).NewRow()
                        myHrow.Item(1) = myDgd.Columns(i).Name
                        Dim Idx As String = ReadKey(DgName, myDgd.Columns(i).Name & "I")
                        If Idx <> "" Then myHrow(0) = ReadKey(DgName, myDgd.Columns(i).Name & "I")
                        HeadSet.Tables(0).Rows.Add(myHrow)
                    Next
                    For i = 0 To myDgd.Columns.Count - 1
                        Dim Wdt As String = ReadKey(DgName, myDgd.Columns(i).Name & "W")
                        Try
                            If Wdt <> "" Then myDgd.Columns(i).Width = Convert.ToInt32(Wdt)
                        Catch ex As Exception
                        End Try
                        Dim Srt As String = ReadKey(DgName, myDgd.Columns(i).Name & "S")
                        ' Only columns with a saved sort direction are sorted; the others get
                        ' their sort glyph cleared.
                        If Srt <> "" Then
                            If Srt = "Ascending" Then
                                myDgd.Sort(myDgd.Columns(i), System.ComponentModel.ListSortDirection.Ascending)
                            Else
                                myDgd.Sort(myDgd.Columns(i), System.ComponentModel.ListSortDirection.Descending)
                            End If
                        Else
                            myDgd.Columns(i).HeaderCell.SortGlyphDirection = System.Windows.Forms.SortOrder.None
                        End If
                        Dim Vis As String = ReadKey(DgName, myDgd.Columns(i).Name & "V")

                        Try
                            If Vis <> "" Then myDgd.Columns(i).Visible = CType(Vis, Boolean)
                        Catch ex As Exception
                        End Try
                    Next
                    ' Display indexes are applied in ascending order, as for ListView, and columns
                    ' are looked up by name.
                    Dim NTListAscSort() As DataRow = HeadSet.Tables(0).Select("Id>-1", "Id")
                    For j As Integer = 0 To NTListAscSort.Count - 1
                        Dim aLab As String = NTListAscSort(j).Item(1).ToString
                        Dim aOrder As Integer = Convert.ToInt32(NTListAscSort(j).Item(0))
                        myDgd.Columns(aLab).DisplayIndex = aOrder
                    Next
                End If
            ElseIf TypeOf C Is CheckBox And Not ExclArr.Contains(2) Then
                Act_Cn = C.Name
                Dim myCb As CheckBox = CType(C, CheckBox)
                Dim Chk As String = ReadKey(myCb.Name, "Checked")
                Try
                    If Chk <> "" Then myCb.Checked = CType(Chk, Boolean)
                Catch ex As Exception

                End Try

            ElseIf TypeOf C Is RadioButton And Not ExclArr.Contains(1) Then
                Act_Cn = C.Name
                Dim myRb As RadioButton = CType(C, RadioButton)
                Dim Chk As String = ReadKey(myRb.Name, "Checked")
                Try
                    If Chk <> "" Then myRb.Checked = CType(Chk, Boolean)
                Catch ex As Exception
                End Try

            ElseIf TypeOf C Is TextBox Then
                Act_Cn = C.Name
                Dim myTb As TextBox = CType(C, TextBox)
                Dim Txt As String = ReadKey(myTb.Name, "Text")

                Try
                    If Txt <> "" Then myTb.Text = Txt
                Catch ex As Exception

                End Try
            ElseIf TypeOf C Is DateTimePicker Then
                Act_Cn = C.Name
                Dim myDp As DateTimePicker = CType(C, DateTimePicker)
                Dim Txt As String = ReadKey(myDp.Name, "Value")

                Try
                    If Txt <> "" Then myDp.Value = CType(Txt, Date)
                Catch ex As Exception

                End Try

            End If

            If C.Controls.Count > 0 Then
                For Each myC As Control In C.Controls
                    ReadControls(myC, Exclude)
                Next
            End If
        Catch ex As Exception
            MsgBox("ReadControls-" & Act_Cn & ": " & Err.Description, MsgBoxStyle.SystemModal)
        End Try
    End Sub


#End Region

    ''' <summary>
    ''' Depth-first search in node order; the first node whose Tag text equals Tg wins, including
    ''' nested nodes before later siblings.
    ''' </summary>
    Private Function FindNodeByTag(ByVal Nodes As TreeNodeCollection, ByVal Tg As String) As TreeNode
        For Each Nd As TreeNode In Nodes
            If Not Nd.Tag Is Nothing AndAlso Nd.Tag.ToString = Tg Then Return Nd
            Dim Found As TreeNode = FindNodeByTag(Nd.Nodes, Tg)
            If Not Found Is Nothing Then Return Found
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads a number in the current culture's format. Text that does not parse that way is read
    ''' with Val.
    ''' </summary>
    Public Function ParseLocalDouble(ByVal s As String) As Double
        Dim d As Double
        If Double.TryParse(s, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.CurrentCulture, d) Then
            Return d
        End If
        ' Val reads only the leading number with a dot as decimal point and stops at the first
        ' other character, so "3.7abc" gives 3.7.
        Return Val(s)
    End Function

    ''' <summary>
    ''' Builds a hex key from a time stamp plus a number taken from Adds. Characters 2 to 4 are
    ''' turned into their decimal character codes and joined: "A123" gives 49, 50, 51, so "495051".
    ''' Input shorter than five characters is padded with "XXXXX" first, so "AB" uses "BXX", giving
    ''' 668888.
    ''' </summary>
    Public Function CreateUKey(ByVal Adds As String) As String
        Dim Numstr As String
        If Adds.Length < 5 Then Adds = Adds & "XXXXX"
        Dim NumID As String = ""
        For i = 2 To 4
            Numstr = Asc(Mid(Adds, i, 1))
            NumID = NumID & Numstr
        Next
        Dim BigNum As Long = Convert.ToInt64(NumID)
        If BigNum > 1000000000 Then
            BigNum = BigNum - 1000000000
        End If
        ' After one possible cut of 1,000,000,000, at most ten cuts of 100,000,000 follow:
        ' 1,234,567,890 becomes 234,567,890, then 134,567,890, then 34,567,890.
        For i = 0 To 9
            If BigNum > 100000000 Then
                BigNum = BigNum - 100000000
            End If
        Next
        ' The time stamp and BigNum can pass 64 bits; the key wraps there (Hex takes 64 bits at most).
        CreateUKey = Hex(CULng(CDec(Format(Now, "yyMMddHHmmss") & BigNum.ToString) Mod 18446744073709551616D))
    End Function

    ''' <summary>
    ''' Increments text like an odometer: a last 9 becomes 0, Z becomes A and z becomes a, each
    ''' carrying into the text before it; any other last character moves to the next character code.
    ''' "A9" gives "B0", "99" gives "100", "Z" gives "1A" and "a" gives "b".
    ''' </summary>
    Public Function AutoNumChar(ByVal num As String) As String
        ' An empty input returns "1", which is what lets a carry past the first character prepend
        ' a new digit.
        If num.Length = 0 Then Return "1"
        Try
            Dim laststr As String = Mid(num, 1, num.Length - 1)
            If Mid(num, num.Length) = "9" Then
                AutoNumChar = AutoNumChar(laststr) & "0"
            ElseIf Mid(num, num.Length) = "Z" Then
                AutoNumChar = AutoNumChar(laststr) & "A"
            ElseIf Mid(num, num.Length) = "z" Then
                AutoNumChar = AutoNumChar(laststr) & "a"
            Else
                Dim lstr As Integer = Asc(Mid(num, num.Length))
                AutoNumChar = laststr & Chr(lstr + 1)
            End If
        Catch ex As Exception
            AutoNumChar = ""
        End Try
    End Function


End Module
