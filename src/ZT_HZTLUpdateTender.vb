' Rebuilds the open project's bill grid FXMQD.GridM from a tender database and then merges the
' earlier pricing back into it. Button_Click runs the whole sequence. It saves the project file to
' a new output path, snapshots GridM, and copies the tender mdb to ZT_TempPath before connecting.
' It then re-imports the management, budget, measures and other nodes, the basic material list and
' the project information. Most queries share the module-level RST and CNN, so each helper closes
' RST if it is open before reopening it. Import steps clear mysuccess on failure, and a False
' value at the end writes the snapshot back into GridM.
Imports System.Data.OleDb
Imports System.Xml
Imports FlexCell
Imports System.Data
Imports System

Public Class ZT_HZTLUpdateTender
    ''' <summary>
    ''' Button_Click sets this to True first. Savefile and the import steps may set it to False, and
    ''' its final value decides between keeping the rebuilt grid and restoring the snapshot.
    ''' </summary>
    Dim mysuccess As Boolean
    ''' <summary>
    ''' Stpath1 must take the old path before Stpath is reassigned. The current project file is
    ''' copied to AOutPath, and Stpath is switched to the copy before baocun runs. A failed load or
    ''' save restores Stpath and clears mysuccess before the progress bar advances.
    ''' </summary>
    Public Sub Savefile(ByVal AOutPath As String)
        ' Any exception from Load, Save or baocun jumps to SaveFailed, including one raised by
        ' baocun after Stpath already points at the copy.
        On Error GoTo SaveFailed
        Dim xmlDoc As New XmlDocument
        Stpath1 = Stpath
        UpdateTenderfrm.Label2.Text = "新建投标项目..."
        Stpath = AOutPath
        ' The output file is written by XmlDocument.Save from the parsed old project. Save creates
        ' or overwrites the file at AOutPath.
        xmlDoc.Load(Stpath1)
        xmlDoc.Save(Stpath)
        ' baocun runs only after Stpath has been switched, so whatever it writes goes to the new
        ' path and not to the old project.
        CLBCGC.baocun()
        UpdateTenderfrm.ProgressBar1.Value = 10
        Exit Sub
' The caller has to test mysuccess after the call, because the error is reported only in a message
' box.
SaveFailed:
        Stpath = Stpath1
        mysuccess = False
        MsgBox(Err.Description)
    End Sub
    ''' <summary>
    ''' Every import appends to GridM in call order, so the budget node types 1, 2 and 11 come
    ''' before measures and other nodes. The early exits for a failed backup, a project-id mismatch
    ''' or a failed ImportTenderFile all leave GridM untouched. Failures after GridM is cleared set
    ''' mysuccess to False instead of exiting, so the restore branch at the end can run.
    ''' </summary>
    Public Sub Button_Click()
        Dim i As Integer
        Dim j As Integer
        Dim Tempgrid As New FlexCell.Grid
        UpdateTenderfrm.ProgressBar1.Value = 0
        UpdateTenderfrm.Label2.Text = ""
        ' The flag is reset before validation, so a previous failed run does not affect this one.
        mysuccess = True
        initPath()
        ' TextBox1 must name an existing file. TextBox2 is only checked for being non-empty, and
        ' Savefile reports any bad path.
        If Not My.Computer.FileSystem.FileExists(UpdateTenderfrm.TextBox1.Text) Then
            MsgBox("选择招标文件！")
            UpdateTenderfrm.TextBox1.Focus()
            Exit Sub
        ElseIf UpdateTenderfrm.TextBox2.Text = "" Then
            MsgBox("选择工程文件保存路径！")
            UpdateTenderfrm.TextBox2.Focus()
            Exit Sub
        End If
        Dim APath As String = UpdateTenderfrm.TextBox1.Text '标底的mdb文件
        Dim AOutPath As String = UpdateTenderfrm.TextBox2.Text 'hzt成型文件
        Dim stsql As String
        UpdateTenderfrm.Label2.Text = "正在备份以前数据..."
        ' The backup runs before the tender file is touched. If it fails, the sub exits with GridM
        ' and the database connection unchanged.
        Savefile(AOutPath)
        If mysuccess = False Then Exit Sub
        UpdateTenderfrm.ProgressBar1.Value = 20
        ' Tempgrid starts with only its header row and gains one row per GridM data row. Row i of
        ' the snapshot therefore mirrors row i of GridM. With 50 columns it holds GridM columns up
        ' to 49, which includes columns 38 and 40 read later.
        Tempgrid.Rows = 1
        Tempgrid.Cols = 50
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                Tempgrid.AddItem("", True)
                ' Both Text and Tag are copied. The tags carry the node guid (column 1), the row
                ' ordinal (column 2), the level (column 5) and the summary flag (column 20) that
                ' UpdateZjInfo relies on.
                For j = 1 To .Cols - 1
                    Tempgrid.Cell(i, j).Text = .Cell(i, j).Text
                    Tempgrid.Cell(i, j).Tag = .Cell(i, j).Tag
                Next
            Next
        End With
        ' The chosen tender file is copied over ZT_TempPath before connectdatebase runs, and all
        ' later queries go through CNN.
        FileCopy(APath, ZT_TempPath)
        connectdatebase()

        ' ZT_PGuid still holds the current project's id at this point, because ImportTenderFile
        ' replaces it only afterwards. A mismatch aborts after Stpath was already switched to
        ' AOutPath by Savefile.
        Dim tenderguid As String = GetTenderGuid()
        If ZT_PGuid <> tenderguid Then
            MsgBox("标底文件并非出自同一标底，请重新导入组价！")
            Closeconnectdatebase()
            Exit Sub
        End If
        '导入项目划分
        UpdateTenderfrm.Label2.Text = "正在导入项目划分表 ..."
        UpdateTenderfrm.ProgressBar1.Value = 20
        ' ImportTenderFile fails when the project row is missing or the area differs from
        ' ZT_AreaID. Nothing in GridM has changed yet, so closing the connection is the only
        ' cleanup needed.
        If ImportTenderFile() = False Then
            Closeconnectdatebase()
            Exit Sub
        End If
        ' cxjsing and YNsrdeh stay in these states during the whole rebuild and are flipped back
        ' after UpdateZjInfo. YNCX is set to True again only in the success branch.
        YNCX = False
        cxjsing = True
        YNsrdeh = False
        ' Setting Rows to 2 drops every data row except row 1, which ImportManageNode tags as the
        ' root. Redraw stays off until one of the final branches turns it back on.
        FXMQD.GridM.AutoRedraw = False
        FXMQD.GridM.Rows = 2
        ' A cancelled or empty unit-project choice does not stop the import. It only makes the
        ' final branch restore the snapshot.
        If ImportManageNode() = False Then mysuccess = False
        '导入建设工程工程量清单
        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."
        ' A missing management node shows a message and marks failure, but the remaining node
        ' types are still imported.
        Dim ANodeGuid As String = GetGuidByAtype(1)

        If ANodeGuid <> "" Then
            ImportBudgetNode(ANodeGuid, 1)
        Else
            MsgBox("建设工程管理节点不存在！")
            mysuccess = False
        End If
        '导入机电设备及安装工程工程量清单
        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-机电设备及安装工程..."
        UpdateTenderfrm.ProgressBar1.Value = 30
        ANodeGuid = GetGuidByAtype(2)
        If ANodeGuid <> "" Then
            ImportBudgetNode(ANodeGuid, 2)
        Else
            MsgBox("机电设备及安装工程管理节点不存在！")
            mysuccess = False
        End If
        '导入金属结构设备及安装工程工程量清单
        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-金属结构设备及安装工程..."
        UpdateTenderfrm.ProgressBar1.Value = 40
        ANodeGuid = GetGuidByAtype(11)
        If ANodeGuid <> "" Then
            ImportBudgetNode(ANodeGuid, 11)
        Else
            MsgBox("金属结构设备及安装工程管理节点不存在！")
            mysuccess = False
        End If
        '导入施工临时工程清单
        UpdateTenderfrm.Label2.Text = "正在导入施工临时工程清单表..."
        UpdateTenderfrm.ProgressBar1.Value = 50
        ' Return values of the measures, other and basic-list imports are ignored, so only an
        ' exception inside them would stop the sequence.
        ImportMeasuresNode()

        '导入其他清单
        UpdateTenderfrm.Label2.Text = "正在导入其他项目清单表..."
        UpdateTenderfrm.ProgressBar1.Value = 60
        ImportOtherNode()
        '导入招标基本清单
        UpdateTenderfrm.Label2.Text = "正在导入招标材料要求表..."
        UpdateTenderfrm.ProgressBar1.Value = 70
        ImportBasicList()

        xmxx()
        Getzbbzsm()
        '更新组价信息
        UpdateTenderfrm.ProgressBar1.Value = 80
        freshAmount()


        ' UpdateZjInfo runs even when mysuccess is already False. In that case its merged rows are
        ' overwritten by the restore below.
        UpdateZjInfo(Tempgrid)
        cxjsing = False
        YNsrdeh = True
        XMQDJLS()
        Jllevel()
        UpdateTenderfrm.ProgressBar1.Value = 90
        FXMQD.GridM.Refresh()
        UpdateTenderfrm.ProgressBar1.Value = 100
        ' Only on success are myAL and myhf cleared and the form closed and disposed. On failure
        ' the form stays open for another attempt.
        If mysuccess = True Then
            myAL.Clear()
            myhf.Clear()
            LockFXMQD_GridM()
            FXMQD.GridM.AutoRedraw = True
            FXMQD.GridM.Refresh()
            YNCX = True
            UpdateTenderfrm.Label2.Text = "更新成功！"
            MsgBox("更新成功！")
            UpdateTenderfrm.Close()
            UpdateTenderfrm.Dispose()

        Else
            ' Rows is reset to the snapshot size and every cell's text and tag is copied back, so
            ' row indexes and column-2 ordinals match the pre-update grid again.
            With FXMQD.GridM
                .Rows = Tempgrid.Rows
                For i = 1 To .Rows - 1
                    For j = 1 To .Cols - 1
                        .Cell(i, j).Text = Tempgrid.Cell(i, j).Text
                        .Cell(i, j).Tag = Tempgrid.Cell(i, j).Tag
                    Next
                Next
                XMQDJLS()
                LockFXMQD_GridM()
                .AutoRedraw = True
                .Refresh()
            End With
            UpdateTenderfrm.Label2.Text = "更新失败！"
            MsgBox("更新失败！")
        End If
        ' This close covers both final branches. The earlier aborts close the connection
        ' themselves, and the exit after a failed Savefile happens before connectdatebase.
        Closeconnectdatebase()

    End Sub

    ''' <summary>
    ''' Reads proj_ProjectID from the first td_Project row and leaves RST open. An empty table shows
    ''' a message and returns an empty string.
    ''' </summary>
    Public Function GetTenderGuid() As String
        Dim sSql As String
        sSql = "select * from td_Project  "
        If RST.State = 1 Then
            RST.Close()
        End If
        ' A static cursor makes RecordCount an actual count, which the test below depends on.
        RST.Open(sSql, CNN, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            Return RST.Fields("proj_ProjectID").Value.ToString
        Else
            MsgBox("招标文件项目信息不存在！")
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Tests whether every row number in ARowID matches the column-2 tag of some GridM data row. A
    ''' blank ARowID counts as present, and an Atype other than 0 or 1 also yields True. For
    ''' example, with Atype 1 and "3,7", it returns True only if rows tagged 3 and 7 both exist.
    ''' </summary>
    Public Function SearchRowIDExist(ByVal ARowID As String, ByVal Atype As Integer) As Boolean
        Dim i As Integer, j As Integer
        Dim tmpBool As Boolean
        Dim tmpID() As String
        Dim tmpIdx As Integer
        Dim RowNo As Integer  '横向 列
        Dim ColNo As Integer  '纵向 行

        If Trim(ARowID) = "" Then
            Return True
        End If
        ' Mode 0 treats ARowID as one number through Val, so "12" and "12abc" both look for tag
        ' 12.
        If Atype = 0 Then
            tmpIdx = Val(ARowID)
        ElseIf Atype = 1 Then
            tmpID = Split(ARowID.Split(",").GetValue(0), "-")
        End If

        tmpID = Split(ARowID, ",")
        With FXMQD.GridM
            If Atype = 0 Then
                tmpBool = False
                For i = 1 To .Rows - 1
                    If Val(.Cell(i, 2).Tag) = tmpIdx Then
                        tmpBool = True
                    End If
                Next
                If Not tmpBool Then
                    Return False
                End If
            ElseIf Atype = 1 Then
                ' In mode 1 each comma-separated element is checked on its own, and the first
                ' element with no matching row returns False.
                For j = 0 To tmpID.Length - 1
                    tmpBool = False
                    For i = 1 To .Rows - 1
                        If Val(.Cell(i, 2).Tag) = Val(tmpID(j)) Then
                            tmpBool = True
                        End If
                    Next
                    If Not tmpBool Then
                        Return False
                    End If
                Next
            End If
        End With
        Return True
    End Function
    ''' <summary>
    ''' Finds the first GridM row whose column-1 tag equals the guid of snapshot row ARow, copies
    ''' the stored pricing onto it and returns its index. It returns -1 when no row matches.
    ''' </summary>
    Public Function SearchRowbyGuid(ByVal AGrid As FlexCell.Grid, ByVal ARow As Integer) As Integer
        Dim i As Integer, j As Integer
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                ' Column 3's tag receives the guid. Columns 38 and 40 are always overwritten from
                ' the snapshot.
                If .Cell(i, 1).Tag = AGrid.Cell(ARow, 1).Tag Then
                    .Cell(i, 3).Tag = AGrid.Cell(ARow, 1).Tag
                    .Cell(i, 38).Text = AGrid.Cell(ARow, 38).Text
                    .Cell(i, 40).Text = AGrid.Cell(ARow, 40).Text
                    ' Prices in columns 15 and 16 are taken from the snapshot only when the
                    ' rebuilt row has none. Tender-supplied prices, such as those ImportBudgetNode
                    ' writes for provisional items, therefore take precedence.
                    If .Cell(i, 15).Text = "" Then .Cell(i, 15).Text = AGrid.Cell(ARow, 15).Text
                    If .Cell(i, 16).Text = "" Then .Cell(i, 16).Text = AGrid.Cell(ARow, 16).Text
                    ' A reference type in column 23 is restored only if the rows its column-15 tag
                    ' points at still exist in the rebuilt grid. Unit-price references use
                    ' single-id mode and base references use list mode.
                    If AGrid.Cell(ARow, 23).Text = "引用单价" Then '判断类型
                        ' And does not short-circuit, so SearchRowIDExist is called even when the
                        ' tag is empty, where it returns True.
                        If Not AGrid.Cell(ARow, 15).Tag = "" And SearchRowIDExist(AGrid.Cell(ARow, 15).Tag, 0) Then
                            .Cell(i, 23).Text = AGrid.Cell(ARow, 23).Text
                            .Cell(i, 15).Tag = AGrid.Cell(ARow, 15).Tag
                        End If
                    ElseIf AGrid.Cell(ARow, 23).Text = "引用基数" Then
                        If Not AGrid.Cell(ARow, 15).Tag = "" And SearchRowIDExist(AGrid.Cell(ARow, 15).Tag, 1) Then
                            .Cell(i, 23).Text = AGrid.Cell(ARow, 23).Text
                            .Cell(i, 15).Tag = AGrid.Cell(ARow, 15).Tag
                        End If
                    End If
                    Return i
                End If
            Next
        End With
        Return -1
    End Function
    ''' <summary>
    ''' Copies snapshot row ARow into GridM as a child of row ANewRow. The copy goes after the last
    ''' row of ANewRow's subtree, at level ANewRow's level plus Alevel.
    ''' </summary>
    Public Sub InsertNewGridM(ByVal AGrid As FlexCell.Grid, ByVal Alevel As Integer, ByVal ANewRow As Integer, ByVal ARow As Integer)
        Dim RowLevel As Integer
        Dim i As Integer
        Dim tmpInt As Integer, insertRow As Integer
        Dim InsertValue(20) As String


        With FXMQD.GridM
            RowLevel = .Cell(ANewRow, 5).Tag
            insertRow = .Rows
            ' The subtree ends at the first later row whose level is at most the parent's. For
            ' example, with the parent at row 10 on level 2, rows 11 and 12 on level 3 and row 13
            ' on level 2, the copy goes in at row 13. Earlier inserted children are deeper than
            ' the parent and get skipped, so repeated calls keep the snapshot order.
            For i = ANewRow + 1 To .Rows - 1
                If Val(.Cell(i, 5).Tag) <= RowLevel Then
                    insertRow = i
                    Exit For
                End If
            Next
            ' When the subtree runs to the end of the grid, the row is appended instead of
            ' inserted.
            If insertRow = .Rows Then
                .AddItem("", True)
            Else
                .InsertRow(insertRow, 1)
            End If
            '复制数据
            For i = 1 To .Cols - 1
                .Cell(insertRow, i).Text = AGrid.Cell(ARow, i).Text
                .Cell(insertRow, i).Tag = AGrid.Cell(ARow, i).Tag
            Next
            ' Clearing the guid and the tags in columns 20 to 22 keeps the copy from being treated
            ' as a node or summary row, so SearchRowbyGuid can never match it.
            .Cell(insertRow, 1).Tag = ""
            .Cell(insertRow, 20).Tag = ""
            .Cell(insertRow, 21).Tag = ""
            .Cell(insertRow, 22).Tag = ""
            .Cell(insertRow, 5).Tag = RowLevel + Alevel
        End With
    End Sub
    ''' <summary>
    ''' Walks the snapshot in order. Each summary row (guid set and column-20 tag "1") is matched
    ''' into the rebuilt grid, and following non-summary rows exactly one level deeper are copied
    ''' under the matched row. For example, a summary at level 2 matched to row 7, followed by rows
    ''' at levels 3 and 4, inserts only the level-3 row under row 7.
    ''' </summary>
    Public Function UpdateZjInfo(ByVal AGrid As FlexCell.Grid) As Boolean
        Dim Row(20) As Integer
        Dim oldRow(20) As Integer
        Dim i As Integer
        Dim j As Integer
        Dim IRow As Integer
        Dim tmpLargeRow As Integer
        Dim tmpSamRow As Integer
        Dim tmplevel As Integer
        Dim CanInsert() As Boolean
        tmpLargeRow = -1

        With AGrid
            For j = 0 To 19
                Row(j) = -1
                oldRow(j) = -1
            Next
            ' Level tags index oldRow and Row, which hold 21 entries, so a summary level outside 0
            ' to 20 would throw.
            For IRow = 1 To .Rows - 1
                tmplevel = .Cell(IRow, 5).Tag
                ''更新汇总行
                If .Cell(IRow, 1).Tag <> "" And .Cell(IRow, 20).Tag = "1" Then   '汇总行
                    tmpSamRow = SearchRowbyGuid(AGrid, IRow)
                    tmpLargeRow = .Cell(IRow, 5).Tag
                    '加入序列
                    oldRow(tmpLargeRow) = IRow
                    If tmpSamRow = -1 Then
                        For i = tmpLargeRow To 19
                            Row(i) = -1
                        Next
                    End If
                ElseIf tmpSamRow <> -1 AndAlso IRow <> 1 Then
                    '插入机材人数据
                    If Not tmpLargeRow = -1 And tmpSamRow > 0 Then
                        ' Inserts happen after tmpSamRow, so the matched row's index stays valid
                        ' for later detail rows. Row 1 and detail rows seen before any summary row
                        ' are never copied.
                        If tmplevel = tmpLargeRow + 1 Then
                            Call InsertNewGridM(AGrid, 1, tmpSamRow, IRow)
                        End If
                    End If
                End If
            Next
        End With
    End Function
    ''' <summary>
    ''' Lets the user pick a unit project from type-1 td_ManageNode rows through DWGCXZ. DWGCGUID
    ''' read afterwards is the choice. With
    ''' no such rows the dialog is not shown, and DWGCGUID keeps its earlier value.
    ''' </summary>
    Function ImportManageNode() As Boolean
        Dim sql As String
        sql = "select * from td_ManageNode  where mano_Type=1"
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(sql, CNN, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            '选择
            Dim frm01 As New DWGCXZ '单位工程信息
            Do While Not RST.EOF
                frm01.Grid1.AddItem(RST.Fields("mano_Name").Value.ToString & vbTab & RST.Fields("mano_ManageNodeID").Value.ToString, True)
                RST.MoveNext()
            Loop
            ' DWGCGUID is cleared right before the dialog, so after it closes only the dialog's
            ' own assignment counts as a choice.
            DWGCGUID = ""
            frm01.ShowDialog()
        End If
        ' Unlike the other helpers, this one closes RST itself, on both paths.
        RST.Close()
        If DWGCGUID = "" Then
            Return False
        End If
        ' Row 1 becomes the root node. It gets the chosen guid plus the column-20 and column-22
        ' tags that mark summary rows elsewhere.
        With FXMQD.GridM
            .Cell(1, 1).Tag = DWGCGUID
            .Cell(1, 20).Tag = 1
            .Cell(1, 22).Tag = 1

        End With
        Return True
    End Function
    ''' <summary>
    ''' Loads the tender header. It stores the file version in ZT_ZBVersion and the project id in
    ''' ZT_PGuid, and writes the project name into FrmMAIN.Grid8. It returns False, without closing
    ''' RST, when the project row is missing or its area differs from ZT_AreaID.
    ''' </summary>
    Function ImportTenderFile() As Boolean
        Dim sql As String
        sql = "select * from TenderFile  "
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(sql, CNN, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString
        End If
        RST.Close()

        sql = "select * from td_Project  "
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(sql, CNN, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            ' ZT_PGuid is replaced here, after Button_Click has already compared it with the
            ' tender id.
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString

            Dim row As Integer
            row = GetPRowbyCode("GCMC")
            If row > -1 Then
                ' The project name is written before the area check, so a mismatch still leaves
                ' the new name in Grid8.
                FrmMAIN.Grid8.Cell(row, 2).Text = RST.Fields("proj_Name").Value.ToString
            End If
            If Trim(ZT_AreaID) <> Trim(RST.Fields("proj_Area").Value.ToString) Then
                MsgBox("模板与招标文件地区不一致！" & "（模板地区ID:" & ZT_AreaID & ";招标文件地区ID:" & RST.Fields("proj_Area").Value.ToString & "）")
                Return False
            End If
        Else
            MsgBox("招标文件项目信息不存在！")
            Return False
        End If
        RST.Close()
        Return True
    End Function
    ''' <summary>
    ''' Returns the id of the first td_ManageNode row with the given spec type, or an empty string
    ''' when there is none. RST is left open.
    ''' </summary>
    Public Function GetGuidByAtype(ByVal ASpecType As Integer) As String
        Dim sql As String
        sql = "select * from td_ManageNode  where mano_SpecType= " & ASpecType
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(sql, CNN, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            Return RST.Fields("mano_ManageNodeID").Value.ToString
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Appends two empty rows to GridM, both one level below ALevel.
    ''' </summary>
    Public Sub AddNullRow(ByVal ALevel As Integer)
        With FXMQD.GridM
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
        End With

    End Sub

    ''' <summary>
    ''' Appends one GridM row per budget node under the given management node. It uses its own
    ''' recordset, so RST state is untouched. Sorting by index code places each node after the ones
    ''' before it in code order.
    ''' </summary>
    Function ImportBudgetNode(ByVal AGuid As String, ByRef AType As Integer) As Boolean
        Dim rs As New ADODB.Recordset
        Dim level As Integer

        Dim tmpstr As String
        tmpstr = "select * from td_BudgetNode  where buno_ManageNodeID='" & Replace(AGuid, "'", "''") & "' order by buno_IdxCode asc"
        If rs.State = 1 Then rs.Close()
        rs.Open(tmpstr, CNN)
        Dim intColor As Integer
        Do While Not rs.EOF
            With FXMQD.GridM
                ' Every three characters of index code add one level, so "001" gives level 2 and
                ' "001002" gives level 3. Int truncates partial groups, so a 4-character code also
                ' gives level 2.
                level = Int(rs.Fields("buno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                ' The "001" root row carries the management node guid instead of its budget-node
                ' id, plus the spec type in column 21, so it matches the snapshot's root row for
                ' that node.
                If rs.Fields("buno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = rs.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = AType
                Else
                    .Cell(.Rows - 1, 1).Tag = rs.Fields("buno_BudgetNodeID").Value.ToString
                End If
                ' The ordinal tag is the new row's index plus one. For example, the first row
                ' added after rows 0 and 1 sits at index 2 and gets tag 3.
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = level
                .Cell(.Rows - 1, 10).Tag = "True"
                ' Every imported budget row is flagged as a summary row. That lets UpdateZjInfo
                ' match snapshot rows against any of them.
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1

                .Cell(.Rows - 1, 3).Text = rs.Fields("buno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = rs.Fields("buno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = rs.Fields("buno_Name").Value.ToString
                .Cell(.Rows - 1, 10).Text = rs.Fields("buno_Unit").Value.ToString
                '自己添加
                If rs.Fields("buno_Type").Value.ToString = "2" Then
                    ' Quantity is filled only for type "2" nodes, and a database null becomes an
                    ' empty cell.
                    .Cell(.Rows - 1, 12).Text = IIf(IsDBNull(rs.Fields("buno_Amount").Value), "", Val(rs.Fields("buno_Amount").Value.ToString)) '工程量

                End If
                ' For type-1 budget items, nonzero prices are written into columns 15 and 16.
                ' SearchRowbyGuid then keeps these over the snapshot's values.
                If rs.Fields("buno_BudgetType").Value.ToString = "1" Then '暂定
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    If IsDBNull(rs.Fields("buno_BidPriceHyder").Value) Then
                    ElseIf Val(rs.Fields("buno_BidPriceHyder").Value) <> 0 Then
                        .Cell(.Rows - 1, 15).Text = rs.Fields("buno_BidPriceHyder").Value.ToString '技工单价
                    End If
                    If IsDBNull(rs.Fields("buno_EquPriceHyder").Value) Then
                    ElseIf Val(rs.Fields("buno_EquPriceHyder").Value) <> 0 Then
                        .Cell(.Rows - 1, 16).Text = rs.Fields("buno_EquPriceHyder").Value.ToString '普工单价
                    End If
                ElseIf rs.Fields("buno_BudgetType").Value.ToString = "2" Then '备选
                    .Cell(.Rows - 1, 23).Text = "备选项目"
                End If

                .Cell(.Rows - 1, 20).Text = rs.Fields("buno_Memo").Value.ToString '备注
            End With
            rs.MoveNext()
        Loop
        rs.Close()
        Return True
    End Function
    ''' <summary>
    ''' Imports td_MeasuresNode rows the same way as budget nodes, with the same level rule. The
    ''' "001" root row carries the management node guid and the spec marker "4" in column 21.
    ''' </summary>
    Public Function ImportMeasuresNode() As Boolean
        '导入
        Dim rs As New ADODB.Recordset
        Dim level As Integer

        Dim tmpstr As String
        tmpstr = "select * from td_MeasuresNode order by meno_IdxCode asc"
        If rs.State = 1 Then rs.Close()
        rs.Open(tmpstr, CNN)
        Dim intColor As Integer
        Do While Not rs.EOF
            With FXMQD.GridM
                level = Int(rs.Fields("meno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                If rs.Fields("meno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = rs.Fields("meno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = "4"
                Else
                    .Cell(.Rows - 1, 1).Tag = rs.Fields("meno_MeasuresNodeID").Value.ToString
                End If
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = level
                .Cell(.Rows - 1, 10).Tag = "True"

                ' Column 17's tag always ends up as "hyder,under", with a zero part left empty.
                ' For example, 12.5 and 0 give "12.5,", while 0 and 3 give ",3".
                If Val(rs.Fields("meno_BidPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = rs.Fields("meno_BidPriceHyder").Value.ToString '综合单价
                End If
                If Val(rs.Fields("meno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & rs.Fields("meno_BidPriceUnder").Value.ToString  '辅材费
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If

                ' Measures rows get summary tags too, so they are also targets for restoring
                ' snapshot rows.
                .Cell(.Rows - 1, 20).Tag = 1 '类型
                .Cell(.Rows - 1, 22).Tag = 1 '汇总

                .Cell(.Rows - 1, 3).Text = rs.Fields("meno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = rs.Fields("meno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = rs.Fields("meno_Name").Value.ToString
                .Cell(.Rows - 1, 10).Text = rs.Fields("meno_Unit").Value.ToString
                '自己添加
                If rs.Fields("meno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = IIf(IsDBNull(rs.Fields("meno_Amount").Value), "", Val(rs.Fields("meno_Amount").Value.ToString)) '工程量

                End If
                .Cell(.Rows - 1, 20).Text = rs.Fields("meno_Memo").Value.ToString '备注
            End With
            rs.MoveNext()
        Loop
        rs.Close()
        Return True
    End Function
    ''' <summary>
    ''' Imports td_OtherNode rows but skips the "001" root entirely. Certain types get an extra
    ''' formula row or a computed price taken from td_AuditPara values.
    ''' </summary>
    Public Function ImportOtherNode() As Boolean
        '导入
        Dim rs As New ADODB.Recordset
        Dim level As Integer

        Dim tmpstr As String
        tmpstr = "select * from td_OtherNode  order by otno_IdxCode asc"
        If rs.State = 1 Then rs.Close()
        rs.Open(tmpstr, CNN)
        Dim intColor As Integer
        Do While Not rs.EOF
            If rs.Fields("otno_IdxCode").Value.ToString = "001" Then
                rs.MoveNext()
                Continue Do
            End If
            With FXMQD.GridM
                ' No +1 here, so "001002" gives level 2. Other nodes sit one level shallower than
                ' budget or measures nodes with codes of the same length.
                level = Int(rs.Fields("otno_IdxCode").Value.ToString.Length / 3)
                .AddItem("", True)
                .Cell(.Rows - 1, 1).Tag = rs.Fields("otno_OtherNodeID").Value.ToString
                ' The numeric node type goes into column 21, the same column that holds the spec
                ' type on budget and measures roots.
                .Cell(.Rows - 1, 21).Tag = Val(rs.Fields("otno_Type").Value)
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = level
                .Cell(.Rows - 1, 10).Tag = "True"

                .Cell(.Rows - 1, 20).Tag = 1 '类型
                .Cell(.Rows - 1, 22).Tag = 1 '汇总

                .Cell(.Rows - 1, 3).Text = rs.Fields("otno_Idx").Value.ToString
                .Cell(.Rows - 1, 6).Text = rs.Fields("otno_Name").Value.ToString
                .Cell(.Rows - 1, 10).Text = rs.Fields("otno_Unit").Value.ToString
                .Cell(.Rows - 1, 12).Text = IIf(IsDBNull(rs.Fields("otno_Amount").Value), "", Val(rs.Fields("otno_Amount").Value.ToString)) '工程量
                ' Type-2 prices pass through Val, so text becomes a number and a non-numeric price
                ' becomes 0. Other types keep the raw text.
                If Val(rs.Fields("otno_Type").Value) = 2 Then  '根据表单或表格
                    .Cell(.Rows - 1, 15).Text = Val(rs.Fields("otno_Price").Value.ToString)
                Else
                    .Cell(.Rows - 1, 15).Text = rs.Fields("otno_Price").Value.ToString
                End If

                .Cell(.Rows - 1, 17).Text = rs.Fields("otno_Total").Value.ToString
                .Cell(.Rows - 1, 20).Text = rs.Fields("otno_Memo").Value.ToString '备注
                ' Val returns a Double, and each case string is converted to a number for the
                ' comparison. For types 51 and 521, a child row with a formula in column 38 and a
                ' rate in column 15 is appended at level+1. That child has no guid, so it cannot
                ' be a restore target.
                Select Case Val(rs.Fields("otno_Type").Value)
                    Case "51"
                        .AddItem("", True)
                        .Cell(.Rows - 1, 5).Tag = level + 1
                        .Cell(.Rows - 1, 6).Text = "计算式"
                        .Cell(.Rows - 1, 15).Text = Getxmxx("AQSCRate") & "%"
                        .Cell(.Rows - 1, 38).Text = "YZSFBHJ┆2┊┊"
                    Case "521"
                        .AddItem("", True)
                        .Cell(.Rows - 1, 5).Tag = level + 1
                        .Cell(.Rows - 1, 6).Text = "计算式"
                        .Cell(.Rows - 1, 15).Text = Getxmxx("YQXRate") / 10 & "%"
                        .Cell(.Rows - 1, 38).Text = "SBFHJ+YZSFBHJ┆2┊┊"
                    Case "522"
                        ' The price is AssurePrice × 10000 × ZRXRate / 1000. For example, 2 and 3
                        ' give 60, the same value xmxx computes with a factor of 10.
                        .Cell(.Rows - 1, 15).Text = Getxmxx("AssurePrice") * 10000 * Getxmxx("ZRXRate") / 1000
                End Select
            End With
            rs.MoveNext()
        Loop
        rs.Close()
        Return True
    End Function
    ''' <summary>
    ''' Refreshes the material grid FCLK.GRID1 from td_BasicList, matching rows by the code in
    ''' column 1, and always returns True.
    ''' </summary>
    Function ImportBasicList() As Boolean
        Dim bfind As Boolean
        Dim rs As New ADODB.Recordset
        Dim tmpstr As String

        tmpstr = "select * from td_BasicList   "
        If rs.State = 1 Then rs.Close()
        With FCLK.GRID1
            rs.Open(tmpstr, CNN)
            ' Provisional markers from any previous import are cleared and the grid is unlocked
            ' before matching, so only materials flagged in this tender end up marked.
            For i = 1 To .Rows - 1
                .Cell(i, GRID_COL("暂定材料")).Text = ""
                .Cell(i, GRID_COL("招标材料GUID")).Text = ""
                .Locked = False
            Next
            .AutoRedraw = True
            .Refresh()
            ' No Exit For is used, so every grid row with a matching code is updated and locked,
            ' not just the first one.
            Do While Not rs.EOF
                bfind = False
                For i = 1 To .Rows - 1

                    ' Column 7 is overwritten only by a nonzero price. Otherwise the existing
                    ' value stays.
                    If .Cell(i, 1).Text = rs.Fields("bali_Code").Value.ToString Then '存在
                        .Cell(i, 2).Text = rs.Fields("bali_Name").Value.ToString
                        .Cell(i, 3).Text = rs.Fields("bali_Spec").Value.ToString
                        .Cell(i, 4).Text = rs.Fields("bali_Unit").Value.ToString
                        .Cell(i, 8).Text = rs.Fields("bali_Price").Value.ToString
                        If Val(rs.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                            .Cell(i, 7).Text = rs.Fields("bali_PriceHyder").Value.ToString
                        End If
                        .Cell(i, GRID_COL("备注")).Text = rs.Fields("bali_Memo").Value.ToString
                        If rs.Fields("bali_State").Value.ToString = "2" Then '暂定
                            .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料"
                            .Cell(i, GRID_COL("招标材料GUID")).Text = rs.Fields("bali_BasicListID").Value.ToString
                            .Cell(i, GRID_COL("主材")).Text = 1
                        End If
                        .Row(i).Locked = True
                        bfind = True
                    End If
                Next
                ' A code with no matching row is appended as a new last row with code, name, spec,
                ' unit, price and memo.
                If bfind = False Then

                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Text = rs.Fields("bali_Code").Value.ToString
                    .Cell(.Rows - 1, 2).Text = rs.Fields("bali_Name").Value.ToString
                    .Cell(.Rows - 1, 3).Text = rs.Fields("bali_Spec").Value.ToString
                    .Cell(.Rows - 1, 4).Text = rs.Fields("bali_Unit").Value.ToString
                    .Cell(.Rows - 1, 8).Text = rs.Fields("bali_Price").Value.ToString
                    If Val(rs.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                        .Cell(i, 7).Text = rs.Fields("bali_PriceHyder").Value.ToString
                    End If
                    .Cell(.Rows - 1, GRID_COL("备注")).Text = rs.Fields("bali_Memo").Value.ToString
                    If rs.Fields("bali_State").Value.ToString = "2" Then '暂定
                        .Cell(.Rows - 1, GRID_COL("暂定材料")).Text = "暂定价材料"
                        .Cell(.Rows - 1, GRID_COL("招标材料GUID")).Text = rs.Fields("bali_BasicListID").Value.ToString
                        .Cell(i, GRID_COL("主材")).Text = 1
                    End If
                    .Row(i).Locked = True
                End If
                rs.MoveNext()
            Loop
            .AutoRedraw = True
            .Refresh()
        End With
        rs.Close()
        Return True
    End Function
    ''' <summary>
    ''' Returns aupa_ParaValue for the named parameter and leaves RST open. With On Error Resume
    ''' Next, a missing row or failed query makes the function end without a value, so callers get
    ''' Nothing.
    ''' </summary>
    Function Getxmxx(ByVal ASpecType As String) As String '工程信息
        On Error Resume Next
        Dim sql As String
        sql = "select * from td_AuditPara  where aupa_ParaName= '" & Replace(ASpecType, "'", "''") & "'"
        If RST.State = 1 Then RST.Close()
        RST.Open(sql, CNN, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        Return RST.Fields("aupa_ParaValue").Value
    End Function
    ''' <summary>
    ''' ID is a column name, not a key. The row is always selected by DWGCGUID, so this only works
    ''' after ImportManageNode has set it.
    ''' </summary>
    Function Getdwgc(ByVal ID As String) As String '单位工程
        On Error Resume Next
        Dim sql As String
        ' Every call runs the query again, so each of the two reads in xmxx costs a round trip.
        sql = "select * from td_managecost  where maco_managenodeid= '" & Replace(DWGCGUID, "'", "''") & "'"
        If RST.State = 1 Then RST.Close()
        RST.Open(sql, CNN, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        Return RST.Fields(ID).Value
    End Function
    ''' <summary>
    ''' Writes five project values into column 3 of FrmMAIN.GridZB. Every lookup reopens RST.
    ''' </summary>
    Sub xmxx()
        With FrmMAIN.GridZB
            .Cell(1, 3).Text = Getdwgc("maco_totalhyper")
            .Cell(2, 3).Text = Getdwgc("maco_totalunder")
            .Cell(3, 3).Text = Getxmxx("AQSCRate") & "%"
            .Cell(4, 3).Text = Getxmxx("YQXRate") & "%"
            ' Val turns a Nothing or non-numeric parameter into 0. For example, AssurePrice 2 and
            ' ZRXRate 3 give 60.
            .Cell(5, 3).Text = Val(Getxmxx("AssurePrice")) * Val(Getxmxx("ZRXRate")) * 10
        End With
    End Sub
    ''' <summary>
    ''' Copies Proj_Memo from td_Project into RichTextBoxPrintCtrl1. Errors are swallowed, and the
    ''' function returns no value.
    ''' </summary>
    Function Getzbbzsm() As String ' 招标文件编制说明
        On Error Resume Next
        Dim sql As String
        sql = "select * from td_Project "
        If RST.State = 1 Then RST.Close()
        RST.Open(sql, CNN, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        FrmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value.ToString
    End Function

End Class
