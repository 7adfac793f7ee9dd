' Loads a tender bill file into Grid1 and a bid pricing file into Grid2, compares them cell by
' cell, and writes tender values back into the project's main bill grid. Both files pass through
' LoadTenderFile, which reads the shared xmldoc and fills three sections in a fixed order. The
' diff, the navigation and the write-back all match rows by index, so row i in Grid1 must mean the
' same bill item as row i in Grid2. A diff run tags differing cells and their column-0 marker with
' "1". The next-difference button and the write-back then read those tags.
Imports System.Xml
Imports FlexCell

Public Class ANCHECK
    ''' <summary>
    ''' Shared by both loads; each Load replaces its content, so it only ever holds the file loaded
    ''' last.
    ''' </summary>
    Public xmldoc As New XmlDocument
    ''' <summary>
    ''' These fields are passed ByVal into LoadTenderFile, so the section readers reassign only
    ''' their local copies and the fields keep their values.
    ''' </summary>
    Public nd, nd1, nd2, nd3, nd4 As XmlNode
    Public zbwjlj As String
    ''' <summary>
    ''' Row where the next-difference search resumes; it wraps back to 1 after passing the last row
    ''' of Grid2.
    ''' </summary>
    Private rc As Short = 1
    ''' <summary>
    ''' The joining in ToolStripButton6_Click and the Split in row must use this same character.
    ''' </summary>
    Private Const DivChar As Char = ChrW(31)
    Public Sub New()

        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
        ' Both grids open the same template, so their column layouts match and the diff can
        ' compare columns by index.
        Grid1.OpenFile(Application.StartupPath + "\FLEXGRID\" + "DEAF\" + "安吉清单.flx")
        Grid2.OpenFile(Application.StartupPath + "\FLEXGRID\" + "DEAF\" + "安吉清单.flx")
        ' Both splitters are set from SplitContainer2's height, which gives the bottom panel about
        ' 50 pixels.
        SplitContainer2.SplitterDistance = SplitContainer2.Height - 50
        SplitContainer3.SplitterDistance = SplitContainer2.Height - 50

    End Sub

    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        Dim anjic As New OpenFileDialog()
        anjic.Title = "选择招标清单导入路径"
        anjic.Filter = "浙江水利(*.ajzb)|*.ajzb|all files(*.*)|*.*"
        anjic.DefaultExt = "ajzb"
        If anjic.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim xzzbwj As String = anjic.FileName
            ' The tender file always goes to Grid1, which the diff treats as the reference side.
            LoadTenderFile(xzzbwj, Me.Grid1, nd, nd1)
        End If

    End Sub
    ''' <summary>
    ''' Resetting Rows to 1 keeps only the header row, so a reload replaces earlier data. The
    ''' sections are then appended in the order bill, measures, others.
    ''' </summary>
    Public Sub LoadTenderFile(ByVal ATenderFile As String, ByVal AGrid As Grid, ByVal ALoadNode As System.Xml.XmlNode, _
      ByVal ASubNode As System.Xml.XmlNode)
        With AGrid
            .AutoRedraw = False
            .Rows = 1

            ' With no resolver, Load does not fetch external DTDs or entities that the file refers
            ' to.
            xmldoc.XmlResolver = Nothing
            xmldoc.Load(ATenderFile)
            FBqd(AGrid, ALoadNode, ASubNode)
            CSqd(AGrid, ALoadNode, ASubNode)
            QTqd(AGrid, ALoadNode, ASubNode)
            .AutoRedraw = True
            .Refresh()
            ' Locking stops manual edits, so the grid text stays exactly as loaded from the file.
            .Locked = True
        End With
    End Sub
    ''' <summary>
    ''' Columns filled: 1 Xh, 2 Xmbm, 3 Mc, 4 Xmtz, 5 Dw, 6 Sl, 7 Zyjstk, 8 Bz. A missing Gcxx/Qdxm
    ''' element, or a missing attribute, makes the indexer return Nothing and the read throws.
    ''' </summary>
    Public Sub FBqd(ByVal AGrid As Grid, ByVal ALoadNode As System.Xml.XmlNode, _
       ByVal ASubNode As System.Xml.XmlNode)
        With AGrid
            ALoadNode = xmldoc.DocumentElement.SelectSingleNode("Gcxx").SelectSingleNode("Qdxm")
            For j = 0 To ALoadNode.ChildNodes.Count - 1
                ASubNode = ALoadNode.ChildNodes(j)
                ' The row is added before the node type is checked, so a heading's row comes
                ' before its children (pre-order). A node of any other name still gets a row with
                ' only columns 1 to 3.
                .AddItem("", True)
                .Cell(.Rows - 1, 1).Text = ASubNode.Attributes("Xh").Value
                .Cell(.Rows - 1, 2).Text = ASubNode.Attributes("Xmbm").Value
                .Cell(.Rows - 1, 3).Text = ASubNode.Attributes("Mc").Value
                Select Case ASubNode.Name
                    Case "QdBt"
                        If (ASubNode.ChildNodes.Count > 0) Then
                            ImportBudgetNode(ASubNode, AGrid)
                        End If  '一条父节点
                    Case "Qdmx"
                        .Cell(.Rows - 1, 4).Text = ASubNode.Attributes("Xmtz").Value
                        .Cell(.Rows - 1, 8).Text = ASubNode.Attributes("Bz").Value
                        .Cell(.Rows - 1, 5).Text = ASubNode.Attributes("Dw").Value
                        .Cell(.Rows - 1, 6).Text = ASubNode.Attributes("Sl").Value
                        .Cell(.Rows - 1, 7).Text = ASubNode.Attributes("Zyjstk").Value
                End Select
            Next
        End With
    End Sub
    ''' <summary>
    ''' Recurses through nested QdBt headings to any depth, using the same column mapping as FBqd.
    ''' </summary>
    Public Sub ImportBudgetNode(ByVal AXmlNode As XmlNode, ByVal AGrid As Grid)
        Dim i As Integer
        Dim tmpNode As XmlNode
        With AGrid
            For i = 0 To AXmlNode.ChildNodes.Count - 1
                tmpNode = AXmlNode.ChildNodes(i)
                .AddItem("", True)
                .Cell(.Rows - 1, 1).Text = tmpNode.Attributes("Xh").Value
                .Cell(.Rows - 1, 2).Text = tmpNode.Attributes("Xmbm").Value
                .Cell(.Rows - 1, 3).Text = tmpNode.Attributes("Mc").Value
                Select Case tmpNode.Name
                    Case "QdBt"
                        If (tmpNode.ChildNodes.Count > 0) Then
                            ImportBudgetNode(tmpNode, AGrid)
                        End If  '一条父节点
                    Case "Qdmx"
                        .Cell(.Rows - 1, 4).Text = tmpNode.Attributes("Xmtz").Value
                        .Cell(.Rows - 1, 8).Text = tmpNode.Attributes("Bz").Value
                        .Cell(.Rows - 1, 5).Text = tmpNode.Attributes("Dw").Value
                        .Cell(.Rows - 1, 6).Text = tmpNode.Attributes("Sl").Value
                        .Cell(.Rows - 1, 7).Text = tmpNode.Attributes("Zyjstk").Value
                End Select

            Next
        End With
    End Sub
    ''' <summary>
    ''' In the measures section only detail rows (CsxmMx) carry Xmbm. Column 7 is never filled here.
    ''' </summary>
    Public Sub CSqd(ByVal AGrid As Grid, ByVal ALoadNode As System.Xml.XmlNode, _
      ByVal ASubNode As System.Xml.XmlNode)
        With AGrid
            ALoadNode = xmldoc.DocumentElement.SelectSingleNode("Gcxx").SelectSingleNode("Csxm")
            For j = 0 To ALoadNode.ChildNodes.Count - 1
                ASubNode = ALoadNode.ChildNodes(j)
                .AddItem("", True)
                .Cell(.Rows - 1, 1).Text = ASubNode.Attributes("Xh").Value
                .Cell(.Rows - 1, 3).Text = ASubNode.Attributes("Mc").Value
                Select Case ASubNode.Name
                    Case "CsxmBt"
                        If (ASubNode.ChildNodes.Count > 0) Then
                            ImportBudgetNodeCS(ASubNode, AGrid)
                        End If  '一条父节点
                    Case "CsxmMx"
                        .Cell(.Rows - 1, 2).Text = ASubNode.Attributes("Xmbm").Value
                        .Cell(.Rows - 1, 4).Text = ASubNode.Attributes("Xmtz").Value
                        .Cell(.Rows - 1, 8).Text = ASubNode.Attributes("Bz").Value
                        .Cell(.Rows - 1, 5).Text = ASubNode.Attributes("Dw").Value
                        .Cell(.Rows - 1, 6).Text = ASubNode.Attributes("Sl").Value
                End Select
            Next
        End With
    End Sub
    ''' <summary>
    ''' Mirrors CSqd for nested CsxmBt headings, recursing to any depth.
    ''' </summary>
    Public Sub ImportBudgetNodeCS(ByVal AXmlNode As XmlNode, ByVal AGrid As Grid)
        Dim i As Integer
        Dim tmpNode As XmlNode
        With AGrid
            For i = 0 To AXmlNode.ChildNodes.Count - 1
                tmpNode = AXmlNode.ChildNodes(i)
                .AddItem("", True)
                .Cell(.Rows - 1, 1).Text = tmpNode.Attributes("Xh").Value
                .Cell(.Rows - 1, 3).Text = tmpNode.Attributes("Mc").Value
                Select Case tmpNode.Name
                    Case "CsxmBt"
                        If (tmpNode.ChildNodes.Count > 0) Then
                            ImportBudgetNodeCS(tmpNode, AGrid)
                        End If  '一条父节点
                    Case "CsxmMx"
                        .Cell(.Rows - 1, 2).Text = tmpNode.Attributes("Xmbm").Value
                        .Cell(.Rows - 1, 4).Text = tmpNode.Attributes("Xmtz").Value
                        .Cell(.Rows - 1, 8).Text = tmpNode.Attributes("Bz").Value
                        .Cell(.Rows - 1, 5).Text = tmpNode.Attributes("Dw").Value
                        .Cell(.Rows - 1, 6).Text = tmpNode.Attributes("Sl").Value
                End Select
            Next
        End With
    End Sub
    Public Sub QTqd(ByVal AGrid As Grid, ByVal ALoadNode As System.Xml.XmlNode, _
     ByVal ASubNode As System.Xml.XmlNode)
        With AGrid
            ' Bz and Dw are read for every top-level node, headings included. Quantity is fixed at
            ' "1" for details and for headings with no children.
            ALoadNode = xmldoc.DocumentElement.SelectSingleNode("Gcxx").SelectSingleNode("Qtxm")
            For j = 0 To ALoadNode.ChildNodes.Count - 1
                ASubNode = ALoadNode.ChildNodes(j)
                .AddItem("", True)
                .Cell(.Rows - 1, 1).Text = ASubNode.Attributes("Xh").Value
                .Cell(.Rows - 1, 3).Text = ASubNode.Attributes("Mc").Value
                .Cell(.Rows - 1, 8).Text = ASubNode.Attributes("Bz").Value
                .Cell(.Rows - 1, 5).Text = ASubNode.Attributes("Dw").Value
                Select Case ASubNode.Name
                    Case "QtxmBt"
                        If (ASubNode.ChildNodes.Count > 0) Then
                            ImportBudgetNodeQT(ASubNode, AGrid)
                        Else
                            .Cell(.Rows - 1, 6).Text = "1"
                        End If  '一条父节点
                    Case "QtxmMx"
                        .Cell(.Rows - 1, 6).Text = "1"
                End Select

            Next
        End With
    End Sub
    Public Sub ImportBudgetNodeQT(ByVal AXmlNode As XmlNode, ByVal AGrid As Grid)
        Dim i As Integer
        Dim tmpNode As XmlNode
        With AGrid
            For i = 0 To AXmlNode.ChildNodes.Count - 1
                tmpNode = AXmlNode.ChildNodes(i)
                .AddItem("", True)
                ' Unlike the other importers, the row is added before the name check. A child of
                ' any other name is left as an empty row.
                Select Case tmpNode.Name
                    Case "QtxmBt"
                        .Cell(.Rows - 1, 1).Text = tmpNode.Attributes("Xh").Value
                        .Cell(.Rows - 1, 3).Text = tmpNode.Attributes("Mc").Value
                        If (tmpNode.ChildNodes.Count > 0) Then
                            ImportBudgetNodeQT(tmpNode, AGrid)
                        Else
                            .Cell(.Rows - 1, 6).Text = "1"
                        End If  '一条父节点
                    Case "QtxmMx"
                        .Cell(.Rows - 1, 1).Text = tmpNode.Attributes("Xh").Value
                        .Cell(.Rows - 1, 3).Text = tmpNode.Attributes("Mc").Value
                        .Cell(.Rows - 1, 8).Text = tmpNode.Attributes("Bz").Value
                        .Cell(.Rows - 1, 5).Text = tmpNode.Attributes("Dw").Value
                        .Cell(.Rows - 1, 6).Text = "1"
                End Select

            Next
        End With
    End Sub

    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        Dim tbtd As New OpenFileDialog()
        tbtd.Title = "选择投标组价导入路径"
        tbtd.Filter = "浙江水利(*.ajtb)|*.ajtb|all files(*.*)|*.*"
        tbtd.DefaultExt = "ajtb"
        If tbtd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim xztbwj As String = tbtd.FileName
            LoadTenderFile(xztbwj, Me.Grid2, nd3, nd4)
        End If
    End Sub

    ''' <summary>
    ''' Only a cell marked by the diff shows its bid text and the matching tender text side by side.
    ''' Grid1's active cell was already moved to the same position by Grid2_SelChange.
    ''' </summary>
    Private Sub Grid2_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Grid2.Click
        If Me.Grid2.ActiveCell.Tag = "1" Then

            Me.TextBox2.Text = Me.Grid2.ActiveCell.Text
            Me.TextBox1.Text = Me.Grid1.ActiveCell.Text
        End If
    End Sub

    ''' <summary>
    ''' Scrolls Grid1 with Grid2 and selects the same cell there when Grid1 has that row. Focus then
    ''' returns to Grid2 so that navigation keeps acting on it.
    ''' </summary>
    Private Sub Grid2_SelChange(ByVal Sender As Object, ByVal e As FlexCell.Grid.SelChangeEventArgs) Handles Grid2.SelChange
        Me.Grid1.TopRow = Me.Grid2.TopRow
        If Me.Grid2.ActiveCell.Row < Me.Grid1.Rows Then
            Me.Grid1.Cell(Me.Grid2.ActiveCell.Row, Me.Grid2.ActiveCell.Col).SetFocus()
        End If
        Grid2.ActiveCell.SetFocus()

    End Sub

    Private Sub ToolStripButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
        '执行对比，
        Dim k As Short
        k = 0
        ' Clears marks left by the previous run. Column 0 only ever gets a tag, so only columns 1
        ' and up need their colour and weight reset.
        With Me.Grid2
            For i = 1 To .Rows - 1
                For j = 0 To .Cols - 1
                    If .Cell(i, j).Tag = "1" Then
                        .Cell(i, j).Tag = ""
                        If j > 0 Then
                            .Cell(i, j).ForeColor = .ForeColor
                            .Cell(i, j).FontBold = False
                        End If
                    End If
                Next
            Next
        End With
        With Me.Grid1
            ' Example: Grid1 with 10 rows and Grid2 with 12 compares rows 1 to 9 only. Column 0 is
            ' skipped in the comparison.
            For i = 1 To Math.Min(.Rows, Me.Grid2.Rows) - 1
                For j = 1 To .Cols - 1

                    ' Leading and trailing spaces and line breaks are ignored. Only rows present
                    ' in both grids are compared.
                    If .Cell(i, j).Text.Trim.Replace(Chr(10), "").Replace(vbCr, "") <> Me.Grid2.Cell(i, j).Text.Trim.Replace(Chr(10), "").Replace(vbCr, "") Then
                        Me.Grid2.Cell(i, j).ForeColor = Color.OrangeRed
                        Me.Grid2.Cell(i, j).Tag = "1"
                        Me.Grid2.Cell(i, 0).Tag = "1"
                        Me.Grid2.Cell(i, j).FontBold = True
                        ' k counts differing cells, not rows, so one row with three differences
                        ' adds 3.
                        k = k + 1
                    End If
                Next
            Next
        End With
        MsgBox("完成清单对比，发现" & k & "处和招标有差异！")

    End Sub

    Private Sub ToolStripButton6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton6.Click
        Dim jggj1 As String
        Dim jggj2 As String
        ' These global flags are switched off during the write-back and restored afterwards. If
        ' row throws, they stay switched off.
        Module2FHCX.YNCX = False
        YNsrdeh = False
        cxjsing = True
        SFTODBC = False
        With Me.Grid2
            For i = 1 To Math.Min(.Rows, Me.Grid1.Rows) - 1
                If .Cell(i, 0).Tag = "1" Then
                    ' The bid row's eight columns are joined with no separator. This must match
                    ' the same joining of GridM's columns in row.
                    jggj2 = .Cell(i, 1).Text & .Cell(i, 2).Text & .Cell(i, 3).Text & .Cell(i, 4).Text & .Cell(i, 5).Text & .Cell(i, 6).Text & .Cell(i, 7).Text & .Cell(i, 8).Text
                    ' This value is joined with DivChar so row can split it into 8 parts. DivChar is
                    ' a control character that text loaded from XML cannot contain.
                    jggj1 = Me.Grid1.Cell(i, 1).Text & DivChar & Me.Grid1.Cell(i, 2).Text & DivChar & Me.Grid1.Cell(i, 3).Text & DivChar & Me.Grid1.Cell(i, 4).Text & DivChar & Me.Grid1.Cell(i, 5).Text & DivChar & Me.Grid1.Cell(i, 6).Text & DivChar & Me.Grid1.Cell(i, 7).Text & DivChar & Me.Grid1.Cell(i, 8).Text
                    row(jggj2, jggj1)
                End If
            Next
        End With

        Module2FHCX.YNCX = True
        YNsrdeh = True
        cxjsing = False
        SFTODBC = True
        MsgBox("刷新完成，请保存工程再次导出组价文件，再进入检查页面。")
    End Sub
    ''' <summary>
    ''' Finds the first GridM row whose columns 3, 5, 6, 7, 10, 12, 19 and 20, joined, equal old. It
    ''' overwrites them in that order with the eight tender values, mapping grid column 1 to 3, 2 to
    ''' 5, and so on up to 8 to 20. If no row matches, nothing changes. Only the first match is
    ''' updated.
    ''' </summary>
    Sub row(ByVal old As String, ByVal newsj As String)
        Dim sjarr() As String
        Dim s As String
        ' newsj always has seven separators, so sjarr always has exactly eight elements.
        sjarr = newsj.Split(DivChar)
        With FXMQD.GridM
            For k = 1 To .Rows - 1
                s = .Cell(k, 3).Text & .Cell(k, 5).Text & .Cell(k, 6).Text & .Cell(k, 7).Text & .Cell(k, 10).Text & .Cell(k, 12).Text & .Cell(k, 19).Text & .Cell(k, 20).Text
                If s = old Then
                    .Cell(k, 3).Text = sjarr(0)
                    .Cell(k, 5).Text = sjarr(1)
                    .Cell(k, 6).Text = sjarr(2)
                    .Cell(k, 7).Text = sjarr(3)
                    .Cell(k, 10).Text = sjarr(4)
                    .Cell(k, 12).Text = sjarr(5)
                    .Cell(k, 19).Text = sjarr(6)
                    .Cell(k, 20).Text = sjarr(7)
                    Exit For
                End If
            Next
        End With

    End Sub

    ''' <summary>
    ''' Example: with 6 rows, rc at 4 and marks on rows 2 and 5, this click stops at row 5 and sets
    ''' rc to 6. The next click wraps to row 1 and stops at row 2.
    ''' </summary>
    Private Sub ToolStripButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton4.Click
        '查看下一处
        If rc > Grid2.Rows - 1 Then rc = 1
        For i = rc To Grid2.Rows - 1
            If Grid2.Cell(i, 0).Tag = "1" Then
                Grid2.Cell(i, 0).SetFocus()
                Grid2.TopRow = i
                rc = i + 1
                Exit For
            Else
                ' Reaching the last row with no mark resets rc. That click moves nothing, and the
                ' next one restarts from row 1.
                If i = Grid2.Rows - 1 Then
                    rc = 1
                End If
            End If

        Next
    End Sub

End Class
