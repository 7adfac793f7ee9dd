' Imports a tender file into the bill-of-quantities grid (FXMQD.GridM), the material grid
' (FCLK.GRID1) and the project panels on FrmMAIN. Button_Click runs the whole import: it copies
' the chosen file to ZT_TempPath, connects, and validates the project and region with
' ImportTenderFile. It then appends rows in a fixed order: manage node, budget nodes for spec
' types 1, 2 and 11, measures, other items, then materials, parameters and memo. Most methods
' share the RST recordset and the CNN connection; each closes RST first if it is still open. The
' mysuccess field gathers missing-node failures and decides whether the import is locked in or
' reported as failed.
Imports ADODB
Public Class ZT_LSLQImport
    ''' <summary>
    ''' Set to True at the start of each import and cleared when a required manage node is missing;
    ''' it is not cleared when ImportTenderFile fails, because that path exits early.
    ''' </summary>
    Private mysuccess As Boolean
    ''' <summary>
    ''' Progress and status text are reset on every click so a previous run's 100% or message does
    ''' not linger.
    ''' </summary>
    Public Sub Button_Click()
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        ' An empty or blank path only refocuses the text box; nothing is copied, connected or
        ' changed.
        If Trim(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        Dim FolderPath, guid As String
        FolderPath = Tenderfrm.TextBox1.Text
        mysuccess = True
        initPath()
        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' All reading goes through this copy at ZT_TempPath, and the copy is deleted on both exit
        ' paths below.
        FileCopy(FolderPath, ZT_TempPath)
        connectdatebase()
        ' These three flags are switched for the duration of the import and restored to the
        ' opposite values both on the early exit and before the second XMQDJLS call.
        YNCX = False
        cxjsing = True
        YNsrdeh = False
        Tenderfrm.Label2.Text = "正在导入项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 20
        ' A missing project, missing version info or area mismatch ends the import here, before
        ' any grid row is added, after restoring the flags, closing the connection and deleting
        ' the copy.
        If ImportTenderFile() = False Then
            YNCX = True
            cxjsing = False
            YNsrdeh = True
            Closeconnectdatebase()
            My.Computer.FileSystem.DeleteFile(ZT_TempPath)
            Exit Sub
        End If
        ' Redraw stays off while rows are appended; Rows = 2 keeps the header row 0 and row 1,
        ' which ImportManageNode tags, and every later import appends after them.
        FXMQD.GridM.AutoRedraw = False
        FXMQD.GridM.Rows = 2
        ImportManageNode()
        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."
        ' Spec types 1, 2 and 11 are the three permanent-works sections; a missing one shows a
        ' message and clears mysuccess, but the remaining sections are still imported.
        guid = GetGuidByAtype(1)
        If guid <> "" Then
            ImportBudgetNode(guid, 1)
        Else
            MsgBox("建设工程管理节点不存在！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 30
        guid = GetGuidByAtype(2)
        If guid <> "" Then
            ImportBudgetNode(guid, 2)
        Else
            MsgBox("机电设备及安装工程管理节点不存在！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 40
        guid = GetGuidByAtype(11)
        If guid <> "" Then
            ImportBudgetNode(guid, 11)
        Else
            MsgBox("金属结构设备及安装工程管理节点不存在！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导入施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 50
        ImportMeasuresNode()

        Tenderfrm.Label2.Text = "正在导入其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 60
        ImportOtherNode()

        Tenderfrm.Label2.Text = "正在导入招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 70
        ImportBasicList()
        xmxx()
        Getzbbzsm()
        Tenderfrm.ProgressBar1.Value = 80
        ' XMQDJLS runs twice, first with the import-time flags and again after they are restored.
        XMQDJLS()
        YNCX = True
        cxjsing = False
        YNsrdeh = True
        XMQDJLS()
        Jllevel()
        Tenderfrm.ProgressBar1.Value = 90
        FXMQD.GridM.AutoRedraw = True
        FXMQD.GridM.Refresh()
        freshAmount()
        Tenderfrm.ProgressBar1.Value = 100
        ' Only a fully successful import locks the grid and project info, clears myAL and myhf,
        ' recalculates and closes the dialog; on failure the appended rows stay in the grid and
        ' the dialog stays open.
        If mysuccess Then
            LockFXMQD_GridM()
            LockProjectInfo()
            myAL.Clear()
            myhf.Clear()
            UpdateZTMenuItem()
            CLCXJS.Jsdjhejzj()
            FXMQD.GridM.AutoRedraw = True
            FXMQD.GridM.Refresh()
            CLstsx.Sxym()
            Tenderfrm.Label2.Text = "导入成功！"
            MsgBox("导入成功！")
            Tenderfrm.Close()
            Tenderfrm.Dispose()
        Else
            Tenderfrm.Label2.Text = "导入失败！"
            MsgBox("导入失败！")
        End If
        ' The connection is closed and the temporary copy deleted whatever the outcome.
        Closeconnectdatebase()
        My.Computer.FileSystem.DeleteFile(ZT_TempPath)
    End Sub
    ''' <summary>
    ''' This always returns True; a missing node shows a message and clears mysuccess.
    ''' </summary>
    Public Function ImportManageNode() As Boolean
        Dim sql As String
        ' Only the first mano_Type=1 record is used: its ID goes to row 1, column 1, and columns
        ' 20 and 22 get the same "1" tags that every imported row receives.
        sql = "select * from td_ManageNode  where mano_Type=1"
        If RST.State = 1 Then RST.Close()
        ' Cursor type 3 (static) with lock type 1 (read-only) is what lets RecordCount give a real
        ' count; the default forward-only cursor used by the node loops reports -1, which is why
        ' those loops test EOF instead.
        RST.Open(sql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            With FXMQD.GridM
                .Cell(1, 1).Tag = RST.Fields("mano_ManageNodeID").Value.ToString
                .Cell(1, 20).Tag = CStr(1)
                .Cell(1, 22).Tag = CStr(1)
            End With
        Else
            MsgBox("招标文件管理节点不正确！（缺少专业节点）")
            mysuccess = False
        End If
        RST.Close()
        Return True
    End Function
    ''' <summary>
    ''' Reads three tables in order: TenderFile for the version, td_Project for the project ID, name
    ''' and code, and td_VerInfo for the area. It returns False on a missing project, missing
    ''' version info or area mismatch. Those early returns leave RST open, which the next caller
    ''' closes through its State check.
    ''' </summary>
    Public Function ImportTenderFile() As Boolean
        Dim sql As String
        Dim Row_Pro As Integer
        sql = "select * from TenderFile  "
        If RST.State = 1 Then RST.Close()
        RST.Open(sql, CNN, 3, 1)
        ' With no TenderFile row, ZT_ZBVersion keeps whatever value it had before.
        If RST.RecordCount > 0 Then
            '获取招标文件版本
            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString
        End If
        RST.Close()
        sql = "select * from td_Project"
        If RST.State = 1 Then RST.Close()
        RST.Open(sql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString
            ' GetPRowbyCode finds the project-info row by its code; a result of -1 means the row
            ' is absent and the write is skipped.
            Row_Pro = GetPRowbyCode("GCMC")
            If Row_Pro > -1 Then
                FrmMAIN.Grid8.Cell(Row_Pro, 2).Text = RST.Fields("proj_Name").Value.ToString
                FrmMAIN.Grid8.Cell(Row_Pro, 2).Locked = True
            End If
            Row_Pro = GetPRowbyCode("HTBH")
            If Row_Pro > -1 Then
                FrmMAIN.Grid8.Cell(Row_Pro, 2).Text = RST.Fields("proj_Code").Value.ToString
            End If
            FrmMAIN.Grid8.Refresh()
        Else
            MsgBox("招标文件项目信息不存在！")
            Return False
        End If
        sql = "select * from td_VerInfo"
        If RST.State = 1 Then RST.Close()
        RST.Open(sql, CNN, 3, 1)
        '获取版本管理信息
        If RST.RecordCount > 0 Then
            ' Both IDs are trimmed so padding spaces alone do not count as a different area.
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
    ''' Returns the first manage-node ID of the given spec type, or "" when none exists, which
    ''' Button_Click treats as a missing section; RST is left open for the next opener to close.
    ''' </summary>
    Public Function GetGuidByAtype(ByVal ASpecType As Integer) As String
        Dim sql As String
        sql = "select * from td_ManageNode  where mano_SpecType= " & ASpecType
        If RST.State = 1 Then RST.Close()
        RST.Open(sql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            Return RST.Fields("mano_ManageNodeID").Value.ToString
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Appends two blank rows tagged one level below ALevel in column 5; for example, ALevel 2
    ''' gives both rows the tag "3".
    ''' </summary>
    Public Sub AddNullRow(ByVal ALevel As Integer)
        With FXMQD.GridM
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = CStr(ALevel + 1)
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = CStr(ALevel + 1)
        End With
    End Sub
    ''' <summary>
    ''' Appends one GridM row per budget node under the manage node AGuid, in buno_IdxCode order so
    ''' parents come before children. The level tag is Int(length / 3) + 1: "001" gives 2 and
    ''' "001002" gives 3. Root rows "001" and "002" take the manage-node ID, with section type AType
    ''' or 6 in column 21; all other rows take their own budget-node ID. AType is only read.
    ''' </summary>
    Public Function ImportBudgetNode(ByVal AGuid As String, ByRef AType As Integer) As Boolean
        Dim sql As String, RSTBudgetNode As New Recordset, WsheetBno As Object, codelen As Integer


        ' Doubling single quotes keeps an apostrophe in the GUID from ending the SQL literal.
        sql = "select * from td_BudgetNode  where buno_ManageNodeID='" & Replace(AGuid, "'", "''") & "' order by buno_IdxCode asc"
        If RSTBudgetNode.State = 1 Then RSTBudgetNode.Close()
        RSTBudgetNode.Open(sql, CNN)
        While RSTBudgetNode.EOF = False

            '写入序号列,代码长度为3位则在第一级
            '写入序列号
            '写入代码  AType 表示 类型 用于判定第一级的类型 1 建管    2 机电   11 机械
            ' ".tag 专业编号 1.初设 2 投标 5 招标人"
            WsheetBno = FXMQD.GridM
            codelen = Int((RSTBudgetNode.Fields("buno_IdxCode").Value.ToString.Length / 3)) + 1
            With WsheetBno
                .AddItem("", True)
                If RSTBudgetNode.Fields("buno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = RSTBudgetNode.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = CStr(AType)

                ElseIf RSTBudgetNode.Fields("buno_IdxCode").Value.ToString = "002" Then
                    .Cell(.Rows - 1, 1).Tag = RSTBudgetNode.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = CStr(6)
                Else
                    .Cell(.Rows - 1, 1).Tag = RSTBudgetNode.Fields("buno_BudgetNodeID").Value.ToString
                End If
                ' The tag is .Rows after AddItem, which is one more than the new row's index: a
                ' row added at index 5 gets "6".
                .Cell(.Rows - 1, 2).Tag = CStr(.Rows)
                .Cell(.Rows - 1, 5).Tag = CStr(codelen)
                .Cell(.Rows - 1, 10).Tag = "True"
                '写入单价
                If Val(RSTBudgetNode.Fields("buno_BidPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = RSTBudgetNode.Fields("buno_BidPriceHyder").Value.ToString
                End If
                If Val(RSTBudgetNode.Fields("buno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & RSTBudgetNode.Fields("buno_BidPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If
                If Val(RSTBudgetNode.Fields("buno_EquPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & RSTBudgetNode.Fields("buno_EquPriceHyder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If
                If Val(RSTBudgetNode.Fields("buno_EquPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & RSTBudgetNode.Fields("buno_EquPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If
                .Cell(.Rows - 1, 20).Tag = CStr(1)
                .Cell(.Rows - 1, 22).Tag = CStr(1)
                .Cell(.Rows - 1, 3).Text = RSTBudgetNode.Fields("buno_Idx").Value.ToString            '序号
                .Cell(.Rows - 1, 5).Text = RSTBudgetNode.Fields("buno_Code").Value.ToString           '代码
                .Cell(.Rows - 1, 6).Text = RSTBudgetNode.Fields("buno_Name").Value.ToString           '名称
                .Cell(.Rows - 1, 7).Text = RSTBudgetNode.Fields("buno_JobIdentity").Value.ToString    '工程或费用标识
                .Cell(.Rows - 1, 10).Text = RSTBudgetNode.Fields("buno_Unit").Value.ToString          '单位
                .Cell(.Rows - 1, 19).Text = RSTBudgetNode.Fields("buno_JobContent").Value.ToString    '工程或费用名称 XMMC
                ' Quantity is filled only for buno_Type "2"; a null amount gives empty text, and
                ' Val normalises the number, so "12.50" becomes "12.5".
                If RSTBudgetNode.Fields("buno_Type").Value.ToString = "2" Then                         '费用编号
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(RSTBudgetNode.Fields("buno_Amount").Value), "", CStr(Val(RSTBudgetNode.Fields("buno_Amount").Value)))             'GCL
                End If
                ' Budget type 1 marks a provisional item; the null checks come first so Val only
                ' sees real values, and only non-zero high prices are copied to columns 15 and 16.
                If RSTBudgetNode.Fields("buno_BudgetType").Value.ToString = "1" Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    If IsDBNull(RSTBudgetNode.Fields("buno_BidPriceHyder").Value) Then
                    Else
                        If Val(RSTBudgetNode.Fields("buno_BidPriceHyder").Value) <> 0 Then
                            .Cell(.Rows - 1, 15).Text = RSTBudgetNode.Fields("buno_BidPriceHyder").Value.ToString
                        End If
                    End If
                    If IsDBNull(RSTBudgetNode.Fields("buno_EquPriceHyder").Value) Then
                    Else
                        If Val(RSTBudgetNode.Fields("buno_EquPriceHyder").Value) <> 0 Then
                            .Cell(.Rows - 1, 16).Text = RSTBudgetNode.Fields("buno_EquPriceHyder").Value.ToString
                        End If
                    End If
                End If
                .Cell(.Rows - 1, 20).Text = RSTBudgetNode.Fields("buno_Memo").Value.ToString           '备注
                .Cell(.Rows - 1, 48).Text = RSTBudgetNode.Fields("buno_PonitBill").Value.ToString           '工程量要求及说明
                ' A quantity expression is stored with a trailing "┊┊" and also marks the row
                ' provisional; since this runs last, its column 15 value replaces one written by
                ' the budget-type branch above.
                If RSTBudgetNode.Fields("buno_AmountExp").Value.ToString <> "" Then
                    .Cell(.Rows - 1, 38).Text = RSTBudgetNode.Fields("buno_AmountExp").Value & "┊┊"
                    .Cell(.Rows - 1, 15).Text = RSTBudgetNode.Fields("buno_BidPriceBudg").Value.ToString
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                End If

            End With
            RSTBudgetNode.MoveNext()
        End While
        RSTBudgetNode.Close()
        Return True
    End Function
    ''' <summary>
    ''' Same row layout as ImportBudgetNode for td_MeasuresNode, with a two-price column 17 tag: 40
    ''' and 0 give "40,". The level tag again is Int(length / 3) + 1. Only "001" is special: it gets
    ''' a new uppercase GUID and type "4". Every other row carries its own ID and meno_BudgetType.
    ''' </summary>
    Public Function ImportMeasuresNode() As Boolean
        Dim sql As String, RSTBudgetNode As New Recordset, WsheetBno As Object, codelen As Integer


        sql = "select * from td_MeasuresNode   order by meno_IdxCode asc"
        If RSTBudgetNode.State = 1 Then RSTBudgetNode.Close()
        RSTBudgetNode.Open(sql, CNN)
        While RSTBudgetNode.EOF = False

            '写入序号列,代码长度为3位则在第一级
            '写入序列号
            '写入代码  AType 表示 类型 用于判定第一级的类型 1 建管    2 机电   11 机械
            ' ".tag 专业编号 1.初设 2 投标 5 招标人"
            WsheetBno = FXMQD.GridM
            codelen = Int((RSTBudgetNode.Fields("meno_IdxCode").Value.ToString.Length / 3)) + 1
            With WsheetBno
                .AddItem("", True)
                If RSTBudgetNode.Fields("meno_IdxCode").Value.ToString = "001" Then
                    ' A new GUID is made on each import, so this root row's ID differs between
                    ' runs of the same file.
                    .Cell(.Rows - 1, 1).Tag = System.Guid.NewGuid.ToString().ToUpper
                    .Cell(.Rows - 1, 21).Tag = "4"
                Else
                    .Cell(.Rows - 1, 1).Tag = RSTBudgetNode.Fields("meno_MeasuresNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = RSTBudgetNode.Fields("meno_BudgetType").Value.ToString

                End If
                .Cell(.Rows - 1, 2).Tag = CStr(.Rows)
                .Cell(.Rows - 1, 5).Tag = CStr(codelen)
                .Cell(.Rows - 1, 10).Tag = "True"
                '写入单价
                If Val(RSTBudgetNode.Fields("meno_BidPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = RSTBudgetNode.Fields("meno_BidPriceHyder").Value.ToString
                End If
                If Val(RSTBudgetNode.Fields("meno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & RSTBudgetNode.Fields("meno_BidPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If
                .Cell(.Rows - 1, 20).Tag = CStr(1)
                .Cell(.Rows - 1, 22).Tag = CStr(1)
                .Cell(.Rows - 1, 3).Text = RSTBudgetNode.Fields("meno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = RSTBudgetNode.Fields("meno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RSTBudgetNode.Fields("meno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = RSTBudgetNode.Fields("meno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = RSTBudgetNode.Fields("meno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = RSTBudgetNode.Fields("meno_JobContent").Value.ToString '工程或费用名称 XMMC
                If RSTBudgetNode.Fields("meno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(RSTBudgetNode.Fields("meno_Amount").Value), "", CStr(Val(RSTBudgetNode.Fields("meno_Amount").Value)))             'GCL
                End If

                .Cell(.Rows - 1, 20).Text = RSTBudgetNode.Fields("meno_Memo").Value.ToString

            End With
            RSTBudgetNode.MoveNext()
        End While
        RSTBudgetNode.Close()
        Return True
    End Function
    ''' <summary>
    ''' Imports td_OtherNode but skips the "001" root. The level here is Int(length / 3) without the
    ''' +1, so "001001" gives 2, where the budget and measure imports would give 3. Types 51 and 521
    ''' add a child "计算式" row; type 522 writes a computed price into the row itself.
    ''' </summary>
    Public Function ImportOtherNode() As Boolean
        Dim sql As String, RSTBudgetNode As New Recordset, WsheetBno As Object, codelen As Integer


        sql = "select * from td_OtherNode   order by otno_IdxCode asc"
        If RSTBudgetNode.State = 1 Then RSTBudgetNode.Close()
        RSTBudgetNode.Open(sql, CNN)
        While RSTBudgetNode.EOF = False
            '写入序号列,代码长度为3位则在第一级
            '写入序列号
            '写入代码  AType 表示 类型 用于判定第一级的类型 1 建管    2 机电   11 机械
            ' ".tag 专业编号 1.初设 2 投标 5 招标人"
            If RSTBudgetNode.Fields("otno_IdxCode").Value.ToString = "001" Then
                ' Both branches must call MoveNext, or the While loop would never reach EOF.
                RSTBudgetNode.MoveNext()
            Else
                WsheetBno = FXMQD.GridM
                codelen = Int((RSTBudgetNode.Fields("otno_IdxCode").Value.ToString.Length / 3))
                With WsheetBno
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Tag = RSTBudgetNode.Fields("otno_OtherNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = CStr(Val(RSTBudgetNode.Fields("otno_Type").Value))
                    .Cell(.Rows - 1, 2).Tag = CStr(.Rows)
                    .Cell(.Rows - 1, 5).Tag = CStr(codelen)
                    .Cell(.Rows - 1, 10).Tag = "True"
                    .Cell(.Rows - 1, 20).Tag = CStr(1)
                    .Cell(.Rows - 1, 22).Tag = CStr(1)
                    .Cell(.Rows - 1, 3).Text = RSTBudgetNode.Fields("otno_Idx").Value.ToString            '序号
                    .Cell(.Rows - 1, 5).Text = RSTBudgetNode.Fields("otno_Code").Value.ToString           '代码
                    .Cell(.Rows - 1, 6).Text = RSTBudgetNode.Fields("otno_Name").Value.ToString           '名称
                    .Cell(.Rows - 1, 10).Text = RSTBudgetNode.Fields("otno_Unit").Value.ToString          '单位
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(RSTBudgetNode.Fields("otno_Amount").Value), "", CStr(Val(RSTBudgetNode.Fields("otno_Amount").Value)))             'GCL
                    .Cell(.Rows - 1, 15).Text = RSTBudgetNode.Fields("otno_Price").Value.ToString
                    .Cell(.Rows - 1, 17).Text = RSTBudgetNode.Fields("otno_Total").Value.ToString
                    .Cell(.Rows - 1, 20).Text = RSTBudgetNode.Fields("otno_Memo").Value.ToString           '备注
                    ' Getxmxx reuses the shared RST, which is harmless here because this loop
                    ' walks its own recordset.
                    Select Case Val(RSTBudgetNode.Fields("otno_Type").Value)
                        Case "51"
                            .AddItem("", True)
                            .Cell(.Rows - 1, 5).Tag = CStr(codelen + 1)
                            .Cell(.Rows - 1, 6).Text = "计算式"
                            .Cell(.Rows - 1, 15).Text = Getxmxx("AQSCRate") & "%"
                            .Cell(.Rows - 1, 38).Text = "YZSFBHJ┆2┊┊"
                        Case "521"
                            .AddItem("", True)
                            .Cell(.Rows - 1, 5).Tag = CStr(codelen + 1)
                            .Cell(.Rows - 1, 6).Text = "计算式"
                            ' Getxmxx returns text that is converted for the division: a YQXRate
                            ' of "5" shows as "0.5%".
                            .Cell(.Rows - 1, 15).Text = Getxmxx("YQXRate") / 10 & "%"
                            .Cell(.Rows - 1, 38).Text = "SBFHJ+YZSFBHJ┆2┊┊"
                        Case "522"
                            ' AssurePrice 50 and ZRXRate 3 give 50 × 10000 × 3 / 1000 = 1500, the
                            ' same value xmxx writes to GridZB.
                            .Cell(.Rows - 1, 15).Text = Getxmxx("AssurePrice") * 10000 * Getxmxx("ZRXRate") / 1000
                    End Select

                End With
                RSTBudgetNode.MoveNext()
            End If
        End While
        RSTBudgetNode.Close()
        Return True
    End Function
    ''' <summary>
    ''' For each td_BasicList record, every GRID1 row whose column 1 equals bali_Code is updated and
    ''' locked; duplicate codes are all updated. A record with no matching row is appended as a new
    ''' row, and state "2" marks provisional materials.
    ''' </summary>
    Public Function ImportBasicList() As Boolean
        Dim sql As String, RSTBasicList As New Recordset, Row_Found As Boolean
        Dim RowBasicListImporting As Integer
        sql = "select * from td_BasicList   "
        If RSTBasicList.State = 1 Then RSTBasicList.Close()
        RSTBasicList.Open(sql, CNN)
        With FCLK.GRID1
            While RSTBasicList.EOF = False
                '在目前的表格中看不到在工程量清单中引用的材料
                Row_Found = False
                ' The loop does not stop at the first match, so Row_Found only records that at
                ' least one row matched.
                For RowBasicListImporting = 1 To .Rows - 1
                    If .Cell(RowBasicListImporting, 1).Text = RSTBasicList.Fields.Item("bali_Code").Value.ToString Then
                        '已经存在即是工程量清单中已经引用的材料
                        .Cell(RowBasicListImporting, 2).Text = RSTBasicList.Fields.Item("bali_Name").Value.ToString
                        .Cell(RowBasicListImporting, 3).Text = RSTBasicList.Fields.Item("bali_Spec").Value.ToString
                        .Cell(RowBasicListImporting, 4).Text = RSTBasicList.Fields.Item("bali_Unit").Value.ToString
                        .Cell(RowBasicListImporting, 8).Text = RSTBasicList.Fields.Item("bali_Price").Value.ToString
                        If Val(RSTBasicList.Fields.Item("bali_PriceHyder").Value.ToString) <> 0 Then
                            .Cell(RowBasicListImporting, 7).Text = RSTBasicList.Fields.Item("bali_PriceHyder").Value.ToString
                        End If

                        .Cell(RowBasicListImporting, GRID_COL("备注")).Text = RSTBasicList.Fields.Item("bali_Memo").Value.ToString
                        ' Provisional materials get 主材 set to 1, here and in appended rows.
                        If RSTBasicList.Fields.Item("bali_State").Value.ToString = "2" Then
                            .Cell(RowBasicListImporting, GRID_COL("暂定材料")).Text = "暂定价材料"
                            .Cell(RowBasicListImporting, GRID_COL("招标材料GUID")).Text = RSTBasicList.Fields.Item("bali_BasicListID").Value.ToString
                            .Cell(RowBasicListImporting, GRID_COL("主材")).Text = CStr(1)
                        End If
                        .Row(RowBasicListImporting).Locked = True
                        Row_Found = True
                    End If
                Next RowBasicListImporting
                If Row_Found = False Then
                    '不存在则添加到材料表中
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Text = RSTBasicList.Fields.Item("bali_Code").Value.ToString
                    .Cell(.Rows - 1, 2).Text = RSTBasicList.Fields.Item("bali_Name").Value.ToString
                    .Cell(.Rows - 1, 3).Text = RSTBasicList.Fields.Item("bali_Spec").Value.ToString
                    .Cell(.Rows - 1, 4).Text = RSTBasicList.Fields.Item("bali_Unit").Value.ToString
                    .Cell(.Rows - 1, 8).Text = RSTBasicList.Fields.Item("bali_Price").Value.ToString
                    If Val(RSTBasicList.Fields.Item("bali_PriceHyder").Value.ToString) <> 0 Then
                        .Cell(RowBasicListImporting, 7).Text = RSTBasicList.Fields.Item("bali_PriceHyder").Value.ToString
                    End If

                    .Cell(.Rows - 1, GRID_COL("备注")).Text = RSTBasicList.Fields.Item("bali_Memo").Value.ToString
                    If RSTBasicList.Fields.Item("bali_State").Value.ToString = "2" Then
                        .Cell(.Rows - 1, GRID_COL("暂定材料")).Text = "暂定价材料"
                        .Cell(.Rows - 1, GRID_COL("招标材料GUID")).Text = RSTBasicList.Fields.Item("bali_BasicListID").Value.ToString
                        .Cell(.Rows - 1, GRID_COL("主材")).Text = CStr(1)
                    End If
                    .Row(RowBasicListImporting).Locked = True
                End If
                RSTBasicList.MoveNext()
            End While
            ' Redraw is switched on and the grid refreshed once, after every material has been
            ' written.
            .AutoRedraw = True
            .Refresh()
        End With
        RSTBasicList.Close()
        Return True
    End Function
    ''' <summary>
    ''' Returns aupa_ParaValue for the named parameter. Under On Error Resume Next, a missing row or
    ''' any failure falls through and returns Nothing, which joins as empty text. RST stays open
    ''' afterwards.
    ''' </summary>
    Public Function Getxmxx(ByVal ASpecType As String) As String
        On Error Resume Next
        Dim sql As String
        sql = "select * from td_AuditPara  where aupa_ParaName= '" & Replace(ASpecType, "'", "''") & "'"
        If RST.State = 1 Then RST.Close()
        RST.Open(sql, CNN, 3, 1)

        Return RST.Fields("aupa_ParaValue").Value
    End Function
    ''' <summary>
    ''' Fills column 3 of GridZB rows 1–4. A YQXRate of "5" shows as "0.5%", and AssurePrice 50 with
    ''' ZRXRate 3 gives 50 × 10000 × 3 / 100 / 10 = 1500.
    ''' </summary>
    Public Sub xmxx()
        With FrmMAIN.GridZB

            .Cell(1, 3).Text = Getxmxx("LimitPriceUpper")
            .Cell(2, 3).Text = Getxmxx("AQSCRate") & "%"
            .Cell(3, 3).Text = Getxmxx("YQXRate") / 10 & "%"
            .Cell(4, 3).Text = Getxmxx("AssurePrice") * 10000 * Getxmxx("ZRXRate") / 100 / 10

        End With
    End Sub
    Public Function Getzbbzsm() As String
        '获取招标说明
        On Error Resume Next
        Dim sql As String
        sql = "select * from td_Project "
        If RST.State = 1 Then RST.Close()
        RST.Open(sql, CNN, 3, 1)
        ' The box is cleared first so that, if the read fails under Resume Next, it stays empty
        ' rather than keeping text from an earlier file.
        FrmMAIN.RichTextBoxPrintCtrl1.Text = ""
        FrmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value.ToString
    End Function
End Class
