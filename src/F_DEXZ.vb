' Lets the user browse the entries of a chosen library, view their notes and resource breakdown,
' and collect picked entries for another form. The tree comes from a saved XML file, from database
' queries for 补充定额, or from a name search, and the cs flag records which of these layouts is
' shown. Clicks fill Grid3 through deglj, and double-clicks append rows to Grid4, which always
' keeps a blank row at the bottom. Button2 or Button3 then hands the picks to F_TQDE or F_DENC.
' Each query opens the shared CNN connection and RST recordset and closes them again when it is
' done.
Imports System.Xml
Public Class F_DEXZ
    Dim xmldoc As New XmlDocument()

    Dim nd As XmlNode = Nothing
    Dim ndx As XmlNode = Nothing
    ''' <summary>
    ''' True after a search has replaced the tree with a flat result list, so entries sit at level
    ''' 1. False for the chapter tree, where entries sit at level 2. Changing the library resets it.
    ''' </summary>
    Public cs As Boolean = False
    ''' <summary>
    ''' Working references to the node currently being added at each tree level while a tree is
    ''' built.
    ''' </summary>
    Dim tvRoot As TreeNode
    Dim tvNode As TreeNode
    Dim tvNode1 As TreeNode
    ''' <summary>
    ''' Errors are ignored, so the form still opens when the main grid or a library file is missing.
    ''' The tree is loaded from the first library row of FrmMAIN.Grid3 before the drop-down list is
    ''' filled.
    ''' </summary>
    Public Sub New()
        ' 此调用是设计器所必需的。
        On Error Resume Next
        InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。
        ComboBox1.Text = FrmMAIN.Grid3.Cell(1, 1).Text
        Me.jzzj()
        With FrmMAIN.Grid3
            For i = 1 To .Rows - 1
                Me.ComboBox1.Items.Add(.Cell(i, 1).Text)
            Next i
        End With
        ' Grid3 lists the resources of the entry last shown: code, name, quantity and unit. A
        ' zero-width column 0 hides the row header, and Locked keeps the grid read-only.
        With Grid3
            .BackColor1 = Color.FromArgb(231, 235, 247)
            .BackColor2 = Color.FromArgb(239, 243, 255)
            .GridColor = Color.FromArgb(148, 190, 231)
            .SelectionBorderColor = Color.FromArgb(28, 68, 230)
            .BackColorSel = Color.FromArgb(220, 240, 238)
            .BackColorFixedSel = Color.FromArgb(173, 230, 239)
            .SelectionMode = FlexCell.SelectionModeEnum.FullColumn
            .Locked = True
            .Column(0).Width = 0
            .Column(1).Width = 50
            .Column(2).Width = 228
            .Column(3).Width = 70
            .Column(4).Width = 50
            .Column(3).Alignment = FlexCell.AlignmentEnum.flexAlignRightCenter
            .Column(4).Alignment = FlexCell.AlignmentEnum.flexAlignRightCenter
            .Cell(0, 1).Text = "电算号"
            .Cell(0, 2).Text = "工料机名称"
            .Cell(0, 3).Text = "耗量"
            .Cell(0, 4).Text = "单位"
            .Cols = 5

        End With
        ' Grid4 holds the picked entries as a check box, code, name and coefficient. Its rows are
        ' appended only by the tree double-click handler.
        With Grid4
            .BackColor1 = Color.FromArgb(231, 235, 247)
            .BackColor2 = Color.FromArgb(239, 243, 255)
            .GridColor = Color.FromArgb(148, 190, 231)
            .SelectionBorderColor = Color.FromArgb(28, 68, 230)
            .BackColorSel = Color.FromArgb(220, 240, 238)
            .BackColorFixedSel = Color.FromArgb(173, 230, 239)
            .Column(0).Width = 0
            .Column(1).Width = 40
            .Column(2).Width = 50
            .Column(3).Width = 260
            .Column(4).Width = 60
            .Column(5).Visible = False
            .Cell(0, 1).Text = "选择"
            .Cell(0, 2).Text = "定额号"
            .Cell(0, 3).Text = "定额名称"
            .Cell(0, 4).Text = "耗量系数"
            .Cols = 5
            .Column(1).CellType = FlexCell.CellTypeEnum.CheckBox
            .Column(2).Alignment = FlexCell.AlignmentEnum.flexAlignRightCenter
            .Column(4).Alignment = FlexCell.AlignmentEnum.flexAlignRightCenter

        End With
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Reloading the tree and clearing cs puts clicks back into chapter mode, where entries are
        ' read at level 2.
        Me.jzzj()
        Me.cs = False
    End Sub

    ''' <summary>
    ''' For 補充定額-style input the tree is built from the database, and for every other library it is
    ''' loaded from "&lt;library&gt;TreeView.xml" under the startup path.
    ''' </summary>
    Public Sub jzzj()
        On Error Resume Next
        Dim RST As New ADODB.Recordset
        TreeView1.Nodes.Clear()
        If ComboBox1.Text = "补充定额" Then
            ' The 补充定额 tree has three levels: a root named after the library, one child per other
            ' library in FrmMAIN.Grid3, and under each child the entries whose 章节 equals that
            ' library name.
            tvRoot = TreeView1.Nodes.Add(ComboBox1.Text)
            If CNN.State = ADODB.ObjectStateEnum.adStateOpen Then CNN.Close()
            CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & ComboBox1.Text & ".xdh;Jet OLEDB:Database Password=" & mGetString_mSst())
            With FrmMAIN.Grid3
                For i = 1 To .Rows - 1
                    If .Cell(i, 1).Text <> "补充定额" Then
                        tvNode = tvRoot.Nodes.Add(.Cell(i, 1).Text)
                        strSQL = "Select 电算号,名称 from 定额库 where 章节='" & Replace(.Cell(i, 1).Text, "'", "''") & "'"
                        ' One recordset is reused for every library, so it must be closed before
                        ' the next query opens it.
                        If RST.State = ADODB.ObjectStateEnum.adStateOpen Then RST.Close()
                        RST.Open(strSQL, CNN)
                        While Not RST.EOF
                            ' Node text is "code→name", and the click and double-click handlers
                            ' split on → to recover the code.
                            tvNode1 = tvNode.Nodes.Add(RST.Fields("电算号").Value & "→" & RST.Fields("名称").Value)
                            RST.MoveNext()
                        End While
                        RST.Close()
                    End If

                Next
            End With
            CNN.Close()
            TreeView1.ExpandAll()

            ' Leaving here keeps the XML loader below from replacing the tree just built.
            Exit Sub
        End If


        TreeViewDataAccess.LoadTreeViewData(TreeView1, Application.StartupPath & "\定额库\data\" & ComboBox1.Text & "TreeView.xml")

    End Sub

    ''' <summary>
    ''' Sends every checked Grid4 row to F_TQDE, recalculates there, and closes this form.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        On Error Resume Next
        Dim ik, kkk As Integer
        With F_TQDE.Grid1
            .AutoRedraw = False
            .Refresh()
            ' Resets F_TQDE.Grid1 to its header plus one cleared row before refilling it.
            .Rows = 2
            .Range(1, 1, 1, 14).ClearAll()
            kkk = 0
            ' The loop stops at Rows - 2 to skip the blank row that the double-click handler
            ' always keeps last.
            For ik = 1 To Grid4.Rows - 2
                If Grid4.Cell(ik, 1).Text = "1" Then
                    kkk = kkk + 1
                    F_TQDE.ComboBox1.Text = Me.ComboBox1.Text
                    F_TQDE.TextBox1.Text = Grid4.Cell(ik, 2).Text
                    ' DEXS is set to the row's coefficient before each load, so the load for that
                    ' row sees its own value.
                    DEXS = Grid4.Cell(ik, 4).Text
                    ' The first checked row loads through dejz, which reads TextBox1, and each
                    ' later row through dejza with its code passed in. For example, with rows 1
                    ' and 3 checked, dejz runs for row 1, dejza runs for row 3, and kkk ends at 2.
                    If kkk = 1 Then
                        F_TQDE.dejz()

                    ElseIf kkk > 1 Then
                        F_TQDE.dejza(Grid4.Cell(ik, 2).Text)

                    End If
                End If
            Next
            If FrmMAIN.CheckBox5.Checked Then
                ' Button12 is pressed only when the FrmMAIN option is on and at least two entries
                ' were sent.
                If kkk > 1 Then F_TQDE.Button12.PerformClick()
            End If
            F_TQDE.jsdj()
            .AutoRedraw = True
            .Refresh()
        End With

        ' Records the library the entries came from.
        dqdemc = Me.ComboBox1.Text
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Opens a new F_DENC with the codes of Grid4 rows 1 and 2, both from the current library,
    ''' whatever their check boxes hold. This form closes once that dialog returns.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        On Error Resume Next
        Dim FK As New F_DENC
        FK.TextBox4.Text = Me.ComboBox1.Text
        FK.TextBox5.Text = Grid4.Cell(1, 2).Text
        FK.TextBox6.Text = Me.ComboBox1.Text
        FK.TextBox7.Text = Grid4.Cell(2, 2).Text
        FK.dejz()
        FK.dejza()
        FK.ShowDialog()
        Me.Close()
        Me.Dispose()
    End Sub
    ''' <summary>
    ''' Fills the default F_DENC instance from the checked rows, passing code and name. The first
    ''' checked row fills TextBox4/5 and calls dejz. Each later row overwrites TextBox6/7 and calls
    ''' dejza, so with three checked rows the third one is left in TextBox6/7.
    ''' </summary>
    Sub aa()
        On Error Resume Next
        k = 0

        For i = 1 To Grid4.Rows - 1
            If Grid4.Cell(i, 1).Text = "1" Then
                k = k + 1
                If k = 1 Then
                    F_DENC.TextBox4.Text = Grid4.Cell(i, 2).Text
                    F_DENC.TextBox5.Text = Grid4.Cell(i, 3).Text
                    F_DENC.dejz()

                ElseIf Val(k) > 1 Then
                    F_DENC.TextBox6.Text = Grid4.Cell(i, 2).Text
                    F_DENC.TextBox7.Text = Grid4.Cell(i, 3).Text
                    F_DENC.dejza()
                End If
            End If
        Next
        F_DENC.ShowDialog()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Call demhsh()
        ' cs is set only when text was entered, because demhsh leaves the tree untouched when the
        ' box is empty.
        If TextBox1.Text <> "" Then cs = True
    End Sub

    ''' <summary>
    ''' Replaces the tree with a single root holding every entry whose name contains the keyword.
    ''' The results therefore sit at level 1, which cs mode expects.
    ''' </summary>
    Sub demhsh()
        On Error Resume Next
        Dim RST As New ADODB.Recordset
        Dim strSQL As String = ""
        If TextBox1.Text = "" Then
            MsgBox("请输入要查询的关键字", 65, "系统提示")
            TextBox1.Select()
            Exit Sub
        End If
        ' Quotes are doubled so a keyword containing an apostrophe still forms valid SQL. The % on
        ' both sides matches the keyword anywhere in the name, so "ab" matches "xaby".
        strSQL = "Select 电算号,名称 from  定额库 WHERE " & "名称 LIKE " & "'%" & Replace(TextBox1.Text, "'", "''") & "%'"
        If CNN.State = ADODB.ObjectStateEnum.adStateOpen Then CNN.Close()
        CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & ComboBox1.Text & ".xdh;Jet OLEDB:Database Password=" & mGetString_mSst())
        If RST.State = ADODB.ObjectStateEnum.adStateOpen Then RST.Close()
        RST.Open(strSQL, CNN)
        TreeView1.Nodes.Clear()
        tvRoot = TreeView1.Nodes.Add("定额搜索")
        While Not RST.EOF
            tvNode = tvRoot.Nodes.Add(RST.Fields("电算号").Value & "→" & RST.Fields("名称").Value)
            RST.MoveNext()
        End While
        RST.Close()
        CNN.Close()
        tvRoot.ExpandAll()
    End Sub

    Private Sub 删除该行ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 删除该行ToolStripMenuItem.Click
        With Grid4
            ' Removes the selected rows from Grid4.
            .Selection.DeleteByRow()
        End With
    End Sub

    Private Sub F_DEXZ_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Me.Dispose()
    End Sub

    Private Sub Grid4_CellChange(ByVal Sender As Object, ByVal e As FlexCell.Grid.CellChangeEventArgs) Handles Grid4.CellChange
        With Sender
            ' Each edited Grid4 cell is passed through ToDBC and written back in place.
            .ActiveCell.Text = ToDBC(.ActiveCell.Text)
        End With
    End Sub

    Private Sub TreeView1_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick
        On Error Resume Next
        If ComboBox1.Text = "补充定额" Then
            ' In the 补充定额 tree, entries are at level 2 and their parent's text is a library name.
            ' That name goes to deglj as dek, so names and units are looked up in that library's
            ' database.
            If e.Node.Level = 2 Then
                Dim ss() As String = e.Node.Text.Split("→")
                deglj(Trim(ss(0)), e.Node.Parent.Text)
                TabControl1.SelectTab(2)
            End If
            Exit Sub
        End If
        ' In search mode, entries are the level-1 nodes directly under the search root.
        If cs Then
            If e.Node.Level = 1 Then
                Dim ss() As String = e.Node.Text.Split("→")
                deglj(Trim(ss(0)), ComboBox1.Text)
                TabControl1.SelectTab(2)
                Label2.Text = e.Node.Text
            End If
            Exit Sub
        End If

        If cs = False Then
            Select Case e.Node.Level
                Case 0
                    ' A chapter node loads two RTF files named after the chapter: one from the 章说明
                    ' folder and one from the 工程量计算规则 folder of the library.
                    RichTextBoxPrintCtrl1.LoadFile(Application.StartupPath & "\定额库\" & ComboBox1.Text & "\章说明\" & e.Node.Text & ".rtf", RichTextBoxStreamType.RichText)
                    RichTextBoxPrintCtrl3.LoadFile(Application.StartupPath & "\定额库\" & ComboBox1.Text & "\工程量计算规则\" & e.Node.Text & ".rtf", RichTextBoxStreamType.RichText)
                    TabControl1.SelectTab(0)
                Case 1
                    ' The section key is the text before the first "、", so a node "A、B" is looked
                    ' up as "A".
                    Dim s() As String = e.Node.Text.Split("、")
                    strSQL = "select 备注 from 章节说明 where 章节=" & "'" & Replace(s(0), "'", "''") & "'"
                    If CNN.State = ADODB.ObjectStateEnum.adStateOpen Then CNN.Close()
                    CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & ComboBox1.Text & ".xdh;Jet OLEDB:Database Password=" & mGetString_mSst())
                    If RST.State = ADODB.ObjectStateEnum.adStateOpen Then RST.Close()
                    RST.Open(strSQL, CNN)
                    ' A missing or null note shows the placeholder text instead.
                    RichTextBoxPrintCtrl2.Text = "该节没有说明"
                    RichTextBoxPrintCtrl2.Text = IIf(IsDBNull(RST.Fields("备注").Value), "该节没有说明", RST.Fields("备注").Value)
                    RST.Close()
                    CNN.Close()
                    TabControl1.SelectTab(1)
                    Label2.Text = e.Node.Text
                ' An entry node shows its breakdown and also loads its parent section's note. It
                ' stays on the breakdown tab.
                Case 2
                    Dim ss() As String = e.Node.Text.Split("→")
                    deglj(Trim(ss(0)), ComboBox1.Text)
                    TabControl1.SelectTab(2)
                    Dim s() As String = e.Node.Parent.Text.Split("、")
                    strSQL = "select 备注 from 章节说明 where 章节=" & "'" & Replace(s(0), "'", "''") & "'"
                    If CNN.State = ADODB.ObjectStateEnum.adStateOpen Then CNN.Close()
                    CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & ComboBox1.Text & ".xdh;Jet OLEDB:Database Password=" & mGetString_mSst())
                    If RST.State = ADODB.ObjectStateEnum.adStateOpen Then RST.Close()
                    RST.Open(strSQL, CNN)
                    RichTextBoxPrintCtrl2.Text = "该节没有说明"
                    RichTextBoxPrintCtrl2.Text = IIf(IsDBNull(RST.Fields("备注").Value), "该节没有说明", RST.Fields("备注").Value)
                    RST.Close()
                    CNN.Close()
                    Label2.Text = e.Node.Text
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Fills Grid3 for the entry with code sss. The entry row is read from the ComboBox1 library,
    ''' but resource names and units are read from the dek library.
    ''' </summary>
    Private Sub deglj(ByVal sss As String, ByVal dek As String)
        On Error Resume Next

        strSQL = "select 除数,单位,工料机1,工料机2,工料机3 from  定额库 where 电算号=" & "'" & Replace(sss, "'", "''") & "'"
        If CNN.State = ADODB.ObjectStateEnum.adStateOpen Then CNN.Close()
        CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & ComboBox1.Text & ".xdh;Jet OLEDB:Database Password=" & mGetString_mSst())
        If RST.State = ADODB.ObjectStateEnum.adStateOpen Then RST.Close()
        RST.Open(strSQL, CNN)

        Grid3.AutoRedraw = False

        With Grid3
            .Refresh()
            ' Rows = 1 leaves only the header before the new rows are added.
            .Rows = 1
            Dim SSS1() As String
            ' The three resource fields are joined before Lglp, and the comma-split result is read
            ' as alternating code and quantity items.
            SSS1 = Split(Lglp(RST.Fields("工料机1").Value & RST.Fields("工料机2").Value & RST.Fields("工料机3").Value, mGetString_NMM()), ",")
            ' Six items give x = 0 to 2, which makes three rows, with codes at even indexes and
            ' quantities at odd ones.
            For x = 0 To SSS1.Length / 2 - 1
                .AddItem("")
                .Cell(x + 1, 1).Text = SSS1(x * 2)
                If ComboBox1.Text = "浙江市政" Or ComboBox1.Text = "浙江建筑" Then
                    ' For these two libraries the stored quantity is shown times 100 with two
                    ' decimals, so 0.0123 becomes "1.23".
                    .Cell(x + 1, 3).Text = Format(CSng(Val(SSS1(x * 2 + 1)) * 100), "0.00")
                Else
                    .Cell(x + 1, 3).Text = SSS1(x * 2 + 1)
                End If

            Next
            ' Appends the divisor and unit to Label2, replacing any earlier measurement text.
            Label2.Text = Split(Label2.Text, "   计量：")(0) & "   计量：" & RST.Fields("除数").Value & RST.Fields("单位").Value

        End With
        RST.Close()
        CNN.Close()
        ' Names are filled in a second pass after the first connection closes, because each lookup
        ' reopens CNN on the dek database.
        For i = 1 To Grid3.Rows - 1
            ' The value DM.gljfl returns for the code chooses 材料库 or 机械库. Any other value leaves
            ' the name and unit blank.
            Select Case DM.gljfl(Grid3.Cell(i, 1).Text)

                Case 10, 20, 21, 22, 23, 24, 50
                    strSQL = "select 名称,规格,单位 from  材料库   where   电算号=" & "'" & Replace(Trim(Grid3.Cell(i, 1).Text), "'", "''") & "'"
                    If CNN.State = ADODB.ObjectStateEnum.adStateOpen Then CNN.Close()
                    CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & dek & ".xdh;Jet OLEDB:Database Password=" & mGetString_mSst())
                    If RST.State = ADODB.ObjectStateEnum.adStateOpen Then RST.Close()
                    RST.Open(strSQL, CNN)
                    ' The spec is appended after a space. A null spec leaves only the trailing
                    ' space.
                    Grid3.Cell(i, 2).Text = RST.Fields("名称").Value & " " & IIf(IsDBNull(RST.Fields("规格").Value), "", RST.Fields("规格").Value)

                    Grid3.Cell(i, 4).Text = RST.Fields("单位").Value
                    RST.Close()
                    CNN.Close()

                Case 30, 31, 32, 33
                    strSQL = "select 名称,规格,单位 from  机械库   where   电算号=" & "'" & Replace(Trim(Grid3.Cell(i, 1).Text), "'", "''") & "'"
                    If CNN.State = ADODB.ObjectStateEnum.adStateOpen Then CNN.Close()
                    CNN.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & DEStpath & dek & ".xdh;Jet OLEDB:Database Password=" & mGetString_mSst())
                    If RST.State = ADODB.ObjectStateEnum.adStateOpen Then RST.Close()
                    RST.Open(strSQL, CNN)
                    Grid3.Cell(i, 2).Text = RST.Fields("名称").Value & " " & IIf(IsDBNull(RST.Fields("规格").Value), "", RST.Fields("规格").Value)
                    Grid3.Cell(i, 4).Text = RST.Fields("单位").Value
                    RST.Close()
                    CNN.Close()
            End Select
        Next
        Grid3.AutoRedraw = True
        Grid3.Refresh()
    End Sub


    Private Sub TreeView1_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseDoubleClick
        On Error Resume Next
        ' The level tested matches where entries sit: level 1 after a search, and level 2 in both
        ' the chapter tree and the 补充定额 tree.
        If (e.Node.Level = 1 And cs = True) Or (e.Node.Level = 2 And cs = False) Then
            Dim ss() As String
            ss = e.Node.Text.Split("→")
            With Grid4
                ' Writes into the current blank last row with the check set and coefficient 1,
                ' then AddItem appends a fresh blank row, so Grid4 always ends with one empty row.
                .Cell(.Rows - 1, 1).Text = 1
                .Cell(.Rows - 1, 2).Text = ss(0)
                .Cell(.Rows - 1, 3).Text = ss(1)
                .Cell(.Rows - 1, 3).WrapText = True
                .Row(.Rows - 1).AutoFit()
                .Cell(.Rows - 1, 4).Text = 1
                .AddItem("")

            End With

        End If
    End Sub


    Private Sub Grid4_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Grid4.Click
        ' Clicking a Grid4 row reloads Grid3 for that row's code in the current library. The blank
        ' last row passes an empty code.
        deglj(Grid4.Cell(Grid4.ActiveCell.Row, 2).Text, ComboBox1.Text)
    End Sub

    Private Sub RichTextBoxPrintCtrl1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles RichTextBoxPrintCtrl1.KeyDown, RichTextBoxPrintCtrl3.KeyDown, RichTextBoxPrintCtrl2.KeyDown

        ' Ctrl+C is swallowed in the three note boxes, so their text cannot be copied with the
        ' keyboard.
        If e.Control And e.KeyCode = Keys.C Then
            e.Handled = True
        End If

    End Sub

    Private Sub Grid3_KeyDown(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Grid3.KeyDown
        ' Ctrl+C is also swallowed in Grid3.
        If e.Control And e.KeyCode = Keys.C Then
            e.Handled = True
        End If
    End Sub

End Class
