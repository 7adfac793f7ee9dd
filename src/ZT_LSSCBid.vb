''' <summary>
''' Exports the open estimate into a bid database. Button_Click copies a template file to a
''' temporary path, opens CNN on it, and runs a fixed sequence of Out* methods. Those methods turn
''' rows of the FXMQD.GridM bill grid and the FCLK, FJXK and FHNTK resource grids into INSERT
''' statements, every one stamped with ZT_PGuid. Hierarchies are rebuilt from each row's depth tag
''' in column 5 and from the m_Root node tree, where a node's AbsIndex is treated as one more than
''' its grid row. A GUID is stored in a cell tag the first time a row is exported, and later steps
''' read those tags to link their rows to the same IDs, so the call order in Button_Click matters.
''' </summary>
Public Class ZT_LSSCBid
    ''' <summary>
    ''' Set to True at the start of each export and cleared only by OutBidInfo when the compile date
    ''' is empty; Button_Click reads it after every step to choose between the success and failure
    ''' endings.
    ''' </summary>
    Dim mysuccess As Boolean
    Dim myDataAdapter As System.Data.OleDb.OleDbDataAdapter
    Dim myDataSet As System.Data.DataSet
    Dim intTopRow As Integer
    Dim intCurrentCol As Integer

    ''' <summary>
    ''' Doubles each single quote so text can sit inside a quoted SQL literal, e.g. it's becomes
    ''' it''s. Every string spliced into the statements below passes through here, while numbers are
    ''' concatenated directly.
    ''' </summary>
    Private Function SqlText(ByVal AValue As Object) As String
        Return Replace(CStr(AValue), "'", "''")
    End Function

    ''' <summary>
    ''' Scans from row 0 and returns the first grid row whose column-21 tag equals Asign, or -1 when
    ''' no row has it. Button_Click passes integers, which VB converts to strings, so sign 11
    ''' matches the tag "11" and never "1".
    ''' </summary>
    Public Function GetPositionBySign(ByVal Asign As String) As Integer
        Dim i As Integer
        With FXMQD.GridM
            For i = 0 To .Rows - 1
                If .Cell(i, 21).Tag = Asign Then
                    Return i
                End If
            Next
        End With
        Return -1
    End Function
    ''' <summary>
    ''' Steps run strictly in sequence on one connection. The progress label and bar are updated
    ''' before each step, so if a step throws, the form shows which table was being written.
    ''' </summary>
    Sub Button_Click()
        Dim path As String
        path = Tenderfrm.TextBox1.Text
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        ' A blank path stops the export before anything is touched and returns focus to the text
        ' box.
        If Trim(path) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        Jllevel()
        ' A project ID is created only while ZT_PGuid is still empty; once set, it is not
        ' regenerated here, and every table below keys its rows to it.
        If ZT_PGuid = "" Then
            ZT_PGuid = System.Guid.NewGuid.ToString().ToUpper
        End If
        ' Any existing file at the target path is deleted up front, so an export that throws
        ' leaves no file at that path.
        If My.Computer.FileSystem.FileExists(path) Then
            My.Computer.FileSystem.DeleteFile(path)
        End If
        mysuccess = True
        initPath()
        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' The template database is copied to the temporary path, and all inserts go to that copy;
        ' the target path receives it only at the end.
        FileCopy(ZT_MbPath, ZT_TempPath)
        connectdatebase()
        ' Only these steps are guarded. On an exception the connection is closed and the exception
        ' rethrown, so the temporary file is neither copied nor deleted and the progress bar stays
        ' where it stopped.
        Try
        Tenderfrm.Label2.Text = "正在导出项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 15
        OutProject()
        OutVerInfo()
        '更新工程量计算书
        CLCXJS.Jsdjhejzj()
        ' CompelseBasic and CLSJCL.qddjfxb run after the recalculation above and before any insert
        ' that reads the grids.
        CompelseBasic()
        CLSJCL.qddjfxb()
        ' OutManageNode has to run before the section exports because it stores GUIDs in the
        ' column-1 tags of the section rows. OutBudgetNode, OutCostSum and the analysis steps then
        ' read those tags as the manage-node ID.
        OutManageNode()

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."
        Dim idx As Integer
        ' Each section is found by its column-21 sign, and a missing section is skipped without a
        ' message. Signs 1, 2 and 11 go to OutBudgetNode, 4 to OutMeasuresNode and 5 to
        ' OutOtherNode.
        idx = GetPositionBySign(1)
        If idx <> -1 Then
            OutBudgetNode(idx)
        End If
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 20
        idx = GetPositionBySign(2)
        If idx <> -1 Then
            OutBudgetNode(idx)
        End If

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 25
        idx = GetPositionBySign(11)
        If idx <> -1 Then
            OutBudgetNode(idx)
        End If

        Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 30
        idx = GetPositionBySign(4)
        If idx <> -1 Then
            OutMeasuresNode(idx)
        End If

        Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 35
        idx = GetPositionBySign(5)
        If idx <> -1 Then
            OutOtherNode(idx)
        End If

        Tenderfrm.Label2.Text = "正在导出招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 40
        OutBasicList()

        Tenderfrm.Label2.Text = "正在导出工程造价汇总表..."
        Tenderfrm.ProgressBar1.Value = 45
        OutCostSum()

        Tenderfrm.Label2.Text = "正在导出投标信息表 ..."
        Tenderfrm.ProgressBar1.Value = 50
        ' OutBidInfo's False return is ignored here. An empty compile date is reported through
        ' mysuccess only after every remaining step has run.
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
        ' UpdateBidFile is the last write before the connection closes.
        UpdateBidFile()
        Tenderfrm.ProgressBar1.Value = 95
        Catch
            Closeconnectdatebase()
            Throw
        End Try

        ' The connection is closed before the copy so the temporary file is released first. The
        ' copy to the target runs whether or not mysuccess is True. Only the success branch
        ' deletes the temporary file and closes the form, so after a failure the temporary file
        ' stays in place and the form remains open.
        Closeconnectdatebase()
        FileCopy(ZT_TempPath, path)
        Tenderfrm.ProgressBar1.Value = 100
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
    ''' Writes the single project row: ZT_PGuid, the project name fetched with code GCMC, and the
    ''' fixed type 2. Like the other Out* methods it returns True on every path; a failing insert
    ''' surfaces as an exception from CNN.Execute instead.
    ''' </summary>
    Public Function OutProject() As Boolean
        Dim mySQL As String
        mySQL = "INSERT INTO  td_Project  (proj_ProjectID,proj_Name,proj_Type) values ("
        mySQL = mySQL & "'" & ZT_PGuid & "','" & SqlText(GetPValuebyCode("GCMC")) & "',2)"
        CNN.Execute(mySQL)
        Return True
    End Function

    ''' <summary>
    ''' Writes one version row that pairs the project with ZT_AreaID, with the fixed values 3 and 1
    ''' in the budget and structure fields. ZT_AreaID is concatenated unquoted, so it must render as
    ''' a number.
    ''' </summary>
    Public Function OutVerInfo() As Boolean
        Dim mySQL As String
        mySQL = "INSERT INTO  td_VerInfo (vein_ProjectID,vein_AreaID,vein_Budget,vein_Struct) values ("
        mySQL = mySQL & "'" & ZT_PGuid & "'," & ZT_AreaID & "," & 3 & "," & 1 & ")"
        CNN.Execute(mySQL)
        Return True
    End Function
    ''' <summary>
    ''' Rewrites the bid-info fields from the values GetValueList leaves in the four locals, plus
    ''' NetDog.dogCode. The statement has no WHERE clause, so every row of td_BidInfo gets the same
    ''' values. Field mapping, shared with OutBidInfo: pzrq goes to biin_Name, zb to biin_Corporate,
    ''' bzdw to biin_Writer and xmgc to biin_WriteDate.
    ''' </summary>
    Public Function UpdateBidinfo() As Boolean
        Dim xmgc, pzrq, zb, bzdw As String
        xmgc = ""
        pzrq = ""
        zb = ""
        bzdw = ""
        GetValueList(xmgc, pzrq, zb, bzdw)
        Dim mySQL As String
        mySQL = "update  td_BidInfo  set biin_ProjectID='" & ZT_PGuid & "',biin_Name='" & SqlText(pzrq) & "'"
        mySQL = mySQL & ",biin_Corporate='" & SqlText(zb) & "',biin_Writer='" & SqlText(bzdw) & "'"
        mySQL = mySQL & ",biin_WriteDate='" & SqlText(xmgc) & "',biin_bugdtdogid='" & SqlText(NetDog.dogCode.ToString) & "'"
        CNN.Execute(mySQL)
        Return True
    End Function

    ''' <summary>
    ''' Stores the project name (code GCMC), passed through EncryptStr and SqlText, in FileSource.
    ''' With no WHERE clause, every BidFile row is updated.
    ''' </summary>
    Public Function UpdateBidFile() As Boolean
        Dim mySQL As String
        Dim sn As String
        sn = GetPValuebyCode("GCMC")
        mySQL = "update BidFile set FileSource='" & SqlText(EncryptStr(sn)) & "'"
        CNN.Execute(mySQL)
        Return True
    End Function

    ''' <summary>
    ''' Builds the management-node tree in three tiers. The first is a whole-project root with the
    ''' all-zero ID and index code 001. Under it is a unit-project node whose ID is row 1's column-1
    ''' tag and whose code is 001001. Under that is one node per permanent-works section row (sign
    ''' 1, 2 or 11). Each tier's total is column 17 plus column 18 of its row, so the root and the
    ''' unit node both carry row 1's sum.
    ''' </summary>
    Public Function OutManageNode() As Boolean
        Dim mySQL As String
        Dim LrowIdx As Integer '当前行号索引
        Dim GUID As String  '节点GUID
        Dim ParentGUID As String   '父节点GUID
        Dim fguid As String
        ' Row 1's tag is used as it stands; unlike the section rows, it is not filled in when
        ' empty.
        fguid = FXMQD.GridM.Cell(1, 1).Tag
        ' State 0 is the closed state of an ADO connection, so reopening here lets this method
        ' work even when CNN is closed on entry.
        If CNN.State = 0 Then
            connectdatebase()
        End If
        mySQL = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        mySQL = mySQL & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
        mySQL = mySQL & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',"
        mySQL = mySQL & "'','001','','整体工程',0,0,0,0,1,1," _
      & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ")"
        CNN.Execute(mySQL)

        mySQL = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        mySQL = mySQL & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
        mySQL = mySQL & "('" & ZT_PGuid & "','" & SqlText(fguid) & "',"
        mySQL = mySQL & "'00000000-0000-0000-0000-000000000000','001001','','单位工程',1,1,0,0,0,0," _
                & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ")"
        CNN.Execute(mySQL)
        Dim treeidx As Integer
        treeidx = 1   '树索引
        With FXMQD.GridM
            ' Rows start at 2, so row 1 itself never becomes a section node. treeidx numbers the
            ' sections in grid order and feeds both the child index code and mano_Code; e.g. the
            ' first and second matching rows get counters 1 and 2 under parent code 001001.
            For i = 2 To .Rows - 1
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    ' A GUID is created once and kept in the tag, so every later step that reads
                    ' this row reuses it as the manage-node ID.
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid.ToString().ToUpper
                    End If
                    GUID = .Cell(i, 1).Tag
                    mySQL = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
                    mySQL = mySQL & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
                    mySQL = mySQL & "('" & ZT_PGuid & "','" & SqlText(GUID) & "','" & SqlText(fguid) & "','" & GetTreedxIndex("001001", treeidx) & "'," & treeidx
                    ' The section's own sign tag is written unquoted into mano_SpecType, so it
                    ' holds 1, 2 or 11 here; type is fixed at 2 and count at 0.
                    mySQL = mySQL & ",'" & SqlText(.Cell(i, 6).Text) & "',2,0," & .Cell(i, 21).Tag & ",1,0,0," _
                    & FXMQD.GridM.Cell(i, 17).DoubleValue + FXMQD.GridM.Cell(i, 18).DoubleValue & ")"
                    CNN.Execute(mySQL)
                    treeidx = treeidx + 1
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Exports one permanent-works section starting at grid row AIndex. The section heading goes
    ''' first, as a root with the all-zero node ID and code 001. Each following row that qualifies
    ''' as a bill heading or bill item comes next, with its parent taken from the latest row seen
    ''' one depth above. Every row uses the section row's column-1 tag, filled by OutManageNode, as
    ''' its manage-node ID.
    ''' </summary>
    Public Function OutBudgetNode(ByVal AIndex As Integer) As Boolean
        Dim mySQL As String
        Dim LrowIdx As Integer '当前行号索引
        Dim GUID As String  '节点GUID
        Dim ParentGUID As String   '父节点GUID
        Dim Lamout As Double '数量
        Dim Lprice As Double   '综合单价


        ' LevelArry(d) is the next sibling number at depth d, GuidArry(d) the GUID of the latest
        ' row at depth d, and LevelIdxArry(d) that row's index code. Together they act as a stack
        ' indexed by the column-5 depth tag, so child depths must lie between 1 and 19 for Hs - 1
        ' and the reset loop to stay in range.
        Dim LevelArry(20) As Integer '对应级别的节点
        Dim GuidArry(20) As String   '所有父节点信息
        Dim dx As Integer  '需要添加的定额数量
        Dim Hs As Integer
        Dim Hss As Integer
        Dim Gs As Integer
        Dim ff As Integer
        Dim fisnull As Boolean
        Dim Jcnum As Double
        Dim NowLevel As Integer
        Dim LevelIdxArry(20) As String
        Dim idx As Integer
        Dim ITree As Integer
        Dim Lg As Integer
        Dim fff As String
        Dim iRowParent As Integer
        Dim fguid As String
        Dim tzjs As Integer
        Dim MyGrid As FlexCell.Grid
        Dim ABlevel As Integer
        Dim fksdx As Integer
        Dim mytree As Integer
        Dim j As Integer

        ' Every sibling counter starts at 1, so the first child at any depth is numbered 1.
        For j = 0 To 19
            LevelArry(j) = 1
        Next
        With FXMQD.GridM
            fguid = FXMQD.GridM.Cell(1, 1).Tag
            fff = FXMQD.GridM.Cell(AIndex, 1).Tag
            If CStr(Trim(.Cell(AIndex, 48).Text)) = "1" Then
                tzjs = 1
            Else
                tzjs = 0
            End If
            mySQL = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
            mySQL = mySQL & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder,"
            mySQL = mySQL & "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,Buno_PriceTag) values "

            ' The heading row goes in with an empty parent, code 001 and amount '1'. Its price and
            ' total fields come straight from columns 15 to 18, without the NULL handling used for
            ' provisional children.
            mySQL = mySQL & "('" & ZT_PGuid & "','" & SqlText(fff) & "','" & "00000000-0000-0000-0000-000000000000','','001','" & SqlText(.Cell(AIndex, 3).Text) & "','"
            mySQL = mySQL & SqlText(.Cell(AIndex, 6).Text) & "','" & SqlText(.Cell(AIndex, 10).Text) & "','1',0,0,0"
            mySQL = mySQL & "," & .Cell(AIndex, 15).DoubleValue & "," & .Cell(AIndex, 16).DoubleValue
            mySQL = mySQL & "," & .Cell(AIndex, 17).DoubleValue & "," & .Cell(AIndex, 18).DoubleValue & ",1,'" & SqlText(.Cell(AIndex, 20).Text) & "','" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text) & "'"
            mySQL = mySQL & ",'" & SqlText(.Cell(AIndex, 5).Text) & "','" & SqlText(.Cell(AIndex, 33).Tag) & "')"
            CNN.Execute(mySQL)

            ' The heading's depth seeds the stack with the all-zero ID and code 001. Rows one
            ' level deeper therefore get the all-zero ID as parent and codes derived from 001.
            Hs = Int(.Cell(AIndex, 5).Tag)
            GuidArry(Hs) = "00000000-0000-0000-0000-000000000000"
            LevelIdxArry(Hs) = "001"
            ' The children visited are the ChildrenCount rows directly after AIndex, with the node
            ' at AIndex + 1 taken as the section's node. The count must cover exactly the rows of
            ' the section, or neighbouring rows would be exported as part of it.
            For j = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                ABlevel = -1
                ITree = Int(.Cell(j + AIndex, 5).Tag)

                ' Moving back up the tree resets the counters of all deeper levels. Example with
                ' depths 2, 3, 3, 2, 3, all written: the two depth-3 rows get numbers 1 and 2, and
                ' the second depth-2 row gets 2. The reset then lets the depth-3 row after it
                ' start again at 1.
                If Hs > ITree Then
                    For ff = ITree + 1 To 19
                        LevelArry(ff) = 1
                    Next
                End If


                If CStr(Trim(.Cell(j + AIndex, 48).Text)) = "1" Then
                    tzjs = 1
                Else
                    tzjs = 0
                End If


                Hs = Int(.Cell(j + AIndex, 5).Tag)

                ' Hss is this row's sibling number at its depth. The counter itself advances only
                ' when the row is written below, while the GUID and code stacks are updated for
                ' every row.
                Hss = LevelArry(Hs)

                ' Tags are filled before the row is tested, so rows that are not exported still
                ' get a lasting GUID and can act as parent for the rows under them.
                If .Cell(j + AIndex, 1).Tag = "" Then
                    .Cell(j + AIndex, 1).Tag = System.Guid.NewGuid.ToString().ToUpper
                End If
                GuidArry(Hs) = .Cell(j + AIndex, 1).Tag
                ' GetTreedxIndex derives the code from the code stored one level up and the
                ' sibling number, so a row's code depends on whatever that level holds at this
                ' moment.
                LevelIdxArry(Hs) = GetTreedxIndex(LevelIdxArry(Hs - 1), Hss)
                ' ABlevel classifies the row. It is 1 when columns 3 and 6 are filled and column
                ' 12 is empty, and 2 when column 12 is also filled and DEMC rejects column 23. Any
                ' other row stays -1 and is skipped. The value is stored as buno_Type.
                If (Not .Cell(j + AIndex, 3).Text = "") And (Not .Cell(j + AIndex, 6).Text = "") And .Cell(j + AIndex, 12).Text = "" Then
                    ABlevel = 1
                ElseIf (Not .Cell(j + AIndex, 3).Text = "") And (Not .Cell(j + AIndex, 6).Text = "") And (Not .Cell(j + AIndex, 12).Text = "") And Not DEMC(.Cell(j + AIndex, 23).Text) Then
                    ABlevel = 2
                End If
                If ABlevel <> -1 Then
                    Jcnum = 0
                    Lprice = 0
                    LevelArry(Hs) = Hss + 1
                    ' An amount of 0 in column 12 is written as 1, so a heading without a quantity
                    ' still gets buno_Amount '1'.
                    If .Cell(j + AIndex, 12).DoubleValue = 0 Then
                        Lamout = 1
                    Else
                        Lamout = .Cell(j + AIndex, 12).DoubleValue
                    End If
                    If .Cell(j + AIndex, 23).Text = "暂定价项目" Then
                        fksdx = 1
                    Else
                        fksdx = 0
                    End If
                    ' Column 17's tag is a comma list. Its first field becomes buno_BidPriceHyder
                    ' when there are at least two fields, and its third becomes buno_EquPriceHyder
                    ' when there are at least four. Example: '12.5,3,7.2,0' gives 12.5 and 7.2,
                    ' while '12.5,3,7.2' gives 12.5 and 0.
                    If .Cell(j + AIndex, 17).Tag.Split(",").Length > 1 Then
                        Lprice = Val(.Cell(j + AIndex, 17).Tag.Split(",").GetValue(0))

                    End If
                    If .Cell(j + AIndex, 17).Tag.Split(",").Length > 3 Then
                        Jcnum = Val(.Cell(j + AIndex, 17).Tag.Split(",").GetValue(2))
                    End If

                    mySQL = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                    mySQL = mySQL & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder, "
                    mySQL = mySQL & "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,Buno_PriceTag) values "
                    ' The parent is the GUID last recorded one level up, which relies on rows
                    ' appearing in tree order with each parent before its children.
                    mySQL = mySQL & "('" & ZT_PGuid & "','" & SqlText(fff) & "','" & SqlText(.Cell(j + AIndex, 1).Tag) & "','" & SqlText(GuidArry(Hs - 1)) & "','" & LevelIdxArry(Hs) & "','"
                    mySQL = mySQL & SqlText(.Cell(j + AIndex, 3).Text) & "','" & SqlText(.Cell(j + AIndex, 6).Text) & "','" & SqlText(.Cell(j + AIndex, 10).Text) & "','" & CStr(Lamout) & "'," & (ABlevel)

                    mySQL = mySQL & "," & Lprice & "," & Jcnum
                    ' In VB, comparing Text to Nothing is true for an empty string. So for
                    ' provisional-price items (暂定价项目) a blank cell in columns 15 to 18 is written
                    ' as NULL, while any other row sends its DoubleValue.
                    If .Cell(j + AIndex, 15).Text = Nothing And .Cell(j + AIndex, 23).Text = "暂定价项目" Then
                        mySQL = mySQL & ",null"

                    Else
                        mySQL = mySQL & "," & .Cell(j + AIndex, 15).DoubleValue
                    End If
                    If .Cell(j + AIndex, 16).Text = Nothing And .Cell(j + AIndex, 23).Text = "暂定价项目" Then
                        mySQL = mySQL & ",null"
                    Else
                        mySQL = mySQL & "," & .Cell(j + AIndex, 16).DoubleValue
                    End If
                    If .Cell(j + AIndex, 17).Text = Nothing And .Cell(j + AIndex, 23).Text = "暂定价项目" Then
                        mySQL = mySQL & ",null"
                    Else
                        mySQL = mySQL & "," & .Cell(j + AIndex, 17).DoubleValue
                    End If
                    If .Cell(j + AIndex, 18).Text = Nothing And .Cell(j + AIndex, 23).Text = "暂定价项目" Then
                        mySQL = mySQL & ",null"
                    Else
                        mySQL = mySQL & "," & .Cell(j + AIndex, 18).DoubleValue
                    End If
                    ' Source is fixed at 1. Memo, job content, job identity and code come from
                    ' columns 20, 19, 7 and 5, and the price tag from column 33's tag.
                    mySQL = mySQL & ",1,'" & SqlText(.Cell(j + AIndex, 20).Text) & "','" & SqlText(.Cell(j + AIndex, 19).Text) & "','" & SqlText(.Cell(j + AIndex, 7).Text) & "'"
                    mySQL = mySQL & ",'" & SqlText(.Cell(j + AIndex, 5).Text) & "','" & SqlText(.Cell(j + AIndex, 33).Tag) & "')"
                    CNN.Execute(mySQL)
                End If
            Next
        End With
        Return True
    End Function
    ''' <summary>
    ''' Exports the temporary-works section at row AIndex into td_MeasuresNode_Bid, using the same
    ''' depth-stack walk as OutBudgetNode. Here every row, heading included, uses the all-zero ID as
    ''' its manage-node ID. A child is chosen by its column-20 tag rather than by ABlevel.
    ''' </summary>
    Public Function OutMeasuresNode(ByVal AIndex As Integer) As Boolean
        Dim mySQL As String
        Dim LrowIdx As Integer '当前行号索引
        Dim GUID As String  '节点GUID
        Dim ParentGUID As String   '父节点GUID
        Dim Lamout As Double '数量
        Dim Lprice As Double   '综合单价
        Dim ItemLevel As Integer
        Dim LevelArry(20) As Integer '对应级别的节点
        Dim GuidArry(20) As String '所有父节点信息
        Dim dx As Integer   '需要添加的定额数量
        Dim Hs As Integer
        Dim Hss As Integer
        Dim Gs As Integer
        Dim ff As Integer
        Dim fisnull As Boolean
        Dim Jcnum As Integer
        Dim NowLevel As Integer
        Dim LevelIdxArry(20) As String
        Dim idx As Integer
        Dim ITree As Integer
        Dim diranju As String   '内业编码
        Dim fguid As String
        Dim fff As String
        Dim iRowParent As Integer
        Dim MyGrid As FlexCell.Grid

        Dim ABlevel As Integer
        Dim j As Integer


        For j = 0 To 19
            LevelArry(j) = 1
        Next
        With FXMQD.GridM
            fguid = "00000000-0000-0000-0000-000000000000"
            mySQL = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
            mySQL = mySQL & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source,meno_JobContent,meno_JobIdentity,meno_Code) values "
            ' The heading gets amount '1' and type 1, takes its price and total from columns 15
            ' and 17, and has the bid-price field fixed at 0.
            mySQL = mySQL & "('" & ZT_PGuid & "','" & fguid & "','" & "00000000-0000-0000-0000-000000000000','','001','" & SqlText(.Cell(AIndex, 3).Text) & "','"
            mySQL = mySQL & SqlText(.Cell(AIndex, 6).Text) & "'"
            mySQL = mySQL & ",'" & SqlText(.Cell(AIndex, 10).Text) & "','1',1,'" & SqlText(.Cell(AIndex, 20).Text) & "'"
            mySQL = mySQL & "," & .Cell(AIndex, 15).DoubleValue & "," & .Cell(AIndex, 17).DoubleValue
            mySQL = mySQL & ",0,1,'" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text) & "','" & SqlText(.Cell(AIndex, 5).Text) & "')"
            CNN.Execute(mySQL)


            Hs = Int(.Cell(AIndex, 5).Tag)
            GuidArry(Hs) = "00000000-0000-0000-0000-000000000000"
            LevelIdxArry(Hs) = "001"
            ' Same child walk as OutBudgetNode: rows AIndex + 1 to AIndex + ChildrenCount, with
            ' counters reset when the depth rises.
            For j = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                ITree = Int(.Cell(j + AIndex, 5).Tag)

                If Hs > ITree Then

                    For ff = ITree + 1 To 19
                        LevelArry(ff) = 1
                    Next
                End If

                Hs = Int(.Cell(j + AIndex, 5).Tag)

                Hss = LevelArry(Hs)

                If .Cell(j + AIndex, 1).Tag = "" Then
                    .Cell(j + AIndex, 1).Tag = System.Guid.NewGuid.ToString().ToUpper
                End If
                GuidArry(Hs) = .Cell(j + AIndex, 1).Tag
                LevelIdxArry(Hs) = GetTreedxIndex(LevelIdxArry(Hs - 1), Hss)
                ' ABlevel starts at 0 here, so a written row that matches neither pattern is
                ' stored with type 0 instead of being dropped.
                ABlevel = 0
                If (Not .Cell(j + AIndex, 3).Text = "") And (Not .Cell(j + AIndex, 6).Text = "") And .Cell(j + AIndex, 12).Text = "" Then
                    ABlevel = 1
                ElseIf (Not .Cell(j + AIndex, 3).Text = "") And (Not .Cell(j + AIndex, 6).Text = "") And (Not .Cell(j + AIndex, 12).Text = "") And Not DEMC(.Cell(j + AIndex, 23).Text) Then
                    ABlevel = 2
                End If
                ' Only rows whose trimmed column-20 tag is '1' are written, and only those advance
                ' the sibling counter. The memo written is column 20's text.
                If Trim(.Cell(j + AIndex, 20).Tag) = "1" Then

                    Lprice = 0

                    LevelArry(Hs) = Hss + 1
                    If .Cell(j + AIndex, 12).DoubleValue = 0 Then
                        Lamout = 1

                    Else
                        Lamout = .Cell(j + AIndex, 12).DoubleValue
                    End If


                    ' Only the first field of column 17's tag is used, as meno_BidPriceHyder, and
                    ' only when the tag has at least two fields; otherwise it stays 0.
                    If .Cell(j + AIndex, 17).Tag.Split(",").Length > 1 Then

                        Lprice = Val(.Cell(j + AIndex, 17).Tag.Split(",").GetValue(0))

                    End If
                    mySQL = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                    mySQL = mySQL & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source,meno_JobContent,meno_JobIdentity,meno_Code) values "
                    mySQL = mySQL & "('" & ZT_PGuid & "','" & fguid & "','" & SqlText(.Cell(j + AIndex, 1).Tag) & "','" & SqlText(GuidArry(Hs - 1)) & "','" & LevelIdxArry(Hs) & "','"
                    mySQL = mySQL & SqlText(.Cell(j + AIndex, 3).Text) & "','" & SqlText(.Cell(j + AIndex, 6).Text) & "'"
                    mySQL = mySQL & ",'" & SqlText(.Cell(j + AIndex, 10).Text) & "','" & CStr(Lamout) & "'," & (ABlevel) & ",'" & SqlText(.Cell(j + AIndex, 20).Text) & "'"
                    mySQL = mySQL & "," & .Cell(j + AIndex, 15).DoubleValue & "," & .Cell(j + AIndex, 17).DoubleValue
                    mySQL = mySQL & "," & Lprice & ",1,'" & SqlText(.Cell(j + AIndex, 19).Text) & "','" & SqlText(.Cell(j + AIndex, 7).Text) & "','" & SqlText(.Cell(j + AIndex, 5).Text) & "')"
                    CNN.Execute(mySQL)
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Exports the other-items section at row AIndex into td_OtherNode_Bid, all under the all-zero
    ''' manage-node ID. Children are chosen by a column-20 tag of '1', as in OutMeasuresNode. They
    ''' are numbered with the same depth stack, which is seeded here with the heading rather than a
    ''' root.
    ''' </summary>
    Public Function OutOtherNode(ByVal AIndex As Integer) As Boolean
        Dim mySQL As String
        Dim LrowIdx As Integer '当前行号索引
        Dim GUID As String  '节点GUID
        Dim ParentGUID As String   '父节点GUID
        Dim Lamout As Double '数量
        Dim Lprice As Double   '综合单价
        Dim ItemLevel As Integer
        Dim LevelArry(20) As Integer '对应级别的节点
        Dim GuidArry(20) As String '所有父节点信息
        Dim dx As Integer   '需要添加的定额数量
        Dim Hs As Integer
        Dim Hss As Integer
        Dim Gs As Integer
        Dim ff As Integer
        Dim fisnull As Boolean
        Dim Jcnum As Integer
        Dim NowLevel As Integer
        Dim LevelIdxArry(20) As String
        Dim idx As Integer
        Dim ITree As Integer
        Dim diranju As String   '内业编码
        Dim fguid As String
        Dim fff As String
        Dim iRowParent As Integer
        Dim MyGrid As FlexCell.Grid

        Dim qtjs As Double
        Dim ff1 As String
        Dim j As Integer

        For j = 0 To 19
            LevelArry(j) = 1
        Next
        With FXMQD.GridM
            fguid = "00000000-0000-0000-0000-000000000000"
            If .Cell(AIndex, 1).Tag = "" Then
                .Cell(AIndex, 1).Tag = System.Guid.NewGuid.ToString().ToUpper
            End If
            ' The heading's column-17 value is captured before the loop and reused as both price
            ' and total of the root row written at the end.
            qtjs = .Cell(AIndex, 17).DoubleValue
            ff1 = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            ff1 = ff1 & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source,otno_PaySign) values "
            ' The "other" heading gets a real GUID, the all-zero ParentID and idx "001001", so its
            ' children hang under it. The synthetic root with the all-zero ID and idx "001" is
            ' written only after the children.
            ff1 = ff1 & "('" & ZT_PGuid & "','" & fguid & "','" & SqlText(.Cell(AIndex, 1).Tag) & "','00000000-0000-0000-0000-000000000000','001001','" & SqlText(.Cell(AIndex, 3).Text) & "','"
            ff1 = ff1 & SqlText(.Cell(AIndex, 6).Text) & "','" & SqlText(.Cell(AIndex, 10).Text) & "','1',"
            ff1 = ff1 & .Cell(AIndex, 15).DoubleValue
            ' Heading values: amount '1', price from column 15, total from column 17, type 5,
            ' source 1 and pay sign 2.
            ff1 = ff1 & "," & .Cell(AIndex, 17).DoubleValue & ",'" & SqlText(.Cell(AIndex, 20).Text) & "',5,1,2)"
            CNN.Execute(ff1)

            Hs = Int(.Cell(AIndex, 5).Tag)
            ' Seeding the stack with the heading's GUID and code 001001 makes rows one level
            ' deeper its children, with codes derived from 001001.
            GuidArry(Hs) = .Cell(AIndex, 1).Tag
            LevelIdxArry(Hs) = "001001"
            For j = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                ITree = Int(.Cell(j + AIndex, 5).Tag)

                If Hs > ITree Then

                    For ff = ITree + 1 To 19
                        LevelArry(ff) = 1
                    Next
                End If

                Hs = Int(.Cell(j + AIndex, 5).Tag)

                Hss = LevelArry(Hs)

                If .Cell(j + AIndex, 1).Tag = "" Then
                    .Cell(j + AIndex, 1).Tag = System.Guid.NewGuid.ToString().ToUpper
                End If

                GuidArry(Hs) = .Cell(j + AIndex, 1).Tag
                LevelIdxArry(Hs) = GetTreedxIndex(LevelIdxArry(Hs - 1), Hss)
                If Trim(.Cell(j + AIndex, 20).Tag) = "1" Then

                    LevelArry(Hs) = Hss + 1
                    ' With no amount, the row goes out as amount 1 at its column-17 total;
                    ' otherwise the amount is column 12 and the price column 15. Example: amount 0
                    ' and total 500 give 1 and 500; amount 4 with price 125 gives 4 and 125. The
                    ' total is column 17 in both cases.
                    If .Cell(j + AIndex, 12).DoubleValue = 0 Then
                        Lamout = 1
                        Lprice = .Cell(j + AIndex, 17).DoubleValue
                    Else
                        Lamout = .Cell(j + AIndex, 12).DoubleValue
                        Lprice = .Cell(j + AIndex, 15).DoubleValue
                    End If
                    Dim pay As Integer

                    ' The column-21 tag is converted to Integer, so it must hold a number; a blank
                    ' or non-numeric tag throws and aborts the export.
                    pay = .Cell(j + AIndex, 21).Tag
                    ff1 = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                    ' The column order here differs from the heading's. The values pay, 2 and 1
                    ' land in otno_Type, otno_PaySign and otno_Source, so children store the
                    ' column-21 tag as their type, with pay sign 2 and source 1.
                    ff1 = ff1 & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_PaySign,otno_Source) values "
                    ff1 = ff1 & "('" & ZT_PGuid & "','" & fguid & "','" & SqlText(.Cell(j + AIndex, 1).Tag) & "','" & SqlText(GuidArry(Hs - 1)) & "','"
                    ff1 = ff1 & LevelIdxArry(Hs) & "','" & SqlText(.Cell(j + AIndex, 3).Text) & "','" & SqlText(.Cell(j + AIndex, 6).Text) & "','" & SqlText(.Cell(j + AIndex, 10).Text) & "',"
                    ff1 = ff1 & Lamout & "," & Lprice
                    ff1 = ff1 & "," & .Cell(j + AIndex, 17).DoubleValue & ",'" & SqlText(.Cell(j + AIndex, 20).Text) & "'," & pay & ",2,1)"
                    CNN.Execute(ff1)
                End If
            Next

            ff1 = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            ff1 = ff1 & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source,otno_PaySign) values "
            ' Root values: index '根', name 'qt', unit '根', amount '1', type 0, source 1 and pay
            ' sign 0.
            ff1 = ff1 & "('" & ZT_PGuid & "','" & fguid & "','00000000-0000-0000-0000-000000000000','','001','根','qt'"
            ff1 = ff1 & ",'根','1'," & qtjs & "," & qtjs & ",''" & ",0,1,0)"
            CNN.Execute(ff1)
        End With
        Return True
    End Function

    ''' <summary>
    ''' Exports only the materials in FCLK.GRID1 marked 暂定价材料. Columns reached through GRID_COL are
    ''' addressed by name, the others by fixed index. Each row's list ID is the text of its 招标材料GUID
    ''' column, with state fixed at 2 and the budget flag at 0.
    ''' </summary>
    Public Function OutBasicList() As Boolean
        Dim mySQL As String
        With FCLK.GRID1
            Dim i As Integer
            Dim mycodeType As Integer
            Dim myclbs As Integer
            Dim myNODEGUID As String
            Dim FGUID As String
            myclbs = 2
            For i = 1 To .Rows - 1
                If .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    ' The type comes from GetBasictypeByCode on the material code, the same lookup
                    ' used for the material summary rows.
                    mycodeType = GetBasictypeByCode(.Cell(i, 1).Text)
                    mySQL = "INSERT INTO td_BasicList_Bid (bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                    mySQL = mySQL & ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values "
                    mySQL = mySQL & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, GRID_COL("招标材料GUID")).Text) & "','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    ' The amount is written as a quoted string; bali_Price takes column 8 and
                    ' bali_PriceHyder column 7, both unquoted.
                    mySQL = mySQL & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "', '" & .Cell(i, GRID_COL("用量")).DoubleValue & "'," & .Cell(i, 8).DoubleValue
                    mySQL = mySQL & "," & mycodeType & "," & myclbs & ",0," & .Cell(i, 7).DoubleValue & ",'" & SqlText(.Cell(i, GRID_COL("备注")).Text) & "')"
                    CNN.Execute(mySQL)
                End If
            Next
        End With
        Return True
    End Function

    Public Function OutBidInfo() As Boolean
        Dim mySQL As String
        Dim xmgc, pzrq, zb, bzdw As String
        xmgc = ""
        pzrq = ""
        zb = ""
        bzdw = ""
        GetValueList(xmgc, pzrq, zb, bzdw)
        If xmgc = "" Then
            mysuccess = False
            MsgBox("编制时间为空！")
            Return False
        End If
        Dim myBugUint As String
        myBugUint = Nothing
        Dog.f26(4, myBugUint)
        mySQL = "INSERT INTO  td_BidInfo (biin_ProjectID,biin_Name,biin_Corporate,biin_Writer,biin_WriteDate,biin_Total,biin_bugdtdogid) values ("
        mySQL = mySQL & "'" & ZT_PGuid & "','" & SqlText(pzrq) & "','" & SqlText(zb) & "','" & SqlText(bzdw) & "','"
        mySQL = mySQL & SqlText(xmgc) & "'," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ",'" & SqlText(myBugUint) & "')"
        CNN.Execute(mySQL)
        Return True
    End Function
    ''' <summary>
    ''' Writes cost-summary rows: type 1 per permanent-works section keyed by its GUID, and types 2
    ''' and 3 for temporary and other works under the all-zero ID. The unit-project row carries
    ''' only the summed type-1 totals, the whole-project row row 1's total.
    ''' </summary>
    Public Function OutCostSum() As Boolean
        Dim i As Integer
        Dim mySQL As String
        Dim fgjzj, ffk As Double
        fgjzj = 0
        ffk = 0

        With FXMQD.GridM
            For i = 1 To .Rows - 1
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then '建安费
                    ' ffk is recomputed for every matched row, and only permanent-works rows add
                    ' into fgjzj. Example: sections with 100 + 20 and 50 + 0 give fgjzj = 170.
                    ffk = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    fgjzj = fgjzj + ffk
                    mySQL = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    mySQL = mySQL & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, 1).Tag) & "',1,'" & SqlText(.Cell(i, 6).Text) & "'," & ffk & ")"
                    CNN.Execute(mySQL)
                End If

                If .Cell(i, 21).Tag = "4" Then   '施工临时工程
                    ffk = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    mySQL = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    mySQL = mySQL & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',2,'" & SqlText(.Cell(i, 6).Text) & "'," & ffk & ")"
                    CNN.Execute(mySQL)
                End If

                If .Cell(i, 21).Tag = "5" Then '其他项目清单
                    ffk = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    mySQL = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    mySQL = mySQL & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',3,'" & SqlText(.Cell(i, 6).Text) & "'," & ffk & ")"
                    CNN.Execute(mySQL)
                End If
            Next
            ' Keyed with row 1's tag, the same ID OutManageNode gave the unit node, so both tables
            ' refer to one node.
            mySQL = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            mySQL = mySQL & "('" & ZT_PGuid & "','" & SqlText(.Cell(1, 1).Tag) & "',1,'" & "单位工程',"
            mySQL = mySQL & fgjzj & ")"
            CNN.Execute(mySQL)

            ffk = .Cell(1, 17).DoubleValue + .Cell(1, 18).DoubleValue
            mySQL = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            mySQL = mySQL & "('" & ZT_PGuid & "','" & "00000000-0000-0000-0000-000000000000',1,'" & "整体工程',"
            mySQL = mySQL & ffk & ")"
            CNN.Execute(mySQL)
        End With
        Return True
    End Function
    ''' <summary>
    ''' Writes the resource summary to td_BasicListFX_Bid from three grids: materials from
    ''' FCLK.GRID1, machines from FJXK.GRID1 as type 3, and concrete mixes from FHNTK.BG_HNT as type
    ''' 2. Each exported row gets a GUID tag if it has none, and that tag becomes its BasicListFXID.
    ''' Each With block declares its own locals, which VB allows because a With block is its own
    ''' scope.
    ''' </summary>
    Public Function OutBasicListFX_Bid() As Boolean
        Dim mySQL As String
        With FCLK.GRID1
            Dim i As Integer
            Dim mycodeType As Integer
            Dim myclbs As String
            Dim myGuid As System.Guid
            Dim myNODEGUID As String
            Dim FGUID As String
            Dim Lblflag As Integer
            Dim Lzc As Integer
            For i = 1 To .Rows - 1
                ' A material is kept when its usage is non-zero, when it is provisional-price, or
                ' when its code is C0030, C0031 or C0100 to C0106, even at zero usage. C0100 to
                ' C0106 are also the codes OutMachineryAnalysis_Bid prices per machine.
                If .Cell(i, GRID_COL("用量")).DoubleValue <> 0 Or .Cell(i, 1).Text = "C0030" Or .Cell(i, 1).Text = "C0031" _
                    Or .Cell(i, 1).Text = "C0100" Or .Cell(i, 1).Text = "C0101" Or .Cell(i, 1).Text = "C0102" Or .Cell(i, 1).Text = "C0103" _
                    Or .Cell(i, 1).Text = "C0104" Or .Cell(i, 1).Text = "C0105" Or .Cell(i, 1).Text = "C0106" _
                    Or .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then

                    mycodeType = GetBasictypeByCode(.Cell(i, 1).Text)
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid.ToString().ToUpper
                    End If
                    ' Each flag is 1 when the named column holds any text and 0 when it is empty.
                    If .Cell(i, GRID_COL("主材")).Text <> "" Then
                        Lzc = 1
                    Else
                        Lzc = 0
                    End If
                    If .Cell(i, GRID_COL("基础材料标识")).Text <> "" Then
                        Lblflag = 1
                    Else
                        Lblflag = 0
                    End If

                    mySQL = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    mySQL = mySQL & ",blfx_Major,blfx_PriceHyder,blfx_Memo,blfx_BasePriceTag) values "
                    mySQL = mySQL & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, 1).Tag) _
                        & "','" & SqlText(.Cell(i, GRID_COL("招标材料GUID")).Text) & "','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    mySQL = mySQL & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "', " & .Cell(i, GRID_COL("用量")).DoubleValue & "," & .Cell(i, 5).DoubleValue
                    mySQL = mySQL & "," & mycodeType & "," & Lzc & "," & .Cell(i, 6).DoubleValue & ",'" & SqlText(.Cell(i, GRID_COL("备注")).Text) & "'," & Lblflag & ")"
                    CNN.Execute(mySQL)
                End If
            Next
        End With
        With FJXK.GRID1
            Dim i As Integer
            Dim mycodeType As Integer
            Dim myclbs As String
            Dim myGuid As System.Guid
            Dim myNODEGUID As String
            Dim FGUID As String
            Dim Lblflag As Integer
            Dim Lzc As Integer
            Dim ff As Double
            For i = 1 To .Rows - 1
                ' A machine is kept when column 15 is non-zero or its code is J0005 or J0009.
                ' Column 15 is the exported amount and column 8 the price.
                If .Cell(i, 15).DoubleValue <> 0 Or .Cell(i, 1).Text = "J0005" Or .Cell(i, 1).Text = "J0009" Then
                    mycodeType = 3
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid.ToString().ToUpper
                    End If
                    ' Column 5 goes out as blfx_PriceHyder only when column 6 is non-zero, and 0
                    ' is written otherwise. Machines carry an empty BasicListID and memo.
                    If .Cell(i, 6).DoubleValue <> 0 Then
                        ff = .Cell(i, 5).DoubleValue
                    Else
                        ff = 0
                    End If
                    mySQL = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    mySQL = mySQL & ",blfx_Major,blfx_PriceHyder,blfx_Memo) values "
                    mySQL = mySQL & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, 1).Tag) _
                        & "','','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    mySQL = mySQL & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "', " & .Cell(i, 15).DoubleValue & "," & .Cell(i, 8).DoubleValue
                    mySQL = mySQL & "," & mycodeType & ",0," & ff & ",'')"
                    CNN.Execute(mySQL)
                End If
            Next
        End With
        '混凝土
        With FHNTK.BG_HNT
            Dim i As Integer
            Dim mycodeType As Integer
            Dim myclbs As String
            Dim myGuid As System.Guid
            Dim myNODEGUID As String
            Dim FGUID As String
            Dim Lblflag As Integer
            Dim Lzc As Integer
            Dim ff As Double
            For i = 1 To .Rows - 1
                ' A concrete mix is kept only for a non-zero column 15, which is also its amount.
                ' The price is column 11, name column 3, spec column 4 and unit column 8.
                If .Cell(i, 15).DoubleValue <> 0 Then
                    mycodeType = 2
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid.ToString().ToUpper
                    End If
                    ' Column 9 goes out as blfx_PriceHyder only when column 10 is non-zero,
                    ' following the same rule as the machines above.
                    If .Cell(i, 10).DoubleValue <> 0 Then
                        ff = .Cell(i, 9).DoubleValue
                    Else
                        ff = 0
                    End If
                    mySQL = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    mySQL = mySQL & ",blfx_Major,blfx_PriceHyder) values "
                    mySQL = mySQL & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, 1).Tag) _
                        & "','','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 3).Text) & "'"
                    mySQL = mySQL & ",'" & SqlText(.Cell(i, 4).Text) & "','" & SqlText(.Cell(i, 8).Text) & "', " & .Cell(i, 15).DoubleValue & "," & .Cell(i, 11).DoubleValue
                    mySQL = mySQL & "," & mycodeType & ",0," & ff & ")"
                    CNN.Execute(mySQL)
                End If
            Next
        End With
        Return True
    End Function
    '返回-1没有，返回有的行号
    Public Function FindBasicformGrudTemp(ByVal AMGuid As String, ByVal ABGuid As String, ByVal ABCode As String, ByVal AGridTemp As FlexCell.Grid) As Integer
        Dim R As Integer
        Dim idx As Integer
        idx = -1
        With AGridTemp
            For R = 1 To .Rows - 1
                If AMGuid = .Cell(R, 1).Text And ABGuid = .Cell(R, 2).Text And ABCode = .Cell(R, 4).Text Then
                    idx = R
                End If
            Next
        End With
        Return idx
    End Function

    ''' <summary>
    ''' Aggregates resource usage per bill into td_BudgetBasicList_Bid. A scratch grid collects one
    ''' row per distinct combination of section GUID, bill GUID and resource code, summing amounts
    ''' across repeats. Nothing is written until the whole bill grid has been scanned.
    ''' </summary>
    Public Function OutBudgetBasicList_Bid() As Boolean
        Dim mySQL As String
        Dim myGridtemp As FlexCell.Grid
        myGridtemp = New FlexCell.Grid
        ' The scratch grid starts with row 0 only, which stays empty. Columns 1 to 5 then hold
        ' section GUID, bill GUID, list ID, code and summed amount.
        myGridtemp.Cols = 6
        myGridtemp.Rows = 1
        Dim j, i, idx, k As Integer

        With FXMQD.GridM
            Dim myBasicform As String
            Dim myobj As String
            Dim lMGUID, lBGUID, lBCODE As String
            Dim ff As String()

            Dim myReturnStr As String
            lMGUID = ""
            myobj = ""

            For i = 1 To .Rows - 1
                ' Sections with signs 4 and 5 also set the current section GUID here, so bills
                ' under temporary and other works are included, unlike in OutBudgetCalc_Bid.
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Or .Cell(i, 21).Tag = "4" Or .Cell(i, 21).Tag = "5" Then
                    lMGUID = .Cell(i, 1).Tag
                Else
                    If (Not .Cell(i, 3).Text = "") And (Not .Cell(i, 12).Text = "") And Not DEMC(.Cell(i, 23).Text) Then
                        lBGUID = .Cell(i, 1).Tag
                        ' Column 31 holds code,amount pairs. Example: 'C001,2.5,C002,1' gives j =
                        ' 0 and 1. If C001 appears again for the same bill with 1.5, its scratch
                        ' row ends at 4. Entries with an empty code are skipped.
                        ff = Split(.Cell(i, 31).Text, ",")
                        For j = 0 To ff.Length / 2 - 1
                            If ff(j * 2) <> "" Then   '20160420修改
                                idx = FindBasicformGrudTemp(lMGUID, lBGUID, ff(j * 2), myGridtemp)
                                If idx = -1 Then
                                    ' AddItem appends at the end, so the new row's index is Rows -
                                    ' 1. A new row takes the amount as it is, and an existing row
                                    ' adds to it.
                                    myGridtemp.AddItem("", True)
                                    idx = myGridtemp.Rows - 1
                                    myGridtemp.Cell(idx, 5).Text = Val(ff(j * 2 + 1))
                                Else
                                    myGridtemp.Cell(idx, 5).Text = myGridtemp.Cell(idx, 5).DoubleValue + Val(ff(j * 2 + 1))
                                End If
                                myGridtemp.Cell(idx, 1).Text = lMGUID
                                myGridtemp.Cell(idx, 2).Text = lBGUID
                                ' The list ID written later is the first '|' field of
                                ' GetTenderBasicInfo for the code; it is fetched again on every
                                ' hit and overwrites column 3.
                                myobj = GetTenderBasicInfo(ff(j * 2), 0)
                                myGridtemp.Cell(idx, 3).Text = myobj.Split("|").GetValue(0)
                                myGridtemp.Cell(idx, 4).Text = ff(j * 2)
                            End If
                        Next
                    End If
                End If
            Next
        End With
        With myGridtemp
            For i = 1 To .Rows - 1
                mySQL = "INSERT INTO td_BudgetBasicList_Bid (bubl_ProjectID,bubl_ManageNodeID,bubl_BudgetNodeID,bubl_BasicListID,bubl_Amount) values "
                mySQL = mySQL & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "','" & SqlText(.Cell(i, 3).Text) _
                    & "','" & .Cell(i, 5).DoubleValue & "')"
                CNN.Execute(mySQL)
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Exports the quotas of the referenced bill ANode as quotas of the current bill, scaled by
    ''' ABillAmount over the referenced bill's column-12 amount. Example: referenced amount 200,
    ''' child amount 50, current bill 40 give 50 × 40 / 200 = 10 through Formatprice. The total is
    ''' that result times the child's column-15 price, again through Formatprice. A referenced
    ''' amount of 0 makes the ratio non-finite.
    ''' </summary>
    Public Sub OutBudgetCalc_Bidyyqd(ByVal ABillAmount As Double, ByVal AMGuid As String, ByVal ABGuid As String, ByVal ANode As Node)
        Dim mySQL As String
        Dim myGridtemp As FlexCell.Grid
        myGridtemp = New FlexCell.Grid
        myGridtemp.Cols = 6
        myGridtemp.Rows = 1

        With FXMQD.GridM
            Dim j, i, idx, k As Integer
            Dim Lg As Integer
            Dim fff As String
            Dim myBasicform As String
            Dim myobj As String
            Dim myQuotaChildNode As Node
            Dim lMGUID, lBGUID, lBCODE As String
            Dim ABL As Double
            ABL = ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue
            For i = 1 To ANode.Nodes.Count()
                myQuotaChildNode = ANode.Nodes(i)
                If Not myQuotaChildNode Is Nothing Then
                    Lg = myQuotaChildNode.AbsIndex - 1
                    ' Children with an empty column-6 name are skipped. A child's quota ID is its
                    ' own column-1 tag, so when several bills reference the same bill, that ID is
                    ' written under each of them.
                    If Not (.Cell(Lg, 6).Text = "") Then
                        If .Cell(Lg, 1).Tag = "" Then
                            .Cell(Lg, 1).Tag = System.Guid.NewGuid.ToString().ToUpper
                        End If
                        fff = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        fff = fff & "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        fff = fff & "('" & ZT_PGuid & "','" & SqlText(AMGuid) & "','" & SqlText(ABGuid) & "','" & SqlText(.Cell(Lg, 1).Tag) & "'"

                        fff = fff & ",'" & SqlText(.Cell(Lg, 43).Tag) & "','" & SqlText(.Cell(Lg, 5).Text) & "', '" & SqlText(.Cell(Lg, 6).Text) & "', '" _
                            & SqlText(.Cell(Lg, 10).Text) & "','" & Formatprice(.Cell(Lg, 12).DoubleValue * ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue) & "'"

                        fff = fff & "," & .Cell(Lg, 15).DoubleValue & "," & Formatprice(Formatprice(.Cell(Lg, 12).DoubleValue * ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue) * .Cell(Lg, 15).DoubleValue) & ",'" & SqlText(.Cell(Lg, 20).Text) & "')"
                        CNN.Execute(fff)

                    End If
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Writes the quota rows of every bill in the permanent-works sections to td_BudgetCalc_Bid. It
    ''' walks the grid from row 2, tracking the current section GUID and bill GUID. A
    ''' referenced-price bill pulls in the scaled quotas of the bill it points to. A bill with no
    ''' children becomes its own single quota. A row whose parent row is a bill becomes a quota of
    ''' the latest bill.
    ''' </summary>
    Public Function OutBudgetCalc_Bid() As Boolean
        Dim mySQL As String
        Dim myQuotaNode, myQuotaChildNode As Node
        Dim myJobNode As Node
        Dim myBillItem As Node
        Dim LamanageGuid, LbudNodeGuid, LbudGuid As String
        LamanageGuid = ""
        LbudNodeGuid = ""
        Dim Lvertime As Integer
        Dim myHX, q, myFillSign As Integer
        With FXMQD.GridM
            Dim j, i, Lg As Integer
            Dim fff As String
            For i = 2 To .Rows - 1
                myJobNode = m_Root.FindNode(i + 1)
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    LamanageGuid = .Cell(i, 1).Tag
                ' Temporary and other-works sections clear the section GUID, so nothing under them
                ' is exported until the next permanent-works section.
                ElseIf .Cell(i, 21).Tag = "4" Or .Cell(i, 21).Tag = "5" Then
                    LamanageGuid = ""
                Else
                    If Not (.Cell(i, 3).Text = "") And Not (.Cell(i, 12).Text = "") And Not DEMC(.Cell(i, 23).Text) Then
                        LbudNodeGuid = .Cell(i, 1).Tag
                        ' For referenced-price bills (引用单价), column 15's tag is converted with
                        ' CInt and passed to GetBillyyPostion. When that returns Nothing, the bill
                        ' contributes no quota rows.
                        If .Cell(i, 23).Text = "引用单价" And LamanageGuid <> "" Then
                            myBillItem = GetBillyyPostion(CInt(.Cell(i, 15).Tag))
                            If Not myBillItem Is Nothing Then
                                OutBudgetCalc_Bidyyqd(.Cell(i, 12).DoubleValue, LamanageGuid, LbudNodeGuid, myBillItem)
                            End If
                        Else
                            ' A childless, non-provisional bill is exported as its own quota. Its
                            ' quota ID is column 29's tag, created on first export, so it differs
                            ' from the bill's node ID in column 1.
                            If (myJobNode.Nodes.Count() = 0) And Not .Cell(i, 23).Text = "暂定价项目" And Not LamanageGuid = "" Then
                                If .Cell(i, 29).Tag = "" Then
                                    .Cell(i, 29).Tag = System.Guid.NewGuid.ToString().ToUpper
                                End If
                                fff = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                                fff = fff & "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                                fff = fff & "('" & ZT_PGuid & "','" & SqlText(LamanageGuid) & "','" & SqlText(LbudNodeGuid) & "','" & SqlText(.Cell(i, 29).Tag) & "'"
                                fff = fff & ",'" & SqlText(.Cell(i, 43).Tag) & "','" & SqlText(.Cell(i, 5).Text) & "', '" & SqlText(.Cell(i, 6).Text) & "', '" _
                                    & SqlText(.Cell(i, 10).Text) & "','" & SqlText(.Cell(i, 12).Text) & "'"
                                fff = fff & "," & .Cell(i, 15).DoubleValue & "," & .Cell(i, 17).DoubleValue & ",'" & SqlText(.Cell(i, 20).Text) & "')"
                                CNN.Execute(fff)
                            End If
                        End If
                    ElseIf Not (.Cell(myJobNode.Parent.AbsIndex - 1, 3).Text = "") And Not (.Cell(myJobNode.Parent.AbsIndex - 1, 12).Text = "") _
                        And Not DEMC(.Cell(myJobNode.Parent.AbsIndex - 1, 23).Text) Then
                        If Not (LamanageGuid = "") Then
                            If .Cell(i, 1).Tag = "" Then
                                .Cell(i, 1).Tag = System.Guid.NewGuid.ToString().ToUpper
                            End If
                            fff = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                            fff = fff & "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                            fff = fff & "('" & ZT_PGuid & "','" & SqlText(LamanageGuid) & "','" & SqlText(LbudNodeGuid) & "','" & SqlText(.Cell(i, 1).Tag) & "'"
                            fff = fff & ",'" & SqlText(.Cell(i, 43).Tag) & "','" & SqlText(.Cell(i, 5).Text) & "', '" & SqlText(.Cell(i, 6).Text) & "', '" _
                                & SqlText(.Cell(i, 10).Text) & "','" & SqlText(.Cell(i, 12).Text) & "'"
                            fff = fff & "," & .Cell(i, 15).DoubleValue & "," & .Cell(i, 17).DoubleValue & ",'" & SqlText(.Cell(i, 20).Text) & "')"
                            CNN.Execute(fff)
                        End If
                    End If
                End If
            Next
        End With


        Return True
    End Function
    ''' <summary>
    ''' Builds a dash-joined path of column-3 texts from the node up through its ancestors. The walk
    ''' continues while the node's depth tag is above 1, with the outermost text first. Example: a
    ''' depth-3 row '2' under a depth-2 row '1' under a depth-1 row gives '1-2'.
    ''' </summary>
    Public Function GetIdx(ByVal Anode As Node) As String
        Dim tmpnode As Node
        tmpnode = Anode
        Dim Asign As String
        Asign = ""
        While Not tmpnode Is Nothing And Val(FXMQD.GridM.Cell(tmpnode.AbsIndex - 1, 5).Tag) > 1
            If Asign = "" Then
                Asign = FXMQD.GridM.Cell(tmpnode.AbsIndex - 1, 3).Text
            Else
                Asign = FXMQD.GridM.Cell(tmpnode.AbsIndex - 1, 3).Text & "-" & Asign
            End If
            tmpnode = tmpnode.Parent
        End While
        Return Asign
    End Function

    ''' <summary>
    ''' For each direct child node of ANode, shows a message box with the child's grid row, its
    ''' column-6 name and the parent's column-6 name. Nothing is written to the database.
    ''' </summary>
    Public Sub OutPriceAnalysis_Bidde(ByVal ANode As Node)
        Dim j As Integer
        Dim Lg As Integer
        Dim myQuotaChildNode As Node
        For j = 1 To ANode.Nodes.Count()
            myQuotaChildNode = ANode.Nodes(j)
            If Not myQuotaChildNode Is Nothing Then
                Lg = myQuotaChildNode.AbsIndex - 1
                MsgBox(Lg & "|" & FXMQD.GridM.Cell(Lg, 6).Text & "|" & FXMQD.GridM.Cell(myQuotaChildNode.Parent.AbsIndex - 1, 6).Text)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Writes the unit-price breakdown of every quota in the permanent-works sections to
    ''' td_PriceAnalysis_Bid. Each quota gets one row per resource in its column 41, then nine fixed
    ''' summary rows: subtotal, measures, indirect cost, profit, labour and material differences,
    ''' tax, total and unit price. NH numbers these from 1 within each quota through GetTreedxIndex.
    ''' Summary rows get a fresh GUID as BasicListFXID on every export.
    ''' </summary>
    Public Function OutPriceAnalysis_Bid() As Boolean
        Dim mySQL As String
        Dim mqdCalcNode As FlexCell.Grid
        Dim myQuotaNode, myQuotaChildNode, mpraNode As Node  '单价分析节点
        Dim myQCalPraNode As Node            '定额pranalysis
        Dim myJobNode As Node
        Dim myBasicFormNode As Node
        Dim myPranNode As Node
        Dim LamanageGuid, LbudNodeGuid, LbudGuid, LBasicListFXID, Lppp, Lfsxx, Lindex As String
        Dim Lvertime As Integer
        Dim myHX, myClassify, myFillSign As Integer
        Dim LCOSTTYPE As Integer
        Dim LPranType As Integer
        Dim Lgf1 As String()
        Dim LFSXXX As String
        Dim LBaZF As Double
        Dim LBaZFX As String
        Dim Laf As Double
        Dim Lbf As Double
        Dim Lzf As Double
        Dim Lzdy As Double
        Dim Lrgbc As Double
        Dim LPRICE As Double
        Dim LDIX As Double
        Dim NH As Integer
        Dim fff As String
        LamanageGuid = ""
        LbudNodeGuid = ""
        Lppp = ""
        Lzdy = GetPValuebyCode("JDXS")
        Dim ITree As Integer
        Dim jgd As String
        With FXMQD.GridM
            Dim j, i, Lg, f As Integer
            For i = 1 To .Rows - 1
                Dim jf() As String
                jf = Split(.Cell(i, 26).Text, ",")
                myJobNode = m_Root.FindNode(i + 1)
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    LamanageGuid = .Cell(i, 1).Tag
                ElseIf .Cell(i, 21).Tag = "4" Or .Cell(i, 21).Tag = "5" Then
                    LamanageGuid = ""
                Else
                    ' Quota rows are the rows DEMC accepts in column 23 inside a permanent-works
                    ' section. The budget-node ID and the quota ID written for them are both the
                    ' quota row's own column-1 tag.
                    If DEMC(.Cell(i, 23).Text) And Not LamanageGuid = "" Then
                        NH = 1
                        LbudNodeGuid = .Cell(i, 1).Tag
                        LFSXXX = .Cell(i, 41).Text
                        If .Cell(i, 12).DoubleValue = 0 Then
                            jgd = 1
                        Else
                            jgd = .Cell(i, 12).DoubleValue
                        End If

                        ' jf is re-read from column 25. Its first four fields are the percentage
                        ' rates shown on the measures, indirect, profit and tax rows, so column 25
                        ' needs at least four fields.
                        jf = Split(.Cell(i, 25).Text, ",")
                        If Not (LFSXXX = "") Then
                            ' Column 41 holds code,amount,factor triples. A triple is used only
                            ' when its code is non-empty and its amount is non-zero.
                            For f = 0 To LFSXXX.Split(",").Length / 3 - 1
                                If LFSXXX.Split(",").GetValue(f * 3) <> "" And Not Val(LFSXXX.Split(",").GetValue(f * 3 + 1)) = 0 Then
                                    Lppp = GetTenderBasicInfo(LFSXXX.Split(",").GetValue(f * 3), 1)
                                    ' Laf is the resource price (field 4 of the lookup) times
                                    ' amount times factor. Example: price 300, amount 2 and factor
                                    ' 1.05 give 630. For the listed categories, Laf is divided by
                                    ' 100 to 6.3, MacPrice becomes the factor 1.05 and MacAmount
                                    ' 2. For any other category, MacPrice is 300 and MacAmount is
                                    ' 2 × 1.05 = 2.1.
                                    Laf = Val(Lppp.Split("|").GetValue(4)) * Val(LFSXXX.Split(",").GetValue(f * 3 + 1)) * Val(LFSXXX.Split(",").GetValue(f * 3 + 2))
                                    Dim FLID As Integer
                                    ' FLID is an Integer compared with string literals, which VB
                                    ' converts to numbers for each test.
                                    FLID = DM.gljfl(LFSXXX.Split(",").GetValue(f * 3))
                                    If FLID = "11" Or FLID = "21" Or FLID = "22" Or FLID = "23" Or FLID = "31" _
                                        Or FLID = "32" Or FLID = "33" Or FLID = "35" Then '材料,混凝土半成品，
                                        Laf = Laf / 100
                                        LPRICE = Val(LFSXXX.Split(",").GetValue(f * 3 + 2))
                                        LDIX = Val(LFSXXX.Split(",").GetValue(f * 3 + 1))
                                    Else
                                        LPRICE = Lppp.Split("|").GetValue(4)
                                        LDIX = Val(LFSXXX.Split(",").GetValue(f * 3 + 1)) * Val(LFSXXX.Split(",").GetValue(f * 3 + 2))
                                    End If
                                    LBaZFX = Laf

                                    fff = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                                    fff = fff & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                                    fff = fff & "('" & ZT_PGuid & "','" & SqlText(LamanageGuid) & "','" & SqlText(LbudNodeGuid) & "','" & SqlText(.Cell(i, 1).Tag) & "'"

                                    ' Resource rows use field 0 of the lookup as BasicListFXID and
                                    ' fields 2 and 3 as name and unit. Column 30 is the content,
                                    ' and columns 28 and 10 joined form the fixed-amount text. The
                                    ' cost type comes from GetBasictypeByCode for the resource
                                    ' code.
                                    fff = fff & ",'" & SqlText(Lppp.Split("|").GetValue(0)) & "','" & GetTreedxIndex("", NH) _
                                        & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                                    fff = fff & ",'" & SqlText(.Cell(i, 28).Text) & SqlText(.Cell(i, 10).Text) & "','" _
                                        & SqlText(Lppp.Split("|").GetValue(2)) & "','" _
                                        & SqlText(Lppp.Split("|").GetValue(3)) & "','" & LDIX & "'"
                                    fff = fff & ",'" & LPRICE & "'," & LBaZFX & ""
                                    fff = fff & ",2," & GetBasictypeByCode(LFSXXX.Split(",").GetValue(f * 3)) & " ,'" & SqlText(.Cell(i, 20).Text) & "')"

                                    CNN.Execute(fff)
                                    NH = NH + 1
                                End If
                            Next
                        End If
                        ' Column 27 is a comma list of computed amounts. The summary rows read
                        ' fields 3, 5 to 12, 19, 29 and 32, so it must split into at least 33
                        ' fields or the export stops with an index error.
                        Lgf1 = Split(.Cell(i, 27).Text, ",")
                        fff = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                        fff = fff & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                        fff = fff & "('" & ZT_PGuid & "','" & SqlText(LamanageGuid) & "','" & SqlText(LbudNodeGuid) & "','" & SqlText(.Cell(i, 1).Tag) & "'"

                        fff = fff & ",'" & System.Guid.NewGuid.ToString().ToUpper & "','" & GetTreedxIndex("", NH) _
                            & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'" _
                            & ",'" & SqlText(.Cell(i, 28).Text) & SqlText(.Cell(i, 10).Text) & "','直接工程费小计','元',''"
                        ' The subtotal row has cost type 4, empty rate and base, and field 3 as
                        ' its total.
                        fff = fff & ",''," & Val(Lgf1.GetValue(3))
                        fff = fff & ",2,4 ,'')"
                        CNN.Execute(fff)
                        NH = NH + 1

                        fff = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                        fff = fff & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                        fff = fff & "('" & ZT_PGuid & "','" & SqlText(LamanageGuid) & "','" & SqlText(LbudNodeGuid) & "','" & SqlText(.Cell(i, 1).Tag) & "'"

                        fff = fff & ",'" & System.Guid.NewGuid.ToString().ToUpper & "','" & GetTreedxIndex("", NH) _
                            & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'" _
                            & ",'" & SqlText(.Cell(i, 28).Text) & SqlText(.Cell(i, 10).Text) & "','措施费','元','" & SqlText(jf(0)) & "%'"
                        ' Percentage rows put the rate in MacAmount, the base in MacPrice and the
                        ' result in MacTotal. Measures (type 5) use fields 3 and 5; indirect cost
                        ' (type 7) uses 6 and 7; profit (type 8) uses 8 and 9; tax (type 10) uses
                        ' 11 and 12.
                        fff = fff & ",'" & Val(Lgf1.GetValue(3)) & "'," & Val(Lgf1.GetValue(5))
                        fff = fff & ",2,5 ,'')"
                        CNN.Execute(fff)
                        NH = NH + 1

                        fff = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                        fff = fff & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                        fff = fff & "('" & ZT_PGuid & "','" & SqlText(LamanageGuid) & "','" & SqlText(LbudNodeGuid) & "','" & SqlText(.Cell(i, 1).Tag) & "'"

                        fff = fff & ",'" & System.Guid.NewGuid.ToString().ToUpper & "','" & GetTreedxIndex("", NH) _
                            & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'" _
                            & ",'" & SqlText(.Cell(i, 28).Text) & SqlText(.Cell(i, 10).Text) & "','间接费','元','" & SqlText(jf(1)) & "%'"
                        fff = fff & ",'" & Val(Lgf1.GetValue(6)) & "'," & Val(Lgf1.GetValue(7))
                        fff = fff & ",2,7 ,'')"
                        CNN.Execute(fff)
                        NH = NH + 1

                        fff = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                        fff = fff & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                        fff = fff & "('" & ZT_PGuid & "','" & SqlText(LamanageGuid) & "','" & SqlText(LbudNodeGuid) & "','" & SqlText(.Cell(i, 1).Tag) & "'"

                        fff = fff & ",'" & System.Guid.NewGuid.ToString().ToUpper & "','" & GetTreedxIndex("", NH) _
                            & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'" _
                            & ",'" & SqlText(.Cell(i, 28).Text) & SqlText(.Cell(i, 10).Text) & "','利润','元','" & SqlText(jf(2)) & "%'"
                        fff = fff & ",'" & Val(Lgf1.GetValue(8)) & "'," & Val(Lgf1.GetValue(9))
                        fff = fff & ",2,8 ,'')"
                        CNN.Execute(fff)
                        NH = NH + 1

                        fff = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                        fff = fff & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                        fff = fff & "('" & ZT_PGuid & "','" & SqlText(LamanageGuid) & "','" & SqlText(LbudNodeGuid) & "','" & SqlText(.Cell(i, 1).Tag) & "'"
                        fff = fff & ",'" & System.Guid.NewGuid.ToString().ToUpper & "','" & GetTreedxIndex("", NH) _
                            & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'" _
                            & ",'" & SqlText(.Cell(i, 28).Text) & SqlText(.Cell(i, 10).Text) & "','人工补差','元',''"
                        ' The labour difference (type 12) and the material difference (type 9)
                        ' take fields 29 and 10 as raw text, without Val.
                        fff = fff & ",''," & Lgf1(29)
                        fff = fff & ",2,12 ,'')"
                        CNN.Execute(fff)
                        NH = NH + 1

                        fff = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                        fff = fff & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                        fff = fff & "('" & ZT_PGuid & "','" & SqlText(LamanageGuid) & "','" & SqlText(LbudNodeGuid) & "','" & SqlText(.Cell(i, 1).Tag) & "'"
                        fff = fff & ",'" & System.Guid.NewGuid.ToString().ToUpper & "','" & GetTreedxIndex("", NH) _
                            & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'" _
                            & ",'" & SqlText(.Cell(i, 28).Text) & SqlText(.Cell(i, 10).Text) & "','材料补差','元',''"
                        fff = fff & ",''," & Lgf1(10)
                        fff = fff & ",2,9 ,'')"
                        CNN.Execute(fff)
                        NH = NH + 1

                        fff = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                        fff = fff & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                        fff = fff & "('" & ZT_PGuid & "','" & SqlText(LamanageGuid) & "','" & SqlText(LbudNodeGuid) & "','" & SqlText(.Cell(i, 1).Tag) & "'"
                        fff = fff & ",'" & System.Guid.NewGuid.ToString().ToUpper & "','" & GetTreedxIndex("", NH) _
                            & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'" _
                            & ",'" & SqlText(.Cell(i, 28).Text) & SqlText(.Cell(i, 10).Text) & "','税金','元','" & SqlText(jf(3)) & "%'"
                        fff = fff & ",'" & Val(Lgf1.GetValue(11)) & "'," & Val(Lgf1.GetValue(12))
                        fff = fff & ",2,10 ,'')"
                        CNN.Execute(fff)
                        NH = NH + 1

                        fff = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                        fff = fff & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                        fff = fff & "('" & ZT_PGuid & "','" & SqlText(LamanageGuid) & "','" & SqlText(LbudNodeGuid) & "','" & SqlText(.Cell(i, 1).Tag) & "'"

                        fff = fff & ",'" & System.Guid.NewGuid.ToString().ToUpper & "','" & GetTreedxIndex("", NH) _
                            & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'" _
                            & ",'" & SqlText(.Cell(i, 28).Text) & SqlText(.Cell(i, 10).Text) & "','合计','元',''"
                        ' The total row uses cost type 999 and field 19; the unit-price row after
                        ' it uses type 13 and field 32.
                        fff = fff & ",''," & Val(Lgf1.GetValue(19))
                        fff = fff & ",2,999,'')"
                        CNN.Execute(fff)
                        NH = NH + 1

                        fff = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                        fff = fff & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                        fff = fff & "('" & ZT_PGuid & "','" & SqlText(LamanageGuid) & "','" & SqlText(LbudNodeGuid) & "','" & SqlText(.Cell(i, 1).Tag) & "'"
                        fff = fff & ",'" & System.Guid.NewGuid.ToString().ToUpper & "','" & GetTreedxIndex("", NH) _
                            & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'" _
                            & ",'" & SqlText(.Cell(i, 28).Text) & SqlText(.Cell(i, 10).Text) & "','单价','元',''"
                        fff = fff & ",''," & Val(Lgf1.GetValue(32))
                        fff = fff & ",2,13,'')"
                        CNN.Execute(fff)
                        NH = NH + 1

                    End If

                End If
            Next
        End With

        Return True
    End Function

    ''' <summary>
    ''' Returns column 5, the 材料分类 column and column 6 of the first FCLK.GRID1 row with a matching
    ''' code, joined by '|'. An unknown code yields '|', which splits into two empty fields. The
    ''' callers in this class read field 2 only after field 1 has matched a category name.
    ''' </summary>
    Public Function GetBasicPrice(ByVal Acode As String) As String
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
    ''' Writes one mix-analysis row for each concrete mix in FHNTK.BG_HNT that has a non-zero column
    ''' 15 and a composition in column 12. The composition is a list of code,amount,factor triples.
    ''' Each code's material category from GetBasicPrice picks which of six four-slot groups in b it
    ''' fills, and the groups are written in a fixed column order. NH numbers the exported mixes
    ''' from 1.
    ''' </summary>
    Public Function OutConcreteAnalysis_Bid() As Boolean
        Dim NH As Integer = 1
        Dim mySQL As String
        Dim mBasicFormNode As Node
        Dim mQuotaChildNode As Node
        Dim myPranNode As Node
        Dim LamanageGuid, LbudNodeGuid, LbudGuid, LBasicListFXID, Lppp, Lfsxx, Lindex, ff As String
        Dim Lvertime As Integer
        Dim myHX, myClassify, myFillSign As Integer
        Dim LCOSTTYPE As Integer
        Dim LPranType As Integer
        Dim Lgf As String()
        Dim Lgfx As String()
        Dim cx As Integer
        Dim b(24) As String
        With FHNTK.BG_HNT
            Dim j, i, Lg As Integer
            Dim fff As String
            For i = 1 To .Rows - 1
                If .Cell(i, 15).DoubleValue <> 0 And Not .Cell(i, 12).Text = "" Then
                    ' All 24 slots are reset to '0' for each mix, so a component missing from the
                    ' mix is exported as zero.
                    For cx = 0 To 23
                        b(cx) = "0"
                    Next
                    Lgf = Split(.Cell(i, 12).Text, ",")
                    For j = 0 To Lgf.Length / 3 - 1
                        If Not Lgf(j * 3) = "" Then
                            Lgfx = Split(GetBasicPrice(Lgf(j * 3)), "|") '规格单位型号
                            ' Each group's slots are: amount = FormatAmount(amount × factor),
                            ' price = material column 5, total = Formatprice(price × that amount),
                            ' and material column 6. Example: a cement triple with amount 300,
                            ' factor 1.02 and price 0.5 gives 306, 0.5 and 153 before formatting.
                            ' A later component of the same category overwrites an earlier one,
                            ' and an unmatched category is ignored.
                            Select Case Lgfx(1)
                                Case "水泥"
                                    ' The amount field is multiplied while still a string, so VB
                                    ' converts it, and a non-numeric amount throws.
                                    b(0) = FormatAmount(Lgf(j * 3 + 1) * Val(Lgf(j * 3 + 2)))
                                    b(1) = Val(Lgfx(0))
                                    b(2) = Formatprice(Val(Lgfx(0)) * Val(b(0)))
                                    b(3) = Val(Lgfx(2))
                                Case "砂"
                                    b(4) = FormatAmount(Lgf(j * 3 + 1) * Val(Lgf(j * 3 + 2)))
                                    b(5) = Val(Lgfx(0))
                                    b(6) = Formatprice(Val(Lgfx(0)) * Val(b(4)))
                                    b(7) = Val(Lgfx(2))
                                ' The three names 碎石, 卵石 and 石子 share the same coarse-aggregate
                                ' group.
                                Case "碎石", "卵石", "石子"
                                    b(8) = FormatAmount(Lgf(j * 3 + 1) * Val(Lgf(j * 3 + 2)))
                                    b(9) = Val(Lgfx(0))
                                    b(10) = Formatprice(Val(Lgfx(0)) * Val(b(8)))
                                    b(11) = Val(Lgfx(2))
                                Case "水"
                                    b(12) = FormatAmount(Lgf(j * 3 + 1) * Val(Lgf(j * 3 + 2)))
                                    b(13) = Val(Lgfx(0))
                                    b(14) = Formatprice(Val(Lgfx(0)) * Val(b(12)))
                                    b(15) = Val(Lgfx(2))
                                Case "粉煤灰"
                                    b(16) = FormatAmount(Lgf(j * 3 + 1) * Val(Lgf(j * 3 + 2)))
                                    b(17) = Val(Lgfx(0))
                                    b(18) = Formatprice(Val(Lgfx(0)) * Val(b(16)))
                                    b(19) = Val(Lgfx(2))
                                Case "外加剂"
                                    b(20) = FormatAmount(Lgf(j * 3 + 1) * Val(Lgf(j * 3 + 2)))
                                    b(21) = Val(Lgfx(0))
                                    b(22) = Formatprice(Val(Lgfx(0)) * Val(b(20)))
                                    b(23) = Val(Lgfx(2))
                            End Select
                        End If
                    Next
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid.ToString().ToUpper
                    End If
                    '材料数量，水泥编码，水泥单价，水泥总价，水泥不含单价
                    ff = "INSERT INTO td_ConcreteAnalysis_Bid (coan_ProjectID,coan_ConcreteID,coan_Idx,coan_Code,coan_Name,coan_Spec,coan_Unit,coan_Grade,coan_Price"
                    ff = ff & ",coan_SNAmount,coan_SNPrice,coan_SNTotal,Coan_SNBCPrice,coan_ShaAmount,coan_ShaPrice,coan_ShaTotal,Coan_ShaBCPrice,coan_ShiAmount,coan_ShiPrice,coan_ShiTotal,Coan_ShiBCPrice"
                    ff = ff & ",coan_ShuiAmount,coan_ShuiPrice,coan_ShuiTotal,Coan_ShuiBCPrice,coan_FMHAmount,coan_FMHPrice,coan_FMHTotal,Coan_FMHBCPrice,coan_WJJAmount,coan_WJJPrice,coan_WJJTotal"
                    ff = ff & ",Coan_WJJBCPrice,coan_CLJC,coan_SHB) values "
                    ff = ff & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, 1).Tag) & "','" & NH & "','" & SqlText(.Cell(i, 1).Text) & "'"

                    ' The name is column 3 joined with column 4, and the grade is column 6. The
                    ' price is column 9's text inserted unquoted, so it must be numeric text.
                    ff = ff & ",'" & SqlText(.Cell(i, 3).Text) & SqlText(.Cell(i, 4).Text) & "','" & SqlText(.Cell(i, 5).Text) & "', '" & SqlText(.Cell(i, 8).Text) & "','" & SqlText(.Cell(i, 6).Text) _
                        & "'," & .Cell(i, 9).Text

                    ' Each group's amount is quoted, while its price, total and fourth slot are
                    ' not, matching the Amount, Price, Total and BCPrice columns.
                    ff = ff & ",'" & b(0) _
                        & "'," & b(1) & "," & b(2) & "," & b(3)
                    ff = ff & ",'" & b(4) _
                        & "'," & b(5) & "," & b(6) & "," & b(7)
                    ff = ff & ",'" & b(8) _
                        & "'," & b(9) & "," & b(10) & "," & b(11)
                    ff = ff & ",'" & b(12) _
                        & "'," & b(13) & "," & b(14) & "," & b(15)
                    ff = ff & ",'" & b(16) _
                        & "'," & b(17) & "," & b(18) & "," & b(19)
                    ff = ff & ",'" & b(20) _
                    & "'," & b(21) & "," & b(22) & "," & b(23)

                    ' The last two values are column 10 for coan_CLJC and column 7's text for
                    ' coan_SHB.
                    ff = ff & "," & .Cell(i, 10).DoubleValue _
                       & ",'" & SqlText(.Cell(i, 7).Text) _
                    & "')"

                    CNN.Execute(ff)
                    NH = NH + 1
                End If
            Next

        End With
        Return True
    End Function

    ''' <summary>
    ''' Writes a shift-cost breakdown for each machine in FJXK.GRID1 that has a non-zero column 15
    ''' and a consumption list in column 12. The list holds code,amount pairs. Each recognised code
    ''' fills one three-slot group: the amount, the unit price from column 5 via GetBasicPrice, and
    ''' their product. Codes other than the eight in the Select are ignored, and NH is the running
    ''' index written to maan_Idx.
    ''' </summary>
    Public Function OutMachineryAnalysis_Bid() As Boolean
        Dim NH As Integer = 1
        Dim mySQL As String
        Dim mBasicFormNode As Node
        Dim mQuotaChildNode As Node
        Dim myPranNode As Node
        Dim LamanageGuid, LbudNodeGuid, LbudGuid, LBasicListFXID, Lppp, Lfsxx, Lindex, ff As String
        Dim Lvertime As Integer
        Dim myHX, myClassify, myFillSign As Integer
        Dim LCOSTTYPE As Integer
        Dim LPranType As Integer
        Dim Lgf As String()
        Dim Lgfx As String()
        Dim cx As Integer
        Dim b(24) As String
        With FJXK.GRID1
            Dim j, i, Lg As Integer
            Dim fff As String
            For i = 1 To .Rows - 1
                If .Cell(i, 15).DoubleValue <> 0 And Not .Cell(i, 12).Text = "" Then
                    ' All slots are reset to '0' for each machine, so resources the machine does
                    ' not use go out as zero.
                    For cx = 0 To 23
                        b(cx) = "0"
                    Next
                    Lgf = Split(.Cell(i, 12).Text, ",")
                    For j = 0 To Lgf.Length / 2 - 1
                        If Not Lgf(j * 2) = "" Then
                            Lgfx = Split(GetBasicPrice(Lgf(j * 2)), "|") '规格单位型号
                            ' Groups follow the column list in the order RG, QY, CY, Dian, Feng,
                            ' Shui, MC, Mei. C0100 to C0104 fill the second to sixth groups, C0106
                            ' lands in the MC fields and C0105 in the Mei fields. Example: C0100
                            ' with amount 12.5 at price 8 gives 12.5, 8 and 100, unrounded.
                            Select Case Lgf(j * 2)
                                Case "C0002" '人工
                                    b(0) = Val(Lgf(j * 2 + 1))
                                    b(1) = Val(Lgfx(0))
                                    b(2) = Val(Lgfx(0)) * Val(Lgf(j * 2 + 1))
                                Case "C0100"
                                    b(3) = Val(Lgf(j * 2 + 1))
                                    b(4) = Val(Lgfx(0))
                                    b(5) = Val(Lgfx(0)) * Val(Lgf(j * 2 + 1))
                                Case "C0101"
                                    b(6) = Val(Lgf(j * 2 + 1))
                                    b(7) = Val(Lgfx(0))
                                    b(8) = Val(Lgfx(0)) * Val(Lgf(j * 2 + 1))
                                Case "C0102"
                                    b(9) = Val(Lgf(j * 2 + 1))
                                    b(10) = Val(Lgfx(0))
                                    b(11) = Val(Lgfx(0)) * Val(Lgf(j * 2 + 1))
                                Case "C0103"
                                    b(12) = Val(Lgf(j * 2 + 1))
                                    b(13) = Val(Lgfx(0))
                                    b(14) = Val(Lgfx(0)) * Val(Lgf(j * 2 + 1))
                                Case "C0104"
                                    b(15) = Val(Lgf(j * 2 + 1))
                                    b(16) = Val(Lgfx(0))
                                    b(17) = Val(Lgfx(0)) * Val(Lgf(j * 2 + 1))
                                Case "C0106"
                                    b(18) = Val(Lgf(j * 2 + 1))
                                    b(19) = Val(Lgfx(0))
                                    b(20) = Val(Lgfx(0)) * Val(Lgf(j * 2 + 1))
                                Case "C0105"
                                    b(21) = Val(Lgf(j * 2 + 1))
                                    b(22) = Val(Lgfx(0))
                                    b(23) = Val(Lgfx(0)) * Val(Lgf(j * 2 + 1))
                            End Select
                        End If
                    Next
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid.ToString().ToUpper
                    End If
                    '机械编码，机械名称，规格，单位，台班单价，1类，人工数量，人工定价，人工总价，汽油，柴油，电，风，水，煤数量，煤单价，煤总价，汽油定额数量，单价，总价，电等等
                    ff = "INSERT INTO td_MachineryAnalysis_Bid(maan_ProjectID,maan_MachineryID,maan_Idx,maan_Code,maan_Name,maan_Spec,maan_Unit,maan_Price,maan_FirPrice,maan_SecPrice"
                    ff = ff & ",maan_RGAmount,maan_RGPrice,maan_RGTotal,maan_QYAmount,maan_QYPrice,maan_QYTotal,maan_CYAmount,maan_CYPrice"
                    ff = ff & ",maan_CYTotal,maan_DianAmount,maan_DianPrice,maan_DianTotal,maan_FengAmount,maan_FengPrice,maan_FengTotal,maan_ShuiAmount"
                    ff = ff & ",maan_ShuiPrice,maan_ShuiTotal,maan_MCAmount,maan_MCPrice,maan_MCTotal,maan_MeiAmount,maan_MeiPrice,maan_MeiTotal,maan_JXJC) values "
                    ff = ff & "('" & ZT_PGuid & "','" & SqlText(.Cell(i, 1).Tag) & "'," & NH & ",'" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    ' The price is column 5's text inserted unquoted. The first and second price
                    ' fields take columns 9 and 10, and maan_JXJC at the end takes column 6.
                    ff = ff & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "'," & .Cell(i, 5).Text _
                        & "," & .Cell(i, 9).DoubleValue & "," & .Cell(i, 10).DoubleValue
                    ff = ff & ",'" & b(0) _
                        & "'," & b(1) & "," & b(2)
                    ff = ff & ",'" & b(3) _
                        & "'," & b(4) & "," & b(5)
                    ff = ff & ",'" & b(6) _
                        & "'," & b(7) & "," & b(8)
                    ff = ff & ",'" & b(9) _
                        & "'," & b(10) & "," & b(11)
                    ff = ff & ",'" & b(12) _
                        & "'," & b(13) & "," & b(14)
                    ff = ff & ",'" & b(15) _
                        & "'," & b(16) & "," & b(17)
                    ff = ff & ",'" & b(18) _
                        & "'," & b(19) & "," & b(20)
                    ff = ff & ",'" & b(21) _
                        & "'," & b(22) & "," & b(23)
                    ff = ff & "," & .Cell(i, 6).DoubleValue & ")"

                    CNN.Execute(ff)
                    NH = NH + 1
                End If
            Next

        End With
        Return True
    End Function

End Class
