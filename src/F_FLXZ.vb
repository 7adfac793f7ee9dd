''' <summary>
''' Dialog for picking a rate name: the grid layout comes from a file and is filled with a no-charge
''' entry plus the rate names held in FFLK.BG_FL. Column 2 works as a single-choice mark. A
''' double-click takes the clicked row at once, Button1 takes the marked row, and both write the
''' name into F_TQDE.ComboBox4, then close and dispose the form.
''' </summary>
Public Class F_FLXZ
    Sub New()
        InitializeComponent()
        Grid1.OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\费率选择.FLX")
        Grid1.Cell(0, 1).Text = "费率名称"
    End Sub
    Private Sub F_FLXZ_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next
        With Grid1
            .AutoRedraw = False
            .Rows = 1
            .AddItem("不计费", True)
            ' Rows of FFLK.BG_FL below index 3 are skipped; its rate names are read from row 3
            ' onward.
            For i = 3 To FFLK.BG_FL.Rows - 1
                .AddItem(FFLK.BG_FL.Cell(i, 1).Text, True)
            Next
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub
    Private Sub Grid1_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Grid1.Click
        With Sender
            If .ActiveCell.Col = 2 Then
                ' Clearing column 2 on every row but the clicked one leaves at most the clicked
                ' row marked.
                For i = 1 To .Rows - 1
                    If i = .ActiveCell.Row Then
                    Else
                        .Cell(i, 2).Text = ""
                    End If
                Next
            End If
        End With
    End Sub
    Private Sub Grid1_DoubleClick(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Grid1.DoubleClick
        If Grid1.ActiveCell.Row > 0 Then
            F_TQDE.ComboBox4.Text = Grid1.Cell(Grid1.ActiveCell.Row, 1).Text
        End If
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        With Grid1
            For i = 1 To .Rows - 1
                ' If several rows held "1", the last one in grid order wins.
                If .Cell(i, 2).Text = "1" Then
                    F_TQDE.ComboBox4.Text = .Cell(i, 1).Text
                End If
            Next
        End With
        Me.Close()
        Me.Dispose()
    End Sub
End Class
