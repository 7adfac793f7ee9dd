''' <summary>
''' Shows two FlexCell grids that each derive a result in cell (2,3) from three inputs, and shows
''' the sum of both results in Label2. On load, the inputs come from column 34 of the active row of
''' FXMQD.GridM. That text is split on "─": segment 3 fills Grid1 and segment 4 fills Grid2. Button1
''' copies the total into FXMQD.Grid4 and writes the current inputs back into the same two segments,
''' so reopening the form restores them.
''' </summary>
Public Class FPGWS

    ''' <summary>
    ''' The template files must be loaded here, before the Load event fills cells (1,2), (1,3) and
    ''' (2,2) of both grids.
    ''' </summary>
    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Grid1.OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\排高.flx")
        Grid2.OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\挖深.flx")

    End Sub

    Private Sub FPGWS_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        ' Because of On Error Resume Next, text with too few "─" segments or comma values makes
        ' the failing assignments skip silently, and those cells keep their template text.
        Dim abc() As String = FXMQD.GridM.Cell(FXMQD.GridM.ActiveCell.Row, 34).Text.Split("─")
        ' For example, "a─b─c─1,2,3─4,5,6" puts 1, 2, 3 into Grid1 cells (1,2), (1,3), (2,2) and
        ' 4, 5, 6 into the same Grid2 cells.
        Dim ab() As String = abc(3).Split(",")
        Grid1.Cell(1, 2).Text = ab(0)
        Grid1.Cell(1, 3).Text = ab(1)
        Grid1.Cell(2, 2).Text = ab(2)

        Dim bcd() As String = abc(4).Split(",")
        Grid2.Cell(1, 2).Text = bcd(0)
        Grid2.Cell(1, 3).Text = bcd(1)
        Grid2.Cell(2, 2).Text = bcd(2)
    End Sub

    Private Sub Grid1_CellChange(ByVal Sender As Object, ByVal e As FlexCell.Grid.CellChangeEventArgs) Handles Grid1.CellChange
        With Grid1
            ' Both CellChange and SetCellText run this, so the result updates on user edits and on
            ' text set in code, such as during Load. Only a change to cell (2,2) recomputes it.
            If e.Row = 2 And e.Col = 2 Then
                ' Grid1 raises (1,3) to the power of (2,2) minus (1,2); for example, (1,3)=1.5,
                ' (2,2)=5 and (1,2)=3 give 1.5^2 = 2.25.
                .Cell(2, 3).Text = Math.Round(.Cell(1, 3).DoubleValue ^ (.Cell(2, 2).DoubleValue - .Cell(1, 2).DoubleValue), 3)
                Me.Label2.Text = Grid1.Cell(2, 3).DoubleValue() + Grid2.Cell(2, 3).DoubleValue()
            End If
        End With
    End Sub

    Private Sub Grid1_SetCellText(ByVal Sender As Object, ByVal e As FlexCell.Grid.SetCellTextEventArgs) Handles Grid1.SetCellText
        With Grid1
            If e.Row = 2 And e.Col = 2 Then
                .Cell(2, 3).Text = Math.Round(.Cell(1, 3).DoubleValue ^ (.Cell(2, 2).DoubleValue - .Cell(1, 2).DoubleValue), 3)
                Me.Label2.Text = Grid1.Cell(2, 3).DoubleValue() + Grid2.Cell(2, 3).DoubleValue()
            End If
        End With
    End Sub

    Private Sub Grid2_CellChange(ByVal Sender As Object, ByVal e As FlexCell.Grid.CellChangeEventArgs) Handles Grid2.CellChange
        With Grid2
            If e.Row = 2 And e.Col = 2 Then
                ' Grid2 multiplies instead of raising to a power: with the same inputs, 1.5*(5-3)
                ' = 3.
                .Cell(2, 3).Text = Math.Round(.Cell(1, 3).DoubleValue * (.Cell(2, 2).DoubleValue - .Cell(1, 2).DoubleValue), 3)
            End If
        End With
        ' Unlike the Grid1 handlers, this refreshes the total after any Grid2 change, not only
        ' after a change to (2,2).
        Me.Label2.Text = Grid1.Cell(2, 3).DoubleValue() + Grid2.Cell(2, 3).DoubleValue()
    End Sub

    Private Sub Grid2_SetCellText(ByVal Sender As Object, ByVal e As FlexCell.Grid.SetCellTextEventArgs) Handles Grid2.SetCellText
        With Grid2
            If e.Row = 2 And e.Col = 2 Then
                .Cell(2, 3).Text = Math.Round(.Cell(1, 3).DoubleValue * (.Cell(2, 2).DoubleValue - .Cell(1, 2).DoubleValue), 3)
            End If
        End With
        Me.Label2.Text = Grid1.Cell(2, 3).DoubleValue() + Grid2.Cell(2, 3).DoubleValue()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' A total of "0" writes nothing back, but the form still closes.
        If Label2.Text <> "0" Then
            FXMQD.Grid4.Cell(3, 2).Text = Label2.Text
            FXMQD.Grid4.Cell(4, 2).Text = Label2.Text
            FXMQD.Grid4.Cell(5, 2).Text = Label2.Text

            Dim abc() As String = FXMQD.GridM.Cell(FXMQD.GridM.ActiveCell.Row, 34).Text.Split("─")
            ' Segments 0 to 2 are kept as read. Segments 3 and 4 are rebuilt in the order Load
            ' parses them, and any segment after index 4 is dropped.
            FXMQD.GridM.Cell(FXMQD.GridM.ActiveCell.Row, 34).Text = abc(0) & "─" & abc(1) & "─" & abc(2) & "─" & Grid1.Cell(1, 2).Text & "," & Grid1.Cell(1, 3).Text & "," & Grid1.Cell(2, 2).Text & "─" & Grid2.Cell(1, 2).Text & "," & Grid2.Cell(1, 3).Text & "," & Grid2.Cell(2, 2).Text
        End If
        Me.Close()
        Me.Dispose()
    End Sub
End Class
