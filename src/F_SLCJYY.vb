' Shows a tick list of rows copied from FSL.Grid1, and writes the ticked rows back to the active
' row of FXMQD.GridM or FJCDJ.GridM. Which bill it uses depends on FrmMAIN.TabControl3: index 3
' means FXMQD and index 4 means FJCDJ. The constructor only lays out Grid1, so jz must run before
' the form is shown to fill and pre-tick it. Button1 adds up column 4 of the ticked rows into bill
' column 12 and stores their column 5 codes in the tag of column 34. It then calls CLstsx.Sxym and
' closes, keeping YNCX False while it writes.
Option Strict Off
Option Explicit On
Public Class F_SLCJYY

    Sub New()

        MyBase.New()
        On Error Resume Next
        '此调用是设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化。
        With Grid1
            .OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\算量1.flx")
            If RunOnVista Then .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.Plain3D
            .Cols = 7
            .BackColor1 = Color.FromArgb(231, 235, 247)
            .BackColor2 = Color.FromArgb(239, 243, 255)
            .GridColor = Color.FromArgb(148, 190, 231)
            .Cell(0, 0).Text = "行号"
            .Cell(0, 6).Text = "选择"
            .SelectionMode = FlexCell.SelectionModeEnum.MultiRowSelection
            .Rows = 2
            ' Hidden column 5 holds each row's code. jz and Button1 match and store rows by this
            ' code.
            .Column(5).Width = 0
            .Column(6).CellType = FlexCell.CellTypeEnum.CheckboxCell
            .Column(6).Width = 45
        End With
    End Sub
    Public Sub jz()
        On Error Resume Next
        Call FSL.slxtm()
        Dim m() As String
        With Grid1
            ' Resets to one blank data row. Each pass fills row i and then appends a blank row. A
            ' source with Rows = 4 gives filled rows 1 to 3 and a blank row 4.
            .Rows = 2
            ' Source columns 3, 4, 5, 7 and 10 go into columns 1 to 5 in order.
            For i = 1 To FSL.Grid1.Rows - 1
                .Cell(i, 1).Text = FSL.Grid1.Cell(i, 3).Text
                .Cell(i, 2).Text = FSL.Grid1.Cell(i, 4).Text
                .Cell(i, 3).Text = FSL.Grid1.Cell(i, 5).Text
                .Cell(i, 4).Text = FSL.Grid1.Cell(i, 7).Text
                .Cell(i, 5).Text = FSL.Grid1.Cell(i, 10).Text
                .AddItem("", True)
            Next
        End With
        ' Any tab index other than 3 or 4 leaves every row unticked.
        If FrmMAIN.TabControl3.SelectedIndex = 3 Then
            With Grid1
                ' Button1 writes the tag as ",A,B", so Split gives {"", "A", "B"}. That is why j
                ' starts at 1. Exit For ticks only the first row whose code matches.
                m = Split(FXMQD.GridM.Cell(FXMQD.GridM.ActiveCell.Row, 34).Tag, ",")
                For j = 1 To m.Length - 1
                    For i = 1 To .Rows - 1
                        If .Cell(i, 5).Text = m(j) Then
                            .Cell(i, 6).Text = 1
                            Exit For
                        End If
                    Next
                Next
            End With
        ElseIf FrmMAIN.TabControl3.SelectedIndex = 4 Then
            With Grid1
                m = Split(FJCDJ.GridM.Cell(FJCDJ.GridM.ActiveCell.Row, 34).Tag, ",")
                For j = 1 To m.Length - 1
                    For i = 1 To .Rows - 1
                        If .Cell(i, 5).Text = m(j) Then
                            .Cell(i, 6).Text = 1
                            Exit For
                        End If
                    Next
                Next
            End With
        End If
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        On Error Resume Next
        Dim tzm As String = ""
        Dim yn As Boolean = False
        Dim gcl As Double
        YNCX = False
        If FrmMAIN.TabControl3.SelectedIndex = 3 Then
            With FXMQD.GridM
                ' In the tab 3 branch, each unticked row before the first ticked one clears column
                ' 12 and the tag. The writes that come after the loop set both again anyway.
                For i = 1 To Grid1.Rows - 1
                    If Grid1.Cell(i, 6).Text = "1" Then
                        yn = True
                        Exit For
                    Else
                        yn = False
                        .Cell(.ActiveCell.Row, 12).Text = ""
                        .Cell(.ActiveCell.Row, 34).Tag = ""
                    End If
                Next
                If yn Then
                    For i = 1 To Grid1.Rows - 1
                        If Grid1.Cell(i, 6).Text = "1" Then
                            ' For ticked rows with quantities 2.5 and 4 and codes A and B, gcl
                            ' becomes 6.5 and tzm becomes ",A,B".
                            gcl += Grid1.Cell(i, 4).DoubleValue
                            tzm &= "," & Grid1.Cell(i, 5).Text
                        End If
                    Next i
                End If
                ' With nothing ticked, gcl stays 0 and tzm stays "". So column 12 gets 0 and the
                ' tag is emptied.
                .Cell(.ActiveCell.Row, 12).Text = gcl  '将汇总数放入细部结构的数量
                .Cell(.ActiveCell.Row, 34).Tag = tzm  '将输入模式放入单位列的TAG中做标记
                .Cell(.ActiveCell.Row, 39).Text = ""
            End With
        ElseIf FrmMAIN.TabControl3.SelectedIndex = 4 Then
            With FJCDJ.GridM
                For i = 1 To Grid1.Rows - 1
                    If Grid1.Cell(i, 6).Text = "1" Then
                        yn = True
                        Exit For
                    Else
                        yn = False
                    End If
                Next
                If yn Then
                    For i = 1 To Grid1.Rows - 1
                        If Grid1.Cell(i, 6).Text = "1" Then
                            gcl += Grid1.Cell(i, 4).DoubleValue
                            tzm &= "," & Grid1.Cell(i, 5).Text
                        End If
                    Next i
                End If
                .Cell(.ActiveCell.Row, 12).Text = gcl  '将汇总数放入细部结构的数量
                .Cell(.ActiveCell.Row, 34).Tag = tzm  '将输入模式放入单位列的TAG中做标记
                .Cell(.ActiveCell.Row, 39).Text = ""
            End With
        End If
        ' Sxym runs after the bill cells are written and before the form closes. YNCX is set back
        ' to True only after that.
        CLstsx.Sxym()
        Me.Close()
        Me.Dispose()
        YNCX = True
    End Sub
End Class
