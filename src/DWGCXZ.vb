' Lets the user mark one grid row in column 3, then Button1 stores that row's hidden column 2 and
' column 1 texts in DWGCGUID and DWGCNAME.
Imports FlexCell
Public Class DWGCXZ

    Sub New()
        ' 此调用是设计器所必需的。
        InitializeComponent()
        With Grid1
            .OpenFile(Application.StartupPath & "\FLEXGRID\DEAF\标段选择.flx")
            ' Keeps only header row 0, which is why both loops start at row 1.
            .Rows = 1
            .Column(2).Visible = False
        End With
        ' 在 InitializeComponent() 调用之后添加任何初始化。
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        With Grid1
            ' If several rows are marked "1", the last one wins.
            For i = 1 To .Rows - 1
                If .Cell(i, 3).Text = "1" Then
                    DWGCGUID = .Cell(i, 2).Text
                    FrmMAIN.RJCSGRID.Cell(14, 2).Text = DWGCGUID '将标段GUID赋值给软件设置的标段GUID 用于导入时关联
                    DWGCNAME = .Cell(i, 1).Text
                End If
            Next
        End With
        If DWGCGUID = "" Then
            MsgBox("请选择")
        Else
            Me.Close()
            Me.Dispose()
        End If
    End Sub

    Private Sub Grid1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Grid1.MouseClick
        With sender
            If .ActiveCell.Col = 3 Then
                For i = 1 To .Rows - 1
                    ' Blanks column 3 in every other row, so at most one row stays marked.
                    If i <> .ActiveCell.Row Then
                        .Cell(i, 3).Text = ""
                    End If
                Next
            End If
        End With

    End Sub
End Class
