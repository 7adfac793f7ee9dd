' Imports a tender file into the application's grids. Button_Click drives the whole import: it
' copies the chosen file to ZT_TempPath, opens the connection, and stops early only if
' ImportTenderFile rejects the project or version data. Otherwise it appends rows to FXMQD.GridM
' in a fixed order (management node, three budget specialties, measures, other items), fills
' FCLK.GRID1 with materials, then recalculates. The class-level RST and CNN are shared by most
' methods and each re-closes RST before reopening it. Non-fatal problems only clear mysuccess,
' which decides at the end whether the grids are locked and the form closed.
Option Strict Off
Option Explicit On
Imports ADODB
Public Class ZT_TZLHImport
    ''' <summary>
    ''' Reset to True at the start of each import and cleared by any missing management node;
    ''' clearing it never stops the remaining steps, it only switches the final branch to the
    ''' failure message.
    ''' </summary>
    Private mysuccess As Boolean
    Public Sub Button_Click()
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""


        ' A blank path puts focus back on the text box and returns before any file is copied or
        ' the connection is opened.
        If Trim(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If

        Dim ZTfile As String
        ZTfile = Tenderfrm.TextBox1.Text
        mysuccess = True
        initPath()
        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' The copy at ZT_TempPath is deleted on both exit paths below, so every return after this
        ' point must also close the connection and delete it.
        FileCopy(ZTfile, ZT_TempPath)
        connectdatebase()
        ' These three flags are set here for the import and set back to the opposite values on the
        ' early-failure path and again after the first XMQDJLS call.
        YNCX = False
        cxjsing = True
        YNsrdeh = False
        Tenderfrm.Label2.Text = "正在导入项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 20
        ' ImportTenderFile can return while RST is still open, which is why RST's state is checked
        ' before closing. On this path nothing has been added to the grids yet.
        If Not ImportTenderFile() Then
            YNCX = True
            cxjsing = False
            YNsrdeh = True
            If RST.State = 1 Then RST.Close()
            Closeconnectdatebase()
            My.Computer.FileSystem.DeleteFile(ZT_TempPath)
            Exit Sub
        End If
        ' Redraw is suspended during the bulk appends. Resetting Rows to 2 keeps only row 1, which
        ' ImportManageNode then tags, so every later AddItem lands below it in call order.
        FXMQD.GridM.AutoRedraw = False
        FXMQD.GridM.Rows = 2
        ImportManageNode()
        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."
        Dim agui As String
        ' Specialties 1, 2 and 11 are looked up in this order. A missing one shows a message and
        ' clears mysuccess, but the other specialties are still imported.
        agui = GetGuidByAtype(1)
        If agui <> "" Then
            ImportBudgetNode(agui, 1)
        Else
            MsgBox("建设工程管理节点不存在！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 30
        agui = GetGuidByAtype(2)

        If agui <> "" Then
            ImportBudgetNode(agui, 2)
        Else
            MsgBox("机电设备及安装工程管理节点不存在！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 40
        agui = GetGuidByAtype(11)
        If agui <> "" Then
            ImportBudgetNode(agui, 11)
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
        ' XMQDJLS runs once with the import flags still set and once after they are restored.
        ' Jllevel follows both calls.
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
        ' Only a fully successful run locks the grid and project info, clears myAL and myhf, and
        ' closes the form. On failure the imported rows stay in the grid and the form stays open.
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
        Closeconnectdatebase()
        My.Computer.FileSystem.DeleteFile(ZT_TempPath)
    End Sub

    ''' <summary>
    ''' Writes the mano_Type=1 node ID into the tag of row 1, column 1, and sets the tags of columns
    ''' 20 and 22 to 1. Button_Click must already have reset the grid to two rows.
    ''' </summary>
    Function ImportManageNode() As Boolean
        Dim strsql As String
        ' This always returns True, even when the node is missing. A missing node shows a
        ' message and clears mysuccess.
        strsql = "select * from td_ManageNode  where mano_Type=1"
        If RST.State = 1 Then RST.Close()
        ' In ADO, cursor type 3 is a static cursor and lock type 1 is read-only. A static cursor
        ' reports a real RecordCount, which the RecordCount > 0 tests in this class rely on.
        RST.Open(strsql, CNN, 3, 1)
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
        ImportManageNode = True
    End Function


    ''' <summary>
    ''' Runs three checks in order. A missing TenderFile row is tolerated and leaves ZT_ZBVersion
    ''' unchanged. A missing td_Project row, a missing td_VerInfo row, or an area mismatch returns
    ''' False. A False result makes Button_Click abandon the import before any grid rows are added.
    ''' </summary>
    Function ImportTenderFile() As Boolean
        Dim strsql As String
        Dim lrow As Integer
        strsql = "select * from TenderFile  "
        If RST.State = 1 Then RST.Close()
        RST.Open(strsql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString
        End If
        RST.Close()

        strsql = "select * from td_Project"
        If RST.State = 1 Then RST.Close()
        RST.Open(strsql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString

            ' GetPRowbyCode returns -1 when Grid8 has no row for the code, and that field is then
            ' skipped. The project name cell is locked, but the code cell stays editable.
            lrow = GetPRowbyCode("GCMC")
            If lrow > -1 Then
                FrmMAIN.Grid8.Cell(lrow, 2).Text = RST.Fields("proj_Name").Value.ToString
                FrmMAIN.Grid8.Cell(lrow, 2).Locked = True
            End If

            lrow = GetPRowbyCode("HTBH")
            If lrow > -1 Then
                FrmMAIN.Grid8.Cell(lrow, 2).Text = RST.Fields("proj_Code").Value.ToString
            End If
            FrmMAIN.Grid8.Refresh()
        Else
            MsgBox("招标文件项目信息不存在！")
            Return False
        End If


        strsql = "select * from td_VerInfo"
        If RST.State = 1 Then RST.Close()
        RST.Open(strsql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ' Both sides are trimmed, so a template area " 12" matches a file area "12". Any other
            ' difference rejects the file.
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
    ''' Returns the ID of the first management node with the given specialty type, or "" when none
    ''' exists. Button_Click treats "" as a missing node. RST is left open and closed by the next
    ''' user's state check.
    ''' </summary>
    Function GetGuidByAtype(ASpecType As Integer) As String
        Dim strsql As String
        strsql = "select * from td_ManageNode  where mano_SpecType= " & ASpecType
        If RST.State = 1 Then RST.Close()
        RST.Open(strsql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            Return RST.Fields("mano_ManageNodeID").Value.ToString
        End If
        Return ""

    End Function

    ''' <summary>
    ''' Appends two blank rows whose column-5 tag is one level below ALevel. For example, ALevel 2
    ''' tags both rows with level 3.
    ''' </summary>
    Sub AddNullRow(ALevel As Integer)
        With FXMQD.GridM
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
            .AddItem("", True)
            .Cell(.Rows - 1, 5).Tag = ALevel + 1
        End With


    End Sub

    ''' <summary>
    ''' The local RST shadows the shared one and is opened with default options, so the loop reads
    ''' forward until EOF instead of using RecordCount. Rows are appended in buno_IdxCode order, so
    ''' each child follows its parent.
    ''' </summary>
    Function ImportBudgetNode(AGuid As String, ByRef AType As Integer) As Boolean
        Dim RST As Recordset
        Dim Alevel As Integer
        Dim strsql As String
        RST = New Recordset
        strsql = "select * from td_BudgetNode  where buno_ManageNodeID='" & Replace(AGuid, "'", "''") & "' order by buno_IdxCode asc"
        If RST.State = 1 Then RST.Close()
        RST.Open(strsql, CNN)
        Do While Not RST.EOF

            With FXMQD.GridM
                ' Every three characters of the index code add a level: "001" gives 3/3+1 = 2,
                ' "001002" gives 3. A 5-character code gives Int(1.67)+1 = 2.
                Alevel = Int(RST.Fields("buno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                ' The "001" and "002" rows are tagged with the management node ID instead of their
                ' own budget node ID. "001" carries the specialty type passed in (1, 2 or 11) in
                ' column 21, and "002" always carries 6.
                If RST.Fields("buno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = RST.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = AType
                ElseIf RST.Fields("buno_IdxCode").Value.ToString = "002" Then
                    .Cell(.Rows - 1, 1).Tag = RST.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = 6
                Else
                    .Cell(.Rows - 1, 1).Tag = RST.Fields("buno_BudgetNodeID").Value.ToString
                End If
                ' AddItem has already run, so .Rows is one more than the new row's index. If the
                ' grid held rows 0 and 1, the new row is 2 and gets the tag 3.
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = Alevel
                .Cell(.Rows - 1, 10).Tag = "True"
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                .Cell(.Rows - 1, 3).Text = RST.Fields("buno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = RST.Fields("buno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RST.Fields("buno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = RST.Fields("buno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = RST.Fields("buno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = RST.Fields("buno_JobContent").Value.ToString
                ' Quantities are copied only for buno_Type "2". A null amount becomes blank, and
                ' Val normalises the text, so "12.50" shows as "12.5".
                If RST.Fields("buno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(RST.Fields("buno_Amount").Value), "", CStr(Val(RST.Fields("buno_Amount").Value)))
                End If
                ' Provisional-price rows get the label in column 23. Their two prices are copied
                ' only when non-null and nonzero, so a stored 0 leaves the cell blank. The empty
                ' IsDBNull branches keep Val away from null values.
                If RST.Fields("buno_BudgetType").Value.ToString = "1" Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    If IsDBNull(RST.Fields("buno_BidPriceHyder").Value) Then
                    ElseIf Val(RST.Fields("buno_BidPriceHyder").Value) <> 0 Then
                        .Cell(.Rows - 1, 15).Text = RST.Fields("buno_BidPriceHyder").Value.ToString
                    End If
                    If IsDBNull(RST.Fields("buno_EquPriceHyder").Value) Then
                    ElseIf Val(RST.Fields("buno_EquPriceHyder").Value) <> 0 Then
                        .Cell(.Rows - 1, 16).Text = RST.Fields("buno_EquPriceHyder").Value.ToString
                    End If
                End If

                .Cell(.Rows - 1, 20).Text = RST.Fields("buno_Memo").Value.ToString
                .Cell(.Rows - 1, 48).Text = RST.Fields("buno_PonitBill").Value.ToString
            End With

            RST.MoveNext()
        Loop
        RST.Close()
        Return True

    End Function


    ''' <summary>
    ''' Same row layout as the budget import. The "001" root row has no stored ID here and instead
    ''' gets a newly generated upper-case GUID with type "4". Every other row carries its own ID and
    ''' meno_BudgetType.
    ''' </summary>
    Function ImportMeasuresNode() As Boolean
        Dim RST As Recordset
        Dim Alevel As Integer, strsql As String
        RST = New Recordset
        strsql = "select * from td_MeasuresNode   order by meno_IdxCode asc"
        If RST.State = 1 Then RST.Close()
        RST.Open(strsql, CNN)
        Do While Not RST.EOF

            With FXMQD.GridM
                Alevel = Int(RST.Fields("meno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                If RST.Fields("meno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = Guid.NewGuid.ToString.ToUpper
                    .Cell(.Rows - 1, 21).Tag = "4"
                Else
                    .Cell(.Rows - 1, 1).Tag = RST.Fields("meno_MeasuresNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = RST.Fields("meno_BudgetType").Value.ToString
                End If
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = Alevel
                .Cell(.Rows - 1, 10).Tag = "True"
                ' Column 17's tag becomes an "upper,lower" pair, with either side left empty when
                ' zero. Starting from an empty tag, an upper of 100 and a lower of 0 give "100,",
                ' and an upper of 0 and a lower of 50 give ",50".
                If Val(RST.Fields("meno_BidPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = RST.Fields("meno_BidPriceHyder").Value.ToString
                End If
                If Val(RST.Fields("meno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & RST.Fields("meno_BidPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                .Cell(.Rows - 1, 3).Text = RST.Fields("meno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = RST.Fields("meno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = RST.Fields("meno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = RST.Fields("meno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = RST.Fields("meno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = RST.Fields("meno_JobContent").Value.ToString()
                If RST.Fields("meno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(RST.Fields("meno_Amount").Value), "", CStr(Val(RST.Fields("meno_Amount").Value)))
                End If
                .Cell(.Rows - 1, 20).Text = RST.Fields("meno_Memo").Value.ToString
            End With
            RST.MoveNext()
        Loop
        RST.Close()
        Return True
    End Function

    ''' <summary>
    ''' The "001" root record is skipped. Levels here omit the +1 used for budget and measures rows,
    ''' so "001002" is level 2 rather than 3.
    ''' </summary>
    Function ImportOtherNode() As Boolean
        Dim RST As Recordset
        Dim Alevel As Integer, strsql As String
        RST = New Recordset
        strsql = "select * from td_OtherNode   order by otno_IdxCode asc"
        If RST.State = 1 Then RST.Close()
        RST.Open(strsql, CNN)
        Do While Not RST.EOF
            If RST.Fields("otno_IdxCode").Value.ToString = "001" Then
                RST.MoveNext()
            Else
                With FXMQD.GridM
                    Alevel = Int(RST.Fields("otno_IdxCode").Value.ToString.Length / 3)

                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Tag = RST.Fields("otno_OtherNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = Val(RST.Fields("otno_Type").Value)
                    .Cell(.Rows - 1, 2).Tag = .Rows
                    .Cell(.Rows - 1, 5).Tag = Alevel
                    .Cell(.Rows - 1, 10).Tag = "True"
                    .Cell(.Rows - 1, 20).Tag = 1
                    .Cell(.Rows - 1, 22).Tag = 1
                    .Cell(.Rows - 1, 3).Text = RST.Fields("otno_Idx").Value.ToString
                    .Cell(.Rows - 1, 5).Text = RST.Fields("otno_Code").Value.ToString
                    .Cell(.Rows - 1, 6).Text = RST.Fields("otno_Name").Value.ToString
                    .Cell(.Rows - 1, 10).Text = RST.Fields("otno_Unit").Value.ToString
                    .Cell(.Rows - 1, 12).Text = If(IsDBNull(RST.Fields("otno_Amount").Value), "", CStr(Val(RST.Fields("otno_Amount").Value)))
                    .Cell(.Rows - 1, 15).Text = RST.Fields("otno_Price").Value.ToString
                    .Cell(.Rows - 1, 17).Text = RST.Fields("otno_Total").Value.ToString
                    .Cell(.Rows - 1, 20).Text = RST.Fields("otno_Memo").Value.ToString
                    If RST.Fields("otno_PaySign").Value.ToString = "1" Then
                        .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    End If


                    ' With Option Strict Off, the string cases are converted and compared as
                    ' numbers against Val's result. Types 51 and 521 append a formula child row
                    ' one level deeper, and type 522 writes its amount into the row just added.
                    Select Case Val(RST.Fields("otno_Type").Value)

                        Case "51"
                            .AddItem("", True)
                            .Cell(.Rows - 1, 5).Tag = Alevel + 1
                            .Cell(.Rows - 1, 6).Text = "计算式"
                            .Cell(.Rows - 1, 15).Text = Getxmxx("AQSCRate") & "%"
                            .Cell(.Rows - 1, 38).Text = "YZSFBHJ┆2┊┊"
                        Case "521"
                            .AddItem("", True)
                            .Cell(.Rows - 1, 5).Tag = Alevel + 1
                            .Cell(.Rows - 1, 6).Text = "计算式"
                            ' The stored rate is divided by 10 before display, so a parameter
                            ' value of 15 is shown as "1.5%".
                            .Cell(.Rows - 1, 15).Text = Getxmxx("YQXRate") / 10 & "%"
                            .Cell(.Rows - 1, 38).Text = "SBFHJ+YZSFBHJ┆2┊┊"
                        Case "522"
                            ' Getxmxx returns strings that are converted implicitly for the
                            ' arithmetic. AssurePrice 2 and ZRXRate 3 give 2*10000*3/1000 = 60,
                            ' matching GridZB row 4 in xmxx.
                            .Cell(.Rows - 1, 15).Text = Getxmxx("AssurePrice") * 10000 * Getxmxx("ZRXRate") / 1000
                    End Select

                End With
                ' Both branches advance exactly one record per pass, so every record is visited
                ' once.
                RST.MoveNext()
            End If
        Loop
        RST.Close()
        Return True
    End Function

    ''' <summary>
    ''' For each material record, every GRID1 row whose column-1 code matches is overwritten and
    ''' locked. Only when no row matches is a new row appended, so codes already in the grid are
    ''' never duplicated by this import.
    ''' </summary>
    Function ImportBasicList() As Boolean
        Dim RST As Recordset
        Dim i As Integer, strsql As String, Alreadlocked As Boolean
        RST = New Recordset
        strsql = "select * from td_BasicList   "
        If RST.State = 1 Then RST.Close()
        RST.Open(strsql, CNN)
        With FCLK.GRID1
            Do While Not RST.EOF
                Alreadlocked = False

                For i = 1 To .Rows - 1
                    If .Cell(i, 1).Text = RST.Fields("bali_Code").Value.ToString Then
                        .Cell(i, 2).Text = RST.Fields("bali_Name").Value.ToString
                        .Cell(i, 3).Text = RST.Fields("bali_Spec").Value.ToString
                        .Cell(i, 4).Text = RST.Fields("bali_Unit").Value.ToString
                        .Cell(i, 8).Text = RST.Fields("bali_Price").Value.ToString

                        If Not IsDBNull(RST.Fields("bali_PriceHyder").Value) AndAlso Val(RST.Fields("bali_PriceHyder").Value) <> 0 Then
                            .Cell(i, 7).Text = RST.Fields("bali_PriceHyder").Value.ToString
                        End If
                        .Cell(i, GRID_COL("备注")).Text = RST.Fields("bali_Memo").Value.ToString
                        ' State "2" marks a provisional material: the row is labelled, given the
                        ' material's ID, and flagged as a main material.
                        If RST.Fields("bali_State").Value.ToString = "2" Then
                            .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料"
                            .Cell(i, GRID_COL("招标材料GUID")).Text = RST.Fields("bali_BasicListID").Value.ToString
                            .Cell(i, GRID_COL("主材")).Text = 1
                        End If
                        .Row(i).Locked = True
                        Alreadlocked = True
                    End If
                Next
                If Alreadlocked = False Then
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Text = RST.Fields("bali_Code").Value.ToString
                    .Cell(.Rows - 1, 2).Text = RST.Fields("bali_Name").Value.ToString
                    .Cell(.Rows - 1, 3).Text = RST.Fields("bali_Spec").Value.ToString
                    .Cell(.Rows - 1, 4).Text = RST.Fields("bali_Unit").Value.ToString
                    .Cell(.Rows - 1, 8).Text = RST.Fields("bali_Price").Value.ToString

                    If Not IsDBNull(RST.Fields("bali_PriceHyder").Value) AndAlso Val(RST.Fields("bali_PriceHyder").Value) <> 0 Then
                        ' After the For loop, i equals the row count before AddItem, which is
                        ' exactly the appended row's index. With 5 rows, i ends at 5 and the new
                        ' row is 5, so Cell(i, 7) and Row(i) address the new row.
                        .Cell(i, 7).Text = RST.Fields("bali_PriceHyder").Value.ToString
                    End If
                    .Cell(.Rows - 1, GRID_COL("备注")).Text = RST.Fields("bali_Memo").Value.ToString

                    If RST.Fields("bali_State").Value.ToString = "2" Then
                        .Cell(.Rows - 1, GRID_COL("暂定材料")).Text = "暂定价材料"
                        .Cell(.Rows - 1, GRID_COL("招标材料GUID")).Text = RST.Fields("bali_BasicListID").Value.ToString
                        .Cell(.Rows - 1, GRID_COL("主材")).Text = 1
                    End If
                    .Row(i).Locked = True
                End If

                RST.MoveNext()


            Loop
            .AutoRedraw = True
            .Refresh()
        End With
        RST.Close()
        Return True
    End Function

    ''' <summary>
    ''' Returns the value of the named td_AuditPara parameter. On Error Resume Next means that a
    ''' missing row skips the assignment and returns the String default, Nothing. Callers using
    ''' &amp; then see it as "". It reuses the shared RST and leaves it open.
    ''' </summary>
    Function Getxmxx(ASpecType As String) As String
        On Error Resume Next
        Dim strsql As String
        strsql = "select * from td_AuditPara  where aupa_ParaName= '" & Replace(ASpecType, "'", "''") & "'"
        If RST.State = 1 Then RST.Close()
        RST.Open(strsql, CNN, 3, 1)
        Getxmxx = RST.Fields("aupa_ParaValue").Value
    End Function


    ''' <summary>
    ''' Fills rows 1 to 4 of column 3 in GridZB. Row 4's /100/10 equals the /1000 used for type 522
    ''' in ImportOtherNode, so both places show the same amount.
    ''' </summary>
    Sub xmxx()
        With FrmMAIN.GridZB
            .Cell(1, 3).Text = Getxmxx("BidPriceBudg")
            .Cell(2, 3).Text = Getxmxx("AQSCRate") & "%"
            .Cell(3, 3).Text = Getxmxx("YQXRate") / 10 & "%"
            .Cell(4, 3).Text = Getxmxx("AssurePrice") * 10000 * Getxmxx("ZRXRate") / 100 / 10

        End With

    End Sub


    ''' <summary>
    ''' Copies the project memo into the rich text box. Button_Click calls it after xmxx, reusing
    ''' the shared RST.
    ''' </summary>
    Function Getzbbzsm() As String
        ' If there is no project row, the text box keeps its current content
        ' instead of raising.
        On Error Resume Next
        Dim strsql As String
        strsql = "select * from td_Project "
        If RST.State = 1 Then RST.Close()
        RST.Open(strsql, CNN, 3, 1)
        FrmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value.ToString
    End Function


End Class
