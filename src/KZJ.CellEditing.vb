' Reacts to edits and clicks on the GridM grid and fills the side panel with the rows that a grid
' row refers to. Rows are linked through cell tags: column 2 holds each row's own tag, and column
' 15 holds the tag or tag list that the row refers to. Tree nodes are looked up at grid row plus
' one, and a node's children are taken to sit in the grid rows directly below it. Column 5 edits
' on leaf rows drive the F_TQDE form, whose mode is set through TQDEMS before its dejz and jsdj
' calls.
Imports FlexCell
Imports System.Data.DataRowCollection
Imports System.Web.Mail
Imports System.Data.OleDb
Imports System.Resources

Partial Public Class KZJ
    Inherits System.Windows.Forms.Form

    Private Sub GridM_CellChange(ByVal Sender As Object, ByVal e As FlexCell.Grid.CellChangeEventArgs) Handles GridM.CellChange
        ' Errors are ignored from here on, so a failed lookup or form call skips to the next
        ' statement instead of stopping the edit.
        On Error Resume Next
        Dim ObjMC As Node
        With GridM
            If SFTODBC = True Then .ActiveCell.Text = ToDBC(.ActiveCell.Text)


            ' Column 12 keeps at most three decimals: for "12.34567" the part before the dot is 2
            ' long and 8 - 4 = 4, so the text becomes "12.345"; "12.345" gives 2 < 2, which is
            ' false, so it stays as typed. Text without a dot is never cut.
            If .ActiveCell.Col = 12 Then
                Dim a As String = .ActiveCell.Text
                Dim c(0) As Char, c1(0) As Char
                c(0) = "."
                c1(0) = "."
                If Len(a.Split(c).GetValue(0)) < Len(.ActiveCell.Text) - 4 Then
                    .ActiveCell.Text = a.Split(c).GetValue(0) & "." & Microsoft.VisualBasic.Left(a.Split(c1).GetValue(1), 3)
                End If
            End If


            Select Case e.Col

                Case 15, 12, 16
                    ' Row 1 is excluded, and the cxjsing flag blocks the CLCXJS calls while it is
                    ' set.
                    If e.Row > 1 And cxjsing = False Then
                        CLCXJS.gclexcel("XMQD")

                        CLCXJS.rowcell(e.Row)
                    End If

                Case 5
                    ' The selected tab of FrmMAIN decides which tree is searched: m_Root for index
                    ' 3 and m_Tree2 for index 4. Any other tab does nothing for column 5.
                    If FrmMAIN.TabControl3.SelectedIndex = 3 Then

                        ObjMC = m_Root.FindNode(e.Row + 1)
                        ' Only leaf rows (nodes without children) react, and only when the column
                        ' 5 text is non-empty, shorter than 12 characters, does not start with
                        ' "Ab" or "Bb", and YNsrdeh is set.
                        If ObjMC IsNot Nothing AndAlso ObjMC.ChildrenCount = 0 Then
                            If Len(.Cell(e.Row, 5).Text) < 12 And _
                            .Cell(e.Row, 5).Text <> "" And YNsrdeh = True _
                            And Microsoft.VisualBasic.Left(.Cell(e.Row, 5).Text, 2) <> "Ab" _
                        And Microsoft.VisualBasic.Left(.Cell(e.Row, 5).Text, 2) <> "Bb" Then
                                ' With CheckBox1 cleared (mode 1), F_TQDE is filled and shown as a
                                ' modal dialog. With it checked (mode 2), the form stays hidden
                                ' and its result is saved straight into the row.
                                If CheckBox1.Checked = False Then
                                    TQDEMS = 1

                                    F_TQDE.ComboBox1.Text = ComboBox1.Text
                                    F_TQDE.TextBox1.Text = .Cell(e.Row, 5).Text
                                    F_TQDE.dejz()
                                    F_TQDE.jsdj()
                                    F_TQDE.ShowDialog()

                                Else
                                    '获取各价之和 挂接添加到明细
                                    TQDEMS = 2

                                    F_TQDE.ComboBox1.Text = ComboBox1.Text
                                    F_TQDE.TextBox1.Text = .Cell(e.Row, 5).Text
                                    F_TQDE.Visible = False
                                    F_TQDE.dejz()

                                    ' This tests the TabControl3 of this form, not FrmMAIN's, so
                                    ' "不计费" is only set when this form's own tab index is 4.
                                    If TabControl3.SelectedIndex = 4 Then F_TQDE.ComboBox4.Text = "不计费"
                                    F_TQDE.jsdj()
                                    If e.Row > 1 Then
                                        ' The save and the dibude call only run when the first
                                        ' cell of F_TQDE.Grid1 has text after jsdj, and they are
                                        ' skipped for row 1, which prompts the user to choose a
                                        ' row instead.
                                        If F_TQDE.Grid1.Cell(1, 1).Text <> "" Then
                                            F_TQDE.baocun()
                                            dibude(e.Row)
                                            Me.SplitContainer5.Panel2.Enabled = True
                                        End If
                                    Else
                                        MsgBox("请选择行", MsgBoxStyle.Information)
                                    End If

                                End If

                            End If


                        End If

                    ElseIf FrmMAIN.TabControl3.SelectedIndex = 4 Then
                        ObjMC = m_Tree2.FindNode(e.Row + 1)
                        If ObjMC IsNot Nothing AndAlso ObjMC.ChildrenCount = 0 Then
                            If Len(.Cell(e.Row, 5).Text) < 12 And _
                        .Cell(e.Row, 5).Text <> "" And YNsrdeh = True _
                        And Microsoft.VisualBasic.Left(.Cell(e.Row, 5).Text, 2) <> "Ab" _
                    And Microsoft.VisualBasic.Left(.Cell(e.Row, 5).Text, 2) <> "Bb" Then
                                If CheckBox1.Checked = False Then
                                    TQDEMS = 1

                                    F_TQDE.ComboBox1.Text = ComboBox1.Text
                                    F_TQDE.TextBox1.Text = .Cell(e.Row, 5).Text
                                    F_TQDE.dejz()
                                    F_TQDE.jsdj()
                                    F_TQDE.ShowDialog()

                                Else
                                    '获取各价之和 挂接添加到明细
                                    TQDEMS = 2
                                    F_TQDE.ComboBox1.Text = ComboBox1.Text
                                    F_TQDE.TextBox1.Text = .Cell(e.Row, 5).Text
                                    F_TQDE.Visible = False
                                    F_TQDE.dejz()

                                    ' On the m_Tree2 tab, ComboBox4 is always set to "不计费", and
                                    ' the save goes through baocunjcdj instead of baocun.
                                    F_TQDE.ComboBox4.Text = "不计费"

                                    F_TQDE.jsdj()
                                    If e.Row > 1 Then
                                        If F_TQDE.Grid1.Cell(1, 1).Text <> "" Then
                                            F_TQDE.baocunjcdj()
                                            dibude(e.Row)
                                            Me.SplitContainer5.Panel2.Enabled = True
                                        End If

                                    Else
                                        MsgBox("请选择行", MsgBoxStyle.Information)
                                    End If

                                End If

                            End If


                        End If

                    End If

            End Select
        End With

    End Sub

    Private Sub GridM_SetCellText(ByVal Sender As System.Object, ByVal e As FlexCell.Grid.SetCellTextEventArgs) Handles GridM.SetCellText

        With Sender

            Select Case e.Col

                ' ffcx runs only when YNCX is set, and only for text written into these columns.
                Case 15, 12, 16, 3, 6, 13, 48
                    If YNCX = True Then
                        ffcx()
                    End If
            End Select


        End With

    End Sub

    Private Sub GridM_MouseDown(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GridM.MouseDown
        On Error Resume Next
        Dim hitCell As Cell
        ' The paste menu item is enabled only when copydata holds more than blank text.
        If Trim(copydata) = "" Then
            Me.ToolStripMenuItem9.Enabled = False
        Else
            Me.ToolStripMenuItem9.Enabled = True
        End If

        hitCell = GridM.HitTest(e.X, e.Y)

        If Not (hitCell Is Nothing) Then
            ' mlngRow or mlngCol equal to -1 means no target cell is stored, so the click changes
            ' nothing.
            If (mlngRow = -1 Or mlngCol = -1) Then Exit Sub
            ' When the click lands on a cell other than the stored one, the clicked cell's text is
            ' copied into the stored cell.
            If hitCell.Row <> mlngRow Or hitCell.Col <> mlngCol Then
                GridM.Cell(mlngRow, mlngCol).Text = hitCell.Text
            End If
        End If

    End Sub

    Public Sub disyydj(ByVal ARow As Integer)
        With GridM

            TabControl3.SelectTab(2)
            TabPage14.Text = "引用单价"
            SplitContainer21.Visible = True
            SplitContainer21.Panel2Collapsed = True
            SplitContainer21.Refresh()

            ' Rows 1 and 2 of Grid9 hold the referenced row number and its name. Rows for the
            ' applied items are appended below them.
            Grid9.Rows = 3
            Dim ObjMC As Node

            Dim l As Integer, r As Integer

            ' This looks for the first row whose column 2 tag equals the column 15 tag of ARow. If
            ' none matches, the loop ends with l = .Rows and the method leaves, but the panel
            ' changes above have already been made.
            For l = 1 To .Rows - 1

                If .Cell(l, 2).Tag = .Cell(ARow, 15).Tag Then
                    r = l
                    Exit For
                End If
            Next
            If l > .Rows - 1 Then Exit Sub


            Grid9.Cell(1, 1).Text = "引用行数"
            Grid9.Cell(2, 1).Text = "引用清单名称"

            Grid9.Cell(1, 2).Text = l
            Grid9.Cell(2, 2).Text = .Cell(l, 6).Text
            Grid9.Cell(2, 2).WrapText = True


            ObjMC = m_Root.FindNode(l + 1)

            ' Each child of the found node adds the column 6 text of the grid row r places below
            ' l, so the children must sit right under their parent row.
            For r = 1 To ObjMC.Nodes.Count
                Grid9.AddItem("套用定额" & vbTab & .Cell(l + r, 6).Text, True)
                Grid9.Cell(2 + r, 2).WrapText = True
                Grid9.Row(2 + r).Height = 28
            Next
            .Focus()


            If FrmMAIN.CheckBox12.Checked = True Then

                ' The column 17 tag holds four comma-separated values: a construction/installation
                ' unit price low and high, then an equipment unit price low and high. When all
                ' four are empty (",,,"), the tooltip leaves out the ranges.
                If .Cell(ARow, 17).Tag <> ",,," Then
                    Dim r1() As String = .Cell(ARow, 17).Tag.Split(",")
                    FrmMAIN.ToolTip1.SetToolTip(GridM, "双击或右键查看或选择单价" _
                                    & vbCrLf & "你引用了第" & l & "行[" & .Cell(l, 6).Text _
                                    & "]的单价" & vbCrLf & "建安单价范围：" & r1(0) & "-" & r1(1) _
                                    & vbCrLf & "设备单价范围：" & r1(2) & "-" & r1(3))
                Else

                    FrmMAIN.ToolTip1.SetToolTip(GridM, "双击或右键查看或选择单价" _
                                   & vbCrLf & "你引用了第" & l & "行[" & .Cell(l, 6).Text _
                                   & "]的单价")

                End If

            End If

        End With
    End Sub

    Public Sub disyyjs(ByVal ARow As Integer)
        Dim l As Short
        With GridM

            TabPage14.Text = "引用基数"
            SplitContainer21.Visible = True
            SplitContainer21.Panel1Collapsed = True
            SplitContainer21.Refresh()

            Dim arjw() As String, aryby() As String
            ' The tag is read from the active row, not from ARow. For "-A1-B2,1", arjw is
            ' {"-A1-B2","1"} and aryby is {"", "A1", "B2"}, so entries are read from index 1 on,
            ' and the first empty entry ends the list.
            arjw = Split(.Cell(.ActiveCell.Row, 15).Tag, ",")
            aryby = Split(arjw(0), "-")

            Grid10.Rows = 1
            For l = 1 To aryby.Length - 1
                If aryby(l) = "" Then Exit For
                ' The inner loop uses the class field l through Me.l, because the local Short l is
                ' still counting through aryby.
                For Me.l = 1 To .Rows - 1
                    If .Cell(Me.l, 2).Tag = aryby(l) Then

                        ' When the flag after the comma is "1", each added row gets one extra
                        ' column set to "1".
                        If arjw(1) = "1" Then
                            Grid10.AddItem(Me.l & vbTab & .Cell(Me.l, 6).Text & vbTab & "1" & vbTab & "1", True)
                        Else
                            Grid10.AddItem(Me.l & vbTab & .Cell(Me.l, 6).Text & vbTab & "1", True)
                        End If

                        Exit For
                    End If
                Next

            Next

            TabControl3.SelectTab(2)
            .Focus()

            If FrmMAIN.CheckBox12.Checked = True Then
                FrmMAIN.ToolTip1.SetToolTip(GridM, "双击或右键查看或选择引用的基数")
            End If

        End With
    End Sub

End Class
