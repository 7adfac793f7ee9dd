' Exports the open project's bid data into a copy of a template database, one table per kind of
' record. Button_Click drives the whole run. It checks the output path, copies the template to a
' temp path and opens the shared connection CNN. It then calls the Out* methods in a fixed order.
' Each method reads rows from FXMQD.GridM or the Module4 resource grids and issues INSERT
' statements keyed by ZT_PGuid. GridM rows are grouped by a section tag in column 21 and a level
' tag in column 5. Missing GUIDs are written back into cell tags, so later exporters reuse the
' same IDs. On an exception the temp file is removed. Otherwise it is copied to the chosen path.
Imports ADODB
Imports FlexCell
Public Class ZT_JXTXBid
    ''' <summary>
    ''' Set to True at the start of each export and cleared only by OutBidInfo when the write date
    ''' is empty. It decides the final message and whether the temp file is deleted and the form
    ''' closed.
    ''' </summary>
    Dim mysuccess As Boolean
    Dim myDataAdapter As OleDb.OleDbDataAdapter
    Dim myDataSet As DataSet
    ''' <summary>
    ''' Doubles every single quote so a value can sit inside a quoted SQL string literal. For
    ''' example, a'b becomes a''b. Every free-text cell value inserted below goes through this.
    ''' </summary>
    Private Function SqlText(ByVal AValue As String) As String
        Return Replace(AValue, "'", "''")
    End Function
    ''' <summary>
    ''' Scans GridM from row 0 and returns the first row whose column 21 tag equals the given
    ''' section sign, or -1 if none does. Button_Click uses this to find the section root rows for
    ''' signs 1, 2, 11, 4 and 5. Only the first matching row is found, so a second row with the same
    ''' sign is never exported as a section root.
    ''' </summary>
    Public Function GetPositionBySign(ByVal Asign As String) As Integer
        With FXMQD.GridM
            Dim I As Integer
            For I = 0 To .Rows - 1
                If .Cell(I, 21).Tag = Asign Then
                    Return I
                End If
            Next
        End With
        Return -1
    End Function
    Dim intTopRow, intCurrentCol As Integer
    ''' <summary>
    ''' Runs the whole export. The call order matters. OutManageNode stores GUIDs in column 1 tags
    ''' of section rows, and OutBudgetNode and OutCostSum later read those tags as manage node IDs.
    ''' Likewise, GUIDs put into resource grid tags by OutBasicListFX_Bid are not reread here, but
    ''' are kept on the grids.
    ''' </summary>
    Public Sub Button_Click()
        Dim strOutName As String
        strOutName = Tenderfrm.TextBox1.Text
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        ' A blank or whitespace-only output path returns focus to the text box and stops before
        ' any file or database work is done.
        If Trim(strOutName) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        Call Jllevel()
        ' An existing project GUID is kept. Otherwise a new upper-case one is made, and every row
        ' inserted in this class carries it as its project ID.
        If ZT_PGuid = "" Then
            ZT_PGuid = System.Guid.NewGuid.ToString.ToUpper
        End If
        ' Removes any previous output file up front, so the final FileCopy writes a fresh file.
        If My.Computer.FileSystem.FileExists(strOutName) Then
            My.Computer.FileSystem.DeleteFile(strOutName)
        End If
        mysuccess = True
        Call initPath()
        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' All INSERTs go into the temp copy, so the template at ZT_MbPath is left unchanged and
        ' can be reused for the next export.
        FileCopy(ZT_MbPath, ZT_TempPath)

        ' The connection is opened before the Try. The catch block therefore only covers failures
        ' that happen once the connection exists.
        Call connectdatebase()
        Try

        Tenderfrm.Label2.Text = "正在导出项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 15
        ' Project and version rows are written before the recalculation calls below. The
        ' recalculation calls run before any grid-reading exporter.
        Call OutProject()
        Call OutVerInfo()
        '合计计算
        Call CLCXJS.Jsdjhejzj()
        Call CompelseBasic()
        Call CLSJCL.qddjfxb()
        '导入管理节点
        Call OutManageNode()


        Dim ANode As Integer
        '导入概算节点，概算节点在表格中第21列的标记为1
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."
        ' Each section is exported only if its marker row exists. Signs 1, 2 and 11 go through
        ' OutBudgetNode, sign 4 through OutMeasuresNode and sign 5 through OutOtherNode.
        ANode = GetPositionBySign(1)
        If ANode <> -1 Then
            Call OutBudgetNode(ANode)
        End If

        '机电设备及安装工程
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 20
        '导入机电设备及安装工程节点
        ANode = GetPositionBySign(2)
        If ANode <> -1 Then
            Call OutBudgetNode(ANode)
        End If
        '金属结构设备及安装工程
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 25
        ANode = GetPositionBySign(11)
        If ANode <> -1 Then
            Call OutBudgetNode(ANode)
        End If
        '导入措施节点
        Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 30
        ANode = GetPositionBySign(4)
        If ANode <> -1 Then
            Call OutMeasuresNode(ANode)
        End If

        Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 35
        ANode = GetPositionBySign(5)
        If ANode <> -1 Then
            Call OutOtherNode(ANode)
        End If

        Tenderfrm.Label2.Text = "正在导出招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 40
        Call OutBasicList()

        Tenderfrm.Label2.Text = "正在导出工程造价汇总表..."
        Tenderfrm.ProgressBar1.Value = 45
        Call OutCostSum()

        Tenderfrm.Label2.Text = "正在导出投标信息表 ..."
        Tenderfrm.ProgressBar1.Value = 50
        ' OutBidInfo's return value is not checked. When the write date is empty, the remaining
        ' exporters still run and only mysuccess records the failure.
        Call OutBidInfo()
        Tenderfrm.Label2.Text = "正在导出工料机汇总表 ..."
        Tenderfrm.ProgressBar1.Value = 55
        Call OutBasicListFX_Bid()

        Tenderfrm.Label2.Text = "正在导出清单工料机分析表 ..."
        Tenderfrm.ProgressBar1.Value = 60
        Call OutBudgetBasicList_Bid()

        Tenderfrm.Label2.Text = "正在导出清单套价分析表 ..."
        Tenderfrm.ProgressBar1.Value = 70
        Call OutBudgetCalc_Bid()

        Tenderfrm.Label2.Text = "正在导出单价分析表 ..."
        Tenderfrm.ProgressBar1.Value = 75
        Call OutPriceAnalysis_Bid()

        Tenderfrm.Label2.Text = "正在导出混凝土配合比分析表 ..."
        Tenderfrm.ProgressBar1.Value = 85
        Call OutConcreteAnalysis_Bid()

        Tenderfrm.Label2.Text = "正在导出施工机械台班分析表 ..."
        Tenderfrm.ProgressBar1.Value = 90
        Call OutMachineryAnalysis_Bid()
        '记录项目名称
        Call UpdateBidFile()
        Catch
            ' Closes the connection before deleting the temp file. Throw then rethrows the
            ' original exception to the caller, leaving the output path without a file, since it
            ' was deleted above.
            Call Closeconnectdatebase()
            If My.Computer.FileSystem.FileExists(ZT_TempPath) Then
                My.Computer.FileSystem.DeleteFile(ZT_TempPath)
            End If
            Throw
        End Try

        Tenderfrm.ProgressBar1.Value = 95
        Call Closeconnectdatebase()


        ' The temp file is copied to the output path whether or not mysuccess is still True. On
        ' failure the temp file is kept and the form stays open.
        FileCopy(ZT_TempPath, strOutName)
        Tenderfrm.ProgressBar1.Value = 100
        If mysuccess = True Then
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
    ''' Inserts the single td_Project row, using the project name from GetPValuebyCode("GCMC") and a
    ''' fixed type of 2.
    ''' </summary>
    Public Function OutProject() As Boolean
        Dim stradd As String
        stradd = "INSERT INTO  td_Project  (proj_ProjectID,proj_Name,proj_Type) values ("
        stradd = stradd & "'" & ZT_PGuid & "','" & SqlText(GetPValuebyCode("GCMC")) & "',2)"
        CNN.Execute(stradd)
        Return True
    End Function
    ''' <summary>
    ''' Inserts the version row. ZT_AreaID is placed unquoted, so it must be numeric text. The
    ''' budget and struct values are the fixed numbers 3 and 1.
    ''' </summary>
    Public Function OutVerInfo() As Boolean
        Dim stradd As String
        stradd = "INSERT INTO  td_VerInfo (vein_ProjectID,vein_AreaID,vein_Budget,vein_Struct) values ("
        stradd = stradd & "'" & ZT_PGuid & "'," & ZT_AreaID & "," & 3 & "," & 1 & ")"
        CNN.Execute(stradd)
        Return True
    End Function
    ''' <summary>
    ''' Not called by Button_Click. The UPDATE has no WHERE clause, so every row of td_BidInfo gets
    ''' the same project ID, names, date and code value.
    ''' </summary>
    Public Function UpdateBidinfo() As Boolean
        Dim UpdateSQL As String
        Dim Awritedate, Aname, Acorporate, Awriter As String
        Awritedate = "" : Aname = "" : Acorporate = "" : Awriter = ""
        Call GetValueList(Awritedate, Aname, Acorporate, Awriter)
        UpdateSQL = "update  td_BidInfo  set biin_ProjectID='" & ZT_PGuid & "',biin_Name='" & SqlText(Aname) & "'"
        UpdateSQL = UpdateSQL & ",biin_Corporate='" & SqlText(Acorporate) & "',biin_Writer='" & SqlText(Awriter) & "'"
        UpdateSQL = UpdateSQL & ",biin_WriteDate='" & SqlText(Awritedate) & "',biin_bugdtdogid='" & NetDog.dogCode.ToString & "'"
        CNN.Execute(UpdateSQL)
        Return True
    End Function
    ''' <summary>
    ''' Sets FileSource on every BidFile row to the encrypted project name. The escaping is applied
    ''' after encryption, so quotes in the encrypted text are also doubled.
    ''' </summary>
    Public Function UpdateBidFile() As Boolean
        Dim strFileSource As String
        strFileSource = GetPValuebyCode("GCMC")
        Dim strSQL As String = "update BidFile set FileSource='" & SqlText(EncryptStr(strFileSource)) & "'"
        CNN.Execute(strSQL)
        Return True
    End Function
    ''' <summary>
    ''' Builds the management tree. It writes a root "整体工程" with the all-zero GUID and an empty
    ''' parent. Then it writes one unit node whose ID is the row 1 column 1 tag, parented to the
    ''' root. Finally it adds one child under the unit node for each row tagged 1, 2 or 11. Each
    ''' total is column 17 plus column 18; for example, 100.5 and 20 give 120.5.
    ''' </summary>
    Public Function OutManageNode() As Boolean
        Dim ParGUID, strsql As String
        Dim codeidx As Integer
        Dim strProID As String
        With FXMQD.GridM
            strProID = FXMQD.GridM.Cell(1, 1).Tag
            ' Reopens the shared connection if it is closed, so the method also works when called
            ' outside Button_Click.
            If CNN.State = ConnectionState.Closed Then
                Call connectdatebase()
            End If
            strsql = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
            strsql = strsql & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
            strsql = strsql & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000','','001','','整体工程',0,0,0,0,1,1," & .Cell(1, 17).DoubleValue + .Cell(1, 18).DoubleValue & ")"
            CNN.Execute(strsql)
            strsql = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
            strsql = strsql & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
            strsql = strsql & "('" & ZT_PGuid & "','" & strProID & "','00000000-0000-0000-0000-000000000000','001001','','单位工程',1,1,0,0,0,0," & .Cell(1, 17).DoubleValue + .Cell(1, 18).DoubleValue & ")"
            CNN.Execute(strsql)
            codeidx = 1
            ' Starts at row 2, since row 1 was written above as the unit node.
            For i = 2 To .Rows - 1
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    ' A missing GUID is created and stored back in the tag. OutBudgetNode,
                    ' OutCostSum and the analysis exporters read this same tag as the section's
                    ' manage node ID.
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid.ToString().ToUpper()
                    End If
                    ParGUID = .Cell(i, 1).Tag
                    strsql = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
                    strsql = strsql & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
                    ' codeidx counts only exported section rows, starting at 1. The first section
                    ' gets GetTreedxIndex("001001", 1) with code 1, the second gets counter 2, and
                    ' so on.
                    strsql = strsql & "('" & ZT_PGuid & "','" & ParGUID & "','" & strProID & "','" & GetTreedxIndex("001001", codeidx) & "'," & codeidx
                    ' The column 21 tag is inserted unquoted as mano_SpecType, so the section sign
                    ' itself (1, 2 or 11) is stored as a number.
                    strsql = strsql & ",'" & SqlText(.Cell(i, 6).Text) & "',2,0," & .Cell(i, 21).Tag & ",1,0,0," & FXMQD.GridM.Cell(i, 17).DoubleValue + FXMQD.GridM.Cell(i, 18).DoubleValue & ")"
                    CNN.Execute(strsql)
                    codeidx = codeidx + 1
                End If
            Next
        End With
        Return True
    End Function
    ''' <summary>
    ''' Exports one building section as a budget tree. The section row at AIndex becomes the root,
    ''' with the all-zero GUID, an empty parent and IdxCode "001". The loop then visits the
    ''' ChildrenCount grid rows directly below AIndex, so those rows must be contiguous in the grid.
    ''' Per level, strSMId holds the last row ID, StrMidx its index code and intIdx the next sibling
    ''' number.
    ''' </summary>
    Public Function OutBudgetNode(ByVal AIndex As Integer) As Boolean
        Dim curValue As Double
        Dim ALevDz As Integer
        Dim Asmblen, B As Integer
        Dim strSMId(20), StrMidx(20) As String
        Dim intIdx(20) As Integer
        Dim ccsql As String
        Dim code As Integer
        Dim salevel, otherlevel, curlevel As Integer
        Dim pprice, otherprice As Double
        Dim strProID, strPID As String
        ' Every level's sibling counter starts at 1. Slot 20 is never set here.
        For Asmblen = 0 To 19
            intIdx(Asmblen) = 1
        Next
        '获取所属单项工程ID
        With FXMQD.GridM
            ' Reads the unit node ID from row 1. The manage ID written for every row of this
            ' section comes from the section row's own column 1 tag, which OutManageNode filled.
            strPID = FXMQD.GridM.Cell(1, 1).Tag
            strProID = FXMQD.GridM.Cell(AIndex, 1).Tag
            If Trim(.Cell(AIndex, 48).Text) = "1" Then
                salevel = 1
            Else
                salevel = 0
            End If
            ccsql = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
            ccsql = ccsql & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder,"
            ccsql = ccsql & "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,Buno_PriceTag) values "
            ccsql = ccsql & "('" & ZT_PGuid & "','" & strProID & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text)
            ccsql = ccsql & "','" & SqlText(.Cell(AIndex, 10).Text) & "','1',0,0,0"
            ccsql = ccsql & "," & .Cell(AIndex, 15).DoubleValue & "," & .Cell(AIndex, 16).DoubleValue
            ccsql = ccsql & "," & .Cell(AIndex, 17).DoubleValue & "," & .Cell(AIndex, 18).DoubleValue & ",1,'" & SqlText(.Cell(AIndex, 20).Text) & "','" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text)
            ccsql = ccsql & "','" & SqlText(.Cell(AIndex, 5).Text) & "','" & .Cell(AIndex, 33).Tag & "')"
            CNN.Execute(ccsql)
            ' The level tag of the section row seeds the parent slot. Level tags must be at least
            ' 1, because each child reads slot B - 1 as its parent.
            B = Int(.Cell(AIndex, 5).Tag)
            strSMId(B) = "00000000-0000-0000-0000-000000000000" : StrMidx(B) = "001"
            ' FindNode takes grid row + 1, since tree positions are one higher than grid rows
            ' throughout this class.
            For Asmblen = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                ALevDz = -1
                curlevel = Int(.Cell(Asmblen + AIndex, 5).Tag)
                ' When the walk climbs back to a shallower level, the counters of all deeper
                ' levels reset to 1. For example, after a level-3 row, a new level-2 row makes the
                ' next level-3 child number 1 again.
                If B > curlevel Then
                    For code = curlevel + 1 To 19
                        intIdx(code) = 1
                    Next
                End If
                If Trim(.Cell(Asmblen + AIndex, 48).Text) = "1" Then
                    salevel = 1
                Else
                    salevel = 0
                End If
                B = Int(.Cell(Asmblen + AIndex, 5).Tag)
                code = intIdx(B)
                If .Cell(Asmblen + AIndex, 1).Tag = "" Then
                    .Cell(Asmblen + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If

                ' The row's ID and index code are recorded even when the row is not exported
                ' below. Deeper rows therefore still take it as their parent, but its sibling
                ' number is not used up.
                strSMId(B) = .Cell(Asmblen + AIndex, 1).Tag
                StrMidx(B) = GetTreedxIndex(StrMidx(B - 1), code)
                ' A row with a code (column 3) and name (column 6) but no quantity (column 12) is
                ' exported as type 1. With a quantity and a column 23 value that DEMC rejects, it
                ' is type 2. Any other row stays -1 and is skipped.
                If .Cell(Asmblen + AIndex, 3).Text <> "" And .Cell(Asmblen + AIndex, 6).Text <> "" And .Cell(Asmblen + AIndex, 12).Text = "" Then
                    ALevDz = 1
                ElseIf .Cell(Asmblen + AIndex, 3).Text <> "" And .Cell(Asmblen + AIndex, 6).Text <> "" And .Cell(Asmblen + AIndex, 12).Text <> "" And Not DEMC(.Cell(Asmblen + AIndex, 23).Text) Then
                    ALevDz = 2
                End If
                If ALevDz <> -1 Then
                    pprice = 0 : otherprice = 0
                    ' The sibling counter only advances for exported rows. For example, two
                    ' exported level-2 rows take numbers 1 and 2, even if a skipped row lies
                    ' between them.
                    intIdx(B) = code + 1
                    ' A zero or empty quantity is written as 1.
                    If .Cell(Asmblen + AIndex, 12).DoubleValue = 0 Then
                        curValue = 1
                    Else
                        curValue = .Cell(Asmblen + AIndex, 12).DoubleValue
                    End If
                    If .Cell(Asmblen + AIndex, 23).Text = "暂定价项目" Then
                        otherlevel = 1
                    Else
                        otherlevel = 0
                    End If
                    ' The column 17 tag is a comma list. Its first item becomes buno_BidPriceHyder
                    ' when there are at least two items. Its third item becomes buno_EquPriceHyder
                    ' only when there are at least four items. For example, "12.5,a,3.2,b" gives
                    ' 12.5 and 3.2, while "12.5,a,3.2" gives 12.5 and 0.
                    If .Cell(Asmblen + AIndex, 17).Tag.Split(",").Length > 1 Then
                        pprice = Val(.Cell(Asmblen + AIndex, 17).Tag.Split(",").GetValue(0))
                    End If
                    If .Cell(Asmblen + AIndex, 17).Tag.Split(",").Length > 3 Then
                        otherprice = Val(.Cell(Asmblen + AIndex, 17).Tag.Split(",").GetValue(2))
                    End If
                    ccsql = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                    ccsql = ccsql & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder, "
                    ccsql = ccsql & "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,Buno_PriceTag) values "
                    ccsql = ccsql & "('" & ZT_PGuid & "','" & strProID & "','" & .Cell(Asmblen + AIndex, 1).Tag & "','" & strSMId(B - 1) & "','" & StrMidx(B) & "','" & SqlText(.Cell(Asmblen + AIndex, 3).Text) & "','" & SqlText(.Cell(Asmblen + AIndex, 6).Text)
                    ccsql = ccsql & "','" & SqlText(.Cell(Asmblen + AIndex, 10).Text) & "','" & curValue & "'," & ALevDz
                    ccsql = ccsql & "," & pprice & "," & otherprice
                    ' For "暂定价项目" rows, an empty price or total cell is written as SQL null
                    ' instead of 0. The same rule is applied to each of columns 15 to 18.
                    If .Cell(Asmblen + AIndex, 15).Text = vbNullString And .Cell(Asmblen + AIndex, 23).Text = "暂定价项目" Then
                        ccsql = ccsql & ",null"
                    Else
                        ccsql = ccsql & "," & .Cell(Asmblen + AIndex, 15).DoubleValue
                    End If
                    If .Cell(Asmblen + AIndex, 16).Text = vbNullString And .Cell(Asmblen + AIndex, 23).Text = "暂定价项目" Then
                        ccsql = ccsql & ",null"
                    Else
                        ccsql = ccsql & "," & .Cell(Asmblen + AIndex, 16).DoubleValue
                    End If
                    If .Cell(Asmblen + AIndex, 17).Text = vbNullString And .Cell(Asmblen + AIndex, 23).Text = "暂定价项目" Then
                        ccsql = ccsql & ",null"
                    Else
                        ccsql = ccsql & "," & .Cell(Asmblen + AIndex, 17).DoubleValue
                    End If
                    If .Cell(Asmblen + AIndex, 18).Text = vbNullString And .Cell(Asmblen + AIndex, 23).Text = "暂定价项目" Then
                        ccsql = ccsql & ",null"
                    Else
                        ccsql = ccsql & "," & .Cell(Asmblen + AIndex, 18).DoubleValue
                    End If
                    ccsql = ccsql & ",1,'" & SqlText(.Cell(Asmblen + AIndex, 20).Text) & "','" & SqlText(.Cell(Asmblen + AIndex, 19).Text) & "','" & SqlText(.Cell(Asmblen + AIndex, 7).Text)
                    ccsql = ccsql & "','" & SqlText(.Cell(Asmblen + AIndex, 5).Text) & "','" & .Cell(Asmblen + AIndex, 33).Tag & "')"
                    CNN.Execute(ccsql)
                End If
            Next
        End With
        Return True
    End Function
    ''' <summary>
    ''' Exports the measures section the same way as OutBudgetNode: the same level arrays, the same
    ''' counter reset and the same parent and index code rules. It differs in three ways. Every row
    ''' uses the all-zero GUID as its manage node ID. A child is exported only when its column 20
    ''' tag is "1". The column 17 tag supplies only the first price item.
    ''' </summary>
    Public Function OutMeasuresNode(ByVal AIndex As Integer) As Boolean
        Dim curValue As Double
        Dim ALevDz As Integer
        Dim Asmblen, B As Integer
        Dim strSMId(20), StrMidx(20) As String
        Dim intIdx(20) As Integer
        Dim strMNodeID As String
        Dim pprice As Double
        Dim ccsql As String
        Dim code As Integer
        Dim curlevel As Integer
        For Asmblen = 0 To 19
            intIdx(Asmblen) = 1
        Next
        With FXMQD.GridM
            strMNodeID = "00000000-0000-0000-0000-000000000000"
            ccsql = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
            ccsql = ccsql & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source,meno_JobContent,meno_JobIdentity,meno_Code) values "
            ' The root row gets IdxCode "001", an amount of "1" and type 1, with price from column
            ' 15 and total from column 17.
            ccsql = ccsql & "('" & ZT_PGuid & "','" & strMNodeID & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) & "'"
            ccsql = ccsql & ",'" & SqlText(.Cell(AIndex, 10).Text) & "','1',1,'" & SqlText(.Cell(AIndex, 20).Text) & "'"
            ccsql = ccsql & "," & .Cell(AIndex, 15).DoubleValue & "," & .Cell(AIndex, 17).DoubleValue & ",0,1,'" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text)
            ccsql = ccsql & "','" & SqlText(.Cell(AIndex, 5).Text) & "')"
            CNN.Execute(ccsql)
            B = Int(.Cell(AIndex, 5).Tag)
            strSMId(B) = "00000000-0000-0000-0000-000000000000" : StrMidx(B) = "001"
            For Asmblen = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                ' ALevDz starts at 0 here, so a row that matches neither pattern below is still
                ' exported, with type 0, whenever its column 20 tag is "1".
                ALevDz = 0
                curlevel = Int(.Cell(Asmblen + AIndex, 5).Tag)
                If B > curlevel Then
                    For code = curlevel + 1 To 19
                        intIdx(code) = 1
                    Next
                End If
                B = Int(.Cell(Asmblen + AIndex, 5).Tag)
                code = intIdx(B)
                If .Cell(Asmblen + AIndex, 1).Tag = "" Then
                    .Cell(Asmblen + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If
                strSMId(B) = .Cell(Asmblen + AIndex, 1).Tag
                StrMidx(B) = GetTreedxIndex(StrMidx(B - 1), code)
                If .Cell(Asmblen + AIndex, 3).Text <> "" And .Cell(Asmblen + AIndex, 6).Text <> "" And .Cell(Asmblen + AIndex, 12).Text = "" Then
                    ALevDz = 1
                ElseIf .Cell(Asmblen + AIndex, 3).Text <> "" And .Cell(Asmblen + AIndex, 6).Text <> "" And .Cell(Asmblen + AIndex, 12).Text <> "" And Not DEMC(.Cell(Asmblen + AIndex, 23).Text) Then
                    ALevDz = 2
                End If
                ' Export depends only on the column 20 tag. The sibling counter advances only for
                ' rows that pass this test.
                If Trim(.Cell(Asmblen + AIndex, 20).Tag) = "1" Then
                    pprice = 0
                    intIdx(B) = code + 1
                    If .Cell(Asmblen + AIndex, 12).DoubleValue = 0 Then
                        curValue = 1
                    Else
                        curValue = .Cell(Asmblen + AIndex, 12).DoubleValue
                    End If
                    If .Cell(Asmblen + AIndex, 17).Tag.Split(",").Length > 1 Then
                        pprice = Val(.Cell(Asmblen + AIndex, 17).Tag.Split(",").GetValue(0))
                    End If
                    ccsql = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                    ccsql = ccsql & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source,meno_JobContent,meno_JobIdentity,meno_Code) values "
                    ccsql = ccsql & "('" & ZT_PGuid & "','" & strMNodeID & "','" & .Cell(Asmblen + AIndex, 1).Tag & "','" & strSMId(B - 1) & "','" & StrMidx(B) & "','" & SqlText(.Cell(Asmblen + AIndex, 3).Text) & "','" & SqlText(.Cell(Asmblen + AIndex, 6).Text)
                    ccsql = ccsql & "','" & SqlText(.Cell(Asmblen + AIndex, 10).Text) & "','" & curValue & "'," & ALevDz & ",'" & SqlText(.Cell(Asmblen + AIndex, 20).Text) & "'"
                    ccsql = ccsql & "," & .Cell(Asmblen + AIndex, 15).DoubleValue & "," & .Cell(Asmblen + AIndex, 17).DoubleValue & "," & pprice & ",1,'" & SqlText(.Cell(Asmblen + AIndex, 19).Text) & "','" & SqlText(.Cell(Asmblen + AIndex, 7).Text)
                    ccsql = ccsql & "','" & SqlText(.Cell(Asmblen + AIndex, 5).Text) & "')"
                    CNN.Execute(ccsql)
                End If
            Next
        End With
        Return True
    End Function
    ''' <summary>
    ''' Exports the other-items section. The section row gets a GUID if missing and is written with
    ''' the all-zero GUID as parent, IdxCode "001001" and type 5. Its children follow under the same
    ''' level arrays. The section's column 17 total, saved in Newsum, is then repeated on a separate
    ''' root row "根" that has the all-zero ID and IdxCode "001".
    ''' </summary>
    Public Function OutOtherNode(ByVal AIndex As Integer) As Boolean
        Dim Asmblen, B As Integer
        Dim strSMId(20), StrMidx(20) As String
        Dim intIdx(20) As Integer
        Dim strMNodeID As String
        Dim ccsql As String
        Dim code As Integer
        Dim otherprice, curlevel As Integer
        Dim coin As Double
        Dim curPrice As Double
        Dim Newsum As Double
        For Asmblen = 0 To 19
            intIdx(Asmblen) = 1
        Next
        With FXMQD.GridM
            strMNodeID = "00000000-0000-0000-0000-000000000000"
            If .Cell(AIndex, 1).Tag = "" Then
                .Cell(AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
            End If
            Newsum = .Cell(AIndex, 17).DoubleValue
            ccsql = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            ccsql = ccsql & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source,otno_PaySign) values "
            ccsql = ccsql & "('" & ZT_PGuid & "','" & strMNodeID & "','" & .Cell(AIndex, 1).Tag & "','00000000-0000-0000-0000-000000000000','001001','" & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text)
            ccsql = ccsql & "','" & SqlText(.Cell(AIndex, 10).Text) & "','1'," & .Cell(AIndex, 15).DoubleValue
            ccsql = ccsql & "," & .Cell(AIndex, 17).DoubleValue & ",'" & SqlText(.Cell(AIndex, 20).Text) & "',5,1,2)"
            CNN.Execute(ccsql)
            B = Int(.Cell(AIndex, 5).Tag)
            ' The section row's own GUID, not the all-zero GUID, is the parent of level-one
            ' children here, and its code "001001" prefixes theirs.
            strSMId(B) = .Cell(AIndex, 1).Tag : StrMidx(B) = "001001"
            For Asmblen = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                curlevel = Int(.Cell(Asmblen + AIndex, 5).Tag)
                If B > curlevel Then
                    For code = curlevel + 1 To 19
                        intIdx(code) = 1
                    Next
                End If
                B = Int(.Cell(Asmblen + AIndex, 5).Tag)
                code = intIdx(B)
                If .Cell(Asmblen + AIndex, 1).Tag = "" Then
                    .Cell(Asmblen + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If
                strSMId(B) = .Cell(Asmblen + AIndex, 1).Tag
                StrMidx(B) = GetTreedxIndex(StrMidx(B - 1), code)
                ' Only children whose column 20 tag is "1" are written. The sibling counter
                ' advances only for them.
                If Trim(.Cell(Asmblen + AIndex, 20).Tag) = "1" Then
                    intIdx(B) = code + 1
                    ' A zero quantity is written as amount 1, with the row total used as the unit
                    ' price. For example, quantity 0 and total 500 give amount 1, price 500 and
                    ' total 500. Otherwise the column 15 price is used.
                    If .Cell(Asmblen + AIndex, 12).DoubleValue = 0 Then
                        coin = 1
                        curPrice = .Cell(Asmblen + AIndex, 17).DoubleValue
                    Else
                        coin = .Cell(Asmblen + AIndex, 12).DoubleValue
                        curPrice = .Cell(Asmblen + AIndex, 15).DoubleValue
                    End If
                    ' The child's column 21 tag is read as an Integer and written as otno_Type.
                    otherprice = .Cell(Asmblen + AIndex, 21).Tag
                    ccsql = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                    ccsql = ccsql & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_PaySign,otno_Source) values "
                    ccsql = ccsql & "('" & ZT_PGuid & "','" & strMNodeID & "','" & .Cell(Asmblen + AIndex, 1).Tag & "','" & strSMId(B - 1) & "','" & StrMidx(B) & "','" & SqlText(.Cell(Asmblen + AIndex, 3).Text) & "','" & SqlText(.Cell(Asmblen + AIndex, 6).Text)
                    ccsql = ccsql & "','" & SqlText(.Cell(Asmblen + AIndex, 10).Text) & "','" & coin & "'," & curPrice
                    ccsql = ccsql & "," & .Cell(Asmblen + AIndex, 17).DoubleValue & ",'" & SqlText(.Cell(Asmblen + AIndex, 20).Text) & "'," & otherprice & ",2,1)"
                    CNN.Execute(ccsql)
                End If
            Next
            ccsql = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            ccsql = ccsql & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source,otno_PaySign) values "
            ' This summary row is inserted after its children, with an empty parent, pay sign 0
            ' and Newsum as both price and total.
            ccsql = ccsql & "('" & ZT_PGuid & "','" & strMNodeID & "','00000000-0000-0000-0000-000000000000','','001','根','qt'"
            ccsql = ccsql & ",'根','1'," & Newsum & "," & Newsum
            ccsql = ccsql & ",'',0,1,0)"
            CNN.Execute(ccsql)
        End With
        Return True
    End Function
    '投标时材料表只导出暂定材料
    Public Function OutBasicList() As Boolean
        Dim I As Integer
        Dim m_bsNo As Integer
        Dim bstyp As Integer
        Dim ccsql As String
        With Module4.FCLK.GRID1
            ' Every exported material gets the fixed bali_State value 2 and bali_IsBudget 0.
            m_bsNo = 2
            ' Scans the material grid from row 1. GRID_COL finds columns by header text. The
            ' material GUID column supplies bali_BasicListID, column 8 the price and column 7 the
            ' price hyder.
            For I = 1 To .Rows - 1
                If .Cell(I, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    bstyp = GetBasictypeByCode(.Cell(I, 1).Text)
                    ccsql = "INSERT INTO td_BasicList_Bid (bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                    ccsql = ccsql & ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values "
                    ccsql = ccsql & "('" & ZT_PGuid & "','" & SqlText(.Cell(I, GRID_COL("招标材料GUID")).Text) & "','" & SqlText(.Cell(I, 1).Text) & "','" & SqlText(.Cell(I, 2).Text) & "'"
                    ccsql = ccsql & ",'" & SqlText(.Cell(I, 3).Text) & "','" & SqlText(.Cell(I, 4).Text) & "', '" & .Cell(I, GRID_COL("用量")).DoubleValue & "'," & .Cell(I, 8).DoubleValue
                    ccsql = ccsql & "," & bstyp & "," & m_bsNo & ",0," & .Cell(I, 7).DoubleValue & "," & "'" & SqlText(.Cell(I, GRID_COL("备注")).Text) & "')"
                    CNN.Execute(ccsql)
                End If
            Next
        End With
        Return True
    End Function
    ''' <summary>
    ''' Writes the single bid information row. An empty write date stops it before any insert:
    ''' mysuccess is cleared, a message is shown and False is returned. The total is column 17 plus
    ''' column 18 of row 1.
    ''' </summary>
    Public Function OutBidInfo() As Boolean
        Dim strDog As String
        Dim Awritedate, Aname, Acorporate, Awriter As String
        Awritedate = "" : Aname = "" : Acorporate = "" : Awriter = ""
        Call GetValueList(Awritedate, Aname, Acorporate, Awriter)
        If Awritedate = "" Then
            mysuccess = False
            MsgBox("编制时间为空！")
            Return False
        End If
        ' strDog is passed to Dog.f26 with the argument 4 before being written into
        ' biin_bugdtdogid.
        Call Dog.f26(4, strDog)
        Dim stradd As String
        stradd = "INSERT INTO  td_BidInfo (biin_ProjectID,biin_Name,biin_Corporate,biin_Writer,biin_WriteDate,biin_Total,biin_bugdtdogid) values ("
        stradd = stradd & "'" & ZT_PGuid & "','" & SqlText(Aname) & "','" & SqlText(Acorporate) & "','" & SqlText(Awriter) & "','" & SqlText(Awritedate) & "'," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ",'" & strDog & "')"
        CNN.Execute(stradd)
        Return True
    End Function
    ''' <summary>
    ''' Writes the cost summary. CostType holds a row's amount (column 17 plus column 18), not a
    ''' type. The type is the literal 1, 2 or 3 for building sections, measures and other items.
    ''' Building rows use their own column 1 tag as manage ID. The other two use the all-zero GUID.
    ''' </summary>
    Public Function OutCostSum() As Boolean
        Dim CostType As Double
        Dim strSQL As String
        Dim I As Integer
        Dim Total As Double
        Total = 0 : CostType = 0
        With FXMQD.GridM
            For I = 1 To .Rows - 1
                If .Cell(I, 21).Tag = "1" Or .Cell(I, 21).Tag = "2" Or .Cell(I, 21).Tag = "11" Then
                    CostType = .Cell(I, 17).DoubleValue + .Cell(I, 18).DoubleValue
                    ' Only building sections add to Total. For example, sections of 100 and 50
                    ' plus measures of 30 give a unit row of 150.
                    Total = Total + CostType
                    strSQL = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    strSQL = strSQL & "('" & ZT_PGuid & "','" & .Cell(I, 1).Tag & "',1,'" & SqlText(.Cell(I, 6).Text) & "'," & CostType & ")"
                    CNN.Execute(strSQL)
                End If
                If .Cell(I, 21).Tag = "4" Then
                    CostType = .Cell(I, 17).DoubleValue + .Cell(I, 18).DoubleValue
                    strSQL = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    strSQL = strSQL & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',2,'" & SqlText(.Cell(I, 6).Text) & "'," & CostType & ")"
                    CNN.Execute(strSQL)
                End If
                If .Cell(I, 21).Tag = "5" Then
                    CostType = .Cell(I, 17).DoubleValue + .Cell(I, 18).DoubleValue
                    strSQL = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    strSQL = strSQL & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',3,'" & SqlText(.Cell(I, 6).Text) & "'," & CostType & ")"
                    CNN.Execute(strSQL)
                End If
            Next
            strSQL = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            strSQL = strSQL & "('" & ZT_PGuid & "','" & .Cell(1, 1).Tag & "',1,'单位工程'," & Total & ")"
            CNN.Execute(strSQL)
            ' The whole-project row takes row 1's own column 17 plus column 18. It equals the unit
            ' row only when row 1 holds the building sections' sum.
            CostType = .Cell(1, 17).DoubleValue + .Cell(1, 18).DoubleValue
            strSQL = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            strSQL = strSQL & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',1,'整体工程'," & CostType & ")"
            CNN.Execute(strSQL)
        End With
        Return True
    End Function
    ''' <summary>
    ''' Writes the resource list from three grids. The material grid contributes rows with nonzero
    ''' usage, the listed codes or a provisional mark. The machine grid contributes rows with
    ''' nonzero column 15 or the two listed codes, as type 3. The concrete grid contributes rows
    ''' with nonzero column 15, as type 2. Each exported row gets a GUID in its column 1 tag,
    ''' written as blfx_BasicListFXID.
    ''' </summary>
    Public Function OutBasicListFX_Bid() As Boolean
        Dim I, bstype, majortype As Integer
        Dim strSQL As String
        Dim otherprice As Double

        With Module4.FCLK.GRID1
            For I = 1 To .Rows - 1
                ' The listed material codes are exported even when their usage is zero.
                If .Cell(I, GRID_COL("用量")).DoubleValue <> 0 Or .Cell(I, 1).Text = "C0030" Or .Cell(I, 1).Text = "C0031" Or .Cell(I, 1).Text = "C0100" Or .Cell(I, 1).Text = "C0101" Or .Cell(I, 1).Text = "C0102" Or .Cell(I, 1).Text = "C0103" Or .Cell(I, 1).Text = "C0104" Or .Cell(I, 1).Text = "C0105" Or .Cell(I, 1).Text = "C0106" Or .Cell(I, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    bstype = GetBasictypeByCode(.Cell(I, 1).Text)
                    If .Cell(I, 1).Tag = "" Then
                        .Cell(I, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                    End If
                    ' blfx_Major is 1 whenever the "主材" column has any text. blfx_BasePriceTag is
                    ' 1 whenever the "基础材料标识" column has any text. Both are 0 otherwise.
                    If .Cell(I, GRID_COL("主材")).Text <> "" Then
                        majortype = 1
                    Else
                        majortype = 0
                    End If
                    If .Cell(I, GRID_COL("基础材料标识")).Text <> "" Then
                        otherprice = 1
                    Else
                        otherprice = 0
                    End If
                    strSQL = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    strSQL = strSQL & ",blfx_Major,blfx_PriceHyder,blfx_Memo,blfx_BasePriceTag) values "
                    strSQL = strSQL & "('" & ZT_PGuid & "','" & .Cell(I, 1).Tag & "','" & SqlText(.Cell(I, GRID_COL("招标材料GUID")).Text) & "','" & SqlText(.Cell(I, 1).Text) & "','" & SqlText(.Cell(I, 2).Text) & "'"
                    strSQL = strSQL & ",'" & SqlText(.Cell(I, 3).Text) & "','" & SqlText(.Cell(I, 4).Text) & "', " & .Cell(I, GRID_COL("用量")).DoubleValue & "," & .Cell(I, 5).DoubleValue & "," & bstype
                    strSQL = strSQL & "," & majortype & "," & .Cell(I, 6).DoubleValue & ",'" & SqlText(.Cell(I, GRID_COL("备注")).Text) & "'," & otherprice & ")"
                    CNN.Execute(strSQL)
                End If
            Next
        End With
        With Module4.FJXK.GRID1
            For I = 1 To .Rows - 1
                If .Cell(I, 15).DoubleValue <> 0 Or .Cell(I, 1).Text = "J0005" Or .Cell(I, 1).Text = "J0009" Then
                    bstype = 3
                    If .Cell(I, 1).Tag = "" Then
                        .Cell(I, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                    End If
                    ' For machines, the column 5 value is written as price hyder only when column
                    ' 6 is nonzero, and 0 otherwise. The concrete block below uses the same rule
                    ' with columns 9 and 10.
                    If .Cell(I, 6).DoubleValue <> 0 Then
                        otherprice = .Cell(I, 5).DoubleValue
                    Else
                        otherprice = 0
                    End If
                    strSQL = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    strSQL = strSQL & ",blfx_Major,blfx_PriceHyder,blfx_Memo) values "
                    ' Machine and concrete rows have an empty blfx_BasicListID, unlike material
                    ' rows, which take the material GUID column.
                    strSQL = strSQL & "('" & ZT_PGuid & "','" & .Cell(I, 1).Tag & "','','" & SqlText(.Cell(I, 1).Text) & "','" & SqlText(.Cell(I, 2).Text) & "'"
                    strSQL = strSQL & ",'" & SqlText(.Cell(I, 3).Text) & "','" & SqlText(.Cell(I, 4).Text) & "', " & .Cell(I, 15).DoubleValue & "," & .Cell(I, 8).DoubleValue & "," & bstype
                    strSQL = strSQL & ",0," & otherprice & ",'')"
                    CNN.Execute(strSQL)
                End If
            Next
        End With
        With Module4.FHNTK.BG_HNT
            For I = 1 To .Rows - 1
                If .Cell(I, 15).DoubleValue <> 0 Then
                    bstype = 2
                    If .Cell(I, 1).Tag = "" Then
                        .Cell(I, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                    End If
                    If .Cell(I, 10).DoubleValue <> 0 Then
                        otherprice = .Cell(I, 9).DoubleValue
                    Else
                        otherprice = 0
                    End If
                    strSQL = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    strSQL = strSQL & ",blfx_Major,blfx_PriceHyder) values "
                    strSQL = strSQL & "('" & ZT_PGuid & "','" & .Cell(I, 1).Tag & "','','" & SqlText(.Cell(I, 1).Text) & "','" & SqlText(.Cell(I, 3).Text) & "'"
                    strSQL = strSQL & ",'" & SqlText(.Cell(I, 4).Text) & "','" & SqlText(.Cell(I, 8).Text) & "', " & .Cell(I, 15).DoubleValue & "," & .Cell(I, 11).DoubleValue & "," & bstype
                    strSQL = strSQL & ",0," & otherprice & ")"
                    CNN.Execute(strSQL)
                End If
            Next
        End With
        Return True
    End Function
    ''' <summary>
    ''' Returns the row of AGridTemp whose columns 1, 2 and 4 match the manage ID, bill ID and
    ''' resource code, or -1. The loop does not stop early, so a later match wins.
    ''' OutBudgetBasicList_Bid only adds a row when none matches, so there is at most one.
    ''' </summary>
    Public Function FindBasicformGrudTemp(ByVal AMGuid As String, ByVal ABGuid As String, ByVal ABCode As String, ByVal AGridTemp As Grid) As Integer
        Dim I As Integer
        FindBasicformGrudTemp = -1
        With AGridTemp
            For I = 1 To .Rows - 1
                If AMGuid = .Cell(I, 1).Text And ABGuid = .Cell(I, 2).Text And ABCode = .Cell(I, 4).Text Then
                    FindBasicformGrudTemp = I
                End If
            Next
        End With
    End Function
    '投标类型独有的函数
    Public Function OutBudgetBasicList_Bid() As Boolean
        Dim AGRIDTEMP As New Grid
        ' The scratch grid starts with one row, which acts as the header. Data rows start at row
        ' 1, matching FindBasicformGrudTemp's loop.
        AGRIDTEMP.Cols = 6
        AGRIDTEMP.Rows = 1
        Dim I, bi, K As Integer
        Dim str, strsqlSingle As String
        Dim strBCode As String
        Dim strMID, strBID As String
        Dim Nodestr() As String
        strMID = "" : strBCode = ""
        With FXMQD.GridM
            For I = 1 To .Rows - 1
                ' Measures (4) and other-items (5) sections also set the manage ID here, unlike
                ' OutBudgetCalc_Bid, which clears it for them.
                If .Cell(I, 21).Tag = "1" Or .Cell(I, 21).Tag = "2" Or .Cell(I, 21).Tag = "11" Or .Cell(I, 21).Tag = "4" Or .Cell(I, 21).Tag = "5" Then
                    strMID = .Cell(I, 1).Tag
                    '二级及之下节点
                ElseIf .Cell(I, 3).Text <> "" And .Cell(I, 12).Text <> "" And Not DEMC(.Cell(I, 23).Text) Then
                    strBID = .Cell(I, 1).Tag
                    Nodestr = Split(.Cell(I, 31).Text, ",")
                    For bi = 0 To (Nodestr.Length / 2) - 1
                        ' Pairs with an empty code are skipped. A repeated code on the same bill
                        ' adds its amount to the existing scratch row instead of creating a new
                        ' one.
                        If Nodestr(bi * 2) <> "" Then
                            K = FindBasicformGrudTemp(strMID, strBID, Nodestr(bi * 2), AGRIDTEMP)
                            If K = -1 Then
                                AGRIDTEMP.AddItem("", True)
                                K = AGRIDTEMP.Rows - 1
                                AGRIDTEMP.Cell(K, 5).Text = Val(Nodestr(bi * 2 + 1))
                            Else
                                AGRIDTEMP.Cell(K, 5).Text = AGRIDTEMP.Cell(K, 5).DoubleValue + Val(Nodestr(bi * 2 + 1))
                            End If
                            AGRIDTEMP.Cell(K, 1).Text = strMID
                            AGRIDTEMP.Cell(K, 2).Text = strBID
                            strBCode = GetTenderBasicInfo(Nodestr(bi * 2), 0)
                            ' The first "|" field of GetTenderBasicInfo is stored in column 3 and
                            ' written as bubl_BasicListID. Column 4 keeps the raw code, used only
                            ' for matching.
                            AGRIDTEMP.Cell(K, 3).Text = strBCode.Split("|").GetValue(0)
                            AGRIDTEMP.Cell(K, 4).Text = Nodestr(bi * 2)
                        End If
                    Next
                End If
            Next
        End With
        With AGRIDTEMP
            For I = 1 To .Rows - 1
                str = "INSERT INTO td_BudgetBasicList_Bid (bubl_ProjectID,bubl_ManageNodeID,bubl_BudgetNodeID,bubl_BasicListID,bubl_Amount) values "
                strsqlSingle = "('" & ZT_PGuid & "','" & .Cell(I, 1).Text & "','" & .Cell(I, 2).Text & "','" & .Cell(I, 3).Text
                strsqlSingle = strsqlSingle & "','" & .Cell(I, 5).DoubleValue & "')"
                str = str & strsqlSingle
                CNN.Execute(str)
            Next
        End With
        Return True
    End Function
    ''' <summary>
    ''' Exports the quota rows of a referenced bill, scaled to the current bill. Each child's
    ''' quantity is multiplied by ABillAmount over the referenced bill's quantity, then rounded by
    ''' Formatprice, and the total is that amount times the child's price. For example, a referenced
    ''' quantity of 200, a child quantity of 40, a price of 10 and a current quantity of 50 give
    ''' amount 10 and total 100.
    ''' </summary>
    Public Sub OutBudgetCalc_Bidyyqd(ABillAmount As Double, AMGuid As String, ABGuid As String, ANode As Node)
        Dim I, par As Integer
        Dim ntemp As Double
        Dim workNode As Node
        Dim Str As String
        With FXMQD.GridM
            ntemp = ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue
            For par = 1 To ANode.Nodes.Count
                workNode = ANode.Nodes(par)
                If Not workNode Is Nothing Then
                    I = workNode.AbsIndex - 1
                    ' Children with an empty name in column 6 are not written. The others get a
                    ' GUID in their column 1 tag if missing, used as buca_QuotaID.
                    If .Cell(I, 6).Text <> "" Then
                        If .Cell(I, 1).Tag = "" Then
                            .Cell(I, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                        End If
                        Str = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        Str = Str + "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        Str = Str & "('" & ZT_PGuid & "','" & AMGuid & "','" & ABGuid & "','" & .Cell(I, 1).Tag & "'"
                        Str = Str & ",'" & .Cell(I, 43).Tag & "','" & SqlText(.Cell(I, 5).Text) & "', '" & SqlText(.Cell(I, 6).Text) & "', '" & SqlText(.Cell(I, 10).Text) & "','" & Formatprice(.Cell(I, 12).DoubleValue * ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue) & "'"
                        Str = Str & "," & .Cell(I, 15).DoubleValue & "," & Formatprice(Formatprice(.Cell(I, 12).DoubleValue * ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue) * .Cell(I, 15).DoubleValue) & ",'" & SqlText(.Cell(I, 20).Text) & "')"
                        CNN.Execute(Str)
                    End If
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Writes quota rows per bill, starting at row 2. Building sections set strMID. Measures and
    ''' other sections clear it, so nothing under them is exported. A bill marked "引用单价" delegates
    ''' to OutBudgetCalc_Bidyyqd with its referenced bill. A bill with no child rows that is not
    ''' "暂定价项目" is written as its own single quota. Rows whose parent is a bill with a quantity are
    ''' written as that bill's quotas.
    ''' </summary>
    Public Function OutBudgetCalc_Bid() As Boolean
        Dim I As Integer
        Dim strMID, strBID As String
        strMID = "" : strBID = ""
        Dim Str As String
        Dim workNode, CurNodeAbsIndex As Node
        With FXMQD.GridM
            For I = 2 To .Rows - 1
                ' FindNode takes grid row + 1, and Node.AbsIndex - 1 maps back to a grid row.
                CurNodeAbsIndex = m_Root.FindNode(I + 1)
                If .Cell(I, 21).Tag = "1" Or .Cell(I, 21).Tag = "2" Or .Cell(I, 21).Tag = "11" Then
                    strMID = .Cell(I, 1).Tag
                ElseIf .Cell(I, 21).Tag = "4" Or .Cell(I, 21).Tag = "5" Then
                    strMID = ""
                ElseIf .Cell(I, 3).Text <> "" And .Cell(I, 12).Text <> "" And Not DEMC(.Cell(I, 23).Text) Then
                    strBID = .Cell(I, 1).Tag
                    If .Cell(I, 23).Text = "引用单价" And strMID <> "" Then
                        workNode = GetBillyyPostion(.Cell(I, 15).Tag)
                        If workNode IsNot Nothing Then
                            Call OutBudgetCalc_Bidyyqd(.Cell(I, 12).DoubleValue, strMID, strBID, workNode)
                        End If
                    ElseIf CurNodeAbsIndex.Nodes.Count = 0 And .Cell(I, 23).Text <> "暂定价项目" And strMID <> "" Then
                        ' A self-quota bill takes its quota ID from the column 29 tag. Its column
                        ' 1 tag is already its budget node ID, so the two IDs stay distinct.
                        If .Cell(I, 29).Tag = "" Then
                            .Cell(I, 29).Tag = System.Guid.NewGuid.ToString.ToUpper
                        End If
                        Str = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        Str = Str + "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        Str = Str & "('" & ZT_PGuid & "','" & strMID & "','" & strBID & "','" & .Cell(I, 29).Tag & "'"
                        ' Amount is the raw column 12 text, quoted. Price and total come from
                        ' columns 15 and 17.
                        Str = Str & ",'" & .Cell(I, 43).Tag & "','" & SqlText(.Cell(I, 5).Text) & "', '" & SqlText(.Cell(I, 6).Text) & "', '" & SqlText(.Cell(I, 10).Text) & "','" & SqlText(.Cell(I, 12).Text) & "'"
                        Str = Str & "," & .Cell(I, 15).DoubleValue & "," & .Cell(I, 17).DoubleValue & ",'" & SqlText(.Cell(I, 20).Text) & "')"
                        CNN.Execute(Str)
                    End If
                ' A quota row is matched by its parent, not by itself: the parent must have a
                ' code, a quantity and a column 23 value DEMC rejects, and the row itself must
                ' have a quantity. strBID still holds the last bill seen, which is that parent
                ' when the rows are contiguous.
                ElseIf .Cell(CurNodeAbsIndex.Parent.AbsIndex - 1, 3).Text <> "" And .Cell(CurNodeAbsIndex.Parent.AbsIndex - 1, 12).Text <> "" And Not DEMC(.Cell(CurNodeAbsIndex.Parent.AbsIndex - 1, 23).Text) And .Cell(I, 12).Text <> "" Then
                    If strMID <> "" Then
                        If .Cell(I, 1).Tag = "" Then
                            .Cell(I, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                        End If
                        Str = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        Str = Str + "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        Str = Str & "('" & ZT_PGuid & "','" & strMID & "','" & strBID & "','" & .Cell(I, 1).Tag & "'"
                        Str = Str & ",'" & .Cell(I, 43).Tag & "','" & SqlText(.Cell(I, 5).Text) & "', '" & SqlText(.Cell(I, 6).Text) & "', '" & SqlText(.Cell(I, 10).Text) & "','" & SqlText(.Cell(I, 12).Text) & "'"
                        Str = Str & "," & .Cell(I, 15).DoubleValue & "," & .Cell(I, 17).DoubleValue & ",'" & SqlText(.Cell(I, 20).Text) & "')"
                        CNN.Execute(Str)
                    End If
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Builds a dash-joined path of column 3 codes by climbing from the node through its parents
    ''' while the level tag is above 1. For example, a level-3 row "2" under a level-2 row "1" gives
    ''' "1-2", and the level-1 row is left out.
    ''' </summary>
    Public Function GetIdx(ByVal Anode As Node) As String
        Dim nd As Node
        nd = Anode
        Dim Stridx As String = ""
        While nd IsNot Nothing And Val(FXMQD.GridM.Cell(nd.AbsIndex - 1, 5).Tag) > 1
            If Stridx = "" Then
                Stridx = FXMQD.GridM.Cell(nd.AbsIndex - 1, 3).Text
            Else
                Stridx = FXMQD.GridM.Cell(nd.AbsIndex - 1, 3).Text + "-" + Stridx
            End If
            nd = nd.Parent
        End While
        Return Stridx
    End Function
    ''' <summary>
    ''' Shows one message box per child of the node, with the child's grid row, the child's name and
    ''' the parent's name.
    ''' </summary>
    Public Sub OutPriceAnalysis_Bidde(ANode As Node)
        Dim I, par As Integer
        Dim workNode As Node
        For par = 1 To ANode.Nodes.Count
            workNode = ANode.Nodes(par)
            If Not workNode Is Nothing Then
                I = workNode.AbsIndex - 1
                MsgBox(I & "|" & FXMQD.GridM.Cell(I, 6).Text & "|" & FXMQD.GridM.Cell(workNode.Parent.AbsIndex - 1, 6).Text)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Writes the unit price analysis for every quota row (DEMC true on column 23) inside a
    ''' building section. First come resource lines from column 41, then fixed summary lines built
    ''' from the column 27 list. PARTR numbers all of one quota's lines from 1, turned into pran_Idx
    ''' by GetTreedxIndex("", PARTR).
    ''' </summary>
    Public Function OutPriceAnalysis_Bid() As Boolean
        Dim I, J, PARTR As Integer
        Dim gmNode, billname, bidsum, Idx, strbl As String
        Dim strSQLSingle As String
        Dim prams As Double
        Dim mbidInfos() As String
        Dim str1() As String
        gmNode = "" : billname = "" : strbl = ""
        prams = GetPValuebyCode("JDXS")
        Dim workNode As Node
        Dim quotaunit As String
        Dim fAmount As Double
        With FXMQD.GridM
            For I = 1 To .Rows - 1
                mbidInfos = Split(.Cell(I, 26).Text, ",")
                workNode = m_Root.FindNode(I + 1)
                ' Building sections set the current manage ID. Measures and other sections clear
                ' it, so their quota rows are skipped by the gmNode test below.
                If .Cell(I, 21).Tag = "1" Or .Cell(I, 21).Tag = "2" Or .Cell(I, 21).Tag = "11" Then
                    gmNode = .Cell(I, 1).Tag
                    '二级及之下节点
                ElseIf .Cell(I, 21).Tag = "4" Or .Cell(I, 21).Tag = "5" Then
                    gmNode = ""
                ElseIf DEMC(.Cell(I, 23).Text) And gmNode <> "" Then
                    PARTR = 1
                    ' The quota row's own column 1 tag is written both as pran_BudgetNodeID and as
                    ' pran_QuotaID.
                    billname = .Cell(I, 1).Tag
                    Idx = .Cell(I, 41).Text
                    If .Cell(I, 12).DoubleValue = 0 Then
                        quotaunit = 1
                    Else
                        quotaunit = .Cell(I, 12).DoubleValue
                    End If
                    mbidInfos = Split(.Cell(I, 25).Text, ",")
                    If Idx <> "" Then
                        ' Column 41 holds code,a,b triples. Triples with an empty code or a zero a
                        ' are skipped, and they do not advance PARTR.
                        For J = 0 To (Idx.Split(",").Length / 3) - 1
                            If Idx.Split(",").GetValue(J * 3) <> "" And Val(Idx.Split(",").GetValue(J * 3 + 1)) <> 0 Then
                                Dim Aprice, bprice As Double
                                strbl = GetTenderBasicInfo(Idx.Split(",").GetValue(J * 3), 1)
                                ' The base line total is the price (field 4 of GetTenderBasicInfo)
                                ' times a times b. For example, a price of 50, a of 2 and b of 3
                                ' give a total of 300, a price of 50 and an amount of 6. For the
                                ' listed gljfl categories, the total is divided by 100, giving 3,
                                ' b becomes the price (3) and a alone the amount (2).
                                Aprice = Val(strbl.Split("|").GetValue(4)) * Val(Idx.Split(",").GetValue(J * 3 + 1)) * Val(Idx.Split(",").GetValue(J * 3 + 2))
                                Dim level As Integer
                                level = DM.gljfl(Idx.Split(",").GetValue(J * 3))
                                If level = "11" OrElse level = "21" OrElse level = "22" OrElse level = "23" OrElse level = "31" OrElse level = "32" OrElse level = "33" OrElse level = "35" Then
                                    Aprice = Aprice / 100
                                    bprice = Val(Idx.Split(",").GetValue(J * 3 + 2))
                                    fAmount = Val(Idx.Split(",").GetValue(J * 3 + 1))
                                Else
                                    bprice = strbl.Split("|").GetValue(4)
                                    fAmount = Val(Idx.Split(",").GetValue(J * 3 + 1)) * Val(Idx.Split(",").GetValue(J * 3 + 2))
                                End If
                                bidsum = Aprice
                                strSQLSingle = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                                strSQLSingle = strSQLSingle & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                                strSQLSingle = strSQLSingle & "('" & ZT_PGuid & "','" & gmNode & "','" & billname & "','" & .Cell(I, 1).Tag & "'"
                                ' Fields 0, 2 and 3 of the GetTenderBasicInfo result give the
                                ' resource list ID, name and unit of the line. pran_CostType comes
                                ' from GetBasictypeByCode.
                                strSQLSingle = strSQLSingle & ",'" & strbl.Split("|").GetValue(0) & "','" & GetTreedxIndex("", PARTR) & "', '" & .Cell(I, 43).Tag & "', '" & SqlText(.Cell(I, 5).Text) & "','" & SqlText(.Cell(I, 30).Text) & "'"
                                strSQLSingle = strSQLSingle + ",'" & SqlText(.Cell(I, 28).Text & .Cell(I, 10).Text) & "','" & SqlText(strbl.Split("|").GetValue(2)) & "','" & SqlText(strbl.Split("|").GetValue(3)) & "','" & fAmount & "'"
                                strSQLSingle = strSQLSingle & ",'" & bprice & "'," & bidsum
                                strSQLSingle = strSQLSingle + ",2," & GetBasictypeByCode(Idx.Split(",").GetValue(J * 3)) & " ,'" & SqlText(.Cell(I, 20).Text) & "')"
                                CNN.Execute(strSQLSingle)
                                PARTR = PARTR + 1
                            End If
                        Next
                    End If
                    ' Column 27 must hold at least 33 comma fields, and column 25 at least four
                    ' rate fields, since fixed positions are read below. The summary lines use
                    ' cost types 4, 5, 7, 8, 12, 9, 10, 999 and 13 in that order.
                    str1 = Split(.Cell(I, 27).Text, ",")
                    strSQLSingle = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    strSQLSingle = strSQLSingle & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    strSQLSingle = strSQLSingle & "('" & ZT_PGuid & "','" & gmNode & "','" & billname & "','" & .Cell(I, 1).Tag & "'"
                    strSQLSingle = strSQLSingle & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", PARTR) & "', '" & .Cell(I, 43).Tag & "', '" & SqlText(.Cell(I, 5).Text) & "','" & SqlText(.Cell(I, 30).Text) & "'"
                    strSQLSingle = strSQLSingle + ",'" & SqlText(.Cell(I, 28).Text & .Cell(I, 10).Text) & "','直接工程费小计','元',''"
                    strSQLSingle = strSQLSingle + ",''," & Val(str1(3))
                    strSQLSingle = strSQLSingle + ",2,4 ,'')"
                    CNN.Execute(strSQLSingle)
                    PARTR = PARTR + 1
                    '措施
                    strSQLSingle = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    strSQLSingle = strSQLSingle & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    strSQLSingle = strSQLSingle & "('" & ZT_PGuid & "','" & gmNode & "','" & billname & "','" & .Cell(I, 1).Tag & "'"
                    strSQLSingle = strSQLSingle & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", PARTR) & "', '" & .Cell(I, 43).Tag & "', '" & SqlText(.Cell(I, 5).Text) & "','" & SqlText(.Cell(I, 30).Text) & "'"
                    ' The rate lines (measures, indirect, profit, tax) show the column 25 rate
                    ' with a "%" appended. Each writes a base value and a total from fixed column
                    ' 27 positions, such as 3 and 5 here.
                    strSQLSingle = strSQLSingle + ",'" & SqlText(.Cell(I, 28).Text & .Cell(I, 10).Text) & "','措施费','元','" & SqlText(mbidInfos(0)) & "%'"
                    strSQLSingle = strSQLSingle & ",'" & Val(str1(3)) & "'," & Val(str1(5))
                    strSQLSingle = strSQLSingle + ",2,5 ,'')"
                    CNN.Execute(strSQLSingle)
                    PARTR = PARTR + 1
                    '间接费
                    strSQLSingle = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    strSQLSingle = strSQLSingle & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    strSQLSingle = strSQLSingle & "('" & ZT_PGuid & "','" & gmNode & "','" & billname & "','" & .Cell(I, 1).Tag & "'"
                    strSQLSingle = strSQLSingle & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", PARTR) & "', '" & .Cell(I, 43).Tag & "', '" & SqlText(.Cell(I, 5).Text) & "','" & SqlText(.Cell(I, 30).Text) & "'"
                    strSQLSingle = strSQLSingle + ",'" & SqlText(.Cell(I, 28).Text & .Cell(I, 10).Text) & "','间接费','元','" & SqlText(mbidInfos(1)) & "%'"
                    strSQLSingle = strSQLSingle + ",'" & Val(str1(6)) & "'," & Val(str1(7))
                    strSQLSingle = strSQLSingle + ",2,7 ,'')"
                    CNN.Execute(strSQLSingle)
                    PARTR = PARTR + 1
                    '利润
                    strSQLSingle = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    strSQLSingle = strSQLSingle & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    strSQLSingle = strSQLSingle & "('" & ZT_PGuid & "','" & gmNode & "','" & billname & "','" & .Cell(I, 1).Tag & "'"
                    strSQLSingle = strSQLSingle & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", PARTR) & "', '" & .Cell(I, 43).Tag & "', '" & SqlText(.Cell(I, 5).Text) & "','" & SqlText(.Cell(I, 30).Text) & "'"
                    strSQLSingle = strSQLSingle + ",'" & SqlText(.Cell(I, 28).Text & .Cell(I, 10).Text) & "','利润','元','" & SqlText(mbidInfos(2)) & "%'"
                    strSQLSingle = strSQLSingle + ",'" & Val(str1(8)) & "'," & Val(str1(9))
                    strSQLSingle = strSQLSingle + ",2,8 ,'')"
                    CNN.Execute(strSQLSingle)
                    PARTR = PARTR + 1
                    '价差计算
                    '人工补差
                    strSQLSingle = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    strSQLSingle = strSQLSingle & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    strSQLSingle = strSQLSingle & "('" & ZT_PGuid & "','" & gmNode & "','" & billname & "','" & .Cell(I, 1).Tag & "'"
                    strSQLSingle = strSQLSingle & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", PARTR) & "', '" & .Cell(I, 43).Tag & "', '" & SqlText(.Cell(I, 5).Text) & "','" & SqlText(.Cell(I, 30).Text) & "'"
                    strSQLSingle = strSQLSingle + ",'" & SqlText(.Cell(I, 28).Text & .Cell(I, 10).Text) & "','人工补差','元',''"
                    ' Positions 29 and 10 are inserted as raw text without Val, so those fields
                    ' must already be numeric text.
                    strSQLSingle = strSQLSingle + ",''," & str1(29)
                    strSQLSingle = strSQLSingle + ",2,12 ,'')"
                    CNN.Execute(strSQLSingle)
                    PARTR = PARTR + 1
                    '材料补差
                    strSQLSingle = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    strSQLSingle = strSQLSingle & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    strSQLSingle = strSQLSingle & "('" & ZT_PGuid & "','" & gmNode & "','" & billname & "','" & .Cell(I, 1).Tag & "'"
                    strSQLSingle = strSQLSingle & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", PARTR) & "', '" & .Cell(I, 43).Tag & "', '" & SqlText(.Cell(I, 5).Text) & "','" & SqlText(.Cell(I, 30).Text) & "'"
                    strSQLSingle = strSQLSingle + ",'" & SqlText(.Cell(I, 28).Text & .Cell(I, 10).Text) & "','材料补差','元',''"
                    strSQLSingle = strSQLSingle + ",''," & str1(10)
                    strSQLSingle = strSQLSingle + ",2,9 ,'')"
                    CNN.Execute(strSQLSingle)
                    PARTR = PARTR + 1
                    '税金
                    strSQLSingle = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    strSQLSingle = strSQLSingle & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    strSQLSingle = strSQLSingle & "('" & ZT_PGuid & "','" & gmNode & "','" & billname & "','" & .Cell(I, 1).Tag & "'"
                    strSQLSingle = strSQLSingle & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", PARTR) & "', '" & .Cell(I, 43).Tag & "', '" & SqlText(.Cell(I, 5).Text) & "','" & SqlText(.Cell(I, 30).Text) & "'"
                    strSQLSingle = strSQLSingle + ",'" & SqlText(.Cell(I, 28).Text & .Cell(I, 10).Text) & "','税金','元','" & SqlText(mbidInfos(3)) & "%'"
                    strSQLSingle = strSQLSingle + ",'" & Val(str1(11)) & "'," & Val(str1(12))
                    strSQLSingle = strSQLSingle + ",2,10 ,'')"
                    CNN.Execute(strSQLSingle)
                    PARTR = PARTR + 1
                    '价差合计
                    strSQLSingle = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    strSQLSingle = strSQLSingle & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    strSQLSingle = strSQLSingle & "('" & ZT_PGuid & "','" & gmNode & "','" & billname & "','" & .Cell(I, 1).Tag & "'"
                    strSQLSingle = strSQLSingle & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", PARTR) & "', '" & .Cell(I, 43).Tag & "', '" & SqlText(.Cell(I, 5).Text) & "','" & SqlText(.Cell(I, 30).Text) & "'"
                    strSQLSingle = strSQLSingle + ",'" & SqlText(.Cell(I, 28).Text & .Cell(I, 10).Text) & "','合计','元',''"
                    strSQLSingle = strSQLSingle + ",''," & Val(str1(19))
                    strSQLSingle = strSQLSingle + ",2,999,'')"
                    CNN.Execute(strSQLSingle)
                    PARTR = PARTR + 1
                    '最后单价 
                    strSQLSingle = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    strSQLSingle = strSQLSingle & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    strSQLSingle = strSQLSingle & "('" & ZT_PGuid & "','" & gmNode & "','" & billname & "','" & .Cell(I, 1).Tag & "'"
                    strSQLSingle = strSQLSingle & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", PARTR) & "', '" & .Cell(I, 43).Tag & "', '" & SqlText(.Cell(I, 5).Text) & "','" & SqlText(.Cell(I, 30).Text) & "'"
                    strSQLSingle = strSQLSingle + ",'" & SqlText(.Cell(I, 28).Text & .Cell(I, 10).Text) & "','单价','元',''"
                    strSQLSingle = strSQLSingle + ",''," & Val(str1(32))
                    strSQLSingle = strSQLSingle + ",2,13,'')"
                    CNN.Execute(strSQLSingle)
                    PARTR = PARTR + 1
                End If
            Next
        End With
        Return True
    End Function
    ''' <summary>
    ''' Returns "price|category|column 6" for the first material row with the given code, or "|" if
    ''' none has it. In OutConcreteAnalysis_Bid, a missing code splits into an empty category that
    ''' matches no case, so field 2 is never read for it.
    ''' </summary>
    Public Function GetBasicPrice(ByVal Acode As String) As String
        Dim I As Integer
        With FCLK.GRID1
            For I = 1 To .Rows - 1
                '二级目录处理
                If .Cell(I, 1).Text = Acode Then
                    Return .Cell(I, 5).Text & "|" & .Cell(I, GRID_COL("材料分类")).Text & "|" & .Cell(I, 6).Text
                End If
            Next
        End With
        Return "|"
    End Function
    ''' <summary>
    ''' Writes one concrete mix analysis row for each mix with nonzero usage and a recipe in column
    ''' 12. Recipe triples code,a,b are grouped by the material's category into six slots of four
    ''' values: amount, price, total and the column 6 value. Each slot is reset to "0" per mix. A
    ''' later component of the same category overwrites an earlier one. mbi numbers only the
    ''' exported mixes.
    ''' </summary>
    Public Function OutConcreteAnalysis_Bid() As Boolean
        Dim I, J As Integer
        Dim strSQL As String
        Dim mbi As Integer
        Dim mBstr() As String
        Dim strNo(24) As String
        Dim strBasic() As String
        mbi = 1
        With Module4.FHNTK.BG_HNT
            For I = 1 To .Rows - 1
                If .Cell(I, 15).DoubleValue <> 0 And .Cell(I, 12).Text <> "" Then
                    For J = 0 To 23
                        strNo(J) = "0"
                    Next
                    mBstr = Split(.Cell(I, 12).Text, ",")
                    For J = 0 To (mBstr.Length / 3) - 1
                        If mBstr(J * 3) <> "" Then
                            strBasic = Split(GetBasicPrice(mBstr(J * 3)), "|")
                            Select Case strBasic(1)
                                Case "水泥"
                                    ' Amount is a times b, formatted by FormatAmount, and the
                                    ' total is price times that amount, formatted by Formatprice.
                                    ' For example, a of 0.3, b of 1.05 and a price of 400 give an
                                    ' amount of 0.315 before formatting and a total of about 126.
                                    strNo(0) = FormatAmount(mBstr(J * 3 + 1) * Val(mBstr(J * 3 + 2)))
                                    strNo(1) = Val(strBasic(0))
                                    strNo(2) = Formatprice(Val(strBasic(0)) * Val(strNo(0)))
                                    strNo(3) = Val(strBasic(2))
                                Case "砂"
                                    strNo(4) = FormatAmount(mBstr(J * 3 + 1) * Val(mBstr(J * 3 + 2)))
                                    strNo(5) = Val(strBasic(0))
                                    strNo(6) = Formatprice(Val(strBasic(0)) * Val(strNo(4)))
                                    strNo(7) = Val(strBasic(2))
                                Case "碎石", "卵石", "石子"
                                    strNo(8) = FormatAmount(mBstr(J * 3 + 1) * Val(mBstr(J * 3 + 2)))
                                    strNo(9) = Val(strBasic(0))
                                    strNo(10) = Formatprice(Val(strBasic(0)) * Val(strNo(8)))
                                    strNo(11) = Val(strBasic(2))
                                Case "水"
                                    strNo(12) = FormatAmount(mBstr(J * 3 + 1) * Val(mBstr(J * 3 + 2)))
                                    strNo(13) = Val(strBasic(0))
                                    strNo(14) = Formatprice(Val(strBasic(0)) * Val(strNo(12)))
                                    strNo(15) = Val(strBasic(2))
                                Case "粉煤灰"
                                    strNo(16) = FormatAmount(mBstr(J * 3 + 1) * Val(mBstr(J * 3 + 2)))
                                    strNo(17) = Val(strBasic(0))
                                    strNo(18) = Formatprice(Val(strBasic(0)) * Val(strNo(16)))
                                    strNo(19) = Val(strBasic(2))
                                Case "外加剂"
                                    strNo(20) = FormatAmount(mBstr(J * 3 + 1) * Val(mBstr(J * 3 + 2)))
                                    strNo(21) = Val(strBasic(0))
                                    strNo(22) = Formatprice(Val(strBasic(0)) * Val(strNo(20)))
                                    strNo(23) = Val(strBasic(2))
                            End Select
                        End If
                    Next
                    If .Cell(I, 1).Tag = "" Then
                        .Cell(I, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                    End If
                    strSQL = "INSERT INTO td_ConcreteAnalysis_Bid (coan_ProjectID,coan_ConcreteID,coan_Idx,coan_Code,coan_Name,coan_Spec,coan_Unit,coan_Grade,coan_Price"
                    strSQL = strSQL & ",coan_SNAmount,coan_SNPrice,coan_SNTotal,Coan_SNBCPrice,coan_ShaAmount,coan_ShaPrice,coan_ShaTotal,Coan_ShaBCPrice,coan_ShiAmount,coan_ShiPrice,coan_ShiTotal,Coan_ShiBCPrice"
                    strSQL = strSQL & ",coan_ShuiAmount,coan_ShuiPrice,coan_ShuiTotal,Coan_ShuiBCPrice,coan_FMHAmount,coan_FMHPrice,coan_FMHTotal,Coan_FMHBCPrice,coan_WJJAmount,coan_WJJPrice,Coan_WJJBCPrice"
                    strSQL = strSQL & ",coan_WJJTotal,coan_CLJC,coan_SHB) values "
                    strSQL = strSQL & "('" & ZT_PGuid & "','" & .Cell(I, 1).Tag & "','" & mbi & "','" & SqlText(.Cell(I, 1).Text) & "'"
                    ' coan_Price takes the column 9 text unquoted, so it must be numeric text.
                    strSQL = strSQL & ",'" & SqlText(.Cell(I, 3).Text & .Cell(I, 4).Text) & "','" & SqlText(.Cell(I, 5).Text) & "', '" & SqlText(.Cell(I, 8).Text) & "','" & SqlText(.Cell(I, 6).Text) & "'," & .Cell(I, 9).Text
                    strSQL = strSQL & ",'" & strNo(0) & "'," & strNo(1) & "," & strNo(2) & "," & strNo(3)
                    strSQL = strSQL & ",'" & strNo(4) & "'," & strNo(5) & "," & strNo(6) & "," & strNo(7)
                    strSQL = strSQL & ",'" & strNo(8) & "'," & strNo(9) & "," & strNo(10) & "," & strNo(11)
                    strSQL = strSQL & ",'" & strNo(12) & "'," & strNo(13) & "," & strNo(14) & "," & strNo(15)
                    strSQL = strSQL & ",'" & strNo(16) & "'," & strNo(17) & "," & strNo(18) & "," & strNo(19)
                    ' The last slot writes index 23 before 22 because the column list puts
                    ' Coan_WJJBCPrice before coan_WJJTotal.
                    strSQL = strSQL & ",'" & strNo(20) & "'," & strNo(21) & "," & strNo(23) & "," & strNo(22)
                    strSQL = strSQL & "," & .Cell(I, 10).DoubleValue & ",'" & SqlText(.Cell(I, 7).Text) & "')"
                    CNN.Execute(strSQL)
                    mbi = mbi + 1
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Writes one machine analysis row for each machine with nonzero usage and a recipe in column
    ''' 12. Recipe pairs are code,amount. Only the eight listed codes fill slots of amount, price
    ''' and total, with price from GetBasicPrice and an unrounded total. For example, an amount of
    ''' 2.5 and a price of 8 give 20. Slots fill in column order: C0002, C0100 to C0104, then C0106
    ''' before C0105.
    ''' </summary>
    Public Function OutMachineryAnalysis_Bid() As Boolean
        Dim I, J As Integer
        Dim strSQL As String
        Dim mbi As Integer
        Dim mBstr() As String
        Dim strNo(24) As String
        Dim strBasic() As String
        mbi = 1
        With Module4.FJXK.GRID1
            For I = 1 To .Rows - 1
                If .Cell(I, 15).DoubleValue <> 0 And .Cell(I, 12).Text <> "" Then
                    For J = 0 To 23
                        strNo(J) = "0"
                    Next
                    mBstr = Split(.Cell(I, 12).Text, ",")
                    For J = 0 To (mBstr.Length / 2) - 1
                        If mBstr(J * 2) <> "" Then
                            strBasic = Split(GetBasicPrice(mBstr(J * 2)), "|")
                            Select Case mBstr(J * 2)
                                Case "C0002"
                                    strNo(0) = Val(mBstr(J * 2 + 1))
                                    strNo(1) = Val(strBasic(0))
                                    strNo(2) = Val(strBasic(0)) * Val(mBstr(J * 2 + 1))
                                Case "C0100"
                                    strNo(3) = Val(mBstr(J * 2 + 1))
                                    strNo(4) = Val(strBasic(0))
                                    strNo(5) = Val(strBasic(0)) * Val(mBstr(J * 2 + 1))
                                Case "C0101"
                                    strNo(6) = Val(mBstr(J * 2 + 1))
                                    strNo(7) = Val(strBasic(0))
                                    strNo(8) = Val(strBasic(0)) * Val(mBstr(J * 2 + 1))
                                Case "C0102"
                                    strNo(9) = Val(mBstr(J * 2 + 1))
                                    strNo(10) = Val(strBasic(0))
                                    strNo(11) = Val(strBasic(0)) * Val(mBstr(J * 2 + 1))
                                Case "C0103"
                                    strNo(12) = Val(mBstr(J * 2 + 1))
                                    strNo(13) = Val(strBasic(0))
                                    strNo(14) = Val(strBasic(0)) * Val(mBstr(J * 2 + 1))

                                Case "C0104"
                                    strNo(15) = Val(mBstr(J * 2 + 1))
                                    strNo(16) = Val(strBasic(0))
                                    strNo(17) = Val(strBasic(0)) * Val(mBstr(J * 2 + 1))

                                Case "C0106"
                                    strNo(18) = Val(mBstr(J * 2 + 1))
                                    strNo(19) = Val(strBasic(0))
                                    strNo(20) = Val(strBasic(0)) * Val(mBstr(J * 2 + 1))

                                Case "C0105"
                                    strNo(21) = Val(mBstr(J * 2 + 1))
                                    strNo(22) = Val(strBasic(0))
                                    strNo(23) = Val(strBasic(0)) * Val(mBstr(J * 2 + 1))
                            End Select
                        End If
                    Next
                    If .Cell(I, 1).Tag = "" Then
                        .Cell(I, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                    End If
                    strSQL = "INSERT INTO td_MachineryAnalysis_Bid(maan_ProjectID,maan_MachineryID,maan_Idx,maan_Code,maan_Name,maan_Spec,maan_Unit,maan_Price,maan_FirPrice,maan_SecPrice"
                    strSQL = strSQL & ",maan_RGAmount,maan_RGPrice,maan_RGTotal,maan_QYAmount,maan_QYPrice,maan_QYTotal,maan_CYAmount,maan_CYPrice"
                    strSQL = strSQL & ",maan_CYTotal,maan_DianAmount,maan_DianPrice,maan_DianTotal,maan_FengAmount,maan_FengPrice,maan_FengTotal,maan_ShuiAmount"
                    strSQL = strSQL & ",maan_ShuiPrice,maan_ShuiTotal,maan_MCAmount,maan_MCPrice,maan_MCTotal,maan_MeiAmount,maan_MeiPrice,maan_MeiTotal,maan_JXJC) values "
                    strSQL = strSQL & "('" & ZT_PGuid & "','" & .Cell(I, 1).Tag & "'," & mbi & ",'" & SqlText(.Cell(I, 1).Text) & "','" & SqlText(.Cell(I, 2).Text) & "'"
                    ' maan_Price takes the column 5 text unquoted, so it must be numeric text.
                    ' Columns 9 and 10 give the first and second price parts, and column 6 gives
                    ' maan_JXJC.
                    strSQL = strSQL & ",'" & SqlText(.Cell(I, 3).Text) & "','" & SqlText(.Cell(I, 4).Text) & "'," & .Cell(I, 5).Text & "," & .Cell(I, 9).DoubleValue & "," & .Cell(I, 10).DoubleValue
                    strSQL = strSQL & ",'" & strNo(0) & "'," & strNo(1) & "," & strNo(2)
                    strSQL = strSQL & ",'" & strNo(3) & "'," & strNo(4) & "," & strNo(5)
                    strSQL = strSQL & ",'" & strNo(6) & "'," & strNo(7) & "," & strNo(8)
                    strSQL = strSQL & ",'" & strNo(9) & "'," & strNo(10) & "," & strNo(11)
                    strSQL = strSQL & ",'" & strNo(12) & "'," & strNo(13) & "," & strNo(14)
                    strSQL = strSQL & ",'" & strNo(15) & "'," & strNo(16) & "," & strNo(17)
                    strSQL = strSQL & ",'" & strNo(18) & "'," & strNo(19) & "," & strNo(20)
                    strSQL = strSQL & ",'" & strNo(21) & "'," & strNo(22) & "," & strNo(23)

                    strSQL = strSQL & "," & .Cell(I, 6).DoubleValue & ")"
                    CNN.Execute(strSQL)
                    mbi = mbi + 1
                End If
            Next
        End With
        Return True
    End Function
End Class
