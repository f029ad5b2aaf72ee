Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' The program parses and writes German dates (dd.MM.yyyy, dd,MM,yyyy), as the machines it was made for ran it.
        ''' Its forms call the licence web service synchronously; Mono's web-service client at times completes the answer
        ''' through the synchronization context of the forms' thread, which that call blocks, so the call would wait out its
        ''' timeout: the forms' thread gets none.
        ''' </summary>
        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Global.Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            Global.System.Threading.Thread.CurrentThread.CurrentCulture = New Global.System.Globalization.CultureInfo("de-DE")
            Global.System.Windows.Forms.WindowsFormsSynchronizationContext.AutoInstall = False
        End Sub

    End Class

End Namespace
