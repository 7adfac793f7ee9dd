''' <summary>
''' 打开加密工程时输入密码：与 YZMM 相同时 mmzqyf = True，SoKEY 取这个密码（工程数据用它加密）；
''' 取消或关闭时 mmzqyf = False，调用者不再打开。
''' </summary>
Public Class Dialogmm

    Private Sub Dialogmm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Not Me.Visible Then Exit Sub
        TextBox1.Text = ""
        TextBox1.Focus()
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If TextBox1.Text = YZMM Then
            mmzqyf = True
            SoKEY = YZMM
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Else
            MsgBox("密码不对，请重新输入。", vbExclamation)
            TextBox1.SelectAll()
            TextBox1.Focus()
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Dialogmm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult <> System.Windows.Forms.DialogResult.OK Then mmzqyf = False
    End Sub
End Class
