' Rebuilds the project pricing grid FXMQD.GridM from an updated tender database while keeping the
' prices and rows the user already entered. Button_Click drives the whole run. It checks the
' inputs, backs up the current project to the chosen path through Savefile and snapshots GridM
' into a local grid. It then opens the tender copy, checks the project ID and region, and refills
' GridM with the manage, budget, measures and other nodes, the material grid and the info panels.
' UpdateZjInfo then walks the snapshot, using SearchRowbyGuid to carry old values onto rows with
' the same GUID and InsertNewGridM to re-add the user's own rows beneath them. Every query shares
' the global RST/CNN, so each helper closes RST before reopening it, and mysuccess gathers
' failures.
Imports ADODB
Imports FlexCell

Public Class ZT_ZjUpdateTender

    ''' <summary>
    ''' Outcome flag for one update run: Button_Click sets it, Savefile, ImportManageNode and
    ''' Button_Click clear it, and only Button_Click reads it.
    ''' </summary>
    Private mysuccess As Boolean

    Public Sub Savefile(ByVal AOutPath As String)
        ' A failed load or save restores Stpath, clears mysuccess and stops the update.
        On Error GoTo SaveFailed
        Dim oldDoc As New Xml.XmlDocument

        ' Stpath1 keeps the current path so that the error handler can put it back.
        Stpath1 = Stpath

        UpdateTenderfrm.Label2.Text = "新建投标项目..."

        ' From here on Stpath names the new file, and only the error branch switches it back.
        Stpath = AOutPath
        oldDoc.Load(Stpath1)
        oldDoc.Save(Stpath)
        CLBCGC.baocun()
        ' Progress 10 marks a finished backup; the caller reads mysuccess to tell success from the
        ' error branch.
        UpdateTenderfrm.ProgressBar1.Value = 10
        Exit Sub
SaveFailed:
        Stpath = Stpath1
        mysuccess = False
        MsgBox(Err.Description)

    End Sub



    Public Sub Button_Click()
        Dim rowindex As Integer   'Long型转换为Integer
        Dim colindex As Integer
        Dim Grid As New Grid

        ' Both inputs are checked before anything is changed, so an early exit leaves the project
        ' and GridM untouched.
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

        Dim StrTenderPath As String
        Dim StrSavePath As String

        StrTenderPath = UpdateTenderfrm.TextBox1.Text
        StrSavePath = UpdateTenderfrm.TextBox2.Text
        UpdateTenderfrm.ProgressBar1.Value = 0
        UpdateTenderfrm.Label2.Text = ""

        ' A missing spec node clears mysuccess but the import still runs to the end. After the
        ' backup, only the final message, lock and YNCX reset depend on it.
        mysuccess = True
        '重新导入所有节点
        Dim ZjTenderGuid As String

        InitPath()

        UpdateTenderfrm.Label2.Text = "正在备份以前数据..."
        Call Savefile(StrSavePath)
        ' A failed backup stops the run before GridM is touched, so the loaded project stays as it
        ' was.
        If mysuccess = False Then Exit Sub
        UpdateTenderfrm.ProgressBar1.Value = 20

        ' Snapshot of the current grid, taken before GridM is cut back to two rows below;
        ' UpdateZjInfo later reads old values and user rows only from this copy.
        Grid.Rows = 1
        Grid.Cols = 50

        Dim gridm As Grid
        gridm = FXMQD.GridM
        ' Grid starts with only row 0, so each AddItem creates row rowindex before its cells are
        ' filled; row 0 and column 0 are headers and are not copied.
        For rowindex = 1 To gridm.Rows - 1
            Grid.AddItem("", True)
            For colindex = 1 To gridm.Cols - 1
                Grid.Cell(rowindex, colindex).Text = gridm.Cell(rowindex, colindex).Text
                Grid.Cell(rowindex, colindex).Tag = gridm.Cell(rowindex, colindex).Tag
            Next
        Next
        gridm = Nothing

        FileCopy(StrTenderPath, ZT_TempPath)
        '后续操作有S_ZTconnectdate，所以需要重新连接一次
        connectdatebase()

        '检查更新的标底文件是否同一工程
        ZjTenderGuid = GetTenderGuid()
        ' ZT_PGuid still holds the loaded project's ID here; ImportTenderFile overwrites it, so
        ' this check has to run before it.
        If ZT_PGuid <> ZjTenderGuid Then
            MsgBox("标底文件并非出自同一标底，请重新导入组价！")
            ' Every early exit after connectdatebase closes the connection it opened.
            Closeconnectdatebase()
            Exit Sub
        End If

        UpdateTenderfrm.Label2.Text = "正在导入项目划分表 ..."
        UpdateTenderfrm.ProgressBar1.Value = 20
        ' Returning here leaves GridM as it was.
        If ImportTenderFile() = False Then
            Closeconnectdatebase()
            Exit Sub
        End If
        '防止project窗口关闭时弹出自动创建文件的窗口
        YNCX = False
        ' cxjsing and YNsrdeh are switched for the rebuild and switched back right after
        ' UpdateZjInfo.
        cxjsing = True
        YNsrdeh = False
        ' Redraw stays off while rows are appended and is turned back on in both final branches.
        FXMQD.GridM.AutoRedraw = False
        ' Keeps header row 0 and row 1, which ImportManageNode refills as the root; all other old
        ' rows now exist only in the snapshot.
        FXMQD.GridM.Rows = 2
        ImportManageNode()

        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."
        Dim AGuid As String
        ' Each importer appends to the end of GridM, so the sections appear in call order: spec
        ' types 1, 2 and 11, then measures and then other items.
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
        ImportMeasuresNode()

        UpdateTenderfrm.Label2.Text = "正在导入其他项目清单表..."
        UpdateTenderfrm.ProgressBar1.Value = 60
        ImportOtherNode()

        UpdateTenderfrm.Label2.Text = "正在导入招标材料要求表..."
        UpdateTenderfrm.ProgressBar1.Value = 70
        ImportBasicList()

        xmxx()
        '导入招标编制说明
        Getzbbzsm()

        UpdateTenderfrm.ProgressBar1.Value = 80

        freshAmount()
        ' Runs after all imports because SearchRowbyGuid and SearchRowIDExist search the complete
        ' new grid.
        UpdateZjInfo(Grid)
        cxjsing = False
        YNsrdeh = True

        XMQDJLS()
        Jllevel()

        UpdateTenderfrm.ProgressBar1.Value = 90

        FXMQD.GridM.Refresh()
        UpdateTenderfrm.ProgressBar1.Value = 100
        ' On failure the rebuilt rows stay in GridM, but the grid is not locked, YNCX stays False
        ' and the form stays open.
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
        Closeconnectdatebase()

    End Sub

    ''' <summary>
    ''' Reads the project ID of the first td_Project row through the shared RST. Cursor 3 with lock
    ''' 1 (static, read-only) makes RecordCount reliable. With no rows it warns and returns "".
    ''' </summary>
    Public Function GetTenderGuid() As String
        Dim StrSql As String
        StrSql = "select * from td_Project  "
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(StrSql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            GetTenderGuid = RST.Fields("proj_ProjectID").Value.ToString
        Else
            MsgBox("招标文件项目信息不存在！")
            GetTenderGuid = ""
        End If
    End Function


    Public Function SearchRowIDExist(ByVal ARowID As String, ByVal Atype As Integer) As Boolean
        ' Atype=0 处理单RowID，为1处理组RowID
        Dim StrRowIDs() As String
        Dim rowindex As Integer
        Dim stccl As Integer
        Dim mytemp As Boolean
        Dim GridM As Grid

        ' A blank reference counts as present, so a row without a reference never blocks the copy.
        If Trim(ARowID) = "" Then
            SearchRowIDExist = True
            Exit Function
        End If
        If Atype = 0 Then
            ' Single mode: Val turns the ID into a number that is compared with the column 2 tags.
            stccl = CInt(Val(ARowID))
        ElseIf Atype = 1 Then
            StrRowIDs = Split(ARowID.Split(",").GetValue(0), "-")
        End If
        ' List mode: the comma-separated items are checked one by one, and Val reads the leading
        ' number of each item.
        StrRowIDs = Split(ARowID, ",")
        GridM = FXMQD.GridM
        If Atype = 0 Then
            mytemp = False
            For rowindex = 1 To GridM.Rows - 1
                ' Column 2 tags are the row numbers that the importers stamped when each row was
                ' added.
                If Val(GridM.Cell(rowindex, 2).Tag) = stccl Then
                    mytemp = True
                End If
            Next
            If mytemp Then
            Else
                SearchRowIDExist = False
                Exit Function
            End If
        ElseIf Atype = 1 Then
            ' Every listed ID must be found; the first missing one returns False. An Atype other
            ' than 0 or 1 falls through and returns True.
            For stccl = 0 To StrRowIDs.Length - 1
                mytemp = False
                For rowindex = 1 To GridM.Rows - 1
                    If Val(GridM.Cell(rowindex, 2).Tag) = Val(StrRowIDs(stccl)) Then
                        mytemp = True
                    End If
                Next
                If mytemp Then
                Else
                    SearchRowIDExist = False
                    Exit Function
                End If
            Next
        End If
        GridM = Nothing
        SearchRowIDExist = True
    End Function

    '查找输入行在GridM中对应的行号，找不到返回-1
    Public Function SearchRowbyGuid(ByVal AGrid As Grid, ByVal ARow As Integer) As Integer
        Dim GridM As Grid
        Dim rowindex As Integer
        GridM = FXMQD.GridM
        For rowindex = 1 To GridM.Rows - 1
            ' The first row with the same col 1 GUID (the measures root by col 21 tag "4") wins.
            ' References ("引用单价" single row, "引用基数" list of rows) are copied only if
            ' SearchRowIDExist finds every referenced row in the new grid. Otherwise the new row
            ' keeps its imported mode.
            If GridM.Cell(rowindex, 1).Tag = AGrid.Cell(ARow, 1).Tag Or (AGrid.Cell(ARow, 21).Tag = "4" And GridM.Cell(rowindex, 21).Tag = "4") Then
                ' The column 3 tag records the GUID of the old row that was merged in. Columns 38
                ' and 40 are always overwritten. Columns 15 and 16 are taken from the old row only
                ' when the import left them empty, so a provisional price written by
                ' ImportBudgetNode is kept.
                GridM.Cell(rowindex, 3).Tag = AGrid.Cell(ARow, 1).Tag
                GridM.Cell(rowindex, 38).Text = AGrid.Cell(ARow, 38).Text
                GridM.Cell(rowindex, 40).Text = AGrid.Cell(ARow, 40).Text
                If GridM.Cell(rowindex, 15).Text = "" Then GridM.Cell(rowindex, 15).Text = AGrid.Cell(ARow, 15).Text
                If GridM.Cell(rowindex, 16).Text = "" Then GridM.Cell(rowindex, 16).Text = AGrid.Cell(ARow, 16).Text
                If AGrid.Cell(ARow, 23).Text = "引用单价" Then
                    If AGrid.Cell(ARow, 15).Tag <> "" And SearchRowIDExist(AGrid.Cell(ARow, 15).Tag, 0) = True Then
                        GridM.Cell(rowindex, 23).Text = AGrid.Cell(ARow, 23).Text
                        GridM.Cell(rowindex, 15).Tag = AGrid.Cell(ARow, 15).Tag
                    End If
                ElseIf AGrid.Cell(ARow, 23).Text = "引用基数" Then
                    If AGrid.Cell(ARow, 15).Tag <> "" And SearchRowIDExist(AGrid.Cell(ARow, 15).Tag, 1) = True Then
                        GridM.Cell(rowindex, 23).Text = AGrid.Cell(ARow, 23).Text
                        GridM.Cell(rowindex, 15).Tag = AGrid.Cell(ARow, 15).Tag
                    End If
                End If
                SearchRowbyGuid = rowindex
                Exit Function
            End If
        Next
        GridM = Nothing
        SearchRowbyGuid = -1
    End Function
    '插入新行
    Public Sub InsertNewGridM(ByVal AGrid As Grid, ByVal Alevel As Integer, ByVal ANewRow As Integer, ByVal ARow As Integer)
        Dim GridM As Grid
        Dim JJNumber(20) As String
        Dim mylevel As Integer
        Dim rowindex As Integer
        Dim Allindex As Integer

        GridM = FXMQD.GridM

        mylevel = GridM.Cell(ANewRow, 5).Tag

        ' The parent's subtree ends at the first later row whose level is not deeper than the
        ' parent's. For example, a parent at row 10, level 2, with rows 11-12 at level 3 and row
        ' 13 at level 2, gives Allindex 13. If no such row follows, the row is added at the end.
        Allindex = GridM.Rows
        For rowindex = ANewRow + 1 To GridM.Rows - 1
            If Val(GridM.Cell(rowindex, 5).Tag) <= mylevel Then
                Allindex = rowindex
                Exit For
            End If
        Next

        If Allindex = GridM.Rows Then
            GridM.AddItem("", True)
        Else
            GridM.InsertRow(Allindex, 1)
        End If

        For rowindex = 1 To GridM.Cols - 1
            GridM.Cell(Allindex, rowindex).Text = AGrid.Cell(ARow, rowindex).Text
            GridM.Cell(Allindex, rowindex).Tag = AGrid.Cell(ARow, rowindex).Tag
        Next

        ' The GUID and the import markers are cleared so that the copied row is not treated as a
        ' tender node in later runs; its level is set relative to the parent.
        GridM.Cell(Allindex, 1).Tag = ""
        GridM.Cell(Allindex, 20).Tag = ""
        GridM.Cell(Allindex, 21).Tag = ""
        GridM.Cell(Allindex, 22).Tag = ""
        GridM.Cell(Allindex, 5).Tag = mylevel + Alevel
        GridM = Nothing
    End Sub

    '导入工程
    Public Function UpdateZjInfo(ByVal AGrid As Grid) As Boolean
        Dim rowindex As Integer
        Dim i As Integer
        Dim j As Integer
        Dim jjnumber(20) As Integer
        Dim lastlevel As Integer
        Dim lastnewrownumber As Integer
        Dim lastoldrownumber(20) As Integer
        Dim templevel As Integer
        Dim GridM As Grid
        ' lastlevel -1 means no tender node has been seen yet, so user rows before the first
        ' tender node are never inserted.
        lastlevel = -1
        lastnewrownumber = 0
        GridM = AGrid
        For j = 0 To 19
            jjnumber(j) = -1
            lastoldrownumber(j) = -1
        Next

        '导入工程
        For rowindex = 1 To GridM.Rows - 1
            templevel = GridM.Cell(rowindex, 5).Tag
            ' Rows with a GUID and a column 20 tag of "1" are tender nodes. They are matched into
            ' the new grid and become the current parent for the rows that follow.
            If GridM.Cell(rowindex, 1).Tag <> "" And GridM.Cell(rowindex, 20).Tag = "1" Then
                lastnewrownumber = SearchRowbyGuid(AGrid, rowindex)
                lastlevel = GridM.Cell(rowindex, 5).Tag
                lastoldrownumber(lastlevel) = rowindex
                ' An unmatched tender node sets lastnewrownumber to -1, so the user rows under it
                ' are not carried over.
                If lastnewrownumber = -1 Then
                    For i = lastlevel To 19
                        jjnumber(i) = -1
                    Next
                End If
            Else
                If rowindex <> 1 Then
                    If lastlevel <> -1 Then
                        If lastnewrownumber > 0 Then
                            ' Only rows exactly one level below the last tender node are
                            ' re-inserted. With a node at level 3, its level-4 rows are copied and
                            ' level-5 rows are skipped by this loop.
                            If templevel = lastlevel + 1 Then InsertNewGridM(AGrid, 1, lastnewrownumber, rowindex)
                        End If
                    End If
                End If
            End If
        Next
        GridM = Nothing
    End Function

    Public Function ImportManageNode() As Boolean
        Dim StrSql As String
        Dim GridM As Grid
        ' The first mano_Type=1 record becomes row 1 of GridM. A missing record clears mysuccess,
        ' yet the function still returns True and the run goes on.
        StrSql = "select * from td_ManageNode  where mano_Type=1"
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(StrSql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            GridM = FXMQD.GridM
            GridM.Cell(1, 1).Tag = RST.Fields("mano_ManageNodeID").Value.ToString
            ' Tags 20 and 22 set to 1 mark the root as a tender node, the same way the other
            ' importers mark their rows.
            GridM.Cell(1, 20).Tag = 1
            GridM.Cell(1, 22).Tag = 1
            GridM = Nothing
        Else
            MsgBox("招标文件管理节点不正确！（缺少专业节点）")
            mysuccess = False
        End If
        RST.Close()
        Return True
    End Function

    Public Function ImportTenderFile() As Boolean
        Dim StrSql As String
        Dim AGridRow As Integer
        ' The version row is optional, but the project row and the matching region are required;
        ' either failure returns False and Button_Click stops before GridM is cut down.
        StrSql = "select * from TenderFile  "
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(StrSql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString
        End If
        RST.Close()
        StrSql = "select * from td_Project  "
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(StrSql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString
            ' The project name goes to Grid8 only when GetPRowbyCode finds the GCMC row, that is,
            ' when it returns more than -1.
            AGridRow = GetPRowbyCode("GCMC")
            If AGridRow > -1 Then FrmMAIN.Grid8.Cell(AGridRow, 2).Text = RST.Fields("proj_Name").Value.ToString
        Else
            MsgBox("招标文件项目信息不存在！")
            Return False
        End If
        StrSql = "select * from td_VerInfo"
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(StrSql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ' The tender's region ID must equal the template's ZT_AreaID after trimming both
            ' sides.
            If Trim(ZT_AreaID) <> Trim(RST.Fields("vein_AreaID").Value.ToString) Then
                MsgBox("模板与招标文件地区不一致！（模板地区ID:" & ZT_AreaID & ";招标文件地区ID:" & RST.Fields("vein_AreaID").Value.ToString & "）")
                Return False
            End If
        Else
            MsgBox("版本控制信息不存在！")
            Return False
        End If
        RST.Close()
        Return True
    End Function


    ''' <summary>
    ''' Returns the ID of the first manage node with the given spec type, or "" when there is none;
    ''' Button_Click treats "" as a missing section.
    ''' </summary>
    Public Function GetGuidByAtype(ByVal ASpecType As Integer) As String
        Dim StrSql As String
        StrSql = "select * from td_ManageNode  where mano_SpecType= " & ASpecType
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(StrSql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            GetGuidByAtype = RST.Fields("mano_ManageNodeID").Value.ToString
        Else
            GetGuidByAtype = ""
        End If
    End Function

    ''' <summary>
    ''' Appends two empty rows, each one level below ALevel.
    ''' </summary>
    Public Sub AddNullRow(ByVal ALevel As Integer)
        Dim GridM As Grid
        GridM = FXMQD.GridM
        GridM.AddItem("", True)
        GridM.Cell(GridM.Rows - 1, 5).Tag = ALevel + 1
        GridM.AddItem("", True)
        GridM.Cell(GridM.Rows - 1, 5).Tag = ALevel + 1
        GridM = Nothing
    End Sub

    ''' <summary>
    ''' Appends all budget nodes of one manage node in buno_IdxCode order. The -1 cursor and lock
    ''' values leave the provider defaults, so the loop walks the rows until EOF without using
    ''' RecordCount.
    ''' </summary>
    Public Function ImportBudgetNode(ByVal AGuid As String, ByRef AType As Integer) As Boolean
        Dim rsJ As New Recordset
        Dim GridM As Grid
        Dim StrSql As String
        Dim level As Integer
        StrSql = "select * from td_BudgetNode  where buno_ManageNodeID='" & Replace(AGuid, "'", "''") & "' order by buno_IdxCode asc"
        If rsJ.State = 1 Then
            rsJ.Close()
        End If
        rsJ.Open(StrSql, CNN, -1, -1)
        Do While Not rsJ.EOF
            GridM = FXMQD.GridM
            ' Each three-character block of the index code is one level, so "001" gives level 2
            ' and "001002" gives level 3.
            level = (Int(rsJ.Fields("buno_IdxCode").Value.ToString.Length / 3)) + 1
            GridM.AddItem("", True)
            ' The "001" root takes the manage node ID as its GUID, so it matches the snapshot row
            ' from the last import, and column 21 stores the spec type.
            If rsJ.Fields("buno_IdxCode").Value.ToString = "001" Then
                GridM.Cell(GridM.Rows - 1, 1).Tag = rsJ.Fields("buno_ManageNodeID").Value.ToString
                GridM.Cell(GridM.Rows - 1, 21).Tag = AType
            Else
                GridM.Cell(GridM.Rows - 1, 1).Tag = rsJ.Fields("buno_BudgetNodeID").Value.ToString
            End If
            ' After AddItem, Rows is the new row's index plus one; row 7 gets the tag 8.
            ' SearchRowIDExist matches references against these tags.
            GridM.Cell(GridM.Rows - 1, 2).Tag = GridM.Rows
            GridM.Cell(GridM.Rows - 1, 5).Tag = level
            GridM.Cell(GridM.Rows - 1, 10).Tag = "True"
            ' The column 17 tag collects four limits in the order bid upper, bid lower, equipment
            ' upper, equipment lower, and a zero value leaves its slot empty. For example, 100, 0,
            ' 50 and 0 give "100,,50,".
            If Val(rsJ.Fields("buno_BidPriceHyder").Value.ToString) <> 0 Then GridM.Cell(GridM.Rows - 1, 17).Tag = rsJ.Fields("buno_BidPriceHyder").Value.ToString
            If Val(rsJ.Fields("buno_BidPriceUnder").Value.ToString) <> 0 Then
                GridM.Cell(GridM.Rows - 1, 17).Tag = GridM.Cell(GridM.Rows - 1, 17).Tag & "," & rsJ.Fields("buno_BidPriceUnder").Value.ToString
            Else
                GridM.Cell(GridM.Rows - 1, 17).Tag = GridM.Cell(GridM.Rows - 1, 17).Tag & ","
            End If
            If Val(rsJ.Fields("buno_EquPriceHyder").Value.ToString) <> 0 Then
                GridM.Cell(GridM.Rows - 1, 17).Tag = GridM.Cell(GridM.Rows - 1, 17).Tag & "," & rsJ.Fields("buno_EquPriceHyder").Value.ToString
            Else
                GridM.Cell(GridM.Rows - 1, 17).Tag = GridM.Cell(GridM.Rows - 1, 17).Tag & ","
            End If
            If Val(rsJ.Fields("buno_EquPriceUnder").Value.ToString) <> 0 Then
                GridM.Cell(GridM.Rows - 1, 17).Tag = GridM.Cell(GridM.Rows - 1, 17).Tag & "," & rsJ.Fields("buno_EquPriceUnder").Value.ToString
            Else
                GridM.Cell(GridM.Rows - 1, 17).Tag = GridM.Cell(GridM.Rows - 1, 17).Tag & ","
            End If
            GridM.Cell(GridM.Rows - 1, 20).Tag = 1
            GridM.Cell(GridM.Rows - 1, 22).Tag = 1
            GridM.Cell(GridM.Rows - 1, 3).Text = rsJ.Fields("buno_Idx").Value.ToString         '序号
            GridM.Cell(GridM.Rows - 1, 5).Text = rsJ.Fields("buno_Code").Value.ToString        '子目编号
            GridM.Cell(GridM.Rows - 1, 6).Text = rsJ.Fields("buno_Name").Value.ToString        '工程或费用名称
            GridM.Cell(GridM.Rows - 1, 7).Text = rsJ.Fields("buno_JobIdentity").Value.ToString '工作内容
            GridM.Cell(GridM.Rows - 1, 10).Text = rsJ.Fields("buno_Unit").Value.ToString       '单位
            GridM.Cell(GridM.Rows - 1, 19).Text = rsJ.Fields("buno_JobContent").Value.ToString '工作内容
            If rsJ.Fields("buno_Type").Value.ToString = "2" Then
                ' Quantity is filled only when buno_Type is "2"; a null amount gives an empty
                ' cell.
                GridM.Cell(GridM.Rows - 1, 12).Text = If(IsDBNull(rsJ.Fields("buno_Amount").Value), "", CStr(Val(rsJ.Fields("buno_Amount").Value)))
            End If
            ' Budget type "1" marks a provisional price item whose upper bid and equipment prices
            ' go into columns 15 and 16. This way SearchRowbyGuid does not replace them with old
            ' prices.
            If rsJ.Fields("buno_BudgetType").Value.ToString = "1" Then
                GridM.Cell(GridM.Rows - 1, 23).Text = "暂定价项目"
                If Val(rsJ.Fields("buno_BidPriceHyder").Value) <> 0 Then GridM.Cell(GridM.Rows - 1, 15).Text = rsJ.Fields("buno_BidPriceHyder").Value.ToString
                If Val(rsJ.Fields("buno_EquPriceHyder").Value) <> 0 Then GridM.Cell(GridM.Rows - 1, 16).Text = rsJ.Fields("buno_EquPriceHyder").Value.ToString
            End If
            GridM.Cell(GridM.Rows - 1, 20).Text = rsJ.Fields("buno_Memo").Value.ToString       '备注
            GridM = Nothing
            rsJ.MoveNext()
        Loop
        rsJ.Close()
        Return True
    End Function

    ''' <summary>
    ''' Works like ImportBudgetNode, but the column 17 tag holds only the two bid limits, and the
    ''' root is tagged "4" in column 21 instead of taking a table ID.
    ''' </summary>
    Public Function ImportMeasuresNode() As Boolean
        Dim rsJ As New Recordset
        Dim GridM As Grid
        Dim StrSql As String
        Dim level As Integer
        StrSql = "select * from td_MeasuresNode   order by meno_IdxCode asc"
        If rsJ.State = 1 Then
            rsJ.Close()
        End If
        rsJ.Open(StrSql, CNN, -1, -1)
        Do While Not rsJ.EOF
            GridM = FXMQD.GridM
            level = (Int(rsJ.Fields("meno_IdxCode").Value.ToString.Length / 3)) + 1
            GridM.AddItem("", True)
            If rsJ.Fields("meno_IdxCode").Value.ToString = "001" Then
                ' The measures root gets a new random GUID on every run, so SearchRowbyGuid matches
                ' it by its col 21 tag "4". Its children keep their tender IDs.
                GridM.Cell(GridM.Rows - 1, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                GridM.Cell(GridM.Rows - 1, 21).Tag = "4"    '21列的值代表和自动获取节点Guid时的值对应
            Else
                GridM.Cell(GridM.Rows - 1, 1).Tag = rsJ.Fields("meno_MeasuresNodeID").Value.ToString  '节点GUID
            End If
            GridM.Cell(GridM.Rows - 1, 2).Tag = GridM.Rows '记录行序号
            GridM.Cell(GridM.Rows - 1, 5).Tag = level
            GridM.Cell(GridM.Rows - 1, 10).Tag = "True"
            ' With an upper limit of 80 and a lower limit of 0, the tag becomes "80,".
            If Val(rsJ.Fields("meno_BidPriceHyder").Value.ToString) <> 0 Then GridM.Cell(GridM.Rows - 1, 17).Tag = rsJ.Fields("meno_BidPriceHyder").Value.ToString
            If Val(rsJ.Fields("meno_BidPriceUnder").Value.ToString) <> 0 Then
                GridM.Cell(GridM.Rows - 1, 17).Tag = GridM.Cell(GridM.Rows - 1, 17).Tag & "," & rsJ.Fields("meno_BidPriceUnder").Value.ToString
            Else
                GridM.Cell(GridM.Rows - 1, 17).Tag = GridM.Cell(GridM.Rows - 1, 17).Tag & ","
            End If
            GridM.Cell(GridM.Rows - 1, 20).Tag = 1
            GridM.Cell(GridM.Rows - 1, 22).Tag = 1
            GridM.Cell(GridM.Rows - 1, 3).Text = rsJ.Fields("meno_Idx").Value.ToString            '序号
            GridM.Cell(GridM.Rows - 1, 5).Text = rsJ.Fields("meno_Code").Value.ToString           '子目编号
            GridM.Cell(GridM.Rows - 1, 6).Text = rsJ.Fields("meno_Name").Value.ToString           '工程或费用名称
            GridM.Cell(GridM.Rows - 1, 7).Text = rsJ.Fields("meno_JobIdentity").Value.ToString    '工作内容
            GridM.Cell(GridM.Rows - 1, 10).Text = rsJ.Fields("meno_Unit").Value.ToString          '单位
            GridM.Cell(GridM.Rows - 1, 19).Text = rsJ.Fields("meno_JobContent").Value.ToString    '工作内容
            If rsJ.Fields("meno_Type").Value.ToString = "2" Then
                GridM.Cell(GridM.Rows - 1, 12).Text = If(IsDBNull(rsJ.Fields("meno_Amount").Value), "", CStr(Val(rsJ.Fields("meno_Amount").Value)))   '数量
            End If
            GridM.Cell(GridM.Rows - 1, 20).Text = rsJ.Fields("meno_Memo").Value.ToString          '备注
            GridM = Nothing
            rsJ.MoveNext()
        Loop
        rsJ.Close()
        Return True
    End Function

    ''' <summary>
    ''' Other items have no price limits; every row gets its quantity, provisional unit price
    ''' (column 15) and provisional total (column 17 text). The root is tagged "5" in column 21 and
    ''' gets a fresh GUID on each run.
    ''' </summary>
    Public Function ImportOtherNode() As Boolean
        Dim rsJ As New Recordset
        Dim GridM As Grid
        Dim StrSql As String
        Dim level As Integer
        StrSql = "select * from td_OtherNode   order by otno_IdxCode asc"
        If rsJ.State = 1 Then
            rsJ.Close()
        End If
        rsJ.Open(StrSql, CNN, -1, -1)
        Do While Not rsJ.EOF
            GridM = FXMQD.GridM
            level = (Int(rsJ.Fields("otno_IdxCode").Value.ToString.Length / 3)) + 1
            GridM.AddItem("", True)
            If rsJ.Fields("otno_IdxCode").Value.ToString = "001" Then
                GridM.Cell(GridM.Rows - 1, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                GridM.Cell(GridM.Rows - 1, 21).Tag = "5"    '21列的值代表和自动获取节点Guid时的值对应
            Else
                GridM.Cell(GridM.Rows - 1, 1).Tag = rsJ.Fields("otno_OtherNodeID").Value.ToString  '节点GUID
            End If
            GridM.Cell(GridM.Rows - 1, 2).Tag = GridM.Rows '记录行序号
            GridM.Cell(GridM.Rows - 1, 5).Tag = level
            GridM.Cell(GridM.Rows - 1, 10).Tag = "True"
            GridM.Cell(GridM.Rows - 1, 20).Tag = 1
            GridM.Cell(GridM.Rows - 1, 22).Tag = 1
            GridM.Cell(GridM.Rows - 1, 3).Text = rsJ.Fields("otno_Idx").Value.ToString            '序号
            GridM.Cell(GridM.Rows - 1, 5).Text = rsJ.Fields("otno_Code").Value.ToString           '子目编号
            GridM.Cell(GridM.Rows - 1, 6).Text = rsJ.Fields("otno_Name").Value.ToString           '工程或费用名称
            GridM.Cell(GridM.Rows - 1, 10).Text = rsJ.Fields("otno_Unit").Value.ToString          '单位
            ' Unlike the budget and measures importers, the quantity is filled for every row; null
            ' still gives an empty cell.
            GridM.Cell(GridM.Rows - 1, 12).Text = If(IsDBNull(rsJ.Fields("otno_Amount").Value), "", CStr(Val(rsJ.Fields("otno_Amount").Value)))   '数量
            GridM.Cell(GridM.Rows - 1, 15).Text = rsJ.Fields("otno_Price").Value.ToString          '暂定单价
            GridM.Cell(GridM.Rows - 1, 17).Text = rsJ.Fields("otno_Total").Value.ToString          '暂定合价
            GridM.Cell(GridM.Rows - 1, 20).Text = rsJ.Fields("otno_Memo").Value.ToString          '备注
            GridM = Nothing
            rsJ.MoveNext()
        Loop
        rsJ.Close()
        Return True
    End Function


    ''' <summary>
    ''' Merges the tender material list into FCLK.GRID1 by material code, which is held in column 1.
    ''' </summary>
    Public Function ImportBasicList() As Boolean
        Dim rsJ As New Recordset
        Dim GridM2 As Grid
        Dim Aisfoud As Boolean        '是否能找到匹配数据，如果找到匹配数据，当前数量为基数为1，若为多条数据，则基数自动累加
        Dim StrSql As String

        StrSql = "select * from td_BasicList   "
        If rsJ.State = 1 Then
            rsJ.Close()
        End If
        GridM2 = FCLK.GRID1
        rsJ.Open(StrSql, CNN, -1, -1)
        ' The provisional-material markers are cleared on all rows and the grid unlocked once,
        ' before the records are matched.
        For i = 1 To GridM2.Rows - 1
            GridM2.Cell(i, GRID_COL("暂定材料")).Text = ""
            GridM2.Cell(i, GRID_COL("招标材料GUID")).Text = ""
            GridM2.Locked = False
        Next
        Do While Not rsJ.EOF
            Aisfoud = False

            GridM2.AutoRedraw = True
            GridM2.Refresh()

            For i = 1 To GridM2.Rows - 1
                ' Every row with the same code is updated and locked, so duplicate codes in the
                ' grid all receive the tender values.
                If GridM2.Cell(i, 1).Text = rsJ.Fields("bali_Code").Value.ToString Then
                    GridM2.Cell(i, 2).Text = rsJ.Fields("bali_Name").Value.ToString   '材料名称
                    GridM2.Cell(i, 3).Text = rsJ.Fields("bali_Spec").Value.ToString   '规格型号
                    GridM2.Cell(i, 4).Text = rsJ.Fields("bali_Unit").Value.ToString   '单位
                    GridM2.Cell(i, 8).Text = rsJ.Fields("bali_Price").Value.ToString   '单价
                    ' The tender price in column 7 is overwritten only by a nonzero value, so an
                    ' existing entry survives a zero in the tender.
                    If Val(rsJ.Fields("bali_PriceHyder").Value.ToString) <> 0 Then GridM2.Cell(i, 7).Text = rsJ.Fields("bali_PriceHyder").Value.ToString   '招标单价
                    GridM2.Cell(i, GRID_COL("备注")).Text = rsJ.Fields("bali_Memo").Value.ToString   '备注
                    ' State "2" marks a provisional-price material: it gets the marker text, the
                    ' tender material ID and the main-material flag.
                    If rsJ.Fields("bali_State").Value.ToString = "2" Then
                        GridM2.Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料"
                        GridM2.Cell(i, GRID_COL("招标材料GUID")).Text = rsJ.Fields("bali_BasicListID").Value.ToString   '招标材料GUID  21
                        GridM2.Cell(i, GRID_COL("主材")).Text = 1
                    End If
                    GridM2.Row(i).Locked = True
                    Aisfoud = True
                End If
            Next
            ' A code that matches no row is appended as a new row with the same fields.
            If Aisfoud = False Then
                GridM2.AddItem("", True)
                GridM2.Cell(GridM2.Rows - 1, 1).Text = rsJ.Fields("bali_Code").Value.ToString    '材料编号
                GridM2.Cell(GridM2.Rows - 1, 2).Text = rsJ.Fields("bali_Name").Value.ToString   '材料名称
                GridM2.Cell(GridM2.Rows - 1, 3).Text = rsJ.Fields("bali_Spec").Value.ToString   '规格型号
                GridM2.Cell(GridM2.Rows - 1, 4).Text = rsJ.Fields("bali_Unit").Value.ToString   '单位
                GridM2.Cell(GridM2.Rows - 1, 8).Text = rsJ.Fields("bali_Price").Value.ToString   '单价
                If Val(rsJ.Fields("bali_PriceHyder").Value.ToString) <> 0 Then GridM2.Cell(i, 7).Text = rsJ.Fields("bali_PriceHyder").Value.ToString   '招标单价
                GridM2.Cell(GridM2.Rows - 1, GRID_COL("备注")).Text = rsJ.Fields("bali_Memo").Value.ToString   '备注
                If rsJ.Fields("bali_State").Value.ToString = "2" Then
                    GridM2.Cell(GridM2.Rows - 1, GRID_COL("暂定材料")).Text = "暂定价材料"
                    GridM2.Cell(GridM2.Rows - 1, GRID_COL("招标材料GUID")).Text = rsJ.Fields("bali_BasicListID").Value.ToString   '招标材料GUID  21
                    GridM2.Cell(i, GRID_COL("主材")).Text = 1
                End If
                GridM2.Row(i).Locked = True
            End If
            rsJ.MoveNext()
        Loop
        GridM2.AutoRedraw = True
        GridM2.Refresh()
        GridM2 = Nothing
        rsJ.Close()
        Return True
    End Function

    ''' <summary>
    ''' Returns aupa_ParaValue for the named parameter. On Error Resume Next means that a missing
    ''' row or a failed conversion returns no value instead of raising.
    ''' </summary>
    Public Function Getxmxx(ByVal ASpecType As String) As String
        Dim StrSql As String
        On Error Resume Next
        StrSql = "select * from td_AuditPara  where aupa_ParaName= '" & Replace(ASpecType, "'", "''") & "'"
        If RST.State = 1 Then
            RST.Close()
        End If

        RST.Open(StrSql, CNN, 3, 1)
        Return RST.Fields("aupa_ParaValue").Value
    End Function


    ' 项目信息

    Public Sub xmxx()
        Dim GridZB As Grid
        GridZB = FrmMAIN.GridZB

        ' Rows 1-4 of column 3 take the control price, the costs kept out of the bid, and the
        ' lower and upper float rates with "%" appended.
        GridZB.Cell(1, 3).Text = Getxmxx("TenderTotal")   '招标控制价
        GridZB.Cell(2, 3).Text = Getxmxx("NOCompPriceM1") '不计入投标报价的费用汇总
        GridZB.Cell(3, 3).Text = Getxmxx("FloatRateLower") & "%"   '投标浮动下限
        GridZB.Cell(4, 3).Text = Getxmxx("FloatRateUpper") & "%"   '投标浮动上限

        ' Each row is (control price - excluded costs) × (1 - rate) + excluded costs, with no
        ' decimals and no digit grouping. With 1000000, 100000 and a rate value of 0.05, this
        ' gives 900000 × 0.95 + 100000 = "955000". Row 5 uses the lower rate and row 6 the upper.
        GridZB.Cell(5, 3).Text = FormatNumber((GridZB.Cell(1, 3).DoubleValue - GridZB.Cell(2, 3).DoubleValue) * (1 - GridZB.Cell(3, 3).DoubleValue) + GridZB.Cell(2, 3).DoubleValue, 0, TriState.True, TriState.False, TriState.False)  '基价
        GridZB.Cell(6, 3).Text = FormatNumber((GridZB.Cell(1, 3).DoubleValue - GridZB.Cell(2, 3).DoubleValue) * (1 - GridZB.Cell(4, 3).DoubleValue) + GridZB.Cell(2, 3).DoubleValue, 0, TriState.True, TriState.False, TriState.False) '基价
        GridZB = Nothing
    End Sub


    '导入招标编制说明
    Public Function Getzbbzsm() As String
        ' Errors are ignored, so a missing project row or field leaves the text box as it was. The
        ' function always returns Nothing.
        On Error Resume Next
        Dim StrSql As String
        Getzbbzsm = Nothing

        StrSql = "select * from td_Project "
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(StrSql, CNN, 3, 1)
        ' The memo of the first td_Project row replaces the whole text of the print control.
        FrmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value.ToString
        Return Getzbbzsm
    End Function
End Class
