' Updates the open pricing project from a tender file and merges the user's own rows back in.
' Button_Click runs the whole sequence. It backs up the project document through Savefile and
' snapshots FXMQD.GridM. It then copies the tender file to ZT_TempPath, opens the connection and
' checks the tender's project ID. Next it cuts GridM down and rebuilds it from the tender tables
' through the Import* methods, in the order they are called. UpdateZjInfo must come after every
' import, because it matches the snapshot against the rebuilt rows through SearchRowbyGuid and
' InsertNewGridM. The methods share GridM, the recordset RST, the connection Cnn and the field
' mysuccess.
Imports ADODB

Public Class ZT_TZUpdateTender
    ''' <summary>
    ''' Success flag for one run of Button_Click. It is set to True at the start, and any step can
    ''' clear it: Savefile, ImportManageNode, or a missing spec node. It decides whether the run
    ''' finishes in the success branch or the failure branch; a False result from ImportOtherCost
    ''' does not touch it.
    ''' </summary>
    Dim mysuccess As Boolean
    ''' <summary>
    ''' Copies the current project document from Stpath to AOutPath by loading it into an
    ''' XmlDocument and saving it again. Stpath then points at the new file, so later saving through
    ''' CLBCGC.baocun works on the copy.
    ''' </summary>
    Public Sub Savefile(ByVal AOutPath As String)
        ' A failed load or save restores Stpath, clears mysuccess and skips baocun and the
        ' progress update.
        On Error GoTo SaveFailed
        Dim Doc As New System.Xml.XmlDocument
        ' With no resolver, Load does not fetch external DTDs or entities named in the document.
        Doc.XmlResolver = Nothing
        ' Keeps the old path so that the error handler can put Stpath back.
        Stpath1 = Stpath
        UpdateTenderfrm.Label2.Text = "新建投标项目..."

        Stpath = AOutPath
        ' Stpath has already changed, so the source must be read from Stpath1.
        Doc.Load(Stpath1)
        Doc.Save(Stpath)
        CLBCGC.baocun()
        UpdateTenderfrm.ProgressBar1.Value = 10
        Exit Sub
SaveFailed:
        Stpath = Stpath1
        mysuccess = False
        MsgBox(Err.Description)
    End Sub
    Public Sub Button_Click()
        Dim mii As Integer
        Dim mjj As Integer
        Dim mSFJ As New FlexCell.Grid
        '验证数据的有效性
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
        Dim ATipGuid As String
        Dim AZBFileName As String = UpdateTenderfrm.TextBox1.Text
        Dim AOutputPath As String = UpdateTenderfrm.TextBox2.Text
        UpdateTenderfrm.ProgressBar1.Value = 0
        UpdateTenderfrm.Label2.Text = ""

        ' Reset here on every run, because the later steps only ever set it to False.
        mysuccess = True

        initPath()

        UpdateTenderfrm.Label2.Text = "正在备份以前数据..."
        ' On failure Savefile has already shown the error, and the exit happens before GridM is
        ' touched.
        Savefile(AOutputPath)
        If mysuccess = False Then Exit Sub
        UpdateTenderfrm.ProgressBar1.Value = 20


        ' Snapshot grid: one header row and 50 columns. Each data row of GridM is appended by
        ' AddItem just before it is filled, so snapshot row mii lines up with GridM row mii. Both
        ' text and tag are kept, so UpdateZjInfo can later read the GUIDs, level tags and
        ' reference tags.
        mSFJ.Rows = 1
        mSFJ.Cols = 50

        Dim mbgridm As FlexCell.Grid
        mbgridm = FXMQD.GridM
        For mii = 1 To mbgridm.Rows - 1
            mSFJ.AddItem("", True)
            For mjj = 1 To mbgridm.Cols - 1
                mSFJ.Cell(mii, mjj).Text = mbgridm.Cell(mii, mjj).Text
                mSFJ.Cell(mii, mjj).Tag = mbgridm.Cell(mii, mjj).Tag
            Next
        Next
        ' This only drops the local reference; FXMQD.GridM itself is unchanged.
        mbgridm = Nothing

        '复制并打开招标文件
        FileCopy(AZBFileName, ZT_TempPath)

        connectdatebase()

        '检查标底文件和项目是否对应
        ATipGuid = GetTenderGuid()
        ' ZT_PGuid must equal the tender's proj_ProjectID. A mismatch, or an empty td_Project,
        ' stops here with GridM unchanged, but the backup at AOutputPath has already been written.
        If ZT_PGuid <> ATipGuid Then
            MsgBox("标底文件并非出自同一标底，请重新导入组价！")
            Closeconnectdatebase()
            Exit Sub
        End If

        UpdateTenderfrm.Label2.Text = "正在导入项目划分表 ..."
        UpdateTenderfrm.ProgressBar1.Value = 20
        '获取项目划分表
        If Not ImportTenderFile() Then
            Closeconnectdatebase()
            Exit Sub
        End If
        ' These flags stay set while the rows load and are flipped back after UpdateZjInfo,
        ' before the recalculations in XMQDJLS and Jllevel.
        YNCX = False
        Module1.cxjsing = True
        YNsrdeh = False
        ' Redraw stays off while hundreds of rows may be appended. Both end branches turn it back
        ' on.
        FXMQD.GridM.AutoRedraw = False

        ' Keeps header row 0 and row 1, which ImportManageNode tags as the root. Every import
        ' method below appends after it, so the order of the calls fixes the row order.
        FXMQD.GridM.Rows = 2
        Call ImportManageNode()

        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."
        ' The three spec types are imported in the order 1, 2, 11. A missing node shows a message
        ' and clears mysuccess, but the import carries on with the next one.
        ATipGuid = GetGuidByAtype(1)
        If ATipGuid <> "" Then
            Call ImportBudgetNode(ATipGuid, 1)
        Else
            MsgBox("建设工程管理节点不存在！")
            mysuccess = False
        End If
        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-机电设备及安装工程..."
        UpdateTenderfrm.ProgressBar1.Value = 30
        ATipGuid = GetGuidByAtype(2)
        If ATipGuid <> "" Then
            Call ImportBudgetNode(ATipGuid, 2)
        Else
            MsgBox("机电设备及安装工程管理节点不存在！")
            mysuccess = False
        End If
        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-金属结构设备及安装工程..."
        UpdateTenderfrm.ProgressBar1.Value = 40
        ATipGuid = GetGuidByAtype(11)
        If ATipGuid <> "" Then
            Call ImportBudgetNode(ATipGuid, 11)
        Else
            MsgBox("金属结构设备及安装工程管理节点不存在！")
            mysuccess = False
        End If
        UpdateTenderfrm.Label2.Text = "正在导入施工临时工程清单表..."
        UpdateTenderfrm.ProgressBar1.Value = 50
        Call ImportMeasuresNode()

        UpdateTenderfrm.Label2.Text = "正在导入其他项目清单表..."
        UpdateTenderfrm.ProgressBar1.Value = 60
        Call ImportOtherNode()

        UpdateTenderfrm.Label2.Text = "正在导入招标指定费用项表..."

        ' The result is ignored, so an empty td_Office cost table does not fail the run.
        Call ImportOtherCost()

        UpdateTenderfrm.Label2.Text = "正在导入其他专业表..."

        Call ImportOtherSpec()

        UpdateTenderfrm.Label2.Text = "正在导入招标材料要求表..."
        UpdateTenderfrm.ProgressBar1.Value = 70
        Call ImportBasicList()
        ' Fills the bid parameter grid and the tender memo text box on the main form.
        Call xmxx()
        Call Getzbbzsm()
        UpdateTenderfrm.ProgressBar1.Value = 80
        freshAmount()
        '更新预留字段
        Call UpdateZjInfo(mSFJ)
        Module1.cxjsing = False
        Module1.YNsrdeh = True
        Call XMQDJLS()
        Call Jllevel()
        UpdateTenderfrm.ProgressBar1.Value = 90
        FXMQD.GridM.Refresh()
        UpdateTenderfrm.ProgressBar1.Value = 100

        ' On failure the rebuilt rows stay in GridM, YNCX stays False and the form stays open. On
        ' success the form is closed and disposed.
        If mysuccess Then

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

        ' Reached from both branches. Only the early exits above close the connection themselves.
        Closeconnectdatebase()
    End Sub
    ''' <summary>
    ''' Reads the first td_Project row. The static cursor makes RecordCount usable for the empty
    ''' test. RST is left open; every query in this class closes it first if it is open.
    ''' </summary>
    Public Function GetTenderGuid() As String
        Dim mstrsql As String
        mstrsql = "select * from td_Project  "
        If RST.State = ObjectStateEnum.adStateOpen Then RST.Close()
        RST.Open(mstrsql, Cnn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            GetTenderGuid = RST.Fields("proj_ProjectID").Value.ToString
        Else
            MsgBox("招标文件项目信息不存在！")
            GetTenderGuid = ""
        End If
    End Function
    ''' <summary>
    ''' Checks that the row IDs referenced by a snapshot row still exist in GridM. It compares them
    ''' with the col 2 tags that the import methods write. A blank ID counts as existing. Atype 0
    ''' checks one numeric ID. Atype 1 checks a comma-separated list, and every element must match
    ''' some row, for example "12,15" needs rows tagged 12 and 15. Any other Atype returns True
    ''' without searching.
    ''' </summary>
    Public Function SearchRowIDExist(ByVal ARowID As String, ByVal Atype As Integer) As Boolean
        Dim mlevel As Integer
        Dim mrow As Integer
        Dim myfound As Boolean
        Dim mycode() As String
        Dim Id As Integer
        If Trim(ARowID) = "" Then
            SearchRowIDExist = True
            Exit Function
        End If
        If Atype = 0 Then
            Id = Val(ARowID)
        ElseIf Atype = 1 Then
            mycode = Split(ARowID.Split(",").GetValue(0), "-")
        End If
        ' Val reads only the leading number of each element, so an element such as 12-3 is
        ' compared as 12.
        mycode = Split(ARowID, ",")
        With FXMQD.GridM
            If Atype = 0 Then
                myfound = False
                For mrow = 1 To .Rows - 1
                    If Val(.Cell(mrow, 2).Tag) = Id Then
                        myfound = True
                    End If
                Next
                ' Any row may match; the scan does not stop at the first hit, but the result is
                ' the same.
                If Not myfound Then SearchRowIDExist = False : Exit Function
            ElseIf Atype = 1 Then
                For mlevel = 0 To mycode.Length - 1
                    myfound = False
                    For mrow = 1 To .Rows - 1
                        If Val(.Cell(mrow, 2).Tag) = Val(mycode(mlevel)) Then
                            myfound = True
                        End If
                    Next
                    If Not myfound Then SearchRowIDExist = False : Exit Function
                Next
            End If
        End With

        SearchRowIDExist = True
    End Function
    ''' <summary>
    ''' Returns the GridM row whose col 1 tag equals the snapshot row's GUID (the temporary-works
    ''' root by its col 21 tag "4"), or -1. It restores
    ''' cols 38 and 40, and restores a reference type in col 23 with its target in the col 15 tag
    ''' only if every referenced row still exists.
    ''' </summary>
    Public Function SearchRowbyGuid(ByVal AGrid As FlexCell.Grid, ByVal ARow As Integer) As Integer
        Dim mRow As Integer
        With FXMQD.GridM
            For mRow = 1 To .Rows - 1
                ' The first matching row wins. The col 21 tag "4" branch pairs the temporary-works
                ' roots whatever their GUIDs are, because ImportMeasuresNode gives that root a new
                ' GUID on every import.
                If .Cell(mRow, 1).Tag = AGrid.Cell(ARow, 1).Tag Or (AGrid.Cell(ARow, 21).Tag = "4" And .Cell(mRow, 21).Tag = "4") Then
                    '更新扩展标识字段
                    .Cell(mRow, 3).Tag = AGrid.Cell(ARow, 1).Tag
                    '查找到相应的行
                    .Cell(mRow, 38).Text = AGrid.Cell(ARow, 38).Text
                    .Cell(mRow, 40).Text = AGrid.Cell(ARow, 40).Text
                    ' Cols 15 and 16 are filled from the snapshot only when still blank. The
                    ' prices that the import set from the tender, such as the provisional prices
                    ' in ImportBudgetNode, therefore take priority.
                    If .Cell(mRow, 15).Text = "" Then .Cell(mRow, 15).Text = AGrid.Cell(ARow, 15).Text
                    If .Cell(mRow, 16).Text = "" Then .Cell(mRow, 16).Text = AGrid.Cell(ARow, 16).Text
                    If AGrid.Cell(ARow, 23).Text = "引用单价" Then
                        If AGrid.Cell(ARow, 15).Tag <> "" And SearchRowIDExist(AGrid.Cell(ARow, 15).Tag, 0) Then
                            .Cell(mRow, 23).Text = AGrid.Cell(ARow, 23).Text
                            .Cell(mRow, 15).Tag = AGrid.Cell(ARow, 15).Tag
                        End If
                    ElseIf AGrid.Cell(ARow, 23).Text = "引用基数" Then
                        If AGrid.Cell(ARow, 15).Tag <> "" And SearchRowIDExist(AGrid.Cell(ARow, 15).Tag, 1) Then
                            .Cell(mRow, 23).Text = AGrid.Cell(ARow, 23).Text
                            .Cell(mRow, 15).Tag = AGrid.Cell(ARow, 15).Tag
                        End If
                    End If

                    SearchRowbyGuid = mRow
                    Exit Function
                End If
            Next
        End With
        SearchRowbyGuid = -1
    End Function
    ''' <summary>
    ''' Inserts a copy of snapshot row ARow as a child of GridM row ANewRow, after the last row of
    ''' that row's subtree. The col 5 tag holds the level. The target is the first later row whose
    ''' level is less than or equal to ANewRow's level, or the end of the grid. For example, with
    ''' ANewRow 10 at level 2 and rows 11 to 13 at levels 3, 3 and 2, the copy is inserted at 13,
    ''' ahead of the old row 13.
    ''' </summary>
    Public Sub InsertNewGridM(ByVal AGrid As FlexCell.Grid, ByVal Alevel As Integer, ByVal ANewRow As Integer, ByVal ARow As Integer)
        Dim ResultSub As Integer
        Dim ABeginNum As Integer
        Dim I As Integer
        Dim mInserRow As Integer
        Dim rowtext(20) As String
        With FXMQD.GridM
            ABeginNum = .Cell(ANewRow, 5).Tag
            ResultSub = .Rows
            For mInserRow = ANewRow + 1 To .Rows - 1
                If Val(.Cell(mInserRow, 5).Tag) <= ABeginNum Then
                    ResultSub = mInserRow
                    Exit For
                End If
            Next
            If ResultSub = .Rows Then
                .AddItem("", True)
            Else
                .InsertRow(ResultSub, 1)
            End If
            ' Copies every column's text and tag from the snapshot row, including the user's own
            ' values.
            For I = 1 To .Cols - 1
                .Cell(ResultSub, I).Text = AGrid.Cell(ARow, I).Text
                .Cell(ResultSub, I).Tag = AGrid.Cell(ARow, I).Tag
            Next I
            ' Clears the GUID, the col 20 import mark and the col 21 root type. A later
            ' SearchRowbyGuid pass then never takes the copied row for a tender node or a root.
            .Cell(ResultSub, 1).Tag = ""
            .Cell(ResultSub, 20).Tag = ""
            .Cell(ResultSub, 21).Tag = ""
            .Cell(ResultSub, 22).Tag = ""
            ' Level is the parent's level plus Alevel, and UpdateZjInfo always passes 1.
            .Cell(ResultSub, 5).Tag = ABeginNum + Alevel

        End With

    End Sub
    ''' <summary>
    ''' Walks the snapshot rows in order. A row with a GUID and col 20 tag "1" came from a tender
    ''' import. Such a row is matched to the rebuilt GridM through SearchRowbyGuid, which also
    ''' restores its user columns. A row without that mark that follows one level below the last
    ''' matched tender row is put back under that row. For example, tender row 8 at level 3 matches
    ''' GridM row 40. Row 9 at level 4 is then inserted under row 40, but row 10 at level 5 is
    ''' skipped because J is not 4.
    ''' </summary>
    Public Function UpdateZjInfo(ByVal AGrid As FlexCell.Grid) As Boolean
        Dim I As Integer, J As Integer '正式预算表行循环变量
        Dim lngF_Row As Integer '根据附件清单序号查找的正式预算表中的行号
        Dim L_NewRowNum(20) As Integer   '真坐标行 用于判断新增行的位置
        Dim L_NewParent(20) As Integer   '用于记录附件清单的上一子目的真坐标行
        Dim L_PreRowNum, iNum As Integer

        ' lngF_Row starts at 0, which the > 0 test below rejects, so rows before the first tender
        ' row are never reinserted.
        L_PreRowNum = -1
        iNum = 0

        With AGrid

            For I = 0 To 19
                L_NewRowNum(I) = -1
                L_NewParent(I) = -1
            Next

            For I = 1 To .Rows - 1
                '对应工程量清单或临建表的节点
                J = CInt(.Cell(I, 5).Tag)      '序号

                ' lngF_Row carries over to the following rows until the next tender row. When that
                ' match is -1, the ElseIf skips all of the unmarked rows under it.
                If .Cell(I, 1).Tag <> "" And .Cell(I, 20).Tag = "1" Then
                    lngF_Row = SearchRowbyGuid(AGrid, I)
                    L_PreRowNum = CInt(.Cell(I, 5).Tag)
                    L_NewParent(L_PreRowNum) = I
                    If lngF_Row = -1 Then
                        For J = L_PreRowNum To 19
                            L_NewRowNum(J) = -1
                        Next
                    End If
                ElseIf lngF_Row <> -1 Then
                    If I <> 1 Then
                        If L_PreRowNum <> -1 And lngF_Row > 0 And J = L_PreRowNum + 1 Then
                            ' Each copy lands at the end of the parent's subtree, and the copies
                            ' before it sit one level deeper, so several children keep their
                            ' snapshot order.
                            Call InsertNewGridM(AGrid, 1, lngF_Row, I)
                        End If
                    End If

                End If
            Next
        End With

    End Function
    ''' <summary>
    ''' Tags row 1 with the mano_Type=1 node ID. It returns True even when that node is missing,
    ''' but then shows a message and clears mysuccess.
    ''' </summary>
    Public Function ImportManageNode() As Boolean
        Dim mstrsql As String
        mstrsql = "select * from td_ManageNode  where mano_Type=1"
        If RST.State = ObjectStateEnum.adStateOpen Then RST.Close()
        RST.Open(mstrsql, Cnn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            With FXMQD.GridM
                .Cell(1, 1).Tag = RST.Fields("mano_ManageNodeID").Value.ToString
                ' The col 20 tag 1 marks the row as a tender row; UpdateZjInfo looks for the value
                ' "1".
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
    ''' Runs three checks on the opened tender. It reads the file version from TenderFile and the
    ''' project ID and name from td_Project. It also requires the td_VerInfo area ID to match
    ''' ZT_AreaID. It returns False after a message when a required table is empty or the area
    ''' differs.
    ''' </summary>
    Public Function ImportTenderFile() As Boolean
        '查找项目招标文件状态，
        Dim mstrsql As String = "select * from TenderFile  "
        Dim iRow As Integer
        If RST.State = ObjectStateEnum.adStateOpen Then RST.Close()
        RST.Open(mstrsql, Cnn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            ' A missing TenderFile row only leaves ZT_ZBVersion unchanged; it does not fail the
            ' import.
            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString
        End If

        RST.Close()

        mstrsql = "select * from td_Project  "
        If RST.State = ObjectStateEnum.adStateOpen Then RST.Close()
        RST.Open(mstrsql, Cnn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            ' ZT_PGuid is overwritten with the tender's project ID. Button_Click has already
            ' compared the two, so they are equal at this point.
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString
            iRow = GetPRowbyCode("GCMC")
            ' GetPRowbyCode results below 0 are treated as not found, and the project name is then
            ' not written.
            If iRow > -1 Then
                FrmMAIN.Grid8.Cell(iRow, 2).Text = RST.Fields("proj_Name").Value.ToString
            End If
        Else
            MsgBox("招标文件项目信息不存在！")
            ImportTenderFile = False
            Exit Function
        End If

        mstrsql = "select * from td_VerInfo"  '导入版本信息检查
        If RST.State = ObjectStateEnum.adStateOpen Then RST.Close()
        RST.Open(mstrsql, Cnn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            ' Both sides are trimmed, so a difference only in surrounding spaces passes. The early
            ' returns leave RST open.
            If Trim(ZT_AreaID) <> Trim(RST.Fields("vein_AreaID").Value.ToString) Then
                MsgBox("模板与招标文件地区不一致！（模板地区ID:" & ZT_AreaID & ";招标文件地区ID:" & RST.Fields("vein_AreaID").Value.ToString & "）")
                ImportTenderFile = False
                Exit Function
            End If
        Else
            MsgBox("版本控制信息不存在！")
            ImportTenderFile = False
            Exit Function
        End If

        RST.Close()
        ImportTenderFile = True
    End Function
    ''' <summary>
    ''' Returns the first td_ManageNode ID for the spec type, or "" when there is none. The integer
    ''' is concatenated into the SQL text.
    ''' </summary>
    Public Function GetGuidByAtype(ByVal ASpecType As Integer) As String
        Dim mstrsql As String
        mstrsql = "select * from td_ManageNode  where mano_SpecType= " & ASpecType
        If RST.State = ObjectStateEnum.adStateOpen Then RST.Close()
        RST.Open(mstrsql, Cnn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            GetGuidByAtype = RST.Fields("mano_ManageNodeID").Value.ToString
        Else
            GetGuidByAtype = ""
        End If
    End Function
    ''' <summary>
    ''' Appends two blank rows, each one level below ALevel.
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
    ''' Appends the budget nodes of one manage node to GridM, ordered by buno_IdxCode. The level
    ''' comes from the code length: Int(length / 3) + 1, so "001" gives 2 and "001002" gives 3. The
    ''' "001" root is tagged with its manage node ID and the spec type in col 21, so SearchRowbyGuid
    ''' can match snapshot roots by the same ID.
    ''' </summary>
    Public Function ImportBudgetNode(ByVal AGuid As String, ByRef AType As Integer) As Boolean
        Dim mstrsql As String
        Dim RS2 As New ADODB.Recordset
        Dim mCmd As New ADODB.Command
        Dim ALevel As Integer
        mstrsql = "select * from td_BudgetNode  where buno_ManageNodeID= ? order by buno_IdxCode asc"
        If RS2.State = ObjectStateEnum.adStateOpen Then RS2.Close()
        mCmd.ActiveConnection = Cnn
        mCmd.CommandText = mstrsql
        ' The GUID is passed as a parameter, not concatenated into the SQL.
        mCmd.Parameters.Append(mCmd.CreateParameter("buno_ManageNodeID", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, 255, AGuid))
        RS2.Open(mCmd)
        Do While Not RS2.EOF
            With FXMQD.GridM
                ALevel = Int(RS2.Fields("buno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                If RS2.Fields("buno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = RS2.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = AType
                Else
                    .Cell(.Rows - 1, 1).Tag = RS2.Fields("buno_BudgetNodeID").Value.ToString
                End If
                ' After AddItem, .Rows is the new row's index plus one. A row appended at index 5
                ' therefore gets tag 6, which is the value SearchRowIDExist compares with.
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = ALevel
                .Cell(.Rows - 1, 10).Tag = "True"
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                .Cell(.Rows - 1, 3).Text = RS2.Fields("buno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = RS2.Fields("buno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RS2.Fields("buno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = RS2.Fields("buno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = RS2.Fields("buno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = RS2.Fields("buno_JobContent").Value.ToString
                If RS2.Fields("buno_Type").Value.ToString = "2" Then
                    ' Quantities are set only for buno_Type "2". DBNull becomes blank, and Val
                    ' re-formats the number, so 12.50 shows as 12.5.
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(RS2.Fields("buno_Amount").Value), "", CStr(Val(RS2.Fields("buno_Amount").Value)))
                End If
                ' BudgetType "1" marks a provisional-price item. Cols 15 and 16 are set only from
                ' non-null, non-zero values, and SearchRowbyGuid then keeps them instead of the
                ' snapshot's.
                If RS2.Fields("buno_BudgetType").Value.ToString = "1" Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    If IsDBNull(RS2.Fields("buno_BidPriceHyder").Value) Then
                    Else
                        If Val(RS2.Fields("buno_BidPriceHyder").Value) <> 0 Then
                            .Cell(.Rows - 1, 15).Text = RS2.Fields("buno_BidPriceHyder").Value.ToString
                        End If
                    End If
                    If IsDBNull(RS2.Fields("buno_EquPriceHyder").Value) Then
                    Else
                        If Val(RS2.Fields("buno_EquPriceHyder").Value) <> 0 Then
                            .Cell(.Rows - 1, 16).Text = RS2.Fields("buno_EquPriceHyder").Value.ToString
                        End If
                    End If


                End If
                .Cell(.Rows - 1, 20).Text = RS2.Fields("buno_Memo").Value.ToString
                .Cell(.Rows - 1, 48).Text = RS2.Fields("buno_PonitBill").Value.ToString
            End With
            RS2.MoveNext()
        Loop
        RS2.Close()
        ImportBudgetNode = True
    End Function
    ''' <summary>
    ''' Appends the temporary-works nodes with the same level rule as ImportBudgetNode, but across
    ''' the whole table instead of per manage node.
    ''' </summary>
    Public Function ImportMeasuresNode() As Boolean
        Dim mstrsql As String
        Dim RS2 As New ADODB.Recordset
        Dim ALevel As Integer
        mstrsql = "select * from td_MeasuresNode   order by meno_IdxCode asc"
        If RS2.State = ObjectStateEnum.adStateOpen Then RS2.Close()
        RS2.Open(mstrsql, Cnn)
        Do While Not RS2.EOF
            With FXMQD.GridM
                ALevel = Int(RS2.Fields("meno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                If RS2.Fields("meno_IdxCode").Value.ToString = "001" Then
                    ' A new GUID is made for the temporary-works root on every import, so
                    ' SearchRowbyGuid matches this row by its col 21 tag "4" instead.
                    .Cell(.Rows - 1, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                    .Cell(.Rows - 1, 21).Tag = "4"
                Else
                    .Cell(.Rows - 1, 1).Tag = RS2.Fields("meno_MeasuresNodeID").Value.ToString
                End If
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = ALevel
                .Cell(.Rows - 1, 10).Tag = "True"
                ' The col 17 tag is built as "upper,lower". For example, 100 and 80 give "100,80",
                ' an upper of 0 gives ",80", and both 0 give ",". Val of a DBNull's empty text is
                ' 0, so nulls count as zero.
                If Val(RS2.Fields("meno_BidPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = RS2.Fields("meno_BidPriceHyder").Value.ToString
                End If
                If Val(RS2.Fields("meno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & RS2.Fields("meno_BidPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                .Cell(.Rows - 1, 3).Text = RS2.Fields("meno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = RS2.Fields("meno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RS2.Fields("meno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = RS2.Fields("meno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = RS2.Fields("meno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = RS2.Fields("meno_JobContent").Value.ToString
                If RS2.Fields("meno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(RS2.Fields("meno_Amount").Value), "", CStr(Val(RS2.Fields("meno_Amount").Value)))
                End If

                .Cell(.Rows - 1, 20).Text = RS2.Fields("meno_Memo").Value.ToString
            End With
            RS2.MoveNext()
        Loop
        RS2.Close()
        ImportMeasuresNode = True
    End Function
    ''' <summary>
    ''' Appends the other-item nodes and skips the "001" root. The level is Int(length / 3) with no
    ''' + 1, so "001001" gives 2. Col 21 takes otno_Type as a number.
    ''' </summary>
    Public Function ImportOtherNode() As Boolean
        Dim mstrsql As String
        Dim RS2 As New ADODB.Recordset
        Dim ALevel As Integer
        mstrsql = "select * from td_OtherNode   order by otno_IdxCode asc"
        If RS2.State = ObjectStateEnum.adStateOpen Then RS2.Close()
        RS2.Open(mstrsql, Cnn)
        Do While Not RS2.EOF
            ' Both branches advance the recordset, so the loop always moves forward.
            If RS2.Fields("otno_IdxCode").Value.ToString = "001" Then
                RS2.MoveNext()
            Else
                With FXMQD.GridM
                    ALevel = Int(RS2.Fields("otno_IdxCode").Value.ToString.Length / 3)
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Tag = RS2.Fields("otno_OtherNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = Val(RS2.Fields("otno_Type").Value)
                    .Cell(.Rows - 1, 2).Tag = .Rows
                    .Cell(.Rows - 1, 5).Tag = ALevel
                    .Cell(.Rows - 1, 10).Tag = "True"
                    .Cell(.Rows - 1, 20).Tag = 1
                    .Cell(.Rows - 1, 22).Tag = 1
                    .Cell(.Rows - 1, 3).Text = RS2.Fields("otno_Idx").Value.ToString
                    .Cell(.Rows - 1, 6).Text = RS2.Fields("otno_Name").Value.ToString
                    .Cell(.Rows - 1, 10).Text = RS2.Fields("otno_Unit").Value.ToString
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(RS2.Fields("otno_Amount").Value), "", CStr(Val(RS2.Fields("otno_Amount").Value)))
                    .Cell(.Rows - 1, 15).Text = RS2.Fields("otno_Price").Value.ToString
                    .Cell(.Rows - 1, 17).Text = RS2.Fields("otno_Total").Value.ToString
                    .Cell(.Rows - 1, 20).Text = RS2.Fields("otno_Memo").Value.ToString
                End With
                RS2.MoveNext()
            End If
        Loop
        RS2.Close()
        ImportOtherNode = True
    End Function
    ''' <summary>
    ''' Appends the other-specialty nodes. The "001" root gets col 21 tag 6 and its manage node ID,
    ''' as the spec roots do.
    ''' </summary>
    Public Function ImportOtherSpec() As Boolean
        Dim mstrsql As String
        Dim RS2 As New ADODB.Recordset
        Dim ALevel As Integer
        mstrsql = "select * from td_AWHLNode  order by ahno_IdxCode asc"
        If RS2.State = ObjectStateEnum.adStateOpen Then RS2.Close()
        RS2.Open(mstrsql, Cnn)
        Do While Not RS2.EOF
            With FXMQD.GridM
                ALevel = Int(RS2.Fields("ahno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                If RS2.Fields("ahno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = RS2.Fields("ahno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = 6
                    .Cell(.Rows - 1, 3).Text = RS2.Fields("ahno_Idx").Value.ToString
                Else
                    .Cell(.Rows - 1, 1).Tag = RS2.Fields("ahno_AWHLNodeID").Value.ToString
                End If
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = ALevel
                .Cell(.Rows - 1, 10).Tag = "True"
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                .Cell(.Rows - 1, 3).Text = RS2.Fields("ahno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = RS2.Fields("ahno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RS2.Fields("ahno_Name").Value.ToString
                .Cell(.Rows - 1, 10).Text = RS2.Fields("ahno_Unit").Value.ToString
                .Cell(.Rows - 1, 12).Text = If(IsDBNull(RS2.Fields("ahno_Amount").Value), "", CStr(Val(RS2.Fields("ahno_Amount").Value)))
                .Cell(.Rows - 1, 15).Text = RS2.Fields("ahno_Price").Value.ToString
                .Cell(.Rows - 1, 17).Text = RS2.Fields("ahno_Total").Value.ToString
                ' A non-null BidPriceHyder, even 0, marks the row as provisional and replaces the
                ' col 15 price with it.
                If Not IsDBNull(RS2.Fields("ahno_BidPriceHyder").Value) Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    .Cell(.Rows - 1, 15).Text = RS2.Fields("ahno_BidPriceHyder").Value.ToString
                    .Cell(.Rows - 1, 17).Text = RS2.Fields("ahno_Total").Value.ToString
                End If
                .Cell(.Rows - 1, 20).Text = RS2.Fields("ahno_Memo").Value.ToString
            End With
            RS2.MoveNext()
        Loop
        RS2.Close()
        ImportOtherSpec = True
    End Function
    ''' <summary>
    ''' Writes the first td_OtherCost formula into the GCSJ row of Grid8 and locks that cell against
    ''' editing. An empty table shows a message and returns False.
    ''' </summary>
    Public Function ImportOtherCost() As Boolean
        Dim RS2 As New ADODB.Recordset
        Dim mstrsql As String
        Dim iRow As Integer
        mstrsql = "select * from td_OtherCost "
        If RS2.State = ObjectStateEnum.adStateOpen Then RS2.Close()
        RS2.Open(mstrsql, Cnn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RS2.RecordCount > 0 Then
            '1. 导入分析费用项
            iRow = GetPRowbyCode("GCSJ")
            If iRow > -1 Then
                FrmMAIN.Grid8.Cell(iRow, 2).Text = RS2.Fields("otco_Formula").Value.ToString
                FrmMAIN.Grid8.Cell(iRow, 2).Locked = True
            End If
            FrmMAIN.Grid8.Refresh()
            RS2.Close()
            ImportOtherCost = True
        Else
            MsgBox("招标指定分析费用项表不存在！")
            RS2.Close()
            ImportOtherCost = False
            Exit Function
        End If
    End Function
    ''' <summary>
    ''' Syncs the material grid FCLK.GRID1 with td_BasicList. First it clears the
    ''' provisional-material columns on every row, so materials no longer provisional in the tender
    ''' lose the mark. Each tender material then updates and locks every row with the same code in
    ''' col 1. State "2" sets the provisional mark, the tender GUID and the main-material flag. A
    ''' code with no matching row is appended.
    ''' </summary>
    Public Function ImportBasicList() As Boolean
        Dim RS2 As New ADODB.Recordset
        Dim mstrsql As String
        Dim myfound As Boolean
        mstrsql = "select * from td_BasicList   "
        If RS2.State = ObjectStateEnum.adStateOpen Then RS2.Close()
        With FCLK.GRID1
            '清除
            For i = 1 To .Rows - 1
                .Cell(i, GRID_COL("暂定材料")).Text = ""
                .Cell(i, GRID_COL("招标材料GUID")).Text = ""
                .Locked = False
            Next
            RS2.Open(mstrsql, Cnn)
            Do While Not RS2.EOF
                myfound = False


                .AutoRedraw = True
                .Refresh()
                For i = 1 To .Rows - 1
                    If .Cell(i, 1).Text = RS2.Fields("bali_Code").Value.ToString Then
                        .Cell(i, 2).Text = RS2.Fields("bali_Name").Value.ToString
                        .Cell(i, 3).Text = RS2.Fields("bali_Spec").Value.ToString
                        .Cell(i, 4).Text = RS2.Fields("bali_Unit").Value.ToString
                        .Cell(i, 8).Text = RS2.Fields("bali_Price").Value.ToString
                        ' The col 7 price is only overwritten when the tender gives a non-zero
                        ' value.
                        If Val(RS2.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                            .Cell(i, 7).Text = RS2.Fields("bali_PriceHyder").Value.ToString
                        End If
                        .Cell(i, GRID_COL("备注")).Text = RS2.Fields("bali_Memo").Value.ToString
                        If RS2.Fields("bali_State").Value.ToString = "2" Then
                            .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料"
                            .Cell(i, GRID_COL("招标材料GUID")).Text = RS2.Fields("bali_BasicListID").Value.ToString
                            .Cell(i, GRID_COL("主材")).Text = 1

                        End If
                        .Row(i).Locked = True
                        myfound = True
                    End If
                Next
                If Not myfound Then
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Text = RS2.Fields("bali_Code").Value.ToString
                    .Cell(.Rows - 1, 2).Text = RS2.Fields("bali_Name").Value.ToString
                    .Cell(.Rows - 1, 3).Text = RS2.Fields("bali_Spec").Value.ToString
                    .Cell(.Rows - 1, 4).Text = RS2.Fields("bali_Unit").Value.ToString
                    .Cell(.Rows - 1, 8).Text = RS2.Fields("bali_Price").Value.ToString
                    If Val(RS2.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                        .Cell(i, 7).Text = RS2.Fields("bali_PriceHyder").Value.ToString
                    End If
                    .Cell(.Rows - 1, GRID_COL("备注")).Text = RS2.Fields("bali_Memo").Value.ToString
                    If RS2.Fields("bali_State").Value.ToString = "2" Then
                        .Cell(.Rows - 1, GRID_COL("暂定材料")).Text = "暂定价材料"
                        .Cell(.Rows - 1, GRID_COL("招标材料GUID")).Text = RS2.Fields("bali_BasicListID").Value.ToString
                        .Cell(i, GRID_COL("主材")).Text = 1
                    End If
                    .Row(i).Locked = True
                End If
                RS2.MoveNext()
            Loop
            .AutoRedraw = True
            .Refresh()
        End With
        RS2.Close()
        ImportBasicList = True
    End Function


    ''' <summary>
    ''' Looks up one td_AuditPara value by name through a parameterized command. Errors are
    ''' suppressed, so a missing parameter returns Nothing instead of raising.
    ''' </summary>
    Public Function Getxmxx(ByVal ASpecType As String) As String
        Dim mstrsql As String
        Dim mCmd As New ADODB.Command
        On Error Resume Next

        mstrsql = "select * from td_AuditPara  where aupa_ParaName= ?"
        If RST.State = ObjectStateEnum.adStateOpen Then RST.Close()
        mCmd.ActiveConnection = Cnn
        mCmd.CommandText = mstrsql
        mCmd.Parameters.Append(mCmd.CreateParameter("aupa_ParaName", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, 255, ASpecType))
        RST.Open(mCmd, , CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        Return RST.Fields("aupa_ParaValue").Value
    End Function
    ''' <summary>
    ''' Fills col 3 of rows 1 to 4 in FrmMAIN.GridZB from audit parameters, relying on implicit
    ''' string-to-number conversion. Row 3 divides by 10, so 25 shows as 2.5%. Row 4 is AssurePrice
    ''' × 10000 × ZRXRate / 100 / 10, so 5 and 20 give 1000.
    ''' </summary>
    Public Sub xmxx()
        Dim K As FlexCell.Grid

        K = FrmMAIN.GridZB

        K.Cell(1, 3).Text = Getxmxx("BlockUpperLimit")
        K.Cell(2, 3).Text = Getxmxx("AQSCRate") & "%"
        K.Cell(3, 3).Text = Getxmxx("YQXRate") / 10 & "%"
        K.Cell(4, 3).Text = Getxmxx("AssurePrice") * 10000 * Getxmxx("ZRXRate") / 100 / 10 '招标文件中的保证金信息

    End Sub

    ''' <summary>
    ''' Copies the td_Project memo into the main form's text box. Errors are suppressed, so an empty
    ''' td_Project leaves the box unchanged.
    ''' </summary>
    Public Function Getzbbzsm() As String
        On Error Resume Next
        Dim mstrsql As String
        mstrsql = "select * from td_Project "
        If RST.State = ObjectStateEnum.adStateOpen Then RST.Close()
        RST.Open(mstrsql, Cnn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        FrmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value.ToString
    End Function
End Class
