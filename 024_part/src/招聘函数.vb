Option Compare Text
Imports Foxtable

''' <summary>The application's recruitment functions, called through Functions.Execute.</summary>
Public Module 招聘函数

    ''' <summary>Links the resume Args(1) to the sales hiring request Args(0): a row of the link table
    ''' 招聘模块_销售招聘需求_关联候选人, loaded when not loaded yet. True when the link is made, False when it
    ''' was there already.</summary>
    Public Function 创建销售招聘需求和简历关联(ByVal ParamArray Args() As Object) As Object
        Const name As String = "招聘模块_销售招聘需求_关联候选人"
        If Not DataTables.Contains(name) Then DataTables.Load(name)
        Dim requestId As Integer = CInt(Args(0)), resumeId As Integer = CInt(Args(1))
        If DataTables(name).Find("requestId = " & requestId & " And resumeId = " & resumeId) IsNot Nothing Then Return False
        Dim link As Foxtable.DataRow = DataTables(name).AddNew()
        link("requestId") = requestId
        link("resumeId") = resumeId
        link.Save()
        Return True
    End Function
End Module
