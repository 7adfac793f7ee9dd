' Water-price rows in the BG_SJJS grid are computed and totalled, and the total is pushed into
' FCLK.GRID1. Choosing a value in column 2 copies two figures from the matching FJXK.GRID1 row
' into columns 6 and 7. Leaving any cell runs jssj and then FDJK.fsj. In jssj, XTGZMS picks a
' factor of 8 or 60. For any other mode, the stored sj from the previous run is written again
' unchanged.
Imports FlexCell.Grid
Imports FlexCell
Public Class SJK
    ''' <summary>
    ''' Keeps the last total from jssj between calls, because the write to FCLK.GRID1 uses it even
    ''' when neither mode branch runs.
    ''' </summary>
    Dim sj As Double
    Dim fj As Double
    Public Sub New()
        Me.InitializeComponent()
        With BG_SJJS
            .OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\水价计算1.flx")
            If RunOnVista Then
                .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.SheetStyle
            End If

            .BackColor1 = Color.FromArgb(231, 235, 247)
            .BackColor2 = Color.FromArgb(239, 243, 255)
            .GridColor = Color.FromArgb(148, 190, 231)
            .SelectionBorderColor = Color.Indigo
            .BackColorFixedSel = Color.LightBlue
            .DisplayRowNumber = True


            .ComboBox(2).Items.Clear()
            .ComboBox(2).Locked = True
            .Column(3).Alignment = FlexCell.AlignmentEnum.RightCenter
            .Column(4).Alignment = FlexCell.AlignmentEnum.RightCenter
            .Column(5).Alignment = FlexCell.AlignmentEnum.RightCenter
            ' Column 6 stays hidden but is the numerator in jssj; it is filled from column 8 of
            ' FJXK.GRID1 on a combo click.
            .Column(6).Visible = False
        End With

    End Sub

    Private Sub SJK_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If RunOnVista Then
            BG_SJJS.FixedRowColStyle = FixedRowColStyleEnum.SheetStyle
        End If
    End Sub

    ''' <summary>
    ''' A row matches when its columns 2 and 3, joined, equal the chosen text; for example "A" and
    ''' "1" match "A1". The first match wins, and with no match columns 6 and 7 keep their old
    ''' values.
    ''' </summary>
    Private Sub BG_SJJS_ComboClick(ByVal Sender As System.Object, ByVal e As FlexCell.Grid.ComboClickEventArgs) Handles BG_SJJS.ComboClick
        With BG_SJJS
            If XTGZMS = 1 Then
                If .Cell(.ActiveCell.Row, 2).Text <> "" Then
                    For j = 1 To FJXK.GRID1.Rows - 1
                        If FJXK.GRID1.Cell(j, 2).Text & FJXK.GRID1.Cell(j, 3).Text = .Cell(.ActiveCell.Row, 2).Text Then
                            .Cell(.ActiveCell.Row, 6).Text = FJXK.GRID1.Cell(j, 8).Text
                            .Cell(.ActiveCell.Row, 7).Text = FJXK.GRID1.Cell(j, 13).Text
                            Exit For
                        End If
                    Next
                End If
            ElseIf XTGZMS = 2 Then
                If .Cell(.ActiveCell.Row, 2).Text <> "" Then
                    For j = 1 To FJXK.GRID1.Rows - 1
                        If FJXK.GRID1.Cell(j, 2).Text & FJXK.GRID1.Cell(j, 3).Text = .Cell(.ActiveCell.Row, 2).Text Then
                            .Cell(.ActiveCell.Row, 6).Text = FJXK.GRID1.Cell(j, 8).Text
                            .Cell(.ActiveCell.Row, 7).Text = FJXK.GRID1.Cell(j, 13).Text
                            Exit For
                        End If
                    Next
                End If
            End If
        End With
    End Sub

    Private Sub BG_SJJS_LeaveCell(ByVal Sender As System.Object, ByVal e As FlexCell.Grid.LeaveCellEventArgs) Handles BG_SJJS.LeaveCell
        ' Every cell exit recomputes the totals before FDJK.fsj is called.
        jssj()
        FDJK.fsj()
    End Sub
    Public Sub jssj()
        ' Any failing step is skipped and execution continues with the next statement.
        On Error Resume Next
        Dim SUMSJ As Double = 0
        With BG_SJJS
            If XTGZMS = 1 Then
                sj = SUMSJ
                Me.Label42.Text = SUMSJ
                For i = 1 To .Rows - 1
                    If .Cell(i, 2).Text <> "" Then
                        ' Example: column 6 = 100, column 7 = 2, TextBox25 = 5, TextBox24 = 0.5,
                        ' DomainUpDown3 = 20 and TextBox23 = 0.1 give 100/(2·8·5·0.5) = 2.5, then
                        ' 2.5/0.8 = 3.125, then 3.225. Val of empty text is 0, so blank inputs can
                        ' make the quotient NaN.
                        .Cell(i, 4).Text = FormatNumber(.Cell(i, 6).DoubleValue / (.Cell(i, 7).DoubleValue * 8 * Val(TextBox25.Text) * Val(TextBox24.Text)) / (1 - Val(DomainUpDown3.Text) / 100) + Val(TextBox23.Text), 3, True, False, False)
                        If .Cell(i, 4).Text = Double.NaN.ToString() Then .Cell(i, 4).Text = 0
                        ' Column 5 is a percentage weight: 3.225 × 40 / 100 = 1.29. FormatNumber
                        ' rounds each term to two decimals before it is added.
                        SUMSJ += FormatNumber(.Cell(i, 4).DoubleValue * .Cell(i, 5).DoubleValue / 100)
                        Me.Label42.Text = SUMSJ
                        ' sj is reset before the loop; with no pump name in any row, zero is
                        ' written to the price list.
                        sj = SUMSJ
                    End If
                Next
            ElseIf XTGZMS = 2 Then
                sj = SUMSJ
                Me.Label42.Text = SUMSJ
                For i = 1 To .Rows - 1
                    If .Cell(i, 2).Text <> "" Then
                        ' Same formula as mode 1, with 60 in place of 8.
                        .Cell(i, 4).Text = FormatNumber(.Cell(i, 6).DoubleValue / (.Cell(i, 7).DoubleValue * 60 * Val(TextBox25.Text) * Val(TextBox24.Text)) / (1 - Val(DomainUpDown3.Text) / 100) + Val(TextBox23.Text), 3, True, False, False)
                        If .Cell(i, 4).Text = Double.NaN.ToString() Then .Cell(i, 4).Text = 0
                        SUMSJ += FormatNumber(.Cell(i, 4).DoubleValue * .Cell(i, 5).DoubleValue / 100)
                        Me.Label42.Text = SUMSJ
                        sj = SUMSJ
                    End If
                Next
            End If

        End With
        With FCLK.GRID1
            For i = 1 To .Rows - 1
                ' Only the first row whose 材料分类 cell is 水 receives the total in its 单价 cell.
                If .Cell(i, GRID_COL("材料分类")).Text = "水" Then
                    .Cell(i, GRID_COL("单价")).Text = sj
                    Exit For
                End If
            Next
        End With
    End Sub
End Class
