' Registers the plugin with ZwCAD and, when loaded, sets German culture, runs translation setup,
' then starts a 500 ms polling timer. Each tick calls CallCmdFiles and keeps polling until it
' returns False, while a flag stops ticks from overlapping.
Imports System
Imports System.Diagnostics
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.ApplicationServices

Imports ZwSoft.ZwCAD.EditorInput
Imports Microsoft.VisualBasic

Imports ZwSoft.ZwCAD.GraphicsSystem
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Geometry
Imports System.EventArgs
Imports System.Windows.Forms
Imports System.Threading
Imports System.Reflection
Imports System.Environment

<Assembly: ExtensionApplication(GetType(CalneRex.TELVOVANPlugin))> 
<Assembly: CommandClass(GetType(CalneRex.MBACommands))>

Public Class TELVOVANPlugin
    Implements IExtensionApplication
    Public WithEvents Timer1 As System.Windows.Forms.Timer
    ''' <summary>
    ''' Set only during a tick, so a tick raised while CallCmdFiles is still working is skipped.
    ''' </summary>
    Dim TimerRunning As Boolean = False

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If TimerRunning = False Then
            Try
                TimerRunning = True

                ' Exceptions are caught and ignored, so a failing call leaves the timer running.
                If Not CallCmdFiles() Then Timer1.Stop()


            Catch ex As System.Exception

            Finally
                ' Cleared in Finally so a thrown exception cannot block all later ticks.
                TimerRunning = False
            End Try
        End If
    End Sub

    Public Sub Initialize() Implements ZwSoft.ZwCAD.Runtime.IExtensionApplication.Initialize
        System.Diagnostics.Debug.Print("Initialize TELVOVAN")
        ' The program reads and writes German dates (dd.MM.yyyy) and numbers, as on the machines it was made for.
        System.Globalization.CultureInfo.DefaultThreadCurrentCulture = New System.Globalization.CultureInfo("de-DE")
        ' The default culture only applies to threads created later, so the current thread is set
        ' explicitly.
        System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.DefaultThreadCurrentCulture


        Translate()

        Dim tsp As New ANT_Trans.transLang
        tsp.Init(Lang, Me, xmlpath)
        tsp.Dispose()

        Timer1 = New System.Windows.Forms.Timer
        Timer1.Interval = 500
        Timer1.Start()
        Start()


    End Sub

    Public Sub Terminate() Implements ZwSoft.ZwCAD.Runtime.IExtensionApplication.Terminate

    End Sub

End Class

