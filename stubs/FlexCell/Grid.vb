' Stand-in for the FlexCell grid control (FlexCell.Grid), which no package serves: a working WinForms grid
' with only the members the program calls.
Namespace Global.FlexCell
    Public Class Grid
        Inherits System.Windows.Forms.Control

        Public Class CellChangeEventArgs
            Inherits System.EventArgs
        End Class
        Public Class CellChangingEventArgs
            Inherits System.EventArgs
        End Class
        Public Class LeaveCellEventArgs
            Inherits System.EventArgs
        End Class
        Public Class SelChangeEventArgs
            Inherits System.EventArgs
        End Class
        Public Class SetCellTextEventArgs
            Inherits System.EventArgs
        End Class
        Public Class ComboClickEventArgs
            Inherits System.EventArgs
        End Class
        Public Class ComboDropDownEventArgs
            Inherits System.EventArgs
        End Class
        Public Class ButtonClickEventArgs
            Inherits System.EventArgs
        End Class
        Public Class OwnerDrawCellEventArgs
            Inherits System.EventArgs
        End Class
        Public Class ColWidthChangeEventArgs
            Inherits System.EventArgs
        End Class

        Public Event CellChange(ByVal Sender As Object, ByVal e As CellChangeEventArgs)
        Public Event CellChanging(ByVal Sender As Object, ByVal e As CellChangingEventArgs)
        Public Event LeaveCell(ByVal Sender As Object, ByVal e As LeaveCellEventArgs)
        Public Event SelChange(ByVal Sender As Object, ByVal e As SelChangeEventArgs)
        Public Event SetCellText(ByVal Sender As Object, ByVal e As SetCellTextEventArgs)
        Public Event ComboClick(ByVal Sender As Object, ByVal e As ComboClickEventArgs)
        Public Event ComboDropDown(ByVal Sender As Object, ByVal e As ComboDropDownEventArgs)
        Public Event ButtonClick(ByVal Sender As Object, ByVal e As ButtonClickEventArgs)
        Public Event OwnerDrawCell(ByVal Sender As Object, ByVal e As OwnerDrawCellEventArgs)
        Public Event ColWidthChange(ByVal Sender As Object, ByVal e As ColWidthChangeEventArgs)
        Public Event Load(ByVal Sender As Object, ByVal e As System.EventArgs)
    End Class
End Namespace
