<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SJK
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SJK))
        Me.Panel7 = New System.Windows.Forms.Panel
        Me.SplitContainer22 = New System.Windows.Forms.SplitContainer
        Me.GroupBox20 = New System.Windows.Forms.GroupBox
        Me.BG_SJJS = New FlexCell.Grid
        Me.GroupBox19 = New System.Windows.Forms.GroupBox
        Me.Label42 = New System.Windows.Forms.Label
        Me.Label43 = New System.Windows.Forms.Label
        Me.TextBox23 = New System.Windows.Forms.TextBox
        Me.Label44 = New System.Windows.Forms.Label
        Me.TextBox24 = New System.Windows.Forms.TextBox
        Me.Label45 = New System.Windows.Forms.Label
        Me.TextBox25 = New System.Windows.Forms.TextBox
        Me.Label46 = New System.Windows.Forms.Label
        Me.DomainUpDown3 = New System.Windows.Forms.DomainUpDown
        Me.Label47 = New System.Windows.Forms.Label
        Me.Panel7.SuspendLayout()
        Me.SplitContainer22.Panel1.SuspendLayout()
        Me.SplitContainer22.SuspendLayout()
        Me.GroupBox20.SuspendLayout()
        Me.GroupBox19.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.SplitContainer22)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel7.Location = New System.Drawing.Point(0, 0)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(739, 442)
        Me.Panel7.TabIndex = 6
        '
        'SplitContainer22
        '
        Me.SplitContainer22.Dock = System.Windows.Forms.DockStyle.Left
        Me.SplitContainer22.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer22.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer22.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.SplitContainer22.Name = "SplitContainer22"
        '
        'SplitContainer22.Panel1
        '
        Me.SplitContainer22.Panel1.Controls.Add(Me.GroupBox20)
        Me.SplitContainer22.Panel1.Controls.Add(Me.GroupBox19)
        Me.SplitContainer22.Size = New System.Drawing.Size(705, 442)
        Me.SplitContainer22.SplitterDistance = 677
        Me.SplitContainer22.SplitterWidth = 3
        Me.SplitContainer22.TabIndex = 5
        '
        'GroupBox20
        '
        Me.GroupBox20.Controls.Add(Me.BG_SJJS)
        Me.GroupBox20.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox20.Location = New System.Drawing.Point(0, 80)
        Me.GroupBox20.Name = "GroupBox20"
        Me.GroupBox20.Size = New System.Drawing.Size(677, 362)
        Me.GroupBox20.TabIndex = 4
        Me.GroupBox20.TabStop = False
        Me.GroupBox20.Text = "水泵列表"
        '
        'BG_SJJS
        '
        Me.BG_SJJS.CheckedImage = CType(resources.GetObject("BG_SJJS.CheckedImage"), System.Drawing.Bitmap)
        Me.BG_SJJS.DefaultFont = New System.Drawing.Font("宋体", 9.0!)
        Me.BG_SJJS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BG_SJJS.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.BG_SJJS.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BG_SJJS.Location = New System.Drawing.Point(3, 17)
        Me.BG_SJJS.Name = "BG_SJJS"
        Me.BG_SJJS.Size = New System.Drawing.Size(671, 342)
        Me.BG_SJJS.TabIndex = 1
        Me.BG_SJJS.UncheckedImage = CType(resources.GetObject("BG_SJJS.UncheckedImage"), System.Drawing.Bitmap)
        '
        'GroupBox19
        '
        Me.GroupBox19.Controls.Add(Me.Label42)
        Me.GroupBox19.Controls.Add(Me.Label43)
        Me.GroupBox19.Controls.Add(Me.TextBox23)
        Me.GroupBox19.Controls.Add(Me.Label44)
        Me.GroupBox19.Controls.Add(Me.TextBox24)
        Me.GroupBox19.Controls.Add(Me.Label45)
        Me.GroupBox19.Controls.Add(Me.TextBox25)
        Me.GroupBox19.Controls.Add(Me.Label46)
        Me.GroupBox19.Controls.Add(Me.DomainUpDown3)
        Me.GroupBox19.Controls.Add(Me.Label47)
        Me.GroupBox19.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox19.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox19.Name = "GroupBox19"
        Me.GroupBox19.Size = New System.Drawing.Size(677, 80)
        Me.GroupBox19.TabIndex = 3
        Me.GroupBox19.TabStop = False
        Me.GroupBox19.Text = "参数表"
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(90, 53)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(29, 12)
        Me.Label42.TabIndex = 9
        Me.Label42.Text = "单价"
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(6, 53)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(89, 12)
        Me.Label43.TabIndex = 8
        Me.Label43.Text = "施工用水单价："
        '
        'TextBox23
        '
        Me.TextBox23.Location = New System.Drawing.Point(522, 22)
        Me.TextBox23.Name = "TextBox23"
        Me.TextBox23.Size = New System.Drawing.Size(38, 21)
        Me.TextBox23.TabIndex = 7
        Me.TextBox23.Text = "0.02"
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(427, 26)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(89, 12)
        Me.Label44.TabIndex = 6
        Me.Label44.Text = "设备维修摊销费"
        '
        'TextBox24
        '
        Me.TextBox24.Location = New System.Drawing.Point(374, 22)
        Me.TextBox24.Name = "TextBox24"
        Me.TextBox24.Size = New System.Drawing.Size(38, 21)
        Me.TextBox24.TabIndex = 5
        Me.TextBox24.Text = "0.8"
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(291, 26)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(77, 12)
        Me.Label45.TabIndex = 4
        Me.Label45.Text = "能量利用系数"
        '
        'TextBox25
        '
        Me.TextBox25.Location = New System.Drawing.Point(243, 22)
        Me.TextBox25.Name = "TextBox25"
        Me.TextBox25.Size = New System.Drawing.Size(38, 21)
        Me.TextBox25.TabIndex = 3
        Me.TextBox25.Text = "1"
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(160, 26)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(77, 12)
        Me.Label46.TabIndex = 2
        Me.Label46.Text = "时间利用系数"
        '
        'DomainUpDown3
        '
        Me.DomainUpDown3.Items.Add("5")
        Me.DomainUpDown3.Items.Add("6")
        Me.DomainUpDown3.Items.Add("7")
        Me.DomainUpDown3.Items.Add("8")
        Me.DomainUpDown3.Items.Add("9")
        Me.DomainUpDown3.Items.Add("10")
        Me.DomainUpDown3.Items.Add("11")
        Me.DomainUpDown3.Items.Add("12")
        Me.DomainUpDown3.Items.Add("13")
        Me.DomainUpDown3.Items.Add("14")
        Me.DomainUpDown3.Items.Add("15")
        Me.DomainUpDown3.Location = New System.Drawing.Point(119, 21)
        Me.DomainUpDown3.Name = "DomainUpDown3"
        Me.DomainUpDown3.Size = New System.Drawing.Size(33, 21)
        Me.DomainUpDown3.TabIndex = 1
        Me.DomainUpDown3.Text = "8"
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(6, 25)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(107, 12)
        Me.Label47.TabIndex = 0
        Me.Label47.Text = "管路水量损失率(%)"
        '
        'SJK
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(739, 442)
        Me.Controls.Add(Me.Panel7)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "SJK"
        Me.Text = "水价库"
        Me.Panel7.ResumeLayout(False)
        Me.SplitContainer22.Panel1.ResumeLayout(False)
        Me.SplitContainer22.ResumeLayout(False)
        Me.GroupBox20.ResumeLayout(False)
        Me.GroupBox19.ResumeLayout(False)
        Me.GroupBox19.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents SplitContainer22 As System.Windows.Forms.SplitContainer
    Friend WithEvents GroupBox20 As System.Windows.Forms.GroupBox
    Friend WithEvents BG_SJJS As FlexCell.Grid
    Friend WithEvents GroupBox19 As System.Windows.Forms.GroupBox
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents TextBox24 As System.Windows.Forms.TextBox
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents TextBox25 As System.Windows.Forms.TextBox
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents DomainUpDown3 As System.Windows.Forms.DomainUpDown
    Friend WithEvents Label47 As System.Windows.Forms.Label
End Class
