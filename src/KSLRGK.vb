''' <summary>
''' Computes daily rates for four labour grades, one per column 3 to 6 of a grid loaded from a
''' FlexCell file, and copies them into column 8 of FCLK.GRID1. While CheckBox17 is checked, each
''' click, key press and key release on the grid reruns rgdjjs. The same checkbox shows or hides
''' GroupBox15. Each column reads rows 1 to 5 and 7 to 13 and writes rows 6 and 14.
''' </summary>
Public Class KSLRGK

    Private Sub BG_RGDJJS_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BG_RGDJJS.Load
        If RunOnVista Then BG_RGDJJS.FixedRowColStyle = FlexCell.FixedRowColStyleEnum.Show3D
    End Sub
    Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        With BG_RGDJJS
            .OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\部颁水利人工计算.flx")
            ' rgdjjs only reads and writes columns 3 to 6.
            .Column(0).Visible = False
        End With
    End Sub


    Private Sub BG_RGDJJS_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles BG_RGDJJS.Click
        If CheckBox17.Checked Then rgdjjs()
    End Sub

    Private Sub BG_RGDJJS_KeyPress(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BG_RGDJJS.KeyPress
        If CheckBox17.Checked Then rgdjjs()
    End Sub

    Private Sub BG_RGDJJS_KeyUp(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BG_RGDJJS.KeyUp
        If CheckBox17.Checked Then rgdjjs()
    End Sub
    ''' <summary>
    ''' Each intermediate is rounded to two decimals by FormatNumber before reuse, so later sums add
    ''' rounded values.
    ''' </summary>
    Sub rgdjjs()
        On Error Resume Next
        Dim yhg, yhd, zzf, jbf, qtf, jxg, hsrg, xdf, fxf, gdzc, kczbf, kwqtf, zrgp, jtjz, zzjbs As Double

        With BG_RGDJJS
            For i = 3 To 6
                ' Example: 2 in row 1 and 100 in row 2 give 2 × 100 × 10 × 12 / 251 × 1.068 ≈
                ' 102.12.
                yhg = FormatNumber(.Cell(1, i).DoubleValue * .Cell(2, i).DoubleValue * 10 * 12 / 251 * 1.068, 2)
                yhd = FormatNumber(.Cell(3, i).DoubleValue * 10 * 12 / 251 * 1.068, 2)
                zzf = FormatNumber(.Cell(4, i).DoubleValue * 368 * 0.95 / 251 * 1.068, 2)
                ' Row 5 is scaled by 0.3 when the GCLB value is 枢纽工程, otherwise by 0.2.
                If GetPValuebyCode("GCLB") = "枢纽工程" Then
                    jbf = FormatNumber(.Cell(5, i).DoubleValue * 0.3, 2)
                Else : jbf = FormatNumber(.Cell(5, i).DoubleValue * 0.2, 2)
                End If

                ' Derived from yhg, not read from row 6, then written there; yhg 102.12 gives
                ' 102.12 × 30 / 251 × 0.35 ≈ 4.27.
                qtf = FormatNumber(yhg * 3 * 10 / 251 * 0.35, 2)
                .Cell(6, i).Text = qtf

                hsrg = yhd + zzf + jbf + qtf
                ' Rows 7 to 13 hold percentages of yhg + hsrg; a base of 200 with 5 in row 7 gives
                ' 10.00.
                jtjz = FormatNumber(((yhg + hsrg) * .Cell(7, i).DoubleValue) / 100, 2)
                jxg = FormatNumber(((yhg + hsrg) * .Cell(8, i).DoubleValue) / 100, 2)
                fxf = FormatNumber(((yhg + hsrg) * .Cell(9, i).DoubleValue) / 100, 2)
                gdzc = FormatNumber(((yhg + hsrg) * .Cell(10, i).DoubleValue) / 100, 2)
                zrgp = FormatNumber(((yhg + hsrg) * .Cell(11, i).DoubleValue) / 100, 2)
                kwqtf = FormatNumber(((yhg + hsrg) * .Cell(12, i).DoubleValue) / 100, 2)
                kczbf = FormatNumber(((yhg + hsrg) * .Cell(13, i).DoubleValue) / 100, 2)

                xdf = yhg + hsrg + jtjz + jxg + fxf + gdzc + zrgp + kwqtf + kczbf
                ' The sum is divided by 8 and shown with a leading zero, so a sum of 4 reads 0.50.
                zzjbs = FormatNumber(xdf / 8, 2, TriState.True)
                .Cell(14, i).Text = zzjbs
            Next
        End With
        With FCLK.GRID1
            ' Each search stops at the first matching row in 1 to 100, so later rows with the same
            ' category keep their column 8 value.
            For i = 1 To 100
                If .Cell(i, GRID_COL("材料分类")).Text = "工长" Then
                    .Cell(i, 8).Text = BG_RGDJJS.Cell(14, 3).Text
                    Exit For
                End If
            Next
            For i = 1 To 100
                If .Cell(i, GRID_COL("材料分类")).Text = "高级工" Then
                    .Cell(i, 8).Text = BG_RGDJJS.Cell(14, 4).Text
                    Exit For
                End If
            Next
            For i = 1 To 100
                If .Cell(i, GRID_COL("材料分类")).Text = "中级工" Then
                    .Cell(i, 8).Text = BG_RGDJJS.Cell(14, 5).Text
                    Exit For
                End If
            Next
            For i = 1 To 100
                If .Cell(i, GRID_COL("材料分类")).Text = "初级工" Then
                    .Cell(i, 8).Text = BG_RGDJJS.Cell(14, 6).Text
                    Exit For
                End If
            Next
            ' Takes column 5, the same value given to 中级工.
            For i = 1 To 100
                If .Cell(i, GRID_COL("材料分类")).Text = "中级工(机械)" Then
                    .Cell(i, 8).Text = BG_RGDJJS.Cell(14, 5).Text
                    Exit For
                End If
            Next
        End With
    End Sub
    Private Sub CheckBox17_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox17.CheckedChanged
        GroupBox15.Visible = CheckBox17.Checked
    End Sub

End Class
