' Updates a priced project from a tender archive while keeping the user's own pricing. The current
' project XML is first copied to a new path, and the main bill grid FXMQD.GridM is snapshotted.
' The archive is then unzipped, its project ID is checked, and GridM is rebuilt from the manage,
' budget, measures and other node tables. The material grid and the header panels are also
' refreshed. UpdateZjInfo then matches snapshot rows back to rebuilt rows by the node ID in column
' 1 tags, carries over their prices and re-inserts child rows. All steps share the globals RST,
' CNN, Stpath and the calculation flags, plus the mysuccess field, and report progress through
' UpdateTenderfrm.
Imports FlexCell.Grid
Public Class ZT_TZXJUpdateTender
    ''' <summary>
    ''' Set True at the start of Button_Click. It is cleared by a failed Savefile or by a missing
    ''' manage or spec-type node, and its value picks the final success or failure branch.
    ''' </summary>
    Dim mysuccess As Boolean
    ''' <summary>
    ''' Copies the current project XML to the new path and then saves through CLBCGC.baocun. Stpath
    ''' keeps the new path from here on; if a step fails it goes back to the old path and the update
    ''' stops.
    ''' </summary>
    Public Sub Savefile(ByVal AOutPath As String)
        '出现错误时恢复原路径并停止更新
        On Error GoTo SaveFailed
        Dim mydom As New System.Xml.XmlDocument
        ' Stpath1 keeps the old path so the handler below can put Stpath back, and so the XML copy
        ' has a source after Stpath is switched.
        Stpath1 = Stpath
        UpdateTenderfrm.Label2.Text = "新建投标项目..."
        ' Stpath is switched before the copy, so that CLBCGC.baocun writes into the new file and
        ' not the original.
        Stpath = AOutPath


        mydom.Load(Stpath1)
        mydom.Save(Stpath)

        CLBCGC.baocun()

        UpdateTenderfrm.ProgressBar1.Value = 10
        ' This exit keeps the success path from falling into the handler, which would restore the
        ' old path and clear mysuccess.
        Exit Sub
SaveFailed:
        Stpath = Stpath1
        mysuccess = False
        MsgBox(Err.Description)

    End Sub
    ''' <summary>
    ''' Runs the whole update in a fixed order: validate inputs, save a copy, snapshot GridM, unzip,
    ''' check the project ID, rebuild the grid, then merge the snapshot back. The copy and the
    ''' snapshot must come before GridM is cut down, or the old pricing is lost.
    ''' </summary>
    Public Sub Button_Click()
        Dim DJQDGrid As New FlexCell.Grid
        Dim i, j As Integer
        Dim ZBFile_Path As String
        Dim NewFilePath As String
        Dim PGuid As String
        ' Only the tender file is checked for existence; the save path is checked only for being
        ' non-blank and is used as the XML save target.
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

        ZBFile_Path = UpdateTenderfrm.TextBox1.Text
        NewFilePath = UpdateTenderfrm.TextBox2.Text
        UpdateTenderfrm.ProgressBar1.Value = 0

        UpdateTenderfrm.Label2.Text = ""


        mysuccess = True

        initPath() '初始化 路径

        UpdateTenderfrm.Label2.Text = "正在备份以前数据..."
        Call Savefile(NewFilePath)
        If mysuccess = False Then Exit Sub
        UpdateTenderfrm.ProgressBar1.Value = 20

        ' The snapshot starts with just the header row, so each AddItem lands at index i and the
        ' copy keeps GridM's row numbers. It must be taken here, before GridM.Rows is cut to 2
        ' further down.
        DJQDGrid.Rows = 1 '导入报表的时候，把规格栏保存下来
        DJQDGrid.Cols = 50
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                DJQDGrid.AddItem("", True)
                For j = 1 To .Cols - 1
                    DJQDGrid.Cell(i, j).Text = .Cell(i, j).Text
                    DJQDGrid.Cell(i, j).Tag = .Cell(i, j).Tag
                Next
            Next
        End With

        ' By this point the project has already been saved under the new path, so an unzip failure
        ' leaves Stpath pointing at the new file.
        If Not UnzipZTFile(ZBFile_Path, ZT_TempPath) Then
            MsgBox("解压失败！")
            Exit Sub
        End If

        connectdatebase()

        ' ZT_PGuid holds the project ID that ImportTenderFile last read from the same table. An
        ' update only goes on when the new tender carries that same ID; an empty td_Project yields
        ' "" here, after its own message.
        PGuid = GetTenderGuid()
        If ZT_PGuid <> PGuid Then
            MsgBox("标底文件并非出自同一标底，请重新导入组价！")
            Closeconnectdatebase()
            Exit Sub
        End If

        UpdateTenderfrm.Label2.Text = "正在导入项目划分表 ..."
        UpdateTenderfrm.ProgressBar1.Value = 20
        ' A region mismatch or a missing project row stops here, before GridM is touched, with the
        ' connection closed.
        If Not ImportTenderFile() Then
            Closeconnectdatebase()
            Exit Sub
        End If
        '计算时 按7.23的方法计算
        YNCX = False
        cxjsing = True '判断单价计算
        YNsrdeh = False
        '执行更新代码
        FXMQD.GridM.AutoRedraw = False
        ' Keeps the header row 0 and row 1, which ImportManageNode fills as the root. Every later
        ' import appends after it with AddItem, so the order of the calls below is the row order
        ' of the grid.
        FXMQD.GridM.Rows = 2

        ImportManageNode()

        UpdateTenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."
        ' Spec types 1, 2 and 11 are appended in this order under the root. A missing one shows a
        ' message and clears mysuccess, but the remaining imports still run.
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
        ' Measures and other nodes follow the three budget trees and do not depend on mysuccess.
        ImportMeasuresNode()

        UpdateTenderfrm.Label2.Text = "正在导入其他项目清单表..."
        UpdateTenderfrm.ProgressBar1.Value = 60
        ImportOtherNode()

        UpdateTenderfrm.Label2.Text = "正在导入招标材料要求表..."
        UpdateTenderfrm.ProgressBar1.Value = 70
        ImportBasicList()

        ' These two fill the project information panels on FrmMAIN from the tender's td_AuditPara
        ' and td_Project tables.
        xmxx()
        Getzbbzsm()


        UpdateTenderfrm.ProgressBar1.Value = 80
        freshAmount()
        ' Runs after all imports, since it looks up rebuilt rows by node ID and inserts rows under
        ' them.
        UpdateZjInfo(DJQDGrid)

        '只是单价计算
        cxjsing = False
        YNsrdeh = True
        XMQDJLS()
        Jllevel()
        UpdateTenderfrm.ProgressBar1.Value = 90
        FXMQD.GridM.Refresh()
        UpdateTenderfrm.ProgressBar1.Value = 100

        ' mysuccess is cleared only when the root or one of the three manage nodes is missing.
        ' The lists are cleared and the grid locked only in this branch.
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
        ' Closed in both branches; the early exits above close it themselves where it was opened.
        Closeconnectdatebase()
    End Sub
    ''' <summary>
    ''' Takes the project ID from the first td_Project row through the shared RST, using a static
    ''' read-only cursor so RecordCount is valid. RST is left open for the next caller, which closes
    ''' it by checking State.
    ''' </summary>
    Public Function GetTenderGuid() As String
        Dim tempsql As String
        tempsql = "select * from td_Project  "
        If RST.State = 1 Then RST.Close()
        RST.Open(tempsql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            GetTenderGuid = RST.Fields("proj_ProjectID").Value.ToString()
        Else
            MsgBox("招标文件项目信息不存在！")
            GetTenderGuid = ""
        End If
    End Function
    ''' <summary>
    ''' Checks that row IDs referenced by a price reference still exist as column 2 tags of GridM.
    ''' Blank input, and any Atype other than 0 or 1, count as present.
    ''' </summary>
    Public Function SearchRowIDExist(ByVal ARowID As String, ByVal Atype As Integer) As Boolean
        Dim i, j As Integer
        Dim myfind As Boolean
        Dim mystr() As String
        Dim TempRowID As Integer
        If Trim(ARowID) = "" Then
            SearchRowIDExist = True : Exit Function
        End If
        If Atype = 0 Then
            TempRowID = Val(ARowID)
        ElseIf Atype = 1 Then
            mystr = Split(ARowID.Split(",").GetValue(0), "-")
        End If
        ' For Atype 1 the tag is a comma list: with "5,8", both 5 and 8 must match some row's
        ' column 2 tag. If 8 is missing, the result is False.
        mystr = Split(ARowID, ",")
        With FXMQD.GridM
            If Atype = 0 Then
                myfind = False
                For i = 1 To .Rows - 1
                    ' The scan does not stop at the first hit; any matching row makes the ID
                    ' present.
                    If Val(.Cell(i, 2).Tag) = TempRowID Then myfind = True

                Next
                If Not myfind Then SearchRowIDExist = False : Exit Function
            ElseIf Atype = 1 Then
                For j = 0 To mystr.Length - 1
                    myfind = False
                    For i = 1 To .Rows - 1
                        If Val(.Cell(i, 2).Tag) = Val(mystr(j)) Then myfind = True

                    Next
                    If Not myfind Then SearchRowIDExist = False : Exit Function
                Next
            End If

        End With

        SearchRowIDExist = True
    End Function
    ''' <summary>
    ''' Finds the first GridM row whose column 1 tag (node ID) equals the snapshot row's, and copies
    ''' the user's values onto it. Returns that row index, or -1 when the node no longer exists.
    ''' </summary>
    Public Function SearchRowbyGuid(ByVal AGrid As FlexCell.Grid, ByVal ARow As Integer) As Integer
        Dim i As Integer
        With FXMQD.GridM
            For i = 1 To .Rows - 1

                If .Cell(i, 1).Tag = AGrid.Cell(ARow, 1).Tag Then
                    .Cell(i, 3).Tag = AGrid.Cell(ARow, 1).Tag

                    .Cell(i, 38).Text = AGrid.Cell(ARow, 38).Text
                    .Cell(i, 40).Text = AGrid.Cell(ARow, 40).Text
                    ' Columns 15 and 16 keep a price the import already set, such as a provisional
                    ' price from the tender; only empty cells take the old value.
                    If .Cell(i, 15).Text = "" Then .Cell(i, 15).Text = AGrid.Cell(ARow, 15).Text
                    If .Cell(i, 16).Text = "" Then .Cell(i, 16).Text = AGrid.Cell(ARow, 16).Text
                    ' A reference type in column 23 is carried over only when every row ID in its
                    ' column 15 tag still exists. Otherwise the rebuilt row keeps the type that
                    ' the import gave it.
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


                    SearchRowbyGuid = i
                    Exit Function
                End If

            Next
        End With
        SearchRowbyGuid = -1
    End Function
    ''' <summary>
    ''' Inserts a copy of snapshot row ARow as the last child of GridM row ANewRow, Alevel levels
    ''' deeper.
    ''' </summary>
    Public Sub InsertNewGridM(ByVal AGrid As FlexCell.Grid, ByVal Alevel As Integer, ByVal ANewRow As Integer, ByVal ARow As Integer)
        Dim i, j, k As Integer
        Dim mystr(20) As String
        With FXMQD.GridM
            k = .Cell(ANewRow, 5).Tag
            j = .Rows
            ' Finds the end of ANewRow's subtree, which is the first later row at its level or
            ' above. For example, with ANewRow 10 at level 3, rows 11 and 12 at level 4 and row 13
            ' at level 3, j is 13; when nothing follows, the row is appended.
            For i = ANewRow + 1 To .Rows - 1
                If Val(.Cell(i, 5).Tag) <= k Then
                    j = i
                    Exit For
                End If
            Next

            If j = .Rows Then
                .AddItem("", True)
            Else
                .InsertRow(j, 1)
            End If
            For i = 1 To .Cols - 1
                .Cell(j, i).Text = AGrid.Cell(ARow, i).Text
                .Cell(j, i).Tag = AGrid.Cell(ARow, i).Tag
            Next
            ' The copy loses its node ID and its import flags, so SearchRowbyGuid never matches it
            ' and later imports treat it as an ordinary row.
            .Cell(j, 1).Tag = ""
            .Cell(j, 20).Tag = ""
            .Cell(j, 21).Tag = ""
            .Cell(j, 22).Tag = ""
            ' With k 3 and Alevel 1, the new row gets level 4. A second insert under the same
            ' parent then finds it at level 4 and goes after it, which keeps the snapshot order.
            .Cell(j, 5).Tag = k + Alevel
        End With
    End Sub
    ''' <summary>
    ''' Walks the snapshot in row order. Rows with a node ID and import flag "1" are matched to
    ''' rebuilt rows, and other rows directly below a matched row are re-inserted under it.
    ''' </summary>
    Public Function UpdateZjInfo(ByVal AGrid As FlexCell.Grid) As Boolean
        Dim i, j, k, l As Integer
        Dim lxrowid(20) As Integer
        Dim gclevel As Integer
        Dim rowid(20) As Integer
        Dim bfind As Boolean
        l = -1
        gclevel = 0
        With AGrid
            For i = 0 To 19
                lxrowid(i) = -1
                rowid(i) = -1
            Next
            For i = 1 To .Rows - 1
                k = .Cell(i, 5).Tag
                '如果存在
                If .Cell(i, 1).Tag <> "" And .Cell(i, 20).Tag = "1" Then
                    ' gclevel holds the rebuilt row index of the last matched imported row, or -1.
                    ' Inserts after that row do not shift its index, so it stays valid for its
                    ' following children.
                    gclevel = SearchRowbyGuid(AGrid, i)
                    l = .Cell(i, 5).Tag
                    rowid(l) = i
                    If gclevel = -1 Then
                        For j = l To 19
                            lxrowid(j) = -1
                        Next
                    End If
                Else
                    ' Row 1 is the root manage row and is never re-inserted.
                    If Not i = 1 Then
                        ' Only rows exactly one level below the last imported row are re-inserted.
                        ' For example, with the last match at level 3 mapped to GridM row 12, a
                        ' level 4 row goes under row 12. A level 5 row is dropped, as are children
                        ' of an unmatched row, since gclevel is then -1.
                        If Not l = -1 And gclevel > 0 And k = l + 1 Then
                            InsertNewGridM(AGrid, 1, gclevel, i)
                        End If


                    End If


                End If

            Next
        End With

    End Function
    '保存招标工程信息
    Public Function ImportManageNode() As Boolean

        ' 导入节点基本信息
        Dim tempsql As String
        ' Row 1 takes the type-1 manage node ID. The method returns True even when the node is
        ' missing; a message is shown and the update is marked failed.
        tempsql = "select * from td_ManageNode  where mano_Type=1"
        If RST.State = 1 Then RST.Close()
        RST.Open(tempsql, CNN, 3, 1)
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
        ' Unlike GetTenderGuid and GetGuidByAtype, this method closes RST itself.
        RST.Close()
        Return True
    End Function
    ''' <summary>
    ''' Reads the tender's file version and project ID into ZT_ZBVersion and ZT_PGuid and writes the
    ''' project name into the GCMC row of Grid8. It returns False when the tender has no project row
    ''' or its region differs from ZT_AreaID after trimming.
    ''' </summary>
    Public Function ImportTenderFile() As Boolean
        Dim tempsql As String
        Dim LRow As Integer


        tempsql = "select * from TenderFile  "
        If RST.State = 1 Then RST.Close()
        RST.Open(tempsql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString()

        End If
        RST.Close()

        tempsql = "select * from td_Project  "
        If RST.State = 1 Then RST.Close()
        RST.Open(tempsql, CNN, 3, 1)
        If RST.RecordCount > 0 Then

            ' ZT_PGuid is set before the region check, so it is updated even when the method
            ' returns False.
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString()

            LRow = GetPRowbyCode("GCMC")
            If LRow > -1 Then
                FrmMAIN.Grid8.Cell(LRow, 2).Text = RST.Fields("proj_Name").Value.ToString()
            End If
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
    ''' Returns the ID of the first manage node with the given spec type, or "" when none exists.
    ''' The callers in Button_Click treat "" as a missing section.
    ''' </summary>
    Public Function GetGuidByAtype(ByVal ASpecType As Integer) As String
        Dim tempsql As String
        tempsql = "select * from td_ManageNode  where mano_SpecType= " & ASpecType
        If RST.State = 1 Then RST.Close()
        RST.Open(tempsql, CNN, 3, 1)
        If RST.RecordCount > 0 Then

            GetGuidByAtype = RST.Fields("mano_ManageNodeID").Value.ToString()
        Else
            GetGuidByAtype = ""
        End If
    End Function
    ''' <summary>
    ''' Appends two blank rows whose level tag is one deeper than ALevel.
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
    ''' Appends one GridM row per budget node of the given manage node, in index-code order so that
    ''' parents come before their children.
    ''' </summary>
    Public Function ImportBudgetNode(ByVal AGuid As String, ByRef AType As Integer) As Boolean

        Dim rowlevel As Integer

        ' A local recordset keeps the shared RST free. It is read forward until EOF, so no
        ' RecordCount is needed.
        Dim RSTTemp As New ADODB.Recordset
        Dim tempsql As String
        tempsql = "select * from td_BudgetNode  where buno_ManageNodeID='" & Replace(AGuid, "'", "''") & "' " & _
                 "order by buno_IdxCode asc"

        If RSTTemp.State = 1 Then RSTTemp.Close()

        RSTTemp.Open(tempsql, CNN)
        Do Until RSTTemp.EOF = True


            With FXMQD.GridM

                ' Each three characters of the index code are one level: "001" gives level 2,
                ' directly under the root at level 1, and "001002" gives level 3.
                rowlevel = Int(RSTTemp.Fields("buno_IdxCode").Value.ToString().Length / 3) + 1
                .AddItem("", True)
                ' The "001" head row carries the manage node ID and the section type in column 21
                ' tags, so that it matches the snapshot's section head.
                If RSTTemp.Fields("buno_IdxCode").Value.ToString() = "001" Then
                    .Cell(.Rows - 1, 1).Tag = RSTTemp.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = AType
                Else
                    .Cell(.Rows - 1, 1).Tag = RSTTemp.Fields("buno_BudgetNodeID").Value.ToString
                End If


                ' The row ID is one more than the row's index: the first budget row, added when
                ' Rows goes from 2 to 3, sits at row 2 with tag 3. SearchRowIDExist compares
                ' against these tags.
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = rowlevel
                .Cell(.Rows - 1, 10).Tag = "True"

                If Val(RSTTemp.Fields("buno_IsPriceAnalysis").Value) = 1 Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                End If


                '20080402 为导入单位设置
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1

                .Cell(.Rows - 1, 3).Text = RSTTemp.Fields("buno_Idx").Value.ToString

                .Cell(.Rows - 1, 5).Text = RSTTemp.Fields("buno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RSTTemp.Fields("buno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = RSTTemp.Fields("buno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = RSTTemp.Fields("buno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = RSTTemp.Fields("buno_JobContent").Value.ToString
                If RSTTemp.Fields("buno_Type").Value.ToString = "2" Then
                    ' Quantities are kept only for nodes of type "2". Null becomes "", and Val
                    ' normalises the text, so a value like 12.50 becomes 12.5.
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(RSTTemp.Fields("buno_Amount").Value), "", CStr(Val(RSTTemp.Fields("buno_Amount").Value)))
                End If
                If RSTTemp.Fields("buno_BudgetType").Value.ToString = "1" Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    ' Budget type "1" rows get the tender's provisional prices in columns 15 and
                    ' 16 only when those prices are non-null and non-zero. SearchRowbyGuid then
                    ' leaves them in place.
                    If IsDBNull(RSTTemp.Fields("buno_BidPriceHyder").Value) Then
                    ElseIf Val(RSTTemp.Fields("buno_BidPriceHyder").Value) <> 0 Then
                        .Cell(.Rows - 1, 15).Text = RSTTemp.Fields("buno_BidPriceHyder").Value.ToString()
                    End If
                    If IsDBNull(RSTTemp.Fields("buno_EquPriceHyder").Value) Then
                    ElseIf Val(RSTTemp.Fields("buno_EquPriceHyder").Value) <> 0 Then
                        .Cell(.Rows - 1, 16).Text = RSTTemp.Fields("buno_EquPriceHyder").Value.ToString
                    End If
                End If

                .Cell(.Rows - 1, 20).Text = RSTTemp.Fields("buno_Memo").Value.ToString
                '19-11东北定额台账中的“序号”，其实是把断开的临时工程项目编号列进来的，但不应算入原清单导出表的“序号”中，故将原清单序号特别保存，以便原清单导入后，保持原清单导出文件的“序号”值不变动
                .Cell(.Rows - 1, 48).Text = RSTTemp.Fields("buno_PonitBill").Value.ToString


            End With
            RSTTemp.MoveNext()

        Loop
        RSTTemp.Close()
        Return True
    End Function
    '导入工程措施费
    Public Function ImportMeasuresNode() As Boolean

        Dim rowlevel As Integer
        Dim RSTTemp As New ADODB.Recordset

        Dim tempsql As String
        tempsql = "select * from td_MeasuresNode   order by meno_IdxCode asc"

        If RSTTemp.State = 1 Then RSTTemp.Close()
        RSTTemp.Open(tempsql, CNN)
        Do Until RSTTemp.EOF = True
            With FXMQD.GridM

                rowlevel = Int(RSTTemp.Fields("meno_IdxCode").Value.ToString().Length / 3) + 1
                .AddItem("", True)
                If RSTTemp.Fields("meno_IdxCode").Value.ToString() = "001" Then
                    ' The head row gets a fresh GUID on every run, so SearchRowbyGuid can never
                    ' match it to the snapshot's head row.
                    .Cell(.Rows - 1, 1).Tag = System.Guid.NewGuid.ToString.ToUpper

                    .Cell(.Rows - 1, 21).Tag = 4
                Else
                    .Cell(.Rows - 1, 1).Tag = RSTTemp.Fields("meno_MeasuresNodeID").Value.ToString
                End If

                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = rowlevel
                .Cell(.Rows - 1, 10).Tag = "True"
                ' Column 17 tag holds "upper,lower", with a zero bound left blank. Upper 100 with
                ' lower 0 gives "100,", and upper 0 with lower 50 gives ",50".
                If Val(RSTTemp.Fields("meno_BidPriceHyder").Value.ToString()) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = RSTTemp.Fields("meno_BidPriceHyder").Value.ToString
                End If
                If Val(RSTTemp.Fields("meno_BidPriceUnder").Value.ToString()) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & RSTTemp.Fields("meno_BidPriceUnder").Value.ToString

                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","

                End If

                '20080402 为导入单位设置
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1

                .Cell(.Rows - 1, 3).Text = RSTTemp.Fields("meno_Idx").Value.ToString

                .Cell(.Rows - 1, 5).Text = RSTTemp.Fields("meno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RSTTemp.Fields("meno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = RSTTemp.Fields("meno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = RSTTemp.Fields("meno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = RSTTemp.Fields("meno_JobContent").Value.ToString
                If RSTTemp.Fields("meno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(RSTTemp.Fields("meno_Amount").Value), "", CStr(Val(RSTTemp.Fields("meno_Amount").Value)))
                End If
                '19.11东北定额增加
                .Cell(.Rows - 1, 20).Text = RSTTemp.Fields("meno_Memo").Value.ToString
            End With
            RSTTemp.MoveNext()

        Loop

        RSTTemp.Close()
        Return True
    End Function
    '导入其他工程
    Public Function ImportOtherNode() As Boolean

        Dim rowlevel As Integer
        Dim RSTTemp As New ADODB.Recordset

        Dim tempsql As String
        tempsql = "select * from td_OtherNode   order by otno_IdxCode asc"

        If RSTTemp.State = 1 Then RSTTemp.Close()
        RSTTemp.Open(tempsql, CNN)
        Do Until RSTTemp.EOF = True
            ' The "001" root record is skipped, and no head row is added for this section.
            If RSTTemp.Fields("otno_IdxCode").Value.ToString() = "001" Then
                RSTTemp.MoveNext()
                Continue Do
            End If
            With FXMQD.GridM

                ' No +1 here, so "001002" gets level 2, the same level as the head rows of the
                ' other sections.
                rowlevel = Int(RSTTemp.Fields("otno_IdxCode").Value.ToString().Length / 3)

                .AddItem("", True)
                .Cell(.Rows - 1, 1).Tag = RSTTemp.Fields("otno_OtherNodeID").Value.ToString

                .Cell(.Rows - 1, 21).Tag = Val(RSTTemp.Fields("otno_Type").Value)

                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = rowlevel
                .Cell(.Rows - 1, 10).Tag = "True"


                '20080402 为导入单位设置
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1

                .Cell(.Rows - 1, 3).Text = RSTTemp.Fields("otno_Idx").Value.ToString


                .Cell(.Rows - 1, 6).Text = RSTTemp.Fields("otno_Name").Value.ToString

                .Cell(.Rows - 1, 10).Text = RSTTemp.Fields("otno_Unit").Value.ToString

                .Cell(.Rows - 1, 12).Text = If(IsDBNull(RSTTemp.Fields("otno_Amount").Value), "", CStr(Val(RSTTemp.Fields("otno_Amount").Value)))

                .Cell(.Rows - 1, 15).Text = RSTTemp.Fields("otno_Price").Value.ToString

                .Cell(.Rows - 1, 17).Text = RSTTemp.Fields("otno_Total").Value.ToString

                .Cell(.Rows - 1, 20).Text = RSTTemp.Fields("otno_Memo").Value.ToString
            End With
            RSTTemp.MoveNext()

        Loop

        RSTTemp.Close()
        Return True
    End Function
    ''' <summary>
    ''' Merges td_BasicList into the material grid FCLK.GRID1 by code in column 1.
    ''' </summary>
    Public Function ImportBasicList() As Boolean
        Dim RSTTemp As New ADODB.Recordset
        Dim mybfind As Boolean
        Dim tempsql As String
        tempsql = "select * from td_BasicList   "
        If RSTTemp.State = 1 Then RSTTemp.Close()
        Dim FLK As FlexCell.Grid
        FLK = FCLK.GRID1
        RSTTemp.Open(tempsql, CNN)
        With FLK
            ' Provisional marks from the previous tender are cleared first, so only this tender's
            ' state "2" rows carry them afterwards.
            For i = 1 To .Rows - 1
                .Cell(i, GRID_COL("暂定材料")).Text = ""
                .Cell(i, GRID_COL("招标材料GUID")).Text = ""
                .Locked = False
            Next
            .AutoRedraw = True
            .Refresh()
        End With
        Do Until RSTTemp.EOF = True
            mybfind = False
            With FLK
                For i = 1 To .Rows - 1
                    ' Every row with the same code is updated, because the loop does not stop at
                    ' the first match.
                    If .Cell(i, 1).Text = RSTTemp.Fields("bali_Code").Value.ToString Then
                        .Cell(i, 2).Text = RSTTemp.Fields("bali_Name").Value.ToString
                        .Cell(i, 3).Text = RSTTemp.Fields("bali_Spec").Value.ToString
                        .Cell(i, 4).Text = RSTTemp.Fields("bali_Unit").Value.ToString


                        .Cell(i, 8).Text = RSTTemp.Fields("bali_Price").Value.ToString
                        ' The upper price in column 7 is overwritten only by a non-zero value, so
                        ' a zero in the tender keeps the grid's value.
                        If Val(RSTTemp.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                            .Cell(i, 7).Text = RSTTemp.Fields("bali_PriceHyder").Value.ToString
                        End If
                        .Cell(i, GRID_COL("备注")).Text = RSTTemp.Fields("bali_Memo").Value.ToString
                        '19.11.22东北修正 标底的确认的暂定价项目，才导入招标文件的标材附表中
                        If RSTTemp.Fields("bali_State").Value.ToString = "2" Then
                            .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料"
                            .Cell(i, GRID_COL("招标材料GUID")).Text = RSTTemp.Fields("bali_BasicListID").Value.ToString
                            .Cell(i, GRID_COL("主材")).Text = 1
                        End If
                        .Row(i).Locked = True

                        mybfind = True

                    End If
                Next
                ' A code missing from the grid is appended with its code, name, spec, unit, price
                ' and memo, and with the provisional mark when its state is "2".
                If Not mybfind Then
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Text = RSTTemp.Fields("bali_Code").Value.ToString

                    .Cell(.Rows - 1, 2).Text = RSTTemp.Fields("bali_Name").Value.ToString
                    .Cell(.Rows - 1, 3).Text = RSTTemp.Fields("bali_Spec").Value.ToString
                    .Cell(.Rows - 1, 4).Text = RSTTemp.Fields("bali_Unit").Value.ToString


                    .Cell(.Rows - 1, 8).Text = RSTTemp.Fields("bali_Price").Value.ToString
                    If Val(RSTTemp.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                        .Cell(i, 7).Text = RSTTemp.Fields("bali_PriceHyder").Value.ToString
                    End If

                    .Cell(.Rows - 1, GRID_COL("备注")).Text = RSTTemp.Fields("bali_Memo").Value.ToString
                    If RSTTemp.Fields("bali_State").Value.ToString = "2" Then
                        .Cell(.Rows - 1, GRID_COL("暂定材料")).Text = "暂定价材料"
                        .Cell(.Rows - 1, GRID_COL("招标材料GUID")).Text = RSTTemp.Fields("bali_BasicListID").Value.ToString
                        .Cell(i, GRID_COL("主材")).Text = 1
                    End If
                    .Row(i).Locked = True

                End If

            End With
            RSTTemp.MoveNext()


        Loop
        FLK.AutoRedraw = True
        FLK.Refresh()
        FLK = Nothing
        RSTTemp.Close()
        Return True

    End Function
    ''' <summary>
    ''' Returns one td_AuditPara value by name. With Resume Next, a missing parameter leaves the
    ''' result as Nothing, which the callers turn into "" or 0.
    ''' </summary>
    Public Function Getxmxx(ByVal ASpecType As String) As String
        '出现错误时跳至下一语句
        On Error Resume Next
        Dim tempsql As String

        tempsql = "select * from td_AuditPara  where aupa_ParaName= '" & Replace(ASpecType, "'", "''") & "'"
        If RST.State = 1 Then RST.Close()
        RST.Open(tempsql, CNN, 3, 1)
        Getxmxx = RST.Fields("aupa_ParaValue").Value

    End Function
    Public Sub xmxx()
        Dim myfgrid As FlexCell.Grid
        myfgrid = FrmMAIN.GridZB
        myfgrid.Cell(1, 3).Text = Getxmxx("BlockUpperLimit")
        myfgrid.Cell(2, 3).Text = Getxmxx("AQSCRate") & "%"
        ' The stored value is divided by 10 before the percent sign, so 25 is shown as "2.5%".
        myfgrid.Cell(3, 3).Text = Val(Getxmxx("YQXRate")) / 10 & "%"
        ' Shown as AssurePrice times ZRXRate times 10; for example, 1000 and 0.5 give 5000.
        myfgrid.Cell(4, 3).Text = Val(Getxmxx("AssurePrice")) * Val(Getxmxx("ZRXRate")) * 10
    End Sub
    ''' <summary>
    ''' Copies the first project's memo into the print text box on FrmMAIN. With Resume Next, a
    ''' missing row leaves the box unchanged.
    ''' </summary>
    Public Function Getzbbzsm() As String
        '出现错误时跳至下一语句
        On Error Resume Next
        Dim temp, tempsql As String
        tempsql = "select * from td_Project "
        If RST.State = 1 Then RST.Close()
        RST.Open(tempsql, CNN, 3, 1)
        FrmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value.ToString

    End Function
End Class
