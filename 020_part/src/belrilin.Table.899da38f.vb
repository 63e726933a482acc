' After a table loads, each column named in the first array gets the Chinese caption at the same
' position in the second, and the header is then rebuilt.
Option Compare Text

Imports Foxtable

Public Module UserCode


   Public Sub AfterLoad(e As LoadEventArgs)
         Dim engCols() As String = New String() {"sAssetName" ,"sAssetNum" ,"sCardNum" ,"sDeptNames" ,"sDeptNum" ,"sStyle" ,"sSite" ,"sKeeper" ,"dblValueAndTax" ,"dStartdate" ,"sUnit" ,"sNum" ,"cMakerName" ,"cVenName" ,"sRemark" ,"sCompanyName" ,"sDeviceNum" ,
"sFirstDutyName" ,"createTime" ,"sState" ,"sSiteId" ,"sProductNum"}

         Dim chsCols() As String = New String() {"固定资产名称" ,"固定资产编号" ,"卡片编号" ,"用友归属部门" ,"部门编号" ,"型号" ,"存放位置详情" ,"保管人" ,"原值" ,"开始日期" ,"单位" ,"数量" ,"制造商" ,"供应商" ,"备注" ,"归属公司" ,"设备编号" ,
"使用责任人" ,"录入日期" ,"状态" ,"存放位置" ,"出厂编号"}


         ' Pairing is by index, so both arrays must keep matching order and length.
         For index As Integer =  0 To engCols.Length - 1
            e.DataTable.DataCols(engCols(index)).Caption = chsCols(index)
         Next
         ' Runs once, after every caption is assigned.
         e.DataTable.BuildHeader()
   End Sub
End Module
