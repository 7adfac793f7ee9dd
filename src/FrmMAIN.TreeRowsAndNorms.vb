' Routes the main form's toolbar and menu commands according to the selected page of TabControl3:
' inserting rows before or after the current one, moving rows up or down, jumping to the first or
' last node, switching pages, and opening the quota, unit-price, base-selection and import
' windows. The tree-backed grids (FXMQD.GridM with m_Root, FJCDJ.GridM with m_Tree2, Grid9 with
' m_Tree9) pair grid row r with tree node r + 1, so every insertion changes the grid and the tree
' together and then calls Jllevel or Jllevel9. For the first two grids, YNCX is held False during
' the edit and set back to True before ffcx runs. Plain grids only use their own row insert or row
' Position. The import handler loads a project file as XML, checks its password and saved version,
' upgrades older formats through XMLupdate, and always puts SoKEY back before leaving.
Imports System.IO.Ports
Imports Microsoft.Win32
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Serialization
Partial Public Class FrmMAIN
    Inherits System.Windows.Forms.Form

#Region "定义变量"
#End Region
    ''建立
    Private Sub ToolStripMenuItem37_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem37.Click
        ' With On Error Resume Next, any failing statement is skipped, for example a FindNode that
        ' returns no node, and the handler carries on with the next line.
        On Error Resume Next
        Dim arow As Integer
        Dim tnode As Node
        Dim tppsz As Short
        ' The selected page decides the target grid; page 0 exits at once and page 7 has no
        ' statements, so both leave every grid unchanged.
        Select Case Me.TabControl3.SelectedIndex
            Case 0 '基础信息
                Exit Sub
            Case 1 '费率
                ' Grids that are not backed by a tree need only the grid's own insert at the
                ' current selection; no node bookkeeping follows.
                Module4.FFLK.BG_FL.Selection.InsertRows() '工程费率
            Case 2

                If Me.TabStripButton1.Checked = True Then
                    Module4.FCLK.GRID1.Selection.InsertRows() '材料库
                ElseIf Me.TabStripButton6.Checked = True Then
                    Module4.FFJK.BG_FJJS.Selection.InsertRows() '辅件库
                ElseIf Me.TabStripButton7.Checked = True Then
                    Module4.FSJK.BG_SJJS.Selection.InsertRows() '设计库
                End If
            Case 3
                ' Grid row and tree node are offset by one: active row 5 is node 6, and elsewhere
                ' a node's grid row is recovered as AbsIndex - 1.
                arow = Module4.FXMQD.GridM.ActiveCell.Row
                tnode = m_Root.FindNode(arow + 1)
                ' Only nodes deeper than level 1 get a new row before them, so the top of the list
                ' tree keeps its fixed shape.
                If tnode.Level > 1 Then
                    ' A row whose column 22 tag holds 1 refuses the insert before YNCX is touched,
                    ' so YNCX stays as it was.
                    If Not Module4.FXMQD.GridM.Cell(arow, 22).Tag Is Nothing And Val(Module4.FXMQD.GridM.Cell(arow, 22).Tag) = 1 Then Exit Sub
                    ' YNCX stays False while the grid and the tree are being changed, and it goes
                    ' back to True only after Jllevel has run, so ffcx sees the finished
                    ' structure.
                    YNCX = False
                    ' Inserting at the active row pushes the current row down, which matches the
                    ' InsertBefore on the current node's parent two steps later.
                    Module4.FXMQD.GridM.InsertRow(Module4.FXMQD.GridM.ActiveCell.Row, 1)
                    ' The new row is unlocked across columns 1 to Cols - 1 so it can be typed into
                    ' straight away.
                    Module4.FXMQD.GridM.Range(Module4.FXMQD.GridM.ActiveCell.Row, 1, Module4.FXMQD.GridM.ActiveCell.Row, Module4.FXMQD.GridM.Cols - 1).Locked = False
                    '添加新行后，设置新行高  
                    Module4.FXMQD.GridM.Row(Module4.FXMQD.GridM.ActiveCell.Row).Height = 23
                    '添加新行后。新行可视                    
                    Module4.FXMQD.GridM.Row(Module4.FXMQD.GridM.ActiveCell.Row).Visible = True
                    '节点
                    tnode.Parent.Nodes.InsertBefore(tnode.Key, "", "")


                    Module4.FXMQD.GridM.Refresh()
                    ' Jllevel runs only after both the grid row and the tree node exist, so its
                    ' pass covers the new row.
                    Call Jllevel()

                    YNCX = True
                    ffcx()
                End If
            ' The quota page mirrors the list page on FJCDJ.GridM and m_Tree2, but it has no level
            ' check and no column 22 check, so any row can get a row before it.
            Case 4
                YNCX = False
                '定额
                arow = Module4.FJCDJ.GridM.ActiveCell.Row
                tnode = m_Tree2.FindNode(arow + 1)
                Module4.FJCDJ.GridM.InsertRow(Module4.FJCDJ.GridM.ActiveCell.Row, 1)

                tnode.Parent.Nodes.InsertBefore(tnode.Key, "", "")

                Module4.FJCDJ.GridM.Refresh()
                Call Jllevel()
                YNCX = True
                ffcx()

            Case 5
                ' The estimate grid Grid9 uses m_Tree9 and Jllevel9, and it changes neither YNCX
                ' nor ffcx.
                If Me.TabStripButton9.Checked = True Then

                    arow = Me.Grid9.ActiveCell.Row
                    tnode = m_Tree9.FindNode(arow + 1)

                    Me.Grid9.InsertRow(Me.Grid9.ActiveCell.Row, 1)

                    tnode.Parent.Nodes.InsertBefore(tnode.Key, "", "")
                    Call Jllevel9()

                    Me.Grid9.Refresh()
                ElseIf Me.TabStripButton11.Checked = True Then
                    Module4.FJGCL.Grid1.Selection.InsertRows()
                ElseIf Me.TabStripButton12.Checked = True Then
                    Module4.FJGJX.Grid1.Selection.InsertRows()
                ElseIf Me.TabStripButton13.Checked = True Then
                    Module4.FJRG.Grid1.Selection.InsertRows()
                End If



            Case 6 '取费程序
                ' zjtjjd receives 1 here; the add-sibling handler passes the same 1 for page 6.
                tppsz = 1
                zjtjjd(tppsz)
            Case 7 '删减配符
        End Select
    End Sub
    ''添加同级
    Private Sub ToolStripMenuItem38_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem38.Click
        Dim arow As Integer
        Dim zjsnodcout As Integer
        Dim oldparent As Object
        Dim tnode As Node
        Try
            ' A Try block guards this handler, so an error shows its text and still restores YNCX
            ' in the Catch.
            oldparent = 1

            Select Case Me.TabControl3.SelectedIndex
                Case 0
                    Exit Sub '基础信息
                Case 1
                    Module4.FFLK.BG_FL.InsertRow(Module4.FFLK.BG_FL.ActiveCell.Row + 1, 1) '工程费率

                Case 2
                    If Me.TabStripButton1.Checked = True Then
                        '添加同级材料库的行
                        If Module4.FCLK.GRID1.ActiveCell.Row = Module4.FCLK.GRID1.Rows - 1 Then
                            ' When the active row is the last row there is no row after it to
                            ' insert at, so the grid grows by one row at the end instead.
                            Module4.FCLK.GRID1.Rows = Module4.FCLK.GRID1.Rows + 1
                        Else
                            Module4.FCLK.GRID1.InsertRow(Module4.FCLK.GRID1.ActiveCell.Row + 1, 1)
                        End If
                    ElseIf Me.TabStripButton6.Checked = True Then
                        Module4.FFJK.BG_FJJS.InsertRow(Module4.FFJK.BG_FJJS.ActiveCell.Row + 1, 1) '辅件库
                    ElseIf Me.TabStripButton7.Checked = True Then
                        Module4.FSJK.BG_SJJS.InsertRow(Module4.FSJK.BG_SJJS.ActiveCell.Row + 1, 1) '设计库
                    End If
                Case 3

                    arow = Module4.FXMQD.GridM.ActiveCell.Row
                    tnode = m_Root.FindNode(arow + 1)
                    ' The sibling goes below the node's own rows, taken as the next ChildrenCount
                    ' rows: active row 10 with ChildrenCount 3 puts the new row at 14.
                    zjsnodcout = tnode.ChildrenCount
                    If tnode.Level > 1 Then
                        If Not Module4.FXMQD.GridM.Cell(arow, 22).Tag Is Nothing And Val(Module4.FXMQD.GridM.Cell(arow, 22).Tag) = 1 Then Exit Sub

                        YNCX = False
                        ' When the active row or the end of its block is the last grid row,
                        ' AddItem appends instead: with Rows = 15, active row 10 and 4 children,
                        ' 10 + 4 = 14 = Rows - 1, so a row is appended at 15.
                        If arow = Module4.FXMQD.GridM.Rows - 1 Then
                            Module4.FXMQD.GridM.AddItem("", True)

                        ElseIf Module4.FXMQD.GridM.ActiveCell.Row + zjsnodcout = Module4.FXMQD.GridM.Rows - 1 Then
                            Module4.FXMQD.GridM.AddItem("", True)
                        Else
                            Module4.FXMQD.GridM.InsertRow(Module4.FXMQD.GridM.ActiveCell.Row + zjsnodcout + 1, 1)

                        End If

                        '节点
                        tnode.Parent.Nodes.InsertAfter(tnode.Key, "", "")

                        ' The same formula, active row + ChildrenCount + 1, finds the new row in
                        ' both the append and the insert case; in the example above it gives 15,
                        ' the appended row.
                        Module4.FXMQD.GridM.Row(Module4.FXMQD.GridM.ActiveCell.Row + zjsnodcout + 1).Visible = True


                        Module4.FXMQD.GridM.Refresh()
                        Call Jllevel()
                        YNCX = True
                        ffcx()
                    End If
                Case 4
                    YNCX = False
                    arow = Module4.FJCDJ.GridM.ActiveCell.Row
                    tnode = m_Tree2.FindNode(arow + 1)
                    zjsnodcout = tnode.ChildrenCount

                    If arow = Module4.FJCDJ.GridM.Rows - 1 Then
                        Module4.FJCDJ.GridM.AddItem("", True)
                    ElseIf Module4.FJCDJ.GridM.ActiveCell.Row + zjsnodcout = Module4.FJCDJ.GridM.Rows - 1 Then
                        Module4.FJCDJ.GridM.AddItem("", True)
                    Else
                        ' The leading + is a unary plus and leaves the row number unchanged;
                        ' otherwise this matches the list-page logic on FJCDJ.GridM.
                        Module4.FJCDJ.GridM.InsertRow(+Module4.FJCDJ.GridM.ActiveCell.Row + zjsnodcout + 1, 1)
                    End If
                    tnode.Parent.Nodes.InsertAfter(tnode.Key, "", "")
                    Module4.FJCDJ.GridM.Row(Module4.FJCDJ.GridM.ActiveCell.Row + zjsnodcout + 1).Visible = True


                    Module4.FJCDJ.GridM.Refresh()
                    Call Jllevel()
                    YNCX = True
                    ffcx()
                Case 5
                    If Me.TabStripButton9.Checked = True Then
                        '添加同级工程概算的行
                        arow = Me.Grid9.ActiveCell.Row
                        tnode = m_Tree9.FindNode(arow + 1)
                        zjsnodcout = tnode.ChildrenCount

                        ' Grid9 checks only whether the node's block ends at the last row, and in
                        ' that case grows Rows by one instead of inserting.
                        If Me.Grid9.ActiveCell.Row + zjsnodcout = Me.Grid9.Rows - 1 Then
                            Me.Grid9.Rows = Me.Grid9.Rows + 1
                        Else
                            Me.Grid9.InsertRow(Me.Grid9.ActiveCell.Row + zjsnodcout + 1, 1)
                        End If

                        tnode.Parent.Nodes.InsertAfter(tnode.Key, "", "")
                        Me.Grid9.Row(Me.Grid9.ActiveCell.Row + zjsnodcout + 1).Visible = True
                        Call Jllevel9()
                        Me.Grid9.Refresh()
                    ElseIf Me.TabStripButton11.Checked = True Then
                        Module4.FJGCL.Grid1.InsertRow(Module4.FJGCL.Grid1.ActiveCell.Row + 1, 1)
                    ElseIf Me.TabStripButton12.Checked = True Then
                        Module4.FJGJX.Grid1.InsertRow(Module4.FJGJX.Grid1.ActiveCell.Row + 1, 1)
                    ElseIf Me.TabStripButton13.Checked = True Then
                        ' Adding a row shifts the rows below it, so the lock state of every row is
                        ' worked out again from its column 3 tag afterwards.
                        With Module4.FJRG.Grid1
                            If .ActiveCell.Row = .Rows - 1 Then
                                .Rows = .Rows + 1
                            Else
                                .InsertRow(.ActiveCell.Row + 1, 1)
                            End If
                            For i = 1 To .Rows - 1
                                ' A tag of "1" locks the whole row, and any other tag unlocks it,
                                ' including rows that were locked before.
                                If .Cell(i, 3).Tag = "1" Then
                                    .Row(i).Locked = True
                                Else
                                    .Row(i).Locked = False
                                End If
                            Next
                            .Refresh()
                        End With
                    End If

                Case 6 '取费程序

                    zjtjjd(1)

                Case 7 '删减配符
            End Select
        Catch ex As Exception
            ' YNCX is restored before the message so that an error part way through the edit does
            ' not leave it False.
            YNCX = True
            MsgBox(ex.ToString)
        End Try

    End Sub
    ''清单节点上移
    Private Sub ToolStripButton15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton15.Click
        On Error Resume Next

        Dim tt As String
        Select Case Me.TabControl3.SelectedIndex
            Case 0
                '基础信息

            Case 1
                '费率价格
                If Module4.FFLK.BG_FL.ActiveCell.Row > 1 Then
                    Module4.FFLK.BG_FL.Row(Module4.FFLK.BG_FL.ActiveCell.Row).Position = Module4.FFLK.BG_FL.ActiveCell.Row - 1
                End If
                Module4.FFLK.BG_FL.Cell(Module4.FFLK.BG_FL.ActiveCell.Row - 1, 1).SetFocus()
            Case 2
                If Me.TabStripButton1.Checked = True Then
                    '材料库
                    If Module4.FCLK.GRID1.ActiveCell.Row > 1 Then
                        Module4.FCLK.GRID1.Row(Module4.FCLK.GRID1.ActiveCell.Row).Position = Module4.FCLK.GRID1.ActiveCell.Row - 1
                    End If
                    Module4.FCLK.GRID1.Cell(Module4.FCLK.GRID1.ActiveCell.Row - 1, 1).SetFocus()
                ElseIf Me.TabStripButton2.Checked = True Then
                    '其它表
                    If Module4.FJXK.GRID1.ActiveCell.Row > 1 Then
                        Module4.FJXK.GRID1.Row(Module4.FJXK.GRID1.ActiveCell.Row).Position = Module4.FJXK.GRID1.ActiveCell.Row - 1
                    End If
                ElseIf Me.TabStripButton6.Checked = True Then
                    '辅件库
                    If Module4.FFJK.BG_FJJS.ActiveCell.Row > 1 Then
                        Module4.FFJK.BG_FJJS.Row(Module4.FFJK.BG_FJJS.ActiveCell.Row).Position = Module4.FFJK.BG_FJJS.ActiveCell.Row - 1
                    End If
                ElseIf Me.TabStripButton7.Checked = True Then
                    '设计库
                    If Module4.FSJK.BG_SJJS.ActiveCell.Row > 1 Then
                        Module4.FSJK.BG_SJJS.Row(Module4.FSJK.BG_SJJS.ActiveCell.Row).Position = Module4.FSJK.BG_SJJS.ActiveCell.Row - 1
                    End If
                End If
            Case 3
                '清单页
                tt = "XMQD"
                ' Tree-backed pages hand a key string to jdsy instead of moving the row here; each
                ' page uses the same key for jdxy, jdsj and jdjj in the handlers below.
                jdsy(tt)
            Case 4
                '定额页
                tt = "JCDJ"
                jdsy(tt)
            Case 5
                If Me.TabStripButton9.Checked = True Then
                    '工程概算
                    tt = "GSFB"
                    jdsy(tt)

                ElseIf Me.TabStripButton11.Checked = True Then
                    '工程概算_钢筋明细
                    If Module4.FJGCL.Grid1.ActiveCell.Row > 1 Then
                        Module4.FJGCL.Grid1.Row(Module4.FJGCL.Grid1.ActiveCell.Row).Position = Module4.FJGCL.Grid1.ActiveCell.Row - 1
                    End If
                ElseIf Me.TabStripButton12.Checked = True Then
                    '工程概算_规费
                    If Module4.FJGJX.Grid1.ActiveCell.Row > 2 Then
                        Module4.FJGJX.Grid1.Row(Module4.FJGJX.Grid1.ActiveCell.Row).Position = Module4.FJGJX.Grid1.ActiveCell.Row - 1
                    End If
                ElseIf Me.TabStripButton13.Checked = True Then
                    '工程概算_人工费
                    If Module4.FJRG.Grid1.ActiveCell.Row > 1 Then
                        Module4.FJRG.Grid1.Row(Module4.FJRG.Grid1.ActiveCell.Row).Position = Module4.FJRG.Grid1.ActiveCell.Row - 1
                    End If
                End If
            Case 6
                '工程取费表
                tt = "SLCJ"
                jdsy(tt)
            Case 7
                '单价汇总
                tt = "DEKPX"
                jdsy(tt)
        End Select

    End Sub
    ''清单节点下移
    Private Sub ToolStripButton23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton23.Click
        On Error Resume Next
        '替换当前要和下面一行交换的字符串；定义一个临时变量tt
        Dim tt As String
        Select Case Me.TabControl3.SelectedIndex
            Case 0
            Case 1

                ' Moving down is guarded by Rows - 1, so the last row stays last; Position + 1
                ' swaps the row with the one below it.
                If Module4.FFLK.BG_FL.ActiveCell.Row < Module4.FFLK.BG_FL.Rows - 1 Then
                    Module4.FFLK.BG_FL.Row(Module4.FFLK.BG_FL.ActiveCell.Row).Position = Module4.FFLK.BG_FL.ActiveCell.Row + 1
                End If
                Module4.FFLK.BG_FL.Cell(Module4.FFLK.BG_FL.ActiveCell.Row + 1, 1).SetFocus()
            Case 2

                If Me.TabStripButton1.Checked = True Then
                    If Module4.FCLK.GRID1.ActiveCell.Row < Module4.FCLK.GRID1.Rows - 1 Then
                        Module4.FCLK.GRID1.Row(Module4.FCLK.GRID1.ActiveCell.Row).Position = Module4.FCLK.GRID1.ActiveCell.Row + 1
                    End If
                    Module4.FCLK.GRID1.Cell(Module4.FCLK.GRID1.ActiveCell.Row + 1, 1).SetFocus()
                ElseIf Me.TabStripButton6.Checked = True Then
                    If Module4.FFJK.BG_FJJS.ActiveCell.Row < Module4.FFJK.BG_FJJS.Rows - 1 Then
                        Module4.FFJK.BG_FJJS.Row(Module4.FFJK.BG_FJJS.ActiveCell.Row).Position = Module4.FFJK.BG_FJJS.ActiveCell.Row + 1
                    End If
                ElseIf Me.TabStripButton7.Checked = True Then
                    If Module4.FSJK.BG_SJJS.ActiveCell.Row < Module4.FSJK.BG_SJJS.Rows - 1 Then
                        Module4.FSJK.BG_SJJS.Row(Module4.FSJK.BG_SJJS.ActiveCell.Row).Position = Module4.FSJK.BG_SJJS.ActiveCell.Row + 1
                    End If
                End If
            Case 3
                tt = "XMQD"
                jdxy(tt)
            Case 4
                '定额页
                tt = "JCDJ"
                jdxy(tt)

            Case 5
                If Me.TabStripButton9.Checked = True Then
                    '工程概算
                    tt = "GSFB"
                    jdxy(tt)
                ElseIf Me.TabStripButton11.Checked = True Then
                    '工程概算_钢筋明细
                    If Module4.FJGCL.Grid1.ActiveCell.Row > 0 Then
                        Module4.FJGCL.Grid1.Row(Module4.FJGCL.Grid1.ActiveCell.Row).Position = Module4.FJGCL.Grid1.ActiveCell.Row + 1
                    End If
                ElseIf Me.TabStripButton12.Checked = True Then
                    '工程概算_规费
                    If Module4.FJGJX.Grid1.ActiveCell.Row > 2 Then
                        Module4.FJGJX.Grid1.Row(Module4.FJGJX.Grid1.ActiveCell.Row).Position = Module4.FJGJX.Grid1.ActiveCell.Row + 1
                    End If
                ElseIf Me.TabStripButton13.Checked = True Then
                    '工程概算_人工费
                    If Module4.FJRG.Grid1.ActiveCell.Row > 0 Then
                        Module4.FJRG.Grid1.Row(Module4.FJRG.Grid1.ActiveCell.Row).Position = Module4.FJRG.Grid1.ActiveCell.Row + 1
                    End If
                End If
            Case 6
                '工程取费表
                tt = "SLCJ"
                jdxy(tt)
            Case 7
                '单价汇总
                tt = "DEKPX"
                jdxy(tt)
            Case Else

        End Select
    End Sub
    ''首节点
    Private Sub ToolStripButton24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton24.Click
        On Error Resume Next
        Dim tt As String
        ' Only pages 3, 4 and 6 reach jdsj; page 2 and page 7 have empty cases, and the other
        ' pages exit.
        Select Case Me.TabControl3.SelectedIndex
            Case 0
                Exit Sub
            Case 1
                Exit Sub
            Case 2
            Case 7
            Case 3
                '清单页
                tt = "XMQD"
                jdsj(tt)
            Case 4
                '定额页
                tt = "JCDJ"
                jdsj(tt)
            Case 5
                Exit Sub

            Case 6
                tt = "SLCJ"
                jdsj(tt)
        End Select
    End Sub
    ''末节点
    Private Sub ToolStripButton26_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton26.Click
        On Error Resume Next
        Dim tt As String
        ' The last-node command reaches jdjj only on pages 3, 4 and 6; page 7 has no case, so
        ' nothing runs for it.
        Select Case Me.TabControl3.SelectedIndex
            Case 0
                Exit Sub
            Case 1
                Exit Sub
            Case 2
            Case 3
                '清单页
                tt = "XMQD"
                jdjj(tt)
            Case 4

                '定额页
                tt = "JCDJ"
                jdjj(tt)
            Case 5
                Exit Sub
            Case 6
                tt = "SLCJ"
                jdjj(tt)
        End Select
    End Sub

    Private Sub 工程属性ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 工程属性ToolStripMenuItem.Click
        ' Page 0 of TabControl3 is the one the row handlers above leave untouched.
        Me.TabControl3.SelectTab(0)
    End Sub
    ''设计费率．．
    Private Sub 工程费率ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 工程费率ToolStripMenuItem.Click
        Me.TabControl3.SelectTab(1)
    End Sub

    ''' <summary>
    ''' Handles both the button and two menu items that pick a quota; only pages 3 and 4 act, and
    ''' any other page shows a message.
    ''' </summary>
    Private Sub ToolStripButton22_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 套取定额单个ToolStripMenuItem.Click, ToolStripButton22.ButtonClick, 套单个定额ToolStripMenuItem.Click
        On Error Resume Next
        Dim pnode As Node
        If Me.TabControl3.SelectedIndex = 3 Then
            ' TQDEMS is set to 1 before any branch, so it stays 1 even when no dialog is opened.
            TQDEMS = 1
            With Module4.FXMQD.GridM
                '判断后执行操作
                pnode = m_Root.FindNode(.ActiveCell.Row + 1)
                ' VB's And binds tighter than Or, so this is (children present and DEMC on the
                ' next row's column 23) or (text in column 3 or 5, text in column 6, empty column
                ' 23 and no children).
                If (pnode.ChildrenCount > 0 And DEMC(.Cell(.ActiveCell.Row + 1, 23).Text)) Or (.Cell(.ActiveCell.Row, 3).Text & .Cell(.ActiveCell.Row, 5).Text <> "") And .Cell(.ActiveCell.Row, 6).Text <> "" And .Cell(.ActiveCell.Row, 23).Text = "" And pnode.ChildrenCount = 0 Then
                    '活动行切换到属性行。 
                    Call cljd(1, 0)
                    .Cell(pnode.FindLastVisibleChildNode.AbsIndex - 1, 6).SetFocus()
                    TQDErow = pnode.FindLastVisibleChildNode.AbsIndex - 1
                    F_TQDE.ShowDialog()
                ' A row whose column 23 says it references a unit price gets a refusal message,
                ' and no dialog opens.
                ElseIf .Cell(.ActiveCell.Row, 23).Text = "引用单价" Then
                    MsgBox("当前行引用了单价，不能套定额。请取消引用后再套取。")
                ElseIf (.Cell(.ActiveCell.Row, 3).Text & .Cell(.ActiveCell.Row, 5).Text <> "") And .Cell(.ActiveCell.Row, 6).Text <> "" And .Cell(.ActiveCell.Row, 23).Text = "" And pnode.ChildrenCount = 0 Or DEMC(.Cell(.ActiveCell.Row, 23).Text) Then
                    '把当前行的数据导出到窗体“选择定额”窗体，对比后继续进行下一步操作
                    If DEMC(.Cell(.ActiveCell.Row, 23).Text) Then
                        ' Columns 1 to Cols - 1 of the active row are copied into ROWCELL before
                        ' F_TQDE.chakan and jsdj run, so those calls see this row's values.
                        For i = 1 To (.Cols - 1)
                            ROWCELL(i) = .Cell(.ActiveCell.Row, i).Text
                        Next
                        F_TQDE.chakan()
                        F_TQDE.jsdj()
                        F_TQDE.ShowDialog() '进行下一步操作
                    ElseIf .Cell(.ActiveCell.Row, 23).Text = "" Then
                        F_TQDE.ShowDialog()
                    End If
                End If
            End With
        ElseIf Me.TabControl3.SelectedIndex = 4 Then
            TQDEMS = 1
            With Module4.FJCDJ.GridM
                '判断后执行操作
                pnode = m_Tree2.FindNode(.ActiveCell.Row + 1)
                ' The quota page uses the same test as the list page but calls cljd(1, 2) and
                ' focuses column 4 instead of column 6.
                If (pnode.ChildrenCount > 0 And DEMC(.Cell(.ActiveCell.Row + 1, 23).Text)) Or (.Cell(.ActiveCell.Row, 3).Text & .Cell(.ActiveCell.Row, 5).Text <> "") And .Cell(.ActiveCell.Row, 6).Text <> "" And .Cell(.ActiveCell.Row, 23).Text = "" And pnode.ChildrenCount = 0 Then
                    '活动行切换到属性行。 
                    Call cljd(1, 2)
                    .Cell(pnode.FindLastVisibleChildNode.AbsIndex - 1, 4).SetFocus()
                    TQDErow = pnode.FindLastVisibleChildNode.AbsIndex - 1
                    F_TQDE.ShowDialog()
                ElseIf DEMC(.Cell(.ActiveCell.Row, 23).Text) Then
                    '把当前行的数据导出到窗体“选择定额”窗体，对比后继续进行下一步操作
                    For i = 1 To (.Cols - 1)
                        ROWCELL(i) = .Cell(.ActiveCell.Row, i).Text
                    Next
                    F_TQDE.chakan()
                    F_TQDE.jsdj()
                    F_TQDE.ShowDialog() '进行下一步操作
                ElseIf .Cell(.ActiveCell.Row, 23).Text = "" Then
                    F_TQDE.ShowDialog()
                End If
            End With

        Else : MsgBox("请将[组价表]页面设置为当前活动页面，再执行套取定额。")
            Exit Sub
        End If

    End Sub

    Private Sub 引用单价ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 引用单价ToolStripMenuItem1.Click
        Dim pnode As Node
        ' The active list row is turned into its node with the same +1 offset before
        ' con_memuyy(pnode, 2) decides whether a unit price may be referenced.
        pnode = m_Root.FindNode(Module4.FXMQD.GridM.ActiveCell.Row + 1)
        If con_memuyy(pnode, 2) Then
            ' Only leaf nodes may reference a unit price; the column 6 text of the row is passed
            ' on to the reference window.
            If pnode.ChildrenCount > 0 Then
                MsgBox("当前清单包含子节点，不允许引用单价")
            Else
                loadyydj(Module4.FXMQD.GridM.Cell(Module4.FXMQD.GridM.ActiveCell.Row, 6).Text)
            End If
        Else : MsgBox("当前节点，不允许引用单价")
            Exit Sub
        End If
    End Sub

    Private Sub ToolStripMenuItem50_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem50.Click
        My.Forms.PLYYDJ.ShowDialog()
    End Sub
    ''' <summary>
    ''' tt is taken ByRef but only read; it fills YYDJCT.TextBox1.
    ''' </summary>
    Sub loadyydj(ByRef tt As String)
        On Error Resume Next
        My.Forms.YYDJCT.TextBox1.Text = tt
        ''按指定大小打开窗体  
        My.Forms.YYDJCT.Left = My.Computer.Screen.Bounds.Width - 450
        My.Forms.YYDJCT.Top = 0
        My.Forms.YYDJCT.Height = Me.Height - 15
        My.Forms.YYDJCT.Show()
    End Sub

    Private Sub 选择基数ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 选择基数ToolStripMenuItem.Click
        Dim pnode As Node
        Dim zjsnodcout As Short, parentnode As Short
        ' con_memuyy(pnode, 1) decides whether a base may be chosen for this node; refused nodes
        ' get a message and nothing opens.
        pnode = m_Root.FindNode(Module4.FXMQD.GridM.ActiveCell.Row + 1)
        If con_memuyy(pnode, 1) Then
            ' When Module1.DFA is "YES", the search range shrinks to the level-2 block that holds
            ' the node; otherwise it covers grid rows 1 to Rows - 1.
            If Module1.DFA = "YES" Then

                ' The loop walks up through the parents until it reaches level 2: a level-4 node
                ' takes two steps, and if that ancestor has AbsIndex 13, parentnode becomes row
                ' 12.
                For i = pnode.Level To 2 Step -1
                    pnode = pnode.Parent
                    If pnode.Level = 2 Then
                        parentnode = pnode.AbsIndex - 1
                        Exit For
                    End If
                Next
                ' FindNode(parentnode + 1) finds the same level-2 node again, so the range runs
                ' from its row to that row plus its ChildrenCount.
                zjsnodcout = m_Root.FindNode(parentnode + 1).ChildrenCount
                loadxzjs(parentnode, parentnode + zjsnodcout)
            Else
                loadxzjs(1, Module4.FXMQD.GridM.Rows - 1)
            End If
        Else : MsgBox("当前节点，不允许引用基数")
            Exit Sub
        End If
    End Sub

    Sub loadxzjs(ByVal ksrow As Short, ByVal endrow As Short)
        '选择基数
        On Error Resume Next
        ' Each call creates a new XYJSCT window, so opening it twice gives two windows; the row
        ' range and QDLX = 1 are set before Show.
        Dim xycs As New XYJSCT()
        xycs.ksrow = ksrow
        xycs.endrow = endrow
        xycs.QDLX = 1
        xycs.Show()
        ' The position is set after Show, 460 pixels from the right edge, the same way the other
        ' side windows are docked.
        xycs.Left = My.Computer.Screen.Bounds.Width - 460
        xycs.Top = 0
        xycs.Height = Me.Height - 15
    End Sub

    Private Sub 导入已存在工程定额ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 导入已存在工程定额ToolStripMenuItem.Click, 从已经存在的工程中导入定额ToolStripMenuItem.Click
        On Error Resume Next
        ' ver is a Short, so the version text read from the file is converted to a number before
        ' it is compared.
        Dim mmxg As String = "", ver As Short
        Dim ddlg As New DRDE()
        Dim filesh As New OpenFileDialog()
        Dim yuanKEY As String
        filesh.Title = "选择打开的工程"
        filesh.InitialDirectory = Application.StartupPath & "\"
        filesh.Filter = "garvidor(*.qzp)|*.qzp|all files(*.*)|*.*"
        filesh.FilterIndex = 1
        filesh.ShowReadOnly = True '"提供只读选项"　选择显示为选中状态时的对话框返回 FALSE 
        filesh.DefaultExt = "qzp"
        If filesh.ShowDialog = Windows.Forms.DialogResult.OK Then
            Err.Clear()
            ' Err is cleared just before Load, so an error from Load alone ends the import before
            ' any key is changed.
            xmldoc.Load(filesh.FileName)
            If Err.Number <> 0 Then Exit Sub
            mmxg = xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("密码").InnerText() '得到打开工程的密码．

            ' yuanKEY holds the current SoKEY, and every later exit path puts it back, so the
            ' import never leaves a changed key behind.
            yuanKEY = SoKEY

            ' If the file has a password, YZMM is derived with Lglp and Dialogmm asks for it;
            ' otherwise SoKEY is set to key2 for reading the file.
            If mmxg <> "" Then
                YZMM = Lglp(mmxg, mGetString_mStrsmmmm())

                My.Forms.Dialogmm.ShowDialog()

            Else
                SoKEY = key2
            End If

            ' mmzqyf is read once the password step is done; when it is False the key is restored
            ' and the import stops.
            If mmzqyf = False Then
                SoKEY = yuanKEY
                Exit Sub

            End If
            '定义tp版本号 
            ver = xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("软件版本").InnerText()
            ' Files saved with a version above 241 are refused after SoKEY is restored.
            If ver > 241 Then
                SoKEY = yuanKEY
                MsgBox("当前打开的工程文件版本太高，请升级擎洲水利造价软件后再打开。")
                Exit Sub

            End If
            ' Select Case takes the first matching case: version 230 runs A231TO232 and then
            ' A234to235, version 232 runs only A234to235, version 234 runs only A236to237, and
            ' versions 237 to 241 need no upgrade.
            Select Case ver
                Case Is <= 231
                    ' XMLupdate.lj is set to the chosen file before each upgrade call, so the
                    ' upgrade routines know which file to work on.
                    XMLupdate.lj = filesh.FileName
                    XMLupdate.A231TO232()

                    XMLupdate.A234to235() '工程概算增加一个隐藏行列。
                Case 232
                    XMLupdate.lj = filesh.FileName
                    XMLupdate.A234to235() '工程概算增加一个隐藏行列。
                Case Is <= 236
                    XMLupdate.lj = filesh.FileName
                    XMLupdate.A236to237()
            End Select

            '显示对话窗体
            ddlg.Show()
            ddlg.Left = My.Computer.Screen.Bounds.Width - 500
            ddlg.Top = 0
            ddlg.Height = Me.Height - 15
            ddlg.drwbdj(filesh.FileName)
            SoKEY = yuanKEY
        End If
    End Sub

    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        On Error Resume Next
        ' YNCX stays False while the modal loadexcel dialog is open and goes back to True when the
        ' dialog closes; with On Error Resume Next the reset still runs if the dialog raises an
        ' error.
        YNCX = False
        My.Forms.loadexcel.ShowDialog()
        YNCX = True
    End Sub


End Class
