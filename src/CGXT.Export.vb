' Turns the main report grid (Grid1) into files and handles small grid interactions. The toolbar
' Excel export writes the grid to a time-stamped temporary workbook under the startup folder. It
' then reopens that workbook through Excel automation and copies the grid's headers, footers,
' margins, orientation, paper size, print area and page breaks into the sheet before saving it
' where the user chose. The other save handlers export directly to Excel, PDF or the grid's own
' format. Each export handler runs only when ZCMS is 0 and otherwise shows the mGetString_DYDC
' message.
Imports FlexCell
Imports System.Drawing.Printing

Partial Public Class CGXT
    Inherits System.Windows.Forms.Form

    Private Sub ToolStripButton31_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton3.ButtonClick
        On Error Resume Next
        Dim myExcel, myBook, mysheet, myRange As Object
        Dim n, jb, jb_str As String
        Dim n1, n2 As Node
        ' The three parts build an hhmmss stamp, e.g. 14:05:09 gives "140509". It is appended to
        ' the tree node text so repeated exports in the same session get distinct temporary file
        ' names.
        Dim nn As String = Format(Hour(TimeString), "00")
        Dim nn1 As String = Format(CLng(Minute(TimeString).ToString), "00")
        Dim nn2 As String = Format(CLng(Second(TimeString).ToString), "00")
        Dim SS As Object = nn & nn1 & nn2
        ' The selected tab decides which tree and grid give the report node. The tree node sits
        ' one row after the grid's active row, hence the +1. jb is the report title and is checked
        ' later to pick a fixed paper size.
        If TabControl3.SelectedIndex = 0 Then
            n2 = m_BZTree.FindNode(Grid5.ActiveCell.Row + 1)
            jb = n2.Text
            jb_str = n2.Parent.Text

        Else
            n1 = m_Tree.FindNode(Grid2.ActiveCell.Row + 1)
            jb = n1.Text
            jb_str = n1.Parent.Text
        End If

        ' With a single page, each cell holding the literal page-number placeholder is replaced by
        ' fixed text built from TotalPages, which is 1 here.
        If Grid1.TotalPages = 1 Then
            With Grid1
                Dim ss1 As Short = 0
                For i = 1 To .Rows - 1
                    For j = 1 To .Cols - 1
                        If .Cell(i, j).Text = "第 &P 页 共 &N 页" Then
                            .Cell(i, j).Text = "第1页 共" & .TotalPages & "页"
                        End If
                    Next
                Next
            End With


        End If

        ' FYXZSZ is shown modally before exporting. Its fyxssp field and CheckBox2 are read after
        ' it closes, to choose the Excel view and whether to open the saved file.
        FYXZSZ.ShowDialog()
        gd = 1
        If ZCMS = 0 Then
            Dim SaveFileDialog1 As New SaveFileDialog
            With SaveFileDialog1
                .Title = "选择保存路径"
                .Filter = "EXCEL(*.xls)|*.xls"
                .FileName = jdmc_str
                .FilterIndex = 1
                .OverwritePrompt = True
                .DefaultExt = "xls"
            End With
            If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then


                ' The grid is first exported to the temporary file without its own page settings.
                ' Excel then reopens that copy so the page setup can be applied through
                ' automation.
                Grid1.ExportToExcel(Application.StartupPath & "\TEMP\" & m_Tree.FindNode(Grid2.ActiveCell.Row + 1).Text & SS & ".xls", False, False)

                myExcel = CreateObject("Excel.Application")
                ' Alerts stay off while the sheet is set up, so Excel prompts do not block the
                ' automated steps.
                myExcel.DisplayAlerts = False
                myBook = myExcel.Workbooks.Open(Application.StartupPath & "\TEMP\" & m_Tree.FindNode(Grid2.ActiveCell.Row + 1).Text & SS & ".xls")
            Else
                ' Cancelling the dialog leaves before any Excel object is created, so there is
                ' nothing to release.
                Exit Sub

            End If
            mysheet = myBook.Worksheets(1)


            With mysheet.PageSetup
                .CenterHeader = Grid1.PageSetup.CenterHeader.ToString
                .LeftHeader = Grid1.PageSetup.LeftHeader.ToString
                .RightHeader = Grid1.PageSetup.RightHeader.ToString
                .CenterFooter = Grid1.PageSetup.CenterFooter.ToString
                .LeftFooter = Grid1.PageSetup.LeftFooter.ToString
                .RightFooter = Grid1.PageSetup.RightFooter.ToString
                ' Each grid margin is divided by 0.035 before it is given to Excel, e.g. a margin
                ' of 2 becomes about 57.1.
                .TopMargin = Grid1.PageSetup.TopMargin / 0.035
                .BottomMargin = Val(Grid1.PageSetup.BottomMargin) / 0.035
                .LeftMargin = Grid1.PageSetup.LeftMargin / 0.035
                .RightMargin = Grid1.PageSetup.RightMargin / 0.035
                .HeaderMargin = Grid1.PageSetup.HeaderMargin / 0.035
                .FooterMargin = Grid1.PageSetup.FooterMargin / 0.035
                Select Case Grid1.PageSetup.Landscape
                    Case True
                        .Orientation = 2 '.xlLandscape
                    Case False
                        .Orientation = 1 '.xlPortrait
                End Select
                With Grid1
                    ' Every horizontal page break stored on the grid becomes a manual break on the
                    ' sheet row with the same index. This keeps breaks added through the
                    ' insert-page-break menu.
                    For i = 1 To Grid1.HPageBreaks.Count()

                        mysheet.Rows(Grid1.HPageBreaks.Item(i).Location).PageBreak = 1
                    Next
                End With
                .CenterHorizontally = Grid1.PageSetup.CenterHorizontally
                .CenterVertically = Grid1.PageSetup.CenterVertically
                .FirstPageNumber = Grid1.PageSetup.FirstPageNumber

                ' These two report titles always get paper code 9 and skip the print area and
                ' title rows. They also set fyxssp to -1, which switches the window to view 2
                ' (page break preview) further down.
                If jb = "(13)单价分析表" Or jb = "17-建筑安装工程单价计算表" Then
                    .PaperSize = 9
                    FYXZSZ.fyxssp = -1
                Else

                    ' Only A4 and A3 are mapped. Any other paper name leaves Excel's default paper
                    ' size unchanged.
                    Select Case Grid1.PageSetup.PaperSize.PaperName.ToString
                        Case "A4"
                            .PaperSize = 9 '.xlPaperA4
                        Case "A3"
                            .PaperSize = 8 '.xlPaperA3
                    End Select
                    ' With 8 columns and 41 rows this gives "A1:G40". pl maps 27 to "AA" and so on.
                    .PrintArea = "A1:" & pl(Grid1.Cols - 1) & (Grid1.Rows - 1)
                    ' A positive count of title rows repeats rows 1 through that count on every
                    ' page, e.g. 3 gives "$1:$3". Zero or less clears the title rows.
                    If Grid1.PageSetup.PrintTitleRows > 0 Then

                        .PrintTitleRows = "$1:$" & Grid1.PageSetup.PrintTitleRows
                    Else
                        .PrintTitleRows = ""
                    End If
                End If
                .Zoom = Grid1.PageSetup.Zoom
                If FYXZSZ.fyxssp <> 0 Then
                    myExcel.ActiveWindow.View = 2
                    myExcel.ActiveWindow.Zoom = 100
                End If

            End With


            myExcel.DisplayAlerts = True
            ' Under On Error Resume Next, Err is cleared right before SaveAs. That way saveFailed
            ' reflects only the save and not errors left over from the setup steps above.
            Err.Clear()
            myBook.SaveAs(SaveFileDialog1.FileName, True)
            Dim saveFailed As Boolean = (Err.Number <> 0)


            ' Excel is quit, then every reference is dropped and a collection is forced. This
            ' releases the COM objects so the Excel process can exit.
            myExcel.Quit()
            mysheet = Nothing
            myBook = Nothing
            myExcel = Nothing
            GC.Collect()
            ' The saved file is opened with its associated program only when the dialog's checkbox
            ' was ticked and the save succeeded.
            If FYXZSZ.CheckBox2.Checked = True And Not saveFailed Then

                System.Diagnostics.Process.Start(SaveFileDialog1.FileName)
            End If
            If saveFailed Then
                MsgBox("导出EXCEL失败！", MsgBoxStyle.Exclamation)
            Else
                MsgBox("导出EXCEL完成！请仔细核对。", MsgBoxStyle.Information)
            End If

        Else

            MsgBox(mGetString_DYDC(), MsgBoxStyle.Information)

        End If


    End Sub
    ''' <summary>
    ''' Converts a 1-based column number into Excel column letters. 1 to 26 map directly. Above 26
    ''' it recurses on the quotient and the remainder, e.g. 52 gives pl(1) &amp; pl(26) = "AZ" and
    ''' 53 gives pl(2) &amp; pl(1) = "BA". Zero, negative or non-numeric input is returned
    ''' unchanged.
    ''' </summary>
    Public Function pl(ByVal aa As String) As String
        Select Case aa
            Case 1
                aa = "A"
            Case 2
                aa = "B"
            Case 3
                aa = "C"
            Case 4
                aa = "D"
            Case 5
                aa = "E"
            Case 6
                aa = "F"
            Case 7
                aa = "G"
            Case 8
                aa = "H"
            Case 9
                aa = "I"
            Case 10
                aa = "J"
            Case 11
                aa = "K"
            Case 12
                aa = "L"
            Case 13
                aa = "M"
            Case 14
                aa = "N"
            Case 15
                aa = "O"
            Case 16
                aa = "P"
            Case 17
                aa = "Q"
            Case 18
                aa = "R"
            Case 19
                aa = "S"
            Case 20
                aa = "T"
            Case 21
                aa = "U"
            Case 22
                aa = "V"
            Case 23
                aa = "W"
            Case 24
                aa = "X"
            Case 25
                aa = "Y"
            Case 26
                aa = "Z"
            Case Else
                If Val(aa) > 26 Then aa = pl(CStr(Int((Val(aa) - 1) / 26))) & pl(CStr((Val(aa) - 1) Mod 26 + 1))
        End Select
        Return aa
    End Function
    ''' <summary>
    ''' Repeats only the temporary export and the Excel open and close from the toolbar export, with
    ''' no page setup or save. Mog.RetCod is reset to 0 first.
    ''' </summary>
    Sub toexcel()
        On Error Resume Next
        Dim myExcel, myBook, mysheet, myRange, ss As Object
        Dim nn As String = Format(Hour(TimeString), "00")
        Dim nn1 As String = Format(CLng(Minute(TimeString).ToString), "00")
        Dim nn2 As String = Format(CLng(Second(TimeString).ToString), "00")
        ss = nn & nn1 & nn2
        Mog.RetCod = 0

        Grid1.ExportToExcel(Application.StartupPath & "\TEMP\" & m_Tree.FindNode(Grid2.ActiveCell.Row + 1).Text & ss & ".xls", False, False)

        myExcel = CreateObject("Excel.Application")
        myExcel.DisplayAlerts = False
        myBook = myExcel.Workbooks.Open(Application.StartupPath & "\TEMP\" & m_Tree.FindNode(Grid2.ActiveCell.Row + 1).Text & ss & ".xls")
        myBook.Close(False)
        myExcel.Quit()
        mysheet = Nothing
        myBook = Nothing
        myExcel = Nothing
        GC.Collect()

    End Sub

    ''' <summary>
    ''' Writes the grid straight to the chosen .xls path, so none of the Excel page-setup copying
    ''' from the toolbar export is applied.
    ''' </summary>
    Private Sub 保存到指定路径ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem333.Click
        On Error Resume Next
        If ZCMS = 0 Then
            gd = 1
            Dim SaveFileDialog1 As New SaveFileDialog
            With SaveFileDialog1
                .Title = "选择保存路径"
                .Filter = "EXCEL(*.xls)|*.xls"
                .FileName = jdmc_str
                .FilterIndex = 1
                .OverwritePrompt = True
                .DefaultExt = "xls"
            End With
            If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then

                Grid1.ExportToExcel(SaveFileDialog1.FileName, False, False)
            End If
        Else
            MsgBox(mGetString_DYDC(), MsgBoxStyle.Information)
        End If
    End Sub

    Private Sub ToolStripButton21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton21.Click
        On Error Resume Next
        If ZCMS = 0 Then
            gd = 1
            Dim SaveFileDialog1 As New SaveFileDialog
            With SaveFileDialog1
                .Title = "选择保存路径"
                .Filter = "PDF文本(*.pdf)|*.pdf"
                .FileName = jdmc_str
                .FilterIndex = 1
                .OverwritePrompt = True
                .DefaultExt = "pdf"
            End With
            If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then

                ' The PDF is produced by the grid component itself, with no Excel automation.
                Grid1.ExportToPDF(SaveFileDialog1.FileName)
            End If
        Else
            MsgBox(mGetString_DYDC(), MsgBoxStyle.Information)
        End If
    End Sub

    Private Sub ToolStripButton24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton24.Click
        On Error Resume Next
        If ZCMS = 0 Then
            gd = 1
            Dim SaveFileDialog1 As New SaveFileDialog
            With SaveFileDialog1
                .Title = "选择保存路径"
                .Filter = "软件格式(*.flx)|*.flx"
                .FileName = jdmc_str
                .FilterIndex = 1
                .OverwritePrompt = True
                .DefaultExt = "flx"
            End With
            If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then

                ' Saves in the grid component's native file format, which keeps the full grid
                ' state rather than an exported copy.
                Grid1.SaveFile(SaveFileDialog1.FileName)
            End If
        Else
            MsgBox(mGetString_DYDC(), MsgBoxStyle.Information)
        End If
    End Sub

    ''' <summary>
    ''' Shared by all five grids. Every key press ends with Handled set to True, so the Ctrl+C,
    ''' Ctrl+X and Ctrl+V checks are covered by the final line as well.
    ''' </summary>
    Private Sub Grid1_KeyDown(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Grid1.KeyDown, Grid2.KeyDown, Grid3.KeyDown, Grid4.KeyDown, Grid5.KeyDown
        If e.Control And e.KeyCode = Keys.C Then
            e.Handled = True
        End If
        If e.Control And e.KeyCode = Keys.X Then
            e.Handled = True
        End If
        If e.Control And e.KeyCode = Keys.V Then
            e.Handled = True
        End If
        e.Handled = True
    End Sub


    ''' <summary>
    ''' Sums DoubleValue over the selected block and skips rows whose height is 0. The total is
    ''' shown in the main form's status bar. For example, selecting two rows of 1 and 2 and of 3 and
    ''' 4, with the first row hidden, shows 7.
    ''' </summary>
    Private Sub Grid1_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Grid1.Click
        On Error Resume Next
        Dim jj As Double
        With Grid1.Selection
            jj = 0
            For i = .FirstRow To .LastRow
                If Grid1.Row(i).Height <> 0 Then
                    For j = .FirstCol To .LastCol
                        jj = jj + Grid1.Cell(i, j).DoubleValue
                    Next
                End If
            Next
            FrmMAIN.ToolStripStatusLabel3.Text = "求和＝" & jj

        End With
    End Sub

    Private Sub 插入分页符ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 插入分页符ToolStripMenuItem.Click
        On Error Resume Next
        ' The break is stored on the grid, and the toolbar export later copies it to Excel. Column
        ' 0 of that row is painted green as a visible marker, and the refresh shows it at once.
        Grid1.HPageBreaks.Add(Grid1.ActiveCell.Row)

        Grid1.Cell(Grid1.ActiveCell.Row, 0).BackColor = Color.Green
        Grid1.Refresh()
    End Sub

    Private Sub 删除分页符ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 删除分页符ToolStripMenuItem.Click
        On Error Resume Next
        ' Removes the break at the active row and clears the green marker set when the break was
        ' inserted.
        Grid1.HPageBreaks.Remove(Grid1.ActiveCell.Row)
        Grid1.Cell(Grid1.ActiveCell.Row, 0).ClearBackColor()
    End Sub

    Private Sub ToolStripComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripComboBox1.SelectedIndexChanged
        ' Applies the chosen font name to every cell in the current selection.
        Grid1.Selection.FontName = ToolStripComboBox1.Text
    End Sub
End Class
