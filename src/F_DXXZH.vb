''' <summary>
''' After each key release, TextBox2 shows TextBox1's amount converted by Module1.CLDX.DaXie, and is
''' left blank when TextBox1 is empty.
''' </summary>
Public Class F_DXXZH
    Private Sub TextBox1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyUp
        On Error Resume Next
        Me.TextBox2.Text = ""
        Me.TextBox2.Text = Module1.CLDX.DaXie(Me.TextBox1.Text)
        If Me.TextBox1.Text = "" Then
            Me.TextBox2.Text = ""
        End If
    End Sub
End Class
