' Exports the current estimate into a bid database. Button_Click unpacks a template archive into a
' temp file and opens the connection through connectdatebase. It then calls the Out* methods in a
' fixed order, each turning rows of the form grids (fxmqd.gridm for the bill tree; fclk.grid1,
' fjxk.grid1 and fhntk.BG_HNT for resource lists) into INSERT statements run through CNN, and each
' INSERT carries ZT_PGuid as project key. Later steps read the GUIDs that earlier steps store in
' column 1 tags, so OutManageNode must run before the node, cost and analysis exports. After the
' last statement the connection is closed and the temp file is zipped to the path typed in
' Tenderfrm.TextBox1.
Imports System.Data.OleDb
Imports FlexCell

Public Class ZT_HZYHBid
    ''' <summary>
    ''' Overall result of the current export. Button_Click sets it True before exporting, and
    ''' OutBidInfo or a failed zip set it False; that decides whether the temp file is deleted and
    ''' the form closed.
    ''' </summary>
    Private mysuccess As Boolean
    Private myDataAdapter As OleDbDataAdapter
    Private myDataSet As DataSet
    Private intTopRow, intCurrentCol As Integer

    ''' <summary>
    ''' Doubles each single quote so a text value can sit inside a '...' SQL literal, e.g. a'b
    ''' becomes a''b. Free-text grid values below pass through it, while GUIDs and numbers are
    ''' appended as they are.
    ''' </summary>
    Private Function SqlText(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' Returns the first gridm row whose column 21 tag equals Asign, or -1 when none does.
    ''' Button_Click passes integer section signs, which VB converts to text for the parameter, so
    ''' sign 1 matches a tag of "1".
    ''' </summary>
    Public Function GetPositionBySign(ByVal Asign As String) As Integer
        Dim i As Integer
        With fxmqd.gridm
            For i = 0 To .rows - 1
                If .cell(i, 21).tag = Asign Then Return i
            Next
        End With

        Return -1
    End Function
    ''' <summary>
    ''' Runs the whole export. An empty path stops before anything is touched, and a failed unzip
    ''' stops before the connection opens. An exception from any export step closes the connection
    ''' and is rethrown, leaving the temp file in place. The progress bar and Label2 only report
    ''' which step is running.
    ''' </summary>
    Public Sub Button_Click()
        Dim mytext As String = Tenderfrm.TextBox1.Text

        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""

        ' A path of only spaces counts as empty; focus goes back to the box.
        If Trim(mytext) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If

        Jllevel()

        ' The project key is generated once and kept in ZT_PGuid, so a repeated export in the same
        ' session reuses the same key.
        If ZT_PGuid = "" Then ZT_PGuid = Guid.NewGuid().ToString().ToUpper()

        ' Any existing file at the target path is removed before the new archive is written there.
        If My.Computer.FileSystem.FileExists(mytext) = True Then My.Computer.FileSystem.DeleteFile(mytext)
        mysuccess = True
        initPath()

        Dim pos As Integer

        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' The template at ZT_MbPath is unpacked to ZT_TempPath; that temp file is what gets zipped
        ' to the target path at the end and deleted on success.
        If UnzipZTFile(ZT_MbPath, ZT_TempPath) = False Then
            MsgBox("解压失败！")
            Exit Sub
        End If


        connectdatebase()

        Try
        Tenderfrm.Label2.Text = "正在导出项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 15
        OutProject()

        ' CLCXJS.Jsdjhejzj, CompelseBasic and CLSJCL.qddjfxb run before any grid row is exported,
        ' so the exports read whatever these calls leave in the grids.
        CLCXJS.Jsdjhejzj()
        CompelseBasic()

        CLSJCL.qddjfxb()

        ' OutManageNode comes first among the grid exports because it gives section rows their
        ' column 1 GUIDs. OutBudgetNode, OutCostSum and the calc and analysis exports then reuse
        ' those GUIDs as manage-node IDs.
        OutManageNode()

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."
        ' Sections are found by the sign in column 21, and a sign missing from the grid just skips
        ' its table. Signs 1, 2 and 11 go to the budget table, 4 to measures and 5 to other items.
        pos = GetPositionBySign(1)
        If pos <> -1 Then OutBudgetNode(pos)

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 20
        pos = GetPositionBySign(2)
        If pos <> -1 Then OutBudgetNode(pos)

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 25
        pos = GetPositionBySign(11)
        If pos <> -1 Then OutBudgetNode(pos)

        Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 30
        pos = GetPositionBySign(4)
        If pos <> -1 Then OutMeasuresNode(pos)

        Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 35
        pos = GetPositionBySign(5)
        If pos <> -1 Then OutOtherNode(pos)

        Tenderfrm.Label2.Text = "正在导出招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 40
        OutBasicList()


        Tenderfrm.Label2.Text = "正在导出工程造价汇总表..."
        Tenderfrm.ProgressBar1.Value = 45
        OutCostSum()
        Tenderfrm.Label2.Text = "正在导出投标信息表 ..."
        Tenderfrm.ProgressBar1.Value = 50
        OutBidInfo()

        Tenderfrm.Label2.Text = "正在导出工料机汇总表 ..."
        Tenderfrm.ProgressBar1.Value = 55
        OutBasicListFX_Bid()

        Tenderfrm.Label2.Text = "正在导出清单工料机分析表 ..."
        Tenderfrm.ProgressBar1.Value = 60
        OutBudgetBasicList_Bid()


        Tenderfrm.Label2.Text = "正在导出清单套价分析表 ..."
        Tenderfrm.ProgressBar1.Value = 70
        OutBudgetCalc_Bid()


        Tenderfrm.Label2.Text = "正在导出单价分析表 ..."
        Tenderfrm.ProgressBar1.Value = 75
        OutPriceAnalysis_Bid()


        Tenderfrm.Label2.Text = "正在导出混凝土配合比分析表 ..."
        Tenderfrm.ProgressBar1.Value = 85
        OutConcreteAnalysis_Bid()


        Tenderfrm.Label2.Text = "正在导出施工机械台班分析表 ..."
        Tenderfrm.ProgressBar1.Value = 90
        OutMachineryAnalysis_Bid()

        ' UpdateBidFile runs after every insert, still inside the try.
        UpdateBidFile()

        Tenderfrm.ProgressBar1.Value = 95
        Catch
            Closeconnectdatebase()
            Throw
        End Try

        Closeconnectdatebase()

        ' A zip failure marks the export failed even when every insert succeeded.
        If ZipZTFile(ZT_TempPath, mytext) = False Then
            MsgBox("压缩失败！")
            mysuccess = False
        End If

        Tenderfrm.ProgressBar1.Value = 100

        ' The temp file is deleted and the form closed and disposed only on success. A failure
        ' from OutBidInfo or the zip leaves the temp file on disk and the form open.
        If mysuccess Then
            Tenderfrm.Label2.Text = "导出成功！"
            My.Computer.FileSystem.DeleteFile(ZT_TempPath)
            MsgBox("导出成功！")
            Tenderfrm.Close()
            Tenderfrm.Dispose()
            Exit Sub
        Else
            Tenderfrm.Label2.Text = "导出失败！"
            MsgBox("导出失败！")
        End If
    End Sub

    ''' <summary>
    ''' Writes the single project row: ZT_PGuid, the name stored under code GCMC, and type 2.
    ''' </summary>
    Public Function OutProject() As Boolean
        Dim sql As String = "INSERT INTO  td_Project  (proj_ProjectID,proj_Name,proj_Type) values ("
        sql = sql & "'" & ZT_PGuid & "','" & SqlText(GetPValuebyCode("GCMC")) & "',2)"
        CNN.Execute(sql)
        Return True
    End Function
    ''' <summary>
    ''' Fills the four values through GetValueList, then rewrites the bid info with them and
    ''' NetDog.dogCode. The UPDATE has no WHERE clause, so it applies to every td_BidInfo row, and
    ''' the tenderway value lands in biin_Name.
    ''' </summary>
    Public Function UpdateBidinfo() As Boolean
        Dim writedate, tenderway, writer, corporate As String
        writedate = ""
        tenderway = ""
        writer = ""
        corporate = ""
        GetValueList(writedate, tenderway, corporate, writer)


        Dim sql As String = "update  td_BidInfo  set biin_ProjectID='" & ZT_PGuid & "',biin_Name='" & SqlText(tenderway) & "'"
        sql = sql & ",biin_Corporate='" & SqlText(corporate) & "',biin_Writer='" & SqlText(writer) & "'"
        sql = sql & ",biin_WriteDate='" & SqlText(writedate) & "',biin_bugdtdogid='" & NetDog.dogCode.ToString & "'"
        CNN.Execute(sql)
        Return True
    End Function
    ''' <summary>
    ''' Stores EncryptStr of the GCMC project name in FileSource of every BidFile row. The encrypted
    ''' text is still quote-escaped because it is embedded as a literal.
    ''' </summary>
    Public Function UpdateBidFile() As Boolean
        Dim sql As String = "update BidFile set FileSource='" & SqlText(EncryptStr(GetPValuebyCode("GCMC"))) & "'"
        CNN.Execute(sql)
        Return True
    End Function
    ''' <summary>
    ''' Builds a three-level manage-node tree. A whole-project root uses the all-zero GUID and index
    ''' 001; one unit-project row under it is keyed by row 1's column 1 tag with index 001001; one
    ''' child follows per section row signed 1, 2 or 11. Each total is column 17 plus column 18 of
    ''' its row. With two such sections, the children get counts 1 and 2 and indexes
    ''' GetTreedxIndex("001001", 1) and GetTreedxIndex("001001", 2).
    ''' </summary>
    Public Function OutManageNode() As Boolean
        Dim nguid As String = fxmqd.gridm.cell(1, 1).tag

        ' Opens the connection when it is closed, so the method also works when called outside
        ' Button_Click.
        If CNN.State = 0 Then
            ModuleZTcontrol.connectdatebase()
        End If

        Dim sql As String

        sql = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        sql = sql & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "

        ' Root row: type 0, count 0, spec 0, budget flag 0, measures and other flags 1. Its total
        ' is row 1's columns 17 plus 18, the same figure the unit-project row gets.
        sql = sql & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000','','001','','整体工程',0,0,0,0,1,1,"
        sql = sql & fxmqd.gridm.cell(1, 17).doublevalue + fxmqd.gridm.cell(1, 18).doublevalue & ")"
        CNN.Execute(sql)

        sql = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        sql = sql & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "

        ' Unit-project row: type 1, count 1, spec 0, with budget, measures and other flags all 0,
        ' parented to the all-zero root.
        sql = sql & "('" & ZT_PGuid & "','" & nguid & "','00000000-0000-0000-0000-000000000000','001001','','单位工程',1,1,0,0,0,0,"
        sql = sql & fxmqd.gridm.cell(1, 17).doublevalue + fxmqd.gridm.cell(1, 18).doublevalue & ")"
        CNN.Execute(sql)

        Dim count As Integer = 1
        With fxmqd.gridm
            ' Starts at row 2 because row 1 is already written as the unit project. count numbers
            ' only the rows actually written.
            For i = 2 To .rows - 1
                If .cell(i, 21).tag = "1" Or .cell(i, 21).tag = "2" Or .cell(i, 21).tag = "11" Then
                    ' A missing GUID is created and stored back in the grid tag, so later exports
                    ' in the same run read the same ID for this section.
                    If .cell(i, 1).tag = "" Then
                        .cell(i, 1).tag = Guid.NewGuid().ToString().ToUpper()
                    End If

                    Dim nodeguid As String
                    nodeguid = .cell(i, 1).tag

                    sql = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
                    sql = sql & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
                    sql = sql & "('" & ZT_PGuid & "','" & nodeguid & "','" & nguid & "','" & ModuleZTcontrol.GetTreedxIndex("001001", count) & "'," & count

                    ' mano_Code is the running count, type is 2, mano_SpecType is the section's
                    ' sign (1, 2 or 11), and the budget flag is 1.
                    sql = sql & ",'" & SqlText(.cell(i, 6).text) & "',2,0," & .cell(i, 21).tag & ",1,0,0," & fxmqd.gridm.cell(i, 17).doublevalue + fxmqd.gridm.cell(i, 18).doublevalue & ")"
                    CNN.Execute(sql)
                    count = count + 1
                End If

            Next
        End With
        Return True
    End Function
    ''' <summary>
    ''' Writes one section (the row at AIndex) and the bill rows under it into td_BudgetNode_Bid.
    ''' The section becomes the tree root, with the all-zero GUID as BudgetNodeID and index 001.
    ''' Every row written carries the section's column 1 GUID as manage node. Per-level arrays turn
    ''' the flat grid plus the level in column 5 tag into parent links and index codes.
    ''' </summary>
    Public Function OutBudgetNode(ByVal AIndex As Integer) As Boolean
        Dim i, k, a, childk As Integer
        Dim AMNODEGuid, currrentguid As String
        Dim sql As String
        Dim ASupplyTotal, ASupplyPrice As Double
        Dim ASupplySign As Integer
        Dim pricetag As Integer

        Dim ajfmc_des As Integer()
        Dim APIdxCode As String()
        Dim APIdx As String()
        ' Indexed by tree level from column 5 tag. ajfmc_des holds the next sibling number at each
        ' level; APIdxCode holds the GUID of the latest row at each level, which is the parent for
        ' the level below; APIdx holds that row's index code. Child levels must lie between 1 and
        ' 20, because both k-1 and k are used as indexes.
        ReDim ajfmc_des(20)
        ReDim APIdxCode(20)
        ReDim APIdx(20)


        Dim amount As String
        Dim idxstr As String
        Dim amountcount As Integer

        ' Sibling numbering starts at 1 on every level.
        For i = 0 To 19
            ajfmc_des(i) = 1
        Next

        With fxmqd.gridm
            AMNODEGuid = fxmqd.gridm.cell(1, 1).tag

            If Trim(.cell(AIndex, 48).Text) = "1" Then
                pricetag = 1
            Else
                pricetag = 0
            End If
            ' The section GUID stored by OutManageNode becomes buno_ManageNodeID for the section
            ' and all of its rows.
            currrentguid = fxmqd.gridm.cell(AIndex, 1).tag

            ' A code of * is written as an empty Idx.
            If .cell(AIndex, 3).Text = "*" Then
                idxstr = ""
            Else
                idxstr = .cell(AIndex, 3).Text
            End If

            ' Section row: no parent, index 001, amount '1', type 0, both supply fields 0. Prices
            ' and totals come from columns 15 to 18, source is 1 and IsPriceAnalysis is 0.
            sql = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
            sql = sql & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder,"
            sql = sql & "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo,buno_IsPriceAnalysis,buno_JobContent,buno_JobIdentity,buno_Code,Buno_PriceTag) values "
            sql = sql & "('" & ZT_PGuid & "','" & currrentguid & "','00000000-0000-0000-0000-000000000000','','001','"
            sql = sql & SqlText(idxstr) & "','"
            sql = sql & SqlText(.cell(AIndex, 6).Text) & "','" & SqlText(.cell(AIndex, 10).Text)
            sql = sql & "','1',0,0,0"
            sql = sql & "," & .cell(AIndex, 15).doublevalue & "," & .cell(AIndex, 16).doublevalue
            sql = sql & "," & .cell(AIndex, 17).doublevalue & "," & .cell(AIndex, 18).doublevalue & ",1,'" & SqlText(.cell(AIndex, 20).Text) & "',"
            sql = sql & "0,'" & SqlText(.cell(AIndex, 19).Text) & "','" & SqlText(.cell(AIndex, 7).Text)
            sql = sql & "','" & SqlText(.cell(AIndex, 5).Text) & "','" & SqlText(.cell(AIndex, 33).tag) & "')"

            CNN.Execute(sql)

            ' Children link to the section through APIdxCode and APIdx at the section's own level.
            k = Int(.cell(AIndex, 5).tag)
            APIdxCode(k) = "00000000-0000-0000-0000-000000000000"
            APIdx(k) = "001"

            ' Reads the ChildrenCount() rows that follow the section row in the grid (tree node n
            ' is grid row n-1). Their depth comes only from column 5 tag, so these rows must be
            ' the section's subtree in display order.
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount()
                Dim flag As Integer = -1
                childk = Int(.cell(i + AIndex, 5).tag)

                ' Stepping back up to a shallower level resets the counters of every deeper level,
                ' so numbering restarts under the next parent. Example: after rows at levels 2, 3,
                ' 3, a new level-2 row resets levels 3 to 19, and its own children start again at
                ' 1.
                If k > childk Then
                    For a = childk + 1 To 19
                        ajfmc_des(a) = 1
                    Next
                End If


                If Trim(.cell(i + AIndex, 48).Text) = "1" Then
                    pricetag = 1
                Else
                    pricetag = 0
                End If

                k = Int(.cell(i + AIndex, 5).tag)

                amountcount = ajfmc_des(k)

                If .cell(i + AIndex, 1).tag = "" Then .cell(i + AIndex, 1).tag = Guid.NewGuid().ToString().ToUpper()

                APIdxCode(k) = .cell(i + AIndex, 1).tag

                ' The index code joins the parent's code (level k-1) with this row's sibling
                ' number. It is set even when the row is skipped below. The counter is not
                ' advanced then, so the next written sibling takes the same number.
                APIdx(k) = GetTreedxIndex(APIdx(k - 1), amountcount)

                ' flag 1 means code and name are present but column 12 has no quantity. flag 2
                ' means code, name and quantity are present and DEMC on column 23 is False. Any
                ' other row keeps flag -1 and is not written, though its GUID and index are still
                ' recorded as a possible parent.
                If .cell(i + AIndex, 3).Text <> "" And .cell(i + AIndex, 6).Text <> "" And .cell(i + AIndex, 12).Text = "" Then
                    flag = 1
                ElseIf .cell(i + AIndex, 3).Text <> "" And .cell(i + AIndex, 6).Text <> "" And .cell(i + AIndex, 12).Text <> "" And DEMC(.cell(i + AIndex, 23).Text) = False Then
                    flag = 2
                End If

                If flag <> -1 Then
                    ASupplyPrice = 0
                    ASupplyTotal = 0
                    ajfmc_des(k) = amountcount + 1

                    ' A zero or empty quantity is written as amount 1.
                    If .cell(i + AIndex, 12).doublevalue = 0 Then
                        amount = "1"
                    Else
                        amount = .cell(i + AIndex, 12).Text
                    End If

                    ' ASupplySign is 1 only for rows whose column 23 marks a provisional-price
                    ' item; it is stored in buno_IsPriceAnalysis.
                    If .cell(i + AIndex, 23).Text = "暂定价项目" Then
                        ASupplySign = 1
                    Else
                        ASupplySign = 0
                    End If

                    ' Column 17 tag is a comma list. Its first item becomes the supply price when
                    ' there are at least two items, and its third item the supply total when there
                    ' are at least four. Example: "12.5,a,300,b" gives price 12.5 and total 300;
                    ' "12.5,3" gives 12.5 and 0.
                    If .cell(i + AIndex, 17).tag.Split(",").Length > 1 Then ASupplyPrice = Val(.cell(i + AIndex, 17).tag.Split(",").GetValue(0))
                    If .cell(i + AIndex, 17).tag.Split(",").Length > 3 Then ASupplyTotal = Val(.cell(i + AIndex, 17).tag.Split(",").GetValue(2))


                    If .cell(i + AIndex, 3).Text = "*" Then
                        idxstr = ""
                    Else
                        idxstr = .cell(i + AIndex, 3).Text
                    End If

                    sql = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                    sql = sql & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder, "
                    sql = sql & "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo,buno_IsPriceAnalysis,buno_JobContent,buno_JobIdentity,buno_Code,Buno_PriceTag) values "
                    sql = sql & "('" & ZT_PGuid & "','" & currrentguid & "','" & .cell(i + AIndex, 1).tag & "','" & APIdxCode(k - 1) & "','" & APIdx(k) & "','" & SqlText(idxstr) & "','"
                    sql = sql & SqlText(.cell(i + AIndex, 6).Text) & "','" & SqlText(.cell(i + AIndex, 10).Text) & "','" & SqlText(amount) & "'," & flag
                    sql = sql & "," & ASupplyPrice & "," & ASupplyTotal

                    ' For a provisional-price row with an empty price cell, NULL is stored instead
                    ' of 0. The same rule applies to columns 16 to 18 below.
                    If .cell(i + AIndex, 15).Text = Nothing And .cell(i + AIndex, 23).Text = "暂定价项目" Then
                        sql = sql & ",null"
                    Else
                        sql = sql & "," & .cell(i + AIndex, 15).doublevalue
                    End If

                    If .cell(i + AIndex, 16).Text = Nothing And .cell(i + AIndex, 23).Text = "暂定价项目" Then
                        sql = sql & ",null"
                    Else
                        sql = sql & "," & .cell(i + AIndex, 16).doublevalue
                    End If

                    If .cell(i + AIndex, 17).Text = Nothing And .cell(i + AIndex, 23).Text = "暂定价项目" Then
                        sql = sql & ",null"
                    Else
                        sql = sql & "," & .cell(i + AIndex, 17).doublevalue
                    End If

                    If .cell(i + AIndex, 18).Text = Nothing And .cell(i + AIndex, 23).Text = "暂定价项目" Then
                        sql = sql & ",null"
                    Else
                        sql = sql & "," & .cell(i + AIndex, 18).doublevalue
                    End If
                    sql = sql & ",1,'" & SqlText(.cell(i + AIndex, 20).Text) & "'," & ASupplySign & ",'" & SqlText(.cell(i + AIndex, 19).Text) & "','" & SqlText(.cell(i + AIndex, 7).Text)
                    ' Child rows keep only the first 255 characters of the column 33 tag, while
                    ' the section row above writes it whole.
                    sql = sql & "','" & SqlText(.cell(i + AIndex, 5).Text) & "','" & SqlText(Left(.cell(i + AIndex, 33).tag, 255)) & "')"
                    CNN.Execute(sql)
                End If
            Next
        End With

        Return True
    End Function
    ''' <summary>
    ''' Writes the measures section at AIndex and its rows into td_MeasuresNode_Bid, using the same
    ''' level counters and parent links as OutBudgetNode. Here the manage node is always the
    ''' all-zero GUID, and a child row is written when its column 20 tag is "1", whatever its flag.
    ''' </summary>
    Public Function OutMeasuresNode(ByVal AIndex As Integer) As Boolean
        Dim i, k, a, childk As Integer
        Dim currrentguid As String
        Dim sql As String
        Dim ASupplyPrice As Double

        Dim flag As Integer
        Dim ajfmc_des As Integer()
        Dim APIdxCode As String()
        Dim APIdx As String()
        ReDim ajfmc_des(20)
        ReDim APIdxCode(20)
        ReDim APIdx(20)

        Dim amount As String
        Dim idxstr As String
        Dim amountcount As Integer

        For i = 0 To 19
            ajfmc_des(i) = 1
        Next

        With fxmqd.gridm

            currrentguid = "00000000-0000-0000-0000-000000000000"

            If .cell(AIndex, 3).Text = "*" Then
                idxstr = ""
            Else
                idxstr = .cell(AIndex, 3).Text
            End If

            ' Root row of the measures tree: index 001, amount '1', type 1, memo from column 20,
            ' price from column 15, total from column 17, supply price 0, source 1.
            sql = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
            sql = sql & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source,meno_JobContent,meno_JobIdentity,meno_Code) values "
            sql = sql & "('" & ZT_PGuid & "','" & currrentguid & "','00000000-0000-0000-0000-000000000000','','001','"
            sql = sql & SqlText(idxstr) & "','"
            sql = sql & SqlText(.cell(AIndex, 6).Text) & "','"

            sql = sql & SqlText(.cell(AIndex, 10).Text) & "','1',1,'" & SqlText(.cell(AIndex, 20).Text) & "'"

            sql = sql & "," & .cell(AIndex, 15).doublevalue & "," & .cell(AIndex, 17).doublevalue & ",0,1,'" & SqlText(.cell(AIndex, 19).Text) & "','" & SqlText(.cell(AIndex, 7).Text)

            sql = sql & "','" & SqlText(.cell(AIndex, 5).Text) & "')"

            CNN.Execute(sql)

            k = Int(.cell(AIndex, 5).tag)
            APIdxCode(k) = "00000000-0000-0000-0000-000000000000"
            APIdx(k) = "001"

            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount()
                ' flag is reset to 0 for each row and stored as meno_Type. It follows the same 1
                ' and 2 rules as OutBudgetNode, so a written row meeting neither rule is stored
                ' with type 0.
                flag = 0
                childk = Int(.cell(i + AIndex, 5).tag)

                If k > childk Then
                    For a = childk + 1 To 19
                        ajfmc_des(a) = 1
                    Next
                End If

                k = Int(.cell(i + AIndex, 5).tag)

                amountcount = ajfmc_des(k)

                If .cell(i + AIndex, 1).tag = "" Then .cell(i + AIndex, 1).tag = Guid.NewGuid().ToString().ToUpper()

                APIdxCode(k) = .cell(i + AIndex, 1).tag

                APIdx(k) = GetTreedxIndex(APIdx(k - 1), amountcount)

                If .cell(i + AIndex, 3).Text <> "" And .cell(i + AIndex, 6).Text <> "" And .cell(i + AIndex, 12).Text = "" Then
                    flag = 1
                ElseIf .cell(i + AIndex, 3).Text <> "" And .cell(i + AIndex, 6).Text <> "" And .cell(i + AIndex, 12).Text <> "" And DEMC(.cell(i + AIndex, 23).Text) = False Then
                    flag = 2
                End If

                ' Only rows whose column 20 tag is "1" are written and advance the sibling
                ' counter.
                If Trim(.cell(i + AIndex, 20).tag) = "1" Then

                    ASupplyPrice = 0
                    ajfmc_des(k) = amountcount + 1

                    If .cell(i + AIndex, 12).doublevalue = 0 Then
                        amount = "1"
                    Else
                        amount = .cell(i + AIndex, 12).Text
                    End If

                    ' meno_BidPriceHyder takes the first item of the column 17 tag when the tag
                    ' holds at least two items; otherwise it is 0.
                    If .cell(i + AIndex, 17).tag.Split(",").Length > 1 Then ASupplyPrice = Val(.cell(i + AIndex, 17).tag.Split(",").GetValue(0))

                    If .cell(i + AIndex, 3).Text = "*" Then
                        idxstr = ""
                    Else
                        idxstr = .cell(i + AIndex, 3).Text
                    End If

                    sql = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                    sql = sql & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source,meno_JobContent,meno_JobIdentity,meno_Code) values "
                    sql = sql & "('" & ZT_PGuid & "','" & currrentguid & "','" & .cell(i + AIndex, 1).tag & "','" & APIdxCode(k - 1) & "','" & APIdx(k) & "','" & SqlText(idxstr) & "','"
                    sql = sql & SqlText(.cell(i + AIndex, 6).Text) & "','" & SqlText(.cell(i + AIndex, 10).Text) & "','" & SqlText(amount) & "'," & flag & ",'" & SqlText(.cell(i + AIndex, 20).Text) & "'"
                    sql = sql & "," & .cell(i + AIndex, 15).doublevalue & "," & .cell(i + AIndex, 17).doublevalue & "," & ASupplyPrice & ",1,'" & SqlText(.cell(i + AIndex, 19).Text) & "','" & SqlText(.cell(i + AIndex, 7).Text)
                    sql = sql & "','" & SqlText(.cell(i + AIndex, 5).Text) & "')"
                    CNN.Execute(sql)


                End If
            Next
        End With

        Return True

    End Function
    ''' <summary>
    ''' Writes the other-items section into td_OtherNode_Bid. Unlike the other two trees, the
    ''' section row gets its own GUID and index 001001 under the all-zero parent, and its children
    ''' chain from that GUID. An extra root row keyed by the all-zero GUID is added after the
    ''' children, carrying the section's column 17 total as both price and total.
    ''' </summary>
    Public Function OutOtherNode(ByVal AIndex As Integer) As Boolean
        Dim i, k, a, childk As Integer
        Dim currrentguid As String
        Dim sql As String

        Dim ajfmc_des As Integer()
        Dim APIdxCode As String()

        Dim APIdx As String()
        ReDim ajfmc_des(20)
        ReDim APIdxCode(20)
        ReDim APIdx(20)

        Dim amount As String
        Dim idxstr As String
        Dim amountcount As Integer


        For i = 0 To 19
            ajfmc_des(i) = 1
        Next

        With fxmqd.gridm
            currrentguid = "00000000-0000-0000-0000-000000000000"
            ' The section GUID is created if missing and stored back, because the children use it
            ' as their parent ID.
            If .cell(AIndex, 1).tag = "" Then .cell(AIndex, 1).tag = Guid.NewGuid().ToString().ToUpper()
            Dim ASupplyTotal As Double


            ASupplyTotal = .cell(AIndex, 17).doublevalue

            If .cell(AIndex, 3).Text = "*" Then
                idxstr = ""
            Else
                idxstr = .cell(AIndex, 3).Text
            End If

            sql = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            sql = sql & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source,otno_PaySign) values "
            ' Section row: amount '1', price from column 15, total from column 17, type 5, source
            ' 1, pay sign 2.
            sql = sql & "('" & ZT_PGuid & "','" & currrentguid & "','" & .cell(AIndex, 1).tag & "','00000000-0000-0000-0000-000000000000','001001','" & SqlText(idxstr) & "','" & SqlText(.cell(AIndex, 6).Text) & "','" & SqlText(.cell(AIndex, 10).Text) & "','1'," & .cell(AIndex, 15).doublevalue
            sql = sql & "," & .cell(AIndex, 17).doublevalue & ",'" & SqlText(.cell(AIndex, 20).Text) & "',5,1,2)"


            CNN.Execute(sql)

            k = Int(.cell(AIndex, 5).tag)
            ' Child numbering starts from the section's own GUID and index 001001, so first-level
            ' children are indexed under 001001.
            APIdxCode(k) = .cell(AIndex, 1).tag
            APIdx(k) = "001001"

            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount()
                Dim ASupplyPrice As Double
                childk = Int(.cell(i + AIndex, 5).tag)
                If k > childk Then
                    For a = childk + 1 To 19
                        ajfmc_des(a) = 1
                    Next
                End If

                k = Int(.cell(i + AIndex, 5).tag)
                amountcount = ajfmc_des(k)

                If .cell(i + AIndex, 1).tag = "" Then .cell(i + AIndex, 1).tag = Guid.NewGuid().ToString().ToUpper()

                APIdxCode(k) = .cell(i + AIndex, 1).tag
                APIdx(k) = GetTreedxIndex(APIdx(k - 1), amountcount)


                If Trim(.cell(i + AIndex, 20).tag) = "1" Then
                    ajfmc_des(k) = amountcount + 1
                    ' With no quantity, amount 1 is written and the price is the row total from
                    ' column 17, so price times amount still equals the total. Otherwise the unit
                    ' price comes from column 15.
                    If .cell(i + AIndex, 12).doublevalue = 0 Then
                        amount = "1"
                        ASupplyPrice = .cell(i + AIndex, 17).doublevalue
                    Else
                        amount = .cell(i + AIndex, 12).Text
                        ASupplyPrice = .cell(i + AIndex, 15).doublevalue
                    End If
                    ' otno_Type for a child is its column 21 tag converted to an integer.
                    Dim isxm As Integer = .cell(i + AIndex, 21).tag

                    If .cell(i + AIndex, 3).Text = "*" Then
                        idxstr = ""
                    Else
                        idxstr = .cell(i + AIndex, 3).Text
                    End If

                    sql = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                    ' This column list names PaySign before Source, so the trailing 2,1 stores pay
                    ' sign 2 and source 1. That matches the section row, whose list has the two
                    ' the other way round.
                    sql = sql & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_PaySign,otno_Source) values "
                    sql = sql & "('" & ZT_PGuid & "','" & currrentguid & "','" & .cell(i + AIndex, 1).tag & "','" & APIdxCode(k - 1) & "','" & APIdx(k) & "','" & SqlText(idxstr) & "','"
                    sql = sql & SqlText(.cell(i + AIndex, 6).Text) & "','" & SqlText(.cell(i + AIndex, 10).Text) & "','" & SqlText(amount) & "'," & ASupplyPrice
                    sql = sql & "," & .cell(i + AIndex, 17).doublevalue & ",'" & SqlText(.cell(i + AIndex, 20).Text) & "'," & isxm & ",2,1)"

                    CNN.Execute(sql)
                End If
            Next

            ' Root row keyed by the all-zero GUID, the parent the section row points to. It has
            ' index 001, amount '1', price and total both equal to the section's column 17 value,
            ' type 0, source 1 and pay sign 0.
            sql = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            sql = sql & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source,otno_PaySign) values "
            sql = sql & "('" & ZT_PGuid & "','" & currrentguid & "','00000000-0000-0000-0000-000000000000','','001','根','qt'"
            sql = sql & ",'根','1'," & ASupplyTotal & "," & ASupplyTotal
            sql = sql & ",'',0,1,0)"
            CNN.Execute(sql)
        End With
        Return True

    End Function

    ''' <summary>
    ''' Writes the tender material list from fclk.grid1, taking only rows whose provisional-material
    ''' column holds the provisional-price marker. Each row takes its ID from the tender-material
    ''' GUID column given by GRID_COL and its type from GetBasictypeByCode, and bali_State is 2.
    ''' </summary>
    Public Function OutBasicList() As Boolean
        Dim i, paytag, j As Integer
        Dim codestr As String

        With fclk.grid1
            j = 2
            For i = 1 To .rows - 1
                If .cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    paytag = GetBasictypeByCode(.cell(i, 1).Text)

                    codestr = "INSERT INTO td_BasicList_Bid (bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                    codestr = codestr & ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values "
                    codestr = codestr & "('" & ZT_PGuid & "','" & SqlText(.cell(i, GRID_COL("招标材料GUID")).Text) & "','" & SqlText(.cell(i, 1).Text) & "','" & SqlText(.cell(i, 2).Text) & "'"


                    ' The usage column's quantity is written as a quoted string. Price comes from
                    ' column 8, the price-hyder field from column 7, and bali_IsBudget is 0.
                    codestr = codestr & ",'" & SqlText(.cell(i, 3).Text) & "','" & SqlText(.cell(i, 4).Text) & "', '" & .cell(i, GRID_COL("用量")).doublevalue
                    codestr = codestr & "'," & .cell(i, 8).doublevalue & "," & paytag & "," & j & ",0," & .cell(i, 7).doublevalue
                    codestr = codestr & ",'" & SqlText(.cell(i, GRID_COL("备注")).Text) & "')"

                    CNN.Execute(codestr)
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Inserts the bid info row. It uses the values filled by GetValueList, a code obtained through
    ''' Dog.f26, and the project total from row 1, columns 17 plus 18.
    ''' </summary>
    Public Function OutBidInfo() As Boolean
        Dim writedate, writecorp, writer, corporate As String
        writedate = ""
        writecorp = ""
        writer = ""
        corporate = ""
        GetValueList(writedate, writecorp, corporate, writer)

        ' An empty write date is the one check here that fails the export: mysuccess becomes False
        ' and nothing is inserted. Button_Click still carries on with the remaining steps and
        ' reports failure only at the end.
        If writedate = "" Then
            mysuccess = False
            MsgBox("编制时间为空！")
            Return False
        End If

        Dim NETDOGCODE As String
        Dog.f26(4, NETDOGCODE)
        Dim sql As String = "INSERT INTO  td_BidInfo (biin_ProjectID,biin_Name,biin_Corporate,biin_Writer,biin_WriteDate,biin_Total,biin_bugdtdogid) values ("
        sql = sql & "'" & ZT_PGuid & "','" & SqlText(writecorp) & "','" & SqlText(corporate) & "','" & SqlText(writer) & "','" & SqlText(writedate)
        sql = sql & "'," & fxmqd.gridm.cell(1, 17).doublevalue + fxmqd.gridm.cell(1, 18).doublevalue & ",'" & SqlText(NETDOGCODE) & "')"
        CNN.Execute(sql)
        Return True
    End Function
    ''' <summary>
    ''' Rows of cost type 1 carry their section GUID, while measures (type 2) and other (type 3)
    ''' rows use the all-zero GUID. The unit-project row receives ZTotal, which sums only sections
    ''' signed 1, 2 and 11; the whole-project row receives row 1's total.
    ''' </summary>
    Public Function OutCostSum() As Boolean
        Dim i As Integer
        Dim ACalcTotal As Double
        Dim sql As String

        Dim ZTotal As Double = 0
        ACalcTotal = 0

        With fxmqd.gridm

            ' Example: sections signed 1 and 2 totalling 100 and 50, plus a measures section of
            ' 20, give three rows. The first two are stored under cost type 1 and the 20 under
            ' type 2. The unit-project row then gets 150, and the whole-project row gets row 1's
            ' columns 17 plus 18.
            For i = 1 To .rows - 1
                If .cell(i, 21).tag = "1" Or .cell(i, 21).tag = "2" Or .cell(i, 21).tag = "11" Then   '建安工程
                    ACalcTotal = .cell(i, 17).doublevalue + .cell(i, 18).doublevalue
                    ZTotal = ZTotal + ACalcTotal

                    sql = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    sql = sql & "('" & ZT_PGuid & "','" & .cell(i, 1).tag & "',1,'" & SqlText(.cell(i, 6).Text) & "'," & ACalcTotal & ")"
                    CNN.Execute(sql)
                End If

                If .cell(i, 21).tag = "4" Then   '措施费  
                    ACalcTotal = .cell(i, 17).doublevalue + .cell(i, 18).doublevalue
                    sql = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    sql = sql & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',2,'" & SqlText(.cell(i, 6).Text) & "'," & ACalcTotal & ")"
                    CNN.Execute(sql)
                End If

                If .cell(i, 21).tag = "5" Then    '其他
                    ACalcTotal = .cell(i, 17).doublevalue + .cell(i, 18).doublevalue
                    sql = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    sql = sql & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',3,'" & SqlText(.cell(i, 6).Text) & "'," & ACalcTotal & ")"
                    CNN.Execute(sql)
                End If
            Next

            '单位工程
            sql = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            sql = sql & "('" & ZT_PGuid & "','" & .cell(1, 1).tag & "',1,'单位工程'," & ZTotal & ")"
            CNN.Execute(sql)

            '总价包含
            ACalcTotal = .cell(1, 17).doublevalue + .cell(1, 18).doublevalue
            sql = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            sql = sql & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',1,'整体工程'," & ACalcTotal & ")"
            CNN.Execute(sql)
        End With
        Return True
    End Function


    ''' <summary>
    ''' Writes the resource summary to td_BasicListFX_Bid from three grids: materials (type from
    ''' GetBasictypeByCode), machinery (type 3) and concrete mixes (type 2). Rows without a column 1
    ''' GUID get one stored back. OutConcreteAnalysis_Bid and OutMachineryAnalysis_Bid later reuse
    ''' those same GUIDs as their row IDs.
    ''' </summary>
    Public Function OutBasicListFX_Bid() As Boolean
        Dim i, paytag, j, major As Integer
        Dim sql As String

        Dim price As Double

        With fclk.grid1
            For i = 1 To .rows - 1
                ' A material is listed when its usage is nonzero, when its code is one of the
                ' fixed codes in this test, or when it is marked provisional-price. The fixed
                ' codes therefore appear even at zero usage.
                If .cell(i, GRID_COL("用量")).doublevalue <> 0 Or .cell(i, 1).Text = "C0030" Or .cell(i, 1).Text = "C0031" Or .cell(i, 1).Text = "C0100" Or .cell(i, 1).Text = "C0101" Or .cell(i, 1).Text = "C0102" Or .cell(i, 1).Text = "C0103" Or .cell(i, 1).Text = "C0104" Or .cell(i, 1).Text = "C0105" Or .cell(i, 1).Text = "C0106" Or .cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    paytag = GetBasictypeByCode(.cell(i, 1).Text)
                    If .cell(i, 1).tag = "" Then .cell(i, 1).tag = Guid.NewGuid().ToString().ToUpper()

                    ' blfx_Major is 1 when the main-material column has any text.
                    ' blfx_BasePriceTag (j) is 1 when the base-material marker column has any
                    ' text.
                    If .cell(i, GRID_COL("主材")).Text <> "" Then major = 1 Else major = 0

                    If .cell(i, GRID_COL("基础材料标识")).Text <> "" Then
                        j = 1
                    Else
                        j = 0
                    End If

                    sql = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    sql = sql & ",blfx_Major,blfx_PriceHyder,blfx_Memo,blfx_BasePriceTag) values "
                    sql = sql & "('" & ZT_PGuid & "','" & .cell(i, 1).tag & "','" & SqlText(.cell(i, GRID_COL("招标材料GUID")).Text) & "','" & SqlText(.cell(i, 1).Text) & "','" & SqlText(.cell(i, 2).Text) & "'"

                    sql = sql & ",'" & SqlText(.cell(i, 3).Text) & "','" & SqlText(.cell(i, 4).Text) & "', '" & SqlText(.cell(i, GRID_COL("用量")).Text)
                    sql = sql & "'," & .cell(i, 5).doublevalue & "," & paytag & "," & major & "," & .cell(i, 6).doublevalue
                    sql = sql & ",'" & SqlText(.cell(i, GRID_COL("备注")).Text) & "'," & j & ")"

                    CNN.Execute(sql)
                End If
            Next
        End With

        With fjxk.grid1
            For i = 1 To .rows - 1
                ' Machinery rows are listed when column 15 is nonzero or the code is J0005 or
                ' J0009. They have no tender material link, so blfx_BasicListID is empty.
                If .cell(i, 15).doublevalue <> 0 Or .cell(i, 1).Text = "J0005" Or .cell(i, 1).Text = "J0009" Then
                    paytag = 3

                    If .cell(i, 1).tag = "" Then .cell(i, 1).tag = Guid.NewGuid().ToString().ToUpper()

                    ' The price-hyder value is column 5 only when column 6 is nonzero, otherwise
                    ' 0; the listed price is column 8.
                    If .cell(i, 6).doublevalue <> 0 Then
                        price = .cell(i, 5).doublevalue
                    Else
                        price = 0
                    End If

                    sql = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    sql = sql & ",blfx_Major,blfx_PriceHyder,blfx_Memo) values "
                    sql = sql & "('" & ZT_PGuid & "','" & .cell(i, 1).tag & "','','" & SqlText(.cell(i, 1).Text) & "','" & SqlText(.cell(i, 2).Text) & "'"
                    sql = sql & ",'" & SqlText(.cell(i, 3).Text) & "','" & SqlText(.cell(i, 4).Text) & "', '" & SqlText(.cell(i, 15).Text)
                    sql = sql & "'," & .cell(i, 8).doublevalue & "," & paytag & ",0," & price & ",'')"

                    CNN.Execute(sql)
                End If
            Next
        End With

        ' Concrete rows are listed when column 15 is nonzero. Name, spec and unit come from
        ' columns 3, 4 and 8, and price from column 11. The price-hyder value is column 9, used
        ' only when column 10 is nonzero.
        With fhntk.BG_HNT
            For i = 1 To .rows - 1

                If .cell(i, 15).doublevalue <> 0 Then   '材料列有值
                    paytag = 2

                    If .cell(i, 1).tag = "" Then .cell(i, 1).tag = Guid.NewGuid().ToString().ToUpper()

                    If .cell(i, 10).doublevalue <> 0 Then
                        price = .cell(i, 9).doublevalue
                    Else
                        price = 0
                    End If

                    sql = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    sql = sql & ",blfx_Major,blfx_PriceHyder) values "
                    sql = sql & "('" & ZT_PGuid & "','" & .cell(i, 1).tag & "','','" & SqlText(.cell(i, 1).Text) & "','" & SqlText(.cell(i, 3).Text) & "'"
                    sql = sql & ",'" & SqlText(.cell(i, 4).Text) & "','" & SqlText(.cell(i, 8).Text) & "', '" & SqlText(.cell(i, 15).Text)
                    sql = sql & "'," & .cell(i, 11).doublevalue & "," & paytag & ",0," & price & ")"

                    CNN.Execute(sql)
                End If
            Next
        End With


        Return True
    End Function


    ''' <summary>
    ''' Linear search of the scratch grid for the row keyed by manage GUID (column 1), budget GUID
    ''' (column 2) and material code (column 4). Returns the last matching row, or -1. The caller
    ''' adds a row only after a -1, so at most one row matches.
    ''' </summary>
    Public Function FindBasicformGrudTemp(ByVal AMGuid As String, ByVal ABGuid As String, ByVal ABCode As String, ByVal AGridTemp As Grid) As Integer
        Dim i As Integer
        Dim pos As Integer = -1

        With AGridTemp
            For i = 1 To .rows - 1
                If AMGuid = .cell(i, 1).Text And ABGuid = .cell(i, 2).Text And ABCode = .cell(i, 4).Text Then
                    pos = i
                End If
            Next
        End With

        Return pos
    End Function

    ''' <summary>
    ''' Sums the material amounts listed in each bill's column 31, per section, bill row and
    ''' material code. It then writes one td_BudgetBasicList_Bid row per combination. A scratch
    ''' FlexCell grid holds the running sums: columns 1 and 2 the section and bill GUIDs, 3 the
    ''' tender material ID, 4 the code, 5 the amount.
    ''' </summary>
    Public Function OutBudgetBasicList_Bid() As Boolean
        Dim i As Integer
        Dim sql As String

        Dim AGrid As Grid
        AGrid = New Grid
        AGrid.cols = 6
        AGrid.rows = 1

        Dim codes() As String
        Dim j, ifind As Integer
        Dim fbasicguid, firstbasic, mbguid As String

        fbasicguid = ""
        firstbasic = ""

        With fxmqd.gridm
            For i = 1 To .rows - 1

                ' Any section row (signs 1, 2, 11, 4, 5) switches the current section GUID. The
                ' rows after it belong to that section until the next section row.
                If .cell(i, 21).tag = "1" Or .cell(i, 21).tag = "2" Or .cell(i, 21).tag = "11" Or .cell(i, 21).tag = "4" Or .cell(i, 21).tag = "5" Then
                    fbasicguid = .cell(i, 1).tag
                Else
                    ' A bill row has a code, a quantity and DEMC False on column 23; its GUID keys
                    ' the sums.
                    If .cell(i, 3).Text <> "" And .cell(i, 12).Text <> "" And DEMC(.cell(i, 23).Text) = False Then
                        mbguid = .cell(i, 1).tag

                        ' Column 31 alternates code and amount. Example: "C1,1.5,C2,2,C1,0.5"
                        ' gives two sums for this bill, C1 = 2 and C2 = 2.
                        codes = Split(.cell(i, 31).Text, ",")

                        For j = 0 To codes.Length / 2 - 1
                            If codes(j * 2) <> "" Then

                                ifind = FindBasicformGrudTemp(fbasicguid, mbguid, codes(j * 2), AGrid)

                                If ifind = -1 Then
                                    AGrid.additem("", True)
                                    ifind = AGrid.rows - 1
                                    AGrid.cell(ifind, 5).Text = Val(codes(j * 2 + 1))
                                Else
                                    AGrid.cell(ifind, 5).Text = AGrid.cell(ifind, 5).doublevalue + Val(codes(j * 2 + 1))
                                End If

                                AGrid.cell(ifind, 1).Text = fbasicguid
                                AGrid.cell(ifind, 2).Text = mbguid
                                ' The tender material ID is the first |-separated field of
                                ' GetTenderBasicInfo for the code, refreshed on every hit.
                                firstbasic = GetTenderBasicInfo(codes(j * 2), 0)
                                AGrid.cell(ifind, 3).Text = firstbasic.Split("|").GetValue(0)
                                AGrid.cell(ifind, 4).Text = codes(j * 2)
                            End If
                        Next
                    End If

                End If

            Next

        End With

        With AGrid
            For i = 1 To .rows - 1
                ' The amount is written as a quoted string of the summed value.
                sql = "INSERT INTO td_BudgetBasicList_Bid (bubl_ProjectID,bubl_ManageNodeID,bubl_BudgetNodeID,bubl_BasicListID,bubl_Amount) values "
                sql = sql & "('" & ZT_PGuid & "','" & .cell(i, 1).Text & "','" & .cell(i, 2).Text _
                & "','" & SqlText(.cell(i, 3).Text) & "','" & .cell(i, 5).doublevalue & "')"

                CNN.Execute(sql)
            Next
        End With

        Return True
    End Function


    ''' <summary>
    ''' Writes the quota rows of a bill that borrows another bill's unit price. ANode is the
    ''' referenced bill. Each named child is scaled by ABillAmount over the referenced bill's
    ''' quantity (column 12 of its row) and written under AMGuid and ABGuid. Example: referenced
    ''' quantity 10, this bill 25, child amount 4 and price 3 give amount 10 and total 30, both
    ''' passed through Formatprice. The quota ID is the child's own column 1 GUID, so bills
    ''' referencing the same node share quota IDs.
    ''' </summary>
    Public Sub OutBudgetCalc_Bidyyqd(ByVal ABillAmount As Double, ByVal AMGuid As String, ByVal ABGuid As String, ByVal ANode As Node)
        Dim i, k As Integer
        Dim snode As Node
        Dim AMultValue As Double
        Dim sql As String


        With fxmqd.gridm
            AMultValue = ABillAmount / .cell(ANode.AbsIndex - 1, 12).doublevalue

            For i = 1 To ANode.Nodes.Count()
                snode = ANode.Nodes(i)
                If snode IsNot Nothing Then
                    k = snode.AbsIndex - 1

                    If .cell(k, 6).Text <> "" Then
                        If .cell(k, 1).tag = "" Then .cell(k, 1).tag = Guid.NewGuid().ToString().ToUpper()

                        sql = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        sql = sql & "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        sql = sql & "('" & ZT_PGuid & "','" & AMGuid & "','" & ABGuid & "','" & .cell(k, 1).tag & "'"

                        sql = sql & ",'" & SqlText(.cell(k, 43).tag) & "','" & SqlText(.cell(k, 5).Text) & "', '" & SqlText(.cell(k, 6).Text) & "', '" & SqlText(.cell(k, 10).Text) & "','"
                        sql = sql & Formatprice((.cell(k, 12).doublevalue * ABillAmount / .cell(ANode.AbsIndex - 1, 12).doublevalue)) & "'"
                        sql = sql & "," & .cell(k, 15).doublevalue
                        sql = sql & "," & Formatprice((Formatprice((.cell(k, 12).doublevalue * ABillAmount / .cell(ANode.AbsIndex - 1, 12).doublevalue)) * .cell(k, 15).doublevalue))
                        sql = sql & ",'" & SqlText(.cell(k, 20).Text) & "')"
                        CNN.Execute(sql)
                    End If
                End If
            Next
        End With

    End Sub

    ''' <summary>
    ''' Writes quota rows for bills in the sections signed 1, 2 or 11 to td_BudgetCalc_Bid. Walking
    ''' the grid in order, mguid holds the current section GUID and is cleared in measures and other
    ''' sections, so nothing there is written. bguid holds the latest bill. A bill yields its
    ''' referenced quotas, or itself when it has no children and is not provisional-price; a row
    ''' under a bill is written as a quota of that bill.
    ''' </summary>
    Public Function OutBudgetCalc_Bid() As Boolean
        Dim i As Integer
        Dim sql As String

        Dim mguid As String = ""
        Dim bguid As String = ""

        Dim snode, cnode As Node

        With fxmqd.gridm
            ' Starts at row 2; grid row n is tree node n+1.
            For i = 2 To .rows - 1
                snode = m_Root.FindNode(i + 1)


                If .cell(i, 21).tag = "1" Or .cell(i, 21).tag = "2" Or .cell(i, 21).tag = "11" Then
                    mguid = .cell(i, 1).tag
                ElseIf .cell(i, 21).tag = "4" Or .cell(i, 21).tag = "5" Then
                    mguid = ""
                Else
                    If .cell(i, 3).Text <> "" And .cell(i, 12).Text <> "" And DEMC(.cell(i, 23).Text) = False Then
                        bguid = .cell(i, 1).tag

                        ' A reference-price bill takes its quotas from the node GetBillyyPostion
                        ' finds for its column 15 tag. If no node is found, nothing is written for
                        ' it.
                        If .cell(i, 23).Text = "引用单价" And mguid <> "" Then
                            cnode = GetBillyyPostion(.cell(i, 15).tag)
                            If cnode IsNot Nothing Then
                                OutBudgetCalc_Bidyyqd(.cell(i, 12).doublevalue, mguid, bguid, cnode)
                            End If
                        ElseIf snode.Nodes.Count() = 0 And .cell(i, 23).Text <> "暂定价项目" And mguid <> "" Then

                            ' A childless bill is written as its own single quota. Its quota ID is
                            ' kept in the column 29 tag, separate from the column 1 GUID already
                            ' used as its budget node ID.
                            If .cell(i, 29).tag = "" Then .cell(i, 29).tag = Guid.NewGuid().ToString().ToUpper()

                            sql = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                            sql = sql & "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                            sql = sql & "('" & ZT_PGuid & "','" & mguid & "','" & bguid & "','" & .cell(i, 29).tag & "'"

                            sql = sql & ",'" & SqlText(.cell(i, 43).tag) & "','" & SqlText(.cell(i, 5).Text) & "', '" & SqlText(.cell(i, 6).Text) & "', '" & SqlText(.cell(i, 10).Text) & "','" & SqlText(.cell(i, 12).Text)
                            sql = sql & "'," & .cell(i, 15).doublevalue & "," & .cell(i, 17).doublevalue & ",'" & SqlText(.cell(i, 20).Text) & "')"
                            CNN.Execute(sql)

                        End If
                    ' A non-bill row whose parent row is a bill is written as a quota of that
                    ' bill. bguid holds that bill here because child rows follow their parent bill
                    ' in the grid.
                    ElseIf .cell(snode.Parent.AbsIndex - 1, 3).Text <> "" And .cell(snode.Parent.AbsIndex - 1, 12).Text <> "" And DEMC(.cell(snode.Parent.AbsIndex - 1, 23).Text) = False Then
                        If mguid <> "" Then
                            If .cell(i, 1).tag = "" Then .cell(i, 1).tag = Guid.NewGuid().ToString().ToUpper()

                            sql = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                            sql = sql & "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                            sql = sql & "('" & ZT_PGuid & "','" & mguid & "','" & bguid & "','" & .cell(i, 1).tag & "'"

                            sql = sql & ",'" & SqlText(.cell(i, 43).tag) & "','" & SqlText(.cell(i, 5).Text) & "', '" & SqlText(.cell(i, 6).Text) & "', '" & SqlText(.cell(i, 10).Text) & "','" & SqlText(.cell(i, 12).Text)
                            sql = sql & "'," & .cell(i, 15).doublevalue & "," & .cell(i, 17).doublevalue & ",'" & SqlText(.cell(i, 20).Text) & "')"
                            CNN.Execute(sql)
                        End If
                    End If

                End If
            Next
        End With

        Return True
    End Function
    ''' <summary>
    ''' Builds a dash-joined path of column 3 codes from the node up through its ancestors. It stops
    ''' at the first node whose level (column 5 tag) is 1 or less. Example: a level-3 row coded 2
    ''' under a level-2 row coded 1 returns "1-2".
    ''' </summary>
    Public Function GetIdx(ByVal Anode As Node) As String
        Dim AParentmN As Node = Anode
        Dim Atree As String = ""

        Do While AParentmN IsNot Nothing And Val(fxmqd.gridm.cell(AParentmN.AbsIndex - 1, 5).tag) > 1
            If Atree = "" Then
                Atree = fxmqd.gridm.cell(AParentmN.AbsIndex - 1, 3).Text
            Else
                Atree = fxmqd.gridm.cell(AParentmN.AbsIndex - 1, 3).Text & "-" & Atree
            End If

            AParentmN = AParentmN.Parent
        Loop
        Return Atree
    End Function


    ''' <summary>
    ''' Shows a message box for each direct child of ANode, giving its grid row, its name from
    ''' column 6 and the parent's name.
    ''' </summary>
    Public Sub OutPriceAnalysis_Bidde(ByVal ANode As Node)
        Dim i, k As Integer
        Dim snode As Node

        For i = 1 To ANode.Nodes.Count()
            snode = ANode.Nodes(i)
            If snode IsNot Nothing Then
                k = snode.AbsIndex - 1
                MsgBox(k & "|" & fxmqd.gridm.cell(k, 6).Text & "|" & fxmqd.gridm.cell(snode.Parent.AbsIndex - 1, 6).Text)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Writes unit-price analysis rows to td_PriceAnalysis_Bid for each quota row (DEMC True on
    ''' column 23) inside a section. Each quota gets one row per resource in column 41, then nine
    ''' fixed summary rows built from the cost list in column 27 and the rates in column 25. All of
    ''' them are numbered in sequence by k through GetTreedxIndex. Rows are keyed by the section
    ''' GUID, the parent bill's GUID and the quota's own GUID.
    ''' </summary>
    Public Function OutPriceAnalysis_Bid() As Boolean
        Dim i, j, k As Integer
        Dim sql, maguid, mbguid As String
        Dim bbsxs(), JJ(), Abasics() As String
        Dim pbasic, JHtzbyl, jjstr As String

        Dim bbsxsp As Double

        Dim ABasePriceTag As Double

        Dim pricetemp As Double
        Dim snode As Node

        ABasePriceTag = GetPValuebyCode("JDXS")


        Dim LDF As String
        Dim LDZJF, LDGLF As Double

        maguid = ""
        mbguid = ""
        pbasic = ""

        With fxmqd.gridm
            For i = 1 To .rows - 1

                JJ = Split(.cell(i, 26).Text, ",")
                snode = m_Root.FindNode(i + 1)


                ' Unlike OutBudgetCalc_Bid, measures and other sections (signs 4 and 5) also set
                ' the section GUID here, so their quotas are analysed too.
                If .cell(i, 21).tag = "1" Or .cell(i, 21).tag = "2" Or .cell(i, 21).tag = "11" Then
                    maguid = .cell(i, 1).tag
                ElseIf .cell(i, 21).tag = "4" Or .cell(i, 21).tag = "5" Then
                    maguid = .cell(i, 1).tag
                Else
                    If DEMC(.cell(i, 23).Text) = True And maguid <> "" Then

                        k = 1
                        ' The quota's parent row is its bill, and that row's GUID becomes
                        ' pran_BudgetNodeID.
                        mbguid = .cell(snode.Parent.AbsIndex - 1, 1).tag
                        JHtzbyl = .cell(i, 41).Text '人材机用量信息

                        If .cell(i, 12).doublevalue = 0 Then
                            jjstr = 1
                        Else
                            jjstr = .cell(i, 12).doublevalue
                        End If

                        ' Column 25 holds the rates for the summary rows: items 0 to 3 serve
                        ' measures, indirect cost, profit and tax, so it must hold at least four
                        ' items.
                        bbsxs = Split(.cell(i, 25).Text, ",")

                        If JHtzbyl <> "" Then
                            ' Column 41 is a list of code, amount, factor triples. Triples with an
                            ' empty code or a zero amount are skipped and do not use up a number.
                            For j = 0 To JHtzbyl.Split(",").Length / 3 - 1
                                If JHtzbyl.Split(",").GetValue(j * 3) <> "" And Val(JHtzbyl.Split(",").GetValue(j * 3 + 1)) <> 0 Then
                                    pbasic = GetTenderBasicInfo(JHtzbyl.Split(",").GetValue(j * 3), 1)
                                    ' pbasic is the |-separated record from GetTenderBasicInfo.
                                    ' Field 0 goes to pran_BasicListFXID, fields 2 and 3 to name
                                    ' and unit, and field 4 is the unit price. The row total is
                                    ' price × amount × factor.
                                    pricetemp = Val(pbasic.Split("|").GetValue(4)) * Val(JHtzbyl.Split(",").GetValue(j * 3 + 1))
                                    bbsxsp = pricetemp * Val(JHtzbyl.Split(",").GetValue(j * 3 + 2))
                                    '在此处可判断材料类别，计算相应的价格，得到LDF等

                                    '此处设置不为定额材料时调整系数为1
                                    Select Case DM.gljfl(JHtzbyl.Split(",").GetValue(j * 3))
                                        ' For these DM.gljfl values the total is divided by 100,
                                        ' and the factor itself is reported as the price with the
                                        ' amount unchanged. Example: price 5, amount 2, factor 110
                                        ' give total 11, shown as amount 2 at 110.
                                        Case "11", "21", "22", "23", "31", "32", "33", "35"
                                            bbsxsp = bbsxsp / 100
                                            LDZJF = Val(JHtzbyl.Split(",").GetValue(j * 3 + 2))
                                            LDGLF = Val(JHtzbyl.Split(",").GetValue(j * 3 + 1))
                                        ' Otherwise the price is the resource's own price and the
                                        ' amount is amount × factor. Example: price 5, amount 2,
                                        ' factor 1.1 give amount 2.2 at 5, total 11.
                                        Case Else
                                            LDZJF = CDbl(pbasic.Split("|").GetValue(4))
                                            LDGLF = Val(JHtzbyl.Split(",").GetValue(j * 3 + 1)) * Val(JHtzbyl.Split(",").GetValue(j * 3 + 2))
                                    End Select

                                    LDF = bbsxsp

                                    sql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                                    sql = sql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                                    sql = sql & "('" & ZT_PGuid & "','" & maguid & "','" & mbguid & "','" & .cell(i, 1).tag
                                    sql = sql & "'" + ",'" & SqlText(pbasic.Split("|").GetValue(0)) & "','" & GetTreedxIndex("", k) & "', '" & SqlText(.cell(i, 43).tag) & "', '" & SqlText(.cell(i, 5).Text) & "','" & SqlText(.cell(i, 30).Text) & "'"
                                    sql = sql + ",'" & SqlText(.cell(i, 28).Text & .cell(i, 10).Text) & "','" & SqlText(pbasic.Split("|").GetValue(2)) & "','" & SqlText(pbasic.Split("|").GetValue(3)) & "','" & LDGLF & "'"
                                    sql = sql & ",'" & LDZJF & "'," & LDF
                                    ' pran_Type is 2 for every row this method writes. For
                                    ' resources pran_CostType comes from GetBasictypeByCode, while
                                    ' each summary row below uses a fixed value.
                                    sql = sql & ",2," & GetBasictypeByCode(JHtzbyl.Split(",").GetValue(j * 3)) & " ,'" & SqlText(.cell(i, 20).Text) & "')"

                                    CNN.Execute(sql)
                                    k = k + 1
                                End If
                            Next
                        End If


                        ' Column 27 is the quota's cost breakdown. The summary rows read items 3,
                        ' 5 to 12, 19, 29 and 32, so it must split into at least 33 items; a
                        ' shorter list raises an exception that ends the export.
                        Abasics = Split(.cell(i, 27).Text, ",")

                        '直接工程费小计
                        sql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                        sql = sql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                        ' Summary rows reference no resource, so each gets a fresh GUID as
                        ' pran_BasicListFXID.
                        sql = sql & "('" & ZT_PGuid & "','" & maguid & "','" & mbguid & "','" & .cell(i, 1).tag _
                        & "','" & System.Guid.NewGuid().ToString().ToUpper() & "','" & GetTreedxIndex("", k) & "', '" & SqlText(.cell(i, 43).tag) & "', '" & SqlText(.cell(i, 5).Text) & "','" & SqlText(.cell(i, 30).Text) & "'"
                        sql = sql + ",'" & SqlText(.cell(i, 28).Text & .cell(i, 10).Text) & "','直接工程费小计','元',''"

                        ' Direct-cost subtotal: item 3 as total, with no rate or base, cost type
                        ' 4.
                        sql = sql + ",''," & Val(Abasics(3))
                        sql = sql + ",2,4 ,'')"
                        CNN.Execute(sql)

                        k = k + 1

                        ' 措施费
                        sql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                        sql = sql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                        sql = sql & "('" & ZT_PGuid & "','" & maguid & "','" & mbguid & "','" & .cell(i, 1).tag _
                        & "','" & System.Guid.NewGuid().ToString().ToUpper() & "','" & GetTreedxIndex("", k) & "', '" & SqlText(.cell(i, 43).tag) & "', '" & SqlText(.cell(i, 5).Text) & "','" & SqlText(.cell(i, 30).Text) & "'"
                        ' Rate rows put the rate with a % sign in pran_MacAmount, the base in
                        ' pran_MacPrice and the result in pran_MacTotal. For measures: rate item 0
                        ' of column 25, base item 3 (the same figure as the subtotal row), result
                        ' item 5.
                        sql = sql + ",'" & SqlText(.cell(i, 28).Text & .cell(i, 10).Text) & "','措施费','元','" & SqlText(bbsxs(0)) & "%'"

                        sql = sql + ",'" & Val(Abasics(3)) & "'," & Val(Abasics(5))
                        sql = sql + ",2,5 ,'')"
                        CNN.Execute(sql)
                        k = k + 1

                        ' 间接费
                        sql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                        sql = sql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                        sql = sql & "('" & ZT_PGuid & "','" & maguid & "','" & mbguid & "','" & .cell(i, 1).tag _
                        & "','" & System.Guid.NewGuid().ToString().ToUpper() & "','" & GetTreedxIndex("", k) & "', '" & SqlText(.cell(i, 43).tag) & "', '" & SqlText(.cell(i, 5).Text) & "','" & SqlText(.cell(i, 30).Text) & "'"

                        ' Indirect cost: rate item 1, base item 6, result item 7, cost type 7.
                        sql = sql + ",'" & SqlText(.cell(i, 28).Text & .cell(i, 10).Text) & "','间接费','元','" & SqlText(bbsxs(1)) & "%'"

                        sql = sql + ",'" & Val(Abasics(6)) & "'," & Val(Abasics(7))
                        sql = sql + ",2,7 ,'')"
                        CNN.Execute(sql)
                        k = k + 1

                        ' 利润
                        sql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                        sql = sql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                        sql = sql & "('" & ZT_PGuid & "','" & maguid & "','" & mbguid & "','" & .cell(i, 1).tag _
                        & "','" & System.Guid.NewGuid().ToString().ToUpper() & "','" & GetTreedxIndex("", k) & "', '" & SqlText(.cell(i, 43).tag) & "', '" & SqlText(.cell(i, 5).Text) & "','" & SqlText(.cell(i, 30).Text) & "'"
                        ' Profit: rate item 2, base item 8, result item 9, cost type 8.
                        sql = sql + ",'" & SqlText(.cell(i, 28).Text & .cell(i, 10).Text) & "','利润','元','" & SqlText(bbsxs(2)) & "%'"

                        sql = sql + ",'" & Val(Abasics(8)) & "'," & Val(Abasics(9))

                        sql = sql + ",2,8 ,'')"
                        CNN.Execute(sql)
                        k = k + 1

                        ' 人工补差
                        sql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                        sql = sql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                        sql = sql & "('" & ZT_PGuid & "','" & maguid & "','" & mbguid & "','" & .cell(i, 1).tag _
                        & "','" & System.Guid.NewGuid().ToString().ToUpper() & "','" & GetTreedxIndex("", k) & "', '" & SqlText(.cell(i, 43).tag) & "', '" & SqlText(.cell(i, 5).Text) & "','" & SqlText(.cell(i, 30).Text) & "'"

                        sql = sql + ",'" & SqlText(.cell(i, 28).Text & .cell(i, 10).Text) & "','人工补差','元',''"

                        ' Labour difference: total only, item 29, cost type 12.
                        sql = sql + ",''," & Val(Abasics(29))
                        sql = sql + ",2,12 ,'')"
                        CNN.Execute(sql)
                        k = k + 1

                        ' 材料补差
                        sql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                        sql = sql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                        sql = sql & "('" & ZT_PGuid & "','" & maguid & "','" & mbguid & "','" & .cell(i, 1).tag _
                        & "','" & System.Guid.NewGuid().ToString().ToUpper() & "','" & GetTreedxIndex("", k) & "', '" & SqlText(.cell(i, 43).tag) & "', '" & SqlText(.cell(i, 5).Text) & "','" & SqlText(.cell(i, 30).Text) & "'"

                        sql = sql + ",'" & SqlText(.cell(i, 28).Text & .cell(i, 10).Text) & "','材料补差','元',''"
                        ' Material difference: total only, item 10, cost type 9.
                        sql = sql + ",''," & Val(Abasics(10))
                        sql = sql + ",2,9 ,'')"
                        CNN.Execute(sql)
                        k = k + 1

                        ' 税金
                        sql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                        sql = sql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                        sql = sql & "('" & ZT_PGuid & "','" & maguid & "','" & mbguid & "','" & .cell(i, 1).tag _
                        & "','" & System.Guid.NewGuid().ToString().ToUpper() & "','" & GetTreedxIndex("", k) & "', '" & SqlText(.cell(i, 43).tag) & "', '" & SqlText(.cell(i, 5).Text) & "','" & SqlText(.cell(i, 30).Text) & "'"
                        ' Tax: rate item 3, base item 11, result item 12, cost type 10.
                        sql = sql + ",'" & SqlText(.cell(i, 28).Text & .cell(i, 10).Text) & "','税金','元','" & SqlText(bbsxs(3)) & "%'"
                        sql = sql + ",'" & Val(Abasics(11)) & "'," & Val(Abasics(12))
                        sql = sql + ",2,10 ,'')"
                        CNN.Execute(sql)
                        k = k + 1


                        ' 合计
                        sql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                        sql = sql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                        sql = sql & "('" & ZT_PGuid & "','" & maguid & "','" & mbguid & "','" & .cell(i, 1).tag _
                        & "','" & System.Guid.NewGuid().ToString().ToUpper() & "','" & GetTreedxIndex("", k) & "', '" & SqlText(.cell(i, 43).tag) & "', '" & SqlText(.cell(i, 5).Text) & "','" & SqlText(.cell(i, 30).Text) & "'"

                        sql = sql + ",'" & SqlText(.cell(i, 28).Text & .cell(i, 10).Text) & "','合计','元',''"

                        ' Grand total is item 19 with cost type 999; the unit-price row after it
                        ' takes item 32 with cost type 13.
                        sql = sql + ",''," & Val(Abasics(19))
                        sql = sql + ",2,999,'')"
                        CNN.Execute(sql)
                        k = k + 1

                        ' 单价
                        sql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                        sql = sql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                        sql = sql & "('" & ZT_PGuid & "','" & maguid & "','" & mbguid & "','" & .cell(i, 1).tag _
                        & "','" & System.Guid.NewGuid().ToString().ToUpper() & "','" & GetTreedxIndex("", k) & "', '" & SqlText(.cell(i, 43).tag) & "', '" & SqlText(.cell(i, 5).Text) & "','" & SqlText(.cell(i, 30).Text) & "'"
                        sql = sql + ",'" & SqlText(.cell(i, 28).Text & .cell(i, 10).Text) & "','单价','元',''"
                        sql = sql + ",''," & Val(Abasics(32))
                        sql = sql + ",2,13,'')"
                        CNN.Execute(sql)
                        k = k + 1
                    End If
                End If
            Next

        End With

        Return True
    End Function

    ''' <summary>
    ''' Looks up a material code in fclk.grid1 and returns "price|category|column 6" from the first
    ''' matching row. An unknown code returns "|", which splits into two empty fields.
    ''' </summary>
    Public Function GetBasicPrice(ByVal Acode As String) As String
        Dim i As Integer

        With fclk.grid1
            For i = 1 To .rows - 1
                If .cell(i, 1).Text = Acode Then
                    Return .cell(i, 5).Text & "|" + .cell(i, GRID_COL("材料分类")).Text & "|" + .cell(i, 6).Text
                End If
            Next
        End With

        Return "|"
    End Function

    ''' <summary>
    ''' Writes one td_ConcreteAnalysis_Bid row per concrete mix that has a nonzero column 15 and a
    ''' component list in column 12. Components are sorted by the category GetBasicPrice reports
    ''' into six slots of four values each (amount, price, total, column 6 value), in the order of
    ''' the insert's column groups. j numbers the written mixes from 1.
    ''' </summary>
    Public Function OutConcreteAnalysis_Bid() As Boolean
        Dim i, j, k As Integer
        Dim sql As String
        Dim basicsarr() As String
        Dim amountarr() As String
        Dim basicsarr2() As String

        ReDim amountarr(24)

        With fhntk.BG_HNT
            j = 1
            For i = 1 To .rows - 1
                If .cell(i, 15).doublevalue <> 0 And .cell(i, 12).Text <> "" Then
                    ' Slots start at "0" for every mix, so a category the mix lacks is written as
                    ' zeros.
                    For k = 0 To 23
                        amountarr(k) = "0"
                    Next
                    basicsarr = Split(.cell(i, 12).Text, ",")

                    ' Column 12 holds code, amount, factor triples, and the stored amount is
                    ' amount × factor through FormatAmount. A second component of the same
                    ' category overwrites the first.
                    For k = 0 To basicsarr.Length / 3 - 1
                        If basicsarr(k * 3) <> "" Then
                            basicsarr2 = Split(GetBasicPrice(basicsarr(k * 3)), "|")
                            ' An unknown code yields an empty category that matches no case, so
                            ' its third field is never read.
                            Select Case basicsarr2(1)

                                Case "水泥"
                                    ' Example: amount 300, factor 1.05 and price 0.4 give amount
                                    ' 315 and total 126 before formatting.
                                    amountarr(0) = FormatAmount(basicsarr(k * 3 + 1) * Val(basicsarr(k * 3 + 2)))

                                    amountarr(1) = Val(basicsarr2(0))
                                    amountarr(2) = Formatprice(Val(basicsarr2(0)) * Val(amountarr(0)))
                                    amountarr(3) = Val(basicsarr2(2))
                                Case "砂"
                                    amountarr(4) = FormatAmount(basicsarr(k * 3 + 1) * Val(basicsarr(k * 3 + 2)))

                                    amountarr(5) = Val(basicsarr2(0))
                                    amountarr(6) = Formatprice(Val(basicsarr2(0)) * Val(amountarr(4)))
                                    amountarr(7) = Val(basicsarr2(2))
                                Case "碎石", "卵石", "石子"
                                    amountarr(8) = FormatAmount(basicsarr(k * 3 + 1) * Val(basicsarr(k * 3 + 2)))
                                    amountarr(9) = Val(basicsarr2(0))
                                    amountarr(10) = Formatprice(Val(basicsarr2(0)) * Val(amountarr(8)))
                                    amountarr(11) = Val(basicsarr2(2))
                                Case "水"
                                    amountarr(12) = FormatAmount(basicsarr(k * 3 + 1) * Val(basicsarr(k * 3 + 2)))
                                    amountarr(13) = Val(basicsarr2(0))
                                    amountarr(14) = Formatprice(Val(basicsarr2(0)) * Val(amountarr(12)))
                                    amountarr(15) = Val(basicsarr2(2))
                                Case "粉煤灰"
                                    amountarr(16) = FormatAmount(basicsarr(k * 3 + 1) * Val(basicsarr(k * 3 + 2)))
                                    amountarr(17) = Val(basicsarr2(0))
                                    amountarr(18) = Formatprice(Val(basicsarr2(0)) * Val(amountarr(16)))
                                    amountarr(19) = Val(basicsarr2(2))
                                Case "外加剂"
                                    amountarr(20) = FormatAmount(basicsarr(k * 3 + 1) * Val(basicsarr(k * 3 + 2)))
                                    amountarr(21) = Val(basicsarr2(0))
                                    amountarr(22) = Formatprice(Val(basicsarr2(0)) * Val(amountarr(20)))
                                    amountarr(23) = Val(basicsarr2(2))
                            End Select
                        End If
                    Next

                    If .cell(i, 1).tag = "" Then .cell(i, 1).tag = Guid.NewGuid().ToString().ToUpper()

                    sql = "INSERT INTO td_ConcreteAnalysis_Bid (coan_ProjectID,coan_ConcreteID,coan_Idx,coan_Code,coan_Name,coan_Spec,coan_Unit,coan_Grade,coan_Price"
                    sql = sql & ",coan_SNAmount,coan_SNPrice,coan_SNTotal,Coan_SNBCPrice,coan_ShaAmount,coan_ShaPrice,coan_ShaTotal,Coan_ShaBCPrice,coan_ShiAmount,coan_ShiPrice,coan_ShiTotal,Coan_ShiBCPrice"
                    sql = sql & ",coan_ShuiAmount,coan_ShuiPrice,coan_ShuiTotal,Coan_ShuiBCPrice,coan_FMHAmount,coan_FMHPrice,coan_FMHTotal,Coan_FMHBCPrice,coan_WJJAmount,coan_WJJPrice,Coan_WJJBCPrice"
                    sql = sql & ",coan_WJJTotal,coan_CLJC) values "
                    sql = sql & "('" & ZT_PGuid & "','" & .cell(i, 1).tag & "','" & j & "','" & SqlText(.cell(i, 1).Text) & "'"

                    sql = sql & ",'" & SqlText(.cell(i, 3).Text & .cell(i, 4).Text) & "','" & SqlText(.cell(i, 5).Text) & "', '" & SqlText(.cell(i, 8).Text) & "','" & SqlText(.cell(i, 6).Text) & "'," & Val(.cell(i, 9).Text)
                    sql = sql & ",'" & amountarr(0) & "'," & amountarr(1) & "," & amountarr(2) & "," & amountarr(3)
                    sql = sql & ",'" & amountarr(4) & "'," & amountarr(5) & "," & amountarr(6) & "," & amountarr(7)
                    sql = sql & ",'" & amountarr(8) & "'," & amountarr(9) & "," & amountarr(10) & "," & amountarr(11)
                    sql = sql & ",'" & amountarr(12) & "'," & amountarr(13) & "," & amountarr(14) & "," & amountarr(15)
                    sql = sql & ",'" & amountarr(16) & "'," & amountarr(17) & "," & amountarr(18) & "," & amountarr(19)
                    ' The column list puts Coan_WJJBCPrice before coan_WJJTotal, so the last group
                    ' is written as amount, price, column 6 value, total to match.
                    sql = sql & ",'" & amountarr(20) & "'," & amountarr(21) & "," & amountarr(23) & "," & amountarr(22)
                    ' coan_CLJC takes column 10, and coan_Price is Val of column 9.
                    sql = sql & "," & .cell(i, 10).doublevalue & ")"

                    CNN.Execute(sql)
                    j = j + 1
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Writes one td_MachineryAnalysis_Bid row per machine that has a nonzero column 15 and a
    ''' resource list in column 12. It works like the concrete analysis but is keyed by resource
    ''' code instead of category. Each of eight fixed codes fills a group of amount, GetBasicPrice
    ''' price and their product; other codes are ignored.
    ''' </summary>
    Public Function OutMachineryAnalysis_Bid() As Boolean
        Dim i, j, k As Integer
        Dim sql As String
        Dim basicsarr() As String
        Dim amountarr() As String
        Dim basicsarr2() As String

        ReDim amountarr(24)

        ' GRID1 and grid1 name the same member, since VB identifiers ignore case.
        With fjxk.GRID1
            j = 1
            For i = 1 To .rows - 1
                If .cell(i, 15).doublevalue <> 0 And .cell(i, 12).Text <> "" Then
                    For k = 0 To 23
                        amountarr(k) = "0"
                    Next
                    basicsarr = Split(.cell(i, 12).Text, ",")

                    ' Column 12 here holds code, amount pairs, not triples.
                    For k = 0 To basicsarr.Length / 2 - 1
                        If basicsarr(k * 2) <> "" Then
                            basicsarr2 = Split(GetBasicPrice(basicsarr(k * 2)), "|")
                            Select Case basicsarr(k * 2)
                                Case "C0002"
                                    amountarr(0) = Val(basicsarr(k * 2 + 1))
                                    amountarr(1) = Val(basicsarr2(0))
                                    amountarr(2) = Val(basicsarr2(0)) * Val(basicsarr(k * 2 + 1))
                                Case "C0100"
                                    amountarr(3) = Val(basicsarr(k * 2 + 1))
                                    amountarr(4) = Val(basicsarr2(0))
                                    amountarr(5) = Val(basicsarr2(0)) * Val(basicsarr(k * 2 + 1))
                                Case "C0101"
                                    amountarr(6) = Val(basicsarr(k * 2 + 1))
                                    amountarr(7) = Val(basicsarr2(0))
                                    amountarr(8) = Val(basicsarr2(0)) * Val(basicsarr(k * 2 + 1))
                                Case "C0102"
                                    amountarr(9) = Val(basicsarr(k * 2 + 1))
                                    amountarr(10) = Val(basicsarr2(0))
                                    amountarr(11) = Val(basicsarr2(0)) * Val(basicsarr(k * 2 + 1))
                                Case "C0103"
                                    amountarr(12) = Val(basicsarr(k * 2 + 1))
                                    amountarr(13) = Val(basicsarr2(0))
                                    amountarr(14) = Val(basicsarr2(0)) * Val(basicsarr(k * 2 + 1))
                                Case "C0104"
                                    amountarr(15) = Val(basicsarr(k * 2 + 1))
                                    amountarr(16) = Val(basicsarr2(0))
                                    amountarr(17) = Val(basicsarr2(0)) * Val(basicsarr(k * 2 + 1))
                                ' C0106 fills the seventh group and C0105 the eighth, matching the
                                ' order of the column list.
                                Case "C0106"
                                    amountarr(18) = Val(basicsarr(k * 2 + 1))
                                    amountarr(19) = Val(basicsarr2(0))
                                    amountarr(20) = Val(basicsarr2(0)) * Val(basicsarr(k * 2 + 1))
                                Case "C0105"
                                    amountarr(21) = Val(basicsarr(k * 2 + 1))
                                    amountarr(22) = Val(basicsarr2(0))
                                    amountarr(23) = Val(basicsarr2(0)) * Val(basicsarr(k * 2 + 1))
                            End Select
                        End If
                    Next

                    If .cell(i, 1).tag = "" Then .cell(i, 1).tag = Guid.NewGuid().ToString().ToUpper()

                    sql = "INSERT INTO td_MachineryAnalysis_Bid(maan_ProjectID,maan_MachineryID,maan_Idx,maan_Code,maan_Name,maan_Spec,maan_Unit,maan_Price,maan_FirPrice,maan_SecPrice"
                    sql = sql & ",maan_RGAmount,maan_RGPrice,maan_RGTotal,maan_QYAmount,maan_QYPrice,maan_QYTotal,maan_CYAmount,maan_CYPrice"
                    sql = sql & ",maan_CYTotal,maan_DianAmount,maan_DianPrice,maan_DianTotal,maan_FengAmount,maan_FengPrice,maan_FengTotal,maan_ShuiAmount"
                    sql = sql & ",maan_ShuiPrice,maan_ShuiTotal,maan_MCAmount,maan_MCPrice,maan_MCTotal,maan_MeiAmount,maan_MeiPrice,maan_MeiTotal,maan_JXJC) values "
                    sql = sql & "('" & ZT_PGuid & "','" & .cell(i, 1).tag & "'," & j & ",'" & SqlText(.cell(i, 1).Text) & "','" & SqlText(.cell(i, 2).Text) & "'"

                    ' maan_Price is Val of column 5, the first and second prices come from columns
                    ' 9 and 10, and maan_JXJC (appended last) takes column 6.
                    sql = sql & ",'" & SqlText(.cell(i, 3).Text) & "','" & SqlText(.cell(i, 4).Text) & "'," & Val(.cell(i, 5).Text) & "," & .cell(i, 9).doublevalue & "," & .cell(i, 10).doublevalue
                    sql = sql & ",'" & amountarr(0) & "'," & amountarr(1) & "," & amountarr(2)
                    sql = sql & ",'" & amountarr(3) & "'," & amountarr(4) & "," & amountarr(5)
                    sql = sql & ",'" & amountarr(6) & "'," & amountarr(7) & "," & amountarr(8)
                    sql = sql & ",'" & amountarr(9) & "'," & amountarr(10) & "," & amountarr(11)
                    sql = sql & ",'" & amountarr(12) & "'," & amountarr(13) & "," & amountarr(14)
                    sql = sql & ",'" & amountarr(15) & "'," & amountarr(16) & "," & amountarr(17)
                    sql = sql & ",'" & amountarr(18) & "'," & amountarr(19) & "," & amountarr(20)
                    sql = sql & ",'" & amountarr(21) & "'," & amountarr(22) & "," & amountarr(23)
                    sql = sql & "," & .cell(i, 6).doublevalue & ")"

                    CNN.Execute(sql)
                    j = j + 1
                End If
            Next
        End With

        Return True
    End Function
End Class
