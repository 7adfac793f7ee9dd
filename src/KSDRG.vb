''' <summary>
''' Works out four labour rates in a grid loaded from a FlexCell file and can pass them to
''' FCLK.GRID1. The region chosen in ComboBox1 fills column 4 of rows 1 to 4. Each grid edit sets
''' column 5 to column 3 plus column 4, then calls save. save copies the column 5 values into column
''' 8 of FCLK.GRID1 only while CheckBox1 is checked.
''' </summary>
Public Class KSDRG

    Private Sub KSDRG_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If RunOnVista Then Grid1.FixedRowColStyle = FlexCell.FixedRowColStyleEnum.Show3D
    End Sub
    Public Sub New()
        InitializeComponent()
        With Grid1
            ' The path is built from the startup folder, so the .flx file must sit beside the
            ' executable; the rows and columns used below come from its layout.
            .OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\部颁水电人工计算.flx")
        End With
    End Sub

    Private Sub ComboBox1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedValueChanged
        With Grid1
            ' Every listed region writes one rate to all four rows, e.g. 三类区 puts 0.92 in column
            ' 4; 不计入 blanks it, and any other text leaves column 4 as it was.
            Select Case ComboBox1.Text
                Case "一类区"
                    For k = 1 To 4
                        .Cell(k, 4).Text = "0.23"
                    Next
                Case "二类区"
                    For k = 1 To 4
                        .Cell(k, 4).Text = "0.46"
                    Next
                Case "三类区"
                    For k = 1 To 4
                        .Cell(k, 4).Text = "0.92"
                    Next
                Case "四类区"
                    For k = 1 To 4
                        .Cell(k, 4).Text = "1.61"
                    Next
                Case "不计入"
                    For k = 1 To 4
                        .Cell(k, 4).Text = ""
                    Next
            End Select
        End With
    End Sub

    Private Sub Grid1_CellChange(ByVal Sender As Object, ByVal e As FlexCell.Grid.CellChangeEventArgs) Handles Grid1.CellChange
        ' A failing statement is skipped, so that row keeps its old total and save still runs.
        On Error Resume Next
        With Grid1
            ' All four rows are recomputed on any change, not just the edited one: 50 in column 3
            ' plus 0.92 in column 4 gives 50.92.
            For i = 1 To 4
                .Cell(i, 5).Text = .Cell(i, 3).DoubleValue + .Cell(i, 4).DoubleValue
            Next
        End With
        save()
    End Sub
    ''' <summary>
    ''' Rows 1 to 4 map to 高级熟练工, 熟练工, 半熟练工 and 普工. All four update every matching row in 1
    ''' to 100.
    ''' </summary>
    Sub save()
        On Error Resume Next
        ' Only rows 1 to 100 of FCLK.GRID1 are searched.
        If CheckBox1.Checked Then
            With FCLK.GRID1
                For i = 1 To 100
                    If .Cell(i, GRID_COL("材料分类")).Text = "高级熟练工" Then .Cell(i, 8).Text = Grid1.Cell(1, 5).Text
                Next
                For i = 1 To 100
                    If .Cell(i, GRID_COL("材料分类")).Text = "熟练工" Then .Cell(i, 8).Text = Grid1.Cell(2, 5).Text
                Next
                For i = 1 To 100
                    If .Cell(i, GRID_COL("材料分类")).Text = "半熟练工" Then .Cell(i, 8).Text = Grid1.Cell(3, 5).Text
                Next
                For i = 1 To 100
                    If .Cell(i, GRID_COL("材料分类")).Text = "普工" Then .Cell(i, 8).Text = Grid1.Cell(4, 5).Text
                Next
            End With
        End If
    End Sub

End Class
