''' <summary>
''' Checks the component's two entry paths. MainClass.callobject opens the lookup named by FPAR and
''' returns the picked code. ExecDLL loads another component's DLL from sComponentPath and calls it
''' by mode. The stub returns the RELDTTM tag that ExecDLL adds, or shows a form captioned by MDES.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub CallobjectOpensTheNamedLookupAndReturnsThePick()
        Fill("adsetup", "componentpath", {"/opt/components"})
        Fill("glaccts", "acctcode,acctdesc,accttype,brancode,ctrldetl", {"C1", "Alpha Traders", "CUSTOMERS", 1, 2}, {"C2", "Beta Stores", "CUSTOMERS", 1, 2})
        Dim tags = "<CTYPE>MYSQL</CTYPE><CSTR>" + ConnStr + "</CSTR><CID>ENA</CID><BID>1</BID><UID>U1</UID>" _
                 + "<FNAM>OESALES</FNAM><FPAR>CUSTCODE</FPAR><LINKDOC>C1</LINKDOC><YTAG></YTAG>"
        Dim lists As String() = Nothing
        Dim code = WithWindow(Of FindWind)(Sub(win)
                                               lists = Listed(win)
                                               PickRow(win, 1)
                                           End Sub, Function() New MainClass().callobject(tags))
        Assert.Equal({"C1", "C2"}, lists)
        Assert.Equal("C2", code)
        Dim noWindow As Action(Of Form) = Sub(win) Throw New InvalidOperationException("a window opened")
        ' With an unknown FPAR no window opens, and callobject returns the LINKDOC value C1
        ' unchanged.
        Assert.Equal("C1", WithWindow(noWindow, Function() New MainClass().callobject(tags.Replace("CUSTCODE", "NOSUCHFIELD"))))
    End Sub

    <Fact>
    Public Sub ExecDLLRunsAComponentFromTheComponentFolder()
        sComponentPath = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c)
        ' The expected RELDTTM is the DLL file's last write time in yyyyMMddHHmm, which the stub
        ' echoes back.
        Dim stamp = Format(IO.File.GetLastWriteTime(IO.Path.Combine(sComponentPath, "OESTUBCOMP.dll")), "yyyyMMddHHmm")
        Assert.Equal(stamp, ExecDLL("OESTUBCOMP", "<MDES>Stub</MDES>", "OBJECT"))

        Assert.Equal("", ExecDLL("OESTUBCOMP", "<MDES>Stub Form</MDES>", "FORM"))
        Dim shown = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.Text = "Stub Form")
        Assert.True(shown.Visible)
        shown.Close()

        ' A missing DLL returns an empty string and opens no form.
        Assert.Equal("", ExecDLL("NOSUCHCOMP", "<MDES>No Such</MDES>", "FORM"))
        Assert.Empty(Application.OpenForms)
    End Sub

End Class
