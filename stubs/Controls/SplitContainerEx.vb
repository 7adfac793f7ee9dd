' Stand-in for UserCtrl.SplitContainerEx: a SplitContainer.
Namespace Global.UserCtrl
    Public Class SplitContainerEx
        Inherits System.Windows.Forms.SplitContainer
    End Class
End Namespace
