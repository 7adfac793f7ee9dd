' Exports the project held in FXMQD.GridM and the material, machinery and concrete grids into a
' copy of a template database, one INSERT per record, and then places the finished file at the
' path typed on Tenderfrm. Button_Click drives the export: it copies the template to a temp file,
' opens CNN, and calls the Out* methods in a fixed order. It then closes the connection and copies
' the temp file to the target. The methods share the ZT_PGuid project key and the GUIDs kept in
' the column-1 tags of FXMQD.GridM, FCLK.GRID1, FJXK.GRID1 and FHNTK.BG_HNT: the first method to
' reach a row with an empty tag assigns its GUID, and later methods reuse it as a foreign key.
' Rows of FXMQD.GridM are classed by their column-21 tag (1, 2 and 11 for budget sections, 4 for
' measures, 5 for other items) and nested by the level number in their column-5 tag.
Imports System.Data.OleDb
Public Class ZT_WZBid

#Region "  模块变量定义 "
    ''' <summary>
    ''' Export outcome flag. Button_Click sets it True before exporting, OutBidInfo clears it when
    ''' the compiling date is empty, and the final branch of Button_Click reads it to choose between
    ''' the success path and the failure message.
    ''' </summary>
    Dim mysuccess As Boolean
    Dim myDataAdapter As OleDbDataAdapter
    Dim myDataSet As DataSet
    Dim intTopRow As Integer
    Dim intCurrentCol As Integer
#End Region

    ''' <summary>
    ''' Doubles each single quote so the text can sit inside a '...' SQL literal; for example a'b
    ''' becomes a''b. Names, units and memos below pass through it, while GUID tags and numbers are
    ''' concatenated as they are.
    ''' </summary>
    Private Function SqlText(ByVal AText As String) As String
        Return Replace(AText, "'", "''")
    End Function

    ''' <summary>
    ''' Returns the first row of FXMQD.GridM, counting from row 0, whose column-21 tag equals Asign,
    ''' or -1 when no row matches. Callers pass integers such as 1 or 11, which Visual Basic
    ''' converts to the strings "1" and "11" before the comparison.
    ''' </summary>
    Function GetPositionBySign(ByVal Asign As String) As Integer
        Dim i As Integer
        With FXMQD.GridM
            For i = 0 To .Rows - 1
                If .Cell(i, 21).Tag = Asign Then
                    GetPositionBySign = i
                    Exit Function
                End If
            Next
        End With
        GetPositionBySign = -1
    End Function

    '组件触发代码
    Sub Button_Click()
        ' Runs the whole export. An empty path only moves focus back to the text box. Otherwise
        ' the steps below must keep their order, because later Out* methods read GUIDs that
        ' earlier ones write into the grids.
        Dim FilePath As String
        FilePath = Tenderfrm.TextBox1.Text
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        If Trim(FilePath) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If

        '产生建立层次关系
        Jllevel()


        ' An existing project key is kept, so repeated exports in one session write the same
        ' ZT_PGuid; every INSERT below stamps its row with it.
        If ZT_PGuid = "" Then
            ZT_PGuid = Guid.NewGuid().ToString().ToUpper
        End If

        ' The old target is removed before anything is exported. If an Out* method throws, the
        ' target path is left without a file while the partly filled temp file remains.
        If My.Computer.FileSystem.FileExists(FilePath) = True Then My.Computer.FileSystem.DeleteFile(FilePath)

        ' Reset on every run; only OutBidInfo sets it back to False.
        mysuccess = True

        '初始化路径
        initPath()
        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10

        ' The export fills a fresh copy of the template at ZT_TempPath, and that copy is what gets
        ' copied to the user's path at the end.
        FileCopy(ZT_MbPath, ZT_TempPath)

        '连接数据库
        connectdatebase()
        ' Any exception from the steps below closes the connection and is rethrown unchanged, and
        ' the copy to FilePath is then skipped.
        Try
        Tenderfrm.Label2.Text = "正在导出项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 15

        '导出项目划分表()
        OutProject()

        '导出版本信息表()
        OutVerInfo()

        '计算基本单位信息

        CLCXJS.Jsdjhejzj()

        '计算所有基本单价
        CompelseBasic()

        '导出清单单价分析
        CLSJCL.qddjfxb()

        '导出统计表()
        OutManageNode()

        ' The budget-section exports below read the section GUIDs that OutManageNode stored in
        ' column 1, so they must run after it.
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."
        Dim ii As Integer
        ' Only the first row tagged with each sign is exported as a section here, whereas
        ' OutManageNode and OutCostSum visit every row tagged 1, 2 or 11.
        ii = GetPositionBySign(1)
        If ii <> -1 Then
            OutBudgetNode(ii)
        End If

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 20
        ii = GetPositionBySign(2)
        If ii <> -1 Then
            OutBudgetNode(ii)
        End If

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 25
        ii = GetPositionBySign(11)
        If ii <> -1 Then
            OutBudgetNode(ii)
        End If

        Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 30
        ' Sign 4 marks the temporary-works section, which goes to the measures table.
        ii = GetPositionBySign(4)
        If ii <> -1 Then
            OutMeasuresNode(ii)
        End If

        Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 35

        ' Sign 5 marks the other-items section.
        ii = GetPositionBySign(5)
        If ii <> -1 Then
            OutOtherNode(ii)
        End If

        Tenderfrm.Label2.Text = "正在导出招标指定分析费用项表"
        Tenderfrm.ProgressBar1.Value = 35

        ' Writes the single tax row of the other-cost table.
        OutOtherCost()

        Tenderfrm.Label2.Text = "正在导出招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 40

        OutBasicList()
        Tenderfrm.Label2.Text = "正在导出工程造价汇总表..."
        Tenderfrm.ProgressBar1.Value = 45
        OutCostSum()
        '导出投标信息表()
        Tenderfrm.Label2.Text = "正在导出投标信息表 ..."
        Tenderfrm.ProgressBar1.Value = 50
        ' An empty compiling date does not stop the export: OutBidInfo only clears mysuccess, and
        ' the remaining steps still run.
        OutBidInfo()

        Tenderfrm.Label2.Text = "正在导出工料机汇总表 ..."
        Tenderfrm.ProgressBar1.Value = 55

        OutBasicListFX_Bid()

        Tenderfrm.Label2.Text = "正在导出清单工料机分析表 ..."
        Tenderfrm.ProgressBar1.Value = 60

        ' OutBudgetBasicList_Bid, OutBudgetCalc_Bid and OutPriceAnalysis_Bid each walk FXMQD.GridM
        ' on their own, tracking the current section from the column-21 tags as they go.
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
        ' Runs last and stamps the BidFile table with the encrypted project name.
        UpdateBidFile()
        Tenderfrm.ProgressBar1.Value = 95
        Catch
            ' The connection is closed before the exception propagates. The temp file is neither
            ' copied nor deleted.
            Closeconnectdatebase()
            Throw
        End Try
        Closeconnectdatebase()
        ' This copy runs whether or not mysuccess is True.
        FileCopy(ZT_TempPath, FilePath)
        Tenderfrm.ProgressBar1.Value = 100
        ' Only on success is the temp file deleted and the form closed and disposed; on failure
        ' the form stays open after the message.
        If mysuccess Then
            Tenderfrm.Label2.Text = "导出成功！"
            My.Computer.FileSystem.DeleteFile(ZT_TempPath)
            MsgBox("导出成功！")
            Tenderfrm.Close()
            Tenderfrm.Dispose()
        Else
            Tenderfrm.Label2.Text = "导出失败！"
            MsgBox("导出失败！")
        End If

    End Sub

    ''' <summary>
    ''' Writes the one td_Project row: the shared project GUID, the name GetPValuebyCode returns for
    ''' code GCMC, and type 2. A failing Execute surfaces as an exception in Button_Click rather
    ''' than as a False result.
    ''' </summary>
    Function OutProject() As Boolean
        Dim Astr As String
        Astr = "INSERT INTO  td_Project  (proj_ProjectID,proj_Name,proj_Type) values ("

        Astr = Astr & "'" & ZT_PGuid & "','" & SqlText(ModuleZTcontrol.GetPValuebyCode("GCMC")) & "',2)"
        CNN.Execute(Astr)
        OutProject = True
    End Function

    ''' <summary>
    ''' Writes the one td_VerInfo row with ZT_AreaID and the fixed values 3 and 1 for vein_Budget
    ''' and vein_Struct. ZT_AreaID is concatenated unquoted, so it must hold a number for the SQL to
    ''' parse.
    ''' </summary>
    Function OutVerInfo() As Boolean
        Dim Astr As String
        '具体表的操作
        Astr = "INSERT INTO  td_VerInfo (vein_ProjectID,vein_AreaID,vein_Budget,vein_Struct) values ("

        Astr = Astr & "'" & ZT_PGuid & "'," & ZT_AreaID & "," & 3 & "," & 1 & ")"
        CNN.Execute(Astr)
        OutVerInfo = True
    End Function

    '更新投标信息表(招标标识)
    Function UpdateBidinfo() As Boolean

        ' The four strings start empty so they still hold a value if GetValueList leaves any of
        ' them untouched.
        Dim Name, biin_Date, biin_Writer, biin_corporate As String
        biin_Date = ""
        Name = ""
        biin_Writer = ""
        biin_corporate = ""
        GetValueList(biin_Date, Name, biin_Writer, biin_corporate)
        Dim Astr As String
        ' The UPDATE has no WHERE clause, so it rewrites every row of td_BidInfo with the project
        ' key, the GetValueList fields and the NetDog.dogCode text.
        Astr = "update  td_BidInfo  set biin_ProjectID='" & ZT_PGuid & "',biin_Name='" & SqlText(Name) & "'"
        Astr = Astr & ",biin_Corporate='" & SqlText(biin_Writer) & "',biin_Writer='" & SqlText(biin_corporate) & "'"
        Astr = Astr & ",biin_WriteDate='" & SqlText(biin_Date) & "',biin_bugdtdogid='" & NetDog.dogCode.ToString() & "'"
        CNN.Execute(Astr)
        UpdateBidinfo = True
    End Function

    '更新投标信息表(招标标识)
    Function UpdateBidFile() As Boolean

        Dim Name, FileSource As String

        Name = ModuleZTcontrol.GetPValuebyCode("GCMC")

        ' Like the td_BidInfo update, this has no WHERE clause, so every BidFile row gets
        ' FileSource set to EncryptStr of the GCMC project name.
        FileSource = "update BidFile set FileSource='" & EncryptStr(Name) & "'"

        CNN.Execute(FileSource)
        UpdateBidFile = True
    End Function

    ''' <summary>
    ''' Builds the three-level management tree in td_ManageNode_Bid. The tree has a whole-project
    ''' root keyed by the all-zero GUID, one unit node keyed by row 1's GUID, and one child for each
    ''' section row tagged 1, 2 or 11. Each total is column 17 plus column 18 of its grid row. GUIDs
    ''' created here are written back into the column-1 tags so that the later exports use the same
    ''' node IDs.
    ''' </summary>
    Function OutManageNode() As Boolean
        Dim Astr As String
        Dim Aid As String
        Dim Anode As Node
        '增加建设项目
        Dim AGGuid As String
        Dim ii, NSno As Integer

        Aid = FXMQD.GridM.Cell(1, 1).Tag

        ' Reopens CNN when it is closed; within Button_Click it is already open.
        If CNN.State = ADODB.ObjectStateEnum.adStateClosed Then
            connectdatebase()
        End If

        Astr = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        Astr = Astr & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
        ' Root row: all-zero GUID, index code 001, type 0, with the measures and other flags set
        ' to 1. Its total is row 1's column 17 plus column 18; for example, 800000 plus 200000
        ' gives 1000000.
        Astr = Astr & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000','','001','','整体工程',0,0,0,0,1,1," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ")"
        CNN.Execute(Astr)


        Astr = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        Astr = Astr & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
        ' Unit node under the root, with index code 001001, type 1, count 1 and the same total as
        ' the root.
        Astr = Astr & "('" & ZT_PGuid & "','" & Aid & "','00000000-0000-0000-0000-000000000000','001001','','单位工程',1,1,0,0,0,0," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ")"
        CNN.Execute(Astr)

        ' NSno numbers the sections 1, 2, 3… in grid order and feeds both mano_Code and the index
        ' code that GetTreedxIndex builds under 001001. The first section found therefore gets
        ' code 1 and GetTreedxIndex("001001", 1).
        NSno = 1
        With FXMQD.GridM
            ' The loop starts at row 2, so row 1, already written as the unit node, is not
            ' visited.
            For i = 2 To .Rows - 1
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    ' The GUID is stored back in the grid so OutBudgetNode, OutCostSum and the
                    ' later analysis exports refer to the same node ID.
                    If .Cell(i, 1).Tag = "" Then .Cell(i, 1).Tag = Guid.NewGuid().ToString().ToUpper

                    AGGuid = .Cell(i, 1).Tag
                    Astr = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
                    Astr = Astr & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
                    Astr = Astr & "('" & ZT_PGuid & "','" & AGGuid & "','" & Aid & "','" & GetTreedxIndex("001001", NSno) & "'," & NSno

                    ' mano_SpecType receives the raw column-21 sign (1, 2 or 11) unquoted, and
                    ' mano_Total is the row's column 17 plus column 18.
                    Astr = Astr & ",'" & SqlText(.Cell(i, 6).Text) & "',2,0," & .Cell(i, 21).Tag & ",1,0,0," & FXMQD.GridM.Cell(i, 17).DoubleValue + FXMQD.GridM.Cell(i, 18).DoubleValue & ")"
                    CNN.Execute(Astr)
                    NSno = NSno + 1
                End If
            Next
        End With
        OutManageNode = True
    End Function

    ''' <summary>
    ''' Writes one budget section into td_BudgetNode_Bid: the row at AIndex and the rows that follow
    ''' it, all keyed to the section's manage node. The section row becomes the root, with the
    ''' all-zero GUID and index 001. Each descendant gets a parent GUID and a hierarchical index
    ''' code from the per-level arrays CNoS, XCnoS and CountS. These arrays are indexed by the level
    ''' number in the column-5 tag, which must stay between 1 and 20.
    ''' </summary>
    Function OutBudgetNode(ByVal AIndex As Integer) As Boolean
        Dim Astr As String
        Dim Annn, Idx, Aid, Nid As String
        Dim Anode As Node
        Dim Ss, Jzn, MaxXCno, NCount, Zdxm As Integer
        Dim Tzj, BZHS, DZC As Double
        Dim NN, XVNO, CountS(20) As Integer
        Dim XCnoS(20), CNoS(20) As String

        ' Every level starts numbering its children at 1.
        For ii = 0 To 19
            CountS(ii) = 1
        Next

        With FXMQD.GridM
            Annn = FXMQD.GridM.Cell(1, 1).Tag
            ' Aid is the section's manage-node GUID set by OutManageNode; every node of this
            ' section is written with it.
            Aid = FXMQD.GridM.Cell(AIndex, 1).Tag

            If Trim(.Cell(AIndex, 48).Text) = "1" Then
                Ss = 1
            Else
                Ss = 0
            End If

            Astr = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
            Astr = Astr & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder,"
            Astr = Astr & "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,Buno_PriceTag) values "
            ' Section root: no parent, amount '1', type 0, both price-hyder columns 0, prices and
            ' totals from columns 15 to 18, and source 1.
            Astr = Astr & "('" & ZT_PGuid & "','" & Aid & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) & "','" & SqlText(.Cell(AIndex, 10).Text) & "','1',0,0,0"
            Astr = Astr & "," & .Cell(AIndex, 15).DoubleValue & "," & .Cell(AIndex, 16).DoubleValue
            Astr = Astr & "," & .Cell(AIndex, 17).DoubleValue & "," & .Cell(AIndex, 18).DoubleValue & ",1,'" & SqlText(.Cell(AIndex, 20).Text) & "','" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text) & "','" & SqlText(.Cell(AIndex, 5).Text) & "','" & .Cell(AIndex, 33).Tag & "')"

            CNN.Execute(Astr)
            ' NN holds the level of the last row seen. Seeding level NN with the zero GUID and 001
            ' makes the section's direct children name the root as parent and build their index
            ' codes under 001.
            NN = Int(.Cell(AIndex, 5).Tag)
            CNoS(NN) = "00000000-0000-0000-0000-000000000000"
            XCnoS(NN) = "001"

            ' The tree node of grid row r is m_Root.FindNode(r + 1). The loop walks grid rows
            ' AIndex + 1 to AIndex + ChildrenCount, so the section's rows must follow it
            ' contiguously in the grid.
            For Jzn = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                XVNO = -1
                MaxXCno = Int(.Cell(Jzn + AIndex, 5).Tag)
                ' Moving back up to a shallower level restarts numbering for every deeper level.
                ' For example, after rows at levels 2, 3 and 3, a new level-2 row resets CountS(3)
                ' through CountS(19) to 1, so the next subtree's children start at 1 again.
                If NN > MaxXCno Then
                    For ii = MaxXCno + 1 To 19
                        CountS(ii) = 1
                    Next
                End If

                If Trim(.Cell(Jzn + AIndex, 48).Text) = "1" Then
                    Ss = 1
                Else
                    Ss = 0
                End If

                NN = Int(.Cell(Jzn + AIndex, 5).Tag)
                NCount = CountS(NN)

                If .Cell(Jzn + AIndex, 1).Tag = "" Then
                    .Cell(Jzn + AIndex, 1).Tag = Guid.NewGuid().ToString().ToUpper
                End If

                ' Level NN's GUID and index code are updated even when this row is not exported
                ' below, so deeper rows take the most recent row at the level above as their
                ' parent. The code joins the parent level's code with the level count; a first
                ' level-2 child gets GetTreedxIndex("001", 1).
                CNoS(NN) = .Cell(Jzn + AIndex, 1).Tag
                XCnoS(NN) = GetTreedxIndex(XCnoS(NN - 1), NCount)

                ' Type 1 is a row with a number and name but no quantity in column 12. Type 2 has
                ' a quantity, provided DEMC does not flag its column-23 text. Any other row keeps
                ' XVNO at -1, is skipped, and does not advance CountS.
                If Not .Cell(Jzn + AIndex, 3).Text = "" And Not .Cell(Jzn + AIndex, 6).Text = "" And .Cell(Jzn + AIndex, 12).Text = "" Then
                    XVNO = 1
                ElseIf Not .Cell(Jzn + AIndex, 3).Text = "" And Not .Cell(Jzn + AIndex, 6).Text = "" And Not .Cell(Jzn + AIndex, 12).Text = "" And Not DEMC(.Cell(Jzn + AIndex, 23).Text) Then
                    XVNO = 2
                End If

                If XVNO <> -1 Then
                    ''获取新的编号
                    ''一级节点，合同计算为0，非合同计算根据工程量计算中的等于号取得数量
                    Tzj = 0
                    BZHS = 0

                    ' The level count advances only for exported rows, so skipped rows leave no
                    ' gap in the index codes.
                    CountS(NN) = NCount + 1

                    ' A quantity of 0 is written as 1.
                    If .Cell(Jzn + AIndex, 12).DoubleValue = 0 Then
                        DZC = 1
                    Else
                        DZC = .Cell(Jzn + AIndex, 12).DoubleValue
                    End If

                    If .Cell(Jzn + AIndex, 23).Text = "暂定价项目" Then
                        Zdxm = 1
                    Else
                        Zdxm = 0
                    End If
                    ' Column 17's tag is a comma list. With at least two parts, the first becomes
                    ' buno_BidPriceHyder; with at least four, the third becomes
                    ' buno_EquPriceHyder. For "12.5,a,3.4,b" that gives 12.5 and 3.4, while for
                    ' "12.5" both stay 0.
                    If .Cell(Jzn + AIndex, 17).Tag.Split(",").Length > 1 Then
                        Tzj = Val(.Cell(Jzn + AIndex, 17).Tag.Split(",").GetValue(0))
                    End If
                    If .Cell(Jzn + AIndex, 17).Tag.Split(",").Length > 3 Then
                        BZHS = Val(.Cell(Jzn + AIndex, 17).Tag.Split(",").GetValue(2))
                    End If

                    Astr = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                    Astr = Astr & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder, "
                    Astr = Astr & "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,Buno_PriceTag) values "
                    Astr = Astr & "('" & ZT_PGuid & "','" & Aid & "','" & .Cell(Jzn + AIndex, 1).Tag & "','" & CNoS(NN - 1) & "','" & XCnoS(NN) & "','" & SqlText(.Cell(Jzn + AIndex, 3).Text) & "','" & SqlText(.Cell(Jzn + AIndex, 6).Text) & "','" & SqlText(.Cell(Jzn + AIndex, 10).Text) & "','" & DZC & "'," & XVNO
                    Astr = Astr & "," & Tzj & "," & BZHS
                    ' For an item marked 暂定价项目, an empty price or total cell is written as SQL
                    ' null instead of a number. Comparing a String with Nothing in Visual Basic is
                    ' also true for the empty string. Other items write DoubleValue.
                    If .Cell(Jzn + AIndex, 15).Text = Nothing And .Cell(Jzn + AIndex, 23).Text = "暂定价项目" Then
                        Astr = Astr & ",null"
                    Else
                        Astr = Astr & "," & .Cell(Jzn + AIndex, 15).DoubleValue
                    End If
                    If .Cell(Jzn + AIndex, 16).Text = Nothing And .Cell(Jzn + AIndex, 23).Text = "暂定价项目" Then
                        Astr = Astr & ",null"
                    Else
                        Astr = Astr & "," & .Cell(Jzn + AIndex, 16).DoubleValue
                    End If
                    If .Cell(Jzn + AIndex, 17).Text = Nothing And .Cell(Jzn + AIndex, 23).Text = "暂定价项目" Then
                        Astr = Astr & ",null"
                    Else
                        Astr = Astr & "," & .Cell(Jzn + AIndex, 17).DoubleValue
                    End If
                    If .Cell(Jzn + AIndex, 18).Text = Nothing And .Cell(Jzn + AIndex, 23).Text = "暂定价项目" Then
                        Astr = Astr & ",null"
                    Else
                        Astr = Astr & "," & .Cell(Jzn + AIndex, 18).DoubleValue
                    End If
                    Astr = Astr & ",1,'" & SqlText(.Cell(Jzn + AIndex, 20).Text) & "','" & SqlText(.Cell(Jzn + AIndex, 19).Text) & "','" & SqlText(.Cell(Jzn + AIndex, 7).Text) & "','" & SqlText(.Cell(Jzn + AIndex, 5).Text) & "','" & .Cell(Jzn + AIndex, 33).Tag & "')"

                    CNN.Execute(Astr)
                End If
            Next
        End With

        OutBudgetNode = True
    End Function

    ''' <summary>
    ''' Writes the measures section at AIndex into td_MeasuresNode_Bid, using the same per-level
    ''' parent and index-code bookkeeping as OutBudgetNode. Unlike there, every row is keyed to the
    ''' all-zero manage-node GUID instead of a section GUID. A descendant is exported when its
    ''' column-20 tag trims to "1"; XVNO then only supplies meno_Type.
    ''' </summary>
    Function OutMeasuresNode(ByVal AIndex As Integer) As Boolean
        Dim Astr As String
        Dim Annn, Idx, Nid As String
        Dim Anode As Node
        Dim Jzn, Ss, MaxXCno, XVNO, NCount As Integer
        Dim NN, CountS(20) As Integer
        Dim XCnoS(20), CNoS(20) As String
        Dim Tzj, DZC As Double

        For ii = 0 To 19
            CountS(ii) = 1
        Next

        With FXMQD.GridM
            ' Measures rows belong to no section node, hence the zero GUID for meno_ManageNodeID.
            Annn = "00000000-0000-0000-0000-000000000000"
            Astr = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
            Astr = Astr & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source,meno_JobContent,meno_JobIdentity,meno_Code) values "
            ' Root row: index 001, amount '1', type 1, memo from column 20, price from column 15,
            ' total from column 17, BidPriceHyder 0 and source 1.
            Astr = Astr & "('" & ZT_PGuid & "','" & Annn & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) & "'"

            Astr = Astr & ",'" & SqlText(.Cell(AIndex, 10).Text) & "','1',1,'" & SqlText(.Cell(AIndex, 20).Text) & "'"
            Astr = Astr & "," & .Cell(AIndex, 15).DoubleValue & "," & .Cell(AIndex, 17).DoubleValue & ",0,1,'" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text) & "','" & SqlText(.Cell(AIndex, 5).Text) & "')"
            CNN.Execute(Astr)

            NN = Int(.Cell(AIndex, 5).Tag)
            CNoS(NN) = "00000000-0000-0000-0000-000000000000"
            XCnoS(NN) = "001"

            ' Same walk as in OutBudgetNode: grid rows AIndex + 1 onward, one per descendant of
            ' tree node AIndex + 1, with deeper-level counts reset when the level rises.
            For Jzn = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                MaxXCno = Int(.Cell(Jzn + AIndex, 5).Tag)

                If NN > MaxXCno Then
                    For ii = MaxXCno + 1 To 19
                        CountS(ii) = 1
                    Next
                End If

                NN = Int(.Cell(Jzn + AIndex, 5).Tag)
                NCount = CountS(NN)

                If .Cell(Jzn + AIndex, 1).Tag = "" Then
                    .Cell(Jzn + AIndex, 1).Tag = Guid.NewGuid().ToString().ToUpper
                End If

                CNoS(NN) = .Cell(Jzn + AIndex, 1).Tag
                XCnoS(NN) = GetTreedxIndex(XCnoS(NN - 1), NCount)
                If Not .Cell(Jzn + AIndex, 3).Text = "" And Not .Cell(Jzn + AIndex, 6).Text = "" And .Cell(Jzn + AIndex, 12).Text = "" Then
                    XVNO = 1
                ElseIf Not .Cell(Jzn + AIndex, 3).Text = "" And Not .Cell(Jzn + AIndex, 6).Text = "" And Not .Cell(Jzn + AIndex, 12).Text = "" And Not DEMC(.Cell(Jzn + AIndex, 23).Text) Then
                    XVNO = 2
                End If
                ' The export test here is the column-20 tag, and CountS(NN) advances only for rows
                ' that pass it. A zero quantity is again written as 1.
                If Trim(.Cell(Jzn + AIndex, 20).Tag) = "1" Then
                    Tzj = 0

                    CountS(NN) = NCount + 1


                    If .Cell(Jzn + AIndex, 12).DoubleValue = 0 Then
                        DZC = 1
                    Else
                        DZC = .Cell(Jzn + AIndex, 12).DoubleValue
                    End If

                    ' meno_BidPriceHyder takes the first part of column 17's comma-listed tag when
                    ' there are at least two parts, otherwise 0.
                    If .Cell(Jzn + AIndex, 17).Tag.Split(",").Length > 1 Then

                        Tzj = Val(.Cell(Jzn + AIndex, 17).Tag.Split(",").GetValue(0))
                    End If

                    Astr = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                    Astr = Astr & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source,meno_JobContent,meno_JobIdentity,meno_Code) values "
                    Astr = Astr & "('" & ZT_PGuid & "','" & Annn & "','" & .Cell(Jzn + AIndex, 1).Tag & "','" & CNoS(NN - 1) & "','" & XCnoS(NN) & "','" & SqlText(.Cell(Jzn + AIndex, 3).Text) & "','" & SqlText(.Cell(Jzn + AIndex, 6).Text) & "','" & SqlText(.Cell(Jzn + AIndex, 10).Text) & "','" & DZC & "'," & XVNO & ",'" & SqlText(.Cell(Jzn + AIndex, 20).Text) & "'"
                    Astr = Astr & "," & .Cell(Jzn + AIndex, 15).DoubleValue & "," & .Cell(Jzn + AIndex, 17).DoubleValue & "," & Tzj & ",1,'" & SqlText(.Cell(Jzn + AIndex, 19).Text) & "','" & SqlText(.Cell(Jzn + AIndex, 7).Text) & "','" & SqlText(.Cell(Jzn + AIndex, 5).Text) & "')"
                    CNN.Execute(Astr)
                End If
            Next
        End With

        OutMeasuresNode = True
    End Function

    ''' <summary>
    ''' Writes the other-items section into td_OtherNode_Bid, with every row under the zero
    ''' manage-node GUID. The section row is written as node 001001 with its own GUID, and its
    ''' exported descendants nest beneath it. A synthetic root row 001 named 根 is appended last and
    ''' carries the section's column-17 total as both its price and its total.
    ''' </summary>
    Function OutOtherNode(ByVal AIndex As Integer) As Boolean
        Dim Astr As String
        Dim Annn, Idx, Nid As String
        Dim Anode As Node
        Dim Jzn, Ss, MaxXCno, XVNO As Integer
        Dim NN, CountS(20) As Integer
        Dim XCnoS(20), CNoS(20) As String
        Dim Tzj, DZC, DZJ As Double
        Dim Ayyyy As Integer

        For ii = 0 To 19
            CountS(ii) = 1
        Next
        With FXMQD.GridM
            Annn = "00000000-0000-0000-0000-000000000000"
            ' The section row needs a real GUID here, because its children use it as their parent
            ' ID.
            If .Cell(AIndex, 1).Tag = "" Then .Cell(AIndex, 1).Tag = Guid.NewGuid().ToString().ToUpper
            Tzj = .Cell(AIndex, 17).DoubleValue

            Astr = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            Astr = Astr & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source,otno_PaySign) values "
            ' Section row: its parent is the zero GUID of the root written at the end, with type
            ' 5, source 1 and pay sign 2.
            Astr = Astr & "('" & ZT_PGuid & "','" & Annn & "','" & .Cell(AIndex, 1).Tag & "','00000000-0000-0000-0000-000000000000','001001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) & "'"
            Astr = Astr & ",'" & SqlText(.Cell(AIndex, 10).Text) & "','1'," & .Cell(AIndex, 15).DoubleValue
            Astr = Astr & "," & .Cell(AIndex, 17).DoubleValue & ",'" & SqlText(.Cell(AIndex, 20).Text) & "',5,1,2)"

            CNN.Execute(Astr)
            ' Seeding level NN with the section's GUID and 001001 places direct children under the
            ' section and not under the root.
            NN = Int(.Cell(AIndex, 5).Tag)
            CNoS(NN) = .Cell(AIndex, 1).Tag
            XCnoS(NN) = "001001"

            For Jzn = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                MaxXCno = Int(.Cell(Jzn + AIndex, 5).Tag)
                If NN > MaxXCno Then
                    For ii = MaxXCno + 1 To 19
                        CountS(ii) = 1
                    Next
                End If
                NN = Int(.Cell(Jzn + AIndex, 5).Tag)
                ' In this method XVNO is the running child number for the level, not a row type.
                XVNO = CountS(NN)

                If .Cell(Jzn + AIndex, 1).Tag = "" Then .Cell(Jzn + AIndex, 1).Tag = Guid.NewGuid().ToString().ToUpper

                CNoS(NN) = .Cell(Jzn + AIndex, 1).Tag
                XCnoS(NN) = GetTreedxIndex(XCnoS(NN - 1), XVNO)

                ' A row is exported when its column-20 tag trims to "1"; only then does the level
                ' count advance.
                If Trim(.Cell(Jzn + AIndex, 20).Tag) = "1" Then

                    CountS(NN) = XVNO + 1
                    ' A row without a quantity is exported as amount 1, priced at its column-17
                    ' total. A row with a quantity is exported at that quantity and the column-15
                    ' unit price. For example, quantity 0 and total 5000 give amount 1, price 5000
                    ' and total 5000.
                    If .Cell(Jzn + AIndex, 12).DoubleValue = 0 Then
                        DZC = 1
                        DZJ = .Cell(Jzn + AIndex, 17).DoubleValue
                    Else
                        DZC = .Cell(Jzn + AIndex, 12).DoubleValue
                        DZJ = .Cell(Jzn + AIndex, 15).DoubleValue
                    End If

                    ' otno_Type comes from the column-21 tag converted to Integer. A tag that is
                    ' not a number throws here, and Button_Click's Catch then ends the export.
                    Ayyyy = .Cell(Jzn + AIndex, 21).Tag

                    Astr = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                    Astr = Astr & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_PaySign,otno_Source) values "
                    Astr = Astr & "('" & ZT_PGuid & "','" & Annn & "','" & .Cell(Jzn + AIndex, 1).Tag & "','" & CNoS(NN - 1) & "','" & XCnoS(NN) & "','" & SqlText(.Cell(Jzn + AIndex, 3).Text) & "','" & SqlText(.Cell(Jzn + AIndex, 6).Text) & "'"
                    Astr = Astr & ",'" & SqlText(.Cell(Jzn + AIndex, 10).Text) & "','" & DZC & "'," & DZJ & "," & .Cell(Jzn + AIndex, 17).DoubleValue & ",'" & SqlText(.Cell(Jzn + AIndex, 20).Text) & "'," & Ayyyy & ",2,1)"

                    CNN.Execute(Astr)
                End If
            Next

            Astr = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            Astr = Astr & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source,otno_PaySign) values "
            ' The root row is inserted after its children, keyed by the zero GUID with no parent,
            ' type 0 and pay sign 0. Its price and total are the section total read before the
            ' loop.
            Astr = Astr & "('" & ZT_PGuid & "','" & Annn & "','00000000-0000-0000-0000-000000000000','','001','根','qt'"
            Astr = Astr & ",'根','1'," & Tzj & "," & Tzj & ",'',0,1,0)"

            CNN.Execute(Astr)
        End With
        OutOtherNode = True
    End Function

    ''' <summary>
    ''' Writes one td_OtherCost_Bid row named 税金 under the zero manage node, with cost type 5. Of
    ''' the five values passed to GetValueListEx, only P_tzj is written, as both formula and total.
    ''' It keeps its initial "0" if GetValueListEx leaves it unchanged.
    ''' </summary>
    Function OutOtherCost() As Boolean
        Dim Astr As String
        Dim FC, FM, Bz, Ggxh As String
        Dim P_tzj As String


        FC = ""
        FM = ""
        Bz = ""
        Ggxh = ""
        P_tzj = "0"
        Dim DEFAULTZERO As String

        DEFAULTZERO = "00000000-0000-0000-0000-000000000000"
        GetValueListEx(FC, FM, Bz, Ggxh, P_tzj)
        Astr = "INSERT INTO  td_OtherCost_Bid (otco_ProjectID,otco_ManageNodeID,otco_OtherCostID,otco_IdxCode,otco_Idx,otco_Name,otco_CostType,otco_Formula,otco_Total) values ("
        Astr = Astr & "'" & ZT_PGuid & "','" & DEFAULTZERO & "','" & DEFAULTZERO & "'"
        Astr = Astr & ",' 005', 1,'税金'"
        Astr = Astr & ",'5','" & SqlText(P_tzj) & "','" & SqlText(P_tzj) & "')"
        CNN.Execute(Astr)
        OutOtherCost = True
    End Function

    ''' <summary>
    ''' Exports to td_BasicList_Bid only those FCLK.GRID1 materials whose provisional column reads
    ''' 暂定价材料. Each row's ID is the text in the 招标材料GUID column, the same value OutBasicListFX_Bid
    ''' writes as blfx_BasicListID. The type code comes from GetBasictypeByCode on the material
    ''' code.
    ''' </summary>
    Function OutBasicList() As Boolean
        Dim ii, Idx, Jzn As Integer
        Dim Asql As String


        With FCLK.GRID1
            Idx = 2
            For ii = 1 To .Rows - 1
                If .Cell(ii, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    Jzn = GetBasictypeByCode(.Cell(ii, 1).Text)
                    Asql = "INSERT INTO td_BasicList_Bid (bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                    Asql = Asql & ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values "
                    ' bali_Amount is the 用量 quantity written in quotes, bali_Price is column 8,
                    ' bali_State is the constant 2 held in Idx, bali_IsBudget is 0 and
                    ' bali_PriceHyder is column 7.
                    Asql = Asql & "('" & ZT_PGuid & "','" & SqlText(.Cell(ii, GRID_COL("招标材料GUID")).Text) & "','" & SqlText(.Cell(ii, 1).Text) & "','" & SqlText(.Cell(ii, 2).Text) & "','" & SqlText(.Cell(ii, 3).Text) & "','" & SqlText(.Cell(ii, 4).Text) & "', '" & .Cell(ii, GRID_COL("用量")).DoubleValue & "'," & .Cell(ii, 8).DoubleValue & "," & Jzn & "," & Idx & ",0," & .Cell(ii, 7).DoubleValue & ",'" & SqlText(.Cell(ii, GRID_COL("备注")).Text) & "')"
                    CNN.Execute(Asql)
                End If
            Next ii
        End With
        OutBasicList = True
    End Function
    '导出投标信息表()
    Function OutBidInfo() As Boolean
        ' Writes the single td_BidInfo row from the values GetValueList supplies, with row 1's
        ' column 17 plus column 18 as biin_Total.
        Dim Astr, Ayyy As String
        Dim biin_Date, Name, biin_Writer, biin_corporate As String


        biin_Date = ""
        Name = ""
        biin_Writer = ""
        biin_corporate = ""
        GetValueList(biin_Date, Name, biin_Writer, biin_corporate)

        ' When GetValueList leaves the date empty, only this step stops: nothing is written to
        ' td_BidInfo and mysuccess turns False so that Button_Click reports failure. The False
        ' result itself is not checked by the caller.
        If biin_Date = "" Then
            mysuccess = False
            MsgBox("编制时间为空！")
            Return False
        End If

        ' Whatever Dog.f26 leaves in Ayyy is written to biin_bugdtdogid.
        Dog.f26(4, Ayyy)
        '具体表的操作
        Astr = "INSERT INTO  td_BidInfo (biin_ProjectID,biin_Name,biin_Corporate,biin_Writer,biin_WriteDate,biin_Total,biin_bugdtdogid) values ("

        Astr = Astr & "'" & ZT_PGuid & "','" & SqlText(Name) & "','" & SqlText(biin_Writer) & "','" & SqlText(biin_corporate) & "','" & SqlText(biin_Date) & "'," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ",'" & Ayyy & "')"
        CNN.Execute(Astr)
        OutBidInfo = True
    End Function

    ''' <summary>
    ''' Fills td_CostSum_Bid with one row for each section row, each totalling its column 17 plus
    ''' column 18. Rows tagged 1, 2 or 11 get cost type 1 and are keyed by their GUID. Rows tagged 4
    ''' get type 2 and rows tagged 5 get type 3, both keyed by the zero GUID. A unit row summing the
    ''' type-1 sections and a whole-project row taken from row 1 follow.
    ''' </summary>
    Function OutCostSum() As Boolean
        Dim Astr As String
        Dim Jzn As Integer
        Dim Zjeee, HJ As Double

        Zjeee = 0
        HJ = 0

        With FXMQD.GridM
            For Jzn = 1 To .Rows - 1

                If .Cell(Jzn, 21).Tag = "1" Or .Cell(Jzn, 21).Tag = "2" Or .Cell(Jzn, 21).Tag = "11" Then
                    HJ = .Cell(Jzn, 17).DoubleValue + .Cell(Jzn, 18).DoubleValue
                    ' Only budget sections feed the unit total. For example, sections of 100, 50
                    ' and 30 give 180 for 单位工程, while measures and other sections are left out.
                    Zjeee = Zjeee + HJ
                    Astr = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    Astr = Astr & "('" & ZT_PGuid & "','" & .Cell(Jzn, 1).Tag & "',1,'" & SqlText(.Cell(Jzn, 6).Text) & "'," & HJ & ")"
                    CNN.Execute(Astr)
                End If




                If .Cell(Jzn, 21).Tag = "4" Then
                    HJ = .Cell(Jzn, 17).DoubleValue + .Cell(Jzn, 18).DoubleValue
                    Astr = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    Astr = Astr & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',2,'" & SqlText(.Cell(Jzn, 6).Text) & "'," & HJ & ")"
                    CNN.Execute(Astr)
                End If


                If .Cell(Jzn, 21).Tag = "5" Then
                    HJ = .Cell(Jzn, 17).DoubleValue + .Cell(Jzn, 18).DoubleValue
                    Astr = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    Astr = Astr & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',3,'" & SqlText(.Cell(Jzn, 6).Text) & "'," & HJ & ")"
                    CNN.Execute(Astr)
                End If
            Next

            '单位工程
            Astr = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            Astr = Astr & "('" & ZT_PGuid & "','" & .Cell(1, 1).Tag & "',1,'" & "单位工程" & "'," & Zjeee & ")"
            CNN.Execute(Astr)

            ' The whole-project total is read from row 1, not summed, so it can differ from the
            ' unit total.
            HJ = .Cell(1, 17).DoubleValue + .Cell(1, 18).DoubleValue
            '总计
            Astr = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            Astr = Astr & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',1,'" & "整体工程" & "'," & HJ & ")"
            CNN.Execute(Astr)
        End With
        OutCostSum = True
    End Function


    ''' <summary>
    ''' Writes the resource summary table td_BasicListFX_Bid from three grids in turn. Materials
    ''' come from FCLK.GRID1, machinery from FJXK.GRID1 with type 3, and concrete mixes from
    ''' FHNTK.BG_HNT with type 2. A row is included when its used quantity is non-zero, and a few
    ''' listed codes are included regardless. Each included row's column-1 tag, given a GUID if
    ''' empty, becomes blfx_BasicListFXID.
    ''' </summary>
    Function OutBasicListFX_Bid() As Boolean
        Dim Ii, Sss, Xhz, Tggg, Zrrr As Integer
        Dim Astr As String
        Dim Hssb, FXH, RRR As String
        Dim WWW As Double
        Dim Zd_bk As Integer


        With FCLK.GRID1
            For Ii = 1 To .Rows - 1
                ' Materials are kept when the 用量 quantity is non-zero, when the code is C0030,
                ' C0031 or C0100 to C0106, or when the material is provisional. These codes
                ' therefore appear even at zero use. C0100 to C0106 are also among the codes
                ' OutMachineryAnalysis_Bid looks up.
                If Not (.Cell(Ii, GRID_COL("用量")).DoubleValue = 0) Or .Cell(Ii, 1).Text = "C0030" Or .Cell(Ii, 1).Text = "C0031" Or .Cell(Ii, 1).Text = "C0100" Or .Cell(Ii, 1).Text = "C0101" Or .Cell(Ii, 1).Text = "C0102" Or .Cell(Ii, 1).Text = "C0103" _
                        Or .Cell(Ii, 1).Text = "C0104" Or .Cell(Ii, 1).Text = "C0105" Or .Cell(Ii, 1).Text = "C0106" Or .Cell(Ii, GRID_COL("暂定材料")).Text = "暂定价材料" Then

                    Zd_bk = GetBasictypeByCode(.Cell(Ii, 1).Text)

                    If .Cell(Ii, 1).Tag = "" Then .Cell(Ii, 1).Tag = Guid.NewGuid().ToString().ToUpper
                    ' blfx_Major is 1 when the 主材 column has any text, and blfx_BasePriceTag is 1
                    ' when 基础材料标识 has any text.
                    If Not .Cell(Ii, GRID_COL("主材")).Text = "" Then

                        Tggg = 1
                    Else
                        Tggg = 0
                    End If

                    If Not .Cell(Ii, GRID_COL("基础材料标识")).Text = "" Then
                        Xhz = 1
                    Else
                        Xhz = 0
                    End If

                    Astr = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    Astr = Astr & ",blfx_Major,blfx_PriceHyder,blfx_Memo,blfx_BasePriceTag) values "
                    ' blfx_BasicListID is the 招标材料GUID text, matching bali_BasicListID for
                    ' provisional materials. The price is column 5 and the price hyder column 6.
                    Astr = Astr & "('" & ZT_PGuid & "','" & .Cell(Ii, 1).Tag & "','" & SqlText(.Cell(Ii, GRID_COL("招标材料GUID")).Text) & "','" & SqlText(.Cell(Ii, 1).Text) & "','" & SqlText(.Cell(Ii, 2).Text) & "','" & SqlText(.Cell(Ii, 3).Text) & "','" & SqlText(.Cell(Ii, 4).Text) & "', " & .Cell(Ii, GRID_COL("用量")).DoubleValue & "," & .Cell(Ii, 5).DoubleValue & "," & Zd_bk & "," & Tggg & "," & .Cell(Ii, 6).DoubleValue & ",'" & SqlText(.Cell(Ii, GRID_COL("备注")).Text) & "'," & Xhz & ")"
                    CNN.Execute(Astr)
                End If
            Next
        End With

        With FJXK.GRID1

            For Ii = 1 To .Rows - 1
                ' Machines are kept when column 15 is non-zero or the code is J0005 or J0009.
                If Not (.Cell(Ii, 15).DoubleValue = 0) Or .Cell(Ii, 1).Text = "J0005" Or .Cell(Ii, 1).Text = "J0009" Then
                    Zd_bk = 3

                    If .Cell(Ii, 1).Tag = "" Then .Cell(Ii, 1).Tag = Guid.NewGuid().ToString().ToUpper
                    ' The price hyder is column 5 only when column 6 is non-zero, otherwise 0.
                    If Not .Cell(Ii, 6).DoubleValue = 0 Then
                        WWW = .Cell(Ii, 5).DoubleValue
                    Else
                        WWW = 0
                    End If

                    Astr = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    Astr = Astr & ",blfx_Major,blfx_PriceHyder,blfx_Memo) values "
                    ' Machines carry an empty blfx_BasicListID and memo, with column 15 as amount
                    ' and column 8 as price.
                    Astr = Astr & "('" & ZT_PGuid & "','" & .Cell(Ii, 1).Tag & "','','" & SqlText(.Cell(Ii, 1).Text) & "','" & SqlText(.Cell(Ii, 2).Text) & "','" & SqlText(.Cell(Ii, 3).Text) & "','" & SqlText(.Cell(Ii, 4).Text) & "', " & .Cell(Ii, 15).DoubleValue & "," & .Cell(Ii, 8).DoubleValue & "," & Zd_bk & ",0," & WWW & ",'')"

                    CNN.Execute(Astr)
                End If
            Next

        End With

        With FHNTK.BG_HNT

            For Ii = 1 To .Rows - 1
                ' Concrete mixes are kept only when column 15 is non-zero. The price hyder is
                ' column 9 when column 10 is non-zero, else 0; name, spec and unit come from
                ' columns 3, 4 and 8, and the price from column 11.
                If Not .Cell(Ii, 15).DoubleValue = 0 Then
                    Zd_bk = 2

                    If .Cell(Ii, 1).Tag = "" Then .Cell(Ii, 1).Tag = Guid.NewGuid().ToString().ToUpper
                    If Not .Cell(Ii, 10).DoubleValue = 0 Then
                        WWW = .Cell(Ii, 9).DoubleValue
                    Else
                        WWW = 0
                    End If

                    Astr = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    Astr = Astr & ",blfx_Major,blfx_PriceHyder) values "
                    Astr = Astr & "('" & ZT_PGuid & "','" & .Cell(Ii, 1).Tag & "','','" & SqlText(.Cell(Ii, 1).Text) & "','" & SqlText(.Cell(Ii, 3).Text) & "','" & SqlText(.Cell(Ii, 4).Text) & "','" & SqlText(.Cell(Ii, 8).Text) & "', " & .Cell(Ii, 15).DoubleValue & "," & .Cell(Ii, 11).DoubleValue & "," & Zd_bk & ",0," & WWW & ")"
                    CNN.Execute(Astr)
                End If
            Next

        End With

        OutBasicListFX_Bid = True
    End Function

    ''' <summary>
    ''' Returns the temp-grid row whose section GUID (column 1), bill GUID (column 2) and resource
    ''' code (column 4) all match, or -1. The loop does not stop at a hit, so with duplicates the
    ''' last one wins. OutBudgetBasicList_Bid adds a row only when this returns -1.
    ''' </summary>
    Function FindBasicformGrudTemp(ByVal AMGuid As String, ByVal ABGuid As String, ByVal ABCode As String, ByVal AGridTemp As FlexCell.Grid) As Integer
        Dim i As Integer

        FindBasicformGrudTemp = -1
        With AGridTemp
            For i = 1 To .Rows - 1
                If AMGuid = .Cell(i, 1).Text And ABGuid = .Cell(i, 2).Text And ABCode = .Cell(i, 4).Text Then FindBasicformGrudTemp = i
            Next
        End With
    End Function

    ''' <summary>
    ''' Sums resource quantities per bill in an in-memory FlexCell grid, then writes one
    ''' td_BudgetBasicList_Bid row for each section, bill and resource. Section rows set the current
    ''' section GUID. Each priced bill, meaning one with columns 3 and 12 filled and not flagged by
    ''' DEMC, contributes the code/quantity pairs in its column-31 text.
    ''' </summary>
    Function OutBudgetBasicList_Bid() As Boolean
        Dim Agrid As New FlexCell.Grid
        Dim Astr, Bz_mj, Cl_bk As String
        Dim Hcgl() As String
        Dim i, ii, Znn, Fff As Integer

        ' Row 0 of the temp grid is a header, so data starts at row 1. Column 1 holds the section
        ' GUID, 2 the bill GUID, 3 the first |-part of GetTenderBasicInfo, 4 the resource code and
        ' 5 the summed quantity.
        Agrid.Cols = 6
        Agrid.Rows = 1
        Bz_mj = ""
        Cl_bk = ""

        With FXMQD.GridM
            For i = 1 To .Rows - 1
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Or .Cell(i, 21).Tag = "4" Or .Cell(i, 21).Tag = "5" Then
                    ' Rows tagged 4 and 5 also set the current section here, so bills under
                    ' measures and other items are exported too, unlike in OutBudgetCalc_Bid.
                    Bz_mj = .Cell(i, 1).Tag

                ElseIf Not .Cell(i, 3).Text = "" And Not .Cell(i, 12).Text = "" And Not DEMC(.Cell(i, 23).Text) Then
                    Cl_bk = .Cell(i, 1).Tag

                    ' Column 31 holds code,quantity pairs such as "C1,2,C2,0.5,C1,3". Empty codes
                    ' are skipped, and a repeated code within one bill is summed, so C1 ends at 5.
                    Hcgl = Split(.Cell(i, 31).Text, ",")
                    For Fff = 0 To (Hcgl.Length / 2 - 1)
                        If Not Hcgl(Fff * 2) = "" Then
                            Znn = FindBasicformGrudTemp(Bz_mj, Cl_bk, Hcgl(Fff * 2), Agrid)


                            If Znn = -1 Then
                                Agrid.AddItem("", True)
                                Znn = Agrid.Rows - 1
                                ' A new row starts with the pair's quantity; an existing row adds
                                ' it to what it holds.
                                Agrid.Cell(Znn, 5).Text = Val(Hcgl(Fff * 2 + 1))
                            Else
                                Agrid.Cell(Znn, 5).Text = Agrid.Cell(Znn, 5).DoubleValue + Val(Hcgl(Fff * 2 + 1))
                            End If
                            Agrid.Cell(Znn, 1).Text = Bz_mj
                            Agrid.Cell(Znn, 2).Text = Cl_bk
                            Dim name As String
                            name = GetTenderBasicInfo(Hcgl(Fff * 2), 0)
                            ' Only the text before the first | of GetTenderBasicInfo's result is
                            ' kept; it becomes bubl_BasicListID.
                            Agrid.Cell(Znn, 3).Text = name.Split("|").GetValue(0)
                            Agrid.Cell(Znn, 4).Text = Hcgl(Fff * 2)
                        End If
                    Next
                End If
            Next

        End With

        With Agrid


            For i = 1 To .Rows - 1

                Astr = "INSERT INTO td_BudgetBasicList_Bid (bubl_ProjectID,bubl_ManageNodeID,bubl_BudgetNodeID,bubl_BasicListID,bubl_Amount) values "
                ' bubl_Amount is written in quotes.
                Astr = Astr & "('" & ZT_PGuid & "','" & .Cell(i, 1).Text & "','" & .Cell(i, 2).Text & "','" & .Cell(i, 3).Text & "','" & .Cell(i, 5).DoubleValue & "')"
                CNN.Execute(Astr)
            Next
        End With
        OutBudgetBasicList_Bid = True
    End Function

    ''' <summary>
    ''' Writes quota rows for a bill that takes its unit price from another bill. ANode is the
    ''' referenced bill's tree node, at grid row ANode.AbsIndex - 1. Each direct child with a name
    ''' is written under this bill's GUIDs, scaled by this bill's quantity over the referenced
    ''' bill's column-12 quantity, which must be non-zero.
    ''' </summary>
    Sub OutBudgetCalc_Bidyyqd(ByVal ABillAmount As Double, ByVal AMGuid As String, ByVal ABGuid As String, ByVal ANode As Node)
        Dim Astr As String
        Dim Adx, i As Integer
        Dim Abbl As Double

        Dim AChildNode As Node
        Dim Ssss As String

        With FXMQD.GridM

            Abbl = ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue

            For i = 1 To ANode.Nodes.Count
                AChildNode = ANode.Nodes(i)
                If Not (AChildNode Is Nothing) Then
                    Adx = (AChildNode.AbsIndex) - 1

                    ''子节点
                    If Not .Cell(Adx, 6).Text = "" Then

                        ' The quota ID is the referenced child's own column-1 GUID, created here
                        ' if empty.
                        If .Cell(Adx, 1).Tag = "" Then .Cell(Adx, 1).Tag = Guid.NewGuid().ToString().ToUpper
                        Ssss = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        Ssss = Ssss & "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        Ssss = Ssss & "('" & ZT_PGuid & "','" & AMGuid & "','" & ABGuid & "','" & .Cell(Adx, 1).Tag & "'"
                        ' The amount is Formatprice(child quantity × ABillAmount ÷ referenced
                        ' quantity), and the total multiplies that formatted amount by the
                        ' column-15 price. For example, referenced quantity 200, this bill 50,
                        ' child 400 and price 12 give amount 100 and total 1200.
                        Ssss = Ssss & ",'" & .Cell(Adx, 43).Tag & "','" & SqlText(.Cell(Adx, 5).Text) & "', '" & SqlText(.Cell(Adx, 6).Text) & "', '" & SqlText(.Cell(Adx, 10).Text) & "','" & Formatprice(.Cell(Adx, 12).DoubleValue * ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue) & "'"
                        Ssss = Ssss & "," & .Cell(Adx, 15).DoubleValue & "," & Formatprice(Formatprice(.Cell(Adx, 12).DoubleValue * ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue) * .Cell(Adx, 15).DoubleValue) & ",'" & SqlText(.Cell(Adx, 20).Text) & "')"
                        CNN.Execute(Ssss)


                    End If


                End If
            Next


        End With


    End Sub

    ''' <summary>
    ''' Writes td_BudgetCalc_Bid, the quota rows behind each priced bill. It walks FXMQD.GridM from
    ''' row 2, tracking the current section in AMGuid and the current bill in ABGuid. Only bills
    ''' inside sections tagged 1, 2 or 11 produce rows, because rows tagged 4 or 5 clear AMGuid.
    ''' </summary>
    Function OutBudgetCalc_Bid() As Boolean
        Dim Astr, AMGuid, ABGuid As String
        Dim i As Integer
        Dim Abbl As Double

        Dim Anode, BNode As Node
        '子节点
        AMGuid = ""
        ABGuid = ""

        With FXMQD.GridM
            For i = 2 To .Rows - 1
                ' BNode is the tree node of grid row i; tree indexes are grid rows plus one.
                BNode = m_Root.FindNode(i + 1)

                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    AMGuid = .Cell(i, 1).Tag
                ElseIf .Cell(i, 21).Tag = "4" Or .Cell(i, 21).Tag = "5" Then
                    AMGuid = ""
                ElseIf Not .Cell(i, 3).Text = "" And Not .Cell(i, 12).Text = "" And Not DEMC(.Cell(i, 23).Text) Then
                    ABGuid = .Cell(i, 1).Tag

                    ' A bill marked 引用单价 takes its quota rows from the node that GetBillyyPostion
                    ' returns for its column-15 tag, scaled to this bill's quantity. Nothing is
                    ' written when no node is returned.
                    If .Cell(i, 23).Text = "引用单价" And Not AMGuid = "" Then
                        Anode = ModuleZTcontrol.GetBillyyPostion(.Cell(i, 15).Tag)
                        If Not Anode Is Nothing Then OutBudgetCalc_Bidyyqd(.Cell(i, 12).DoubleValue, AMGuid, ABGuid, Anode)
                    ElseIf BNode.Nodes.Count() = 0 And Not .Cell(i, 23).Text = "暂定价项目" And Not AMGuid = "" Then
                        If .Cell(i, 29).Tag = "" Then .Cell(i, 29).Tag = Guid.NewGuid().ToString().ToUpper

                        Astr = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        Astr = Astr & "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        Astr = Astr & "('" & ZT_PGuid & "','" & AMGuid & "','" & ABGuid & "','" & .Cell(i, 29).Tag & "'"
                        Astr = Astr & ",'" & .Cell(i, 43).Tag & "','" & SqlText(.Cell(i, 5).Text) & "', '" & SqlText(.Cell(i, 6).Text) & "', '" & SqlText(.Cell(i, 10).Text) & "','" & SqlText(.Cell(i, 12).Text) & "',"
                        Astr = Astr & "" & .Cell(i, 15).DoubleValue & "," & .Cell(i, 17).DoubleValue & ",'" & SqlText(.Cell(i, 20).Text) & "')"
                        CNN.Execute(Astr)
                    End If
                ElseIf Not .Cell(BNode.Parent.AbsIndex - 1, 3).Text = "" And Not .Cell(BNode.Parent.AbsIndex - 1, 12).Text = "" And Not DEMC(.Cell(BNode.Parent.AbsIndex - 1, 23).Text) And Not .Cell(i, 12).Text = "" Then
                    If Not AMGuid = "" Then
                        If .Cell(i, 1).Tag = "" Then .Cell(i, 1).Tag = Guid.NewGuid().ToString().ToUpper

                        Astr = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        Astr = Astr & "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        Astr = Astr & "('" & ZT_PGuid & "','" & AMGuid & "','" & ABGuid & "','" & .Cell(i, 1).Tag & "'"
                        Astr = Astr & ",'" & .Cell(i, 43).Tag & "','" & SqlText(.Cell(i, 5).Text) & "', '" & SqlText(.Cell(i, 6).Text) & "', '" & SqlText(.Cell(i, 10).Text) & "','" & SqlText(.Cell(i, 12).Text) & "',"
                        Astr = Astr & "" & .Cell(i, 15).DoubleValue & "," & .Cell(i, 17).DoubleValue & ",'" & SqlText(.Cell(i, 20).Text) & "')"
                        CNN.Execute(Astr)

                    End If
                End If
            Next
        End With

        OutBudgetCalc_Bid = True
    End Function

    ''' <summary>
    ''' Builds a dashed number path by walking up through ancestors whose column-5 level is above 1,
    ''' prepending each row's column-3 text. For example, a level-3 row numbered 2 under a level-2
    ''' row numbered 1 gives "1-2"; a node at level 1 gives an empty string.
    ''' </summary>
    Function GetIdx(ByVal Anode As Node) As String
        Dim BNode As Node
        BNode = Anode
        GetIdx = ""
        While Not BNode Is Nothing And Val(FXMQD.GridM.Cell(BNode.AbsIndex - 1, 5).Tag) > 1
            If GetIdx = "" Then
                GetIdx = FXMQD.GridM.Cell(BNode.AbsIndex - 1, 3).Text
            Else
                GetIdx = FXMQD.GridM.Cell(BNode.AbsIndex - 1, 3).Text & "-" & GetIdx
            End If
            BNode = BNode.Parent
        End While

    End Function

    ''' <summary>
    ''' Shows one message box for each direct child of ANode, with its grid row, its column-6 name
    ''' and its parent's column-6 name; nothing is written to the database.
    ''' </summary>
    Sub OutPriceAnalysis_Bidde(ByVal ANode As Node)
        Dim i, Adx As Integer
        Dim AChildNode As Node
        For i = 1 To ANode.Nodes.Count
            AChildNode = ANode.Nodes(i)
            If Not (AChildNode Is Nothing) Then

                Adx = (AChildNode.AbsIndex) - 1

                MsgBox(Adx & "|" & FXMQD.GridM.Cell(Adx, 6).Text & "|" & FXMQD.GridM.Cell(AChildNode.Parent.AbsIndex - 1, 6).Text)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Writes td_PriceAnalysis_Bid, the unit-price breakdown of each quota row (DEMC true for
    ''' column 23) inside a section tagged 1, 2 or 11. For each such row it first writes one line
    ''' per resource in its column-41 list. It then writes nine summary lines built from the
    ''' column-27 figures and the column-25 rates, numbering every line through GetTreedxIndex("",
    ''' Gcou).
    ''' </summary>
    Function OutPriceAnalysis_Bid() As Boolean
        Dim Cof, Jzn As Integer
        Dim Astr As String

        Dim Uno, Basicid, Asql As String
        Dim AMgu, Sname() As String
        Dim Aar(), AXH2, ASJ2 As String
        Dim Bk_mj As String
        Dim Jxf, GC, ZID, ASJ3 As Double

        GC = ModuleZTcontrol.GetPValuebyCode("JDXS")

        Dim Gcou As Integer
        Dim Anode As Node

        Uno = ""
        Basicid = ""
        Astr = ""

        With FXMQD.GridM

            For Jzn = 1 To .Rows - 1
                Aar = Split(.Cell(Jzn, 26).Text, ",")
                Anode = m_Root.FindNode(Jzn + 1)

                If .Cell(Jzn, 21).Tag = "1" Or .Cell(Jzn, 21).Tag = "2" Or .Cell(Jzn, 21).Tag = "11" Then

                    Uno = .Cell(Jzn, 1).Tag
                ElseIf .Cell(Jzn, 21).Tag = "4" Or .Cell(Jzn, 21).Tag = "5" Then

                    Uno = ""
                ElseIf DEMC(.Cell(Jzn, 23).Text) And Not Uno = "" Then

                    ' Gcou restarts at 1 for each quota row, so line numbers run per quota. The
                    ' quota row's GUID is written as both pran_BudgetNodeID and pran_QuotaID.
                    Gcou = 1
                    Basicid = .Cell(Jzn, 1).Tag
                    AMgu = .Cell(Jzn, 41).Text
                    If .Cell(Jzn, 12).DoubleValue = 0 Then
                        Bk_mj = 1
                    Else
                        Bk_mj = .Cell(Jzn, 12).DoubleValue
                    End If

                    ' Column 25 supplies the four rates used below, in the order measures,
                    ' indirect cost, profit, tax, so it must split into at least four parts. It
                    ' replaces the column-26 split taken at the top of the loop.
                    Aar = Split(.Cell(Jzn, 25).Text, ",")

                    If Not AMgu = "" Then

                        ' Column 41 is a list of code,quantity,coefficient triples. Triples with
                        ' an empty code or a zero quantity are skipped and do not use up a line
                        ' number.
                        For Cof = 0 To (AMgu.Split(",").Length / 3 - 1)

                            If AMgu.Split(",").GetValue(Cof * 3) <> "" And Not Val(AMgu.Split(",").GetValue(Cof * 3 + 1)) = 0 Then

                                ' GetTenderBasicInfo returns a |-separated record. Part 0 becomes
                                ' pran_BasicListFXID, parts 2 and 3 become the name and unit, and
                                ' part 4 is the unit price used below.
                                ASJ2 = GetTenderBasicInfo(AMgu.Split(",").GetValue(Cof * 3), 1)
                                ' The line total starts as price × quantity × coefficient; for
                                ' example, price 5, quantity 2 and coefficient 3 give 30.
                                ASJ3 = Val(ASJ2.Split("|").GetValue(4)) * Val(AMgu.Split(",").GetValue(Cof * 3 + 1)) * Val(AMgu.Split(",").GetValue(Cof * 3 + 2))
                                '施工机械台班
                                Select Case DM.gljfl(AMgu.Split(",").GetValue(Cof * 3))
                                    ' When DM.gljfl returns one of these values, the total is
                                    ' divided by 100 and the coefficient and quantity are written
                                    ' as price and amount, so the example gives total 0.3, price
                                    ' 3, amount 2. For any other value, the price is the part-4
                                    ' unit price and the amount is quantity × coefficient, giving
                                    ' price 5 and amount 6.
                                    Case "11", "21", "22", "23", "31", "32", "33", "35"
                                        ASJ3 = ASJ3 / 100
                                        Jxf = Val(AMgu.Split(",").GetValue(Cof * 3 + 2))
                                        ZID = Val(AMgu.Split(",").GetValue(Cof * 3 + 1))
                                    Case Else
                                        Jxf = ASJ2.Split("|").GetValue(4)
                                        ZID = Val(AMgu.Split(",").GetValue(Cof * 3 + 1)) * Val(AMgu.Split(",").GetValue(Cof * 3 + 2))
                                End Select
                                AXH2 = CStr(ASJ3)

                                Asql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                                Asql = Asql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                                Asql = Asql & "('" & ZT_PGuid & "','" & Uno & "','" & Basicid & "','" & .Cell(Jzn, 1).Tag & "'"
                                Asql = Asql & ",'" & ASJ2.Split("|").GetValue(0) & "','" & GetTreedxIndex("", Gcou) & "', '" & .Cell(Jzn, 43).Tag & "', '" & SqlText(.Cell(Jzn, 5).Text) & "','" & SqlText(.Cell(Jzn, 30).Text) & "'"
                                Asql = Asql & ",'" & SqlText(.Cell(Jzn, 28).Text & .Cell(Jzn, 10).Text) & "','" & SqlText(ASJ2.Split("|").GetValue(2)) & "','" & SqlText(ASJ2.Split("|").GetValue(3)) & "','" & ZID & "'"
                                Asql = Asql & ",'" & Jxf & "'," & AXH2
                                ' pran_CostType comes from GetBasictypeByCode on the resource
                                ' code, and pran_Type is 2 on every line.
                                Asql = Asql & ",2," & ModuleZTcontrol.GetBasictypeByCode(AMgu.Split(",").GetValue(Cof * 3)) & " ,'" & SqlText(.Cell(Jzn, 20).Text) & "')"
                                CNN.Execute(Asql)

                                Gcou = Gcou + 1
                            End If
                        Next
                    End If

                    ' Column 27 is a comma list of computed figures that the summary lines read by
                    ' fixed position (3, 5 to 12, 19, 29 and 32), so it must split into at least
                    ' 33 parts.
                    Sname = Split(.Cell(Jzn, 27).Text, ",")
                    '直接费小计
                    Asql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    Asql = Asql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    Asql = Asql & "('" & ZT_PGuid & "','" & Uno & "','" & Basicid & "','" & .Cell(Jzn, 1).Tag & "'"
                    Asql = Asql & ",'" & System.Guid.NewGuid().ToString().ToUpper & "','" & GetTreedxIndex("", Gcou) & "', '" & .Cell(Jzn, 43).Tag & "', '" & SqlText(.Cell(Jzn, 5).Text) & "','" & SqlText(.Cell(Jzn, 30).Text) & "'"
                    ' Summary lines reuse the resource columns. pran_MacName holds the label and
                    ' pran_MacUnit 元; pran_MacAmount holds the rate with a % sign where there is
                    ' one, pran_MacPrice the base, and pran_MacTotal the amount. This direct-cost
                    ' subtotal writes Sname(3) as its total with cost type 4.
                    Asql = Asql & ",'" & SqlText(.Cell(Jzn, 28).Text & .Cell(Jzn, 10).Text) & "','直接工程费小计','元',''"
                    Asql = Asql & ",''," & Val(Sname(3))
                    Asql = Asql & ",2,4 ,'')"
                    CNN.Execute(Asql)
                    Gcou = Gcou + 1

                    Asql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    Asql = Asql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    Asql = Asql & "('" & ZT_PGuid & "','" & Uno & "','" & Basicid & "','" & .Cell(Jzn, 1).Tag & "'"
                    Asql = Asql & ",'" & System.Guid.NewGuid().ToString().ToUpper & "','" & GetTreedxIndex("", Gcou) & "', '" & .Cell(Jzn, 43).Tag & "', '" & SqlText(.Cell(Jzn, 5).Text) & "','" & SqlText(.Cell(Jzn, 30).Text) & "'"
                    ' Measures use rate Aar(0), base Sname(3), total Sname(5) and cost type 5.
                    ' With rate 2, base 1000 and total 20, the line reads 2%, 1000, 20.
                    Asql = Asql & ",'" & SqlText(.Cell(Jzn, 28).Text & .Cell(Jzn, 10).Text) & "','措施费','元','" & SqlText(Aar(0)) & "%'"
                    Asql = Asql & ",'" & Val(Sname(3)) & "'," & Val(Sname(5))
                    Asql = Asql & ",2,5 ,'')"
                    CNN.Execute(Asql)
                    Gcou = Gcou + 1

                    Asql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    Asql = Asql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    Asql = Asql & "('" & ZT_PGuid & "','" & Uno & "','" & Basicid & "','" & .Cell(Jzn, 1).Tag & "'"
                    Asql = Asql & ",'" & System.Guid.NewGuid().ToString().ToUpper & "','" & GetTreedxIndex("", Gcou) & "', '" & .Cell(Jzn, 43).Tag & "', '" & SqlText(.Cell(Jzn, 5).Text) & "','" & SqlText(.Cell(Jzn, 30).Text) & "'"
                    ' Indirect cost uses rate Aar(1) with base Sname(6) and total Sname(7).
                    ' Profit, below, uses Aar(2) with Sname(8) and Sname(9).
                    Asql = Asql & ",'" & SqlText(.Cell(Jzn, 28).Text & .Cell(Jzn, 10).Text) & "','间接费','元','" & SqlText(Aar(1)) & "%'"
                    Asql = Asql & ",'" & Val(Sname(6)) & "'," & Val(Sname(7))
                    Asql = Asql & ",2,7 ,'')"
                    CNN.Execute(Asql)
                    Gcou = Gcou + 1

                    Asql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    Asql = Asql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    Asql = Asql & "('" & ZT_PGuid & "','" & Uno & "','" & Basicid & "','" & .Cell(Jzn, 1).Tag & "'"
                    Asql = Asql & ",'" & System.Guid.NewGuid().ToString().ToUpper & "','" & GetTreedxIndex("", Gcou) & "', '" & .Cell(Jzn, 43).Tag & "', '" & SqlText(.Cell(Jzn, 5).Text) & "','" & SqlText(.Cell(Jzn, 30).Text) & "'"
                    Asql = Asql & ",'" & SqlText(.Cell(Jzn, 28).Text & .Cell(Jzn, 10).Text) & "','利润','元','" & SqlText(Aar(2)) & "%'"
                    Asql = Asql & ",'" & Val(Sname(8)) & "'," & Val(Sname(9))

                    Asql = Asql & ",2,8 ,'')"
                    CNN.Execute(Asql)
                    Gcou = Gcou + 1


                    '人工补差
                    Asql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    Asql = Asql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    Asql = Asql & "('" & ZT_PGuid & "','" & Uno & "','" & Basicid & "','" & .Cell(Jzn, 1).Tag & "'"
                    Asql = Asql & ",'" & System.Guid.NewGuid().ToString().ToUpper & "','" & GetTreedxIndex("", Gcou) & "', '" & .Cell(Jzn, 43).Tag & "', '" & SqlText(.Cell(Jzn, 5).Text) & "','" & SqlText(.Cell(Jzn, 30).Text) & "'"
                    Asql = Asql & ",'" & SqlText(.Cell(Jzn, 28).Text & .Cell(Jzn, 10).Text) & "','人工补差','元',''"
                    ' The labour and material adjustment totals, Sname(29) and Sname(10), are
                    ' placed into the SQL as their text, not through Val like the other figures.
                    Asql = Asql & ",''," & Sname(29)
                    Asql = Asql & ",2,12 ,'')"
                    CNN.Execute(Asql)
                    Gcou = Gcou + 1

                    '材料补差
                    Asql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    Asql = Asql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    Asql = Asql & "('" & ZT_PGuid & "','" & Uno & "','" & Basicid & "','" & .Cell(Jzn, 1).Tag & "'"
                    Asql = Asql & ",'" & System.Guid.NewGuid().ToString().ToUpper & "','" & GetTreedxIndex("", Gcou) & "', '" & .Cell(Jzn, 43).Tag & "', '" & SqlText(.Cell(Jzn, 5).Text) & "','" & SqlText(.Cell(Jzn, 30).Text) & "'"
                    Asql = Asql & ",'" & SqlText(.Cell(Jzn, 28).Text & .Cell(Jzn, 10).Text) & "','材料补差','元',''"
                    Asql = Asql & ",''," & Sname(10)
                    Asql = Asql & ",2,9 ,'')"
                    CNN.Execute(Asql)
                    Gcou = Gcou + 1

                    '税金
                    Asql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    Asql = Asql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    Asql = Asql & "('" & ZT_PGuid & "','" & Uno & "','" & Basicid & "','" & .Cell(Jzn, 1).Tag & "'"
                    Asql = Asql & ",'" & System.Guid.NewGuid().ToString().ToUpper & "','" & GetTreedxIndex("", Gcou) & "', '" & .Cell(Jzn, 43).Tag & "', '" & SqlText(.Cell(Jzn, 5).Text) & "','" & SqlText(.Cell(Jzn, 30).Text) & "'"
                    ' Tax uses rate Aar(3), base Sname(11), total Sname(12) and cost type 10.
                    Asql = Asql & ",'" & SqlText(.Cell(Jzn, 28).Text & .Cell(Jzn, 10).Text) & "','税金','元','" & SqlText(Aar(3)) & "%'"
                    Asql = Asql & ",'" & Val(Sname(11)) & "'," & Val(Sname(12))
                    Asql = Asql & ",2,10 ,'')"
                    CNN.Execute(Asql)
                    Gcou = Gcou + 1

                    '合计
                    Asql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    Asql = Asql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    Asql = Asql & "('" & ZT_PGuid & "','" & Uno & "','" & Basicid & "','" & .Cell(Jzn, 1).Tag & "'"
                    Asql = Asql & ",'" & System.Guid.NewGuid().ToString().ToUpper & "','" & GetTreedxIndex("", Gcou) & "', '" & .Cell(Jzn, 43).Tag & "', '" & SqlText(.Cell(Jzn, 5).Text) & "','" & SqlText(.Cell(Jzn, 30).Text) & "'"
                    Asql = Asql & ",'" & SqlText(.Cell(Jzn, 28).Text & .Cell(Jzn, 10).Text) & "','合计','元',''"
                    ' The total line uses cost type 999 and Sname(19); the unit-price line after
                    ' it uses cost type 13 and Sname(32).
                    Asql = Asql & ",''," & Val(Sname(19))
                    Asql = Asql & ",2,999,'')"
                    CNN.Execute(Asql)
                    Gcou = Gcou + 1

                    '单价
                    Asql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    Asql = Asql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    Asql = Asql & "('" & ZT_PGuid & "','" & Uno & "','" & Basicid & "','" & .Cell(Jzn, 1).Tag & "'"
                    Asql = Asql & ",'" & System.Guid.NewGuid().ToString().ToUpper & "','" & GetTreedxIndex("", Gcou) & "', '" & .Cell(Jzn, 43).Tag & "', '" & SqlText(.Cell(Jzn, 5).Text) & "','" & SqlText(.Cell(Jzn, 30).Text) & "'"
                    Asql = Asql & ",'" & SqlText(.Cell(Jzn, 28).Text & .Cell(Jzn, 10).Text) & "','单价','元',''"
                    Asql = Asql & ",''," & Val(Sname(32))
                    Asql = Asql & ",2,13,'')"
                    CNN.Execute(Asql)
                    Gcou = Gcou + 1
                End If
            Next

        End With

        OutPriceAnalysis_Bid = True
    End Function

    ''' <summary>
    ''' Returns "price|category|base price", from column 5, the 材料分类 column and column 6, for the
    ''' first FCLK.GRID1 row whose column-1 code equals Acode. An unknown code gives "|", which
    ''' splits into two empty parts. Callers then see an empty category, and Val of the price part
    ''' is 0.
    ''' </summary>
    Function GetBasicPrice(ByVal Acode As String) As String
        Dim i As Integer
        With FCLK.GRID1
            For i = 1 To .Rows - 1
                If .Cell(i, 1).Text = Acode Then
                    Return .Cell(i, 5).Text & "|" & .Cell(i, GRID_COL("材料分类")).Text & "|" & .Cell(i, 6).Text
                End If
            Next
        End With
        Return "|"
    End Function

    ''' <summary>
    ''' Writes td_ConcreteAnalysis_Bid, one row per concrete mix in FHNTK.BG_HNT that has a non-zero
    ''' column-15 quantity and a column-12 composition, numbered 1, 2, 3… in Idx. The composition is
    ''' split into code,quantity,coefficient triples. Each component fills one of six fixed
    ''' four-slot groups of CLJC, chosen by the material category that GetBasicPrice reports.
    ''' </summary>
    Function OutConcreteAnalysis_Bid() As Boolean
        Dim i, Jzn As Integer
        Dim CLJC(24) As String
        Dim Cljc_bb() As String
        Dim Idx As Integer
        Dim Astr, Cllx() As String

        Idx = 1

        With FHNTK.BG_HNT
            For i = 1 To .Rows - 1
                If Not .Cell(i, 15).DoubleValue = 0 And Not .Cell(i, 12).Text = "" Then

                    ' Slots 0 to 23 start at "0", so a component the mix lacks is exported as
                    ' zero.
                    For Jzn = 0 To 23
                        CLJC(Jzn) = "0"
                    Next

                    Cljc_bb = Split(.Cell(i, 12).Text, ",")
                    For Jzn = 0 To (Cljc_bb.Length / 3 - 1)
                        If Not Cljc_bb(Jzn * 3) = "" Then
                            Cllx = Split(GetBasicPrice(Cljc_bb(Jzn * 3)), "|")
                            ' Each group's slots hold amount, unit price, amount × price and base
                            ' price. The groups are cement 0–3, sand 4–7, crushed or round stone
                            ' 8–11, water 12–15, fly ash 16–19 and admixture 20–23. A second
                            ' component of the same category overwrites the first instead of
                            ' adding to it, and a category outside these six is ignored.
                            Select Case Cllx(1)
                                Case "水泥"
                                    CLJC(0) = ModuleZTcontrol.FormatAmount(Cljc_bb(Jzn * 3 + 1) * Val(Cljc_bb(Jzn * 3 + 2)))
                                    CLJC(1) = Val(Cllx(0))
                                    CLJC(2) = ModuleZTcontrol.Formatprice(Val(Cllx(0)) * Val(CLJC(0)))
                                    CLJC(3) = Val(Cllx(2))
                                Case "砂"
                                    CLJC(4) = ModuleZTcontrol.FormatAmount(Cljc_bb(Jzn * 3 + 1) * Val(Cljc_bb(Jzn * 3 + 2)))
                                    CLJC(5) = Val(Cllx(0))
                                    CLJC(6) = ModuleZTcontrol.Formatprice(Val(Cllx(0)) * Val(CLJC(4)))
                                    CLJC(7) = Val(Cllx(2))
                                Case "碎石", "卵石", "石子"
                                    CLJC(8) = ModuleZTcontrol.FormatAmount(Cljc_bb(Jzn * 3 + 1) * Val(Cljc_bb(Jzn * 3 + 2)))
                                    CLJC(9) = Val(Cllx(0))
                                    CLJC(10) = ModuleZTcontrol.Formatprice(Val(Cllx(0)) * Val(CLJC(8)))
                                    CLJC(11) = Val(Cllx(2))
                                Case "水"
                                    CLJC(12) = ModuleZTcontrol.FormatAmount(Cljc_bb(Jzn * 3 + 1) * Val(Cljc_bb(Jzn * 3 + 2)))
                                    CLJC(13) = Val(Cllx(0))
                                    CLJC(14) = ModuleZTcontrol.Formatprice(Val(Cllx(0)) * Val(CLJC(12)))
                                    CLJC(15) = Val(Cllx(2))
                                Case "粉煤灰"
                                    CLJC(16) = ModuleZTcontrol.FormatAmount(Cljc_bb(Jzn * 3 + 1) * Val(Cljc_bb(Jzn * 3 + 2)))
                                    CLJC(17) = Val(Cllx(0))
                                    CLJC(18) = ModuleZTcontrol.Formatprice(Val(Cllx(0)) * Val(CLJC(16)))
                                    CLJC(19) = Val(Cllx(2))
                                Case "外加剂"
                                    CLJC(20) = ModuleZTcontrol.FormatAmount(Cljc_bb(Jzn * 3 + 1) * Val(Cljc_bb(Jzn * 3 + 2)))
                                    CLJC(21) = Val(Cllx(0))
                                    CLJC(22) = ModuleZTcontrol.Formatprice(Val(Cllx(0)) * Val(CLJC(20)))
                                    CLJC(23) = Val(Cllx(2))
                            End Select
                        End If
                    Next

                    If .Cell(i, 1).Tag = "" Then .Cell(i, 1).Tag = Guid.NewGuid().ToString().ToUpper


                    Astr = "INSERT INTO td_ConcreteAnalysis_Bid (coan_ProjectID,coan_ConcreteID,coan_Idx,coan_Code,coan_Name,coan_Spec,coan_Unit,coan_Grade,coan_Price"
                    Astr = Astr & ",coan_SNAmount,coan_SNPrice,coan_SNTotal,Coan_SNBCPrice,coan_ShaAmount,coan_ShaPrice,coan_ShaTotal,Coan_ShaBCPrice,coan_ShiAmount,coan_ShiPrice,coan_ShiTotal,Coan_ShiBCPrice"
                    Astr = Astr & ",coan_ShuiAmount,coan_ShuiPrice,coan_ShuiTotal,Coan_ShuiBCPrice,coan_FMHAmount,coan_FMHPrice,coan_FMHTotal,Coan_FMHBCPrice,coan_WJJAmount,coan_WJJPrice,coan_WJJTotal"
                    Astr = Astr & ",Coan_WJJBCPrice,coan_CLJC,coan_SHB) values "
                    ' Amounts are written in quotes while prices and totals are written as
                    ' numbers. coan_Price is column 9's text unquoted, coan_CLJC is column 10 and
                    ' coan_SHB is column 7.
                    Astr = Astr & "('" & ZT_PGuid & "','" & .Cell(i, 1).Tag & "','" & Idx & "','" & SqlText(.Cell(i, 1).Text) & "'"
                    Astr = Astr & ",'" & SqlText(.Cell(i, 3).Text & .Cell(i, 4).Text) & "','" & SqlText(.Cell(i, 5).Text) & "', '" & SqlText(.Cell(i, 8).Text) & "','" & SqlText(.Cell(i, 6).Text) & "'," & .Cell(i, 9).Text
                    Astr = Astr & ",'" & CLJC(0) & "'," & CLJC(1) & "," & CLJC(2) & "," & CLJC(3)
                    Astr = Astr & ",'" & CLJC(4) & "'," & CLJC(5) & "," & CLJC(6) & "," & CLJC(7)
                    Astr = Astr & ",'" & CLJC(8) & "'," & CLJC(9) & "," & CLJC(10) & "," & CLJC(11)
                    Astr = Astr & ",'" & CLJC(12) & "'," & CLJC(13) & "," & CLJC(14) & "," & CLJC(15)
                    Astr = Astr & ",'" & CLJC(16) & "'," & CLJC(17) & "," & CLJC(18) & "," & CLJC(19)
                    Astr = Astr & ",'" & CLJC(20) & "'," & CLJC(21) & "," & CLJC(22) & "," & CLJC(23)

                    Astr = Astr & "," & .Cell(i, 10).DoubleValue & ",'" & SqlText(.Cell(i, 7).Text) & "')"

                    CNN.Execute(Astr)
                    ' Idx advances only for exported rows, so the numbering has no gaps.
                    Idx = Idx + 1
                End If
            Next
        End With

        OutConcreteAnalysis_Bid = True
    End Function

    ''' <summary>
    ''' Writes td_MachineryAnalysis_Bid, one row per machine in FJXK.GRID1 that has a non-zero
    ''' column-15 quantity and a column-12 composition. Column 12 holds code,quantity pairs. Eight
    ''' fixed resource codes each fill a three-slot group: the quantity, the unit price from
    ''' GetBasicPrice, and their product without rounding.
    ''' </summary>
    Function OutMachineryAnalysis_Bid() As Boolean
        Dim i, Jzn As Integer
        Dim CLJC(24) As String
        Dim Cljc_bb() As String
        Dim Idx As Integer
        Dim Astr, Cllx() As String

        Idx = 1

        With FJXK.GRID1
            For i = 1 To .Rows - 1
                If Not .Cell(i, 15).DoubleValue = 0 And Not .Cell(i, 12).Text = "" Then

                    For Jzn = 0 To 23
                        CLJC(Jzn) = "0"
                    Next

                    Cljc_bb = Split(.Cell(i, 12).Text, ",")
                    ' The list holds pairs, not triples, so the loop steps by two.
                    For Jzn = 0 To (Cljc_bb.Length / 2 - 1)
                        If Not Cljc_bb(Jzn * 2) = "" Then
                            Cllx = Split(GetBasicPrice(Cljc_bb(Jzn * 2)), "|")
                            ' The code itself picks the group: C0002 fills slots 0–2, C0100 3–5,
                            ' C0101 6–8, C0102 9–11, C0103 12–14, C0104 15–17, C0106 18–20 and
                            ' C0105 21–23, and any other code is ignored. For example, "C0100,2"
                            ' with price 7.5 sets slots 3 to 5 to 2, 7.5 and 15.
                            Select Case Cljc_bb(Jzn * 2)
                                Case "C0002"
                                    CLJC(0) = Val(Cljc_bb(Jzn * 2 + 1))
                                    CLJC(1) = Val(Cllx(0))
                                    CLJC(2) = Val(Cllx(0)) * Val(Cljc_bb(Jzn * 2 + 1))
                                Case "C0100"
                                    CLJC(3) = Val(Cljc_bb(Jzn * 2 + 1))
                                    CLJC(4) = Val(Cllx(0))
                                    CLJC(5) = Val(Cllx(0)) * Val(Cljc_bb(Jzn * 2 + 1))
                                Case "C0101"
                                    CLJC(6) = Val(Cljc_bb(Jzn * 2 + 1))
                                    CLJC(7) = Val(Cllx(0))
                                    CLJC(8) = Val(Cllx(0)) * Val(Cljc_bb(Jzn * 2 + 1))
                                Case "C0102"
                                    CLJC(9) = Val(Cljc_bb(Jzn * 2 + 1))
                                    CLJC(10) = Val(Cllx(0))
                                    CLJC(11) = Val(Cllx(0)) * Val(Cljc_bb(Jzn * 2 + 1))
                                Case "C0103"
                                    CLJC(12) = Val(Cljc_bb(Jzn * 2 + 1))
                                    CLJC(13) = Val(Cllx(0))
                                    CLJC(14) = Val(Cllx(0)) * Val(Cljc_bb(Jzn * 2 + 1))
                                Case "C0104"
                                    CLJC(15) = Val(Cljc_bb(Jzn * 2 + 1))
                                    CLJC(16) = Val(Cllx(0))
                                    CLJC(17) = Val(Cllx(0)) * Val(Cljc_bb(Jzn * 2 + 1))
                                Case "C0106"
                                    CLJC(18) = Val(Cljc_bb(Jzn * 2 + 1))
                                    CLJC(19) = Val(Cllx(0))
                                    CLJC(20) = Val(Cllx(0)) * Val(Cljc_bb(Jzn * 2 + 1))
                                Case "C0105"
                                    CLJC(21) = Val(Cljc_bb(Jzn * 2 + 1))
                                    CLJC(22) = Val(Cllx(0))
                                    CLJC(23) = Val(Cllx(0)) * Val(Cljc_bb(Jzn * 2 + 1))
                            End Select
                        End If
                    Next

                    If .Cell(i, 1).Tag = "" Then .Cell(i, 1).Tag = Guid.NewGuid().ToString().ToUpper

                    Astr = "INSERT INTO td_MachineryAnalysis_Bid(maan_ProjectID,maan_MachineryID,maan_Idx,maan_Code,maan_Name,maan_Spec,maan_Unit,maan_Price,maan_FirPrice,maan_SecPrice"
                    Astr = Astr & ",maan_RGAmount,maan_RGPrice,maan_RGTotal,maan_QYAmount,maan_QYPrice,maan_QYTotal,maan_CYAmount,maan_CYPrice"
                    Astr = Astr & ",maan_CYTotal,maan_DianAmount,maan_DianPrice,maan_DianTotal,maan_FengAmount,maan_FengPrice,maan_FengTotal,maan_ShuiAmount"
                    Astr = Astr & ",maan_ShuiPrice,maan_ShuiTotal,maan_MCAmount,maan_MCPrice,maan_MCTotal,maan_MeiAmount,maan_MeiPrice,maan_MeiTotal,maan_JXJC) values "
                    Astr = Astr & "('" & ZT_PGuid & "','" & .Cell(i, 1).Tag & "'," & Idx & ",'" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    ' maan_Price is column 5's text unquoted, the first and second prices are
                    ' columns 9 and 10, and maan_JXJC at the end is column 6.
                    Astr = Astr & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "'," & .Cell(i, 5).Text & "," & .Cell(i, 9).DoubleValue & "," & .Cell(i, 10).DoubleValue
                    Astr = Astr & ",'" & CLJC(0) & "'," & CLJC(1) & "," & CLJC(2)
                    Astr = Astr & ",'" & CLJC(3) & "'," & CLJC(4) & "," & CLJC(5)
                    Astr = Astr & ",'" & CLJC(6) & "'," & CLJC(7) & "," & CLJC(8)
                    Astr = Astr & ",'" & CLJC(9) & "'," & CLJC(10) & "," & CLJC(11)
                    Astr = Astr & ",'" & CLJC(12) & "'," & CLJC(13) & "," & CLJC(14)
                    Astr = Astr & ",'" & CLJC(15) & "'," & CLJC(16) & "," & CLJC(17)
                    Astr = Astr & ",'" & CLJC(18) & "'," & CLJC(19) & "," & CLJC(20)
                    Astr = Astr & ",'" & CLJC(21) & "'," & CLJC(22) & "," & CLJC(23)

                    Astr = Astr & "," & .Cell(i, 6).DoubleValue & ")"

                    CNN.Execute(Astr)
                    Idx = Idx + 1
                End If
            Next
        End With

        OutMachineryAnalysis_Bid = True
    End Function

End Class
