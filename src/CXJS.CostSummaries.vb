' These CXJS members walk the rows of FlexCell grids and roll cell values into shared totals,
' formula strings and marker tags. Most read FXMQD.GridM, classifying rows by the column 23 text
' and the column 21 tag. m_Root.FindNode(row + 1) maps a grid row to its tree node, and a node's
' AbsIndex - 1 maps back to a row. Results go into shared fields such as YZSFBHJ, SZJ_RG and
' bxxmcost, or into cell Text and Tag values read by later steps. cgqd has to run before
' GetCom_Formula, because the formulas quote the column 43 tags that cgqd writes.
Imports VB = Microsoft.VisualBasic
Imports System.Web.UI '5-3修改，造价不转换数据类型，20170830修改，,20171109修改VAL改为val(format())
Imports System.Management
Imports FlexCell
Partial Public Class CXJS
    ''' <summary>
    ''' Marks the parent of each "小计行" row by setting the parent's column 16 tag to "True", and
    ''' shows the parent's column 17 text in brackets on the subtotal row. Errors are ignored line
    ''' by line.
    ''' </summary>
    Public Sub xjhbj()
        On Error Resume Next
        Dim a As Short
        With FXMQD.GridM
            For a = 1 To .Rows - 1
                If .Cell((a), 23).Text = "小计行" Then
                    ' The node index is one above the grid row. Row 5 gives node 6, and a parent
                    ' with AbsIndex 3 is grid row 2.
                    objNode = m_Root.FindNode(a + 1)
                    .Cell((objNode.Parent.AbsIndex - 1), 16).Tag = "True"
                    '处理小计行数量显示
                    .Cell(a, 17).Text = "[" & .Cell((objNode.Parent.AbsIndex - 1), 17).Text & "]"
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' For each FSL.Grid1 row marked "引用基数", column 13 holds "codes,flag", with the codes separated
    ''' by "-". The sum of the matching GridM rows is written into column 7 of that row.
    ''' </summary>
    Public Sub SLCJJSXZ()
        On Error Resume Next
        Dim sum As Double, sz() As String, a() As String
        Dim COLn As Short
        With FXMQD.GridM
            For i = 1 To FSL.Grid1.Rows - 1
                If FSL.Grid1.Cell(i, 6).Text = "引用基数" Then
                    sum = 0
                    sz = Split(FSL.Grid1.Cell(i, 13).Text, ",")
                    ' a(0) is the text before the first dash and is skipped by the loops starting
                    ' at 1. For example, "x-A1-B2,1" yields the codes A1 and B2 with flag "1".
                    a = Split(sz(0), "-")
                    If sz(1) = "1" Then '引用单价的基数
                        For COLn = 1 To a.Length - 1
                            ' The first empty code ends the list, so "x-A1--B2" counts only A1.
                            If a(COLn) = "" Then Exit For
                            For l = 1 To .Rows - 1
                                If ((.Cell(l, 2).Tag)) = a(COLn) Then
                                    ' Flag "1" adds column 17 plus column 18 of the row whose
                                    ' column 2 tag equals the code. Any other flag adds column 17
                                    ' alone.
                                    sum = sum + .Cell(l, 17).DoubleValue + .Cell(l, 18).DoubleValue
                                    ' Only the first row carrying a code is counted. A code listed
                                    ' twice is added twice.
                                    Exit For
                                End If
                            Next
                        Next
                        FSL.Grid1.Cell(i, 7).Text = sum
                    Else '引用数量的基数---编号
                        For COLn = 1 To a.Length - 1
                            If a(COLn) = "" Then Exit For
                            For l = 1 To .Rows - 1
                                If ((.Cell(l, 2).Tag)) = a(COLn) Then
                                    sum = sum + .Cell(l, 17).DoubleValue
                                    Exit For
                                End If
                            Next
                        Next
                        FSL.Grid1.Cell(i, 7).Text = sum
                    End If
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Rebuilds SZJ_RG, SZJ_CL and SZJ_JX from scratch out of FCLK.GRID1 and FJXK.GRID1. Only rows
    ''' with a positive amount count.
    ''' </summary>
    Public Sub SZJHZ()
        On Error Resume Next
        SZJ_RG = 0
        SZJ_CL = 0
        SZJ_JX = 0
        Dim a As Short
        With FCLK.GRID1
            For a = 1 To .Rows - 1
                If .Cell(a, GRID_COL("用量")).DoubleValue > 0 Then
                    Select Case .Cell(a, GRID_COL("材料分类")).Text
                        ' These six material categories match an empty case, so they add to no
                        ' total.
                        Case "汽油", "柴油", "电", "风", "水", "煤"
                        Case Else
                            '材料费类别
                            Select Case DM.gljfl(.Cell(a, 1).Text)
                                ' Class 10 feeds SZJ_RG only when XTGZMS is 1, and then only for
                                ' the code "C0001".
                                Case 10
                                    Select Case XTGZMS
                                        Case 1
                                            If .Cell(a, 1).Text = "C0001" Then
                                                ' Each product is rounded to 2 decimals before it is
                                                ' added, so the total is a sum of rounded parts. For
                                                ' example, 3.333 × 3 = 9.999 adds 10.00.
                                                SZJ_RG = SZJ_RG + Math.Round(.Cell(a, 8).DoubleValue * .Cell(a, 9).DoubleValue, 2)
                                            End If
                                        Case Else
                                    End Select
                                ' Classes 20 to 27 add column 8 × column 9 to SZJ_CL.
                                Case 20, 21, 22, 23, 24, 25, 26, 27
                                    SZJ_CL = SZJ_CL + Math.Round(.Cell(a, 8).DoubleValue * .Cell(a, 9).DoubleValue, 2)
                                Case Else
                            End Select

                    End Select
                End If
            Next
        End With
        With FJXK.GRID1
            For a = 1 To .Rows - 1
                ' Machine rows use column 15 as the quantity instead of column 9. And does not
                ' short-circuit, so DM.gljfl is called for every row.
                If .Cell(a, 15).DoubleValue > 0 And DM.gljfl(.Cell(a, 1).Text) = 30 Then
                    '机械安拆费--含会小于9M3/min的空压机的费用
                    SZJ_JX = SZJ_JX + Math.Round(.Cell(a, 8).DoubleValue * .Cell(a, 15).DoubleValue, 2)
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Makes four passes over GridM to fill the shared totals. An exception shows a message box and
    ''' leaves any totals already computed in place.
    ''' </summary>
    Public Sub jsyzsfbhj()
        Dim j, k As Short
        Dim groupNode As Node
        Dim m As Short
        Try
            YZSFBHJ = 0
            SBFHJ = 0
            LSGCJS = 0
            ZJ_JZGC = 0
            Y2SSFBHJ = 0
            With FXMQD.GridM
                For j = 1 To .Rows - 1
                    Select Case .Cell(j, 21).Tag
                        ' Rows tagged 1, 2, 11, 3 or 4 add column 17 to YZSFBHJ and column 18 to
                        ' SBFHJ. Y2SSFBHJ takes both columns but leaves out tag "4".
                        Case "1", "2", "11", "4", "3"
                            YZSFBHJ = YZSFBHJ + .Cell(j, 17).DoubleValue
                            SBFHJ = SBFHJ + .Cell(j, 18).DoubleValue
                            If .Cell(j, 21).Tag <> "4" Then
                                Y2SSFBHJ = Y2SSFBHJ + .Cell(j, 17).DoubleValue + .Cell(j, 18).DoubleValue
                            End If
                    End Select
                Next
                '计算临时工程总值
                For j = 1 To .Rows - 1
                    Select Case .Cell(j, 21).Tag
                        Case "1", "2", "11"
                            LSGCJS = LSGCJS + .Cell(j, 17).DoubleValue
                        Case "3"
                            LSGCJS = LSGCJS + .Cell(j, 17).DoubleValue
                        ' A tag "4" row adds its children's column 17 values instead of its own,
                        ' skipping children tagged "415". For example, a group with children worth
                        ' 100 and 50 (415) adds 100.
                        Case "4"
                            groupNode = m_Root.FindNode(j + 1)
                            For i = 1 To groupNode.Nodes.Count
                                k = groupNode.Nodes.Item(i).AbsIndex - 1
                                If .Cell(k, 21).Tag <> "415" Then
                                    LSGCJS = LSGCJS + .Cell(k, 17).DoubleValue
                                End If
                            Next

                    End Select
                Next
                '计算前置辅助金额
                BELBENIX_LS = 0
                ' BELBENIX_LS repeats the LSGCJS pass without the tag "4" groups.
                For m = 1 To .Rows - 1
                    Select Case .Cell(m, 21).Tag
                        Case "1", "2", "11"
                            BELBENIX_LS = BELBENIX_LS + .Cell(m, 17).DoubleValue
                        Case "3"
                            BELBENIX_LS = BELBENIX_LS + .Cell(m, 17).DoubleValue

                    End Select
                Next
                '计算建筑工程造价
                For j = 1 To .Rows - 1
                    If .Cell(j, 21).Tag = "1" Then
                        ' Takes the first tag "1" row's value instead of a sum. It stays 0 when no
                        ' such row exists.
                        ZJ_JZGC = .Cell(j, 17).DoubleValue
                        Exit For
                    End If
                Next
            End With
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Numbers the rows that DEMC accepts as 1, 2, 3… in their column 43 tags. Rows 3, 7 and 8
    ''' would get 1, 2 and 3.
    ''' </summary>
    Public Sub cgqd()
        Dim i As Integer, cgNUM As Integer
        With FXMQD.GridM
            cgNUM = 1
            For i = 1 To .Rows - 1
                If DEMC(.Cell((i), 23).Text) Then
                    .Cell((i), 43).Tag = (cgNUM)
                    cgNUM = cgNUM + 1
                End If
            Next
        End With

    End Sub
    ''' <summary>
    ''' Builds a readable unit price formula for each row that DEMC rejects and whose columns 3, 6
    ''' and 12 are filled. It then copies formulas to rows marked "引用单价".
    ''' </summary>
    Public Sub GetCom_Formula()
        Dim j As Integer, m_ObjNode As Node, JGG As Short, Child As Node
        Dim Com_number As Double
        With FXMQD.GridM
            For j = 1 To .Rows - 1
                Dim m_strFormula As String = ""
                If Not .Cell(j, 3).Text = "" And Not .Cell(j, 6).Text = "" And Not .Cell(j, 12).Text = "" And DEMC(.Cell(j, 23).Text) = False Then
                    m_ObjNode = m_Root.FindNode(j + 1)
                    ' Each child's share is the child's column 12 over this row's column 12,
                    ' rounded to 3 places with trailing zeros dropped. 5/2 gives "2.5" and 1/3
                    ' gives "0.333".
                    Com_number = .Cell(j, 12).DoubleValue

                    For i = 1 To m_ObjNode.ChildrenCount
                        Child = m_ObjNode.Nodes.Item(i)
                        If Child Is Nothing Then GoTo NextChild
                        ' A child that DEMC accepts appears as "(n)*share", where n is its
                        ' sequence number from cgqd.
                        If DEMC(.Cell((Child.AbsIndex - 1), 23).Text) Then
                            If m_strFormula = "" Then
                                m_strFormula = "(" & .Cell(Child.AbsIndex - 1, 43).Tag.ToString & ")*" & Format(Val(FormatNumber((.Cell((Child.AbsIndex - 1), 12).DoubleValue / Com_number), 3)), "0.###")
                            Else
                                m_strFormula = m_strFormula & "+(" & .Cell(Child.AbsIndex - 1, 43).Tag.ToString & ")*" & Format(Val(FormatNumber((.Cell((Child.AbsIndex - 1), 12).DoubleValue / Com_number), 3)), "0.###")
                            End If
                        Else
                            ' The code tested is the parent row's own, so it excludes all ordinary
                            ' children of that row at once.
                            Select Case .Cell(j, 21).Tag
                                Case "51", "52", "521", "522", "53", "415"
                                    ' Under these codes an ordinary child adds nothing; the quota parts stay.
                                    GoTo NextChild
                                Case Else
                            End Select
                            ' An ordinary child enters only with a nonzero column 15, as
                            ' "(name：price元)*share".
                            If .Cell(Child.AbsIndex - 1, 15).DoubleValue <> 0 Then
                                If m_strFormula = "" Then
                                    m_strFormula = "(" & .Cell((Child.AbsIndex - 1), 6).Text & "：" & .Cell((Child.AbsIndex - 1), 15).Text & "元)*" & Format(Val(FormatNumber((.Cell((Child.AbsIndex - 1), 12).DoubleValue / Com_number), 3)), "0.###")
                                Else
                                    m_strFormula = m_strFormula & "+(" & .Cell((Child.AbsIndex - 1), 6).Text & "：" & .Cell((Child.AbsIndex - 1), 15).Text & "元)*" & Format(Val(FormatNumber((.Cell((Child.AbsIndex - 1), 12).DoubleValue / Com_number), 3)), "0.###")
                                End If
                            End If

                        End If
NextChild:
                    Next i
                    ' A row with no qualifying child gets an empty formula.
                    .Cell(j, 33).Tag = m_strFormula '填写组合单价计算公式tag

                End If
            Next
            '从分部分项工程量清单项目表中获取分部分项工程量清单项目单价公式
            For j = 1 To .Rows - 1
                ' Copies the formula of the row whose column 2 tag equals this row's column 15
                ' tag. Only the first match is used.
                If .Cell((j), 23).Text = "引用单价" And Val(.Cell((j), 15).Tag) <> 0 Then
                    JGG = .Cell((j), 15).Tag
                    For i = 1 To .Rows - 1
                        If JGG = .Cell((i), 2).Tag Then
                            .Cell(j, 33).Tag = .Cell((i), 33).Tag
                            Exit For
                        End If
                    Next i
                End If
            Next j
        End With
    End Sub
    ''' <summary>
    ''' Clears column 41 on every row. Columns 25 and 27 are cleared on rows DEMC rejects, and
    ''' column 31 on "引用单价" rows.
    ''' </summary>
    Public Sub qk25()
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                .Cell(i, 41).Text = ""
                If DEMC(.Cell((i), 23).Text) = False Then                                    '清空不是单价构成的金额
                    .Cell(i, 25).Text = ""
                    .Cell(i, 27).Text = ""
                End If
                If .Cell((i), 23).Text = "引用单价" Then
                    .Cell(i, 31).Text = ""
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Returns the column 17 sum of row ig's siblings under the same tree parent, excluding ig
    ''' itself. With siblings worth 10, 20 and 30 and ig holding the 20, it returns 40.
    ''' </summary>
    Public Function JDJSJS(ByVal ig As Short)
        Dim parentNode As Node
        Dim sum As Double
        Dim i, j As Short
        Try
            With FXMQD.GridM
                sum = 0
                parentNode = m_Root.FindNode(ig + 1).Parent
                For i = 1 To parentNode.Nodes.Count
                    j = parentNode.Nodes.Item(i).AbsIndex - 1
                    If j <> ig Then
                        sum = sum + .Cell(j, 17).DoubleValue
                    End If
                Next
            End With
            Return sum
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Resets bxxmcost, then adds columns 17 and 18 of every "备选项目" row.
    ''' </summary>
    Public Sub bxxmhj()
        bxxmcost = 0
        With FXMQD.GridM
            For i = 1 To .Rows - 1
                If .Cell((i), 23).Text = "备选项目" Then
                    '计算本书备选项目合计
                    bxxmcost = bxxmcost + .Cell((i), 17).DoubleValue + .Cell((i), 18).DoubleValue
                End If
            Next
        End With
    End Sub
End Class
