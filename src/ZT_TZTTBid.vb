' Exports the open cost estimate to a bid database file. A template database is copied to a
' temporary path and filled through INSERT statements built from the estimate grids; the result is
' then copied to the file the user named. Button_Click drives the run, calling the Out* exporters
' in a fixed order and updating the label and progress bar on Tenderfrm. Every INSERT carries the
' project GUID ZT_PGuid, and rows of FXMQD.GridM are linked through GUIDs in column 1's Tag, which
' earlier exporters assign and later ones read back. Column 21's Tag marks section rows, column
' 5's Tag holds tree depth, and m_Root node n stands for grid row n - 1.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports ADODB
Imports FlexCell
Imports System.windows.forms.Containercontrol

''' <summary>
''' Reads the shared grids FXMQD.GridM, FCLK.GRID1, FJXK.GRID1 and FHNTK.BG_HNT and writes through
''' the shared connection CNN, which connectdatebase is called to open and Closeconnectdatebase to
''' close.
''' </summary>
Public Class ZT_TZTTBid
    ''' <summary>
    ''' Outcome flag for one export run: Button_Click sets it to True before exporting, and within
    ''' this class only OutBidInfo clears it. Clearing it does not stop the later exporters; it only
    ''' switches the final message to failure.
    ''' </summary>
    Dim mysuccess As Boolean
    Dim myDataAdapter As OleDb.OleDbDataAdapter
    Dim myDataSet As DataSet
    Dim intTopRow, intCurrentCol As Integer

    ''' <summary>
    ''' Returns the first GridM row, counting from row 0, whose column-21 Tag equals Asign, or -1
    ''' when none does. Matching is exact string equality, so asking for "1" never returns a row
    ''' tagged "11".
    ''' </summary>
    Function GetPositionBySign(ByVal Asign As String) As Integer
        Dim i As Integer
        With FXMQD.GridM
            For i = 0 To .Rows - 1
                If .Cell(i, 21).Tag = Asign Then Return i
            Next
        End With
        Return -1
    End Function

    ''' <summary>
    ''' Runs one full export. The project GUID must exist before any INSERT, and the template must
    ''' be copied and the connection opened before the exporters run. OutManageNode and the node
    ''' exporters must precede the later tables because they assign the row GUIDs those tables refer
    ''' to. An exception from any step inside the Try closes the connection, deletes the temporary
    ''' database and is rethrown, so no target file is written.
    ''' </summary>
    Sub Button_Click()

        Dim tFilename As String
        Dim Atree As Node
        tFilename = Tenderfrm.TextBox1.Text
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        ' A blank file name puts the focus back on the text box and ends the run before any file
        ' or database is touched.
        If Trim(tFilename) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        Jllevel()
        ' A GUID is generated only when ZT_PGuid is empty, so repeated exports in one session
        ' reuse the same project id in every table.
        If ZT_PGuid = "" Then ZT_PGuid = System.GUID.NewGuid().ToString().ToUpper()

        ' An existing file at the target path is deleted before exporting starts, so a run that
        ' later throws leaves no file at that path.
        If My.Computer.FileSystem.FileExists(tFilename) = True Then My.Computer.FileSystem.DeleteFile(tFilename)

        Me.mysuccess = True
        initPath()
        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' The template ZT_MbPath is copied over ZT_TempPath, and every INSERT below goes into that
        ' temporary copy, not into the template.
        FileCopy(ZT_MbPath, ZT_TempPath)
        connectdatebase()
        ' Everything from here to UpdateBidFile shares one Try; the Catch below turns any failure
        ' into cleanup plus a rethrow.
        Try
        '**************************************************************************************
        '********** 项目划分
        '**************************************************************************************
        Tenderfrm.Label2.Text = "正在导出项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 15
        '==========================
        OutProject()
        OutVerInfo()
        ' CLCXJS.Jsdjhejzj, CompelseBasic and CLSJCL.qddjfxb run between the header tables and the
        ' node tables; nothing here reads a value back from them.
        CLCXJS.Jsdjhejzj()
        CompelseBasic()

        CLSJCL.qddjfxb()

        ' OutManageNode runs before every node exporter because it gives each bill section row a
        ' GUID in column 1, which OutBudgetNode, OutCostSum and the analysis exporters then use as
        ' the management node id.
        OutManageNode()
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."
        Dim ii As Integer
        ' A section is exported only when its row exists; for a missing sign GetPositionBySign
        ' returns -1 and that section's rows are not written.
        ii = GetPositionBySign("1")
        If ii <> -1 Then OutBudgetNode(ii)

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 20
        '==========================
        ii = GetPositionBySign("2")
        If ii <> -1 Then OutBudgetNode(ii)


        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 25
        '==========================
        ii = GetPositionBySign("11")
        If ii <> -1 Then OutBudgetNode(ii)

        Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 30
        '==========================
        ii = GetPositionBySign("4")
        ' Section "4" goes through OutMeasuresNode and section "5" through OutOtherNode, since
        ' their tables have different columns from td_BudgetNode_Bid.
        If ii <> -1 Then OutMeasuresNode(ii)



        Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 35
        '==========================
        ii = GetPositionBySign("5")
        If ii <> -1 Then OutOtherNode(ii)
        '招标指定分析费用项表
        Tenderfrm.Label2.Text = "正在导出招标指定分析费用项表"
        Tenderfrm.ProgressBar1.Value = 35
        '==========================
        OutOtherCost()
        ' OutOtherCost has just run and written the tax line; the provisional-price materials
        ' follow.
        Tenderfrm.Label2.Text = "正在导出招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 40
        OutBasicList()

        Tenderfrm.Label2.Text = "正在导出工程造价汇总表..."
        Tenderfrm.ProgressBar1.Value = 45
        '==========================
        OutCostSum()

        ' OutBidInfo is the step that can clear mysuccess (empty write date); the exporters after
        ' it still run, and the file is still copied before the failure message.
        Tenderfrm.Label2.Text = "正在导出投标信息表 ..."
        Tenderfrm.ProgressBar1.Value = 50
        '==========================
        OutBidInfo()
        '**************************************************************************************
        '********** 工料机汇总表
        '**************************************************************************************
        Tenderfrm.Label2.Text = "正在导出工料机汇总表 ..."
        Tenderfrm.ProgressBar1.Value = 55
        '===========================
        OutBasicListFX_Bid()
        Tenderfrm.Label2.Text = "正在导出清单工料机分析表 ..."
        Tenderfrm.ProgressBar1.Value = 60
        OutBudgetBasicList_Bid()
        '*************************************************************************************
        '********** 清单套价分析表
        '***************************************************************************************
        Tenderfrm.Label2.Text = "正在导出清单套价分析表 ..."
        Tenderfrm.ProgressBar1.Value = 70
        '=========================
        OutBudgetCalc_Bid()

        Tenderfrm.Label2.Text = "正在导出单价分析表 ..."
        Tenderfrm.ProgressBar1.Value = 75
        OutPriceAnalysis_Bid()

        Tenderfrm.Label2.Text = "正在导出混凝土配合比分析表 ..."
        Tenderfrm.ProgressBar1.Value = 85
        '==========================
        OutConcreteAnalysis_Bid()
        Tenderfrm.Label2.Text = "正在导出施工机械台班分析表 ..."
        Tenderfrm.ProgressBar1.Value = 90
        OutMachineryAnalysis_Bid()
        ' UpdateBidFile is the last database write inside the Try.
        UpdateBidFile()
        Tenderfrm.ProgressBar1.Value = 95
        Catch
            ' Cleanup on failure closes the connection first, then removes the temporary database
            ' if present; Throw without an argument rethrows the original exception unchanged.
            Closeconnectdatebase()
            If My.Computer.FileSystem.FileExists(ZT_TempPath) Then My.Computer.FileSystem.DeleteFile(ZT_TempPath)
            Throw
        End Try

        Closeconnectdatebase()

        ' The temporary database is copied to the target before mysuccess is checked, so a file is
        ' written in both outcomes. On the failure branch the temporary copy stays in place and
        ' the form stays open.
        FileCopy(ZT_TempPath, tFilename)
        Tenderfrm.ProgressBar1.Value = 100
        If Me.mysuccess = True Then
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
    '*************************************************************************************
    '* 函数名称：OutProject
    '* 功能说明：导出项目划分表
    '* 参数说明：无
    '* 返 回 值：无
    '*************************************************************************************
    Function OutProject() As Boolean
        Dim sSql As String
        ' One project row per run, keyed by ZT_PGuid. The name is read with
        ' GetPValuebyCode("GCMC") and quoted through SqlText, and proj_Type is the fixed value 2.
        sSql = "INSERT INTO  td_Project  (proj_ProjectID,proj_Name,proj_Type) values ("
        sSql = sSql & "'" & ZT_PGuid & "','" & SqlText(GetPValuebyCode("GCMC")) & "',2)"
        CNN.Execute(sSql)
        Return True
    End Function
    ''' <summary>
    ''' Writes one version row with ZT_AreaID and the fixed values 5 and 1; ZT_AreaID is
    ''' concatenated unquoted, so it must render as a numeric literal.
    ''' </summary>
    Function OutVerInfo() As Boolean
        Dim sSql As String
        sSql = "INSERT INTO  td_VerInfo (vein_ProjectID,vein_AreaID,vein_Budget,vein_Struct) values ("
        sSql = sSql & "'" & ZT_PGuid & "'," & ZT_AreaID & "," & 5 & "," & 1 & ")"
        CNN.Execute(sSql)
        Return True
    End Function
    ''' <summary>
    ''' GetValueList fills the four strings, which start empty. The UPDATE then rewrites td_BidInfo
    ''' with them, the project GUID and NetDog.dogCode as text. It has no WHERE clause, so it
    ''' changes every row in that table.
    ''' </summary>
    Function UpdateBidinfo() As Boolean
        Dim tstime, tsname, tscomp, tswrite As String
        Dim tsSql As String
        tstime = ""
        tsname = ""
        tscomp = ""
        tswrite = ""
        GetValueList(tstime, tsname, tscomp, tswrite)
        tsSql = "update  td_BidInfo  set biin_ProjectID='" & ZT_PGuid & "',biin_Name='" & SqlText(tsname) & "'"
        tsSql = tsSql & ",biin_Corporate='" & SqlText(tscomp) & "',biin_Writer='" & SqlText(tswrite) & "'"
        tsSql = tsSql & ",biin_WriteDate='" & SqlText(tstime) & "',biin_bugdtdogid='" & NetDog.dogCode.ToString() & "'"
        CNN.Execute(tsSql)
        Return True
    End Function
    ''' <summary>
    ''' Stores the project name, passed through EncryptStr and then SqlText, in BidFile.FileSource.
    ''' With no WHERE clause every BidFile row receives the value.
    ''' </summary>
    Function UpdateBidFile() As Boolean
        Dim tsSql, tscname As String

        tscname = GetPValuebyCode("GCMC")
        tsSql = "update BidFile set FileSource='" & SqlText(EncryptStr(tscname)) & "'"

        CNN.Execute(tsSql)
        Return True
    End Function

    ''' <summary>
    ''' Writes the management tree. A whole-project root uses the fixed nil GUID and index code 001,
    ''' and a unit node with row 1's column-1 Tag and code 001001 sits under it. Below that comes
    ''' one node per bill section row ("1", "2", "11") in grid order. Each node's total is its row's
    ''' columns 17 plus 18. Section rows lacking a GUID get one here, kept in the grid for later
    ''' exporters.
    ''' </summary>
    Function OutManageNode() As Boolean

        Dim tsSql, tsGuid, tsJsGuid As String
        Dim j As Integer

        tsJsGuid = FXMQD.GridM.Cell(1, 1).Tag
        ' The other exporters assume CNN is open; this one calls connectdatebase first if the
        ' connection is closed.
        If CNN.State = ConnectionState.Closed Then connectdatebase()
        tsSql = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        tsSql = tsSql & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
        tsSql = tsSql & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000','','001','','整体工程',0,0,0,0,1,1,"
        ' VB evaluates + before &, so the two totals are added before being joined: 100 and 20.5
        ' become 120.5 in the SQL, not the text 10020.5.
        tsSql = tsSql & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ")"
        CNN.Execute(tsSql)

        tsSql = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        tsSql = tsSql & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
        tsSql = tsSql & "('" & ZT_PGuid & "','" & tsJsGuid & "','00000000-0000-0000-0000-000000000000','001001','','单位工程',1,1,0,0,0,0,"
        tsSql = tsSql & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ")"
        CNN.Execute(tsSql)

        ' j counts only the section rows that pass the test below. With sections 1, 2 and 11
        ' present, their codes are 1, 2, 3 and their index codes GetTreedxIndex("001001", 1) to
        ' GetTreedxIndex("001001", 3), whatever rows lie between them.
        j = 1
        With FXMQD.GridM
            For i = 2 To .Rows - 1
                ' The section sign itself becomes mano_SpecType and is written unquoted, which
                ' works because the three signs tested here are numeric.
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.GUID.NewGuid().ToString().ToUpper()
                    End If
                    tsGuid = .Cell(i, 1).Tag
                    tsSql = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
                    tsSql = tsSql & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
                    tsSql = tsSql & "('" & ZT_PGuid & "','" & tsGuid & "','" & tsJsGuid & "','" & GetTreedxIndex("001001", j) & "'," & j
                    tsSql = tsSql & ",'" & SqlText(.Cell(i, 6).Text) & "',2,0," & .Cell(i, 21).Tag & ",1,0,0,"
                    tsSql = tsSql & FXMQD.GridM.Cell(i, 17).DoubleValue + FXMQD.GridM.Cell(i, 18).DoubleValue & ")"
                    CNN.Execute(tsSql)
                    j = j + 1
                End If
            Next
        End With
        Return True
    End Function
    ''' <summary>
    ''' Exports one bill section and the rows that follow it to td_BudgetNode_Bid as a tree. Each
    ''' row takes its depth from column 5's Tag and its parent from the latest row one level up.
    ''' level(d) holds the next sibling ordinal at depth d, while tsGuid(d) and tsdxIndex(d) hold
    ''' the id and index code of the latest row at depth d. Index d - 1 is read, so no child may
    ''' have depth 0, and the arrays end at index 20.
    ''' </summary>
    Function OutBudgetNode(ByVal AIndex As Integer) As Boolean
        Dim level(20) As Integer
        Dim i, j, ii As Integer
        Dim tsGuid() As String
        Dim tsdxIndex() As String
        Dim tsParentGuid As String
        Dim tsMGuid, JsGuid, tspos As String
        Dim tsSql As String
        Dim tsdouble, tsyongliang, tsqingdan, tsqingdanhj, tsTotal As Double
        Dim tstype, tsxuhao As Integer
        Dim night, tsnextlevel, tszd As Integer
        ReDim tsGuid(20)
        ReDim tsdxIndex(20)
        For i = 0 To 19
            level(i) = 1
        Next
        With FXMQD.GridM
            JsGuid = FXMQD.GridM.Cell(1, 1).Tag
            ' The section's GUID, assigned by OutManageNode, becomes buno_ManageNodeID for every
            ' row written here.
            tsMGuid = FXMQD.GridM.Cell(AIndex, 1).Tag
            If Trim(.Cell(AIndex, 48).Text) = "1" Then
                tstype = 1 '建筑
            Else
                tstype = 0 '设备
            End If
            tsSql = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
            tsSql = tsSql & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder,"
            tsSql = tsSql & "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,Buno_PriceTag) values "
            ' The section root has the nil GUID as id, an empty parent, index code 001, amount
            ' text '1', type 0 and both hyder fields 0; column 33's Tag goes into Buno_PriceTag
            ' without SqlText.
            tsSql = tsSql & "('" & ZT_PGuid & "','" & tsMGuid & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) & "','" & SqlText(.Cell(AIndex, 10).Text) & "','1',0,0,0"
            tsSql = tsSql & "," & .Cell(AIndex, 15).DoubleValue & "," & .Cell(AIndex, 16).DoubleValue
            tsSql = tsSql & "," & .Cell(AIndex, 17).DoubleValue & "," & .Cell(AIndex, 18).DoubleValue & ",1,'" & SqlText(.Cell(AIndex, 20).Text) & "','" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text) & "','" & SqlText(.Cell(AIndex, 5).Text) & "','" & .Cell(AIndex, 33).Tag & "')"

            CNN.Execute(tsSql)

            ' Seeds the tree at the section's own depth; the first child level reads this nil id
            ' as its parent and 001 as its index prefix.
            j = Int(.Cell(AIndex, 5).Tag)
            tsGuid(j) = "00000000-0000-0000-0000-000000000000"
            tsdxIndex(j) = "001"
            ' Walks as many rows after AIndex as m_Root reports in ChildrenCount for the section's
            ' node, so the section's rows must follow it contiguously. Example, section at depth 1
            ' and every child written, child depths 2, 3, 3, 2: the ordinals are 1, 1, 2, 2.
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                night = -1
                tsnextlevel = Int(.Cell(i + AIndex, 5).Tag)
                ' Stepping back up the tree resets the ordinals of deeper levels to 1, so the next
                ' branch numbers its children from 1 again.
                If (j > tsnextlevel) Then
                    For ii = tsnextlevel + 1 To 19
                        level(ii) = 1
                    Next ii
                End If
                If Trim(.Cell(i + AIndex, 48).Text) = "1" Then
                    tstype = 1 '建筑
                Else
                    tstype = 0 '设备
                End If
                j = Int(.Cell(i + AIndex, 5).Tag)
                tsxuhao = level(j)
                ' A missing GUID is created and kept in column 1's Tag; OutBudgetBasicList_Bid and
                ' OutBudgetCalc_Bid later use it as the bill id.
                If .Cell(i + AIndex, 1).Tag = "" Then
                    .Cell(i + AIndex, 1).Tag = System.GUID.NewGuid().ToString().ToUpper()
                End If
                ' The id and index code at this depth are updated for every row, written or not,
                ' so a skipped row still becomes the parent id of the rows below it.
                tsGuid(j) = .Cell(i + AIndex, 1).Tag
                tsdxIndex(j) = GetTreedxIndex(tsdxIndex(j - 1), tsxuhao)
                ' night picks the node type. It is 1 for a row with a number and a name but no
                ' amount, and 2 for a row with an amount whose column-23 text DEMC rejects. Any
                ' other row keeps -1 and is not written.
                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text = "" Then
                    night = 1
                ElseIf .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text <> "" And DEMC(.Cell(i + AIndex, 23).Text) = False Then
                    night = 2
                End If
                If night <> -1 Then
                    tsyongliang = 0
                    tsqingdanhj = 0
                    ' The ordinal at this depth advances only for written rows, so skipped rows
                    ' leave no gaps in the numbering of their siblings.
                    level(j) = tsxuhao + 1
                    ' An empty or zero amount is exported as 1; the amount goes into the SQL as
                    ' quoted text.
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        tsdouble = 1
                    Else
                        tsdouble = .Cell(i + AIndex, 12).DoubleValue
                    End If
                    If .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        tszd = 1
                    Else
                        tszd = 0
                    End If
                    ' Column 17's Tag is a comma list. Its first item goes to BidPriceHyder when
                    ' there are at least two items, its third to EquPriceHyder when there are at
                    ' least four. Example: "12.5,a,300,b" gives 12.5 and 300, while "12.5,a,300"
                    ' gives 12.5 and 0.
                    If .Cell(i + AIndex, 17).Tag.Split(","c).Length > 1 Then
                        tsyongliang = Val(.Cell(i + AIndex, 17).Tag.Split(","c).GetValue(0))
                    End If
                    If .Cell(i + AIndex, 17).Tag.Split(","c).Length > 3 Then
                        tsqingdanhj = Val(.Cell(i + AIndex, 17).Tag.Split(","c).GetValue(2))
                    End If
                    tsSql = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                    tsSql = tsSql & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder, "
                    tsSql = tsSql & "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,Buno_PriceTag) values "
                    tsSql = tsSql & "('" & ZT_PGuid & "','" & tsMGuid & "','" & .Cell(i + AIndex, 1).Tag & "','" & tsGuid(j - 1) & "','" & tsdxIndex(j) & "','" & _
                            SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text) & "','" & _
                            SqlText(.Cell(i + AIndex, 10).Text) & "','" & tsdouble & "'," & night
                    tsSql = tsSql & "," & tsyongliang & "," & tsqingdanhj
                    ' For provisional-price items a blank price or total cell is written as SQL
                    ' null instead of 0. Comparing a String with Nothing in VB is true for an
                    ' empty string, so these tests catch blank cells.
                    If .Cell(i + AIndex, 15).Text = Nothing And .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        tsSql = tsSql & ",null"
                    Else
                        tsSql = tsSql & "," & .Cell(i + AIndex, 15).DoubleValue
                    End If
                    If .Cell(i + AIndex, 16).Text = Nothing And .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        tsSql = tsSql & ",null"
                    Else
                        tsSql = tsSql & "," & .Cell(i + AIndex, 16).DoubleValue
                    End If
                    If .Cell(i + AIndex, 17).Text = Nothing And .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        tsSql = tsSql & ",null"
                    Else
                        tsSql = tsSql & "," & .Cell(i + AIndex, 17).DoubleValue
                    End If
                    If .Cell(i + AIndex, 18).Text = Nothing And .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        tsSql = tsSql & ",null"
                    Else
                        tsSql = tsSql & "," & .Cell(i + AIndex, 18).DoubleValue
                    End If
                    tsSql = tsSql & ",1,'" & SqlText(.Cell(i + AIndex, 20).Text) & "','" & SqlText(.Cell(i + AIndex, 19).Text) & "','" & _
                            SqlText(.Cell(i + AIndex, 7).Text) & "','" & SqlText(.Cell(i + AIndex, 5).Text) & "','" & .Cell(i + AIndex, 33).Tag & "')"

                    CNN.Execute(tsSql)
                End If
            Next i
        End With

        Return True

    End Function
    ''' <summary>
    ''' Exports the section at AIndex to td_MeasuresNode_Bid with the same depth, ordinal and parent
    ''' bookkeeping as OutBudgetNode. Every row's management node id is the nil GUID, and the root
    ''' has type 1. A child is written when its column-20 Tag is "1", whatever night says.
    ''' </summary>
    Function OutMeasuresNode(ByVal AIndex As Integer) As Boolean
        Dim level(20) As Integer
        Dim i, j, ii As Integer
        Dim tsGuid() As String
        Dim tsdxIndex() As String
        Dim tsParentGuid As String
        Dim tsSql As String
        Dim tsdouble, tsyongliang, tsqingdanhj, tsTotal As Double
        Dim tstype, tsxuhao As Integer
        Dim night, tsnextlevel As Integer
        ReDim tsGuid(20)
        ReDim tsdxIndex(20)
        For i = 0 To 19
            level(i) = 1
        Next
        With FXMQD.GridM
            ' tsParentGuid is the management node id written into each row, not the tree parent;
            ' tree parents come from tsGuid.
            tsParentGuid = "00000000-0000-0000-0000-000000000000"
            tsSql = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
            tsSql = tsSql & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source,meno_JobContent,meno_JobIdentity,meno_Code) values "
            tsSql = tsSql & "('" & ZT_PGuid & "','" & tsParentGuid & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) & "'"
            ' Root values: unit from column 10, amount text '1', type 1, memo column 20, price
            ' column 15, total column 17, hyder 0, source 1, then columns 19, 7 and 5.
            tsSql = tsSql & ",'" & SqlText(.Cell(AIndex, 10).Text) & "','1',1,'" & SqlText(.Cell(AIndex, 20).Text) & "'," & .Cell(AIndex, 15).DoubleValue & "," & .Cell(AIndex, 17).DoubleValue & ",0,1,'" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text) & "','" & SqlText(.Cell(AIndex, 5).Text) & "')"

            CNN.Execute(tsSql)

            j = Int(.Cell(AIndex, 5).Tag)
            tsGuid(j) = "00000000-0000-0000-0000-000000000000"
            tsdxIndex(j) = "001"
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                ' night starts at 0 here rather than -1 because it no longer decides whether a row
                ' is written, so a written row can carry type 0.
                night = 0
                tsnextlevel = Int(.Cell(i + AIndex, 5).Tag)
                If j > tsnextlevel Then
                    For ii = tsnextlevel + 1 To 19
                        level(ii) = 1
                    Next ii
                End If
                j = Int(.Cell(i + AIndex, 5).Tag)

                tsxuhao = level(j)
                If .Cell(i + AIndex, 1).Tag = "" Then
                    .Cell(i + AIndex, 1).Tag = System.GUID.NewGuid().ToString().ToUpper()
                End If
                tsGuid(j) = .Cell(i + AIndex, 1).Tag
                tsdxIndex(j) = GetTreedxIndex(tsdxIndex(j - 1), tsxuhao)
                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text = "" Then
                    night = 1
                ElseIf .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text <> "" And DEMC(.Cell(i + AIndex, 23).Text) = False Then
                    night = 2
                End If
                ' Only rows flagged "1" in column 20's Tag are written, and only they advance the
                ' ordinal at their depth.
                If Trim(.Cell(i + AIndex, 20).Tag) = "1" Then
                    '预算明细项目
                    tsyongliang = 0
                    level(j) = tsxuhao + 1
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        tsdouble = 1
                    Else
                        tsdouble = .Cell(i + AIndex, 12).DoubleValue
                    End If
                    If .Cell(i + AIndex, 17).Tag.Split(","c).Length > 1 Then
                        tsyongliang = Val(.Cell(i + AIndex, 17).Tag.Split(","c).GetValue(0))
                    End If
                    tsSql = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                    tsSql = tsSql & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source,meno_JobContent,meno_JobIdentity,meno_Code) values "
                    tsSql = tsSql & "('" & ZT_PGuid & "','" & tsParentGuid & "','" & .Cell(i + AIndex, 1).Tag & "','" & tsGuid(j - 1) & "','" & tsdxIndex(j) & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text) & "'"
                    tsSql = tsSql & ",'" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & tsdouble & "'," & night & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'"
                    ' Price and total come from columns 15 and 17; meno_BidPriceHyder is the first
                    ' item of column 17's Tag when that list has more than one item, otherwise 0.
                    tsSql = tsSql & "," & .Cell(i + AIndex, 15).DoubleValue & "," & .Cell(i + AIndex, 17).DoubleValue & "," & tsyongliang & ",1,'" & SqlText(.Cell(i + AIndex, 19).Text) & "','" & SqlText(.Cell(i + AIndex, 7).Text) & "','" & SqlText(.Cell(i + AIndex, 5).Text) & "')"

                    CNN.Execute(tsSql)

                End If
            Next i
        End With

        Return True

    End Function
    ''' <summary>
    ''' Exports the section at AIndex to td_OtherNode_Bid. The section row goes first with its own
    ''' GUID and index code 001001, then rows flagged "1" in column 20's Tag follow as its
    ''' descendants. A root named 根 comes last, carrying the section total, with the nil GUID that
    ''' the section row names as its parent. Ordinals and parents are tracked as in OutBudgetNode.
    ''' </summary>
    Function OutOtherNode(ByVal AIndex As Integer) As Boolean
        Dim level(20) As Integer
        Dim i, j, ii As Integer
        Dim tsGuid() As String
        Dim tsdxIndex() As String
        Dim tsParentGuid As String
        Dim tsSql As String
        Dim tsdouble As Double
        Dim tstype, tsxuhao As Integer
        Dim night, tsnextlevel, tspos1 As Integer
        Dim tszj, tsprice As Double
        ReDim tsGuid(20)
        ReDim tsdxIndex(20)
        For i = 0 To 19
            level(i) = 1
        Next
        With FXMQD.GridM
            tsParentGuid = "00000000-0000-0000-0000-000000000000"

            ' This section row gets a GUID if it lacks one, because that GUID is the parent id of
            ' the first child level below.
            If .Cell(AIndex, 1).Tag = "" Then
                .Cell(AIndex, 1).Tag = System.GUID.NewGuid().ToString().ToUpper()
            End If
            ' The section total is kept for the root row written after the loop.
            tszj = .Cell(AIndex, 17).DoubleValue
            tsSql = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            tsSql = tsSql & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source,otno_PaySign) values "
            tsSql = tsSql & "('" & ZT_PGuid & "','" & tsParentGuid & "','" & .Cell(AIndex, 1).Tag & "','00000000-0000-0000-0000-000000000000','001001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) & "'"
            tsSql = tsSql & ",'" & SqlText(.Cell(AIndex, 10).Text) & "','1'," & .Cell(AIndex, 15).DoubleValue & "," & .Cell(AIndex, 17).DoubleValue & ",'" & SqlText(.Cell(AIndex, 20).Text) & "',5,1,2)"

            CNN.Execute(tsSql)

            j = Int(.Cell(AIndex, 5).Tag)
            ' Children of the section take its GUID as parent and 001001 as the prefix of their
            ' index codes.
            tsGuid(j) = .Cell(AIndex, 1).Tag
            tsdxIndex(j) = "001001"
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount

                tsnextlevel = Int(.Cell(i + AIndex, 5).Tag)
                If j > tsnextlevel Then
                    For ii = tsnextlevel + 1 To 19
                        level(ii) = 1
                    Next ii
                End If
                j = Int(.Cell(i + AIndex, 5).Tag)

                tsxuhao = level(j)
                If .Cell(i + AIndex, 1).Tag = "" Then
                    .Cell(i + AIndex, 1).Tag = System.GUID.NewGuid().ToString().ToUpper()
                End If
                tsGuid(j) = .Cell(i + AIndex, 1).Tag
                tsdxIndex(j) = GetTreedxIndex(tsdxIndex(j - 1), tsxuhao)
                If Trim(.Cell(i + AIndex, 20).Tag) = "1" Then
                    '预算明细项目
                    level(j) = tsxuhao + 1
                    ' With no amount, a row is written as amount 1 at a price equal to its
                    ' column-17 total; otherwise amount and price come from columns 12 and 15.
                    ' Example: empty amount with total 5000 gives 1 and 5000; amount 4 with price
                    ' 250 gives 4 and 250. The total is read from column 17 in both cases.
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        tsdouble = 1
                        tsprice = .Cell(i + AIndex, 17).DoubleValue
                    Else
                        tsdouble = .Cell(i + AIndex, 12).DoubleValue
                        tsprice = .Cell(i + AIndex, 15).DoubleValue
                    End If
                    ' otno_Type takes column 21's Tag. Assigning it to an Integer converts it
                    ' implicitly, so a written row needs a numeric tag there.
                    tspos1 = .Cell(i + AIndex, 21).Tag
                    tsSql = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                    ' This column list orders otno_Type, otno_PaySign, otno_Source, unlike the
                    ' section insert, and the values follow it, so both inserts give Source 1 and
                    ' PaySign 2.
                    tsSql = tsSql & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_PaySign,otno_Source) values "
                    tsSql = tsSql & "('" & ZT_PGuid & "','" & tsParentGuid & "','" & .Cell(i + AIndex, 1).Tag & "','" & tsGuid(j - 1) & "','" & tsdxIndex(j) & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','" & SqlText(.Cell(i + AIndex, 6).Text) & "'"
                    tsSql = tsSql & ",'" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & tsdouble & "'," & tsprice
                    tsSql = tsSql & "," & .Cell(i + AIndex, 17).DoubleValue & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & tspos1 & ",2,1)"

                    CNN.Execute(tsSql)
                End If
            Next i

            ' The root row has an empty parent, code 'qt', amount text '1', and price and total
            ' both equal to the section total; its PaySign is 0.
            tsSql = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            tsSql = tsSql & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source,otno_PaySign) values "
            tsSql = tsSql & "('" & ZT_PGuid & "','" & tsParentGuid & "','00000000-0000-0000-0000-000000000000','','001','根','qt'"
            tsSql = tsSql & ",'根','1'," & tszj & "," & tszj & ",'',0,1,0)"

            CNN.Execute(tsSql)

        End With

        Return True

    End Function
    ''' <summary>
    ''' Writes a single tax line. GetValueListEx fills five strings, of which only night (default
    ''' "0") is used, as both formula and total. The id and management node are the nil GUID, the
    ''' index code is the literal ' 005' and the cost type is 5.
    ''' </summary>
    Function OutOtherCost() As Boolean
        Dim tsSql As String
        Dim tsYt, tsRgf, tsDjfl, tsje As String
        Dim night As String
        Dim tsGUid As String

        tsYt = ""
        tsRgf = ""
        tsDjfl = ""
        tsje = ""
        night = "0"

        tsGUid = "00000000-0000-0000-0000-000000000000"
        GetValueListEx(tsYt, tsRgf, tsDjfl, tsje, night)

        tsSql = "INSERT INTO  td_OtherCost_Bid (otco_ProjectID,otco_ManageNodeID,otco_OtherCostID,otco_IdxCode,otco_Idx,otco_Name,otco_CostType,otco_Formula,otco_Total) values ("
        tsSql = tsSql & "'" & ZT_PGuid & "','" & tsGUid & "','" & tsGUid & "'"
        tsSql = tsSql & ",' 005', 1,'税金'"
        tsSql = tsSql & ",'5','" & night & "','" & night & "')"
        CNN.Execute(tsSql)
        Return True
    End Function

    ''' <summary>
    ''' Writes each FCLK.GRID1 row whose provisional-material column reads 暂定价材料 to
    ''' td_BasicList_Bid. Named columns are found through GRID_COL, and the others by index: 1 code,
    ''' 2 name, 3 spec, 4 unit, 7 PriceHyder, 8 price. bali_State is the constant 2 held in i,
    ''' bali_IsBudget is 0, and the id is the text of the 招标材料GUID column.
    ''' </summary>
    Function OutBasicList() As Boolean
        Dim i As Integer
        Dim rw As Integer
        Dim tsGuid As String
        Dim tsSql As String
        Dim night As Integer
        Dim tsTag As String
        With FCLK.GRID1
            i = 2

            For rw = 1 To .Rows - 1
                If .Cell(rw, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    ' GetBasictypeByCode maps the material code to the number stored in bali_Type.
                    night = GetBasictypeByCode(.Cell(rw, 1).Text)
                    tsSql = "INSERT INTO td_BasicList_Bid (bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                    tsSql = tsSql & ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values "

                    tsSql = tsSql & "('" & ZT_PGuid & "','" & .Cell(rw, GRID_COL("招标材料GUID")).Text
                    tsSql = tsSql & "','" & SqlText(.Cell(rw, 1).Text) & "','" & SqlText(.Cell(rw, 2).Text)
                    tsSql = tsSql & "','" & SqlText(.Cell(rw, 3).Text) & "','" & SqlText(.Cell(rw, 4).Text)
                    ' The usage is written inside quotes while price, type and state are bare
                    ' numbers.
                    tsSql = tsSql & "', '" & .Cell(rw, GRID_COL("用量")).DoubleValue
                    tsSql = tsSql & "'," & .Cell(rw, 8).DoubleValue & "," & night & "," & i
                    tsSql = tsSql & ",0," & .Cell(rw, 7).DoubleValue & ",'" & SqlText(.Cell(rw, GRID_COL("备注")).Text)
                    tsSql = tsSql & "')"
                    CNN.Execute(tsSql)
                End If
            Next rw
        End With
        Return True
    End Function

    ''' <summary>
    ''' Writes the bid header row. With an empty write date it clears mysuccess, shows a message and
    ''' returns without inserting; Button_Click ignores the return value and carries on. The total
    ''' is row 1's columns 17 plus 18, and biin_bugdtdogid is whatever tssnun holds after Dog.f26(4,
    ''' tssnun).
    ''' </summary>
    Function OutBidInfo() As Boolean

        Dim tstime, tsname, tscomp, tswrite As String
        Dim tsSql, tscname, tssnun As String
        tstime = ""
        tsname = ""
        tscomp = ""
        tswrite = ""
        GetValueList(tstime, tsname, tscomp, tswrite)
        '如果tstime 为空那么就退出
        If tstime = "" Then
            Me.mysuccess = False
            MsgBox("编制时间为空！")
            Return False
        End If
        Dog.f26(4, tssnun)
        tsSql = "INSERT INTO  td_BidInfo (biin_ProjectID,biin_Name,biin_Corporate,biin_Writer,biin_WriteDate,biin_Total,biin_bugdtdogid) values ("
        tsSql = tsSql & "'" & ZT_PGuid & "','" & SqlText(tsname) & "','" & SqlText(tscomp) & "','" & SqlText(tswrite) & "','" & SqlText(tstime) & "',"
        tsSql = tsSql & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ",'" & tssnun & "')"
        CNN.Execute(tsSql)
        Return True

    End Function
    ''' <summary>
    ''' Writes the cost summary: a type-1 row per bill section with its GUID, a type-2 row per "4"
    ''' section and a type-3 row per "5" section, both under the nil management id. Then come a 单位工程
    ''' row with the bill-section sum and a 整体工程 row. Example: sections 1, 2, 4 with totals 100, 60,
    ''' 30 give 100, 60, 30, then 160 for the unit.
    ''' </summary>
    Function OutCostSum() As Boolean

        Dim Zz As Double
        Dim tstotle As Double
        Dim tsSql As String
        Dim i As Integer
        Zz = 0
        tstotle = 0
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then

                    tstotle = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    Zz = Zz + tstotle
                    tsSql = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    tsSql = tsSql & "('" & ZT_PGuid & "','" & .Cell(i, 1).Tag & "',1"
                    tsSql = tsSql & ",'" & SqlText(.Cell(i, 6).Text) & "'," & tstotle & ")"
                    CNN.Execute(tsSql)
                End If
                If .Cell(i, 21).Tag = "4" Then
                    tstotle = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    tsSql = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    tsSql = tsSql & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',2"
                    tsSql = tsSql & ",'" & SqlText(.Cell(i, 6).Text) & "'," & tstotle & ")"
                    CNN.Execute(tsSql)
                End If
                If .Cell(i, 21).Tag = "5" Then
                    tstotle = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    tsSql = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    tsSql = tsSql & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',3"
                    tsSql = tsSql & ",'" & SqlText(.Cell(i, 6).Text) & "'," & tstotle & ")"
                    CNN.Execute(tsSql)
                End If

            Next
            tsSql = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            ' The unit row uses row 1's column-1 Tag, the same id OutManageNode gave the 单位工程
            ' node.
            tsSql = tsSql & "('" & ZT_PGuid & "','" & .Cell(1, 1).Tag & "',1"
            tsSql = tsSql & ",'单位工程'," & Zz & ")"
            CNN.Execute(tsSql)

            ' The whole-project total is read from row 1's own columns 17 and 18, not recomputed
            ' from the rows above.
            tstotle = .Cell(1, 17).DoubleValue + .Cell(1, 18).DoubleValue
            tsSql = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            tsSql = tsSql & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',1"
            tsSql = tsSql & ",'整体工程'," & tstotle & ")"
            CNN.Execute(tsSql)
        End With
        Return True
    End Function

    ''' <summary>
    ''' Builds the resource summary in td_BasicListFX_Bid from three grids. Materials come from
    ''' FCLK.GRID1 with a looked-up type, machinery from FJXK.GRID1 as type 3, and concrete mixes
    ''' from FHNTK.BG_HNT as type 2. A written row without a GUID in column 1's Tag gets one, and
    ''' that GUID becomes blfx_BasicListFXID.
    ''' </summary>
    Function OutBasicListFX_Bid() As Boolean
        Dim i As Integer
        Dim rw As Integer
        Dim tsSql As String
        Dim tstype As Integer
        Dim tsmajor As Integer
        Dim tsdouble As Double
        With FCLK.GRID1

            For rw = 1 To .Rows - 1
                ' Materials are kept when usage is nonzero, when the row is a provisional-price
                ' material, or when the code is C0030, C0031 or C0100 to C0106. C0100 to C0106 are
                ' among the codes OutMachineryAnalysis_Bid reads into their own columns.
                If .Cell(rw, GRID_COL("用量")).DoubleValue <> 0 Or .Cell(rw, 1).Text = "C0030" Or .Cell(rw, 1).Text = "C0031" _
                                                                Or .Cell(rw, 1).Text = "C0100" Or .Cell(rw, 1).Text = "C0101" Or .Cell(rw, 1).Text = "C0102" Or .Cell(rw, 1).Text = "C0103" _
                                                                 Or .Cell(rw, 1).Text = "C0104" Or .Cell(rw, 1).Text = "C0105" Or .Cell(rw, 1).Text = "C0106" Or .Cell(rw, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    tstype = GetBasictypeByCode(.Cell(rw, 1).Text)
                    If .Cell(rw, 1).Tag = "" Then .Cell(rw, 1).Tag = System.GUID.NewGuid().ToString().ToUpper()
                    ' blfx_Major is 1 when the 主材 column has any text, and blfx_BasePriceTag is 1
                    ' when the 基础材料标识 column has any text; i is reused for that second flag.
                    If .Cell(rw, GRID_COL("主材")).Text <> "" Then
                        tsmajor = 1
                    Else
                        tsmajor = 0
                    End If
                    If .Cell(rw, GRID_COL("基础材料标识")).Text <> "" Then
                        i = 1
                    Else
                        i = 0
                    End If

                    tsSql = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    tsSql = tsSql & ",blfx_Major,blfx_PriceHyder,blfx_Memo,blfx_BasePriceTag) values "

                    ' The tender material id is the text of the 招标材料GUID column; amount, price
                    ' (column 5) and PriceHyder (column 6) follow as bare numbers.
                    tsSql = tsSql & "('" & ZT_PGuid & "','" & .Cell(rw, 1).Tag & "','" & .Cell(rw, GRID_COL("招标材料GUID")).Text
                    tsSql = tsSql & "','" & SqlText(.Cell(rw, 1).Text) & "','" & SqlText(.Cell(rw, 2).Text)
                    tsSql = tsSql & "','" & SqlText(.Cell(rw, 3).Text) & "','" & SqlText(.Cell(rw, 4).Text)
                    tsSql = tsSql & "', " & .Cell(rw, GRID_COL("用量")).DoubleValue
                    tsSql = tsSql & "," & .Cell(rw, 5).DoubleValue
                    tsSql = tsSql & "," & tstype
                    tsSql = tsSql & "," & tsmajor
                    tsSql = tsSql & "," & .Cell(rw, 6).DoubleValue
                    tsSql = tsSql & ",'" & SqlText(.Cell(rw, GRID_COL("备注")).Text) & "'," & i & ")"
                    CNN.Execute(tsSql)


                End If
            Next rw
        End With
        With FJXK.GRID1
            For rw = 1 To .Rows - 1


                ' Machinery is kept when column 15 is nonzero or the code is J0005 or J0009; these
                ' rows have no tender material id.
                If .Cell(rw, 15).DoubleValue <> 0 Or .Cell(rw, 1).Text = "J0005" Or .Cell(rw, 1).Text = "J0009" Then
                    tstype = 3
                    If .Cell(rw, 1).Tag = "" Then .Cell(rw, 1).Tag = System.GUID.NewGuid().ToString().ToUpper()

                    ' PriceHyder is column 5 only when column 6 is nonzero, otherwise 0; the price
                    ' is column 8 and the amount column 15.
                    If .Cell(rw, 6).DoubleValue <> 0 Then
                        tsdouble = .Cell(rw, 5).DoubleValue
                    Else
                        tsdouble = 0
                    End If
                    tsSql = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    tsSql = tsSql & ",blfx_Major,blfx_PriceHyder,blfx_Memo) values "

                    tsSql = tsSql & "('" & ZT_PGuid & "','" & .Cell(rw, 1).Tag
                    tsSql = tsSql & "','','" & SqlText(.Cell(rw, 1).Text) & "','" & SqlText(.Cell(rw, 2).Text)
                    tsSql = tsSql & "','" & SqlText(.Cell(rw, 3).Text) & "','" & SqlText(.Cell(rw, 4).Text)
                    tsSql = tsSql & "', " & .Cell(rw, 15).DoubleValue
                    tsSql = tsSql & "," & .Cell(rw, 8).DoubleValue
                    tsSql = tsSql & "," & tstype
                    tsSql = tsSql & ",0," & tsdouble & ",'')"
                    CNN.Execute(tsSql)


                End If
            Next rw

        End With
        '*************************************************************************************
        '********** 混凝土配合比用量分析表
        '***************************************************************************************
        With FHNTK.BG_HNT
            For i = 1 To .Rows - 1
                ' Concrete mixes with nonzero usage in column 15; name and spec are columns 3 and
                ' 4, unit column 8, price column 11.
                If .Cell(i, 15).DoubleValue <> 0 Then
                    tstype = 2
                    If .Cell(i, 1).Tag = "" Then .Cell(i, 1).Tag = System.GUID.NewGuid().ToString().ToUpper()
                    ' As for machinery, PriceHyder is column 9 only when column 10 is nonzero,
                    ' otherwise 0.
                    If .Cell(i, 10).DoubleValue <> 0 Then
                        tsdouble = .Cell(i, 9).DoubleValue
                    Else
                        tsdouble = 0
                    End If
                    tsSql = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    tsSql = tsSql & ",blfx_Major,blfx_PriceHyder) values "

                    tsSql = tsSql & "('" & ZT_PGuid & "','" & .Cell(i, 1).Tag
                    tsSql = tsSql & "','','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 3).Text)
                    tsSql = tsSql & "','" & SqlText(.Cell(i, 4).Text) & "','" & SqlText(.Cell(i, 8).Text)
                    tsSql = tsSql & "', " & .Cell(i, 15).DoubleValue
                    tsSql = tsSql & "," & .Cell(i, 11).DoubleValue
                    tsSql = tsSql & "," & tstype
                    tsSql = tsSql & ",0," & tsdouble & ")"
                    CNN.Execute(tsSql)
                End If
            Next

        End With
        Return True
    End Function

    ''' <summary>
    ''' Returns the working-grid row matching management id (column 1), bill id (column 2) and
    ''' resource code (column 4), or -1. The loop does not stop at a hit, so among duplicates the
    ''' last one wins. OutBudgetBasicList_Bid adds a row only after a miss, so no duplicates arise
    ''' there.
    ''' </summary>
    Function FindBasicformGrudTemp(ByVal AMGuid As String, ByVal ABGuid As String, ByVal ABCode As String, ByVal AGridTemp As Grid) As Integer
        Dim i, night As Integer
        night = -1
        With AGridTemp
            For i = 1 To .Rows - 1
                If AMGuid = .Cell(i, 1).Text And ABGuid = .Cell(i, 2).Text And ABCode = .Cell(i, 4).Text Then

                    night = i
                End If
            Next
        End With
        Return night
    End Function
    ''' <summary>
    ''' Writes how much of each resource every bill uses into td_BudgetBasicList_Bid. An in-memory
    ''' Grid collects one row per section id, bill id and resource code, summing amounts, and each
    ''' collected row then becomes one INSERT. Rows of any of the five section signs set the current
    ''' section id. Bills are rows with a number and an amount whose column-23 text DEMC rejects.
    ''' </summary>
    Function OutBudgetBasicList_Bid() As Boolean
        Dim ts As String
        Dim GridTemp As New Grid

        Dim i, jj, xx As Integer

        Dim sSql, tsGuid, tsbbGuid As String
        Dim tsArray() As String

        ' Six columns with only header row 0: column 1 section id, 2 bill id, 3 material id, 4
        ' code, 5 summed amount.
        With GridTemp
            .Cols = 6
            .Rows = 1
        End With
        tsGuid = ""
        ts = ""
        With FXMQD.GridM


            For i = 1 To .Rows - 1
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Or .Cell(i, 21).Tag = "4" Or .Cell(i, 21).Tag = "5" Then
                    tsGuid = .Cell(i, 1).Tag

                ElseIf .Cell(i, 3).Text <> "" And .Cell(i, 12).Text <> "" And Not DEMC(.Cell(i, 23).Text) Then
                    tsbbGuid = .Cell(i, 1).Tag
                    ' Column 31 alternates code and amount items. Example:
                    ' "C0001,2.5,C0002,1,C0001,0.5" gives C0001 with 3 and C0002 with 1 for this
                    ' bill.
                    tsArray = Split(.Cell(i, 31).Text, ",")
                    ' / yields a Double that For converts to the Integer bound; for an even item
                    ' count that is the number of pairs minus 1.
                    For xx = 0 To tsArray.Length / 2 - 1
                        If tsArray(xx * 2) <> "" Then
                            jj = FindBasicformGrudTemp(tsGuid, tsbbGuid, tsArray(xx * 2), GridTemp)
                            If jj = -1 Then
                                GridTemp.AddItem("", True)
                                jj = GridTemp.Rows - 1
                                GridTemp.Cell(jj, 5).Text = Val(tsArray(xx * 2 + 1))
                            Else
                                ' Amounts are summed in the cell text and read back through
                                ' DoubleValue at the next hit on the same row.
                                GridTemp.Cell(jj, 5).Text = GridTemp.Cell(jj, 5).DoubleValue + Val(tsArray(xx * 2 + 1))
                            End If
                            GridTemp.Cell(jj, 1).Text = tsGuid
                            GridTemp.Cell(jj, 2).Text = tsbbGuid
                            ' The stored material id is the first |-separated field of
                            ' GetTenderBasicInfo for the code.
                            ts = GetTenderBasicInfo(tsArray(xx * 2), 0)
                            GridTemp.Cell(jj, 3).Text = ts.Split("|"c).GetValue(0)
                            GridTemp.Cell(jj, 4).Text = tsArray(xx * 2)
                        End If
                    Next
                End If
            Next
        End With

        With GridTemp
            For i = 1 To .Rows - 1
                sSql = "INSERT INTO td_BudgetBasicList_Bid (bubl_ProjectID,bubl_ManageNodeID,bubl_BudgetNodeID,bubl_BasicListID,bubl_Amount) values "
                sSql = sSql & "('" & ZT_PGuid & "','" & .Cell(i, 1).Text & "','" & .Cell(i, 2).Text
                sSql = sSql & "','" & .Cell(i, 3).Text
                ' The summed amount is written as quoted text.
                sSql = sSql & "','" & .Cell(i, 5).DoubleValue & "')"
                CNN.Execute(sSql)
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Exports the quota lines of a referenced bill (ANode) under a bill that borrows its unit
    ''' price. Each direct child with a name is written under AMGuid and ABGuid with its amount
    ''' scaled by ABillAmount over the referenced bill's amount. Total is scaled amount × price,
    ''' both through Formatprice. Example: 200 over 100, child amount 3 at 12.5 gives 6 and 75. A
    ''' zero referenced amount makes the Double division return infinity or NaN without throwing.
    ''' </summary>
    Sub OutBudgetCalc_Bidyyqd(ByVal ABillAmount As Double, ByVal AMGuid As String, ByVal ABGuid As String, ByVal ANode As Node)
        Dim i, j As Integer
        Dim tsdouble As Double
        Dim sSql As String
        Dim tsNode As Node
        With FXMQD.GridM

            tsdouble = ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue
            For i = 1 To ANode.Nodes.Count()
                tsNode = ANode.Nodes(i)
                If Not tsNode Is Nothing Then
                    ' A node's grid row is its AbsIndex minus 1.
                    j = tsNode.AbsIndex - 1
                    If .Cell(j, 6).Text <> "" Then


                        ' The child's own GUID is the quota id, so a quota exported under several
                        ' borrowing bills keeps the same id each time.
                        If .Cell(j, 1).Tag = "" Then .Cell(j, 1).Tag = System.GUID.NewGuid().ToString().ToUpper()
                        sSql = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        sSql = sSql & "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        sSql = sSql & "('" & ZT_PGuid & "','" & AMGuid & "','" & ABGuid & "','" & .Cell(j, 1).Tag
                        sSql = sSql & "','" & .Cell(j, 43).Tag & "','" & SqlText(.Cell(j, 5).Text) & "', '" & SqlText(.Cell(j, 6).Text)
                        sSql = sSql & "', '" & SqlText(.Cell(j, 10).Text) & "','" & Formatprice(.Cell(j, 12).DoubleValue * ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue) & "'"
                        sSql = sSql & "," & .Cell(j, 15).DoubleValue
                        sSql = sSql & "," & Formatprice(Formatprice(.Cell(j, 12).DoubleValue * ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue) * .Cell(j, 15).DoubleValue)
                        sSql = sSql & ",'" & SqlText(.Cell(j, 20).Text) & "')"
                        CNN.Execute(sSql)
                    End If
                End If
            Next

        End With
    End Sub
    ''' <summary>
    ''' Writes the quota lines behind each bill to td_BudgetCalc_Bid. From row 2, a bill section row
    ''' sets tsMGuid and a "4" or "5" row clears it, so nothing under those sections is written. A
    ''' bill row sets tsBGuid. A non-bill row whose parent row is a bill is written as a quota under
    ''' tsBGuid, the last bill row seen.
    ''' </summary>
    Function OutBudgetCalc_Bid() As Boolean
        Dim i As Integer
        Dim sSql As String
        Dim tsMGuid, tsBGuid As String
        Dim ANode, tsNode As Node

        '*************************************************************************************
        '********** 清单套价分析表
        '***************************************************************************************
        tsMGuid = ""
        tsBGuid = ""
        With FXMQD.GridM
            For i = 2 To .Rows - 1
                ANode = m_Root.FindNode(i + 1)

                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    tsMGuid = .Cell(i, 1).Tag
                ElseIf .Cell(i, 21).Tag = "4" Or .Cell(i, 21).Tag = "5" Then
                    tsMGuid = ""
                Else
                    If .Cell(i, 3).Text <> "" And .Cell(i, 12).Text <> "" And Not DEMC(.Cell(i, 23).Text) Then
                        tsBGuid = .Cell(i, 1).Tag
                        ' A 引用单价 bill takes its quota lines from the bill that GetBillyyPostion
                        ' finds with column 15's Tag; nothing is written when it returns Nothing.
                        If .Cell(i, 23).Text = "引用单价" And tsMGuid <> "" Then
                            tsNode = GetBillyyPostion(.Cell(i, 15).Tag)
                            If tsNode IsNot Nothing Then OutBudgetCalc_Bidyyqd(.Cell(i, 12).DoubleValue, tsMGuid, tsBGuid, tsNode)
                        ElseIf ANode.Nodes.Count() = 0 And Not .Cell(i, 23).Text = "暂定价项目" And tsMGuid <> "" Then
                            If .Cell(i, 29).Tag = "" Then .Cell(i, 29).Tag = System.GUID.NewGuid().ToString().ToUpper()
                            sSql = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                            sSql = sSql & "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                            sSql = sSql & "('" & ZT_PGuid & "','" & tsMGuid & "','" & tsBGuid & "','" & .Cell(i, 29).Tag
                            sSql = sSql & "','" & .Cell(i, 43).Tag & "','" & SqlText(.Cell(i, 5).Text) & "', '" & SqlText(.Cell(i, 6).Text)
                            sSql = sSql & "', '" & SqlText(.Cell(i, 10).Text) & "','" & SqlText(.Cell(i, 12).Text)
                            sSql = sSql & "'," & .Cell(i, 15).DoubleValue
                            sSql = sSql & "," & .Cell(i, 17).DoubleValue
                            sSql = sSql & ",'" & SqlText(.Cell(i, 20).Text) & "')"
                            CNN.Execute(sSql)

                        End If
                    ' A quota row is written when its parent row is a bill; its amount is column
                    ' 12's text, quoted, while price and total are bare numbers.
                    ElseIf .Cell(ANode.Parent.AbsIndex - 1, 3).Text <> "" And .Cell(ANode.Parent.AbsIndex - 1, 12).Text <> "" And Not DEMC(.Cell(ANode.Parent.AbsIndex - 1, 23).Text) AndAlso tsMGuid <> "" Then
                        If .Cell(i, 1).Tag = "" Then .Cell(i, 1).Tag = System.GUID.NewGuid().ToString().ToUpper()
                        sSql = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        sSql = sSql & "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        sSql = sSql & "('" & ZT_PGuid & "','" & tsMGuid & "','" & tsBGuid & "','" & .Cell(i, 1).Tag
                        sSql = sSql & "','" & .Cell(i, 43).Tag & "','" & SqlText(.Cell(i, 5).Text) & "', '" & SqlText(.Cell(i, 6).Text)
                        sSql = sSql & "', '" & SqlText(.Cell(i, 10).Text) & "','" & SqlText(.Cell(i, 12).Text)
                        sSql = sSql & "'," & .Cell(i, 15).DoubleValue
                        sSql = sSql & "," & .Cell(i, 17).DoubleValue
                        sSql = sSql & ",'" & SqlText(.Cell(i, 20).Text) & "')"
                        CNN.Execute(sSql)

                    End If

                End If

            Next
        End With
        Return True
    End Function
    ''' <summary>
    ''' Builds a dash-joined path of column-3 numbers, walking up from Anode while the row's depth
    ''' in column 5's Tag is above 1. Example: a depth-3 row numbered 3 under a depth-2 row numbered
    ''' 2 gives "2-3"; a row at depth 1 or less gives the empty string.
    ''' </summary>
    Function GetIdx(ByVal Anode As Node) As String
        Dim tsNode, TmpNode As Node
        GetIdx = ""
        tsNode = Anode
        Do While tsNode IsNot Nothing And Val(FXMQD.GridM.Cell(tsNode.AbsIndex - 1, 5).Tag) > 1
            TmpNode = tsNode.Parent
            If GetIdx = "" Then
                GetIdx = FXMQD.GridM.Cell(tsNode.AbsIndex - 1, 3).Text
            Else
                GetIdx = FXMQD.GridM.Cell(tsNode.AbsIndex - 1, 3).Text & "-" & GetIdx
            End If
            tsNode = TmpNode
        Loop

    End Function
    ''' <summary>
    ''' Shows one message box per direct child of ANode with its grid row, its name and its parent's
    ''' name; it writes nothing to the database.
    ''' </summary>
    Sub OutPriceAnalysis_Bidde(ByVal ANode As Node)
        Dim i, j As Integer
        Dim tsNode As Node

        For i = 1 To ANode.Nodes.Count()
            tsNode = ANode.Nodes(i)
            If Not tsNode Is Nothing Then
                j = tsNode.AbsIndex - 1
                MsgBox(j & "|" & FXMQD.GridM.Cell(j, 6).Text & "|" & FXMQD.GridM.Cell(tsNode.Parent.AbsIndex - 1, 6).Text)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Writes the unit price analysis to td_PriceAnalysis_Bid for each quota row under a bill
    ''' section, meaning DEMC is true on column 23 and tsMGuid is set. Each quota gives one line per
    ''' resource in column 41, then nine summary lines from the comma lists in columns 27 and 25.
    ''' pran_BudgetNodeID and pran_QuotaID both receive the quota row's own column-1 GUID. tsIndex
    ''' restarts at 1 per quota and numbers all its lines.
    ''' </summary>
    Function OutPriceAnalysis_Bid() As Boolean
        Dim tsprice As Double
        Dim i, j As Integer
        Dim tsbasic, tsline, tsBGuid As String
        Dim tsArraycontent() As String
        Dim tsIndex As Integer
        Dim tsMGuid As String = ""
        tsBGuid = ""
        tsbasic = ""
        Dim tsArraySpecVal() As String
        Dim sSql As String
        Dim tsRate As Double = GetPValuebyCode("JDXS")
        Dim tsNode As Node
        Dim tsMacPrice, tsdouble As String
        Dim tsAmount, tsTotal As Double
        Dim night As Integer
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                tsArraySpecVal = Split(.Cell(i, 26).Text, ",")
                tsNode = m_Root.FindNode(i + 1)
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    tsMGuid = .Cell(i, 1).Tag
                ElseIf .Cell(i, 21).Tag = "4" Or .Cell(i, 21).Tag = "5" Then
                    tsMGuid = ""
                ElseIf DEMC(.Cell(i, 23).Text) And Not tsMGuid = "" Then
                    tsIndex = 1
                    tsBGuid = .Cell(i, 1).Tag
                    tsline = .Cell(i, 41).Text
                    If .Cell(i, 12).DoubleValue = 0 Then
                        tsdouble = 1
                    Else
                        tsdouble = .Cell(i, 12).DoubleValue
                    End If
                    tsArraySpecVal = Split(.Cell(i, 25).Text, ",")
                    If tsline <> "" Then
                        ' Column 41 holds triples of code, a and b, and a triple is skipped when
                        ' its code is empty or a is 0. Example: price 50 in field 4 of
                        ' GetTenderBasicInfo, a = 0.2 and b = 3 give tsprice 30.
                        For j = 0 To tsline.Split(","c).Length / 3 - 1
                            If tsline.Split(","c).GetValue(j * 3) <> "" And Not Val(tsline.Split(","c).GetValue(j * 3 + 1)) = 0 Then
                                tsbasic = GetTenderBasicInfo(tsline.Split(","c).GetValue(j * 3), 1)
                                tsprice = Val(tsbasic.Split("|"c).GetValue(4)) * Val(tsline.Split(","c).GetValue(j * 3 + 1)) * Val(tsline.Split(","c).GetValue(j * 3 + 2))
                                night = DM.gljfl(tsline.Split(","c).GetValue(j * 3))
                                ' night is an Integer, so the string labels compare as numbers.
                                ' For the listed categories from DM.gljfl, the line total is
                                ' divided by 100, MacAmount gets a and MacPrice gets b. Otherwise
                                ' MacAmount gets a × b and MacPrice the resource price. With the
                                ' example above, listed gives 0.2, 3, 0.3 and others give 0.6, 50,
                                ' 30.
                                Select Case night
                                    Case "11", "21", "22", "23", "31", "32", "33", "35"
                                        tsprice = tsprice / 100
                                        tsAmount = Val(tsline.Split(","c).GetValue(j * 3 + 2))
                                        tsTotal = Val(tsline.Split(","c).GetValue(j * 3 + 1))
                                    Case Else
                                        tsAmount = CDbl(tsbasic.Split("|"c).GetValue(4))
                                        tsTotal = Val(tsline.Split(","c).GetValue(j * 3 + 1)) * Val(tsline.Split(","c).GetValue(j * 3 + 2))
                                End Select
                                tsMacPrice = tsprice
                                sSql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                                sSql = sSql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                                sSql = sSql & "('" & ZT_PGuid & "','" & tsMGuid & "','" & tsBGuid & "','" & .Cell(i, 1).Tag & "'"
                                ' pran_BasicListFXID is field 0, and MacName and MacUnit are
                                ' fields 2 and 3 of the same GetTenderBasicInfo result;
                                ' pran_FixAmount joins the texts of columns 28 and 10.
                                sSql = sSql & ",'" & tsbasic.Split("|"c).GetValue(0) & "','" & GetTreedxIndex("", tsIndex) & "', '" & .Cell(i, 43).Tag & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                                sSql = sSql & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','" & SqlText(tsbasic.Split("|"c).GetValue(2)) & "','" & SqlText(tsbasic.Split("|"c).GetValue(3)) & "','" & tsTotal & "'"
                                sSql = sSql & ",'" & tsAmount & "'," & tsMacPrice
                                ' pran_CostType is the material type number that
                                ' GetBasictypeByCode gives for the resource code.
                                sSql = sSql & ",2," & GetBasictypeByCode(tsline.Split(","c).GetValue(j * 3)) & " ,'" & SqlText(.Cell(i, 20).Text) & "')"
                                CNN.Execute(sSql)
                                tsIndex += 1
                            End If
                        Next
                    End If

                    ' Column 27 needs at least 33 items and column 25 at least 4, or the indexes
                    ' below throw. The summary lines follow in this order with their cost types:
                    ' 直接工程费小计 4, 措施费 5, 间接费 7, 利润 8, 人工补差 12, 材料补差 9, 税金 10, 合计 999, 单价 13.
                    tsArraycontent = Split(.Cell(i, 27).Text, ",")
                    sSql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    sSql = sSql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    sSql = sSql & "('" & ZT_PGuid & "','" & tsMGuid & "','" & tsBGuid & "','" & .Cell(i, 1).Tag & "'"
                    ' Summary lines have no resource, so each gets a fresh GUID as
                    ' pran_BasicListFXID; 直接工程费小计 puts item 3 in MacTotal.
                    sSql = sSql & ",'" & System.GUID.NewGuid().ToString().ToUpper & "','" & GetTreedxIndex("", tsIndex) & "', '" & .Cell(i, 43).Tag
                    sSql = sSql & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    sSql = sSql & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','" & "直接工程费小计"
                    sSql = sSql & "','元',''"
                    sSql = sSql & ",''," & Val(tsArraycontent(3))
                    sSql = sSql & ",2,4 ,'')"
                    CNN.Execute(sSql)
                    ' Numbering continues after the resource lines: with three resource lines the
                    ' summaries take Idx 4 to 12.
                    tsIndex += 1


                    sSql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    sSql = sSql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    sSql = sSql & "('" & ZT_PGuid & "','" & tsMGuid & "','" & tsBGuid & "','" & .Cell(i, 1).Tag & "'"
                    sSql = sSql & ",'" & System.GUID.NewGuid().ToString().ToUpper & "','" & GetTreedxIndex("", tsIndex) & "', '" & .Cell(i, 43).Tag
                    sSql = sSql & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    sSql = sSql & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','" & "措施费"
                    ' Rate lines put the column-25 rate with % in MacAmount, the base amount in
                    ' MacPrice and the result in MacTotal; 措施费 uses rate 0 with items 3 and 5.
                    sSql = sSql & "','元','" & SqlText(tsArraySpecVal(0)) & "%'"
                    sSql = sSql & ",'" & Val(tsArraycontent(3)) & "'," & Val(tsArraycontent(5))
                    sSql = sSql & ",2,5 ,'')"
                    CNN.Execute(sSql)
                    tsIndex += 1


                    sSql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    sSql = sSql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    sSql = sSql & "('" & ZT_PGuid & "','" & tsMGuid & "','" & tsBGuid & "','" & .Cell(i, 1).Tag & "'"
                    sSql = sSql & ",'" & System.GUID.NewGuid().ToString().ToUpper & "','" & GetTreedxIndex("", tsIndex) & "', '" & .Cell(i, 43).Tag
                    sSql = sSql & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    sSql = sSql & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','" & "间接费"
                    sSql = sSql & "','元','" & SqlText(tsArraySpecVal(1)) & "%'"
                    ' 间接费 uses rate 1 with base item 6 and result item 7.
                    sSql = sSql & ",'" & Val(tsArraycontent(6)) & "'," & Val(tsArraycontent(7))
                    sSql = sSql & ",2,7 ,'')"
                    CNN.Execute(sSql)
                    tsIndex += 1


                    sSql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    sSql = sSql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    sSql = sSql & "('" & ZT_PGuid & "','" & tsMGuid & "','" & tsBGuid & "','" & .Cell(i, 1).Tag & "'"
                    sSql = sSql & ",'" & System.GUID.NewGuid().ToString().ToUpper & "','" & GetTreedxIndex("", tsIndex) & "', '" & .Cell(i, 43).Tag
                    sSql = sSql & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    sSql = sSql & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','" & "利润"
                    sSql = sSql & "','元','" & SqlText(tsArraySpecVal(2)) & "%'"
                    ' 利润 uses rate 2 with base item 8 and result item 9.
                    sSql = sSql & ",'" & Val(tsArraycontent(8)) & "'," & Val(tsArraycontent(9))
                    sSql = sSql & ",2,8 ,'')"
                    CNN.Execute(sSql)
                    tsIndex += 1

                    sSql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    sSql = sSql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    sSql = sSql & "('" & ZT_PGuid & "','" & tsMGuid & "','" & tsBGuid & "','" & .Cell(i, 1).Tag & "'"
                    sSql = sSql & ",'" & System.GUID.NewGuid().ToString().ToUpper & "','" & GetTreedxIndex("", tsIndex) & "', '" & .Cell(i, 43).Tag
                    sSql = sSql & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    sSql = sSql & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','" & "人工补差"
                    sSql = sSql & "','元',''"
                    ' Item 29 is inserted as raw text without Val, so it must already be a numeric
                    ' literal for the SQL to parse.
                    sSql = sSql & ",''," & tsArraycontent(29)
                    sSql = sSql & ",2,12 ,'')"
                    CNN.Execute(sSql)
                    tsIndex += 1

                    sSql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    sSql = sSql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    sSql = sSql & "('" & ZT_PGuid & "','" & tsMGuid & "','" & tsBGuid & "','" & .Cell(i, 1).Tag & "'"
                    sSql = sSql & ",'" & System.GUID.NewGuid().ToString().ToUpper & "','" & GetTreedxIndex("", tsIndex) & "', '" & .Cell(i, 43).Tag
                    sSql = sSql & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    sSql = sSql & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','" & "材料补差"
                    sSql = sSql & "','元',''"
                    ' Item 10 is also inserted as raw text without Val and needs to be a numeric
                    ' literal.
                    sSql = sSql & ",''," & tsArraycontent(10)
                    sSql = sSql & ",2,9 ,'')"
                    CNN.Execute(sSql)
                    tsIndex += 1

                    sSql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    sSql = sSql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    sSql = sSql & "('" & ZT_PGuid & "','" & tsMGuid & "','" & tsBGuid & "','" & .Cell(i, 1).Tag & "'"
                    sSql = sSql & ",'" & System.GUID.NewGuid().ToString().ToUpper & "','" & GetTreedxIndex("", tsIndex) & "', '" & .Cell(i, 43).Tag
                    sSql = sSql & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    sSql = sSql & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','" & "税金"
                    sSql = sSql & "','元','" & SqlText(tsArraySpecVal(3)) & "%'"
                    ' 税金 uses rate 3 with base item 11 and result item 12.
                    sSql = sSql & ",'" & Val(tsArraycontent(11)) & "'," & Val(tsArraycontent(12))
                    sSql = sSql & ",2,10 ,'')"
                    CNN.Execute(sSql)
                    tsIndex += 1
                    sSql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    sSql = sSql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    sSql = sSql & "('" & ZT_PGuid & "','" & tsMGuid & "','" & tsBGuid & "','" & .Cell(i, 1).Tag & "'"
                    sSql = sSql & ",'" & System.GUID.NewGuid().ToString().ToUpper & "','" & GetTreedxIndex("", tsIndex) & "', '" & .Cell(i, 43).Tag
                    sSql = sSql & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    sSql = sSql & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','" & "合计"
                    sSql = sSql & "','元',''"
                    ' 合计 takes item 19, and 单价 below takes item 32.
                    sSql = sSql & ",''," & Val(tsArraycontent(19))
                    sSql = sSql & ",2,999,'')"
                    CNN.Execute(sSql)
                    tsIndex += 1
                    sSql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    sSql = sSql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    sSql = sSql & "('" & ZT_PGuid & "','" & tsMGuid & "','" & tsBGuid & "','" & .Cell(i, 1).Tag & "'"
                    sSql = sSql & ",'" & System.GUID.NewGuid().ToString().ToUpper & "','" & GetTreedxIndex("", tsIndex) & "', '" & .Cell(i, 43).Tag
                    sSql = sSql & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    sSql = sSql & ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','" & "单价"
                    sSql = sSql & "','元',''"
                    sSql = sSql & ",''," & Val(tsArraycontent(32))
                    sSql = sSql & ",2,13,'')"
                    CNN.Execute(sSql)
                    tsIndex += 1

                End If
            Next
        End With
        Return True
    End Function
    ''' <summary>
    ''' Returns "price|category|hyder" from columns 5, 材料分类 and 6 of the first material row with the
    ''' code, or "|" when none matches. Splitting "|" gives two empty items, so a missing code
    ''' yields category "" and price Val("") = 0 in the analysis exporters.
    ''' </summary>
    Function GetBasicPrice(ByVal Acode As String) As String
        Dim i As Integer
        With FCLK.GRID1
            For i = 1 To .Rows - 1
                If .Cell(i, 1).Text = Acode Then
                    GetBasicPrice = .Cell(i, 5).Text & "|" & .Cell(i, GRID_COL("材料分类")).Text & "|" & .Cell(i, 6).Text
                    Exit Function
                End If
            Next i
        End With
        Return "|"

    End Function
    ''' <summary>
    ''' Writes a td_ConcreteAnalysis_Bid row per mix with nonzero usage (column 15) and a component
    ''' list (column 12) of code, a, b triples. GetBasicPrice gives each code's category, and six
    ''' categories fill four slots each: amount FormatAmount(a × b), price, total Formatprice(price
    ''' × amount) and hyder price. Other categories are ignored, a repeated category overwrites, and
    ''' tsIndex counts written rows.
    ''' </summary>
    Function OutConcreteAnalysis_Bid() As Boolean
        Dim i, j As Integer
        Dim sSql As String
        Dim tsArraySpecVal() As String
        Dim tsArraySpec(24), tsArraybasic() As String
        Dim tsIndex As Integer = 1
        Dim sBasicname, night As String
        With FHNTK.BG_HNT
            For i = 1 To .Rows - 1
                If .Cell(i, 15).DoubleValue <> 0 And .Cell(i, 12).Text <> "" Then
                    ' Slots reset to "0" for each mix, so a category the mix lacks is exported as
                    ' zeros.
                    For j = 0 To 23
                        tsArraySpec(j) = "0"
                    Next j
                    tsArraySpecVal = Split(.Cell(i, 12).Text, ",")
                    For j = 0 To tsArraySpecVal.Length / 3 - 1
                        If tsArraySpecVal(j * 3) <> "" Then
                            tsArraybasic = Split(GetBasicPrice(tsArraySpecVal(j * 3)), "|")
                            sBasicname = tsArraybasic(1)
                            Select Case sBasicname
                                Case "水泥"
                                    ' Example: a = 0.3, b = 2 and price 400 give amount 0.6 and
                                    ' total 240, before rounding by FormatAmount and Formatprice.
                                    ' CDbl on a throws for non-numeric text, while Val on b
                                    ' returns 0.
                                    tsArraySpec(0) = FormatAmount(CDbl(tsArraySpecVal(j * 3 + 1)) * Val(tsArraySpecVal(j * 3 + 2)))
                                    tsArraySpec(1) = Val(tsArraybasic(0))
                                    tsArraySpec(2) = Formatprice(Val(tsArraybasic(0)) * Val(tsArraySpec(0)))
                                    tsArraySpec(3) = Val(tsArraybasic(2))
                                Case "砂"
                                    tsArraySpec(4) = FormatAmount(CDbl(tsArraySpecVal(j * 3 + 1)) * Val(tsArraySpecVal(j * 3 + 2)))
                                    tsArraySpec(5) = Val(tsArraybasic(0))
                                    tsArraySpec(6) = Formatprice(Val(tsArraybasic(0)) * Val(tsArraySpec(4)))
                                    tsArraySpec(7) = Val(tsArraybasic(2))
                                Case "碎石", "卵石", "石子"
                                    tsArraySpec(8) = FormatAmount(CDbl(tsArraySpecVal(j * 3 + 1)) * Val(tsArraySpecVal(j * 3 + 2)))
                                    tsArraySpec(9) = Val(tsArraybasic(0))
                                    tsArraySpec(10) = Formatprice(Val(tsArraybasic(0)) * Val(tsArraySpec(8)))
                                    tsArraySpec(11) = Val(tsArraybasic(2))
                                Case "水"
                                    tsArraySpec(12) = FormatAmount(CDbl(tsArraySpecVal(j * 3 + 1)) * Val(tsArraySpecVal(j * 3 + 2)))
                                    tsArraySpec(13) = Val(tsArraybasic(0))
                                    tsArraySpec(14) = Formatprice(Val(tsArraybasic(0)) * Val(tsArraySpec(12)))
                                    tsArraySpec(15) = Val(tsArraybasic(2))
                                Case "粉煤灰"
                                    tsArraySpec(16) = FormatAmount(CDbl(tsArraySpecVal(j * 3 + 1)) * Val(tsArraySpecVal(j * 3 + 2)))
                                    tsArraySpec(17) = Val(tsArraybasic(0))
                                    tsArraySpec(18) = Formatprice(Val(tsArraybasic(0)) * Val(tsArraySpec(16)))
                                    tsArraySpec(19) = Val(tsArraybasic(2))
                                Case "外加剂"
                                    tsArraySpec(20) = FormatAmount(CDbl(tsArraySpecVal(j * 3 + 1)) * Val(tsArraySpecVal(j * 3 + 2)))
                                    tsArraySpec(21) = Val(tsArraybasic(0))
                                    tsArraySpec(22) = Formatprice(Val(tsArraybasic(0)) * Val(tsArraySpec(20)))
                                    tsArraySpec(23) = Val(tsArraybasic(2))
                            End Select
                        End If
                    Next
                    If .Cell(i, 1).Tag = "" Then .Cell(i, 1).Tag = System.GUID.NewGuid().ToString().ToUpper()


                    sSql = "INSERT INTO td_ConcreteAnalysis_Bid (coan_ProjectID,coan_ConcreteID,coan_Idx,coan_Code,coan_Name,coan_Spec,coan_Unit,coan_Grade,coan_Price"
                    sSql = sSql & ",coan_SNAmount,coan_SNPrice,coan_SNTotal,Coan_SNBCPrice,coan_ShaAmount,coan_ShaPrice,coan_ShaTotal,Coan_ShaBCPrice,coan_ShiAmount,coan_ShiPrice,coan_ShiTotal,Coan_ShiBCPrice"
                    sSql = sSql & ",coan_ShuiAmount,coan_ShuiPrice,coan_ShuiTotal,Coan_ShuiBCPrice,coan_FMHAmount,coan_FMHPrice,coan_FMHTotal,Coan_FMHBCPrice,coan_WJJAmount,coan_WJJPrice,coan_WJJTotal"
                    sSql = sSql & ",Coan_WJJBCPrice,coan_CLJC) values "
                    sSql = sSql & "('" & ZT_PGuid & "','" & .Cell(i, 1).Tag & "','" & tsIndex
                    sSql = sSql & "','" & SqlText(.Cell(i, 1).Text) & "'"
                    sSql = sSql & ",'" & SqlText(.Cell(i, 3).Text & .Cell(i, 4).Text) & "','" & SqlText(.Cell(i, 5).Text) & "', '" & SqlText(.Cell(i, 8).Text)
                    ' Price is column 9's raw text, unquoted, so it must be numeric; in the slot
                    ' list each amount is quoted while price, total and hyder are bare.
                    sSql = sSql & "','" & SqlText(.Cell(i, 6).Text) & "'," & .Cell(i, 9).Text
                    night = ",'" & tsArraySpec(0) & "'," & tsArraySpec(1) & "," & tsArraySpec(2) & "," & tsArraySpec(3)
                    night = night & ",'" & tsArraySpec(4) & "'," & tsArraySpec(5) & "," & tsArraySpec(6) & "," & tsArraySpec(7)
                    night = night & ",'" & tsArraySpec(8) & "'," & tsArraySpec(9) & "," & tsArraySpec(10) & "," & tsArraySpec(11)
                    night = night & ",'" & tsArraySpec(12) & "'," & tsArraySpec(13) & "," & tsArraySpec(14) & "," & tsArraySpec(15)
                    night = night & ",'" & tsArraySpec(16) & "'," & tsArraySpec(17) & "," & tsArraySpec(18) & "," & tsArraySpec(19)
                    night = night & ",'" & tsArraySpec(20) & "'," & tsArraySpec(21) & "," & tsArraySpec(22) & "," & tsArraySpec(23)
                    ' coan_CLJC takes column 10 as a number.
                    night = night & "," & .Cell(i, 10).DoubleValue
                    sSql = sSql & night & ")"
                    CNN.Execute(sSql)
                    tsIndex += 1
                End If
            Next
        End With
        Return True
    End Function
    ''' <summary>
    ''' Writes one td_MachineryAnalysis_Bid row per machine with nonzero usage (column 15) and a
    ''' component list (column 12) of code and amount pairs. A recognised code fills three slots:
    ''' amount, price from GetBasicPrice field 0, and their product, unrounded. C0002 fills RG,
    ''' C0100 QY, C0101 CY, C0102 Dian, C0103 Feng, C0104 Shui, C0106 MC and C0105 Mei; other codes
    ''' are ignored.
    ''' </summary>
    Function OutMachineryAnalysis_Bid() As Boolean
        Dim i, j As Integer
        Dim sSql As String
        Dim tsArraySpecVal() As String
        Dim tsArraySpec(24), tsArraybasic() As String
        Dim tsIndex As Integer = 1
        Dim sBasicname, night As String
        With FJXK.GRID1
            For i = 1 To .Rows - 1
                If .Cell(i, 15).DoubleValue <> 0 And .Cell(i, 12).Text <> "" Then
                    For j = 0 To 23
                        tsArraySpec(j) = "0"
                    Next j
                    tsArraySpecVal = Split(.Cell(i, 12).Text, ",")
                    ' Example: "C0002,1.5" with a material price of 80 gives 1.5, 80 and 120 in
                    ' the RG columns.
                    For j = 0 To tsArraySpecVal.Length / 2 - 1
                        If tsArraySpecVal(j * 2) <> "" Then
                            ' A code missing from the material grid gets price Val("") = 0, so its
                            ' slots read amount, 0, 0.
                            tsArraybasic = Split(GetBasicPrice(tsArraySpecVal(j * 2)), "|")
                            sBasicname = tsArraySpecVal(j * 2)
                            Select Case sBasicname
                                Case "C0002"
                                    tsArraySpec(0) = Val(tsArraySpecVal(j * 2 + 1))
                                    tsArraySpec(1) = Val(tsArraybasic(0))
                                    tsArraySpec(2) = Val(tsArraybasic(0)) * Val(tsArraySpecVal(j * 2 + 1))
                                Case "C0100"
                                    tsArraySpec(3) = Val(tsArraySpecVal(j * 2 + 1))
                                    tsArraySpec(4) = Val(tsArraybasic(0))
                                    tsArraySpec(5) = Val(tsArraybasic(0)) * Val(tsArraySpecVal(j * 2 + 1))
                                Case "C0101"
                                    tsArraySpec(6) = Val(tsArraySpecVal(j * 2 + 1))
                                    tsArraySpec(7) = Val(tsArraybasic(0))
                                    tsArraySpec(8) = Val(tsArraybasic(0)) * Val(tsArraySpecVal(j * 2 + 1))
                                Case "C0102"
                                    tsArraySpec(9) = Val(tsArraySpecVal(j * 2 + 1))
                                    tsArraySpec(10) = Val(tsArraybasic(0))
                                    tsArraySpec(11) = Val(tsArraybasic(0)) * Val(tsArraySpecVal(j * 2 + 1))
                                Case "C0103"
                                    tsArraySpec(12) = Val(tsArraySpecVal(j * 2 + 1))
                                    tsArraySpec(13) = Val(tsArraybasic(0))
                                    tsArraySpec(14) = Val(tsArraybasic(0)) * Val(tsArraySpecVal(j * 2 + 1))
                                Case "C0104"
                                    tsArraySpec(15) = Val(tsArraySpecVal(j * 2 + 1))
                                    tsArraySpec(16) = Val(tsArraybasic(0))
                                    tsArraySpec(17) = Val(tsArraybasic(0)) * Val(tsArraySpecVal(j * 2 + 1))
                                Case "C0106"
                                    tsArraySpec(18) = Val(tsArraySpecVal(j * 2 + 1))
                                    tsArraySpec(19) = Val(tsArraybasic(0))
                                    tsArraySpec(20) = Val(tsArraybasic(0)) * Val(tsArraySpecVal(j * 2 + 1))
                                Case "C0105"
                                    tsArraySpec(21) = Val(tsArraySpecVal(j * 2 + 1))
                                    tsArraySpec(22) = Val(tsArraybasic(0))
                                    tsArraySpec(23) = Val(tsArraybasic(0)) * Val(tsArraySpecVal(j * 2 + 1))
                            End Select
                        End If
                    Next
                    If .Cell(i, 1).Tag = "" Then .Cell(i, 1).Tag = System.GUID.NewGuid().ToString().ToUpper()
                    sSql = "INSERT INTO td_MachineryAnalysis_Bid(maan_ProjectID,maan_MachineryID,maan_Idx,maan_Code,maan_Name,maan_Spec,maan_Unit,maan_Price,maan_FirPrice,maan_SecPrice"
                    sSql = sSql & ",maan_RGAmount,maan_RGPrice,maan_RGTotal,maan_QYAmount,maan_QYPrice,maan_QYTotal,maan_CYAmount,maan_CYPrice"
                    sSql = sSql & ",maan_CYTotal,maan_DianAmount,maan_DianPrice,maan_DianTotal,maan_FengAmount,maan_FengPrice,maan_FengTotal,maan_ShuiAmount"
                    sSql = sSql & ",maan_ShuiPrice,maan_ShuiTotal,maan_MCAmount,maan_MCPrice,maan_MCTotal,maan_MeiAmount,maan_MeiPrice,maan_MeiTotal,maan_JXJC) values "
                    sSql = sSql & "('" & ZT_PGuid & "','" & .Cell(i, 1).Tag & "'," & tsIndex
                    sSql = sSql & ",'" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    sSql = sSql & ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "',"
                    ' Price is column 5's raw text; FirPrice and SecPrice are columns 9 and 10,
                    ' and maan_JXJC is column 6.
                    sSql = sSql & .Cell(i, 5).Text & "," & .Cell(i, 9).DoubleValue & "," & .Cell(i, 10).DoubleValue
                    night = ",'" & tsArraySpec(0) & "'," & tsArraySpec(1) & "," & tsArraySpec(2)
                    night = night & ",'" & tsArraySpec(3) & "'," & tsArraySpec(4) & "," & tsArraySpec(5)
                    night = night & ",'" & tsArraySpec(6) & "'," & tsArraySpec(7) & "," & tsArraySpec(8)
                    night = night & ",'" & tsArraySpec(9) & "'," & tsArraySpec(10) & "," & tsArraySpec(11)
                    night = night & ",'" & tsArraySpec(12) & "'," & tsArraySpec(13) & "," & tsArraySpec(14)
                    night = night & ",'" & tsArraySpec(15) & "'," & tsArraySpec(16) & "," & tsArraySpec(17)
                    night = night & ",'" & tsArraySpec(18) & "'," & tsArraySpec(19) & "," & tsArraySpec(20)
                    night = night & ",'" & tsArraySpec(21) & "'," & tsArraySpec(22) & "," & tsArraySpec(23)
                    sSql = sSql & night & "," & .Cell(i, 6).DoubleValue & ")"

                    CNN.Execute(sSql)
                    tsIndex += 1
                End If
            Next
        End With
        Return True
    End Function

    '单引号转义，用于拼接到 SQL 语句中的文本
    Private Function SqlText(ByVal AText As String) As String
        ' Example: 5'x3' becomes 5''x3''. GUIDs, tags and numbers are concatenated elsewhere
        ' without passing through here.
        Return Replace(AText, "'", "''")
    End Function
End Class
