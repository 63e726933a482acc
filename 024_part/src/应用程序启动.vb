Option Compare Text
Imports Foxtable

''' <summary>The application's start: the host calls ApplicationOpen when the application opens, after the sign-in.</summary>
Public Module 应用程序启动

    ''' <summary>Sets the signed-in user's session values from the employee record (员工编号 = the sign-in name)
    ''' and joins the main window's tab bar, tray icon and tray menu to their handlers.</summary>
    Public Sub ApplicationOpen()
        Dim staff As Foxtable.DataRow = FindTable(DtSourceOne, "基础档案_员工", "*", "1 = 1").Find("员工编号 = '" & Replace(User.Name, "'", "''") & "'")
        _UserID = staff("员工编号")
        _UserName = staff("员工姓名")
        _UserRole = staff("角色")
        _初始加载权限 = staff("授权")
        _UserLogtime = Now

        Dim tabs As C1.Win.C1Command.C1DockingTab = BaseMainForm.Controls("FormTab")
        AddHandler tabs.MouseDoubleClick, AddressOf FormTab_MouseDoubleClick
        AddHandler tabs.TabPageClosing, AddressOf FormTab_TabPageClosing
        AddHandler tabs.SelectedIndexChanged, AddressOf FormTab_SelectedIndexChanged
        cms.Items.Add("Menu1", Nothing, AddressOf Menu1_Click)
        nfi.ContextMenuStrip = cms
        nfi.Icon = SystemIcons.Application
        AddHandler nfi.DoubleClick, AddressOf ICON_DoubleClick
        nfi.Visible = True
    End Sub
End Module
