''' <summary>
''' A form for editing a FlexCell grid file in Grid2 through toolbar and menu handlers for files,
''' formatting, rows, columns, borders and pictures. The field lj holds the current file path: load
''' opens it, New clears it, Open and Save As replace it, and Save writes to it or asks for a path
''' when it is empty. Grid1 and Grid3 are lookup lists loaded at startup. Double-clicking either
''' grid, or picking from ContextMenuStrip1, copies a column-1 value into Grid2's active cell. The
''' context menu is filled from Grid1 at load and rebuilt from Grid1 or Grid3 when the tab changes.
''' </summary>
Public Class CGMB
    ''' <summary>
    ''' Path of the file Grid2 is tied to, starting from MBLJ. An empty value means there is no path
    ''' yet, so the next Save opens a dialog first.
    ''' </summary>
    Dim lj As String = MBLJ
    Private Sub CGMB_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' With errors resumed, a missing or unreadable grid file leaves that grid as it was, and
        ' loading goes on to the next step.
        On Error Resume Next
        Dim oneFontFamily As FontFamily
        Dim fontFamilylist() As FontFamily
        fontFamilylist = System.Drawing.FontFamily.Families()
        Dim j As Integer
        j = 0    'loop control
        ' Fills the font-name combo with every installed font family, so picking one can be
        ' applied to the selection by name.
        For Each oneFontFamily In fontFamilylist
            Me.ToolStripComboBox1.Items.Add(oneFontFamily.Name)
            j = j + 1        'set j equal to j plus one
        Next

        Grid3.OpenFile(Application.StartupPath & "\FLEXGRID\系统变量.flxt")

        With Grid1
            ' The help file is read from a subfolder of FLEXGRID named by the text of
            ' FCGXT.Label5, so the lookup list follows whatever that label shows.
            .OpenFile(Application.StartupPath & "\FLEXGRID\" & FCGXT.Label5.Text & "\" & "help.flxt")

            ' Row 0 is skipped as the header. Each menu item reads "col1-col2 col3", and the menu
            ' handler later cuts the text at the first "-" to recover column 1.
            For i = 1 To .Rows - 1
                Call Me.ContextMenuStrip1.Items.Add(.Cell(i, 1).Text & "-" & .Cell(i, 2).Text & " " & .Cell(i, 3).Text)
            Next
        End With
        ' Grid2 opens last, from the path held in lj.
        Grid2.OpenFile(lj)

    End Sub

    Private Sub 新建NToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 新建NToolStripButton.Click
        ' Shrinking to one row and then growing to 15 drops every data row, leaving 14 empty rows
        ' under the first.
        Grid2.Rows = 1
        Grid2.Rows = 15
        Grid2.Cols = 10
        ' Clearing the path makes the next Save ask where to write instead of overwriting the file
        ' that was open before.
        lj = ""
    End Sub

    Private Sub 打开OToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 打开OToolStripButton.Click
        On Error Resume Next
        Dim fileDialogObj2 As New System.Windows.Forms.OpenFileDialog
        fileDialogObj2.Title = "选择打开的工程"
        fileDialogObj2.InitialDirectory = Application.StartupPath & "\FLEXGRID\" & FCGXT.Label5.Text
        fileDialogObj2.Filter = "单价分析表(*.flx)|*.flx|all files(*.*)|*.*"
        fileDialogObj2.FilterIndex = 1
        fileDialogObj2.ShowReadOnly = True
        fileDialogObj2.DefaultExt = "flx"
        If fileDialogObj2.ShowDialog() = DialogResult.OK Then
            ' The chosen path becomes the current one, so a later Save writes back to this file
            ' without asking.
            lj = fileDialogObj2.FileName
            Grid2.OpenFile(lj)
        End If
    End Sub

    Private Sub 保存SToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 保存SToolStripButton.Click
        On Error Resume Next
        Dim fileDialogObj1 As New System.Windows.Forms.SaveFileDialog
        ' Only a grid with no path gets the dialog. Cancelling it exits before anything is
        ' written.
        If lj = "" Then
            fileDialogObj1.Title = "选择保存路径"
            fileDialogObj1.InitialDirectory = Application.StartupPath & "\FLEXGRID\" & FCGXT.Label5.Text
            fileDialogObj1.Filter = "单价分析表(*.flx)|*.flx|all files(*.*)|*.*"
            fileDialogObj1.FilterIndex = 1
            fileDialogObj1.OverwritePrompt = True
            fileDialogObj1.DefaultExt = "flx"
            If fileDialogObj1.ShowDialog() = DialogResult.OK Then
                lj = fileDialogObj1.FileName
                ' A newly chosen path also clears the page setup's printer name before the first
                ' save.
                Grid2.PageSetup.PrinterName = ""
            Else
                Exit Sub
            End If
        End If
        ' Error resumption is on, so Err is cleared here so that the check below reflects only
        ' SaveFile and not an earlier step.
        Err.Clear()
        Grid2.SaveFile(lj)
        If Err.Number = 0 Then
            MsgBox("保存完成", MsgBoxStyle.OkOnly + MsgBoxStyle.Information)
        Else
            MsgBox(Err.Description, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical)
        End If
    End Sub

    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        Grid2.PrintPreview()

    End Sub

    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        Call Grid2.ShowPageSetupDialog()
    End Sub

    ''' <summary>
    ''' Save As. The new path is stored in lj before the Save handler runs, so that handler sees a
    ''' non-empty path, skips its own dialog and writes straight to it.
    ''' </summary>
    Private Sub ToolStripButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
        On Error Resume Next
        Dim fileDialogObj1 As New System.Windows.Forms.SaveFileDialog
        fileDialogObj1.Title = "选择保存路径"
        fileDialogObj1.InitialDirectory = Application.StartupPath & "\FLEXGRID\" & FCGXT.Label5.Text
        fileDialogObj1.Filter = "单价分析表(*.flx)|*.flx|all files(*.*)|*.*"
        fileDialogObj1.FilterIndex = 1
        fileDialogObj1.OverwritePrompt = True
        fileDialogObj1.DefaultExt = "flx"
        If fileDialogObj1.ShowDialog() = DialogResult.OK Then
            lj = fileDialogObj1.FileName
            保存SToolStripButton_Click(sender, e)
        End If
    End Sub

    Private Sub ToolStripButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton4.Click
        ' The new size comes from the active cell and is applied to the whole selection. With an
        ' active cell at 10.5, every selected cell becomes 11.5, whatever size it had before.
        Grid2.Selection.FontSize = Val(Grid2.ActiveCell.FontSize) + 1
    End Sub

    Private Sub ToolStripButton5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton5.Click
        ' Same as the larger-font button but one point down. Nothing keeps the result above zero.
        Grid2.Selection.FontSize = Val(Grid2.ActiveCell.FontSize) - 1
    End Sub

    Private Sub ToolStripButton6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton6.Click
        ' Bold, italic and underline are toggled from the active cell's state. If the active cell
        ' is bold, the whole selection becomes not bold, even cells that were not bold before.
        Grid2.Selection.FontBold = Not (Grid2.ActiveCell.Font.Bold)
    End Sub

    Private Sub ToolStripButton7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton7.Click
        Grid2.Selection.FontItalic = Not (Grid2.ActiveCell.Font.Italic)
    End Sub

    Private Sub ToolStripButton8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton8.Click
        Grid2.Selection.FontUnderline = Not (Grid2.ActiveCell.Font.Underline)
    End Sub

    Private Sub ToolStripComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripComboBox1.SelectedIndexChanged
        ' Applies the combo's text as the font name, so the combo must hold a family name as added
        ' at load.
        Grid2.Selection.FontName = ToolStripComboBox1.Text
    End Sub

    Private Sub ToolStripButton9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton9.Click
        ' These three buttons set the same top alignments as ToolStripMenuItem4 to 6.
        Grid2.Selection.Alignment = FlexCell.AlignmentEnum.AlignLeftTop
    End Sub

    Private Sub ToolStripButton10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton10.Click
        Grid2.Selection.Alignment = FlexCell.AlignmentEnum.AlignCenterTop
    End Sub

    Private Sub ToolStripButton11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton11.Click
        Grid2.Selection.Alignment = FlexCell.AlignmentEnum.AlignRightTop
    End Sub

    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        Grid2.Selection.Alignment = FlexCell.AlignmentEnum.AlignLeftCenter
    End Sub

    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        Grid2.Selection.Alignment = FlexCell.AlignmentEnum.AlignCenterCenter
    End Sub

    Private Sub ToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem3.Click
        Grid2.Selection.Alignment = FlexCell.AlignmentEnum.AlignRightCenter
    End Sub

    Private Sub ToolStripMenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem4.Click
        Grid2.Selection.Alignment = FlexCell.AlignmentEnum.AlignLeftTop
    End Sub

    Private Sub ToolStripMenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem5.Click
        Grid2.Selection.Alignment = FlexCell.AlignmentEnum.AlignCenterTop
    End Sub

    Private Sub ToolStripMenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem6.Click
        Grid2.Selection.Alignment = FlexCell.AlignmentEnum.AlignRightTop
    End Sub

    Private Sub ToolStripMenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem7.Click
        Grid2.Selection.Alignment = FlexCell.AlignmentEnum.AlignLeftBottom
    End Sub

    Private Sub ToolStripMenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem8.Click
        Grid2.Selection.Alignment = FlexCell.AlignmentEnum.AlignCenterBottom
    End Sub

    Private Sub ToolStripMenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem9.Click
        Grid2.Selection.Alignment = FlexCell.AlignmentEnum.AlignRightBottom
    End Sub

    Private Sub ToolStripButton12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton12.Click
        Grid2.Selection.InsertRows()
    End Sub

    Private Sub ToolStripButton13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton13.Click
        Grid2.Selection.DeleteByRow()
    End Sub

    Private Sub ToolStripButton14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton14.Click

    End Sub

    Private Sub ToolStripMenuItem18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem18.Click
        Grid2.Selection.InsertCols()
    End Sub

    Private Sub ToolStripMenuItem24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem24.Click
        ' The new column goes to the right of the active one. When the active cell is already in
        ' the last column (index Cols - 1), growing Cols adds it at the end. For example, with
        ' Cols = 10 and the active cell in column 9, Cols becomes 11. Otherwise InsertCol puts one
        ' column at the next index.
        If Grid2.ActiveCell.Col = Grid2.Cols - 1 Then
            Grid2.Cols = Grid2.Cols + 1
        Else
            Grid2.InsertCol(Grid2.ActiveCell.Col + 1, 1)


        End If
    End Sub

    Private Sub ToolStripButton15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton15.Click
        Grid2.Selection.DeleteByCol()
    End Sub

    Private Sub ToolStripButton16_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton16.ButtonClick
        Grid2.Selection.MergeCells = True
    End Sub

    Private Sub ToolStripMenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem10.Click
        Grid2.Selection.MergeCells = False
    End Sub

    Private Sub ToolStripButton17_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton17.ButtonClick
        Grid2.Selection.WrapText = True
    End Sub

    Private Sub ToolStripMenuItem11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem11.Click
        Grid2.Selection.WrapText = False
    End Sub

    Private Sub ToolStripMenuItem12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem12.Click
        ' Border edges are bit flags that can be added together. This call clears every edge of
        ' the selection.
        Grid2.Selection.Borders(FlexCell.EdgeEnum.EdgeAll) = FlexCell.LineStyleEnum.LineNone
    End Sub

    Private Sub ToolStripMenuItem13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem13.Click
        Grid2.Selection.Borders(FlexCell.EdgeEnum.EdgeTop) = FlexCell.LineStyleEnum.LineThin
    End Sub

    Private Sub ToolStripMenuItem14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem14.Click
        Grid2.Selection.Borders(FlexCell.EdgeEnum.EdgeBottom) = FlexCell.LineStyleEnum.LineThin
    End Sub

    Private Sub ToolStripMenuItem15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem15.Click
        Grid2.Selection.Borders(FlexCell.EdgeEnum.EdgeLeft) = FlexCell.LineStyleEnum.LineThin
    End Sub

    Private Sub ToolStripMenuItem16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem16.Click
        Grid2.Selection.Borders(FlexCell.EdgeEnum.EdgeRight) = FlexCell.LineStyleEnum.LineThin
    End Sub

    Private Sub ToolStripMenuItem17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem17.Click
        ' Adding the vertical and horizontal flags sets only the inner grid lines and leaves the
        ' outline untouched.
        Grid2.Selection.Borders(FlexCell.EdgeEnum.EdgeVertical + FlexCell.EdgeEnum.EdgeHorizontal) = FlexCell.LineStyleEnum.LineThin
    End Sub

    Private Sub ToolStripMenuItem19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem19.Click
        Grid2.Selection.Borders(FlexCell.EdgeEnum.EdgeVertical) = FlexCell.LineStyleEnum.LineThin
    End Sub

    Private Sub ToolStripMenuItem20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem20.Click
        Grid2.Selection.Borders(FlexCell.EdgeEnum.EdgeHorizontal) = FlexCell.LineStyleEnum.LineThin
    End Sub

    Private Sub ToolStripMenuItem21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem21.Click
        Grid2.Selection.Borders(FlexCell.EdgeEnum.EdgeOutline) = FlexCell.LineStyleEnum.LineThin
    End Sub

    Private Sub ToolStripMenuItem22_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem22.Click
        Grid2.Selection.Borders(FlexCell.EdgeEnum.EdgeOutline) = FlexCell.LineStyleEnum.LineMedium
    End Sub

    Private Sub ToolStripMenuItem23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem23.Click
        ' Inner lines thin, outer frame medium: two separate calls, because a single call gives
        ' one line style to every edge it names.
        Grid2.Selection.Borders(FlexCell.EdgeEnum.EdgeVertical + FlexCell.EdgeEnum.EdgeHorizontal) = FlexCell.LineStyleEnum.LineThin
        Grid2.Selection.Borders(FlexCell.EdgeEnum.EdgeOutline) = FlexCell.LineStyleEnum.LineMedium

    End Sub

    Private Sub ToolStripSplitButton2_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripSplitButton2.ButtonClick
        ' Sets every edge of the selection, inner and outer, to a thin line.
        Grid2.Selection.Borders(FlexCell.EdgeEnum.EdgeOutline + FlexCell.EdgeEnum.EdgeVertical + FlexCell.EdgeEnum.EdgeHorizontal) = FlexCell.LineStyleEnum.LineThin
    End Sub

    Private Sub ContextMenuStrip1_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuStrip1.ItemClicked
        On Error Resume Next

        ' Keeps the text before the first "-". An item built from "A1-Price 3" inserts "A1". A
        ' column-1 value that itself contains "-" is cut at that dash.
        Grid2.ActiveCell.Text = e.ClickedItem.Text.Split("-").GetValue(0)

    End Sub

    Private Sub Grid1_DoubleClick(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles Grid1.DoubleClick
        On Error Resume Next
        ' Copies column 1 of the row double-clicked in the lookup grid. Row is read from Grid1's
        ' own active cell, not from where Grid2's cursor sits.
        Grid2.ActiveCell.Text = Grid1.Cell(Grid1.ActiveCell.Row, 1).Text
    End Sub
    Private Sub Grid3_DoubleClick(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles Grid3.DoubleClick
        ' Same copy as for Grid1, but without error resumption, so a failure here is raised.
        Grid2.ActiveCell.Text = Grid3.Cell(Grid3.ActiveCell.Row, 1).Text

    End Sub

    Private Sub ToolStripLabel1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripLabel1.Click
        On Error Resume Next
        Dim x As String
        Dim res As Object
        x = "http://www.costhelp.example/2005/docs/help/CGXT/MBBJ.htm"
        ' Launches the browser by a fixed path with the help page as its argument. If that yields
        ' zero, the same command is tried from a second drive.
        res = Shell("C:\Program Files\Internet Explorer\Iexplore.exe " & x, vbNormalFocus)
        If res = 0 Then
            res = Shell("D:\Program Files\Internet Explorer\Iexplore.exe " & x, vbNormalFocus)
        End If
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        On Error Resume Next
        ' Tab 0 lists Grid1 and tab 1 lists Grid3. The menu is cleared before refilling so that
        ' items from the other grid do not pile up. Any other tab leaves the menu as it was.
        Select Case TabControl1.SelectedIndex
            Case 0
                With Grid1
                    Me.ContextMenuStrip1.Items.Clear()
                    For i = 1 To .Rows - 1
                        Call Me.ContextMenuStrip1.Items.Add(.Cell(i, 1).Text & "-" & .Cell(i, 2).Text & " " & .Cell(i, 3).Text)
                    Next
                End With
            Case 1
                With Grid3
                    Me.ContextMenuStrip1.Items.Clear()
                    For i = 1 To .Rows - 1
                        Call Me.ContextMenuStrip1.Items.Add(.Cell(i, 1).Text & "-" & .Cell(i, 2).Text & " " & .Cell(i, 3).Text)
                    Next
                End With

        End Select


    End Sub


    Private Sub ToolStripButton18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton18.Click
        Dim intETop As Short
        Dim intEBottom As Short
        ' Hides every row in the selection's row range, first to last inclusive. Columns in the
        ' selection play no part.
        intETop = Grid2.Selection.FirstRow
        intEBottom = Grid2.Selection.LastRow

        For i = intETop To intEBottom
            Grid2.Row(i).Visible = False
        Next
    End Sub
    Private Sub ToolStripButton19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton19.Click
        Dim intETop As Short
        Dim intEBottom As Short
        ' Shows every row in the selected range again, the reverse of the hide button. A hidden
        ' row only comes back if it lies inside that range.
        intETop = Grid2.Selection.FirstRow
        intEBottom = Grid2.Selection.LastRow

        For i = intETop To intEBottom
            Grid2.Row(i).Visible = True
        Next
    End Sub

    Private Sub ToolStripButton20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton20.Click
        ' Marks the active cell with a tag and shows the stored value in a message box.
        Grid2.ActiveCell.Tag = "1"
        MsgBox(Grid2.ActiveCell.Tag)
    End Sub

    Private Sub ToolStripMenuItem25_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem25.Click
        ' Resets the active cell's tag to 0.
        Grid2.ActiveCell.Tag = 0
    End Sub

    Private Sub ToolStripButton21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton21.Click
        On Error Resume Next
        Dim aa As String
        ' Hours, minutes and seconds are each padded to two digits and joined into a key for the
        ' picture. At 09:05:07 the key is "090507".
        aa = Format(Hour(TimeString), "00")

        Dim bb As String
        Dim bbb As Integer
        bbb = Minute(TimeString)
        bb = Format(bbb, "00")

        Dim cc As String
        Dim ccc As Integer
        ccc = Second(TimeString)
        cc = Format(ccc, "00")

        Dim fileDialogObj2 As New System.Windows.Forms.OpenFileDialog
        fileDialogObj2.Title = "选择需要的图片文件"
        fileDialogObj2.InitialDirectory = ""
        fileDialogObj2.Filter = "图片(*.jpg)|*.jpg|all files(*.*)|*.*"
        fileDialogObj2.FilterIndex = 1
        fileDialogObj2.ShowReadOnly = True
        fileDialogObj2.DefaultExt = "jpg"
        ' The picture is added to the grid's image collection under that key, and the active cell
        ' then refers to it by the same key.
        If fileDialogObj2.ShowDialog() = DialogResult.OK Then
            Grid2.Images.Add(fileDialogObj2.FileName, aa & bb & cc)
            Grid2.ActiveCell.SetImage(aa & bb & cc)
            ' A cell still on general alignment is switched to left-center so the picture has a
            ' set position. Any alignment chosen earlier is left unchanged.
            If Grid2.ActiveCell.Alignment = FlexCell.AlignmentEnum.AlignGeneral Then
                Grid2.ActiveCell.Alignment = FlexCell.AlignmentEnum.AlignLeftCenter
            End If

        End If
    End Sub


End Class
