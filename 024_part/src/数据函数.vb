Option Compare Text
Imports Foxtable

''' <summary>The application's data functions, called through Functions.Execute.</summary>
Public Module 数据函数

    ''' <summary>Runs the SELECT Args(1) on the data source named Args(0) and returns its rows as a temporary
    ''' table; Args(2), when given and True, makes that table editable.</summary>
    Public Function DataTableSQLSelect(ByVal ParamArray Args() As Object) As Object
        Dim cmd As New SQLCommand
        cmd.ConnectionName = CStr(Args(0))
        cmd.CommandText = CStr(Args(1))
        Return cmd.ExecuteReader(Args.Length > 2 AndAlso CBool(Args(2)))
    End Function

    ''' <summary>The select-list fragment that stands for "*验收人保管人*" in the SQL of a U8 purchase receipt
    ''' of the account Args(0): the receipt's keeper (保管人) as cDefine10 and its inspector (验收人) as
    ''' cDefine11, the header's custom items each account keeps them in.</summary>
    Public Function 用友入库单验收人保管人(ByVal ParamArray Args() As Object) As Object
        Return "rdrecord01.cDefine10 As cDefine10, rdrecord01.cDefine11 As cDefine11"
    End Function
End Module
