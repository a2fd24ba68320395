''' <summary>
''' The suite's search window: lists the rows of HelpShow's query, narrows them as the user types
''' and hands the picked code back through sHelpText and sHelpSele.
''' </summary>
Public Class FindWind

    Private Sub FindWind_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Text = CStr(sHelpCapt)
        ListRows()
    End Sub

    Private Sub findtext_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles findtext.TextChanged
        ListRows()
    End Sub

    Protected Sub ListRows()
        helpgrid.DataSource = FindRows()
    End Sub

    ' HelpShow's rows; with a search text, those whose sHelpColName contains it.
    Protected Overridable Function FindRows() As DataTable
        If Len(Trim(findtext.Text)) = 0 Then Return getdata(dsnCompType, dsnCompStr, CStr(sHelpRSet))
        Return getdata(dsnCompType, dsnCompStr, sHelpQuery + " where " + sHelpCond1 + " " + sHelpCond2 + " and " + sHelpColName + " like @p0 " + sHelpQuery2 + " order by " + sHelpOrder, "%" + Trim(findtext.Text) + "%")
    End Function

    ' Picks the current row: sHelpText takes its column sHelpCol, or the column named by sHelpRetuCol where the list has it.
    Private Sub PickRow()
        If helpgrid.CurrentRow Is Nothing Then Return
        Dim p_row As DataRowView = CType(helpgrid.CurrentRow.DataBoundItem, DataRowView)
        If p_row.DataView.Table.Columns.Contains(sHelpRetuCol) Then
            sHelpText = Convert.ToString(p_row(sHelpRetuCol))
        Else
            sHelpText = Convert.ToString(p_row(sHelpCol))
        End If
        sHelpSele = True
        Close()
    End Sub

    Private Sub helpgrid_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles helpgrid.CellDoubleClick
        If e.RowIndex >= 0 Then PickRow()
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        Select Case keyData
            Case Keys.Enter
                PickRow()
                Return True
            Case Keys.Escape
                Close()
                Return True
        End Select
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

End Class
