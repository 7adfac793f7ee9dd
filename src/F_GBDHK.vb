''' <summary>
''' GBBBC sets GBLX to 1 and GBDBBC sets it to 2, and each closes the form; Button1 closes it
''' without touching GBLX.
''' </summary>
Public Class F_GBDHK

    Private Sub GBBBC_Click(sender As Object, e As EventArgs) Handles GBBBC.Click
        GBLX = 1
        Me.Close()
    End Sub

    Private Sub GBDBBC_Click(sender As Object, e As EventArgs) Handles GBDBBC.Click
        GBLX = 2
        Me.Close()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
End Class
