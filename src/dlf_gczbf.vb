''' <summary>
''' Works out the project tendering fee for the row that was active in FXMQD.GridM when the form was
''' created. On load, a FlexCell template is filled with that row's amount and rate, and a help text
''' chosen by DLFKEY is shown. Each edit in Grid1 recomputes the fee. Button1 writes the amount,
''' rate, fee and a 费[DLFKEY] tag back to the same row.
''' </summary>
Public Class dlf_gczbf
    ''' <summary>
    ''' The row is captured when the form is constructed, so Load and Button1 both work on that row
    ''' even if the main grid's selection changes later.
    ''' </summary>
    Dim nrow As Short = FXMQD.GridM.ActiveCell.Row

    Private Sub dlf_gczbf_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim myfilepath As String = ""
        With Grid1
            .OpenFile(Application.StartupPath & "\FLEXGRID\浙江水利\独立费用\工程招标费.FLX")
            If PublicValue.RunOnVista Then .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.ThreeD
            .Cell(1, 2).Text = FXMQD.GridM.Cell(nrow, 12).Text      '标底金额
            ' Column 15 stores the rate with a trailing "%"; it is stripped here so DoubleValue
            ' can parse it, and Button1 appends it again.
            .Cell(2, 2).Text = Replace(FXMQD.GridM.Cell(nrow, 15).Text, "%", "")    '费率
        End With
        Grid2.Visible = False

        ' The help file name depends on DLFKEY; with no error handling in this method, a missing
        ' file raises out of Load.
        FileOpen(1, Application.StartupPath & "\FLEXGRID\浙江水利\独立费用\HELP\独立费" & DLFKEY & ".TXT", OpenMode.Input)
        Do Until EOF(1)
            myfilepath = myfilepath & InputString(1, 1)
        Loop
        FileClose(1)
        TextBox1.Text = myfilepath
    End Sub

    '计算
    Private Sub Grid1_CellChange(ByVal Sender As Object, ByVal e As FlexCell.Grid.CellChangeEventArgs) Handles Grid1.CellChange
        On Error Resume Next
        With Grid1
            If .Cell(1, 2).Text <> "" And .Cell(2, 2).Text <> "" Then
                .Cell(3, 2).Text = .Cell(1, 2).Text & "×" & .Cell(2, 2).Text
                ' The rate is a percentage, e.g. 200000 and 1.5 give 3000, while row 3 shows the
                ' text "200000×1.5".
                .Cell(4, 2).Text = .Cell(1, 2).DoubleValue * .Cell(2, 2).DoubleValue / 100
            End If
        End With
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        On Error Resume Next
        FXMQD.GridM.Cell(nrow, 12).Text = Grid1.Cell(1, 2).Text
        FXMQD.GridM.Cell(nrow, 15).Text = Grid1.Cell(2, 2).Text & "%"
        FXMQD.GridM.Cell(nrow, 17).Text = Grid1.Cell(4, 2).Text
        FXMQD.GridM.Cell(nrow, 24).Text = "费[" & DLFKEY & "]"
        Me.Close()
    End Sub
End Class
