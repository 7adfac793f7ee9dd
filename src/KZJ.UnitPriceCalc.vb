' Fills the fee summary grid Grid3, where column 4 holds a rate, column 5 a base and column 6 an
' amount. Each row's base is built from the rounded text of rows above it, so the rows must be
' filled from the top down. Inputs are TJ_JRZJGCF and TJ_RGHJ, column 9 of Grid1's rows, values in
' Grid4, the text of TextBox3 and two check boxes on FFLK. A click on Grid1 and a call to save
' both run jsdedj first. Every method runs under On Error Resume Next, so a failing statement is
' skipped and the later steps still run.
Partial Public Class KZJ
    Inherits System.Windows.Forms.Form

	''' <summary>
	''' For example, a row 2 base of 1000.00 at rate 5 gives 50.00, and each later row is built on
	''' top of figures like these.
	''' </summary>
	Public Sub jszjsl()
		'建筑工程总计
        On Error Resume Next
        Dim dblJine2 As Double
        Dim dblclf As Double
		Dim dblbujjinxianji As Double
		Dim dblshijianji As Double
		Dim dblqita As Double

		With Grid3
			.Cell(2, 5).Text = Format(TJ_JRZJGCF, "0.00")
            ' Column 4 is a percentage, so the amount is base times rate over 100. It is rounded
            ' to two places, with a leading zero and without group separators or parentheses.
            .Cell(2, 6).Text = FormatNumber(.Cell(2, 5).DoubleValue * .Cell(2, 4).DoubleValue / 100, 2, TriState.True, TriState.False, TriState.False)

			' For these two TextBox3 values, row 3's base is TJ_RGHJ. Otherwise it is row 2's base
			' plus row 2's amount.
			If Me.TextBox3.Text = "浙江水利安装" Or Me.TextBox3.Text = "03水电安装预算" Then
				.Cell(3, 5).Text = Format(Val(TJ_RGHJ), "0.00")
                .Cell(3, 6).Text = FormatNumber(.Cell(3, 5).DoubleValue * .Cell(3, 4).DoubleValue / 100, 2, TriState.True, TriState.False, TriState.False)
			Else
                .Cell(3, 5).Text = FormatNumber(.Cell(2, 5).DoubleValue + .Cell(2, 6).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                .Cell(3, 6).Text = FormatNumber(.Cell(3, 5).DoubleValue * .Cell(3, 4).DoubleValue / 100, 2, TriState.True, TriState.False, TriState.False)
			End If

			' This runs after the choice above and overrides it whenever Grid4's cell (1,2)
			' contains 安装, whatever TextBox3 says.
			If InStr(1, Grid4.Cell(1, 2).Text, "安装") <> 0 Then
				.Cell(3, 5).Text = Format(Val(TJ_RGHJ), "0.00")
                .Cell(3, 6).Text = FormatNumber(.Cell(3, 5).DoubleValue * .Cell(3, 4).DoubleValue / 100, 2, TriState.True, TriState.False, TriState.False)
			End If

            ' Row 4's base stacks row 2's base with the amounts of rows 2 and 3, e.g. 1000 + 50 +
            ' 30 = 1080.00.
            .Cell(4, 5).Text = FormatNumber(.Cell(2, 5).DoubleValue + .Cell(2, 6).DoubleValue + .Cell(3, 6).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
            .Cell(4, 6).Text = FormatNumber(.Cell(4, 5).DoubleValue * .Cell(4, 4).DoubleValue / 100, 2, TriState.True, TriState.False, TriState.False)
			dblqita = 0
			dblbujjinxianji = 0
			dblshijianji = 0

			dblclf = 0

			' The form field i is the counter, so it is left at Grid1.Rows after the loop. Row 0
			' of Grid1 is not read.
			For Me.i = 1 To Grid1.Rows - 1
				' Type 1 rows add their column 9 value to the material total. Type 2 and type 3
				' rows add it to the other total, and type 3 rows also add the number in that
				' cell's Tag to material. Rows of any other type are ignored.
				Select Case GetBasicType(Grid1.Cell(i, 1).Text)
				Case 1
					'材料费
					dblclf = dblclf + Grid1.Cell(i, 9).DoubleValue
				Case 2
					dblbujjinxianji = dblbujjinxianji + Grid1.Cell(i, 9).DoubleValue
				Case 3
					dblshijianji = dblshijianji + Grid1.Cell(i, 9).DoubleValue
					dblclf = dblclf + Val(Grid1.Cell(i, 9).Tag)
				End Select
			Next
			dblqita = dblbujjinxianji + dblshijianji

			' A zero total leaves the amount cell blank rather than showing 0.00.
			If dblclf = 0 Then
				.Cell(5, 6).Text = ""
			Else
                .Cell(5, 6).Text = FormatNumber(dblclf, 2, TriState.True, TriState.False, TriState.False)
			End If
			If dblqita = 0 Then
				.Cell(6, 6).Text = ""
			Else
                .Cell(6, 6).Text = FormatNumber(dblqita, 2, TriState.True, TriState.False, TriState.False)
			End If

            ' Row 7's base sums the amounts of rows 1 to 6. Row 1's amount is read as it stands,
            ' because this method does not set it.
            .Cell(7, 5).Text = FormatNumber(.Cell(1, 6).DoubleValue + .Cell(2, 6).DoubleValue + .Cell(3, 6).DoubleValue + .Cell(4, 6).DoubleValue + .Cell(5, 6).DoubleValue + .Cell(6, 6).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
            .Cell(7, 6).Text = FormatNumber(.Cell(7, 5).DoubleValue * .Cell(7, 4).DoubleValue / 100, 2, TriState.True, TriState.False, TriState.False)
			' dblJine2, row 7's base plus its amount, is the shared starting base for rows 8, 9
			' and 10. It is written without rounding.
			dblJine2 = .Cell(7, 5).DoubleValue + .Cell(7, 6).DoubleValue
			.Cell(8, 5).Text = dblJine2
            .Cell(8, 6).Text = FormatNumber(.Cell(8, 5).DoubleValue * .Cell(8, 4).DoubleValue / 100, 2, TriState.True, TriState.False, TriState.False)

			' With CheckBox8 ticked, row 9's base also includes row 8's amount, e.g. 2000 + 60 =
			' 2060. Otherwise it is dblJine2 alone.
			If FFLK.CheckBox8.Checked = True Then
				'含设备费税金
                .Cell(9, 5).Text = dblJine2 + .Cell(8, 6).DoubleValue
			Else
				.Cell(9, 5).Text = dblJine2
			End If

            .Cell(9, 6).Text = FormatNumber(.Cell(9, 5).DoubleValue * .Cell(9, 4).DoubleValue / 100, 2, TriState.True, TriState.False, TriState.False)

			' CheckBox9 works the same way, adding row 9's amount to row 10's base, independently
			' of CheckBox8.
			If FFLK.CheckBox9.Checked = True Then
				'含设备费专业研究试验费
                .Cell(10, 5).Text = dblJine2 + .Cell(9, 6).DoubleValue
			Else
				.Cell(10, 5).Text = dblJine2
			End If

            .Cell(10, 6).Text = FormatNumber(.Cell(10, 5).DoubleValue * .Cell(10, 4).DoubleValue / 100, 2, TriState.True, TriState.False, TriState.False)
            ' Row 11's rate is Grid4's cell (2,2) scaled by DJYHXS. Unlike the rows above, it is
            ' applied without dividing by 100.
            .Cell(11, 4).Text = Grid4.Cell(2, 2).DoubleValue * DJYHXS

            .Cell(11, 5).Text = .Cell(1, 6).DoubleValue + .Cell(2, 6).DoubleValue + .Cell(3, 6).DoubleValue + .Cell(4, 6).DoubleValue + .Cell(5, 6).DoubleValue + .Cell(6, 6).DoubleValue + .Cell(7, 6).DoubleValue + .Cell(8, 6).DoubleValue + .Cell(9, 6).DoubleValue + .Cell(10, 6).DoubleValue
            .Cell(11, 6).Text = FormatNumber(.Cell(11, 5).DoubleValue * .Cell(11, 4).DoubleValue, 2, TriState.True, TriState.False, TriState.False)

            ' Row 12 divides row 11's amount by the value already in row 12's base cell, which
            ' this method does not set; e.g. 50000 / 250 gives 200.00.
            .Cell(12, 6).Text = FormatNumber(.Cell(11, 6).DoubleValue / .Cell(12, 5).DoubleValue, 2, TriState.True, TriState.False, TriState.False)


		End With

	End Sub

	''' <summary>
	''' Follows the same chain as jszjsl but with one more fee row before the Grid1 total. Every
	''' Grid1 column 9 value is summed without a type split, and row 11's rate is Grid4's value
	''' without DJYHXS.
	''' </summary>
	Public Sub bbsljs()
        On Error Resume Next
		Dim dblJine2 As Double

		With Grid3
			.Cell(2, 5).Text = Format(Val(TJ_JRZJGCF), "0.00")
            .Cell(2, 6).Text = FormatNumber(.Cell(2, 5).DoubleValue * .Cell(2, 4).DoubleValue / 100, 2, TriState.True, TriState.False, TriState.False)
			' For these three TextBox3 values, rows 3 and 4 both take TJ_RGHJ as their base.
			' Otherwise row 3 takes TJ_JRZJGCF, and row 4 stacks it with the amounts of rows 2 and
			' 3.
			If Me.TextBox3.Text = "02部水安装概算" Or Me.TextBox3.Text = "02部水安装预算" Or Me.TextBox3.Text = "浙江水利安装" Then
				.Cell(3, 5).Text = Format(Val(TJ_RGHJ), "0.00")
			Else
				.Cell(3, 5).Text = Format(Val(TJ_JRZJGCF), "0.00")
			End If
            .Cell(3, 6).Text = FormatNumber(.Cell(3, 5).DoubleValue * .Cell(3, 4).DoubleValue / 100, 2, TriState.True, TriState.False, TriState.False)

			If Me.TextBox3.Text = "02部水安装概算" Or Me.TextBox3.Text = "02部水安装预算" Or Me.TextBox3.Text = "浙江水利安装" Then
				.Cell(4, 5).Text = Format(Val(TJ_RGHJ), "0.00")
                .Cell(4, 6).Text = FormatNumber(.Cell(4, 5).DoubleValue * .Cell(4, 4).DoubleValue / 100, 2, TriState.True, TriState.False, TriState.False)
			Else
                .Cell(4, 5).Text = FormatNumber(Val(TJ_JRZJGCF) + .Cell(2, 6).DoubleValue + .Cell(3, 6).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                .Cell(4, 6).Text = FormatNumber(.Cell(4, 5).DoubleValue * .Cell(4, 4).DoubleValue / 100, 2, TriState.True, TriState.False, TriState.False)
			End If

            ' Row 5's base adds TJ_JRZJGCF to the amounts of rows 2 to 4, whichever branch ran
            ' above.
            .Cell(5, 5).Text = FormatNumber(Val(TJ_JRZJGCF) + .Cell(2, 6).DoubleValue + .Cell(3, 6).DoubleValue + .Cell(4, 6).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
            .Cell(5, 6).Text = FormatNumber(.Cell(5, 5).DoubleValue * .Cell(5, 4).DoubleValue / 100, 2, TriState.True, TriState.False, TriState.False)

			Dim dblJine1 As Double
			dblJine1 = 0

			' This sums column 9 of every row from 1 on, whatever the row's type, again counting
			' with the field i.
			For Me.i = 1 To Grid1.Rows - 1
				dblJine1 = dblJine1 + Grid1.Cell(i, 9).DoubleValue
			Next

			If dblJine1 = 0 Then
				.Cell(6, 6).Text = ""
			Else
                .Cell(6, 6).Text = FormatNumber(dblJine1, 2, TriState.True, TriState.False, TriState.False)
			End If

            .Cell(7, 5).Text = FormatNumber(.Cell(1, 6).DoubleValue + .Cell(2, 6).DoubleValue + .Cell(3, 6).DoubleValue + .Cell(4, 6).DoubleValue + .Cell(5, 6).DoubleValue + .Cell(6, 6).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
            .Cell(7, 6).Text = FormatNumber(.Cell(7, 5).DoubleValue * .Cell(7, 4).DoubleValue / 100, 2, TriState.True, TriState.False, TriState.False)
			dblJine2 = .Cell(7, 5).DoubleValue + .Cell(7, 6).DoubleValue
			.Cell(8, 5).Text = dblJine2
            .Cell(8, 6).Text = FormatNumber(.Cell(8, 5).DoubleValue * .Cell(8, 4).DoubleValue / 100, 2, TriState.True, TriState.False, TriState.False)

			' Unlike row 7, which sums the amounts of rows 1 to 6, rows 9 and 10 start from
			' dblJine2 and add the row above only when their check box is ticked.
			If FFLK.CheckBox8.Checked = True Then
				.Cell(9, 5).Text = dblJine2 + .Cell(8, 6).DoubleValue
			Else
				.Cell(9, 5).Text = dblJine2
			End If

            .Cell(9, 6).Text = FormatNumber(.Cell(9, 5).DoubleValue * .Cell(9, 4).DoubleValue / 100, 2, TriState.True, TriState.False, TriState.False)

			If FFLK.CheckBox9.Checked = True Then
				.Cell(10, 5).Text = dblJine2 + .Cell(9, 6).DoubleValue
			Else
				.Cell(10, 5).Text = dblJine2
			End If

            .Cell(10, 6).Text = FormatNumber(.Cell(10, 5).DoubleValue * .Cell(10, 4).DoubleValue / 100, 2, TriState.True, TriState.False, TriState.False)
            ' Here the rate is Grid4's value alone, still applied without dividing by 100.
            .Cell(11, 4).Text = Grid4.Cell(2, 2).DoubleValue
            .Cell(11, 5).Text = .Cell(1, 6).DoubleValue + .Cell(2, 6).DoubleValue + .Cell(3, 6).DoubleValue + .Cell(4, 6).DoubleValue + .Cell(5, 6).DoubleValue + .Cell(6, 6).DoubleValue + .Cell(7, 6).DoubleValue + .Cell(8, 6).DoubleValue + .Cell(9, 6).DoubleValue + .Cell(10, 6).DoubleValue
            .Cell(11, 6).Text = FormatNumber(.Cell(11, 5).DoubleValue * .Cell(11, 4).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
            ' The divisor is whatever row 12's base cell already holds.
            .Cell(12, 6).Text = FormatNumber(.Cell(11, 6).DoubleValue / .Cell(12, 5).DoubleValue, 2, TriState.True, TriState.False, TriState.False)

		End With

	End Sub

	''' <summary>
	''' A shorter form of the same chain: the Grid1 total goes in row 5, the check box options in
	''' rows 8 and 9, and the final rate, total and quotient in rows 10 and 11.
	''' </summary>
	Public Sub jssxsl()
        On Error Resume Next
		Dim dblJine1 As Double
		Dim dblJine2 As Double

		With Grid3
			.Cell(2, 5).Text = Format(TJ_JRZJGCF, "0.00")
            .Cell(2, 6).Text = FormatNumber(.Cell(2, 5).DoubleValue * .Cell(2, 4).DoubleValue / 100, 2, TriState.True, TriState.False, TriState.False)

			' The text must match exactly. For 机械土石方工程, row 3's base is row 2's base plus row 2's
			' amount; any other text, including empty, uses TJ_RGHJ.
			Select Case Grid4.Cell(1, 2).Text
			Case "机械土石方工程"
                .Cell(3, 5).Text = FormatNumber(.Cell(2, 5).DoubleValue + .Cell(2, 6).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                .Cell(3, 6).Text = FormatNumber(.Cell(3, 5).DoubleValue * .Cell(3, 4).DoubleValue / 100, 2, TriState.True, TriState.False, TriState.False)
			Case Else
				.Cell(3, 5).Text = Format(Val(TJ_RGHJ), "0.00")
                .Cell(3, 6).Text = FormatNumber(.Cell(3, 5).DoubleValue * .Cell(3, 4).DoubleValue / 100, 2, TriState.True, TriState.False, TriState.False)
			End Select

            .Cell(4, 5).Text = FormatNumber(.Cell(2, 5).DoubleValue + .Cell(2, 6).DoubleValue + .Cell(3, 6).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
            .Cell(4, 6).Text = FormatNumber(.Cell(4, 5).DoubleValue * .Cell(4, 4).DoubleValue / 100, 2, TriState.True, TriState.False, TriState.False)
			dblJine1 = 0

			For Me.i = 1 To Grid1.Rows - 1
				dblJine1 = dblJine1 + Grid1.Cell(i, 9).DoubleValue
			Next

			If dblJine1 = 0 Then
				.Cell(5, 6).Text = ""
			Else
                .Cell(5, 6).Text = FormatNumber(dblJine1, 2, TriState.True, TriState.False, TriState.False)
			End If

            .Cell(6, 5).Text = FormatNumber(.Cell(1, 6).DoubleValue + .Cell(2, 6).DoubleValue + .Cell(3, 6).DoubleValue + .Cell(4, 6).DoubleValue + .Cell(5, 6).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
            .Cell(6, 6).Text = FormatNumber(.Cell(6, 5).DoubleValue * .Cell(6, 4).DoubleValue / 100, 2, TriState.True, TriState.False, TriState.False)
			dblJine2 = .Cell(6, 5).DoubleValue + .Cell(6, 6).DoubleValue
			.Cell(7, 5).Text = dblJine2
            .Cell(7, 6).Text = FormatNumber(.Cell(7, 5).DoubleValue * .Cell(7, 4).DoubleValue / 100, 2, TriState.True, TriState.False, TriState.False)

			' Here CheckBox8 adds row 7's amount to row 8's base, one row higher than in the other
			' two methods.
			If FFLK.CheckBox8.Checked = True Then
				.Cell(8, 5).Text = dblJine2 + .Cell(7, 6).DoubleValue
			Else
				.Cell(8, 5).Text = dblJine2
			End If

            .Cell(8, 6).Text = FormatNumber(.Cell(8, 5).DoubleValue * .Cell(8, 4).DoubleValue / 100, 2, TriState.True, TriState.False, TriState.False)

			If FFLK.CheckBox9.Checked = True Then
				.Cell(9, 5).Text = dblJine2 + .Cell(8, 6).DoubleValue
			Else
				.Cell(9, 5).Text = dblJine2
			End If

            .Cell(9, 6).Text = FormatNumber(.Cell(9, 5).DoubleValue * .Cell(9, 4).DoubleValue / 100, 2, TriState.True, TriState.False, TriState.False)
            .Cell(10, 4).Text = Grid4.Cell(2, 2).DoubleValue
            ' Sums the amounts of rows 1 to 9, with row 1 read as it stands.
            .Cell(10, 5).Text = .Cell(1, 6).DoubleValue + .Cell(2, 6).DoubleValue + .Cell(3, 6).DoubleValue + .Cell(4, 6).DoubleValue + .Cell(5, 6).DoubleValue + .Cell(6, 6).DoubleValue + .Cell(7, 6).DoubleValue + .Cell(8, 6).DoubleValue + .Cell(9, 6).DoubleValue
            .Cell(10, 6).Text = FormatNumber(.Cell(10, 5).DoubleValue * .Cell(10, 4).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
            ' Divides by the value already in row 11's base cell.
            .Cell(11, 6).Text = FormatNumber(.Cell(10, 6).DoubleValue / .Cell(11, 5).DoubleValue, 2, TriState.True, TriState.False, TriState.False)

		End With

	End Sub

    ''' <summary>
    ''' A click in column 6 or 7 recomputes through jsdedj before the menu state is updated.
    ''' </summary>
    Private Sub Grid1_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles Grid1.Click
        On Error Resume Next
        Dim acid As Integer
        Select Case Grid1.ActiveCell.Col
        Case 6, 7
            jsdedj()
        End Select

        ' The menu item is enabled only when DM.gljfl returns 20 for the active row's column 1
        ' text. On every click the context menu is reattached to Grid1.
        acid = DM.gljfl(Grid1.Cell(Grid1.ActiveCell.Row, 1).Text)
        Select Case acid
        Case 20
            ToolStripMenuItem01.Enabled = True
        Case Else
            ToolStripMenuItem01.Enabled = False
        End Select
        Grid1.ContextMenuStrip = ContextMenuStrip1
    End Sub
	''' <summary>
	''' Runs jsdedj first, then passes top, acrow and accol unchanged to baocun.
	''' </summary>
	Public Sub save(ByVal top As Int16, ByVal acrow As Int16, ByVal accol As Int16)
        On Error Resume Next
        jsdedj()
        baocun(top, acrow, accol)
    End Sub

End Class
