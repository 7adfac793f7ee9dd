' Imports a tender XML file into the open project by rebuilding the item grid FXMQD.GridM and the
' project information cells. Button_Click checks the form inputs and copies the project file to
' the chosen output path through Savefile. It then snapshots the current grid into a 50-column
' temporary grid and checks that the XML root's Htbh matches the project's HTBH value. Next it
' runs the builders in order (duxmxx, xmqd, CSqd, QTqd, jrg) and replays the snapshot through
' UpdateZjInfo, which restores data on matching rows and inserts rows the XML lacks. The builders
' share myAllindex, the nd fields and the flags YNCX, YNsrdeh and cxjsing, which are turned off
' while rows are written and back on afterwards.
Option Explicit On
Imports System.Xml
Public Class hzajUpdateTender
    ''' <summary>
    ''' Set to True by Button_Click before Savefile runs and cleared only by Savefile's error
    ''' handler, so Button_Click can stop before the grid is touched.
    ''' </summary>
    Private mysuccess As Boolean
    Public xmldoc As New XmlDocument
    Public nd, nd1, nd2, nd3, nd4 As XmlNode
    ''' <summary>
    ''' Row index of the last grid row written by xmqd and ImportBudgetNode; it must stay equal to
    ''' Rows - 1 after each AddItem for their cells to land on the new row.
    ''' </summary>
    Public myAllindex As Integer = 1
    ''' <summary>
    ''' Read from Tenderfrm.TextBox1 once, when an instance of this class is created.
    ''' </summary>
    Public XMLOUTPATH As String = Tenderfrm.TextBox1.Text
    Public xh As String = ""
    ''' <summary>
    ''' Holds the Grid8 row found for the HTBH code during Button_Click.
    ''' </summary>
    Private myIndex As Integer
    ''' <summary>
    ''' Copies the currently open project file (Stpath) to AOutPath, then points Stpath at the copy
    ''' so that CLBCGC.baocun writes to the new file; Stpath1 keeps the previous path for the error
    ''' handler.
    ''' </summary>
    Public Sub Savefile(ByVal AOutPath As String)
        ' A failing load, save or baocun call restores Stpath, clears mysuccess and ends the
        ' routine before the progress bar is set.
        On Error GoTo SaveFailed
        Dim xmlqq As New XmlDocument
        Stpath1 = Stpath
        UpdateTenderfrm.Label2.Text = "新建投标项目..."
        Stpath = AOutPath
        xmlqq.Load(Stpath1)
        ' The copy is made by loading and re-saving through XmlDocument, so the source must be
        ' well-formed XML and the output is re-serialized rather than byte-copied.
        xmlqq.Save(Stpath)
        ' Runs only after Stpath has been switched, so its writes go to the new file.
        CLBCGC.baocun()
        UpdateTenderfrm.ProgressBar1.Value = 10
        Exit Sub
SaveFailed:
        Stpath = Stpath1
        mysuccess = False
        MsgBox(Err.Description)
    End Sub
    ''' <summary>
    ''' Runs the whole update; each failed precondition shows a message, focuses the offending text
    ''' box and returns before anything is changed.
    ''' </summary>
    Public Sub Button_Click()
        Dim Ahtbh As String
        Dim Gridq As New FlexCell.Grid
        If My.Computer.FileSystem.FileExists(UpdateTenderfrm.TextBox1.Text) = False Then
            MsgBox("选择招标文件！")
            UpdateTenderfrm.TextBox1.Focus()
            Exit Sub
        End If
        ' The output path is only checked for being non-empty; Savefile creates or overwrites the
        ' file there.
        If UpdateTenderfrm.TextBox2.Text = "" Then
            MsgBox("选择工程文件保存路径！")
            UpdateTenderfrm.TextBox2.Focus()
            Exit Sub
        End If
        Dim Ainpath As String
        Dim Aoutpath As String
        Ainpath = UpdateTenderfrm.TextBox1.Text
        Aoutpath = UpdateTenderfrm.TextBox2.Text
        UpdateTenderfrm.ProgressBar1.Value = 0
        UpdateTenderfrm.Label2.Text = ""
        mysuccess = True
        UpdateTenderfrm.Label2.Text = "正在备份以前数据..."
        ' Savefile may clear mysuccess; the check right after it abandons the update before the
        ' grid is snapshotted or rebuilt.
        Savefile(Aoutpath)
        If mysuccess = False Then Exit Sub
        UpdateTenderfrm.ProgressBar1.Value = 20
        Dim i As Integer, j As Integer
        ' Row 0 is the header, so after each AddItem the snapshot row index equals the source row
        ' i; a grid of 4 rows yields snapshot rows 1 to 3 with both text and tags copied.
        Gridq.Rows = 1
        Gridq.Cols = 50
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                Gridq.AddItem("", True)
                For j = 1 To .Cols - 1
                    Gridq.Cell(i, j).Text = .Cell(i, j).Text
                    Gridq.Cell(i, j).Tag = .Cell(i, j).Tag
                Next j
            Next i
        End With
        xmldoc.Load(UpdateTenderfrm.TextBox1.Text)
        nd = xmldoc.DocumentElement
        ' The project's contract number is read from column 2 of the Grid8 row carrying the HTBH
        ' code and must equal the XML root's Htbh attribute, otherwise nothing is imported.
        myIndex = GetPRowbyCode("HTBH")
        If myIndex > -1 Then
            Ahtbh = FrmMAIN.Grid8.Cell(myIndex, 2).Text
        End If
        If Ahtbh <> nd.Attributes("Htbh").Value Then
            MsgBox("标底文件并非出自同一标底，请重新导入招标文件！")
            Exit Sub
        End If
        ' Both flags stay off while the builders write rows and are restored only after
        ' UpdateZjInfo; xmqd must run first because it truncates GridM to two rows, and CSqd and
        ' QTqd then append after it.
        YNCX = False
        YNsrdeh = False
        duxmxx()
        xmqd()
        CSqd()
        QTqd()
        jrg()

        ZT_ZBVersion = "1"
        ' Replays the pre-import snapshot against the rebuilt grid; it depends on QTqd having
        ' written a title row with column 21 tag 5, because the snapshot walk stops at the first
        ' such row.
        UpdateZjInfo(Gridq)
        YNsrdeh = True
        YNCX = True
        XMQDJLS()
        Jllevel()
        LockFXMQD_GridM()
        LockProjectInfo()
        myAL.Clear()
        myhf.Clear()
        UpdateZTMenuItem()
        CLCXJS.Jsdjhejzj()
        FXMQD.GridM.AutoRedraw = True
        FXMQD.GridM.Refresh()
        CLstsx.Sxym()
        Tenderfrm.Label2.Text = "导入成功！"
        MsgBox("导入成功！")
        Tenderfrm.Close()
        Tenderfrm.Dispose()
        XMQDJLS()
        Jllevel()
        ' The progress bar reaches 90 and then 100 only on this successful path; earlier exits
        ' leave it at 20 or below.
        UpdateTenderfrm.ProgressBar1.Value = 90
        FXMQD.GridM.Refresh()
        UpdateTenderfrm.ProgressBar1.Value = 100
        UpdateTenderfrm.Label2.Text = "更新成功！"
        MsgBox("更新成功！")
        UpdateTenderfrm.Close()
        UpdateTenderfrm.Dispose()
    End Sub
    
    ''' <summary>
    ''' Returns True when every row id in ARowID equals Val of the column 2 tag of some GridM data
    ''' row, and False as soon as one id is missing. Blank input and any Atype other than 0 or 1
    ''' return True. Example: "3,7" with tags 3 and 7 present gives True, but False if no row has
    ''' tag 7.
    ''' </summary>
    Public Function SearchRowIDExist(ByVal ARowID As String, Atype As Integer) As Boolean
        '判断该RowID是否存在
        Dim h As Integer, i As Integer
        Dim YNExist As Boolean
        Dim s() As String
        Dim jgID As Integer
        Dim smstr As String
        If Trim(ARowID) = "" Then Return True
        If Atype = 0 Then
            ' Val reads only the leading number, so "12abc" gives 12 and a non-numeric id gives 0.
            jgID = Val(ARowID)
        ElseIf Atype = 1 Then
            Dim Aarow() As String = ARowID.Split(",")
            Dim bb As String = Aarow.GetValue(0)
            s = Split(bb, "-")
        End If
        ' This comma split replaces whatever s held before, so for Atype 1 each comma-separated
        ' entry is checked in full by Val.
        s = Split(ARowID, ",")
        With FXMQD.GridM
            If Atype = 0 Then
                YNExist = False
                ' Every data row is scanned without an early exit; duplicates of the id do not
                ' change the result.
                For h = 1 To .Rows - 1
                    If Val(.Cell(h, 2).Tag) = jgID Then
                        YNExist = True
                    End If
                Next h
                If YNExist = False Then
                    Return False
                End If
            ElseIf Atype = 1 Then
                For i = 0 To s.Length - 1
                    YNExist = False
                    For h = 1 To .Rows - 1
                        If Val(.Cell(h, 2).Tag) = Val(s(i)) Then
                            YNExist = True
                        End If
                    Next h
                    If YNExist = False Then
                        Return False
                    End If
                Next i
            End If
        End With
        Return True
    End Function

    ''' <summary>
    ''' Finds the first GridM row from row 2 onward whose columns 6, 7 and 10 have the same text as
    ''' snapshot row ARow, and returns its index, or -1 when none matches. On a match it copies the
    ''' snapshot's column 1 tag into column 3's tag and the texts of columns 38, 40, 15 and 16. For
    ''' the two reference markers in column 23, it also copies column 23 and the column 15 tag, but
    ''' only when every id in that tag exists in the rebuilt grid.
    ''' </summary>
    Public Function SearchRowbyGuid(ByVal AGrid As FlexCell.Grid, ByVal ARow As Integer) As Integer
        Dim h As Integer, x As Integer
        With FXMQD.GridM
            For h = 2 To .Rows - 1
                If .Cell(h, 6).Text = AGrid.Cell(ARow, 6).Text And _
                    .Cell(h, 7).Text = AGrid.Cell(ARow, 7).Text And _
                    .Cell(h, 10).Text = AGrid.Cell(ARow, 10).Text Then
                    .Cell(h, 3).Tag = AGrid.Cell(ARow, 1).Tag
                    .Cell(h, 38).Text = AGrid.Cell(ARow, 38).Text
                    .Cell(h, 40).Text = AGrid.Cell(ARow, 40).Text
                    .Cell(h, 15).Text = AGrid.Cell(ARow, 15).Text
                    .Cell(h, 16).Text = AGrid.Cell(ARow, 16).Text
                    If AGrid.Cell(ARow, 23).Text = "引用单价" Then
                        ' Type 0 checks a single id and type 1 a comma-separated list; when the
                        ' check fails, the rebuilt row keeps its own column 23 text and column 15
                        ' tag.
                        If AGrid.Cell(ARow, 15).Tag <> "" And SearchRowIDExist(AGrid.Cell(ARow, 15).Tag, 0) = True Then
                            .Cell(h, 23).Text = AGrid.Cell(ARow, 23).Text
                            .Cell(h, 15).Tag = AGrid.Cell(ARow, 15).Tag
                        End If
                    ElseIf AGrid.Cell(ARow, 23).Text = "引用基数" Then
                        If AGrid.Cell(ARow, 15).Tag <> "" And SearchRowIDExist(AGrid.Cell(ARow, 15).Tag, 1) = True Then
                            .Cell(h, 23).Text = AGrid.Cell(ARow, 23).Text
                            .Cell(h, 15).Tag = AGrid.Cell(ARow, 15).Tag
                        End If
                    End If
                    Return h
                End If
            Next h
        End With
        Return -1
    End Function

    ''' <summary>
    ''' Walks the snapshot from row 1 and stops at the first row whose column 21 tag is "5", so rows
    ''' from that title onward are never replayed. Rows whose column 20 tag is "1", as every row
    ''' written by the builders here carries, are matched through SearchRowbyGuid. A row without
    ''' that tag is inserted under the last matched row only when its level (column 5 tag) is
    ''' exactly one deeper. Example: a match at GridM row 12 with level 3, followed by an untagged
    ''' snapshot row of level 4, is inserted after row 12's block at level 4.
    ''' </summary>
    Public Function UpdateZjInfo(ByVal AGrid As FlexCell.Grid) As Boolean
        '导入资金信息
        '分项不需要改，只要导入细项和数量
        '问题：导入时，有的细项不在控件中，需要添加
        Dim h As Integer, i As Integer, j As Integer, Alevel As Integer
        ' Despite its name, this holds the level of the last matched snapshot row, not a row
        ' index; -1 means no match yet.
        Dim LastFXrow As Integer = -1
        Dim ALastRow As Integer = 0
        Dim SSgridM() As Integer
        ReDim SSgridM(20)
        '为了保存相同大项中的相同分项序号
        Dim CCgridm() As Integer
        ReDim CCgridm(20)
        For i = 0 To 19
            SSgridM(i) = -1
            CCgridm(i) = -1
        Next i
        With AGrid
            For h = 1 To .Rows - 1
                If .Cell(h, 21).Tag = "5" Then
                    Exit For
                End If
                Alevel = .Cell(h, 5).Tag
                If .Cell(h, 20).Tag = "1" Then
                    ALastRow = SearchRowbyGuid(AGrid, h)
                    LastFXrow = .Cell(h, 5).Tag
                    CCgridm(LastFXrow) = h
                    If ALastRow = -1 Then
                        For j = LastFXrow To 19
                            SSgridM(j) = -1
                        Next j
                    End If
                Else
                    ' ALastRow keeps the result of the last matched row, so a miss (-1) stops
                    ' insertion of the rows that follow it until the next match.
                    If ALastRow <> -1 Then
                        If h <> 1 Then
                            ' Rows nested deeper than one level below the match are skipped, as is
                            ' snapshot row 1.
                            If LastFXrow <> -1 And ALastRow > 0 And Alevel = LastFXrow + 1 Then
                                '插入新的小节	
                                InsertNewGridM(AGrid, 1, ALastRow, h)
                            End If
                        End If
                    End If
                End If
            Next h
        End With
    End Function
    '插入新的小节
    Public Sub InsertNewGridM(ByVal AGrid As FlexCell.Grid, ByVal Alevel As Integer, ByVal ANewRow As Integer, ByVal ARow As Integer)
        ' Copies snapshot row ARow into GridM just after the block of rows below ANewRow, which is
        ' the end of the rows that are deeper than ANewRow's level j, and gives the copy level j +
        ' Alevel. Example: j = 3, with rows 13 and 14 at level 4 and row 15 at level 3, inserts at
        ' 15. Repeated calls for the same ANewRow therefore append in snapshot order, because
        ' earlier inserts are deeper and are skipped by the scan.
        Dim i As Integer, j As Integer, AInsertRow As Integer
        Dim ASelectAfterNewRow As Integer
        '用于保存细项层的信息
        Dim ASelectCSRow(20) As String
        YNCX = False
        YNsrdeh = False
        With FXMQD.GridM
            j = .Cell(ANewRow, 5).Tag
            For i = ANewRow + 1 To .Rows - 1
                ASelectAfterNewRow = i
                If Val(.Cell(i, 5).Tag) <= j Then
                    Exit For
                End If
            Next i
            .InsertRow(ASelectAfterNewRow, 1)
            For i = 1 To .Cols - 1
                .Cell(ASelectAfterNewRow, i).Text = AGrid.Cell(ARow, i).Text
                .Cell(ASelectAfterNewRow, i).Tag = AGrid.Cell(ARow, i).Tag
            Next i
            ' Clears the tags in columns 1, 20, 21 and 22, so the inserted row no longer carries
            ' the column 20 marker "1" that matched rows have.
            .Cell(ASelectAfterNewRow, 1).Tag = ""
            .Cell(ASelectAfterNewRow, 20).Tag = ""
            .Cell(ASelectAfterNewRow, 21).Tag = ""
            .Cell(ASelectAfterNewRow, 22).Tag = ""
            .Cell(ASelectAfterNewRow, 5).Tag = j + Alevel
        End With
        YNCX = True
        YNsrdeh = True
    End Sub

    
    ''' <summary>
    ''' Copies root attributes Gcmc and Htbh, then attributes Zbr, BzSj and BzDw of the ZhaoBiaoXx
    ''' child, into column 2 of the Grid8 rows located by code and locks each cell. Codes without a
    ''' row (-1) are skipped, and nd is left on ZhaoBiaoXx.
    ''' </summary>
    Public Sub duxmxx()
        '读取基本项目信息
        Dim I As Integer
        nd = xmldoc.DocumentElement
        I = GetPRowbyCode("GCMC")
        If I > -1 Then
            FrmMAIN.Grid8.Cell(I, 2).Text = nd.Attributes("Gcmc").Value
            FrmMAIN.Grid8.Cell(I, 2).Locked = True
        End If
        I = GetPRowbyCode("HTBH")
        If I > -1 Then
            FrmMAIN.Grid8.Cell(I, 2).Text = nd.Attributes("Htbh").Value
            FrmMAIN.Grid8.Cell(I, 2).Locked = True
        End If
        nd = xmldoc.DocumentElement.SelectSingleNode("ZhaoBiaoXx")
        I = GetPRowbyCode("ZBRMC")
        If I > -1 Then
            FrmMAIN.Grid8.Cell(I, 2).Text = nd.Attributes("Zbr").Value
            FrmMAIN.Grid8.Cell(I, 2).Locked = True
        End If
        I = GetPRowbyCode("BZSJ")
        If I > -1 Then
            FrmMAIN.Grid8.Cell(I, 2).Text = nd.Attributes("BzSj").Value
            FrmMAIN.Grid8.Cell(I, 2).Locked = True
        End If
        I = GetPRowbyCode("DLRMC")
        If I > -1 Then
            FrmMAIN.Grid8.Cell(I, 2).Text = nd.Attributes("BzDw").Value
            FrmMAIN.Grid8.Cell(I, 2).Locked = True
        End If
    End Sub

    
    ''' <summary>
    ''' Truncates GridM to two rows, then for categories 1 to 3 adds a title row (level 2, column 21
    ''' tag = category) followed by every Qdxm child whose Xmlb equals the category (level 3),
    ''' recursing into QdBt children. Column 2's tag is the row count after AddItem, so a row added
    ''' at index 5 is tagged 6, and a blank Xh shows "*".
    ''' </summary>
    Public Sub xmqd()
        Dim ArowGridm As Integer
        Dim nodeaa As Node
        Dim Alevel As Integer
        Alevel = 3
        nd = xmldoc.DocumentElement.SelectSingleNode("Gcxx").SelectSingleNode("Gclqdhzb")
        YNCX = False
        YNsrdeh = False
        cxjsing = True
        '项目清单层
        nodeaa = m_Root.FindNode(1)
        ' myAllindex starts one past the absIndex of tree node 1, and from category 2 on the title
        ' row is addressed through myAllindex rather than Rows - 1.
        myAllindex = nodeaa.absIndex + 1
        With FXMQD.GridM
            .Rows = 2
            For i = 1 To 3
                nd = xmldoc.DocumentElement.SelectSingleNode("Gcxx").SelectSingleNode("Gclqdhzb")
                '标题
                .AddItem("", True)
                ArowGridm = .Rows - 1
                If i > 1 Then
                    myAllindex = myAllindex + 1
                    ArowGridm = myAllindex
                End If
                .Cell(ArowGridm, 1).Tag = ""
                .Cell(ArowGridm, 21).Tag = CInt(i)
                .Cell(ArowGridm, 2).Tag = .Rows
                .Cell(ArowGridm, 5).Tag = 2
                .Cell(ArowGridm, 10).Tag = "True"
                .Cell(ArowGridm, 20).Tag = 1
                .Cell(ArowGridm, 22).Tag = 1
                nd1 = FindNodeByXmlb(nd, CInt(i), "Xmlb")
                If nd1 Is Nothing Then xh = "" Else xh = nd1.Attributes("Xh").Value
                If xh = "" Then
                    .Cell(ArowGridm, 3).Text = "*"
                Else
                    .Cell(ArowGridm, 3).Text = xh
                End If
                If nd1 IsNot Nothing Then .Cell(ArowGridm, 6).Text = nd1.Attributes("Mc").Value
                nd = xmldoc.DocumentElement.SelectSingleNode("Gcxx").SelectSingleNode("Qdxm")
                '清单项目
                nodeaa = m_Root.FindNode(i)
                ' Without a tree node for the category, only its title row is written and all of
                ' its items are skipped.
                If nodeaa Is Nothing Then
                    Continue For
                End If
                For j = 0 To CShort(nd.ChildNodes.Count - 1)
                    nd1 = nd.ChildNodes.Item(j)
                    ' The attribute string is compared with the loop number after conversion, so
                    ' "2" matches category 2; each match also adds a child to the tree node.
                    If nd1.Attributes("Xmlb").Value = i Then
                        myAllindex = myAllindex + 1
                        nodeaa.Nodes.Add()
                        .AddItem("", True)
                        .Cell(myAllindex, 1).Tag = ""
                        .Cell(myAllindex, 2).Tag = .Rows
                        .Cell(myAllindex, 5).Tag = Alevel
                        .Cell(myAllindex, 10).Tag = "True"
                        .Cell(myAllindex, 20).Tag = 1
                        .Cell(myAllindex, 22).Tag = 1
                        xh = nd1.Attributes("Xh").Value
                        If xh = "" Then
                            .Cell(myAllindex, 3).Text = "*"
                        Else
                            .Cell(myAllindex, 3).Text = xh
                        End If
                        .Cell(myAllindex, 5).Text = nd1.Attributes("Xmbm").Value
                        .Cell(myAllindex, 6).Text = nd1.Attributes("Mc").Value
                        Select Case nd1.Name
                            Case "QdBt"
                                If nd1.ChildNodes.Count > 0 Then
                                    ' The recursion appends the heading's descendants immediately,
                                    ' so they follow the heading row; only Qdmx rows get the Xmtz,
                                    ' Bz, Dw, Sl and Zyjstk attributes in columns 7, 20, 10, 12
                                    ' and 19.
                                    ImportBudgetNode(nd1, Alevel + 1, i)
                                End If
                            Case "Qdmx"
                                .Cell(myAllindex, 7).Text = nd1.Attributes("Xmtz").Value
                                .Cell(myAllindex, 20).Text = nd1.Attributes("Bz").Value
                                .Cell(myAllindex, 10).Text = nd1.Attributes("Dw").Value
                                .Cell(myAllindex, 12).Text = nd1.Attributes("Sl").Value
                                .Cell(myAllindex, 19).Text = nd1.Attributes("Zyjstk").Value
                        End Select
                    End If
                Next j
            Next i
        End With
        ' Each builder ends with the same calls to XMQDJLS, Jllevel and LockFXMQD_GridM before
        ' restoring the flags.
        XMQDJLS()
        Jllevel()
        LockFXMQD_GridM()
        YNCX = True
        YNsrdeh = True
        cxjsing = False
    End Sub

    
    ''' <summary>
    ''' Depth-first copy of the children of a QdBt node whose Xmlb equals lx, one level per
    ''' recursion. It advances the shared myAllindex alongside each AddItem, so xmqd continues
    ''' numbering correctly on return. Unlike xmqd, it adds no tree nodes.
    ''' </summary>
    Public Sub ImportBudgetNode(ByVal AXmlNode As XmlNode, ByVal Alevel As Integer, ByVal lx As Short)
        Dim i As Integer
        Dim bnd As XmlNode
        Dim xh As String
        With FXMQD.GridM
            For i = 0 To AXmlNode.ChildNodes.Count - 1
                bnd = AXmlNode.ChildNodes.Item(i)
                If bnd.Attributes("Xmlb").Value = lx Then
                    .AddItem("", True)
                    myAllindex = myAllindex + 1
                    .Cell(myAllindex, 1).Tag = ""
                    .Cell(myAllindex, 2).Tag = .Rows
                    .Cell(myAllindex, 5).Tag = Alevel
                    .Cell(myAllindex, 10).Tag = "True"
                    .Cell(myAllindex, 20).Tag = 1
                    .Cell(myAllindex, 22).Tag = 1
                    xh = bnd.Attributes("Xh").Value
                    If xh = "" Then
                        .Cell(myAllindex, 3).Text = "*"
                    Else
                        .Cell(myAllindex, 3).Text = xh
                    End If
                    .Cell(myAllindex, 5).Text = bnd.Attributes("Xmbm").Value
                    .Cell(myAllindex, 6).Text = bnd.Attributes("Mc").Value
                    Select Case bnd.Name
                        Case "QdBt"
                            If bnd.ChildNodes.Count > 0 Then
                                ImportBudgetNode(bnd, Alevel + 1, lx)
                            End If
                        Case "Qdmx"
                            .Cell(myAllindex, 7).Text = bnd.Attributes("Xmtz").Value
                            .Cell(myAllindex, 20).Text = bnd.Attributes("Bz").Value
                            .Cell(myAllindex, 10).Text = bnd.Attributes("Dw").Value
                            .Cell(myAllindex, 12).Text = bnd.Attributes("Sl").Value
                            .Cell(myAllindex, 19).Text = bnd.Attributes("Zyjstk").Value
                    End Select
                End If
            Next i
        End With
    End Sub
    
    Public Sub CSqd()
        Dim ArowGridm As Integer
        Dim nodeaa As Node
        Dim Alevel As Integer
        Dim xh As String
        Alevel = 3
        nd = xmldoc.DocumentElement.SelectSingleNode("Gcxx").SelectSingleNode("Gclqdhzb")
        YNCX = False
        YNsrdeh = False
        cxjsing = True
        '项目清单层
        nodeaa = m_Root.FindNode(1)
        ' myAllindex is reset here but is not read again in this builder, which addresses the new
        ' rows through Rows - 1.
        myAllindex = 1
        With FXMQD.GridM
            nd = xmldoc.DocumentElement.SelectSingleNode("Gcxx").SelectSingleNode("Gclqdhzb")
            '标题
            .AddItem("", True)
            .Cell(.Rows - 1, 1).Tag = ""
            .Cell(.Rows - 1, 21).Tag = 4
            .Cell(.Rows - 1, 2).Tag = .Rows
            .Cell(.Rows - 1, 5).Tag = 2
            .Cell(.Rows - 1, 10).Tag = "True"
            .Cell(.Rows - 1, 20).Tag = 1
            .Cell(.Rows - 1, 22).Tag = 1
            ' The title row for category 4 takes Xh and Mc from the first Gclqdhzb child whose
            ' Xmlb is "4".
            nd1 = FindNodeByXmlb(nd, CInt(4), "Xmlb")
            If nd1 Is Nothing Then xh = "" Else xh = nd1.Attributes("Xh").Value
            If xh = "" Then
                .Cell(.Rows - 1, 3).Text = "*"
            Else
                .Cell(.Rows - 1, 3).Text = xh
            End If
            If nd1 IsNot Nothing Then .Cell(.Rows - 1, 6).Text = nd1.Attributes("Mc").Value
            nd2 = xmldoc.DocumentElement.SelectSingleNode("Gcxx").SelectSingleNode("Csxm")
            '措施项目
            For j = 0 To CShort(nd2.ChildNodes.Count - 1)
                ' Every Csxm child is appended at level 3 without filtering on Xmlb; Xmbm goes to
                ' column 5's text only for CsxmMx rows.
                nd3 = nd2.ChildNodes.Item(j)
                .AddItem("", True)
                .Cell(.Rows - 1, 1).Tag = ""
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = Alevel
                .Cell(.Rows - 1, 10).Tag = "True"
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                xh = nd3.Attributes("Xh").Value
                If xh = "" Then
                    .Cell(.Rows - 1, 3).Text = "*"
                Else
                    .Cell(.Rows - 1, 3).Text = xh
                End If
                .Cell(.Rows - 1, 6).Text = nd3.Attributes("Mc").Value
                Select Case nd3.Name
                    Case "CsxmBt"
                        If nd3.ChildNodes.Count > 0 Then
                            ' ImportBudgetNodeCS never reads its lx argument.
                            ImportBudgetNodeCS(nd3, Alevel + 1, i)
                        End If
                    Case "CsxmMx"
                        .Cell(.Rows - 1, 7).Text = nd3.Attributes("Xmtz").Value
                        .Cell(.Rows - 1, 20).Text = nd3.Attributes("Bz").Value
                        .Cell(.Rows - 1, 10).Text = nd3.Attributes("Dw").Value
                        .Cell(.Rows - 1, 12).Text = nd3.Attributes("Sl").Value
                        .Cell(.Rows - 1, 5).Text = nd3.Attributes("Xmbm").Value
                End Select
            Next j
        End With
        XMQDJLS()
        Jllevel()
        LockFXMQD_GridM()
        YNCX = True
        YNsrdeh = True
        cxjsing = False
    End Sub

    
    ''' <summary>
    ''' Recursively appends every child of a CsxmBt node at one level deeper per call, writing
    ''' through Rows - 1. Headings recurse further, and CsxmMx rows get Xmtz, Bz, Dw and Sl but,
    ''' unlike CSqd, no Xmbm.
    ''' </summary>
    Public Sub ImportBudgetNodeCS(ByVal AXmlNode As XmlNode, ByVal Alevel As Integer, ByVal lx As Short)
        Dim i As Integer
        Dim bnd As XmlNode
        Dim xh As String
        With FXMQD.GridM
            For i = 0 To AXmlNode.ChildNodes.Count - 1
                bnd = AXmlNode.ChildNodes.Item(i)
                .AddItem("", True)
                .Cell(.Rows - 1, 1).Tag = ""
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = Alevel
                .Cell(.Rows - 1, 10).Tag = "True"
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                xh = bnd.Attributes("Xh").Value
                If xh = "" Then
                    .Cell(.Rows - 1, 3).Text = "*"
                Else
                    .Cell(.Rows - 1, 3).Text = xh
                End If
                .Cell(.Rows - 1, 6).Text = bnd.Attributes("Mc").Value
                Select Case bnd.Name
                    Case "CsxmBt"
                        If bnd.ChildNodes.Count > 0 Then
                            ImportBudgetNodeCS(bnd, Alevel + 1, lx)
                        End If
                    Case "CsxmMx"
                        .Cell(.Rows - 1, 7).Text = bnd.Attributes("Xmtz").Value
                        .Cell(.Rows - 1, 20).Text = bnd.Attributes("Bz").Value
                        .Cell(.Rows - 1, 10).Text = bnd.Attributes("Dw").Value
                        .Cell(.Rows - 1, 12).Text = bnd.Attributes("Sl").Value
                End Select
            Next i
        End With
    End Sub

    ''' <summary>
    ''' Appends the category 5 title row, whose column 21 tag "5" is where UpdateZjInfo stops. It
    ''' then adds each Qtxm child at level 3 with Mc, Dw and Bz. Headings get column 21 tag "5"
    ''' followed by their Xmlb, and details get "5" followed by Xmlb times 10.
    ''' </summary>
    Public Sub QTqd()
        Dim k As Short
        Dim Alevel As Integer
        Alevel = 3
        nd = xmldoc.DocumentElement.SelectSingleNode("Gcxx").SelectSingleNode("Gclqdhzb")
        YNCX = False
        YNsrdeh = False
        cxjsing = True
        nd = xmldoc.DocumentElement.SelectSingleNode("Gcxx").SelectSingleNode("Gclqdhzb")
        '标题
        With FXMQD.GridM
            .AddItem("", True)
            .Cell(.Rows - 1, 1).Tag = ""
            .Cell(.Rows - 1, 21).Tag = 5
            .Cell(.Rows - 1, 2).Tag = .Rows
            .Cell(.Rows - 1, 5).Tag = 2
            .Cell(.Rows - 1, 10).Tag = "True"
            .Cell(.Rows - 1, 20).Tag = 1
            .Cell(.Rows - 1, 22).Tag = 1
            nd1 = FindNodeByXmlb(nd, CInt(5), "Xmlb")
            If nd1 Is Nothing Then xh = "" Else xh = nd1.Attributes("Xh").Value
            If xh = "" Then
                .Cell(.Rows - 1, 3).Text = "*"
            Else
                .Cell(.Rows - 1, 3).Text = xh
            End If
            If nd1 IsNot Nothing Then .Cell(.Rows - 1, 6).Text = nd1.Attributes("Mc").Value
            nd2 = xmldoc.DocumentElement.SelectSingleNode("Gcxx").SelectSingleNode("Qtxm")
            For j = 0 To CShort(nd2.ChildNodes.Count - 1)
                nd3 = nd2.ChildNodes.Item(j)
                .AddItem("", True)
                .Cell(.Rows - 1, 1).Tag = ""
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = Alevel
                .Cell(.Rows - 1, 10).Tag = "True"
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                xh = nd3.Attributes("Xh").Value
                If xh = "" Then
                    .Cell(.Rows - 1, 3).Text = "*"
                Else
                    .Cell(.Rows - 1, 3).Text = xh
                End If
                .Cell(.Rows - 1, 6).Text = nd3.Attributes("Mc").Value
                .Cell(.Rows - 1, 10).Text = nd3.Attributes("Dw").Value
                .Cell(.Rows - 1, 20).Text = nd3.Attributes("Bz").Value
                Select Case nd3.Name
                    Case "QtxmBt"
                        ' Xmlb must be digits for CShort: Xmlb "1" gives k = 51, while a blank
                        ' Xmlb gives 5.
                        k = CShort("5" & nd3.Attributes("Xmlb").Value) '20130104
                        .Cell(.Rows - 1, 21).Tag = "5" & nd3.Attributes("Xmlb").Value
                        If nd3.ChildNodes.Count > 0 Then
                            ImportBudgetNodeQT(nd3, Alevel + 1, i)
                        Else
                            .Cell(.Rows - 1, 12).Text = "1"
                        End If
                        If nd3.Attributes("Xmlb").Value = "3" Then
                            '暂估材料费
                            .Cell(.Rows - 1, 15).Text = nd3.Attributes("Je").Value
                        End If
                        ' The extra row is added after the recursion, so for k = 51 it follows all
                        ' of the heading's descendants, one level deeper than the heading. Its
                        ' column 38 holds the fixed text shown, and its column 20 and 22 tags stay
                        ' unset.
                        If k = 51 Then
                            .AddItem("", True)
                            .Cell(.Rows - 1, 6).Text = "计算式"
                            .Cell(.Rows - 1, 38).Text = "YZSFBHJ┆2┊┊"
                            .Cell(.Rows - 1, 5).Tag = Alevel + 1
                        End If
                    Case "QtxmMx"
                        .Cell(.Rows - 1, 12).Text = "1"
                        ' Example: Xmlb "3" gives Val 3 * 10 = 30 and a tag of "530".
                        .Cell(.Rows - 1, 21).Tag = "5" & Val(nd3.Attributes("Xmlb").Value) * 10
                End Select
            Next j
        End With
        XMQDJLS()
        Jllevel()
        LockFXMQD_GridM()
        YNCX = True
        YNsrdeh = True
        cxjsing = False
    End Sub

    
    ''' <summary>
    ''' Recursively appends the children of a QtxmBt node one level deeper per call, tagging column
    ''' 21 the same way QTqd does. It writes the shared xh field rather than a local, and nested
    ''' headings get neither Dw nor Bz.
    ''' </summary>
    Public Sub ImportBudgetNodeQT(ByVal AXmlNode As XmlNode, ByVal Alevel As Integer, ByVal lx As Short)
        Dim i As Integer
        Dim bnd As XmlNode
        Dim TagXmlb As Short
        With FXMQD.GridM
            For i = 0 To AXmlNode.ChildNodes.Count - 1
                bnd = AXmlNode.ChildNodes.Item(i)
                .AddItem("", True)
                .Cell(.Rows - 1, 1).Tag = ""
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = Alevel
                .Cell(.Rows - 1, 10).Tag = "True"
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                Select Case bnd.Name
                    Case "QtxmBt"
                        xh = bnd.Attributes("Xh").Value
                        If xh = "" Then
                            .Cell(.Rows - 1, 3).Text = "*"
                        Else
                            .Cell(.Rows - 1, 3).Text = xh
                        End If
                        .Cell(.Rows - 1, 6).Text = bnd.Attributes("Mc").Value
                        .Cell(.Rows - 1, 21).Tag = "5" & bnd.Attributes("Xmlb").Value
                        If bnd.ChildNodes.Count > 0 Then
                            ImportBudgetNodeQT(bnd, Alevel + 1, lx)
                        Else
                            .Cell(.Rows - 1, 12).Text = "1"
                        End If
                    Case "QtxmMx"
                        xh = bnd.Attributes("Xh").Value
                        If xh = "" Then
                            .Cell(.Rows - 1, 3).Text = "*"
                        Else
                            .Cell(.Rows - 1, 3).Text = xh
                        End If
                        .Cell(.Rows - 1, 6).Text = bnd.Attributes("Mc").Value
                        .Cell(.Rows - 1, 20).Text = bnd.Attributes("Bz").Value
                        .Cell(.Rows - 1, 10).Text = bnd.Attributes("Dw").Value
                        .Cell(.Rows - 1, 12).Text = "1"
                        .Cell(.Rows - 1, 21).Tag = "5" & Val(bnd.Attributes("Xmlb").Value) * 10
                        ' TagXmlb is 521 only when Val(Xmlb) * 10 is 21; then a row with a fixed
                        ' column 38 text is added one level below this detail row.
                        TagXmlb = CShort("5" & (Val(bnd.Attributes("Xmlb").Value) * 10))
                        If TagXmlb = 521 Then
                            .AddItem("", True)
                            .Cell(.Rows - 1, 6).Text = "计算式"
                            .Cell(.Rows - 1, 38).Text = "SBFHJ+YZSFBHJ┆2┊┊"
                            .Cell(.Rows - 1, 5).Tag = Alevel + 1
                        End If
                End Select
            Next i
        End With
    End Sub
    
    ''' <summary>
    ''' Returns the trimmed input after passing it through a SecurityElement; text that this
    ''' constructor rejects makes the call throw.
    ''' </summary>
    Public Function GETTEXT(ByVal TEXT As String)
        Dim a As New Security.SecurityElement("a", TEXT.Trim())
        Return a.Text
    End Function
    
    ''' <summary>
    ''' Refills FJRG.Grid1 itself (Gridq is the same grid, not a copy) from the Lxgz children, after
    ''' truncating it to the header row. A child with a non-empty Lb becomes a heading row that
    ''' keeps Lb in column 2's tag. Others fill Xhgg, Dw, Dj and Bz into columns 3 to 6. Every row
    ''' gets a column 3 tag of 1 and is locked.
    ''' </summary>
    Public Sub jrg()
        Dim Gridq As FlexCell.Grid
        Gridq = FJRG.Grid1
        nd = xmldoc.DocumentElement.SelectSingleNode("Gcxx").SelectSingleNode("Lxgz")
        Gridq.Rows = 1
        For j = 0 To CShort(nd.ChildNodes.Count - 1)
            Gridq.AddItem("", True)
            Select Case nd.ChildNodes.Item(j).Attributes("Lb").Value
                Case Is <> ""
                    Gridq.Cell(Gridq.Rows - 1, 1).Text = nd.ChildNodes.Item(j).Attributes("Xh").Value
                    Gridq.Cell(Gridq.Rows - 1, 2).Text = nd.ChildNodes.Item(j).Attributes("Mc").Value
                    Gridq.Cell(Gridq.Rows - 1, 2).Tag = nd.ChildNodes.Item(j).Attributes("Lb").Value    '20130104
                    Gridq.Cell(Gridq.Rows - 1, 3).Tag = 1
                    Gridq.Row(Gridq.Rows - 1).Locked = True
                Case Else
                    Gridq.Cell(Gridq.Rows - 1, 1).Text = nd.ChildNodes.Item(j).Attributes("Xh").Value
                    Gridq.Cell(Gridq.Rows - 1, 2).Text = nd.ChildNodes.Item(j).Attributes("Mc").Value
                    Gridq.Cell(Gridq.Rows - 1, 3).Text = nd.ChildNodes.Item(j).Attributes("Xhgg").Value   '20130104
                    Gridq.Cell(Gridq.Rows - 1, 4).Text = nd.ChildNodes.Item(j).Attributes("Dw").Value    '20130104
                    Gridq.Cell(Gridq.Rows - 1, 5).Text = nd.ChildNodes.Item(j).Attributes("Dj").Value    '20130104
                    Gridq.Cell(Gridq.Rows - 1, 6).Text = nd.ChildNodes.Item(j).Attributes("Bz").Value    '20130104
                    Gridq.Cell(Gridq.Rows - 1, 2).Tag = ""
                    Gridq.Cell(Gridq.Rows - 1, 3).Tag = 1
                    Gridq.Row(Gridq.Rows - 1).Locked = True
            End Select
        Next j
    End Sub
    ''' <summary>
    ''' Returns the first child of ParentNode whose named attribute equals Type as text; callers
    ''' pass CInt values, so 4 is compared as "4". Every child scanned must carry the attribute,
    ''' because its Value is read directly.
    ''' </summary>
    Public Function FindNodeByXmlb(ByVal ParentNode As XmlNode, ByVal Type As String, ByVal Attribute As String) As XmlNode
        Dim name As XmlNode = Nothing
        Dim i As Integer
        For i = 0 To ParentNode.ChildNodes.Count - 1
            name = ParentNode.ChildNodes.Item(i)
            If name.Attributes(Attribute).Value = Type Then
                Return name
            End If
        Next i
        ' When no child matches, Nothing is returned, and callers then leave the title row
        ' without a number or name.
        Return Nothing
    End Function
End Class
