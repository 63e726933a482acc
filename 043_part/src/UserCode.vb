' Draws a progress bar in each status cell, blocks all cell editing, and restyles the form's
' "_table1" grid whenever the current row changes; Option Compare Text makes the Select Case
' status matching compare as text.
Option Compare Text

Imports System.Drawing
Imports Foxtable
Imports Foxtable.Global

Public Module UserCode


    ''' <summary>
    ''' The bar fills e.Width minus a 2-pixel inset; e.g. width 102 with status 提交 gives
    ''' 100*33.3=3330, integer-divided by 100 to 33 pixels.
    ''' </summary>
    Public Sub DrawCell(ByVal e As Foxtable.DrawCellEventArgs)
        If e.Col.Name = "状态" Then
            Select Case e.Row("状态")
                ' This status gets a one-pixel red marker, while any status not listed draws
                ' nothing.
                Case "暂存"
                    Dim barWidth As Integer
                    barWidth = 1
                    e.Graphics.FillRectangle(Brushes.Red, e.X + 1, e.Y + 1, barWidth, e.Height - 2)
                Case "提交"
                    Dim barWidth As Integer
                    barWidth = (e.Width - 2) * 33.3 \ 100
                    e.Graphics.FillRectangle(Brushes.Red, e.X + 1, e.Y + 1, barWidth, e.Height - 2)
                Case "初审"
                    Dim barWidth As Integer
                    barWidth = (e.Width - 2) * 66.6 \ 100
                    e.Graphics.FillRectangle(Brushes.Red, e.X + 1, e.Y + 1, barWidth, e.Height - 2)
                Case "终审"
                    Dim barWidth As Integer
                    barWidth = (e.Width - 2) * 100 \ 100
                    e.Graphics.FillRectangle(Brushes.Green, e.X + 1, e.Y + 1, barWidth, e.Height - 2)
            End Select
        End If
    End Sub

    Public Sub PrepareEdit(ByVal e As Foxtable.RowColEventArgs)
        ' Cancelling here refuses every edit, so cells stay read-only.
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' The grid is looked up by the form's name plus "_table1", so a table with that name must
    ''' exist.
    ''' </summary>
    Public Sub CurrentChanged(ByVal e As Foxtable.TableEventArgs)
        '设置当前行颜色
        Tables(e.Form.Name + "_table1").DataTable.SysStyles("CurrentRow").BackColor = System.Drawing.Color.SkyBlue
        '变为列表模式
        Tables(e.Form.Name + "_table1").ListMode = True
    End Sub

End Module
