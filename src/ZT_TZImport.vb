' Imports a tender file into the open pricing project by working on a copy at ZT_TempPath, reading
' its tables one after another into the form grids, and deleting the copy at the end. Button_Click
' sets the order. ImportTenderFile must pass first, then ImportManageNode tags root row 1 of
' FXMQD.GridM. The budget, measures, other-item and other-specialty importers then append rows in
' that order, and ImportBasicList merges materials into FCLK.GRID1. Most lookups share the
' recordset RST, which each user closes before reopening; the row importers open their own
' recordsets. The mysuccess field collects missing-node failures, so the final lock-and-close
' steps run only when all checked management nodes were found.
Imports ADODB
Public Class ZT_TZImport
    ''' <summary>
    ''' Set True at the start of each import and cleared by any missing management node. Only this
    ''' flag, not the importers' return values, decides whether the import is reported as a success.
    ''' </summary>
    Private mysuccess As Boolean
    Public Sub Button_Click()
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""

        ' A blank path stops here, before anything is copied or connected, so this exit needs no
        ' cleanup.
        If Trim(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        Dim aGuid, rGuid As String
        ' The text box holds the source file path. The import uses a copy at ZT_TempPath, which is
        ' deleted on both the failure exit and the normal end.
        rGuid = Tenderfrm.TextBox1.Text
        mysuccess = True
        initPath()

        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10

        FileCopy(rGuid, ZT_TempPath)
        connectdatebase()

        '保存数据
        YNCX = False
        ' These three flags keep this import state while rows are loaded. Both later exits restore
        ' them to YNCX True, cxjsing False and YNsrdeh True.
        cxjsing = True
        YNsrdeh = False
        Tenderfrm.Label2.Text = "正在导入项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 20
        ' ImportTenderFile can return False with RST still open, so the failure branch closes RST
        ' before closing the connection and deleting the temporary copy.
        If Not ImportTenderFile() Then
            YNCX = True
            cxjsing = False
            YNsrdeh = True
            If RST.State = 1 Then RST.Close()
            Closeconnectdatebase()
            My.Computer.FileSystem.DeleteFile(ZT_TempPath)
            Exit Sub
        End If
        FXMQD.GridM.AutoRedraw = False
        ' Row 0 is the header and row 1 is the root that ImportManageNode tags. Every importer
        ' below appends after it, so the grid order follows the call order here.
        FXMQD.GridM.Rows = 2
        ImportManageNode()

        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."
        ' Spec types 1, 2 and 11 are imported in this fixed order. A missing type shows a message
        ' and clears mysuccess, but the remaining steps still run.
        aGuid = GetGuidByAtype(1)
        If aGuid <> "" Then
            ImportBudgetNode(aGuid, 1)
        Else
            MsgBox("建设工程管理节点不存在！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 30

        aGuid = GetGuidByAtype(2)
        If aGuid <> "" Then
            ImportBudgetNode(aGuid, 2)
        Else
            MsgBox("机电设备及安装工程管理节点不存在！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 40

        aGuid = GetGuidByAtype(11)
        If aGuid <> "" Then
            ImportBudgetNode(aGuid, 11)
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

        Tenderfrm.Label2.Text = "正在导入招标指定分析费用项表..."
        ' Its False result for a missing table is not checked here, so it never affects mysuccess.
        ImportOtherCost()

        Tenderfrm.Label2.Text = "正在导入其他专业表..."
        ImportOtherSpec()

        Tenderfrm.Label2.Text = "正在导入招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 70
        ImportBasicList()
        Call xmxx()
        Call Getzbbzsm()
        Tenderfrm.ProgressBar1.Value = 80
        ' XMQDJLS runs once with the import flags still set and again after they are restored;
        ' Jllevel follows the second run.
        XMQDJLS()
        YNCX = True
        cxjsing = False
        YNsrdeh = True
        XMQDJLS()   '计算树结构
        Jllevel()  ''计算级别
        Tenderfrm.ProgressBar1.Value = 90
        FXMQD.GridM.AutoRedraw = True
        FXMQD.GridM.Refresh()

        freshAmount()
        Tenderfrm.ProgressBar1.Value = 100
        ' On failure the grid keeps the rows already appended, nothing is locked, and the form
        ' stays open.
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

        ' Reached on both outcomes, so the connection is closed and the temporary copy removed
        ' whether or not the import succeeded.
        Closeconnectdatebase()
        My.Computer.FileSystem.DeleteFile(ZT_TempPath)
    End Sub

    ''' <summary>
    ''' Tags the root row 1 with the first type-1 management node. This always returns True; a
    ''' missing node shows a message and clears mysuccess.
    ''' </summary>
    Function ImportManageNode() As Boolean

        Dim ssql As String
        ssql = "select * from td_ManageNode  where mano_Type=1"
        If RST.State = 1 Then RST.Close()
        ' A static cursor is used so that RecordCount is valid; only the first matching row is
        ' read.
        RST.Open(ssql, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        With FXMQD.GridM

            If RST.RecordCount > 0 Then
                .Cell(1, 1).Tag = RST.Fields("mano_ManageNodeID").Value.ToString
                .Cell(1, 20).Tag = 1
                .Cell(1, 22).Tag = 1
            Else
                MsgBox("招标文件管理节点不正确！（缺少专业节点）")
                mysuccess = False
            End If
        End With
        RST.Close()
        Return True
    End Function

    ''' <summary>
    ''' Validates the tender file and copies project data into FrmMAIN.Grid8. It returns False with
    ''' a message when td_Project or td_VerInfo has no rows, or when the area ID differs from
    ''' ZT_AreaID. On those False returns RST is left open for the caller to close.
    ''' </summary>
    Function ImportTenderFile() As Boolean
        Dim ssql As String
        Dim iRow As Integer
        ssql = "select * from TenderFile  "
        If RST.State = 1 Then RST.Close()
        RST.Open(ssql, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then

            ' FileVersion is optional: with no TenderFile row, ZT_ZBVersion keeps whatever value
            ' it already had.
            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString

        End If
        RST.Close()
        ssql = "select * from td_Project"
        If RST.State = 1 Then RST.Close()
        RST.Open(ssql, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString
            ' GetPRowbyCode gives -1 when the parameter row is absent, and that value is then
            ' skipped. The project name is locked, but the contract code stays editable.
            iRow = GetPRowbyCode("GCMC")
            If iRow > -1 Then
                FrmMAIN.Grid8.Cell(iRow, 2).Text = RST.Fields("proj_Name").Value.ToString
                FrmMAIN.Grid8.Cell(iRow, 2).Locked = True

            End If
            iRow = GetPRowbyCode("HTBH")
            If iRow > -1 Then
                FrmMAIN.Grid8.Cell(iRow, 2).Text = RST.Fields("proj_Code").Value.ToString

            End If


            FrmMAIN.Grid8.Refresh()
        Else
            MsgBox("招标文件项目信息不存在！")
            Return False
        End If


        ssql = "select * from td_VerInfo"
        If RST.State = 1 Then RST.Close()
        RST.Open(ssql, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            ' Both sides are trimmed, so only padding differences are tolerated; only the first
            ' td_VerInfo row is compared.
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
    ''' Returns the ID of the first management node of the given spec type, or an empty string when
    ''' none exists. RST is left open, and its next user closes it first.
    ''' </summary>
    Function GetGuidByAtype(ByVal ASpecType As Integer) As String
        Dim ssql As String
        ssql = "select * from td_ManageNode  where mano_SpecType= " & ASpecType
        If RST.State = 1 Then RST.Close()
        RST.Open(ssql, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            GetGuidByAtype = RST.Fields("mano_ManageNodeID").Value.ToString

        Else
            GetGuidByAtype = ""
        End If


    End Function
    ''' <summary>
    ''' Appends two blank rows whose level Tag in column 5 is one deeper than ALevel; for example,
    ''' ALevel 2 gives level 3 on both rows.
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
    ''' Appends the budget nodes of one management node to GridM in index-code order. It uses its
    ''' own default-cursor recordset, so it loops on EOF rather than RecordCount, and it always
    ''' returns True.
    ''' </summary>
    Function ImportBudgetNode(ByVal AGuid As String, ByRef AType As Integer) As Boolean
        Dim aIdxLen As Integer
        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        Dim ssql As String
        ssql = "select * from td_BudgetNode  where buno_ManageNodeID='" & Replace(AGuid, "'", "''") & "' order by buno_IdxCode asc"
        If rs.State = 1 Then rs.Close()
        rs.Open(ssql, CNN)
        Do While Not rs.EOF

            With FXMQD.GridM
                ' Each three characters of index code is one tree level, plus one. For example,
                ' "001" gives 3/3+1 = 2 and "001002" gives 6/3+1 = 3.
                aIdxLen = Int(rs.Fields("buno_IdxCode").Value.ToString.Length / 3) + 1
                ' After AddItem, .Rows - 1 is the new row, and column 2's Tag later takes .Rows,
                ' which is its index plus one. For example, a 2-row grid grows to 3 and the new
                ' row 2 gets 3.
                .AddItem("", True)
                ' The "001" and "002" rows take the management node ID rather than their own.
                ' "001" carries the AType passed in, "002" is fixed to 6, and every other row
                ' keeps its budget node ID.
                If rs.Fields("buno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = rs.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = AType
                ElseIf rs.Fields("buno_IdxCode").Value.ToString = "002" Then
                    .Cell(.Rows - 1, 1).Tag = rs.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = 6
                Else
                    .Cell(.Rows - 1, 1).Tag = rs.Fields("buno_BudgetNodeID").Value.ToString
                End If


                '标段ID
                .Cell(.Rows - 1, 2).Tag = .Rows
                '清单等级
                .Cell(.Rows - 1, 5).Tag = aIdxLen
                '级别
                .Cell(.Rows - 1, 10).Tag = "True"
                '类型	表示新的节点（清单明细、分部分项、措施、其它项）
                .Cell(.Rows - 1, 20).Tag = 1
                '树结构标记
                .Cell(.Rows - 1, 22).Tag = 1

                '序号
                .Cell(.Rows - 1, 3).Text = rs.Fields("buno_Idx").Value.ToString
                '编码
                .Cell(.Rows - 1, 5).Text = rs.Fields("buno_Code").Value.ToString
                '名称
                .Cell(.Rows - 1, 6).Text = rs.Fields("buno_Name").Value.ToString
                '工作标识
                .Cell(.Rows - 1, 7).Text = rs.Fields("buno_JobIdentity").Value.ToString
                '单位
                .Cell(.Rows - 1, 10).Text = rs.Fields("buno_Unit").Value.ToString
                '工作内容
                .Cell(.Rows - 1, 19).Text = rs.Fields("buno_JobContent").Value.ToString
                '工程量
                If rs.Fields("buno_Type").Value.ToString = "2" Then
                    ' Quantity is filled only for buno_Type "2". A null amount leaves the cell
                    ' blank; otherwise Val then CStr rewrite it as a plain number.
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(rs.Fields("buno_Amount").Value), "", CStr(Val(rs.Fields("buno_Amount").Value)))
                End If
                '暂列标记
                If rs.Fields("buno_BudgetType").Value.ToString = "1" Then
                    ' Budget type "1" marks a provisional-price item. Its bid price and equipment
                    ' price go to columns 15 and 16 only when non-null and non-zero.
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    '基价
                    If IsDBNull(rs.Fields("buno_BidPriceHyder").Value) Then
                    ElseIf Val(rs.Fields("buno_BidPriceHyder").Value) <> 0 Then
                        .Cell(.Rows - 1, 15).Text = rs.Fields("buno_BidPriceHyder").Value.ToString
                    End If
                    '设备基价
                    If IsDBNull(rs.Fields("buno_EquPriceHyder").Value) Then
                    ElseIf Val(rs.Fields("buno_EquPriceHyder").Value) <> 0 Then
                        .Cell(.Rows - 1, 16).Text = rs.Fields("buno_EquPriceHyder").Value.ToString
                    End If

                End If
                '备注
                .Cell(.Rows - 1, 20).Text = rs.Fields("buno_Memo").Value.ToString
                ' Columns 5, 10 and 20 above keep level, the "True" flag and the type marker in
                ' Tag, but code, unit and memo in Text. Column 48 takes only text.
                .Cell(.Rows - 1, 48).Text = rs.Fields("buno_PonitBill").Value.ToString

            End With

            rs.MoveNext()
        Loop
        rs.Close()

        Return True
    End Function
    ''' <summary>
    ''' Appends every measures node in index-code order with the same +1 level rule and tag layout
    ''' as ImportBudgetNode. The "001" root gets a newly generated upper-case GUID and the string
    ''' "4" in column 21. It always returns True.
    ''' </summary>
    Function ImportMeasuresNode() As Boolean

        Dim aIdxLen As Integer
        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        Dim ssql As String
        ssql = "select * from td_MeasuresNode   order by meno_IdxCode asc"
        If rs.State = 1 Then rs.Close()
        rs.Open(ssql, CNN)
        Do While Not rs.EOF

            With FXMQD.GridM
                aIdxLen = Int(rs.Fields("meno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                If rs.Fields("meno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = Guid.NewGuid().ToString().ToUpper()
                    .Cell(.Rows - 1, 21).Tag = "4"
                Else
                    .Cell(.Rows - 1, 1).Tag = rs.Fields("meno_MeasuresNodeID").Value.ToString
                End If

                '标段ID
                .Cell(.Rows - 1, 2).Tag = .Rows
                '清单等级
                .Cell(.Rows - 1, 5).Tag = aIdxLen
                '级别
                .Cell(.Rows - 1, 10).Tag = "True"
                '基价
                If Val(rs.Fields("meno_BidPriceHyder").Value.ToString) <> 0 Then
                    ' Column 17's Tag packs the limits as "upper,lower"; for example, 500 and 300
                    ' give "500,300". A zero upper value is not written, and a zero lower value
                    ' still appends the comma. A null counts as zero because its text is empty.
                    .Cell(.Rows - 1, 17).Tag = rs.Fields("meno_BidPriceHyder").Value.ToString
                End If
                '下限值
                If Val(rs.Fields("meno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & rs.Fields("meno_BidPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If

                '类型
                .Cell(.Rows - 1, 20).Tag = 1
                '树结构标记
                .Cell(.Rows - 1, 22).Tag = 1

                '序号
                .Cell(.Rows - 1, 3).Text = rs.Fields("meno_Idx").Value.ToString
                '编码
                .Cell(.Rows - 1, 5).Text = rs.Fields("meno_Code").Value.ToString
                '名称
                .Cell(.Rows - 1, 6).Text = rs.Fields("meno_Name").Value.ToString
                '工作标识
                .Cell(.Rows - 1, 7).Text = rs.Fields("meno_JobIdentity").Value.ToString
                '单位
                .Cell(.Rows - 1, 10).Text = rs.Fields("meno_Unit").Value.ToString
                '工作内容
                .Cell(.Rows - 1, 19).Text = rs.Fields("meno_JobContent").Value.ToString
                '工程量
                If rs.Fields("meno_Type").Value.ToString = "2" Then
                    ' Quantity is filled only for meno_Type "2". Unlike budget nodes, measures
                    ' rows get no provisional-price marking.
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(rs.Fields("meno_Amount").Value), "", CStr(Val(rs.Fields("meno_Amount").Value)))
                End If

                '备注
                .Cell(.Rows - 1, 20).Text = rs.Fields("meno_Memo").Value.ToString
            End With
            rs.MoveNext()
        Loop

        rs.Close()

        Return True
    End Function

    ''' <summary>
    ''' Appends other-item nodes in index-code order but never adds the "001" root row. Level here
    ''' is Int(len/3) with no +1, so a child "001001" gets level 2, the same level the "001" roots
    ''' get in the other tables. It always returns True.
    ''' </summary>
    Function ImportOtherNode() As Boolean

        Dim aIdxLen As Integer
        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        Dim ssql As String
        ssql = "select * from td_OtherNode   order by otno_IdxCode asc"
        If rs.State = 1 Then rs.Close()
        rs.Open(ssql, CNN)

        Do While Not rs.EOF

            ' Skipping the root advances the recordset here and jumps to label 101 just before
            ' Loop, so the bottom MoveNext does not run a second time for that row.
            If rs.Fields("otno_IdxCode").Value.ToString = "001" Then
                rs.MoveNext()
                GoTo 101
            End If
            With FXMQD.GridM
                aIdxLen = Int(rs.Fields("otno_IdxCode").Value.ToString.Length / 3)
                .AddItem("", True)

                .Cell(.Rows - 1, 1).Tag = rs.Fields("otno_OtherNodeID").Value.ToString

                ' Column 21's Tag takes the numeric value of otno_Type; text that does not start
                ' with a number becomes 0.
                .Cell(.Rows - 1, 21).Tag = Val(rs.Fields("otno_Type").Value)
                '标段ID
                .Cell(.Rows - 1, 2).Tag = .Rows
                '清单等级
                .Cell(.Rows - 1, 5).Tag = aIdxLen
                '级别
                .Cell(.Rows - 1, 10).Tag = "True"
                '类型
                .Cell(.Rows - 1, 20).Tag = 1
                '树结构标记
                .Cell(.Rows - 1, 22).Tag = 1

                '序号
                .Cell(.Rows - 1, 3).Text = rs.Fields("otno_Idx").Value.ToString
                '编码
                .Cell(.Rows - 1, 5).Text = rs.Fields("otno_Code").Value.ToString
                '名称
                .Cell(.Rows - 1, 6).Text = rs.Fields("otno_Name").Value.ToString


                '单位
                .Cell(.Rows - 1, 10).Text = rs.Fields("otno_Unit").Value.ToString

                '工程量
                .Cell(.Rows - 1, 12).Text = If(IsDBNull(rs.Fields("otno_Amount").Value), "", CStr(Val(rs.Fields("otno_Amount").Value)))
                '综合单价
                .Cell(.Rows - 1, 15).Text = rs.Fields("otno_Price").Value.ToString
                '合价
                .Cell(.Rows - 1, 17).Text = rs.Fields("otno_Total").Value.ToString
                '备注
                .Cell(.Rows - 1, 20).Text = rs.Fields("otno_Memo").Value.ToString
            End With
            rs.MoveNext()
101:
        Loop


        rs.Close()

        Return True
    End Function
    ''' <summary>
    ''' Appends the other-specialty nodes in index-code order with the +1 level rule. The "001" root
    ''' takes its management node ID and 6 in column 21, and every other row takes its own node ID.
    ''' It always returns True.
    ''' </summary>
    Function ImportOtherSpec() As Boolean

        Dim aIdxLen As Integer
        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        Dim ssql As String
        ssql = "select * from td_AWHLNode  order by ahno_IdxCode asc"
        If rs.State = 1 Then rs.Close()
        rs.Open(ssql, CNN)
        Do While Not rs.EOF

            With FXMQD.GridM
                aIdxLen = Int(rs.Fields("ahno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                If rs.Fields("ahno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = rs.Fields("ahno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = 6
                    '序号
                    .Cell(.Rows - 1, 3).Text = rs.Fields("ahno_Idx").Value.ToString
                Else
                    .Cell(.Rows - 1, 1).Tag = rs.Fields("ahno_AWHLNodeID").Value.ToString
                End If

                '标段ID
                .Cell(.Rows - 1, 2).Tag = .Rows
                '清单等级
                .Cell(.Rows - 1, 5).Tag = aIdxLen
                '级别
                .Cell(.Rows - 1, 10).Tag = "True"
                '类型
                .Cell(.Rows - 1, 20).Tag = 1
                '树结构标记
                .Cell(.Rows - 1, 22).Tag = 1

                '序号
                .Cell(.Rows - 1, 3).Text = rs.Fields("ahno_Idx").Value.ToString
                '编码
                .Cell(.Rows - 1, 5).Text = rs.Fields("ahno_Code").Value.ToString
                '名称
                .Cell(.Rows - 1, 6).Text = rs.Fields("ahno_Name").Value.ToString



                '单位
                .Cell(.Rows - 1, 10).Text = rs.Fields("ahno_Unit").Value.ToString

                '工程量
                .Cell(.Rows - 1, 12).Text = If(IsDBNull(rs.Fields("ahno_Amount").Value), "", CStr(Val(rs.Fields("ahno_Amount").Value)))
                '单价
                If Not IsDBNull(rs.Fields("ahno_BidPriceHyder").Value) Then
                    ' Any non-null bid price marks the row provisional and copies the price and
                    ' stored total, even when the price is zero; the budget import skips zero
                    ' prices.
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    '基价

                    .Cell(.Rows - 1, 15).Text = rs.Fields("ahno_BidPriceHyder").Value.ToString
                    '合价
                    .Cell(.Rows - 1, 17).Text = rs.Fields("ahno_Total").Value.ToString
                End If

                '备注
                .Cell(.Rows - 1, 20).Text = rs.Fields("ahno_Memo").Value.ToString
            End With
            rs.MoveNext()

        Loop


        rs.Close()

        Return True
    End Function

    ''' <summary>
    ''' Copies the first row's formula into the GCSJ parameter row and locks it. It returns False
    ''' with a message when the table has no rows.
    ''' </summary>
    Function ImportOtherCost() As Boolean

        Dim iRow As Integer
        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        Dim ssql As String
        ssql = "select * from td_OtherCost "
        If rs.State = 1 Then rs.Close()
        rs.Open(ssql, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If rs.RecordCount > 0 Then
            iRow = GetPRowbyCode("GCSJ")
            If iRow > -1 Then
                FrmMAIN.Grid8.Cell(iRow, 2).Text = rs.Fields("otco_Formula").Value.ToString
                FrmMAIN.Grid8.Cell(iRow, 2).Locked = True
            End If

            FrmMAIN.Grid8.Refresh()
            rs.Close()
            Return True
        Else
            MsgBox("招标指定分析费用项表不存在！")
            rs.Close()
            Return False
        End If

    End Function
    ''' <summary>
    ''' Merges tender materials into FCLK.GRID1 by the code in column 1. Every existing row with a
    ''' matching code is overwritten and locked, and a code with no match is appended as a new row.
    ''' State "2" marks a provisional material, stores its list ID and sets the main-material column
    ''' to 1.
    ''' </summary>
    Function ImportBasicList() As Boolean
        Dim aIdxLen As Integer
        Dim rs As ADODB.Recordset
        Dim FJCBasic As Boolean
        rs = New ADODB.Recordset
        Dim ssql As String
        ssql = "select * from td_BasicList   "
        If rs.State = 1 Then rs.Close()
        rs.Open(ssql, CNN)

        With FCLK.GRID1
            Do While Not rs.EOF
                FJCBasic = False
                ' The bound is read each time this loop starts, so rows appended for earlier
                ' records are searched for later ones too, and every duplicate code in the grid is
                ' updated.
                For aIdxLen = 1 To .Rows - 1
                    If .Cell(aIdxLen, 1).Text = rs.Fields("bali_Code").Value.ToString Then
                        .Cell(aIdxLen, 2).Text = rs.Fields("bali_Name").Value.ToString
                        .Cell(aIdxLen, 3).Text = rs.Fields("bali_Spec").Value.ToString
                        .Cell(aIdxLen, 4).Text = rs.Fields("bali_Unit").Value.ToString
                        .Cell(aIdxLen, 8).Text = rs.Fields("bali_Price").Value.ToString
                        If Val(rs.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                            .Cell(aIdxLen, 7).Text = rs.Fields("bali_PriceHyder").Value.ToString
                        End If
                        .Cell(aIdxLen, GRID_COL("备注")).Text = rs.Fields("bali_Memo").Value.ToString
                        If rs.Fields("bali_State").Value.ToString = "2" Then
                            .Cell(aIdxLen, GRID_COL("暂定材料")).Text = "暂定价材料"

                            .Cell(aIdxLen, GRID_COL("招标材料GUID")).Text = rs.Fields("bali_BasicListID").Value.ToString
                            .Cell(aIdxLen, GRID_COL("主材")).Text = 1
                        End If
                        .Row(aIdxLen).Locked = True
                        FJCBasic = True
                    End If
                Next
                If Not FJCBasic Then
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Text = rs.Fields("bali_Code").Value.ToString
                    .Cell(.Rows - 1, 2).Text = rs.Fields("bali_Name").Value.ToString
                    .Cell(.Rows - 1, 3).Text = rs.Fields("bali_Spec").Value.ToString
                    .Cell(.Rows - 1, 4).Text = rs.Fields("bali_Unit").Value.ToString
                    .Cell(.Rows - 1, 8).Text = rs.Fields("bali_Price").Value.ToString
                    If Val(rs.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                        ' Here aIdxLen is the row just added, because the For loop left it one
                        ' past its bound. For example, a 5-row grid scans rows 1 to 4 and leaves
                        ' 5, and AddItem then creates row 5.
                        .Cell(aIdxLen, 7).Text = rs.Fields("bali_PriceHyder").Value.ToString
                    End If
                    .Cell(.Rows - 1, GRID_COL("备注")).Text = rs.Fields("bali_Memo").Value.ToString
                    If rs.Fields("bali_State").Value.ToString = "2" Then
                        .Cell(.Rows - 1, GRID_COL("暂定材料")).Text = "暂定价材料"

                        .Cell(.Rows - 1, GRID_COL("招标材料GUID")).Text = rs.Fields("bali_BasicListID").Value.ToString
                        .Cell(.Rows - 1, GRID_COL("主材")).Text = 1

                    End If
                    .Row(aIdxLen).Locked = True
                End If

                rs.MoveNext()
            Loop
            .AutoRedraw = True
            .Refresh()
            rs.Close()


        End With
        Return True
    End Function
    ''' <summary>
    ''' Returns the value of the named audit parameter from the first matching row. With On Error
    ''' Resume Next, a missing row or a failed conversion leaves the result Nothing instead of
    ''' raising an error.
    ''' </summary>
    Function Getxmxx(ByVal ASpecType As String) As String
        On Error Resume Next
        Dim ssql As String
        ssql = "select * from td_AuditPara  where aupa_ParaName= '" & Replace(ASpecType, "'", "''") & "'"
        If RST.State = 1 Then RST.Close()
        RST.Open(ssql, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)


        Getxmxx = RST.Fields("aupa_ParaValue").Value
        Exit Function
    End Function

    ''' <summary>
    ''' Fills column 3 of GridZB rows 1 to 4 from audit parameters; the arithmetic relies on
    ''' implicit string-to-number conversion. Each call reopens RST.
    ''' </summary>
    Sub xmxx()
        With FrmMAIN.GridZB

            .Cell(1, 3).Text = Getxmxx("BlockUpperLimit")
            .Cell(2, 3).Text = Getxmxx("AQSCRate") & "%"
            ' The stored rate is divided by 10 before display, so 50 shows as 5%.
            .Cell(3, 3).Text = Getxmxx("YQXRate") / 10 & "%"
            ' AssurePrice is scaled by 10000, taken at ZRXRate percent, then divided by 10. For
            ' example, AssurePrice 2 and ZRXRate 5 give 2 × 10000 × 5 / 100 / 10 = 100.
            .Cell(4, 3).Text = Getxmxx("AssurePrice") * 10000 * Getxmxx("ZRXRate") / 100 / 10
        End With
    End Sub
    ''' <summary>
    ''' Copies the first project's memo into the rich text box. Errors are ignored, so a missing
    ''' project row leaves the box unchanged.
    ''' </summary>
    Function Getzbbzsm() As String

        On Error Resume Next
        Dim ssql As String
        ssql = "select * from td_Project "
        If RST.State = 1 Then RST.Close()
        RST.Open(ssql, CNN, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        ' Only the first project row is read. No return value is ever assigned, so the result is
        ' always Nothing.
        FrmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value.ToString
        Exit Function


    End Function

End Class
