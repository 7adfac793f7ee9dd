''' <summary>
''' A form that shows eight FlexCell report grids, one per tab of TabControl1, and loads each grid
''' with its own .flx template from a fixed folder under the application's startup path. Every
''' toolbar handler reads TabControl1.SelectedIndex and sends its action to the grid at the same
''' position, so tab 0 goes to Grid1 and tab 7 to Grid8. The actions are opening another template,
''' rewriting cell text through CGXTR, print preview, printing and Excel export. The tab order and
''' the grid numbering must stay aligned, and an index outside 0 to 7 matches no Case, so the click
''' does nothing.
''' </summary>
Public Class KSJZX
    ''' <summary>
    ''' Holds the path last chosen in the open dialog; only the open handler writes or reads it.
    ''' </summary>
    Private LJ As String
    ''' <summary>
    ''' Load runs after the constructor, so when RunOnVista is true the System fixed-row and
    ''' fixed-column style is applied after the templates are already open; otherwise the grids keep
    ''' their existing style.
    ''' </summary>
    Private Sub KSJZX_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If RunOnVista Then
            Grid1.FixedRowColStyle = FlexCell.FixedRowColStyleEnum.System
            Grid2.FixedRowColStyle = FlexCell.FixedRowColStyleEnum.System
            Grid3.FixedRowColStyle = FlexCell.FixedRowColStyleEnum.System
            Grid4.FixedRowColStyle = FlexCell.FixedRowColStyleEnum.System
            Grid5.FixedRowColStyle = FlexCell.FixedRowColStyleEnum.System
            Grid6.FixedRowColStyle = FlexCell.FixedRowColStyleEnum.System
            Grid7.FixedRowColStyle = FlexCell.FixedRowColStyleEnum.System
            Grid8.FixedRowColStyle = FlexCell.FixedRowColStyleEnum.System
        End If
    End Sub
    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Grid1.OpenFile(Application.StartupPath & "\FLEXGRID\公共报表\存档资料\标的文件\档案封面.flx")
        Grid2.OpenFile(Application.StartupPath & "\FLEXGRID\公共报表\存档资料\标的文件\文件目录.flx")
        Grid3.OpenFile(Application.StartupPath & "\FLEXGRID\公共报表\存档资料\标的文件\备考表.flx")
        Grid4.OpenFile(Application.StartupPath & "\FLEXGRID\公共报表\存档资料\标的文件\资料清单.flx")
        Grid5.OpenFile(Application.StartupPath & "\FLEXGRID\公共报表\存档资料\标的文件\踏勘记录.flx")
        Grid6.OpenFile(Application.StartupPath & "\FLEXGRID\公共报表\存档资料\标的文件\风险控制.flx")
        Grid7.OpenFile(Application.StartupPath & "\FLEXGRID\公共报表\存档资料\标的文件\质量控制.flx")
        Grid8.OpenFile(Application.StartupPath & "\FLEXGRID\公共报表\存档资料\标的文件\工期控制.flx")
    End Sub
    ''' <summary>
    ''' Lets the user replace the content of only the grid on the visible tab; the other seven keep
    ''' what they had.
    ''' </summary>
    Private Sub 打开OToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 打开OToolStripButton.Click
        Dim dlg As New OpenFileDialog

        dlg.Title = "选择打开的模板"
        ' Starts one folder above the startup templates, so the user can browse any of its
        ' subfolders, and the filter shows .flx files first.
        dlg.InitialDirectory = System.Windows.Forms.Application.StartupPath & "\FLEXGRID\公共报表\存档资料\"
        dlg.Filter = "模板(*.flx)|*.flx|all files(*.*)|*.*"
        dlg.FilterIndex = 1
        dlg.ShowReadOnly = True
        dlg.DefaultExt = "flx"
        ' LJ changes only on OK; on Cancel both the field and the grids stay as they were.
        If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            LJ = dlg.FileName
            Select Case TabControl1.SelectedIndex
                Case 0
                    Grid1.OpenFile(LJ)
                Case 1
                    Grid2.OpenFile(LJ)
                Case 2
                    Grid3.OpenFile(LJ)
                Case 3
                    Grid4.OpenFile(LJ)
                Case 4
                    Grid5.OpenFile(LJ)
                Case 5
                    Grid6.OpenFile(LJ)
                Case 6
                    Grid7.OpenFile(LJ)
                Case 7
                    Grid8.OpenFile(LJ)
            End Select
        End If


    End Sub

    ''' <summary>
    ''' Passes the text of each cell through CGXTR and writes the result back in place, but skips
    ''' row 0 and column 0. For example, a grid with Rows = 5 and Cols = 4 visits rows 1 to 4 and
    ''' columns 1 to 3, which is 12 cells. Running it twice applies CGXTR twice.
    ''' </summary>
    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        Select Case TabControl1.SelectedIndex
            Case 0
                With Grid1
                    ' m and n are not declared anywhere in the form, so these loops depend on the
                    ' project allowing implicit variables.
                    For m = 1 To .Rows - 1
                        For n = 1 To .Cols - 1
                            .Cell(m, n).Text = CGXTR(.Cell(m, n).Text)
                        Next
                    Next
                End With
            Case 1
                With Grid2
                    For m = 1 To .Rows - 1
                        For n = 1 To .Cols - 1
                            .Cell(m, n).Text = CGXTR(.Cell(m, n).Text)
                        Next
                    Next
                End With
            Case 2
                With Grid3
                    For m = 1 To .Rows - 1
                        For n = 1 To .Cols - 1
                            .Cell(m, n).Text = CGXTR(.Cell(m, n).Text)
                        Next
                    Next
                End With
            Case 3
                With Grid4
                    For m = 1 To .Rows - 1
                        For n = 1 To .Cols - 1
                            .Cell(m, n).Text = CGXTR(.Cell(m, n).Text)
                        Next
                    Next
                End With
            Case 4
                With Grid5
                    For m = 1 To .Rows - 1
                        For n = 1 To .Cols - 1
                            .Cell(m, n).Text = CGXTR(.Cell(m, n).Text)
                        Next
                    Next
                End With
            Case 5
                With Grid6
                    For m = 1 To .Rows - 1
                        For n = 1 To .Cols - 1
                            .Cell(m, n).Text = CGXTR(.Cell(m, n).Text)
                        Next
                    Next
                End With
            Case 6
                With Grid7
                    For m = 1 To .Rows - 1
                        For n = 1 To .Cols - 1
                            .Cell(m, n).Text = CGXTR(.Cell(m, n).Text)
                        Next
                    Next
                End With
            Case 7
                With Grid8
                    For m = 1 To .Rows - 1
                        For n = 1 To .Cols - 1
                            .Cell(m, n).Text = CGXTR(.Cell(m, n).Text)
                        Next
                    Next
                End With
        End Select
    End Sub

    ''' <summary>
    ''' Every tab passes the same PrintPreview arguments, a scale of 1.0F and four zeros, so
    ''' changing the preview layout means editing all eight calls alike.
    ''' </summary>
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        Select Case TabControl1.SelectedIndex
            Case 0
                Grid1.PrintPreview(True, True, True, 1.0F, 0, 0, 0, 0)
            Case 1
                Grid2.PrintPreview(True, True, True, 1.0F, 0, 0, 0, 0)
            Case 2
                Grid3.PrintPreview(True, True, True, 1.0F, 0, 0, 0, 0)
            Case 3
                Grid4.PrintPreview(True, True, True, 1.0F, 0, 0, 0, 0)
            Case 4
                Grid5.PrintPreview(True, True, True, 1.0F, 0, 0, 0, 0)
            Case 5
                Grid6.PrintPreview(True, True, True, 1.0F, 0, 0, 0, 0)
            Case 6
                Grid7.PrintPreview(True, True, True, 1.0F, 0, 0, 0, 0)
            Case 7
                Grid8.PrintPreview(True, True, True, 1.0F, 0, 0, 0, 0)
        End Select
    End Sub

    ''' <summary>
    ''' Prints the visible tab's grid directly, with no preview and no options set here.
    ''' </summary>
    Private Sub 打印PToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 打印PToolStripButton.Click
        Select Case TabControl1.SelectedIndex
            Case 0
                Grid1.Print()
            Case 1
                Grid2.Print()
            Case 2
                Grid3.Print()
            Case 3
                Grid4.Print()
            Case 4
                Grid5.Print()
            Case 5
                Grid6.Print()
            Case 6
                Grid7.Print()
            Case 7
                Grid8.Print()
        End Select
    End Sub

    ''' <summary>
    ''' Each tab calls ExportToExcel with an empty file name and two False flags. How the target
    ''' file is chosen is left to the FlexCell grid.
    ''' </summary>
    Private Sub ToolStripButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
        Select Case TabControl1.SelectedIndex
            Case 0
                Grid1.ExportToExcel("", False, False)
            Case 1
                Grid2.ExportToExcel("", False, False)
            Case 2
                Grid3.ExportToExcel("", False, False)
            Case 3
                Grid4.ExportToExcel("", False, False)
            Case 4
                Grid5.ExportToExcel("", False, False)
            Case 5
                Grid6.ExportToExcel("", False, False)
            Case 6
                Grid7.ExportToExcel("", False, False)
            Case 7
                Grid8.ExportToExcel("", False, False)
        End Select
    End Sub
End Class
