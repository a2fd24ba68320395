''' <summary>
''' Maps a lookup key to a pick-list definition, shows a modal lookup dialog, and returns the chosen
''' value to the caller. HelpShow resets the shared public fields. A Select Case on the upper-cased
''' key then fills in the caption, the column layout and the SQL pieces, and joins the pieces into
''' sHelpRSet. Most keys set sHelpExst, so the generic FindWind dialog opens after the Select;
''' VOCHNO, ITEMCODE and SQUOTENO open their own dialogs instead. The result comes back through
''' sHelpSele and sHelpText, so a dialog must set them while it is open for a pick to reach the
''' caller.
''' </summary>
Module HelpModule
    ''' <summary>
    ''' HelpShow resets this to False on entry and reads it again only after the dialogs close. A
    ''' True value therefore means something set it while a dialog was showing, and only then does
    ''' HelpShow return sHelpText.
    ''' </summary>
    Public sHelpSele As Boolean
    ''' <summary>
    ''' Decides whether the generic FindWind dialog is opened after the Select Case. Keys that open
    ''' their own dialog set this False so that two dialogs are not shown one after the other.
    ''' </summary>
    Public sHelpExst As Boolean
    ''' <summary>
    ''' The value handed back by HelpShow when sHelpSele is True. It is cleared on entry so that
    ''' text from an earlier lookup cannot be returned.
    ''' </summary>
    Public sHelpText As String
    ''' <summary>
    ''' First holds the upper-cased key, and each recognised case then overwrites it with a caption
    ''' such as "Find : Branches". Unknown keys keep the key itself.
    ''' </summary>
    Public sHelpCapt As Object
    ''' <summary>
    ''' The complete SQL text for the pick list: select, where, optional group by, then order by. It
    ''' is reset to an empty string on entry, so keys that build no query leave it empty.
    ''' </summary>
    Public sHelpRSet As Object
    Public sshelptext As Object
    ''' <summary>
    ''' Comma-separated list of column widths with a trailing comma; every case here sets "20,60,"
    ''' for a two-column list.
    ''' </summary>
    Public sHelpColWidth As String
    ''' <summary>
    ''' Zero-based position of the column whose value is returned; every case uses column 0, the
    ''' code column.
    ''' </summary>
    Public sHelpCol As Integer
    ''' <summary>
    ''' Zero-based position of the description column; every case uses column 1.
    ''' </summary>
    Public sHelpDescCol As Integer
    ''' <summary>
    ''' The select/from part of the query. The document-search cases also put their joins here.
    ''' </summary>
    Public sHelpQuery As String
    ''' <summary>
    ''' The main where condition. It is cleared on entry, and every case that builds a query sets
    ''' it, so the "where" keyword always has a condition after it.
    ''' </summary>
    Public sHelpCond1 As String
    ''' <summary>
    ''' An extra where condition appended after sHelpCond1. No case here sets it to anything but "",
    ''' and CASHCODE, BANKCODE and PETTYCASH rely on the reset on entry for that.
    ''' </summary>
    Public sHelpCond2 As String
    ''' <summary>
    ''' GROUP BY clause placed between the where conditions and the order by. It is cleared on entry
    ''' so that plain lookups never inherit an earlier group by.
    ''' </summary>
    Public sHelpQuery2 As String
    Public sHelpOrder As String
    ''' <summary>
    ''' Copy of the caller's current value, kept where the dialogs can read it. VOCHNO and SQUOTENO
    ''' also put it into the dialog's vochtype box.
    ''' </summary>
    Public sHelpCurrValu As Object
    Public sHelpColName As String
    Public sHelpRetuCol As String

    ''' <summary>
    ''' Makes a value safe to place inside a single-quoted SQL literal by doubling each backslash
    ''' and each single quote. For example, O'Brien\ becomes O''Brien\\. Callers still supply the
    ''' surrounding quotes themselves.
    ''' </summary>
    Private Function SqlText(ByVal value As String) As String
        Return Replace(Replace(value, "\", "\\"), "'", "''")
    End Function

    ''' <summary>
    ''' Returns the selected code, or currValu when nothing is picked. memVar picks the list and is
    ''' case-insensitive. currValu is the value to fall back on, and some keys use it as a filter.
    ''' retuCol is stored for the dialog. oCol is the branch used to filter by branch and falls back
    ''' to sBranCode. Several document-search keys clear currValu, so cancelling those returns ""
    ''' rather than the value passed in.
    ''' </summary>
    Function HelpShow(ByVal memVar As String, ByVal progName As String, ByVal currValu As String, ByVal retuCol As String, Optional ByVal oCol As String = "") As String
        ' Upper-casing here lets callers pass "custcode" or "CustCode" and still match the
        ' upper-case Case labels.
        memVar = UCase$(memVar)
        progName = UCase$(progName)
        ' All per-call outputs and optional query parts are reset before the Select. Fields that a
        ' case does not set then cannot carry values over from the previous lookup.
        sHelpSele = False
        sHelpText = ""
        sHelpExst = False
        sHelpCapt = memVar
        sHelpRSet = ""
        sHelpCurrValu = currValu
        sHelpCol = 0
        sHelpRetuCol = retuCol
        sHelpCond1 = ""
        sHelpCond2 = ""
        sHelpQuery2 = ""

        ' A blank or all-space oCol is replaced by the current branch. The value is later passed
        ' through Val, so "12" gives brancode=12, "12A" gives 12, and non-numeric text such as
        ' "ABC" gives brancode=0.
        If Len(Trim(oCol)) <= 0 Then oCol = sBranCode
        Select Case memVar
            Case "COMPCODE"
                sHelpCapt = "Find : CRM Complaint Types"
                sHelpExst = True
                sHelpColWidth = "20,60,"
                sHelpCol = 0
                sHelpDescCol = 1
                sHelpQuery = "select compcode,compdesc from crmcomptypes "
                sHelpCond1 = "(iscancel is null or iscancel<=0) and ctrldetl=2 "
                sHelpCond2 = ""
                sHelpOrder = "compdesc"
                sHelpColName = "compdesc"
                ' The pieces are joined as query + "where " + cond1 + " " + cond2 + " order by " +
                ' order. For this key the result is "select compcode,compdesc from crmcomptypes
                ' where (iscancel is null or iscancel<=0) and ctrldetl=2   order by compdesc"; the
                ' extra spaces do no harm.
                sHelpRSet = sHelpQuery + "where " + sHelpCond1 + " " + sHelpCond2 + " order by " + sHelpOrder
            Case "VOCHNO"
                sHelpCapt = "Find : Document"
                sHelpExst = False
                sHelpColWidth = "20,60,"
                sHelpCol = 0
                sHelpDescCol = 1
                ' InStr tests whether the type text occurs anywhere in the list string, not
                ' whether it equals a whole entry. "PC" or "RVC" go to FindGL, and so does any
                ' fragment such as "C" or "V". An empty type also gives a non-zero result, so it
                ' goes to FindGL. Types such as "SLS" fall through to FindIC.
                If InStr("CR,CP,BR,BP,JV,RV,PV,PC,RVC,PVV", sHelpCurrValu) <> 0 Then
                    Dim ObjFindGL As FindGL
                    ObjFindGL = New FindGL
                    With ObjFindGL
                        .vochtype.Text = sHelpCurrValu
                        ' This dialog is given sBranCode directly, not oCol, so an oCol passed by
                        ' the caller has no effect for this key.
                        .brancode.Text = sBranCode
                        .ShowDialog()
                    End With
                Else
                    Dim ObjFindIC As FindIC
                    ObjFindIC = New FindIC
                    With ObjFindIC
                        .vochtype.Text = sHelpCurrValu
                        .brancode.Text = sBranCode
                        .ShowDialog()
                    End With
                End If
            Case "PROJCODE"
                sHelpCapt = "Find : CRM Projects"
                sHelpExst = True
                sHelpColWidth = "20,60,"
                sHelpCol = 0
                sHelpDescCol = 1
                sHelpQuery = "select projcode,projdesc from crmprojects "
                sHelpCond1 = "(iscancel is null or iscancel<=0) "
                sHelpCond2 = ""
                sHelpOrder = "projdesc"
                sHelpColName = "projdesc"
                sHelpRSet = sHelpQuery + "where " + sHelpCond1 + " " + sHelpCond2 + " order by " + sHelpOrder
            Case "BRANCODE"
                sHelpCapt = "Find : Branches"
                sHelpExst = True
                sHelpColWidth = "20,60,"
                sHelpCol = 0
                sHelpDescCol = 1
                ' Users of type "S" or "A" see every non-cancelled branch. All other users see
                ' only the branches linked to their user id in aduserbrans. That restricted list
                ' is filtered by user id alone.
                If sUserType = "S" Or sUserType = "A" Then
                    sHelpQuery = "select brancode,brandesc from adbranches "
                    sHelpCond1 = "(iscancel is null or iscancel<=0) "
                Else
                    sHelpQuery = "select a.brancode,a.brandesc from adbranches a inner join aduserbrans b on b.brancode=a.brancode "
                    ' The user id is escaped with SqlText before it goes into the quoted literal,
                    ' so an apostrophe in an id cannot end the string early.
                    sHelpCond1 = "b.userid='" + SqlText(sUserId) + "' "
                End If
                sHelpCond2 = ""
                sHelpOrder = "brancode"
                sHelpColName = "brandesc"
                sHelpRSet = sHelpQuery + "where " + sHelpCond1 + " " + sHelpCond2 + " order by " + sHelpOrder
            Case "USERID"
                sHelpCapt = "Find : Users"
                sHelpExst = True
                sHelpColWidth = "20,60,"
                sHelpCol = 0
                sHelpDescCol = 1
                sHelpQuery = "select userid,username from adusers "
                sHelpCond1 = "(iscancel is null or iscancel<=0) and (inactive is null or inactive<=0) "
                sHelpCond2 = ""
                sHelpOrder = "userid"
                sHelpColName = "username"
                sHelpRSet = sHelpQuery + "where " + sHelpCond1 + " " + sHelpCond2 + " order by " + sHelpOrder
            Case "REFNO"
                sHelpCapt = "Find : Reference Documents"
                sHelpExst = True
                sHelpColWidth = "20,60,"
                sHelpCol = 0
                sHelpDescCol = 1
                sHelpQuery = "select vochno,vochdate,remarks from glmast" + sYearTag + " "
                ' The caller's currValu is used here as the voucher type to search, and it is
                ' escaped into quotes. Because currValu is not cleared in this case, cancelling
                ' the dialog returns that voucher type to the caller.
                sHelpCond1 = "(iscancel is null or iscancel<=0) and brancode=" & Val(oCol) & " and vochtype='" & SqlText(currValu) & "' "
                sHelpCond2 = ""
                sHelpOrder = "vochno"
                sHelpColName = "vochno"
                sHelpRSet = sHelpQuery + "where " + sHelpCond1 + " " + sHelpCond2 + " order by " + sHelpOrder
            Case "HDSKCODE"
                sHelpCapt = "Find : Helpdesk Team "
                sHelpExst = True
                sHelpColWidth = "20,60,"
                sHelpCol = 0
                sHelpDescCol = 1
                ' The sYearTag suffix is appended to the table name, so the same lookup reads
                ' whichever glaccts table matches the current tag. HDSKCODE, EMPCODE, PRTYCODE,
                ' CUSTCODE, VENDCODE and SPERCODE all share this account table and differ only in
                ' their accttype list.
                sHelpQuery = "select acctcode,acctdesc from glaccts" + sYearTag + " "
                sHelpCond1 = "(iscancel is null or iscancel<=0) and brancode=" & Val(oCol) & " and (inactive is null or inactive<=0) and ctrldetl=2 and accttype in('HELPDESK TEAM') "
                sHelpCond2 = ""
                sHelpOrder = "acctdesc"
                sHelpColName = "acctdesc"
                sHelpRSet = sHelpQuery + "where " + sHelpCond1 + " " + sHelpCond2 + " order by " + sHelpOrder
            Case "EMPCODE"
                sHelpCapt = "Find : Employees "
                sHelpExst = True
                sHelpColWidth = "20,60,"
                sHelpCol = 0
                sHelpDescCol = 1
                sHelpQuery = "select acctcode,acctdesc from glaccts" + sYearTag + " "
                sHelpCond1 = "(iscancel is null or iscancel<=0) and brancode=" & Val(oCol) & " and (inactive is null or inactive<=0) and ctrldetl=2 and accttype in('EMPLOYEES') "
                sHelpCond2 = ""
                sHelpOrder = "acctdesc"
                sHelpColName = "acctdesc"
                sHelpRSet = sHelpQuery + "where " + sHelpCond1 + " " + sHelpCond2 + " order by " + sHelpOrder
            Case "CTRLCODE"
                sHelpCapt = "Find : G/L Controls "
                sHelpExst = True
                sHelpColWidth = "20,60,"
                sHelpCol = 0
                sHelpDescCol = 1
                sHelpQuery = "select ctrlcode,ctrldesc from glcontrols" + sYearTag + " "
                sHelpCond1 = "(iscancel is null or iscancel<=0) and (inactive is null or inactive<=0) "
                sHelpCond2 = ""
                sHelpOrder = "ctrldesc"
                sHelpColName = "ctrldesc"
                sHelpRSet = sHelpQuery + "where " + sHelpCond1 + " " + sHelpCond2 + " order by " + sHelpOrder
            Case "CLASSCODE"
                sHelpCapt = "Find : Assets Classes "
                sHelpExst = True
                sHelpColWidth = "20,60,"
                sHelpCol = 0
                sHelpDescCol = 1
                sHelpQuery = "select classcode,classdesc from amclasses "
                sHelpCond1 = "(iscancel is null or iscancel<=0) "
                sHelpCond2 = ""
                sHelpOrder = "classdesc"
                sHelpColName = "classdesc"
                sHelpRSet = sHelpQuery + "where " + sHelpCond1 + " " + sHelpCond2 + " order by " + sHelpOrder
            Case "PRTYCODE"
                sHelpCapt = "Find : Parties"
                sHelpExst = True
                sHelpColWidth = "20,60,"
                sHelpCol = 0
                sHelpDescCol = 1
                sHelpQuery = "select acctcode,acctdesc from glaccts" + sYearTag + " "
                ' Parties are accounts of either accttype; an account whose accttype is neither
                ' CUSTOMERS nor VENDORS is left out.
                sHelpCond1 = "(iscancel is null or iscancel<=0) and brancode=" & Val(oCol) & " and (inactive is null or inactive<=0) and ctrldetl=2 and accttype in('CUSTOMERS','VENDORS') "
                sHelpCond2 = ""
                sHelpOrder = "acctdesc"
                sHelpColName = "acctdesc"
                sHelpRSet = sHelpQuery + "where " + sHelpCond1 + " " + sHelpCond2 + " order by " + sHelpOrder
            Case "CUSTCODE"
                sHelpCapt = "Find : Customers"
                sHelpExst = True
                sHelpColWidth = "20,60,"
                sHelpCol = 0
                sHelpDescCol = 1
                sHelpQuery = "select acctcode,acctdesc from glaccts" + sYearTag + " "
                sHelpCond1 = "(iscancel is null or iscancel<=0) and brancode=" & Val(oCol) & " and (inactive is null or inactive<=0) and ctrldetl=2 and accttype in('CUSTOMERS') "
                sHelpCond2 = ""
                sHelpOrder = "acctdesc"
                sHelpColName = "acctdesc"
                sHelpRSet = sHelpQuery + "where " + sHelpCond1 + " " + sHelpCond2 + " order by " + sHelpOrder
            Case "VENDCODE"
                sHelpCapt = "Find : Vendors"
                sHelpExst = True
                sHelpColWidth = "20,60,"
                sHelpCol = 0
                sHelpDescCol = 1
                sHelpQuery = "select acctcode,acctdesc from glaccts" + sYearTag + " "
                sHelpCond1 = "(iscancel is null or iscancel<=0) and brancode=" & Val(oCol) & " and (inactive is null or inactive<=0) and ctrldetl=2 and accttype in('VENDORS') "
                sHelpCond2 = ""
                sHelpOrder = "acctdesc"
                sHelpColName = "acctdesc"
                sHelpRSet = sHelpQuery + "where " + sHelpCond1 + " " + sHelpCond2 + " order by " + sHelpOrder
            Case "SPERCODE"
                sHelpCapt = "Find : Sales Persons"
                sHelpExst = True
                sHelpColWidth = "20,60,"
                sHelpCol = 0
                sHelpDescCol = 1
                sHelpQuery = "select acctcode,acctdesc from glaccts" + sYearTag + " "
                sHelpCond1 = "(iscancel is null or iscancel<=0) and brancode=" & Val(oCol) & " and (inactive is null or inactive<=0) and ctrldetl=2 and accttype in('SALES PERSONS') "
                sHelpCond2 = ""
                sHelpOrder = "acctdesc"
                sHelpColName = "acctdesc"
                sHelpRSet = sHelpQuery + "where " + sHelpCond1 + " " + sHelpCond2 + " order by " + sHelpOrder
            Case "ACCTCODE"
                sHelpCapt = "Find : Accounts"
                sHelpExst = True
                sHelpColWidth = "20,60,"
                sHelpCol = 0
                sHelpDescCol = 1
                sHelpQuery = "select acctcode,acctdesc from glaccts" + sYearTag + " "
                ' The only account filter is ctrldetl=2, so every active account type in the
                ' branch is listed, unlike the keys above that narrow by accttype.
                sHelpCond1 = "(iscancel is null or iscancel<=0) and brancode=" & Val(oCol) & " and (inactive is null or inactive<=0) and ctrldetl=2 "
                sHelpCond2 = ""
                sHelpOrder = "acctdesc"
                sHelpColName = "acctdesc"
                sHelpRSet = sHelpQuery + "where " + sHelpCond1 + " " + sHelpCond2 + " order by " + sHelpOrder
            Case "CASHCODE"
                sHelpCapt = "Find : Cash Accounts"
                sHelpExst = True
                sHelpColWidth = "20,60,"
                sHelpCol = 0
                sHelpDescCol = 1
                sHelpQuery = "select acctcode,acctdesc from glaccts" + sYearTag + " "
                sHelpCond1 = "(iscancel is null or iscancel<=0) and brancode=" & Val(oCol) & " and (inactive is null or inactive<=0) and ctrldetl=2 "
                ' The LIKE patterns match the type name anywhere in accttype. '%CASH%' already
                ' matches PETTYCASH, so a petty cash account is listed here as well as under
                ' PETTYCASH. This condition is the same as the one BANKCODE builds.
                sHelpCond1 = sHelpCond1 + "and (accttype like '%CASH%' or accttype like '%BANK%' or accttype like '%PETTYCASH%') "
                sHelpOrder = "acctdesc"
                sHelpColName = "acctdesc"
                sHelpRSet = sHelpQuery + "where " + sHelpCond1 + " " + sHelpCond2 + " order by " + sHelpOrder
            Case "BANKCODE"
                sHelpCapt = "Find : Bank Accounts"
                sHelpExst = True
                sHelpColWidth = "20,60,"
                sHelpCol = 0
                sHelpDescCol = 1
                sHelpQuery = "select acctcode,acctdesc from glaccts" + sYearTag + " "
                sHelpCond1 = "(iscancel is null or iscancel<=0) and brancode=" & Val(oCol) & " and (inactive is null or inactive<=0) and ctrldetl=2 "
                sHelpCond1 = sHelpCond1 + "and (accttype like '%CASH%' or accttype like '%BANK%' or accttype like '%PETTYCASH%') "
                sHelpOrder = "acctdesc"
                sHelpColName = "acctdesc"
                sHelpRSet = sHelpQuery + "where " + sHelpCond1 + " " + sHelpCond2 + " order by " + sHelpOrder

            Case "PETTYCASH"
                sHelpCapt = "Find : PETTYCASH Accounts"
                sHelpExst = True
                sHelpColWidth = "20,60,"
                sHelpCol = 0
                sHelpDescCol = 1
                sHelpQuery = "select acctcode,acctdesc from glaccts" + sYearTag + " "
                sHelpCond1 = "(iscancel is null or iscancel<=0) and brancode=" & Val(oCol) & " and (inactive is null or inactive<=0) and ctrldetl=2 "
                ' Only accttype values containing PETTYCASH are listed, a subset of the CASHCODE
                ' and BANKCODE lists.
                sHelpCond1 = sHelpCond1 + "and (accttype like '%PETTYCASH%') "
                sHelpOrder = "acctdesc"
                sHelpColName = "acctdesc"
                sHelpRSet = sHelpQuery + "where " + sHelpCond1 + " " + sHelpCond2 + " order by " + sHelpOrder
            Case "DEPTCODE"
                sHelpCapt = "Find : Departments"
                sHelpExst = True
                sHelpColWidth = "20,60,"
                sHelpCol = 0
                sHelpDescCol = 1
                sHelpQuery = "select deptcode,deptdesc from icdept" + sYearTag + " "
                sHelpCond1 = "(iscancel is null or iscancel<=0) and brancode=" & Val(oCol) & " "
                sHelpCond2 = ""
                sHelpOrder = "deptdesc"
                sHelpColName = "deptdesc"
                sHelpRSet = sHelpQuery + "where " + sHelpCond1 + " " + sHelpCond2 + " order by " + sHelpOrder
            Case "LOCACODE"
                sHelpCapt = "Find : Material Locations"
                sHelpExst = True
                sHelpColWidth = "20,60,"
                sHelpCol = 0
                sHelpDescCol = 1
                sHelpQuery = "select locacode,locadesc from icloca" + sYearTag + " "
                sHelpCond1 = "(iscancel is null or iscancel<=0) and brancode=" & Val(oCol) & " "
                sHelpCond2 = ""
                sHelpOrder = "locadesc"
                sHelpColName = "locadesc"
                sHelpRSet = sHelpQuery + "where " + sHelpCond1 + " " + sHelpCond2 + " order by " + sHelpOrder
            Case "ITEMCODE"
                sHelpCapt = "Find : Items"
                sHelpExst = False
                sHelpColWidth = "20,60,"
                sHelpCol = 0
                sHelpDescCol = 1
                sHelpQuery = "select itemcode,itemdesc from icitems" + sYearTag + " "
                sHelpCond1 = "(iscancel is null or iscancel<=0) and brancode=" & Val(oCol) & " "
                sHelpCond2 = ""
                sHelpOrder = "itemdesc"
                sHelpColName = "itemdesc"
                ' The item query is built even though sHelpExst is False. It is in place in the
                ' shared fields before FindItems opens, and FindWind is not shown afterwards.
                sHelpRSet = sHelpQuery + "where " + sHelpCond1 + " " + sHelpCond2 + " order by " + sHelpOrder
                Dim ObjFindItems As FindItems
                ObjFindItems = New FindItems
                With ObjFindItems
                    .finditemcode.Text = sHelpCurrValu
                    ' This dialog receives oCol, which is the caller's branch or the sBranCode
                    ' fallback, while VOCHNO and SQUOTENO always pass sBranCode.
                    .brancode.Text = oCol
                    .ShowDialog()
                End With
            Case "PRODCODE"
                sHelpCapt = "Find : Products"
                sHelpExst = True
                sHelpColWidth = "20,60,"
                sHelpCol = 0
                sHelpDescCol = 1
                sHelpQuery = "select prodcode,proddesc from icproducts "
                sHelpCond1 = "(iscancel is null or iscancel<=0) "
                sHelpCond2 = ""
                sHelpOrder = "proddesc"
                sHelpColName = "proddesc"
                sHelpRSet = sHelpQuery + "where " + sHelpCond1 + " " + sHelpCond2 + " order by " + sHelpOrder
            Case "ITEMBRAND"
                sHelpCapt = "Find : Item Brands"
                sHelpExst = True
                sHelpColWidth = "20,60,"
                sHelpCol = 0
                sHelpDescCol = 1
                sHelpQuery = "select brandcode,branddesc from icitembrands "
                sHelpCond1 = "(iscancel is null or iscancel<=0) "
                sHelpCond2 = ""
                sHelpOrder = "branddesc"
                sHelpColName = "branddesc"
                sHelpRSet = sHelpQuery + "where " + sHelpCond1 + " " + sHelpCond2 + " order by " + sHelpOrder
            Case "SQUOTENO"
                sHelpCapt = "Find : Document"
                sHelpExst = False
                sHelpColWidth = "20,60,"
                sHelpCol = 0
                sHelpDescCol = 1
                Dim ObjFindEstimates As FindEstimates
                ObjFindEstimates = New FindEstimates
                With ObjFindEstimates
                    .vochtype.Text = sHelpCurrValu
                    .brancode.Text = sBranCode
                    .ShowDialog()
                End With
            Case "SORDERNO"
                sHelpCapt = "Find : S/Orders"
                sHelpExst = True
                sHelpColWidth = "20,60,"
                sHelpCol = 0
                sHelpDescCol = 1
                sHelpQuery = "select a.vochno as RefNo,a.vochdate as RefDate,"
                sHelpQuery = sHelpQuery + "sum(b.netamnt) as InvAmount,c.acctdesc as Customer "
                ' The parentheses group the glmast-to-ictran join before glaccts is joined.
                ' Because the joins are LEFT joins, a voucher with no ictran lines still appears.
                ' Its sum(b.netamnt) is then NULL, since SQL SUM over only NULLs gives NULL.
                sHelpQuery = sHelpQuery + "from (glmast" & sYearTag & " a "
                sHelpQuery = sHelpQuery + "left join ictran" & sYearTag & " b on b.brancode=a.brancode and b.vochtype=a.vochtype and b.vochno=a.vochno) "
                sHelpQuery = sHelpQuery + "left join glaccts" & sYearTag & " c on c.acctcode=a.corrcode and c.brancode=a.brancode "
                ' sHelpQuery2 is placed after the where text and before the order by. This keeps
                ' GROUP BY in the position SQL requires.
                sHelpQuery2 = "group by a.vochno,a.vochdate,c.acctdesc "
                sHelpCond1 = "(a.iscancel is null or a.iscancel<=0) and a.brancode=" & Val(oCol) & " "
                sHelpCond1 = sHelpCond1 + "and a.vochtype in('SOR') "
                sHelpCond2 = ""
                sHelpOrder = "a.vochno"
                sHelpColName = "a.vochno"
                sHelpRSet = sHelpQuery
                ' "where" is added only when some condition text exists, so the query never ends
                ' up with a bare "where" before "group by". Here sHelpCond1 is always non-empty,
                ' so the branch is always taken.
                If Len(Trim(sHelpCond1)) <> 0 Or Len(Trim(sHelpCond2)) <> 0 Then sHelpRSet = sHelpRSet & " where " & sHelpCond1 & " " & sHelpCond2
                sHelpRSet = sHelpRSet & " " & sHelpQuery2 & " order by " & sHelpOrder
                ' Clearing currValu means that cancelling this lookup returns an empty string
                ' instead of whatever the caller passed in.
                currValu = ""
            Case "SLS_SINVNO"
                sHelpCapt = "Find : Invoices"
                sHelpExst = True
                sHelpColWidth = "20,60,"
                sHelpCol = 0
                sHelpDescCol = 1
                sHelpQuery = "select a.vochno as RefNo,a.vochdate as RefDate,"
                sHelpQuery = sHelpQuery + "sum(b.netamnt) as InvAmount,c.acctdesc as Customer "
                sHelpQuery = sHelpQuery + "from (glmast" & sYearTag & " a "
                sHelpQuery = sHelpQuery + "left join ictran" & sYearTag & " b on b.brancode=a.brancode and b.vochtype=a.vochtype and b.vochno=a.vochno) "
                sHelpQuery = sHelpQuery + "left join glaccts" & sYearTag & " c on c.brancode=a.brancode and c.acctcode=a.corrcode "
                sHelpQuery2 = "group by a.vochno,a.vochdate,c.acctdesc "
                ' Same query shape as SORDERNO, restricted to vochtype SLS in the chosen branch.
                ' The result is grouped per voucher, so each invoice is one row with its summed
                ' netamnt.
                sHelpCond1 = "(a.iscancel is null or a.iscancel<=0) and a.brancode=" & Val(oCol) & " "
                sHelpCond1 = sHelpCond1 + "and a.vochtype in('SLS') "
                sHelpCond2 = ""
                sHelpOrder = "a.vochno"
                sHelpColName = "a.vochno"
                sHelpRSet = sHelpQuery
                If Len(Trim(sHelpCond1)) <> 0 Or Len(Trim(sHelpCond2)) <> 0 Then sHelpRSet = sHelpRSet & " where " & sHelpCond1 & " " & sHelpCond2
                sHelpRSet = sHelpRSet & " " & sHelpQuery2 & " order by " & sHelpOrder
                currValu = ""
            Case "CSL_SINVNO"
                sHelpCapt = "Find : Invoices"
                sHelpExst = True
                sHelpColWidth = "20,60,"
                sHelpCol = 0
                sHelpDescCol = 1
                sHelpQuery = "select a.vochno as RefNo,a.vochdate as RefDate,"
                sHelpQuery = sHelpQuery + "sum(b.netamnt) as InvAmount,c.acctdesc as Customer "
                sHelpQuery = sHelpQuery + "from (glmast" & sYearTag & " a "
                sHelpQuery = sHelpQuery + "left join ictran" & sYearTag & " b on b.brancode=a.brancode and b.vochtype=a.vochtype and b.vochno=a.vochno) "
                sHelpQuery = sHelpQuery + "left join glaccts" & sYearTag & " c on c.brancode=a.brancode and c.acctcode=a.corrcode "
                sHelpQuery2 = "group by a.vochno,a.vochdate,c.acctdesc "
                ' Same query shape, restricted to vochtype CSL.
                sHelpCond1 = "(a.iscancel is null or a.iscancel<=0) and a.brancode=" & Val(oCol) & " "
                sHelpCond1 = sHelpCond1 + "and a.vochtype in('CSL') "
                sHelpCond2 = ""
                sHelpOrder = "a.vochno"
                sHelpColName = "a.vochno"
                sHelpRSet = sHelpQuery
                If Len(Trim(sHelpCond1)) <> 0 Or Len(Trim(sHelpCond2)) <> 0 Then sHelpRSet = sHelpRSet & " where " & sHelpCond1 & " " & sHelpCond2
                sHelpRSet = sHelpRSet & " " & sHelpQuery2 & " order by " & sHelpOrder
                currValu = ""

            Case "SALES_REFNO"
                sHelpCapt = "Find : Sales Invoices"
                sHelpExst = True
                sHelpColWidth = "20,60,"
                sHelpCol = 0
                sHelpDescCol = 1
                ' RefNo combines type and number, so voucher 105 of type SLS is shown as
                ' "SLS-105". Both CSL and SLS rows can then appear in one list without being
                ' confused.
                sHelpQuery = "select concat(a.vochtype,'-',a.vochno) as RefNo,a.vochdate as RefDate," _
                           + "sum(b.netamnt) as InvAmount,c.acctdesc as Customer "
                sHelpQuery = sHelpQuery + "from (glmast" & sYearTag & " a " _
                           + "left join ictran" & sYearTag & " b on b.brancode=a.brancode and b.vochtype=a.vochtype and b.vochno=a.vochno) "
                sHelpQuery = sHelpQuery + "left join glaccts" & sYearTag & " c on c.brancode=a.brancode and c.acctcode=a.corrcode "
                ' vochtype is part of the grouping, so CSL 5 and SLS 5 stay as separate rows
                ' rather than having their amounts summed together. The order by uses only
                ' a.vochno, so such rows sort next to each other.
                sHelpQuery2 = "group by a.vochtype,a.vochno,a.vochdate,c.acctdesc "
                sHelpCond1 = "(a.iscancel is null or a.iscancel<=0) and a.vochtype in('CSL','SLS') " _
                           + "and a.brancode=" & Val(oCol) & " "
                ' When the caller passes a non-blank currValu, it is treated as the account code
                ' in a.corrcode. For example, "C001" adds "and a.corrcode='C001' ". A blank value
                ' lists invoices for every account in the branch.
                If Len(Trim(currValu)) <> 0 Then
                    sHelpCond1 = sHelpCond1 & "and a.corrcode='" & SqlText(currValu) & "' "
                End If
                sHelpCond2 = ""
                sHelpOrder = "a.vochno"
                sHelpColName = "a.vochno"
                sHelpRSet = sHelpQuery
                If Len(Trim(sHelpCond1)) <> 0 Or Len(Trim(sHelpCond2)) <> 0 Then sHelpRSet = sHelpRSet & " where " & sHelpCond1 & " " & sHelpCond2
                sHelpRSet = sHelpRSet & " " & sHelpQuery2 & " order by " & sHelpOrder
                ' currValu is cleared only after it has been used as the corrcode filter above, so
                ' the filter still applies while cancelling returns "".
                currValu = ""

            Case "PURCHASE_REFNO"
                sHelpCapt = "Find : Purchase Invoices"
                sHelpExst = True
                sHelpColWidth = "20,60,"
                sHelpCol = 0
                sHelpDescCol = 1
                sHelpQuery = "select concat(a.vochtype,'-',a.vochno) as RefNo,a.vochdate as RefDate," _
                    + "sum(b.netamnt) as InvAmount,c.acctdesc as Customer "
                sHelpQuery = sHelpQuery + "from (glmast" & sYearTag & " a " _
                    + "left join ictran" & sYearTag & " b on b.brancode=a.brancode and b.vochtype=a.vochtype and b.vochno=a.vochno) "
                sHelpQuery = sHelpQuery + "left join glaccts" & sYearTag & " c on c.brancode=a.brancode and c.acctcode=a.corrcode "
                sHelpQuery2 = "group by a.vochtype,a.vochno,a.vochdate,c.acctdesc "
                ' Same construction as SALES_REFNO, but only vochtype PUR is listed. currValu
                ' again acts as an optional corrcode filter before it is cleared.
                sHelpCond1 = "(a.iscancel is null or a.iscancel<=0) and a.vochtype='PUR' " _
                    + "and a.brancode=" & Val(oCol) & " "

                If Len(Trim(currValu)) <> 0 Then
                    sHelpCond1 = sHelpCond1 & "and a.corrcode='" & SqlText(currValu) & "' "
                End If
                sHelpCond2 = ""
                sHelpOrder = "a.vochno"
                sHelpColName = "a.vochno"
                sHelpRSet = sHelpQuery
                If Len(Trim(sHelpCond1)) <> 0 Or Len(Trim(sHelpCond2)) <> 0 Then sHelpRSet = sHelpRSet & " where " & sHelpCond1 & " " & sHelpCond2
                sHelpRSet = sHelpRSet & " " & sHelpQuery2 & " order by " & sHelpOrder
                currValu = ""

        End Select
        ' The generic dialog opens only for keys that set sHelpExst. An unrecognised key leaves it
        ' False from the reset on entry, so no window appears and the call just returns currValu.
        If sHelpExst Then
            Dim objFindWin As New FindWind
            objFindWin.ShowDialog()
        End If
        ' The result depends only on the shared flag. If no dialog set sHelpSele, the caller gets
        ' back currValu, which some cases have already changed to "".
        If sHelpSele Then
            HelpShow = sHelpText
        Else
            HelpShow = currValu
        End If

    End Function
End Module
