' Fills the Grid1 report form from the rows of FXMQD.GridM. Gsqdb takes one source row, FB, and
' picks one of three layouts from that row's contents. It then writes FB as a bold header and
' copies the rows that follow it, inserting grid rows once the template's fixed area is used up,
' and finally runs every cell through CGXTR. Sytjfxb copies all of GridM, fourteen columns per
' row, and stamps a title line from GetPValuebyCode. Both methods unlock Grid1 and suspend
' redrawing while they write, and Gsqdb also reads shared settings from FrmMAIN (CheckBox20,
' RJCSGRID cell (9,2)) and the RJDQ value.
Imports FlexCell


Partial Public Class CGXT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Child-row offset from FB used by every loop in Gsqdb; being a class field, it keeps the last
    ''' offset after the call returns.
    ''' </summary>
    Dim k As Short
    ''' <summary>
    ''' Row counter for the linear scans of GridM that resolve referenced unit prices in Gsqdb; also
    ''' a class field.
    ''' </summary>
    Dim l As Short


    ''' <summary>
    ''' FB is the GridM row used as the header; its children are taken to be rows FB+1 onward, and
    ''' their count comes from m_Root.FindNode(FB + 1).ChildrenCount.
    ''' </summary>
    Public Sub Gsqdb(ByVal FB As Double)

        ' Any failing cell read or write falls through to the next statement, so a missing row or
        ' column leaves cells unwritten instead of aborting the fill.
        On Error Resume Next
        ' Runs before Grid1 is unlocked and before any cell of it is written.
        Call CLSJCL.qddjfxb()
        Grid1.Locked = False
        With FXMQD.GridM
            ' First layout: chosen when column 6 holds the literal text or column 19's Tag is
            ' "15". Because VB's Or does not short-circuit, both operands are always evaluated.
            If .Cell(FB, 6).Text = "独立费用" Or .Cell(FB, 19).Tag = "15" Then
                ' Repainting is suspended for the bulk writes and resumed once after the CGXTR
                ' pass.
                Grid1.AutoRedraw = False
                Grid1.Refresh()
                ' This layout writes the header to row 4 and uses only five columns; column 3 is
                ' blanked for the header.
                Grid1.Cell(4, 1).Text = .Cell(FB, 3).Text
                Grid1.Cell(4, 2).Text = .Cell(FB, 6).Text
                Grid1.Cell(4, 3).Text = ""
                Grid1.Cell(4, 4).Text = .Cell(FB, 17).Text
                Grid1.Cell(4, 5).Text = .Cell(FB, 20).Text
                Grid1.Range(4, 1, 4, 5).FontBold = True
                Grid1.Range(4, 1, 4, 5).FontSize = 11
                ' j is the next Grid1 row to fill. With FB = 10 and three children, GridM rows 11,
                ' 12 and 13 land in Grid1 rows 5, 6 and 7.
                j = 5
                For k = 1 To m_Root.FindNode(FB + 1).ChildrenCount
                    ' When CheckBox20 is checked, children with an empty column 3 are skipped and
                    ' take no Grid1 row. Unchecked, every child is copied.
                    If FrmMAIN.CheckBox20.Checked = True Then
                        If Len(.Cell(FB + k, 3).Text) <> 0 Then
                            Grid1.Cell(j, 1).Text = .Cell(FB + k, 3).Text
                            Grid1.Cell(j, 2).Text = .Cell(FB + k, 6).Text
                            ' Column 30 takes precedence: "1.2,0.8" is shown as "1.2×0.8".
                            ' Otherwise columns 12 and 15 are joined, so "5" and "3" give "5×3".
                            ' If both are empty, the cell keeps its prior text.
                            If .Cell(FB + k, 30).Text <> "" Then
                                Grid1.Cell(j, 3).Text = Replace(.Cell(FB + k, 30).Text, ",", "×")
                            ElseIf .Cell(FB + k, 12).Text <> "" Then
                                Grid1.Cell(j, 3).Text = .Cell(FB + k, 12).Text & "×" & .Cell(FB + k, 15).Text
                            End If
                            Grid1.Cell(j, 4).Text = .Cell(FB + k, 17).Text
                            Grid1.Cell(j, 5).Text = .Cell(FB + k, 20).Text
                            j = j + 1
                            ' Once j reaches 26, a blank row is inserted at j before each further
                            ' item, so items beyond the template's fixed rows push the rows below
                            ' down instead of overwriting them.
                            If j >= 26 Then
                                Grid1.InsertRow(j, 1)
                            End If
                        End If
                    Else
                        ' Same mapping as the filtered path, but applied to every child, including
                        ' ones with an empty column 3.
                        Grid1.Cell(j, 1).Text = .Cell(FB + k, 3).Text
                        Grid1.Cell(j, 2).Text = .Cell(FB + k, 6).Text
                        If .Cell(FB + k, 30).Text <> "" Then
                            Grid1.Cell(j, 3).Text = Replace(.Cell(FB + k, 30).Text, ",", "×")
                        ElseIf .Cell(FB + k, 12).Text <> "" Then
                            Grid1.Cell(j, 3).Text = .Cell(FB + k, 12).Text & "×" & .Cell(FB + k, 15).Text
                        End If
                        Grid1.Cell(j, 4).Text = .Cell(FB + k, 17).Text
                        Grid1.Cell(j, 5).Text = .Cell(FB + k, 20).Text
                        j = j + 1
                        If j >= 26 Then
                            Grid1.InsertRow(j, 1)
                        End If
                    End If
                Next
            ' Second layout: column 18 is positive, or column 19's Tag is "12" or "13". It is
            ' tested only when the first layout did not match.
            ElseIf .Cell(FB, 18).DoubleValue > 0 Or .Cell(FB, 19).Tag = "12" Or .Cell(FB, 19).Tag = "13" Then
                Grid1.AutoRedraw = False
                Grid1.Refresh()
                ' The comparison converts the cell text to a number, so "1" selects the narrower
                ' layout without source column 5. Any other value adds column 5 at Grid1 column 2
                ' and shifts the remaining columns right by one.
                If FrmMAIN.RJCSGRID.Cell(9, 2).Text = 1 Then
                    Grid1.Cell(5, 1).Text = .Cell(FB, 3).Text
                    Grid1.Cell(5, 2).Text = .Cell(FB, 6).Text
                    Grid1.Cell(5, 3).Text = .Cell(FB, 10).Text
                    Grid1.Cell(5, 4).Text = .Cell(FB, 12).Text
                    Grid1.Cell(5, 5).Text = .Cell(FB, 16).Text
                    Grid1.Cell(5, 6).Text = .Cell(FB, 15).Text
                    Grid1.Cell(5, 7).Text = .Cell(FB, 18).Text
                    Grid1.Cell(5, 8).Text = .Cell(FB, 17).Text
                Else
                    Grid1.Cell(5, 1).Text = .Cell(FB, 3).Text
                    Grid1.Cell(5, 2).Text = .Cell(FB, 5).Text
                    Grid1.Cell(5, 3).Text = .Cell(FB, 6).Text
                    Grid1.Cell(5, 4).Text = .Cell(FB, 10).Text
                    Grid1.Cell(5, 5).Text = .Cell(FB, 12).Text
                    Grid1.Cell(5, 6).Text = .Cell(FB, 16).Text
                    Grid1.Cell(5, 7).Text = .Cell(FB, 15).Text
                    Grid1.Cell(5, 8).Text = .Cell(FB, 18).Text
                    Grid1.Cell(5, 9).Text = .Cell(FB, 17).Text
                End If
                Grid1.Range(5, 1, 5, 8).FontBold = True
                Grid1.Range(5, 1, 5, 8).FontSize = 12
                ' This layout places its header at row 5, so items start at row 6 and rows are
                ' inserted from row 33 on.
                j = 6
                For k = 1 To m_Root.FindNode(FB + 1).ChildrenCount
                    If FrmMAIN.CheckBox20.Checked = True Then
                        If Len(.Cell(FB + k, 3).Text) <> 0 Then
                            If FrmMAIN.RJCSGRID.Cell(9, 2).Text = 1 Then
                                Grid1.Cell(j, 1).Text = .Cell(FB + k, 3).Text
                                Grid1.Cell(j, 2).Text = .Cell(FB + k, 6).Text
                                Grid1.Cell(j, 3).Text = .Cell(FB + k, 10).Text
                                Grid1.Cell(j, 4).Text = .Cell(FB + k, 12).Text
                                Grid1.Cell(j, 5).Text = .Cell(FB + k, 16).Text
                                Grid1.Cell(j, 6).Text = .Cell(FB + k, 15).Text
                                Grid1.Cell(j, 7).Text = .Cell(FB + k, 18).Text
                                Grid1.Cell(j, 8).Text = .Cell(FB + k, 17).Text
                                ' For this RJDQ value, the last column shows column 32 with the
                                ' fixed prefix text removed instead of column 20.
                                If RJDQ = "义乌" Then
                                    Grid1.Cell(j, 9).Text = .Cell(FB + k, 32).Text.Replace("浙江水利建筑", "")
                                Else
                                    Grid1.Cell(j, 9).Text = .Cell(FB + k, 20).Text
                                End If

                                ' Rows with text in the last column are auto-fitted to their
                                ' content but kept at least 28 high. A row fitted to 20 is raised
                                ' to 28, while one fitted to 40 stays at 40.
                                If Grid1.Cell(j, 9).Text <> "" Then
                                    Grid1.Row(j).AutoFit()
                                    If Grid1.Row(j).Height < 28 Then
                                        Grid1.Row(j).Height = 28
                                    End If
                                End If
                            Else
                                ' Items marked with this text in column 23 take their name from
                                ' another row. GridM is scanned from row 1 for the first row whose
                                ' column-2 Tag equals this item's column-15 Tag, and that row's
                                ' column 5 is used. If no row matches, Grid1 column 2 keeps
                                ' whatever it held.
                                If .Cell(FB + k, 23).Text = "引用单价" Then
                                    For l = 1 To .Rows - 1
                                        If .Cell(l, 2).Tag = .Cell(FB + k, 15).Tag Then
                                            Grid1.Cell(j, 2).Text = .Cell(l, 5).Text
                                            Exit For
                                        End If
                                    Next
                                Else
                                    Grid1.Cell(j, 2).Text = .Cell(FB + k, 5).Text
                                End If

                                Grid1.Cell(j, 1).Text = .Cell(FB + k, 3).Text
                                Grid1.Cell(j, 3).Text = .Cell(FB + k, 6).Text
                                Grid1.Cell(j, 4).Text = .Cell(FB + k, 10).Text
                                Grid1.Cell(j, 5).Text = .Cell(FB + k, 12).Text
                                Grid1.Cell(j, 6).Text = .Cell(FB + k, 16).Text
                                Grid1.Cell(j, 7).Text = .Cell(FB + k, 15).Text
                                Grid1.Cell(j, 8).Text = .Cell(FB + k, 18).Text
                                Grid1.Cell(j, 9).Text = .Cell(FB + k, 17).Text
                                If RJDQ = "义乌" Then
                                    Grid1.Cell(j, 9).Text = .Cell(FB + k, 32).Text.Replace("浙江水利建筑", "")
                                Else
                                    Grid1.Cell(j, 9).Text = .Cell(FB + k, 20).Text
                                End If

                                If Grid1.Cell(j, 9).Text <> "" Then
                                    Grid1.Row(j).AutoFit()
                                    If Grid1.Row(j).Height < 28 Then
                                        Grid1.Row(j).Height = 28
                                    End If
                                End If
                            End If
                            j = j + 1
                            ' The threshold is 33 here because the second layout's fixed area
                            ' starts one row lower than the others.
                            If j >= 33 Then
                                Grid1.InsertRow(j, 1)
                            End If
                        End If

                    Else
                        ' When DEMC accepts column 23, column 1 is filled from column 5, and only
                        ' if column 3 is empty. If column 3 has text, column 1 is left untouched
                        ' on the narrow path; the wide path still overwrites it below.
                        If DEMC(.Cell(FB + k, 23).Text) = True Then
                            If .Cell(FB + k, 3).Text = "" Then
                                Grid1.Cell(j, 1).Text = .Cell(FB + k, 5).Text
                            End If
                        Else
                            Grid1.Cell(j, 1).Text = .Cell(FB + k, 3).Text
                        End If
                        If FrmMAIN.RJCSGRID.Cell(9, 2).Text = 1 Then
                            Grid1.Cell(j, 2).Text = .Cell(FB + k, 6).Text
                            Grid1.Cell(j, 3).Text = .Cell(FB + k, 10).Text
                            Grid1.Cell(j, 4).Text = .Cell(FB + k, 12).Text
                            Grid1.Cell(j, 5).Text = .Cell(FB + k, 16).Text
                            Grid1.Cell(j, 6).Text = .Cell(FB + k, 15).Text
                            Grid1.Cell(j, 7).Text = .Cell(FB + k, 18).Text
                            Grid1.Cell(j, 8).Text = .Cell(FB + k, 17).Text
                            If RJDQ = "义乌" Then
                                Grid1.Cell(j, 9).Text = .Cell(FB + k, 32).Text.Replace("浙江水利建筑", "")
                            Else
                                Grid1.Cell(j, 9).Text = .Cell(FB + k, 20).Text
                            End If

                            If Grid1.Cell(j, 9).Text <> "" Then
                                Grid1.Row(j).AutoFit()
                                If Grid1.Row(j).Height < 28 Then
                                    Grid1.Row(j).Height = 28
                                End If
                            End If
                        Else
                            If .Cell(FB + k, 23).Text = "引用单价" Then
                                For l = 1 To .Rows - 1
                                    If .Cell(l, 2).Tag = .Cell(FB + k, 15).Tag Then
                                        Grid1.Cell(j, 2).Text = .Cell(l, 5).Text
                                        Exit For
                                    End If
                                Next
                            Else
                                Grid1.Cell(j, 2).Text = .Cell(FB + k, 5).Text
                            End If

                            Grid1.Cell(j, 1).Text = .Cell(FB + k, 3).Text
                            Grid1.Cell(j, 3).Text = .Cell(FB + k, 6).Text
                            Grid1.Cell(j, 4).Text = .Cell(FB + k, 10).Text
                            Grid1.Cell(j, 5).Text = .Cell(FB + k, 12).Text
                            Grid1.Cell(j, 6).Text = .Cell(FB + k, 16).Text
                            Grid1.Cell(j, 7).Text = .Cell(FB + k, 15).Text
                            Grid1.Cell(j, 8).Text = .Cell(FB + k, 18).Text
                            Grid1.Cell(j, 9).Text = .Cell(FB + k, 17).Text
                            If RJDQ = "义乌" Then
                                Grid1.Cell(j, 10).Text = .Cell(FB + k, 32).Text.Replace("浙江水利建筑", "")
                            Else
                                Grid1.Cell(j, 10).Text = .Cell(FB + k, 20).Text
                            End If

                            If Grid1.Cell(j, 10).Text <> "" Then
                                Grid1.Row(j).AutoFit()
                                If Grid1.Row(j).Height < 28 Then
                                    Grid1.Row(j).Height = 28
                                End If
                            End If
                        End If
                        j = j + 1
                        If j >= 33 Then
                            Grid1.InsertRow(j, 1)
                        End If
                    End If
                Next
            ElseIf FXMQD.GridM.Cell(FB, 18).DoubleValue = 0 Then
                Grid1.AutoRedraw = False
                Grid1.Refresh()
                ' The header returns to row 4. The narrow form has six columns, and the wide form
                ' adds source column 5 as Grid1 column 2.
                If FrmMAIN.RJCSGRID.Cell(9, 2).Text = 1 Then
                    Grid1.Cell(4, 1).Text = .Cell(FB, 3).Text
                    Grid1.Cell(4, 2).Text = .Cell(FB, 6).Text
                    Grid1.Cell(4, 3).Text = .Cell(FB, 10).Text
                    Grid1.Cell(4, 4).Text = .Cell(FB, 12).Text
                    Grid1.Cell(4, 5).Text = .Cell(FB, 15).Text
                    Grid1.Cell(4, 6).Text = .Cell(FB, 17).Text
                Else
                    Grid1.Cell(4, 1).Text = .Cell(FB, 3).Text
                    Grid1.Cell(4, 2).Text = .Cell(FB, 5).Text
                    Grid1.Cell(4, 3).Text = .Cell(FB, 6).Text
                    Grid1.Cell(4, 4).Text = .Cell(FB, 10).Text
                    Grid1.Cell(4, 5).Text = .Cell(FB, 12).Text
                    Grid1.Cell(4, 6).Text = .Cell(FB, 15).Text
                    Grid1.Cell(4, 7).Text = .Cell(FB, 17).Text
                End If
                Grid1.Range(4, 1, 4, 6).FontBold = True
                Grid1.Range(4, 1, 4, 6).FontSize = 11
                j = 5
                For k = 1 To m_Root.FindNode(FB + 1).ChildrenCount
                    If FrmMAIN.CheckBox20.Checked = True Then
                        If Len(.Cell(FB + k, 3).Text) <> 0 Then
                            If FrmMAIN.RJCSGRID.Cell(9, 2).Text = 1 Then
                                Grid1.Cell(j, 1).Text = .Cell(FB + k, 3).Text
                                Grid1.Cell(j, 2).Text = .Cell(FB + k, 6).Text
                                Grid1.Cell(j, 3).Text = .Cell(FB + k, 10).Text
                                Grid1.Cell(j, 4).Text = .Cell(FB + k, 12).Text
                                Grid1.Cell(j, 5).Text = .Cell(FB + k, 15).Text
                                Grid1.Cell(j, 6).Text = .Cell(FB + k, 17).Text
                                Grid1.Cell(j, 7).Text = .Cell(FB + k, 20).Text
                                If RJDQ = "义乌" Then
                                    Grid1.Cell(j, 7).Text = .Cell(FB + k, 32).Text.Replace("浙江水利建筑", "")
                                Else
                                    Grid1.Cell(j, 7).Text = .Cell(FB + k, 20).Text
                                End If

                                If Grid1.Cell(j, 7).Text <> "" Then
                                    Grid1.Row(j).AutoFit()
                                    If Grid1.Row(j).Height < 28 Then
                                        Grid1.Row(j).Height = 28
                                    End If
                                End If
                            Else
                                ' Same referenced-price lookup as in the second layout: first Tag
                                ' match wins, and column 5 of that row supplies the name.
                                If .Cell(FB + k, 23).Text = "引用单价" Then
                                    For l = 1 To .Rows - 1
                                        If .Cell(l, 2).Tag = .Cell(FB + k, 15).Tag Then
                                            Grid1.Cell(j, 2).Text = .Cell(l, 5).Text
                                            Exit For
                                        End If
                                    Next
                                Else
                                    Grid1.Cell(j, 2).Text = .Cell(FB + k, 5).Text
                                End If

                                Grid1.Cell(j, 1).Text = .Cell(FB + k, 3).Text
                                Grid1.Cell(j, 3).Text = .Cell(FB + k, 6).Text
                                Grid1.Cell(j, 4).Text = .Cell(FB + k, 10).Text
                                Grid1.Cell(j, 5).Text = .Cell(FB + k, 12).Text
                                Grid1.Cell(j, 6).Text = .Cell(FB + k, 15).Text
                                Grid1.Cell(j, 7).Text = .Cell(FB + k, 17).Text
                                If RJDQ = "义乌" Then
                                    Grid1.Cell(j, 8).Text = .Cell(FB + k, 32).Text.Replace("浙江水利建筑", "")
                                Else
                                    Grid1.Cell(j, 8).Text = .Cell(FB + k, 20).Text
                                End If

                                If Grid1.Cell(j, 8).Text <> "" Then
                                    Grid1.Row(j).AutoFit()
                                    If Grid1.Row(j).Height < 28 Then
                                        Grid1.Row(j).Height = 28
                                    End If
                                End If
                            End If
                            j = j + 1
                            ' This layout inserts rows from row 29 on, between the first layout's
                            ' 26 and the second's 33.
                            If j >= 29 Then
                                Grid1.InsertRow(j, 1)
                            End If
                        End If

                    Else
                        ' Same DEMC rule as in the second layout: column 5 replaces column 1 only
                        ' when column 3 is blank.
                        If DEMC(.Cell(FB + k, 23).Text) = True Then
                            If .Cell(FB + k, 3).Text = "" Then
                                Grid1.Cell(j, 1).Text = .Cell(FB + k, 5).Text
                            End If
                        Else
                            Grid1.Cell(j, 1).Text = .Cell(FB + k, 3).Text
                        End If
                        If FrmMAIN.RJCSGRID.Cell(9, 2).Text = 1 Then
                            Grid1.Cell(j, 2).Text = .Cell(FB + k, 6).Text
                            Grid1.Cell(j, 3).Text = .Cell(FB + k, 10).Text
                            Grid1.Cell(j, 4).Text = .Cell(FB + k, 12).Text
                            Grid1.Cell(j, 5).Text = .Cell(FB + k, 15).Text
                            Grid1.Cell(j, 6).Text = .Cell(FB + k, 17).Text
                            If RJDQ = "义乌" Then
                                Grid1.Cell(j, 7).Text = .Cell(FB + k, 32).Text.Replace("浙江水利建筑", "")
                            Else
                                Grid1.Cell(j, 7).Text = .Cell(FB + k, 20).Text
                            End If

                            If Grid1.Cell(j, 7).Text <> "" Then
                                Grid1.Row(j).AutoFit()
                                If Grid1.Row(j).Height < 28 Then
                                    Grid1.Row(j).Height = 28
                                End If
                            End If
                        Else
                            If .Cell(FB + k, 23).Text = "引用单价" Then
                                For l = 1 To .Rows - 1
                                    If .Cell(l, 2).Tag = .Cell(FB + k, 15).Tag Then
                                        Grid1.Cell(j, 2).Text = .Cell(l, 5).Text
                                        Exit For
                                    End If
                                Next
                            Else
                                Grid1.Cell(j, 2).Text = .Cell(FB + k, 5).Text
                            End If

                            Grid1.Cell(j, 1).Text = .Cell(FB + k, 3).Text
                            Grid1.Cell(j, 3).Text = .Cell(FB + k, 6).Text
                            Grid1.Cell(j, 4).Text = .Cell(FB + k, 10).Text
                            Grid1.Cell(j, 5).Text = .Cell(FB + k, 12).Text
                            Grid1.Cell(j, 6).Text = .Cell(FB + k, 15).Text
                            Grid1.Cell(j, 7).Text = .Cell(FB + k, 17).Text
                            If RJDQ = "义乌" Then
                                Grid1.Cell(j, 8).Text = .Cell(FB + k, 32).Text.Replace("浙江水利建筑", "")
                            Else
                                Grid1.Cell(j, 8).Text = .Cell(FB + k, 20).Text
                            End If

                            If Grid1.Cell(j, 8).Text <> "" Then
                                Grid1.Row(j).AutoFit()
                                If Grid1.Row(j).Height < 28 Then
                                    Grid1.Row(j).Height = 28
                                End If
                            End If
                        End If
                        j = j + 1
                        If j >= 29 Then
                            Grid1.InsertRow(j, 1)
                        End If
                    End If
                Next
            End If
        End With
        ' Post-pass over every cell outside row 0 and column 0, including the template's own text.
        ' Each cell ends up holding whatever CGXTR returns for its current text.
        For m = 1 To Grid1.Rows - 1
            For n = 1 To Grid1.Cols - 1
                Grid1.Cell(m, n).Text = CGXTR(Grid1.Cell(m, n).Text)
            Next
        Next
        ' Redraw is turned back on in one step, so the form repaints once with all rows and
        ' heights in place.
        Grid1.AutoRedraw = True
        Grid1.Refresh()
    End Sub


    ''' <summary>
    ''' Copies every data row of GridM into Grid1 starting at row 5. Source row i goes to Grid1 row
    ''' i + 4, with fourteen source columns taken in order and 22 left out.
    ''' </summary>
    Sub Sytjfxb()
        Dim s1 As FlexCell.Grid
        On Error Resume Next
        s1 = FXMQD.GridM
        Grid1.Locked = False
        Grid1.AutoRedraw = False
        ' Row 0 of GridM is skipped, so a source with 10 rows copies 9.
        For i = 1 To s1.Rows - 1
            Grid1.Cell(i + 4, 1).Text = s1.Cell(i, 3).Text
            Grid1.Cell(i + 4, 2).Text = s1.Cell(i, 5).Text
            Grid1.Cell(i + 4, 3).Text = s1.Cell(i, 6).Text
            Grid1.Cell(i + 4, 4).Text = s1.Cell(i, 10).Text
            Grid1.Cell(i + 4, 5).Text = s1.Cell(i, 12).Text
            Grid1.Cell(i + 4, 6).Text = s1.Cell(i, 15).Text
            Grid1.Cell(i + 4, 7).Text = s1.Cell(i, 16).Text
            Grid1.Cell(i + 4, 8).Text = s1.Cell(i, 17).Text
            Grid1.Cell(i + 4, 9).Text = s1.Cell(i, 18).Text
            Grid1.Cell(i + 4, 10).Text = s1.Cell(i, 19).Text
            Grid1.Cell(i + 4, 11).Text = s1.Cell(i, 20).Text
            Grid1.Cell(i + 4, 12).Text = s1.Cell(i, 21).Text
            Grid1.Cell(i + 4, 13).Text = s1.Cell(i, 23).Text
            Grid1.Cell(i + 4, 14).Text = s1.Cell(i, 24).Text
            ' Each copied row inserts one row just above Grid1's last row, so the grid grows by
            ' one per source row and its final row stays at the bottom.
            Grid1.InsertRow(Grid1.Rows - 1, 1)
        Next
        ' After the loop, two rows are trimmed from the end. A grid that starts with 30 rows and
        ' copies 9 source rows grows to 39 and finishes with 37.
        Grid1.Rows = Grid1.Rows - 2
        Grid1.AutoRedraw = True
        Grid1.Refresh()


        ' Clears only the local reference; FXMQD.GridM itself is left in place.
        s1 = Nothing
        With Grid1
            ' Row 3, column 1 receives a fixed label followed by the value GetPValuebyCode returns
            ' for "GCMC". It is written after the copy, so the copy loop, which begins at row 5,
            ' cannot overwrite it.
            .Cell(3, 1).Text = "工程名称：" & GetPValuebyCode("GCMC")
            .AutoRedraw = True
            .Refresh()
        End With


   End Sub


End Class
