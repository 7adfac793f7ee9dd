''' <summary>
''' Exports the tender data held in the on-screen grids into a copy of a template database by
''' building SQL INSERT statements and running them through the shared connection CNN. Button_Click
''' drives the whole run: it prepares the working copy, calls each Out* method in a fixed order,
''' closes the connection, copies the result to the user's path and reports success from the
''' mysuccess flag. Most rows come from the bill tree in FXMQD.GridM, where the column 21 Tag marks
''' section rows ("1", "2" and "11" for budget sections, "4" and "5" for the other two lists).
''' Material, machinery and concrete rows come from FCLK.GRID1, FJXK.GRID1 and FHNTK.BG_HNT. Every
''' row is keyed by ZT_PGuid. GUIDs are generated lazily into grid Tag cells, so methods that run
''' later can reuse them as foreign keys, which makes the call order significant.
''' </summary>
Public Class ZT_ZjBid
    ''' <summary>
    ''' Run-wide outcome flag. Button_Click sets it to True before the exports, and OutBidInfo
    ''' clears it when the writing date is missing. Button_Click reads it at the end to choose
    ''' between reporting success, with cleanup, and reporting failure.
    ''' </summary>
    Private mysuccess As Boolean
    Private myDataAdapter As OleDb.OleDbDataAdapter
    Private myDataSet As DataSet
    Private intTopRow, intCurrentCol As Integer

    ''' <summary>
    ''' Finds the grid row of a section by its marker. The Integer arguments used by Button_Click
    ''' (1, 2, 11, 4, 5) arrive here as strings such as "1" and are compared with the column 21 Tag
    ''' of each row in turn.
    ''' </summary>
    Public Function GetPositionBySign(ByVal Asign As String) As Integer
        Dim i As Integer

        Dim m_Grid As FlexCell.Grid = FXMQD.GridM

        ' The scan starts at row 0 and returns the first match. If two rows carry the same marker,
        ' only the upper one is exported.
        For i = 0 To m_Grid.Rows - 1

            If m_Grid.Cell(i, 21).Tag = Asign Then
                Return i
            End If
        Next
        m_Grid = Nothing

        ' A return of -1 tells Button_Click that the grid has no such section, and that table is
        ' then skipped rather than exported empty.
        Return -1
    End Function
    ''' <summary>
    ''' Runs the whole export. It validates the target path, prepares a working copy of the
    ''' template, calls every export step in order inside Try/Finally, and then copies the working
    ''' file to the target. Because there is no Catch, an exception in any step still closes the
    ''' connection in Finally. The exception then leaves this method before the final copy and the
    ''' success message.
    ''' </summary>
    Public Sub Button_Click()
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Dim strPath As String
        Dim i As Integer

        strPath = Tenderfrm.TextBox1.Text
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        ' A blank or whitespace-only path stops the run before anything is touched, and focus is
        ' returned to the path box so the user can fill it in.
        If Trim(strPath) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If

        Jllevel()
        ' The project GUID is created only once and then kept. Every INSERT below uses it as the
        ' project key, so all tables of one export share the same value.
        If ZT_PGuid = "" Then ZT_PGuid = System.Guid.NewGuid.ToString.ToUpper
        ' Any existing file at the target is removed first, so the FileCopy at the end writes a
        ' fresh file rather than colliding with an old one.
        If My.Computer.FileSystem.FileExists(strPath) Then My.Computer.FileSystem.DeleteFile(strPath)

        ' The flag is reset for each run; otherwise a failure from an earlier click would still
        ' mark this run as failed.
        mysuccess = True
        initPath()
        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' The work proceeds on a copy of the template at ZT_TempPath. That copy is the file that
        ' gets copied to strPath at the end and is deleted after a successful run.
        FileCopy(ZT_MbPath, ZT_TempPath)
        connectdatebase()
        Try

        Tenderfrm.Label2.Text = "正在导出项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 15
        ' The project and version rows are written first. They take their values from ZT_PGuid and
        ' the project parameters, not from the grids.
        OutProject()
        OutVerInfo()
        CLCXJS.Jsdjhejzj()
        CompelseBasic()
        CLSJCL.qddjfxb()
        ' OutManageNode must run before the budget, cost and analysis exports. It stores the GUIDs
        ' of the section rows in column 1 Tags, and those later methods read them back as
        ' manage-node keys.
        OutManageNode()

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."
        ' Each section marker is looked up independently. A section missing from the grid simply
        ' produces no rows in its table, and the progress bar moves on.
        i = GetPositionBySign(1)
        If (i <> -1) Then OutBudgetNode(i)

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 20
        i = GetPositionBySign(2)
        If (i <> -1) Then OutBudgetNode(i)

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 25
        i = GetPositionBySign(11)
        If (i <> -1) Then OutBudgetNode(i)

        Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 30
        i = GetPositionBySign(4)
        ' Marker 4 goes to the measures table and marker 5 to the other-items table. Neither gets
        ' a manage node, so their rows use the all-zero GUID in the manage-node column.
        If (i <> -1) Then OutMeasuresNode(i)

        Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 35
        i = GetPositionBySign(5)
        If (i <> -1) Then OutOtherNode(i)

        Tenderfrm.Label2.Text = "正在导出招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 40
        OutBasicList()

        Tenderfrm.Label2.Text = "正在导出工程造价汇总表..."
        Tenderfrm.ProgressBar1.Value = 45
        OutCostSum()

        Tenderfrm.Label2.Text = "正在导出投标信息表 ..."
        Tenderfrm.ProgressBar1.Value = 50
        ' OutBidInfo can fail softly: when the writing date is empty it clears mysuccess and
        ' returns False, but the later steps still run. The outcome then shows up only in the
        ' final message, and the working file is kept.
        OutBidInfo()

        Tenderfrm.Label2.Text = "正在导出工料机汇总表 ..."
        Tenderfrm.ProgressBar1.Value = 55
        ' This step assigns GUIDs to material, machinery and concrete rows. The concrete and
        ' machinery analysis exports below read those same Tags back as their keys, so they must
        ' run after it.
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

        ' Runs last inside Try, so the bid file record is stamped only after every table has been
        ' written.
        UpdateBidFile()

        Tenderfrm.ProgressBar1.Value = 95
        Finally
        ' The connection is closed even when a step throws, which releases the working file before
        ' it is copied or deleted.
        Closeconnectdatebase()
        End Try
        ' Copies the finished working database to the user's chosen path. This line is reached
        ' only if no step threw.
        FileCopy(ZT_TempPath, strPath)

        Tenderfrm.ProgressBar1.Value = 100
        ' On success the temporary copy is deleted and the form is closed and disposed. On failure
        ' both are kept, so the user sees the message and can retry.
        If mysuccess Then
            Tenderfrm.Label2.Text = "导出成功！"
            My.Computer.FileSystem.DeleteFile(ZT_TempPath)
            MsgBox("导出成功！")
            Tenderfrm.Close()
            Tenderfrm.Dispose()

        Else
            ' Reached only when OutBidInfo cleared mysuccess. The target file has already been
            ' written at this point, but the run is reported as failed.
            Tenderfrm.Label2.Text = "导出失败！"
            MsgBox("导出失败！")
        End If

    End Sub

    ''' <summary>
    ''' Inserts the single project row: ZT_PGuid as key, the project name from parameter code GCMC
    ''' (single quotes escaped), and a fixed type value of 2.
    ''' </summary>
    Public Function OutProject() As Boolean
        Dim strsql As String

        strsql = "INSERT INTO  td_Project  (proj_ProjectID,proj_Name,proj_Type) values ("
        strsql += "'" & ZT_PGuid & "','" & SqlText(GetPValuebyCode("GCMC")) & "',2)"
        CNN.Execute(strsql)
        Return True
    End Function


    ''' <summary>
    ''' Inserts the version row with ZT_PGuid, the current ZT_AreaID and two fixed values. The
    ''' values are concatenated unquoted, so ZT_AreaID must render as a number.
    ''' </summary>
    Public Function OutVerInfo() As Boolean
        Dim strsql As String

        strsql = "INSERT INTO  td_VerInfo (vein_ProjectID,vein_AreaID,vein_Budget,vein_Struct) values ("
        strsql += "'" & ZT_PGuid & "'," & ZT_AreaID & "," & 3 & "," & 1 & ")"
        CNN.Execute(strsql)
        Return True
    End Function

''' <summary>
''' Rewrites the bid info from the current form values. The UPDATE has no WHERE clause, so every row
''' in td_BidInfo receives the same values, including the one inserted by OutBidInfo.
''' </summary>
Public Function UpdateBidinfo() As Boolean
        '更新招标信息表

        Dim Aamount, Atime, Aname, ACoper, Awriter As String
        Dim strSql As String

        Atime      = ""
        Aname      = ""
        ACoper     = ""
        Awriter    = ""
         ' GetValueList fills the four variables passed to it; the empty-string presets are what
         ' remain for any value it does not supply.
         GetValueList(Atime, Aname, ACoper, Awriter)
        
        strSql = "update  td_BidInfo  set biin_ProjectID='" & ZT_PGuid & "',biin_Name='" & SqlText(Aname) & "'" 
        strSql = strSql & ",biin_Corporate='" & SqlText(ACoper) & "',biin_Writer='" & SqlText(Awriter) & "'"
        strSql = strSql & ",biin_WriteDate='" & SqlText(Atime) & "',biin_bugdtdogid='" & NetDog.dogCode.ToString & "'"
        CNN.Execute(strSql)
        Return True

    End Function

    ''' <summary>
    ''' Stores the project name, passed through EncryptStr and then quote-escaped, in FileSource.
    ''' The UPDATE has no WHERE clause, so every BidFile row is changed.
    ''' </summary>
    Public Function UpdateBidFile() As Boolean
        Dim Aname As String = GetPValuebyCode("GCMC")
        Dim strSql As String = "update BidFile set FileSource='" & SqlText(EncryptStr(Aname)) & "'"
        CNN.Execute(strSql)
        Return True
    End Function

    ''' <summary>
    ''' Builds the manage-node hierarchy in three layers. First comes a fixed whole-project row
    ''' keyed by the all-zero GUID, then a unit-project row keyed by the root row's GUID, and then
    ''' one child per budget section row.
    ''' </summary>
    Public Function OutManageNode() As Boolean
        '输出管理节点表

        Dim m_Grid As FlexCell.Grid = FXMQD.GridM
        Dim strsql As String
        Dim mGuid As String
        Dim m_root As String
        Dim Amanagecode As Integer

        ' Row 1 column 1 Tag is the unit-project key. It becomes the parent of every section node
        ' and is reused by OutBudgetNode and OutCostSum.
        m_root = m_Grid.Cell(1, 1).Tag
        ' State 0 means the connection is closed, so it is reopened. This lets the method also run
        ' outside Button_Click.
        If CNN.State = 0 Then connectdatebase()


        strsql = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        strsql = strsql & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
        strsql = strsql & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000','','001','','整体工程',0,0,0,0,1,1,"
        ' In VB + binds tighter than &, so the two totals are added before concatenation. For
        ' example, 1000 and 200 append "1200".
        strsql = strsql & m_Grid.Cell(1, 17).DoubleValue + m_Grid.Cell(1, 18).DoubleValue & ")"

        CNN.Execute(strsql)

        strsql = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        strsql = strsql & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
        strsql = strsql & "('" & ZT_PGuid & "','" & m_root & "','00000000-0000-0000-0000-000000000000','001001','','单位工程',1,1,0,0,0,0,"
        strsql = strsql & m_Grid.Cell(1, 17).DoubleValue + m_Grid.Cell(1, 18).DoubleValue & ")"
        CNN.Execute(strsql)
        Amanagecode = 1
        ' Row 0 is the header and row 1 is the root, so sections are searched from row 2. Only
        ' budget sections (markers 1, 2 and 11) become manage nodes.
        For i = 2 To (m_Grid.Rows - 1)
            If m_Grid.Cell(i, 21).Tag = "1" Or m_Grid.Cell(i, 21).Tag = "2" Or m_Grid.Cell(i, 21).Tag = "11" Then
                ' A section without a GUID gets one here. Because the GUID is written back into
                ' the Tag, OutBudgetNode, OutCostSum and the analysis exports later use the same
                ' key.
                If m_Grid.Cell(i, 1).Tag = "" Then m_Grid.Cell(i, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                mGuid = m_Grid.Cell(i, 1).Tag
                strsql = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
                strsql = strsql & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
                ' Amanagecode numbers the sections in grid order and feeds both the index code and
                ' the code column. For example, sections at rows 3 and 9 get codes 1 and 2, with
                ' index codes built from "001001" and 1, then 2.
                strsql = strsql & "('" & ZT_PGuid & "','" & mGuid & "','" & m_root & "','" & GetTreedxIndex("001001", Amanagecode) & "'," & Amanagecode
                ' The section's own marker (1, 2 or 11) is written as the spec type, so readers of
                ' the table can tell which budget section a node is.
                strsql = strsql & ",'" & SqlText(m_Grid.Cell(i, 6).Text) & "',2,0," & m_Grid.Cell(i, 21).Tag & ",1,0,0,"
                strsql = strsql & m_Grid.Cell(i, 17).DoubleValue + m_Grid.Cell(i, 18).DoubleValue & ")"
                CNN.Execute(strsql)
                Amanagecode = Amanagecode + 1
            End If
        Next

        m_Grid = Nothing

        Return True

    End Function

    ''' <summary>
    ''' Exports one budget section, starting at grid row AIndex, as a tree. It first writes a header
    ''' row with the all-zero GUID and index "001", then walks the rows that follow. The section's
    ''' manage-node GUID (set by OutManageNode) is stamped on every row. kcode and bcode hold, per
    ''' level, the last node key and index code, so each child finds its parent at level i-1. AITemp
    ''' holds the next sibling number per level.
    ''' </summary>
    Public Function OutBudgetNode(ByVal AIndex As Integer) As Boolean

        '                1：一级子目；
        '                2：二级子目；
        '                3；三级子目；
        '                4：四级子目；
        '                5：五级子目
        Dim i, j As Integer
        Dim Asource, Astartamount, Amidamount As Double
        Dim ASysq As Int16
        Dim Aname As String
        Dim Aamount As Int16
        Dim AcostTotal1, AcostTotal, AEquTotal As Double
        Dim Atype1, Atype As Integer
        Dim Astartcode As String
        Dim Amigodetype As Integer
        Dim k As Integer
        Dim strsql As String
        Dim mGuid As String
        Dim rootGuid As String
        Dim m_Grid As FlexCell.Grid = FXMQD.GridM
        Dim kcode(20), bcode(20) As String
        Dim AITemp(20) As Integer
        Dim jflag As Integer
        Dim subcount As Boolean

        ' Every level starts with sibling number 1.
        For i = 0 To 19
            AITemp(i) = 1
        Next

        rootGuid = FXMQD.GridM.Cell(1, 1).Tag
        ' The section row's GUID must already be in the Tag, which OutManageNode guarantees when
        ' it runs first. An empty Tag here would write an empty manage-node key on every row.
        mGuid = FXMQD.GridM.Cell(AIndex, 1).Tag

        ' ASysq is recomputed here and for each row below, but this method never writes it to the
        ' table.
        If Trim(m_Grid.Cell(AIndex, 48).Text) = "1" Then
            ASysq = 1
        Else
            ASysq = 0
        End If


        strsql = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
        strsql = strsql & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder,"
        strsql = strsql & "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,Buno_PriceTag) values "
        strsql = strsql & "('" & ZT_PGuid & "','" & mGuid & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(m_Grid.Cell(AIndex, 3).Text) & "','"
        strsql = strsql & SqlText(m_Grid.Cell(AIndex, 6).Text) & "','" & SqlText(m_Grid.Cell(AIndex, 10).Text) & "','1',0,0,0"
        ' The header row carries the section's own unit price, equipment price, total and
        ' equipment total from columns 15 to 18, and a fixed amount of '1'.
        strsql = strsql & "," & m_Grid.Cell(AIndex, 15).DoubleValue & "," & m_Grid.Cell(AIndex, 16).DoubleValue
        strsql = strsql & "," & m_Grid.Cell(AIndex, 17).DoubleValue & "," & m_Grid.Cell(AIndex, 18).DoubleValue & ",1,'" & SqlText(m_Grid.Cell(AIndex, 20).Text) & "','" & SqlText(m_Grid.Cell(AIndex, 19).Text) & "','" & SqlText(m_Grid.Cell(AIndex, 7).Text) & "'"
        strsql = strsql & ",'" & SqlText(m_Grid.Cell(AIndex, 5).Text) & "','" & SqlText(m_Grid.Cell(AIndex, 33).Tag) & "')"
        CNN.Execute(strsql)

        ' The section row's level, taken from its column 5 Tag, becomes the base level. Its
        ' children sit at level i+1 and find the all-zero GUID and "001" in slot i as their
        ' parent.
        i = Int(m_Grid.Cell(AIndex, 5).Tag)

        kcode(i) = "00000000-0000-0000-0000-000000000000"
        bcode(i) = "001"

        ' Row numbers map to tree nodes as node index = row + 1, the same mapping as AbsIndex - 1
        ' elsewhere. The loop walks that many consecutive rows directly below AIndex, so the
        ' section's rows must be contiguous in the grid.
        For j = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount

            jflag = -1
            Amigodetype = Int(m_Grid.Cell(j + AIndex, 5).Tag)
            ' Moving up the tree restarts numbering below the new level. For example, after a
            ' level-4 row, a level-2 row resets AITemp(3) through AITemp(19) to 1, so the next
            ' level-3 child is numbered 1 again under its new parent.
            If i > Amigodetype Then
                For k = Amigodetype + 1 To 19
                    AITemp(k) = 1
                Next
            End If

            If Trim(m_Grid.Cell(j + AIndex, 48).Text) = "1" Then
                ASysq = 1
            Else
                ASysq = 0
            End If


            i = Int(m_Grid.Cell(j + AIndex, 5).Tag)
            Atype = AITemp(i)

            ' The key is stored back into the grid so the later cost, calc and analysis exports
            ' link to the same budget node.
            If m_Grid.Cell(j + AIndex, 1).Tag = "" Then m_Grid.Cell(j + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
            kcode(i) = m_Grid.Cell(j + AIndex, 1).Tag
            ' The index code is derived from the parent level's code and this level's sibling
            ' counter. The parent's code must therefore already have been set by a preceding row
            ' at level i-1.
            bcode(i) = GetTreedxIndex(bcode(i - 1), Atype)
            subcount = False
            ' Rows are classified rather than filtered by level. A row with number and name but no
            ' quantity gets type 1. One with a quantity that DEMC does not flag for column 23 gets
            ' type 2. Anything else stays -1 and is not exported.
            If m_Grid.Cell(j + AIndex, 3).Text <> "" And m_Grid.Cell(j + AIndex, 6).Text <> "" And m_Grid.Cell(j + AIndex, 12).Text = "" Then
                jflag = 1   '有0位置
            ElseIf m_Grid.Cell(j + AIndex, 3).Text <> "" And m_Grid.Cell(j + AIndex, 6).Text <> "" And m_Grid.Cell(j + AIndex, 12).Text <> "" And Not DEMC(m_Grid.Cell(j + AIndex, 23).Text) Then
                jflag = 2   '有工程量或者工程量为空呢
            End If
            ' Skipped rows still overwrite kcode(i) and bcode(i), but they do not advance AITemp.
            ' The next exported sibling at that level therefore reuses the same sibling number.
            If jflag <> -1 Then

                AcostTotal = 0
                AcostTotal1 = 0
                AITemp(i) = Atype + 1

                ' An empty or zero quantity is exported as 1, so the amount column always holds a
                ' usable multiplier.
                If m_Grid.Cell(j + AIndex, 12).DoubleValue = 0 Then
                    Astartamount = 1
                Else
                    Astartamount = (m_Grid.Cell(j + AIndex, 12).DoubleValue)
                End If
                If m_Grid.Cell(j + AIndex, 23).Text = "暂定价项目" Then
                    Aamount = 1
                Else
                    Aamount = 0
                End If
                ' The column 17 Tag is a comma list. Its first item is used when the list has at
                ' least two items, and its third item when it has at least four. For example,
                ' "12.5,x,3.2,y" gives 12.5 and 3.2, while "12.5,x,3.2" gives 12.5 and 0.
                If m_Grid.Cell(j + AIndex, 17).Tag.Split(",").Length > 1 Then AcostTotal = Val(m_Grid.Cell(j + AIndex, 17).Tag.Split(",").GetValue(0))
                If m_Grid.Cell(j + AIndex, 17).Tag.Split(",").Length > 3 Then AcostTotal1 = Val(m_Grid.Cell(j + AIndex, 17).Tag.Split(",").GetValue(2))


                strsql = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                strsql = strsql & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder, "
                strsql = strsql & "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,Buno_PriceTag) values "
                strsql = strsql & "('" & ZT_PGuid & "','" & mGuid & "','" & m_Grid.Cell(j + AIndex, 1).Tag & "','" & kcode(i - 1) & "','" & bcode(i) & "','" & SqlText(m_Grid.Cell(j + AIndex, 3).Text) & "','"
                strsql = strsql & SqlText(m_Grid.Cell(j + AIndex, 6).Text) & "','" & SqlText(m_Grid.Cell(j + AIndex, 10).Text) & "','" & Astartamount & "'," & jflag
                strsql = strsql & "," & AcostTotal & "," & AcostTotal1
                ' For provisional-price items ("暂定价项目") an empty price cell becomes SQL null
                ' instead of 0. VB treats an empty string as equal to Nothing, so blank text
                ' counts. The same rule is applied to columns 16, 17 and 18.
                If m_Grid.Cell(j + AIndex, 15).Text = Nothing And m_Grid.Cell(j + AIndex, 23).Text = "暂定价项目" Then
                    strsql = strsql & ",null"
                Else
                    strsql = strsql & "," & m_Grid.Cell(j + AIndex, 15).DoubleValue
                End If
                If m_Grid.Cell(j + AIndex, 16).Text = Nothing And m_Grid.Cell(j + AIndex, 23).Text = "暂定价项目" Then
                    strsql = strsql & ",null"
                Else
                    strsql = strsql & "," & m_Grid.Cell(j + AIndex, 16).DoubleValue
                End If
                If m_Grid.Cell(j + AIndex, 17).Text = Nothing And m_Grid.Cell(j + AIndex, 23).Text = "暂定价项目" Then
                    strsql = strsql & ",null"
                Else
                    strsql = strsql & "," & m_Grid.Cell(j + AIndex, 17).DoubleValue
                End If
                If m_Grid.Cell(j + AIndex, 18).Text = Nothing And m_Grid.Cell(j + AIndex, 23).Text = "暂定价项目" Then
                    strsql = strsql & ",null"
                Else
                    strsql = strsql & "," & m_Grid.Cell(j + AIndex, 18).DoubleValue
                End If


                strsql = strsql & ",1,'" & SqlText(m_Grid.Cell(j + AIndex, 20).Text) & "','" & SqlText(m_Grid.Cell(j + AIndex, 19).Text) & "','" & SqlText(m_Grid.Cell(j + AIndex, 7).Text) & "'"
                strsql = strsql & ",'" & SqlText(m_Grid.Cell(j + AIndex, 5).Text) & "','" & SqlText(m_Grid.Cell(j + AIndex, 33).Tag) & "')"
                ' Each exported row points at kcode(i-1), the last key seen one level up, as its
                ' parent.
                CNN.Execute(strsql)
            End If

        Next

        m_Grid = Nothing
        Return True

    End Function

    ''' <summary>
    ''' Exports the measures list (marker 4) as a tree with the same level walk as OutBudgetNode.
    ''' The differences: the manage-node key is always the all-zero GUID, and rows are chosen by the
    ''' column 20 Tag flag instead of by jflag.
    ''' </summary>
    Public Function OutMeasuresNode(ByVal AIndex As Integer) As Boolean

        '                1：一级子目；
        '                2：二级子目；
        '                3；三级子目；
        '                4：四级子目；
        '                5：五级子目
        Dim i, j As Integer
        Dim Asource, Astartamount, Amidamount As Double
        Dim ASysq As Int16
        Dim Aname As String
        Dim Aamount As Int16
        Dim AcostTotal1, AcostTotal, AEquTotal As Double
        Dim Atype1, Atype As Integer
        Dim Astartcode As String
        Dim Amigodetype As Integer
        Dim k As Integer
        Dim strsql As String
        Dim mGuid As String
        Dim m_Grid As FlexCell.Grid = FXMQD.GridM
        Dim kcode(20), bcode(20) As String
        Dim AITemp(20) As Integer
        Dim jflag As Integer
        Dim subcount As Boolean

        For i = 0 To 19
            AITemp(i) = 1
        Next

        ' Measures have no manage node of their own, so the all-zero GUID is used, matching the
        ' cost summary rows for marker 4.
        mGuid = "00000000-0000-0000-0000-000000000000"


        strsql = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
        strsql = strsql & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source,meno_JobContent,meno_JobIdentity,meno_Code) values "
        strsql = strsql & "('" & ZT_PGuid & "','" & mGuid & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(m_Grid.Cell(AIndex, 3).Text) & "','"
        strsql = strsql & SqlText(m_Grid.Cell(AIndex, 6).Text) & "'"
        strsql = strsql & ",'" & SqlText(m_Grid.Cell(AIndex, 10).Text) & "','1',1,'" & SqlText(m_Grid.Cell(AIndex, 20).Text) & "'"
        strsql = strsql & "," & m_Grid.Cell(AIndex, 15).DoubleValue & "," & m_Grid.Cell(AIndex, 17).DoubleValue & ",0,1,'" & SqlText(m_Grid.Cell(AIndex, 19).Text) & "','" & SqlText(m_Grid.Cell(AIndex, 7).Text) & "'"
        strsql = strsql & ",'" & SqlText(m_Grid.Cell(AIndex, 5).Text) & "')"
        CNN.Execute(strsql)

        i = Int(m_Grid.Cell(AIndex, 5).Tag)

        kcode(i) = "00000000-0000-0000-0000-000000000000"
        bcode(i) = "001"

        ' As in OutBudgetNode, this walks a contiguous block of rows below AIndex. The number of
        ' rows comes from the tree node for that row (row + 1).
        For j = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount

            Amigodetype = Int(m_Grid.Cell(j + AIndex, 5).Tag)
            If i > Amigodetype Then
                For k = Amigodetype + 1 To 19
                    AITemp(k) = 1
                Next
            End If

            i = Int(m_Grid.Cell(j + AIndex, 5).Tag)
            Atype = AITemp(i)

            If m_Grid.Cell(j + AIndex, 1).Tag = "" Then m_Grid.Cell(j + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
            kcode(i) = m_Grid.Cell(j + AIndex, 1).Tag
            bcode(i) = GetTreedxIndex(bcode(i - 1), Atype)

            ' jflag starts at 0 here, and that value is exported for rows that fit neither
            ' pattern. It only sets the type column and does not decide whether a row is written.
            jflag = 0
            If m_Grid.Cell(j + AIndex, 3).Text <> "" And m_Grid.Cell(j + AIndex, 6).Text <> "" And m_Grid.Cell(j + AIndex, 12).Text = "" Then
                jflag = 1   '有0位置
            ElseIf m_Grid.Cell(j + AIndex, 3).Text <> "" And m_Grid.Cell(j + AIndex, 6).Text <> "" And m_Grid.Cell(j + AIndex, 12).Text <> "" And Not DEMC(m_Grid.Cell(j + AIndex, 23).Text) Then
                jflag = 2   '有工程量或者工程量为空呢
            End If
            ' Only rows whose column 20 Tag trims to "1" are exported and advance the sibling
            ' counter for their level. The other rows still update the per-level parent slots.
            If Trim(m_Grid.Cell(j + AIndex, 20).Tag) = "1" Then

                AcostTotal = 0
                AITemp(i) = Atype + 1

                If m_Grid.Cell(j + AIndex, 12).DoubleValue = 0 Then
                    Astartamount = 1
                Else
                    Astartamount = (m_Grid.Cell(j + AIndex, 12).DoubleValue)
                End If

                ' Only the first item of the column 17 Tag list is used here, and only when the
                ' list has at least two items. It goes to meno_BidPriceHyder.
                If m_Grid.Cell(j + AIndex, 17).Tag.Split(",").Length > 1 Then AcostTotal = Val(m_Grid.Cell(j + AIndex, 17).Tag.Split(",").GetValue(0))


                strsql = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                strsql = strsql & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source,meno_JobContent,meno_JobIdentity,meno_Code) values "
                strsql = strsql & "('" & ZT_PGuid & "','" & mGuid & "','" & m_Grid.Cell(j + AIndex, 1).Tag & "','" & kcode(i - 1) & "','" & bcode(i) & "','" & SqlText(m_Grid.Cell(j + AIndex, 3).Text) & "','"
                strsql = strsql & SqlText(m_Grid.Cell(j + AIndex, 6).Text)

                strsql = strsql & "','" & SqlText(m_Grid.Cell(j + AIndex, 10).Text) & "','" & Astartamount & "'," & jflag & ",'" & SqlText(m_Grid.Cell(j + AIndex, 20).Text) & "'"
                strsql = strsql & "," & m_Grid.Cell(j + AIndex, 15).DoubleValue & "," & m_Grid.Cell(j + AIndex, 17).DoubleValue & "," & AcostTotal
                strsql = strsql & ",1,'" & SqlText(m_Grid.Cell(j + AIndex, 19).Text) & "','" & SqlText(m_Grid.Cell(j + AIndex, 7).Text) & "'"
                strsql = strsql & ",'" & SqlText(m_Grid.Cell(j + AIndex, 5).Text) & "')"
                CNN.Execute(strsql)
            End If
        Next

        m_Grid = Nothing
        Return True

    End Function

    ''' <summary>
    ''' Exports the other-items list (marker 5) with the same tree walk and column 20 Tag filter as
    ''' OutMeasuresNode. The manage-node key is the all-zero GUID, and the amount and price are
    ''' adjusted for items that have no quantity.
    ''' </summary>
    Public Function OutOtherNode(ByVal AIndex As Integer) As Boolean

        '                1：一级子目；
        '                2：二级子目；
        '                3；三级子目；
        '                4：四级子目；
        '                5：五级子目
        Dim i, j As Integer
        Dim AURate, Astartamount, Amidamount As Double
        Dim Aname As String, Acode As String
        Dim Aamount As Int16
        Dim AcostTotal1, AcostTotal, AEquTotal As Double
        Dim Atype1, Atype As Integer
        Dim Astartcode As String
        Dim Amigodetype As Integer
        Dim k As Integer
        Dim strsql As String
        Dim mGuid As String
        Dim m_Grid As FlexCell.Grid = FXMQD.GridM
        Dim kcode(20), bcode(20) As String
        Dim AITemp(20) As Integer
        Dim jflag As Int16
        Dim subcount As Boolean
        Dim Atotal As Double

        For i = 0 To 19
            AITemp(i) = 1
        Next

        mGuid = "00000000-0000-0000-0000-000000000000"


        strsql = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
        strsql = strsql & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source) values "
        strsql = strsql & "('" & ZT_PGuid & "','" & mGuid & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(m_Grid.Cell(AIndex, 3).Text) & "','"
        strsql = strsql & SqlText(m_Grid.Cell(AIndex, 6).Text) & "','" & SqlText(m_Grid.Cell(AIndex, 10).Text) & "','1'," & m_Grid.Cell(AIndex, 15).DoubleValue
        strsql = strsql & "," & m_Grid.Cell(AIndex, 17).DoubleValue & ",'" & SqlText(m_Grid.Cell(AIndex, 20).Text) & "',0,1)"
        CNN.Execute(strsql)

        i = Int(m_Grid.Cell(AIndex, 5).Tag)

        kcode(i) = "00000000-0000-0000-0000-000000000000"

        bcode(i) = "001"

        For j = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount

            Amigodetype = Int(m_Grid.Cell(j + AIndex, 5).Tag)
            If i > Amigodetype Then
                For k = Amigodetype + 1 To 19
                    AITemp(k) = 1
                Next
            End If

            i = Int(m_Grid.Cell(j + AIndex, 5).Tag)
            Atype = AITemp(i)

            If m_Grid.Cell(j + AIndex, 1).Tag = "" Then m_Grid.Cell(j + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
            kcode(i) = m_Grid.Cell(j + AIndex, 1).Tag
            bcode(i) = GetTreedxIndex(bcode(i - 1), Atype)

            If Trim(m_Grid.Cell(j + AIndex, 20).Tag) = "1" Then

                AITemp(i) = Atype + 1
                ' For a lump-sum row (quantity 0 or empty) the amount becomes "1" and the price is
                ' the row total. For example, total 500 is written as 1 × 500. Otherwise the
                ' quantity text and the column 15 unit price are used.
                If m_Grid.Cell(j + AIndex, 12).DoubleValue = 0 Then
                    Acode = "1"
                    AURate = (m_Grid.Cell(j + AIndex, 17).DoubleValue)
                Else
                    Acode = m_Grid.Cell(j + AIndex, 12).Text
                    AURate = (m_Grid.Cell(j + AIndex, 15).DoubleValue)
                End If
               

                strsql = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                strsql = strsql & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_PaySign,otno_Source) values "
                strsql = strsql & "('" & ZT_PGuid & "','" & mGuid & "','" & m_Grid.Cell(j + AIndex, 1).Tag & "','" & kcode(i - 1) & "','" & bcode(i) & "','" & SqlText(m_Grid.Cell(j + AIndex, 3).Text) & "','"
                strsql = strsql & SqlText(m_Grid.Cell(j + AIndex, 6).Text) & "','" & SqlText(m_Grid.Cell(j + AIndex, 10).Text)
                strsql = strsql & "','" & SqlText(Acode) & "'," & AURate
                ' The trailing constants fill type 0, pay sign 1 and source 1. The header row
                ' above omits the pay-sign column.
                strsql = strsql & "," & m_Grid.Cell(j + AIndex, 17).DoubleValue & ",'" & SqlText(m_Grid.Cell(j + AIndex, 20).Text) & "',0,1,1)"
                CNN.Execute(strsql)

            End If

        Next

        m_Grid = Nothing
        Return True

    End Function

    ''' <summary>
    ''' Writes the tender material requirements table: one row per material in FCLK.GRID1 marked as
    ''' a provisional-price material. Columns are located by header caption through GRID_COL where a
    ''' caption is given, and by fixed index otherwise.
    ''' </summary>
    Public Function OutBasicList() As Boolean

        '                1：一级子目；
        '                2：二级子目；
        '                3；三级子目；
        '                4：四级子目；
        '                5：五级子目
        Dim i, j, Atype As Integer
        Dim Astartcode As String
        Dim strsql As String

        Dim m_Grid As FlexCell.Grid = FCLK.GRID1
        ' j never changes, so every row gets 2 as its state.
        j = 2

        For i = 1 To m_Grid.Rows - 1

            ' Only materials whose provisional-material column reads exactly "暂定价材料" are listed.
            ' Any other text excludes the row.
            If m_Grid.Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                Atype = GetBasictypeByCode(m_Grid.Cell(i, 1).Text)

                strsql = "INSERT INTO td_BasicList_Bid (bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                strsql = strsql & ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values "
                ' The material's tender GUID column supplies the key. This is the same value
                ' OutBasicListFX_Bid writes as its BasicListID, which links the two tables.
                strsql = strsql & "('" & ZT_PGuid & "','" & SqlText(m_Grid.Cell(i, GRID_COL("招标材料GUID")).Text) & "','" & SqlText(m_Grid.Cell(i, 1).Text) & "','" & SqlText(m_Grid.Cell(i, 2).Text) & "'"
                strsql = strsql & ",'" & SqlText(m_Grid.Cell(i, 3).Text) & "','" & SqlText(m_Grid.Cell(i, 4).Text) & "', '" & m_Grid.Cell(i, GRID_COL("用量")).DoubleValue & "',"
                strsql = strsql & m_Grid.Cell(i, 8).DoubleValue & "," & Atype & "," & j & ",0,"
                strsql = strsql & m_Grid.Cell(i, 7).DoubleValue & ",'" & SqlText(m_Grid.Cell(i, GRID_COL("备注")).Text) & "')"
                CNN.Execute(strsql)

            End If
        Next
        m_Grid = Nothing

        Return True

    End Function

    ''' <summary>
    ''' Writes the single bid info row. The writing date is required: without it the run is marked
    ''' failed and nothing is inserted. The total is the root row's two totals added together.
    ''' </summary>
    Public Function OutBidInfo() As Boolean
        Dim Aamount, Atime, Aname, ACoper, Awriter As String
        Dim strSql As String

        Atime = ""
        Aname = ""
        ACoper = ""
        Awriter = ""
        ' GetValueList fills the four strings passed to it; the empty presets are what remains for
        ' anything it does not set.
        GetValueList(Atime, Aname, ACoper, Awriter)
        If Atime = "" Then
            mysuccess = False
            MsgBox("编制时间为空！")
            Return False
        End If
        ' Dog.f26 is called with 4 and Aamount, and whatever Aamount then holds is stored,
        ' quote-escaped, as biin_bugdtdogid.
        Call Dog.f26(4, Aamount)
        strSql = "INSERT INTO  td_BidInfo (biin_ProjectID,biin_Name,biin_Corporate,biin_Writer,biin_WriteDate,biin_Total,biin_bugdtdogid) values ("
        strSql = strSql & "'" & ZT_PGuid & "','" & SqlText(Aname) & "','" & SqlText(ACoper) & "','" & SqlText(Awriter) & "','" & SqlText(Atime) & "',"
        ' The total follows the same + before & rule: row 1 columns 17 and 18 are summed first and
        ' then appended as one number.
        strSql = strSql & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ",'" & SqlText(Aamount) & "')"

        CNN.Execute(strSql)

        Return True

    End Function

    ''' <summary>
    ''' Writes the cost summary. There is one row per section row, with cost type 1 for budget
    ''' sections, 2 for marker 4 and 3 for marker 5. These are followed by a unit-project row and a
    ''' whole-project row.
    ''' </summary>
    Public Function OutCostSum() As Boolean
        Dim i As Integer
        Dim strSql As String
        Dim AllTotal, AllTa As Double
        Dim m_Grid As FlexCell.Grid = FXMQD.GridM
        Dim Aname As String

        AllTotal = 0
        AllTa = 0
        For i = 1 To m_Grid.Rows - 1
            ' Budget sections are keyed by their manage-node GUID (set by OutManageNode) and also
            ' added into AllTotal for the unit-project row.
            If m_Grid.Cell(i, 21).Tag = "1" Or m_Grid.Cell(i, 21).Tag = "2" Or m_Grid.Cell(i, 21).Tag = "11" Then
                AllTa = (m_Grid.Cell(i, 17).DoubleValue + m_Grid.Cell(i, 18).DoubleValue)
                AllTotal = AllTotal + AllTa

                strSql = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                strSql = strSql & "('" & ZT_PGuid & "','" & m_Grid.Cell(i, 1).Tag & "',1,'" & SqlText(m_Grid.Cell(i, 6).Text) & "',"
                strSql = strSql & AllTa & ")"
                CNN.Execute(strSql)
            End If

            ' Measures and other lists have no manage node, so they use the all-zero GUID. They
            ' are not added to AllTotal.
            If m_Grid.Cell(i, 21).Tag = "4" Then
                AllTa = (m_Grid.Cell(i, 17).DoubleValue + m_Grid.Cell(i, 18).DoubleValue)
                strSql = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                strSql = strSql & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',2,'" & SqlText(m_Grid.Cell(i, 6).Text) & "',"
                strSql = strSql & AllTa & ")"
                CNN.Execute(strSql)
            End If

            If m_Grid.Cell(i, 21).Tag = "5" Then
                AllTa = (m_Grid.Cell(i, 17).DoubleValue + m_Grid.Cell(i, 18).DoubleValue)
                strSql = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                strSql = strSql & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',3,'" & SqlText(m_Grid.Cell(i, 6).Text) & "',"
                strSql = strSql & AllTa & ")"
                CNN.Execute(strSql)
            End If


        Next

        strSql = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
        ' The unit-project total is the sum of the budget sections only. For example, sections of
        ' 100 and 50 give 150, whatever the marker 4 and 5 rows add.
        strSql = strSql & "('" & ZT_PGuid & "','" & m_Grid.Cell(1, 1).Tag & "',1,'单位工程',"
        strSql = strSql & AllTotal & ")"
        CNN.Execute(strSql)

        ' The whole-project total is taken from row 1's own columns 17 and 18, not summed from the
        ' rows above.
        AllTa = m_Grid.Cell(1, 17).DoubleValue + m_Grid.Cell(1, 18).DoubleValue

        strSql = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
        strSql = strSql & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',1,'整体工程',"
        strSql = strSql & AllTa & ")"
        CNN.Execute(strSql)

        m_Grid = Nothing

        Return True

    End Function

    ''' <summary>
    ''' Writes the resource summary from three grids in turn: materials with their category from
    ''' GetBasictypeByCode, machinery as type 3 and concrete mixes as type 2. Each exported row gets
    ''' a GUID in its column 1 Tag, and the concrete and machinery analysis exports later reuse
    ''' those GUIDs.
    ''' </summary>
    Public Function OutBasicListFX_Bid() As Boolean
        Dim i, Acostype As Integer
        Dim strsql As String
        Dim AppriceHyder As Double
        Dim Aguid As System.Guid
        Dim Amajor, jflag As Integer
        Dim m_Grid As FlexCell.Grid = FCLK.GRID1
        For i = 1 To m_Grid.Rows - 1

            ' A material is exported when its usage is nonzero, when it is provisional, or when
            ' its code is one of the listed C codes. The listed codes are exported even at zero
            ' usage.
            If m_Grid.Cell(i, GRID_COL("用量")).DoubleValue <> 0 Or (m_Grid.Cell(i, 1).Text = "C0030") Or (m_Grid.Cell(i, 1).Text = "C0031") Or (m_Grid.Cell(i, 1).Text = "C0100") Or (m_Grid.Cell(i, 1).Text = "C0101") Or (m_Grid.Cell(i, 1).Text = "C0102") Or (m_Grid.Cell(i, 1).Text = "C0103") Or (m_Grid.Cell(i, 1).Text = "C0104") Or (m_Grid.Cell(i, 1).Text = "C0105") Or (m_Grid.Cell(i, 1).Text = "C0106") Or (m_Grid.Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料") Then
                Acostype = GetBasictypeByCode(m_Grid.Cell(i, 1).Text)
                If m_Grid.Cell(i, 1).Tag = "" Then m_Grid.Cell(i, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                ' Any non-empty text in the main-material column marks the row as major (1). The
                ' base-material column is treated the same way for the last field.
                If m_Grid.Cell(i, GRID_COL("主材")).Text <> "" Then
                    Amajor = 1
                Else
                    Amajor = 0

                End If
                If m_Grid.Cell(i, GRID_COL("基础材料标识")).Text <> "" Then
                    jflag = 1
                Else
                    jflag = 0

                End If
                strsql = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                strsql = strsql & ",blfx_Major,blfx_PriceHyder,blfx_Memo,blfx_BasePriceTag) values "
                strsql = strsql & "('" & ZT_PGuid & "','" & m_Grid.Cell(i, 1).Tag & "','" & SqlText(m_Grid.Cell(i, GRID_COL("招标材料GUID")).Text) & "','" & SqlText(m_Grid.Cell(i, 1).Text) & "','" & SqlText(m_Grid.Cell(i, 2).Text) & "'"
                ' Usage is inserted unquoted here, while OutBasicList quotes the same value.
                strsql = strsql & ",'" & SqlText(m_Grid.Cell(i, 3).Text) & "','" & SqlText(m_Grid.Cell(i, 4).Text) & "', " & m_Grid.Cell(i, GRID_COL("用量")).DoubleValue & ","
                strsql = strsql & m_Grid.Cell(i, 5).DoubleValue & "," & Acostype & "," & Amajor & "," & m_Grid.Cell(i, 6).DoubleValue & ",'" & SqlText(m_Grid.Cell(i, GRID_COL("备注")).Text) & "',"
                strsql = strsql & jflag & ")"
                CNN.Execute(strsql)
            End If
        Next

        m_Grid = Nothing

        m_Grid = FJXK.GRID1
        For i = 1 To m_Grid.Rows - 1

            ' Machinery rows are included on nonzero column 15 usage, and also for codes J0005 and
            ' J0009 even at zero usage.
            If m_Grid.Cell(i, 15).DoubleValue <> 0 Or (m_Grid.Cell(i, 1).Text = "J0005") Or (m_Grid.Cell(i, 1).Text = "J0009") Then
                Acostype = 3
                If m_Grid.Cell(i, 1).Tag = "" Then m_Grid.Cell(i, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                ' The column 5 value is exported as the price-hyder figure only when column 6 is
                ' nonzero; otherwise 0 is written. The concrete block below applies the same rule
                ' with columns 9 and 10.
                If m_Grid.Cell(i, 6).DoubleValue <> 0 Then
                    AppriceHyder = m_Grid.Cell(i, 5).DoubleValue
                Else
                    AppriceHyder = 0
                End If
                strsql = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                strsql = strsql & ",blfx_Major,blfx_PriceHyder,blfx_Memo) values "
                ' Machinery and concrete rows get an empty BasicListID because they have no tender
                ' material GUID.
                strsql = strsql & "('" & ZT_PGuid & "','" & m_Grid.Cell(i, 1).Tag & "','','" & SqlText(m_Grid.Cell(i, 1).Text) & "','" & SqlText(m_Grid.Cell(i, 2).Text) & "'"
                strsql = strsql & ",'" & SqlText(m_Grid.Cell(i, 3).Text) & "','" & SqlText(m_Grid.Cell(i, 4).Text) & "', " & m_Grid.Cell(i, 15).DoubleValue & ","
                strsql = strsql & m_Grid.Cell(i, 8).DoubleValue & "," & Acostype & ",0," & AppriceHyder & ",'')"
                CNN.Execute(strsql)
            End If
        Next
        m_Grid = Nothing

        m_Grid = FHNTK.BG_HNT

        For i = 1 To m_Grid.Rows - 1
            If m_Grid.Cell(i, 15).DoubleValue <> 0 Then
                Acostype = 2
                If m_Grid.Cell(i, 1).Tag = "" Then m_Grid.Cell(i, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                If m_Grid.Cell(i, 10).DoubleValue <> 0 Then
                    AppriceHyder = m_Grid.Cell(i, 9).DoubleValue
                Else
                    AppriceHyder = 0
                End If
                strsql = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                strsql = strsql & ",blfx_Major,blfx_PriceHyder) values "
                ' Concrete rows take their name, spec and unit from columns 3, 4 and 8, a
                ' different layout from the material and machinery grids.
                strsql = strsql & "('" & ZT_PGuid & "','" & m_Grid.Cell(i, 1).Tag & "','','" & SqlText(m_Grid.Cell(i, 1).Text) & "','" & SqlText(m_Grid.Cell(i, 3).Text) & "'"
                strsql = strsql & ",'" & SqlText(m_Grid.Cell(i, 4).Text) & "','" & SqlText(m_Grid.Cell(i, 8).Text) & "', " & m_Grid.Cell(i, 15).DoubleValue & ","
                strsql = strsql & m_Grid.Cell(i, 11).DoubleValue & "," & Acostype & ",0," & AppriceHyder & ")"
                CNN.Execute(strsql)
            End If
        Next
        m_Grid = Nothing
        Return True

    End Function

    ''' <summary>
    ''' Looks up the accumulator row for a (section, bill, resource code) triple and returns its
    ''' index, or -1 if there is none. The scan does not stop at a match, so with duplicates the
    ''' last matching row wins.
    ''' </summary>
    Public Function FindBasicformGrudTemp(ByVal AMGuid As String, ByVal ABGuid As String, ByVal ABCode As String, ByVal AGridTemp As FlexCell.Grid) As Integer
        '
        '--查找工料机数据
        '
        Dim i As Integer

        FindBasicformGrudTemp = -1

        With AGridTemp
            For i = 1 To .Rows - 1
                If AMGuid = .Cell(i, 1).Text And ABGuid = .Cell(i, 2).Text And ABCode = .Cell(i, 4).Text Then
                    FindBasicformGrudTemp = i
                End If
            Next
        End With
    End Function

    ''' <summary>
    ''' Writes one row per resource per bill. It first aggregates into a temporary grid keyed by
    ''' section GUID, bill GUID and resource code, so that repeated codes within a bill are summed
    ''' before insertion.
    ''' </summary>
    Public Function OutBudgetBasicList_Bid() As Boolean
        Dim AGridTemp As New FlexCell.Grid
        Dim s As String
        Dim i, j, ATemp, Aindex As Integer
        Dim AMuid, ABuid, Astr() As String
        Dim ABMuid, ABBuid, ABCode As String

        ' The temporary grid uses columns 1 to 5: section, bill, resource ID, code and amount. Row
        ' 0 is its header, so data starts at row 1.
        AGridTemp.Cols = 6
        AGridTemp.Rows = 1

        AMuid = ""
        s = ""

        With FXMQD.GridM

            For i = 1 To .Rows - 1

                ' A section row of any marker updates the current section key, and every later
                ' bill is attributed to that section.
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Or .Cell(i, 21).Tag = "4" Or .Cell(i, 21).Tag = "5" Then
                    AMuid = .Cell(i, 1).Tag
                ' A bill row has a number, a quantity and a column 23 text that DEMC does not
                ' flag. Its column 31 text is a flat "code,amount,code,amount" list.
                ElseIf .Cell(i, 3).Text <> "" And .Cell(i, 12).Text <> "" And Not DEMC(.Cell(i, 23).Text) Then
                    ABMuid = .Cell(i, 1).Tag
                    Astr = Split(.Cell(i, 31).Text, ",")
                    ' For an even-length list such as "C001,2,C002,3" this reads two pairs. Empty
                    ' codes are skipped.
                    For j = 0 To (Astr.Length / 2 - 1)
                        If Astr(j * 2) <> "" Then

                            ATemp = FindBasicformGrudTemp(AMuid, ABMuid, Astr(j * 2), AGridTemp)
                            If ATemp = -1 Then
                                AGridTemp.AddItem("", True)
                                ATemp = AGridTemp.Rows - 1
                                AGridTemp.Cell(ATemp, 5).Text = Val(Astr(j * 2 + 1))
                            Else
                                ' A repeated key adds to the stored amount. For example, C001
                                ' appearing with 2 and then 3 in one bill becomes 5.
                                AGridTemp.Cell(ATemp, 5).Text = (AGridTemp.Cell(ATemp, 5).DoubleValue + Val(Astr(j * 2 + 1)))
                            End If
                            AGridTemp.Cell(ATemp, 1).Text = AMuid
                            AGridTemp.Cell(ATemp, 2).Text = ABMuid
                            ' The resource ID stored in column 3 is the first "|"-separated field
                            ' that GetTenderBasicInfo returns for the code with argument 0.
                            s = GetTenderBasicInfo(Astr(j * 2), 0)
                            AGridTemp.Cell(ATemp, 3).Text = s.Split("|").GetValue(0)
                            AGridTemp.Cell(ATemp, 4).Text = (Astr(j * 2))
                        End If
                    Next
                End If
            Next
        End With

        With AGridTemp
            For i = 1 To .Rows - 1
                s = "INSERT INTO td_BudgetBasicList_Bid (bubl_ProjectID,bubl_ManageNodeID,bubl_BudgetNodeID,bubl_BasicListID,bubl_Amount) values "
                s = s & "('" & ZT_PGuid & "','" & .Cell(i, 1).Text & "','" & .Cell(i, 2).Text & "','" & SqlText(.Cell(i, 3).Text)
                s = s & "','" & .Cell(i, 5).DoubleValue & "')"
                CNN.Execute(s)
            Next

        End With

        Return True

    End Function

    ''' <summary>
    ''' Exports the quotas of a referenced bill (ANode) under the current bill, scaling each quota
    ''' quantity by this bill's quantity over the referenced bill's quantity. The referenced bill's
    ''' column 12 quantity is expected to be nonzero.
    ''' </summary>
    Public Sub OutBudgetCalc_Bidyyqd(ByVal ABillAmount As Double, ByVal AMGuid As String, ByVal ABGuid As String, ByVal ANode As Node)

        Dim i, j As Integer
        Dim k As Double
        Dim m_Node As Node
        Dim s As String

        With FXMQD.GridM

            k = ABillAmount / .Cell((ANode.AbsIndex - 1), 12).DoubleValue
            ' Only direct children of the referenced node are visited; grid rows are node AbsIndex
            ' - 1. Children without a name in column 6 are skipped.
            For j = 1 To ANode.Nodes.Count()
                m_Node = ANode.Nodes.Item(j)
                If Not m_Node Is Nothing Then
                    i = m_Node.AbsIndex - 1
                    If .Cell(i, 6).Text <> "" Then
                        ' The quota key is created on the referenced row itself, so that row keeps
                        ' the same GUID for any other bill that references it.
                        If .Cell(i, 1).Tag = "" Then .Cell(i, 1).Tag = System.Guid.NewGuid.ToString.ToUpper


                        s = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        s = s & "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        s = s & "('" & ZT_PGuid & "','" & AMGuid & "','" & ABGuid & "','" & .Cell(i, 1).Tag & "'"
                        ' Amount is the child quantity × this bill's quantity ÷ the referenced
                        ' bill's quantity, passed through Formatprice. For example, with a
                        ' referenced quantity of 10, this bill at 25 and a child at 4, the amount
                        ' is 10.
                        s = s & ",'" & SqlText(.Cell(i, 43).Tag) & "','" & SqlText(.Cell(i, 5).Text) & "', '" & SqlText(.Cell(i, 6).Text) & "', '" & SqlText(.Cell(i, 10).Text) & "','" & Formatprice(.Cell(i, 12).DoubleValue * ABillAmount / .Cell((ANode.AbsIndex - 1), 12).DoubleValue) & "'"
                        ' The total is the formatted amount times the child's unit price,
                        ' formatted again. With the example above and a price of 3 it is 30, so
                        ' totals follow the rounded amount.
                        s = s & "," & .Cell(i, 15).DoubleValue & "," & Formatprice(Formatprice(.Cell(i, 12).DoubleValue * ABillAmount / .Cell((ANode.AbsIndex - 1), 12).DoubleValue) * .Cell(i, 15).DoubleValue) & ",'" & SqlText(.Cell(i, 20).Text) & "')"

                        CNN.Execute(s)
                    End If
                End If
            Next

        End With
    End Sub

    ''' <summary>
    ''' Exports the quota calculation rows for bills in the budget sections. A bill either reuses a
    ''' referenced bill's quotas, stands as its own single quota when it has no children, or
    ''' contributes its child quota rows through the final branch.
    ''' </summary>
    Public Function OutBudgetCalc_Bid() As Boolean

        Dim i As Integer
        Dim Astr As String
        Dim AMGuid, ABGuid As String
        Dim bType As Int16
        Dim strsql As String
        Dim m_Node, ABNode As Node

        AMGuid = ""
        Astr = ""

        With FXMQD.GridM

            ' Starts at row 2 to skip the header and root. The tree node for row i is node i+1.
            For i = 2 To .Rows - 1
                ABNode = m_Root.FindNode(i + 1)
                ' AMGuid holds the current budget section's key. Marker 4 and 5 rows clear it, so
                ' nothing under the measures or other lists is exported.
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    AMGuid = .Cell(i, 1).Tag
                ElseIf .Cell(i, 21).Tag = "4" Or .Cell(i, 21).Tag = "5" Then
                    AMGuid = ""

                ElseIf .Cell(i, 3).Text <> "" And .Cell(i, 12).Text <> "" And Not DEMC(.Cell(i, 23).Text) Then
                    ABGuid = .Cell(i, 1).Tag
                    ' A referenced-price bill pulls its quotas from the bill found by
                    ' GetBillyyPostion from its column 15 Tag. If no node is found, nothing is
                    ' written for it.
                    If .Cell(i, 23).Text = "引用单价" And AMGuid <> "" Then
                        m_Node = GetBillyyPostion(.Cell(i, 15).Tag)
                        If Not m_Node Is Nothing Then
                            OutBudgetCalc_Bidyyqd(.Cell(i, 12).DoubleValue, AMGuid, ABGuid, m_Node)
                        End If
                    ElseIf ABNode.Nodes.Count() = 0 And .Cell(i, 23).Text <> "暂定价项目" And AMGuid <> "" Then

                        If .Cell(i, 29).Tag = "" Then .Cell(i, 29).Tag = System.Guid.NewGuid.ToString.ToUpper


                        strsql = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        strsql = strsql & "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        strsql = strsql & "('" & ZT_PGuid & "','" & AMGuid & "','" & ABGuid & "','" & .Cell(i, 29).Tag & "'"
                        strsql = strsql & ",'" & SqlText(.Cell(i, 43).Tag) & "','" & SqlText(.Cell(i, 5).Text) & "', '" & SqlText(.Cell(i, 6).Text) & "', '" & SqlText(.Cell(i, 10).Text) & "','" & SqlText(.Cell(i, 12).Text) & "'"
                        strsql = strsql & "," & .Cell(i, 15).DoubleValue & "," & .Cell(i, 17).DoubleValue & ",'" & SqlText(.Cell(i, 20).Text) & "')"
                        CNN.Execute(strsql)

                    End If
                Else
                    ' The remaining rows are quotas. One is exported only when its parent row
                    ' qualifies as a bill. It is attributed to ABGuid, the last bill seen, so
                    ' quotas must follow their bill in the grid.
                    If .Cell(ABNode.Parent.AbsIndex - 1, 3).Text <> "" And .Cell(ABNode.Parent.AbsIndex - 1, 12).Text <> "" And Not DEMC(.Cell(ABNode.Parent.AbsIndex - 1, 23).Text) Then

                        If AMGuid <> "" Then
                            If .Cell(i, 1).Tag = "" Then .Cell(i, 1).Tag = System.Guid.NewGuid.ToString.ToUpper

                            strsql = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                            strsql = strsql & "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                            strsql = strsql & "('" & ZT_PGuid & "','" & AMGuid & "','" & ABGuid & "','" & .Cell(i, 1).Tag & "'"
                            strsql = strsql & ",'" & SqlText(.Cell(i, 43).Tag) & "','" & SqlText(.Cell(i, 5).Text) & "', '" & SqlText(.Cell(i, 6).Text) & "', '" & SqlText(.Cell(i, 10).Text) & "','" & SqlText(.Cell(i, 12).Text) & "'"
                            strsql = strsql & "," & .Cell(i, 15).DoubleValue & "," & .Cell(i, 17).DoubleValue & ",'" & SqlText(.Cell(i, 20).Text) & "')"
                            CNN.Execute(strsql)
                        End If
                    End If

                End If
            Next

            Return True

        End With

    End Function

    ''' <summary>
    ''' Builds a dash-joined path of column 3 numbers from the given node upward while the level
    ''' (column 5 Tag) is above 1. For example, a level-3 "2" under a level-2 "1" gives "1-2". Empty
    ''' text is returned when the starting node is already level 1.
    ''' </summary>
    Public Function GetIdx(ByVal Anode As Node) As String
        Dim M As String
        Dim p As Node
        p = (Anode)
        M = ""
        While Not p Is Nothing And Val(FXMQD.GridM.Cell(p.AbsIndex - 1, 5).Tag) > 1
            If M = "" Then
                M = FXMQD.GridM.Cell(p.AbsIndex - 1, 3).Text

            Else
                M = FXMQD.GridM.Cell(p.AbsIndex - 1, 3).Text + "-" + M
            End If
            p = p.Parent
        End While

        GetIdx = M

    End Function

    ''' <summary>
    ''' Shows a message box for each direct child of ANode, giving its row, its name and its
    ''' parent's name. Nothing is written to the database.
    ''' </summary>
    Public Sub OutPriceAnalysis_Bidde(ByVal ANode As Node)


        Dim i, j As Integer
        Dim m_Node As Node

        With FXMQD.GridM
            For j = 1 To ANode.Nodes.Count()
                m_Node = ANode.Nodes.Item(j)
                If Not m_Node Is Nothing Then
                    i = m_Node.AbsIndex - 1
                    MsgBox(i & "|" & .Cell(i, 6).Text & "|" & .Cell(m_Node.Parent.AbsIndex - 1, 6).Text)
                End If
            Next

        End With
    End Sub

    ''' <summary>
    ''' Writes the unit price analysis for every quota row in a budget section. First come its
    ''' resource lines from the column 41 triplet list, then a fixed sequence of summary lines
    ''' (direct cost, measures, indirect cost, profit, labour and material adjustments, tax, sum,
    ''' unit price) read from the column 27 list. Column 25 supplies the percentage rates.
    ''' </summary>
    Public Function OutPriceAnalysis_Bid() As Boolean
        Dim m_Grid As FlexCell.Grid = FXMQD.GridM
        Dim i, j, k, AIndex As Integer
        Dim V() As String
        Dim AMGuid, AcostGuid, Abuid, pguidlist() As String
        Dim ma_List(), mb_List() As String
        Dim strinstnet, scode As String
        Dim AJdxs As Double = GetPValuebyCode("JDXS")
        Dim m_anode As Node
        Dim Acode, Accode1, AccodeN1, AccodeN2 As String
        Dim AccodeN, AccostD, AccostN As Double
        Dim gljs As Integer

        AMGuid = ""
        Abuid = ""
        AcostGuid = ""

        With m_Grid
            For i = 1 To .Rows - 1
                ma_List = Split(.Cell(i, 26).Text, ",")
                m_anode = m_Root.FindNode(i + 1)

                ' The section tracking is the same as in OutBudgetCalc_Bid: budget sections set
                ' AMGuid, markers 4 and 5 clear it, and only rows DEMC flags inside a budget
                ' section are analysed.
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    AMGuid = .Cell(i, 1).Tag
                ElseIf .Cell(i, 21).Tag = "4" Or .Cell(i, 21).Tag = "5" Then
                    AMGuid = ""
                ElseIf DEMC(.Cell(i, 23).Text) And AMGuid <> "" Then
                    ' AIndex restarts at 1 for each quota and numbers its analysis lines in
                    ' insertion order.
                    AIndex = 1
                    Abuid = .Cell(i, 1).Tag
                    Acode = .Cell(i, 41).Text
                    ' A zero quantity gives "1"; otherwise the quantity. Accode1 is not written to
                    ' the table.
                    If .Cell(i, 12).DoubleValue = 0 Then
                        Accode1 = "1"
                    Else
                        Accode1 = .Cell(i, 12).DoubleValue
                    End If

                    ' Overwrites the column 26 split made at the top of the loop, so only column
                    ' 25 rates reach the summary lines.
                    ma_List = Split(.Cell(i, 25).Text, ",")
                    If Acode <> "" Then

                        ' Column 41 holds "code,quantity,factor" triplets. Entries with an empty
                        ' code or zero quantity are skipped.
                        For j = 0 To (Acode.Split(",").Length() / 3 - 1)
                            If (Acode.Split(",").GetValue(j * 3) <> "") And Val(Acode.Split(",").GetValue(j * 3 + 1)) <> 0 Then

                                AcostGuid = GetTenderBasicInfo(Acode.Split(",").GetValue(j * 3), 1)

                                ' The line total is the fifth "|" field returned by
                                ' GetTenderBasicInfo (argument 1), times quantity, times factor.
                                ' For example, 20 × 3 × 1.5 = 90.
                                AccodeN = Val(AcostGuid.Split("|").GetValue(4)) * Val(Acode.Split(",").GetValue(j * 3 + 1)) * Val(Acode.Split(",").GetValue(j * 3 + 2))
                                gljs = DM.gljfl(Acode.Split(",").GetValue(j * 3))
                                ' For the listed DM.gljfl results the total is divided by 100, and
                                ' the factor and quantity are stored as price and amount. Using
                                ' the example above, that gives 0.9 with price 1.5 and amount 3.
                                ' Otherwise the price is the looked-up field (20) and the amount
                                ' is quantity × factor (4.5).
                                If gljs = "11" Or gljs = "21" Or gljs = "22" Or gljs = "23" Or gljs = "31" Or gljs = "32" Or gljs = "33" Or gljs = "35" Then

                                    AccodeN = AccodeN / 100
                                    AccostD = Val(Acode.Split(",").GetValue(j * 3 + 2))
                                    AccostN = Val(Acode.Split(",").GetValue(j * 3 + 1))
                                Else
                                    AccostD = AcostGuid.Split("|").GetValue(4)
                                    AccostN = Val(Acode.Split(",").GetValue(j * 3 + 1)) * Val(Acode.Split(",").GetValue(j * 3 + 2))
                                End If
                                scode = AccodeN

                                strinstnet = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                                strinstnet = strinstnet & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                                strinstnet = strinstnet & "('" & ZT_PGuid & "','" & AMGuid & "','" & Abuid & "','" & .Cell(i, 1).Tag & "'"
                                strinstnet = strinstnet & ",'" & SqlText(AcostGuid.Split("|").GetValue(0)) & "','" & GetTreedxIndex("", AIndex) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                                strinstnet = strinstnet & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','" & SqlText(AcostGuid.Split("|").GetValue(2)) & "','" & SqlText(AcostGuid.Split("|").GetValue(3)) & "','" & AccostN & "'"
                                strinstnet = strinstnet & ",'" & AccostD & "'," & scode
                                ' The cost type comes from GetBasictypeByCode for the resource
                                ' code, and the type column is always 2.
                                strinstnet = strinstnet & ",2," & GetBasictypeByCode(Acode.Split(",").GetValue(j * 3)) & " ,'" & SqlText(.Cell(i, 20).Text) & "')"
                                CNN.Execute(strinstnet)
                                AIndex = AIndex + 1
                            End If
                        Next j
                    End If

                    ' The summary lines below read fixed positions up to index 32 of this list, so
                    ' column 27 must hold at least 33 comma-separated items.
                    pguidlist = Split(.Cell(i, 27).Text, ",")


                    strinstnet = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    strinstnet = strinstnet & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    strinstnet = strinstnet & "('" & ZT_PGuid & "','" & AMGuid & "','" & Abuid & "','" & .Cell(i, 1).Tag & "'"
                    strinstnet = strinstnet & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", AIndex) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    strinstnet = strinstnet & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','直接工程费小计','元',''"
                    ' The direct-cost line has no rate or base and shows item 3 as its total. Item
                    ' 3 is also the base of the measures line below.
                    strinstnet = strinstnet & ",''," & Val(pguidlist(3))

                    strinstnet = strinstnet & ",2,4 ,'')"
                    CNN.Execute(strinstnet)
                    AIndex = AIndex + 1

                    strinstnet = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    strinstnet = strinstnet & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    strinstnet = strinstnet & "('" & ZT_PGuid & "','" & AMGuid & "','" & Abuid & "','" & .Cell(i, 1).Tag & "'"
                    strinstnet = strinstnet & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", AIndex) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    ' Each rate line shows the rate from column 25 with a "%" suffix, a base and a
                    ' total. Measures use items 3 and 5, indirect cost 6 and 7, profit 8 and 9,
                    ' and tax 11 and 12.
                    strinstnet = strinstnet & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','措施费','元','" & SqlText(ma_List(0)) & "%'"
                    strinstnet = strinstnet & ",'" & Val(pguidlist(3)) & "'," & Val(pguidlist(5))
                    strinstnet = strinstnet & ",2,5 ,'')"
                    CNN.Execute(strinstnet)
                    AIndex = AIndex + 1

                    strinstnet = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    strinstnet = strinstnet & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    strinstnet = strinstnet & "('" & ZT_PGuid & "','" & AMGuid & "','" & Abuid & "','" & .Cell(i, 1).Tag & "'"
                    strinstnet = strinstnet & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", AIndex) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    strinstnet = strinstnet & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','间接费','元','" & SqlText(ma_List(1)) & "%'"
                    strinstnet = strinstnet & ",'" & Val(pguidlist(6)) & "'," & Val(pguidlist(7))
                    strinstnet = strinstnet & ",2,7 ,'')"
                    CNN.Execute(strinstnet)
                    AIndex = AIndex + 1

                    strinstnet = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    strinstnet = strinstnet & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    strinstnet = strinstnet & "('" & ZT_PGuid & "','" & AMGuid & "','" & Abuid & "','" & .Cell(i, 1).Tag & "'"
                    strinstnet = strinstnet & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", AIndex) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    strinstnet = strinstnet & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','利润','元','" & SqlText(ma_List(2)) & "%'"
                    strinstnet = strinstnet & ",'" & Val(pguidlist(8)) & "'," & Val(pguidlist(9))
                    strinstnet = strinstnet & ",2,8 ,'')"
                    CNN.Execute(strinstnet)
                    AIndex = AIndex + 1


                    strinstnet = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    strinstnet = strinstnet & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    strinstnet = strinstnet & "('" & ZT_PGuid & "','" & AMGuid & "','" & Abuid & "','" & .Cell(i, 1).Tag & "'"
                    strinstnet = strinstnet & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", AIndex) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    strinstnet = strinstnet & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','人工补差','元',''"
                    ' Items 29 here and 10 in the material adjustment line are appended as they
                    ' stand, without Val, so they must already be numeric text.
                    strinstnet = strinstnet & ",''," & pguidlist(29)
                    strinstnet = strinstnet & ",2,12 ,'')"
                    CNN.Execute(strinstnet)
                    AIndex = AIndex + 1

                    strinstnet = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    strinstnet = strinstnet & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    strinstnet = strinstnet & "('" & ZT_PGuid & "','" & AMGuid & "','" & Abuid & "','" & .Cell(i, 1).Tag & "'"
                    strinstnet = strinstnet & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", AIndex) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    strinstnet = strinstnet & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','材料补差','元',''"
                    strinstnet = strinstnet & ",''," & pguidlist(10)
                    strinstnet = strinstnet & ",2,9 ,'')"
                    CNN.Execute(strinstnet)
                    AIndex = AIndex + 1


                    strinstnet = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    strinstnet = strinstnet & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    strinstnet = strinstnet & "('" & ZT_PGuid & "','" & AMGuid & "','" & Abuid & "','" & .Cell(i, 1).Tag & "'"
                    strinstnet = strinstnet & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", AIndex) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    strinstnet = strinstnet & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','税金','元','" & SqlText(ma_List(3)) & "%'"
                    strinstnet = strinstnet & ",'" & Val(pguidlist(11)) & "'," & Val(pguidlist(12))
                    strinstnet = strinstnet & ",2,10 ,'')"
                    CNN.Execute(strinstnet)
                    AIndex = AIndex + 1

                    strinstnet = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    strinstnet = strinstnet & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    strinstnet = strinstnet & "('" & ZT_PGuid & "','" & AMGuid & "','" & Abuid & "','" & .Cell(i, 1).Tag & "'"
                    strinstnet = strinstnet & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", AIndex) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    strinstnet = strinstnet & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','合计','元',''"
                    strinstnet = strinstnet & ",''," & Val(pguidlist(19))
                    strinstnet = strinstnet & ",2,999,'')"
                    CNN.Execute(strinstnet)
                    AIndex = AIndex + 1

                    strinstnet = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    strinstnet = strinstnet & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    strinstnet = strinstnet & "('" & ZT_PGuid & "','" & AMGuid & "','" & Abuid & "','" & .Cell(i, 1).Tag & "'"
                    strinstnet = strinstnet & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", AIndex) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    strinstnet = strinstnet & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','单价','元',''"
                    strinstnet = strinstnet & ",''," & Val(pguidlist(32))
                    strinstnet = strinstnet & ",2,13,'')"
                    CNN.Execute(strinstnet)
                    AIndex = AIndex + 1

                End If
            Next
        End With

        Return True


    End Function

    ''' <summary>
    ''' Looks up a material by code in FCLK.GRID1 and returns "price|category|column 6 value" for
    ''' the first match. A miss returns "|", which splits into two empty fields.
    ''' </summary>
    Public Function GetBasicPrice(ByVal Acode As String) As String
        Dim i As Integer
        Dim m_Grid As FlexCell.Grid = FCLK.GRID1

        For i = 1 To m_Grid.Rows - 1
            If m_Grid.Cell(i, 1).Text = Acode Then
                Return m_Grid.Cell(i, 5).Text & "|" & m_Grid.Cell(i, GRID_COL("材料分类")).Text & "|" & m_Grid.Cell(i, 6).Text
            End If
        Next
        m_Grid = Nothing

        Return "|"

    End Function

    ''' <summary>
    ''' Writes the concrete mix analysis: one row per mix with nonzero usage and a component list.
    ''' The components are sorted into six fixed slots of four values each, chosen by the material
    ''' category that GetBasicPrice returns. The mix's column 1 Tag, set in OutBasicListFX_Bid, is
    ''' reused as its key.
    ''' </summary>
    Public Function OutConcreteAnalysis_Bid() As Boolean
        Dim m_Grid As FlexCell.Grid = FHNTK.BG_HNT
        Dim i, j, k, h, AIndex As Integer
        Dim V(), Astr() As String
        Dim autoid, AMGuid, AcostGuid, pguidlist(), Amare_cons() As String
        Dim ma_List(), mb_List() As String
        Dim strinstnet As String

        Dim Aguid As System.Guid
        Dim Acontent, pname, ptype As String
        Dim Astart_code, Acode, AType As Integer

        Dim AMentionList(23) As String

        AIndex = 1

        With m_Grid
            For i = 1 To .Rows - 1
                If Not (.Cell(i, 15).DoubleValue = 0) And Not (.Cell(i, 12).Text = "") Then

                    ' Slots are reset to "0" for each mix, so a component the mix lacks is
                    ' exported as zero.
                    For j = 0 To 23
                        AMentionList(j) = "0"
                    Next


                    ' Column 12 holds "code,quantity,factor" triplets.
                    Astr = Split(.Cell(i, 12).Text, ",")
                    For j = 0 To (Astr.Length / 3 - 1)
                        If Astr(j * 3) <> "" Then
                            pguidlist = Split(GetBasicPrice(Astr(j * 3)), "|")
                            ' The category text selects the slot. An unknown material or a
                            ' category with no Case leaves all slots untouched. If two components
                            ' share a category, the later one overwrites the earlier.
                            Select Case pguidlist(1)

                                Case "水泥"
                                    ' Amount = quantity × factor, formatted; the total is price ×
                                    ' that amount. For example, cement at 0.3 × 1.05 = 0.315 with
                                    ' price 400 gives 126.
                                    AMentionList(0) = FormatAmount(Astr(j * 3 + 1) * Val(Astr(j * 3 + 2))) '消耗量
                                    AMentionList(1) = Val(pguidlist(0)) '供应价
                                    AMentionList(2) = Formatprice(Val(pguidlist(0)) * Val(AMentionList(0))) '供应价*消耗量
                                    AMentionList(3) = Val(pguidlist(2))
                                Case "砂"
                                    AMentionList(4) = FormatAmount((Astr(j * 3 + 1) * Val(Astr(j * 3 + 2))))
                                    AMentionList(5) = Val(pguidlist(0))
                                    AMentionList(6) = Formatprice(Val(pguidlist(0)) * Val(AMentionList(4)))
                                    AMentionList(7) = Val(pguidlist(2))
                                Case "碎石", "卵石", "石子"
                                    AMentionList(8) = FormatAmount((Astr(j * 3 + 1) * Val(Astr(j * 3 + 2))))
                                    AMentionList(9) = Val(pguidlist(0))
                                    AMentionList(10) = Formatprice(Val(pguidlist(0)) * Val(AMentionList(8)))
                                    AMentionList(11) = Val(pguidlist(2))
                                Case "水"
                                    AMentionList(12) = FormatAmount((Astr(j * 3 + 1) * Val(Astr(j * 3 + 2))))
                                    AMentionList(13) = Val(pguidlist(0))
                                    AMentionList(14) = Formatprice(Val(pguidlist(0)) * Val(AMentionList(12)))
                                    AMentionList(15) = Val(pguidlist(2))
                                Case "粉煤灰"
                                    AMentionList(16) = FormatAmount((Astr(j * 3 + 1) * Val(Astr(j * 3 + 2))))
                                    AMentionList(17) = Val(pguidlist(0))
                                    AMentionList(18) = Formatprice(Val(pguidlist(0)) * Val(AMentionList(16)))
                                    AMentionList(19) = Val(pguidlist(2))
                                Case "外加剂"
                                    AMentionList(20) = FormatAmount((Astr(j * 3 + 1) * Val(Astr(j * 3 + 2))))
                                    AMentionList(21) = Val(pguidlist(0))
                                    AMentionList(22) = Formatprice(Val(pguidlist(0)) * Val(AMentionList(20)))
                                    AMentionList(23) = Val(pguidlist(2))
                            End Select
                        End If
                    Next


                    If .Cell(i, 1).Tag = "" Then .Cell(i, 1).Tag = System.Guid.NewGuid.ToString.ToUpper

                    strinstnet = "INSERT INTO td_ConcreteAnalysis_Bid (coan_ProjectID,coan_ConcreteID,coan_Idx,coan_Code,coan_Name,coan_Spec,coan_Unit,coan_Grade,coan_Price"
                    strinstnet = strinstnet & ",coan_SNAmount,coan_SNPrice,coan_SNTotal,Coan_SNBCPrice,coan_ShaAmount,coan_ShaPrice,coan_ShaTotal,Coan_ShaBCPrice,coan_ShiAmount,coan_ShiPrice,coan_ShiTotal,Coan_ShiBCPrice"
                    strinstnet = strinstnet & ",coan_ShuiAmount,coan_ShuiPrice,coan_ShuiTotal,Coan_ShuiBCPrice,coan_FMHAmount,coan_FMHPrice,coan_FMHTotal,Coan_FMHBCPrice,coan_WJJAmount,coan_WJJPrice,Coan_WJJBCPrice"
                    strinstnet = strinstnet & ",coan_WJJTotal,coan_CLJC,coan_SHB) values "
                    ' AIndex numbers only the exported mixes, so skipped rows leave no gaps.
                    strinstnet = strinstnet & "('" & ZT_PGuid & "','" & .Cell(i, 1).Tag & "','" & AIndex & "','" & SqlText(.Cell(i, 1).Text) & "'"
                    strinstnet = strinstnet & ",'" & SqlText(.Cell(i, 3).Text & .Cell(i, 4).Text) & "','" & SqlText(.Cell(i, 5).Text) & "', '" & SqlText(.Cell(i, 8).Text) & "','" & SqlText(.Cell(i, 6).Text) & "'," & .Cell(i, 9).Text

                    strinstnet = strinstnet & ",'" & AMentionList(0) & "'," & AMentionList(1) & "," & AMentionList(2) & "," & AMentionList(3)
                    strinstnet = strinstnet & ",'" & AMentionList(4) & "'," & AMentionList(5) & "," & AMentionList(6) & "," & AMentionList(7)
                    strinstnet = strinstnet & ",'" & AMentionList(8) & "'," & AMentionList(9) & "," & AMentionList(10) & "," & AMentionList(11)
                    strinstnet = strinstnet & ",'" & AMentionList(12) & "'," & AMentionList(13) & "," & AMentionList(14) & "," & AMentionList(15)
                    strinstnet = strinstnet & ",'" & AMentionList(16) & "'," & AMentionList(17) & "," & AMentionList(18) & "," & AMentionList(19)
                    ' Slot 23 is written before slot 22 because the admixture columns are listed
                    ' as price, adjustment price, then total.
                    strinstnet = strinstnet & ",'" & AMentionList(20) & "'," & AMentionList(21) & "," & AMentionList(23) & "," & AMentionList(22)

                    strinstnet = strinstnet & "," & .Cell(i, 10).DoubleValue & ",'" & SqlText(.Cell(i, 7).Text) & "')"
                    CNN.Execute(strinstnet)

                    AIndex = AIndex + 1
                End If

            Next
        End With

        Return True

    End Function

    ''' <summary>
    ''' Writes the machinery shift analysis: one row per machine with nonzero usage and a
    ''' consumption list. Each component code in the list selects one of eight fixed groups of
    ''' amount, price and total, and codes outside the eight listed are ignored.
    ''' </summary>
    Public Function OutMachineryAnalysis_Bid() As Boolean

        Dim m_Grid As FlexCell.Grid = FJXK.GRID1
        Dim i, j, k, AIndex As Integer
        Dim V(), Astr() As String
        Dim autoid, AMGuid, AcostGuid, pguidlist(), Amare_cons() As String
        Dim strinstnet As String

        Dim Aguid As System.Guid
        Dim Acontent, pname, ptype As String
        Dim Astart_code, Acode, AType As Integer

        Dim AMentionList(23) As String
        AIndex = 1

        With m_Grid
            For i = 1 To .Rows - 1

                If Not (.Cell(i, 15).DoubleValue = 0) And Not (.Cell(i, 12).Text = "") Then

                    For j = 0 To 23
                        AMentionList(j) = "0"
                    Next


                    Astr = Split(.Cell(i, 12).Text, ",")
                    ' Column 12 holds "code,quantity" pairs. The price comes from the material
                    ' grid via GetBasicPrice, and a code not found there yields price 0.
                    For j = 0 To (Astr.Length / 2 - 1)
                        If Astr(j * 2) <> "" Then
                            pguidlist = Split(GetBasicPrice(Astr(j * 2)), "|")
                            Select Case Astr(j * 2)
                                ' Each listed code has its own three slots. The groups are written
                                ' in slot order, which matches the column groups RG, QY, CY, Dian,
                                ' Feng, Shui, MC and Mei in the INSERT list.
                                Case "C0002" '汽油
                                    AMentionList(0) = Val(Astr(j * 2 + 1)) '消耗量
                                    AMentionList(1) = Val(pguidlist(0)) '供应价
                                    AMentionList(2) = (Val(pguidlist(0)) * Val(Astr(j * 2 + 1))) '供应价*消耗量
                                Case "C0100"
                                    AMentionList(3) = Val(Astr(j * 2 + 1))
                                    AMentionList(4) = Val(pguidlist(0))
                                    AMentionList(5) = (Val(pguidlist(0)) * Val(Astr(j * 2 + 1)))
                                Case "C0101"
                                    AMentionList(6) = Val(Astr(j * 2 + 1))
                                    AMentionList(7) = Val(pguidlist(0))
                                    AMentionList(8) = (Val(pguidlist(0)) * Val(Astr(j * 2 + 1)))
                                Case "C0102"
                                    AMentionList(9) = Val(Astr(j * 2 + 1))
                                    AMentionList(10) = Val(pguidlist(0))
                                    AMentionList(11) = (Val(pguidlist(0)) * Val(Astr(j * 2 + 1)))
                                Case "C0103"
                                    AMentionList(12) = Val(Astr(j * 2 + 1))
                                    AMentionList(13) = Val(pguidlist(0))
                                    AMentionList(14) = (Val(pguidlist(0)) * Val(Astr(j * 2 + 1)))
                                Case "C0104"
                                    AMentionList(15) = Val(Astr(j * 2 + 1))
                                    AMentionList(16) = Val(pguidlist(0))
                                    AMentionList(17) = (Val(pguidlist(0)) * Val(Astr(j * 2 + 1)))
                                Case "C0106"
                                    AMentionList(18) = Val(Astr(j * 2 + 1))
                                    AMentionList(19) = Val(pguidlist(0))
                                    AMentionList(20) = (Val(pguidlist(0)) * Val(Astr(j * 2 + 1)))
                                Case "C0105"
                                    AMentionList(21) = Val(Astr(j * 2 + 1))
                                    AMentionList(22) = Val(pguidlist(0))
                                    AMentionList(23) = (Val(pguidlist(0)) * Val(Astr(j * 2 + 1)))
                            End Select
                        End If
                    Next


                    If .Cell(i, 1).Tag = "" Then .Cell(i, 1).Tag = System.Guid.NewGuid.ToString.ToUpper

                    strinstnet = "INSERT INTO td_MachineryAnalysis_Bid(maan_ProjectID,maan_MachineryID,maan_Idx,maan_Code,maan_Name,maan_Spec,maan_Unit,maan_Price,maan_FirPrice,maan_SecPrice"
                    strinstnet = strinstnet & ",maan_RGAmount,maan_RGPrice,maan_RGTotal,maan_QYAmount,maan_QYPrice,maan_QYTotal,maan_CYAmount,maan_CYPrice"
                    strinstnet = strinstnet & ",maan_CYTotal,maan_DianAmount,maan_DianPrice,maan_DianTotal,maan_FengAmount,maan_FengPrice,maan_FengTotal,maan_ShuiAmount"
                    strinstnet = strinstnet & ",maan_ShuiPrice,maan_ShuiTotal,maan_MCAmount,maan_MCPrice,maan_MCTotal,maan_MeiAmount,maan_MeiPrice,maan_MeiTotal,maan_JXJC) values "
                    strinstnet = strinstnet & "('" & ZT_PGuid & "','" & .Cell(i, 1).Tag & "'," & AIndex
                    strinstnet = strinstnet & ",'" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    ' Column 5 text is inserted unquoted as the price, so it must be numeric text.
                    ' The two further prices come from columns 9 and 10.
                    strinstnet = strinstnet & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "'," & .Cell(i, 5).Text & "," & .Cell(i, 9).DoubleValue & "," & .Cell(i, 10).DoubleValue
                    strinstnet = strinstnet & ",'" & AMentionList(0) & "'," & AMentionList(1) & "," & AMentionList(2)
                    strinstnet = strinstnet & ",'" & AMentionList(3) & "'," & AMentionList(4) & "," & AMentionList(5)
                    strinstnet = strinstnet & ",'" & AMentionList(6) & "'," & AMentionList(7) & "," & AMentionList(8)
                    strinstnet = strinstnet & ",'" & AMentionList(9) & "'," & AMentionList(10) & "," & AMentionList(11)
                    strinstnet = strinstnet & ",'" & AMentionList(12) & "'," & AMentionList(13) & "," & AMentionList(14)
                    strinstnet = strinstnet & ",'" & AMentionList(15) & "'," & AMentionList(16) & "," & AMentionList(17)
                    strinstnet = strinstnet & ",'" & AMentionList(18) & "'," & AMentionList(19) & "," & AMentionList(20)
                    strinstnet = strinstnet & ",'" & AMentionList(21) & "'," & AMentionList(22) & "," & AMentionList(23)

                    strinstnet = strinstnet & "," & .Cell(i, 6).DoubleValue & ")"
                    CNN.Execute(strinstnet)

                    AIndex = AIndex + 1
                End If

            Next
        End With

        Return True


    End Function

    ''' <summary>
    ''' Doubles every single quote so text can sit inside a '...' SQL literal. For example, a'b
    ''' becomes a''b. Every user-entered text value in the INSERTs above passes through here.
    ''' </summary>
    Private Function SqlText(ByVal s As String) As String
        '单引号转义
        Return Replace(s, "'", "''")
    End Function

End Class
