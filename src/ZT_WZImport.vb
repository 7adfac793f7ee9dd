' Imports a tender file into the bill, material and project-info grids. Button_Click copies the
' chosen file to ZT_TempPath and calls connectdatebase. ImportTenderFile then checks the project,
' version and area, and the remaining Import methods append rows to FXMQD.GridM, FCLK.GRID1 and
' frmMAIN's grids in a fixed order. Most queries share the module-level recordset RST on
' connection CNN and close it first if it is still open. The row-loop imports use a local
' Recordset, so they do not disturb RST. mysuccess collects failures and decides whether the grids
' are locked and the form is closed.
Imports FlexCell
Imports ADODB
Public Class ZT_WZImport
    ''' <summary>
    ''' Set to True at the start of each click; only the missing-node branches in Button_Click and
    ''' ImportManageNode set it to False, and the other imports never change it.
    ''' </summary>
    Private mysuccess As Boolean
    ''' <summary>
    ''' Runs every import step in order while moving the progress bar from 0 to 100; a failed step
    ''' only clears mysuccess, so the later steps still run.
    ''' </summary>
    Public Sub Button_Click()
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        ' A blank or whitespace-only path returns focus to the text box and stops before anything
        ' is copied or connected.
        If Trim(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()

            Exit Sub
        End If
        Dim txtFilePath, ABid As String

        txtFilePath = Tenderfrm.TextBox1.Text
        mysuccess = True
        initPath()
        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' The temporary copy is deleted on both exits, the early one after a failed
        ' ImportTenderFile and the normal one at the end.
        FileCopy(txtFilePath, ZT_TempPath)

        connectdatebase()
        ' These three flags are held in one state during the import and flipped back both on the
        ' early exit and after the first XMQDJLS call.
        YNCX = False
        cxjsing = True
        YNsrdeh = False
        Tenderfrm.Label2.Text = "正在导入项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 20

        ' The import stops here on a missing project, missing version info or an area mismatch,
        ' before the bill is cut.
        If Not ImportTenderFile() Then
            YNCX = True
            cxjsing = False
            YNsrdeh = True
            Closeconnectdatebase()
            My.Computer.FileSystem.DeleteFile(ZT_TempPath)
            Exit Sub
        End If
        ' Setting Rows to 2 leaves row 0 and a single data row 1, which ImportManageNode tags;
        ' every later import appends below it. Redraw stays off until the rows are all added.
        FXMQD.GridM.AutoRedraw = False
        FXMQD.GridM.Rows = 2
        ImportManageNode()

        '导入永久工程预算清单-建设工程
        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."

        ' The sections are appended in spec-type order 1, 2, 11. A missing node shows a message
        ' and marks failure, but the next section is still imported.
        ABid = GetGuidByAtype(1)
        If ABid <> "" Then
            ImportBudgetNode(ABid, 1)
        Else
            MsgBox("建设工程管理节点不存在！")
            mysuccess = False
        End If

        '导入永久工程预算清单-机电设备及安装工程
        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 30
        ABid = GetGuidByAtype(2)
        If ABid <> "" Then
            ImportBudgetNode(ABid, 2)
        Else
            MsgBox("机电设备及安装工程管理节点不存在！")
            mysuccess = False
        End If
        '导入永久工程预算清单-金属结构设备及安装工程
        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 40
        ABid = GetGuidByAtype(11)
        If ABid <> "" Then
            ImportBudgetNode(ABid, 11)
        Else
            MsgBox("金属结构设备及安装工程管理节点不存在！")
            mysuccess = False
        End If
        '临时建筑工程清单
        Tenderfrm.Label2.Text = "正在导入施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 50
        ' The Boolean results of these imports are not checked here; only mysuccess decides the
        ' outcome.
        ImportMeasuresNode()
        '导入其他项目清单表
        Tenderfrm.Label2.Text = "正在导入其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 60
        ImportOtherNode()
        '导入其他分析费表（指定分析）
        Tenderfrm.Label2.Text = "正在导入招标指定分析费用项表..."
        ImportOtherCost()

        '导入招标主材
        Tenderfrm.Label2.Text = "正在导入招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 70
        ImportBasicList()
        xmxx()
        Getzbbzsm()
        Tenderfrm.ProgressBar1.Value = 80
        ' XMQDJLS runs once with the import flags still set and once after they are restored,
        ' followed by Jllevel.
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
        ' On success the grid and project info are locked, myAL and myhf are cleared and the form
        ' is closed. On failure the form stays open. The connection is closed and the temp file
        ' deleted either way.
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
    ''' Tags row 1 with the first node of mano_Type 1: column 1 holds its ID, and columns 20 and 22
    ''' hold 1, as every imported row does. It always returns True, so a missing node is reported
    ''' only through mysuccess.
    ''' </summary>
    Public Function ImportManageNode() As Boolean
        Dim MySql As String
        Dim row As Integer
        MySql = "select * from td_ManageNode  where mano_Type=1"
        If RST.State = 1 Then
            RST.Close()
        End If
        ' Cursor type 3 is adOpenStatic and lock type 1 is adLockReadOnly; a static cursor gives
        ' the real RecordCount that the > 0 test relies on.
        RST.Open(MySql, CNN, 3, 1)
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
    ''' Runs three checks in order: version, project, area. A missing TenderFile row only leaves
    ''' ZT_ZBVersion unchanged. A missing project, a missing version-info row or an area mismatch
    ''' returns False.
    ''' </summary>
    Public Function ImportTenderFile() As Boolean

        Dim MySql As String
        Dim row As Integer
        MySql = "select * from TenderFile  "
        ' RST may still be open from an earlier query, and ADO raises an error when Open is called
        ' on an open recordset, so it is closed first.
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(MySql, CNN, 3, 1)
        If RST.RecordCount > 0 Then

            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString

        End If
        RST.Close()

        MySql = "select * from td_Project"
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(MySql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString
            ' GetPRowbyCode is treated as returning -1 when the code has no row, so each write
            ' happens only when the row exists. The project name is locked but the contract code
            ' stays editable.
            row = GetPRowbyCode("GCMC")

            If row > -1 Then
                frmMAIN.Grid8.Cell(row, 2).Text = RST.Fields("proj_Name").Value.ToString
                frmMAIN.Grid8.Cell(row, 2).Locked = True
            End If
            row = GetPRowbyCode("HTBH")
            If row > -1 Then
                frmMAIN.Grid8.Cell(row, 2).Text = RST.Fields("proj_Code").Value.ToString
            End If

            frmMAIN.Grid8.Refresh()
        Else
            MsgBox("招标文件项目信息不存在！")
            Return False
        End If

        MySql = "select * from td_VerInfo"
        If RST.State = 1 Then
            RST.Close()
        End If
        RST.Open(MySql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ' Both sides are trimmed, so "12 " and "12" count as the same area. The message shows
            ' both IDs so the mismatch can be seen.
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
    ''' Returns the ID of the first management node with this spec type, or "" when there is none.
    ''' The integer is concatenated unquoted, and RST is left open for the next caller to close.
    ''' </summary>
    Public Function GetGuidByAtype(ByVal ASpecType As Integer) As String
        Dim MySql As String
        MySql = "select * from td_ManageNode  where mano_SpecType= " & ASpecType

        If RST.State = 1 Then
            RST.Close()
        End If

        RST.Open(MySql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            Return RST.Fields("mano_ManageNodeID").Value.ToString
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Appends two blank rows, each tagged one level below ALevel in column 5; for example, ALevel
    ''' 2 gives two rows tagged 3.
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
    ''' Appends one grid row per budget node of the given management node, in buno_IdxCode order. It
    ''' reads through its own forward-only Recordset to EOF.
    ''' </summary>
    Public Function ImportBudgetNode(ByVal AGuid As String, ByRef AType As Integer) As Boolean
        Dim MySql, IdxCode As String
        Dim rs As New Recordset
        Dim IdxCodeLevel As Integer
        MySql = "select * from td_BudgetNode  where buno_ManageNodeID='" & Replace(AGuid, "'", "''") & "' order by buno_IdxCode asc"
        If rs.State = 1 Then
            rs.Close()
        End If
        rs.Open(MySql, CNN)
        Do While Not rs.EOF
            With FXMQD.GridM
                ' Each three characters of IdxCode is one level: "001" gives 3/3+1 = 2 and
                ' "001002" gives 6/3+1 = 3. Int truncates odd lengths, so a length of 4 gives
                ' Int(1.33)+1 = 2.
                IdxCodeLevel = Int(rs.Fields("buno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                ' Codes "001" and "002" are section heads. Their column 1 tag is the management
                ' node ID, and their type tag in column 21 is AType for "001" and 6 for "002". All
                ' other rows carry their own budget node ID.
                If rs.Fields("buno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = rs.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = AType
                ElseIf rs.Fields("buno_IdxCode").Value.ToString = "002" Then
                    .Cell(.Rows - 1, 1).Tag = rs.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = 6
                Else
                    .Cell(.Rows - 1, 1).Tag = rs.Fields("buno_BudgetNodeID").Value.ToString
                End If
                ' Tagged with the row count after AddItem, which is the new row's index plus one;
                ' for example, the fifth data row at index 5 gets 6.
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = IdxCodeLevel
                .Cell(.Rows - 1, 10).Tag = "True"

                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                .Cell(.Rows - 1, 3).Text = rs.Fields("buno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = rs.Fields("buno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = rs.Fields("buno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = rs.Fields("buno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = rs.Fields("buno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = rs.Fields("buno_JobContent").Value.ToString

                ' The quantity is filled only for type "2" rows. DBNull gives an empty cell;
                ' otherwise Val parses the text, so "12.5" gives 12.5 and non-numeric text gives
                ' 0.
                If rs.Fields("buno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = IIf(IsDBNull(rs.Fields("buno_Amount").Value), "", Val(rs.Fields("buno_Amount").Value.ToString))
                End If
                ' BudgetType "1" marks a provisional-price item. Its two prices are copied only
                ' when they are non-null and non-zero, so a zero price leaves the cell blank.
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
    ''' Same row scheme as ImportBudgetNode, applied to td_MeasuresNode. The "001" root gets a
    ''' freshly generated uppercase GUID on every import and type tag 4; other rows take their ID
    ''' and type from the record.
    ''' </summary>
    Public Function ImportMeasuresNode() As Boolean
        Dim MySql, IdxCode As String
        Dim rs As New Recordset
        Dim IdxCodeLevel As Integer
        MySql = "select * from td_MeasuresNode   order by meno_IdxCode asc"

        If rs.State = 1 Then
            rs.Close()
        End If
        rs.Open(MySql, CNN)

        Do While Not rs.EOF
            With FXMQD.GridM
                IdxCodeLevel = Int(rs.Fields("meno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                If rs.Fields("meno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = System.Guid.NewGuid.ToString.ToUpper()
                    .Cell(.Rows - 1, 21).Tag = 4
                Else
                    .Cell(.Rows - 1, 1).Tag = rs.Fields("meno_MeasuresNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = rs.Fields("meno_BudgetType").Value.ToString
                End If
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = IdxCodeLevel
                .Cell(.Rows - 1, 10).Tag = "True"
                ' Column 17's tag collects the upper and lower bid limits as "upper,lower". The
                ' comma is always added, and the lower part is left empty when it is zero.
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
                    .Cell(.Rows - 1, 12).Text = IIf(IsDBNull(rs.Fields("meno_Amount").Value), "", Val(rs.Fields("meno_Amount").Value.ToString))
                End If

                .Cell(.Rows - 1, 20).Text = rs.Fields("meno_Memo").Value.ToString

            End With
            rs.MoveNext()
        Loop

        rs.Close()
        Return True
    End Function

    ''' <summary>
    ''' Appends the other-item nodes but skips the "001" root record. Here the level is length/3
    ''' with no +1, so "001001" gets level 2.
    ''' </summary>
    Public Function ImportOtherNode() As Boolean
        Dim MySql, IdxCode As String
        Dim rs As New Recordset
        Dim IdxCodeLevel As Integer
        MySql = "select * from td_OtherNode   order by otno_IdxCode asc"
        If rs.State = 1 Then
            rs.Close()
        End If
        rs.Open(MySql, CNN)
        Do While Not rs.EOF
            If rs.Fields("otno_IdxCode").Value.ToString = "001" Then
                rs.MoveNext()
                Continue Do
            End If
            With FXMQD.GridM
                IdxCodeLevel = Int(rs.Fields("otno_IdxCode").Value.ToString.Length / 3)
                .AddItem("", True)
                .Cell(.Rows - 1, 1).Tag = rs.Fields("otno_OtherNodeID").Value.ToString
                .Cell(.Rows - 1, 21).Tag = Val(rs.Fields("otno_Type").Value)
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = IdxCodeLevel
                .Cell(.Rows - 1, 10).Tag = "True"
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                .Cell(.Rows - 1, 3).Text = rs.Fields("otno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = rs.Fields("otno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = rs.Fields("otno_Name").Value.ToString
                .Cell(.Rows - 1, 10).Text = rs.Fields("otno_Unit").Value.ToString
                .Cell(.Rows - 1, 12).Text = IIf(IsDBNull(rs.Fields("otno_Amount").Value), "", Val(rs.Fields("otno_Amount").Value.ToString))
                .Cell(.Rows - 1, 15).Text = rs.Fields("otno_Price").Value.ToString
                .Cell(.Rows - 1, 17).Text = rs.Fields("otno_Total").Value.ToString
                .Cell(.Rows - 1, 20).Text = rs.Fields("otno_Memo").Value.ToString
                ' Val returns a Double, and each string case is converted to a number for the
                ' comparison. Type 51 adds a formula child row showing the AQSCRate percentage.
                ' Type 521 adds one showing YQXRate/10, so "5" gives "0.5%". Type 522 sets the
                ' node's own price to AssurePrice*10000*ZRXRate/1000, so 2 and 3 give 60.
                Select Case Val(rs.Fields("otno_Type").Value)
                    Case "51"
                        .AddItem("", True)
                        .Cell(.Rows - 1, 5).Tag = IdxCodeLevel + 1
                        .Cell(.Rows - 1, 6).Text = "计算式"
                        .Cell(.Rows - 1, 15).Text = Getxmxx("AQSCRate") & "%"
                        .Cell(.Rows - 1, 38).Text = "YZSFBHJ┆2┊┊"
                    Case "521"
                        .AddItem("", True)
                        .Cell(.Rows - 1, 5).Tag = IdxCodeLevel + 1
                        .Cell(.Rows - 1, 6).Text = "计算式"
                        .Cell(.Rows - 1, 15).Text = Getxmxx("YQXRate") / 10 & "%"
                        .Cell(.Rows - 1, 38).Text = "SBFHJ+YZSFBHJ┆2┊┊"
                    Case "522"
                        .Cell(.Rows - 1, 15).Text = Getxmxx("AssurePrice") * 10000 * Getxmxx("ZRXRate") / 1000
                End Select
            End With
            rs.MoveNext()
        Loop

        rs.Close()
        Return True
    End Function
    ''' <summary>
    ''' Puts the first td_OtherCost formula into the GCSJ row and locks it. An empty table shows a
    ''' message and returns False, and Button_Click ignores that result.
    ''' </summary>
    Public Function ImportOtherCost() As Boolean
        Dim MySql As String
        Dim row As Integer
        Dim rs As New Recordset
        MySql = "select * from td_OtherCost "
        If rs.State = 1 Then
            rs.Close()
        End If
        rs.Open(MySql, CNN, 3, 1)
        If rs.RecordCount > 0 Then
            row = GetPRowbyCode("GCSJ")
            If row > -1 Then
                frmMAIN.Grid8.Cell(row, 2).Text = rs.Fields("otco_Formula").Value.ToString
                frmMAIN.Grid8.Cell(row, 2).Locked = True
            End If
            frmMAIN.Grid8.Refresh()
            rs.Close()
            Return True
        Else
            MsgBox("招标指定分析费用项表不存在！")
            rs.Close()
            Return False
        End If


    End Function
    ''' <summary>
    ''' Matches each material by code against every grid row from 1 down. Every matching row,
    ''' including duplicates, is overwritten and locked, and a code with no match is appended as a
    ''' new locked row.
    ''' </summary>
    Public Function ImportBasicList() As Boolean
        Dim MySql As String
        Dim row As Integer
        Dim rs As New Recordset
        Dim myrow As Boolean

        MySql = "select * from td_BasicList   "
        If rs.State = 1 Then
            rs.Close()
        End If
        rs.Open(MySql, CNN)
        With FCLK.GRID1
            Do While Not rs.EOF
                myrow = False
                For row = 1 To .Rows - 1
                    If .Cell(row, 1).Text = rs.Fields("bali_Code").Value.ToString Then
                        .Cell(row, 2).Text = rs.Fields("bali_Name").Value.ToString
                        .Cell(row, 3).Text = rs.Fields("bali_Spec").Value.ToString
                        .Cell(row, 4).Text = rs.Fields("bali_Unit").Value.ToString
                        .Cell(row, 8).Text = rs.Fields("bali_Price").Value.ToString
                        If Val(rs.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                            .Cell(row, 7).Text = rs.Fields("bali_PriceHyder").Value.ToString
                        End If
                        .Cell(row, GRID_COL("备注")).Text = rs.Fields("bali_Memo").Value.ToString
                        ' State "2" marks a provisional-price material: it is labelled, keeps its
                        ' tender GUID and is flagged as a main material with 1.
                        If rs.Fields("bali_State").Value.ToString = "2" Then
                            .Cell(row, GRID_COL("暂定材料")).Text = "暂定价材料"
                            .Cell(row, GRID_COL("招标材料GUID")).Text = rs.Fields("bali_BasicListID").Value.ToString
                            .Cell(row, GRID_COL("主材")).Text = 1
                        End If
                        .Row(row).Locked = True
                        myrow = True
                    End If
                Next
                ' After a For loop that found no match, row holds the old .Rows, which is the
                ' index AddItem gives the new row. So while the grid has at least one row, row and
                ' .Rows - 1 name the same row here.
                If Not myrow Then
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Text = rs.Fields("bali_Code").Value.ToString
                    .Cell(.Rows - 1, 2).Text = rs.Fields("bali_Name").Value.ToString
                    .Cell(.Rows - 1, 3).Text = rs.Fields("bali_Spec").Value.ToString
                    .Cell(.Rows - 1, 4).Text = rs.Fields("bali_Unit").Value.ToString
                    .Cell(.Rows - 1, 8).Text = rs.Fields("bali_Price").Value.ToString
                    If Val(rs.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                        .Cell(row, 7).Text = rs.Fields("bali_PriceHyder").Value.ToString
                    End If
                    .Cell(.Rows - 1, GRID_COL("备注")).Text = rs.Fields("bali_Memo").Value.ToString
                    If rs.Fields("bali_State").Value.ToString = "2" Then
                        .Cell(.Rows - 1, GRID_COL("暂定材料")).Text = "暂定价材料"
                        .Cell(.Rows - 1, GRID_COL("招标材料GUID")).Text = rs.Fields("bali_BasicListID").Value.ToString
                        .Cell(.Rows - 1, GRID_COL("主材")).Text = 1
                    End If
                    .Row(row).Locked = True
                End If
                rs.MoveNext()
            Loop

            .AutoRedraw = True
            .Refresh()

        End With

        rs.Close()
        Return True
    End Function
    ''' <summary>
    ''' Returns the aupa_ParaValue of the named parameter, with quotes in the name doubled. If the
    ''' row is missing or the value cannot convert, On Error Resume Next skips the Return and the
    ''' function yields Nothing. RST is left open.
    ''' </summary>
    Public Function Getxmxx(ByVal ASpecType As String) As String
        On Error Resume Next
        Dim MySql As String

        MySql = "select * from td_AuditPara  where aupa_ParaName= '" & Replace(ASpecType, "'", "''") & "'"

        If RST.State = 1 Then
            RST.Close()
        End If

        RST.Open(MySql, CNN, 3, 1)

        Return RST.Fields("aupa_ParaValue").Value

    End Function
    ''' <summary>
    ''' Writes the three tender rates into column 3 of GridZB using the same formulas as
    ''' ImportOtherNode. The third row is AssurePrice*10000*ZRXRate/100/10, so 2 and 3 give 60.
    ''' Because the results are divided and multiplied, they rely on implicit numeric conversion.
    ''' </summary>
    Public Sub xmxx()
        Dim mygrid As Grid
        mygrid = frmMAIN.GridZB
        mygrid.Cell(1, 3).Text = Getxmxx("AQSCRate") & "%"
        mygrid.Cell(2, 3).Text = Getxmxx("YQXRate") / 10 & "%"
        mygrid.Cell(3, 3).Text = Getxmxx("AssurePrice") * 10000 * Getxmxx("ZRXRate") / 100 / 10
        mygrid = Nothing
    End Sub

    ''' <summary>
    ''' Copies the project memo into the text box. A missing row is ignored by On
    ''' Error Resume Next, and nothing is returned.
    ''' </summary>
    Public Function Getzbbzsm() As String
        On Error Resume Next
        Dim MySql As String
        MySql = "select * from td_Project "
        If RST.State = 1 Then
            RST.Close()
        End If

        RST.Open(MySql, CNN, 3, 1)
        ' Only the first td_Project row is used; ImportTenderFile has already required at least
        ' one.
        frmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value.ToString

    End Function

End Class
