' Stand-in for System.Data.OleDb with the Jet (Access) and SQL Server providers, which do not run
' here. Only what the program calls, handed on to SQLite through Mono.Data.Sqlite: a Jet "data source"
' is a SQLite file; a SQL Server "Initial Catalog" is the file data\<catalog>.mdb in the program
' folder, on this machine only. User ID and Password are not checked.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Implements IDisposable
        Public ConnectionString As String
        Friend Sqlite As SqliteConnection

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Sub Open()
            Dim settings As New Common.DbConnectionStringBuilder With {.ConnectionString = ConnectionString}
            Dim file As String
            If CStr(settings("provider")).StartsWith("SQLOLEDB", StringComparison.OrdinalIgnoreCase) Then
                If Not {"(local)", ".", "localhost"}.Contains(CStr(settings("data source")).ToLowerInvariant()) Then
                    Throw New InvalidOperationException("SQL Server not found: " & CStr(settings("data source")))
                End If
                file = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", settings("initial catalog") & ".mdb")
            Else
                file = CStr(settings("data source")).Replace("\"c, IO.Path.DirectorySeparatorChar)
            End If
            If Not IO.File.Exists(file) Then Throw New IO.FileNotFoundException("Database not found", file)
            Sqlite = New SqliteConnection("Data Source=" & file)
            Sqlite.Open()
        End Sub

        Public Sub Close()
            Sqlite.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If Sqlite IsNot Nothing Then Sqlite.Close()
        End Sub
    End Class

    ''' <summary>
    ''' Parameters are positional: their names are ignored and the values bind to the ? marks in order.
    ''' </summary>
    Public Class OleDbCommand
        Public CommandText As String
        Public Connection As OleDbConnection
        Public ReadOnly Parameters As New OleDbParameterCollection

        Friend Function ToSqlite() As SqliteCommand
            Dim command As New SqliteCommand(CommandText, Connection.Sqlite)
            For Each value As Object In Parameters.Values
                command.Parameters.Add(New SqliteParameter With {.Value = value})
            Next
            Return command
        End Function

        Public Function ExecuteNonQuery() As Integer
            Using sqlite As SqliteCommand = ToSqlite()
                Return sqlite.ExecuteNonQuery()
            End Using
        End Function
    End Class

    Public Class OleDbParameterCollection
        Friend ReadOnly Values As New List(Of Object)

        Public Sub AddWithValue(ByVal name As String, ByVal value As Object)
            Values.Add(value)
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Private ReadOnly Command As OleDbCommand

        Public Sub New(ByVal command As OleDbCommand)
            Me.Command = command
        End Sub

        Public Function Fill(ByVal dataTable As DataTable) As Integer
            Using sqlite As SqliteCommand = Command.ToSqlite()
                Return New SqliteDataAdapter(sqlite).Fill(dataTable)
            End Using
        End Function
    End Class
End Namespace
