' Stand-in for another component of the suite: it follows the components' convention (DLL,
' root namespace and MainClass named alike) so that ExecDLL can launch it.
Public Class MainClass

    ' The <RELDTTM> value that ExecDLL added to strpass.
    Public Function callobject(ByVal strpass As String) As String
        Return TagValue(strpass, "RELDTTM")
    End Function

    ' A plain form captioned with the <MDES> tag.
    Public Function callform(ByVal strpass As String) As System.Windows.Forms.Form
        Return New System.Windows.Forms.Form With {.Text = TagValue(strpass, "MDES")}
    End Function

    Private Function TagValue(ByVal strpass As String, ByVal tag As String) As String
        Dim p_parts As String() = Split(strpass, "<" + tag + ">")
        If p_parts.Length < 2 Then Return ""
        Return Split(p_parts(1), "</" + tag + ">")(0)
    End Function

End Class
