' Rebuilds the project's pricing grid FXMQD.GridM from a tender file while keeping the user's own
' pricing work. Button_Click runs the steps in order. It checks the inputs, saves the project XML
' to the new output path, snapshots GridM into tmpGridM, and copies the tender to ZT_TempPath for
' querying through CNN. It then checks that the tender's project ID matches ZT_PGuid, cuts GridM
' and refills it from the tender tables. Last, UpdateZjInfo merges the snapshot's user rows back
' under the matching nodes. The lookup methods share the global recordset RST and close it first
' when it is open, while the row-by-row imports use a local Recordset and loop until EOF. The
' field mysuccess is shared across all steps, and the final branch reads it to choose between
' success and failure.
Imports ADODB
Public Class ZT_WZUpdateTender
    ''' <summary>
    ''' Button_Click sets this to True at the start, Savefile and several import steps clear it, and
    ''' Button_Click reads it right after Savefile and again at the end.
    ''' </summary>
    Private mysuccess As Boolean

    ''' <summary>
    ''' Copies the XML at the current Stpath to AOutPath by loading it into an XmlDocument and
    ''' saving it again, so the output is re-serialised XML rather than a byte copy.
    ''' </summary>
    Public Sub Savefile(ByVal AOutPath As String)
        ' The handler also catches an error raised inside CLBCGC.baocun, because an error not
        ' handled by a called procedure passes up to this handler.
        On Error GoTo SaveFailed
        Dim xmlDoc As New Xml.XmlDocument
        ' Stpath is switched to the output path before saving, so later saves use the new file.
        ' A failed XML load or save puts Stpath back, clears mysuccess and stops the update.
        Stpath1 = Stpath
        UpdateTenderfrm.Label2.Text = "新建投标项目..."
        Stpath = AOutPath
        xmlDoc.Load(Stpath1)
        xmlDoc.Save(Stpath)
        CLBCGC.baocun()
        UpdateTenderfrm.ProgressBar1.Value = 10
        Exit Sub
SaveFailed:
        Stpath = Stpath1
        mysuccess = False
        ' After the message, control returns to Button_Click, which finds mysuccess False and
        ' stops.
        MsgBox(Err.Description)
    End Sub
    ''' <summary>
    ''' Each import appends with AddItem, so the rows GridM ends up with depend on this exact order
    ''' of calls.
    ''' </summary>
    Public Sub Button_Click()
        '初始化信息
        '开始导入一些数据
        '招标文件的第一级节点信息,建设工程-管理节点,机电设备及安装工程-管理节点,金属结构设备安装工程-管理节点,其他项目-管理节点
        Dim i, j As Integer
        ' Snapshot of GridM taken before the grid is cut. UpdateZjInfo later reads the user rows
        ' back from it.
        Dim tmpGridM As New FlexCell.Grid
        ' Both paths are checked before anything is changed, so a missing input leaves the project
        ' and GridM untouched.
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
        Dim fromfile, tofile, tmpZTGuid As String
        fromfile = UpdateTenderfrm.TextBox1.Text
        tofile = UpdateTenderfrm.TextBox2.Text
        UpdateTenderfrm.ProgressBar1.Value = 0

        UpdateTenderfrm.Label2.Text = ""
        Me.mysuccess = True

        initPath()
        UpdateTenderfrm.Label2.Text = "正在备份以前数据..."
        Savefile(tofile)
        ' Savefile clears mysuccess on a load or save error and has already restored Stpath, so
        ' the update stops here with nothing else changed.
        If mysuccess = False Then Exit Sub
        UpdateTenderfrm.ProgressBar1.Value = 20
        '备份工程造价信息
        tmpGridM.Rows = 1
        tmpGridM.Cols = 50
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                tmpGridM.AddItem("", True)
                For j = 1 To .Cols - 1
                    tmpGridM.Cell(i, j).Text = .Cell(i, j).Text
                    tmpGridM.Cell(i, j).Tag = .Cell(i, j).Tag
                Next
            Next
        End With
        ' The tender file is copied to ZT_TempPath before connectdatebase is called. Every query
        ' below goes through CNN, and the ADODB calls need a connection that is already open.
        FileCopy(fromfile, ZT_TempPath)
        connectdatebase()
        tmpZTGuid = GetTenderGuid()
        ' This is compared before ImportTenderFile overwrites ZT_PGuid from the same td_Project
        ' field. A different tender therefore stops the update before GridM is cut.
        If ZT_PGuid <> tmpZTGuid Then
            MsgBox("标底文件并非出自同一标底，请重新导入组价！")
            Closeconnectdatebase()
            Exit Sub
        End If

        '第一步，导入项目划分表，其中包括一到五级节点信息
        UpdateTenderfrm.Label2.Text = "正在导入项目划分表 ..."
        UpdateTenderfrm.ProgressBar1.Value = 20
        If ImportTenderFile() = False Then
            ' GridM is not cut yet.
            Closeconnectdatebase()
            Exit Sub
            '如果不存在招标文件信息，则停止组价
        End If
        '防止重复查询
        YNCX = False
        cxjsing = True
        YNsrdeh = False
        ' GridM is cut to row 0 plus row 1, with redraw off during the bulk load. Row 1 receives
        ' the management node in ImportManageNode, and every later import appends below it.
        With FXMQD.GridM
            .AutoRedraw = False
            .Rows = 2
        End With
        ImportManageNode()
        '第二步，导入预算节点信息，包括三部分
        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."
        ' Spec types 1, 2 and 11 are looked up in turn. A missing one only clears mysuccess, so
        ' the remaining sections still load and only the final message reports the failure.
        tmpZTGuid = GetGuidByAtype(1)
        If tmpZTGuid <> "" Then
            ImportBudgetNode(tmpZTGuid, 1)
        Else
            MsgBox("建设工程管理节点不存在！")
            Me.mysuccess = False
        End If

        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-机电设备及安装工程..."
        UpdateTenderfrm.ProgressBar1.Value = 30
        tmpZTGuid = GetGuidByAtype(2)
        If tmpZTGuid <> "" Then
            ImportBudgetNode(tmpZTGuid, 2)
        Else
            MsgBox("机电设备及安装工程管理节点不存在！")
            Me.mysuccess = False
        End If
        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-金属结构设备及安装工程..."
        UpdateTenderfrm.ProgressBar1.Value = 40
        tmpZTGuid = GetGuidByAtype(11)
        If tmpZTGuid <> "" Then
            ImportBudgetNode(tmpZTGuid, 11)
        Else
            MsgBox("金属结构设备及安装工程管理节点不存在！")
            Me.mysuccess = False
        End If

        UpdateTenderfrm.Label2.Text = "正在导入施工临时工程清单表..."
        UpdateTenderfrm.ProgressBar1.Value = 50
        ' The return values of these imports are not checked. ImportOtherCost returns False when
        ' its table is empty, but the update goes on.
        ImportMeasuresNode()
        '第三步，导入其他节点表，不包括管理节点，包含管理节点的节点下标为1
        UpdateTenderfrm.Label2.Text = "正在导入其他项目清单表..."
        UpdateTenderfrm.ProgressBar1.Value = 60
        ImportOtherNode()
        UpdateTenderfrm.Label2.Text = "正在导入招标指定费用项表..."
        ImportOtherCost()
        '第四步，导入基础库材料信息
        UpdateTenderfrm.Label2.Text = "正在导入招标材料要求表..."
        UpdateTenderfrm.ProgressBar1.Value = 70
        ImportBasicList()
        '第五步，导入招标文件中的一些特殊信息
        Call xmxx()   '导入项目信息
        Call Getzbbzsm()    '导入编制说明
        UpdateTenderfrm.ProgressBar1.Value = 80
        '第六步，更新造价信息
        Call freshAmount() '先根据项目划分表中的工程量计算单位工程量
        ' This merge runs after freshAmount and before XMQDJLS and Jllevel. The rows it inserts
        ' are therefore already in GridM when those two run.
        UpdateZjInfo(tmpGridM)
        '赋值其他的信息
        cxjsing = False
        YNsrdeh = True
        Call XMQDJLS()
        Call Jllevel()

        UpdateTenderfrm.ProgressBar1.Value = 90
        FXMQD.GridM.Refresh()
        UpdateTenderfrm.ProgressBar1.Value = 100
        '进行一个恢复的判断
        If Me.mysuccess Then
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
        ' Reached on both outcomes, so the tender connection is closed whether the update
        ' succeeded or failed.
        Closeconnectdatebase()
    End Sub
    ''' <summary>
    ''' Returns proj_ProjectID from the first td_Project row, or shows a message and returns "" when
    ''' the table is empty. A static cursor is used because the code reads RecordCount.
    ''' </summary>
    Public Function GetTenderGuid() As String
        Dim strSQL As String
        strSQL = "select * from td_Project  "
        If RST.State = 1 Then RST.Close()
        RST.Open(strSQL, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            GetTenderGuid = RST.Fields("proj_ProjectID").Value.ToString
            Exit Function
        End If
        MsgBox("招标文件项目信息不存在！")
        GetTenderGuid = ""
    End Function
    '询问如果工程中增加一个造价项目的时候，是否会自动插入细目内容，以及可否手工添加
    Public Function SearchRowIDExist(ByVal ARowID As String, ByVal Atype As Integer) As Boolean
        Dim i, j As Integer
        Dim tmp As Boolean
        Dim ASPEC() As String
        Dim Aagin As Integer
        If Trim(ARowID) = "" Then
            Return True
        End If
        If Atype = 0 Then
            Aagin = Val(ARowID)
        ElseIf Atype = 1 Then
            ASPEC = Split(ARowID.Split(",").GetValue(0), "-")
        End If
        ASPEC = Split(ARowID, ",")
        With FXMQD.GridM
            If Atype = 0 Then
                tmp = False
                For i = 1 To .Rows - 1
                    ' The scan does not stop at the first match. Tags are compared through Val, so
                    ' a tag of "12" matches a reference of "12.0".
                    If Val(.Cell(i, 2).Tag) = Aagin Then
                        tmp = True
                    End If
                Next
                If Not (tmp) Then
                    Return False
                End If
            ElseIf Atype = 1 Then
                For j = 0 To ASPEC.Length - 1
                    tmp = False
                    For i = 1 To .Rows - 1
                        If Val(.Cell(i, 2).Tag) = Val(ASPEC(j)) Then
                            tmp = True
                        End If
                    Next
                    If Not (tmp) Then
                        Return False
                    End If
                Next
            End If
        End With
        Return True
    End Function

    ''' <summary>
    ''' Finds the rebuilt GridM row for snapshot row ARow and copies the snapshot's pricing choices
    ''' onto it. Columns 38 and 40 are always copied. Columns 15 and 16 are copied only where the
    ''' imported row left them blank, so a provisional price set by ImportBudgetNode wins.
    ''' </summary>
    Public Function SearchRowbyGuid(ByVal AGrid As FlexCell.Grid, ByVal ARow As Integer) As Integer
        Dim I As Integer
        With FXMQD.GridM
            For I = 1 To .Rows - 1
                ' Uses the first GridM row whose column-1 tag equals the snapshot row's tag (the
                ' temporary-works root by its column-21 tag "4"). The result is -1 when no row
                ' matches.
                If .Cell(I, 1).Tag = AGrid.Cell(ARow, 1).Tag Or (AGrid.Cell(ARow, 21).Tag = "4" And .Cell(I, 21).Tag = "4") Then
                    '将操作的行的方式记录下来，
                    .Cell(I, 3).Tag = AGrid.Cell(ARow, 1).Tag
                    .Cell(I, 38).Text = AGrid.Cell(ARow, 38).Text
                    .Cell(I, 40).Text = AGrid.Cell(ARow, 40).Text
                    If .Cell(I, 15).Text = "" Then .Cell(I, 15).Text = AGrid.Cell(ARow, 15).Text
                    If .Cell(I, 16).Text = "" Then .Cell(I, 16).Text = AGrid.Cell(ARow, 16).Text
                    ' For "引用单价" the column-15 tag is checked as one row reference, and for "引用基数"
                    ' as a comma list. If any reference is missing, the rebuilt row keeps its own
                    ' column-23 text and column-15 tag.
                    If AGrid.Cell(ARow, 23).Text = "引用单价" Then
                        If Not (AGrid.Cell(ARow, 15).Tag = "") And SearchRowIDExist(AGrid.Cell(ARow, 15).Tag, 0) Then
                            .Cell(I, 23).Text = AGrid.Cell(ARow, 23).Text
                            .Cell(I, 15).Tag = AGrid.Cell(ARow, 15).Tag
                        End If
                    ElseIf AGrid.Cell(ARow, 23).Text = "引用基数" Then
                        If Not (AGrid.Cell(ARow, 15).Tag = "") And SearchRowIDExist(AGrid.Cell(ARow, 15).Tag, 1) Then
                            .Cell(I, 23).Text = AGrid.Cell(ARow, 23).Text
                            .Cell(I, 15).Tag = AGrid.Cell(ARow, 15).Tag
                        End If
                    End If
                    Return I
                End If
            Next
        End With
        Return -1
    End Function
    ''' <summary>
    ''' Copies snapshot row ARow into GridM as the last child of row ANewRow. The new row goes
    ''' before the first later row whose level is not deeper than ANewRow's level, or at the end if
    ''' none is found. Example: ANewRow at level 2, followed by rows at levels 3, 3 and 2. The copy
    ''' goes before that level-2 row.
    ''' </summary>
    Public Sub InsertNewGridM(ByVal AGrid As FlexCell.Grid, ByVal Alevel As Integer, ByVal ANewRow As Integer, ByVal ARow As Integer)
        Dim i, j, k As Integer
        Dim strs(20) As String
        With FXMQD.GridM
            j = .Cell(ANewRow, 5).Tag
            k = .Rows
            For i = ANewRow + 1 To .Rows - 1
                If Val(.Cell(i, 5).Tag) <= j Then
                    k = i
                    Exit For
                End If
            Next
            If k = .Rows Then
                .AddItem("", True)
            Else
                .InsertRow(k, 1)
            End If
            For i = 1 To .Cols - 1
                .Cell(k, i).Text = AGrid.Cell(ARow, i).Text
                .Cell(k, i).Tag = AGrid.Cell(ARow, i).Tag
            Next
            ' These tags are cleared so the copy carries no tender GUID and no node markers.
            ' SearchRowbyGuid matches GridM rows by their column-1 tag, so this copy cannot be
            ' mistaken for a tender node.
            .Cell(k, 1).Tag = ""
            .Cell(k, 20).Tag = ""
            .Cell(k, 21).Tag = ""
            .Cell(k, 22).Tag = ""
            ' The copy's level is ANewRow's level plus Alevel. UpdateZjInfo passes 1, which makes
            ' the copy a direct child.
            .Cell(k, 5).Tag = j + Alevel
        End With
    End Sub
    '首先更新划分表的信息,应该只更新第一级节点下的信息
    Public Function UpdateZjInfo(ByVal AGrid As FlexCell.Grid) As Boolean
        Dim SearchRow, i, j As Integer
        Dim TmpART(20) As Integer
        Dim k As Integer
        Dim tmpART1(20) As Integer
        k = -1
        SearchRow = 0
        Dim tmp As Boolean
        With AGrid
            For i = 0 To 19
                TmpART(i) = -1
                tmpART1(i) = -1
            Next
            Dim tmpLevel As Integer
            For i = 1 To .Rows - 1
                tmpLevel = .Cell(i, 5).Tag
                If Not (.Cell(i, 1).Tag = "") And .Cell(i, 20).Tag = "1" Then
                    SearchRow = SearchRowbyGuid(AGrid, i)
                    k = .Cell(i, 5).Tag
                    tmpART1(k) = i
                    If SearchRow = -1 Then
                        For j = k To 19
                            TmpART(j) = -1
                        Next
                    End If
                ElseIf Not (SearchRow = -1) And Not (i = 1) And Not (k = -1) And SearchRow > 0 Then
                    If tmpLevel = k + 1 Then
                        '首先查找插入的位置，然后将行拷贝到制定的地方去
                        InsertNewGridM(AGrid, 1, SearchRow, i)
                    End If
                End If

            Next
        End With
        Return tmp
    End Function
    ''' <summary>
    ''' Writes the type-1 management node's ID into the column-1 tag of GridM row 1. Row 1 is the
    ''' row Button_Click keeps when it cuts the grid. The node is marked with tags 20 and 22 set to
    ''' 1, like the other imported nodes.
    ''' </summary>
    Public Function ImportManageNode() As Boolean
        Dim RCount As Integer
        Dim strSQL As String

        strSQL = "select * from td_ManageNode  where mano_Type=1"
        If RST.State = 1 Then RST.Close()
        RST.Open(strSQL, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        RCount = RST.RecordCount
        If RCount > 0 Then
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
        ' Returns True even when no management node of type 1 exists; the update is marked failed.
        Return True
    End Function
    ''' <summary>
    ''' Reads three tables in order. TenderFile gives ZT_ZBVersion and is skipped when empty.
    ''' td_Project gives ZT_PGuid and the project name. The area ID from td_VerInfo must equal
    ''' ZT_AreaID after trimming. Returns False when td_Project or td_VerInfo is empty, or when the
    ''' areas differ.
    ''' </summary>
    Public Function ImportTenderFile() As Boolean
        Dim RCount As Integer
        Dim strSQL As String
        Dim tmpRow As Integer
        '先将招标文件的编号读到工程文件中
        strSQL = "select * from TenderFile  "
        If RST.State = 1 Then RST.Close()
        RST.Open(strSQL, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        RCount = RST.RecordCount
        If RCount > 0 Then
            '将招标文件的版本记录加入到特殊字段中
            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString
        End If
        RST.Close()
        '首先导入管理节点信息
        strSQL = "select * from td_Project  "
        If RST.State = 1 Then RST.Close()
        RST.Open(strSQL, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        RCount = RST.RecordCount
        If RCount > 0 Then
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString
            ' The project name is written to FrmMAIN.Grid8 only when GetPRowbyCode returns a row
            ' index of 0 or more.
            tmpRow = GetPRowbyCode("GCMC")
            If tmpRow > -1 Then
                FrmMAIN.Grid8.Cell(tmpRow, 2).Text = RST.Fields("proj_Name").Value.ToString
            End If
        Else
            MsgBox("招标文件项目信息不存在！")
            Return False
        End If
        strSQL = "select * from td_VerInfo"
        If RST.State = 1 Then RST.Close()
        RST.Open(strSQL, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        RCount = RST.RecordCount
        If RCount > 0 Then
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
    '获取工程GUID，主要根据专业名称的方式
    '1，建设工程,2机电设备及安装工程，3，金属结构设备及安装工程
    Public Function GetGuidByAtype(ByVal ASpecType As Integer) As String
        Dim RCount As Integer
        Dim strSQL As String

        strSQL = "select * from td_ManageNode  where mano_SpecType= " & ASpecType
        If RST.State = 1 Then RST.Close()
        RST.Open(strSQL, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        RCount = RST.RecordCount
        If RCount > 0 Then
            GetGuidByAtype = RST.Fields("mano_ManageNodeID").Value.ToString
            Exit Function
        End If
        GetGuidByAtype = ""
    End Function

    ''' <summary>
    ''' Appends two blank GridM rows, each with a level tag of ALevel + 1.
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
    ''' Appends one GridM row for each budget node under management node AGuid. Rows come in
    ''' buno_IdxCode order, so every parent comes before its children. Each 3 characters of code
    ''' adds a level: "001" gives Int(3/3)+1 = 2, and "001002" gives 3.
    ''' </summary>
    Public Function ImportBudgetNode(ByVal AGuid As String, ByRef AType As Integer) As Boolean

        Dim strSQL As String
        Dim tRST As New Recordset
        Dim alevel As Integer
        strSQL = "select * from td_BudgetNode  where buno_ManageNodeID='" & Replace(AGuid, "'", "''") & "' order by buno_IdxCode asc"
        If tRST.State = 1 Then tRST.Close()
        tRST.Open(strSQL, CNN)

        Do While Not tRST.EOF
            With FXMQD.GridM
                alevel = Int(tRST.Fields("buno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                ' The "001" root takes the management node's GUID and the spec type as tags.
                ' SearchRowbyGuid can then match it to the snapshot's root for the same section.
                If tRST.Fields("buno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = tRST.Fields("buno_ManageNodeID").Value.ToString 'Cell_DXH'记录预算节点对应的GUID，制作费用性项目的时间使用
                    .Cell(.Rows - 1, 21).Tag = AType
                Else
                    .Cell(.Rows - 1, 1).Tag = tRST.Fields("buno_BudgetNodeID").Value.ToString 'Cell_DXH'记录预算节点对应的GUID，制作费用性项目的时间使用
                End If
                ' The tag is .Rows read after AddItem, which is the new row's index plus one.
                ' SearchRowIDExist checks references against these values.
                .Cell(.Rows - 1, 2).Tag = .Rows 'Cell_GCLTAG 为了方便进行工程量套来处理
                .Cell(.Rows - 1, 5).Tag = alevel
                .Cell(.Rows - 1, 10).Tag = "True"
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                .Cell(.Rows - 1, 3).Text = tRST.Fields("buno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = tRST.Fields("buno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = tRST.Fields("buno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = tRST.Fields("buno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = tRST.Fields("buno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = tRST.Fields("buno_JobContent").Value.ToString

                If tRST.Fields("buno_Type").Value.ToString = "2" Then '只有合价项目才会有工程量
                    ' A Null amount leaves the cell blank. Otherwise Val normalises the text, so
                    ' "12.50" is shown as 12.5.
                    .Cell(.Rows - 1, 12).Text = IIf(IsDBNull(tRST.Fields("buno_Amount").Value) = True, "", Val(tRST.Fields("buno_Amount").Value.ToString))
                End If
                '如果是暂定金额项目，则需要提取暂列金额
                If tRST.Fields("buno_BudgetType").Value.ToString = "1" Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    If IsDBNull(tRST.Fields("buno_BidPriceHyder").Value) = True Then
                    ElseIf Not (Val(tRST.Fields("buno_BidPriceHyder").Value) = 0) Then
                        .Cell(.Rows - 1, 15).Text = tRST.Fields("buno_BidPriceHyder").Value.ToString
                    End If
                    If IsDBNull(tRST.Fields("buno_EquPriceHyder").Value) = True Then
                    ElseIf Not (Val(tRST.Fields("buno_EquPriceHyder").Value) = 0) Then
                        .Cell(.Rows - 1, 16).Text = tRST.Fields("buno_EquPriceHyder").Value.ToString
                    End If
                End If
                .Cell(.Rows - 1, 20).Text = tRST.Fields("buno_Memo").Value.ToString
                .Cell(.Rows - 1, 48).Text = tRST.Fields("buno_PonitBill").Value.ToString '参考图纸信息
            End With
            tRST.MoveNext()
        Loop
        tRST.Close()
        Return True
    End Function
    ''' <summary>
    ''' Appends the temporary-works rows after the three budget sections. It uses meno_IdxCode order
    ''' and the same level rule as ImportBudgetNode. Non-root rows carry meno_BudgetType as their
    ''' column-21 tag.
    ''' </summary>
    Public Function ImportMeasuresNode() As Boolean
        Dim strSQL As String
        Dim tRST As New Recordset
        Dim alevel As Integer
        With FXMQD.GridM
            strSQL = "select * from td_MeasuresNode   order by meno_IdxCode asc"
            If tRST.State = 1 Then tRST.Close()
            tRST.Open(strSQL, CNN)
            Do While Not tRST.EOF
                alevel = Int(tRST.Fields("meno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                If tRST.Fields("meno_IdxCode").Value.ToString = "001" Then
                    ' The temporary-works root gets a fresh GUID on every import, so SearchRowbyGuid
                    ' matches it to the snapshot's root by its column-21 tag 4 instead.
                    .Cell(.Rows - 1, 1).Tag = System.Guid.NewGuid.ToString.ToUpper 'Cell_DXH'记录预算节点对应的GUID，制作费用性项目的时间使用
                    .Cell(.Rows - 1, 21).Tag = 4
                Else
                    .Cell(.Rows - 1, 1).Tag = tRST.Fields("meno_MeasuresNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = tRST.Fields("meno_BudgetType").Value.ToString
                End If
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = alevel
                .Cell(.Rows - 1, 10).Tag = "True"
                '导入措施的时候，需要将所有指定价和其他价赋值到taG中
                If Val(tRST.Fields("meno_BidPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = tRST.Fields("meno_BidPriceHyder").Value.ToString
                End If
                If Val(tRST.Fields("meno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & tRST.Fields("meno_BidPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                .Cell(.Rows - 1, 3).Text = tRST.Fields("meno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = tRST.Fields("meno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = tRST.Fields("meno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = tRST.Fields("meno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = tRST.Fields("meno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = tRST.Fields("meno_JobContent").Value.ToString
                If tRST.Fields("meno_Type").Value.ToString = "2" Then '只有合价项目才会有工程量
                    .Cell(.Rows - 1, 12).Text = IIf(IsDBNull(tRST.Fields("meno_Amount").Value) = True, "", Val(tRST.Fields("meno_Amount").Value.ToString))
                End If
                .Cell(.Rows - 1, 20).Text = tRST.Fields("meno_Memo").Value.ToString
                tRST.MoveNext()
            Loop
        End With
        tRST.Close()
        Return True
    End Function
    ''' <summary>
    ''' Appends the other-item rows and skips the "001" root. Here the level is code length divided
    ''' by 3 with no +1, so "001002" gives level 2, the same level as a "001" budget root.
    ''' </summary>
    Public Function ImportOtherNode() As Boolean
        Dim strSQL As String
        Dim tRST As New Recordset
        Dim alevel As Integer
        With FXMQD.GridM
            strSQL = "select * from td_OtherNode   order by otno_IdxCode asc"
            If tRST.State = 1 Then tRST.Close()
            tRST.Open(strSQL, CNN)

            Do While Not tRST.EOF
                If tRST.Fields("otno_IdxCode").Value.ToString = "001" Then
                    '第一行组价信息不用导入
                    tRST.MoveNext()
                    Continue Do
                End If
                alevel = Int(tRST.Fields("otno_IdxCode").Value.ToString.Length / 3)
                .AddItem("", True)
                .Cell(.Rows - 1, 1).Tag = tRST.Fields("otno_OtherNodeID").Value.ToString
                ' The type is stored through Val, so a non-numeric or Null otno_Type becomes 0
                ' rather than raising an error.
                .Cell(.Rows - 1, 21).Tag = Val(tRST.Fields("otno_Type").Value)
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = alevel
                .Cell(.Rows - 1, 10).Tag = "True"
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                .Cell(.Rows - 1, 3).Text = tRST.Fields("otno_Idx").Value.ToString
                .Cell(.Rows - 1, 6).Text = tRST.Fields("otno_Name").Value.ToString
                .Cell(.Rows - 1, 10).Text = tRST.Fields("otno_Unit").Value.ToString
                .Cell(.Rows - 1, 12).Text = IIf(IsDBNull(tRST.Fields("otno_Amount").Value) = True, "", Val(tRST.Fields("otno_Amount").Value.ToString))
                .Cell(.Rows - 1, 15).Text = tRST.Fields("otno_Price").Value.ToString
                .Cell(.Rows - 1, 17).Text = tRST.Fields("otno_Total").Value.ToString
                .Cell(.Rows - 1, 20).Text = tRST.Fields("otno_Memo").Value.ToString
                tRST.MoveNext()
            Loop
        End With
        tRST.Close()
        Return True
    End Function
    ''' <summary>
    ''' Writes otco_Formula from the first td_OtherCost row into the GCSJ row of FrmMAIN.Grid8 and
    ''' locks that cell. When the table is empty it shows a message and returns False.
    ''' </summary>
    Public Function ImportOtherCost() As Boolean
        Dim strSQL As String
        Dim tRST As New Recordset
        Dim tmpRow As Integer
        strSQL = "select * from td_OtherCost "
        If tRST.State = 1 Then tRST.Close()
        tRST.Open(strSQL, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If tRST.RecordCount > 0 Then
            tmpRow = GetPRowbyCode("GCSJ")
            If tmpRow > -1 Then
                FrmMAIN.Grid8.Cell(tmpRow, 2).Text = tRST.Fields("otco_Formula").Value.ToString '其他项目中的固定值计算公式
                FrmMAIN.Grid8.Cell(tmpRow, 2).Locked = True
            End If
            FrmMAIN.Grid8.Refresh()
            tRST.Close()
            Return True
        End If
        MsgBox("招标指定分析费用项表不存在！")
        tRST.Close()
        Return False

    End Function

    ''' <summary>
    ''' Refreshes the material list in FCLK.GRID1 from td_BasicList. It first clears the
    ''' provisional-material and tender-GUID columns on every row. Then, for each tender material,
    ''' it updates every row whose column-1 code matches, or appends a row when none does. Each
    ''' matched row is locked.
    ''' </summary>
    Public Function ImportBasicList() As Boolean

        Dim tRST As New Recordset
        Dim strSQL As String
        Dim Bfind As Boolean
        strSQL = "select * from td_BasicList   "
        If tRST.State = 1 Then tRST.Close()
        With FCLK.GRID1
            tRST.Open(strSQL, CNN)
            ' The grid-wide unlock sits inside the row loop, so it happens only when the grid has
            ' data rows.
            For i = 1 To .Rows - 1
                .Cell(i, GRID_COL("暂定材料")).Text = ""
                .Cell(i, GRID_COL("招标材料GUID")).Text = ""
                .Locked = False
            Next
            .AutoRedraw = True
            .Refresh()
            Do While Not tRST.EOF
                Bfind = False

                For i = 1 To .Rows - 1
                    ' The loop does not exit on a match, so duplicate codes in the grid are all
                    ' overwritten with the same tender values.
                    If .Cell(i, 1).Text = tRST.Fields("bali_Code").Value.ToString Then
                        .Cell(i, 2).Text = tRST.Fields("bali_Name").Value.ToString
                        .Cell(i, 3).Text = tRST.Fields("bali_Spec").Value.ToString
                        .Cell(i, 4).Text = tRST.Fields("bali_Unit").Value.ToString
                        .Cell(i, 8).Text = tRST.Fields("bali_Price").Value.ToString
                        ' A zero or blank PriceHyder keeps the row's existing column-7 value.
                        If Not (Val(tRST.Fields("bali_PriceHyder").Value.ToString) = 0) Then
                            .Cell(i, 7).Text = tRST.Fields("bali_PriceHyder").Value.ToString
                        End If
                        .Cell(i, GRID_COL("备注")).Text = tRST.Fields("bali_Memo").Value.ToString
                        ' State "2" marks a provisional-price material. The material GUID is
                        ' stored in the row, and the 主材 column is set to 1.
                        If tRST.Fields("bali_State").Value.ToString = "2" Then
                            .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料"
                            .Cell(i, GRID_COL("招标材料GUID")).Text = tRST.Fields("bali_BasicListID").Value.ToString
                            .Cell(i, GRID_COL("主材")).Text = 1
                        End If
                        .Row(i).Locked = True
                        Bfind = True
                    End If
                Next
                If Bfind = False Then
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Text = tRST.Fields("bali_Code").Value.ToString
                    .Cell(.Rows - 1, 2).Text = tRST.Fields("bali_Name").Value.ToString
                    .Cell(.Rows - 1, 3).Text = tRST.Fields("bali_Spec").Value.ToString
                    .Cell(.Rows - 1, 4).Text = tRST.Fields("bali_Unit").Value.ToString
                    .Cell(.Rows - 1, 8).Text = tRST.Fields("bali_Price").Value.ToString
                    If Not (Val(tRST.Fields("bali_PriceHyder").Value.ToString) = 0) Then
                        .Cell(i, 7).Text = tRST.Fields("bali_PriceHyder").Value.ToString
                    End If
                    .Cell(.Rows - 1, GRID_COL("备注")).Text = tRST.Fields("bali_Memo").Value.ToString
                    If tRST.Fields("bali_State").Value.ToString = "2" Then
                        .Cell(.Rows - 1, GRID_COL("暂定材料")).Text = "暂定价材料"
                        .Cell(.Rows - 1, GRID_COL("招标材料GUID")).Text = tRST.Fields("bali_BasicListID").Value.ToString
                        .Cell(i, GRID_COL("主材")).Text = 1
                    End If
                    .Row(i).Locked = True
                End If
                tRST.MoveNext()
            Loop
            .AutoRedraw = True
            .Refresh()
        End With
        tRST.Close()
        Return True
    End Function


    ''' <summary>
    ''' Returns aupa_ParaValue from the td_AuditPara row named ASpecType. Because of On Error Resume
    ''' Next, a missing row or a failed read leaves the return value unassigned instead of raising
    ''' an error.
    ''' </summary>
    Public Function Getxmxx(ByVal ASpecType As String) As String
        On Error Resume Next
        Dim tRST As ADODB.Recordset
        Dim strSQL As String
        Dim tmp As String

        strSQL = "select * from td_AuditPara  where aupa_ParaName= '" & Replace(ASpecType, "'", "''") & "'"
        If RST.State = 1 Then RST.Close()
        RST.Open(strSQL, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Getxmxx = RST.Fields("aupa_ParaValue").Value
    End Function
    ''' <summary>
    ''' Fills the value column of FrmMAIN.GridZB. Row 1 takes AQSCRate with a percent sign. Row 2
    ''' takes YQXRate divided by 10, so "25" becomes "2.5%". Row 3 takes AssurePrice × ZRXRate × 10,
    ''' so 100 and 0.5 give 500.
    ''' </summary>
    Public Sub xmxx()
        With FrmMAIN.GridZB
            .Cell(1, 3).Text = Getxmxx("AQSCRate") & "%"
            .Cell(2, 3).Text = Val(Getxmxx("YQXRate")) / 10 & "%"
            .Cell(3, 3).Text = Val(Getxmxx("AssurePrice")) * Val(Getxmxx("ZRXRate")) * 10
        End With

    End Sub
    ''' <summary>
    ''' Copies Proj_Memo from the first td_Project row into FrmMAIN.RichTextBoxPrintCtrl1. Errors
    ''' are ignored, so an empty table or a failed query leaves the text box unchanged.
    ''' </summary>
    Public Function Getzbbzsm() As String
        On Error Resume Next
        Dim tRST As ADODB.Recordset
        Dim strSQL As String
        Dim tmp As String
        strSQL = "select * from td_Project "
        If RST.State = 1 Then RST.Close()
        RST.Open(strSQL, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        FrmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value.ToString

    End Function
End Class
