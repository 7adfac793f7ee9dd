Imports System.Windows.Forms
Imports System.Web.HttpUtility
Partial Public Class CGXT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Path pieces of the last file name split by hqqdb; kept as a field, so it holds the last file
    ''' scanned.
    ''' </summary>
    Dim WJM() As String
    ''' <summary>
    ''' Title prefix for Grid1's heading; as a field it keeps its last value between selections.
    ''' </summary>
    Dim STR As String
    Dim tabArea As Rectangle
    Dim tabTextArea As RectangleF
    Private Sub ComboBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.TextChanged
        On Error Resume Next
        ' This local STR hides the field of the same name, so the title prefix below has to be
        ' written through Me.STR.
        Dim STR = ComboBox2.Text
        ' Items are built as "row-text" by NumericUpDown2_ValueChanged, so STRSZ(0) is the GridM
        ' row number and STRSZ(1) the item text. A dash inside the item text stays in STRSZ(1).
        ' The placeholder "请下拉选择" has no dash, so STRSZ holds a single element.
        Dim STRSZ() As String = STR.Split(New Char() {"-"c}, 2)
        Dim mnode As Node
        ' The tree node is looked up by Grid2's active row plus one; its text decides between the
        ' list-template path and the plain ComboBox1 template path.
        mnode = m_Tree.FindNode(Grid2.ActiveCell.Row + 1)
        If mnode.Text = "(3)概算工程量清单" Then
            With FXMQD.GridM
                If STRSZ.Length < 2 Then Exit Sub
                ' Template choice, traced for item "5-abc": row 5 of GridM, column 6 text "独立费用"
                ' or column 19 tag "15" gives the independent-cost template. Otherwise a positive
                ' column 18 or tag "12"/"13" gives the installation template, and an empty column
                ' 18 the building template. Any other column 18 text, such as "0", opens nothing,
                ' and Grid1 keeps the template it already had.
                If .Cell(STRSZ(0), 6).Text = "独立费用" Or .Cell(STRSZ(0), 19).Tag = "15" Then
                    Grid1.OpenFile(Application.StartupPath & "\FLEXGRID\公共报表\概算表格\概算清单\概算独立费用表.flx")
                Else
                    ' A value of 1 here selects the templates without the "1" suffix; any other
                    ' value uses the "1"-suffixed variants.
                    If frmMAIN.RJCSGRID.Cell(9, 2).Text = 1 Then

                        If .Cell(STRSZ(0), 18).DoubleValue > 0 Or .Cell(STRSZ(0), 19).Tag = "12" Or .Cell(STRSZ(0), 19).Tag = "13" Then
                            Grid1.OpenFile(Application.StartupPath & "\FLEXGRID\公共报表\概算表格\概算清单\概算安装清单表.flx")
                        ElseIf .Cell(STRSZ(0), 18).Text = "" Then
                            Grid1.OpenFile(Application.StartupPath & "\FLEXGRID\公共报表\概算表格\概算清单\概算建筑清单表.flx")
                        End If
                    Else
                        If .Cell(STRSZ(0), 18).DoubleValue > 0 Or .Cell(STRSZ(0), 19).Tag = "12" Or .Cell(STRSZ(0), 19).Tag = "13" Then
                            Grid1.OpenFile(Application.StartupPath & "\FLEXGRID\公共报表\概算表格\概算清单\概算安装清单表1.flx")
                        ElseIf .Cell(STRSZ(0), 18).Text = "" Then
                            Grid1.OpenFile(Application.StartupPath & "\FLEXGRID\公共报表\概算表格\概算清单\概算建筑清单表1.flx")
                        End If
                    End If
                End If
                Dim JDXS As String
                JDXS = GetPValuebyCode("JDXS")
                ' Exact string compare: only "1.05", "1.08" and "1.00" set a prefix, and any other
                ' value keeps the prefix from the previous selection.
                If JDXS = "1.05" Then
                    Me.STR = "概算表"
                ElseIf JDXS = "1.08" Then
                    Me.STR = "估算表"
                ElseIf JDXS = "1.00" Then
                    Me.STR = "预算表"
                End If
                ' Row 1, column 1 becomes the heading, the prefix plus "——" plus the item text,
                ' e.g. "概算表——abc".
                Grid1.Cell(1, 1).Text = Me.STR & "——" & STRSZ(1)
                Grid1.Cell(1, 1).FontSize = 18
                Grid1.Cell(1, 1).FontBold = True
                Grid1.Cell(1, 1).FontName = "黑体"
            End With
            Grid1.Locked = True
        Else
            ' Not the list node: reopen the template currently named in ComboBox1, recording its
            ' path in MBLJ as the ComboBox1 handlers do.
            MBLJ = Application.StartupPath & "\FLEXGRID\" & Label5.Text & "\" & ComboBox1.Text & ".flx"
            FCGXT.Grid1.OpenFile(MBLJ)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds ComboBox2 with every GridM row from row 2 whose column 5 tag, read with Val, is at
    ''' most the spinner value. An empty tag reads as 0, so such rows are always listed.
    ''' </summary>
    Private Sub NumericUpDown2_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown2.ValueChanged

        Try
            ComboBox2.Items.Clear()
            With FXMQD.GridM
                For i = 2 To .Rows - 1
                    If Val(.Cell(i, 5).Tag) <= NumericUpDown2.Value Then
                        ' Each item is "row-text", e.g. row 7 gives "7-" plus its column 6 text;
                        ' ComboBox2_TextChanged splits this back into the row number and the text.
                        ComboBox2.Items.Add(i & "-" & .Cell(i, 6).Text)
                    End If
                Next
            End With
            ' Setting the placeholder raises ComboBox2_TextChanged. On the list-template path it
            ' stops at the length check, because the placeholder has no dash.
            ComboBox2.Text = "请下拉选择"
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The template folder is rescanned on every click, so files added while the form is open
    ''' appear.
    ''' </summary>
    Private Sub ComboBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.Click
        hqqdb()
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        MBLJ = Application.StartupPath & "\FLEXGRID\" & Label5.Text & "\" & ComboBox1.Text & ".flx"
        FCGXT.Grid1.OpenFile(MBLJ)
        ' The same template is opened into both Grid1 and Grid3 of FCGXT.
        FCGXT.Grid3.OpenFile(MBLJ)
    End Sub

    ''' <summary>
    ''' Lists the .flx templates in StartupPath\FLEXGRID\&lt;Label5 text&gt;\ by bare name, selects
    ''' the first one and loads it into FCGXT's Grid1 and Grid3.
    ''' </summary>
    Sub hqqdb()
        On Error Resume Next
        ComboBox1.Items.Clear()
        Dim WJ As String
        For Each WJ In My.Computer.FileSystem.GetFiles(Application.StartupPath & "\FLEXGRID\" & Label5.Text & "\")
            ' Splitting on both path separators leaves the file name as the last element.
            WJM = WJ.Split("\"c, "/"c)
            ' Only file names ending in ".flx" are listed.
            If Strings.Right(WJM(WJM.Length - 1), 4) = ".flx" Then
                ' Replace drops every ".flx" in the name, not just the extension.
                ComboBox1.Items().Add(Replace(WJM(WJM.Length - 1), ".flx", ""))
            End If
        Next
        ' With On Error Resume Next, a failure here, such as an empty list, skips this step and
        ' the remaining lines still run with whatever ComboBox1.Text holds.
        ComboBox1.Text = ComboBox1.Items(0)
        MBLJ = Application.StartupPath & "\FLEXGRID\" & Label5.Text & "\" & ComboBox1.Text & ".flx"
        FCGXT.Grid1.OpenFile(MBLJ)
        FCGXT.Grid3.OpenFile(MBLJ)
    End Sub

    Private Sub CGXT_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Once disposed on close, this instance cannot be shown again; callers need a new
        ' instance.
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Owner-draw handler for one tab: a blue outline around the tab rectangle and the page text
    ''' centred in black Arial 8. The pens, brushes and fonts are created and disposed on each call.
    ''' </summary>
    Private Sub TabControl2_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles TabControl2.DrawItem
        On Error Resume Next
        tabArea = TabControl2.GetTabRect(e.Index)
        tabTextArea = TabControl2.GetTabRect(e.Index)
        Dim g As Graphics = e.Graphics
        Dim sf As New StringFormat
        sf.LineAlignment = StringAlignment.Center
        sf.Alignment = StringAlignment.Center
        Dim p As New Pen(Color.Blue)
        Dim f As New Font("Arial", 8.0)
        Dim b As New SolidBrush(Color.Black)
        g.DrawRectangle(p, tabArea)
        g.DrawString(CType(sender, TabControl).TabPages(e.Index).Text, f, b, tabTextArea, sf)
        sf.Dispose()
        p.Dispose()
        f.Dispose()
        b.Dispose()
    End Sub


    ''' <summary>
    ''' Reloads the candidate template into Grid4, which clears the earlier rows, then appends
    ''' tab-separated rows for category s, each starting with "1". Lookup results are split on "┆"
    ''' and picked by index. An unmatched s changes nothing.
    ''' </summary>
    Sub sjhx(ByVal s As String)
        On Error Resume Next
        Dim SSBN() As String
        Select Case s
            Case "工料数据"
                Grid4.OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\成果数据候选.flx")
                With frmMAIN.BG_SJCL
                    Grid4.AutoRedraw = False
                    ' Two passes place all gljfl-10 rows before all gljfl-20 rows. Only rows with
                    ' a positive column 4 are taken.
                    For i = 1 To .Rows - 1
                        If DM.gljfl(.Cell(i, 3).Text) = 10 And .Cell(i, 4).DoubleValue > 0 Then
                            SSBN = CGCLCX(.Cell(i, 3).Text).Split("┆")
                            Grid4.AddItem("1" & Chr(9) & .Cell(i, 3).Text & Chr(9) & SSBN(0) & Chr(9) & Chr(9) & SSBN(7), False)
                        End If
                    Next
                    For i = 1 To .Rows - 1
                        If DM.gljfl(.Cell(i, 3).Text) = 20 And .Cell(i, 4).DoubleValue > 0 Then
                            SSBN = CGCLCX(.Cell(i, 3).Text).Split("┆")
                            Grid4.AddItem("1" & Chr(9) & .Cell(i, 3).Text & Chr(9) & SSBN(0) & Chr(9) & Chr(9) & SSBN(7), False)
                        End If
                    Next
                    Grid4.AutoRedraw = True
                    Grid4.Refresh()
                End With
            Case "主材"
                Grid4.OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\成果数据候选.flx")
                With FCLK.GRID1
                    Grid4.AutoRedraw = False
                    For i = 1 To .Rows - 1
                        ' Takes rows from FCLK.GRID1 whose gljfl is 20, with a positive 用量 column
                        ' and 主材 marked "1"; the third field joins columns 2 and 3.
                        If DM.gljfl(.Cell(i, 1).Text) = 20 And .Cell(i, GRID_COL("用量")).DoubleValue > 0 And .Cell(i, GRID_COL("主材")).Text = "1" Then
                            SSBN = CGCLCX(.Cell(i, 1).Text).Split("┆")
                            Grid4.AddItem("1" & Chr(9) & .Cell(i, 1).Text & Chr(9) & .Cell(i, 2).Text & .Cell(i, 3).Text & Chr(9) & SSBN(8) & Chr(9) & SSBN(7), False)
                        End If
                    Next
                    Grid4.AutoRedraw = True
                    Grid4.Refresh()
                End With
            Case "人工主材"
                Grid4.OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\成果数据候选.flx")
                With FCLK.GRID1
                    Grid4.AutoRedraw = False
                    For i = 1 To .Rows - 1
                        ' A single pass, so gljfl 10 and 20 rows come out in grid order rather
                        ' than grouped as in "工料数据".
                        If (DM.gljfl(.Cell(i, 1).Text) = 20 Or DM.gljfl(.Cell(i, 1).Text) = 10) And .Cell(i, GRID_COL("用量")).DoubleValue > 0 And .Cell(i, GRID_COL("主材")).Text = "1" Then
                            SSBN = CGCLCX(.Cell(i, 1).Text).Split("┆")
                            Grid4.AddItem("1" & Chr(9) & .Cell(i, 1).Text & Chr(9) & .Cell(i, 2).Text & .Cell(i, 3).Text & Chr(9) & SSBN(8) & Chr(9) & SSBN(7), False)
                        End If
                    Next
                    Grid4.AutoRedraw = True
                    Grid4.Refresh()
                End With
            Case "混凝土数据"
                Grid4.OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\成果数据候选.flx")
                ' "仅输出用到项" takes the gljfl-40 rows of BG_SJCL with no quantity check. Otherwise
                ' every row of FHNTK.BG_HNT is listed unfiltered.
                If ComboBox3.Text = "仅输出用到项" Then
                    With frmMAIN.BG_SJCL
                        For i = 1 To .Rows - 1
                            If DM.gljfl(.Cell(i, 3).Text) = 40 Then
                                SSBN = CGHNTFY(.Cell(i, 3).Text).Split("┆")
                                Grid4.AddItem("1" & Chr(9) & .Cell(i, 3).Text & Chr(9) & SSBN(1) & SSBN(2) & Chr(9) & Chr(9) & SSBN(12), False)
                            End If
                        Next
                    End With
                Else
                    With FHNTK.BG_HNT
                        For i = 1 To .Rows - 1
                            SSBN = CGHNTFY(.Cell(i, 1).Text).Split("┆")
                            Grid4.AddItem("1" & Chr(9) & .Cell(i, 1).Text & Chr(9) & .Cell(i, 3).Text & Chr(9) & Chr(9) & SSBN(12), False)
                        Next
                    End With
                End If
            Case "工料机数据"
                Grid4.OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\成果数据候选.flx")
                With frmMAIN.BG_SJCL
                    Grid4.AutoRedraw = False
                    ' Four passes fix the output order 10, 20, 40, 50, each row needing a positive
                    ' column 4. The quantity text goes in the fourth field.
                    For i = 1 To .Rows - 1
                        If .Cell(i, 4).DoubleValue > 0 And DM.gljfl(.Cell(i, 3).Text) = 10 Then
                            SSBN = CGCLCX(.Cell(i, 3).Text).Split("┆")
                            Grid4.AddItem("1" & Chr(9) & .Cell(i, 3).Text & Chr(9) & SSBN(0) & SSBN(1) & Chr(9) & .Cell(i, 4).Text & Chr(9) & SSBN(7), False)
                        End If
                    Next
                    For i = 1 To .Rows - 1
                        If .Cell(i, 4).DoubleValue > 0 Then
                            Select Case DM.gljfl(.Cell(i, 3).Text)
                                Case 20
                                    SSBN = CGCLCX(.Cell(i, 3).Text).Split("┆")
                                    Grid4.AddItem("1" & Chr(9) & .Cell(i, 3).Text & Chr(9) & SSBN(0) & SSBN(1) & Chr(9) & .Cell(i, 4).Text & Chr(9) & SSBN(7), False)
                            End Select
                        End If
                    Next
                    For i = 1 To .Rows - 1
                        If .Cell(i, 4).DoubleValue > 0 Then
                            Select Case DM.gljfl(.Cell(i, 3).Text)
                                Case 40
                                    SSBN = CGHNTFY(.Cell(i, 3).Text).Split("┆")
                                    ' Class 40 rows are looked up with CGHNTFY and take fields 1,
                                    ' 2 and 12 instead of CGCLCX's fields 0, 1 and 7.
                                    Grid4.AddItem("1" & Chr(9) & .Cell(i, 3).Text & Chr(9) & SSBN(1) & SSBN(2) & Chr(9) & .Cell(i, 4).Text & Chr(9) & SSBN(12), False)
                            End Select
                        End If
                    Next
                    For i = 1 To .Rows - 1
                        If .Cell(i, 4).DoubleValue > 0 Then
                            Select Case DM.gljfl(.Cell(i, 3).Text)
                                Case 50
                                    SSBN = CGCLCX(.Cell(i, 3).Text).Split("┆")
                                    ' Class 50 rows add no fifth field.
                                    Grid4.AddItem("1" & Chr(9) & .Cell(i, 3).Text & Chr(9) & SSBN(0) & SSBN(1) & Chr(9) & .Cell(i, 4).Text, False)
                            End Select
                        End If
                    Next
                    Grid4.AutoRedraw = True
                    Grid4.Refresh()
                End With
            Case "暂定价材料"
                Grid4.OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\成果数据候选.flx")
                ' Widened to 8 columns after loading, to fit the seven fields written per row.
                Grid4.Cols = 8
                With frmMAIN.BG_SJCL
                    Grid4.AutoRedraw = False
                    ' Rows come from FCLK.GRID1, keeping those whose 暂定材料 column reads "暂定价材料".
                    For i = 1 To FCLK.GRID1.Rows - 1
                        If FCLK.GRID1.Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                            Grid4.AddItem("1" & Chr(9) & FCLK.GRID1.Cell(i, 1).Text & Chr(9) & FCLK.GRID1.Cell(i, 2).Text & Chr(9) & FCLK.GRID1.Cell(i, 4).Text & Chr(9) & FCLK.GRID1.Cell(i, GRID_COL("用量")).Text & Chr(9) & FCLK.GRID1.Cell(i, 8).Text & Chr(9) & FCLK.GRID1.Cell(i, GRID_COL("备注")).Text, True)
                        End If
                    Next
                    Grid4.AutoRedraw = True
                    Grid4.Refresh()
                End With
        End Select
    End Sub

    Private Sub ComboBox5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox5.Click
        ' Rebuilds ComboBox5's choices on each click. For XTGZMS 1 or 2, setting cell (9,2) to 1
        ' gives four choices and 2 gives only the two 按定额 ones. 3 to 5 gives all four without
        ' changing the text, and any other value leaves the list as it is.
        Select Case XTGZMS
            Case 1, 2
                Select Case frmMAIN.RJCSGRID.Cell(9, 2).Text
                    Case 1
                        ComboBox5.Items.Clear()
                        ' When cell (12,2) is "安吉", the 按清单 option is listed first and preset;
                        ' setting Text raises ComboBox5_TextChanged, which then enables CheckBox4.
                        If frmMAIN.RJCSGRID.Cell(12, 2).Text = "安吉" Then
                            ComboBox5.Text = "项目清单-按清单生成"
                            ComboBox5.Items.Add("项目清单-按清单生成")
                            ComboBox5.Items.Add("项目清单-按定额生成")
                        Else
                            ComboBox5.Text = "项目清单-按定额生成"
                            ComboBox5.Items.Add("项目清单-按定额生成")
                            ComboBox5.Items.Add("项目清单-按清单生成")
                        End If
                        ComboBox5.Items.Add("基础单价-按定额生成")
                        ComboBox5.Items.Add("基础单价-按清单生成")
                    Case 2
                        ComboBox5.Items.Clear()
                        ComboBox5.Items.Add("项目清单-按定额生成")
                        ComboBox5.Items.Add("基础单价-按定额生成")
                End Select
            Case 3, 4, 5
                ComboBox5.Items.Clear()
                ComboBox5.Items.Add("项目清单-按定额生成")
                ComboBox5.Items.Add("项目清单-按清单生成")
                ComboBox5.Items.Add("基础单价-按定额生成")
                ComboBox5.Items.Add("基础单价-按清单生成")

        End Select

    End Sub

    Private Sub ComboBox5_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox5.TextChanged
        ' CheckBox4 is usable only for the two 按清单生成 choices; every other text, typed or listed,
        ' disables it.
        Select Case ComboBox5.Text
            Case "项目清单-按清单生成", "基础单价-按清单生成"
                CheckBox4.Enabled = True
            Case Else
                CheckBox4.Enabled = False
        End Select
    End Sub
End Class
