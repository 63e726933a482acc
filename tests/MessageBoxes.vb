Imports System.Reflection
Imports System.Windows.Forms

''' <summary>Closes the modal message boxes a handler shows, answering each one, and keeps their texts.</summary>
Public Module MessageBoxes

    ''' <summary>
    ''' Runs action while a 50 ms timer ticks; the ticks arrive through the modal box's own message
    ''' loop, so each box is read and closed while action is still blocked inside it, and the texts
    ''' come back in the order the boxes were seen.
    ''' </summary>
    Public Function Answer(ByVal action As Action, Optional ByVal result As DialogResult = DialogResult.OK) As List(Of String)
        Dim texts As New List(Of String)
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick,
                Sub()
                    ' ToList takes a snapshot, so setting DialogResult, which ends the modal box,
                    ' never touches the collection being walked.
                    For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                        Dim text As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                        If text IsNot Nothing AndAlso f.Visible Then
                            texts.Add(CStr(text.GetValue(f)))
                            f.DialogResult = result
                        End If
                    Next
                End Sub
            timer.Start()
            action()
        End Using
        Return texts
    End Function
End Module
