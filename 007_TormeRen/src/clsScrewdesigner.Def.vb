' Three record structures hold text and number fields for parts, and the control attaches to a
' running Bricscad application. AutoCADini connects it to that application's active document,
' CheckZeroPoint blocks input until a clamping range exists, and a drawing-change handler passes
' the change on as an event without arguments.
Imports System.Math
Partial Public Class clsScrewdesigner
    Inherits System.Windows.Forms.UserControl

    Structure Scdef
        Dim sName As String
        Dim sOberf As String
        Dim sMat As String
        Dim sTxt As String
        Dim sDIN As String
        Dim sBN As String
        Dim sD As String
        Dim sL As Double
        Dim sTab As String
        Dim SNR As Short
        <VBFixedArray(2)> Dim sP1() As Double
        <VBFixedArray(2)> Dim sP2() As Double
        Dim sü As Double

        ''' <summary>
        ''' Both arrays must be sized here, to indices 0 to 2, before any point is stored.
        ''' </summary>
        Sub Initialize()
            ReDim sP1(2)
            ReDim sP2(2)
        End Sub
    End Structure
    Structure NTdef
        Dim sName As String
        Dim sOberf As String
        Dim sMat As String
        Dim sTxt As String
        Dim sDIN As String
        Dim sBN As String
        Dim sD As String
        Dim sS As Double
        Dim sTab As String
        Dim SNR As Short
    End Structure
    Structure SHdef
        Dim sName As String
        Dim sOberf As String
        Dim sMat As String
        Dim sTxt As String
        Dim sDIN As String
        Dim sBN As String
        Dim sD As String
        Dim sS As Double
        Dim sTab As String
        Dim SNR As Short
    End Structure
    Public WithEvents AutoCAD As BricscadApp.AcadApplication
    Public Delegate Sub DwgChangedEventHandler()
    Private Sub AutoCADini()
        Try
            ' An empty path attaches only to an instance that is already running; if none is
            ' running, the error message is shown and ACDOC is not set.
            AutoCAD = GetObject(, "BricscadApp.AcadApplication")
            ACDOC = AutoCAD.ActiveDocument
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.SystemModal, txScrewdesigner)
        End Try

    End Sub
    Private Function CheckZeroPoint() As Boolean

        'kann nur nach Einstellen des Klemmbereichs eingegeben werden (Unbedingte Voraussetzung)
        If Abstand(P1, P2) < 0.2 Then
            ' Adding 1 to vbOKOnly gives OK and Cancel buttons; OK calls neudefN and returns
            ' False, while Cancel returns True.
            If MsgBox("Bitte zuerst Klemmbereich festlegen", vbOKOnly + vbSystemModal + 1, txScrewdesigner) = MsgBoxResult.Ok Then
                neudefN()
                Return False
            Else
                Return True
            End If
        Else
            Return False
        End If
    End Function
    Private Sub cev_DrawingChanged(sender As Object, e As Bricscad.ApplicationServices.DocumentCollectionEventArgs)
        RaiseEvent DwgChanged()
    End Sub
End Class
