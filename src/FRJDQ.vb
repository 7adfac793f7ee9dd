''' <summary>
''' On load, GSYS = 1 shows only the first panel and preselects the radio button whose text matches
''' RJDQ; otherwise only the second panel shows. Button2 saves the checked button's text into RJDQ,
''' and both buttons close the form.
''' </summary>
Public Class FRJDQ

    Private Sub FRJDQ_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If GSYS = 1 Then
            SplitContainer1.Panel1Collapsed = False
            SplitContainer1.Panel2Collapsed = True
            If RJDQ = "通用" Then
                RadioButton1.Checked = True
            ElseIf RJDQ = "义乌" Then
                RadioButton2.Checked = True
            End If
        Else
            SplitContainer1.Panel2Collapsed = False
            SplitContainer1.Panel1Collapsed = True
        End If

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim T_RadB As RadioButton
        ' Each control in GroupBox1 is treated as a RadioButton; if none is checked, RJDQ keeps
        ' its earlier value.
        For Each T_RadB In GroupBox1.Controls
            If T_RadB.Checked = True Then RJDQ = T_RadB.Text
        Next
        Me.Close()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
End Class
