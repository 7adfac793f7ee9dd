' Stand-in for ADODB (COM) over SQLite through Mono.Data.Sqlite.
Namespace Global.ADODB
    Public Class Connection
    End Class
    Public Class Recordset
    End Class
    Public Class Command
    End Class
End Namespace
