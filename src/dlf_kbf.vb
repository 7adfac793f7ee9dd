''' <summary>
''' Fills a cost sheet (Grid1) with length and quantity from the active row of FXMQD.GridM and keeps
''' their product current as cells change. Button1 writes length, quantity, product and a source tag
''' back to that same row, then closes. Grid2 and Grid3 only show reference tables. Loading and
''' write-back each read GridM's active row when they run, so they reach the same row only if it
''' stays selected.
''' </summary>
Public Class dlf_kbf

Private Sub dlf_kbf_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
  With Grid1
    .OpenFile(Application.StartupPath & "\FLEXGRID\浙江水利\独立费用\开办费.FLX") '打开文件
    If (RunOnVista = True) Then .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.UseXPStyle '对于VISTA纠正修改行列头底色
    .Cell(1, 2).Text = FXMQD.GridM.Cell(FXMQD.GridM.ActiveCell.Row, 12).Text '转入长度
    .Cell(2, 2).Text = FXMQD.GridM.Cell(FXMQD.GridM.ActiveCell.Row, 15).Text '转入数量
  End With

  With Grid2
    .OpenFile(Application.StartupPath & "\FLEXGRID\浙江水利\独立费用\HELP\开办费.FLX") '打开文件
    If (RunOnVista = True) Then .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.UseXPStyle '对于VISTA纠正修改行列头底色
  End With

   With Grid3
    .OpenFile(Application.StartupPath & "\FLEXGRID\浙江水利\独立费用\HELP\建设单位定员.FLX") '打开文件
    If (RunOnVista = True) Then .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.UseXPStyle '对于VISTA纠正修改行列头底色
  End With
End Sub

Private Sub Grid1_CellChange(ByVal Sender As Object, ByVal e As FlexCell.Grid.CellChangeEventArgs) Handles Grid1.CellChange
On Error Resume Next
With Grid1
' The product is recomputed only when both inputs are non-empty. For example, 3 and 4 give "3×4"
' in row 3 and 12 in row 4.
If (.Cell(1, 2).Text <> "") And (.Cell(2, 2).Text <> "") Then
   .Cell(3, 2).Text = .Cell(1, 2).Text & "×" & .Cell(2, 2).Text
   .Cell(4, 2).Text = .Cell(1, 2).DoubleValue * .Cell(2, 2).DoubleValue
End If
End With
End Sub

Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
  On Error Resume Next
  FXMQD.GridM.Cell(FXMQD.GridM.ActiveCell.Row, 12).Text = Grid1.Cell(1, 2).Text '长度
  FXMQD.GridM.Cell(FXMQD.GridM.ActiveCell.Row, 15).Text = Grid1.Cell(2, 2).Text '数量
  FXMQD.GridM.Cell(FXMQD.GridM.ActiveCell.Row, 17).Text = Grid1.Cell(4, 2).Text '合价
  FXMQD.GridM.Cell(FXMQD.GridM.ActiveCell.Row, 24).Text = "费[1-1]" '费用来源
  Me.Close()
End Sub

End Class
