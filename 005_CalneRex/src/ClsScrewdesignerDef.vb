Partial Public Class clsScrewdesigner
    Inherits UserControl

#Region "Events"          'Tritt auf, wenn eine Zeichung geöffnet, Neu angelegt oder geschlossen wird

    'cev.DrawingChanged
    Private Sub cev_DrawingChanged(sender As Object, e As ZwSoft.ZwCAD.ApplicationServices.DocumentCollectionEventArgs) _
    Handles cev.DrawingChanged

        ' Raised without arguments, so handlers cannot tell whether a drawing was opened, created
        ' or closed.
        RaiseEvent DwgChanged()

    End Sub

#End Region

#Region "Properties"

    Public Delegate Sub DwgChangedEventHandler()

    Private Sub AutoCADini()
        Try
            ' With the path argument omitted, GetObject attaches to an already running instance
            ' and does not start a new one.
            AutoCAD = GetObject(, "ZWCAD+.Application")
            Common.AcDoc = AutoCAD.ActiveDocument
        Catch ex As ZwSoft.ZwCAD.Runtime.Exception
            MsgBox(Err.Description, vbSystemModal, txScrewdesigner)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the user cancels the prompt. It returns False both when the range is
    ''' already set and after neudefN has redefined it.
    ''' </summary>
    Private Function CheckZeroPoint() As Boolean
        ' A gap below 0.2 between P1 and P2 counts as no clamping range set, so P1 and P2 must
        ' hold values before this call.
        If Abstand(P1, P2) < 0.2 Then
            If MsgBox("Bitte zuerst Klemmbereich festlegen", vbSystemModal Or vbOKCancel, txScrewdesigner) = MsgBoxResult.Ok Then
                neudefN()
                Return False
            Else
                Return True
            End If
        Else
            Return False
        End If
    End Function


    Structure Scdef ' Datenfelder 

        Dim sName As String ' Benutzerdefinierter Name
        Dim sOberf As String ' Schraubenoberfläche 
        Dim sMat As String ' Schraubenmaterial
        Dim sTxt As String ' Text (Benutzerdefiniert)
        Dim sDIN As String ' Nummer der DIN
        Dim sBN As String ' Bestellnummer

        Dim sD As String ' D in mm
        Dim sL As Double ' L in mm

        Dim sTab As String 'Neben/Kernlochtabelle ('N'/'K')
        Dim SNR As Short ' Schraubennummer

        'Verschraubung
        <VBFixedArray(2)> Dim sP1() As Double
        ''' <summary>
        ''' VBFixedArray(2) gives three elements, indices 0 to 2. The array itself stays Nothing
        ''' until it is allocated.
        ''' </summary>
        <VBFixedArray(2)> Dim sP2() As Double
        Dim sü As Double
    End Structure

    Structure SHdef
        Dim sName As String ' Benutzerdefinierter Name
        Dim sOberf As String  ' Schraubenoberfläche 
        Dim sMat As String  ' Schraubenmaterial
        Dim sTxt As String  ' Text (Benutzerdefiniert)
        Dim sDIN As String ' Nummer der DIN
        Dim sBN As String ' Bestellnummer
        Dim sD As String ' D in mm
        Dim sS As Double  ' Höhe des Unterkopf Slots in [mm]
        Dim sTab As String  'Neben/Kernlochtabelle ('N'/'K')
        Dim SNR As Short ' Schraubennummer
    End Structure

    Structure NTdef
        Dim sName As String ' Benutzerdefinierter Name
        Dim sOberf As String  ' Schraubenoberfläche 
        Dim sMat As String  ' Schraubenmaterial
        Dim sTxt As String  ' Text (Benutzerdefiniert)
        Dim sDIN As String ' Nummer der DIN
        Dim sBN As String ' Bestellnummer
        Dim sD As String ' D in mm
        Dim sS As Double  ' Höhe des Unterkopf Slots in [mm]
        Dim sTab As String  'Neben/Kernlochtabelle ('N'/'K')
        Dim SNR As Short ' Schraubennummer
    End Structure

#End Region

End Class
