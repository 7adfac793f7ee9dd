' Imports a zipped tender package into the pricing workbook. Button_Click unpacks the archive
' named in Tenderfrm's text box, opens the shared connection CNN on it and then calls the Import*
' helpers in a fixed order. Those helpers fill FXMQD.GridM, FCLK.GRID1 and FrmMAIN's grids.
' Several helpers reuse the shared recordset RST, closing it first if open, so they must run one
' at a time. The field mysuccess starts each run as True and is cleared by any step that finds a
' required node missing; at the end it decides whether the grids are locked and the form closed.
' The temporary file at ZT_TempPath is deleted when the tender header check fails and at the end
' of a run, but not when unzipping fails.
Imports System.Management
Public Class ZT_TZYHImport
    ''' <summary>
    ''' Set True at the start of each run and set False by ImportManageNode or by a missing
    ''' specialty node; Button_Click reads it once at the end to choose between locking the grids
    ''' and reporting failure.
    ''' </summary>
    Private mysuccess As Boolean
    '导入中标清单表
    Public Sub Button_Click()
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""

        Dim ZIPFILENAME As String
        Dim TEMPPATH As String
        Dim TBTFILENAME As String
        Dim Temp As String

        ' A blank path only returns focus to the text box; nothing is unzipped or connected.
        If Trim(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        ZIPFILENAME = Tenderfrm.TextBox1.Text
        mysuccess = True
        initPath()

        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' No connection is open yet at this point, so a failed unzip just shows a message and
        ' returns.
        If UnzipZTFile(ZIPFILENAME, ZT_TempPath) = False Then
            MsgBox("解压失败！")
            Exit Sub
        End If
        connectdatebase()

        ' YNCX, cxjsing and YNsrdeh are switched for the import and restored both on the
        ' early-exit path below and after the first XMQDJLS call.
        YNCX = False
        cxjsing = True
        YNsrdeh = False
        Tenderfrm.Label2.Text = "正在导入项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 20
        ' A missing project row or an area mismatch restores the flags, closes the connection and
        ' removes the temporary file before returning; GridM has not been changed yet at this
        ' point.
        If ImportTenderFile() = False Then
            YNCX = True
            cxjsing = False
            YNsrdeh = True
            Closeconnectdatebase()
            My.Computer.FileSystem.DeleteFile(ZT_TempPath)
            Exit Sub
        End If
        ' Setting Rows to 2 keeps rows 0 and 1 and drops the rest, so each import rebuilds the
        ' list from scratch; ImportManageNode then writes its tags into row 1. Redraw stays off
        ' until all sections are appended.
        FXMQD.GridM.AutoRedraw = False
        FXMQD.GridM.Rows = 2
        ImportManageNode()

        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-建设工程..."
        ' Each specialty section is found by its spec type (1, 2 and 11). A missing one shows a
        ' message and marks the run failed, but the remaining sections are still imported.
        Temp = GetGuidByAtype(1)
        If Temp <> "" Then
            ImportBudgetNode(Temp, 1)
        Else
            MsgBox("建设工程管理节点不存在！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 30
        Temp = GetGuidByAtype(2)
        If Temp <> "" Then
            ImportBudgetNode(Temp, 2)
        Else
            MsgBox("机电设备及安装工程管理节点不存在！")
            mysuccess = False
        End If
        Tenderfrm.Label2.Text = "正在导入永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 40
        Temp = GetGuidByAtype(11)
        If Temp <> "" Then
            ImportBudgetNode(Temp, 11)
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
        ' XMQDJLS runs twice: once while the import flags are still set and again after they are
        ' restored.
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
        ' Only a successful run locks the grid and project info, clears myAL and myhf,
        ' recalculates and closes Tenderfrm. On failure the form stays open and the rows already
        ' appended remain in GridM.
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

        ' Reached on both outcomes, so the connection is closed and the temporary file deleted
        ' even after a failed import.
        Closeconnectdatebase()
        My.Computer.FileSystem.DeleteFile(ZT_TempPath)
    End Sub
    ''' <summary>
    ''' Takes the first td_ManageNode row with mano_Type 1 and stores its ID in the Tag of row 1,
    ''' column 1. Columns 20 and 22 get the same Tag of 1 that every imported row receives.
    ''' </summary>
    Public Function ImportManageNode() As Boolean
        Dim strsql As String
        Dim TempNodeGuid As String
        strsql = "select * from td_ManageNode  where mano_Type=1"
        If RST.State = 1 Then RST.Close()
        ' Cursor type 3 and lock type 1 are ADO's static and read-only options; a static cursor is
        ' what gives RecordCount a usable value for the emptiness check.
        RST.Open(strsql, CNN, 3, 1)
        ' Only the first row of type 1 is used. If none is found, a message is shown, the import is
        ' marked failed and True is still returned.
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
    ''' Reads the package version into ZT_ZBVersion and the project row into ZT_PGuid and three
    ''' header cells of FrmMAIN.Grid8. Returns False when there is no project row, or when its
    ''' trimmed proj_Area differs from the trimmed ZT_AreaID.
    ''' </summary>
    Public Function ImportTenderFile() As Boolean
        Dim strsql As String
        Dim TempNodeGuid As String
        Dim mxh As Integer

        strsql = "select * from TenderFile  "
        If RST.State = 1 Then RST.Close()
        RST.Open(strsql, CNN, 3, 1)
        ' An empty TenderFile table leaves ZT_ZBVersion at whatever value it already had.
        If RST.RecordCount > 0 Then
            ZT_ZBVersion = RST.Fields("FileVersion").Value.ToString
        End If
        RST.Close()
        strsql = "select * from td_Project  "
        If RST.State = 1 Then RST.Close()
        RST.Open(strsql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            ZT_PGuid = RST.Fields("proj_ProjectID").Value.ToString
            ' A negative row from GetPRowbyCode means the code is absent from Grid8, and that
            ' field is skipped. The GCSJ and GCMC cells are locked after filling, while the HTBH
            ' cell stays editable.
            mxh = GetPRowbyCode("GCSJ")
            If mxh > -1 Then
                FrmMAIN.Grid8.Cell(mxh, 2).Text = RST.Fields("Proj_GRTotal").Value.ToString
                FrmMAIN.Grid8.Cell(mxh, 2).Locked = True
            End If
            mxh = GetPRowbyCode("GCMC")
            If mxh > -1 Then
                FrmMAIN.Grid8.Cell(mxh, 2).Text = RST.Fields("proj_Name").Value.ToString
                FrmMAIN.Grid8.Cell(mxh, 2).Locked = True
            End If
            mxh = GetPRowbyCode("HTBH")
            If mxh > -1 Then
                FrmMAIN.Grid8.Cell(mxh, 2).Text = RST.Fields("proj_Code").Value.ToString
            End If

            FrmMAIN.Grid8.Refresh()
            ' The area check runs after Grid8 has been written, so a mismatch still leaves the
            ' header cells filled and locked.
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
    ''' Returns the ID from the first td_ManageNode row with the given mano_SpecType, or an empty
    ''' string if there is none. RST is left open, and the next helper to use it closes it first.
    ''' </summary>
    Public Function GetGuidByAtype(ByVal ASpecType As Integer) As String
        Dim strsql As String
        Dim TempNodeGuid As String
        strsql = "select * from td_ManageNode  where mano_SpecType= " & ASpecType
        If RST.State = 1 Then RST.Close()
        RST.Open(strsql, CNN, 3, 1)
        If RST.RecordCount > 0 Then
            Return RST.Fields("mano_ManageNodeID").Value.ToString
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Appends two blank GridM rows whose column-5 Tag is one level deeper than ALevel.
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
    ''' Appends one GridM row per budget node under the given management node. Ordering by
    ''' buno_IdxCode puts parents before children. The level is the code length divided by 3, plus
    ''' 1: "001" gives 2 and "001002" gives 3.
    ''' </summary>
    Public Function ImportBudgetNode(ByVal AGuid As String, ByRef AType As Integer) As Boolean
        Dim rec As New ADODB.Recordset
        Dim strsql As String
        Dim TempNodeGuid As String
        Dim TempLevel As Integer
        strsql = "select * from td_BudgetNode  where buno_ManageNodeID='" & Replace(AGuid, "'", "''") & "' order by buno_IdxCode asc"
        If rec.State = 1 Then rec.Close()
        rec.Open(strsql, CNN)
        Do While Not rec.EOF
            With FXMQD.GridM
                TempLevel = Int(rec.Fields("buno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                ' Rows with code "001" and "002" are tagged with the management node ID instead of
                ' their own budget node ID. Only these two rows get a column-21 Tag: AType for
                ' "001" and 6 for "002".
                If rec.Fields("buno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = rec.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = AType
                ElseIf rec.Fields("buno_IdxCode").Value.ToString = "002" Then
                    .Cell(.Rows - 1, 1).Tag = rec.Fields("buno_ManageNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = 6
                Else
                    .Cell(.Rows - 1, 1).Tag = rec.Fields("buno_BudgetNodeID").Value.ToString
                End If
                ' The Tag holds Rows read after AddItem, which is one more than the new row's
                ' index; for example, adding row 5 leaves Rows at 6, so the Tag is 6.
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = TempLevel
                .Cell(.Rows - 1, 10).Tag = "True"
                ' Column 17's Tag is built as a comma list in this order: bid high, bid low,
                ' equipment high, equipment low. A zero or non-numeric value leaves its slot
                ' empty; for example, 120, 0, 0 and 80 give "120,,,80".
                If Val(rec.Fields("buno_BidPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = rec.Fields("buno_BidPriceHyder").Value.ToString
                End If
                If Val(rec.Fields("buno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & rec.Fields("buno_BidPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If
                If Val(rec.Fields("buno_EquPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & rec.Fields("buno_EquPriceHyder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If
                If Val(rec.Fields("buno_EquPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & rec.Fields("buno_EquPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If
                ' Either buno_IsPriceAnalysis = 1 or buno_BudgetType "1" puts the
                ' provisional-price label in column 23. Only the BudgetType case also copies
                ' non-null, nonzero high bid and equipment prices into columns 15 and 16.
                If Val(rec.Fields("buno_IsPriceAnalysis").Value) = 1 Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                End If
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1

                .Cell(.Rows - 1, 3).Text = rec.Fields("buno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = rec.Fields("buno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = rec.Fields("buno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = rec.Fields("buno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = rec.Fields("buno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = rec.Fields("buno_JobContent").Value.ToString
                ' A quantity is written only for buno_Type "2" rows. A null amount gives an empty
                ' cell; otherwise Val makes it numeric, so non-numeric text becomes 0.
                If rec.Fields("buno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = IIf(IsDBNull(rec.Fields("buno_Amount").Value), "", Val(rec.Fields("buno_Amount").Value.ToString))
                End If
                If rec.Fields("buno_BudgetType").Value.ToString = "1" Then
                    .Cell(.Rows - 1, 23).Text = "暂定价项目"
                    If IsDBNull(rec.Fields("buno_BidPriceHyder").Value) Then
                    ElseIf Val(rec.Fields("buno_BidPriceHyder").Value) <> 0 Then
                        .Cell(.Rows - 1, 15).Text = rec.Fields("buno_BidPriceHyder").Value.ToString
                    End If

                    If IsDBNull(rec.Fields("buno_EquPriceHyder").Value) Then
                    ElseIf Val(rec.Fields("buno_EquPriceHyder").Value) <> 0 Then
                        .Cell(.Rows - 1, 16).Text = rec.Fields("buno_EquPriceHyder").Value.ToString
                    End If
                End If
                .Cell(.Rows - 1, 20).Text = rec.Fields("buno_Memo").Value.ToString

            End With
            rec.MoveNext()
        Loop
        rec.Close()
        Return True
    End Function
    ''' <summary>
    ''' Same row-building pattern as ImportBudgetNode, but over the whole td_MeasuresNode table with
    ''' no management-node filter. Here column 17's Tag holds only the bid high and low pair, for
    ''' example "50,30".
    ''' </summary>
    Public Function ImportMeasuresNode() As Boolean
        Dim rec As New ADODB.Recordset
        Dim strsql As String
        Dim TempNodeGuid As String
        Dim TempLevel As Integer
        strsql = "select * from td_MeasuresNode   order by meno_IdxCode asc"
        If rec.State = 1 Then rec.Close()
        rec.Open(strsql, CNN)
        Do While Not rec.EOF
            With FXMQD.GridM
                TempLevel = Int(rec.Fields("meno_IdxCode").Value.ToString.Length / 3) + 1
                .AddItem("", True)
                ' The "001" row gets a freshly generated upper-case GUID and a column-21 Tag of 4
                ' instead of its stored ID.
                If rec.Fields("meno_IdxCode").Value.ToString = "001" Then
                    .Cell(.Rows - 1, 1).Tag = System.Guid.NewGuid().ToString().ToUpper
                    .Cell(.Rows - 1, 21).Tag = 4
                Else
                    .Cell(.Rows - 1, 1).Tag = rec.Fields("meno_MeasuresNodeID").Value.ToString
                End If
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = TempLevel
                .Cell(.Rows - 1, 10).Tag = "True"
                If Val(rec.Fields("meno_BidPriceHyder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = rec.Fields("meno_BidPriceHyder").Value.ToString
                End If
                If Val(rec.Fields("meno_BidPriceUnder").Value.ToString) <> 0 Then
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & "," & rec.Fields("meno_BidPriceUnder").Value.ToString
                Else
                    .Cell(.Rows - 1, 17).Tag = .Cell(.Rows - 1, 17).Tag & ","
                End If
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1

                .Cell(.Rows - 1, 3).Text = rec.Fields("meno_Idx").Value.ToString
                .Cell(.Rows - 1, 5).Text = rec.Fields("meno_Code").Value.ToString
                .Cell(.Rows - 1, 6).Text = rec.Fields("meno_Name").Value.ToString
                .Cell(.Rows - 1, 7).Text = rec.Fields("meno_JobIdentity").Value.ToString
                .Cell(.Rows - 1, 10).Text = rec.Fields("meno_Unit").Value.ToString
                .Cell(.Rows - 1, 19).Text = rec.Fields("meno_JobContent").Value.ToString
                If rec.Fields("meno_Type").Value.ToString = "2" Then
                    .Cell(.Rows - 1, 12).Text = IIf(IsDBNull(rec.Fields("meno_Amount").Value), "", Val(rec.Fields("meno_Amount").Value.ToString))
                End If
                .Cell(.Rows - 1, 20).Text = rec.Fields("meno_Memo").Value.ToString
            End With
            rec.MoveNext()
        Loop
        rec.Close()
        Return True
    End Function
    ''' <summary>
    ''' Appends td_OtherNode rows to GridM, skipping the "001" row. The level here is the code
    ''' length divided by 3 with no +1, so "001002" gives 2. Column 21's Tag holds the numeric
    ''' otno_Type.
    ''' </summary>
    Public Function ImportOtherNode() As Boolean
        Dim rec As New ADODB.Recordset
        Dim strsql As String
        Dim TempNodeGuid As String
        Dim TempLevel As Integer
        strsql = "select * from td_OtherNode   order by otno_IdxCode asc"
        If rec.State = 1 Then rec.Close()
        rec.Open(strsql, CNN)
        Do While Not rec.EOF
            ' MoveNext is called in both branches, so the loop advances whether or not the row is
            ' skipped.
            If rec.Fields("otno_IdxCode").Value.ToString = "001" Then
                rec.MoveNext()
            Else
                With FXMQD.GridM
                    TempLevel = Int(rec.Fields("otno_IdxCode").Value.ToString.Length / 3)
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Tag = rec.Fields("otno_OtherNodeID").Value.ToString
                    .Cell(.Rows - 1, 21).Tag = Val(rec.Fields("otno_Type").Value)
                    .Cell(.Rows - 1, 2).Tag = .Rows
                    .Cell(.Rows - 1, 5).Tag = TempLevel
                    .Cell(.Rows - 1, 10).Tag = "True"

                    .Cell(.Rows - 1, 20).Tag = 1
                    .Cell(.Rows - 1, 22).Tag = 1

                    .Cell(.Rows - 1, 3).Text = rec.Fields("otno_Idx").Value.ToString
                    .Cell(.Rows - 1, 5).Text = rec.Fields("otno_Code").Value.ToString
                    .Cell(.Rows - 1, 6).Text = rec.Fields("otno_Name").Value.ToString
                    .Cell(.Rows - 1, 10).Text = rec.Fields("otno_Unit").Value.ToString
                    .Cell(.Rows - 1, 12).Text = IIf(IsDBNull(rec.Fields("otno_Amount").Value), "", Val(rec.Fields("otno_Amount").Value.ToString))
                    ' For type 2 the price is run through Val, so null or text becomes 0; for
                    ' other types it is copied as text.
                    If Val(rec.Fields("otno_Type").Value) = 2 Then
                        .Cell(.Rows - 1, 15).Text = Val(rec.Fields("otno_Price").Value.ToString)
                    Else
                        .Cell(.Rows - 1, 15).Text = rec.Fields("otno_Price").Value.ToString
                    End If
                    .Cell(.Rows - 1, 17).Text = rec.Fields("otno_Total").Value.ToString
                    .Cell(.Rows - 1, 20).Text = rec.Fields("otno_Memo").Value.ToString

                    ' For type 522 the price is replaced with AssurePrice × 10000 × ZRXRate / 1000
                    ' from td_AuditPara; for example, 5 and 2 give 100. These lookups use RST, so
                    ' they do not disturb rec.
                    Select Case Val(rec.Fields("otno_Type").Value)
                        Case "522"
                            .Cell(.Rows - 1, 15).Text = Getxmxx("AssurePrice") * 10000 * Getxmxx("ZRXRate") / 1000
                    End Select
                End With
                rec.MoveNext()
            End If

        Loop
        rec.Close()
        Return True
    End Function

    ''' <summary>
    ''' For each td_BasicList row, every FCLK.GRID1 row whose column 1 equals bali_Code is
    ''' overwritten and locked, and a new row is appended when nothing matches. The whole grid is
    ''' scanned for each record, so duplicate codes in the grid are all updated.
    ''' </summary>
    Public Function ImportBasicList() As Boolean
        Dim rec As New ADODB.Recordset
        Dim strsql As String
        Dim TempLevel As Integer
        Dim i, mxh As Integer
        Dim rc As Boolean
        strsql = "select * from td_BasicList   "
        If rec.State = 1 Then rec.Close()
        rec.Open(strsql, CNN)

        With FCLK.GRID1
            Do While Not rec.EOF
                rc = False
                For i = 1 To .Rows - 1
                    If .Cell(i, 1).Text = rec.Fields("bali_Code").Value.ToString Then
                        .Cell(i, 2).Text = rec.Fields("bali_Name").Value.ToString
                        .Cell(i, 3).Text = rec.Fields("bali_Spec").Value.ToString
                        .Cell(i, 4).Text = rec.Fields("bali_Unit").Value.ToString
                        .Cell(i, 8).Text = rec.Fields("bali_Price").Value.ToString
                        ' The high price goes into column 7 only when it is nonzero, so an
                        ' existing value is kept otherwise.
                        If Val(rec.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                            .Cell(i, 7).Text = rec.Fields("bali_PriceHyder").Value.ToString
                        End If

                        .Cell(i, GRID_COL("备注")).Text = rec.Fields("bali_Memo").Value.ToString
                        ' State "2" marks the material as provisional, records its list ID and
                        ' sets the main-material column to 1. These columns are located by header
                        ' text through GRID_COL.
                        If rec.Fields("bali_State").Value.ToString = "2" Then
                            .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料"
                            .Cell(i, GRID_COL("招标材料GUID")).Text = rec.Fields("bali_BasicListID").Value.ToString
                            .Cell(i, GRID_COL("主材")).Text = 1
                        End If

                        .Row(i).Locked = True '###
                        rc = True
                    End If
                Next
                If rc = False Then
                    .AddItem("", True)
                    .Cell(.Rows - 1, 1).Text = rec.Fields("bali_Code").Value.ToString
                    .Cell(.Rows - 1, 2).Text = rec.Fields("bali_Name").Value.ToString
                    .Cell(.Rows - 1, 3).Text = rec.Fields("bali_Spec").Value.ToString
                    .Cell(.Rows - 1, 4).Text = rec.Fields("bali_Unit").Value.ToString
                    .Cell(.Rows - 1, 8).Text = rec.Fields("bali_Price").Value.ToString
                    If Val(rec.Fields("bali_PriceHyder").Value.ToString) <> 0 Then
                        .Cell(i, 7).Text = rec.Fields("bali_PriceHyder").Value.ToString
                    End If


                    .Cell(.Rows - 1, GRID_COL("备注")).Text = rec.Fields("bali_Memo").Value.ToString
                    If rec.Fields("bali_State").Value.ToString = "2" Then
                        .Cell(.Rows - 1, GRID_COL("暂定材料")).Text = "暂定价材料"
                        .Cell(.Rows - 1, GRID_COL("招标材料GUID")).Text = rec.Fields("bali_BasicListID").Value.ToString
                        .Cell(.Rows - 1, GRID_COL("主材")).Text = 1
                    End If
                    .Row(i).Locked = True '###
                End If
                rec.MoveNext()
            Loop
            ' The grid is redrawn once, after all records are processed.
            .AutoRedraw = True
            .Refresh()
        End With
        rec.Close()
        Return True

    End Function
    ''' <summary>
    ''' Returns aupa_ParaValue for the named td_AuditPara parameter. Because of Resume Next, an
    ''' error such as having no matching row is passed over, and the function then returns Nothing.
    ''' RST is left open.
    ''' </summary>
    Public Function Getxmxx(ByVal ASpecType As String) As String
        On Error Resume Next
        '获得AssurePrice：           保证金金额；万元
        'ZRXRate：                  增容系数；
        'AQSCRate：                  安全生产费率；%
        'LimitPriceHigh：           最高限价; 元
        'YQXRate：                   预期系数
        'BlockUpperLimit：          包量上限
        'BlockLowerLimit：          包量下限
        Dim strsql As String
        strsql = "select * from td_AuditPara  where aupa_ParaName= '" & Replace(ASpecType, "'", "''") & "'"
        If RST.State = 1 Then RST.Close()
        RST.Open(strsql, CNN, 3, 1)
        Return RST.Fields("aupa_ParaValue").Value
    End Function
    ''' <summary>
    ''' Writes six audit parameters into column 3 of FrmMAIN.GridZB, each fetched by its own query.
    ''' Row 2 holds the upper limit and row 3 the lower limit. YQXRate is divided by 10 before "%"
    ''' is appended, so 50 shows as "5%".
    ''' </summary>
    Public Sub xmxx()
        With FrmMAIN.GridZB
            .Cell(1, 3).Text = Getxmxx("LimitPriceHigh")
            .Cell(3, 3).Text = Getxmxx("BlockLowerLimit")
            .Cell(2, 3).Text = Getxmxx("BlockUpperLimit")
            .Cell(4, 3).Text = Getxmxx("AQSCRate") & "%"
            .Cell(5, 3).Text = Getxmxx("YQXRate") / 10 & "%"
            ' Dividing by 100 and then by 10 matches the /1000 used for type-522 rows in
            ' ImportOtherNode; for example, 5 and 2 give 100 in both places.
            .Cell(6, 3).Text = Getxmxx("AssurePrice") * 10000 * Getxmxx("ZRXRate") / 100 / 10
        End With
    End Sub
    ''' <summary>
    ''' Copies the first project row's Proj_Memo into FrmMAIN.RichTextBoxPrintCtrl1; the function
    ''' returns no value.
    ''' </summary>
    Public Function Getzbbzsm() As String
        On Error Resume Next
        Dim xh As Integer
        Dim strsql As String
        Dim ATempString As String

        strsql = "select * from td_Project "
        If RST.State = 1 Then RST.Close()
        RST.Open(strsql, CNN, 3, 1)
        ' Resume Next leaves the text unchanged when there is no project row.
        FrmMAIN.RichTextBoxPrintCtrl1.Text = RST.Fields("Proj_Memo").Value.ToString

    End Function
End Class
