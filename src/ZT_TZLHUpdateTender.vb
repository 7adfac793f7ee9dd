Imports ADODB
Public Class ZT_TZLHUpdateTender

    ''' <summary>
    ''' Shared result flag for one update run. Button_Click sets it True before any step. Savefile,
    ''' ImportManageNode and a missing budget management node set it False. The last branch of
    ''' Button_Click reads it to choose between locking the grid and closing the form, or reporting
    ''' failure.
    ''' </summary>
    Dim mysuccess As Boolean

    ''' <summary>
    ''' Copies the current project file to AOutPath, makes AOutPath the working path, then saves the
    ''' grids there through CLBCGC.baocun. A failed copy restores Stpath, clears mysuccess and stops
    ''' the update.
    ''' </summary>
    Sub Savefile(ByVal AOutPath As String)
        On Error GoTo SaveFailed

        Dim xmldoc As Xml.XmlDocument = New Xml.XmlDocument
        ' Stpath1 keeps the previous working path. The load reads from it, and the error handler
        ' puts it back into Stpath.
        Stpath1 = Stpath
        UpdateTenderfrm.Label2.Text = "新建投标项目..."
        ' Stpath is switched before the load and save. Everything called after this line,
        ' including CLBCGC.baocun, sees AOutPath as the working path.
        Stpath = AOutPath
        xmldoc.Load(Stpath1)   '加载原来的文件
        xmldoc.Save(Stpath)      '保存
        CLBCGC.baocun()
        UpdateTenderfrm.ProgressBar1.Value = 10
        Exit Sub
SaveFailed:
        Stpath = Stpath1
        mysuccess = False
        MsgBox(Err.Description)
    End Sub


    ''' <summary>
    ''' Validates the two text boxes and backs the project up to the chosen path. It then snapshots
    ''' GridM into tGrid, copies the tender file to ZT_TempPath, checks the tender's project id,
    ''' rebuilds GridM from the tender tables, and merges snapshot rows back through UpdateZjInfo.
    ''' Early exits before the rebuild leave GridM untouched. Exits after connectdatebase close the
    ''' connection themselves.
    ''' </summary>
    Sub Button_Click()
        Dim i, j As Integer
        Dim tGrid As FlexCell.Grid, AGUID As String
        tGrid = New FlexCell.Grid
        Dim TenderFileName As String, PricePath As String

        ' Only the tender file is checked for existence. The save path only has to be non-empty.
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
        TenderFileName = UpdateTenderfrm.TextBox1.Text
        PricePath = UpdateTenderfrm.TextBox2.Text
        UpdateTenderfrm.ProgressBar1.Value = 0
        UpdateTenderfrm.Label2.Text = ""
        mysuccess = True

        initPath()
        UpdateTenderfrm.Label2.Text = "正在备份以前数据..."
        Savefile(PricePath)
        ' Savefile clears mysuccess when its copy fails, so the run stops before GridM is touched.
        If mysuccess = False Then Exit Sub
        UpdateTenderfrm.ProgressBar1.Value = 20
        ' tGrid starts with only the header row and has columns 0 to 49. The copy loop below runs
        ' to GridM.Cols - 1, so it assumes GridM has at most 50 columns.
        tGrid.Rows = 1
        tGrid.Cols = 50
        ' The snapshot must be taken before GridM.Rows is cut to 2. UpdateZjInfo reads it later.
        ' Each AddItem appends one row, so snapshot row i mirrors GridM row i. Tags are copied
        ' with the text because they hold the ids, levels and references the merge relies on.
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                tGrid.AddItem("", True)
                For j = 1 To .Cols - 1
                    tGrid.Cell(i, j).Text = .Cell(i, j).Text
                    tGrid.Cell(i, j).Tag = .Cell(i, j).Tag
                Next
            Next
        End With

        ' FileCopy overwrites whatever is at ZT_TempPath. It runs before connectdatebase is
        ' called.
        FileCopy(TenderFileName, ZT_TempPath)

        connectdatebase()
        AGUID = GetTenderGuid()
        ' ImportTenderFile sets ZT_PGuid from this same proj_ProjectID field. This check therefore
        ' compares the new tender with the id stored by the previous import. On this exit
        ' mysuccess stays True, but the project file has already been copied and Stpath changed.
        If AGUID <> ZT_PGuid Then
            MsgBox("标底文件并非出自同一标底，请重新导入组价！")
            Closeconnectdatebase()
            Exit Sub
        End If

        ' ImportTenderFile returns False when td_Project or td_VerInfo has no rows, or when the
        ' area id differs from ZT_AreaID. GridM has not been cleared yet at this point.
        If Not ImportTenderFile() Then
            Closeconnectdatebase()
            Exit Sub
        End If
        ' These flags hold for the rebuild and merge. cxjsing and YNsrdeh are flipped back after
        ' UpdateZjInfo, and YNCX is set True again only on success.
        YNCX = False
        cxjsing = True
        YNsrdeh = False

        ' Drawing is suspended while rows are appended. Both final branches turn AutoRedraw back
        ' on.
        FXMQD.GridM.AutoRedraw = False
        ' Row 0 (header) and row 1 remain. ImportManageNode writes the tender root's id onto row
        ' 1. Every other row is appended in this order: budget spec types 1, 2 and 11, then
        ' measures, then other items.
        FXMQD.GridM.Rows = 2

        UpdateTenderfrm.Label2.Text = "正在导入项目划分表 ..."
        UpdateTenderfrm.ProgressBar1.Value = 20

        ImportManageNode()

        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."


        ' GetGuidByAtype returns "" when the tender has no management node of that spec type. A
        ' missing node clears mysuccess, but the run goes on, so the remaining sections are still
        ' imported.
        AGUID = GetGuidByAtype(1)
        If AGUID <> "" Then
            ImportBudgetNode(AGUID, 1)
        Else
            MsgBox("建设工程管理节点不存在！")
            mysuccess = False
        End If

        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-机电设备及安装工程..."
        UpdateTenderfrm.ProgressBar1.Value = 30

        AGUID = GetGuidByAtype(2)
        If AGUID <> "" Then
            ImportBudgetNode(AGUID, 2)
        Else
            MsgBox("机电设备及安装工程管理节点不存在！")
            mysuccess = False
        End If

        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-金属结构设备及安装工程..."
        UpdateTenderfrm.ProgressBar1.Value = 40

        AGUID = GetGuidByAtype(11)
        If AGUID <> "" Then
            ImportBudgetNode(AGUID, 11)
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
        ' Works on FCLK.GRID1, the material list, not on GridM.
        ImportBasicList()
        xmxx()
        Getzbbzsm() '招标标准数据
        UpdateTenderfrm.ProgressBar1.Value = 80

        freshAmount()


        ' Runs only after every node import, so each snapshot node can be matched against a fully
        ' rebuilt GridM.
        UpdateZjInfo(tGrid)

        cxjsing = False
        YNsrdeh = True
        XMQDJLS()
        Jllevel()

        UpdateTenderfrm.ProgressBar1.Value = 90
        FXMQD.GridM.Refresh()
        UpdateTenderfrm.ProgressBar1.Value = 100

        ' The grid is locked and the form closed only on success. On failure the form stays
        ' open.
        If mysuccess Then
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
        ' Reached on both outcomes. The connection opened at connectdatebase is closed whether or
        ' not the update succeeded.
        Closeconnectdatebase()

    End Sub


#Region "操作主文件"
    ''' <summary>
    ''' Returns proj_ProjectID from the first td_Project row. If the table is empty, it shows a
    ''' message and returns "".
    ''' </summary>
    Public Function GetTenderGuid() As String

        Dim sqlstr As String
        Dim zbguid As String
        zbguid = ""

        sqlstr = "select * from td_Project  "
        ' RST is a shared recordset, so it is closed before reopening. The static cursor makes
        ' RecordCount a real count for the check below.
        If RST.State = ObjectStateEnum.adStateOpen Then RST.Close()
        RST.Open(sqlstr, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            zbguid = RST.Fields("proj_ProjectID").Value.ToString
        Else
            MsgBox("招标文件项目信息不存在！")
            Return ""
        End If
        Return zbguid

    End Function
#End Region

#Region "提取招标文件造价数据文件"
    ''' <summary>
    ''' Checks that a reference string points at existing GridM rows. Each reference is matched
    ''' numerically against column 2 tags. For Atype 0, ARowID is one number. For Atype 1, it is a
    ''' comma list and every entry must match some row. Example: "6,9" passes only if rows tagged 6
    ''' and 9 both exist. A blank ARowID, or any other Atype, returns True.
    ''' </summary>
    Public Function SearchRowIDExist(ByVal ARowID As String, ByVal Atype As Integer) As Boolean
        Dim L As Integer, i As Integer
        Dim Cells As Boolean
        Dim sRow As Integer
        Dim GuidStr() As String
        If Trim(ARowID) = "" Then Return True
        If Atype = 0 Then
            sRow = Val(ARowID)
        ElseIf Atype = 1 Then
            GuidStr = Split(ARowID.Split(",").GetValue(0), "-")
        End If
        ' GuidStr is always reset here to the comma split, so each Atype 1 entry is compared as a
        ' whole through Val.
        GuidStr = Split(ARowID, ",")
        With FXMQD.GridM

            If Atype = 0 Then

                Cells = False
                For i = 1 To .Rows - 1
                    ' The scan does not stop at the first hit. It visits every row and only
                    ' records whether any row matched.
                    If Val(.Cell(i, 2).Tag) = sRow Then Cells = True
                Next i
                If Cells = False Then Return False


            ElseIf Atype = 1 Then
                For L = 0 To GuidStr.Length - 1
                    Cells = False
                    For i = 1 To .Rows - 1
                        If Val(.Cell(i, 2).Tag) = Val(GuidStr(L)) Then Cells = True
                    Next i
                    If Cells = False Then Return False
                Next L

            End If

        End With
        Return True
    End Function

    ''' <summary>
    ''' Returns the first GridM row whose column 1 id equals the snapshot row's id (the measures
    ''' root by its column 21 tag "4"), or -1. On a match it carries over columns 38 and 40 and
    ''' stores the id in column 3's tag. A price or base reference is kept only if every row it
    ''' points to still exists.
    ''' </summary>
    Public Function SearchRowbyGuid(ByVal AGrid As FlexCell.Grid, ByVal ARow As Integer) As Integer
        Dim i As Integer
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                ' Or evaluates both sides. When the snapshot row carries column 21 tag "4", the
                ' first GridM row with that tag is taken even if the ids differ.
                If .Cell(i, 1).Tag = AGrid.Cell(ARow, 1).Tag Or (AGrid.Cell(ARow, 21).Tag = "4" And .Cell(i, 21).Tag = "4") Then
                    ' Column 3's tag on the new row keeps the snapshot row's id, linking the
                    ' rebuilt row to its old counterpart.
                    .Cell(i, 3).Tag = AGrid.Cell(ARow, 1).Tag
                    .Cell(i, 38).Text = AGrid.Cell(ARow, 38).Text
                    .Cell(i, 40).Text = AGrid.Cell(ARow, 40).Text
                    ' Columns 15 and 16 are filled only where the import left them blank, so
                    ' prices written from the tender take precedence.
                    If .Cell(i, 15).Text = "" Then .Cell(i, 15).Text = AGrid.Cell(ARow, 15).Text
                    If .Cell(i, 16).Text = "" Then .Cell(i, 16).Text = AGrid.Cell(ARow, 16).Text
                    If AGrid.Cell(ARow, 23).Text = "引用单价" Then
                        ' A blank tag is rejected by the first test. A non-blank reference is kept
                        ' only if SearchRowIDExist finds rows with those numbers in the rebuilt
                        ' grid. Column 2 tags are renumbered on every import.
                        If Not (AGrid.Cell(ARow, 15).Tag = "") And SearchRowIDExist(AGrid.Cell(ARow, 15).Tag, 0) Then
                            .Cell(i, 23).Text = AGrid.Cell(ARow, 23).Text
                            .Cell(i, 15).Tag = AGrid.Cell(ARow, 15).Tag
                        End If
                    ElseIf AGrid.Cell(ARow, 23).Text = "引用基数" Then
                        If Not (AGrid.Cell(ARow, 15).Tag = "") And SearchRowIDExist(AGrid.Cell(ARow, 15).Tag, 1) Then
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
    ''' Inserts a copy of snapshot row ARow as a child of GridM row ANewRow. It scans down for the
    ''' first later row whose column 5 level tag is not deeper than the parent's; that is the end of
    ''' the parent's subtree. Example: parent at row 10 with level 3, rows 11 and 12 at level 4, row
    ''' 13 at level 3: the copy goes in at row 13 with level 3 + Alevel. Repeated calls for one
    ''' parent keep snapshot order.
    ''' </summary>
    Public Sub InsertNewGridM(ByVal AGrid As FlexCell.Grid, ByVal Alevel As Integer, ByVal ANewRow As Integer, ByVal ARow As Integer)
        Dim i, NewLevel, L As Integer
        Dim AStr(20) As String
        With FXMQD.GridM
            NewLevel = CInt(.Cell(ANewRow, 5).Tag)
            L = .Rows
            For i = ANewRow + 1 To .Rows - 1
                If Val(.Cell(i, 5).Tag) <= NewLevel Then
                    L = i
                    Exit For
                End If
            Next
            ' No shallower row follows, so the subtree runs to the end and the copy is appended
            ' instead of inserted.
            If L = .Rows Then
                .AddItem("", True)
            Else
                .InsertRow(L, 1)
            End If
            ' Reads AGrid up to GridM.Cols - 1, the same column bound as the snapshot copy in
            ' Button_Click.
            For i = 1 To .Cols - 1
                .Cell(L, i).Text = AGrid.Cell(ARow, i).Text
                .Cell(L, i).Tag = AGrid.Cell(ARow, i).Tag
            Next

            ' Clearing the id in column 1 and the marker in column 20 keeps the copied row from
            ' being treated as an imported node. UpdateZjInfo treats a row as a node only if it
            ' has both.
            .Cell(L, 1).Tag = ""
            .Cell(L, 20).Tag = ""

            .Cell(L, 21).Tag = ""
            .Cell(L, 22).Tag = ""
            .Cell(L, 5).Tag = (NewLevel + Alevel).ToString
        End With
    End Sub

    ''' <summary>
    ''' Walks the snapshot in order. A row with an id and column 20 tag "1" is an imported node: it
    ''' is matched through SearchRowbyGuid, and its level becomes kl. A following row without those
    ''' marks is reinserted under the last matched node only if it sits exactly one level deeper.
    ''' Example: node at level 3 matched to GridM row 12; next row at level 4 goes under row 12; a
    ''' row at level 5 is skipped.
    ''' </summary>
    Public Function UpdateZjInfo(ByVal AGrid As FlexCell.Grid) As Boolean
        Dim i, j As Integer
        Dim olevel, kl As Integer
        Dim tLA(20), tLB(20) As Integer
        Dim nk As Integer
        Dim YNsr As Boolean

        kl = -1
        nk = 0

        With AGrid
            For i = 0 To 19
                tLA(i) = -1
                tLB(i) = -1
            Next

            For i = 1 To .Rows - 1
                olevel = CInt(.Cell(i, 5).Tag)
                If Not (.Cell(i, 1).Tag = "") And .Cell(i, 20).Tag = "1" Then

                    nk = SearchRowbyGuid(AGrid, i)
                    kl = CInt(.Cell(i, 5).Tag)
                    tLB(kl) = i
                    ' An unmatched node sets nk to -1, so the user rows after it are dropped until
                    ' the next node matches.
                    If nk = -1 Then
                        For j = kl To 19
                            tLA(j) = -1
                        Next
                    End If

                ElseIf nk <> -1 Then
                    If i <> 1 Then
                        If Not (kl = -1) And (nk > 0) And (olevel = kl + 1) Then
                            InsertNewGridM(AGrid, 1, nk, i)
                        End If
                    End If

                End If

            Next
        End With
        Return YNsr

    End Function

#End Region


#Region "导入"
    ''' <summary>
    ''' Puts the tender root node id on row 1. Always returns True; a missing node shows a message
    ''' and clears mysuccess.
    ''' </summary>
    Public Function ImportManageNode() As Boolean
        Dim sqlstr As String
        ' mano_Type=1 selects the tender's root node. Only the first record is used.
        sqlstr = "select * from td_ManageNode  where mano_Type=1"
        If RST.State = ObjectStateEnum.adStateOpen Then RST.Close()
        RST.Open(sqlstr, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            With FXMQD.GridM
                .Cell(1, 1).Tag = RST.Fields("mano_ManageNodeID").Value.ToString
                ' Tags 20 and 22 set to "1" mark the row as imported, the same way the other
                ' import functions mark their rows.
                .Cell(1, 20).Tag = (1).ToString
                .Cell(1, 22).Tag = (1).ToString
            End With
        Else
            MsgBox("招标文件管理节点不正确！（缺少专业节点）")
            mysuccess = False
        End If
        RST.Close()
        Return True

    End Function

    ''' <summary>
    ''' Reads three tender tables in turn. TenderFile's version is optional. td_Project is required:
    ''' it supplies ZT_PGuid and the project name shown in Grid8. td_VerInfo is required, and its
    ''' area id must equal ZT_AreaID. ZT_PGuid is already set when the area check fails.
    ''' </summary>
    Public Function ImportTenderFile() As Boolean

        Dim sqlstr As String
        Dim i As Integer
        sqlstr = "select * from TenderFile  "
        If RST.State = ObjectStateEnum.adStateOpen Then RST.Close()
        RST.Open(sqlstr, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString

        End If
        RST.Close()

        sqlstr = "select * from td_Project  "
        If RST.State = ObjectStateEnum.adStateOpen Then RST.Close()
        RST.Open(sqlstr, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString
            ' The name is written only when GetPRowbyCode gives a row index of 0 or more.
            i = GetPRowbyCode("GCMC")
            If i > -1 Then
                FrmMAIN.Grid8.Cell(i, 2).Text = RST.Fields("proj_Name").Value.ToString
            End If
        Else
            MsgBox("招标文件项目信息不存在！")
            Return False
        End If

        sqlstr = "select * from td_VerInfo"
        If RST.State = ObjectStateEnum.adStateOpen Then RST.Close()
        RST.Open(sqlstr, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            '判断地区(必须一致）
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
    ''' Returns the id of the first management node with the given spec type, or "" when there is
    ''' none. ASpecType is an integer, so the SQL is built from a plain number.
    ''' </summary>
    Public Function GetGuidByAtype(ByVal ASpecType As Integer) As String
        Dim sqlstr As String
        sqlstr = "select * from td_ManageNode  where mano_SpecType= " & CStr(ASpecType)
        If RST.State = ObjectStateEnum.adStateOpen Then RST.Close()
        RST.Open(sqlstr, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            Return RST.Fields("mano_ManageNodeID").Value.ToString
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Appends two blank rows, each with level tag ALevel + 1 and no id tag.
    ''' </summary>
    Public Sub AddNullRow(ByVal ALevel As Integer)
        Dim AMgrid As FlexCell.Grid

        AMgrid = FXMQD.GridM
        AMgrid.AddItem("", True)
        AMgrid.Cell(AMgrid.Rows - 1, 5).Tag = (ALevel + 1).ToString
        AMgrid.AddItem("", True)
        AMgrid.Cell(AMgrid.Rows - 1, 5).Tag = (ALevel + 1).ToString

    End Sub


    ''' <summary>
    ''' Appends one GridM row per budget node of the management node, ordered by buno_IdxCode, and
    ''' uses its own recordset so RST stays free. The level is index code length / 3 + 1: "001"
    ''' gives 2, "001002" gives 3. The "001" row takes the management node's id and the spec type in
    ''' column 21; the other rows take their own node id.
    ''' </summary>
    Public Function ImportBudgetNode(ByVal AGuid As String, ByRef AType As Integer) As Boolean
        Dim ALevel As Integer
        Dim sqlstr As String
        Dim RSTT As New Recordset
        ' Quotes in the id are doubled so they stay inside the SQL literal.
        sqlstr = "select * from td_BudgetNode  where buno_ManageNodeID='" & Replace(AGuid, "'", "''") & "' order by buno_IdxCode asc"
        If RSTT.State = ObjectStateEnum.adStateOpen Then RSTT.Close()
        RSTT.Open(sqlstr, CNN)
        Do While Not (RSTT.EOF)
            With FXMQD.GridM
                ALevel = (Int(RSTT.Fields("buno_IdxCode").Value.ToString.Length / 3) + 1)

                .AddItem("", True)
                If RSTT.Fields("buno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = RSTT.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = AType.ToString
                Else
                    .Cell(.Rows - 1, 1).Tag = RSTT.Fields("buno_BudgetNodeID").Value.ToString
                End If

                ' After AddItem, .Rows is one more than the new row's index. A row appended at
                ' index 5 gets tag "6". Column 15 references are checked against these numbers.
                .Cell(.Rows - 1, 2).Tag = (.Rows).ToString
                .Cell(.Rows - 1, 5).Tag = ALevel.ToString
                .Cell(.Rows - 1, 10).Tag = "True"
                .Cell(.Rows - 1, 20).Tag = (1).ToString

                .Cell(.Rows - 1, 22).Tag = (1).ToString

                .Cell(.Rows - 1, 3).Text = RSTT.Fields("buno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = RSTT.Fields("buno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RSTT.Fields("buno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = RSTT.Fields("buno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = RSTT.Fields("buno_Unit").Value.ToString

                .Cell(.Rows - 1, 19).Text = RSTT.Fields("buno_JobContent").Value.ToString
                If RSTT.Fields("buno_Type").Value.ToString = "2" Then
                    ' Quantities are kept only for buno_Type "2". A null stays blank; otherwise
                    ' Val normalises the number, so "12.50" becomes "12.5".
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(RSTT.Fields("buno_Amount").Value), "", CStr(Val(RSTT.Fields("buno_Amount").Value)))
                End If
                ' Rows with buno_BudgetType "1" are labelled as provisional. Their columns 15 and
                ' 16 take the tender prices only when those prices are non-null and non-zero.
                If RSTT.Fields("buno_BudgetType").Value.ToString = "1" Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    If (IsDBNull(RSTT.Fields("buno_BidPriceHyder").Value)) Then

                    Else
                        If Val(RSTT.Fields("buno_BidPriceHyder").Value) <> 0 Then .Cell(.Rows - 1, 15).Text = RSTT.Fields("buno_BidPriceHyder").Value.ToString
                    End If
                    If (IsDBNull(RSTT.Fields("buno_EquPriceHyder").Value)) Then

                    Else
                        If Val(RSTT.Fields("buno_EquPriceHyder").Value) <> 0 Then .Cell(.Rows - 1, 16).Text = RSTT.Fields("buno_EquPriceHyder").Value.ToString
                    End If
                End If

                .Cell(.Rows - 1, 20).Text = RSTT.Fields("buno_Memo").Value.ToString
                .Cell(.Rows - 1, 48).Text = RSTT.Fields("buno_PonitBill").Value.ToString
            End With
            RSTT.MoveNext()
        Loop
        RSTT.Close()
        Return True
    End Function

    ''' <summary>
    ''' Appends the measures rows the same way ImportBudgetNode does. Non-root rows carry
    ''' meno_BudgetType in column 21.
    ''' </summary>
    Public Function ImportMeasuresNode() As Boolean
        Dim ALevel As Integer

        Dim sqlstr As String
        Dim RSTT As New Recordset
        sqlstr = "select * from td_MeasuresNode   order by meno_IdxCode asc"
        If RSTT.State = ObjectStateEnum.adStateOpen Then RSTT.Close()
        RSTT.Open(sqlstr, CNN)
        Do While Not (RSTT.EOF)
            With FXMQD.GridM
                ALevel = (Int(RSTT.Fields("meno_IdxCode").Value.ToString.Length / 3) + 1)

                .AddItem("", True)
                If RSTT.Fields("meno_IdxCode").Value.ToString = "001" Then
                    ' The root gets a fresh GUID on every import, so SearchRowbyGuid matches it to
                    ' its snapshot row by its column 21 tag "4".
                    .Cell(.Rows - 1, 1).Tag = System.Guid.NewGuid.ToString().ToUpper
                    .Cell(.Rows - 1, 21).Tag = "4"
                Else
                    .Cell(.Rows - 1, 1).Tag = RSTT.Fields("meno_MeasuresNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = RSTT.Fields("meno_BudgetType").Value.ToString
                End If
                .Cell(.Rows - 1, 2).Tag = (.Rows).ToString
                .Cell(.Rows - 1, 5).Tag = ALevel.ToString
                .Cell(.Rows - 1, 10).Tag = "True"
                ' Column 17's tag is built as "first,second". It always holds one comma, and a
                ' zero value leaves its side blank. Example: first 300, second 0 gives "300,";
                ' first 0, second 500 gives ",500".
                If Val(RSTT.Fields("meno_BidPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = RSTT.Fields("meno_BidPriceHyder").Value.ToString
                End If
                If Val(RSTT.Fields("meno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & RSTT.Fields("meno_BidPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If

                .Cell(.Rows - 1, 20).Tag = (1).ToString

                .Cell(.Rows - 1, 22).Tag = (1).ToString

                .Cell(.Rows - 1, 3).Text = RSTT.Fields("meno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = RSTT.Fields("meno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RSTT.Fields("meno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = RSTT.Fields("meno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = RSTT.Fields("meno_Unit").Value.ToString

                .Cell(.Rows - 1, 19).Text = RSTT.Fields("meno_JobContent").Value.ToString
                If RSTT.Fields("meno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(RSTT.Fields("meno_Amount").Value), "", CStr(Val(RSTT.Fields("meno_Amount").Value)))

                End If


                .Cell(.Rows - 1, 20).Text = RSTT.Fields("meno_Memo").Value.ToString
            End With

            RSTT.MoveNext()
        Loop
        RSTT.Close()
        Return True
    End Function

    ''' <summary>
    ''' Appends the other-item rows ordered by otno_IdxCode and skips the "001" root. The level is
    ''' code length / 3 with no + 1, so "001002" gets level 2, one shallower than the same code in
    ''' ImportBudgetNode.
    ''' </summary>
    Public Function ImportOtherNode() As Boolean
        Dim ALevel As Integer
        Dim sqlstr As String
        Dim RSTT As New Recordset
        sqlstr = "select * from td_OtherNode   order by otno_IdxCode asc"
        If RSTT.State = ObjectStateEnum.adStateOpen Then RSTT.Close()
        RSTT.Open(sqlstr, CNN)

        Do While Not (RSTT.EOF)
            If RSTT.Fields("otno_IdxCode").Value.ToString = "001" Then
                ' MoveNext runs in both branches, so the skipped root never stalls the loop.
                RSTT.MoveNext()
            Else
                With FXMQD.GridM

                    ALevel = (Int(RSTT.Fields("otno_IdxCode").Value.ToString.Length / 3))

                    .AddItem("", True)

                    .Cell(.Rows - 1, 1).Tag = RSTT.Fields("otno_OtherNodeID").Value.ToString
                    ' Val turns a null or non-numeric otno_Type into 0 before it is stored as
                    ' text.
                    .Cell(.Rows - 1, 21).Tag = (Val(RSTT.Fields("otno_Type").Value)).ToString
                    .Cell(.Rows - 1, 2).Tag = (.Rows).ToString
                    .Cell(.Rows - 1, 5).Tag = ALevel.ToString
                    .Cell(.Rows - 1, 10).Tag = "True"
                    .Cell(.Rows - 1, 20).Tag = (1).ToString
                    .Cell(.Rows - 1, 22).Tag = (1).ToString

                    .Cell(.Rows - 1, 3).Text = RSTT.Fields("otno_Idx").Value.ToString
                    .Cell(.Rows - 1, 6).Text = RSTT.Fields("otno_Name").Value.ToString
                    .Cell(.Rows - 1, 10).Text = RSTT.Fields("otno_Unit").Value.ToString '单位
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(RSTT.Fields("otno_Amount").Value), "", CStr(Val(RSTT.Fields("otno_Amount").Value)))

                    .Cell(.Rows - 1, 15).Text = RSTT.Fields("otno_Price").Value.ToString
                    .Cell(.Rows - 1, 17).Text = RSTT.Fields("otno_Total").Value.ToString
                    .Cell(.Rows - 1, 20).Text = RSTT.Fields("otno_Memo").Value.ToString
                End With
                RSTT.MoveNext()
            End If

        Loop
        RSTT.Close()

        Return True
    End Function

    ''' <summary>
    ''' Refreshes FCLK.GRID1 from td_BasicList. First it clears the provisional markers and GUIDs on
    ''' every row and unlocks the grid. Each record then updates every row whose column 1 code
    ''' equals bali_Code and locks it. If no row matches, a new row is appended. State "2" marks a
    ''' material as provisional and sets 主材 to 1.
    ''' </summary>
    Public Function ImportBasicList() As Boolean
        Dim sqlstr As String
        Dim Isourn As Boolean
        Dim RSTT As New Recordset
        sqlstr = "select * from td_BasicList   "
        If RSTT.State = ObjectStateEnum.adStateOpen Then RSTT.Close()
        With FCLK.GRID1
            RSTT.Open(sqlstr, CNN)
            For i = 1 To .Rows - 1

                .Cell(i, GRID_COL("暂定材料")).Text = ""
                .Cell(i, GRID_COL("招标材料GUID")).Text = ""
                .Locked = False
            Next
            .AutoRedraw = True
            .Refresh()
            Do While Not (RSTT.EOF)
                Isourn = False
                For i = 1 To .Rows - 1

                    If .Cell(i, 1).Text = RSTT.Fields("bali_Code").Value.ToString Then
                        .Cell(i, 2).Text = RSTT.Fields("bali_Name").Value.ToString
                        .Cell(i, 3).Text = RSTT.Fields("bali_Spec").Value.ToString
                        .Cell(i, 4).Text = RSTT.Fields("bali_Unit").Value.ToString
                        .Cell(i, 8).Text = RSTT.Fields("bali_Price").Value.ToString
                        ' AndAlso skips Val when the field is null. Column 7 is written only for a
                        ' non-zero value.
                        If Not IsDBNull(RSTT.Fields("bali_PriceHyder").Value) AndAlso Val(RSTT.Fields("bali_PriceHyder").Value) <> 0 Then .Cell(i, 7).Text = RSTT.Fields("bali_PriceHyder").Value.ToString
                        .Cell(i, GRID_COL("备注")).Text = RSTT.Fields("bali_Memo").Value.ToString
                        If RSTT.Fields("bali_State").Value.ToString = "2" Then
                            .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料"
                            .Cell(i, GRID_COL("招标材料GUID")).Text = RSTT.Fields("bali_BasicListID").Value.ToString
                            .Cell(i, GRID_COL("主材")).Text = (1).ToString
                        End If
                        .Row(i).Locked = True

                        Isourn = True
                    End If
                Next
                If Isourn = False Then
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Text = RSTT.Fields("bali_Code").Value.ToString
                    .Cell(.Rows - 1, 2).Text = RSTT.Fields("bali_Name").Value.ToString
                    .Cell(.Rows - 1, 3).Text = RSTT.Fields("bali_Spec").Value.ToString
                    .Cell(.Rows - 1, 4).Text = RSTT.Fields("bali_Unit").Value.ToString
                    .Cell(.Rows - 1, 8).Text = RSTT.Fields("bali_Price").Value.ToString
                    If Not IsDBNull(RSTT.Fields("bali_PriceHyder").Value) AndAlso Val(RSTT.Fields("bali_PriceHyder").Value) <> 0 Then .Cell(i, 7).Text = RSTT.Fields("bali_PriceHyder").Value.ToString

                    .Cell(.Rows - 1, GRID_COL("备注")).Text = RSTT.Fields("bali_Memo").Value.ToString
                    If RSTT.Fields("bali_State").Value.ToString = "2" Then
                        .Cell(.Rows - 1, GRID_COL("暂定材料")).Text = "暂定价材料"
                        .Cell(.Rows - 1, GRID_COL("招标材料GUID")).Text = RSTT.Fields("bali_BasicListID").Value.ToString
                        .Cell(i, GRID_COL("主材")).Text = (1).ToString
                    End If
                    .Row(i).Locked = True
                End If


                RSTT.MoveNext()
            Loop
            .AutoRedraw = True
            .Refresh()
        End With
        RSTT.Close()
        Return True
    End Function

#End Region

#Region "从招标文件中导入工程信息"
    ''' <summary>
    ''' Returns aupa_ParaValue of the first td_AuditPara row with the given name. Under On Error
    ''' Resume Next, a statement that raises an error is skipped and execution moves on.
    ''' </summary>
    Public Function Getxmxx(ByVal ASpecType As String) As String
        On Error Resume Next
        Dim sqlstr As String = ""
        sqlstr = "select * from td_AuditPara  where aupa_ParaName= '" & Replace(ASpecType, "'", "''") & "'"

        If RST.State = ObjectStateEnum.adStateOpen Then RST.Close()
        RST.Open(sqlstr, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Return RST.Fields("aupa_ParaValue").Value
    End Function

    ''' <summary>
    ''' Fills column 3 of rows 1 to 4 in GridZB from tender parameters. Row 3 divides its value by
    ''' 10: "15" shows "1.5%". Row 4 multiplies two values by 10: 200 and 0.5 give 1000. A
    ''' non-numeric value reads as 0 through Val.
    ''' </summary>
    Sub xmxx()
        With FrmMAIN.GridZB
            .Cell(1, 3).Text = Getxmxx("BidPriceBudg")
            .Cell(2, 3).Text = Getxmxx("AQSCRate") & "%"
            .Cell(3, 3).Text = (Val(Getxmxx("YQXRate")) / 10) & "%"
            .Cell(4, 3).Text = Val(Getxmxx("AssurePrice")) * Val(Getxmxx("ZRXRate")) * 10
        End With

    End Sub

#End Region

#Region "招投标别相关的样式"

    ''' <summary>
    ''' Copies Proj_Memo of the first td_Project row into RichTextBoxPrintCtrl1. No value is
    ''' assigned to the function's result. Under On Error Resume Next, a failing open or read does
    ''' not stop the caller.
    ''' </summary>
    Function Getzbbzsm() As String
        On Error Resume Next
        Dim sqlstr As String

        sqlstr = "select * from td_Project "
        If RST.State = ObjectStateEnum.adStateOpen Then RST.Close()
        RST.Open(sqlstr, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        FrmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value.ToString

    End Function

#End Region

End Class
