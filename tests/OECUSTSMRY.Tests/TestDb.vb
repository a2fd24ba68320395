<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The test database (MariaDB on this machine, from OECUSTSMRY_CSTR or the db/setup.sh default),
''' rows put into it, and a timer that acts on an open lookup window as a user would.
''' </summary>
Friend Module TestDb
    Friend ReadOnly ConnStr As String = If(Environment.GetEnvironmentVariable("OECUSTSMRY_CSTR"),
        "Server=localhost;Database=oecustsmry;Uid=oecustsmry;Pwd=oecustsmry;SslMode=Disabled")

    Friend Sub UseDatabase()
        dsnCompType = "MYSQL"
        dsnCompStr = ConnStr
        sYearTag = ""
        sBranCode = "1"
    End Sub

    ' Empties the table and puts in the rows, each a list of values for the columns.
    Friend Sub Fill(ByVal table As String, ByVal columns As String, ParamArray rows()() As Object)
        UseDatabase()
        getdata(dsnCompType, dsnCompStr, "delete from " + table)
        Assert.Equal("", sErrMessage)
        For Each row In rows
            Dim names = Enumerable.Range(0, row.Length).Select(Function(i) "@p" & i)
            getdata(dsnCompType, dsnCompStr, "insert into " + table + " (" + columns + ") values (" + String.Join(",", names) + ")", row)
            Assert.Equal("", sErrMessage)
        Next
    End Sub

    ' Runs the lookup while a timer waits for its window of type T to show, then does act on it;
    ' act must close the window. A failure in act closes it and fails the test.
    Friend Function WithWindow(Of T As Form)(ByVal act As Action(Of T), ByVal lookup As Func(Of String)) As String
        Dim ticker As New Timer With {.Interval = 300}
        Dim failure As Exception = Nothing
        AddHandler ticker.Tick, Sub()
                                    Dim win = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                                    If win Is Nothing OrElse Not win.Visible Then Return
                                    ticker.Stop()
                                    Try
                                        act(win)
                                        If win.Visible Then Throw New InvalidOperationException("the window stayed open")
                                    Catch ex As Exception
                                        failure = ex
                                        win.Close()
                                    End Try
                                End Sub
        ticker.Start()
        Try
            Dim result = lookup()
            If failure IsNot Nothing Then Throw failure
            Return result
        Finally
            ticker.Dispose()
        End Try
    End Function

    ' The codes in column col of the rows that the window lists.
    Friend Function Listed(ByVal win As FindWind, Optional ByVal col As Integer = 0) As String()
        Return win.helpgrid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) Convert.ToString(r.Cells(col).Value)).ToArray()
    End Function

    ' Sends the key to the list as the window's message loop does (Xvfb has no window manager to
    ' give SendKeys an active window).
    Friend Sub Press(ByVal win As FindWind, ByVal key As Keys)
        Dim msg = Message.Create(win.helpgrid.Handle, &H100, New IntPtr(key), IntPtr.Zero)
        win.helpgrid.PreProcessMessage(msg)
    End Sub

    ' Makes row the current one and presses Enter.
    Friend Sub PickRow(ByVal win As FindWind, ByVal row As Integer)
        win.helpgrid.CurrentCell = win.helpgrid.Rows(row).Cells(0)
        Press(win, Keys.Enter)
    End Sub
End Module
