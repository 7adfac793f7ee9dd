Public Class F_QDCZ

Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
  On Error Resume Next

  ' Resumes at row CZ; saving the row after a hit lets the next click skip past it (a hit on the
  ' last row starts the next click at row 1 again).
  For i = CZ To FXMQD.GridM.Rows - 1
    If (InStr(1, FXMQD.GridM.Cell(i, 6).Text, TextBox1.Text) <> 0) Then
      FXMQD.GridM.Cell(i, 6).SetFocus()
      CZ = i Mod (FXMQD.GridM.Rows - 1) + 1
      Exit Sub
    End If
    If (i = FXMQD.GridM.Rows - 1) Then
      CZ = 1 '如果是最后一行，下次查找从第一行开始
    End If
  Next
End Sub

End Class
