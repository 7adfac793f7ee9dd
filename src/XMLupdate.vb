' Migrates a saved project XML file, whose path is in lj, through successive format versions. Each
' A… method reloads the shared xmldoc from lj, edits nodes, writes the new number into 文件保存说明/软件版本
' and saves back to lj, so the steps chain through the file on disk and must run in ascending
' order. Steps that reshape row data use Grid1 as a workspace: each R element is decoded with Lglp
' into a grid row, columns are moved or inserted, and each row is rejoined with "|" and passed
' through Safer before being appended again. lj must be set before any step runs.
Imports System.Xml

Public Class XMLupdate
    '升级XML文件
    Public lj As String
    ''' <summary>
    ''' Shared by every step. Each step calls Load, which replaces whatever an earlier step left in
    ''' memory.
    ''' </summary>
    Dim xmldoc As New XmlDocument
    ''' <summary>
    ''' Working section node. Steps set it either to 一般模式 or to the element named by the text of
    ''' 工作类型, and the later row loops read from it.
    ''' </summary>
    Public nd As XmlNode = Nothing
    Dim ndx As XmlNode = Nothing
    ''' <summary>
    ''' Encoded text of the current row element, before Lglp turns it into pipe-separated fields.
    ''' </summary>
    Dim ZJSJ As String
    Dim elem As XmlElement
    ''' <summary>
    ''' Row under construction: the grid cells of one row joined with "|".
    ''' </summary>
    Dim strzj As String
    Dim STRSJ As String
    Dim strcl As String
    Dim strjx As String
    Dim strh As String
    Dim rgdjsj As String
    Public Sub New()

        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
        ' Loads the old row layout so the columns match pre-235 data. A234to235 reloads it anyway,
        ' because that step later switches the grid to ZCT.FLX.
        Grid1.OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\ZCT0.FLX")
        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub

    ''' <summary>
    ''' Runs only the 234→235 step, then closes the form.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        A234to235()
        Me.Close()
        Dispose()
    End Sub

    Public Sub A231TO232()
        '升级XML标准文件231到232
        Try

            Dim ndx As XmlNode
            Dim bb As Boolean = False
            Dim elemSH As XmlElement
            xmldoc.Load(lj)
            xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("软件版本").InnerText = "232"
            nd = xmldoc.DocumentElement.SelectSingleNode("一般模式")
            xmldoc.DocumentElement.SelectSingleNode("一般模式").SelectSingleNode("软件设置").SelectSingleNode("列显示设置").InnerText = "True|False|True|false|True|True"
            ndx = xmldoc.DocumentElement.SelectSingleNode("一般模式").SelectSingleNode("插件集")
            ' Scans the existing plugins so 造价审核 is added at most once.
            For i = 0 To ndx.ChildNodes.Count - 1
                If ndx.ChildNodes.Item(i).Name = "造价审核" Then
                    bb = True
                End If
            Next
            If bb = False Then
                elemSH = xmldoc.CreateElement("造价审核")
                ndx.InsertAfter(elemSH, ndx.LastChild)
            End If

            Dim f As FlexCell.Grid
            '读入价格库构成
            f = Grid1
            f.AutoRedraw = False


            '清空表格的内容
            f.Refresh()
            ' Keeping only the header row makes AddItem fill data rows from row 1, so grid row i
            ' corresponds to child i-1.
            f.Rows = 1
            '读入项目清单
            For i = 1 To nd.SelectSingleNode("项目清单").ChildNodes.Count
                ZJSJ = nd.SelectSingleNode("项目清单").ChildNodes(i - 1).InnerText.ToString()
                ' Turning the pipes into tabs lets AddItem split one record across consecutive
                ' cells.
                f.AddItem(Replace(Lglp(ZJSJ, SoKEY), "|", vbTab), False)
            Next

            ' Remaps each row. A non-blank column 15 overwrites column 3, column 14 moves to 15
            ' and is cleared, and commas in column 26 become ┆ with ┊┊ appended, e.g. "a,b"
            ' becomes "a┆b┊┊".
            For i = 1 To f.Rows - 1
                If f.Cell(i, 15).Text <> "" Then f.Cell(i, 3).Text = f.Cell(i, 15).Text '3
                f.Cell(i, 15).Text = f.Cell(i, 14).Text '15
                f.Cell(i, 14).Text = "" '14
                f.Cell(i, 26).Text = Replace(f.Cell(i, 26).Text, ",", "┆") & "┊┊"
            Next i
            ' RemoveAll on an element also drops its attributes, so the rebuilt rows carry no
            ' attributes.
            nd.SelectSingleNode("项目清单").RemoveAll()
            ' Joins columns 1 to Cols-1 with "|". Empty cells keep their position, e.g. "x", "",
            ' "y" gives "x||y".
            For i = 1 To f.Rows - 1
                For j = 1 To f.Cols - 1
                    If j = 1 Then

                        strzj = f.Cell(i, j).Text


                    Else

                        strzj = strzj & "|" & f.Cell(i, j).Text


                    End If
                Next j


                ' Rows are renamed R1..Rn by grid position, whatever the original element names
                ' were.
                elem = xmldoc.CreateElement("R" & i)
                elem.InnerText = Safer(strzj, SoKEY)
                nd.SelectSingleNode("项目清单").AppendChild(elem)


            Next i
            ' Reuses the grid for 基础单价. Resetting Rows drops the 项目清单 rows first.
            f.Rows = 1
            For i = 1 To nd.SelectSingleNode("基础单价").ChildNodes.Count
                ZJSJ = nd.SelectSingleNode("基础单价").ChildNodes(i - 1).InnerText.ToString()
                f.AddItem(Replace(Lglp(ZJSJ, SoKEY), "|", vbTab), False)
            Next

            For i = 1 To f.Rows - 1
                If f.Cell(i, 15).Text <> "" Then f.Cell(i, 3).Text = f.Cell(i, 15).Text
                f.Cell(i, 15).Text = f.Cell(i, 14).Text
                f.Cell(i, 14).Text = ""
                f.Cell(i, 26).Text = Replace(f.Cell(i, 26).Text, ",", "┆") & "┊┊"
            Next i
            nd.SelectSingleNode("基础单价").RemoveAll()
            For i = 1 To f.Rows - 1
                For j = 1 To f.Cols - 1
                    If j = 1 Then

                        strzj = f.Cell(i, j).Text


                    Else

                        strzj = strzj & "|" & f.Cell(i, j).Text


                    End If
                Next j


                elem = xmldoc.CreateElement("R" & i)
                elem.InnerText = Safer(strzj, SoKEY)
                nd.SelectSingleNode("基础单价").AppendChild(elem)


            Next i


            ' Saves only after both sections are rebuilt. An exception before this point leaves
            ' the file on disk untouched and only shows the message.
            xmldoc.Save(lj)
            '****实现表格的刷新
            f.AutoRedraw = True
            f.Refresh()
            f = Nothing

        Catch ex As Exception

            MsgBox(ex.ToString())

        End Try

    End Sub
    Public Sub A234to235()
        '升级XML标准格式从234到235
        On Error Resume Next

        Dim bb As String = ""
        Dim mu As Short
        ' Resets the layout, since an earlier run of this method may have left ZCT.FLX loaded.
        Grid1.OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\ZCT0.FLX")
        xmldoc.Load(lj)
        ' Picks the section by the text stored in 工作类型. For example, if it reads 一般模式, that child
        ' of the root is used.
        nd = xmldoc.DocumentElement.SelectSingleNode(xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("工作类型").InnerText)
        '加入硬件设置
        elem = xmldoc.CreateElement("硬件信息")
        elem.InnerText = "12345"
        xmldoc.DocumentElement.SelectSingleNode("文件保存说明").AppendChild(elem)

        '读入价格库构成
        Dim f As FlexCell.Grid
        f = Grid1
        f.AutoRedraw = False

        '清空表格的内容
        f.Refresh()
        f.Rows = 1
        '读入项目清单
        For i = 1 To nd.SelectSingleNode("项目清单").ChildNodes.Count
            ZJSJ = nd.SelectSingleNode("项目清单").ChildNodes(i - 1).InnerText.ToString()
            f.AddItem(Replace(Lglp(ZJSJ, SoKEY), "|", vbTab), False)
            ' Inside column 26, every "6>" becomes "12>".
            f.Cell(i, 26).Text = f.Cell(i, 26).Text.Replace("6>", "12>")
            f.Cell(i, 1).Tag = nd.SelectSingleNode("项目清单").ChildNodes(i - 1).Attributes("GUID").Value
            f.Cell(i, 2).Tag = nd.SelectSingleNode("项目清单").ChildNodes(i - 1).Attributes("Expand").Value
            f.Cell(i, 3).Tag = nd.SelectSingleNode("项目清单").ChildNodes(i - 1).Attributes("QDTX").Value
        Next

        ' Inserts 8 columns in total. Each call shifts every column at or after its index, e.g.
        ' old column 5 ends at 10 and old column 7 at 15.
        f.InsertCol(2, 1)
        f.InsertCol(4, 1)
        f.InsertCol(7, 3)
        f.InsertCol(11, 1)
        f.InsertCol(13, 2)

        nd.SelectSingleNode("项目清单").RemoveAll()
        For i = 1 To f.Rows - 1
            f.Cell(i, 1).Text = ""
            f.Cell(i, 2).Tag = f.Cell(i, 33).Text
            f.Cell(i, 33).Text = ""

            f.Cell(i, 22).Text = ""
            f.Cell(i, 15).Tag = f.Cell(i, 35).Text
            f.Cell(i, 35).Text = ""

            f.Cell(i, 6).Tag = f.Cell(i, 37).Text
            f.Cell(i, 37).Text = ""

            f.Cell(i, 34).Tag = f.Cell(i, 36).Text
            f.Cell(i, 36).Text = ""

            f.Cell(i, 33).Text = f.Cell(i, 38).Text
            f.Cell(i, 38).Text = f.Cell(i, 34).Text
            f.Cell(i, 34).Text = f.Cell(i, 41).Text
            For j = 1 To f.Cols - 1
                If j = 1 Then
                    strzj = f.Cell(i, j).Text
                Else
                    strzj = strzj & "|" & f.Cell(i, j).Text
                End If
            Next j
            elem = xmldoc.CreateElement("R" & i)
            elem.InnerText = Safer(strzj, SoKEY)
            ' Mark and HPrice are created empty. The other attributes come from the Tags set
            ' above.
            elem.SetAttribute("Expand", f.Cell(i, 3).Tag)
            elem.SetAttribute("QDTX", f.Cell(i, 5).Tag)
            elem.SetAttribute("GUID", f.Cell(i, 1).Tag)
            elem.SetAttribute("ROWID", f.Cell(i, 2).Tag)
            elem.SetAttribute("LINK", f.Cell(i, 15).Tag)
            elem.SetAttribute("Mark", "")
            elem.SetAttribute("Level", f.Cell(i, 6).Tag)
            elem.SetAttribute("SLYY", f.Cell(i, 34).Tag)
            elem.SetAttribute("HPrice", "")
            nd.SelectSingleNode("项目清单").AppendChild(elem)
        Next i
        ' Grid1 is the same object as f, so the 基础单价 pass uses the ZCT.FLX layout.
        Grid1.OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\ZCT.FLX")

        f.Rows = 1
        For i = 1 To nd.SelectSingleNode("基础单价").ChildNodes.Count
            ZJSJ = nd.SelectSingleNode("基础单价").ChildNodes(i - 1).InnerText.ToString()
            f.AddItem(Replace(Lglp(ZJSJ, SoKEY), "|", vbTab), False)
            f.Cell(i, 3).Tag = f.Cell(i, 25).Text

        Next

        ' Same column shift as for 项目清单, so the moves below use the same column numbers.
        f.InsertCol(2, 1)
        f.InsertCol(4, 1)
        f.InsertCol(7, 3)
        f.InsertCol(11, 1)
        f.InsertCol(13, 2)


        nd.SelectSingleNode("基础单价").RemoveAll()
        For i = 1 To f.Rows - 1
            f.Cell(i, 1).Text = ""
            f.Cell(i, 2).Tag = f.Cell(i, 33).Text
            f.Cell(i, 33).Text = ""

            f.Cell(i, 22).Text = ""
            f.Cell(i, 15).Tag = f.Cell(i, 35).Text
            f.Cell(i, 35).Text = ""

            f.Cell(i, 6).Tag = f.Cell(i, 37).Text
            f.Cell(i, 37).Text = ""

            f.Cell(i, 34).Tag = f.Cell(i, 36).Text
            f.Cell(i, 36).Text = ""

            f.Cell(i, 33).Text = f.Cell(i, 38).Text
            f.Cell(i, 38).Text = f.Cell(i, 34).Text
            f.Cell(i, 34).Text = f.Cell(i, 41).Text
            For j = 1 To f.Cols - 1
                If j = 1 Then
                    strzj = f.Cell(i, j).Text
                Else
                    strzj = strzj & "|" & f.Cell(i, j).Text
                End If
            Next j
            ' 基础单价 rows get only GUID, ROWID, LINK, Level and SLYY, not the 项目清单 extras.
            elem = xmldoc.CreateElement("R" & i)
            elem.InnerText = Safer(strzj, SoKEY)
            elem.SetAttribute("GUID", f.Cell(i, 1).Tag)
            elem.SetAttribute("ROWID", f.Cell(i, 2).Tag)
            elem.SetAttribute("LINK", f.Cell(i, 15).Tag)
            elem.SetAttribute("Level", f.Cell(i, 6).Tag)
            elem.SetAttribute("SLYY", f.Cell(i, 34).Tag)
            nd.SelectSingleNode("基础单价").AppendChild(elem)
        Next i

        xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("软件版本").InnerText = "235"


        xmldoc.Save(lj)
        '****实现表格的刷新
        f.AutoRedraw = True
        f.Refresh()
        f = Nothing
    End Sub
    ''' <summary>
    ''' Adds empty AreaID, ZBVersion and PGuid and PType=1 to 软件版本, and resets the matching global
    ''' values. Every 项目清单 row gets empty Origin, PType and Lock attributes.
    ''' </summary>
    Public Sub A236to237()
        '升级到237版XML格式文件
        On Error Resume Next
        Dim nd As XmlNode
        Dim attr As XmlAttribute
        xmldoc.Load(lj)
        nd = xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("软件版本")
        attr = xmldoc.CreateAttribute("AreaID")
        attr.InnerText = ""
        ' Appending an attribute whose name already exists replaces the existing one, so rerunning
        ' this step creates no duplicates.
        nd.Attributes.Append(attr)
        ZT_AreaID = ""
        attr = xmldoc.CreateAttribute("PType")
        attr.InnerText = "1"
        nd.Attributes.Append(attr)
        ZT_PType = CByte(1)

        attr = xmldoc.CreateAttribute("ZBVersion")
        attr.InnerText = ""
        nd.Attributes.Append(attr)
        ZT_ZBVersion = ""

        attr = xmldoc.CreateAttribute("PGuid")
        attr.InnerText = ""
        nd.Attributes.Append(attr)
        ZT_PGuid = ""

        Dim Node1 As XmlNode
        Dim Node2 As XmlNode
        Dim i As Integer


        ' Uses 一般模式 directly rather than the section named by 工作类型.
        Node1 = xmldoc.DocumentElement.SelectSingleNode("一般模式").SelectSingleNode("项目清单")

        For i = 1 To Node1.ChildNodes.Count
            Node2 = Node1.ChildNodes.Item(i - 1)
            attr = xmldoc.CreateAttribute("Origin")
            attr.InnerText = ""
            Node2.Attributes.Append(attr)

            attr = xmldoc.CreateAttribute("PType")
            attr.InnerText = ""
            Node2.Attributes.Append(attr)

            attr = xmldoc.CreateAttribute("Lock")
            attr.InnerText = ""
            Node2.Attributes.Append(attr)
        Next

        xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("软件版本").InnerText = "237"
        xmldoc.Save(lj)
    End Sub
    Public Sub A237to238()
        '升级237版到238版XML格式文件，因为增加计算公式，所以要改列显示属性
        On Error Resume Next
        Dim nd As XmlNode
        Dim n As Integer
        Dim attr As XmlAttribute
        Dim ndx As XmlNode
        xmldoc.Load(lj)

        nd = xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("软件版本")

        attr = xmldoc.CreateAttribute("QDMS")
        attr.InnerText = ""
        nd.Attributes.Append(attr)
        Mod_QDMS = ""
        nd = xmldoc.DocumentElement.SelectSingleNode(xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("工作类型").InnerText)
        ndx = nd.SelectSingleNode("软件设置").SelectSingleNode("列显示设置")
        ' Prepending a flag shifts every existing flag one place right, e.g. "True|False" becomes
        ' "false|True|False".
        ndx.InnerText = "false|" & ndx.InnerText
        ndx = nd.SelectSingleNode("工程设置").SelectSingleNode("属性设置")
        Dim ab() As String
        Dim BB As String

        ' Inserts three empty fields after the second one, e.g. "a|b|c" becomes "a|b||||c", which
        ' splits as a, b, "", "", "", c. At least two fields are expected.
        ab = ndx.InnerText.Split("|"c)
        BB = ab(0) & "|" & ab(1)
        BB = BB & "|||"
        For n = 2 To ab.Length - 1
            BB = BB & "|" & ab(n)
        Next
        ndx.InnerText = BB


        xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("软件版本").InnerText = "238"
        xmldoc.Save(lj)
    End Sub
    Public Sub A238to239()
        '从238版升到239版，增加实物工程量和增加招标工程量
        On Error Resume Next
        xmldoc.Load(lj)
        Dim elem As XmlElement
        elem = xmldoc.CreateElement("招标参数")
        Dim nd As XmlNode
        nd = xmldoc.DocumentElement.SelectSingleNode("一般模式").SelectSingleNode("工程设置")
        ' Both new elements go after the current last child of 工程设置. If it has no children,
        ' InsertAfter with Nothing places the element first.
        nd.InsertAfter(elem, nd.LastChild)
        nd.SelectSingleNode("招标参数").InnerText = ""
        elem = xmldoc.CreateElement("招标说明")
        nd = xmldoc.DocumentElement.SelectSingleNode("一般模式").SelectSingleNode("工程设置")
        nd.InsertAfter(elem, nd.LastChild)
        nd.SelectSingleNode("招标说明").InnerText = ""
        xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("软件版本").InnerText = "239"
        xmldoc.Save(lj)
    End Sub
    ''' <summary>
    ''' Adds an empty YDJ attribute to every 材料库 row. There is no error handler here, so a missing
    ''' node raises to the caller.
    ''' </summary>
    Public Sub A239to240()

        '材料库增加预算单价
        xmldoc.Load(lj)
        Dim ND2 As XmlNode
        Dim ATT As XmlAttribute
        nd = xmldoc.DocumentElement.SelectSingleNode("一般模式").SelectSingleNode("价格库").SelectSingleNode("材料库")

        For i = 1 To nd.ChildNodes.Count
            ND2 = nd.ChildNodes(i - 1)
            ATT = xmldoc.CreateAttribute("YDJ")
            ATT.InnerText = ""
            ND2.Attributes.Append(ATT)
        Next i
        xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("软件版本").InnerText = "240"
        xmldoc.Save(lj)
    End Sub
    Public Sub A240to241()
        '从240版升级到241版
        Grid1.OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\材料库.FLX")
        xmldoc.Load(lj)
        Dim ATT As XmlAttribute
        Dim ND2 As XmlNode
        nd = xmldoc.DocumentElement.SelectSingleNode(xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("工作类型").InnerText)
        Dim f As FlexCell.Grid
        f = Grid1
        f.AutoRedraw = False
        f.Refresh()
        f.Rows = 1
        For i = 1 To nd.SelectSingleNode("价格库").SelectSingleNode("材料库").ChildNodes.Count
            ' Rows are looked up by the names R1..Rn rather than by position, so the names must
            ' run consecutively from R1.
            ZJSJ = nd.SelectSingleNode("价格库").SelectSingleNode("材料库").SelectSingleNode("R" & i).InnerText.ToString()
            f.AddItem(Replace(Lglp(ZJSJ, mGetString_SAVE()), "|", vbTab), False)
            ' Any row whose first cell is C0106 gets "kg" in column 4.
            If f.Cell(i, 1).Text = "C0106" Then f.Cell(i, 4).Text = "kg"
            f.Cell(i, 8).Tag = nd.SelectSingleNode("价格库").SelectSingleNode("材料库").SelectSingleNode("R" & i).Attributes("YDJ").Value
        Next
        '2013年4月12日，增加材料库的预算单价,因为材料库的控件里面增加了其他列，所以，需要一些空列在老版里，从9列开始有6个空列

        f.InsertCol(9, 6)

        nd.SelectSingleNode("价格库").SelectSingleNode("材料库").RemoveAll()
        Dim td2 As XmlNode
        td2 = nd.SelectSingleNode("价格库")
        '***删除第一层次的所有子节点的方法
        td2.SelectSingleNode("材料库").RemoveAll()
        strzj = ""
        For i = 1 To f.Rows - 1
            For j = 1 To f.Cols - 1
                If j = 1 Then
                    strzj = f.Cell(i, j).Text
                Else
                    strzj = strzj & "|" & f.Cell(i, j).Text
                End If


            Next j
            elem = xmldoc.CreateElement("R" & i)
            elem.SetAttribute("YDJ", f.Cell(i, 8).Tag)
            elem.InnerText = Safer(strzj, mGetString_SAVE())
            td2.SelectSingleNode("材料库").AppendChild(elem)


        Next i

        ' New tax-rule setting with text 营业税 and LOCK="0", appended at the end of 工程设置.
        elem = xmldoc.CreateElement("计税规则")
        elem.InnerText = "营业税"
        ATT = xmldoc.CreateAttribute("LOCK")
        ATT.InnerText = "0"
        elem.Attributes.Append(ATT)
        xmldoc.DocumentElement.SelectSingleNode("一般模式").SelectSingleNode("工程设置").AppendChild(elem)

        xmldoc.DocumentElement.SelectSingleNode("文件保存说明").SelectSingleNode("软件版本").InnerText = "241"
        xmldoc.Save(lj)
        f = Nothing
    End Sub

    ''' <summary>
    ''' Runs the steps from 231 up to 239 in order. Each step reloads the file the previous one
    ''' saved.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        A231TO232()
        A234to235()
        A236to237()
        A237to238()
        A238to239()
        Dispose()
    End Sub
End Class
