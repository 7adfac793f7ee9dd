Imports FlexCell
Public Class CLASSDECL
    ''' <summary>
    ''' Writes "1" into column 8 of every grid row whose column 1 is non-empty, starting at row 1 so
    ''' row 0 is skipped.
    ''' </summary>
    Sub dexs()
        ' On Error Resume Next
        Dim t
        Dim i As Short
        t = F_TQDE.Grid1
        For i = 1 To t.Rows - 1
            If t.Cell(i, 1).Text <> "" Then
                t.Cell(i, 8).Text = "1"
            End If
        Next i
    End Sub
End Class
Public Class DEJZCLXZ
    Public Sub dejzcl(ByRef demc As String)
        ' On Error Resume Next
        Dim t
        Dim i As Integer
        t = F_TQDE.Grid1
        ' Two bottom-up passes: this one opens F_HNTSJXZ for category 20 or 50 rows whose CLHX
        ' result is concrete or mortar, and the second opens the other dialogs, so one row can
        ' prompt twice.
        For i = t.Rows - 1 To 1 Step -1
            t.Cell(i, 1).SetFocus()
            Select Case DM.gljfl(t.Cell(i, 1).Text)
                Case 20, 50
                    '混凝土框
                    If CLHX(t.Cell(i, 1).Text) <> "" Then
                        Select Case (CLHX(t.Cell(i, 1).Text))
                            Case "混凝土", "砂浆"
                                F_HNTSJXZ.LX = CLHX(t.Cell(i, 1).Text)
                                F_HNTSJXZ.ShowDialog()
                        End Select
                    End If
            End Select
        Next i
        For i = t.Rows - 1 To 1 Step -1
            t.Cell(i, 1).SetFocus()
            Select Case DM.gljfl(t.Cell(i, 1).Text)
                Case 20, 50
                    ' Unlike the first pass, these rows also need a nonzero column 6 value.
                    If CLHX(t.Cell(i, 1).Text) <> "" And t.Cell(i, 6).DoubleValue <> 0 Then
                        F_CLXZXT.LX = CLHX(t.Cell(i, 1).Text)
                        F_CLXZXT.ShowDialog()
                    End If
                Case 30
                    If CLHX(t.Cell(i, 1).Text) <> "" Then
                        Select Case CLHX(t.Cell(i, 1).Text)
                            ' "S", "D" and "F" open no dialog; any other non-empty result goes to
                            ' F_JXBZ together with demc.
                            Case "S"
                            Case "D"
                            Case "F"
                            Case Else
                                F_JXBZ.LX = CLHX(t.Cell(i, 1).Text)
                                F_JXBZ.de = demc
                                F_JXBZ.ShowDialog()
                        End Select
                    End If
            End Select
        Next i
        t = Nothing
    End Sub
End Class
