''' <summary>
''' Imports a tender file into the open project. Button_Click copies the chosen file to ZT_TempPath
''' and calls connectdatebase. It then fills the bill grid FXMQD.GridM, the material grid FCLK.GRID1
''' and the project-info controls on FrmMAIN in a fixed order, advancing Tenderfrm's progress bar
''' and status label as it goes. Each step queries one table, through the shared recordset RST or a
''' local recordset on CNN, and appends grid rows whose Tag cells hold node IDs, row level and
''' summary flags. A step that finds a missing node clears mysuccess and the remaining steps still
''' run; only a False from ImportTenderFile aborts early. The recalculation flags YNCX, cxjsing and
''' YNsrdeh are off during the import and are restored before the final XMQDJLS pass.
''' </summary>
Public Class ZT_HZFYImport
    ''' <summary>
    ''' Set True at the start of each import and cleared by any step that finds a missing node; it
    ''' is read only at the end, so a failure in one step does not stop the later ones.
    ''' </summary>
    Private mysuccess As Boolean

    Public Sub Button_Click()
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        ' A blank or whitespace-only path puts focus back on the text box and returns before
        ' anything is copied or opened.
        If Trim(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        Dim myfile1 As String = Tenderfrm.TextBox1.Text
        Dim myguid As String
        '初始化
        mysuccess = True
        initPath()

        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' The import reads from this copy rather than from the chosen file; the copy is deleted
        ' both on the abort path and at the normal end.
        FileCopy(myfile1, ZT_TempPath)
        connectdatebase()
        '关闭挂接重新计算数据
        YNCX = False
        cxjsing = True
        YNsrdeh = False
        Tenderfrm.Label2.Text = "正在导入项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 20
        ' On abort the three flags are restored, the connection is closed and the copy is deleted;
        ' no grid rows have been added yet at this point.
        If ImportTenderFile() = False Then
            YNCX = True
            cxjsing = False
            YNsrdeh = True
            Closeconnectdatebase()
            My.Computer.FileSystem.DeleteFile(ZT_TempPath)
            Exit Sub
        End If
        ' Redraw is suspended while rows are appended. Rows = 2 keeps only rows 0 and 1, and
        ' ImportManageNode writes the root node's ID into row 1.
        FXMQD.GridM.AutoRedraw = False
        FXMQD.GridM.Rows = 2
        ImportManageNode()
        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."

        ' Spec types 1, 2 and 11 are imported in this order, each under its own section. A missing
        ' manage node shows a message and marks failure, but the following sections are still
        ' imported.
        myguid = GetGuidByAtype(1)
        If myguid <> "" Then
            ImportBudgetNode(myguid, 1)
        Else
            MsgBox("建设工程管理节点不存在！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 30
        myguid = GetGuidByAtype(2)
        If myguid <> "" Then
            ImportBudgetNode(myguid, 2)
        Else
            MsgBox("机电设备及安装工程管理节点不存在！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 40
        myguid = GetGuidByAtype(11)
        If myguid <> "" Then
            ImportBudgetNode(myguid, 11)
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
        ' Writes to the material grid FCLK.GRID1, not to GridM; xmxx and Getzbbzsm then fill the
        ' FrmMAIN controls from the same database.
        ImportBasicList()
        xmxx()
        Getzbbzsm()
        Tenderfrm.ProgressBar1.Value = 80
        ' XMQDJLS runs twice, first while the recalculation flags are still off and again after
        ' they are switched back on.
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


        ' Locking, clearing myAL and myhf, menu updates, recalculation and closing the form happen
        ' only when every step kept mysuccess True. On failure the form stays open and the rows
        ' already added remain in the grids.
        If mysuccess = True Then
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
        ' Reached on both outcomes, so the connection is closed and the temporary copy is removed
        ' whether or not the import succeeded.
        Closeconnectdatebase()

        My.Computer.FileSystem.DeleteFile(ZT_TempPath)

    End Sub
    ''' <summary>
    ''' Takes the manage node with mano_Type = 1 and stores its ID in row 1's tag, with chapter and
    ''' serial levels of 1. If several records match, only the first is used.
    ''' </summary>
    Public Function ImportManageNode() As Boolean
        Dim myszsql As String
        myszsql = "select * from td_ManageNode  where mano_Type=1"
        If RST.State = 1 Then RST.Close()
        RST.Open(myszsql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            With FXMQD.GridM
                .Cell(1, 1).Tag = RST.Fields("mano_ManageNodeID").Value.ToString
                .Cell(1, 20).Tag = 1  '章节层级
                .Cell(1, 22).Tag = 1   '序号层级
            End With
        Else
            MsgBox("招标文件管理节点不正确！（缺少专业节点）")
            mysuccess = False
        End If
        RST.Close()
        ' A missing root node is reported and fails the import but does not stop it, because
        ' this always returns True.
        Return True
    End Function
    ''' <summary>
    ''' Runs three queries in turn. The file version goes into ZT_ZBVersion; the project ID, name
    ''' and code go into ZT_PGuid and Grid8; and the version record's area ID is checked against
    ''' ZT_AreaID. It returns False when the project or version record is missing or the areas
    ''' differ.
    ''' </summary>
    Public Function ImportTenderFile() As Boolean
        Dim myszsql As String
        Dim myrow As Integer
        myszsql = "select * from TenderFile  "
        If RST.State = 1 Then RST.Close()
        RST.Open(myszsql, CNN, 3, 1)
        ' A missing TenderFile record leaves ZT_ZBVersion as it was and is not treated as an
        ' error.
        If RST.RecordCount > 0 Then
            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString
        End If
        RST.Close()
        myszsql = "select * from td_Project"
        If RST.State = 1 Then RST.Close()
        RST.Open(myszsql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString
            myrow = GetPRowbyCode("GCMC")
            ' A negative row means the code was not found in Grid8, and that cell is skipped. The
            ' name cell is locked after it is written, but the contract-code cell is not.
            If myrow > -1 Then
                FrmMAIN.Grid8.Cell(myrow, 2).Text = RST.Fields("proj_Name").Value.ToString
                FrmMAIN.Grid8.Cell(myrow, 2).Locked = True
            End If
            myrow = GetPRowbyCode("HTBH")
            If myrow > -1 Then
                FrmMAIN.Grid8.Cell(myrow, 2).Text = RST.Fields("proj_Code").Value.ToString
            End If

            FrmMAIN.Grid8.Refresh()
        Else
            MsgBox("招标文件项目信息不存在！")
            ' The early returns leave RST open; every later query closes it first through the
            ' State = 1 check.
            Return False
        End If
        myszsql = "select * from td_VerInfo"
        If RST.State = 1 Then RST.Close()
        RST.Open(myszsql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ' Both IDs are trimmed before comparing, so " 12" and "12" count as the same area.
            If Trim(ZT_AreaID) <> Trim(RST.Fields("vein_AreaID").Value.ToString()) Then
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
    ''' Returns "" when no manage node has the given spec type, and the first record's ID when
    ''' several match. RST is left open for the next caller to close.
    ''' </summary>
    Public Function GetGuidByAtype(ByVal ASpecType As Integer) As String
        Dim myszsql As String
        GetGuidByAtype = ""
        myszsql = "select * from td_ManageNode  where mano_SpecType= " & ASpecType
        If RST.State = 1 Then RST.Close()
        RST.Open(myszsql, CNN, 3, 1)
        If RST.RecordCount > 0 Then

            Return RST.Fields("mano_ManageNodeID").Value.ToString
        End If
    End Function

    ''' <summary>
    ''' Appends two empty rows whose level tag in column 5 is one deeper than ALevel; for example,
    ''' ALevel 2 gives two rows at level 3.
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
    ''' Appends one GridM row per budget node of the given manage node. Ordering by buno_IdxCode
    ''' places each parent before its children. The level is the code length divided by 3,
    ''' truncated, plus 1: "001" gives 2, "001002" gives 3, and a four-character code gives
    ''' Int(1.33) + 1 = 2.
    ''' </summary>
    Public Function ImportBudgetNode(ByVal AGuid As String, ByRef AType As Integer) As Boolean
        Dim myszsql As String
        Dim myT1 As ADODB.Recordset
        myT1 = New ADODB.Recordset
        Dim mylevel As Integer
        myszsql = "select * from td_BudgetNode  where buno_ManageNodeID='" & Replace(AGuid, "'", "''") & "' order by buno_IdxCode asc"
        If myT1.State = 1 Then myT1.Close()
        myT1.Open(myszsql, CNN)

        Do Until myT1.EOF
            With FXMQD.GridM
                mylevel = Int(myT1.Fields("buno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                ' Rows with codes "001" and "002" carry the manage node ID instead of a budget
                ' node ID. "001" gets the caller's AType in column 21 and "002" gets 6; other rows
                ' get no type tag.
                If myT1.Fields("buno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = myT1.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = AType
                ElseIf myT1.Fields("buno_IdxCode").Value.ToString = "002" Then
                    .Cell(.Rows - 1, 1).Tag = myT1.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = 6
                Else
                    .Cell(.Rows - 1, 1).Tag = myT1.Fields("buno_BudgetNodeID").Value.ToString
                End If

                ' After AddItem, .Rows is one more than the new row's index; if the grid now has 5
                ' rows, row 4 is tagged 5.
                .Cell(.Rows - 1, 2).Tag = .Rows '行号
                .Cell(.Rows - 1, 5).Tag = mylevel '行层级
                .Cell(.Rows - 1, 10).Tag = "True" '汇总行标识
                .Cell(.Rows - 1, 20).Tag = 1  '章节层级
                .Cell(.Rows - 1, 22).Tag = 1   '序号层级
                .Cell(.Rows - 1, 3).Text = myT1.Fields("buno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = myT1.Fields("buno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = myT1.Fields("buno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = myT1.Fields("buno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = myT1.Fields("buno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = myT1.Fields("buno_JobContent").Value.ToString
                ' Only nodes of buno_Type "2" get an amount. A null amount leaves the cell empty,
                ' and otherwise Val normalises the text, for example "12.50" becomes 12.5.
                If myT1.Fields("buno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = IIf(IsDBNull(myT1.Fields("buno_Amount").Value) = True, "", Val(myT1.Fields("buno_Amount").Value.ToString))
                End If
                ' Budget type "1" marks a provisional-price item. Its two hyder prices are copied
                ' only when the field is not null and not zero, so a 0 leaves the cell empty.
                If myT1.Fields("buno_BudgetType").Value.ToString = "1" Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    If IsDBNull(myT1.Fields("buno_BidPriceHyder").Value) = True Then
                    ElseIf Val(myT1.Fields("buno_BidPriceHyder").Value) <> 0 Then
                        .Cell(.Rows - 1, 15).Text = myT1.Fields("buno_BidPriceHyder").Value.ToString
                    End If
                    If IsDBNull(myT1.Fields("buno_EquPriceHyder").Value) = True Then
                    ElseIf Val(myT1.Fields("buno_EquPriceHyder").Value) <> 0 Then
                        .Cell(.Rows - 1, 16).Text = myT1.Fields("buno_EquPriceHyder").Value.ToString
                    End If
                End If

                .Cell(.Rows - 1, 20).Text = myT1.Fields("buno_Memo").Value.ToString
                .Cell(.Rows - 1, 48).Text = myT1.Fields("buno_PonitBill").Value.ToString
            End With
            myT1.MoveNext()
        Loop
        myT1.Close()

        Return True

    End Function
    ''' <summary>
    ''' Imports every td_MeasuresNode record in code order, with the same level rule and row layout
    ''' as ImportBudgetNode. The "001" root gets a freshly generated upper-case GUID and type "4"
    ''' rather than a stored ID. Other rows get a column 21 tag only when their budget type is
    ''' "415".
    ''' </summary>
    Public Function ImportMeasuresNode() As Boolean
        Dim myszsql As String
        Dim myT1 As ADODB.Recordset
        myT1 = New ADODB.Recordset
        Dim mylevel As Integer
        myszsql = "select * from td_MeasuresNode   order by meno_IdxCode asc"
        If myT1.State = 1 Then myT1.Close()
        myT1.Open(myszsql, CNN)

        Do Until myT1.EOF
            With FXMQD.GridM
                mylevel = Int(myT1.Fields("meno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                If myT1.Fields("meno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = System.Guid.NewGuid().ToString().ToUpper
                    .Cell(.Rows - 1, 21).Tag = "4"
                Else
                    .Cell(.Rows - 1, 1).Tag = myT1.Fields("meno_MeasuresNodeID").Value.ToString
                    If myT1.Fields("meno_BudgetType").Value.ToString = "415" Then
                        .Cell(.Rows - 1, 21).Tag = myT1.Fields("meno_BudgetType").Value.ToString
                    End If
                End If


                .Cell(.Rows - 1, 2).Tag = .Rows '行号
                .Cell(.Rows - 1, 5).Tag = mylevel '行层级
                .Cell(.Rows - 1, 10).Tag = "True" '汇总行标识
                ' Column 17's tag is built as "hyder,under" on the new row, with a zero value left
                ' blank: hyder 3 and under 0 give "3,", hyder 0 and under 5 give ",5", and both
                ' zero give ",".
                If Val(myT1.Fields("meno_BidPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = myT1.Fields("meno_BidPriceHyder").Value.ToString
                End If
                If Val(myT1.Fields("meno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & myT1.Fields("meno_BidPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If
                .Cell(.Rows - 1, 20).Tag = 1  '章节层级
                .Cell(.Rows - 1, 22).Tag = 1   '序号层级
                .Cell(.Rows - 1, 3).Text = myT1.Fields("meno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = myT1.Fields("meno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = myT1.Fields("meno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = myT1.Fields("meno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = myT1.Fields("meno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = myT1.Fields("meno_JobContent").Value.ToString
                If myT1.Fields("meno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = IIf(IsDBNull(myT1.Fields("meno_Amount").Value) = True, "", Val(myT1.Fields("meno_Amount").Value.ToString))
                End If
                .Cell(.Rows - 1, 20).Text = myT1.Fields("meno_Memo").Value.ToString
                ' Unlike budget nodes, provisional measures items copy only the bid hyder price,
                ' into column 15.
                If myT1.Fields("meno_BudgetType").Value.ToString = "1" Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    If IsDBNull(myT1.Fields("meno_BidPriceHyder").Value) = True Then
                    ElseIf Val(myT1.Fields("meno_BidPriceHyder").Value) <> 0 Then
                        .Cell(.Rows - 1, 15).Text = myT1.Fields("meno_BidPriceHyder").Value.ToString
                    End If
                End If
            End With
            myT1.MoveNext()
        Loop
        myT1.Close()

        Return True

    End Function
    ''' <summary>
    ''' Skips the "001" root and appends the remaining other-item nodes in code order. The level
    ''' here is the code length divided by 3 with no +1, so "001002" gets level 2, one less than the
    ''' same code in the other imports.
    ''' </summary>
    Public Function ImportOtherNode() As Boolean
        Dim myszsql As String
        Dim myT1 As ADODB.Recordset
        myT1 = New ADODB.Recordset
        Dim mylevel As Integer
        myszsql = "select * from td_OtherNode   order by otno_IdxCode asc"
        If myT1.State = 1 Then myT1.Close()
        myT1.Open(myszsql, CNN)

        Do Until myT1.EOF
            If myT1.Fields("otno_IdxCode").Value.ToString = "001" Then
                ' Both branches call MoveNext, so the skipped root still advances the loop.
                myT1.MoveNext()
            Else
                With FXMQD.GridM
                    mylevel = Int(myT1.Fields("otno_IdxCode").Value.ToString.Length / 3)
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Tag = myT1.Fields("otno_OtherNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = Val(myT1.Fields("otno_Type").Value)
                    .Cell(.Rows - 1, 2).Tag = .Rows '行号
                    .Cell(.Rows - 1, 5).Tag = mylevel '行层级
                    .Cell(.Rows - 1, 10).Tag = "True" '汇总行标识
                    .Cell(.Rows - 1, 20).Tag = 1  '章节层级
                    .Cell(.Rows - 1, 22).Tag = 1   '序号层级
                    .Cell(.Rows - 1, 3).Text = myT1.Fields("otno_Idx").Value.ToString
                    .Cell(.Rows - 1, 5).Text = myT1.Fields("otno_Code").Value.ToString
                    .Cell(.Rows - 1, 6).Text = myT1.Fields("otno_Name").Value.ToString
                    .Cell(.Rows - 1, 10).Text = myT1.Fields("otno_Unit").Value.ToString
                    .Cell(.Rows - 1, 12).Text = IIf(IsDBNull(myT1.Fields("otno_Amount").Value) = True, "", Val(myT1.Fields("otno_Amount").Value.ToString))
                    .Cell(.Rows - 1, 15).Text = myT1.Fields("otno_Price").Value.ToString
                    .Cell(.Rows - 1, 17).Text = myT1.Fields("otno_Total").Value.ToString
                    .Cell(.Rows - 1, 20).Text = myT1.Fields("otno_Memo").Value.ToString
                    If myT1.Fields("otno_PaySign").Value.ToString = "1" Then
                        .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    End If
                    ' Types 51 and 521 add an extra child row at level + 1 that holds a percentage
                    ' rate and a formula in column 38. Type 522 writes a price on the item's own
                    ' row instead; for example, AssurePrice 2 and ZRXRate 3 give 2 * 10000 * 3 /
                    ' 1000 = 60.
                    Select Case Val(myT1.Fields("otno_Type").Value)
                        Case "51"
                            .AddItem("", True)
                            .Cell(.Rows - 1, 5).Tag = mylevel + 1
                            .Cell(.Rows - 1, 6).Text = "计算式"
                            .Cell(.Rows - 1, 15).Text = Getxmxx("AQSCRate") & "%"
                            .Cell(.Rows - 1, 38).Text = "YZSFBHJ┆2┊┊"
                        Case "521"
                            .AddItem("", True)
                            .Cell(.Rows - 1, 5).Tag = mylevel + 1
                            .Cell(.Rows - 1, 6).Text = "计算式"
                            ' The stored rate is divided by 10 before display, so 15 becomes
                            ' "1.5%".
                            .Cell(.Rows - 1, 15).Text = Getxmxx("YQXRate") / 10 & "%"
                            .Cell(.Rows - 1, 38).Text = "SBFHJ+YZSFBHJ┆2┊┊"
                        Case "522"
                            .Cell(.Rows - 1, 15).Text = Getxmxx("AssurePrice") * 10000 * Getxmxx("ZRXRate") / 1000
                    End Select


                End With
                myT1.MoveNext()
            End If

        Loop
        myT1.Close()

        Return True
    End Function
    ''' <summary>
    ''' Merges td_BasicList into FCLK.GRID1, matching on the code in column 1. Each record scans
    ''' every grid row, so all rows with that code are updated and locked. A record that matches no
    ''' row is appended as a new row.
    ''' </summary>
    Public Function ImportBasicList() As Boolean
        Dim myszsql As String
        Dim myT1 As ADODB.Recordset
        myT1 = New ADODB.Recordset
        myszsql = "select * from td_BasicList   "
        If myT1.State = 1 Then myT1.Close()
        myT1.Open(myszsql, CNN)
        Dim myyn As Boolean
        Dim mycount As Integer
        With FCLK.GRID1
            Do Until myT1.EOF
                myyn = False
                ' Row 0 is excluded from the scan. myyn records whether any row matched, which
                ' decides whether the record is appended after the loop.
                For mycount = 1 To .Rows - 1
                    If .Cell(mycount, 1).Text = myT1.Fields("bali_Code").Value.ToString Then

                        .Cell(mycount, 2).Text = myT1.Fields("bali_Name").Value.ToString

                        .Cell(mycount, 3).Text = myT1.Fields("bali_Spec").Value.ToString
                        .Cell(mycount, 4).Text = myT1.Fields("bali_Unit").Value.ToString
                        .Cell(mycount, 8).Text = myT1.Fields("bali_Price").Value.ToString
                        If Val(myT1.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                            .Cell(mycount, 7).Text = myT1.Fields("bali_PriceHyder").Value.ToString
                        End If
                        .Cell(mycount, GRID_COL("备注")).Text = myT1.Fields("bali_Memo").Value.ToString
                        ' State "2" marks a provisional-price material: the row gets the
                        ' provisional label, the record's ID in the tender-material GUID column
                        ' and 1 in the main-material column.
                        If myT1.Fields("bali_State").Value.ToString = "2" Then
                            .Cell(mycount, GRID_COL("暂定材料")).Text = "暂定价材料"
                            .Cell(mycount, GRID_COL("招标材料GUID")).Text = myT1.Fields("bali_BasicListID").Value.ToString
                            .Cell(mycount, GRID_COL("主材")).Text = 1
                        End If
                        .Row(mycount).Locked = True
                        myyn = True
                    End If
                Next
                If myyn = False Then
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Text = myT1.Fields("bali_Code").Value.ToString
                    .Cell(.Rows - 1, 2).Text = myT1.Fields("bali_Name").Value.ToString

                    .Cell(.Rows - 1, 3).Text = myT1.Fields("bali_Spec").Value.ToString
                    .Cell(.Rows - 1, 4).Text = myT1.Fields("bali_Unit").Value.ToString
                    .Cell(.Rows - 1, 8).Text = myT1.Fields("bali_Price").Value.ToString
                    If Val(myT1.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                        .Cell(mycount, 7).Text = myT1.Fields("bali_PriceHyder").Value.ToString
                    End If
                    .Cell(.Rows - 1, GRID_COL("备注")).Text = myT1.Fields("bali_Memo").Value.ToString
                    If myT1.Fields("bali_State").Value.ToString = "2" Then
                        .Cell(.Rows - 1, GRID_COL("暂定材料")).Text = "暂定价材料"
                        .Cell(.Rows - 1, GRID_COL("招标材料GUID")).Text = myT1.Fields("bali_BasicListID").Value.ToString
                        .Cell(.Rows - 1, GRID_COL("主材")).Text = 1
                    End If
                    .Row(mycount).Locked = True
                End If
                myT1.MoveNext()
            Loop
            ' Redraw is turned on and the grid refreshed once every record has been merged.
            .AutoRedraw = True
            .Refresh()
        End With
        myT1.Close()
        Return True
    End Function
    ''' <summary>
    ''' Reads one parameter value by name from td_AuditPara, doubling single quotes in the name for
    ''' the SQL literal. On Error Resume Next stops a missing record from raising an error. Callers
    ''' do arithmetic directly on the returned string.
    ''' </summary>
    Public Function Getxmxx(ByVal ASpecType As String) As String
        On Error Resume Next
        Dim myszsql As String
        myszsql = "select * from td_AuditPara  where aupa_ParaName= '" & Replace(ASpecType, "'", "''") & "'"
        If RST.State = 1 Then RST.Close()
        RST.Open(myszsql, CNN, 3, 1)
        Return RST.Fields("aupa_ParaValue").Value
    End Function
    ''' <summary>
    ''' Fills four rows of GridZB column 3. The fourth value is AssurePrice * 10000 * ZRXRate / 100
    ''' / 10, the same result as the /1000 formula used for type 522; for example, 2 and 3 give 60.
    ''' </summary>
    Public Sub xmxx()
        With FrmMAIN.GridZB
            .Cell(1, 3).Text = Getxmxx("LimitPriceUpper")
            .Cell(2, 3).Text = Getxmxx("AQSCRate") & "%"
            .Cell(3, 3).Text = Getxmxx("YQXRate") / 10 & "%"
            .Cell(4, 3).Text = Getxmxx("AssurePrice") * 10000 * Getxmxx("ZRXRate") / 100 / 10
        End With
    End Sub
    ''' <summary>
    ''' Copies the first project record's memo into the rich-text box. Errors are suppressed, and
    ''' the function never assigns a return value.
    ''' </summary>
    Public Function Getzbbzsm() As String
        On Error Resume Next
        Dim myszsql As String
        myszsql = "select * from td_Project "
        If RST.State = 1 Then RST.Close()
        RST.Open(myszsql, CNN, 3, 1)
        FrmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value.ToString
    End Function
End Class
