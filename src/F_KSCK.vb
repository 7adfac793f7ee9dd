' This form lets the user choose a project file in four ways: from the recent-files grid, through
' a file browser, by copying a template into a new file, or by opening an example. Each subfolder
' of SYSTEM under the startup folder becomes a node in both tree views. Selecting a node fills
' Grid1 with files from its 新建工程 folder and Grid3 with files from its 示例工程 folder. Every open path
' puts the chosen file in the shared Stpath and then calls dk.h(). The recent-file routes go on
' only when GCBBH is non-zero, then record the file through InRecentFiles, WriteRecentFiles or
' UpdateRecentFiles before closing.
Imports System.Xml
Public Class F_KSCK
    Dim xmldoc As New Xml.XmlDocument With {.XmlResolver = Nothing} '文档操作
    Public Sub New()
        '===========================================================================
        '初始化
        Dim dirname() As String
        InitializeComponent()
        dirname = System.IO.Directory.GetDirectories(Application.StartupPath & "\SYSTEM\")
        For i = 0 To dirname.Length - 1
            Dim pname() As String
            ' The path is split on both separator characters, so the last element is the bare
            ' folder name, whichever separator the path uses.
            pname = dirname(i).Split("\"c, "/"c)
            TreeView1.Nodes.Add(pname(pname.Length - 1))
            TreeView2.Nodes.Add(pname(pname.Length - 1))
        Next
        With Grid1
            ' The fixed row and column style changes only when RunOnVista is set; the colours
            ' apply in every case.
            If RunOnVista = True Then .FixedRowColStyle = 2
            .BackColor1 = Color.FromArgb(231, 235, 247)
            .BackColor2 = Color.FromArgb(239, 243, 255)
            .GridColor = Color.FromArgb(148, 190, 231)
            .SelectionBorderColor = Color.FromArgb(28, 68, 230)
            .BackColorFixedSel = Color.FromArgb(173, 230, 239)
            .DisplayRowNumber = True
            .DefaultRowHeight = 26
            .Cell(0, 1).Text = "新建工程模板"
            ' Only the header row is kept here; TreeView1_AfterSelect adds one row for each
            ' template file.
            .Rows = 1
            .Cols = 2
        End With
        With Grid3
            If RunOnVista = True Then .FixedRowColStyle = 2
            .BackColor1 = Color.FromArgb(231, 235, 247)
            .BackColor2 = Color.FromArgb(239, 243, 255)
            .GridColor = Color.FromArgb(148, 190, 231)
            .SelectionBorderColor = Color.FromArgb(28, 68, 230)
            .BackColorFixedSel = Color.FromArgb(173, 230, 239)
            .DisplayRowNumber = True
            .DefaultRowHeight = 26
            .Cell(0, 1).Text = "示例工程文件"
            .Rows = 1
            .Cols = 2
        End With
        ' Setting SelectedNode raises AfterSelect, so both grids are filled for the first folder
        ' before the form is shown.
        TreeView1.SelectedNode = TreeView1.Nodes(0)
        TreeView2.SelectedNode = TreeView2.Nodes(0)
    End Sub
    '===========================================================================
    Public XJLJ As String
    '===========================================================================
    Private Sub Grid2_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Grid2.Click
        ' Any error, such as a missing file or a missing 文件保存说明/日志 node, skips that statement and
        ' execution continues.
        On Error Resume Next
        With Grid2
            ToolTip1.SetToolTip(Grid2, .ActiveCell.Text)
            ' The clicked cell's text is used as the file path, and the saved-log text from that
            ' XML is shown in Label1.
            xmldoc.Load(.ActiveCell.Text)
            Label1.Text = "最后一次保存时间：" & xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("日志").InnerText

        End With
    End Sub
    Private Sub Grid2_DoubleClick(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Grid2.DoubleClick
        On Error Resume Next
        With Grid2
            ' Row 0 is the header, so double-clicking it does nothing.
            If .ActiveCell.Row > 0 Then '双击左键
                Dim dijis As Double
                Stpath = ""
                Stpath = Grid2.Cell(Grid2.ActiveCell.Row, 1).Text
                If Len(Stpath) > 0 Then dk.h()
                ' When GCBBH is 0 after dk.h(), the form stays open and the recent list is left
                ' untouched.
                If GCBBH = 0 Then Exit Sub
                dijis = InRecentFiles(Stpath)
                ' A result above 5 adds the path as a new recent entry; otherwise the result is
                ' passed on as its position. For example, a result of 2 calls
                ' UpdateRecentFiles(2).
                If dijis > 5 Then
                    WriteRecentFiles(Stpath)
                Else
                    UpdateRecentFiles(dijis)
                End If
                Me.Hide()
                Me.Close()
            End If
        End With
    End Sub
    Private Sub Grid2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid2.Load
        On Error Resume Next
        With Grid2
            ' Redrawing is suspended while the rows are filled and resumed before the Refresh
            ' call.
            .AutoRedraw = False
            If RunOnVista = True Then .FixedRowColStyle = 2
            .BackColor1 = Color.FromArgb(231, 235, 247)
            .BackColor2 = Color.FromArgb(239, 243, 255)
            .GridColor = Color.FromArgb(148, 190, 231)
            .SelectionBorderColor = Color.FromArgb(28, 68, 230)
            .BackColorFixedSel = Color.FromArgb(173, 230, 239)
            .DisplayRowNumber = True
            .DefaultRowHeight = 28
            .Cols = 2
            ' Six rows hold the header plus the five entries LSJL(0) to LSJL(4), which go into
            ' rows 1 to 5.
            .Rows = 6
            .Cell(0, 1).Text = "打开过的文件"
            ReadRecentFiles()
            For i = 0 To 4
                .Cell(i + 1, 1).Text = LSJL(i)
            Next
            .AutoRedraw = True
            .Refresh()
        End With
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        On Error Resume Next
        Stpath = ""
        Stpath = Grid2.Cell(Grid2.ActiveCell.Row, 1).Text
        If Len(Stpath) > 0 Then dk.h()
        If GCBBH = 0 Then Exit Sub
        Dim dijis As Double
        dijis = InRecentFiles(Stpath)
        ' Even when InRecentFiles reports a value above 5, the list is read again. If the path
        ' equals any of the five stored entries, UpdateRecentFiles is called with that same value
        ' instead of adding a duplicate.
        If dijis > 5 Then
            ReadRecentFiles()
            Dim shizhong As Boolean
            For i = 0 To 4
                If Stpath = LSJL(i) Then shizhong = True
            Next
            If shizhong = True Then
                UpdateRecentFiles(dijis)
            Else
                WriteRecentFiles(Stpath)
            End If
        Else
            UpdateRecentFiles(dijis)
        End If
        Me.Hide()
        Me.Close()

    End Sub
    '==============================================================
    '浏览按钮事件 根据返回的文件名打开数据
    '==============================================================
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        On Error Resume Next
        Dim myDia As New OpenFileDialog
        With myDia
            .Title = "选择打开的工程"
            ' The browser starts in the 工程文件 folder under the startup folder.
            .InitialDirectory = Application.StartupPath & "\工程文件\" '文件路径
            .Filter = "garvidor(*.qzp)|*.qzp|all files(*.*)|*.*"
            .FilterIndex = 1
            .ShowReadOnly = True
            .DefaultExt = "qzp" '默认的扩展名
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                Stpath = .FileName
                If Len(Stpath) > 0 Then
                    dk.h()

                    ' The dialog is disposed before the early exit, because the Dispose call
                    ' further down would be skipped.
                    If GCBBH = 0 Then
                        .Dispose()
                        Exit Sub
                    End If
                    Dim dijis As Double
                    dijis = InRecentFiles(.FileName)
                    If dijis > 5 Then
                        WriteRecentFiles(.FileName)
                    Else
                        UpdateRecentFiles(dijis)
                    End If
                    Me.Close()
                End If

            End If
            .Dispose()
        End With

    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Try
            ' This local document hides the form's xmldoc field, so loading a template does not
            ' change the document that Grid2_Click uses.
            Dim xmldoc As New XmlDocument With {.XmlResolver = Nothing}
            Dim myDia As New SaveFileDialog  '建立文件保存对话框
            Dim dijis As Double
            With myDia
                .Title = "请选择保存路径"
                .InitialDirectory = Application.StartupPath & "\" '提示保存路径
                .Filter = "浙江水利(*.qzp)|*.qzp|all files(*.*)|*.*"
                .FilterIndex = 1
                .OverwritePrompt = True '覆盖提示
                .DefaultExt = "qzp" '默认的扩展名
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    Stpath = .FileName
                    ' The template path is built from the startup folder, SYSTEM, the selected
                    ' folder name, 新建工程 and the selected Grid1 cell. For example, folder A with
                    ' cell x.qzp gives StartupPath\SYSTEM\A\新建工程\x.qzp. Loading it and then saving
                    ' it to Stpath copies the template to the chosen location.
                    xmldoc.Load(Application.StartupPath & "\SYSTEM\" & TreeView1.SelectedNode.Text & "\新建工程\" & Grid1.Cell(Grid1.ActiveCell.Row, 1).Text)
                    xmldoc.Save(Stpath)
                    dk.h()
                    If GCBBH = 0 Then Exit Sub
                    dijis = InRecentFiles(Stpath)
                    If dijis > 5 Then
                        WriteRecentFiles(Stpath)
                    Else
                        UpdateRecentFiles(dijis)
                    End If
                    ' The main form's title shows the new file's path.
                    FrmMAIN.Text = "garvidor-" & Stpath

                End If
                ' The form closes even when the save dialog is cancelled.
                Me.Close()
                Me.Dispose()
            End With
        Catch ex As Exception
            ' Any failure, such as an unreadable template, is reported in a message box and the
            ' form stays open.
            MsgBox(ex.Message)
            Err.Clear()
        End Try

    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' An example opens directly from the 示例工程 folder; this route checks no GCBBH value and
        ' does not touch the recent list.
        Stpath = Application.StartupPath & "\SYSTEM\" & TreeView2.SelectedNode.Text & "\示例工程\" & Grid3.Cell(Grid3.ActiveCell.Row, 1).Text
        dk.h()
        Me.Close()
    End Sub
    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        ' The grid is cut back to its header row before it is refilled for the newly selected
        ' folder.
        Grid1.Rows = 1
        ' Dir on a folder path returns the first file in that folder, or an empty string when
        ' there is none, so empty folders are skipped.
        If Dir(Application.StartupPath & "\SYSTEM\" & e.Node.Text & "\新建工程\") <> "" Then
            Dim FL() As String
            For Each foundFile As String In My.Computer.FileSystem.GetFiles(Application.StartupPath & "\SYSTEM\" & e.Node.Text & "\新建工程\")
                FL = foundFile.Split("\"c, "/"c)
                ' Only names whose last character is a lowercase "p" are listed, which takes in
                ' the .qzp extension.
                If Microsoft.VisualBasic.Right(FL(FL.Length - 1), 1) = "p" Then
                    Grid1.AddItem(FL(FL.Length - 1), True)
                End If
            Next
        End If
    End Sub
    Private Sub TreeView2_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView2.AfterSelect
        ' The same refill is done for the examples grid, using the 示例工程 folder and the same "p"
        ' filter.
        Grid3.Rows = 1
        If Dir(Application.StartupPath & "\SYSTEM\" & e.Node.Text & "\示例工程\") <> "" Then
            Dim FL() As String
            For Each foundFile As String In My.Computer.FileSystem.GetFiles(Application.StartupPath & "\SYSTEM\" & e.Node.Text & "\示例工程\")
                FL = foundFile.Split("\"c, "/"c)
                If Microsoft.VisualBasic.Right(FL(FL.Length - 1), 1) = "p" Then
                    Grid3.AddItem(FL(FL.Length - 1), True)
                End If
            Next
        End If
    End Sub
End Class
