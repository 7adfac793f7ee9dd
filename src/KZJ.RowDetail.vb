' Handles keyboard input on the main grid GridM and fills the detail panels for whichever row
' becomes active. Key handlers intercept copy and paste and the Alt+arrow shortcuts. When Delete
' or a digit is pressed in column 12, they also clear the first segment of column 38. On Up or
' Down they call gljsj, which uses DEMC on column 23 to choose dibude or dqqdnr. Both of these
' read delimited text packed into GridM cells and tags, and spread it across the other grids, text
' boxes and radio buttons. While they fill the controls, the shared flag xg is False, and it is
' set True only at the end; dqrow and KROW record the row being shown.
Imports FlexCell
Imports Microsoft.VisualBasic.FileIO
Imports System.Web
Imports System.Math

Partial Public Class KZJ
    Inherits System.Windows.Forms.Form

    Private Sub GridM_KeyDown(ByVal Sender As Object, ByVal e As KeyEventArgs) Handles GridM.KeyDown
        On Error Resume Next
        ' YNCX is set on every key press before any filtering, so later code sees it even when the
        ' handler exits early.
        YNCX = True
        ' In tender type 3 with column 12 of the active row locked, Ctrl+X is swallowed and Ctrl+V
        ' leaves before the custom paste below can run. And does not short-circuit, so both
        ' conditions are always evaluated.
        If ZT_PType = 3 And GridM.Cell(GridM.ActiveCell.Row, 12).Locked = True Then
            If e.Control = True And e.KeyCode = Keys.X Then e.Handled = True
            If e.Control = True And e.KeyCode = Keys.V Then Exit Sub
        End If
        With Sender.Selection
            If e.Control = True And e.KeyCode = Keys.C Then
                ' A copy whose selection reaches column 24 or beyond is swallowed without copying
                ' anything. Narrower selections go through supercopy, and the grid's own copy is
                ' suppressed.
                If .LastCol >= 24 Then
                    e.Handled = True
                ElseIf .LastCol < 24 Then

                    supercopy()
                    e.Handled = True
                End If
            End If
            ' Pasting is always routed to SUPERPAST and the default paste is suppressed, unless
            ' the locked-row check above already exited.
            If e.Control = True And e.KeyCode = Keys.V Then
                SUPERPAST()
                e.Handled = True
            End If
        End With
        ' Alt plus an arrow key is forwarded to a toolbar button on the main form by clicking it.
        If e.Alt = True And e.KeyCode = Keys.Left Then
            FrmMAIN.ToolStripButton24.PerformClick()
        ElseIf e.Alt = True And e.KeyCode = Keys.Right Then
            FrmMAIN.ToolStripButton26.PerformClick()
        ElseIf e.Alt = True And e.KeyCode = Keys.Up Then
            FrmMAIN.ToolStripButton15.PerformClick()
        ElseIf e.Alt = True And e.KeyCode = Keys.Down Then
            FrmMAIN.ToolStripButton23.PerformClick()
        End If
        ' Column 38 holds three ┊-separated fields. Deleting in column 12 empties only the first
        ' field and keeps the other two, so "a┊b┊c" becomes "┊b┊c". With fewer than three fields
        ' the index error is skipped and the cell stays as it was.
        If e.KeyCode = Keys.Delete And GridM.ActiveCell.Col = 12 Then
            Dim abc() = GridM.Cell(GridM.ActiveCell.Row, 38).Text.Split("┊")
            GridM.Cell(GridM.ActiveCell.Row, 38).Text = "┊" & abc(1) & "┊" & abc(2)
        End If
        ' Only digit keys, and numpad keys while NumLock is on, reach the column 38 reset below.
        ' Letters and every other key leave without touching it.
        Select Case e.KeyCode
            Case Keys.A To Keys.Z : Exit Sub
            Case Keys.D0 To Keys.D9, Keys.Decimal
                Dim aaa() = GridM.Cell(GridM.ActiveCell.Row, 38).Text.Split("┊")
                If GridM.ActiveCell.Col = 12 Then GridM.Cell(GridM.ActiveCell.Row, 38).Text = "┊" & aaa(1) & "┊" & aaa(2)
            Case Keys.LWin, Keys.RWin, Keys.Apps : Exit Sub
            Case Keys.Separator : Exit Sub
            Case Keys.Sleep : Exit Sub
            Case Keys.NumPad0 To Keys.NumPad9, Keys.Divide, Keys.Multiply, Keys.Subtract, Keys.Add
                ' Numpad digits and operators clear the first column 38 field only when NumLock is
                ' on, so that they act as typed characters.
                If My.Computer.Keyboard.NumLock = True Then
                    Dim aaa() = GridM.Cell(GridM.ActiveCell.Row, 38).Text.Split("┊")
                    If GridM.ActiveCell.Col = 12 Then GridM.Cell(GridM.ActiveCell.Row, 38).Text = "┊" & aaa(1) & "┊" & aaa(2)
                End If
            Case Else : Exit Sub
        End Select
    End Sub

    Private Sub GridM_KeyUp(ByVal Sender As Object, ByVal e As KeyEventArgs) Handles GridM.KeyUp
        On Error Resume Next
        ' For a locked column 12 in tender type 3, every key except Ctrl+V is marked handled, but
        ' processing still continues. Ctrl+V exits here, so neither the detail refresh nor ffcx
        ' runs for it.
        If ZT_PType = 3 And GridM.Cell(GridM.ActiveCell.Row, 12).Locked = True Then
            If e.Control = True And e.KeyCode = Keys.X Then e.Handled = True
            If e.Control = True And e.KeyCode = Keys.V Then Exit Sub
            e.Handled = True
        End If
        Select Case e.KeyCode
            Case Keys.Up
                ' When BDSEXCEL is True, arrow navigation does not refresh the detail panels.
                ' Otherwise the row just moved to is loaded through gljsj.
                If BDSEXCEL = True Then
                Else
                    gljsj(GridM.ActiveCell.Row)
                End If
            Case Keys.Down
                If BDSEXCEL = True Then
                Else
                    gljsj(GridM.ActiveCell.Row)
                End If
        End Select
        ' After a paste, ffcx runs with YNCX set. It runs in KeyUp, so the paste started in
        ' KeyDown has already been handled.
        If e.Control = True And e.KeyCode = Keys.V Then
            YNCX = True
            ffcx()
        End If
    End Sub

    ''' <summary>
    ''' gljsj has no error handler of its own. An index error here, for example from a column 34
    ''' with fewer than five "─" parts, is caught by the caller's On Error Resume Next and resumes
    ''' in the caller.
    ''' </summary>
    Sub gljsj(ByRef ROW As Int16)
        If DEMC(GridM.Cell(ROW, 23).Text) = True Then
            dibude(ROW)
            Dim as0() = GridM.Cell(ROW, 34).Text.Split("─")
            ' The fourth and fifth "─" parts of column 34 are joined as strings. ToolStripButton12
            ' is shown if either part has any text.
            If (as0(3) + as0(4)) <> "" Then
                ToolStripButton12.Visible = True
            Else
                ToolStripButton12.Visible = False
            End If
        Else
            dqqdnr(ROW)
        End If
    End Sub

    ''' <summary>
    ''' dibude rebuilds the detail view for row k. G6AL and G7AL are cleared first, so each ends
    ''' with at most the one list inserted below.
    ''' </summary>
    Sub dibude(ByRef k As Int16)
        On Error Resume Next
        dqrow = k
        KROW = dqrow
        G6AL.Clear()
        G7AL.Clear()
        Grid1.Visible = True
        ' xg stays False while every control is being filled and becomes True only near the end.
        xg = False
        Dim p As Int16
        With GridM
            TabControl1.Visible = True
            TabControl2.Visible = False
            TabControl3.Visible = False
            '分部界面 
            Dim qdsplit() = .Cell(k, 26).Text.Split(",")
            Grid4.Cell(1, 2).Text = .Cell(k, 24).Text
            Grid4.Cell(2, 2).Text = qdsplit(0)
            Grid4.Cell(3, 2).Text = qdsplit(1)
            Grid4.Cell(4, 2).Text = qdsplit(2)
            Grid4.Cell(5, 2).Text = qdsplit(3)
            Grid4.Cell(7, 2).Text = qdsplit(4)
            Grid4.Cell(8, 2).Text = qdsplit(5)
            Grid4.Cell(6, 2).Text = qdsplit(6)

            TextBox1.Text = .Cell(k, 5).Text
            TextBox2.Text = .Cell(k, 33).Text
            TextBox3.Text = .Cell(k, 23).Text
            '分部界面结束

            ToolStripLabel1.Text = "定额单位：" & ChrW(10) & .Cell(k, 28).Text & .Cell(k, 10).Text

            ' XTGZMS modes 1, 3 and 4 use Grid3 row 11 for columns 10 and 15, and modes 2 and 5
            ' use row 12. Any other mode leaves Grid3 untouched.
            Select Case XTGZMS
                Case 1, 3, 4
                    Grid3.Cell(11, 3).Text = .Cell(k, 10).Text
                    Grid3.Cell(11, 6).Text = .Cell(k, 15).Text
                Case 2, 5
                    Grid3.Cell(12, 3).Text = .Cell(k, 10).Text
                    Grid3.Cell(12, 6).Text = .Cell(k, 15).Text
            End Select
            Select Case XTGZMS
                Case 1, 3, 4
                    ' In modes 1, 3 and 4, column 25 supplies seven values for rows 2–4 and 7–10.
                    Dim DYDEABC() = Split(.Cell(k, 25).Text, ",")
                    Grid3.Cell(2, 4).Text = DYDEABC(0)
                    Grid3.Cell(3, 4).Text = DYDEABC(1)
                    Grid3.Cell(4, 4).Text = DYDEABC(2)
                    Grid3.Cell(7, 4).Text = DYDEABC(3)
                    Grid3.Cell(8, 4).Text = DYDEABC(4)
                    Grid3.Cell(9, 4).Text = DYDEABC(5)
                    Grid3.Cell(10, 4).Text = DYDEABC(6)
                    Dim DYBHABC() = Split(.Cell(k, 32).Text, ",")
                    Grid3.Cell(2, 3).Text = DYBHABC(0)
                    Grid3.Cell(3, 3).Text = DYBHABC(1)
                    Grid3.Cell(4, 3).Text = DYBHABC(2)
                    Grid3.Cell(7, 3).Text = DYBHABC(3)
                    Grid3.Cell(8, 3).Text = DYBHABC(4)
                    Grid3.Cell(9, 3).Text = DYBHABC(5)
                    Grid3.Cell(10, 3).Text = DYBHABC(6)
                    Grid3.Cell(12, 5).Text = .Cell(k, 28).Text
                Case 2, 5
                    ' Modes 2 and 5 take eight values from column 25, adding row 5. Column 32
                    ' still supplies seven, so row 7 of Grid3 column 3 is not rewritten in these
                    ' modes.
                    Dim DYDEABC() = Split(.Cell(k, 25).Text, ",")
                    Grid3.Cell(2, 4).Text = DYDEABC(0)
                    Grid3.Cell(3, 4).Text = DYDEABC(1)
                    Grid3.Cell(4, 4).Text = DYDEABC(2)
                    Grid3.Cell(5, 4).Text = DYDEABC(3)
                    Grid3.Cell(7, 4).Text = DYDEABC(4)
                    Grid3.Cell(8, 4).Text = DYDEABC(5)
                    Grid3.Cell(9, 4).Text = DYDEABC(6)
                    Grid3.Cell(10, 4).Text = DYDEABC(7)
                    Dim DYBHABC() = Split(.Cell(k, 32).Text, ",")
                    Grid3.Cell(2, 3).Text = DYBHABC(0)
                    Grid3.Cell(3, 3).Text = DYBHABC(1)
                    Grid3.Cell(4, 3).Text = DYBHABC(2)
                    Grid3.Cell(5, 3).Text = DYBHABC(3)
                    Grid3.Cell(8, 3).Text = DYBHABC(4)
                    Grid3.Cell(9, 3).Text = DYBHABC(5)
                    Grid3.Cell(10, 3).Text = DYBHABC(6)
                    Grid3.Cell(12, 5).Text = .Cell(k, 28).Text
            End Select
            ' Column 31 is a flat list in groups of five fields. Ten fields give the loop bound
            ' 10/5−1 = 1, so two groups are read. Setting Rows to 1 keeps only the header row, and
            ' a group whose first field is empty adds no row.
            Dim FJXKRGF() = Split(.Cell(k, 31).Text, ",")
            Grid1.Rows = 1
            ' Redraw is suspended while rows are added and restored with a refresh afterwards.
            Grid1.AutoRedraw = False
            For p = 0 To FJXKRGF.Length / 5 - 1
                If FJXKRGF(p * 5) = "" Then
                Else
                    Grid1.AddItem("", True)
                    '级次
                    Grid1.Cell(Grid1.Rows - 1, 1).Text = FJXKRGF(p * 5)
                    '级差
                    Grid1.Cell(Grid1.Rows - 1, 5).Text = FJXKRGF(p * 5 + 1)
                    '人工费
                    Grid1.Cell(Grid1.Rows - 1, 6).Text = FJXKRGF(p * 5 + 2)
                    '机械费
                    Grid1.Cell(Grid1.Rows - 1, 7).Text = FJXKRGF(p * 5 + 3)
                    '定额编号
                    Grid1.Cell(Grid1.Rows - 1, 17).Text = FJXKRGF(p * 5 + 4)
                End If
            Next
            Grid1.AutoRedraw = True
            Grid1.Refresh()
            '工料机显示
            Dim GLJTYONG1, GLJTYONG3() As String
            Grid5.Rows = 1 : Grid6.Rows = 1 : Grid7.Rows = 1
            ' Column 34 splits on "─" into parts. Part 0 holds │-separated triplets for Grid7,
            ' part 1 holds triplets for Grid6, and part 2 holds comma-separated pairs for Grid5.
            ' Parts 3 and 4 are the ones gljsj checks.
            Dim as0() = .Cell(k, 34).Text.Split("─")
            Dim R1W() = as0(0).Split("│") '人材工料显示
            Dim R2W() = as0(1).Split("│") '机械台班显示
            Dim R3W() = as0(2).Split(",") '其他项目费用显示
            If as0(0) = "" Then
                GroupBox5.Visible = False
            Else
                GroupBox5.Visible = True
                Dim grplength As Int16 = 0
                Dim KK As Int16
                ' Each triplet becomes one row: its first field is written twice, followed by the
                ' third field and then the second. With six elements the bound is 5/3, so rows
                ' come from elements 0–2 and 3–5.
                For i = 0 To (R1W.Length - 1) / 3

                    Grid7.AddItem(R1W(i * 3) + vbTab + R1W(i * 3) + vbTab + R1W(i * 3 + 2) + vbTab + R1W(i * 3 + 1), True)
                    grplength += 23
                Next
                ' Each added row contributes 23 to the group box height, plus a margin of 5, so
                ' three rows give a height of 74.
                GroupBox5.Height = grplength + 5
                ' Column 1 of every Grid7 row is joined with commas into the shared variable sj,
                ' and the result is stored as the only item of G7AL.
                For KK = 1 To Grid7.Rows - 1
                    If KK = 1 Then
                        sj = Grid7.Cell(KK, 1).Text
                    Else
                        sj = sj & "," & Grid7.Cell(KK, 1).Text
                    End If
                Next
                G7AL.Insert(0, sj)
            End If
            If as0(1) = "" Then
                GroupBox4.Visible = False
            Else
                Dim grplength As Int16 = 0
                GroupBox4.Visible = True
                Dim KK As Int16
                For i = 0 To (R2W.Length - 1) / 3
                    Grid6.AddItem(R2W(i * 3) + vbTab + R2W(i * 3) + vbTab + R2W(i * 3 + 2) + vbTab + R2W(i * 3 + 1), True)
                    grplength += 23
                Next
                GroupBox4.Height = grplength + 5
                For KK = 1 To Grid6.Rows - 1
                    If KK = 1 Then
                        sj = Grid6.Cell(KK, 1).Text
                    Else
                        sj = sj & "," & Grid6.Cell(KK, 1).Text
                    End If
                Next
                G6AL.Insert(0, sj)
            End If
            If as0(2) = "" Then
                GroupBox1.Visible = False
            Else
                Dim grplength As Int16 = 0
                GroupBox1.Visible = True
                ' Each pair in part 2 is a display field followed by a code. DM.gljfl sorts the
                ' code into a category, and that category decides which lookup supplies the extra
                ' text for the row.
                For i = 0 To (R3W.Length - 1) / 2
                    Select Case DM.gljfl(R3W(i * 2 + 1))
                        Case 10, 20, 21, 22, 23, 24, 25, 26, 50
                            Dim TY
                            TY = CGCLCX(R3W(i * 2 + 1))
                            ' If CGCLCX finds nothing, ZJCL adds the code using the TextBox3 text
                            ' and row k, and the lookup is repeated.
                            If TY Is Nothing Then ZJCL(R3W(i * 2 + 1), TextBox3.Text, k)
                            GLJTYONG3 = CGCLCX(R3W(i * 2 + 1)).Split("┆")
                        Case 30, 31, 32, 33, 39
                            Dim TY
                            TY = CGJXCX(R3W(i * 2 + 1))
                            If TY Is Nothing Then
                                ' Before ZJJX adds a missing code, FJXK.GRID1 gets a new empty
                                ' last row, unless its last row is already empty in column 1.
                                If FJXK.GRID1.Cell(FJXK.GRID1.Rows - 1, 1).Text = "" Then
                                Else
                                    FJXK.GRID1.AddItem("", True)
                                End If
                                ZJJX(Trim(R3W(i * 2 + 1)), TextBox3.Text)
                            End If
                            GLJTYONG3 = CGJXCX(R3W(i * 2 + 1)).Split("┆")
                    End Select
                    ' The looked-up record is split on ┆, and its first two fields are
                    ' concatenated into the row's last column.
                    Grid5.AddItem(R3W(i * 2) + vbTab + R3W(i * 2) + vbTab + R3W(i * 2 + 1) + vbTab + GLJTYONG3(0) + GLJTYONG3(1), True)
                    grplength += 23
                Next

                GroupBox1.Height = grplength + 5
            End If
            jsdedj()
            xg = True
            ' jzbz receives columns 29 and 30 of row k, while de_jss uses the grid's active row
            ' rather than k.
            jzbz(.Cell(k, 29).Text, .Cell(k, 30).Text)
            de_jss(GridM.ActiveCell.Row, "DE")
        End With
    End Sub

    ''' <summary>
    ''' dqqdnr fills the third tab set for row k and hides the first two, leaving xg False until
    ''' every control has been set.
    ''' </summary>
    Sub dqqdnr(ByRef k As Int16)
        On Error Resume Next
        Grid1.Rows = 1
        xg = False
        dqrow = k
        KROW = dqrow
        TabControl1.Visible = False
        TabControl2.Visible = False
        TabControl3.Visible = True
        TextBox4.Text = ""
        Dim a() As String
        ' Column 7 is split on line feeds and rejoined with CRLF for the text box, so "A" LF "B"
        ' shows as two lines.
        a = GridM.Cell(k, 7).Text.Split(ChrW(10))
        For i = 0 To a.Length - 1 Step 1
            If i = 0 Then
                TextBox4.Text = Replace(a(i).ToString, ChrW(10), "")
            Else
                TextBox4.AppendText(vbCrLf & Replace(a(i).ToString, ChrW(10), ""))
            End If
        Next
        TextBox5.Text = Me.GridM.Cell(k, 20).Text
        TextBox7.Text = Me.GridM.Cell(k, 21).Tag
        ' TextBox12 is built as a read-only summary of the tags in several GridM columns, together
        ' with the project-wide ZT_ values.
        TextBox12.Text = "-----------------清单信息"
        TextBox12.Text = TextBox12.Text & vbCrLf & "GUID:" & Me.GridM.Cell(k, 1).Tag
        TextBox12.Text = TextBox12.Text & vbCrLf & "行号:           " & Me.GridM.Cell(k, 2).Tag
        TextBox12.Text = TextBox12.Text & vbCrLf & "树层次码:       " & Me.GridM.Cell(k, 5).Tag
        TextBox12.Text = TextBox12.Text & vbCrLf & "来源标识:       " & Me.GridM.Cell(k, 20).Tag
        TextBox12.Text = TextBox12.Text & vbCrLf & "项类型:         " & Me.GridM.Cell(k, 21).Tag
        TextBox12.Text = TextBox12.Text & vbCrLf & "锁定标识:       " & Me.GridM.Cell(k, 22).Tag

        TextBox12.Text = TextBox12.Text & vbCrLf & "-----------------项目信息"
        TextBox12.Text = TextBox12.Text & vbCrLf & "地区号:         " & ZT_AreaID
        ' An empty ZT_PGuid marks the tender type line as coming from a template.
        If ZT_PGuid = "" Then
            TextBox12.Text = TextBox12.Text & vbCrLf & "招投标类型(模板):" & ZT_PType
        Else
            TextBox12.Text = TextBox12.Text & vbCrLf & "招投标类型:     " & ZT_PType
        End If
        TextBox12.Text = TextBox12.Text & vbCrLf & "招标文件版本:   " & ZT_ZBVersion

        TextBox12.Text = TextBox12.Text & vbCrLf & "-----------------清单其他信息"
        TextBox12.Text = TextBox12.Text & vbCrLf & "清单特性:        " & Me.GridM.Cell(k, 6).Tag
        TextBox12.Text = TextBox12.Text & vbCrLf & "LINK:            " & Me.GridM.Cell(k, 15).Tag
        TextBox12.Text = TextBox12.Text & vbCrLf & "分页符:          " & Me.GridM.Cell(k, 30).Tag
        TextBox12.Text = TextBox12.Text & vbCrLf & "汇总表显示项:    " & Me.GridM.Cell(k, 32).Tag
        TextBox12.Text = TextBox12.Text & vbCrLf & "单价最高最低限价:" & Me.GridM.Cell(k, 17).Tag
        TextBox12.Text = TextBox12.Text & vbCrLf & "小计行标识:      " & Me.GridM.Cell(k, 16).Tag

        TextBox12.Text = TextBox12.Text & vbCrLf & "-----------------PM接口"
        TextBox12.Text = TextBox12.Text & vbCrLf & "PM清单类型标识:  " & Me.GridM.Cell(k, 36).Tag

        TextBox12.Text = TextBox12.Text & vbCrLf & "-----------------定额数据"
        TextBox12.Text = TextBox12.Text & vbCrLf & "定额工料机:     " & Me.GridM.Cell(k, 27).Text
        de_jss(GridM.ActiveCell.Row, "QD")
        ' The Grid8 rows are blanked first, so a column 17 tag with only two values does not leave
        ' the previous row's third and fourth values visible.
        Grid8.Cell(1, 2).Text = ""
        Grid8.Cell(2, 2).Text = ""
        Grid8.Cell(3, 2).Text = ""
        Grid8.Cell(4, 2).Text = ""
        Grid8.Cell(1, 2).Text = Me.GridM.Cell(k, 17).Tag.Split(",").GetValue(0)
        Grid8.Cell(2, 2).Text = Me.GridM.Cell(k, 17).Tag.Split(",").GetValue(1)
        ' The third and fourth values are shown only when the tag splits into exactly four parts.
        ' For "10,20", rows 3 and 4 stay blank.
        If Me.GridM.Cell(k, 17).Tag.Split(",").Length = 4 Then Grid8.Cell(3, 2).Text = Me.GridM.Cell(k, 17).Tag.Split(",").GetValue(2) : Grid8.Cell(4, 2).Text = Me.GridM.Cell(k, 17).Tag.Split(",").GetValue(3)

        ' The column 32 tag is compared with the text "True", not with a Boolean.
        If Me.GridM.Cell(k, 32).Tag = "True" Then CheckBox2.Checked = True Else CheckBox2.Checked = False

        Dim oNode As Node
        ' The node is looked up from the FXMQD form's grid, using its active row plus one, not
        ' from row k. Its child count decides whether RadioButton5 stays enabled.
        oNode = m_Root.FindNode(FXMQD.GridM.ActiveCell.Row + 1)
        RadioButton1.Checked = False
        RadioButton2.Checked = False
        RadioButton3.Checked = False
        RadioButton4.Checked = False
        RadioButton5.Checked = False
        RadioButton6.Checked = False
        RadioButton7.Checked = False

        ' All type buttons are unchecked and re-enabled before the row's rules are applied, so
        ' settings from the previously shown row do not carry over.
        RadioButton1.Enabled = True
        RadioButton2.Enabled = True
        RadioButton3.Enabled = True
        RadioButton4.Enabled = True
        RadioButton5.Enabled = True
        RadioButton6.Enabled = True
        RadioButton7.Enabled = True

        '20171226 防止小计行可以改变其他类型
        If oNode.ChildrenCount = 0 Then
            RadioButton5.Enabled = True
        Else
            RadioButton5.Enabled = False
        End If
        Call Fresh_TypeSet()
        ' This lockout runs after Fresh_TypeSet, so for these two column 23 values every type
        ' button ends up disabled whatever was enabled earlier.
        Select Case Me.GridM.Cell(k, 23).Text  '如果是引用单价类型 则各类型都不能改。
            Case "引用单价", "引用基数"
                RadioButton1.Enabled = False
                RadioButton2.Enabled = False
                RadioButton3.Enabled = False
                RadioButton4.Enabled = False
                RadioButton5.Enabled = False
                RadioButton6.Enabled = False
                RadioButton7.Enabled = False
        End Select
        ' Only the button matching column 23 is checked. RadioButton6 is never checked here, and
        ' any other value leaves all the buttons unchecked.
        Select Case Me.GridM.Cell(k, 23).Text
            Case "总价项目"
                RadioButton1.Checked = True
            Case "暂定价项目"
                RadioButton2.Checked = True
            Case "备用金"
                RadioButton3.Checked = True
            Case "暂列金额"
                RadioButton4.Checked = True
            Case "小计行"
                RadioButton5.Checked = True
            Case "备选项目"
                RadioButton7.Checked = True
            Case Else
        End Select
        xg = True
    End Sub

    '计算单价并显示
    Sub jsdedj()
        On Error Resume Next
        deggjs()
        ' deggjs always runs first. The quantity routine is then chosen by XTGZMS, and modes
        ' outside 1–5 run no second step.
        Select Case XTGZMS
            Case 1, 3
                jszjsl()
            Case 2, 5
                bbsljs()
            Case 4
                jssxsl()
        End Select
    End Sub
End Class
