Imports NPOI.SS.UserModel
''' <summary>
''' Excel合并：把选中的几个Excel文件的每个工作表依次复制到一个新工作簿（单元格的值和公式），
''' 工作表名为"文件名-表名"，重名时加序号。
''' </summary>
Public Class EXCELJOIN

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim fd As New OpenFileDialog
        fd.Title = "选择要合并的Excel文件"
        fd.Filter = "Excel文件(*.xls;*.xlsx)|*.xls;*.xlsx|all files(*.*)|*.*"
        fd.Multiselect = True
        If fd.ShowDialog = Windows.Forms.DialogResult.OK Then ListBox1.Items.AddRange(fd.FileNames)
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If ListBox1.SelectedIndex >= 0 Then ListBox1.Items.RemoveAt(ListBox1.SelectedIndex)
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If ListBox1.Items.Count = 0 Then MsgBox("请先添加要合并的Excel文件。") : Exit Sub
        Dim fd As New SaveFileDialog
        fd.Title = "合并后的文件"
        fd.Filter = "Excel文件(*.xls)|*.xls|Excel文件(*.xlsx)|*.xlsx"
        If fd.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
        Try
            Hebing(ListBox1.Items.Cast(Of String).ToArray, fd.FileName)
            MsgBox("合并完成！")
        Catch ex As Exception
            MsgBox("合并失败：" & ex.Message)
        End Try
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' 把 wjs 里每个文件的每个工作表按顺序复制到 bclj（.xlsx 存为新格式，其余存为 .xls）。
    ''' </summary>
    Public Shared Sub Hebing(ByVal wjs() As String, ByVal bclj As String)
        Dim xgzb As IWorkbook
        If bclj.ToLower.EndsWith(".xlsx") Then xgzb = New NPOI.XSSF.UserModel.XSSFWorkbook Else xgzb = New NPOI.HSSF.UserModel.HSSFWorkbook
        Dim bm As String, k As Integer
        For Each wj As String In wjs
            Dim yzb As IWorkbook
            Using fs As New IO.FileStream(wj, IO.FileMode.Open, IO.FileAccess.Read)
                yzb = WorkbookFactory.Create(fs)
            End Using
            For s = 0 To yzb.NumberOfSheets - 1
                Dim ybs As ISheet = yzb.GetSheetAt(s)
                bm = Microsoft.VisualBasic.Left(IO.Path.GetFileNameWithoutExtension(wj) & "-" & ybs.SheetName, 28).Replace("[", "(").Replace("]", ")").Replace("/", "_").Replace("\", "_").Replace("?", "_").Replace("*", "_").Replace(":", "_")
                k = 1
                Dim ms As String = bm
                While xgzb.GetSheet(ms) IsNot Nothing
                    k += 1 : ms = bm & "(" & k & ")"
                End While
                Dim xbs As ISheet = xgzb.CreateSheet(ms)
                For c = 0 To 255
                    If ybs.GetColumnWidth(c) <> ybs.DefaultColumnWidth * 256 Then xbs.SetColumnWidth(c, ybs.GetColumnWidth(c))
                Next
                For r = ybs.FirstRowNum To ybs.LastRowNum
                    Dim yh As IRow = ybs.GetRow(r)
                    If yh Is Nothing Then Continue For
                    Dim xh As IRow = xbs.CreateRow(r)
                    xh.Height = yh.Height
                    If yh.FirstCellNum < 0 Then Continue For
                    For c = yh.FirstCellNum To yh.LastCellNum - 1
                        Dim yg As ICell = yh.GetCell(c)
                        If yg Is Nothing Then Continue For
                        Dim xg As ICell = xh.CreateCell(c)
                        Select Case yg.CellType
                            Case CellType.Numeric : xg.SetCellValue(yg.NumericCellValue)
                            Case CellType.Boolean : xg.SetCellValue(yg.BooleanCellValue)
                            Case CellType.Formula
                                Try
                                    xg.SetCellFormula(yg.CellFormula)
                                Catch
                                    xg.SetCellValue(yg.ToString)
                                End Try
                            Case CellType.String : xg.SetCellValue(yg.StringCellValue)
                        End Select
                    Next
                Next
                For m = 0 To ybs.NumMergedRegions - 1
                    xbs.AddMergedRegion(ybs.GetMergedRegion(m))
                Next
            Next
        Next
        Using fs As New IO.FileStream(bclj, IO.FileMode.Create, IO.FileAccess.Write)
            xgzb.Write(fs)
        End Using
    End Sub
End Class
