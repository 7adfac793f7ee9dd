Partial Class CGXT
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton1, ToolStripButton2, ToolStripButton4, ToolStripButton5, ToolStripButton6, ToolStripButton8, ToolStripButton9, ToolStripButton10, ToolStripButton11, ToolStripButton12, ToolStripButton13, ToolStripButton14, ToolStripButton16, ToolStripButton21 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents ToolStripButton7, ToolStripButton17 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolStripMenuItem2, ToolStripMenuItem3, ToolStripMenuItem333, 取消边框ToolStripMenuItem, 上边框ToolStripMenuItem, 下边框ToolStripMenuItem, 左边框ToolStripMenuItem, 右边框ToolStripMenuItem, 内部水平线ToolStripMenuItem, 内部垂直线ToolStripMenuItem, 内部线框ToolStripMenuItem, 粗外框ToolStripMenuItem, 细外框ToolStripMenuItem, 内细外粗ToolStripMenuItem, 内细外细ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton5 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton6 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton8 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton9 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton10 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton11 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton12 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton13 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton14 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton16 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton21 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton23 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton24 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton25 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton26 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton27 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton28 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton29 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripSplitButton
        Me.ToolStripButton15 = New System.Windows.Forms.ToolStripSplitButton
        Me.ToolStripButton18 = New System.Windows.Forms.ToolStripSplitButton
        Me.ToolStripButton19 = New System.Windows.Forms.ToolStripSplitButton
        Me.ToolStripButton7 = New System.Windows.Forms.ToolStripDropDownButton
        Me.ToolStripButton17 = New System.Windows.Forms.ToolStripDropDownButton
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem333 = New System.Windows.Forms.ToolStripMenuItem
        Me.取消边框ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.上边框ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.下边框ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.左边框ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.右边框ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.内部水平线ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.内部垂直线ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.内部线框ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.粗外框ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.细外框ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.内细外粗ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.内细外细ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.正斜线ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.反斜线ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.取消合并单元格ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.取消换行ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.插入分页符ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.删除分页符ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripComboBox1 = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripComboBox3 = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer4 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer5 = New System.Windows.Forms.SplitContainer
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabControl2 = New System.Windows.Forms.TabControl
        Me.TabControl3 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.TabPage6 = New System.Windows.Forms.TabPage
        Me.TabPage7 = New System.Windows.Forms.TabPage
        Me.Grid1 = New FlexCell.Grid
        Me.Grid2 = New FlexCell.Grid
        Me.Grid3 = New FlexCell.Grid
        Me.Grid4 = New FlexCell.Grid
        Me.Grid5 = New FlexCell.Grid
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.ComboBox2 = New System.Windows.Forms.ComboBox
        Me.ComboBox3 = New System.Windows.Forms.ComboBox
        Me.ComboBox4 = New System.Windows.Forms.ComboBox
        Me.ComboBox5 = New System.Windows.Forms.ComboBox
        Me.ComboBox6 = New System.Windows.Forms.ComboBox
        Me.ComboBox7 = New System.Windows.Forms.ComboBox
        Me.ComboBox8 = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown
        Me.NumericUpDown2 = New System.Windows.Forms.NumericUpDown
        Me.NumericUpDown3 = New System.Windows.Forms.NumericUpDown
        Me.NumericUpDown4 = New System.Windows.Forms.NumericUpDown
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.CheckBox2 = New System.Windows.Forms.CheckBox
        Me.CheckBox3 = New System.Windows.Forms.CheckBox
        Me.CheckBox4 = New System.Windows.Forms.CheckBox
        Me.CheckBox5 = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton23, Me.ToolStripButton24, Me.ToolStripButton3, Me.ToolStripButton21, Me.ToolStripButton1, Me.ToolStripButton2, Me.ToolStripComboBox1, Me.ToolStripButton11, Me.ToolStripButton12, Me.ToolStripButton4, Me.ToolStripButton5, Me.ToolStripButton6, Me.ToolStripButton8, Me.ToolStripButton9, Me.ToolStripButton10, Me.ToolStripButton7, Me.ToolStripButton13, Me.ToolStripButton14, Me.ToolStripButton15, Me.ToolStripButton16, Me.ToolStripButton18, Me.ToolStripButton19, Me.ToolStripButton17, Me.ToolStripSeparator7, Me.ToolStripButton25})
        Me.ToolStripButton3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem333})
        Me.ToolStripButton7.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem2, Me.ToolStripMenuItem3, Me.ToolStripMenuItem4, Me.ToolStripMenuItem5, Me.ToolStripMenuItem6, Me.ToolStripMenuItem7, Me.ToolStripMenuItem8, Me.ToolStripMenuItem9, Me.ToolStripMenuItem10})
        Me.ToolStripButton15.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripMenuItem11})
        Me.ToolStripButton18.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.取消合并单元格ToolStripMenuItem})
        Me.ToolStripButton19.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.取消换行ToolStripMenuItem})
        Me.ToolStripButton17.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.取消边框ToolStripMenuItem, Me.上边框ToolStripMenuItem, Me.下边框ToolStripMenuItem, Me.左边框ToolStripMenuItem, Me.右边框ToolStripMenuItem, Me.内部水平线ToolStripMenuItem, Me.内部垂直线ToolStripMenuItem, Me.内部线框ToolStripMenuItem, Me.粗外框ToolStripMenuItem, Me.细外框ToolStripMenuItem, Me.内细外粗ToolStripMenuItem, Me.内细外细ToolStripMenuItem, Me.正斜线ToolStripMenuItem, Me.反斜线ToolStripMenuItem})
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.插入分页符ToolStripMenuItem, Me.删除分页符ToolStripMenuItem})
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton26, Me.ToolStripButton27, Me.ToolStripButton28, Me.ToolStripButton29, Me.ToolStripLabel1, Me.ToolStripComboBox3})
        Me.ToolStripButton23.Text = "清空"
        Me.ToolStripButton24.Text = "保存"
        Me.ToolStripButton3.Text = "导出Excel"
        Me.ToolStripMenuItem333.Text = "保存到指定路径"
        Me.ToolStripButton21.Text = "导出PDF"
        Me.ToolStripButton1.Text = "打印"
        Me.ToolStripButton2.Text = "打印预览"
        Me.ToolStripButton11.Text = "增大字号"
        Me.ToolStripButton12.Text = "减小字号"
        Me.ToolStripButton4.Text = "粗体"
        Me.ToolStripButton5.Text = "斜体"
        Me.ToolStripButton6.Text = "下划线"
        Me.ToolStripButton8.Text = "左对齐"
        Me.ToolStripButton9.Text = "居中"
        Me.ToolStripButton10.Text = "右对齐"
        Me.ToolStripButton7.Text = "对齐方式"
        Me.ToolStripMenuItem2.Text = "靠上左对齐"
        Me.ToolStripMenuItem3.Text = "靠上居中"
        Me.ToolStripMenuItem4.Text = "靠上右对齐"
        Me.ToolStripMenuItem5.Text = "垂直居中左对齐"
        Me.ToolStripMenuItem6.Text = "垂直居中"
        Me.ToolStripMenuItem7.Text = "垂直居中右对齐"
        Me.ToolStripMenuItem8.Text = "靠下左对齐"
        Me.ToolStripMenuItem9.Text = "靠下居中"
        Me.ToolStripMenuItem10.Text = "靠下右对齐"
        Me.ToolStripButton13.Text = "插入行"
        Me.ToolStripButton14.Text = "删除行"
        Me.ToolStripButton15.Text = "插入列"
        Me.ToolStripMenuItem1.Text = "插入列"
        Me.ToolStripMenuItem11.Text = "在后面插入列"
        Me.ToolStripButton16.Text = "删除列"
        Me.ToolStripButton18.Text = "合并单元格"
        Me.取消合并单元格ToolStripMenuItem.Text = "取消合并单元格"
        Me.ToolStripButton19.Text = "自动换行"
        Me.取消换行ToolStripMenuItem.Text = "取消换行"
        Me.ToolStripButton17.Text = "边框"
        Me.取消边框ToolStripMenuItem.Text = "取消边框"
        Me.上边框ToolStripMenuItem.Text = "上边框"
        Me.下边框ToolStripMenuItem.Text = "下边框"
        Me.左边框ToolStripMenuItem.Text = "左边框"
        Me.右边框ToolStripMenuItem.Text = "右边框"
        Me.内部水平线ToolStripMenuItem.Text = "内部水平线"
        Me.内部垂直线ToolStripMenuItem.Text = "内部垂直线"
        Me.内部线框ToolStripMenuItem.Text = "内部线框"
        Me.粗外框ToolStripMenuItem.Text = "粗外框"
        Me.细外框ToolStripMenuItem.Text = "细外框"
        Me.内细外粗ToolStripMenuItem.Text = "内细外粗"
        Me.内细外细ToolStripMenuItem.Text = "内细外细"
        Me.正斜线ToolStripMenuItem.Text = "正斜线"
        Me.反斜线ToolStripMenuItem.Text = "反斜线"
        Me.取消合并单元格ToolStripMenuItem.Text = "取消合并单元格"
        Me.取消换行ToolStripMenuItem.Text = "取消换行"
        Me.插入分页符ToolStripMenuItem.Text = "插入分页符"
        Me.删除分页符ToolStripMenuItem.Text = "删除分页符"
        Me.ToolStripButton25.Text = "模板编辑"
        Me.ToolStripButton26.Text = "ToolStripButton26"
        Me.ToolStripButton27.Text = "ToolStripButton27"
        Me.ToolStripButton28.Text = "ToolStripButton28"
        Me.ToolStripButton29.Text = "ToolStripButton29"
        Me.ToolStripLabel1.Text = "ToolStripLabel1"
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton6.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton8.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton9.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton10.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton11.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton12.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton13.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton14.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton16.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton21.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton23.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton24.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton25.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton26.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton27.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton28.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton29.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton15.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton18.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton19.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton7.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton17.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripComboBox1.Size = New System.Drawing.Size(120, 25)
        Me.ToolStrip2.Visible = False
        Me.ToolStrip2.Dock = System.Windows.Forms.DockStyle.Top
        '
        'SplitContainer2: report trees and settings on the left, the report on the right
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Size = New System.Drawing.Size(1000, 595)
        Me.SplitContainer2.SplitterDistance = 260
        Me.SplitContainer2.Panel1.Controls.Add(Me.SplitContainer3)
        Me.SplitContainer2.Panel2.Controls.Add(Me.SplitContainer5)
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Size = New System.Drawing.Size(260, 595)
        Me.SplitContainer3.SplitterDistance = 300
        Me.SplitContainer3.Panel1.Controls.Add(Me.TabControl3)
        Me.SplitContainer3.Panel2.Controls.Add(Me.TabControl1)
        '
        'TabControl3: tab 0 the tender report tree (Grid5, m_BZTree), tab 1 the report tree (Grid2, m_Tree)
        '
        Me.TabControl3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl3.Name = "TabControl3"
        Me.TabControl3.Controls.Add(Me.TabPage6)
        Me.TabControl3.Controls.Add(Me.TabPage7)
        Me.TabPage6.Text = "招投标报表"
        Me.TabPage6.Controls.Add(Me.Grid5)
        Me.TabPage7.Text = "成果报表"
        Me.TabPage7.Controls.Add(Me.Grid2)
        Me.Grid5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid5.Name = "Grid5"
        Me.Grid5.Cols = 2
        Me.Grid5.Column(1).Width = 230
        Me.Grid2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid2.Name = "Grid2"
        Me.Grid2.Cols = 2
        Me.Grid2.Column(1).Width = 230
        '
        'TabControl1: the report's options and output settings
        '
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabPage1.Text = "报表选项"
        Me.TabPage1.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label5, Me.Label6, Me.ComboBox1, Me.Label2, Me.NumericUpDown2, Me.ComboBox2, Me.Label4, Me.ComboBox3, Me.Label7, Me.ComboBox5, Me.Button2, Me.Button1})
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabPage3.Text = "分页设置"
        Me.TabPage3.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label8, Me.ComboBox6, Me.Label9, Me.ComboBox7, Me.Label10, Me.NumericUpDown1})
        Me.TabPage5.Text = "输出设置"
        Me.TabPage5.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label11, Me.ComboBox8, Me.Label12, Me.NumericUpDown3, Me.Label3, Me.NumericUpDown4, Me.GroupBox1, Me.GroupBox2})
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(4, 12)
        Me.Label6.Text = "模板"
        Me.ComboBox1.Location = New System.Drawing.Point(64, 8)
        Me.ComboBox1.Size = New System.Drawing.Size(180, 20)
        Me.ComboBox1.Name = "ComboBox1"
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(4, 40)
        Me.Label2.Text = "分部"
        Me.ComboBox2.Location = New System.Drawing.Point(64, 36)
        Me.ComboBox2.Size = New System.Drawing.Size(180, 20)
        Me.ComboBox2.Name = "ComboBox2"
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(4, 68)
        Me.Label4.Text = "选项"
        Me.ComboBox3.Location = New System.Drawing.Point(64, 64)
        Me.ComboBox3.Size = New System.Drawing.Size(180, 20)
        Me.ComboBox3.Name = "ComboBox3"
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(4, 96)
        Me.Label7.Text = "生成方式"
        Me.ComboBox5.Location = New System.Drawing.Point(64, 92)
        Me.ComboBox5.Size = New System.Drawing.Size(180, 20)
        Me.ComboBox5.Name = "ComboBox5"
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(4, 12)
        Me.Label8.Text = "分页"
        Me.ComboBox6.Location = New System.Drawing.Point(64, 8)
        Me.ComboBox6.Size = New System.Drawing.Size(180, 20)
        Me.ComboBox6.Name = "ComboBox6"
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(4, 40)
        Me.Label9.Text = "序号"
        Me.ComboBox7.Location = New System.Drawing.Point(64, 36)
        Me.ComboBox7.Size = New System.Drawing.Size(180, 20)
        Me.ComboBox7.Name = "ComboBox7"
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(4, 68)
        Me.Label10.Text = "每页行数"
        Me.NumericUpDown1.Location = New System.Drawing.Point(64, 64)
        Me.NumericUpDown1.Size = New System.Drawing.Size(180, 20)
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(4, 12)
        Me.Label11.Text = "金额单位"
        Me.ComboBox8.Location = New System.Drawing.Point(64, 8)
        Me.ComboBox8.Size = New System.Drawing.Size(180, 20)
        Me.ComboBox8.Name = "ComboBox8"
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(4, 40)
        Me.Label12.Text = "小数位数"
        Me.NumericUpDown3.Location = New System.Drawing.Point(64, 36)
        Me.NumericUpDown3.Size = New System.Drawing.Size(180, 20)
        Me.NumericUpDown3.Name = "NumericUpDown3"
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(4, 68)
        Me.Label3.Text = "起始页码"
        Me.NumericUpDown4.Location = New System.Drawing.Point(64, 64)
        Me.NumericUpDown4.Size = New System.Drawing.Size(180, 20)
        Me.NumericUpDown4.Name = "NumericUpDown4"
        Me.ComboBox2.Location = New System.Drawing.Point(110, 36)
        Me.ComboBox2.Size = New System.Drawing.Size(134, 20)
        Me.NumericUpDown2.Location = New System.Drawing.Point(64, 36)
        Me.NumericUpDown2.Size = New System.Drawing.Size(42, 21)
        Me.NumericUpDown2.Minimum = 1
        Me.NumericUpDown2.Maximum = 9
        Me.NumericUpDown2.Value = 3
        Me.NumericUpDown2.Enabled = False
        Me.ComboBox2.Enabled = False
        Me.ComboBox3.Enabled = False
        Me.ComboBox5.Items.AddRange(New Object() {"项目清单-按定额生成", "项目清单-按清单生成", "基础单价-按定额生成", "基础单价-按清单生成"})
        Me.ComboBox5.Text = "项目清单-按定额生成"
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(4, 150)
        Me.Label5.Name = "Label5"
        Me.Label5.Text = "公共报表\封面"
        Me.Button2.Location = New System.Drawing.Point(64, 120)
        Me.Button2.Size = New System.Drawing.Size(90, 24)
        Me.Button2.Text = "生成报表"
        Me.Button1.Location = New System.Drawing.Point(160, 120)
        Me.Button1.Size = New System.Drawing.Size(84, 24)
        Me.Button1.Text = "Button1"
        Me.Button1.Visible = False
        Me.ComboBox6.Items.AddRange(New Object() {"单页", "多页"})
        Me.ComboBox6.Text = "多页"
        Me.ComboBox7.Items.AddRange(New Object() {"显示电算号", "显示分类序号", "显示总序号", "不显示"})
        Me.ComboBox7.Text = "显示电算号"
        Me.ComboBox8.Items.AddRange(New Object() {"元", "万元"})
        Me.ComboBox8.Text = "元"
        Me.NumericUpDown1.Maximum = 200
        Me.NumericUpDown1.Value = 40
        Me.NumericUpDown3.Maximum = 6
        Me.NumericUpDown3.Value = 2
        Me.NumericUpDown4.Minimum = 1
        Me.NumericUpDown4.Maximum = 9999
        Me.NumericUpDown4.Value = 1
        Me.GroupBox1.Location = New System.Drawing.Point(4, 92)
        Me.GroupBox1.Size = New System.Drawing.Size(240, 70)
        Me.GroupBox1.Text = "单价分析"
        Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.CheckBox1, Me.CheckBox2, Me.CheckBox3})
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(8, 18)
        Me.CheckBox1.Text = "按单位数量分析"
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(8, 42)
        Me.CheckBox2.Text = "CheckBox2"
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Location = New System.Drawing.Point(130, 18)
        Me.CheckBox3.Text = "CheckBox3"
        Me.CheckBox3.Visible = False
        Me.GroupBox2.Location = New System.Drawing.Point(4, 166)
        Me.GroupBox2.Size = New System.Drawing.Size(240, 70)
        Me.GroupBox2.Text = "清单"
        Me.GroupBox2.Controls.AddRange(New System.Windows.Forms.Control() {Me.CheckBox4, Me.CheckBox5})
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.Location = New System.Drawing.Point(8, 18)
        Me.CheckBox4.Text = "引用单价行作为末行"
        Me.CheckBox5.AutoSize = True
        Me.CheckBox5.Location = New System.Drawing.Point(8, 42)
        Me.CheckBox5.Text = "不计合价项不显示合价"
        '
        'SplitContainer5: the branch picker (Panel1, shown only for 分项 reports) above the report
        '
        Me.SplitContainer5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer5.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.SplitContainer5.Name = "SplitContainer5"
        Me.SplitContainer5.Size = New System.Drawing.Size(736, 595)
        Me.SplitContainer5.SplitterDistance = 30
        Me.SplitContainer5.Panel1Collapsed = True
        Me.SplitContainer5.Panel1.Controls.Add(Me.ComboBox4)
        Me.SplitContainer5.Panel1.Controls.Add(Me.Label13)
        Me.SplitContainer5.Panel2.Controls.Add(Me.SplitContainer4)
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(4, 8)
        Me.Label13.Text = "分项"
        Me.ComboBox4.Location = New System.Drawing.Point(44, 4)
        Me.ComboBox4.Size = New System.Drawing.Size(300, 20)
        Me.ComboBox4.Name = "ComboBox4"
        Me.SplitContainer4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer4.Name = "SplitContainer4"
        Me.SplitContainer4.Size = New System.Drawing.Size(736, 560)
        Me.SplitContainer4.SplitterDistance = 560
        Me.SplitContainer4.Panel1.Controls.Add(Me.Grid1)
        Me.SplitContainer4.Panel2.Controls.Add(Me.TabControl2)
        Me.SplitContainer4.Panel2.Controls.Add(Me.ToolStrip2)
        Me.Grid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid1.Name = "Grid1"
        Me.Grid1.ContextMenuStrip = Me.ContextMenuStrip1
        '
        'TabControl2: the candidate items (Grid4) and the chosen template (Grid3)
        '
        Me.TabControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl2.Name = "TabControl2"
        Me.TabControl2.Controls.Add(Me.TabPage2)
        Me.TabControl2.Controls.Add(Me.TabPage4)
        Me.TabPage2.Text = "输出项"
        Me.TabPage2.Controls.Add(Me.Grid4)
        Me.TabPage4.Text = "模板"
        Me.TabPage4.Controls.Add(Me.Grid3)
        Me.Grid4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid4.Name = "Grid4"
        Me.Grid3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid3.Name = "Grid3"
        '
        'CGXT
        '
        Me.ClientSize = New System.Drawing.Size(1000, 620)
        Me.Controls.Add(Me.SplitContainer2)
        Me.Controls.Add(Me.ToolStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "CGXT"
        Me.Text = "成果系统"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 正斜线ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 反斜线ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton18 As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents 取消合并单元格ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton19 As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents 取消换行ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton23 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 插入分页符ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 删除分页符ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton24 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton25 As System.Windows.Forms.ToolStripButton
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents Grid2 As FlexCell.Grid
    Friend WithEvents Grid3 As FlexCell.Grid
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents ToolStripButton15 As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem11 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents TabControl2 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents Grid4 As FlexCell.Grid
    Friend WithEvents Label4 As System.Windows.Forms.Label
End Class
