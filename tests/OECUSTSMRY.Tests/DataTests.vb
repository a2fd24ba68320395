Public Class DataTests

    Private Function Values(ByVal dt As DataTable, ByVal col As String) As String()
        Return dt.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(col))).ToArray()
    End Function

    <Fact>
    Public Sub GetdataBindsValuesAsParametersAndReportsAFailedQuery()
        ' The description holds a quote and a backslash, both characters that string-built SQL
        ' must escape, so matching only Q1 shows the value went in bound; Q3 drops out through the
        ' brancode parameter.
        Fill("glaccts", "acctcode,acctdesc,brancode", {"Q1", "O'Neil\A", 1}, {"Q2", "Plain", 1}, {"Q3", "O'Neil\A", 2})
        Dim rows = getdata("MYSQL", ConnStr, "select acctcode from glaccts where acctdesc=@p0 and brancode=@p1", "O'Neil\A", 1)
        Assert.Equal({"Q1"}, Values(rows, "acctcode"))
        Assert.Equal("", sErrMessage)
        ' A bad column gives an empty table rather than an exception, with the database's message
        ' left in sErrMessage.
        Dim failed = getdata("MYSQL", ConnStr, "select nosuchcolumn from glaccts")
        Assert.Equal(0, failed.Rows.Count)
        Assert.Contains("nosuchcolumn", sErrMessage)
    End Sub

    <Fact>
    Public Sub ListsComeSortedAsTheirQueriesSay()
        Fill("glprojects", "projdesc", {"Zeta"}, {"Alpha"})
        Fill("icitems", "itemcode,itemdesc,brancode", {"I1", "Washer", 1}, {"I2", "Bolt", 1})
        Fill("icitemgroup", "itemgroup", {"Tools"}, {"Bolts"})
        Fill("icitemType", "itemtype", {"Stock"}, {"Service"})
        Fill("icitemctrl", "ctrldesc", {"Serial"}, {"Batch"})
        Fill("icitemcate", "catedesc", {"Wood"}, {"Metal"})
        Fill("icitembrands", "brandcode,branddesc", {"B1", "Zed"}, {"B2", "Acme"})
        Assert.Equal({"Alpha", "Zeta"}, Values(GetProjects(), "projdesc"))
        ' Items sort by itemdesc, so Bolt's I2 comes before Washer's I1.
        Assert.Equal({"I2", "I1"}, Values(GetItemCode(), "itemcode"))
        Assert.Equal({"Bolts", "Tools"}, Values(GetItemGroup(), "itemgroup"))
        Assert.Equal({"Service", "Stock"}, Values(GetItemType(), "itemtype"))
        Assert.Equal({"Batch", "Serial"}, Values(GetCtrlItems(), "ctrldesc"))
        Assert.Equal({"Metal", "Wood"}, Values(GetCategories(), "catedesc"))
        ' Brands sort by description, so Acme's B2 precedes Zed's B1.
        Assert.Equal({"B2", "B1"}, Values(GetBrands(), "brandcode"))
    End Sub

End Class
