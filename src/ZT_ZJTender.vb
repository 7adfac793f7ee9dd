''' <summary>
''' Exports the open bill of quantities into a tender database file. It copies a template to a temp
''' path and opens the shared connection CNN. It then inserts rows built from the FXMQD.GridM grid
''' and the FCLK.GRID1 grid into the td_* tables, and updates TenderFile last. Button_Click runs the
''' steps in order and reports progress on Tenderfrm. GridM rows are found by the tag in column 21:
''' 1, 2 and 11 are the permanent-works sections, 4 is the temporary works and 5 is the other items.
''' GUIDs kept in column-1 tags tie the tables together, so OutManageNode must run before
''' OutBudgetNode and OutCostSum, which reuse its node IDs.
''' </summary>
Public Class ZT_ZJTender

#Region "数据定义"
    ''' <summary>
    ''' Set True at the start of each export and cleared by any step that finds a required section
    ''' or value missing. It decides whether the temp copy is deleted and the form closed.
    ''' </summary>
    Private mysuccess As Boolean
    Private myDataAdapter As System.Data.OleDb.OleDbDataAdapter
    Private myDataSet As System.Data.DataSet
    Private intTopRow, intCurrentCol As Integer

#End Region

#Region "导出招标工程量清单"
    ''' <summary>
    ''' The target path comes from TextBox1, and a blank entry only focuses the box. ZT_PGuid is
    ''' created only while empty, so every row of this export, and of later exports in the same
    ''' session, carries the same project ID.
    ''' </summary>
    Sub Button_Click()
        '导出招标工程量清单
        Dim str, str1 As String
        Dim i As Integer

        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        '检测输入
        If Trim(Tenderfrm.TextBox1.Text) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        str = Tenderfrm.TextBox1.Text
        If ZT_PGuid = "" Then
            ZT_PGuid = System.Guid.NewGuid.ToString.ToUpper
        End If

        ' Removes an old target so the final FileCopy writes the new result in its place.
        If My.Computer.FileSystem.FileExists(str) Then
            My.Computer.FileSystem.DeleteFile(str)
        End If

        mysuccess = True

        Call initPath()


        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10

        ' All inserts go into this temp copy of the template, never into the template itself, and
        ' connectdatebase is called only after the copy exists.
        FileCopy(ZT_MbPath, ZT_TempPath)
        connectdatebase()
        ' Finally closes the connection even when an insert throws. The exception still
        ' propagates, so the copy to the target and the result messages below are then skipped.
        Try

        Tenderfrm.Label2.Text = "正在导出项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 20
        OutProject()
        OutVerInfo()
        OutManageNode()
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."

        '建设工程
        i = GetPositionBySign(1)
        ' A missing section only clears mysuccess and shows a message. The remaining sections are
        ' still exported, so the result is a partial file.
        If i <> -1 Then
            OutBudgetNode(i)
        Else
            MsgBox("建筑工程，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."

        Tenderfrm.ProgressBar1.Value = 30

        i = GetPositionBySign(2)
        If i <> -1 Then
            OutBudgetNode(i)
        Else
            MsgBox("机电设备及安装工程，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 40

        ' The signs passed here (1, 2, 11, 4, 5) are the same column-21 tags that OutManageNode
        ' and OutCostSum test, so a section found here also gets its manage node and cost row.
        i = GetPositionBySign(11)
        If i <> -1 Then
            OutBudgetNode(i)
        Else
            MsgBox("金属结构设备及安装工程，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 50
        '施工临时工程
        i = GetPositionBySign(4)
        If i <> -1 Then
            OutMeasuresNode(i)
        Else
            MsgBox("施工临时工程，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 60
        '其他项目
        i = GetPositionBySign(5)
        If i <> -1 Then
            OutOtherNode(i)
        Else
            MsgBox("其他项目，没有找到！")
            mysuccess = False
        End If

        Tenderfrm.Label2.Text = "正在导出招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 70
        OutBasicList()
        Tenderfrm.Label2.Text = "正在导出招标标底费用汇总表..."
        Tenderfrm.ProgressBar1.Value = 80
        OutCostSum()

        ' Runs inside the Try, after every insert, so the TenderFile row reflects the final
        ' ZT_AreaID and project GUID.
        UpdateTenderFile()
        Tenderfrm.ProgressBar1.Value = 90

        Finally
        Closeconnectdatebase()
        End Try

        ' The temp file is copied to the target whether or not mysuccess is set, so a failed run
        ' still leaves a file at the chosen path. The temp copy is deleted only on success.
        FileCopy(ZT_TempPath, str)
        Tenderfrm.ProgressBar1.Value = 100
        If mysuccess Then
            Tenderfrm.Label2.Text = "导出成功！"
            My.Computer.FileSystem.DeleteFile(ZT_TempPath)
            MsgBox("导出成功！")
            ' The form is closed and disposed only on success; on failure it stays open so the
            ' user can retry.
            Tenderfrm.Close()
            Tenderfrm.Dispose()
        Else
            Tenderfrm.Label2.Text = "导出失败！"
            MsgBox("导出失败！")
        End If
    End Sub

    Function OutProject() As Boolean
        Dim ConsNum, ConsType, ConsName, ConsArea, ConsDate, ConsUnit, ConsPer, ConsWriteUnit, SQLstr As String


        ' Starting every value empty lets the ConsNum test below detect that GetValueList6
        ' supplied nothing.
        ConsNum = ""
        ConsType = ""
        ConsName = ""
        ConsArea = ""
        ConsDate = ""
        ConsUnit = ""
        ConsPer = ""
        ConsWriteUnit = ""

        GetValueList6(ConsNum, ConsType, ConsName, ConsArea, ConsDate, ConsUnit, ConsPer, ConsWriteUnit)

        ' Only ConsNum is checked. When it is empty, no td_Project row is written and mysuccess is
        ' cleared, but Button_Click continues with the other tables.
        If ConsNum = "" Then
            mysuccess = False
            MsgBox("编制时间为空！")
            Exit Function
        End If


        SQLstr = "INSERT INTO  td_Project  (proj_ProjectID,proj_Area,proj_Type,proj_Code,proj_Name,Proj_WriteUnit,Proj_Writer,proj_WriteDate,proj_Investor) values ("

        ' ZT_AreaID is concatenated unquoted, so it must be numeric text, and proj_Type is fixed
        ' at 2.
        SQLstr = SQLstr & "'" & ZT_PGuid & "'," & ZT_AreaID & ",2"

        ' Values bind by position to the column list above, so reordering either list changes
        ' which field each string lands in.
        SQLstr = SQLstr & ",'" & Me.SqlStr(ConsUnit) & "','" & Me.SqlStr(ConsDate) & "','" & Me.SqlStr(ConsWriteUnit) & "'"

        SQLstr = SQLstr & ",'" & Me.SqlStr(ConsArea) & "','" & Me.SqlStr(ConsNum) & "','" & Me.SqlStr(ConsPer) & "')"
        CNN.Execute(SQLstr)

        Return True
    End Function

    ''' <summary>
    ''' Writes the single version row for this project and area, with vein_Budget fixed at 3 and
    ''' vein_Struct fixed at 1.
    ''' </summary>
    Function OutVerInfo() As Boolean
        Dim SQLstr As String
        SQLstr = "INSERT INTO  td_VerInfo  (vein_ProjectID,vein_AreaID,vein_Budget,vein_Struct) values ("

        SQLstr = SQLstr & "'" & ZT_PGuid & "'," & ZT_AreaID & "," & 3 & "," & 1 & ")"
        CNN.Execute(SQLstr)

        Return True
    End Function

    Function UpdateTenderFile() As Boolean
        Dim SQLstr As String = ""

        ' The statement has no WHERE clause, so every TenderFile row in the temp copy gets the
        ' area and the encrypted string built from the project GUID plus a fixed suffix.
        SQLstr = "update TenderFile set Area=" & ZT_AreaID & ",FileSourceDJ='" & EncryptStr(ZT_PGuid & ";prinomex2010") & "'"
        CNN.Execute(SQLstr)

        Return True
    End Function

    ''' <summary>
    ''' Builds a three-level node tree. The root 整体工程 has the all-zero ID. One unit node sits under
    ''' it, keyed by the GUID in row 1's tag. Under the unit node there is one child for each grid
    ''' row tagged 1, 2 or 11.
    ''' </summary>
    Function OutManageNode() As Boolean
        '导出项目管理节点表
        Dim SQLstr, tempStr, BudgetNode As String
        Dim j As Integer

        ' The GUID is stored back on the grid cell, so OutBudgetNode, OutCostSum and any later
        ' export reuse the same unit-node ID.
        If FXMQD.GridM.Cell(1, 1).Tag = "" Then
            FXMQD.GridM.Cell(1, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
        End If

        BudgetNode = FXMQD.GridM.Cell(1, 1).Tag
        ' An ADO State of 0 means the connection is closed, so it is reopened before inserting.
        If CNN.State = 0 Then connectdatebase()
        SQLstr = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        SQLstr = SQLstr & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_BidTenderTotal) values "
        SQLstr = SQLstr & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000','','001','','整体工程',0,0,0,0,1,1,"
        ' In VB, + binds tighter than &, so the two totals are added before concatenation. For
        ' example, 100.5 and 20 append "120.5)".
        SQLstr = SQLstr & FXMQD.GridM.Cell(1, 17).DoubleValue() + FXMQD.GridM.Cell(1, 18).DoubleValue() & ")"

        CNN.Execute(SQLstr)

        SQLstr = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        SQLstr = SQLstr & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_BidTenderTotal) values "
        SQLstr = SQLstr & "('" & ZT_PGuid & "','" & BudgetNode & "','00000000-0000-0000-0000-000000000000','001001','','单位工程',1,1,0,0,0,0,"
        SQLstr = SQLstr & FXMQD.GridM.Cell(1, 17).DoubleValue() + FXMQD.GridM.Cell(1, 18).DoubleValue() & ")"

        CNN.Execute(SQLstr)

        ' j numbers the section children 1, 2, 3 in grid order. It feeds both mano_Code and the
        ' index code that GetTreedxIndex derives from "001001".
        j = 1
        With FXMQD.GridM
            ' Starts at row 2 because row 1 is the unit-project row already written above.
            For i = 2 To .Rows - 1
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                    End If
                    tempStr = .Cell(i, 1).Tag
                    SQLstr = "INSERT INTO td_ManageNode (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
                    SQLstr = SQLstr & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_BidTenderTotal) values "
                    SQLstr = SQLstr & "('" & ZT_PGuid & "','" & tempStr & "','" & BudgetNode & "','" & GetTreedxIndex("001001", j) & "'," & j

                    ' mano_SpecType receives the raw column-21 tag (1, 2 or 11), unquoted.
                    SQLstr = SQLstr & ",'" & Me.SqlStr(.Cell(i, 6).Text) & "',2,0," & .Cell(i, 21).Tag & ",1,0,0," & FXMQD.GridM.Cell(i, 17).DoubleValue() + FXMQD.GridM.Cell(i, 18).DoubleValue() & ")"
                    CNN.Execute(SQLstr)
                    j += 1
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' The function name doubles as the loop variable, so Exit Function returns the matching row
    ''' index. For example, if tag "2" first appears at row 14, the result is 14. When nothing
    ''' matches, the loop ends and -1 is returned.
    ''' </summary>
    Function GetPositionBySign(ByVal Asign As String) As Integer
        '查找制定标记所在的行号
        With FXMQD.GridM
            For GetPositionBySign = 0 To .Rows - 1
                If .Cell(GetPositionBySign, 21).Tag = Asign Then
                    Exit Function
                End If
            Next
        End With

        Return -1
    End Function

    ''' <summary>
    ''' Writes section row AIndex as the top budget node, then walks the rows after it as its
    ''' subtree. The level of each row comes from the column-5 tag. IDX holds the latest GUID at
    ''' each level and supplies parents through IDX(level-1). B holds the index code at each level,
    ''' and count holds the next sibling number at each level.
    ''' </summary>
    Function OutBudgetNode(ByVal AIndex As Integer) As Boolean
        Dim B() As String
        Dim IDX() As String
        Dim count() As Integer
        Dim i, k, gc As Integer
        Dim pr, ty As Integer
        Dim amount As Double
        Dim BudgetNode, tempStr, SQLstr As String
        Dim m, tempj As Integer
        ReDim B(20)
        ReDim IDX(20)
        ReDim count(20)
        For i = 0 To 20 - 1
            count(i) = 1
        Next

        BudgetNode = FXMQD.GridM.Cell(1, 1).Tag
        ' The section's own GUID, assigned in OutManageNode, becomes buno_ManageNodeID for every
        ' node written here.
        tempStr = FXMQD.GridM.Cell(AIndex, 1).Tag
        With FXMQD.GridM
            SQLstr = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
            SQLstr = SQLstr & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_BidTenderTotal,buno_EquPriceHyder,buno_EquTenderTotal,buno_Memo,buno_JobIdentity,buno_Code,buno_JobContent) values "
            SQLstr = SQLstr & "('" & ZT_PGuid & "','" & tempStr & "','00000000-0000-0000-0000-000000000000','','001','" & Me.SqlStr(.Cell(AIndex, 3).Text) & "','" & Me.SqlStr(.Cell(AIndex, 6).Text)
            SQLstr = SQLstr & "','" & Me.SqlStr(.Cell(AIndex, 10).Text) & "',1,0," & .Cell(AIndex, 15).DoubleValue & "," & .Cell(AIndex, 17).DoubleValue & "," & .Cell(AIndex, 16).DoubleValue & "," & .Cell(AIndex, 18).DoubleValue
            SQLstr = SQLstr & ",'" & Me.SqlStr(.Cell(AIndex, 20).Text) & "','" & Me.SqlStr(.Cell(AIndex, 7).Text) & "','" & Me.SqlStr(.Cell(AIndex, 5).Text) & "','" & Me.SqlStr(.Cell(AIndex, 19).Text) & "')"

            CNN.Execute(SQLstr)

            ' Seeds the section's level with the all-zero parent ID and code "001", so its direct
            ' children take those as their parent and code prefix.
            tempj = Int(.Cell(AIndex, 5).Tag)
            IDX(tempj) = "00000000-0000-0000-0000-000000000000"
            B(tempj) = "001"

            ' The number of rows visited comes from ChildrenCount of node AIndex + 1. Only grid
            ' rows AIndex+1 through AIndex+gc are read.
            gc = m_Root.FindNode(AIndex + 1).ChildrenCount
            For i = 1 To gc
                pr = -1
                k = Int(.Cell(i + AIndex, 5).Tag)
                '解决Flexcel树结构的bug，慎重考虑
                If tempj > k Then
                    ' When a row is shallower than the previous one, the counters for all deeper
                    ' levels restart at 1, so a new branch numbers its children from 1 again. For
                    ' example, going from level 4 back to level 2 resets count(3) through
                    ' count(19).
                    For m = k + 1 To 19
                        count(m) = 1
                    Next
                End If

                tempj = Int(.Cell(i + AIndex, 5).Tag)
                ' ty is this row's sibling number at its level. count is advanced only when the
                ' row is actually written, so skipped rows use up no number.
                ty = count(tempj)

                ' IDX and B are updated for every visited row, written or not, so the children of
                ' a skipped row still name it as their parent.
                If .Cell(i + AIndex, 1).Tag = "" Then
                    .Cell(i + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If
                IDX(tempj) = .Cell(i + AIndex, 1).Tag

                ' The row's code is derived from its parent level's code and its sibling number.
                B(tempj) = GetTreedxIndex(B(tempj - 1), ty)

                ' pr 1 is a row with columns 3 and 6 filled and column 12 empty. pr 2 also has
                ' column 12 filled and DEMC of column 23 false. Any other row keeps -1 and is not
                ' written.
                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text = "" Then
                    pr = 1
                ElseIf .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text <> "" And DEMC(.Cell(i + AIndex, 23).Text) = False Then
                    pr = 2
                End If

                If pr <> -1 Then
                    count(tempj) = ty + 1
                    ' A zero in column 12 is written as an amount of 1; any other value is written
                    ' as it stands.
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        amount = 1
                    Else
                        amount = .Cell(i + AIndex, 12).DoubleValue
                    End If
                    ' ty is reused here as buno_BudgetType: 1 for the 暂定价项目 marker in column 23,
                    ' otherwise 0. Its sibling number is already saved in count.
                    If .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        ty = 1
                    Else
                        ty = 0
                    End If

                    SQLstr = "INSERT INTO td_BudgetNode (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                    SQLstr = SQLstr & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_BidTenderTotal,buno_EquPriceHyder,buno_EquTenderTotal,buno_Memo,buno_BudgetType,buno_JobIdentity,buno_Code,buno_JobContent) values "
                    SQLstr = SQLstr & "('" & ZT_PGuid & "','" & tempStr & "','" & .Cell(i + AIndex, 1).Tag & "','" & IDX(tempj - 1)
                    SQLstr = SQLstr & "','" & B(tempj) & "','" & Me.SqlStr(.Cell(i + AIndex, 3).Text) & "','" & Me.SqlStr(.Cell(i + AIndex, 6).Text)
                    SQLstr = SQLstr & "','" & Me.SqlStr(.Cell(i + AIndex, 10).Text) & "','" & amount & "'," & pr & "," & .Cell(i + AIndex, 15).DoubleValue & "," & .Cell(i + AIndex, 17).DoubleValue & "," & .Cell(i + AIndex, 16).DoubleValue & "," & .Cell(i + AIndex, 18).DoubleValue
                    SQLstr = SQLstr & ",'" & Me.SqlStr(.Cell(i + AIndex, 20).Text) & "'," & ty
                    SQLstr = SQLstr & ",'" & Me.SqlStr(.Cell(AIndex + i, 7).Text) & "','" & Me.SqlStr(.Cell(AIndex + i, 5).Text) & "','" & Me.SqlStr(.Cell(AIndex + i, 19).Text) & "')"

                    CNN.Execute(SQLstr)
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Walks the section the same way as OutBudgetNode but writes td_MeasuresNode. All nodes hang
    ''' under the all-zero manage-node ID, and the rows carry no column-16/18 values and no budget
    ''' type. Here k is the previous row's level and m is the current row's level.
    ''' </summary>
    Function OutMeasuresNode(ByVal AIndex As Integer) As Boolean
        Dim B() As String
        Dim IDX() As String
        Dim count() As Integer
        Dim i, k, gc As Integer
        Dim pr, ty As Integer
        Dim amount As Double
        Dim BudgetNode, SQLstr As String
        Dim m As Integer
        ReDim B(20)
        ReDim IDX(20)
        ReDim count(20)
        For i = 0 To 20 - 1
            count(i) = 1
        Next

        BudgetNode = "00000000-0000-0000-0000-000000000000"

        With FXMQD.GridM
            SQLstr = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
            SQLstr = SQLstr & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_BidPriceHyder,meno_BidTenderTotal,meno_JobIdentity,meno_Code,meno_JobContent) values "
            SQLstr = SQLstr & "('" & ZT_PGuid & "','" & BudgetNode & "','00000000-0000-0000-0000-000000000000','','001','" & Me.SqlStr(.Cell(AIndex, 3).Text) & "','" & Me.SqlStr(.Cell(AIndex, 6).Text) & "'"
            SQLstr = SQLstr & ",'" & Me.SqlStr(.Cell(AIndex, 10).Text) & "',1,0,'" & Me.SqlStr(.Cell(AIndex, 20).Text) & "'"
            SQLstr = SQLstr & "," & .Cell(AIndex, 15).DoubleValue & "," & .Cell(AIndex, 17).DoubleValue
            SQLstr = SQLstr & ",'" & Me.SqlStr(.Cell(AIndex, 7).Text) & "','" & Me.SqlStr(.Cell(AIndex, 5).Text) & "','" & Me.SqlStr(.Cell(AIndex, 19).Text) & "')"

            CNN.Execute(SQLstr)
            k = Int(.Cell(AIndex, 5).Tag)
            IDX(k) = "00000000-0000-0000-0000-000000000000"
            B(k) = "001"
            gc = m_Root.FindNode(AIndex + 1).ChildrenCount
            For i = 1 To gc
                pr = -1
                m = Int(.Cell(i + AIndex, 5).Tag)
                '解决Flexcel树结构的bug，慎重考虑
                If k > m Then
                    ' Reusing gc as this inner loop variable does not shorten the outer loop,
                    ' because VB evaluates a For loop's end value once, when the loop starts.
                    For gc = m + 1 To 19
                        count(gc) = 1
                    Next
                End If

                k = Int(.Cell(i + AIndex, 5).Tag)
                ty = count(k)

                If .Cell(i + AIndex, 1).Tag = "" Then
                    .Cell(i + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If
                IDX(k) = .Cell(i + AIndex, 1).Tag

                B(k) = GetTreedxIndex(B(k - 1), ty)

                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text = "" Then
                    pr = 1
                ElseIf .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text <> "" And DEMC(.Cell(i + AIndex, 23).Text) = False Then
                    pr = 2
                End If

                If pr <> -1 Then
                    count(k) = ty + 1
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        amount = 1
                    Else
                        amount = .Cell(i + AIndex, 12).DoubleValue
                    End If

                    SQLstr = "INSERT INTO td_MeasuresNode (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                    SQLstr = SQLstr & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_BidPriceHyder,meno_BidTenderTotal,meno_JobIdentity,meno_Code,meno_JobContent) values "
                    SQLstr = SQLstr & "('" & ZT_PGuid & "','" & BudgetNode & "','" & .Cell(i + AIndex, 1).Tag & "','" & IDX(k - 1)
                    SQLstr = SQLstr & "','" & B(k) & "','" & Me.SqlStr(.Cell(i + AIndex, 3).Text) & "','" & Me.SqlStr(.Cell(i + AIndex, 6).Text)
                    SQLstr = SQLstr & "','" & Me.SqlStr(.Cell(i + AIndex, 10).Text) & "','" & amount & "'," & pr & ",'" & Me.SqlStr(.Cell(i + AIndex, 20).Text) & "'"
                    SQLstr = SQLstr & "," & .Cell(i + AIndex, 15).DoubleValue & "," & .Cell(i + AIndex, 17).DoubleValue
                    SQLstr = SQLstr & ",'" & Me.SqlStr(.Cell(AIndex + i, 7).Text) & "','" & Me.SqlStr(.Cell(AIndex + i, 5).Text) & "','" & Me.SqlStr(.Cell(AIndex + i, 19).Text) & "')"

                    CNN.Execute(SQLstr)
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Same level walk into td_OtherNode. Here a row is written when columns 3 and 6 are filled and
    ''' DEMC of column 23 is false, whatever column 12 holds, and otno_Type is always 0.
    ''' </summary>
    Function OutOtherNode(ByVal AIndex As Integer) As Boolean
        Dim B() As String
        Dim IDX() As String
        Dim count() As Integer
        Dim i, k, gc As Integer
        Dim ty As Integer
        Dim h As String
        Dim BudgetNode, SQLstr As String
        Dim m As Integer
        Dim p As Double
        ReDim B(20)
        ReDim IDX(20)
        ReDim count(20)
        For i = 0 To 20 - 1
            count(i) = 1
        Next


        BudgetNode = "00000000-0000-0000-0000-000000000000"

        With FXMQD.GridM
            SQLstr = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            SQLstr = SQLstr & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type) values "
            SQLstr = SQLstr & "('" & ZT_PGuid & "','" & BudgetNode & "','00000000-0000-0000-0000-000000000000','','001','" & Me.SqlStr(.Cell(AIndex, 3).Text) & "','" & Me.SqlStr(.Cell(AIndex, 6).Text)
            ' The section row gets amount '1', with column 17 used as both price and total.
            SQLstr = SQLstr & "','" & Me.SqlStr(.Cell(AIndex, 10).Text) & "','1'," & .Cell(AIndex, 17).DoubleValue
            SQLstr = SQLstr & "," & .Cell(AIndex, 17).DoubleValue & ",'" & Me.SqlStr(.Cell(AIndex, 20).Text) & "',0)"

            CNN.Execute(SQLstr)

            k = Int(.Cell(AIndex, 5).Tag)
            IDX(k) = "00000000-0000-0000-0000-000000000000"
            B(k) = "001"
            gc = m_Root.FindNode(AIndex + 1).ChildrenCount
            For i = 1 To gc
                m = Int(.Cell(i + AIndex, 5).Tag)
                '解决Flexcel树结构的bug，慎重考虑
                If k > m Then
                    For gc = m + 1 To 19
                        count(gc) = 1
                    Next
                End If

                k = Int(.Cell(i + AIndex, 5).Tag)
                ty = count(k)

                If .Cell(i + AIndex, 1).Tag = "" Then
                    .Cell(i + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If
                IDX(k) = .Cell(i + AIndex, 1).Tag

                B(k) = GetTreedxIndex(B(k - 1), ty)

                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And DEMC(.Cell(i + AIndex, 23).Text) = False Then


                    count(k) = ty + 1

                    ' When column 12 is zero, the amount becomes "1" and the price equals the
                    ' column-17 total. For example, a total of 500 gives amount 1, price 500 and
                    ' total 500. Otherwise the column-12 text and the column-15 price are used.
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        h = "1"
                        p = .Cell(i + AIndex, 17).DoubleValue
                    Else
                        h = .Cell(i + AIndex, 12).Text
                        p = .Cell(i + AIndex, 15).DoubleValue
                    End If
                    SQLstr = "INSERT INTO td_OtherNode (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                    SQLstr = SQLstr & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type) values "
                    SQLstr = SQLstr & "('" & ZT_PGuid & "','" & BudgetNode & "','" & .Cell(i + AIndex, 1).Tag & "','" & IDX(k - 1)
                    SQLstr = SQLstr & "','" & B(k) & "','" & Me.SqlStr(.Cell(i + AIndex, 3).Text) & "','" & Me.SqlStr(.Cell(i + AIndex, 6).Text)
                    SQLstr = SQLstr & "','" & Me.SqlStr(.Cell(i + AIndex, 10).Text) & "','" & Me.SqlStr(h) & "'," & p
                    SQLstr = SQLstr & "," & .Cell(i + AIndex, 17).DoubleValue & ",'" & Me.SqlStr(.Cell(i + AIndex, 20).Text) & "',0)"

                    CNN.Execute(SQLstr)
                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Exports only those FCLK.GRID1 rows whose 暂定材料 column reads 暂定价材料. Rows without an ID get a
    ''' new GUID, which is written back into the grid text so later exports keep the same ID.
    ''' </summary>
    Function OutBasicList() As Boolean
        Dim i, ty, sta As Integer
        Dim tempstr As String

        '定义flexcel控件
        With FCLK.GRID1
            ' Every exported material has bali_State 2 and bali_IsBudget 0.
            sta = 2
            For i = 1 To .Rows - 1
                If .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    If .Cell(i, GRID_COL("招标材料GUID")).Text = "" Then
                        .Cell(i, GRID_COL("招标材料GUID")).Text = System.Guid.NewGuid.ToString.ToUpper
                    End If
                    ' The material type is looked up from the code in column 1. Column 8 goes to
                    ' bali_Price and column 7 to bali_PriceHyder.
                    ty = GetBasictypeByCode(.Cell(i, 1).Text)
                    tempstr = "INSERT INTO td_BasicList (bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                    tempstr = tempstr & ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values "
                    tempstr = tempstr & "('" & ZT_PGuid & "','" & SqlStr(.Cell(i, GRID_COL("招标材料GUID")).Text) & "','" & SqlStr(.Cell(i, 1).Text) & "','" & SqlStr(.Cell(i, 2).Text) & "'"
                    tempstr = tempstr & ",'" & SqlStr(.Cell(i, 3).Text) & "','" & SqlStr(.Cell(i, 4).Text) & "', '" & .Cell(i, GRID_COL("用量")).DoubleValue()
                    tempstr = tempstr & "'," & .Cell(i, 8).DoubleValue & "," & ty & "," & sta & ",0," & .Cell(i, 7).DoubleValue & ",'" & SqlStr(.Cell(i, GRID_COL("备注")).Text) & "')"

                    CNN.Execute(tempstr)

                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Writes one cost row per section tag: cost type 1 under each section's manage-node GUID for
    ''' tags 1, 2 and 11, type 2 for tag 4 and type 3 for tag 5, the last two under the all-zero ID.
    ''' It then adds the unit-project and whole-project rows.
    ''' </summary>
    Function OutCostSum() As Boolean
        Dim tempstr As String
        Dim i As Integer
        Dim t, Total As Double
        Total = 0
        t = 0

        With FXMQD.GridM
            For i = 1 To .Rows - 1
                ' Only the tag 1, 2 and 11 sections add into Total. For example, sections of 100,
                ' 50 and 30 give a unit total of 180, which leaves out the tag 4 and tag 5 rows.
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    t = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    Total = Total + t
                    tempstr = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "

                    tempstr = tempstr & "('" & ZT_PGuid & "','" & .Cell(i, 1).Tag & "',1,'" & SqlStr(.Cell(i, 6).Text) & "'," & t & ")"
                    CNN.Execute(tempstr)
                End If
                If .Cell(i, 21).Tag = "4" Then
                    t = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    tempstr = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "

                    tempstr = tempstr & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',2,'" & SqlStr(.Cell(i, 6).Text) & "'," & t & ")"
                    CNN.Execute(tempstr)
                End If
                If .Cell(i, 21).Tag = "5" Then
                    t = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    tempstr = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "

                    tempstr = tempstr & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',3,'" & SqlStr(.Cell(i, 6).Text) & "'," & t & ")"
                    CNN.Execute(tempstr)
                End If
            Next
            ' The unit row uses row 1's GUID, the same ID OutManageNode gave the unit node.
            tempstr = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "

            tempstr = tempstr & "('" & ZT_PGuid & "','" & .Cell(1, 1).Tag & "',1,'单位工程'," & Total & ")"
            CNN.Execute(tempstr)

            ' Unlike the unit row, the whole-project figure is read from row 1's own columns 17
            ' and 18 rather than summed from the section rows.
            t = .Cell(1, 17).DoubleValue + .Cell(1, 18).DoubleValue
            tempstr = "INSERT INTO td_CostSum (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "

            ' The whole-project row takes the whole bill's total t.
            tempstr = tempstr & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',1,'整体工程'," & t & ")"
            CNN.Execute(tempstr)
        End With
        Return True
    End Function

    ''' <summary>
    ''' Doubles each single quote so text stays inside its quoted SQL value. Example: a'b becomes
    ''' a''b. Names ignore case, so where a local SQLstr is declared it is called as Me.SqlStr.
    ''' </summary>
    Private Function SqlStr(ByVal s As String) As String
        '单引号转义
        Return Replace(s, "'", "''")
    End Function
#End Region

End Class
