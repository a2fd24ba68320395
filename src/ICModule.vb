''' <summary>
''' Fetches lookup tables for projects, items, item groups, item types and item controls, each by
''' passing a fixed, sorted SQL query with the dsnCompType and dsnCompStr settings to getdata.
''' </summary>
Module ICModule
    Public Function GetProjects() As DataTable
        Return getdata(dsnCompType, dsnCompStr, "select * from glprojects order by projdesc")
    End Function
    Public Function GetItemCode() As DataTable
        Return getdata(dsnCompType, dsnCompStr, "select * from icitems order by itemdesc")
    End Function
    Public Function GetItemGroup() As DataTable
        ' Selects only the itemgroup column, so callers get a one-column table, unlike the select
        ' * queries.
        Return getdata(dsnCompType, dsnCompStr, "select itemgroup from icitemgroup order by itemgroup")
    End Function
    Public Function GetItemType() As DataTable
        Return getdata(dsnCompType, dsnCompStr, "select itemType from icitemType order by itemtype")
    End Function
    Public Function GetCtrlItems() As DataTable
        Return getdata(dsnCompType, dsnCompStr, "select * from icitemctrl order by ctrldesc")
    End Function
End Module
