' Event handlers for a form that edits a grid of line items, sending its rows to other dialogs and
' recomputing or saving the result. Most edits end with a call to jsdj, which recomputes after a
' value changes or a modal dialog closes. The shared mode value XTGZMS chooses between two
' calculation branches and which cells are copied. Pressing Enter recomputes and then clicks
' Button9, which saves through one of two routines depending on which FrmMAIN.TabControl3 tab is
' selected.
Partial Public Class F_TQDE
    Inherits System.Windows.Forms.Form

    Friend WithEvents Button9 As System.Windows.Forms.Button

    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        On Error Resume Next
        Dim rs As New ADODB.Connection
        Dim maxNo As Double

        ' The scan starts at 1000, so the number offered is the highest 电算号 plus one, and never
        ' below 1001. For example, a highest value of 1234 gives 1235, and an empty table gives
        ' 1001.
        maxNo = 1000
        strSQL = "select 电算号 from 定额库 "
        rs.Open("Provider=Microsoft.jet.OLEDB.4.0;Data source=" & BCDEStpath & ";Jet OLEDB:Database Password=" & mGetString_mSst())
        If RST.State = 1 Then RST.Close()
        RST.Open(strSQL, rs)
        Do While (Not RST.EOF)
            If Val(RST.Fields("电算号").Value) > maxNo Then maxNo = Val(RST.Fields("电算号").Value)
            RST.MoveNext()
        Loop
        RST.Close()
        rs.Close()

        ' The number and category are fixed and their controls locked before the dialog opens, so
        ' the new entry is stored as a supplementary item under the computed number.
        F_DEBJXT.Button4.Enabled = False
        F_DEBJXT.ComboBox1.Text = "补充定额"
        F_DEBJXT.ComboBox1.Enabled = False
        F_DEBJXT.ComboBox2.Text = maxNo + 1
        F_DEBJXT.ComboBox2.Enabled = False
        F_DEBJXT.TextBox1.Text = Me.TextBox2.Text
        F_DEBJXT.TextBox2.Text = Me.TextBox5.Text
        F_DEBJXT.TextBox3.Text = Me.TextBox4.Text
        F_DEBJXT.TextBox4.Text = Me.TextBox2.Text

        ' For modes 1 to 5 this replaces the TextBox4 value set just above with row 12, column 5
        ' of Grid2.
        Select Case XTGZMS
            Case 1, 3, 4
                F_DEBJXT.ComboBox3.Text = Me.Grid2.Cell(12, 3).Text
                F_DEBJXT.TextBox4.Text = Me.Grid2.Cell(12, 5).Text
            Case 2, 5
                F_DEBJXT.ComboBox3.Text = Me.Grid2.Cell(12, 3).Text
                F_DEBJXT.TextBox4.Text = Me.Grid2.Cell(12, 5).Text
        End Select

        ' Each source row's columns 1 and 6 go into the target's columns 1 and 4. A blank row is
        ' added after each copy so the next index exists in the target grid.
        For i = 1 To Grid1.Rows - 1
            F_DEBJXT.Grid1.Cell(i, 1).Text = Me.Grid1.Cell(i, 1).Text
            F_DEBJXT.Grid1.Cell(i, 4).Text = Me.Grid1.Cell(i, 6).Text
            F_DEBJXT.Grid1.AddItem("", True)
        Next

        Call F_DEBJXT.cl(FrmMAIN.Grid3.Cell(1, 1).Text)
        F_DEBJXT.ShowDialog()

    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox2.SelectedIndexChanged
        On Error Resume Next

        Label18.Text = ""
        If Me.ComboBox2.Text = "不计入" Then
            ' ycrg and ycjx are the factors the label text describes as labour and machinery
            ' multipliers. Any other selection leaves them unchanged, but jsdj still runs.
            ycrg = 1 : ycjx = 1
        ElseIf Me.ComboBox2.Text = "强涌潮地区" Then
            ycrg = 1.45 : ycjx = 1.33
            Label18.Text = "你选择为[强涌潮地区]，人工将扩大1.45；机械将扩大1.33"
        ElseIf Me.ComboBox2.Text = "一般涌潮地区" Then
            ycrg = 1.28 : ycjx = 1.13
            Label18.Text = "你选择为[一般涌潮地区]，人工将扩大1.28；机械将扩大1.13"
        End If
        Call jsdj()

    End Sub

    Private Sub F_TQDE_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        On Error Resume Next

        ' Enter always triggers the save button. The recalculation before it runs only when
        ' TextBox1 has text.
        If e.KeyChar = Chr(13) Then
            If Me.TextBox1.Text <> "" Then
                Call deggjs()
                Select Case XTGZMS
                    Case 1, 3, 4
                        Call jszjsl()
                    Case 2, 5
                        Call bbsljs()
                End Select
            End If
            Me.Button9.Focus()
            Me.Button9.PerformClick()
        End If

    End Sub


    Private Sub Grid1_ButtonClick(ByVal Sender As Object, ByVal e As FlexCell.Grid.ButtonClickEventArgs) Handles Grid1.ButtonClick
        gljxzct()

    End Sub
    Sub gljxzct()
        Dim CLXZ As New CLXZ

        ' Puts the picker 715 pixels left of the screen's right edge. Because ShowDialog blocks,
        ' jsdj recomputes only after the picker closes.
        CLXZ.Left = My.Computer.Screen.Bounds.Width - 715
        CLXZ.qdlx = 2
        Call CLXZ.lx("123")
        CLXZ.ShowDialog()
        Call jsdj()
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked = True Then
            ' Appends the main form's combo text unless the last three characters already equal
            ' it, so repeated checks do not add the suffix twice.
            If Microsoft.VisualBasic.Right(TextBox1.Text, 3) <> FrmMAIN.ComboBox1.Text Then TextBox1.Text = TextBox1.Text & FrmMAIN.ComboBox1.Text
            If Microsoft.VisualBasic.Right(TextBox3.Text, 3) <> FrmMAIN.ComboBox1.Text Then TextBox3.Text = TextBox3.Text & FrmMAIN.ComboBox1.Text
        End If
    End Sub

    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        On Error Resume Next
        ' Sends the active row's column 1 value to the price dialog and runs its query before
        ' showing it. The totals are recomputed once it closes.
        F_CLJGXG.Grid1.Cell(1, 1).Text = Me.Grid1.Cell(Grid1.ActiveCell.Row, 1).Text
        Call F_CLJGXG.chaxun()
        F_CLJGXG.ShowDialog()
        Call jsdj()
    End Sub

    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        On Error Resume Next
        Grid1.Selection.InsertRows()
        ' New rows get "1" in columns 7 and 17, the same defaults Button13 uses.
        Grid1.Cell(Grid1.ActiveCell.Row, 7).Text = "1"
        Grid1.Cell(Grid1.ActiveCell.Row, 17).Text = "1"
    End Sub

    Private Sub ToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem3.Click
        On Error Resume Next
        Dim i As Int16
        i = MsgBox("确认要删除行吗?", vbYesNo, "系统提示")
        If i = vbYes Then Grid1.Selection.DeleteByRow()
    End Sub

    Private Sub ToolStripMenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem4.Click
        ' Moves the active row one place up; ToolStripMenuItem5 moves it one place down.
        Grid1.Row(Grid1.ActiveCell.Row).Position = Grid1.ActiveCell.Row - 1
    End Sub

    Private Sub ToolStripMenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem5.Click
        Grid1.Row(Grid1.ActiveCell.Row).Position = Grid1.ActiveCell.Row + 1
    End Sub

    Private Sub ToolStripMenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem6.Click
        On Error Resume Next
        If InStr(1, Grid1.Cell(Grid1.ActiveCell.Row, 6).Text, "[") > 0 Then
            ' The argument 1 is the start position, so every "[" and then every "]" in column 6 is
            ' removed. This undoes the wrapping that ToolStripMenuItem7 adds.
            Grid1.Cell(Grid1.ActiveCell.Row, 6).Text = Replace(Grid1.Cell(Grid1.ActiveCell.Row, 6).Text, "[", "", 1)
            Grid1.Cell(Grid1.ActiveCell.Row, 6).Text = Replace(Grid1.Cell(Grid1.ActiveCell.Row, 6).Text, "]", "", 1)
        End If
    End Sub

    Private Sub ToolStripMenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem7.Click
        On Error Resume Next
        ' Wraps the cell in brackets only if it has no "[" yet, so applying it twice does not nest
        ' the brackets.
        If InStr(1, Grid1.Cell(Grid1.ActiveCell.Row, 6).Text, "[") <= 0 Then Grid1.Cell(Grid1.ActiveCell.Row, 6).Text = "[" & Grid1.Cell(Grid1.ActiveCell.Row, 6).Text & "]"
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        FMSHNT.lx = "zc"
        FMSHNT.Show()
    End Sub

    Private Sub Grid1_KeyDown(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Grid1.KeyDown, Grid2.KeyDown
        ' Shared by both grids: Ctrl+C is marked handled, and any other key passes the active
        ' cell's text through ToDBC.
        If e.Control And e.KeyCode = Keys.C Then
            e.Handled = True
        Else
            Sender.ActiveCell.Text = ToDBC(Sender.ActiveCell.Text)
        End If
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        If FrmMAIN.TabControl3.SelectedIndex = 4 Then baocunjcdj() Else baocun()
    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        jsdj()
    End Sub

    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
        Grid1.AddItem("", True)
        ' The appended row gets the same defaults as an inserted row, and its column 2 is selected
        ' before the picker opens.
        Grid1.Cell(Grid1.Rows - 1, 7).Text = "1" : Grid1.Cell(Grid1.Rows - 1, 17).Text = "1"
        Grid1.Range(Grid1.Rows - 1, 2, Grid1.Rows - 1, 2).SelectCells()
        Call gljxzct()
    End Sub

End Class
