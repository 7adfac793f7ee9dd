''' <summary>
''' Grid1 gets its layout from a saved grid file, cx fills it from the FCLK.GRID1 rows whose
''' column-1 text matches, and Button1 writes its values back to those same rows before the form
''' closes. Columns 2–4 map one to one, and local column 5 pairs with FCLK column 7. Local column 6
''' is read from FCLK column 8 but written to the 含税价 column.
''' </summary>
Public Class CLLDJXG

    Public Sub New()
        ' 此调用是设计器所必需的。
        InitializeComponent()

        With Grid1
            .OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\工料机2.FLX")
        End With

        ' 在 InitializeComponent() 调用之后添加任何初始化。
    End Sub
    Public Sub cx()

        ' Both loops start at 1, so row 0 of each grid is skipped, and the Exit For means only the
        ' first matching FCLK row is used.
        For i = 1 To Grid1.Rows - 1
            For j = 1 To FCLK.GRID1.Rows - 1
                If FCLK.GRID1.Cell(j, 1).Text = Grid1.Cell(i, 1).Text Then
                    Grid1.Cell(i, 2).Text = FCLK.GRID1.Cell(j, 2).Text
                    Grid1.Cell(i, 3).Text = FCLK.GRID1.Cell(j, 3).Text
                    Grid1.Cell(i, 4).Text = FCLK.GRID1.Cell(j, 4).Text
                    Grid1.Cell(i, 5).Text = FCLK.GRID1.Cell(j, 7).Text
                    Grid1.Cell(i, 6).Text = FCLK.GRID1.Cell(j, 8).Text
                    Exit For
                End If
            Next
        Next
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        With Grid1
            For i = 1 To .Rows - 1
                For j = 1 To FCLK.GRID1.Rows - 1
                    If FCLK.GRID1.Cell(j, 1).Text = .Cell(i, 1).Text Then
                        FCLK.GRID1.Cell(j, 2).Text = .Cell(i, 2).Text
                        FCLK.GRID1.Cell(j, 3).Text = .Cell(i, 3).Text
                        FCLK.GRID1.Cell(j, 4).Text = .Cell(i, 4).Text
                        FCLK.GRID1.Cell(j, 7).Text = .Cell(i, 5).Text
                        ' This column is found by its header text, not fixed at column 8 as in cx.
                        FCLK.GRID1.Cell(j, GRID_COL("含税价")).Text = .Cell(i, 6).Text
                        Exit For
                    End If
                Next
            Next
        End With
        ' Closes only after every match is written back; Close ends the dialog before it is
        ' disposed, so the windows behind it are enabled again.
        Me.Close()
        Me.Dispose()

    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' Unchecking leaves FrmMAIN.CheckBox6 as it was.
        If CheckBox1.Checked = True Then
            FrmMAIN.CheckBox6.Checked = False
        End If
    End Sub
End Class
