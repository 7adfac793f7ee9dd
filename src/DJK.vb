''' <summary>
''' Computes an electricity price and, from it, air and water prices for the material list in
''' FCLK.GRID1. The BG_DJJS grid, laid out from a file, holds its inputs in column 3 of fixed rows.
''' jsdj reads those inputs and machine data from FJXK.GRID1, writes a blended price to row 31 and
''' copies it to the electricity row of FCLK.GRID1. fsj reads that price back and, as ComboBox1 and
''' ComboBox2 select, either fills the air and water rows by formula or hands the work to FFJK.jsfj
''' or FSJK.jssj.
''' </summary>
Public Class DJK
    ''' <summary>
    ''' Water price last derived by fsj from the electricity price, rounded to three decimals before
    ''' it is written to the water row.
    ''' </summary>
    Private sj As Double
    ''' <summary>
    ''' Air price last derived by fsj from the electricity price, rounded to three decimals before
    ''' it is written to the air row.
    ''' </summary>
    Private fj As Double
    Sub New()

        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
        ' Redraw is off while the layout is loaded and styled, then turned back on with a final
        ' Refresh, so the grid is repainted once with all settings in place.
        With BG_DJJS
            .AutoRedraw = False
            .Refresh()
            ' The row positions that jsdj reads and writes come from this layout file, found under
            ' the program's start folder.
            .OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\电价计算.flx")
            If RunOnVista Then .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.UseXP
            .BackColor1 = System.Drawing.Color.FromArgb(CType((CType(231, Byte)), Integer), CType((CType(235, Byte)), Integer), CType((CType(247, Byte)), Integer))
            .BackColor2 = System.Drawing.Color.FromArgb(CType((CType(239, Byte)), Integer), CType((CType(243, Byte)), Integer), CType((CType(255, Byte)), Integer))
            .GridColor = System.Drawing.Color.FromArgb(CType((CType(148, Byte)), Integer), CType((CType(190, Byte)), Integer), CType((CType(231, Byte)), Integer))
            .SelectionBorderColor = System.Drawing.Color.FromArgb(CType((CType(28, Byte)), Integer), CType((CType(68, Byte)), Integer), CType((CType(230, Byte)), Integer))
            .BackColorSel = System.Drawing.Color.FromArgb(CType((CType(220, Byte)), Integer), CType((CType(240, Byte)), Integer), CType((CType(238, Byte)), Integer))
            .BackColorFixedSel = System.Drawing.Color.FromArgb(CType((CType(173, Byte)), Integer), CType((CType(230, Byte)), Integer), CType((CType(239, Byte)), Integer))
            .DisplayRowNumber = True
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub
    Private Sub DJK_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If RunOnVista Then BG_DJJS.FixedRowColStyle = FlexCell.FixedRowColStyleEnum.UseXP
    End Sub
    ' A drop-down list under Mono raises no TextChanged when its choice changes, so the choice is
    ' handled on SelectedIndexChanged too.
    Private Sub ComboBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.TextChanged, ComboBox1.SelectedIndexChanged
        On Error Resume Next
        ' Main-form tab button 6 is shown only when the air option is exactly the machine-shift
        ' text; this check compares the text untrimmed, unlike the lock check below.
        Select Case ComboBox1.Text
            Case "按照机械台班计算"
                FrmMAIN.TabStripButton6.Visible = True
            Case Else
                FrmMAIN.TabStripButton6.Visible = False
        End Select
        Select Case ComboBox1.Text.Trim
            Case "按照机械台班计算", "按照电价计算风价"
                ' For either computed air option, column 8 of the first 风 row is locked so the
                ' derived price can't be typed over; Exit For means only that first matching row
                ' changes.
                For i = 1 To FCLK.GRID1.Rows - 1
                    If FCLK.GRID1.Cell(i, GRID_COL("材料分类")).Text = "风" Then
                        FCLK.GRID1.Cell(i, 8).Locked = True
                        Exit For
                    End If
                Next i
            Case Else
                For i = 1 To FCLK.GRID1.Rows - 1
                    If FCLK.GRID1.Cell(i, GRID_COL("材料分类")).Text = "风" Then
                        FCLK.GRID1.Cell(i, 8).Locked = False
                        Exit For
                    End If
                Next i
        End Select
    End Sub
    Private Sub ComboBox1_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.DropDownClosed
        ' Re-derives the air and water prices once the list closes on a choice.
        fsj()
    End Sub
    Private Sub ComboBox2_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox2.DropDownClosed
        fsj()
    End Sub
    ''' <summary>
    ''' Does for water what the ComboBox1 handler does for air: it shows tab button 7 and sets the
    ''' lock on column 8 of the first 水 row.
    ''' </summary>
    Private Sub ComboBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.TextChanged, ComboBox2.SelectedIndexChanged
        On Error Resume Next
        Select Case ComboBox2.Text
            Case "按照机械台班计算"
                FrmMAIN.TabStripButton7.Visible = True
            Case Else
                FrmMAIN.TabStripButton7.Visible = False
        End Select
        Select Case ComboBox2.Text.Trim
            Case "按照机械台班计算", "按照电价计算水价"
                For i = 1 To FCLK.GRID1.Rows - 1
                    If FCLK.GRID1.Cell(i, GRID_COL("材料分类")).Text = "水" Then
                        FCLK.GRID1.Cell(i, 8).Locked = True
                        Exit For
                    End If
                Next i
            Case Else
                For i = 1 To FCLK.GRID1.Rows - 1
                    If FCLK.GRID1.Cell(i, GRID_COL("材料分类")).Text = "水" Then
                        FCLK.GRID1.Cell(i, 8).Locked = False
                        Exit For
                    End If
                Next i
        End Select
    End Sub
    Private Sub CheckBox15_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        jsdj()
    End Sub
    Private Sub BG_DJJS_ComboClick(ByVal Sender As System.Object, ByVal e As FlexCell.Grid.ComboClickEventArgs) Handles BG_DJJS.ComboClick
        jsdj()
    End Sub
    Private Sub BG_DJJS_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles BG_DJJS.Click
        jsdj()
    End Sub
    Private Sub BG_DJJS_LeaveCell(ByVal Sender As Object, ByVal e As FlexCell.Grid.LeaveCellEventArgs) Handles BG_DJJS.LeaveCell
        ' Order matters: jsdj writes the new electricity price into FCLK.GRID1, fsj reads it back
        ' to derive air and water, and CLCXJS.Jsjx runs last on the updated list.
        jsdj()
        fsj()
        CLCXJS.Jsjx()
    End Sub
    Private Sub BG_DJJS_ComboDropDown1(ByVal Sender As System.Object, ByVal e As FlexCell.Grid.ComboDropDownEventArgs) Handles BG_DJJS.ComboDropDown
        On Error Resume Next
        ' Rows 9 and 21 are the two machine pickers. Their list is rebuilt on every drop-down from
        ' the FJXK rows marked D in column 14, and each item is column 2 joined to column 3, the
        ' same key that jsdj matches on.
        Select Case e.Row
            Case 9, 21
                BG_DJJS.ComboBox(0).Items.Clear()
                For i = 1 To FJXK.GRID1.Rows - 1
                    If FJXK.GRID1.Cell(i, 14).Text = "D" Then
                        BG_DJJS.ComboBox(0).Items.Add(FJXK.GRID1.Cell(i, 2).Text & FJXK.GRID1.Cell(i, 3).Text)
                    End If
                Next i
        End Select
    End Sub
    Sub jsdj()
        ' A failing statement is skipped and the next one runs, so a missing column or a bad cell
        ' leaves older values in place instead of stopping the calculation.
        On Error Resume Next
        Dim t As Double
        Dim m As Double
        ' Nothing is computed unless RadioButton1 is checked; otherwise the electricity price in
        ' FCLK.GRID1 is left as entered.
        If RadioButton1.Checked = True Then
            With BG_DJJS
                Dim t1 As Double, m1 As Double
                ' Finds the machine named in row 9 and copies its column 8 and column 13 values
                ' into rows 10 and 12; if no name matches, those rows keep their earlier values.
                For i = 1 To FJXK.GRID1.Rows - 1
                    If Trim(FJXK.GRID1.Cell(i, 2).Text & FJXK.GRID1.Cell(i, 3).Text) = Trim(.Cell(9, 3).Text) Then
                        .Cell(10, 3).Text = FJXK.GRID1.Cell(i, 8).Text
                        .Cell(12, 3).Text = FJXK.GRID1.Cell(i, 13).Text
                        Exit For
                    End If
                Next
                ' Does the same lookup for the second machine, named in row 21, and fills rows 22
                ' and 24.
                For i = 1 To FJXK.GRID1.Rows - 1
                    If Trim(FJXK.GRID1.Cell(i, 2).Text & FJXK.GRID1.Cell(i, 3).Text) = Trim(.Cell(21, 3).Text) Then
                        .Cell(22, 3).Text = FJXK.GRID1.Cell(i, 8).Text
                        .Cell(24, 3).Text = FJXK.GRID1.Cell(i, 13).Text
                        Exit For
                    End If
                Next
                ' Row 2 is row 3 divided by the two percentage losses in rows 4 and 5, plus row 6.
                ' For example, 0.5 / ((1 − 0.05) × (1 − 0.10)) + 0.02 = 0.5 / 0.855 + 0.02 ≈
                ' 0.6048, shown as 0.60 with a leading zero and no digit grouping.
                .Cell(2, 3).Text = FormatNumber(.Cell(3, 3).DoubleValue / ((1 - .Cell(4, 3).DoubleValue / 100) * (1 - .Cell(5, 3).DoubleValue / 100)) + .Cell(6, 3).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                ' Module1.XTGZMS selects the divisor: mode 1 multiplies rows 12 to 15, and modes 2
                ' to 5 leave out row 13. Any other value leaves rows 8 and 20 unchanged.
                Select Case Module1.XTGZMS
                    Case 1
                        t = .Cell(10, 3).DoubleValue
                        ' Mode 1 example: row 10 = 100, rows 12 to 15 = 50, 0.8, 1 and 1, and rows
                        ' 16 and 17 = 5 and 0 give m = 50 × 0.8 × 0.95 = 38. Row 8 is then 100 /
                        ' 38 ≈ 2.63 plus rows 11 and 18.
                        m = (.Cell(12, 3).DoubleValue * .Cell(13, 3).DoubleValue * .Cell(14, 3).DoubleValue * .Cell(15, 3).DoubleValue * (1 - .Cell(16, 3).DoubleValue / 100) * (1 - .Cell(17, 3).DoubleValue / 100))
                        .Cell(8, 3).Text = FormatNumber(t / m + .Cell(11, 3).DoubleValue + .Cell(18, 3).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                        If .Cell(8, 3).Text = Double.NaN.ToString() Then .Cell(8, 3).Text = 0
                        t1 = .Cell(22, 3).DoubleValue
                        m1 = (.Cell(24, 3).DoubleValue * .Cell(25, 3).DoubleValue * .Cell(26, 3).DoubleValue * .Cell(27, 3).DoubleValue * (1 - .Cell(28, 3).DoubleValue / 100) * (1 - .Cell(29, 3).DoubleValue / 100))
                        .Cell(20, 3).Text = FormatNumber(t1 / m1 + .Cell(23, 3).DoubleValue + .Cell(30, 3).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                        If .Cell(20, 3).Text = Double.NaN.ToString() Then .Cell(20, 3).Text = 0
                    Case 2, 3, 4, 5
                        t = .Cell(10, 3).DoubleValue
                        m = (.Cell(12, 3).DoubleValue * .Cell(14, 3).DoubleValue * .Cell(15, 3).DoubleValue * (1 - .Cell(16, 3).DoubleValue / 100) * (1 - .Cell(17, 3).DoubleValue / 100))
                        .Cell(8, 3).Text = FormatNumber(t / m + .Cell(11, 3).DoubleValue + .Cell(18, 3).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                        ' When both parts of the division are 0, the result is NaN, which formats
                        ' as the culture's NaN text ("非数字" on Chinese Windows). It is reset to 0
                        ' so that row 31 still sums all three sources.
                        If .Cell(8, 3).Text = Double.NaN.ToString() Then .Cell(8, 3).Text = 0
                        t1 = .Cell(22, 3).DoubleValue
                        m1 = (.Cell(24, 3).DoubleValue * .Cell(26, 3).DoubleValue * .Cell(27, 3).DoubleValue * (1 - .Cell(28, 3).DoubleValue / 100) * (1 - .Cell(29, 3).DoubleValue / 100))
                        .Cell(20, 3).Text = FormatNumber(t1 / m1 + .Cell(23, 3).DoubleValue + .Cell(30, 3).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                        If .Cell(20, 3).Text = Double.NaN.ToString() Then .Cell(20, 3).Text = 0
                End Select
                ' Row 31 blends the three sources by their percentage shares in column 4. For
                ' example, 0.60 at 70, 2.63 at 20 and 1.20 at 10 give 0.42 + 0.526 + 0.12 = 1.066,
                ' shown as 1.07. If either generated price still reads as NaN, only the share from
                ' row 2 counts.
                If .Cell(8, 3).Text <> Double.NaN.ToString() And .Cell(20, 3).Text <> Double.NaN.ToString() Then
                    .Cell(31, 3).Text = FormatNumber(.Cell(2, 3).DoubleValue * .Cell(2, 4).DoubleValue / 100 + .Cell(8, 3).DoubleValue * .Cell(8, 4).DoubleValue / 100 + .Cell(20, 3).DoubleValue * .Cell(20, 4).DoubleValue / 100, 2, TriState.True, TriState.False, TriState.False)
                Else
                    .Cell(31, 3).Text = Math.Round(.Cell(2, 3).DoubleValue * .Cell(2, 4).DoubleValue / 100, 2)
                End If
            End With
            ' Writes the result to the tax-inclusive price of the first 电 row in the material
            ' list, which fsj reads next.
            For i = 1 To FCLK.GRID1.Rows - 1
                If FCLK.GRID1.Cell(i, GRID_COL("材料分类")).Text = "电" Then
                    FCLK.GRID1.Cell(i, GRID_COL("含税价")).Text = BG_DJJS.Cell(31, 3).Text
                    Exit For
                End If
            Next i
            Label1.Text = "当前电价：" & BG_DJJS.Cell(31, 3).Text
        End If
    End Sub
    Sub fsj()
        On Error Resume Next
        Dim dj As Double
        With FCLK.GRID1
            ' Takes the electricity price from the first 电 row. If there is no such row, dj stays
            ' 0 and the formulas below reduce to their constant terms, which gives 0.026 for air.
            For i = 1 To .Rows - 1
                If .Cell(i, GRID_COL("材料分类")).Text = "电" Then dj = .Cell(i, GRID_COL("含税价")).DoubleValue : Exit For
            Next i
        End With
        Select Case ComboBox1.Text
            Case "按照电价计算风价"
                ' Example: dj = 0.8 gives (0.1 + 0.02) × 1.15 + 0.003 = 0.141.
                fj = FormatNumber((dj * 0.125 + 0.02) * 1.15 + 0.003, 3)
                With FCLK.GRID1
                    For i = 1 To .Rows - 1
                        If .Cell(i, GRID_COL("材料分类")).Text = "风" Then
                            .Cell(i, GRID_COL("含税价")).Text = fj
                            Exit For
                        End If
                    Next i
                End With
            Case "按照机械台班计算"
                ' The machine-shift option passes the air price to FFJK.jsfj, and the fixed-value
                ' option leaves the air row as typed.
                FFJK.jsfj()
            Case "自行输入固定值"

        End Select
        Select Case ComboBox2.Text
            Case "按照电价计算水价"
                ' Example: dj = 0.8 gives (0.56 + 0.04) × 1.15 + 0.02 = 0.71.
                sj = FormatNumber((dj * 0.7 + 0.04) * 1.15 + 0.02, 3)
                With FCLK.GRID1
                    For i = 1 To .Rows - 1
                        If .Cell(i, GRID_COL("材料分类")).Text = "水" Then
                            .Cell(i, GRID_COL("含税价")).Text = sj
                            Exit For
                        End If
                    Next i
                End With
            Case "按照机械台班计算"
                FSJK.jssj()
            Case "自行输入固定值"

        End Select
    End Sub
    Private Sub RadioButton1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        ' Locks column 8 of the first 電 row while the computed price is in use and unlocks it for
        ' hand entry otherwise; this handler does not recompute the price itself.
        Select Case RadioButton1.Checked
            Case False
                For i = 1 To FCLK.GRID1.Rows - 1
                    If FCLK.GRID1.Cell(i, GRID_COL("材料分类")).Text = "电" Then FCLK.GRID1.Cell(i, 8).Locked = False : Exit For
                Next i
            Case True
                For i = 1 To FCLK.GRID1.Rows - 1
                    If FCLK.GRID1.Cell(i, GRID_COL("材料分类")).Text = "电" Then FCLK.GRID1.Cell(i, 8).Locked = True : Exit For
                Next i
        End Select
    End Sub
End Class
