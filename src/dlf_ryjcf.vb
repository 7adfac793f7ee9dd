Public Class dlf_ryjcf
    Dim nrow As Short = FXMQD.GridM.ActiveCell.Row

    Private Sub dlf_ryjcf_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        Dim myfilepath As String = ""
        ' When column 30 has fewer than three parts, the out-of-range t(n) reads fail and On Error
        ' Resume Next skips them, so those cells keep their template values.
        Dim MyCell As String = FXMQD.GridM.Cell(nrow, 30).Text '按，分隔
        Dim t() As String = MyCell.Split(",")

        With Grid1
            .OpenFile(Application.StartupPath & "\FLEXGRID\浙江水利\独立费用\人员经常费.FLX")
            If PublicValue.RunOnVista Then .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.ThreeD
            .Cell(1, 2).Text = t(0)
            .Cell(2, 2).Text = t(1)
            .Cell(3, 2).Text = t(2)
        End With

        ' Clearing Err first makes the check below reflect only FileOpen; if the help file can't
        ' be opened, reading is skipped and the text box is emptied.
        Err.Clear()
        FileOpen(1, Application.StartupPath & "\FLEXGRID\浙江水利\独立费用\HELP\独立费1-2.TXT", OpenMode.Input)
        If Err.Number = 0 Then
            Do Until EOF(1)
                myfilepath = myfilepath & InputString(1, 1)
            Loop
        End If
        FileClose(1)
        TextBox1.Text = myfilepath
    End Sub

    '计算
    Private Sub Grid1_CellChange(ByVal Sender As Object, ByVal e As FlexCell.Grid.CellChangeEventArgs) Handles Grid1.CellChange
        On Error Resume Next
        With Grid1
            If .Cell(1, 2).Text <> "" And .Cell(2, 2).Text <> "" And .Cell(3, 2).Text <> "" Then
                .Cell(4, 2).Text = .Cell(1, 2).Text & "×" & .Cell(2, 2).Text & "×" & .Cell(3, 2).Text
                ' A plain product with no division by 100, e.g. 10, 12 and 0.5 give 60.
                .Cell(5, 2).Text = .Cell(1, 2).DoubleValue * .Cell(2, 2).DoubleValue * .Cell(3, 2).DoubleValue
            End If
        End With
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        On Error Resume Next
        FXMQD.GridM.Cell(nrow, 12).Text = "1"
        ' Column 15 receives the bare product with no "%", unlike the tendering-fee form, because
        ' column 12 is fixed at 1.
        FXMQD.GridM.Cell(nrow, 15).Text = Grid1.Cell(5, 2).Text
        FXMQD.GridM.Cell(nrow, 24).Text = "费[1-2]"
        FXMQD.GridM.Cell(nrow, 30).Text = Grid1.Cell(1, 2).Text & "," & Grid1.Cell(2, 2).Text & "," & Grid1.Cell(3, 2).Text
        Me.Close()
    End Sub

End Class
