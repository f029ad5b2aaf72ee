' Declares the state of a layer panel user control hosted in GrxCAD: event-raising fields for a
' combo box, three timers and a CAD event source, flags and counters for loading and refreshing,
' and public German label strings. The constructor builds the designer components first, then
' creates the timers and the remove list, and registers a help keyword for the control.
Imports System.Math
Imports System.Collections

Imports GrxCAD.ApplicationServices

Imports GrxCAD.DatabaseServices
Imports GrxCAD.EditorInput
Imports GrxCAD.Geometry

Imports GrxCAD.Runtime

Imports Gssoft.Gscad.Colors


Partial Public Class clsLayers
    Inherits System.Windows.Forms.UserControl

#Region "Events"
    ''' <summary>
    ''' Declared WithEvents, so any handler written with a Handles clause on this field is connected
    ''' whenever an instance is assigned to it.
    ''' </summary>
    Private WithEvents MyCombo As ComboIcon

    Private WithEvents Timer2 As Timer


    Private WithEvents Timer3 As Timer
    Private WithEvents Timer4 As Timer

#End Region

#Region "Layers"
    Dim RestoreMe As Boolean = False

#Region "ImageList"

#End Region

#End Region

#Region "Global Variables"


    ''' <summary>
    ''' Starts as layer "0", the one layer every drawing contains.
    ''' </summary>
    Dim Clayer As String = "0"
    Dim Greyone As Integer = 0
    Public WithEvents cev As CADEvents

    Dim CurrentMatSwitch As String = "MATOFF"
    Dim CurrentLTSwitch As String = "LTOFF"
    Dim CDrawing As String = ""
    ''' <summary>
    ''' Several entries are held in one string, separated by semicolons; the default holds three
    ''' entries.
    ''' </summary>
    Dim Filterlist As String = "DIM_;TELVOVAN_;_DOTS"

    Dim Firstloading As Boolean = True
    Dim PickFirstSelected As Boolean = False
    Dim Timer1Running As Boolean = False
    Dim RestrainAutoRefresh As Boolean = False
    Dim ObjChgCounter As Integer = 0

    ''' <summary>
    ''' These are public fields, so other code can overwrite each text at run time.
    ''' </summary>
    Public txModulName As String = "ANTLOG - Layers"
    Public txShowAll As String = "Alle anzeigen"
    Public txNoPsLayer As String = "Keine 0-Layer anzeigen"
    Public txNoXref As String = "Keine Xref-Layer"
    Public txSteel As String = "Stahl"
    Public txCn As String = "CN-Stahl"
    Public txAlu As String = "Aluminium"
    Public txGm As String = "Buntmetall"
    Public txPl As String = "Kunststoff"
    Public txWo As String = "Holz"
    Public txGl As String = "Glas"
    Public txWall As String = "Wand"
    Public txVis As String = "Ansichten"

    Public txCont As String = "Ausgezogen"
    Public txEdge As String = "Ansichtskante"
    Public txHidd As String = "Verdeckt"
    Public txCent As String = "Strichpunkt"

    Public txText As String = "Text"
    Public txHatch As String = "Schraffur"

    Public txFilter As String = "Filterliste: Layer, welche einen Filter im Namen beinhalten, werden nicht angezeigt. Mit Semikolon ; trennen. Ausschalten mit ;"

#End Region

#Region "Init Form"
    Public Sub New()

        InitializeComponent()

        ' Assigning the WithEvents timers here attaches their Handles-clause handlers; until this
        ' point the fields are Nothing.
        Timer2 = New Timer
        Timer3 = New Timer
        Timer4 = New Timer

        ' Each control instance starts with its own empty list.
        RemoveList = New ArrayList

        Common.hp.SetHelpNavigator(Me, HelpNavigator.KeywordIndex)
        Common.hp.SetHelpKeyword(Me, "Layer")

        Try

        Catch ex As GrxCAD.Runtime.Exception
            Return
        End Try



    End Sub
#End Region


#Region "My own Combobox"

#End Region

End Class
