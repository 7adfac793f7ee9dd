' Updates an open tender project from a new tender file. The current project is first copied to a
' chosen path and the bill-of-quantities grid FXMQD.GridM is snapshotted. The tender archive is
' then unzipped and opened as a database, and the grid is rebuilt from its manage, budget,
' measures and other node tables, with materials going to FCLK.GRID1 and parameters and notes to
' FrmMAIN. UpdateZjInfo then carries the user's earlier pricing rows from the snapshot back under
' matching rows by GUID. The single-row queries share the RST recordset and the table imports use
' their own recordsets, all over CNN. The mysuccess field collects failures during the run and
' decides the final locking and message.
Imports FlexCell
Imports Microsoft.Win32
Imports System.Drawing.Color
Imports define
Imports ADODB
Imports RichTextBoxPrintCtrl
Imports System.Management
Public Class ZT_HZYHUpdateTender
    ''' <summary>
    ''' Shared failure flag for one update run. Button_Click sets it True, and Savefile,
    ''' ImportManageNode and a missing spec-type node set it False. Only a Savefile failure stops
    ''' the run at once; the others let the import continue and only change the final outcome.
    ''' </summary>
    Private mysuccess As Boolean
    ''' <summary>
    ''' Copies the current project file to AOutPath and switches Stpath to it, so baocun writes the
    ''' current data there. Stpath1 keeps the old path. A failed copy restores Stpath and clears
    ''' mysuccess, so the update stops.
    ''' </summary>
    Public Sub Savefile(ByVal AOutPath As String)
        ' Any error in Load, Save or baocun jumps to SaveFailed, and a file already written at
        ' AOutPath is left on disk.
        On Error GoTo SaveFailed
        Dim nhjl As New System.Xml.XmlDocument
        Stpath1 = Stpath
        UpdateTenderfrm.Label2.Text = "新建投标项目..."
        Stpath = AOutPath
        nhjl.Load(Stpath1)
        nhjl.Save(Stpath)
        CLBCGC.baocun()
        UpdateTenderfrm.ProgressBar1.Value = 10
        Exit Sub
SaveFailed:
        Stpath = Stpath1
        mysuccess = False
        MsgBox(Err.Description)
    End Sub
    Public Sub Button_Click()
        Dim i, j As Integer
        Dim ZBFilePW As String
        Dim AGrid As New FlexCell.Grid
        ' TextBox1 must name an existing tender file and TextBox2 a non-empty save path; if either
        ' check fails, the method returns before any state is touched.
        If Not My.Computer.FileSystem.FileExists(UpdateTenderfrm.TextBox1.Text) Then
            MsgBox("选择招标文件！")
            UpdateTenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        If UpdateTenderfrm.TextBox2.Text = "" Then
            MsgBox("选择工程文件保存路径！")
            UpdateTenderfrm.TextBox2.Focus()
            Exit Sub
        End If
        Dim APath As String, BPath As String
        APath = UpdateTenderfrm.TextBox1.Text
        BPath = UpdateTenderfrm.TextBox2.Text
        UpdateTenderfrm.ProgressBar1.Value = 0
        UpdateTenderfrm.Label2.Text = ""
        ' Reset at the start so a failure from an earlier run does not carry over; later steps
        ' only ever clear it.
        mysuccess = True
        '创建临时文件夹
        initPath()
        UpdateTenderfrm.Label2.Text = "正在备份以前数据..."
        ' From here on, an early exit leaves Stpath pointing at BPath, since only Savefile's own
        ' error handler restores it.
        Savefile(BPath)
        If mysuccess = False Then Exit Sub
        UpdateTenderfrm.ProgressBar1.Value = 20
        ' AGrid receives a copy of every GridM row's text and tag before GridM is cleared, and
        ' UpdateZjInfo later reads pricing rows from it. One AddItem per source row keeps the
        ' copy's row numbers equal to GridM's.
        AGrid.Rows = 1
        AGrid.Cols = 50
        Dim BGUID As String
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                AGrid.AddItem("", True)
                For j = 1 To .Cols - 1
                    AGrid.Cell(i, j).Text = .Cell(i, j).Text
                    AGrid.Cell(i, j).Tag = .Cell(i, j).Tag
                Next j
            Next i
        End With
        ' Unpacking happens before connectdatebase, so a failure here exits with no connection to
        ' close.
        If Not UnzipZTFile(APath, ZT_TempPath) Then
            MsgBox("解压失败！")
            Exit Sub
        End If
        connectdatebase()
        BGUID = GetTenderGuid()
        ' ZT_PGuid still holds the GUID from before this run, because ImportTenderFile only
        ' reassigns it afterwards. A tender from a different project is refused before any grid
        ' change.
        If ZT_PGuid <> BGUID Then
            MsgBox("标底文件并非出自同一标底，请重新导入组价！")
            Call Closeconnectdatebase()
            Exit Sub
        End If
        If Not ImportTenderFile() Then
            Call Closeconnectdatebase()
            Exit Sub
        End If
        ' cxjsing and YNsrdeh keep these values for the whole rebuild and are put back after
        ' UpdateZjInfo whatever the outcome.
        YNCX = False
        cxjsing = True
        YNsrdeh = False
        '输入数据
        FXMQD.GridM.AutoRedraw = False
        ' Keeps the header row and row 1. ImportManageNode writes row 1's tags, and every node
        ' import after it appends rows below.
        FXMQD.GridM.Rows = 2
        UpdateTenderfrm.Label2.Text = "正在导入项目划分表 ..."
        UpdateTenderfrm.ProgressBar1.Value = 20
        ImportManageNode()
        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."
        ' A missing spec-type node only marks the run failed; the remaining sections and tables
        ' are still imported.
        BGUID = GetGuidByAtype(1) '建设工程
        If BGUID <> "" Then
            ImportBudgetNode(BGUID, 1)
        Else
            MsgBox("建设工程管理节点不存在！")
            mysuccess = False
        End If
        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-机电设备及安装工程..."
        UpdateTenderfrm.ProgressBar1.Value = 30
        BGUID = GetGuidByAtype(2) '机电设备及安装工程
        If BGUID <> "" Then
            ImportBudgetNode(BGUID, 2)
        Else
            MsgBox("机电设备及安装工程管理节点不存在！")
            mysuccess = False
        End If
        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-金属结构设备及安装工程..."
        UpdateTenderfrm.ProgressBar1.Value = 40
        BGUID = GetGuidByAtype(11) '金属结构设备及安装工程
        If BGUID <> "" Then
            ImportBudgetNode(BGUID, 11)
        Else
            MsgBox("金属结构设备及安装工程管理节点不存在！")
            mysuccess = False
        End If
        UpdateTenderfrm.Label2.Text = "正在导入施工临时工程清单表..."
        UpdateTenderfrm.ProgressBar1.Value = 50
        ImportMeasuresNode()
        UpdateTenderfrm.Label2.Text = "正在导入其他项目清单表..."
        UpdateTenderfrm.ProgressBar1.Value = 60
        ImportOtherNode()
        UpdateTenderfrm.Label2.Text = "正在导入招标材料要求表..."
        UpdateTenderfrm.ProgressBar1.Value = 70
        ImportBasicList()
        xmxx()
        Getzbbzsm()
        UpdateTenderfrm.ProgressBar1.Value = 80
        Call freshAmount()
        ' Runs after freshAmount, so the restored pricing rows are already in GridM when XMQDJLS
        ' and Jllevel run.
        UpdateZjInfo(AGrid)
        cxjsing = False
        YNsrdeh = True
        XMQDJLS()
        Jllevel()
        UpdateTenderfrm.ProgressBar1.Value = 90
        FXMQD.GridM.Refresh()
        UpdateTenderfrm.ProgressBar1.Value = 100
        ' Grid locking and YNCX are restored only on success.
        If mysuccess Then
            myAL.Clear()
            myhf.Clear()
            '锁定可输项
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
        ' Reached on both branches, so the connection opened before the GUID check is closed after
        ' success or failure alike.
        Closeconnectdatebase()
    End Sub
    ''' <summary>
    ''' Reads the project GUID from the first td_Project record, or warns and returns an empty
    ''' string when the table has no rows. RST is left open, and the next helper closes it before
    ''' reuse.
    ''' </summary>
    Public Function GetTenderGuid() As String
        Dim BGUID As String, SQL As String
        SQL = "select * from td_Project  "
        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            BGUID = RST.Fields("proj_ProjectID").Value.ToString
        Else
            MsgBox("招标文件项目信息不存在！")
            BGUID = ""
        End If
        GetTenderGuid = BGUID
    End Function
    ''' <summary>
    ''' Checks that row IDs stored in a reference still name rows of the rebuilt GridM, comparing
    ''' them against the column 2 tags the import helpers set. A blank ID counts as present, and so
    ''' does any Atype other than 0 or 1.
    ''' </summary>
    Public Function SearchRowIDExist(ByVal ARowID As String, ByVal Atype As Integer) As Boolean
        Dim i, j As Integer, YNExit As Boolean
        Dim ARowIDList() As String, ARowIDR As Integer
        If Trim(ARowID) = "" Then
            SearchRowIDExist = True
            Exit Function
        End If
        '0-数字,1-编号,2-文字
        If Atype = 0 Then
            ARowIDR = Val(ARowID)
        ElseIf Atype = 1 Then
            ARowIDList = Split(ARowID.Split(",").GetValue(0), "-", , CompareMethod.Binary)
        End If
        ' This comma split is the list the Atype 1 loop uses.
        ARowIDList = Split(ARowID, ",", , CompareMethod.Binary)
        With FXMQD.GridM
            If Atype = 0 Then
                YNExit = False
                For i = 1 To .Rows - 1
                    ' Val on both sides makes the comparison numeric, so a tag of "7" matches an
                    ' ID of "7.0".
                    If Val(.Cell(i, 2).Tag) = ARowIDR Then
                        YNExit = True
                    End If
                Next i
                If Not YNExit Then
                    SearchRowIDExist = False
                    Exit Function
                End If
            ElseIf Atype = 1 Then
                ' Every entry must be found. For "12,30", a grid with a column 2 tag of 12 but
                ' none of 30 returns False.
                For j = 0 To ARowIDList.Length - 1
                    YNExit = False
                    For i = 1 To .Rows - 1
                        If Val(.Cell(i, 2).Tag) = Val(ARowIDList(j)) Then
                            YNExit = True
                        End If
                    Next i
                    If Not YNExit Then
                        SearchRowIDExist = False
                        Exit Function
                    End If
                Next j
            End If
        End With
        SearchRowIDExist = True
    End Function
    ''' <summary>
    ''' Returns the first GridM row whose column 1 tag equals the snapshot row's GUID (the
    ''' temporary-works root by its column 21 tag "4"), or -1. On a
    ''' match it copies columns 38 and 40. For 引用单价 and 引用基数 rows it restores the reference only
    ''' when the referenced row IDs still exist; otherwise the imported column 23 text and column 15
    ''' tag stay.
    ''' </summary>
    Public Function SearchRowbyGuid(ByVal AGrid As Grid, ByVal ARow As Integer) As Integer
        Dim i As Integer
        '条目号
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                If .Cell(i, 1).Tag = AGrid.Cell(ARow, 1).Tag Or (AGrid.Cell(ARow, 21).Tag = "4" And .Cell(i, 21).Tag = "4") Then
                    ' Column 3's tag on the new row records the snapshot GUID it was matched from.
                    .Cell(i, 3).Tag = AGrid.Cell(ARow, 1).Tag
                    .Cell(i, 38).Text = AGrid.Cell(ARow, 38).Text
                    .Cell(i, 40).Text = AGrid.Cell(ARow, 40).Text
                    ' Imported column 15 and 16 text wins; the snapshot's value fills in only when
                    ' the tender left the cell empty.
                    If .Cell(i, 15).Text = "" Then .Cell(i, 15).Text = AGrid.Cell(ARow, 15).Text
                    If .Cell(i, 16).Text = "" Then .Cell(i, 16).Text = AGrid.Cell(ARow, 16).Text
                    If AGrid.Cell(ARow, 23).Text = "引用单价" Then
                        If AGrid.Cell(ARow, 15).Tag <> "" And SearchRowIDExist(AGrid.Cell(ARow, 15).Tag, 0) Then
                            .Cell(i, 23).Text = AGrid.Cell(ARow, 23).Text
                            .Cell(i, 15).Tag = AGrid.Cell(ARow, 15).Tag
                        End If
                    ElseIf AGrid.Cell(ARow, 23).Text = "引用基数" Then
                        If AGrid.Cell(ARow, 15).Tag <> "" And SearchRowIDExist(AGrid.Cell(ARow, 15).Tag, 1) Then
                            .Cell(i, 23).Text = AGrid.Cell(ARow, 23).Text
                            .Cell(i, 15).Tag = AGrid.Cell(ARow, 15).Tag
                        End If
                    End If
                    SearchRowbyGuid = i : Exit Function
                End If
            Next i
        End With
        SearchRowbyGuid = -1
    End Function
    ''' <summary>
    ''' Copies one snapshot row from AGrid into GridM as the last row of ANewRow's subtree, Alevel
    ''' levels below ANewRow.
    ''' </summary>
    Public Sub InsertNewGridM(ByVal AGrid As Grid, ByVal Alevel As Integer, ByVal ANewRow As Integer, ByVal ARow As Integer)
        '在指定行插入组价信息
        Dim i, j, myi As Integer, MyIdxArr(0 To 20) As String
        With FXMQD.GridM
            ' j is the anchor's level, and the scan finds the first later row at the same or a
            ' shallower level, where the subtree ends. For an anchor at level 3 followed by rows
            ' at levels 4, 4 and 3, myi lands on the level-3 row, so the copy becomes the anchor's
            ' last child.
            j = .Cell(ANewRow, 5).Tag
            myi = .Rows
            For i = ANewRow + 1 To .Rows - 1
                If Val(.Cell(i, 5).Tag) <= j Then
                    myi = i
                    Exit For
                End If
            Next i
            ' No such row means the subtree runs to the end of the grid, so the copy is appended.
            If myi = .Rows Then
                .AddItem("", True)
            Else
                .InsertRow(myi, 1)
            End If
            For i = 1 To .Cols - 1
                .Cell(myi, i).Text = AGrid.Cell(ARow, i).Text
                .Cell(myi, i).Tag = AGrid.Cell(ARow, i).Tag
            Next i
            ' Clearing the column 1 and 21 tags keeps later SearchRowbyGuid calls from matching
            ' the copy by GUID or by the "4" root test. Columns 20 and 22 also lose the 1 the
            ' imports set on tender rows.
            .Cell(myi, 1).Tag = ""
            .Cell(myi, 20).Tag = ""
            .Cell(myi, 21).Tag = ""
            .Cell(myi, 22).Tag = ""
            ' Level is the anchor's level plus Alevel; UpdateZjInfo passes 1, so each copy sits
            ' one level under its anchor.
            .Cell(myi, 5).Tag = j + Alevel
        End With
    End Sub
    ''' <summary>
    ''' Walks the snapshot in order. Each row with a GUID and a column 20 tag of "1" is looked up in
    ''' the new grid, and the rows directly beneath it in the snapshot are copied under the matched
    ''' row. BTermNum holds the matched GridM row, or -1 when the tender no longer has it, and
    ''' CTermNum holds the snapshot row's level.
    ''' </summary>
    Public Function UpdateZjInfo(ByVal AGrid As Grid) As Boolean
        Dim i, j, BRow As Integer
        Dim LastLineNum(0 To 20) As Integer, BTermNum As Integer
        Dim CTLastLineNum(0 To 20) As Integer, CTermNum As Integer
        CTermNum = -1
        BTermNum = 0
        With AGrid
            For i = 0 To 19
                LastLineNum(i) = -1
                CTLastLineNum(i) = -1
            Next i
            For i = 1 To .Rows - 1
                BRow = .Cell(i, 5).Tag
                If .Cell(i, 1).Tag <> "" And .Cell(i, 20).Tag = "1" Then
                    BTermNum = SearchRowbyGuid(AGrid, i)
                    CTermNum = .Cell(i, 5).Tag
                    CTLastLineNum(CTermNum) = i
                    If BTermNum = -1 Then
                        For j = CTermNum To 19
                            LastLineNum(j) = -1
                        Next j
                    End If
                ElseIf BTermNum <> -1 AndAlso i <> 1 AndAlso (CTermNum <> -1 And BTermNum > 0 And BRow = CTermNum + 1) Then
                    ' BTermNum stays valid across repeated calls, because InsertNewGridM only
                    ' inserts rows after the anchor.
                    InsertNewGridM(AGrid, 1, BTermNum, i)
                End If
            Next i
        End With
    End Function
    ''' <summary>
    ''' Puts the tender's manage node (mano_Type 1) on row 1. A missing node is reported and fails
    ''' the update, and the function still returns True.
    ''' </summary>
    Public Function ImportManageNode() As Boolean
        Dim BGUID As String, SQL As String
        SQL = "select * from td_ManageNode  where mano_Type=1"
        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            With FXMQD.GridM
                .Cell(1, 1).Tag = RST.Fields("mano_ManageNodeID").Value.ToString
                .Cell(1, 20).Tag = 1
                .Cell(1, 22).Tag = 1
            End With
        Else
            MsgBox("招标文件管理节点不正确！（缺少专业节点）")
            mysuccess = False
        End If
        RST.Close()
        ImportManageNode = True
    End Function
    ''' <summary>
    ''' Loads tender header data: the file version into ZT_ZBVersion, the project GUID into
    ''' ZT_PGuid, and the project name into FrmMAIN.Grid8's GCMC row when that row exists. Returns
    ''' False after a message when there is no project record or when its trimmed area differs from
    ''' ZT_AreaID; on those paths RST stays open.
    ''' </summary>
    Public Function ImportTenderFile() As Boolean
        Dim SQL As String, aa As Integer
        SQL = "select * from TenderFile  "
        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString
        End If
        RST.Close()
        SQL = "select * from td_Project  "
        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString
            ' The name is written before the area check, so a rejected tender still leaves its
            ' name in Grid8.
            aa = GetPRowbyCode("GCMC")
            If aa > -1 Then FrmMAIN.Grid8.Cell(aa, 2).Text = RST.Fields("proj_Name").Value.ToString
            If Trim(ZT_AreaID) <> Trim(RST.Fields("proj_Area").Value.ToString) Then
                MsgBox("模板与招标文件地区不一致！（模板地区ID:" & ZT_AreaID & ";招标文件地区ID:" & RST.Fields("proj_Area").Value.ToString & "）")
                Return False
            End If
        Else
            MsgBox("招标文件项目信息不存在！")
            Return False
        End If
        RST.Close()
        ImportTenderFile = True
    End Function
    ''' <summary>
    ''' Returns the first td_ManageNode ID with the given mano_SpecType, or an empty string, which
    ''' Button_Click treats as a missing section.
    ''' </summary>
    Public Function GetGuidByAtype(ByVal ASpecType As Integer) As String
        Dim BGUID As String, SQL As String
        SQL = "select * from td_ManageNode  where mano_SpecType= " & ASpecType
        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            BGUID = RST.Fields("mano_ManageNodeID").Value.ToString
        Else
            BGUID = ""
        End If
        GetGuidByAtype = BGUID
    End Function
    ''' <summary>
    ''' Appends two empty rows one level below ALevel; only their column 5 level tag is set.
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
    ''' Appends the budget nodes of one manage node to GridM in buno_IdxCode order. The "001" root
    ''' row takes the manage node's ID as its GUID and gets AType in column 21, while every other
    ''' row uses its own budget node ID.
    ''' </summary>
    Public Function ImportBudgetNode(ByVal AGuid As String, ByRef AType As Integer) As Boolean
        Dim RSTB As New Recordset
        Dim BGUID As String, SQL As String
        Dim BLevel As Integer
        SQL = "select * from td_BudgetNode  where buno_ManageNodeID='" & Replace(AGuid, "'", "''") & "' order by buno_IdxCode asc"
        If RSTB.State = 1 Then RSTB.Close()
        RSTB.Open(SQL, CNN)
        While Not RSTB.EOF
            With FXMQD.GridM
                ' Level is the code length in groups of three, plus one: "001" gives 2 and
                ' "001002" gives 3.
                BLevel = Int(RSTB.Fields("buno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                If RSTB.Fields("buno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = RSTB.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = AType
                Else
                    .Cell(.Rows - 1, 1).Tag = RSTB.Fields("buno_BudgetNodeID").Value.ToString
                End If
                ' Column 2's tag is .Rows after AddItem, one more than the new row's index, so new
                ' row 10 gets 11; SearchRowIDExist checks references against these tags.
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = BLevel
                .Cell(.Rows - 1, 10).Tag = "True"
                ' Two sources can mark a row 暂定价项目: buno_IsPriceAnalysis of 1 and buno_BudgetType
                ' "1". Only the second also brings prices.
                If Val(RSTB.Fields("buno_IsPriceAnalysis").Value) = 1 Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                End If
                .Cell(.Rows - 1, 20).Tag = 1 '可输项
                .Cell(.Rows - 1, 22).Tag = 1 '可输项
                If RSTB.Fields("buno_Idx").Value.ToString <> "" Then
                    .Cell(.Rows - 1, 3).Text = RSTB.Fields("buno_Idx").Value.ToString
                Else
                    .Cell(.Rows - 1, 3).Text = "*"
                End If
                .Cell(.Rows - 1, 5).Text = RSTB.Fields("buno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RSTB.Fields("buno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = RSTB.Fields("buno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = RSTB.Fields("buno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = RSTB.Fields("buno_JobContent").Value.ToString
                If RSTB.Fields("buno_Type").Value.ToString = "2" Then
                    ' Quantity is shown only for buno_Type "2". Val normalises the stored number,
                    ' and a null gives an empty cell.
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(RSTB.Fields("buno_Amount").Value), "", CStr(Val(RSTB.Fields("buno_Amount").Value)))
                End If
                If RSTB.Fields("buno_BudgetType").Value.ToString = "1" Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    ' A null or zero price leaves columns 15 and 16 empty, which lets
                    ' SearchRowbyGuid fill them from the snapshot.
                    If IsDBNull(RSTB.Fields("buno_BidPriceHyder").Value) Then
                    ElseIf Val(RSTB.Fields("buno_BidPriceHyder").Value) <> 0 Then
                        .Cell(.Rows - 1, 15).Text = RSTB.Fields("buno_BidPriceHyder").Value.ToString
                    End If
                    If IsDBNull(RSTB.Fields("buno_EquPriceHyder").Value) Then
                    ElseIf Val(RSTB.Fields("buno_EquPriceHyder").Value) <> 0 Then
                        .Cell(.Rows - 1, 16).Text = RSTB.Fields("buno_EquPriceHyder").Value.ToString
                    End If
                End If
                .Cell(.Rows - 1, 20).Text = RSTB.Fields("buno_Memo").Value.ToString
                .Cell(.Rows - 1, 48).Text = RSTB.Fields("buno_PonitBill").Value.ToString
            End With
            RSTB.MoveNext()
        End While
        RSTB.Close()
        ImportBudgetNode = True
    End Function
    ''' <summary>
    ''' Appends the temporary-works nodes with the same level rule and column layout as the budget
    ''' nodes, but reads the whole table with no manage-node filter.
    ''' </summary>
    Public Function ImportMeasuresNode() As Boolean
        Dim RSTB As New Recordset
        Dim SQL As String
        Dim BLevel As Integer
        SQL = "select * from td_MeasuresNode   order by meno_IdxCode asc"
        If RSTB.State = 1 Then RSTB.Close()
        RSTB.Open(SQL, CNN)
        While Not RSTB.EOF
            With FXMQD.GridM
                BLevel = Int(RSTB.Fields("meno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                If RSTB.Fields("meno_IdxCode").Value.ToString = "001" Then
                    ' The root gets a new GUID on every import, so SearchRowbyGuid matches it by
                    ' its column 21 tag "4" instead.
                    .Cell(.Rows - 1, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                    .Cell(.Rows - 1, 21).Tag = "4" '其他
                Else
                    .Cell(.Rows - 1, 1).Tag = RSTB.Fields("meno_MeasuresNodeID").Value.ToString
                End If
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = BLevel
                .Cell(.Rows - 1, 10).Tag = "True"
                ' Column 17's tag packs both limits as "hyder,under", leaving a zero or empty side
                ' blank: 500 and 0 give "500,", and 0 and 300 give ",300".
                If Val(RSTB.Fields("meno_BidPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = RSTB.Fields("meno_BidPriceHyder").Value.ToString
                End If
                If Val(RSTB.Fields("meno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & RSTB.Fields("meno_BidPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If
                .Cell(.Rows - 1, 20).Tag = 1 '可输项
                .Cell(.Rows - 1, 22).Tag = 1 '可输项
                If RSTB.Fields("meno_Idx").Value.ToString <> "" Then
                    .Cell(.Rows - 1, 3).Text = RSTB.Fields("meno_Idx").Value.ToString
                Else
                    .Cell(.Rows - 1, 3).Text = "*"
                End If
                .Cell(.Rows - 1, 5).Text = RSTB.Fields("meno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RSTB.Fields("meno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = RSTB.Fields("meno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = RSTB.Fields("meno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = RSTB.Fields("meno_JobContent").Value.ToString
                If RSTB.Fields("meno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(RSTB.Fields("meno_Amount").Value), "", CStr(Val(RSTB.Fields("meno_Amount").Value)))
                End If
                .Cell(.Rows - 1, 20).Text = RSTB.Fields("meno_Memo").Value.ToString
            End With
            RSTB.MoveNext()
        End While
        RSTB.Close()
        ImportMeasuresNode = True
    End Function
    ''' <summary>
    ''' Appends the other-items nodes and skips their "001" root. Level here is code length divided
    ''' by three with no plus one, so "001002" gives 2, where the budget and measures imports would
    ''' give 3. Provisional price and total go into columns 15 and 17 as text.
    ''' </summary>
    Public Function ImportOtherNode() As Boolean
        Dim RSTB As New Recordset
        Dim SQL As String
        Dim BLevel As Integer
        SQL = "select * from td_OtherNode   order by otno_IdxCode asc"
        If RSTB.State = 1 Then RSTB.Close()
        RSTB.Open(SQL, CNN)
        While Not RSTB.EOF
            If RSTB.Fields("otno_IdxCode").Value.ToString = "001" Then '第一行已添加过
                RSTB.MoveNext()
            Else
                With FXMQD.GridM
                    BLevel = Int(RSTB.Fields("otno_IdxCode").Value.ToString.Length / 3)
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Tag = RSTB.Fields("otno_OtherNodeID").Value.ToString
                    ' Column 21's tag holds otno_Type as a number; SearchRowbyGuid's root test
                    ' looks for the value "4" in this column.
                    .Cell(.Rows - 1, 21).Tag = Val(RSTB.Fields("otno_Type").Value) '其他类型
                    .Cell(.Rows - 1, 2).Tag = .Rows
                    .Cell(.Rows - 1, 5).Tag = BLevel
                    .Cell(.Rows - 1, 10).Tag = "True"
                    .Cell(.Rows - 1, 20).Tag = 1 '可输项
                    .Cell(.Rows - 1, 22).Tag = 1 '可输项
                    If RSTB.Fields("otno_Idx").Value.ToString <> "" Then
                        .Cell(.Rows - 1, 3).Text = RSTB.Fields("otno_Idx").Value.ToString
                    Else
                        .Cell(.Rows - 1, 3).Text = "*"
                    End If
                    .Cell(.Rows - 1, 6).Text = RSTB.Fields("otno_Name").Value.ToString
                    .Cell(.Rows - 1, 10).Text = RSTB.Fields("otno_Unit").Value.ToString '单位
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(RSTB.Fields("otno_Amount").Value), "", CStr(Val(RSTB.Fields("otno_Amount").Value))) '工程量
                    .Cell(.Rows - 1, 15).Text = RSTB.Fields("otno_Price").Value.ToString '暂定单价
                    .Cell(.Rows - 1, 17).Text = RSTB.Fields("otno_Total").Value.ToString '暂定金额
                    .Cell(.Rows - 1, 20).Text = RSTB.Fields("otno_Memo").Value.ToString
                End With
                RSTB.MoveNext()
            End If
        End While
        RSTB.Close()
        ImportOtherNode = True
    End Function
    ''' <summary>
    ''' Merges the tender's material list into FCLK.GRID1, matching rows by code in column 1. The
    ''' 暂定材料 and 招标材料GUID columns are cleared on every row first, so only materials the tender marks
    ''' with bali_State "2" end up flagged.
    ''' </summary>
    Public Function ImportBasicList() As Boolean
        Dim YNFound As Boolean
        ' This local RST hides the shared recordset, so the shared one is not touched here.
        Dim RST As New Recordset
        Dim SQL As String
        SQL = "select * from td_BasicList   "
        If RST.State = 1 Then RST.Close()
        With FCLK.GRID1
            RST.Open(SQL, CNN)
            For i = 1 To .Rows - 1
                .Cell(i, GRID_COL("暂定材料")).Text = ""
                .Cell(i, GRID_COL("招标材料GUID")).Text = ""
                .Locked = False
            Next
            While Not RST.EOF
                YNFound = False
                .AutoRedraw = True
                .Refresh()
                ' Every row with the code is updated, not just the first, and each matched row is
                ' locked. A code with no match is appended as a new row.
                For i = 1 To .Rows - 1
                    If .Cell(i, 1).Text = RST.Fields("bali_Code").Value.ToString Then
                        .Cell(i, 2).Text = RST.Fields("bali_Name").Value.ToString
                        .Cell(i, 3).Text = RST.Fields("bali_Spec").Value.ToString
                        .Cell(i, 4).Text = RST.Fields("bali_Unit").Value.ToString
                        .Cell(i, 8).Text = RST.Fields("bali_Price").Value.ToString
                        ' A zero or empty bali_PriceHyder leaves column 7 as it was.
                        If Val(RST.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                            .Cell(i, 7).Text = RST.Fields("bali_PriceHyder").Value.ToString
                        End If
                        .Cell(i, GRID_COL("备注")).Text = RST.Fields("bali_Memo").Value.ToString
                        If RST.Fields("bali_State").Value.ToString = "2" Then
                            .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料"
                            .Cell(i, GRID_COL("招标材料GUID")).Text = RST.Fields("bali_BasicListID").Value.ToString
                            .Cell(i, GRID_COL("主材")).Text = 1
                        End If
                        .Row(i).Locked = True
                        YNFound = True
                    End If
                Next
                If Not YNFound Then
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Text = RST.Fields("bali_Code").Value.ToString
                    .Cell(.Rows - 1, 2).Text = RST.Fields("bali_Name").Value.ToString
                    .Cell(.Rows - 1, 3).Text = RST.Fields("bali_Spec").Value.ToString
                    .Cell(.Rows - 1, 4).Text = RST.Fields("bali_Unit").Value.ToString
                    .Cell(.Rows - 1, 8).Text = RST.Fields("bali_Price").Value.ToString
                    If Val(RST.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                        .Cell(i, 7).Text = RST.Fields("bali_PriceHyder").Value.ToString
                    End If
                    .Cell(.Rows - 1, GRID_COL("备注")).Text = RST.Fields("bali_Memo").Value.ToString
                    If RST.Fields("bali_State").Value.ToString = "2" Then
                        .Cell(.Rows - 1, GRID_COL("暂定材料")).Text = "暂定价材料"
                        .Cell(.Rows - 1, GRID_COL("招标材料GUID")).Text = RST.Fields("bali_BasicListID").Value.ToString
                        .Cell(i, GRID_COL("主材")).Text = 1
                    End If
                    .Row(i).Locked = True
                End If
                RST.MoveNext()
            End While
            .AutoRedraw = True
            .Refresh()
            RST.Close()
        End With
        ImportBasicList = True
    End Function
    ''' <summary>
    ''' Returns aupa_ParaValue for one td_AuditPara name. Under On Error Resume Next, a failed query
    ''' or a missing row skips the assignment and the function returns without a value.
    ''' </summary>
    Function Getxmxx(ByVal ASpecType As String) As String
        On Error Resume Next
        Dim SQL As String
        SQL = "select * from td_AuditPara  where aupa_ParaName= '" & Replace(ASpecType, "'", "''") & "'"
        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Getxmxx = RST.Fields("aupa_ParaValue").Value
    End Function
    ''' <summary>
    ''' Fills FrmMAIN.GridZB from audit parameters. YQXRate is divided by 10 before the percent
    ''' sign, so 15 shows as 1.5%. Row 4, column 3 is AssurePrice times ZRXRate times 10, so 2 and
    ''' 0.5 give 10.
    ''' </summary>
    Sub xmxx()
        With FrmMAIN.GridZB
            .Cell(1, 3).Text = Getxmxx("LimitPriceHigh")
            .Cell(1, 4).Text = "非竞争性费用：" & Getxmxx("NOCompPriceM1")
            .Cell(2, 3).Text = Getxmxx("AQSCRate") & "%"
            .Cell(3, 3).Text = Val(Getxmxx("YQXRate")) / 10 & "%"
            .Cell(4, 3).Text = Val(Getxmxx("AssurePrice")) * Val(Getxmxx("ZRXRate")) * 10
        End With
    End Sub
    ''' <summary>
    ''' Copies the first td_Project record's Proj_Memo into FrmMAIN.RichTextBoxPrintCtrl1. Under On
    ''' Error Resume Next, a missing record leaves the text box unchanged.
    ''' </summary>
    Public Function Getzbbzsm() As String
        On Error Resume Next
        Dim SQL As String
        Dim aaa As String
        SQL = "select * from td_Project "
        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        FrmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value.ToString
        Return aaa
    End Function
End Class
