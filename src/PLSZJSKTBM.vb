' Searches FXMQD.GridM for rows whose chosen column contains a keyword and lists the hits in
' Grid1. It then writes TextBox2's text into column 19 of every listed row still marked "1" in
' column 7. Hidden column 1 of Grid1 holds each hit's source row number, which links the hit back
' to its row.
Imports garvidor.Module4

Public Class PLSZJSKTBM

  Sub New()

    ' 此调用是设计器所必需的。
    InitializeComponent()


    ' 在 InitializeComponent() 调用之后添加任何初始化。
    With Grid1
      .OpenFile(Application.StartupPath + "\FLEXGRID\DEAF\技术条款编码.flx")
      If PublicValue.RunOnVista Then .FixedRowColStyle = FlexCell.FixedRowColStyleEnum.BandedRows
      .Column(1).Visible = False
      
    End With
    Me.ComboBox1.Text = "清单名称"
  End Sub

  Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
    Grid1.Rows = 1
    Dim LS2 As Short
    With FXMQD.GridM
      ' Maps the search type to a source column: name is 6, features is 7 and code is 5.
      Select Case ComboBox1.Text
        Case "清单名称"
          LS2 = 6
        Case "项目特征"
          LS2 = 7
        Case "清单编码"
          LS2 = 5
        Case ""
          MsgBox("请选择索引类型")
          Exit Sub
      End Select
      If TextBox1.Text = "" Then
        MsgBox("请填写关键字")
        Exit Sub
      End If
      ' Scanning starts at row CZ. Each hit is added with its source row number first and "1"
      ' last, so a hit in row 12 starts out marked and Button2 writes to row 12.
      For i = CZ To FXMQD.GridM.Rows - 1
        If InStr(1, FXMQD.GridM.Cell(i, LS2).Text, Me.TextBox1.Text) <> 0 Then
          Me.Grid1.AddItem(CStr(i) & Chr(9) & FXMQD.GridM.Cell(i, 3).Text & Chr(9) & _
                           FXMQD.GridM.Cell(i, 5).Text & Chr(9) & _
                           FXMQD.GridM.Cell(i, 6).Text & Chr(9) & _
                           FXMQD.GridM.Cell(i, 7).Text & Chr(9) & _
                           FXMQD.GridM.Cell(i, 10).Text & Chr(9) & "1", True)

        End If
      Next
    End With
  End Sub

  Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
    With Me.Grid1
      For i = 1 To .Rows - 1
        If .Cell(i, 7).Text = "1" Then
          ' The stored row-number text is used as the row index into FXMQD.GridM.
          FXMQD.GridM.Cell(.Cell(i, 1).Text, 19).Text = Me.TextBox2.Text
        End If
      Next
    End With
    MsgBox("批量填写完毕！请检查")
  End Sub
End Class
