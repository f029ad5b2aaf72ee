' Declares the fields of a partial UserControl: its designer-created child controls, a public
' DwgChanged event, a CADEvents source received through WithEvents, and private DataSets, arrays
' and flags, along with public profile and parameter values that outside code can read and write.
' The only method here is Dispose, which releases the designer component container and then the
' base control. Nothing in this part assigns the fields, so each starts at its type's default
' value.
Imports System.Runtime.InteropServices
Imports TELVOVAN_Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class clsProfileDesigner
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure MyBase.Dispose still runs if disposing the container throws, so
        ' the control's window handle is released either way.
        Try
            ' When disposing is False the call comes from the finalizer, where other managed
            ' objects must not be touched. The container is also Nothing when no non-visual
            ' components were ever added to it.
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
    ''' WithEvents fields rebind any Handles clauses whenever the field is reassigned: handlers
    ''' detach from the old object and attach to the new one.
    ''' </summary>
    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents ToolStripContainer1 As ToolStripContainer
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents SplitContainer2 As SplitContainer
    Friend WithEvents Panel6 As Panel
    Friend WithEvents Label1 As Label
    Friend WithEvents Button3 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents Button4 As Button
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents ToolStripButton1 As ToolStripButton
    Friend WithEvents ToolStripButton2 As ToolStripButton
    Friend WithEvents ToolStripButton3 As ToolStripButton
    Friend WithEvents ToolStripButton4 As ToolStripButton
    Friend WithEvents ToolStripButton5 As ToolStripButton
    Friend WithEvents ToolStripButton6 As ToolStripButton
    Friend WithEvents ToolStripButton7 As ToolStripButton
    Friend WithEvents ToolStripButton8 As ToolStripButton
    Friend WithEvents ToolStripButton9 As ToolStripButton
    Friend WithEvents ToolStripButton10 As ToolStripButton
    Friend WithEvents ToolStrip2 As ToolStrip
    Friend WithEvents ToolStripButton11 As ToolStripButton
    Friend WithEvents ToolStripButton12 As ToolStripButton
    Friend WithEvents ToolStripButton13 As ToolStripButton
    Friend WithEvents ToolStripButton14 As ToolStripButton
    Friend WithEvents ToolStripButton15 As ToolStripButton
    Friend WithEvents ToolStripButton16 As ToolStripButton
    Friend WithEvents ToolStripButton17 As ToolStripButton
    Friend WithEvents ToolStripButton18 As ToolStripButton
    Friend WithEvents ToolStripButton19 As ToolStripButton
    Friend WithEvents ToolStripButton20 As ToolStripButton
    Friend WithEvents ToolStrip3 As ToolStrip
    Friend WithEvents ToolStripButton21 As ToolStripButton
    Friend WithEvents ToolStripButton22 As ToolStripButton
    Friend WithEvents ToolStripButton23 As ToolStripButton
    Friend WithEvents ToolStripButton24 As ToolStripButton
    Friend WithEvents TreeViewProfile As TreeView
    Friend WithEvents ListViewParameters As ListView
    Friend WithEvents picDWG As PictureBox
    Friend WithEvents Panel5 As Panel
    Friend WithEvents CheckBox3 As CheckBox
    Friend WithEvents CheckBox2 As CheckBox
    Friend WithEvents CheckBox1 As CheckBox
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents lblTitle As ToolStripStatusLabel
    ''' <summary>
    ''' This label is separate from lblTitle and differs from it by only one letter, so check which
    ''' of the two a change is meant to update.
    ''' </summary>
    Friend WithEvents lblTitel As ToolStripStatusLabel
    Friend WithEvents lblSubCategoryID As ToolStripStatusLabel
    Friend WithEvents lblDrawingName As ToolStripStatusLabel
    Friend WithEvents ImageListIcons As ImageList
    Friend WithEvents ToolStripButton25 As ToolStripButton
    Friend WithEvents ToolStripButton26 As ToolStripButton
    Friend WithEvents ToolStripButton27 As ToolStripButton
    Friend WithEvents ToolStripButton28 As ToolStripButton
    Friend WithEvents ToolStripButton29 As ToolStripButton
    Friend WithEvents ToolStripButton30 As ToolStripButton
    Friend WithEvents ToolStripButton31 As ToolStripButton
    Friend WithEvents ToolStripButton32 As ToolStripButton
    Friend WithEvents ToolStripButton33 As ToolStripButton
    Friend WithEvents ToolStripButton34 As ToolStripButton
    Friend WithEvents ToolStripButton35 As ToolStripButton
    Friend WithEvents ToolStripButton36 As ToolStripButton
    Friend WithEvents ToolStripButton37 As ToolStripButton
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents SplitContainerTreeView As SplitContainer
    Friend WithEvents TreeViewFunctions As TreeView
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents TabPage4 As TabPage
    Friend WithEvents CheckBox90 As CheckBox
    Friend WithEvents ButtonDraw As Button
    Friend WithEvents CheckBoxDyn As CheckBox
    Friend WithEvents TextBoxDist1 As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents GroupBoxSettings As GroupBox
    Friend WithEvents Label3 As Label
    Friend WithEvents TextBoxDim As TextBox
    Friend WithEvents LabelSelect As Label
    Friend WithEvents btnGetPoint2 As Button
    Friend WithEvents ImageListTreeview As ImageList
    Friend WithEvents ButtonExpand As Button
    Friend WithEvents ToolStripDropDownButton1 As ToolStripDropDownButton
    Friend WithEvents SplitContainerTv2 As SplitContainer
    Friend WithEvents VorschauAnzeigenToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents FavoritenAnzeigenToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DetailbereichAnzeigenToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents WerkzeugkästenAnzeigenToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ListViewFavorites As ListView
    Friend WithEvents ColumnHeader3 As ColumnHeader
    Friend WithEvents ColumnHeader4 As ColumnHeader
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents ZuFavoritenHinzufügenToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ContextMenuStrip2 As ContextMenuStrip
    Friend WithEvents BearbeitenToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LöschenToolStripMenuItem As ToolStripMenuItem

    ''' <summary>
    ''' The event can only be raised from inside this class with RaiseEvent. Subscribers receive the
    ''' arguments defined by DwgChangedEventHandler.
    ''' </summary>
    Public Event DwgChanged As DwgChangedEventHandler

    ''' <summary>
    ''' Events from cev reach this control only after a CADEvents instance is stored in the field.
    ''' While the field is Nothing, no Handles cev handler fires.
    ''' </summary>
    Friend WithEvents cev As CADEvents

    ''' <summary>
    ''' These coordinates start at zero and keep their values between calls until overwritten.
    ''' </summary>
    Private MouseDownX As Integer
    Private MouseDownY As Integer

    ''' <summary>
    ''' Each DataSet is Nothing until it is assigned, so reading its Tables before that throws
    ''' NullReferenceException.
    ''' </summary>
    Private m_dts_ParamLanguage As DataSet
    Private m_dts_SubCategory As DataSet
    Private m_dts_Category As DataSet
    Private m_dts_ParamStringTable As DataSet
    Private m_dts_SupplierExclusion As DataSet
    Private m_dts_DrawingList_TvTreeView As DataSet
    Private m_dts_DrawingListDWGBMP As DataSet

    ''' <summary>
    ''' A two-dimensional array that stays Nothing until ReDim or assignment. Loops over it should
    ''' take their bounds from GetUpperBound(0) and GetUpperBound(1).
    ''' </summary>
    Private m_str_Parameters(,) As String

    ''' <summary>
    ''' These are public fields, not properties, so a write from outside runs no code in the control
    ''' and raises no event such as DwgChanged.
    ''' </summary>
    Public DwgName As String

    Public Profile As String
    Public CateName As String

    Public Param1 As String
    Public Param2 As String
    Public Param2T As String

    ''' <summary>
    ''' Doubles start at 0 and the String parameters start as Nothing. A value of 0 cannot be told
    ''' apart from one that was never set.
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
    ''' Each Bitmap holds a GDI handle that is freed through its own Dispose.
    ''' </summary>
    Public m_bmp_Preview As Bitmap
    Public m_bmp_Preview1 As Bitmap

    ''' <summary>
    ''' The field holds a reference to a node and is Nothing until assigned. The node may belong to
    ''' either tree view.
    ''' </summary>
    Private LastNode As TreeNode

    Private RsXml As DataSet
    ''' <summary>
    ''' Both flags start as False.
    ''' </summary>
    Private m_bln_DrawingFound As Boolean
    Private m_bln_Collaps As Boolean

    ''' <summary>
    ''' A dynamic array that is Nothing until ReDim. Calling UBound on it before then throws.
    ''' </summary>
    Private GlbList() As Double

    ''' <summary>
    ''' Holds an instance of deg2bmpClass and is Nothing until assigned.
    ''' </summary>
    Private DWGBMP As deg2bmpClass

    'variable declaration for technical parameters

    'variable declaration for control names

End Class
