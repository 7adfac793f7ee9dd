''' <summary>
''' Lists the rows of FXMQD.GridM whose material list in column 31 contains a given code, and lets
''' the user jump to one of them. cx fills Grid1 with each matching row's number and its column 6
''' text. Clicking an entry scrolls GridM so that the stored row sits at the top.
''' </summary>
Public Class 材料反查定额
    Sub New()

        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        With Grid1
            If RunOnVista = True Then
                .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.Office2007
            End If
            .Rows = 1 : .Cols = 4
            .BackColor1 = Color.FromArgb(231, 235, 247) '开始颜色
            .BackColor2 = Color.FromArgb(239, 243, 255) '结束颜色
            .GridColor = Color.FromArgb(148, 190, 231)
            .SelectionBorderColor = Color.FromArgb(28, 68, 230)
            .BackColorSel = Color.FromArgb(220, 240, 238)
            .BackColorFixedSel = Color.FromArgb(173, 230, 239)
            .DisplayRowNumber = True
            .DefaultRowHeight = 26
            .Cell(0, 1).Text = "行号" : .Cell(0, 2).Text = "名称"
            .Column(1).Width = 40 : .Column(2).Width = 200
            ' Column 1 carries the GridM row number that Grid1_Click reads back.
            .Column(0).Visible = False : .Column(3).Visible = False
            .Column(1).Alignment = FlexCell.AlignmentEnum.CenterCenter
        End With
    End Sub
    
    Public Sub cx(ByVal s As String)
        On Error Resume Next
        Dim k() As Object
        With Grid1
            For i = 1 To FXMQD.GridM.Rows - 1
                If DEMC(FXMQD.GridM.Cell(i, 23).Text) Then
                    k = Split(FXMQD.GridM.Cell(i, 31).Text, ",")
                    ' Column 31 is read as groups of five comma-separated fields. Division gives a
                    ' Double that is rounded into the Short bound. For example, 12 fields give
                    ' 12/5-1 = 1.4, so the bound is 1 and groups 0 and 1 are checked.
                    For j As Short = 0 To k.Length / 5 - 1
                        If k(j * 5) = s Then
                            .AddItem(i & vbTab & FXMQD.GridM.Cell(i, 6).Text)
                            ' Stops after the first hit, so each GridM row is listed once at most.
                            Exit For
                        End If
                    Next
                End If
            Next
            .Refresh()
        End With
    End Sub

    Private Sub Grid1_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Grid1.Click
        On Error Resume Next
        ' Makes the clicked entry's GridM row the top visible row.
        FXMQD.GridM.TopRow = Grid1.Cell(Grid1.ActiveCell.Row, 1).DoubleValue
        If Grid1.Cell(Grid1.ActiveCell.Row, 3).Text <> "" Then
            FrmMAIN.TabControl3.SelectTab(Grid1.Cell(Grid1.ActiveCell.Row, 3).IntegerValue)
        End If
    End Sub


    Private Sub FFCCL_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
    End Sub
End Class
