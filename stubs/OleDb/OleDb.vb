' Stand-in for System.Data.OleDb (Jet/ACE providers): databases over SQLite through Mono.Data.Sqlite, the Excel ISAM through NPOI.
Imports System.IO
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite
Imports NPOI.SS.UserModel

Namespace Global.System.Data.OleDb
    Public NotInheritable Class OleDbSchemaGuid
        Public Shared ReadOnly Tables As Guid = New Guid("c8b52229-5cf3-11ce-ade5-00aa0044773d")
    End Class

    Public Class OleDbConnection
        Implements IDisposable
        Public Property ConnectionString As String = ""
        Friend Cn As SqliteConnection
        ' Extended Properties='Excel …' 时，工作簿各表（名如 Sheet1$）读入这里。
        Friend Bk As DataSet

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                Return If(Cn IsNot Nothing OrElse Bk IsNot Nothing, ConnectionState.Open, ConnectionState.Closed)
            End Get
        End Property

        Public Sub Open()
            Dim zd = ADODB.JetLJ.JXLJC(ConnectionString)
            Dim kz As String = If(zd.ContainsKey("extended properties"), zd("extended properties"), "")
            If kz.TrimStart().StartsWith("Excel", StringComparison.OrdinalIgnoreCase) Then
                Bk = DQGZB(ADODB.JetLJ.WJLJ(ConnectionString), Not Regex.IsMatch(kz, "HDR\s*=\s*NO", RegexOptions.IgnoreCase))
            Else
                Cn = ADODB.JetLJ.DKSQLite(ConnectionString)
            End If
        End Sub

        Public Sub Close()
            If Cn IsNot Nothing Then Cn.Close()
            Cn = Nothing
            Bk = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        ' 表名一览（列 TABLE_NAME、TABLE_TYPE）：工作簿的表按 Jet 的样子给 Sheet1$，名中有空格等时加单引号，按名排序。
        Public Function GetOleDbSchemaTable(ByVal schema As Guid, ByVal restrictions As Object()) As DataTable
            If State <> ConnectionState.Open Then Throw New InvalidOperationException("连接未打开。")
            Dim b As New DataTable("Tables")
            b.Columns.Add("TABLE_NAME", GetType(String))
            b.Columns.Add("TABLE_TYPE", GetType(String))
            Dim mc As New List(Of String)
            If Bk IsNot Nothing Then
                For Each t As DataTable In Bk.Tables
                    mc.Add(If(Regex.IsMatch(t.TableName, "^[\p{L}\p{N}_]+\$$"), t.TableName, "'" & t.TableName & "'"))
                Next
            Else
                Using ml As New SqliteCommand("select name from sqlite_master where type='table' and name not like 'sqlite%'", Cn), dq = ml.ExecuteReader()
                    Do While dq.Read()
                        mc.Add(dq.GetString(0))
                    Loop
                End Using
            End If
            mc.Sort(StringComparer.OrdinalIgnoreCase)
            For Each m In mc
                b.Rows.Add(m, "TABLE")
            Next
            Return b
        End Function

        ' 读工作簿：每表取用到的区域；HDR=NO 时列名 F1、F2 …，HDR=YES 时第一行作列名。
        ' 一列全是数值时为 Double 列，否则为文本列（数值按常规格式成文本，同 IMEX=1）。
        Private Shared Function DQGZB(ByVal lj As String, ByVal hdr As Boolean) As DataSet
            Dim ds As New DataSet
            Dim gs As New DataFormatter()
            Using fs As New FileStream(lj, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Dim wb As IWorkbook = WorkbookFactory.Create(fs)
                For k = 0 To wb.NumberOfSheets - 1
                    Dim sh As ISheet = wb.GetSheetAt(k)
                    Dim z1 As Integer = Integer.MaxValue, z2 As Integer = -1
                    For r = sh.FirstRowNum To sh.LastRowNum
                        Dim hr As IRow = sh.GetRow(r)
                        If hr IsNot Nothing AndAlso hr.FirstCellNum >= 0 Then
                            z1 = Math.Min(z1, hr.FirstCellNum)
                            z2 = Math.Max(z2, hr.LastCellNum - 1)
                        End If
                    Next
                    Dim sz As New List(Of Object())
                    If z2 >= 0 Then
                        For r = sh.FirstRowNum To sh.LastRowNum
                            Dim hr As IRow = sh.GetRow(r)
                            Dim h(z2 - z1) As Object
                            For c = z1 To z2
                                h(c - z1) = DBNull.Value
                                Dim dy As ICell = If(hr Is Nothing, Nothing, hr.GetCell(c))
                                If dy Is Nothing Then Continue For
                                Dim lx As CellType = If(dy.CellType = CellType.Formula, dy.CachedFormulaResultType, dy.CellType)
                                Select Case lx
                                    Case CellType.Numeric
                                        If DateUtil.IsCellDateFormatted(dy) Then h(c - z1) = gs.FormatCellValue(dy) Else h(c - z1) = dy.NumericCellValue
                                    Case CellType.String
                                        If dy.StringCellValue <> "" Then h(c - z1) = dy.StringCellValue
                                    Case CellType.Boolean
                                        h(c - z1) = dy.BooleanCellValue.ToString()
                                End Select
                            Next
                            sz.Add(h)
                        Next
                    End If
                    Dim b As New DataTable(sh.SheetName & "$")
                    Dim ls As Integer = If(z2 >= 0, z2 - z1 + 1, 0)
                    For c = 0 To ls - 1
                        Dim mz As String = "F" & (c + 1)
                        If hdr AndAlso sz.Count > 0 AndAlso Not IsDBNull(sz(0)(c)) Then mz = sz(0)(c).ToString()
                        If b.Columns.Contains(mz) Then mz = "F" & (c + 1)
                        Dim sl As Boolean = True
                        For r = If(hdr, 1, 0) To sz.Count - 1
                            If Not IsDBNull(sz(r)(c)) AndAlso Not TypeOf sz(r)(c) Is Double Then sl = False
                        Next
                        b.Columns.Add(mz, If(sl, GetType(Double), GetType(String)))
                    Next
                    For r = If(hdr, 1, 0) To sz.Count - 1
                        b.Rows.Add(sz(r))
                    Next
                    ds.Tables.Add(b)
                Next
            End Using
            Return ds
        End Function
    End Class

    Public Class OleDbDataAdapter
        Implements IDisposable
        Private lj As OleDbConnection
        Private sql As String
        Friend Sq As SqliteDataAdapter

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As OleDbConnection)
            lj = selectConnection
            sql = selectCommandText
        End Sub

        ' 适配器用的 SQLite 适配器（连接关着也可：Fill/Update 时自行打开）。
        Friend Function SQ_() As SqliteDataAdapter
            If Sq Is Nothing Then
                Dim cn As SqliteConnection = lj.Cn
                If cn Is Nothing Then
                    cn = ADODB.JetLJ.DKSQLite(lj.ConnectionString)
                    cn.Close()
                End If
                Sq = New SqliteDataAdapter(sql, cn)
            End If
            Return Sq
        End Function

        ' 工作簿时只认 SELECT * FROM [表名]（loadexcel），整表取出。
        Public Function Fill(ByVal dataSet As DataSet, ByVal srcTable As String) As Integer
            If lj.Bk Is Nothing Then Return SQ_().Fill(dataSet, srcTable)
            Dim mz As String = Regex.Match(sql, "\bFROM\s+\[?(.+?)\]?\s*$", RegexOptions.IgnoreCase).Groups(1).Value.Trim("'"c)
            Dim b As DataTable = Nothing
            For Each t As DataTable In lj.Bk.Tables
                If String.Equals(t.TableName, mz, StringComparison.OrdinalIgnoreCase) Then b = t
            Next
            If b Is Nothing Then Throw New InvalidOperationException("Microsoft Jet 数据库引擎找不到对象'" & mz & "'。")
            b = b.Copy()
            b.TableName = srcTable
            If dataSet.Tables.Contains(srcTable) Then dataSet.Tables(srcTable).Merge(b) Else dataSet.Tables.Add(b)
            Return b.Rows.Count
        End Function

        Public Function Update(ByVal dataTable As DataTable) As Integer
            Return SQ_().Update(dataTable)
        End Function

        Public Property InsertCommand As SqliteCommand
            Get
                Return SQ_().InsertCommand
            End Get
            Set(ByVal value As SqliteCommand)
                SQ_().InsertCommand = value
            End Set
        End Property

        Public Property UpdateCommand As SqliteCommand
            Get
                Return SQ_().UpdateCommand
            End Get
            Set(ByVal value As SqliteCommand)
                SQ_().UpdateCommand = value
            End Set
        End Property

        Public Property DeleteCommand As SqliteCommand
            Get
                Return SQ_().DeleteCommand
            End Get
            Set(ByVal value As SqliteCommand)
                SQ_().DeleteCommand = value
            End Set
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            If Sq IsNot Nothing Then Sq.Dispose()
        End Sub
    End Class

    Public Class OleDbCommandBuilder
        Implements IDisposable
        Private cb As SqliteCommandBuilder

        Public Sub New(ByVal adapter As OleDbDataAdapter)
            cb = New SqliteCommandBuilder(adapter.SQ_())
        End Sub

        Public Function GetInsertCommand() As SqliteCommand
            Return cb.GetInsertCommand()
        End Function

        Public Function GetUpdateCommand() As SqliteCommand
            Return cb.GetUpdateCommand()
        End Function

        Public Function GetDeleteCommand() As SqliteCommand
            Return cb.GetDeleteCommand()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            cb.Dispose()
        End Sub
    End Class
End Namespace
