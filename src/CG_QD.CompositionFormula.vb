' Builds a text formula for one row of the grid FXMQD.GridM that expresses the row's amount
' through the rows beneath it in the m_Root tree. Both functions first redirect a "引用单价" row to
' the grid row whose column 2 tag equals its column 15 tag. They then map that row to a tree node
' by adding one. They return an empty string when no node exists, when column 3, 6 or 12 is empty,
' or when DEMC accepts column 23. GetCom_Formula sums the children's parts, each weighted by its
' share of the amount, while GetCom_Formula_HZAJ only wraps column 35.
Partial Public Class CG_QD
    '供外部调用,返回合计表中每行
    Public Function GetCom_Formula(ByVal ARow As Integer) As String
        Dim i As Integer
        Dim pNode As Node
        Dim iCurRow As Integer
        Dim iTmp As Integer
        Dim pNode1 As Node
        Dim dTmp As Double
        Dim sTmp As String

        sTmp = ""
        With FXMQD.GridM
            iCurRow = ARow
            '如果是混凝土等配比材料的单价需要特殊处理
            If .Cell(ARow, 23).Text = "引用单价" And Val(.Cell(ARow, 15).Tag) <> 0 Then
                iTmp = CInt(.Cell(ARow, 15).Tag)
                For i = 1 To .Rows - 1
                    If iTmp = CDbl(.Cell(i, 2).Tag) Then
                        iCurRow = i
                        Exit For
                    End If
                Next
            End If
            ' Tree indices are one above grid rows, so children are mapped back with AbsIndex - 1.
            pNode = m_Root.FindNode(iCurRow + 1)
            If pNode Is Nothing Then
                GetCom_Formula = sTmp
                Exit Function
            End If
            If .Cell(ARow, 3).Text <> "" And .Cell(ARow, 6).Text <> "" And .Cell(ARow, 12).Text <> "" And Not DEMC(.Cell(ARow, 23).Text) Then
                dTmp = .Cell(iCurRow, 12).DoubleValue '根据总金额
                ' A zero total would make every share a division by zero, so the function stops
                ' with an empty formula.
                If dTmp = 0 Then Return sTmp
                For i = 1 To pNode.ChildrenCount
                    pNode1 = pNode.Nodes.Item(i)
                    If pNode1 Is Nothing = False Then
                        If DEMC(.Cell(pNode1.AbsIndex - 1, 23).Text) Then '最后一行是否是组成部分，或综合，或详细计算
                            ' The first part opens the formula, and each later part is joined with
                            ' "+".
                            If sTmp = "" Then
                                ' The share is rounded to three places and then loses trailing
                                ' zeros. A child with 250 in column 12 under a total of 1000 gives
                                ' "(part)*0.25", where the part text comes from the child's column
                                ' 43 tag.
                                sTmp = "(" & .Cell(pNode1.AbsIndex - 1, 43).Tag.ToString() & ")*" & Format$(Val(FormatNumber(.Cell(pNode1.AbsIndex - 1, 12).DoubleValue / dTmp, 3)), "0.###")
                            Else
                                sTmp = sTmp & "+" & "(" & .Cell(pNode1.AbsIndex - 1, 43).Tag.ToString() & ")*" & Format$(Val(FormatNumber(.Cell(pNode1.AbsIndex - 1, 12).DoubleValue / dTmp, 3)), "0.###")
                            End If
                        Else
                            Select Case .Cell(iCurRow, 21).Tag
                                Case "51", "52", "521", "522", "53", "415"
                                    ' Under these codes an ordinary child adds nothing, so the DEMC
                                    ' children's parts stay in whatever order the children come.
                                Case Else
                                    ' Children with zero in column 15 are left out. The others
                                    ' appear as "(name：price元)*share", with the share rounded as
                                    ' above.
                                    If .Cell(pNode1.AbsIndex - 1, 15).DoubleValue <> 0 Then
                                        If sTmp = "" Then
                                            sTmp = "(" & .Cell(pNode1.AbsIndex - 1, 6).Text & "：" & .Cell(pNode1.AbsIndex - 1, 15).Text & "元)*" & Format$(Val(FormatNumber(.Cell(pNode1.AbsIndex - 1, 12).DoubleValue / dTmp, 3)), "0.###")
                                        Else
                                            sTmp = sTmp & "+" & "(" & .Cell(pNode1.AbsIndex - 1, 6).Text & "：" & .Cell(pNode1.AbsIndex - 1, 15).Text & "元)*" & Format$(Val(FormatNumber(.Cell(pNode1.AbsIndex - 1, 12).DoubleValue / dTmp, 3)), "0.###")
                                        End If
                                    End If
                            End Select
                        End If
                    End If
                Next i
            Else
                GetCom_Formula = sTmp
                Exit Function
            End If
        End With
        Return sTmp
    End Function
    Public Function GetCom_Formula_HZAJ(ByVal ARow As Integer) As String
        Dim i As Integer
        Dim pNode As Node
        Dim iCurRow As Integer
        Dim iTmp As Integer
        Dim sTmp As String

        sTmp = ""
        With FXMQD.GridM
            iCurRow = ARow
            '如果是混凝土等配比材料的单价需要特殊处理
            If .Cell(ARow, 23).Text = "引用单价" And Val(.Cell(ARow, 15).Tag) <> 0 Then
                iTmp = CInt(.Cell(ARow, 15).Tag)
                For i = 1 To .Rows - 1
                    If iTmp = CDbl(.Cell(i, 2).Tag) Then
                        iCurRow = i
                        Exit For
                    End If
                Next
            End If
            pNode = m_Root.FindNode(iCurRow + 1)
            If pNode Is Nothing Then
                GetCom_Formula_HZAJ = sTmp
                Exit Function
            End If
            ' Here the node found above serves only as an existence check, and its children are
            ' not read.
            If .Cell(ARow, 3).Text <> "" And .Cell(ARow, 6).Text <> "" And .Cell(ARow, 12).Text <> "" And Not DEMC(.Cell(ARow, 23).Text) Then
                ' A non-empty column 35 becomes the whole formula with factor 1, as "(text)*1".
                ' Otherwise the fixed text "估价" is returned.
                If .Cell(ARow, 35).Text <> "" Then
                    sTmp = "(" & .Cell(ARow, 35).Text & ")*1"
                Else
                    sTmp = "估价"
                End If
            Else
                GetCom_Formula_HZAJ = sTmp
                Exit Function
            End If
        End With
        Return sTmp
    End Function
End Class
