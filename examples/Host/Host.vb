' The host's part for this component, and no more: it calls MainClass.callobject with the
' parameter string given on the command line and prints what comes back.
Module Host

    <STAThread>
    Sub Main(ByVal args As String())
        Console.WriteLine(New OECUSTSMRY.MainClass().callobject(args(0)))
    End Sub

End Module
