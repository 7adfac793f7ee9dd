' Reads an Excel workbook through OLE DB, lets the user pick a sheet and map its columns, and
' copies the mapped columns into the main bill grid as child rows of the active node. On load the
' form reads the mapping layout into Grid2 and opens the file dialog straight away;
' GetDataFromExcel fills the sheet combo and a DataSet, and the first table goes into Grid0 and
' then into Grid1 without column 0. Choosing another sheet re-reads only that sheet through
' GetData. Grid2 column 2 holds "F<n>" labels naming source columns, and ToolStripButton2 turns
' the recalculation flags off, inserts the rows, turns them back on and closes the form.
Option Explicit On

Imports System.Data.OleDb
Imports FlexCell

Public Class loadexcel
    Dim sheet As Short
    '将指定路径的Excel文件内容作为数据集返回
    Public Function GetDataFromExcel(ByVal a_sFilepath As String) As DataSet
        ' Opens the workbook, lists every sheet in the combo and loads every sheet into its own
        ' table of the returned DataSet. An exception that escapes the inner handlers shows a
        ' message box, and the function then ends without a Return, so the caller gets Nothing.
        Try
            Dim aDataSet As DataSet
            Dim aConnstr As String
            Dim adoConnection_Excel As OleDbConnection
            aDataSet = New DataSet
            adoConnection_Excel = New OleDbConnection
            ' The provider is chosen from the last four characters of TextBox1, not from the
            ' parameter, so callers must set TextBox1 first. For example, "plan.XLS" gives ".xls"
            ' and selects Jet, while "plan.xlsx" gives "xlsx" and selects ACE.
            If Microsoft.VisualBasic.Right(TextBox1.Text, 4).ToLower = ".xls" Then
                '从excel文本格式也要读取
                aConnstr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & a_sFilepath & ";Extended Properties='Excel 8.0;HDR=NO;IMEX=1';"
            ElseIf Microsoft.VisualBasic.Right(TextBox1.Text, 4).ToLower = "xlsx" Then
                ' HDR=NO makes the first sheet row ordinary data, and the columns are then named
                ' F1, F2 and so on. IMEX=1 reads mixed-type columns as text.
                aConnstr = "Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" & a_sFilepath & ";Extended Properties='Excel 12.0;HDR=NO;IMEX=1';"
            End If
            adoConnection_Excel = New OleDbConnection(aConnstr)
            Try
                ' A failed Open is only written to the console, and execution carries on. The
                ' schema query below then throws on the closed connection, which sends control to
                ' the outer handler.
                adoConnection_Excel.Open()
            Catch oleExcept As OleDbException
                Console.WriteLine(oleExcept.Message)
            Catch ex As Exception
                Console.WriteLine(ex.Message)
            End Try
            ' The combo is cleared so that a second file does not keep the sheet names of the
            ' first one.
            ToolStripComboBox1.Items.Clear()
            '取得所有的表名，并把他们填入到dataset中,通过oledbconnection的getoleschematable方法可以读出所有表的名称
            Dim oTable As New DataTable
            Dim sss As String
            Dim sheetm As String
            oTable = adoConnection_Excel.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Tables, Nothing)
            If Not oTable Is Nothing OrElse oTable.Rows.Count > 0 Then
                For sheetc = 0 To oTable.Rows.Count - 1
                    Try
                        ' Schema names look like "Sheet1$" or "'My Sheet$'". Removing "$" and then
                        ' the quotes turns "'My Sheet$'" into "My Sheet", which is the form the
                        ' combo shows.
                        sheetm = Replace(oTable.Rows(sheetc)("table_name").ToString, "$", "")
                        sheetm = Replace(sheetm, "'", "")
                        ToolStripComboBox1.Items.Add(sheetm)
                    Catch exc As DataException
                        Console.WriteLine(exc.Message)
                    Catch otherEx As Exception
                        Console.WriteLine(otherEx.Message)
                    End Try
                Next
            End If
            If ToolStripComboBox1.Items.Count > 0 Then
                ' Setting SelectedIndex changes the combo text, which can raise the TextChanged
                ' handler below and reload the first sheet.
                ToolStripComboBox1.SelectedIndex = 0
            End If

            If Not oTable Is Nothing OrElse oTable.Rows.Count > 0 Then
                For sheetc = 0 To oTable.Rows.Count - 1
                    Try
                        ' Here the raw schema name, "$" included, is kept, because the SELECT
                        ' needs it inside brackets (for example "SELECT * FROM [Sheet1$]"). It
                        ' also becomes the table's name in the DataSet.
                        sss = oTable.Rows(sheetc)("table_name").ToString()

                        Dim aOleDbAdapter As New OleDbDataAdapter("SELECT " & "*" & " FROM [" & sss & "]", adoConnection_Excel)
                        ' A sheet that fails to load is only logged, and the loop goes on with the
                        ' next sheet.
                        aOleDbAdapter.Fill(aDataSet, sss)
                    Catch exc As DataException
                        Console.WriteLine(exc.Message)
                    Catch otherEx As Exception
                        Console.WriteLine(otherEx.Message)
                    End Try
                Next
            End If
            adoConnection_Excel.Close()
            Return aDataSet

        Catch ex As Exception
            ' The message blames a file that is already open or a faulty Excel install, whatever
            ' the actual exception was.
            MsgBox("当前打开的EXCEL文件已经打开，或者你安装的EXCEL软件有错误")

        End Try
    End Function

    Private Sub loadexcel_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Disposes the form once it has closed, so each time the import runs it needs a new
        ' instance.
        Me.Dispose()
    End Sub

    Private Sub loadexcel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        With Grid2
            ' Rows 1 to 18 of column 2 in this layout are the mapping cells that ToolStripButton2
            ' reads.
            .OpenFile(Application.StartupPath() & "\FLEXGRID\DEAF\清单导入设置.FLX")
            If RunOnVista Then
                .FixedRowColStyle = 2
            End If
            .DisplayFocusRect = False
            ' Row 16 is shown only for one RJDQ value. ToolStripButton2 still reads the mapping in
            ' row 16 whether or not the row is visible.
            If RJDQ = "诸暨" Then
                .Row(16).Visible = True
            Else
                .Row(16).Visible = False
            End If
        End With
        ' Opens the file dialog as soon as the form loads, so the user picks a workbook first.
        ToolStripButton1.PerformClick()
    End Sub

    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        ' Removing selected rows from Grid1 keeps them out of the import, because ToolStripButton2
        ' walks every remaining Grid1 row.
        Grid1.Selection.DeleteByRow()
        Grid1.Refresh()
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        On Error Resume Next
        Dim restul As Object
        ' If the first launch raises an error, On Error Resume Next skips the assignment and
        ' restul stays Nothing. Nothing compares equal to 0, so the second drive is tried.
        restul = Shell("C:\Program Files\Internet Explorer\Iexplore.exe http://www.slhelp.example/help/菜单/工程/从EXCEL导入清单.htm", AppWinStyle.NormalFocus)
        If restul = 0 Then
            restul = Shell("D:\Program Files\Internet Explorer\Iexplore.exe http://www.slhelp.example/help/菜单/工程/从EXCEL导入清单.htm", AppWinStyle.NormalFocus)
        End If
    End Sub
    '将指定路径的Excel文件内容作为数据集返回
    Public Function GetData(ByVal a_sFilepath As String, ByRef name As String) As DataSet
        ' Loads only the sheet given by name (for example "Sheet2$") and leaves the combo alone.
        ' If the connection cannot open, it shows the error and returns Nothing, and the caller
        ' then shrinks Grid1 to a single row.
        Try
            Dim aDataSet As DataSet
            Dim aConnstr As String
            Dim adoConnection_Excel As OleDbConnection
            aDataSet = New DataSet
            adoConnection_Excel = New OleDbConnection
            ' As in GetDataFromExcel, the provider depends on TextBox1, which ToolStripButton1 has
            ' already filled.
            If Microsoft.VisualBasic.Right(TextBox1.Text, 4).ToLower = ".xls" Then
                '从excel文本格式也要读取
                aConnstr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & a_sFilepath & ";Extended Properties='Excel 8.0;HDR=NO;IMEX=1';"
            ElseIf Microsoft.VisualBasic.Right(TextBox1.Text, 4).ToLower = "xlsx" Then
                aConnstr = "Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" & a_sFilepath & ";Extended Properties='Excel 12.0;HDR=NO;IMEX=1';"
            End If
            adoConnection_Excel = New OleDbConnection(aConnstr)
            Try
                adoConnection_Excel.Open()
            Catch oleExcept As OleDbException
                MsgBox(oleExcept.Message)
                Return Nothing
            Catch ex As Exception
                MsgBox(ex.Message)
                Return Nothing
            End Try
            Dim oTable As New DataTable
            oTable = adoConnection_Excel.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Tables, Nothing)
            Try
                Dim aOleDbAdapter As New OleDbDataAdapter("SELECT " & "*" & " FROM [" & name & "]", adoConnection_Excel)
                ' If Fill fails, the error is shown, but the DataSet is still returned, just
                ' without a table.
                aOleDbAdapter.Fill(aDataSet, name)
            Catch exc As DataException
                MsgBox(exc.Message)
            Catch otherEx As Exception
                MsgBox(otherEx.Message)
            End Try
            adoConnection_Excel.Close()
            Return aDataSet
        Catch ex As Exception
            ' Shown for any exception that escapes the inner handlers. The function then returns
            ' Nothing.
            MsgBox("该EXCEL内进行了VBA操作，请以文本方式保存后重新导入！")
        End Try
    End Function
    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        On Error Resume Next
        Dim mrow As Integer
        Dim thisnode As Node
        ' At least one of mapping rows 1 to 7 must be filled, otherwise nothing is imported. Rows
        ' 8 to 18 are optional.
        If Grid2.Cell(1, 2).Text = "" And Grid2.Cell(2, 2).Text = "" And Grid2.Cell(3, 2).Text = "" And Grid2.Cell(4, 2).Text = "" And Grid2.Cell(5, 2).Text = "" And Grid2.Cell(6, 2).Text = "" And Grid2.Cell(7, 2).Text = "" Then
            MsgBox("请在列设置里设置对应的列后，再执行导入！")
            Exit Sub
        End If
        '关闭重算
        YNCX = False
        ' These flags stay off while the rows are inserted and are restored on both exits, the
        ' early one below and the one after the loop.
        cxjsing = True
        YNsrdeh = False
        With FXMQD.GridM
            '先插入行  
            '取得插入位置
            mrow = .ActiveCell.Row
            ' The node is looked up from the row after the active one. If no node is found, the
            ' flags are restored and nothing is inserted.
            thisnode = m_Root.FindNode(mrow + 1)
            If thisnode Is Nothing Then
                YNCX = True
                cxjsing = False
                YNsrdeh = True
                Exit Sub
            End If
            .AutoRedraw = False
            ' Row 0 of Grid1 is skipped, so each later row k becomes one new child row.
            For k = 1 To Grid1.Rows - 1
                thisnode.Nodes.Add()
                ' After Add, ChildrenCount includes the new child, so the target row is mrow +
                ' ChildrenCount. With mrow 5 and three children that gives row 8. If GridM has 8
                ' rows (0 to 7), 8 equals Rows, so the row is appended; otherwise a row is
                ' inserted at 8.
                If mrow + thisnode.ChildrenCount = .Rows Then
                    '最后一行
                    .AddItem("", True)
                    If Grid2.Cell(1, 2).Text <> "" Then
                        ' The mapping text "F3" becomes "3" after the Replace, so the value comes
                        ' from Grid1 column 3, which holds the sheet's column F3. The same pattern
                        ' applies to every mapping row below.
                        .Cell(.Rows - 1, 3).Text = Grid1.Cell(k, Grid2.Cell(1, 2).Text.Replace("F", "")).Text
                    End If
                    If Grid2.Cell(2, 2).Text <> "" Then
                        .Cell(.Rows - 1, 5).Text = Grid1.Cell(k, Grid2.Cell(2, 2).Text.Replace("F", "")).Text
                    End If

                    If Grid2.Cell(3, 2).Text <> "" Then
                        .Cell(.Rows - 1, 6).Text = Grid1.Cell(k, Grid2.Cell(3, 2).Text.Replace("F", "")).Text
                    End If

                    If Grid2.Cell(4, 2).Text <> "" Then
                        .Cell(.Rows - 1, 7).Text = Grid1.Cell(k, Grid2.Cell(4, 2).Text.Replace("F", "")).Text
                    End If
                    If Grid2.Cell(5, 2).Text <> "" Then
                        .Cell(.Rows - 1, 10).Text = Grid1.Cell(k, Grid2.Cell(5, 2).Text.Replace("F", "")).Text
                    End If
                    If Grid2.Cell(6, 2).Text <> "" Then
                        .Cell(.Rows - 1, 12).Text = Grid1.Cell(k, Grid2.Cell(6, 2).Text.Replace("F", "")).Text
                    End If
                    If Grid2.Cell(7, 2).Text <> "" Then
                        .Cell(.Rows - 1, 15).Text = Grid1.Cell(k, Grid2.Cell(7, 2).Text.Replace("F", "")).Text
                    End If
                    If Grid2.Cell(8, 2).Text <> "" Then
                        .Cell(.Rows - 1, 16).Text = Grid1.Cell(k, Grid2.Cell(8, 2).Text.Replace("F", "")).Text
                    End If
                    If Grid2.Cell(9, 2).Text <> "" Then
                        .Cell(.Rows - 1, 19).Text = Grid1.Cell(k, Grid2.Cell(9, 2).Text.Replace("F", "")).Text
                    End If
                    If Grid2.Cell(10, 2).Text <> "" Then
                        .Cell(.Rows - 1, 20).Text = Grid1.Cell(k, Grid2.Cell(10, 2).Text.Replace("F", "")).Text
                    End If
                    If Grid2.Cell(11, 2).Text <> "" Then
                        ' Any "*" in this column's value is replaced by "1" before it is stored.
                        .Cell(.Rows - 1, 42).Text = Grid1.Cell(k, Grid2.Cell(11, 2).Text.Replace("F", "")).Text.Replace("*", "1")
                    End If
                    If Grid2.Cell(12, 2).Text <> "" And Grid1.Cell(k, Grid2.Cell(12, 2).Text.Replace("F", "")).Text <> "" Then
                        ' A fixed prefix and a comma are added in front, but only when the source
                        ' cell is not empty.
                        .Cell(.Rows - 1, 34).Text = "浙江水利建筑," & Grid1.Cell(k, Grid2.Cell(12, 2).Text.Replace("F", "")).Text
                    End If
                    If Grid2.Cell(13, 2).Text Then
                        ' Column 17 gets nothing in its visible text. Its Tag joins mapping rows
                        ' 13 and 14, so "A" and "B" become "A,B".
                        .Cell(.Rows - 1, 17).Tag = Grid1.Cell(k, Grid2.Cell(13, 2).Text.Replace("F", "")).Text & ","
                    End If
                    If Grid2.Cell(14, 2).Text Then
                        .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & Grid1.Cell(k, Grid2.Cell(14, 2).Text.Replace("F", "")).Text
                    End If
                    If Grid2.Cell(15, 2).Text <> "" Then
                        .Cell(.Rows - 1, 43).Text = Grid1.Cell(k, Grid2.Cell(15, 2).Text.Replace("F", "")).Text
                    End If
                    If Grid2.Cell(16, 2).Text <> "" Then
                        .Cell(.Rows - 1, 44).Text = Grid1.Cell(k, Grid2.Cell(16, 2).Text.Replace("F", "")).Text
                    End If
                    If Grid2.Cell(17, 2).Text <> "" Then
                        .Cell(.Rows - 1, 45).Text = Grid1.Cell(k, Grid2.Cell(17, 2).Text.Replace("F", "")).Text
                    End If
                    If Grid2.Cell(18, 2).Text <> "" Then
                        .Cell(.Rows - 1, 46).Text = Grid1.Cell(k, Grid2.Cell(18, 2).Text.Replace("F", "")).Text
                    End If
                    ' A newly appended row is hidden when the parent node is collapsed.
                    If Not thisnode.Expanded Then
                        .Row(.Rows - 1).Visible = False
                    End If
                Else
                    ' Opens a single row directly below the node's existing children, and the
                    ' mapped values are written into that row.
                    .InsertRow(mrow + thisnode.ChildrenCount, 1)
                    '在行的位置插入内容  
                    If Grid2.Cell(1, 2).Text <> "" Then
                        .Cell(mrow + thisnode.ChildrenCount, 3).Text = Grid1.Cell(k, Grid2.Cell(1, 2).Text.Replace("F", "")).Text
                    End If
                    If Grid2.Cell(2, 2).Text <> "" Then
                        .Cell(mrow + thisnode.ChildrenCount, 5).Text = Grid1.Cell(k, Grid2.Cell(2, 2).Text.Replace("F", "")).Text
                    End If

                    If Grid2.Cell(3, 2).Text <> "" Then
                        .Cell(mrow + thisnode.ChildrenCount, 6).Text = Grid1.Cell(k, Grid2.Cell(3, 2).Text.Replace("F", "")).Text
                    End If

                    If Grid2.Cell(4, 2).Text <> "" Then
                        .Cell(mrow + thisnode.ChildrenCount, 7).Text = Grid1.Cell(k, Grid2.Cell(4, 2).Text.Replace("F", "")).Text
                    End If

                    If Grid2.Cell(5, 2).Text <> "" Then
                        .Cell(mrow + thisnode.ChildrenCount, 10).Text = Grid1.Cell(k, Grid2.Cell(5, 2).Text.Replace("F", "")).Text
                    End If
                    If Grid2.Cell(6, 2).Text <> "" Then
                        .Cell(mrow + thisnode.ChildrenCount, 12).Text = Grid1.Cell(k, Grid2.Cell(6, 2).Text.Replace("F", "")).Text
                    End If
                    If Grid2.Cell(7, 2).Text <> "" Then
                        .Cell(mrow + thisnode.ChildrenCount, 15).Text = Grid1.Cell(k, Grid2.Cell(7, 2).Text.Replace("F", "")).Text
                    End If
                    If Grid2.Cell(8, 2).Text <> "" Then
                        .Cell(mrow + thisnode.ChildrenCount, 16).Text = Grid1.Cell(k, Grid2.Cell(8, 2).Text.Replace("F", "")).Text
                    End If
                    If Grid2.Cell(9, 2).Text <> "" Then
                        .Cell(mrow + thisnode.ChildrenCount, 19).Text = Grid1.Cell(k, Grid2.Cell(9, 2).Text.Replace("F", "")).Text
                    End If
                    If Grid2.Cell(10, 2).Text <> "" Then
                        .Cell(mrow + thisnode.ChildrenCount, 20).Text = Grid1.Cell(k, Grid2.Cell(10, 2).Text.Replace("F", "")).Text
                    End If
                    If Grid2.Cell(11, 2).Text <> "" Then
                        .Cell(mrow + thisnode.ChildrenCount, 42).Text = Grid1.Cell(k, Grid2.Cell(11, 2).Text.Replace("F", "")).Text.Replace("*", "1")
                    End If
                    If Grid2.Cell(12, 2).Text <> "" And Grid1.Cell(k, Grid2.Cell(12, 2).Text.Replace("F", "")).Text <> "" Then
                        .Cell(mrow + thisnode.ChildrenCount, 34).Text = "浙江水利建筑," & Grid1.Cell(k, Grid2.Cell(12, 2).Text.Replace("F", "")).Text
                    End If
                    If Grid2.Cell(13, 2).Text <> "" Then
                        .Cell(mrow + thisnode.ChildrenCount, 17).Tag = Grid1.Cell(k, Grid2.Cell(13, 2).Text.Replace("F", "")).Text & ","
                    End If
                    If Grid2.Cell(14, 2).Text <> "" Then
                        .Cell(mrow + thisnode.ChildrenCount, 17).Tag = .Cell(mrow + thisnode.ChildrenCount, 17).Tag & Grid1.Cell(k, Grid2.Cell(14, 2).Text.Replace("F", "")).Text
                    End If
                    If Grid2.Cell(15, 2).Text <> "" Then
                        .Cell(mrow + thisnode.ChildrenCount, 43).Text = Grid1.Cell(k, Grid2.Cell(15, 2).Text.Replace("F", "")).Text
                    End If
                    If Grid2.Cell(16, 2).Text <> "" Then
                        .Cell(mrow + thisnode.ChildrenCount, 44).Text = Grid1.Cell(k, Grid2.Cell(16, 2).Text.Replace("F", "")).Text
                    End If
                    If Grid2.Cell(17, 2).Text <> "" Then
                        .Cell(mrow + thisnode.ChildrenCount, 45).Text = Grid1.Cell(k, Grid2.Cell(17, 2).Text.Replace("F", "")).Text
                    End If
                    If Grid2.Cell(18, 2).Text <> "" Then
                        .Cell(mrow + thisnode.ChildrenCount, 46).Text = Grid1.Cell(k, Grid2.Cell(18, 2).Text.Replace("F", "")).Text
                    End If
                End If
            Next
            YNCX = True
            cxjsing = False
            YNsrdeh = True
            ' These two calls run only after the recalculation flags are switched back on.
            Jllevel()
            CLstsx.Sxym()
            ' Warns the user that quantities rounded in Excel can produce figures that do not
            ' match.
            MsgBox("请检查EXCEL中的工程量是否是采取了减少小数位，这样会导致数据不一致！")
            ' Redrawing is turned back on only after all rows are written, so the grid repaints
            ' once rather than once per row.
            .AutoRedraw = True
            .Refresh()
        End With
        ' The form closes itself once the import has finished; FormClosed disposes it. Closing it
        ' first lets the modal loop end as usual, so the main window is enabled again.
        Me.Close()
    End Sub
    Private Sub ToolStripComboBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripComboBox1.TextChanged
        On Error Resume Next
        ' The sheet name gets its "$" back, so "Sheet2" is read as "Sheet2$". On Error Resume Next
        ' lets any failure further down pass silently.
        Dim ad As DataSet = GetData(TextBox1.Text.Trim(), ToolStripComboBox1.Text & "$")
        If ad Is Nothing Then
            ' When the read fails, Grid1 is cut back to one row, which leaves nothing to import.
            Grid1.Rows = 1
            Exit Sub
        End If
        Grid0.AutoRedraw = False
        ' Binding the table lets Grid0 lay out the rows and columns; Grid1 is then filled from
        ' Grid0.
        Grid0.DataSource = ad.Tables(0)
        Grid0.AutoRedraw = True
        Grid1.AutoRedraw = False
        ' Grid1 takes every row of Grid0, leaving out column 0. With 11 rows in Grid0, Grid1 gets
        ' rows 0 to 10, so the sheet's last row is imported too.
        Grid1.Rows = Grid0.Rows
        Grid1.Cols = Grid0.Cols
        For i = 0 To Grid1.Rows - 1
            ' j starts at 1, so column 0 of Grid0 is never copied.
            For j = 1 To Grid1.Cols - 1
                Grid1.Cell(i, j).Text = Grid0.Cell(i, j).Text
            Next
        Next
        Grid1.AutoRedraw = True
        Grid1.Refresh()

        With Grid2
            .ComboBox(2).Items.Clear()
            ' Rebuilds the mapping choices from the new column count. For example, a Grid0 with 6
            ' columns offers F1 to F5.
            For i = 1 To Grid0.Cols - 1
                .ComboBox(2).Items.Add("F" & i)
            Next
        End With
    End Sub

    ''' <summary>
    ''' A cancelled dialog leaves the current grids and file as they were.
    ''' </summary>
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        On Error Resume Next
        Dim ad As DataSet
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' TextBox1 is set before the read because GetDataFromExcel picks its provider from
            ' TextBox1.
            TextBox1.Text = OpenFileDialog1.FileName
            ad = GetDataFromExcel(OpenFileDialog1.FileName.Trim())
            If ad Is Nothing Then
                Grid1.Rows = 1
                Exit Sub
            End If
            Grid0.AutoRedraw = False
            ' Only Tables(0) is shown, which is the first sheet that loaded. Other sheets are
            ' shown when they are chosen in the combo.
            Grid0.DataSource = ad.Tables(0)
            Grid0.AutoRedraw = True
            Grid1.AutoRedraw = False
            Grid1.Rows = Grid0.Rows
            Grid1.Cols = Grid0.Cols
            For i = 0 To Grid1.Rows - 1
                For j = 1 To Grid1.Cols - 1
                    Grid1.Cell(i, j).Text = Grid0.Cell(i, j).Text
                Next
            Next
            Grid1.AutoRedraw = True
            Grid1.Refresh()
            With Grid2
                .ComboBox(2).Items.Clear()
                For i = 1 To Grid0.Cols - 1
                    .ComboBox(2).Items.Add("F" & i)
                Next
            End With
        End If
    End Sub

    Private Sub ToolStripButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
        ' Same effect as the context-menu delete: selected rows are dropped from the import.
        Grid1.Selection.DeleteByRow()
        Grid1.Refresh()
    End Sub
    '左移
    Private Sub ToolStripButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Swaps the active column with the column to its left for rows 1 and down, using the left
        ' cell's Tag as the temporary slot. With column 3 active, columns 2 and 3 trade places.
        ' The left cells keep their old text in Tag afterwards.
        Dim mcd As Short
        With Grid1
            mcd = .ActiveCell.Col
            ' Column 1 is the leftmost data column, so there is nothing to swap with.
            If mcd = 1 Then Exit Sub
            .AutoRedraw = False
            For i = 1 To .Rows - 1
                .Cell(i, mcd - 1).Tag = .Cell(i, mcd - 1).Text
                .Cell(i, mcd - 1).Text = .Cell(i, mcd).Text
                .Cell(i, mcd).Text = .Cell(i, mcd - 1).Tag
            Next
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub


    Private Sub ToolStripLabel2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripLabel2.Click
        On Error Resume Next
        Dim jw As String = "http://www.slhelp.example/help/CAIDAN/GC/DRQD.htm"
        Dim retval As Object
        ' Same two-drive fallback as the link label above: a failed launch leaves retval Nothing,
        ' which equals 0, so the second path is tried.
        retval = Shell("C:\Program Files\Internet Explorer\Iexplore.exe " & jw, AppWinStyle.NormalFocus)
        If retval = 0 Then
            retval = Shell("D:\Program Files\Internet Explorer\Iexplore.exe " & jw, AppWinStyle.NormalFocus)
        End If
    End Sub
End Class
