' Exports the open project into a copy of a template database. Button_Click copies ZT_MbPath to
' ZT_TempPath, opens CNN, runs the Out* methods in a fixed order, closes the connection and copies
' the result to the chosen file. Each Out* method reads one grid (FXMQD.GridM, FCLK, FJXK or
' FHNTK) and executes INSERT text built by concatenation, with string values passed through
' SqlText and every row keyed by ZT_PGuid. Row GUIDs live in cell Tags and are created on first
' use, so a later table refers to the same ids an earlier one wrote. Sections of FXMQD.GridM are
' recognised by column 21 Tag values 1, 2, 11, 4 and 5.
Imports System.Data.OleDb
Imports FlexCell

Public Class ZT_BELBENIXBid
    ''' <summary>
    ''' Cleared only by OutBidInfo when the write date is empty; Button_Click reads it at the end to
    ''' choose between the success path and the failure path.
    ''' </summary>
    Dim mysuccess As Boolean
    Dim myDataAdapter As OleDbDataAdapter
    Dim myDataSet As System.Data.DataSet
    Dim intTopRow As Integer
    Dim intCurrentCol As Integer
    ''' <summary>
    ''' Returns the first row of FXMQD.GridM, starting from row 0, whose column 21 Tag equals Asign,
    ''' or -1 when none does; Button_Click uses it to find each section's header row.
    ''' </summary>
    Public Function GetPositionBySign(ByVal Asign As String) As Integer
        Dim G As Grid = FXMQD.GridM
        Dim i As Integer
        For i = 0 To G.Rows - 1
            If G.Cell(i, 21).Tag = Asign Then
                Return i
            End If
        Next

        Return -1
    End Function
    ''' <summary>
    ''' Doubles every single quote so a value can sit inside a quoted SQL literal, so it's becomes
    ''' it''s; Nothing becomes an empty literal. Numbers and some ids are concatenated without
    ''' passing through it.
    ''' </summary>
    Private Function SqlText(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("'", "''")
    End Function
    ''' <summary>
    ''' Runs the whole export for the path typed in TextBox1, reporting progress in ProgressBar1 and
    ''' Label2. The order of the Out* calls matters, because later tables use GUIDs that earlier
    ''' ones generate and store in the grid.
    ''' </summary>
    Public Sub Button_Click()
        Dim mytextbox As System.Windows.Forms.TextBox
        Dim mystring As String
        Dim myreturn As Integer
        mystring = garvidor.Tenderfrm.TextBox1.Text
        garvidor.Tenderfrm.ProgressBar1.Value = 0
        garvidor.Tenderfrm.Label2.Text = ""
        ' A blank path only returns focus to the text box; no file is touched.
        If Trim(mystring) = "" Then
            garvidor.Tenderfrm.TextBox1.Focus()
            Return
        End If

        ' Refreshes the column 5 Tag levels first, because OutBudgetNode, OutMeasuresNode and
        ' OutOtherNode read them to build parent links and index codes.
        Module_tree.Jllevel()

        ' Created only when empty, so repeated exports keep the same project id.
        If ZT_PGuid = "" Then ZT_PGuid = System.Guid.NewGuid.ToString().ToUpper()

        ' Any earlier file at the target path is removed before anything is written.
        If My.Computer.FileSystem.FileExists(mystring) Then
            My.Computer.FileSystem.DeleteFile(mystring)
        End If
        mysuccess = True
        initPath()
        garvidor.Tenderfrm.Label2.Text = "正在准备导出数据..."
        garvidor.Tenderfrm.ProgressBar1.Value = 10
        ' FileCopy overwrites ZT_TempPath with the template before connectdatebase opens CNN.
        FileCopy(ZT_MbPath, ZT_TempPath)
        connectdatebase()
        ' Finally closes CNN even when an export throws; the exception then propagates, so the
        ' copy to the target and the messages below do not run.
        Try

        garvidor.Tenderfrm.Label2.Text = "正在导出项目划分表 ..."
        garvidor.Tenderfrm.ProgressBar1.Value = 15
        OutProject()
        OutVerInfo()
        CLCXJS.Jsdjhejzj()
        CompelseBasic()
        CLSJCL.qddjfxb()
        OutManageNode()
        garvidor.Tenderfrm.Label2.Text = "正在导出永久工程量清单表-建设工程..."

        ' A section is exported only when its sign appears in column 21. The status texts name
        ' sign 1 as building works, 2 as electromechanical, 11 as metal structures, 4 as temporary
        ' works and 5 as other items.
        myreturn = GetPositionBySign("1")
        If myreturn <> -1 Then
            OutBudgetNode(myreturn)
        End If
        garvidor.Tenderfrm.Label2.Text = "正在导出永久工程量清单表-机电设备及安装工程..."
        garvidor.Tenderfrm.ProgressBar1.Value = 20
        myreturn = GetPositionBySign("2")
        If myreturn <> -1 Then
            OutBudgetNode(myreturn)
        End If
        garvidor.Tenderfrm.Label2.Text = "正在导出永久工程量清单表-金属结构设备及安装工程..."
        garvidor.Tenderfrm.ProgressBar1.Value = 25
        myreturn = GetPositionBySign("11")
        If myreturn <> -1 Then
            OutBudgetNode(myreturn)
        End If
        garvidor.Tenderfrm.Label2.Text = "正在导出施工临时工程清单表..."
        garvidor.Tenderfrm.ProgressBar1.Value = 30
        myreturn = GetPositionBySign("4")
        If myreturn <> -1 Then
            OutMeasuresNode(myreturn)
        End If
        garvidor.Tenderfrm.Label2.Text = "正在导出其他项目清单表..."
        garvidor.Tenderfrm.ProgressBar1.Value = 35
        myreturn = GetPositionBySign("5")
        If myreturn <> -1 Then
            OutOtherNode(myreturn)
        End If
        garvidor.Tenderfrm.Label2.Text = "正在导出招标材料要求表..."
        garvidor.Tenderfrm.ProgressBar1.Value = 40
        OutBasicList()
        garvidor.Tenderfrm.Label2.Text = "正在导出工程造价汇总表..."
        garvidor.Tenderfrm.ProgressBar1.Value = 45
        OutCostSum()
        garvidor.Tenderfrm.Label2.Text = "正在导出投标信息表 ..."
        garvidor.Tenderfrm.ProgressBar1.Value = 50
        OutBidInfo()
        garvidor.Tenderfrm.Label2.Text = "正在导出工料机汇总表 ..."
        garvidor.Tenderfrm.ProgressBar1.Value = 55
        OutBasicListFX_Bid()
        garvidor.Tenderfrm.Label2.Text = "正在导出清单工料机分析表 ..."
        garvidor.Tenderfrm.ProgressBar1.Value = 60
        OutBudgetBasicList_Bid()
        garvidor.Tenderfrm.Label2.Text = "正在导出清单套价分析表 ..."
        garvidor.Tenderfrm.ProgressBar1.Value = 70
        OutBudgetCalc_Bid()
        garvidor.Tenderfrm.Label2.Text = "正在导出单价分析表 ..."
        garvidor.Tenderfrm.ProgressBar1.Value = 75
        OutPriceAnalysis_Bid()

        garvidor.Tenderfrm.Label2.Text = "正在导出混凝土配合比分析表 ..."
        garvidor.Tenderfrm.ProgressBar1.Value = 85
        OutConcreteAnalysis_Bid()
        garvidor.Tenderfrm.Label2.Text = "正在导出施工机械台班分析表 ..."
        garvidor.Tenderfrm.ProgressBar1.Value = 90
        OutMachineryAnalysis_Bid()
        UpdateBidFile()
        garvidor.Tenderfrm.ProgressBar1.Value = 95
        Finally
            Closeconnectdatebase()
        End Try

        ' The temp file is copied to the target whether or not mysuccess is still True; the temp
        ' file is deleted and the form closed only on success.
        FileCopy(ZT_TempPath, mystring)
        garvidor.Tenderfrm.ProgressBar1.Value = 100
        If mysuccess Then
            garvidor.Tenderfrm.Label2.Text = "导出成功！"
            My.Computer.FileSystem.DeleteFile(ZT_TempPath)
            MsgBox("导出成功！")
            garvidor.Tenderfrm.Close()
            garvidor.Tenderfrm.Dispose()
        Else
            garvidor.Tenderfrm.Label2.Text = "导出失败！"
            MsgBox("导出失败！")
        End If

    End Sub
    ''' <summary>
    ''' Writes the single project row: id ZT_PGuid, the GCMC project value as its name, and type 2.
    ''' </summary>
    Public Function OutProject() As Boolean
        Dim mystring As String

        mystring = "INSERT INTO  td_Project  (proj_ProjectID,proj_Name,proj_Type) values ("
        mystring += "'" + SqlText(ZT_PGuid) + "','" + SqlText(GetPValuebyCode("GCMC")) + "',2)"
        CNN.Execute(mystring)
        Return True
    End Function
    ''' <summary>
    ''' ZT_AreaID is concatenated without quotes, so it must already be numeric text; the budget and
    ''' struct columns are fixed at 3 and 1.
    ''' </summary>
    Public Function OutVerInfo() As Boolean
        Dim mystring As String

        mystring = "INSERT INTO  td_VerInfo (vein_ProjectID,vein_AreaID,vein_Budget,vein_Struct) values ("
        mystring += "'" + SqlText(ZT_PGuid) + "'," + ZT_AreaID + "," & 3 & "," & 1 & ")"
        CNN.Execute(mystring)
        Return True
    End Function
    ''' <summary>
    ''' Rewrites td_BidInfo with the same values OutBidInfo inserts plus the NetDog code. The UPDATE
    ''' has no WHERE clause, so it changes every row of the table.
    ''' </summary>
    Public Function UpdateBidinfo() As Boolean
        Dim writedate As String = ""
        Dim mytring As String
        Dim myproject As String = ""
        Dim mycompany As String = ""
        Dim mywriter As String = ""


        GetValueList(writedate, myproject, mycompany, mywriter)

        mytring = "update  td_BidInfo  set biin_ProjectID='" + SqlText(ZT_PGuid) + "',biin_Name='" + SqlText(myproject) + "'"
        mytring = mytring + ",biin_Corporate='" + SqlText(mycompany) + "',biin_Writer='" + SqlText(mywriter) + "'"
        mytring = mytring + ",biin_WriteDate='" + SqlText(writedate) + "',biin_bugdtdogid='" + NetDog.dogCode.ToString + "'"
        CNN.Execute(mytring)
        Return True

    End Function
    ''' <summary>
    ''' Stores the project name in every BidFile row as EncryptStr output, the UTF-16 bytes in
    ''' Base64, which DecryptStr turns back into the name.
    ''' </summary>
    Public Function UpdateBidFile() As Boolean
        Dim mystring As String

        Dim mvalue As String = GetPValuebyCode("GCMC")
        mystring = "update BidFile set FileSource='" + EncryptStr(mvalue) + "'"
        CNN.Execute(mystring)
        Return True
    End Function

    ''' <summary>
    ''' Writes the management tree. It starts with a 整体工程 root whose id is the fixed zero GUID
    ''' literal and whose index is 001. Under it comes a 单位工程 node keyed by row 1's column 1 Tag
    ''' with index 001001, then one node for each section row signed 1, 2 or 11. Each total is
    ''' column 17 plus column 18 of its row. Section GUIDs created here are the ones OutBudgetNode
    ''' and OutCostSum later write as ManageNodeID.
    ''' </summary>
    Public Function OutManageNode() As Boolean


        Dim mlevel As Integer
        Dim myguid, mystring As String
        Dim myprojectguid As String

        myprojectguid = FXMQD.GridM.Cell(1, 1).Tag

        ' CNN reporting State 0 triggers connectdatebase, which lets this method also run on its
        ' own.
        If CNN.State = 0 Then
            connectdatebase()
        End If
        mystring = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        mystring += "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
        mystring += "('" + SqlText(ZT_PGuid) + "','00000000-0000-0000-0000-000000000000','','001','','整体工程',0,0,0,0,1,1," & (FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue) & ")"
        CNN.Execute(mystring)
        mystring = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
        mystring += "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
        mystring += "('" + SqlText(ZT_PGuid) + "','" + SqlText(myprojectguid) + "','00000000-0000-0000-0000-000000000000','001001','','单位工程',1,1,0,0,0,0," & (FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue) & ")"
        CNN.Execute(mystring)
        mlevel = 1
        With FXMQD.GridM
            For i = 2 To .Rows - 1
                ' Section rows get mlevel 1, 2, 3 and so on in grid order. mlevel is both
                ' mano_Code and the ordinal passed to GetTreedxIndex under 001001. The sign itself
                ' is written unquoted as mano_SpecType.
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid.ToString().ToUpper()
                    End If
                    myguid = .Cell(i, 1).Tag
                    mystring = "INSERT INTO td_ManageNode_Bid (mano_ProjectID,mano_ManageNodeID,mano_ParentID,mano_IdxCode,mano_Code,mano_Name,mano_Type,"
                    mystring += "mano_Count,mano_SpecType,mano_Budget,mano_Measures,mano_Other,mano_Total) values "
                    mystring += "('" + SqlText(ZT_PGuid) + "','" + SqlText(myguid) + "','" + SqlText(myprojectguid) + "','" + GetTreedxIndex("001001", mlevel) + "'," & mlevel
                    mystring += ",'" + SqlText(.Cell(i, 6).Text) + "',2,0," + .Cell(i, 21).Tag + ",1,0,0," & (FXMQD.GridM.Cell(i, 17).DoubleValue + FXMQD.GridM.Cell(i, 18).DoubleValue) & ")"
                    CNN.Execute(mystring)
                    mlevel = mlevel + 1
                End If

            Next 'i
        End With
        Return True
    End Function

    ''' <summary>
    ''' Writes the bill tree of one section whose header is at row AIndex: the header row first,
    ''' then each row in the section's span of ChildrenCount rows that qualifies as a heading or a
    ''' bill. Parent ids and index codes come from per-level arrays filled as rows are visited
    ''' top-down. myguid, the header's column 1 Tag, must already be set; OutManageNode sets it for
    ''' signs 1, 2 and 11.
    ''' </summary>
    Public Function OutBudgetNode(ByVal AIndex As Integer) As Boolean


        Dim i, m As Integer
        Dim Myfenpartbl, myprice As Double
        Dim myorder As Integer
        Dim myequprice As Double
        Dim myzdjxm, k, j As Integer
        ' Indexed by grid level k. IDXcode(k) keeps the GUID of the last row seen at level k,
        ' which is the parent id for level k + 1. GUIDcode(k) keeps that row's index code, and
        ' Plevel(k) the next ordinal to give at level k. Levels are expected below 20.
        Dim IDXcode(20) As String
        Dim GUIDcode(20) As String
        Dim Plevel(20) As Integer
        For i = 0 To 19
            Plevel(i) = 1
        Next
        Dim myguid As String
        Dim Myfenpart As Integer
        Dim mystring As String
        Dim myindex As Integer
        Dim Amguid As String

        With FXMQD.GridM

            Amguid = FXMQD.GridM.Cell(1, 1).Tag

            myguid = FXMQD.GridM.Cell(AIndex, 1).Tag
            If Trim(.Cell(AIndex, 48).Text) = "1" Then
                Myfenpart = 1
            Else
                Myfenpart = 0
            End If


            ' The header row gets the zero GUID literal as its node id, an empty parent and index
            ' 001; its price and total columns come straight from columns 15 to 18.
            mystring = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
            mystring += "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder,"
            mystring += "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,Buno_PriceTag) values "
            mystring += "('" + SqlText(ZT_PGuid) + "','" + SqlText(myguid) + "','00000000-0000-0000-0000-000000000000','','001','" + SqlText(.Cell(AIndex, 3).Text) + "','" + SqlText(.Cell(AIndex, 6).Text)
            mystring = mystring + "','" + SqlText(.Cell(AIndex, 10).Text) + "','1',0,0,0"
            mystring += "," & .Cell(AIndex, 15).DoubleValue & "," & .Cell(AIndex, 16).DoubleValue
            mystring += "," & .Cell(AIndex, 17).DoubleValue & "," & .Cell(AIndex, 18).DoubleValue & ",1,'" & SqlText(.Cell(AIndex, 20).Text) & "','" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text)
            mystring += "','" & SqlText(.Cell(AIndex, 5).Text) & "','" & SqlText(.Cell(AIndex, 33).Tag) & "')"
            CNN.Execute(mystring)


            ' Seeding the header's level with the zero GUID literal and 001 makes rows one level
            ' below point to the header as their parent and number their codes beneath 001.
            k = Int(.Cell(AIndex, 5).Tag)
            IDXcode(k) = "00000000-0000-0000-0000-000000000000"
            GUIDcode(k) = "001"
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                myindex = -1
                j = Int(.Cell(i + AIndex, 5).Tag)
                ' Going back up from level k to a shallower level j resets the ordinals of all
                ' deeper levels, so each new branch numbers its children from 1. Example: under a
                ' level 2 header, rows at levels 3, 4, 4, 3, 4 get ordinals 1, 1, 2, 2, 1 when
                ' every row is written.
                If k > j Then
                    For m = j + 1 To 19
                        Plevel(m) = 1
                    Next
                End If

                If Trim(.Cell(i + AIndex, 48).Text) = "1" Then
                    Myfenpart = 1
                Else
                    Myfenpart = 0
                End If
                k = Int(.Cell(i + AIndex, 5).Tag)
                myorder = Plevel(k)

                If .Cell(i + AIndex, 1).Tag = "" Then
                    .Cell(i + AIndex, 1).Tag = System.Guid.NewGuid.ToString().ToUpper()
                End If
                IDXcode(k) = .Cell(i + AIndex, 1).Tag
                GUIDcode(k) = GetTreedxIndex(GUIDcode(k - 1), myorder)

                ' myindex becomes the row type. It is 1 when column 3 (buno_Idx) and column 6
                ' (buno_Name) are set but column 12, the amount, is empty. It is 2 when an amount
                ' is present and column 23 is not recognised by DEMC. Other rows are not written,
                ' but they still update IDXcode and GUIDcode at their level.
                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text = "" Then
                    myindex = 1
                ElseIf .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text <> "" And DEMC(.Cell(i + AIndex, 23).Text) = False Then
                    myindex = 2
                End If
                If myindex <> -1 Then
                    myprice = 0
                    myequprice = 0
                    ' The ordinal at level k advances only for written rows, so skipped rows leave
                    ' no gaps in the index codes.
                    Plevel(k) = myorder + 1

                    ' An empty or zero amount is written as 1.
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        Myfenpartbl = 1
                    Else
                        Myfenpartbl = .Cell(i + AIndex, 12).DoubleValue
                    End If

                    If .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        myzdjxm = 1
                    Else
                        myzdjxm = 0
                    End If
                    ' Column 17 Tag is a comma list. Item 0 becomes BidPriceHyder when there are
                    ' at least two items, and item 2 becomes EquPriceHyder when there are at least
                    ' four. So 12.5,a,3.2,b gives 12.5 and 3.2, while 12.5 alone gives 0 and 0.
                    If .Cell(i + AIndex, 17).Tag.Split(",").Length > 1 Then myprice = Val(.Cell(i + AIndex, 17).Tag.Split(",").GetValue(0))
                    If .Cell(i + AIndex, 17).Tag.Split(",").Length > 3 Then myequprice = Val(.Cell(i + AIndex, 17).Tag.Split(",").GetValue(2))

                    mystring = "INSERT INTO td_BudgetNode_Bid (buno_ProjectID,buno_ManageNodeID,buno_BudgetNodeID,buno_ParentID,buno_IdxCode,buno_Idx,buno_Name,"
                    mystring += "buno_Unit,buno_Amount,buno_Type,buno_BidPriceHyder,buno_EquPriceHyder, "
                    mystring += "buno_Price,buno_EquPrice,buno_Total,buno_EquTotal,buno_Source,buno_Memo,buno_JobContent,buno_JobIdentity,buno_Code,Buno_PriceTag) values "
                    ' ParentID is IDXcode(k - 1), the GUID of the nearest earlier row one level
                    ' up; the index code extends that row's code with this row's ordinal.
                    mystring += "('" + SqlText(ZT_PGuid) + "','" + SqlText(myguid) + "','" + SqlText(.Cell(i + AIndex, 1).Tag) + "','" + SqlText(IDXcode(k - 1)) + "','" + GUIDcode(k) + "','" + SqlText(.Cell(i + AIndex, 3).Text) + "','" + SqlText(.Cell(i + AIndex, 6).Text)
                    mystring += "','" + SqlText(.Cell(i + AIndex, 10).Text) + "','" & Myfenpartbl & "'," & myindex
                    mystring += "," & myprice & "," & myequprice

                    ' A 暂定价项目 row with an empty price or total cell writes SQL null for that
                    ' column instead of 0.
                    If .Cell(i + AIndex, 15).Text = Nothing And .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        mystring += ",null"
                    Else
                        mystring = mystring + "," & .Cell(i + AIndex, 15).DoubleValue
                    End If
                    If .Cell(i + AIndex, 16).Text = Nothing And .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        mystring += ",null"
                    Else
                        mystring = mystring + "," & .Cell(i + AIndex, 16).DoubleValue
                    End If
                    If .Cell(i + AIndex, 17).Text = Nothing And .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        mystring += ",null"
                    Else
                        mystring = mystring + "," & .Cell(i + AIndex, 17).DoubleValue
                    End If
                    If .Cell(i + AIndex, 18).Text = Nothing And .Cell(i + AIndex, 23).Text = "暂定价项目" Then
                        mystring += ",null"
                    Else
                        mystring = mystring + "," & .Cell(i + AIndex, 18).DoubleValue
                    End If

                    mystring += ",1,'" & SqlText(.Cell(i + AIndex, 20).Text) & "','" & SqlText(.Cell(i + AIndex, 19).Text) & "','" & SqlText(.Cell(i + AIndex, 7).Text)
                    mystring += "','" & SqlText(.Cell(i + AIndex, 5).Text) & "','" & SqlText(.Cell(i + AIndex, 33).Tag) & "')"
                    CNN.Execute(mystring)
                End If

            Next 'i
        End With
        Return True


    End Function
    ''' <summary>
    ''' Same walk as OutBudgetNode for the section at AIndex, writing td_MeasuresNode_Bid. The
    ''' header's GUID is created here if missing and is used as ManageNodeID for every row, while
    ''' the header's own node id is the zero GUID literal. Only rows whose column 20 Tag is 1 are
    ''' written. Each row's column 21 Tag goes into meno_BudgetType.
    ''' </summary>
    Public Function OutMeasuresNode(ByVal AIndex As Integer) As Boolean


        Dim i, m As Integer
        Dim Myfenpartbl, myprice As Double
        Dim myorder, k, j As Integer
        Dim IDXcode(20) As String
        Dim GUIDcode(20) As String
        Dim Plevel(20) As Integer
        For i = 0 To 19
            Plevel(i) = 1
        Next
        Dim Amguid, mystring As String
        Dim myindex As Integer

        With FXMQD.GridM

            If .Cell(AIndex, 1).Tag = "" Then .Cell(AIndex, 1).Tag = System.Guid.NewGuid.ToString().ToUpper()
            Amguid = FXMQD.GridM.Cell(AIndex, 1).Tag
            mystring = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
            mystring += "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source,meno_JobContent,meno_JobIdentity,meno_BudgetType,meno_Code) values "
            mystring += "('" + SqlText(ZT_PGuid) + "','" + SqlText(Amguid) + "','00000000-0000-0000-0000-000000000000','','001','" + SqlText(.Cell(AIndex, 3).Text) + "','" + SqlText(.Cell(AIndex, 6).Text) + "'"
            mystring += ",'" & SqlText(.Cell(AIndex, 10).Text) & "','1',1,'" & SqlText(.Cell(AIndex, 20).Text) & "'"
            mystring += "," & .Cell(AIndex, 15).DoubleValue & "," & .Cell(AIndex, 17).DoubleValue & ",0,1,'" & SqlText(.Cell(AIndex, 19).Text) & "','" & SqlText(.Cell(AIndex, 7).Text) & "','" & SqlText(.Cell(AIndex, 21).Tag)
            mystring += "','" & SqlText(.Cell(AIndex, 5).Text) & "')"

            CNN.Execute(mystring)
            ' Unlike OutBudgetNode, the header level is seeded with the section GUID, so
            ' first-level children carry the section GUID as ParentID.
            k = Int(.Cell(AIndex, 5).Tag)
            IDXcode(k) = Amguid
            GUIDcode(k) = "001"
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                j = Int(.Cell(i + AIndex, 5).Tag)
                If k > j Then
                    For m = j + 1 To 19
                        Plevel(m) = 1
                    Next
                End If
                k = Int(.Cell(i + AIndex, 5).Tag)
                myorder = Plevel(k)

                If .Cell(i + AIndex, 1).Tag = "" Then
                    .Cell(i + AIndex, 1).Tag = System.Guid.NewGuid.ToString().ToUpper()
                End If
                IDXcode(k) = .Cell(i + AIndex, 1).Tag
                GUIDcode(k) = GetTreedxIndex(GUIDcode(k - 1), myorder)

                ' myindex is declared outside the loop and never reset, so a row matching neither
                ' test writes the previous row's type, or 0 before any match.
                If .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text = "" Then
                    myindex = 1
                ElseIf .Cell(i + AIndex, 3).Text <> "" And .Cell(i + AIndex, 6).Text <> "" And .Cell(i + AIndex, 12).Text <> "" And DEMC(.Cell(i + AIndex, 23).Text) = False Then
                    myindex = 2
                End If
                ' Only rows with 1 in column 20 Tag are written and advance the ordinal. myprice
                ' is item 0 of the column 17 Tag list when that list has at least two items.
                If Trim(.Cell(i + AIndex, 20).Tag) = "1" Then
                    myprice = 0
                    Plevel(k) = myorder + 1

                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        Myfenpartbl = 1
                    Else
                        Myfenpartbl = .Cell(i + AIndex, 12).DoubleValue
                    End If

                    If .Cell(i + AIndex, 17).Tag.Split(",").Length > 1 Then myprice = Val(.Cell(i + AIndex, 17).Tag.Split(",").GetValue(0))
                    mystring = "INSERT INTO td_MeasuresNode_Bid (meno_ProjectID,meno_ManageNodeID,meno_MeasuresNodeID,meno_ParentID,meno_IdxCode,meno_Idx,meno_Name,"
                    mystring += "meno_Unit,meno_Amount,meno_Type,meno_Memo,meno_Price,meno_Total,meno_BidPriceHyder,meno_Source,meno_JobContent,meno_JobIdentity,meno_BudgetType,meno_Code) values "
                    mystring += "('" + SqlText(ZT_PGuid) + "','" + SqlText(Amguid) + "','" + SqlText(.Cell(i + AIndex, 1).Tag) + "','" + SqlText(IDXcode(k - 1)) + "','" + GUIDcode(k) + "','" + SqlText(.Cell(i + AIndex, 3).Text) + "','" + SqlText(.Cell(i + AIndex, 6).Text)
                    mystring += "','" + SqlText(.Cell(i + AIndex, 10).Text) + "','" & Myfenpartbl & "'," & myindex & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'"
                    mystring += "," & .Cell(i + AIndex, 15).DoubleValue & "," & .Cell(i + AIndex, 17).DoubleValue & "," & myprice & ",1,'" & SqlText(.Cell(i + AIndex, 19).Text)
                    mystring += "','" & SqlText(.Cell(i + AIndex, 7).Text) & "','" & SqlText(.Cell(i + AIndex, 21).Tag)
                    mystring += "','" & SqlText(.Cell(i + AIndex, 5).Text) & "')"
                    CNN.Execute(mystring)

                End If
            Next 'i
        End With
        Return True


    End Function
    ''' <summary>
    ''' Writes the other-items section at AIndex to td_OtherNode_Bid: the section row under index
    ''' 001001, then its written children, and last a 根 root row with the zero GUID literal as id
    ''' and index 001, carrying the section's column 17 total. Every row uses the ManageNodeID read
    ''' from FrmMAIN.RJCSGRID rather than a grid Tag.
    ''' </summary>
    Public Function OutOtherNode(ByVal AIndex As Integer) As Boolean


        Dim i, m As Integer
        Dim Myfenpartbl As Double
        Dim myorder, k, j As Integer
        Dim IDXcode(20) As String
        Dim GUIDcode(20) As String
        Dim Plevel(20) As Integer
        For i = 0 To 19
            Plevel(i) = 1
        Next
        Dim Amguid As String
        Dim myprice As Double
        Dim PD As Integer
        Dim mystring As String
        Dim myprice1 As Double

        With FXMQD.GridM

            ' Cell (14, 2) of FrmMAIN.RJCSGRID supplies the ManageNodeID for all rows this method
            ' writes.
            Amguid = My.Forms.FrmMAIN.RJCSGRID.Cell(14, 2).Text
            If .Cell(AIndex, 1).Tag = "" Then .Cell(AIndex, 1).Tag = System.Guid.NewGuid.ToString().ToUpper()
            myprice1 = .Cell(AIndex, 17).DoubleValue

            mystring = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            mystring += "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source,otno_PaySign) values "
            mystring += "('" + SqlText(ZT_PGuid) + "','" + SqlText(Amguid) + "','" + SqlText(.Cell(AIndex, 1).Tag) + "','00000000-0000-0000-0000-000000000000','001001','" + SqlText(.Cell(AIndex, 3).Text) + "','" + SqlText(.Cell(AIndex, 6).Text)
            mystring += "','" + SqlText(.Cell(AIndex, 10).Text) + "','1'," & .Cell(AIndex, 15).DoubleValue
            mystring += "," & .Cell(AIndex, 17).DoubleValue & ",'" & SqlText(.Cell(AIndex, 20).Text) & "',5,1,2)"
            CNN.Execute(mystring)
            ' Children one level down take the section row's GUID as parent and number their codes
            ' beneath 001001.
            k = Int(.Cell(AIndex, 5).Tag)
            IDXcode(k) = .Cell(AIndex, 1).Tag
            GUIDcode(k) = "001001"
            For i = 1 To m_Root.FindNode(AIndex + 1).ChildrenCount
                j = Int(.Cell(i + AIndex, 5).Tag)
                If k > j Then
                    For m = j + 1 To 19
                        Plevel(m) = 1
                    Next
                End If
                k = Int(.Cell(i + AIndex, 5).Tag)
                myorder = Plevel(k)

                If .Cell(i + AIndex, 1).Tag = "" Then
                    .Cell(i + AIndex, 1).Tag = System.Guid.NewGuid.ToString().ToUpper()
                End If
                IDXcode(k) = .Cell(i + AIndex, 1).Tag
                GUIDcode(k) = GetTreedxIndex(GUIDcode(k - 1), myorder)

                If Trim(.Cell(i + AIndex, 20).Tag) = "1" Then
                    Plevel(k) = myorder + 1
                    ' With no amount in column 12, the row is written with amount 1 and the column
                    ' 17 total as its price; with an amount, column 15 is the price. A blank
                    ' amount with a total of 500 gives 1 × 500.
                    If .Cell(i + AIndex, 12).DoubleValue = 0 Then
                        Myfenpartbl = 1
                        myprice = .Cell(i + AIndex, 17).DoubleValue
                    Else
                        Myfenpartbl = .Cell(i + AIndex, 12).DoubleValue
                        myprice = .Cell(i + AIndex, 15).DoubleValue
                    End If

                    ' Column 21 Tag becomes otno_Type; it is assigned to an Integer, so it must
                    ' convert to a whole number.
                    PD = .Cell(i + AIndex, 21).Tag
                    mystring = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
                    mystring += "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_PaySign,otno_Source) values "
                    mystring += "('" + SqlText(ZT_PGuid) + "','" + SqlText(Amguid) + "','" + SqlText(.Cell(i + AIndex, 1).Tag) + "','" + SqlText(IDXcode(k - 1)) + "','" + GUIDcode(k) + "','" + SqlText(.Cell(i + AIndex, 3).Text) + "','" + SqlText(.Cell(i + AIndex, 6).Text)
                    mystring += "','" + SqlText(.Cell(i + AIndex, 10).Text) + "','" & Myfenpartbl & "'," & myprice
                    mystring += "," & .Cell(i + AIndex, 17).DoubleValue & ",'" & SqlText(.Cell(i + AIndex, 20).Text) & "'," & PD & ",2,1)"
                    CNN.Execute(mystring)

                End If
            Next 'i
            ' Written after the children; its id equals the ParentID given to the section row, so
            ' this root closes the tree.
            mystring = "INSERT INTO td_OtherNode_Bid (otno_ProjectID,otno_ManageNodeID,otno_OtherNodeID,otno_ParentID,otno_IdxCode,otno_Idx,otno_Name,"
            mystring += "otno_Unit,otno_Amount,otno_Price,otno_Total,otno_Memo,otno_Type,otno_Source,otno_PaySign) values "
            mystring += "('" + SqlText(ZT_PGuid) + "','" + SqlText(Amguid) + "','00000000-0000-0000-0000-000000000000','','001','根','qt'"
            mystring += ",'根','1'," & myprice1 & "," & myprice1
            mystring += ",'',0,1,0)"
            CNN.Execute(mystring)

        End With
        Return True


    End Function
    ''' <summary>
    ''' Writes only the FCLK.GRID1 materials whose 暂定材料 column reads 暂定价材料. The id is the text of
    ''' the 招标材料GUID column, the same value OutBasicListFX_Bid stores as blfx_BasicListID, which
    ''' links the two tables. State is fixed at 2 and IsBudget at 0; the price comes from column 8
    ''' and PriceHyder from column 7.
    ''' </summary>
    Public Function OutBasicList() As Boolean


        Dim i, mystatus, j As Integer
        Dim mystring As String
        mystatus = 2
        With FCLK.GRID1
            For i = 1 To .Rows - 1
                If .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then


                    j = GetBasictypeByCode(.Cell(i, 1).Text)

                    mystring = "INSERT INTO td_BasicList_Bid (bali_ProjectID,bali_BasicListID,bali_Code,bali_Name,bali_Spec,bali_Unit,bali_Amount,bali_Price,bali_Type"
                    mystring += ",bali_State,bali_IsBudget,bali_PriceHyder,bali_Memo) values "
                    mystring += "('" + SqlText(ZT_PGuid) + "','" + SqlText(.Cell(i, GRID_COL("招标材料GUID")).Text) + "','" + SqlText(.Cell(i, 1).Text) + "','" + SqlText(.Cell(i, 2).Text) + "'"
                    mystring += ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "', '" & .Cell(i, GRID_COL("用量")).DoubleValue & "'," & .Cell(i, 8).DoubleValue
                    mystring += "," & j & "," & mystatus & ",0," & .Cell(i, 7).DoubleValue & ",'" & SqlText(.Cell(i, GRID_COL("备注")).Text) & "')"
                    CNN.Execute(mystring)

                End If

            Next
        End With



        Return True
    End Function
    ''' <summary>
    ''' Inserts the single bid-info row from the project, company, writer and date that GetValueList
    ''' fills. It adds the grand total of row 1 (columns 17 + 18) and DOGNUMBER.
    ''' </summary>
    Public Function OutBidInfo() As Boolean


        Dim i As Integer
        Dim mystring As String
        Dim myprice As Double
        Dim mystatus As Integer
        Dim writedate As String = ""
        Dim mytring As String
        Dim myproject As String = ""
        Dim mycompany As String = ""
        Dim mywriter As String = ""


        GetValueList(writedate, myproject, mycompany, mywriter)
        ' An empty write date stops only this method: mysuccess becomes False and a message shows.
        ' Button_Click carries on with the remaining exports before reporting failure.
        If writedate = "" Then
            mysuccess = False
            MsgBox("编制时间为空！")
            Return False
        End If


        mystring = "INSERT INTO  td_BidInfo (biin_ProjectID,biin_Name,biin_Corporate,biin_Writer,biin_WriteDate,biin_Total,biin_bugdtdogid) values ("
        mystring += "'" + SqlText(ZT_PGuid) + "','" + SqlText(myproject) + "','" + SqlText(mycompany) + "','" + SqlText(mywriter) + "','" + SqlText(writedate) + "',"
        ' + binds tighter than &, so the two doubles are summed before the text is appended.
        mystring += FXMQD.GridM.Cell(1, 17).DoubleValue + FXMQD.GridM.Cell(1, 18).DoubleValue & ",'" & DOGNUMBER & "')"

        CNN.Execute(mystring)
        Return True
    End Function
    ''' <summary>
    ''' Writes cost-type 1 rows for sections 1, 2 and 11 using their own GUIDs. Rows signed 4
    ''' become type 2 and rows signed 5 become type 3, both with the all-zero GUID. The 单位工程 row
    ''' carries the running sum of sections 1, 2 and 11, the 整体工程 row the row 1 total.
    ''' </summary>
    Public Function OutCostSum() As Boolean
        Dim count As Integer
        Dim totalTzprice, totalprice As Double
        Dim mystring As String

        ' totalprice accumulates across sections, while totalTzprice is overwritten for each
        ' matching row. Sections of 100 and 50 give a 单位工程 total of 150.
        totalprice = 0
        totalTzprice = 0
        With FXMQD.GridM
            For count = 1 To .Rows - 1
                If .Cell(count, 21).Tag = "1" Or .Cell(count, 21).Tag = "2" Or .Cell(count, 21).Tag = "11" Then
                    totalTzprice = .Cell(count, 17).DoubleValue + .Cell(count, 18).DoubleValue
                    totalprice = totalprice + totalTzprice
                    mystring = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    mystring += "('" + SqlText(ZT_PGuid) + "','" + SqlText(.Cell(count, 1).Tag) + "',1,'" + SqlText(.Cell(count, 6).Text) + "'," & totalTzprice & ")"
                    CNN.Execute(mystring)
                End If
                If .Cell(count, 21).Tag = "4" Then
                    totalTzprice = .Cell(count, 17).DoubleValue + .Cell(count, 18).DoubleValue
                    mystring = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    mystring += "('" + SqlText(ZT_PGuid) + "','" + "00000000-0000-0000-0000-000000000000" + "',2,'" + SqlText(.Cell(count, 6).Text) + "'," & totalTzprice & ")"
                    CNN.Execute(mystring)
                End If
                If .Cell(count, 21).Tag = "5" Then
                    totalTzprice = .Cell(count, 17).DoubleValue + .Cell(count, 18).DoubleValue
                    mystring = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
                    mystring += "('" + SqlText(ZT_PGuid) + "','" + "00000000-0000-0000-0000-000000000000" + "',3,'" + SqlText(.Cell(count, 6).Text) + "'," & totalTzprice & ")"
                    CNN.Execute(mystring)
                End If
            Next
            mystring = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            mystring += "('" + SqlText(ZT_PGuid) + "','" + SqlText(.Cell(1, 1).Tag) + "',1,'单位工程'," & totalprice & ")"
            CNN.Execute(mystring)
            totalTzprice = .Cell(1, 17).DoubleValue + .Cell(1, 18).DoubleValue
            mystring = "INSERT INTO td_CostSum_Bid (cosu_ProjectID,cosu_ManageNodeID,cosu_CostType,cosu_Name,cosu_Total) values "
            mystring += "('" + SqlText(ZT_PGuid) + "','" + "00000000-0000-0000-0000-000000000000" + "',1" + ",'整体工程'," & totalTzprice & ")"
            CNN.Execute(mystring)
        End With
        Return True
    End Function
    ''' <summary>
    ''' Writes the resource summary from three grids: materials from FCLK.GRID1, machines from
    ''' FJXK.GRID1 with type 3, and concrete mixes from FHNTK.BG_HNT with type 2. Every written row
    ''' gets a GUID in column 1 Tag, stored as blfx_BasicListFXID. Materials take their type from
    ''' GetBasictypeByCode and their 0/1 flags from whether the 主材 and 基础材料标识 columns are non-empty.
    ''' </summary>
    Public Function OutBasicListFX_Bid() As Boolean
        Dim i, l, j, k As Integer
        Dim mystring As String
        Dim myprice As Double

        With FCLK.GRID1
            For i = 1 To .Rows - 1
                ' A material is written when its 用量 is non-zero or it is marked provisional; the
                ' listed codes are written even when their usage is zero.
                If .Cell(i, GRID_COL("用量")).DoubleValue <> 0 Or _
                .Cell(i, 1).Text = "C0030" Or _
                .Cell(i, 1).Text = "C0031" Or _
                .Cell(i, 1).Text = "C0100" Or _
                .Cell(i, 1).Text = "C0101" Or _
                .Cell(i, 1).Text = "C0102" Or _
                .Cell(i, 1).Text = "C0103" Or _
                .Cell(i, 1).Text = "C0104" Or _
                .Cell(i, 1).Text = "C0105" Or _
                .Cell(i, 1).Text = "C0106" Or _
                .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    j = GetBasictypeByCode(.Cell(i, 1).Text)
                    If .Cell(i, 1).Tag = "" Then .Cell(i, 1).Tag = System.Guid.NewGuid.ToString().ToUpper()
                    If .Cell(i, GRID_COL("主材")).Text <> "" Then k = 1 Else k = 0
                    If .Cell(i, GRID_COL("基础材料标识")).Text <> "" Then l = 1 Else l = 0
                    mystring = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    mystring += ",blfx_Major,blfx_PriceHyder,blfx_Memo,blfx_BasePriceTag) values "
                    mystring += "('" + SqlText(ZT_PGuid) + "','" + SqlText(.Cell(i, 1).Tag) + "','" + SqlText(.Cell(i, GRID_COL("招标材料GUID")).Text) + "','" + SqlText(.Cell(i, 1).Text) + "','" + SqlText(.Cell(i, 2).Text) + "'"
                    mystring += ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "', " & .Cell(i, GRID_COL("用量")).DoubleValue & "," & .Cell(i, 5).DoubleValue
                    mystring += "," & j & "," & k & "," & .Cell(i, 6).DoubleValue & ",'" & SqlText(.Cell(i, GRID_COL("备注")).Text) & "'," & l & ")"
                    CNN.Execute(mystring)

                End If
            Next
        End With

        With FJXK.GRID1

            For i = 1 To .Rows - 1

                ' Machines are written when column 15, written as the amount, is non-zero; J0005
                ' and J0009 are written even at zero.
                If .Cell(i, 15).DoubleValue <> 0 Or .Cell(i, 1).Text = "J0005" Or .Cell(i, 1).Text = "J0009" Then
                    j = 3
                    If .Cell(i, 1).Tag = "" Then .Cell(i, 1).Tag = System.Guid.NewGuid.ToString().ToUpper()
                    ' PriceHyder is column 5 only when column 6 is non-zero, otherwise 0; the
                    ' concrete block below applies the same test to columns 9 and 10.
                    If Not .Cell(i, 6).DoubleValue = 0 Then
                        myprice = .Cell(i, 5).DoubleValue
                    Else
                        myprice = 0
                    End If

                    mystring = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    mystring += ",blfx_Major,blfx_PriceHyder,blfx_Memo) values "
                    mystring += "('" + SqlText(ZT_PGuid) + "','" + SqlText(.Cell(i, 1).Tag) + "','','" + SqlText(.Cell(i, 1).Text) + "','" + SqlText(.Cell(i, 2).Text) + "'"
                    mystring += ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "', " & .Cell(i, 15).DoubleValue & "," & .Cell(i, 8).DoubleValue

                    mystring += "," & j & ",0," & myprice & ",'')"
                    CNN.Execute(mystring)

                End If

            Next
        End With
        '混凝土
        With FHNTK.BG_HNT

            ' Concrete mixes are written only when column 15, which becomes the amount, is
            ' non-zero.
            For i = 1 To .Rows - 1

                If .Cell(i, 15).DoubleValue <> 0 Then
                    j = 2
                    If .Cell(i, 1).Tag = "" Then .Cell(i, 1).Tag = System.Guid.NewGuid.ToString().ToUpper()
                    If Not .Cell(i, 10).DoubleValue = 0 Then
                        myprice = .Cell(i, 9).DoubleValue
                    Else
                        myprice = 0
                    End If

                    mystring = "INSERT INTO td_BasicListFX_Bid (blfx_ProjectID,blfx_BasicListFXID,blfx_BasicListID,blfx_Code,blfx_Name,blfx_Spec,blfx_Unit,blfx_Amount,blfx_Price,blfx_Type"
                    mystring += ",blfx_Major,blfx_PriceHyder) values "
                    mystring += "('" + SqlText(ZT_PGuid) + "','" + SqlText(.Cell(i, 1).Tag) + "','','" + SqlText(.Cell(i, 1).Text) + "','" + SqlText(.Cell(i, 3).Text) + "'"
                    mystring += ",'" & SqlText(.Cell(i, 4).Text) & "','" & SqlText(.Cell(i, 8).Text) & "', " & .Cell(i, 15).DoubleValue & "," & .Cell(i, 11).DoubleValue

                    mystring += "," & j & ",0," & myprice & ")"
                    CNN.Execute(mystring)

                End If
            Next
        End With


        Return True
    End Function
    ''' <summary>
    ''' Linear search of the temp grid for the row whose columns 1, 2 and 4 hold this section GUID,
    ''' bill GUID and code. It does not stop at a match, so it returns the last matching row, or -1
    ''' when none matches.
    ''' </summary>
    Public Function FindBasicformGrudTemp(ByVal AMGuid As String, ByVal ABGuid As String, ByVal ABCode As String, ByVal AGridTemp As Grid) As Integer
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
    ''' Collects each bill's resource amounts from column 31 into an in-memory FlexCell grid,
    ''' merging repeated codes. It then writes one td_BudgetBasicList_Bid row per section, bill and
    ''' code. Section rows set the current section GUID, and bill rows contribute: those with
    ''' columns 3 and 12 set and column 23 not recognised by DEMC.
    ''' </summary>
    Public Function OutBudgetBasicList_Bid() As Boolean

        Dim gridTemp As New Grid
        gridTemp.Cols = 6
        gridTemp.Rows = 1
        Dim i, j As Integer
        Dim StrSplit() As String
        Dim mbguid As String
        Dim k As Integer
        Dim mmguid As String = ""
        Dim mbguid2 As String = ""
        Dim mystring As String
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                ' Rows signed 4 and 5 set the section GUID here as well, unlike OutBudgetCalc_Bid,
                ' so bills in those sections are included.
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" _
                    Or .Cell(i, 21).Tag = "4" Or .Cell(i, 21).Tag = "5" Then
                    mmguid = .Cell(i, 1).Tag
                ElseIf .Cell(i, 3).Text <> "" And .Cell(i, 12).Text <> "" And DEMC(.Cell(i, 23).Text) = False Then
                    mbguid = .Cell(i, 1).Tag
                    ' Column 31 holds code,amount pairs; A,2,B,0.5,A,1 gives A = 3 and B = 0.5 for
                    ' this bill. An empty code element, as left by a trailing comma, is skipped.
                    StrSplit = Split(.Cell(i, 31).Text, ",")
                    For j = 0 To StrSplit.Length / 2 - 1
                        If StrSplit(j * 2) <> "" Then
                            k = FindBasicformGrudTemp(mmguid, mbguid, StrSplit(j * 2), gridTemp)
                            ' A match adds to the stored amount; otherwise a new temp row starts
                            ' at this amount. Columns 1 to 4 are rewritten either way, with column
                            ' 3 taking the first |-field of GetTenderBasicInfo(code, 0) as the
                            ' BasicListID.
                            If Not k = -1 Then
                                gridTemp.Cell(k, 5).Text = gridTemp.Cell(k, 5).DoubleValue + Val(StrSplit((j * 2) + 1))
                            Else
                                gridTemp.AddItem("", True)
                                k = gridTemp.Rows - 1
                                gridTemp.Cell(k, 5).Text = Val(StrSplit((j * 2) + 1))

                            End If
                            gridTemp.Cell(k, 1).Text = mmguid
                            gridTemp.Cell(k, 2).Text = mbguid
                            mbguid2 = GetTenderBasicInfo(StrSplit(j * 2), 0)
                            gridTemp.Cell(k, 3).Text = mbguid2.Split("|").GetValue(0)
                            gridTemp.Cell(k, 4).Text = StrSplit(j * 2)
                        End If
                    Next
                End If

            Next
        End With
        With gridTemp
            For i = 1 To .Rows - 1

                mystring = "INSERT INTO td_BudgetBasicList_Bid (bubl_ProjectID,bubl_ManageNodeID,bubl_BudgetNodeID,bubl_BasicListID,bubl_Amount) values "
                mystring += "('" + SqlText(ZT_PGuid) + "','" + SqlText(.Cell(i, 1).Text) + "','" + SqlText(.Cell(i, 2).Text) + "','" + SqlText(.Cell(i, 3).Text)
                mystring += "','" & .Cell(i, 5).DoubleValue & "')"
                CNN.Execute(mystring)
            Next
        End With




        Return True
    End Function
    ''' <summary>
    ''' Writes the quota rows of the referenced bill ANode for a bill that borrows its unit price.
    ''' Each child's amount is scaled by this bill's amount over the referenced bill's amount. With
    ''' a referenced amount of 10, a child amount of 4 and this bill at 5, the result is 4 × 5 / 10
    ''' = 2, and the total is that formatted 2 times the child's price. Children with an empty
    ''' column 6 are skipped, and missing quota GUIDs are created.
    ''' </summary>
    Public Sub OutBudgetCalc_Bidyyqd(ByVal ABillAmount As Double, ByVal AMGuid As String, ByVal ABGuid As String, ByVal ANode As Node)
        Dim myindexgrid, i As Integer
        Dim myrate As Double
        Dim mynode As Node
        Dim mystring As String
        With FXMQD.GridM
            myrate = ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue
            For i = 1 To ANode.Nodes.Count()
                mynode = ANode.Nodes.Item(i)
                If Not mynode Is Nothing Then

                    myindexgrid = mynode.AbsIndex - 1
                    If .Cell(myindexgrid, 6).Text <> "" Then
                        If .Cell(myindexgrid, 1).Tag = "" Then
                            .Cell(myindexgrid, 1).Tag = System.Guid.NewGuid.ToString().ToUpper()
                        End If
                        mystring = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        mystring += "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        mystring += "('" + SqlText(ZT_PGuid) + "','" + SqlText(AMGuid) + "','" + SqlText(ABGuid) + "','" + SqlText(.Cell(myindexgrid, 1).Tag) + "'"
                        mystring += ",'" & SqlText(.Cell(myindexgrid, 43).Tag) & "','" & SqlText(.Cell(myindexgrid, 5).Text) & "', '" & SqlText(.Cell(myindexgrid, 6).Text) & "', '" & SqlText(.Cell(myindexgrid, 10).Text) & "','" & Formatprice(.Cell(myindexgrid, 12).DoubleValue * ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue) & "'"
                        mystring += "," & .Cell(myindexgrid, 15).DoubleValue & "," & Formatprice(Formatprice(.Cell(myindexgrid, 12).DoubleValue * ABillAmount / .Cell(ANode.AbsIndex - 1, 12).DoubleValue) * .Cell(myindexgrid, 15).DoubleValue) & ",'" & SqlText(.Cell(myindexgrid, 20).Text) & "')"
                        CNN.Execute(mystring)
                    End If


                End If


            Next
        End With

    End Sub
    ''' <summary>
    ''' Writes td_BudgetCalc_Bid, walking FXMQD.GridM top-down from row 2. myindexMG holds the
    ''' current section GUID for signs 1, 2 and 11 and is cleared for 4 and 5, so rows in those
    ''' sections write nothing. myindexBG holds the last bill's GUID, which the quota rows below it
    ''' use as BudgetNodeID, so rows must be visited in order.
    ''' </summary>
    Public Function OutBudgetCalc_Bid() As Boolean


        Dim i As Integer
        Dim myindexMG As String = ""
        Dim myindexBG As String = ""
        Dim mystring As String
        Dim mynode, tempnode As Node
        With FXMQD.GridM
            For i = 2 To .Rows - 1
                tempnode = m_Root.FindNode(i + 1)
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    myindexMG = .Cell(i, 1).Tag

                ElseIf .Cell(i, 21).Tag = "4" Or .Cell(i, 21).Tag = "5" Then
                    myindexMG = ""
                ElseIf .Cell(i, 3).Text <> "" And .Cell(i, 12).Text <> "" And DEMC(.Cell(i, 23).Text) = False Then
                    myindexBG = .Cell(i, 1).Tag
                    ' A bill marked 引用单价 exports, through OutBudgetCalc_Bidyyqd, the quota rows of
                    ' the bill that GetBillyyPostion finds from column 15 Tag.
                    If .Cell(i, 23).Text = "引用单价" And myindexMG <> "" Then
                        mynode = GetBillyyPostion(.Cell(i, 15).Tag)
                        If Not mynode Is Nothing Then
                            OutBudgetCalc_Bidyyqd(.Cell(i, 12).DoubleValue, myindexMG, myindexBG, mynode)
                        End If
                    ElseIf tempnode.Nodes.Count() = 0 And .Cell(i, 23).Text <> "暂定价项目" And myindexMG <> "" Then

                        ' A childless bill that is not 暂定价项目 is exported as its own single quota
                        ' row. That row uses a separate GUID kept in column 29 Tag, so its QuotaID
                        ' differs from the bill's id.
                        If .Cell(i, 29).Tag = "" Then .Cell(i, 29).Tag = System.Guid.NewGuid.ToString().ToUpper()
                        mystring = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        mystring += "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        mystring += "('" + SqlText(ZT_PGuid) + "','" + SqlText(myindexMG) + "','" + SqlText(myindexBG) + "','" + SqlText(.Cell(i, 29).Tag) + "'"
                        mystring += ",'" & SqlText(.Cell(i, 43).Tag) & "','" & SqlText(.Cell(i, 5).Text) & "', '" & SqlText(.Cell(i, 6).Text) & "', '" & SqlText(.Cell(i, 10).Text) & "','" & SqlText(.Cell(i, 12).Text) & "'"
                        mystring += "," & .Cell(i, 15).DoubleValue & "," & .Cell(i, 17).DoubleValue & ",'" & SqlText(.Cell(i, 20).Text) & "')"
                        CNN.Execute(mystring)
                    End If
                ElseIf Not .Cell(tempnode.Parent.AbsIndex - 1, 3).Text = "" And Not .Cell(tempnode.Parent.AbsIndex - 1, 12).Text = "" And DEMC(.Cell(tempnode.Parent.AbsIndex - 1, 23).Text) = False Then
                    ' Rows whose parent row is a bill (columns 3 and 12 set, not DEMC) are
                    ' exported as quota rows under myindexBG, with their own column 1 Tag as
                    ' QuotaID.
                    If myindexMG <> "" Then
                        If .Cell(i, 1).Tag = "" Then .Cell(i, 1).Tag = System.Guid.NewGuid.ToString().ToUpper()
                        mystring = "INSERT INTO td_BudgetCalc_Bid (buca_ProjectID,buca_ManageNodeID,buca_BudgetNodeID,buca_QuotaID,buca_IdxCode,buca_Code,buca_Name,"
                        mystring += "buca_Unit,buca_Amount,buca_Price,buca_Total,buca_memo) values "
                        mystring += "('" + SqlText(ZT_PGuid) + "','" + SqlText(myindexMG) + "','" + SqlText(myindexBG) + "','" + SqlText(.Cell(i, 1).Tag) + "'"
                        mystring += ",'" & SqlText(.Cell(i, 43).Tag) & "','" & SqlText(.Cell(i, 5).Text) & "', '" & SqlText(.Cell(i, 6).Text) & "', '" & SqlText(.Cell(i, 10).Text) & "','" & SqlText(.Cell(i, 12).Text) & "'"
                        mystring += "," & .Cell(i, 15).DoubleValue & "," & .Cell(i, 17).DoubleValue & ",'" & SqlText(.Cell(i, 20).Text) & "')"
                        CNN.Execute(mystring)
                    End If
                End If
            Next
        End With

        Return True
    End Function
    ''' <summary>
    ''' Builds a dash-joined path of column 3 codes from Anode up through its ancestors, stopping at
    ''' Nothing or at a row whose column 5 level is 1. A level 4 code 3 under a level 3 code 2 under
    ''' a level 2 code 1 gives 1-2-3; a level 1 node gives an empty result.
    ''' </summary>
    Public Function GetIdx(ByVal Anode As Node) As String
        Dim mynode As Node
        mynode = Anode
        GetIdx = ""
        Do While (Not mynode Is Nothing) And Val(FXMQD.GridM.Cell(mynode.AbsIndex - 1, 5).Tag) > 1
            If GetIdx = "" Then
                GetIdx = FXMQD.GridM.Cell(mynode.AbsIndex - 1, 3).Text
            Else
                GetIdx = FXMQD.GridM.Cell(mynode.AbsIndex - 1, 3).Text + "-" + GetIdx
            End If
            mynode = mynode.Parent
        Loop

    End Function
    ''' <summary>
    ''' For each child of ANode, shows a message with its row, its column 6 text and its parent's
    ''' column 6 text; nothing is written to the database.
    ''' </summary>
    Public Sub OutPriceAnalysis_Bidde(ByVal ANode As Node)
        Dim i As Integer
        Dim mynode As Node
        For i = 1 To ANode.Nodes.Count()
            mynode = ANode.Nodes.Item(i)
            If Not mynode Is Nothing Then
                Dim myrow As Integer = mynode.AbsIndex - 1
                MsgBox(myrow & "|" & FXMQD.GridM.Cell(myrow, 6).Text & "|" & FXMQD.GridM.Cell(mynode.Parent.AbsIndex - 1, 6).Text)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Writes the unit price analysis for each quota row (column 23 recognised by DEMC) inside a
    ''' section signed 1, 2 or 11. Resource lines from column 41 come first, followed by nine fixed
    ''' summary lines taken from positions in the column 27 list, with rate texts from column 25. k
    ''' numbers all lines of one quota consecutively through GetTreedxIndex("", k), and new GUIDs
    ''' fill BasicListFXID on the summary lines.
    ''' </summary>
    Public Function OutPriceAnalysis_Bid() As Boolean


        Dim myshul As Double
        Dim i, j As Integer
        Dim myinfo, mystrtemp, myindexBG As String
        Dim strsplit() As String
        Dim k As Integer
        Dim myindexMG As String = ""
        myindexBG = ""
        myinfo = ""
        Dim myArray() As String
        Dim mystring As String
        Dim myjdxs As Double = GetPValuebyCode("JDXS")
        Dim tempnode As Node
        Dim mythreecode, mybasqxd As String
        Dim myshulljj, myidxcode As Double
        Dim myckfcl As Integer

        With FXMQD.GridM
            For i = 1 To .Rows - 1
                myArray = Split(.Cell(i, 26).Text, ",")
                tempnode = m_Root.FindNode(i + 1)
                If .Cell(i, 21).Tag = "1" Or .Cell(i, 21).Tag = "2" Or .Cell(i, 21).Tag = "11" Then
                    myindexMG = .Cell(i, 1).Tag
                ElseIf .Cell(i, 21).Tag = "4" Or .Cell(i, 21).Tag = "5" Then
                    myindexMG = ""
                ElseIf DEMC(.Cell(i, 23).Text) = True And myindexMG <> "" Then
                    k = 1
                    myindexBG = .Cell(i, 1).Tag
                    mystrtemp = .Cell(i, 41).Text
                    If .Cell(i, 12).DoubleValue = 0 Then
                        mybasqxd = 1
                    Else
                        mybasqxd = .Cell(i, 12).DoubleValue
                    End If
                    ' Column 25 supplies the rate percentages for the measures, indirect cost,
                    ' profit and tax lines as items 0 to 3.
                    myArray = Split(.Cell(i, 25).Text, ",")
                    If mystrtemp <> "" Then
                        ' Column 41 holds code,amount,factor triples; a triple with an empty code
                        ' or a zero amount is skipped and takes no index.
                        For j = 0 To mystrtemp.Split(",").Length / 3 - 1
                            If mystrtemp.Split(",").GetValue(j * 3) <> "" And Val(mystrtemp.Split(",").GetValue(j * 3 + 1)) <> 0 Then
                                myinfo = GetTenderBasicInfo(mystrtemp.Split(",").GetValue(j * 3), 1)
                                ' myshul is field 4 of GetTenderBasicInfo(code, 1) times the
                                ' amount times the factor, for example 2 × 3 × 1.5 = 9.
                                myshul = Val(myinfo.Split("|").GetValue(4)) * Val(mystrtemp.Split(",").GetValue(j * 3 + 1)) * Val(mystrtemp.Split(",").GetValue(j * 3 + 2))
                                myckfcl = DM.gljfl(mystrtemp.Split(",").GetValue(j * 3))
                                ' For the listed DM.gljfl results, the total is divided by 100 and
                                ' the line shows the factor as price and the amount as quantity: 9
                                ' becomes 0.09, with price 1.5 and quantity 3. Otherwise the price
                                ' is field 4 and the quantity is amount × factor, here 2 and 4.5.
                                If myckfcl = 11 Or myckfcl = 21 Or myckfcl = 22 Or myckfcl = 23 Or myckfcl = 31 Or myckfcl = 32 Or myckfcl = 33 Or myckfcl = 35 Then
                                    myshul = myshul / 100
                                    myshulljj = Val(mystrtemp.Split(",").GetValue(j * 3 + 2))
                                    myidxcode = Val(mystrtemp.Split(",").GetValue(j * 3 + 1))
                                Else
                                    myshulljj = myinfo.Split("|").GetValue(4)
                                    myidxcode = Val(mystrtemp.Split(",").GetValue(j * 3 + 1)) * Val(mystrtemp.Split(",").GetValue(j * 3 + 2))
                                End If
                                mythreecode = myshul

                                mystring = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                                mystring += ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                                mystring += "('" + SqlText(ZT_PGuid) + "','" + SqlText(myindexMG) + "','" + SqlText(myindexBG) + "','" + SqlText(.Cell(i, 1).Tag) + "'"
                                mystring &= ",'" & SqlText(myinfo.Split("|").GetValue(0)) & "','" & GetTreedxIndex("", k) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                                mystring &= ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','" & SqlText(myinfo.Split("|").GetValue(2)) & "','" & SqlText(myinfo.Split("|").GetValue(3)) & "','" & myidxcode & "'"
                                mystring += ",'" & myshulljj & "'," & mythreecode & ""
                                mystring += ",2," & GetBasictypeByCode(mystrtemp.Split(",").GetValue(j * 3)) & " ,'" & SqlText(.Cell(i, 20).Text) & "')"
                                CNN.Execute(mystring)
                                k = k + 1
                            End If
                        Next
                    End If
                    ' Column 27 is a comma list read by position. Item 3 is the direct cost
                    ' subtotal and the base of the measures line, and 5 is that line's total.
                    ' Items 6 and 7 are the indirect base and total, and 8 and 9 the profit base
                    ' and total. Item 29 is the labour difference and 10 the material difference.
                    ' Items 11 and 12 are the tax base and total, 19 the sum, and 32 the unit
                    ' price.
                    strsplit = Split(.Cell(i, 27).Text, ",")

                    mystring = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    mystring += ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    mystring += "('" + SqlText(ZT_PGuid) + "','" + SqlText(myindexMG) + "','" + SqlText(myindexBG) + "','" + SqlText(.Cell(i, 1).Tag) + "'"
                    mystring += ",'" & System.Guid.NewGuid.ToString().ToUpper() & "','" & GetTreedxIndex("", k) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    mystring += ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','直接工程费小计','元',''"
                    mystring += ",''," & Val(strsplit(3))
                    mystring += ",2,4 ,'')"
                    CNN.Execute(mystring)
                    k = k + 1

                    mystring = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    mystring += ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    mystring += "('" + SqlText(ZT_PGuid) + "','" + SqlText(myindexMG) + "','" + SqlText(myindexBG) + "','" + SqlText(.Cell(i, 1).Tag) + "'"
                    mystring += ",'" & System.Guid.NewGuid.ToString().ToUpper() & "','" & GetTreedxIndex("", k) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    mystring += ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','措施费','元','" & SqlText(myArray(0)) & "%'"
                    mystring += ",'" & Val(strsplit(3)) & "'," & Val(strsplit(5))
                    mystring += ",2,5 ,'')"
                    CNN.Execute(mystring)
                    k = k + 1

                    mystring = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    mystring += ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    mystring += "('" + SqlText(ZT_PGuid) + "','" + SqlText(myindexMG) + "','" + SqlText(myindexBG) + "','" + SqlText(.Cell(i, 1).Tag) + "'"
                    mystring += ",'" & System.Guid.NewGuid.ToString().ToUpper() & "','" & GetTreedxIndex("", k) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    mystring += ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','间接费','元','" & SqlText(myArray(1)) & "%'"
                    mystring += ",'" & Val(strsplit(6)) & "'," & Val(strsplit(7))
                    mystring += ",2,7 ,'')"
                    CNN.Execute(mystring)
                    k = k + 1

                    mystring = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    mystring += ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    mystring += "('" + SqlText(ZT_PGuid) + "','" + SqlText(myindexMG) + "','" + SqlText(myindexBG) + "','" + SqlText(.Cell(i, 1).Tag) + "'"
                    mystring += ",'" & System.Guid.NewGuid.ToString().ToUpper() & "','" & GetTreedxIndex("", k) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    mystring += ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','利润','元','" & SqlText(myArray(2)) & "%'"
                    mystring += ",'" & Val(strsplit(8)) & "'," & Val(strsplit(9))
                    mystring += ",2,8 ,'')"
                    CNN.Execute(mystring)
                    k = k + 1

                    mystring = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    mystring += ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    mystring += "('" + SqlText(ZT_PGuid) + "','" + SqlText(myindexMG) + "','" + SqlText(myindexBG) + "','" + SqlText(.Cell(i, 1).Tag) + "'"
                    mystring += ",'" & System.Guid.NewGuid.ToString().ToUpper() & "','" & GetTreedxIndex("", k) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    mystring += ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','人工补差','元',''"
                    ' Items 29 and 10 are concatenated without Val, so they must already be
                    ' numeric text.
                    mystring += ",''," & strsplit(29)
                    mystring += ",2,12 ,'')"
                    CNN.Execute(mystring)
                    k = k + 1

                    mystring = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    mystring += ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    mystring += "('" + SqlText(ZT_PGuid) + "','" + SqlText(myindexMG) + "','" + SqlText(myindexBG) + "','" + SqlText(.Cell(i, 1).Tag) + "'"
                    mystring += ",'" & System.Guid.NewGuid.ToString().ToUpper() & "','" & GetTreedxIndex("", k) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    mystring += ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','材料补差','元',''"
                    mystring += ",''," & strsplit(10)
                    mystring += ",2,9 ,'')"
                    CNN.Execute(mystring)
                    k = k + 1

                    mystring = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    mystring += ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    mystring += "('" + SqlText(ZT_PGuid) + "','" + SqlText(myindexMG) + "','" + SqlText(myindexBG) + "','" + SqlText(.Cell(i, 1).Tag) + "'"
                    mystring += ",'" & System.Guid.NewGuid.ToString().ToUpper() & "','" & GetTreedxIndex("", k) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    mystring += ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','税金','元','" & SqlText(myArray(3)) & "%'"
                    mystring += ",'" & Val(strsplit(11)) & "'," & Val(strsplit(12))
                    mystring += ",2,10 ,'')"
                    CNN.Execute(mystring)
                    k = k + 1

                    mystring = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    mystring += ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    mystring += "('" + SqlText(ZT_PGuid) + "','" + SqlText(myindexMG) + "','" + SqlText(myindexBG) + "','" + SqlText(.Cell(i, 1).Tag) + "'"
                    mystring += ",'" & System.Guid.NewGuid.ToString().ToUpper() & "','" & GetTreedxIndex("", k) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    mystring += ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','合计','元',''"
                    mystring += ",''," & Val(strsplit(19))
                    mystring += ",2,999,'')"
                    CNN.Execute(mystring)
                    k = k + 1

                    mystring = "INSERT INTO td_PriceAnalysis_Bid (pran_ProjectID,pran_ManageNodeID,pran_BudgetNodeID,pran_QuotaID,pran_BasicListFXID,pran_Idx,pran_IdxCode,pran_Code,pran_Content"
                    mystring += ",pran_FixAmount,pran_MacName,pran_MacUnit,pran_MacAmount,pran_MacPrice,pran_MacTotal,pran_Type,pran_CostType,pran_Memo) values "
                    mystring += "('" + SqlText(ZT_PGuid) + "','" + SqlText(myindexMG) + "','" + SqlText(myindexBG) + "','" + SqlText(.Cell(i, 1).Tag) + "'"
                    mystring += ",'" & System.Guid.NewGuid.ToString().ToUpper() & "','" & GetTreedxIndex("", k) & "', '" & SqlText(.Cell(i, 43).Tag) & "', '" & SqlText(.Cell(i, 5).Text) & "','" & SqlText(.Cell(i, 30).Text) & "'"
                    mystring += ",'" & SqlText(.Cell(i, 28).Text & .Cell(i, 10).Text) & "','单价','元',''"
                    mystring += ",''," & Val(strsplit(32))
                    mystring += ",2,13,'')"
                    CNN.Execute(mystring)
                    k = k + 1


                End If
            Next
        End With
        Return True
    End Function
    ''' <summary>
    ''' Returns the column 5 text, the 材料分类 text and the column 6 text of the first FCLK.GRID1 row
    ''' with this code, joined by |. A missing code returns "|", which splits into two empty fields.
    ''' </summary>
    Function GetBasicPrice(ByVal Acode As String) As String

        Dim i As Integer
        With FCLK.GRID1
            For i = 1 To .Rows - 1
                If .Cell(i, 1).Text = Acode Then
                    GetBasicPrice = .Cell(i, 5).Text & "|" & .Cell(i, GRID_COL("材料分类")).Text & "|" & .Cell(i, 6).Text
                    Exit Function
                End If
            Next
            GetBasicPrice = "|"
        End With

    End Function
    ''' <summary>
    ''' Writes one concrete mix analysis row for each FHNTK.BG_HNT row with a non-zero column 15 and
    ''' a mix list in column 12. myhnt holds four slots per material category for six categories:
    ''' amount, price, total and the column 6 price, all defaulting to "0". Components are sorted
    ''' into slots by the 材料分类 text that GetBasicPrice returns. myidx numbers the written rows from
    ''' 1.
    ''' </summary>
    Public Function OutConcreteAnalysis_Bid() As Boolean
        Dim i, j As Integer
        Dim myhnt(24) As String

        Dim strsplit() As String
        Dim myidx As Integer = 1
        Dim strsplit1() As String
        Dim mystring As String

        With FHNTK.BG_HNT
            For i = 1 To .Rows - 1
                If .Cell(i, 15).DoubleValue <> 0 And .Cell(i, 12).Text <> "" Then
                    For j = 0 To 23
                        myhnt(j) = "0"
                    Next
                    ' Column 12 holds code,amount,factor triples. A later component of the same
                    ' category overwrites the earlier slot; a category not listed, including the
                    ' empty one for a code missing from FCLK.GRID1, is ignored.
                    strsplit = Split(.Cell(i, 12).Text, ",")
                    For j = 0 To strsplit.Length / 3 - 1
                        If strsplit(j * 3) <> "" Then
                            strsplit1 = Split(GetBasicPrice(strsplit(j * 3)), "|")
                            Select Case strsplit1(1)
                                Case "水泥"
                                    ' Example: cement at amount 0.3 with factor 1.1 and price 400
                                    ' gives the amount FormatAmount(0.33) and the total
                                    ' Formatprice(400 × that amount).
                                    myhnt(0) = FormatAmount((CDbl(strsplit((j * 3) + 1)) * Val(strsplit((j * 3) + 2))))
                                    myhnt(1) = Val(strsplit1(0))
                                    myhnt(2) = Formatprice(Val(strsplit1(0)) * Val(myhnt(0)))
                                    myhnt(3) = Val(strsplit1(2))

                                Case "砂"
                                    myhnt(4) = FormatAmount((CDbl(strsplit((j * 3) + 1)) * Val(strsplit((j * 3) + 2))))
                                    myhnt(5) = Val(strsplit1(0))
                                    myhnt(6) = Formatprice(Val(strsplit1(0)) * Val(myhnt(4)))
                                    myhnt(7) = Val(strsplit1(2))
                                Case "碎石", "卵石", "石子"
                                    myhnt(8) = FormatAmount((CDbl(strsplit((j * 3) + 1)) * Val(strsplit((j * 3) + 2))))
                                    myhnt(9) = Val(strsplit1(0))
                                    myhnt(10) = Formatprice(Val(strsplit1(0)) * Val(myhnt(8)))
                                    myhnt(11) = Val(strsplit1(2))
                                Case "水"
                                    myhnt(12) = FormatAmount((CDbl(strsplit((j * 3) + 1)) * Val(strsplit((j * 3) + 2))))
                                    myhnt(13) = Val(strsplit1(0))
                                    myhnt(14) = Formatprice(Val(strsplit1(0)) * Val(myhnt(12)))
                                    myhnt(15) = Val(strsplit1(2))
                                Case "粉煤灰"
                                    myhnt(16) = FormatAmount((CDbl(strsplit((j * 3) + 1)) * Val(strsplit((j * 3) + 2))))
                                    myhnt(17) = Val(strsplit1(0))
                                    myhnt(18) = Formatprice(Val(strsplit1(0)) * Val(myhnt(16)))
                                    myhnt(19) = Val(strsplit1(2))
                                Case "外加剂"
                                    myhnt(20) = FormatAmount((CDbl(strsplit((j * 3) + 1)) * Val(strsplit((j * 3) + 2))))
                                    myhnt(21) = Val(strsplit1(0))
                                    myhnt(22) = Formatprice(Val(strsplit1(0)) * Val(myhnt(20)))
                                    myhnt(23) = Val(strsplit1(2))

                            End Select
                        End If
                    Next

                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid.ToString().ToUpper()
                    End If

                    mystring = "INSERT INTO td_ConcreteAnalysis_Bid (coan_ProjectID,coan_ConcreteID,coan_Idx,coan_Code,coan_Name,coan_Spec,coan_Unit,coan_Grade,coan_Price"
                    mystring += ",coan_SNAmount,coan_SNPrice,coan_SNTotal,Coan_SNBCPrice,coan_ShaAmount,coan_ShaPrice,coan_ShaTotal,Coan_ShaBCPrice,coan_ShiAmount,coan_ShiPrice,coan_ShiTotal,Coan_ShiBCPrice"
                    mystring += ",coan_ShuiAmount,coan_ShuiPrice,coan_ShuiTotal,Coan_ShuiBCPrice,coan_FMHAmount,coan_FMHPrice,coan_FMHTotal,Coan_FMHBCPrice,coan_WJJAmount,coan_WJJPrice,coan_WJJTotal"
                    mystring += ",Coan_WJJBCPrice,coan_CLJC,coan_SHB) values "
                    mystring += "('" + SqlText(ZT_PGuid) + "','" + SqlText(.Cell(i, 1).Tag) + "','" & myidx & "','" & SqlText(.Cell(i, 1).Text) & "'"
                    mystring += ",'" & SqlText(.Cell(i, 3).Text & .Cell(i, 4).Text) & "','" & SqlText(.Cell(i, 5).Text) & "', '" & SqlText(.Cell(i, 8).Text) & "','" & SqlText(.Cell(i, 6).Text) & "'," & .Cell(i, 9).Text
                    mystring += ",'" & myhnt(0) & "'," & myhnt(1) & "," & myhnt(2) & "," & myhnt(3)
                    mystring += ",'" & myhnt(4) & "'," & myhnt(5) & "," & myhnt(6) & "," & myhnt(7)
                    mystring += ",'" & myhnt(8) & "'," & myhnt(9) & "," & myhnt(10) & "," & myhnt(11)
                    mystring += ",'" & myhnt(12) & "'," & myhnt(13) & "," & myhnt(14) & "," & myhnt(15)
                    mystring += ",'" & myhnt(16) & "'," & myhnt(17) & "," & myhnt(18) & "," & myhnt(19)
                    mystring += ",'" & myhnt(20) & "'," & myhnt(21) & "," & myhnt(22) & "," & myhnt(23)
                    mystring &= "," & .Cell(i, 10).DoubleValue & ",'" & SqlText(.Cell(i, 7).Text) & "')"
                    CNN.Execute(mystring)
                    myidx = myidx + 1
                End If

            Next
        End With
        Return True

    End Function
    ''' <summary>
    ''' Writes one machine analysis row for each FJXK.GRID1 row with a non-zero column 15 and a
    ''' resource list in column 12. Each listed code fills one group of three values, in the order
    ''' of the INSERT column list: amount, price from GetBasicPrice column 5, and amount × price.
    ''' C0106 fills the group before C0105. Other codes are ignored, and unused groups stay "0".
    ''' </summary>
    Public Function OutMachineryAnalysis_Bid() As Boolean
        Dim i, j As Integer
        Dim myhnt(24) As String

        Dim strsplit() As String
        Dim myidx As Integer = 1
        Dim strsplit1() As String
        Dim mystring As String

        With FJXK.GRID1
            For i = 1 To .Rows - 1
                If .Cell(i, 15).DoubleValue <> 0 And .Cell(i, 12).Text <> "" Then
                    For j = 0 To 23
                        myhnt(j) = "0"
                    Next

                    ' Column 12 holds code,amount pairs here; an amount of 2 at price 3 fills its
                    ' group with 2, 3 and 6.
                    strsplit = Split(.Cell(i, 12).Text, ",")
                    For j = 0 To strsplit.Length / 2 - 1
                        If strsplit(j * 2) <> "" Then
                            strsplit1 = Split(GetBasicPrice(strsplit(j * 2)), "|")
                            Select Case strsplit(j * 2)
                                Case "C0002"
                                    myhnt(0) = Val(strsplit((j * 2) + 1))
                                    myhnt(1) = Val(strsplit1(0))
                                    myhnt(2) = Val(strsplit1(0)) * Val(strsplit((j * 2) + 1))
                                Case "C0100"
                                    myhnt(3) = Val(strsplit((j * 2) + 1))
                                    myhnt(4) = Val(strsplit1(0))
                                    myhnt(5) = Val(strsplit1(0)) * Val(strsplit((j * 2) + 1))
                                Case "C0101"
                                    myhnt(6) = Val(strsplit((j * 2) + 1))
                                    myhnt(7) = Val(strsplit1(0))
                                    myhnt(8) = Val(strsplit1(0)) * Val(strsplit((j * 2) + 1))
                                Case "C0102"
                                    myhnt(9) = Val(strsplit((j * 2) + 1))
                                    myhnt(10) = Val(strsplit1(0))
                                    myhnt(11) = Val(strsplit1(0)) * Val(strsplit((j * 2) + 1))
                                Case "C0103"
                                    myhnt(12) = Val(strsplit((j * 2) + 1))
                                    myhnt(13) = Val(strsplit1(0))
                                    myhnt(14) = Val(strsplit1(0)) * Val(strsplit((j * 2) + 1))

                                Case "C0104"
                                    myhnt(15) = Val(strsplit((j * 2) + 1))
                                    myhnt(16) = Val(strsplit1(0))
                                    myhnt(17) = Val(strsplit1(0)) * Val(strsplit((j * 2) + 1))
                                Case "C0106"
                                    myhnt(18) = Val(strsplit((j * 2) + 1))
                                    myhnt(19) = Val(strsplit1(0))
                                    myhnt(20) = Val(strsplit1(0)) * Val(strsplit((j * 2) + 1))
                                Case "C0105"
                                    myhnt(21) = Val(strsplit((j * 2) + 1))
                                    myhnt(22) = Val(strsplit1(0))
                                    myhnt(23) = Val(strsplit1(0)) * Val(strsplit((j * 2) + 1))


                            End Select
                        End If
                    Next

                    If .Cell(i, 1).Tag = "" Then
                        .Cell(i, 1).Tag = System.Guid.NewGuid.ToString().ToUpper()
                    End If

                    mystring = "INSERT INTO td_MachineryAnalysis_Bid(maan_ProjectID,maan_MachineryID,maan_Idx,maan_Code,maan_Name,maan_Spec,maan_Unit,maan_Price,maan_FirPrice,maan_SecPrice"
                    mystring += ",maan_RGAmount,maan_RGPrice,maan_RGTotal,maan_QYAmount,maan_QYPrice,maan_QYTotal,maan_CYAmount,maan_CYPrice"
                    mystring += ",maan_CYTotal,maan_DianAmount,maan_DianPrice,maan_DianTotal,maan_FengAmount,maan_FengPrice,maan_FengTotal,maan_ShuiAmount"
                    mystring += ",maan_ShuiPrice,maan_ShuiTotal,maan_MCAmount,maan_MCPrice,maan_MCTotal,maan_MeiAmount,maan_MeiPrice,maan_MeiTotal,maan_JXJC) values "
                    mystring += "('" + SqlText(ZT_PGuid) + "','" + SqlText(.Cell(i, 1).Tag) + "'," & myidx & ",'" & SqlText(.Cell(i, 1).Text) & "','" & SqlText(.Cell(i, 2).Text) & "'"
                    mystring += ",'" & SqlText(.Cell(i, 3).Text) & "','" & SqlText(.Cell(i, 4).Text) & "'," & .Cell(i, 5).Text & "," & .Cell(i, 9).DoubleValue & "," & .Cell(i, 10).DoubleValue
                    mystring += ",'" & myhnt(0) & "'," & myhnt(1) & "," & myhnt(2)
                    mystring += ",'" & myhnt(3) & "'," & myhnt(4) & "," & myhnt(5)
                    mystring += ",'" & myhnt(6) & "'," & myhnt(7) & "," & myhnt(8)
                    mystring += ",'" & myhnt(9) & "'," & myhnt(10) & "," & myhnt(11)
                    mystring += ",'" & myhnt(12) & "'," & myhnt(13) & "," & myhnt(14)
                    mystring += ",'" & myhnt(15) & "'," & myhnt(16) & "," & myhnt(17)
                    mystring += ",'" & myhnt(18) & "'," & myhnt(19) & "," & myhnt(20)
                    mystring += ",'" & myhnt(21) & "'," & myhnt(22) & "," & myhnt(23)
                    mystring &= "," & .Cell(i, 6).DoubleValue & ")"
                    CNN.Execute(mystring)
                    myidx = myidx + 1
                End If

            Next
        End With
        Return True

    End Function
End Class
