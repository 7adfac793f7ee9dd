' Imports a tender file, a database read through ADODB, into the program's forms. Button_Click
' copies the chosen file to ZT_TempPath and connects. It then calls the Import methods in a fixed
' order: project-info checks first, then the management node fills row 1 of FXMQD.GridM, the
' budget, measures and other nodes append rows below it, and the material list fills FCLK.GRID1.
' Most methods share the recordset RST and the connection cnn, and each query closes RST first if
' it is still open, so a method may leave it open for the next one. The row loaders open their own
' recordset, which lets ImportOtherNode call Getxmxx, itself reusing RST, while its loop runs; the
' field mysuccess collects failures from every step and decides the outcome only at the end.
Imports ADODB

Public Class ZT_JXHNImport
    ''' <summary>
    ''' Set True at the start of each import and cleared by any step that finds a missing node;
    ''' later steps keep running after it is cleared, so one run can show several warnings before
    ''' the single failure message.
    ''' </summary>
    Dim mysuccess As Boolean
    ''' <summary>
    ''' Drives the whole import on the UI thread, updating Label2 and ProgressBar1 between steps;
    ''' the progress values are fixed milestones from 0 to 100, not measured work.
    ''' </summary>
    Public Sub Button_Click()
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        Dim oFilePath As String
        Dim svr As String
        Dim db As String
        Dim usr As String
        Dim pwd As String

        ' A blank or whitespace-only path returns focus to the box and leaves before anything is
        ' copied or connected, so there is no temp file to remove.
        If Trim(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If

        oFilePath = Tenderfrm.TextBox1.Text
        mysuccess = True


        initPath()


        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' The copy is made before connectdatebase; both later exit paths close the connection
        ' first and then delete this copy.
        FileCopy(oFilePath, ZT_TempPath)
        connectdatebase()
        ' These three global flags are switched for the duration of the import and set back to the
        ' opposite values both on the early failure path and after the first XMQDJLS call.
        YNCX = False
        cxjsing = True
        YNsrdeh = False
        Tenderfrm.Label2.Text = "正在导入项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 20
        ' A False result means missing project or version rows or an area mismatch; nothing has
        ' been added to GridM yet, so restoring the flags, closing and deleting the copy are
        ' enough.
        If ImportTenderFile() = False Then
            YNCX = True
            cxjsing = False
            YNsrdeh = True
            Closeconnectdatebase()
            My.Computer.FileSystem.DeleteFile(ZT_TempPath)
            Exit Sub
        End If
        FXMQD.GridM.AutoRedraw = False
        ' Rows = 2 keeps header row 0 plus one data row; ImportManageNode writes into row 1 and
        ' every later loader appends after it, so this must run first. AutoRedraw stays off until
        ' all rows are in.
        FXMQD.GridM.Rows = 2
        ImportManageNode()
        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."
        Dim mytemp As String
        ' Three specialty types are looked up in turn; a missing one shows a message and clears
        ' mysuccess but does not stop the remaining steps.
        mytemp = GetGuidByAtype(1)
        If mytemp <> "" Then
            ImportBudgetNode(mytemp, 1)
        Else
            MsgBox("建设工程管理节点不存在！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 30
        mytemp = GetGuidByAtype(2)
        If mytemp <> "" Then
            ImportBudgetNode(mytemp, 2)
        Else
            MsgBox("机电设备及安装工程管理节点不存在！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 40
        mytemp = GetGuidByAtype(11)
        If mytemp <> "" Then
            ImportBudgetNode(mytemp, 11)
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
        xmxx() '项目信息
        Getzbbzsm()
        Tenderfrm.ProgressBar1.Value = 80
        ' XMQDJLS runs once with the import-time flags and again after they are restored; Jllevel
        ' and freshAmount then run once all rows exist.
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

        ' Only a fully successful run calls LockFXMQD_GridM and LockProjectInfo, clears myAL and
        ' myhf, and closes the form; on failure the imported rows stay in GridM and the form stays
        ' open.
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
        ' Reached on both outcomes, so the connection and the temp copy are released even after a
        ' failed import.
        Closeconnectdatebase()
        My.Computer.FileSystem.DeleteFile(ZT_TempPath)
    End Sub


    ''' <summary>
    ''' Takes the first td_ManageNode row with mano_Type = 1 and stores its ID as the tag of GridM
    ''' row 1, the row left by Rows = 2 in Button_Click.
    ''' </summary>
    Public Function ImportManageNode() As Boolean
        Dim sql As String
        Dim mystring As String
        sql = "select * from td_ManageNode " & _
        " where mano_Type=1"
        If RST.State = 1 Then RST.Close()
        RST.Open(sql, cnn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            With FXMQD.GridM
                mystring = RST.Fields("mano_ManageNodeID").Value.ToString
                .Cell(1, 1).Tag = mystring
                .Cell(1, 20).Tag = 1
                .Cell(1, 22).Tag = 1
            End With
        Else
            ' This warns and marks the import failed; the function returns True either way.
            MsgBox("招标文件管理节点不正确！（缺少专业节点）")
            mysuccess = False
        End If
        RST.Close()
        Return True
    End Function
    ''' <summary>
    ''' Runs three checks in order and returns False at the first that fails, which makes
    ''' Button_Click abandon the import before any grid rows are added. The version read is
    ''' optional: an empty TenderFile table leaves ZT_ZBVersion unchanged.
    ''' </summary>
    Public Function ImportTenderFile() As Boolean
        Dim sql As String
        Dim CurrentCel As Integer
        sql = "select * from TenderFile  "
        If RST.State = 1 Then RST.Close()
        RST.Open(sql, cnn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString
        End If
        RST.Close()
        '招标文件项目信息
        sql = "select * from td_Project"
        If RST.State = 1 Then RST.Close()
        RST.Open(sql, cnn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString
            ' GetPRowbyCode gives the Grid8 row for a code; a result of -1 skips the write, so a
            ' template without that row is not an error. Only the name cell is locked.
            CurrentCel = GetPRowbyCode("GCMC")
            If CurrentCel > -1 Then
                FrmMAIN.Grid8.Cell(CurrentCel, 2).Text = RST.Fields("proj_Name").Value.ToString
                FrmMAIN.Grid8.Cell(CurrentCel, 2).Locked = True
            End If
            CurrentCel = GetPRowbyCode("HTBH")
            If CurrentCel > -1 Then
                FrmMAIN.Grid8.Cell(CurrentCel, 2).Text = RST.Fields("proj_Code").Value.ToString
            End If
            FrmMAIN.Grid8.Refresh()
        Else
            MsgBox("招标文件项目信息不存在！")
            Return False
        End If


        sql = "select * from td_VerInfo"
        If RST.State = 1 Then RST.Close()
        RST.Open(sql, cnn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            ' Both IDs are trimmed before comparing, so padding alone is not a mismatch; any other
            ' difference aborts the import.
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
    ''' Returns the ID of the first td_ManageNode row with the given spec type, or an empty string
    ''' when there is none, which Button_Click treats as a missing node. RST is left open for the
    ''' next query to close.
    ''' </summary>
    Public Function GetGuidByAtype(ByVal ASpecType As Integer) As String
        Dim mystring As String
        Dim sql As String
        sql = "select * from td_ManageNode " & _
        " where mano_SpecType= " & ASpecType
        If RST.State = 1 Then RST.Close()
        RST.Open(sql, cnn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If RST.RecordCount > 0 Then
            mystring = RST.Fields("mano_ManageNodeID").Value.ToString
            Return mystring
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Appends two blank rows one level below ALevel, setting only the level tag in column 5.
    ''' </summary>
    Public Sub AddNullRow(ByVal ALevel As Int32)
        With FXMQD.GridM
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
        End With
    End Sub

    ''' <summary>
    ''' Appends one GridM row per budget node under the given management node. Index codes grow by
    ''' three characters per level and sort as text, so a parent such as 001 comes before 001001 and
    ''' 001002 and is added above its children.
    ''' </summary>
    Public Function ImportBudgetNode(ByVal AGuid As String, ByRef AType As Int32) As Boolean
        Dim mylevel As Int32
        Dim RSTBuget As ADODB.Recordset
        RSTBuget = New ADODB.Recordset
        Dim sql As String
        Dim i As Integer
        sql = "select * from td_BudgetNode " & _
        " where buno_ManageNodeID='" & Replace(AGuid, "'", "''") & "'" & _
        " order by buno_IdxCode asc"
        If RSTBuget.State = 1 Then RSTBuget.Close()
        RSTBuget.Open(sql, cnn)
        With FXMQD.GridM
            While RSTBuget.EOF = False
                ' Level is one more than the number of three-character segments: 001 gives 3/3 + 1
                ' = 2 and 001002 gives 6/3 + 1 = 3.
                mylevel = Int(RSTBuget.Fields("buno_IdxCode").Value.ToString.Length / 3) + 1
                '增加一行
                .AddItem("", True)
                ' The top two index codes are keyed by the management node ID rather than their
                ' own budget node ID; 001 gets AType and 002 gets type 6, and other rows get no
                ' type tag here.
                If RSTBuget.Fields("buno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = RSTBuget.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = AType '类型
                ElseIf RSTBuget.Fields("buno_IdxCode").Value.ToString = "002" Then
                    .Cell(.Rows - 1, 1).Tag = RSTBuget.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = 6 '类型
                Else
                    .Cell(.Rows - 1, 1).Tag = RSTBuget.Fields("buno_BudgetNodeID").Value.ToString
                End If
                ' The serial tag is the row count after AddItem, one more than the row index: the
                ' first row appended below row 1 sits at index 2 and gets 3.
                .Cell(.Rows - 1, 2).Tag = .Rows '序号
                .Cell(.Rows - 1, 5).Tag = mylevel '级别
                .Cell(.Rows - 1, 10).Tag = "True" '编辑
                .Cell(.Rows - 1, 20).Tag = 1 '计算项
                .Cell(.Rows - 1, 22).Tag = 1 '锁定
                .Cell(.Rows - 1, 3).Text = RSTBuget.Fields("buno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = RSTBuget.Fields("buno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RSTBuget.Fields("buno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = RSTBuget.Fields("buno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = RSTBuget.Fields("buno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = RSTBuget.Fields("buno_JobContent").Value.ToString
                ' Only type 2 rows carry an amount; a null leaves the cell blank, and Val
                ' normalises the number, so 12.50 shows as 12.5.
                Select Case RSTBuget.Fields("buno_Type").Value.ToString  '20083-8添加分部合计直接输入单位造价
                    Case "2"
                        .Cell(.Rows - 1, 12).Text = If(IsDBNull(RSTBuget.Fields("buno_Amount").Value), "", CStr(Val(RSTBuget.Fields("buno_Amount").Value)))
                End Select
                ' Budget type 1 marks a provisional-price row; its two limit prices are copied
                ' only when present and non-zero, since Val of zero or non-numeric text is 0 and
                ' tests as False.
                If RSTBuget.Fields("buno_BudgetType").Value.ToString = "1" Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    If IsDBNull(RSTBuget.Fields("buno_BidPriceHyder").Value) Then
                    ElseIf Val(RSTBuget.Fields("buno_BidPriceHyder").Value) Then
                        .Cell(.Rows - 1, 15).Text = RSTBuget.Fields("buno_BidPriceHyder").Value.ToString
                    Else
                    End If

                    If IsDBNull(RSTBuget.Fields("buno_EquPriceHyder").Value) Then
                    ElseIf Val(RSTBuget.Fields("buno_EquPriceHyder").Value) Then
                        .Cell(.Rows - 1, 16).Text = RSTBuget.Fields("buno_EquPriceHyder").Value.ToString
                    End If
                End If
                .Cell(.Rows - 1, 20).Text = RSTBuget.Fields("buno_Memo").Value.ToString
                .Cell(.Rows - 1, 48).Text = RSTBuget.Fields("buno_PonitBill").Value.ToString
                RSTBuget.MoveNext()
            End While
            RSTBuget.Close()
        End With
        Return True
    End Function

    ''' <summary>
    ''' Follows ImportBudgetNode over td_MeasuresNode, without a management node filter. The 001 row
    ''' gets a freshly generated upper-case GUID and type 4, while other rows keep their own IDs and
    ''' take their type tag from meno_BudgetType.
    ''' </summary>
    Public Function ImportMeasuresNode() As Boolean
        Dim mylevel As Int32
        Dim RSTBuget As ADODB.Recordset
        RSTBuget = New ADODB.Recordset
        Dim sql As String
        Dim i As Integer
        sql = "select * from td_MeasuresNode  " & _
        " order by meno_IdxCode asc"
        If RSTBuget.State = 1 Then RSTBuget.Close()
        RSTBuget.Open(sql, cnn)
        With FXMQD.GridM
            While RSTBuget.EOF = False
                mylevel = Int(RSTBuget.Fields("meno_IdxCode").Value.ToString.Length / 3) + 1
                '增加一行
                .AddItem("", True)
                If RSTBuget.Fields("meno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = Guid.NewGuid.ToString().ToUpper()
                    .Cell(.Rows - 1, 21).Tag = 4 '类型
                Else
                    .Cell(.Rows - 1, 1).Tag = RSTBuget.Fields("meno_MeasuresNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = RSTBuget.Fields("meno_BudgetType").Value.ToString
                End If

                .Cell(.Rows - 1, 2).Tag = .Rows '序号
                .Cell(.Rows - 1, 5).Tag = mylevel '级别
                .Cell(.Rows - 1, 10).Tag = "True" '编辑单价
                ' Column 17's tag holds both limit prices as upper,lower: 120 and 80 give 120,80,
                ' while a zero, blank or non-numeric lower value leaves a trailing comma after
                ' whatever the upper part holds.
                If Val(RSTBuget.Fields("meno_BidPriceHyder").Value.ToString) Then
                    .Cell(.Rows - 1, 17).Tag = RSTBuget.Fields("meno_BidPriceHyder").Value.ToString
                End If
                If Val(RSTBuget.Fields("meno_BidPriceUnder").Value.ToString) Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & RSTBuget.Fields("meno_BidPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If
                .Cell(.Rows - 1, 20).Tag = 1 '计算项
                .Cell(.Rows - 1, 22).Tag = 1 '锁定
                .Cell(.Rows - 1, 3).Text = RSTBuget.Fields("meno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = RSTBuget.Fields("meno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RSTBuget.Fields("meno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = RSTBuget.Fields("meno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = RSTBuget.Fields("meno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = RSTBuget.Fields("meno_JobContent").Value.ToString
                Select Case RSTBuget.Fields("meno_Type").Value.ToString '20083-8
                    Case "2"
                        .Cell(.Rows - 1, 12).Text = If(IsDBNull(RSTBuget.Fields("meno_Amount").Value), "", CStr(Val(RSTBuget.Fields("meno_Amount").Value)))
                End Select
                .Cell(.Rows - 1, 20).Text = RSTBuget.Fields("meno_Memo").Value.ToString
                RSTBuget.MoveNext()
            End While
            RSTBuget.Close()
        End With
        Return True
    End Function

    ''' <summary>
    ''' Appends td_OtherNode rows, skipping the 001 root. Unlike the other loaders the level has no
    ''' +1, so 001001 gives 6/3 = 2. Types 51 and 521 get an extra child formula row, and 522
    ''' computes its own price from audit parameters.
    ''' </summary>
    Public Function ImportOtherNode() As Boolean
        Dim mylevel As Int32
        Dim RSTBuget As ADODB.Recordset
        RSTBuget = New ADODB.Recordset
        Dim sql As String
        Dim i As Integer
        sql = "select * from td_OtherNode  " & _
        " order by otno_IdxCode asc"
        If RSTBuget.State = 1 Then RSTBuget.Close()
        RSTBuget.Open(sql, cnn)
        With FXMQD.GridM
            While RSTBuget.EOF = False
                ' The GoTo jumps to the label on End While, so after MoveNext the loop condition
                ' is tested again without adding a row.
                If RSTBuget.Fields("otno_IdxCode").Value.ToString = "001" Then
                    RSTBuget.MoveNext()
                    GoTo ERR1
                Else
                    mylevel = Int(RSTBuget.Fields("otno_IdxCode").Value.ToString.Length / 3)
                    '增加一行
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Tag = RSTBuget.Fields("otno_OtherNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = Val(RSTBuget.Fields("otno_Type").Value)
                    .Cell(.Rows - 1, 2).Tag = .Rows '序号
                    .Cell(.Rows - 1, 5).Tag = mylevel '级别
                    .Cell(.Rows - 1, 10).Tag = "True" '编辑单价
                    .Cell(.Rows - 1, 20).Tag = 1 '计算项
                    .Cell(.Rows - 1, 22).Tag = 1 '锁定
                    .Cell(.Rows - 1, 3).Text = RSTBuget.Fields("otno_Idx").Value.ToString
                    .Cell(.Rows - 1, 5).Text = RSTBuget.Fields("otno_Code").Value.ToString
                    .Cell(.Rows - 1, 6).Text = RSTBuget.Fields("otno_Name").Value.ToString
                    .Cell(.Rows - 1, 10).Text = RSTBuget.Fields("otno_Unit").Value.ToString
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(RSTBuget.Fields("otno_Amount").Value), "", CStr(Val(RSTBuget.Fields("otno_Amount").Value)))
                    .Cell(.Rows - 1, 15).Text = RSTBuget.Fields("otno_Price").Value.ToString  '20083-8
                    .Cell(.Rows - 1, 17).Text = RSTBuget.Fields("otno_Total").Value.ToString  '20083-8
                    .Cell(.Rows - 1, 20).Text = RSTBuget.Fields("otno_Memo").Value.ToString
                ' The formula rows put the expression text in column 38 and the rate, read through
                ' Getxmxx, in column 15; for 521 a YQXRate of 15 shows as 1.5%.
                Select Case Val(RSTBuget.Fields("otno_Type").Value)
                    Case "51"
                            'SBFHJ1+SBFHJ2+SBFHJ3)*5%
                            .AddItem("", True)
                            .Cell(.Rows - 1, 5).Tag = mylevel + 1
                            .Cell(.Rows - 1, 6).Text = "计算式"
                            .Cell(.Rows - 1, 15).Text = Getxmxx("AQSCRate") & "%"
                            .Cell(.Rows - 1, 38).Text = "YZSFBHJ┆2┊┊"
                    Case "521"
                            .AddItem("", True)
                            .Cell(.Rows - 1, 5).Tag = mylevel + 1
                            .Cell(.Rows - 1, 6).Text = "计算式"
                            .Cell(.Rows - 1, 15).Text = Getxmxx("YQXRate") / 10 & "%"
                            .Cell(.Rows - 1, 38).Text = "SBFHJ+YZSFBHJ┆2┊┊"
                    Case "522"
                            ' Type 522 writes into its own row: AssurePrice × 10000 × ZRXRate /
                            ' 1000, so 2 and 3 give 60. Getxmxx returns strings, so this
                            ' arithmetic relies on implicit conversion.
                            .Cell(.Rows - 1, 15).Text = Getxmxx("AssurePrice") * 10000 * Getxmxx("ZRXRate") / 1000
                End Select
                    RSTBuget.MoveNext()
                End If
ERR1:       End While
            RSTBuget.Close()
        End With
        Return True
    End Function

    ''' <summary>
    ''' Merges td_BasicList into FCLK.GRID1 by code: every existing row whose column 1 equals
    ''' bali_Code is overwritten and locked, so duplicate codes are all updated, and a record with
    ''' no match is appended as a new row.
    ''' </summary>
    Public Function ImportBasicList() As Boolean
        Dim I As Integer
        Dim mybool As Boolean
        Dim RSTBuget As ADODB.Recordset
        RSTBuget = New ADODB.Recordset
        Dim sql As String

        sql = "select * from td_BasicList   "
        If RSTBuget.State = 1 Then RSTBuget.Close()
        RSTBuget.Open(sql, cnn)
        With FCLK.GRID1
            Do While RSTBuget.EOF = False
                mybool = False
                For I = 1 To .Rows - 1
                    If .Cell(I, 1).Text = RSTBuget.Fields("bali_Code").Value.ToString Then
                        .Cell(I, 2).Text = RSTBuget.Fields("bali_Name").Value.ToString
                        .Cell(I, 3).Text = RSTBuget.Fields("bali_Spec").Value.ToString
                        .Cell(I, 4).Text = RSTBuget.Fields("bali_Unit").Value.ToString
                        .Cell(I, 8).Text = RSTBuget.Fields("bali_Price").Value.ToString
                        '20100316添加市场指导价
                        If Val(RSTBuget.Fields("bali_PriceHyder").Value.ToString) Then
                            .Cell(I, 7).Text = RSTBuget.Fields("bali_PriceHyder").Value.ToString
                        End If
                        .Cell(I, GRID_COL("备注")).Text = RSTBuget.Fields("bali_Memo").Value.ToString
                        ' State 2 marks a provisional material; the row is also flagged as a main
                        ' material and stores the source record ID.
                        If RSTBuget.Fields("bali_State").Value.ToString = "2" Then
                            .Cell(I, GRID_COL("暂定材料")).Text = "暂定价材料"
                            .Cell(I, GRID_COL("招标材料GUID")).Text = RSTBuget.Fields("bali_BasicListID").Value.ToString
                            .Cell(I, GRID_COL("主材")).Text = 1
                        End If
                        .Row(I).Locked = True
                        mybool = True
                    End If
                Next
                If mybool = False Then
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Text = RSTBuget.Fields("bali_Code").Value.ToString
                    .Cell(.Rows - 1, 2).Text = RSTBuget.Fields("bali_Name").Value.ToString
                    .Cell(.Rows - 1, 3).Text = RSTBuget.Fields("bali_Spec").Value.ToString
                    .Cell(.Rows - 1, 4).Text = RSTBuget.Fields("bali_Unit").Value.ToString
                    .Cell(.Rows - 1, 8).Text = RSTBuget.Fields("bali_Price").Value.ToString
                    '20100316添加市场指导价
                    If Val(RSTBuget.Fields("bali_PriceHyder").Value.ToString) Then
                        .Cell(I, 7).Text = RSTBuget.Fields("bali_PriceHyder").Value.ToString
                    End If
                    .Cell(.Rows - 1, GRID_COL("备注")).Text = RSTBuget.Fields("bali_Memo").Value.ToString
                    If RSTBuget.Fields("bali_State").Value.ToString = "2" Then
                        .Cell(.Rows - 1, GRID_COL("暂定材料")).Text = "暂定价材料"
                        .Cell(.Rows - 1, GRID_COL("招标材料GUID")).Text = RSTBuget.Fields("bali_BasicListID").Value.ToString
                        .Cell(.Rows - 1, GRID_COL("主材")).Text = 1
                    End If
                    .Row(I).Locked = True
                End If
                RSTBuget.MoveNext()
            Loop
            .AutoRedraw = True
            .Refresh()
        End With
        RSTBuget.Close()
        Return True
    End Function


    ''' <summary>
    ''' Returns aupa_ParaValue for a parameter name, doubling any single quotes in it. On Error
    ''' Resume Next means a missing parameter or failed query returns Nothing instead of raising,
    ''' and RST stays open for the next query.
    ''' </summary>
    Public Function Getxmxx(ByVal ASpecType As String) As String
        On Error Resume Next
        Dim sql As String
        sql = "select * from td_AuditPara " & _
        " where aupa_ParaName= '" & Replace(ASpecType, "'", "''") & "'"
        If RST.State = 1 Then RST.Close()
        RST.Open(sql, cnn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Return RST.Fields("aupa_ParaValue").Value
    End Function
    ''' <summary>
    ''' Fills three rows of GridZB column 3 from the same parameters as the 51, 521 and 522 formula
    ''' rows; AssurePrice × 10000 × ZRXRate / 100 / 10 equals the /1000 form used in
    ''' ImportOtherNode.
    ''' </summary>
    Public Sub xmxx()
        With FrmMAIN.GridZB
            .Cell(1, 3).Text = Getxmxx("AQSCRate") & "%"
            .Cell(2, 3).Text = Getxmxx("YQXRate") / 10 & "%"
            .Cell(3, 3).Text = Getxmxx("AssurePrice") * 10000 * Getxmxx("ZRXRate") / 100 / 10
        End With
    End Sub

    ''' <summary>
    ''' Copies the Proj_Memo field of the first td_Project row into the main form's rich text box.
    ''' </summary>
    Public Function Getzbbzsm() As String
        Dim mystring As String
        On Error Resume Next
        Dim sql As String
        sql = "select * from td_Project "
        If RST.State = 1 Then RST.Close()
        RST.Open(sql, cnn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        ' If the project row is missing or the query fails, the error is skipped and the text box keeps its
        ' previous text.
        FrmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value.ToString
    End Function
End Class
