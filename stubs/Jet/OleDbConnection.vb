' Stand-in for System.Data.OleDb with the Microsoft Jet 4.0 provider (Access databases): the
' connection, its transaction and the provider's exception, over SQLite through Mono.Data.Sqlite.
' Mono's own OleDb classes throw NotImplementedException, even from their finalizer.
Imports System.Runtime.InteropServices
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    ''' <summary>
    ''' Connection to the SQLite file named by "Data source=" in a Jet connection string (Provider= is ignored).
    ''' </summary>
    Public Class OleDbConnection
        Implements IDisposable

        Friend Interna As SqliteConnection
        Public Property ConnectionString As String = ""

        Public Sub New()
        End Sub

        Public Sub New(connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                Return If(Interna Is Nothing, ConnectionState.Closed, Interna.State)
            End Get
        End Property

        ''' <summary>
        ''' Opens the file, which must exist as it must for Jet. Readers are read whole on execution, so a
        ''' lock is only held while a statement runs; a write meeting another connection's statement waits
        ''' (busy timeout) instead of failing. The rollback journal is kept so the file can be copied.
        ''' </summary>
        Public Sub Open()
            Dim Jet As New Common.DbConnectionStringBuilder With {.ConnectionString = ConnectionString}
            Dim Cs As New SqliteConnectionStringBuilder With {.DataSource = CStr(Jet("Data source")),
                .FailIfMissing = True, .DefaultTimeout = 30}
            Dim Cnx As New SqliteConnection(Cs.ConnectionString)
            Try
                Cnx.Open()
            Catch ex As SqliteException
                Throw New OleDbException(ex)
            End Try
            Interna = Cnx
        End Sub

        Public Function BeginTransaction(isolationLevel As IsolationLevel) As OleDbTransaction
            Return New OleDbTransaction(Interna.BeginTransaction(isolationLevel))
        End Function

        ''' <summary>
        ''' Closes the file; a transaction left pending (the code never calls Rollback) is rolled back.
        ''' </summary>
        Public Sub Close()
            If Interna IsNot Nothing Then Interna.Dispose()
            Interna = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    Public Class OleDbTransaction
        Private ReadOnly Interna As SqliteTransaction

        Friend Sub New(interna As SqliteTransaction)
            Me.Interna = interna
        End Sub

        Public Sub Commit()
            Try
                Interna.Commit()
            Catch ex As SqliteException
                Throw New OleDbException(ex)
            End Try
        End Sub
    End Class

    ''' <summary>
    ''' Error of the database engine, with the HRESULT Jet gives: E_FAIL (-2147467259) for a key violation
    ''' and most other failures, DB_E_ERRORSINCOMMAND (-2147217900) for an SQL statement it can't run.
    ''' </summary>
    Public Class OleDbException
        Inherits ExternalException

        Friend Sub New(ex As SqliteException)
            MyBase.New(ex.Message, ex)
            HResult = If(ex.ErrorCode = SQLiteErrorCode.Error, -2147217900, -2147467259)
        End Sub
    End Class

End Namespace
