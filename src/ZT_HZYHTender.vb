''' <summary>
''' Packages the current project as a tender file: it unpacks a template archive into a temporary
''' location, fills the template database with project, section, bill-item, material and
''' cost-summary rows read from the FXMQD.GridM and FCLK.GRID1 grids, then zips the result to the
''' path typed on Tenderfrm. Button_Click drives the whole run in a fixed order over one shared
''' connection, CNN, and reports progress through the form's label and progress bar. Every row is
''' keyed by the project GUID in ZT_PGuid. OutManageNode assigns a GUID to each section row and
''' stores it in that row's column-1 tag, and OutBudgetNode and OutCostSum later read those tags as
''' manage-node IDs, so OutManageNode must run first. The Out* methods clear the shared mysuccess
''' flag when a step fails, and that flag alone decides whether the run is reported as a success.
''' </summary>
Public Class ZT_HZYHTender

    ''' <summary>
    ''' Cleared by any step that finds missing or invalid data; Button_Click reads it at the end to
    ''' choose between the success and failure paths. The Out* return values are never checked.
    ''' </summary>
    Private mysuccess As Boolean
    Private myDataAdapter As System.Data.OleDb.OleDbDataAdapter
    Private myDataSet As DataSet
    Private intTopRow As Integer
    Private intCurrentCol As Integer

    ''' <summary>
    ''' Runs the export in sequence: validate path, reset state, unzip the template, open CNN, write
    ''' every table, close CNN, zip. A missing section only clears mysuccess and the export
    ''' continues, so a partial archive is still zipped in that case.
    ''' </summary>
    Public Sub Button_Click()
        '显示进度条
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""

        ' An empty or whitespace-only output path stops the export before any file or database
        ' work and returns focus to the path box.
        If Trim(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        Else
            Dim filename As String
            filename = Tenderfrm.TextBox1.Text

            Dim index As Integer

            ' An existing ZT_PGuid is reused, so repeated exports in one session share the same
            ' project ID; a new upper-case GUID is created only on the first export.
            If ZT_PGuid = "" Then
                ZT_PGuid = Guid.NewGuid.ToString.ToUpper
            End If

            '导出项目的路径
            If My.Computer.FileSystem.FileExists(filename) = True Then
                ' Any earlier file at the target path is removed first, so the zip step writes to
                ' a fresh file.
                My.Computer.FileSystem.DeleteFile(filename)
            End If

            ' Set to True before the steps run, so a failure left from an earlier click does not
            ' carry into this run.
            mysuccess = True
            initPath()

            '开始导出 -
            Tenderfrm.Label2.Text = "正在准备导出数据..."
            Tenderfrm.ProgressBar1.Value = 10

            '解压文件
            If UnzipZTFile(ZT_MbPath, ZT_TempPath) = False Then
                ' Returns before connectdatebase is called, so there is no connection to close on
                ' this path.
                MsgBox("解压失败！")
                Exit Sub
            End If

            '连接项目
            connectdatebase()

            ' The Catch closes CNN and rethrows, so a failed insert or a conversion error in any
            ' step leaves no open connection behind, and the exception still reaches the caller.
            Try
            Tenderfrm.Label2.Text = "正在导出项目划分表 ..."
            Tenderfrm.ProgressBar1.Value = 20

            '导出项目划分表
            OutProject()
            ' Must follow OutProject and come before the OutBudgetNode calls and OutCostSum,
            ' because it fills the column-1 GUID tags of row 1 and the section rows that those
            ' methods read.
            OutManageNode()

            Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."

            ' The integer sign is converted to the String parameter, so 1 matches a column-21 tag
            ' of "1". A return of -1 means no such section row exists, and the export goes on
            ' without that section.
            index = GetPositionBySign(1)
            If index <> -1 Then
                OutBudgetNode(index)
            Else
                MsgBox("建筑工程，没有找到！")
                mysuccess = False
            End If

            Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."
            Tenderfrm.ProgressBar1.Value = 30
            index = GetPositionBySign(2)
            If index <> -1 Then
                OutBudgetNode(index)
            Else
                MsgBox("机电设备及安装工程，没有找到！")
                mysuccess = False
            End If

            Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."
            Tenderfrm.ProgressBar1.Value = 40
            index = GetPositionBySign(11)
            If index <> -1 Then
                OutBudgetNode(index)
            Else
                MsgBox("金属结构设备及安装工程，没有找到！")
                mysuccess = False
            End If

            Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."
            Tenderfrm.ProgressBar1.Value = 50
            index = GetPositionBySign(4)
            If index <> -1 Then
                OutMeasuresNode(index)
            Else
                MsgBox("施工临时工程，没有找到！")
                mysuccess = False
            End If

            Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
            Tenderfrm.ProgressBar1.Value = 60
            index = GetPositionBySign(5)
            If index <> -1 Then
                OutOtherNode(index)
            Else
                MsgBox("其他项目，没有找到！")
                mysuccess = False
            End If

            Tenderfrm.Label2.Text = "正在导出招标材料要求表..."
            Tenderfrm.ProgressBar1.Value = 70
            '导出招标清单
            OutBasicList()

            Tenderfrm.Label2.Text = "正在导出招标标底费用汇总表..."
            Tenderfrm.ProgressBar1.Value = 80
            '导出汇总表
            OutCostSum()

            '更新一下前台运行的项目参数(之后标底参数设置表将直接从数据库里查询出来)
            UpdateTenderFile()
            Catch
                ' Closes the connection before the exception propagates; the temp folder is left
                ' in place and nothing is zipped.
                Closeconnectdatebase()
                Throw
            End Try

            ' Reached only when every step finished without an exception, even if mysuccess was
            ' cleared along the way.
            Tenderfrm.ProgressBar1.Value = 90
            '关闭项目
            Closeconnectdatebase()

            '压缩文件
            If ZipZTFile(ZT_TempPath, filename) = False Then
                MsgBox("压缩失败！")
                mysuccess = False
            End If

            Tenderfrm.ProgressBar1.Value = 100
            '如果导出成功则删除掉导出的临时文件
            If mysuccess = True Then
                ' Only a fully successful run deletes ZT_TempPath and closes and disposes the
                ' form. On failure the zip may still have been written, the temp data is kept, and
                ' the form stays open.
                Tenderfrm.Label2.Text = "导出成功！"
                My.Computer.FileSystem.DeleteFile(ZT_TempPath)
                MsgBox("导出成功！")
                Tenderfrm.Close()
                Tenderfrm.Dispose()
            Else
                Tenderfrm.Label2.Text = "导出失败！"
                MsgBox("导出失败！")
            End If


        End If
    End Sub

    '转义SQL字符串中的单引号
    Private Function SqlText(ByVal value As String) As String
        ' Doubles each apostrophe so text can sit inside a single-quoted SQL literal; for example,
        ' O'Neil becomes O''Neil.
        Return Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' Writes the single td_Project row, filled from the values GetValueList6 returns through its
    ''' ByRef arguments. An empty project name clears mysuccess and returns False without inserting.
    ''' </summary>
    Function OutProject() As Boolean
        Dim Proj_Name As String = ""   '项目名称
        Dim Proj_WriteDate As String = ""   '编制时间
        Dim Proj_WriteUnit As String = ""   '编制单位
        Dim Proj_Writer As String = ""  '编制人
        Dim Proj_BuildAdress As String = ""  '工程地址
        Dim Proj_Memo As String = ""    '说明   

        Dim Proj_Investor As String = ""    '建设单位
        Dim Proj_Code As String = ""   '单位代码

        Dim sqlstr As String

        Call GetValueList6(Proj_Name, Proj_WriteDate, Proj_WriteUnit, Proj_Writer, Proj_BuildAdress, Proj_Memo, Proj_Code, Proj_Investor)

        ' Exit Function leaves the default Boolean result, False; Button_Click still goes on to
        ' the next step.
        If Proj_Name = "" Then
            mysuccess = False
            MsgBox("编制时间为空！")
            Exit Function
        End If

        sqlstr = "INSERT INTO  td_Project " & _
                    " (proj_ProjectID,proj_Area,Proj_TenderTotal,proj_Type,proj_Code,proj_Name,Proj_WriteUnit,Proj_Writer,proj_WriteDate,proj_Investor) values ("
        ' The tender total is the sum of columns 17 and 18 of grid row 1; for example, 800000 +
        ' 50000 is written as 850000. The project type is fixed at 2, and all text values pass
        ' through SqlText.
        sqlstr = ((sqlstr & "'" & ZT_PGuid & "'," & ZT_AreaID & "," & (FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue) & ",2") _
                    & ",'" & SqlText(Proj_Memo) & "','" & SqlText(Proj_BuildAdress) & "','" & SqlText(Proj_Investor) & "'") _
                    & ",'" & SqlText(Proj_Writer) & "','" & SqlText(Proj_Name) & "','" & SqlText(Proj_Code) & "')"

        CNN.Execute(sqlstr)

        Return True
    End Function


    '修正一下导出项目的部分信息
    Function UpdateTenderFile() As Boolean
        Dim sqlstr As String
        ' The statement has no WHERE clause, so every row of TenderFile gets the area and the
        ' encrypted project-ID string.
        sqlstr = "update TenderFile set Area=" & ZT_AreaID & ",FileSourceDJ='" & EncryptStr(ZT_PGuid & ";YOUR_FILE_SOURCE_KEY") & "'"

        CNN.Execute(sqlstr)
        Return True

    End Function

    ''' <summary>
    ''' Builds the three-level management tree: a root "整体工程" node, one "单位工程" node for grid row 1,
    ''' and one child per row tagged 1, 2 or 11. The GUIDs it generates are written back into the
    ''' grid tags for later steps.
    ''' </summary>
    Function OutManageNode() As Boolean
        Dim index As Integer    '序号
        Dim sqlstr As String
        Dim mano_TreeID As String
        Dim mano_ParentID As String
        Dim nower As Guid
        '导出标段
        With FXMQD.GridM
            ' Row 1's GUID becomes the ID of the unit node and the parent of every section node.
            ' Once assigned, it is kept in the tag for OutBudgetNode and OutCostSum.
            If .Cell(1, 1).Tag = "" Then
                nower = Guid.NewGuid
                .Cell(1, 1).Tag = nower.ToString.ToUpper
            End If
            mano_ParentID = .Cell(1, 1).Tag

            ' Reopens CNN if it is closed, so the inserts below always have a live connection.
            If CNN.State = ADODB.ObjectStateEnum.adStateClosed Then
                connectdatebase()
            End If

            sqlstr = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
            sqlstr = sqlstr & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_TenderTotal) values "
            ' The root uses the all-zero GUID as its ID, with an empty parent and index code
            ' "001". Its tender total is row 1's column 17 + column 18.
            sqlstr = sqlstr & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000','','001','','整体工程',0,0,0,0,1,1," & (FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue) & ")"
            CNN.Execute(sqlstr)

            sqlstr = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
            sqlstr = sqlstr & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_TenderTotal) values "
            ' The unit node hangs under the zero-GUID root with index code "001001". It carries
            ' the same total as the root.
            sqlstr = sqlstr & "('" & ZT_PGuid & "','" & mano_ParentID & "','00000000-0000-0000-0000-000000000000','001001','','单位工程',1,1,0,0,0,0," & (FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue) & ")"
            CNN.Execute(sqlstr)

            index = 1
            For i = 2 To .Rows - 1

                ' Only rows whose column-21 tag is "1", "2" or "11" become section nodes; these
                ' are the same three signs that Button_Click exports through OutBudgetNode.
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then


                    If .Cell(i, 1).Tag = "" Then
                        nower = Guid.NewGuid
                        .Cell(i, 1).Tag = nower.ToString.ToUpper
                    End If

                    mano_TreeID = .Cell(i, 1).Tag

                    sqlstr = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
                    sqlstr = sqlstr & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_TenderTotal) values "

                    ' index is the running section number. It is used both as mano_Code and,
                    ' through GetTreedxIndex with "001001", to build the index code, so the first
                    ' matching row gets 1, the second 2, and so on.
                    sqlstr = sqlstr & "('" & ZT_PGuid & "','" & mano_TreeID & "','" & mano_ParentID & "','" & GetTreedxIndex("001001", index) & "'," & index

                    ' The row's column-21 tag is written unquoted as mano_SpecType, and the row's
                    ' total is its column 17 + column 18.
                    sqlstr = sqlstr & ",'" & SqlText(.Cell(i, 6).Text) & "',2,0," & .Cell(i, 21).Tag & ",1,0,0," & (FXMQD.GridM.Cell(i, 17).DoubleValue + FXMQD.GridM.Cell(i, 18).DoubleValue) & ")"

                    CNN.Execute(sqlstr)


                    ' index advances only for rows that were inserted, so the numbering has no
                    ' gaps when other rows are skipped.
                    index = index + 1
                End If
            Next
        End With
        Return True

    End Function


    '获取标示
    Function GetPositionBySign(ByVal Asign As String) As Integer
        ' Scans GridM from row 0 and returns the first row whose column-21 tag equals the sign, or
        ' -1 if none does. Duplicate signs resolve to the topmost row.
        Dim index As Integer
        With FXMQD.GridM
            For index = 0 To .Rows - 1
                If .Cell(index, 21).Tag = Asign Then
                    Return index
                End If
            Next
        End With
        Return -1

    End Function



    '导出建筑安装表节点
    Function OutBudgetNode(ByVal AIndex As Integer) As Boolean
        ' Writes one section (sign 1, 2 or 11) and the rows below it into td_BudgetNode. AIndex is
        ' the section row, and its column-1 GUID, set by OutManageNode, is used as
        ' buno_ManageNodeID on every row.
        Dim rank As Integer   '目录等级
        Dim buno_Amount As String
        Dim sqlstr As String
        Dim pp As Integer
        Dim curLevel As Integer  '当前行的等级
        Dim bfb As Integer  '报价比例(新建的时候默认为百分连)

        ' Indexed by outline level from column 5's tag. The slot for a level holds the GUID and
        ' index code of the most recent row seen at that level, and each row's parent is the slot
        ' one level up.
        Dim buno_TreeID(20) As String
        Dim buno_TreedxIndex(20) As String

        Dim mano_ParentID As String
        Dim buno_ParentID As String

        ' Next sequence number to hand out at each level. It starts at 1 and is reset for deeper
        ' levels whenever the outline moves back up.
        Dim nowlevel(20) As Integer   '用于判断当前节点类型
        For i As Integer = 0 To 19
            nowlevel(i) = 1
        Next i

        Dim ponitbill As Integer '标志是否整单
        With FXMQD.GridM
            mano_ParentID = FXMQD.GridM.Cell(1, 1).Tag
            buno_ParentID = FXMQD.GridM.Cell(AIndex, 1).Tag

            ' Column 48 text "1" marks the item as whole-bill; any other text gives 0. The same
            ' rule is applied per row inside the loop.
            If Trim(.Cell(AIndex, 48).Text) = "1" Then
                ponitbill = 1
            Else
                ponitbill = 0
            End If

            sqlstr = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
            sqlstr = sqlstr & "buno_Unit,buno_Amount,buno_Type,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill) values "
            ' The section itself is stored as the tree root, with the all-zero GUID as its ID, an
            ' empty parent, index code "001", type 0 and amount '1'.
            sqlstr = sqlstr & "('" & ZT_PGuid & "','" & buno_ParentID & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) & "'"
            sqlstr = sqlstr & ",'" & SqlText(.Cell(AIndex, 10).Text) & "','1',0,'" & SqlText(.Cell(AIndex, 20).Text) & "','" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text) & "','" & SqlText(.Cell(AIndex, 5).Text) & "'," & ponitbill & ")"
            CNN.Execute(sqlstr)


            ' Seeds the level slots with the section's own level, so rows one level deeper take
            ' the zero-GUID root as their parent and "001" as their index prefix.
            pp = Int(.Cell(AIndex, 5).Tag)
            buno_TreeID(pp) = "00000000-0000-0000-0000-000000000000"
            buno_TreedxIndex(pp) = "001"

            '循环找子节点个数>
            For NowLine = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                ' Walks the rows directly below AIndex. Their count comes from ChildrenCount of
                ' the node m_Root.FindNode returns for AIndex+1, and row AIndex+NowLine is read
                ' each time.
                Dim isFMBC As Integer   '用于判断是否非明细

                isFMBC = -1

                curLevel = Int(.Cell(NowLine + AIndex, 5).Tag)

                ' pp still holds the previous row's level, so this branch runs when the outline
                ' climbs back up. For example, going from level 3 back to level 2 resets the
                ' counters for level 3 and deeper to 1, so a later level-3 row starts again at 1.
                If pp > curLevel Then
                    For counts = curLevel + 1 To 19
                        nowlevel(counts) = 1
                    Next

                End If

                If Trim(.Cell(NowLine + AIndex, 48).Text) = "1" Then
                    ponitbill = 1
                Else
                    ponitbill = 0
                End If

                pp = Int(.Cell(NowLine + AIndex, 5).Tag)

                ' Worked example: section at level 1 ("001"). A level-2 row gets rank 1 and parent
                ' zero GUID. A level-3 row under it gets rank 1 and parent that row. The next
                ' level-2 row gets rank 2.
                rank = nowlevel(pp)

                If .Cell(NowLine + AIndex, 1).Tag = "" Then
                    .Cell(NowLine + AIndex, 1).Tag = Guid.NewGuid.ToString.ToUpper
                End If

                buno_TreeID(pp) = .Cell(NowLine + AIndex, 1).Tag
                ' The index code is derived from the parent level's code plus this row's rank;
                ' pp-1 must be a valid level, so a row level of 0 would index slot -1 and fail.
                buno_TreedxIndex(pp) = GetTreedxIndex(buno_TreedxIndex(pp - 1), rank)

                ' 1 marks a heading row (code and name filled in, quantity empty). 2 marks a
                ' detail row (code, name and quantity filled in) whose column-23 text DEMC
                ' rejects. Any other row stays at -1.
                If (Not (.Cell(NowLine + AIndex, 3).Text = "")) And (Not (.Cell(NowLine + AIndex, 6).Text = "")) And (.Cell(NowLine + AIndex, 12).Text = "") Then
                    isFMBC = 1
                ElseIf (Not (.Cell(NowLine + AIndex, 3).Text = "")) And (Not (.Cell(NowLine + AIndex, 6).Text = "")) And (.Cell(NowLine + AIndex, 12).Text <> "") And (DEMC(.Cell(NowLine + AIndex, 23).Text) = False) Then
                    isFMBC = 2
                End If


                ' Rows left at -1 are not inserted and do not advance the level counter, so the
                ' next sibling reuses the same rank.
                If isFMBC <> -1 Then
                    nowlevel(pp) = rank + 1

                    ' A zero or non-numeric quantity, which includes every heading row, is
                    ' exported as amount "1"; otherwise the cell text is kept as typed.
                    If .Cell(NowLine + AIndex, 12).DoubleValue = 0 Then
                        buno_Amount = "1"
                    Else
                        buno_Amount = .Cell(NowLine + AIndex, 12).Text
                    End If

                    ' Provisional-price items also carry the two price columns (15 and 16), and
                    ' buno_BudgetType is set to 1. Other items get 0 and no price columns.
                    If .Cell(NowLine + AIndex, 23).Text = "暂定价项目" Then
                        bfb = 1   '新建暂定价项目时,报价比例默认为百分连
                        sqlstr = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                        sqlstr = sqlstr & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder,buno_Memo,buno_BudgetType,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill) values "
                        sqlstr = sqlstr & "('" & ZT_PGuid & "','" & buno_ParentID & "','" & .Cell(NowLine + AIndex, 1).Tag & "','" & buno_TreeID(pp - 1) & "','" & buno_TreedxIndex(pp) & "','" & SqlText(.Cell(NowLine + AIndex, 3).Text) & "','" & SqlText(.Cell(NowLine + AIndex, 6).Text) & "'"
                        sqlstr = (sqlstr & ",'" & SqlText(.Cell(NowLine + AIndex, 10).Text) & "','" & SqlText(buno_Amount) & "'," & isFMBC)
                        ' In Visual Basic, comparing a String to Nothing with = is also true for
                        ' an empty string, so a blank price cell is written as SQL null rather
                        ' than 0.
                        If .Cell(NowLine + AIndex, 15).Text = Nothing Then
                            sqlstr = sqlstr & ",null"
                        Else
                            sqlstr = sqlstr & "," & .Cell(NowLine + AIndex, 15).DoubleValue
                        End If

                        If .Cell(NowLine + AIndex, 16).Text = Nothing Then
                            sqlstr = sqlstr & ",null" & ",'" & SqlText(.Cell(NowLine + AIndex, 20).Text) & "'," & bfb & ",'" & SqlText(.Cell(NowLine + AIndex, 19).Text) & "','" & SqlText(.Cell(NowLine + AIndex, 7).Text) & "','" & SqlText(.Cell(NowLine + AIndex, 5).Text) & "'," & ponitbill & ")"
                        Else
                            sqlstr = sqlstr & "," & .Cell(NowLine + AIndex, 16).DoubleValue & ",'" & SqlText(.Cell(NowLine + AIndex, 20).Text) & "'," & bfb & ",'" & SqlText(.Cell(NowLine + AIndex, 19).Text) & "','" & SqlText(.Cell(NowLine + AIndex, 7).Text) & "','" & SqlText(.Cell(NowLine + AIndex, 5).Text) & "'," & ponitbill & ")"
                        End If
                    Else
                        bfb = 0  '非暂定价时,报价比例默认0
                        sqlstr = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                        sqlstr = sqlstr & "buno_Unit,buno_Amount,buno_Type,buno_Memo,buno_BudgetType,buno_JobContent,buno_JobIdentity,buno_Code,buno_PonitBill) values "
                        sqlstr = sqlstr & "('" & ZT_PGuid & "','" & buno_ParentID & "','" & .Cell(NowLine + AIndex, 1).Tag & "','" & buno_TreeID(pp - 1) & "','" & buno_TreedxIndex(pp) & "','" & SqlText(.Cell(NowLine + AIndex, 3).Text) & "','" & SqlText(.Cell(NowLine + AIndex, 6).Text) & "'"
                        sqlstr = (sqlstr & ",'" & SqlText(.Cell(NowLine + AIndex, 10).Text) & "','" & SqlText(buno_Amount) & "'," & isFMBC)
                        sqlstr = sqlstr & ",'" & SqlText(.Cell(NowLine + AIndex, 20).Text) & "'," & bfb & ",'" & SqlText(.Cell(NowLine + AIndex, 19).Text) & "','" & SqlText(.Cell(NowLine + AIndex, 7).Text) & "','" & SqlText(.Cell(NowLine + AIndex, 5).Text) & "'," & ponitbill & ")"
                    End If
                    CNN.Execute(sqlstr)
                End If

            Next

        End With
        Return True

    End Function

    ''' <summary>
    ''' Same tree walk and row rules as OutBudgetNode, but for the temporary-works section into
    ''' td_MeasuresNode. There is no whole-bill flag, no price columns and no provisional-price
    ''' branch.
    ''' </summary>
    Function OutMeasuresNode(ByVal AIndex As Integer) As Boolean
        Dim rank As Integer   '目录等级
        Dim meno_Amount As String
        Dim sqlstr As String
        Dim pp As Integer
        Dim curLevel As Integer  '当前行的等级

        Dim meno_TreeID(20) As String
        Dim meno_TreedxIndex(20) As String

        Dim meno_ParentID As String

        Dim nowlevel(20) As Integer   '用于判断当前节点类型
        For i As Integer = 0 To 19
            nowlevel(i) = 1
        Next i


        With FXMQD.GridM

            ' This zero GUID fills meno_ManageNodeID on every row, so measures nodes are not tied
            ' to any section GUID from OutManageNode.
            meno_ParentID = "00000000-0000-0000-0000-000000000000"

            sqlstr = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
            sqlstr = sqlstr & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_JobContent,meno_JobIdentity,meno_Code) values "
            sqlstr = sqlstr & "('" & ZT_PGuid & "','" & meno_ParentID & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) & "'"
            sqlstr = sqlstr & ",'" & SqlText(.Cell(AIndex, 10).Text) & "','1',0,'" & SqlText(.Cell(AIndex, 20).Text) & "','" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text) & "','" & SqlText(.Cell(AIndex, 5).Text) & "')"
            CNN.Execute(sqlstr)


            pp = Int(.Cell(AIndex, 5).Tag)
            meno_TreeID(pp) = "00000000-0000-0000-0000-000000000000"
            meno_TreedxIndex(pp) = "001"

            '循环找子节点个数>
            For NowLine = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount

                Dim isFMBC As Integer   '用于判断是否非明细

                isFMBC = -1

                curLevel = Int(.Cell(NowLine + AIndex, 5).Tag)

                If pp > curLevel Then
                    For counts = curLevel + 1 To 19
                        nowlevel(counts) = 1
                    Next

                End If

                pp = Int(.Cell(NowLine + AIndex, 5).Tag)

                rank = nowlevel(pp)

                If .Cell(NowLine + AIndex, 1).Tag = "" Then
                    .Cell(NowLine + AIndex, 1).Tag = Guid.NewGuid.ToString.ToUpper
                End If

                meno_TreeID(pp) = .Cell(NowLine + AIndex, 1).Tag
                meno_TreedxIndex(pp) = GetTreedxIndex(meno_TreedxIndex(pp - 1), rank)

                ' Same heading/detail classification as in OutBudgetNode: 1 for heading rows, 2
                ' for detail rows that DEMC rejects, and other rows are skipped.
                If (Not (.Cell(NowLine + AIndex, 3).Text = "")) And (Not (.Cell(NowLine + AIndex, 6).Text = "")) And (.Cell(NowLine + AIndex, 12).Text = "") Then
                    isFMBC = 1
                ElseIf (Not (.Cell(NowLine + AIndex, 3).Text = "")) And (Not (.Cell(NowLine + AIndex, 6).Text = "")) And (.Cell(NowLine + AIndex, 12).Text <> "") And (DEMC(.Cell(NowLine + AIndex, 23).Text) = False) Then
                    isFMBC = 2
                End If

                If isFMBC <> -1 Then
                    nowlevel(pp) = rank + 1

                    If .Cell(NowLine + AIndex, 12).DoubleValue = 0 Then
                        meno_Amount = "1"
                    Else
                        meno_Amount = .Cell(NowLine + AIndex, 12).Text
                    End If

                    sqlstr = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                    sqlstr = sqlstr & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_JobContent,meno_JobIdentity,meno_Code) values "
                    sqlstr = sqlstr & "('" & ZT_PGuid & "','" & meno_ParentID & "','" & .Cell(NowLine + AIndex, 1).Tag & "','" & meno_TreeID(pp - 1) & "','" & meno_TreedxIndex(pp) & "','" & SqlText(.Cell(NowLine + AIndex, 3).Text) & "','" & SqlText(.Cell(NowLine + AIndex, 6).Text) & "'"
                    sqlstr = sqlstr & ",'" & SqlText(.Cell(NowLine + AIndex, 10).Text) & "','" & SqlText(meno_Amount) & "'," & isFMBC
                    sqlstr = sqlstr & ",'" & SqlText(.Cell(NowLine + AIndex, 20).Text) & "','" & SqlText(.Cell(NowLine + AIndex, 19).Text) & "','" & SqlText(.Cell(NowLine + AIndex, 7).Text) & "','" & SqlText(.Cell(NowLine + AIndex, 5).Text) & "')"
                    CNN.Execute(sqlstr)

                End If

            Next

        End With
        Return True

    End Function

    '导出其他表节点
    Function OutOtherNode(ByVal AIndex As Integer) As Boolean
        ' Writes the other-items section into td_OtherNode. It adds a fixed root and the section
        ' row, then the rows below using the same level tracking, and chooses price, total and pay
        ' sign per row.
        Dim rank As Integer   '目录等级
        Dim othe_Amount As String
        Dim sqlstr As String
        Dim pp As Integer
        Dim curLevel As Integer  '当前行的等级

        Dim othe_TreeID(20) As String
        Dim othe_TreedxIndex(20) As String

        Dim othe_ParentID As String

        Dim myPrice As Double

        Dim mysign As Integer

        Dim nowlevel(20) As Integer   '用于判断当前节点类型
        For i As Integer = 0 To 19
            nowlevel(i) = 1
        Next i


        With FXMQD.GridM

            othe_ParentID = "00000000-0000-0000-0000-000000000000"


            ' A fixed root named "根" with the all-zero GUID as its ID, index code "001", type 0
            ' and pay sign 0.
            sqlstr = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            sqlstr = sqlstr & "otno_Unit,otno_Amount,otno_Memo,otno_Type,otno_PaySign) values "
            sqlstr = sqlstr & "('" & ZT_PGuid & "','" & othe_ParentID & "','00000000-0000-0000-0000-000000000000','',"
            sqlstr = sqlstr & "'001','根','qt'"

            sqlstr = sqlstr & ",'根','1'"

            sqlstr = sqlstr & ",'',0,0)"
            CNN.Execute(sqlstr)


            If .Cell(AIndex, 1).Tag = "" Then
                .Cell(AIndex, 1).Tag = Guid.NewGuid.ToString.ToUpper
            End If

            sqlstr = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            sqlstr = sqlstr & "otno_Unit,otno_Amount,otno_Memo,otno_Type,otno_PaySign) values "
            ' The section row becomes the single child of the root, with index code "001001", type
            ' 5 and pay sign 2. It gets a GUID tag first if it had none.
            sqlstr = sqlstr & "('" & ZT_PGuid & "','" & othe_ParentID & "','" & .Cell(AIndex, 1).Tag & "','00000000-0000-0000-0000-000000000000'"
            sqlstr = sqlstr & ",'001001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) & "','" & SqlText(.Cell(AIndex, 10).Text) & "','1'"

            sqlstr = sqlstr & ",'" & SqlText(.Cell(AIndex, 20).Text) & "',5,2)"
            CNN.Execute(sqlstr)


            ' Descendants are numbered under "001001", so a row one level below the section takes
            ' the section's GUID as its parent.
            pp = Int(.Cell(AIndex, 5).Tag)
            othe_TreeID(pp) = .Cell(AIndex, 1).Tag
            othe_TreedxIndex(pp) = "001001"

            '循环找子节点个数>
            For NowLine = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount

                curLevel = Int(.Cell(NowLine + AIndex, 5).Tag)

                If pp > curLevel Then
                    For counts = curLevel + 1 To 19
                        nowlevel(counts) = 1
                    Next
                End If

                pp = Int(.Cell(NowLine + AIndex, 5).Tag)

                rank = nowlevel(pp)

                If .Cell(NowLine + AIndex, 1).Tag = "" Then
                    .Cell(NowLine + AIndex, 1).Tag = Guid.NewGuid.ToString.ToUpper
                End If

                othe_TreeID(pp) = .Cell(NowLine + AIndex, 1).Tag
                othe_TreedxIndex(pp) = GetTreedxIndex(othe_TreedxIndex(pp - 1), rank)

                ' Unlike the budget and measures tables, the quantity column is not checked: any
                ' row with a code and name that DEMC rejects is exported.
                If (Not (.Cell(NowLine + AIndex, 3).Text = "")) And (Not (.Cell(NowLine + AIndex, 6).Text = "")) And (DEMC(.Cell(NowLine + AIndex, 23).Text) = False) Then
                    nowlevel(pp) = rank + 1
                    ' Without a quantity, the row is exported as 1 unit priced at its column-17
                    ' value; for example, an empty quantity with 5000 in column 17 gives amount 1
                    ' and price 5000. Otherwise the quantity and the column-15 unit price are
                    ' used.
                    If .Cell(NowLine + AIndex, 12).DoubleValue = 0 Then
                        othe_Amount = "1"
                        myPrice = .Cell(NowLine + AIndex, 17).DoubleValue

                    Else
                        othe_Amount = .Cell(NowLine + AIndex, 12).Text
                        myPrice = .Cell(NowLine + AIndex, 15).DoubleValue
                    End If


                    ' The column-21 tag is converted to Integer. A non-numeric tag raises a
                    ' conversion error, which Button_Click's Catch handles by closing the
                    ' connection and rethrowing.
                    mysign = .Cell(NowLine + AIndex, 21).Tag

                    If .Cell(NowLine + AIndex, 23).Text = "暂定价项目" Then

                        sqlstr = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        sqlstr = sqlstr & "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign) values "
                        sqlstr = sqlstr & "('" & ZT_PGuid & "','" & othe_ParentID & "','" & .Cell(NowLine + AIndex, 1).Tag & "','" & othe_TreeID(pp - 1) & "','" & othe_TreedxIndex(pp) & "','" & SqlText(.Cell(NowLine + AIndex, 3).Text) & "','" & SqlText(.Cell(NowLine + AIndex, 6).Text) & "'"
                        sqlstr = (sqlstr & ",'" & SqlText(.Cell(NowLine + AIndex, 10).Text) & "','" & SqlText(othe_Amount) & "'," & myPrice)
                        sqlstr = sqlstr & ",'" & SqlText(.Cell(NowLine + AIndex, 20).Text) & "'," & mysign & ",1)"


                    ' Tag 53 rows store price and pay sign 1 like provisional items, and
                    ' additionally store column 17 as otno_Total.
                    ElseIf .Cell(NowLine + AIndex, 21).Tag = 53 Then

                        sqlstr = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        sqlstr = sqlstr & "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign,otno_Total) values "
                        sqlstr = sqlstr & "('" & ZT_PGuid & "','" & othe_ParentID & "','" & .Cell(NowLine + AIndex, 1).Tag & "','" & othe_TreeID(pp - 1) & "','" & othe_TreedxIndex(pp) & "','" & SqlText(.Cell(NowLine + AIndex, 3).Text) & "','" & SqlText(.Cell(NowLine + AIndex, 6).Text) & "'"
                        sqlstr = (sqlstr & ",'" & SqlText(.Cell(NowLine + AIndex, 10).Text) & "','" & SqlText(othe_Amount) & "'," & myPrice)
                        sqlstr = sqlstr & ",'" & SqlText(.Cell(NowLine + AIndex, 20).Text) & "'," & mysign & ",1," & .Cell(NowLine + AIndex, 17).DoubleValue & ")"

                    Else
                        ' All remaining rows are stored with a null price and pay sign 2.
                        sqlstr = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                        sqlstr = sqlstr & "otno_Unit,otno_Amount,otno_Price,otno_Memo,otno_Type,otno_PaySign) values "
                        sqlstr = sqlstr & "('" & ZT_PGuid & "','" & othe_ParentID & "','" & .Cell(NowLine + AIndex, 1).Tag & "','" & othe_TreeID(pp - 1) & "','" & othe_TreedxIndex(pp) & "','" & SqlText(.Cell(NowLine + AIndex, 3).Text) & "','" & SqlText(.Cell(NowLine + AIndex, 6).Text) & "'"
                        sqlstr = (sqlstr & ",'" & SqlText(.Cell(NowLine + AIndex, 10).Text) & "','" & SqlText(othe_Amount) & "',null")
                        sqlstr = sqlstr & ",'" & SqlText(.Cell(NowLine + AIndex, 20).Text) & "'," & mysign & ",2)"

                    End If

                    CNN.Execute(sqlstr)

                End If

            Next

        End With
        Return True

    End Function


    ''' <summary>
    ''' Exports provisional-price materials from FCLK.GRID1 into td_BasicList. Columns are looked up
    ''' by GRID_COL from their header names where names are given, and by fixed positions otherwise.
    ''' </summary>
    Function OutBasicList() As Boolean
        Dim index As Integer
        Dim mypricetype As Integer
        Dim myLeibie As Integer
        Dim BSql As String

        With FCLK.GRID1
            mypricetype = 2
            For index = 1 To .Rows - 1

                ' Only rows whose provisional-material column reads "暂定价材料" are exported; all
                ' other materials are ignored.
                If .Cell(index, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    If .Cell(index, GRID_COL("招标材料GUID")).Text = "" Then
                        ' The new GUID is written back into the grid cell, so the same material
                        ' keeps its ID if the export is run again.
                        .Cell(index, GRID_COL("招标材料GUID")).Text = Guid.NewGuid.ToString.ToUpper
                    End If


                    ' The material type comes from GetBasictypeByCode using the code in column 1.
                    myLeibie = GetBasictypeByCode(.Cell(index, 1).Text)

                    BSql = "INSERT INTO td_BasicList (bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                    BSql = BSql & ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values "
                    BSql = BSql & "('" & ZT_PGuid & "','" & SqlText(.Cell(index, GRID_COL("招标材料GUID")).Text) & "','" & SqlText(.Cell(index, 1).Text) & "','" & SqlText(.Cell(index, 2).Text) & "'"
                    ' The usage amount is converted from its numeric value and written inside
                    ' quotes, while the price (column 8) is written as a bare number.
                    BSql = BSql & ",'" & SqlText(.Cell(index, 3).Text) & "','" & SqlText(.Cell(index, 4).Text) & "', '" & .Cell(index, GRID_COL("用量")).DoubleValue & "'," & .Cell(index, 8).DoubleValue
                    BSql = BSql & "," & myLeibie & "," & mypricetype & ",0," & .Cell(index, 7).DoubleValue & ",'" & SqlText(.Cell(index, GRID_COL("备注")).Text) & "')"

                    CNN.Execute(BSql)


                End If


            Next
        End With
        Return True

    End Function

    '汇总表倒出
    Function OutCostSum() As Boolean
        ' Writes td_CostSum: one row per section tagged 1, 2 or 11 (cost type 1), per tag 4 row
        ' (type 2) and per tag 5 row (type 3). Two totals follow: a unit total and a whole-project
        ' total.
        Dim index As Integer    '序号
        Dim sqlstr As String

        Dim temptotal As Double
        Dim cc As Double

        temptotal = 0
        cc = 0
        '导出标段
        With FXMQD.GridM


            For index = 1 To .Rows - 1
                ' Each section row is keyed by the GUID OutManageNode stored in its column-1 tag,
                ' and its column 17 + column 18 total is added into temptotal.
                If .Cell(index, 21).Tag = "1" Or .Cell(index, 21).Tag = "2" Or .Cell(index, 21).Tag = "11" Then
                    cc = .Cell(index, 17).DoubleValue + .Cell(index, 18).DoubleValue
                    temptotal = temptotal + cc

                    sqlstr = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    sqlstr = sqlstr & "('" & ZT_PGuid & "','" & .Cell(index, 1).Tag & "',1,'" & SqlText(.Cell(index, 6).Text) & "'," & cc & ")"

                    CNN.Execute(sqlstr)

                End If

                ' Rows tagged 4 and 5 are not tied to a section; they use the all-zero GUID and
                ' are not added into temptotal.
                If .Cell(index, 21).Tag = "4" Then
                    cc = .Cell(index, 17).DoubleValue + .Cell(index, 18).DoubleValue

                    sqlstr = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    sqlstr = sqlstr & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',2,'" & SqlText(.Cell(index, 6).Text) & "'," & cc & ")"

                    CNN.Execute(sqlstr)

                End If

                If .Cell(index, 21).Tag = "5" Then
                    cc = .Cell(index, 17).DoubleValue + .Cell(index, 18).DoubleValue

                    sqlstr = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    sqlstr = sqlstr & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',3,'" & SqlText(.Cell(index, 6).Text) & "'," & cc & ")"

                    CNN.Execute(sqlstr)

                End If


            Next

            ' The unit total is the sum of the section rows only; for example, sections of 100,
            ' 200 and 300 give 600, keyed by row 1's GUID.
            sqlstr = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            sqlstr = sqlstr & "('" & ZT_PGuid & "','" & .Cell(1, 1).Tag & "',1,'单位工程'," & temptotal & ")"

            CNN.Execute(sqlstr)

            ' The whole-project total is read directly from row 1's column 17 + column 18, not
            ' summed from the rows written above.
            cc = .Cell(1, 17).DoubleValue + .Cell(1, 18).DoubleValue
            sqlstr = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            sqlstr = sqlstr & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',1,'整体工程'," & cc & ")"
            CNN.Execute(sqlstr)

        End With
        Return True

    End Function


End Class
