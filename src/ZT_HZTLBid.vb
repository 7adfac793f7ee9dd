' Exports the open estimate into a tender data file. Button_Click copies a template database to a
' temporary path, opens the shared CNN connection, and calls the Out* and Update* methods in a
' fixed order. Each of those methods reads the main bill grid FXMQD.GridM or the material,
' machinery and concrete grids, and executes one concatenated INSERT or UPDATE per exported row,
' keyed by ZT_PGuid. Rows are linked by GUIDs kept in grid column 1 tags; a method creates a tag
' when it is empty, and later methods read it back. Hierarchy comes from the level in column 5's
' tag, the section marker in column 21's tag and the tree m_Root, where grid row r is node r + 1.
' After the connection closes, the temporary file is copied to the chosen path.
Imports ADODB
Imports System.Data.OleDb

Public Class ZT_HZTLBid
    ''' <summary>
    ''' Set True at the start of each export in Button_Click and cleared only by OutBidInfo when the
    ''' write date is empty. Button_Click reads it after the final file copy to choose between the
    ''' success path and the failure message.
    ''' </summary>
    Dim mysuccess As Boolean
    Dim myDataAdapter As OleDbDataAdapter
    Dim myDataSet As DataSet
    Dim intTopRow As Integer
    Dim intCurrentCol As Integer

    ''' <summary>
    ''' Scans FXMQD.GridM from row 0 and returns the first row whose column 21 tag equals Asign, or
    ''' -1 when none does. Callers pass values such as CInt(1), which become the string "1" here, so
    ''' the tag must match that text exactly.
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
    ''' Doubles every single quote so the value can sit inside a quoted SQL literal built by
    ''' concatenation; for example it's becomes it''s. Numeric values in this class are concatenated
    ''' without passing through here.
    ''' </summary>
    Private Function SqlText(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' An empty or whitespace-only path only moves focus back to TextBox1. Inside Try the order
    ''' matters: OutManageNode creates the column 1 GUID tags of the section rows, which
    ''' OutBudgetNode and OutCostSum later read. The budget-node exports assign the bill-row GUIDs
    ''' that the basic-list, calc and price-analysis steps reuse. Progress runs 0, 10, 15, 20 and so
    ''' on in steps of 5 or 10 up to 95, then 100.
    ''' </summary>
    Public Sub Button_Click()
        ''招标控制价文件数据导出
        Dim ProjFile As String = Tenderfrm.TextBox1.Text
        Dim Position As Integer
        ''导出进度
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        If Trim(ProjFile) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        ''存储目录树 
        Jllevel()
        ' The key is created only when ZT_PGuid is empty, so a repeat export without a reset of
        ' ZT_PGuid writes the same project key; every INSERT in this run uses it.
        If ZT_PGuid = "" Then
            ZT_PGuid = Guid.NewGuid.ToString.ToUpper
        End If
        ''删除已经存在的文件
        If My.Computer.FileSystem.FileExists(ProjFile) Then
            My.Computer.FileSystem.DeleteFile(ProjFile)
        End If
        ''创建模板文件
        mysuccess = True
        initPath()
        ''初始化目标文件 创建数据库
        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' All writes go to a copy of the template at ZT_TempPath, and connectdatebase is called
        ' only after that copy exists.
        FileCopy(ZT_MbPath, ZT_TempPath)
        connectdatebase()
        ' The Finally closes the connection even when a step throws; the exception then leaves
        ' Button_Click and skips the copy to ProjFile and the messages below.
        Try
        Tenderfrm.ProgressBar1.Value = 15
        '''''导出工程题头
        OutProject() : OutVerInfo() : CLCXJS.Jsdjhejzj() : CompelseBasic()
        CLSJCL.qddjfxb()
        ''导出文件
        ''导出项目管理节点 
        OutManageNode()
        '''导出建设工程费
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."
        ' Each section is found by its column 21 marker, and a missing marker (-1) skips that
        ' section without a message. Markers 1, 2 and 11 go through OutBudgetNode, 4 through
        ' OutMeasuresNode and 5 through OutOtherNode.
        Position = GetPositionBySign(CInt(1))
        If Position <> -1 Then
            OutBudgetNode(Position)
        End If
        ''导出机电设备及安装工程费
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 20
        Position = GetPositionBySign(CInt(2))
        If Position <> -1 Then
            OutBudgetNode(Position)
        End If
        ''导出金属结构设备及安装工程费
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 25
        Position = GetPositionBySign(CInt(11))
        If Position <> -1 Then
            OutBudgetNode(Position)
        End If
        ''导出施工临时设施费
        Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 30
        Position = GetPositionBySign(CInt(4))
        If Position <> -1 Then
            OutMeasuresNode(Position)
        End If
        ''  导出其他项目清单计价表
        Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 35
        Position = GetPositionBySign(CInt(5))
        If Position <> -1 Then
            OutOtherNode(Position)
        End If
        '''导出招标材料要求
        Tenderfrm.Label2.Text = "正在导出招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 40
        OutBasicList()
        '''导出工程造价汇总表
        Tenderfrm.Label2.Text = "正在导出工程造价汇总表..."
        Tenderfrm.ProgressBar1.Value = 45
        OutCostSum()
        '''导出投标信息
        Tenderfrm.Label2.Text = "正在导出投标信息表 ..."
        Tenderfrm.ProgressBar1.Value = 50
        ' OutBidInfo returns False and clears mysuccess when the write date is empty, but the
        ' return value is ignored here. The remaining steps still run, and the failure shows only
        ' in the final message.
        OutBidInfo()
        '工料机分析
        Tenderfrm.Label2.Text = "正在导出工料机汇总表 ..."
        Tenderfrm.ProgressBar1.Value = 55
        OutBasicListFX_Bid()

        '清单工料机分析表
        Tenderfrm.Label2.Text = "正在导出清单工料机分析表 ..."
        Tenderfrm.ProgressBar1.Value = 60
        OutBudgetBasicList_Bid()
        '清单套价分析表

        Tenderfrm.Label2.Text = "正在导出清单套价分析表 ..."
        Tenderfrm.ProgressBar1.Value = 70
        OutBudgetCalc_Bid()
        '单价分析
        Tenderfrm.Label2.Text = "正在导出单价分析表 ..."
        Tenderfrm.ProgressBar1.Value = 75
        OutPriceAnalysis_Bid()
        '混凝土配合比分析表
        Tenderfrm.Label2.Text = "正在导出混凝土配合比分析表 ..."
        Tenderfrm.ProgressBar1.Value = 85
        OutConcreteAnalysis_Bid()

        '机械台班分析表
        Tenderfrm.Label2.Text = "正在导出施工机械台班分析表 ..."
        Tenderfrm.ProgressBar1.Value = 90
        OutMachineryAnalysis_Bid()

        ' UpdateBidFile runs last inside Try, so the file source is stamped after all data rows
        ' are in.
        UpdateBidFile()
        Tenderfrm.ProgressBar1.Value = 95
        Finally
            Closeconnectdatebase()
        End Try
        ' The copy is made after the connection is closed and happens on both paths. Only the
        ' success path deletes ZT_TempPath and closes and disposes Tenderfrm; on failure the form
        ' stays open.
        FileCopy(ZT_TempPath, ProjFile)
        Tenderfrm.ProgressBar1.Value = 100
        If mysuccess Then
            Tenderfrm.Label2.Text = "导出成功！"
            ''  导出完毕 删除文件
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
    ''' Writes the single td_Project row: ZT_PGuid as key, the value GetPValuebyCode returns for
    ''' GCMC as name, and type 2.
    ''' </summary>
    Public Function OutProject() As Boolean
        ''信息表
        Dim str As String
        ''加入项目信息
        str = "INSERT INTO  td_Project  (proj_ProjectID,proj_Name,proj_Type) values ("
        str += "'" & SqlText(ZT_PGuid) & "','" & SqlText(GetPValuebyCode("GCMC")) & "',2)"
        CNN.Execute(str)
        Return True
    End Function


    ''' <summary>
    ''' ZT_AreaID is concatenated without quotes, so it must hold numeric text; budget and struct
    ''' are the fixed values 3 and 1.
    ''' </summary>
    Public Function OutVerInfo() As Boolean
        ''加入项目信息
        Dim str As String
        str = "INSERT INTO  td_VerInfo (vein_ProjectID,vein_AreaID,vein_Budget,vein_Struct) values ("
        str += "'" & SqlText(ZT_PGuid) & "'," & ZT_AreaID & "," & 3 & "," & 1 & ")"
        CNN.Execute(str)
        Return True
    End Function

    ''' <summary>
    ''' Fills four strings through GetValueList and writes them into td_BidInfo together with
    ''' ZT_PGuid and NetDog.dogCode as text. Button_Click does not call this method; OutBidInfo
    ''' inserts the row instead.
    ''' </summary>
    Public Function UpdateBidinfo() As Boolean
        Dim writedate, checker, corporate, cost As String
        writedate = ""
        checker = ""
        corporate = ""
        cost = ""
        GetValueList(writedate, checker, corporate, cost)
        Dim str As String


        ' The update has no WHERE clause, so it applies to every row in td_BidInfo.
        str = "update  td_BidInfo  set biin_ProjectID='" & SqlText(ZT_PGuid) & "',biin_Name='" & SqlText(checker) & "'"
        str += ",biin_Corporate='" & SqlText(corporate) & "',biin_Writer='" & SqlText(cost) & "'"
        str += ",biin_WriteDate='" & SqlText(writedate) & "',biin_bugdtdogid='" & SqlText(NetDog.dogCode.ToString) & "'"
        CNN.Execute(str)
        Return True

    End Function

    ''' <summary>
    ''' Writes EncryptStr of the GCMC project name into FileSource. With no WHERE clause, every
    ''' BidFile row in the template copy gets the same value.
    ''' </summary>
    Public Function UpdateBidFile() As Boolean
        Dim str As String
        Dim psweet As String = GetPValuebyCode("GCMC")

        str = "update BidFile set FileSource='" & SqlText(EncryptStr(psweet)) & "'"

        CNN.Execute(str)
        Return True
    End Function

    ''' <summary>
    ''' Builds td_ManageNode_Bid from three kinds of row. First comes a fixed whole-project row,
    ''' then a unit row whose ID is row 1's column 1 tag. Then there is one row for each grid row
    ''' marked 1, 2 or 11, placed under that unit row. Every total here is column 17 plus column 18
    ''' of the row in question.
    ''' </summary>
    Public Function OutManageNode() As Boolean
        Dim nodeguid, str, prtguid As String
        Dim idx As Integer
        Dim Adb As _Recordset
        Dim nd As Node
        prtguid = FXMQD.GridM.Cell(1, 1).Tag
        ' ADODB state 0 means closed, so the connection is reopened only when it is closed.
        If CNN.State = 0 Then connectdatebase()
        ''写入整体
        str = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        str += "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
        ' The unit row written next uses this row's all-zero node ID as its ParentID, which links
        ' the two rows; both carry row 1's total.
        str += "('" & SqlText(ZT_PGuid) & "','00000000-0000-0000-0000-000000000000','','001','','整体工程',0,0,0,0,1,1," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ")"
        CNN.Execute(str)
        ''再建立一个默认的单项项目  
        str = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        str += "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
        str += "('" & SqlText(ZT_PGuid) & "','" & SqlText(prtguid) & "','00000000-0000-0000-0000-000000000000','001001','','单位工程',1,1,0,0,0,0," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ")"
        CNN.Execute(str)
        idx = 1
        With FXMQD.GridM
            ' Starts at row 2 because row 1 is already written as the unit node. Section rows
            ' without a tag get a GUID here, and OutBudgetNode and OutCostSum read these tags
            ' later, so this method must run before them.
            For i = 2 To .Rows - 1
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then


                    '写入项目管理节点

                    If .Cell(i, 1).Tag = "" Then .Cell(i, 1).Tag = Guid.NewGuid.ToString.ToUpper
                    nodeguid = .Cell(i, 1).Tag
                    str = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
                    str += "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
                    ' idx counts only matching rows. The first section gets
                    ' GetTreedxIndex("001001", 1) and mano_Code 1, the next gets 2, whatever their
                    ' grid row numbers. mano_SpecType takes the row's section marker.
                    str += "('" & SqlText(ZT_PGuid) & "','" & SqlText(nodeguid) & "','" & SqlText(prtguid) & "','" & SqlText(GetTreedxIndex("001001", idx)) & "'," & idx
                    str += ",'" & SqlText(.Cell(i, 6).Text) & "',2,0," & .Cell(i, 21).Tag & ",1,0,0," & FXMQD.GridM.Cell(CInt(i), 17).DoubleValue + FXMQD.GridM.Cell(CInt(i), 18).DoubleValue & ")"

                    CNN.Execute(str)
                    idx += 1
                End If
            Next
        End With
        Return True
    End Function


    ''' <summary>
    ''' Exports one section starting at grid row AIndex into td_BudgetNode_Bid. It writes the
    ''' section row, then each row below it that qualifies as a bill (sign 1) or a priced item (sign
    ''' 2). Parents and outline codes are rebuilt from the level in column 5's tag using the
    ''' per-level arrays below.
    ''' </summary>
    Public Function OutBudgetNode(ByVal AIndex As Integer) As Boolean
        Dim preoutlplace As String '写到项目管理节点
        Dim nodeguid, pguid, psweet, code, str As String
        Dim idx, oidx, sign, i, eidx As Integer
        Dim bill, ubill, bprice, jz, sg, lr, lv As Double
        ' ubguid(L) holds the GUID and uoutlplace(L) the outline code of the latest row seen at
        ' level L. A row at level L takes ubguid(L-1) as parent and builds its code from
        ' uoutlplace(L-1), so levels must be at least 1 and within the array bounds.
        Dim ubguid(20), uoutlplace(20) As String

        Dim Adb As Recordset, Nd As Node
        Dim sub_idx(20), childsign As Integer
        ' sub_idx(L) is the next child number to hand out at level L; every level starts at 1.
        For idx = 0 To 19
            sub_idx(idx) = 1
        Next

        With FXMQD.GridM
            preoutlplace = FXMQD.GridM.Cell(1, 1).Tag

            ' The section row's GUID, set by OutManageNode, becomes buno_ManageNodeID of every row
            ' this call writes.
            nodeguid = FXMQD.GridM.Cell(AIndex, 1).Tag
            psweet = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
            psweet += "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder,"
            psweet += "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo) values "
            ' The section row itself gets the all-zero budget node ID, an empty parent and outline
            ' code "001". Its amount is '1', Type and both Hyder values are 0, and prices and
            ' totals come from columns 15 to 18.
            psweet += "('" & SqlText(ZT_PGuid) & "','" & SqlText(nodeguid) & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(.Cell(AIndex, 3).Text) & "','"
            psweet += SqlText(.Cell(AIndex, 6).Text) & "','" & SqlText(.Cell(AIndex, 10).Text) & "','1',0,0,0"
            psweet += "," & .Cell(AIndex, 15).DoubleValue & "," & .Cell(AIndex, 16).DoubleValue
            psweet += "," & .Cell(AIndex, 17).DoubleValue & "," & .Cell(AIndex, 18).DoubleValue & ",1,'" & SqlText(.Cell(AIndex, 20).Text) & "')"

            CNN.Execute(psweet)
            ' Seeds the arrays at the section's own level. Its direct children then take the
            ' all-zero GUID as parent and "001" as the base of their outline codes.
            oidx = CInt(Int(.Cell(AIndex, 5).Tag))
            ubguid(oidx) = "00000000-0000-0000-0000-000000000000"
            uoutlplace(oidx) = "001"
            ' Walks the rows directly after AIndex, one per child counted by the section's tree
            ' node (node AIndex + 1). This works only because the grid rows are laid out in tree
            ' order under the section row.
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                sign = -1
                eidx = CInt(Int(.Cell(i + AIndex, 5).Tag))

                ' Moving back up to a shallower level resets the counters of all deeper levels.
                ' Example: level-2, level-3, level-3 and level-2 rows under a level-1 section, all
                ' exported. The level-3 rows get 1 and 2; then the second level-2 row finds 3 > 2,
                ' resets levels 3 to 19, and takes number 2 at level 2.
                If oidx > eidx Then
                    For p As Integer = eidx + 1 To 19
                        sub_idx(p) = 1
                    Next
                End If
                oidx = CInt(Int(.Cell(i + AIndex, 5).Tag))
                childsign = sub_idx(oidx)
                ' The GUID is stored back in the grid, so the basic-list, calc and price-analysis
                ' steps refer to the same ID.
                If .Cell(i + AIndex, 1).Tag = "" Then .Cell(i + AIndex, 1).Tag = Guid.NewGuid.ToString.ToUpper
                ubguid(oidx) = .Cell(i + AIndex, 1).Tag
                ' Code and parent GUID are updated for every row, but the counter advances only
                ' for exported rows. A skipped row's number is therefore taken again by its next
                ' exported sibling, and rows below a skipped row still name it as parent.
                uoutlplace(oidx) = GetTreedxIndex(uoutlplace(oidx - 1), childsign)

                ' sign 1 needs a code and a name but no amount in column 12. sign 2 needs an
                ' amount and DEMC of column 23 to be False. Any other row stays -1 and is not
                ' written.
                If (.Cell(i + AIndex, 3).Text <> "") And (.Cell(i + AIndex, 6).Text <> "") And (.Cell(i + AIndex, 12).Text = "") Then
                    sign = 1
                ElseIf (.Cell(i + AIndex, 3).Text <> "") And (.Cell(i + AIndex, 6).Text <> "") And (.Cell(i + AIndex, 12).Text <> "") And DEMC(.Cell(i + AIndex, 23).Text) = False Then
                    sign = 2
                End If


                If sign <> -1 Then
                    bill = 0
                    ubill = 0
                    sub_idx(oidx) = childsign + 1
                    ' A zero or blank amount is exported as the text "1".
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        psweet = "1"
                    Else
                        psweet = .Cell(i + AIndex, 12).Text
                    End If
                    If .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        jz = 1
                    Else
                        jz = 0
                    End If
                    ' bill and ubill come from the comma list in column 17's tag. Element 0 is
                    ' used only with at least 2 parts and element 2 only with at least 4, so
                    ' "5,6,7" gives 5 and 0, while "5,6,7,8" gives 5 and 7.
                    If .Cell(i + AIndex, 17).Tag.Split(",").Length > 1 Then bill = Val(.Cell(i + AIndex, 17).Tag.Split(",").GetValue(0))
                    If .Cell(i + AIndex, 17).Tag.Split(",").Length > 3 Then ubill = Val(.Cell(i + AIndex, 17).Tag.Split(",").GetValue(2))

                    str = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                    str += "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder, "
                    str += "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo) values "
                    str += "('" & SqlText(ZT_PGuid) & "','" & SqlText(nodeguid) & "','" & SqlText(.Cell(i + AIndex, 1).Tag) & "','" & SqlText(ubguid(oidx - 1))
                    str += "','" & SqlText(uoutlplace(oidx)) & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','"
                    str += SqlText(.Cell(i + AIndex, 6).Text) & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & SqlText(psweet) & "'," & sign
                    str += "," & bill & "," & ubill
                    ' For 暂定价项目 rows, an empty price or total cell is written as SQL null instead
                    ' of 0; all other rows get the cell's numeric value.
                    If .Cell(i + AIndex, 15).Text = Nothing And .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        str += ",null"
                    Else
                        str += "," & .Cell(i + AIndex, 15).DoubleValue
                    End If
                    If .Cell(i + AIndex, 16).Text = Nothing And .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        str += ",null"
                    Else
                        str += "," & .Cell(i + AIndex, 16).DoubleValue
                    End If
                    If .Cell(i + AIndex, 17).Text = Nothing And .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        str += ",null"
                    Else
                        str += "," & .Cell(i + AIndex, 17).DoubleValue
                    End If
                    If .Cell(i + AIndex, 18).Text = Nothing And .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        str += ",null"
                    Else
                        str += "," & .Cell(i + AIndex, 18).DoubleValue
                    End If

                    str += ",1,'" & SqlText(.Cell(i + AIndex, 20).Text) & "')"
                    CNN.Execute(str)
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Exports the section at AIndex into td_MeasuresNode_Bid. It uses the same level arrays and
    ''' outline numbering as OutBudgetNode, but files every row under the section row's own GUID as
    ''' manage node. A child row is written only when its column 20 tag trims to "1".
    ''' </summary>
    Public Function OutMeasuresNode(ByVal AIndex As Integer) As Boolean
        Dim preoutlplace As String '写到项目管理节点
        Dim nodeguid, psweet, code, str As String
        Dim idx, oidx, sign, i, eidx As Integer
        Dim bill As Double
        Dim ubguid(20), uoutlplace(20) As String
        Dim Adb As _Recordset, Nd As Node
        Dim sub_idx(20), childsign As Integer
        For idx = 0 To 19
            sub_idx(idx) = 1
        Next
        With FXMQD.GridM
            preoutlplace = FXMQD.GridM.Cell(AIndex, 1).Tag
            ' The heading row gets the all-zero GUID as its own ID, while its direct children take
            ' the section row's GUID as parent, seeded into ubguid below.
            nodeguid = "00000000-0000-0000-0000-000000000000"
            str = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
            str += "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source) values "
            str += "('" & SqlText(ZT_PGuid) & "','" & SqlText(preoutlplace) & "','" & SqlText(nodeguid) & "','" & "','001','" & SqlText(.Cell(AIndex, 3).Text) & "','"
            str += SqlText(.Cell(AIndex, 6).Text) & "','" & SqlText(.Cell(AIndex, 10).Text) & "','1',1,'" & SqlText(.Cell(AIndex, 20).Text) & "'"
            str += "," & .Cell(AIndex, 15).DoubleValue & "," & .Cell(AIndex, 17).DoubleValue & ",0,1)"
            CNN.Execute(str)
            oidx = CInt(Int(.Cell(AIndex, 5).Tag))
            ubguid(oidx) = preoutlplace
            uoutlplace(oidx) = "001"
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                eidx = CInt(Int(.Cell(i + AIndex, 5).Tag))
                If oidx > eidx Then
                    For p As Integer = eidx + 1 To 19
                        sub_idx(p) = 1
                    Next
                End If
                oidx = CInt(Int(.Cell(i + AIndex, 5).Tag))
                childsign = sub_idx(oidx)
                If .Cell(i + AIndex, 1).Tag = "" Then .Cell(i + AIndex, 1).Tag = Guid.NewGuid.ToString.ToUpper

                ubguid(oidx) = .Cell(i + AIndex, 1).Tag
                uoutlplace(oidx) = GetTreedxIndex(uoutlplace(oidx - 1), childsign)

                ' Here sign only feeds meno_Type: 1 or 2 as in OutBudgetNode, otherwise 0. It does
                ' not decide whether the row is written.
                sign = 0
                If (.Cell(i + AIndex, 3).Text <> "") And (.Cell(i + AIndex, 6).Text <> "") And (.Cell(i + AIndex, 12).Text = "") Then
                    sign = 1
                ElseIf (.Cell(i + AIndex, 3).Text <> "") And (.Cell(i + AIndex, 6).Text <> "") And (.Cell(i + AIndex, 12).Text <> "") And DEMC(.Cell(i + AIndex, 23).Text) = False Then
                    sign = 2
                End If

                ' The column 20 tag is the only export filter, so rows of any sign can be written,
                ' and only written rows advance the child counter.
                If Trim(.Cell(i + AIndex, 20).Tag) = "1" Then
                    bill = 0
                    sub_idx(oidx) = childsign + 1
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        psweet = "1"
                    Else
                        psweet = .Cell(i + AIndex, 12).Text
                    End If

                    ' Only element 0 of column 17's tag is used, as meno_BidPriceHyder, and only
                    ' when the tag has at least two comma-separated parts.
                    If .Cell(i + AIndex, 17).Tag.Split(",").Length > 1 Then bill = Val(.Cell(i + AIndex, 17).Tag.Split(",").GetValue(0))

                    str = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                    str += "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source) values "
                    str += "('" & SqlText(ZT_PGuid) & "','" & SqlText(preoutlplace) & "','" & SqlText(.Cell(i + AIndex, 1).Tag) & "','" & SqlText(ubguid(oidx - 1))
                    str += "','" & SqlText(uoutlplace(oidx)) & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','"
                    str += SqlText(.Cell(i + AIndex, 6).Text) & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & SqlText(psweet) & "'," & sign & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'"
                    str += "," & .Cell(i + AIndex, 15).DoubleValue & "," & .Cell(i + AIndex, 17).DoubleValue & "," & bill & ",1)"
                    CNN.Execute(str)
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Exports the section at AIndex into td_OtherNode_Bid, then the row marked 6 if present, then
    ''' a closing row whose price and total are the section total plus the marker-6 total. Every row
    ''' uses the text of RJCSGRID row 14, column 2 as its manage node.
    ''' </summary>
    Public Function OutOtherNode(ByVal AIndex As Integer) As Boolean
        Dim preoutlplace As String '写到项目管理节点
        Dim nodeguid, psweet, code, str As String
        Dim idx, oidx, sign, i, sp, eidx As Integer
        Dim bill As Double
        Dim totaladd As Double '追加部分

        Dim ubguid(20), uoutlplace(20) As String
        Dim Adb As _Recordset, Nd As Node
        Dim sub_idx(20), childsign As Integer
        For idx = 0 To 19
            sub_idx(idx) = 1
        Next
        With FXMQD.GridM
            preoutlplace = FrmMAIN.RJCSGRID.Cell(14, 2).Text
            If .Cell(AIndex, 1).Tag = "" Then .Cell(AIndex, 1).Tag = Guid.NewGuid.ToString.ToUpper
            totaladd = .Cell(AIndex, 17).DoubleValue
            ' The column lists differ between the INSERTs in this method: here and in the closing
            ' row otno_Source precedes otno_PaySign, while the child and marker-6 rows list
            ' PaySign first. Match values to each statement's own list. For this heading row, Type
            ' is 5, Source 1 and PaySign 2.
            str = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            str += "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source,otno_PaySign) values "
            str += "('" & SqlText(ZT_PGuid) & "','" & SqlText(preoutlplace) & "','" & SqlText(.Cell(AIndex, 1).Tag) & "','00000000-0000-0000-0000-000000000000'"
            str += ",'001001','" & SqlText(.Cell(AIndex, 3).Text) & "','"
            str += SqlText(.Cell(AIndex, 6).Text) & "','" & SqlText(.Cell(AIndex, 10).Text) & "','1'," & .Cell(AIndex, 15).DoubleValue
            str += "," & .Cell(AIndex, 17).DoubleValue & ",'" & SqlText(.Cell(AIndex, 20).Text) & "',5,1,2)"

            CNN.Execute(str)
            oidx = CInt(Int(.Cell(AIndex, 5).Tag))
            ' The heading row's outline code is "001001", and its direct children build their
            ' codes from that base with the heading's GUID as parent.
            ubguid(oidx) = .Cell(AIndex, 1).Tag
            uoutlplace(oidx) = "001001"
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                eidx = CInt(Int(.Cell(i + AIndex, 5).Tag))
                If oidx > eidx Then
                    For p As Integer = eidx + 1 To 19
                        sub_idx(p) = 1
                    Next
                End If

                oidx = CInt(Int(.Cell(i + AIndex, 5).Tag))
                childsign = sub_idx(oidx)

                If .Cell(i + AIndex, 1).Tag = "" Then .Cell(i + AIndex, 1).Tag = Guid.NewGuid.ToString.ToUpper
                ubguid(oidx) = .Cell(i + AIndex, 1).Tag
                uoutlplace(oidx) = GetTreedxIndex(uoutlplace(oidx - 1), childsign)
                If Trim(.Cell(i + AIndex, 20).Tag) = "1" Then
                    sub_idx(oidx) = childsign + 1
                    ' With no amount, the row goes out with amount "1" and its total as price, so
                    ' amount times price still equals the total. Otherwise the column 15 price is
                    ' used.
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        psweet = "1"
                        bill = .Cell(i + AIndex, 17).DoubleValue
                    Else
                        psweet = .Cell(i + AIndex, 12).Text
                        bill = .Cell(i + AIndex, 15).DoubleValue
                    End If
                    ' The row's column 21 tag becomes otno_Type, so every written child needs an
                    ' integer tag there; PaySign is 2 and Source 1.
                    sp = CInt(.Cell(i + AIndex, 21).Tag)
                    str = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                    str += "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_PaySign,otno_Source) values "
                    str += "('" & SqlText(ZT_PGuid) & "','" & SqlText(preoutlplace) & "','" & SqlText(.Cell(i + AIndex, 1).Tag) & "','" & SqlText(ubguid(oidx - 1))
                    str += "','" & SqlText(uoutlplace(oidx)) & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','"
                    str += SqlText(.Cell(i + AIndex, 6).Text) & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & SqlText(psweet) & "'," & bill
                    str += "," & .Cell(i + AIndex, 17).DoubleValue & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & sp & ",2,1)"
                    CNN.Execute(str)
                End If
            Next

            ''建安费供税甲供税款合计单独处理
            oidx = GetPositionBySign(CInt(6))
            ' oidx is reused as the grid row of the marker-6 row. That row goes in beside the
            ' heading with outline code "001002", an empty parent, Type 6, PaySign 1 and Source 1,
            ' and its column 17 total is added to totaladd.
            If oidx <> -1 Then
                If .Cell(oidx, 1).Tag = "" Then .Cell(oidx, 1).Tag = Guid.NewGuid.ToString.ToUpper
                ''上一个等级
                sign = CInt(Int(.Cell(AIndex, 5).Tag) + 1)
                childsign = sub_idx(sign)
                totaladd += .Cell(oidx, 17).DoubleValue
                str = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                str += "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_PaySign,otno_Source) values "
                str += "('" & SqlText(ZT_PGuid) & "','" & SqlText(preoutlplace) & "','" & SqlText(.Cell(oidx, 1).Tag) & "',''"
                str += ",'001002','" & SqlText(.Cell(oidx, 3).Text) & "','"
                str += SqlText(.Cell(oidx, 6).Text) & "','" & SqlText(.Cell(oidx, 10).Text) & "','1'," & .Cell(oidx, 15).DoubleValue
                str += "," & .Cell(oidx, 17).DoubleValue & ",'" & SqlText(.Cell(oidx, 20).Text) & "',6,1,1)"
                CNN.Execute(str)
            End If
            ' The closing row uses the all-zero GUID, which the heading already names as its
            ' parent. It has an empty parent, code "001", amount '1', and totaladd as price and
            ' total. Example: heading total 1000 plus marker-6 total 200 gives 1200; without a
            ' marker-6 row it is 1000.
            str = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            str += "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source,otno_PaySign) values "
            str += "('" & SqlText(ZT_PGuid) & "','" & SqlText(preoutlplace) & "','" & "00000000-0000-0000-0000-000000000000" & "','"
            str += "','" & "001" & "','" & "根" & "','qt'"
            str += ",'根','1'," & totaladd & "," & totaladd
            str += ",'',0,1,0)"
            CNN.Execute(str)
        End With
        Return True
    End Function

    ''' <summary>
    ''' Writes one td_BasicList_Bid row for each FCLK.GRID1 material whose 暂定材料 column reads 暂定价材料.
    ''' GRID_COL turns the named columns into indexes, while code, name, spec and unit come from
    ''' fixed columns 1 to 4. State is always 2 and IsBudget 0.
    ''' </summary>
    Public Function OutBasicList() As Boolean
        Dim i, idx, brsx, usign As Integer
        Dim ustr As String
        With FCLK.GRID1

            usign = 2
            For i = 1 To .Rows - 1
                If .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    brsx = GetBasictypeByCode(.Cell(i, 1).Text)
                    ustr = "INSERT INTO td_BasicList_Bid (bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                    ustr += ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values "
                    ustr += "('" & SqlText(ZT_PGuid) & "','" & SqlText(.Cell(i, GRID_COL("招标材料GUID")).Text) & "','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    ' The usage amount is concatenated inside quotes, so it goes in as text. Price
                    ' comes from column 8 and PriceHyder from column 7.
                    ustr += ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "', '" & .Cell(i, GRID_COL("用量")).DoubleValue
                    ustr += "'," & .Cell(i, 8).DoubleValue & "," & brsx
                    ustr += "," & usign & ",0," & .Cell(i, 7).DoubleValue & ",'" & SqlText(.Cell(i, GRID_COL("备注")).Text) & "')"
                    CNN.Execute(ustr)
                End If
            Next
        End With
        Return True
    End Function

    ''插入投标信息表
    Public Function OutBidInfo() As Boolean
        Dim str, oss, stu As String
        Dim writedate, checker, corporate, cost As String
        writedate = ""
        checker = ""
        corporate = ""
        cost = ""
        GetValueList(writedate, checker, corporate, cost)
        ' The date check runs before anything is written, so no td_BidInfo row exists when it
        ' fails. Otherwise the total is row 1's column 17 plus column 18, the same value
        ' OutManageNode puts on its top rows.
        If writedate = "" Then
            mysuccess = False
            MsgBox("编制时间为空！")
            Return False
        End If
        ' oss, as left by the Dog.f26 call with 4 as its first argument, is stored as
        ' biin_bugdtdogid.
        Dog.f26(4, oss)
        str = "INSERT INTO  td_BidInfo (biin_ProjectID,biin_Name,biin_Corporate,biin_Writer,biin_WriteDate,biin_Total,biin_bugdtdogid) values ("
        ' biin_Name takes the bidder (checker) and biin_Writer takes cost from GetValueList.
        str += "'" & SqlText(ZT_PGuid) & "','" & SqlText(checker) & "','" & SqlText(corporate) & "','" & SqlText(cost) & "','"
        str += SqlText(writedate) & "'," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ",'"
        str += SqlText(oss) & "')"
        CNN.Execute(str)
        Return True
    End Function
    ''' <summary>
    ''' Writes td_CostSum_Bid rows, each valued at column 17 plus column 18. Sections marked 1, 2 or
    ''' 11 get cost type 1 under their own GUID. The rows marked 4 and 5 get types 2 and 3 under the
    ''' all-zero GUID. The unit and whole-project rows come last.
    ''' </summary>
    Public Function OutCostSum() As Boolean
        Dim i, sign As Integer
        Dim totle, mvalue As Double
        Dim str As String
        totle = 0
        mvalue = 0
        ''写入一级节点汇总表


        With FXMQD.GridM
            For i = 1 To .Rows - 1
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    ' Only the type-1 sections add to totle. Example: sections of 500 + 0 and 300
                    ' + 50 give totle 850, and the rows marked 4 and 5 are left out of it.
                    mvalue = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    totle = totle + mvalue
                    str = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    str += "('" & SqlText(ZT_PGuid) & "','" & SqlText(.Cell(i, 1).Tag) & "',1,'" & SqlText(.Cell(i, 6).Text) & "'," & mvalue & ")"
                    CNN.Execute(str)
                End If
                If .Cell(i, 21).Tag = "4" Then
                    mvalue = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    str = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    str += "('" & SqlText(ZT_PGuid) & "','00000000-0000-0000-0000-000000000000',2,'" & SqlText(.Cell(i, 6).Text) & "'," & mvalue & ")"
                    CNN.Execute(str)
                End If
                If .Cell(i, 21).Tag = "5" Then
                    mvalue = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    str = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    str += "('" & SqlText(ZT_PGuid) & "','00000000-0000-0000-0000-000000000000',3,'" & SqlText(.Cell(i, 6).Text) & "'," & mvalue & ")"
                    CNN.Execute(str)
                End If
            Next
            ' 单位工程 carries totle, which sums only the sign 1, 2 and 11 rows; 整体工程 carries row 1's
            ' total.
            str = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            str += "('" & SqlText(ZT_PGuid) & "','" & SqlText(.Cell(1, 1).Tag) & "',1,'单位工程'," & totle & ")"
            CNN.Execute(str)
            mvalue = .Cell(1, 17).DoubleValue + .Cell(1, 18).DoubleValue
            str = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            str += "('" & SqlText(ZT_PGuid) & "','00000000-0000-0000-0000-000000000000',1,'整体工程'," & mvalue & ")"
            CNN.Execute(str)
        End With
        Return True
    End Function

    '材料设备费-投标
    Public Function OutBasicListFX_Bid() As Boolean
        ' Fills td_BasicListFX_Bid from three grids in turn. Materials come from FCLK.GRID1 with
        ' types from GetBasictypeByCode. Machinery comes from FJXK.GRID1 as type 3, and concrete
        ' mixes from FHNTK.BG_HNT as type 2. Each written row gets a GUID in its column 1 tag if
        ' it has none.
        Dim i, j, k, brsx, mtsoc, usign As Integer
        Dim blfxguid, ustr As String
        Dim Adb As _Recordset
        Dim oduqty As Double
        With FCLK.GRID1
            For k = 1 To .Rows - 1
                ' A material is written when its usage is non-zero, when it is marked 暂定价材料, or
                ' when its code is one of the listed C codes, which go out even at zero usage.
                ' C0100 to C0106 are also codes that OutMachineryAnalysis_Bid looks for.
                If .Cell(k, GRID_COL("用量")).DoubleValue <> 0 Or .Cell(k, 1).Text = "C0030" Or .Cell(k, 1).Text = "C0031" Or .Cell(k, 1).Text = "C0100" Or .Cell(k, 1).Text = "C0101" Or .Cell(k, 1).Text = "C0102" Or .Cell(k, 1).Text = "C0103" Or .Cell(k, 1).Text = "C0104" Or .Cell(k, 1).Text = "C0105" Or .Cell(k, 1).Text = "C0106" Or .Cell(k, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    brsx = GetBasictypeByCode(.Cell(k, 1).Text)
                    If .Cell(k, 1).Tag = "" Then .Cell(k, 1).Tag = Guid.NewGuid.ToString.ToUpper
                    ' blfx_Major is 1 when the 主材 column has any text, and blfx_BasePriceTag is 1
                    ' when the 基础材料标识 column has any text; otherwise each is 0.
                    If .Cell(k, GRID_COL("主材")).Text <> "" Then
                        mtsoc = 1
                    Else
                        mtsoc = 0
                    End If
                    If .Cell(k, GRID_COL("基础材料标识")).Text <> "" Then
                        usign = 1
                    Else
                        usign = 0
                    End If
                    ustr = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    ustr += ",blfx_Major,blfx_PriceHyder,blfx_Memo,blfx_BasePriceTag) values "
                    ustr += "('" & SqlText(ZT_PGuid) & "','" & SqlText(.Cell(k, 1).Tag) & "','" & SqlText(.Cell(k, GRID_COL("招标材料GUID")).Text) & "','" & SqlText(.Cell(k, 1).Text) & "','" & SqlText(.Cell(k, 2).Text) & "'"
                    ustr += ",'" & SqlText(.Cell(k, 3).Text) & "','" & SqlText(.Cell(k, 4).Text) & "', " & .Cell(k, GRID_COL("用量")).DoubleValue
                    ustr += "," & .Cell(k, 5).DoubleValue & "," & brsx
                    ustr += "," & mtsoc & "," & .Cell(k, 6).DoubleValue & ",'" & SqlText(.Cell(k, GRID_COL("备注")).Text) & "'," & usign & ")"
                    CNN.Execute(ustr)
                End If
            Next
        End With
        With FJXK.GRID1
            For k = 1 To .Rows - 1
                ' Machinery needs a non-zero column 15 amount, except codes J0005 and J0009, which
                ' are always written. PriceHyder is column 5 when column 6 is non-zero, else 0.
                If .Cell(k, 15).DoubleValue <> 0 Or .Cell(k, 1).Text = "J0005" Or .Cell(k, 1).Text = "J0009" Then
                    brsx = 3
                    If .Cell(k, 1).Tag = "" Then .Cell(k, 1).Tag = Guid.NewGuid.ToString.ToUpper
                    If .Cell(k, 6).DoubleValue <> 0 Then
                        oduqty = .Cell(k, 5).DoubleValue
                    Else
                        oduqty = 0
                    End If
                    ustr = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    ustr += ",blfx_Major,blfx_PriceHyder,blfx_Memo) values "
                    ' BasicListID is left empty for machinery and concrete rows; only FCLK
                    ' materials carry a 招标材料GUID.
                    ustr += "('" & SqlText(ZT_PGuid) & "','" & SqlText(.Cell(k, 1).Tag) & "','','" & SqlText(.Cell(k, 1).Text) & "','" & SqlText(.Cell(k, 2).Text) & "'"
                    ustr += ",'" & SqlText(.Cell(k, 3).Text) & "','" & SqlText(.Cell(k, 4).Text) & "', " & .Cell(k, 15).DoubleValue
                    ustr += "," & .Cell(k, 8).DoubleValue & "," & brsx
                    ustr += ",0," & oduqty & ",'')"
                    CNN.Execute(ustr)
                End If
            Next
        End With
        With FHNTK.BG_HNT
            For k = 1 To .Rows - 1
                ' Concrete follows the same pattern with other columns: amount from 15, PriceHyder
                ' from column 9 when column 10 is non-zero.
                If .Cell(k, 15).DoubleValue <> 0 Then
                    brsx = 2
                    If .Cell(k, 1).Tag = "" Then .Cell(k, 1).Tag = Guid.NewGuid.ToString.ToUpper
                    If .Cell(k, 10).DoubleValue <> 0 Then
                        oduqty = .Cell(k, 9).DoubleValue
                    Else
                        oduqty = 0
                    End If
                    ustr = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    ustr += ",blfx_Major,blfx_PriceHyder) values "
                    ' Concrete rows take name from column 3, spec from column 4, unit from column
                    ' 8 and price from column 11, a different layout from the other two grids.
                    ustr += "('" & SqlText(ZT_PGuid) & "','" & SqlText(.Cell(k, 1).Tag) & "','','" & SqlText(.Cell(k, 1).Text) & "','" & SqlText(.Cell(k, 3).Text) & "'"
                    ustr += ",'" & SqlText(.Cell(k, 4).Text) & "','" & SqlText(.Cell(k, 8).Text) & "', " & .Cell(k, 15).DoubleValue
                    ustr += "," & .Cell(k, 11).DoubleValue & "," & brsx
                    ustr += ",0," & oduqty & ")"
                    CNN.Execute(ustr)
                End If
            Next
        End With
        Return True
    End Function


    '根据清单获取材料数据
    Public Function FindBasicformGrudTemp(ByVal AMGuid As String, ByVal ABGuid As String, ByVal ABCode As String, ByVal AGridTemp As  _
FlexCell.Grid) As Integer
        ' Returns the last row of AGridTemp whose columns 1, 2 and 4 equal the manage-node GUID,
        ' bill GUID and code, or -1 when none does. The scan starts at row 1, so the header row is
        ' never matched, and columns 3 and 5 are not compared.
        Dim i, id As Integer
        id = -1
        With AGridTemp
            For i = 1 To .Rows - 1
                If AMGuid = .Cell(i, 1).Text And ABGuid = .Cell(i, 2).Text And ABCode = .Cell(i, 4).Text Then
                    id = i
                End If
            Next
        End With
        Return id
    End Function

    Public Function OutBudgetBasicList_Bid() As Boolean
        ' The scratch grid, holding only its header row, accumulates amounts. Column 1 is the
        ' manage node, 2 the bill, 3 the BasicListID, 4 the material code and 5 the summed amount.
        Dim myGrid As New FlexCell.Grid
        myGrid.Cols = 6
        myGrid.Rows = 1
        Dim i, j, brsx As Integer
        Dim str, mslguid, obguuid, clguid As String '模数量
        Dim calindex As Integer
        Dim mmb() As String
        obguuid = "" : clguid = ""
        Dim ustr As String

        With FXMQD.GridM
            For i = 1 To .Rows - 1
                ' Rows marked 1, 2, 11, 4 or 5 set the current section GUID, and the bill rows
                ' after them are filed under it. This includes rows under sections 4 and 5, unlike
                ' OutBudgetCalc_Bid, which clears the section there.
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Or .Cell(i, 21).Tag = "4" Or .Cell(i, 21).Tag = "5" Then
                    ''一级节点
                    obguuid = .Cell(i, 1).Tag
                ElseIf .Cell(i, 3).Text <> "" And .Cell(i, 12).Text <> "" And DEMC(.Cell(i, 23).Text) = False Then
                    mslguid = .Cell(i, 1).Tag

                    ' Column 31 holds code,amount pairs, and repeated codes under the same bill
                    ' are summed: "C1,2,C2,3,C1,1" gives C1 5 and C2 3.
                    mmb = Split(.Cell(i, 31).Text, ",")
                    '防止分析没有人材机的清单行
                    For j = 0 To ((mmb.Length) / 2) - 1
                        ''检查是否存 
                        If mmb(j * 2) <> "" Then
                            calindex = FindBasicformGrudTemp(obguuid, mslguid, mmb(j * 2), myGrid)
                            If calindex = -1 Then
                                myGrid.AddItem("", True)
                                calindex = myGrid.Rows - 1
                                myGrid.Cell(calindex, 5).Text = Val(mmb(j * 2 + 1))
                            Else
                                myGrid.Cell(calindex, 5).Text = myGrid.Cell(calindex, 5).DoubleValue + Val(mmb(j * 2 + 1))
                            End If
                            myGrid.Cell(calindex, 1).Text = obguuid
                            myGrid.Cell(calindex, 2).Text = mslguid
                            ' The BasicListID is the first "|" part of GetTenderBasicInfo for the
                            ' code with argument 0. It is rewritten on every pass, so the last
                            ' lookup for a row wins.
                            clguid = GetTenderBasicInfo(mmb(j * 2), 0)

                            myGrid.Cell(calindex, 3).Text = clguid.Split("|").GetValue(0)
                            myGrid.Cell(calindex, 4).Text = mmb(j * 2)
                        End If
                    Next
                End If
            Next
        End With

        With myGrid
            For i = 1 To .Rows - 1
                str = "INSERT INTO td_BudgetBasicList_Bid (bubl_ProjectID,bubl_ManageNodeID,bubl_BudgetNodeID,bubl_BasicListID,bubl_Amount) values "
                ' The summed amount is written inside quotes, as text.
                str += "('" & SqlText(ZT_PGuid) & "','" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "','" & SqlText(.Cell(i, 3).Text) & "','" & .Cell(CInt(i), 5).DoubleValue & "')"
                CNN.Execute(str)
            Next
        End With
        Return True
    End Function


    '预留
    Public Sub OutBudgetCalc_Bidyyqd(ByVal ABillAmount As Double, ByVal AMGuid As String, ByVal ABGuid As String, ByVal ANode As Node)
        ' Writes the children of tree node ANode, a bill that another bill refers to, as
        ' td_BudgetCalc_Bid rows under AMGuid and ABGuid. Each child's quantity is scaled by
        ' ABillAmount over the referenced bill's column 12 amount. Example: amount 10, ABillAmount
        ' 25 and child amount 4 give 10, with total Formatprice(10 × price). Children with an
        ' empty name in column 6 are skipped.
        Dim eq, nodecode As String, nowa, sySu As Double
        Dim level, i As Integer
        Dim anodeex, nodeex As Node
        Dim clmeasure As String
        With FXMQD.GridM
            sySu = ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue
            For i = 1 To ANode.Nodes.Count
                nodeex = ANode.Nodes(CInt(i))
                If Not nodeex Is Nothing Then
                    level = nodeex.AbsIndex - 1
                    clmeasure = .Cell(CInt(level), 6).Text
                    If clmeasure <> "" Then
                        ' 依据清单上父节点的价格，依据查询单价的系数进行匹配，和ABillAmount,ABGuid,ANode的相对父节点的计算单位一致
                        If .Cell(level, 1).Tag = "" Then .Cell(level, 1).Tag = Guid.NewGuid.ToString.ToUpper
                        eq = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        eq += "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        eq += "('" & SqlText(ZT_PGuid) & "','" & SqlText(AMGuid) & "','" & SqlText(ABGuid) & "','"
                        eq += SqlText(.Cell(level, 1).Tag) & "'"
                        eq += ",'" & SqlText(.Cell(level, 3).Text) & "','" & SqlText(.Cell(level, 5).Text) & "', '"
                        eq += SqlText(clmeasure) & "', '" & SqlText(.Cell(level, 10).Text)
                        eq += "','" & Formatprice(.Cell(level, 12).DoubleValue * ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue)
                        ' The total is the formatted scaled quantity times the column 15 price,
                        ' formatted again, so it agrees with the quantity written in the same row.
                        eq += "'," & .Cell(level, 15).DoubleValue & "," & Formatprice(Formatprice(.Cell(level, 12).DoubleValue * ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue) * .Cell(level, 15).DoubleValue) & ",'" & SqlText(.Cell(level, 20).Text) & "')"
                        CNN.Execute(eq)
                    End If
                End If

            Next
        End With
    End Sub

    '输出清单套价分析表
    Public Function OutBudgetCalc_Bid() As Boolean
        ' Writes td_BudgetCalc_Bid, the quota rows behind each bill. AMGuid follows the current
        ' section marked 1, 2 or 11 and is cleared for 4 and 5, so nothing under those sections is
        ' written. ABGuid follows the latest qualifying bill row.
        Dim eq, nodecode, LinkCode, lcSource As String
        Dim AMGuid, ABGuid As String
        Dim i As Integer
        Dim anode, anodeex As Node
        Dim checktype As Integer
        ABGuid = "" : AMGuid = ""
        With FXMQD.GridM
            For i = 2 To .Rows - 1
                anodeex = m_Root.FindNode(i + 1)
                '一级节点
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    AMGuid = .Cell(i, 1).Tag
                    ''二级节点
                ElseIf .Cell(i, 21).Tag = "4" Or .Cell(i, 21).Tag = "5" Then
                    AMGuid = ""
                Else
                    If .Cell(i, 3).Text <> "" And .Cell(i, 12).Text <> "" And DEMC(.Cell(i, 23).Text) = False Then
                        ''清单节点
                        ABGuid = .Cell(i, 1).Tag
                        ' A 引用单价 bill takes its quota rows from the bill that GetBillyyPostion
                        ' finds for column 15's tag, scaled to this bill's amount; nothing is
                        ' written when that lookup returns Nothing.
                        If .Cell(i, 23).Text = "引用单价" And (AMGuid <> "") Then

                            ' 依据清单上父节点的价格，依据查询单价的系数进行匹配，和ABillAmount,ABGuid,ANode的相对父节点的计算单位一致
                            anode = GetBillyyPostion(.Cell(i, 15).Tag)
                            If Not anode Is Nothing Then

                                OutBudgetCalc_Bidyyqd(.Cell(i, 12).DoubleValue, AMGuid, ABGuid, anode)
                            End If



                        ElseIf anodeex.Nodes.Count = 0 And .Cell(i, 23).Text <> "暂定价项目" And (AMGuid <> "") Then

                            If .Cell(i, 29).Tag = "" Then .Cell(i, 29).Tag = Guid.NewGuid.ToString.ToUpper

                            eq = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                            eq += "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                            eq += "('" & SqlText(ZT_PGuid) & "','" & SqlText(AMGuid) & "','" & SqlText(ABGuid) & "','"
                            eq += SqlText(.Cell(i, 29).Tag) & "'"
                            eq += ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 5).Text) & "', '"
                            eq += SqlText(.Cell(i, 6).Text) & "', '" & SqlText(.Cell(i, 10).Text)
                            eq += "','" & SqlText(.Cell(i, 12).Text)
                            eq += "'," & .Cell(i, 15).DoubleValue & "," & .Cell(i, 17).DoubleValue & ",'" & SqlText(.Cell(i, 20).Text) & "')"
                            CNN.Execute(eq)
                        End If
                    Else
                        ' '节点是非清单节点
                        ''如果清单是空的，则定额属于多余定额，则不用写入
                        If .Cell(anodeex.Parent.AbsIndex - 1, 3).Text <> "" And .Cell(anodeex.Parent.AbsIndex - 1, 12).Text <> "" And DEMC(.Cell(anodeex.Parent.AbsIndex - 1, 23).Text) = False AndAlso AMGuid <> "" Then
                            If .Cell(i, 1).Tag = "" Then .Cell(i, 1).Tag = Guid.NewGuid.ToString.ToUpper
                            ''定额节点(不带材料）
                            eq = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                            eq += "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                            eq += "('" & SqlText(ZT_PGuid) & "','" & SqlText(AMGuid) & "','" & SqlText(ABGuid) & "','"
                            eq += SqlText(.Cell(i, 1).Tag) & "'"
                            eq += ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 5).Text) & "', '"
                            eq += SqlText(.Cell(i, 6).Text) & "', '" & SqlText(.Cell(i, 10).Text)
                            eq += "','" & SqlText(.Cell(i, 12).Text)
                            eq += "'," & .Cell(i, 15).DoubleValue & "," & .Cell(i, 17).DoubleValue & ",'" & SqlText(.Cell(i, 20).Text) & "')"
                            CNN.Execute(eq)
                        End If
                    End If
                End If
            Next
        End With
        Return True
    End Function
    ''返回分项序列号
    Public Function GetIdx(ByVal ik As Short) As String
        ' Joins the middle item of each three-part group in column 40, split on ┆, with 、, and
        ' cuts the result to 50 characters. For "a┆X┆b┆c┆Y┆d" it returns "X、Y"; text without the
        ' separator returns "".
        Dim gx As String = ""
        Dim fxmc() As String
        Dim ustr As String

        With FXMQD.GridM
            ustr = .Cell(ik, 40).Text


            fxmc = ustr.Split("┆")
            If fxmc.Length - 1 > 0 Then
                For k = 0 To ((fxmc.Length) / 3 - 1)
                    If k = 0 Then

                        gx = fxmc(k * 3 + 1)
                    Else
                        gx = gx & "、" & fxmc(k * 3 + 1)
                    End If
                Next
            End If
        End With
        If gx.Length > 50 Then
            gx = Left(gx, 50)
        End If
        Return gx
    End Function

    ''' <summary>
    ''' Shows one message box per child of ANode with the child's grid row, its column 6 name and
    ''' its parent's column 6 name. It writes nothing to the database.
    ''' </summary>
    Public Sub OutPriceAnalysis_Bidde(ByVal ANode As Node)
        Dim anodeex As Node
        Dim isons, i As Integer
        For i = 1 To ANode.Nodes.Count
            anodeex = ANode.Nodes(CInt(i))
            If Not anodeex Is Nothing Then
                isons = anodeex.AbsIndex - 1
                MsgBox(isons & "|" & FXMQD.GridM.Cell(isons, 6).Text & "|" & FXMQD.GridM.Cell(anodeex.Parent.AbsIndex - 1, 6).Text)
            End If
        Next
    End Sub

    ''输出单价分析
    Public Function OutPriceAnalysis_Bid() As Boolean
        ' Writes td_PriceAnalysis_Bid rows for each priced bill inside a section marked 1, 2 or
        ' 11, excluding 引用单价 bills. Each bill gets one row per resource in column 37, then eight
        ' fixed summary rows when column 27 is non-empty. acontain numbers the rows through
        ' GetTreedxIndex("", acontain), restarting at 1 for each bill.
        Dim bpsoure As String
        Dim i, isrc, isons, acontain, stu As Integer
        Dim bobjet, rgmobjet, anodekey As String
        Dim anodeex, ANode As Node
        Dim lists(), stru, clgradetemp() As String
        Dim memu As String
        Dim idx As String
        bobjet = ""
        rgmobjet = ""
        memu = ""
        Dim psweet As String
        ' The JDXS value, converted to Double, multiplies only the 合计 row total below.
        Dim JDXS As Double = GetPValuebyCode("JDXS")
        With FXMQD.GridM
            ''对象预处理 二级节点后子节点不要
            For i = 1 To .Rows - 1
                lists = Split(.Cell(i, 26).Text, ",")
                anodeex = m_Root.FindNode(i + 1) '节点
                If anodeex.Parent.ChildrenCount > 1 Then
                    anodekey = Replace(anodeex.Key, "N", "@")
                Else
                    anodekey = ""
                End If


                ''清单行
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    bobjet = .Cell(i, 1).Tag
                ElseIf .Cell(i, 21).Tag = "4" Or .Cell(i, 21).Tag = "5" Then
                    bobjet = ""

                ElseIf bobjet <> "" And .Cell(i, 3).Text <> "" And .Cell(i, 12).Text <> "" And DEMC(.Cell(i, 23).Text) = False And Trim(.Cell(i, 23).Text) <> "引用单价" Then
                    rgmobjet = .Cell(i, 1).Tag
                    acontain = 1
                    isons = i
                    bpsoure = .Cell(isons, 37).Text
                    ' Column 27 is a comma list read by position. Index 19 feeds the resource
                    ' FixAmount, and indexes 3 to 12, 28 and 29 feed the summary rows, so it needs
                    ' at least 30 items when non-empty.
                    clgradetemp = Split(.Cell(isons, 27).Text, ",")
                    idx = GetIdx(isons)
                    If Trim(bpsoure) <> "" Then
                        ' Column 37 holds code,amount pairs. Each non-empty code is looked up
                        ' through GetTenderBasicInfo with argument 1, whose "|" parts give
                        ' BasicListFXID (0), name (2), unit (3) and price (4).
                        For stu = 0 To ((bpsoure.Split(",").Length) / 2 - 1)
                            If bpsoure.Split(",").GetValue(stu * 2) <> "" Then
                                memu = GetTenderBasicInfo(bpsoure.Split(",").GetValue(stu * 2), 1)
                                Dim memuparts() As String = memu.Split("|")
                                ' Percentage-unit entries whose part 1 starts with C or J are
                                ' written with unit 元 instead of %.
                                If memuparts(3) = "%" And Left(memuparts(1), 1) = "C" Then
                                    memuparts(1) = "C0030"
                                    memuparts(3) = "元"
                                ElseIf memuparts(3) = "%" And Left(memuparts(1), 1) = "J" Then
                                    memuparts(1) = "J0005"
                                    memuparts(3) = "元"
                                End If
                                memu = Join(memuparts, "|")
                                psweet = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_IdxCode,pran_Idx,pran_Code,pran_Content"
                                psweet += ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                                psweet += "('" & SqlText(ZT_PGuid) & "','" & SqlText(bobjet) & "','" & SqlText(rgmobjet) & "','00000000-0000-0000-0000-000000000000'"
                                psweet = psweet & ",'" & SqlText(memu.Split("|").GetValue(0)) & "','" & SqlText(GetTreedxIndex("", acontain)) & "', '" & SqlText(idx) & "', '" & SqlText(.Cell(isons, 32).Text) & "','" & SqlText(.Cell(isons, 30).Text) & "'"
                                ' FixAmount is index 19 of column 27 divided by the column 15
                                ' price, rounded to a whole number and followed by the column 10
                                ' unit text. For example, 1500 / 30 gives "50" plus the unit.
                                psweet = psweet & ",'" & SqlText(Math.Round(Val(clgradetemp(19)) / .Cell(isons, 15).DoubleValue, 0) & .Cell(isons, 10).Text) & "','" & SqlText(memu.Split("|").GetValue(2)) & "','" & SqlText(memu.Split("|").GetValue(3)) & "','" & SqlText(bpsoure.Split(",").GetValue(stu * 2 + 1)) & "'"
                                ' MacTotal is the resource price times its column 37 amount; price
                                ' 12.5 and amount 4 give 50.
                                psweet += ",'" & Val(memu.Split("|").GetValue(4)) & "'," & Val(memu.Split("|").GetValue(4)) * Val(bpsoure.Split(",").GetValue(stu * 2 + 1))
                                ' A resource row's CostType is its GetBasictypeByCode result. The
                                ' summary rows below use the fixed CostTypes 4, 5, 7, 8, 9, 11,
                                ' 998 and 999.
                                psweet += ",1," & GetBasictypeByCode(bpsoure.Split(",").GetValue(stu * 2)) & " ,'" & SqlText(.Cell(isons, 20).Text) & "')"
                                CNN.Execute(psweet)
                                acontain += 1
                            End If
                        Next
                    End If

                    lists = Split(.Cell(isons, 26).Text, ",")
                    If .Cell(isons, 27).Text <> "" Then
                        ''直接工程费小计
                        psweet = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_IdxCode,pran_Idx,pran_Code,pran_Content"
                        psweet += ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                        psweet += "('" & SqlText(ZT_PGuid) & "','" & SqlText(bobjet) & "','" & SqlText(rgmobjet) & "','00000000-0000-0000-0000-000000000000'"
                        ' Each summary row gets a fresh GUID as BasicListFXID and a FixAmount made
                        ' of column 28 plus the unit.
                        psweet += ",'" & Guid.NewGuid.ToString.ToUpper & "','" & SqlText(GetTreedxIndex("", acontain)) & "', '" & SqlText(idx) & "', '" & SqlText(.Cell(isons, 32).Text) & "','" & SqlText(.Cell(isons, 30).Text) & "'"
                        psweet += ",'" & SqlText(.Cell(isons, 28).Text & .Cell(isons, 10).Text) & "','直接工程费小计','元',''"
                        psweet += ",''," & Val(clgradetemp(3))
                        psweet += ",1,4 ,'')"
                        CNN.Execute(psweet)
                        acontain += 1

                        ''措施费
                        psweet = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_IdxCode,pran_Idx,pran_Code,pran_Content"
                        psweet += ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                        psweet += "('" & SqlText(ZT_PGuid) & "','" & SqlText(bobjet) & "','" & SqlText(rgmobjet) & "','00000000-0000-0000-0000-000000000000'"
                        psweet += ",'" & Guid.NewGuid.ToString.ToUpper & "','" & SqlText(GetTreedxIndex("", acontain)) & "', '" & SqlText(idx) & "', '" & SqlText(.Cell(isons, 32).Text) & "','" & SqlText(.Cell(isons, 30).Text) & "'"
                        ' The rate rows show lists(0) to lists(3) from column 26 with % appended.
                        ' Each pairs an amount from column 27 with a total from the next index:
                        ' 4/5, 6/7, 8/9 and 11/12.
                        psweet += ",'" & SqlText(.Cell(isons, 28).Text & .Cell(isons, 10).Text) & "','措施费','元','" & SqlText(lists(0)) & "%'"
                        psweet += ",'" & SqlText(clgradetemp(4)) & "'," & Val(clgradetemp(5))
                        psweet += ",1,5 ,'')"
                        CNN.Execute(psweet)
                        acontain += 1

                        ''间接费
                        psweet = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_IdxCode,pran_Idx,pran_Code,pran_Content"
                        psweet += ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                        psweet += "('" & SqlText(ZT_PGuid) & "','" & SqlText(bobjet) & "','" & SqlText(rgmobjet) & "','00000000-0000-0000-0000-000000000000'"
                        psweet += ",'" & Guid.NewGuid.ToString.ToUpper & "','" & SqlText(GetTreedxIndex("", acontain)) & "', '" & SqlText(idx) & "', '" & SqlText(.Cell(isons, 32).Text) & "','" & SqlText(.Cell(isons, 30).Text) & "'"
                        psweet += ",'" & SqlText(.Cell(isons, 28).Text & .Cell(isons, 10).Text) & "','间接费','元','" & SqlText(lists(1)) & "%'"
                        psweet += ",'" & SqlText(clgradetemp(6)) & "'," & Val(clgradetemp(7))
                        psweet += ",1,7 ,'')"
                        CNN.Execute(psweet)
                        acontain += 1

                        ''利润
                        psweet = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_IdxCode,pran_Idx,pran_Code,pran_Content"
                        psweet += ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                        psweet += "('" & SqlText(ZT_PGuid) & "','" & SqlText(bobjet) & "','" & SqlText(rgmobjet) & "','00000000-0000-0000-0000-000000000000'"
                        psweet += ",'" & Guid.NewGuid.ToString.ToUpper & "','" & SqlText(GetTreedxIndex("", acontain)) & "', '" & SqlText(idx) & "', '" & SqlText(.Cell(isons, 32).Text) & "','" & SqlText(.Cell(isons, 30).Text) & "'"
                        psweet += ",'" & SqlText(.Cell(isons, 28).Text & .Cell(isons, 10).Text) & "','利润','元','" & SqlText(lists(2)) & "%'"
                        psweet += ",'" & SqlText(clgradetemp(8)) & "'," & Val(clgradetemp(9))
                        psweet += ",1,8 ,'')"
                        CNN.Execute(psweet)
                        acontain += 1
                        ''材料补差
                        psweet = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_IdxCode,pran_Idx,pran_Code,pran_Content"
                        psweet += ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                        psweet += "('" & SqlText(ZT_PGuid) & "','" & SqlText(bobjet) & "','" & SqlText(rgmobjet) & "','00000000-0000-0000-0000-000000000000'"
                        psweet += ",'" & Guid.NewGuid.ToString.ToUpper & "','" & SqlText(GetTreedxIndex("", acontain)) & "', '" & SqlText(idx) & "', '" & SqlText(.Cell(isons, 32).Text) & "','" & SqlText(.Cell(isons, 30).Text) & "'"
                        psweet += ",'" & SqlText(.Cell(isons, 28).Text & .Cell(isons, 10).Text) & "','材料补差','元',''"
                        ' The 材料补差 total is the sum of indexes 10 and 29 of column 27.
                        psweet += ",''," & Val(clgradetemp(10)) + Val(clgradetemp(29))
                        psweet += ",1,9 ,'')"
                        CNN.Execute(psweet)
                        acontain += 1
                        ''税金
                        psweet = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_IdxCode,pran_Idx,pran_Code,pran_Content"
                        psweet += ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                        psweet += "('" & SqlText(ZT_PGuid) & "','" & SqlText(bobjet) & "','" & SqlText(rgmobjet) & "','00000000-0000-0000-0000-000000000000'"
                        psweet += ",'" & Guid.NewGuid.ToString.ToUpper & "','" & SqlText(GetTreedxIndex("", acontain)) & "', '" & SqlText(idx) & "', '" & SqlText(.Cell(isons, 32).Text) & "','" & SqlText(.Cell(isons, 30).Text) & "'"
                        psweet += ",'" & SqlText(.Cell(isons, 28).Text & .Cell(isons, 10).Text) & "','税金','元','" & SqlText(lists(3)) & "%'"
                        psweet += ",'" & SqlText(clgradetemp(11)) & "'," & Val(clgradetemp(12))
                        psweet += ",1,11 ,'')"
                        CNN.Execute(psweet)
                        acontain += 1
                        ''合计
                        psweet = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_IdxCode,pran_Idx,pran_Code,pran_Content"
                        psweet += ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                        psweet += "('" & SqlText(ZT_PGuid) & "','" & SqlText(bobjet) & "','" & SqlText(rgmobjet) & "','00000000-0000-0000-0000-000000000000'"
                        psweet += ",'" & Guid.NewGuid.ToString.ToUpper & "','" & SqlText(GetTreedxIndex("", acontain)) & "', '" & SqlText(idx) & "', '" & SqlText(.Cell(isons, 32).Text) & "','" & SqlText(.Cell(isons, 30).Text) & "'"
                        psweet += ",'" & SqlText(.Cell(isons, 28).Text & .Cell(isons, 10).Text) & "','合计','元',''"
                        psweet += ",''," & Val(clgradetemp(28)) * JDXS
                        psweet += ",1,998 ,'')"
                        CNN.Execute(psweet)
                        acontain += 1
                        '增加单价
                        psweet = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_IdxCode,pran_Idx,pran_Code,pran_Content"
                        psweet += ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                        psweet += "('" & SqlText(ZT_PGuid) & "','" & SqlText(bobjet) & "','" & SqlText(rgmobjet) & "','00000000-0000-0000-0000-000000000000'"
                        psweet += ",'" & Guid.NewGuid.ToString.ToUpper & "','" & SqlText(GetTreedxIndex("", acontain)) & "', '" & SqlText(idx) & "', '" & SqlText(.Cell(isons, 32).Text) & "','" & SqlText(.Cell(isons, 30).Text) & "'"
                        psweet += ",'" & SqlText(.Cell(isons, 28).Text & .Cell(isons, 10).Text) & "','单价','元',''"
                        ' The 单价 row repeats the bill's column 15 unit price as its total.
                        psweet += ",''," & Val(.Cell(isons, 15).Text)
                        psweet += ",1,999 ,'')"
                        CNN.Execute(psweet)
                        acontain += 1
                    End If
                ElseIf .Cell(anodeex.Parent.AbsIndex - 1, 3).Text <> "" And .Cell(anodeex.Parent.AbsIndex - 1, 12).Text <> "" And DEMC(.Cell(anodeex.Parent.AbsIndex - 1, 23).Text) = False Then
                    acontain += 1
                End If
            Next
        End With
        Return True
    End Function


    ''根据定额编号取得清单长
    Public Function GetBasicPrice(ByVal Acode As String) As String
        ' Returns "price|category|column 6" for the first FCLK.GRID1 row with the code, taking
        ' price from column 5 and category from the 材料分类 column. When no row matches it returns
        ' "|", which splits into two empty parts.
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
    ''' Writes one td_ConcreteAnalysis_Bid row per concrete mix that has a non-zero column 15 and a
    ''' column 12 recipe. Its ingredients are spread into six fixed groups by the material category
    ''' GetBasicPrice returns.
    ''' </summary>
    Public Function OutConcreteAnalysis_Bid() As Boolean
        Dim bpsoure As Boolean
        Dim i, isrc, isons As Integer
        Dim bobjet, rgmobjet As String
        Dim lists(), stru(), clgradetemp() As String
        Dim tbs(24), tbstr As String
        Dim idx As Integer
        Dim str As String
        With FHNTK.BG_HNT
            idx = 1
            For i = 1 To .Rows - 1
                If .Cell(i, 15).DoubleValue <> 0 And .Cell(i, 12).Text <> "" Then
                    '初始化
                    For isrc = 0 To 23
                        tbs(isrc) = "0"
                    Next
                    ' Column 12 holds code,a,b triples, and an ingredient amount is a × b passed
                    ' through FormatAmount.
                    clgradetemp = Split(.Cell(i, 12).Text, ",")
                    For isons = 0 To ((clgradetemp.Length) / 3 - 1)
                        If clgradetemp(isons * 3) <> "" Then
                            stru = Split(GetBasicPrice(clgradetemp(isons * 3)), "|")

                            ' Each group of four slots holds amount, unit price, total
                            ' (Formatprice of price × amount) and column 6 of the material row.
                            ' Example: a = 300, b = 1.05 and price 0.5 give 315 and 157.5 before
                            ' formatting. Codes not in FCLK.GRID1 give an empty category, match no
                            ' Case and are dropped. A second ingredient of the same category
                            ' overwrites the first.
                            Select Case stru(1)
                                Case "水泥"
                                    tbs(0) = FormatAmount(clgradetemp(isons * 3 + 1) * Val(clgradetemp(isons * 3 + 2)))
                                    tbs(1) = Val(stru(0))
                                    tbs(2) = Formatprice(Val(stru(0)) * Val(tbs(0)))
                                    tbs(3) = Val(stru(2))
                                Case "砂"
                                    tbs(4) = FormatAmount(clgradetemp(isons * 3 + 1) * Val(clgradetemp(isons * 3 + 2)))
                                    tbs(5) = Val(stru(0))
                                    tbs(6) = Formatprice(Val(stru(0)) * Val(tbs(4)))
                                    tbs(7) = Val(stru(2))
                                Case "碎石", "卵石", "石子"
                                    tbs(8) = FormatAmount(clgradetemp(isons * 3 + 1) * Val(clgradetemp(isons * 3 + 2)))
                                    tbs(9) = Val(stru(0))
                                    tbs(10) = Formatprice(Val(stru(0)) * Val(tbs(8)))
                                    tbs(11) = Val(stru(2))
                                Case "水"
                                    tbs(12) = FormatAmount(clgradetemp(isons * 3 + 1) * Val(clgradetemp(isons * 3 + 2)))
                                    tbs(13) = Val(stru(0))
                                    tbs(14) = Formatprice(Val(stru(0)) * Val(tbs(12)))
                                    tbs(15) = Val(stru(2))
                                Case "粉煤灰"
                                    tbs(16) = FormatAmount(clgradetemp(isons * 3 + 1) * Val(clgradetemp(isons * 3 + 2)))
                                    tbs(17) = Val(stru(0))
                                    tbs(18) = Formatprice(Val(stru(0)) * Val(tbs(16)))
                                    tbs(19) = Val(stru(2))
                                Case "外加剂"
                                    tbs(20) = FormatAmount(clgradetemp(isons * 3 + 1) * Val(clgradetemp(isons * 3 + 2)))
                                    tbs(21) = Val(stru(0))
                                    tbs(22) = Formatprice(Val(stru(0)) * Val(tbs(20)))
                                    tbs(23) = Val(stru(2))
                            End Select
                        End If
                    Next
                    If .Cell(i, 1).Tag = "" Then .Cell(i, 1).Tag = Guid.NewGuid.ToString.ToUpper
                    str = "INSERT INTO td_ConcreteAnalysis_Bid (coan_ProjectID,coan_ConcreteID,coan_Idx,coan_Code,coan_Name,coan_Spec,coan_Unit,coan_Grade,coan_Price"
                    str += ",coan_SNAmount,coan_SNPrice,coan_SNTotal,Coan_SNBCPrice,coan_ShaAmount,coan_ShaPrice,coan_ShaTotal,Coan_ShaBCPrice,coan_ShiAmount,coan_ShiPrice,coan_ShiTotal,Coan_ShiBCPrice"
                    str += ",coan_ShuiAmount,coan_ShuiPrice,coan_ShuiTotal,Coan_ShuiBCPrice,coan_FMHAmount,coan_FMHPrice,coan_FMHTotal,Coan_FMHBCPrice,coan_WJJAmount,coan_WJJPrice,coan_WJJTotal"
                    str += ",Coan_WJJBCPrice,coan_CLJC,coan_SHB) values "
                    ' idx numbers only the exported mixes 1, 2, 3 and onward, and it is written as
                    ' text.
                    str += "('" & SqlText(ZT_PGuid) & "','" & SqlText(.Cell(i, 1).Tag) & "','" & idx & "','" & SqlText(.Cell(i, 1).Text) & "'"
                    ' The name is column 3 joined to column 4. The price is Val of column 9, and
                    ' coan_CLJC later takes column 10.
                    str += ",'" & SqlText(.Cell(i, 3).Text & .Cell(i, 4).Text) & "','" & SqlText(.Cell(i, 5).Text) & "', '" & SqlText(.Cell(i, 8).Text) & "','" & SqlText(.Cell(i, 6).Text) & "'," & Val(.Cell(i, 9).Text)
                    str += ",'" & tbs(0) & "'," & tbs(1) & "," & tbs(2) & "," & tbs(3)
                    str += ",'" & tbs(4) & "'," & tbs(5) & "," & tbs(6) & "," & tbs(7)
                    str += ",'" & tbs(8) & "'," & tbs(9) & "," & tbs(10) & "," & tbs(11)
                    str += ",'" & tbs(12) & "'," & tbs(13) & "," & tbs(14) & "," & tbs(15)
                    str += ",'" & tbs(16) & "'," & tbs(17) & "," & tbs(18) & "," & tbs(19)
                    str += ",'" & tbs(20) & "'," & tbs(21) & "," & tbs(22) & "," & tbs(23)
                    str += "," & .Cell(i, 10).DoubleValue & ",'" & SqlText(.Cell(i, 7).Text) & "')"
                    CNN.Execute(str)
                    idx += 1
                End If
            Next
        End With
        Return True
    End Function
    ''' <summary>
    ''' Writes one td_MachineryAnalysis_Bid row per machine that has a non-zero column 15 and a
    ''' column 12 list. Its code,quantity pairs are spread into eight fixed triples of quantity,
    ''' price and total.
    ''' </summary>
    Public Function OutMachineryAnalysis_Bid() As Boolean
        Dim bpsoure As Boolean
        Dim i, isrc, isons As Integer
        Dim bobjet, rgmobjet As String
        Dim lists(), stru(), clgradetemp() As String
        Dim tbs(24), tbstr As String
        Dim idx As Integer
        Dim str As String
        With FJXK.GRID1
            idx = 1
            For i = 1 To .Rows - 1
                If .Cell(i, 15).DoubleValue <> 0 And .Cell(i, 12).Text <> "" Then
                    '初始化
                    For isrc = 0 To 23
                        tbs(isrc) = "0"
                    Next
                    clgradetemp = Split(.Cell(i, 12).Text, ",")
                    For isons = 0 To ((clgradetemp.Length) / 2 - 1)
                        If clgradetemp(isons * 2) <> "" Then
                            stru = Split(GetBasicPrice(clgradetemp(isons * 2)), "|")
                            '  C0002    C0100  C0101 C0102 C0103    C0106 C0105  c104
                            Select Case clgradetemp(isons * 2)
                                Case "C0002"
                                    tbs(0) = Val(clgradetemp(isons * 2 + 1))
                                    tbs(1) = Val(stru(0))
                                    tbs(2) = Val(stru(0)) * Val(clgradetemp(isons * 2 + 1))
                                Case "C0100"
                                    tbs(3) = Val(clgradetemp(isons * 2 + 1))
                                    tbs(4) = Val(stru(0))
                                    tbs(5) = Val(stru(0)) * Val(clgradetemp(isons * 2 + 1))
                                Case "C0101"
                                    tbs(6) = Val(clgradetemp(isons * 2 + 1))
                                    tbs(7) = Val(stru(0))
                                    tbs(8) = Val(stru(0)) * Val(clgradetemp(isons * 2 + 1))
                                Case "C0102"
                                    tbs(9) = Val(clgradetemp(isons * 2 + 1))
                                    tbs(10) = Val(stru(0))
                                    tbs(11) = Val(stru(0)) * Val(clgradetemp(isons * 2 + 1))
                                Case "C0103"
                                    tbs(12) = Val(clgradetemp(isons * 2 + 1))
                                    tbs(13) = Val(stru(0))
                                    tbs(14) = Val(stru(0)) * Val(clgradetemp(isons * 2 + 1))
                                Case "C0104"
                                    tbs(15) = Val(clgradetemp(isons * 2 + 1))
                                    tbs(16) = Val(stru(0))
                                    tbs(17) = Val(stru(0)) * Val(clgradetemp(isons * 2 + 1))
                                Case "C0106"
                                    tbs(18) = Val(clgradetemp(isons * 2 + 1))
                                    tbs(19) = Val(stru(0))
                                    tbs(20) = Val(stru(0)) * Val(clgradetemp(isons * 2 + 1))
                                Case "C0105"
                                    tbs(21) = Val(clgradetemp(isons * 2 + 1))
                                    tbs(22) = Val(stru(0))
                                    tbs(23) = Val(stru(0)) * Val(clgradetemp(isons * 2 + 1))
                            End Select
                        End If
                    Next
                    If .Cell(i, 1).Tag = "" Then .Cell(i, 1).Tag = Guid.NewGuid.ToString.ToUpper
                    str = "INSERT INTO td_MachineryAnalysis_Bid(maan_ProjectID,maan_MachineryID,maan_Idx,maan_Code,maan_Name,maan_Spec,maan_Unit,maan_Price,maan_FirPrice,maan_SecPrice"
                    str += ",maan_RGAmount,maan_RGPrice,maan_RGTotal,maan_QYAmount,maan_QYPrice,maan_QYTotal,maan_CYAmount,maan_CYPrice"
                    str += ",maan_CYTotal,maan_DianAmount,maan_DianPrice,maan_DianTotal,maan_FengAmount,maan_FengPrice,maan_FengTotal,maan_ShuiAmount"
                    str += ",maan_ShuiPrice,maan_ShuiTotal,maan_MCAmount,maan_MCPrice,maan_MCTotal,maan_MeiAmount,maan_MeiPrice,maan_MeiTotal,maan_JXJC) values "
                    str += "('" & SqlText(ZT_PGuid) & "','" & SqlText(.Cell(i, 1).Tag) & "'," & idx & ",'" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    ' The price is Val of column 5, the first and second prices are columns 9 and
                    ' 10, and maan_JXJC takes column 6.
                    str += ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "'," & Val(.Cell(i, 5).Text) & "," & .Cell(i, 9).DoubleValue & "," & .Cell(i, 10).DoubleValue
                    str += ",'" & tbs(0) & "'," & tbs(1) & "," & tbs(2)
                    str += ",'" & tbs(3) & "'," & tbs(4) & "," & tbs(5)
                    str += ",'" & tbs(6) & "'," & tbs(7) & "," & tbs(8)
                    str += ",'" & tbs(9) & "'," & tbs(10) & "," & tbs(11)
                    str += ",'" & tbs(12) & "'," & tbs(13) & "," & tbs(14)
                    str += ",'" & tbs(15) & "'," & tbs(16) & "," & tbs(17)
                    str += ",'" & tbs(18) & "'," & tbs(19) & "," & tbs(20)
                    str += ",'" & tbs(21) & "'," & tbs(22) & "," & tbs(23)
                    str += "," & .Cell(i, 6).DoubleValue & ")"
                    CNN.Execute(str)
                    idx += 1
                End If
            Next
        End With
        Return True
    End Function

End Class
