' Lets the user tick rows of the FXMQD.GridM list as a base and writes their summed amount back
' into the active row of one of three source grids. QDLX selects that grid: 1 for FXMQD.GridM, 2
' for FCLK.GRID1, 3 for FSL.Grid1. Loading copies list rows ksrow to endrow into BG_XZJS and locks
' rows that may not be picked. It then re-ticks the rows saved in the target row's stored string.
' Jsxzjs recomputes the total into Label2 on every edit, and Button1 encodes the ticked codes back
' into the target row before closing.
Imports FlexCell
Public Class XYJSCT
    ''' <summary>
    ''' Selects which grid and columns loadxzjs reads and Button1_Click writes; any value other than
    ''' 1, 2 or 3 leaves both the read and the write untouched.
    ''' </summary>
    Public QDLX As Short = 1
    Public ksrow As Short      '清单行的起始行
    Public endrow As Short     '清单行的终止行
    Public slcj As Boolean

    ''' <summary>
    ''' Builds the fixed column layout once, before loadxzjs fills the rows, so the column indexes
    ''' used later must match the layout set here.
    ''' </summary>
    Private Sub XYJSCT_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        With BG_XZJS
            .AutoRedraw = False
            If RunOnVista Then
                .FixedRowColStyle = FixedRowColStyleEnum.Style2003
            End If
            .Cols = 8
            .Rows = 2
            .BackColor1 = Color.FromArgb(231, 235, 247)
            .BackColor2 = Color.FromArgb(239, 243, 255)
            .GridColor = Color.FromArgb(148, 190, 231)
            .SelectionBorderColor = Color.FromArgb(28, 68, 230)

            .DefaultRowHeight = 25
            .Column(1).Width = 60
            .Column(2).Width = 160
            .Column(3).Width = 40
            .Column(4).Width = 70
            ' Columns 5 and 7 get zero width, so they stay hidden. Column 5 holds the row code
            ' that ticks are matched on, and column 7 holds the equipment amount added only when
            ' CheckBox1 is ticked.
            .Column(5).Width = 0
            .Column(6).Width = 45
            .Column(6).CellType = CellTypeEnum.CheckBox
            .Column(7).Width = 0
            .Column(1).Alignment = AlignmentEnum.CenterCenter
            .Column(3).Alignment = AlignmentEnum.CenterCenter
            .Column(4).Alignment = AlignmentEnum.CenterCenter
            .Cell(0, 1).Text = "序号"
            .Cell(0, 2).Text = "项目名称"
            .Cell(0, 3).Text = "单位"
            .Cell(0, 4).Text = "合价"
            .Cell(0, 6).Text = "选择"
            .Cell(0, 7).Text = "设备合价"
            .AutoRedraw = True

            .Refresh()
        End With
        ' Runs after the layout is set, because loadxzjs widens the grid to 9 columns and writes
        ' into those fixed column positions.
        Call loadxzjs()
    End Sub
    ''' <summary>
    ''' Refills BG_XZJS from FXMQD.GridM rows ksrow to endrow, restores the previous ticks from the
    ''' target row's stored string, then refreshes the total. Redraw stays off until the end, so the
    ''' grid is painted only once.
    ''' </summary>
    Sub loadxzjs()
        On Error Resume Next
        Dim i As Integer, x As Boolean, no As Node, fdm As String = ""

        '取得当前的父代码
        no = m_Root.FindNode(FXMQD.GridM.ActiveCell.Row + 1)
        ' Walks up from the node found for the active row, collecting each visited row's column 2
        ' tag while that row's column 5 tag is above 1. It stops at the first row whose tag is 1
        ' or less, or when no parent is left.
        Do While Val(FXMQD.GridM.Cell(no.AbsIndex - 1, 5).Tag) > 1
            If fdm = "" Then
                fdm = FXMQD.GridM.Cell(no.AbsIndex - 1, 2).Tag
            Else
                fdm = fdm & "," & FXMQD.GridM.Cell(no.AbsIndex - 1, 2).Tag
            End If
            no = no.Parent
            If no Is Nothing Then Exit Do
        Loop
        Dim fdmArr() As String
        ' With an empty fdm, the code list holds one empty entry, so Val gives 0 and only list
        ' rows whose code also evaluates to 0 would be locked.
        fdmArr = Split(fdm, ",")

        With BG_XZJS
            .AutoRedraw = False
            .Refresh()
            ' Dropping to one row clears the old data, and going back to two leaves one blank data
            ' row to fill.
            .Rows = 1
            .Rows = 2
            ' Column 8 is hidden and keeps the source serial number next to the visible columns.
            .Cols = 9
            .Column(8).Visible = False

            Dim j As String, zhushujsxh() As String
            k = 1
            For m = ksrow To endrow
                x = False
                ' x becomes True when row m's code equals one of the collected chain codes;
                ' comparing with Val makes "12" and "12.0" match.
                For i = 0 To fdmArr.Length - 1
                    If Val(fdmArr(i)) = Val(FXMQD.GridM.Cell(m, 2).Tag) Then
                        x = True
                        Exit For
                    End If

                Next

                '加载定额子目
                Select Case FrmMAIN.RJCSGRID.Cell(9, 2).Text
                    ' Setting 1 skips rows for which DEMC returns True on the column 23 text;
                    ' setting 2 copies every row. Column 0 keeps the source row number m.
                    Case 1
                        If Not DEMC(FXMQD.GridM.Cell(m, 23).Text) Then
                            .Cell(k, 0).Text = m
                            .Cell(k, 1).Text = FXMQD.GridM.Cell(m, 3).Text
                            .Cell(k, 2).Text = FXMQD.GridM.Cell(m, 6).Text
                            .Cell(k, 3).Text = FXMQD.GridM.Cell(m, 10).Text
                            .Cell(k, 4).Text = FXMQD.GridM.Cell(m, 17).Text
                            .Cell(k, 5).Text = FXMQD.GridM.Cell(m, 2).Tag
                            .Cell(k, 7).Text = FXMQD.GridM.Cell(m, 18).Text '合价
                            .Cell(k, 8).Text = FXMQD.GridM.Cell(m, 1).Text '序号
                            ' Rows on the active row's chain, and source row 1, are locked so they
                            ' cannot be ticked.
                            If x Or m = 1 Then
                                .Row(k).Locked = True
                            Else
                                .Row(k).Locked = False
                            End If
                            k += 1
                            ' Each copied row is followed by a new blank row, so the grid always
                            ' ends with one empty trailing row.
                            .AddItem("", True)

                        End If

                    Case 2
                        .Cell(k, 0).Text = m
                        .Cell(k, 1).Text = FXMQD.GridM.Cell(m, 3).Text
                        .Cell(k, 2).Text = FXMQD.GridM.Cell(m, 6).Text
                        .Cell(k, 3).Text = FXMQD.GridM.Cell(m, 10).Text
                        .Cell(k, 4).Text = FXMQD.GridM.Cell(m, 17).Text
                        .Cell(k, 5).Text = FXMQD.GridM.Cell(m, 2).Tag
                        .Cell(k, 7).Text = FXMQD.GridM.Cell(m, 18).Text '合价
                        .Cell(k, 8).Text = FXMQD.GridM.Cell(m, 1).Text '序号
                        If x Or m = 1 Then
                            .Row(k).Locked = True
                        Else
                            .Row(k).Locked = False
                        End If
                        k += 1
                        .AddItem("", True)
                End Select
            Next
            ' Covers the trailing blank row too, since the loop runs to the last row.
            For Module1.i = 1 To .Rows - 1
                .Range(Module1.i, 1, Module1.i, 8).ForeColor = Color.Navy
            Next


            ' Reads the target's marker text into j and its stored selection split on commas. For
            ' example, "-101-205,1" becomes "-101-205" and "1".
            Select Case QDLX
                Case 1
                    j = FXMQD.GridM.Cell(FXMQD.GridM.ActiveCell.Row, 23).Text
                    '获取定额的小字选择，兼容旧版
                    zhushujsxh = Split(FXMQD.GridM.Cell(FXMQD.GridM.ActiveCell.Row, 15).Tag, ",")
                Case 2
                    j = FCLK.GRID1.Cell(FCLK.GRID1.ActiveCell.Row, 15).Text
                    zhushujsxh = Split(FCLK.GRID1.Cell(FCLK.GRID1.ActiveCell.Row, 14).Text, ",")
                Case 3
                    j = FSL.Grid1.Cell(FSL.Grid1.ActiveCell.Row, 6).Text
                    zhushujsxh = Split(FSL.Grid1.Cell(FSL.Grid1.ActiveCell.Row, 13).Text, ",")

            End Select


            ' Ticks are restored only when the target is already marked "引用基数"; otherwise every
            ' box starts clear.
            If j = "引用基数" Then
                Dim jsxhtemp() As String, stemp As String, k As Short
                stemp = zhushujsxh(0)
                jsxhtemp = Split(stemp, "-")
                ' Index 0 is skipped because the stored list begins with "-". For example,
                ' "-101-205" splits into "", "101" and "205". An empty entry ends the scan, and a
                ' code with no matching row is ignored.
                For k = 1 To jsxhtemp.Length - 1
                    If jsxhtemp(k) = "" Then Exit For
                    For l = 1 To .Rows - 1
                        If .Cell(l, 5).Text = jsxhtemp(k) Then
                            .Cell(l, 6).Text = "1"

                            Exit For
                        End If
                    Next


                Next
                ' The part after the comma records whether equipment amounts were included. The
                ' box is only ever set here, never cleared.
                If zhushujsxh(1) = "1" Then
                    CheckBox1.Checked = True
                End If
            End If
            Jsxzjs()
            .AutoRedraw = True
            .Refresh()

        End With

    End Sub


    ''' <summary>
    ''' Sums column 4 of every ticked row, adding column 7 as well when CheckBox1 is ticked. For
    ''' example, ticked rows (100, equipment 20) and (50, equipment 0) give 150 unchecked and 170
    ''' checked.
    ''' </summary>
    Sub Jsxzjs()
        On Error Resume Next
        Dim fj As Double = 0
        With BG_XZJS
            For i = 1 To .Rows - 1
                If .Cell(i, 6).Text = "1" Then
                    If CheckBox1.Checked Then

                        fj += .Cell(i, 4).DoubleValue + .Cell(i, 7).DoubleValue


                    Else
                        fj += .Cell(i, 4).DoubleValue
                    End If


                End If
            Next
            Label2.Text = fj
        End With

    End Sub

    ''' <summary>
    ''' Writes the selection into the active row of the grid chosen by QDLX, then closes the form.
    ''' If nothing is ticked, the target's amount, marker and code list are cleared instead.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        On Error Resume Next
        Dim x As Boolean = False
        Select Case QDLX
            Case 1
                With FXMQD.GridM
                    YNCX = False
                    Call Jsxzjs()

                    ' x ends True as soon as any row is ticked.
                    For j = 1 To BG_XZJS.Rows - 1
                        If BG_XZJS.Cell(j, 6).Text = "1" Then
                            x = True
                            Exit For
                        Else
                            x = False
                        End If
                    Next
                    If x Then
                        .Cell(.ActiveCell.Row, 12).Text = Label2.Text '计算数
                        .Cell(.ActiveCell.Row, 23).Text = "引用基数"
                        .Cell(.ActiveCell.Row, 15).Tag = ""
                        ' Builds the code list as "-code" for each ticked row in grid order, then
                        ' appends ",1" or ",0" for CheckBox1. For example, codes 101 and 205 with
                        ' the box ticked give "-101-205,1", which loadxzjs parses back.
                        For i = 1 To BG_XZJS.Rows - 1
                            If BG_XZJS.Cell(i, 6).Text = "1" Then
                                .Cell(.ActiveCell.Row, 15).Tag = .Cell(.ActiveCell.Row, 15).Tag & "-" & BG_XZJS.Cell(i, 5).Text
                            End If
                        Next
                        If CheckBox1.Checked Then
                            .Cell(.ActiveCell.Row, 15).Tag = .Cell(.ActiveCell.Row, 15).Tag & ",1"
                        Else
                            .Cell(.ActiveCell.Row, 15).Tag = .Cell(.ActiveCell.Row, 15).Tag & ",0"
                        End If

                    Else
                        .Cell(.ActiveCell.Row, 12).Text = ""
                        .Cell(.ActiveCell.Row, 23).Text = ""
                        .Cell(.ActiveCell.Row, 15).Tag = ""
                    End If
                    YNCX = True

                    ' Runs after YNCX is set back to True, once the amount, marker and code list
                    ' are written.
                    Call ffcx()

                End With
            Case 2
                With FCLK.GRID1
                    ' For cases 2 and 3, nothing is written unless BG_XZJS's active column is the
                    ' tick column. The form still closes either way.
                    If BG_XZJS.ActiveCell.Col = 6 Then
                        Call Jsxzjs()

                        For j = 1 To BG_XZJS.Rows - 1
                            If BG_XZJS.Cell(j, 6).Text = "1" Then
                                x = True
                                Exit For
                            Else
                                x = False
                            End If
                        Next
                        If x Then
                            .Cell(.ActiveCell.Row, 8).Text = Label2.Text '计算数
                            .Cell(.ActiveCell.Row, 15).Text = "引用基数"
                            .Cell(.ActiveCell.Row, 14).Text = ""
                            For i = 1 To BG_XZJS.Rows - 1
                                If BG_XZJS.Cell(i, 6).Text = "1" Then
                                    .Cell(.ActiveCell.Row, 14).Text = .Cell(.ActiveCell.Row, 14).Text & "-" & BG_XZJS.Cell(i, 5).Text
                                End If
                            Next
                            If CheckBox1.Checked Then
                                .Cell(.ActiveCell.Row, 14).Text = .Cell(.ActiveCell.Row, 14).Text & ",1"
                            Else
                                .Cell(.ActiveCell.Row, 14).Text = .Cell(.ActiveCell.Row, 14).Text & ",0"
                            End If

                        Else
                            .Cell(.ActiveCell.Row, 8).Text = ""
                            .Cell(.ActiveCell.Row, 14).Text = ""
                            .Cell(.ActiveCell.Row, 15).Text = ""
                        End If
                    End If
                End With
            Case 3
                With FSL.Grid1
                    If BG_XZJS.ActiveCell.Col = 6 Then
                        Call Jsxzjs()

                        For j = 1 To BG_XZJS.Rows - 1
                            If BG_XZJS.Cell(j, 6).Text = "1" Then
                                x = True
                                Exit For
                            Else
                                x = False
                            End If
                        Next
                        If x Then
                            .Cell(.ActiveCell.Row, 7).Text = Label2.Text '计算数
                            .Cell(.ActiveCell.Row, 6).Text = "引用基数"
                            .Cell(.ActiveCell.Row, 13).Text = ""
                            For i = 1 To BG_XZJS.Rows - 1
                                If BG_XZJS.Cell(i, 6).Text = "1" Then
                                    .Cell(.ActiveCell.Row, 13).Text = .Cell(.ActiveCell.Row, 13).Text & "-" & BG_XZJS.Cell(i, 5).Text
                                End If
                            Next
                            If CheckBox1.Checked Then
                                .Cell(.ActiveCell.Row, 13).Text = .Cell(.ActiveCell.Row, 13).Text & ",1"
                            Else
                                .Cell(.ActiveCell.Row, 13).Text = .Cell(.ActiveCell.Row, 13).Text & ",0"
                            End If

                        Else
                            .Cell(.ActiveCell.Row, 7).Text = ""
                            .Cell(.ActiveCell.Row, 6).Text = ""
                            .Cell(.ActiveCell.Row, 13).Text = ""
                        End If
                    End If
                End With
        End Select


        ' Closing and disposing happen for every QDLX, even when nothing was written.
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Each edit recomputes the total, so ticking a box updates Label2 immediately.
    ''' </summary>
    Private Sub BG_XZJS_CellChange(ByVal Sender As Object, ByVal e As FlexCell.Grid.CellChangeEventArgs) Handles BG_XZJS.CellChange
        Jsxzjs()
        Jsxzjs()

    End Sub

    Private Sub BG_XZJS_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles BG_XZJS.Click

    End Sub

    ''' <summary>
    ''' Swallows Ctrl+C only when the selection reaches past column 14.
    ''' </summary>
    Private Sub BG_XZJS_KeyDown(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BG_XZJS.KeyDown
        With BG_XZJS.Selection
            If .LastCol > 14 Then
                If e.Control = True And e.KeyCode = Keys.C Then
                    e.Handled = True
                End If
            End If
        End With
    End Sub
    ''' <summary>
    ''' Searches column 2 for TextBox1's text, starting at row CZ1, and selects the first matching
    ''' row. It stores the next row in CZ1 so the next click continues from there. An empty search
    ''' text matches the first row searched, since InStr returns 1 for it.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        On Error Resume Next
        With BG_XZJS
            For i = CZ1 To .Rows - 1
                If InStr(1, .Cell(i, 2).Text, TextBox1.Text) <> 0 Then
                    .Range(i, 1, i, .Cols - 1).SelectCells()
                    CZ1 = i + 1
                    Exit Sub
                End If
                ' Reaching the last row without a match resets CZ1 to 1, so the next click starts
                ' again from the top.
                If i = .Rows - 1 Then CZ1 = 1
            Next
        End With
    End Sub
End Class
