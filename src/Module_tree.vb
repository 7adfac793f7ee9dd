''' <summary>
''' Keeps Node trees in step with the hierarchical rows of FlexCell grids: m_Root with FXMQD.GridM,
''' m_Tree2 with FJCDJ.GridM, m_Tree6 with FSL.Grid1, m_Tree9 with FrmMAIN.Grid9, m_Tree11 with
''' KZJSH.Grid1 and m_Tree60 with LOADSLCJ.Grid1. Grid row r pairs with the node whose AbsIndex is r
''' + 1, with KZJSH rows shifted by m11_row. Each edit changes the tree first, then inserts, moves
''' or deletes grid rows at positions derived from ChildrenCount, so tree and grid must already list
''' the same order. Jllevel stores node levels in a grid column, and the *TREE routines rebuild
''' trees from those levels. Most edits clear YNCX, restore it before ffcx, and end with
''' CLstsx.Sxym.
''' </summary>
Module Module_tree
    ''' <summary>
    ''' Key of the active row, read before a move (column 2 Tag, or column 10 text for FSL) and
    ''' searched for afterwards so focus returns to the moved row. It is a Short, so the key must
    ''' convert to a whole number in Short range.
    ''' </summary>
    Private gbcell As Short
    ''' <summary>
    ''' Shared scratch node for Jllevel and les; the edit routines below declare a local with the
    ''' same name, which hides this one inside them.
    ''' </summary>
    Private objNode As Node
    ''' <summary>
    ''' Column selected in FXMQD.GridM and FJCDJ.GridM after a demotion hides rows; the FSL branch
    ''' uses m6_Col instead.
    ''' </summary>
    Public m_Col As Integer = 6 '项目清单中，建筑安装工程费 列号
    Public m8_Tree As New Node '措施费树
    Public m_Tree9 As New Node '其他费用树
    Public m_Tree10 As New Node '计日工
    Public m_Tree11 As New Node '暂列金额                 
    Public m12_Tree As New Node '报价汇总
    Public m8_Col As Integer = 1
    Public m9_Col As Integer = 1
    Public m10_Col As Integer = 2
    Public m11_Col As Integer = 3
    Public m12_Col As Integer = 4
    Public plyy_tree1 As New Node '批量引用综合
    Public plyy_tree2 As New Node '批量引用人材机
    Public YYXM_tree As New Node '项目引用
    Public m_Root As New Node ''项目清单树
    Public m_Tree2 As New Node '基础单价
    Public m2_Col As Integer = 6
    Public m_Tree6 As New Node '商流成本
    Public m6_Col As Integer = 1
    Public m_Tree60 As New Node '导入的商流成本
    Public m60_Col As Integer = 1
    ''' <summary>
    ''' First KZJSH.Grid1 row of the m_Tree11 tree. Lookups use FindNode(row - m11_row + 2), so with
    ''' the value 3, row 3 maps to AbsIndex 2 and row 4 to AbsIndex 3. The insert code in zjtjjd
    ''' adds a fixed 2 to AbsIndex - 1, which reaches the same grid row only while this stays 3.
    ''' </summary>
    Public m11_row As Integer = 3 '暂列金额中开始行
    ''' <summary>
    ''' Deepest Level found by Jllevel in FXMQD.GridM, FJCDJ.GridM and FSL.Grid1 respectively.
    ''' </summary>
    Public TREELevel As Short = 0
    Public TREELevel2 As Short = 0
    Public TREELevel3 As Short = 0
    ''' <summary>
    ''' Refreshes the level column of three grids from their trees and records each grid's deepest
    ''' level. For every data row it looks up the paired node, copies its Level into column 5 Tag
    ''' (column 11 text for FSL) and keeps the running maximum; levels 1, 2, 3, 3, 2 give 3. The
    ''' *TREE routines rebuild trees from these stored levels, so this must run after a tree edit
    ''' for a later rebuild to match it.
    ''' </summary>
    Public Sub Jllevel() '计算最大行层级
        ' A row with no node makes the Level comparison raise; Resume Next goes on to the next
        ' statement, so the scan continues over the remaining rows.
        On Error Resume Next
        Dim grlevel As Double = 0
        Dim gdlevel As Double = 0
        Dim gdlevel3 As Double = 0
        YNCX = False
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                objNode = m_Root.FindNode(i + 1)
                If objNode IsNot Nothing Then .Cell(i, 5).Tag = objNode.Level
                If Val(objNode.Level) > grlevel Then grlevel = Val(objNode.Level)
            Next i
            TREELevel = CShort(grlevel)
        End With
        With FJCDJ.GridM
            For i = 1 To .Rows - 1
                objNode = m_Tree2.FindNode(i + 1)
                If objNode IsNot Nothing Then .Cell(i, 5).Tag = objNode.Level
                If Val(objNode.Level) > gdlevel Then gdlevel = Val(objNode.Level)
            Next i
            TREELevel2 = CShort(gdlevel)
        End With
        With FSL.Grid1
            For i = 1 To .Rows - 1
                objNode = m_Tree6.FindNode(i + 1)
                If objNode IsNot Nothing Then .Cell(i, 11).Text = objNode.Level
                If Val(objNode.Level) > gdlevel3 Then gdlevel3 = Val(objNode.Level)
            Next i
            TREELevel3 = CShort(gdlevel3)
        End With
        ' JBM and the YNCX reset run only after all three grids have had their levels refreshed.
        JBM()
        YNCX = True
    End Sub

    ''' <summary>
    ''' Same pass as Jllevel for FrmMAIN.Grid9 and m_Tree9, writing Level as text into column 9; no
    ''' maximum is kept.
    ''' </summary>
    Public Sub Jllevel9() '其它费用    
        On Error Resume Next
        Dim grlevel As Double = 0
        Dim objNode As Node
        With FrmMAIN.Grid9
            For i = 1 To .Rows - 1
                objNode = m_Tree9.FindNode(i + 1)
                If Not objNode Is Nothing Then .Cell(i, 9).Text = objNode.Level
            Next i
        End With
    End Sub
    
    ''' <summary>
    ''' Returns the deepest Level among the node at row ksrow and the ChildrenCount rows after it.
    ''' For example, ksrow 5 with 3 children scans rows 5 to 8 through AbsIndex 6 to 9. When the
    ''' node has no children the function ends without assigning, so it returns Nothing. It
    ''' overwrites the shared objNode.
    ''' </summary>
    Public Function les(ByRef ksrow As Short) As Object
        Dim MX As Short = 0
        objNode = m_Root.FindNode(ksrow + 1)
        If objNode.ChildrenCount > 0 Then
            For i = ksrow To ksrow + objNode.ChildrenCount
                objNode = m_Root.FindNode(i + 1)
                If objNode.Level > MX Then MX = objNode.Level
            Next
            les = MX
        End If
    End Function
    ''' <summary>
    ''' Adds hs new siblings of the active row's node, choosing the grid from
    ''' FrmMAIN.TabControl3.SelectedIndex. Each new node is appended as the parent's last child, so
    ''' its row goes at the parent's row plus the parent's ChildrenCount, after the whole parent
    ''' subtree. AddItem is used when that row is past the end, and InsertRow otherwise. Top-level
    ''' rows are refused in tabs 3 and 5; in tabs 4 and 6 they add a new top-level node and row at
    ''' the grid end instead.
    ''' </summary>
    Public Sub zjtjjd(ByRef hs As Short) '在正上方添加节点，
        On Error Resume Next
        YNCX = False
        Dim erow As Integer, objnode As Node
        Select Case FrmMAIN.TabControl3.SelectedIndex '增加节点
            Case 3
                With FXMQD.GridM
                    erow = .ActiveCell.Row
                    objNode = m_Root.FindNode(erow + 1)
                    If objNode Is Nothing Then Exit Sub
                    If objNode.Level = 1 Then Exit Sub
                    If .ActiveCell.Row > 0 Then
                        objNode = objNode.Parent
                        erow = objNode.AbsIndex - 1
                        For i = 1 To hs
                            objNode.Nodes.Add
                            ' Example: a parent at row 4 whose subtree covers rows 5 and 6 has
                            ' ChildrenCount 3 after Nodes.Add, so the new row belongs at 7. If the
                            ' grid has 7 rows (0 to 6), 7 equals Rows and the row is appended,
                            ' hidden when the parent is collapsed. Otherwise row 7 is inserted and
                            ' the rows below shift down.
                            If erow + objNode.ChildrenCount = .Rows Then
                                .AddItem("", True)
                                .Row(.Rows - 1).Locked = False
                                If objNode.Expanded = False Then .Row(.Rows - 1).Visible = False
                            Else
                                ' The inserted row is made visible whether or not the parent is
                                ' expanded.
                                .InsertRow(erow + objNode.ChildrenCount, 1)
                                .Row(erow + objNode.ChildrenCount).Visible = True
                            End If
                        Next i
                        Jllevel()
                        YNCX = True
                        ffcx()
                    End If
                    .AutoRedraw = True
                    .Refresh()
                End With
            Case 4 '在正上方添加同级节点        
                With FJCDJ.GridM
                    erow = .ActiveCell.Row
                    objNode = m_Tree2.FindNode(erow + 1)
                    If objNode Is Nothing Then Exit Sub
                    If .ActiveCell.Row > 0 Then
                        YNCX = False
                        For i = 1 To hs
                            ' A top-level node has no parent to add under, so a new node goes
                            ' directly into m_Tree2 and a row is appended at the grid end, once
                            ' per pass of the hs loop.
                            If objNode.Level = 1 Then
                                .AddItem("", True)
                                With m_Tree2
                                    .Nodes.Add
                                End With
                                .Refresh()
                            Else
                                Dim pNode As Node = objNode.Parent
                                erow = pNode.AbsIndex - 1
                                pNode.Nodes.Add
                                ' Same row rule as tab 3: appended past the end, otherwise
                                ' inserted after the parent's subtree.
                                If erow + pNode.ChildrenCount = .Rows Then
                                    .AddItem("", True)
                                    If pNode.Expanded = False Then .Row(.Rows - 1).Visible = False
                                Else
                                    .InsertRow(erow + pNode.ChildrenCount, 1)
                                End If
                                .Refresh()
                            End If
                        Next i
                        Jllevel()
                        YNCX = True
                        ffcx()
                    End If
                End With
            Case 5
                With FrmMAIN.Grid9
                    erow = .ActiveCell.Row
                    objNode = m_Tree9.FindNode(erow + 1)
                    If objNode Is Nothing Then Exit Sub
                    If objNode.Level < 2 Then Exit Sub
                    objNode = objNode.Parent
                    erow = objNode.AbsIndex - 1
                    For i = 1 To hs
                        objNode.Nodes.Add
                        If erow + objNode.ChildrenCount = .Rows Then
                            .AddItem("", True)
                            If objNode.Expanded = False Then .Row(.Rows - 1).Visible = False
                            Jllevel9()
                        Else
                            .InsertRow(erow + objNode.ChildrenCount, 1)
                            Jllevel9()
                        End If
                    Next i
                    .Refresh()
                End With
            Case 6 '在正上方添加同级节点
                ' Tab 6 serves two grids; the checked toolbar button chooses between FSL.Grid1
                ' with m_Tree6 and KZJSH.Grid1 with m_Tree11.
                If FrmMAIN.TabStripButton10.Checked = True Then
                    With FSL.Grid1
                        erow = .ActiveCell.Row
                        objNode = m_Tree6.FindNode(erow + 1)
                        If objNode Is Nothing Then Exit Sub
                        ' Unlike tab 4, a top-level row here adds exactly one top-level node and
                        ' row, whatever hs is.
                        If objNode.Level = 1 Then
                            .AddItem("", True)
                            With m_Tree6
                                .Nodes.Add
                            End With
                            .Refresh()
                        ElseIf objNode.Level > 1 Then
                            objNode = objNode.Parent
                            erow = objNode.AbsIndex - 1
                            For i = 1 To hs
                                objNode.Nodes.Add
                                If erow + objNode.ChildrenCount = .Rows Then
                                    .AddItem("", True)
                                    If objNode.Expanded = False Then .Row(.Rows - 1).Visible = False
                                Else
                                    .InsertRow(erow + objNode.ChildrenCount, 1)
                                End If
                            Next i
                            .Refresh()
                        End If
                        Jllevel()
                    End With
                ElseIf FrmMAIN.TabStripButton16.Checked = True Then
                    If KZJSH.Grid1.Rows > 4 Then
                        With KZJSH.Grid1
                            erow = .ActiveCell.Row
                            objNode = m_Tree11.FindNode(erow - m11_row + 2)
                            If objNode Is Nothing Then Exit Sub
                            If objNode.Level = 1 Then
                                .AddItem("", True)
                                With m_Tree11
                                    .Nodes.Add
                                End With
                                .Refresh()
                            ElseIf objNode.Level > 1 Then
                                objNode = objNode.Parent
                                erow = objNode.AbsIndex - 1
                                For i = 1 To hs
                                    objNode.Nodes.Add
                                    ' The + 2 converts AbsIndex - 1 into a KZJSH.Grid1 row under
                                    ' the m11_row offset. For example, a parent with AbsIndex 4
                                    ' sits at row 5, and its third child lands at row 3 + 3 + 2 =
                                    ' 8.
                                    If erow + objNode.ChildrenCount + 2 = .Rows Then
                                        .AddItem("", True)
                                        If objNode.Expanded = False Then .Row(.Rows - 1).Visible = False
                                    Else
                                        .InsertRow(erow + objNode.ChildrenCount + 2, 1)
                                    End If
                                Next i
                                .Refresh()
                            End If
                            Jllevel()
                        End With
                    End If
                End If
        End Select
        ' The Exit Sub paths above skip this call.
        CLstsx.Sxym()
    End Sub
    ''' <summary>
    ''' Adds children under the active row's node; b picks the grid (0 FXMQD, 1 Grid9, 2 FJCDJ, 3
    ''' FSL, 4 KZJSH) and a the count. Each child is appended last, so its row lands after the
    ''' node's existing subtree at erow + ChildrenCount. For b values 2, 3 and 4 only one child is
    ''' added, whatever a is. In FXMQD and FJCDJ, rows whose column 23 is recognised by DEMC or
    ''' reads 引用单价 are refused with a message.
    ''' </summary>
    Public Sub cljd(ByVal a As Integer, b As Short) '在正下方添加节点
        On Error Resume Next
        YNCX = False '不查询
        Dim erow As Integer
        Dim objNode As Node
        If b = 0 Then
            With FXMQD.GridM
                erow = .ActiveCell.Row
                If DEMC(.Cell(erow, 23).Text) = True Then    '当前行为定额行
                    MsgBox("当前行为定额行，不能插入子级行！", MsgBoxStyle.Exclamation)
                    Exit Sub
                End If
                If .Cell(erow, 23).Text = "引用单价" Then
                    MsgBox("当前行引用了单价，不能插入子级行！或者取消引用后再插入子节点。", MsgBoxStyle.Exclamation)
                    Exit Sub
                End If
                If .ActiveCell.Row > 0 Then
                    objNode = m_Root.FindNode(erow + 1)
                    If objNode Is Nothing Then Exit Sub
                    ' If the node's first child row carries 1 in column 22 Tag, the mark that also
                    ' makes scjd refuse deletion, nothing is inserted.
                    If objNode.Nodes.Count() > 0 And Not objNode.Nodes.Item(1) Is Nothing Then
                        If Not .Cell(objNode.Nodes.Item(1).AbsIndex - 1, 22).Tag Is Nothing And Val(.Cell(objNode.Nodes.Item(1).AbsIndex - 1, 22).Tag) = 1 Then
                            '不允许在第一子节点上方插入子级节点
                            Exit Sub
                        End If
                    End If
                    ' Redraw stays off for the whole loop and is restored only after the levels
                    ' and ffcx are refreshed, so adding a children repaints once.
                    .AutoRedraw = False
                    For i = 1 To a '插入a个子节点
                        objNode.Nodes.Add
                        If erow + objNode.ChildrenCount = .Rows Then
                            .AddItem("", True)
                            If objNode.Expanded = False Then .Row(.Rows - 1).Visible = False
                            ' Each new row is locked through ModuleZTcontrol.LockRowCell, at the
                            ' appended index or at the inserted one.
                            ModuleZTcontrol.LockRowCell(.Rows - 1)
                        Else
                            .InsertRow(erow + objNode.ChildrenCount, 1)
                            .Row(erow + objNode.ChildrenCount).Visible = True
                            ModuleZTcontrol.LockRowCell(erow + objNode.ChildrenCount)
                        End If
                    Next i
                    Jllevel()
                    YNCX = True '查询
                    ffcx()
                    .AutoRedraw = True
                    .Refresh()
                End If
            End With
        ElseIf b = 1 Then
            With FrmMAIN.Grid9
                erow = .ActiveCell.Row
                If .ActiveCell.Row > 0 Then
                    objNode = m_Tree9.FindNode(erow + 1)
                    If objNode Is Nothing Then Exit Sub
                    .AutoRedraw = False
                    For i = 1 To a
                        objNode.Nodes.Add
                        If erow + objNode.ChildrenCount = .Rows Then
                            .AddItem("", True)
                            If objNode.Expanded = False Then .Row(.Rows - 1).Visible = False
                        Else
                            .InsertRow(erow + objNode.ChildrenCount, 1)
                        End If
                    Next i
                    Jllevel9()
                    .AutoRedraw = True
                    .Refresh()
                End If
            End With
        ElseIf b = 2 Then
            With FJCDJ.GridM
                erow = .ActiveCell.Row
                If DEMC(.Cell(.ActiveCell.Row, 23).Text) = True Then    '当前行为定额行
                    MsgBox("当前行为定额行，不能插入子级行！", MsgBoxStyle.Exclamation)
                    Exit Sub
                End If
                If .Cell(.ActiveCell.Row, 23).Text = "引用单价" Then
                    MsgBox("当前行引用了单价，不能插入子级行！或者取消引用后再插入子节点。", MsgBoxStyle.Exclamation)
                    Exit Sub
                End If
                If .ActiveCell.Row > 0 Then
                    objNode = m_Tree2.FindNode(erow + 1)
                    If objNode Is Nothing Then Exit Sub
                    objNode.Nodes.Add
                    If erow + objNode.ChildrenCount = .Rows Then
                        .AutoRedraw = False
                        .AddItem("", True)
                        If objNode.Expanded = False Then .Row(.Rows - 1).Visible = False
                        .AutoRedraw = True
                        .Refresh()
                    Else
                        .InsertRow(erow + objNode.ChildrenCount, 1)
                        ' The inserted row is shown only when its parent node is itself visible
                        ' and expanded; an appended row is hidden when the parent is collapsed.
                        If objNode.Visible = True And objNode.Expanded = True Then .Row(erow + objNode.ChildrenCount).Visible = True
                    End If
                    Jllevel()
                    YNCX = True
                    ffcx()
                    .Refresh()
                End If
            End With
        ElseIf b = 3 Then
            With FSL.Grid1
                erow = .ActiveCell.Row
                objNode = m_Tree6.FindNode(erow + 1)
                If objNode Is Nothing Then Exit Sub
                objNode.Nodes.Add
                If erow + objNode.ChildrenCount = .Rows Then
                    .AutoRedraw = False
                    .AddItem("", True)
                    If objNode.Expanded = False Then .Row(.Rows - 1).Visible = False
                    .AutoRedraw = True
                    .Refresh()
                Else
                    .InsertRow(erow + objNode.ChildrenCount, 1)
                    If objNode.Visible = True And objNode.Expanded = True Then .Row(erow + objNode.ChildrenCount).Visible = True
                End If
                .Refresh()
            End With
        ElseIf b = 4 Then
            With KZJSH.Grid1
                erow = .ActiveCell.Row
                objNode = m_Tree11.FindNode(erow - m11_row + 2)
                If objNode Is Nothing Then Exit Sub
                objNode.Nodes.Add
                If erow + objNode.ChildrenCount = .Rows Then
                    .AutoRedraw = False
                    .AddItem("", True)
                    If objNode.Expanded = False Then .Row(.Rows - 1).Visible = False
                    .AutoRedraw = True
                    .Refresh()
                Else
                    .InsertRow(erow + objNode.ChildrenCount, 1)
                    If objNode.Visible = True And objNode.Expanded = True Then .Row(erow + objNode.ChildrenCount).Visible = True
                End If
                .Refresh()
            End With
        End If
        CLstsx.Sxym()
    End Sub
    ''' <summary>
    ''' Deletes nodes with their subtrees; a picks the grid as in cljd. Only the FXMQD branch works
    ''' over the whole selection, and the others use the active row. The node is removed from its
    ''' parent's collection by Key, then its own row plus ChildrenCount rows are deleted; row 8 with
    ''' two descendant rows removes rows 8 to 10.
    ''' </summary>
    Public Sub scjd(ByRef a As Short) '删除节点
        On Error Resume Next
        YNCX = False '不查询
        Dim erow As Integer, j As Integer
        Dim objnode As Node
        If a = 0 Then
            With FXMQD.GridM
                .AutoRedraw = False '不刷新
                ' Walks the selection from the bottom up, so deleting a block does not shift rows
                ' still to be visited. The first row marked 1 in column 22 Tag stops the loop with
                ' a message, and blocks below it that were already deleted stay deleted.
                For i = .Selection.LastRow To .Selection.FirstRow Step -1
                    erow = i
                    If erow > 0 Then
                        If Not .Cell(erow, 22).Tag Is Nothing And Val(.Cell(erow, 22).Tag) = 1 Then
                            MsgBox("当前节点为系统节点，不允许删除！", 0)
                            CLstsx.Sxym()
                            Exit Sub
                        End If
                        objNode = m_Root.FindNode(erow + 1)
                        If objNode Is Nothing Then Exit Sub
                        j = objNode.ChildrenCount
                        objNode.Parent.Nodes.Remove(objNode.Key)
                        .Range(erow, 1, erow + j, 1).DeleteByRow() '此处应先删除所有下级节点            
                    End If
                Next i
                .AutoRedraw = True '刷新
                .Refresh()
                YNCX = True '查询
                ffcx()
            End With
        ElseIf a = 1 Then
            With FrmMAIN.Grid9
                erow = .ActiveCell.Row
                objNode = m_Tree9.FindNode(erow + 1)
                If objNode Is Nothing Then Exit Sub
                j = objNode.ChildrenCount
                objNode.Parent.Nodes.Remove(objNode.Key)
                .Range(erow, 1, erow + j, 1).DeleteByRow() '此处应先删除所有下级节点        
            End With
        ElseIf a = 2 Then
            erow = FJCDJ.GridM.ActiveCell.Row
            If erow > 0 Then
                objNode = m_Tree2.FindNode(erow + 1)
                If objNode Is Nothing Then Exit Sub
                j = objNode.ChildrenCount
                objNode.Parent.Nodes.Remove(objNode.Key)
                With FJCDJ.GridM
                    .Range(erow, 1, erow + j, 1).DeleteByRow() '此处应先删除所有下级节点
                    YNCX = True '查询
                    ffcx()
                End With
            End If
        ElseIf a = 3 Then
            With FSL
                erow = FSL.Grid1.ActiveCell.Row
                objNode = m_Tree6.FindNode(erow + 1)
                If objNode Is Nothing Then Exit Sub
                j = objNode.ChildrenCount
                objNode.Parent.Nodes.Remove(objNode.Key)
                FSL.Grid1.Range(erow, 1, erow + j, 1).DeleteByRow() '此处应先删除所有下级节点    
            End With
        ElseIf a = 4 Then
            With KZJSH
                erow = .Grid1.ActiveCell.Row
                objNode = m_Tree11.FindNode(erow - m11_row + 2)
                If objNode Is Nothing Then Exit Sub
                j = objNode.ChildrenCount
                objNode.Parent.Nodes.Remove(objNode.Key)
                .Grid1.Range(erow, 1, erow + j, 1).DeleteByRow() '此处应先删除所有下级节点    
            End With
        End If
        CLstsx.Sxym()
    End Sub
    ''' <summary>
    ''' Moves the active row's node above its previous sibling, carrying its subtree rows; a names
    ''' the grid. The FXMQD branch refuses rows marked 1 in column 22 Tag, and a node with no
    ''' previous sibling is left alone. DEKPX only moves a plain row of FrmMAIN.Grid3 up one place
    ''' and involves no tree.
    ''' </summary>
    Public Sub jdsy(ByRef a As String) '实物工程量列表树上移
        On Error Resume Next
        YNCX = False '不查询
        Dim i As Integer, oldrow As Integer, nexnum As Integer, num As Integer
        Dim objNode As Node
        Select Case a
            Case "XMQD"
                With FXMQD.GridM
                    oldrow = .ActiveCell.Row
                    gbcell = .Cell(oldrow, 2).Tag
                    objNode = m_Root.FindNode(oldrow + 1)
                    If objNode Is Nothing Then Exit Sub
                    If Not .Cell(oldrow, 22).Tag Is Nothing And Val(.Cell(oldrow, 22).Tag) = 1 Then
                        CLstsx.Sxym()
                        Exit Sub
                    End If
                    If objNode.PrevNode Is Nothing Then Exit Sub
                    num = objNode.PrevNode.ChildrenCount '上一个节点的子节点个数
                    nexnum = objNode.ChildrenCount '节点的子节点个数
                    objNode.MoveUp()
                    .AutoRedraw = False
                    ' Each row of the moved block goes to i - num - 1, where num is the previous
                    ' sibling's descendant count. Example: sibling at row 3 with one child (rows
                    ' 3-4), node at row 5 with two children (rows 5-7). Rows 5, 6 and 7 go to 3, 4
                    ' and 5 in turn, pushing the sibling block down to rows 6-7.
                    For i = oldrow To oldrow + nexnum
                        .Row(i).Position = i - num - 1
                    Next i
                    ' Finds the moved row again by its column 2 Tag key and focuses column 6; the
                    ' first match wins, so keys must be unique for focus to land on the moved row.
                    For i = 1 To .Rows - 1
                        If .Cell(i, 2).Tag = gbcell Then
                            .Cell(i, 6).SetFocus()
                            Exit For
                        End If
                    Next
                    .AutoRedraw = True
                    .Refresh()
                    Jllevel()
                    CLstsx.Sxym()
                    YNCX = True
                    ffcx()
                End With
            Case "JCDJ"
                With FJCDJ.GridM
                    oldrow = .ActiveCell.Row
                    gbcell = .Cell(oldrow, 2).Tag
                    objNode = m_Tree2.FindNode(oldrow + 1)
                    If objNode Is Nothing Then Exit Sub
                    If objNode.PrevNode Is Nothing Then Exit Sub
                    num = objNode.PrevNode.ChildrenCount '上一个节点的子节点个数
                    nexnum = objNode.ChildrenCount '节点的子节点个数
                    objNode.MoveUp()
                    .AutoRedraw = False
                    For i = oldrow To oldrow + nexnum
                        .Row(i).Position = i - num - 1
                    Next i
                    For i = 1 To .Rows - 1
                        If .Cell(i, 2).Tag = gbcell Then
                            .Cell(i, 6).SetFocus()
                            Exit For
                        End If
                    Next
                    .AutoRedraw = True
                    .Refresh()
                    YNCX = True
                    ffcx()
                End With
            Case "SLCJ"
                With FSL.Grid1
                    oldrow = .ActiveCell.Row
                    objNode = m_Tree6.FindNode(oldrow + 1)
                    gbcell = .Cell(oldrow, 10).Text
                    If objNode Is Nothing Then Exit Sub
                    If objNode.PrevNode Is Nothing Then Exit Sub
                    num = objNode.PrevNode.ChildrenCount
                    nexnum = objNode.ChildrenCount
                    objNode.MoveUp()
                    .AutoRedraw = False
                    For i = oldrow To oldrow + nexnum
                        .Row(i).Position = i - num - 1
                    Next i
                    For i = 1 To .Rows - 1
                        If .Cell(i, 10).Text = gbcell Then
                            .Cell(i, 3).SetFocus()
                            Exit For
                        End If
                    Next
                    .AutoRedraw = True
                    .Refresh()
                End With
            Case "GSFB"
                With FrmMAIN.Grid9
                    oldrow = .ActiveCell.Row
                    objNode = m_Tree9.FindNode(oldrow + 1)
                    If objNode Is Nothing Then Exit Sub
                    If objNode.PrevNode Is Nothing Then Exit Sub
                    num = objNode.PrevNode.ChildrenCount '上一个节点的子节点个数
                    nexnum = objNode.ChildrenCount '节点的子节点个数
                    objNode.MoveUp()
                    .AutoRedraw = False
                    For i = oldrow To oldrow + nexnum
                        .Row(i).Position = i - num - 1
                    Next i
                    .AutoRedraw = True
                    .Refresh()
                End With
            ' Refuses the first data row, which has nothing above it to swap with.
            Case "DEKPX" '定额库排序上移
                With FrmMAIN.Grid3
                    If .ActiveCell.Row > 1 Then
                        .Row(.ActiveCell.Row).Position = .ActiveCell.Row - 1
                        .Cell(.ActiveCell.Row - 1, 1).SetFocus()
                    End If
                End With
        End Select
        CLstsx.Sxym()
    End Sub

    ''' <summary>
    ''' Mirror of jdsy: moves the node below its next sibling by moving that sibling's rows up above
    ''' it, so the rows repositioned are the sibling's, not the node's. DEKPX moves the active row
    ''' of FrmMAIN.Grid3 one place down.
    ''' </summary>
    Public Sub jdxy(ByRef a As String) '实物工程量列表树下移
        On Error Resume Next
        YNCX = False '不查询
        Dim i As Integer, oldrow As Integer, nexnum As Integer, num As Integer
        Dim objNode As Node
        Select Case a
            Case "XMQD"
                With FXMQD.GridM
                    oldrow = .ActiveCell.Row
                    If Not .Cell(oldrow, 22).Tag Is Nothing And Val(.Cell(oldrow, 22).Tag) = 1 Then
                        Exit Sub
                    End If
                    gbcell = .Cell(oldrow, 2).Tag
                    objNode = m_Root.FindNode(oldrow + 1)
                    If objNode Is Nothing Then Exit Sub
                    If objNode.NextNode Is Nothing Then Exit Sub
                    num = objNode.ChildrenCount
                    nexnum = objNode.NextNode.ChildrenCount
                    objNode.MoveDown()
                    .AutoRedraw = False
                    ' The next sibling's block starts at oldrow + num + 1, and each of its rows
                    ' goes to i - num - 1. Example: node at row 3 with one child (rows 3-4) and
                    ' next sibling at row 5 with none; row 5 goes to 3 and the node block becomes
                    ' rows 4-5.
                    For i = oldrow + num + 1 To oldrow + num + 1 + nexnum
                        .Row(i).Position = i - num - 1
                    Next i
                    For i = 1 To .Rows - 1
                        If .Cell(i, 2).Tag = gbcell Then
                            .Cell(i, 6).SetFocus()
                            Exit For
                        End If
                    Next
                    .AutoRedraw = True
                    .Refresh()
                    YNCX = True
                    Jllevel()
                    ffcx()
                End With
            Case "JCDJ"
                With FJCDJ.GridM
                    YNCX = False
                    oldrow = .ActiveCell.Row
                    gbcell = .Cell(oldrow, 2).Tag
                    objNode = m_Tree2.FindNode(oldrow + 1)
                    If objNode Is Nothing Then Exit Sub
                    If objNode.NextNode Is Nothing Then Exit Sub
                    num = objNode.ChildrenCount
                    nexnum = objNode.NextNode.ChildrenCount
                    objNode.MoveDown()
                    .AutoRedraw = False
                    For i = oldrow + num + 1 To oldrow + num + 1 + nexnum
                        .Row(i).Position = i - num - 1
                    Next i
                    For i = 1 To .Rows - 1
                        If .Cell(i, 2).Tag = gbcell Then
                            .Cell(i, 6).SetFocus()
                            Exit For
                        End If
                    Next
                    .AutoRedraw = True
                    .Refresh()
                    YNCX = True
                    ffcx()
                End With
            Case "SLCJ"
                With FSL.Grid1
                    oldrow = .ActiveCell.Row
                    gbcell = .Cell(oldrow, 10).Text
                    objNode = m_Tree6.FindNode(oldrow + 1)
                    If objNode Is Nothing Then Exit Sub
                    If objNode.NextNode Is Nothing Then Exit Sub
                    num = objNode.ChildrenCount
                    nexnum = objNode.NextNode.ChildrenCount
                    objNode.MoveDown()
                    .AutoRedraw = False
                    For i = oldrow + num + 1 To oldrow + num + 1 + nexnum
                        .Row(i).Position = i - num - 1
                    Next i
                    For i = 1 To .Rows - 1
                        If .Cell(i, 10).Text = gbcell Then
                            .Cell(i, 3).SetFocus()
                            Exit For
                        End If
                    Next
                    .AutoRedraw = True
                    .Refresh()
                End With
            Case "GSFB"
                With FrmMAIN.Grid9
                    oldrow = .ActiveCell.Row
                    objNode = m_Tree9.FindNode(oldrow + 1)
                    If objNode Is Nothing Then Exit Sub
                    If objNode.NextNode Is Nothing Then Exit Sub
                    num = objNode.ChildrenCount
                    nexnum = objNode.NextNode.ChildrenCount
                    objNode.MoveDown()
                    .AutoRedraw = False
                    For i = oldrow + num + 1 To oldrow + num + 1 + nexnum
                        .Row(i).Position = i - num - 1
                    Next i
                    .AutoRedraw = True
                    .Refresh()
                End With
            Case "DEKPX" '定额库排序下移
                With FrmMAIN.Grid3
                    .Row(.ActiveCell.Row).Position = .ActiveCell.Row + 1
                    .Cell(.ActiveCell.Row + 1, 1).SetFocus()
                End With
        End Select
        CLstsx.Sxym()
    End Sub
    ''' <summary>
    ''' Promotes the active row's node one level with LevelUp. It refuses Level 1 and 2 nodes and,
    ''' in FXMQD, rows or parents marked 1 in column 22 Tag. Before the tree changes, it measures
    ''' where the parent's later children end, then moves the node's rows below them so the grid
    ''' follows the node's new place.
    ''' </summary>
    Public Sub jdsj(ByRef a As String) '实物工程量列表树升级
        On Error Resume Next
        YNCX = False '不查询
        Dim i As Integer, oldrow As Integer, nexnum As Integer, num As Integer
        Dim objNode As Node
        Select Case a
            Case "XMQD"
                With FXMQD.GridM
                    oldrow = .ActiveCell.Row
                    gbcell = .Cell(oldrow, 2).Tag
                    objNode = m_Root.FindNode(oldrow + 1)
                    If objNode Is Nothing Then Exit Sub
                    If objNode.Level <= 2 Then Exit Sub '不能升到顶级
                    If objNode.Parent Is Nothing Then Exit Sub
                    If (Not .Cell(oldrow, 22).Tag Is Nothing And Val(.Cell(oldrow, 22).Tag) = 1) Or (Not .Cell(objNode.Parent.AbsIndex - 1, 22).Tag Is Nothing And Val(.Cell(objNode.Parent.AbsIndex - 1, 22).Tag) = 1) Then
                        Exit Sub
                    End If
                    ' nexnum starts at the last row of the node's own subtree and grows by each
                    ' later sibling's row span, so it ends at the last row of the parent's
                    ' remaining subtree.
                    num = objNode.ChildrenCount '节点的子节点个数
                    nexnum = oldrow + num
                    While Not objNode.NextNode Is Nothing
                        objNode = objNode.NextNode
                        nexnum = nexnum + objNode.ChildrenCount + 1
                    End While
                    ' The loop above walked objNode forward to the last sibling, so the node is
                    ' fetched again before LevelUp.
                    objNode = m_Root.FindNode(oldrow + 1)
                    objNode.LevelUp() '节点上移
                    ' When later siblings exist, row oldrow is moved to nexnum 1 + num times, each
                    ' move taking the block's current first row to the end. Example: node at row 5
                    ' with one child (rows 5-6) and one later sibling at row 7 gives nexnum 6 + 1
                    ' = 7, and two moves turn rows 5, 6, 7 into sibling, node, child. With no
                    ' later siblings, nexnum - num equals oldrow and no rows move.
                    If oldrow <> nexnum - num Then
                        .AutoRedraw = False
                        For i = 1 To 1 + num
                            .Row(oldrow).Position = nexnum
                        Next i
                        .AutoRedraw = True
                    End If
                    For i = 1 To .Rows - 1
                        If .Cell(i, 2).Tag = gbcell Then
                            .Cell(i, 6).SetFocus()
                            Exit For
                        End If
                    Next

                    Jllevel()
                    CLstsx.Sxym()
                    .Refresh()
                    YNCX = True
                    ffcx()
                End With
            Case "JCDJ"
                With FJCDJ.GridM
                    oldrow = .ActiveCell.Row
                    gbcell = .Cell(oldrow, 2).Tag
                    objNode = m_Tree2.FindNode(oldrow + 1)
                    If objNode Is Nothing Then Exit Sub
                    If objNode.Level <= 2 Then Exit Sub '不能升到顶级
                    num = objNode.ChildrenCount '节点的子节点个数
                    nexnum = oldrow + num
                    While Not objNode.NextNode Is Nothing
                        objNode = objNode.NextNode
                        nexnum = nexnum + objNode.ChildrenCount + 1
                    End While
                    objNode = m_Tree2.FindNode(oldrow + 1)
                    objNode.LevelUp() '节点上移
                    If oldrow <> nexnum - num Then
                        .AutoRedraw = False
                        For i = 1 To 1 + num
                            .Row(oldrow).Position = nexnum
                        Next i
                        .AutoRedraw = True
                    End If
                    For i = 1 To .Rows - 1
                        If .Cell(i, 2).Tag = gbcell Then
                            .Cell(i, 6).SetFocus()
                            Exit For
                        End If
                    Next
                    Jllevel()
                    CLstsx.Sxym()
                    .Refresh()
                    YNCX = True
                    ffcx()
                End With
            Case "SLCJ"
                With FSL.Grid1
                    oldrow = .ActiveCell.Row
                    objNode = m_Tree6.FindNode(oldrow + 1)
                    If objNode Is Nothing Then Exit Sub
                    If objNode.Level <= 2 Then Exit Sub '不能升到顶级
                    num = objNode.ChildrenCount
                    nexnum = oldrow + num
                    While Not objNode.NextNode Is Nothing
                        objNode = objNode.NextNode
                        nexnum = nexnum + objNode.ChildrenCount + 1
                    End While
                    objNode = m_Tree6.FindNode(oldrow + 1)
                    objNode.LevelUp() '节点上移
                    If oldrow <> nexnum - num Then
                        .AutoRedraw = False
                        For i = 1 To 1 + num
                            .Row(oldrow).Position = nexnum
                        Next i
                        .AutoRedraw = True
                    End If
                    .Refresh()
                End With
        End Select
        CLstsx.Sxym()
    End Sub
    ''' <summary>
    ''' Demotes nodes with LevelDown. FXMQD and FJCDJ work over the selected rows, with FXMQD
    ''' skipping rows marked 1 in column 22 Tag; FSL uses only the active row. Only visible grid
    ''' rows are demoted. When a demoted node ends up not visible, its rows are hidden in the grid
    ''' to match.
    ''' </summary>
    Public Sub jdjj(ByRef a As String) '实物工程量列表树降级
        On Error Resume Next
        YNCX = False '不查询
        Dim i As Integer, num As Integer
        Dim objNode As Node, rwi As Integer
        Select Case a
            Case "XMQD"
                With FXMQD.GridM
                    gbcell = .Cell(.Selection.FirstRow, 2).Tag
                    For k = .Selection.FirstRow To .Selection.LastRow
                        If Not .Cell(k, 22).Tag Is Nothing And Val(.Cell(k, 22).Tag) = 1 Then
                            Continue For
                        End If
                        If .Row(k).Visible = True Then
                            objNode = m_Root.FindNode(k + 1)
                            If objNode Is Nothing Then Exit Sub
                            objNode.LevelDown()
                        End If
                        '下面是子节点隐藏
                        objNode = m_Root.FindNode(k + 1)
                        ' The node is fetched again from the same row; if it is hidden, its own
                        ' row and the ChildrenCount rows below it are hidden, and the row after
                        ' the block is selected in column m_Col.
                        If objNode.Visible = False Then
                            num = objNode.ChildrenCount
                            .AutoRedraw = False
                            For i = k To k + num
                                .Row(i).Visible = False
                            Next i
                            .AutoRedraw = True
                            ' rwi is assigned only in the FSL branch, so here it is 0 and the test
                            ' reads num + 1 < .Rows.
                            If rwi + num + 1 < .Rows Then .Range(k + num + 1, m_Col, k + num + 1, m_Col).SelectCells
                        End If
                    Next k
                    For i = 1 To .Rows - 1
                        If .Cell(i, 2).Tag = gbcell Then
                            .Cell(i, 6).SetFocus()
                            Exit For
                        End If
                    Next

                    Jllevel()
                    CLstsx.Sxym()
                    .Refresh()
                    YNCX = True '查询
                    ffcx()
                End With
            Case "JCDJ"
                With FJCDJ.GridM
                    gbcell = .Cell(.Selection.FirstRow, 2).Tag
                    For k = .Selection.FirstRow To .Selection.LastRow
                        If .Row(k).Visible = True Then
                            objNode = m_Tree2.FindNode(k + 1)
                            If objNode Is Nothing Then Exit Sub
                            objNode.LevelDown()
                        End If
                        '下面是子节点隐藏
                        objNode = m_Tree2.FindNode(k + 1)
                        If objNode.Visible = False Then
                            num = objNode.ChildrenCount
                            .AutoRedraw = False
                            For i = k To k + num
                                .Row(i).Visible = False
                            Next i
                            .AutoRedraw = True
                            If rwi + num + 1 < .Rows Then .Range(k + num + 1, m_Col, k + num + 1, m_Col).SelectCells
                        End If
                    Next k
                    For i = 1 To .Rows - 1
                        If .Cell(i, 2).Tag = gbcell Then
                            .Cell(i, 6).SetFocus()
                            Exit For
                        End If
                    Next
                    Jllevel()
                    CLstsx.Sxym()
                    .Refresh()
                    YNCX = True
                    ffcx() '查询
                End With
            Case "SLCJ"
                With FSL.Grid1
                    rwi = .ActiveCell.Row
                    objNode = m_Tree6.FindNode(rwi + 1)
                    If objNode Is Nothing Then Exit Sub
                    objNode.LevelDown()
                    objNode = m_Tree6.FindNode(.ActiveCell.Row + 1)
                    If objNode.Visible = False Then
                        num = objNode.ChildrenCount
                        .AutoRedraw = False
                        For i = rwi To rwi + num
                            .Row(i).Visible = False
                        Next i
                        .AutoRedraw = True
                        If rwi + num + 1 < .Rows Then .Range(rwi + num + 1, m6_Col, rwi + num + 1, m6_Col).SelectCells
                    End If
                    .Refresh()
                End With
        End Select
        CLstsx.Sxym()
    End Sub


    ''' <summary>
    ''' Rebuilds m_Root from the levels stored in column 5 Tag. One top node is added first and
    ''' stands for the grid's first row. Level 2 rows become its children, and any deeper row goes
    ''' under the nearest row above it whose level is one less. This relies on parent-before-child
    ''' row order, since each added node takes the next AbsIndex and must pair with the next grid
    ''' row.
    ''' </summary>
    Public Sub XMQDJLS()
        On Error Resume Next
        Dim v11 As Double
        With FXMQD.GridM
            .DrawMode = 1
            m_Root.Nodes.Clear()
            m_Root.Nodes.Add(1)
            For i = 1 To .Rows - 1
                v11 = Val(.Cell(i, 5).Tag)
                If v11 = 2 Then
                    m_Root.Nodes.Item(1).Nodes.Add(1)
                Else
                    ' Example with levels 1, 2, 3, 3, 2 in rows 1-5: row 2 goes under the top
                    ' node, rows 3 and 4 each find row 2 above them, and row 5 goes under the top
                    ' node. Row 1 finds no level 0 row, so nothing is added for it beyond the node
                    ' made before the loop. The search starts at row i itself, which never matches
                    ' because its own level is v, not v - 1.
                    For j = i To 1 Step -1
                        If Val(.Cell(j, 5).Tag) = v11 - 1 Then
                            m_Root.FindNode(j + 1).Nodes.Add
                            Exit For
                        End If
                    Next j
                End If
            Next i
            .Refresh()
        End With
    End Sub
    ''' <summary>
    ''' Same rebuild for m_Tree2 from FJCDJ.GridM column 5 Tag, except that every level 1 row starts
    ''' a new top-level node, so this tree can have several roots.
    ''' </summary>
    Public Sub JCDJTREE()
        On Error Resume Next
        Dim v11 As Double
        With FJCDJ.GridM
            .DrawMode = 1
            m_Tree2.Nodes.Clear()
            For i = 1 To .Rows - 1
                v11 = Val(.Cell(i, 5).Tag)
                If v11 = 1 Then
                    m_Tree2.Nodes.Add(1)
                Else
                    For j = i To 1 Step -1
                        If Val(.Cell(j, 5).Tag) = v11 - 1 Then
                            m_Tree2.FindNode(j + 1).Nodes.Add
                            Exit For
                        End If
                    Next j
                End If
            Next i
            .Refresh()
        End With
    End Sub
    ''' <summary>
    ''' Rebuilds m_Tree6 from the FSL.Grid1 column 11 values in the same way as JCDJTREE. It also
    ''' formats each row: column 6 wraps its text, and the row is auto-fitted but kept at least 22
    ''' high.
    ''' </summary>
    Public Sub SLBGTREE()
        On Error Resume Next
        Dim v11 As Double
        With FSL.Grid1
            m_Tree6.Nodes.Clear()
            For i = 1 To .Rows - 1
                v11 = .Cell(i, 11).DoubleValue '此单元格用作存储索引等级
                If v11 = 1 Then
                    m_Tree6.Nodes.Add(1)
                Else
                    For j = i To 1 Step -1
                        If .Cell(j, 11).DoubleValue = v11 - 1 Then
                            m_Tree6.FindNode(j + 1).Nodes.Add
                            Exit For
                        End If
                    Next j
                End If
                .Cell(i, 6).WrapText = True
                .Row(i).AutoFit()
                If .Row(i).Height < 22 Then .Row(i).Height = 22
            Next i
        End With
    End Sub
    ''' <summary>
    ''' Same rebuild for m_Tree60 from LOADSLCJ.Grid1, reading the level from column 8.
    ''' </summary>
    Public Sub DRSLCJTREE()
        On Error Resume Next
        Dim v11 As Double
        With LOADSLCJ.Grid1
            m_Tree60.Nodes.Clear()
            For i = 1 To .Rows - 1
                v11 = .Cell(i, 8).DoubleValue '此单元格用作存储索引等级
                If v11 = 1 Then
                    m_Tree60.Nodes.Add(1)
                Else
                    For j = i To 1 Step -1
                        If .Cell(j, 8).DoubleValue = v11 - 1 Then
                            m_Tree60.FindNode(j + 1).Nodes.Add
                            Exit For
                        End If
                    Next j
                End If
            Next i
        End With
    End Sub
End Module
