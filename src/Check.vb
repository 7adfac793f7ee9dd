' Validates the open bill grid and material grid against a set of rules, lists every offending row
' in a two-level result grid, and decides whether the generate button may be used. Load hides the
' level column, sets the owner-draw mode the tree needs, and pre-ticks the rule lists from the
' project type and area code. Button2_Click clears the results, runs each ticked rule and appends
' a header row plus one row per hit, then calls tree() so the tree exists before any cell is
' drawn. Grid1_OwnerDrawCell and Grid1_Click read that tree to draw connector lines and fold
' groups, and a click jumps the bill grid to the reported source row. Button1 appears only when no
' blocking rule fired, and it hands off to the tender form.
Imports FlexCell
Public Class Check
    Dim i As Integer
    Dim intCurrentRow As Integer, intChildrenCount As Integer, intPrevChildrenCount As Integer


    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The rule-selection page is at tab index 1. Button2_Click switches to tab 0 once results
        ' exist, and Load selects index 1 again.
        Me.TabControl1.SelectTab(1)

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub Check_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Any runtime error is skipped and execution resumes at the following statement, so a
        ' missing layout file or item index does not stop the form from opening.
        On Error Resume Next
        TabControl1.SelectTab(1)
        With Grid1
            ' The layout file supplies the result grid's columns: 1 is the level, 2 is the source
            ' row in the bill grid, 3 is the sequence text and 4 is the name text.
            .OpenFile(Application.StartupPath + "\FLEXGRID\DEAF\" & "检查.FLX")
            If RunOnVista Then
                .FixedRowColStyle = CType(2, FlexCell.FixedRowColStyleEnum)
            End If
            ' Column 1 holds only the level number (1 for a rule header, 2 for an item) that
            ' tree() reads, so it is hidden from the user.
            .Column(1).Visible = False
            ' Only the fixed header row is kept. Results are appended later with AddItem.
            .Rows = 1
            ' OwnerDraw makes Grid1_OwnerDrawCell paint the tree lines and the +/- boxes.
            .DrawMode = FlexCell.DrawModeEnum.OwnerDraw
        End With

        ' ZT_PType picks the default ticks and the caption of Button1. Button1_Click compares that
        ' caption to choose the form type, so these strings must match the ones tested there.
        Select Case ZT_PType
            Case 1
                Button1.Visible = False
            Case 2 ''招标清单
                CheckedListBox2.SetItemChecked(0, True)
                CheckedListBox2.SetItemChecked(1, True)
                CheckedListBox2.SetItemChecked(2, True)
                CheckedListBox2.SetItemChecked(3, True)
                CheckedListBox2.SetItemChecked(4, True)
                ' Int truncates the area code before comparing. Area 71 gets the XML caption and
                ' ticks CheckedListBox3 items 0 to 6, while the other branches untick item 4 and
                ' tick item 7.
                Select Case Int(ZT_AreaID)
                    Case 71
                        Button1.Text = "生成安吉XML招标清单"
                        CheckedListBox3.SetItemChecked(0, True)
                        CheckedListBox3.SetItemChecked(1, True)
                        CheckedListBox3.SetItemChecked(2, True)
                        CheckedListBox3.SetItemChecked(3, True)
                        CheckedListBox3.SetItemChecked(4, True)
                        CheckedListBox3.SetItemChecked(5, True)
                        CheckedListBox3.SetItemChecked(6, True)
                    Case 54, 78, 79, 49, 33, 80, 56, 73, 108, 116, 118
                        Button1.Text = "生成招标清单"
                        CheckedListBox3.SetItemChecked(0, True)
                        CheckedListBox3.SetItemChecked(1, True)
                        CheckedListBox3.SetItemChecked(2, True)
                        CheckedListBox3.SetItemChecked(3, True)
                        CheckedListBox3.SetItemChecked(4, False)
                        CheckedListBox3.SetItemChecked(7, True)
                    Case Else
                        Button1.Text = "生成招标项目"
                        CheckedListBox3.SetItemChecked(0, True)
                        CheckedListBox3.SetItemChecked(1, True)
                        CheckedListBox3.SetItemChecked(2, True)
                        CheckedListBox3.SetItemChecked(3, True)
                        CheckedListBox3.SetItemChecked(4, False)
                        CheckedListBox3.SetItemChecked(7, True)
                End Select
            Case 3 ''投标清单
                Select Case Int(ZT_AreaID)
                    Case 71
                        Button1.Text = "生成安吉XML投标清单"
                        CheckedListBox3.SetItemChecked(0, True)
                        CheckedListBox3.SetItemChecked(1, True)
                        CheckedListBox3.SetItemChecked(2, True)
                        CheckedListBox3.SetItemChecked(3, True)
                        CheckedListBox3.SetItemChecked(5, True)
                    Case Else
                        Button1.Text = "生成组价文件"
                        CheckedListBox3.SetItemChecked(0, True)
                        CheckedListBox3.SetItemChecked(1, True)
                        CheckedListBox3.SetItemChecked(2, True)
                        CheckedListBox3.SetItemChecked(3, True)
                        CheckedListBox3.SetItemChecked(7, True)
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Runs every ticked rule over FXMQD.GridM (and FCLK.GRID1 for material rules). Each rule adds
    ''' an orange header row the first time it finds a hit and then one level-2 row per hit.
    ''' DZCHECKED counts the rules that found something among those that block generation.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        On Error Resume Next
        Dim myNode As Node

        Dim intCount As Int16 = 0
        ' DZCHECKED is reset here and tested at the end. Only the CheckedListBox3 rules, the
        ' asterisk rule and, for area 71, the duplicate-code rule add to it. The other rules
        ' report without blocking.
        DZCHECKED = 0
        If ZT_PType = 2 Then
            MsgBox("招标清单必须在分部和清单前面填写序号，否则清单将不导出。可以填写第一个序号然后使用右键：填充序号。")
        End If

        ' For the listed areas these ticks are forced on each run and override what the user
        ' unticked.
        Select Case Int(ZT_AreaID)
            Case 33, 29, 49, 56, 55, 57, 66, 69, 71, 74, 54, 78, 79, 80, 73, 108, 116, 118
                CheckedListBox3.SetItemChecked(0, True)
                CheckedListBox3.SetItemChecked(1, True)
                CheckedListBox3.SetItemChecked(2, True)
                CheckedListBox3.SetItemChecked(3, True)
                CheckedListBox3.SetItemChecked(7, True)
        End Select

        ' Item 4 (the required-code rule) runs only for area 71. It is unticked for every other
        ' area, even after "check all".
        Select Case Int(ZT_AreaID)
            Case 71 ''安吉
                CheckedListBox3.SetItemChecked(4, True)
                CheckedListBox3.SetItemChecked(5, True)
                CheckedListBox3.SetItemChecked(6, True)
            Case Else
                CheckedListBox3.SetItemChecked(4, False)
        End Select

        With FXMQD.GridM
            ' Clearing to the header row first keeps results from earlier runs out of the tree.
            Grid1.Rows = 1
            ' intRowIndex marks where the current rule's rows start. Each rule that de-duplicates
            ' resets it when it adds its header, so the Appear scan looks only at that rule's own
            ' rows.
            Dim intRowIndex As Int16 = Grid1.Rows + 1
            If CheckedListBox1.GetItemChecked(0) = True Then
                Dim intNum1 As Int16 = 0
                For k = 2 To .Rows - 1
                    ' Data rows start at 2 in the bill grid. Rows for which DEMC returns True and
                    ' whose quantity in column 12 reads as 0 are reported.
                    If DEMC(.Cell(k, 23).Text) And .Cell(k, 12).DoubleValue = 0 Then
                        If intNum1 = 0 Then
                            ' A header row has level 1 and empty columns 2 and 3. The empty column
                            ' 2 is also what stops Grid1_Click from navigating when a header is
                            ' clicked.
                            Grid1.AddItem(1 & vbTab & vbTab & vbTab & "定额工程量=0", True)
                            Grid1.Range(Grid1.Rows - 1, 1, Grid1.Rows - 1, 4).BackColor = Color.Orange
                            intNum1 = 1
                        End If
                        ' An item row has level 2, the bill grid row number, the sequence text
                        ' from column 3 and the name from column 6.
                        Grid1.AddItem(2 & vbTab & k & vbTab & .Cell(k, 3).Text & vbTab & .Cell(k, 6).Text, True)
                    End If
                Next
            End If
            If CheckedListBox1.GetItemChecked(1) = True Then
                Dim intNum1 As Int16 = 0
                For k = 2 To .Rows - 1
                    ' Flags DEMC rows whose column 24 is empty.
                    If DEMC(.Cell(k, 23).Text) And .Cell(k, 24).Text = "" Then
                        If intNum1 = 0 Then
                            Grid1.AddItem(1 & vbTab & vbTab & vbTab & "定额未取费", True)
                            Grid1.Range(Grid1.Rows - 1, 1, Grid1.Rows - 1, 4).BackColor = Color.Orange
                            intNum1 = 1
                        End If
                        Grid1.AddItem(2 & vbTab & k & vbTab & .Cell(k, 3).Text & vbTab & .Cell(k, 6).Text, True)
                    End If
                Next
            End If
            '1：重复编号
            If CheckedListBox2.GetItemChecked(0) = True Then
                Dim intNum1 As Int16 = 0
                Dim strSour As String = ""
                Dim intRowIndexSour As Int16 = 0
                ' For each non-DEMC row that has a code in column 5, the rows below are searched
                ' for the same trimmed code. With the code at rows 5, 9 and 14, the pairs 5/9 and
                ' 9/14 are reported, so row 9 appears twice.
                For k = 2 To .Rows - 1
                    If Not DEMC(.Cell(k, 23).Text) And .Cell(k, 5).Text <> "" Then
                        strSour = .Cell(k, 5).Text.Trim
                        intRowIndexSour = 0
                        For l = k + 1 To .Rows - 1
                            If .Cell(l, 5).Text.Trim = strSour Then
                                If intNum1 = 0 Then
                                    Grid1.AddItem(1 & vbTab & vbTab & vbTab & "清单编号重复", True)
                                    Grid1.Range(Grid1.Rows - 1, 1, Grid1.Rows - 1, 4).BackColor = Color.Orange
                                    intNum1 = 1
                                End If
                                Grid1.AddItem(2 & vbTab & k & vbTab & .Cell(k, 3).Text & vbTab & .Cell(k, 6).Text, True)
                                Grid1.AddItem(2 & vbTab & l & vbTab & .Cell(l, 3).Text & vbTab & .Cell(l, 6).Text, True)
                                ' Only the first later match is reported for each source row.
                                ' Further repeats are caught when the outer loop reaches the
                                ' matched row.
                                Exit For
                            End If
                        Next
                    End If
                Next
                ' Duplicate codes block generation only for area 71. ZT_AreaID is compared here as
                ' the string "71".
                If ZT_AreaID = "71" And intNum1 = 1 Then
                    DZCHECKED = DZCHECKED + 1
                End If
            End If
            '2：清单单位未写
            If CheckedListBox2.GetItemChecked(1) = True Then
                Dim intNum1 As Int16 = 0
                For k = 2 To .Rows - 1
                    If Not DEMC(.Cell(k, 23).Text) And .Cell(k, 5).Text <> "" Then
                        If .Cell(k, 10).Text = "" Then
                            If intNum1 = 0 Then
                                Grid1.AddItem(1 & vbTab & vbTab & vbTab & "清单单位未写", True)
                                Grid1.Range(Grid1.Rows - 1, 1, Grid1.Rows - 1, 4).BackColor = Color.Orange
                                intNum1 = 1
                            End If
                            Grid1.AddItem(2 & vbTab & k & vbTab & .Cell(k, 3).Text & vbTab & .Cell(k, 6).Text, True)
                        End If
                    End If
                Next
            End If

            If CheckedListBox2.GetItemChecked(2) = True Then
                Dim intNum1 As Int16 = 0
                For k = 2 To .Rows - 1
                    If Not DEMC(.Cell(k, 23).Text) And .Cell(k, 10).Text.Trim <> "" Then
                        ' A non-DEMC row with a unit counts as a bill item when its code is 12
                        ' characters long or its sequence text is filled in. It is then flagged if
                        ' its quantity reads as 0.
                        If .Cell(k, 5).Text.Length = 12 Or .Cell(k, 3).Text.Trim <> "" Then
                            If .Cell(k, 12).DoubleValue = 0 Then
                                If intNum1 = 0 Then
                                    Grid1.AddItem(1 & vbTab & vbTab & vbTab & "清单工程量=0", True)
                                    Grid1.Range(Grid1.Rows - 1, 1, Grid1.Rows - 1, 4).BackColor = Color.Orange
                                    intNum1 = 1
                                End If
                                Grid1.AddItem(2 & vbTab & k & vbTab & .Cell(k, 3).Text & vbTab & .Cell(k, 6).Text, True)
                            End If
                        End If
                    End If
                Next
            End If

            If CheckedListBox2.GetItemChecked(3) = True Then
                Dim intNum1 As Int16 = 0
                For k = 2 To .Rows - 1
                    ' And binds tighter than Or, so a row qualifies when it is non-DEMC with a
                    ' 12-character code, or when its sequence and quantity texts are both filled
                    ' in. Qualifying rows with an empty column 15 are flagged.
                    If Not DEMC(.Cell(k, 23).Text) And .Cell(k, 5).Text.Length = 12 Or .Cell(k, 3).Text <> "" And .Cell(k, 12).Text <> "" Then
                        If .Cell(k, 15).Text = "" Then
                            If intNum1 = 0 Then
                                Grid1.AddItem(1 & vbTab & vbTab & vbTab & "清单单价=0", True)
                                Grid1.Range(Grid1.Rows - 1, 1, Grid1.Rows - 1, 4).BackColor = Color.Orange
                                intNum1 = 1
                            End If
                            Grid1.AddItem(2 & vbTab & k & vbTab & .Cell(k, 3).Text & vbTab & .Cell(k, 6).Text, True)
                        End If
                    End If
                Next
            End If

            If CheckedListBox2.GetItemChecked(4) = True Then
                Dim intNum1 As Int16 = 0
                For k = 2 To .Rows - 1
                    If Not DEMC(.Cell(k, 23).Text) And .Cell(k, 5).Text.Length = 12 Or .Cell(k, 3).Text <> "" And .Cell(k, 12).Text <> "" Then
                        ' The quantity is turned into text, and the digits after the point are
                        ' counted. For 12.345 the split gives "345", which is 3 digits, so the row
                        ' is flagged. Values such as 1.5 or 12 are not flagged.
                        Dim strSour As String = .Cell(k, 12).DoubleValue
                        Dim strArrar() As String
                        Dim strPointNum As String
                        If strSour.Contains(".") Then
                            strArrar = strSour.Split(".")
                            strPointNum = strArrar(1).Length
                            ' Rows whose unit in column 10 is one of the listed weight or distance
                            ' units skip the decimal-place rule.
                            If .Cell(k, 10).Text = "T" Or .Cell(k, 10).Text = "t" Or .Cell(k, 10).Text = "km" Or .Cell(k, 10).Text = "KM" Or .Cell(k, 10).Text = "吨" Then
                                Continue For
                            End If
                            ' Only exactly three decimal places trigger the report, so a value
                            ' with four digits after the point passes.
                            If CDbl(strPointNum) = 3 Then
                                If intNum1 = 0 Then
                                    Grid1.AddItem(1 & vbTab & vbTab & vbTab & "工程量小数位不符合", True)
                                    Grid1.Range(Grid1.Rows - 1, 1, Grid1.Rows - 1, 4).BackColor = Color.Orange
                                    intNum1 = 1
                                End If
                                Grid1.AddItem(2 & vbTab & k & vbTab & .Cell(k, 3).Text & vbTab & .Cell(k, 6).Text, True)
                            End If
                        End If
                    End If
                Next
            End If
            '1 检查（子）分部内是否有工程量
            If CheckedListBox3.GetItemChecked(0) = True Then
                Dim intNum1 As Int16 = 0
                ' Rows are scanned from the bottom up. A row with a sequence and a quantity finds
                ' its node in m_Root (index = row + 1), and its parent's row is Parent.AbsIndex -
                ' 1 under the same offset.
                For k = .Rows - 1 To 2 Step -1
                    Dim Appear As Boolean = False
                    If Not DEMC(.Cell(k, 23).Text) And .Cell(k, 3).Text <> "" And .Cell(k, 12).Text <> "" Then
                        myNode = m_Root.FindNode(k + 1)
                        ' The parent row is reported when its own quantity text is filled in. The
                        ' Appear scan keeps a parent shared by many children from being listed
                        ' more than once.
                        If .Cell(myNode.Parent.AbsIndex - 1, 12).Text <> "" Then
                            If intNum1 = 0 Then
                                Grid1.AddItem(1 & vbTab & vbTab & vbTab & "(子)分部含有工程量=0", True)
                                Grid1.Range(Grid1.Rows - 1, 1, Grid1.Rows - 1, 4).BackColor = Color.Orange
                                intRowIndex = Grid1.Rows - 1
                                intNum1 = 1
                            End If
                            For j As Int16 = intRowIndex To Grid1.Rows - 1
                                If Grid1.Cell(j, 2).DoubleValue = myNode.Parent.AbsIndex - 1 Then
                                    Appear = True
                                End If
                            Next
                            If Not Appear Then
                                Grid1.AddItem(2 & vbTab & myNode.Parent.AbsIndex - 1 & vbTab & .Cell(myNode.Parent.AbsIndex - 1, 3).Text & vbTab & .Cell(myNode.Parent.AbsIndex - 1, 6).Text, True)
                            End If
                        End If
                    End If
                Next
                If intNum1 = 1 Then
                    DZCHECKED = DZCHECKED + 1
                End If
            End If

            '2 排除辅助式误作清单处理
            If CheckedListBox3.GetItemChecked(1) = True Then
                Dim intNum As Int16 = 0
                For k = 1 To .Rows - 1
                    ' Rows tagged "415" in column 21 are treated as holding a helper formula. The
                    ' ChildrenCount rows directly below them are taken as their children, and any
                    ' child with a sequence number is reported.
                    If .Cell(k, 21).Tag = "415" Then
                        myNode = m_Root.FindNode(k + 1)
                        For j As Int16 = k + 1 To k + myNode.ChildrenCount
                            If .Cell(j, 3).Text <> "" Then
                                If intNum = 0 Then
                                    Grid1.AddItem(1 & vbTab & vbTab & vbTab & "辅助计算式误作清单处理", True)
                                    Grid1.Range(Grid1.Rows - 1, 1, Grid1.Rows - 1, 4).BackColor = Color.Orange
                                    intRowIndex = Grid1.Rows - 1
                                    intNum = 1
                                End If
                                Grid1.AddItem(2 & vbTab & j & vbTab & .Cell(j, 3).Text & vbTab & .Cell(j, 6).Text, True)
                            End If
                        Next
                    End If
                Next
                If intNum = 1 Then
                    DZCHECKED = DZCHECKED + 1
                End If
            End If

            '3 分部没有序号
            If CheckedListBox3.GetItemChecked(2) = True Then
                Dim intNum As Int16 = 0
                For k = .Rows - 1 To 2 Step -1
                    Dim Appear As Boolean = False
                    ' A non-DEMC row with a name but no quantity and no sequence is treated as a
                    ' section heading without a number. Its row is added unless this rule has
                    ' already listed it.
                    If Not DEMC(.Cell(k, 23).Text) And .Cell(k, 6).Text <> "" And .Cell(k, 12).Text = "" And .Cell(k, 3).Text = "" Then
                        If intNum = 0 Then
                            Grid1.AddItem(1 & vbTab & vbTab & vbTab & "分部没有填写序号", True)
                            Grid1.Range(Grid1.Rows - 1, 1, Grid1.Rows - 1, 4).BackColor = Color.Orange
                            intRowIndex = Grid1.Rows - 1
                            intNum = 1
                        End If
                        For j As Int16 = intRowIndex To Grid1.Rows - 1
                            If Grid1.Cell(j, 2).DoubleValue = k Then
                                Appear = True
                            End If
                        Next
                        If Not Appear Then
                            Grid1.AddItem(2 & vbTab & k & vbTab & .Cell(k, 3).Text & vbTab & .Cell(k, 6).Text, True)
                        End If
                    End If
                Next
                If intNum = 1 Then
                    DZCHECKED = DZCHECKED + 1
                End If
            End If
            '4 要求材料
            If CheckedListBox3.GetItemChecked(3) = True Then
                Dim intNum As Int16 = 0
                ' These rules read the material grid, locating columns through GRID_COL by header
                ' text. Their result rows carry 0 in column 2, so clicking one moves the bill grid
                ' to TopRow 0.
                With FCLK.GRID1
                    For k = 1 To .Rows - 1
                        Dim Appear As Boolean = False
                        ' Flags materials that carry a tender material GUID but whose usage is
                        ' zero or negative.
                        If .Cell(k, GRID_COL("招标材料GUID")).Text <> "" And .Cell(k, GRID_COL("用量")).DoubleValue <= 0 Then
                            If intNum = 0 Then
                                Grid1.AddItem(1 & vbTab & vbTab & vbTab & "要求材料没有响应", True)
                                Grid1.Range(Grid1.Rows - 1, 1, Grid1.Rows - 1, 4).BackColor = Color.Orange
                                intRowIndex = Grid1.Rows - 1
                                intNum = 1
                            End If
                            If Not Appear Then
                                Grid1.AddItem(2 & vbTab & 0 & vbTab & .Cell(k, 1).Text & vbTab & .Cell(k, 2).Text, True)
                            End If
                        End If
                    Next
                End With
                If intNum = 1 Then
                    DZCHECKED = DZCHECKED + 1
                End If
            End If

            '5 清单编码必填（安吉）
            If CheckedListBox3.GetItemChecked(4) = True Then
                Dim intNum As Int16 = 0
                Dim intRowIndexStart As Int16
                ' The bottom-up scan leaves intRowIndexStart at the topmost row tagged "4". For
                ' tags at rows 10 and 30 it ends at 10. If no row is tagged it stays 0, and the
                ' loop below does not run.
                For k = .Rows - 1 To 2 Step -1
                    If .Cell(k, 21).Tag = "4" Then
                        intRowIndexStart = k
                    End If
                Next
                ' From that row upward, non-DEMC rows with a name and a quantity but an empty code
                ' in column 5 are reported.
                For k = intRowIndexStart To 2 Step -1
                    Dim Appear As Boolean = False
                    If Not DEMC(.Cell(k, 23).Text) And .Cell(k, 6).Text <> "" And .Cell(k, 12).Text <> "" And .Cell(k, 5).Text = "" Then
                        If intNum = 0 Then
                            Grid1.AddItem(1 & vbTab & vbTab & vbTab & "清单没有填写编码", True)
                            Grid1.Range(Grid1.Rows - 1, 1, Grid1.Rows - 1, 4).BackColor = Color.Orange
                            intRowIndex = Grid1.Rows - 1
                            intNum = 1
                        End If
                        For j As Int16 = intRowIndex To Grid1.Rows - 1
                            If Grid1.Cell(j, 2).DoubleValue = k Then
                                Appear = True
                            End If
                        Next
                        If Not Appear Then
                            Grid1.AddItem(2 & vbTab & k & vbTab & .Cell(k, 3).Text & vbTab & .Cell(k, 6).Text, True)
                        End If
                    End If
                Next
                If intNum = 1 Then
                    DZCHECKED = DZCHECKED + 1
                End If
            End If
            '6 材料单价不能为0
            If CheckedListBox3.GetItemChecked(5) = True Then
                Dim intNum As Int16 = 0
                With FCLK.GRID1
                    For k = 1 To .Rows - 1
                        Dim Appear As Boolean = False
                        ' Flags any material with non-zero usage whose column 8 is empty. The
                        ' result row puts columns 2 and 3 of the material together in the name
                        ' cell.
                        If .Cell(k, GRID_COL("用量")).DoubleValue <> 0 And .Cell(k, 8).Text = "" Then
                            If intNum = 0 Then
                                Grid1.AddItem(1 & vbTab & vbTab & vbTab & "该材料单价没填写", True)
                                Grid1.Range(Grid1.Rows - 1, 1, Grid1.Rows - 1, 4).BackColor = Color.Orange
                                intRowIndex = Grid1.Rows - 1
                                intNum = 1
                            End If
                            If Not Appear Then
                                Grid1.AddItem(2 & vbTab & 0 & vbTab & .Cell(k, 1).Text & vbTab & .Cell(k, 2).Text & .Cell(k, 3).Text, True)
                            End If
                        End If
                    Next
                End With
                If intNum = 1 Then
                    DZCHECKED = DZCHECKED + 1
                End If
            End If

            '7 分部不能有项目编码(适用于安吉)
            If CheckedListBox3.GetItemChecked(6) = True Then
                Dim intNum As Int16 = 0
                For k = .Rows - 1 To 2 Step -1
                    Dim Appear As Boolean = False
                    ' This is the mirror of the heading rule. Rows with a name but no quantity are
                    ' headings, and a heading with a code in column 5 is reported.
                    If Not DEMC(.Cell(k, 23).Text) And .Cell(k, 6).Text <> "" And .Cell(k, 12).Text = "" And .Cell(k, 5).Text <> "" Then
                        If intNum = 0 Then
                            Grid1.AddItem(1 & vbTab & vbTab & vbTab & "分部不能有项目编码", True)
                            Grid1.Range(Grid1.Rows - 1, 1, Grid1.Rows - 1, 4).BackColor = Color.Orange
                            intRowIndex = Grid1.Rows - 1
                            intNum = 1
                        End If
                        For j As Int16 = intRowIndex To Grid1.Rows - 1
                            If Grid1.Cell(j, 2).DoubleValue = k Then
                                Appear = True
                            End If
                        Next
                        If Not Appear Then
                            Grid1.AddItem(2 & vbTab & k & vbTab & .Cell(k, 3).Text & vbTab & .Cell(k, 6).Text, True)
                        End If
                    End If
                Next
                If intNum = 1 Then
                    DZCHECKED = DZCHECKED + 1
                End If
            End If

            '8 不能重复编码材料
            If CheckedListBox3.GetItemChecked(7) = True Then
                Dim intNum As Int16 = 0
                ' For each DEMC row, column 41 holds comma-separated values grouped in threes. The
                ' first value of each group is collected as a code.
                For k = 2 To .Rows - 1
                    Dim strAllCode As String = ""
                    Dim Appear As Boolean = False
                    If DEMC(.Cell(k, 23).Text) Then
                        Dim strGUIDALL As String = .Cell(k, 41).Text
                        Dim strSplit() As String = strGUIDALL.Split(",")
                        ' Groups are counted as Length / 3. For "A,x,y,B,x,y,A,x,y" the count is 9
                        ' / 3 = 3, so j runs 0 to 2 and collects A,B,A, which IsRepeat reports as
                        ' a repeat. An empty cell splits into one element, so the loop does not
                        ' run.
                        For j = 0 To strSplit.Length / 3 - 1
                            If strAllCode = "" Then
                                strAllCode = strSplit.GetValue(CInt(j * 3))
                            Else
                                strAllCode = strAllCode + "," + strSplit.GetValue(CInt(j * 3))
                            End If
                        Next
                        If IsRepeat(strAllCode.Split(",")) Then
                            If intNum = 0 Then
                                Grid1.AddItem(1 & vbTab & vbTab & vbTab & "定额下面有相同编码材料", True)
                                Grid1.Range(Grid1.Rows - 1, 1, Grid1.Rows - 1, 4).BackColor = Color.Orange
                                intRowIndex = Grid1.Rows - 1
                                intNum = 1
                            End If
                            Grid1.AddItem(2 & vbTab & k & vbTab & .Cell(k, 3).Text & vbTab & .Cell(k, 6).Text, True)
                        End If
                    End If
                Next
                If intNum = 1 Then
                    DZCHECKED = DZCHECKED + 1
                End If
            End If

            '9 招标清单序号不能填写*
            If CDbl(ZT_AreaID) = 71 And ZT_PType = 2 Then
                ' This rule has no checkbox. It always runs for area 71 with project type 2 and
                ' flags rows whose sequence text is exactly "*".
                Dim intNum As Int16 = 0
                For k = .Rows - 1 To 2 Step -1
                    Dim Appear As Boolean = False
                    If .Cell(k, 3).Text = "*" Then
                        If intNum = 0 Then
                            Grid1.AddItem(1 & vbTab & vbTab & vbTab & "招标清单序号不能填写*", True)
                            Grid1.Range(Grid1.Rows - 1, 1, Grid1.Rows - 1, 4).BackColor = Color.Orange
                            intRowIndex = Grid1.Rows - 1
                            intNum = 1
                        End If
                        For j As Int16 = intRowIndex To Grid1.Rows - 1
                            If Grid1.Cell(j, 2).DoubleValue = k Then
                                Appear = True
                            End If
                        Next
                        If Not Appear Then
                            Grid1.AddItem(2 & vbTab & k & vbTab & .Cell(k, 3).Text & vbTab & .Cell(k, 6).Text, True)
                        End If
                    End If
                Next
                If intNum = 1 Then
                    DZCHECKED = DZCHECKED + 1
                End If
            End If

        End With
        ' The tree must be rebuilt from the level column before the grid repaints, because drawing
        ' and folding look up nodes by row.
        tree()
        TabControl1.SelectTab(0)
        ' The form is moved to a fixed spot only when at least one result row was added.
        If Grid1.Rows > 1 Then
            Me.Left = 0
            Me.Top = 440
        End If
        ' Generation is allowed only when no blocking rule fired and the project type is 2 or 3.
        If DZCHECKED = 0 And ZT_PType > 1 Then
            Button1.Visible = True
        Else
            Button1.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Paints the tree column (m12_Col) for each row. Indentation is 10 pixels per level, guide
    ''' lines run at x = left + 6 + 10·column, the 8×8 box sits at left + 12 + 10·(Level − 1), and
    ''' the text starts 22 pixels after that indent.
    ''' </summary>
    Private Sub Grid1_OwnerDrawCell(ByVal Sender As Object, ByVal e As FlexCell.Grid.OwnerDrawCellEventArgs) Handles Grid1.OwnerDrawCell
        ' The fixed header row and every other column keep the grid's default drawing.
        If e.Row = 0 Then Return
        If e.Col <> m12_Col Then Exit Sub

        ' Grid row r maps to tree node r + 1, the same offset tree() and Grid1_Click use.
        Dim node As Node = m12_Tree.FindNode(e.Row + 1)
        If node Is Nothing Then Return

        ' j is the node's depth from zero. A level-2 item has j = 1, so its box starts at left +
        ' 22 and its text at left + 32.
        Dim j As Integer = node.Level - 1
        Dim bHaveNextNode As Boolean
        Dim nextNode As Node
        Dim linePen As New Pen(Color.DarkSlateGray, 1)
        linePen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        For i As Integer = 0 To j + 1
            ' For each ancestor column, the code climbs j − i parents to reach the ancestor at
            ' that depth. A full-height line is drawn only if that ancestor has a following
            ' sibling, which keeps the line from running past the last branch.
            If i < j Then
                bHaveNextNode = True
                nextNode = node
                For k As Integer = i To j - 1
                    nextNode = nextNode.Parent
                Next
                If nextNode.NextNode Is Nothing Then
                    bHaveNextNode = False
                End If
                If bHaveNextNode Then
                    e.Graphics.DrawLine(linePen, e.Bounds.Left + 6 + 10 * i, e.Bounds.Top - 1, e.Bounds.Left + 6 + 10 * i, e.Bounds.Bottom + 1)
                End If
            ElseIf i = j Then
                ' In the node's own column, the upper half joins the row above (not drawn on the
                ' first data row), and the lower half continues only when a sibling follows.
                If e.Row > 1 Then
                    e.Graphics.DrawLine(linePen, e.Bounds.Left + 6 + 10 * i, e.Bounds.Top - 1, e.Bounds.Left + 6 + 10 * i, e.Bounds.Top + e.Bounds.Height \ 2)
                End If
                If node.NextNode IsNot Nothing Then
                    e.Graphics.DrawLine(linePen, e.Bounds.Left + 6 + 10 * i, e.Bounds.Top + e.Bounds.Height \ 2, e.Bounds.Left + 6 + 10 * i, e.Bounds.Bottom + 1)
                End If
            ElseIf i = j + 1 Then
                ' One column further in, a line drops from the middle of the row when the node has
                ' visible descendants below it.
                If node.VisibleNodesCount > 1 Then
                    e.Graphics.DrawLine(linePen, e.Bounds.Left + 6 + 10 * i, e.Bounds.Top + e.Bounds.Height \ 2, e.Bounds.Left + 6 + 10 * i, e.Bounds.Bottom + 1)
                End If
            End If

            'draw the horizontal line to the "+"/"-" box
            e.Graphics.DrawLine(linePen, e.Bounds.Left + 6 + 10 * j, e.Bounds.Top + e.Bounds.Height \ 2, e.Bounds.Left + 16 + 10 * j, e.Bounds.Top + e.Bounds.Height \ 2)
        Next
        linePen.Dispose()

        ' Only nodes with children get a box. An expanded node shows a minus, and a collapsed node
        ' adds the vertical stroke to make a plus.
        If node.ChildrenCount > 0 Then
            ' The box position must match rectPlusMinus in Grid1_Click, or clicks on the box would
            ' no longer toggle it.
            Dim plusRect As New Rectangle(e.Bounds.Left + 12 + 10 * j, e.Bounds.Top + (e.Bounds.Height - 9) / 2, 8, 8)
            e.Graphics.FillRectangle(Brushes.White, plusRect)
            e.Graphics.DrawRectangle(Pens.Black, plusRect)
            If node.Expanded Then
                e.Graphics.DrawLine(Pens.Black, plusRect.Left + 2, plusRect.Top + 4, plusRect.Right - 2, plusRect.Top + 4)
            Else
                e.Graphics.DrawLine(Pens.Black, plusRect.Left + 2, plusRect.Top + 4, plusRect.Right - 2, plusRect.Top + 4)
                e.Graphics.DrawLine(Pens.Black, plusRect.Left + 4, plusRect.Top + 2, plusRect.Left + 4, plusRect.Bottom - 2)
            End If
        End If

        'draw the text
        Dim myCell As Cell = Grid1.Cell(e.Row, e.Col)
        ' The text is centred vertically by measuring its height, then offset one pixel down.
        e.Graphics.DrawString(myCell.Text, myCell.Font, Brushes.Navy, e.Bounds.Left + 10 * j + 22, _
                            e.Bounds.Top + (e.Bounds.Height - e.Graphics.MeasureString(myCell.Text, myCell.Font).Height) / 2 + 1)
        myCell = Nothing
        ' Handled stops the grid from drawing the cell over the custom painting.
        e.Handled = True
    End Sub

    ''' <summary>
    ''' A click inside a row's +/- box folds or unfolds that group. Any click on a row with a source
    ''' row number then scrolls the bill grid to that row and switches the main form's tab.
    ''' </summary>
    Private Sub Grid1_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Grid1.Click
        Dim pos As Point
        Dim myCell As Cell

        Dim pntMouseLeftClick As Point
        Dim rectPlusMinus As Rectangle
        pos = Me.Grid1.PointToClient(Cursor.Position)
        ' The screen cursor is converted to grid coordinates so HitTest can find the clicked cell.
        myCell = Grid1.HitTest(pos.X, pos.Y)
        If myCell IsNot Nothing Then
            If myCell.Row > 0 And myCell.Col = m12_Col Then
                Dim node As Node = m12_Tree.FindNode(myCell.Row + 1)
                If node Is Nothing Then
                Else
                    'Check if the click coordinates are inside the "+"/"-" box
                    pntMouseLeftClick = pos
                    ' The rectangle is rebuilt with the same formula used to draw the box, so only
                    ' clicks on the box toggle the node.
                    rectPlusMinus = New Rectangle(myCell.Bounds.Left + 12 + 10 * (node.Level - 1), myCell.Bounds.Top + (myCell.Bounds.Height - 9) / 2, 8, 8)
                    If rectPlusMinus.Contains(pntMouseLeftClick) Then
                        If node.Expanded Then
                            node.Collapse()
                            ' Redraw is paused while rows change visibility, so the grid repaints
                            ' once after the loop.
                            Grid1.AutoRedraw = False
                            ' Children occupy the ChildrenCount rows directly after the parent,
                            ' because tree() hangs each item on the nearest header above it.
                            For j As Integer = 1 To node.ChildrenCount
                                Grid1.Row(myCell.Row + j).Visible = False

                            Next
                            Grid1.AutoRedraw = True
                            Grid1.Refresh()
                        Else
                            node.Expand()
                            Grid1.AutoRedraw = False
                            For j As Integer = 1 To node.ChildrenCount
                                ' When expanding, a row is shown only if its node is visible in
                                ' the tree, so a nested group that is still folded stays hidden.
                                If node.FindNode(j + 1).Visible Then
                                    Grid1.Row(myCell.Row + j).Visible = True
                                End If
                            Next
                            Grid1.AutoRedraw = True
                            Grid1.Refresh()
                        End If
                    End If
                End If

            End If
        End If
        ' Header rows have an empty column 2, so clicking one does not navigate.
        If Grid1.Cell(Grid1.ActiveCell.Row, 2).Text = "" Then Exit Sub
        ' The stored bill grid row becomes the top visible row, and the main form switches to tab
        ' index 3.
        FXMQD.GridM.TopRow = Grid1.Cell(Grid1.ActiveCell.Row, 2).DoubleValue
        FrmMAIN.TabControl3.SelectTab(3)
    End Sub
    ''' <summary>
    ''' Rebuilds m12_Tree from Grid1's level column, turning each level-1 row into a root and each
    ''' deeper row into a child of the nearest row above it one level up.
    ''' </summary>
    Sub tree()
        Dim num As Double, Grid As Grid
        Grid = Grid1

        m12_Tree.Nodes.Clear()

        ' The tree's node order must follow the grid rows, so that node r + 1 stays matched to row
        ' r.
        For i = 1 To Grid.Rows - 1
            num = Grid.Cell(i, 1).DoubleValue
            If num = 1 Then
                m12_Tree.Nodes.Add(1)     '增加第一个根节点
            Else
                ' The search goes upward from the current row and stops at the first row one level
                ' shallower. A row with no such row above it gets no node.
                For j = i To 1 Step -1
                    If Grid.Cell(j, 1).DoubleValue = (num - 1) Then
                        m12_Tree.FindNode(j + 1).Nodes.Add()   '增加子节点
                        Exit For
                    End If
                Next
            End If
        Next
        Grid.Refresh()
        Grid = Nothing

    End Sub

    ''' <summary>
    ''' Checking or clearing the box sets every item in all three rule lists the same way.
    ''' Button2_Click still forces some CheckedListBox3 items for certain areas.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked Then
            For i As Integer = 0 To CheckedListBox1.Items.Count - 1
                CheckedListBox1.SetItemChecked(i, True)
            Next
            For i As Integer = 0 To CheckedListBox2.Items.Count - 1
                CheckedListBox2.SetItemChecked(i, True)
            Next
            For i As Integer = 0 To CheckedListBox3.Items.Count - 1
                CheckedListBox3.SetItemChecked(i, True)
            Next
        Else
            For i As Integer = 0 To CheckedListBox1.Items.Count - 1
                CheckedListBox1.SetItemChecked(i, False)
            Next
            For i As Integer = 0 To CheckedListBox2.Items.Count - 1
                CheckedListBox2.SetItemChecked(i, False)
            Next
            For i As Integer = 0 To CheckedListBox3.Items.Count - 1
                CheckedListBox3.SetItemChecked(i, False)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Picks the form type from the project type and the button caption set in Load: type 2 gives 5
    ''' for the XML caption and 1 otherwise, and type 3 gives 7 or 4. It then shows the tender form
    ''' modally and closes this form.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' TopMost is turned off so the modal tender form can appear above this window.
        Me.TopMost = False
        Select Case ZT_PType
            Case 2
                If Button1.Text = "生成安吉XML招标清单" Then
                    ZT_FormType = 5
                Else
                    ZT_FormType = 1
                End If
            Case 3
                If Button1.Text = "生成安吉XML投标清单" Then
                    ZT_FormType = 7
                Else
                    ZT_FormType = 4
                End If
        End Select
        ' The tender form reads ZT_FormType, so the value must be set before it opens. This form
        ' closes only after the dialog returns.
        Tenderfrm.ShowDialog()
        Me.Close()
        Me.Dispose()
    End Sub
    ''' <summary>
    ''' Compares every pair of entries and returns True if any two are equal. It keeps scanning
    ''' after the first match. An empty or one-element array returns False.
    ''' </summary>
    Function IsRepeat(ByVal yourValue() As String) As Boolean
        Dim blnRepeat As Boolean = False
        For i As Integer = 0 To yourValue.Length - 1
            For j As Integer = i + 1 To yourValue.Length - 1
                If yourValue(i) = yourValue(j) Then
                    blnRepeat = True
                End If
            Next
        Next
        Return blnRepeat
    End Function
End Class
