' Builds a permission key from the first table's current row, loads rows of the second table whose
' 权限集 contains it, and writes a generated permission-check script into TextBox1. Option Compare
' Text makes the empty-string tests case-insensitive.
Option Compare Text
Imports Foxtable
Public Module UserCode

    Public Sub Click(ByVal e As RowColEventArgs)
        Dim ZL As String = Tables(e.Form.Name & "_Table1").Current("分组")
        Dim MK As String = Tables(e.Form.Name & "_Table1").Current("模块")
        Dim CK As String = Tables(e.Form.Name & "_Table1").Current("窗口")
        Dim ZZ As String = Tables(e.Form.Name & "_Table1").Current("权限")
        Dim QXj As String
        Dim M As String
      
        ' A key forms only when the filled fields are a leading run. For example, ZL="A", MK="B"
        ' with the rest empty gives 【A_B】, while MK empty but CK filled leaves QXj Nothing, so the
        ' Sub exits.
        If ZL <> "" And MK <> "" And CK <> "" And ZZ <> "" Then
            QXj="【"& ZL & "_"& MK & "_"& CK &"_"& ZZ &"】"
        End If
        If ZL <> "" And MK <> "" And CK <> "" And ZZ = "" Then
            QXj="【"& ZL & "_"& MK & "_"& CK &"】"
        End If
        If ZL <> "" And MK <> "" And CK = "" And ZZ = "" Then
            QXj="【"& ZL & "_"& MK &"】"
        End If
        If ZL <> "" And MK = "" And CK = "" And ZZ = "" Then
            QXj="【"& ZL &"】"
        End If
        If QXj Is Nothing Then
            Exit Sub
        End If

        ' Single quotes are doubled so the key stays inside the quoted LIKE pattern.
        Tables(e.Form.Name & "_Table2").DataTable.LoadFilter = " 权限集 like '%" & Replace(QXj, "'", "''") & "%' "
        Tables(e.Form.Name & "_Table2").DataTable.Load(True, Nothing)


        ' The script passes the bare key, such as A_B, without the brackets.
        QXj=QXj.Replace("】","")
         QXj=QXj.Replace("【","")
        ' Chr(34) adds the double quotes around the string literals in the generated code.
        M = "If Functions.Execute(" & Chr(34) & "ZMQX" & Chr(34) & "," & Chr(34) & QXj & Chr(34) & ") then"
        M = M & vbCrLf & "Forms(" & Chr(34) & CK & Chr(34) & ").open"
        M = M & vbCrLf & "Forms(" & Chr(34) & CK & Chr(34) & ").show"
        M = M & vbCrLf & "else"
        M = M & vbCrLf & "messagebox.show(" & Chr(34) & "您没有执行该项操作的权限!" & Chr(34) & ")"
        M = M & vbCrLf & "end if"


        e.Form.Controls("TextBox1").text = M

    End Sub

End Module
