' Shows a message with the clicked row's department, staff member or terminal hospital value,
' depending on which column was double-clicked.
Option Compare Text
Imports System
Imports Foxtable
Imports System.Windows.Forms

Public Module UserCode

    Public Sub DoubleClick(ByVal e As Foxtable.RowColEventArgs) '‘单击参数e是所点击的单元格的信息
        ' Option Compare Text makes these name matches case-insensitive; any other column does
        ' nothing.
        Select Case e.Col.Name

            Case "科室名称"
                MessageBox.Show("打开科室" & e.Row("科室名称") & "相关数据窗口")
            Case "市场负责员工"
                MessageBox.Show("打开员工" & e.Row("市场负责员工") & "相关数据窗口")

            Case "终端医院名称"
                MessageBox.Show("打开终端医院" & e.Row("终端医院名称") & "相关数据窗口")

        End Select

    End Sub

End Module
