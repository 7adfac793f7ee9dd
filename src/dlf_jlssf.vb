' Edits the currently active row of FXMQD.GridM. Grid1 is filled from the row's columns 12 and 15.
' Each edit shows their product expression and value in rows 3 and 4 of Grid1. Grid2 is a
' reference table shown with its header row hidden. The row is read again from ActiveCell on every
' access, so Button1 writes to whichever row is active when it is clicked.
Imports FlexCell

Public Class dlf_jlssf
    Private Sub dlf_kbf_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        With Grid1
            .OpenFile(Application.StartupPath + "\FLEXGRID\浙江水利\独立费用\监理设施费.FLX")

            If PublicValue.RunOnVista Then
                .FixedRowColStyle = FixedRowColStyleEnum.ThreeDCustom2
            End If
            .Cell(1, 2).Text = FXMQD.GridM.Cell(FXMQD.GridM.ActiveCell.Row, 12).Text
            .Cell(2, 2).Text = FXMQD.GridM.Cell(FXMQD.GridM.ActiveCell.Row, 15).Text

        End With

        With Grid2

            .OpenFile(Application.StartupPath + "\FLEXGRID\浙江水利\独立费用\HELP\监理单位设施费.FLX")

            If PublicValue.RunOnVista Then
                .FixedRowColStyle = FixedRowColStyleEnum.ThreeDCustom2
            End If
            ' Hides row 0 of the reference grid so only its data rows appear.
            .Row(0).Visible = False
        End With
    End Sub

    Private Sub Grid1_CellChange(ByVal Sender As System.Object, ByVal e As FlexCell.Grid.CellChangeEventArgs) Handles Grid1.CellChange
        On Error Resume Next
        With Grid1
            ' Recomputes only when both inputs are non-empty.
            If .Cell(1, 2).Text <> "" And .Cell(2, 2).Text <> "" Then

                .Cell(3, 2).Text = .Cell(1, 2).Text & "×" & .Cell(2, 2).Text

                ' With 3 and 1500, row 3 shows "3×1500" and row 4 shows 4500.
                .Cell(4, 2).Text = .Cell(1, 2).DoubleValue * .Cell(2, 2).DoubleValue

            End If
        End With
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        On Error Resume Next
        FXMQD.GridM.Cell(FXMQD.GridM.ActiveCell.Row, 12).Text = Grid1.Cell(1, 2).Text
        FXMQD.GridM.Cell(FXMQD.GridM.ActiveCell.Row, 15).Text = Grid1.Cell(2, 2).Text
        ' Column 17 gets the product, while columns 12 and 15 get back the two inputs.
        FXMQD.GridM.Cell(FXMQD.GridM.ActiveCell.Row, 17).Text = Grid1.Cell(4, 2).Text
        FXMQD.GridM.Cell(FXMQD.GridM.ActiveCell.Row, 24).Text = "费[5]"
        Me.Close()
    End Sub
End Class
