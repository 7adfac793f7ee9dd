''' <summary>
''' 招标文件更新（ZT_FormType 3）：TextBox1 新的招标文件，TextBox2 更新后工程的保存路径；
''' 开始更新时与 Tenderfrm 一样查加密狗，再由 LoadPlugform 交给本地区的 UpdateTender 类。
''' </summary>
Public Class UpdateTenderfrm
    Private Sub UpdateTenderfrm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Me.Text = ZT_AreaName & "招标文件更新"
        Me.ProgressBar1.Value = 0
        Me.Label2.Text = ""
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim myOpenFile As New OpenFileDialog
        myOpenFile.Title = "选择新的招标文件"
        Select Case Int(ZT_AreaID)
            Case 66
                myOpenFile.Filter = "电子清单(*.电子清单)|*.电子清单|all files(*.*)|*.*"
            Case 71
                myOpenFile.Filter = "浙江水利(*.ajzb)|*.ajzb|all files(*.*)|*.*"
            Case Else
                myOpenFile.Filter = "浙江水利(*.招标文件)|*.招标文件|电子清单(*.电子清单)|*.电子清单|all files(*.*)|*.*"
        End Select
        myOpenFile.FilterIndex = 1
        If myOpenFile.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.TextBox1.Text = myOpenFile.FileName
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim myNewDialog As New SaveFileDialog
        myNewDialog.Title = "选择更新后工程的保存路径"
        myNewDialog.Filter = "garvidor(*.qzp)|*.qzp|all files(*.*)|*.*"
        myNewDialog.FilterIndex = 1
        myNewDialog.OverwritePrompt = True
        If myNewDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.TextBox2.Text = myNewDialog.FileName
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim DogType As Integer
        DogType = Dog.f1()
        If DogType = 1 And NetDog.RetCod = 0 And Dog.f5(1, 18) = 1 Then
            Call DOGN()
            ZT_FormType = 3
            Call LoadPlugform()
        Else
            MsgBox("没检测到加密狗，请查看")
        End If
    End Sub
End Class
