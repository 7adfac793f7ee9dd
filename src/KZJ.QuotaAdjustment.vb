' Handles edits in the form's side grids and carries their effects into the main quota grid Grid1,
' the price grid Grid3 and the factor grid Grid4. A choice in Grid4 row 1 copies a rate row from
' FFLK.BG_FL into column 4 of Grid3. A choice in Grid4 row 6 sets the two factors in Grid4 rows 7
' and 8, and both paths then call jsdedj. Grid5 and Grid7 act as single-choice lists: column 1 of
' every other row is cleared with DJ held False, so the changes this raises are ignored. A Grid5
' choice brackets or unbrackets column 6 of matching Grid1 rows, and a Grid7 choice evaluates
' coefficient strings against Grid4 and Grid1; the CellChange handlers then call save, depending
' on the xg and xsbd flags.
Imports FlexCell
Partial Public Class KZJ
    Inherits System.Windows.Forms.Form

    Private Sub Grid4_CellChange(ByVal Sender As Object, _
                                 ByVal e As FlexCell.Grid.CellChangeEventArgs) Handles Grid4.CellChange
        ' On Error Resume Next makes a failing cell read or lookup skip only that statement (for
        ' example with an empty BG_FL), so the handler still reaches jsdedj and save.
        On Error Resume Next
        Dim sg1 As Grid
        sg1 = Grid4
        ' Row 1 picks the rate entry: its text is matched against column 1 of FFLK.BG_FL, and the
        ' matching row's values go into column 4 of Grid3. XTGZMS decides which BG_FL columns are
        ' read and whether Grid3 row 5 is filled.
        If e.Row = 1 Then '计算基价
            With Grid3
                Select Case XTGZMS
                    Case 1, 3, 4
                        ' "不计费" is the first combo entry added in Grid4_ComboDropDown; it zeroes
                        ' Grid3 rows 2-4 and 7-10, and row 5 is left as it is in these modes.
                        If Grid4.Cell(1, 2).Text = "不计费" Then
                            .Cell(2, 4).Text = 0
                            .Cell(3, 4).Text = 0
                            .Cell(4, 4).Text = 0
                            .Cell(7, 4).Text = 0
                            .Cell(8, 4).Text = 0
                            .Cell(9, 4).Text = 0
                            .Cell(10, 4).Text = 0
                        Else
                            ' Modes 1, 3 and 4 search from BG_FL row 1, and the Exit For makes the
                            ' first match win. If nothing matches, rows 2-4 and 8-10 keep their
                            ' old values, but row 7 is still reset after the loop.
                            For j = 1 To FFLK.BG_FL.Rows - 1
                                If FFLK.BG_FL.Cell(j, 1).Text = Grid4.Cell(1, 2).Text Then
                                    ' Mode 1 reads columns 9, 12, 13 and then 14-16; mode 3 reads
                                    ' 8-13; mode 4 reads 7-12. In each mode the first three fill
                                    ' Grid3 rows 2-4 and the last three fill rows 8-10.
                                    If XTGZMS = 1 Then
                                        .Cell(2, 4).Text = FFLK.BG_FL.Cell(j, 9).Text
                                        .Cell(3, 4).Text = FFLK.BG_FL.Cell(j, 12).Text
                                        .Cell(4, 4).Text = FFLK.BG_FL.Cell(j, 13).Text
                                        ' FFLK checkboxes 1, 5 and 6 gate Grid3 rows 8, 9 and 10
                                        ' in that order. An unchecked box writes 0 instead of the
                                        ' BG_FL value, and the same gating repeats in every mode.
                                        If FFLK.CheckBox1.Checked = True Then
                                            .Cell(8, 4).Text = FFLK.BG_FL.Cell(j, 14).Text
                                        Else
                                            .Cell(8, 4).Text = 0
                                        End If
                                        If FFLK.CheckBox5.Checked = True Then
                                            .Cell(9, 4).Text = FFLK.BG_FL.Cell(j, 15).Text
                                        Else
                                            .Cell(9, 4).Text = 0
                                        End If
                                        If FFLK.CheckBox6.Checked = True Then
                                            .Cell(10, 4).Text = FFLK.BG_FL.Cell(j, 16).Text
                                        Else
                                            .Cell(10, 4).Text = 0
                                        End If
                                    ElseIf XTGZMS = 3 Then
                                        .Cell(2, 4).Text = FFLK.BG_FL.Cell(j, 8).Text
                                        .Cell(3, 4).Text = FFLK.BG_FL.Cell(j, 9).Text
                                        .Cell(4, 4).Text = FFLK.BG_FL.Cell(j, 10).Text
                                        If FFLK.CheckBox1.Checked = True Then
                                            .Cell(8, 4).Text = FFLK.BG_FL.Cell(j, 11).Text
                                        Else
                                            .Cell(8, 4).Text = 0
                                        End If
                                        If FFLK.CheckBox5.Checked = True Then
                                            .Cell(9, 4).Text = FFLK.BG_FL.Cell(j, 12).Text
                                        Else
                                            .Cell(9, 4).Text = 0
                                        End If
                                        If FFLK.CheckBox6.Checked = True Then
                                            .Cell(10, 4).Text = FFLK.BG_FL.Cell(j, 13).Text
                                        Else
                                            .Cell(10, 4).Text = 0
                                        End If
                                    ElseIf XTGZMS = 4 Then
                                        .Cell(2, 4).Text = FFLK.BG_FL.Cell(j, 7).Text
                                        .Cell(3, 4).Text = FFLK.BG_FL.Cell(j, 8).Text
                                        .Cell(4, 4).Text = FFLK.BG_FL.Cell(j, 9).Text
                                        If FFLK.CheckBox1.Checked = True Then
                                            .Cell(8, 4).Text = FFLK.BG_FL.Cell(j, 10).Text
                                        Else
                                            .Cell(8, 4).Text = 0
                                        End If
                                        If FFLK.CheckBox5.Checked = True Then
                                            .Cell(9, 4).Text = FFLK.BG_FL.Cell(j, 11).Text
                                        Else
                                            .Cell(9, 4).Text = 0
                                        End If
                                        If FFLK.CheckBox6.Checked = True Then
                                            .Cell(10, 4).Text = FFLK.BG_FL.Cell(j, 12).Text
                                        Else
                                            .Cell(10, 4).Text = 0
                                        End If
                                    Else
                                        Exit For
                                    End If
                                    Exit For
                                End If
                            Next
                            ' Row 7 comes from the parameter with code "GCSJ", not from BG_FL, and
                            ' it is written after the loop whether or not a match was found.
                            .Cell(7, 4).Text = GetPValuebyCode("GCSJ")
                        End If
                    ' Modes 2 and 5 also fill Grid3 row 5, so their "不计费" branch zeroes rows 2-5
                    ' as well as 7-10.
                    Case 2, 5
                        If Grid4.Cell(1, 2).Text = "不计费" Then
                            .Cell(2, 4).Text = 0
                            .Cell(3, 4).Text = 0
                            .Cell(4, 4).Text = 0
                            .Cell(5, 4).Text = 0
                            .Cell(7, 4).Text = 0
                            .Cell(8, 4).Text = 0
                            .Cell(9, 4).Text = 0
                            .Cell(10, 4).Text = 0
                        Else
                            ' Here the search starts at BG_FL row 2. It reads columns 6-9 into
                            ' Grid3 rows 2-5 and columns 10-12 into rows 8-10, with the same
                            ' checkbox gating. For example, a matching row with 6 in column 6 puts
                            ' 6 into Grid3 row 2.
                            For j = 2 To FFLK.BG_FL.Rows - 1
                                If FFLK.BG_FL.Cell(j, 1).Text = Grid4.Cell(1, 2).Text Then
                                    .Cell(2, 4).Text = FFLK.BG_FL.Cell(j, 6).Text
                                    .Cell(3, 4).Text = FFLK.BG_FL.Cell(j, 7).Text
                                    .Cell(4, 4).Text = FFLK.BG_FL.Cell(j, 8).Text
                                    .Cell(5, 4).Text = FFLK.BG_FL.Cell(j, 9).Text
                                    If FFLK.CheckBox1.Checked = True Then
                                        .Cell(8, 4).Text = FFLK.BG_FL.Cell(j, 10).Text
                                    Else
                                        .Cell(8, 4).Text = 0
                                    End If
                                    If FFLK.CheckBox5.Checked = True Then
                                        .Cell(9, 4).Text = FFLK.BG_FL.Cell(j, 11).Text
                                    Else
                                        .Cell(9, 4).Text = 0
                                    End If
                                    If FFLK.CheckBox6.Checked = True Then
                                        .Cell(10, 4).Text = FFLK.BG_FL.Cell(j, 12).Text
                                    Else
                                        .Cell(10, 4).Text = 0
                                    End If
                                    Exit For
                                End If
                            Next
                            .Cell(7, 4).Text = GetPValuebyCode("GCSJ")
                        End If
                End Select
                ' jsdedj runs after the Select Case, so it also runs when XTGZMS is outside 1-5
                ' and nothing in Grid3 was written.
                Call jsdedj()
            End With

        ElseIf e.Row = 6 Then '计入专项
            ' Row 6 sets the factor pair in Grid4 rows 7 and 8 from the three fixed choices
            ' offered in Grid4_ComboDropDown. "不计入" gives 1 and 1, "强涌潮地区" gives 1.45 and 1.33,
            ' and "一般涌潮地区" gives 1.28 and 1.13. Any other text leaves both rows unchanged.
            If Grid4.Cell(6, 2).Text = "不计入" Then
                Grid4.Cell(7, 2).Text = 1
                Grid4.Cell(8, 2).Text = 1
            ElseIf Grid4.Cell(6, 2).Text = "强涌潮地区" Then
                Grid4.Cell(7, 2).Text = 1.45
                Grid4.Cell(8, 2).Text = 1.33
            ElseIf Grid4.Cell(6, 2).Text = "一般涌潮地区" Then
                Grid4.Cell(7, 2).Text = 1.28
                Grid4.Cell(8, 2).Text = 1.13
            End If
            Call jsdedj()
        Else
            ' Edits to any other Grid4 row only trigger the recalculation.
            Call jsdedj()
        End If
        sg1 = Nothing
        ' Saving needs both xg and xsbd. Grid5_CellChange and Grid7_CellChange hold xsbd False
        ' while they run, so a Grid4 change raised during either of them does not save from here.
        If xg = True And xsbd = True Then
            Call save(Grid1.TopRow, Grid1.ActiveCell.Row, Grid1.ActiveCell.Col)
        End If
    End Sub

    ''' <summary>
    ''' Reloads the shared combo box each time a Grid4 cell drops it down, so rows 1 and 6 each get
    ''' their own list. For any other row the code leaves the list untouched.
    ''' </summary>
    Private Sub Grid4_ComboDropDown(ByVal Sender As Object, _
                                    ByVal e As FlexCell.Grid.ComboDropDownEventArgs) Handles Grid4.ComboDropDown
        On Error Resume Next
        Dim sg1 As Grid
        sg1 = Grid4
        Select Case e.Row
            Case 1
                sg1.ComboBox(0).DropDownWidth = 170
                sg1.ComboBox(0).Items.Clear()
                sg1.ComboBox(0).Items.Add("不计费")
                ' The row 1 list is "不计费" followed by column 1 of BG_FL from row 3 onward. BG_FL
                ' rows 1 and 2 are never offered here, although Grid4_CellChange searches them.
                For i = 3 To FFLK.BG_FL.Rows - 1
                    sg1.ComboBox(0).Items.Add(FFLK.BG_FL.Cell(i, 1).Text)
                Next
            Case 6 '专项
                sg1.ComboBox(0).Items.Clear()
                sg1.ComboBox(0).Items.Add("不计入")
                sg1.ComboBox(0).Items.Add("强涌潮地区")
                sg1.ComboBox(0).Items.Add("一般涌潮地区")
        End Select
        sg1 = Nothing
    End Sub

    ''' <summary>
    ''' Makes column 1 of Grid5 a single choice by clearing every row except the active one. DJ is
    ''' False during the clearing, so Grid5_CellChange ignores any CellChange events it raises.
    ''' </summary>
    Private Sub Grid5_MouseClick(ByVal sender As System.Object, _
                                 ByVal e As System.Windows.Forms.MouseEventArgs) Handles Grid5.MouseClick
        On Error Resume Next
        DJ = False
        With Grid5
            ' The loop counter is the form's field i, so its final value is shared with other code
            ' in the class.
            For Me.i = 1 To .Rows - 1
                If i <> .ActiveCell.Row Then
                    .Cell(i, 1).Text = ""
                End If
            Next
        End With
        DJ = True
    End Sub

    ''' <summary>
    ''' Brackets or unbrackets column 6 of Grid1 rows to match the choice state in Grid5 column 1,
    ''' then saves.
    ''' </summary>
    Private Sub Grid5_CellChange(ByVal Sender As Object, _
                                 ByVal e As FlexCell.Grid.CellChangeEventArgs) Handles Grid5.CellChange
        On Error Resume Next
        ' xsbd stays False while this handler works, so a Grid4 or Grid7 change raised meanwhile
        ' does not save or, in Grid7, is skipped. It is set True again on every path.
        xsbd = False
        If DJ = True And xg = True Then
            Dim sg1 As Grid
            Dim strc As String
            sg1 = Grid5
            With sg1
                ' Only edits in column 1 trigger the rescan. Edits in other columns still reach
                ' save when DJ and xg are True.
                If .ActiveCell.Col = 1 Then
                    strc = ""
                    For i = 1 To .Rows - 1
                        ' Every Grid5 row is checked, not only the edited one. Each is matched to
                        ' every Grid1 row whose column 1 equals Grid5 column 3, so duplicate codes
                        ' in Grid1 are all updated.
                        For j = 1 To Grid1.Rows - 1
                            If Grid1.Cell(j, 1).Text = .Cell(i, 3).Text Then
                                ' A row whose column 1 is "1" has the brackets stripped from Grid1
                                ' column 6; any other value wraps it. For example, "12.5" becomes
                                ' "[12.5]" when the row is cleared and returns to "12.5" when set
                                ' to "1". The leading-character checks stop repeated passes from
                                ' wrapping twice.
                                If .Cell(i, 1).Text = "1" Then
                                    If Strings.Left(Grid1.Cell(j, 6).Text, 1) = "[" Then
                                        ' Replace removes every square bracket in the text, not
                                        ' only the outer pair.
                                        Grid1.Cell(j, 6).Text = Replace(Replace(Grid1.Cell(j, 6).Text, "[", ""), "]", "")
                                    End If
                                Else
                                    If Strings.Left(Grid1.Cell(j, 6).Text, 1) <> "[" Then
                                        Grid1.Cell(j, 6).Text = "[" & Grid1.Cell(j, 6).Text & "]"
                                    End If
                                End If
                            End If
                        Next
                    Next
                End If
            End With
            sg1 = Nothing
            xsbd = True
            If xg = True Then
                Call save(Grid1.TopRow, Grid1.ActiveCell.Row, Grid1.ActiveCell.Col)
            End If
        End If
        xsbd = True
    End Sub

    Private Sub Grid7_CellChange(ByVal Sender As Object, _
                                 ByVal e As FlexCell.Grid.CellChangeEventArgs) Handles Grid7.CellChange
        On Error Resume Next
        ' A change raised while the other rows are cleared (DJ and xsbd both False) is skipped.
        ' DJ alone is also False until Grid5 or Grid7 is first used.
        If DJ = False And xsbd = False Then Exit Sub
        ' CS holds the entries of one coefficient string, csj the fields of one entry, and z the
        ' last computed value.
        Dim CS() As String, csz, csj() As String
        Dim z As Double, qe As String = ""
        xsbd = False
        ' As in Grid5_MouseClick, the other rows' column 1 is cleared with DJ False. Because xsbd
        ' is already False, the changes this raises hit the early exit above.
        With Grid7
            DJ = False
            For Me.i = 1 To .Rows - 1
                If i <> .ActiveCell.Row Then
                    .Cell(i, 1).Text = ""
                End If
            Next
            DJ = True
        End With
        If xg = True And DJ = True Then
            ' Column 1 holds the current choice and is compared with column 2. Rows with column 1
            ' = 0 and column 2 = 1 are handled in this first pass, using the operator passed
            ' through XFHS. Rows with column 1 = 1 and column 2 = 0 are handled in the second
            ' pass, using the operator as written. Rows where the two columns agree are skipped.
            For k = 1 To Grid7.Rows - 1
                If Grid7.Cell(k, 1).DoubleValue = 0 And Grid7.Cell(k, 2).DoubleValue = 1 Then '选择起
                    ' Column 3 holds entries separated by "┆", and each entry has the form
                    ' target,operator,operand. The target is DE, RG, CL, JX or a quota code from
                    ' Grid1 column 1.
                    CS = Grid7.Cell(k, 3).Text.Split("┆")
                    For j = 0 To CS.Length - 1
                        ' Err is cleared for each entry and again between cells, so a failed
                        ' computation does not block the writes that follow.
                        Err.Clear()
                        csj = CS(j).Split(",")
                        '读取系数
                        Select Case csj(0)
                            ' DE applies the same operation to Grid4 rows 3, 4 and 5 in turn, each
                            ' guarded by its own Err check.
                            Case "DE"
                                z = SimpleRPN.ComputeRPN(Grid4.Cell(3, 2).Text & XFHS(csj(1)) & csj(2))
                                ' FormatNumber returns a string with no digit grouping, which is
                                ' converted back into the Double z. The net effect is rounding:
                                ' three decimals for DE and two for the other targets.
                                z = FormatNumber(z, 3, TriState.True, TriState.False, TriState.False)
                                ' If ComputeRPN fails, the error is skipped and that cell keeps
                                ' its value.
                                If Err.Number = 0 Then Grid4.Cell(3, 2).Text = z
                                Err.Clear()
                                z = SimpleRPN.ComputeRPN(Grid4.Cell(4, 2).Text & XFHS(csj(1)) & csj(2))
                                z = FormatNumber(z, 3, TriState.True, TriState.False, TriState.False)
                                If Err.Number = 0 Then Grid4.Cell(4, 2).Text = z
                                Err.Clear()
                                z = SimpleRPN.ComputeRPN(Grid4.Cell(5, 2).Text & XFHS(csj(1)) & csj(2))
                                z = FormatNumber(z, 3, TriState.True, TriState.False, TriState.False)
                                If Err.Number = 0 Then Grid4.Cell(5, 2).Text = z
                            Case "RG"
                                z = SimpleRPN.ComputeRPN(Grid4.Cell(3, 2).Text & XFHS(csj(1)) & csj(2))
                                z = FormatNumber(z, 2, TriState.True, TriState.False, TriState.False)
                                If Err.Number = 0 Then Grid4.Cell(3, 2).Text = z
                            Case "CL"
                                z = SimpleRPN.ComputeRPN(Grid4.Cell(4, 2).Text & XFHS(csj(1)) & csj(2))
                                z = FormatNumber(z, 2, TriState.True, TriState.False, TriState.False)
                                If Err.Number = 0 Then Grid4.Cell(4, 2).Text = z
                            Case "JX"
                                z = SimpleRPN.ComputeRPN(Grid4.Cell(5, 2).Text & XFHS(csj(1)) & csj(2))
                                z = FormatNumber(z, 2, TriState.True, TriState.False, TriState.False)
                                If Err.Number = 0 Then Grid4.Cell(5, 2).Text = z
                            Case Else
                                ' Any other target is looked up in Grid1 column 1, and every
                                ' matching row is changed. The raw operator picks the column: "*"
                                ' works on column 7 and "+" on column 6.
                                For l = 1 To Grid1.Rows - 1
                                    If Grid1.Cell(l, 1).Text = csj(0) Then '定额运算
                                        Err.Clear()
                                        Select Case csj(1)
                                            Case "*"
                                                z = SimpleRPN.ComputeRPN(Grid1.Cell(l, 7).Text & XFHS(csj(1)) & csj(2))
                                                z = FormatNumber(z, 2, TriState.True, TriState.False, TriState.False)
                                                If Err.Number = 0 Then Grid1.Cell(l, 7).Text = z
                                            Case "+"
                                                z = SimpleRPN.ComputeRPN(Grid1.Cell(l, 6).Text & XFHS(csj(1)) & csj(2))
                                                z = FormatNumber(z, 2, TriState.True, TriState.False, TriState.False)
                                                If Err.Number = 0 Then Grid1.Cell(l, 6).Text = z
                                            ' In this first pass, "=" copies Grid1 column 5 into
                                            ' column 6 and ignores the operand.
                                            Case "="
                                                Grid1.Cell(l, 6).Text = Grid1.Cell(l, 5).Text
                                        End Select
                                    End If
                                Next
                        End Select
                    Next
                End If
            Next
            For k = 1 To Grid7.Rows - 1
                ' This pass runs after the first one, so a row leaving its state is applied before
                ' a row entering it, and this pass reads the values the first pass wrote.
                If Grid7.Cell(k, 1).DoubleValue = 1 And Grid7.Cell(k, 2).DoubleValue = 0 Then '选择-
                    CS = Grid7.Cell(k, 3).Text.Split("┆")
                    For j = 0 To CS.Length - 1
                        Err.Clear()
                        csj = CS(j).Split(",")
                        '读取系数
                        Select Case csj(0)
                            Case "DE"
                                z = SimpleRPN.ComputeRPN(Grid4.Cell(3, 2).Text & csj(1) & csj(2))
                                z = FormatNumber(z, 3, TriState.True, TriState.False, TriState.False)
                                If Err.Number = 0 Then Grid4.Cell(3, 2).Text = z
                                Err.Clear()
                                z = SimpleRPN.ComputeRPN(Grid4.Cell(4, 2).Text & csj(1) & csj(2))
                                z = FormatNumber(z, 3, TriState.True, TriState.False, TriState.False)
                                If Err.Number = 0 Then Grid4.Cell(4, 2).Text = z
                                Err.Clear()
                                z = SimpleRPN.ComputeRPN(Grid4.Cell(5, 2).Text & csj(1) & csj(2))
                                z = FormatNumber(z, 3, TriState.True, TriState.False, TriState.False)
                                If Err.Number = 0 Then Grid4.Cell(5, 2).Text = z
                            Case "RG"
                                ' For the entry "RG,*,1.1" with Grid4 row 3 at 12.34, the
                                ' expression is "12.34*1.1". ComputeRPN gives 13.574, and
                                ' FormatNumber rounds it to 13.57 before it is written back.
                                z = SimpleRPN.ComputeRPN(Grid4.Cell(3, 2).Text & csj(1) & csj(2))
                                z = FormatNumber(z, 2, TriState.True, TriState.False, TriState.False)
                                If Err.Number = 0 Then Grid4.Cell(3, 2).Text = z
                            Case "CL"
                                z = SimpleRPN.ComputeRPN(Grid4.Cell(4, 2).Text & csj(1) & csj(2))
                                z = FormatNumber(z, 2, TriState.True, TriState.False, TriState.False)
                                If Err.Number = 0 Then Grid4.Cell(4, 2).Text = z
                            Case "JX"
                                z = SimpleRPN.ComputeRPN(Grid4.Cell(5, 2).Text & csj(1) & csj(2))
                                z = FormatNumber(z, 2, TriState.True, TriState.False, TriState.False)
                                If Err.Number = 0 Then Grid4.Cell(5, 2).Text = z
                            Case Else
                                For l = 1 To Grid1.Rows - 1
                                    If Grid1.Cell(l, 1).Text = csj(0) Then '定额运算
                                        Err.Clear()
                                        Select Case csj(1)
                                            Case "*"
                                                z = SimpleRPN.ComputeRPN(Grid1.Cell(l, 7).Text & csj(1) & csj(2))
                                                z = FormatNumber(z, 2, TriState.True, TriState.False, TriState.False)
                                                If Err.Number = 0 Then Grid1.Cell(l, 7).Text = z
                                            Case "+"
                                                z = SimpleRPN.ComputeRPN(Grid1.Cell(l, 6).Text & csj(1) & csj(2))
                                                z = FormatNumber(z, 2, TriState.True, TriState.False, TriState.False)
                                                If Err.Number = 0 Then Grid1.Cell(l, 6).Text = z
                                            Case "="
                                                ' Unlike the first pass, "=" writes the operand
                                                ' csj(2) itself into column 6.
                                                Grid1.Cell(l, 6).Text = csj(2)
                                        End Select
                                    End If
                                Next
                        End Select
                    Next
                End If
            Next
        End If
        ' xsbd is restored here on both paths. Save then runs whenever xg is True, even when both
        ' passes were skipped.
        xsbd = True
        If xg = True Then
            Call save(Grid1.TopRow, Grid1.ActiveCell.Row, Grid1.ActiveCell.Col)
        End If
    End Sub

End Class
