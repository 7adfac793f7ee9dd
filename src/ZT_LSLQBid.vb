' Exports the current project into a copy of a template database and saves that copy at the path
' the user chose. Button_Click drives the export: it copies the template to a temporary file,
' connects, then calls the Out* methods in a fixed order. Most of those methods walk a FlexCell
' grid and issue one INSERT per qualifying row through CNN. FXMQD.GridM holds the bill tree, while
' FCLK.GRID1, FJXK.GRID1 and FHNTK.BG_HNT hold the resource rows. Every inserted row carries
' ZT_PGuid as its project key, and GUIDs one method writes into empty grid Tags are read back by
' later methods as foreign keys, so the call order matters. Grid text is escaped with SqlText
' before being quoted, and mysuccess records whether a step reported failure.
Imports ADODB

Public Class ZT_LSLQBid
    ''' <summary>
    ''' Reset to True at the start of each export. In this class only OutBidInfo sets it to False,
    ''' and Button_Click reads it only after every step and the final copy have run.
    ''' </summary>
    Dim mysuccess As Boolean
    Dim myDataAdapter As System.Data.OleDb.OleDbDataAdapter
    Dim myDataSet As DataSet
    Dim intTopRow As Integer
    Dim intCurrentCol As Integer

    '将文本写入SQL字符串常量时转义单引号
    Private Shared Function SqlText(ByVal Value As String) As String
        ' Doubling each quote keeps it inside the literal: a'b becomes a''b, which the SQL parser
        ' reads back as a'b. Only quotes are handled, so any value spliced in without quotes must
        ' already be numeric.
        Return Replace(Value, "'", "''")
    End Function

    '查找出招标对应清单格的Position
    Function GetPositionBySign(ByVal Asign As String) As Integer

        Dim B As FlexCell.Grid
        B = FXMQD.GridM
        ' Scans every grid row from row 0 and compares column 21's Tag with the sign. Callers pass
        ' integers, which arrive here as text, so GetPositionBySign(11) matches a Tag of "11". The
        ' first match wins, and -1 tells the caller that no row carries that sign.
        For Position As Integer = 0 To B.Rows - 1
            If B.Cell(Position, 21).Tag = Asign Then
                GetPositionBySign = Position
                Exit Function
            End If
        Next

        B = Nothing
        GetPositionBySign = -1


    End Function

    Public Sub Button_Click()
        Dim AGridM As FlexCell.Grid
        Dim intRow As Integer
        Dim Anode As Node
        Dim Pos As Integer
        Dim SavePath As String

        SavePath = Tenderfrm.TextBox1.Text

        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        ' A blank path stops the export before anything is copied or connected, and focus goes
        ' back to the path box.
        If Trim(SavePath) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        Jllevel()
        ' The project ID is generated only when empty, so a value already held is reused. Every
        ' INSERT below writes it as the project key.
        If ZT_PGuid = "" Then
            ZT_PGuid = System.Guid.NewGuid().ToString.ToUpper
        End If
        mysuccess = True



        initPath()

        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        '拷贝.mdb文件
        FileCopy(ZT_MbPath, ZT_TempPath)
        '链接数据库
        connectdatebase()
        ' Only the steps inside this block get cleanup on failure. Any exception closes the
        ' connection, deletes the temporary copy and is rethrown, so the save path is untouched
        ' and neither closing message appears.
        Try

        '输出项目信息表
        Tenderfrm.Label2.Text = "正在导出项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 15
        ' Project and version rows are written first. CLCXJS.Jsdjhejzj, CompelseBasic and
        ' CLSJCL.qddjfxb then run before any tree data is exported.
        OutProject()
        OutVerInfo()
        CLCXJS.Jsdjhejzj()
        CompelseBasic()
        CLSJCL.qddjfxb()

        ' OutManageNode fills empty column-1 Tags on rows signed 1, 2 or 11. OutBudgetNode,
        ' OutCostSum, OutBudgetBasicList_Bid, OutBudgetCalc_Bid and OutPriceAnalysis_Bid read
        ' those Tags as the manage-node ID, so moving this call later would leave those rows with
        ' empty IDs.
        OutManageNode()

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."

        ' Signs 1, 2 and 11 each go through OutBudgetNode, sign 4 through OutMeasuresNode and sign
        ' 5 through OutOtherNode. A sign with no row in the grid is skipped without error.
        Pos = GetPositionBySign(1)
        If Pos <> -1 Then
            OutBudgetNode(Pos)

        End If

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 20
        Pos = GetPositionBySign(2)
        If Pos <> -1 Then
            OutBudgetNode(Pos)

        End If

        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 25
        Pos = GetPositionBySign(11)
        If Pos <> -1 Then
            OutBudgetNode(Pos)

        End If
        Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 30
        Pos = GetPositionBySign(4)
        If Pos <> -1 Then
            OutMeasuresNode(Pos)
        End If

        Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 35
        Pos = GetPositionBySign(5)
        If Pos <> -1 Then
            OutOtherNode(Pos)
        End If

        Tenderfrm.Label2.Text = "正在导出招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 40
        OutBasicList()

        Tenderfrm.Label2.Text = "正在导出工程造价汇总表..."
        Tenderfrm.ProgressBar1.Value = 45
        OutCostSum()
        Tenderfrm.Label2.Text = "正在导出投标信息表 ..."
        Tenderfrm.ProgressBar1.Value = 50
        ' When OutBidInfo finds no writing date it clears mysuccess and returns False. Its return
        ' value is not checked here, so every later step still runs and only the closing message
        ' differs.
        OutBidInfo()
        Tenderfrm.Label2.Text = "正在导出工料机汇总表 ..."
        Tenderfrm.ProgressBar1.Value = 55
        ' OutBasicListFX_Bid gives the concrete and machinery rows their column-1 Tags.
        ' OutConcreteAnalysis_Bid and OutMachineryAnalysis_Bid reuse those Tags as their own IDs,
        ' so it has to run before them.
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
        ' UpdateBidFile is the last write to the temporary database before the connection is
        ' closed.
        UpdateBidFile()
        Catch
            Closeconnectdatebase()
            My.Computer.FileSystem.DeleteFile(ZT_TempPath)
            Throw
        End Try
        Tenderfrm.ProgressBar1.Value = 95
        ' The connection is closed before the temporary database file is copied to the save path.
        Closeconnectdatebase()
        ' This copy runs whatever mysuccess holds, so the target file exists after a failed export
        ' too. Only deleting the temporary file and closing the form depend on mysuccess.
        ' Any existing file at the target path is removed just before this copy, once every step
        ' has run.
        If My.Computer.FileSystem.FileExists(SavePath) Then
            My.Computer.FileSystem.DeleteFile(SavePath)
        End If
        FileCopy(ZT_TempPath, SavePath)

        Tenderfrm.ProgressBar1.Value = 100


        If mysuccess Then
            Tenderfrm.Label2.Text = "导出成功！"
            My.Computer.FileSystem.DeleteFile(ZT_TempPath)
            MsgBox("导出成功！", MsgBoxStyle.OkOnly + MsgBoxStyle.DefaultButton1, Nothing)
            Tenderfrm.Close()
            Tenderfrm.Dispose()
        Else
            Tenderfrm.Label2.Text = "导出失败！"
            MsgBox("导出失败！", MsgBoxStyle.OkOnly + MsgBoxStyle.DefaultButton1, Nothing)

            Exit Sub
        End If


    End Sub

    ''' <summary>
    ''' Writes the single project row. Its name is the project value GCMC and proj_Type is the
    ''' constant 2. It returns True unconditionally, because a failing Execute raises an exception
    ''' that Button_Click's handler deals with.
    ''' </summary>
    Public Function OutProject() As Boolean
        Dim AStrSql As String

        AStrSql = "INSERT INTO  td_Project  (proj_ProjectID,proj_Name,proj_Type) values ("
        AStrSql = AStrSql & "'" & ZT_PGuid & "','" & SqlText(GetPValuebyCode("GCMC")) & "',2)"
        CNN.Execute(AStrSql)

        OutProject = True
    End Function

    ''' <summary>
    ''' ZT_AreaID is spliced in without quotes, so it must hold a numeric value for the statement to
    ''' parse. vein_Budget and vein_Struct are the constants 3 and 1.
    ''' </summary>
    Public Function OutVerInfo() As Boolean
        Dim AStrSql As String

        AStrSql = "INSERT INTO  td_VerInfo (vein_ProjectID,vein_AreaID,vein_Budget,vein_Struct) values ("
        AStrSql = AStrSql & "'" & ZT_PGuid & "'," & ZT_AreaID & "," & 3 & "," & 1 & ")"
        CNN.Execute(AStrSql)

        OutVerInfo = True
    End Function


    ''' <summary>
    ''' Rewrites td_BidInfo using the same variable-to-column mapping as OutBidInfo, taking the
    ''' dongle field from NetDog.dogCode. The UPDATE has no WHERE clause, so every row in that table
    ''' receives these values.
    ''' </summary>
    Public Function UpdateBidinfo() As Boolean
        Dim FilePath As String
        Dim AStrSql As String
        Dim Writedate As String
        Dim Corpname As String
        Dim BidName As String
        Dim Writer As String

        Writedate = ""
        Corpname = ""
        Writer = ""
        BidName = ""

        Call GetValueList(Writedate, Corpname, Writer, BidName)

        AStrSql = "update  td_BidInfo  set biin_ProjectID='" & ZT_PGuid & "',biin_Name='" & SqlText(Corpname) & "'"
        AStrSql = AStrSql & ",biin_Corporate='" & SqlText(Writer) & "',biin_Writer='" & SqlText(BidName) & "'"
        AStrSql = AStrSql & ",biin_WriteDate='" & SqlText(Writedate) & "',biin_bugdtdogid='" & SqlText(NetDog.dogCode.ToString) & "'"

        CNN.Execute(AStrSql)

        UpdateBidinfo = True
    End Function

    ''' <summary>
    ''' Stores the project name GCMC, passed through EncryptStr, in FileSource of every BidFile row,
    ''' since the UPDATE has no WHERE clause. SqlText is applied after encryption, so quotes in the
    ''' encrypted text are escaped too.
    ''' </summary>
    Public Function UpdateBidFile() As Boolean
        Dim filepath As String
        Dim Astrsql As String

        filepath = GetPValuebyCode("GCMC")
        Astrsql = "update BidFile set FileSource='" & SqlText(EncryptStr(filepath)) & "'"
        CNN.Execute(Astrsql)

        UpdateBidFile = True
    End Function


    ''' <summary>
    ''' Builds a three-level management tree. It writes a whole-project root, a unit-project node
    ''' keyed by row 1's column-1 Tag, and one node per section row signed 1, 2 or 11, in grid
    ''' order. Each total is column 17 plus column 18 of its row, and the root and unit nodes both
    ''' take row 1's sum.
    ''' </summary>
    Public Function OutManageNode() As Boolean


        Dim AStrSql As String
        Dim CurItemGuid As String
        Dim MarType As String

        Dim SectionGuid As String

        ' Row 1's Tag is read as it is and is not generated when empty. The unit node uses it as
        ' its own ID, and every section node uses it as parent.
        SectionGuid = FXMQD.GridM.Cell(1, 1).Tag

        ' Reconnects when CNN is closed. In the Button_Click flow the connection is already open
        ' at this point.
        If CNN.State = ObjectStateEnum.adStateClosed Then
            Call connectdatebase()
        End If


        AStrSql = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        AStrSql = AStrSql & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "

        ' The root uses the fixed all-zero GUID, IdxCode 001 and mano_Type 0. The unit node below
        ' it gets 001001 and type 1, and section nodes get type 2.
        AStrSql = AStrSql & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000','','001','','整体工程',0,0,0,0,1,1," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ")"

        CNN.Execute(AStrSql)

        AStrSql = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        AStrSql = AStrSql & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "

        AStrSql = AStrSql & "('" & ZT_PGuid & "','" & SqlText(SectionGuid) & "','00000000-0000-0000-0000-000000000000','001001','','单位工程',1,1,0,0,0,0," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ")"

        CNN.Execute(AStrSql)


        Dim intRelative As Integer
        ' intRelative numbers the section nodes 1, 2, 3 and so on in grid order. It feeds both
        ' mano_Code and GetTreedxIndex("001001", n), and it grows only for rows that are exported.
        intRelative = 1

        ' Rows 0 and 1 are skipped, since row 1 has already been written as the unit node.
        For i = 2 To FXMQD.GridM.Rows - 1
            If FXMQD.GridM.Cell(i, 21).Tag = "1" Or FXMQD.GridM.Cell(i, 21).Tag = "2" Or FXMQD.GridM.Cell(i, 21).Tag = "11" Then

                ' A section row without a Tag gets a fresh upper-case GUID written back into the
                ' grid. The bill, cost and analysis exports later read that same value as the
                ' manage-node ID.
                If FXMQD.GridM.Cell(i, 1).Tag = "" Then
                    FXMQD.GridM.Cell(i, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If

                CurItemGuid = FXMQD.GridM.Cell(i, 1).Tag


                AStrSql = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
                AStrSql = AStrSql & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
                AStrSql = AStrSql & "('" & ZT_PGuid & "','" & SqlText(CurItemGuid) & "','" & SqlText(SectionGuid) & "','" & GetTreedxIndex("001001", intRelative) & "'," & intRelative

                ' Column 21's Tag goes unquoted into mano_SpecType. This parses because the filter
                ' above admits only 1, 2 or 11.
                AStrSql = AStrSql & ",'" & SqlText(FXMQD.GridM.Cell(i, 6).Text) & "',2,0," & FXMQD.GridM.Cell(i, 21).Tag & ",1,0,0," & FXMQD.GridM.Cell(i, 17).DoubleValue + FXMQD.GridM.Cell(i, 18).DoubleValue & ")"


                CNN.Execute(AStrSql)

                intRelative = intRelative + 1
            End If
        Next


        Return True
    End Function


    ''' <summary>
    ''' Writes the section header at AIndex and then the rows below it into td_BudgetNode_Bid.
    ''' Parent links and hierarchical index codes are rebuilt from the depth stored in each row's
    ''' column-5 Tag. Only rows classed as type 1 or 2 are inserted, but every visited row still
    ''' updates the per-depth parent and code tables.
    ''' </summary>
    Public Function OutBudgetNode(ByVal AIndex As Integer) As Boolean
        Dim i, Count, ParentCount As Integer
        Dim TempAmount As Double
        Dim AStrSql As String
        Dim AReil, t As Double
        Dim ATJXSMOD As Integer

        ' TempArrayP(d) holds the ID and TempArrayI(d) the index code of the latest row seen at
        ' depth d, and a row at depth d takes its parent from slot d-1. relativeIndex(d) is the
        ' next sibling number at depth d.
        Dim TempArrayP(0 To 20) As String
        Dim TempArrayI(0 To 20) As String

        Dim relativeBidIndex As Integer
        Dim relativeIndex(0 To 20) As Integer
        ' Only slots 0 to 19 start at 1, here and in the resets below, so depth values are
        ' expected to stay within that range.
        For i = 0 To 19
            relativeIndex(i) = 1
        Next

        Dim CurItemGuid As String
        Dim IsDJTH As Integer
        Dim SectionGuid As String
        Dim MarType As String
        Dim INum As Integer

        With FXMQD.GridM


            SectionGuid = FXMQD.GridM.Cell(1, 1).Tag
            ' CurItemGuid is the section's Tag set by OutManageNode. Every row in this block is
            ' filed under it as buno_ManageNodeID.
            CurItemGuid = FXMQD.GridM.Cell(AIndex, 1).Tag

            If Trim(.Cell(AIndex, 48).Text) = "1" Then
                IsDJTH = 1
            Else
                IsDJTH = 0
            End If



            '插入投标清单表中的招标标识
            AStrSql = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
            AStrSql = AStrSql & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder,"
            AStrSql = AStrSql & "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,Buno_PriceTag) values "
            ' The header itself is inserted as the root of this block. Its node ID is the fixed
            ' all-zero GUID, its parent is empty, its index code is 001 and its amount is 1.
            AStrSql = AStrSql & "('" & ZT_PGuid & "','" & SqlText(CurItemGuid) & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(.Cell(AIndex, 3).Text) & "','"
            AStrSql = AStrSql & SqlText(.Cell(AIndex, 6).Text) & "','" & SqlText(.Cell(AIndex, 10).Text) & "','1',0,0,0"

            AStrSql = AStrSql & "," & .Cell(AIndex, 15).DoubleValue & "," & .Cell(AIndex, 16).DoubleValue

            AStrSql = AStrSql & "," & .Cell(AIndex, 17).DoubleValue & "," & .Cell(AIndex, 18).DoubleValue & ",1,'" & SqlText(.Cell(AIndex, 20).Text) & "','" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text)


            AStrSql = AStrSql & "','" & SqlText(.Cell(AIndex, 5).Text) & "','" & SqlText(.Cell(AIndex, 33).Tag) & "')"

            CNN.Execute(AStrSql)


            Dim ParentIndex As Integer
            Dim nIndex As Integer
            Dim CurIndex As Integer

            ' The header's depth seeds both tables. Rows one level deeper therefore get the
            ' all-zero GUID as parent and 001 as the prefix of their codes.
            ParentIndex = Int(.Cell(AIndex, 5).Tag)
            TempArrayP(ParentIndex) = "00000000-0000-0000-0000-000000000000"
            TempArrayI(ParentIndex) = "001"
            ' The loop visits the ChildrenCount rows directly below AIndex, where tree node
            ' AbsIndex equals grid row + 1. The block's rows are therefore expected to sit
            ' contiguously under the header.
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount

                ATJXSMOD = -1

                nIndex = Int(.Cell(i + AIndex, 5).Tag)
                ' Moving back up resets the sibling counters below the new depth, so a new branch
                ' numbers its children from 1. With every row exported, depths 3, 4, 4, 3 get
                ' ordinals 1, 1, 2, 2: the step from 4 back to 3 resets slots 4 to 19, while slot
                ' 3 already stands at 2.
                If ParentIndex > nIndex Then
                    For Count = nIndex + 1 To 19
                        relativeIndex(Count) = 1
                    Next
                End If
                If Trim(FXMQD.GridM.Cell(i + AIndex, 48).Text) = "1" Then
                    IsDJTH = 1
                Else
                    IsDJTH = 0
                End If
                ParentIndex = Int(.Cell(i + AIndex, 5).Tag)
                relativeBidIndex = relativeIndex(ParentIndex)


                ' A missing row Tag is replaced by a new GUID written back to the grid.
                ' OutBudgetBasicList_Bid and OutBudgetCalc_Bid then read the same ID as the
                ' budget-node key.
                If .Cell(i + AIndex, 1).Tag = "" Then
                    .Cell(i + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If
                ' Both tables are updated before the export test below. A skipped row therefore
                ' still becomes the parent slot for deeper rows, and its code uses the ordinal
                ' that the next exported sibling will also receive.
                TempArrayP(ParentIndex) = .Cell(i + AIndex, 1).Tag
                TempArrayI(ParentIndex) = GetTreedxIndex(TempArrayI(ParentIndex - 1), relativeBidIndex)

                ' ATJXSMOD, written to buno_Type, is 1 when the index text in column 3 and the
                ' name in column 6 are set and column 12 is empty. It is 2 when column 12 is also
                ' set and DEMC returns False for column 23. Otherwise it is -1 and the row is not
                ' inserted.
                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text = "" Then
                    ATJXSMOD = 1
                ElseIf .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text <> "" And DEMC(.Cell(i + AIndex, 23).Text) = False Then
                    ATJXSMOD = 2
                End If


                If ATJXSMOD <> -1 Then
                    TempAmount = 0
                    AReil = 0
                    ' The sibling counter advances only for exported rows.
                    relativeIndex(ParentIndex) = relativeBidIndex + 1
                    ' A zero column-12 value is exported as amount 1, otherwise the column-12
                    ' value is written. The amount is quoted in the statement.
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        t = 1
                    Else
                        t = .Cell(i + AIndex, 12).DoubleValue
                    End If

                    If .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        INum = 1
                    Else
                        INum = 0
                    End If

                    ' Column 17's Tag is a comma list. Field 0 becomes buno_BidPriceHyder when
                    ' there are at least two fields, and field 2 becomes buno_EquPriceHyder when
                    ' there are at least four. Example: "12.5,a,3.2,b" gives 12.5 and 3.2, while
                    ' "12.5" leaves both at 0, and Val turns non-numeric text into 0.
                    If .Cell(i + AIndex, 17).Tag.Split(",").Length > 1 Then
                        TempAmount = Val(.Cell(i + AIndex, 17).Tag.Split(",").GetValue(0))
                    End If


                    If .Cell(i + AIndex, 17).Tag.Split(",").Length > 3 Then
                        AReil = Val(.Cell(i + AIndex, 17).Tag.Split(",").GetValue(2))
                    End If

                    AStrSql = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                    AStrSql = AStrSql & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder, "
                    AStrSql = AStrSql & "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,Buno_PriceTag) values "
                    AStrSql = AStrSql & "('" & ZT_PGuid & "','" & SqlText(CurItemGuid) & "','" & SqlText(.Cell(i + AIndex, 1).Tag) & "','" & SqlText(TempArrayP(ParentIndex - 1)) & "','" & TempArrayI(ParentIndex) & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','"
                    AStrSql = AStrSql & SqlText(.Cell(i + AIndex, 6).Text) & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & t & "'," & ATJXSMOD
                    AStrSql = AStrSql & "," & TempAmount & "," & AReil
                    ' For rows marked 暂定价项目 (provisional-price item), an empty price, equipment
                    ' price, total or equipment total is written as SQL null. Any other row writes
                    ' the cell's DoubleValue. In VB an empty Text compares equal to Nothing, so
                    ' blank cells count as empty here.
                    If .Cell(i + AIndex, 15).Text = Nothing And .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        AStrSql = AStrSql & ",null"
                    Else
                        AStrSql = AStrSql & "," & .Cell(i + AIndex, 15).DoubleValue

                    End If
                    If .Cell(i + AIndex, 16).Text = Nothing And .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        AStrSql = AStrSql & ",null"
                    Else
                        AStrSql = AStrSql & "," & .Cell(i + AIndex, 16).DoubleValue

                    End If
                    If .Cell(i + AIndex, 17).Text = Nothing And .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        AStrSql = AStrSql & ",null"
                    Else
                        AStrSql = AStrSql & "," & .Cell(i + AIndex, 17).DoubleValue

                    End If
                    If .Cell(i + AIndex, 18).Text = Nothing And .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        AStrSql = AStrSql & ",null"
                    Else
                        AStrSql = AStrSql & "," & .Cell(i + AIndex, 18).DoubleValue

                    End If
                    AStrSql = AStrSql & ",1,'" & SqlText(.Cell(i + AIndex, 20).Text) & "','" & SqlText(.Cell(i + AIndex, 19).Text) & "','" & SqlText(.Cell(i + AIndex, 7).Text)
                    AStrSql = AStrSql & "','" & SqlText(.Cell(i + AIndex, 5).Text) & "','" & SqlText(.Cell(i + AIndex, 33).Tag) & "')"

                    CNN.Execute(AStrSql)
                End If
            Next


        End With

        Return True

    End Function

    ''' <summary>
    ''' Writes the measures section at AIndex and its rows into td_MeasuresNode_Bid, using the same
    ''' depth-driven parent and index-code tables as OutBudgetNode. Every row is filed under the
    ''' all-zero manage-node ID. A row is inserted only when its column-20 Tag is "1", and ATJXSMOD
    ''' is written as meno_Type rather than deciding inclusion.
    ''' </summary>
    Public Function OutMeasuresNode(ByVal AIndex As Integer) As Boolean
        Dim i, Count, ParentCount As Integer
        Dim TempAmount As Double
        Dim AStrSql As String
        Dim AReil, t As Double

        Dim TempArrayP(0 To 20) As String
        Dim TempArrayI(0 To 20) As String

        Dim relativeBidIndex As Integer
        Dim relativeIndex(0 To 20) As Integer
        For i = 0 To 19
            relativeIndex(i) = 1
        Next

        Dim IsDJTH As Integer

        Dim CurItemGuid As String
        Dim SectionGuid As String
        Dim MarType As String
        Dim INum As Integer

        Dim ATJXSMOD As Integer

        With FXMQD.GridM


            SectionGuid = "00000000-0000-0000-0000-000000000000"
            '插入投标清单表中的招标标识
            AStrSql = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
            AStrSql = AStrSql & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source,meno_JobContent,meno_JobIdentity,meno_Code) values "
            AStrSql = AStrSql & "('" & ZT_PGuid & "','" & SectionGuid & "','00000000-0000-0000-0000-000000000000','','001','" & SqlText(.Cell(AIndex, 3).Text) & "','"
            ' The header row gets meno_Type 1, its price from column 15 and its total from column
            ' 17, with meno_BidPriceHyder 0 and source 1.
            AStrSql = AStrSql & SqlText(.Cell(AIndex, 6).Text) & "','" & SqlText(.Cell(AIndex, 10).Text) & "','1',1,'" & SqlText(.Cell(AIndex, 20).Text) & "'," & .Cell(AIndex, 15).DoubleValue & "," & .Cell(AIndex, 17).DoubleValue

            AStrSql = AStrSql & ",0,1,'" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text)
            AStrSql = AStrSql & "','" & SqlText(.Cell(AIndex, 5).Text) & "')"

            CNN.Execute(AStrSql)


            Dim ParentIndex As Integer
            Dim nIndex As Integer
            Dim CurIndex As Integer

            ParentIndex = Int(.Cell(AIndex, 5).Tag)
            TempArrayP(ParentIndex) = "00000000-0000-0000-0000-000000000000"
            TempArrayI(ParentIndex) = "001"
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                ' ATJXSMOD starts at 0 for each row. A row that fails both tests is still exported
                ' with type 0 when its column-20 Tag is 1.
                ATJXSMOD = 0
                nIndex = Int(.Cell(i + AIndex, 5).Tag)
                If ParentIndex > nIndex Then
                    For Count = nIndex + 1 To 19
                        relativeIndex(Count) = 1
                    Next
                End If

                ParentIndex = Int(.Cell(i + AIndex, 5).Tag)
                relativeBidIndex = relativeIndex(ParentIndex)


                If .Cell(i + AIndex, 1).Tag = "" Then
                    .Cell(i + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If
                TempArrayP(ParentIndex) = .Cell(i + AIndex, 1).Tag
                TempArrayI(ParentIndex) = GetTreedxIndex(TempArrayI(ParentIndex - 1), relativeBidIndex)


                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text = "" Then
                    ATJXSMOD = 1
                ElseIf .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text <> "" And DEMC(.Cell(i + AIndex, 23).Text) = False Then
                    ATJXSMOD = 2
                End If


                ' Inclusion and sibling numbering depend only on column 20's Tag, and the ordinal
                ' advances only for rows that pass.
                If Trim(.Cell(i + AIndex, 20).Tag) = "1" Then
                    TempAmount = 0
                    relativeIndex(ParentIndex) = relativeBidIndex + 1
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        t = 1
                    Else
                        t = .Cell(i + AIndex, 12).DoubleValue
                    End If


                    ' Only field 0 of column 17's Tag is used here, as meno_BidPriceHyder, and
                    ' only when the Tag has at least two comma-separated fields.
                    If .Cell(i + AIndex, 17).Tag.Split(",").Length > 1 Then
                        TempAmount = Val(.Cell(i + AIndex, 17).Tag.Split(",").GetValue(0))
                    End If


                    AStrSql = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                    AStrSql = AStrSql & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source,meno_JobContent,meno_JobIdentity,meno_Code) values "
                    AStrSql = AStrSql & "('" & ZT_PGuid & "','" & SectionGuid & "','" & SqlText(.Cell(i + AIndex, 1).Tag) & "','" & SqlText(TempArrayP(ParentIndex - 1)) & "','" & TempArrayI(ParentIndex) & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','"
                    AStrSql = AStrSql & SqlText(.Cell(i + AIndex, 6).Text) & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & t & "'," & ATJXSMOD & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'"

                    AStrSql = AStrSql & "," & .Cell(i + AIndex, 15).DoubleValue & "," & .Cell(i + AIndex, 17).DoubleValue & "," & TempAmount & ",1,'" & SqlText(.Cell(i + AIndex, 19).Text) & "','" & SqlText(.Cell(i + AIndex, 7).Text)
                    AStrSql = AStrSql & "','" & SqlText(.Cell(i + AIndex, 5).Text) & "')"


                    CNN.Execute(AStrSql)
                End If
            Next


        End With

        Return True

    End Function


    ''' <summary>
    ''' Writes the other-items section into td_OtherNode_Bid: the header first, then each row whose
    ''' column-20 Tag is "1", and finally a separate root row. Unlike the budget and measures
    ''' exports, the header has its own GUID and index code 001001 and hangs under the all-zero
    ''' root. That root is inserted last, with the header's column-17 total as both its price and
    ''' its total.
    ''' </summary>
    Public Function OutOtherNode(ByVal AIndex As Integer) As Boolean
        Dim i, Count, ParentCount As Integer
        Dim TempAmount As Double
        Dim AStrSql As String

        Dim t As Double

        Dim TempArrayP(0 To 20) As String
        Dim TempArrayI(0 To 20) As String

        Dim relativeBidIndex As Integer
        Dim relativeIndex(0 To 20) As Integer
        For i = 0 To 19
            relativeIndex(i) = 1
        Next

        Dim IsDJTH As Integer

        Dim Total As Double
        Dim CurItemGuid As String
        Dim SectionGuid As String
        Dim MarType As String
        Dim INum As Integer

        Dim ATJXSMOD As Integer

        With FXMQD.GridM


            SectionGuid = "00000000-0000-0000-0000-000000000000"




            '插入投标清单表中的招标标识
            If .Cell(AIndex, 1).Tag = "" Then
                ' The header needs a real ID here because its children point to it through
                ' TempArrayP.
                .Cell(AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
            End If
            ' Total is captured before the loop so that the closing root row carries the header's
            ' column-17 value.
            Total = .Cell(AIndex, 17).DoubleValue
            AStrSql = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            AStrSql = AStrSql & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source,otno_PaySign) values "
            ' The header row is written with amount 1, otno_Type 5, otno_Source 1 and otno_PaySign
            ' 2.
            AStrSql = AStrSql & "('" & ZT_PGuid & "','" & SectionGuid & "','" & SqlText(.Cell(AIndex, 1).Tag) & "','00000000-0000-0000-0000-000000000000','001001','" & SqlText(.Cell(AIndex, 3).Text) & "','"
            AStrSql = AStrSql & SqlText(.Cell(AIndex, 6).Text) & "','" & SqlText(.Cell(AIndex, 10).Text) & "','1'," & .Cell(AIndex, 15).DoubleValue

            AStrSql = AStrSql & "," & .Cell(AIndex, 17).DoubleValue & ",'" & SqlText(.Cell(AIndex, 20).Text) & "',5,1,2)"

            CNN.Execute(AStrSql)


            Dim ParentIndex As Integer
            Dim nIndex As Integer
            Dim CurIndex As Integer

            ParentIndex = Int(.Cell(AIndex, 5).Tag)
            ' First-level children get the header's GUID as parent and 001001 as the prefix of
            ' their index codes.
            TempArrayP(ParentIndex) = .Cell(AIndex, 1).Tag
            TempArrayI(ParentIndex) = "001001"

            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                nIndex = Int(.Cell(i + AIndex, 5).Tag)
                If ParentIndex > nIndex Then
                    For Count = nIndex + 1 To 19
                        relativeIndex(Count) = 1
                    Next
                End If

                ParentIndex = Int(.Cell(i + AIndex, 5).Tag)
                relativeBidIndex = relativeIndex(ParentIndex)


                If .Cell(i + AIndex, 1).Tag = "" Then
                    .Cell(i + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If
                TempArrayP(ParentIndex) = .Cell(i + AIndex, 1).Tag
                TempArrayI(ParentIndex) = GetTreedxIndex(TempArrayI(ParentIndex - 1), relativeBidIndex)

                If Trim(.Cell(i + AIndex, 20).Tag) = "1" Then
                    relativeIndex(ParentIndex) = relativeBidIndex + 1
                    ' When column 12 is zero the row is written as amount 1 at a price equal to
                    ' its column-17 total, so the total still adds up. Otherwise amount and price
                    ' come from columns 12 and 15. Example: quantity 0 with total 500 becomes 1 ×
                    ' 500, while quantity 4 at 25 keeps 4, 25 and total 100.
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        t = 1
                        TempAmount = .Cell(i + AIndex, 17).DoubleValue
                    Else
                        t = .Cell(i + AIndex, 12).DoubleValue
                        TempAmount = .Cell(i + AIndex, 15).DoubleValue
                    End If
                    ' Column 21's Tag becomes otno_Type. It is assigned to an Integer, so it must
                    ' convert to a number.
                    INum = .Cell(i + AIndex, 21).Tag

                    AStrSql = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                    ' This column list names PaySign before Source, so children get PaySign 2 and
                    ' Source 1. That is the same pair the header receives with the opposite list
                    ' order.
                    AStrSql = AStrSql & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_PaySign,otno_Source) values "
                    AStrSql = AStrSql & "('" & ZT_PGuid & "','" & SectionGuid & "','" & SqlText(.Cell(i + AIndex, 1).Tag) & "','" & SqlText(TempArrayP(ParentIndex - 1)) & "','" & TempArrayI(ParentIndex) & "','" & SqlText(.Cell(i + AIndex, 3).Text) & "','"
                    AStrSql = AStrSql & SqlText(.Cell(i + AIndex, 6).Text) & "','" & SqlText(.Cell(i + AIndex, 10).Text) & "','" & t & "'," & TempAmount

                    AStrSql = AStrSql & "," & .Cell(i + AIndex, 17).DoubleValue & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & INum & ",2,1)"


                    CNN.Execute(AStrSql)
                End If
            Next

            AStrSql = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            AStrSql = AStrSql & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source,otno_PaySign) values "
            ' The closing root row uses the all-zero ID, an empty parent, index code 001, 根 as
            ' index and unit, qt as name and amount 1. Its price and total both equal the header
            ' total, with otno_Type 0, Source 1 and PaySign 0.
            AStrSql = AStrSql & "('" & ZT_PGuid & "','" & SectionGuid & "','00000000-0000-0000-0000-000000000000','','001','根','qt'"
            AStrSql = AStrSql & ",'根','1'," & Total & "," & Total


            AStrSql = AStrSql & ",'',0,1,0)"

            CNN.Execute(AStrSql)

        End With


        Return True

    End Function


    ''' <summary>
    ''' Copies each material row whose provisional-material column reads 暂定价材料 into
    ''' td_BasicList_Bid, keyed by the row's tender-material GUID column. bali_Type comes from
    ''' GetBasictypeByCode of the column-1 code, bali_State is always 2 and bali_IsBudget is always
    ''' 0.
    ''' </summary>
    Public Function OutBasicList() As Boolean
        Dim RowIndex As Integer
        Dim AStrSql As String
        Dim MarId As Integer
        Dim CpCode As Integer


        With FCLK.GRID1
            CpCode = 2

            For RowIndex = 1 To .Rows - 1
                If .Cell(RowIndex, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    MarId = GetBasictypeByCode(.Cell(RowIndex, 1).Text)
                    AStrSql = "INSERT INTO td_BasicList_Bid (bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                    AStrSql = AStrSql & ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values "
                    AStrSql = AStrSql & "('" & ZT_PGuid & "','" & SqlText(.Cell(RowIndex, GRID_COL("招标材料GUID")).Text) & "','" & SqlText(.Cell(RowIndex, 1).Text) & "','" & SqlText(.Cell(RowIndex, 2).Text) & "'"
                    ' The usage amount is written inside quotes, while price (column 8) and
                    ' price-hyder (column 7) are unquoted numbers.
                    AStrSql = AStrSql & ",'" & SqlText(.Cell(RowIndex, 3).Text) & "','" & SqlText(.Cell(RowIndex, 4).Text) & "', '" & .Cell(RowIndex, GRID_COL("用量")).DoubleValue & "'," & .Cell(RowIndex, 8).DoubleValue
                    AStrSql = AStrSql & "," & MarId & "," & CpCode & ",0," & .Cell(RowIndex, 7).DoubleValue & ",'" & SqlText(.Cell(RowIndex, GRID_COL("备注")).Text) & "')"

                    CNN.Execute(AStrSql)
                End If

            Next
        End With



        Return True

    End Function


    ''' <summary>
    ''' Inserts the single bid-information row, with a total of row 1's columns 17 plus 18. The
    ''' company, writer and bid-name variables go to biin_Name, biin_Corporate and biin_Writer in
    ''' that order.
    ''' </summary>
    Public Function OutBidInfo() As Boolean
        Dim SaveMD5 As String
        Dim AStrSql As String
        Dim Writedate As String
        Dim Corpname As String
        Dim BidName As String
        Dim Writer As String
        Dim Count As Integer

        Writedate = ""
        Corpname = ""
        Writer = ""
        BidName = ""

        Call GetValueList(Writedate, Corpname, Writer, BidName)
        ' A missing writing date stops this step before anything is inserted: mysuccess turns
        ' False, a message is shown and False is returned.
        If Writedate = "" Then
            mysuccess = False
            MsgBox("编制时间为空！")
            Return False
        End If
        ' SaveMD5 is passed to Dog.f26 with 4, and whatever it holds afterwards is written to
        ' biin_bugdtdogid.
        Dog.f26(4, SaveMD5)


        AStrSql = "INSERT INTO  td_BidInfo (biin_ProjectID,biin_Name,biin_Corporate,biin_Writer,biin_WriteDate,biin_Total,biin_bugdtdogid) values ("
        AStrSql = AStrSql & "'" & ZT_PGuid & "','" & SqlText(Corpname) & "','" & SqlText(Writer) & "','" & SqlText(BidName) & "','" & SqlText(Writedate) & "'," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ",'" & SqlText(SaveMD5) & "')"
        CNN.Execute(AStrSql)

        Return True
    End Function

    ''' <summary>
    ''' Writes one cost-summary row for each section, measures or other header in the grid, then the
    ''' unit-project and whole-project rows. Sections signed 1, 2 or 11 use cost type 1 and their
    ''' own Tag as manage-node ID. Sign 4 rows use type 2 and sign 5 rows type 3, both under the
    ''' all-zero ID, and every total is column 17 plus column 18.
    ''' </summary>
    Public Function OutCostSum() As Boolean
        Dim RowIndex As Integer
        Dim AStrSql As String
        Dim TempTotal As Double
        Dim SectionTotal As Double

        SectionTotal = 0
        TempTotal = 0

        With FXMQD.GridM
            For RowIndex = 1 To .Rows - 1
                If (.Cell(RowIndex, 21).Tag = "1") Or (.Cell(RowIndex, 21).Tag = "2") Or (.Cell(RowIndex, 21).Tag = "11") Then
                    TempTotal = .Cell(RowIndex, 17).DoubleValue + .Cell(RowIndex, 18).DoubleValue
                    SectionTotal = SectionTotal + TempTotal
                    AStrSql = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    AStrSql = AStrSql & "('" & ZT_PGuid & "','" & SqlText(.Cell(RowIndex, 1).Tag) & "',1,'" & SqlText(.Cell(RowIndex, 6).Text) & "'," & TempTotal & ")"
                    CNN.Execute(AStrSql)

                End If
                If .Cell(RowIndex, 21).Tag = "4" Then
                    TempTotal = .Cell(RowIndex, 17).DoubleValue + .Cell(RowIndex, 18).DoubleValue
                    AStrSql = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    AStrSql = AStrSql & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',2,'" & SqlText(.Cell(RowIndex, 6).Text) & "'," & TempTotal & ")"
                    CNN.Execute(AStrSql)
                End If
                If .Cell(RowIndex, 21).Tag = "5" Then

                    TempTotal = .Cell(RowIndex, 17).DoubleValue + .Cell(RowIndex, 18).DoubleValue
                    AStrSql = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    AStrSql = AStrSql & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',3,'" & SqlText(.Cell(RowIndex, 6).Text) & "'," & TempTotal & ")"
                    CNN.Execute(AStrSql)
                End If

            Next
            ' The unit-project row carries SectionTotal, which leaves out measures and other totals.
            ' Example: sections of 100 and 50 plus measures of 20 give 150 on that row.
            AStrSql = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            AStrSql = AStrSql & "('" & ZT_PGuid & "','" & SqlText(.Cell(1, 1).Tag) & "',1,'单位工程'," & SectionTotal & ")"
            CNN.Execute(AStrSql)

            ' The whole-project row takes row 1's own columns 17 and 18 directly instead of
            ' summing the rows written above.
            TempTotal = .Cell(1, 17).DoubleValue + .Cell(1, 18).DoubleValue
            AStrSql = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            AStrSql = AStrSql & "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',1,'整体工程'," & TempTotal & ")"
            CNN.Execute(AStrSql)

        End With

        Return True

    End Function


    ''' <summary>
    ''' Writes the resource summary into td_BasicListFX_Bid from three grids: materials, machinery
    ''' (type 3) and concrete (type 2). Each exported row gets a GUID in its column-1 Tag if it has
    ''' none, and that Tag becomes blfx_BasicListFXID. The concrete and machinery analysis exports
    ''' filter on a subset of these rows and write the same Tags as their IDs.
    ''' </summary>
    Public Function OutBasicListFX_Bid() As Boolean
        Dim AStrSql As String
        Dim MarId As Integer
        Dim CpCode As Integer
        Dim IsZC As Integer
        Dim RowIndex As Integer


        Dim TempGuid As Guid
        Dim tempSBGuid As Guid
        Dim IsJCCL As Integer

        Dim AMoney As Double

        With FCLK.GRID1
            For RowIndex = 1 To .Rows - 1
                ' A material is listed when its usage is non-zero, when its code is one of those
                ' named here, or when it is flagged as a provisional material. C0100 to C0106 are
                ' also codes that OutMachineryAnalysis_Bid looks up, and they are listed even with
                ' zero usage.
                If .Cell(RowIndex, GRID_COL("用量")).DoubleValue <> 0 Or .Cell(RowIndex, 1).Text = "C0030" Or .Cell(RowIndex, 1).Text = "C0031" Or .Cell(RowIndex, 1).Text = "C0100" Or .Cell(RowIndex, 1).Text = "C0101" Or .Cell(RowIndex, 1).Text = "C0102" Or .Cell(RowIndex, 1).Text = "C0103" Or .Cell(RowIndex, 1).Text = "C0104" Or .Cell(RowIndex, 1).Text = "C0105" Or .Cell(RowIndex, 1).Text = "C0106" Or .Cell(RowIndex, GRID_COL("暂定材料")).Text = "暂定价材料" Then

                    MarId = GetBasictypeByCode(.Cell(RowIndex, 1).Text)
                    If .Cell(RowIndex, 1).Tag = "" Then
                        .Cell(RowIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                    End If
                    ' Non-empty main-material and basic-material columns become the 1/0 flags
                    ' blfx_Major and blfx_BasePriceTag.
                    If .Cell(RowIndex, GRID_COL("主材")).Text <> "" Then
                        IsZC = 1
                    Else
                        IsZC = 0
                    End If
                    If .Cell(RowIndex, GRID_COL("基础材料标识")).Text <> "" Then
                        IsJCCL = 1
                    Else
                        IsJCCL = 0
                    End If


                    AStrSql = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    AStrSql = AStrSql & ",blfx_Major,blfx_PriceHyder,blfx_Memo,blfx_BasePriceTag) values "
                    AStrSql = AStrSql & "('" & ZT_PGuid & "','" & SqlText(.Cell(RowIndex, 1).Tag) & "','" & SqlText(.Cell(RowIndex, GRID_COL("招标材料GUID")).Text) & "','" & SqlText(.Cell(RowIndex, 1).Text) & "','" & SqlText(.Cell(RowIndex, 2).Text) & "'"
                    AStrSql = AStrSql & ",'" & SqlText(.Cell(RowIndex, 3).Text) & "','" & SqlText(.Cell(RowIndex, 4).Text) & "', " & .Cell(RowIndex, GRID_COL("用量")).DoubleValue & "," & .Cell(RowIndex, 5).DoubleValue
                    AStrSql = AStrSql & "," & MarId & "," & IsZC & "," & .Cell(RowIndex, 6).DoubleValue & ",'" & SqlText(.Cell(RowIndex, GRID_COL("备注")).Text) & "'," & IsJCCL & ")"

                    CNN.Execute(AStrSql)
                End If

            Next
        End With

        ' Machinery rows are listed when column 15 is non-zero or the code is J0005 or J0009. For
        ' these rows blfx_BasicListID is left empty.
        With FJXK.GRID1
            For RowIndex = 1 To .Rows - 1
                If .Cell(RowIndex, 15).DoubleValue <> 0 Or .Cell(RowIndex, 1).Text = "J0005" Or .Cell(RowIndex, 1).Text = "J0009" Then
                    MarId = 3
                    If .Cell(RowIndex, 1).Tag = "" Then
                        .Cell(RowIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                    End If


                    ' The price-hyder value is column 5 only when column 6 is non-zero, and 0
                    ' otherwise. The concrete block below applies the same rule to columns 9 and
                    ' 10.
                    If .Cell(RowIndex, 6).DoubleValue <> 0 Then
                        AMoney = .Cell(RowIndex, 5).DoubleValue
                    Else
                        AMoney = 0

                    End If
                    AStrSql = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    AStrSql = AStrSql & ",blfx_Major,blfx_PriceHyder,blfx_Memo) values "
                    AStrSql = AStrSql & "('" & ZT_PGuid & "','" & SqlText(.Cell(RowIndex, 1).Tag) & "','','" & SqlText(.Cell(RowIndex, 1).Text) & "','" & SqlText(.Cell(RowIndex, 2).Text) & "'"
                    AStrSql = AStrSql & ",'" & SqlText(.Cell(RowIndex, 3).Text) & "','" & SqlText(.Cell(RowIndex, 4).Text) & "', " & .Cell(RowIndex, 15).DoubleValue & "," & .Cell(RowIndex, 8).DoubleValue
                    AStrSql = AStrSql & "," & MarId & ",0," & AMoney & ",'')"

                    CNN.Execute(AStrSql)
                End If

            Next
        End With

        ' Concrete rows take their name from column 3, spec from 4, unit from 8, amount from 15
        ' and price from 11. The insert has no memo or base-price column.
        With FHNTK.BG_HNT
            For RowIndex = 1 To .Rows - 1
                If .Cell(RowIndex, 15).DoubleValue <> 0 Then
                    MarId = 2
                    If .Cell(RowIndex, 1).Tag = "" Then
                        .Cell(RowIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                    End If


                    If .Cell(RowIndex, 10).DoubleValue <> 0 Then
                        AMoney = .Cell(RowIndex, 9).DoubleValue
                    Else
                        AMoney = 0

                    End If
                    AStrSql = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    AStrSql = AStrSql & ",blfx_Major,blfx_PriceHyder) values "
                    AStrSql = AStrSql & "('" & ZT_PGuid & "','" & SqlText(.Cell(RowIndex, 1).Tag) & "','','" & SqlText(.Cell(RowIndex, 1).Text) & "','" & SqlText(.Cell(RowIndex, 3).Text) & "'"
                    AStrSql = AStrSql & ",'" & SqlText(.Cell(RowIndex, 4).Text) & "','" & SqlText(.Cell(RowIndex, 8).Text) & "', " & .Cell(RowIndex, 15).DoubleValue & "," & .Cell(RowIndex, 11).DoubleValue
                    AStrSql = AStrSql & "," & MarId & ",0," & AMoney & ")"

                    CNN.Execute(AStrSql)
                End If

            Next
        End With
        Return True

    End Function

    ''' <summary>
    ''' Scans the helper grid built by OutBudgetBasicList_Bid for a row whose columns 1, 2 and 4
    ''' equal the manage-node GUID, budget-node GUID and material code. It keeps scanning after a
    ''' hit and returns the last match, or -1, and row 0 is never searched. Because the caller adds
    ''' a row only after a failed search, at most one row can match.
    ''' </summary>
    Public Function FindBasicformGrudTemp(ByVal AMGuid As String, ByVal ABGuid As String, ByVal ABCode As String, ByVal AGridTemp As FlexCell.Grid) As Integer
        FindBasicformGrudTemp = -1
        Dim ValueCount As Integer

        Dim CGrid As FlexCell.Grid

        CGrid = AGridTemp
        For ValueCount = 1 To CGrid.Rows - 1

            If (AMGuid = CGrid.Cell(ValueCount, 1).Text) And (ABGuid = CGrid.Cell(ValueCount, 2).Text) And (ABCode = CGrid.Cell(ValueCount, 4).Text) Then
                FindBasicformGrudTemp = ValueCount
            End If
        Next

        CGrid = Nothing

    End Function

    ''' <summary>
    ''' Aggregates per-bill material usage into td_BudgetBasicList_Bid. A helper grid collects one
    ''' row per section, bill and material code, holding the section GUID, bill GUID, tender
    ''' material ID, code and summed amount in columns 1 to 5. It is written out after the whole
    ''' bill grid has been walked.
    ''' </summary>
    Public Function OutBudgetBasicList_Bid() As Boolean
        Dim ItemIndex As Integer
        Dim AStrSql As String
        Dim Temp As String
        Dim AGrid As FlexCell.Grid
        Dim ASplit() As String
        Dim Acode, ADefine As String
        Dim IsZC As String
        Dim RangeT As Integer
        Dim TempRow As Integer
        Dim MDataSet As DataSet

        AGrid = New FlexCell.Grid
        ' The helper grid starts with only header row 0, and AddItem appends data rows from row 1.
        AGrid.Cols = 6
        AGrid.Rows = 1

        Dim BlackLastGuid As String = ""

        ADefine = ""
        With FXMQD.GridM
            For ItemIndex = 1 To .Rows - 1
                ' Any header row, including measures (4) and other (5), becomes the current
                ' section for the bill rows below it.
                If (.Cell(ItemIndex, 21).Tag = "1") Or (.Cell(ItemIndex, 21).Tag = "2") Or (.Cell(ItemIndex, 21).Tag = "11") Or (.Cell(ItemIndex, 21).Tag = "4") Or (.Cell(ItemIndex, 21).Tag = "5") Then
                    BlackLastGuid = .Cell(ItemIndex, 1).Tag

                ' A bill row needs text in columns 3 and 12 and DEMC(column 23) returning False,
                ' the same test OutBudgetNode uses for type 2.
                ElseIf .Cell(ItemIndex, 3).Text <> Nothing And .Cell(ItemIndex, 12).Text <> Nothing And DEMC(.Cell(ItemIndex, 23).Text) = False Then
                    Acode = .Cell(ItemIndex, 1).Tag
                    ' Column 31 holds code,amount pairs, and repeated codes under one bill add up.
                    ' Example: "C1,2.5,C2,1,C1,0.5" yields C1 = 3 and C2 = 1, and a pair with an
                    ' empty code is skipped.
                    ASplit = Split(.Cell(ItemIndex, 31).Text, ",")
                    For RangeT = 0 To ASplit.Length / 2 - 1
                        If ASplit(RangeT * 2) <> "" Then
                            TempRow = FindBasicformGrudTemp(BlackLastGuid, Acode, ASplit(RangeT * 2), AGrid)
                            If TempRow = -1 Then
                                AGrid.AddItem("", True)
                                TempRow = AGrid.Rows - 1
                                AGrid.Cell(TempRow, 5).Text = Val(ASplit(RangeT * 2 + 1))
                            Else
                                AGrid.Cell(TempRow, 5).Text = AGrid.Cell(TempRow, 5).DoubleValue + Val(ASplit(RangeT * 2 + 1))
                            End If
                            AGrid.Cell(TempRow, 1).Text = BlackLastGuid
                            AGrid.Cell(TempRow, 2).Text = Acode

                            ' GetTenderBasicInfo(code, 0) is split on |, and its first field is
                            ' stored as bubl_BasicListID.
                            ADefine = GetTenderBasicInfo(ASplit(RangeT * 2), 0)
                            AGrid.Cell(TempRow, 3).Text = ADefine.Split("|").GetValue(0)
                            AGrid.Cell(TempRow, 4).Text = ASplit(RangeT * 2)
                        End If
                    Next
                End If
            Next
        End With

        With AGrid
            For TempRow = 1 To .Rows - 1
                Temp = "INSERT INTO td_BudgetBasicList_Bid (bubl_ProjectID,bubl_ManageNodeID,bubl_BudgetNodeID,bubl_BasicListID,bubl_Amount) values "
                ' The summed amount is written as a quoted string.
                Temp = Temp & "('" & ZT_PGuid & "','" & SqlText(.Cell(TempRow, 1).Text) & "','" & SqlText(.Cell(TempRow, 2).Text) & "','" & SqlText(.Cell(TempRow, 3).Text) & "','" & .Cell(TempRow, 5).DoubleValue & "')"

                CNN.Execute(Temp)
            Next


        End With
        Return True

    End Function

    ''' <summary>
    ''' Writes calc rows for a bill that borrows another bill's unit price. Each direct child of the
    ''' referenced node that has a name in column 6 is written under the current section and bill.
    ''' Its amount is scaled by this bill's quantity over the referenced bill's column-12 quantity.
    ''' Example: referenced quantity 10, child quantity 4 and this bill 5 give 4 × 5 / 10 = 2, and a
    ''' child price of 30 gives a total of 60, each passed through Formatprice.
    ''' </summary>
    Public Sub OutBudgetCalc_Bidyyqd(ByVal ABillAmount As Double, ByVal AMGuid As String, ByVal ABGuid As String, ByVal ANode As Node)
        Dim j As Integer
        Dim TempGuidCount As Guid
        Dim TempRowt As Integer
        Dim TempNode As Node
        Dim AStrSql As String
        Dim RelativeAmount As Double

        With FXMQD.GridM


            RelativeAmount = ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue
            For j = 1 To ANode.Nodes.Count
                ' ANode.Nodes is indexed from 1 here, and grid row = AbsIndex - 1.
                TempNode = ANode.Nodes.Item(j)
                If Not TempNode Is Nothing Then
                    TempRowt = TempNode.AbsIndex - 1
                    If .Cell(TempRowt, 6).Text <> "" Then
                        ' The child's own Tag becomes buca_QuotaID and is created on first use.
                        ' Every bill that references the same node therefore writes the same quota
                        ' ID.
                        If .Cell(TempRowt, 1).Tag = "" Then
                            .Cell(TempRowt, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                        End If

                        AStrSql = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        AStrSql = AStrSql & "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "

                        AStrSql = AStrSql & "('" & ZT_PGuid & "','" & SqlText(AMGuid) & "','" & SqlText(ABGuid) & "','" & SqlText(.Cell(TempRowt, 1).Tag) & "'"
                        AStrSql = AStrSql & ",'" & SqlText(.Cell(TempRowt, 43).Tag) & "','" & SqlText(.Cell(TempRowt, 5).Text) & "', '" & SqlText(.Cell(TempRowt, 6).Text) & "', '" & SqlText(.Cell(TempRowt, 10).Text) & "','" & Formatprice(.Cell(TempRowt, 12).DoubleValue * ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue) & "'"

                        ' The total multiplies the already formatted amount by the price, so
                        ' Formatprice rounding is applied before the product as well as after it.
                        AStrSql = AStrSql & "," & .Cell(TempRowt, 15).DoubleValue & "," & Formatprice(Formatprice(.Cell(TempRowt, 12).DoubleValue * ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue) * .Cell(TempRowt, 15).DoubleValue) & ",'" & SqlText(.Cell(TempRowt, 20).Text) & "')"

                        CNN.Execute(AStrSql)
                    End If
                End If
            Next



        End With

    End Sub

    ''' <summary>
    ''' Walks the bill grid from row 2 and writes calc rows into td_BudgetCalc_Bid for bills inside
    ''' sections signed 1, 2 or 11. BlackLastGuid tracks the current section and is cleared at
    ''' measures and other headers, so nothing below those headers is written. Acode carries the
    ''' most recent bill's Tag forward to the quota rows that follow it.
    ''' </summary>
    Public Function OutBudgetCalc_Bid() As Boolean
        Dim StartT As Integer
        Dim ItemIndex As Integer
        Dim AStrSql As String
        Dim Temp As String
        Dim AGrid As FlexCell.Grid
        Dim TempAmount, TempReil As Double
        Dim TempArray(0 To 3) As String
        Dim Acode, ADefine As String

        Dim ANode As Node
        Dim TempNode As Node

        Dim BlackLastGuid As String = ""

        Acode = ""

        Dim BudgetRowT As Integer


        Dim Jobcontent As String

        With FXMQD.GridM
            For ItemIndex = 2 To .Rows - 1

                ' Grid row r maps to tree node r + 1. ANode supplies the child count and the
                ' parent used in the tests below.
                ANode = m_Root.FindNode(ItemIndex + 1)
                If (.Cell(ItemIndex, 21).Tag = "1") Or (.Cell(ItemIndex, 21).Tag = "2") Or (.Cell(ItemIndex, 21).Tag = "11") Then
                    BlackLastGuid = .Cell(ItemIndex, 1).Tag
                ElseIf (.Cell(ItemIndex, 21).Tag = "4") Or (.Cell(ItemIndex, 21).Tag = "5") Then
                    BlackLastGuid = ""

                ElseIf .Cell(ItemIndex, 3).Text <> Nothing And .Cell(ItemIndex, 12).Text <> Nothing And DEMC(.Cell(ItemIndex, 23).Text) = False Then



                    Acode = .Cell(ItemIndex, 1).Tag


                    ' A bill priced by reference (引用单价) is expanded through the node
                    ' GetBillyyPostion returns for column 15's Tag. When no node is returned,
                    ' nothing is written for that bill.
                    If .Cell(ItemIndex, 23).Text = "引用单价" And BlackLastGuid <> "" Then

                        TempNode = GetBillyyPostion(.Cell(ItemIndex, 15).Tag)
                        If Not TempNode Is Nothing Then
                            Call OutBudgetCalc_Bidyyqd(.Cell(ItemIndex, 12).DoubleValue, BlackLastGuid, Acode, TempNode)


                        End If

                    ElseIf (ANode.Nodes.Count = 0) And (.Cell(ItemIndex, 23).Text <> "暂定价项目") And (BlackLastGuid <> "") Then

                        ' A leaf bill that is not a provisional item (暂定价项目) is written as its own
                        ' single calc row. Its quota ID lives in column 29's Tag, generated on
                        ' first use, so it stays separate from the bill's column-1 ID.
                        If .Cell(ItemIndex, 29).Tag = "" Then
                            .Cell(ItemIndex, 29).Tag = System.Guid.NewGuid.ToString.ToUpper
                        End If


                        AStrSql = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        AStrSql = AStrSql & "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "

                        AStrSql = AStrSql & "('" & ZT_PGuid & "','" & SqlText(BlackLastGuid) & "','" & SqlText(Acode) & "','" & SqlText(.Cell(ItemIndex, 29).Tag) & "'"
                        ' The quantity is written as column 12's raw text inside quotes, not as
                        ' its numeric value.
                        AStrSql = AStrSql & ",'" & SqlText(.Cell(ItemIndex, 43).Tag) & "','" & SqlText(.Cell(ItemIndex, 5).Text) & "', '" & SqlText(.Cell(ItemIndex, 6).Text) & "', '" & SqlText(.Cell(ItemIndex, 10).Text) & "','" & SqlText(.Cell(ItemIndex, 12).Text)
                        AStrSql = AStrSql & "'," & .Cell(ItemIndex, 15).DoubleValue & "," & .Cell(ItemIndex, 17).DoubleValue & ",'" & SqlText(.Cell(ItemIndex, 20).Text) & "')"

                        CNN.Execute(AStrSql)

                    End If
                ' A row whose parent passes the bill test is a quota row. It is written under
                ' Acode, the bill Tag set when that parent was visited, with its own column-1 Tag
                ' as the quota ID.
                ElseIf .Cell(ANode.Parent.AbsIndex - 1, 3).Text <> Nothing And .Cell(ANode.Parent.AbsIndex - 1, 12).Text <> Nothing And DEMC(.Cell(ANode.Parent.AbsIndex - 1, 23).Text) = False Then


                    If (BlackLastGuid <> "") Then

                        If .Cell(ItemIndex, 1).Tag = "" Then
                            .Cell(ItemIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                        End If


                        AStrSql = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        AStrSql = AStrSql & "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "

                        AStrSql = AStrSql & "('" & ZT_PGuid & "','" & SqlText(BlackLastGuid) & "','" & SqlText(Acode) & "','" & SqlText(.Cell(ItemIndex, 1).Tag) & "'"
                        AStrSql = AStrSql & ",'" & SqlText(.Cell(ItemIndex, 43).Tag) & "','" & SqlText(.Cell(ItemIndex, 5).Text) & "', '" & SqlText(.Cell(ItemIndex, 6).Text) & "', '" & SqlText(.Cell(ItemIndex, 10).Text) & "','" & SqlText(.Cell(ItemIndex, 12).Text)
                        AStrSql = AStrSql & "'," & .Cell(ItemIndex, 15).DoubleValue & "," & .Cell(ItemIndex, 17).DoubleValue & ",'" & SqlText(.Cell(ItemIndex, 20).Text) & "')"

                        CNN.Execute(AStrSql)
                    End If

                End If
            Next


        End With
        Return True

    End Function

    ''' <summary>
    ''' Builds a dash-joined index path by climbing from ANode through its parents while the
    ''' column-5 depth Tag is above 1, prepending each row's column-3 text. Example: depths 3 and 2
    ''' with texts 2 and 1 under a depth-1 row give 1-2. A node at depth 1 or below returns an empty
    ''' string.
    ''' </summary>
    Public Function GetIdx(ByVal Anode As Node) As String
        Dim Temnode As Node
        Temnode = Anode
        GetIdx = ""

        Do While Not Temnode Is Nothing And Val(FXMQD.GridM.Cell(Temnode.AbsIndex - 1, 5).Tag) > 1

            If GetIdx = "" Then
                GetIdx = FXMQD.GridM.Cell(Temnode.AbsIndex - 1, 3).Text

            Else
                GetIdx = FXMQD.GridM.Cell(Temnode.AbsIndex - 1, 3).Text & "-" & GetIdx
            End If
            Temnode = Temnode.Parent
        Loop

    End Function

    Public Sub OutPriceAnalysis_Bidde(ByVal ANode As Node)
        Dim j, t, TempRow As Integer

        Dim TempNode As Node

        For j = 1 To ANode.Nodes.Count
            TempNode = ANode.Nodes.Item(j)
            If Not TempNode Is Nothing Then
                TempRow = TempNode.AbsIndex - 1
                MsgBox(TempRow & "|" & FXMQD.GridM.Cell(TempRow, 6).Text & "|" & FXMQD.GridM.Cell(TempNode.Parent.AbsIndex - 1, 6).Text)
            End If
        Next

    End Sub


    ''' <summary>
    ''' Writes a unit-price analysis for each quota row (DEMC True on column 23) inside a section
    ''' signed 1, 2 or 11. Each analysis is one line per resource listed in column 41, followed by
    ''' nine fixed summary lines taken from columns 25 and 27. Count restarts at 1 for each quota
    ''' and feeds pran_Idx through GetTreedxIndex("", Count).
    ''' </summary>
    Public Function OutPriceAnalysis_Bid() As Boolean
        Dim ItemIndex, CalcIndex As Integer
        Dim AStrSql As String
        Dim Temp As String
        Dim AGrid As FlexCell.Grid
        Dim PrymMode As Integer
        Dim ANode As Node
        Dim Acode, ADefine, BaseData As String
        Dim ASplit() As String
        Dim ACalc() As String
        Dim QuotaID As String
        Dim TempReil As Double

        Dim BudgetID As String

        Acode = ""
        QuotaID = ""
        Temp = ""
        Dim strJDXS As Double, Count As Integer
        strJDXS = GetPValuebyCode("JDXS")

        Dim t, TempBaseamount, BaseT As Double

        Dim TempType, Jobcontent As String

        With FXMQD.GridM


            For ItemIndex = 1 To .Rows - 1

                ' ASplit is read from column 26 here, but for quota rows it is replaced by column
                ' 25 before use.
                ASplit = Split(.Cell(ItemIndex, 26).Text, ",")

                ANode = m_Root.FindNode(ItemIndex + 1)



                ' Section headers set the manage-node ID and measures or other headers clear it.
                ' Quota rows are analysed only while it is set.
                If (.Cell(ItemIndex, 21).Tag = "1") Or (.Cell(ItemIndex, 21).Tag = "2") Or (.Cell(ItemIndex, 21).Tag = "11") Then
                    Acode = .Cell(ItemIndex, 1).Tag
                ElseIf .Cell(ItemIndex, 21).Tag = "4" Or .Cell(ItemIndex, 21).Tag = "5" Then
                    Acode = ""
                ElseIf DEMC(.Cell(ItemIndex, 23).Text) And Acode <> "" Then
                    Count = 1


                    QuotaID = .Cell(ItemIndex, 1).Tag

                    Jobcontent = .Cell(ItemIndex, 41).Text


                    If .Cell(ItemIndex, 12).DoubleValue = 0 Then
                        BaseT = 1
                    Else
                        BaseT = .Cell(ItemIndex, 12).DoubleValue
                    End If
                    ASplit = Split(.Cell(ItemIndex, 25).Text, ",")


                    If Jobcontent <> "" Then
                        ' Column 41 holds code,amount,coefficient triples. A triple with an empty
                        ' code or a zero amount is skipped and does not advance Count.
                        For CalcIndex = 0 To Jobcontent.Split(",").Length / 3 - 1
                            If Jobcontent.Split(",").GetValue(CalcIndex * 3) <> "" And Val(Jobcontent.Split(",").GetValue(CalcIndex * 3 + 1)) <> 0 Then
                                Temp = GetTenderBasicInfo(Jobcontent.Split(",").GetValue(CalcIndex * 3), 1)

                                ' TempReil is price × amount × coefficient, with the price taken
                                ' from field 4 of GetTenderBasicInfo(code, 1).
                                TempReil = Val(Temp.Split("|").GetValue(4)) * Val(Jobcontent.Split(",").GetValue(CalcIndex * 3 + 1)) * Val(Jobcontent.Split(",").GetValue(CalcIndex * 3 + 2))


                                PrymMode = DM.gljfl(Jobcontent.Split(",").GetValue(CalcIndex * 3))
                                ' For the listed PrymMode values the product is divided by 100,
                                ' the coefficient is written as MacPrice and the bare amount as
                                ' MacAmount. Otherwise MacPrice is the resource price and
                                ' MacAmount is amount × coefficient. Example: price 20, amount 3
                                ' and coefficient 2 give 6 × 20 = 120 normally, but amount 3,
                                ' price 2 and total 1.2 for a listed value.
                                If PrymMode = "11" Or PrymMode = "21" Or PrymMode = "22" Or PrymMode = "23" Or PrymMode = "31" Or PrymMode = "32" Or PrymMode = "33" Or PrymMode = "35" Then

                                    TempReil = TempReil / 100
                                    t = Val(Jobcontent.Split(",").GetValue(CalcIndex * 3 + 2))
                                    TempBaseamount = Val(Jobcontent.Split(",").GetValue(CalcIndex * 3 + 1))

                                Else

                                    t = Temp.Split("|").GetValue(4)
                                    TempBaseamount = Val(Jobcontent.Split(",").GetValue(CalcIndex * 3 + 1)) * Val(Jobcontent.Split(",").GetValue(CalcIndex * 3 + 2))
                                End If

                                BaseData = TempReil

                                AStrSql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                                AStrSql = AStrSql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                                AStrSql = AStrSql & "('" & ZT_PGuid & "','" & SqlText(Acode) & "','" & SqlText(QuotaID) & "','" & SqlText(.Cell(ItemIndex, 1).Tag) & "'"

                                ' Fields 0, 2 and 3 of the GetTenderBasicInfo result fill the
                                ' resource ID, name and unit. pran_FixAmount joins columns 28 and
                                ' 10.
                                AStrSql = AStrSql & ",'" & SqlText(Temp.Split("|").GetValue(0)) & "','" & GetTreedxIndex("", Count) & "', '" & SqlText(.Cell(ItemIndex, 43).Tag) & "', '" & SqlText(.Cell(ItemIndex, 5).Text) & "','" & SqlText(.Cell(ItemIndex, 30).Text) & "'"

                                AStrSql = AStrSql & ",'" & SqlText(.Cell(ItemIndex, 28).Text & .Cell(ItemIndex, 10).Text) & "','" & SqlText(Temp.Split("|").GetValue(2)) & "','" & SqlText(Temp.Split("|").GetValue(3)) & "','" & TempBaseamount & "'"

                                AStrSql = AStrSql & ",'" & t & "'," & BaseData
                                AStrSql = AStrSql & ",2," & GetBasictypeByCode(Jobcontent.Split(",").GetValue(CalcIndex * 3)) & " ,'" & SqlText(.Cell(ItemIndex, 20).Text) & "')"


                                CNN.Execute(AStrSql)
                                Count = Count + 1
                            End If
                        Next
                    End If


                    ' Column 27 is a comma list read by position: fields 3, 5 to 12, 19, 29 and 32
                    ' feed the summary lines, so it must hold at least 33 fields. Column 25 must
                    ' supply four rates, which are shown with a % sign.
                    ACalc = Split(.Cell(ItemIndex, 27).Text, ",")



                    ' Summary lines carry a new GUID in place of a resource ID. Their
                    ' pran_CostType codes are 4, 5, 7, 8, 12, 9, 10, 999 and 13, in that order,
                    ' for direct-cost subtotal, measures, indirect cost, profit, labour
                    ' adjustment, material adjustment, tax, total and unit price.
                    AStrSql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    AStrSql = AStrSql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    AStrSql = AStrSql & "('" & ZT_PGuid & "','" & SqlText(Acode) & "','" & SqlText(QuotaID) & "','" & SqlText(.Cell(ItemIndex, 1).Tag) & "'"

                    AStrSql = AStrSql & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", Count) & "', '" & SqlText(.Cell(ItemIndex, 43).Tag) & "', '" & SqlText(.Cell(ItemIndex, 5).Text) & "','" & SqlText(.Cell(ItemIndex, 30).Text) & "'"
                    AStrSql = AStrSql & ",'" & SqlText(.Cell(ItemIndex, 28).Text & .Cell(ItemIndex, 10).Text) & "','直接工程费小计','元',''" & ",''," & Val(ACalc(3))

                    AStrSql = AStrSql & ",2,4 ,'')"


                    CNN.Execute(AStrSql)
                    Count = Count + 1

                    AStrSql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    AStrSql = AStrSql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    AStrSql = AStrSql & "('" & ZT_PGuid & "','" & SqlText(Acode) & "','" & SqlText(QuotaID) & "','" & SqlText(.Cell(ItemIndex, 1).Tag) & "'"

                    AStrSql = AStrSql & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", Count) & "', '" & SqlText(.Cell(ItemIndex, 43).Tag) & "', '" & SqlText(.Cell(ItemIndex, 5).Text) & "','" & SqlText(.Cell(ItemIndex, 30).Text) & "'"
                    ' Rate lines put the percentage in MacAmount, the base in MacPrice and the
                    ' result in MacTotal. The measures line, for example, uses the subtotal
                    ' ACalc(3) as its base and ACalc(5) as its result.
                    AStrSql = AStrSql & ",'" & SqlText(.Cell(ItemIndex, 28).Text & .Cell(ItemIndex, 10).Text) & "','措施费','元','" & SqlText(ASplit(0)) & "%'" & ",'" & Val(ACalc(3)) & "'," & Val(ACalc(5))

                    AStrSql = AStrSql & ",2,5 ,'')"
                    CNN.Execute(AStrSql)
                    Count = Count + 1

                    AStrSql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    AStrSql = AStrSql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    AStrSql = AStrSql & "('" & ZT_PGuid & "','" & SqlText(Acode) & "','" & SqlText(QuotaID) & "','" & SqlText(.Cell(ItemIndex, 1).Tag) & "'"

                    AStrSql = AStrSql & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", Count) & "', '" & SqlText(.Cell(ItemIndex, 43).Tag) & "', '" & SqlText(.Cell(ItemIndex, 5).Text) & "','" & SqlText(.Cell(ItemIndex, 30).Text) & "'"
                    AStrSql = AStrSql & ",'" & SqlText(.Cell(ItemIndex, 28).Text & .Cell(ItemIndex, 10).Text) & "','间接费','元','" & SqlText(ASplit(1)) & "%'" & ",'" & Val(ACalc(6)) & "'," & Val(ACalc(7))

                    AStrSql = AStrSql & ",2,7 ,'')"
                    CNN.Execute(AStrSql)
                    Count = Count + 1

                    AStrSql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    AStrSql = AStrSql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    AStrSql = AStrSql & "('" & ZT_PGuid & "','" & SqlText(Acode) & "','" & SqlText(QuotaID) & "','" & SqlText(.Cell(ItemIndex, 1).Tag) & "'"

                    AStrSql = AStrSql & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", Count) & "', '" & SqlText(.Cell(ItemIndex, 43).Tag) & "', '" & SqlText(.Cell(ItemIndex, 5).Text) & "','" & SqlText(.Cell(ItemIndex, 30).Text) & "'"
                    AStrSql = AStrSql & ",'" & SqlText(.Cell(ItemIndex, 28).Text & .Cell(ItemIndex, 10).Text) & "','利润','元','" & SqlText(ASplit(2)) & "%'" & ",'" & Val(ACalc(8)) & "'," & Val(ACalc(9))

                    AStrSql = AStrSql & ",2,8 ,'')"
                    CNN.Execute(AStrSql)
                    Count = Count + 1

                    AStrSql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    AStrSql = AStrSql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    AStrSql = AStrSql & "('" & ZT_PGuid & "','" & SqlText(Acode) & "','" & SqlText(QuotaID) & "','" & SqlText(.Cell(ItemIndex, 1).Tag) & "'"

                    AStrSql = AStrSql & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", Count) & "', '" & SqlText(.Cell(ItemIndex, 43).Tag) & "', '" & SqlText(.Cell(ItemIndex, 5).Text) & "','" & SqlText(.Cell(ItemIndex, 30).Text) & "'"
                    AStrSql = AStrSql & ",'" & SqlText(.Cell(ItemIndex, 28).Text & .Cell(ItemIndex, 10).Text) & "','人工补差','元',''" & ",''," & Val(ACalc(29))

                    AStrSql = AStrSql & ",2,12 ,'')"
                    CNN.Execute(AStrSql)
                    Count = Count + 1

                    AStrSql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    AStrSql = AStrSql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    AStrSql = AStrSql & "('" & ZT_PGuid & "','" & SqlText(Acode) & "','" & SqlText(QuotaID) & "','" & SqlText(.Cell(ItemIndex, 1).Tag) & "'"

                    AStrSql = AStrSql & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", Count) & "', '" & SqlText(.Cell(ItemIndex, 43).Tag) & "', '" & SqlText(.Cell(ItemIndex, 5).Text) & "','" & SqlText(.Cell(ItemIndex, 30).Text) & "'"
                    AStrSql = AStrSql & ",'" & SqlText(.Cell(ItemIndex, 28).Text & .Cell(ItemIndex, 10).Text) & "','材料补差','元',''" & ",''," & Val(ACalc(10))

                    AStrSql = AStrSql & ",2,9 ,'')"
                    CNN.Execute(AStrSql)
                    Count = Count + 1

                    AStrSql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    AStrSql = AStrSql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    AStrSql = AStrSql & "('" & ZT_PGuid & "','" & SqlText(Acode) & "','" & SqlText(QuotaID) & "','" & SqlText(.Cell(ItemIndex, 1).Tag) & "'"

                    AStrSql = AStrSql & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", Count) & "', '" & SqlText(.Cell(ItemIndex, 43).Tag) & "', '" & SqlText(.Cell(ItemIndex, 5).Text) & "','" & SqlText(.Cell(ItemIndex, 30).Text) & "'"
                    AStrSql = AStrSql & ",'" & SqlText(.Cell(ItemIndex, 28).Text & .Cell(ItemIndex, 10).Text) & "','税金','元','" & SqlText(ASplit(3)) & "%'" & ",'" & Val(ACalc(11)) & "'," & Val(ACalc(12))

                    AStrSql = AStrSql & ",2,10 ,'')"
                    CNN.Execute(AStrSql)
                    Count = Count + 1

                    AStrSql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    AStrSql = AStrSql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    AStrSql = AStrSql & "('" & ZT_PGuid & "','" & SqlText(Acode) & "','" & SqlText(QuotaID) & "','" & SqlText(.Cell(ItemIndex, 1).Tag) & "'"

                    AStrSql = AStrSql & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", Count) & "', '" & SqlText(.Cell(ItemIndex, 43).Tag) & "', '" & SqlText(.Cell(ItemIndex, 5).Text) & "','" & SqlText(.Cell(ItemIndex, 30).Text) & "'"
                    AStrSql = AStrSql & ",'" & SqlText(.Cell(ItemIndex, 28).Text & .Cell(ItemIndex, 10).Text) & "','合计','元',''" & ",''," & Val(ACalc(19))

                    AStrSql = AStrSql & ",2,999,'')"
                    CNN.Execute(AStrSql)
                    Count = Count + 1

                    AStrSql = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    AStrSql = AStrSql & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    AStrSql = AStrSql & "('" & ZT_PGuid & "','" & SqlText(Acode) & "','" & SqlText(QuotaID) & "','" & SqlText(.Cell(ItemIndex, 1).Tag) & "'"

                    AStrSql = AStrSql & ",'" & System.Guid.NewGuid.ToString.ToUpper & "','" & GetTreedxIndex("", Count) & "', '" & SqlText(.Cell(ItemIndex, 43).Tag) & "', '" & SqlText(.Cell(ItemIndex, 5).Text) & "','" & SqlText(.Cell(ItemIndex, 30).Text) & "'"
                    AStrSql = AStrSql & ",'" & SqlText(.Cell(ItemIndex, 28).Text & .Cell(ItemIndex, 10).Text) & "','单价','元',''" & ",''," & Val(ACalc(32))

                    AStrSql = AStrSql & ",2,13,'')"
                    CNN.Execute(AStrSql)
                    Count = Count + 1

                End If
            Next

        End With


        Return True

    End Function

    ''' <summary>
    ''' Returns "price|category|second price" from column 5, the material-category column and column
    ''' 6 of the first material row with the matching code. An unknown code yields "|", which splits
    ''' into two empty fields. Concrete analysis then matches no category, and machinery analysis
    ''' gets a price of 0.
    ''' </summary>
    Public Function GetBasicPrice(ByVal Acode As String) As String
        Dim ValueCount As Integer


        Dim AGrid As FlexCell.Grid
        AGrid = FCLK.GRID1

        For ValueCount = 1 To AGrid.Rows - 1

            If AGrid.Cell(ValueCount, 1).Text = Acode Then
                '添加用材料分类字段来存放材料分类以区分是砂 石 还是石灰石

                GetBasicPrice = AGrid.Cell(ValueCount, 5).Text & "|" & AGrid.Cell(ValueCount, GRID_COL("材料分类")).Text & "|" & AGrid.Cell(ValueCount, 6).Text
                Exit Function

            End If
        Next

        GetBasicPrice = "|"
    End Function

    ''' <summary>
    ''' Writes one mix-analysis row per concrete entry that has non-zero usage in column 15 and a
    ''' mix definition in column 12, numbering the rows 1, 2, 3 and so on in coan_Idx. Each
    ''' component's category from GetBasicPrice selects one of six four-slot groups in BaseCal:
    ''' amount, price, total and the column-6 price.
    ''' </summary>
    Public Function OutConcreteAnalysis_Bid() As Boolean
        Dim ItemIndex As Integer
        Dim i As Integer
        Dim AStrSql As String
        Dim Temp As String
        Dim AGrid As FlexCell.Grid
        Dim Count As Integer

        Dim BaseCal(0 To 24) As String
        Dim Cal() As String
        Dim BaseMaterial() As String

        Dim JobContent, BudgetID As String

        Dim Code As String

        AGrid = FHNTK.BG_HNT

        Count = 1

        For ItemIndex = 1 To AGrid.Rows - 1

            If AGrid.Cell(ItemIndex, 15).DoubleValue <> 0 And AGrid.Cell(ItemIndex, 12).Text <> "" Then





                ' All 24 slots are reset to "0" for each row, so a component missing from the mix
                ' is written as zero.
                For i = 0 To 23
                    BaseCal(i) = "0"
                Next

                Cal = Split(AGrid.Cell(ItemIndex, 12).Text, ",")

                ' Column 12 holds code,amount,coefficient triples. The amount is
                ' FormatAmount(amount × coefficient) and the total is Formatprice(price × that
                ' formatted amount): amount 300, coefficient 1.02 and price 0.5 start from 306 and
                ' 0.5 × the formatted 306. The amount field is multiplied without Val, so it must
                ' be numeric text.
                For i = 0 To Cal.Length / 3 - 1

                    If Cal(i * 3) <> "" Then

                        BaseMaterial = Split(GetBasicPrice(Cal(i * 3)), "|")
                        ' Categories are compared with the exact text of the material-category
                        ' column. A category that matches no case leaves its slots at zero, and a
                        ' later component of the same category overwrites an earlier one.
                        Select Case BaseMaterial(1)
                            Case "水泥"
                                BaseCal(0) = FormatAmount(Cal(i * 3 + 1) * Val(Cal(i * 3 + 2)))
                                BaseCal(1) = Val(BaseMaterial(0))
                                BaseCal(2) = Formatprice(Val(BaseMaterial(0)) * Val(BaseCal(0)))
                                BaseCal(3) = Val(BaseMaterial(2))

                            Case "砂"
                                BaseCal(4) = FormatAmount(Cal(i * 3 + 1) * Val(Cal(i * 3 + 2)))
                                BaseCal(5) = Val(BaseMaterial(0))
                                BaseCal(6) = Formatprice(Val(BaseMaterial(0)) * Val(BaseCal(4)))
                                BaseCal(7) = Val(BaseMaterial(2))


                            Case "碎石", "卵石", "石子"
                                BaseCal(8) = FormatAmount(Cal(i * 3 + 1) * Val(Cal(i * 3 + 2)))
                                BaseCal(9) = Val(BaseMaterial(0))
                                BaseCal(10) = Formatprice(Val(BaseMaterial(0)) * Val(BaseCal(8)))
                                BaseCal(11) = Val(BaseMaterial(2))

                            Case "水"
                                BaseCal(12) = FormatAmount(Cal(i * 3 + 1) * Val(Cal(i * 3 + 2)))
                                BaseCal(13) = Val(BaseMaterial(0))
                                BaseCal(14) = Formatprice(Val(BaseMaterial(0)) * Val(BaseCal(12)))
                                BaseCal(15) = Val(BaseMaterial(2))

                            Case "粉煤灰"

                                BaseCal(16) = FormatAmount(Cal(i * 3 + 1) * Val(Cal(i * 3 + 2)))
                                BaseCal(17) = Val(BaseMaterial(0))
                                BaseCal(18) = Formatprice(Val(BaseMaterial(0)) * Val(BaseCal(16)))
                                BaseCal(19) = Val(BaseMaterial(2))

                            Case "外加剂"
                                BaseCal(20) = FormatAmount(Cal(i * 3 + 1) * Val(Cal(i * 3 + 2)))
                                BaseCal(21) = Val(BaseMaterial(0))
                                BaseCal(22) = Formatprice(Val(BaseMaterial(0)) * Val(BaseCal(20)))
                                BaseCal(23) = Val(BaseMaterial(2))

                        End Select


                    End If
                Next

                ' This reuses the Tag OutBasicListFX_Bid gave the row, so coan_ConcreteID equals
                ' that row's blfx_BasicListFXID.
                If AGrid.Cell(ItemIndex, 1).Tag = "" Then AGrid.Cell(ItemIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper

                AStrSql = "INSERT INTO td_ConcreteAnalysis_Bid (coan_ProjectID,coan_ConcreteID,coan_Idx,coan_Code,coan_Name,coan_Spec,coan_Unit,coan_Grade,coan_Price"
                AStrSql = AStrSql & ",coan_SNAmount,coan_SNPrice,coan_SNTotal,Coan_SNBCPrice,coan_ShaAmount,coan_ShaPrice,coan_ShaTotal,Coan_ShaBCPrice,coan_ShiAmount,coan_ShiPrice,coan_ShiTotal,Coan_ShiBCPrice"
                AStrSql = AStrSql & ",coan_ShuiAmount,coan_ShuiPrice,coan_ShuiTotal,Coan_ShuiBCPrice,coan_FMHAmount,coan_FMHPrice,coan_FMHTotal,Coan_FMHBCPrice,coan_WJJAmount,coan_WJJPrice,Coan_WJJBCPrice"
                AStrSql = AStrSql & ",coan_WJJTotal,coan_CLJC,coan_SHB) values "

                AStrSql = AStrSql & "('" & ZT_PGuid & "','" & SqlText(AGrid.Cell(ItemIndex, 1).Tag) & "','" & (Count) & "','" & SqlText(AGrid.Cell(ItemIndex, 1).Text) & "'"
                ' The name joins columns 3 and 4. Columns 5, 8, 6 and 9 supply spec, unit, grade
                ' and price, and columns 10 and 7 go to coan_CLJC and coan_SHB.
                AStrSql = AStrSql & ",'" & SqlText(AGrid.Cell(ItemIndex, 3).Text & AGrid.Cell(ItemIndex, 4).Text) & "','" & SqlText(AGrid.Cell(ItemIndex, 5).Text) & "', '" & SqlText(AGrid.Cell(ItemIndex, 8).Text) & "','" & SqlText(AGrid.Cell(ItemIndex, 6).Text) & "'," & AGrid.Cell(ItemIndex, 9).DoubleValue

                AStrSql = AStrSql & ",'" & BaseCal(0) & "'," & BaseCal(1) & "," & BaseCal(2) & "," & BaseCal(3)
                AStrSql = AStrSql & ",'" & BaseCal(4) & "'," & BaseCal(5) & "," & BaseCal(6) & "," & BaseCal(7)
                AStrSql = AStrSql & ",'" & BaseCal(8) & "'," & BaseCal(9) & "," & BaseCal(10) & "," & BaseCal(11)
                AStrSql = AStrSql & ",'" & BaseCal(12) & "'," & BaseCal(13) & "," & BaseCal(14) & "," & BaseCal(15)
                AStrSql = AStrSql & ",'" & BaseCal(16) & "'," & BaseCal(17) & "," & BaseCal(18) & "," & BaseCal(19)
                AStrSql = AStrSql & ",'" & BaseCal(20) & "'," & BaseCal(21) & "," & BaseCal(23) & "," & BaseCal(22)
                AStrSql = AStrSql & "," & AGrid.Cell(ItemIndex, 10).DoubleValue & ",'" & SqlText(AGrid.Cell(ItemIndex, 7).Text) & "')"

                CNN.Execute(AStrSql)
                Count = Count + 1

            End If

        Next


        Return True

    End Function

    ''' <summary>
    ''' Writes one machinery-analysis row per machine with non-zero usage in column 15 and a
    ''' component list in column 12, numbered from 1 in maan_Idx. Column 12 holds code,amount pairs,
    ''' and eight fixed codes fill the amount, price and total groups in column order. C0002 goes to
    ''' RG, C0100 to QY, C0101 to CY, C0102 to Dian, C0103 to Feng, C0104 to Shui, C0106 to MC and
    ''' C0105 to Mei.
    ''' </summary>
    Public Function OutMachineryAnalysis_Bid() As Boolean
        Dim ItemIndex As Integer
        Dim i As Integer
        Dim AStrSql As String
        Dim AGrid As FlexCell.Grid
        Dim Count As Integer

        Dim BaseCal(0 To 24) As String
        Dim Cal() As String
        Dim BaseMaterial() As String

        Dim JobContent, BudgetID As String

        Dim Code As String

        AGrid = FJXK.GRID1

        Count = 1

        For ItemIndex = 1 To AGrid.Rows - 1

            If AGrid.Cell(ItemIndex, 15).DoubleValue <> 0 And AGrid.Cell(ItemIndex, 12).Text <> "" Then

                For i = 0 To 23
                    BaseCal(i) = "0"
                Next

                Cal = Split(AGrid.Cell(ItemIndex, 12).Text, ",")

                For i = 0 To Cal.Length / 2 - 1

                    If Cal(i * 2) <> "" Then

                        BaseMaterial = Split(GetBasicPrice(Cal(i * 2)), "|")

                        Select Case Cal(i * 2)
                            Case "C0002"
                                BaseCal(0) = Val(Cal(i * 2 + 1))
                                BaseCal(1) = Val(BaseMaterial(0))
                                ' The total is price × amount without rounding, unlike the
                                ' concrete export, so amount 2.5 at price 4 gives 10. An unknown
                                ' code gets an empty price, so its price and total become 0 while
                                ' its amount is kept.
                                BaseCal(2) = Val(BaseMaterial(0)) * Val(Cal(i * 2 + 1))

                            Case "C0100"
                                BaseCal(3) = Val(Cal(i * 2 + 1))
                                BaseCal(4) = Val(BaseMaterial(0))
                                BaseCal(5) = Val(BaseMaterial(0)) * Val(Cal(i * 2 + 1))

                            Case "C0101"
                                BaseCal(6) = Val(Cal(i * 2 + 1))
                                BaseCal(7) = Val(BaseMaterial(0))
                                BaseCal(8) = Val(BaseMaterial(0)) * Val(Cal(i * 2 + 1))

                            Case "C0102"
                                BaseCal(9) = Val(Cal(i * 2 + 1))
                                BaseCal(10) = Val(BaseMaterial(0))
                                BaseCal(11) = Val(BaseMaterial(0)) * Val(Cal(i * 2 + 1))

                            Case "C0103"
                                BaseCal(12) = Val(Cal(i * 2 + 1))
                                BaseCal(13) = Val(BaseMaterial(0))
                                BaseCal(14) = Val(BaseMaterial(0)) * Val(Cal(i * 2 + 1))

                            Case "C0104"
                                BaseCal(15) = Val(Cal(i * 2 + 1))
                                BaseCal(16) = Val(BaseMaterial(0))
                                BaseCal(17) = Val(BaseMaterial(0)) * Val(Cal(i * 2 + 1))

                            Case "C0106"
                                BaseCal(18) = Val(Cal(i * 2 + 1))
                                BaseCal(19) = Val(BaseMaterial(0))
                                BaseCal(20) = Val(BaseMaterial(0)) * Val(Cal(i * 2 + 1))

                            Case "C0105"
                                BaseCal(21) = Val(Cal(i * 2 + 1))
                                BaseCal(22) = Val(BaseMaterial(0))
                                BaseCal(23) = Val(BaseMaterial(0)) * Val(Cal(i * 2 + 1))


                        End Select
                    End If
                Next

                ' This reuses the Tag OutBasicListFX_Bid gave the row, so maan_MachineryID equals
                ' that row's blfx_BasicListFXID.
                If AGrid.Cell(ItemIndex, 1).Tag = "" Then AGrid.Cell(ItemIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper

                AStrSql = "INSERT INTO td_MachineryAnalysis_Bid(maan_ProjectID,maan_MachineryID,maan_Idx,maan_Code,maan_Name,maan_Spec,maan_Unit,maan_Price,maan_FirPrice,maan_SecPrice"
                AStrSql = AStrSql & ",maan_RGAmount,maan_RGPrice,maan_RGTotal,maan_QYAmount,maan_QYPrice,maan_QYTotal,maan_CYAmount,maan_CYPrice"
                AStrSql = AStrSql & ",maan_CYTotal,maan_DianAmount,maan_DianPrice,maan_DianTotal,maan_FengAmount,maan_FengPrice,maan_FengTotal,maan_ShuiAmount"
                AStrSql = AStrSql & ",maan_ShuiPrice,maan_ShuiTotal,maan_MCAmount,maan_MCPrice,maan_MCTotal,maan_MeiAmount,maan_MeiPrice,maan_MeiTotal,maan_JXJC) values "

                AStrSql = AStrSql & "('" & ZT_PGuid & "','" & SqlText(AGrid.Cell(ItemIndex, 1).Tag) & "'," & (Count) & ",'" & SqlText(AGrid.Cell(ItemIndex, 1).Text) & "','" & SqlText(AGrid.Cell(ItemIndex, 2).Text) & "'"

                ' Price, first price and second price come from columns 5, 9 and 10, and maan_JXJC
                ' is taken from column 6 at the end of the statement.
                AStrSql = AStrSql & ",'" & SqlText(AGrid.Cell(ItemIndex, 3).Text) & "','" & SqlText(AGrid.Cell(ItemIndex, 4).Text) & "'," & AGrid.Cell(ItemIndex, 5).DoubleValue & "," & AGrid.Cell(ItemIndex, 9).DoubleValue & "," & AGrid.Cell(ItemIndex, 10).DoubleValue

                AStrSql = AStrSql & ",'" & BaseCal(0) & "'," & BaseCal(1) & "," & BaseCal(2)
                AStrSql = AStrSql & ",'" & BaseCal(3) & "'," & BaseCal(4) & "," & BaseCal(5)
                AStrSql = AStrSql & ",'" & BaseCal(6) & "'," & BaseCal(7) & "," & BaseCal(8)
                AStrSql = AStrSql & ",'" & BaseCal(9) & "'," & BaseCal(10) & "," & BaseCal(11)
                AStrSql = AStrSql & ",'" & BaseCal(12) & "'," & BaseCal(13) & "," & BaseCal(14)
                AStrSql = AStrSql & ",'" & BaseCal(15) & "'," & BaseCal(16) & "," & BaseCal(17)
                AStrSql = AStrSql & ",'" & BaseCal(18) & "'," & BaseCal(19) & "," & BaseCal(20)
                AStrSql = AStrSql & ",'" & BaseCal(21) & "'," & BaseCal(22) & "," & BaseCal(23)
                AStrSql = AStrSql & "," & AGrid.Cell(ItemIndex, 6).DoubleValue & ")"

                CNN.Execute(AStrSql)
                Count = Count + 1

            End If

        Next


        Return True

    End Function


End Class
