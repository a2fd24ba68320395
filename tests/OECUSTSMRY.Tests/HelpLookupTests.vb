''' <summary>
''' Checks the HelpShow lookups that run in the plain FindWind: the customer list and its narrowing,
''' Escape, branches by user type, and the control and sales-reference lists. The constructor loads
''' glaccts with customers the filters must drop: C3 is cancelled, C4 is in branch 2 and V1 has
''' another account type. Each test hands WithWindow an action that reads the grid through Listed
''' and then picks a row or presses a key, which closes the window and lets HelpShow return.
''' </summary>
Public Class HelpLookupTests

    Public Sub New()
        ' C2 has null iscancel and inactive and still lists, so a null counts as neither cancelled
        ' nor inactive.
        Fill("glaccts", "acctcode,acctdesc,accttype,brancode,ctrldetl,iscancel,inactive",
             {"C1", "Alpha Traders", "CUSTOMERS", 1, 2, 0, 0},
             {"C2", "Beta Stores", "CUSTOMERS", 1, 2, Nothing, Nothing},
             {"C3", "Gamma Cancelled", "CUSTOMERS", 1, 2, 1, 0},
             {"C4", "Delta Other Branch", "CUSTOMERS", 2, 2, 0, 0},
             {"V1", "Vega Supplies", "VENDORS", 1, 2, 0, 0})
    End Sub

    <Fact>
    Public Sub GenericLookupListsNarrowsAndReturnsThePick()
        Dim seen As String() = Nothing, narrowed As String() = Nothing
        Dim code = WithWindow(Of FindWind)(Sub(win)
                                               seen = Listed(win)
                                               ' Setting findtext fires its TextChanged handler,
                                               ' which re-queries with a like filter; lowercase
                                               ' beta still matching C2's description shows the
                                               ' match here ignores case.
                                               win.findtext.Text = "beta"
                                               narrowed = Listed(win)
                                               PickRow(win, 0)
                                           End Sub, Function() HelpShow("custcode", "", "", ""))
        Assert.Equal({"C1", "C2"}, seen)
        Assert.Equal({"C2"}, narrowed)
        Assert.Equal("C2", code)
    End Sub

    <Fact>
    Public Sub EscapeReturnsTheCurrentValueExceptForInvoicesThatClearIt()
        Dim escape As Action(Of FindWind) = Sub(win) Press(win, Keys.Escape)
        ' Escape returns the value passed in, C9, even though no such account exists; for
        ' SLS_SINVNO the result is empty instead.
        Assert.Equal("C9", WithWindow(escape, Function() HelpShow("ACCTCODE", "", "C9", "")))
        Assert.Equal("", WithWindow(escape, Function() HelpShow("SLS_SINVNO", "", "C9", "")))
    End Sub

    <Fact>
    Public Sub BranchLookupListsEveryBranchForUserTypesSAndAElseTheUsersOwn()
        ' Branch 3 is cancelled and does not list; user U1 is linked only to branch 2 through
        ' aduserbrans.
        Fill("adbranches", "brancode,brandesc,iscancel", {1, "Head Office", 0}, {2, "Karachi", 0}, {3, "Closed", 1})
        Fill("aduserbrans", "userid,brancode", {"U1", 2})
        sUserId = "U1"
        Dim lists As New List(Of String())
        Dim escape As Action(Of FindWind) = Sub(win)
                                                lists.Add(Listed(win))
                                                Press(win, Keys.Escape)
                                            End Sub
        ' Types S and A both see branches 1 and 2, while O sees only the branch its aduserbrans
        ' row grants.
        For Each usertype In {"S", "A", "O"}
            sUserType = usertype
            WithWindow(escape, Function() HelpShow("BRANCODE", "", "", ""))
        Next
        Assert.Equal({"1", "2"}, lists(0))
        Assert.Equal({"1", "2"}, lists(1))
        Assert.Equal({"2"}, lists(2))
    End Sub

    <Fact>
    Public Sub ControlsAndSalesReferencesListAndReturnTheirCodes()
        Fill("glcontrols", "ctrlcode,ctrldesc,iscancel,inactive", {"K1", "Receivables", 0, 0}, {"K2", "Payables", 0, 0})
        ' Only the SLS voucher has corrcode C1, so it alone lists for the C1 lookup below.
        Fill("glmast", "vochtype,vochno,vochdate,brancode,corrcode,iscancel",
             {"SLS", "0001", New Date(2026, 1, 5), 1, "C1", 0},
             {"CSL", "0002", New Date(2026, 1, 6), 1, "C2", 0})
        Fill("ictran", "vochtype,vochno,brancode,netamnt", {"SLS", "0001", 1, 100D}, {"SLS", "0001", 1, 50D})
        Dim controls As String() = Nothing, refs As String() = Nothing, amounts As String() = Nothing
        Dim ctrlcode = WithWindow(Of FindWind)(Sub(win)
                                                   controls = Listed(win)
                                                   PickRow(win, 0)
                                               End Sub, Function() HelpShow("CTRLCODE", "", "", ""))
        Dim refno = WithWindow(Of FindWind)(Sub(win)
                                                refs = Listed(win)
                                                amounts = Listed(win, 2)
                                                PickRow(win, 0)
                                            End Sub, Function() HelpShow("SALES_REFNO", "", "C1", ""))
        ' K2 comes first, in line with ordering by ctrldesc (Payables before Receivables).
        Assert.Equal({"K2", "K1"}, controls)
        Assert.Equal("K2", ctrlcode)
        ' The reference joins vochtype and vochno with a hyphen, and its amount sums the two
        ' ictran lines, 100 + 50 = 150.
        Assert.Equal({"SLS-0001"}, refs)
        Assert.Equal(150D, CDec(amounts(0)))
        Assert.Equal("SLS-0001", refno)
    End Sub

End Class
