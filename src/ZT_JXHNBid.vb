' Exports the open project from the grids of FXMQD, FCLK, FJXK and FHNTK into a bid database.
' Button_Click copies a template file to a working path, opens CNN, then runs the Out* methods in
' a fixed order, and finally copies the working file to the path the user typed. Each Out* method
' walks one grid, builds INSERT statements by string concatenation, passes text values through
' SqlText, and runs them on CNN. Every INSERT carries ZT_PGuid as its project key. GUIDs that
' early steps write into grid cell tags (section rows in OutManageNode, bill rows in
' OutBudgetNode) are read back by later steps as foreign keys, so the call order in Button_Click
' matters. Imports System.Math makes the bare Round calls below resolve to Math.Round, which
' rounds halves to even (1.5 to 2, 0.5 to 0).
Imports System.Math
Public Class ZT_JXHNBid
    ''' <summary>
    ''' Button_Click sets this to True before each export, and in this class only OutBidInfo clears
    ''' it. Button_Click reads it only after the file copy to pick the success or failure message,
    ''' so clearing it does not stop the remaining export steps.
    ''' </summary>
    Dim mysuccess As Boolean
    Dim myDataAdapter As OleDb.OleDbDataAdapter
    Dim myDataSet As DataSet
    Dim intTopRow As Integer
    Dim intCurrentCol As Integer
    ''' <summary>
    ''' Scans FXMQD.GridM from row 0 and returns the first row whose column-21 tag equals Asign, or
    ''' -1. Button_Click passes the section signs 1, 2, 11, 4 and 5, so for each sign only the first
    ''' matching row and the rows under it are exported.
    ''' </summary>
    Public Function GetPositionBySign(ByVal Asign As String) As Integer
        Dim I As Integer
        With FXMQD.GridM
            For I = 0 To .Rows - 1
                If .Cell(I, 21).Tag = Asign Then
                    GetPositionBySign = I
                    Exit Function
                End If
            Next
        End With
        ' Reached only when no row matched. Callers test for -1 and skip that section without any
        ' message.
        GetPositionBySign = -1
    End Function
    ''' <summary>
    ''' Runs the whole export. It checks the target path, prepares the project GUID and the working
    ''' file, connects, then calls the Out* steps in an order where GUID-producing steps come before
    ''' the steps that read those GUIDs. Steps before the Try, such as the template copy, are
    ''' outside the cleanup handler, so their exceptions leave any working file in place.
    ''' </summary>
    Public Sub Button_Click()
        Dim FName As String
        Dim J As Integer
        FName = Tenderfrm.TextBox1.Text
        Tenderfrm.ProgressBar1.Value = 0
        Tenderfrm.Label2.Text = ""
        ' A blank or whitespace-only path returns focus to the text box and ends here, before any
        ' file is deleted or created.
        If Trim(FName) = "" Then
            Tenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        Jllevel()
        ' A GUID is generated only when ZT_PGuid is empty. A second export in the same session
        ' reuses the same upper-case project id in every INSERT.
        If ZT_PGuid = "" Then
            ZT_PGuid = System.Guid.NewGuid.ToString.ToUpper
        End If
        ' The old file at the target path is removed first. If a later step throws, that path ends
        ' up with no file at all.
        If My.Computer.FileSystem.FileExists(FName) = True Then
            My.Computer.FileSystem.DeleteFile(FName)
        End If
        mysuccess = True
        initPath()
        Tenderfrm.Label2.Text = "正在准备导出数据..."
        Tenderfrm.ProgressBar1.Value = 10
        ' FileCopy overwrites ZT_TempPath, so each export starts from a fresh copy of the template
        ' instead of adding rows to an earlier working file.
        FileCopy(ZT_MbPath, ZT_TempPath)
        connectdatebase()
        Try
        Tenderfrm.Label2.Text = "正在导出项目划分表 ..."
        Tenderfrm.ProgressBar1.Value = 15
        ' OutProject and OutVerInfo write one row each and read no grid. The grid-driven steps
        ' start with OutManageNode below.
        OutProject()
        OutVerInfo()
        CLCXJS.Jsdjhejzj()
        CompelseBasic()
        CLSJCL.qddjfxb()
        ' Must run before the section exports and the analysis exports. This is where section rows
        ' with signs 1, 2 and 11 get their column-1 GUID tags, which OutBudgetNode writes as
        ' buno_ManageNodeID and which OutCostSum, OutBudgetBasicList_Bid, OutBudgetCalc_Bid and
        ' OutPriceAnalysis_Bid read as the manage-node key.
        OutManageNode()
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."
        ' Sign 1 is the first permanent-works section. The progress bar is not advanced for this
        ' step and stays at 15 until the next section.
        J = GetPositionBySign(1)
        If J <> -1 Then
            OutBudgetNode(J)
        End If
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 20
        J = GetPositionBySign(2)
        If J <> -1 Then
            OutBudgetNode(J)
        End If
        Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."
        Tenderfrm.ProgressBar1.Value = 25
        J = GetPositionBySign(11)
        If J <> -1 Then
            OutBudgetNode(J)
        End If
        Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."
        Tenderfrm.ProgressBar1.Value = 30
        ' Sign 4 goes to the measures table and sign 5 to the other-items table. Both methods key
        ' their rows with the all-zero GUID instead of a section GUID.
        J = GetPositionBySign(4)
        If J <> -1 Then
            OutMeasuresNode(J)
        End If
        Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
        Tenderfrm.ProgressBar1.Value = 35
        J = GetPositionBySign(5)
        If J <> -1 Then
            OutOtherNode(J)
        End If
        Tenderfrm.Label2.Text = "正在导出招标材料要求表..."
        Tenderfrm.ProgressBar1.Value = 40
        OutBasicList()
        Tenderfrm.Label2.Text = "正在导出工程造价汇总表..."
        Tenderfrm.ProgressBar1.Value = 45
        OutCostSum()
        Tenderfrm.Label2.Text = "正在导出投标信息表 ..."
        Tenderfrm.ProgressBar1.Value = 50
        ' OutBidInfo can clear mysuccess and return False, but that return value is ignored here,
        ' so the later exports still run.
        OutBidInfo()
        Tenderfrm.Label2.Text = "正在导出工料机汇总表 ..."
        Tenderfrm.ProgressBar1.Value = 55
        OutBasicListFX_Bid()
        Tenderfrm.Label2.Text = "正在导出清单工料机分析表 ..."
        Tenderfrm.ProgressBar1.Value = 60
        ' Reads the bill-row GUIDs that OutBudgetNode stored in column-1 tags. Moving this call
        ' above the section exports would write empty budget-node ids.
        OutBudgetBasicList_Bid()
        Tenderfrm.Label2.Text = "正在导出清单套价分析表 ..."
        Tenderfrm.ProgressBar1.Value = 70
        OutBudgetCalc_Bid()
        Tenderfrm.Label2.Text = "正在导出单价分析表 ..."
        Tenderfrm.ProgressBar1.Value = 75
        OutPriceAnalysis_Bid()
        Tenderfrm.Label2.Text = "正在导出混凝土配合比分析表 ..."
        Tenderfrm.ProgressBar1.Value = 85
        ' Runs after OutBasicListFX_Bid. For concrete rows with a non-zero column 15, that method
        ' has already assigned the column-1 tags, so coan_ConcreteID reuses the same GUID as
        ' blfx_BasicListFXID. OutMachineryAnalysis_Bid relies on the same link for machinery rows.
        OutConcreteAnalysis_Bid()
        Tenderfrm.Label2.Text = "正在导出施工机械台班分析表 ..."
        Tenderfrm.ProgressBar1.Value = 90
        OutMachineryAnalysis_Bid()
        UpdateBidFile()
        Tenderfrm.ProgressBar1.Value = 95
        Catch
            ' On any exception the connection is closed, the working file is deleted and the
            ' exception is rethrown. Since the target path was cleared earlier, no output file
            ' remains at all.
            Closeconnectdatebase()
            If My.Computer.FileSystem.FileExists(ZT_TempPath) Then
                My.Computer.FileSystem.DeleteFile(ZT_TempPath)
            End If
            Throw
        End Try
        ' The connection is closed before the copy, so the copy is made after all writes on CNN
        ' have finished.
        Closeconnectdatebase()
        ' The working file is copied to FName whether or not mysuccess is still True. Only the
        ' success branch deletes the working file and closes the form, so after a failed
        ' OutBidInfo the user's path still gets a file and the working copy stays on disk.
        FileCopy(ZT_TempPath, FName)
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
    ''' Writes the single td_Project row: the project name read with GetPValuebyCode("GCMC") and the
    ''' fixed type value 2.
    ''' </summary>
    Public Function OutProject() As Boolean
        Dim Str As String
        Str = "INSERT INTO  td_Project  (proj_ProjectID,proj_Name,proj_Type) values ("
        Str = Str & "'" & ZT_PGuid & "','"
        Str = Str & SqlText(GetPValuebyCode("GCMC")) & "',2)"
        CNN.Execute(Str)
        Return True
    End Function
    ''' <summary>
    ''' Writes one td_VerInfo row. ZT_AreaID and the constants 3 and 1 are concatenated without
    ''' quotes, so they reach the SQL as numeric literals.
    ''' </summary>
    Public Function OutVerInfo() As Boolean
        Dim Str As String
        Str = "INSERT INTO  td_VerInfo (vein_ProjectID,vein_AreaID,vein_Budget,vein_Struct) values ("
        Str = Str & "'" & ZT_PGuid & "'," & ZT_AreaID & "," & 3 & "," & 1 & ")"
        CNN.Execute(Str)
        Return True
    End Function
    ''' <summary>
    ''' Fills td_BidInfo from GetValueList and NetDog.dogCode. The UPDATE has no WHERE clause, so
    ''' every row in the table gets the same values. Unlike OutBidInfo, it does not check for an
    ''' empty write date.
    ''' </summary>
    Public Function UpdateBidinfo() As Boolean
        Dim Str As String
        Dim BiWriteDate As String = "", proName As String = ""
        Dim Bicorporate As String = "", Biwriter As String = ""
        GetValueList(BiWriteDate, proName, Bicorporate, Biwriter)
        Str = "update  td_BidInfo  set biin_ProjectID='" & ZT_PGuid & "',biin_Name='" & SqlText(proName) & "'"
        Str = Str & ",biin_Corporate='" & SqlText(Bicorporate) & "',biin_Writer='" & SqlText(Biwriter) & "'"
        Str = Str & ",biin_WriteDate='" & SqlText(BiWriteDate) & "',biin_bugdtdogid='" & SqlText(NetDog.dogCode.ToString) & "'"
        CNN.Execute(Str)
        Return True
    End Function
    ''' <summary>
    ''' Stores EncryptStr of the project name in FileSource. With no WHERE clause it changes every
    ''' BidFile row, and if the template's BidFile table is empty it changes nothing, because
    ''' nothing here inserts a row.
    ''' </summary>
    Public Function UpdateBidFile() As Boolean
        Dim ProjectName As String
        ProjectName = GetPValuebyCode("GCMC")
        Dim SQlStr As String
        SQlStr = "update BidFile set FileSource='" & SqlText(EncryptStr(ProjectName)) & "'"
        CNN.Execute(SQlStr)
        UpdateBidFile = True
    End Function
    ''' <summary>
    ''' Builds the three-level manage-node tree in td_ManageNode_Bid. It writes a root row with the
    ''' all-zero GUID, a single "单位工程" row keyed by row 1's tag, and one child row for each grid row
    ''' from row 2 down whose sign is 1, 2 or 11. Section rows get GUID tags here if they have none.
    ''' </summary>
    Public Function OutManageNode() As Boolean
        Dim MGuid, SQlStr As String
        ' Row 1's column-1 tag is used as is, with no GUID generated if it is empty. It becomes
        ' the id of the "单位工程" node and the parent of every section row, and OutCostSum writes the
        ' same tag as the manage id of its "单位工程" cost row.
        Dim TopGuid As String = FXMQD.GridM.Cell(1, 1).Tag
        Dim A As Integer
        ' State 0 is an ADO closed connection. Reconnecting here lets this method run even when
        ' CNN has not been opened by Button_Click.
        If CNN.State = 0 Then
            connectdatebase()
        End If
        SQlStr = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        SQlStr = SQlStr & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
        ' The root's total is row 1's column 17 plus column 18. For example, 1,000,000 and 50,000
        ' give 1,050,000. The same sum is written for the "单位工程" row and later as biin_Total in
        ' OutBidInfo.
        SQlStr = SQlStr & "('" & ZT_PGuid _
                & "','00000000-0000-0000-0000-000000000000','','001','','整体工程',0,0,0,0,1,1," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ")"

        CNN.Execute(SQlStr)
        SQlStr = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        SQlStr = SQlStr & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
        SQlStr = SQlStr & "('" & ZT_PGuid _
                & "','" & SqlText(TopGuid) & "','00000000-0000-0000-0000-000000000000','001001','','单位工程',1,1,0,0,0,0," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ")"


        CNN.Execute(SQlStr)
        ' A is the sequence number of exported sections. It becomes both mano_Code and the sibling
        ' position passed to GetTreedxIndex under "001001". Rows with other signs do not advance
        ' it: with sections signed 1, 4 and 11 in that order, the sign-1 row gets 1 and the
        ' sign-11 row gets 2.
        A = 1
        With FXMQD.GridM
            ' The loop starts at row 2, so row 1 is never exported as a section, even if it
            ' carries a sign.
            For i = 2 To .Rows - 1
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    If .Cell(i, 1).Tag = "" Then
                        ' The generated GUID is stored back into the grid. Later steps in this
                        ' export, and later exports in the same session, reuse the same
                        ' manage-node id for this section.
                        .Cell(i, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                    End If
                    MGuid = .Cell(i, 1).Tag

                    SQlStr = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
                    SQlStr = SQlStr & "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
                    SQlStr = SQlStr & "('" & ZT_PGuid _
                            & "','" & SqlText(MGuid) & "','" & SqlText(TopGuid) & "','" & GetTreedxIndex("001001", A) & "'," & A

                    ' The column-21 tag is appended without quotes as mano_SpecType, so the
                    ' section's sign number (1, 2 or 11) is stored in that column.
                    SQlStr = SQlStr & ",'" & SqlText(.Cell(i, 6).Text) & "',2,0," & .Cell(i, 21).Tag & ",1,0,0," & FXMQD.GridM.Cell(i, 17).DoubleValue + FXMQD.GridM.Cell(i, 18).DoubleValue & ")"
                    CNN.Execute(SQlStr)
                    A = A + 1
                End If
            Next
        End With
        Return True
    End Function
    ''' <summary>
    ''' Exports one section, whose header row is AIndex, into td_BudgetNode_Bid. The header is
    ''' written as a root with the all-zero GUID and IdxCode "001". Each later row is placed in a
    ''' tree using the level number in its column-5 tag, with a per-level stack of parent ids and
    ''' index codes. All rows carry the section's GUID as manage id.
    ''' </summary>
    Public Function OutBudgetNode(ByVal AIndex As Integer) As Boolean

        Dim BidPrice As Double, EquPrice As Double
        Dim I, J, K, StartIndex, BB, L As Integer
        ' BCode(level) holds the id of the latest row seen at that level and BIndex(level) its
        ' IdxCode. BPosition(level) is the next sibling position at that level. Levels index these
        ' 21-slot arrays, and a row reads slot J-1, so levels must be between 1 and 20.
        Dim BCode(20), BIndex(20) As String
        Dim BPosition(20) As Integer
        ' Every level starts at position 1, so the first child at any depth gets sibling position
        ' 1.
        For I = 0 To 19
            BPosition(I) = 1
        Next
        Dim Amanguid, sql As String, Ptext As String, tohter As Integer, tempur As Double
        Dim Spectype As Integer
        With FXMQD.GridM

            Amanguid = FXMQD.GridM.Cell(1, 1).Tag


            ' This is the section's GUID assigned in OutManageNode. It is written as
            ' buno_ManageNodeID on the header and on every row exported from this section.
            Ptext = FXMQD.GridM.Cell(AIndex, 1).Tag
            If Trim(.Cell(AIndex, 48).Text) = "1" Then
                tohter = 1
            Else
                tohter = 0
            End If
            sql = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
            sql = sql & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder,"
            sql = sql & "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,Buno_PriceTag) values "
            ' Header row values: the all-zero budget id, an empty parent, IdxCode "001", type 1,
            ' both HYDER prices 0, and its own price and total columns 15 to 18.
            sql = sql & "('" & ZT_PGuid _
                    & "','" & SqlText(Ptext) & "','00000000-0000-0000-0000-000000000000','','001','" _
                     & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text)
            sql = sql & "','" & SqlText(.Cell(AIndex, 10).Text) & "','1',0,0,0"
            sql = sql & "," & .Cell(AIndex, 15).DoubleValue & "," & .Cell(AIndex, 16).DoubleValue
            sql = sql & "," & .Cell(AIndex, 17).DoubleValue & "," & .Cell(AIndex, 18).DoubleValue & ",1,'" & SqlText(.Cell(AIndex, 20).Text) & "','" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text)

            sql = sql & "','" & SqlText(.Cell(AIndex, 5).Text) & "','" & SqlText(.Cell(AIndex, 33).Tag) & "')"
            CNN.Execute(sql)
            ' The header's level slot becomes the stack base. Its direct children therefore get
            ' the all-zero GUID as parent and IdxCodes built from "001".
            J = Int(.Cell(AIndex, 5).Tag)
            BCode(J) = "00000000-0000-0000-0000-000000000000"
            BIndex(J) = "001"
            ' The tree node for grid row r is FindNode(r + 1), matching the AbsIndex - 1
            ' conversions used elsewhere. The loop covers rows AIndex+1 through
            ' AIndex+ChildrenCount, so the section's rows must follow its header directly in the
            ' grid.
            For I = 1 To Module_tree.m_Root.FindNode(AIndex + 1).ChildrenCount
                BB = -1
                K = Int(.Cell(I + AIndex, 5).Tag)
                ' When this row is shallower than the previous one (J > K), the positions of all
                ' deeper levels reset to 1. This makes numbering restart under the new parent.
                If J > K Then
                    For L = K + 1 To 19
                        BPosition(L) = 1
                    Next
                End If

                If Trim(.Cell(I + AIndex, 48).Text) = "1" Then
                    tohter = 1
                Else
                    tohter = 0
                End If

                J = Int(.Cell(I + AIndex, 5).Tag)
                ' Example: header level 1, then rows at levels 2, 3, 3, 2, all exported. The first
                ' level-2 row takes position 1 under "001". The level-3 rows take positions 1 and
                ' 2 under it. At the second level-2 row, 3 > 2 resets deeper positions, and the
                ' row takes BPosition(2) = 2.
                StartIndex = BPosition(J)
                ' The GUID is assigned and BCode/BIndex are updated before the export test below.
                ' A row that is not exported still becomes the parent slot for any deeper rows
                ' that follow it.
                If .Cell(I + AIndex, 1).Tag = "" Then
                    .Cell(I + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If
                BCode(J) = .Cell(I + AIndex, 1).Tag
                BIndex(J) = GetTreedxIndex(BIndex(J - 1), StartIndex)

                ' BB becomes buno_Type. It is 1 when code (column 3) and name (column 6) are
                ' present and the amount (column 12) is blank. It is 2 when all three are present
                ' and DEMC rejects column 23. Every other row, including any row DEMC accepts,
                ' keeps -1 and is skipped.
                If .Cell(I + AIndex, 3).Text <> "" And .Cell(I + AIndex, 6).Text <> "" And .Cell(I + AIndex, 12).Text = "" Then
                    BB = 1
                ElseIf .Cell(I + AIndex, 3).Text <> "" And .Cell(I + AIndex, 6).Text <> "" And .Cell(I + AIndex, 12).Text <> "" And Not DEMC(.Cell(I + AIndex, 23).Text) Then
                    BB = 2
                End If
                If BB <> -1 Then
                    BidPrice = 0
                    EquPrice = 0
                    ' The sibling position advances only for exported rows, so skipped rows do not
                    ' use up positions.
                    BPosition(J) = StartIndex + 1
                    ' A blank or zero amount is written as 1.
                    If .Cell(I + AIndex, 12).DoubleValue = 0 Then
                        tempur = 1
                    Else
                        tempur = .Cell(I + AIndex, 12).DoubleValue
                    End If

                    If .Cell(I + AIndex, 23).Text = "暂定价项目" Then
                        Spectype = 1
                    Else
                        Spectype = 0
                    End If
                    ' The column-17 tag is a comma list. With more than one part, part 0 becomes
                    ' buno_BidPriceHyder. Example: "12.5,3,4.2,0" gives 12.5.
                    If .Cell(I + AIndex, 17).Tag.Split(",").Length > 1 Then
                        BidPrice = Val(.Cell(I + AIndex, 17).Tag.Split(",").GetValue(0))
                    End If
                    '单价构成-其中机械费
                    If .Cell(I + AIndex, 17).Tag.Split(",").Length > 3 Then
                        ' EquPrice needs more than three parts. "12.5,3,4.2,0" gives 4.2, but
                        ' "12.5,3,4.2" has only three parts, so EquPrice stays 0.
                        EquPrice = Val(.Cell(I + AIndex, 17).Tag.Split(",").GetValue(2))
                    End If

                    sql = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                    sql = sql & "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder, "
                    sql = sql & "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,Buno_PriceTag) values "
                    sql = sql & "('" & ZT_PGuid _
                            & "','" & SqlText(Ptext) & "','" & SqlText(.Cell(I + AIndex, 1).Tag) _
                            & "','" & SqlText(BCode(J - 1)) & "','" & BIndex(J) & "','" & SqlText(.Cell(I + AIndex, 3).Text) & "','" & SqlText(.Cell(I + AIndex, 6).Text)
                    sql = sql & "','" & SqlText(.Cell(I + AIndex, 10).Text) & "','" & tempur & "'," & BB
                    sql = sql & "," & BidPrice & "," & EquPrice
                    ' In VB string comparison Nothing equals the empty string, so a blank cell on
                    ' a provisional-price item ("暂定价项目") writes SQL NULL instead of 0. The same
                    ' test is repeated for columns 16, 17 and 18.
                    If .Cell(I + AIndex, 15).Text = Nothing And .Cell(I + AIndex, 23).Text = "暂定价项目" Then
                        sql = sql & ",null"
                    Else
                        sql = sql & "," & .Cell(I + AIndex, 15).DoubleValue
                    End If
                    If .Cell(I + AIndex, 16).Text = Nothing And .Cell(I + AIndex, 23).Text = "暂定价项目" Then
                        sql = sql & ",null"
                    Else
                        sql = sql & "," & .Cell(I + AIndex, 16).DoubleValue
                    End If
                    If .Cell(I + AIndex, 17).Text = Nothing And .Cell(I + AIndex, 23).Text = "暂定价项目" Then
                        sql = sql & ",null"
                    Else
                        sql = sql & "," & .Cell(I + AIndex, 17).DoubleValue
                    End If
                    If .Cell(I + AIndex, 18).Text = Nothing And .Cell(I + AIndex, 23).Text = "暂定价项目" Then
                        sql = sql & ",null"
                    Else
                        sql = sql & "," & .Cell(I + AIndex, 18).DoubleValue
                    End If
                    sql = sql & ",1,'" & SqlText(.Cell(I + AIndex, 20).Text) & "','" & SqlText(.Cell(I + AIndex, 19).Text) & "','" & SqlText(.Cell(I + AIndex, 7).Text)

                    sql = sql & "','" & SqlText(.Cell(I + AIndex, 5).Text) & "','" & SqlText(.Cell(I + AIndex, 33).Tag) & "')"
                    CNN.Execute(sql)

                End If
            Next
        End With
        Return True


    End Function
    ''' <summary>
    ''' Exports the sign-4 section into td_MeasuresNode_Bid. It uses the same level stack as
    ''' OutBudgetNode. Rows are exported when their column-20 tag is "1" instead of by the
    ''' code/name/amount test, and every row carries the all-zero GUID as manage id.
    ''' </summary>
    Public Function OutMeasuresNode(ByVal AIndex As Integer) As Boolean
        Dim I, J, K, StartIndex, BB As Integer
        Dim BCode(20), BIndex(20) As String
        Dim BPosition(20) As Integer
        For I = 0 To 19
            BPosition(I) = 1
        Next
        Dim Amanguid, sql As String, tempur, BillPrice As Double
        Dim Spectype As Integer
        With FXMQD.GridM

            ' Unlike OutBudgetNode, the section's own GUID is not used. Measures rows all share
            ' the all-zero manage id, which matches the type-2 row that OutCostSum writes.
            Amanguid = "00000000-0000-0000-0000-000000000000"
            sql = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
            sql = sql & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source,meno_JobContent,meno_JobIdentity,meno_Code) values "
            ' Header row values: the all-zero id and "001", type 1, memo from column 20, price
            ' from column 15, total from column 17, BidPriceHyder 0 and source 1.
            sql = sql & "('" & ZT_PGuid _
                    & "','" & Amanguid & "','00000000-0000-0000-0000-000000000000','','001','" _
                     & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) & "'"
            sql = sql & ",'" & SqlText(.Cell(AIndex, 10).Text) & "','1',1,'" & SqlText(.Cell(AIndex, 20).Text) & "'"
            sql = sql & "," & .Cell(AIndex, 15).DoubleValue & "," & .Cell(AIndex, 17).DoubleValue & ",0,1,'"

            sql = sql & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text)

            sql = sql & "','" & SqlText(.Cell(AIndex, 5).Text) & "')"
            CNN.Execute(sql)
            J = Int(.Cell(AIndex, 5).Tag)
            BCode(J) = "00000000-0000-0000-0000-000000000000"
            BIndex(J) = "001"
            ' The row range and the level-stack bookkeeping work as in OutBudgetNode: rows
            ' following the header, positions reset when the level rises, and BCode/BIndex updated
            ' even for rows that are not exported.
            For I = 1 To Module_tree.m_Root.FindNode(AIndex + 1).ChildrenCount
                K = Int(.Cell(I + AIndex, 5).Tag)
                If J > K Then
                    For BB = K + 1 To 19
                        BPosition(BB) = 1
                    Next
                End If


                J = Int(.Cell(I + AIndex, 5).Tag)
                StartIndex = BPosition(J)
                If .Cell(I + AIndex, 1).Tag = "" Then
                    .Cell(I + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If
                BCode(J) = .Cell(I + AIndex, 1).Tag
                BIndex(J) = GetTreedxIndex(BIndex(J - 1), StartIndex)

                ' Spectype becomes meno_Type: 1 for code and name with a blank amount, 2 for a
                ' priced row that DEMC rejects, otherwise 0. The export decision is separate, so a
                ' type-0 row is still written when its column-20 tag is "1".
                If .Cell(I + AIndex, 3).Text <> "" And .Cell(I + AIndex, 6).Text <> "" And .Cell(I + AIndex, 12).Text = "" Then
                    Spectype = 1
                ElseIf .Cell(I + AIndex, 3).Text <> "" And .Cell(I + AIndex, 6).Text <> "" And .Cell(I + AIndex, 12).Text <> "" And Not DEMC(.Cell(I + AIndex, 23).Text) Then
                    Spectype = 2
                Else
                    Spectype = 0
                End If
                ' Only rows whose trimmed column-20 tag is "1" are written and advance the sibling
                ' position. BillPrice restarts at 0, so a column-17 tag with fewer than two parts
                ' writes 0.
                If Trim(.Cell(I + AIndex, 20).Tag) = "1" Then
                    BillPrice = 0
                    BPosition(J) = StartIndex + 1
                    If .Cell(I + AIndex, 12).DoubleValue = 0 Then
                        tempur = 1
                    Else
                        tempur = .Cell(I + AIndex, 12).DoubleValue
                    End If
                    '单价构成-人工费 
                    If .Cell(I + AIndex, 17).Tag.Split(",").Length > 1 Then
                        BillPrice = Val(.Cell(I + AIndex, 17).Tag.Split(",").GetValue(0))
                    End If


                    sql = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                    sql = sql & "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source,meno_JobContent,meno_JobIdentity,meno_Code) values "
                    sql = sql & "('" & ZT_PGuid _
                            & "','" & Amanguid & "','" & SqlText(.Cell(I + AIndex, 1).Tag) _
                            & "','" & SqlText(BCode(J - 1)) & "','" & BIndex(J) & "','" & SqlText(.Cell(I + AIndex, 3).Text) & "','" & SqlText(.Cell(I + AIndex, 6).Text)
                    sql = sql & "','" & SqlText(.Cell(I + AIndex, 10).Text) & "','" & tempur & "'," & Spectype & ",'" & SqlText(.Cell(I + AIndex, 20).Text) & "'"
                    sql = sql & "," & .Cell(I + AIndex, 15).DoubleValue & "," & .Cell(I + AIndex, 17).DoubleValue & "," & BillPrice _
                            & ",1,'" & SqlText(.Cell(I + AIndex, 19).Text) & "','" & SqlText(.Cell(I + AIndex, 7).Text)

                    sql = sql & "','" & SqlText(.Cell(I + AIndex, 5).Text) & "')"
                    CNN.Execute(sql)
                End If
            Next
        End With
        Return True

    End Function
    ''' <summary>
    ''' Exports the sign-5 section into td_OtherNode_Bid in three parts. The header is written under
    ''' IdxCode "001001" with its own GUID. Its flagged descendants are written under it using the
    ''' level stack. A root row "001" with the all-zero GUID, which is the header's parent, is added
    ''' last.
    ''' </summary>
    Public Function OutOtherNode(ByVal AIndex As Integer) As Boolean
        Dim I, J, K, StartIndex, BB As Integer
        Dim BCode(20), BIndex(20) As String
        Dim BPosition(20) As Integer
        For I = 0 To 19
            BPosition(I) = 1
        Next
        Dim Amanguid As String = "00000000-0000-0000-0000-000000000000", sql As String _
                            , BillPrice, tempur, Sebttotal As Double
        Dim Spectype As Integer
        With FXMQD.GridM
            ' The header needs a real id here because, unlike the other section headers, it is
            ' exported under its own GUID and serves as the parent of its direct children.
            If .Cell(AIndex, 1).Tag = "" Then
                .Cell(AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
            End If
            ' The header total is captured before the loop and reused as both price and total of
            ' the root row written at the end.
            Sebttotal = .Cell(AIndex, 17).DoubleValue
            sql = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            sql = sql & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source,otno_PaySign) values "
            sql = sql & "('" & ZT_PGuid _
                    & "','" & Amanguid & "','" & _
                    SqlText(.Cell(AIndex, 1).Tag) & "','00000000-0000-0000-0000-000000000000','001001','"

            sql = sql & SqlText(.Cell(AIndex, 3).Text) & "','" & SqlText(.Cell(AIndex, 6).Text) & "'"
            sql = sql & ",'" & SqlText(.Cell(AIndex, 10).Text) & "','1'," & .Cell(AIndex, 15).DoubleValue
            sql = sql & "," & .Cell(AIndex, 17).DoubleValue
            sql = sql & ",'" & SqlText(.Cell(AIndex, 20).Text) & "',5,1,2)"
            CNN.Execute(sql)
            ' The stack base is the header itself: BCode holds its GUID and BIndex holds "001001".
            ' The first child level therefore gets the header as parent and IdxCodes under
            ' "001001".
            J = Int(.Cell(AIndex, 5).Tag)
            BCode(J) = .Cell(AIndex, 1).Tag
            BIndex(J) = "001001"
            For I = 1 To Module_tree.m_Root.FindNode(AIndex + 1).ChildrenCount

                K = Int(.Cell(I + AIndex, 5).Tag)
                If J > K Then
                    For BB = K + 1 To 19
                        BPosition(BB) = 1
                    Next
                End If


                J = Int(.Cell(I + AIndex, 5).Tag)
                StartIndex = BPosition(J)
                If .Cell(I + AIndex, 1).Tag = "" Then
                    .Cell(I + AIndex, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                End If
                BCode(J) = .Cell(I + AIndex, 1).Tag
                BIndex(J) = GetTreedxIndex(BIndex(J - 1), StartIndex)

                ' Like the measures export, only rows with a trimmed column-20 tag of "1" are
                ' written and advance the sibling position.
                If Trim(.Cell(I + AIndex, 20).Tag) = "1" Then

                    BPosition(J) = StartIndex + 1
                    ' With a blank or zero amount, the amount is written as 1 and the price is the
                    ' row total (column 17). Otherwise the unit price in column 15 is used.
                    ' Example: amount 0 and total 5000 give amount 1 and price 5000; amount 20
                    ' gives price taken from column 15.
                    If .Cell(I + AIndex, 12).DoubleValue = 0 Then
                        tempur = 1
                        BillPrice = .Cell(I + AIndex, 17).DoubleValue
                    Else
                        tempur = .Cell(I + AIndex, 12).DoubleValue
                        BillPrice = .Cell(I + AIndex, 15).DoubleValue
                    End If
                    ' The row's column-21 tag is stored as otno_Type. The header row uses the
                    ' fixed type 5.
                    Spectype = .Cell(I + AIndex, 21).Tag
                    sql = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                    ' Here otno_PaySign comes before otno_Source in the column list, so the
                    ' trailing 2,1 mean PaySign 2 and Source 1. These are the same values the
                    ' header writes in the opposite column order.
                    sql = sql & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_PaySign,otno_Source) values "
                    sql = sql & "('" & ZT_PGuid _
                            & "','" & Amanguid & "','" & SqlText(.Cell(I + AIndex, 1).Tag) _
                            & "','" & SqlText(BCode(J - 1)) & "','" & BIndex(J) & "','" & SqlText(.Cell(I + AIndex, 3).Text) & "','" & SqlText(.Cell(I + AIndex, 6).Text)
                    sql = sql & "','" & SqlText(.Cell(I + AIndex, 10).Text) & "','" & tempur & "'," & BillPrice
                    sql = sql & "," & .Cell(I + AIndex, 17).DoubleValue
                    sql = sql & ",'" & SqlText(.Cell(I + AIndex, 20).Text) & "'," & Spectype & ",2,1)"
                    CNN.Execute(sql)
                End If

            Next

            ' The root row ("根", name "qt") is written after the loop. It uses the all-zero GUID
            ' that the header names as its parent, with amount 1, price and total equal to the
            ' header total, type 0, source 1 and PaySign 0.
            sql = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            sql = sql & "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source,otno_PaySign) values "
            sql = sql & "('" & ZT_PGuid _
                    & "','" & Amanguid & "','00000000-0000-0000-0000-000000000000','','001','根','qt'"
            sql = sql & ",'根','1'," & Sebttotal
            sql = sql & "," & Sebttotal
            sql = sql & ",'',0,1,0)"
            CNN.Execute(sql)
        End With
        Return True
    End Function
    ''' <summary>
    ''' Writes one td_BasicList_Bid row for each FCLK.GRID1 material flagged "暂定价材料" in the "暂定材料"
    ''' column. The row's BasicListID comes from the "招标材料GUID" column, which OutBasicListFX_Bid
    ''' writes again as blfx_BasicListID.
    ''' </summary>
    Public Function OutBasicList() As Boolean
        Dim Mytext As String, AType As Integer
        Dim I, A As Integer
        ' A never changes, so every row gets bali_State 2. bali_IsBudget is the literal 0.
        A = 2
        With FCLK.GRID1
            For I = 1 To .Rows - 1

                If .Cell(I, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    AType = ModuleZTcontrol.GetBasictypeByCode(.Cell(I, 1).Text)
                    Mytext = "INSERT INTO td_BasicList_Bid (bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                    Mytext = Mytext + ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values "
                    Mytext = Mytext & "('" & ZT_PGuid _
                          & "','" & SqlText(.Cell(I, GRID_COL("招标材料GUID")).Text) _
                          & "','" & SqlText(.Cell(I, 1).Text) _
                          & "','" & SqlText(.Cell(I, 2).Text) & "'"

                    ' The amount comes from the "用量" column and is written quoted. Price is column
                    ' 8 and bali_PriceHyder is column 7, not columns 5 and 6 as in
                    ' OutBasicListFX_Bid.
                    Mytext = Mytext & ",'" & SqlText(.Cell(I, 3).Text) _
                            & "','" & SqlText(.Cell(I, 4).Text) _
                            & "', '" & .Cell(I, GRID_COL("用量")).DoubleValue & "'," & .Cell(I, 8).DoubleValue

                    Mytext = Mytext & "," & AType & "," & A & ",0," & .Cell(I, 7).DoubleValue _
                            & ",'" & SqlText(.Cell(I, GRID_COL("备注")).Text) & "')"

                    CNN.Execute(Mytext)

                End If

            Next
        End With
        Return True


    End Function

    ''' <summary>
    ''' Writes the single td_BidInfo row from GetValueList. The total is row 1's column 17 plus
    ''' column 18, the same figure as the manage-node root.
    ''' </summary>
    Public Function OutBidInfo() As Boolean
        Dim BiWriteDate As String = "", proName As String = ""
        Dim Bicorporate As String = "", Biwriter As String = "", FDOGID As String


        GetValueList(BiWriteDate, proName, Bicorporate, Biwriter)
        ' An empty write date clears mysuccess, shows a message and returns before the INSERT, so
        ' this export has no td_BidInfo row. Button_Click still runs the remaining steps.
        If BiWriteDate = "" Then
            mysuccess = False
            MsgBox("编制时间为空！")
            Return False
        End If
        ' Whatever FDOGID holds after Dog.FGetMacID(4, FDOGID) is what gets written to
        ' biin_bugdtdogid.
        Dog.FGetMacID(4, FDOGID)

        Dim Str As String
        Str = "INSERT INTO  td_BidInfo (biin_ProjectID,biin_Name,biin_Corporate,biin_Writer,biin_WriteDate,biin_Total,biin_bugdtdogid) values ("

        Str = Str & "'" & ZT_PGuid & "','" _
                      & SqlText(proName) & "','" _
                      & SqlText(Bicorporate) & "','" _
                      & SqlText(Biwriter) & "','" _
                      & SqlText(BiWriteDate) & "'," & FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ",'" & SqlText(FDOGID) & "')"

        CNN.Execute(Str)
        Return True

    End Function
    ''' <summary>
    ''' Cost type 1 rows come from signs 1, 2 and 11, type 2 from sign 4 and type 3 from sign 5.
    ''' GSum adds only type-1 rows, so the "单位工程" total leaves out temporary and other works; the
    ''' "整体工程" total is row 1's.
    ''' </summary>
    Public Function OutCostSum() As Boolean
        ' CSum holds one row's column 17 plus column 18. GSum adds up only the type-1 CSum values
        ' for the "单位工程" row written after the loop.
        Dim Mytext As String, I As Integer
        Dim GSum As Double = 0, CSum As Double = 0

        With FXMQD.GridM
            ' The loop starts at row 1, while OutManageNode starts at row 2, so a sign on row 1
            ' would produce a cost row here without a matching manage node.
            For I = 1 To .Rows - 1
                If .Cell(I, 21).Tag = "1" Or .Cell(I, 21).Tag = "2" Or .Cell(I, 21).Tag = "11" Then
                    CSum = .Cell(I, 17).DoubleValue + .Cell(I, 18).DoubleValue
                    GSum = GSum + CSum
                    Mytext = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    ' Type-1 rows are keyed by the section's column-1 GUID from OutManageNode.
                    ' Type-2 and type-3 rows below use the all-zero GUID, like the measures and
                    ' other-item nodes.
                    Mytext = Mytext + "('" & ZT_PGuid & "','" & SqlText(.Cell(I, 1).Tag) & "',1,'" & SqlText(.Cell(I, 6).Text) & "'," & CSum & ")"
                    CNN.Execute(Mytext)
                End If
                If .Cell(I, 21).Tag = "4" Then
                    CSum = .Cell(I, 17).DoubleValue + .Cell(I, 18).DoubleValue
                    Mytext = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    Mytext = Mytext + "('" & ZT_PGuid _
                    & "','00000000-0000-0000-0000-000000000000',2,'" & SqlText(.Cell(I, 6).Text) & "'," & CSum & ")"
                    CNN.Execute(Mytext)
                End If
                If .Cell(I, 21).Tag = "5" Then
                    CSum = .Cell(I, 17).DoubleValue + .Cell(I, 18).DoubleValue
                    Mytext = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    Mytext = Mytext + "('" & ZT_PGuid _
                    & "','00000000-0000-0000-0000-000000000000',3,'" & SqlText(.Cell(I, 6).Text) & "'," & CSum & ")"
                    CNN.Execute(Mytext)
                End If
            Next

            ' Example: sign-1 row with 100 + 20 and sign-2 row with 50 + 0 give GSum 170, written
            ' under row 1's tag, which is also the "单位工程" id in td_ManageNode_Bid.
            Mytext = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            Mytext = Mytext + "('" & ZT_PGuid & "','" & SqlText(.Cell(1, 1).Tag) & "',1,'单位工程'," & GSum & ")"

            CNN.Execute(Mytext)

            CSum = .Cell(1, 17).DoubleValue + .Cell(1, 18).DoubleValue
            Mytext = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            Mytext = Mytext + "('" & ZT_PGuid & "','00000000-0000-0000-0000-000000000000',1,'整体工程'," & CSum & ")"
            CNN.Execute(Mytext)
        End With
        Return True
    End Function
    ''' <summary>
    ''' Writes td_BasicListFX_Bid from three grids. Materials come from FCLK.GRID1 (type from
    ''' GetBasictypeByCode), machinery from FJXK.GRID1 (type 3) and concrete from FHNTK.BG_HNT (type
    ''' 2). Each exported row gets a column-1 GUID tag if it has none.
    ''' </summary>
    Public Function OutBasicListFX_Bid() As Boolean
        Dim Mytext As String, AType As Integer, I, Masrule, cont As Integer
        Dim bbtype As Double

        With FCLK.GRID1
            For I = 1 To .Rows - 1
                ' A material is exported when its "用量" amount is non-zero, when its code is one of
                ' the listed codes regardless of amount, or when it is flagged "暂定价材料".
                If .Cell(I, GRID_COL("用量")).DoubleValue <> 0 Or .Cell(I, 1).Text = "C0030" Or .Cell(I, 1).Text = "C0031" Or .Cell(I, 1).Text = "C0100" Or .Cell(I, 1).Text = "C0101" _
                    Or .Cell(I, 1).Text = "C0102" Or .Cell(I, 1).Text = "C0103" Or .Cell(I, 1).Text = "C0104" Or .Cell(I, 1).Text = "C0105" Or .Cell(I, 1).Text = "C0106" _
                    Or .Cell(I, GRID_COL("暂定材料")).Text = "暂定价材料" Then


                    AType = ModuleZTcontrol.GetBasictypeByCode(.Cell(I, 1).Text)
                    ' The generated GUID is stored in the grid as blfx_BasicListFXID, so repeated
                    ' exports in a session reuse it.
                    If .Cell(I, 1).Tag = "" Then
                        .Cell(I, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                    End If

                    ' blfx_Major is 1 when the "主材" column has any text, and blfx_BasePriceTag is
                    ' 1 when "基础材料标识" has any text. Otherwise each is 0.
                    If .Cell(I, GRID_COL("主材")).Text <> "" Then
                        Masrule = 1
                    Else
                        Masrule = 0
                    End If
                    If .Cell(I, GRID_COL("基础材料标识")).Text <> "" Then
                        cont = 1
                    Else
                        cont = 0
                    End If
                    Mytext = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    Mytext = Mytext + ",blfx_Major,blfx_PriceHyder,blfx_Memo,blfx_BasePriceTag) values "
                    ' The link to td_BasicList_Bid comes from the "招标材料GUID" column. Price is
                    ' column 5 and PriceHyder is column 6.
                    Mytext = Mytext & "('" & ZT_PGuid _
                          & "','" & SqlText(.Cell(I, 1).Tag) _
                          & "','" & SqlText(.Cell(I, GRID_COL("招标材料GUID")).Text) _
                          & "','" & SqlText(.Cell(I, 1).Text) _
                          & "','" & SqlText(.Cell(I, 2).Text) & "'"

                    Mytext = Mytext & ",'" & SqlText(.Cell(I, 3).Text) _
                            & "','" & SqlText(.Cell(I, 4).Text) _
                            & "', " & .Cell(I, GRID_COL("用量")).DoubleValue & "," & .Cell(I, 5).DoubleValue

                    Mytext = Mytext & "," & AType & "," & Masrule & "," & .Cell(I, 6).DoubleValue _
                            & ",'" & SqlText(.Cell(I, GRID_COL("备注")).Text) & "'," & cont & ")"

                    CNN.Execute(Mytext)
                End If
            Next
        End With

        With FJXK.GRID1
            For I = 1 To .Rows - 1
                ' Machinery rows are exported when their amount in column 15 is non-zero, or when
                ' the code is J0005 or J0009.
                If .Cell(I, 15).DoubleValue <> 0 Or .Cell(I, 1).Text = "J0005" Or .Cell(I, 1).Text = "J0009" Then
                    AType = 3
                    If .Cell(I, 1).Tag = "" Then
                        .Cell(I, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                    End If
                    ' PriceHyder is column 5 only when column 6 is non-zero, and 0 otherwise.
                    ' Machinery rows have an empty BasicListID and empty memo, and omit
                    ' BasePriceTag.
                    If .Cell(I, 6).DoubleValue <> 0 Then
                        bbtype = .Cell(I, 5).DoubleValue
                    Else
                        bbtype = 0
                    End If

                    Mytext = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    Mytext = Mytext + ",blfx_Major,blfx_PriceHyder,blfx_Memo) values "
                    Mytext = Mytext & "('" & ZT_PGuid _
                          & "','" & SqlText(.Cell(I, 1).Tag) _
                          & "','','" & SqlText(.Cell(I, 1).Text) _
                          & "','" & SqlText(.Cell(I, 2).Text) & "'"

                    Mytext = Mytext & ",'" & SqlText(.Cell(I, 3).Text) _
                            & "','" & SqlText(.Cell(I, 4).Text) _
                            & "', " & .Cell(I, 15).DoubleValue & "," & .Cell(I, 8).DoubleValue

                    Mytext = Mytext & "," & AType & ",0," & bbtype & ",'')"

                    CNN.Execute(Mytext)
                End If
            Next
        End With

        With FHNTK.BG_HNT
            For I = 1 To .Rows - 1
                ' Concrete rows are exported only when column 15 is non-zero, which is the same
                ' first test OutConcreteAnalysis_Bid uses. That method therefore finds these rows
                ' already tagged.
                If .Cell(I, 15).DoubleValue <> 0 Then
                    AType = 2
                    If .Cell(I, 1).Tag = "" Then
                        .Cell(I, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                    End If
                    ' PriceHyder is column 9 when column 10 is non-zero, otherwise 0.
                    If .Cell(I, 10).DoubleValue <> 0 Then
                        bbtype = .Cell(I, 9).DoubleValue
                    Else
                        bbtype = 0
                    End If

                    Mytext = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    Mytext = Mytext + ",blfx_Major,blfx_PriceHyder) values "
                    ' The concrete grid maps its columns differently: name from column 3, spec
                    ' from column 4, unit from column 8, price from column 11. There are no memo
                    ' or BasePriceTag values.
                    Mytext = Mytext & "('" & ZT_PGuid _
                          & "','" & SqlText(.Cell(I, 1).Tag) _
                          & "','','" & SqlText(.Cell(I, 1).Text) _
                          & "','" & SqlText(.Cell(I, 3).Text) & "'"

                    Mytext = Mytext & ",'" & SqlText(.Cell(I, 4).Text) _
                            & "','" & SqlText(.Cell(I, 8).Text) _
                            & "', " & .Cell(I, 15).DoubleValue & "," & .Cell(I, 11).DoubleValue

                    Mytext = Mytext & "," & AType & ",0," & bbtype & ")"

                    CNN.Execute(Mytext)
                End If
            Next

        End With
        Return True
    End Function
    ''' <summary>
    ''' Linear search of the scratch grid for a row whose columns 1, 2 and 4 hold the given manage
    ''' id, budget id and material code. Returns that row or -1.
    ''' </summary>
    Public Function FindBasicformGrudTemp(ByVal AMGuid As String, ByVal ABGuid As String, ByVal ABCode As String, ByVal AGridTemp As FlexCell.Grid) As Integer
        Dim I, BBIndex As Integer
        BBIndex = -1
        With AGridTemp
            For I = 1 To .Rows - 1
                ' The loop has no early exit, so the last match wins. OutBudgetBasicList_Bid adds
                ' a row only when no match exists, so there is at most one.
                If AMGuid = .Cell(I, 1).Text And ABGuid = .Cell(I, 2).Text And ABCode = .Cell(I, 4).Text Then
                    BBIndex = I
                End If
            Next
        End With
        FindBasicformGrudTemp = BBIndex
    End Function
    ''' <summary>
    ''' Adds up the material amounts of each priced bill row and writes one td_BudgetBasicList_Bid
    ''' row for each distinct (section, bill, material code). Aggregation uses an in-memory scratch
    ''' grid keyed by those three values.
    ''' </summary>
    Public Function OutBudgetBasicList_Bid() As Boolean
        Dim Mytext As String
        Dim bb1 As Integer, A As Integer
        ' Scratch grid layout: column 1 is manage id, 2 is bill id, 3 is BasicListID, 4 is
        ' material code, 5 is the running amount. Row 0 is never read back.
        Dim tempgrid As New FlexCell.Grid
        With tempgrid
            .Cols = 6
            .Rows = 1
        End With

        Dim AMGuid As String = "", ABGuid As String = "", BasicListGuid As String = "", A1, A2 As Integer

        With FXMQD.GridM
            For bb1 = 1 To .Rows - 1
                ' Every section row, including signs 4 and 5, updates AMGuid. Bills are grouped
                ' under the most recent section above them.
                If .Cell(bb1, 21).Tag = "1" Or .Cell(bb1, 21).Tag = "2" Or .Cell(bb1, 21).Tag = "11" Or .Cell(bb1, 21).Tag = "4" Or .Cell(bb1, 21).Tag = "5" Then
                    AMGuid = .Cell(bb1, 1).Tag
                ' A priced bill row needs a code, an amount, and a column 23 that DEMC rejects.
                ' Its column-1 GUID, assigned by OutBudgetNode, becomes the bill id.
                ElseIf .Cell(bb1, 3).Text <> "" And .Cell(bb1, 12).Text <> "" And Not DEMC(.Cell(bb1, 23).Text) Then
                    ABGuid = .Cell(bb1, 1).Tag
                    A1 = Split(.Cell(bb1, 31).Text, ",").Length
                    ' Column 31 holds code,amount pairs. For "C1,2.5,C2,1" there are 4 parts and
                    ' Round(1) = 1, so pairs 0 and 1 are read. With a trailing comma there are 5
                    ' parts and Round(1.5) = 2, so pair 2 is read too, but its empty code is
                    ' skipped.
                    For A2 = 0 To Round((A1) / 2 - 1)
                        If Split(.Cell(bb1, 31).Text, ",").GetValue(A2 * 2) <> "" Then
                            A = FindBasicformGrudTemp(AMGuid, ABGuid, Split(.Cell(bb1, 31).Text, ",").GetValue(A2 * 2), tempgrid)
                            ' A new key gets its own row holding this amount. A repeated code
                            ' under the same bill and section adds to the stored amount, so
                            ' "C1,2,C1,3" stores 5.
                            If A = -1 Then
                                tempgrid.AddItem("", True)
                                A = tempgrid.Rows - 1
                                tempgrid.Cell(A, 5).Text = Val(Split(.Cell(bb1, 31).Text, ",").GetValue(A2 * 2 + 1))
                            Else
                                tempgrid.Cell(A, 5).Text = tempgrid.Cell(A, 5).DoubleValue + Val(Split(.Cell(bb1, 31).Text, ",").GetValue(A2 * 2 + 1))
                            End If
                            tempgrid.Cell(A, 1).Text = AMGuid
                            tempgrid.Cell(A, 2).Text = ABGuid
                            ' Part 0 of GetTenderBasicInfo's "|"-separated result becomes the
                            ' BasicListID. It is rewritten on each pass, and the code in column 4
                            ' is the key used for matching.
                            BasicListGuid = GetTenderBasicInfo(Split(.Cell(bb1, 31).Text, ",").GetValue(A2 * 2), 0)
                            tempgrid.Cell(A, 3).Text = BasicListGuid.Split("|").GetValue(0)
                            tempgrid.Cell(A, 4).Text = Split(.Cell(bb1, 31).Text, ",").GetValue(A2 * 2)
                        End If
                    Next

                End If

            Next
        End With
        ' Only the scratch rows are flushed, one INSERT each, after the whole grid has been
        ' walked.
        With tempgrid
            For bb1 = 1 To .Rows - 1
                Mytext = "INSERT INTO td_BudgetBasicList_Bid (bubl_ProjectID,bubl_ManageNodeID,bubl_BudgetNodeID,bubl_BasicListID,bubl_Amount) values "
                Mytext = Mytext + "('" & ZT_PGuid & "','" & SqlText(.Cell(bb1, 1).Text) & "','" & SqlText(.Cell(bb1, 2).Text) _
                         & "','" & SqlText(.Cell(bb1, 3).Text) & "','" & .Cell(bb1, 5).DoubleValue & "')"
                CNN.Execute(Mytext)
            Next
        End With
        Return True
    End Function
    ''' <summary>
    ''' Writes the quota rows of a referenced bill (ANode) as quotas of the current bill, scaled to
    ''' the current bill's amount. Each direct child of ANode that has a name in column 6 gives one
    ''' td_BudgetCalc_Bid row under AMGuid and ABGuid.
    ''' </summary>
    Public Sub OutBudgetCalc_Bidyyqd(ByVal ABillAmount As Double, ByVal AMGuid As String, ByVal ABGuid As String, ByVal ANode As Node)
        Dim I, A As Integer
        Dim nbA As Double, btextnode As Node, temptext As String
        With FXMQD.GridM
            nbA = ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue
            For I = 1 To ANode.Nodes.Count()
                btextnode = ANode.Nodes(I)
                If Not btextnode Is Nothing Then
                    ' Grid row = AbsIndex - 1. The child's column-1 GUID becomes buca_QuotaID.
                    ' Because it is stored back in the grid, two bills that reference the same
                    ' node write the same quota id.
                    A = btextnode.AbsIndex - 1

                    If .Cell(A, 6).Text <> "" Then
                        If .Cell(A, 1).Tag = "" Then
                            .Cell(A, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                        End If
                        temptext = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        temptext = temptext + "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        temptext = temptext & "('" & ZT_PGuid _
                                   & "','" & SqlText(AMGuid) _
                                    & "','" & SqlText(ABGuid) _
                                    & "','" & SqlText(.Cell(A, 1).Tag) & "'"

                        temptext = temptext & ",'" & SqlText(.Cell(A, 43).Tag) _
                                & "','" & SqlText(.Cell(A, 5).Text) & "', '" & SqlText(.Cell(A, 6).Text) & "', '" & SqlText(.Cell(A, 10).Text) _
                                & "','" & Formatprice(.Cell(A, 12).DoubleValue * ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue) & "'"
                        ' The total uses the formatted scaled amount times the child's column-15
                        ' price, formatted again. With 100 and a price of 12, the total is
                        ' Formatprice(1200).
                        temptext = temptext & "," & .Cell(A, 15).DoubleValue & "," & Formatprice(Formatprice(.Cell(A, 12).DoubleValue * ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue) * .Cell(A, 15).DoubleValue) _
                                & ",'" & SqlText(.Cell(A, 20).Text) & "')"

                        CNN.Execute(temptext)

                    End If
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Writes td_BudgetCalc_Bid from row 2 down, only under sections signed 1, 2 or 11.
    ''' Referenced-price bills copy the referenced bill's quotas, leaf bills are written as their
    ''' own single quota, and rows directly under a priced bill are written as that bill's quotas.
    ''' </summary>
    Public Function OutBudgetCalc_Bid() As Boolean
        Dim Mytext As String, I As Integer
        Dim AMGuid As String = "", ABGuid As String = ""
        Dim ANode As Node, bnode As Node
        With FXMQD.GridM
            For I = 2 To .Rows - 1
                bnode = Module_tree.m_Root.FindNode(I + 1)
                If .Cell(I, 21).Tag = "1" Or .Cell(I, 21).Tag = "2" Or .Cell(I, 21).Tag = "11" Then
                    AMGuid = .Cell(I, 1).Tag
                ' Signs 4 and 5 clear AMGuid. Each branch below checks AMGuid, so measures and
                ' other-item rows produce no quota rows.
                ElseIf .Cell(I, 21).Tag = "4" Or .Cell(I, 21).Tag = "5" Then
                    AMGuid = ""

                ElseIf .Cell(I, 3).Text <> "" And .Cell(I, 12).Text <> "" And Not DEMC(.Cell(I, 23).Text) Then
                    ABGuid = .Cell(I, 1).Tag
                    ' "引用单价" bills take their quotas from the node GetBillyyPostion finds from the
                    ' column-15 tag. If no node is found, the bill writes nothing.
                    If .Cell(I, 23).Text = "引用单价" And AMGuid <> "" Then
                        ANode = GetBillyyPostion(.Cell(I, 15).Tag)
                        If Not ANode Is Nothing Then
                            OutBudgetCalc_Bidyyqd(.Cell(I, 12).DoubleValue, AMGuid, ABGuid, ANode)
                        End If
                    ElseIf bnode.Nodes.Count = 0 And Not (.Cell(I, 23).Text = "暂定价项目") And AMGuid <> "" Then
                        If .Cell(I, 29).Tag = "" Then
                            .Cell(I, 29).Tag = System.Guid.NewGuid.ToString.ToUpper
                        End If
                        Mytext = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        Mytext = Mytext + "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        Mytext = Mytext & "('" & ZT_PGuid _
                                   & "','" & SqlText(AMGuid) _
                                    & "','" & SqlText(ABGuid) _
                                    & "','" & SqlText(.Cell(I, 29).Tag) & "'"

                        Mytext = Mytext & ",'" & SqlText(.Cell(I, 43).Tag) _
                                & "','" & SqlText(.Cell(I, 5).Text) & "', '" & SqlText(.Cell(I, 6).Text) & "', '" & SqlText(.Cell(I, 10).Text) _
                                & "','" & SqlText(.Cell(I, 12).Text) & "'"
                        Mytext = Mytext & "," & .Cell(I, 15).DoubleValue & "," & .Cell(I, 17).DoubleValue _
                                & ",'" & SqlText(.Cell(I, 20).Text) & "')"

                        CNN.Execute(Mytext)
                    End If
                ElseIf Not (.Cell(bnode.Parent.AbsIndex - 1, 3).Text = "") And Not .Cell(bnode.Parent.AbsIndex - 1, 12).Text = "" And Not DEMC(.Cell(bnode.Parent.AbsIndex - 1, 23).Text) _
                        And Not .Cell(I, 12).Text = "" Then
                    If AMGuid <> "" Then
                        If .Cell(I, 1).Tag = "" Then
                            .Cell(I, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                        End If

                        Mytext = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        Mytext = Mytext + "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        Mytext = Mytext & "('" & ZT_PGuid _
                                   & "','" & SqlText(AMGuid) _
                                    & "','" & SqlText(ABGuid) _
                                    & "','" & SqlText(.Cell(I, 1).Tag) & "'"

                        Mytext = Mytext & ",'" & SqlText(.Cell(I, 43).Tag) _
                                & "','" & SqlText(.Cell(I, 5).Text) & "', '" & SqlText(.Cell(I, 6).Text) & "', '" & SqlText(.Cell(I, 10).Text) _
                                & "','" & SqlText(.Cell(I, 12).Text) & "'"
                        Mytext = Mytext & "," & .Cell(I, 15).DoubleValue & "," & .Cell(I, 17).DoubleValue _
                                & ",'" & SqlText(.Cell(I, 20).Text) & "')"

                        CNN.Execute(Mytext)
                    End If

                End If
            Next
        End With
        Return True

    End Function
    '这个是获取节点编号的函数
    Public Function GetIdx(ByVal Anode As Node) As String
        ' Walks from Anode up through its parents, prepending each row's column-3 code joined with
        ' "-". It stops at the first node whose column-5 level is 1 or less, or at Nothing.
        Dim Textnode As Node = Anode, temptext As String = ""
        ' Example: a level-3 row coded "2" under a level-2 row coded "1" under a level-1 row gives
        ' "1-2". A level-1 node gives "".
        While Not Textnode Is Nothing And Val(FXMQD.GridM.Cell(Textnode.AbsIndex - 1, 5).Tag) > 1
            If temptext = "" Then
                temptext = FXMQD.GridM.Cell(Textnode.AbsIndex - 1, 3).Text
            Else
                temptext = FXMQD.GridM.Cell(Textnode.AbsIndex - 1, 3).Text & "-" & temptext
            End If
            Textnode = Textnode.Parent
        End While
        Return temptext
    End Function
    Public Sub OutPriceAnalysis_Bidde(ByVal ANode As Node)
        Dim A As Integer, I As Integer, RNode As Node

        For I = 1 To ANode.Nodes.Count()
            RNode = ANode.Nodes(I)
            If Not RNode Is Nothing Then
                A = RNode.AbsIndex - 1
                MsgBox(A & "|" & FXMQD.GridM.Cell(A, 6).Text & "|" & FXMQD.GridM.Cell(RNode.Parent.AbsIndex - 1, 6).Text)
            End If
        Next


    End Sub
    ''' <summary>
    ''' For every quota row (DEMC accepts column 23) under a section signed 1, 2 or 11, writes its
    ''' resource lines from column 41 and then nine fixed summary lines from column 27 into
    ''' td_PriceAnalysis_Bid. All of these rows share pran_Type 2.
    ''' </summary>
    Public Function OutPriceAnalysis_Bid() As Boolean
        Dim Mytext As String, I As Integer
        Dim Rtext As String = "", Rcode As String = ""
        Dim Ccode As String = "", Mcode As String = ""
        Dim JDXS As Double
        Dim Listcost As String()
        Dim tempArr() As String
        Dim gljtype, Gtype, K As Integer, A As String, BidPrice, EquPrice, EquAmount As Double
        Dim NewNode As Node, NewText As String
        JDXS = GetPValuebyCode("JDXS")
        With FXMQD.GridM
            For I = 1 To .Rows - 1
                ' This column-26 split is overwritten with column 25 before it is used, for every
                ' row that reaches the quota branch.
                Listcost = Split(.Cell(I, 26).Text, ",")

                NewNode = Module_tree.m_Root.FindNode(I + 1)
                If .Cell(I, 21).Tag = "1" Or .Cell(I, 21).Tag = "2" Or .Cell(I, 21).Tag = "11" Then
                    Rcode = .Cell(I, 1).Tag
                ' Signs 4 and 5 clear Rcode, so quota rows under measures or other items are
                ' skipped.
                ElseIf .Cell(I, 21).Tag = "4" Or .Cell(I, 21).Tag = "5" Then
                    Rcode = ""
                ElseIf DEMC(.Cell(I, 23).Text) And Rcode <> "" Then
                    ' gljtype numbers the analysis lines of one quota from 1 and feeds
                    ' GetTreedxIndex("", gljtype). It restarts for each quota and advances only
                    ' when a line is written.
                    gljtype = 1
                    Ccode = .Cell(I, 1).Tag
                    NewText = .Cell(I, 41).Text
                    If .Cell(I, 12).DoubleValue = 0 Then
                        A = 1
                    Else
                        A = .Cell(I, 12).DoubleValue
                    End If
                    Listcost = Split(.Cell(I, 25).Text, ",")
                    If NewText <> "" Then
                        ' Column 41 holds code,amount,factor triples. For 6 parts, Round(1) = 1
                        ' reads triples 0 and 1.
                        For K = 0 To Round((NewText.Split(",").Length) / 3 - 1)
                            ' Triples with an empty code or a zero amount are skipped and do not
                            ' use up an index.
                            If NewText.Split(",").GetValue(K * 3) <> "" And (Val(NewText.Split(",").GetValue(K * 3 + 1)) <> 0) Then
                                Mcode = GetTenderBasicInfo(NewText.Split(",").GetValue(K * 3), 1)
                                ' Line total = material price (part 4 of GetTenderBasicInfo) ×
                                ' amount × factor. Example: price 10, amount 5, factor 2 gives
                                ' 100.
                                BidPrice = (Val(Mcode.Split("|").GetValue(4)) * Val(NewText.Split(",").GetValue(K * 3 + 1))) * Val(NewText.Split(",").GetValue(K * 3 + 2))
                                Gtype = DM.gljfl(NewText.Split(",").GetValue(K * 3))
                                ' For the listed DM.gljfl categories the total is divided by 100,
                                ' the price written is the factor and the quantity is the amount:
                                ' the example gives total 1, price 2, quantity 5. For other
                                ' categories the price is the material price and the quantity is
                                ' amount × factor (10 and 10).
                                If Gtype = "11" Or Gtype = "21" Or Gtype = "22" Or Gtype = "23" Or Gtype = "31" Or Gtype = "32" Or Gtype = "33" Or Gtype = "35" Then
                                    BidPrice = BidPrice / 100
                                    EquPrice = Val(NewText.Split(",").GetValue(K * 3 + 2))
                                    EquAmount = Val(NewText.Split(",").GetValue(K * 3 + 1))
                                Else
                                    EquPrice = Mcode.Split("|").GetValue(4)
                                    EquAmount = Val(NewText.Split(",").GetValue(K * 3 + 1)) * Val(NewText.Split(",").GetValue(K * 3 + 2))
                                End If
                                '相当于，坐标(Ccode,gljtype),数量，定额用量，指定单价
                                Rtext = BidPrice
                                Mytext = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                                Mytext = Mytext & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                                Mytext = Mytext & "('" & ZT_PGuid _
                                   & "','" & SqlText(Rcode) _
                                    & "','" & SqlText(Ccode) _
                                    & "','" & SqlText(.Cell(I, 1).Tag) _
                                    & "'"

                                ' From the "|"-separated GetTenderBasicInfo result, part 0 is the
                                ' BasicListFXID, part 2 the name and part 3 the unit. pran_Content
                                ' is column 30, and FixAmount is columns 28 and 10 concatenated.
                                Mytext = Mytext & ",'" & SqlText(Mcode.Split("|").GetValue(0)) & "','" & GetTreedxIndex("", gljtype) & "', '" & SqlText(.Cell(I, 43).Tag) & "', '" & SqlText(.Cell(I, 5).Text) & "','" & SqlText(.Cell(I, 30).Text) & "'"
                                Mytext = Mytext & ",'" & SqlText(.Cell(I, 28).Text & .Cell(I, 10).Text) & "','" & SqlText(Mcode.Split("|").GetValue(2)) & "','" & SqlText(Mcode.Split("|").GetValue(3)) & "','" & EquAmount & "'"
                                Mytext = Mytext & ",'" & EquPrice & "'," & Rtext & ""
                                ' The line's cost type comes from GetBasictypeByCode for the
                                ' triple's code.
                                Mytext = Mytext & ",2," & GetBasictypeByCode(NewText.Split(",").GetValue(K * 3)) & " ,'" & SqlText(.Cell(I, 20).Text) & "')"

                                CNN.Execute(Mytext)
                                gljtype = gljtype + 1
                            End If
                        Next
                    End If

                    '插入直接工程费
                    tempArr = Split(.Cell(I, 27).Text, ",")

                    ' After the resource lines, nine summary lines follow. Each has a fresh GUID,
                    ' unit "元", and the next gljtype index. Their totals come from fixed positions
                    ' in column 27's comma list, so that list needs at least 33 parts and column
                    ' 25 needs at least 4.
                    Rtext = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    Rtext = Rtext & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    Rtext = Rtext & "('" & ZT_PGuid _
                       & "','" & SqlText(Rcode) _
                        & "','" & SqlText(Ccode) _
                        & "','" & SqlText(.Cell(I, 1).Tag) _
                        & "'"

                    Rtext = Rtext & ",'" & System.Guid.NewGuid.ToString.ToUpper _
                    & "','" & GetTreedxIndex("", gljtype) & "', '" & SqlText(.Cell(I, 43).Tag) & "', '" & SqlText(.Cell(I, 5).Text) & "','" & SqlText(.Cell(I, 30).Text) & "'"
                    Rtext = Rtext & ",'" & SqlText(.Cell(I, 28).Text & .Cell(I, 10).Text) & "','直接工程费小计','元',''"

                    ' The direct-cost subtotal ("直接工程费小计") takes its total from part 3 and has
                    ' cost type 4.
                    Rtext = Rtext & ",''," & Val(tempArr(3))
                    Rtext = Rtext & ",2,4 ,'')"

                    CNN.Execute(Rtext)
                    gljtype = gljtype + 1


                    Rtext = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    Rtext = Rtext & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    Rtext = Rtext & "('" & ZT_PGuid _
                       & "','" & SqlText(Rcode) _
                        & "','" & SqlText(Ccode) _
                        & "','" & SqlText(.Cell(I, 1).Tag) _
                        & "'"

                    Rtext = Rtext & ",'" & System.Guid.NewGuid.ToString.ToUpper _
                    & "','" & GetTreedxIndex("", gljtype) & "', '" & SqlText(.Cell(I, 43).Tag) & "', '" & SqlText(.Cell(I, 5).Text) & "','" & SqlText(.Cell(I, 30).Text) & "'"
                    ' The measures fee rate is column 25 part 0 plus "%". Its quantity is part 3
                    ' of column 27 (the direct-cost subtotal) and its total is part 5, with cost
                    ' type 5.
                    Rtext = Rtext & ",'" & SqlText(.Cell(I, 28).Text & .Cell(I, 10).Text) & "','措施费','元','" & SqlText(Listcost(0)) & "%'"
                    Rtext = Rtext & ",'" & Val(tempArr(3)) & "'," & Val(tempArr(5))
                    Rtext = Rtext & ",2,5 ,'')"

                    CNN.Execute(Rtext)
                    gljtype = gljtype + 1

                    Rtext = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    Rtext = Rtext & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    Rtext = Rtext & "('" & ZT_PGuid _
                       & "','" & SqlText(Rcode) _
                        & "','" & SqlText(Ccode) _
                        & "','" & SqlText(.Cell(I, 1).Tag) _
                        & "'"

                    Rtext = Rtext & ",'" & System.Guid.NewGuid.ToString.ToUpper _
                    & "','" & GetTreedxIndex("", gljtype) & "', '" & SqlText(.Cell(I, 43).Tag) & "', '" & SqlText(.Cell(I, 5).Text) & "','" & SqlText(.Cell(I, 30).Text) & "'"
                    ' The indirect cost uses rate part 1, quantity part 6 and total part 7, with
                    ' cost type 7.
                    Rtext = Rtext & ",'" & SqlText(.Cell(I, 28).Text & .Cell(I, 10).Text) & "','间接费','元','" & SqlText(Listcost(1)) & "%'"
                    Rtext = Rtext & ",'" & Val(tempArr(6)) & "'," & Val(tempArr(7))
                    Rtext = Rtext & ",2,7 ,'')"

                    CNN.Execute(Rtext)
                    gljtype = gljtype + 1


                    Rtext = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    Rtext = Rtext & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    Rtext = Rtext & "('" & ZT_PGuid _
                       & "','" & SqlText(Rcode) _
                        & "','" & SqlText(Ccode) _
                        & "','" & SqlText(.Cell(I, 1).Tag) _
                        & "'"

                    Rtext = Rtext & ",'" & System.Guid.NewGuid.ToString.ToUpper _
                    & "','" & GetTreedxIndex("", gljtype) & "', '" & SqlText(.Cell(I, 43).Tag) & "', '" & SqlText(.Cell(I, 5).Text) & "','" & SqlText(.Cell(I, 30).Text) & "'"
                    ' Profit uses rate part 2, quantity part 8 and total part 9, with cost type 8.
                    Rtext = Rtext & ",'" & SqlText(.Cell(I, 28).Text & .Cell(I, 10).Text) & "','利润','元','" & SqlText(Listcost(2)) & "%'"
                    Rtext = Rtext & ",'" & Val(tempArr(8)) & "'," & Val(tempArr(9))
                    Rtext = Rtext & ",2,8 ,'')"

                    CNN.Execute(Rtext)
                    gljtype = gljtype + 1
                    Rtext = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    Rtext = Rtext & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    Rtext = Rtext & "('" & ZT_PGuid _
                       & "','" & SqlText(Rcode) _
                        & "','" & SqlText(Ccode) _
                        & "','" & SqlText(.Cell(I, 1).Tag) _
                        & "'"

                    Rtext = Rtext & ",'" & System.Guid.NewGuid.ToString.ToUpper _
                    & "','" & GetTreedxIndex("", gljtype) & "', '" & SqlText(.Cell(I, 43).Tag) & "', '" & SqlText(.Cell(I, 5).Text) & "','" & SqlText(.Cell(I, 30).Text) & "'"
                    Rtext = Rtext & ",'" & SqlText(.Cell(I, 28).Text & .Cell(I, 10).Text) & "','人工补差','元',''"
                    ' The labour adjustment total is part 29, with cost type 12. It is written
                    ' before the material adjustment even though it reads a later part.
                    Rtext = Rtext & ",''," & Val(tempArr(29))
                    Rtext = Rtext & ",2,12 ,'')"

                    CNN.Execute(Rtext)
                    gljtype = gljtype + 1
                    Rtext = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    Rtext = Rtext & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    Rtext = Rtext & "('" & ZT_PGuid _
                       & "','" & SqlText(Rcode) _
                        & "','" & SqlText(Ccode) _
                        & "','" & SqlText(.Cell(I, 1).Tag) _
                        & "'"

                    Rtext = Rtext & ",'" & System.Guid.NewGuid.ToString.ToUpper _
                    & "','" & GetTreedxIndex("", gljtype) & "', '" & SqlText(.Cell(I, 43).Tag) & "', '" & SqlText(.Cell(I, 5).Text) & "','" & SqlText(.Cell(I, 30).Text) & "'"
                    Rtext = Rtext & ",'" & SqlText(.Cell(I, 28).Text & .Cell(I, 10).Text) & "','材料补差','元',''"
                    ' The material adjustment total is part 10, with cost type 9.
                    Rtext = Rtext & ",''," & Val(tempArr(10))
                    Rtext = Rtext & ",2,9 ,'')"

                    CNN.Execute(Rtext)
                    gljtype = gljtype + 1
                    Rtext = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    Rtext = Rtext & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    Rtext = Rtext & "('" & ZT_PGuid _
                       & "','" & SqlText(Rcode) _
                        & "','" & SqlText(Ccode) _
                        & "','" & SqlText(.Cell(I, 1).Tag) _
                        & "'"

                    Rtext = Rtext & ",'" & System.Guid.NewGuid.ToString.ToUpper _
                    & "','" & GetTreedxIndex("", gljtype) & "', '" & SqlText(.Cell(I, 43).Tag) & "', '" & SqlText(.Cell(I, 5).Text) & "','" & SqlText(.Cell(I, 30).Text) & "'"
                    ' Tax uses rate part 3, quantity part 11 and total part 12, with cost type 10.
                    Rtext = Rtext & ",'" & SqlText(.Cell(I, 28).Text & .Cell(I, 10).Text) & "','税金','元','" & SqlText(Listcost(3)) & "%'"
                    Rtext = Rtext & ",'" & Val(tempArr(11)) & "'," & Val(tempArr(12))
                    Rtext = Rtext & ",2,10 ,'')"

                    CNN.Execute(Rtext)
                    gljtype = gljtype + 1

                    Rtext = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    Rtext = Rtext & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    Rtext = Rtext & "('" & ZT_PGuid _
                       & "','" & SqlText(Rcode) _
                        & "','" & SqlText(Ccode) _
                        & "','" & SqlText(.Cell(I, 1).Tag) _
                        & "'"

                    Rtext = Rtext & ",'" & System.Guid.NewGuid.ToString.ToUpper _
                    & "','" & GetTreedxIndex("", gljtype) & "', '" & SqlText(.Cell(I, 43).Tag) & "', '" & SqlText(.Cell(I, 5).Text) & "','" & SqlText(.Cell(I, 30).Text) & "'"
                    Rtext = Rtext & ",'" & SqlText(.Cell(I, 28).Text & .Cell(I, 10).Text) & "','合计','元',''"
                    ' The grand total line takes part 19 with cost type 999. The unit price line
                    ' that follows takes part 32 with cost type 13.
                    Rtext = Rtext & ",''," & Val(tempArr(19))
                    Rtext = Rtext & ",2,999,'')"

                    CNN.Execute(Rtext)
                    gljtype = gljtype + 1

                    Rtext = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    Rtext = Rtext & ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    Rtext = Rtext & "('" & ZT_PGuid _
                       & "','" & SqlText(Rcode) _
                        & "','" & SqlText(Ccode) _
                        & "','" & SqlText(.Cell(I, 1).Tag) _
                        & "'"

                    Rtext = Rtext & ",'" & System.Guid.NewGuid.ToString.ToUpper _
                    & "','" & GetTreedxIndex("", gljtype) & "', '" & SqlText(.Cell(I, 43).Tag) & "', '" & SqlText(.Cell(I, 5).Text) & "','" & SqlText(.Cell(I, 30).Text) & "'"
                    Rtext = Rtext & ",'" & SqlText(.Cell(I, 28).Text & .Cell(I, 10).Text) & "','单价','元',''"
                    Rtext = Rtext & ",''," & Val(tempArr(32))
                    Rtext = Rtext & ",2,13,'')"

                    CNN.Execute(Rtext)
                    gljtype = gljtype + 1

                End If
            Next
        End With
        Return True

    End Function
    ''' <summary>
    ''' Returns "price|category|column 6" for the first FCLK.GRID1 row whose code matches. The price
    ''' is column 5 and the category is the "材料分类" column.
    ''' </summary>
    Public Function GetBasicPrice(ByVal Acode As String) As String
        Dim I As Integer
        With FCLK.GRID1
            For I = 1 To .Rows - 1
                If .Cell(I, 1).Text = Acode Then
                    Return .Cell(I, 5).Text & "|" & .Cell(I, GRID_COL("材料分类")).Text & "|" & .Cell(I, 6).Text
                End If
            Next
        End With
        ' With no match, "|" splits into two empty parts. The category matches no Case and Val of
        ' the price gives 0.
        Return "|"
    End Function
    ''' <summary>
    ''' Writes td_ConcreteAnalysis_Bid for concrete rows with a non-zero column 15 and a mix list in
    ''' column 12. It splits the mix into six material groups chosen by the category that
    ''' GetBasicPrice returns.
    ''' </summary>
    Public Function OutConcreteAnalysis_Bid() As Boolean
        Dim I, J As Integer, Mytext As String, ArrCode() As String, BasicPirce() As String, coan(24) As String
        Dim A As Integer = 1
        With FHNTK.BG_HNT
            For I = 1 To .Rows - 1
                If .Cell(I, 15).DoubleValue <> 0 And .Cell(I, 12).Text <> "" Then
                    ' All 24 slots reset to "0" for each row, so a group missing from the mix
                    ' writes zeros instead of the previous row's values.
                    For J = 0 To 23
                        coan(J) = "0"
                    Next
                    ArrCode = Split(.Cell(I, 12).Text, ",")
                    ' The mix is code,amount,factor triples. A category that appears twice keeps
                    ' only its last triple, because each Case overwrites its slots.
                    For J = 0 To Round(ArrCode.Length / 3 - 1)
                        If ArrCode.GetValue(J * 3) <> "" Then
                            BasicPirce = Split(GetBasicPrice(ArrCode.GetValue(J * 3)), "|")
                            Select Case BasicPirce(1)
                                Case "水泥"
                                    ' Each group stores amount = FormatAmount(amount × factor),
                                    ' the price, total = Formatprice(price × formatted amount),
                                    ' and part 2 of GetBasicPrice for the *BCPrice column.
                                    ' Example: 300 × 1.05 at price 0.5 gives FormatAmount(315) and
                                    ' Formatprice(157.5).
                                    coan(0) = FormatAmount(ArrCode.GetValue(J * 3 + 1) * Val(ArrCode.GetValue(J * 3 + 2)))
                                    coan(1) = Val(BasicPirce(0))
                                    coan(2) = Formatprice((Val(BasicPirce(0))) * (Val(coan(0))))
                                    coan(3) = Val(BasicPirce(2))
                                Case "砂"
                                    coan(4) = FormatAmount(ArrCode.GetValue(J * 3 + 1) * Val(ArrCode.GetValue(J * 3 + 2)))
                                    coan(5) = Val(BasicPirce(0))
                                    coan(6) = Formatprice((Val(BasicPirce(0))) * (Val(coan(4))))
                                    coan(7) = Val(BasicPirce(2))
                                Case "碎石", "卵石", "石子"
                                    coan(8) = FormatAmount(ArrCode.GetValue(J * 3 + 1) * Val(ArrCode.GetValue(J * 3 + 2)))
                                    coan(9) = Val(BasicPirce(0))
                                    coan(10) = Formatprice((Val(BasicPirce(0))) * (Val(coan(8))))
                                    coan(11) = Val(BasicPirce(2))
                                Case "水"
                                    coan(12) = FormatAmount(ArrCode.GetValue(J * 3 + 1) * Val(ArrCode.GetValue(J * 3 + 2)))
                                    coan(13) = Val(BasicPirce(0))
                                    coan(14) = Formatprice((Val(BasicPirce(0))) * (Val(coan(12))))
                                    coan(15) = Val(BasicPirce(2))
                                Case "粉煤灰"
                                    coan(16) = FormatAmount(ArrCode.GetValue(J * 3 + 1) * Val(ArrCode.GetValue(J * 3 + 2)))
                                    coan(17) = Val(BasicPirce(0))
                                    coan(18) = Formatprice((Val(BasicPirce(0))) * (Val(coan(16))))
                                    coan(19) = Val(BasicPirce(2))
                                Case "外加剂"
                                    coan(20) = FormatAmount(ArrCode.GetValue(J * 3 + 1) * Val(ArrCode.GetValue(J * 3 + 2)))
                                    coan(21) = Val(BasicPirce(0))
                                    coan(22) = Formatprice((Val(BasicPirce(0))) * (Val(coan(20))))
                                    coan(23) = Val(BasicPirce(2))
                            End Select
                        End If
                    Next
                    ' Rows that pass the column-15 test were already tagged by OutBasicListFX_Bid,
                    ' so coan_ConcreteID matches that blfx_BasicListFXID.
                    If .Cell(I, 1).Tag = "" Then
                        .Cell(I, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                    End If
                    Mytext = "INSERT INTO td_ConcreteAnalysis_Bid (coan_ProjectID,coan_ConcreteID,coan_Idx,coan_Code,coan_Name,coan_Spec,coan_Unit,coan_Grade,coan_Price"
                    Mytext = Mytext + ",coan_SNAmount,coan_SNPrice,coan_SNTotal,Coan_SNBCPrice,coan_ShaAmount,coan_ShaPrice,coan_ShaTotal,Coan_ShaBCPrice,coan_ShiAmount,coan_ShiPrice,coan_ShiTotal,Coan_ShiBCPrice"
                    Mytext = Mytext + ",coan_ShuiAmount,coan_ShuiPrice,coan_ShuiTotal,Coan_ShuiBCPrice,coan_FMHAmount,coan_FMHPrice,coan_FMHTotal,Coan_FMHBCPrice,coan_WJJAmount,coan_WJJPrice,coan_WJJTotal"
                    Mytext = Mytext + ",Coan_WJJBCPrice,coan_CLJC,coan_SHB) values "
                    ' A numbers exported rows from 1 in grid order and is written quoted as
                    ' coan_Idx. Skipped rows do not advance it.
                    Mytext = Mytext & "('" & ZT_PGuid _
                           & "','" & SqlText(.Cell(I, 1).Tag) _
                            & "','" & A _
                            & "','" & SqlText(.Cell(I, 1).Text) _
                            & "'"

                    Mytext = Mytext & ",'" & SqlText(.Cell(I, 3).Text & .Cell(I, 4).Text) _
                            & "','" & SqlText(.Cell(I, 5).Text) & "', '" & SqlText(.Cell(I, 8).Text) _
                            & "','" & SqlText(.Cell(I, 6).Text) & "'," & Val(.Cell(I, 9).Text)
                    Mytext = Mytext & ",'" & coan(0) & "'," & coan(1) & "," & coan(2) & "," & coan(3)
                    Mytext = Mytext & ",'" & coan(4) & "'," & coan(5) & "," & coan(6) & "," & coan(7)
                    Mytext = Mytext & ",'" & coan(8) & "'," & coan(9) & "," & coan(10) & "," & coan(11)
                    Mytext = Mytext & ",'" & coan(12) & "'," & coan(13) & "," & coan(14) & "," & coan(15)
                    Mytext = Mytext & ",'" & coan(16) & "'," & coan(17) & "," & coan(18) & "," & coan(19)
                    Mytext = Mytext & ",'" & coan(20) & "'," & coan(21) & "," & coan(22) & "," & coan(23)

                    Mytext = Mytext & "," & .Cell(I, 10).DoubleValue _
                            & ",'" & SqlText(.Cell(I, 7).Text) & "')"

                    CNN.Execute(Mytext)

                    A = A + 1
                End If
            Next
        End With
        Return True
    End Function
    ''' <summary>
    ''' Writes td_MachineryAnalysis_Bid for machinery rows with a non-zero column 15 and a
    ''' composition list in column 12. It fills eight amount/price/total groups from code,amount
    ''' pairs whose codes are listed in the Select below.
    ''' </summary>
    Public Function OutMachineryAnalysis_Bid() As Boolean
        Dim I, J As Integer, Mytext As String, ArrCode() As String, BasicPirce() As String, coan(24) As String
        Dim A As Integer = 1
        With Module4.FJXK.GRID1
            For I = 1 To .Rows - 1
                If .Cell(I, 15).DoubleValue <> 0 And .Cell(I, 12).Text <> "" Then
                    For J = 0 To 23
                        coan(J) = "0"
                    Next
                    ArrCode = Split(.Cell(I, 12).Text, ",")
                    ' Pairs are read with the same Round rule as elsewhere. Codes not listed in
                    ' the Select are ignored, and a repeated code keeps its last pair.
                    For J = 0 To Round(ArrCode.Length / 2 - 1)
                        If ArrCode.GetValue(J * 2) <> "" Then
                            BasicPirce = Split(GetBasicPrice(ArrCode.GetValue(J * 2)), "|")
                            ' The Case order fixes the target columns. C0002 fills the RG group
                            ' and C0100 to C0104 fill QY through Shui in order, while C0106 fills
                            ' the MC group and C0105 the Mei group. These codes are the ones
                            ' OutBasicListFX_Bid always exports.
                            Select Case ArrCode.GetValue(J * 2)
                                Case "C0002"
                                    coan(0) = Val(ArrCode.GetValue(J * 2 + 1))
                                    coan(1) = Val(BasicPirce(0))
                                    ' The total here is price × amount with no Formatprice, unlike
                                    ' the concrete analysis. A code missing from FCLK gives price
                                    ' 0 and total 0.
                                    coan(2) = (Val(BasicPirce(0))) * (Val(ArrCode.GetValue(J * 2 + 1)))
                                Case "C0100"
                                    coan(3) = Val(ArrCode.GetValue(J * 2 + 1))
                                    coan(4) = Val(BasicPirce(0))
                                    coan(5) = (Val(BasicPirce(0))) * (Val(ArrCode.GetValue(J * 2 + 1)))
                                Case "C0101"
                                    coan(6) = Val(ArrCode.GetValue(J * 2 + 1))
                                    coan(7) = Val(BasicPirce(0))
                                    coan(8) = (Val(BasicPirce(0))) * (Val(ArrCode.GetValue(J * 2 + 1)))
                                Case "C0102"
                                    coan(9) = Val(ArrCode.GetValue(J * 2 + 1))
                                    coan(10) = Val(BasicPirce(0))
                                    coan(11) = (Val(BasicPirce(0))) * (Val(ArrCode.GetValue(J * 2 + 1)))
                                Case "C0103"
                                    coan(12) = Val(ArrCode.GetValue(J * 2 + 1))
                                    coan(13) = Val(BasicPirce(0))
                                    coan(14) = (Val(BasicPirce(0))) * (Val(ArrCode.GetValue(J * 2 + 1)))
                                Case "C0104"
                                    coan(15) = Val(ArrCode.GetValue(J * 2 + 1))
                                    coan(16) = Val(BasicPirce(0))
                                    coan(17) = (Val(BasicPirce(0))) * (Val(ArrCode.GetValue(J * 2 + 1)))
                                Case "C0106"
                                    coan(18) = Val(ArrCode.GetValue(J * 2 + 1))
                                    coan(19) = Val(BasicPirce(0))
                                    coan(20) = (Val(BasicPirce(0))) * (Val(ArrCode.GetValue(J * 2 + 1)))
                                Case "C0105"
                                    coan(21) = Val(ArrCode.GetValue(J * 2 + 1))
                                    coan(22) = Val(BasicPirce(0))
                                    coan(23) = (Val(BasicPirce(0))) * (Val(ArrCode.GetValue(J * 2 + 1)))
                            End Select
                        End If
                    Next
                    If .Cell(I, 1).Tag = "" Then
                        .Cell(I, 1).Tag = System.Guid.NewGuid.ToString.ToUpper
                    End If
                    Mytext = "INSERT INTO td_MachineryAnalysis_Bid(maan_ProjectID,maan_MachineryID,maan_Idx,maan_Code,maan_Name,maan_Spec,maan_Unit,maan_Price,maan_FirPrice,maan_SecPrice"
                    Mytext = Mytext + ",maan_RGAmount,maan_RGPrice,maan_RGTotal,maan_QYAmount,maan_QYPrice,maan_QYTotal,maan_CYAmount,maan_CYPrice"
                    Mytext = Mytext + ",maan_CYTotal,maan_DianAmount,maan_DianPrice,maan_DianTotal,maan_FengAmount,maan_FengPrice,maan_FengTotal,maan_ShuiAmount"
                    Mytext = Mytext + ",maan_ShuiPrice,maan_ShuiTotal,maan_MCAmount,maan_MCPrice,maan_MCTotal,maan_MeiAmount,maan_MeiPrice,maan_MeiTotal,maan_JXJC) values "
                    Mytext = Mytext & "('" & ZT_PGuid _
                           & "','" & SqlText(.Cell(I, 1).Tag) _
                            & "'," & A _
                            & ",'" & SqlText(.Cell(I, 1).Text) _
                            & "','" & SqlText(.Cell(I, 2).Text) & "'"

                    ' maan_Price is Val of column 5, FirPrice is column 9, SecPrice is column 10,
                    ' and maan_JXJC is column 6.
                    Mytext = Mytext & ",'" & SqlText(.Cell(I, 3).Text) & "','" & SqlText(.Cell(I, 4).Text) _
                            & "'," & Val(.Cell(I, 5).Text) & "," & .Cell(I, 9).DoubleValue & "," & .Cell(I, 10).DoubleValue
                    Mytext = Mytext & "," & "'" & coan(0) & "'," & coan(1) & "," & coan(2)
                    Mytext = Mytext & "," & "'" & coan(3) & "'," & coan(4) & "," & coan(5)
                    Mytext = Mytext & "," & "'" & coan(6) & "'," & coan(7) & "," & coan(8)
                    Mytext = Mytext & "," & "'" & coan(9) & "'," & coan(10) & "," & coan(11)
                    Mytext = Mytext & "," & "'" & coan(12) & "'," & coan(13) & "," & coan(14)
                    Mytext = Mytext & "," & "'" & coan(15) & "'," & coan(16) & "," & coan(17)
                    Mytext = Mytext & "," & "'" & coan(18) & "'," & coan(19) & "," & coan(20)
                    Mytext = Mytext & "," & "'" & coan(21) & "'," & coan(22) & "," & coan(23)

                    Mytext = Mytext & "," & .Cell(I, 6).DoubleValue & ")"
                    CNN.Execute(Mytext)

                    A = A + 1
                End If
            Next
        End With
        Return True
    End Function
    Private Shared Function SqlText(ByVal value As Object) As String
        ' Convert.ToString turns Nothing into an empty string, and each single quote is doubled so
        ' the value fits inside a quoted SQL literal. For example, a'b becomes a''b.
        Return Convert.ToString(value).Replace("'", "''")
    End Function
End Class
