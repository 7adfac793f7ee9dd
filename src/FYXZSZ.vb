''' <summary>
''' Button1 stores CheckBox1's state in fyxssp (-1 when checked, 0 when not) and closes the form.
''' </summary>
Public Class FYXZSZ
    Public fyxssp As Short

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        fyxssp = CheckBox1.Checked
        Me.Close()
    End Sub
End Class
