' Entry point: on a single-threaded apartment thread, creates a Mibebex2 and starts it.
Imports System.Reflection

Module MibeBex


#Region " Aplication"
    <STAThread()> _
    Sub Main()

        Dim mibebex As New Mibebex2
        mibebex.Start()

    End Sub
#End Region

End Module
