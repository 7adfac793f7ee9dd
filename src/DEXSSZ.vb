''' <summary>
''' A dialog with three grids, all built from the same flex-grid layout file. Each lets the user
''' pick rows whose hidden rule text adjusts values on the F_TQDE form when Button1 is clicked.
''' Button1 first stores each grid's state in F_TQDE.Grid3. Rules from Grid1 and Grid2 then rewrite
''' F_TQDE text boxes and Grid1 cells, and Grid3 rows add or remove brackets around Grid1 column 6
''' values. Mouse clicks keep a single selection in Grid1 and Grid3. The form height follows the
''' three group boxes.
''' </summary>
Public Class DEXSSZ

    Sub New()

        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        With Grid1
            ' The layout file supplies columns and formatting. Setting Rows to 1 right after drops
            ' every loaded data row, leaving only the hidden header row.
            .OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\定额系数.FLX")
            .Row(0).Visible = False
            .Rows = 1
            ' Columns 2 and 3 are hidden but still read: column 3 carries the rule text that
            ' Button1 parses. Column 4 is the visible label and is read-only, so only column 1,
            ' the selection flag, is meant to be edited.
            .Column(2).Visible = False
            .Column(3).Visible = False
            .Column(4).Locked = True
        End With
        With Grid2
            .OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\定额系数.FLX")
            .Row(0).Visible = False
            .Rows = 1
            .Column(2).Visible = False
            .Column(3).Visible = False
            .Column(4).Locked = True
        End With
        With Grid3
            .OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\定额系数.FLX")
            .Row(0).Visible = False
            .Rows = 1
            .Column(2).Visible = False
            .Column(3).Visible = False
            .Column(4).Locked = True
        End With
    End Sub

    ''' <summary>
    ''' Closing disposes the form at once, so a new instance must be created to show it again.
    ''' </summary>
    Private Sub DEXSSZ_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Me.Dispose()
    End Sub

    Private Sub DEXSSZ_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' 80 pixels are added for the title bar and margins beyond the three stacked group boxes.
        Me.Height = Me.GroupBox1.Height + Me.GroupBox2.Height + Me.GroupBox3.Height + 80
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Errors do not stop the handler; a failing statement is skipped and execution carries on.
        ' A rule item with fewer than three comma parts, or a value the calculator rejects,
        ' therefore only loses that one step.
        On Error Resume Next
        Dim DEXSSZSTR, TEMPSTR(), TEMPSTR1() As String
        Dim tempnum As Double
        Dim SELFLAG As Boolean
        With Grid1
            ' Each data row is joined as flag│label│rule, and rows are chained with the same
            ' separator. For two rows the result is "1│A│r1││B│r2", where the empty flag marks the
            ' unselected row.
            DEXSSZSTR = ""
            For i = 1 To .Rows - 1
                If i = 1 Then
                    DEXSSZSTR = .Cell(i, 1).Text & "│" & .Cell(i, 4).Text & "│" & .Cell(i, 3).Text
                Else
                    DEXSSZSTR = DEXSSZSTR & "│" & .Cell(i, 1).Text & "│" & .Cell(i, 4).Text & "│" & .Cell(i, 3).Text
                End If
                ' This is written on every pass, so F_TQDE.Grid3 ends up holding the full string
                ' after the last row.
                F_TQDE.Grid3.Cell(1, 1).Text = DEXSSZSTR
                ' A row takes part only when its column 1 text is exactly "1"; any other text,
                ' including empty, skips its rules.
                If .Cell(i, 1).Text = "1" Then
                    SELFLAG = True
                    ' Column 3 holds rule items separated by "┆". Each item is
                    ' target,operator,operand, for example "RG,*,1.1".
                    tempstr = .Cell(i, 3).Text.Split("┆")
                    For j = 0 To tempstr.Length - 1
                        tempstr1 = tempstr(j).Split(",")
                        ' The fixed codes DE, RG, CL and JX act on F_TQDE text boxes. DE applies
                        ' the same operation to all three boxes, and each of the others to one
                        ' box. Any other code is looked up as a key in F_TQDE.Grid1 column 1.
                        Select Case tempstr1(0)
                            Case "DE"
                                Err.Clear()
                                ' The expression is built by plain concatenation of current value,
                                ' operator and operand. With TextBox6 = "12" and item "DE,*,1.1",
                                ' the text passed is "12*1.1".
                                tempnum = SimpleRPN.ComputeRPN(F_TQDE.TextBox6.Text & tempstr1(1) & tempstr1(2))
                                ' Rounds to two decimals with no grouping separators, so the
                                ' string converts back to Double. 13.2 becomes "13.20", stored as
                                ' 13.2, and CStr then writes "13.2".
                                tempnum = FormatNumber(tempnum, 2, TriState.True, TriState.False, TriState.False)
                                ' Err is cleared before each computation, so a failure leaves only
                                ' this box unchanged while the other boxes are still updated.
                                If Err.Number = 0 Then F_TQDE.TextBox6.Text = CStr(tempnum)
                                Err.Clear()
                                tempnum = SimpleRPN.ComputeRPN(F_TQDE.TextBox8.Text & tempstr1(1) & tempstr1(2))
                                tempnum = FormatNumber(tempnum, 2, TriState.True, TriState.False, TriState.False)
                                If Err.Number = 0 Then F_TQDE.TextBox8.Text = CStr(tempnum)
                                Err.Clear()
                                tempnum = SimpleRPN.ComputeRPN(F_TQDE.TextBox9.Text & tempstr1(1) & tempstr1(2))
                                tempnum = FormatNumber(tempnum, 2, TriState.True, TriState.False, TriState.False)
                                If Err.Number = 0 Then F_TQDE.TextBox9.Text = CStr(tempnum)
                            Case "RG"
                                Err.Clear()
                                tempnum = SimpleRPN.ComputeRPN(F_TQDE.TextBox6.Text & tempstr1(1) & tempstr1(2))
                                tempnum = FormatNumber(tempnum, 2, TriState.True, TriState.False, TriState.False)
                                If Err.Number = 0 Then F_TQDE.TextBox6.Text = CStr(tempnum)
                            Case "CL"
                                Err.Clear()
                                tempnum = SimpleRPN.ComputeRPN(F_TQDE.TextBox8.Text & tempstr1(1) & tempstr1(2))
                                tempnum = FormatNumber(tempnum, 2, TriState.True, TriState.False, TriState.False)
                                If Err.Number = 0 Then F_TQDE.TextBox8.Text = CStr(tempnum)
                            Case "JX"
                                Err.Clear()
                                tempnum = SimpleRPN.ComputeRPN(F_TQDE.TextBox9.Text & tempstr1(1) & tempstr1(2))
                                tempnum = FormatNumber(tempnum, 2, TriState.True, TriState.False, TriState.False)
                                If Err.Number = 0 Then F_TQDE.TextBox9.Text = CStr(tempnum)
                            Case Else
                                ' Every Grid1 row whose key equals the target is changed, not just
                                ' the first match.
                                For l = 1 To F_TQDE.Grid1.Rows - 1
                                    If F_TQDE.Grid1.Cell(l, 1).Text = tempstr1(0) Then
                                        ' The operator picks the column. "*" multiplies column 7,
                                        ' while "+" adds to column 6. "=" overwrites column 6 with
                                        ' the operand text, with no calculation or rounding.
                                        Select Case tempstr1(1)
                                            Case "*"
                                                Err.Clear()
                                                tempnum = SimpleRPN.ComputeRPN(F_TQDE.Grid1.Cell(l, 7).Text & tempstr1(1) & tempstr1(2))
                                                tempnum = FormatNumber(tempnum, 2, TriState.True, TriState.False, TriState.False)
                                                If Err.Number = 0 Then F_TQDE.Grid1.Cell(l, 7).Text = CStr(tempnum)
                                            Case "+"
                                                Err.Clear()
                                                tempnum = SimpleRPN.ComputeRPN(F_TQDE.Grid1.Cell(l, 6).Text & tempstr1(1) & tempstr1(2))
                                                tempnum = FormatNumber(tempnum, 2, TriState.True, TriState.False, TriState.False)
                                                If Err.Number = 0 Then F_TQDE.Grid1.Cell(l, 6).Text = CStr(tempnum)
                                            Case "="
                                                F_TQDE.Grid1.Cell(l, 6).Text = tempstr1(2)
                                            ' "T" replaces the row key itself. Later items that
                                            ' use the old key no longer match this row, while
                                            ' items using the new key do.
                                            Case "T"
                                                F_TQDE.Grid1.Cell(l, 1).Text = tempstr1(2)
                                        End Select
                                    End If
                                Next
                        End Select
                    Next
                End If
            Next
        End With
        ' Same procedure as Grid1, but the state string goes to row 2 of F_TQDE.Grid3. This grid
        ' is not tied to the single-selection click handler, so several of its rows can apply
        ' rules in one pass.
        With Grid2
            DEXSSZSTR = ""
            For i = 1 To .Rows - 1
                If i = 1 Then
                    DEXSSZSTR = .Cell(i, 1).Text & "│" & .Cell(i, 4).Text & "│" & .Cell(i, 3).Text
                Else
                    DEXSSZSTR = DEXSSZSTR & "│" & .Cell(i, 1).Text & "│" & .Cell(i, 4).Text & "│" & .Cell(i, 3).Text
                End If
                F_TQDE.Grid3.Cell(2, 1).Text = DEXSSZSTR
                If .Cell(i, 1).Text = "1" Then
                    SELFLAG = True
                    tempstr = .Cell(i, 3).Text.Split("┆")
                    For j = 0 To tempstr.Length - 1
                        tempstr1 = tempstr(j).Split(",")
                        Select Case tempstr1(0)
                            Case "DE"
                                Err.Clear()
                                tempnum = SimpleRPN.ComputeRPN(F_TQDE.TextBox6.Text & tempstr1(1) & tempstr1(2))
                                tempnum = FormatNumber(tempnum, 2, TriState.True, TriState.False, TriState.False)
                                If Err.Number = 0 Then F_TQDE.TextBox6.Text = CStr(tempnum)
                                Err.Clear()
                                tempnum = SimpleRPN.ComputeRPN(F_TQDE.TextBox8.Text & tempstr1(1) & tempstr1(2))
                                tempnum = FormatNumber(tempnum, 2, TriState.True, TriState.False, TriState.False)
                                If Err.Number = 0 Then F_TQDE.TextBox8.Text = CStr(tempnum)
                                Err.Clear()
                                tempnum = SimpleRPN.ComputeRPN(F_TQDE.TextBox9.Text & tempstr1(1) & tempstr1(2))
                                tempnum = FormatNumber(tempnum, 2, TriState.True, TriState.False, TriState.False)
                                If Err.Number = 0 Then F_TQDE.TextBox9.Text = CStr(tempnum)
                            Case "RG"
                                Err.Clear()
                                tempnum = SimpleRPN.ComputeRPN(F_TQDE.TextBox6.Text & tempstr1(1) & tempstr1(2))
                                tempnum = FormatNumber(tempnum, 2, TriState.True, TriState.False, TriState.False)
                                If Err.Number = 0 Then F_TQDE.TextBox6.Text = CStr(tempnum)
                            Case "CL"
                                Err.Clear()
                                tempnum = SimpleRPN.ComputeRPN(F_TQDE.TextBox8.Text & tempstr1(1) & tempstr1(2))
                                tempnum = FormatNumber(tempnum, 2, TriState.True, TriState.False, TriState.False)
                                If Err.Number = 0 Then F_TQDE.TextBox8.Text = CStr(tempnum)
                            Case "JX"
                                Err.Clear()
                                tempnum = SimpleRPN.ComputeRPN(F_TQDE.TextBox9.Text & tempstr1(1) & tempstr1(2))
                                tempnum = FormatNumber(tempnum, 2, TriState.True, TriState.False, TriState.False)
                                If Err.Number = 0 Then F_TQDE.TextBox9.Text = CStr(tempnum)
                            Case Else
                                For l = 1 To F_TQDE.Grid1.Rows - 1
                                    If F_TQDE.Grid1.Cell(l, 1).Text = tempstr1(0) Then
                                        Select Case tempstr1(1)
                                            Case "*"
                                                Err.Clear()
                                                tempnum = SimpleRPN.ComputeRPN(F_TQDE.Grid1.Cell(l, 7).Text & tempstr1(1) & tempstr1(2))
                                                tempnum = FormatNumber(tempnum, 2, TriState.True, TriState.False, TriState.False)
                                                If Err.Number = 0 Then F_TQDE.Grid1.Cell(l, 7).Text = CStr(tempnum)
                                            Case "+"
                                                Err.Clear()
                                                tempnum = SimpleRPN.ComputeRPN(F_TQDE.Grid1.Cell(l, 6).Text & tempstr1(1) & tempstr1(2))
                                                tempnum = FormatNumber(tempnum, 2, TriState.True, TriState.False, TriState.False)
                                                If Err.Number = 0 Then F_TQDE.Grid1.Cell(l, 6).Text = CStr(tempnum)
                                            Case "="
                                                F_TQDE.Grid1.Cell(l, 6).Text = tempstr1(2)
                                            Case "T"
                                                F_TQDE.Grid1.Cell(l, 1).Text = tempstr1(2)
                                        End Select
                                    End If
                                Next
                        End Select
                    Next
                End If
            Next
        End With
        ' Grid3 state is stored as flag,key pairs with comma separators, in row 3 of F_TQDE.Grid3.
        ' Column 3 here is a single Grid1 key, not a rule list.
        With Grid3
            DEXSSZSTR = ""
            For i = 1 To .Rows - 1
                If i = 1 Then
                    DEXSSZSTR = .Cell(i, 1).Text & "," & .Cell(i, 3).Text
                Else
                    DEXSSZSTR = DEXSSZSTR & "," & .Cell(i, 1).Text & "," & .Cell(i, 3).Text
                End If
                F_TQDE.Grid3.Cell(3, 1).Text = DEXSSZSTR
                ' A selected row takes the brackets off matching Grid1 column 6 values. Every
                ' unselected row wraps them. So the result depends on the flag, not on what was
                ' there before, for example "5" becoming "[5]" and back.
                If .Cell(i, 1).Text = "1" Then
                    SELFLAG = True
                    For j = 1 To F_TQDE.Grid1.Rows - 1
                        If F_TQDE.Grid1.Cell(j, 1).Text = .Cell(i, 3).Text Then
                            ' Only a leading "[" is checked. Both bracket characters are then
                            ' removed anywhere in the text.
                            If Strings.Left(F_TQDE.Grid1.Cell(j, 6).Text, 1) = "[" Then
                                F_TQDE.Grid1.Cell(j, 6).Text = Replace(Replace(F_TQDE.Grid1.Cell(j, 6).Text, "[", ""), "]", "")
                            End If
                        End If
                    Next
                Else
                    For j = 1 To F_TQDE.Grid1.Rows - 1
                        If F_TQDE.Grid1.Cell(j, 1).Text = .Cell(i, 3).Text Then
                            ' The leading-bracket check keeps a value from being wrapped twice
                            ' when the dialog is applied again.
                            If Strings.Left(F_TQDE.Grid1.Cell(j, 6).Text, 1) <> "[" Then
                                F_TQDE.Grid1.Cell(j, 6).Text = "[" & F_TQDE.Grid1.Cell(j, 6).Text & "]"
                            End If
                        End If
                    Next
                End If
            Next
        End With

        ' Close ends the dialog before it is disposed, so the windows behind it are enabled again.
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' One handler serves Grid1 and Grid3, so those two allow one selected row each, while Grid2
    ''' allows several. The sender is used late-bound as a grid.
    ''' </summary>
    Private Sub Grid1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Grid3.MouseClick, Grid1.MouseClick
        With sender
            ' Only clicks in the flag column clear other rows. The clicked row keeps whatever text
            ' the user typed into it.
            If .ActiveCell.Col = 1 Then
                For i = 1 To .Rows - 1
                    If i <> .ActiveCell.Row Then
                        .Cell(i, 1).Text = ""
                    End If
                Next
            End If
        End With
    End Sub

    ''' <summary>
    ''' Keeps the form height in step when any group box resizes, using the same formula as the Load
    ''' handler.
    ''' </summary>
    Private Sub GroupBox1_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupBox1.SizeChanged, GroupBox2.SizeChanged, GroupBox3.SizeChanged
        Me.Height = Me.GroupBox1.Height + Me.GroupBox2.Height + Me.GroupBox3.Height + 80
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Closing without applying leaves F_TQDE unchanged. The FormClosed handler then disposes
        ' the dialog.
        Me.Close()
    End Sub
End Class
