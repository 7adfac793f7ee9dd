''' <summary>
''' Exports the tender data held in the application's grids to an XML file in two passes. First, out
''' streams the document skeleton with XmlTextWriter: the header, the summary rows and the
''' labour-item section, with the Qdxm, Csxm and Qtxm sections left empty. Then adddata reloads the
''' file into the shared xmldoc and fills those three sections from the node tree over FXMQD.GridM,
''' saving after each one. The section fillers map each tree node back to a grid row as AbsIndex -
''' 1. zjfb and zjqd build one element into the shared field elem, which the caller must append
''' before any other builder reassigns it. PUBRCJID numbers the resource rows before export, and
''' GetBasicPrice reads those numbers back.
''' </summary>
Public Class hzajTender
    '创建操作XML的对象
    Public xmldoc As System.Xml.XmlDocument = New System.Xml.XmlDocument()
    ''' <summary>
    ''' nd holds the section node (Qdxm, Csxm or Qtxm) that the current filler appends its top-level
    ''' rows to.
    ''' </summary>
    Public nd, nd1, nd2, nd3, nd4 As System.Xml.XmlNode
    ''' <summary>
    ''' elem is the hand-off between the element builders and their callers: zjfb, zjqd, ExportDE,
    ''' ExportQdBasiclist, CSDE and CSBasiclist each overwrite it with a new element, so a caller
    ''' must append it before calling the next builder.
    ''' </summary>
    Private elem, elem1, elem2 As System.Xml.XmlElement
    ''' <summary>
    ''' Read once when the object is created, so later edits to the text box don't change where out
    ''' writes or where the fillers load and save.
    ''' </summary>
    Public XMLOUTPATH As String = Tenderfrm.TextBox1.Text
    Sub out()
        Dim Write As New System.Xml.XmlTextWriter(XMLOUTPATH, System.Text.Encoding.GetEncoding("UTF-8"))
        Try
        ' Prices must be computed before any output, since the values written below are read from
        ' the grids afterwards.
        CLCXJS.Jsdjhejzj() '计算单价合价
        CompelseBasic()
        ' Numbers the qualifying resource rows in their first-column Tags; GetBasicPrice returns
        ' these numbers.
        PUBRCJID()
        Write.Formatting = Xml.Formatting.Indented
        Write.WriteStartDocument()
        Write.WriteStartElement("JingJiBiao")
        Write.WriteAttributeString("Gcbh", "")
        ' Header values come from column 2 of the FrmMAIN.Grid8 row that GetPRowbyCode finds for
        ' each code.
        Write.WriteAttributeString("Gcmc", FrmMAIN.Grid8.Cell(GetPRowbyCode("GCMC"), 2).Text)
        Write.WriteAttributeString("Htbh", FrmMAIN.Grid8.Cell(GetPRowbyCode("HTBH"), 2).Text)
        Write.WriteAttributeString("Version", "1.0")

        Write.WriteStartElement("ZhaoBiaoXx")
        Write.WriteAttributeString("Zbr", FrmMAIN.Grid8.Cell(GetPRowbyCode("ZBRMC"), 2).Text)
        Write.WriteAttributeString("BzDw", FrmMAIN.Grid8.Cell(GetPRowbyCode("DWMC"), 2).Text)
        Write.WriteAttributeString("Bzr", FrmMAIN.Grid8.Cell(GetPRowbyCode("BZRY"), 2).Text)
        Write.WriteAttributeString("BzSj", FrmMAIN.Grid8.Cell(GetPRowbyCode("BZSJ"), 2).Text)
        Write.WriteEndElement()
        Dim jyxx As String
        Dim tmp As FlexCell.Grid
        tmp = FXMQD.GridM
        Write.WriteStartElement("Gcxx")
        Write.WriteStartElement("Gczjhzb")
        Write.WriteStartElement("GczjhzbMx")
        Write.WriteAttributeString("Xh", "1")
        Write.WriteAttributeString("Mc", FrmMAIN.Grid8.Cell(GetPRowbyCode("GCMC"), 2).Text)
        ' The cost summary always holds a single row numbered 1 with amount 0.
        Write.WriteAttributeString("Je", "0")
        Write.WriteAttributeString("Bz", "")
        Write.WriteAttributeString("Xmlb", "0")
        Write.WriteEndElement()
        Write.WriteEndElement()
        Write.WriteStartElement("Gclqdhzb")
        '取粗体，得出所有分部的集合
        For i = 1 To tmp.Rows - 1
            ' A section row is one whose column 21 Tag is one character long, and that character
            ' becomes its Xmlb; every row of GridM needs a Tag here, since ToString is called on
            ' it.
            If tmp.Cell(i, 21).Tag.ToString.Length = 1 Then
                Write.WriteStartElement("GclqdhzbMx")
                Write.WriteAttributeString("Xh", tmp.Cell(i, 3).Text)
                Write.WriteAttributeString("Mc", tmp.Cell(i, 6).Text)
                '20190406 土石方闲置量，剔出
                Write.WriteAttributeString("Je", "0")
                Write.WriteAttributeString("Xmlb", tmp.Cell(i, 21).Tag)
                Write.WriteEndElement()
            End If
        Next
        ' A fixed total row with number 6 and Xmlb 6 closes the list, whatever sections were found
        ' above.
        Write.WriteStartElement("GclqdhzbMx")
        Write.WriteAttributeString("Xh", "6")
        Write.WriteAttributeString("Mc", "合计")
        Write.WriteAttributeString("Je", "0")
        Write.WriteAttributeString("Xmlb", 6)
        Write.WriteEndElement()
        Write.WriteEndElement()
        '工程量清单再次循环
        Write.WriteStartElement("Qdxm")
        Write.WriteEndElement()

        Write.WriteStartElement("Csxm")
        Write.WriteEndElement()

        Write.WriteStartElement("Qtxm")

        Write.WriteEndElement()

        Write.WriteStartElement("Lxgz")
        '取粗体，得出所有分部的集合
        With FJRG.Grid1
            For i = 1 To .Rows - 1
                ' A row of FJRG.Grid1 with a non-empty column 2 Tag opens an LxgzBt group, and
                ' that Tag is written as Lb.
                If .Cell(i, 2).Tag <> "" Then
                    Write.WriteStartElement("LxgzBt")
                    Write.WriteAttributeString("Xh", .Cell(i, 1).Text)
                    Write.WriteAttributeString("Mc", .Cell(i, 2).Text)
                    Write.WriteAttributeString("Je", "0")
                    Write.WriteAttributeString("Lb", .Cell(i, 2).Tag)
                    '写粗体下的内容
                    For j = i + 1 To .Rows - 1
                        ' Detail rows are the rows directly below with an empty Tag and non-empty
                        ' text, and the first row failing that ends the group. Example: heading at
                        ' row 3, details at 4 and 5, new heading at 6, so rows 4 and 5 become
                        ' LxgzMx. The outer loop skips them later because their Tag is empty.
                        If Not (.Cell(j, 2).Tag = "" And .Cell(j, 2).Text <> "") Then
                            Exit For
                        End If
                        Write.WriteStartElement("LxgzMx")
                        Write.WriteAttributeString("Xh", .Cell(j, 1).Text)
                        Write.WriteAttributeString("Mc", .Cell(j, 2).Text)
                        Write.WriteAttributeString("Xhgg", .Cell(j, 3).Text)
                        Write.WriteAttributeString("Dw", .Cell(j, 4).Text)
                        Write.WriteAttributeString("Sl", "0")
                        Write.WriteAttributeString("Dj", .Cell(j, 5).DoubleValue)
                        Write.WriteAttributeString("Hj", "0")
                        Write.WriteAttributeString("Bz", .Cell(j, 6).Text)
                        Write.WriteEndElement()
                    Next
                    Write.WriteEndElement()
                End If

            Next
        End With
        Write.WriteEndElement()
        Write.WriteStartElement("Zbgycl")
        Write.WriteEndElement()

        Write.WriteStartElement("Zbgyss")
        Write.WriteEndElement()

        Write.WriteStartElement("Rcjhz")
        Write.WriteEndElement()

        ' Closes Gcxx, so Jyxx is written as a sibling of Gcxx under the root.
        Write.WriteEndElement()
        ' jyxx starts as Nothing; whatever DogcodeProcess leaves in it is written as DogNum.
        Dog.DogcodeProcess(4, jyxx)
        Write.WriteStartElement("Jyxx")
        Write.WriteAttributeString("SoftName", "示例软件有限公司")
        Write.WriteAttributeString("SoftNum", "11")
        Write.WriteAttributeString("MacAdress", "11")
        Write.WriteAttributeString("DogNum", jyxx)
        Write.WriteEndElement()
        tmp = Nothing
        Write.WriteEndElement()
        Write.Flush()
        Finally
            Write.Close()
        End Try

        ' Runs only after the writer is closed, because adddata loads the same file from disk.
        adddata()
        ' TextBox2 shows the file name and the text XMLDSX returns for this file checked against
        ' DZJK\hzaj.xsd.
        Tenderfrm.TextBox2.Text = "文件：" & XMLOUTPATH & vbCrLf & vbLf & vbCr & Module1.XMLCHECK.XMLDSX(XMLOUTPATH, Application.StartupPath & "\DZJK\hzaj.xsd")
        MsgBox("招标XML生成完成")
    End Sub
    '需计入软件的成本量加时间
    Sub PUBRCJID()
        ' One running counter spans all three grids, so the numbers are unique overall. Example:
        ' if 4 material rows qualify, the first qualifying concrete row gets 5. As a Short it
        ' overflows past 32767.
        Dim idx As Short
        idx = 1
        With FCLK.GRID1
            For i = 1 To .Rows - 1
                ' A material row qualifies if its usage is non-zero, its code is one of the listed
                ' C-codes, or it is marked as provisional material.
                If .Cell(i, GRID_COL("用量")).DoubleValue <> 0 Or .Cell(i, 1).Text = "C0030" Or .Cell(i, 1).Text = "C0031" Or .Cell(i, 1).Text = "C0100" Or .Cell(i, 1).Text = "C0101" Or .Cell(i, 1).Text = "C0102" Or .Cell(i, 1).Text = "C0103" Or .Cell(i, 1).Text = "C0104" Or .Cell(i, 1).Text = "C0105" Or .Cell(i, 1).Text = "C0106" Or .Cell(i, GRID_COL("暂定材料")).Text = "暂定价材料" Then
                    .Cell(i, 1).Tag = idx
                    idx = idx + 1
                End If
            Next
        End With
        With FHNTK.BG_HNT
            For i = 1 To .Rows - 1
                ' Concrete rows qualify on a non-zero column 15.
                If .Cell(i, 15).DoubleValue <> 0 Then
                    .Cell(i, 1).Tag = idx
                    idx = idx + 1
                End If
            Next
        End With
        With FJXK.GRID1
            For i = 1 To .Rows - 1
                ' Machine rows qualify on non-empty column 15 text or the code J0005 or J0000.
                If .Cell(i, 15).Text <> "" Or .Cell(i, 1).Text = "J0005" Or .Cell(i, 1).Text = "J0000" Then
                    .Cell(i, 1).Tag = idx
                    idx = idx + 1
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Each filler loads XMLOUTPATH and saves it back, so they must run in this order and only
    ''' after out has closed the file.
    ''' </summary>
    Public Sub adddata()
        ExportDBQD()
        CSXM()
        QTXM()
        xmldoc.Save(XMLOUTPATH)
    End Sub

    Public Sub ExportDBQD()
        Dim XMLnd As System.Xml.XmlNode
        Dim xh As Short
        Dim tmp As FlexCell.Grid
        tmp = FXMQD.GridM
        ' Loading replaces everything xmldoc held, so earlier fillers' work survives only through
        ' the saved file.
        xmldoc.Load(XMLOUTPATH)
        Dim whilebtie As Short
        nd = xmldoc.DocumentElement.SelectSingleNode("Gcxx").SelectSingleNode("Qdxm")
        ' Passes 1 to 3 are the bill sections; k1 is both the sign searched for and the Xmlb
        ' passed down to the builders.
        For k1 = 1 To 3
            whilebtie = GetPositionBySign(k1) '获取1标识号所在行
            ' Tree index equals grid row + 1, matching xh = AbsIndex - 1 below; for example, a
            ' sign on row 10 gives node 11.
            Dim fnode As Node = m_Root.FindNode(whilebtie + 1)
            Dim iLevel = fnode.Level
            For k = 1 To fnode.ChildrenCount
                Dim iNode As Node = fnode.Nodes.Item(k)
                '遍历他的子节点  编号
                If iNode Is Nothing Then
                    Continue For
                End If
                ' Only direct children are handled here; deeper nodes are reached through
                ' AddChildNode.
                If iNode.Level = (iLevel + 1) Then
                    xh = iNode.AbsIndex - 1
                    ' A row is exported if it is a heading (number in column 3, no quantity in
                    ' column 12) or GridQD accepts it; rows failing both are dropped along with
                    ' their whole subtree.
                    If (tmp.Cell(xh, 12).Text = "" And tmp.Cell(xh, 3).Text <> "") Or GridQD(xh) Then
                        If tmp.Cell(xh, 12).Text = "" And tmp.Cell(xh, 3).Text <> "" Then
                            zjfb(xh, k1)
                            ' Appended at once, before AddChildNode or ExportDE reassigns elem.
                            XMLnd = nd.AppendChild(elem)
                            If iNode.HasChildren Then
                                AddChildNode(XMLnd, iNode, (iLevel + 1), k1)
                            End If
                        Else
                            zjqd(xh, k1)
                            XMLnd = nd.AppendChild(elem)
                            ' Bill items with no child nodes get no Qdxdezj or Qdxrcjhl child.
                            If iNode.ChildrenCount > 0 Then
                                ExportDE(iNode, XMLnd, 0)
                                ExportQdBasiclist(iNode, XMLnd, xh)
                            End If
                        End If
                    End If
                End If
            Next
        Next
        xmldoc.Save(XMLOUTPATH)
        tmp = Nothing
    End Sub
    ''' <summary>
    ''' Recursive counterpart of the section loops. ALevel is the parent's level, so only nodes one
    ''' level deeper are exported at each call, and AXmlb carries the section through every depth.
    ''' </summary>
    Public Sub AddChildNode(ByVal AParentNode As System.Xml.XmlNode, ANode As Node, ByVal ALevel As Integer, ByVal AXmlb As Integer)
        Dim xh As Integer
        Dim x1 As Boolean = False
        Dim qdnode As System.Xml.XmlNode
        Dim descode As String
        Dim iPlei As Integer
        iPlei = ALevel + 1
        Dim i As Integer
        Dim tmp As FlexCell.Grid
        tmp = FXMQD.GridM
        For i = 1 To ANode.ChildrenCount
            Dim iNode As Node = ANode.Nodes.Item(i)
            '遍历他的子节点  编号
            If iNode Is Nothing Then
                Continue For
            End If
            If iNode.Level = iPlei Then
                xh = iNode.AbsIndex - 1
                If (tmp.Cell(xh, 12).Text = "" And tmp.Cell(xh, 3).Text <> "") Or GridQD(xh) Then
                    If tmp.Cell(xh, 12).Text = "" And tmp.Cell(xh, 3).Text <> "" Then
                        zjfb(xh, AXmlb)
                        qdnode = AParentNode.AppendChild(elem)
                        If iNode.HasChildren Then
                            Call AddChildNode(qdnode, iNode, iPlei, AXmlb)
                        End If
                    Else
                        zjqd(xh, AXmlb)
                        qdnode = AParentNode.AppendChild(elem)
                        ' Measure items (4) always get Csxdezj and Csxrcjhl, even without
                        ' children; other items (5) get no child elements, as in QTXM.
                        Select Case AXmlb
                            Case 1, 2, 3
                                If iNode.ChildrenCount > 0 Then
                                    ExportDE(iNode, qdnode, 0)
                                    ExportQdBasiclist(iNode, qdnode, xh)
                                End If
                            Case 4
                                CSDE(iNode, qdnode, 1)
                                CSBasiclist(iNode, qdnode, xh)
                        End Select
                    End If
                End If
            End If
        Next
        tmp = Nothing
    End Sub
    Public Function FindBasicformGrudTemp(ByVal AMGuid As String, ByVal ABGuid As String, ByVal ABCode As String, ByVal AGridTemp As FlexCell.Grid) As Integer
        ' Scans every row without stopping, so the last row matching all three columns wins.
        ' Example: matches at rows 2 and 5 return 5; no match returns -1.
        FindBasicformGrudTemp = -1
        Dim tmp = AGridTemp
        For i As Integer = 1 To tmp.Rows - 1
            If AMGuid = tmp.Cell(i, 1).Text And ABGuid = tmp.Cell(i, 2).Text And ABCode = tmp.Cell(i, 4).Text Then
                FindBasicformGrudTemp = i
            End If
        Next
        tmp = Nothing
    End Function
    ''' <summary>
    ''' 清单工日
    ''' </summary>
    Public Sub ExportQdBasiclist(ByVal AQdNode As Node, ByVal AQdXmlNode As System.Xml.XmlNode, ByVal row As Short)
        Dim tmp As New FlexCell.Grid
        Dim xh As Integer
        xh = AQdNode.AbsIndex - 1
        ' Only an empty Qdxrcjhl element is added under the bill node.
        elem = xmldoc.CreateElement("Qdxrcjhl")
        Dim QdXmlnode = AQdXmlNode.AppendChild(elem)
    End Sub
    Public Sub ExportDE(ByVal AQdNode As Node, ByVal AQdXmlNode As System.Xml.XmlNode, ByVal lx As Short)
        Dim AG As Boolean = False
        If lx = 0 Then
            ' lx 0 gives the bill form Qdxdezj; any other value gives Csxdezj.
            elem = xmldoc.CreateElement("Qdxdezj")
        Else
            elem = xmldoc.CreateElement("Csxdezj")
        End If
        Dim QdXmlnode = AQdXmlNode.AppendChild(elem)
    End Sub
    ''' <summary>
    ''' Builds the element for grid row r in elem without attaching it; the caller appends it. Xmlb
    ''' picks the kind: 1–3 give Qdmx, 4 gives CsxmMx, 5 gives QtxmMx.
    ''' </summary>
    Public Sub zjqd(ByVal r As Short, ByVal Xmlb As Integer)
        Dim tmp As FlexCell.Grid
        tmp = FXMQD.GridM
        Select Case Xmlb
            Case 1, 2, 3
                elem = xmldoc.CreateElement("Qdmx")
                elem.SetAttribute("Zjf", "0")
                elem.SetAttribute("Rgf", "0")
                elem.SetAttribute("Clf", "0")
                elem.SetAttribute("Jxf", "0")
                elem.SetAttribute("Csf", "0")
                elem.SetAttribute("Jjf", "0")
                elem.SetAttribute("Lr", "0")
                elem.SetAttribute("Lrfl", "0")
                elem.SetAttribute("Sj", "0")
                elem.SetAttribute("Sjfl", "0")
                elem.SetAttribute("Clbc", "0")
                elem.SetAttribute("Rgbc", "0")
                elem.SetAttribute("Bc", "0")
                elem.SetAttribute("Csfl", "0")
                elem.SetAttribute("Jjfl", "0")
                elem.SetAttribute("Azdj", "0")
                elem.SetAttribute("Azhj", "0")
                elem.SetAttribute("Sbdj", "0")
                elem.SetAttribute("Sbhj", "0")
                elem.SetAttribute("Zyjstk", tmp.Cell(r, 19).Text)
                elem.SetAttribute("Xmlb", Xmlb)
            Case 4
                elem = xmldoc.CreateElement("CsxmMx")
                elem.SetAttribute("Xmlb", 0)
                elem.SetAttribute("Zjf", "0")
                elem.SetAttribute("Rgf", "0")
                elem.SetAttribute("Clf", "0")
                elem.SetAttribute("Jxf", "0")
                elem.SetAttribute("Lr", "0")
                elem.SetAttribute("Lrfl", "0")
                elem.SetAttribute("Jsjc", "0")
                elem.SetAttribute("Fl", "0")
                elem.SetAttribute("Cslb", "0")
            Case 5
                elem = xmldoc.CreateElement("QtxmMx")
                ' Only a column 21 Tag of exactly "53" carries the column 17 amount; any other Tag
                ' writes 0.
                If tmp.Cell(r, 21).Tag = "53" Then
                    elem.SetAttribute("Je", tmp.Cell(r, 17).Text)
                Else
                    elem.SetAttribute("Je", "0")
                End If
                ' Takes the last two Tag characters and divides by 10, so Tag "53" gives 5.3.
                elem.SetAttribute("Xmlb", (Val(Right(tmp.Cell(r, 21).Tag, 2)) / 10))
        End Select
        ' The next two Selects add attributes shared by several kinds; Mc, Xh, Dw and Bz below go
        ' on every kind.
        Select Case Xmlb
            Case 1, 2, 3, 4
                elem.SetAttribute("Xmbm", tmp.Cell(r, 5).Text)
                elem.SetAttribute("Xmtz", tmp.Cell(r, 7).Text)
                elem.SetAttribute("Sl", tmp.Cell(r, 12).Text)
                elem.SetAttribute("Zhdj", "0")
                elem.SetAttribute("Zhhj", "0")
        End Select
        Select Case Xmlb
            Case 1, 2, 3, 4, 5
                elem.SetAttribute("Djzh", "")
        End Select
        elem.SetAttribute("Mc", Getwz(tmp.Cell(r, 6).Text))
        elem.SetAttribute("Xh", tmp.Cell(r, 3).Text)
        elem.SetAttribute("Dw", tmp.Cell(r, 10).Text)
        elem.SetAttribute("Bz", tmp.Cell(r, 20).Text)
        tmp = Nothing
    End Sub
    ''' <summary>
    ''' Heading counterpart of zjqd, leaving the new heading element in elem for the caller to
    ''' append.
    ''' </summary>
    Public Sub zjfb(ByVal FB As Short, ByVal Xmlb As Integer)
        Dim tmp As FlexCell.Grid
        tmp = FXMQD.GridM
        Select Case Xmlb
            Case 1, 2, 3
                elem = xmldoc.CreateElement("QdBt")
                elem.SetAttribute("Xh", Getwz(tmp.Cell(FB, 3).Text))
                elem.SetAttribute("Xmbm", "")
                elem.SetAttribute("Mc", Getwz(tmp.Cell(FB, 6).Text))
                elem.SetAttribute("Hj", "0")
                elem.SetAttribute("Fbcch", "1")

                elem.SetAttribute("Xmlb", Xmlb)

            Case 4
                elem = xmldoc.CreateElement("CsxmBt")
                elem.SetAttribute("Xh", Getwz(tmp.Cell(FB, 3).Text))
                elem.SetAttribute("Mc", Getwz(tmp.Cell(FB, 6).Text))
                elem.SetAttribute("Je", tmp.Cell(FB, 17).Text)
                elem.SetAttribute("Zyjstk", tmp.Cell(FB, 19).Text)
                elem.SetAttribute("Bz", tmp.Cell(FB, 20).Text)

            Case 5
                elem = xmldoc.CreateElement("QtxmBt")
                elem.SetAttribute("Xh", Getwz(tmp.Cell(FB, 3).Text))
                elem.SetAttribute("Mc", Getwz(tmp.Cell(FB, 6).Text))
                If tmp.Cell(FB, 21).Tag = "53" Then
                    elem.SetAttribute("Je", tmp.Cell(FB, 17).Text)
                Else
                    elem.SetAttribute("Je", "0")
                End If
                elem.SetAttribute("Dw", tmp.Cell(FB, 10).Text)
                elem.SetAttribute("Bz", tmp.Cell(FB, 20).Text)
                ' Unlike zjqd, only the last Tag character is used, so Tag "53" gives "3".
                elem.SetAttribute("Xmlb", Right(tmp.Cell(FB, 21).Tag, 1))
                elem.SetAttribute("Djzh", "")

        End Select
        tmp = Nothing
    End Sub
    Public Sub CSXM()
        Dim XMLnd As System.Xml.XmlNode
        Dim xh As Short
        Dim tmp As FlexCell.Grid
        tmp = FXMQD.GridM
        xmldoc.Load(XMLOUTPATH)
        Dim whilebtie As Short
        nd = xmldoc.DocumentElement.SelectSingleNode("Gcxx").SelectSingleNode("Csxm")
        ' Measures come from the single section marked with sign 4.
        whilebtie = GetPositionBySign(4)
        Dim fnode As Node = m_Root.FindNode(whilebtie + 1)
        Dim iLevel = fnode.Level
        For k = 1 To fnode.ChildrenCount
            Dim iNode As Node = fnode.Nodes.Item(k)
            '遍历他的子节点  编号
            If iNode Is Nothing Then
                Continue For
            End If
            If iNode.Level = (iLevel + 1) Then
                xh = iNode.AbsIndex - 1
                If (tmp.Cell(xh, 12).Text = "" And tmp.Cell(xh, 3).Text <> "") Or GridQD(xh) Then
                    If tmp.Cell(xh, 12).Text = "" And tmp.Cell(xh, 3).Text <> "" Then
                        zjfb(xh, 4)
                        XMLnd = nd.AppendChild(elem)
                        If iNode.HasChildren Then
                            AddChildNode(XMLnd, iNode, (iLevel + 1), 4)
                        End If
                    Else
                        zjqd(xh, 4)
                        XMLnd = nd.AppendChild(elem)
                        ' Every measure item gets Csxdezj and Csxrcjhl children, whether or not it
                        ' has child nodes.
                        CSDE(iNode, XMLnd, 1)
                        CSBasiclist(iNode, XMLnd, xh)
                    End If
                End If
            End If
        Next
        xmldoc.Save(XMLOUTPATH)
        tmp = Nothing
    End Sub
    Public Sub CSBasiclist(ByVal AQdNode As Node, ByVal AQdXmlNode As System.Xml.XmlNode, ByVal row As Short)
        Dim tmp As New FlexCell.Grid
        Dim xh As Integer
        xh = AQdNode.AbsIndex - 1
        elem = xmldoc.CreateElement("Csxrcjhl")
        Dim QdXmlnode = AQdXmlNode.AppendChild(elem)
    End Sub
    ''' <summary>
    ''' Creates Csxdezj whatever lx is, and appends it empty under AQdXmlNode.
    ''' </summary>
    Public Sub CSDE(ByVal AQdNode As Node, ByVal AQdXmlNode As System.Xml.XmlNode, ByVal lx As Short)
        Dim x As Boolean = False
        elem = xmldoc.CreateElement("Csxdezj")
        Dim QdXmlnode = AQdXmlNode.AppendChild(elem)
    End Sub
    Public Sub QTXM()
        Dim XMLnd As System.Xml.XmlNode
        Dim xh As Short
        Dim tmp As FlexCell.Grid
        tmp = FXMQD.GridM
        xmldoc.Load(XMLOUTPATH)
        Dim whilebtie As Short
        nd = xmldoc.DocumentElement.SelectSingleNode("Gcxx").SelectSingleNode("Qtxm")
        Dim lx As Short
        lx = 5
        whilebtie = GetPositionBySign(lx)
        Dim fnode As Node = m_Root.FindNode(whilebtie + 1)
        Dim iLevel = fnode.Level
        For k = 1 To fnode.ChildrenCount
            Dim iNode As Node = fnode.Nodes.Item(k)
            If iNode Is Nothing Then
                Continue For
            End If
            If iNode.Level = (iLevel + 1) Then
                xh = iNode.AbsIndex - 1
                If (tmp.Cell(xh, 12).Text = "" And tmp.Cell(xh, 3).Text <> "") Or GridQD(xh) Then
                    ' At this top level the heading test is a non-empty column 21 Tag instead of
                    ' the column 12/3 test; AddChildNode still applies the column 12/3 test at
                    ' deeper levels.
                    If tmp.Cell(xh, 21).Tag <> "" Then
                        zjfb(xh, lx)
                        XMLnd = nd.AppendChild(elem)
                        If iNode.HasChildren Then
                            AddChildNode(XMLnd, iNode, (iLevel + 1), lx)
                        End If
                    Else
                        zjqd(xh, lx)
                        XMLnd = nd.AppendChild(elem)
                    End If
                End If
            End If
        Next
        xmldoc.Save(XMLOUTPATH)
        tmp = Nothing
    End Sub
#Region "获取子目单价，人材机含量"
    ''' <summary>
    ''' 获取 单价，人工费，材料费，机械费
    ''' </summary>
    Public Function GetBasicPrice(ByVal Acode As String) As String
        ' DM.gljfl classifies the code: 10–29 and 50 search the material grid, 30–39 the machine
        ' grid, and 40–41 BG_HNT.
        Select Case DM.gljfl(Acode)
            Case 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20,
            21, 22, 23, 24, 25, 26, 27, 28, 29, 50
                With FCLK.GRID1
                    For i As Integer = 1 To .Rows - 1
                        If .Cell(i, 1).Text = Acode Then
                            ' Returns "Tag,price" from the first matching row; for example, Tag 7
                            ' with price 12.5 gives "7,12.5". Tag is the number PUBRCJID set,
                            ' empty if that row wasn't numbered. An unmatched code or any other
                            ' class returns Nothing.
                            Return .Cell(i, 1).Tag & "," & .Cell(i, 5).Text
                        End If
                    Next
                End With
            Case 30, 31, 32, 33, 34, 35, 36, 37, 38, 39
                With FJXK.GRID1
                    For i As Integer = 1 To .Rows - 1
                        If .Cell(i, 1).Text = Acode Then
                            Return .Cell(i, 1).Tag & "," & .Cell(i, 5).Text
                        End If
                    Next
                End With
            Case 40, 41
                With FHNTK.BG_HNT
                    For i As Integer = 1 To .Rows - 1
                        If .Cell(i, 1).Text = Acode Then
                            Return .Cell(i, 1).Tag & "," & .Cell(i, 9).Text
                        End If
                    Next
                End With
        End Select
    End Function
#End Region
#Region "处理文件中包含特殊字符的写入问题"
    ''' <summary>
    ''' Returns Text as given, typed Object, and the escaped copy in sss is not returned.
    ''' XmlDocument escapes attribute characters when the file is saved.
    ''' </summary>
    Function Getwz(ByVal Text As String) As Object
        Dim sss As String = System.Security.SecurityElement.Escape(Text)
        Getwz = Text
    End Function
#End Region
End Class
