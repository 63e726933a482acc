' Copies five fields from a row clicked in the 操作 column into same-named controls on an open edit
' form, then confirms and closes the clicked form.
Option Compare Text
Imports System
Imports Foxtable
Imports Foxtable.Entities
Imports System.Windows.Forms


Public Module UserCode
    Sub Click(ByVal e As Foxtable.RowColEventArgs)
        ' Each name is both the row's column and the target control's name.
        Dim strArra() As String = {"bankNum", "companyName",
        "bankType", "bank", "familyPerson"}
        Dim i As Integer
        If e.Col.Name = "操作" Then
            ' If the edit form is closed, the click does nothing.
            If Forms("销售模块_特殊单据费用管理_新增编辑").Opened Then
                For i = 0 To strArra.Length - 1
                    Forms("销售模块_特殊单据费用管理_新增编辑").Controls(strArra(i)).Value = e.Row(strArra(i))
                Next

                MessageBox.Show("应用成功！")

                e.Form.Close()
            End If
        End If
    End Sub
End Module
