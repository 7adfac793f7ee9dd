' Fills the fee table Grid2 from the quota totals TJ_JRZJGCF and TJ_RGHJ and from the material
' rows of Grid1, then derives a unit price and shows it in Label13 and in the form title. Each of
' the three public routines works down Grid2 from top to bottom. Most rows take a base in column 5
' and a percentage rate in column 4, and write base × rate / 100 into column 6, so later rows read
' amounts that earlier statements have just written and the order of the statements matters. The
' routines differ in how they fill the first rows and in which Grid1 rows they count. jssxsl uses
' one row fewer, so its subtotal, rate and price sit one row higher. Row 1's amount and the
' quantity in the last row's column 5 are read here but never written.
Partial Public Class F_TQDE
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Receives the "current item unit price" text written at the end of each of the three
    ''' calculation routines.
    ''' </summary>
    Friend WithEvents Label13 As System.Windows.Forms.Label

    Public Sub jszjsl()
        ' With Resume Next, a statement that raises an error is skipped. Later rows then read
        ' whatever that cell already held, and the routine still runs to the end and updates the
        ' title.
        On Error Resume Next
        'js类似S5，以后不再注解

        '二、计算主材费、未计价材料费()
        With Grid2
            Dim js1, js2, js3, zj, tmp1, tmp2 As Double
            .Cell(2, 5).Text = Format(TJ_JRZJGCF, "0.00")
            ' Example: a base of 1000 and a rate of 5 in column 4 give 50.00. FormatNumber rounds
            ' to two places, keeps the leading zero, and uses neither parentheses nor digit
            ' grouping.
            .Cell(2, 6).Text = FormatNumber(.Cell(2, 5).DoubleValue * .Cell(2, 4).DoubleValue / 100, 2, True, False, False)

            ' For the two listed quota sets, row 3 is based on TJ_RGHJ alone. Any other set bases
            ' it on row 2's base plus row 2's amount (1000 + 50 = 1050 in the example above).
            Select Case ComboBox1.Text
                Case "浙江水利安装", "03水电安装预算"     '2L 弄清加定额的专业，如果水电安装：单材：直材费*1.0 不计算定材费；序材：序材费*1.0 试计算序材费；
                    .Cell(3, 5).Text = Format(Val(TJ_RGHJ), "0.00")
                    .Cell(3, 6).Text = FormatNumber(.Cell(3, 5).DoubleValue * .Cell(3, 4).DoubleValue / 100, 2, True, False, False)
                Case Else
                    .Cell(3, 5).Text = FormatNumber(.Cell(2, 5).DoubleValue + .Cell(2, 6).DoubleValue, 2, True, False, False)
                    .Cell(3, 6).Text = FormatNumber(.Cell(3, 5).DoubleValue * .Cell(3, 4).DoubleValue / 100, 2, True, False, False)
            End Select
            ' When ComboBox4's text contains "安装", row 3 is forced back to the TJ_RGHJ base,
            ' whatever ComboBox1 selected.
            If InStr(1, ComboBox4.Text, "安装") <> 0 Then   'wK
                .Cell(3, 5).Text = Format(Val(TJ_RGHJ), "0.00")
                .Cell(3, 6).Text = FormatNumber(.Cell(3, 5).DoubleValue * .Cell(3, 4).DoubleValue / 100, 2, True, False, False)
            End If

            ' Row 4's base adds row 2's base to the amounts of rows 2 and 3. In the example, 1000
            ' + 50 + (1050 × rate3 / 100).
            .Cell(4, 5).Text = FormatNumber(.Cell(2, 5).DoubleValue + .Cell(2, 6).DoubleValue + .Cell(3, 6).DoubleValue, 2, True, False, False)     '2K
            .Cell(4, 6).Text = FormatNumber(.Cell(4, 5).DoubleValue * .Cell(4, 4).DoubleValue / 100, 2, True, False, False)

            Dim xcfy As Double = 0 '生产准备费
            Dim zcf As Double = 0 '主材费
            Dim wjjf As Double = 0 '未计价材料费
            Dim sbf As Double = 0 '设备费
            Dim zj2 As Double = 0
            ' Grid1 is read from row 1. Each row's column 9 is sorted by GetBasicType: type 1 adds
            ' to equipment, type 2 to unpriced material, type 3 to main material. Rows of any
            ' other type are ignored.
            For i = 1 To Grid1.Rows - 1   '2G  主材费加入材料区主材费
                Select Case GetBasicType(Grid1.Cell(i, 1).Text)  '181031修改 ,206:设备；209：未计价材料
                    Case 1  '设备
                        sbf += Grid1.Cell(i, 9).DoubleValue   '设备原价
                    Case 2   '未计价
                        wjjf += Grid1.Cell(i, 9).DoubleValue
                    Case 3   '主材
                        zcf += Grid1.Cell(i, 9).DoubleValue '主材费
                        ' A main-material row may also carry an equipment share as text in column
                        ' 9's Tag. Val turns an empty or non-numeric tag into 0.
                        sbf += Val(Grid1.Cell(i, 9).Tag)    '地方主材费的设备费部分
                End Select
            Next
            zj = zcf + wjjf    '主材加未计价材
            '================================================
            If sbf = 0 Then
                ' Equipment goes to row 5 and main plus unpriced material to row 6. A zero total
                ' leaves the cell blank instead of showing 0.00.
                .Cell(5, 6).Text = ""
            Else
                .Cell(5, 6).Text = FormatNumber(sbf, 2, True, False, False)  '170901
            End If
            If zj = 0 Then
                .Cell(6, 6).Text = ""
            Else
                .Cell(6, 6).Text = FormatNumber(zj, 2, True, False, False)   '170901
            End If

            '450
            .Cell(7, 5).Text = FormatNumber(.Cell(1, 6).DoubleValue + .Cell(2, 6).DoubleValue + .Cell(3, 6).DoubleValue + .Cell(4, 6).DoubleValue + .Cell(5, 6).DoubleValue + .Cell(6, 6).DoubleValue, 2, True, False, False)
            '4.5
            .Cell(7, 6).Text = FormatNumber(.Cell(7, 5).DoubleValue * .Cell(7, 4).DoubleValue / 100, 2, True, False, False)
            ' zj holds the row 7 subtotal (the amounts of rows 1–6) plus its own fee, unrounded.
            ' It becomes the common base of rows 8–10.
            zj = .Cell(7, 5).DoubleValue + .Cell(7, 6).DoubleValue
            '2N
            .Cell(8, 5).Text = zj
            '6
            .Cell(8, 6).Text = FormatNumber(.Cell(8, 5).DoubleValue * .Cell(8, 4).DoubleValue / 100, 2, True, False, False)   '2O
            ' With CheckBox8 on FFLK checked, row 9's base also takes in row 8's amount; otherwise
            ' row 9 is based on zj alone.
            If FFLK.CheckBox8.Checked Then   'WJTJC  142
                .Cell(9, 5).Text = zj + .Cell(8, 6).DoubleValue
            Else
                .Cell(9, 5).Text = zj
            End If
            '61
            .Cell(9, 6).Text = FormatNumber(.Cell(9, 5).DoubleValue * .Cell(9, 4).DoubleValue / 100, 2, True, False, False)
            ' CheckBox9 does the same for row 10, adding row 9's amount. Both checkboxes stack on
            ' the same zj, not on each other's base.
            If FFLK.CheckBox9.Checked Then   'WJTJC  142
                .Cell(10, 5).Text = zj + .Cell(9, 6).DoubleValue
            Else
                .Cell(10, 5).Text = zj
            End If
            '6.2
            .Cell(10, 6).Text = FormatNumber(.Cell(10, 5).DoubleValue * .Cell(10, 4).DoubleValue / 100, 2, True, False, False)
            '4.9
            .Cell(11, 4).Text = TextBox7.Text
            ' Row 11's base sums the amounts of rows 1–10 and is written unrounded.
            .Cell(11, 5).Text = .Cell(1, 6).DoubleValue + .Cell(2, 6).DoubleValue + .Cell(3, 6).DoubleValue + .Cell(4, 6).DoubleValue + .Cell(5, 6).DoubleValue + .Cell(6, 6).DoubleValue + .Cell(7, 6).DoubleValue + .Cell(8, 6).DoubleValue + .Cell(9, 6).DoubleValue + .Cell(10, 6).DoubleValue
            ' Row 11's rate comes straight from TextBox7 and is applied as a multiplier, not as a
            ' percentage. A rate of 1.05 on 2000 gives 2100.00.
            .Cell(11, 6).Text = FormatNumber(.Cell(11, 5).DoubleValue * .Cell(11, 4).DoubleValue, 2, True, False, False)

            '2X
            .Cell(12, 6).Text = FormatNumber(.Cell(11, 6).DoubleValue / .Cell(12, 5).DoubleValue, 2, True, False, False)   '2p
            ' The unit price is row 11's amount divided by the quantity already in row 12, column
            ' 5. Label13 and the title show that cell's text as formatted.
            Label13.Text = "当前项目单价:" & .Cell(12, 6).Text
            Me.Text = "套取定额-当前项目单价:" & .Cell(12, 6).Text
        End With
    End Sub
    ''' <summary>
    ''' Fills the same Grid2 layout as jszjsl, but rows 3–5 are built in a different way and every
    ''' Grid1 row counts as equipment.
    ''' </summary>
    Public Sub bbsljs()
        On Error Resume Next
        '计算表齐，第一步表齐，计算基准单价，只含人工费，材料费，机械费,这里，直接用各区的总价相关
        With Grid2
            .Cell(2, 5).Text = Format(Val(TJ_JRZJGCF), "0.00")
            .Cell(2, 6).Text = FormatNumber(.Cell(2, 5).DoubleValue * .Cell(2, 4).DoubleValue / 100, 2, True, False, False)

            ' For the three listed installation quota sets, rows 3 and 4 are both based on
            ' TJ_RGHJ. Otherwise row 3 is based on TJ_JRZJGCF, and row 4 on TJ_JRZJGCF plus the
            ' amounts of rows 2 and 3.
            If ComboBox1.Text = "02部水安装预算" Or ComboBox1.Text = "02部水安装概算" Or ComboBox1.Text = "浙江水利安装" Then ''说明加的定额是安装定额，只需要人工费要加
                .Cell(3, 5).Text = Format(Val(TJ_RGHJ), "0.00")
                .Cell(3, 6).Text = FormatNumber(.Cell(3, 5).DoubleValue * .Cell(3, 4).DoubleValue / 100, 2, True, False, False)
            Else
                .Cell(3, 5).Text = Format(Val(TJ_JRZJGCF), "0.00")
                .Cell(3, 6).Text = FormatNumber(.Cell(3, 5).DoubleValue * .Cell(3, 4).DoubleValue / 100, 2, True, False, False)
            End If
            ' The "安装" check on ComboBox4 overrides only row 3 here. Row 4 still follows the
            ' ComboBox1 test below.
            If InStr(1, ComboBox4.Text, "安装") <> 0 Then   'wK
                .Cell(3, 5).Text = Format(Val(TJ_RGHJ), "0.00")
                .Cell(3, 6).Text = FormatNumber(.Cell(3, 5).DoubleValue * .Cell(3, 4).DoubleValue / 100, 2, True, False, False)
            End If
            ''================================================

            If ComboBox1.Text = "02部水安装预算" Or ComboBox1.Text = "02部水安装概算" Or ComboBox1.Text = "浙江水利安装" Then ''说明加的定额是安装定额，只需要人工费要加
                .Cell(4, 5).Text = Format(Val(TJ_RGHJ), "0.00")
                .Cell(4, 6).Text = FormatNumber(.Cell(4, 5).DoubleValue * .Cell(4, 4).DoubleValue / 100, 2, True, False, False)
            Else
                .Cell(4, 5).Text = FormatNumber(Val(TJ_JRZJGCF) + .Cell(2, 6).DoubleValue + .Cell(3, 6).DoubleValue, 2, True, False, False)
                .Cell(4, 6).Text = FormatNumber(.Cell(4, 5).DoubleValue * .Cell(4, 4).DoubleValue / 100, 2, True, False, False)
            End If
            ' Row 5 is always based on TJ_JRZJGCF plus the amounts of rows 2–4, so it builds on
            ' whichever branch set rows 3 and 4.
            .Cell(5, 5).Text = FormatNumber(Val(TJ_JRZJGCF) + .Cell(2, 6).DoubleValue + .Cell(3, 6).DoubleValue + .Cell(4, 6).DoubleValue, 2, True, False, False)
            .Cell(5, 6).Text = FormatNumber(.Cell(5, 5).DoubleValue * .Cell(5, 4).DoubleValue / 100, 2, True, False, False)

            Dim xcfy, sbf, zj As Double
            sbf = 0
            ' Column 9 of each Grid1 row from row 1 on is added with no type test. The total goes
            ' to row 6, or leaves it blank when it is zero.
            For i = 1 To Grid1.Rows - 1  '2G
                sbf += Grid1.Cell(i, 9).DoubleValue
            Next
            If sbf = 0 Then
                .Cell(6, 6).Text = ""
            Else
                .Cell(6, 6).Text = FormatNumber(sbf, 2, True, False, False)  '170901
            End If
            .Cell(7, 5).Text = FormatNumber(.Cell(1, 6).DoubleValue + .Cell(2, 6).DoubleValue + .Cell(3, 6).DoubleValue + .Cell(4, 6).DoubleValue + .Cell(5, 6).DoubleValue + .Cell(6, 6).DoubleValue, 2, True, False, False)
            .Cell(7, 6).Text = FormatNumber(.Cell(7, 5).DoubleValue * .Cell(7, 4).DoubleValue / 100, 2, True, False, False)
            ' From here on, the steps match jszjsl: subtotal row 7, the checkbox-dependent rows
            ' 8–10, the multiplier from TextBox7 on row 11, and the unit price on row 12.
            zj = .Cell(7, 5).DoubleValue + .Cell(7, 6).DoubleValue
            .Cell(8, 5).Text = zj
            .Cell(8, 6).Text = FormatNumber(.Cell(8, 5).DoubleValue * .Cell(8, 4).DoubleValue / 100, 2, True, False, False)   '2O

            If FFLK.CheckBox8.Checked Then   'WJTJC  142
                .Cell(9, 5).Text = zj + .Cell(8, 6).DoubleValue
            Else
                .Cell(9, 5).Text = zj
            End If
            .Cell(9, 6).Text = FormatNumber(.Cell(9, 5).DoubleValue * .Cell(9, 4).DoubleValue / 100, 2, True, False, False)
            If FFLK.CheckBox9.Checked Then   'WJTJC  142
                .Cell(10, 5).Text = zj + .Cell(9, 6).DoubleValue            '2O
            Else
                .Cell(10, 5).Text = zj            '2O
            End If
            .Cell(10, 6).Text = FormatNumber(.Cell(10, 5).DoubleValue * .Cell(10, 4).DoubleValue / 100, 2, True, False, False)
            .Cell(11, 4).Text = TextBox7.Text
            .Cell(11, 5).Text = .Cell(1, 6).DoubleValue + .Cell(2, 6).DoubleValue + .Cell(3, 6).DoubleValue + .Cell(4, 6).DoubleValue + .Cell(5, 6).DoubleValue + .Cell(6, 6).DoubleValue + .Cell(7, 6).DoubleValue + .Cell(8, 6).DoubleValue + .Cell(9, 6).DoubleValue + .Cell(10, 6).DoubleValue
            .Cell(11, 6).Text = FormatNumber(.Cell(11, 5).DoubleValue * .Cell(11, 4).DoubleValue, 2, True, False, False)
            'G6 : 计算出基准单位,1滚水坝2重力坝3溢洪道,'D5 :基准工程量单位
            .Cell(12, 6).Text = FormatNumber(.Cell(11, 6).DoubleValue / .Cell(12, 5).DoubleValue, 2, True, False, False)   '2p
            Label13.Text = "当前项目单价:" & .Cell(12, 6).Text
            Me.Text = "套取定额-当前项目单价:" & .Cell(12, 6).Text
        End With
    End Sub
    ''' <summary>
    ''' A shorter layout in which one material row replaces the separate equipment and material
    ''' rows, so the subtotal sits on row 6 and the unit price on row 11.
    ''' </summary>
    Public Sub jssxsl()
        On Error Resume Next
        'js类似S5，以后不再注解
        '二、计算主材费、未计价材料费()
        With Grid2
            Dim js1, js2, js3, zj As Double
            .Cell(2, 5).Text = Format(TJ_JRZJGCF, "0.00")
            .Cell(2, 6).Text = FormatNumber(.Cell(2, 5).DoubleValue * .Cell(2, 4).DoubleValue / 100, 2, True, False, False)

            ' Only the "机械土石方工程" work type bases row 3 on row 2's base plus its amount. Every
            ' other ComboBox4 text uses TJ_RGHJ.
            Select Case ComboBox4.Text
                Case "机械土石方工程"     '2L 弄清加定额的专业，如果水电安装：单材：直材费*1.0 不计算定材费；序材：序材费*1.0 试计算序材费；
                    .Cell(3, 5).Text = FormatNumber(.Cell(2, 5).DoubleValue + .Cell(2, 6).DoubleValue, 2, True, False, False)
                    .Cell(3, 6).Text = FormatNumber(.Cell(3, 5).DoubleValue * .Cell(3, 4).DoubleValue / 100, 2, True, False, False)
                Case Else
                    .Cell(3, 5).Text = Format(Val(TJ_RGHJ), "0.00")
                    .Cell(3, 6).Text = FormatNumber(.Cell(3, 5).DoubleValue * .Cell(3, 4).DoubleValue / 100, 2, True, False, False)
            End Select
            .Cell(4, 5).Text = FormatNumber(.Cell(2, 5).DoubleValue + .Cell(2, 6).DoubleValue + .Cell(3, 6).DoubleValue, 2, True, False, False)   '2K
            .Cell(4, 6).Text = FormatNumber(.Cell(4, 5).DoubleValue * .Cell(4, 4).DoubleValue / 100, 2, True, False, False)

            Dim xcfy As Double = 0 '生产准备费
            Dim zcf As Double = 0 '主材费
            ' Column 9 of all Grid1 rows from row 1 on is summed with no type test into row 5,
            ' which is left blank when the sum is zero.
            For i = 1 To Grid1.Rows - 1   '2G  主材费加入材料区主材费
                zcf += Grid1.Cell(i, 9).DoubleValue
            Next
            If zcf = 0 Then
                .Cell(5, 6).Text = ""
            Else
                .Cell(5, 6).Text = FormatNumber(zcf, 2, True, False, False)  '170901
            End If

            '450
            .Cell(6, 5).Text = FormatNumber(.Cell(1, 6).DoubleValue + .Cell(2, 6).DoubleValue + .Cell(3, 6).DoubleValue + .Cell(4, 6).DoubleValue + .Cell(5, 6).DoubleValue, 2, True, False, False)
            '4.5
            .Cell(6, 6).Text = FormatNumber(.Cell(6, 5).DoubleValue * .Cell(6, 4).DoubleValue / 100, 2, True, False, False)
            ' zj is the row 6 subtotal (the amounts of rows 1–5) plus its fee, and is the shared
            ' base for rows 7–9 under the same checkbox rules.
            zj = .Cell(6, 5).DoubleValue + .Cell(6, 6).DoubleValue
            '2N
            .Cell(7, 5).Text = zj
            '6
            .Cell(7, 6).Text = FormatNumber(.Cell(7, 5).DoubleValue * .Cell(7, 4).DoubleValue / 100, 2, True, False, False)   '2O
            If FFLK.CheckBox8.Checked Then   'WJTJC  142
                .Cell(8, 5).Text = zj + .Cell(7, 6).DoubleValue
            Else
                .Cell(8, 5).Text = zj
            End If
            '61
            .Cell(8, 6).Text = FormatNumber(.Cell(8, 5).DoubleValue * .Cell(8, 4).DoubleValue / 100, 2, True, False, False)
            If FFLK.CheckBox9.Checked Then   'WJTJC  142
                .Cell(9, 5).Text = zj + .Cell(8, 6).DoubleValue
            Else
                .Cell(9, 5).Text = zj            '2O
            End If
            '6.2
            .Cell(9, 6).Text = FormatNumber(.Cell(9, 5).DoubleValue * .Cell(9, 4).DoubleValue / 100, 2, True, False, False)
            '4.9

            .Cell(10, 4).Text = TextBox7.Text    '2T
            ' Row 10 sums the amounts of rows 1–9. Its amount uses TextBox7 as a plain multiplier,
            ' and row 11 divides that by its own column 5 quantity.
            .Cell(10, 5).Text = .Cell(1, 6).DoubleValue + .Cell(2, 6).DoubleValue + .Cell(3, 6).DoubleValue + .Cell(4, 6).DoubleValue + .Cell(5, 6).DoubleValue + .Cell(6, 6).DoubleValue + .Cell(7, 6).DoubleValue + .Cell(8, 6).DoubleValue + .Cell(9, 6).DoubleValue
            '2X
            .Cell(10, 6).Text = FormatNumber(.Cell(10, 5).DoubleValue * .Cell(10, 4).DoubleValue, 2, True, False, False)
            .Cell(11, 6).Text = FormatNumber(.Cell(10, 6).DoubleValue / .Cell(11, 5).DoubleValue, 2, True, False, False)   '2p
            Label13.Text = "当前项目单价:" & .Cell(11, 6).Text
            Me.Text = "套取定额-当前项目单价:" & .Cell(11, 6).Text
        End With
    End Sub

    ''' <summary>
    ''' Releasing the mouse over ComboBox4 reruns jsdj, so the table is recalculated after the work
    ''' type may have changed.
    ''' </summary>
    Private Sub ComboBox4_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBox4.MouseUp
        jsdj()
    End Sub
End Class
