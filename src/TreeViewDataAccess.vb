''' <summary>
''' 从XML文件装入树（定额章节、工料机、混凝土砂浆、清单指引）。文件格式：
''' &lt;TreeViewData&gt;&lt;Nodes&gt;&lt;TreeNodeData&gt;&lt;Text&gt;…&lt;/Text&gt;[&lt;Tag&gt;…&lt;/Tag&gt;&lt;ImageIndex&gt;…&lt;/ImageIndex&gt;
''' &lt;SelectedImageIndex&gt;…&lt;/SelectedImageIndex&gt;&lt;Checked&gt;true&lt;/Checked&gt;&lt;Expanded&gt;true&lt;/Expanded&gt;]&lt;Nodes&gt;子节点…&lt;/Nodes&gt;
''' &lt;/TreeNodeData&gt;…&lt;/Nodes&gt;&lt;/TreeViewData&gt;。节点文字原样装入，调用者按文字解析。
''' </summary>
Public Class TreeViewDataAccess

    ''' <summary>
    ''' 清空树后装入文件中的节点；文件不存在时树留空。
    ''' </summary>
    Public Shared Sub LoadTreeViewData(ByVal treeView As TreeView, ByVal path As String)
        treeView.Nodes.Clear()
        If Not IO.File.Exists(path) Then Exit Sub
        Dim xmldoc As New Xml.XmlDocument
        xmldoc.Load(path)
        treeView.BeginUpdate()
        Try
            JZJD(treeView.Nodes, xmldoc.DocumentElement.SelectSingleNode("Nodes"))
        Finally
            treeView.EndUpdate()
        End Try
    End Sub

    Private Shared Sub JZJD(ByVal jds As TreeNodeCollection, ByVal xn As Xml.XmlNode)
        If xn Is Nothing Then Exit Sub
        Dim tn As TreeNode
        Dim zx As Xml.XmlNode
        For Each x As Xml.XmlNode In xn.SelectNodes("TreeNodeData")
            zx = x.SelectSingleNode("Text")
            tn = jds.Add(If(zx Is Nothing, "", zx.InnerText))
            zx = x.SelectSingleNode("Tag")
            If zx IsNot Nothing Then tn.Tag = zx.InnerText
            zx = x.SelectSingleNode("ImageIndex")
            If zx IsNot Nothing Then tn.ImageIndex = CInt(zx.InnerText)
            zx = x.SelectSingleNode("SelectedImageIndex")
            If zx IsNot Nothing Then tn.SelectedImageIndex = CInt(zx.InnerText)
            zx = x.SelectSingleNode("Checked")
            If zx IsNot Nothing Then tn.Checked = (zx.InnerText = "true")
            JZJD(tn.Nodes, x.SelectSingleNode("Nodes"))
            zx = x.SelectSingleNode("Expanded")
            If zx IsNot Nothing AndAlso zx.InnerText = "true" Then tn.Expand()
        Next
    End Sub
End Class
