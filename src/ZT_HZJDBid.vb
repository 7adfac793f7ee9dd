' Exports the open estimate into a bid database. Button_Click copies a template database to a
' temporary path, opens the shared connection CNN, and calls the Out* methods in a fixed order;
' each method turns rows of the main bill grid FXMQD.GridM, or of the material, machinery and
' concrete grids, into INSERT statements under the project key ZT_PGuid. Sections are found by the
' sign in column 21's tag: 1, 2 and 11 go through OutBudgetNode, 4 through OutMeasuresNode and 5
' through OutOtherNode. Levels come from column 5's tag, and a row's tree node is FindNode(row +
' 1). Several methods write new GUIDs into empty column-1 tags, and later methods read those tags
' back as keys, so the call order matters.
Imports System.Math
Public Class ZT_HZJDBid
    ''' <summary>
    ''' Result of the current export. Button_Click sets it True before the steps run, and in the
    ''' shown code only OutBidInfo clears it. When it is False the database is still copied to the
    ''' target, but the temp copy is kept and a failure message is shown.
    ''' </summary>
    Dim mysuccess As Boolean
    Private myDataAdapter As OleDb.OleDbDataAdapter
    Private myDataSet As DataSet
    Private intTopRow As Integer
    Private intCurrentCol As Integer

    ''' <summary>
    ''' Returns the first row whose column-21 tag equals Asign, or -1 if no row does. Callers pass
    ''' integers, which VB turns into text before the compare, so GetPositionBySign(11) matches a
    ''' tag of "11". The scan starts at row 0 and exits on the first hit, so if a sign appears twice
    ''' only the topmost row is ever exported.
    ''' </summary>
    Public Function GetPositionBySign(ByVal Asign As String) As Integer
        Dim A As Integer
        With FXMQD.GridM
            For A = 0 To .Rows - 1
                If .Cell(A, 21).Tag = Asign Then
                    GetPositionBySign = A
                    Exit Function
                End If
            Next
        End With
        GetPositionBySign = -1
    End Function

    ''' <summary>
    ''' Prepares a value to sit between single quotes in the generated SQL by doubling each quote:
    ''' ab'c becomes ab''c and is stored as ab'c. Nothing yields an empty string, so unset tags can
    ''' be passed straight in.
    ''' </summary>
    Private Function SqlText(ByVal AValue As String) As String
        If AValue Is Nothing Then
            Return ""
        End If
        Return AValue.Replace("'", "''")
    End Function


    ''' <summary>
    ''' Runs one complete export. The target path comes from TextBox1, and a blank path only returns
    ''' focus to the box. Progress runs from 0 to 100 and Label2 names the table being written.
    ''' </summary>
    Public Sub Button_Click()
        Dim FileName As String
        Dim m As Integer
        FileName = Tenderfrm.TextBox1.Text
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        If Trim(FileName) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If

        Jllevel()
        ' The project key is created only when none exists yet, so repeated exports in one session
        ' reuse the same ZT_PGuid for every table.
        If ZT_PGuid = "" Then
            ZT_PGuid = System.Guid.NewGuid.ToString.ToUpper()
        End If
        ' An existing file at the target is deleted before any work starts. If a later step
        ' throws, the user is therefore left with no file at that path.
        If My.Computer.FileSystem.FileExists(FileName) = True Then
            My.Computer.FileSystem.DeleteFile(FileName)
        End If


        ' Reset so that a failure flagged by an earlier run does not carry over into this one.
        mysuccess = True
        '---初始化路径
        initPath()

        '---压缩时从模板复制
        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10

        ' All inserts go into a fresh copy of the template at ZT_TempPath. The user's file only
        ' appears at the end, when this temp database is copied to FileName.
        FileCopy(ZT_MbPath, ZT_TempPath)
        '数据库
        connectdatebase()
        ' Any exception from the export steps closes the connection and is rethrown unchanged. The
        ' temp database stays on disk and nothing is copied to the target path.
        Try

        '项目划分表
        Tenderfrm.Label2.Text = "正在导出项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 15
        ' OutProject and OutVerInfo write single header rows and read no grid, so they come before
        ' the calculation calls and the grid exports.
        OutProject()
        '版本表
        OutVerInfo()


        '----------------------------------
        CLCXJS.Jsdjhejzj()

        CompelseBasic()
        CLSJCL.qddjfxb()

        '管理管理节点 
        OutManageNode()

        ' OutManageNode, called just above, gives every sign 1, 2 and 11 section row a GUID in its
        ' column-1 tag. OutBudgetNode reads that tag as buno_ManageNodeID without creating it, so
        ' the manage-node export has to come first.
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."
        ' A section whose sign is absent from the grid is skipped entirely rather than exported as
        ' an empty header.
        m = GetPositionBySign(1)
        If m <> -1 Then
            OutBudgetNode(m)
        End If
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 20
        m = GetPositionBySign(2)
        If m <> -1 Then
            OutBudgetNode(m)
        End If

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 25

        m = GetPositionBySign(11)
        If m <> -1 Then
            OutBudgetNode(m)
        End If

        Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 30
        ' The measures section uses its own header layout and takes rows by their column-20 tag,
        ' which is why it has a separate method.
        m = GetPositionBySign(4)
        If m <> -1 Then
            OutMeasuresNode(m)
        End If


        Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 35
        ' The other-items section writes its own root row and takes its manage-node ID from
        ' FrmMAIN.RJCSGRID, not from a section GUID.
        m = GetPositionBySign(5)
        If m <> -1 Then
            OutOtherNode(m)
        End If

        Tenderfrm.Label2.Text = "正在导出招标指定分析费用项表..."
        ' OutOtherCost writes a single tax row and reads none of the grids.
        OutOtherCost()

        Tenderfrm.Label2.Text = "正在导出招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 40
        OutBasicList()

        Tenderfrm.Label2.Text = "正在导出工程造价汇总表..."
        Tenderfrm.ProgressBar1.Value = 45
        ' OutCostSum keys its sign 1, 2 and 11 rows by the same column-1 tags that OutManageNode
        ' assigned, so these rows match the manage nodes.
        OutCostSum()

        Tenderfrm.Label2.Text = "正在导出投标信息表 ..."
        Tenderfrm.ProgressBar1.Value = 50
        ' Returns False without throwing when the compile date is empty. The return value is
        ' ignored here, so the remaining steps still run and only mysuccess records the problem.
        OutBidInfo()

        Tenderfrm.Label2.Text = "正在导出工料机汇总表 ..."
        Tenderfrm.ProgressBar1.Value = 55
        ' Gives material, machinery and concrete rows GUID tags, which the later analysis exports
        ' reuse as their IDs.
        OutBasicListFX_Bid()


        Tenderfrm.Label2.Text = "正在导出清单工料机分析表 ..."
        Tenderfrm.ProgressBar1.Value = 60
        OutBudgetBasicList_Bid()


        Tenderfrm.Label2.Text = "正在导出清单套价分析表 ..."
        Tenderfrm.ProgressBar1.Value = 70
        ' Writes the quota lines behind each bill. Bills that borrow another bill's price are
        ' expanded through OutBudgetCalc_Bidyyqd.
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

        '更新bidFile表数据
        UpdateBidFile()
        Catch
            Closeconnectdatebase()
            Throw
        End Try

        ' Reached only when no step threw. The copy to FileName below happens whether or not
        ' mysuccess is still True.
        Tenderfrm.ProgressBar1.Value = 95
        Closeconnectdatebase()
        FileCopy(ZT_TempPath, FileName)

        Tenderfrm.ProgressBar1.Value = 100
        ' On success the temp copy is removed and the form is closed and disposed. On failure the
        ' exported file already sits at the target, the temp copy stays behind, and the form stays
        ' open.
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
    '---
    Public Function OutProject() As Boolean

        Dim mysql As String

        ' Writes the single td_Project row: key ZT_PGuid, the project name from parameter GCMC
        ' with its quotes doubled, and a fixed proj_Type of 2.
        mysql = "INSERT INTO  td_Project  (proj_ProjectID,proj_Name,proj_Type) values ("
        mysql = mysql + "'" + ZT_PGuid + "','" + SqlText(GetPValuebyCode("GCMC")) + "',2)"
        CNN.Execute(mysql)
        Return True

    End Function
    '---
    Public Function OutVerInfo() As Boolean

        Dim mysql As String

        ' ZT_AreaID is spliced in without quotes, so it has to hold numeric text for the statement
        ' to parse. The budget and struct columns get the fixed numbers 3 and 1.
        mysql = "INSERT INTO  td_VerInfo (vein_ProjectID,vein_AreaID,vein_Budget,vein_Struct) values ("
        mysql = mysql + "'" + ZT_PGuid + "'," + ZT_AreaID + "," + CStr(3) + "," + CStr(1) + ")"
        CNN.Execute(mysql)
        Return True

    End Function
    ''' <summary>
    ''' Rewrites the bid-info columns from GetValueList, whose four outputs arrive as date, bid
    ''' name, corporate and writer, the same order OutBidInfo uses. The UPDATE has no WHERE clause,
    ''' so every row in td_BidInfo gets these values. NetDog.dogCode is stored as quoted text.
    ''' </summary>
    Public Function UpdateBidinfo() As Boolean

        Dim mystr As String
        Dim mysql As String
        Dim mystrs(3) As String
        GetValueList(mystrs(0), mystrs(1), mystrs(2), mystrs(3))
        mysql = "update  td_BidInfo  set biin_ProjectID='" + ZT_PGuid + "',biin_Name='" + SqlText(mystrs(1)) + "'"
        mysql = mysql + ",biin_Corporate='" + SqlText(mystrs(2)) + "',biin_Writer='" + SqlText(mystrs(3)) + "'"
        mysql = mysql + ",biin_WriteDate='" + SqlText(mystrs(0)) + "',biin_bugdtdogid='" + SqlText(NetDog.dogCode.ToString) + "'"
        CNN.Execute(mysql)
        Return True
    End Function
    '----
    Public Function UpdateBidFile() As Boolean

        Dim mystr As String
        Dim mysql As String

        ' Stores the project name from GCMC in FileSource after EncryptStr and quote doubling.
        ' With no WHERE clause, every row of BidFile receives it.
        mystr = GetPValuebyCode("GCMC")
        mysql = "update BidFile set FileSource='" + SqlText(EncryptStr(mystr)) + "'"
        CNN.Execute(mysql)
        Return True

    End Function

    ''' <summary>
    ''' Builds a three-level manage-node tree. The whole-project root is keyed by the all-zero GUID
    ''' with IdxCode 001. One unit-project node sits under it, keyed by row 1's column-1 tag with
    ''' IdxCode 001001. Under the unit there is one child per row whose sign is 1, 2 or 11.
    ''' </summary>
    Public Function OutManageNode() As Boolean


        Dim ind As Integer
        Dim Anode1, Anode2 As String
        Dim mysql As String

        Anode1 = FXMQD.GridM.Cell(1, 1).Tag

        ' If the shared connection is in ADO state 0 (closed), it is opened here before any insert
        ' runs.
        If CNN.State = 0 Then
            connectdatebase()
        End If

        mysql = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        mysql = mysql + "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
        ' The total is columns 17 plus 18 of row 1. VB evaluates + before &, so the two numbers
        ' are summed before being appended: 100 and 20 give 120, not 10020.
        mysql = mysql + "('" + ZT_PGuid + "','00000000-0000-0000-0000-000000000000','','001','','整体工程',0,0,0,0,1,1," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ")"
        CNN.Execute(mysql)


        mysql = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        mysql = mysql + "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
        ' The unit-project node repeats row 1's total and points to the root through the all-zero
        ' GUID as its parent.
        mysql = mysql + "('" + ZT_PGuid + "','" + SqlText(Anode1) + "','00000000-0000-0000-0000-000000000000','001001','','单位工程',1,1,0,0,0,0," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ")"
        CNN.Execute(mysql)

        ind = 1
        With FXMQD.GridM

            ' Row 1 is the unit project itself, so the scan for sections starts at row 2.
            For i = 2 To .Rows - 1
                If (.Cell(i, 21).Tag = "1") Or (.Cell(i, 21).Tag = "2") Or (.Cell(i, 21).Tag = "11") Then
                    ' A section row without a key gets a new uppercase GUID written back into the
                    ' grid. OutBudgetNode, OutCostSum, OutBudgetBasicList_Bid and the calc and
                    ' price exports later read this same tag as the section's manage-node ID.
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid.ToString.ToUpper()

                    End If


                    Anode2 = .Cell(i, 1).Tag
                    mysql = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
                    mysql = mysql + "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
                    ' Sections are numbered in scan order. The first gets IdxCode
                    ' GetTreedxIndex("001001", 1) and mano_Code 1, the next 2, and so on. The sign
                    ' itself goes unquoted into mano_SpecType, so 11 is stored as the number 11.
                    mysql = mysql + "('" + ZT_PGuid + "','" + SqlText(Anode2) + "','" + SqlText(Anode1) + "','" + GetTreedxIndex("001001", ind) + "'," + CStr(ind)

                    mysql = mysql + ",'" + SqlText(.Cell(i, 6).Text) + "',2,0," + .Cell(i, 21).Tag
                    mysql = mysql + ",1,0,0," & FXMQD.GridM.Cell(i, 17).DoubleValue + FXMQD.GridM.Cell(i, 18).DoubleValue & ")"

                    CNN.Execute(mysql)

                    ind = ind + 1
                End If

            Next

        End With

        Return True


    End Function


    ''' <summary>
    ''' Exports one budget section starting at grid row AIndex. It writes the section header first,
    ''' then the rows below it in grid order. Each exported row gets a parent ID and a hierarchical
    ''' IdxCode derived from its column-5 level.
    ''' </summary>
    Public Function OutBudgetNode(ByVal AIndex As Integer) As Boolean

        Dim i, j As Integer
        Dim mynode As Node
        Dim TBillAmount As Double
        Dim schbillprice As Double
        Dim tmpstr As Integer
        Dim Acode As String
        Dim ATag As Integer
        Dim mysql As String
        Dim Kind As Integer
        Dim TarAzqf As Integer

        ' All three arrays are indexed by tree level, the column-5 tag. codes holds the GUID of
        ' the latest row seen at each level, idxs holds its IdxCode, and ind holds the next
        ' sibling number to hand out. ind starts at 1 for levels 0 to 19.
        Dim codes(20) As String
        Dim idxs(20) As String
        Dim ind(20) As Integer

        For i = 0 To 19

            ind(i) = 1

        Next
        With FXMQD.GridM
            Acode = FXMQD.GridM.Cell(1, 1).Tag
            Dim AParentGuid As String
            ' The section's manage-node key is only read here. It is the tag OutManageNode
            ' assigned, so that method must already have run for it to be non-empty.
            AParentGuid = FXMQD.GridM.Cell(AIndex, 1).Tag

            If Trim(.Cell(AIndex, 48).Text) = "1" Then
                TarAzqf = 1
            Else
                TarAzqf = 0
            End If

            ' The header is stored with the all-zero GUID as its own ID, an empty parent and
            ' IdxCode 001. Its price and totals come from columns 15 to 18 and its amount is the
            ' text '1'.
            mysql = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
            mysql = mysql + "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder,"
            mysql = mysql + "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,Buno_PriceTag) values "
            mysql = mysql + "('" + ZT_PGuid + "','" + SqlText(AParentGuid) + "','00000000-0000-0000-0000-000000000000','','001','" + SqlText(.Cell(AIndex, 3).Text) + "','" + SqlText(.Cell(AIndex, 6).Text) + "','" + SqlText(.Cell(AIndex, 10).Text) + "','1',0,0,0"
            mysql = mysql + "," & .Cell(AIndex, 15).DoubleValue & "," & .Cell(AIndex, 16).DoubleValue & "," & .Cell(AIndex, 17).DoubleValue & "," & .Cell(AIndex, 18).DoubleValue & ",1,'" & SqlText(.Cell(AIndex, 20).Text) & "','" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text) & "','" & SqlText(.Cell(AIndex, 5).Text) & "','" & SqlText(.Cell(AIndex, 33).Tag) & "')"

            CNN.Execute(mysql)

            ' The header's level seeds the tables with the zero GUID and 001. A row one level
            ' deeper therefore gets the zero GUID as parent and IdxCode GetTreedxIndex("001", n).
            Kind = CInt(Int(.Cell(AIndex, 5).Tag))
            codes(Kind) = "00000000-0000-0000-0000-000000000000"
            idxs(Kind) = "001"
            ' Rows AIndex+1 through AIndex+ChildrenCount are walked in order. The ChildrenCount of
            ' the section's node (row plus one) is thus taken as the number of consecutive grid
            ' rows that belong to the section.
            For j = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                Dim flag As Integer
                flag = -1
                Dim tt As Integer
                '从上级清单的级别赋值给初级清单的ind(tt)  因为DEFECT规范问题，前期计算为了加大初级清单之间的空白
                tt = CInt(Int(.Cell(j + AIndex, 5).Tag))
                ' When the level rises, because the previous row was deeper than this one, every
                ' deeper level's counter restarts at 1. Example: after rows at levels 2, 3 and 3,
                ' a new level-2 row resets ind(3), so its first level-3 child is numbered 1 again
                ' rather than 3.
                If Kind > tt Then
                    For k As Integer = tt + 1 To 19
                        ind(k) = 1
                    Next
                End If
                If Trim(.Cell(j + AIndex, 48).Text) = "1" Then
                    TarAzqf = 1
                Else
                    TarAzqf = 0
                End If
                Kind = CInt(Int(.Cell(j + AIndex, 5).Tag))
                ' tmpstr is the number this row would take at its level. It is consumed (ind
                ' advanced) only when the row is actually written, so a skipped row uses up no
                ' number.
                tmpstr = CInt(ind(Kind))


                ' Rows without a key get a GUID here even if they end up skipped, because
                ' codes(Kind) below needs an ID for any children.
                If .Cell(j + AIndex, 1).Tag = "" Then
                    .Cell(j + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper()
                End If
                codes(Kind) = .Cell(j + AIndex, 1).Tag
                ' The IdxCode extends the parent level's code. This relies on idxs(Kind - 1)
                ' having been filled by an earlier row, which holds when levels deepen one step at
                ' a time below the header.
                idxs(Kind) = GetTreedxIndex(idxs(Kind - 1), tmpstr)
                ' flag 1 means the row has a number in column 3 and a name in column 6 but an
                ' empty column 12. flag 2 means number, name and quantity are all present and DEMC
                ' returns False for column 23. Any other row keeps -1 and is not written, but it
                ' has already updated codes and idxs, so later children name it as their parent.
                If .Cell(j + AIndex, 3).Text <> "" And .Cell(j + AIndex, 6).Text <> "" And .Cell(j + AIndex, 12).Text = "" Then
                    flag = 1

                ElseIf .Cell(j + AIndex, 3).Text <> "" And .Cell(j + AIndex, 6).Text <> "" And .Cell(j + AIndex, 12).Text <> "" And Not DEMC(.Cell(j + AIndex, 23).Text) Then
                    flag = 2
                End If

                If flag <> -1 Then

                    TBillAmount = 0
                    schbillprice = 0
                    ind(Kind) = tmpstr + 1
                    Dim AA As Double
                    ' A zero or empty quantity is exported as an amount of 1, so flag 1 rows
                    ' always carry 1.
                    If .Cell(j + AIndex, 12).DoubleValue = 0.0# Then
                        AA = 1
                    Else
                        AA = .Cell(j + AIndex, 12).DoubleValue

                    End If

                    If .Cell(j + AIndex, 23).Text = "暂定价项目" Then
                        ATag = 1
                    Else
                        ATag = 0
                    End If

                    ' Column 17's tag is read as a comma list. With at least two fields, field 0
                    ' becomes buno_BidPriceHyder; with at least four, field 2 becomes
                    ' buno_EquPriceHyder. Example: tag "12.5,a,30,b" gives 12.5 and 30, while a
                    ' one-field tag leaves both at 0.
                    If .Cell(j + AIndex, 17).Tag.Split(",").Length > 1 Then


                        TBillAmount = Val(.Cell(j + AIndex, 17).Tag.Split(",").GetValue(0))
                    End If

                    If .Cell(j + AIndex, 17).Tag.Split(",").Length > 3 Then


                        schbillprice = Val(.Cell(j + AIndex, 17).Tag.Split(",").GetValue(2))
                    End If


                    mysql = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                    mysql = mysql + "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder, "
                    mysql = mysql + "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,Buno_PriceTag) values "
                    ' The parent is codes(Kind - 1), the latest row one level up. For first-level
                    ' rows that is the header's zero GUID.
                    mysql = mysql + "('" + ZT_PGuid + "','" + SqlText(AParentGuid) + "','" + SqlText(.Cell(j + AIndex, 1).Tag) + "','" + SqlText(codes(Kind - 1)) + "','" + idxs(Kind) + "','" + SqlText(.Cell(j + AIndex, 3).Text) + "','" + SqlText(.Cell(j + AIndex, 6).Text)
                    mysql = mysql + "','" + SqlText(.Cell(j + AIndex, 10).Text) + "','" & AA & "'," & CStr(flag)
                    mysql = mysql + "," & TBillAmount & "," & schbillprice
                    ' For provisional-price items (column 23 text 暂定价项目), an empty price or total
                    ' cell is written as SQL null instead of 0. VB's string = treats empty Text as
                    ' equal to Nothing, so blank cells qualify. Other rows always write the
                    ' numeric value.
                    If .Cell(j + AIndex, 15).Text = Nothing And .Cell(j + AIndex, 23).Text = "暂定价项目" Then
                        mysql = mysql + ",null"
                    Else
                        mysql = mysql + "," & .Cell(j + AIndex, 15).DoubleValue
                    End If
                    If .Cell(j + AIndex, 16).Text = Nothing And .Cell(j + AIndex, 23).Text = "暂定价项目" Then
                        mysql = mysql + ",null"
                    Else
                        mysql = mysql + "," & .Cell(j + AIndex, 16).DoubleValue
                    End If
                    If .Cell(j + AIndex, 17).Text = Nothing And .Cell(j + AIndex, 23).Text = "暂定价项目" Then
                        mysql = mysql + ",null"
                    Else
                        mysql = mysql + "," & .Cell(j + AIndex, 17).DoubleValue
                    End If
                    If .Cell(j + AIndex, 18).Text = Nothing And .Cell(j + AIndex, 23).Text = "暂定价项目" Then
                        mysql = mysql + ",null"
                    Else
                        mysql = mysql + "," & .Cell(j + AIndex, 18).DoubleValue
                    End If
                    mysql = mysql + ",1,'" & SqlText(.Cell(j + AIndex, 20).Text) & "','" & SqlText(.Cell(j + AIndex, 19).Text) & "','" & SqlText(.Cell(j + AIndex, 7).Text)
                    mysql = mysql + "','" & SqlText(.Cell(j + AIndex, 5).Text) & "','" & SqlText(.Cell(j + AIndex, 33).Tag) & "')"

                    CNN.Execute(mysql)
                End If

            Next

        End With
        Return True
    End Function

    ''' <summary>
    ''' Exports the sign 4 section into td_MeasuresNode_Bid. It uses the same level-driven parent
    ''' and IdxCode scheme as OutBudgetNode, but a row is written when its column-20 tag is "1". The
    ''' section key A1 is the header's column-1 tag as it stands; no GUID is created for it here.
    ''' </summary>
    Public Function OutMeasuresNode(ByVal AIndex As Integer) As Boolean

        Dim i, j, k As Integer
        Dim A1 As String
        Dim mynode As Node
        Dim TBillAmount As Double
        Dim schbillprice As Double
        Dim tmpstr As Integer
        Dim Acode As String
        Dim ATag As Integer
        Dim mysql As String
        Dim Kind As Integer
        Dim TarAzqf As Integer
        Dim flag As Integer
        Dim codes(20) As String
        Dim idxs(20) As String
        Dim ind(20) As Integer

        For i = 0 To 19

            ind(i) = 1

        Next

        With FXMQD.GridM
            A1 = FXMQD.GridM.Cell(AIndex, 1).Tag

            ' The header gets the zero GUID as ID, IdxCode 001, amount '1', meno_Type 1, price
            ' from column 15 and total from column 17.
            mysql = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
            mysql = mysql + "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source,meno_JobContent,meno_JobIdentity,meno_Code) values "
            mysql = mysql + "('" + ZT_PGuid + "','" + SqlText(A1) + "','00000000-0000-0000-0000-000000000000','','001','" + SqlText(.Cell(AIndex, 3).Text) + "','" + SqlText(.Cell(AIndex, 6).Text) + "'"

            mysql = mysql + ",'" + SqlText(.Cell(AIndex, 10).Text) + "','1',1,'" + SqlText(.Cell(AIndex, 20).Text) + "'"
            mysql = mysql + "," & .Cell(AIndex, 15).DoubleValue & "," & .Cell(AIndex, 17).DoubleValue & ",0,1,'" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text)
            mysql = mysql + "','" + SqlText(.Cell(AIndex, 5).Text) + "')"
            CNN.Execute(mysql)
            Kind = CInt(Int(.Cell(AIndex, 5).Tag))

            codes(Kind) = "00000000-0000-0000-0000-000000000000"
            idxs(Kind) = "001"
            ' Children are walked as consecutive rows, exactly as in OutBudgetNode.
            For j = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount

                k = CInt(Int(.Cell(j + AIndex, 5).Tag))
                ' Deeper counters reset when the level rises, so numbering restarts under each new
                ' parent.
                If Kind > k Then
                    For L As Integer = k + 1 To 19
                        ind(L) = 1
                    Next

                End If
                Kind = CInt(Int(.Cell(j + AIndex, 5).Tag))
                tmpstr = CInt(ind(Kind))
                If .Cell(j + AIndex, 1).Tag = "" Then
                    .Cell(j + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper()
                End If

                codes(Kind) = .Cell(j + AIndex, 1).Tag
                idxs(Kind) = GetTreedxIndex(idxs(Kind - 1), tmpstr)

                ' The flag tests match OutBudgetNode, but here they only fill meno_Type and do not
                ' decide which rows are written.
                If .Cell(j + AIndex, 3).Text <> "" And .Cell(j + AIndex, 6).Text <> "" And .Cell(j + AIndex, 12).Text = "" Then
                    flag = 1

                ElseIf .Cell(j + AIndex, 3).Text <> "" And .Cell(j + AIndex, 6).Text <> "" And .Cell(j + AIndex, 12).Text <> "" And Not DEMC(.Cell(j + AIndex, 23).Text) Then
                    flag = 2

                End If

                ' Inclusion depends solely on the trimmed column-20 tag being "1". Only included
                ' rows advance the sibling counter.
                If Trim(.Cell(j + AIndex, 20).Tag) = "1" Then

                    TBillAmount = 0

                    ind(Kind) = tmpstr + 1
                    Dim AA As Double
                    If .Cell(j + AIndex, 12).DoubleValue = 0.0# Then
                        AA = 1
                    Else
                        AA = .Cell(j + AIndex, 12).DoubleValue
                    End If



                    ' Field 0 of column 17's comma-separated tag becomes meno_BidPriceHyder when
                    ' the tag has at least two fields; otherwise 0 is written.
                    If .Cell(j + AIndex, 17).Tag.Split(",").Length > 1 Then


                        TBillAmount = Val(.Cell(j + AIndex, 17).Tag.Split(",").GetValue(0))

                    End If

                    '------------
                    mysql = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                    mysql = mysql + "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source,meno_JobContent,meno_JobIdentity,meno_Code) values "
                    mysql = mysql + "('" + ZT_PGuid + "','" + SqlText(A1) + "','" + SqlText(.Cell(j + AIndex, 1).Tag) + "','" + SqlText(codes(Kind - 1)) + "','" + idxs(Kind) + "','" + SqlText(.Cell(j + AIndex, 3).Text) + "','" + SqlText(.Cell(j + AIndex, 6).Text)

                    mysql = mysql + "','" + SqlText(.Cell(j + AIndex, 10).Text) + "','" & AA & "'," & flag & ",'" & SqlText(.Cell(j + AIndex, 20).Text) & "'"
                    mysql = mysql + "," & .Cell(j + AIndex, 15).DoubleValue & "," & .Cell(j + AIndex, 17).DoubleValue & "," & TBillAmount & ",1,'" & SqlText(.Cell(j + AIndex, 19).Text) & "','" & SqlText(.Cell(j + AIndex, 7).Text)
                    mysql = mysql + "','" + SqlText(.Cell(j + AIndex, 5).Text) + "')"
                    CNN.Execute(mysql)

                End If
            Next

        End With
        Return True
    End Function


    ''' <summary>
    ''' Exports the sign 5 section into td_OtherNode_Bid: the header, its marked rows, and finally a
    ''' root row that the header hangs from. Every row uses the text in FrmMAIN.RJCSGRID row 14,
    ''' column 2 as its manage-node ID rather than a section GUID.
    ''' </summary>
    Public Function OutOtherNode(ByVal AIndex As Integer) As Boolean

        Dim i, j, k As Integer
        Dim A1 As String
        Dim mynode As Node
        Dim schbillprice As Double
        Dim TBillAmount As Double
        Dim Kind As Integer
        Dim tmpstr As Integer
        Dim mysql As String
        Dim TarAzqf As Integer
        Dim codes(20) As String
        Dim idxs(20) As String
        Dim ind() As Integer
        ReDim ind(20)
        For i = 0 To 19

            ind(i) = 1

        Next
        Dim Acode As String
        Dim schbasebilname As String
        Dim schbillcode As String
        Dim schbillunit As String
        Dim schbilldws As Double
        Dim schbilamount As Double
        Dim schbillzdjtf As Double
        Dim schprice As Double
        Dim schtotal As Double

        With FXMQD.GridM
            Acode = FrmMAIN.RJCSGRID.Cell(14, 2).Text
            ' Unlike the other section exports, the header gets a GUID of its own, IdxCode 001001
            ' and otno_Type 5. Its parent is the all-zero GUID, which is the ID of the root row
            ' written at the end.
            If .Cell(AIndex, 1).Tag = "" Then
                .Cell(AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper()
            End If
            ' The header's column-17 total is kept so the root row can repeat it as both price and
            ' total.
            schbilamount = .Cell(AIndex, 17).DoubleValue
            mysql = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            mysql = mysql + "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source,otno_PaySign) values "

            mysql = mysql + "('" + ZT_PGuid + "','" + SqlText(Acode) + "','" + SqlText(.Cell(AIndex, 1).Tag) + "','00000000-0000-0000-0000-000000000000','001001','" + SqlText(.Cell(AIndex, 3).Text) + "','" + SqlText(.Cell(AIndex, 6).Text)
            mysql = mysql + "','" + SqlText(.Cell(AIndex, 10).Text) & "','1'," & .Cell(AIndex, 15).DoubleValue

            mysql = mysql + "," & .Cell(AIndex, 17).DoubleValue & ",'" + SqlText(.Cell(AIndex, 20).Text) & "',5,1,2)"
            CNN.Execute(mysql)

            Kind = CInt(Int(.Cell(AIndex, 5).Tag))
            ' Rows one level below the header therefore get the header's GUID as parent and
            ' IdxCodes GetTreedxIndex("001001", n).
            codes(Kind) = .Cell(AIndex, 1).Tag
            idxs(Kind) = "001001"
            For j = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount

                k = CInt(Int(.Cell(j + AIndex, 5).Tag))
                If Kind > k Then
                    For L As Integer = k + 1 To 19
                        ind(L) = 1
                    Next

                End If
                Kind = CInt(Int(.Cell(j + AIndex, 5).Tag))
                tmpstr = CInt(ind(Kind))
                If .Cell(j + AIndex, 1).Tag = "" Then
                    .Cell(j + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper()
                End If

                codes(Kind) = .Cell(j + AIndex, 1).Tag
                idxs(Kind) = GetTreedxIndex(idxs(Kind - 1), tmpstr)
                ' As in the measures export, a row is written only when its trimmed column-20 tag
                ' is "1".
                If Trim(.Cell(j + AIndex, 20).Tag) = "1" Then
                    ind(Kind) = tmpstr + 1

                    ' With no quantity, the row is exported as amount 1 at a price equal to its
                    ' column-17 total. Otherwise the quantity comes from column 12 and the unit
                    ' price from column 15. Example: quantity 0 and total 500 give 1 and 500;
                    ' quantity 4 and price 125 give 4 and 125.
                    If .Cell(j + AIndex, 12).DoubleValue = 0.0# Then
                        schbillzdjtf = 1
                        schtotal = .Cell(j + AIndex, 17).DoubleValue
                    Else
                        schbillzdjtf = .Cell(j + AIndex, 12).DoubleValue
                        schtotal = .Cell(j + AIndex, 15).DoubleValue

                    End If
                    Dim schbilldflcode As Integer
                    ' The row's column-21 tag becomes otno_Type. CInt raises an error on an empty
                    ' or non-numeric tag, and Button_Click's handler closes the connection and
                    ' rethrows it.
                    schbilldflcode = CInt(.Cell(j + AIndex, 21).Tag)
                    mysql = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                    mysql = mysql + "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_PaySign,otno_Source) values "
                    mysql = mysql + "('" + ZT_PGuid + "','" + SqlText(Acode) + "','" + SqlText(.Cell(j + AIndex, 1).Tag) + "','" + SqlText(codes(Kind - 1)) + "','" + idxs(Kind) + "','" + SqlText(.Cell(j + AIndex, 3).Text) + "','" + SqlText(.Cell(j + AIndex, 6).Text)
                    mysql = mysql + "','" + SqlText(.Cell(j + AIndex, 10).Text) + "','" & schbillzdjtf & "'," & schtotal
                    mysql = mysql + "," & .Cell(j + AIndex, 17).DoubleValue & ",'" & SqlText(.Cell(j + AIndex, 20).Text) & "'," & schbilldflcode & ",2,1)"

                    CNN.Execute(mysql)
                End If

            Next

            '---
            mysql = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            mysql = mysql + "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source,otno_PaySign) values "

            ' The root row has the all-zero GUID, an empty parent and IdxCode 001. It carries the
            ' header's total with amount '1', type 0 and pay sign 0.
            mysql = mysql + "('" + ZT_PGuid + "','" + SqlText(Acode) + "','00000000-0000-0000-0000-000000000000','','001','根','qt'"
            mysql = mysql + ",'根','1'," & schbilamount & "," & schbilamount
            mysql = mysql + ",'',0,1,0)"
            CNN.Execute(mysql)

        End With
        Return True
    End Function

    ''' <summary>
    ''' Writes one td_BasicList_Bid row per material in FCLK.GRID1 marked 暂定价材料 in the 暂定材料 column.
    ''' Its ID is the text of the 招标材料GUID column, and OutBasicListFX_Bid later stores that same
    ''' text as blfx_BasicListID for these materials.
    ''' </summary>
    Public Function OutBasicList() As Boolean

        Dim i As Integer
        Dim jj As Integer
        Dim ABasictype As Integer
        Dim mymaterid As String
        Dim mysql As String
        With FCLK.GRID1
            ' jj is never changed, so bali_State is 2 for every row written, and bali_IsBudget is
            ' written as 0.
            jj = 2
            For i = 1 To .Rows - 1
                If .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    ABasictype = GetBasictypeByCode(.Cell(i, 1).Text)
                    mysql = "INSERT INTO td_BasicList_Bid (bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                    mysql = mysql + ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values "
                    mysql = mysql + "('" + ZT_PGuid + "','" + SqlText(.Cell(i, GRID_COL("招标材料GUID")).Text) + "','" + SqlText(.Cell(i, 1).Text) + "','" + SqlText(.Cell(i, 2).Text) + "'"
                    ' The 用量 quantity goes in quoted while the price from column 8 and the price
                    ' hyder from column 7 go in as bare numbers.
                    mysql = mysql + ",'" + SqlText(.Cell(i, 3).Text) + "','" + SqlText(.Cell(i, 4).Text) + "', '" & .Cell(i, GRID_COL("用量")).DoubleValue & "'," & .Cell(i, 8).DoubleValue
                    mysql = mysql + "," & ABasictype & "," & jj & ",0," & .Cell(i, 7).DoubleValue & ",'" + SqlText(.Cell(i, GRID_COL("备注")).Text) + "')"
                    CNN.Execute(mysql)

                End If
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Writes the single td_BidInfo row. GetValueList fills, in this order, the compile date, bid
    ''' name, corporate name and writer. An empty date shows a message, clears mysuccess and returns
    ''' before any insert, so no bid-info row exists in that export.
    ''' </summary>
    Public Function OutBidInfo() As Boolean
        Dim StrList As String
        Dim mydate As String
        Dim biname As String = ""
        Dim zzname As String = ""
        Dim budge As String = ""
        Dim mysql As String
        Dim AStatus As String
        mydate = ""
        Call GetValueList(mydate, biname, zzname, budge)
        If mydate = "" Then
            mysuccess = False
            MsgBox("编制时间为空！")
            Return False
        End If
        ' AStatus holds whatever Dog.f26(4, AStatus) leaves in it, and that text is stored as
        ' biin_bugdtdogid.
        Dog.f26(4, AStatus)
        mysql = "INSERT INTO  td_BidInfo (biin_ProjectID,biin_Name,biin_Corporate,biin_Writer,biin_WriteDate,biin_Total,biin_bugdtdogid) values ("
        mysql = mysql + "'" + ZT_PGuid + "','" + SqlText(biname) + "','" + SqlText(zzname) + "','" + SqlText(budge) + "','"
        ' The bid total is row 1's columns 17 plus 18. They are summed before being appended
        ' because + binds tighter than &.
        mysql = mysql + SqlText(mydate) + "'," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ",'" & SqlText(AStatus) & "')"
        CNN.Execute(mysql)
        Return True
    End Function

    ''' <summary>
    ''' Writes one td_CostSum_Bid row per section row, chosen by sign. Signs 1, 2 and 11 get cost
    ''' type 1, keyed by the section's GUID. Sign 4 gets type 2 and sign 5 type 3, both under the
    ''' all-zero GUID. A unit-project row and a whole-project row follow. Each section's total is
    ''' its columns 17 plus 18.
    ''' </summary>
    Public Function OutCostSum() As Boolean

        Dim i As Integer
        Dim ATotal, schATotal, TATotal As Double
        Dim mysql As String

        schATotal = 0
        TATotal = 0

        With FXMQD.GridM
            For i = 1 To .Rows - 1
                If (.Cell(i, 21).Tag = "1") Or (.Cell(i, 21).Tag = "2") Or (.Cell(i, 21).Tag = "11") Then
                    ATotal = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    ' Only signs 1, 2 and 11 are accumulated. Example: sections of 100, 50 and 30
                    ' give a unit-project total of 180, whatever the sign 4 and 5 rows hold.
                    schATotal = schATotal + ATotal
                    mysql = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    mysql = mysql + "('" + ZT_PGuid + "','" + SqlText(.Cell(i, 1).Tag) + "',1,'" + SqlText(.Cell(i, 6).Text) + "'," & ATotal & ")"
                    CNN.Execute(mysql)
                End If

                If .Cell(i, 21).Tag = "4" Then
                    ATotal = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    mysql = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    mysql = mysql + "('" + ZT_PGuid + "','00000000-0000-0000-0000-000000000000',2,'" + SqlText(.Cell(i, 6).Text) + "'," & ATotal & ")"
                    CNN.Execute(mysql)
                End If


                If .Cell(i, 21).Tag = "5" Then
                    ATotal = .Cell(i, 17).DoubleValue + .Cell(i, 18).DoubleValue
                    mysql = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    mysql = mysql + "('" + ZT_PGuid + "','00000000-0000-0000-0000-000000000000',3,'" + SqlText(.Cell(i, 6).Text) + "'," & ATotal & ")"
                    CNN.Execute(mysql)
                End If

            Next
        End With


        ' The unit-project row carries schATotal, which is the sum of the sign 1, 2 and 11
        ' sections only.
        mysql = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
        mysql = mysql + "('" + ZT_PGuid + "','" + SqlText(FXMQD.GridM.Cell(1, 1).Tag) + "',1,'单位工程'," & schATotal & ")"

        CNN.Execute(mysql)


        ' The whole-project figure is read from row 1's own columns 17 and 18, not from the sums
        ' above, so it may differ from the unit-project total.
        TATotal = FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue

        mysql = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
        mysql = mysql + "('" + ZT_PGuid + "','00000000-0000-0000-0000-000000000000',1,'整体工程'," & TATotal & ")"
        CNN.Execute(mysql)
        Return True

    End Function

    ''' <summary>
    ''' Builds the resource list td_BasicListFX_Bid from three grids: materials (FCLK.GRID1, type
    ''' from GetBasictypeByCode), machinery (FJXK.GRID1, type 3) and concrete mixes (FHNTK.BG_HNT,
    ''' type 2). Each row is keyed by its column-1 tag, which gets a GUID here if empty.
    ''' </summary>
    Public Function OutBasicListFX_Bid() As Boolean

        Dim i As Integer
        Dim jj As Integer
        Dim ABasictype As Integer
        Dim mystr As String
        Dim BasicPrice As Double
        Dim mymaterid As System.Guid
        Dim mysql As String
        Dim rs As ADODB.Recordset
        Dim AA As Integer
        Dim AB As Integer
        With FCLK.GRID1
            For i = 1 To .Rows - 1
                ' A material is exported when its 用量 quantity is non-zero, when it is a
                ' provisional-price material, or when its code is C0030, C0031 or C0100 to C0106.
                ' The listed codes are written even with zero use. C0100 to C0106 are among the
                ' codes OutMachineryAnalysis_Bid breaks out.
                If (.Cell(i, GRID_COL("用量")).DoubleValue <> 0.0#) Or .Cell(i, 1).Text = "C0030" Or .Cell(i, 1).Text = "C0031" Or .Cell(i, 1).Text = "C0100" Or .Cell(i, 1).Text = "C0101" Or .Cell(i, 1).Text = "C0102" Or .Cell(i, 1).Text = "C0103" Or .Cell(i, 1).Text = "C0104" Or .Cell(i, 1).Text = "C0105" Or .Cell(i, 1).Text = "C0106" Or .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    '-----材料类型kind
                    ABasictype = GetBasictypeByCode(.Cell(i, 1).Text)
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid.ToString.ToUpper()
                    End If
                    ' blfx_Major is 1 when the 主材 column holds any text, and blfx_BasePriceTag is
                    ' 1 when 基础材料标识 holds any text. The text itself is not inspected.
                    If .Cell(i, GRID_COL("主材")).Text <> "" Then
                        AA = 1
                    Else
                        AA = 0
                    End If
                    If .Cell(i, GRID_COL("基础材料标识")).Text <> "" Then

                        AB = 1
                    Else
                        AB = 0
                    End If


                    mystr = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    mystr = mystr + ",blfx_Major,blfx_PriceHyder,blfx_Memo,blfx_BasePriceTag) values "
                    mystr = mystr + "('" + ZT_PGuid + "','" + SqlText(.Cell(i, 1).Tag) + "','" + SqlText(.Cell(i, GRID_COL("招标材料GUID")).Text) + "','" + SqlText(.Cell(i, 1).Text) + "','" + SqlText(.Cell(i, 2).Text) + "','" + SqlText(.Cell(i, 3).Text) + "','" + SqlText(.Cell(i, 4).Text) + "', " & .Cell(i, GRID_COL("用量")).DoubleValue & "," & .Cell(i, 5).DoubleValue & "," & ABasictype & "," & AA & "," & .Cell(i, 6).DoubleValue & ",'" + SqlText(.Cell(i, GRID_COL("备注")).Text) + "'," & AB & ")"
                    CNN.Execute(mystr)
                End If
            Next
        End With

        '----------施工机械台班
        With FJXK.GRID1
            For i = 1 To .Rows - 1
                ' Machines are exported with non-zero use in column 15, and J0005 and J0009 are
                ' also exported with zero use.
                If .Cell(i, 15).DoubleValue <> 0.0# Or .Cell(i, 1).Text = "J0005" Or .Cell(i, 1).Text = "J0009" Then

                    ABasictype = 3
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid.ToString.ToUpper()
                    End If
                    ' blfx_PriceHyder gets column 5 only when column 6 is non-zero, and 0
                    ' otherwise. blfx_Price comes from column 8, and blfx_BasicListID is left
                    ' empty for machines.
                    If .Cell(i, 6).DoubleValue <> 0.0# Then

                        BasicPrice = .Cell(i, 5).DoubleValue
                    Else
                        BasicPrice = 0.0#
                    End If
                    mystr = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    mystr = mystr + ",blfx_Major,blfx_PriceHyder,blfx_Memo) values "
                    mystr = mystr + "('" + ZT_PGuid + "','" + SqlText(.Cell(i, 1).Tag) + "','','" + SqlText(.Cell(i, 1).Text) + "','" + SqlText(.Cell(i, 2).Text) + "','" + SqlText(.Cell(i, 3).Text) + "','" + SqlText(.Cell(i, 4).Text) + "', " & .Cell(i, 15).DoubleValue & "," & .Cell(i, 8).DoubleValue & "," & ABasictype & ",0," & BasicPrice & ",'')"
                    CNN.Execute(mystr)
                End If
            Next
        End With

        With FHNTK.BG_HNT
            For i = 1 To .Rows - 1

                ' Concrete mixes are exported only with non-zero use in column 15. Name, spec and
                ' unit come from columns 3, 4 and 8.
                If .Cell(i, 15).DoubleValue <> 0.0# Then
                    ABasictype = 2
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid.ToString.ToUpper()
                    End If
                    ' blfx_PriceHyder takes column 9 only when column 10 is non-zero. The price
                    ' comes from column 11.
                    If .Cell(i, 10).DoubleValue <> 0.0# Then


                        BasicPrice = .Cell(i, 9).DoubleValue

                    Else
                        BasicPrice = 0.0#
                    End If
                    mystr = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    mystr = mystr + ",blfx_Major,blfx_PriceHyder) values "
                    mystr = mystr + "('" + ZT_PGuid + "','" + SqlText(.Cell(i, 1).Tag) + "','','" + SqlText(.Cell(i, 1).Text) + "','" + SqlText(.Cell(i, 3).Text) + "','" + SqlText(.Cell(i, 4).Text) + "','" + SqlText(.Cell(i, 8).Text) + "', " & .Cell(i, 15).DoubleValue & "," & .Cell(i, 11).DoubleValue & "," & ABasictype & ",0," & BasicPrice & ")"
                    CNN.Execute(mystr)

                End If
            Next

        End With
        Return True
    End Function


    ''' <summary>
    ''' Finds the scratch-grid row holding the key (section GUID, bill GUID, resource code) in
    ''' columns 1, 2 and 4, or returns -1. The loop never exits early and so would return the last
    ''' match, but OutBudgetBasicList_Bid adds a row only after a miss, so each key appears once.
    ''' </summary>
    Public Function FindBasicformGrudTemp(ByVal AMGuid As String, ByVal ABGuid As String, ByVal ABCode As String, ByVal AGridTemp As FlexCell.Grid) As Integer

        Dim i As Integer
        Dim AResult As Integer
        AResult = -1
        With AGridTemp
            For i = 1 To .Rows - 1
                If AMGuid = .Cell(i, 1).Text And ABGuid = .Cell(i, 2).Text And ABCode = .Cell(i, 4).Text Then
                    AResult = i
                End If
            Next
        End With
        Return AResult
    End Function

    ''' <summary>
    ''' Totals resource quantities per bill and writes them to td_BudgetBasicList_Bid. A scratch
    ''' FlexCell grid, with header row 0 plus one row per key, collects section GUID, bill GUID,
    ''' resource ID and code in columns 1 to 4 and the summed amount in column 5. Nothing is
    ''' inserted until the whole main grid has been scanned.
    ''' </summary>
    Public Function OutBudgetBasicList_Bid() As Boolean


        Dim AGridTemp As New FlexCell.Grid
        Dim i As Integer
        Dim mystr As String
        Dim AParentGuid As String
        Dim Abudgebasicguid As String
        Dim TContent() As String
        Dim j As Integer
        Dim ACurrIndex As Integer
        Dim ACurrRowGuid As String
        AGridTemp.Cols = 6
        AGridTemp.Rows = 1

        ACurrRowGuid = ""
        Abudgebasicguid = ""
        With FXMQD.GridM
            For i = 1 To .Rows - 1

                ' A section row only sets the current section key. Each bill below is attributed
                ' to the nearest section row above it, including sign 4 and 5 sections.
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Or .Cell(i, 21).Tag = "4" Or .Cell(i, 21).Tag = "5" Then

                    ACurrRowGuid = .Cell(i, 1).Tag
                ElseIf Not .Cell(i, 3).Text = "" And Not .Cell(i, 12).Text = "" And Not DEMC(.Cell(i, 23).Text) Then

                    ' Bill rows are those with a number and a quantity for which DEMC returns
                    ' False for column 23. Their column-1 tag is the bill key.
                    AParentGuid = .Cell(i, 1).Tag


                    ' Column 31 holds code,amount pairs. For "X1,2.5,X2,1" the loop sees X1 with
                    ' 2.5 and X2 with 1. An even field count n gives n/2 pairs, and entries with
                    ' an empty code are skipped.
                    TContent = Split(.Cell(i, 31).Text, ",")
                    For j = 0 To TContent.Length / 2 - 1

                        If Not TContent(j * 2) = "" Then

                            ACurrIndex = FindBasicformGrudTemp(ACurrRowGuid, AParentGuid, TContent(j * 2), AGridTemp)

                            ' A repeated code under the same bill adds to the stored amount. X1
                            ' with 2.5 and again with 1.5 ends at 4, giving one exported row
                            ' instead of two.
                            If ACurrIndex = -1 Then
                                AGridTemp.AddItem("", True)
                                ACurrIndex = AGridTemp.Rows - 1


                                AGridTemp.Cell(ACurrIndex, 5).Text = Val(TContent(j * 2 + 1))
                            Else


                                AGridTemp.Cell(ACurrIndex, 5).Text = AGridTemp.Cell(ACurrIndex, 5).DoubleValue + Val(TContent(j * 2 + 1))
                            End If

                            AGridTemp.Cell(ACurrIndex, 1).Text = ACurrRowGuid
                            AGridTemp.Cell(ACurrIndex, 2).Text = AParentGuid


                            ' The resource ID is the first |-separated field of
                            ' GetTenderBasicInfo(code, 0). It is looked up again on every hit,
                            ' while the key columns stay unchanged.
                            Abudgebasicguid = GetTenderBasicInfo(TContent(j * 2), 0)


                            AGridTemp.Cell(ACurrIndex, 3).Text = Abudgebasicguid.Split("|").GetValue(0)
                            AGridTemp.Cell(ACurrIndex, 4).Text = TContent(j * 2)
                        End If


                    Next

                End If
            Next
        End With

        With AGridTemp
            For i = 1 To .Rows - 1


                mystr = "INSERT INTO td_BudgetBasicList_Bid (bubl_ProjectID,bubl_ManageNodeID,bubl_BudgetNodeID,bubl_BasicListID,bubl_Amount) values "
                ' The amount is written as quoted text built from column 5's numeric value.
                mystr = mystr + "('" + ZT_PGuid + "','" + SqlText(.Cell(i, 1).Text) + "','" + SqlText(.Cell(i, 2).Text) + "','" + SqlText(.Cell(i, 3).Text) + "','" & .Cell(i, 5).DoubleValue & "')"
                CNN.Execute(mystr)
            Next
        End With
        Return True

    End Function

    ''' <summary>
    ''' Exports the quota rows of a referenced bill on behalf of a bill that borrows its unit price.
    ''' ANode is the referenced bill's node. Each direct child with a name in column 6 is written
    ''' under the borrowing bill's manage and bill IDs, with its quantity rescaled by the ratio of
    ''' the two bills' quantities.
    ''' </summary>
    Public Sub OutBudgetCalc_Bidyyqd(ByVal ABillAmount As Double, ByVal AMGuid As String, ByVal ABGuid As String, ByVal ANode As Node)

        Dim i As Integer
        Dim aauto As Integer
        Dim AA As Double
        Dim mynode As Node
        Dim mystr As String
        With FXMQD.GridM
            AA = ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue
            For i = 1 To ANode.Nodes.Count
                mynode = ANode.Nodes.Item(i)
                If Not mynode Is Nothing Then
                    aauto = mynode.AbsIndex - 1
                    If Not .Cell(aauto, 6).Text = "" Then

                        ' The QuotaID is the referenced child's own column-1 tag. Every bill that
                        ' borrows from the same source therefore exports the same QuotaIDs.
                        If .Cell(aauto, 1).Tag = "" Then
                            .Cell(aauto, 1).Tag = System.Guid.NewGuid.ToString.ToUpper()
                        End If


                        mystr = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        mystr = mystr + "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        ' Amount = child quantity × borrowing bill quantity ÷ referenced bill
                        ' quantity, rounded by Formatprice. Total = that rounded amount × child
                        ' price from column 15, rounded again. Example: child 10, borrowing 50 and
                        ' referenced 100 give amount 5, and at price 20 the total is 100.
                        mystr = mystr + "('" + ZT_PGuid + "','" + SqlText(AMGuid) + "','" + SqlText(ABGuid) + "','" + SqlText(.Cell(aauto, 1).Tag) + "','" + SqlText(.Cell(aauto, 43).Tag) + "','" + SqlText(.Cell(aauto, 5).Text) + "', '" + SqlText(.Cell(aauto, 6).Text) + "', '" + SqlText(.Cell(aauto, 10).Text) + "','" & Formatprice(.Cell(aauto, 12).DoubleValue * ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue) & "'"
                        mystr = mystr + "," & .Cell(aauto, 15).DoubleValue & "," & Formatprice(Formatprice(.Cell(aauto, 12).DoubleValue * ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue) * .Cell(aauto, 15).DoubleValue) & ",'" + SqlText(.Cell(aauto, 20).Text) + "')"
                        CNN.Execute(mystr)
                    End If
                End If
            Next

        End With

    End Sub

    '----是否暂定价项目
    Public Function OutBudgetCalc_Bid() As Boolean

        Dim i As Integer
        Dim AMGuid As String = ""
        Dim ABGuid As String = ""
        Dim mystr As String

        Dim mynode As Node
        Dim anode As Node
        ' Writes td_BudgetCalc_Bid, the quota lines behind each bill of the budget sections.
        ' Scanning from row 2 down, AMGuid tracks the current sign 1, 2 or 11 section and is
        ' cleared by sign 4 or 5 rows, so bills in those sections produce nothing. ABGuid tracks
        ' the most recent bill row.
        With FXMQD.GridM
            For i = 2 To .Rows - 1
                anode = m_Root.FindNode(i + 1)
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    AMGuid = .Cell(i, 1).Tag
                ElseIf .Cell(i, 21).Tag = "4" Or .Cell(i, 21).Tag = "5" Then
                    AMGuid = ""
                Else

                    ' Bill rows are those with a number and a quantity for which DEMC returns
                    ' False for column 23. Every such row updates ABGuid, even when nothing is
                    ' written for it.
                    If Not .Cell(i, 3).Text = "" And Not .Cell(i, 12).Text = "" And Not DEMC(.Cell(i, 23).Text) Then
                        ABGuid = .Cell(i, 1).Tag
                        ' For 引用单价 bills, the column-15 tag, as an integer, names the source bill
                        ' for GetBillyyPostion. If no node comes back, the bill writes no quota
                        ' lines.
                        If .Cell(i, 23).Text = "引用单价" And Not AMGuid = "" Then
                            mynode = GetBillyyPostion(CInt(.Cell(i, 15).Tag))
                            If Not mynode Is Nothing Then
                                OutBudgetCalc_Bidyyqd(.Cell(i, 12).DoubleValue, AMGuid, ABGuid, mynode)
                            End If
                        ElseIf anode.Nodes.Count = 0 And Not .Cell(i, 23).Text = "暂定价项目" And Not AMGuid = "" Then
                            ' A childless bill that is not a provisional-price item is exported as
                            ' its own single quota line. Its QuotaID lives in the column-29 tag,
                            ' apart from the column-1 tag that is already the bill's ID.
                            If .Cell(i, 29).Tag = "" Then
                                .Cell(i, 29).Tag = System.Guid.NewGuid.ToString.ToUpper()
                            End If


                            mystr = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                            mystr = mystr + "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                            mystr = mystr + "('" + ZT_PGuid + "','" + SqlText(AMGuid) + "','" + SqlText(ABGuid) + "','" + SqlText(.Cell(i, 29).Tag) + "','" + SqlText(.Cell(i, 43).Tag) + "','" + SqlText(.Cell(i, 5).Text) + "', '" + SqlText(.Cell(i, 6).Text) + "', '" + SqlText(.Cell(i, 10).Text) + "','" & SqlText(.Cell(i, 12).Text) & "'"
                            mystr = mystr + "," & .Cell(i, 15).DoubleValue & "," & .Cell(i, 17).DoubleValue & ",'" + SqlText(.Cell(i, 20).Text) + "')"
                            CNN.Execute(mystr)
                        End If
                    ElseIf Not .Cell(anode.Parent.AbsIndex - 1, 3).Text = "" And Not .Cell(anode.Parent.AbsIndex - 1, 12).Text = "" And Not DEMC(.Cell(anode.Parent.AbsIndex - 1, 23).Text) And Not .Cell(i, 12).Text = "" AndAlso Not AMGuid = "" Then
                        ' Otherwise, a row whose parent row is a bill and which has a quantity is
                        ' a quota line of that bill. It is keyed by its own column-1 tag and
                        ' attached to ABGuid, the last bill seen. Its amount is column 12's text,
                        ' its price column 15 and its total column 17.
                        If .Cell(i, 1).Tag = "" Then
                            .Cell(i, 1).Tag = System.Guid.NewGuid.ToString.ToUpper()
                        End If


                        mystr = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        mystr = mystr + "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        mystr = mystr + "('" + ZT_PGuid + "','" + SqlText(AMGuid) + "','" + SqlText(ABGuid) + "','" + SqlText(.Cell(i, 1).Tag) + "','" + SqlText(.Cell(i, 43).Tag) + "','" + SqlText(.Cell(i, 5).Text) + "', '" + SqlText(.Cell(i, 6).Text) + "', '" + SqlText(.Cell(i, 10).Text) + "','" & SqlText(.Cell(i, 12).Text) & "'"
                        mystr = mystr + "," & .Cell(i, 15).DoubleValue & "," & .Cell(i, 17).DoubleValue & ",'" + SqlText(.Cell(i, 20).Text) + "')"
                        CNN.Execute(mystr)
                    End If

                End If
            Next

        End With
        Return True

    End Function

    ''' <summary>
    ''' Builds a dash-joined path of column-3 numbers from Anode up through its ancestors. It stops
    ''' at the first node whose level tag is 1 or less, and that node is left out. Example: a
    ''' level-3 row numbered 2 under a level-2 row numbered 1 gives "1-2".
    ''' </summary>
    Public Function GetIdx(ByVal Anode As Node) As String
        Dim mynode As Node
        mynode = Anode
        GetIdx = ""
        While Not mynode Is Nothing And Val(FXMQD.GridM.Cell(mynode.AbsIndex - 1, 5).Tag) > 1
            If GetIdx = "" Then
                GetIdx = FXMQD.GridM.Cell(mynode.AbsIndex - 1, 3).Text
            Else
                GetIdx = FXMQD.GridM.Cell(mynode.AbsIndex - 1, 3).Text + "-" + GetIdx
            End If
            mynode = mynode.Parent

        End While

    End Function
    ''' <summary>
    ''' Shows one message box per direct child of ANode with the child's row index, its column-6
    ''' name and its parent's name. Nothing is written to the database.
    ''' </summary>
    Public Sub OutPriceAnalysis_Bidde(ByVal ANode As Node)
        Dim mynode As Node

        Dim j, aauto As Integer
        For j = 1 To ANode.Nodes.Count
            mynode = ANode.Nodes.Item(j)
            If Not mynode Is Nothing Then
                aauto = mynode.AbsIndex - 1

                MsgBox(aauto & "|" & FXMQD.GridM.Cell(aauto, 6).Text & "|" & FXMQD.GridM.Cell(mynode.Parent.AbsIndex - 1, 6).Text)
            End If
        Next
    End Sub
    '-----定额保护
    Public Function OutPriceAnalysis_Bid() As Boolean

        Dim i, j, l, fflag As Integer
        Dim mystr As String
        Dim mybasicinfo As String
        Dim mymacGuid, mystrguid, bneed As String
        Dim Aamount, tongsuan_result As Double
        Dim schcompamount As String
        Dim ABasicarr() As String
        Dim mymacarr() As String
        Dim ATarArr() As String
        Dim ACostArr() As String
        Dim mymacGuid1 As System.Guid
        Dim AMGuid As String = ""
        Dim AGGuid As String = ""
        Dim ADGuid As String = ""
        Dim zjf As String
        Dim zjfidx As String
        Dim mynode As Node
        Dim mynode1 As Node
        Dim tttt As Double
        tttt = GetPValuebyCode("JDXS")
        ' Writes td_PriceAnalysis_Bid, the unit-price breakdown of each quota row in a sign 1, 2
        ' or 11 section: one row per resource in column 41, then ten fixed summary rows. fflag
        ' restarts at 1 for each quota and numbers rows through GetTreedxIndex("", fflag). A quota
        ' with two written resources gets items 1 and 2, then summaries 3 to 12.
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                ATarArr = Split(.Cell(i, 26).Text, ",")
                mynode = m_Root.FindNode(i + 1)
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    AMGuid = .Cell(i, 1).Tag
                ElseIf .Cell(i, 21).Tag = "4" Or .Cell(i, 21).Tag = "5" Then
                    AMGuid = ""
                ElseIf DEMC(.Cell(i, 23).Text) And Not AMGuid = "" Then
                    fflag = 1
                    ' The quota's own column-1 tag is used both as pran_BudgetNodeID and as
                    ' pran_QuotaID for all of its rows.
                    ADGuid = .Cell(i, 1).Tag
                    bneed = .Cell(i, 41).Text
                    If .Cell(i, 12).DoubleValue = 0.0# Then
                        schcompamount = CStr(1)
                    Else
                        schcompamount = CStr(.Cell(i, 12).DoubleValue)
                    End If
                    ' Column 25 supplies the rates: fields 0 to 3 feed the measures, indirect,
                    ' profit and tax rows. Column 27 supplies bases and totals, indexed up to
                    ' field 32. If either list is too short, indexing throws and the export aborts
                    ' through Button_Click's handler.
                    ATarArr = Split(.Cell(i, 25).Text, ",")
                    '----机械台班
                    If Not bneed = "" Then
                        ' Column 41 holds code,factor,factor triples. A triple is written only
                        ' when its code is non-empty and its second field is non-zero.
                        For j = 0 To bneed.Split(",").Length / 3 - 1
                            If bneed.Split(",").GetValue(j * 3) <> "" And Not Val(bneed.Split(",").GetValue(j * 3 + 1)) = 0 Then
                                mybasicinfo = GetTenderBasicInfo(bneed.Split(",").GetValue(j * 3), 1)

                                ' Fields 0, 2, 3 and 4 of GetTenderBasicInfo(code, 1), split on |,
                                ' supply the list ID, name, unit and price. The base total is
                                ' price × second field × third field.
                                tongsuan_result = Val(mybasicinfo.Split("|").GetValue(4)) * Val(bneed.Split(",").GetValue(j * 3 + 1))
                                Aamount = tongsuan_result * Val(bneed.Split(",").GetValue(j * 3 + 2))
                                Dim schprice As Double
                                Dim tongsuan_hyder As Double
                                Dim dreff As Integer
                                ' The value DM.gljfl returns for the code picks how the triple is
                                ' expressed below.
                                dreff = DM.gljfl(bneed.Split(",").GetValue(j * 3))
                                Select Case dreff
                                    ' For categories 11, 21, 22, 23, 31, 32, 33 and 35, the total
                                    ' is divided by 100, the price shows the third field and the
                                    ' quantity the second. Otherwise the price is the resource
                                    ' price and the quantity is the product of both fields.
                                    ' Example: price 5 with fields 2 and 3 gives 6, 5 and 30
                                    ' normally, or 2, 3 and 0.3 in those categories.
                                    Case "11", "21", "22", "23", "31", "32", "33", "35"
                                        Aamount = Aamount / 100
                                        schprice = Val(bneed.Split(",").GetValue(j * 3 + 2))
                                        tongsuan_hyder = Val(bneed.Split(",").GetValue(j * 3 + 1))
                                    Case Else
                                        schprice = mybasicinfo.Split("|").GetValue(4)
                                        tongsuan_hyder = Val(bneed.Split(",").GetValue(j * 3 + 1)) * Val(bneed.Split(",").GetValue(j * 3 + 2))
                                End Select


                                Dim schtotal As String
                                schtotal = CStr(Aamount)

                                mystr = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                                mystr = mystr + ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                                mystr = mystr + "('" + ZT_PGuid + "','" + SqlText(AMGuid) + "','" + SqlText(ADGuid) + "','" + SqlText(.Cell(i, 1).Tag) + "'"
                                mystr = mystr + ",'" & SqlText(mybasicinfo.Split("|").GetValue(0)) & "','" & GetTreedxIndex("", fflag) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                                mystr = mystr + ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','" & SqlText(mybasicinfo.Split("|").GetValue(2)) & "','" & SqlText(mybasicinfo.Split("|").GetValue(3)) & "','" & tongsuan_hyder & "'"
                                mystr = mystr + ",'" & schprice & "'," & schtotal & ""
                                ' pran_CostType for resource rows is the resource's basic type
                                ' from GetBasictypeByCode, while summary rows use the fixed codes
                                ' below.
                                mystr = mystr + ",2," & GetBasictypeByCode(bneed.Split(",").GetValue(j * 3)) & " ,'" & SqlText(.Cell(i, 20).Text) & "')"
                                CNN.Execute(mystr)
                                fflag = fflag + 1
                            End If

                        Next
                    End If


                    '------人工费小计  直接工程费
                    ACostArr = Split(.Cell(i, 27).Text, ",")
                    ' Every summary row gets a fresh GUID as BasicListFXID, Type 2 and a fixed
                    ' CostType. The codes are 4 direct subtotal, 5 measures, 7 indirect, 8 profit,
                    ' 12 labour difference, 9 material difference, 11 machinery difference, 10
                    ' tax, 999 sum and 13 unit price.
                    mystr = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    mystr = mystr + ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    mystr = mystr + "('" + ZT_PGuid + "','" + SqlText(AMGuid) + "','" + SqlText(ADGuid) + "','" + SqlText(.Cell(i, 1).Tag) + "'"
                    mystr = mystr + ",'" + System.Guid.NewGuid.ToString.ToUpper + "','" + GetTreedxIndex("", fflag) + "', '" + SqlText(.Cell(i, 43).Tag) + "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    mystr = mystr + ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','" & "直接工程费小计" & "','" & "元" & "'" & ",''"
                    ' The direct-cost subtotal takes its total from field 3 of column 27 and
                    ' leaves amount and price empty.
                    mystr = mystr + ",''," & Val(ACostArr(3))
                    mystr = mystr + ",2,4 ,'')"
                    CNN.Execute(mystr)
                    fflag = fflag + 1
                    '------措施费
                    mystr = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    mystr = mystr + ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    mystr = mystr + "('" + ZT_PGuid + "','" + SqlText(AMGuid) + "','" + SqlText(ADGuid) + "','" + SqlText(.Cell(i, 1).Tag) + "'"
                    mystr = mystr + ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", fflag) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    ' Rate rows put the column-25 percentage with % appended in MacAmount, the
                    ' base in MacPrice and the result in MacTotal. The measures base is field 3,
                    ' the same value as the direct subtotal.
                    mystr = mystr + ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','" & "措施费" & "','" & "元" & "','" & SqlText(ATarArr(0)) & "%'"
                    mystr = mystr + ",'" & Val(ACostArr(3)) & "'," & Val(ACostArr(5))
                    mystr = mystr + ",2,5 ,'')"
                    CNN.Execute(mystr)
                    fflag = fflag + 1

                    '------间接费
                    mystr = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    mystr = mystr + ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    mystr = mystr + "('" + ZT_PGuid + "','" + SqlText(AMGuid) + "','" + SqlText(ADGuid) + "','" + SqlText(.Cell(i, 1).Tag) + "'"
                    mystr = mystr + ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", fflag) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    mystr = mystr + ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','" & "间接费" & "','" & "元" & "','" & SqlText(ATarArr(1)) & "%'"
                    mystr = mystr + ",'" & Val(ACostArr(6)) & "'," & Val(ACostArr(7))
                    mystr = mystr + ",2,7 ,'')"
                    CNN.Execute(mystr)
                    fflag = fflag + 1
                    '------企业利润
                    mystr = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    mystr = mystr + ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    mystr = mystr + "('" + ZT_PGuid + "','" + SqlText(AMGuid) + "','" + SqlText(ADGuid) + "','" + SqlText(.Cell(i, 1).Tag) + "'"
                    mystr = mystr + ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", fflag) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    mystr = mystr + ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','" & "利润" & "','" & "元" & "','" & SqlText(ATarArr(2)) & "%'"
                    mystr = mystr + ",'" & Val(ACostArr(8)) & "'," & Val(ACostArr(9))
                    mystr = mystr + ",2,8 ,'')"
                    CNN.Execute(mystr)
                    fflag = fflag + 1
                    '------人工补差
                    mystr = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    mystr = mystr + ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    mystr = mystr + "('" + ZT_PGuid + "','" + SqlText(AMGuid) + "','" + SqlText(ADGuid) + "','" + SqlText(.Cell(i, 1).Tag) + "'"
                    mystr = mystr + ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", fflag) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    mystr = mystr + ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','" & "人工补差" & "','" & "元" & "'" & ",''"
                    ' The three price-difference rows carry only a total, taken from fields 29, 10
                    ' and 15 of column 27.
                    mystr = mystr + ",''," & Val(ACostArr(29))
                    mystr = mystr + ",2,12 ,'')"
                    CNN.Execute(mystr)
                    fflag = fflag + 1
                    '-----材料补差
                    mystr = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    mystr = mystr + ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    mystr = mystr + "('" + ZT_PGuid + "','" + SqlText(AMGuid) + "','" + SqlText(ADGuid) + "','" + SqlText(.Cell(i, 1).Tag) + "'"
                    mystr = mystr + ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", fflag) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    mystr = mystr + ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','" & "材料补差" & "','" & "元" & "'" & ",''"
                    mystr = mystr + ",''," & Val(ACostArr(10))
                    mystr = mystr + ",2,9 ,'')"
                    CNN.Execute(mystr)
                    fflag = fflag + 1

                    '-----机械补差
                    mystr = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    mystr = mystr + ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    mystr = mystr + "('" + ZT_PGuid + "','" + SqlText(AMGuid) + "','" + SqlText(ADGuid) + "','" + SqlText(.Cell(i, 1).Tag) + "'"
                    mystr = mystr + ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", fflag) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    mystr = mystr + ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','" & "机械补差" & "','" & "元" & "'" & ",''"
                    mystr = mystr + ",''," & Val(ACostArr(15))
                    mystr = mystr + ",2,11 ,'')"
                    CNN.Execute(mystr)
                    fflag = fflag + 1
                    '---税金
                    mystr = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    mystr = mystr + ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    mystr = mystr + "('" + ZT_PGuid + "','" + SqlText(AMGuid) + "','" + SqlText(ADGuid) + "','" + SqlText(.Cell(i, 1).Tag) + "'"
                    mystr = mystr + ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", fflag) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    mystr = mystr + ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','" & "税金" & "','" & "元" & "','" & SqlText(ATarArr(3)) & "%'"
                    mystr = mystr + ",'" & Val(ACostArr(11)) & "'," & Val(ACostArr(12))
                    mystr = mystr + ",2,10 ,'')"
                    CNN.Execute(mystr)
                    fflag = fflag + 1
                    '----合计
                    mystr = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    mystr = mystr + ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    mystr = mystr + "('" + ZT_PGuid + "','" + SqlText(AMGuid) + "','" + SqlText(ADGuid) + "','" + SqlText(.Cell(i, 1).Tag) + "'"
                    mystr = mystr + ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", fflag) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    mystr = mystr + ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','合计" & "','" & "元" & "'" & ",''"
                    ' The sum row reads field 19 and the unit-price row field 32. Both leave
                    ' amount and price empty.
                    mystr = mystr + ",''," & Val(ACostArr(19))
                    mystr = mystr + ",2,999,'')"
                    CNN.Execute(mystr)
                    fflag = fflag + 1
                    '------总价
                    mystr = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    mystr = mystr + ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    mystr = mystr + "('" + ZT_PGuid + "','" + SqlText(AMGuid) + "','" + SqlText(ADGuid) + "','" + SqlText(.Cell(i, 1).Tag) + "'"
                    mystr = mystr + ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", fflag) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    mystr = mystr + ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','单价" & "','" & "元" & "'" & ",''"
                    mystr = mystr + ",''," & Val(ACostArr(32))
                    mystr = mystr + ",2,13,'')"
                    CNN.Execute(mystr)
                    fflag = fflag + 1
                End If
            Next
        End With
        Return True

    End Function

    '-------工料机分析表------
    Public Function GetBasicPrice(ByVal Acode As String) As String
        Dim i As Integer
        ' Looks up a material code in FCLK.GRID1 and returns "price|category|column 6", e.g.
        ' "12.5|砂|11". An unknown code returns "|", which splits into two empty fields. Callers
        ' read field 2 only after a category match, which an empty category never gives.
        With FCLK.GRID1
            For i = 1 To .Rows - 1
                If .Cell(i, 1).Text = Acode Then
                    GetBasicPrice = .Cell(i, 5).Text + "|" + .Cell(i, GRID_COL("材料分类")).Text + "|" + .Cell(i, 6).Text
                    Exit Function
                End If
            Next
        End With
        GetBasicPrice = "|"
    End Function


    ''' <summary>
    ''' Writes one td_ConcreteAnalysis_Bid row per mix in FHNTK.BG_HNT that has a non-zero column 15
    ''' and a recipe in column 12. The recipe is read as code,quantity,factor triples. Each code's
    ''' material category picks one of six four-slot groups in matarr, in the INSERT's column order:
    ''' cement, sand, stone, water, fly ash and admixture.
    ''' </summary>
    Public Function OutConcreteAnalysis_Bid() As Boolean


        Dim i, j, flag As Integer
        Dim myidx As Integer = 1
        Dim mymaterialGuid As ArrayList
        Dim mystr, mymaterialid, mystrguid As String

        Dim tongsuan_result As Double
        Dim bneed, mymacGuid As String
        Dim mystrarr() As String
        Dim ABasicinforarr() As String
        Dim matarr(24) As String
        Dim mymacGuid1 As System.Guid

        With FHNTK.BG_HNT
            For i = 1 To .Rows - 1

                If Not .Cell(i, 15).DoubleValue = 0.0# And Not .Cell(i, 12).Text = "" Then
                    ' Slots start at "0" so that a category missing from the recipe exports as
                    ' zero amounts, prices and totals.
                    For j = 0 To 23
                        matarr(j) = "0"
                    Next


                    bneed = .Cell(i, 12).Text

                    mystrarr = Split(bneed, ",")
                    For j = 0 To mystrarr.Length / 3 - 1
                        If Not mystrarr(j * 3) = "" Then

                            ABasicinforarr = Split(GetBasicPrice(mystrarr(j * 3)), "|")

                            ' Only the listed categories are kept. A later ingredient of the same
                            ' category overwrites the earlier one instead of adding to it.
                            Select Case ABasicinforarr(1)
                                Case "水泥"
                                    ' Each group holds amount = FormatAmount(quantity × factor),
                                    ' price from the material grid, total = Formatprice(price ×
                                    ' amount), and the material's column 6. Example: quantity 300,
                                    ' factor 1.05 and price 0.5 give FormatAmount(315) and a total
                                    ' near 157.5.
                                    matarr(0) = FormatAmount(mystrarr(j * 3 + 1) * Val(mystrarr(j * 3 + 2)))
                                    matarr(1) = Val(ABasicinforarr(0))
                                    matarr(2) = Formatprice(Val(ABasicinforarr(0)) * Val(matarr(0)))
                                    matarr(3) = Val(ABasicinforarr(2))
                                Case "砂"
                                    matarr(4) = FormatAmount(mystrarr(j * 3 + 1) * Val(mystrarr(j * 3 + 2)))
                                    matarr(5) = Val(ABasicinforarr(0))
                                    matarr(6) = Formatprice(Val(ABasicinforarr(0)) * Val(matarr(4)))
                                    matarr(7) = Val(ABasicinforarr(2))
                                Case "碎石", "卵石", "石子"
                                    matarr(8) = FormatAmount(mystrarr(j * 3 + 1) * Val(mystrarr(j * 3 + 2)))
                                    matarr(9) = Val(ABasicinforarr(0))
                                    matarr(10) = Formatprice(Val(ABasicinforarr(0)) * Val(matarr(8)))
                                    matarr(11) = Val(ABasicinforarr(2))
                                Case "水"
                                    matarr(12) = FormatAmount(mystrarr(j * 3 + 1) * Val(mystrarr(j * 3 + 2)))
                                    matarr(13) = Val(ABasicinforarr(0))
                                    matarr(14) = Formatprice(Val(ABasicinforarr(0)) * Val(matarr(12)))
                                    matarr(15) = Val(ABasicinforarr(2))

                                Case "粉煤灰"
                                    matarr(16) = FormatAmount(mystrarr(j * 3 + 1) * Val(mystrarr(j * 3 + 2)))
                                    matarr(17) = Val(ABasicinforarr(0))
                                    matarr(18) = Formatprice(Val(ABasicinforarr(0)) * Val(matarr(16)))
                                    matarr(19) = Val(ABasicinforarr(2))

                                Case "外加剂"
                                    matarr(20) = FormatAmount(mystrarr(j * 3 + 1) * Val(mystrarr(j * 3 + 2)))
                                    matarr(21) = Val(ABasicinforarr(0))
                                    matarr(22) = Formatprice(Val(ABasicinforarr(0)) * Val(matarr(20)))
                                    matarr(23) = Val(ABasicinforarr(2))


                            End Select
                        End If
                    Next
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid.ToString.ToUpper()
                    End If


                    mystr = "INSERT INTO td_ConcreteAnalysis_Bid (coan_ProjectID,coan_ConcreteID,coan_Idx,coan_Code,coan_Name,coan_Spec,coan_Unit,coan_Grade,coan_Price"
                    mystr = mystr + ",coan_SNAmount,coan_SNPrice,coan_SNTotal,Coan_SNBCPrice,coan_ShaAmount,coan_ShaPrice,coan_ShaTotal,Coan_ShaBCPrice,coan_ShiAmount,coan_ShiPrice,coan_ShiTotal,Coan_ShiBCPrice"
                    mystr = mystr + ",coan_ShuiAmount,coan_ShuiPrice,coan_ShuiTotal,Coan_ShuiBCPrice,coan_FMHAmount,coan_FMHPrice,coan_FMHTotal,Coan_FMHBCPrice,coan_WJJAmount,coan_WJJPrice,coan_WJJTotal"
                    mystr = mystr + ",Coan_WJJBCPrice,coan_CLJC,coan_SHB) values "
                    ' myidx counts only the rows actually written, so coan_Idx runs 1, 2, 3
                    ' without gaps.
                    mystr = mystr + "('" + ZT_PGuid + "','" + SqlText(.Cell(i, 1).Tag) + "','" + CStr(myidx) + "','" + SqlText(.Cell(i, 1).Text) + "'"
                    ' Amount slots are inserted quoted while price, total and difference slots go
                    ' in bare. Name is columns 3 and 4 joined, and coan_CLJC comes from column 10.
                    mystr = mystr + ",'" & SqlText(.Cell(i, 3).Text & .Cell(i, 4).Text) & "','" & SqlText(.Cell(i, 5).Text) & "', '" & SqlText(.Cell(i, 8).Text) & "','" & SqlText(.Cell(i, 6).Text) & "'," & .Cell(i, 9).DoubleValue & ",'" & matarr(0) & "'," & matarr(1) & "," & matarr(2) & "," & matarr(3) & ",'" & matarr(4) & "'," & matarr(5) & "," & matarr(6) & "," & matarr(7) & ",'" & matarr(8) & "'," & matarr(9) & "," & matarr(10) & "," & matarr(11) & ",'" & matarr(12) & "'," & matarr(13) & "," & matarr(14) & "," & matarr(15) & ",'" & matarr(16) & "'," & matarr(17) & "," & matarr(18) & "," & matarr(19) & ",'" & matarr(20) & "'," & matarr(21) & "," & matarr(22) & "," & matarr(23) & "," & .Cell(i, 10).DoubleValue & ",'" & .Cell(i, 7).Text & "')"


                    CNN.Execute(mystr)

                    myidx = myidx + 1

                End If
            Next
        End With


        Return True
    End Function
    '-------机械台班表-------
    Public Function OutMachineryAnalysis_Bid() As Boolean


        Dim i, j, flag As Integer
        Dim myidx As Integer = 1
        Dim mymaterialGuid As ArrayList
        Dim mystr, mymaterialid, mystrguid As String

        Dim tongsuan_result As Double
        Dim bneed, mymacGuid As String
        Dim mystrarr() As String
        Dim ABasicinforarr() As String
        Dim matarr(24) As String
        Dim mymacGuid1 As System.Guid

        ' Writes one td_MachineryAnalysis_Bid row per machine in FJXK.GRID1 with a non-zero column
        ' 15 and a composition in column 12. Eight codes are kept, each in a fixed matarr triple:
        ' C0002 to RG, C0100 to QY, C0101 to CY, C0102 to Dian, C0103 to Feng, C0104 to Shui,
        ' C0106 to MC and C0105 to Mei.
        With FJXK.GRID1
            For i = 1 To .Rows - 1

                If Not .Cell(i, 15).DoubleValue = 0.0# And Not .Cell(i, 12).Text = "" Then
                    For j = 0 To 23
                        matarr(j) = "0"
                    Next


                    bneed = .Cell(i, 12).Text

                    mystrarr = Split(bneed, ",")
                    ' The composition is read as code,amount pairs, not triples as in the concrete
                    ' recipe. "C0002,1.5" with a material price of 40 gives 1.5, 40 and 60,
                    ' unrounded.
                    For j = 0 To mystrarr.Length / 2 - 1
                        If Not mystrarr(j * 2) = "" Then

                            ABasicinforarr = Split(GetBasicPrice(mystrarr(j * 2)), "|")

                            Select Case mystrarr(j * 2)
                                Case "C0002"
                                    matarr(0) = Val(mystrarr(j * 2 + 1))
                                    matarr(1) = Val(ABasicinforarr(0))
                                    matarr(2) = Val(ABasicinforarr(0)) * Val(mystrarr(j * 2 + 1))

                                Case "C0100"
                                    matarr(3) = Val(mystrarr(j * 2 + 1))
                                    matarr(4) = Val(ABasicinforarr(0))
                                    matarr(5) = Val(ABasicinforarr(0)) * Val(mystrarr(j * 2 + 1))
                                Case "C0101"

                                    matarr(6) = Val(mystrarr(j * 2 + 1))
                                    matarr(7) = Val(ABasicinforarr(0))
                                    matarr(8) = Val(ABasicinforarr(0)) * Val(mystrarr(j * 2 + 1))
                                Case "C0102"
                                    matarr(9) = Val(mystrarr(j * 2 + 1))
                                    matarr(10) = Val(ABasicinforarr(0))
                                    matarr(11) = Val(ABasicinforarr(0)) * Val(mystrarr(j * 2 + 1))

                                Case "C0103"
                                    matarr(12) = Val(mystrarr(j * 2 + 1))
                                    matarr(13) = Val(ABasicinforarr(0))
                                    matarr(14) = Val(ABasicinforarr(0)) * Val(mystrarr(j * 2 + 1))
                                Case "C0104"
                                    matarr(15) = Val(mystrarr(j * 2 + 1))
                                    matarr(16) = Val(ABasicinforarr(0))
                                    matarr(17) = Val(ABasicinforarr(0)) * Val(mystrarr(j * 2 + 1))
                                Case "C0106"
                                    matarr(18) = Val(mystrarr(j * 2 + 1))
                                    matarr(19) = Val(ABasicinforarr(0))
                                    matarr(20) = Val(ABasicinforarr(0)) * Val(mystrarr(j * 2 + 1))
                                Case "C0105"
                                    matarr(21) = Val(mystrarr(j * 2 + 1))
                                    matarr(22) = Val(ABasicinforarr(0))
                                    matarr(23) = Val(ABasicinforarr(0)) * Val(mystrarr(j * 2 + 1))
                            End Select
                        End If
                    Next
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid.ToString.ToUpper()
                    End If


                    mystr = "INSERT INTO td_MachineryAnalysis_Bid(maan_ProjectID,maan_MachineryID,maan_Idx,maan_Code,maan_Name,maan_Spec,maan_Unit,maan_Price,maan_FirPrice,maan_SecPrice"
                    mystr = mystr + ",maan_RGAmount,maan_RGPrice,maan_RGTotal,maan_QYAmount,maan_QYPrice,maan_QYTotal,maan_CYAmount,maan_CYPrice"
                    mystr = mystr + ",maan_CYTotal,maan_DianAmount,maan_DianPrice,maan_DianTotal,maan_FengAmount,maan_FengPrice,maan_FengTotal,maan_ShuiAmount"
                    mystr = mystr + ",maan_ShuiPrice,maan_ShuiTotal,maan_MCAmount,maan_MCPrice,maan_MCTotal,maan_MeiAmount,maan_MeiPrice,maan_MeiTotal,maan_JXJC) values "
                    ' Price, first price and second price come from columns 5, 9 and 10. myidx
                    ' counts written rows from 1.
                    mystr = mystr + "('" + ZT_PGuid + "','" + SqlText(.Cell(i, 1).Tag) + "'," & myidx & ",'" & SqlText(.Cell(i, 1).Text) & "','" + SqlText(.Cell(i, 2).Text) + "','" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "'," & .Cell(i, 5).DoubleValue & "," & .Cell(i, 9).DoubleValue & "," & .Cell(i, 10).DoubleValue
                    mystr = mystr + ",'" & matarr(0) & "'," & matarr(1) & "," & matarr(2)
                    mystr = mystr + ",'" & matarr(3) & "'," & matarr(4) & "," & matarr(5)
                    mystr = mystr + ",'" & matarr(6) & "'," & matarr(7) & "," & matarr(8)
                    mystr = mystr + ",'" & matarr(9) & "'," & matarr(10) & "," & matarr(11)
                    mystr = mystr + ",'" & matarr(12) & "'," & matarr(13) & "," & matarr(14)
                    mystr = mystr + ",'" & matarr(15) & "'," & matarr(16) & "," & matarr(17)
                    mystr = mystr + ",'" & matarr(18) & "'," & matarr(19) & "," & matarr(20)
                    mystr = mystr + ",'" & matarr(21) & "'," & matarr(22) & "," & matarr(23)
                    ' maan_JXJC takes column 6. Amount slots are quoted, and price and total slots
                    ' go in bare.
                    mystr = mystr + "," & .Cell(i, 6).DoubleValue & ")"


                    CNN.Execute(mystr)

                    myidx = myidx + 1

                End If
            Next
        End With

        Return True
    End Function

    ''' <summary>
    ''' Writes a single tax row (税金) to td_OtherCost_Bid under the all-zero GUID for both manage
    ''' node and ID. GetValueListEx fills five values, but only the fifth, schgglb, is used, as both
    ''' the formula and the total text. It stays "0" if the call leaves it unchanged, and the
    ''' IdxCode is the literal ' 005' with its leading space.
    ''' </summary>
    Public Function OutOtherCost() As Boolean


        Dim A1 As String = ""
        Dim A2 As String = ""
        Dim A3 As String = ""
        Dim A4 As String = ""
        Dim schgglb As String = "0"
        Dim mygzg As String = "00000000-0000-0000-0000-000000000000"
        Dim mystr As String

        GetValueListEx(A1, A2, A3, A4, schgglb)
        mystr = "INSERT INTO  td_OtherCost_Bid (otco_ProjectID,otco_ManageNodeID,otco_OtherCostID,otco_IdxCode,otco_Idx,otco_Name,otco_CostType,otco_Formula,otco_Total) values ("
        mystr = mystr + "'" + ZT_PGuid + "','" + mygzg + "','" + mygzg + "'"
        mystr = mystr + ",' 005', 1,'税金'"
        mystr = mystr + ",'5','" + SqlText(schgglb) + "','" + SqlText(schgglb) + "')"
        CNN.Execute(mystr)
        Return True
    End Function

End Class
