' Rebuilds the open project's main item grid (FXMQD.GridM) from a new tender package while keeping
' the prices entered earlier. Button_Click checks the form, saves the project under a new path,
' copies GridM into an in-memory grid, unzips the tender and opens its database. It then refills
' GridM from the manage, budget, measures and other node tables, and refreshes the material grid
' and summary cells. Finally, UpdateZjInfo carries pricing data from the copy onto rows with
' matching GUIDs. The class-level flag mysuccess is shared by these steps: any step that clears it
' turns the result into failure, but later steps still run.
Imports System.Xml
Imports FlexCell

Public Class ZT_EVRELINUpdateTender
    ''' <summary>
    ''' Set to True at the start of each Button_Click. Savefile and the import steps clear it.
    ''' Button_Click reads it after Savefile and again at the end to choose between the success and
    ''' failure branches.
    ''' </summary>
    Dim mysuccess As Boolean
    ''' <summary>
    ''' Writes the current project to AOutPath before any grid change, so the update works on a copy
    ''' under the new path. The next Stpath1 assignment runs before the handler is armed for the
    ''' risky calls.
    ''' </summary>
    Sub Savefile(ByVal AOutPath As String)
        ' Any exception from Load, Save or CLBCGC.baocun jumps to SaveFailed. Code after the
        ' failing call, including the progress update, is skipped.
        On Error GoTo SaveFailed
        Dim myxmlDOC As New XmlDocument
        ' Stpath is switched to the output path before saving. The project XML is therefore copied
        ' from the old path to AOutPath, and CLBCGC.baocun() runs with the new path. A failed load
        ' or save restores Stpath, clears mysuccess and stops the update.
        Stpath1 = Stpath
        UpdateTenderfrm.Label2.Text = "新建投标项目..."
        Stpath = AOutPath
        ' The old file is loaded before the save, so the XML content passes to the new path
        ' unchanged.
        myxmlDOC.Load(Stpath1)
        myxmlDOC.Save(Stpath)
        CLBCGC.baocun()
        UpdateTenderfrm.ProgressBar1.Value = 10
        Exit Sub
SaveFailed:
        ' Puts back the path saved in Stpath1, so the project keeps pointing at its old file after
        ' a failed save.
        Stpath = Stpath1
        mysuccess = False
        MsgBox(Err.Description)
    End Sub
    ''' <summary>
    ''' Entry point of the update. The order of steps matters: the old grid copy must be taken
    ''' before GridM.Rows = 2 drops the old rows, and UpdateZjInfo must run after every import so
    ''' its searches cover the whole new grid.
    ''' </summary>
    Sub Button_Click()
        Dim i As Integer, j As Integer
        Dim AOldGrid As Grid
        ' A fresh grid on each click, so no rows are left over from an earlier run.
        AOldGrid = New Grid
        UpdateTenderfrm.ProgressBar1.Value = 0
        UpdateTenderfrm.Label2.Text = ""
        mysuccess = True
        initPath()
        ' The tender path must name an existing file. The output path is only checked for being
        ' non-empty, and Savefile reports any problem with it.
        If My.Computer.FileSystem.FileExists(UpdateTenderfrm.TextBox1.Text) = False Then
            MsgBox("选择招标文件！")
            UpdateTenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        If UpdateTenderfrm.TextBox2.Text = "" Then
            MsgBox("选择工程文件保存路径！")
            UpdateTenderfrm.TextBox2.Focus()
            Exit Sub
        End If
        Dim AZTFile As String, AOutPath As String
        AZTFile = UpdateTenderfrm.TextBox1.Text
        AOutPath = UpdateTenderfrm.TextBox2.Text
        UpdateTenderfrm.Label2.Text = "正在备份以前数据..."
        ' On a failed save, Savefile has already shown the error and restored Stpath, so the
        ' handler just returns with GridM untouched.
        Savefile(AOutPath)
        If mysuccess = False Then Exit Sub
        UpdateTenderfrm.ProgressBar1.Value = 20
        ' Row 0 of the copy stays as the header and 50 columns are made ready. Each AddItem then
        ' adds the row that index i writes into. For example, a GridM with Rows = 5 yields old
        ' rows 1 to 4. Column 0 is not copied.
        AOldGrid.Rows = 1
        AOldGrid.Cols = 50
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                AOldGrid.AddItem("", True)
                For j = 1 To .Cols - 1
                    AOldGrid.Cell(i, j).Text = .Cell(i, j).Text
                    AOldGrid.Cell(i, j).Tag = .Cell(i, j).Tag
                Next
            Next
        End With
        ' This exit comes before connectdatebase, so there is no connection to close here.
        If UnzipZTFile(AZTFile, ZT_TempPath) = False Then
            MsgBox("解压失败！")
            Exit Sub
        End If
        connectdatebase()
        Dim ZT_Guid As String
        ZT_Guid = GetTenderGuid()
        ' ZT_PGuid is compared before ImportTenderFile overwrites it, so it still holds the
        ' project GUID stored by an earlier import. An empty GetTenderGuid result fails the check
        ' unless ZT_PGuid is also empty.
        If ZT_PGuid <> ZT_Guid Then
            MsgBox("标底文件并非出自同一标底，请重新导入组价！")
            Closeconnectdatebase()
            Exit Sub
        End If
        UpdateTenderfrm.Label2.Text = "正在导入项目划分表 ..."
        UpdateTenderfrm.ProgressBar1.Value = 20
        ' ImportTenderFile returns False on a missing project row or a region mismatch. By then
        ' the project is already saved under the new path, but GridM has not changed yet.
        If ImportTenderFile() = False Then
            Closeconnectdatebase()
            Exit Sub
        End If
        ' These flags are held at these values while rows are imported. cxjsing and YNsrdeh are
        ' switched back before XMQDJLS, and YNCX is set back only in the success branch.
        YNCX = False
        cxjsing = True
        YNsrdeh = False
        FXMQD.GridM.AutoRedraw = False
        ' Leaves the header and row 1. ImportManageNode writes the root GUID and node tags into
        ' row 1, and every import after it appends rows below.
        FXMQD.GridM.Rows = 2

        ImportManageNode()
        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."
        Dim AGuid As String
        ' Spec types 1, 2 and 11 are imported in that order, each under its own manage node. A
        ' missing node shows a message and clears mysuccess, but the remaining imports still run
        ' so the grid is filled as far as possible.
        AGuid = GetGuidByAtype(1)
        If AGuid <> "" Then
            ImportBudgetNode(AGuid, 1)
        Else
            MsgBox("建设工程管理节点不存在！")
            mysuccess = False
        End If

        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-机电设备及安装工程..."
        UpdateTenderfrm.ProgressBar1.Value = 30
        AGuid = GetGuidByAtype(2)
        If AGuid <> "" Then
            ImportBudgetNode(AGuid, 2)
        Else
            MsgBox("机电设备及安装工程管理节点不存在！")
            mysuccess = False
        End If

        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-金属结构设备及安装工程..."
        UpdateTenderfrm.ProgressBar1.Value = 40
        AGuid = GetGuidByAtype(11)
        If AGuid <> "" Then
            ImportBudgetNode(AGuid, 11)
        Else
            MsgBox("金属结构设备及安装工程管理节点不存在！")
            mysuccess = False
        End If

        UpdateTenderfrm.Label2.Text = "正在导入施工临时工程清单表..."
        UpdateTenderfrm.ProgressBar1.Value = 50
        ' The measures and other-item tables are imported without a node lookup, and their results
        ' are not checked.
        ImportMeasuresNode()

        UpdateTenderfrm.Label2.Text = "正在导入其他项目清单表..."
        UpdateTenderfrm.ProgressBar1.Value = 60
        ImportOtherNode()

        UpdateTenderfrm.Label2.Text = "正在导入招标材料要求表..."
        UpdateTenderfrm.ProgressBar1.Value = 70
        ImportBasicList()
        ' Fill the summary grid and the memo box from the tender database while the connection is
        ' still open.
        xmxx()
        Getzbbzsm()

        UpdateTenderfrm.ProgressBar1.Value = 80
        freshAmount()
        ' Runs after freshAmount on the fully rebuilt grid. Rows added here come from the old
        ' copy, so they are in place before XMQDJLS and Jllevel run.
        UpdateZjInfo(AOldGrid)
        cxjsing = False
        YNsrdeh = True
        XMQDJLS()
        Jllevel()
        UpdateTenderfrm.ProgressBar1.Value = 90
        FXMQD.GridM.Refresh()
        UpdateTenderfrm.ProgressBar1.Value = 100
        ' The grid is locked and YNCX is set back only on success. On failure the form
        ' stays open.
        If mysuccess Then
            ' These lists are cleared only on success. On failure they keep their contents for the
            ' next attempt.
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
            FXMQD.GridM.AutoRedraw = True
            UpdateTenderfrm.Label2.Text = "更新失败！"
            MsgBox("更新失败！")
        End If
        ' Reached from both branches, so the tender connection is closed whatever the outcome. The
        ' early exits above close it themselves.
        Closeconnectdatebase()
    End Sub
    ''' <summary>
    ''' Reads the project GUID from the first td_Project record through the shared RST. The
    ''' recordset is left open, and the next query closes it through the State check.
    ''' </summary>
    Function GetTenderGuid() As String
        Dim SQL As String
        SQL = "select * from td_Project  "
        ' In ADO, state 1 means open. A read-only static cursor is used so that RecordCount
        ' returns a real count.
        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            GetTenderGuid = RST.Fields("proj_ProjectID").Value.ToString()
        Else
            MsgBox("招标文件项目信息不存在！")
            GetTenderGuid = ""
        End If
    End Function
    '判断RowID是否存在  Atype 为0单个 为1多个 
    Function SearchRowIDExist(ByVal ARowID As String, ByVal Atype As Integer) As Boolean
        Dim ASearchFound As Boolean
        Dim ASearchDetial() As String
        Dim i As Integer, m As Integer
        Dim ARow As Integer
        If Trim(ARowID) = "" Then
            SearchRowIDExist = True
            Exit Function
        End If
        If Atype = 0 Then
            ARow = Val(ARowID)
        ElseIf Atype = 1 Then
            ASearchDetial = Split(ARowID.Split(",").GetValue(0), "-")
        End If
        ' Atype 1 splits the reference on commas. Each part goes through Val, which stops at the
        ' first non-numeric character, so a part such as "3-5" is matched by 3.
        ASearchDetial = Split(ARowID, ",")
        With FXMQD.GridM
            If Atype = 0 Then
                ASearchFound = False
                ' The loop does not stop at the first hit. One matching row anywhere in the grid
                ' is enough.
                For i = 1 To .Rows - 1
                    If Val(.Cell(i, 2).Tag) = ARow Then
                        ASearchFound = True
                    End If
                Next
                If ASearchFound = False Then
                    SearchRowIDExist = False
                    Exit Function
                End If
            ElseIf Atype = 1 Then
                ' Every listed number must be found. For example, "4,9" returns False as soon as
                ' no row carries 9 in its column 2 tag.
                For m = 0 To ASearchDetial.Length - 1
                    ASearchFound = False
                    For i = 1 To .Rows - 1
                        If Val(.Cell(i, 2).Tag) = Val(ASearchDetial(m)) Then
                            ASearchFound = True
                        End If
                    Next
                    If ASearchFound = False Then
                        SearchRowIDExist = False
                        Exit Function
                    End If
                Next

            End If
        End With
        SearchRowIDExist = True
    End Function
    ''' <summary>
    ''' Looks for the new GridM row that matches old row ARow of AGrid, copies that row's kept
    ''' values into it, and returns its index. UpdateZjInfo uses the result to place the old child
    ''' rows.
    ''' </summary>
    Function SearchRowbyGuid(ByVal AGrid As Grid, ByVal ARow As Integer) As Integer
        Dim ASearchFound As Boolean
        Dim i As Integer
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                ' Old and new rows match by the GUID in column 1's tag (the temporary-works root by
                ' its col 21 tag "4"). The first match wins, and -1 means the node is no longer in
                ' the tender.
                If .Cell(i, 1).Tag = AGrid.Cell(ARow, 1).Tag Or (AGrid.Cell(ARow, 21).Tag = "4" And .Cell(i, 21).Tag = "4") Then
                    ' Column 3 tag records the old row's GUID. Columns 38 and 40 are always taken
                    ' from the old row.
                    .Cell(i, 3).Tag = AGrid.Cell(ARow, 1).Tag
                    .Cell(i, 38).Text = AGrid.Cell(ARow, 38).Text
                    .Cell(i, 40).Text = AGrid.Cell(ARow, 40).Text
                    ' Prices read from the tender win. Old unit prices fill columns 15 and 16 only
                    ' where the import left them blank.
                    If .Cell(i, 15).Text = "" Then .Cell(i, 15).Text = AGrid.Cell(ARow, 15).Text
                    If .Cell(i, 16).Text = "" Then .Cell(i, 16).Text = AGrid.Cell(ARow, 16).Text
                    ' A reference type and its column 15 target are carried over only when every
                    ' referenced row number still exists in the new grid. Otherwise the new row
                    ' keeps the imported values.
                    If AGrid.Cell(ARow, 23).Text = "引用单价" Then
                        If AGrid.Cell(ARow, 15).Tag <> "" And SearchRowIDExist(AGrid.Cell(ARow, 15).Tag, 0) = True Then
                            .Cell(i, 23).Text = AGrid.Cell(ARow, 23).Text
                            .Cell(i, 15).Tag = AGrid.Cell(ARow, 15).Tag
                        End If
                    ElseIf AGrid.Cell(ARow, 23).Text = "引用基数" Then
                        If AGrid.Cell(ARow, 15).Tag <> "" And SearchRowIDExist(AGrid.Cell(ARow, 15).Tag, 1) = True Then
                            .Cell(i, 23).Text = AGrid.Cell(ARow, 23).Text
                            .Cell(i, 15).Tag = AGrid.Cell(ARow, 15).Tag
                        End If
                    End If
                    Return i
                End If
            Next
        End With
        SearchRowbyGuid = -1
    End Function
    ''' <summary>
    ''' Copies old row ARow of AGrid into GridM under new row ANewRow, after the last row of that
    ''' row's subtree. For example, with parent row 10 at level 3, rows 11 and 12 at level 4 and row
    ''' 13 at level 3, the copy goes in at row 13 with level 4.
    ''' </summary>
    Sub InsertNewGridM(ByVal AGrid As Grid, ByVal Alevel As Integer, ByVal ANewRow As Integer, ByVal ARow As Integer)
        Dim i As Integer, OldLevel As Integer, j As Integer
        Dim ArrayPrelevel(20) As String
        Dim AInsertRow As Integer
        With FXMQD.GridM
            OldLevel = .Cell(ANewRow, 5).Tag
            AInsertRow = .Rows
            For i = ANewRow + 1 To .Rows - 1
                ' The subtree ends at the first later row whose level is not deeper than the
                ' parent's. If there is no such row, the copy is appended at the end.
                If Val(.Cell(i, 5).Tag) <= OldLevel Then
                    AInsertRow = i
                    Exit For
                End If
            Next
            If AInsertRow = .Rows Then
                .AddItem("", True)
            Else
                .InsertRow(AInsertRow, 1)
            End If
            ' The copy covers columns 1 to GridM.Cols - 1, text and tags alike, and is read from
            ' the 50-column snapshot.
            For i = 1 To .Cols - 1
                .Cell(AInsertRow, i).Text = AGrid.Cell(ARow, i).Text
                .Cell(AInsertRow, i).Tag = AGrid.Cell(ARow, i).Tag
            Next
            ' Clearing the GUID and the node tags keeps the copied row from being seen as a tender
            ' node by later matching.
            .Cell(AInsertRow, 1).Tag = ""
            .Cell(AInsertRow, 20).Tag = ""
            .Cell(AInsertRow, 21).Tag = ""
            .Cell(AInsertRow, 22).Tag = ""
            .Cell(AInsertRow, 5).Tag = OldLevel + Alevel
        End With
    End Sub
    ''' <summary>
    ''' Walks the old grid in order. Each node row (GUID in column 1, column 20 tag "1") is matched
    ''' in the new grid, and the non-node rows right below it are copied under that match.
    ''' </summary>
    Function UpdateZjInfo(ByVal AGrid As Grid) As Boolean
        Dim i As Integer
        Dim ASearchPreLevel(20) As Integer
        Dim ASearchLevel As Integer
        Dim ASearchPreNewLevel(20) As Integer
        Dim m As Integer
        Dim APreLevel As Integer
        Dim APreNewLevel As Integer
        Dim ANewLevel As Integer
        Dim NewRow As Integer
        Dim ASearchFound As Boolean
        APreNewLevel = -1
        NewRow = 0
        With AGrid
            For i = 0 To 19
                ASearchPreLevel(i) = -1
                ASearchPreNewLevel(i) = -1
            Next
            For i = 1 To .Rows - 1
                ' Level tags are stored as strings and are converted to Integer on assignment.
                ANewLevel = .Cell(i, 5).Tag
                If .Cell(i, 1).Tag <> "" And .Cell(i, 20).Tag = "1" Then '1节点
                    ' Insertions go below NewRow, inside its subtree, so NewRow keeps pointing at
                    ' the same node for its next child rows.
                    NewRow = SearchRowbyGuid(AGrid, i)
                    APreNewLevel = .Cell(i, 5).Tag
                    ASearchPreNewLevel(APreNewLevel) = i
                    ' If the node is no longer in the tender, NewRow stays -1. The NewRow > 0 test
                    ' below then drops that node's old child rows.
                    If NewRow = -1 Then
                        For m = APreNewLevel To 19
                            ASearchPreLevel(m) = -1
                        Next
                    End If
                Else
                    ' Row 1 is the root that ImportManageNode rebuilds and is never copied.
                    If i <> 1 Then
                        ' Only direct children of the last node are copied. For example, with a
                        ' node at level 3, a level 4 row is inserted, but a level 5 row below it
                        ' is not.
                        If APreNewLevel <> -1 And NewRow > 0 And ANewLevel = APreNewLevel + 1 Then
                            Call InsertNewGridM(AGrid, 1, NewRow, i)
                        End If
                    End If
                End If
            Next
        End With
        Return ASearchFound
    End Function
    ''' <summary>
    ''' Puts the GUID of the first td_ManageNode record with mano_Type = 1 into row 1 and marks that
    ''' row as a node through tags 20 and 22. A missing record clears mysuccess, but the function
    ''' still returns True.
    ''' </summary>
    Function ImportManageNode() As Boolean
        Dim SQL As String, FXMQDRow As Integer
        SQL = "select * from td_ManageNode  where mano_Type=1"
        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            FXMQDRow = 1
            With FXMQD.GridM
                .Cell(FXMQDRow, 1).Tag = RST.Fields("mano_ManageNodeID").Value.ToString()
                .Cell(FXMQDRow, 20).Tag = 1
                .Cell(FXMQDRow, 22).Tag = 1
            End With
        Else
            MsgBox("招标文件管理节点不正确！（缺少专业节点）")
            mysuccess = False
        End If
        RST.Close()
        Return True
    End Function
    ''' <summary>
    ''' Reads the tender's file version and project data into shared fields and shows the project
    ''' name in Grid8. It returns False when the project row is missing or its region differs from
    ''' ZT_AreaID.
    ''' </summary>
    Function ImportTenderFile() As Boolean
        Dim SQL As String, FXMQDRow As Integer
        SQL = "select * from TenderFile  "
        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString()
        End If
        RST.Close()
        SQL = "select * from td_Project  "
        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            ' ZT_PGuid is overwritten before the region check, so it changes even when this
            ' function returns False.
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString
            ' GetPRowbyCode returns -1 when no row has that code, and then the name is not shown.
            FXMQDRow = GetPRowbyCode("GCMC")
            If FXMQDRow > -1 Then
                FrmMAIN.Grid8.Cell(FXMQDRow, 2).Text = RST.Fields("proj_Name").Value.ToString
            End If
            ' Both region IDs are trimmed before comparing, so surrounding spaces do not cause a
            ' mismatch.
            If Trim(ZT_AreaID) <> Trim(RST.Fields("proj_Area").Value.ToString()) Then
                MsgBox("模板与招标文件地区不一致！（模板地区ID:" & ZT_AreaID & ";招标文件地区ID:" & RST.Fields("proj_Area").Value.ToString() & "）")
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
    ''' Returns the GUID of the first manage node with the given spec type, or an empty string when
    ''' none exists. Button_Click reads an empty string as a missing node.
    ''' </summary>
    Function GetGuidByAtype(ByVal ASpecType As Integer) As String
        Dim SQL As String
        SQL = "select * from td_ManageNode  where mano_SpecType= " & ASpecType
        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            GetGuidByAtype = RST.Fields("mano_ManageNodeID").Value.ToString()
        Else
            GetGuidByAtype = ""
        End If
    End Function
    ''' <summary>
    ''' Appends two empty rows, each tagged one level below ALevel.
    ''' </summary>
    Sub AddNullRow(ByVal ALevel As Integer)
        With FXMQD.GridM
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
        End With
    End Sub
    ''' <summary>
    ''' Appends one GridM row for each budget node under the manage node AGuid, in index code order,
    ''' so that parents come before their children.
    ''' </summary>
    Function ImportBudgetNode(ByVal AGuid As String, ByRef AType As Integer) As Boolean
        Dim SQL As String, FXMQDRow As Integer, ANewLevel As Integer
        ' This local recordset hides the shared RST, so the loop can read rows without closing a
        ' query that another routine has open.
        Dim RST As ADODB.Recordset
        RST = New ADODB.Recordset
        ' Single quotes in the GUID are doubled before it is placed inside the SQL literal.
        SQL = "select * from td_BudgetNode  where buno_ManageNodeID='" & Replace(AGuid, "'", "''") & "' order by buno_IdxCode asc"
        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN)
        While RST.EOF = False
            With FXMQD.GridM
                ' Each three characters of index code add one level. For example, "001" gives
                ' Int(1) + 1 = 2, and "001002" gives 3.
                ANewLevel = Int(RST.Fields("buno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                If RST.Fields("buno_IdxCode").Value.ToString = "001" Then
                    ' The "001" root row takes the manage node's GUID and stores AType in column
                    ' 21, so it stands for the spec section itself.
                    .Cell(.Rows - 1, 1).Tag = RST.Fields("buno_ManageNodeID").Value.ToString()
                    .Cell(.Rows - 1, 21).Tag = AType
                Else
                    .Cell(.Rows - 1, 1).Tag = RST.Fields("buno_BudgetNodeID").Value.ToString()
                End If
                ' After AddItem, Rows is the new row's index plus one. For example, the row added
                ' at index 4 gets tag 5. SearchRowIDExist compares references against this tag.
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = ANewLevel
                .Cell(.Rows - 1, 10).Tag = True
                ' Either a price-analysis flag of 1 or a budget type of 1 labels the row as a
                ' provisional-price item.
                If Val(RST.Fields("buno_IsPriceAnalysis").Value) = 1 Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                End If
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                .Cell(.Rows - 1, 3).Text = RST.Fields("buno_Idx").Value.ToString()
                .Cell(.Rows - 1, 5).Text = RST.Fields("buno_Code").Value.ToString()
                .Cell(.Rows - 1, 6).Text = RST.Fields("buno_Name").Value.ToString()
                .Cell(.Rows - 1, 10).Text = RST.Fields("buno_Unit").Value.ToString()
                If RST.Fields("buno_Type").Value.ToString = "2" Then
                    ' A quantity is read only for type "2" nodes. A null amount gives an empty
                    ' cell, and any other value goes through Val.
                    .Cell(.Rows - 1, 12).Text = IIf(IsDBNull(RST.Fields("buno_Amount").Value), "", Val(RST.Fields("buno_Amount").Value.ToString))
                End If
                If RST.Fields("buno_BudgetType").Value.ToString = "1" Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    ' Null or zero prices leave columns 15 and 16 blank, so SearchRowbyGuid can
                    ' fill them from the old grid.
                    If IsDBNull(RST.Fields("buno_BidPriceHyder").Value) Then

                    ElseIf Val(RST.Fields("buno_BidPriceHyder").Value) <> 0 Then
                        .Cell(.Rows - 1, 15).Text = RST.Fields("buno_BidPriceHyder").Value.ToString()
                    End If
                    If IsDBNull(RST.Fields("buno_EquPriceHyder").Value) Then

                    ElseIf Val(RST.Fields("buno_EquPriceHyder").Value) <> 0 Then
                        .Cell(.Rows - 1, 16).Text = RST.Fields("buno_EquPriceHyder").Value.ToString()
                    End If
                End If
                .Cell(.Rows - 1, 20).Text = RST.Fields("buno_Memo").Value.ToString()
            End With
            RST.MoveNext()
        End While
        RST.Close()
        Return True
    End Function
    ''' <summary>
    ''' Appends the measures (temporary works) rows, using the same level rule and node tags as
    ''' ImportBudgetNode.
    ''' </summary>
    Function ImportMeasuresNode() As Boolean
        Dim SQL As String, FXMQDRow As Integer, ANewLevel As Integer
        Dim RST As ADODB.Recordset
        RST = New ADODB.Recordset
        SQL = "select * from td_MeasuresNode   order by meno_IdxCode asc"
        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN)
        While RST.EOF = False
            With FXMQD.GridM
                ANewLevel = Int(RST.Fields("meno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                ' A new GUID is generated on every import, so SearchRowbyGuid matches this head row
                ' by its col 21 tag "4" instead.
                If RST.Fields("meno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                    .Cell(.Rows - 1, 21).Tag = "4"
                Else
                    .Cell(.Rows - 1, 1).Tag = RST.Fields("meno_MeasuresNodeID").Value.ToString()
                End If
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = ANewLevel
                .Cell(.Rows - 1, 10).Tag = True
                ' Column 17 tag holds the two bounds as "upper,lower", and a zero or empty bound
                ' is left blank. For example, 5 and 3 give "5,3", only 5 gives "5,", only 3 gives
                ' ",3", and neither gives ",".
                If Val(RST.Fields("meno_BidPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = RST.Fields("meno_BidPriceHyder").Value.ToString()
                End If
                If Val(RST.Fields("meno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & RST.Fields("meno_BidPriceUnder").Value.ToString()
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                .Cell(.Rows - 1, 3).Text = RST.Fields("meno_Idx").Value.ToString()
                .Cell(.Rows - 1, 5).Text = RST.Fields("meno_Code").Value.ToString()
                .Cell(.Rows - 1, 6).Text = RST.Fields("meno_Name").Value.ToString()
                .Cell(.Rows - 1, 10).Text = RST.Fields("meno_Unit").Value.ToString()
                If RST.Fields("meno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = IIf(IsDBNull(RST.Fields("meno_Amount").Value), "", Val(RST.Fields("meno_Amount").Value.ToString))
                End If
                .Cell(.Rows - 1, 20).Text = RST.Fields("meno_Memo").Value.ToString()
            End With
            RST.MoveNext()
        End While
        RST.Close()
        Return True
    End Function
    ''' <summary>
    ''' Appends the other-item rows but skips the "001" root record. With no +1 in the level rule,
    ''' "001001" is placed at level 2.
    ''' </summary>
    Function ImportOtherNode() As Boolean
        Dim SQL As String, FXMQDRow As Integer, ANewLevel As Integer
        Dim RST As ADODB.Recordset
        RST = New ADODB.Recordset
        SQL = "select * from td_OtherNode   order by otno_IdxCode asc"
        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN)
        While RST.EOF = False
            If RST.Fields("otno_IdxCode").Value.ToString = "001" Then
                RST.MoveNext()
            Else
                With FXMQD.GridM
                    ANewLevel = Int(RST.Fields("otno_IdxCode").Value.ToString.Length / 3)
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Tag = RST.Fields("otno_OtherNodeID").Value.ToString()
                    If RST.Fields("otno_IdxCode").Value.ToString = "001001" Then
                        ' Column 21 tag 5 marks the "001001" row and tag 6 marks type 2 rows.
                        ' "001001" is tested first, so it keeps 5 even when its type is 2.
                        .Cell(.Rows - 1, 21).Tag = 5
                    ElseIf RST.Fields("otno_Type").Value = 2 Then
                        .Cell(.Rows - 1, 21).Tag = 6
                    End If
                    .Cell(.Rows - 1, 2).Tag = .Rows
                    .Cell(.Rows - 1, 5).Tag = ANewLevel
                    .Cell(.Rows - 1, 10).Tag = True
                    .Cell(.Rows - 1, 20).Tag = 1
                    .Cell(.Rows - 1, 22).Tag = 1
                    .Cell(.Rows - 1, 3).Text = RST.Fields("otno_Idx").Value.ToString()
                    .Cell(.Rows - 1, 6).Text = RST.Fields("otno_Name").Value.ToString()
                    .Cell(.Rows - 1, 10).Text = RST.Fields("otno_Unit").Value.ToString()
                    .Cell(.Rows - 1, 12).Text = IIf(IsDBNull(RST.Fields("otno_Amount").Value), "", Val(RST.Fields("otno_Amount").Value.ToString))
                    ' Type 2 prices are stored as numbers through Val, while other types keep the
                    ' raw field text.
                    If Val(RST.Fields("otno_Type").Value) = 2 Then
                        .Cell(.Rows - 1, 15).Text = Val(RST.Fields("otno_Price").Value.ToString())
                    Else
                        .Cell(.Rows - 1, 15).Text = RST.Fields("otno_Price").Value.ToString()
                    End If
                    .Cell(.Rows - 1, 17).Text = RST.Fields("otno_Total").Value.ToString()
                    .Cell(.Rows - 1, 20).Text = RST.Fields("otno_Memo").Value.ToString()
                End With
                RST.MoveNext()
            End If
        End While
        RST.Close()
        Return True
    End Function
    ''' <summary>
    ''' Merges the tender's material list into FCLK.GRID1. The provisional-material and GUID columns
    ''' are cleared first, so only materials listed in this tender get those marks.
    ''' </summary>
    Function ImportBasicList() As Boolean
        Dim SQL As String, bfind As Boolean
        Dim RST As ADODB.Recordset
        With FCLK.GRID1
            RST = New ADODB.Recordset
            SQL = "select * from td_BasicList   "
            If RST.State = 1 Then RST.Close()
            RST.Open(SQL, CNN)
            For i = 1 To .Rows - 1
                .Cell(i, GRID_COL("暂定材料")).Text = ""
                .Cell(i, GRID_COL("招标材料GUID")).Text = ""
                .Locked = False
            Next
            While RST.EOF = False
                bfind = False
                .AutoRedraw = True
                .Refresh()
                For i = 1 To .Rows - 1
                    ' Rows are matched by code in column 1. The search does not stop at a hit, so
                    ' every row with that code is updated and locked.
                    If .Cell(i, 1).Text = RST.Fields("bali_Code").Value.ToString() Then
                        .Cell(i, 2).Text = RST.Fields("bali_Name").Value.ToString()
                        .Cell(i, 3).Text = RST.Fields("bali_Spec").Value.ToString()
                        .Cell(i, 4).Text = RST.Fields("bali_Unit").Value.ToString()
                        .Cell(i, 8).Text = RST.Fields("bali_Price").Value.ToString()
                        ' A zero or empty price bound keeps column 7 as it was.
                        If Val(RST.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                            .Cell(i, 7).Text = RST.Fields("bali_PriceHyder").Value.ToString()
                        End If
                        .Cell(i, GRID_COL("备注")).Text = RST.Fields("bali_Memo").Value.ToString()
                        ' State "2" marks a provisional-price material: its tender GUID is stored
                        ' and its 主材 column is set to 1.
                        If RST.Fields("bali_State").Value.ToString() = "2" Then
                            .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料"
                            .Cell(i, GRID_COL("招标材料GUID")).Text = RST.Fields("bali_BasicListID").Value.ToString()
                            .Cell(i, GRID_COL("主材")).Text = 1
                        End If

                        .Row(i).Locked = True
                        bfind = True
                    End If
                Next
                ' A code with no matching row is appended as a new material row.
                If bfind = False Then
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Text = RST.Fields("bali_Code").Value.ToString()
                    .Cell(.Rows - 1, 2).Text = RST.Fields("bali_Name").Value.ToString()
                    .Cell(.Rows - 1, 3).Text = RST.Fields("bali_Spec").Value.ToString()
                    .Cell(.Rows - 1, 4).Text = RST.Fields("bali_Unit").Value.ToString()
                    .Cell(.Rows - 1, 8).Text = RST.Fields("bali_Price").Value.ToString()
                    If Val(RST.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                        .Cell(i, 7).Text = RST.Fields("bali_PriceHyder").Value.ToString()
                    End If
                    .Cell(.Rows - 1, GRID_COL("备注")).Text = RST.Fields("bali_Memo").Value.ToString()
                    If RST.Fields("bali_State").Value.ToString() = "2" Then
                        .Cell(.Rows - 1, GRID_COL("暂定材料")).Text = "暂定价材料"
                        .Cell(.Rows - 1, GRID_COL("招标材料GUID")).Text = RST.Fields("bali_BasicListID").Value.ToString()
                        .Cell(i, GRID_COL("主材")).Text = 1
                    End If

                    .Row(i).Locked = True
                End If
                RST.MoveNext()
            End While

            .AutoRedraw = True
            .Refresh()
        End With
        RST.Close()
        Return True
    End Function
    ''' <summary>
    ''' Returns the value of one named parameter from td_AuditPara. With On Error Resume Next, a
    ''' missing row or a failed read leaves the result as Nothing.
    ''' </summary>
    Function Getxmxx(ByVal ASpecType As String) As String
        On Error Resume Next
        Dim SQL As String
        SQL = "select * from td_AuditPara  where aupa_ParaName= '" & Replace(ASpecType, "'", "''") & "'"
        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        Getxmxx = RST.Fields("aupa_ParaValue").Value
    End Function
    ''' <summary>
    ''' Fills rows 1 to 4 of GridZB column 3 with tender parameters, then works out two limits from
    ''' them.
    ''' </summary>
    Sub xmxx()
        With FrmMAIN.GridZB
            .Cell(1, 3).Text = Getxmxx("LimitPriceHigh")
            .Cell(2, 3).Text = Getxmxx("NOCompPriceM1")
            .Cell(3, 3).Text = Getxmxx("FloatRateLower") & "%"
            .Cell(4, 3).Text = Getxmxx("FloatRateUpper") & "%"
            ' Each limit is (upper - base) × (1 - rate) + base, rounded to a whole number without
            ' digit grouping. For example, with 1000 and 200 in rows 1 and 2 and a rate cell whose
            ' DoubleValue is 0.05, the result is 800 × 0.95 + 200 = 960. Row 5 uses the lower rate
            ' and row 6 the upper rate.
            .Cell(5, 3).Text = FormatNumber((.Cell(1, 3).DoubleValue - .Cell(2, 3).DoubleValue) * (1 - .Cell(3, 3).DoubleValue) + .Cell(2, 3).DoubleValue, 0, TriState.True, TriState.False, TriState.False)
            .Cell(6, 3).Text = FormatNumber((.Cell(1, 3).DoubleValue - .Cell(2, 3).DoubleValue) * (1 - .Cell(4, 3).DoubleValue) + .Cell(2, 3).DoubleValue, 0, TriState.True, TriState.False, TriState.False)
        End With

    End Sub
    ''' <summary>
    ''' Copies the first project's memo into the main form's rich text box. Errors are skipped, so
    ''' the box keeps its old text when the read fails. No value is assigned to the function's
    ''' result.
    ''' </summary>
    Function Getzbbzsm() As String
        On Error Resume Next
        Dim SQL As String

        SQL = "select * from td_Project "
        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        FrmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value.ToString
    End Function
End Class
