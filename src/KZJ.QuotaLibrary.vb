' Looks up quota entries in a Jet quota-library file and shows them on this form. The library is
' the file named by DEStpath, then ComboBox1's text, then ".xdh". Dess lists name matches in
' TreeView2 as "code→name". Double-clicking a match either opens F_TQDE as a dialog or, when
' CheckBox1 is ticked, writes the quota straight into GridM on FrmMAIN's tab 3 or 4. Deglj fills
' RichTextBox4 and Grid0 with one quota's details. Handlers share CNN, RST, strSQL, dqdemc,
' TQDEMS, TQDErow and YNsrdeh, and use On Error Resume Next, so a failing statement is skipped
' rather than ending the handler.
Imports ADODB
Partial Public Class KZJ
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' s is matched against 电算号 and f against 章节 in 章节说明. k is passed to cljdj0 only after Grid0
    ''' holds the quota's resource rows. A second connection to the same file holds the section-note
    ''' recordset while RST stays open.
    ''' </summary>
    Public Sub Deglj(ByVal s As String, ByVal k As String, ByVal f As String)
        On Error Resume Next
        Dim CNNZJSM As New Connection
        Dim RSTZJSM As New Recordset
        Dim Splited() As Object
        dqdemc = ComboBox1.Text

        ' Doubling single quotes keeps the value inside the SQL literal, for example O'K becomes
        ' O''K.
        strSQL = "select * from 定额库 where 电算号='" & Replace(s, "'", "''") & "'"
        ' Closing first makes the open below always use the library currently chosen in ComboBox1.
        If CNN.State = 1 Then CNN.Close()
        CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & dqdemc & ".xdh;Jet OLEDB:Database Password=" & mGetString_mSst())
        If RST.State = 1 Then RST.Close()
        RST.Open(strSQL, CNN)
        strSQL = "select 备注 from 章节说明 where 章节='" & Replace(f, "'", "''") & "'"
        If CNNZJSM.State = 1 Then CNNZJSM.Close()
        CNNZJSM.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & dqdemc & ".xdh;Jet OLEDB:Database Password=" & mGetString_mSst())
        If RSTZJSM.State = 1 Then RSTZJSM.Close()
        RSTZJSM.Open(strSQL, CNNZJSM)

        ' This is true when at least one row matched; only the first matched row is used.
        If RST.EOF = False Or RST.BOF = False Then
            Dim zjsm As String = "该节没有说明"
            ' The placeholder text stays when the section has no row or its note is null.
            If Not RSTZJSM.EOF AndAlso Not IsDBNull(RSTZJSM.Fields("备注").Value) Then zjsm = RSTZJSM.Fields("备注").Value
            ' 工作内容 and 适用范围 are null-checked but 单位 is not; the four parts are joined with CR+LF.
            RichTextBox4.Text = "(1)工作内容：" & IIf(IsDBNull(RST.Fields("工作内容").Value), "", RST.Fields("工作内容").Value) & Chr(13) & Chr(10) & "(2)适用范围：" & IIf(IsDBNull(RST.Fields("适用范围").Value), "", RST.Fields("适用范围").Value) & Chr(13) & Chr(10) & "(3)计量单位：" & RST.Fields("单位").Value & Chr(13) & Chr(10) & "(4)节说明：" & Chr(13) & Chr(10) & zjsm

            With Grid0
                ' Redraw is paused while rows are added, and Rows = 1 keeps only the header row.
                .AutoRedraw = False : .Refresh() : .Rows = 1
                TabControl1.Visible = False : TabControl2.Visible = True
                ' The three resource fields are joined and decoded by Lglp into a comma list of
                ' alternating code and quantity. For example "A,1.5,B,[x]" yields two grid rows.
                Splited = Split(Lglp(RST.Fields("工料机1").Value & RST.Fields("工料机2").Value & RST.Fields("工料机3").Value, mGetString_NMM()), ",")
                For X = 0 To Splited.Length / 2 - 1
                    ' An empty code, such as the one left by a trailing comma, stops filling the
                    ' grid.
                    If Splited(X * 2) = "" Then Exit For
                    .AddItem("", True)
                    .Cell(X + 1, 1).Text = Splited(X * 2)
                    ' Quantities containing "[" are kept as text; others show up to three
                    ' decimals, so "1.50000" becomes "1.5".
                    If InStr(1, Splited(X * 2 + 1), "[") > 0 Then
                        .Cell(X + 1, 5).Text = Splited(X * 2 + 1)
                    Else
                        .Cell(X + 1, 5).Text = Format(CSng(Splited(X * 2 + 1)), "0.###")
                    End If
                Next
                .AutoRedraw = True : .Refresh()
            End With

            cljdj0(k)
            ' CNN and RST are closed only on the found path; otherwise they stay open until the
            ' next call closes them at the top.
            If CNN.State = 1 Then RST.Close() : CNN.Close()
        End If
        ' The section-note objects are closed whether or not the quota was found.
        If RSTZJSM.State = 1 Then RSTZJSM.Close()
        If CNNZJSM.State = 1 Then CNNZJSM.Close()
    End Sub

    Private Sub TreeView2_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView2.NodeMouseDoubleClick
        '树节点双击,工料机引入
        On Error Resume Next
        ' YNsrdeh stays False while the import runs and is set True before each exit shown here.
        YNsrdeh = False
        dqdemc = ComboBox1.Text
        Dim Y1() As String
        Dim Node0 As TreeNode = New TreeNode
        Dim Node2 As Node
        Dim bx As Boolean
        ' Only result nodes made by Dess contain "→", and Y1(0) is their quota code.
        If InStr(1, e.Node.Text, "→") Then
            Y1 = Split(e.Node.Text, "→")
            ' When unticked, TQDEMS = 1 and F_TQDE is loaded (dejz), priced (jsdj) and then shown
            ' modally.
            If CheckBox1.Checked = False Then
                TQDEMS = 1
                F_TQDE.ComboBox1.Text = ComboBox1.Text
                F_TQDE.TextBox1.Text = Y1(0)
                F_TQDE.dejz() : F_TQDE.jsdj() : F_TQDE.ShowDialog()
            Else
                TQDEMS = 2
                F_TQDE.ComboBox1.Text = ComboBox1.Text : F_TQDE.TextBox1.Text = Y1(0)
                F_TQDE.Visible = False

                If FrmMAIN.TabControl3.SelectedIndex = 3 Then
                    With GridM
                        ' Grid row r maps to tree node r + 1, so active row 5 looks up node 6.
                        ' TQDErow maps the last visible child back to a grid row by subtracting
                        ' one.
                        If .ActiveCell.Row > 1 Then
                            Node2 = M_ROOT.FindNode(.ActiveCell.Row + 1)
                            ' bx marks a row whose children have children of their own; such rows
                            ' are refused below.
                            For k = 1 To Node2.Nodes.Count()
                                If Node2.Nodes(k).Nodes.Count() > 0 Then bx = True
                            Next k
                            If bx = True Then MsgBox("当前行包含多个子节点和孙节点不能在当前行套取定额。") : YNsrdeh = True : Exit Sub
                            If .Cell(.ActiveCell.Row, 23).Text = "引用单价" Then MsgBox("当前行引用了单价，不能套定额。" & "请取消引用后再套取。") : YNsrdeh = True : Exit Sub
                            ' And binds tighter than Or, so this reads: DEMC passes on column 23,
                            ' or the row is an empty leaf with columns 3, 5, 6 and 23 all blank.
                            ' Either way the quota is saved at the active row.
                            If DEMC(.Cell(.ActiveCell.Row, 23).Text) Or _
                            (.Cell(.ActiveCell.Row, 3).Text = "") And (.Cell(.ActiveCell.Row, 5).Text = "") And (.Cell(.ActiveCell.Row, 6).Text = "") And (.Cell(.ActiveCell.Row, 23).Text = "") And Node2.ChildrenCount = 0 Then
                                TQDErow = Node2.FindLastVisibleChildNode.AbsIndex - 1
                                F_TQDE.dejz() : F_TQDE.jsdj() : F_TQDE.baocun() : dibude(.ActiveCell.Row)
                            ElseIf (Node2.ChildrenCount > 0 And DEMC(.Cell(.ActiveCell.Row + 1, 23).Text)) Or (.Cell(.ActiveCell.Row, 3).Text & .Cell(.ActiveCell.Row, 5).Text <> "" And .Cell(.ActiveCell.Row, 6).Text <> "" And .Cell(.ActiveCell.Row, 23).Text = "" And Node2.ChildrenCount = 0) Then
                                cljd(1, 0)
                                .Cell(Node2.FindLastVisibleChildNode.AbsIndex - 1, 6).SetFocus()
                                TQDErow = Node2.FindLastVisibleChildNode.AbsIndex - 1
                                F_TQDE.dejz() : F_TQDE.jsdj() : F_TQDE.baocun() : dibude(.ActiveCell.Row)
                            ElseIf Node2.ChildrenCount > 0 And .Cell(Node2.FindLastVisibleChildNode.AbsIndex - 1, 6).Text = "" Then
                                TQDErow = Node2.FindLastVisibleChildNode.AbsIndex - 1
                                .Cell(Node2.FindLastVisibleChildNode.AbsIndex - 1, 6).SetFocus()
                                F_TQDE.dejz() : F_TQDE.jsdj() : F_TQDE.baocun() : dibude(.ActiveCell.Row)
                            ' A 12-character column-5 value is handled like the filled-leaf case.
                            ElseIf .Cell(.ActiveCell.Row, 5).Text.Length = 12 Then
                                cljd(1, 0)
                                .Cell(Node2.FindLastVisibleChildNode.AbsIndex - 1, 6).SetFocus()
                                TQDErow = Node2.FindLastVisibleChildNode.AbsIndex - 1
                                F_TQDE.dejz() : F_TQDE.jsdj() : F_TQDE.baocun() : dibude(.ActiveCell.Row)
                            Else
                                F_TQDE.dejz() : F_TQDE.jsdj() : F_TQDE.baocun() : dibude(.ActiveCell.Row)
                            End If
                        End If
                    End With

                ElseIf FrmMAIN.TabControl3.SelectedIndex = 4 Then
                    With GridM
                        ' Tab 4 differs from tab 3 in four ways. It uses M_Tree2, has no row > 1
                        ' guard, saves through baocunjcdj and sets ComboBox4 to "不计费". The inner
                        ' SelectedIndex = 4 tests are always true here.
                        Node2 = M_Tree2.FindNode(.ActiveCell.Row + 1)
                        For k = 1 To Node2.Nodes.Count()
                            If Node2.Nodes(k).Nodes.Count() > 0 Then bx = True
                        Next k
                        If bx = True Then MsgBox("当前行包含多个子节点和孙节点不能在当前行套取定额。") : YNsrdeh = True : Exit Sub
                        ' The last row skips the row + 1 DEMC test because no next row exists.
                        If .ActiveCell.Row = .Rows - 1 Then
                            If DEMC(.Cell(.ActiveCell.Row, 23).Text) Or _
                            (.Cell(.ActiveCell.Row, 3).Text = "") And (.Cell(.ActiveCell.Row, 5).Text = "") And (.Cell(.ActiveCell.Row, 6).Text = "") And (.Cell(.ActiveCell.Row, 23).Text = "") And Node2.ChildrenCount = 0 Then
                                F_TQDE.dejz() : If FrmMAIN.TabControl3.SelectedIndex = 4 Then F_TQDE.ComboBox4.Text = "不计费"
                                F_TQDE.jsdj() : F_TQDE.baocunjcdj() : dibude(.ActiveCell.Row)
                            ElseIf (.Cell(.ActiveCell.Row, 3).Text & .Cell(.ActiveCell.Row, 5).Text <> "") And .Cell(.ActiveCell.Row, 6).Text <> "" And .Cell(.ActiveCell.Row, 23).Text = "" And Node2.ChildrenCount = 0 Then
                                ' Tab 4 calls cljd with 2 as its second argument where tab 3 uses
                                ' 0.
                                cljd(1, 2)
                                .Cell(Node2.FindLastVisibleChildNode.AbsIndex - 1, 6).SetFocus()
                                TQDErow = Node2.FindLastVisibleChildNode.AbsIndex - 1
                                F_TQDE.dejz() : If FrmMAIN.TabControl3.SelectedIndex = 4 Then F_TQDE.ComboBox4.Text = "不计费"
                                F_TQDE.jsdj() : F_TQDE.baocunjcdj() : dibude(.ActiveCell.Row)
                            Else
                                F_TQDE.dejz() : If FrmMAIN.TabControl3.SelectedIndex = 4 Then F_TQDE.ComboBox4.Text = "不计费"
                                F_TQDE.jsdj() : F_TQDE.baocunjcdj() : dibude(.ActiveCell.Row)
                            End If
                        Else
                            If DEMC(.Cell(.ActiveCell.Row, 23).Text) Or _
                            (.Cell(.ActiveCell.Row, 3).Text = "") And (.Cell(.ActiveCell.Row, 5).Text = "") And (.Cell(.ActiveCell.Row, 6).Text = "") And (.Cell(.ActiveCell.Row, 23).Text = "") And Node2.ChildrenCount = 0 Then
                                F_TQDE.dejz() : If FrmMAIN.TabControl3.SelectedIndex = 4 Then F_TQDE.ComboBox4.Text = "不计费"
                                F_TQDE.jsdj() : F_TQDE.baocunjcdj() : dibude(.ActiveCell.Row)
                            ElseIf (Node2.ChildrenCount > 0 And DEMC(.Cell(.ActiveCell.Row + 1, 23).Text)) Or ((.Cell(.ActiveCell.Row, 3).Text & .Cell(.ActiveCell.Row, 5).Text <> "") And .Cell(.ActiveCell.Row, 6).Text <> "" And .Cell(.ActiveCell.Row, 23).Text = "" And Node2.ChildrenCount = 0) Then
                                cljd(1, 2)
                                .Cell(Node2.FindLastVisibleChildNode.AbsIndex - 1, 6).SetFocus()
                                TQDErow = Node2.FindLastVisibleChildNode.AbsIndex - 1
                                F_TQDE.dejz() : If FrmMAIN.TabControl3.SelectedIndex = 4 Then F_TQDE.ComboBox4.Text = "不计费"
                                F_TQDE.jsdj() : F_TQDE.baocunjcdj() : dibude(.ActiveCell.Row)
                            Else
                                F_TQDE.dejz() : If FrmMAIN.TabControl3.SelectedIndex = 4 Then F_TQDE.ComboBox4.Text = "不计费"
                                F_TQDE.jsdj() : F_TQDE.baocunjcdj() : dibude(.ActiveCell.Row)
                            End If
                        End If
                    End With
                End If
            End If
        End If
        YNsrdeh = True
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '查询
        On Error Resume Next
        Call Dess()
        ' drsslx is set True even when Dess exits early on empty input.
        drsslx = True
    End Sub

    Public Sub Dess()
        On Error Resume Next
        Dim RSTq As Recordset
        Dim strSQL2 As String = ""
        Dim Node0, Node1 As TreeNode
        RSTq = New Recordset

        ' The OkCancel result is ignored; an empty keyword or the placeholder library stops the
        ' search.
        If TextBox6.Text = "" Or ComboBox1.Text = "选择定额库" Then MsgBox("请输入要查询的关键字或者选择合适的定额库", MsgBoxStyle.OkCancel + MsgBoxStyle.Information, "系统提示") : TextBox6.Select() : Exit Sub
        TreeView2.Nodes.Clear()

        ' The % wildcards make this a substring match on 名称.
        strSQL2 = "select * from 定额库 WHERE 名称 LIKE '%" & Replace(TextBox6.Text, "'", "''") & "%'"
        If CNN.State = 1 Then CNN.Close()
        CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & ComboBox1.Text & ".xdh;Jet OLEDB:Database Password=" & mGetString_mSst())
        If RSTq.State = 1 Then RSTq.Close()
        RSTq.Open(strSQL2, CNN)

        While Not RSTq.EOF
            ' The "电算号→名称" text is what the double-click handler splits on "→".
            Node0 = TreeView2.Nodes.Add(RSTq.Fields("电算号").Value() & "→" & RSTq.Fields("名称").Value())
            RSTq.MoveNext()
        End While
        RSTq.Close()
        CNN.Close()
    End Sub

    Private Sub TextBox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Enter runs the same search as the button.
            Button1.PerformClick()
        End If
    End Sub

    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        ' The selected ComboBox3 item is used as the table name.
        On Error Resume Next '取清单项目
        Dim RST15 As Recordset
        RST15 = New Recordset
        Dim strQDSQL As String = ""
        Dim Node, Node0 As TreeNode

        strQDSQL = "Select * from " & ComboBox3.Text
        ' CNNQD must already be open, or the tree is left unchanged.
        If CNNQD.State = 0 Then Exit Sub
        RST15.Open(strQDSQL, CNNQD)
        If RST15.State = 0 Then Exit Sub
        TreeView1.Nodes.Clear()
        While Not RST15.EOF
            ' Rows with an empty 编码 become top-level nodes, and later rows nest under the latest
            ' one. For example ("",A), ("01",B), ("",C) gives A containing B, then C.
            If RST15.Fields("编码").Value = "" Then
                Node = TreeView1.Nodes.Add(RST15.Fields("名称").Value)
            Else
                Node0 = Node.Nodes.Add(RST15.Fields("名称").Value)
            End If
            RST15.MoveNext()
        End While
        RST15.Close()
    End Sub
End Class
