''' <summary>
''' Imports bills of quantities and their quota lines from an XML project file, or from the open
''' bill grid, into the BG_DRWBDJ grid, and copies them into the project's own grids. drwbdj checks
''' the file, fills BG_DRWBDJ from the 项目清单 records and merges the file's material library into
''' FCLK.GRID1. It also keeps the file path in drrl so that Button2 can later reload the concrete
''' library from it. Double-clicking a row copies that one row into FXMQD.GridM or FJCDJ.GridM.
''' Button3 matches bill rows by serial number or code and calls ppdrde once per category. The steps
''' in between are bracketed by clearing and restoring the shared flags YNCX and YNsrdeh.
''' </summary>
Public Class DRDE
    ''' <summary>
    ''' XmlResolver is Nothing, so external DTDs and entities in an imported file are not fetched.
    ''' The same document object is reused by drwbdj and Button2.
    ''' </summary>
    Dim xmldoc As New System.Xml.XmlDocument With {.XmlResolver = Nothing} '新的XML文件
    ''' <summary>
    ''' Holds the 一般模式 element of the most recently loaded document, which both loaders read from.
    ''' </summary>
    Public nd As System.Xml.XmlNode = Nothing
    Dim ndx As System.Xml.XmlNode = Nothing '子节点
    Dim bbh As Int16 '标识文件版本
    ''' <summary>
    ''' Set by drwbdj only after the version and structure checks pass; Button2 loads from it
    ''' without checking again.
    ''' </summary>
    Public drrl As String
    ''' <summary>
    ''' Tree node shared by the double-click handler and ppdrde. It is looked up as
    ''' m_Root.FindNode(row + 1) because tree indexes run one ahead of GridM rows.
    ''' </summary>
    Dim objNode As Node
    Dim DQNode As Node
    Dim EDNode As Node
    Private Sub DRDE_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Lays out the grid from a FLX template. Columns 3, 5, 6, 10 and 15 are left visible, while
    ''' the Level and PType values live in hidden cell tags.
    ''' </summary>
    Private Sub DRDE_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        With Me.BG_DRWBDJ
            .OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\ZCT.FLX")

            If PublicValue.RunOnVista Then
                .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.Vista

            End If

            .AutoRedraw = False
            .Refresh()

            .SelectionMode = FlexCell.SelectionModeEnum.ByRow 'vbHighlightByRow
            .Rows = 2
            .BackColor1 = Color.FromArgb(&HE7, &HEB, &HF7)
            .BackColor2 = Color.FromArgb(&HEF, &HF3, &HFF)
            .GridColor = Color.FromArgb(&H94, &HBE, &HE7)
            .SelectionBorderColor = Color.Indigo
            .BackColorFixedSel = Color.LightBlue

            .Column(6).Width = 184
            .Column(15).Width = 72


            .Column(0).Visible = False
            .Column(1).Visible = False
            .Column(2).Visible = False
            .Column(4).Visible = False
            For i = 7 To .Cols - 1
                .Column(i).Visible = False
            Next

            .Column(10).Visible = True
            .Column(15).Visible = True


            .Column(10).Alignment = FlexCell.AlignmentEnum.flexAlignCenterCenter
            .Column(3).Alignment = FlexCell.AlignmentEnum.flexAlignCenterCenter
            .Column(6).Alignment = FlexCell.AlignmentEnum.flexAlignLeftCenter
            .Column(15).Alignment = FlexCell.AlignmentEnum.flexAlignRightCenter
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub

    ''' <summary>
    ''' lj is only read. YNsrdeh is False while importing and is set back to True on every exit
    ''' path, including refusals.
    ''' </summary>
    Sub drwbdj(ByRef lj As String)
        On Error Resume Next
        Dim Str() As String
        Dim blank As Boolean
        Dim Items As String
        YNsrdeh = False
        '装入文件
        xmldoc.Load(lj)
        '-----------------------验证文件版本,2.4.1为第1的个修改版本必须最新----------------
        bbh = xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("软件版本").InnerText
        If Err.Number <> 0 Then
            MsgBox("文件格式不正确，无法导入!")
            YNsrdeh = True
            Exit Sub
        End If
        ' An older file is refused before drrl is set, so Button2 keeps reloading the last
        ' accepted file.
        If (bbh < 241) Then '版本号
            MsgBox("当前文件版本太低，请用软件打开并保存后，重新导入!")
            YNsrdeh = True
            Exit Sub
        End If
        ''-------------------------------------载入成果文件----------------------------
        nd = xmldoc.DocumentElement.SelectSingleNode("一般模式")
        ' Both the mode element and its item list must exist before drrl is accepted.
        If nd Is Nothing OrElse nd.SelectSingleNode("项目清单") Is Nothing Then
            MsgBox("文件格式不正确，无法导入!")
            YNsrdeh = True
            Exit Sub
        End If
        drrl = lj

        With Me.BG_DRWBDJ
            .AutoRedraw = False
            .Refresh()
            .Rows = 1
            ' Records are fetched by the names R1..Rn, but their attributes are read by position i
            ' - 1. Both refer to the same record only when the children appear in R1..Rn order.
            For i = 1 To nd.SelectSingleNode("项目清单").ChildNodes.Count
                Items = nd.SelectSingleNode("项目清单").SelectSingleNode("R" & i).InnerText.ToString
                ' Each record is decoded with Lglp and SoKEY. Its "|" separators become tabs so
                ' that AddItem spreads the fields across the columns.
                .AddItem(Replace(Lglp(Items, SoKEY), "|", Chr(9)))
                ' The Level in the column 5 tag drives the child-depth test in ppdrde, and the
                ' PType in the column 21 tag selects the category there.
                .Cell(.Rows - 1, 5).Tag = nd.SelectSingleNode("项目清单").ChildNodes.Item(i - 1).Attributes("Level").Value
                .Cell(.Rows - 1, 21).Tag = nd.SelectSingleNode("项目清单").ChildNodes.Item(i - 1).Attributes("PType").Value
            Next

            ' Rows where DEMC on column 23 returns True are shown in maroon at size 9; all other
            ' rows are navy at size 10.
            For i = 1 To .Rows - 1
                If DEMC(.Cell(i, 23).Text) Then
                    .Range(i, 1, i, 23).ForeColor = Color.Maroon
                    .Range(i, 1, i, 23).FontSize = 9
                Else
                    .Range(i, 1, i, 23).ForeColor = Color.Navy
                    .Range(i, 1, i, 23).FontSize = 10
                End If
            Next
            .AutoRedraw = True
            .Refresh()
        End With

        '按价格库匹配
        With FCLK.GRID1
            ' The tax rule picks the record layout; any other value skips the merge.
            Select Case nd.SelectSingleNode("工程设置").SelectSingleNode("计税规则").InnerText
                Case "营业税"
                    '材料库
                    For i = 1 To nd.SelectSingleNode("价格库").SelectSingleNode("材料库").ChildNodes.Count
                        Items = nd.SelectSingleNode("价格库").SelectSingleNode("材料库").SelectSingleNode("R" & i).InnerText.ToString
                        Str = Lglp(Items, mGetString_SAVE()).Split(Chr(124))
                        blank = False
                        ' A linear search finds the first row with the same key. For that row,
                        ' columns 2-7 take fields 1-6 and column 10 takes field 7, while columns 8
                        ' and 9 are left unchanged.
                        For j = 1 To .Rows - 1
                            If .Cell(j, 1).Text = Str(0) Then
                                blank = True
                                For k = 2 To 7
                                    .Cell(j, k).Text = Str(k - 1)
                                Next
                                .Cell(j, 10).Text = Str(7)
                                Exit For
                            End If
                        Next
                        ' A new row gets columns 1-7 and 10, and column 9 is set to "17" only for
                        ' rows added here.
                        If blank = False Then
                            .AddItem("", True)
                            For k = 1 To 7
                                .Cell(.Rows - 1, k).Text = Str(k - 1)
                            Next
                            .Cell(.Rows - 1, 10).Text = Str(7)
                            .Cell(.Rows - 1, 9).Text = "17"
                        End If
                    Next
                Case "增值税"
                    '材料库
                    For i = 1 To nd.SelectSingleNode("价格库").SelectSingleNode("材料库").ChildNodes.Count
                        Items = nd.SelectSingleNode("价格库").SelectSingleNode("材料库").SelectSingleNode("R" & i).InnerText.ToString
                        Str = Lglp(Items, mGetString_SAVE()).Split(Chr(124))
                        blank = False
                        For j = 1 To .Rows - 1
                            If .Cell(j, 1).Text = Str(0) Then
                                blank = True
                                ' Under this rule, an existing row gets columns 2-10 from fields
                                ' 1-9, and a new row gets the whole decoded record through
                                ' AddItem.
                                For k = 2 To 10
                                    .Cell(j, k).Text = Str(k - 1)
                                Next
                                Exit For
                            End If
                        Next
                        If blank = False Then
                            .AddItem(Replace(Lglp(Items, mGetString_SAVE()), "|", Chr(9)))
                        End If
                    Next
            End Select


        End With

        YNsrdeh = True
    End Sub
    ''' <summary>
    ''' Copies the text of FXMQD.GridM row i + 1 into row i. Example: 10 GridM rows give this grid 9
    ''' rows, and GridM rows 2-9 fill rows 1-8.
    ''' </summary>
    Sub DRNBDE()
        On Error Resume Next
        YNsrdeh = False
        With Me.BG_DRWBDJ
            .AutoRedraw = False
            .Refresh()
            '恢复数据到从新显示头标
            .Rows = FXMQD.GridM.Rows - 1
            For i = 1 To .Rows - 1
                For j = 1 To .Cols - 1
                    .Cell(i, j).Text = FXMQD.GridM.Cell(i + 1, j).Text
                Next
                If DEMC(.Cell(i, 23).Text) Then
                    .Range(i, 1, i, 24).ForeColor = Color.Maroon
                    .Range(i, 1, i, 24).FontSize = 9
                Else
                    .Range(i, 1, i, 24).ForeColor = Color.Navy
                    .Range(i, 1, i, 24).FontSize = 10
                End If
            Next
            .AutoRedraw = True
            .Refresh()
        End With
        YNsrdeh = True
    End Sub

    ''' <summary>
    ''' The target depends on the tab: tab 3 copies into the bill grid and tab 4 into the basic unit
    ''' price grid.
    ''' </summary>
    Private Sub BG_DRWBDJ_DoubleClick(Sender As Object, e As EventArgs) Handles BG_DRWBDJ.DoubleClick
        On Error Resume Next
        YNCX = False
        YNsrdeh = False
        Dim ACT As Int16, bo As Boolean
        If FrmMAIN.TabControl3.SelectedIndex = 3 Then
            With FXMQD.GridM
                TQDErow = .ActiveCell.Row
                ACT = .ActiveCell.Row

                ' Copying into the bill grid only happens when this setting is "1"; "2" does
                ' nothing.
                Select Case FrmMAIN.RJCSGRID.Cell(9, 2).Text
                    Case "1"
                        '检查当前行是否存在孙节点
                        objNode = m_Root.FindNode(.ActiveCell.Row + 1)
                        ' Refuses rows whose children have children of their own; only one level
                        ' of quota lines is allowed under a bill row.
                        For k = 1 To objNode.Nodes.Count
                            If objNode.Nodes.Item(k).Nodes.Count > 0 Then
                                bo = True
                            End If
                        Next
                        If bo Then
                            MsgBox("当前行包含多个子节点和孙节点不能在当前行套取定额。")
                            Exit Sub
                        End If

                        ' A new child row is added with cljd, and becomes the target, when the row
                        ' has children and the next row is a DEMC row, or when the row is a
                        ' childless bill item. Otherwise the active row itself is overwritten.
                        If (objNode.ChildrenCount > 0 And DEMC(.Cell(.ActiveCell.Row + 1, 23).Text)) Or ((.Cell(.ActiveCell.Row, 3).Text & .Cell(.ActiveCell.Row, 5).Text) <> "" And (.Cell(.ActiveCell.Row, 6).Text) <> "" And (.Cell(.ActiveCell.Row, 23).Text) = "" And objNode.ChildrenCount = 0) Then
                            cljd(1, 0)
                            .Cell(objNode.FindLastVisibleChildNode.AbsIndex - 1, 6).SetFocus()
                            TQDErow = objNode.FindLastVisibleChildNode.AbsIndex - 1
                        End If
                        ' A target whose column 22 tag is "1" is left untouched.
                        If .Cell(TQDErow, 22).Tag = "1" Then
                            Exit Sub
                        End If


                        ' Columns 3-34 are copied, and then a fixed marker is written into column
                        ' 38.
                        For k = 3 To 34
                            .Cell(TQDErow, k).Text = BG_DRWBDJ.Cell(BG_DRWBDJ.ActiveCell.Row, k).Text
                        Next
                        .Cell(TQDErow, 38).Text = "Q┆2┊┊"
                        ' Focus returns to the row that was active when the double-click began.
                        .Cell(ACT, 6).SetFocus()
                    Case "2"
                        '基础单价表
                End Select

            End With
        ElseIf FrmMAIN.TabControl3.SelectedIndex = 4 Then
            '基础单价分析表
            For k = 1 To 32
                ' Copies columns 1-32 into the active row. Column 12 is then inherited from the
                ' row above and column 9 is cleared, and a new row is inserted below and focused
                ' so that the next double-click fills it.
                FJCDJ.GridM.Cell(FJCDJ.GridM.ActiveCell.Row, k).Text = BG_DRWBDJ.Cell(BG_DRWBDJ.ActiveCell.Row, k).Text
            Next
            FJCDJ.GridM.Cell(FJCDJ.GridM.ActiveCell.Row, 12).Text = FJCDJ.GridM.Cell(FJCDJ.GridM.ActiveCell.Row - 1, 12).Text
            '清空消耗量
            FJCDJ.GridM.Cell(FJCDJ.GridM.ActiveCell.Row, 9).Text = ""
            FJCDJ.GridM.InsertRow(FJCDJ.GridM.ActiveCell.Row + 1, 1)
            FJCDJ.GridM.Cell(FJCDJ.GridM.ActiveCell.Row + 1, FJCDJ.GridM.ActiveCell.Col).SetFocus()
        End If
        ' Both branches end here, and YNCX is set True before ffcx runs.
        CLstsx.Sxym()
        YNCX = True
        Call ffcx()
        YNsrdeh = True
    End Sub
    ''' <summary>
    ''' Ctrl+C is marked handled so the grid does not act on it.
    ''' </summary>
    Private Sub BG_DRWBDJ_KeyDown(Sender As Object, e As KeyEventArgs) Handles BG_DRWBDJ.KeyDown
        If e.Control = True And e.KeyCode = Keys.C Then
            e.Handled = True
        End If
    End Sub
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Replaces every row of FHNTK.BG_HNT with the concrete library of the file in drrl. It then
    ''' rebuilds combo 2 of BG_HNT_SJBJ from FCLK.GRID1.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        '装入文件
        xmldoc.Load(drrl)
        nd = xmldoc.DocumentElement.SelectSingleNode("一般模式")
        Dim Items As String
        With FHNTK.BG_HNT
            .AutoRedraw = False
            .Refresh()
            .Rows = 1
            For i = 1 To nd.SelectSingleNode("价格库").SelectSingleNode("混凝土库").ChildNodes.Count
                Items = nd.SelectSingleNode("价格库").SelectSingleNode("混凝土库").SelectSingleNode("R" & i).InnerText.ToString
                .AddItem(Replace(Lglp(Items, mGetString_SAVE()), "|", Chr(9)))
            Next
            .AutoRedraw = True
            .Refresh()
        End With

        With FHNTK.BG_HNT_SJBJ
            .ComboBox(2).Items.Clear()
            For i = 1 To FCLK.GRID1.Rows - 1
                Select Case FCLK.GRID1.Cell(i, GRID_COL("材料分类")).Text
                    ' The empty Case lets categories 1-6 through; every other row is skipped.
                    Case "1", "2", "3", "4", "5", "6"
                    Case Else
                        Continue For
                End Select
                .ComboBox(2).DropDownWidth = 200
                ' Each entry shows the name from column 2 and the price from column 7, and ends
                ' with the key from column 1.
                .ComboBox(2).Items.Add(FCLK.GRID1.Cell(i, 2).Text & "     →(" & FCLK.GRID1.Cell(i, 7).Text & "元)                           →" & FCLK.GRID1.Cell(i, 1).Text)
            Next
        End With

    End Sub

    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        Dim lx As Int16
        YNCX = False
        YNsrdeh = False
        ' Answering Yes reloads the concrete library before the quotas are imported; No keeps the
        ' current concrete data.
        If MsgBox("导入混凝土数据库，一旦导入将清空目前的混凝土数据！如果是新建工程还没有套取混凝土定额，请一定要导入混凝土数据！", vbYesNo, "系统提示") = vbYes Then
            Button2.PerformClick()
        End If
        ' lx is the bill column compared: 3 for serial number, 5 for code. ComboBox1 is editable,
        ' so any other text stops the import with a message.
        Select Case ComboBox1.Text
            Case "按清单序号匹配"
                lx = 3
            Case "按清单编码匹配"
                lx = 5
            Case Else
                MsgBox("请选择匹配方式!")
                YNCX = True
                YNsrdeh = True
                Exit Sub
        End Select
        '-------------------------填充土类数据-------------------------------
        Call ppdrde(1, lx)
        '-------------------------填充石料数据-------------------------------
        Call ppdrde(2, lx)
        '-------------------------填充砼料数据-------------------------------
        Call ppdrde(3, lx)
        '-------------------------填充钢筋数据------------------------------- 
        Call ppdrde(11, lx)
        '-------------------------填充安装数据------------------------------- 
        Call ppdrde(4, lx)

        ' Runs once, after all five categories have been imported.
        CLstsx.Sxym()
        YNCX = True
        Call ffcx()

        YNsrdeh = True
        MsgBox("导入完成请检查！")


    End Sub

    ''' <summary>
    ''' A row counts as a bill item when it has a serial number or code, a name in column 6 and a
    ''' value in column 12. Column 23 must also be neither 暂定价项目 nor a DEMC value.
    ''' </summary>
    Function GridQD(ARow As Integer) As Boolean
        With FXMQD.GridM
            Return (.Cell(ARow, 3).Text & .Cell(ARow, 5).Text) <> "" And (.Cell(ARow, 6).Text) <> "" And (.Cell(ARow, 12).Text) <> "" And (.Cell(ARow, 23).Text) <> "暂定价项目" And Not DEMC(.Cell(ARow, 23).Text)
        End With
    End Function
    ''' <summary>
    ''' fb is compared as text with the column 21 PType tags, and lx selects the key column.
    ''' </summary>
    Sub ppdrde(fb As Int16, lx As Int16)
        Dim ACT As Int16, p As Int16, ROT As Int16

        With FXMQD.GridM
            .AutoRedraw = False
            For j = 1 To FXMQD.GridM.Rows - 1
                If .Cell(j, 21).Tag = fb.ToString Then
                    ACT = j
                    ' Rows k are visited from the last child of row j up to j itself. Rows added
                    ' by cljd go below k, so the rows still to be visited, which lie above k, keep
                    ' their indexes.
                    objNode = m_Root.FindNode(ACT + 1)
                    '从最下面的行往上扫描
                    For k = j + objNode.ChildrenCount To j Step -1
                        ''已存在行的情况
                        .Cell(k, 6).SetFocus()
                        ' Only the first source row tagged with fb is used (Exit For at 387). The
                        ' search for a match then runs from that row to the end of the source
                        ' grid, not just within its category.
                        For l = 1 To BG_DRWBDJ.Rows - 1
                            If BG_DRWBDJ.Cell(l, 21).Tag = fb.ToString Then
                                For p = 1 To BG_DRWBDJ.Rows - 1 - l
                                    ' The first source row whose key equals row k's wins, and only
                                    ' when GridQD accepts row k (Exit For at 384).
                                    If .Cell(k, lx).Text = BG_DRWBDJ.Cell(l + p, lx).Text And GridQD(k) Then
                                        ''为编号
                                        For m = 1 To Math.Min(10, BG_DRWBDJ.Rows - 1 - l - p)
                                            ' Of up to 10 source rows after the matched item, a
                                            ' row whose Level is exactly one deeper than the bill
                                            ' row is copied as a quota line. Deeper rows are
                                            ' skipped, and the first row at the same or a higher
                                            ' level ends the item. Example: bill level 2 with
                                            ' source levels 3, 4, 3, 2 copies the first and third
                                            ' rows. The scan stops at the last source row, so the
                                            ' end of the file ends the item too.
                                            If Val(BG_DRWBDJ.Cell(l + p + m, 5).Tag) = Val(.Cell(k, 5).Tag) + 1 Then
                                                ' cljd adds a child under row k, and the last
                                                ' visible child of node k + 1 is then the row
                                                ' written to.
                                                cljd(1, 0)
                                                DQNode = m_Root.FindNode(k + 1)
                                                .Cell(DQNode.FindLastVisibleChildNode.AbsIndex - 1, 6).SetFocus()
                                                ROT = DQNode.FindLastVisibleChildNode.AbsIndex - 1
                                                For n = 3 To 34
                                                    .Cell(ROT, n).Text = BG_DRWBDJ.Cell(l + p + m, n).Text
                                                Next
                                                ' Column 38 is copied from the source here, whereas
                                                ' the double-click handler writes a fixed marker
                                                ' into it.
                                                .Cell(ROT, 38).Text = BG_DRWBDJ.Cell(l + p + m, 38).Text
                                                ' Focus goes back to row k before the next quota
                                                ' line is added.
                                                .Cell(k, 6).SetFocus()
                                            ElseIf Val(BG_DRWBDJ.Cell(l + p + m, 5).Tag) <= Val(.Cell(k, 5).Tag) Then
                                                ' Leaves both inner loops and moves on to the row
                                                ' above k.
                                                GoTo NEXTCELL
                                            End If
                                        Next
                                        Exit For
                                    End If
                                Next
                                Exit For
                            End If
                        Next
NEXTCELL:
                    Next
                End If
            Next
            ' The grid is redrawn once, after every row in this category has been processed.
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub
End Class
