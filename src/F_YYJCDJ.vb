' Shows a pick list of reference prices in Grid1 and writes the chosen one back into another
' form's grid. qd fills the list from one of two sources and stores its mode in bclx. Grid1_Click
' keeps only one checkbox ticked in column 5. Button1 runs bc, which copies the first ticked row
' to the active row of the grid picked by that mode, then closes the dialog. qd must run before
' bc, because bclx starts at 0 and bc then writes nothing. Hidden column 4 holds the key that
' links a list row back to its source.
Imports FlexCell
Imports garvidor.Module4


Public Class F_YYJCDJ
    ''' <summary>
    ''' Mode set by qd, either 1 or 2, and read by bc to pick the grid it writes back to.
    ''' </summary>
    Dim bclx As Short
    Private Sub Grid1_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Grid1.Click
        With Sender
            ' Only clicks in the checkbox column count here: clicking column 5 clears column 5 in
            ' every other row, so at most one row stays ticked.
            If .ActiveCell.Col = 5 Then
                For i = 1 To Sender.Rows - 1
                    If i = .ActiveCell.Row Then

                    Else
                        .Cell(i, 5).Text = ""

                    End If

                Next

            End If
        End With
    End Sub
    Private Sub Grid1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid1.Load
        On Error Resume Next
        JBM()
    End Sub
    ''' <summary>
    ''' Rebuilds Grid1 from scratch for mode lx, and setting Rows to 1 keeps only the header row.
    ''' Any step that raises an error is skipped and the next line runs.
    ''' </summary>
    Sub qd(ByRef lx As Short)
        On Error Resume Next
        bclx = lx
        Select Case lx
            Case 1
                With Me.Grid1
                    .AutoRedraw = False
                    If PublicValue.RunOnVista Then .FixedRowColStyle = FixedRowColStyleEnum.BandedRows
                    .BackColor1 = Color.FromArgb(231, 235, 247)
                    .BackColor2 = Color.FromArgb(239, 243, 255)
                    .GridColor = Color.FromArgb(148, 190, 231)
                    .BackColorSel = Color.FromArgb(220, 240, 238)
                    .BackColorFixedSel = Color.FromArgb(173, 230, 239)
                    .DisplayRowNumber = True
                    .ExtendLastCol = True
                    .Cols = 6
                    .Rows = 1
                    .Column(1).Width = 220
                    .Column(2).Width = 50
                    .Column(5).Width = 20
                    .Column(4).Visible = False
                    .Column(2).Alignment = AlignmentEnum.CenterCenter
                    .Column(3).Alignment = AlignmentEnum.CenterCenter
                    .Column(5).CellType = CellTypeEnum.CheckBoxType
                    .DefaultRowHeight = 22
                    .Cell(0, 1).Text = "基础单价名称"
                    .Cell(0, 2).Text = "单位"
                    .Cell(0, 3).Text = "单价"
                    .Cell(0, 5).Text = "选择"
                    ' k counts list rows separately from i because skipped source rows leave gaps.
                    ' For example, if source row 2 is skipped, source row 3 lands in list row 2.
                    k = 1
                    For i = 1 To FJCDJ.GridM.Rows - 1
                        ' Source rows for which DEMC returns true on column 23 are left out of the
                        ' list.
                        If DEMC(FJCDJ.GridM.Cell(i, 23).Text) Then

                        Else
                            .AddItem("")
                            .Cell(k, 1).Text = FJCDJ.GridM.Cell(i, 6).Text
                            .Cell(k, 2).Text = FJCDJ.GridM.Cell(i, 10).Text
                            .Cell(k, 3).Text = FJCDJ.GridM.Cell(i, 15).Text
                            ' The key is taken from the Tag of column 2, not its text, and is
                            ' stored in hidden column 4.
                            .Cell(k, 4).Text = FJCDJ.GridM.Cell(i, 2).Tag
                            k = k + 1
                        End If
                    Next
                    ' Pre-ticks the row whose key equals the key already saved on the active row
                    ' of FCLK.GRID1. The non-empty test stops rows with a blank key from matching
                    ' when nothing has been saved yet.
                    For i = 1 To .Rows - 1
                        If FCLK.GRID1.Cell(FCLK.GRID1.ActiveCell.Row, GRID_COL("引用单价数据保存")).Text = .Cell(i, 4).Text And FCLK.GRID1.Cell(FCLK.GRID1.ActiveCell.Row, GRID_COL("引用单价数据保存")).Text <> "" Then
                            .Cell(i, 5).Text = "1"
                        End If

                    Next

                    .AutoRedraw = True
                    .Refresh()
                End With
            Case 2
                With Me.Grid1
                    .AutoRedraw = False
                    If PublicValue.RunOnVista Then .FixedRowColStyle = FixedRowColStyleEnum.BandedRows
                    .BackColor1 = Color.FromArgb(231, 235, 247)
                    .BackColor2 = Color.FromArgb(239, 243, 255)
                    .GridColor = Color.FromArgb(148, 190, 231)
                    .BackColorSel = Color.FromArgb(220, 240, 238)
                    .BackColorFixedSel = Color.FromArgb(173, 230, 239)
                    .DisplayRowNumber = True
                    .ExtendLastCol = True
                    .Cols = 6
                    .Rows = 1
                    .Column(1).Width = 220
                    .Column(2).Width = 50
                    .Column(5).Width = 20
                    .Column(4).Visible = False
                    .Column(2).Alignment = AlignmentEnum.CenterCenter
                    .Column(3).Alignment = AlignmentEnum.CenterCenter
                    .Column(5).CellType = CellTypeEnum.CheckBoxType
                    .DefaultRowHeight = 22
                    .Cell(0, 1).Text = "混凝土名称"
                    .Cell(0, 2).Text = "单位"
                    .Cell(0, 3).Text = "总价"
                    .Cell(0, 5).Text = "选择"
                    k = 1
                    ' Only rows with text in column 12 are listed. The name joins columns 3 to 5
                    ' with hyphens, so A, B and C give A-B-C. Nothing is pre-ticked in this mode.
                    For i = 1 To FHNTK.BG_HNT.Rows - 1
                        If FHNTK.BG_HNT.Cell(i, 12).Text <> "" Then
                            .AddItem("")
                            .Cell(k, 1).Text = FHNTK.BG_HNT.Cell(i, 3).Text & "-" & FHNTK.BG_HNT.Cell(i, 4).Text & "-" & FHNTK.BG_HNT.Cell(i, 5).Text
                            .Cell(k, 2).Text = FHNTK.BG_HNT.Cell(i, 8).Text
                            .Cell(k, 3).Text = FHNTK.BG_HNT.Cell(i, 11).Text
                            .Cell(k, 4).Text = FHNTK.BG_HNT.Cell(i, 1).Text
                            k = k + 1
                        End If
                    Next

                    .AutoRedraw = True
                    .Refresh()
                End With
        End Select
    End Sub

    ''' <summary>
    ''' bc runs before Close so that Grid1 can still be read; the dialog is disposed after it
    ''' closes.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Call bc()
        Me.Close()
        Me.Dispose()
    End Sub
    ''' <summary>
    ''' Copies only the first ticked row back, and nothing changes when no row is ticked.
    ''' </summary>
    Sub bc()
        On Error Resume Next
        Select Case bclx
            Case 1
                For i = 1 To Me.Grid1.Rows - 1
                    If Me.Grid1.Cell(i, 5).Text = "1" Then
                        ' Mode 1 stores the key, marks the row as referenced, and puts the unit
                        ' price into column 8 of the active row.
                        FCLK.GRID1.Cell(FCLK.GRID1.ActiveCell.Row, GRID_COL("引用单价数据保存")).Text = Me.Grid1.Cell(i, 4).Text
                        FCLK.GRID1.Cell(FCLK.GRID1.ActiveCell.Row, GRID_COL("引用类别")).Text = "引用"
                        FCLK.GRID1.Cell(FCLK.GRID1.ActiveCell.Row, 8).Text = Me.Grid1.Cell(i, 3).Text
                        Exit For
                    End If
                Next
            Case 2
                For i = 1 To Me.Grid1.Rows - 1
                    If Me.Grid1.Cell(i, 5).Text = "1" Then
                        With FHNTK.BG_HNT
                            ' Mode 2 puts the total price into column 9 and the key into column 14
                            ' of the active concrete row.
                            .Cell(.ActiveCell.Row, 9).Text = Me.Grid1.Cell(i, 3).Text
                            .Cell(.ActiveCell.Row, 14).Text = Me.Grid1.Cell(i, 4).Text
                        End With
                        Exit For
                    End If
                Next
        End Select

    End Sub

    ''' <summary>
    ''' Closes the dialog without writing anything back.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
        Me.Dispose()
    End Sub

End Class
