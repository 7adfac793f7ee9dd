' Stand-in for UserCtrl.SplitContainerEx: a SplitContainer whose splitter, clicked without dragging, folds CollpasePanel away and back.
Namespace Global.UserCtrl
    Public Class SplitContainerEx
        Inherits System.Windows.Forms.SplitContainer

        Public Enum SplitterPanelEnum
            Panel1
            Panel2
        End Enum

        Public Property CollpasePanel As SplitterPanelEnum = SplitterPanelEnum.Panel1
        Private mDownDistance As Integer = -1
        Private mOpenDistance As Integer = -1

        Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
            mDownDistance = If(SplitterRectangle.Contains(e.Location), SplitterDistance, -1)
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
            MyBase.OnMouseUp(e)
            If mDownDistance < 0 OrElse SplitterDistance <> mDownDistance Then Return
            Dim zd As Integer = If(Orientation = System.Windows.Forms.Orientation.Vertical, Width, Height) - SplitterWidth - Panel2MinSize
            Dim zx As Integer = If(CollpasePanel = SplitterPanelEnum.Panel1, Panel1MinSize, zd)
            If SplitterDistance <> zx Then
                mOpenDistance = SplitterDistance
                SplitterDistance = zx
            ElseIf mOpenDistance >= 0 Then
                SplitterDistance = mOpenDistance
            End If
            mDownDistance = -1
        End Sub
    End Class
End Namespace
