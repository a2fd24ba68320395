''' <summary>
''' Checks that Para2Var and InitSetup build the session. Para2Var reads the tags and decrypts
''' PASSWORD with the scheme that Encrypt mirrors. InitSetup then loads the company, user, branch
''' count and component path from the database. The last step removes the adsetup row to check that
''' InitStup falls back to a components folder under sStartupPath.
''' </summary>
Public Class SessionTests

    ' The host's side of <PASSWORD>: TripleDES (ECB, PKCS7) under the MD5 hash of the key text.
    Private Function Encrypt(ByVal text As String) As String
        Using des As New TripleDESCryptoServiceProvider, md5 As New MD5CryptoServiceProvider
            des.Key = md5.ComputeHash(System.Text.Encoding.UTF8.GetBytes("OECUSTSMRY"))
            des.Mode = CipherMode.ECB
            des.Padding = PaddingMode.PKCS7
            Dim bytes = System.Text.Encoding.UTF8.GetBytes(text)
            Return Convert.ToBase64String(des.CreateEncryptor().TransformFinalBlock(bytes, 0, bytes.Length))
        End Using
    End Function

    <Fact>
    Public Sub TagsAndTheCompanyDatabaseSetUpTheSession()
        ' The test expects the padding around the company name to be trimmed and the CID value ENA
        ' to match compcode, while sCompId is read from compid.
        Fill("adcompany", "compid,compcode,compname", {"7", "ENA", "  Ena Traders  "})
        Fill("adbranches", "brancode,brandesc,iscancel", {1, "Head Office", 0}, {2, "Karachi", 0})
        Fill("adusers", "userid,userpwd,username,usertype", {"U1", "stored", "Umar", "A"})
        Fill("adsetup", "componentpath", {"/opt/components"})
        Para2Var("<CTYPE>MYSQL</CTYPE><CSTR>" + ConnStr + "</CSTR><CID>ENA</CID><BID>2</BID><UID>U1</UID>" _
                 + "<PASSWORD>" + Encrypt("secret") + "</PASSWORD><YTAG></YTAG>")
        Assert.Equal("secret", sUserpwd)
        ' An empty YTAG leaves sYearId empty.
        Assert.Equal("", sYearId)
        InitSetup()
        Assert.Equal({"7", "Ena Traders", "Umar", "A", "/opt/components"}, {sCompId, sCompName, sUserName, sUserType, sComponentPath})
        Assert.Equal(2, snoofbranches)
        Assert.True(IO.Directory.Exists(IO.Path.Combine(sStartupPath, "parameters")))
        ' sDtFmtSaveTm writes year/month/day with the time in 24-hour hours and minutes.
        Assert.Equal("2026/12/15 14:30", Format(New Date(2026, 12, 15, 14, 30, 0), sDtFmtSaveTm))
        Assert.Equal("", sSuperUserpwd)
        ' InitBranch takes the description of the BID branch, 2.
        InitBranch()
        Assert.Equal("Karachi", sBranDesc)

        Fill("adsetup", "componentpath")
        sComponentPath = ""
        InitStup()
        Assert.Equal(sStartupPath + "\components", sComponentPath)
    End Sub

End Class
