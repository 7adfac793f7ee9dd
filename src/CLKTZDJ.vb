''' <summary>
''' Multiplies the tax-inclusive price of qualifying material rows in FCLK.GRID1 by the factor in
''' NumericUpDown1, rounds it to two decimals, then closes and disposes the form.
''' </summary>
Public Class CLKTZDJ

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        With FCLK.GRID1
            For i = 1 To .Rows - 1
                If DM.gljfl(.Cell(i, 1).Text) = 20 And .Cell(i, GRID_COL("引用类别")).Text = "" And .Cell(i, GRID_COL("暂定材料")).Text = "" And Not (.Cell(i, GRID_COL("材料分类")).Text = "电") And Not (.Cell(i, GRID_COL("材料分类")).Text = "风") And Not (.Cell(i, GRID_COL("材料分类")).Text = "水") Then
                    If .Cell(i, GRID_COL("含税价")).Text <> "" Then
                        ' While column 10's Tag is empty, the unscaled price is first saved in
                        ' column 8's Tag.
                        If Not (.Cell(i, GRID_COL("含税价")).Text = "") And .Cell(i, 10).Tag = "" Then

                            .Cell(i, 8).Tag = .Cell(i, GRID_COL("含税价")).DoubleValue
                        End If
                        ' Example: 12.345 at factor 1.1 gives 13.5795, which is stored as 13.58.
                        .Cell(i, GRID_COL("含税价")).Text = Math.Round(.Cell(i, GRID_COL("含税价")).DoubleValue * NumericUpDown1.Value, 2)
                    End If
                End If
            Next
        End With
        Me.Close()
        Me.Dispose()
    End Sub
End Class
