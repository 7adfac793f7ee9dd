<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PLSZJSKTBM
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
    Me.Label1 = New System.Windows.Forms.Label()
    Me.TextBox1 = New System.Windows.Forms.TextBox()
    Me.Button1 = New System.Windows.Forms.Button()
    Me.Grid1 = New FlexCell.Grid()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.TextBox2 = New System.Windows.Forms.TextBox()
    Me.Button2 = New System.Windows.Forms.Button()
    Me.ComboBox1 = New System.Windows.Forms.ComboBox()
    Me.SuspendLayout()
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Location = New System.Drawing.Point(12, 9)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(53, 12)
    Me.Label1.TabIndex = 0
    Me.Label1.Text = "索引方式"
    '
    'TextBox1
    '
    Me.TextBox1.Location = New System.Drawing.Point(152, 7)
    Me.TextBox1.Name = "TextBox1"
    Me.TextBox1.Size = New System.Drawing.Size(91, 21)
    Me.TextBox1.TabIndex = 2
    '
    'Button1
    '
    Me.Button1.Location = New System.Drawing.Point(249, 7)
    Me.Button1.Name = "Button1"
    Me.Button1.Size = New System.Drawing.Size(75, 23)
    Me.Button1.TabIndex = 3
    Me.Button1.Text = "关键字查找"
    Me.Button1.UseVisualStyleBackColor = True
    '
    'Grid1
    '
    Me.Grid1.CheckedImage = Nothing
    Me.Grid1.DefaultFont = New System.Drawing.Font("宋体", 9!)
    Me.Grid1.Font = New System.Drawing.Font("宋体", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
    Me.Grid1.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.Grid1.Location = New System.Drawing.Point(3, 35)
    Me.Grid1.Name = "Grid1"
    Me.Grid1.Size = New System.Drawing.Size(702, 448)
    Me.Grid1.TabIndex = 4
    Me.Grid1.UncheckedImage = Nothing
    '
    'Label2
    '
    Me.Label2.AutoSize = True
    Me.Label2.Location = New System.Drawing.Point(408, 11)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(77, 12)
    Me.Label2.TabIndex = 5
    Me.Label2.Text = "技术条款编码"
    '
    'TextBox2
    '
    Me.TextBox2.Location = New System.Drawing.Point(491, 8)
    Me.TextBox2.Name = "TextBox2"
    Me.TextBox2.Size = New System.Drawing.Size(100, 21)
    Me.TextBox2.TabIndex = 6
    '
    'Button2
    '
    Me.Button2.Location = New System.Drawing.Point(602, 5)
    Me.Button2.Name = "Button2"
    Me.Button2.Size = New System.Drawing.Size(75, 23)
    Me.Button2.TabIndex = 7
    Me.Button2.Text = "确定"
    Me.Button2.UseVisualStyleBackColor = True
    '
    'ComboBox1
    '
    Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.ComboBox1.Items.AddRange(New Object() {"清单名称", "项目特征", "清单编码"})
    Me.ComboBox1.Location = New System.Drawing.Point(71, 6)
    Me.ComboBox1.Name = "ComboBox1"
    Me.ComboBox1.Size = New System.Drawing.Size(75, 20)
    Me.ComboBox1.TabIndex = 1
    '
    'PLSZJSKTBM
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(707, 487)
    Me.Controls.Add(Me.Button2)
    Me.Controls.Add(Me.TextBox2)
    Me.Controls.Add(Me.Label2)
    Me.Controls.Add(Me.Grid1)
    Me.Controls.Add(Me.Button1)
    Me.Controls.Add(Me.TextBox1)
    Me.Controls.Add(Me.ComboBox1)
    Me.Controls.Add(Me.Label1)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "PLSZJSKTBM"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "批量设置技术条款编码"
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Grid1 As FlexCell.Grid
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
End Class
