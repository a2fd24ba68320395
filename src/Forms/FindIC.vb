''' <summary>
''' Finds an inventory document of the type in vochtype and the branch in brancode, listed with
''' the sum of its ictran lines and its party.
''' </summary>
Public Class FindIC
    Inherits FindGL

    Protected Overrides Function FindRows() As DataTable
        Return getdata(dsnCompType, dsnCompStr, "select a.vochno as RefNo,a.vochdate as RefDate,sum(b.netamnt) as InvAmount,c.acctdesc as Customer " _
            + "from (glmast" & sYearTag & " a left join ictran" & sYearTag & " b on b.brancode=a.brancode and b.vochtype=a.vochtype and b.vochno=a.vochno) " _
            + "left join glaccts" & sYearTag & " c on c.acctcode=a.corrcode and c.brancode=a.brancode " _
            + "where (a.iscancel is null or a.iscancel<=0) and a.vochtype=@p0 and a.brancode=@p1 and a.vochno like @p2 " _
            + "group by a.vochno,a.vochdate,c.acctdesc order by a.vochno",
            vochtype.Text, Val(brancode.Text), "%" + Trim(findtext.Text) + "%")
    End Function

End Class
