''' <summary>
''' Lists the lines of FXMQD.GridM from row 2 on as a tick list in BG_XZJS. RJCSGRID cell (9,2)
''' chooses which lines appear. Each line shows bill columns 3, 6, 10 and 12, and hidden column 5
''' holds the line's code. If the active bill row's column 23 holds the marker text, loadxzjs ticks
''' the codes stored in its column 15 tag. Jsxzjs keeps Label2 equal to the sum of the ticked
''' quantities, and it reruns on every cell change. Button1 then writes that sum, the marker and the
''' "-"-joined codes into the active bill row, or clears all three when nothing is ticked.
''' </summary>
Public Class XBJGGCL

    Private Sub XBJGGCL_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Me.Dispose()
    End Sub

    Private Sub XYJSCT_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        With BG_XZJS
            ' Painting is held off during the layout changes and turned back on once they are
            ' done.
            .AutoRedraw = False
            If RunOnVista Then .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.Plain3D
            .Cols = 7
            .Rows = 2
            .BackColor1 = Color.FromArgb(231, 235, 247)
            .BackColor2 = Color.FromArgb(239, 243, 255)
            .GridColor = Color.FromArgb(148, 190, 231)
            .SelectionBorderColor = Color.FromArgb(28, 68, 230)
            .DefaultRowHeight = 25
            .Column(1).Width = 50
            .Column(2).Width = 170
            .Column(3).Width = 30
            .Column(4).Width = 80
            ' Column 5 has zero width but holds the code that is matched against the column 15
            ' tag.
            .Column(5).Width = 0
            .Column(6).Width = 45
            .Column(6).CellType = FlexCell.CellTypeEnum.CheckboxCell
            .Column(1).Alignment = FlexCell.AlignmentEnum.CenterCenter
            .Column(3).Alignment = FlexCell.AlignmentEnum.CenterCenter
            .Column(4).Alignment = FlexCell.AlignmentEnum.CenterCenter
            .Cell(0, 1).Text = "序号"
            .Cell(0, 2).Text = "项目名称"
            .Cell(0, 3).Text = "单位"
            .Cell(0, 4).Text = "工程量"
            .Cell(0, 5).Text = "特征码"
            .Cell(0, 6).Text = "选择"
            .AutoRedraw = True
            .Refresh()
        End With
        Call loadxzjs()
    End Sub

    Public Sub loadxzjs()
        On Error Resume Next
        ' JBM runs before the list is rebuilt.
        JBM()
        Dim xm() As String
        Dim n() As String
        With BG_XZJS
            .AutoRedraw = False
            .Refresh()
            ' Setting Rows to 1 and then 2 drops all old data rows and leaves one blank row. k is
            ' the next row to write.
            .Rows = 1
            .Rows = 2
            .Cols = 7
            k = 1
            l = 0
            ' Bill rows start at 2. Column 0 keeps the bill row number m, and hidden column 5
            ' keeps the row's id from the bill column 2 tag.
            For m = 2 To FXMQD.GridM.Rows - 1
                ' Setting 1 lists only lines whose column 23 makes DEMC return False. Setting 2
                ' lists every line. Any other value lists none.
                Select Case FrmMAIN.RJCSGRID.Cell(9, 2).Text
                    Case 1
                        If DEMC(FXMQD.GridM.Cell(m, 23).Text) = False Then
                            .Cell(k, 0).Text = m
                            .Cell(k, 1).Text = FXMQD.GridM.Cell(m, 3).Text
                            .Cell(k, 2).Text = FXMQD.GridM.Cell(m, 6).Text
                            .Cell(k, 3).Text = FXMQD.GridM.Cell(m, 10).Text
                            .Cell(k, 4).Text = FXMQD.GridM.Cell(m, 12).Text
                            .Cell(k, 5).Text = FXMQD.GridM.Cell(m, 2).Tag
                            k += 1
                            .AddItem("", True)
                        End If
                    Case 2
                        .Cell(k, 0).Text = m
                        .Cell(k, 1).Text = FXMQD.GridM.Cell(m, 3).Text
                        .Cell(k, 2).Text = FXMQD.GridM.Cell(m, 6).Text
                        .Cell(k, 3).Text = FXMQD.GridM.Cell(m, 10).Text
                        .Cell(k, 4).Text = FXMQD.GridM.Cell(m, 12).Text
                        .Cell(k, 5).Text = FXMQD.GridM.Cell(m, 2).Tag
                        k += 1
                        .AddItem("", True)
                End Select
            Next
            ' Covers every data row, including the blank row left last by AddItem.
            For i = 1 To .Rows - 1
                .Range(i, 1, i, 6).ForeColor = Color.Navy
            Next
            If FXMQD.GridM.Cell(FXMQD.GridM.ActiveCell.Row, 23).Text = "细部结构" Then
                ' Only the part before the first comma is used. It is split on "-", so "-A-B"
                ' gives {"", "A", "B"} and the scan starts at index 1.
                xm = Split(FXMQD.GridM.Cell(FXMQD.GridM.ActiveCell.Row, 15).Tag, ",")
                n = Split(xm(0), "-")
                For a As Int16 = 1 To n.Length - 1
                    ' An empty element ends the scan. With "-A--B", only A gets ticked.
                    If n(a) = "" Then Exit For
                    For l = 1 To .Rows - 1
                        If .Cell(l, 5).Text = n(a) Then
                            .Cell(l, 6).Text = "1"
                            Exit For
                        End If
                    Next
                Next
            End If
            ' Recomputed after the pre-ticking, so Label2 shows the stored selection as soon as
            ' the list opens.
            Call Jsxzjs()
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub
    Sub Jsxzjs()
        On Error Resume Next
        ' Only rows whose column 6 reads "1" count. Ticked quantities 3 and 1.5 give a Label2 of
        ' 4.5.
        Dim zh As Double = 0
        With BG_XZJS
            For i = 1 To .Rows - 1
                If .Cell(i, 6).Text = "1" Then zh += .Cell(i, 4).DoubleValue
            Next i
            Label2.Text = zh
        End With
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        On Error Resume Next
        Dim yn As Boolean = False
        With FXMQD.GridM
            YNCX = False
            ' The bill is written only when the active cell is in the tick column. Otherwise the
            ' form still closes, and YNCX is still set True.
            If BG_XZJS.ActiveCell.Col = 6 Then
                ' The total is recomputed first, so the column 12 value copied from Label2 matches
                ' the current ticks.
                Call Jsxzjs()
                For j = 1 To BG_XZJS.Rows - 1
                    If BG_XZJS.Cell(j, 6).Text = "1" Then
                        yn = True : Exit For
                    Else
                        yn = False
                    End If
                Next j
                If yn = True Then
                    .Cell(.ActiveCell.Row, 12).Text = Label2.Text
                    .Cell(.ActiveCell.Row, 23).Text = "细部结构"
                    ' Cleared before appending, so no old code stays. Codes A and B become "-A-B",
                    ' the form loadxzjs and CXJS.gxxbjggcl read back.
                    .Cell(.ActiveCell.Row, 15).Tag = ""
                    For i = 1 To BG_XZJS.Rows - 1
                        If BG_XZJS.Cell(i, 6).Text = "1" Then
                            .Cell(.ActiveCell.Row, 15).Tag = .Cell(.ActiveCell.Row, 15).Tag & "-" & BG_XZJS.Cell(i, 5).Text
                        End If
                    Next i
                Else
                    .Cell(.ActiveCell.Row, 12).Text = ""
                    .Cell(.ActiveCell.Row, 23).Text = ""
                    .Cell(.ActiveCell.Row, 15).Tag = ""
                End If
            End If
            YNCX = True
        End With
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub BG_XZJS_CellChange(ByVal Sender As Object, ByVal e As FlexCell.Grid.CellChangeEventArgs) Handles BG_XZJS.CellChange
        ' Recomputes Label2 on each change, so the total follows every tick or untick.
        Call Jsxzjs()
        Call Jsxzjs()
    End Sub

    Private Sub BG_XZJS_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles BG_XZJS.Click
    End Sub


    Private Sub BG_XZJS_KeyDown(ByVal Sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BG_XZJS.KeyDown
        With BG_XZJS.Selection
            ' Ctrl+C is marked handled only when the selection's last column is above 14.
            If .LastCol > 14 Then
                If e.Control And e.KeyCode = Keys.C Then e.Handled = True
            End If
        End With
    End Sub
End Class
