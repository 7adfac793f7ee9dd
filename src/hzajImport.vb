' Imports a tender XML file into the open project. intxml loads the document, then fills the
' project-info grid, the bill grid FXMQD.GridM and the FJRG.Grid1 list in a fixed order. The bill
' grid receives categories 1 to 3 first, then category 4 and then category 5. Each bill section
' appends a level-2 title row, then one row per XML child in document order, and recurses into
' heading elements one level deeper. The sections share xmldoc and the scratch node fields, and
' xmqd and ImportBudgetNode also share the running row index myAllindex. Every attribute read
' assumes the attribute exists, and a missing one throws.
Imports System.Xml
Public Class hzajImport
    ''' <summary>
    ''' Loaded once by intxml and then read by each section method, none of which reloads it, so
    ''' intxml has to run first.
    ''' </summary>
    Public xmldoc As New XmlDocument()

    ''' <summary>
    ''' Scratch nodes shared across methods; the shown methods assign them before reading them, so
    ''' no value carries over from one method to the next.
    ''' </summary>
    Public nd As XmlNode
    Public nd1 As XmlNode
    Public nd2 As XmlNode
    Public nd3 As XmlNode
    Public nd4 As XmlNode
    ''' <summary>
    ''' Index of the bill row most recently added by xmqd and ImportBudgetNode. Cells there are
    ''' addressed through it rather than through the row count, so it must equal .Rows - 1 after
    ''' every AddItem in those two methods.
    ''' </summary>
    Public myAllindex As Integer = 1
    ''' <summary>
    ''' Read once when the instance is created, so the path must already be in the text box by then;
    ''' later edits to the box are not seen.
    ''' </summary>
    Public XMLOUTPATH As String = Tenderfrm.TextBox1.Text
    ''' <summary>
    ''' Holds the current sequence number for xmqd, QTqd and ImportBudgetNodeQT; CSqd,
    ''' ImportBudgetNode and ImportBudgetNodeCS declare their own local xh instead.
    ''' </summary>
    Public xh As String = ""
    ''' <summary>
    ''' The order matters because each bill section appends to the same grid: categories 1 to 3 must
    ''' land before 4 and 5, and the recalculation and refresh only see complete data once all rows
    ''' exist. An exception in any step ends the sequence with the grids partly filled and Tenderfrm
    ''' still open.
    ''' </summary>
    Public Sub intxml()
        xmldoc.Load(XMLOUTPATH)
        duxmxx()

        xmqd()
        CSqd()
        QTqd()
        jrg()
        ZT_ZBVersion = "1"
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
    End Sub
    ''' <summary>
    ''' Copies header values into column 2 of FrmMAIN.Grid8 and locks each filled cell. Each target
    ''' row is found by its code, and a code with no row (a negative result) is skipped. GCMC and
    ''' HTBH come from the root element; the rest come from its ZhaoBiaoXx child, which must exist
    ''' or reading its attributes throws.
    ''' </summary>
    Public Sub duxmxx()
        Dim PRow As Integer
        nd = xmldoc.DocumentElement
        PRow = GetPRowbyCode("GCMC")
        If PRow > -1 Then
            FrmMAIN.Grid8.Cell(PRow, 2).Text = nd.Attributes("Gcmc").Value
            FrmMAIN.Grid8.Cell(PRow, 2).Locked = True
        End If
        PRow = GetPRowbyCode("HTBH")
        If PRow > -1 Then
            FrmMAIN.Grid8.Cell(PRow, 2).Text = nd.Attributes("Htbh").Value
            FrmMAIN.Grid8.Cell(PRow, 2).Locked = True
        End If
        nd = xmldoc.DocumentElement.SelectSingleNode("ZhaoBiaoXx")
        PRow = GetPRowbyCode("ZBRMC")
        If PRow > -1 Then
            FrmMAIN.Grid8.Cell(PRow, 2).Text = nd.Attributes("Zbr").Value
            FrmMAIN.Grid8.Cell(PRow, 2).Locked = True
        End If
        PRow = GetPRowbyCode("BZSJ")
        If PRow > -1 Then
            FrmMAIN.Grid8.Cell(PRow, 2).Text = nd.Attributes("BzSj").Value
            FrmMAIN.Grid8.Cell(PRow, 2).Locked = True
        End If
        PRow = GetPRowbyCode("DLRMC")
        If PRow > -1 Then
            FrmMAIN.Grid8.Cell(PRow, 2).Text = nd.Attributes("BzDw").Value
            FrmMAIN.Grid8.Cell(PRow, 2).Locked = True
        End If
    End Sub
    ''' <summary>
    ''' Builds categories 1 to 3. Each one gets a title row followed by the matching Qdxm items, and
    ''' headings expand through ImportBudgetNode. Because placement uses myAllindex, each category's
    ''' rows follow directly after the previous category's last row.
    ''' </summary>
    Public Sub xmqd()
        Dim gcrow As Integer
        Dim Parentnode As Node
        With FXMQD.GridM
            Const lsbh As Integer = 3
            nd = xmldoc.DocumentElement.SelectSingleNode("Gcxx").SelectSingleNode("Gclqdhzb")
            YNCX = False
            YNsrdeh = False
            cxjsing = True
            ' The counter starts just below the tree's first node. For example, with AbsIndex 1 it
            ' starts at 2, which is the index of the first title row after .Rows = 2 and one
            ' AddItem.
            Parentnode = m_Root.FindNode(1)
            myAllindex = Parentnode.AbsIndex + 1
            ' Leaves only rows 0 and 1, so earlier bill content is dropped before the three
            ' categories are appended.
            .Rows = 2
            For i = 1 To 3
                ' Reselected on every pass because nd is switched to the Qdxm list further down in
                ' the loop.
                nd = xmldoc.DocumentElement.SelectSingleNode("Gcxx").SelectSingleNode("Gclqdhzb")
                .AddItem("", True)
                gcrow = .Rows - 1
                ' For the first category the new row is simply the last one. Later categories use
                ' the advanced counter, which lands on the same row only while every appended row
                ' has also advanced myAllindex.
                If i > 1 Then
                    myAllindex = myAllindex + 1
                    gcrow = myAllindex
                End If
                .Cell(gcrow, 1).Tag = ""
                ' Column 21's tag carries the category: 1 to 3 here, 4 in CSqd, and 5 or a
                ' 5-prefixed code in QTqd. Column 5's tag holds the level: 2 for title rows, 3 for
                ' direct items, and one more for each nesting step.
                .Cell(gcrow, 21).Tag = CInt(i)
                .Cell(gcrow, 2).Tag = .Rows
                .Cell(gcrow, 5).Tag = 2
                .Cell(gcrow, 10).Tag = "True"
                .Cell(gcrow, 20).Tag = 1
                .Cell(gcrow, 22).Tag = 1
                ' The title's number and name come from the Gclqdhzb child whose Xmlb equals the
                ' category. Without such a child the row keeps "*" and no name.
                nd1 = FindNodeByXmlb(nd, CStr(CInt(i)), "Xmlb")
                If nd1 Is Nothing Then xh = "" Else xh = nd1.Attributes("Xh").Value
                If xh = "" Then
                    .Cell(gcrow, 3).Text = "*"
                Else
                    .Cell(gcrow, 3).Text = xh
                End If
                If nd1 IsNot Nothing Then .Cell(gcrow, 6).Text = nd1.Attributes("Mc").Value
                nd = xmldoc.DocumentElement.SelectSingleNode("Gcxx").SelectSingleNode("Qdxm")
                Parentnode = m_Root.FindNode(i)
                If Parentnode IsNot Nothing Then
                    ' Each category makes a full pass over the Qdxm list and keeps only children
                    ' whose Xmlb matches. The string attribute is compared numerically with i, so
                    ' a non-numeric Xmlb throws.
                    For j = 0 To nd.ChildNodes.Count - 1
                        nd1 = nd.ChildNodes(j)
                        If nd1.Attributes("Xmlb").Value = i Then
                            myAllindex = myAllindex + 1
                            ' Only these direct items get a tree node under the category; rows
                            ' added by ImportBudgetNode get none.
                            Parentnode.Nodes.Add()
                            .AddItem("", True)
                            .Cell(myAllindex, 1).Tag = ""
                            .Cell(myAllindex, 2).Tag = .Rows
                            .Cell(myAllindex, 5).Tag = lsbh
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
                            ' A QdBt heading with children expands one level deeper right after
                            ' its own row. A Qdmx detail fills columns 7, 20, 10, 12 and 19 from
                            ' its attributes.
                            Select Case nd1.Name
                                Case "QdBt"
                                    If nd1.ChildNodes.Count > 0 Then
                                        ImportBudgetNode(nd1, lsbh + 1, i)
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
                End If
            Next i
            ' Runs once, after all three categories are in the grid.
            XMQDJLS()
            Jllevel()
            LockFXMQD_GridM()
            YNCX = True
            YNsrdeh = True
            cxjsing = False
        End With
    End Sub
    ''' <summary>
    ''' Appends one row for each child whose Xmlb equals lx, at level Alevel, and recurses
    ''' depth-first into nested headings at Alevel + 1, so every heading is followed directly by its
    ''' descendants. On entry it expects myAllindex to index the last row, and it leaves myAllindex
    ''' on the last row it added, which is what the caller's next row relies on.
    ''' </summary>
    Public Sub ImportBudgetNode(ByVal AXmlNode As XmlNode, ByVal Alevel As Integer, ByVal lx As Short)
        Dim nd As XmlNode
        Dim xh As String
        Dim i As Integer
        With FXMQD.GridM
            For i = 0 To AXmlNode.ChildNodes.Count - 1
                nd = AXmlNode.ChildNodes(i)
                ' A child of another category is skipped together with its whole subtree.
                If nd.Attributes("Xmlb").Value = lx Then

                    .AddItem("", True)
                    ' Advanced after AddItem so that it names the row just appended.
                    myAllindex = myAllindex + 1
                    .Cell(myAllindex, 1).Tag = ""
                    .Cell(myAllindex, 2).Tag = .Rows
                    .Cell(myAllindex, 5).Tag = Alevel
                    .Cell(myAllindex, 10).Tag = "True"
                    .Cell(myAllindex, 20).Tag = 1
                    .Cell(myAllindex, 22).Tag = 1
                    xh = nd.Attributes("Xh").Value
                    If xh = "" Then
                        .Cell(myAllindex, 3).Text = "*"
                    Else
                        .Cell(myAllindex, 3).Text = xh
                    End If
                    .Cell(myAllindex, 5).Text = nd.Attributes("Xmbm").Value
                    .Cell(myAllindex, 6).Text = nd.Attributes("Mc").Value

                    Select Case nd.Name
                        Case "QdBt"
                            If nd.ChildNodes.Count > 0 Then
                                ImportBudgetNode(nd, Alevel + 1, lx)
                            End If
                        Case "Qdmx"
                            .Cell(myAllindex, 7).Text = nd.Attributes("Xmtz").Value
                            .Cell(myAllindex, 20).Text = nd.Attributes("Bz").Value
                            .Cell(myAllindex, 10).Text = nd.Attributes("Dw").Value
                            .Cell(myAllindex, 12).Text = nd.Attributes("Sl").Value
                            .Cell(myAllindex, 19).Text = nd.Attributes("Zyjstk").Value
                    End Select
                End If
            Next i
        End With
    End Sub
    ''' <summary>
    ''' Appends category 4: a level-2 title row tagged 4, then one level-3 row for every Csxm child
    ''' without any category filtering, with CsxmBt headings expanded recursively. Rows are
    ''' addressed as .Rows - 1, which is the row just appended, so the value set in myAllindex plays
    ''' no part in placement here.
    ''' </summary>
    Public Sub CSqd()
        Dim Parentnode As Node
        Dim xh As String
        With FXMQD.GridM
            Const Lsbh As Integer = 3
            nd = xmldoc.DocumentElement.SelectSingleNode("Gcxx").SelectSingleNode("Gclqdhzb")
            YNCX = False
            YNsrdeh = False
            cxjsing = True
            Parentnode = m_Root.FindNode(1)
            myAllindex = 1
            nd = xmldoc.DocumentElement.SelectSingleNode("Gcxx").SelectSingleNode("Gclqdhzb")
            .AddItem("", True)
            .Cell(.Rows - 1, 1).Tag = ""
            .Cell(.Rows - 1, 21).Tag = 4
            .Cell(.Rows - 1, 2).Tag = .Rows
            .Cell(.Rows - 1, 5).Tag = 2
            .Cell(.Rows - 1, 10).Tag = "True"
            .Cell(.Rows - 1, 20).Tag = 1
            .Cell(.Rows - 1, 22).Tag = 1
            nd1 = FindNodeByXmlb(nd, CStr(4), "Xmlb")
            If nd1 Is Nothing Then xh = "" Else xh = nd1.Attributes("Xh").Value
            If xh = "" Then
                .Cell(.Rows - 1, 3).Text = "*"
            Else
                .Cell(.Rows - 1, 3).Text = xh
            End If
            If nd1 IsNot Nothing Then .Cell(.Rows - 1, 6).Text = nd1.Attributes("Mc").Value
            ' Children are taken in document order, and nested ones are placed immediately after
            ' their heading.
            nd2 = xmldoc.DocumentElement.SelectSingleNode("Gcxx").SelectSingleNode("Csxm")
            For j = 0 To nd2.ChildNodes.Count - 1
                nd3 = nd2.ChildNodes(j)
                .AddItem("", True)
                .Cell(.Rows - 1, 1).Tag = ""
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = Lsbh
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
                            ImportBudgetNodeCS(nd3, Lsbh + 1, i)
                        End If
                    Case "CsxmMx"
                        .Cell(.Rows - 1, 7).Text = nd3.Attributes("Xmtz").Value
                        .Cell(.Rows - 1, 20).Text = nd3.Attributes("Bz").Value
                        .Cell(.Rows - 1, 10).Text = nd3.Attributes("Dw").Value
                        .Cell(.Rows - 1, 12).Text = nd3.Attributes("Sl").Value
                        ' Only detail rows get a code in column 5; heading rows here leave it
                        ' blank.
                        .Cell(.Rows - 1, 5).Text = nd3.Attributes("Xmbm").Value
                End Select
            Next j

            XMQDJLS()
            Jllevel()
            LockFXMQD_GridM()
            YNCX = True
            YNsrdeh = True
            cxjsing = False
        End With
    End Sub
    ''' <summary>
    ''' Uses the same depth-first append as ImportBudgetNode but takes every child regardless of
    ''' Xmlb, and addresses rows as .Rows - 1. Detail rows here get no code in column 5.
    ''' </summary>
    Public Sub ImportBudgetNodeCS(ByVal AXmlNode As XmlNode, ByVal Alevel As Integer, ByVal lx As Short)
        Dim nd As XmlNode
        Dim xh As String
        Dim i As Integer
        With FXMQD.GridM
            For i = 0 To AXmlNode.ChildNodes.Count - 1
                nd = AXmlNode.ChildNodes(i)
                .AddItem("", True)
                .Cell(.Rows - 1, 1).Tag = ""
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = Alevel
                .Cell(.Rows - 1, 10).Tag = "True"
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                xh = nd.Attributes("Xh").Value
                If xh = "" Then
                    .Cell(.Rows - 1, 3).Text = "*"
                Else
                    .Cell(.Rows - 1, 3).Text = xh
                End If
                .Cell(.Rows - 1, 6).Text = nd.Attributes("Mc").Value

                Select Case nd.Name
                    Case "CsxmBt"
                        If nd.ChildNodes.Count > 0 Then
                            ImportBudgetNodeCS(nd, Alevel + 1, lx)
                        End If
                    Case "CsxmMx"
                        .Cell(.Rows - 1, 7).Text = nd.Attributes("Xmtz").Value
                        .Cell(.Rows - 1, 20).Text = nd.Attributes("Bz").Value
                        .Cell(.Rows - 1, 10).Text = nd.Attributes("Dw").Value
                        .Cell(.Rows - 1, 12).Text = nd.Attributes("Sl").Value
                End Select
            Next i
        End With
    End Sub
    ''' <summary>
    ''' Appends category 5: a level-2 title row tagged 5, then one level-3 row per Qtxm child. Each
    ''' row's column 21 tag is "5" followed by the child's Xmlb, or by ten times it for detail rows.
    ''' </summary>
    Public Sub QTqd()
        With FXMQD.GridM
            Const lsbh As Integer = 3
            nd = xmldoc.DocumentElement.SelectSingleNode("Gcxx").SelectSingleNode("Gclqdhzb")
            YNCX = False
            YNsrdeh = False
            cxjsing = True
            nd = xmldoc.DocumentElement.SelectSingleNode("Gcxx").SelectSingleNode("Gclqdhzb")
            .AddItem("", True)
            .Cell(.Rows - 1, 1).Tag = ""
            .Cell(.Rows - 1, 21).Tag = 5
            .Cell(.Rows - 1, 2).Tag = .Rows
            .Cell(.Rows - 1, 5).Tag = 2
            .Cell(.Rows - 1, 10).Tag = "True"
            .Cell(.Rows - 1, 20).Tag = 1
            .Cell(.Rows - 1, 22).Tag = 1
            Dim lxx As Short
            nd1 = FindNodeByXmlb(nd, CStr(5), "Xmlb")
            If nd1 Is Nothing Then xh = "" Else xh = nd1.Attributes("Xh").Value
            If xh = "" Then
                .Cell(.Rows - 1, 3).Text = "*"
            Else
                .Cell(.Rows - 1, 3).Text = xh
            End If
            If nd1 IsNot Nothing Then .Cell(.Rows - 1, 6).Text = nd1.Attributes("Mc").Value
            nd2 = xmldoc.DocumentElement.SelectSingleNode("Gcxx").SelectSingleNode("Qtxm")
            For j = 0 To nd2.ChildNodes.Count - 1
                nd3 = nd2.ChildNodes(j)
                .AddItem("", True)
                .Cell(.Rows - 1, 1).Tag = ""
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = lsbh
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
                        ' "5" joined with Xmlb: an Xmlb of "1" gives the tag "51" and lxx 51. A
                        ' non-numeric or overflowing result makes CShort throw.
                        lxx = CShort("5" & nd3.Attributes("Xmlb").Value)
                        .Cell(.Rows - 1, 21).Tag = "5" & nd3.Attributes("Xmlb").Value
                        If nd3.ChildNodes.Count > 0 Then
                            ' The recursion runs before the extra row below, so that row is
                            ' appended after the heading and all of its descendants.
                            ImportBudgetNodeQT(nd3, lsbh + 1, i)
                        Else
                            .Cell(.Rows - 1, 12).Text = "1"
                        End If
                        ' Only headings whose Xmlb is exactly "3" copy Je into column 15.
                        If nd3.Attributes("Xmlb").Value = "3" Then
                            .Cell(.Rows - 1, 15).Text = nd3.Attributes("Je").Value
                        End If
                        ' For the 51 heading, one more row is appended with a fixed caption and
                        ' fixed column-38 text at level 4. It gets no column 21 tag.
                        If lxx = 51 Then
                            .AddItem("", True)
                            .Cell(.Rows - 1, 6).Text = "计算式"
                            .Cell(.Rows - 1, 38).Text = "YZSFBHJ┆2┊┊"
                            .Cell(.Rows - 1, 5).Tag = lsbh + 1
                        End If
                    Case "QtxmMx"
                        .Cell(.Rows - 1, 12).Text = "1"
                        ' The detail tag is "5" followed by ten times the numeric Xmlb, so "2"
                        ' gives "520".
                        .Cell(.Rows - 1, 21).Tag = "5" & Val(nd3.Attributes("Xmlb").Value) * 10

                End Select
            Next j
            XMQDJLS()
            Jllevel()
            LockFXMQD_GridM()
            YNCX = True
            YNsrdeh = True
            cxjsing = False
        End With
    End Sub
    ''' <summary>
    ''' Appends every child at level Alevel without filtering by lx. Headings recurse one level
    ''' deeper and get a quantity of "1" only when they have no children. Details always get a
    ''' quantity of "1".
    ''' </summary>
    Public Sub ImportBudgetNodeQT(ByVal AXmlNode As XmlNode, ByVal Alevel As Integer, ByVal lx As Short)
        Dim nd As XmlNode
        Dim i As Integer
        With FXMQD.GridM
            For i = 0 To AXmlNode.ChildNodes.Count - 1
                nd = AXmlNode.ChildNodes(i)
                .AddItem("", True)
                .Cell(.Rows - 1, 1).Tag = ""
                .Cell(.Rows - 1, 2).Tag = .Rows
                .Cell(.Rows - 1, 5).Tag = Alevel
                .Cell(.Rows - 1, 10).Tag = "True"
                .Cell(.Rows - 1, 20).Tag = 1
                .Cell(.Rows - 1, 22).Tag = 1
                Dim llx As Short
                ' Rows for elements with any other name keep only the tags set above.
                Select Case nd.Name
                    Case "QtxmBt"
                        xh = nd.Attributes("Xh").Value
                        If xh = "" Then
                            .Cell(.Rows - 1, 3).Text = "*"
                        Else
                            .Cell(.Rows - 1, 3).Text = xh
                        End If
                        .Cell(.Rows - 1, 6).Text = nd.Attributes("Mc").Value
                        .Cell(.Rows - 1, 21).Tag = "5" & nd.Attributes("Xmlb").Value
                        If nd.ChildNodes.Count > 0 Then
                            ImportBudgetNodeQT(nd, Alevel + 1, lx)
                        Else
                            .Cell(.Rows - 1, 12).Text = "1"
                        End If
                    Case "QtxmMx"
                        xh = nd.Attributes("Xh").Value
                        If xh = "" Then
                            .Cell(.Rows - 1, 3).Text = "*"
                        Else
                            .Cell(.Rows - 1, 3).Text = xh
                        End If
                        .Cell(.Rows - 1, 6).Text = nd.Attributes("Mc").Value

                        .Cell(.Rows - 1, 20).Text = nd.Attributes("Bz").Value
                        .Cell(.Rows - 1, 10).Text = nd.Attributes("Dw").Value
                        .Cell(.Rows - 1, 12).Text = "1"
                        ' Ten times Val(Xmlb) follows "5": an Xmlb of "2.1" gives 21, so both the
                        ' tag and llx become 521.
                        .Cell(.Rows - 1, 21).Tag = "5" & Val(nd.Attributes("Xmlb").Value) * 10
                        llx = CShort("5" & Val(nd.Attributes("Xmlb").Value) * 10)
                        ' Here the extra fixed row comes directly after this detail row, one level
                        ' deeper than it.
                        If llx = 521 Then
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
    ''' Returns the trimmed text read back from a SecurityElement built around it, so construction
    ''' throws for text that class rejects.
    ''' </summary>
    Public Function GETTEXT(ByVal TEXT As String)
        Dim ttes As New System.Security.SecurityElement("a", TEXT.Trim)
        Return ttes.Text
    End Function
    ''' <summary>
    ''' Rebuilds FJRG.Grid1 from the Lxgz children with one locked row each. A non-empty Lb marks a
    ''' group row, which keeps Lb in column 2's tag. Any other row is an item row with columns 3 to
    ''' 6 filled from Xhgg, Dw, Dj and Bz. Lb is read first, so every child must carry it.
    ''' </summary>
    Public Sub jrg()
        nd = xmldoc.DocumentElement.SelectSingleNode("Gcxx").SelectSingleNode("Lxgz")
        With FJRG.Grid1
            ' Leaves only row 0, so earlier content is dropped before appending.
            .Rows = 1
            For j = 0 To nd.ChildNodes.Count - 1
                .AddItem("", True)
                If nd.ChildNodes(j).Attributes("Lb").Value <> "" Then
                    .Cell(.Rows - 1, 1).Text = nd.ChildNodes(j).Attributes("Xh").Value
                    .Cell(.Rows - 1, 2).Text = nd.ChildNodes(j).Attributes("Mc").Value
                    .Cell(.Rows - 1, 2).Tag = nd.ChildNodes(j).Attributes("Lb").Value
                    .Cell(.Rows - 1, 3).Tag = "1"
                    .Row(.Rows - 1).Locked = True
                Else
                    .Cell(.Rows - 1, 1).Text = nd.ChildNodes(j).Attributes("Xh").Value
                    .Cell(.Rows - 1, 2).Text = nd.ChildNodes(j).Attributes("Mc").Value
                    .Cell(.Rows - 1, 3).Text = nd.ChildNodes(j).Attributes("Xhgg").Value
                    .Cell(.Rows - 1, 4).Text = nd.ChildNodes(j).Attributes("Dw").Value
                    .Cell(.Rows - 1, 5).Text = nd.ChildNodes(j).Attributes("Dj").Value
                    .Cell(.Rows - 1, 6).Text = nd.ChildNodes(j).Attributes("Bz").Value
                    .Cell(.Rows - 1, 2).Tag = ""
                    .Cell(.Rows - 1, 3).Tag = "1"
                    .Row(.Rows - 1).Locked = True
                End If
            Next j
        End With
    End Sub
    ''' <summary>
    ''' Returns the first child whose attribute equals Type, and Nothing when none matches; callers
    ''' then leave the title row without a number or name. Every child must carry the attribute, or
    ''' reading Value throws.
    ''' </summary>
    Public Function FindNodeByXmlb(ByVal ParentNode As XmlNode, ByVal Type As String, ByVal Attribute As String) As XmlNode
        Dim nd As XmlNode = Nothing
        Dim i As Integer
        For i = 0 To ParentNode.ChildNodes.Count - 1
            nd = ParentNode.ChildNodes(i)
            ' This is a string comparison, so "1" and "01" do not match.
            If nd.Attributes(Attribute).Value = Type Then
                Return nd
            End If
        Next i
        Return Nothing
    End Function
End Class
