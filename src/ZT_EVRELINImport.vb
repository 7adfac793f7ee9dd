' Imports a packed tender file into the open bill. The file is unzipped to ZT_TempPath and opened
' through connectdatebase, and its tables are copied row by row into FXMQD.GridM, FCLK.GRID1 and
' the FrmMAIN grids. Button_Click drives the whole run: it calls ImportTenderFile first as a gate,
' then the node importers in a fixed order, so grid rows are appended as budget, then measures,
' then other. All methods query the shared connection CNN, and several reuse the shared recordset
' RST, closing it first if it is still open. Problems that should not stop the import clear
' mysuccess, and only a run that keeps it True locks the results and closes Tenderfrm.
Imports SPLIT.MainStruct

Public Class ZT_EVRELINImport
    '标识是否成功导入
    Dim mysuccess As Boolean

    ''' <summary>
    ''' Runs the full import in a fixed order: validate the path, unzip, connect, gate on
    ''' ImportTenderFile, fill the grids, recalculate, and then either lock and close or report
    ''' failure. The temp file is deleted on the gate-failure path and at the end.
    ''' </summary>
    Public Sub Button_Click()
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        ' A blank path returns before anything is unzipped or opened, so there is nothing to clean
        ' up.
        If Trim(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If

        Dim myac, myfile As String

        myfile = Tenderfrm.TextBox1.Text
        mysuccess = True

        ' Runs before ZT_TempPath is first read by the unzip below.
        initPath()

        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' A failed unzip exits before the connection is opened, so there is nothing to close here.
        If Not UnzipZTFile(myfile, ZT_TempPath) Then
            MsgBox("解压失败！")
            Exit Sub
        End If
        ' Must precede every import method below, because each one opens its recordsets on CNN.
        connectdatebase()

        ' The flags are off during the bulk fill.
        YNCX = False
        cxjsing = True
        YNsrdeh = False

        Tenderfrm.Label2.Text = "正在导入项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 20
        ' This returns False when the project row is missing or the region differs. The rest of
        ' the import is skipped then, and the bill is left as it was.
        If Not Me.ImportTenderFile Then
            ' Restores the three flags to the same values the normal path sets after the fill, so
            ' an aborted import leaves them as a finished one would.
            YNCX = True
            cxjsing = False
            YNsrdeh = True
            Closeconnectdatebase()
            My.Computer.FileSystem.DeleteFile(ZT_TempPath)
            Exit Sub
        End If
        ' Redraw is suspended during the bulk fill. Rows = 2 keeps only the header and row 1,
        ' which ImportManageNode tags.
        FXMQD.GridM.AutoRedraw = False
        FXMQD.GridM.Rows = 2

        ' Must run right after the grid is cut back to two rows, because it writes its tags onto
        ' row 1.
        Me.ImportManageNode()

        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."
        ' Each permanent-works section is looked up by spec type (1, 2 and 11). An empty ID means
        ' no td_ManageNode row exists; that section is skipped and mysuccess is cleared, but the
        ' run goes on.
        myac = GetGuidByAtype(1)
        If myac <> "" Then
            Me.ImportBudgetNode(myac, 1)
        Else
            MsgBox("建设工程管理节点不存在！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 30
        myac = GetGuidByAtype(2)
        If myac <> "" Then
            Me.ImportBudgetNode(myac, 2)
        Else
            MsgBox("机电设备及安装工程管理节点不存在！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 40
        myac = GetGuidByAtype(11)
        If myac <> "" Then
            Me.ImportBudgetNode(myac, 11)
        Else
            MsgBox("金属结构设备及安装工程管理节点不存在！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导入施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 50
        ' Measures and other rows are appended after the three budget sections, so the order of
        ' these calls is the order of the rows in GridM.
        Me.ImportMeasuresNode()

        Tenderfrm.Label2.Text = "正在导入其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 60
        Me.ImportOtherNode()

        Tenderfrm.Label2.Text = "正在导入招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 70
        ' Fills the materials grid FCLK.GRID1 rather than GridM. Then xmxx and Getzbbzsm read
        ' parameters and the project memo into FrmMAIN.
        Me.ImportBasicList()
        Call xmxx()
        Call Getzbbzsm()

        Tenderfrm.ProgressBar1.Value = 80

        ' XMQDJLS is called twice: first while the bulk-fill flags are still set, and again after
        ' they are restored, followed by Jllevel.
        XMQDJLS()

        YNCX = True
        cxjsing = False
        YNsrdeh = True
        XMQDJLS()
        Jllevel()

        Tenderfrm.ProgressBar1.Value = 90
        ' Redraw is turned back on and the grid refreshed before freshAmount, whatever mysuccess
        ' holds.
        FXMQD.GridM.AutoRedraw = True
        FXMQD.GridM.Refresh()
        freshAmount()

        Tenderfrm.ProgressBar1.Value = 100
        ' Only a run in which no step cleared mysuccess locks the grid and project info, clears
        ' myAL and myhf, and closes Tenderfrm. Otherwise the filled grid stays unlocked.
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
        ' Both branches reach this point, so the connection is closed and the temp file deleted
        ' whether or not the import succeeded.
        Closeconnectdatebase()

        My.Computer.FileSystem.DeleteFile(ZT_TempPath)

    End Sub


    ''' <summary>
    ''' Tags grid row 1 with the ID of the management node of type 1. A missing node clears
    ''' mysuccess instead of returning False, so the function returns True in every case.
    ''' </summary>
    Public Function ImportManageNode() As Boolean
        Dim mysql As String
        mysql = "select * from td_ManageNode  where mano_Type=1"

        If RST.State = 1 Then RST.Close()
        ' A static cursor is opened so that RecordCount gives a real count for the check below.
        RST.Open(mysql, CNN, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)

        If RST.RecordCount > 0 Then
            With FXMQD.GridM
                ' Column 1 holds the node ID, and columns 20 and 22 get the same tag value 1 that
                ' every imported row gets.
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
    ''' Acts as the gate for the whole import. It reads the file version, copies the project name
    ''' and code into FrmMAIN.Grid8, and returns False if there is no td_Project row or the regions
    ''' differ.
    ''' </summary>
    Public Function ImportTenderFile() As Boolean
        Dim k As Integer
        Dim mysql As String
        mysql = "select * from TenderFile  "

        If RST.State = 1 Then RST.Close()
        RST.Open(mysql, CNN, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)

        If RST.RecordCount > 0 Then
            ' Only the first TenderFile row is read. With no rows, ZT_ZBVersion keeps its previous
            ' value.
            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString
        End If
        RST.Close()

        mysql = "select * from td_Project  "
        If RST.State = 1 Then RST.Close()
        RST.Open(mysql, CNN, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)

        If RST.RecordCount > 0 Then
            ' ZT_PGuid is set from the first project row before the region check, so it is already
            ' set even when the check fails.
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString
            ' A result above -1 marks a found row. When a code is missing, its cell is skipped.
            ' Only the project name cell is locked; the contract code stays editable.
            k = GetPRowbyCode("GCMC")
            If k > -1 Then
                FrmMAIN.Grid8.Cell(k, 2).Text = RST.Fields("proj_Name").Value.ToString
                FrmMAIN.Grid8.Cell(k, 2).Locked = True
            End If
            k = GetPRowbyCode("HTBH")
            If k > -1 Then
                FrmMAIN.Grid8.Cell(k, 2).Text = RST.Fields("proj_Code").Value.ToString
            End If
            FrmMAIN.Grid8.Refresh()
            ' Both region IDs are trimmed before comparing, so " 12" and "12" count as equal.
            If Trim(ZT_AreaID) <> Trim(RST.Fields("proj_Area").Value.ToString) Then
                MsgBox("模板与招标文件地区不一致！（模板地区ID:" & ZT_AreaID & ";招标文件地区ID:" & RST.Fields("proj_Area").Value.ToString & "）")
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
    ''' Returns the first management node ID with the given spec type, or an empty string when none
    ''' exists. Button_Click uses the empty string as its "missing section" signal.
    ''' </summary>
    Public Function GetGuidByAtype(ASpecType As Integer) As String
        Dim mysql As String
        mysql = "select * from td_ManageNode  where mano_SpecType= " & ASpecType

        If RST.State = 1 Then RST.Close()
        RST.Open(mysql, CNN, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)

        ' RST is left open here. The next method that uses RST closes it through its State check.
        If RST.RecordCount > 0 Then
            Return RST.Fields("mano_ManageNodeID").Value.ToString
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Appends two blank rows to GridM, each tagged in column 5 with the level one below ALevel.
    ''' </summary>
    Public Sub AddNullRow(ALevel As Integer)
        With FXMQD.GridM
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
        End With
    End Sub

    ''' <summary>
    ''' Appends one GridM row per budget node of the given management node, ordered by buno_IdxCode.
    ''' Because the code sorts as a string, a parent such as "001" sorts before its children
    ''' "001001" and "001002". It returns True in all cases.
    ''' </summary>
    Public Function ImportBudgetNode(AGuid As String, ByRef AType As Integer) As Boolean
        Dim RSTK As New ADODB.Recordset
        Dim mysql As String
        Dim k As Integer
        ' Single quotes in the ID are doubled so the value stays inside the SQL string literal.
        mysql = "select * from td_BudgetNode  where buno_ManageNodeID='" & Replace(AGuid, "'", "''") & "' order by buno_IdxCode asc"

        If RSTK.State = 1 Then RSTK.Close()
        ' A local recordset is used, so the shared RST stays free for other calls. It is read
        ' until EOF rather than by RecordCount.
        RSTK.Open(mysql, CNN)
        While Not RSTK.EOF
            ' The level is a third of the code length, rounded down, plus one. "001" gives 1+1 =
            ' 2, "001002" gives 2+1 = 3, and a 4-character code gives Int(1.33)+1 = 2.
            k = Microsoft.VisualBasic.Int(RSTK.Fields("buno_IdxCode").Value.ToString.Length / 3) + 1
            With FXMQD.GridM
                .AddItem("", True)
                ' Rows "001" and "002" carry the management node ID, not their own budget node ID.
                ' "001" gets the caller's spec type in tag column 21 and "002" gets 6; all other
                ' rows carry buno_BudgetNodeID.
                If RSTK.Fields("buno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = RSTK.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = AType
                ElseIf RSTK.Fields("buno_IdxCode").Value.ToString = "002" Then
                    .Cell(.Rows - 1, 1).Tag = RSTK.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = 6
                Else
                    .Cell(.Rows - 1, 1).Tag = RSTK.Fields("buno_BudgetNodeID").Value.ToString
                End If
                '序号
                .Cell(.Rows - 1, 2).Tag = .Rows
                ' Column 2's tag is the row count after AddItem, so the third row in the grid
                ' stores 3. Column 5's tag stores the level computed above.
                .Cell(.Rows - 1, 5).Tag = k
                '暂定标识尚未创建。
                .Cell(.Rows - 1, 10).Tag = "True"
                '暂定价项目
                If Val(RSTK.Fields("buno_IsPriceAnalysis").Value) = 1 Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                End If

                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1

                .Cell(.Rows - 1, 3).Text = RSTK.Fields("buno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = RSTK.Fields("buno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RSTK.Fields("buno_Name").Value.ToString
                .Cell(.Rows - 1, 10).Text = RSTK.Fields("buno_Unit").Value.ToString
                ' The quantity goes into column 12 only for node type "2". A null amount becomes
                ' an empty string, and any other amount is passed through Val.
                If RSTK.Fields("buno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = IIf(IsDBNull(RSTK.Fields("buno_Amount").Value), "", Val(RSTK.Fields("buno_Amount").Value.ToString))
                End If
                ' Either this budget type or buno_IsPriceAnalysis = 1 writes the same label into
                ' column 23. The two price fields are copied only when not null and Val is
                ' nonzero.
                If RSTK.Fields("buno_BudgetType").Value.ToString = "1" Then '暂定价
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    If IsDBNull(RSTK.Fields("buno_BidPriceHyder").Value) Then
                    Else
                        If Val(RSTK.Fields("buno_BidPriceHyder").Value) Then
                            '建筑
                            .Cell(.Rows - 1, 15).Text = RSTK.Fields("buno_BidPriceHyder").Value.ToString
                        End If
                    End If
                    If IsDBNull(RSTK.Fields("buno_EquPriceHyder").Value) Then
                        GoTo nextt
                    Else
                        If Val(RSTK.Fields("buno_EquPriceHyder").Value) Then
                            '设备
                            .Cell(.Rows - 1, 16).Text = RSTK.Fields("buno_EquPriceHyder").Value.ToString
                        End If
                    End If
                End If
nextt:

                .Cell(.Rows - 1, 20).Text = RSTK.Fields("buno_Memo").Value.ToString
            End With
            RSTK.MoveNext()
        End While
        RSTK.Close()
        Return True
    End Function
    ''' <summary>
    ''' Appends the temporary-works rows from td_MeasuresNode in code order, with the same level
    ''' rule and column layout as the budget rows. It returns True in all cases.
    ''' </summary>
    Public Function ImportMeasuresNode() As Boolean
        Dim RSTK As New ADODB.Recordset
        Dim mysql As String
        Dim k As Integer
        mysql = "select * from td_MeasuresNode   order by meno_IdxCode asc"

        If RSTK.State = 1 Then RSTK.Close()
        RSTK.Open(mysql, CNN)
        While Not RSTK.EOF
            k = Microsoft.VisualBasic.Int(RSTK.Fields("meno_IdxCode").Value.ToString.Length / 3) + 1
            With FXMQD.GridM
                .AddItem("", True)
                If RSTK.Fields("meno_IdxCode").Value.ToString = "001" Then
                    ' The root row "001" gets a new upper-case GUID instead of its stored ID, and
                    ' type tag 4. Every other row keeps meno_MeasuresNodeID.
                    .Cell(.Rows - 1, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                    .Cell(.Rows - 1, 21).Tag = 4 '特殊类别
                Else
                    .Cell(.Rows - 1, 1).Tag = RSTK.Fields("meno_MeasuresNodeID").Value.ToString
                End If
                '序号
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = k
                '暂定标识尚未创建。
                .Cell(.Rows - 1, 10).Tag = "True"
                ' Column 17's tag is built as two values joined by a comma. For example,
                ' BidPriceHyder 120 and BidPriceUnder 80 give "120,80", and an Under of 0 adds
                ' only the comma.
                If Val(RSTK.Fields("meno_BidPriceHyder").Value.ToString) <> 0 Then
                    '建筑
                    .Cell(.Rows - 1, 17).Tag = RSTK.Fields("meno_BidPriceHyder").Value.ToString
                End If
                If Val(RSTK.Fields("meno_BidPriceUnder").Value.ToString) <> 0 Then
                    '设备
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & RSTK.Fields("meno_BidPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If

                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1

                .Cell(.Rows - 1, 3).Text = RSTK.Fields("meno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = RSTK.Fields("meno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RSTK.Fields("meno_Name").Value.ToString
                .Cell(.Rows - 1, 10).Text = RSTK.Fields("meno_Unit").Value.ToString
                If RSTK.Fields("meno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = IIf(IsDBNull(RSTK.Fields("meno_Amount").Value), "", Val(RSTK.Fields("meno_Amount").Value.ToString))

                End If
                .Cell(.Rows - 1, 20).Text = RSTK.Fields("meno_Memo").Value.ToString
            End With
            RSTK.MoveNext()
        End While
        RSTK.Close()
        Return True
    End Function
    ''' <summary>
    ''' Appends the other-items rows from td_OtherNode in code order. It skips the "001" root, so no
    ''' row exists for it. It returns True in all cases.
    ''' </summary>
    Public Function ImportOtherNode() As Boolean
        Dim RSTK As New ADODB.Recordset
        Dim mysql As String
        Dim k As Integer
        mysql = "select * from td_OtherNode   order by otno_IdxCode asc"

        If RSTK.State = 1 Then RSTK.Close()
        RSTK.Open(mysql, CNN)
        While Not RSTK.EOF
            If RSTK.Fields("otno_IdxCode").Value.ToString = "001" Then
                RSTK.MoveNext()
                Continue While
            End If
            ' Unlike the other importers, no 1 is added here. With the root skipped, "001001" gets
            ' level 2, the same level the budget and measures roots get.
            k = Microsoft.VisualBasic.Int(RSTK.Fields("otno_IdxCode").Value.ToString.Length / 3)
            With FXMQD.GridM
                .AddItem("", True)
                .Cell(.Rows - 1, 1).Tag = RSTK.Fields("otno_OtherNodeID").Value.ToString
                ' "001001" is tagged type 5. Other rows get 6 only when otno_Type is 2, and the
                ' rest leave column 21's tag unset.
                If RSTK.Fields("otno_IdxCode").Value.ToString = "001001" Then
                    .Cell(.Rows - 1, 21).Tag = 5
                Else
                    If Val(RSTK.Fields("otno_Type").Value) = 2 Then
                        .Cell(.Rows - 1, 21).Tag = 6
                    End If
                End If
                '序号
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = k
                '暂定标识尚未创建。
                .Cell(.Rows - 1, 10).Tag = "True"
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1

                .Cell(.Rows - 1, 3).Text = RSTK.Fields("otno_Idx").Value.ToString
                .Cell(.Rows - 1, 6).Text = RSTK.Fields("otno_Name").Value.ToString
                .Cell(.Rows - 1, 10).Text = RSTK.Fields("otno_Unit").Value.ToString
                .Cell(.Rows - 1, 12).Text = IIf(IsDBNull(RSTK.Fields("otno_Amount").Value), "", Val(RSTK.Fields("otno_Amount").Value.ToString))
                ' For type 2 the price is stored as a number through Val, so an empty price
                ' becomes 0. Other types copy the field's text as it is.
                If Val(RSTK.Fields("otno_Type").Value) = 2 Then
                    .Cell(.Rows - 1, 15).Text = Val(RSTK.Fields("otno_Price").Value.ToString)
                Else
                    .Cell(.Rows - 1, 15).Text = RSTK.Fields("otno_Price").Value.ToString
                End If

                .Cell(.Rows - 1, 17).Text = RSTK.Fields("otno_Total").Value.ToString
                .Cell(.Rows - 1, 20).Text = RSTK.Fields("otno_Memo").Value.ToString
            End With
            RSTK.MoveNext()
        End While
        RSTK.Close()
        Return True
    End Function
    ''' <summary>
    ''' Merges td_BasicList into FCLK.GRID1 by material code. Every existing row whose column 1
    ''' equals bali_Code is overwritten and locked, and a code with no match is appended as a new
    ''' row.
    ''' </summary>
    Public Function ImportBasicList() As Boolean
        Dim i As Integer
        Dim myl As Boolean
        Dim RSTK As New ADODB.Recordset
        Dim mysql As String
        mysql = "select * from td_BasicList   "
        If RSTK.State = 1 Then RSTK.Close()
        RSTK.Open(mysql, CNN)

        With FCLK.GRID1
            While Not RSTK.EOF
                myl = False
                ' This is a linear scan of all grid rows for each record. Duplicate codes in the
                ' grid are therefore all updated, not just the first one.
                For i = 1 To .Rows - 1
                    If .Cell(i, 1).Text = RSTK.Fields("bali_Code").Value.ToString Then
                        .Cell(i, 2).Text = RSTK.Fields("bali_Name").Value.ToString
                        .Cell(i, 3).Text = RSTK.Fields("bali_Spec").Value.ToString
                        .Cell(i, 4).Text = RSTK.Fields("bali_Unit").Value.ToString
                        .Cell(i, 8).Text = RSTK.Fields("bali_Price").Value.ToString
                        ' A zero or empty PriceHyder leaves column 7 as it was, instead of writing
                        ' 0.
                        If Val(RSTK.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                            .Cell(i, 7).Text = RSTK.Fields("bali_PriceHyder").Value.ToString
                        End If
                        .Cell(i, GRID_COL("备注")).Text = RSTK.Fields("bali_Memo").Value.ToString
                        If RSTK.Fields("bali_State").Value.ToString = "2" Then
                            .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料"
                            .Cell(i, GRID_COL("招标材料GUID")).Text = RSTK.Fields("bali_BasicListID").Value.ToString
                            ' The main-material flag is set on rows with state "2".
                            .Cell(i, GRID_COL("主材")).Text = 1
                        End If

                        .Row(i).Locked = True
                        myl = True
                    End If
                Next
                ' myl stays False only when no grid row matched the code. Columns are found by
                ' header text through GRID_COL.
                If Not myl Then
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Text = RSTK.Fields("bali_Code").Value.ToString
                    .Cell(.Rows - 1, 2).Text = RSTK.Fields("bali_Name").Value.ToString
                    .Cell(.Rows - 1, 3).Text = RSTK.Fields("bali_Spec").Value.ToString
                    .Cell(.Rows - 1, 4).Text = RSTK.Fields("bali_Unit").Value.ToString
                    .Cell(.Rows - 1, 8).Text = RSTK.Fields("bali_Price").Value.ToString
                    If Val(RSTK.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                        .Cell(i, 7).Text = RSTK.Fields("bali_PriceHyder").Value.ToString
                    End If
                    .Cell(.Rows - 1, GRID_COL("备注")).Text = RSTK.Fields("bali_Memo").Value.ToString
                    If RSTK.Fields("bali_State").Value.ToString = "2" Then
                        .Cell(.Rows - 1, GRID_COL("暂定材料")).Text = "暂定价材料"
                        .Cell(.Rows - 1, GRID_COL("招标材料GUID")).Text = RSTK.Fields("bali_BasicListID").Value.ToString
                        .Cell(.Rows - 1, GRID_COL("主材")).Text = 1
                    End If
                    .Row(i).Locked = True
                End If

                RSTK.MoveNext()
            End While
            .AutoRedraw = True
            .Refresh()
        End With
        RSTK.Close()
        Return True
    End Function
    ''' <summary>
    ''' Returns aupa_ParaValue for the named td_AuditPara row. Quotes in the name are doubled for
    ''' the SQL literal.
    ''' </summary>
    Public Function Getxmxx(ASpecType As String) As String
        ' Errors are skipped, so a missing parameter row makes the Return fail, and the function
        ' ends with its default value instead of raising.
        On Error Resume Next
        Dim msql As String
        msql = "select * from td_AuditPara  where aupa_ParaName= '" & Replace(ASpecType, "'", "''") & "'"
        If RST.State = 1 Then RST.Close()
        RST.Open(msql, CNN, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)

        Return RST.Fields("aupa_ParaValue").Value
    End Function

    ''' <summary>
    ''' Fills rows 1 to 4 of FrmMAIN.GridZB with parameters, then derives rows 5 and 6 from them.
    ''' Rows 3 and 4 get a "%" appended to the stored value.
    ''' </summary>
    Public Sub xmxx()
        With FrmMAIN.GridZB
            .Cell(1, 3).Text = Getxmxx("LimitPriceHigh")
            .Cell(2, 3).Text = Getxmxx("NOCompPriceM1")
            .Cell(3, 3).Text = Getxmxx("FloatRateLower") & "%"
            .Cell(4, 3).Text = Getxmxx("FloatRateUpper") & "%"
            ' Computes (high − M1) × (1 − rate) + M1, rounded to no decimals, with a leading zero
            ' and no grouping. For high 1000, M1 200 and a row 3 value of 0.05, this gives 800 ×
            ' 0.95 + 200 = 960.
            .Cell(5, 3).Text = FormatNumber((.Cell(1, 3).DoubleValue - .Cell(2, 3).DoubleValue) * (1 - .Cell(3, 3).DoubleValue) + .Cell(2, 3).DoubleValue, 0, TriState.True, TriState.False, TriState.False)
            .Cell(6, 3).Text = FormatNumber((.Cell(1, 3).DoubleValue - .Cell(2, 3).DoubleValue) * (1 - .Cell(4, 3).DoubleValue) + .Cell(2, 3).DoubleValue, 0, TriState.True, TriState.False, TriState.False)
        End With
    End Sub

    ''' <summary>
    ''' Copies Proj_Memo from the first td_Project row into FrmMAIN's rich text box. It never
    ''' assigns a return value.
    ''' </summary>
    Public Function Getzbbzsm() As String
        On Error Resume Next
        Dim msql As String
        msql = "select * from td_Project "
        If RST.State = 1 Then RST.Close()
        RST.Open(msql, CNN, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        ' Errors here are ignored too, so a missing project row leaves the text box as it was.
        FrmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value.ToString

    End Function

End Class
