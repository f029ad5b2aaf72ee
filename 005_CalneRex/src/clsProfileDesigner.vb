Option Explicit On

Imports Microsoft.Win32
Imports System.Runtime.InteropServices.Marshal
Imports System.Data.OleDb
Imports System.Windows
Imports TELVOVAN = TELVOVAN_Lib.My.Resources
Imports hbs = ZwSoft.ZwCAD.Runtime.Extensions
Imports hb = ZwSoft.ZwCAD.ApplicationServices.Application
Imports ch = ZwSoft.ZwCAD.DatabaseServices
Imports hcg = ZwSoft.ZwCAD.Geometry
Imports hed = ZwSoft.ZwCAD.EditorInput
Imports hcol = ZwSoft.ZwCAD.Colors

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class clsProfileDesigner
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base class is disposed, and its window handle released, even
        ' if disposing a component throws.
        Try
            ' disposing is False when called from the finalizer. Other managed objects may already
            ' be finalized then, so the component container is only disposed on an explicit
            ' Dispose call.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Designer fields are declared WithEvents so Handles clauses can bind to them. Assigning a new
    ''' instance to such a field moves those handlers to the new object, and assigning Nothing
    ''' detaches them.
    ''' </summary>
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ToolStripContainer1 As System.Windows.Forms.ToolStripContainer
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton5 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton6 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton7 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton8 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton9 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton10 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton11 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton12 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton13 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton14 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton15 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton16 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton17 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton18 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton19 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton20 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStrip3 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton21 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton22 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton23 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton24 As System.Windows.Forms.ToolStripButton
    Friend WithEvents TreeViewProfile As System.Windows.Forms.TreeView
    Friend WithEvents ListViewParameters As System.Windows.Forms.ListView
    Friend WithEvents picDWG As System.Windows.Forms.PictureBox
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents lblTitle As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblTitel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblSubCategoryID As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblDrawingName As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ImageListIcons As System.Windows.Forms.ImageList
    Friend WithEvents ToolStripButton25 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton26 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton27 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton28 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton29 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton30 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton31 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton32 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton33 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton34 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton35 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton36 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton37 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents SplitContainerTreeView As System.Windows.Forms.SplitContainer
    Friend WithEvents TreeViewFunctions As System.Windows.Forms.TreeView
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents CheckBox90 As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonDraw As System.Windows.Forms.Button
    Friend WithEvents CheckBoxDyn As System.Windows.Forms.CheckBox
    Friend WithEvents TextBoxDist1 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBoxSettings As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBoxDim As System.Windows.Forms.TextBox
    Friend WithEvents LabelSelect As System.Windows.Forms.Label
    Friend WithEvents btnGetPoint2 As System.Windows.Forms.Button
    Friend WithEvents ImageListTreeview As System.Windows.Forms.ImageList
    Friend WithEvents ButtonExpand As System.Windows.Forms.Button
    Friend WithEvents ToolStripDropDownButton1 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents SplitContainerTv2 As System.Windows.Forms.SplitContainer
    Friend WithEvents VorschauAnzeigenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FavoritenAnzeigenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DetailbereichAnzeigenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WerkzeugkästenAnzeigenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ListViewFavorites As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ZuFavoritenHinzufügenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents BearbeitenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LöschenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' RaiseEvent on this event does nothing when no handler is attached, so raising it needs no
    ''' null check.
    ''' </summary>
    Public Event DwgChanged As DwgChangedEventHandler

    '' Mouse Events
    Private MouseDownX As Integer
    Private MouseDownY As Integer
    '##############################################
    Private m_dts_ParamLanguage As DataSet
    Private m_dts_SubCategory As DataSet
    Private m_dts_Category As DataSet
    Private m_dts_ParamStringTable As DataSet
    Private m_dts_SupplierExclusion As DataSet
    Private m_dts_DrawingList_TvTreeView As DataSet
    Private m_dts_DrawingListDWGBMP As DataSet

    '###################GetParam###################
    Private m_str_Parameters(,) As String
    Public DwgName As String
    Public Profile As String
    Public CateName As String
    ''' <summary>
    ''' String parameters start as Nothing. VB treats Nothing as equal to "" in comparisons and
    ''' concatenation, but calling a member on it throws.
    ''' </summary>
    Public Param1 As String
    Public Param2 As String
    Public Param2T As String
    ''' <summary>
    ''' Double parameters start at 0, so an unset parameter cannot be told apart from one explicitly
    ''' set to 0.
    ''' </summary>
    Public Param4 As Double
    Public Param5 As Double
    Public Param6 As Double
    Public Param10 As Double
    Public Param11 As Double
    Public Param12 As Double
    Public Param13 As Double
    Public Param14 As Double
    Public Param15 As Double
    Public Param16 As Double
    Public Param17 As Double
    Public Param18 As Double
    Public Param21 As String
    Public Param22 As String

    Public m_bmp_Preview As System.Drawing.Bitmap
    Public m_bmp_Preview1 As System.Drawing.Bitmap    'Neue Version
    '##############################################
    ''' <summary>
    ''' LastNode is Nothing until a node has been recorded, so dereferencing it requires a Nothing
    ''' check.
    ''' </summary>
    Private LastNode As TreeNode
    Private RsXml As DataSet
    '####################################################
    'Für Pfad Suche

    Private m_bln_DrawingFound As Boolean
    Private m_bln_Collaps As Boolean

    Private Bound1 As Object
    ''' <summary>
    ''' Like ParamsNames, GlbList has no elements until it is sized, so indexing it earlier throws.
    ''' </summary>
    Private GlbList() As Double
    '
    Private DWGBMP As deg2bmpClass  '13.2.2013
    '#####################################################
    '###################Language Block#########################
    Private txMaterial As String
    Private txUnit As String
    Private txParam3 As String
    Private txWidth As String
    Private txHeight As String
    Private txWeight As String
    Private txParam7 As String
    Private txParam8 As String
    Private txParam9 As String
    Private txFlat As String
    Private txBridge As String
    Private txRad As String
    Private txSurface As String
    Private txW1 As String
    Private txW2 As String
    Private txW3 As String
    Private txFlatLeft As String
    Private txFlatRight As String
    Private txParam19 As String
    Private txParam20 As String
    Private txForm As String
    Private txDescr As String
    Private txProfiledesigner As String
    Private txSelectBlock As String
    Private txNoBlockSelected As String
    Private txBoreWelding As String
    Private txBore As String
    Private txBoreLong As String
    Private txThread As String
    Private txWelding As String
    Private txAllocate As String
    Private txRestLeft As String
    Private txRestRight As String
    Private txLeftRight As String
    Private txSelectPoint As String
    Private txNoBoundary As String
    Private txDetails As String
    Private txFavorites As String
    Private txXmlFail As String
    Private txAlready As String
    Private txDelete As String
    Private txEditName As String
End Class
