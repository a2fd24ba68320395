''' <summary>
''' The component's start: the host creates this class and calls callobject with its tag string.
''' </summary>
Public Class MainClass

    Public Function callobject(ByVal strpass As String) As String
        Para2Var(strpass)
        InitSetup()
        Return HelpShow(sFormpara, sFormname, sLinkDoc, "")
    End Function

End Class
