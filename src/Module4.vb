' Holds the shared form instances that the rest of the program reaches through these fields, plus
' two grid routines. JBM numbers the rows of the two KZJ grids through the Tag of column 2, and
' holds YNCX False while it works. jsrzlx fills the computed columns of FrmMAIN.Grid9 from the top
' down, then rolls leaf rows (flag 3) up into level-2 and then level-1 rows.
Option Strict Off
Option Explicit On

Module Module4



    Public FCGXT As New CGXT
    Public FXMQD As New KZJ
    Public FJCDJ As New KZJ
    Public FCLK As New CLK
    Public FJXK As New JXK
    Public FHNTK As New HNTK
    Public FDJK As New DJK
    Public FFJK As New FJK
    Public FSJK As New SJK
    Public FFLK As New FLK

    Public FSL As New FSLCJ

    Public FSJZX As New KSJZX
    Public FSLRG As New KSLRGK
    Public FSDRG As New KSDRG

    Public FFNTZ As New KFNTZ
    Public FBZSM As New BZSM
    Public FJGCL As New KFJGCL


    Public FJGJX As New KZBRJX

    Public FJRG As New KJRG
    Public KFYJS As New FYJSMK

    Public Sub JBM()
        On Error Resume Next
        YNCX = False
        Dim i As Short
        Dim Num As Double
        ' Numbers are not reused. The first pass finds the highest Tag, counting an empty Tag as
        ' 0, and the second hands max+1, max+2 and so on to untagged rows in row order. For
        ' example, tags 3, empty, 7, empty become 3, 8, 7, 9.
        With FXMQD.GridM
            .AutoRedraw = False
            .Refresh()
            Num = 0
            For i = 1 To .Rows - 1
                If Val(.Cell(i, 2).Tag) > Num Then Num = Val(.Cell(i, 2).Tag)
            Next

            For i = 1 To .Rows - 1
                If .Cell(i, 2).Tag = "" Then
                    .Cell(i, 2).Tag = CStr(Num + 1)
                    Num = Num + 1
                End If
            Next
            .AutoRedraw = True
            .Refresh()
        End With


        ' Same numbering for the second grid, counted on its own.
        With FJCDJ.GridM
            .AutoRedraw = False
            .Refresh()
            Num = 0
            For i = 1 To .Rows - 1
                If Val(.Cell(i, 2).Tag) > Num Then Num = Val(.Cell(i, 2).Tag)
            Next

            For i = 1 To .Rows - 1
                If .Cell(i, 2).Tag = "" Then
                    .Cell(i, 2).Tag = CStr(Num + 1)
                    Num = Num + 1
                End If
            Next
            .AutoRedraw = True
            .Refresh()
        End With


        YNCX = True
    End Sub


    Public Sub jsrzlx()
        On Error Resume Next
        Dim a As Node
        With FrmMAIN.Grid9
            For i = 1 To .Rows - 1
                ' Column 4 is column 2 times the percentage in column 3, rounded to two decimals,
                ' so 1000 and 10 give 100.
                If .Cell(i, 3).Text <> "" Then
                    .Cell(i, 4).Text = Math.Round(.Cell(i, 2).DoubleValue * .Cell(i, 3).DoubleValue / 100, 2)
                End If
            Next

            For i = 1 To .Rows - 1
                If .Cell(i, 9).Text = "3" And .Cell(i, 2).Text <> "" Then

                    ' The tree node for grid row i is found at i+1. Key N1 starts with half its
                    ' own column 4; any other key adds the row directly above's column 5, half its
                    ' column 4 and its column 7. With 50, 100 and 2.5 above and 200 here, column 5
                    ' is 100+50+50+2.5 = 202.5.
                    a = m_Tree9.FindNode(i + 1)
                    Select Case a.Key.Replace("N", "")
                        Case 1
                            .Cell(i, 5).Text = .Cell(i, 4).DoubleValue / 2
                        Case Else
                            .Cell(i, 5).Text = .Cell(i, 4).DoubleValue / 2 + .Cell(i - 1, 5).DoubleValue + .Cell(i - 1, 4).DoubleValue / 2 + .Cell(i - 1, 7).DoubleValue
                    End Select

                    ' The next row's column 5 builds on this column 7, so the rows must be
                    ' processed top down.
                    If .Cell(i, 6).Text <> "" Then .Cell(i, 7).Text = Math.Round(.Cell(i, 5).DoubleValue * .Cell(i, 6).DoubleValue / 100, 2)
                End If
            Next
            Dim a1 As Double
            ' Each level-2 row sums column 7 of the following level-3 rows up to the next level-2
            ' row. This pass must run before the level-1 pass, which totals these sums.
            For i = 1 To .Rows - 1
                If .Cell(i, 9).Text = "2" Then
                    a1 = 0
                    For j = 1 To .Rows - 1
                        If .Cell(i + j, 9).Text = "2" Then Exit For
                        If .Cell(i + j, 9).Text = "3" Then a1 = a1 + .Cell(i + j, 7).DoubleValue
                    Next
                    .Cell(i, 7).Text = CStr(a1)
                End If
            Next

            For i = 1 To .Rows - 1
                If .Cell(i, 9).Text = "1" Then
                    a1 = 0
                    For j = 1 To .Rows - 1
                        If .Cell(i + j, 9).Text = "1" Then Exit For
                        If .Cell(i + j, 9).Text = "2" Then a1 = a1 + .Cell(i + j, 7).DoubleValue
                    Next
                    .Cell(i, 7).Text = CStr(a1)
                End If
            Next
        End With
    End Sub


End Module
