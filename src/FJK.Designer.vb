<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FJK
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FJK))
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.SplitContainer20 = New System.Windows.Forms.SplitContainer
        Me.GroupBox17 = New System.Windows.Forms.GroupBox
        Me.BG_FJJS = New FlexCell.Grid
        Me.GroupBox16 = New System.Windows.Forms.GroupBox
        Me.Label41 = New System.Windows.Forms.Label
        Me.Label40 = New System.Windows.Forms.Label
        Me.TextBox22 = New System.Windows.Forms.TextBox
        Me.Label39 = New System.Windows.Forms.Label
        Me.TextBox18 = New System.Windows.Forms.TextBox
        Me.Label38 = New System.Windows.Forms.Label
        Me.TextBox10 = New System.Windows.Forms.TextBox
        Me.Label37 = New System.Windows.Forms.Label
        Me.DomainUpDown2 = New System.Windows.Forms.DomainUpDown
        Me.Label35 = New System.Windows.Forms.Label
        Me.Panel6.SuspendLayout()
        Me.SplitContainer20.Panel1.SuspendLayout()
        Me.SplitContainer20.SuspendLayout()
        Me.GroupBox17.SuspendLayout()
        Me.GroupBox16.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.SplitContainer20)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel6.Location = New System.Drawing.Point(0, 0)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(831, 466)
        Me.Panel6.TabIndex = 7
        '
        'SplitContainer20
        '
        Me.SplitContainer20.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer20.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer20.IsSplitterFixed = True
        Me.SplitContainer20.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer20.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.SplitContainer20.Name = "SplitContainer20"
        '
        'SplitContainer20.Panel1
        '
        Me.SplitContainer20.Panel1.Controls.Add(Me.GroupBox17)
        Me.SplitContainer20.Panel1.Controls.Add(Me.GroupBox16)
        Me.SplitContainer20.Size = New System.Drawing.Size(831, 466)
        Me.SplitContainer20.SplitterDistance = 600
        Me.SplitContainer20.SplitterWidth = 3
        Me.SplitContainer20.TabIndex = 4
        '
        'GroupBox17
        '
        Me.GroupBox17.Controls.Add(Me.BG_FJJS)
        Me.GroupBox17.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox17.Location = New System.Drawing.Point(0, 80)
        Me.GroupBox17.Name = "GroupBox17"
        Me.GroupBox17.Size = New System.Drawing.Size(600, 386)
        Me.GroupBox17.TabIndex = 3
        Me.GroupBox17.TabStop = False
        Me.GroupBox17.Text = "空压机列表"
        '
        'BG_FJJS
        '
        Me.BG_FJJS.CheckedImage = CType(resources.GetObject("BG_FJJS.CheckedImage"), System.Drawing.Bitmap)
        Me.BG_FJJS.DefaultFont = New System.Drawing.Font("宋体", 9.0!)
        Me.BG_FJJS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BG_FJJS.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.BG_FJJS.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BG_FJJS.ImeMode = System.Windows.Forms.ImeMode.KatakanaHalf
        Me.BG_FJJS.Location = New System.Drawing.Point(3, 17)
        Me.BG_FJJS.Name = "BG_FJJS"
        Me.BG_FJJS.Size = New System.Drawing.Size(594, 366)
        Me.BG_FJJS.TabIndex = 1
        Me.BG_FJJS.UncheckedImage = CType(resources.GetObject("BG_FJJS.UncheckedImage"), System.Drawing.Bitmap)
        '
        'GroupBox16
        '
        Me.GroupBox16.Controls.Add(Me.Label41)
        Me.GroupBox16.Controls.Add(Me.Label40)
        Me.GroupBox16.Controls.Add(Me.TextBox22)
        Me.GroupBox16.Controls.Add(Me.Label39)
        Me.GroupBox16.Controls.Add(Me.TextBox18)
        Me.GroupBox16.Controls.Add(Me.Label38)
        Me.GroupBox16.Controls.Add(Me.TextBox10)
        Me.GroupBox16.Controls.Add(Me.Label37)
        Me.GroupBox16.Controls.Add(Me.DomainUpDown2)
        Me.GroupBox16.Controls.Add(Me.Label35)
        Me.GroupBox16.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox16.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox16.Name = "GroupBox16"
        Me.GroupBox16.Size = New System.Drawing.Size(600, 80)
        Me.GroupBox16.TabIndex = 2
        Me.GroupBox16.TabStop = False
        Me.GroupBox16.Text = "参数表"
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(90, 53)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(29, 12)
        Me.Label41.TabIndex = 9
        Me.Label41.Text = "单价"
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(6, 53)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(89, 12)
        Me.Label40.TabIndex = 8
        Me.Label40.Text = "施工用风单价："
        '
        'TextBox22
        '
        Me.TextBox22.Location = New System.Drawing.Point(522, 22)
        Me.TextBox22.Name = "TextBox22"
        Me.TextBox22.Size = New System.Drawing.Size(38, 21)
        Me.TextBox22.TabIndex = 7
        Me.TextBox22.Text = "0.02"
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(427, 26)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(89, 12)
        Me.Label39.TabIndex = 6
        Me.Label39.Text = "设备维修摊销费"
        '
        'TextBox18
        '
        Me.TextBox18.Location = New System.Drawing.Point(374, 22)
        Me.TextBox18.Name = "TextBox18"
        Me.TextBox18.Size = New System.Drawing.Size(38, 21)
        Me.TextBox18.TabIndex = 5
        Me.TextBox18.Text = "0.8"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(291, 26)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(77, 12)
        Me.Label38.TabIndex = 4
        Me.Label38.Text = "能量利用系数"
        '
        'TextBox10
        '
        Me.TextBox10.Location = New System.Drawing.Point(243, 22)
        Me.TextBox10.Name = "TextBox10"
        Me.TextBox10.Size = New System.Drawing.Size(38, 21)
        Me.TextBox10.TabIndex = 3
        Me.TextBox10.Text = "1"
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(160, 26)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(77, 12)
        Me.Label37.TabIndex = 2
        Me.Label37.Text = "时间利用系数"
        '
        'DomainUpDown2
        '
        Me.DomainUpDown2.Items.Add("5")
        Me.DomainUpDown2.Items.Add("6")
        Me.DomainUpDown2.Items.Add("7")
        Me.DomainUpDown2.Items.Add("8")
        Me.DomainUpDown2.Items.Add("9")
        Me.DomainUpDown2.Items.Add("10")
        Me.DomainUpDown2.Items.Add("11")
        Me.DomainUpDown2.Items.Add("12")
        Me.DomainUpDown2.Items.Add("13")
        Me.DomainUpDown2.Items.Add("14")
        Me.DomainUpDown2.Items.Add("15")
        Me.DomainUpDown2.Location = New System.Drawing.Point(119, 21)
        Me.DomainUpDown2.Name = "DomainUpDown2"
        Me.DomainUpDown2.Size = New System.Drawing.Size(33, 21)
        Me.DomainUpDown2.TabIndex = 1
        Me.DomainUpDown2.Text = "8"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(6, 25)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(107, 12)
        Me.Label35.TabIndex = 0
        Me.Label35.Text = "管路风量损失率(%)"
        '
        'FJK
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(831, 466)
        Me.Controls.Add(Me.Panel6)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "FJK"
        Me.Text = "风价库"
        Me.Panel6.ResumeLayout(False)
        Me.SplitContainer20.Panel1.ResumeLayout(False)
        Me.SplitContainer20.ResumeLayout(False)
        Me.GroupBox17.ResumeLayout(False)
        Me.GroupBox16.ResumeLayout(False)
        Me.GroupBox16.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents SplitContainer20 As System.Windows.Forms.SplitContainer
    Friend WithEvents GroupBox17 As System.Windows.Forms.GroupBox
    Friend WithEvents BG_FJJS As FlexCell.Grid
    Friend WithEvents GroupBox16 As System.Windows.Forms.GroupBox
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents TextBox22 As System.Windows.Forms.TextBox
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents TextBox18 As System.Windows.Forms.TextBox
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents DomainUpDown2 As System.Windows.Forms.DomainUpDown
    Friend WithEvents Label35 As System.Windows.Forms.Label
End Class
