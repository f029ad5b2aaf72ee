Imports System.IO
Imports Microsoft.Win32

''' <summary>
''' Shared state and helpers for a ZWCAD add-in: cached COM handles to the running CAD, a start-up
''' timer that attaches document handlers, a command exchange through XML files in the temp folder,
''' creation of scaled dimension and multileader styles and their layers, and registry storage of
''' form control layouts.
''' </summary>
Module Common
    Public ProgName As String = System.Windows.Forms.Application.ProductName
    ''' <summary>
    ''' Set only after CheckReg succeeds, so CheckRegistration consults CheckReg once per session; a
    ''' failed check is not cached and is tried again on the next call.
    ''' </summary>
    Public RegChecked As Boolean = False     'Wurde die Registry bereits ausgelesen
    Public LayerXml As DataSet
    Public ce As CADEvents
    ''' <summary>
    ''' Private WithEvents alias of the same CADEvents instance as ce, so this module can handle its
    ''' events; Start assigns it after BaseEvents has run.
    ''' </summary>
    Private WithEvents cev As CADEvents
    Private WithEvents Timer1 As System.Windows.Forms.Timer
    ''' <summary>
    ''' Reentrancy flag for Timer1_Tick, so a tick that arrives while a previous one is still
    ''' working returns at once.
    ''' </summary>
    Private Timer1Running As Boolean = False
    Public hp As HelpProvider
    ''' <summary>
    ''' Acad and AcDoc are overwritten by most routines here through GetObject, so after any of them
    ''' they refer to the last document fetched, not to a fixed one.
    ''' </summary>
    Public Acad As ZWCAD.ZcadApplication
    Public AcDoc As ZWCAD.ZcadDocument
    ''' <summary>
    ''' Stays True until Timer1_Tick finds an active document and attaches the document handlers.
    ''' </summary>
    Public IsStarting As Boolean = True

    Public xCAD As String = "zwcad"

    Private CannoscaleChanged As Boolean = False
    Private OldSize As Double = -0.01

    Public Sub Start()
        ' Hier kommt alles rein, was der EventMgr noch braucht
        Timer1 = New System.Windows.Forms.Timer()
        ' The timer is created first, then the event object; cev is bound only after BaseEvents so
        ' the WithEvents handlers see a prepared object.
        ce = New CADEvents
        ce.BaseEvents() 'Wird immer gebraucht
        cev = ce
        hp = New HelpProvider
        ' The help file is looked up in the tools path for the PWT10 variant and in AppPath for
        ' all others.
        If txtVersion = "PWT10" Then
            hp.HelpNamespace = AppPathTools & "\antpwtde.chm"
        Else
            hp.HelpNamespace = AppPath & "\antpwtde.chm"
        End If
        ' The timer polls every 2 seconds until Timer1_Tick stops it once a document is available.
        Timer1.Interval = 2000
        If Timer1.Enabled = False Then Timer1.Start()
    End Sub

    ''' <summary>
    ''' Asks the user for a point, runs the CAD's boundary command there and returns the created
    ''' polyline as a COM entity, or Nothing. A marker point on layer 018_POINT is drawn at the
    ''' origin first, so that if the boundary command creates nothing, the "last" selection finds
    ''' that marker instead and the call can tell failure from success.
    ''' </summary>
    Public Function DrawBoundaryCom() As Object
        Dim PickedPoint As ZwSoft.ZwCAD.Geometry.Point3d
        Dim picked As Boolean
        Dim sset As ZWCAD.ZcadSelectionSet = Nothing
        Dim returnPoly As Object = Nothing
        AcInit()
        Acad.Visible = True
        AcadActivate()
        Dim zeropoint(2) As Double
        zeropoint(0) = 0.0
        zeropoint(1) = 0.0
        zeropoint(2) = 0.0
        Try
            PickedPoint = GetPointUser(txSelectPoint, Nothing, picked)
            If picked Then
                Dim OldLayer As String = ZwSoft.ZwCAD.ApplicationServices.Application.GetSystemVariable("CLAYER")
                ' If 018_POINT were current, a new boundary would land on that layer and be
                ' mistaken for the marker by the layer test below, so the current layer is
                ' switched to 0.
                If OldLayer = "018_POINT" Then SetCurrentLayer("0")
                ' CheckLayer must report the marker layer as usable; otherwise nothing is drawn
                ' and Nothing is returned.
                If CheckLayer("018_POINT", Nothing, False) = False Then Return Nothing
                Dim zero As ZwSoft.ZwCAD.Geometry.Point3d = ConvertDoubleToPoint3D(zeropoint)
                Dim ptid As ZwSoft.ZwCAD.DatabaseServices.DBPoint = AddPoint(zero, "018_POINT")
                Dim Point() As Double = ConvertPoint3DToPointDouble(PickedPoint)
                ' The command text is the boundary command, a return, the picked X,Y pair, then
                ' returns that end point picking and the command.
                AcDoc.SendCommand("_-BOUNDARY" & vbCr & CStr(Point(0)) & "," & CStr(Point(1)) & vbCr & vbCr)
                ' The set name is the current timestamp; the Finally block deletes the set on
                ' every exit path.
                sset = AcDoc.SelectionSets.Add(Now.ToString)
                ' Last selects the most recently created entity, which is either the new boundary
                ' or the marker point if no boundary was made.
                sset.Select(ZWCAD.ZcSelect.zcSelectionSetLast)
                ' An empty selection makes this index throw, which the Catch turns into a return
                ' of Nothing.
                Dim zent As ZWCAD.ZcadEntity = sset(0)
                If zent.Layer = "018_POINT" Then
                    Delete(ptid)
                    Return Nothing
                End If
                ' Only lightweight and classic polylines are accepted; any other new entity gives
                ' Nothing. The marker point is deleted in both cases.
                If zent.ObjectName = "AcDbLightWeightPolyline" Or zent.ObjectName = "AcDbPolyline" Then
                    returnPoly = zent
                    Delete(ptid)
                Else
                    Delete(ptid)
                    Return Nothing
                End If
            Else
            End If
            ' When the user cancels the point prompt, picked is False and returnPoly is still
            ' Nothing.
            Return returnPoly
        Catch ex As Exception
            ' On an exception the result is Nothing unless the polyline had already been assigned.
            Return returnPoly
        Finally
            If sset IsNot Nothing Then sset.Delete()
        End Try
    End Function

    ''' <summary>
    ''' Waits until no command is running and an active document exists, then attaches the document
    ''' handlers once, stops the timer and ends the start-up phase.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) _
       Handles Timer1.Tick
        ' A tick can arrive while the previous one is still running; the flag makes the second one
        ' return.
        If Timer1Running Then Return
        Dim cmdname As String = ZwSoft.ZwCAD.ApplicationServices.Application.GetSystemVariable("CMDNAMES")

        ' CMDNAMES is non-empty while a command is running; the tick is skipped and the next one 2
        ' seconds later tries again.
        If cmdname <> "" Then Return
        Try
            Timer1Running = True
            Dim adoc As ZwSoft.ZwCAD.ApplicationServices.Document
            'Careful! if ZCAD started with a drawing, mdiActiveDocument = Nothing
            adoc = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            ' No document yet: the timer keeps running and the next tick retries.
            If adoc Is Nothing Then
                Timer1Running = False
                Return
            End If
            ' Started guards against attaching the document handlers twice.
            If cev.Started = False Then cev.AddDocumentHandlers()
            ' From here on no further ticks occur, so the start-up logic runs only once unless
            ' Start is called again.
            Timer1.Stop()
            IsStarting = False
        Catch ex As Exception
        Finally
            ' Reset in every case, so an exception inside the Try cannot block later ticks.
            Timer1Running = False
        End Try

    End Sub

    ''' <summary>
    ''' Consumer side of SendCmdFile: runs every file in the temp MBACmd folder whose name begins
    ''' with MBACmdFile. Returns True when there are no such files or all ran without failure, and
    ''' False if any file reported failure. The folder is created if it does not exist.
    ''' </summary>
    Public Function CallCmdFiles() As Boolean
        Dim fileInfos() As FileInfo

        Dim FolderPath As String = Path.GetTempPath & "MBACmd"
        If Directory.Exists(FolderPath) = False Then
            Directory.CreateDirectory(FolderPath)
        End If
        Dim dirInfo As New DirectoryInfo(FolderPath)
        fileInfos = dirInfo.GetFiles()
        Dim FilesProcessed As Boolean = True
        If fileInfos.Count > 0 Then
            For i As Integer = 0 To fileInfos.Count - 1 'Loop
                Dim Name As String = fileInfos(i).Name
                ' The length test keeps Substring from throwing on file names shorter than the
                ' 10-character prefix.
                If Name.Length >= 10 AndAlso Name.Substring(0, 10) = "MBACmdFile" Then
                    If ExecuteXmlCmd(fileInfos(i).FullName) = False Then FilesProcessed = False
                End If
            Next i
        End If
        Return FilesProcessed
    End Function

    ''' <summary>
    ''' Runs the commands of one file written by SendCmdFile and then deletes the file. Table 0
    ''' holds Id and Command; table 1 holds the arguments, linked to their command through Idf.
    ''' Returns True only when every command succeeded and the file could be deleted.
    ''' </summary>
    Public Function ExecuteXmlCmd(ByVal XmlCmd As String) As Boolean
        Dim CmdSet As DataSet
        CmdSet = New DataSet
        ' ReadXml is outside the Try, so a missing or unreadable file raises to the caller and is
        ' not deleted.
        CmdSet.ReadXml(XmlCmd)
        Dim Ok As Boolean = True
        Try
            For i = 0 To CmdSet.Tables(0).Rows.Count - 1
                Dim Nr As String = CmdSet.Tables(0).Rows(i)("Id")
                Dim Cmd As String = CmdSet.Tables(0).Rows(i)("Command")
                ' Picks the argument rows whose Idf equals this command's Id, e.g. "Idf=2" for the
                ' second command.
                Dim Arg() As DataRow = CmdSet.Tables(1).Select("Idf=" & Nr.ToString)
                Dim alarg As ArrayList = New ArrayList
                If Arg.Count > 0 Then
                    For j = 0 To Arg.Count - 1
                        ' Type codes match those written by SendCmdFile: 1 Integer, 2 Long, 3
                        ' Double, 4 String, 5 DateTime, 6 Boolean. A row with any other code adds
                        ' nothing, so the positions of later arguments shift down by one.
                        Dim Tp As Integer = Arg(j)("Type")
                        If Tp = 1 Then
                            alarg.Add(Arg(j)("ValInt"))
                        ElseIf Tp = 2 Then
                            alarg.Add(Arg(j)("ValLong"))
                        ElseIf Tp = 3 Then
                            alarg.Add(Arg(j)("ValDouble"))
                        ElseIf Tp = 4 Then
                            alarg.Add(Arg(j)("ValString"))
                        ElseIf Tp = 5 Then
                            alarg.Add(Arg(j)("ValDatetime"))
                        ElseIf Tp = 6 Then
                            alarg.Add(Arg(j)("ValBoolean"))
                        End If
                    Next
                End If
                ' DrawProfileGeometry takes exactly eleven positional arguments: two strings, six
                ' doubles, one integer and two doubles. A shorter list throws on the missing index
                ' and ends the loop with Ok False.
                If Cmd = "DrawProfileGeometry" Then
                    basTelvovanProfilPtber.DrawProfileGeometry(CStr(alarg(0)), CStr(alarg(1)), CDbl(alarg(2)), CDbl(alarg(3)), CDbl(alarg(4)), CDbl(alarg(5)), CDbl(alarg(6)), CDbl(alarg(7)), CInt(alarg(8)), CDbl(alarg(9)), CDbl(alarg(10)))
                ElseIf Cmd = "SaveAsDwg2000" Then
                    ' SaveAsDwg2000 saves the active drawing over its own file name in the
                    ' DwgVersion.AC1015 format. A read-only drawing stops all remaining commands
                    ' with Ok False; when no document is active, the command is skipped without
                    ' error.
                    Dim Doc2 As ZwSoft.ZwCAD.ApplicationServices.Document = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
                    If Not Doc2 Is Nothing Then
                        If Not Doc2.IsReadOnly Then
                            Doc2.Database.SaveAs(Doc2.Name, True, ZwSoft.ZwCAD.DatabaseServices.DwgVersion.AC1015, Doc2.Database.SecurityParameters)
                        Else
                            Ok = False
                            Exit For
                        End If
                    End If
                Else
                    ' Any other command name is sent to the command line followed by a return; its
                    ' arguments are ignored.
                    SendCommand(Cmd & vbCr)
                End If
            Next
        Catch ex As Exception
            ' The first exception ends the loop, so the remaining commands of the file are not
            ' run.
            Ok = False
        End Try
        ' The file is deleted whether or not the commands succeeded; its disappearance is what the
        ' waiting loop in SendCmdFile polls for.
        Try
            If IO.File.Exists(XmlCmd) Then
                IO.File.Delete(XmlCmd)
                Return Ok
            End If

        Catch ex As Exception
        End Try

        ' Reached when the file no longer existed or its deletion failed, so the result is False
        ' even if all commands ran.
        Return False
    End Function

    ''' <summary>
    ''' Turns a scale factor into "1:n" text with n rounded to two places, e.g. 0.02 gives 1/0.02 =
    ''' 50 and "1:50", 0.3 gives 3.33 and "1:3.33". CStr formats n with the current culture's
    ''' decimal separator.
    ''' </summary>
    Public Function GetScale(ByVal scale As Double) As String
        Dim SFaktor As Double = Math.Round(1 / scale, 2)
        Return "1:" & CStr(SFaktor)
    End Function

    ''' <summary>
    ''' Parses "a:b" scale text into a/b rounded to six places, e.g. "1:50" gives 0.02 and "1:3,5"
    ''' gives 1/3.5 = 0.285714. Text without a colon, or parts that fail to convert, leave the
    ''' default 1.
    ''' </summary>
    Public Function GetFactor(ByVal Ctxt As String) As Double
        Dim Factor As Double = 1
        Dim LocDecSep As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        Try
            If Ctxt.Contains(":") Then
                ' IndexOf is zero-based while Mid is one-based, so a length equal to the colon's
                ' index takes exactly the characters before it, and a start of index + 2 begins
                ' right after it.
                Dim scale1 As String = Mid(Ctxt, 1, Ctxt.IndexOf(":"))
                ' Both "." and "," are turned into the local decimal separator, so either is read
                ' as a decimal point; "1.000" is read as 1, not 1000.
                scale1 = Replace(scale1, ".", LocDecSep)
                scale1 = Replace(scale1, ",", LocDecSep)
                Dim scale2 As String = Mid(Ctxt, Ctxt.IndexOf(":") + 2)
                scale2 = Replace(scale2, ".", LocDecSep)
                scale2 = Replace(scale2, ",", LocDecSep)
                Factor = Convert.ToDouble(scale1) / Convert.ToDouble(scale2)
                Factor = Math.Round(Factor, 6)
            Else
            End If
        Catch ex As Exception

        End Try
        Return Factor
    End Function
    ''' <summary>
    ''' Returns the block references in the block of the layout whose name is Lay1.Name. With none
    ''' found, the result is a one-element array holding Nothing rather than an empty array, so
    ''' callers must check the first element.
    ''' </summary>
    Public Function GetAllBlocks(ByVal myDoc As Object, ByVal Lay1 As Object) As Object()
        Dim ElementList As System.Collections.ArrayList
        ElementList = New ArrayList
        Dim AllBlocks(0) As Object
        Dim layname As String = Lay1.Name
        Dim layDoc As ZWCAD.ZcadDocument = DirectCast(myDoc, ZWCAD.ZcadDocument)
        Dim lyt As ZWCAD.ZcadLayout = layDoc.Layouts.Item(layname)
        For Each ent As ZWCAD.ZcadEntity In lyt.Block
            If ent.ObjectName = "AcDbBlockReference" Then
                ElementList.Add(ent)
            End If
        Next
        If ElementList.Count > 0 Then
            ReDim AllBlocks(ElementList.Count - 1)
            For i = 0 To ElementList.Count - 1
                AllBlocks(i) = ElementList(i)
            Next
        End If
        Return AllBlocks
    End Function

    ''' <summary>
    ''' Attaches to the running ZWCAD instance by its COM program id, refreshes the shared Acad and
    ''' AcDoc, and sends cmd unchanged, so callers must include the returns that end the command.
    ''' Failures are swallowed.
    ''' </summary>
    Public Sub SendCommandCom(ByVal cmd As String)
        Try
            'GetObject funktioniert nur bei Erstinstallation nicht
            Acad = CType(GetObject(, "ZWCAD+.Application"), ZWCAD.ZcadApplication)
            AcDoc = Acad.ActiveDocument
            AcDoc.SendCommand(cmd)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Producer side of the file exchange: writes the commands and their typed arguments to a
    ''' timestamped XML file in the temp MBACmd folder, for CallCmdFiles and ExecuteXmlCmd to run.
    ''' Args is one flat list shared equally among the commands in order. Returns False when the
    ''' split is uneven, on an error, or when waiting times out.
    ''' </summary>
    Public Function SendCmdFile(ByVal Waiting As Boolean, ByVal Cmd() As String, ByVal Args As ArrayList) As Boolean
        Try
            Dim tFolder As String = Path.GetTempPath & "MBACmd"
            ' The name carries the time down to milliseconds and the MBACmdFile prefix that
            ' CallCmdFiles looks for.
            Dim tFile As String = tFolder & "\MBACmdFile" & Format(Now(), "yyMMddHHmmssfff") & ".xml"
            If IO.Directory.Exists(tFolder) = False Then
                Directory.CreateDirectory(tFolder)
            End If

            Dim SDs As DataSet
            SDs = New DataSet
            ' Table order matters: ExecuteXmlCmd addresses the tables by position, commands at 0
            ' and arguments at 1.
            SDs.Tables.Add(New DataTable("tbCommands"))
            SDs.Tables.Add(New DataTable("tbArguments"))
            Dim Table As DataTable
            Table = SDs.Tables("tbCommands")
            Table.Columns.Add(New DataColumn("Id", GetType(Integer)))
            Table.Columns.Add(New DataColumn("Command", GetType(String)))
            Table = Nothing
            Table = SDs.Tables("tbArguments")

            Table.Columns.Add(New DataColumn("Id", GetType(Integer)))
            Table.Columns.Add(New DataColumn("Idf", GetType(Integer)))
            Table.Columns.Add(New DataColumn("Type", GetType(Integer)))
            Table.Columns.Add(New DataColumn("ValInt", GetType(Integer)))
            Table.Columns.Add(New DataColumn("ValLong", GetType(Long)))
            Table.Columns.Add(New DataColumn("ValDouble", GetType(Double)))
            Table.Columns.Add(New DataColumn("ValString", GetType(String)))
            Table.Columns.Add(New DataColumn("ValDatetime", GetType(DateTime)))
            Table.Columns.Add(New DataColumn("ValBoolean", GetType(Boolean)))
            ' Argument rows get their own running Id starting at 1; the link to the command is the
            ' separate Idf column.
            Table.Columns(0).AutoIncrement = True
            Table.Columns(0).AutoIncrementSeed = 1

            Table = Nothing
            ' Arguments per command, e.g. 2 commands with 6 arguments gives 3. With 7 arguments
            ' the quotient is 3.5, CInt makes it 4, the two differ, and nothing is written.
            Dim CmdIs As Double = Args.Count / Cmd.Count

            Dim CmdArg As Integer = CInt(CmdIs)
            If CmdIs <> CmdArg Then Return False
            For i = 0 To Cmd.Count - 1
                Dim CmdNr As Integer = i + 1
                Dim cvr As DataRow

                cvr = SDs.Tables(0).NewRow
                cvr("Id") = CmdNr
                cvr("Command") = Cmd(i)
                SDs.Tables(0).Rows.Add(cvr)
                ' Command i takes the block of arguments starting at i * CmdArg, e.g. with 3 per
                ' command the second command (i = 1) takes Args(3) to Args(5).
                Dim arrMin As Integer = i * CmdArg
                For a = arrMin To arrMin + CmdArg - 1
                    Dim vl1 As DataRow
                    vl1 = SDs.Tables(1).NewRow
                    vl1("Idf") = CmdNr
                    Dim Val As Object = Args(a)
                    ' The type test is exact, so only these six runtime types are encoded, e.g. a
                    ' Short is not stored as an Integer; the code stored in Type tells
                    ' ExecuteXmlCmd which Val column to read.
                    If Val.GetType = GetType(Integer) Then
                        vl1("Type") = 1
                        vl1("ValInt") = CInt(Val)
                    ElseIf Val.GetType = GetType(Long) Then
                        vl1("Type") = 2
                        vl1("ValLong") = CLng(Val)
                    ElseIf Val.GetType = GetType(Double) Then
                        vl1("Type") = 3
                        vl1("ValDouble") = CDbl(Val)
                    ElseIf Val.GetType = GetType(String) Then
                        vl1("Type") = 4
                        vl1("ValString") = CStr(Val)
                    ElseIf Val.GetType = GetType(DateTime) Then
                        vl1("Type") = 5
                        vl1("ValDatetime") = CDate(Val)
                    ElseIf Val.GetType = GetType(Boolean) Then
                        vl1("Type") = 6
                        vl1("ValBoolean") = CBool(Val)
                    End If
                    SDs.Tables(1).Rows.Add(vl1)
                Next
            Next
            ' WriteSchema embeds the column types so the reader gets typed values back instead of
            ' plain strings.
            SDs.WriteXml(tFile, XmlWriteMode.WriteSchema)
            ' When waiting, the file is checked every 200 ms, 101 times (about 20 seconds); True
            ' as soon as the consumer has deleted it, False on timeout, in which case the file
            ' stays for a later CallCmdFiles run.
            If Waiting Then
                'Waiting 20 sec 
                For i = 0 To 100
                    System.Threading.Thread.Sleep(200)
                    If File.Exists(tFile) = False Then Return True
                Next

                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            ' Any error is shown in a system-modal message box and reported as False.
            MsgBox("SendCmdFile: " & Err.Description, vbSystemModal)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Checks that the id returned by GetId belongs to an allowed serial list: X = 1 selects
    ''' ValidSNPro, X = 2 ValidSNStd and any other value ValidSNTools. The three characters at
    ''' zero-based positions 3 to 5 of the id must appear in that list. Silent suppresses the
    ''' message box shown on a mismatch.
    ''' </summary>
    Public Function CheckRegistration(ByVal X As Integer, Optional Silent As Boolean = False) As Boolean
        If RegChecked = False Then
            Try
                ' A False result or an exception from CheckReg returns False without setting
                ' RegChecked, so the next call checks again.
                If CheckReg() = False Then Return False
                RegChecked = True
            Catch ex As Exception
                Return False
            End Try
        End If
        Try

            Dim ValNr() As String = ValidSNTools
            If X = 1 Then ValNr = ValidSNPro
            If X = 2 Then ValNr = ValidSNStd
            Dim rv As String = GetId()
            ' An id shorter than six characters makes Substring throw, which the Catch reports as
            ' False.
            Dim Snr As String = rv.Substring(3, 3)
            If ValNr.Contains(Snr) = False Then
                If Silent = False Then MsgBox(txLimited & vbCr & rv, vbSystemModal)
                Return False
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Finds the install folder from the uninstall entry of a fixed product code. The 64-bit
    ''' registry path is used when the key exists there, otherwise the Wow6432Node path.
    ''' InstallLocation is preferred; if it is empty, the folder of the file named by the Readme
    ''' value is used with a trailing backslash, and "" if that file does not exist.
    ''' </summary>
    Public Function GetPrjAppPath() As String
        Dim path As String = "Software\Microsoft\Windows\CurrentVersion\Uninstall\"
        Dim AppID As String = "{DB290C30-10EF-43D4-ACA5-B607AC2A8A5E}"
        If Registry.LocalMachine.OpenSubKey(path & AppID) Is Nothing Then
            path = "Software\Wow6432Node\Microsoft\Windows\CurrentVersion\Uninstall\"
        End If
        ' The result is assigned to the function name, so each later branch only overwrites it.
        GetPrjAppPath = read_value(RegistryRoot.LocalMachine, path & AppID & "\InstallLocation")
        If GetPrjAppPath = "" Then
            Dim Addp As String = read_value(RegistryRoot.LocalMachine, path & AppID & "\Readme")
            If Addp = "" Then
                GetPrjAppPath = ""
            Else
                Dim FI As New System.IO.FileInfo(Addp)
                If FI.Exists Then
                    GetPrjAppPath = FI.DirectoryName & "\"
                Else
                    GetPrjAppPath = ""
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Passes a value on only when it is a date with a year from 1901 to 2078; DBNull, non-dates
    ''' and dates outside that range all give DBNull. E.g. 1900-06-01 gives DBNull, 2078-12-31 is
    ''' kept.
    ''' </summary>
    Public Function ValidateDate(ByVal Value As Object) As Object
        If Not IsDBNull(Value) Then
            If IsDate(Value) Then
                ' The implicit conversion also accepts date strings, since IsDate approved the
                ' value.
                Dim Dt As DateTime = Value
                If Dt.Year > 1900 And Dt.Year < 2079 Then
                    Return Value
                Else
                    Debug.Print(Value.ToString)
                End If
            End If
        End If
        Return DBNull.Value
    End Function

    ''' <summary>
    ''' Converts text with "." as decimal point using the current culture, e.g. "3.5" becomes "3,5"
    ''' under a comma culture and gives 3.5. Text that is not numeric after the replacement gives 0;
    ''' commas are not changed.
    ''' </summary>
    Public Function StringToDouble(ByVal StringValue As String) As Double
        Dim DblValue As Double = 0
        Dim StrValue As String = ""
        Dim SeparatorValue As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        StrValue = Replace(StringValue, ".", SeparatorValue)
        If IsNumeric(StrValue) Then
            DblValue = Convert.ToDouble(StrValue)
        End If
        Return DblValue
    End Function

    ''' <summary>
    ''' Only acts in a layout (TILEMODE 0) with CVPORT above 1; model space and layouts with CVPORT
    ''' 1 change nothing.
    ''' </summary>
    Public Sub PsDim(Optional ByVal scale As Double = 0)
        Dim TileMode As Integer = ZwSoft.ZwCAD.ApplicationServices.Application.GetSystemVariable("TILEMODE")
        Dim CvPort As Integer = ZwSoft.ZwCAD.ApplicationServices.Application.GetSystemVariable("CVPORT")
        If TileMode = 0 And CvPort > 1 Then 'Paperspacelayout (no active viewport)
            ' A scale of 0 means "use the active viewport's CustomScale"; psdimmake then turns it
            ' into the dimension scale 1/scale.
            If scale = 0 Then
                Dim vp As ZWCAD.ZcadPViewport = AcDoc.ActivePViewport
                scale = vp.CustomScale
            End If
            psdimmake(scale)
        ElseIf TileMode = 1 Then 'Model
        End If
    End Sub


    ''' <summary>
    ''' Makes a multileader style named "ML_PS" plus floor(10 * zoom + 0.1) current, creating it on
    ''' first use as a copy of ML_PSTemplate with arrow size and text height multiplied by zoom.
    ''' E.g. zoom 0.5 gives floor(5.1) = 5 and "ML_PS5"; zoom 2 gives "ML_PS20". The + 0.1 absorbs
    ''' floating-point error, e.g. 10 * 0.3 = 2.9999... still gives 3.
    ''' </summary>
    Public Sub PsMlMake(ByVal zoom As Double)
        Try
            Dim stylenameTemplate As String = "ML_PSTemplate"
            Dim acedoc As ZwSoft.ZwCAD.ApplicationServices.Document = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            Dim acedtr As ZwSoft.ZwCAD.EditorInput.Editor = acedoc.Editor
            Dim db As ZwSoft.ZwCAD.DatabaseServices.Database = acedoc.Database
            Dim myzoom As Double = zoom
            Dim myzoomint As Integer = Math.Floor(10 * myzoom + 0.1)
            Dim stylenameCopy As String = "ML_PS" & myzoomint.ToString
            ' Fallback sizes used when the template style cannot be found.
            Dim arrowSize As Double = 2.5
            Dim textHeight As Double = 5.0
            ' The document lock and transaction cover all reads and writes below; an exception
            ' leaves the transaction uncommitted, so Using disposes it without keeping any change.
            Using acle As ZwSoft.ZwCAD.ApplicationServices.DocumentLock = acedoc.LockDocument()
                Using acTr As ZwSoft.ZwCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction()
                    Try
                        Dim acMLeaderStyleTbl As ZwSoft.ZwCAD.DatabaseServices.DBDictionary, acMLeaderStyleTblId As ZwSoft.ZwCAD.DatabaseServices.ObjectId, acMLeaderStyleTblRec As ZwSoft.ZwCAD.DatabaseServices.MLeaderStyle
                        acMLeaderStyleTbl = acTr.GetObject(db.MLeaderStyleDictionaryId, ZwSoft.ZwCAD.DatabaseServices.OpenMode.ForRead) ' Get the leader style Dictionary
                        acMLeaderStyleTblId = db.MLeaderstyle ' Get the Object ID 
                        ' The current style is opened as the copy source for the case where the
                        ' template cannot be loaded.
                        acMLeaderStyleTblRec = acTr.GetObject(acMLeaderStyleTblId, ZwSoft.ZwCAD.DatabaseServices.OpenMode.ForRead) ' Open the current leader style and check the template for existence.
                        If acMLeaderStyleTbl.Contains(stylenameTemplate) = False Then
                            Dim StyleTemplateFile As String = AppPath & "\" & stylenameTemplate & ".dwg"
                            If IO.File.Exists(StyleTemplateFile) Then
                                Dim zeropoint(2) As Double
                                zeropoint(0) = 0.0
                                zeropoint(1) = 0.0
                                zeropoint(2) = 0.0
                                Dim newPnt As Double() = zeropoint
                                ' Inserting the template drawing as a block brings its style
                                ' definitions into this drawing; the reference itself is erased
                                ' right after, so only the definitions remain.
                                Dim brsc As ZWCAD.ZcadBlockReference = AcDoc.ModelSpace.InsertBlock(newPnt, StyleTemplateFile, 1, 1, 1, 0)
                                brsc.Erase()
                            End If
                        End If
                        ' The dictionary must be open for write before SetAt can add the new
                        ' style.
                        acMLeaderStyleTbl.UpgradeOpen()
                        If acMLeaderStyleTbl.Contains(stylenameTemplate) Then
                            Dim MlStyleTemplate As ZwSoft.ZwCAD.DatabaseServices.ObjectId = acMLeaderStyleTbl.GetAt("ML_PSTemplate")
                            ' Check the supplied leader style name against the styles in the current leader style table. If the style exists then copy it and rename the copy.
                            acMLeaderStyleTblRec = acTr.GetObject(MlStyleTemplate, ZwSoft.ZwCAD.DatabaseServices.OpenMode.ForRead)
                            ' With the template present, its sizes replace the fallback values and
                            ' it becomes the copy source.
                            arrowSize = acMLeaderStyleTblRec.ArrowSize
                            textHeight = acMLeaderStyleTblRec.TextHeight
                        End If
                        ' An existing style of that name is reused as it is; its sizes are not
                        ' recomputed.
                        If acMLeaderStyleTbl.Contains(stylenameCopy) Then ' Check the supplied leader style name against the styles in the current leader style table (stylenameCopy available).

                        Else
                            Dim acMLeaderstyleTblRecNew As New ZwSoft.ZwCAD.DatabaseServices.MLeaderStyle '' Create a new clean slate  
                            acMLeaderStyleTbl.SetAt(stylenameCopy, acMLeaderstyleTblRecNew) ' Set its name in the style table and insert into the MLeaderstyle dictionary.
                            acMLeaderstyleTblRecNew.CopyFrom(acMLeaderStyleTblRec) ' Now copy acMLeaderStyleTblRec to the new style.
                            ' The style scale is fixed at 1 so the size comes only from the
                            ' multiplied arrow size and text height, e.g. template text height 2.5
                            ' with zoom 2 gives 5.
                            acMLeaderstyleTblRecNew.Scale = 1.0 'Save the new Scale and text height values from current values in endscale and texth.                    
                            acMLeaderstyleTblRecNew.ArrowSize = arrowSize * myzoom
                            acMLeaderstyleTblRecNew.TextHeight = textHeight * myzoom
                            acMLeaderStyleTbl.DowngradeOpen() ' Close the MLeaderstyle dictionary.
                            acTr.AddNewlyCreatedDBObject(acMLeaderstyleTblRecNew, True) ' Tell the transaction manager about our new style
                        End If
                        ' Works in both branches, because the style now exists either way.
                        Dim layerID As ZwSoft.ZwCAD.DatabaseServices.ObjectId = acMLeaderStyleTbl.GetAt(stylenameCopy) '  Retrieve the id of the MLeaderStyle Temp    
                        db.MLeaderstyle = layerID 'Set the new MLeaderStyleto be the current database MLEADERSTYLE.
                        acTr.Commit()
                    Catch ex As Exception
                        ' Shows the error in a system-modal box and returns without Commit, so the
                        ' style changes are dropped.
                        MsgBox("PsMlmake: " & Err.Description, vbSystemModal)
                        Return
                    End Try
                End Using
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns the run of digits at the end of a name containing "DIM_PS" (case-sensitive),
    ''' scanning from the last character until a non-digit. E.g. "DIM_PS20" gives "20", "DIM_PSA5"
    ''' gives "5", while "dim_ps20" and "ML_PS5" give "".
    ''' </summary>
    Public Function GetNuberFromStylename(ByVal dims As String) As String
        Dim Numberstring As String = ""
        If dims.Contains("DIM_PS") Then

            Dim TmpCount As Integer = dims.Count
            For i = 0 To dims.Length - 1
                TmpCount = TmpCount - 1
                Dim number As String = dims.Substring(TmpCount, 1)
                If IsNumeric(number) Then
                    Numberstring = number & Numberstring
                Else
                    Exit For
                End If
            Next
        End If
        Return Numberstring
    End Function

    ''' <summary>
    ''' Makes a dimension style for viewport scale zoom current, named "DIM_PS" plus a suffix plus
    ''' floor(10 / zoom + 0.1), with DIMSCALE 1/zoom. E.g. zoom 0.02 gives DIMSCALE 50 and
    ''' "DIM_PS500"; zoom 0.5 gives "DIM_PS20". Missing styles are copied, together with their child
    ''' styles, from the template or the current DIM_PS style; a layer of the same name is created
    ''' and handled in the active viewport.
    ''' </summary>
    Public Sub psdimmake(ByVal zoom As Double)
        Try
            Acad = CType(GetObject(, "ZWCAD+.Application"), ZWCAD.ZcadApplication)
            AcDoc = Acad.ActiveDocument
            Dim stylenameTemplate As String = "DIM_PSTemplate"
            Dim stylenameCopy As String = stylenameTemplate
            Dim subsub As String = ""
            Dim CurName As String = AcDoc.GetVariable("DIMSTYLE")
            Dim sname As String = "DIM_PS"
            ' The current style decides the suffix and the copy source. A name containing
            ' "DIM_PSTemp" other than the template itself becomes the source, and its characters
            ' from index 10 on become the suffix.
            If CurName.Contains("DIM_PSTemp") Then
                If stylenameTemplate.ToLower <> CurName.ToLower Then
                    stylenameCopy = CurName
                    subsub = CurName.Substring(10)
                End If
            Else
                ' Otherwise the digits are dropped from the current name; if what is left contains
                ' DIM_PS and is longer than 6 characters, the remainder after the first six is the
                ' suffix and the current style is the source. E.g. "DIM_PSA20" gives "DIM_PSA",
                ' the suffix "A" and new names like "DIM_PSA500".
                Dim sltext As String = ""
                For s = 0 To CurName.Length - 1
                    Dim Letter As String = CurName.Substring(s, 1)
                    If Not IsNumeric(Letter) Then sltext = sltext & Letter
                Next
                If sltext.Contains(sname) Then
                    If sltext.Length > 6 Then
                        subsub = sltext.Substring(6)
                        stylenameCopy = CurName
                    End If
                End If
            End If

            Dim TileMode As Integer = AcDoc.GetVariable("TILEMODE")
            Dim CvPort As Integer = AcDoc.GetVariable("CVPORT")
            Dim myzoom As Double = 1 / zoom
            ' The + 0.1 keeps floating-point error from lowering the floor, e.g. 10 * (1 / 0.5) =
            ' 20 gives 20.
            Dim myzoomint As Integer = Math.Floor(10 * myzoom + 0.1)
            Dim stylename As String = sname & subsub & myzoomint.ToString
            ' An existing style is only made current; its DIMSCALE is not set again.
            If CheckDimstyle(stylename, AcDoc) Then
                AcDoc.ActiveDimStyle = AcDoc.DimStyles.Item(stylename)
            Else
                ' When the copy source is missing, the template drawing is inserted and its
                ' reference erased, which brings its dimension styles into this drawing.
                If CheckDimstyle(stylenameCopy, AcDoc) = False Then

                    Dim StyleTemplateFile As String = AppPath & "\" & stylenameTemplate & ".dwg"
                    If IO.File.Exists(StyleTemplateFile) Then
                        Dim zeropoint(2) As Double
                        zeropoint(0) = 0.0
                        zeropoint(1) = 0.0
                        zeropoint(2) = 0.0
                        Dim newPnt As Double() = zeropoint
                        Dim brsc As ZWCAD.ZcadBlockReference = AcDoc.ModelSpace.InsertBlock(newPnt, StyleTemplateFile, 1, 1, 1, 0)
                        brsc.Erase()
                    End If
                    ' Still missing, the source is created empty and filled by copying from the
                    ' first model-space object; an empty model space makes this throw into the
                    ' outer handler.
                    If CheckDimstyle(stylenameCopy, AcDoc) = False Then
                        Dim acadStyle As ZWCAD.ZcadDimStyle = AcDoc.DimStyles.Add(stylenameCopy)
                        acadStyle.CopyFrom(AcDoc.ModelSpace(0))
                    End If
                End If
                ' Suffixes for the style and its child styles, "" being the parent. Each is copied
                ' in its own Try, so a child that the source lacks is skipped without affecting
                ' the others.
                Dim l_add() As String = {"", "$2", "$3", "$4", "$7"}     'Second Level Dimstyles
                For k = 0 To l_add.Count - 1
                    Try
                        ' Order matters: the new style copies the source, becomes current,
                        ' DIMSCALE is set on the document, and the final CopyFrom(AcDoc) stores
                        ' the document's current settings, including that DIMSCALE, in the new
                        ' style.
                        Dim acadStyleNew As ZWCAD.ZcadDimStyle = AcDoc.DimStyles.Add(stylename & l_add(k))
                        acadStyleNew.CopyFrom(AcDoc.DimStyles.Item(stylenameCopy & l_add(k)))
                        AcDoc.ActiveDimStyle = AcDoc.DimStyles.Item(stylename & l_add(k))
                        AcDoc.SetVariable("DIMSCALE", myzoom)
                        acadStyleNew.CopyFrom(AcDoc)
                    Catch ex As Exception
                    End Try
                Next

                ' The loop leaves the last child style current, so the parent is made current
                ' again.
                AcDoc.ActiveDimStyle = AcDoc.DimStyles.Item(stylename)
            End If
            ' Each scaled style has a layer of the same name, created when absent.
            If CheckLayer(stylename, AcDoc, False) = False Then
                CreateLayer(stylename, "Continuous", 9, True)
            End If
            If TileMode = 0 And CvPort > 1 Then 'Paperspacelayout-(no active viewport)
                VPFreezeLayers(stylename, "dim_ps") 'Freeze current Layer in Viewport
            End If
        Catch ex As Exception
            MsgBox("psdimmake: " & Err.Description, vbSystemModal)
        End Try
    End Sub

    ''' <summary>
    ''' In the active viewport, handles the layers whose names start with the prefix FreezeLayers
    ''' (case-insensitive) and are longer than it. The layer named stylename, and any layer with the
    ''' same trailing number, go to VPThawLayer with False; all other prefixed layers go with True.
    ''' </summary>
    Public Sub VPFreezeLayers(ByVal stylename As String, ByVal FreezeLayers As String)
        If IsLayerExist(stylename) Then 'First turn styled Layers on in all current existing Viewports
            VPThawLayer(stylename, False)
            Dim dimLayer As ZWCAD.ZcadLayer = AcDoc.Layers.Item(stylename)
            ' Marks the style's layer so new viewports start with it on and thawed.
            dimLayer.ViewportDefault = True 'will be On and Thaw for new Viewports
        End If
        Dim aktVp As ZWCAD.ZcadPViewport = AcDoc.ActivePViewport
        Dim len As Integer = FreezeLayers.Length
        ' Only names containing DIM_PS yield a number, so for the "ml_ps" prefix stylenr is "" and
        ' every other ml_ps layer takes the True branch.
        Dim stylenr As String = GetNuberFromStylename(stylename)
        For Each dtl As ZWCAD.ZcadLayer In AcDoc.Layers
            If dtl.Name.Length > len Then
                Dim LayNam As String = dtl.Name.Substring(0, len)
                If LayNam.ToLower = FreezeLayers.ToLower Then
                    Dim OrgO As Boolean = False
                    Dim Except As Boolean = False
                    Dim LayNr As String = GetNuberFromStylename(dtl.Name)
                    ' A match needs non-empty numbers on both sides, e.g. "DIM_PS500" and
                    ' "DIM_PSA500" both give "500".
                    If LayNr <> "" And stylenr <> "" Then
                        If LayNr = stylenr Then OrgO = True
                    End If
                    If OrgO = False Then
                        ' The style's own layer was already handled above and is left out of the
                        ' True branch.
                        If dtl.Name.ToLower <> stylename.ToLower Then
                            VPThawLayer(dtl.Name, True)
                        End If
                    Else
                        VPThawLayer(dtl.Name, False)
                    End If
                    If Except Then

                    End If


                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Case-insensitive search of the document's dimension styles by name.
    ''' </summary>
    Private Function CheckDimstyle(ByVal stylename As String, ByVal myDoc As ZWCAD.ZcadDocument) As Boolean
        Dim ds As ZWCAD.ZcadDimStyles = myDoc.DimStyles
        For i = 0 To ds.Count - 1
            Dim myds As ZWCAD.ZcadDimStyle = ds(i)
            Dim stname As String = myds.Name
            If stname.ToLower = stylename.ToLower Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Ensures a scaled DIM_PS dimension style is current, finds the layer that belongs to the
    ''' current dimension style, creates it if absent and optionally makes it current. Returns the
    ''' layer name, or "" on any error.
    ''' </summary>
    Public Function b_lay(Optional ByVal setcurrent As Boolean = True, Optional ByVal scale As Double = 0) As String
        Try
            Acad = CType(GetObject(, "ZWCAD+.Application"), ZWCAD.ZcadApplication)
            AcDoc = Acad.ActiveDocument

            Dim dimstyle As String = AcDoc.GetVariable("DIMSTYLE")

            Dim pst As String = dimstyle
            ' The first six characters are compared; shorter names are compared whole.
            If dimstyle.Length > 5 Then pst = dimstyle.Substring(0, 6)

            ' A non-DIM_PS style, or the template itself, is replaced with scale 0.5, which
            ' psdimmake turns into DIMSCALE 2 and "DIM_PS20"; that same 0.5 is later passed to
            ' PsDim.
            If pst.ToLower <> "dim_ps" Or dimstyle.ToLower.Contains("dim_pstemp") Then
                scale = 0.5
                psdimmake(scale)
            End If


            Dim TileMode As Integer = AcDoc.GetVariable("TILEMODE")
            Dim CvPort As Integer = AcDoc.GetVariable("CVPORT")
            If TileMode = 0 And CvPort > 1 Then 'Paperspacelayout-(no active viewport)
                ' pst and dimstyle still hold the style read before psdimmake, so a style replaced
                ' above takes the VPThawLayer branch with its old name.
                If pst.ToLower = "dim_ps" Then
                    PsDim(scale)
                Else
                    VPThawLayer(dimstyle, False)
                End If
            End If

            ' Re-read because psdimmake or PsDim may have made another style current.
            dimstyle = AcDoc.GetVariable("DIMSTYLE")
            Dim dimlayer As String = dimstyle
            ' Only these seven styles map to fixed layer names; any other style, including DIM_PS
            ' ones, uses its own name as the layer name.
            If dimstyle.ToLower = "mbp_dim1" Then
                dimlayer = "dim_1"
            ElseIf dimstyle.ToLower = "mbp_dim2" Then
                dimlayer = "dim_2"
            ElseIf dimstyle.ToLower = "mbp_dim3" Then
                dimlayer = "dim_3"
            ElseIf dimstyle.ToLower = "mbp_dim4" Then
                dimlayer = "dim_4"
            ElseIf dimstyle.ToLower = "mbp_lead1" Then
                dimlayer = "lead_1"
            ElseIf dimstyle.ToLower = "mbp_lead2" Then
                dimlayer = "lead_2"
            ElseIf dimstyle.ToLower = "mbp_lead3" Then
                dimlayer = "lead_3"
            End If
            If CheckLayer(dimlayer, AcDoc, False) = False Then
                CreateLayer(dimlayer, "Continuous", 9, True)
            End If
            If setcurrent Then SetCurrentLayer(dimlayer)
            Return dimlayer
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Makes MVIEW current, or MVIEW2 when a layout has CVPORT above 1, creating the layer with
    ''' color index 6 or 191 if it does not exist.
    ''' </summary>
    Public Sub m_lay()
        Acad = CType(GetObject(, "ZWCAD+.Application"), ZWCAD.ZcadApplication)
        AcDoc = Acad.ActiveDocument
        Dim TileMode As Integer = AcDoc.GetVariable("TILEMODE")
        Dim CvPort As Integer = AcDoc.GetVariable("CVPORT")
        Dim dimlayer As String = "MVIEW"
        If TileMode = 0 And CvPort > 1 Then 'Paperspacelayout-(no active viewport)
            dimlayer = "MVIEW2"
            If CheckLayer(dimlayer, AcDoc, False) = False Then CreateLayer(dimlayer, "Continuous", 191, False)
        Else
            If CheckLayer(dimlayer, AcDoc, False) = False Then CreateLayer(dimlayer, "Continuous", 6, False)
        End If
        SetCurrentLayer(dimlayer)
    End Sub

    ''' <summary>
    ''' Uses two drawing variables: USERS3 holds an active prefix and USERS4 a default suffix. An
    ''' empty USERS3 counts as "OFF", in which case nothing changes. Otherwise the layer
    ''' "prefix_suffix" is created if needed and made current, e.g. USERS3 "A" with lint "" and
    ''' USERS4 "" gives "A_EDGE", and lint "HIDDEN" gives "A_HIDDEN".
    ''' </summary>
    Public Sub switch_lay(ByVal lint As String)
        Acad = CType(GetObject(, "ZWCAD+.Application"), ZWCAD.ZcadApplication)
        AcDoc = Acad.ActiveDocument
        'Check Vars first
        Dim akt As String = AcDoc.GetVariable("USERS3")
        Dim defedge As String = AcDoc.GetVariable("USERS4")

        If akt = "" Then akt = "OFF"

        If akt <> "OFF" Then
            ' An empty lint, "edge" or "cont" is replaced by the USERS4 default, or by "EDGE" when
            ' USERS4 is empty or "OFF".
            If lint = "" Or lint.ToLower = "edge" Or lint.ToLower = "cont" Then
                If defedge <> "" And defedge <> "OFF" Then
                    lint = defedge
                Else
                    lint = "EDGE"
                End If
            End If
            Dim switchstyle As String = akt & "_" & lint
            If CheckLayer(switchstyle, AcDoc, False) = False Then
                CreateLayer(switchstyle, "Continuous", 0, True)
            End If

            SetCurrentLayer(switchstyle)
        End If
    End Sub
    ''' <summary>
    ''' Makes WIPEOUT current, creating it with color index 27 when absent.
    ''' </summary>
    Public Sub w_lay()
        Acad = CType(GetObject(, "ZWCAD+.Application"), ZWCAD.ZcadApplication)
        AcDoc = Acad.ActiveDocument
        Dim wlayer As String = "WIPEOUT"
        If CheckLayer(wlayer, AcDoc, False) = False Then
            CreateLayer(wlayer, "Continuous", 27, True)
        End If
        SetCurrentLayer(wlayer)
    End Sub
    ''' <summary>
    ''' Derives a leader scale, lets PsMlMake make the matching ML_PS style current, and puts a
    ''' layer named after that style in place as current layer. In a layout with CVPORT above 1 the
    ''' viewport's CustomScale is inverted, e.g. 0.02 gives 50 and "ML_PS500"; in model space
    ''' DIMSCALE is used as it is. Otherwise the default 0.5 stays.
    ''' </summary>
    Public Sub ml_lay()

        Acad = CType(GetObject(, "ZWCAD+.Application"), ZWCAD.ZcadApplication)
        AcDoc = Acad.ActiveDocument
        Dim curml As String = ""

        Dim TileMode As Integer = AcDoc.GetVariable("TILEMODE")
        Dim CvPort As Integer = AcDoc.GetVariable("CVPORT")
        Dim LocDecSep As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        Dim zoom As Double = 0.5
        If TileMode = 0 And CvPort > 1 Then 'Paperspacelayout-(no active viewport)
            Dim vp As ZWCAD.ZcadPViewport = AcDoc.ActivePViewport
            ' The scale passes through text so "." can be swapped for the local separator before
            ' IsNumeric; non-numeric text keeps the default.
            Dim cusc As String = vp.CustomScale
            cusc = Replace(cusc, ".", LocDecSep)
            If IsNumeric(cusc) Then
                zoom = 1 / Convert.ToDouble(cusc)
            End If
        ElseIf TileMode = 1 Then 'Model
            Dim dcusc As String = ZwSoft.ZwCAD.ApplicationServices.Application.GetSystemVariable("DIMSCALE")
            dcusc = Replace(dcusc, ".", LocDecSep)
            If IsNumeric(dcusc) Then
                zoom = Convert.ToDouble(dcusc)
            End If
        End If
        ' Ensures the per-user registry key exists.
        If Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\CALDATEC\MBA-Tools") Is Nothing Then
            create_Sub_Key(RegistryRoot.CurrentUser, "Software\CALDATEC\MBA-Tools")
        End If
        PsMlMake(zoom)
        ' Read after PsMlMake, so this is the newly current ML_PS style name.
        curml = ZwSoft.ZwCAD.ApplicationServices.Application.GetSystemVariable("CMLEADERSTYLE")
        If CheckLayer(curml, AcDoc, False) = False Then
            CreateLayer(curml, "Continuous", 9, True)
        End If
        SetCurrentLayer(curml)
        Try
            If TileMode = 0 And CvPort > 1 Then 'Paperspacelayout-(no active viewport)
                ' Errors from the viewport layer handling are swallowed; the layer has already
                ' been made current.
                VPFreezeLayers(curml, "ml_ps")
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Creates the named layer with color index 9 when absent and makes it current.
    ''' </summary>
    Private Sub LayerMake(ByVal dimlayer As String)

        Acad = CType(GetObject(, "ZWCAD+.Application"), ZWCAD.ZcadApplication)
        AcDoc = Acad.ActiveDocument

        If CheckLayer(dimlayer, AcDoc, False) = False Then
            CreateLayer(dimlayer, "Continuous", 9, True)
        End If
        SetCurrentLayer(dimlayer)

    End Sub

    ''' <summary>
    ''' Layer XREF through LayerMake.
    ''' </summary>
    Public Sub x_lay()
        Dim xlayer As String = "XREF"
        LayerMake(xlayer)

    End Sub
    ''' <summary>
    ''' Layer xline through LayerMake.
    ''' </summary>
    Public Sub k_lay()
        Dim klayer As String = "xline"
        LayerMake(klayer)

    End Sub
    ''' <summary>
    ''' Layer 018_POINT, the same layer DrawBoundaryCom uses for its marker point.
    ''' </summary>
    Public Sub p_lay()
        Dim player As String = "018_POINT"
        LayerMake(player)
    End Sub

    ''' <summary>
    ''' Moves every entity of the pickfirst selection to layer Lay, but only when that layer exists.
    ''' With an empty selection or a missing layer, nothing changes; errors during the move are
    ''' swallowed.
    ''' </summary>
    Public Sub ChangeObjectLayersCom(ByVal Lay As String)
        Acad = CType(GetObject(, "ZWCAD+.Application"), ZWCAD.ZcadApplication)
        AcDoc = Acad.ActiveDocument
        Dim sset As ZWCAD.ZcadSelectionSet = AcDoc.SelectionSets.Add("LayObj" & Now.ToString)
        sset.Delete()

        ' The working set is the pickfirst selection, i.e. what was selected before the call; it
        ' is deleted at the end.
        sset = AcDoc.PickfirstSelectionSet
        If sset.Count > 0 Then
            Try
                If IsLayerExist(Lay) Then
                    For i = 0 To sset.Count - 1
                        Dim zent As ZWCAD.ZcadEntity = sset(i)
                        zent.Layer = Lay
                        zent.Update()
                    Next

                End If
            Catch ex As Exception
            End Try
        End If
        sset.Delete()
    End Sub

    ''' <summary>
    ''' Finds an entity by its handle, zooms to the centre of its bounding box and highlights it,
    ''' returning the entity, or Nothing if the handle cannot be resolved. The local AcDoc hides the
    ''' module field, so only Acad is refreshed here.
    ''' </summary>
    Public Function HighlightAndZoomSingleEntity(ByVal Ref As String) As Object
        Acad = CType(GetObject(, "ZWCAD+.Application"), ZWCAD.ZcadApplication)
        Dim SetLevel As Integer = 0
        Dim center(2) As Object

        Dim EntId As String = ""
        Dim bloc As ZWCAD.ZcadEntity = Nothing
        Try
            Dim AcDoc As ZWCAD.ZcadDocument
            Dim Xx, Xy As Double
            Dim MyStr1, MyStr2 As String
            AcDoc = Acad.ActiveDocument
            bloc = AcDoc.HandleToObject(Ref)
            Dim minpnt As Object = Nothing
            Dim maxpnt As Object = Nothing
            bloc.GetBoundingBox(minpnt, maxpnt)
            ' GetBoundingBox gives world coordinates, while ZOOM reads UCS coordinates, hence the
            ' translation.
            minpnt = AcDoc.Utility.TranslateCoordinates(minpnt, ZWCAD.ZcCoordinateSystem.zcWorld, ZWCAD.ZcCoordinateSystem.zcUCS, 0)
            maxpnt = AcDoc.Utility.TranslateCoordinates(maxpnt, ZWCAD.ZcCoordinateSystem.zcWorld, ZWCAD.ZcCoordinateSystem.zcUCS, 0)
            ' Half extents, e.g. a box from (0,0) to (100,40) gives Xx 50, Xy 20 and the centre
            ' (50,20).
            Xx = (maxpnt(0) - minpnt(0)) / 2
            Xy = (maxpnt(1) - minpnt(1)) / 2
            center(0) = minpnt(0) + Xx
            center(1) = minpnt(1) + Xy
            center(2) = 0.0
            ' Commas become dots because the command line expects "." as decimal point, whatever
            ' the culture's ToString produced.
            MyStr1 = Replace(center(0).ToString, ",", ".") & "," & Replace(center(1).ToString, ",", ".")
            ' The zoom height is ten times the half width, i.e. five box widths; the box above
            ' gives 500.
            Dim MyNbr As Double = Xx * 10
            MyStr2 = Replace(MyNbr.ToString, ",", ".")
            AcDoc.SendCommand("ZOOM _C " & MyStr1 & " " & MyStr2 & " ")
            bloc.Highlight(True)
            Return bloc
        Catch ex As Exception
            Return bloc
        End Try

    End Function


    ''' <summary>
    ''' Highlights every block reference whose handle occurs as text anywhere in Ref, so Ref may
    ''' list several handles in one string. The selection uses filter group code 0 = INSERT over the
    ''' whole drawing, and the set is deleted in Finally.
    ''' </summary>
    Public Sub HighlightEntity(ByVal Ref As String)


        Acad = CType(GetObject(, "ZWCAD+.Application"), ZWCAD.ZcadApplication)

        Dim AcDoc As ZWCAD.ZcadDocument = Acad.ActiveDocument

        Dim SetLevel As Integer = 0
        Dim bloc As ZWCAD.ZcadBlockReference = Nothing
        Dim EntId As String = ""
        Dim iBlock As ZWCAD.ZcadEntity = Nothing
        Dim sset As ZWCAD.ZcadSelectionSet = Nothing
        Try
            ' The set name is the time up to seconds, read as a number and written in hex.
            sset = AcDoc.SelectionSets.Add("Pos" & Hex(Format(Now(), "yyMMddHHmmss")).ToString)
            sset.Clear()
            Dim ht = ((New Short() {0}))
            Dim val = ((New Object() {"INSERT"}))
            sset.Select(ZWCAD.ZcSelect.zcSelectionSetAll, , , ht, val)
            SetLevel = sset.Count
            For i = 0 To SetLevel - 1
                If sset.Item(i).ObjectName = "AcDbBlockReference" Then
                    bloc = sset.Item(i)
                    EntId = bloc.Handle
                    ' InStr is a substring test, so a handle contained in a longer handle listed
                    ' in Ref also matches.
                    If InStr(Ref, EntId) > 0 Then bloc.Highlight(True)
                End If
            Next
        Catch ex As Exception
        Finally
            If sset IsNot Nothing Then sset.Delete()
        End Try

    End Sub

    Public Sub MLeaderOnOffCom(ByVal Lon As Boolean)


    End Sub

    ''' <summary>
    ''' Shows an open dialog for one extension, e.g. Ext ".dwg" gives the filter "File:
    ''' (*.dwg)|*.dwg" and an empty Ext gives "*.*". Returns the chosen path, or "" on cancel.
    ''' </summary>
    Public Function OpenFile(Optional ByVal Path As String = "", Optional ByVal Ext As String = "") As String

        Dim fd As String = "File: "

        If Ext = "" Then
            Ext = ".*"
        End If
        Dim fileChooser As OpenFileDialog = New OpenFileDialog()
        fileChooser.Title = ""
        If Path <> "" Then fileChooser.InitialDirectory = Path

        fileChooser.Filter = fd & " (*" & Ext & ")|*" & Ext
        fileChooser.FilterIndex = 1
        fileChooser.AddExtension = True
        fileChooser.RestoreDirectory = True
        Dim rc As DialogResult = fileChooser.ShowDialog()
        If rc = DialogResult.OK Then
            If fileChooser.FileName <> "" Then
                Debug.Print(fileChooser.FileName)
                Return fileChooser.FileName
            Else
                Return ""
            End If
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Save counterpart of OpenFile, with the same filter rule and "" on cancel.
    ''' </summary>
    Public Function SaveFile(Optional ByVal Path As String = "", Optional ByVal Ext As String = "") As String

        Dim fd As String = "File: "

        If Ext = "" Then
            Ext = ".*"
        End If
        Dim dialog As SaveFileDialog = New SaveFileDialog()
        dialog.Title = ""
        If Path <> "" Then dialog.InitialDirectory = Path

        dialog.Filter = fd & " (*" & Ext & ")|*" & Ext
        dialog.FilterIndex = 1
        dialog.AddExtension = True
        dialog.RestoreDirectory = True
        Dim rc As DialogResult = dialog.ShowDialog()
        If rc = DialogResult.OK Then
            If dialog.FileName <> "" Then
                Debug.Print(dialog.FileName)
                Return dialog.FileName
            Else
                Return ""
            End If
        Else
            Return ""
        End If

    End Function


    ''' <summary>
    ''' Reads position data for ObjectID from "&lt;drawing name&gt;_PosDB.xml" beside the drawing,
    ''' e.g. C:\p\A.dwg gives C:\p\A_PosDB.xml. Returns 17 fields from the first attribute row whose
    ''' Referenz list contains ObjectID, otherwise a one-element array holding "".
    ''' </summary>
    Public Function ReadPosXml(ByVal DrawingPath As String, ByVal ObjectID As String) As String()

        Dim values(16) As String
        Dim econvals(0) As String
        econvals(0) = ""
        If DrawingPath = "" Then Return econvals
        Dim FullPath As String = DrawingPath
        Dim dwg As New IO.FileInfo(FullPath)
        ' Dropping the last four characters removes a dot and a three-letter extension.
        Dim dwgName As String = Mid(dwg.Name, 1, dwg.Name.Length - 4)
        Dim xmlPath As String = dwg.Directory.FullName & "\" & dwgName & "_PosDB.xml"
        Dim ToolDataFound As Boolean = False
        Dim dsd As New DataSet

        If IO.File.Exists(xmlPath) Then
            ' GetXmlRecordset never returns Nothing; a failed read gives an empty DataSet, and
            ' Tables(0) then throws into the Catch, which also returns the one-element array.
            dsd = GetXmlRecordset(xmlPath)
            If dsd Is Nothing = False Then
                Try
                    Dim i As Integer = 0
                    For Each DataR As DataRow In dsd.Tables(0).Rows
                        ' Rows of table 0 only set how often the loop runs; the data is read by
                        ' the same index i from TableOfMBA_PosAttribute.
                        Dim Dare As DataRow = dsd.Tables("TableOfMBA_PosAttribute").Rows(i)

                        ' Referenz may hold several ids separated by ";" or ","; a match must
                        ' equal a whole entry, e.g. "12;15" matches "15" but not "1".
                        If Array.IndexOf(Convert.ToString(Dare.Item("Referenz")).Split(";"c, ","c), ObjectID) >= 0 Then
                            ToolDataFound = True
                            values(1) = Convert.ToString(Dare.Item("ZusatzText"))
                            ' Order of the result: 0 PositionsNummer, 1 ZusatzText, then 2 to 16
                            ' in the order assigned here.
                            values(0) = Convert.ToString(Dare.Item("PositionsNummer"))
                            values(2) = Convert.ToString(Dare.Item("Bezeichnung"))
                            values(3) = Convert.ToString(Dare.Item("BezLang"))
                            values(4) = Convert.ToString(Dare.Item("Material"))
                            values(5) = Convert.ToString(Dare.Item("Stück"))
                            values(6) = Convert.ToString(Dare.Item("Länge"))
                            values(7) = Convert.ToString(Dare.Item("WinkelLinks"))
                            values(8) = Convert.ToString(Dare.Item("WinkelRechts"))
                            values(9) = Convert.ToString(Dare.Item("Gewicht"))
                            values(10) = Convert.ToString(Dare.Item("Oberfläche"))
                            values(11) = Convert.ToString(Dare.Item("Bemerkung"))
                            values(12) = Convert.ToString(Dare.Item("Hauptposition"))
                            values(13) = Convert.ToString(Dare.Item("Breite"))
                            values(14) = Convert.ToString(Dare.Item("Höhe"))
                            values(15) = Convert.ToString(Dare.Item("Tiefe"))
                            values(16) = Convert.ToString(Dare.Item("ImportInStückliste"))
                            Return values
                        End If

                        i = i + 1
                    Next
                Catch ex As Exception
                    Return econvals
                End Try

            End If
        Else
        End If
        Return econvals
    End Function
    ''' <summary>
    ''' XmlFile is ByRef: when the file does not exist, the caller's variable is set to "". The loop
    ''' body runs at most once, either returning the loaded set or leaving it empty.
    ''' </summary>
    Private Function GetXmlRecordset(Optional ByRef XmlFile As String = "") As DataSet
        Dim DsReturn As New DataSet
        Try
            While XmlFile <> ""
                If File.Exists(XmlFile) Then
                    DsReturn.ReadXml(XmlFile)
                    Return DsReturn
                Else
                    XmlFile = ""
                End If
            End While
            DsReturn.Clear()
        Catch ex As Exception
            DsReturn.Clear()
        End Try
        Return DsReturn
    End Function

    ''' <summary>
    ''' Stores Value under the program's per-user registry key, in subkey Cn and under the name
    ''' Name, creating the subkey first when it does not exist.
    ''' </summary>
    Public Sub SaveKey(ByVal Cn As String, ByVal Name As String, ByVal Value As String)
        Dim path As String = "Software\CALDATEC\" & ProgName & "\" & Cn & "\" & Name
        Dim Pth As String = "Software\CALDATEC\" & ProgName & "\" & Cn
        Dim ExistingKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(Pth)
        If ExistingKey Is Nothing Then
            create_Sub_Key(RegistryRoot.CurrentUser, Pth)
        Else
            ExistingKey.Close()
        End If
        set_Key_Value(RegistryRoot.CurrentUser, path, Value)
    End Sub

    ''' <summary>
    ''' Removes the value written by SaveKey for Cn and Name.
    ''' </summary>
    Public Sub DeleteKey(ByVal Cn As String, ByVal Name As String)
        Dim path As String = "Software\CALDATEC\" & ProgName & "\" & Cn & "\" & Name
        delete_Key_Value(RegistryRoot.CurrentUser, path, Name)
    End Sub

    ''' <summary>
    ''' Returns the powers of two from 1 to 1024 that are set in Int. 2047 has all eleven bits set,
    ''' so 2047 - Int holds exactly the bits absent from Int, e.g. Int 64 gives 1983 and the result
    ''' [64]; Int 0 gives an empty list. Only values from 0 to 2047 are meaningful.
    ''' </summary>
    Public Function BytesArray(ByVal Int As Integer) As ArrayList
        Dim BytArray As New ArrayList
        ' The integers are stored as strings and converted back by the Integer loop variable.
        Dim fs() As String = {1, 2, 4, 8, 16, 32, 64, 128, 256, 512, 1024}
        Dim ex As Integer = 2047 - Int 'Exklusion
        For Each Bt As Integer In fs
            If ((ex And Bt) = Bt) = False Then BytArray.Add(Bt)
        Next
        Return BytArray
    End Function

    ''' <summary>
    ''' Saves the state of C and all its child controls to the registry, recursively. Exclude bits
    ''' skip types: 1 RadioButton, 2 CheckBox, 4 DataGridView, 8 ListView, 16 ComboBox, 32 TreeView,
    ''' 64 ToolStrip, 128 SplitContainer, and 256 only the DataGridView sort. The key group is the
    ''' control name, with "_" and Tag added for SplitContainer and DataGridView; ReadControls reads
    ''' the same keys.
    ''' </summary>
    Public Sub SaveControls(ByVal C As Control, Optional ByVal Exclude As Integer = 0)
        Dim ExcludeList As ArrayList = BytesArray(Exclude)

        If TypeOf C Is SplitContainer And ExcludeList.Contains(128) = False Then
            Dim Sc As SplitContainer = DirectCast(C, SplitContainer)
            Dim cId As String = Sc.Name
            If Sc.Tag Is Nothing = False Then cId = cId & "_" & Sc.Tag.ToString
            ' FixedPanel is stored as its text name; any value other than None or Panel1 is saved
            ' as "Panel2".
            If Sc.FixedPanel = System.Windows.Forms.FixedPanel.None Then
                SaveKey(cId, "FixedPanel", "None")
            ElseIf Sc.FixedPanel = System.Windows.Forms.FixedPanel.Panel1 Then
                SaveKey(cId, "FixedPanel", "Panel1")
            Else
                SaveKey(cId, "FixedPanel", "Panel2")
            End If
            SaveKey(cId, "Distance", Sc.SplitterDistance.ToString)
            If Sc.Panel1Collapsed Then
                SaveKey(cId, "Panel1Collapsed", "True")
            Else
                SaveKey(cId, "Panel1Collapsed", "False")
            End If
            If Sc.Panel2Collapsed Then
                SaveKey(cId, "Panel2Collapsed", "True")
            Else
                SaveKey(cId, "Panel2Collapsed", "False")
            End If
        ElseIf TypeOf C Is ToolStrip And ExcludeList.Contains(64) = False Then
            Dim Ts As ToolStrip = DirectCast(C, ToolStrip)
            SaveKey(Ts.Name, "Top", Ts.Top.ToString)
            SaveKey(Ts.Name, "Left", Ts.Left.ToString)
            ' A strip's parent is a ToolStripPanel, and that panel's parent is the container; any
            ' other panel counts as "Top".
            If TypeOf Ts.Parent.Parent Is ToolStripContainer Then
                Dim ToolSC As ToolStripContainer = DirectCast(Ts.Parent.Parent, ToolStripContainer)
                If Ts.Parent Is ToolSC.LeftToolStripPanel Then
                    SaveKey(Ts.Name, "Panel", "Left")
                ElseIf Ts.Parent Is ToolSC.RightToolStripPanel Then
                    SaveKey(Ts.Name, "Panel", "Right")
                ElseIf Ts.Parent Is ToolSC.BottomToolStripPanel Then
                    SaveKey(Ts.Name, "Panel", "Bottom")
                Else
                    SaveKey(Ts.Name, "Panel", "Top")
                End If

            End If
        ElseIf TypeOf C Is TreeView And ExcludeList.Contains(32) = False Then
            Dim Tv As TreeView = C
            If Tv.SelectedNode Is Nothing = False AndAlso Tv.SelectedNode.Tag Is Nothing = False Then
                SaveKey(Tv.Name, "Tag", Tv.SelectedNode.Tag.ToString)
            End If
        ElseIf TypeOf C Is ComboBox And ExcludeList.Contains(16) = False Then
            Dim Cb As ComboBox = C
            ' SelectedIndex is -1 when nothing is selected, and -1 is stored as well.
            SaveKey(Cb.Name, "Index", Cb.SelectedIndex.ToString)
        ElseIf TypeOf C Is ListView And ExcludeList.Contains(8) = False Then
            Dim LvV As ListView = C
            If LvV.SelectedItems.Count > 0 Then
                SaveKey(LvV.Name, "Index", LvV.SelectedItems(0).Index.ToString)
            End If
            If LvV.Columns.Count > 0 Then
                For i = 0 To LvV.Columns.Count - 1
                    ' Keys are the column text plus "W" for width or "I" for display index, so two
                    ' columns with the same text share keys.
                    SaveKey(LvV.Name, LvV.Columns(i).Text & "W", LvV.Columns(i).Width.ToString)
                    SaveKey(LvV.Name, LvV.Columns(i).Text & "I", LvV.Columns(i).DisplayIndex.ToString)

                Next
            End If
        ElseIf TypeOf C Is DataGridView And ExcludeList.Contains(4) = False Then
            Dim Dg As DataGridView = C
            If Dg.Columns.Count > 0 Then
                For i = 0 To Dg.Columns.Count - 1
                    Dim Nme As String = Dg.Name
                    If Dg.Tag Is Nothing = False Then Nme = Nme & "_" & Dg.Tag.ToString
                    SaveKey(Nme, Dg.Columns(i).Name & "W", Dg.Columns(i).Width.ToString)
                    SaveKey(Nme, Dg.Columns(i).Name & "I", Dg.Columns(i).DisplayIndex.ToString)
                    SaveKey(Nme, Dg.Columns(i).Name & "V", Dg.Columns(i).Visible.ToString)
                    If ExcludeList.Contains(256) = False Then
                        ' Only the sorted column keeps an "S" entry; the others are deleted, so an
                        ' old sort is not restored on another column.
                        If Dg.Columns(i) Is Dg.SortedColumn Then
                            SaveKey(Nme, Dg.Columns(i).Name & "S", Dg.SortOrder.ToString)
                        Else
                            DeleteKey(Nme, Dg.Columns(i).Name & "S")
                        End If
                    End If

                Next
            End If
        ElseIf TypeOf C Is CheckBox And ExcludeList.Contains(2) = False Then
            Dim Chb As CheckBox = C
            SaveKey(Chb.Name, "Checked", Chb.Checked.ToString)
        ElseIf TypeOf C Is RadioButton And ExcludeList.Contains(1) = False Then
            Dim Rdb As RadioButton = C
            SaveKey(Rdb.Name, "Checked", Rdb.Checked.ToString)
        End If
        If C.Controls.Count > 0 Then
            For Each Ctr As Control In C.Controls
                SaveControls(Ctr, Exclude)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Saves the text of every TextBox among the descendants of C, though not C itself;
    ''' ReadControls restores them regardless of Exclude.
    ''' </summary>
    Public Sub SaveTextBoxValues(ByVal C As Control)
        For Each Ctrl As Control In C.Controls
            If TypeOf Ctrl Is TextBox Then
                SaveKey(Ctrl.Name, "Text", Ctrl.Text)
            End If
            If Ctrl.Controls.Count > 0 Then
                SaveTextBoxValues(Ctrl)
            End If
        Next

    End Sub

    ''' <summary>
    ''' The value is written in the current culture's date format and read back with CDate in the
    ''' same culture.
    ''' </summary>
    Public Sub SaveDateTimePicker(ByVal C As Control)
        For Each Ctrl As Control In C.Controls
            If TypeOf Ctrl Is DateTimePicker Then
                Dim Dtp As DateTimePicker = DirectCast(Ctrl, DateTimePicker)
                SaveKey(Dtp.Name, "Value", Dtp.Value.ToString)
            End If
            If Ctrl.Controls.Count > 0 Then
                SaveDateTimePicker(Ctrl)
            End If


        Next

    End Sub

    ''' <summary>
    ''' Returns what read_value gives for the key; every caller treats "" as "nothing saved".
    ''' </summary>
    Public Function ReadKey(ByVal Cn As String, ByVal Name As String) As String
        Dim path As String = "Software\CALDATEC\" & ProgName & "\" & Cn & "\" & Name
        Return read_value(RegistryRoot.CurrentUser, path)
    End Function

    ''' <summary>
    ''' Re-docks every tool strip that has a saved Top into its saved panel (Top when none is saved)
    ''' and restores its position. All such strips are detached before any is re-attached; strips
    ''' without saved data stay where they are.
    ''' </summary>
    Public Sub RestoreToolstrips(ByVal C As ToolStripContainer)
        Dim Toolstrips As ArrayList = New ArrayList
        For Each Ctrl As Control In C.Controls
            If TypeOf Ctrl Is ToolStripPanel Then
                For Each CCtrl As Control In Ctrl.Controls
                    If TypeOf CCtrl Is ToolStrip Then
                        Dim Ts As ToolStrip = DirectCast(CCtrl, ToolStrip)
                        If ReadKey(Ts.Name, "Top") <> "" Then Toolstrips.Add(Ts)
                    End If
                Next
            End If

        Next
        For j = 0 To Toolstrips.Count - 1
            Dim Ts As ToolStrip = Toolstrips(j)
            Ts.Parent = Nothing
        Next

        For JJ = 0 To Toolstrips.Count - 1
            Dim Ts As ToolStrip = Toolstrips(JJ)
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
            Dim top As String = ReadKey(Ts.Name, "Top")
            ' Values outside the Int16 range make Convert throw; for Top this is not caught here.
            If top <> "" Then Ts.Top = Convert.ToInt16(top)
            Dim left As String = ReadKey(Ts.Name, "Left")
            Try
                If left <> "" Then Ts.Left = Convert.ToInt16(left)
            Catch ex As Exception
            End Try
        Next

    End Sub

    ''' <summary>
    ''' Restores what SaveControls stored, recursively, with the same Exclude bits. An Exclude of 0
    ''' becomes 64, so by default tool strips are skipped and left to RestoreToolstrips; any other
    ''' value that lacks bit 64 includes them. Cnt names the control being handled for the error
    ''' message, and an error ends the work on this control and its children.
    ''' </summary>
    Public Sub ReadControls(ByVal C As Control, Optional ByVal Exclude As Integer = 0)
        If Exclude = 0 Then Exclude = 64
        Dim Toolstrips As ArrayList = BytesArray(Exclude)
        Dim Cnt As String = ""
        Try

            If TypeOf C Is SplitContainer And Toolstrips.Contains(128) = False Then

                Cnt = C.Name
                Dim Sc As SplitContainer = CType(C, SplitContainer)
                Dim cId As String = Sc.Name
                If Sc.Tag Is Nothing = False Then cId = cId & "_" & Sc.Tag.ToString
                Dim Dist As String = ReadKey(cId, "Distance")
                If Dist <> "" Then
                    ' The distance passes through Int16, so saved values above 32767 throw.
                    Dim DistVal As Integer = Convert.ToInt16(Dist)
                    Sc.SplitterDistance = DistVal

                End If

                Dim P1 As String = ReadKey(cId, "Panel1Collapsed")
                ' Only "True" is applied; "False" leaves the panel as designed.
                If P1 = "True" Then
                    Sc.Panel1Collapsed = True
                End If

                Dim P2 As String = ReadKey(cId, "Panel2Collapsed")
                If P2 = "True" Then
                    Sc.Panel2Collapsed = True
                End If
            ElseIf TypeOf C Is ToolStrip And Toolstrips.Contains(64) = False Then
                Cnt = C.Name
                Try
                    Dim Ts As ToolStrip = C
                    Dim Panel As String = ReadKey(Ts.Name, "Panel")
                    ' Moved only when the strip currently sits in a ToolStripPanel of a
                    ' ToolStripContainer; otherwise only Top and Left are set.
                    If TypeOf Ts.Parent.Parent Is ToolStripContainer Then
                        Dim ToolSC As ToolStripContainer = DirectCast(Ts.Parent.Parent, ToolStripContainer)
                        If ToolSC Is Nothing = False Then
                            If Panel = "Left" Then
                                Ts.Parent = ToolSC.LeftToolStripPanel
                            ElseIf Panel = "Right" Then
                                Ts.Parent = ToolSC.RightToolStripPanel
                            ElseIf Panel = "Bottom" Then
                                Ts.Parent = ToolSC.BottomToolStripPanel
                            Else
                                Ts.Parent = ToolSC.TopToolStripPanel
                            End If
                            ToolSC.ResumeLayout()
                        End If

                    End If
                    Dim top As String = ReadKey(Ts.Name, "Top")
                    If top <> "" Then Ts.Top = Convert.ToInt16(top)
                    Dim left As String = ReadKey(Ts.Name, "Left")
                    Try
                        If left <> "" Then Ts.Left = Convert.ToInt16(left)
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    MsgBox("ReadControls Toolstrip: " & Err.Description, vbSystemModal)
                End Try
            ElseIf TypeOf C Is TreeView And Toolstrips.Contains(32) = False Then
                Cnt = C.Name
                Dim Tv As TreeView = C
                If Tv.Nodes.Count > 0 Then
                    Dim TagVal As String = ReadKey(Tv.Name, "Tag")
                    Try
                        Dim TagNode As TreeNode = Nothing
                        ' The saved tag is searched depth-first through all levels; no match
                        ' leaves the selection unchanged.
                        If TagVal <> "" Then TagNode = FindNodeByTag(Tv.Nodes, TagVal)
                        If TagNode Is Nothing = False Then Tv.SelectedNode = TagNode
                    Catch ex As Exception
                    End Try
                End If
            ElseIf TypeOf C Is ComboBox And Toolstrips.Contains(16) = False Then
                Cnt = C.Name
                Dim Cb As ComboBox = C
                If Cb.Items.Count > 0 Then
                    Dim IdxVal As String = ReadKey(Cb.Name, "Index")
                    Try
                        ' An index outside the item range throws and is ignored.
                        If IdxVal <> "" Then Cb.SelectedIndex = Convert.ToInt16(IdxVal)
                    Catch ex As Exception
                    End Try

                End If
            ElseIf TypeOf C Is ListView And Toolstrips.Contains(8) = False Then
                Cnt = C.Name
                Dim LvV As ListView = C
                If LvV.Columns.Count > 0 Then
                    ' Create the Dataset for the indexed columns
                    Dim ds As New DataSet
                    ' Collects (saved display index, column text) pairs; a column without a saved
                    ' index keeps a null Id.
                    Dim dt As New DataTable("Table1")
                    ds.Tables.Add(dt)
                    ' Create the columns
                    Dim c1 As DataColumn = New DataColumn("Id")
                    Dim c2 As DataColumn = New DataColumn("Name")
                    c1.DataType = GetType(Int16)
                    ds.Tables(0).Columns.Add(c1)
                    ds.Tables(0).Columns.Add(c2)
                    For i = 0 To LvV.Columns.Count - 1
                        Cnt = C.Name & "-I"

                        Dim r1 As DataRow
                        r1 = ds.Tables(0).NewRow()
                        r1(1) = LvV.Columns(i).Text
                        Dim tr As String = ReadKey(LvV.Name, LvV.Columns(i).Text & "I").ToString
                        If tr <> "" Then
                            r1(0) = ReadKey(LvV.Name, LvV.Columns(i).Text & "I")
                        End If
                        ds.Tables(0).Rows.Add(r1)
                    Next
                    Dim Idx As String = ReadKey(LvV.Name, "Index")
                    Try
                        If Idx <> "" Then
                            Dim CidxA As Integer = Convert.ToInt16(Idx)
                            ' The saved selection index is applied only when that many items
                            ' exist.
                            If LvV.Items.Count > CidxA Then
                                If LvV.Items(Convert.ToInt16(Idx)) Is Nothing = False Then
                                    LvV.Items(Convert.ToInt16(Idx)).Selected = True
                                End If
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                    For i = 0 To LvV.Columns.Count - 1
                        Cnt = C.Name & "-W"

                        Dim wth As String = ReadKey(LvV.Name, LvV.Columns(i).Text & "W")
                        If wth <> "" Then
                            LvV.Columns(i).Width = Convert.ToInt16(wth)
                        End If
                    Next
                    Cnt = C.Name & "-Id"
                    ' Null Ids fail "Id>-1", so only saved columns are reordered, in ascending Id
                    ' order, e.g. saved A = 2, B = 0, C = 1 are applied as B, C, A so that each
                    ' new DisplayIndex lands as saved.
                    Dim drdi() As DataRow = ds.Tables(0).Select("Id>-1", "Id")
                    For i = 0 To drdi.Count - 1
                        Dim DataCol As String = drdi(i)(1).ToString
                        If DataCol <> "" Then
                            Dim ColIndex As Integer = Convert.ToInt32(drdi(i)(0))
                            For Each col As ColumnHeader In LvV.Columns
                                If col.Text = DataCol Then col.DisplayIndex = ColIndex
                            Next
                        End If
                    Next
                End If
            ElseIf TypeOf C Is DataGridView And Toolstrips.Contains(4) = False Then
                Cnt = C.Name

                Dim Dg As DataGridView = C
                Dim nme As String = Dg.Name
                If Dg.Tag Is Nothing = False Then nme = nme & "_" & Dg.Tag.ToString
                If Dg.Columns.Count > 0 Then
                    ' Create the Dataset for the indexed columns
                    Dim ds As New DataSet
                    ' Same ordering table as for the ListView, but keyed by the column Name, which
                    ' Dg.Columns can look up directly.
                    Dim dt As New DataTable("Table1")
                    ds.Tables.Add(dt)
                    ' Create the columns
                    Dim c1 As DataColumn = New DataColumn("Id")
                    Dim c2 As DataColumn = New DataColumn("Name")
                    c1.DataType = GetType(Int16)
                    ds.Tables(0).Columns.Add(c1)
                    ds.Tables(0).Columns.Add(c2)
                    For i = 0 To Dg.Columns.Count - 1

                        ' Create the Row
                        Dim r1 As DataRow
                        r1 = ds.Tables(0).NewRow()
                        r1(1) = Dg.Columns(i).Name
                        Dim tr As String = ReadKey(nme, Dg.Columns(i).Name & "I")
                        If tr <> "" Then
                            r1(0) = ReadKey(nme, Dg.Columns(i).Name & "I")
                        End If
                        ' Add the Row to the Table
                        ds.Tables(0).Rows.Add(r1)
                    Next
                    For i = 0 To Dg.Columns.Count - 1
                        Dim wth As String = ReadKey(nme, Dg.Columns(i).Name & "W")
                        Try
                            If wth <> "" Then Dg.Columns(i).Width = Convert.ToInt32(wth)
                        Catch ex As Exception
                        End Try
                        Dim AS1 As String = ReadKey(nme, Dg.Columns(i).Name & "S")
                        If AS1 <> "" Then
                            ' Any saved value other than "Ascending" sorts descending.
                            If AS1 = "Ascending" Then
                                Dg.Sort(Dg.Columns(i), System.ComponentModel.ListSortDirection.Ascending)
                            Else
                                Dg.Sort(Dg.Columns(i), System.ComponentModel.ListSortDirection.Descending)
                            End If
                        Else
                            ' Without a saved sort, the header glyph is cleared.
                            Dg.Columns(i).HeaderCell.SortGlyphDirection = System.Windows.Forms.SortOrder.None
                        End If
                        Dim AV As String = ReadKey(nme, Dg.Columns(i).Name & "V")
                        Try
                            If AV <> "" Then Dg.Columns(i).Visible = CBool(AV)
                        Catch ex As Exception
                        End Try

                    Next
                    Dim drdi() As DataRow = ds.Tables(0).Select("Id>-1", "Id")
                    For i = 0 To drdi.Count - 1
                        Dim DataCol As String = drdi(i)(1).ToString
                        Dim ColIndex As Integer = Convert.ToInt32(drdi(i)(0))
                        ' Columns are looked up by Name, as SaveControls stored them.
                        Dg.Columns(DataCol).DisplayIndex = ColIndex

                    Next
                End If
            ElseIf TypeOf C Is CheckBox And Toolstrips.Contains(2) = False Then
                Cnt = C.Name
                Dim Chb As CheckBox = C
                Dim ChkVal As String = ReadKey(Chb.Name, "Checked")
                Try
                    ' Text other than a Boolean makes CBool throw, which is ignored.
                    If ChkVal <> "" Then Chb.Checked = CBool(ChkVal)
                Catch ex As Exception
                End Try
            ElseIf TypeOf C Is RadioButton And Toolstrips.Contains(1) = False Then
                Cnt = C.Name
                Dim Rdb As RadioButton = C
                Dim ChkVal As String = ReadKey(Rdb.Name, "Checked")
                Try
                    If ChkVal <> "" Then Rdb.Checked = CBool(ChkVal)
                Catch ex As Exception
                End Try
            ElseIf TypeOf C Is TextBox Then
                Cnt = C.Name
                Dim Txt As TextBox = C
                Dim TxtVal As String = ReadKey(Txt.Name, "Text")
                Try
                    If TxtVal <> "" Then Txt.Text = TxtVal
                Catch ex As Exception
                End Try
            ElseIf TypeOf C Is DateTimePicker Then
                Cnt = C.Name
                Dim Dim1 As DateTimePicker = C
                Dim DtVal As String = ReadKey(Dim1.Name, "Value")
                Try
                    If DtVal <> "" Then Dim1.Value = CDate(DtVal)
                Catch ex As Exception
                End Try
            End If
            If C.Controls.Count > 0 Then
                For Each Ctr As Control In C.Controls
                    ReadControls(Ctr, Exclude)
                Next
            End If
        Catch ex As Exception
            ' The message names the control, or "-I", "-W" or "-Id" after it to show which
            ' ListView step failed.
            MsgBox("ReadControls-" & Cnt & ": " & Err.Description, vbSystemModal)
        End Try
    End Sub

    ''' <summary>
    ''' Reads a number in the current culture's format. Text that does not parse that way is read
    ''' with Val.
    ''' </summary>
    Public Function ParseLocalDouble(ByVal s As String) As Double
        Dim d As Double
        ' Under a comma culture "2,5" gives 2.5, while "2.5" fails because Float allows no group
        ' separator, and Val then reads it as 2.5; Val always uses "." and gives 0 for text like
        ' "abc".
        If Double.TryParse(s, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.CurrentCulture, d) Then
            Return d
        End If
        Return Val(s)
    End Function

    ''' <summary>
    ''' Builds a key from characters 2 to 4 of Adds and the current time. Adds shorter than 5 is
    ''' padded with "XXXXX". The three ASCII codes are joined, e.g. "ab" becomes "abXXXXX", which
    ''' gives b, X, X, "988888" and x = 988888; the time "yyMMddHHmmss" followed by x is then
    ''' written in hex.
    ''' </summary>
    Public Function CreateUKey(ByVal Adds As String) As String
        If Adds.Length < 5 Then Adds = Adds & "XXXXX"
        Dim absat As String = ""
        For j = 2 To 4
            absat = absat & CStr(Asc(Mid(Adds, j, 1)))
        Next
        Dim x As Long = Convert.ToInt64(absat)
        ' Larger values are reduced by 1e9 once and then by up to ten steps of 1e8; joined ASCII
        ' codes of two or three digits each stay below 1e9 and end no larger than 1e8.
        If x > 1000000000 Then x = x - 1000000000
        For j = 0 To 9
            If x > 100000000 Then
                x = x - 100000000
            End If
        Next

        ' From 2019 on the time stamp and x can exceed 64 bits; the key wraps there (Hex takes 64 bits at most).
        Return Hex(CULng(CDec(Format(Now(), "yyMMddHHmmss") & x.ToString) Mod 18446744073709551616D))
    End Function
    ''' <summary>
    ''' Depth-first search that checks each node before its children and returns the first node
    ''' whose Tag text equals TagVal, or Nothing.
    ''' </summary>
    Private Function FindNodeByTag(ByVal Nodes As TreeNodeCollection, ByVal TagVal As String) As TreeNode
        For Each Nd As TreeNode In Nodes
            If Nd.Tag Is Nothing = False AndAlso Nd.Tag.ToString = TagVal Then Return Nd
            Dim Found As TreeNode = FindNodeByTag(Nd.Nodes, TagVal)
            If Found Is Nothing = False Then Return Found
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Increments an alphanumeric code with carry, e.g. "A9" gives "B0", "AZ" gives "BA", "9" gives
    ''' "10", "Zz" gives "1Aa" and "a1" gives "a2". Any other last character moves to the next
    ''' character code, e.g. "a" gives "b". Empty text gives "1", which also starts a new leading
    ''' place on carry.
    ''' </summary>
    Public Function AutoNumChar(ByVal num As String) As String
        Dim newAlli As String

        If num.Length = 0 Then Return "1"
        Try
            Dim sPart As String = Mid(num, 1, num.Length - 1)
            ' A last character of "9", "Z" or "z" wraps to "0", "A" or "a", and the carry goes to
            ' the rest of the string through the recursive call.
            If Mid(num, num.Length) = "9" Then
                Dim s As String = AutoNumChar(sPart)
                newAlli = s & "0"
            ElseIf Mid(num, num.Length) = "Z" Then
                Dim s As String = AutoNumChar(sPart)
                newAlli = s & "A"
            ElseIf Mid(num, num.Length) = "z" Then
                Dim s As String = AutoNumChar(sPart)
                newAlli = s & "a"
            Else
                Dim i As Integer = Asc(Mid(num, num.Length))
                newAlli = sPart & Chr(i + 1)
            End If
        Catch ex As Exception
            newAlli = ""
        End Try
        Return newAlli
    End Function


End Module
