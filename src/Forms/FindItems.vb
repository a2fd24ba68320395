''' <summary>
''' Finds an item of the branch in brancode, narrowed by the text in finditemcode.
''' </summary>
Public Class FindItems

    Private Sub finditemcode_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles finditemcode.TextChanged
        ListRows()
    End Sub

    Protected Overrides Function FindRows() As DataTable
        Return getdata(dsnCompType, dsnCompStr, "select itemcode,itemdesc from icitems" + sYearTag + " " _
            + "where (iscancel is null or iscancel<=0) and brancode=@p0 and (itemcode like @p1 or itemdesc like @p2) order by itemdesc",
            Val(brancode.Text), "%" + Trim(finditemcode.Text) + "%", "%" + Trim(finditemcode.Text) + "%")
    End Function

End Class
