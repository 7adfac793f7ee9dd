' Updates the open project from a tender file chosen on UpdateTenderfrm. Button_Click saves the
' current project to the output path and copies FXMQD.GridM into a temporary grid. It then opens
' the copied tender data and checks that its project ID matches ZT_PGuid. Next it rebuilds GridM
' from the tender tables in a fixed order: the root node, budget nodes for spec types 1, 2 and 11,
' measures, and other items. It also refreshes the materials grid and the project info controls.
' Finally UpdateZjInfo merges the saved rows back: SearchRowbyGuid matches them by GUID and
' InsertNewGridM places rows that have no GUID. All queries share the recordset RST and connection
' CNN, and the mysuccess flag decides the outcome.
Imports FlexCell
Public Class ZT_HZLAUpdateTender
    ''' <summary>
    ''' Button_Click sets this True at the start of each run; Savefile errors and missing manage
    ''' nodes clear it. Its value at the end decides whether the update is reported as successful.
    ''' </summary>
    Private mysuccess As Boolean

    '*****************************************************************
    '函数名称        : Savefile
    '函数功能        : 
    '输入参数        : 
    '输入参数        : 
    '输出参数        : 无
    '返回值          : 无
    '遗留问题        : 无
    '***************************************************************
    Public Sub Savefile(ByVal AOutPath As String)
        ' A failed copy restores Stpath, clears mysuccess and stops the update. The file at the
        ' old Stpath is written to AOutPath, and Stpath is switched to the new path before
        ' baocun is called.
        On Error GoTo SaveFailed
        Dim xmldoc As New System.Xml.XmlDocument
        ' Stpath1 is the only copy of the earlier path that the error handler can restore, so it
        ' must be taken before Stpath changes.
        Stpath1 = Stpath
        UpdateTenderfrm.Label2.Text = "新建投标项目..."
        Stpath = AOutPath
        ' The document is loaded from the earlier path and saved under the new one, so the output
        ' file starts as a copy of the current project.
        xmldoc.Load(Stpath1)
        xmldoc.Save(Stpath)
        CLBCGC.baocun()
        UpdateTenderfrm.ProgressBar1.Value = 10
        Exit Sub
SaveFailed:
        Stpath = Stpath1
        mysuccess = False
        MsgBox(Err.Description)
    End Sub

    '*****************************************************************
    '函数名称        : Button_Click
    '输入参数        : 
    '变量说明        : 
    '输出参数        : 无
    '返回值          : 无
    '遗留问题        : 无
    '***************************************************************
    Public Sub Button_Click()
        Dim jjj, iii As Integer
        ' Snapshot of GridM made before GridM is cut to two rows; UpdateZjInfo reads it at the end
        ' to carry the existing rows over.
        Dim TempGird As New Grid
        ' The tender file must exist, but the output path is only checked for being non-empty; a
        ' bad path surfaces later as a Savefile error.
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

        Dim InFile As String = UpdateTenderfrm.TextBox1.Text
        Dim OutPath As String = UpdateTenderfrm.TextBox2.Text
        UpdateTenderfrm.ProgressBar1.Value = 0

        UpdateTenderfrm.Label2.Text = ""

        ' Reset on every run, because the later steps can only clear the flag, never set it.
        mysuccess = True
        Call initPath()

        '2007-09-25　备份以前数据
        UpdateTenderfrm.Label2.Text = "正在备份以前数据..."
        ' On failure Savefile clears mysuccess, and the next line leaves before GridM or the
        ' database are touched.
        Call Savefile(OutPath)
        If mysuccess = False Then Exit Sub

        UpdateTenderfrm.ProgressBar1.Value = 20
        ' TempGird keeps its fixed row 0, and each AddItem below appends one row. Row iii of the
        ' copy therefore lines up with row iii of GridM: a GridM with rows 0 to 4 gives four
        ' AddItem calls and copy rows 1 to 4. Column 0 is not copied.
        TempGird.Rows = 1
        TempGird.Cols = 50
        With FXMQD.GridM
            '对标底
            For iii = 1 To .Rows - 1
                TempGird.AddItem("", True)
                For jjj = 1 To .Cols - 1
                    TempGird.Cell(iii, jjj).Text = .Cell(iii, jjj).Text
                    TempGird.Cell(iii, jjj).Tag = .Cell(iii, jjj).Tag
                Next
            Next
        End With

        ' The tender file is copied to ZT_TempPath before connectdatebase is called, and every
        ' query after this point goes through CNN.
        FileCopy(InFile, ZT_TempPath)

        Call connectdatebase()
        Dim TenderGuid As String

        ' GetTenderGuid reads td_Project before ImportTenderFile overwrites ZT_PGuid, so the
        ' comparison uses the ID already held. On a mismatch the output file written by Savefile
        ' stays, and Stpath still points to it.
        TenderGuid = GetTenderGuid()
        If ZT_PGuid <> TenderGuid Then
            MsgBox("标底文件并非出自同一标底，请重新导入组价！")
            Call Closeconnectdatebase()
            Exit Sub
        End If

        '导入清单
        UpdateTenderfrm.Label2.Text = "正在导入项目划分表 ..."
        UpdateTenderfrm.ProgressBar1.Value = 20
        ' A False result ends the update here, before GridM is cut to two rows.
        If Not ImportTenderFile() Then
            Call Closeconnectdatebase()
            Exit Sub
        End If
        ' cxjsing stays True and YNsrdeh stays False through all imports and UpdateZjInfo. They
        ' are flipped back just before XMQDJLS and Jllevel.
        YNCX = False
        cxjsing = True
        YNsrdeh = False

        ' Redrawing is switched off while thousands of cells may be written; both final branches
        ' switch it back on. Keeping two rows leaves the fixed row 0 and row 1, which
        ' ImportManageNode fills as the root.
        FXMQD.GridM.AutoRedraw = False
        FXMQD.GridM.Rows = 2
        ' The return value is ignored; a missing type-1 node shows up only through mysuccess.
        ImportManageNode()

        Dim Guid1 As String
        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."
        ' Spec types 1, 2 and 11 are appended in that order, each block below the previous one. A
        ' missing node shows a message and clears mysuccess, but the remaining imports still run
        ' so the grid is filled as far as possible.
        Guid1 = GetGuidByAtype(1)
        If Guid1 <> "" Then
            ImportBudgetNode(Guid1, 1)
        Else
            MsgBox("建设工程管理节点不存在！")
            mysuccess = False
        End If

        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-机电设备及安装工程..."
        UpdateTenderfrm.ProgressBar1.Value = 30

        Guid1 = GetGuidByAtype(2)
        If Guid1 <> "" Then
            ImportBudgetNode(Guid1, 2)
        Else
            MsgBox("机电设备及安装工程管理节点不存在！")
            mysuccess = False
        End If

        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-金属结构设备及安装工程..."
        UpdateTenderfrm.ProgressBar1.Value = 40

        Guid1 = GetGuidByAtype(11)
        If Guid1 <> "" Then
            ImportBudgetNode(Guid1, 11)
        Else
            MsgBox("金属结构设备及安装工程管理节点不存在！")
            mysuccess = False
        End If

        UpdateTenderfrm.Label2.Text = "正在导入施工临时工程清单表..."
        UpdateTenderfrm.ProgressBar1.Value = 50
        ' Measures rows are appended after all budget blocks, and their root gets the column 21
        ' tag 4 that SearchRowbyGuid matches on.
        ImportMeasuresNode()

        UpdateTenderfrm.Label2.Text = "正在导入其他项目清单表..."
        UpdateTenderfrm.ProgressBar1.Value = 60
        ImportOtherNode()

        UpdateTenderfrm.Label2.Text = "正在导入招标材料要求表..."
        UpdateTenderfrm.ProgressBar1.Value = 70
        ' ImportBasicList works on FCLK.GRID1, not GridM. xmxx and Getzbbzsm fill FrmMAIN controls
        ' from the same tender connection.
        ImportBasicList()
        xmxx()
        Getzbbzsm()

        UpdateTenderfrm.ProgressBar1.Value = 80
        Call freshAmount()
        ' This must come after every import, because SearchRowbyGuid can only find rows that are
        ' already in GridM.
        Call UpdateZjInfo(TempGird)
        cxjsing = False
        YNsrdeh = True
        Call XMQDJLS()
        Call Jllevel()

        UpdateTenderfrm.ProgressBar1.Value = 90

        FXMQD.GridM.Refresh()
        UpdateTenderfrm.ProgressBar1.Value = 100
        ' mysuccess becomes False only when a manage node is missing. The other imports always
        ' return True.
        If mysuccess Then
            ' myAL and myhf are cleared only on success; after a failure they keep whatever they
            ' held.
            myAL.Clear()
            myhf.Clear()
            Call LockFXMQD_GridM()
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
        ' Both end branches reach this line, so the connection is closed whether or not the update
        ' succeeded.
        Call Closeconnectdatebase()

    End Sub

    Public Function GetTenderGuid() As String
        ' Takes the ID from the first td_Project row. RST is left open and is closed by the next
        ' query's state check. With no row it shows a message and returns an empty string.
        Dim str1 As String
        str1 = "select * from td_Project  "
        ' State 1 is the ADO open state, so an earlier query left open on the shared RST is closed
        ' first. Every query in this class starts this way.
        If RST.State = 1 Then RST.Close()
        ' Cursor type 3 is a static cursor and lock type 1 is read-only. A static cursor gives a
        ' real RecordCount, which the test below depends on.
        RST.Open(str1, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            Return RST.Fields("proj_ProjectID").Value.ToString
        Else
            MsgBox("招标文件项目信息不存在！")
            Return ""
        End If

    End Function

    '**************************************************************************
    '
    '函数名称        : SearchRowIDExist
    '函数功能        : 搜索单或主行guid是否存在
    '输入参数        : ARowID     行编码
    '                : AType      类型 0-单 1-主
    '输出参数        : 无
    '返回值          : 无
    '遗留问题        : 
    '

    '**************************************************************************
    Public Function SearchRowIDExist(ByVal ARowID As String, ByVal Atype As Integer) As Boolean
        ' Checks that row IDs referenced by a reference row exist in GridM, by comparing them with
        ' the numeric column 2 tags. Type 0 takes one number, and type 1 takes a comma list in
        ' which every element must be found. For example, "12,15" with type 1 is True only if some
        ' row's tag is 12 and some row's tag is 15. A blank ID, or any type other than 0 or 1,
        ' returns True.
        Dim ARow, i As Integer
        Dim isExist As Boolean
        Dim strArr() As String
        Dim iValue As Integer

        If Trim(ARowID) = "" Then Return True

        If Atype = 0 Then
            ' Val reads the leading number, so "12abc" is compared as 12.
            iValue = Val(ARowID)
        ElseIf Atype = 1 Then
            strArr = Split(ARowID.Split(",").GetValue(0), "-")
        End If

        strArr = Split(ARowID, ",")

        With FXMQD.GridM
            If Atype = 0 Then
                isExist = False
                ' The scan does not stop at the first hit; the result is the same either way.
                For ARow = 1 To .Rows - 1
                    If Val(.Cell(ARow, 2).Tag) = iValue Then
                        isExist = True
                    End If
                Next
                If isExist = False Then
                    Return False
                End If
            ElseIf Atype = 1 Then
                ' The first element that matches no row ends the search with False, and the later
                ' elements are not checked.
                For i = 0 To strArr.Length - 1
                    isExist = False
                    For ARow = 1 To .Rows - 1
                        If Val(.Cell(ARow, 2).Tag) = Val(strArr(i)) Then
                            isExist = True
                        End If
                    Next
                    If isExist = False Then
                        Return False
                    End If
                Next
            End If
        End With
        Return True
    End Function

    '**************************************************************************
    '
    '函数名称        : SearchRowbyGuid
    '函数功能        : 搜索单或主行guid
    '输入参数        : AGrid      工程明细表
    '                : ARow       行
    '输出参数        : 无
    '返回值          : 返回行
    '遗留问题        : 
    '
    '
    '**************************************************************************
    Public Function SearchRowbyGuid(ByVal AGrid As Grid, ByVal ARow As Integer) As Integer
        ' Finds the first GridM row whose column 1 tag equals the GUID of AGrid row ARow (the
        ' temporary-works root by its column 21 tag "4"). It
        ' copies that GUID into the row's column 3 tag, copies the text of columns 38 and 40, and
        ' returns the row index, or -1 when no row matches.
        Dim ARowtemp As Integer
        With FXMQD.GridM
            For ARowtemp = 1 To .Rows - 1
                ' Or evaluates both sides, and the first qualifying row wins. A snapshot row
                ' tagged "4" therefore always maps to the first GridM row tagged "4", whatever its
                ' GUID.
                If .Cell(ARowtemp, 1).Tag = AGrid.Cell(ARow, 1).Tag Or (AGrid.Cell(ARow, 21).Tag = "4" And .Cell(ARowtemp, 21).Tag = "4") Then
                    .Cell(ARowtemp, 3).Tag = AGrid.Cell(ARow, 1).Tag    '招标图
                    .Cell(ARowtemp, 38).Text = AGrid.Cell(ARow, 38).Text    '校审
                    .Cell(ARowtemp, 40).Text = AGrid.Cell(ARow, 40).Text
                    ' Columns 15 and 16 keep any value the import wrote and take the snapshot
                    ' value only when blank.
                    If .Cell(ARowtemp, 15).Text = "" Then .Cell(ARowtemp, 15).Text = AGrid.Cell(ARow, 15).Text
                    If .Cell(ARowtemp, 16).Text = "" Then .Cell(ARowtemp, 16).Text = AGrid.Cell(ARow, 16).Text
                    ' A reference row keeps its reference type and column 15 tag only if every row
                    ' ID it points to exists in GridM. Type 0 checks a single ID and type 1 checks
                    ' a comma list. Otherwise the imported column 23 text stays.
                    If AGrid.Cell(ARow, 23).Text = "引用单价" Then
                        If Not (AGrid.Cell(ARow, 15).Tag = "") And SearchRowIDExist(AGrid.Cell(ARow, 15).Tag, 0) = True Then
                            .Cell(ARowtemp, 23).Text = AGrid.Cell(ARow, 23).Text
                            .Cell(ARowtemp, 15).Tag = AGrid.Cell(ARow, 15).Tag
                        End If
                    ElseIf AGrid.Cell(ARow, 23).Text = "引用基数" Then
                        If Not (AGrid.Cell(ARow, 15).Tag = "") And SearchRowIDExist(AGrid.Cell(ARow, 15).Tag, 1) = True Then
                            .Cell(ARowtemp, 23).Text = AGrid.Cell(ARow, 23).Text
                            .Cell(ARowtemp, 15).Tag = AGrid.Cell(ARow, 15).Tag
                        End If
                    End If
                    Return ARowtemp
                End If
            Next
        End With
        Return (-1)
    End Function

    '**************************************************************************
    '
    '函数名称        : InsertNewGridM
    '函数功能        : 插入新的行
    '输入参数        : AGrid      工程明细表
    '                : Alevel     级别
    '                : ANewRow    新行
    '                : ARow       更新的行
    '输出参数        : 无
    '返回值          : 无
    '遗留问题        : 
    '
    '
    '**************************************************************************
    Public Sub InsertNewGridM(ByVal AGrid As Grid, ByVal Alevel As Integer, ByVal ANewRow As Integer, ByVal ARow As Integer)
        ' Inserts snapshot row ARow into GridM at the end of the subtree of ANewRow, with a level
        ' of ALevelLast plus Alevel. ANewRow is the GridM row that SearchRowbyGuid matched, and
        ' levels are the column 5 tags.
        Dim i, ALevelNew, ALevelLast As Integer
        Dim ATemp(20) As String
        With FXMQD.GridM
            ALevelLast = .Cell(ANewRow, 5).Tag
            ALevelNew = .Rows
            ' Finds the first row after ANewRow whose level is no deeper than ANewRow's. For
            ' example, if ANewRow is at level 3 and the rows below are at levels 4, 4 and 3, the
            ' new row goes before that level-3 row. If no such row exists, it is appended.
            For i = ANewRow + 1 To .Rows - 1
                If Val(.Cell(i, 5).Tag) <= ALevelLast Then
                    ALevelNew = i
                    Exit For
                End If
            Next
            If ALevelNew = .Rows Then
                ' Each insert lands after the earlier inserts for the same ANewRow, because they
                ' are deeper than it. Children therefore keep their snapshot order, and ANewRow,
                ' which lies above the insert point, keeps its index.
                .AddItem("", True)
            Else
                .InsertRow(ALevelNew, 1)
            End If
            For i = 1 To .Cols - 1
                .Cell(ALevelNew, i).Text = AGrid.Cell(ARow, i).Text
                .Cell(ALevelNew, i).Tag = AGrid.Cell(ARow, i).Tag
            Next
            ' The GUID and tags 20, 21 and 22 are cleared so the inserted row is not treated as an
            ' imported tender node; UpdateZjInfo and SearchRowbyGuid test these tags.
            .Cell(ALevelNew, 1).Tag = ""
            .Cell(ALevelNew, 20).Tag = ""
            .Cell(ALevelNew, 21).Tag = ""
            .Cell(ALevelNew, 22).Tag = ""
            .Cell(ALevelNew, 5).Tag = ALevelLast + Alevel
        End With
    End Sub

    '*****************************************************************
    '函数名称        : UpdateZjInfo
    '函数功能        : 更新主材信息
    '输入参数        : 
    '
    '输出参数        : 无
    '返回值          : 
    '遗留问题        : 无
    '*****************************************************************
    Public Function UpdateZjInfo(ByVal AGrid As Grid) As Boolean
        ' Walks the snapshot in row order. A row with a GUID and a column 20 tag of "1" is a
        ' tender node: SearchRowbyGuid refreshes its new GridM row, and that row becomes the
        ' current parent. Other rows are inserted under the current parent only when they sit
        ' exactly one level below it. Example: a level-3 node found at GridM row 40 takes its
        ' level-4 rows and skips a level-5 row. A node that is not found (-1) drops its rows.
        Dim ARow, i, Alevel, ALevelNew As Integer
        Dim ARowMem(20) As Integer
        Dim ANewRow As Integer
        Dim ANewRowmem(20) As Integer
        ALevelNew = -1
        ANewRow = 0

        Dim changeguid As Boolean

        For i = 0 To 19
            ARowMem(i) = -1
            ANewRowmem(i) = -1
        Next

        With AGrid
            For ARow = 1 To .Rows - 1
                Alevel = .Cell(ARow, 5).Tag
                ' Every row written by the import functions has a column 20 tag of 1, so this test
                ' separates tender nodes from rows added to the project itself.
                If Not (.Cell(ARow, 1).Tag = "") And .Cell(ARow, 20).Tag = "1" Then
                    ANewRow = SearchRowbyGuid(AGrid, ARow)
                    ALevelNew = .Cell(ARow, 5).Tag
                    ANewRowmem(ALevelNew) = ARow
                    If ANewRow = -1 Then
                        '清空记录
                        For i = ALevelNew To 19
                            ARowMem(i) = -1
                        Next
                    End If
                Else
                    If ANewRow <> -1 Then
                        ' Snapshot row 1 is the root from ImportManageNode and is never inserted
                        ' as a child.
                        If ARow <> 1 Then
                            If Not (ALevelNew = -1) And ANewRow > 0 And Alevel = ALevelNew + 1 Then
                                '是新增的子目
                                InsertNewGridM(AGrid, 1, ANewRow, ARow)
                            End If
                        End If
                    End If
                End If

            Next

        End With

        Return changeguid
    End Function

    ''' <summary>
    ''' Fills row 1, which Button_Click keeps when it cuts GridM. The row gets the same column 20
    ''' and 22 tags as other imported rows, so UpdateZjInfo treats the snapshot root as a tender
    ''' node.
    ''' </summary>
    Public Function ImportManageNode() As Boolean
        Dim ASQL As String
        ASQL = "select * from td_ManageNode  where mano_Type=1"
        If RST.State = 1 Then RST.Close()
        RST.Open(ASQL, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            With FXMQD.GridM
                ' Only the first manage node of type 1 is used, and its ID becomes the row 1 GUID.
                ' A missing node gives a message and fails the update, but the function still
                ' returns True.
                .Cell(1, 1).Tag = RST.Fields("mano_ManageNodeID").Value.ToString
                .Cell(1, 20).Tag = 1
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
    ''' Reads the tender's file version into ZT_ZBVersion, the project ID into ZT_PGuid and the
    ''' project name into the GCMC row of Grid8. It then requires td_VerInfo's area ID to equal
    ''' ZT_AreaID, after trimming both. A missing project, missing version info or a different area
    ''' returns False with a message.
    ''' </summary>
    Public Function ImportTenderFile() As Boolean
        Dim ASQL As String
        Dim iRow As Integer
        ASQL = "select * from TenderFile  "
        If RST.State = 1 Then RST.Close()
        RST.Open(ASQL, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString
        End If
        RST.Close()

        ASQL = "select * from td_Project  "
        If RST.State = 1 Then RST.Close()
        RST.Open(ASQL, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString
            iRow = GetPRowbyCode("GCMC")
            ' GetPRowbyCode returns -1 when no row exists, and then the name is not written.
            If iRow > -1 Then FrmMAIN.Grid8.Cell(iRow, 2).Text = RST.Fields("proj_Name").Value.ToString
        Else
            MsgBox("招标文件项目信息不存在！")
            ' The early returns leave RST open, which the next query's state check handles.
            Return False
        End If

        ASQL = "select * from td_VerInfo"
        If RST.State = 1 Then RST.Close()
        RST.Open(ASQL, CNN, 3, 1)
        If RST.RecordCount > 0 Then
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
    ''' Returns the first manage node with the given spec type, or an empty string when there is
    ''' none. The type is numeric, so it is concatenated without quotes.
    ''' </summary>
    Public Function GetGuidByAtype(ASpecType As Integer) As String
        Dim ASQL As String
        ASQL = "select * from td_ManageNode  where mano_SpecType= " & ASpecType
        If RST.State = 1 Then RST.Close()
        RST.Open(ASQL, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            Return RST.Fields("mano_ManageNodeID").Value.ToString
        End If

        Return ""
    End Function

    ''' <summary>
    ''' Appends two blank rows, both one level below ALevel.
    ''' </summary>
    Public Sub AddNullRow(ALevel As Integer)
        With FXMQD.GridM
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
        End With
    End Sub

    '----------------------------------------------------   
    '函数名称:ImportBudgetNode
    '函数功能:ImportBudgetNode
    '输入参数：   
    '
    '函数返回:   
    '遗留与说明:   
    '----------------------------------------------------   
    Public Function ImportBudgetNode(ByVal AGuid As String, ByRef AType As Integer) As Boolean
        ' Appends one GridM row per budget node of the given manage node. Ordering by index code
        ' puts each parent before its children, because a code such as "001" sorts before
        ' "001002".
        Dim ALevel As Integer
        Dim RSTTEMP As New ADODB.Recordset
        Dim ASQL As String
        ' Single quotes are doubled so the GUID stays one SQL string literal.
        ASQL = "select * from td_BudgetNode  where buno_ManageNodeID='" & Replace(AGuid, "'", "''") & "' order by buno_IdxCode asc"
        If RSTTEMP.State = 1 Then RSTTEMP.Close()
        ' -1 for both arguments leaves the cursor and lock types unspecified, so the loop walks to
        ' EOF instead of relying on RecordCount. RSTTEMP is local, so calls to other methods that
        ' use RST cannot disturb it.
        RSTTEMP.Open(ASQL, CNN, -1, -1)
        Do While RSTTEMP.EOF = False
            With FXMQD.GridM
                ' Each three characters of the index code add one level, plus one. "001" gives
                ' Int(3/3)+1 = 2, which places budget roots under the level-1 root in row 1;
                ' "001002" gives 3.
                ALevel = Int(RSTTEMP.Fields("buno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                ' The root of each block takes the manage node ID as its GUID and AType as its
                ' column 21 tag, so a snapshot root is matched through the manage node ID.
                If RSTTEMP.Fields("buno_IdxCode").Value.ToString() = "001" Then
                    .Cell(.Rows - 1, 1).Tag = RSTTEMP.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = AType
                Else
                    .Cell(.Rows - 1, 1).Tag = RSTTEMP.Fields("buno_BudgetNodeID").Value.ToString
                End If
                ' After AddItem, Rows counts the new row, so the tag is the new row index plus
                ' one. When GridM has 2 rows, the new row 2 gets the tag 3. SearchRowIDExist looks
                ' these numbers up.
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = ALevel
                .Cell(.Rows - 1, 10).Tag = "True"
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                .Cell(.Rows - 1, 3).Text = RSTTEMP.Fields("buno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = RSTTEMP.Fields("buno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RSTTEMP.Fields("buno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = RSTTEMP.Fields("buno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = RSTTEMP.Fields("buno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = RSTTEMP.Fields("buno_JobContent").Value.ToString
                ' Only rows of type "2" get the amount in column 12, and a null amount leaves the
                ' cell blank.
                If RSTTEMP.Fields("buno_Type").Value.ToString = "2" Then  '类型为节点，工程量为下面所有子目之合
                    .Cell(.Rows - 1, 12).Text = IIf(IsDBNull(RSTTEMP.Fields("buno_Amount").Value), "", Val(RSTTEMP.Fields("buno_Amount").Value.ToString))
                End If
                If RSTTEMP.Fields("buno_BudgetType").Value.ToString = "1" Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    ' For provisional rows, a null or zero price leaves the cell empty; only a
                    ' non-zero price is copied.
                    If IsDBNull(RSTTEMP.Fields("buno_BidPriceHyder").Value) = True Then
                    ElseIf Val(RSTTEMP.Fields("buno_BidPriceHyder").Value) <> 0 Then
                        .Cell(.Rows - 1, 15).Text = RSTTEMP.Fields("buno_BidPriceHyder").Value.ToString
                    End If
                    If IsDBNull(RSTTEMP.Fields("buno_EquPriceHyder").Value) = True Then
                    ElseIf Val(RSTTEMP.Fields("buno_EquPriceHyder").Value) <> 0 Then
                        .Cell(.Rows - 1, 16).Text = RSTTEMP.Fields("buno_EquPriceHyder").Value.ToString
                    End If
                End If
                .Cell(.Rows - 1, 20).Text = RSTTEMP.Fields("buno_Memo").Value.ToString
                .Cell(.Rows - 1, 48).Text = RSTTEMP.Fields("buno_PonitBill").Value.ToString
            End With
            RSTTEMP.MoveNext()
        Loop
        RSTTEMP.Close()
        Return True
    End Function

    '----------------------------------------------------   
    '函数名称:ImportMeasuresNode
    '函数功能:ImportMeasuresNode
    '输入参数：   
    '
    '函数返回:   
    '遗留与说明:   
    '----------------------------------------------------   
    Public Function ImportMeasuresNode() As Boolean
        Dim ALevel As Integer
        Dim RSTTEMP As New ADODB.Recordset
        Dim ASQL As String
        ' Same row layout and level rule as ImportBudgetNode, applied to all measures nodes in
        ' index-code order.
        ASQL = "select * from td_MeasuresNode   order by meno_IdxCode asc"
        If RSTTEMP.State = 1 Then RSTTEMP.Close()
        RSTTEMP.Open(ASQL, CNN, -1, -1)
        Do While RSTTEMP.EOF = False
            With FXMQD.GridM
                ALevel = Int(RSTTEMP.Fields("meno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                If RSTTEMP.Fields("meno_IdxCode").Value.ToString() = "001" Then
                    ' No manage node exists for the measures root, so each import makes a new
                    ' upper-case GUID and sets the column 21 tag to 4, by which SearchRowbyGuid
                    ' matches it. Child rows take meno_BudgetType instead.
                    .Cell(.Rows - 1, 1).Tag = System.Guid.NewGuid.ToString().ToUpper()  '这个Guid没有四个专业节点，所以是自己造的
                    .Cell(.Rows - 1, 21).Tag = 4
                Else
                    .Cell(.Rows - 1, 1).Tag = RSTTEMP.Fields("meno_MeasuresNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = RSTTEMP.Fields("meno_BudgetType").Value.ToString
                End If
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = ALevel
                .Cell(.Rows - 1, 10).Tag = "True"
                ' Column 17's tag holds the two prices as "hyder,under". For example, 100 and 80
                ' give "100,80", and 100 and 0 give "100,". The comma is always appended, so a
                ' consumer can split on it.
                If Val(RSTTEMP.Fields("meno_BidPriceHyder").Value.ToString()) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = RSTTEMP.Fields("meno_BidPriceHyder").Value.ToString
                End If
                If Val(RSTTEMP.Fields("meno_BidPriceUnder").Value.ToString()) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & RSTTEMP.Fields("meno_BidPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                .Cell(.Rows - 1, 3).Text = RSTTEMP.Fields("meno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = RSTTEMP.Fields("meno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RSTTEMP.Fields("meno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = RSTTEMP.Fields("meno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = RSTTEMP.Fields("meno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = RSTTEMP.Fields("meno_JobContent").Value.ToString
                If RSTTEMP.Fields("meno_Type").Value.ToString = "2" Then  '类型为节点，工程量为下面所有子目之合
                    .Cell(.Rows - 1, 12).Text = IIf(IsDBNull(RSTTEMP.Fields("meno_Amount").Value), "", Val(RSTTEMP.Fields("meno_Amount").Value.ToString))
                End If
                .Cell(.Rows - 1, 20).Text = RSTTEMP.Fields("meno_Memo").Value.ToString
            End With
            RSTTEMP.MoveNext()
        Loop
        RSTTEMP.Close()
        Return True
    End Function

    '----------------------------------------------------   
    '函数名称:ImportOtherNode
    '函数功能:ImportOtherNode
    '输入参数：   
    '
    '函数返回:   
    '遗留与说明:   
    '----------------------------------------------------   
    Public Function ImportOtherNode() As Boolean
        Dim ALevel As Integer
        Dim RSTTEMP As New ADODB.Recordset
        Dim ASQL As String
        ' The other-items root ("001") is skipped. Levels are Int(length/3) with no extra one, so
        ' "001001" gives level 2, the same level as the budget roots.
        ASQL = "select * from td_OtherNode   order by otno_IdxCode asc"
        If RSTTEMP.State = 1 Then RSTTEMP.Close()
        RSTTEMP.Open(ASQL, CNN, -1, -1)
        Do While RSTTEMP.EOF = False
            ' Both branches call MoveNext, so the loop advances on every record.
            If RSTTEMP.Fields("otno_IdxCode").Value.ToString() = "001" Then
                RSTTEMP.MoveNext()
            Else
                With FXMQD.GridM
                    ALevel = Int(RSTTEMP.Fields("otno_IdxCode").Value.ToString.Length / 3)
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Tag = RSTTEMP.Fields("otno_OtherNodeID").Value.ToString
                    ' The type is stored through Val, so a null or non-numeric type becomes 0.
                    .Cell(.Rows - 1, 21).Tag = Val(RSTTEMP.Fields("otno_Type").Value)
                    .Cell(.Rows - 1, 2).Tag = .Rows
                    .Cell(.Rows - 1, 5).Tag = ALevel
                    .Cell(.Rows - 1, 10).Tag = "True"
                    .Cell(.Rows - 1, 20).Tag = 1
                    .Cell(.Rows - 1, 22).Tag = 1
                    .Cell(.Rows - 1, 3).Text = RSTTEMP.Fields("otno_Idx").Value.ToString
                    .Cell(.Rows - 1, 6).Text = RSTTEMP.Fields("otno_Name").Value.ToString
                    .Cell(.Rows - 1, 10).Text = RSTTEMP.Fields("otno_Unit").Value.ToString
                    .Cell(.Rows - 1, 12).Text = IIf(IsDBNull(RSTTEMP.Fields("otno_Amount").Value), "", Val(RSTTEMP.Fields("otno_Amount").Value.ToString))
                    .Cell(.Rows - 1, 15).Text = RSTTEMP.Fields("otno_Price").Value.ToString
                    .Cell(.Rows - 1, 17).Text = RSTTEMP.Fields("otno_Total").Value.ToString
                    .Cell(.Rows - 1, 20).Text = RSTTEMP.Fields("otno_Memo").Value.ToString
                End With
                RSTTEMP.MoveNext()
            End If
        Loop
        RSTTEMP.Close()
        Return True
    End Function

    '---------------------------------------------------------------------
    '函数名称:ImportBasicList
    '函数功能:刷新遍历的全部基础单价
    '输入参数：
    '
    '输出参数：   
    '
    '函数返回:   
    '遗留与说明:   
    '----------------------------------------------------
    Public Function ImportBasicList() As Boolean
        ' Refreshes FCLK.GRID1 from td_BasicList, matching rows by the code in column 1.
        ' Provisional markers and tender GUIDs are cleared on every row first, so only materials
        ' with state "2" in this tender keep them.
        Dim found As Boolean
        Dim RSTTEMP As New ADODB.Recordset
        Dim ASQL As String

        ASQL = "select * from td_BasicList   "
        If RSTTEMP.State = 1 Then RSTTEMP.Close()

        With FCLK.GRID1
            RSTTEMP.Open(ASQL, CNN, -1, -1)
            For i = 1 To .Rows - 1
                .Cell(i, GRID_COL("暂定材料")).Text = ""
                .Cell(i, GRID_COL("招标材料GUID")).Text = ""
                .Locked = False
            Next
            .AutoRedraw = True
            .Refresh()
            Do While RSTTEMP.EOF = False
                found = False
                ' The scan does not stop at a match, so every row with the same code is updated
                ' and locked.
                For i = 1 To .Rows - 1
                    If .Cell(i, 1).Text = RSTTEMP.Fields("bali_Code").Value.ToString Then
                        .Cell(i, 2).Text = RSTTEMP.Fields("bali_Name").Value.ToString
                        .Cell(i, 3).Text = RSTTEMP.Fields("bali_Spec").Value.ToString
                        .Cell(i, 4).Text = RSTTEMP.Fields("bali_Unit").Value.ToString
                        .Cell(i, 8).Text = RSTTEMP.Fields("bali_Price").Value.ToString
                        If Val(RSTTEMP.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                            .Cell(i, 7).Text = RSTTEMP.Fields("bali_PriceHyder").Value.ToString
                        End If

                        .Cell(i, GRID_COL("备注")).Text = RSTTEMP.Fields("bali_Memo").Value.ToString
                        ' State "2" marks a provisional-price material: it gets the marker text,
                        ' the tender GUID and a value of 1 in the 主材 column.
                        If RSTTEMP.Fields("bali_State").Value.ToString() = "2" Then
                            .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料"
                            .Cell(i, GRID_COL("招标材料GUID")).Text = RSTTEMP.Fields("bali_BasicListID").Value.ToString
                            .Cell(i, GRID_COL("主材")).Text = 1
                        End If
                        .Row(i).Locked = True
                        found = True
                    End If
                Next i
                ' A code found in no row is appended as a new row with the same fields.
                If found = False Then
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Text = RSTTEMP.Fields("bali_Code").Value.ToString
                    .Cell(.Rows - 1, 2).Text = RSTTEMP.Fields("bali_Name").Value.ToString
                    .Cell(.Rows - 1, 3).Text = RSTTEMP.Fields("bali_Spec").Value.ToString
                    .Cell(.Rows - 1, 4).Text = RSTTEMP.Fields("bali_Unit").Value.ToString
                    .Cell(.Rows - 1, 8).Text = RSTTEMP.Fields("bali_Price").Value.ToString
                    If Val(RSTTEMP.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                        .Cell(i, 7).Text = RSTTEMP.Fields("bali_PriceHyder").Value.ToString
                    End If

                    .Cell(.Rows - 1, GRID_COL("备注")).Text = RSTTEMP.Fields("bali_Memo").Value.ToString
                    If RSTTEMP.Fields("bali_State").Value.ToString() = "2" Then
                        .Cell(.Rows - 1, GRID_COL("暂定材料")).Text = "暂定价材料"
                        .Cell(.Rows - 1, GRID_COL("招标材料GUID")).Text = RSTTEMP.Fields("bali_BasicListID").Value.ToString
                        .Cell(i, GRID_COL("主材")).Text = 1
                    End If
                    .Row(i).Locked = True

                End If
                RSTTEMP.MoveNext()
            Loop
            .AutoRedraw = True
            .Refresh()
        End With
        RSTTEMP.Close()

        Return True
    End Function
    '***************************************************************
    Public Function Getxmxx(ByVal ASpecType As String) As String
        ' With On Error Resume Next, a missing parameter row makes the field read fail, and the
        ' function returns without an assigned value instead of raising an error.
        On Error Resume Next
        Dim ASQL As String
        ' The parameter name is quoted with doubled single quotes, as in the other string-keyed
        ' queries.
        ASQL = "select * from td_AuditPara  where aupa_ParaName= '" & Replace(ASpecType, "'", "''") & "'"
        If RST.State = 1 Then RST.Close()
        RST.Open(ASQL, CNN, 3, 1)
        Getxmxx = RST.Fields("aupa_ParaValue").Value
    End Function
    '***************************************************************
    Public Sub xmxx()
        With FrmMAIN.GridZB
            .Cell(1, 3).Text = Getxmxx("BlockUpperLimit")
            .Cell(2, 3).Text = Getxmxx("AQSCRate") & "%"
            ' YQXRate is divided by 10 before the percent sign is added; 50 is shown as "5%".
            .Cell(3, 3).Text = Val(Getxmxx("YQXRate")) / 10 & "%"
            ' The product of the two parameters is multiplied by 10; AssurePrice 2 and ZRXRate 3
            ' give 60.
            .Cell(4, 3).Text = Val(Getxmxx("AssurePrice")) * Val(Getxmxx("ZRXRate")) * 10
        End With
    End Sub
    '******************************************************************************
    '函数名称:Getzbbzsm
    '函数功能:标底说明

    '******************************************************************************
    Public Function Getzbbzsm() As String
        ' Errors are ignored, so a missing td_Project row or column leaves the text box unchanged.
        On Error Resume Next
        Dim ASQL As String
        ASQL = "select * from td_Project "
        If RST.State = 1 Then RST.Close()
        RST.Open(ASQL, CNN, 3, 1)
        ' Only the first project row's memo is shown, replacing the text box's previous content.
        FrmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value.ToString
    End Function


End Class
