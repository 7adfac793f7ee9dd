''' <summary>
''' 新版本提示：Label1 当前/最新版本，Label2 说明，TextBox1 更新内容（由 FrmMAIN 的检测更新填写）。
''' </summary>
Public Class UPDATEINFO

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
End Class
