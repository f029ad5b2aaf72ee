' Sets up the layout manager control when it loads: it creates timers and data sets, sets the help
' keyword, chooses lite or full mode, then calls Restart. Lite mode comes from the id check or a
' registry flag for the current user. Restart then uses the XML source with a timer in lite mode,
' or the database in full mode. LoadPKTemplate hands the shared data sets to basLayouts to import
' a template file.
Imports ZwSoft.ZwCAD.ApplicationServices
Imports CalneRex.Win32App
Imports TELVOVAN.Common

Partial Public Class clsLayouts
    Inherits System.Windows.Forms.UserControl

    Private Sub clsLayouts_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The timers must exist before Restart, which starts Timer1 in lite mode.
        Timer1 = New System.Windows.Forms.Timer
        Timer2 = New System.Windows.Forms.Timer
        ToolStrip1.Enabled = False
        dsDocumentsDataList = New DataSet("dsDocumentsData")
        dsDocumentsList = New DataSet("dsDocuments")

        hp.SetHelpNavigator(Me, HelpNavigator.KeywordIndex)
        hp.SetHelpKeyword(Me, "Layoutmanager")
        Dim currentVersion As String = basInit.GetId
        ' Takes three characters from index 3 of the id, so GetId must return at least six
        ' characters or Substring throws. Non-numeric text leaves intID at 0, which selects lite
        ' mode.
        Dim numID As String = currentVersion.Substring(3, 3)
        Dim intID As Integer = 0
        If IsNumeric(numID) Then
            intID = Convert.ToInt32(numID)
        End If
        If intID < 80 Then
            LiteMode = True
        Else
            ' At 80 or above, lite mode is still chosen when this registry value reads true in any
            ' letter case.
            Dim SmallMode As String = basRegistry.read_value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\MBA-Tools\clsLayouts\SmallMode")
            If SmallMode.ToLower = "true" Then
                LiteMode = True
            End If
        End If
        Restart()
    End Sub

    Private Sub Restart()
        Try
            MyDwg = ""

            If LiteMode Then
                ToolStripButtonSettings.BackColor = Color.Orange
                GetDbToolsXml("")
                Timer1.Interval = 3000
                Timer1.Start()
            Else
                If Not GetDbTools() Then
                    ' A Yes answer saves lite mode to the registry, so later loads start in it. A
                    ' No answer loads nothing.
                    If MsgBox(txDbError & vbCr & txLightMode & vbCr & vbCr & txInfoSmallmode, MsgBoxStyle.SystemModal + MsgBoxStyle.YesNo, txTitle) = MsgBoxResult.Yes Then
                        LiteMode = True
                        basRegistry.set_Key_Value(basRegistry.RegistryRoot.CurrentUser, "Software\CALDATEC\MBA-Tools\clsLayouts\SmallMode", "True")
                        ToolStripButtonSettings.BackColor = Color.Orange
                        GetDbToolsXml("")
                        Timer1.Interval = 3000
                        Timer1.Start()
                    End If
                Else
                    ToolStripButtonSettings.BackColor = Color.FromKnownColor(KnownColor.Control)
                    ReloadDb(False)
                End If
            End If

        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            ' Only ZwCAD runtime exceptions reach this message. Other exception types propagate.
            MsgBox(Err.Description, MsgBoxStyle.SystemModal, txTitle)
        End Try
    End Sub

    Private Sub LoadPKTemplate()
        Dim PKTemplate As String = AppPath & "\PK_CaldatecStandard.xml"
        Dim bas As New basLayouts
        ' basLayouts receives the control's document data sets plus the clsDbTools file, folder
        ' and plugin data sets before importing.
        bas.dsDocuments = dsDocumentsList
        bas.dsDocumentsData = dsDocumentsDataList
        bas.dsFiles = clsDbTools.dsFiles
        bas.dsFolderData = clsDbTools.dsFoldersData
        bas.dsFolders = clsDbTools.dsFolders
        bas.dsOptions = clsDbTools.dsPluginData
        bas.ImportPk(PKTemplate)
    End Sub
End Class
