''' <summary>
''' 软件注册：这里没有注册服务器，注册总是不成功，什么也不写。
''' </summary>
Public Class F_ZHUCHE

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        MsgBox("无法连接注册服务器，注册没有成功。", vbExclamation)
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub
End Class
