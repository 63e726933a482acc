Option Compare Text
Imports Foxtable

''' <summary>The application's window functions, called through Functions.Execute.</summary>
Public Module 窗口函数
    Private lastClick As Date

    ''' <summary>Guards against repeated clicks: True when called again within a second (or Args(0) seconds) of the previous call.</summary>
    Public Function ZM禁止连击(ByVal ParamArray Args() As Object) As Object
        Dim span As TimeSpan = Date.Now - lastClick
        ' The time is kept on every call, so each click is compared with the one right before it.
        lastClick = Date.Now
        Return span.TotalSeconds < If(Args.Length > 0, CDbl(Args(0)), 1)
    End Function

    ''' <summary>Opens a window: Args(0) the form's name, Args(1) 1 when the current page closes as it opens.</summary>
    Public Function 打开窗口通用方法(ByVal ParamArray Args() As Object) As Object
        Dim current As Foxtable.WinForm.Form = Forms.ActiveForm
        Forms(CStr(Args(0))).Show()
        If CInt(Args(1)) = 1 AndAlso current IsNot Nothing AndAlso current IsNot Forms(CStr(Args(0))) Then current.Close()
        Return Nothing
    End Function

    ''' <summary>Before a form opens, closes the form that holds the named table, so a form left open is loaded afresh.</summary>
    Public Function 进入前关闭表格(ByVal ParamArray Args() As Object) As Object
        For Each t As Foxtable.Table In Tables
            If t.Name = CStr(Args(0)) AndAlso t.Form IsNot Nothing AndAlso t.Form.Opened Then t.Form.Close()
        Next
        Return Nothing
    End Function

    ''' <summary>Asks the user to confirm Args(0): True when confirmed.</summary>
    Public Function 按钮确定(ByVal ParamArray Args() As Object) As Object
        Return MessageBox.Show(CStr(Args(0)), "提示", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.OK
    End Function
End Module
