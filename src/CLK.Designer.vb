<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CLK
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CLK))
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("全部材料")
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("用到材料")
        Dim TreeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("主要材料")
        Dim TreeNode4 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("机械类材料")
        Dim TreeNode5 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("混凝土类材料")
        Dim TreeNode6 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("砂石料类材料")
        Dim TreeNode7 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("混凝土运输搅拌")
        Dim TreeNode8 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("预制构件类材料")
        Dim TreeNode9 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("材料查看", New System.Windows.Forms.TreeNode() {TreeNode1, TreeNode2, TreeNode3, TreeNode4, TreeNode5, TreeNode6, TreeNode7, TreeNode8})
        Dim TreeNode10 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("新增材料")
        Dim TreeNode11 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("反查该材料")
        Dim TreeNode12 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("统一单价浮动")
        Dim TreeNode13 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("恢复原来单价")
        Dim TreeNode14 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("操作", New System.Windows.Forms.TreeNode() {TreeNode10, TreeNode11, TreeNode12, TreeNode13})
        Dim TreeNode15 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("导入材料数据")
        Dim TreeNode16 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("导出材料数据")
        Dim TreeNode17 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("快速填充税率")
        Dim TreeNode18 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("税率设置0")
        Dim TreeNode19 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("增值税", New System.Windows.Forms.TreeNode() {TreeNode17, TreeNode18})
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.SplitContainer15 = New System.Windows.Forms.SplitContainer
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.GroupBox18 = New System.Windows.Forms.GroupBox
        Me.Button3 = New System.Windows.Forms.Button
        Me.BG_CL_YSJG = New FlexCell.Grid
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.CheckBox11 = New System.Windows.Forms.CheckBox
        Me.TextBox13 = New System.Windows.Forms.TextBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.TreeView4 = New System.Windows.Forms.TreeView
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.GroupBox27 = New System.Windows.Forms.GroupBox
        Me.Grid0 = New FlexCell.Grid
        Me.GRID1 = New FlexCell.Grid
        Me.ContextMenuStrip7 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem29 = New System.Windows.Forms.ToolStripMenuItem
        Me.取消引用ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem39 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripSeparator
        Me.DELCLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem
        Me.ZT_ZDPriebar = New System.Windows.Forms.ToolStripSeparator
        Me.ZT_SetZDPrieMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ZT_CacellZDPrieMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Panel1.SuspendLayout()
        Me.SplitContainer15.Panel1.SuspendLayout()
        Me.SplitContainer15.Panel2.SuspendLayout()
        Me.SplitContainer15.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox18.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox27.SuspendLayout()
        Me.ContextMenuStrip7.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.SplitContainer15)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(844, 561)
        Me.Panel1.TabIndex = 3
        '
        'SplitContainer15
        '
        Me.SplitContainer15.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer15.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer15.IsSplitterFixed = True
        Me.SplitContainer15.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer15.Name = "SplitContainer15"
        '
        'SplitContainer15.Panel1
        '
        Me.SplitContainer15.Panel1.Controls.Add(Me.GroupBox1)
        Me.SplitContainer15.Panel1.Controls.Add(Me.GroupBox18)
        Me.SplitContainer15.Panel1.Controls.Add(Me.GroupBox7)
        Me.SplitContainer15.Panel1.Controls.Add(Me.GroupBox2)
        '
        'SplitContainer15.Panel2
        '
        Me.SplitContainer15.Panel2.Controls.Add(Me.GroupBox27)
        Me.SplitContainer15.Size = New System.Drawing.Size(844, 561)
        Me.SplitContainer15.SplitterDistance = 200
        Me.SplitContainer15.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(0, 384)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 177)
        Me.GroupBox1.TabIndex = 38
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "快速除税"
        Me.GroupBox1.Visible = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(13, 48)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'GroupBox18
        '
        Me.GroupBox18.Controls.Add(Me.Button3)
        Me.GroupBox18.Controls.Add(Me.BG_CL_YSJG)
        Me.GroupBox18.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox18.Location = New System.Drawing.Point(0, 338)
        Me.GroupBox18.Name = "GroupBox18"
        Me.GroupBox18.Size = New System.Drawing.Size(200, 46)
        Me.GroupBox18.TabIndex = 1
        Me.GroupBox18.TabStop = False
        Me.GroupBox18.Text = "材料预算价计算系统"
        Me.GroupBox18.Visible = False
        '
        'Button3
        '
        Me.Button3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button3.Location = New System.Drawing.Point(121, 246)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(71, 29)
        Me.Button3.TabIndex = 1
        Me.Button3.Text = "确定"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'BG_CL_YSJG
        '
        Me.BG_CL_YSJG.CheckedImage = CType(resources.GetObject("BG_CL_YSJG.CheckedImage"), System.Drawing.Bitmap)
        Me.BG_CL_YSJG.DefaultFont = New System.Drawing.Font("宋体", 9.0!)
        Me.BG_CL_YSJG.Dock = System.Windows.Forms.DockStyle.Top
        Me.BG_CL_YSJG.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.BG_CL_YSJG.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BG_CL_YSJG.ImeMode = System.Windows.Forms.ImeMode.KatakanaHalf
        Me.BG_CL_YSJG.Location = New System.Drawing.Point(3, 17)
        Me.BG_CL_YSJG.Name = "BG_CL_YSJG"
        Me.BG_CL_YSJG.Size = New System.Drawing.Size(194, 221)
        Me.BG_CL_YSJG.TabIndex = 0
        Me.BG_CL_YSJG.UncheckedImage = CType(resources.GetObject("BG_CL_YSJG.UncheckedImage"), System.Drawing.Bitmap)
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Label22)
        Me.GroupBox7.Controls.Add(Me.CheckBox11)
        Me.GroupBox7.Controls.Add(Me.TextBox13)
        Me.GroupBox7.Controls.Add(Me.Label21)
        Me.GroupBox7.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox7.Location = New System.Drawing.Point(0, 270)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(200, 68)
        Me.GroupBox7.TabIndex = 10
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "其他设置"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(135, 50)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(11, 12)
        Me.Label22.TabIndex = 9
        Me.Label22.Text = "%"
        '
        'CheckBox11
        '
        Me.CheckBox11.AutoSize = True
        Me.CheckBox11.Location = New System.Drawing.Point(4, 20)
        Me.CheckBox11.Name = "CheckBox11"
        Me.CheckBox11.Size = New System.Drawing.Size(144, 16)
        Me.CheckBox11.TabIndex = 8
        Me.CheckBox11.Text = "启用材料预算价格计算"
        Me.CheckBox11.UseVisualStyleBackColor = True
        '
        'TextBox13
        '
        Me.TextBox13.ImeMode = System.Windows.Forms.ImeMode.KatakanaHalf
        Me.TextBox13.Location = New System.Drawing.Point(91, 46)
        Me.TextBox13.Name = "TextBox13"
        Me.TextBox13.Size = New System.Drawing.Size(38, 21)
        Me.TextBox13.TabIndex = 3
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(6, 49)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(89, 12)
        Me.Label21.TabIndex = 2
        Me.Label21.Text = "材料保管费率："
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.TreeView4)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(200, 270)
        Me.GroupBox2.TabIndex = 37
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "操作栏"
        '
        'TreeView4
        '
        Me.TreeView4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView4.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TreeView4.ImageIndex = 0
        Me.TreeView4.ImageList = Me.ImageList1
        Me.TreeView4.Location = New System.Drawing.Point(3, 17)
        Me.TreeView4.Name = "TreeView4"
        TreeNode1.ForeColor = System.Drawing.Color.Navy
        TreeNode1.ImageKey = "Folder-Closed.ico"
        TreeNode1.Name = "节点0"
        TreeNode1.SelectedImageKey = "accept.png"
        TreeNode1.StateImageKey = "(无)"
        TreeNode1.Text = "全部材料"
        TreeNode2.ForeColor = System.Drawing.Color.Navy
        TreeNode2.ImageKey = "Folder-Closed.ico"
        TreeNode2.Name = "节点7"
        TreeNode2.SelectedImageKey = "accept.png"
        TreeNode2.StateImageKey = "(无)"
        TreeNode2.Text = "用到材料"
        TreeNode3.ForeColor = System.Drawing.Color.Navy
        TreeNode3.ImageKey = "Folder-Closed.ico"
        TreeNode3.Name = "节点1"
        TreeNode3.SelectedImageKey = "accept.png"
        TreeNode3.StateImageKey = "(无)"
        TreeNode3.Text = "主要材料"
        TreeNode4.ForeColor = System.Drawing.Color.Navy
        TreeNode4.ImageKey = "Folder-Closed.ico"
        TreeNode4.Name = "节点2"
        TreeNode4.SelectedImageKey = "accept.png"
        TreeNode4.StateImageKey = "(无)"
        TreeNode4.Text = "机械类材料"
        TreeNode5.ForeColor = System.Drawing.Color.Navy
        TreeNode5.ImageKey = "Folder-Closed.ico"
        TreeNode5.Name = "节点3"
        TreeNode5.SelectedImageKey = "accept.png"
        TreeNode5.StateImageKey = "(无)"
        TreeNode5.Text = "混凝土类材料"
        TreeNode6.ForeColor = System.Drawing.Color.Navy
        TreeNode6.ImageKey = "Folder-Closed.ico"
        TreeNode6.Name = "节点4"
        TreeNode6.SelectedImageKey = "accept.png"
        TreeNode6.StateImageKey = "(无)"
        TreeNode6.Text = "砂石料类材料"
        TreeNode7.ForeColor = System.Drawing.Color.Navy
        TreeNode7.ImageKey = "Folder-Closed.ico"
        TreeNode7.Name = "节点5"
        TreeNode7.SelectedImageKey = "accept.png"
        TreeNode7.StateImageKey = "(无)"
        TreeNode7.Text = "混凝土运输搅拌"
        TreeNode8.ForeColor = System.Drawing.Color.Navy
        TreeNode8.ImageKey = "Folder-Closed.ico"
        TreeNode8.Name = "节点6"
        TreeNode8.SelectedImageKey = "accept.png"
        TreeNode8.StateImageKey = "(无)"
        TreeNode8.Text = "预制构件类材料"
        TreeNode9.ForeColor = System.Drawing.Color.Navy
        TreeNode9.ImageKey = "Folder-Closed.ico"
        TreeNode9.Name = "节点10"
        TreeNode9.Text = "材料查看"
        TreeNode10.ForeColor = System.Drawing.Color.Navy
        TreeNode10.ImageKey = "Fill-Right.ico"
        TreeNode10.Name = "节点12"
        TreeNode10.SelectedImageKey = "accept.png"
        TreeNode10.StateImageKey = "(无)"
        TreeNode10.Text = "新增材料"
        TreeNode11.ForeColor = System.Drawing.Color.Navy
        TreeNode11.ImageKey = "Fill-Right.ico"
        TreeNode11.Name = "节点13"
        TreeNode11.SelectedImageKey = "accept.png"
        TreeNode11.StateImageKey = "(无)"
        TreeNode11.Text = "反查该材料"
        TreeNode12.ForeColor = System.Drawing.Color.Navy
        TreeNode12.ImageIndex = 2
        TreeNode12.Name = "节点0"
        TreeNode12.SelectedImageKey = "accept.png"
        TreeNode12.Text = "统一单价浮动"
        TreeNode13.ForeColor = System.Drawing.Color.Navy
        TreeNode13.ImageIndex = 2
        TreeNode13.Name = "节点0"
        TreeNode13.SelectedImageKey = "accept.png"
        TreeNode13.Text = "恢复原来单价"
        TreeNode14.ForeColor = System.Drawing.Color.Navy
        TreeNode14.ImageKey = "Folder-Closed.ico"
        TreeNode14.Name = "节点11"
        TreeNode14.Text = "操作"
        TreeNode15.ForeColor = System.Drawing.Color.Navy
        TreeNode15.ImageKey = "Folder-Closed.ico"
        TreeNode15.Name = "节点0"
        TreeNode15.SelectedImageKey = "(默认值)"
        TreeNode15.Text = "导入材料数据"
        TreeNode16.ForeColor = System.Drawing.Color.Navy
        TreeNode16.ImageKey = "Folder-Closed.ico"
        TreeNode16.Name = "节点0"
        TreeNode16.Text = "导出材料数据"
        TreeNode17.Name = "节点1"
        TreeNode17.Text = "快速填充税率"
        TreeNode18.Name = "节点0"
        TreeNode18.Text = "税率设置0"
        TreeNode19.Name = "节点0"
        TreeNode19.Text = "增值税"
        Me.TreeView4.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode9, TreeNode14, TreeNode15, TreeNode16, TreeNode19})
        Me.TreeView4.SelectedImageIndex = 0
        Me.TreeView4.Size = New System.Drawing.Size(194, 250)
        Me.TreeView4.TabIndex = 36
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "folder.ico")
        Me.ImageList1.Images.SetKeyName(1, "Folder-Closed.ico")
        Me.ImageList1.Images.SetKeyName(2, "Fill-Right.ico")
        Me.ImageList1.Images.SetKeyName(3, "accept.png")
        Me.ImageList1.Images.SetKeyName(4, "4529.ico")
        '
        'GroupBox27
        '
        Me.GroupBox27.Controls.Add(Me.Grid0)
        Me.GroupBox27.Controls.Add(Me.GRID1)
        Me.GroupBox27.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox27.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox27.Name = "GroupBox27"
        Me.GroupBox27.Size = New System.Drawing.Size(640, 561)
        Me.GroupBox27.TabIndex = 3
        Me.GroupBox27.TabStop = False
        Me.GroupBox27.Text = "数据区"
        '
        'Grid0
        '
        Me.Grid0.CheckedImage = CType(resources.GetObject("Grid0.CheckedImage"), System.Drawing.Bitmap)
        Me.Grid0.DefaultFont = New System.Drawing.Font("宋体", 9.0!)
        Me.Grid0.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Grid0.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Grid0.Location = New System.Drawing.Point(61, 256)
        Me.Grid0.Name = "Grid0"
        Me.Grid0.Size = New System.Drawing.Size(280, 176)
        Me.Grid0.TabIndex = 3
        Me.Grid0.UncheckedImage = CType(resources.GetObject("Grid0.UncheckedImage"), System.Drawing.Bitmap)
        Me.Grid0.Visible = False
        '
        'GRID1
        '
        Me.GRID1.BackColorFixedSel = System.Drawing.SystemColors.Highlight
        Me.GRID1.CheckedImage = CType(resources.GetObject("GRID1.CheckedImage"), System.Drawing.Bitmap)
        Me.GRID1.ContextMenuStrip = Me.ContextMenuStrip7
        Me.GRID1.DefaultFont = New System.Drawing.Font("宋体", 9.0!)
        Me.GRID1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GRID1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GRID1.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GRID1.ImeMode = System.Windows.Forms.ImeMode.KatakanaHalf
        Me.GRID1.Location = New System.Drawing.Point(3, 17)
        Me.GRID1.Name = "GRID1"
        Me.GRID1.Size = New System.Drawing.Size(634, 541)
        Me.GRID1.TabIndex = 2
        Me.GRID1.UncheckedImage = CType(resources.GetObject("GRID1.UncheckedImage"), System.Drawing.Bitmap)
        '
        'ContextMenuStrip7
        '
        Me.ContextMenuStrip7.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripMenuItem2, Me.ToolStripMenuItem29, Me.取消引用ToolStripMenuItem1, Me.ToolStripMenuItem39, Me.ToolStripMenuItem3, Me.ToolStripMenuItem4, Me.ToolStripMenuItem5, Me.DELCLToolStripMenuItem, Me.ToolStripMenuItem6, Me.ToolStripMenuItem7, Me.ToolStripMenuItem8, Me.ZT_ZDPriebar, Me.ZT_SetZDPrieMenuItem, Me.ZT_CacellZDPrieMenuItem})
        Me.ContextMenuStrip7.Name = "ContextMenuStrip7"
        Me.ContextMenuStrip7.Size = New System.Drawing.Size(161, 254)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(160, 22)
        Me.ToolStripMenuItem1.Text = "数学计算式"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(157, 6)
        '
        'ToolStripMenuItem29
        '
        Me.ToolStripMenuItem29.Name = "ToolStripMenuItem29"
        Me.ToolStripMenuItem29.Size = New System.Drawing.Size(160, 22)
        Me.ToolStripMenuItem29.Text = "引用基础单价"
        '
        '取消引用ToolStripMenuItem1
        '
        Me.取消引用ToolStripMenuItem1.Name = "取消引用ToolStripMenuItem1"
        Me.取消引用ToolStripMenuItem1.Size = New System.Drawing.Size(160, 22)
        Me.取消引用ToolStripMenuItem1.Text = "取消引用"
        '
        'ToolStripMenuItem39
        '
        Me.ToolStripMenuItem39.Name = "ToolStripMenuItem39"
        Me.ToolStripMenuItem39.Size = New System.Drawing.Size(157, 6)
        Me.ToolStripMenuItem39.Visible = False
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(160, 22)
        Me.ToolStripMenuItem3.Text = "选择基数"
        Me.ToolStripMenuItem3.Visible = False
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(160, 22)
        Me.ToolStripMenuItem4.Text = "取消基数"
        Me.ToolStripMenuItem4.Visible = False
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(157, 6)
        '
        'DELCLToolStripMenuItem
        '
        Me.DELCLToolStripMenuItem.Name = "DELCLToolStripMenuItem"
        Me.DELCLToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.DELCLToolStripMenuItem.Text = "删除该材料行"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(157, 6)
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(160, 22)
        Me.ToolStripMenuItem7.Text = "反查定额"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(160, 22)
        Me.ToolStripMenuItem8.Text = "设定候选母材料"
        '
        'ZT_ZDPriebar
        '
        Me.ZT_ZDPriebar.Name = "ZT_ZDPriebar"
        Me.ZT_ZDPriebar.Size = New System.Drawing.Size(157, 6)
        '
        'ZT_SetZDPrieMenuItem
        '
        Me.ZT_SetZDPrieMenuItem.Name = "ZT_SetZDPrieMenuItem"
        Me.ZT_SetZDPrieMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.ZT_SetZDPrieMenuItem.Text = "设定为暂定价"
        '
        'ZT_CacellZDPrieMenuItem
        '
        Me.ZT_CacellZDPrieMenuItem.DoubleClickEnabled = True
        Me.ZT_CacellZDPrieMenuItem.Name = "ZT_CacellZDPrieMenuItem"
        Me.ZT_CacellZDPrieMenuItem.Overflow = System.Windows.Forms.ToolStripItemOverflow.Always
        Me.ZT_CacellZDPrieMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.ZT_CacellZDPrieMenuItem.Text = "取消暂定价"
        '
        'CLK
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(844, 561)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "CLK"
        Me.Text = "材料库"
        Me.Panel1.ResumeLayout(False)
        Me.SplitContainer15.Panel1.ResumeLayout(False)
        Me.SplitContainer15.Panel2.ResumeLayout(False)
        Me.SplitContainer15.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox18.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox27.ResumeLayout(False)
        Me.ContextMenuStrip7.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer15 As System.Windows.Forms.SplitContainer
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents CheckBox11 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TreeView4 As System.Windows.Forms.TreeView
    Friend WithEvents GroupBox27 As System.Windows.Forms.GroupBox
    Friend WithEvents GRID1 As FlexCell.Grid
    Friend WithEvents GroupBox18 As System.Windows.Forms.GroupBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents BG_CL_YSJG As FlexCell.Grid
    Friend WithEvents ContextMenuStrip7 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem29 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 取消引用ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem39 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DELCLToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Grid0 As FlexCell.Grid
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ZT_SetZDPrieMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ZT_CacellZDPrieMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ZT_ZDPriebar As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Button1 As System.Windows.Forms.Button


End Class
