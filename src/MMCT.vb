''' <summary>
''' Password dialog. With CheckBox1 clear, it accepts TextBox1 only at exactly 8 characters with
''' TextBox2 matching, stores Safer's result in FrmMAIN.RJCSGRID cell (8, 2) and the plain text in
''' MM; otherwise it empties that cell.
''' </summary>
Public Class MMCT

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        On Error Resume Next
        If CheckBox1.Checked = False Then
            If Len(TextBox1.Text) <> 8 Then
                MsgBox("对不起，密码需要8位", vbInformation)
                Exit Sub

            End If
            If TextBox2.Text = TextBox1.Text Then
                FrmMAIN.RJCSGRID.Cell(8, 2).Text = Safer(TextBox1.Text, mGetString_mStrsmmmm())
                MM = TextBox1.Text
                Me.Close()
                Me.Dispose()
            Else
                MsgBox("您输入的2次密码不对。请重新输入。", vbExclamation)
            End If

        Else
            FrmMAIN.RJCSGRID.Cell(8, 2).Text = ""
            Me.Close()
            Me.Dispose()
        End If
    End Sub

    Private Sub MMCT_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Close raises this event, so the form is disposed here before Button1_Click's own Dispose
        ' call.
        Call Dispose()
    End Sub
End Class
