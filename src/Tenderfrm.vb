''' <summary>
''' One form serves several import and export jobs, chosen by the shared ZT_FormType value, which
''' must be set before the form opens. The Shown handler sets the caption, label, button text and
''' height for the mode. Button1 opens a save or open dialog for the same mode and puts the chosen
''' path in TextBox1. Button2 calls DOGN and then LoadPlugform only when three checks pass. Button3
''' checks the file in TextBox1 against an XSD and shows the result in TextBox2.
''' </summary>
Public Class Tenderfrm
    Private Sub Tenderfrm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        ' Modes 5 and 7 get a height of 270, while the others get 165. Any other value leaves the
        ' designer's text and size unchanged.
        Select Case ZT_FormType
            Case 1
                ' Int truncates ZT_AreaID. Listed areas get "bill" wording and all others get
                ' "project" wording. Button1_Click repeats this list, so the two lists must stay
                ' identical.
                Select Case Int(ZT_AreaID)
                    Case 54, 78, 79, 49, 33, 80, 73, 56, 86, 69, 91, 92, 96, 57, 102, 108, 116, 118
                        Me.Text = ZT_AreaName & "招标清单导出"
                        Me.Label1.Text = "招标清单路径："
                    Case Else
                        Me.Text = ZT_AreaName & "招标项目导出"
                        Me.Label1.Text = "招标项目路径："
                End Select
                Me.Button2.Text = "开始导出"
                Me.Height = 165
            Case 2
                Me.Text = ZT_AreaName & "招标文件导入"
                Me.Label1.Text = "招标文件路径："
                Me.Button2.Text = "开始导入"
                Me.Height = 165
            Case 4
                Me.Text = ZT_AreaName & "组件文件导出"
                Me.Label1.Text = "组价文件路径："
                Me.Button2.Text = "开始导出"
                Me.Height = 165
            Case 5
                Me.Text = ZT_AreaName & "招标清单XML导出"
                Me.Label1.Text = "招标清单路径："
                Me.Button2.Text = "开始导出"
                Me.Height = 270
            Case 6
                Me.Text = ZT_AreaName & "招标清单XML导入"
                Me.Label1.Text = "招标清单路径："
                Me.Button2.Text = "开始导入"
                Me.Height = 165
            Case 7
                Me.Text = ZT_AreaName & "投标清单XML导出"
                Me.Label1.Text = "投标清单路径："
                Me.Button2.Text = "开始导出"
                Me.Height = 270
            Case Else
        End Select
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim myNewDialog As SaveFileDialog
        Dim myOpenFile As OpenFileDialog
        ' Both dialogs are built on every click, but only the one that fits the mode is shown.
        myNewDialog = New SaveFileDialog
        myOpenFile = New OpenFileDialog

        Select Case ZT_FormType
            Case 1
                Select Case Int(ZT_AreaID)
                    ' This list must match the one in the Shown handler, or the title and file
                    ' extension will disagree with the form's caption.
                    Case 54, 78, 79, 49, 33, 80, 73, 56, 86, 69, 91, 92, 96, 57, 102, 108, 116, 118
                        myNewDialog.Title = "选择招标清单保存路径"
                        myNewDialog.Filter = "浙江水利(*.招标清单)|*.招标清单|all files(*.*)|*.*"
                        myNewDialog.DefaultExt = "招标清单"
                    Case Else
                        myNewDialog.Title = "选择招标项目保存路径"
                        myNewDialog.Filter = "浙江水利(*.招标项目)|*.招标项目|all files(*.*)|*.*"
                        myNewDialog.DefaultExt = "招标项目"
                End Select
            Case 2
                myOpenFile.Title = "选择招标文件"
                Select Case Int(ZT_AreaID)
                    ' Area 66 offers only the 电子清单 filter. Other areas list 招标文件 first, so
                    ' FilterIndex 1 makes it the default.
                    Case 66
                        myOpenFile.Filter = "电子清单(*.电子清单)|*.电子清单|all files(*.*)|*.*"
                        myOpenFile.DefaultExt = "电子清单"
                    Case Else
                        myOpenFile.Filter = "浙江水利(*.招标文件)|*.招标文件|电子清单(*.电子清单)|*.电子清单|all files(*.*)|*.*"
                        myOpenFile.DefaultExt = "招标文件"
                End Select
            Case 4
                myNewDialog.Title = "选择组件文件保存路径"
                myNewDialog.Filter = "浙江水利(*.组价文件)|*.组价文件|all files(*.*)|*.*"
                myNewDialog.DefaultExt = "组价文件"
                ' The suggested name joins two project values with a hyphen. For example, "A" and
                ' "B" become "A-B".
                myNewDialog.FileName = GetPValuebyCode("GCMC") & "-" & GetPValuebyCode("TBRMC")
            Case 5
                myNewDialog.Title = "选择招标清单保存路径"
                myNewDialog.Filter = "浙江水利(*.ajzb)|*.ajzb|all files(*.*)|*.*"
                myNewDialog.DefaultExt = "ajzb"
            Case 6
                myOpenFile.Title = "选择招标清单导入路径"
                myOpenFile.Filter = "浙江水利(*.ajzb)|*.ajzb|all files(*.*)|*.*"
                myOpenFile.DefaultExt = "ajzb"
            Case 7
                myNewDialog.Title = "选择投标清单保存路径"
                myNewDialog.Filter = "浙江水利(*.ajtb)|*.ajtb|all files(*.*)|*.*"
                myNewDialog.DefaultExt = "ajtb"
            Case Else
        End Select
        ' This grouping must match the first switch. Modes 1, 4, 5 and 7 set up the save dialog,
        ' and modes 2 and 6 set up the open dialog. Cancelling leaves TextBox1 as it was.
        Select Case ZT_FormType
            Case 1, 4, 5, 7
                myNewDialog.FilterIndex = 1
                myNewDialog.OverwritePrompt = True
                If myNewDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Me.TextBox1.Text = myNewDialog.FileName
                End If
            Case 2, 6
                myOpenFile.FilterIndex = 1
                If myOpenFile.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Me.TextBox1.Text = myOpenFile.FileName
                End If
            Case Else
        End Select
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim DogType As Integer
        DogType = Dog.f1()
        ' VB's And does not short-circuit, so all three checks run, including Dog.f5, even when an
        ' earlier check already failed.
        If DogType = 1 And NetDog.RetCod = 0 And Dog.f5(1, 18) = 1 Then
            Call DOGN()
            Call LoadPlugform()
        Else
            MsgBox("没检测到加密狗，请查看")
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' An empty path and a missing file are each caught here with a message before any
        ' validation runs.
        If Me.TextBox1.Text = "" Then
            MsgBox("文件还未生成！")
            Exit Sub
        End If
        If My.Computer.FileSystem.FileExists(Me.TextBox1.Text) = False Then
            MsgBox("文件不存在！")
            Exit Sub
        End If
        ' The schema path is built from the program's startup folder. Whatever XMLDSX returns is
        ' shown in TextBox2 unchanged.
        Me.TextBox2.Text = XMLCHECK.XMLDSX(Me.TextBox1.Text, Application.StartupPath & "\DZJK\hzaj.xsd")
    End Sub
End Class
