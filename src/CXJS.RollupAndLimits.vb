' Recomputes the money columns of FXMQD.GridM, where columns 17 and 18 are the quantity in column
' 12 times the unit prices in columns 15 and 16. Parent rows in the m_Root tree take their totals
' from their children and derive unit prices back from those totals. Grid row r matches the tree
' node at absolute index r + 1, so a child's row is its AbsIndex - 1. Jsdj refreshes the whole
' grid, rowcell refreshes one edited row and its direct parent, and xjjc checks unit prices
' against limits held in column 17's Tag, collecting hits in XJROW. SUMA and SUMB are class-level
' running sums that are reset before each use.
Imports FlexCell
Partial Public Class CXJS


    ''' <summary>
    ''' Works in two passes: first every row gets its own totals, then a bottom-up pass overwrites
    ''' parent rows from their children. Because On Error Resume Next is active, a statement that
    ''' fails, such as converting a blank text in a division, is skipped and the cell keeps its
    ''' previous text.
    ''' </summary>
    Sub Jsdj()

        '计算单价
        On Error Resume Next

        Dim newnode As Node
        Dim row As Int16

        Dim count As Double
        Dim depth As Int16

        With FXMQD.GridM

            ' Clears any limit-check result from xjjc, since the prices it was based on are about
            ' to change.
            XJROW = ""
            For i = 1 To .Rows - 1

                ' Rows for which DEMC accepts column 23 always use 2 decimals and are computed
                ' even when the quantity is zero. Other rows use the decimal count chosen in
                ' FrmMAIN.DomainUpDown4. The FormatNumber flags add a leading zero and no digit
                ' grouping, so the text can later be read back as a number.
                If DEMC(.Cell(i, 23).Text) Then
                    If .Cell(i, 15).Text <> "" Then
                        .Cell(i, 17).Text = FormatNumber(.Cell(i, 12).DoubleValue * .Cell(i, 15).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                    Else
                        .Cell(i, 17).Text = ""
                    End If

                    If .Cell(i, 16).Text <> "" Then
                        .Cell(i, 18).Text = FormatNumber(.Cell(i, 12).DoubleValue * .Cell(i, 16).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                    Else
                        .Cell(i, 18).Text = ""
                    End If
                Else
                    ' A non-DEMC row gets totals only if its quantity is nonzero and at least one
                    ' unit price is filled; otherwise both totals are blanked.
                    If (.Cell(i, 12).DoubleValue <> 0 And .Cell(i, 15).Text <> "") Or _
                        (.Cell(i, 12).DoubleValue <> 0 And .Cell(i, 16).Text <> "") Then
                        If .Cell(i, 15).Text <> "" Then
                            .Cell(i, 17).Text = FormatNumber(.Cell(i, 12).DoubleValue * .Cell(i, 15).DoubleValue, FrmMAIN.DomainUpDown4.Text, TriState.True, TriState.False, TriState.False)
                        Else
                            .Cell(i, 17).Text = ""
                        End If

                        If .Cell(i, 16).Text <> "" Then
                            .Cell(i, 18).Text = FormatNumber(.Cell(i, 12).DoubleValue * .Cell(i, 16).DoubleValue, FrmMAIN.DomainUpDown4.Text, TriState.True, TriState.False, TriState.False)
                        Else
                            .Cell(i, 18).Text = ""
                        End If
                    Else
                        .Cell(i, 17).Text = ""
                        .Cell(i, 18).Text = ""
                    End If
                End If
            Next

            ' Runs from the last row up, so every child row is finished before its parent reads
            ' it; a top-down order would sum stale child totals.
            For row = .Rows - 1 To 1 Step -1
                SUMA = 0
                SUMB = 0
                newnode = m_Root.FindNode(row + 1)
                count = newnode.Nodes.Count()
                ' A parent with a single child is rolled up only when its quantity is nonzero.
                If count > 1 Or (count > 0 And .Cell(row, 12).DoubleValue <> 0) Then
                    ' A single child is assumed to sit on the next row. With equal quantities the
                    ' child's unit prices are copied as they are; otherwise the child's totals are
                    ' copied and unit prices derived from them, e.g. total 150 over quantity 4
                    ' gives 37.50.
                    If count = 1 Then
                        If .Cell(row, 12).DoubleValue = .Cell(row + 1, 12).DoubleValue Then
                            .Cell(row, 15).Text = .Cell(row + 1, 15).Text
                            .Cell(row, 16).Text = .Cell(row + 1, 16).Text
                        Else
                            .Cell(row, 17).Text = .Cell(row + 1, 17).Text
                            .Cell(row, 18).Text = .Cell(row + 1, 18).Text

                            .Cell(row, 15).Text = FormatNumber(.Cell(row, 17).Text / .Cell(row, 12).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                            If .Cell(row, 18).Text <> "" Then .Cell(row, 16).Text = FormatNumber(.Cell(row, 18).Text / .Cell(row, 12).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                        End If
                        ' The total is always rebuilt as quantity times the rounded unit price, so
                        ' it can differ slightly from the child's total.
                        .Cell(row, 17).Text = FormatNumber(.Cell(row, 12).DoubleValue * .Cell(row, 15).DoubleValue, FrmMAIN.DomainUpDown4.Text, TriState.True, TriState.False, TriState.False)
                        If .Cell(row, 16).Text <> "" Then .Cell(row, 18).Text = FormatNumber(.Cell(row, 12).DoubleValue * .Cell(row, 16).DoubleValue, FrmMAIN.DomainUpDown4.Text, TriState.True, TriState.False, TriState.False)
                    ElseIf count > 1 Then
                        ' Sums the children's totals by mapping each child node back to its grid
                        ' row through AbsIndex - 1.
                        For j = 1 To count
                            SUMA = SUMA + .Cell(newnode.Nodes(j).AbsIndex - 1, 17).DoubleValue
                            SUMB = SUMB + .Cell(newnode.Nodes(j).AbsIndex - 1, 18).DoubleValue
                        Next
                        .Cell(row, 17).Text = SUMA
                        ' With zero quantity no unit price can be derived, so column 15 is cleared
                        ' and column 17 keeps the raw sum. A quantity text starting with "{" keeps
                        ' the sum as the total, formatted with DomainUpDown5's decimals.
                        If .Cell(row, 12).DoubleValue = 0 Then
                            .Cell(row, 15).Text = ""
                        ElseIf .Cell(row, 12).Text(0) = "{" Then
                            .Cell(row, 17).Text = FormatNumber(SUMA, FrmMAIN.DomainUpDown5.Text, TriState.True, TriState.False, TriState.False)
                        Else
                            ' The unit price is rounded to 2 decimals before the total is rebuilt
                            ' from it, e.g. a sum of 100 over quantity 3 gives 33.33 and a total
                            ' of 99.99.
                            .Cell(row, 15).Text = FormatNumber(SUMA / .Cell(row, 12).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                            .Cell(row, 17).Text = FormatNumber(.Cell(row, 12).DoubleValue * .Cell(row, 15).DoubleValue, FrmMAIN.DomainUpDown4.Text, TriState.True, TriState.False, TriState.False)
                        End If

                        ' A zero sum blanks column 18 instead of showing 0. With zero quantity the
                        ' raw sum is kept, and otherwise column 16 is derived the same way as
                        ' column 15.
                        If SUMB = 0 Then
                            .Cell(row, 18).Text = ""
                        ElseIf .Cell(row, 12).DoubleValue = 0 Then
                            .Cell(row, 18).Text = SUMB
                        Else
                            .Cell(row, 18).Text = SUMB
                            .Cell(row, 16).Text = FormatNumber(SUMB / .Cell(row, 12).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                            .Cell(row, 18).Text = FormatNumber(.Cell(row, 12).DoubleValue * .Cell(row, 16).DoubleValue, FrmMAIN.DomainUpDown4.Text, TriState.True, TriState.False, TriState.False)
                        End If
                    End If
                End If
            Next

        End With




    End Sub

    ''' <summary>
    ''' Builds XJROW as a flat comma-separated list of row and flag pairs, e.g. "3,高,7,设备低". The
    ''' list starts empty on each call.
    ''' </summary>
    Sub xjjc()
        Dim i As Int16
        With FXMQD.GridM

            XJROW = ""

            For i = 1 To .Rows - 1
                ' Column 17's Tag holds comma-separated limits. Tags other than empty or a lone
                ' comma are read as having at least two fields.
                If .Cell(i, 17).Tag <> "" And .Cell(i, 17).Tag <> "," Then
                    ' Field 0 is an upper limit for column 15, flagged "高" when the price is above
                    ' it. Val turns a blank or non-numeric field into 0, and a zero limit disables
                    ' that check. For example, a Tag of "50,10" with price 60 flags "高".
                    If Microsoft.VisualBasic.Val(.Cell(i, 17).Tag.Split(",").GetValue(0)) <> 0 And Microsoft.VisualBasic.Val(.Cell(i, 17).Tag.Split(",").GetValue(0)) < .Cell(i, 15).DoubleValue Then
                        If XJROW = "" Then
                            XJROW = i & ",高"
                        Else
                            XJROW = XJROW & "," & i & ",高"
                        End If
                    End If
                    ' Field 1 is a lower limit for column 15, flagged "低" when the price is below
                    ' it.
                    If Microsoft.VisualBasic.Val(.Cell(i, 17).Tag.Split(",").GetValue(1)) <> 0 And Microsoft.VisualBasic.Val(.Cell(i, 17).Tag.Split(",").GetValue(1)) > .Cell(i, 15).DoubleValue Then
                        If XJROW = "" Then
                            XJROW = i & ",低"
                        Else
                            XJROW = XJROW & "," & i & ",低"
                        End If
                    End If

                    ' Only a four-field Tag carries limits for column 16, checked the same way and
                    ' flagged with the "设备" prefix.
                    If .Cell(i, 17).Tag.Split(",").Length = 4 Then
                        If Microsoft.VisualBasic.Val(.Cell(i, 17).Tag.Split(",").GetValue(2)) <> 0 And Microsoft.VisualBasic.Val(.Cell(i, 17).Tag.Split(",").GetValue(2)) < .Cell(i, 16).DoubleValue Then
                            If XJROW = "" Then
                                XJROW = i & ",设备高"
                            Else
                                XJROW = XJROW & "," & i & ",设备高"
                            End If
                        End If
                        If Microsoft.VisualBasic.Val(.Cell(i, 17).Tag.Split(",").GetValue(3)) <> 0 And Microsoft.VisualBasic.Val(.Cell(i, 17).Tag.Split(",").GetValue(3)) > .Cell(i, 16).DoubleValue Then
                            If XJROW = "" Then
                                XJROW = i & ",设备低"
                            Else
                                XJROW = XJROW & "," & i & ",设备低"
                            End If
                        End If
                    End If
                End If
            Next
        End With

    End Sub

    ''' <summary>
    ''' Updates the edited row drow and then its immediate parent row. Levels above the parent are
    ''' not recomputed here, which Jsdj does for the whole tree.
    ''' </summary>
    Sub rowcell(ByRef drow As Int16)

        On Error Resume Next
        Dim newnode, newnode1 As Node
        Dim depth As Int16
        ' newnode1 is the parent of drow's node. depth is the parent's grid row, and count is how
        ' many children the parent has.
        newnode1 = m_Root.FindNode(drow + 1).Parent
        newnode = m_Root.FindNode(drow + 1)
        SUMA = 0
        SUMB = 0
        Dim count As Double
        depth = newnode1.AbsIndex - 1
        count = newnode1.Nodes.Count()
        With FXMQD.GridM
            ' Repainting is switched off while many cells are written. Under On Error Resume Next
            ' a failing statement is skipped, so execution still reaches the lines that switch it
            ' back on.
            .AutoRedraw = 0
            ' A leaf row's totals come only from its quantity and unit prices. A blank quantity
            ' text blanks both totals, and a blank price blanks only its own total.
            If newnode.Nodes.Count() = 0 Then
                Select Case .Cell(drow, 12).Text
                    Case ""
                        .Cell(drow, 17).Text = ""
                        .Cell(drow, 18).Text = ""
                    Case Else
                        Select Case .Cell(drow, 15).Text
                            Case ""
                                .Cell(drow, 17).Text = ""
                            Case Else
                                .Cell(drow, 17).Text = FormatNumber(.Cell(drow, 12).DoubleValue * .Cell(drow, 15).DoubleValue, FrmMAIN.DomainUpDown4.Text, TriState.True, TriState.False, TriState.False)
                        End Select
                        Select Case .Cell(drow, 16).Text
                            Case ""
                                .Cell(drow, 18).Text = ""
                            Case Else
                                .Cell(drow, 18).Text = FormatNumber(.Cell(drow, 12).DoubleValue * .Cell(drow, 16).DoubleValue, FrmMAIN.DomainUpDown4.Text, TriState.True, TriState.False, TriState.False)
                        End Select
                End Select

            Else
                SUMA = 0
                SUMB = 0
                For j = 1 To newnode.Nodes.Count()
                    SUMA = SUMA + .Cell(newnode.Nodes(j).AbsIndex - 1, 17).DoubleValue
                    SUMB = SUMB + .Cell(newnode.Nodes(j).AbsIndex - 1, 18).DoubleValue
                Next

                ' When the quantity text is blank or starts with "{", unit prices are cleared and
                ' the children's sums become the totals, using DomainUpDown5's decimals.
                If .Cell(drow, 12).Text = "" Then
                    .Cell(drow, 15).Text = ""
                    .Cell(drow, 16).Text = ""
                    .Cell(drow, 17).Text = FormatNumber(SUMA, FrmMAIN.DomainUpDown5.Text, TriState.True, TriState.False, TriState.False)
                    If SUMB = 0 Then
                        .Cell(drow, 18).Text = ""
                    Else
                        .Cell(drow, 18).Text = FormatNumber(SUMB, FrmMAIN.DomainUpDown5.Text, TriState.True, TriState.False, TriState.False)
                    End If
                ElseIf .Cell(drow, 12).Text(0) = "{" Then
                    .Cell(drow, 15).Text = ""
                    .Cell(drow, 16).Text = ""
                    .Cell(drow, 17).Text = FormatNumber(SUMA, FrmMAIN.DomainUpDown5.Text, TriState.True, TriState.False, TriState.False)
                    If SUMB = 0 Then
                        .Cell(drow, 18).Text = ""
                    Else
                        .Cell(drow, 18).Text = FormatNumber(SUMB, FrmMAIN.DomainUpDown5.Text, TriState.True, TriState.False, TriState.False)
                    End If
                Else
                    ' With a numeric quantity, a zero sum leaves columns 15 and 17 as they were.
                    ' Column 18 is cleared unless its sum is positive.
                    If SUMA <> 0 Then
                        .Cell(drow, 15).Text = FormatNumber(SUMA / .Cell(drow, 12).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                        .Cell(drow, 17).Text = FormatNumber(.Cell(drow, 12).DoubleValue * .Cell(drow, 15).DoubleValue, FrmMAIN.DomainUpDown4.Text, TriState.True, TriState.False, TriState.False)
                    End If
                    If SUMB > 0 Then
                        .Cell(drow, 16).Text = FormatNumber(SUMB / .Cell(drow, 12).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                        .Cell(drow, 18).Text = FormatNumber(.Cell(drow, 12).DoubleValue * .Cell(drow, 16).DoubleValue, FrmMAIN.DomainUpDown4.Text, TriState.True, TriState.False, TriState.False)
                    Else
                        .Cell(drow, 16).Text = ""
                        .Cell(drow, 18).Text = ""
                    End If
                End If

            End If
            ' The parent is rolled up from all of its children, which now include drow's new
            ' totals.
            If count > 0 Then
                ' With one child of equal, nonzero quantity, columns 15 to 18 are copied
                ' from the next row.
                If count = 1 And .Cell(depth, 12).DoubleValue = .Cell(depth + 1, 12).DoubleValue And .Cell(depth, 12).DoubleValue <> 0 Then
                    .Cell(depth, 15).Text = .Cell(depth + 1, 15).Text
                    .Cell(depth, 16).Text = .Cell(depth + 1, 16).Text
                    .Cell(depth, 17).Text = .Cell(depth + 1, 17).Text
                    .Cell(depth, 18).Text = .Cell(depth + 1, 18).Text
                Else
                    ' Each sum is written raw first and then reformatted below, depending on the
                    ' parent's quantity.
                    SUMA = 0
                    SUMB = 0
                    For j = 1 To newnode1.Nodes.Count()
                        SUMA = SUMA + .Cell(newnode1.Nodes(j).AbsIndex - 1, 17).DoubleValue
                        SUMB = SUMB + .Cell(newnode1.Nodes(j).AbsIndex - 1, 18).DoubleValue
                    Next
                    .Cell(depth, 17).Text = SUMA
                    If SUMB = 0 Then
                        .Cell(depth, 18).Text = ""
                    Else
                        .Cell(depth, 18).Text = SUMB
                    End If
                    ' With zero quantity the parent keeps the sums as totals; with a nonzero
                    ' quantity it derives unit prices as in the drow case.
                    If .Cell(depth, 12).DoubleValue = 0 Then
                        .Cell(depth, 17).Text = FormatNumber(SUMA, FrmMAIN.DomainUpDown5.Text, TriState.True, TriState.False, TriState.False)
                        If SUMB = 0 Then
                            .Cell(depth, 18).Text = ""
                        Else
                            .Cell(depth, 18).Text = FormatNumber(SUMB, FrmMAIN.DomainUpDown5.Text, TriState.True, TriState.False, TriState.False)
                        End If
                    End If
                    If .Cell(depth, 12).DoubleValue <> 0 Then
                        If SUMA <> 0 Then
                            .Cell(depth, 15).Text = FormatNumber(SUMA / .Cell(depth, 12).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                            .Cell(depth, 17).Text = FormatNumber(.Cell(depth, 12).DoubleValue * .Cell(depth, 15).DoubleValue, FrmMAIN.DomainUpDown4.Text, TriState.True, TriState.False, TriState.False)
                        End If
                        If SUMB > 0 Then
                            .Cell(depth, 16).Text = FormatNumber(SUMB / .Cell(depth, 12).DoubleValue, 2, TriState.True, TriState.False, TriState.False)
                            .Cell(depth, 18).Text = FormatNumber(.Cell(depth, 12).DoubleValue * .Cell(depth, 16).DoubleValue, FrmMAIN.DomainUpDown4.Text, TriState.True, TriState.False, TriState.False)
                        Else
                            .Cell(depth, 16).Text = ""
                            .Cell(depth, 18).Text = ""
                        End If
                    End If
                End If
            End If

            ' For a row marked "引用单价", column 15's Tag is matched against the column 2 Tag of each
            ' row, and the first match's unit price replaces drow's price. This runs after the
            ' parent rollup above.
            If .Cell(drow, 23).Text = "引用单价" Then
                For l = 1 To .Rows - 1
                    If .Cell(l, 2).Tag = .Cell(drow, 15).Tag Then
                        .Cell(drow, 15).Text = .Cell(l, 15).DoubleValue
                        .Cell(drow, 17).Text = FormatNumber(.Cell(drow, 12).DoubleValue * .Cell(drow, 15).DoubleValue, FrmMAIN.DomainUpDown4.Text, TriState.True, TriState.False, TriState.False)
                        Exit For
                    End If
                Next
            End If

            .AutoRedraw = 1
            .Refresh()
        End With
    End Sub
End Class
