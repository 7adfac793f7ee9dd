<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class F_HNTZJ
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(F_HNTZJ))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Combo6 = New System.Windows.Forms.ComboBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Combo5 = New System.Windows.Forms.ComboBox()
        Me.Combo4 = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Combo3 = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Combo2 = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Combo1 = New System.Windows.Forms.ComboBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.Grid1 = New FlexCell.Grid()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.选择水泥ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.选择粗骨料ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.选择细骨料ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.选择粉煤灰ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.选择外加剂ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.材料单价修改ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.插入行ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.删除行ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Grid7 = New FlexCell.Grid()
        Me.Grid2 = New FlexCell.Grid()
        Me.Grid3 = New FlexCell.Grid()
        Me.Grid4 = New FlexCell.Grid()
        Me.Grid5 = New FlexCell.Grid()
        Me.Grid6 = New FlexCell.Grid()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Combo6)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Combo5)
        Me.GroupBox1.Controls.Add(Me.Combo4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Combo3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Combo2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Combo1)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(209, 202)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "标准及配选择"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(5, 143)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(65, 12)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "细骨料类别"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(4, 116)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(65, 12)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "粗骨料类别"
        '
        'Combo6
        '
        Me.Combo6.FormattingEnabled = True
        Me.Combo6.Location = New System.Drawing.Point(77, 141)
        Me.Combo6.Name = "Combo6"
        Me.Combo6.Size = New System.Drawing.Size(120, 20)
        Me.Combo6.TabIndex = 10
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(117, 170)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 26)
        Me.Button1.TabIndex = 12
        Me.Button1.Text = "加载配合比"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 91)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 12)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "级配类别"
        '
        'Combo5
        '
        Me.Combo5.FormattingEnabled = True
        Me.Combo5.Location = New System.Drawing.Point(77, 115)
        Me.Combo5.Name = "Combo5"
        Me.Combo5.Size = New System.Drawing.Size(120, 20)
        Me.Combo5.TabIndex = 8
        '
        'Combo4
        '
        Me.Combo4.FormattingEnabled = True
        Me.Combo4.Location = New System.Drawing.Point(65, 89)
        Me.Combo4.Name = "Combo4"
        Me.Combo4.Size = New System.Drawing.Size(132, 20)
        Me.Combo4.TabIndex = 6
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 67)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 12)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "强度等级"
        '
        'Combo3
        '
        Me.Combo3.FormattingEnabled = True
        Me.Combo3.Location = New System.Drawing.Point(65, 65)
        Me.Combo3.Name = "Combo3"
        Me.Combo3.Size = New System.Drawing.Size(132, 20)
        Me.Combo3.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 43)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 12)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "水泥类别"
        '
        'Combo2
        '
        Me.Combo2.FormattingEnabled = True
        Me.Combo2.Location = New System.Drawing.Point(65, 41)
        Me.Combo2.Name = "Combo2"
        Me.Combo2.Size = New System.Drawing.Size(132, 20)
        Me.Combo2.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(14, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(29, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "类别"
        '
        'Combo1
        '
        Me.Combo1.FormattingEnabled = True
        Me.Combo1.Location = New System.Drawing.Point(65, 17)
        Me.Combo1.Name = "Combo1"
        Me.Combo1.Size = New System.Drawing.Size(132, 20)
        Me.Combo1.TabIndex = 1
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.SplitContainer1)
        Me.GroupBox3.Location = New System.Drawing.Point(221, 12)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(539, 202)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "混凝土砂浆级配表"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(3, 17)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Grid1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Grid7)
        Me.SplitContainer1.Panel2Collapsed = True
        Me.SplitContainer1.Size = New System.Drawing.Size(533, 182)
        Me.SplitContainer1.SplitterDistance = 268
        Me.SplitContainer1.TabIndex = 3
        '
        'Grid1
        '
        Me.Grid1.CheckedImage = CType(resources.GetObject("Grid1.CheckedImage"), System.Drawing.Bitmap)
        Me.Grid1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.Grid1.DefaultFont = New System.Drawing.Font("宋体", 9.0!)
        Me.Grid1.DefaultRowHeight = CType(28, Short)
        Me.Grid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Grid1.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Grid1.Location = New System.Drawing.Point(0, 0)
        Me.Grid1.Name = "Grid1"
        Me.Grid1.Rows = CType(2, Short)
        Me.Grid1.Size = New System.Drawing.Size(533, 182)
        Me.Grid1.TabIndex = 0
        Me.Grid1.UncheckedImage = CType(resources.GetObject("Grid1.UncheckedImage"), System.Drawing.Bitmap)
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.选择水泥ToolStripMenuItem, Me.选择粗骨料ToolStripMenuItem, Me.选择细骨料ToolStripMenuItem, Me.选择粉煤灰ToolStripMenuItem, Me.选择外加剂ToolStripMenuItem, Me.ToolStripMenuItem1, Me.材料单价修改ToolStripMenuItem, Me.ToolStripMenuItem2, Me.插入行ToolStripMenuItem, Me.删除行ToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(149, 192)
        '
        '选择水泥ToolStripMenuItem
        '
        Me.选择水泥ToolStripMenuItem.Name = "选择水泥ToolStripMenuItem"
        Me.选择水泥ToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.选择水泥ToolStripMenuItem.Text = "选择-水泥"
        '
        '选择粗骨料ToolStripMenuItem
        '
        Me.选择粗骨料ToolStripMenuItem.Name = "选择粗骨料ToolStripMenuItem"
        Me.选择粗骨料ToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.选择粗骨料ToolStripMenuItem.Text = "选择-粗骨料"
        '
        '选择细骨料ToolStripMenuItem
        '
        Me.选择细骨料ToolStripMenuItem.Name = "选择细骨料ToolStripMenuItem"
        Me.选择细骨料ToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.选择细骨料ToolStripMenuItem.Text = "选择-细骨料"
        '
        '选择粉煤灰ToolStripMenuItem
        '
        Me.选择粉煤灰ToolStripMenuItem.Name = "选择粉煤灰ToolStripMenuItem"
        Me.选择粉煤灰ToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.选择粉煤灰ToolStripMenuItem.Text = "选择-粉煤灰"
        '
        '选择外加剂ToolStripMenuItem
        '
        Me.选择外加剂ToolStripMenuItem.Name = "选择外加剂ToolStripMenuItem"
        Me.选择外加剂ToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.选择外加剂ToolStripMenuItem.Text = "选择-外加剂"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(145, 6)
        '
        '材料单价修改ToolStripMenuItem
        '
        Me.材料单价修改ToolStripMenuItem.Name = "材料单价修改ToolStripMenuItem"
        Me.材料单价修改ToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.材料单价修改ToolStripMenuItem.Text = "材料单价修改"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(145, 6)
        '
        '插入行ToolStripMenuItem
        '
        Me.插入行ToolStripMenuItem.Name = "插入行ToolStripMenuItem"
        Me.插入行ToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.插入行ToolStripMenuItem.Text = "插入行"
        '
        '删除行ToolStripMenuItem
        '
        Me.删除行ToolStripMenuItem.Name = "删除行ToolStripMenuItem"
        Me.删除行ToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.删除行ToolStripMenuItem.Text = "删除行"
        '
        'Grid7
        '
        Me.Grid7.CheckedImage = CType(resources.GetObject("Grid7.CheckedImage"), System.Drawing.Bitmap)
        Me.Grid7.DefaultFont = New System.Drawing.Font("宋体", 9.0!)
        Me.Grid7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid7.ExtendLastCol = True
        Me.Grid7.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Grid7.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Grid7.Location = New System.Drawing.Point(0, 0)
        Me.Grid7.Name = "Grid7"
        Me.Grid7.Size = New System.Drawing.Size(96, 100)
        Me.Grid7.TabIndex = 0
        Me.Grid7.UncheckedImage = CType(resources.GetObject("Grid7.UncheckedImage"), System.Drawing.Bitmap)
        '
        'Grid2
        '
        Me.Grid2.AutoRedraw = False
        Me.Grid2.CheckedImage = CType(resources.GetObject("Grid2.CheckedImage"), System.Drawing.Bitmap)
        Me.Grid2.DefaultFont = New System.Drawing.Font("宋体", 9.0!)
        Me.Grid2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Grid2.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Grid2.Location = New System.Drawing.Point(3, 3)
        Me.Grid2.Margin = New System.Windows.Forms.Padding(1)
        Me.Grid2.Name = "Grid2"
        Me.Grid2.Size = New System.Drawing.Size(290, 153)
        Me.Grid2.TabIndex = 0
        Me.Grid2.UncheckedImage = CType(resources.GetObject("Grid2.UncheckedImage"), System.Drawing.Bitmap)
        '
        'Grid3
        '
        Me.Grid3.AutoRedraw = False
        Me.Grid3.CheckedImage = CType(resources.GetObject("Grid3.CheckedImage"), System.Drawing.Bitmap)
        Me.Grid3.DefaultFont = New System.Drawing.Font("宋体", 9.0!)
        Me.Grid3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid3.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Grid3.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Grid3.Location = New System.Drawing.Point(3, 3)
        Me.Grid3.Margin = New System.Windows.Forms.Padding(1)
        Me.Grid3.Name = "Grid3"
        Me.Grid3.Size = New System.Drawing.Size(290, 153)
        Me.Grid3.TabIndex = 1
        Me.Grid3.UncheckedImage = CType(resources.GetObject("Grid3.UncheckedImage"), System.Drawing.Bitmap)
        '
        'Grid4
        '
        Me.Grid4.AutoRedraw = False
        Me.Grid4.CheckedImage = CType(resources.GetObject("Grid4.CheckedImage"), System.Drawing.Bitmap)
        Me.Grid4.DefaultFont = New System.Drawing.Font("宋体", 9.0!)
        Me.Grid4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid4.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Grid4.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Grid4.Location = New System.Drawing.Point(0, 0)
        Me.Grid4.Margin = New System.Windows.Forms.Padding(1)
        Me.Grid4.Name = "Grid4"
        Me.Grid4.Size = New System.Drawing.Size(227, 159)
        Me.Grid4.TabIndex = 1
        Me.Grid4.UncheckedImage = CType(resources.GetObject("Grid4.UncheckedImage"), System.Drawing.Bitmap)
        '
        'Grid5
        '
        Me.Grid5.AutoRedraw = False
        Me.Grid5.CheckedImage = CType(resources.GetObject("Grid5.CheckedImage"), System.Drawing.Bitmap)
        Me.Grid5.DefaultFont = New System.Drawing.Font("宋体", 9.0!)
        Me.Grid5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid5.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Grid5.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Grid5.Location = New System.Drawing.Point(0, 0)
        Me.Grid5.Name = "Grid5"
        Me.Grid5.Size = New System.Drawing.Size(227, 159)
        Me.Grid5.TabIndex = 1
        Me.Grid5.UncheckedImage = CType(resources.GetObject("Grid5.UncheckedImage"), System.Drawing.Bitmap)
        '
        'Grid6
        '
        Me.Grid6.AutoRedraw = False
        Me.Grid6.CheckedImage = CType(resources.GetObject("Grid6.CheckedImage"), System.Drawing.Bitmap)
        Me.Grid6.DefaultFont = New System.Drawing.Font("宋体", 9.0!)
        Me.Grid6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid6.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Grid6.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Grid6.Location = New System.Drawing.Point(0, 0)
        Me.Grid6.Name = "Grid6"
        Me.Grid6.Size = New System.Drawing.Size(227, 159)
        Me.Grid6.TabIndex = 1
        Me.Grid6.UncheckedImage = CType(resources.GetObject("Grid6.UncheckedImage"), System.Drawing.Bitmap)
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(296, 256)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(53, 12)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = "预算价格"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(436, 256)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(53, 12)
        Me.Label8.TabIndex = 4
        Me.Label8.Text = "补差价格"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(598, 251)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(80, 26)
        Me.Button3.TabIndex = 6
        Me.Button3.Text = "确定"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Image = My.Resources.Resources.a00371
        Me.Button4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button4.Location = New System.Drawing.Point(553, 220)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(125, 26)
        Me.Button4.TabIndex = 7
        Me.Button4.Text = "  打开/关闭选择栏"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(225, 233)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(77, 12)
        Me.Label9.TabIndex = 8
        Me.Label9.Text = "混凝土名称："
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(308, 224)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(192, 21)
        Me.TextBox1.TabIndex = 9
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(225, 256)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(65, 12)
        Me.Label10.TabIndex = 10
        Me.Label10.Text = "预算价格："
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(362, 256)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(65, 12)
        Me.Label11.TabIndex = 11
        Me.Label11.Text = "补差价格："
        '
        'TextBox2
        '
        Me.TextBox2.Enabled = False
        Me.TextBox2.Location = New System.Drawing.Point(495, 251)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(70, 21)
        Me.TextBox2.TabIndex = 13
        Me.TextBox2.Visible = False
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 281)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(690, 22)
        Me.StatusStrip1.TabIndex = 14
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.IsLink = True
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(56, 17)
        Me.ToolStripStatusLabel1.Text = "查阅帮助"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(12, 251)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(41, 12)
        Me.Label12.TabIndex = 13
        Me.Label12.Text = "水灰比"
        '
        'TextBox3
        '
        Me.TextBox3.Enabled = False
        Me.TextBox3.Location = New System.Drawing.Point(83, 247)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(120, 21)
        Me.TextBox3.TabIndex = 14
        '
        'F_HNTZJ
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(690, 303)
        Me.Controls.Add(Me.TextBox3)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button4)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "F_HNTZJ"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "混凝土组价"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Combo1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Combo4 As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Combo3 As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Combo2 As System.Windows.Forms.ComboBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Combo6 As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Combo5 As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Grid1 As FlexCell.Grid
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 选择水泥ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 选择粗骨料ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 选择细骨料ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 选择粉煤灰ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 选择外加剂ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Grid2 As FlexCell.Grid
    Friend WithEvents Grid3 As FlexCell.Grid
    Friend WithEvents Grid4 As FlexCell.Grid
    Friend WithEvents Grid5 As FlexCell.Grid
    Friend WithEvents Grid6 As FlexCell.Grid
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Grid7 As FlexCell.Grid
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 材料单价修改ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 插入行ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 删除行ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
End Class
