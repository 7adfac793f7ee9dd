' Context-menu handlers for the KZJ form's GridM: saving blocks of rows, pasting them back,
' marking rows by type in column 23, cancelling references, and copying and pasting single rows. A
' block travels as XML. ToolStripMenuItem22 writes the selected subtree as one element per row,
' with the |-joined cell text and tag attributes. sd and Pastqd read the XML back from copydata or
' a file, insert rows and tree nodes at the active row's subtree, and rebase each row's Level. A
' grid row maps to a tree node by FindNode(row + 1) on m_Root, or on m_Tree2 when LX is 2. Bulk
' edits clear YNCX and YNsrdeh and set cxjsing before writing cells, restore them afterwards, and
' then call ffcx or CLstsx.Sxym.
Imports FlexCell
Imports System.Xml
Partial Public Class KZJ
    Inherits Form

#Region "带展开收缩的插入"
    ''' <summary>
    ''' Pastes the XML held in copydata at the active row. The first XML row is written over grid
    ''' row Crow + ChildrenCount, and the remaining rows go into rows inserted right after it. It
    ''' works like Pastqd(1), but column 5 levels come only from the offset, and Jllevel is not
    ''' called afterwards.
    ''' </summary>
    Sub sd()
        Try
            Dim xmlDoc As New Xml.XmlDocument '建立XML文档
            xmlDoc.LoadXml(copydata)  '载入XML文档
            With Me.GridM
                .AutoRedraw = False
                Call XMQDJLS()
                Dim Rows As Integer
                Dim Addrows, Crow As Short
                Dim NextNode As Node
                Dim childs As Double
                Crow = .ActiveCell.Row '活动单元格行位置
                ' These flags and AutoRedraw stay changed for the whole paste and are restored at
                ' the end. The catch only shows the exception and leaves them as they are.
                Module2FHCX.YNCX = False
                Module1.YNsrdeh = False
                cxjsing = True

                Crow = .ActiveCell.Row '活动单元格行位置
                ' rows is the ChildrenCount of the m_Root node even when LX is 2. NextNode is
                ' looked up again just below, from the tree that LX selects.
                NextNode = m_Root.FindNode(Crow + 1)
                rows = NextNode.ChildrenCount '所在单元格的节点个数
                Addrows = xmlDoc.DocumentElement.ChildNodes.Count
                Select Case LX
                    Case 1 '清单法
                        NextNode = m_Root.FindNode(Crow + 1)
                    Case 2 '方案法
                        NextNode = m_Tree2.FindNode(Crow + 1)
                End Select
                '添加固定符合的行数
                For i = 1 To Addrows - 1
                    ' When the active row is the grid's last row, rows are appended with AddItem.
                    ' Otherwise each new row is inserted at Crow + rows + 1, so later inserts push
                    ' earlier ones down. Each new row also gets a blank sibling node right after
                    ' NextNode, which keeps the node count in step with the grid rows.
                    If Crow = .Rows - 1 Then
                        .AddItem("", True)
                    Else
                        .InsertRow(Crow + rows + 1, 1)
                        .Row(Crow + rows + 1).Visible = True
                    End If
                    NextNode.Parent.Nodes.InsertAfter(NextNode.Key, "", "")
                Next
                ' Example: Crow 4 with 2 descendants and 3 XML rows. Rows 7 and 8 are inserted,
                ' and XML rows 1 to 3 fill grid rows 6, 7 and 8.
                For j = 1 To Addrows
                    Dim aRow As Xml.XmlNode = Nothing
                    aRow = xmlDoc.DocumentElement.ChildNodes(j - 1)
                    Dim CRows As Short = Crow + rows + j - 1
                    Dim Reads1 As String
                    Reads1 = aRow.InnerText
                    ' The text needs at least Cols - 1 fields after splitting on |. With fewer,
                    ' arr(k - 1) throws and the catch ends the paste partway.
                    Dim arr() As String = Reads1.Split(CChar("|"))
                    If j = 1 Then
                        ' childs is the shift that puts the first pasted row on the target node's
                        ' level. Example: target level 3 and first row level 1 give 2, so a later
                        ' row of level 2 gets tag 4. The first row's own column 5 tag is not
                        ' touched.
                        childs = Val(NextNode.Level) - Val(aRow.Attributes("Level").Value)
                    Else
                        .Cell(CRows, 5).Tag = CStr(Val(aRow.Attributes("Level").Value) + childs)
                    End If
                    .Cell(CRows, 31).Tag = aRow.Attributes("Mark").Value
                    .Cell(CRows, 15).Tag = aRow.Attributes("LINK").Value
                    .Cell(CRows, 34).Tag = aRow.Attributes("SLYY").Value
                    .Cell(CRows, 21).Tag = aRow.Attributes("PType").Value
                    For k = 1 To .Cols - 1
                        .Cell(CRows, k).Text = arr(k - 1)
                    Next
                Next
                Call XMQDJLS()
                m_Root.ExpandAll()
                ' Visibility is rebuilt: everything is expanded and shown, then each row whose
                ' column 10 tag is "False" is collapsed again, working upward from the last row
                ' and hiding the ChildrenCount rows under it.
                For i = 2 To .Rows - 1
                    .Row(i).Visible = True
                Next
                For k = .Rows - 1 To 1 Step -1
                    If .Cell(k, 10).Tag = "False" Then
                        m_Root.FindNode(k + 1).Collapse()
                        For j = k + 1 To k + m_Root.FindNode(k + 1).ChildrenCount
                            .Row(j).Visible = False
                        Next
                    End If
                Next
                .AutoRedraw = True
                .Refresh()
                CLstsx.Sxym()
                cxjsing = False
                Module2FHCX.YNCX = True
                Module1.YNsrdeh = True
            End With
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Saves the selected rows to a block file chosen by the user. The range is widened to cover
    ''' the whole subtree of the first selected row.
    ''' </summary>
    Private Sub ToolStripMenuItem22_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem22.Click
        Try

            Dim savefiledialogcb As New SaveFileDialog
            Dim Str As String
            savefiledialogcb.Title = "选择保存的路径"
            savefiledialogcb.InitialDirectory = Application.StartupPath & "\块文件\"
            savefiledialogcb.Filter = "擎洲水利智能块(*.擎洲水利智能块)|*.擎洲水利智能块|all files(*.*)|*.*"
            savefiledialogcb.FilterIndex = 1
            savefiledialogcb.OverwritePrompt = True
            savefiledialogcb.DefaultExt = "擎洲水利智能块"
            If savefiledialogcb.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Str = savefiledialogcb.FileName()
            Else
                Exit Sub
            End If
            ' The file is written in GB2312. xmlDoc only serves as a factory for the elements, and
            ' WriteTo streams each one into the writer under the KEY1 root.
            Dim writer As New XmlTextWriter(Str, System.Text.Encoding.GetEncoding("GB2312"))
            Dim a_row As String = ""
            Dim xmlDoc As New Xml.XmlDocument
            With Me.GridM
                Dim NextNode As Node
                Dim Node_Clv As XmlElement
                Select Case LX
                    Case 1 '清单法
                        NextNode = m_Root.FindNode(.Selection.FirstRow + 1)
                    Case 2 '方案法
                        NextNode = m_Tree2.FindNode(.Selection.FirstRow + 1)
                End Select
                Dim rwos As Short
                ' Example: FirstRow 5, whose node has 3 descendants, with LastRow 6 saves rows 5
                ' to 8. With LastRow 10 it saves rows 5 to 10.
                If NextNode.ChildrenCount + .Selection.FirstRow > .Selection.LastRow Then
                    rwos = NextNode.ChildrenCount + .Selection.FirstRow
                Else
                    rwos = .Selection.LastRow
                End If
                writer.Formatting = System.Xml.Formatting.Indented
                writer.WriteStartDocument(True)
                writer.WriteStartElement("KEY1")

                ' Each row becomes one element holding columns 1 to Cols - 1 joined with |, the
                ' layout that the loaders split.
                For i = .Selection.FirstRow To rwos
                    For j = 1 To .Cols - 1
                        If j = 1 Then
                            a_row = .Cell(i, j).Text
                        Else
                            a_row = a_row & "|" & .Cell(i, j).Text
                        End If
                    Next
                    ' Element names carry the grid row number, but the loaders read children by
                    ' position, so the names play no part on load. The text goes through Safer
                    ' with mGetString_SAVE, and Pastqd(2) runs it through Lglp with the same
                    ' mGetString_SAVE before splitting. GUID is written, but neither loader here
                    ' reads it.
                    Node_Clv = xmlDoc.CreateElement("ROW" & CStr(i))
                    Node_Clv.InnerText = Safer(a_row, mGetString_SAVE)
                    Node_Clv.SetAttribute("GUID", .Cell(i, 1).Tag)
                    Node_Clv.SetAttribute("Mark", .Cell(i, 31).Tag)
                    Node_Clv.SetAttribute("LINK", .Cell(i, 15).Tag)
                    Node_Clv.SetAttribute("Level", .Cell(i, 5).Tag)
                    Node_Clv.SetAttribute("SLYY", .Cell(i, 34).Tag)
                    Node_Clv.SetAttribute("PType", .Cell(i, 21).Tag)
                    Node_Clv.WriteTo(writer)
                Next
                writer.WriteEndElement()
                writer.Flush()
                writer.Close()
            End With
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Opens a block file of the kind ToolStripMenuItem22 writes and pastes it through Pastqd with
    ''' lxx 2.
    ''' </summary>
    Private Sub ToolStripMenuItem25_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem25.Click
        Dim OpenFileDialog1 As New OpenFileDialog
        '打开操作
        OpenFileDialog1.Title = "选择打开的块文件"
        OpenFileDialog1.InitialDirectory = Application.StartupPath & "\块文件\"
        OpenFileDialog1.Filter = "擎洲水利智能块(*.擎洲水利智能块)|*.擎洲水利智能块|all files(*.*)|*.*"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.DefaultExt = "擎洲水利智能块"
        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            Pastqd(2, OpenFileDialog1.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Pastes block rows at the active row's subtree, with the same row layout as sd. lxx 1 reads
    ''' the XML string in copydata and uses each row's text as it is. lxx 2 loads file lj and runs
    ''' each text through Lglp. Any other lxx leaves the document empty, so DocumentElement is
    ''' Nothing and the catch reports the exception.
    ''' </summary>
    Public Sub Pastqd(ByVal lxx As Short, ByVal lj As String)
        Try
            Dim xmlDoc As New Xml.XmlDocument '建立XML文档
            ' With no resolver, loading does not fetch external DTDs or entities that the file
            ' refers to.
            xmlDoc.XmlResolver = Nothing
            If lxx = 1 Then
                xmlDoc.LoadXml(copydata)  '载入XML文档
            ElseIf lxx = 2 Then
                xmlDoc.Load(lj)
            End If
            With Me.GridM
                .AutoRedraw = False
                Call XMQDJLS()
                Dim Addrows, Crow As Short
                Dim Strs As String
                Dim NextNode As Node
                Dim rows As Integer
                Dim childs As Double
                Dim level1 As Short
                Dim level2 As Short
                Crow = .ActiveCell.Row '活动单元格行位置
                Module2FHCX.YNCX = False
                Module1.YNsrdeh = False
                cxjsing = True
                Crow = .ActiveCell.Row '活动单元格行位置
                NextNode = m_Root.FindNode(Crow + 1)
                rows = NextNode.ChildrenCount '所在单元格的节点个数
                Addrows = xmlDoc.DocumentElement.ChildNodes.Count
                Select Case LX
                    Case 1 '清单法
                        NextNode = m_Root.FindNode(Crow + 1)
                    Case 2 '方案法
                        NextNode = m_Tree2.FindNode(Crow + 1)
                End Select
                '添加固定符合的行数
                For i = 1 To Addrows - 1
                    If Crow = .Rows - 1 Then
                        .AddItem("", True)
                    Else
                        .InsertRow(Crow + rows + 1, 1)
                        .Row(Crow + rows + 1).Visible = True
                    End If
                    NextNode.Parent.Nodes.InsertAfter(NextNode.Key, "", "")
                Next
                For j = 1 To Addrows
                    Dim aRow As Xml.XmlNode = Nothing
                    aRow = xmlDoc.DocumentElement.ChildNodes(j - 1)
                    ' Example: Crow 4 with 2 descendants puts the first XML row on row 6 and the
                    ' next ones on the inserted rows 7, 8 and so on.
                    Dim CRows As Short = Crow + rows + j - 1
                    If lxx = 1 Then
                        Strs = aRow.InnerText
                    ElseIf lxx = 2 Then
                        Strs = Lglp(aRow.InnerText, mGetString_SAVE)
                    End If
                    Dim arr() As String = Strs.Split(CChar("|"))
                    ' level1 is the first row's level and level2 is the target node's level. Later
                    ' rows at level1 get level2 directly; the others are shifted by childs.
                    ' Example: target 3, first row 1: a row at level 1 gets 3, and one at level 2
                    ' gets 4.
                    If j = 1 Then
                        level1 = aRow.Attributes("Level").Value
                        level2 = NextNode.Level
                        childs = Val(NextNode.Level) - Val(aRow.Attributes("Level").Value)
                    Else
                        If aRow.Attributes("Level").Value = level1 Then
                            .Cell(CRows, 5).Tag = level2
                        Else
                            .Cell(CRows, 5).Tag = CStr(Val(aRow.Attributes("Level").Value) + childs)
                        End If
                    End If
                    .Cell(CRows, 31).Tag = aRow.Attributes("Mark").Value
                    .Cell(CRows, 15).Tag = aRow.Attributes("LINK").Value
                    .Cell(CRows, 34).Tag = aRow.Attributes("SLYY").Value
                    .Cell(CRows, 21).Tag = aRow.Attributes("PType").Value
                    For k = 1 To .Cols - 1
                        .Cell(CRows, k).Text = arr(k - 1)
                    Next
                Next
                Call XMQDJLS()
                m_Root.ExpandAll()
                For i = 2 To .Rows - 1
                    .Row(i).Visible = True
                Next
                For k = .Rows - 1 To 1 Step -1
                    If .Cell(k, 10).Tag = "False" Then
                        m_Root.FindNode(k + 1).Collapse()
                        For j = k + 1 To k + m_Root.FindNode(k + 1).ChildrenCount
                            .Row(j).Visible = False
                        Next
                    End If
                Next
                .AutoRedraw = True
                .Refresh()
                CLstsx.Sxym()
                ' Unlike sd, this also calls Jllevel after the grid has been refreshed and
                ' re-sorted.
                Call Jllevel()
                cxjsing = False
                Module2FHCX.YNCX = True
                Module1.YNsrdeh = True
            End With
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the active cell's quota number from an input box prefilled with its current text. An
    ''' empty answer, which Cancel also returns, leaves the cell alone. YNsrdeh is False while the
    ''' text is written.
    ''' </summary>
    Private Sub ToolStripMenuItem15_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem15.Click
        Dim str As String = "" '输入的信息
        YNsrdeh = False
        str = InputBox("输入你想要的定额号", , Me.GridM.ActiveCell.Text)
        If str <> "" Then
            Me.GridM.ActiveCell.Text = str
        End If
        YNsrdeh = True
    End Sub

    ''' <summary>
    ''' After a Yes answer, deletes the active row's node and every descendant row. It works on
    ''' FXMQD.GridM and looks the node up in m_Root, whatever LX is. A row with no node only
    ''' restores redraw and YNCX.
    ''' </summary>
    Private Sub ToolStripMenuItem19_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem19.Click
        Dim Result As Short
        Result = MsgBox("确定要删除该系统节点，一旦删除将不能恢复？", vbYesNo, "系统提示")
        If Result <> vbYes Then Exit Sub
        YNCX = False
        Dim G_MAIN = FXMQD.GridM '我的GRID
        With G_MAIN
            .AutoRedraw = False
            '中间是要加入表内代码
            Dim ActiveRow As Integer '选择的行数
            Dim c_Node As Node
            Dim childV As Integer
            ActiveRow = .ActiveCell.Row
            c_Node = m_Root.FindNode(ActiveRow + 1)
            If c_Node Is Nothing = True Then
                .AutoRedraw = True
                YNCX = True
                Exit Sub
            End If
            childV = c_Node.ChildrenCount
            c_Node.Parent.Nodes.Remove(c_Node.Key)
            ' Rows ActiveRow through ActiveRow + childV are removed. Example: a row 4 node with 2
            ' descendants deletes rows 4 to 6. ffcx runs once YNCX is back on.
            .Range(ActiveRow, 1, ActiveRow + childV, 1).DeleteByRow() '删除行
            .AutoRedraw = True
            .Refresh() '刷新表格
            YNCX = True
            Call ffcx()
        End With

    End Sub

    Private Sub ToolStripMenuItem24_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem24.Click

        ' The dialog is modal, so it is disposed only after it closes.
        Dim a As New PLSZJSKTBM
        a.ShowDialog()
        a.Dispose()
    End Sub

    Private Sub ToolStripMenuItem29_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem29.Click
        ' Column 23 holds the row's type mark. This handler and the ones below write fixed marks
        ' into it, and other handlers test them, for example 引用基数 and 引用单价 in the cancel handlers.
        GridM.Cell(GridM.ActiveCell.Row, 23).Text = "暂列金额"
    End Sub

    Private Sub ToolStripMenuItem39_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem39.Click
        ' Clears the mark unless DEMC returns True for the current text.
        If DEMC(GridM.Cell(GridM.ActiveCell.Row, 23).Text) = False Then
            GridM.Cell(GridM.ActiveCell.Row, 23).Text = ""
        End If
    End Sub

    Private Sub ToolStripMenuItem65_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem65.Click
        GridM.Cell(GridM.ActiveCell.Row, 23).Text = "优惠金额"
    End Sub

    Private Sub ToolStripMenuItem72_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem72.Click
        GridM.Cell(GridM.ActiveCell.Row, 23).Text = "备用金"
    End Sub

    ''' <summary>
    ''' Wired to ToolStripMenuItem12's Click event, whatever the method's name says.
    ''' </summary>
    Private Sub ToolStripMenuItem121_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem12.Click
        GridM.Cell(GridM.ActiveCell.Row, 23).Text = "总价项目"
    End Sub

    Private Sub ToolStripMenuItem33_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem33.Click
        GridM.Cell(GridM.ActiveCell.Row, 23).Text = "临时工程"
    End Sub

    Private Sub ToolStripMenuItem3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem3.Click
        GridM.Cell(GridM.ActiveCell.Row, 23).Text = "暂定价项目"
    End Sub

    Private Sub ToolStripMenuItem14_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem14.Click
        GridM.Cell(GridM.ActiveCell.Row, 23).Text = "小计行"
    End Sub

    ''' <summary>
    ''' Shows F_SXBDS over the lower part of SplitContainer2. It is kept hidden while being sized
    ''' and placed, then made visible. An empty column 38 is first seeded with ┊┊┊, the separator
    ''' also used in the formulas ToolStripMenuItem13 writes there. Any failing step is skipped by
    ''' On Error Resume Next.
    ''' </summary>
    Private Sub HSJSMI_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HSJSMI.Click
        On Error Resume Next
        If GridM.Cell(GridM.ActiveCell.Row, 38).Text = "" Then GridM.Cell(GridM.ActiveCell.Row, 38).Text = "┊┊┊"
        BDSEXCELLX = 2
        F_SXBDS.Visible = False
        F_SXBDS.Width = SplitContainer2.Width + 5
        F_SXBDS.Height = SplitContainer2.Height - SplitContainer2.SplitterDistance
        F_SXBDS.Show()
        F_SXBDS.SetDesktopLocation(SplitContainer1.SplitterDistance, 103 + SplitContainer2.SplitterDistance)
        F_SXBDS.Visible = True
    End Sub

    Private Sub ToolStripMenuItem56_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem56.Click
        On Error Resume Next
        Dim GSGCLBDS1 As New GSGCLBDS
        ' The dialog's combo box starts with the value GetPValuebyCode returns for SJJD.
        GSGCLBDS1.ComboBox1.Text = GetPValuebyCode("SJJD")
        GSGCLBDS1.ShowDialog()
    End Sub

    Private Sub 选择ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 选择ToolStripMenuItem.Click
        FrmMAIN.选择基数ToolStripMenuItem.PerformClick()
    End Sub

    Private Sub 取消基数ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 取消基数ToolStripMenuItem.Click

        With Me.GridM
            ' Only a row marked 引用基数 is reset: columns 12, 23 and 35 are cleared, and column 12 is
            ' unlocked for typing.
            If .Cell(.ActiveCell.Row, 23).Text = "引用基数" Then
                .Cell(.ActiveCell.Row, 12).Text = ""
                .Cell(.ActiveCell.Row, 23).Text = ""
                .Cell(.ActiveCell.Row, 35).Text = ""
                .Cell(.ActiveCell.Row, 12).Locked = False
            End If
        End With

    End Sub

    Private Sub 从算量插件引用工程量ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 从算量插件引用工程量ToolStripMenuItem.Click
        On Error Resume Next
        Dim SLCJYY As New F_SLCJYY
        ' jz is called on the new form before it is shown modally.
        SLCJYY.jz()
        SLCJYY.ShowDialog()
    End Sub

    Private Sub 取消工程量引用ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 取消工程量引用ToolStripMenuItem.Click
        With Me.GridM
            ' A non-empty column 34 tag marks a quantity reference. Clearing it empties the linked
            ' quantity (column 12) and unlocks it for manual entry.
            If .Cell(.ActiveCell.Row, 34).Tag <> "" Then
                .Cell(.ActiveCell.Row, 34).Tag = ""
                .Cell(.ActiveCell.Row, 12).Text = ""
                .Cell(.ActiveCell.Row, 12).Locked = False
            End If
        End With

    End Sub

    ''' <summary>
    ''' Jumps to the quantity row behind the active row's reference. The column 34 tag, minus its
    ''' first character, is split on commas. The first FSL.Grid1 row whose column 10 equals the
    ''' first ID is scrolled to and selected, and tab 6 of TabControl3 is shown.
    ''' </summary>
    Private Sub ToolStripMenuItem35_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem35.Click
        On Error Resume Next
        Dim i, j As Short, CurID() As String, CurID1 As String
        With Me.GridM
            Dim b As Short
            b = .Cell(.ActiveCell.Row, 34).Tag.Length
            CurID = Strings.Right(.Cell(.ActiveCell.Row, 34).Tag, b - 1).Split(CChar(","))
            CurID1 = ""
            For i = 0 To CurID.Length - 1
                For j = 1 To FSL.Grid1.Rows - 1
                    If FSL.Grid1.Cell(j, 10).Text = CurID(0) Then
                        FSL.Grid1.TopRow = j
                        FSL.Grid1.Range(j, 0, j, 0).SelectCells()
                        FrmMAIN.TabControl3.SelectTab(6)
                        Exit For
                    End If
                Next j
            Next i
        End With
    End Sub

    ''' <summary>
    ''' Pastes clipboard lines, such as a column copied from an Office sheet, down the active
    ''' column, starting at the active cell. Each line goes to the next visible row, so hidden rows
    ''' are skipped.
    ''' </summary>
    Private Sub ToolStripMenuItem17_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem17.Click
        Try
            Dim arow As Double = 0
            Dim i As Short
            Dim j As Short
            Dim rows As String
            Dim s_arr() As String
            Dim r_row, r_col As Short
            rows = Clipboard.GetText.ToString
            YNCX = False
            cxjsing = True
            YNsrdeh = False
            With GridM
                .AutoRedraw = False
                r_row = .ActiveCell.Row
                r_col = .ActiveCell.Col
                ' A trailing CRLF is dropped so that it does not add an empty last line: "a",
                ' CRLF, "b", CRLF gives two lines.
                If Microsoft.VisualBasic.Right(rows, 2) = vbCrLf Then
                    rows = Microsoft.VisualBasic.Left(rows, Len(rows) - 2)
                End If
                s_arr = Split(rows, vbCrLf)
                j = 0
                For i = 0 To s_arr.Length - 1
                    ' j carries over between lines. A write adds 1, and Exit For keeps that value,
                    ' so the next line searches from the following row. With active row 5 and row
                    ' 6 hidden, two lines land in rows 5 and 7.
                    For j = j To .Rows - 1
                        If .Row(r_row + j).Visible = True Then
                            .Cell(r_row + j, r_col).Text = s_arr(i)
                            j = j + 1
                            Exit For
                        End If
                    Next
                Next
                .AutoRedraw = True
                .Refresh()
            End With
            YNCX = True
            cxjsing = False
            YNsrdeh = True
        Catch ex As Exception
            ' On any error, redraw and the three flags are restored before the message, so the
            ' grid is not left frozen.
            GridM.AutoRedraw = True
            GridM.Refresh()
            YNCX = True
            cxjsing = False
            YNsrdeh = True
            MsgBox("从OFFICE粘贴数据出错了！", MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub 引用单价ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemyy.Click
        FrmMAIN.引用单价ToolStripMenuItem1.PerformClick()
    End Sub

    Private Sub ToolStripMenuItem16_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem16.Click
        PLYYDJ.ShowDialog()
    End Sub


    Private Sub 取消引用ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemqxyy.Click
        On Error Resume Next
        YNCX = False
        With Me.GridM
            ' Only rows marked 引用单价 are reset. Column 15 is unlocked, and ffcx runs after YNCX is
            ' back on. The mark goes first, so the recalculation that clearing column 15 starts no
            ' longer copies the source price back.
            If .Cell(.ActiveCell.Row, 23).Text = "引用单价" Then
                .Cell(.ActiveCell.Row, 23).Text = ""
                .Cell(.ActiveCell.Row, 15).Text = ""
                .Cell(.ActiveCell.Row, 35).Text = ""
                .Cell(.ActiveCell.Row, 31).Text = ""
                .Cell(.ActiveCell.Row, 15).Locked = False
            End If
        End With
        YNCX = True
        ffcx()
    End Sub

    Private Sub ToolStripMenuItem61_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem61.Click
        FrmMAIN.导入已存在工程定额ToolStripMenuItem.PerformClick()
    End Sub

    Private Sub ToolStripMenuItem66_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem66.Click
        On Error Resume Next
        Dim DRDEs As New DRDE
        DRDEs.Show()
        ' The DRDE form is shown modeless, 500 pixels left of the screen's right edge, at the top
        ' and nearly as tall as FrmMAIN. DRNBDE runs once the form is on screen.
        DRDEs.Left = My.Computer.Screen.Bounds.Width - 500
        DRDEs.Top = 0
        DRDEs.Height = FrmMAIN.Height - 15
        DRDEs.DRNBDE()
    End Sub

    Private Sub ToolStripMenuItem69_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem69.Click
        ' Copies the active row's columns 1 to 37 into rowysj as one |-joined string, which
        ' ToolStripMenuItem70 later pastes back.
        On Error Resume Next
        With GridM
            Dim ls As Short = .ActiveCell.Row
            rowysj = ""
            For i = 1 To 37
                If i = 1 Then
                    rowysj = .Cell(ls, i).Text
                Else
                    rowysj = rowysj & "|" & .Cell(ls, i).Text
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Pastes rowysj into the active row. Field i - 1 goes to column i for columns 3 to 37, so
    ''' columns 1 and 2 keep their own values. Column 14 then takes the value of the row above.
    ''' </summary>
    Private Sub ToolStripMenuItem70_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem70.Click
        On Error Resume Next
        YNCX = False
        cxjsing = True
        YNsrdeh = False
        With GridM
            ' If rowysj has too few fields, each failing write is skipped by On Error Resume Next,
            ' and the flags are still restored.
            rowsj = rowysj.Split(CChar("|"))
            Dim ls As Short = .ActiveCell.Row
            For i = 3 To 37
                .Cell(ls, i).Text = rowsj(i - 1)
            Next
            .Cell(ls, 14).Text = .Cell(ls - 1, 14).Text
        End With
        CLstsx.Sxym()
        YNCX = True
        cxjsing = False
        YNsrdeh = True
        ffcx()
    End Sub


    Private Sub ToolStripMenuItem28_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem28.Click
        On Error Resume Next
        YNCX = False
        YNsrdeh = False
        With GridM
            ' Clears columns 1 to 37 of the active row with the flags off, then runs ffcx once
            ' they are back on.
            .Range(.ActiveCell.Row, 1, .ActiveCell.Row, 37).ClearText()
            .Cell(.ActiveCell.Row, 23).Text = ""
            .Cell(.ActiveCell.Row, 24).Text = ""
        End With
        YNCX = True
        YNsrdeh = True
        ffcx()
    End Sub

    ''' <summary>
    ''' Adds a formula row under the active row for PType codes 415, 51 and 521 in the column 21
    ''' tag. Any other code changes nothing before the refresh and ffcx. ToolStripButton9 is clicked
    ''' first, and every later write targets row1 + 1, the row directly below.
    ''' </summary>
    Private Sub ToolStripMenuItem13_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem13.Click
        On Error Resume Next
        Dim row1 As Short
        Dim kmid As String
        Dim gzm As Grid = Me.GridM
        YNCX = False
        cxjsing = True
        YNsrdeh = False
        row1 = gzm.ActiveCell.Row
        kmid = gzm.Cell(gzm.ActiveCell.Row, 21).Tag
        Select Case kmid
            Case "415"
                FrmMAIN.ToolStripButton9.PerformClick()
                row1 = row1 + 1
                gzm.Cell(row1, 6).SetFocus()
                gzm.Cell(row1, 6).Text = "计算式"
                gzm.Cell(row1, 15).Text = "1%"
                gzm.Cell(row1, 38).Text = "LSGCJS┆2┊┊"
                FrmMAIN.ToolStripButton12.PerformClick()
            Case "51" 'YZSFBHJ
                FrmMAIN.ToolStripButton9.PerformClick()
                row1 = row1 + 1
                gzm.Cell(row1, 6).SetFocus()
                gzm.Cell(row1, 6).Text = "计算式"
                ' Column 15 of the new row gets column 3 of the first FrmMAIN.GridZB row whose
                ' column 4 equals the code.
                For k = 1 To FrmMAIN.GridZB.Rows - 1
                    If FrmMAIN.GridZB.Cell(k, 4).Text = kmid Then
                        gzm.Cell(row1, 15).Text = FrmMAIN.GridZB.Cell(k, 3).Text
                        Exit For
                    End If
                Next
                gzm.Cell(row1, 38).Text = "YZSFBHJ┆2┊┊"
                FrmMAIN.ToolStripButton12.PerformClick()
            Case "521" 'SBFHJ+YZSFBHJ
                FrmMAIN.ToolStripButton9.PerformClick()
                row1 = row1 + 1
                gzm.Cell(row1, 6).SetFocus()
                gzm.Cell(row1, 6).Text = "计算式"
                ' This loop has no Exit For, so the last matching GridZB row supplies column 15.
                For k = 1 To FrmMAIN.GridZB.Rows - 1
                    If FrmMAIN.GridZB.Cell(k, 4).Text = kmid Then
                        gzm.Cell(row1, 15).Text = FrmMAIN.GridZB.Cell(k, 3).Text
                    End If
                Next
                gzm.Cell(row1, 38).Text = "SBFHJ+YZSFBHJ┆2┊┊"
                FrmMAIN.ToolStripButton12.PerformClick()
        End Select
        CLstsx.Sxym()
        YNCX = True
        cxjsing = False
        YNsrdeh = True
        ffcx()
    End Sub

    Private Sub ToolStripMenuItem38_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem38.Click
        Dim row1 As Short
        Dim kmid As String
        Dim gzm As Grid = Me.GridM
        row1 = gzm.ActiveCell.Row
        kmid = gzm.Cell(gzm.ActiveCell.Row, 21).Tag
        ' For PType 53, column 15 of the active row is set to "0". Other codes leave the row
        ' unchanged.
        Select Case kmid
            Case "53"
                gzm.Cell(row1, 15).Text = "0"
        End Select
    End Sub

End Class
