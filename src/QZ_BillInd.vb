''' <summary>
''' Edits the text in column 7 of FXMQD's grid active row: loading shows its LF-separated lines in
''' TextBox1, and Button1 writes the edited text back and closes the form.
''' </summary>
Public Class QZ_BillInd

    Private Sub QZ_BillInd_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim smy() As String
        Dim ss As String = ""
        Dim i As Integer

        TextBox1.Text = ""

        ss = FXMQD.GridM.Cell(FXMQD.GridM.ActiveCell.Row, 7).Text
        ' Pieces split on LF are rejoined below with CrLf so the TextBox shows each on its own
        ' line.
        smy = ss.Split(CChar(vbLf))
        For i = 0 To smy.Length - 1
            If i = 0 Then
                TextBox1.Text = Replace(smy(i).ToString, vbLf, "")
            Else
                TextBox1.AppendText(ControlChars.CrLf & Replace(smy(i).ToString, vbLf, ""))
            End If
        Next
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim smy() As String
        Dim i As Integer
        ' Splitting on Cr alone keeps each later piece's leading LF, so concatenating turns
        ' a+CrLf+b back into a+LF+b.
        smy = TextBox1.Text.Split(ControlChars.Cr)

        With FXMQD.GridM
            .Cell(.ActiveCell.Row, 7).Text = ""
            For i = 0 To smy.Length - 1
                .Cell(.ActiveCell.Row, 7).Text = .Cell(.ActiveCell.Row, 7).Text & smy(i)
            Next
        End With
        Me.Close()

    End Sub
End Class
