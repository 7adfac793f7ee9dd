''' <summary>
''' 开发设置（只对管理员显示）：查看、修改组价表当前行的清单类型标识（第21列的Tag，电子标导出按它找位置）。
''' </summary>
Public Class KFCDSZ
    Private dqh As Integer

    Private Sub KFCDSZ_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Not Me.Visible Then Exit Sub
        dqh = FXMQD.GridM.ActiveCell.Row
        Label2.Text = "第" & dqh & "行：" & FXMQD.GridM.Cell(dqh, 6).Text
        TextBox1.Text = FXMQD.GridM.Cell(dqh, 21).Tag
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If dqh > 0 Then FXMQD.GridM.Cell(dqh, 21).Tag = TextBox1.Text.Trim
        Me.Close()
    End Sub
End Class
