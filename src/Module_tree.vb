Module Module_tree
    ''' <summary>
    ''' Scans GridM upward from the last row to row 1 and clicks only the last row that has a 树序号.
    ''' With no such row, nothing happens.
    ''' </summary>
    Public Sub Jllevel()
        Dim mstring As String
        Dim mystring, myresult As String
        Dim i As Integer
        '定义程序中所需的变量
        With FXMQD

            For i = .GridM.Rows - 1 To 1 Step -1

                If .GridM.Cell(i, GRID_COL("树序号")).Text <> "" Then
                    .GridM_Click(i, GetMGIDbyrow(i, GRID_COL("树序号")), GetMGIDbyrow(i, GRID_COL("树序号")))
                    Exit For
                End If

            Next

        End With
    End Sub
End Module
