' Updates an open priced project from a new tender package. It copies the current project file to
' a new path, takes a snapshot of the bill-of-quantities grid FXMQD.GridM, unpacks the tender
' archive and queries its tables through the shared CNN and RST. Button_Click drives the run:
' after checking that the tender belongs to the same project and region, it cuts GridM down to its
' top row and rebuilds it from the management, budget, measures and other node tables, then
' reloads materials and project parameters. UpdateZjInfo then walks the snapshot and, through
' SearchRowbyGuid and InsertNewGridM, carries the old prices and sub-rows over to the matching new
' rows. The mysuccess field collects failures across these steps and decides whether the form
' closes.
Imports FlexCell
Imports ADODB
Imports System.Data.SqlClient
Imports System.Xml

Public Class ZT_TZYHUpdateTender
    ''' <summary>
    ''' Set to True at the start of Button_Click. Savefile clears it and the run stops; the node
    ''' checks clear it but the run goes on, and only the final success test reads it.
    ''' </summary>
    Private mysuccess As Boolean

    ''' <summary>
    ''' Copies the current project file by loading and re-saving it as XML, so the source must parse
    ''' as an XML document. The copy at AOutPath then becomes the working file.
    ''' </summary>
    Sub Savefile(ByVal AOutPath As String)
        ' A failed load or save restores Stpath, clears mysuccess and stops the update.
        On Error GoTo SaveFailed
        '保存文件
        Dim myXMLDoc As XmlDocument
        myXMLDoc = New XmlDocument

        ' Stpath1 keeps the old path so the error handler can put it back.
        Stpath1 = Stpath
        UpdateTenderfrm.Label2.Text = "新建投标项目..."
        ' Stpath is switched before the save call below, so that call and every later step of the
        ' update run against the new file.
        Stpath = AOutPath
        myXMLDoc.Load(Stpath1)
        myXMLDoc.Save(Stpath)
        CLBCGC.baocun()

        UpdateTenderfrm.ProgressBar1.Value = 10
        Exit Sub
SaveFailed:
        Stpath = Stpath1
        mysuccess = False
        MsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' Runs the whole update. The input, unzip and project checks all exit before GridM is touched,
    ''' so the open grid stays as it was when any of them fails.
    ''' </summary>
    Sub Button_Click()
        Dim i, j As Integer
        Dim myoldgridm As New FlexCell.Grid
        '初始化进度条 
        UpdateTenderfrm.ProgressBar1.Value = 0
        UpdateTenderfrm.Label2.Text = ""
        mysuccess = True

        InitPath()
        ' The tender must be an existing file, while the output path is only checked for being
        ' non-empty.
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
        Dim stfile_path, ST_NEWPath As String

        stfile_path = UpdateTenderfrm.TextBox1.Text
        ST_NEWPath = UpdateTenderfrm.TextBox2.Text
        UpdateTenderfrm.Label2.Text = "正在备份以前数据..."
        ' From here on Stpath points at the new file, even if a later check exits.
        Savefile(ST_NEWPath)
        If mysuccess = False Then Exit Sub
        UpdateTenderfrm.ProgressBar1.Value = 20

        ' With Rows = 1 only the header row is left, so each AddItem in the loop creates row i and
        ' the snapshot keeps the source's row numbers.
        myoldgridm.Rows = 1
        myoldgridm.Cols = 50

        Dim myoldgrid As Grid = FXMQD.GridM
        For i = 1 To myoldgrid.Rows - 1
            myoldgridm.AddItem("", True)
            For j = 1 To myoldgrid.Cols - 1
                myoldgridm.Cell(i, j).Text = myoldgrid.Cell(i, j).Text
                myoldgridm.Cell(i, j).Tag = myoldgrid.Cell(i, j).Tag
            Next
        Next
        ' This only drops the local reference. FXMQD.GridM itself is unchanged until it is cut to
        ' two rows further down.
        myoldgrid = Nothing
        '解压缩到临时目录
        If Not UnzipZTFile(stfile_path, ZT_TempPath) Then
            MsgBox("解压失败！")
            Exit Sub
        End If
        Dim TongGID As String
        ' Every exit after this point closes the connection again.
        Call connectdatebase()

        '---------------标底是否出自同一标底的判断-------------
        TongGID = GetTenderGuid()
        ' ZT_PGuid still holds the project ID from before this run, because ImportTenderFile
        ' overwrites it only afterwards. A different ID stops the update with the grid untouched.
        If ZT_PGuid <> TongGID Then
            MsgBox("标底文件并非出自同一标底，请重新导入组价！")

            Call Closeconnectdatebase()
            Exit Sub
        End If

        '----------------
        UpdateTenderfrm.Label2.Text = "正在导入项目划分表 ..."
        UpdateTenderfrm.ProgressBar1.Value = 20
        ' A region mismatch or a missing project record ends the update here, before GridM is
        ' cut to two rows.
        If ImportTenderFile() = False Then
            Call Closeconnectdatebase()
            Exit Sub
        End If
        ' These global flags are cleared for the rebuild. cxjsing and YNsrdeh are set back after
        ' UpdateZjInfo, while YNCX returns to True only on success.
        YNCX = False
        cxjsing = True
        YNsrdeh = False

        '锁定FXMQD
        '----------------------

        FXMQD.GridM.AutoRedraw = False
        ' Keeps the header row and row 1, which ImportManageNode reuses as the top node. Every
        ' other row is rebuilt from the tender tables.
        FXMQD.GridM.Rows = 2

        ' Rows are appended in call order, so the grid lists budget types 1, 2 and 11, then
        ' measures, then other items.
        ImportManageNode()
        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."

        TongGID = GetGuidByAtype(1)
        ' A missing management node only marks the run failed; the remaining lists are still
        ' imported.
        If TongGID <> "" Then
            ImportBudgetNode(TongGID, 1)
        Else
            MsgBox("建设工程管理节点不存在！")
            mysuccess = False
        End If

        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-机电设备及安装工程..."
        UpdateTenderfrm.ProgressBar1.Value = 30

        TongGID = GetGuidByAtype(2)
        If TongGID <> "" Then
            ImportBudgetNode(TongGID, 2)
        Else
            MsgBox("机电设备及安装工程管理节点不存在！")
            mysuccess = False
        End If

        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-金属结构设备及安装工程..."
        UpdateTenderfrm.ProgressBar1.Value = 40

        TongGID = GetGuidByAtype(11)
        If TongGID <> "" Then
            ImportBudgetNode(TongGID, 11)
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

        ' Reloads the materials grid, the tender parameters in GridZB and the project memo from
        ' the same database.
        ImportBasicList()
        xmxx()
        Getzbbzsm()
        UpdateTenderfrm.ProgressBar1.Value = 80

        Call FreshAmount()

        ' Must run after every list has been appended, because SearchRowbyGuid looks up node IDs
        ' and SearchRowIDExist checks column 2 tags in the rebuilt grid.
        Call UpdateZjInfo(myoldgridm)
        cxjsing = False
        YNsrdeh = True
        XMQDJLS()
        Call Jllevel()
        UpdateTenderfrm.ProgressBar1.Value = 90

        FXMQD.GridM.Refresh()
        UpdateTenderfrm.ProgressBar1.Value = 100

        ' On failure the form stays open with the grid as imported.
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

        Call Closeconnectdatebase()

    End Sub

    ''' <summary>
    ''' Reads the project ID of the first td_Project record in the unpacked tender. With no record
    ''' it shows a message and returns an empty string. RST is left open; the next query closes it
    ''' first.
    ''' </summary>
    Function GetTenderGuid() As String
        Dim valueSQL As String
        valueSQL = "select * from td_Project"
        If RST.State = 1 Then RST.Close()
        RST.Open(valueSQL, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            Return RST.Fields("proj_ProjectID").Value.ToString
        Else
            MsgBox("招标文件项目信息不存在！")
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Checks that row IDs still exist in the rebuilt grid by comparing them with the column 2 tags
    ''' the imports set. A blank ARowID counts as present. Atype 0 takes one ID; Atype 1 takes a
    ''' comma-separated list and every entry must be found. For example, "3,7" needs rows tagged 3
    ''' and 7. Val reads only the leading number, so an entry "3-5" is checked as 3.
    ''' </summary>
    Function SearchRowIDExist(ByVal ARowID As String, ByVal Atype As Integer) As Boolean
        Dim i, m As Integer
        Dim re As Boolean
        Dim stRowIDs() As String
        Dim iRowID As Integer
        If Trim(ARowID) = "" Then Return True

        If Atype = 0 Then
            iRowID = Val(ARowID)
        ElseIf Atype = 1 Then
            stRowIDs = Split(ARowID.Split(",").GetValue(0), "-")
        End If

        stRowIDs = Split(ARowID, ",")
        With FXMQD.GridM
            If Atype = 0 Then
                re = False
                ' The scan does not stop at the first hit; re only records whether any row
                ' matched.
                For i = 1 To .Rows - 1
                    If Val(.Cell(i, 2).Tag) = iRowID Then
                        re = True
                    End If
                Next
                If re = False Then
                    Return False
                End If
            ElseIf Atype = 1 Then

                For m = 0 To stRowIDs.Length - 1
                    re = False
                    For i = 1 To .Rows - 1
                        If Val(.Cell(i, 2).Tag) = Val(stRowIDs(m)) Then
                            re = True
                        End If
                    Next
                    If re = False Then
                        Return False
                    End If
                Next
            End If
        End With
        Return True

    End Function

    ''' <summary>
    ''' Finds the new-grid row whose column 1 tag (node ID) equals the old row's (the measures root
    ''' by its column 21 tag "4") and copies over the pricing columns 38 and 40. Returns the first
    ''' match, or -1 if the node is gone.
    ''' </summary>
    Function SearchRowbyGuid(ByVal AGrid As Grid, ByVal ARow As Integer) As Integer
        Dim i As Integer
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                ' VB's Or evaluates both sides. The second test lets the measures root, whose GUID
                ' is minted anew on each import, match its old counterpart by list type instead of
                ' by ID.
                If .Cell(i, 1).Tag = AGrid.Cell(ARow, 1).Tag Or (AGrid.Cell(ARow, 21).Tag = "4" And .Cell(i, 21).Tag = "4") Then
                    ' The new row's column 3 tag records the old node ID it was matched with.
                    .Cell(i, 3).Tag = AGrid.Cell(ARow, 1).Tag
                    .Cell(i, 38).Text = AGrid.Cell(ARow, 38).Text
                    .Cell(i, 40).Text = AGrid.Cell(ARow, 40).Text
                    ' Prices set by the tender import, such as the upper prices in
                    ' ImportBudgetNode, are kept; the old prices fill only empty cells.
                    If .Cell(i, 15).Text = "" Then .Cell(i, 15).Text = AGrid.Cell(ARow, 15).Text
                    If .Cell(i, 16).Text = "" Then .Cell(i, 16).Text = AGrid.Cell(ARow, 16).Text
                    '将引用单价 与 引用基数 单独处理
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

        Return -1
    End Function

    ''' <summary>
    ''' Copies old row ARow as a child of new row ANewRow, placed at the end of that row's subtree.
    ''' The insert point is the first later row whose level tag is not deeper than ANewRow's, or the
    ''' grid end. Example: ANewRow is row 10 on level 3, rows 11 and 12 are on level 4 and row 13 is
    ''' on level 3. The copy lands at row 13 with level 3 + Alevel. Inserting at the subtree end
    ''' keeps several children in their old order.
    ''' </summary>
    Sub InsertNewGridM(ByVal AGrid As Grid, ByVal Alevel As Integer, ByVal ANewRow As Integer, ByVal ARow As Integer)
        Dim i, jznewrow, jzlevel As Integer
        Dim vTags(20) As String
        With FXMQD.GridM
            jzlevel = .Cell(ANewRow, 5).Tag
            i = .Rows
            For jznewrow = ANewRow + 1 To .Rows - 1
                If Val(.Cell(jznewrow, 5).Tag) <= jzlevel Then
                    i = jznewrow
                    Exit For
                End If
            Next
            If i = .Rows Then
                .AddItem("", True)
            Else
                .InsertRow(i, 1)
            End If
            For jznewrow = 1 To .Cols - 1
                .Cell(i, jznewrow).Text = AGrid.Cell(ARow, jznewrow).Text
                .Cell(i, jznewrow).Tag = AGrid.Cell(ARow, jznewrow).Tag
            Next
            ' The copy gets no node ID, so SearchRowbyGuid's ID test never picks it, and none of
            ' the item marks in tags 20 to 22.
            .Cell(i, 1).Tag = ""
            .Cell(i, 20).Tag = ""
            .Cell(i, 21).Tag = ""
            .Cell(i, 22).Tag = ""
            .Cell(i, 5).Tag = jzlevel + Alevel
        End With
    End Sub

    ''' <summary>
    ''' Merges the snapshot into the rebuilt grid in one top-down pass. A row with a node ID and
    ''' column 20 tag "1" is a tender item; SearchRowbyGuid matches it and copies its prices. Each
    ''' following non-item row exactly one level deeper is copied under the matched new row. Deeper
    ''' rows, rows of unmatched items and rows before the first item are dropped. Returns False in
    ''' every case.
    ''' </summary>
    Function UpdateZjInfo(ByVal AGrid As Grid) As Boolean
        Dim i, LevelID, newRow, j As Integer
        Dim vTags(20) As Integer
        Dim PLevelID As Integer
        Dim OldGridlevel(20) As Integer
        PLevelID = -1
        '赋初值
        For i = 0 To 19
            vTags(i) = -1
            OldGridlevel(i) = -1
        Next
        newRow = 0
        With AGrid
            '纵向扫描定额树表
            For i = 1 To .Rows - 1

                '取当前行的级别
                LevelID = .Cell(i, 5).Tag
                If .Cell(i, 1).Tag <> "" And .Cell(i, 20).Tag = "1" Then  ' 子项
                    '获取类似的行
                    newRow = SearchRowbyGuid(AGrid, i)
                    '查找级别
                    PLevelID = .Cell(i, 5).Tag
                    OldGridlevel(PLevelID) = i
                    If newRow = -1 Then    '没有类似的行
                        '清空级别数组
                        For j = PLevelID To 19
                            vTags(j) = -1
                        Next
                    End If
                Else
                    '不是工程子项行，判断 将要插入的行
                    If newRow <> -1 And i <> 1 And PLevelID <> -1 And newRow > 0 And LevelID = PLevelID + 1 Then
                        InsertNewGridM(AGrid, 1, newRow, i)
                    End If
                End If
            Next
        End With
        Return False
    End Function


    ''' <summary>
    ''' Always returns True. A missing type-1 node shows a message and marks the update failed, and
    ''' row 1 keeps no node ID.
    ''' </summary>
    Function ImportManageNode() As Boolean
        Dim valueSQL As String
        valueSQL = "select * from td_ManageNode  where mano_Type=1"
        If RST.State = 1 Then RST.Close()
        RST.Open(valueSQL, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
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
        Return True
    End Function

    ''' <summary>
    ''' Reads the tender's file version and project record into ZT_ZBVersion and ZT_PGuid. It writes
    ''' the project name into FrmMAIN.Grid8 when that grid has a GCMC row. The region is compared
    ''' after trimming both sides.
    ''' </summary>
    Function ImportTenderFile() As Boolean
        Dim valueSQL As String
        Dim Rowindex As Integer

        valueSQL = "select * from TenderFile  "
        If RST.State = 1 Then RST.Close()
        RST.Open(valueSQL, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString
        End If
        RST.Close()
        valueSQL = "select * from td_Project  "
        If RST.State = 1 Then RST.Close()
        RST.Open(valueSQL, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString
            Rowindex = GetPRowbyCode("GCMC")
            If Rowindex > -1 Then
                FrmMAIN.Grid8.Cell(Rowindex, 2).Text = RST.Fields("proj_Name").Value.ToString
            End If

            If Trim(ZT_AreaID) <> Trim(RST.Fields("proj_Area").Value.ToString) Then
                MsgBox("模板与招标文件地区不一致！（模板地区ID:" & ZT_AreaID & ";招标文件地区ID:" & RST.Fields("proj_Area").Value.ToString & "）")
                ' These early returns leave RST open; each query here closes it first when State
                ' is 1.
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
    ''' Returns the ID of the first management node with the given specialty type, or an empty
    ''' string when there is none. The integer goes straight into the SQL text.
    ''' </summary>
    Function GetGuidByAtype(ByVal ASpecType As Integer) As String
        Dim valueSQL As String

        valueSQL = "select * from td_ManageNode  where mano_SpecType= " & ASpecType
        If RST.State = 1 Then RST.Close()
        RST.Open(valueSQL, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            Return RST.Fields("mano_ManageNodeID").Value.ToString
        End If

        Return ""
    End Function

    ''' <summary>
    ''' Appends two blank rows one level below ALevel, with no node ID or item marks.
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
    ''' Appends the budget nodes of one management node in IdxCode order. IdxCode grows by three
    ''' characters per level, so sorting puts each parent before its children, and the level is
    ''' length / 3 + 1: "001" gives 2 and "001002" gives 3. The column 2 tag gets the row count
    ''' after the add, which is the new row index + 1.
    ''' </summary>
    Function ImportBudgetNode(ByVal AGuid As String, ByRef AType As Integer) As Boolean
        Dim valueSQL As String
        Dim rsdz As New ADODB.Recordset
        Dim mylevel As Integer

        valueSQL = "select * from td_BudgetNode  where buno_ManageNodeID='" & Replace(AGuid, "'", "''") & "' order by buno_IdxCode asc"
        If rsdz.State = 1 Then rsdz.Close()
        rsdz.Open(valueSQL, CNN)
        While Not rsdz.EOF
            With FXMQD.GridM
                mylevel = Int(rsdz.Fields("buno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                ' The root row "001" takes the management node ID, and its column 21 tag records
                ' the specialty type passed in.
                If rsdz.Fields("buno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = rsdz.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = AType
                Else
                    .Cell(.Rows - 1, 1).Tag = rsdz.Fields("buno_BudgetNodeID").Value.ToString
                End If
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = mylevel
                .Cell(.Rows - 1, 10).Tag = "True"
                ' The column 17 tag packs four limits in this order: bid upper, bid lower,
                ' equipment upper, equipment lower. Zeros are left empty, so 100, 0, 50, 20 gives
                ' "100,,50,20".
                If Val(rsdz.Fields("buno_BidPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = rsdz.Fields("buno_BidPriceHyder").Value.ToString
                End If

                If Val(rsdz.Fields("buno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & rsdz.Fields("buno_BidPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If
                If Val(rsdz.Fields("buno_EquPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & rsdz.Fields("buno_EquPriceHyder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","

                End If

                If Val(rsdz.Fields("buno_EquPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & rsdz.Fields("buno_EquPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","

                End If
                ' Either IsPriceAnalysis = 1 or BudgetType "1" puts the same marker text into
                ' column 23.
                If Val(rsdz.Fields("buno_IsPriceAnalysis").Value) = 1 Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                End If
                ' Tags 20 and 22 set to 1 mark the row as a tender item; UpdateZjInfo picks old
                ' items by tag 20.
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                .Cell(.Rows - 1, 3).Text = rsdz.Fields("buno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = rsdz.Fields("buno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = rsdz.Fields("buno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = rsdz.Fields("buno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = rsdz.Fields("buno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = rsdz.Fields("buno_JobContent").Value.ToString
                '设置暂定金额
                If rsdz.Fields("buno_Type").Value.ToString = "2" Then     '办理结算
                    .Cell(.Rows - 1, 12).Text = IIf(IsDBNull(rsdz.Fields("buno_Amount").Value), "", Val(rsdz.Fields("buno_Amount").Value.ToString))
                End If

                '暂定材料
                If rsdz.Fields("buno_BudgetType").Value.ToString = "1" Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    ' Upper prices fill columns 15 and 16 only when present and not zero.
                    If IsDBNull(rsdz.Fields("buno_BidPriceHyder").Value) Then
                    Else
                        If Val(rsdz.Fields("buno_BidPriceHyder").Value) <> 0 Then
                            .Cell(.Rows - 1, 15).Text = rsdz.Fields("buno_BidPriceHyder").Value.ToString
                        End If
                    End If

                    If IsDBNull(rsdz.Fields("buno_EquPriceHyder").Value) Then
                    Else
                        If Val(rsdz.Fields("buno_EquPriceHyder").Value) <> 0 Then
                            .Cell(.Rows - 1, 16).Text = rsdz.Fields("buno_EquPriceHyder").Value.ToString
                        End If
                    End If
                End If

                .Cell(.Rows - 1, 20).Text = rsdz.Fields("buno_Memo").Value.ToString

            End With
            rsdz.MoveNext()
        End While

        rsdz.Close()
        Return True
    End Function

    ''' <summary>
    ''' Same row layout as ImportBudgetNode, but for td_MeasuresNode and without equipment prices.
    ''' The column 17 tag therefore has two parts: upper 80 and lower 0 give "80,".
    ''' </summary>
    Function ImportMeasuresNode() As Boolean
        Dim valueSQL As String
        Dim rsdz As New ADODB.Recordset
        Dim mylevel As Integer

        valueSQL = "select * from td_MeasuresNode   order by meno_IdxCode asc"
        If rsdz.State = 1 Then rsdz.Close()
        rsdz.Open(valueSQL, CNN)
        While Not rsdz.EOF
            With FXMQD.GridM
                mylevel = Int(rsdz.Fields("meno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                If rsdz.Fields("meno_IdxCode").Value.ToString = "001" Then
                    ' The measures root has no management node ID in this table, so a new GUID is
                    ' minted. Column 21 tag "4" marks this list, and SearchRowbyGuid matches the root
                    ' by it.
                    .Cell(.Rows - 1, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                    .Cell(.Rows - 1, 21).Tag = "4"
                Else
                    .Cell(.Rows - 1, 1).Tag = rsdz.Fields("meno_MeasuresNodeID").Value.ToString
                End If
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = mylevel
                .Cell(.Rows - 1, 10).Tag = "True"
                If Val(rsdz.Fields("meno_BidPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = rsdz.Fields("meno_BidPriceHyder").Value.ToString
                End If

                If Val(rsdz.Fields("meno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & rsdz.Fields("meno_BidPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If

                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                .Cell(.Rows - 1, 3).Text = rsdz.Fields("meno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = rsdz.Fields("meno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = rsdz.Fields("meno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = rsdz.Fields("meno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = rsdz.Fields("meno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = rsdz.Fields("meno_JobContent").Value.ToString
                If rsdz.Fields("meno_Type").Value.ToString = "2" Then     '办理结算
                    .Cell(.Rows - 1, 12).Text = IIf(IsDBNull(rsdz.Fields("meno_Amount").Value), "", Val(rsdz.Fields("meno_Amount").Value.ToString))
                End If

                .Cell(.Rows - 1, 20).Text = rsdz.Fields("meno_Memo").Value.ToString

            End With
            rsdz.MoveNext()
        End While
        rsdz.Close()
        Return True
    End Function

    ''' <summary>
    ''' Appends the other-items list and skips its root "001". MoveNext then jumps to the label at
    ''' the loop end, so the EOF test runs again. The level is length / 3 without the +1, so
    ''' "001001" gets level 2, the same as the budget and measures roots.
    ''' </summary>
    Function ImportOtherNode() As Boolean
        Dim valueSQL As String
        Dim rsdz As New ADODB.Recordset
        Dim mylevel As Integer

        valueSQL = "select * from td_OtherNode   order by otno_IdxCode asc"
        If rsdz.State = 1 Then rsdz.Close()
        rsdz.Open(valueSQL, CNN)
        While Not rsdz.EOF
            If rsdz.Fields("otno_IdxCode").Value.ToString = "001" Then
                rsdz.MoveNext()
                GoTo Err1
            End If
            With FXMQD.GridM
                mylevel = Int(rsdz.Fields("otno_IdxCode").Value.ToString.Length / 3)
                .AddItem("", True)
                .Cell(.Rows - 1, 1).Tag = rsdz.Fields("otno_OtherNodeID").Value.ToString
                .Cell(.Rows - 1, 21).Tag = Val(rsdz.Fields("otno_Type").Value)
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = mylevel
                .Cell(.Rows - 1, 10).Tag = "True"

                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                .Cell(.Rows - 1, 3).Text = rsdz.Fields("otno_Idx").Value.ToString
                .Cell(.Rows - 1, 6).Text = rsdz.Fields("otno_Name").Value.ToString
                .Cell(.Rows - 1, 10).Text = rsdz.Fields("otno_Unit").Value.ToString
                .Cell(.Rows - 1, 12).Text = IIf(IsDBNull(rsdz.Fields("otno_Amount").Value), "", Val(rsdz.Fields("otno_Amount").Value.ToString))
                ' For type 2 Val turns the price into a number; other types keep the raw text.
                If Val(rsdz.Fields("otno_Type").Value) = 2 Then
                    .Cell(.Rows - 1, 15).Text = Val(rsdz.Fields("otno_Price").Value.ToString)
                Else
                    .Cell(.Rows - 1, 15).Text = rsdz.Fields("otno_Price").Value.ToString
                End If
                .Cell(.Rows - 1, 17).Text = rsdz.Fields("otno_Total").Value.ToString
                .Cell(.Rows - 1, 20).Text = rsdz.Fields("otno_Memo").Value.ToString

            End With
            rsdz.MoveNext()
Err1:
        End While
        rsdz.Close()
        Return True
    End Function

    '---------------------------
    '招标材料载入
    '---------------------------
    Function ImportBasicList() As Boolean
        Dim valueSQL As String
        Dim rsdz As New ADODB.Recordset
        Dim jzrec As Boolean

        valueSQL = "select * from td_BasicList   "
        If rsdz.State = 1 Then rsdz.Close()

        With FCLK.GRID1
            rsdz.Open(valueSQL, CNN)
            For i = 1 To .Rows - 1
                .Cell(i, GRID_COL("暂定材料")).Text = ""
                .Cell(i, GRID_COL("招标材料GUID")).Text = ""
                .Locked = False
            Next
            .AutoRedraw = True
            .Refresh()
            While Not rsdz.EOF
                jzrec = False
                ' There is no early exit, so every row with a duplicate code is updated.
                For i = 1 To .Rows - 1
                    If .Cell(i, 1).Text = rsdz.Fields("bali_Code").Value.ToString Then
                        .Cell(i, 2).Text = rsdz.Fields("bali_Name").Value.ToString
                        .Cell(i, 3).Text = rsdz.Fields("bali_Spec").Value.ToString
                        .Cell(i, 4).Text = rsdz.Fields("bali_Unit").Value.ToString
                        .Cell(i, 8).Text = rsdz.Fields("bali_Price").Value.ToString
                        If Val(rsdz.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                            .Cell(i, 7).Text = rsdz.Fields("bali_PriceHyder").Value.ToString
                        End If
                        .Cell(i, GRID_COL("备注")).Text = rsdz.Fields("bali_Memo").Value.ToString
                        If rsdz.Fields("bali_State").Value.ToString = "2" Then '暂定价项目
                            .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料"
                            .Cell(i, GRID_COL("招标材料GUID")).Text = rsdz.Fields("bali_BasicListID").Value.ToString
                            .Cell(i, GRID_COL("主材")).Text = 1
                        End If
                        .Row(i).Locked = True
                        jzrec = True
                    End If
                Next

                If jzrec = False Then
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Text = rsdz.Fields("bali_Code").Value.ToString
                    .Cell(.Rows - 1, 2).Text = rsdz.Fields("bali_Name").Value.ToString
                    .Cell(.Rows - 1, 3).Text = rsdz.Fields("bali_Spec").Value.ToString
                    .Cell(.Rows - 1, 4).Text = rsdz.Fields("bali_Unit").Value.ToString
                    .Cell(.Rows - 1, 8).Text = rsdz.Fields("bali_Price").Value.ToString
                    If Val(rsdz.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                        .Cell(i, 7).Text = rsdz.Fields("bali_PriceHyder").Value.ToString
                    End If
                    .Cell(.Rows - 1, GRID_COL("备注")).Text = rsdz.Fields("bali_Memo").Value.ToString
                    If rsdz.Fields("bali_State").Value.ToString = "2" Then '暂定价项目
                        .Cell(.Rows - 1, GRID_COL("暂定材料")).Text = "暂定价材料"
                        .Cell(.Rows - 1, GRID_COL("招标材料GUID")).Text = rsdz.Fields("bali_BasicListID").Value.ToString
                        .Cell(i, GRID_COL("主材")).Text = 1
                    End If
                    .Row(i).Locked = True

                End If
                rsdz.MoveNext()
            End While

            .AutoRedraw = True
            .Refresh()
        End With

        rsdz.Close()
        Return True
    End Function

    ''' <summary>
    ''' Returns aupa_ParaValue for the named td_AuditPara parameter. On Error Resume Next lets a
    ''' failed query or field read pass without raising.
    ''' </summary>
    Function Getxmxx(ByVal ASpecType As String) As String
        On Error Resume Next
        Dim valueSQL As String

        valueSQL = "select * from td_AuditPara " & _
                    " where aupa_ParaName= '" & Replace(ASpecType, "'", "''") & "'"
        If RST.State = 1 Then RST.Close()
        RST.Open(valueSQL, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Return RST.Fields("aupa_ParaValue").Value
    End Function

    ''' <summary>
    ''' Fills rows 1 to 6 of column 3 in FrmMAIN.GridZB from tender parameters, using implicit
    ''' string-to-number conversion. Row 5 shows YQXRate / 10 as a percent, so 15 gives "1.5%". Row
    ''' 6 is AssurePrice × 10000 × ZRXRate / 100 / 10, so 5 and 20 give 1000.
    ''' </summary>
    Sub xmxx()
        With FrmMAIN.GridZB
            .Cell(1, 3).Text = Getxmxx("LimitPriceHigh")
            .Cell(2, 3).Text = Getxmxx("BlockLowerLimit")
            .Cell(3, 3).Text = Getxmxx("BlockUpperLimit")
            .Cell(4, 3).Text = Getxmxx("AQSCRate") & "%"
            .Cell(5, 3).Text = Getxmxx("YQXRate") / 10 & "%"
            .Cell(6, 3).Text = Getxmxx("AssurePrice") * 10000 * Getxmxx("ZRXRate") / 100 / 10
        End With
    End Sub
    ''' <summary>
    ''' Copies the first project record's memo into FrmMAIN.RichTextBoxPrintCtrl1, passing over any
    ''' error.
    ''' </summary>
    Function Getzbbzsm() As String
        On Error Resume Next
        Dim valueSQL As String

        valueSQL = "select * from td_Project "
        If RST.State = 1 Then RST.Close()
        RST.Open(valueSQL, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        FrmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value.ToString
    End Function

End Class
