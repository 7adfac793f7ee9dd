' Edits one row of the main grid FXMQD.GridM through a small form. On load, the row's column 30 is
' split into three factors and shown in Grid1, and a help text is loaded beside them. Each edit in
' Grid1 rebuilds the expression and the product once all three factors are filled. Button1 writes
' the product back to the row, then writes the factors back to column 30 in the same comma format.
Imports FlexCell

Public Class dlf_jlryjcf
    ''' <summary>
    ''' Set when the form is constructed, before Load, so every later read and write targets this
    ''' row even if the active cell moves.
    ''' </summary>
    Dim nrow As Int16 = FXMQD.GridM.ActiveCell.Row

    Private Sub dlf_ryjcf_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next
        Dim tmp As String = ""

        Dim ss() As String
        ' Column 30 holds the factors as comma-separated text, so "2,3,4" gives ss =
        ' {"2","3","4"}; if there are fewer than three parts, the extra assignments below fail and
        ' On Error Resume Next skips them.
        ss = FXMQD.GridM.Cell(nrow, 30).Text.Split(",")

        With Grid1

            .OpenFile(Application.StartupPath & "\FLEXGRID\浙江水利\独立费用\监理人员费1.FLX")
            If PublicValue.RunOnVista Then
                .FixedRowColStyle = FixedRowColStyleEnum.ThreeDCustom2
            End If

            .Cell(1, 2).Text = ss(0)
            .Cell(2, 2).Text = ss(1)
            .Cell(3, 2).Text = ss(2)
        End With

        ' Reads the help file one character at a time until EOF, using file number 1.
        FileOpen(1, Application.StartupPath & "\FLEXGRID\浙江水利\独立费用\HELP\独立费6.TXT", OpenMode.Input)
        While Not EOF(1)
            tmp += InputString(1, 1)
        End While
        FileClose(1)
        TextBox1.Text = tmp
    End Sub

    Private Sub Grid1_CellChange(ByVal Sender As System.Object, ByVal e As FlexCell.Grid.CellChangeEventArgs) Handles Grid1.CellChange
        On Error Resume Next
        With Grid1
            ' Recomputes only when all three factors are non-empty.
            If .Cell(1, 2).Text <> "" And .Cell(2, 2).Text <> "" And .Cell(3, 2).Text <> "" Then

                .Cell(4, 2).Text = .Cell(1, 2).Text & "×" & .Cell(2, 2).Text & "×" & .Cell(3, 2).Text

                ' With factors 2, 3 and 4, row 4 shows "2×3×4" and row 5 shows 24.
                .Cell(5, 2).Text = .Cell(1, 2).DoubleValue * .Cell(2, 2).DoubleValue * .Cell(3, 2).DoubleValue

            End If
        End With
    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        On Error Resume Next

        FXMQD.GridM.Cell(nrow, 12).Text = "1"
        FXMQD.GridM.Cell(nrow, 15).Text = Grid1.Cell(5, 2).Text
        FXMQD.GridM.Cell(nrow, 24).Text = "费[6]"

        ' Stores the factors in the format Load splits, so reopening the form restores them.
        FXMQD.GridM.Cell(nrow, 30).Text = Grid1.Cell(1, 2).Text & "," & Grid1.Cell(2, 2).Text & "," & Grid1.Cell(3, 2).Text
        Me.Close()
    End Sub
End Class
