''' <summary>
''' Copies the clicked row's realname and doctor_id into four text controls on the event's form,
''' each value into two controls.
''' </summary>
Public Module UserCode

Public Sub Click(ByVal e As Foxtable.RowColEventArgs)
    e.Form.Controls("doctorName").text = e.Row("realname")
    e.Form.Controls("doctorId1").text = e.Row("doctor_id")
    e.Form.Controls("doctorId").text = e.Row("doctor_id")
    e.Form.Controls("textBox1").text = e.Row("realname")
End Sub

End Module
