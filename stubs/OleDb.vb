' Stand-in for the Jet OLE DB provider (System.Data.OleDb), which Mono does not implement. part.vbproj compiles
' it in only off Windows, so that every OleDb line of src/ stays as it is and Windows keeps the real provider.
' Only the members that src/ calls are here. A Jet database (.mdb) is an SQLite file reached through
' Mono.Data.Sqlite; the text and Excel drivers chosen by Extended Properties are in JetFiles.vb.
Imports System.Collections.Generic
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Implements IDisposable

        Public Property ConnectionString As String
        Friend Database As SqliteConnection
        Friend Workbook As JetExcel

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                If Database IsNot Nothing OrElse Workbook IsNot Nothing Then Return ConnectionState.Open
                Return ConnectionState.Closed
            End Get
        End Property

        ' A value of the connection string, e.g. Data Source, with paths written with '\' made native.
        Friend Function GetValue(ByVal key As String) As String
            Dim builder As New DbConnectionStringBuilder()
            builder.ConnectionString = ConnectionString
            Dim value As Object = Nothing
            builder.TryGetValue(key, value)
            If key = "Data Source" Then Return Convert.ToString(value).Replace("\", IO.Path.DirectorySeparatorChar)
            Return Convert.ToString(value)
        End Function

        Friend ReadOnly Property Driver As String
            Get
                Return GetValue("Extended Properties").Split(";"c)(0).Trim().ToLowerInvariant()
            End Get
        End Property

        Public Sub Open()
            If Driver.StartsWith("excel") Then
                Workbook = New JetExcel(GetValue("Data Source"))
            ElseIf Driver <> "text" Then
                Database = New SqliteConnection("Data Source=" & GetValue("Data Source"))
                Database.Open()
            End If
        End Sub

        Public Sub Close()
            If Database IsNot Nothing Then Database.Dispose()
            If Workbook IsNot Nothing Then Workbook.Save()
            Database = Nothing
            Workbook = Nothing
        End Sub

        Public Function CreateCommand() As OleDbCommand
            Return New OleDbCommand("", Me)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    Public Class OleDbParameterCollection
        Inherits List(Of Object)

        ' Jet binds '?' by position: the name is not used.
        Public Sub AddWithValue(ByVal parameterName As String, ByVal value As Object)
            Add(value)
        End Sub
    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Public Property CommandText As String
        Public Property Connection As OleDbConnection
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal commandText As String, ByVal connection As OleDbConnection)
            Me.CommandText = commandText
            Me.Connection = connection
        End Sub

        ' The same command for SQLite: Jet's @@IDENTITY is the last AutoNumber made on this connection.
        Friend Function ToSqlite() As SqliteCommand
            Dim cmd As New SqliteCommand(CommandText.Replace("@@IDENTITY", "last_insert_rowid()"), Connection.Database)
            For Each value As Object In Parameters
                cmd.Parameters.Add(New SqliteParameter() With {.Value = value})
            Next
            Return cmd
        End Function

        Public Function ExecuteNonQuery() As Integer
            If Connection.Workbook IsNot Nothing Then Return Connection.Workbook.Execute(CommandText)
            Using cmd As SqliteCommand = ToSqlite()
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        Public Function ExecuteScalar() As Object
            Using cmd As SqliteCommand = ToSqlite()
                Return OleDbDataAdapter.JetValue(cmd.ExecuteScalar())
            End Using
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Implements IDisposable

        Private ReadOnly Command As OleDbCommand

        Public Sub New(ByVal selectCommand As OleDbCommand)
            Command = selectCommand
        End Sub

        ' SQLite hands integers back as Int64; Jet's AutoNumber and Long are Int32.
        Friend Shared Function JetValue(ByVal value As Object) As Object
            If TypeOf value Is Long Then Return CInt(value)
            Return value
        End Function

        ' Like OleDbDataAdapter, opens a closed connection for the read and closes it again.
        Public Function Fill(ByVal dataTable As DataTable) As Integer
            Dim cn As OleDbConnection = Command.Connection
            If cn.Driver = "text" Then Return JetText.Fill(cn.GetValue("Data Source"), Command.CommandText, dataTable)

            Dim wasClosed As Boolean = cn.State = ConnectionState.Closed
            If wasClosed Then cn.Open()
            Try
                Using cmd As SqliteCommand = Command.ToSqlite(), reader As SqliteDataReader = cmd.ExecuteReader()
                    For i As Integer = 0 To reader.FieldCount - 1
                        If Not dataTable.Columns.Contains(reader.GetName(i)) Then
                            Dim type As Type = reader.GetFieldType(i)
                            If type Is GetType(Long) Then type = GetType(Integer)
                            If type Is GetType(Object) Then type = GetType(String)
                            dataTable.Columns.Add(reader.GetName(i), type)
                        End If
                    Next
                    Dim count As Integer = 0
                    While reader.Read()
                        Dim row As DataRow = dataTable.NewRow()
                        For i As Integer = 0 To reader.FieldCount - 1
                            row(reader.GetName(i)) = JetValue(reader.GetValue(i))
                        Next
                        dataTable.Rows.Add(row)
                        count += 1
                    End While
                    Return count
                End Using
            Finally
                If wasClosed Then cn.Close()
            End Try
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
