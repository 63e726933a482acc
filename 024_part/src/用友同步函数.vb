Option Compare Text
Imports Foxtable

''' <summary>The application's purchasing syncs from the U8 ERP (the data source 用友数据源), called through
''' Functions.Execute: each U8 table is copied into the application's table lyg_yy_ of its name.</summary>
Public Module 用友同步函数

    ''' <summary>Copies the rows of the U8 table source into the application's table target, matched by
    ''' the key column: a row not there yet is added; with onlyNew False a row there is brought up to date.
    ''' The columns copied are those both tables hold. Returns the number of rows added.</summary>
    Private Function Sync(ByVal source As String, ByVal target As String, ByVal key As String, ByVal onlyNew As Boolean) As Integer
        Dim rows As Foxtable.DataTable = FindTable("用友数据源", source, "*", "1 = 1")
        Dim copy As Foxtable.DataTable = FindTableTrue(DtSourceOne, target, "*", "1 = 1")
        Dim have As New Dictionary(Of String, Foxtable.DataRow)
        For Each r As Foxtable.DataRow In copy.DataRows
            have(CStr(r(key))) = r
        Next
        Dim cols As List(Of String) = (From c As System.Data.DataColumn In rows.BaseTable.Columns Where copy.DataCols.Contains(c.ColumnName) Select c.ColumnName).ToList()
        Dim added As Integer = 0
        For Each r As Foxtable.DataRow In rows.DataRows
            Dim row As Foxtable.DataRow = Nothing
            If have.TryGetValue(CStr(r(key)), row) Then
                If onlyNew Then Continue For
            Else
                row = copy.AddNew()
                added += 1
            End If
            For Each c As String In cols
                If Not Equals(row(c), r(c)) Then row(c) = r(c)
            Next
        Next
        copy.Save()
        Return added
    End Function

    ''' <summary>Syncs the U8 supplier master (Vendor, by cVenCode) into lyg_yy_Vendor.</summary>
    Public Function 自动同步供应商(ByVal ParamArray Args() As Object) As Object
        Return Sync("Vendor", "lyg_yy_Vendor", "cVenCode", False)
    End Function

    ''' <summary>Syncs the U8 inventory master (Inventory, by cInvCode) into lyg_yy_Inventory.</summary>
    Public Function 自动同步用友存货档案(ByVal ParamArray Args() As Object) As Object
        Return Sync("Inventory", "lyg_yy_Inventory", "cInvCode", False)
    End Function

    ''' <summary>Syncs the U8 purchase orders (PO_Pomain by POID, PO_Podetails by ID) into lyg_yy_POMain and
    ''' lyg_yy_PODetails.</summary>
    Public Function 自动同步采购订单(ByVal ParamArray Args() As Object) As Object
        Return Sync("PO_Pomain", "lyg_yy_POMain", "POID", False) + Sync("PO_Podetails", "lyg_yy_PODetails", "ID", False)
    End Function

    ''' <summary>Syncs the U8 purchase requisitions (PU_AppVouch by ID, PU_AppVouchs by AutoID) into
    ''' lyg_yy_AppVouch and lyg_yy_AppVouchs.</summary>
    Public Function 自动同步请购单(ByVal ParamArray Args() As Object) As Object
        Return Sync("PU_AppVouch", "lyg_yy_AppVouch", "ID", False) + Sync("PU_AppVouchs", "lyg_yy_AppVouchs", "AutoID", False)
    End Function

    ''' <summary>Syncs the U8 purchase receipts (RdRecord01 by ID, rdrecords01 by AutoID) into
    ''' lyg_yy_RdRecord01 and lyg_yy_RdRecords01, every receipt brought up to date.</summary>
    Public Function 自动同步入库单(ByVal ParamArray Args() As Object) As Object
        Return Sync("RdRecord01", "lyg_yy_RdRecord01", "ID", False) + Sync("rdrecords01", "lyg_yy_RdRecords01", "AutoID", False)
    End Function

    ''' <summary>The new receipt sync: only the receipts not synced yet are added; those there stay as they are.</summary>
    Public Function 自动同步入库单新(ByVal ParamArray Args() As Object) As Object
        Return Sync("RdRecord01", "lyg_yy_RdRecord01", "ID", True) + Sync("rdrecords01", "lyg_yy_RdRecords01", "AutoID", True)
    End Function
End Module
