' Imports a tender file into the open project by copying it to a temporary path, reading its
' tables through the shared ADO connection and recordset, and writing the rows into the main bill
' grid, the project info grids and the materials grid. Button_Click drives the whole run: it
' checks the project and region first, then rebuilds the bill grid from the management, budget,
' measures and other-item nodes in that fixed order, then fills the materials and project
' parameters. Each import method appends rows to the end of FXMQD.GridM, so the order of calls
' sets the row order. The class-level mysuccess flag collects non-fatal failures, and only a run
' that keeps it True locks the grids and closes the tender form.
Imports ADODB
Imports FlexCell.Grid

Public Class ZT_LSQYImport
    ''' <summary>
    ''' Set to True at the start of each import and cleared by any missing management node; it is
    ''' only read once all the steps have run, so one missing node does not stop the others from
    ''' importing.
    ''' </summary>
    Dim mysuccess As Boolean
    ''' <summary>
    ''' Runs the full import for the file path in Tenderfrm.TextBox1, moving the progress bar from 0
    ''' to 100 in steps of 10 as each table is processed.
    ''' </summary>
    Public Sub Button_Click()
        My.Forms.Tenderfrm.ProgressBar1.Value = 0
        My.Forms.Tenderfrm.Label2.Text = ""
        ' An empty or blank path only moves focus back to the text box; nothing is copied or
        ' opened.
        If Trim(My.Forms.Tenderfrm.TextBox1.Text) = "" Then My.Forms.Tenderfrm.TextBox1.Focus() : Return
        Dim ASheet, ASourceFile, ATextPath, ATemp, AFlag, AItem, vAns As String
        Dim Vline, V, vt As Integer
        ASourceFile = My.Forms.Tenderfrm.TextBox1.Text

        mysuccess = True
        initPath()
        My.Forms.Tenderfrm.Label2.Text = "正在准备导出数据..."
        My.Forms.Tenderfrm.ProgressBar1.Value = 10
        ' The source file is copied to ZT_TempPath, and that copy is deleted on both the
        ' early-failure exit and the normal exit.
        FileCopy(ASourceFile, ZT_TempPath)
        connectdatebase()
        ' These three flags keep their import values until the tender checks fail or the grid
        ' loading ends, and are set back in both places.
        YNCX = False
        cxjsing = True
        YNsrdeh = False
        My.Forms.Tenderfrm.Label2.Text = "正在导入项目划分表 ..."
        My.Forms.Tenderfrm.ProgressBar1.Value = 20
        ' A failed project or region check returns here before the end of this method, so the
        ' locking and success message below do not run.
        If Not ImportTenderFile() Then
            YNCX = True
            cxjsing = False
            YNsrdeh = True
            Closeconnectdatebase()
            My.Computer.FileSystem.DeleteFile(ZT_TempPath)
            Exit Sub
        End If
        ' Redraw is suspended while thousands of rows may be appended. Keeping two rows leaves row
        ' 0 and row 1, and ImportManageNode then writes its IDs into row 1.
        FXMQD.GridM.AutoRedraw = False
        FXMQD.GridM.Rows = 2
        ImportManageNode()

        My.Forms.Tenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."
        ' The spec types are imported in the order 1, 2, 11, so their budget rows appear in the
        ' grid in that order. A missing node shows a message and skips only that section.
        Dim sbguid = GetGuidByAtype(1)
        If sbguid <> "" Then ImportBudgetNode(sbguid, 1) Else MsgBox("建设工程管理节点不存在！") : mysuccess = False
        My.Forms.Tenderfrm.Label2.Text = "正在导入永久工程量清单表-机电设备及安装工程..."
        My.Forms.Tenderfrm.ProgressBar1.Value = 30
        sbguid = GetGuidByAtype(2)
        If sbguid <> "" Then ImportBudgetNode(sbguid, 2) Else MsgBox("机电设备及安装工程管理节点不存在！") : mysuccess = False
        My.Forms.Tenderfrm.Label2.Text = "正在导入永久工程量清单表-金属结构设备及安装工程..."
        My.Forms.Tenderfrm.ProgressBar1.Value = 40
        sbguid = GetGuidByAtype(11)
        If sbguid <> "" Then ImportBudgetNode(sbguid, 11) Else MsgBox("金属结构设备及安装工程管理节点不存在！") : mysuccess = False
        My.Forms.Tenderfrm.Label2.Text = "正在导入施工临时工程清单表..."
        My.Forms.Tenderfrm.ProgressBar1.Value = 50
        ImportMeasuresNode()
        My.Forms.Tenderfrm.Label2.Text = "正在导入其他项目清单表..."
        My.Forms.Tenderfrm.ProgressBar1.Value = 60
        ImportOtherNode()
        My.Forms.Tenderfrm.Label2.Text = "正在导入招标材料要求表..."
        My.Forms.Tenderfrm.ProgressBar1.Value = 70
        ImportBasicList()
        Call xmxx()
        Call Getzbbzsm()
        My.Forms.Tenderfrm.ProgressBar1.Value = 80
        ' XMQDJLS runs once while the import flags are still set and again after they are
        ' restored, so the flag reset has to stay between the two calls.
        XMQDJLS()
        YNCX = True
        cxjsing = False
        YNsrdeh = True
        XMQDJLS()
        Jllevel()
        My.Forms.Tenderfrm.ProgressBar1.Value = 90
        FXMQD.GridM.AutoRedraw = True
        FXMQD.GridM.Refresh()
        freshAmount()
        My.Forms.Tenderfrm.ProgressBar1.Value = 100

        ' Only a successful run locks the grid and project info, clears myAL and myhf, and closes
        ' and disposes the tender form. A failed run leaves the form open and keeps the rows
        ' already added.
        If mysuccess Then '计划要采用成功与否的标志来控制最后的显示
            LockFXMQD_GridM()
            LockProjectInfo()
            myAL.Clear()
            myhf.Clear()
            UpdateZTMenuItem()
            CLCXJS.Jsdjhejzj()
            FXMQD.GridM.AutoRedraw = True
            FXMQD.GridM.Refresh()
            CLstsx.Sxym()
            My.Forms.Tenderfrm.Label2.Text = "导入成功！"
            MsgBox("导入成功！")
            My.Forms.Tenderfrm.Close()
            My.Forms.Tenderfrm.Dispose()
        Else '在导入失败的时候要回滚数据(目前没有)
            My.Forms.Tenderfrm.Label2.Text = "导入失败！"
            MsgBox("导入失败！")
        End If
        ' Both the success and failure branches reach this point, so the connection is closed and
        ' the temp copy removed either way.
        Closeconnectdatebase()
        My.Computer.FileSystem.DeleteFile(ZT_TempPath)
    End Sub
    '导入项目划分表
    Function ImportManageNode() As Boolean
        Dim SQL, Scsbm As String
        Dim Vline As Integer
        SQL = "select * from td_ManageNode  where mano_Type=1"
        If RST.State = 1 Then RST.Close()
        ' The ADO cursor type 3 (static) with lock type 1 (read-only) gives a real RecordCount; a
        ' default forward-only cursor would report -1 and fail the > 0 checks.
        RST.Open(SQL, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            With FXMQD.GridM
                ' Row 1 gets the professional node's ID. A missing node shows a warning and
                ' clears mysuccess; this function always returns True.
                .Cell(1, 1).Tag = RST.Fields("mano_ManageNodeID").Value.ToString()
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
    ''' Checks the tender file before any grid rows are written. It returns False when td_Project
    ''' has no row, when td_VerInfo has no row, or when the region IDs differ, and Button_Click then
    ''' aborts.
    ''' </summary>
    Function ImportTenderFile() As Boolean
        Dim SQL, Scsbm As String
        Dim Vline As Integer
        SQL = "select * from TenderFile  "
        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ' The version is taken from the first TenderFile row; with no row, ZT_ZBVersion keeps
            ' its previous value and the import goes on.
            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString()
        End If
        RST.Close()
        SQL = "select * from td_Project"
        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString()
            ' The project name cell is locked after it is filled, while the contract number cell
            ' is filled but stays editable. Either row is skipped when GetPRowbyCode returns -1.
            Vline = GetPRowbyCode("GCMC")
            If Vline > -1 Then
                FrmMAIN.Grid8.Cell(Vline, 2).Text = RST.Fields("proj_Name").Value.ToString()
                FrmMAIN.Grid8.Cell(Vline, 2).Locked = True
            End If
            Vline = GetPRowbyCode("HTBH")
            If Vline > -1 Then FrmMAIN.Grid8.Cell(Vline, 2).Text = RST.Fields("proj_Code").Value.ToString()
            FrmMAIN.Grid8.Refresh()
        Else
            MsgBox("招标文件项目信息不存在！")
            Return False
        End If
        SQL = "select * from td_VerInfo"
        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ' Both IDs are trimmed before comparing, so " 12" and "12" count as the same region.
            If Trim(ZT_AreaID) <> Trim(RST.Fields("vein_AreaID").Value.ToString()) Then
                MsgBox("模板与招标文件地区不一致！（模板地区ID:" + ZT_AreaID + ";招标文件地区ID:" + RST.Fields("vein_AreaID").Value.ToString() + "）")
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
    ''' Returns the ID of the first management node with the given spec type, or "" when there is
    ''' none. Button_Click treats "" as a missing node.
    ''' </summary>
    Function GetGuidByAtype(ByVal ASpecType As Integer) As String
        Dim SQL, Scsbm As String
        Dim Vline As Integer
        SQL = "select * from td_ManageNode  where mano_SpecType= " & ASpecType & ""
        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            GetGuidByAtype = RST.Fields("mano_ManageNodeID").Value.ToString()
        Else
            GetGuidByAtype = ""
        End If
    End Function
    '预处理招标文件盖无的空母节点
    Public Sub AddNullRow(ByVal ALevel As Integer)
        With FXMQD.GridM
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
        End With
    End Sub
    '导入预算节点
    Function ImportBudgetNode(ByVal AGuid As String, ByRef AType As Integer) As Boolean
        Dim RST1 As New Recordset
        Dim SQL, ParentID As String
        Dim pronum As Integer
        ' Single quotes in the ID are doubled so that it stays inside the SQL string literal.
        SQL = "select * from td_BudgetNode  where buno_ManageNodeID='" + Replace(AGuid, "'", "''") + "' order by buno_IdxCode asc"
        If RST1.State = 1 Then RST1.Close()
        RST1.Open(SQL, CNN)
        Do While Not RST1.EOF
            With FXMQD.GridM
                ' The level comes from the IdxCode length in groups of three: "001002" has length
                ' 6, so Int(6/3)+1 = 3.
                pronum = Int(RST1.Fields("buno_IdxCode").Value.ToString().Length / 3) + 1
                .AddItem("", True)
                ' Rows "001" and "002" carry the management node ID rather than their own budget
                ' node ID. "001" takes the spec type passed in as its column-21 tag, and "002"
                ' always takes 6.
                If RST1.Fields("buno_IdxCode").Value.ToString() = "001" Then
                    .Cell(.Rows - 1, 1).Tag = RST1.Fields("buno_ManageNodeID").Value.ToString() '管理节点ID
                    .Cell(.Rows - 1, 21).Tag = AType
                ElseIf RST1.Fields("buno_IdxCode").Value.ToString() = "002" Then
                    .Cell(.Rows - 1, 1).Tag = RST1.Fields("buno_ManageNodeID").Value.ToString() '管理节点ID
                    .Cell(.Rows - 1, 21).Tag = 6
                Else
                    .Cell(.Rows - 1, 1).Tag = RST1.Fields("buno_BudgetNodeID").Value.ToString()
                End If
                ' The tag is read after AddItem, so it holds the row count: a row added at index 5
                ' gets 6.
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = pronum
                .Cell(.Rows - 1, 10).Tag = "True" '单元格锁定与解锁标识
                ' Column 17's tag collects four price limits separated by commas, and a zero or
                ' empty value leaves its slot blank. With 12, 0, 5, 0 the tag becomes "12,,5,".
                If Val(RST1.Fields("buno_BidPriceHyder").Value.ToString()) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = RST1.Fields("buno_BidPriceHyder").Value.ToString()
                End If
                If Val(RST1.Fields("buno_BidPriceUnder").Value.ToString()) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag + "," + RST1.Fields("buno_BidPriceUnder").Value.ToString()
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag + ","
                End If
                If Val(RST1.Fields("buno_EquPriceHyder").Value.ToString()) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag + "," + RST1.Fields("buno_EquPriceHyder").Value.ToString()
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag + ","
                End If
                If Val(RST1.Fields("buno_EquPriceUnder").Value.ToString()) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag + "," + RST1.Fields("buno_EquPriceUnder").Value.ToString()
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag + ","
                End If
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1

                .Cell(.Rows - 1, 3).Text = RST1.Fields("buno_Idx").Value.ToString()
                .Cell(.Rows - 1, 5).Text = RST1.Fields("buno_Code").Value.ToString()
                .Cell(.Rows - 1, 6).Text = RST1.Fields("buno_Name").Value.ToString()
                .Cell(.Rows - 1, 7).Text = RST1.Fields("buno_JobIdentity").Value.ToString()
                .Cell(.Rows - 1, 10).Text = RST1.Fields("buno_Unit").Value.ToString()
                .Cell(.Rows - 1, 19).Text = RST1.Fields("buno_JobContent").Value.ToString()
                ' The quantity is filled only for type "2" nodes. Val normalises the text, so
                ' "003.50" shows as "3.5", and a null amount shows empty.
                If RST1.Fields("buno_Type").Value.ToString() = "2" Then
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(RST1.Fields("buno_Amount").Value), "", CStr(Val(RST1.Fields("buno_Amount").Value)))
                End If
                If RST1.Fields("buno_BudgetType").Value.ToString() = "1" Then '暂定价
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    If Not IsDBNull(RST1.Fields("buno_BidPriceHyder").Value) Then
                        If Val(RST1.Fields("buno_BidPriceHyder").Value) <> 0 Then .Cell(.Rows - 1, 15).Text = RST1.Fields("buno_BidPriceHyder").Value.ToString()
                    End If
                    ' A null equipment price jumps past only the next line; the memo and later
                    ' fields are still filled.
                    If IsDBNull(RST1.Fields("buno_EquPriceHyder").Value) Then GoTo m1
                    If Val(RST1.Fields("buno_EquPriceHyder").Value) <> 0 Then .Cell(.Rows - 1, 16).Text = RST1.Fields("buno_EquPriceHyder").Value.ToString()
                End If
m1:             .Cell(.Rows - 1, 20).Text = RST1.Fields("buno_Memo").Value.ToString()
                .Cell(.Rows - 1, 48).Text = RST1.Fields("buno_PonitBill").Value.ToString() '招标文件计算
                ' A quantity expression overrides column 15 with the budget bid price and marks
                ' the row as provisional, even when the budget type is not "1". The expression
                ' gets "┊┊" appended in column 38.
                If RST1.Fields("buno_AmountExp").Value.ToString() <> "" Then
                    .Cell(.Rows - 1, 38).Text = RST1.Fields("buno_AmountExp").Value & "┊┊"
                    .Cell(.Rows - 1, 15).Text = RST1.Fields("buno_BidPriceBudg").Value.ToString()
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                End If
            End With
            RST1.MoveNext()
        Loop
        RST1.Close()
        Return True
    End Function
    ''' <summary>
    ''' Appends one row per measures node in IdxCode order, using the same level rule and row tags
    ''' as the budget import.
    ''' </summary>
    Function ImportMeasuresNode() As Boolean
        Dim RST1 As New Recordset
        Dim SQL, ParentID As String
        Dim pronum As Integer
        SQL = "select * from td_MeasuresNode   order by meno_IdxCode asc"
        If RST1.State = 1 Then RST1.Close()
        RST1.Open(SQL, CNN)
        Do While Not RST1.EOF
            With FXMQD.GridM
                pronum = Int(RST1.Fields("meno_IdxCode").Value.ToString().Length / 3) + 1
                .AddItem("", True)
                If RST1.Fields("meno_IdxCode").Value.ToString() = "001" Then
                    ' The "001" root gets a fresh uppercase GUID on every import instead of its
                    ' stored ID, so its row ID differs on each run.
                    .Cell(.Rows - 1, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                    .Cell(.Rows - 1, 21).Tag = "4"
                Else
                    .Cell(.Rows - 1, 1).Tag = RST1.Fields("meno_MeasuresNodeID").Value.ToString()
                    .Cell(.Rows - 1, 21).Tag = RST1.Fields("meno_BudgetType").Value.ToString()
                End If
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = pronum
                .Cell(.Rows - 1, 10).Tag = "True" '单元格锁定与解锁标识
                ' Measures rows get only two comma-separated limits in column 17: a bid limit of 8
                ' with no lower limit gives "8,".
                If Val(RST1.Fields("meno_BidPriceHyder").Value.ToString()) <> 0 Then .Cell(.Rows - 1, 17).Tag = RST1.Fields("meno_BidPriceHyder").Value.ToString()
                If Val(RST1.Fields("meno_BidPriceUnder").Value.ToString()) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag + "," + RST1.Fields("meno_BidPriceUnder").Value.ToString()
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag + ","
                End If
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1

                .Cell(.Rows - 1, 3).Text = RST1.Fields("meno_Idx").Value.ToString()
                .Cell(.Rows - 1, 5).Text = RST1.Fields("meno_Code").Value.ToString()
                .Cell(.Rows - 1, 6).Text = RST1.Fields("meno_Name").Value.ToString()
                .Cell(.Rows - 1, 7).Text = RST1.Fields("meno_JobIdentity").Value.ToString()
                .Cell(.Rows - 1, 10).Text = RST1.Fields("meno_Unit").Value.ToString()
                .Cell(.Rows - 1, 19).Text = RST1.Fields("meno_JobContent").Value.ToString()
                If RST1.Fields("meno_Type").Value.ToString() = "2" Then
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(RST1.Fields("meno_Amount").Value), "", CStr(Val(RST1.Fields("meno_Amount").Value)))
                End If
                .Cell(.Rows - 1, 20).Text = RST1.Fields("meno_Memo").Value.ToString()
                ' Budget type "415" rows are followed by a child "计算式" row one level deeper. That
                ' row holds the FloatRateB rate as a percentage and the column-38 formula text.
                Select Case RST1.Fields("meno_BudgetType").Value.ToString()
                    Case "415" '临时设施费
                        .AddItem("", True)
                        .Cell(.Rows - 1, 5).Tag = pronum + 1
                        .Cell(.Rows - 1, 6).Text = "计算式"
                        .Cell(.Rows - 1, 15).Text = getxmxx("FloatRateB") & "%"
                        .Cell(.Rows - 1, 38).Text = "LSGCJS┆2┊┊"
                    Case Else
                End Select
            End With
            RST1.MoveNext()
        Loop
        RST1.Close()
        Return True
    End Function
    ''' <summary>
    ''' Appends one row per other-item node. The "001" root is skipped, so its children attach under
    ''' whatever row came before.
    ''' </summary>
    Function ImportOtherNode() As Boolean
        Dim RST1 As New Recordset
        Dim SQL, ParentID As String
        Dim pronum As Integer
        SQL = "select * from td_OtherNode   order by otno_IdxCode asc"
        If RST1.State = 1 Then RST1.Close()
        RST1.Open(SQL, CNN)
        Do While Not RST1.EOF
            If RST1.Fields("otno_IdxCode").Value.ToString() = "001" Then RST1.MoveNext() : Continue Do
            With FXMQD.GridM
                ' Unlike the other imports there is no +1 here, so "001001" gets level 2, the same
                ' level that "001" gets in the measures import.
                pronum = Int(RST1.Fields("otno_IdxCode").Value.ToString().Length / 3)
                .AddItem("", True)
                .Cell(.Rows - 1, 1).Tag = RST1.Fields("otno_OtherNodeID").Value.ToString()
                .Cell(.Rows - 1, 21).Tag = Val(RST1.Fields("otno_Type").Value)
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = pronum
                .Cell(.Rows - 1, 10).Tag = "True" '单元格锁定与解锁标识
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1

                .Cell(.Rows - 1, 3).Text = RST1.Fields("otno_Idx").Value.ToString()
                .Cell(.Rows - 1, 5).Text = RST1.Fields("otno_Code").Value.ToString()
                .Cell(.Rows - 1, 6).Text = RST1.Fields("otno_Name").Value.ToString()
                .Cell(.Rows - 1, 10).Text = RST1.Fields("otno_Unit").Value.ToString()
                .Cell(.Rows - 1, 12).Text = If(IsDBNull(RST1.Fields("otno_Amount").Value), "", CStr(Val(RST1.Fields("otno_Amount").Value)))
                .Cell(.Rows - 1, 15).Text = RST1.Fields("otno_Price").Value.ToString()
                .Cell(.Rows - 1, 17).Text = RST1.Fields("otno_Total").Value.ToString()
                .Cell(.Rows - 1, 20).Text = RST1.Fields("otno_Memo").Value.ToString()
                ' Types 51 and 521 each add a child "计算式" row one level deeper with a rate and a
                ' formula; every other type adds no extra row.
                Select Case Val(RST1.Fields("otno_Type").Value)
                    Case "51" '安全生产措施费
                        .AddItem("", True)
                        .Cell(.Rows - 1, 5).Tag = pronum + 1
                        .Cell(.Rows - 1, 6).Text = "计算式"
                        .Cell(.Rows - 1, 15).Text = getxmxx("AQSCRate") & "%"
                        .Cell(.Rows - 1, 38).Text = "YZSFBHJ┆2┊┊"
                    Case "521" '协作及配合费
                        .AddItem("", True)
                        .Cell(.Rows - 1, 5).Tag = pronum + 1
                        .Cell(.Rows - 1, 6).Text = "计算式"
                        ' The stored parameter is divided by 10 before display: a value of 25
                        ' shows as "2.5%". xmxx applies the same division.
                        .Cell(.Rows - 1, 15).Text = (getxmxx("YQXRate") / 10) & "%"
                        .Cell(.Rows - 1, 38).Text = "SBFHJ+YZSFBHJ┆2┊┊"
                    Case Else
                End Select
            End With
            RST1.MoveNext()
        Loop
        RST1.Close()
        Return True
    End Function
    '导入基础数据角表
    Function ImportBasicList() As Boolean
        Dim i As Integer
        Dim RST1 As New Recordset
        Dim SQL As String
        Dim locatededbl As Boolean
        SQL = "select * from td_BasicList   "
        If RST1.State = 1 Then RST1.Close()
        RST1.Open(SQL, CNN)
        With FCLK.GRID1
            Do While Not RST1.EOF
                locatededbl = False '循环检测定位不到，避免出现重复基础材料的错误
                ' Every row is scanned, so when the grid has the same code on two rows, both rows
                ' are updated and locked.
                For i = 1 To .Rows - 1
                    If .Cell(i, 1).Text = RST1.Fields("bali_Code").Value.ToString() Then
                        .Cell(i, 2).Text = RST1.Fields("bali_Name").Value.ToString()
                        .Cell(i, 3).Text = RST1.Fields("bali_Spec").Value.ToString()
                        .Cell(i, 4).Text = RST1.Fields("bali_Unit").Value.ToString()
                        .Cell(i, 8).Text = RST1.Fields("bali_Price").Value.ToString()
                        ' Column 8 always takes the price. Column 7 is written only when the
                        ' changed price is nonzero, so a zero keeps any earlier value.
                        If Val(RST1.Fields("bali_PriceHyder").Value.ToString) <> 0 Then .Cell(i, 7).Text = RST1.Fields("bali_PriceHyder").Value.ToString() '有修改
                        .Cell(i, GRID_COL("备注")).Text = RST1.Fields("bali_Memo").Value.ToString()
                        If RST1.Fields("bali_State").Value.ToString() = "2" Then '材料状态2为暂定材料
                            .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料"
                            .Cell(i, GRID_COL("招标材料GUID")).Text = RST1.Fields("bali_BasicListID").Value.ToString() '存储招标基础材料id,用于判断定位
                            .Cell(i, GRID_COL("主材")).Text = 1 '设定主材
                        End If
                        .Row(i).Locked = True '很重要：设置被招标文件修改过的基础材料行为锁定状态....!!!!
                        locatededbl = True
                    End If
                Next i
                ' A code with no matching row is appended as a new row, filled from the same
                ' fields and with the same provisional-material marking.
                If locatededbl = False Then
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Text = RST1.Fields("bali_Code").Value.ToString()
                    .Cell(.Rows - 1, 2).Text = RST1.Fields("bali_Name").Value.ToString()
                    .Cell(.Rows - 1, 3).Text = RST1.Fields("bali_Spec").Value.ToString()
                    .Cell(.Rows - 1, 4).Text = RST1.Fields("bali_Unit").Value.ToString()
                    .Cell(.Rows - 1, 8).Text = RST1.Fields("bali_Price").Value.ToString()
                    If Val(RST1.Fields("bali_PriceHyder").Value.ToString) <> 0 Then .Cell(i, 7).Text = RST1.Fields("bali_PriceHyder").Value.ToString() '有修改
                    .Cell(.Rows - 1, GRID_COL("备注")).Text = RST1.Fields("bali_Memo").Value.ToString()
                    If RST1.Fields("bali_State").Value.ToString() = "2" Then '材料状态2为暂定材料
                        .Cell(.Rows - 1, GRID_COL("暂定材料")).Text = "暂定价材料"
                        .Cell(.Rows - 1, GRID_COL("招标材料GUID")).Text = RST1.Fields("bali_BasicListID").Value.ToString() '存储招标基础材料id,用于判断定位
                        .Cell(.Rows - 1, GRID_COL("主材")).Text = 1 '设定主材
                    End If
                    .Row(i).Locked = True '很重要：设置被招标文件修改过的基础材料行为锁定状态....!!!!
                End If
                RST1.MoveNext()
            Loop
            ' The grid is redrawn only once, after all materials are merged.
            .AutoRedraw = True
            .Refresh()
        End With
        RST1.Close()
        Return True
    End Function
    ''' <summary>
    ''' Returns the value of the named td_AuditPara parameter from the first matching row. With On
    ''' Error Resume Next, a missing row or a failed read skips the assignment and returns Nothing,
    ''' so a caller that appends "%" gets just "%".
    ''' </summary>
    Public Function Getxmxx(ByVal ASpecType As String) As String
        On Error Resume Next
        Dim SQL As String
        SQL = "select * from td_AuditPara  where aupa_ParaName= '" + Replace(ASpecType, "'", "''") + "'"
        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN, 3, 1)
        Getxmxx = RST.Fields("aupa_ParaValue").Value
    End Function
    ''' <summary>
    ''' Fills column 3 of rows 1 to 4 in GridZB with the price limit and three rates. Each rate is
    ''' read from the database by its own Getxmxx query.
    ''' </summary>
    Public Sub xmxx()
        With FrmMAIN.GridZB
            .Cell(1, 3).Text = Getxmxx("LimitPriceUpper")
            .Cell(2, 3).Text = Getxmxx("AQSCRate") & "%"
            .Cell(3, 3).Text = (Getxmxx("YQXRate") / 10) & "%"
            .Cell(4, 3).Text = Getxmxx("FloatRateB") & "%"
        End With
    End Sub
    ''' <summary>
    ''' Copies the memo of the first td_Project row into the rich text box and returns no value; any
    ''' error is skipped because of On Error Resume Next.
    ''' </summary>
    Public Function Getzbbzsm() As String
        On Error Resume Next
        Dim SQL As String
        SQL = "select * from td_Project "

        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN, 3, 1)
        ' If the read fails, the assignment is skipped and the text box stays empty.
        FrmMAIN.RichTextBoxPrintCtrl1.Text = ""
        FrmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value.ToString
    End Function
End Class
