' Stand-in for the Jet OLE DB provider (Microsoft.Jet.OLEDB.4.0). Mono does not implement
' System.Data.OleDb and the Jet engine cannot be had here, so these classes take the place of
' the ones in System.Data and hand the program's SQL to SQLite through Mono.Data.Sqlite. The
' database named by the connection string's Data Source is a SQLite file built from
' src/Database/MetadataSpatialGDB.sql. Only the members the program calls are here.
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Implements IDisposable

        Private ReadOnly dataSource As String
        Friend Sqlite As SqliteConnection

        Public Sub New(ByVal connectionString As String)
            ' |DataDirectory| expands as in .NET: the AppDomain's "DataDirectory" data, else the
            ' program's folder.
            Dim folder As Object = AppDomain.CurrentDomain.GetData("DataDirectory")
            If folder Is Nothing Then folder = AppDomain.CurrentDomain.BaseDirectory
            Dim source As String = Regex.Match(connectionString, "Data Source=([^;]*)", RegexOptions.IgnoreCase).Groups(1).Value
            source = source.Replace("|DataDirectory|", folder.ToString.TrimEnd("\"c, "/"c) & "\")
            dataSource = source.Replace("\"c, IO.Path.DirectorySeparatorChar)
        End Sub

        Public Sub Open()
            ' Jet does not create a missing database, so neither does this.
            If Not IO.File.Exists(dataSource) Then
                Throw New IO.FileNotFoundException("Could not find file '" & dataSource & "'.", dataSource)
            End If
            Sqlite = New SqliteConnection("Data Source=" & dataSource)
            Sqlite.Open()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If Sqlite IsNot Nothing Then Sqlite.Dispose()
            Sqlite = Nothing
        End Sub

    End Class

    Public Class OleDbParameterCollection
        Friend ReadOnly Values As New List(Of Object)

        ' Jet binds the "?" markers by position, so only the order of the values counts.
        Public Sub AddWithValue(ByVal parameterName As String, ByVal value As Object)
            Values.Add(value)
        End Sub

        Public Sub Clear()
            Values.Clear()
        End Sub
    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Public Property CommandText As String
        Public Property Connection As OleDbConnection
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal commandText As String)
            Me.CommandText = commandText
        End Sub

        Private Function Prepare() As SqliteCommand
            ' Jet reads a number run into a keyword ("=12and"); SQLite needs the space.
            Dim sql As String = Regex.Replace(CommandText, "(=\s*\d+)and\b", "$1 and", RegexOptions.IgnoreCase)
            Dim command As New SqliteCommand(sql, Connection.Sqlite)
            For Each value As Object In Parameters.Values
                command.Parameters.Add(New SqliteParameter With {.Value = value})
            Next
            Return command
        End Function

        Public Function ExecuteNonQuery() As Integer
            Using command As SqliteCommand = Prepare()
                Return command.ExecuteNonQuery()
            End Using
        End Function

        ' The rows are read before the reader is handed back, so a reader the program leaves open
        ' holds no lock and another connection can still write, as with Jet.
        Public Function ExecuteReader() As IDataReader
            Dim table As New DataTable
            Using command As SqliteCommand = Prepare(), reader As IDataReader = command.ExecuteReader()
                For i As Integer = 0 To reader.FieldCount - 1
                    table.Columns.Add(reader.GetName(i), GetType(Object))
                Next
                While reader.Read()
                    Dim values(reader.FieldCount - 1) As Object
                    reader.GetValues(values)
                    table.Rows.Add(values)
                End While
            End Using
            Return table.CreateDataReader()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
