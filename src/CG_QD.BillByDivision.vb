' Fills a print template grid (FCGXT.Grid1) with the child rows of one division in the bill grid
' FXMQD.GridM. The method first finds the template row holding "{QDXH}". For each child row it
' inserts a copy of that template row above it and replaces each placeholder in the copy with
' values from that bill row. It then deletes the template row and fills the division-level
' placeholders from the division's own row. Finally it passes every cell through CGXTR. Grid
' redraw is switched off and a progress bar on FrmMAIN is shown for the whole run.
Imports adodb
Imports System.Math
Imports VB = Microsoft.VisualBasic
Partial Public Class CG_QD

    ''' <summary>
    ''' FB is the GridM row of the division; its children are the rows FB+1 onward. Tree node FB+1
    ''' stands for grid row FB, so m_Root.FindNode(FB+1) gives the child count and FindNode(FB+i+1)
    ''' gives the node of row FB+i. FB is only read here.
    ''' </summary>
    Public Sub scqdfb(ByRef FB As Double)
        ' A statement that throws is skipped and the next one runs. For example, if column 25
        ' splits into fewer than three parts, reading SRR(2) fails and that cell keeps its
        ' template text.
        On Error Resume Next

        FrmMAIN.ToolStripProgressBar1.Visible = True

        ' Redraw stays off while rows are inserted and cells are rewritten, and is turned back on
        ' at the end.
        FCGXT.Grid1.AutoRedraw = False

        Dim aa As Short
        Dim b1 As Node
        Dim SRR() As String
        Dim g1 As FlexCell.Grid
        Dim label35 As Short

        ' g1 and FXMQD.GridM refer to the same grid, so the code below reads the same cells
        ' whichever name it uses.
        g1 = FXMQD.GridM

        FrmMAIN.ToolStripProgressBar1.Visible = True
        pd = False
        ' Finds the first template row that contains "{QDXH}". When it is found, m is left on that
        ' row, and every inserted row is placed relative to m.
        For m = 1 To FCGXT.Grid1.Rows - 1
            For n = 1 To FCGXT.Grid1.Cols - 1
                If FCGXT.Grid1.Cell(m, n).Text = "{QDXH}" Then
                    ' label35 keeps the template row's height, so text rows that AutoFit shrinks
                    ' are brought back up to it.
                    label35 = FCGXT.Grid1.Row(m).Height
                    pd = True
                    Exit For
                End If
            Next
            If pd Then Exit For
        Next

        ' LSH counts the rows inserted so far. The template row always sits at m+LSH, and the row
        ' being filled is m+LSH-1.
        LSH = 0D
        For i = 1 To m_Root.FindNode(FB + 1).ChildrenCount
            ' The progress value is the percentage of children done, truncated. With 8 children,
            ' i=3 gives Int(3/8*100)=37.
            FrmMAIN.ToolStripProgressBar1.Value = CInt(Int(i / m_Root.FindNode(FB + 1).ChildrenCount * 100))
            ' And binds tighter than Or, so a "小计行" row is always printed. Any other row is
            ' printed only when columns 3 and 5 are not both empty, column 3 does not start with
            ' "#", and DEMC rejects column 23.
            If FrmMAIN.CheckBox20.Checked Then
                If g1.Cell(FB + i, 3).Text & g1.Cell(FB + i, 5).Text <> "" And Left(g1.Cell(FB + i, 3).Text, 1) <> "#" And DEMC(g1.Cell(FB + i, 23).Text) = False Or g1.Cell(FB + i, 23).Text = "小计行" Then
                    LSH = LSH + 1
                    ' InsertRow pushes the template row down one place, then its data is copied
                    ' into the new row above it. With m=5: the first item fills row 5 and the
                    ' template moves to 6; the second item fills row 6 and the template moves to
                    ' 7.
                    FCGXT.Grid1.InsertRow(m + LSH - 1, 1)
                    FCGXT.Grid1.Range(m + LSH, 1, m + LSH, FCGXT.Grid1.Cols - 1).CopyData()
                    For cf = 1 To 2
                        FCGXT.Grid1.Range(m + LSH - 1, 1, m + LSH - 1, FCGXT.Grid1.Cols - 1).PasteData()
                    Next

                    ' A 引用单价 row takes its labour and machine figures from the row whose column 2
                    ' Tag equals this row's column 15 Tag. SRR is emptied before the search, so if
                    ' no row matches the labour and machine figures print blank.
                    If g1.Cell(FB + i, 23).Text = "引用单价" Then
                        Dim INDEX As Integer = g1.Cell(FB + i, 15).Tag '定额的序号
                        SRR = New String() {"", "", ""}
                        For aa = 1 To g1.Rows - 1
                            If IsNumeric(g1.Cell(aa, 2).Tag) AndAlso g1.Cell(aa, 2).Tag = INDEX Then
                                SRR = FXMQD.GridM.Cell(aa, 25).Text.Split(",")
                                Exit For
                            End If
                        Next
                    Else
                        ' Column 25 holds a comma-separated list; element 0 feeds the {RGF}
                        ' placeholders and element 2 feeds the {JXF} placeholders.
                        SRR = FXMQD.GridM.Cell(FB + i, 25).Text.Split(",")
                    End If

                    ' Each cell of the new row still holds the template text, so matching that
                    ' text on its trimmed value decides what goes into the cell. Cells with no
                    ' matching case keep their text for the final CGXTR pass.
                    For n = 1 To FCGXT.Grid1.Cols - 1
                        Select Case FCGXT.Grid1.Cell(m + LSH - 1, n).Text.Trim
                            Case "{QDXH}"
                                ' A "*" in column 3 prints as an empty sequence cell.
                                If FXMQD.GridM.Cell(FB + i, 3).Text = "*" Then
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                                Else
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = g1.Cell(FB + i, 3).Text
                                End If
                            Case "{QDBM}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = g1.Cell(FB + i, 5).Text
                            Case "{QDMC}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = g1.Cell(FB + i, 6).Text
                                ' AutoFit sizes the row to the wrapped name, but the row is never
                                ' allowed to drop below the template height.
                                FCGXT.Grid1.Row(m + LSH - 1).AutoFit()
                                If FCGXT.Grid1.Row(m + LSH - 1).Height < label35 Then
                                    FCGXT.Grid1.Row(m + LSH - 1).Height = label35
                                End If
                            Case "{XMTZ}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(FB + i, 7).Text
                                FCGXT.Grid1.Row(m + LSH - 1).AutoFit()
                                If FCGXT.Grid1.Row(m + LSH - 1).Height < label35 Then
                                    FCGXT.Grid1.Row(m + LSH - 1).Height = label35
                                End If
                            Case "{QDDW}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(FB + i, 10).Text
                            Case "{QDGCL}"
                                ' Curly braces around the quantity in column 12 are removed before
                                ' printing.
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = (FXMQD.GridM.Cell(FB + i, 12).Text).Replace("{", "").Replace("}", "")
                            Case "{QDDJ}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(FB + i, 15).Text
                            Case "{QDDJZDJ}"
                                ' The unit price appears in this provisional column only for rows
                                ' whose column 23 is "暂定价项目" or "备用金"; every other row prints
                                ' blank here.
                                If FXMQD.GridM.Cell(FB + i, 23).Text = "暂定价项目" Or FXMQD.GridM.Cell(FB + i, 23).Text = "备用金" Then
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(FB + i, 15).Text
                                Else
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                                End If
                            Case "{SBDJ}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(FB + i, 16).Text
                            Case "{SBDJZDJ}"
                                ' Unlike the other provisional columns, this one accepts only
                                ' "暂定价项目"; a "备用金" row prints blank.
                                If FXMQD.GridM.Cell(FB + i, 23).Text = "暂定价项目" Then
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(FB + i, 16).Text
                                Else
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                                End If
                            Case "{QDHJ}"
                                ' Subtotal rows print column 17 with its square brackets removed;
                                ' this branch skips the CheckBox5 blanking rule below.
                                If g1.Cell(FB + i, 23).Text = "小计行" Then
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(FB + i, 17).Text.Replace("[", "").Replace("]", "")
                                Else
                                    ' The total is blanked when column 16's Tag is the string
                                    ' "True" and CheckBox5 is ticked; otherwise column 17 prints
                                    ' as is.
                                    If FXMQD.GridM.Cell(FB + i, 16).Tag = "True" And FCGXT.CheckBox5.Checked = True Then
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                                    Else
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(FB + i, 17).Text
                                    End If
                                End If
                            Case "{QDHJZDJ}"
                                If FXMQD.GridM.Cell(FB + i, 23).Text = "暂定价项目" Or FXMQD.GridM.Cell(FB + i, 23).Text = "备用金" Then
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(FB + i, 17).Text
                                Else
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                                End If
                            Case "{SBHJ}"
                                If g1.Cell(FB + i, 23).Text = "小计行" Then
                                    b1 = m_Root.FindNode(FB + i + 1).Parent
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(FB + i, 18).Text.Replace("[", "").Replace("]", "")
                                Else
                                    If FXMQD.GridM.Cell(FB + i, 16).Tag = "True" And FCGXT.CheckBox5.Checked = True Then
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                                    Else
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(FB + i, 18).Text
                                    End If
                                End If
                            Case "{SBHJZDJ}"
                                If FXMQD.GridM.Cell(FB + i, 23).Text = "暂定价项目" Or FXMQD.GridM.Cell(FB + i, 23).Text = "备用金" Then
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(FB + i, 18).Text
                                Else
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                                End If
                            Case "{JSTKBM}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(FB + i, 19).Text
                            Case "{QDBZ}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(FB + i, 20).Text
                                If FXMQD.GridM.Cell(FB + i, 20).Text <> "" Then
                                    FCGXT.Grid1.Row(m + LSH - 1).AutoFit()
                                    ' A non-empty remark makes the row auto-fit, with a floor of
                                    ' 32 instead of the template height used for names.
                                    If FCGXT.Grid1.Row(m + LSH - 1).Height < 32 Then FCGXT.Grid1.Row(m + LSH - 1).Height = 32
                                End If
                            Case "{DEBH}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(FB + i, 5).Text
                            Case "{DELBBH}"
                                ' Prints column 23 directly followed by column 5, with no
                                ' separator between them.
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(FB + i, 23).Text & FXMQD.GridM.Cell(FB + i, 5).Text
                            Case "{DEZC}"
                                DEZCBHSJ = ""
                                '定额子目说明
                                DEZCBH = FXMQD.GridM.Cell(FB + i, 33).Text.Split(",")
                                ' The loop starts at index 1, so the first comma-separated part is
                                ' dropped and the rest are joined with "+". For example, "x,a,b"
                                ' prints "a+b". A value with no comma prints an empty string.
                                For k = 1 To DEZCBH.Length - 1
                                    If k = 1 Then
                                        DEZCBHSJ = DEZCBH(k)
                                    Else
                                        DEZCBHSJ = DEZCBHSJ & "+" & DEZCBH(k)
                                    End If
                                Next
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = DEZCBHSJ
                            Case "{XJ_ZG}"
                                ' Column 17's Tag holds two comma-separated limits; part 0 is
                                ' printed here and part 1 by {XJ_ZD}.
                                If FXMQD.GridM.Cell(FB + i, 17).Tag.Split(",").GetValue(0) <> "" Then
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(FB + i, 17).Tag.Split(",").GetValue(0)
                                Else
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                                End If
                            Case "{XJ_ZD}"
                                If FXMQD.GridM.Cell(FB + i, 17).Tag.Split(",").GetValue(1) <> "" Then
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(FB + i, 17).Tag.Split(",").GetValue(1)
                                Else
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                                End If
                            Case "{XJBZ}"

                                Dim aaa As String = ""
                                ' With Tag "500,300" the cell reads "最高限价：500元", then a line
                                ' break, then "最低限价：300元". If only the second limit is positive,
                                ' the text starts with a line break. An empty Tag leaves the
                                ' template text in place.
                                If FXMQD.GridM.Cell(FB + i, 17).Tag <> "" Then
                                    If Val(FXMQD.GridM.Cell(FB + i, 17).Tag.Split(",").GetValue(0)) > 0 Then
                                        aaa = "最高限价：" & Val(FXMQD.GridM.Cell(FB + i, 17).Tag.Split(",").GetValue(0)) & "元"
                                    End If
                                    If Val(FXMQD.GridM.Cell(FB + i, 17).Tag.Split(",").GetValue(1)) > 0 Then
                                        aaa &= vbLf & "最低限价：" & Val(FXMQD.GridM.Cell(FB + i, 17).Tag.Split(",").GetValue(1)) & "元"
                                    End If
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = aaa
                                End If
                            Case "{RGF}"
                                ' A zero or non-numeric value (Val gives 0) prints blank instead
                                ' of "0".
                                If Val(SRR(0)) = 0 Then
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                                Else
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = SRR(0)
                                End If
                            Case "{JXF}"
                                If Val(SRR(2)) = 0 Then
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                                Else
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = SRR(2)
                                End If
                            Case "{RGFHJ}"
                                If Val(SRR(0)) = 0 Then
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                                Else
                                    ' The unit figure times the quantity in column 12, rounded to
                                    ' a whole number. Math.Round rounds halves to even, so 2.5 × 3
                                    ' = 7.5 gives 8, while 12.5 × 1 gives 12.
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = CStr(Round(CDbl(SRR(0)) * (FXMQD.GridM.Cell(FB + i, 12).DoubleValue), 0))
                                End If
                            Case "{JXFHJ}"
                                If Val(SRR(2)) = 0 Then
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                                Else
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = CStr(Round(CDbl(SRR(2)) * (FXMQD.GridM.Cell(FB + i, 12).DoubleValue), 0))
                                End If
                            Case "{DJBTBBS}"
                                ' Every "1" in column 42 becomes "*" in the printed flag.
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(FB + i, 42).Text.Replace("1", "*")
                        End Select
                    Next
                End If

            Else
                ' With CheckBox20 clear, the only filter is DEMC on column 23. Rows starting with
                ' "#" or with empty columns 3 and 5 are printed too.
                If DEMC(g1.Cell(FB + i, 23).Text) = False Then
                    LSH = LSH + 1
                    FCGXT.Grid1.InsertRow(m + LSH - 1, 1)
                    FCGXT.Grid1.Range(m + LSH, 1, m + LSH, FCGXT.Grid1.Cols - 1).CopyData()
                    For cf = 1 To 2
                        FCGXT.Grid1.Range(m + LSH - 1, 1, m + LSH - 1, FCGXT.Grid1.Cols - 1).PasteData()
                    Next
                    ' Same lookup as in the branch above. A "引用单价" row takes its column 25 figures
                    ' from the row whose column 2 Tag equals its column 15 Tag; if none matches,
                    ' those figures stay blank.
                    If g1.Cell(FB + i, 23).Text = "引用单价" Then
                        Dim INDEX As Integer = g1.Cell(FB + i, 15).Tag '定额的序号
                        SRR = New String() {"", "", ""}
                        For aa = 1 To g1.Rows - 1
                            If IsNumeric(g1.Cell(aa, 2).Tag) AndAlso g1.Cell(aa, 2).Tag = INDEX Then
                                SRR = FXMQD.GridM.Cell(aa, 25).Text.Split(",")
                                Exit For
                            End If
                        Next
                    Else
                        SRR = FXMQD.GridM.Cell(FB + i, 25).Text.Split(",")
                    End If

                    ' This branch has no cases for {QDHJZDJ}, {SBHJZDJ}, {DEBH}, {DELBBH} or
                    ' {DEZC}, so those placeholders reach CGXTR unchanged when CheckBox20 is
                    ' clear.
                    For n = 1 To FCGXT.Grid1.Cols - 1
                        Select Case FCGXT.Grid1.Cell(m + LSH - 1, n).Text.Trim
                            Case "{QDXH}"
                                If FXMQD.GridM.Cell(FB + i, 3).Text = "*" Then
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                                Else
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(FB + i, 3).Text
                                End If
                            Case "{QDBM}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(FB + i, 5).Text
                            Case "{QDMC}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(FB + i, 6).Text
                                FCGXT.Grid1.Row(m + LSH - 1).AutoFit()
                                If FCGXT.Grid1.Row(m + LSH - 1).Height < label35 Then
                                    FCGXT.Grid1.Row(m + LSH - 1).Height = label35
                                End If
                            Case "{XMTZ}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(FB + i, 7).Text
                                FCGXT.Grid1.Row(m + LSH - 1).AutoFit()
                                If FCGXT.Grid1.Row(m + LSH - 1).Height < label35 Then
                                    FCGXT.Grid1.Row(m + LSH - 1).Height = label35
                                End If
                            Case "{QDDW}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(FB + i, 10).Text
                            Case "{QDGCL}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = (FXMQD.GridM.Cell(FB + i, 12).Text).Replace("{", "").Replace("}", "")
                            Case "{QDDJ}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(FB + i, 15).Text
                            Case "{QDDJZDJ}"
                                If FXMQD.GridM.Cell(FB + i, 23).Text = "暂定价项目" Or FXMQD.GridM.Cell(FB + i, 23).Text = "备用金" Then
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(FB + i, 15).Text
                                Else
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                                End If
                            Case "{SBDJ}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(FB + i, 16).Text
                            Case "{SBDJZDJ}"
                                If FXMQD.GridM.Cell(FB + i, 23).Text = "暂定价项目" Then
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(FB + i, 16).Text
                                Else
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                                End If
                            Case "{QDHJ}"
                                If g1.Cell(FB + i, 23).Text = "小计行" Then
                                    b1 = m_Root.FindNode(FB + i + 1).Parent
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(FB + i, 17).Text.Replace("[", "").Replace("]", "")
                                Else
                                    If FXMQD.GridM.Cell(FB + i, 16).Tag = "True" And FCGXT.CheckBox5.Checked = True Then
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                                    Else
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(FB + i, 17).Text
                                    End If
                                End If
                            Case "{SBHJ}"
                                If g1.Cell(FB + i, 23).Text = "小计行" Then
                                    b1 = m_Root.FindNode(FB + i + 1).Parent
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(FB + i, 18).Text.Replace("[", "").Replace("]", "")
                                Else
                                    If FXMQD.GridM.Cell(FB + i, 16).Tag = "True" And FCGXT.CheckBox5.Checked = True Then
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                                    Else
                                        FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(FB + i, 18).Text
                                    End If
                                End If
                            Case "{JSTKBM}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(FB + i, 19).Text
                            Case "{QDBZ}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(FB + i, 20).Text
                                If FXMQD.GridM.Cell(FB + i, 20).Text <> "" Then
                                    FCGXT.Grid1.Row(m + LSH - 1).AutoFit()
                                    If FCGXT.Grid1.Row(m + LSH - 1).Height < 32 Then FCGXT.Grid1.Row(m + LSH - 1).Height = 32
                                End If
                            Case "{XJ_ZG}"
                                If FXMQD.GridM.Cell(FB + i, 17).Tag.Split(",").GetValue(0) <> "" Then
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(FB + i, 17).Tag.Split(",").GetValue(0)
                                Else
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                                End If
                            Case "{XJ_ZD}"
                                If FXMQD.GridM.Cell(FB + i, 17).Tag.Split(",").GetValue(1) <> "" Then
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(FB + i, 17).Tag.Split(",").GetValue(1)
                                Else
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                                End If
                            Case "{XJBZ}"
                                Dim aaa As String = ""
                                If FXMQD.GridM.Cell(FB + i, 17).Tag <> "" Then
                                    If Val(FXMQD.GridM.Cell(FB + i, 17).Tag.Split(",").GetValue(0)) > 0 Then
                                        aaa = "最高限价：" & Val(FXMQD.GridM.Cell(FB + i, 17).Tag.Split(",").GetValue(0)) & "元"
                                    End If
                                    If Val(FXMQD.GridM.Cell(FB + i, 17).Tag.Split(",").GetValue(1)) > 0 Then
                                        aaa &= vbLf & "最低限价：" & Val(FXMQD.GridM.Cell(FB + i, 17).Tag.Split(",").GetValue(1)) & "元"
                                    End If
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = aaa
                                End If
                            Case "{RGF}"
                                If Val(SRR(0)) = 0 Then
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                                Else
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = SRR(0)
                                End If
                            Case "{JXF}"
                                If Val(SRR(2)) = 0 Then
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                                Else
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = SRR(2)
                                End If
                            Case "{RGFHJ}"
                                If Val(SRR(0)) = 0 Then
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                                Else
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = CStr(Round(CDbl(SRR(0)) * (FXMQD.GridM.Cell(FB + i, 12).DoubleValue), 0))
                                End If
                            Case "{JXFHJ}"
                                If Val(SRR(2)) = 0 Then
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = ""
                                Else
                                    FCGXT.Grid1.Cell(m + LSH - 1, n).Text = CStr(Round(CDbl(SRR(2)) * (FXMQD.GridM.Cell(FB + i, 12).DoubleValue), 0))
                                End If
                            Case "{DJBTBBS}"
                                FCGXT.Grid1.Cell(m + LSH - 1, n).Text = FXMQD.GridM.Cell(FB + i, 42).Text.Replace("1", "*")
                        End Select
                    Next
                End If
            End If
        Next

        ' Removes the template row, which has stayed just below the filled rows throughout, so
        ' only the filled copies remain.
        FCGXT.Grid1.Row(m + LSH).Delete()
        ' A second scan over the whole grid fills the division-level placeholders from row FB
        ' itself. The match here is on the exact text, without trimming.
        For m = 1 To FCGXT.Grid1.Rows - 1
            For n = 1 To FCGXT.Grid1.Cols - 1
                Select Case FCGXT.Grid1.Cell(m, n).Text
                    Case "{FZXH}"
                        FCGXT.Grid1.Cell(m, n).Text = FXMQD.GridM.Cell(FB, 3).Text
                    Case "{FZMC}"
                        FCGXT.Grid1.Cell(m, n).Text = FXMQD.GridM.Cell(FB, 6).Text
                    Case "{FZHJ}"
                        FCGXT.Grid1.Cell(m, n).Text = FXMQD.GridM.Cell(FB, 17).Text
                    Case "{FZSBHJ}"
                        FCGXT.Grid1.Cell(m, n).Text = FXMQD.GridM.Cell(FB, 18).Text
                    Case "{SBANHJ}"
                        ' The cell shows the sum of the division's column 17 and column 18 as
                        ' numbers. For example, 1200 and 300 print as 1500.
                        FCGXT.Grid1.Cell(m, n).Text = FXMQD.GridM.Cell(FB, 17).DoubleValue + FXMQD.GridM.Cell(FB, 18).DoubleValue
                End Select
            Next
        Next
        g1 = Nothing
        ' Every cell, including those filled above, is passed through CGXTR as the last text step.
        For m = 1 To FCGXT.Grid1.Rows - 1
            For n = 1 To FCGXT.Grid1.Cols - 1
                FCGXT.Grid1.Cell(m, n).Text = CGXTR(FCGXT.Grid1.Cell(m, n).Text)
            Next
        Next
        ' Redraw comes back on only after all edits, so the grid is repainted once.
        FCGXT.Grid1.AutoRedraw = True
        FCGXT.Grid1.Refresh()
        FrmMAIN.ToolStripProgressBar1.Visible = False
    End Sub
End Class
