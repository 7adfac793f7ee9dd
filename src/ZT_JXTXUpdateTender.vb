' Updates an open pricing project from a new tender file while keeping the user's pricing work.
' Button_Click copies the project file to the chosen output path and snapshots the main bill grid
' FXMQD.GridM. It then checks the tender file's project GUID and area through the shared RST/CNN
' connection and rebuilds the grid from the tender's node tables. Finally it hands the snapshot to
' UpdateZjInfo, which matches rows by GUID and reinserts user-added child rows. The import
' routines report missing sections through the shared mysuccess flag rather than their return
' values, so Button_Click reads that flag once at the end.
Imports FlexCell
Public Class ZT_JXTXUpdateTender
    ''' <summary>
    ''' Cleared by Savefile and by import steps that find a section missing. Button_Click sets it to
    ''' True before each run and decides success or failure from it at the end.
    ''' </summary>
    Dim mysuccess As Boolean


    ''' <summary>
    ''' Copies the project XML at Stpath to AOutPath and makes AOutPath the working path, so
    ''' CLBCGC.baocun runs with Stpath already pointing at the output file.
    ''' </summary>
    Sub Savefile(ByVal AOutPath As String)
        ' A failed load or save sets Stpath back to the old path and clears mysuccess, so the
        ' update stops.
        On Error GoTo SaveFailed
        Dim doc As New Xml.XmlDocument
        Stpath1 = Stpath
        UpdateTenderfrm.Label2.Text = "新建投标项目..."
        ' Stpath is switched before Load, which is why the error handler must restore it from
        ' Stpath1.
        Stpath = AOutPath
        doc.Load(Stpath1)
        doc.Save(Stpath)
        CLBCGC.baocun()
        UpdateTenderfrm.ProgressBar1.Value = 10
        Exit Sub
SaveFailed:
        Stpath = Stpath1
        mysuccess = False
        MsgBox(Err.Description)
    End Sub
    ''' <summary>
    ''' The steps must run in this order: the snapshot is taken before the grid is cut to two rows,
    ''' and UpdateZjInfo runs only after every section has been appended, because it searches the
    ''' rebuilt grid and inserts rows into it.
    ''' </summary>
    Sub Button_Click()
        Dim i As Integer, j As Integer
        Dim Atext As String
        Dim FXMQD1 As New FlexCell.Grid
        If My.Computer.FileSystem.FileExists(UpdateTenderfrm.TextBox1.Text) = False Then
            MsgBox("选择招标文件！")
            UpdateTenderfrm.TextBox1.Focus()
            Exit Sub '使用退出功能
        End If
        If UpdateTenderfrm.TextBox2.Text = "" Then
            MsgBox("选择工程文件保存路径！")
            UpdateTenderfrm.TextBox2.Focus()
            Exit Sub '使用退出功能
        End If

        Dim ZT_ZBFileName As String = UpdateTenderfrm.TextBox1.Text
        Dim AOutPath As String = UpdateTenderfrm.TextBox2.Text
        UpdateTenderfrm.ProgressBar1.Value = 0
        UpdateTenderfrm.Label2.Text = ""

        ' Reset before each run; every later step in this class can only clear it.
        mysuccess = True
        initPath()
        UpdateTenderfrm.Label2.Text = "正在备份以前数据..."
        Savefile(AOutPath)
        ' A failed backup stops here, before the grid or the connection is touched.
        If mysuccess = False Then Exit Sub
        UpdateTenderfrm.ProgressBar1.Value = 20
        ' FXMQD1 starts with only its header row. Each AddItem appends the row that the inner loop
        ' then fills at the same index i, so the copy keeps GridM's row numbers. Columns 1 to
        ' Cols-1 are copied and column 0 is not.
        FXMQD1.Rows = 1
        FXMQD1.Cols = 50
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                FXMQD1.AddItem("")
                For j = 1 To .Cols - 1
                    FXMQD1.Cell(i, j).Text = .Cell(i, j).Text
                    FXMQD1.Cell(i, j).Tag = .Cell(i, j).Tag
                Next j
            Next i
        End With
        ' The tender file is copied to ZT_TempPath and connectdatebase is then called; every query
        ' below runs on CNN.
        FileCopy(ZT_ZBFileName, ZT_TempPath)
        connectdatebase()


        Dim ZTGuid As String = GetTenderGuid()
        ' Both exits happen before GridM is cut down, so the grid still holds the old rows, while
        ' Stpath already points at the output copy made by Savefile.
        If ZT_PGuid <> ZTGuid Then MsgBox("标底文件并非出自同一标底，请重新导入组价！") : Closeconnectdatebase() : Exit Sub
        If ImportTenderFile() = False Then Closeconnectdatebase() : Exit Sub
        ' These three flags are switched for the import and set back after UpdateZjInfo; YNCX
        ' returns to True only on success.
        YNCX = False
        cxjsing = True
        YNsrdeh = False


        ' Redraw is switched back on in both branches below.
        FXMQD.GridM.AutoRedraw = False
        ' Keeps the header row and row 1. ImportManageNode writes the root tags into row 1, and
        ' every import below appends after it.
        FXMQD.GridM.Rows = 2
        UpdateTenderfrm.Label2.Text = "正在导入项目划分表 ..."
        UpdateTenderfrm.ProgressBar1.Value = 20
        ImportManageNode()
        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."
        ' Spec types 1, 2 and 11 are imported in this order. A missing one shows a message and
        ' clears mysuccess, but the remaining sections are still imported.
        Atext = GetGuidByAtype(1)
        If Atext <> "" Then
            ImportBudgetNode(Atext, 1)
        Else
            MsgBox("建设工程管理节点不存在！")
            mysuccess = False
        End If

        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-机电设备及安装工程..."
        UpdateTenderfrm.ProgressBar1.Value = 30
        Atext = GetGuidByAtype(2)
        If Atext <> "" Then
            ImportBudgetNode(Atext, 2)
        Else
            MsgBox("机电设备及安装工程管理节点不存在！")
            mysuccess = False
        End If
        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-金属结构设备及安装工程..."
        UpdateTenderfrm.ProgressBar1.Value = 40
        Atext = GetGuidByAtype(11)
        If Atext <> "" Then
            ImportBudgetNode(Atext, 11)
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
        ' xmxx and Getzbbzsm refresh the main form's parameter grid and memo from the tender file
        ' while CNN is still open.
        xmxx()
        Getzbbzsm()
        UpdateTenderfrm.ProgressBar1.Value = 80
        freshAmount()
        ' Must follow all section imports, since it looks up matching rows in the rebuilt grid.
        UpdateZjInfo(FXMQD1)
        cxjsing = False
        YNsrdeh = True
        XMQDJLS()
        Jllevel()
        UpdateTenderfrm.ProgressBar1.Value = 90
        FXMQD.GridM.Refresh()
        UpdateTenderfrm.ProgressBar1.Value = 100
        ' myAL and myhf are cleared and the grid is locked only when every section was
        ' found.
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
        ' The connection is closed on both outcomes.
        Closeconnectdatebase()
    End Sub

    ''' <summary>
    ''' Reads proj_ProjectID from the first td_Project record through the shared RST and leaves RST
    ''' open. An empty table shows a message and returns an empty string.
    ''' </summary>
    Function GetTenderGuid() As String
        Dim SQL As String = "select * from td_Project  "
        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            Return RST.Fields("proj_ProjectID").Value.ToString
        Else
            MsgBox("招标文件项目信息不存在！")
            Return ""
        End If

    End Function
    ''' <summary>
    ''' Checks that referenced rows still exist in FXMQD.GridM by comparing Val of each id with Val
    ''' of the column 2 tag of rows 1 and up. A blank ARowID counts as found. Type 0 checks one id;
    ''' type 1 requires every comma-separated id. For example, "12-3,34-5" needs rows tagged 12 and
    ''' 34, since Val stops at the dash.
    ''' </summary>
    Function SearchRowIDExist(ByVal ARowID As String, ByVal Atype As Integer) As Boolean
        Dim RowIDArray() As String
        Dim i As Integer, j As Integer
        Dim YNExist As Boolean
        Dim Arow As Integer
        If Trim(ARowID) = "" Then
            Return True
        End If

        If Atype = 0 Then
            'RowID="45"
            Arow = Val(ARowID)
        ElseIf Atype = 1 Then
            Dim ATexID As String
            '1)用于查找引用基数的索引 12,34
            ATexID = ARowID.Split(",").GetValue(0)
            RowIDArray = Split(ATexID, "-")
        End If
        '2)用于查找引用单价的索引
        '第一个 ID-分部编号,ID-分部编号
        RowIDArray = Split(ARowID, ",")
        With FXMQD.GridM
            If Atype = 0 Then
                YNExist = False
                ' Scans every row without stopping at the first hit; only whether any row matched
                ' is kept.
                For i = 1 To .Rows - 1
                    If Val(.Cell(i, 2).Tag) = Arow Then
                        YNExist = True
                    End If
                Next i
                If YNExist = False Then
                    Return False
                End If
            ElseIf Atype = 1 Then
                For j = 0 To RowIDArray.Length - 1
                    YNExist = False
                    For i = 1 To .Rows - 1
                        If Val(.Cell(i, 2).Tag) = Val(RowIDArray(j)) Then
                            YNExist = True
                        End If
                    Next i
                    If YNExist = False Then
                        Return False
                    End If
                Next j

            End If
        End With
        Return True
    End Function
    ''' <summary>
    ''' AGrid is the pre-import snapshot. The first row of the new grid with the same GUID in the
    ''' column 1 tag receives columns 38 and 40; the temporary-works root matches by its column
    ''' 21 tag "4" instead. A reference (column 23 text, column 15 tag) is
    ''' carried over only while every referenced row still exists in the new grid.
    ''' </summary>
    Function SearchRowbyGuid(ByVal AGrid As FlexCell.Grid, ByVal ARow As Integer) As Integer
        Dim i As Integer
        '根据GUID查询表格中是否有此行，如果有返回行号，如果没有就返回-1

        With FXMQD.GridM
            ' Returns the index of the first new row that matches, or -1 when none does, which
            ' makes UpdateZjInfo skip that node's user-added children.
            For i = 1 To .Rows - 1
                If .Cell(i, 1).Tag = AGrid.Cell(ARow, 1).Tag Or (AGrid.Cell(ARow, 21).Tag = "4" And .Cell(i, 21).Tag = "4") Then
                    ' The new row's column 3 tag records the snapshot row's GUID.
                    .Cell(i, 3).Tag = AGrid.Cell(ARow, 1).Tag
                    .Cell(i, 38).Text = AGrid.Cell(ARow, 38).Text
                    .Cell(i, 40).Text = AGrid.Cell(ARow, 40).Text
                    ' Columns 15 and 16 take the old text only when the import left them blank, so
                    ' provisional prices written from the tender file win over the old values.
                    If .Cell(i, 15).Text = "" Then .Cell(i, 15).Text = AGrid.Cell(ARow, 15).Text
                    If .Cell(i, 16).Text = "" Then .Cell(i, 16).Text = AGrid.Cell(ARow, 16).Text
                    If AGrid.Cell(ARow, 23).Text = "引用单价" Then
                        ' The reference ids are checked against the column 2 tags of the rebuilt
                        ' grid: type 0 for a single unit-price reference, type 1 for a comma list
                        ' of base references.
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
            Next i
        End With
        Return -1
    End Function
    ''' <summary>
    ''' Inserts a copy of snapshot row ARow as the last child of the new grid's row ANewRow. The
    ''' scan finds the first later row whose level (column 5 tag) is not deeper than ANewRow's,
    ''' which is the end of its subtree. Example: ANewRow 10 at level 3, rows 11–14 at level 4 and
    ''' row 15 at level 3 give insertion at 15 with level 4. When no such row exists, the copy is
    ''' appended.
    ''' </summary>
    Sub InsertNewGridM(ByVal AGrid As FlexCell.Grid, ByVal Alevel As Integer, ByVal ANewRow As Integer, ByVal ARow As Integer)
        Dim i As Integer
        Dim ATemp(20) As String
        Dim AValue As Integer
        Dim AInsertValue As Integer
        With FXMQD.GridM
            AValue = .Cell(ANewRow, 5).Tag
            AInsertValue = .Rows
            For i = ANewRow + 1 To .Rows - 1

                If Val(.Cell(i, 5).Tag) <= AValue Then
                    AInsertValue = i
                    Exit For
                End If
            Next i
            If AInsertValue = .Rows Then .AddItem("") Else .InsertRow(AInsertValue, 1)
            For i = 1 To .Cols - 1
                .Cell(AInsertValue, i).Text = AGrid.Cell(ARow, i).Text
                .Cell(AInsertValue, i).Tag = AGrid.Cell(ARow, i).Tag
            Next
            ' The GUID and the column 20, 21 and 22 tags are cleared, so SearchRowbyGuid cannot
            ' match the inserted row by GUID or by the column 21 tag "4".
            .Cell(AInsertValue, 1).Tag = ""
            .Cell(AInsertValue, 20).Tag = ""
            .Cell(AInsertValue, 21).Tag = ""
            .Cell(AInsertValue, 22).Tag = ""
            ' The level is set from AValue rather than copied, so the row sits Alevel below its
            ' parent whatever its old depth.
            .Cell(AInsertValue, 5).Tag = AValue + Alevel
        End With
    End Sub

    ''' <summary>
    ''' Walks the snapshot in order. A row with a GUID and column 20 tag "1" is a tender node: it is
    ''' matched into the rebuilt grid and becomes the current parent, whose row and level stay in
    ''' SearchRow and FirstPointRow until the next tender node. Any other row is copied under the
    ''' current parent only when that parent matched and the row is exactly one level deeper; deeper
    ''' descendants are not copied. Because each copy goes to the end of the parent's subtree,
    ''' siblings keep their order.
    ''' </summary>
    Function UpdateZjInfo(ByVal AGrid As FlexCell.Grid) As Boolean
        Dim i As Integer, j As Integer, ALevel As Integer
        Dim ATemp(20) As Integer
        Dim FirstPointRow As Integer = -1
        ' Starting at 0 lets rows before the first tender node pass the -1 check, but they then
        ' fail the SearchRow > 0 test.
        Dim SearchRow As Integer = 0
        Dim FirstPoint(20) As Integer
        With AGrid

            For i = 0 To 19
                ATemp(i) = -1
                FirstPoint(i) = -1
            Next i
            For i = 1 To .Rows - 1
                ALevel = .Cell(i, 5).Tag
                If .Cell(i, 1).Tag <> "" And .Cell(i, 20).Tag = "1" Then
                    SearchRow = SearchRowbyGuid(AGrid, i)
                    FirstPointRow = .Cell(i, 5).Tag
                    ' FirstPoint and ATemp are indexed by level, so levels must stay within 0 to
                    ' 20.
                    FirstPoint(FirstPointRow) = i
                    If SearchRow = -1 Then
                        For j = FirstPointRow To 19
                            ATemp(j) = -1
                        Next j
                    End If
                Else
                    ' Snapshot row 1 is never copied as a child.
                    If SearchRow <> -1 AndAlso i <> 1 Then
                        If FirstPointRow <> -1 And SearchRow > 0 And ALevel = FirstPointRow + 1 Then
                            InsertNewGridM(AGrid, 1, SearchRow, i)
                        End If
                    End If
                End If
            Next i
        End With
    End Function

    ''' <summary>
    ''' Tags row 1, the only data row left after the reset, with the GUID of the first mano_Type=1
    ''' node and the column 20 and 22 markers; UpdateZjInfo reads column 20 "1" to recognise tender
    ''' nodes. A missing node clears mysuccess, and the return value is True either way.
    ''' </summary>
    Function ImportManageNode() As Boolean
        Dim SQL As String
        SQL = "select * from td_ManageNode  where mano_Type=1"
        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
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
    ''' Reads the file version into ZT_ZBVersion, the project GUID into ZT_PGuid and the project
    ''' name into the GCMC row of FrmMAIN.Grid8. It rejects the file when td_Project or td_VerInfo
    ''' is empty, or when the trimmed area ID differs from ZT_AreaID. On False, Button_Click stops
    ''' before the grid is rebuilt.
    ''' </summary>
    Function ImportTenderFile() As Boolean
        Dim SQL As String
        Dim ARow As Integer
        SQL = "select * from TenderFile  "
        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString
        End If
        RST.Close()
        SQL = "select * from td_Project  "
        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString
            ARow = GetPRowbyCode("GCMC")
            If ARow > -1 Then
                FrmMAIN.Grid8.Cell(ARow, 2).Text = RST.Fields("proj_Name").Value.ToString
            End If
        Else
            MsgBox("招标文件项目信息不存在！")
            Return False
        End If
        SQL = "select * from td_VerInfo"
        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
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
    ''' Returns the GUID of the first manage node with the given spec type, or an empty string when
    ''' none exists; the integer is concatenated straight into the SQL.
    ''' </summary>
    Function GetGuidByAtype(ByVal ASpecType As Integer) As String
        Dim SQL As String
        SQL = "select * from td_ManageNode  where mano_SpecType= " & ASpecType
        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            Return RST.Fields("mano_ManageNodeID").Value.ToString
        Else
            Return ""
        End If

    End Function
    ''' <summary>
    ''' Appends two empty rows, each one level below ALevel, with only the level tag set.
    ''' </summary>
    Sub AddNullRow(ByVal ALevel As Integer)
        With FXMQD.GridM
            .AddItem("")
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
            .AddItem("")
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
        End With
    End Sub
    ''' <summary>
    ''' Appends every budget node of one manage node in buno_IdxCode order, so each parent precedes
    ''' its children and the tree is carried only by the level in the column 5 tag. The level is a
    ''' third of the code length plus one: "001" gives 2, "001002" gives 3. The root "001" row takes
    ''' the manage node GUID as its column 1 tag and AType as its column 21 tag.
    ''' </summary>
    Function ImportBudgetNode(ByVal AGuid As String, ByRef AType As Integer) As Boolean
        Dim rs As New ADODB.Recordset
        Dim SQL As String
        Dim ALevel As Integer
        SQL = "select * from td_BudgetNode  where buno_ManageNodeID='" & Replace(AGuid, "'", "''") & "' order by buno_IdxCode asc"
        If rs.State = 1 Then rs.Close()
        rs.Open(SQL, CNN)

        Do While rs.EOF = False
            With FXMQD.GridM
                ALevel = Int(rs.Fields("buno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("")
                If rs.Fields("buno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = rs.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = AType
                Else
                    .Cell(.Rows - 1, 1).Tag = rs.Fields("buno_BudgetNodeID").Value.ToString
                End If

                ' The column 2 tag is the new row's index plus one, since Rows already counts the
                ' added row. With the header and row 1 present, the first appended row is index 2
                ' and gets 3. These tags are what SearchRowIDExist compares references against.
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = ALevel
                .Cell(.Rows - 1, 10).Tag = "True"
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1

                .Cell(.Rows - 1, 3).Text = rs.Fields("buno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = rs.Fields("buno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = rs.Fields("buno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = rs.Fields("buno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = rs.Fields("buno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = rs.Fields("buno_JobContent").Value.ToString

                ' Only type "2" nodes get a quantity. A null amount leaves it blank, and other
                ' values go through Val, so non-numeric text becomes 0.
                If rs.Fields("buno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(rs.Fields("buno_Amount").Value), "", CStr(Val(rs.Fields("buno_Amount").Value)))
                End If
                ' Budget type "1" marks a provisional-price item. Its two prices are written only
                ' when present and non-zero, and SearchRowbyGuid keeps them over the snapshot
                ' values.
                If rs.Fields("buno_BudgetType").Value.ToString = "1" Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    If IsDBNull(rs.Fields("buno_BidPriceHyder").Value) Then

                    Else
                        If Val(rs.Fields("buno_BidPriceHyder").Value) <> 0 Then
                            .Cell(.Rows - 1, 15).Text = rs.Fields("buno_BidPriceHyder").Value.ToString
                        End If
                    End If
                    If IsDBNull(rs.Fields("buno_EquPriceHyder").Value) Then

                    Else
                        If Val(rs.Fields("buno_EquPriceHyder").Value) <> 0 Then
                            .Cell(.Rows - 1, 16).Text = rs.Fields("buno_EquPriceHyder").Value.ToString
                        End If
                    End If

                End If

                .Cell(.Rows - 1, 20).Text = rs.Fields("buno_Memo").Value.ToString

                .Cell(.Rows - 1, 48).Text = rs.Fields("buno_PonitBill").Value.ToString
            End With

            rs.MoveNext()

        Loop
        rs.Close()
        Return True
    End Function
    ''' <summary>
    ''' Appends the temporary-works nodes after the budget sections, with the same level rule and
    ''' row tags as ImportBudgetNode; non-root rows carry meno_BudgetType in the column 21 tag.
    ''' </summary>
    Function ImportMeasuresNode() As Boolean
        Dim rs As New ADODB.Recordset
        Dim SQL As String
        Dim ALevel As Integer
        SQL = "select * from td_MeasuresNode   order by meno_IdxCode asc"
        If rs.State = 1 Then rs.Close()
        rs.Open(SQL, CNN)

        Do While rs.EOF = False
            With FXMQD.GridM
                ALevel = Int(rs.Fields("meno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("")
                If rs.Fields("meno_IdxCode").Value.ToString = "001" Then
                    ' This GUID is new on every import, so SearchRowbyGuid matches this root row to
                    ' the snapshot by its column 21 tag "4" instead.
                    .Cell(.Rows - 1, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                    .Cell(.Rows - 1, 21).Tag = "4"
                Else
                    .Cell(.Rows - 1, 1).Tag = rs.Fields("meno_MeasuresNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = rs.Fields("meno_BudgetType").Value.ToString
                End If

                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = ALevel
                .Cell(.Rows - 1, 10).Tag = "True"
                ' The column 17 tag holds the two prices as "high,low", with a zero price left
                ' empty: 100 and 80 give "100,80", 0 and 80 give ",80", 100 and 0 give "100,", and
                ' both zero give ",".
                If Val(rs.Fields("meno_BidPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = rs.Fields("meno_BidPriceHyder").Value.ToString
                End If
                If Val(rs.Fields("meno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & rs.Fields("meno_BidPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If

                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1

                .Cell(.Rows - 1, 3).Text = rs.Fields("meno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = rs.Fields("meno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = rs.Fields("meno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = rs.Fields("meno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = rs.Fields("meno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = rs.Fields("meno_JobContent").Value.ToString

                If rs.Fields("meno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(rs.Fields("meno_Amount").Value), "", CStr(Val(rs.Fields("meno_Amount").Value)))
                End If

                .Cell(.Rows - 1, 20).Text = rs.Fields("meno_Memo").Value.ToString

            End With

            rs.MoveNext()

        Loop
        rs.Close()
        Return True
    End Function
    ''' <summary>
    ''' Appends the other-item nodes, skipping the "001" root row, so the level is the code length
    ''' divided by three without the +1: "001001" gives level 2. Each row carries Val of otno_Type
    ''' in its column 21 tag and takes quantity, price and total directly from the record.
    ''' </summary>
    Function ImportOtherNode() As Boolean
        Dim rs As New ADODB.Recordset
        Dim SQL As String
        Dim ALevel As Integer
        SQL = "select * from td_OtherNode   order by otno_IdxCode asc"
        If rs.State = 1 Then rs.Close()
        rs.Open(SQL, CNN)

        ' Both branches call MoveNext, so skipping the root cannot stall the loop.
        Do While rs.EOF = False
            If rs.Fields("otno_IdxCode").Value.ToString = "001" Then
                rs.MoveNext()
            Else
                With FXMQD.GridM
                    ALevel = Int(rs.Fields("otno_IdxCode").Value.ToString.Length / 3)
                    .AddItem("")
                    .Cell(.Rows - 1, 1).Tag = rs.Fields("otno_OtherNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = Val(rs.Fields("otno_Type").Value)
                    .Cell(.Rows - 1, 2).Tag = .Rows
                    .Cell(.Rows - 1, 5).Tag = ALevel
                    .Cell(.Rows - 1, 10).Tag = "True"

                    .Cell(.Rows - 1, 20).Tag = 1
                    .Cell(.Rows - 1, 22).Tag = 1

                    .Cell(.Rows - 1, 3).Text = rs.Fields("otno_Idx").Value.ToString
                    .Cell(.Rows - 1, 6).Text = rs.Fields("otno_Name").Value.ToString
                    .Cell(.Rows - 1, 10).Text = rs.Fields("otno_Unit").Value.ToString

                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(rs.Fields("otno_Amount").Value), "", CStr(Val(rs.Fields("otno_Amount").Value)))
                    .Cell(.Rows - 1, 15).Text = rs.Fields("otno_Price").Value.ToString
                    .Cell(.Rows - 1, 17).Text = rs.Fields("otno_Total").Value.ToString


                    .Cell(.Rows - 1, 20).Text = rs.Fields("otno_Memo").Value.ToString
                End With

                rs.MoveNext()
            End If
        Loop
        rs.Close()
        Return True
    End Function
    ''' <summary>
    ''' Merges the tender's material list into FCLK.GRID1 by the code in column 1. All provisional
    ''' markers and GUIDs are cleared first, so only materials flagged in this tender file end up
    ''' provisional. Each record overwrites every row with the same code and locks it.
    ''' </summary>
    Function ImportBasicList() As Boolean
        Dim rs As New ADODB.Recordset
        Dim SQL As String
        Dim YNCode As Boolean
        SQL = "select * from td_BasicList   "
        If rs.State = 1 Then rs.Close()
        Dim FClk1 As FlexCell.Grid = FCLK.GRID1
        rs.Open(SQL, CNN)
        With FClk1
            For i = 1 To .Rows - 1
                .Cell(i, GRID_COL("暂定材料")).Text = ""
                .Cell(i, GRID_COL("招标材料GUID")).Text = ""
                .Locked = False
            Next i
            .AutoRedraw = True
            .Refresh()
        End With
        Do While rs.EOF = False
            YNCode = False
            With FClk1
                For i = 1 To .Rows - 1

                    If .Cell(i, 1).Text = rs.Fields("bali_Code").Value.ToString Then

                        .Cell(i, 2).Text = rs.Fields("bali_Name").Value.ToString
                        .Cell(i, 3).Text = rs.Fields("bali_Spec").Value.ToString
                        .Cell(i, 4).Text = rs.Fields("bali_Unit").Value.ToString
                        .Cell(i, 8).Text = rs.Fields("bali_Price").Value.ToString
                        ' A zero or empty high price leaves the existing column 7 text.
                        If Val(rs.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                            .Cell(i, 7).Text = rs.Fields("bali_PriceHyder").Value.ToString
                        End If

                        .Cell(i, GRID_COL("备注")).Text = rs.Fields("bali_Memo").Value.ToString
                        ' State "2" marks a provisional material: its GUID is kept and it is
                        ' flagged as a main material.
                        If rs.Fields("bali_State").Value.ToString = "2" Then
                            .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料"
                            .Cell(i, GRID_COL("招标材料GUID")).Text = rs.Fields("bali_BasicListID").Value.ToString
                            .Cell(i, GRID_COL("主材")).Text = 1
                        End If
                        .Row(i).Locked = True
                        YNCode = True
                    End If
                Next i
                If YNCode = 0 Then
                    ' A code that is not already in the grid is appended with the same fields.
                    .AddItem("")
                    .Cell(.Rows - 1, 1).Text = rs.Fields("bali_Code").Value.ToString
                    .Cell(.Rows - 1, 2).Text = rs.Fields("bali_Name").Value.ToString
                    .Cell(.Rows - 1, 3).Text = rs.Fields("bali_Spec").Value.ToString
                    .Cell(.Rows - 1, 4).Text = rs.Fields("bali_Unit").Value.ToString
                    .Cell(.Rows - 1, 8).Text = rs.Fields("bali_Price").Value.ToString
                    If Val(rs.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                        .Cell(i, 7).Text = rs.Fields("bali_PriceHyder").Value.ToString
                    End If

                    .Cell(.Rows - 1, GRID_COL("备注")).Text = rs.Fields("bali_Memo").Value.ToString
                    If rs.Fields("bali_State").Value.ToString = "2" Then
                        .Cell(.Rows - 1, GRID_COL("暂定材料")).Text = "暂定价材料"
                        .Cell(.Rows - 1, GRID_COL("招标材料GUID")).Text = rs.Fields("bali_BasicListID").Value.ToString
                        .Cell(i, GRID_COL("主材")).Text = 1
                    End If

                    .Row(i).Locked = True
                End If
            End With
            rs.MoveNext()
        Loop
        FClk1.AutoRedraw = True
        FClk1.Refresh()
        FClk1 = Nothing
        rs.Close()
        Return True
    End Function
    ''' <summary>
    ''' Returns the value of one named parameter from td_AuditPara. With On Error Resume Next, a
    ''' failing query or a missing record leaves the return value unset instead of raising an error.
    ''' </summary>
    Function Getxmxx(ByVal ASpecType As String) As String
        On Error Resume Next
        Dim SQL As String
        SQL = "select * from td_AuditPara  where aupa_ParaName= '" & Replace(ASpecType, "'", "''") & "'"
        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)

        Return RST.Fields("aupa_ParaValue").Value
    End Function
    ''' <summary>
    ''' Fills column 3 of three rows of FrmMAIN.GridZB from the parameter table. The second rate is
    ''' divided by 10, so a stored 50 shows as "5%". The third row is the product of two parameters
    ''' times 10, so 2 and 3 give 60.
    ''' </summary>
    Sub xmxx()
        With FrmMAIN.GridZB
            .Cell(1, 3).Text = Getxmxx("AQSCRate") & "%"
            .Cell(2, 3).Text = Val(Getxmxx("YQXRate")) / 10 & "%"
            .Cell(3, 3).Text = Val(Getxmxx("AssurePrice")) * Val(Getxmxx("ZRXRate")) * 10
        End With

    End Sub
    Function Getzbbzsm() As String

        ' If reading the memo fails, the error is skipped and the text box is left empty.
        On Error Resume Next
        Dim SQL As String
        ' Only the first td_Project record's memo is used.
        SQL = "select * from td_Project "
        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        FrmMAIN.RichTextBoxPrintCtrl1.Text = ""
        FrmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value
    End Function
End Class
