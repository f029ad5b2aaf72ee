' The designer half of a Windows Forms user control: it declares the child controls that make up
' the control's interface and the disposal routine that frees the designer's component container,
' alongside the fields the rest of the class shares. The Imports give the Teigha namespaces short
' aliases such as BrxDb and BrxGe, so code in any part of this partial class can refer to them by
' those prefixes. Every control field is Friend WithEvents, so handlers declared with Handles
' clauses are attached whenever a field is assigned. The other fields hold state that persists
' between calls: data sets, a two-dimensional string table, public profile values, preview
' bitmaps, tree and mouse state.
Imports System.ComponentModel

Imports BrxMgd = Teigha.Runtime
Imports BrxApp = Teigha.Trx
Imports BrxDb = Teigha.DatabaseServices
Imports BrxGe = Teigha.Geometry
Imports BrxGi = Teigha.GraphicsInterface
Imports BrxRx = Teigha.Runtime
Imports Teigha
Imports Teigha.Runtime



<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class clsProfileDesigner
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base UserControl is disposed even if disposing the component
        ' container throws.
        Try
            ' disposing is False when the call comes from the finalizer, and then managed objects
            ' must not be touched; components stays Nothing if nothing was ever added to the
            ' container, hence the null check.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base call must run last so the control's window handle and child controls are
            ' released after the contained components.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents means that assigning a new instance to any of these fields detaches
    ''' Handles-clause handlers from the old object and attaches them to the new one, and setting a
    ''' field to Nothing removes them.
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
    ''' <summary>
    ''' Being Friend rather than Private, these controls can be read and changed by other code in
    ''' the same assembly, not only by this class.
    ''' </summary>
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
    ''' The handler signature comes from the DwgChangedEventHandler delegate; RaiseEvent with no
    ''' subscribers does nothing, so code raising it needs no null check.
    ''' </summary>
    Public Event DwgChanged As DwgChangedEventHandler


    ''' <summary>
    ''' Class-level Dim fields are Private; these coordinates are 0 until assigned and keep their
    ''' last value between mouse events.
    ''' </summary>
    Dim MouseDownX As Integer
    Dim MouseDownY As Integer

    ''' <summary>
    ''' Each DataSet field starts as Nothing, so any code reading it must run after the code that
    ''' fills it.
    ''' </summary>
    Dim m_dts_ParamLanguage As DataSet
    Dim m_dts_SubCategory As DataSet
    Dim m_dts_Category As DataSet
    Dim m_dts_ParamStringTable As DataSet
    Dim m_dts_SupplierExclusion As DataSet
    Dim m_dts_DrawingList_TvTreeView As DataSet
    Dim m_dts_DrawingListDWGBMP As DataSet


    ''' <summary>
    ''' Declared with two dimensions but no bounds, so the array is Nothing until ReDim or an
    ''' assignment gives it a size.
    ''' </summary>
    Dim m_str_Parameters(,) As String

    ''' <summary>
    ''' These are public fields rather than properties, so any caller can write them directly and no
    ''' change notification is raised; the strings start as Nothing.
    ''' </summary>
    Public DwgName As String
    Public Profile As String
    Public CateName As String
    Public Param1 As String
    Public Param2 As String
    Public Param2T As String
    ''' <summary>
    ''' The Double fields start at 0.0, which cannot be told apart from a value of zero that was
    ''' deliberately assigned.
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


    ''' <summary>
    ''' These bitmaps sit outside the components container, so the Dispose routine above does not
    ''' release them; their lifetime rests with the code that assigns them.
    ''' </summary>
    Public m_bmp_Preview As Drawing.Bitmap
    Public m_bmp_Preview1 As Drawing.Bitmap

    ''' <summary>
    ''' Starts as Nothing and keeps its reference across events until it is reassigned.
    ''' </summary>
    Dim LastNode As TreeNode
    Dim RsXml As DataSet
    ''' <summary>
    ''' Both flags default to False until set.
    ''' </summary>
    Dim m_bln_DrawingFound As Boolean
    Dim m_bln_Collaps As Boolean

    ''' <summary>
    ''' A dynamic Double array that is Nothing until sized, so Length and indexing are only valid
    ''' after it has been assigned.
    ''' </summary>
    Dim GlbList() As Double

    ''' <summary>
    ''' Nothing until an instance is created and assigned to it.
    ''' </summary>
    Dim DWGBMP As deg2bmpClass





End Class
