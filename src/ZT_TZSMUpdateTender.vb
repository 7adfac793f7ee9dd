' Updates the open project from a tender file. Button_Click backs up the current project to a new
' path, snapshots FXMQD.GridM, and then refuses the tender copy if its project ID differs from
' ZT_PGuid. After that, GridM is cut back to its root row and rebuilt section by section from the
' tender tables. The snapshot is then merged back through UpdateZjInfo, SearchRowbyGuid and
' InsertNewGridM. Every query shares the connection CNN, and the single-value lookups share the
' recordset RST, closing it first if it is still open (State = 1). The mysuccess flag, set by
' Button_Click and cleared by Savefile and by missing sections, decides the final outcome.
Imports System.Xml
Imports ADODB
Imports FlexCell
Public Class ZT_TZSMUpdateTender
    ''' <summary>
    ''' Set to True at the start of each update. Savefile and the section imports only ever clear
    ''' it, so one failure anywhere marks the whole run as failed.
    ''' </summary>
    Dim mysuccess As Boolean
    ''' <summary>
    ''' This copies the current project file to AOutPath. The old path is kept before Stpath is
    ''' switched, so the load reads the old file and the save writes the new one. A failed copy
    ''' restores Stpath, clears mysuccess and stops the update.
    ''' </summary>
    Public Sub Savefile(ByVal AOutPath As String)
        ' The handler covers every step below, so an error raised by CLBCGC.baocun also lands in
        ' SaveFailed and puts the old path back, even though the XML file at AOutPath has already
        ' been written.
        On Error GoTo SaveFailed
        Dim xmlDoc As New XmlDocument
        Dim atestpath As String
        atestpath = Stpath
        UpdateTenderfrm.Label2.Text = "新建投标项目..."
        Stpath = AOutPath
        xmlDoc.Load(atestpath)
        xmlDoc.Save(Stpath)
        CLBCGC.baocun()
        UpdateTenderfrm.ProgressBar1.Value = 10
        Exit Sub
SaveFailed:
        Stpath = atestpath
        mysuccess = False
        MsgBox(Err.Description)

    End Sub
    Public Sub Button_Click()
        Dim i As Integer
        Dim j As Integer
        Dim tmpTenderGrid As New FlexCell.Grid

        Dim ZBFilePath As String
        Dim BDFilePath As String

        Dim PTnedGuid As String

        ' Only the tender file is checked for existence. The save path just has to be non-empty,
        ' because it is the target of the backup copy.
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
        ZBFilePath = UpdateTenderfrm.TextBox1.Text
        BDFilePath = UpdateTenderfrm.TextBox2.Text
        UpdateTenderfrm.ProgressBar1.Value = 0
        UpdateTenderfrm.Label2.Text = ""
        ' A missing section below clears mysuccess but the import carries on. After the backup, only
        ' the final message, the cleanup and closing the form depend on this flag.
        mysuccess = True
        initPath()
        UpdateTenderfrm.Label2.Text = "正在备份以前数据..."
        ' The backup is the only step that ends the update through mysuccess. Every later exit
        ' depends on a function's return value or on the ID check.
        Savefile(BDFilePath)
        If mysuccess = False Then Exit Sub
        UpdateTenderfrm.ProgressBar1.Value = 20
        tmpTenderGrid.Rows = 1
        tmpTenderGrid.Cols = 50
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                tmpTenderGrid.AddItem("", True)
                For j = 1 To .Cols - 1
                    tmpTenderGrid.Cell(i, j).Text = .Cell(i, j).Text
                    tmpTenderGrid.Cell(i, j).Tag = .Cell(i, j).Tag
                Next
            Next
        End With
        ' The tender file is copied only after the backup and snapshot exist, so any exit from
        ' here on leaves the backup file in place.
        FileCopy(ZBFilePath, ZT_TempPath)
        connectdatebase()
        PTnedGuid = GetTenderGuid()
        ' At this point ZT_PGuid still holds the ID of the project being updated. ImportTenderFile
        ' overwrites it, but only after this check. A mismatch leaves GridM untouched.
        If PTnedGuid <> ZT_PGuid Then
            MsgBox("标底文件并非出自同一标底，请重新导入组价！")
            Closeconnectdatebase()
            Exit Sub
        End If
        UpdateTenderfrm.Label2.Text = "正在导入项目划分表 ..."
        UpdateTenderfrm.ProgressBar1.Value = 20
        ' A False return, meaning a missing project row, missing version info or a different area
        ' ID, stops the update before GridM is cleared.
        If Not ImportTenderFile() Then
            Closeconnectdatebase()
            Exit Sub
        End If
        YNCX = False
        cxjsing = True
        YNsrdeh = False
        ' Redraw stays off while the sections append rows. Keeping two rows leaves header row 0
        ' and row 1, which ImportManageNode tags as the root.
        FXMQD.GridM.AutoRedraw = False
        FXMQD.GridM.Rows = 2
        ImportManageNode()
        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."
        Dim PGuid As String
        ' Budget nodes are imported for spec types 1, 2 and 11 in that order. A missing management
        ' node shows a message and clears mysuccess, but the remaining types and sections still
        ' import.
        PGuid = GetGuidByAtype(1)
        If PGuid <> "" Then
            ImportBudgetNode(PGuid, 1)
        Else
            MsgBox("建设工程管理节点不存在！")
            mysuccess = False
        End If
        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-机电设备及安装工程..."
        UpdateTenderfrm.ProgressBar1.Value = 30
        PGuid = GetGuidByAtype(2)
        If PGuid <> "" Then
            ImportBudgetNode(PGuid, 2)
        Else
            MsgBox("机电设备及安装工程管理节点不存在！")
            mysuccess = False
        End If
        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-金属结构设备及安装工程..."
        UpdateTenderfrm.ProgressBar1.Value = 40
        PGuid = GetGuidByAtype(11)
        If PGuid <> "" Then
            ImportBudgetNode(PGuid, 11)
        Else
            MsgBox("金属结构设备及安装工程管理节点不存在！")
            mysuccess = False
        End If
        UpdateTenderfrm.Label2.Text = "正在导入施工临时工程清单表..."
        UpdateTenderfrm.ProgressBar1.Value = 50
        ' Each section appends with AddItem, so this call order fixes the top-down order of
        ' sections in GridM.
        ImportMeasuresNode()
        UpdateTenderfrm.Label2.Text = "正在导入其他项目清单表..."
        UpdateTenderfrm.ProgressBar1.Value = 60
        ImportOtherNode()
        UpdateTenderfrm.Label2.Text = "正在导入其他专业表..."
        ImportOtherSpec()
        UpdateTenderfrm.Label2.Text = "正在导入招标材料要求表..."
        UpdateTenderfrm.ProgressBar1.Value = 70
        ' This works on FCLK.GRID1, not GridM.
        ImportBasicList()
        ' 投标文件信息
        xmxx()
        Getzbbzsm()
        UpdateTenderfrm.ProgressBar1.Value = 80
        ' The merge runs only after every section is in GridM, because SearchRowbyGuid scans the
        ' whole grid for matches.
        freshAmount()
        UpdateZjInfo(tmpTenderGrid)
        ' cxjsing and YNsrdeh are put back before XMQDJLS and Jllevel run.
        cxjsing = False
        YNsrdeh = True
        XMQDJLS()
        Jllevel()
        UpdateTenderfrm.ProgressBar1.Value = 90
        FXMQD.GridM.Refresh()
        UpdateTenderfrm.ProgressBar1.Value = 100
        ' On failure the partly imported GridM stays in place with redraw back on, and the form
        ' stays open. Success clears myAL and myhf, locks the grid, then closes and disposes the
        ' form.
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
            FXMQD.GridM.AutoRedraw = True
            UpdateTenderfrm.Label2.Text = "更新失败！"
            MsgBox("更新失败！")
        End If

        ' Reached on both outcomes. The early exits after connectdatebase, at the ID check and
        ' after ImportTenderFile, close the connection themselves.
        Closeconnectdatebase()

    End Sub
    ''' <summary>
    ''' Reads the first td_Project row through the shared RST using a static cursor (3) and a
    ''' read-only lock (1), which gives a usable RecordCount. RST is left open for the next caller
    ''' to close.
    ''' </summary>
    Function GetTenderGuid() As String
        Dim sql As String
        sql = "select * from td_Project  "
        If RST.State = 1 Then RST.Close()
        RST.Open(sql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            GetTenderGuid = RST("proj_ProjectID").Value.ToString
        Else
            MsgBox("招标文件项目信息不存在！")
            GetTenderGuid = ""
            Exit Function
        End If
    End Function
    ''' <summary>
    ''' Reports whether row IDs exist as column-2 tags in GridM. The import functions set that tag
    ''' to .Rows right after AddItem, which is the row index plus one; for example, the first
    ''' appended row, row 2, gets tag 3.
    ''' </summary>
    Function SearchRowIDExist(ByVal ARowID As String, ByVal Atype As Integer) As Boolean
        ' A blank ID string counts as existing. Any Atype other than 0 or 1 also falls through to
        ' True.
        If Trim(ARowID) = "" Then SearchRowIDExist = True : Exit Function
        Dim i As Integer
        Dim j As Integer
        Dim BErr As Boolean
        Dim DRowID() As String
        Dim RowID As Integer
        If Atype = 0 Then
            RowID = Val(ARowID)
        ElseIf Atype = 1 Then
            DRowID = Split(ARowID.Split(",").GetValue(0), "-")
        End If
        ' For Atype 1 every comma-separated entry must be found. With "3,7", tags containing 3 but
        ' not 7 give False. Matching uses Val, so surrounding text after the digits is ignored.
        DRowID = Split(ARowID, ",")
        With FXMQD.GridM
            If Atype = 0 Then
                BErr = False
                For i = 1 To .Rows - 1
                    ' The scan continues past a match; only whether some row matched matters.
                    If Val(.Cell(i, 2).Tag) = RowID Then
                        BErr = True
                    End If
                Next
                If Not BErr Then
                    SearchRowIDExist = False
                    Exit Function
                End If
            ElseIf Atype = 1 Then
                For j = 0 To DRowID.Length - 1
                    BErr = False
                    For i = 1 To .Rows - 1
                        If Val(.Cell(i, 2).Tag) = Val(DRowID(j)) Then
                            BErr = True
                        End If
                    Next
                    If Not BErr Then
                        SearchRowIDExist = False
                        Exit Function
                    End If
                Next
            End If
        End With
        SearchRowIDExist = True
    End Function
    ''' <summary>
    ''' This finds the first GridM row with the same column-1 GUID as snapshot row ARow (the
    ''' temporary-works root by its column-21 tag "4"). It copies that GUID into the column-3 tag
    ''' and brings back columns 38 and 40. The reference kind in column 23 and its link in the
    ''' column-15 tag are restored only if every row the link points at still exists. It returns
    ''' the GridM row index, or -1 when the GUID is gone.
    ''' </summary>
    Function SearchRowbyGuid(ByVal AGrid As Grid, ByVal ARow As Integer) As Integer
        Dim i As Integer
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                ' The second half of the Or ignores GUIDs. A snapshot row tagged "4" in column 21
                ' matches the first GridM row with that tag.
                If .Cell(i, 1).Tag = AGrid.Cell(ARow, 1).Tag Or (AGrid.Cell(ARow, 21).Tag = "4" And .Cell(i, 21).Tag = "4") Then
                    .Cell(i, 3).Tag = AGrid.Cell(ARow, 1).Tag
                    .Cell(i, 38).Text = AGrid.Cell(ARow, 38).Text
                    .Cell(i, 40).Text = AGrid.Cell(ARow, 40).Text
                    ' Columns 15 and 16 are taken from the snapshot only when the fresh import
                    ' left them empty, so a value from the tender file takes precedence.
                    If .Cell(i, 15).Text = "" Then .Cell(i, 15).Text = AGrid.Cell(ARow, 15).Text
                    If .Cell(i, 16).Text = "" Then .Cell(i, 16).Text = AGrid.Cell(ARow, 16).Text
                    If AGrid.Cell(ARow, 23).Text = "引用单价" Then
                        ' And does not short-circuit, so SearchRowIDExist runs even when the tag
                        ' is blank. It returns True for blank, so the outcome rests on the first
                        ' test.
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
                    SearchRowbyGuid = i
                    Exit Function
                End If
            Next
        End With
        SearchRowbyGuid = -1
    End Function
    ''' <summary>
    ''' Inserts a copy of snapshot row ARow as the last entry under GridM row ANewRow. The subtree
    ''' end is the first later row whose level tag is at or below ANewRow's. For example, if row 10
    ''' has level 2 and rows 11–13 have levels 3, 3, 2, the copy goes in at row 13. When no such row
    ''' exists, the copy is appended.
    ''' </summary>
    Sub InsertNewGridM(ByVal AGrid As Grid, ByVal Alevel As Integer, ByVal ANewRow As Integer, ByVal ARow As Integer)
        Dim i As Integer
        Dim MaxLevel As Integer
        Dim InsertRow As Integer
        Dim TmpT As String()
        ReDim TmpT(0 To 20)
        With FXMQD.GridM
            MaxLevel = .Cell(ANewRow, 5).Tag
            InsertRow = .Rows
            For i = ANewRow + 1 To .Rows - 1
                ' Earlier copies get level MaxLevel + Alevel, which is deeper than MaxLevel, so
                ' they are skipped here. Several copies under one parent therefore keep their
                ' snapshot order.
                If Val(.Cell(i, 5).Tag) <= MaxLevel Then InsertRow = i : Exit For
            Next
            If InsertRow = .Rows Then
                .AddItem("", True)
            Else
                .InsertRow(InsertRow, 1)
            End If
            For i = 1 To .Cols - 1
                .Cell(InsertRow, i).Text = AGrid.Cell(ARow, i).Text
                .Cell(InsertRow, i).Tag = AGrid.Cell(ARow, i).Tag
            Next
            ' Clearing the GUID and the tags in columns 20–22 keeps the copy from carrying the
            ' identity of the snapshot row it came from.
            .Cell(InsertRow, 1).Tag = ""
            .Cell(InsertRow, 20).Tag = ""
            .Cell(InsertRow, 21).Tag = ""
            .Cell(InsertRow, 22).Tag = ""
            .Cell(InsertRow, 5).Tag = MaxLevel + Alevel
        End With

    End Sub
    ''' <summary>
    ''' Walks the snapshot top-down. A row with a GUID and column-20 tag "1" is looked up in GridM,
    ''' and its match becomes FartherRow for the rows after it. Other rows are re-inserted under
    ''' that match only if they sit exactly one level below it. Example: a level-2 node found at
    ''' GridM row 8, followed by rows of levels 3, 3 and 4: both level-3 rows are inserted under row
    ''' 8, and the level-4 row is dropped.
    ''' </summary>
    Function UpdateZjInfo(ByVal AGrid As Grid) As Boolean
        Dim i As Integer
        Dim l As Integer
        Dim m As Integer
        Dim n As Integer
        Dim o As Integer
        Dim parentlevel(0 To 20) As Integer
        Dim FartherRow As Integer
        Dim level As Integer
        Dim lastlevel As Integer
        Dim lasti() As Integer
        ReDim lasti(0 To 20)
        lastlevel = -1
        ' Starting at 0 means rows before the first GUID row pass the FartherRow <> -1 test but
        ' fail FartherRow > 0, so they are never inserted.
        FartherRow = 0
        With AGrid
            For i = 0 To 19
                parentlevel(i) = -1
                lasti(i) = -1
            Next
            For i = 1 To .Rows - 1
                level = .Cell(i, 5).Tag
                If .Cell(i, 1).Tag <> "" And .Cell(i, 20).Tag = "1" Then
                    FartherRow = SearchRowbyGuid(AGrid, i)
                    lastlevel = .Cell(i, 5).Tag
                    lasti(lastlevel) = i
                    ' When the GUID is gone, FartherRow stays -1. The rows under that node are
                    ' then skipped until the next GUID row resets it.
                    If FartherRow = -1 Then
                        For m = lastlevel To 19
                            parentlevel(m) = -1
                        Next
                    End If
                ElseIf FartherRow <> -1 Then
                    If i <> 1 AndAlso lastlevel <> -1 And FartherRow > 0 And level = lastlevel + 1 Then
                        InsertNewGridM(AGrid, 1, FartherRow, i)
                    End If
                End If

            Next
        End With
    End Function
    ''' <summary>
    ''' This always returns True. A missing root shows a message and clears mysuccess.
    ''' </summary>
    Function ImportManageNode() As Boolean
        Dim sql As String
        ' Only the first mano_Type = 1 record is used.
        sql = "select * from td_ManageNode  where mano_Type=1"
        If RST.State = 1 Then RST.Close()
        RST.Open(sql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            With FXMQD.GridM
                ' Writes into row 1, which is the row kept when Button_Click cut GridM back to two
                ' rows.
                .Cell(1, 1).Tag = RST("mano_ManageNodeID").Value.ToString       'guid
                .Cell(1, 20).Tag = 1  '是否永久节点
                .Cell(1, 22).Tag = 1
            End With
        Else
            MsgBox("招标文件管理节点不正确！（缺少专业节点）")
            mysuccess = False
        End If
        RST.Close()
        Return True
    End Function
    ''' <summary>
    ''' Loads the tender file's header data in three steps: the file version, if present, into
    ''' ZT_ZBVersion; the project ID into ZT_PGuid and the project name into FrmMAIN.Grid8; and then
    ''' the area check against ZT_AreaID.
    ''' </summary>
    Function ImportTenderFile() As Boolean
        Dim sql As String
        Dim atemprow As Integer
        sql = "select * from TenderFile  "
        If RST.State = 1 Then RST.Close()
        RST.Open(sql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ZT_ZBVersion = RST("FileVersion").Value.ToString
        End If
        RST.Close()
        sql = "select * from td_Project  "
        If RST.State = 1 Then RST.Close()
        RST.Open(sql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ZT_PGuid = RST("proj_ProjectID").Value.ToString
            ' GetPRowbyCode returning -1 means the grid has no row with that code, and the name is
            ' then not shown.
            atemprow = GetPRowbyCode("GCMC")
            If atemprow > -1 Then
                FrmMAIN.Grid8.Cell(atemprow, 2).Text = RST("proj_Name").Value.ToString
            End If
        Else
            MsgBox("招标文件项目信息不存在！")
            Return False
        End If
        sql = "select * from td_VerInfo"
        If RST.State = 1 Then RST.Close()
        RST.Open(sql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ' ZT_PGuid is already overwritten here, so a False return for an area mismatch still
            ' leaves it holding the tender file's ID. Both sides are trimmed before comparing.
            If Trim(ZT_AreaID) <> Trim(RST("vein_AreaID").Value.ToString) Then
                MsgBox("模板与招标文件地区不一致！（模板地区ID:" & ZT_AreaID & ";招标文件地区ID:" & RST("vein_AreaID").Value.ToString & "）")
                Return False
            End If
        Else
            MsgBox("版本控制信息不存在！")
            Return False
        End If
        RST.Close()
        Return True
    End Function

    Function GetGuidByAtype(ByVal ASpecType As Integer) As String
        Dim sql As String
        ' The spec type is an Integer, so it is concatenated without quotes. Only the first
        ' matching node is returned, and "" means none was found.
        sql = "select * from td_ManageNode  where mano_SpecType= " & ASpecType
        If RST.State = 1 Then RST.Close()
        RST.Open(sql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            GetGuidByAtype = RST("mano_ManageNodeID").Value.ToString
        Else
            GetGuidByAtype = ""
        End If
    End Function
    ''' <summary>
    ''' Appends two empty rows one level below ALevel.
    ''' </summary>
    Sub AddNullRow(ByVal ALevel As Integer)
        Dim i As Integer
        With FXMQD.GridM
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
        End With
    End Sub
    ''' <summary>
    ''' Uses its own recordset, so the shared RST stays free. Sorting by IdxCode ascending puts a
    ''' parent before its children, because "001" sorts ahead of "001001".
    ''' </summary>
    Function ImportBudgetNode(ByVal AGuid As String, ByRef AType As Integer) As Boolean
        Dim sql As String
        Dim rst As New ADODB.Recordset
        Dim BLevel As Integer
        ' Single quotes in the GUID are doubled so it stays inside the SQL string literal.
        sql = "select * from td_BudgetNode  where buno_ManageNodeID='" & Replace(AGuid, "'", "''") & "' order by buno_IdxCode asc"
        If rst.State = 1 Then rst.Close()
        rst.Open(sql, CNN, ADODB.CursorTypeEnum.adOpenUnspecified, ADODB.LockTypeEnum.adLockUnspecified)
        Do While rst.EOF <> True
            With FXMQD.GridM
                ' Every three characters of IdxCode add one level, plus one: "001" gives 2 and
                ' "001002" gives 3. Row 1 stays the root at level 1.
                BLevel = Int(rst("buno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                ' The section root takes the management node's GUID and the AType tag, which is
                ' how SearchRowbyGuid matches it to the root of the same section from an earlier
                ' import.
                If rst("buno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = rst("buno_ManageNodeID").Value.ToString    'guid
                    .Cell(.Rows - 1, 21).Tag = AType    '类型
                Else
                    .Cell(.Rows - 1, 1).Tag = rst("buno_BudgetNodeID").Value.ToString    'guid
                End If
                ' This is the row index plus one, the value that SearchRowIDExist compares
                ' against.
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = BLevel
                .Cell(.Rows - 1, 10).Tag = "True"            'index值
                .Cell(.Rows - 1, 20).Tag = 1  '是否永久节点
                .Cell(.Rows - 1, 22).Tag = 1  '是否新建节点
                .Cell(.Rows - 1, 3).Text = rst("buno_Idx").Value.ToString    'Idx
                .Cell(.Rows - 1, 5).Text = rst("buno_Code").Value.ToString    'Code
                .Cell(.Rows - 1, 6).Text = rst("buno_Name").Value.ToString    'Name
                .Cell(.Rows - 1, 7).Text = rst("buno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = rst("buno_Unit").Value.ToString    'Unit
                .Cell(.Rows - 1, 19).Text = rst("buno_JobContent").Value.ToString
                If rst("buno_Type").Value.ToString = "2" Then
                    ' Quantities are filled only for buno_Type "2". A null amount leaves the cell
                    ' empty, and anything else passes through Val.
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(rst("buno_Amount").Value), "", Val(rst("buno_Amount").Value).ToString)    'PQty
                End If
                If rst("buno_BudgetType").Value.ToString = "1" Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    If Not IsDBNull(rst("buno_BidPriceHyder").Value) Then
                        If Val(rst("buno_BidPriceHyder").Value) <> 0 Then
                            .Cell(.Rows - 1, 15).Text = rst("buno_BidPriceHyder").Value.ToString 'BidPrice
                        End If
                    End If
                    ' A null or zero equipment price jumps past the copy, leaving column 16 empty.
                    If IsDBNull(rst("buno_EquPriceHyder").Value) Then GoTo L0
                    If Val(rst("buno_EquPriceHyder").Value) = 0 Then GoTo L0
                    .Cell(.Rows - 1, 16).Text = rst("buno_EquPriceHyder").Value.ToString 'pricE3
L0:
                End If
                .Cell(.Rows - 1, 20).Text = rst("buno_Memo").Value.ToString 'Memo
                .Cell(.Rows - 1, 48).Text = rst("buno_PonitBill").Value.ToString '分部起点控制计量
            End With
            rst.MoveNext()
        Loop
        rst.Close()
        Return True
    End Function
    Function ImportMeasuresNode() As Boolean
        Dim sql As String
        Dim rst As New ADODB.Recordset
        Dim BLevel As Integer
        sql = "select * from td_MeasuresNode   order by meno_IdxCode asc"
        If rst.State = 1 Then rst.Close()
        rst.Open(sql, CNN, ADODB.CursorTypeEnum.adOpenUnspecified, ADODB.LockTypeEnum.adLockUnspecified)
        Do While rst.EOF <> True
            With FXMQD.GridM
                ' Uses the same level scheme as ImportBudgetNode: length divided by three, plus
                ' one.
                BLevel = Int(rst("meno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                If rst("meno_IdxCode").Value.ToString = "001" Then
                    ' The temporary-works root gets a new GUID on every import, so SearchRowbyGuid
                    ' matches it to the root of an earlier import by its column-21 tag "4".
                    .Cell(.Rows - 1, 1).Tag = System.Guid.NewGuid().ToString.ToUpper     'guid
                    .Cell(.Rows - 1, 21).Tag = "4"    '类型
                Else
                    .Cell(.Rows - 1, 1).Tag = rst("meno_MeasuresNodeID").Value.ToString    'guid
                End If
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = BLevel
                .Cell(.Rows - 1, 10).Tag = "True"            'index值
                ' The column-17 tag ends up as "upper,lower", with a zero side left blank. For
                ' example, 120 and 0 give "120,", and 0 and 80 give ",80".
                If Val(rst("meno_BidPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = rst("meno_BidPriceHyder").Value.ToString    'BidPriceHyder
                End If
                If Val(rst("meno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & rst("meno_BidPriceUnder").Value.ToString  'BidPriceUnder
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","  'BidPriceUnder
                End If
                .Cell(.Rows - 1, 20).Tag = 1  '是否永久节点
                .Cell(.Rows - 1, 22).Tag = 1  '是否新建节点
                .Cell(.Rows - 1, 3).Text = rst("meno_Idx").Value.ToString    'Idx
                .Cell(.Rows - 1, 5).Text = rst("meno_Code").Value.ToString    'Code
                .Cell(.Rows - 1, 6).Text = rst("meno_Name").Value.ToString    'Name
                .Cell(.Rows - 1, 7).Text = rst("meno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = rst("meno_Unit").Value.ToString    'Unit
                .Cell(.Rows - 1, 19).Text = rst("meno_JobContent").Value.ToString
                If rst("meno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(rst("meno_Amount").Value), "", Val(rst("meno_Amount").Value).ToString)    'PQty
                End If
                .Cell(.Rows - 1, 20).Text = rst("meno_Memo").Value.ToString 'Memo

            End With
            rst.MoveNext()
        Loop
        rst.Close()
        Return True
    End Function
    Function ImportOtherNode() As Boolean
        Dim sql As String
        Dim rst As New ADODB.Recordset
        Dim BLevel As Integer
        sql = "select * from td_OtherNode   order by otno_IdxCode asc"
        If rst.State = 1 Then rst.Close()
        rst.Open(sql, CNN, ADODB.CursorTypeEnum.adOpenUnspecified, ADODB.LockTypeEnum.adLockUnspecified)
        Do While rst.EOF <> True
            ' The "001" root record is skipped, and both branches advance the recordset. That
            ' keeps the loop from stalling.
            If rst("otno_IdxCode").Value.ToString = "001" Then
                rst.MoveNext()
            Else
                With FXMQD.GridM
                    ' Unlike the other sections there is no +1 here, so "001001" gives level 2.
                    ' These rows sit directly under row 1, at the level the other sections use for
                    ' their roots.
                    BLevel = Int(rst("otno_IdxCode").Value.ToString.Length / 3)
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Tag = rst("otno_OtherNodeID").Value.ToString    'guid
                    .Cell(.Rows - 1, 21).Tag = Val(rst("otno_Type").Value)    '类型
                    .Cell(.Rows - 1, 2).Tag = .Rows
                    .Cell(.Rows - 1, 5).Tag = BLevel
                    .Cell(.Rows - 1, 10).Tag = "True"            'index值
                    .Cell(.Rows - 1, 20).Tag = 1  '是否永久节点
                    .Cell(.Rows - 1, 22).Tag = 1  '是否新建节点
                    .Cell(.Rows - 1, 3).Text = rst("otno_Idx").Value.ToString    'Idx
                    .Cell(.Rows - 1, 6).Text = rst("otno_Name").Value.ToString    'Name
                    .Cell(.Rows - 1, 10).Text = rst("otno_Unit").Value.ToString    'Unit
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(rst("otno_Amount").Value), "", Val(rst("otno_Amount").Value).ToString)    'PQty
                    .Cell(.Rows - 1, 15).Text = rst("otno_Price").Value.ToString 'pricE3
                    .Cell(.Rows - 1, 17).Text = rst("otno_Total").Value.ToString 'pricE4
                    .Cell(.Rows - 1, 20).Text = rst("otno_Memo").Value.ToString 'Memo
                End With
                rst.MoveNext()
            End If
        Loop
        rst.Close()
        Return True
    End Function

    Function ImportOtherSpec() As Boolean
        Dim sql As String
        Dim rst As New ADODB.Recordset
        Dim BLevel As Integer
        sql = "select * from td_AWHLNode  order by ahno_IdxCode asc"
        If rst.State = 1 Then rst.Close()
        rst.Open(sql, CNN, ADODB.CursorTypeEnum.adOpenUnspecified, ADODB.LockTypeEnum.adLockUnspecified)
        Do While rst.EOF <> True
            With FXMQD.GridM
                ' The root takes the management node GUID and type tag 6, just as ImportBudgetNode
                ' tags its roots with AType.
                BLevel = Int(rst("ahno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                If rst("ahno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = rst("ahno_ManageNodeID").Value.ToString    'guid
                    .Cell(.Rows - 1, 21).Tag = 6    '类型
                    .Cell(.Rows - 1, 3).Text = rst("ahno_Idx").Value.ToString    'Idx
                Else
                    .Cell(.Rows - 1, 1).Tag = rst("ahno_AWHLNodeID").Value.ToString    'guid
                End If
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = BLevel
                .Cell(.Rows - 1, 10).Tag = "True"            'index值
                .Cell(.Rows - 1, 20).Tag = 1  '是否永久节点
                .Cell(.Rows - 1, 22).Tag = 1  '是否新建节点
                .Cell(.Rows - 1, 3).Text = rst("ahno_Idx").Value.ToString    'Idx
                .Cell(.Rows - 1, 5).Text = rst("ahno_Code").Value.ToString    'Code
                .Cell(.Rows - 1, 6).Text = rst("ahno_Name").Value.ToString    'Name
                .Cell(.Rows - 1, 10).Text = rst("ahno_Unit").Value.ToString    'Unit
                .Cell(.Rows - 1, 12).Text = IIf(IsDBNull(rst("ahno_Amount").Value), "", Val(rst("ahno_Amount").Value))    'PQty
                .Cell(.Rows - 1, 15).Text = rst("ahno_Price").Value.ToString 'pricE3
                .Cell(.Rows - 1, 17).Text = rst("ahno_Total").Value.ToString 'pricE4
                ' Any non-null BidPriceHyder marks the row and replaces the price, even a zero.
                ' ImportBudgetNode, by contrast, ignores zero.
                If Not IsDBNull(rst("ahno_BidPriceHyder").Value) Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    .Cell(.Rows - 1, 15).Text = rst("ahno_BidPriceHyder").Value.ToString 'pricE3
                    .Cell(.Rows - 1, 17).Text = rst("ahno_Total").Value.ToString 'pricE4
                End If
                .Cell(.Rows - 1, 20).Text = rst("ahno_Memo").Value.ToString 'Memo

            End With
            rst.MoveNext()
        Loop
        rst.Close()
        Return True
    End Function
    ''' <summary>
    ''' Merges td_BasicList into FCLK.GRID1 by material code in column 1. The marker columns are
    ''' cleared on every row first, so only materials from this tender file end up marked.
    ''' </summary>
    Function ImportBasicList() As Boolean
        Dim sql As String
        Dim rst As New ADODB.Recordset
        Dim brow As Boolean
        sql = "select * from td_BasicList   "
        If rst.State = 1 Then rst.Close()
        Dim aBgrid As Grid
        aBgrid = FCLK.GRID1
        rst.Open(sql, CNN, ADODB.CursorTypeEnum.adOpenUnspecified, ADODB.LockTypeEnum.adLockUnspecified)
        With aBgrid
            For i = 1 To .Rows - 1
                .Cell(i, GRID_COL("暂定材料")).Text = ""
                .Cell(i, GRID_COL("招标材料GUID")).Text = ""
                .Locked = False
            Next
        End With
        Do While rst.EOF <> True
            brow = False
            With aBgrid
                .AutoRedraw = True
                .Refresh()
                For i = 1 To .Rows - 1
                    ' Every row carrying the code is updated and locked, not just the first. For
                    ' example, a code that appears on two rows updates both.
                    If .Cell(i, 1).Text = rst("bali_Code").Value.ToString Then
                        .Cell(i, 2).Text = rst("bali_Name").Value.ToString    'Text
                        .Cell(i, 3).Text = rst("bali_Spec").Value.ToString    'Mode
                        .Cell(i, 4).Text = rst("bali_Unit").Value.ToString    'Unit
                        .Cell(i, 8).Text = rst("bali_Price").Value.ToString    'price
                        If Val(rst("bali_PriceHyder").Value.ToString) <> 0 Then  'PriceHyder
                            .Cell(i, 7).Text = rst("bali_PriceHyder").Value.ToString
                        End If
                        .Cell(i, GRID_COL("备注")).Text = rst("bali_Memo").Value.ToString    'note
                        ' State "2" marks the material in the three columns that GRID_COL resolves
                        ' by name.
                        If rst("bali_State").Value.ToString = "2" Then
                            .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料"    'jincailibie
                            .Cell(i, GRID_COL("招标材料GUID")).Text = rst("bali_BasicListID").Value.ToString    'yjincailibie
                            .Cell(i, GRID_COL("主材")).Text = 1   'zhucai
                        End If
                        .Row(i).Locked = True
                        brow = True
                    End If
                Next
                ' A code not found in the grid gets a new row appended at the bottom.
                If brow = False Then
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Text = rst("bali_Code").Value.ToString    'Code
                    .Cell(.Rows - 1, 2).Text = rst("bali_Name").Value.ToString    'Text
                    .Cell(.Rows - 1, 3).Text = rst("bali_Spec").Value.ToString    'Mode
                    .Cell(.Rows - 1, 4).Text = rst("bali_Unit").Value.ToString    'Unit
                    .Cell(.Rows - 1, 8).Text = rst("bali_Price").Value.ToString    'price
                    If Val(rst("bali_PriceHyder").Value.ToString) <> 0 Then  'PriceHyder
                        .Cell(i, 7).Text = rst("bali_PriceHyder").Value.ToString
                    End If
                    .Cell(.Rows - 1, GRID_COL("备注")).Text = rst("bali_Memo").Value.ToString    'note
                    If rst("bali_State").Value.ToString = "2" Then
                        .Cell(.Rows - 1, GRID_COL("暂定材料")).Text = "暂定价材料"    'jincailibie
                        .Cell(.Rows - 1, GRID_COL("招标材料GUID")).Text = rst("bali_BasicListID").Value.ToString    'yjincailibie
                        .Cell(i, GRID_COL("主材")).Text = 1  'zhucai
                    End If
                    .Row(i).Locked = True
                End If

            End With
            rst.MoveNext()
        Loop
        aBgrid.AutoRedraw = True
        aBgrid.Refresh()
        aBgrid = Nothing
        rst.Close()

        Return True
    End Function
    Function Getxmxx(ByVal ASpecType As String) As String
        ' If the parameter row is missing, reading Value raises an error that Resume Next skips.
        ' The function then returns Nothing, which reads as an empty string.
        On Error Resume Next
        Dim sql As String
        sql = "select * from td_AuditPara  where aupa_ParaName= '" & Replace(ASpecType, "'", "''") & "'"
        If RST.State = 1 Then RST.Close()
        RST.Open(sql, CNN, 3, 1)
        Getxmxx = RST("aupa_ParaValue").Value
    End Function

    Sub xmxx()
        With FrmMAIN.GridZB
            .Cell(1, 3).Text = Getxmxx("BidPriceBudg")
            .Cell(2, 3).Text = Getxmxx("AQSCRate") & "%"
            ' The stored rate is divided by ten; for example, 25 displays as "2.5%".
            .Cell(3, 3).Text = Getxmxx("YQXRate") / 10 & "%"
            ' The values are converted implicitly from the returned objects. For example,
            ' AssurePrice 50 and ZRXRate 3 give 50 × 10000 × 3 / 100 / 10 = 1500.
            .Cell(4, 3).Text = Getxmxx("AssurePrice") * 10000 * Getxmxx("ZRXRate") / 100 / 10
        End With
    End Sub
    Function Getzbbzsm() As String
        ' Any error, such as an empty td_Project, is skipped, leaving the text box as it was.
        On Error Resume Next
        Dim sql As String
        sql = "select * from td_Project "
        If RST.State = 1 Then RST.Close()
        RST.Open(sql, CNN, 3, 1)
        FrmMAIN.RichTextBoxPrintCtrl1.Text = RST("Proj_Memo").Value.ToString
    End Function

End Class
