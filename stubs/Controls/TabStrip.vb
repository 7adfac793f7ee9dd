' Stand-in for Messir.Windows.Forms.TabStrip and TabStripButton: a strip of tab buttons.
Namespace Global.Messir.Windows.Forms
    Public Class TabStrip
        Inherits System.Windows.Forms.ToolStrip
    End Class
    Public Class TabStripButton
        Inherits System.Windows.Forms.ToolStripButton
    End Class
End Namespace
