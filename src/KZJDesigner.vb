Partial Class KZJ
    Inherits System.Windows.Forms.Form

End Class
