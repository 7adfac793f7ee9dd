' Moves one quota line between a FlexCell grid row and this form. chakan loads the row's stored
' fields (through ROWCELL) into text boxes, combo boxes, Grid2 and Grid1. baocunjcdj writes the
' edited values back into the active row of the target grid, then closes and disposes the form.
' Both sides share fixed column numbers and comma-joined layouts (columns 25, 26, 27, 31, 32), and
' which Grid2 rows go into those lists depends on XTGZMS being 1, 3, 4 or 2, 5, so matching save
' and load branches must change together. Click, mouse-up and key-up handlers call jsdj to keep
' the price current and show selection sums in Label16, and Button12 folds and merges material
' rows.
Imports FlexCell

Partial Public Class F_TQDE
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Shows the sum of the visible selected cells of whichever of Grid1 or Grid2 was clicked last.
    ''' </summary>
    Friend WithEvents Label16 As System.Windows.Forms.Label
    ''' <summary>
    ''' Attached to Grid1 on each Grid1 click; ToolStripMenuItem1 inside it is enabled only for
    ''' category 20 codes.
    ''' </summary>
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' mg defaults to FJCDJ.GridM, and the row written is mg's active cell row, so the caller must
    ''' leave the cursor on the quota row. YNsrdeh is False for the whole write and True only after
    ''' it, and YNCX is False while cells are being set. Under On Error Resume Next a failing
    ''' statement is skipped and the rest still runs.
    ''' </summary>
    Sub baocunjcdj(Optional ByVal mg As FlexCell.Grid = Nothing)
        On Error Resume Next
        YNsrdeh = False
        If mg Is Nothing Then mg = FJCDJ.GridM
        '判断用户是否填完定额，如果没有填完就保存弹出此窗口
        With mg
            TQDErow = .ActiveCell.Row
            ' Redraw is suspended for the bulk writes and restored just before Refresh at the end.
            .AutoRedraw = False
            YNCX = False
            ' When RJCSGRID cell (9,2) is 1, column 6 is always overwritten from TextBox2;
            ' otherwise only an empty column 6 is filled.
            If FrmMAIN.RJCSGRID.Cell(9, 2).Text = 1 Then
                .Cell(TQDErow, 6).Text = TextBox2.Text
            ElseIf .Cell(TQDErow, 6).Text = "" Then
                .Cell(TQDErow, 6).Text = TextBox2.Text
            End If
            ' An empty quantity in column 12 takes the value of the row above.
            If .Cell(TQDErow, 12).Text = "" Then .Cell(TQDErow, 12).Text = .Cell(TQDErow - 1, 12).Text
            .Cell(TQDErow, 20).Text = TextBox12.Text
            ' Column 34 joins Grid3 column 1, rows 1 to 5, with a dash separator, giving five
            ' fields.
            .Cell(TQDErow, 34).Text = Grid3.Cell(1, 1).Text & "─" & Grid3.Cell(2, 1).Text & "─" & Grid3.Cell(3, 1).Text & "─" & Grid3.Cell(4, 1).Text & "─" & Grid3.Cell(5, 1).Text
            Select Case XTGZMS
                Case 3, 1, 4 '类建筑安装
                    ' Both mode groups store Grid2 row 12 columns 3 and 6 into columns 10 and 15.
                    .Cell(TQDErow, 10).Text = Grid2.Cell(12, 3).Text
                    .Cell(TQDErow, 15).Text = Grid2.Cell(12, 6).Text
                Case 5, 2 '类建筑安装
                    .Cell(TQDErow, 10).Text = Grid2.Cell(12, 3).Text
                    .Cell(TQDErow, 15).Text = Grid2.Cell(12, 6).Text
            End Select
            .Cell(TQDErow, 23).Text = ComboBox1.Text
            .Cell(TQDErow, 5).Text = TextBox3.Text
            .Cell(TQDErow, 24).Text = ComboBox4.Text
            .Cell(TQDErow, 33).Text = TextBox13.Text
            '单价分析
            Dim Arr() As String
            Dim obj, Xtzhi As String
            Select Case XTGZMS
                Case 3, 1, 4 '类建筑安装
                    ' Seven fields from Grid2 column 4, rows 2, 3, 4, 7, 8, 9, 10; chakan reads
                    ' them back by position, so the order must match.
                    .Cell(TQDErow, 25).Text = Grid2.Cell(2, 4).Text & "," & Grid2.Cell(3, 4).Text & "," & Grid2.Cell(4, 4).Text & "," & Grid2.Cell(7, 4).Text & "," & Grid2.Cell(8, 4).Text & "," & Grid2.Cell(9, 4).Text & "," & Grid2.Cell(10, 4).Text
                    ' The old column 27 list is split so that its elements from index 26 on
                    ' survive the rewrite.
                    Arr = Split(.Cell(TQDErow, 27).Text, ",")
                    obj = ""
                    ' Element 29 of that tail is refreshed from Grid3 cell (5,6) only when the old
                    ' list has at least 30 elements.
                    If Arr.Length > 29 Then Arr(29) = Grid3.Cell(5, 6).Text  '安全文明施工费比例
                    For i = 26 To Arr.Length
                        obj = obj & "," & Arr(i)
                    Next
                    ' The new prefix has exactly 26 fields (three totals, 17 Grid2 cells, six tj
                    ' amounts), indices 0 to 25, so the appended tail puts old element 26 back at
                    ' 26 and the refreshed element stays at 29. Example: an old 32-element list
                    ' becomes 26 new fields plus 6 kept.
                    .Cell(TQDErow, 27).Text = TJ_RGHJ & "," & TJ_CLHJ & "," & TJ_JXHJ & "," & Grid2.Cell(1, 6).Text & "," & Grid2.Cell(2, 5).Text & "," & Grid2.Cell(2, 6).Text & "," & Grid2.Cell(3, 5).Text & "," & Grid2.Cell(3, 6).Text & "," & Grid2.Cell(4, 5).Text & "," & Grid2.Cell(4, 6).Text & "," & Grid2.Cell(6, 6).Text & "," & Grid2.Cell(7, 5).Text & "," & Grid2.Cell(7, 6).Text & "," & Grid2.Cell(8, 5).Text & "," & Grid2.Cell(8, 6).Text & "," & Grid2.Cell(9, 5).Text & "," & Grid2.Cell(9, 6).Text & "," & Grid2.Cell(10, 5).Text & "," & Grid2.Cell(10, 6).Text & "," & Grid2.Cell(11, 6).Text & "," & tjlxclf & "," & tjqtclf & "," & tjtzclf & "," & tjqtjxf & "," & tjlxjcf & "," & tjqtjcf & obj
                    .Cell(TQDErow, 28).Text = Grid2.Cell(12, 5).Text
                Case 2, 5 '类建筑安装
                    ' Mode 2/5 adds row 5, giving eight fields; chakan reads Arr(0) to Arr(7).
                    .Cell(TQDErow, 25).Text = Grid2.Cell(2, 4).Text & "," & Grid2.Cell(3, 4).Text & "," & Grid2.Cell(4, 4).Text & "," & Grid2.Cell(5, 4).Text & "," & Grid2.Cell(7, 4).Text & "," & Grid2.Cell(8, 4).Text & "," & Grid2.Cell(9, 4).Text & "," & Grid2.Cell(10, 4).Text
                    ' Here the list is rebuilt from 18 fields with no tail kept; field 12 is the
                    ' numeric sum of Grid2 (7,7) and (8,7), so 1.5 and 2 store 3.5.
                    .Cell(TQDErow, 27).Text = TJ_RGHJ & "," & TJ_CLHJ & "," & TJ_JXHJ & "," & Grid2.Cell(1, 7).Text & "," & Grid2.Cell(2, 5).Text & "," & Grid2.Cell(2, 7).Text & "," & Grid2.Cell(3, 7).Text & "," & Grid2.Cell(4, 7).Text & "," & Grid2.Cell(5, 7).Text & "," & Grid2.Cell(6, 7).Text & "," & Grid2.Cell(8, 7).Text & "," & Grid2.Cell(7, 7).DoubleValue + Grid2.Cell(8, 7).DoubleValue & "," & tjlxclf & "," & tjqtclf & "," & tjtzclf & "," & tjqtjxf & "," & tjlxjcf & "," & tjqtjcf
                    .Cell(TQDErow, 28).Text = Grid2.Cell(12, 5).Text
            End Select
            ' Seven fields, restored by chakan in this order into TextBox7, 6, 8, 9, ycrg, ycjx
            ' and ComboBox2.
            .Cell(TQDErow, 26).Text = TextBox7.Text & "," & TextBox6.Text & "," & TextBox8.Text & "," & TextBox9.Text & "," & ycrg & "," & ycjx & "," & ComboBox2.Text '1-单价 2-合价 3-所摊定额数量 4-实际数量
            .Cell(TQDErow, 29).Text = TextBox5.Text
            .Cell(TQDErow, 30).Text = TextBox4.Text
            Select Case XTGZMS
                Case 3, 1, 4 '类建筑安装
                    ' Column 32 keeps the Grid2 column 3 flags that Grid2_Click uses to lock
                    ' column 4.
                    .Cell(TQDErow, 32).Text = Grid2.Cell(2, 3).Text & "," & Grid2.Cell(3, 3).Text & "," & Grid2.Cell(4, 3).Text & "," & Grid2.Cell(7, 3).Text & "," & Grid2.Cell(8, 3).Text & "," & Grid2.Cell(9, 3).Text & "," & Grid2.Cell(10, 3).Text
                Case 5, 2 '类建筑安装
                    ' This mode takes rows 2 to 5 and 8 to 10, skipping row 7, and chakan restores
                    ' the seventh field to row 10.
                    .Cell(TQDErow, 32).Text = Grid2.Cell(2, 3).Text & "," & Grid2.Cell(3, 3).Text & "," & Grid2.Cell(4, 3).Text & "," & Grid2.Cell(5, 3).Text & "," & Grid2.Cell(8, 3).Text & "," & Grid2.Cell(9, 3).Text & "," & Grid2.Cell(10, 3).Text
            End Select
            '各材料数量 
            Xtzhi = ""
            ' Five fields per Grid1 data row (columns 1, 5, 6, 7, 17), each preceded by a comma;
            ' with no data rows the result is empty.
            For x = 1 To Grid1.Rows - 1
                Xtzhi = Xtzhi & "," & Grid1.Cell(x, 1).Text & "," & Grid1.Cell(x, 5).Text & "," & Grid1.Cell(x, 6).Text & "," & Grid1.Cell(x, 7).Text & "," & Grid1.Cell(x, 17).Text
            Next
            ' Unless PSFA holds the one scheme name tested, the whole row background is reset to
            ' white before columns 1 to 16 get their font settings.
            If PSFA <> "经典方案" Then
                .Range(TQDErow, 1, TQDErow, .Cols - 1).BackColor = Color.White
            End If

            .Range(TQDErow, 1, TQDErow, 16).ForeColor = Color.Maroon
            .Range(TQDErow, 1, TQDErow, 16).FontSize = 9

            ' Column 17 is quantity times unit price (columns 12 and 15), rounded to the decimal
            ' count in DomainUpDown4 with a leading digit and no grouping; 2.5 × 40 with 2
            ' decimals gives 100.00.
            .Cell(TQDErow, 17).Text = FormatNumber(.Cell(TQDErow, 12).DoubleValue * .Cell(TQDErow, 15).DoubleValue, FrmMAIN.DomainUpDown4.Text, TriState.True, TriState.False, TriState.False)
            ' Mid from position 2 drops the leading comma left by the loop.
            .Cell(TQDErow, 31).Text = Mid(Xtzhi, 2)
            YNCX = True
            .AutoRedraw = True
            .Refresh()

        End With
        YNsrdeh = True
        ' The form closes and disposes itself, so nothing may use it after a save.
        Me.Close()
        Me.Dispose()
    End Sub
    ''' <summary>
    ''' Writes the applied quota into the active row of FXMQD.GridM, as baocunjcdj does for FJCDJ.
    ''' </summary>
    Sub baocun()
        baocunjcdj(FXMQD.GridM)
    End Sub
    ''' <summary>
    ''' Fills the form from ROWCELL, indexed by the same grid columns baocunjcdj writes, then
    ''' recalculates. Under On Error Resume Next, a stored list with too few fields leaves the
    ''' affected controls at their previous values instead of stopping the load.
    ''' </summary>
    Sub chakan()
        On Error Resume Next
        '读取数据
        TextBox2.Text = ROWCELL(6)
        TextBox11.Text = ROWCELL(3)
        TextBox12.Text = ROWCELL(20)
        ComboBox1.Text = ROWCELL(23)
        TextBox3.Text = ROWCELL(5)
        ' Column 5 feeds both TextBox3 and TextBox1, but only TextBox3 is written back on save.
        TextBox1.Text = ROWCELL(5)
        ComboBox4.Text = ROWCELL(24)
        TextBox13.Text = ROWCELL(33)

        '定额数量
        Select Case XTGZMS
            Case 3, 1, 4 '类建筑安装
                Grid2.Cell(12, 3).Text = ROWCELL(10)
                Grid2.Cell(12, 6).Text = ROWCELL(15)
            Case 5, 2 '类建筑安装
                Grid2.Cell(12, 3).Text = ROWCELL(10)
                Grid2.Cell(12, 6).Text = ROWCELL(15)
        End Select


        '单价计算--------------------------------------------------------------------------begin
        Select Case XTGZMS
            Case 3, 1, 4 '类建筑安装
                ' Positions mirror the save branch: seven fields into rows 2, 3, 4, 7, 8, 9, 10.
                Dim Arr() As String = Split(ROWCELL(25), ",")
                Grid2.Cell(2, 4).Text = Arr(0)
                Grid2.Cell(3, 4).Text = Arr(1)
                Grid2.Cell(4, 4).Text = Arr(2)
                Grid2.Cell(7, 4).Text = Arr(3)
                Grid2.Cell(8, 4).Text = Arr(4)
                Grid2.Cell(9, 4).Text = Arr(5)
                Grid2.Cell(10, 4).Text = Arr(6)
                Dim Arrs() As Object = Split(ROWCELL(32), ",")
                Grid2.Cell(2, 3).Text = Arrs(0)
                Grid2.Cell(3, 3).Text = Arrs(1)
                Grid2.Cell(4, 3).Text = Arrs(2)
                Grid2.Cell(7, 3).Text = Arrs(3)
                Grid2.Cell(8, 3).Text = Arrs(4)
                Grid2.Cell(9, 3).Text = Arrs(5)
                Grid2.Cell(10, 3).Text = Arrs(6)

                Grid2.Cell(12, 5).Text = ROWCELL(28)

            Case 5, 2 '类建筑安装
                ' Eight fields in this mode, including row 5.
                Dim Arr() As String = Split(ROWCELL(25), ",")
                Grid2.Cell(2, 4).Text = Arr(0)
                Grid2.Cell(3, 4).Text = Arr(1)
                Grid2.Cell(4, 4).Text = Arr(2)
                Grid2.Cell(5, 4).Text = Arr(3)
                Grid2.Cell(7, 4).Text = Arr(4)
                Grid2.Cell(8, 4).Text = Arr(5)
                Grid2.Cell(9, 4).Text = Arr(6)
                Grid2.Cell(10, 4).Text = Arr(7)
                ' Arrs(4) goes to row 8 because the save skips row 7 in this mode.
                Dim Arrs() As Object = Split(ROWCELL(32), ",")
                Grid2.Cell(2, 3).Text = Arrs(0)
                Grid2.Cell(3, 3).Text = Arrs(1)
                Grid2.Cell(4, 3).Text = Arrs(2)
                Grid2.Cell(5, 3).Text = Arrs(3)
                Grid2.Cell(8, 3).Text = Arrs(4)
                Grid2.Cell(9, 3).Text = Arrs(5)
                Grid2.Cell(10, 3).Text = Arrs(6)

                Grid2.Cell(12, 5).Text = ROWCELL(28)

        End Select

        '单价计算-------------------------------------------------------------------------end
        '匹配+++++++++++++++++++1-基价单价，2-换算单价、3-定额所摊数量 、4-实际施工数量]

        Dim Arr2() As String = Split(ROWCELL(26), ",") '1-单价，2-合价、3-摊销量 、4-实际用量]
        TextBox7.Text = Arr2(0)
        TextBox6.Text = Arr2(1)
        TextBox8.Text = Arr2(2)
        TextBox9.Text = Arr2(3)
        ' ycrg and ycjx are shared fields; the save writes them back as fields 5 and 6 of column
        ' 26.
        ycrg = Arr2(4)
        ycjx = Arr2(5)
        ComboBox2.Text = Arr2(6)
        TextBox5.Text = ROWCELL(29)

        TextBox4.Text = ROWCELL(30)


        '各材料数量
        Dim Arr4() As String = Split(ROWCELL(31), ",")
        ' Setting Rows to 1 removes every data row before the material list is rebuilt.
        Grid1.Rows = 1
        ' Rows added equal fields divided by five: 10 fields run x from 0 to 1, giving two rows.
        ' An empty column 31 splits into one empty field, so 1/5 - 1 = -0.8 and no rows are added.
        For x As Short = 0 To Arr4.Length / 5 - 1
            Grid1.AddItem("", True)
            Grid1.Cell(x + 1, 1).Text = Arr4(x * 5)
            Grid1.Cell(x + 1, 5).Text = Arr4(x * 5 + 1)
            Grid1.Cell(x + 1, 6).Text = Arr4(x * 5 + 2)
            Grid1.Cell(x + 1, 7).Text = Arr4(x * 5 + 3)
            Grid1.Cell(x + 1, 17).Text = Arr4(x * 5 + 4)
        Next
        Grid1.Refresh()
        ' Recalculation runs only after every control is loaded; cljdj takes the ComboBox1 value
        ' just restored.
        cljdj(ComboBox1.Text)
        jsdj()
        jzbz()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Opens F_DEXZ modally, so this handler waits until that form closes.
        F_DEXZ.ShowDialog()
    End Sub

    ''' <summary>
    ''' On each row whose column 3 flag reads "1", column 4 is locked; otherwise it is unlocked, so
    ''' edit rights follow the flags restored by chakan.
    ''' </summary>
    Private Sub Grid2_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Grid2.Click
        On Error Resume Next
        Dim Grid As Grid, Grid4 As Grid
        Dim Selection As Selection
        Dim Sum As Double
        Select Case XTGZMS
            Case 3, 1, 4 '类建筑安装
                Grid = Me.Grid2
                With Grid
                    ' Rows 5, 6 and 11 are left as they are in this mode.
                    For i = 2 To 4
                        If .Cell(i, 3).Text = "1" Then
                            .Cell(i, 4).Locked = True
                        Else
                            .Cell(i, 4).Locked = False
                        End If
                    Next
                    For i = 7 To 10
                        If .Cell(i, 3).Text = "1" Then
                            .Cell(i, 4).Locked = True
                        Else
                            .Cell(i, 4).Locked = False
                        End If
                    Next
                End With
                Grid = Nothing
            Case 5, 2 '类建筑安装
                Grid4 = Me.Grid2
                With Grid4
                    ' This mode locks rows 2 to 5 and 8 to 10, not 2 to 4 and 7 to 10.
                    For i = 2 To 5
                        If .Cell(i, 3).Text = "1" Then
                            .Cell(i, 4).Locked = True
                        Else
                            .Cell(i, 4).Locked = False
                        End If
                    Next
                    For i = 8 To 10
                        If .Cell(i, 3).Text = "1" Then
                            .Cell(i, 4).Locked = True
                        Else
                            .Cell(i, 4).Locked = False
                        End If
                    Next
                End With
                Grid4 = Nothing
        End Select
        '求和
        Selection = Me.Grid2.Selection
        ' Adds DoubleValue over every cell of the selection in visible rows only; selecting 3 and
        ' 4.5 shows 7.5.
        Sum = 0
        With Selection
            For i = .FirstRow To .LastRow
                If Me.Grid2.Row(i).Visible = True Then '过滤隐藏行
                    For j = .FirstCol To .LastCol
                        Sum = Sum + Me.Grid2.Cell(i, j).DoubleValue
                    Next
                End If

            Next
        End With
        Me.Label16.Text = "求和＝" & Sum
        Selection = Nothing
    End Sub

    ''' <summary>
    ''' Clicking column 2 whose text contains the arrow copies its third arrow-separated piece into
    ''' column 1, so "a→b→c" puts "c" there. With only one arrow there is no third piece, and column
    ''' 1 is left unchanged.
    ''' </summary>
    Private Sub Grid1_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Grid1.Click
        On Error Resume Next
        Dim Grid As Grid
        Dim Selection As Selection
        Dim Sum As Double
        Dim Arry() As String

        Grid = Me.Grid1
        With Grid
            If .ActiveCell.Col = 2 Then

                If InStr(1, .Cell(.ActiveCell.Row, 2).Text, "→") Then
                    Arry = Split(.Cell(.ActiveCell.Row, 2).Text, "→")
                    .Cell(.ActiveCell.Row, 1).Text = Arry(2)
                End If

            End If
        End With
        Grid = Nothing

        '求和
        Selection = Me.Grid1.Selection
        Sum = 0
        With Selection
            For i = .FirstRow To .LastRow

                If Me.Grid1.Row(i).Visible = True Then  '过滤隐藏行
                    For j = .FirstCol To .LastCol
                        Sum = Sum + Me.Grid1.Cell(i, j).DoubleValue
                    Next
                End If
            Next
        End With
        Me.Label16.Text = "求和＝" & Sum
        Selection = Nothing
        ' The price is recalculated after every Grid1 click.
        jsdj()
        With Grid1
            ' DM.gljfl classifies the active row's column 1 code; only category 20 enables
            ' ToolStripMenuItem1.
            Select Case DM.gljfl(.Cell(.ActiveCell.Row, 1).Text)
                Case 20
                    ToolStripMenuItem1.Enabled = True
                Case Else
                    ToolStripMenuItem1.Enabled = False
            End Select
            .ContextMenuStrip = Me.ContextMenuStrip1
        End With
    End Sub

    ''' <summary>
    ''' Mouse-up in Grid2 and key-up in TextBox6, 8 and 9 all call jsdj, so the price follows each
    ''' edit.
    ''' </summary>
    Private Sub Grid2_MouseUp(ByVal Sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Grid2.MouseUp

        jsdj()

    End Sub

    Private Sub TextBox6_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyUp
        jsdj()

    End Sub

    Private Sub TextBox8_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox8.KeyUp
        jsdj()

    End Sub

    Private Sub TextBox9_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox9.KeyUp
        jsdj()

    End Sub

    ''' <summary>
    ''' Folds each row's multiplier into its quantity, then merges rows that share a column 1 code.
    ''' </summary>
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        On Error Resume Next
        Dim i, j As Short
        Dim QTCL, QTCL2 As Double
        ' Column 5 is cleared. Where column 7 is not 1, column 6 becomes column 6 times column 7,
        ' and column 7 is then reset to 1, so a second click leaves the quantities as they are.
        ' Bracketed values keep their brackets: "[2.5]" with 4 gives "[10]".
        For i = 1 To Grid1.Rows - 1
            Grid1.Cell(i, 5).Text = ""
            If Grid1.Cell(i, 7).Text = 1 Then

            Else
                If InStr(1, Grid1.Cell(i, 6).Text, "[") > 0 Then '如果含有生产厂家

                    QTCL = Val(Replace(Replace(Grid1.Cell(i, 6).Text, "[", ""), "]", ""))
                    Grid1.Cell(i, 6).Text = "[" & QTCL * Grid1.Cell(i, 7).DoubleValue & "]"

                Else
                    Grid1.Cell(i, 6).Text = Grid1.Cell(i, 6).DoubleValue * Grid1.Cell(i, 7).DoubleValue '材料预算量
                End If

            End If
            Grid1.Cell(i, 7).Text = 1
        Next


        ' Each row i is compared with the rows below it. Exit For merges at most one match per i
        ' in a pass, so three rows with one code need another click to collapse fully.
        For i = 1 To Grid1.Rows() - 1

            For j = 1 To Grid1.Rows - 1
                Select Case DM.gljfl(Grid1.Cell(i, 1).Text)
                    ' For these categories two matching rows are averaged, not summed: 3 and 5
                    ' give 4, and a later merge with 6 gives 5 rather than the mean of all three.
                    Case 21, 22, 23, 27, 31, 32, 33 '土方 石方 砂砾 胶砂 泥浆 商品砼 砼拌和

                        If Grid1.Cell(i, 1).Text = Grid1.Cell(i + j, 1).Text Then '单位相同合并
                            Grid1.Cell(i, 6).Text = (Grid1.Cell(i, 6).DoubleValue + Grid1.Cell(i + j, 6).DoubleValue) / 2
                            Grid1.Cell(i, 5).Text = Grid1.Cell(i, 6).DoubleValue
                            Grid1.Row(i + j).Delete()
                            Exit For
                        End If

                    Case Else

                        QTCL = 0
                        QTCL2 = 0
                        ' Other categories add the two quantities. If row i is bracketed, both
                        ' values are stripped and the sum is rebracketed, so "[2]" and "[3]" give
                        ' "[5]".
                        If Grid1.Cell(i, 1).Text = Grid1.Cell(i + j, 1).Text Then '单位相同合并
                            If InStr(1, Grid1.Cell(i, 6).Text, "[") > 0 Then '如果含有生产厂家

                                QTCL = Val(Replace(Replace(Grid1.Cell(i, 6).Text, "[", ""), "]", ""))
                                QTCL2 = Val(Replace(Replace(Grid1.Cell(i + j, 6).Text, "[", ""), "]", ""))
                                Grid1.Cell(i, 6).Text = "[" & QTCL + QTCL2 & "]"
                            Else
                                QTCL = Grid1.Cell(i, 6).DoubleValue
                                QTCL2 = Grid1.Cell(i + j, 6).DoubleValue
                                Grid1.Cell(i, 6).Text = QTCL + QTCL2

                            End If
                            ' Column 5 mirrors the merged column 6 before the duplicate row is
                            ' deleted.
                            Grid1.Cell(i, 5).Text = Grid1.Cell(i, 6).Text

                            Grid1.Row(i + j).Delete()

                            Exit For
                        End If
                End Select
            Next j
        Next i
    End Sub
End Class
