' Stand-in for System.Data.OleDb, which Mono does not implement ("OleDb is not implemented").
' It hands every statement on to SQLite through Mono.Data.Sqlite, after turning the Access SQL
' the program sends into SQLite SQL. Written from the program's calls: only the classes and
' members it uses. One lock per connection serialises all use of the SQLite connection, which
' the program shares between its UI, web server and worker threads.
Imports System.Collections.Generic
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Friend ReadOnly SyncRoot As New Object
        Friend Sqlite As SqliteConnection
        Private ReadOnly path As String = ""

        ''' <summary>Takes the file from the connection string's data source; "\" becomes "/".</summary>
        Public Sub New(connectionString As String)
            For Each part As String In connectionString.Split(";"c)
                Dim eq As Integer = part.IndexOf("="c)
                If eq > 0 AndAlso part.Substring(0, eq).Trim().Equals("data source", StringComparison.OrdinalIgnoreCase) Then
                    path = part.Substring(eq + 1).Trim().Replace("\"c, "/"c)
                End If
            Next
        End Sub

        ''' <summary>Opens the file; a missing file is refused, as Access does, and never created.</summary>
        Public Sub Open()
            If Not IO.File.Exists(path) Then
                Throw New IO.FileNotFoundException("Could not find file '" & path & "'.", path)
            End If
            SyncLock SyncRoot
                Dim csb As New SqliteConnectionStringBuilder()
                csb.DataSource = path
                csb.FailIfMissing = True
                ' Open sets this journal mode (its default, Delete, needs the file to itself).
                ' WAL: a reader left open on an earlier connection to the file (open_database_main
                ' never closes the old one) does not block writers here. A busy file is retried
                ' for the command timeout (30 s) by Mono.Data.Sqlite itself.
                Sqlite = New SqliteConnection(csb.ToString() & ";Journal Mode=WAL")
                Sqlite.Open()
            End SyncLock
        End Sub

        ''' <summary>Readers still open on the connection stop working (Mono.Data.Sqlite ends them).</summary>
        Public Sub Close()
            SyncLock SyncRoot
                If Sqlite IsNot Nothing Then Sqlite.Close()
                Sqlite = Nothing
            End SyncLock
        End Sub
    End Class

    Public Class OleDbCommand
        Public Property CommandText As String
        Public Property Connection As OleDbConnection
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(sql As String, cn As OleDbConnection)
            CommandText = sql
            Connection = cn
        End Sub

        Public Function ExecuteReader() As OleDbDataReader
            Dim cn As OleDbConnection = OpenConnection()
            SyncLock cn.SyncRoot
                Dim cmd As SqliteCommand = MakeCommand(cn)
                Try
                    Return New OleDbDataReader(cn, cmd, cmd.ExecuteReader())
                Catch
                    cmd.Dispose()
                    Throw
                End Try
            End SyncLock
        End Function

        Public Function ExecuteNonQuery() As Integer
            Dim cn As OleDbConnection = OpenConnection()
            SyncLock cn.SyncRoot
                Using cmd As SqliteCommand = MakeCommand(cn)
                    Return cmd.ExecuteNonQuery()
                End Using
            End SyncLock
        End Function

        Private Function OpenConnection() As OleDbConnection
            Dim cn As OleDbConnection = Connection
            If cn Is Nothing OrElse cn.Sqlite Is Nothing Then
                Throw New InvalidOperationException("The command needs an open connection.")
            End If
            Return cn
        End Function

        ' Parameters go unnamed, in the order added, so they bind to the "?"s by position as in
        ' OleDb (names are ignored and may repeat). Called with the connection's lock held.
        Private Function MakeCommand(cn As OleDbConnection) As SqliteCommand
            Dim cmd As New SqliteCommand(AccessSql.ToSqlite(CommandText), cn.Sqlite)
            For Each p As OleDbParameter In Parameters.Items
                Dim sp As New SqliteParameter()
                sp.Value = If(p.Value, DBNull.Value)
                cmd.Parameters.Add(sp)
            Next
            Return cmd
        End Function
    End Class

    Public Class OleDbParameter
        Public Property ParameterName As String
        Public Property Value As Object
    End Class

    Public Class OleDbParameterCollection
        Friend ReadOnly Items As New List(Of OleDbParameter)

        Public Function AddWithValue(parameterName As String, value As Object) As OleDbParameter
            Dim p As New OleDbParameter With {.ParameterName = parameterName, .Value = value}
            Items.Add(p)
            Return p
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Values come straight from Mono.Data.Sqlite's GetValue (the .NET type follows the declared
    ''' column type; NULL is DBNull.Value). Names are looked up case-insensitively. Reading an
    ''' item with no current row throws.
    ''' </summary>
    Public Class OleDbDataReader
        Private ReadOnly cn As OleDbConnection
        Private ReadOnly cmd As SqliteCommand
        Private ReadOnly rd As SqliteDataReader
        Private onRow As Boolean

        Friend Sub New(cn As OleDbConnection, cmd As SqliteCommand, rd As SqliteDataReader)
            Me.cn = cn
            Me.cmd = cmd
            Me.rd = rd
        End Sub

        Public ReadOnly Property HasRows As Boolean
            Get
                SyncLock cn.SyncRoot
                    Return rd.HasRows
                End SyncLock
            End Get
        End Property

        Public Function Read() As Boolean
            SyncLock cn.SyncRoot
                onRow = rd.Read()
                Return onRow
            End SyncLock
        End Function

        Default Public ReadOnly Property Item(name As String) As Object
            Get
                SyncLock cn.SyncRoot
                    CheckRow()
                    Return rd.GetValue(rd.GetOrdinal(name))
                End SyncLock
            End Get
        End Property

        Default Public ReadOnly Property Item(i As Integer) As Object
            Get
                SyncLock cn.SyncRoot
                    CheckRow()
                    Return rd.GetValue(i)
                End SyncLock
            End Get
        End Property

        ' Mono.Data.Sqlite hands back the last row's values after Read returns False.
        Private Sub CheckRow()
            If Not onRow Then Throw New InvalidOperationException("No data exists for the row/column.")
        End Sub

        Public Sub Close()
            SyncLock cn.SyncRoot
                onRow = False
                If Not rd.IsClosed Then
                    rd.Close()
                    cmd.Dispose()
                End If
            End SyncLock
        End Sub
    End Class

    ''' <summary>Only declared by the program (modGlobal.adapter).</summary>
    Public Class OleDbDataAdapter
    End Class

    ''' <summary>Turns the Access SQL the program sends into SQLite SQL.</summary>
    Friend NotInheritable Class AccessSql
        Private Shared ReadOnly DateLiteral As New Regex("#(\d{1,2})[/.-](\d{1,2})[/.-](\d{4})#")
        Private Shared ReadOnly NowCall As New Regex("\bnow\s*\(\s*\)", RegexOptions.IgnoreCase)
        Private Shared ReadOnly LeftCall As New Regex("\bleft\s*\(([^(),]+),([^(),]+)\)", RegexOptions.IgnoreCase)
        Private Shared ReadOnly RightCall As New Regex("\bright\s*\(([^(),]+),([^(),]+)\)", RegexOptions.IgnoreCase)
        Private Shared ReadOnly MidCall As New Regex("\bmid\s*\(", RegexOptions.IgnoreCase)
        Private Shared ReadOnly SelectTop As New Regex("\bselect\s+top\s+(\d+)\s+", RegexOptions.IgnoreCase)

        ''' <summary>
        ''' #MM/dd/yyyy# → 'yyyy-MM-dd', now() → datetime('now','localtime'), left/right/mid →
        ''' substr, &amp; → ||, "select top N" → "select" plus " LIMIT N" at the end. Text inside
        ''' '...' literals and [names] is left as it is.
        ''' </summary>
        Public Shared Function ToSqlite(sql As String) As String
            If sql Is Nothing Then Return ""
            Dim sb As New StringBuilder()
            Dim limit As String = Nothing
            Dim i As Integer = 0
            Do While i < sql.Length
                Dim j As Integer = sql.IndexOfAny({"'"c, "["c}, i)
                If j < 0 Then j = sql.Length
                Dim part As String = sql.Substring(i, j - i)
                Dim top As Match = SelectTop.Match(part)
                If top.Success Then
                    limit = top.Groups(1).Value
                    part = SelectTop.Replace(part, "select ", 1)
                End If
                part = DateLiteral.Replace(part, Function(m) String.Format("'{0}-{1:00}-{2:00}'",
                    m.Groups(3).Value, CInt(m.Groups(1).Value), CInt(m.Groups(2).Value)))
                part = NowCall.Replace(part, "datetime('now','localtime')")
                part = MidCall.Replace(part, "substr(")
                part = LeftCall.Replace(part, "substr($1,1,$2)")
                part = RightCall.Replace(part, "substr($1,-($2))")
                sb.Append(part.Replace("&", "||"))
                If j = sql.Length Then Exit Do
                ' Copy the literal or bracketed name as it is; '' inside a literal is a quote.
                Dim k As Integer = j + 1
                If sql(j) = "["c Then
                    k = sql.IndexOf("]"c, k)
                    k = If(k < 0, sql.Length, k + 1)
                Else
                    Do
                        k = sql.IndexOf("'"c, k)
                        If k < 0 Then
                            k = sql.Length
                        ElseIf k + 1 < sql.Length AndAlso sql(k + 1) = "'"c Then
                            k += 2
                            Continue Do
                        Else
                            k += 1
                        End If
                        Exit Do
                    Loop
                End If
                sb.Append(sql, j, k - j)
                i = k
            Loop
            If limit Is Nothing Then Return sb.ToString()
            Return sb.ToString().TrimEnd().TrimEnd(";"c) & " LIMIT " & limit
        End Function
    End Class

End Namespace
