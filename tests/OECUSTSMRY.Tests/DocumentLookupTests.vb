''' <summary>
''' Checks the document lookups that HelpShow opens for voucher numbers, item codes and estimates.
''' The constructor loads glmast with rows that each filter must drop (another branch, a cancelled
''' voucher) and ictran lines that give a summed amount. Each test drives the window through
''' WithWindow, reading what it lists before picking a row.
''' </summary>
Public Class DocumentLookupTests

    Public Sub New()
        ' J001 has a null iscancel and J002 zero, and both count as live; J004 with 1 is cancelled
        ' and J003 is in branch 2, so the JV list for branch 1 is J001, J002 in vochno order.
        Fill("glmast", "vochtype,vochno,vochdate,brancode,corrcode,remarks,iscancel",
             {"JV", "J002", New Date(2026, 2, 2), 1, Nothing, "second", 0},
             {"JV", "J001", New Date(2026, 2, 1), 1, Nothing, "first", Nothing},
             {"JV", "J003", New Date(2026, 2, 3), 2, Nothing, "other branch", 0},
             {"JV", "J004", New Date(2026, 2, 4), 1, Nothing, "cancelled", 1},
             {"SOR", "S001", New Date(2026, 3, 1), 1, "C1", "order", 0},
             {"EST", "E001", New Date(2026, 4, 1), 1, "C1", "estimate", 0})
        ' The two S001 lines of 40 and 60 give the summed amount FindIC lists for that order, 100.
        Fill("ictran", "vochtype,vochno,brancode,netamnt", {"SOR", "S001", 1, 40D}, {"SOR", "S001", 1, 60D})
        Fill("glaccts", "acctcode,acctdesc,brancode", {"C1", "Alpha Traders", 1})
    End Sub

    <Fact>
    Public Sub VoucherLookupOpensFindGLForLedgerTypesAndFindICForOthers()
        ' pickFirst records the window's class and first column, reads the customer column (index
        ' 3) when the window is a FindIC, then picks the top row.
        Dim kinds As New List(Of Type), lists As New List(Of String()), customer As String() = Nothing
        Dim pickFirst As Action(Of FindWind) = Sub(win)
                                                   kinds.Add(win.GetType())
                                                   lists.Add(Listed(win))
                                                   If TypeOf win Is FindIC Then customer = Listed(win, 3)
                                                   PickRow(win, 0)
                                               End Sub
        Assert.Equal("J001", WithWindow(pickFirst, Function() HelpShow("VOCHNO", "", "JV", "")))
        Assert.Equal("S001", WithWindow(pickFirst, Function() HelpShow("VOCHNO", "", "SOR", "")))
        ' JV opens the ledger finder, SOR the inventory one that joins ictran and glaccts.
        Assert.Equal({GetType(FindGL), GetType(FindIC)}, kinds)
        Assert.Equal({"J001", "J002"}, lists(0))
        Assert.Equal({"S001"}, lists(1))
        Assert.Equal({"Alpha Traders"}, customer)
    End Sub

    <Fact>
    Public Sub ItemLookupStartsFromTheCurrentValueAndReturnsThePick()
        Fill("icitems", "itemcode,itemdesc,brancode,iscancel",
             {"IT01", "Bolt", 1, 0}, {"IT02", "Nut", 1, 0}, {"IT03", "Washer", 2, 0}, {"IT04", "Bolt cancelled", 1, 1})
        Dim first As String() = Nothing, widened As String() = Nothing
        ' The window opens narrowed by the current value IT02; clearing finditemcode re-queries
        ' through its TextChanged handler, widening to branch 1's live items in itemdesc order.
        Dim code = WithWindow(Of FindItems)(Sub(win)
                                                first = Listed(win)
                                                win.finditemcode.Text = ""
                                                widened = Listed(win)
                                                PickRow(win, 0)
                                            End Sub, Function() HelpShow("ITEMCODE", "", "IT02", ""))
        Assert.Equal({"IT02"}, first)
        Assert.Equal({"IT01", "IT02"}, widened)
        Assert.Equal("IT01", code)
    End Sub

    <Fact>
    Public Sub EstimateLookupReturnsThePick()
        ' SQUOTENO opens FindEstimates, which lists through FindIC's query; E001 is the only EST
        ' row loaded.
        Dim code = WithWindow(Of FindEstimates)(Sub(win) PickRow(win, 0), Function() HelpShow("SQUOTENO", "", "EST", ""))
        Assert.Equal("E001", code)
    End Sub

End Class
