' Toggles whether Panel1 of SplitContainer2 is collapsed, then relabels the sender so its text
' names what the next toggle will do: show or hide the sidebar.
Imports Foxtable
Partial Public Module UserCode
    Sub AgpfXIeDwnQQOUeng(ByVal e As Foxtable.ControlEventArgs)
        With CType(e.Form.Controls("SplitContainer2"), Foxtable.WinForm.SplitContainer)
            If .Panel1.Collapsed = True Then
                .Panel1.Collapsed = False
                e.Sender.text = "隐藏边栏"
            Else
                e.Sender.text = "显示边栏"
                .Panel1.Collapsed = True
            End If

        End With
    End Sub

End Module
