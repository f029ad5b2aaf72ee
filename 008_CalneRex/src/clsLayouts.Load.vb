' Prepares the layout control when it loads and chooses between a full database mode and a lite
' mode before starting work. The load handler creates the timers and empty datasets, disables the
' toolbar and sets help. It decides lite mode from a version string and a registry flag, then
' calls Restart. Restart either loads XML settings and starts Timer1, or connects the database
' tools and reloads. LoadPKTemplate hands the shared datasets to a basLayouts instance and imports
' a template file into them.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports Microsoft.Win32
Imports GrxCAD.DatabaseServices
Imports GrxCAD.Runtime
Imports GrxCAD.ApplicationServices
Imports GrxCAD.EditorInput
Imports GrxCAD.Geometry
Imports GrxCAD.Colors
Imports GrxCAD.GraphicsInterface
Imports AcadApp = GrxCAD.ApplicationServices.Application
Imports AcBlock = GrxCAD.DatabaseServices.BlockTableRecord
Imports AcBlockTable = GrxCAD.DatabaseServices.BlockTable
Partial Public Class clsLayouts
    Inherits System.Windows.Forms.UserControl

#Region "Init"
    Public WithEvents cev As CADEvents
    Private WithEvents Timer1 As Windows.Forms.Timer
    Private WithEvents Timer2 As Windows.Forms.Timer

    Private Sub clsLayouts_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Timer1 = New Timer
        Timer2 = New Timer
        ToolStrip1.Enabled = False
        dsDocumentsDataList = New System.Data.DataSet("dsDocumentsData")
        dsDocumentsList = New System.Data.DataSet("dsDocuments")
        hp.SetHelpNavigator(Me, Windows.Forms.HelpNavigator.KeywordIndex)
        hp.SetHelpKeyword(Me, "Layoutmanager")
        Dim sVersion As String = GetId()
        ' Reads characters 4 to 6 of the id, so "xxx079..." yields "079", which becomes 79 and
        ' selects lite mode.
        Dim sVerNum As String = sVersion.Substring(3, 3)
        Dim iVerNum As Integer = 0
        If IsNumeric(sVerNum) Then

            iVerNum = Convert.ToInt32(sVerNum)
        End If
        ' A non-numeric slice leaves iVerNum at 0, which also forces lite mode.
        If iVerNum < 80 Then
            LiteMode = True
        Else
            Dim sSmallmode As String = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\MBA-Tools\clsLayouts\SmallMode")

            ' The registry flag is compared case-insensitively, so "True" and "TRUE" both enable
            ' lite mode.
            If sSmallmode.ToLower = "true" Then
                LiteMode = True
            End If
        End If
        Restart()

    End Sub

#End Region

#Region "Reload and restart"
    Private Sub Restart()
        Try
            MyDwg = ""
            If LiteMode = True Then
                ToolStripButtonSettings.BackColor = System.Drawing.Color.Orange
                Dim dbPath As String = ""
                GetDbToolsXml(dbPath)
                Timer1.Interval = 3000
                Timer1.Start()

            Else
                If GetDbTools() = False Then
                    ' 4096 Or 4 asks a system-modal Yes/No question; choosing No leaves the
                    ' control with no database and no timer running.
                    If MsgBox(txDbError & vbCr & txLightMode & vbCr & vbCr & txInfoSmallmode, 4096 Or 4, txTitle) = MsgBoxResult.Yes Then
                        LiteMode = True
                        ' Persisting the choice lets the next load enter lite mode through the
                        ' registry check without asking again.
                        set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\MBA-Tools\clsLayouts\SmallMode", "True")
                        ToolStripButtonSettings.BackColor = System.Drawing.Color.Orange
                        Dim dbPath As String = ""
                        GetDbToolsXml(dbPath)
                        Timer1.Interval = 3000
                        Timer1.Start()
                    End If
                Else

                    ToolStripButtonSettings.BackColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Control)
                    ReloadDb(False)
                End If
            End If
        Catch ex As GrxCAD.Runtime.Exception
            MsgBox(Err.Description, vbSystemModal, txTitle)
            Return
        End Try

        Return


    End Sub
    Private Sub LoadPKTemplate()
        Dim strFile As String = basInit.AppPath & "\PK_CaldatecStandard.xml"

        Dim layout As New basLayouts

        ' The importer works on this control's document datasets and the clsDbTools datasets, so
        ' these assignments must come before ImportPk.
        layout.dsDocuments = dsDocumentsList

        layout.dsDocumentsData = dsDocumentsDataList
        layout.dsFiles = clsDbTools.dsFiles
        layout.dsFolderData = clsDbTools.dsFoldersData
        layout.dsFolders = clsDbTools.dsFolders
        layout.dsOptions = clsDbTools.dsPluginData

        layout.ImportPk(strFile)

    End Sub


#End Region
End Class
