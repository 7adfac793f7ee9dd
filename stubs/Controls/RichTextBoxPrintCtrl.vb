' Stand-in for RichTextBoxPrintCtrl: a RichTextBox that prints a range of its text on a page.
Namespace Global.RichTextBoxPrintCtrl.RichTextBoxPrintCtrl
    Public Class RichTextBoxPrintCtrl
        Inherits System.Windows.Forms.RichTextBox
    End Class
End Namespace
