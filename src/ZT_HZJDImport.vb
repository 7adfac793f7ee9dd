' Loads a tender file into the application's bill grid (FXMQD.GridM), material grid (FCLK.GRID1)
' and project parameter grids (FrmMAIN.Grid8, FrmMAIN.GridZB). Button_Click copies the chosen file
' to ZT_TempPath and connects to it. ImportTenderFile then checks the project row and region; only
' after that do the section importers run, each appending rows in the order they are called, so
' the call order fixes the row order in the grid. Most methods share the connection CNN and the
' recordset RST and close RST first if it is still open. mysuccess records whether the run may
' lock the result and close the form.
Imports ADODB
Imports FlexCell
Public Class ZT_HZJDImport
    ''' <summary>
    ''' Reset to True on every click; only a missing management node for spec type 1, 2 or 11 sets
    ''' it to False.
    ''' </summary>
    Dim mysuccess As Boolean
    Public Sub Button_Click()
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        ' A blank or whitespace-only path just puts focus back in the box; nothing is copied or
        ' reset beyond the progress bar and label.
        If Trim(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        Dim mybuild As String
        mybuild = Tenderfrm.TextBox1.Text
        mysuccess = True

        initPath() '初始化路径
        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' The import reads this copy; both exit paths below close the connection and then delete
        ' it.
        FileCopy(mybuild, ZT_TempPath)
        connectdatebase()
        ' YNCX, cxjsing and YNsrdeh keep these values for the length of the import and are set
        ' back to True, False and True on early exit and before the second XMQDJLS call.
        Module2FHCX.YNCX = False
        cxjsing = True
        YNsrdeh = False
        Tenderfrm.Label2.Text = "正在导入项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 20

        ' Missing project info or a region mismatch stops the import before the bill is cut.
        If ImportTenderFile() = False Then
            ' Puts the three flags back, closes the connection and removes the temp copy, so a
            ' rejected file leaves none of the import state behind.
            Module2FHCX.YNCX = True
            cxjsing = False
            YNsrdeh = True
            Closeconnectdatebase()
            My.Computer.FileSystem.DeleteFile(ZT_TempPath)
            Exit Sub
        End If
        ' Redraw stays off while hundreds of rows may be appended. Rows = 2 cuts the grid back to
        ' row 0 plus row 1, which ImportManageNode tags as the unit root.
        FXMQD.GridM.AutoRedraw = False
        FXMQD.GridM.Rows = 2

        Dim mynodeguid As String

        ' The return value is ignored; with no unit chosen, row 1 simply stays untagged.
        ImportManageNode() '导入当前单位
        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."
        ' Spec types 1, 2 and 11 are imported in that order. A missing node shows a message and
        ' marks failure, but the later sections still load so the user sees everything that did
        ' import.
        mynodeguid = GetGuidByAtype(1)
        If mynodeguid <> "" Then
            ImportBudgetNode(mynodeguid, 1)
        Else
            MsgBox("建设工程管理节点不存在！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 30
        mynodeguid = GetGuidByAtype(2)
        If mynodeguid <> "" Then
            ImportBudgetNode(mynodeguid, 2)
        Else
            MsgBox("机电设备及安装工程管理节点不存在！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 40
        mynodeguid = GetGuidByAtype(11)
        If mynodeguid <> "" Then
            ImportBudgetNode(mynodeguid, 11)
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
        ImportOtherCost()
        Tenderfrm.Label2.Text = "正在导入招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 70
        ImportBasicList()
        xmxx()
        Call Getzbbzsm()
        Tenderfrm.ProgressBar1.Value = 80
        ' XMQDJLS runs once with the import flags still set and again after they are restored,
        ' followed by Jllevel.
        XMQDJLS()
        Module2FHCX.YNCX = True
        cxjsing = False
        YNsrdeh = True
        XMQDJLS()
        Jllevel()
        Tenderfrm.ProgressBar1.Value = 90
        FXMQD.GridM.AutoRedraw = True
        FXMQD.GridM.Refresh()
        freshAmount()
        Tenderfrm.ProgressBar1.Value = 100

        ' On success, the bill and project info are locked, myAL and myhf are cleared and the form
        ' is closed and disposed. On failure the form stays open, and the connection and temp file
        ' are released either way.
        If mysuccess Then
            LockFXMQD_GridM()
            LockProjectInfo()
            myAL.Clear()
            myhf.Clear()
            UpdateZTMenuItem()
            CLCXJS.Jsdjhejzj() '不用加载项目信息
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
        Closeconnectdatebase()
        My.Computer.FileSystem.DeleteFile(ZT_TempPath)
    End Sub

    '导入当前单位
    Public Function ImportManageNode() As Boolean
        ' Lists the mano_Type = 1 rows in a DWGCXZ dialog. Afterwards, DWGCGUID decides the
        ' result: when it is empty the function falls through and returns the default False.
        Dim SQL As String

        SQL = "select * from td_ManageNode  where mano_Type=1"
        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            Dim mydwgc As New DWGCXZ
            While Not RST.EOF
                ' The tab character splits name and ID into adjacent cells of the dialog row.
                mydwgc.Grid1.AddItem(RST.Fields("mano_Name").Value.ToString & Chr(9) & RST.Fields("mano_ManageNodeID").Value.ToString, True)
                RST.MoveNext()
            End While
            mydwgc.ShowDialog()
        End If
        RST.Close()

        If DWGCGUID = "" Then

        Else
            With FXMQD.GridM
                ' Row 1 gets the unit GUID plus the same column 20 and 22 tags that every imported
                ' row carries.
                .Cell(1, 1).Tag = DWGCGUID
                .Cell(1, 20).Tag = 1 '明细行标记
                .Cell(1, 22).Tag = 1 '操作变量
            End With
            Return True
        End If
    End Function
    '导入招标文件版本信息
    Public Function ImportTenderFile() As Boolean
        ' Reads the version, then the project, then the region. The first missing project or
        ' version row, or a region mismatch, returns False, and Button_Click then aborts.
        Dim SQL As String
        Dim RowIndex As Integer
        SQL = "select * from TenderFile  "
        If RST.State = 1 Then RST.Close()
        ' Cursor type 3 (static) and lock type 1 (read-only) give a real RecordCount; a default
        ' forward-only cursor would report -1.
        RST.Open(SQL, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ' Only the first row is read; an empty TenderFile table leaves ZT_ZBVersion unchanged
            ' without failing.
            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString '获取招标文件版本
        End If
        RST.Close()

        '导入项目名称、编号
        SQL = "select * from td_Project"
        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString
            ' GetPRowbyCode returns -1 when the code row is absent, and that field is then
            ' skipped. The project name is locked, but the contract code stays editable.
            RowIndex = GetPRowbyCode("GCMC")
            If RowIndex > -1 Then
                With FrmMAIN.Grid8
                    .Cell(RowIndex, 2).Text = RST.Fields("proj_Name").Value.ToString
                    .Cell(RowIndex, 2).Locked = True
                End With
            End If

            RowIndex = GetPRowbyCode("HTBH")
            If RowIndex > -1 Then
                With FrmMAIN.Grid8
                    .Cell(RowIndex, 2).Text = RST.Fields("proj_Code").Value.ToString
                End With
            End If
            FrmMAIN.Grid8.Refresh()
        Else

            MsgBox("招标文件项目信息不存在！")
            Return False
        End If
        SQL = "select * from td_VerInfo"
        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ' Both sides are trimmed, so "12 " and "12" match. On a mismatch both IDs are shown so
            ' the user can see which template to load.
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
    '根据费用类型获取GUID
    Public Function GetGuidByAtype(ByVal ASpecType As Integer) As String
        Dim SQL As String
        ' The integer is concatenated directly, so no quoting is needed. Only the first matching
        ' row is returned, and "" means no such node. RST is left open for its next user to close.
        SQL = "select * from td_ManageNode  where mano_SpecType= " & ASpecType
        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            Return RST.Fields("mano_ManageNodeID").Value.ToString
        Else
            Return ""
        End If
    End Function
    '添加空行，用于一级节点
    Public Sub AddNullRow(ByVal ALevel As Integer)
        ' Appends two blank rows one level below ALevel; for example, ALevel 1 tags both rows'
        ' column 5 with 2.
        With FXMQD.GridM
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
        End With
    End Sub
    '导入节点信息
    Public Function ImportBudgetNode(ByVal AGuid As String, ByRef AType As Integer) As Boolean
        Dim TRST As New Recordset
        Dim SQL As String
        Dim NewLevel As Integer

        ' Sorting by buno_IdxCode keeps each parent above its children, since every level appends
        ' three more characters to the code.
        SQL = "select * from td_BudgetNode  where buno_ManageNodeID='" & Replace(AGuid, "'", "''") & "' order by buno_IdxCode asc"
        If TRST.State = 1 Then TRST.Close()
        TRST.Open(SQL, CNN)

        While Not TRST.EOF

            With FXMQD.GridM
                ' Level = Int(length / 3) + 1: "001" gives 2, "001001" gives 3, and a
                ' five-character code such as "00101" gives Int(1.67) + 1 = 2.
                NewLevel = Int(TRST.Fields("buno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                ' Chapter rows "001" and "002" are tagged with the management node ID and a type
                ' in column 21 (AType, or 6). Every deeper row is tagged with its own budget node
                ' ID. AType is never changed here.
                If TRST.Fields("buno_IdxCode").Value.ToString = "001" Then '建设工程是第一章出Tag处理
                    .Cell(.Rows - 1, 1).Tag = TRST.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = AType 'cell21存的是类型 1-工程 11-金属 2-机电
                ElseIf TRST.Fields("buno_IdxCode").Value.ToString = "002" Then
                    .Cell(.Rows - 1, 1).Tag = TRST.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = 6
                Else '第一大节也是00101，不处理，直接用GUID
                    .Cell(.Rows - 1, 1).Tag = TRST.Fields("buno_BudgetNodeID").Value.ToString
                End If
                ' The tag is the row count after the add, so it is one more than the new row's
                ' index: row 5 is tagged 6.
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = NewLevel
                .Cell(.Rows - 1, 10).Tag = "True"
                ' Column 17's tag becomes four comma-separated parts: bid upper, bid lower,
                ' equipment upper, equipment lower. Zero or non-numeric parts are left empty, so
                ' 100, 0, 0, 50 becomes "100,,,50".
                If Val(TRST.Fields("buno_BidPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = TRST.Fields("buno_BidPriceHyder").Value.ToString
                End If
                If Val(TRST.Fields("buno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & TRST.Fields("buno_BidPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If
                If Val(TRST.Fields("buno_EquPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & TRST.Fields("buno_EquPriceHyder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If
                If Val(TRST.Fields("buno_EquPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & TRST.Fields("buno_EquPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If
                .Cell(.Rows - 1, 20).Tag = 1 '明细行标记
                .Cell(.Rows - 1, 22).Tag = 1 '操作变量
                .Cell(.Rows - 1, 3).Text = TRST.Fields("buno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = TRST.Fields("buno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = TRST.Fields("buno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = TRST.Fields("buno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = TRST.Fields("buno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = TRST.Fields("buno_JobContent").Value.ToString

                ' Only rows of type "2" get a quantity. A null amount shows blank, and anything
                ' else goes through Val, so "12.50" displays as 12.5.
                If TRST.Fields("buno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = IIf(IsDBNull(TRST.Fields("buno_Amount").Value), "", Val(TRST.Fields("buno_Amount").Value.ToString))
                End If
                ' Provisional-price items are labelled in column 23. Their bid and equipment upper
                ' prices are copied into columns 15 and 16 only when not null and not zero.
                If TRST.Fields("buno_BudgetType").Value.ToString = "1" Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    If IsDBNull(TRST.Fields("buno_BidPriceHyder").Value) Then

                    ElseIf Val(TRST.Fields("buno_BidPriceHyder").Value) <> 0 Then
                        .Cell(.Rows - 1, 15).Text = TRST.Fields("buno_BidPriceHyder").Value.ToString
                    End If
                    If IsDBNull(TRST.Fields("buno_EquPriceHyder").Value) Then

                    ElseIf Val(TRST.Fields("buno_EquPriceHyder").Value) <> 0 Then
                        .Cell(.Rows - 1, 16).Text = TRST.Fields("buno_EquPriceHyder").Value.ToString
                    End If
                End If

                .Cell(.Rows - 1, 20).Text = TRST.Fields("buno_Memo").Value.ToString
                ' The field name buno_PonitBill is spelled exactly as the table column.
                .Cell(.Rows - 1, 48).Text = TRST.Fields("buno_PonitBill").Value.ToString
            End With
            TRST.MoveNext()
        End While
        TRST.Close()
        Return True
    End Function

    '导入施工临时工程清单表
    Public Function ImportMeasuresNode() As Boolean

        ' Follows the same pattern as ImportBudgetNode for the temporary works table. The
        ' differences are that column 17 has only two parts (bid upper, bid lower), so upper 0 and
        ' lower 30 give ",30", and there is a percentage column.
        Dim TRST As New Recordset
        Dim SQL As String
        Dim NewLevel As Integer

        SQL = "select * from td_MeasuresNode order by meno_IdxCode asc"
        If TRST.State = 1 Then TRST.Close()
        TRST.Open(SQL, CNN)

        While Not TRST.EOF
            With FXMQD.GridM
                NewLevel = Int(TRST.Fields("meno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                ' Only the root row is tagged with the management node and type "4". Other rows
                ' get their own ID, and column 21 is set only when the budget type is "415".
                If TRST.Fields("meno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = TRST.Fields("meno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = "4"
                Else
                    .Cell(.Rows - 1, 1).Tag = TRST.Fields("meno_MeasuresNodeID").Value.ToString
                    If TRST.Fields("meno_BudgetType").Value.ToString = "415" Then
                        .Cell(.Rows - 1, 21).Tag = TRST.Fields("meno_BudgetType").Value.ToString
                    End If
                End If

                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = NewLevel
                .Cell(.Rows - 1, 10).Tag = "True"
                If Val(TRST.Fields("meno_BidPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = TRST.Fields("meno_BidPriceHyder").Value.ToString
                End If
                If Val(TRST.Fields("meno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & TRST.Fields("meno_BidPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If

                .Cell(.Rows - 1, 20).Tag = 1 '明细行标记
                .Cell(.Rows - 1, 22).Tag = 1 '操作变量
                .Cell(.Rows - 1, 3).Text = TRST.Fields("meno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = TRST.Fields("meno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = TRST.Fields("meno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = TRST.Fields("meno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = TRST.Fields("meno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = TRST.Fields("meno_JobContent").Value.ToString

                If TRST.Fields("meno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = IIf(IsDBNull(TRST.Fields("meno_Amount").Value), "", Val(TRST.Fields("meno_Amount").Value.ToString))

                    ' When a quantity expression exists, column 15 shows the budget rate as a
                    ' percentage: "0.05" × 100 gives "5%".
                    If Not IsNothing(TRST.Fields("meno_AmountExp")) Then
                        .Cell(.Rows - 1, 38).Text = TRST.Fields("meno_AmountExp").Value.ToString
                        If Len(TRST.Fields("meno_AmountExp").Value.ToString) > 0 Then
                            .Cell(.Rows - 1, 15).Text = TRST.Fields("meno_BidPriceBudg").Value.ToString * 100 & "%"
                        End If
                    End If

                End If

                .Cell(.Rows - 1, 20).Text = TRST.Fields("meno_Memo").Value.ToString

                ' This runs after the percentage above, so on a provisional item with a non-zero
                ' upper price, column 15 ends up holding that price instead of the percentage.
                If TRST.Fields("meno_BudgetType").Value.ToString = "1" Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    If IsDBNull(TRST.Fields("meno_BidPriceHyder").Value) Then

                    ElseIf Val(TRST.Fields("meno_BidPriceHyder").Value) <> 0 Then
                        .Cell(.Rows - 1, 15).Text = TRST.Fields("meno_BidPriceHyder").Value.ToString
                    End If

                End If

            End With


            TRST.MoveNext()
        End While
        TRST.Close()
        Return True
    End Function
    '导入其他项目清单表
    Public Function ImportOtherNode() As Boolean

        ' The root "001" row is skipped, so other items hang directly under the existing grid
        ' rows.
        Dim TRST As New Recordset
        Dim SQL As String
        Dim NewLevel As Integer

        SQL = "select * from td_OtherNode   order by otno_IdxCode asc"
        If TRST.State = 1 Then TRST.Close()
        TRST.Open(SQL, CNN)

        While Not TRST.EOF
            If TRST.Fields("otno_IdxCode").Value.ToString = "001" Then
                TRST.MoveNext()
                Continue While
            End If
            With FXMQD.GridM
                ' No + 1 here, unlike the other two importers: "001001" gives level 2 and
                ' "001001001" gives level 3.
                NewLevel = Int(TRST.Fields("otno_IdxCode").Value.ToString.Length / 3)
                .AddItem("", True)

                .Cell(.Rows - 1, 1).Tag = TRST.Fields("otno_OtherNodeID").Value.ToString
                ' The numeric otno_Type is stored in column 21 and also drives the calculation
                ' rows below.
                .Cell(.Rows - 1, 21).Tag = Val(TRST.Fields("otno_Type").Value)
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = NewLevel
                .Cell(.Rows - 1, 10).Tag = "True"
                .Cell(.Rows - 1, 20).Tag = 1 '明细行标记
                .Cell(.Rows - 1, 22).Tag = 1 '操作变量
                .Cell(.Rows - 1, 3).Text = TRST.Fields("otno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = TRST.Fields("otno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = TRST.Fields("otno_Name").Value.ToString
                .Cell(.Rows - 1, 10).Text = TRST.Fields("otno_Unit").Value.ToString
                ' Column 15 starts with the price but may be overwritten twice below: by the
                ' content percentage when an expression exists ("0.03" gives "3%"), and for type
                ' 522 by the computed amount.
                .Cell(.Rows - 1, 15).Text = TRST.Fields("otno_Price").Value.ToString
                .Cell(.Rows - 1, 12).Text = IIf(IsDBNull(TRST.Fields("otno_Amount").Value), "", Val(TRST.Fields("otno_Amount").Value.ToString))
                If Not IsNothing(TRST.Fields("otno_AmountExp")) Then
                    .Cell(.Rows - 1, 38).Text = TRST.Fields("otno_AmountExp").Value.ToString
                    If Len(TRST.Fields("otno_AmountExp").Value.ToString) > 0 Then
                        .Cell(.Rows - 1, 15).Text = TRST.Fields("otno_Content").Value.ToString * 100 & "%"
                    End If
                End If

                .Cell(.Rows - 1, 17).Text = TRST.Fields("otno_Total").Value.ToString
                .Cell(.Rows - 1, 20).Text = TRST.Fields("otno_Memo").Value.ToString
                If TRST.Fields("otno_PaySign").Value.ToString = "1" Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                End If
                '处理其他节点的计算式 
                Select Case Val(TRST.Fields("otno_Type").Value)
                    ' Types 51 and 521 get an extra child row holding a rate and an expression in
                    ' column 38. That row carries only a level tag and text, with none of the ID
                    ' or flag tags set above.
                    Case "51"
                        .AddItem("", True)
                        .Cell(.Rows - 1, 5).Tag = NewLevel + 1
                        .Cell(.Rows - 1, 6).Text = "计算式"
                        .Cell(.Rows - 1, 15).Text = Getxmxx("AQSCRate") & "%"
                        .Cell(.Rows - 1, 38).Text = "YZSFBHJ┆2┊┊"
                    Case "521"
                        .AddItem("", True)
                        .Cell(.Rows - 1, 5).Tag = NewLevel + 1
                        .Cell(.Rows - 1, 6).Text = "计算式"
                        ' The stored rate is divided by 10: YQXRate "5" shows as "0.5%".
                        .Cell(.Rows - 1, 15).Text = Getxmxx("YQXRate") / 10 & "%"
                        .Cell(.Rows - 1, 38).Text = "SBFHJ+YZSFBHJ┆2┊┊"
                    Case "522"
                        ' Example: AssurePrice 100 and ZRXRate 3 give 100 × 10000 × 3 / 1000 =
                        ' 3000. This is the same value xmxx writes to GridZB row 4.
                        .Cell(.Rows - 1, 15).Text = Getxmxx("AssurePrice") * 10000 * Getxmxx("ZRXRate") / 1000

                End Select


            End With


            TRST.MoveNext()
        End While
        TRST.Close()
        Return True


    End Function
    '导入招标指定分析费用项表
    Public Function ImportOtherCost() As Boolean
        Dim RowIndex As Integer
        Dim TRST As New Recordset
        Dim SQL As String
        SQL = "select * from td_OtherCost "
        If TRST.State = 1 Then TRST.Close()
        TRST.Open(SQL, CNN, 3, 1)
        ' The first row's formula goes into the locked GCSJ parameter row. An empty table shows a
        ' message and returns False, which Button_Click does not check, so the import carries on.
        If TRST.RecordCount > 0 Then
            RowIndex = GetPRowbyCode("GCSJ")
            If RowIndex > -1 Then
                With FrmMAIN.Grid8
                    .Cell(RowIndex, 2).Text = TRST.Fields("otco_Formula").Value.ToString
                    .Cell(RowIndex, 2).Locked = True
                End With
            End If
            FrmMAIN.Grid8.Refresh()
            TRST.Close()
            Return True
        Else
            MsgBox("招标指定分析费用项表不存在！")
            TRST.Close()
            Return False
        End If

    End Function
    '导入招标材料要求表
    Public Function ImportBasicList() As Boolean
        Dim i As Integer
        Dim ex As Boolean
        Dim TRST As New Recordset
        Dim SQL As String
        SQL = "select * from td_BasicList   "
        If TRST.State = 1 Then TRST.Close()
        TRST.Open(SQL, CNN)
        With FCLK.GRID1
            ' Each tender material is matched by code in column 1. Every matching row is updated,
            ' not just the first, and each is locked against editing.
            While Not TRST.EOF
                ex = False
                For i = 1 To .Rows - 1
                    If .Cell(i, 1).Text = TRST.Fields("bali_Code").Value.ToString Then '如果材料编码存在则单价另存一个变量
                        .Cell(i, 2).Text = TRST.Fields("bali_Name").Value.ToString
                        .Cell(i, 3).Text = TRST.Fields("bali_Spec").Value.ToString
                        .Cell(i, 4).Text = TRST.Fields("bali_Unit").Value.ToString
                        .Cell(i, 8).Text = TRST.Fields("bali_Price").Value.ToString '定额材料用8列
                        If Val(TRST.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                            .Cell(i, 7).Text = TRST.Fields("bali_PriceHyder").Value.ToString
                        End If
                        .Cell(i, GRID_COL("备注")).Text = TRST.Fields("bali_Memo").Value.ToString

                        ' State "2" marks a provisional-price material: it is labelled, linked to
                        ' its tender ID, and flagged as a main material.
                        If TRST.Fields("bali_State").Value.ToString = "2" Then
                            .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料"
                            .Cell(i, GRID_COL("招标材料GUID")).Text = TRST.Fields("bali_BasicListID").Value.ToString
                            .Cell(i, GRID_COL("主材")).Text = 1 '设置为主材
                        End If

                        .Row(i).Locked = True

                        ex = True
                    End If

                Next
                ' After the For loop, i is one past the last scanned row, which is the index
                ' AddItem gives the new row. With 5 rows, i ends at 5 and the new row is row 5, so
                ' the writes through i below land on the appended row.
                If Not ex Then
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Text = TRST.Fields("bali_Code").Value.ToString
                    .Cell(.Rows - 1, 2).Text = TRST.Fields("bali_Name").Value.ToString
                    .Cell(.Rows - 1, 3).Text = TRST.Fields("bali_Spec").Value.ToString
                    .Cell(.Rows - 1, 4).Text = TRST.Fields("bali_Unit").Value.ToString
                    .Cell(.Rows - 1, 8).Text = TRST.Fields("bali_Price").Value.ToString '定额材料用8列
                    If Val(TRST.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                        .Cell(i, 7).Text = TRST.Fields("bali_PriceHyder").Value.ToString
                    End If
                    .Cell(.Rows - 1, GRID_COL("备注")).Text = TRST.Fields("bali_Memo").Value.ToString
                    If TRST.Fields("bali_State").Value.ToString = "2" Then
                        .Cell(.Rows - 1, GRID_COL("暂定材料")).Text = "暂定价材料"
                        .Cell(.Rows - 1, GRID_COL("招标材料GUID")).Text = TRST.Fields("bali_BasicListID").Value.ToString
                        .Cell(.Rows - 1, GRID_COL("主材")).Text = 1
                    End If

                    .Row(i).Locked = True

                End If


                TRST.MoveNext()
            End While
            .AutoRedraw = True
            .Refresh()
        End With
        TRST.Close()
        Return True
    End Function

    Function Getxmxx(ByVal ASpecType As String) As String
        On Error Resume Next
        Dim SQL As String
        ' The parameter name is quoted with its single quotes doubled.
        SQL = "select * from td_AuditPara  where aupa_ParaName= '" & Replace(ASpecType, "'", "''") & "'"
        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN, 3, 1)
        ' With errors resumed, a missing row or a failed query skips this line, and the function
        ' returns its default Nothing instead of raising.
        Return RST.Fields("aupa_ParaValue").Value
    End Function

    Sub xmxx()
        With FrmMAIN.GridZB
            ' Fills the four summary rows of GridZB from td_AuditPara. The rates are shown with
            ' "%", and the accident insurance rate is divided by 10 as in ImportOtherNode.
            .Cell(1, 3).Text = Getxmxx("LimitPriceUpper") '工程上限价
            .Cell(2, 3).Text = Getxmxx("AQSCRate") & "%"   '安全生产措施费
            .Cell(3, 3).Text = Getxmxx("YQXRate") / 10 & "%" '意外险 
            ' Example: AssurePrice 100 and ZRXRate 3 give 100 × 10000 × 3 / 100 / 10 = 3000.
            .Cell(4, 3).Text = Getxmxx("AssurePrice") * 10000 * Getxmxx("ZRXRate") / 100 / 10

        End With

    End Sub

    Function Getzbbzsm() As String
        On Error Resume Next

        Dim SQL As String
        ' Copies the first project's memo into the print-capable rich text box. Errors are
        ' resumed, so an empty table leaves the box as it was, and the result is always the
        ' default Nothing.
        SQL = "select * from td_Project "
        If RST.State = 1 Then RST.Close()
        RST.Open(SQL, CNN, 3, 1)
        FrmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value.ToString
    End Function
End Class
