<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class KSJZX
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(KSJZX))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.打开OToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.打印PToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Grid1 = New FlexCell.Grid()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Grid2 = New FlexCell.Grid()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Grid3 = New FlexCell.Grid()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.Grid4 = New FlexCell.Grid()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.Grid5 = New FlexCell.Grid()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.Grid6 = New FlexCell.Grid()
        Me.TabPage7 = New System.Windows.Forms.TabPage()
        Me.Grid7 = New FlexCell.Grid()
        Me.TabPage8 = New System.Windows.Forms.TabPage()
        Me.Grid8 = New FlexCell.Grid()
        Me.ToolStrip1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        Me.TabPage8.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.打开OToolStripButton, Me.ToolStripButton2, Me.toolStripSeparator1, Me.ToolStripButton1, Me.打印PToolStripButton, Me.ToolStripButton3, Me.toolStripSeparator})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(731, 25)
        Me.ToolStrip1.TabIndex = 1
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        '打开OToolStripButton
        '
        Me.打开OToolStripButton.Image = CType(resources.GetObject("打开OToolStripButton.Image"), System.Drawing.Image)
        Me.打开OToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.打开OToolStripButton.Name = "打开OToolStripButton"
        Me.打开OToolStripButton.Size = New System.Drawing.Size(76, 22)
        Me.打开OToolStripButton.Text = "导入模板"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.Image = CType(resources.GetObject("ToolStripButton2.Image"), System.Drawing.Image)
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(76, 22)
        Me.ToolStripButton2.Text = "生成数据"
        '
        'toolStripSeparator1
        '
        Me.toolStripSeparator1.Name = "toolStripSeparator1"
        Me.toolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = My.Resources.Resources.Preview
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton1.Text = "ToolStripButton1"
        '
        '打印PToolStripButton
        '
        Me.打印PToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.打印PToolStripButton.Image = CType(resources.GetObject("打印PToolStripButton.Image"), System.Drawing.Image)
        Me.打印PToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.打印PToolStripButton.Name = "打印PToolStripButton"
        Me.打印PToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.打印PToolStripButton.Text = "打印(&P)"
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        Me.toolStripSeparator.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton3.Image = My.Resources.Resources.excl
        Me.ToolStripButton3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton3.Text = "ToolStripButton3"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.TabControl1.Controls.Add(Me.TabPage7)
        Me.TabControl1.Controls.Add(Me.TabPage8)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 25)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(731, 571)
        Me.TabControl1.TabIndex = 2
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Grid1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(723, 545)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "封面"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Grid1
        '
        Me.Grid1.CheckedImage = CType(resources.GetObject("Grid1.CheckedImage"), System.Drawing.Bitmap)
        Me.Grid1.DefaultFont = New System.Drawing.Font("宋体", 9.0!)
        Me.Grid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Grid1.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Grid1.Location = New System.Drawing.Point(3, 3)
        Me.Grid1.Margin = New System.Windows.Forms.Padding(0)
        Me.Grid1.Name = "Grid1"
        Me.Grid1.Size = New System.Drawing.Size(717, 539)
        Me.Grid1.TabIndex = 0
        Me.Grid1.UncheckedImage = CType(resources.GetObject("Grid1.UncheckedImage"), System.Drawing.Bitmap)
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Grid2)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(723, 545)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "目录"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Grid2
        '
        Me.Grid2.CheckedImage = CType(resources.GetObject("Grid2.CheckedImage"), System.Drawing.Bitmap)
        Me.Grid2.DefaultFont = New System.Drawing.Font("宋体", 9.0!)
        Me.Grid2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Grid2.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Grid2.Location = New System.Drawing.Point(3, 3)
        Me.Grid2.Name = "Grid2"
        Me.Grid2.Size = New System.Drawing.Size(717, 539)
        Me.Grid2.TabIndex = 0
        Me.Grid2.UncheckedImage = CType(resources.GetObject("Grid2.UncheckedImage"), System.Drawing.Bitmap)
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Grid3)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(723, 545)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "备考表"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Grid3
        '
        Me.Grid3.CheckedImage = CType(resources.GetObject("Grid3.CheckedImage"), System.Drawing.Bitmap)
        Me.Grid3.DefaultFont = New System.Drawing.Font("宋体", 9.0!)
        Me.Grid3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid3.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Grid3.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Grid3.Location = New System.Drawing.Point(0, 0)
        Me.Grid3.Name = "Grid3"
        Me.Grid3.Size = New System.Drawing.Size(723, 545)
        Me.Grid3.TabIndex = 0
        Me.Grid3.UncheckedImage = CType(resources.GetObject("Grid3.UncheckedImage"), System.Drawing.Bitmap)
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.Grid4)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(723, 545)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "资料清单"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'Grid4
        '
        Me.Grid4.CheckedImage = CType(resources.GetObject("Grid4.CheckedImage"), System.Drawing.Bitmap)
        Me.Grid4.DefaultFont = New System.Drawing.Font("宋体", 9.0!)
        Me.Grid4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid4.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Grid4.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Grid4.Location = New System.Drawing.Point(0, 0)
        Me.Grid4.Name = "Grid4"
        Me.Grid4.Size = New System.Drawing.Size(723, 545)
        Me.Grid4.TabIndex = 0
        Me.Grid4.UncheckedImage = CType(resources.GetObject("Grid4.UncheckedImage"), System.Drawing.Bitmap)
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.Grid5)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(723, 545)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "踏勘记录"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'Grid5
        '
        Me.Grid5.CheckedImage = CType(resources.GetObject("Grid5.CheckedImage"), System.Drawing.Bitmap)
        Me.Grid5.DefaultFont = New System.Drawing.Font("宋体", 9.0!)
        Me.Grid5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid5.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Grid5.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Grid5.Location = New System.Drawing.Point(0, 0)
        Me.Grid5.Name = "Grid5"
        Me.Grid5.Size = New System.Drawing.Size(723, 545)
        Me.Grid5.TabIndex = 0
        Me.Grid5.UncheckedImage = CType(resources.GetObject("Grid5.UncheckedImage"), System.Drawing.Bitmap)
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.Grid6)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Size = New System.Drawing.Size(723, 545)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "风险控制"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'Grid6
        '
        Me.Grid6.CheckedImage = CType(resources.GetObject("Grid6.CheckedImage"), System.Drawing.Bitmap)
        Me.Grid6.DefaultFont = New System.Drawing.Font("宋体", 9.0!)
        Me.Grid6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid6.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Grid6.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Grid6.Location = New System.Drawing.Point(0, 0)
        Me.Grid6.Name = "Grid6"
        Me.Grid6.Size = New System.Drawing.Size(723, 545)
        Me.Grid6.TabIndex = 0
        Me.Grid6.UncheckedImage = CType(resources.GetObject("Grid6.UncheckedImage"), System.Drawing.Bitmap)
        '
        'TabPage7
        '
        Me.TabPage7.Controls.Add(Me.Grid7)
        Me.TabPage7.Location = New System.Drawing.Point(4, 22)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Size = New System.Drawing.Size(723, 545)
        Me.TabPage7.TabIndex = 6
        Me.TabPage7.Text = "质量控制"
        Me.TabPage7.UseVisualStyleBackColor = True
        '
        'Grid7
        '
        Me.Grid7.CheckedImage = CType(resources.GetObject("Grid7.CheckedImage"), System.Drawing.Bitmap)
        Me.Grid7.DefaultFont = New System.Drawing.Font("宋体", 9.0!)
        Me.Grid7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid7.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Grid7.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Grid7.Location = New System.Drawing.Point(0, 0)
        Me.Grid7.Name = "Grid7"
        Me.Grid7.Size = New System.Drawing.Size(723, 545)
        Me.Grid7.TabIndex = 0
        Me.Grid7.UncheckedImage = CType(resources.GetObject("Grid7.UncheckedImage"), System.Drawing.Bitmap)
        '
        'TabPage8
        '
        Me.TabPage8.Controls.Add(Me.Grid8)
        Me.TabPage8.Location = New System.Drawing.Point(4, 22)
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.Size = New System.Drawing.Size(723, 545)
        Me.TabPage8.TabIndex = 7
        Me.TabPage8.Text = "工期控制"
        Me.TabPage8.UseVisualStyleBackColor = True
        '
        'Grid8
        '
        Me.Grid8.CheckedImage = CType(resources.GetObject("Grid8.CheckedImage"), System.Drawing.Bitmap)
        Me.Grid8.DefaultFont = New System.Drawing.Font("宋体", 9.0!)
        Me.Grid8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid8.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Grid8.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Grid8.Location = New System.Drawing.Point(0, 0)
        Me.Grid8.Name = "Grid8"
        Me.Grid8.Size = New System.Drawing.Size(723, 545)
        Me.Grid8.TabIndex = 0
        Me.Grid8.UncheckedImage = CType(resources.GetObject("Grid8.UncheckedImage"), System.Drawing.Bitmap)
        '
        'KSJZX
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(731, 596)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "KSJZX"
        Me.Text = "K审价中心"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage7.ResumeLayout(False)
        Me.TabPage8.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Grid1 As FlexCell.Grid
    Friend WithEvents Grid2 As FlexCell.Grid
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents Grid3 As FlexCell.Grid
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents Grid4 As FlexCell.Grid
    Friend WithEvents Grid5 As FlexCell.Grid
    Friend WithEvents Grid6 As FlexCell.Grid
    Friend WithEvents TabPage7 As System.Windows.Forms.TabPage
    Friend WithEvents Grid7 As FlexCell.Grid
    Friend WithEvents TabPage8 As System.Windows.Forms.TabPage
    Friend WithEvents Grid8 As FlexCell.Grid
    Friend WithEvents 打开OToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents 打印PToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
End Class
