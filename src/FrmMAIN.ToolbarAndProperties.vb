' Handles the main form's toolbar and menu clicks and the events of the project-properties grid
' Grid8. Two navigation buttons move string entries between the lists myAL and myhf. Each entry is
' split on "┇" into a tab index and a payload, and the matching grid is reloaded with redraw
' suspended. YNCX is set False around these reloads and around pasting, then set back to True. The
' recalculation button reruns the computations and turns the comma-separated row lists they leave
' in globals into pop-up forms. Grid8 handlers fill a grade drop-down, copy the chosen grade into
' the item list, pass edited text through qjzbj and owner-draw a tree column.
Imports System.IO.Directory
Imports System.Xml.XPath
Imports System.Xml.Xsl
Imports System.Web
Imports System.Text
Imports System.Management
Imports System.Data.OleDb
Imports System.Security.Cryptography
Imports System.Diagnostics.Process
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging
Partial Public Class FrmMAIN
    Inherits System.Windows.Forms.Form

    Private Sub 操作视频ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 操作视频ToolStripMenuItem.Click
        ' bo is an untyped Object that starts as Nothing. If the first Shell fails, the error is
        ' skipped and bo stays Nothing. Nothing compares equal to 0, so the second path is then
        ' tried.
        On Error Resume Next
        Dim bo
        bo = Shell("C:\Program Files\Internet Explorer\Iexplore.exe http://www.help.example/2005/rjbz.html", vbNormalFocus)
        If bo = 0 Then
            bo = Shell("D:\Program Files\Internet Explorer\Iexplore.exe http://www.help.example/rjbz.html", vbNormalFocus)

        End If
    End Sub

    Private Sub 软件注册ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 软件注册ToolStripMenuItem.Click
        ' The registration dialog opens only when SEVERORDJ is 0. The value 1, or any other value,
        ' does nothing.
        Select Case SEVERORDJ
            Case 0
                Dim frm As New F_ZHUCHE
                frm.ShowDialog()
            Case 1
        End Select

    End Sub

    Private Sub 关于本软件ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 关于本软件ToolStripMenuItem.Click
        Dim frm As New AboutBox1
        frm.ShowDialog()
    End Sub

    Private Sub ToolStripMenuItem67_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem67.Click
        On Error Resume Next
        Dim mypath As String
        ' On Error Resume Next hides a failure to start Notepad. A missing text file is left to
        ' Notepad to report.
        mypath = System.Windows.Forms.Application.StartupPath & "\更新记录.TXT"
        Shell("NotePad.EXE " & mypath, vbNormalNoFocus)
    End Sub

    Private Sub ToolStripButton40_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton40.Click
        On Error Resume Next
        Dim Irow As Short
        ' Irow is the last index of myAL. With exactly one entry the button disables itself, so
        ' that entry is never moved.
        Irow = myAL.Count - 1

        If Irow = 0 Then
            ToolStripButton40.Enabled = False
        Else
            '跳出主程序------------------------------------------------------------------注意
            YNCX = False
            ' The entry being left is pushed onto myhf so ToolStripButton41 can bring it back.
            ' That is why 41 is enabled just below.
            myhf.Add(myAL.Item(Irow))
            myAL.RemoveAt(Irow)
            If myhf.Count > 0 Then
                Me.ToolStripButton41.Enabled = True
            End If
            Irow = myAL.Count - 1
            ' The new last entry of myAL decides what to show. For example, "4┇…" reloads
            ' FJCDJ.GridM and selects tab 4. An empty payload, or an index other than 3, 4 or 5,
            ' moves the entry but reloads nothing.
            stxml = Split(myAL.Item(Irow), "┇")
            If Not stxml(1) = "" Then
                Dim hrow As Short
                Select Case stxml(0)
                    Case 3
                        ' Redraw stays off while gridload fills the grid, so the cells are painted
                        ' once by the Refresh that follows.
                        FXMQD.GridM.AutoRedraw = False
                        hrow = 3
                        gridload(hrow)
                        FXMQD.GridM.AutoRedraw = True
                        FXMQD.GridM.Refresh()
                        TabControl3.SelectTab(3)
                        CLstsx.Sxym()
                    Case 4
                        FJCDJ.GridM.AutoRedraw = False
                        hrow = 4
                        gridload(hrow)
                        FJCDJ.GridM.AutoRedraw = True
                        FJCDJ.GridM.Refresh()
                        TabControl3.SelectTab(4)
                        CLstsx.Sxjcdyym()
                    Case 5
                        FSL.Grid1.AutoRedraw = False
                        hrow = 5
                        gridload(hrow)
                        ' Only the tab 5 branch rebuilds the tree through JCDJTREE in this
                        ' handler.
                        JCDJTREE()
                        FSL.Grid1.AutoRedraw = True
                        FSL.Grid1.Refresh()
                        TabControl3.SelectTab(5)
                End Select
            End If
            '从主程序跳出-------------------------------------------------------------------注意
            YNCX = True
        End If
    End Sub

    Private Sub ToolStripButton41_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton41.Click
        On Error Resume Next
        Dim Jrow As Short
        ' Jrow starts as the count of myhf. When it is zero the button disables itself.
        ' ToolStripButton40 is re-enabled whenever myAL holds anything.
        Jrow = myhf.Count
        If myAL.Count > 0 Then
            Me.ToolStripButton40.Enabled = True
        End If

        If Jrow > 0 Then
            '跳出主程序------------------------------------------------------------------注意
            YNCX = False
            Jrow = myhf.Count - 1
            ' The last entry of myhf is shown as it stands. It moves back to myAL only when its
            ' payload is non-empty. An entry with an empty payload stays on myhf.
            stxml = Split(myhf.Item(Jrow), "┇")
            If Not stxml(1) = "" Then
                Dim hrow As Short
                Select Case stxml(0)
                    Case 3
                        FXMQD.GridM.AutoRedraw = False
                        hrow = 3
                        gridload(hrow)
                        FXMQD.GridM.AutoRedraw = True
                        CLstsx.Sxym()
                        FXMQD.GridM.Refresh()
                        TabControl3.SelectTab(3)

                    Case 4
                        FJCDJ.GridM.AutoRedraw = False
                        hrow = 4
                        gridload(hrow)
                        ' Unlike the other navigation button, tab 4 here also rebuilds the tree
                        ' through JCDJTREE before redraw resumes.
                        JCDJTREE()
                        FJCDJ.GridM.AutoRedraw = True
                        FJCDJ.GridM.Refresh()
                        CLstsx.Sxjcdyym()
                        TabControl3.SelectTab(4)

                    Case 5
                        FSL.Grid1.AutoRedraw = False
                        hrow = 5
                        gridload(hrow)
                        JCDJTREE()
                        FSL.Grid1.AutoRedraw = True
                        FSL.Grid1.Refresh()
                        TabControl3.SelectTab(5)
                End Select
                myAL.Add(myhf.Item(Jrow))
                myhf.RemoveAt(Jrow)
            End If

            ' Sxym runs after every forward step whatever the tab, so for a tab 3 entry it runs
            ' twice.
            CLstsx.Sxym()
            '从主程序跳出-------------------------------------------------------------------注意
            YNCX = True
        Else
            Me.ToolStripButton41.Enabled = False
        End If


    End Sub

    Private Sub ToolStripButton6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton6.Click
        On Error Resume Next
        ' Copying only acts on tab 3 or tab 4. On any other tab the click does nothing.
        If TabControl3.SelectedIndex = 3 Then
            FXMQD.GridM.Selection.CopyData()
        ElseIf TabControl3.SelectedIndex = 4 Then
            FJCDJ.GridM.Selection.CopyData()

        End If
    End Sub

    Private Sub ToolStripButton7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton7.Click
        On Error Resume Next
        ' YNCX is False only during the paste. ffcx then runs once, after YNCX is back to True.
        YNCX = False
        If TabControl3.SelectedIndex = 3 Then
            FXMQD.GridM.Selection.PasteData()
        ElseIf TabControl3.SelectedIndex = 4 Then
            FJCDJ.GridM.Selection.PasteData()
        End If
        YNCX = True
        ffcx()

    End Sub
    Private Sub ToolStripButton12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton12.Click
        On Error Resume Next
        Dim i As Integer
        ' The whole recalculation runs twice, for i = 0 and 1. Each pass can open its own pop-ups,
        ' and the status text ends up with the timing of the second pass.
        For i = 0 To 1
            Dim vctime
            vctime = DateAndTime.Timer
            CLstsx.Sxym()
            hc = 0
            ' Both lists are cleared before Jsdjhejzj, so only rows reported by this pass are
            ' listed. A length above 1 means at least one row was recorded.
            XT_CLLJ1 = ""
            XT_CLLJ2 = ""

            CLCXJS.Jsdjhejzj()
            If Len(XT_CLLJ1) > 1 Or Len(XT_CLLJ2) > 1 Then
                ' Each list is split on commas. Element 0 is never added, and an element equal to
                ' the one before it is skipped. For ",5,5,8", rows 5 and 8 are added.
                Dim mysplit1() As String = XT_CLLJ1.Split(",")
                Dim mysplit2() As String = XT_CLLJ2.Split(",")
                Dim j As Integer
                Dim frm As New 材料反查定额
                frm.Text = "下列行内含有单价为0的材料"
                frm.StartPosition = FormStartPosition.Manual
                frm.Left = 0
                frm.Top = 100
                With frm.Grid1
                    If Len(XT_CLLJ1) > 1 Then
                        For j = 1 To mysplit1.Length - 1
                            If Not mysplit1(j - 1) = mysplit1(j) Then
                                ' The row text fills column 1 with the row number, leaves column 2
                                ' empty and tags column 3 with the source tab "3". The loop below
                                ' fills column 2 from column 6 of FXMQD.GridM at that row.
                                .AddItem(mysplit1(j) & vbTab & vbTab & "3", True)
                            End If
                        Next j
                        For j = 1 To .Rows - 1
                            .Cell(j, 2).Text = FXMQD.GridM.Cell(.Cell(j, 1).Text, 6).Text
                        Next
                    End If

                    If Len(XT_CLLJ2) > 1 Then
                        For j = 1 To mysplit2.Length - 1
                            If Not mysplit2(j - 1) = mysplit2(j) Then
                                .AddItem(mysplit2(j) & vbTab & vbTab & "4", True)
                            End If
                        Next j
                        For j = 1 To .Rows - 1
                            ' Only rows tagged "4" take column 6 from FJCDJ.GridM. Rows from the
                            ' first list keep the text they already got.
                            If .Cell(j, 3).Text = "4" Then .Cell(j, 2).Text = FJCDJ.GridM.Cell(.Cell(j, 1).Text, 6).Text
                        Next
                    End If
                End With
                frm.Show()
            End If
            If XJROW <> "" Then
                ' XJROW holds pairs: a row number, then a value shown in the added column 4. For
                ' example, "12,350,40,99" lists row 12 with 350 and row 40 with 99.
                Dim mysplit As String() = XJROW.Split(",")
                Dim j As Integer

                Dim frm As New 材料反查定额
                frm.Grid1.Cols = 5
                frm.Grid1.Column(2).Width = 170
                frm.Grid1.Column(4).Width = 10

                frm.Grid1.Column(4).Visible = True
                frm.Grid1.Column(4).Alignment = FlexCell.AlignmentEnum.CenterCenter
                frm.Text = "下列行单价超过限价"
                frm.StartPosition = FormStartPosition.Manual
                frm.Left = 0
                frm.Top = 440
                With frm.Grid1
                    For j = 0 To (mysplit.Length / 2) - 1
                        .AddItem(mysplit(j * 2) & vbTab & vbTab & "3" & vbTab & mysplit(j * 2 + 1), True)
                    Next j
                    For j = 1 To .Rows - 1
                        .Cell(j, 2).Text = FXMQD.GridM.Cell(.Cell(j, 1).Text, 6).Text
                    Next
                End With
                frm.Show()
            End If
            ' The extra panel appears only when ZT_PType is 3 and the integer part of ZT_AreaID is
            ' 33.
            Select Case ZT_PType
                Case 3
                    Select Case Int(ZT_AreaID)
                        Case 33
                            GroupBox9.Visible = True
                            TextBox2.Text = "当前总报价：" & ZBJCOST
                            TextBox2.AppendText(vbCrLf & "---------------------")
                            Dim sxl As Double
                            ' The rate is the gap between GridZB cell (1,3) and ZBJCOST, as a
                            ' percentage of the gap between cells (1,3) and (2,3). For 1000, 800
                            ' and 950 this gives (1000-950)/(1000-800)*100 = 25.00.
                            sxl = FormatNumber((GridZB.Cell(1, 3).DoubleValue - ZBJCOST) / (GridZB.Cell(1, 3).DoubleValue _
                                - GridZB.Cell(2, 3).DoubleValue) * 100, 2)
                            TextBox2.AppendText(vbCrLf & "参考下浮率：" & sxl & "%")


                    End Select
            End Select

            ' DateAndTime.Timer counts seconds since midnight. The difference is rounded to two
            ' decimals for the status bar.
            vctime = Math.Round((DateAndTime.Timer - vctime), 2)
            ToolStripStatusLabel5.Text = "重新计算完成,耗时：" & vctime & "秒"
        Next

    End Sub

    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        On Error Resume Next
        Me.TabControl3.SelectTab(3)
        ' The search resumes at CZ, the row after the previous hit. Reaching the last row, with
        ' or without a hit there, sets CZ back to 1, so the next click wraps around. An empty
        ' search text matches the first row searched.
        For i = CZ To FXMQD.GridM.Rows - 1

            ' InStr returns the 1-based position of the search text in column 6, so any non-zero
            ' result is a hit. When nothing matches, the focus does not move.
            If InStr(1, FXMQD.GridM.Cell(i, 6).Text, Me.ToolStripTextBox1.Text) <> 0 Then

                FXMQD.GridM.Cell(i, 6).SetFocus()

                ' With 10 rows, a hit at row 4 gives 4 Mod 9 + 1 = 5, so the next click starts at
                ' row 5.
                CZ = i Mod (FXMQD.GridM.Rows - 1) + 1

                Exit For
            End If

            If i = FXMQD.GridM.Rows - 1 Then
                CZ = 1
            End If

        Next

    End Sub

    Private Sub ToolStripTextBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripTextBox1.Click
        ' Clicking the box clears the text and resets CZ, so the next search starts again from row
        ' 1.
        ToolStripTextBox1.Text = ""
        CZ = 1
    End Sub

    Private Sub ToolStripButton13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton13.Click
        Dim str1 As String = ToolStripTextBox2.Text
        ' The keyword is URL-encoded as UTF-8, so Chinese text and spaces survive as one query
        ' parameter. Process.Start opens the address with the system's default handler.
        str1 = System.Web.HttpUtility.UrlEncode(str1, System.Text.Encoding.UTF8)
        Process.Start("http://www.search.example/search.php?id=2&action=content&keyword=" & Trim(str1))

    End Sub

    Private Sub 插入行ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 插入行ToolStripMenuItem1.Click
        ' Rows are inserted at the selection of FFLK.BG_FL at once. Only deletion asks for
        ' confirmation.
        FFLK.BG_FL.Selection.InsertRows()
    End Sub

    Private Sub 删除行ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 删除行ToolStripMenuItem1.Click
        On Error Resume Next
        Dim iqr As Short
        ' Style 4 is Yes/No and the result 6 is Yes. Any other answer leaves the rows in place.
        iqr = MsgBox("确认要删除行吗?", 4)
        If iqr = 6 Then
            FFLK.BG_FL.Selection.DeleteByRow()
        End If

    End Sub

    Private Sub ToolStripMenuItem31_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem31.Click
        On Error Resume Next
        With FJCDJ.GridM
            ' The dialog opens only when the active cell of FJCDJ.GridM is in column 12.
            If .ActiveCell.Col = 12 Then '修改费率标识
                F_SXBDS.ShowDialog()
            End If
        End With
    End Sub

    Private Sub Grid8_ComboClick(ByVal Sender As Object, ByVal e As FlexCell.Grid.ComboClickEventArgs) Handles Grid8.ComboClick
        Dim V As Integer
        Dim vh2str As String
        ' vh2str keeps the first two characters of the chosen grade, so "二类工程" gives "二类". The
        ' update runs only for the row tagged "GCDJ" in column 3 and only for clicks in column 2.
        vh2str = Strings.Left(Grid8.Cell(Grid8.ActiveCell.Row, 2).Text, 2)
        If Trim(Grid8.Cell(Grid8.ActiveCell.Row, 3).Text) = "GCDJ" And Grid8.ActiveCell.Col = 2 Then

            If MsgBox("要批量更新项目清单中定额取费类别吗 ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                For V = 1 To FXMQD.GridM.Rows - 1

                    Dim sText As String
                    sText = FXMQD.GridM.Cell(V, 24).Text
                    ' Each of the three grade words in column 24 is replaced by the chosen one.
                    ' With "一类", the text "三类工程" becomes "一类工程".
                    sText = sText.Replace("一类", vh2str)
                    sText = sText.Replace("二类", vh2str)
                    sText = sText.Replace("三类", vh2str)
                    FXMQD.GridM.Cell(V, 24).Text = sText


                Next
            End If


        End If

    End Sub

    '工程等级的下拉选项
    Private Sub Grid8_ComboDropDown(ByVal Sender As Object, ByVal e As FlexCell.Grid.ComboDropDownEventArgs) Handles Grid8.ComboDropDown
        ' The three grade options are added only for the row whose column 3 matches Pro_GCDJ.
        If Trim(Grid8.Cell(e.Row, 3).Text) = Pro_GCDJ Then
            With Grid8.ComboBox(0)
                .Items.Add("一类工程")
                .Items.Add("二类工程")
                .Items.Add("三类工程")
            End With
        End If
    End Sub

    '工程属性：全角转半角
    Private Sub Grid8_SetCellText(ByVal Sender As Object, ByVal e As FlexCell.Grid.SetCellTextEventArgs) Handles Grid8.SetCellText
        ' Every text set in Grid8 passes through qjzbj, with the grid as sender and no event
        ' arguments.
        qjzbj(Sender, Nothing)
    End Sub

    Private Sub Grid8_OwnerDrawCell(ByVal Sender As Object, ByVal e As FlexCell.Grid.OwnerDrawCellEventArgs) Handles Grid8.OwnerDrawCell
        Try

            Dim iHeadRows As Short = 2
            ' Header rows 0 and 1, and every column but m8_Col, keep the grid's own drawing.
            ' FindNode(e.Row - 2 + 2) looks up the node keyed by the grid row itself, so row 5
            ' asks for node 5.
            If e.Row < iHeadRows Or e.Col <> m8_Col Then Exit Sub
            Dim curNode As Node = m8_Tree.FindNode(e.Row - iHeadRows + 2)
            If curNode Is Nothing Then Exit Sub
            Dim nLevel As Integer = curNode.Level - 1
            Dim linePen As New System.Drawing.Pen(Color.DarkSlateGray, 1)
            linePen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid

            Dim nIndent As Integer, j As Integer
            ' Each indent level has a guide line at x = Left + 6 + 10*nIndent. For a node with
            ' nLevel 2, lines sit at offsets 6, 16 and 26.
            For nIndent = 0 To nLevel
                If nIndent < nLevel - 1 Then ' 竖线
                    Dim bLine As Boolean = True
                    Dim pNode As Node = curNode
                    ' Climbing nLevel - 1 - nIndent parents reaches the ancestor for this indent
                    ' column. Its vertical line continues only if that ancestor has a next
                    ' sibling.
                    For j = nIndent To nLevel - 2
                        pNode = pNode.Parent
                    Next j
                    If pNode.NextNode Is Nothing Then bLine = False
                    If bLine Then '绘制竖线
                        e.Graphics.DrawLine(linePen, e.Bounds.Left + 6 + 10 * nIndent, e.Bounds.Top - 1, e.Bounds.Left + 6 + 10 * nIndent, e.Bounds.Bottom + 1)
                    End If
                ElseIf nIndent = nLevel - 1 Then
                    ' The node's own connector runs from the top to the middle of the cell. It
                    ' continues to the bottom only when a sibling follows.
                    e.Graphics.DrawLine(linePen, e.Bounds.Left + 6 + 10 * nIndent, e.Bounds.Top - 1, e.Bounds.Left + 6 + 10 * nIndent, e.Bounds.Top + e.Bounds.Height \ 2)
                    If Not (curNode.NextNode Is Nothing) Then
                        e.Graphics.DrawLine(linePen, e.Bounds.Left + 6 + 10 * nIndent, e.Bounds.Top + e.Bounds.Height \ 2, e.Bounds.Left + 6 + 10 * nIndent, e.Bounds.Bottom + 1)
                    End If
                ElseIf nIndent = nLevel Then
                    ' A line drops from the middle of the node's own column only when
                    ' VisibleNodesCount is above 1, meaning children are shown below.
                    If curNode.VisibleNodesCount > 1 Then
                        e.Graphics.DrawLine(linePen, e.Bounds.Left + 6 + 10 * nIndent, e.Bounds.Top + e.Bounds.Height \ 2, e.Bounds.Left + 6 + 10 * nIndent, e.Bounds.Bottom + 1)
                    End If
                End If
                If nLevel > 0 Then '横
                    ' The horizontal stub spans x from 10*nLevel - 4 to 10*nLevel + 6. It is drawn
                    ' at the same spot on each pass of the loop.
                    e.Graphics.DrawLine(linePen, e.Bounds.Left - 4 + 10 * nLevel, e.Bounds.Top + e.Bounds.Height \ 2, e.Bounds.Left + 6 + 10 * nLevel, e.Bounds.Top + e.Bounds.Height \ 2)
                End If
            Next nIndent
            linePen.Dispose()

            ' 绘制折叠标志
            If curNode.ChildrenCount > 0 Then
                ' The 8×8 fold box sits at Left + 2 + 10*nLevel and is centred vertically.
                ' Expanded nodes get a minus sign; collapsed nodes add a vertical bar to make a
                ' plus.
                Dim rc As Rectangle = New Rectangle(e.Bounds.Left + 2 + nLevel * 10, e.Bounds.Top + (e.Bounds.Height - 9) / 2, 8, 8)
                e.Graphics.FillRectangle(Brushes.White, rc)
                e.Graphics.DrawRectangle(Pens.Black, rc)
                If curNode.Expanded Then
                    e.Graphics.DrawLine(Pens.Black, rc.Left + 2, rc.Top + 4, rc.Right - 2, rc.Top + 4)
                Else
                    e.Graphics.DrawLine(Pens.Black, rc.Left + 2, rc.Top + 4, rc.Right - 2, rc.Top + 4)
                    e.Graphics.DrawLine(Pens.Black, rc.Left + 4, rc.Top + 2, rc.Left + 4, rc.Bottom - 2)
                End If
            End If

            ' 文本
            Dim txtCell As FlexCell.Cell = Grid8.Cell(e.Row, e.Col)
            ' The text starts 12 pixels past the indent and is centred on its measured height,
            ' plus 1 pixel.
            e.Graphics.DrawString(txtCell.Text, txtCell.Font, Brushes.Black, e.Bounds.Left + 10 * nLevel + 12, e.Bounds.Top + (e.Bounds.Height - e.Graphics.MeasureString(txtCell.Text, txtCell.Font).Height) / 2 + 1)
            ' Setting Handled stops the grid from drawing the text a second time.
            e.Handled = True ' 禁止默认文本输出

        Catch ex As Exception
            ' Any drawing error shows a message box, and it does so again on every repaint of the
            ' cell.
            MsgBox(ex.ToString)
        End Try
    End Sub

End Class
