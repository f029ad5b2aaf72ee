Namespace My

    Partial Friend Class MyApplication

        ''' <summary>The program parses and writes German dates (dd.MM.yyyy, dd,MM,yyyy), as the machines it was made for ran it.</summary>
        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Global.Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            Global.System.Threading.Thread.CurrentThread.CurrentCulture = New Global.System.Globalization.CultureInfo("de-DE")
        End Sub

    End Class

End Namespace
