''' <summary>
''' Finds a G/L document of the type in vochtype and the branch in brancode.
''' </summary>
Public Class FindGL

    Protected Overrides Function FindRows() As DataTable
        Return getdata(dsnCompType, dsnCompStr, "select vochno,vochdate,remarks from glmast" + sYearTag + " " _
            + "where (iscancel is null or iscancel<=0) and vochtype=@p0 and brancode=@p1 and vochno like @p2 order by vochno",
            vochtype.Text, Val(brancode.Text), "%" + Trim(findtext.Text) + "%")
    End Function

End Class
