' Stand-in for System.Data.OleDb, which Mono does not implement ("OleDb is not implemented"), and
' for the Windows-only Access engine behind the connection string. It is compiled into PelbeLio
' when not building on Windows, so these types take the place of System.Data's, and it hands every
' call to SQLite through Mono.Data.Sqlite. Only the connection string's Data Source is used: it
' names the database file.
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Friend ReadOnly Inner As SqliteConnection

        Public Sub New(ByVal connectionString As String)
            Dim builder As New DbConnectionStringBuilder()
            Dim file As Object = Nothing
            builder.ConnectionString = connectionString
            builder.TryGetValue("Data Source", file)
            Inner = New SqliteConnection("Data Source=" & CStr(file))
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                Return Inner.State
            End Get
        End Property

        Public Sub Open()
            Inner.Open()
        End Sub

        Public Sub Close()
            Inner.Close()
        End Sub

        Public Function BeginTransaction(ByVal level As IsolationLevel) As OleDbTransaction
            Return New OleDbTransaction(Inner.BeginTransaction(level))
        End Function
    End Class

    Public Class OleDbTransaction
        Friend ReadOnly Inner As SqliteTransaction

        Friend Sub New(ByVal inner As SqliteTransaction)
            Me.Inner = inner
        End Sub

        Public Sub Commit()
            Inner.Commit()
        End Sub

        Public Sub Rollback()
            Inner.Rollback()
        End Sub
    End Class

    Public Class OleDbCommand
        Private ReadOnly Inner As New SqliteCommand()

        Public Sub New(ByVal sql As String, ByVal cn As OleDbConnection)
            Inner.CommandText = sql
            Inner.Connection = cn.Inner
        End Sub

        Public Sub New(ByVal sql As String, ByVal cn As OleDbConnection, ByVal tr As OleDbTransaction)
            Me.New(sql, cn)
            Inner.Transaction = tr.Inner
        End Sub

        Public Property CommandText As String
            Get
                Return Inner.CommandText
            End Get
            Set(ByVal value As String)
                Inner.CommandText = value
            End Set
        End Property

        Public ReadOnly Property Parameters As New OleDbParameterCollection()

        Public Function ExecuteScalar() As Object
            Return Posizionali().ExecuteScalar()
        End Function

        Public Function ExecuteNonQuery() As Integer
            Return Posizionali().ExecuteNonQuery()
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(Posizionali().ExecuteReader())
        End Function

        ' Added without a name, the values are bound in order, as OleDb binds them.
        Private Function Posizionali() As SqliteCommand
            Inner.Parameters.Clear()
            For Each valore As Object In Parameters.Values
                Inner.Parameters.AddWithValue(Nothing, valore)
            Next
            Return Inner
        End Function
    End Class

    ''' <summary>
    ''' OleDb ignores the parameters' names ("?", "@Data") and keeps each value in the order added.
    ''' </summary>
    Public Class OleDbParameterCollection
        Friend ReadOnly Values As New List(Of Object)

        Public Sub Clear()
            Values.Clear()
        End Sub

        Public Sub AddWithValue(ByVal name As String, ByVal value As Object)
            Values.Add(value)
        End Sub
    End Class

    Public Class OleDbDataReader
        Private ReadOnly Inner As SqliteDataReader

        Friend Sub New(ByVal inner As SqliteDataReader)
            Me.Inner = inner
        End Sub

        Public Function Read() As Boolean
            Return Inner.Read()
        End Function

        Default Public ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return Inner(name)
            End Get
        End Property
    End Class

End Namespace
