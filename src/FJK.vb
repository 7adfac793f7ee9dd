''' <summary>
''' Works out a per-row figure in BG_FJJS from values looked up in FJXK.GRID1, then totals the
''' weighted figures into fj. The total is shown in Label41 and written into the FCLK.GRID1 row
''' whose category is "风". The constructor loads the grid layout from a .flx file and styles it.
''' Leaving any cell runs jsfj and then FDJK.fsj, so FDJK recalculates after this total is
''' refreshed. XTGZMS selects the formula.
''' </summary>
Public Class FJK
    Dim sj As Double
    Dim fj As Double
    Public Sub New()
        ' 此调用是窗体设计器所必需的。
        InitializeComponent()
        With BG_FJJS
            Call .OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\风价计算1.flx")
            If RunOnVista Then .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.UseExtraSpace
            .BackColor1 = Color.FromArgb(&HE7, &HEB, &HF7)
            .BackColor2 = Color.FromArgb(&HEF, &HF3, &HFF)
            .GridColor = Color.FromArgb(&H94, &HBE, &HE7)
            .SelectionBorderColor = Color.Indigo
            .BackColorFixedSel = Color.LightBlue
            .DisplayRowNumber = True
            ' Column 2's dropdown is emptied and locked, so its text can only come from the grid
            ' file or from code.
            .ComboBox(2).Items.Clear()
            .ComboBox(2).Locked = True
            .Column(3).Alignment = FlexCell.AlignmentEnum.RightCenter
            .Column(4).Alignment = FlexCell.AlignmentEnum.RightCenter
            .Column(5).Alignment = FlexCell.AlignmentEnum.RightCenter
            ' Hidden columns 6 and 7 hold the two values copied from FJXK.GRID1 that feed the
            ' column 4 formula.
            .Column(6).Visible = False
            .Column(7).Visible = False
        End With


    End Sub

    Private Sub FJK_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If RunOnVista Then Me.BG_FJJS.FixedRowColStyle = FlexCell.FixedRowColStyleEnum.UseExtraSpace
    End Sub


    Private Sub BG_FJJS_LeaveCell(ByVal Sender As System.Object, ByVal e As FlexCell.Grid.LeaveCellEventArgs) Handles BG_FJJS.LeaveCell
        jsfj()
        FDJK.fsj()
    End Sub
    Public Sub jsfj()
        ' Any failing statement is skipped and the next one runs, so a bad lookup or conversion
        ' does not stop the loop.
        On Error Resume Next
        Dim heji As Double = 0
        With Me.BG_FJJS
            If XTGZMS = 1 Then
                For i = 1 To .Rows - 1
                    If .Cell(i, 2).Text <> "" Then
                        For j = 1 To FJXK.GRID1.Rows - 1
                            ' A row matches when FJXK columns 2 and 3, joined together, equal this
                            ' row's column 2 text. The first match wins; with no match, columns 6
                            ' and 7 keep their old contents.
                            If FJXK.GRID1.Cell(j, 2).Text & FJXK.GRID1.Cell(j, 3).Text = .Cell(i, 2).Text Then
                                .Cell(i, 6).Text = FJXK.GRID1.Cell(j, 8).Text
                                .Cell(i, 7).Text = FJXK.GRID1.Cell(j, 13).Text
                                Exit For
                            End If
                        Next
                        ' Column 4 is col6 / (col7·8·60·TextBox10·TextBox18) / (1 −
                        ' DomainUpDown2/100) + TextBox22, shown to 3 decimals. For example, 960,
                        ' 1, 1, 1, 20 and 0 give 960/480 = 2, then 2/0.8 = 2.500.
                        .Cell(i, 4).Text = FormatNumber(((.Cell(i, 6).DoubleValue) / ((.Cell(i, 7).DoubleValue) * 8 * 60 * Val(Me.TextBox10.Text) * Val(Me.TextBox18.Text))) / (1 - Val(Me.DomainUpDown2.Text) / 100) + Val(TextBox22.Text), 3, TriState.True, TriState.False, TriState.False)
                        ' Each row adds column 4 × column 5 / 100, rounded to 3 decimals; 2.5 with
                        ' a weight of 40 adds 1.000.
                        heji = heji + FormatNumber(.Cell(i, 4).DoubleValue * .Cell(i, 5).DoubleValue / 100, 3)
                        Label41.Text = heji
                        ' fj and Label41 change only when some row has text in column 2. Otherwise
                        ' they keep the previous total.
                        fj = heji
                    End If
                Next
            ElseIf XTGZMS = 2 Then
                For i = 1 To .Rows - 1
                    If .Cell(i, 2).Text <> "" Then
                        For j = 1 To FJXK.GRID1.Rows - 1
                            If FJXK.GRID1.Cell(j, 2).Text & FJXK.GRID1.Cell(j, 3).Text = .Cell(i, 2).Text Then
                                .Cell(i, 6).Text = FJXK.GRID1.Cell(j, 8).Text
                                .Cell(i, 7).Text = FJXK.GRID1.Cell(j, 13).Text
                                Exit For
                            End If
                        Next
                        ' This is the same as mode 1 without the factor 8, so the same inputs give
                        ' 960/60 = 16, then 16/0.8 = 20.000.
                        .Cell(i, 4).Text = FormatNumber(((.Cell(i, 6).DoubleValue) / ((.Cell(i, 7).DoubleValue) * 60 * Val(Me.TextBox10.Text) * Val(Me.TextBox18.Text))) / (1 - Val(Me.DomainUpDown2.Text) / 100) + Val(TextBox22.Text), 3, TriState.True, TriState.False, TriState.False)
                        heji = heji + FormatNumber(.Cell(i, 4).DoubleValue * .Cell(i, 5).DoubleValue / 100, 3)
                        Label41.Text = heji
                        fj = heji
                    End If
                Next
            End If
        End With
        ' Only the first FCLK row whose category is "风" gets fj in column 8.
        With FCLK.GRID1
            For i = 1 To .Rows - 1
                If .Cell(i, GRID_COL("材料分类")).Text = "风" Then
                    .Cell(i, 8).Text = fj
                    Exit For
                End If
            Next
        End With
    End Sub

End Class
