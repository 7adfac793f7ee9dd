' Handles the KZJ form's quantity and fee formulas on the grid GridM: menu items open fee dialogs
' keyed by DLFKEY, two formula boxes are edited and saved into column 38, and grid blocks are
' copied and pasted as tab-separated text. Cell references inside a formula are angle-bracket
' tokens that EXCELDQ rewrites with one of three evaluators: SAVE turns "<行row,header>" into
' "<rowTag,colIndex>", FY turns that stored form back for display, and JS replaces each reference
' with the referenced cell's text. A value is computed by applying WZFZ, replacing Q with the
' parent row's column 12 value, resolving references with JS and evaluating with
' SimpleRPN.ComputeRPN. Edit state (BDSEXCEL), the edited row (KROW) and the split parts of column
' 38 (kr, XTA, sjj) are shared fields. "编辑" has to come before "保存", and leaving a tab either
' saves the formula or reloads it through de_jss.
Imports System.Text.RegularExpressions
Partial Public Class KZJ
    Inherits System.Windows.Forms.Form

    Private Sub ToolStripMenuItem20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem20.Click
        ' A new dialog each time, so that it loads the active row (a closed dialog is only hidden).
        Dim F_kbf As New dlf_kbf
        F_kbf.ShowDialog()
    End Sub
    Private Sub ToolStripMenuItem41_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem41.Click
        '人员经常费
        Dim F_ryjcf As New dlf_ryjcf
        F_ryjcf.ShowDialog()
    End Sub
    Private Sub ToolStripMenuItem43_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem43.Click
        ' DLFKEY is a shared field, assigned before the dlf_gczbf dialog is created and shown.
        ' Only the key and the window title differ between these handlers.
        DLFKEY = "1-3"
        Dim F_zbf As New dlf_gczbf
        F_zbf.Text = "独立费-工程管理经常费"
        F_zbf.ShowDialog()
    End Sub
    Private Sub ToolStripMenuItem45_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem45.Click
        DLFKEY = "1-4"
        Dim F_zbf As New dlf_gczbf
        F_zbf.Text = "独立费-工程监理费"
        F_zbf.ShowDialog()
    End Sub
    Private Sub ToolStripMenuItem44_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem44.Click
        DLFKEY = "1-5"
        Dim F_zbf As New dlf_gczbf
        F_zbf.Text = "独立费-经济技术服务费"
        F_zbf.ShowDialog()
    End Sub
    ''' <summary>
    ''' Declared WithEvents with their captions, so the Handles clauses below can bind to their
    ''' Click events.
    ''' </summary>
    Friend WithEvents ToolStripMenuItem46 As New System.Windows.Forms.ToolStripMenuItem("[1-5-2]招标业务费")
    Friend WithEvents ToolStripMenuItem81 As New System.Windows.Forms.ToolStripMenuItem("[1-5]工程审价费")
    Private Sub ToolStripMenuItem46_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem46.Click
        DLFKEY = "1-5-2"
        Dim F_zbf As New dlf_gczbf
        F_zbf.Text = "独立费-招标业务费"
        F_zbf.ShowDialog()
    End Sub
    Private Sub ToolStripMenuItem81_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem81.Click
        ' Uses the same key "1-5" as the 经济技术服务费 item; only the title differs.
        DLFKEY = "1-5"
        Dim F_zbf As New dlf_gczbf
        F_zbf.Text = "独立费-工程审价费"
        F_zbf.ShowDialog()
    End Sub
    Private Sub ToolStripMenuItem47_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem47.Click
        DLFKEY = "2-1"
        Dim F_zbf As New dlf_gczbf
        F_zbf.Text = "独立费-生产及管理单位提前进厂费"
        F_zbf.ShowDialog()
    End Sub
    Private Sub ToolStripMenuItem82_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem82.Click
        DLFKEY = "2-2"
        Dim F_zbf As New dlf_gczbf
        F_zbf.Text = "独立费-生产职工培训费"
        F_zbf.ShowDialog()
    End Sub
    Private Sub ToolStripMenuItem83_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem83.Click
        DLFKEY = "2-3"
        Dim F_zbf As New dlf_gczbf
        F_zbf.Text = "独立费-管理用具购置费"
        F_zbf.ShowDialog()
    End Sub
    Private Sub ToolStripMenuItem84_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem84.Click
        DLFKEY = "2-4"
        Dim F_zbf As New dlf_gczbf
        F_zbf.Text = "独立费-工器具及生产家具购置费"
        F_zbf.ShowDialog()
    End Sub
    Private Sub ToolStripMenuItem48_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem48.Click
        DLFKEY = "3-1"
        Dim F_zbf As New dlf_gczbf
        F_zbf.Text = "独立费-科学研究实验费"
        F_zbf.ShowDialog()
    End Sub
    Private Sub ToolStripMenuItem49_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem49.Click
        DLFKEY = "3-2"
        Dim F_zbf As New dlf_gczbf
        F_zbf.Text = "独立费-前期勘察设计费"
        F_zbf.ShowDialog()
    End Sub
    Private Sub ToolStripMenuItem50_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem50.Click
        DLFKEY = "3-3"
        Dim F_zbf As New dlf_gczbf
        F_zbf.Text = "独立费-工程勘察设计费"
        F_zbf.ShowDialog()
    End Sub
    Private Sub ToolStripMenuItem52_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem52.Click
        DLFKEY = "4-1"
        Dim F_zbf As New dlf_gczbf
        F_zbf.Text = "独立费-工程质量检测费"
        F_zbf.ShowDialog()
    End Sub
    Private Sub ToolStripMenuItem54_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem54.Click
        DLFKEY = "4-2"
        Dim F_zbf As New dlf_gczbf
        F_zbf.Text = "独立费-安全施工费"
        F_zbf.ShowDialog()
    End Sub
    Private Sub ToolStripMenuItem55_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem55.Click
        DLFKEY = "4-3"
        Dim F_zbf As New dlf_gczbf
        F_zbf.Text = "独立费-工程保险费"
        F_zbf.ShowDialog()
    End Sub
    Private Sub ToolStripMenuItem57_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem57.Click
        DLFKEY = "5"
        Dim F_zbf As New dlf_gczbf
        F_zbf.Text = "基本预备费"
        F_zbf.ShowDialog()
    End Sub
    Private Sub ToolStripMenuItem75_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem75.Click
        With GridM
            ' Acts only when the active row's column 24 starts with "费". Otherwise the menu item
            ' does nothing.
            If Microsoft.VisualBasic.Left(.Cell(.ActiveCell.Row, 24).Text, 1) = "费" Then
                .Cell(.ActiveCell.Row, 14).Text = ""
                .Cell(.ActiveCell.Row, 15).Text = ""
                .Cell(.ActiveCell.Row, 17).Text = ""
                .Cell(.ActiveCell.Row, 24).Text = ""
                .Cell(.ActiveCell.Row, 30).Text = ""

                ' A row that referenced a base ("引用基数") also loses columns 23 and 35, and column
                ' 14 is unlocked so it can be edited again.
                If .Cell(.ActiveCell.Row, 23).Text = "引用基数" Then
                    .Cell(.ActiveCell.Row, 24).Text = ""
                    .Cell(.ActiveCell.Row, 23).Text = ""
                    .Cell(.ActiveCell.Row, 35).Text = ""
                    .Cell(.ActiveCell.Row, 14).Locked = False
                End If
            End If
        End With
    End Sub
    Function EXCELDQ(Str As String, ByRef LX As String) As String
        ' If LX matches no case, matchEval stays Nothing and Replace raises an error. Resume Next
        ' then skips the assignment, so the input string is returned unchanged.
        On Error Resume Next
        Dim v_Pattern, LINKSTR As String, m_regEx As Regex
        Dim matchEval As MatchEvaluator
        ' Matches from "<" to the first ">", so tokens cannot nest. Text outside the brackets is
        ' copied through untouched.
        v_Pattern = "<[^>]*>"
        m_regEx = New Regex(v_Pattern, RegexOptions.Multiline)
        Select Case LX
            Case "FY"
                matchEval = New MatchEvaluator(AddressOf DYGFY)
            Case "JS"
                matchEval = New MatchEvaluator(AddressOf DYGJS)
            Case "SAVE"
                matchEval = New MatchEvaluator(AddressOf DYGBC)
        End Select
        Str = m_regEx.Replace(Str, matchEval)
        Return Str
    End Function
    ''' <summary>
    ''' Turns a stored reference into display form using FXMQD.GridM. For example, "&lt;A12,5&gt;"
    ''' with row 7's column 2 Tag equal to "A12" and header cell (0,5) reading "X" becomes
    ''' "&lt;行7,X&gt;".
    ''' </summary>
    Function DYGFY(ByVal m As Match) As String
        On Error Resume Next
        Dim Node_name As String
        Dim LINKSTR, RESUTLSTR, STR() As String, i As Short

        Node_name = ""
        LINKSTR = m.Value
        STR = LINKSTR.Split(",")
        With FXMQD.GridM
            ' Row 0 is the header, so the search starts at row 1. When no row carries the tag, ""
            ' is returned and the reference disappears from the text.
            For i = 1 To .Rows - 1
                If .Cell(i, 2).Tag = Replace(STR(0), "<", "") Then
                    RESUTLSTR = "<行" & i & "," & .Cell(0, STR(1).Replace(">", "")).Text & ">"
                    Node_name = RESUTLSTR
                    Exit For
                End If
            Next
        End With
        Return Node_name
    End Function
    ''' <summary>
    ''' Resolves a display reference on this form's GridM. "&lt;行7,X&gt;" finds the column whose
    ''' header reads "X" and returns the text of row 7 in that column.
    ''' </summary>
    Function DYGJS(ByVal m As Match) As String
        On Error Resume Next
        Dim Node_name As String
        Dim LINKSTR, STR() As String, i As Int16

        Node_name = ""
        LINKSTR = m.Value
        STR = LINKSTR.Split(",")
        With GridM
            For i = 1 To .Cols - 1
                If .Cell(0, i).Text = Replace(STR(1), ">", "") Then
                    ' The row number is still a string after "<行" is removed and is converted
                    ' implicitly. A bad row raises an error, Resume Next skips it, and "" is
                    ' returned.
                    Node_name = .Cell(STR(0).Replace("<行", ""), i).Text
                    Exit For
                End If
            Next
        End With
        Return Node_name
    End Function
    ''' <summary>
    ''' The reverse of DYGFY. "&lt;行7,X&gt;" becomes "&lt;Tag of row 7 column 2,index of column
    ''' X&gt;" on FXMQD.GridM, so the saved form follows the row's tag rather than its position.
    ''' </summary>
    Function DYGBC(ByVal m As Match) As String
        On Error Resume Next
        Dim Node_name As String
        Dim LINKSTR, STR() As String, i As Int16

        Node_name = ""
        LINKSTR = m.Value
        STR = LINKSTR.Split(",")
        With FXMQD.GridM
            For i = 1 To .Cols - 1
                If .Cell(0, i).Text = Replace(STR(1), ">", "") Then
                    Node_name = "<" & .Cell(STR(0).Replace("<行", ""), 2).Tag & "," & i & ">"
                    Exit For
                End If
            Next
        End With
        Return Node_name
    End Function
    ''' <summary>
    ''' Splits the clipboard text into lines on CR and fields on tab, and shows every field in its
    ''' own message box. Any LF stays at the start of the following line.
    ''' </summary>
    Private Sub But_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim STR, STR1(), STR2() As String, i, j As Short

        STR = Clipboard.GetText

        STR1 = STR.Split(Chr(13))

        For i = 0 To Clipboard.GetText.Split(Chr(13)).Length - 1

            STR2 = STR1(i).Split(Chr(9))
            For j = 0 To STR2.Length - 1
                MsgBox(STR2(j))
            Next
        Next
    End Sub

    ''' <summary>
    ''' Edit and save for the QD formula box TextBox8. Saving writes the formula into column 38 of
    ''' KROW and its value into column 12.
    ''' </summary>
    Private Sub TabStrip2_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles TabStrip2.ItemClicked
        Try
            Select Case Trim(e.ClickedItem.Text)
                Case "编辑"
                    BDSEXCEL = True
                    TextBox8.Enabled = True
                    BDSEXCELLX = 1
                Case "保存"
                    BDSEXCEL = False
                    TextBox8.Enabled = False
                    With GridM
                        ' Column 38 holds three "┊"-separated fields. An empty cell is seeded with
                        ' "┊┊" so that kr(1) and kr(2) exist after the split.
                        If .Cell(KROW, 38).Text = "" Then
                            .Cell(KROW, 38).Text = "┊┊"
                        End If
                        kr = .Cell(KROW, 38).Text.Split("┊")
                        If TextBox8.Text = "" Then
                            .Cell(KROW, 38).Text = "┊" & kr(1) & "┊" & kr(2)
                        Else
                            ' The first field stores the SAVE form of the formula, then "┆", then
                            ' the chosen number of decimals, e.g. "<A12,5>*2┆2". The other two
                            ' fields are kept as they were.
                            .Cell(KROW, 38).Text = "" & EXCELDQ(TextBox8.Text, "SAVE") & "┆" & NumericUpDown1.Value & "┊" & kr(1) & "┊" & kr(2)
                            ' Q becomes the column 12 value of the parent row of the tree node at
                            ' active row + 1, found at the parent's AbsIndex − 1. References are
                            ' then resolved and the RPN result is formatted with a leading zero,
                            ' no parentheses and no digit grouping.
                            .Cell(KROW, 12).Text = FormatNumber(SimpleRPN.ComputeRPN(EXCELDQ(WZFZ(TextBox8.Text).Replace("Q", GridM.Cell(m_Root.FindNode(GridM.ActiveCell.Row + 1).Parent.AbsIndex - 1, 12).DoubleValue), "JS")), NumericUpDown1.Value, TriState.True, TriState.False, TriState.False)
                        End If
                        .Cell(KROW, 12).SetFocus()
                    End With
            End Select
        Catch exc As Exception
            MsgBox(exc.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Same flow as TabStrip2 but for the DE formula box TextBox9 and its decimals in
    ''' NumericUpDown2.
    ''' </summary>
    Private Sub TabStrip3_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles TabStrip3.ItemClicked
        Try
            Select Case Trim(e.ClickedItem.Text)
                Case "编辑"
                    BDSEXCEL = True
                    TextBox9.Enabled = True
                    BDSEXCELLX = 1
                Case "保存"
                    BDSEXCEL = False
                    TextBox9.Enabled = False
                    With GridM
                        If .Cell(KROW, 38).Text = "" Then
                            .Cell(KROW, 38).Text = "┊┊"
                        End If
                        kr = .Cell(KROW, 38).Text.Split("┊")
                        If TextBox9.Text = "" Then
                            .Cell(KROW, 38).Text = "┊" & kr(1) & "┊" & kr(2)
                        Else
                            .Cell(KROW, 38).Text = "" & EXCELDQ(TextBox9.Text, "SAVE") & "┆" & NumericUpDown2.Value & "┊" & kr(1) & "┊" & kr(2)
                            .Cell(KROW, 12).Text = FormatNumber(SimpleRPN.ComputeRPN(EXCELDQ(WZFZ(TextBox9.Text).Replace("Q", GridM.Cell(m_Root.FindNode(GridM.ActiveCell.Row + 1).Parent.AbsIndex - 1, 12).DoubleValue), "JS")), NumericUpDown2.Value, TriState.True, TriState.False, TriState.False)
                        End If
                        .Cell(KROW, 12).SetFocus()

                    End With

            End Select
        Catch exc As Exception
            MsgBox(exc.ToString)
        End Try
    End Sub
    Private Sub TextBox8_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox8.TextChanged
        ' Writing Text back raises TextChanged again only when a "q" was actually replaced. The
        ' second pass finds none, so the recursion stops.
        TextBox8.Text = TextBox8.Text.Replace("q", "Q")
        ' The label shows the formula with references resolved but Q left as a letter, followed by
        ' the computed value.
        Label3.Text = "计算式：" & EXCELDQ(WZFZ(TextBox8.Text), "JS") & "=" & FormatNumber(SimpleRPN.ComputeRPN(EXCELDQ(WZFZ(TextBox8.Text).Replace("Q", GridM.Cell(m_Root.FindNode(GridM.ActiveCell.Row + 1).Parent.AbsIndex - 1, 12).DoubleValue), "JS")), NumericUpDown1.Value, TriState.True, TriState.False, TriState.False)
    End Sub
    Private Sub TextBox9_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox9.TextChanged
        TextBox9.Text = TextBox9.Text.Replace("q", "Q")
        Label2.Text = "计算式：" & EXCELDQ(WZFZ(TextBox9.Text), "JS") & "=" & FormatNumber(SimpleRPN.ComputeRPN(EXCELDQ(WZFZ(TextBox9.Text).Replace("Q", GridM.Cell(m_Root.FindNode(GridM.ActiveCell.Row + 1).Parent.AbsIndex - 1, 12).DoubleValue), "JS")), NumericUpDown2.Value, TriState.True, TriState.False, TriState.False)
    End Sub
    ''' <summary>
    ''' Selecting fires before the switch, so SelectedIndex is still the tab being left. Leaving
    ''' tabs 0–2 with an unsaved formula asks whether to save.
    ''' </summary>
    Private Sub TabControl1_Selecting(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles TabControl1.Selecting
        Select Case TabControl1.SelectedIndex
            Case 0, 1, 2
                If BDSEXCEL Then
                    Dim n As Short = MsgBox("工程量计算式需要保存吗？", MsgBoxStyle.YesNo, "系统提示")
                    ' 6 is the Yes result of MsgBox.
                    If n = 6 Then
                        ToolStripButton6.PerformClick()
                    Else
                        BDSEXCEL = False
                        TextBox9.Enabled = False
                        ' Declining discards the typed text by reloading the DE formula that is
                        ' stored in column 38.
                        de_jss(KROW, "DE")
                    End If
                End If
            Case 3

        End Select
    End Sub
    Private Sub TabControl3_Selecting(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles TabControl3.Selecting
        Select Case TabControl3.SelectedIndex
            Case 0
                ' Asks only while editing and while the F_SXBDS form instance exists but is
                ' hidden.
                If BDSEXCEL And Not (My.Forms.m_F_SXBDS Is Nothing Or F_SXBDS.Visible) Then
                    Dim n As Short = MsgBox("工程量计算式需要保存吗？", MsgBoxStyle.YesNo, "系统提示")
                    If n = 6 Then
                        ToolStripButton7.PerformClick()
                    Else
                        BDSEXCEL = False
                        TextBox8.Enabled = False
                        de_jss(KROW, "QD")
                    End If
                End If
            Case 1
        End Select
    End Sub
    ''' <summary>
    ''' Loads the stored formula of row R into the DE (TextBox9) or QD (TextBox8) box in display
    ''' form, restores its decimals and shows the computed value in the matching label. It fills the
    ''' shared fields kr, XTA and sjj.
    ''' </summary>
    Sub de_jss(ByVal R As Short, ByVal lx As String)
        Dim xt As Double, jjb As String
        kr = GridM.Cell(R, 38).Text.Split("┊")
        If kr(0) <> "" Then
            XTA = kr(0).Split("┆")
            ' A stored formula may lack the "┆decimals" part. With one element only the formula is
            ' taken and the decimals control keeps its current value.
            If XTA.Length = 2 Then sjj = XTA(0) Else If XTA.Length = 1 Then sjj = XTA(0)
        Else
            sjj = ""
        End If
        If lx = "DE" Then
            ' Setting the text fires TextChanged, which draws the label with the old decimals. The
            ' label is drawn again below once the stored decimals are restored.
            TextBox9.Text = EXCELDQ(sjj, "FY")
            jjb = TextBox9.Text
        ElseIf lx = "QD" Then
            TextBox8.Text = EXCELDQ(sjj, "FY")
            jjb = TextBox8.Text
        End If
        If lx = "DE" Then
            If kr(0) <> "" AndAlso XTA.Length = 2 Then NumericUpDown2.Value = XTA(1)
            ' RGF, CLF and JXF are replaced by SZJ_RG, SZJ_CL and SZJ_JX before WZFZ runs, then Q
            ' is replaced by the parent row's quantity as in the save path. The formatted string
            ' is converted back into the Double xt.
            xt = FormatNumber(SimpleRPN.ComputeRPN(EXCELDQ(WZFZ(jjb.Replace("RGF", SZJ_RG).Replace("CLF", SZJ_CL).Replace("JXF", SZJ_JX)).Replace("Q", GridM.Cell(m_Root.FindNode(GridM.ActiveCell.Row + 1).Parent.AbsIndex - 1, 12).DoubleValue), "JS")), NumericUpDown2.Value)
            Label2.Text = "计算式：" & EXCELDQ(WZFZ(jjb), "JS") & "=" & xt
        ElseIf lx = "QD" Then
            If kr(0) <> "" AndAlso XTA.Length = 2 Then NumericUpDown1.Value = XTA(1)
            xt = FormatNumber(SimpleRPN.ComputeRPN(EXCELDQ(WZFZ(jjb.Replace("RGF", SZJ_RG).Replace("CLF", SZJ_CL).Replace("JXF", SZJ_JX)).Replace("Q", GridM.Cell(m_Root.FindNode(GridM.ActiveCell.Row + 1).Parent.AbsIndex - 1, 12).DoubleValue), "JS")), NumericUpDown1.Value)
            Label3.Text = "计算式：" & EXCELDQ(WZFZ(jjb), "JS") & "=" & xt
        End If
    End Sub
    ''' <summary>
    ''' Copies the block from the active cell to the selection's last row and column. Cells within a
    ''' row are joined by tab and rows by CRLF, and hidden columns after the first are skipped.
    ''' </summary>
    Sub supercopy()
        Dim copystr As String

        Dim R, C As Short

        With GridM
            R = .ActiveCell.Row : C = .ActiveCell.Col

            For i = R To .Selection.LastRow
                For j = C To .Selection.LastCol
                    ' The first column of the block is always copied, even when hidden. Example:
                    ' block starting at column 3, column 4 hidden, column 5 visible, last column 5
                    ' gives "text3<TAB>text5".
                    If j = C Then
                        If i = R Then copystr = .Cell(i, j).Text Else copystr = copystr & Chr(13) & Chr(10) & .Cell(i, j).Text
                    Else
                        For m = j To .Selection.LastCol
                            If .Column(m).Visible Then
                                ' Setting j to m makes the outer For continue after the column
                                ' just copied, so hidden columns are not visited twice.
                                copystr = copystr & Chr(9) & .Cell(i, m).Text : j = m : Exit For
                            End If
                        Next
                    End If
                Next
            Next
        End With

        Clipboard.SetDataObject(copystr)
    End Sub
    ''' <summary>
    ''' Pastes clipboard text, such as cells copied from Office, into GridM starting at the active
    ''' cell. Fields are placed in visible columns only, matching supercopy's layout.
    ''' </summary>
    Private Sub SUPERPAST()
        Dim pj() As String
        Dim X1, X1a, X1b As Short, str As String
        Dim strjpb() As String
        Dim X2, X3, X3a As Short, ZNYC As Double
        Dim SY1, SY2 As Short
        Try
            ZNYC = 0 : str = Clipboard.GetText.ToString
            ' These flags are switched for the duration of the paste and restored when the
            ' paste ends.
            YNCX = False : cxjsing = True : YNsrdeh = False
            With GridM
                ' Redrawing is off while cells are written, so the grid repaints once at the end.
                .AutoRedraw = False
                SY1 = .ActiveCell.Row : SY2 = .ActiveCell.Col
                ' Office ends the copied text with a CRLF. Removing it avoids an extra empty row
                ' at the bottom of the paste.
                If Microsoft.VisualBasic.Right(str, 2) = vbCrLf Then
                    str = CStr(Microsoft.VisualBasic.Left(str, Len(str) - 2))
                End If
                pj = Split(str, vbCrLf, , CompareMethod.Binary)
                For X1 = 0 To pj.Length - 1
                    strjpb = pj(X1).Split(Chr(9))
                    For X2 = 0 To strjpb.Length - 1
                        If X2 = 0 Then
                            .Cell(SY1 + X1, SY2).Text = strjpb(X2)
                        ElseIf X2 = 1 Then
                            ' The second field goes to the first visible column among the 11 after
                            ' the start column. With column 3 active and column 4 hidden, it lands
                            ' in column 5.
                            For m = 0 To 10
                                If .Column(SY2 + X2 + m).Visible = True Then
                                    X1b = SY2 + X2 + m
                                    Exit For
                                End If
                            Next
                            .Cell(SY1 + X1, X1b).Text = strjpb(X2)
                        Else
                            ' Each later field goes to the next visible column within 10 of the
                            ' previous one.
                            For m = 1 To 10
                                If .Column(X1b + m).Visible = True Then
                                    X1b = X1b + m
                                    Exit For
                                End If
                            Next
                            .Cell(SY1 + X1, X1b).Text = strjpb(X2)
                        End If
                    Next
                Next
                .AutoRedraw = True
                .Refresh()
            End With
            YNCX = True
            cxjsing = False
            YNsrdeh = True
        Catch exc As Exception
            ' On any error the redraw and the three flags are restored, as on success, before the
            ' message is shown.
            GridM.AutoRedraw = True
            GridM.Refresh()
            YNCX = True
            cxjsing = False
            YNsrdeh = True
            MsgBox("从OFFICE粘贴数据出错了！", vbExclamation + vbOKOnly)
        End Try
    End Sub
    Private Sub TabControl4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl4.SelectedIndexChanged
        Select Case Me.TabControl4.SelectedIndex
            Case 2
                ' Opening tab 2 sets the depth to 3 when DFA is "YES" and to 2 otherwise, then
                ' rebuilds the tree.
                If DFA = "YES" Then DomainUpDown1.Text = 3 Else DomainUpDown1.Text = 2
                dh()
        End Select
    End Sub
    ''' <summary>
    ''' Rebuilds TreeView3 as one root with a flat list of grid rows whose level is within the depth
    ''' in DomainUpDown1. Non-numeric depth text raises an error that is caught and shown.
    ''' </summary>
    Sub dh()
        Try
            Dim TNA1, TNA As Double
            Dim NODE1, NODE As TreeNode
            If Me.TabControl4.SelectedIndex = 2 Then
                Me.TreeView3.Nodes.Clear() : NODE1 = Me.TreeView3.Nodes.Add("结构导航") : TNA1 = DomainUpDown1.Text
                With GridM
                    For i = 2 To .Rows - 1
                        ' Rows are read from 2 onward. Val returns 0 for an empty or non-numeric
                        ' Tag, so such rows are always listed.
                        If Val(.Cell(i, 5).Tag) <= TNA1 Then
                            ' Each node shows "column 3 text-column 6 text", and its Tag holds the
                            ' grid row index so the row can be found from the node.
                            NODE = NODE1.Nodes.Add(.Cell(i, 3).Text & "-" & .Cell(i, 6).Text) : NODE.Tag = i
                        End If
                    Next
                End With
                Me.TreeView3.ExpandAll()
            End If
        Catch exc As Exception
            MsgBox(exc.ToString)
        End Try
    End Sub
End Class
