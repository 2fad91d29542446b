' Stand-in for the Jet 4.0 engine behind System.Data.OleDb, which Mono does not have.
' Only the members the suite calls; the real work is handed on to SQLite through Mono.Data.Sqlite.
' The Jet connection strings stay as written: "Data Source" names the file ("|DataDirectory|" is the
' application folder), the provider and the Jet password mean nothing here.
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace OleDb

    Public Class OleDbConnection
        Implements IDisposable
        Public Property ConnectionString As String
        Friend Inner As SqliteConnection

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                If Inner Is Nothing Then Return ConnectionState.Closed
                Return Inner.State
            End Get
        End Property

        ' The file that "Data Source" names, with |DataDirectory| taken as the application folder.
        Private Function DataFile() As String
            For Each part As String In If(ConnectionString, "").Split(";"c)
                Dim kv() As String = part.Split(New Char() {"="c}, 2)
                If kv.Length = 2 AndAlso kv(0).Trim().Equals("Data Source", StringComparison.OrdinalIgnoreCase) Then
                    Dim dir As String = TryCast(AppDomain.CurrentDomain.GetData("DataDirectory"), String)
                    If String.IsNullOrEmpty(dir) Then dir = AppDomain.CurrentDomain.BaseDirectory
                    Dim file As String = kv(1).Trim().Replace("|DataDirectory|", dir.TrimEnd("\"c, "/"c) & "/")
                    Return file.Replace("\", "/").Replace("//", "/")
                End If
            Next
            Throw New InvalidOperationException("The ConnectionString property has not been initialized.")
        End Function

        Public Sub Open()
            If Inner Is Nothing Then Inner = New SqliteConnection("Data Source=" & DataFile() & ";FailIfMissing=True")
            Inner.Open()
        End Sub

        Public Sub Close()
            If Inner IsNot Nothing Then Inner.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    Public Class OleDbParameterCollection
        Friend ReadOnly Items As New List(Of KeyValuePair(Of String, Object))

        ' Jet binds "?" placeholders by position, whatever name the parameter has.
        Public Function AddWithValue(ByVal parameterName As String, ByVal value As Object) As Object
            Items.Add(New KeyValuePair(Of String, Object)(parameterName, value))
            Return value
        End Function

        Public Sub Clear()
            Items.Clear()
        End Sub
    End Class

    Public Class OleDbCommand
        Implements IDisposable
        Public Property CommandText As String
        Public Property Connection As OleDbConnection
        Public ReadOnly Parameters As New OleDbParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            CommandText = cmdText
            Me.Connection = connection
        End Sub

        ' The SQLite command for this text, connection and parameters; the connection is opened as Jet's would be by its caller.
        Friend Function ToSqlite() As SqliteCommand
            If Connection Is Nothing Then Throw New InvalidOperationException("Connection property has not been initialized.")
            If Connection.Inner Is Nothing Then Connection.Open()
            Dim cmd As New SqliteCommand(CommandText, Connection.Inner)
            For Each p As KeyValuePair(Of String, Object) In Parameters.Items
                cmd.Parameters.Add(New SqliteParameter() With {.Value = p.Value})
            Next
            Return cmd
        End Function

        Public Function ExecuteNonQuery() As Integer
            If Connection Is Nothing OrElse Connection.State <> ConnectionState.Open Then
                Throw New InvalidOperationException("ExecuteNonQuery requires an open and available Connection.")
            End If
            Using cmd As SqliteCommand = ToSqlite()
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Implements IDisposable
        Public Property SelectCommand As OleDbCommand
        Public Property DeleteCommand As OleDbCommand
        Friend Builder As OleDbCommandBuilder

        ' Fill opens a closed connection and closes it again, as a DbDataAdapter does.
        Public Function Fill(ByVal dataSet As DataSet) As Integer
            Dim wasClosed As Boolean = SelectCommand.Connection.State <> ConnectionState.Open
            If wasClosed Then SelectCommand.Connection.Open()
            Try
                Using adapter As New SqliteDataAdapter(SelectCommand.ToSqlite())
                    Return adapter.Fill(dataSet)
                End Using
            Finally
                If wasClosed Then SelectCommand.Connection.Close()
            End Try
        End Function

        ' Writes the added rows with the INSERT that the command builder makes from the SELECT.
        Public Function Update(ByVal dataSet As DataSet) As Integer
            If Builder Is Nothing Then Throw New InvalidOperationException("Update requires a valid InsertCommand when passed DataRow collection with new rows.")
            Dim wasClosed As Boolean = SelectCommand.Connection.State <> ConnectionState.Open
            If wasClosed Then SelectCommand.Connection.Open()
            Try
                Using adapter As New SqliteDataAdapter(SelectCommand.ToSqlite()), cb As New SqliteCommandBuilder(adapter)
                    Return adapter.Update(dataSet)
                End Using
            Finally
                If wasClosed Then SelectCommand.Connection.Close()
            End Try
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class OleDbCommandBuilder
        Public Sub New(ByVal adapter As OleDbDataAdapter)
            adapter.Builder = Me
        End Sub
    End Class

End Namespace
