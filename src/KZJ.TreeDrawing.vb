' Custom-paints cells of the GridM grid. Flagged rows get a star, and page-break rows (column-30
' tag "True") get a dashed line across them. The tree column gets connector lines, an expand box
' and coloured text, taken from m_Root when LX is 1 or m_Tree2 when LX is 2. Grid row r always
' maps to tree node r+1, and each node Level adds a 10-pixel indent. When FrmMAIN.CheckBox19 is
' checked, tree text is drawn wrapped, and a column width change re-fits each non-page-break row
' through hghh. CellChanging separately records the position of a cell whose text is an equals
' sign.
Partial Public Class KZJ
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs for every cell the grid paints, in three stages: the column-3 star, then the page-break
    ''' line, then the tree drawing. The first two can draw on the same cell, and e.Handled set to
    ''' True keeps the grid from drawing the cell itself.
    ''' </summary>
    Private Sub GridM_OwnerDrawCell(ByVal Sender As Object, ByVal e As FlexCell.Grid.OwnerDrawCellEventArgs) Handles GridM.OwnerDrawCell
        ' With Resume Next, a failing statement (for example a null parent in the ancestor walk)
        ' is skipped and painting goes on with the next one, so a broken row still paints partly.
        On Error Resume Next
        Select Case e.Col
            Case 3
                ' The column-31 tag is compared against lower-case "true", while the page-break
                ' check uses "True".
                If GridM.Cell(e.Row, 31).Tag = "true" Then
                    '查找节点时，如果数据有差异，则标记
                    Dim y1 As Integer, x1 As Integer
                    ' Centres the star vertically, assuming an image about 15 pixels tall. A
                    ' 25-pixel row puts its top 5 pixels down.
                    y1 = e.Bounds.Top + Int((e.Bounds.Height - 15) / 2)
                    x1 = e.Bounds.Left + 2
                    e.Graphics.DrawImage(mStarImage, x1, y1)
                    ' The text starts 16 pixels right of the star so they do not overlap.
                    x1 = x1 + 16
                    e.Graphics.DrawString(GridM.Cell(e.Row, 3).Text, GridM.Cell(e.Row, 3).Font, Brushes.Black, x1, e.Bounds.Top + (e.Bounds.Height - e.Graphics.MeasureString(GridM.Cell(e.Row, 3).Text, GridM.Cell(e.Row, 3).Font).Height) / 2)
                    ' The text is drawn after the star in place of the grid's own drawing of this
                    ' cell, but the page-break and tree drawing below still run for it.
                    e.Handled = True
                End If
        End Select
        ' A page-break row is marked by the column-30 tag, and the line is drawn on every column
        ' after the first two.
        If GridM.Cell(e.Row, 30).Tag = "True" And e.Col > 1 Then
            Dim rtmp As Rectangle = e.Bounds
            Dim dad As New Pen(Color.MidnightBlue, 2)
            dad.DashStyle = Drawing2D.DashStyle.DashDotDot
            ' Only columns 6, 15 and 20 carry the label. Every other column gets one unbroken
            ' dashed line through its middle.
            If e.Col = 6 Or e.Col = 15 Or e.Col = 20 Then
                Dim sf As New StringFormat
                sf.Alignment = StringAlignment.Center
                Dim textPoint As New PointF(rtmp.X + rtmp.Width / 2, rtmp.Y)
                Dim pageText As String = "分 页 线"

                Dim myFont1 As New Font("Arial", 16)
                Dim textBrush As New SolidBrush(System.Drawing.Color.Navy)

                Dim myTextSize As New SizeF    ' Measure the string
                ' The label is measured with the cell font, the same font it is drawn with, so the
                ' gap left in the line matches the text width.
                myTextSize = e.Graphics.MeasureString(pageText, GridM.Cell(e.Row, e.Col).Font)
                ' Draw the string
                e.Graphics.DrawString(pageText, GridM.Cell(e.Row, e.Col).Font, textBrush, textPoint, sf)

                ' Splits the line into two pieces that stop half the label width either side of
                ' the cell centre. In a 200-wide cell with a 60-wide label, they run from 0 to 70
                ' and from 130 to 200.
                e.Graphics.DrawLine(dad, e.Bounds.Left, e.Bounds.Top + e.Bounds.Height \ 2, e.Bounds.Left + e.Bounds.Width \ 2 - myTextSize.Width / 2, e.Bounds.Top + e.Bounds.Height \ 2)
                e.Graphics.DrawLine(dad, e.Bounds.Left + e.Bounds.Width \ 2 + myTextSize.Width / 2, e.Bounds.Top + e.Bounds.Height \ 2, e.Bounds.Right, e.Bounds.Top + e.Bounds.Height \ 2)
            Else
                e.Graphics.DrawLine(dad, e.Bounds.Left, e.Bounds.Top + e.Bounds.Height \ 2, e.Bounds.Left + rtmp.Width, e.Bounds.Top + e.Bounds.Height \ 2)
            End If

        End If

        ' LX picks the tree. Case 1 draws from m_Root in column m_Col, and case 2 draws from
        ' m_Tree2 in column m2_Col, with everything shifted 10 pixels further right.
        Select Case LX
            Case 1
                '第一张表
                Dim n As Node
                ' FindNode is called before the header and column check, so this lookup runs for
                ' every cell painted.
                n = m_Root.FindNode(e.Row + 1)
                If e.Row = 0 Or e.Col <> m_Col Then Exit Sub
                If Not n Is Nothing Then
                    Dim i As Integer, k As Integer
                    Dim n2 As Node
                    Dim bQuit As Boolean, lLevel As Integer
                    ' lLevel is the zero-based depth. A node at Level 1 gets no vertical guides
                    ' and no horizontal stub.
                    lLevel = n.Level - 1
                    Dim linePen As New Pen(System.Drawing.Color.DarkSlateGray, 1)
                    linePen.DashStyle = Drawing2D.DashStyle.Solid
                    ' Each i is one 10-pixel guide column at x = left + 6 + 10*i. For lLevel 2,
                    ' the columns sit at 6, 16 and 26.
                    For i = 0 To lLevel
                        ' For guide columns left of the parent, the loop walks lLevel-1-i parents
                        ' up to the ancestor at that depth. A full-height line is drawn only if
                        ' that ancestor has a later sibling, so the vertical continues down to it.
                        If i < lLevel - 1 Then
                            bQuit = True
                            n2 = n
                            For k = i To lLevel - 2
                                n2 = n2.Parent
                            Next
                            If n2.NextNode Is Nothing Then bQuit = False
                            If bQuit Then
                                e.Graphics.DrawLine(linePen, e.Bounds.Left + 6 + 10 * i, e.Bounds.Top - 1, e.Bounds.Left + 6 + 10 * i, e.Bounds.Bottom + 1)
                            End If
                        ElseIf i = lLevel - 1 Then
                            e.Graphics.DrawLine(linePen, e.Bounds.Left + 6 + 10 * i, e.Bounds.Top - 1, e.Bounds.Left + 6 + 10 * i, e.Bounds.Top + e.Bounds.Height \ 2)
                            If Not n.NextNode Is Nothing Then
                                e.Graphics.DrawLine(linePen, e.Bounds.Left + 6 + 10 * i, e.Bounds.Top + e.Bounds.Height \ 2, e.Bounds.Left + 6 + 10 * i, e.Bounds.Bottom + 1)
                            End If
                        ElseIf i = lLevel Then
                            ' At the node's own column, a half line goes down when
                            ' VisibleNodesCount exceeds 1, which leads to the children shown
                            ' below.
                            If n.VisibleNodesCount > 1 Then
                                e.Graphics.DrawLine(linePen, e.Bounds.Left + 6 + 10 * i, e.Bounds.Top + e.Bounds.Height \ 2, e.Bounds.Left + 6 + 10 * i, e.Bounds.Bottom + 1)
                            End If
                        End If
                        ' The horizontal stub links the parent column to the node column, 10
                        ' pixels long. It is skipped at the top level, where there is no parent
                        ' column.
                        If lLevel > 0 Then
                            e.Graphics.DrawLine(linePen, e.Bounds.Left - 4 + 10 * lLevel, e.Bounds.Top + e.Bounds.Height \ 2, e.Bounds.Left + 6 + 10 * lLevel, e.Bounds.Top + e.Bounds.Height \ 2)
                        End If
                    Next i
                    linePen.Dispose()
                    If n.ChildrenCount > 0 Then
                        ' An 8x8 box sits over the node column, centred vertically, and appears
                        ' only when the node has children. A minus is drawn when expanded and a
                        ' plus when collapsed.
                        Dim rct As New Rectangle(e.Bounds.Left + 2 + lLevel * 10, e.Bounds.Top + (e.Bounds.Height - 9) / 2, 8, 8)
                        e.Graphics.FillRectangle(Brushes.White, rct)
                        e.Graphics.DrawRectangle(Pens.Black, rct)
                        If n.Expanded Then
                            e.Graphics.DrawLine(Pens.Black, rct.Left + 2, rct.Top + 4, rct.Right - 2, rct.Top + 4)
                        Else
                            e.Graphics.DrawLine(Pens.Black, rct.Left + 2, rct.Top + 4, rct.Right - 2, rct.Top + 4)
                            e.Graphics.DrawLine(Pens.Black, rct.Left + 4, rct.Top + 2, rct.Left + 4, rct.Bottom - 2)
                        End If
                    End If
                    ' Text starts at 12 + 10*lLevel pixels, just past the box, so it never
                    ' overlaps the tree lines.
                    Dim c As FlexCell.Cell
                    c = GridM.Cell(e.Row, e.Col)

                    Dim mybrush As Brush
                    ' Unchecked draws one line at a measured, vertically centred point (plus one
                    ' pixel). Checked draws into a rectangle that wraps the text, with the height
                    ' taken from hghh.
                    Select Case FrmMAIN.CheckBox19.Checked
                        Case False
                            ' Rows where DEMC is True for the column-23 text are Maroon when
                            ' RJCSGRID cell (9,2) is 1, and Navy otherwise. Other rows are Navy
                            ' under "经典方案" and Black under any other PSFA.
                            If DEMC(GridM.Cell(e.Row, 23).Text) = True Then
                                If FrmMAIN.RJCSGRID.Cell(9, 2).Text = 1 Then
                                    If PSFA = "经典方案" Then
                                        mybrush = Brushes.Maroon
                                    Else
                                        mybrush = Brushes.Maroon
                                    End If
                                    e.Graphics.DrawString(c.Text, c.Font, mybrush, e.Bounds.Left + 10 * lLevel + 12, e.Bounds.Top + ((e.Bounds.Height - e.Graphics.MeasureString(c.Text, c.Font).Height) / 2) + 1)
                                Else
                                    e.Graphics.DrawString(c.Text, c.Font, Brushes.Navy, e.Bounds.Left + 10 * lLevel + 12, e.Bounds.Top + ((e.Bounds.Height - e.Graphics.MeasureString(c.Text, c.Font).Height) / 2) + 1)
                                End If
                            Else
                                If PSFA = "经典方案" Then
                                    mybrush = Brushes.Navy
                                Else
                                    mybrush = Brushes.Black
                                End If
                                e.Graphics.DrawString(c.Text, c.Font, mybrush, e.Bounds.Left + 10 * lLevel + 12, e.Bounds.Top + ((e.Bounds.Height - e.Graphics.MeasureString(c.Text, c.Font).Height) / 2) + 1)
                            End If
                            c = Nothing

                        Case True
                            c = GridM.Cell(e.Row, e.Col)
                            Dim sf As New StringFormat
                            sf.LineAlignment = StringAlignment.Center
                            If DEMC(GridM.Cell(e.Row, 23).Text) = True Then
                                If FrmMAIN.RJCSGRID.Cell(9, 2).Text = 1 Then
                                    If PSFA = "经典方案" Then
                                        mybrush = Brushes.Maroon
                                    Else
                                        mybrush = Brushes.Maroon
                                    End If
                                    ' In wrapped mode, a column-48 value of "1" overrides the
                                    ' colour with DarkBlue. On the DEMC path, this override
                                    ' applies only when RJCSGRID cell (9,2) is 1.
                                    If GridM.Cell(e.Row, 48).Text = "1" Then
                                        mybrush = Brushes.DarkBlue
                                    End If
                                    ' The rectangle width subtracts the same 10*lLevel+12 indent
                                    ' that hghh uses to measure row height, so the wrapped lines
                                    ' match the row height it set.
                                    e.Graphics.DrawString(c.Text, c.Font, mybrush, New Rectangle(e.Bounds.Left + 10 * lLevel + 12, e.Bounds.Top, e.Bounds.Width - (10 * lLevel + 12), e.Bounds.Height), sf)
                                Else
                                    e.Graphics.DrawString(c.Text, c.Font, Brushes.Navy, New Rectangle(e.Bounds.Left + 10 * lLevel + 12, e.Bounds.Top, e.Bounds.Width - (10 * lLevel + 12), e.Bounds.Height), sf)
                                End If
                            Else
                                If PSFA = "经典方案" Then
                                    mybrush = Brushes.Navy
                                Else
                                    mybrush = Brushes.Black
                                End If
                                If GridM.Cell(e.Row, 48).Text = "1" Then
                                    mybrush = Brushes.DarkBlue
                                End If
                                e.Graphics.DrawString(c.Text, c.Font, mybrush, New Rectangle(e.Bounds.Left + 10 * lLevel + 12, e.Bounds.Top, e.Bounds.Width - (10 * lLevel + 12), e.Bounds.Height), sf)
                            End If
                            c = Nothing

                    End Select

                    e.Handled = True

                End If
            Case 2
                '第二张
                If e.Row = 0 Or e.Col <> m2_Col Then Exit Sub
                Dim n As Node
                n = m_Tree2.FindNode(e.Row + 1)
                If Not n Is Nothing Then
                    Dim i As Integer, k As Integer
                    Dim n2 As Node
                    Dim bQuit As Boolean, lLevel As Integer
                    lLevel = n.Level - 1
                    Dim linePen As New Pen(System.Drawing.Color.DarkSlateGray, 1)
                    linePen.DashStyle = Drawing2D.DashStyle.Solid
                    '画接点线
                    For i = 0 To lLevel + 1
                        If i < lLevel Then
                            bQuit = True
                            n2 = n
                            For k = i To lLevel - 1
                                n2 = n2.Parent
                            Next
                            If n2.NextNode Is Nothing Then bQuit = False
                            If bQuit Then
                                e.Graphics.DrawLine(linePen, e.Bounds.Left + 6 + 10 * i, e.Bounds.Top - 1, e.Bounds.Left + 6 + 10 * i, e.Bounds.Bottom + 1)
                            End If
                        ElseIf i = lLevel Then
                            ' Grid row 1 is the first data row, so it gets no line reaching up
                            ' into the header.
                            If e.Row > 1 Then
                                e.Graphics.DrawLine(linePen, e.Bounds.Left + 6 + 10 * i, e.Bounds.Top - 1, e.Bounds.Left + 6 + 10 * i, e.Bounds.Top + e.Bounds.Height \ 2)

                            End If
                            If Not n.NextNode Is Nothing Then
                                e.Graphics.DrawLine(linePen, e.Bounds.Left + 6 + 10 * i, e.Bounds.Top + e.Bounds.Height \ 2, e.Bounds.Left + 6 + 10 * i, e.Bounds.Bottom + 1)
                            End If


                        ElseIf i = lLevel + 1 Then
                            If n.VisibleNodesCount > 1 Then
                                e.Graphics.DrawLine(linePen, e.Bounds.Left + 6 + 10 * i, e.Bounds.Top + e.Bounds.Height \ 2, e.Bounds.Left + 6 + 10 * i, e.Bounds.Bottom + 1)
                            End If
                        End If

                        ' This stub is drawn for every level, including the top one. It joins the
                        ' parent column at 6+10*lLevel to the node column at 16+10*lLevel.
                        e.Graphics.DrawLine(linePen, e.Bounds.Left + 6 + 10 * lLevel, e.Bounds.Top + e.Bounds.Height \ 2, e.Bounds.Left + 16 + 10 * lLevel, e.Bounds.Top + e.Bounds.Height \ 2)

                    Next i
                    linePen.Dispose()
                    If n.ChildrenCount > 0 Then
                        ' The box and the text (at 22 + 10*lLevel) sit 10 pixels right of their
                        ' case-1 positions to match the shifted lines.
                        Dim rct As New Rectangle(e.Bounds.Left + 12 + lLevel * 10, e.Bounds.Top + (e.Bounds.Height - 9) / 2, 8, 8)
                        e.Graphics.FillRectangle(Brushes.White, rct)
                        e.Graphics.DrawRectangle(Pens.Black, rct)
                        If n.Expanded Then
                            e.Graphics.DrawLine(Pens.Black, rct.Left + 2, rct.Top + 4, rct.Right - 2, rct.Top + 4)
                        Else
                            e.Graphics.DrawLine(Pens.Black, rct.Left + 2, rct.Top + 4, rct.Right - 2, rct.Top + 4)
                            e.Graphics.DrawLine(Pens.Black, rct.Left + 4, rct.Top + 2, rct.Left + 4, rct.Bottom - 2)
                        End If
                    End If
                    Dim c As FlexCell.Cell
                    c = GridM.Cell(e.Row, e.Col)

                    ' Text here is never wrapped. DEMC rows are Maroon under either PSFA, and
                    ' other rows are Navy or Black by PSFA.
                    If PSFA = "经典方案" Then
                        If DEMC(GridM.Cell(e.Row, 23).Text) = True Then
                            e.Graphics.DrawString(c.Text, c.Font, Brushes.Maroon, e.Bounds.Left + 10 * lLevel + 22, e.Bounds.Top + ((e.Bounds.Height - e.Graphics.MeasureString(c.Text, c.Font).Height) / 2) + 1)
                        Else
                            e.Graphics.DrawString(c.Text, c.Font, Brushes.Navy, e.Bounds.Left + 10 * lLevel + 22, e.Bounds.Top + ((e.Bounds.Height - e.Graphics.MeasureString(c.Text, c.Font).Height) / 2) + 1)
                        End If
                    Else
                        If DEMC(GridM.Cell(e.Row, 23).Text) = True Then
                            e.Graphics.DrawString(c.Text, c.Font, Brushes.Maroon, e.Bounds.Left + 10 * lLevel + 22, e.Bounds.Top + ((e.Bounds.Height - e.Graphics.MeasureString(c.Text, c.Font).Height) / 2) + 1)
                        Else
                            e.Graphics.DrawString(c.Text, c.Font, Brushes.Black, e.Bounds.Left + 10 * lLevel + 22, e.Bounds.Top + ((e.Bounds.Height - e.Graphics.MeasureString(c.Text, c.Font).Height) / 2) + 1)
                        End If
                    End If
                    c = Nothing
                    e.Handled = True
                End If
        End Select

    End Sub


    ''' <summary>
    ''' Re-fits row heights only while wrapped text is on, because only then does the text height
    ''' depend on column width. Redraw is turned off during the loop so the grid repaints once at
    ''' the end.
    ''' </summary>
    Private Sub GridM_ColWidthChange(ByVal Sender As Object, ByVal e As FlexCell.Grid.ColWidthChangeEventArgs) Handles GridM.ColWidthChange
        On Error Resume Next
        ' YNCX stays False for the duration of the resize and is set back to True at the end.
        YNCX = False

        Select Case FrmMAIN.CheckBox19.Checked
            Case False
            Case True
                With Me.GridM
                    .AutoRedraw = False
                    For i = 1 To .Rows - 1
                        ' Page-break rows keep their height and are skipped.
                        If .Cell(i, 30).Tag <> "True" Then


                            Call hghh(i)

                        End If
                    Next i
                    .AutoRedraw = True
                    .Refresh()
                End With
        End Select
        YNCX = True

    End Sub
    ''' <summary>
    ''' Sizes row r so the column-6 text fits when wrapped beside its tree indent. Row 0, the
    ''' header, is left alone.
    ''' </summary>
    Public Sub hghh(ByVal r As Short)
        On Error Resume Next
        Dim grida As FlexCell.Grid = Me.GridM
        Dim c As Integer
        Dim lLevel As Integer
        c = 6
        If r > 0 Then
            grida.Cell(r, c).WrapText = True
            ' AutoFit runs first, and the measured height below can only raise the result, up to a
            ' 23-pixel minimum.
            grida.Row(r).AutoFit()
            Dim n As Node
            ' The depth always comes from m_Root. If no node is found, lLevel stays 0 and the
            ' indent is 12 pixels.
            n = m_Root.FindNode(r + 1)
            If Not n Is Nothing Then
                lLevel = n.Level - 1
            End If
            Dim g As Graphics

            g = CreateGraphics()
            Dim sf As New StringFormat
            sf.LineAlignment = StringAlignment.Center
            Dim textSize As New SizeF
            ' Measurement is limited to the column width minus 10*lLevel+12. For a 200-wide column
            ' at lLevel 2, that leaves 168 pixels, with height capped at 200.
            textSize = g.MeasureString(grida.Cell(r, c).Text, grida.Cell(r, c).Font, New SizeF(grida.Column(c).Width - (10 * lLevel + 12), 200), sf)
            g.Dispose()
            System.Console.WriteLine(textSize.Height, grida.Row(r).Height)
            ' Set the height of the row so the string can fit

            If textSize.Height > grida.Row(r).Height Then
                ' Grows the row to the text height plus 10. Text measured at 40 gives a 50-pixel
                ' row, and a row already taller is kept.
                grida.Row(r).Height = textSize.Height + 10
            End If
            If grida.Row(r).Height < 23 Then grida.Row(r).Height = 23
        End If
        grida = Nothing
    End Sub

    ''' <summary>
    ''' Records the position only when the changing cell is the active cell.
    ''' </summary>
    Private Sub GridM_CellChanging(ByVal Sender As Object, ByVal e As FlexCell.Grid.CellChangingEventArgs) Handles GridM.CellChanging
        On Error Resume Next
        With Me.GridM
            If .ActiveCell.Row = e.Row And .ActiveCell.Col = e.Col Then
                ' Both the ASCII "=" and the full-width "＝" count. Any other text in the active
                ' cell sets both positions to -1, while changes to other cells leave them
                ' untouched.
                If .ActiveCell.Text = "=" Or .ActiveCell.Text = "＝" Then
                    mlngRow = e.Row
                    mlngCol = e.Col
                Else
                    mlngRow = -1
                    mlngCol = -1
                End If
            End If
        End With
    End Sub
End Class
