Partial Class F_TQDE
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    Friend WithEvents Button1, Button2, Button10, Button11, Button12, Button13 As System.Windows.Forms.Button
    Friend WithEvents ToolStripMenuItem2, ToolStripMenuItem3, ToolStripMenuItem4, ToolStripMenuItem5, ToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.TextBox3 = New System.Windows.Forms.TextBox
        Me.TextBox4 = New System.Windows.Forms.TextBox
        Me.TextBox5 = New System.Windows.Forms.TextBox
        Me.TextBox6 = New System.Windows.Forms.TextBox
        Me.TextBox7 = New System.Windows.Forms.TextBox
        Me.TextBox8 = New System.Windows.Forms.TextBox
        Me.TextBox9 = New System.Windows.Forms.TextBox
        Me.TextBox11 = New System.Windows.Forms.TextBox
        Me.TextBox12 = New System.Windows.Forms.TextBox
        Me.TextBox13 = New System.Windows.Forms.TextBox
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.ComboBox2 = New System.Windows.Forms.ComboBox
        Me.ComboBox4 = New System.Windows.Forms.ComboBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox
        Me.Grid1 = New FlexCell.Grid
        Me.Grid2 = New FlexCell.Grid
        Me.Grid3 = New FlexCell.Grid
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button9 = New System.Windows.Forms.Button
        Me.Button10 = New System.Windows.Forms.Button
        Me.Button11 = New System.Windows.Forms.Button
        Me.Button12 = New System.Windows.Forms.Button
        Me.Button13 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'ContextMenuStrip1: the material grid's menu
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripMenuItem2, Me.ToolStripMenuItem3, Me.ToolStripMenuItem4, Me.ToolStripMenuItem5, Me.ToolStripMenuItem7, Me.ToolStripMenuItem6})
        Me.ToolStripMenuItem1.Text = "修改材料价格"
        Me.ToolStripMenuItem2.Text = "插入行"
        Me.ToolStripMenuItem3.Text = "删除行"
        Me.ToolStripMenuItem4.Text = "上移"
        Me.ToolStripMenuItem5.Text = "下移"
        Me.ToolStripMenuItem7.Text = "加括号"
        Me.ToolStripMenuItem6.Text = "去括号"
        '
        'the quota's head: library, number, name, chapter, fee class, factors
        '
        Dim cap() As String = {"定额库", "定额号", "名称", "定额编号", "编码", "章节", "取费类别", "涌潮", "工作内容", "适用范围", "扩大系数", "人工系数", "材料系数", "机械系数"}
        Dim pos() As Integer = {8, 8, 300, 8, 620, 8, 8, 36, 300, 36, 620, 36, 8, 64, 300, 64, 8, 92, 450, 92, 8, 120, 160, 120, 300, 120, 450, 120}
        For k As Integer = 0 To cap.Length - 1
            Dim lb As New System.Windows.Forms.Label
            lb.AutoSize = True
            lb.Text = cap(k)
            lb.Location = New System.Drawing.Point(pos(2 * k), pos(2 * k + 1) + 4)
            Me.Controls.Add(lb)
        Next
        Me.ComboBox1.Location = New System.Drawing.Point(64, 8)
        Me.ComboBox1.Size = New System.Drawing.Size(150, 20)
        Me.TextBox1.Location = New System.Drawing.Point(356, 8)
        Me.TextBox1.Size = New System.Drawing.Size(100, 21)
        Me.Button1.Location = New System.Drawing.Point(462, 7)
        Me.Button1.Size = New System.Drawing.Size(60, 23)
        Me.Button1.Text = "套用"
        Me.Button2.Location = New System.Drawing.Point(526, 7)
        Me.Button2.Size = New System.Drawing.Size(80, 23)
        Me.Button2.Text = "选择定额"
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(620, 10)
        Me.CheckBox1.Text = "加后缀"
        Me.TextBox2.Location = New System.Drawing.Point(64, 36)
        Me.TextBox2.Size = New System.Drawing.Size(230, 21)
        Me.TextBox3.Location = New System.Drawing.Point(356, 36)
        Me.TextBox3.Size = New System.Drawing.Size(250, 21)
        Me.TextBox11.Location = New System.Drawing.Point(676, 36)
        Me.TextBox11.Size = New System.Drawing.Size(100, 21)
        Me.TextBox13.Location = New System.Drawing.Point(64, 64)
        Me.TextBox13.Size = New System.Drawing.Size(230, 21)
        Me.ComboBox4.Location = New System.Drawing.Point(356, 64)
        Me.ComboBox4.Size = New System.Drawing.Size(250, 20)
        Me.ComboBox2.Location = New System.Drawing.Point(64, 92)
        Me.ComboBox2.Size = New System.Drawing.Size(120, 20)
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(190, 96)
        Me.TextBox4.Location = New System.Drawing.Point(356, 92)
        Me.TextBox4.Size = New System.Drawing.Size(90, 21)
        Me.TextBox5.Location = New System.Drawing.Point(520, 92)
        Me.TextBox5.Size = New System.Drawing.Size(256, 21)
        Me.TextBox7.Location = New System.Drawing.Point(64, 120)
        Me.TextBox7.Size = New System.Drawing.Size(80, 21)
        Me.TextBox6.Location = New System.Drawing.Point(216, 120)
        Me.TextBox6.Size = New System.Drawing.Size(70, 21)
        Me.TextBox6.Text = "1"
        Me.TextBox8.Location = New System.Drawing.Point(356, 120)
        Me.TextBox8.Size = New System.Drawing.Size(80, 21)
        Me.TextBox8.Text = "1"
        Me.TextBox9.Location = New System.Drawing.Point(506, 120)
        Me.TextBox9.Size = New System.Drawing.Size(70, 21)
        Me.TextBox9.Text = "1"
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(590, 124)
        Me.Label16.Text = "附注"
        Me.TextBox12.Location = New System.Drawing.Point(630, 120)
        Me.TextBox12.Size = New System.Drawing.Size(146, 21)
        '
        'Grid1: the quota's labour, materials and machines; Button13 adds a row, Button12 merges rows
        '
        Me.Grid1.Location = New System.Drawing.Point(8, 150)
        Me.Grid1.Size = New System.Drawing.Size(560, 240)
        Me.Grid1.Name = "Grid1"
        Me.Grid1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.Button13.Location = New System.Drawing.Point(8, 394)
        Me.Button13.Size = New System.Drawing.Size(80, 23)
        Me.Button13.Text = "添加工料机"
        Me.Button12.Location = New System.Drawing.Point(92, 394)
        Me.Button12.Size = New System.Drawing.Size(80, 23)
        Me.Button12.Text = "合并工料机"
        Me.Button3.Location = New System.Drawing.Point(176, 394)
        Me.Button3.Size = New System.Drawing.Size(90, 23)
        Me.Button3.Text = "混凝土砂浆"
        Me.Button11.Location = New System.Drawing.Point(270, 394)
        Me.Button11.Size = New System.Drawing.Size(100, 23)
        Me.Button11.Text = "存为补充定额"
        '
        'GroupBox1: the chapter's notes (RichTextBox1) and the factors applied (Grid3)
        '
        Me.GroupBox1.Location = New System.Drawing.Point(574, 146)
        Me.GroupBox1.Size = New System.Drawing.Size(202, 244)
        Me.GroupBox1.Text = "说明"
        Me.GroupBox1.Controls.Add(Me.RichTextBox1)
        Me.GroupBox1.Controls.Add(Me.Grid3)
        Me.RichTextBox1.Location = New System.Drawing.Point(6, 18)
        Me.RichTextBox1.Size = New System.Drawing.Size(190, 120)
        Me.RichTextBox1.ReadOnly = True
        Me.Grid3.Location = New System.Drawing.Point(6, 142)
        Me.Grid3.Size = New System.Drawing.Size(190, 96)
        Me.Grid3.Name = "Grid3"
        Me.Grid3.Rows = 6
        Me.Grid3.Cols = 7
        '
        'Grid2: the unit-price calculation; Label13 shows its result
        '
        Me.Grid2.Location = New System.Drawing.Point(8, 422)
        Me.Grid2.Size = New System.Drawing.Size(560, 190)
        Me.Grid2.Name = "Grid2"
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(574, 426)
        Me.Label13.Text = "当前项目单价:"
        Me.Button10.Location = New System.Drawing.Point(574, 540)
        Me.Button10.Size = New System.Drawing.Size(96, 28)
        Me.Button10.Text = "计算"
        Me.Button9.Location = New System.Drawing.Point(680, 540)
        Me.Button9.Size = New System.Drawing.Size(96, 28)
        Me.Button9.Text = "确定"
        '
        'F_TQDE
        '
        Me.ClientSize = New System.Drawing.Size(786, 620)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.ComboBox1, Me.TextBox1, Me.Button1, Me.Button2, Me.CheckBox1, Me.TextBox2, Me.TextBox3, Me.TextBox11, Me.TextBox13, Me.ComboBox4, Me.ComboBox2, Me.Label18, Me.TextBox4, Me.TextBox5, Me.TextBox7, Me.TextBox6, Me.TextBox8, Me.TextBox9, Me.Label16, Me.TextBox12, Me.Grid1, Me.Button13, Me.Button12, Me.Button3, Me.Button11, Me.GroupBox1, Me.Grid2, Me.Label13, Me.Button10, Me.Button9})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "F_TQDE"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "套取定额"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
