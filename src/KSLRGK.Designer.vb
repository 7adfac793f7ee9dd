<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class KSLRGK
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(KSLRGK))
        Me.GroupBox15 = New System.Windows.Forms.GroupBox()
        Me.BG_RGDJJS = New FlexCell.Grid()
        Me.CheckBox17 = New System.Windows.Forms.CheckBox()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.GroupBox15.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox15
        '
        Me.GroupBox15.Controls.Add(Me.BG_RGDJJS)
        Me.GroupBox15.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox15.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.Size = New System.Drawing.Size(575, 525)
        Me.GroupBox15.TabIndex = 1
        Me.GroupBox15.TabStop = False
        Me.GroupBox15.Text = "人工单价计算表"
        '
        'BG_RGDJJS
        '
        Me.BG_RGDJJS.BackColorFixedSel = System.Drawing.Color.LightSkyBlue
        Me.BG_RGDJJS.CheckedImage = CType(resources.GetObject("BG_RGDJJS.CheckedImage"), System.Drawing.Bitmap)
        Me.BG_RGDJJS.Cols = 7
        Me.BG_RGDJJS.DefaultFont = New System.Drawing.Font("宋体", 9.0!)
        Me.BG_RGDJJS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BG_RGDJJS.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.BG_RGDJJS.Location = New System.Drawing.Point(3, 17)
        Me.BG_RGDJJS.Name = "BG_RGDJJS"
        Me.BG_RGDJJS.Size = New System.Drawing.Size(569, 505)
        Me.BG_RGDJJS.TabIndex = 0
        Me.BG_RGDJJS.UncheckedImage = CType(resources.GetObject("BG_RGDJJS.UncheckedImage"), System.Drawing.Bitmap)
        '
        'CheckBox17
        '
        Me.CheckBox17.AutoSize = True
        Me.CheckBox17.Location = New System.Drawing.Point(3, 16)
        Me.CheckBox17.Name = "CheckBox17"
        Me.CheckBox17.Size = New System.Drawing.Size(120, 16)
        Me.CheckBox17.TabIndex = 1
        Me.CheckBox17.Text = "启用人工单价计算"
        Me.CheckBox17.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Left
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.CheckBox17)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.GroupBox15)
        Me.SplitContainer1.Size = New System.Drawing.Size(575, 568)
        Me.SplitContainer1.SplitterDistance = 39
        Me.SplitContainer1.TabIndex = 2
        '
        'KSLRGK
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(580, 568)
        Me.Controls.Add(Me.SplitContainer1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "KSLRGK"
        Me.Text = "K水电人工"
        Me.GroupBox15.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox15 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox17 As System.Windows.Forms.CheckBox
    Friend WithEvents BG_RGDJJS As FlexCell.Grid
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
End Class
