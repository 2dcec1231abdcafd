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

        ''' <summary>
        ''' Jet's Tables rowset (TABLE_NAME, TABLE_TYPE: every table of the file is a "TABLE") or Columns
        ''' rowset (TABLE_NAME, COLUMN_NAME, COLUMN_HASDEFAULT, COLUMN_DEFAULT, DATA_TYPE
        ''' as the OleDbType of the declared type, CHARACTER_MAXIMUM_LENGTH of a text), read from SQLite;
        ''' restrictions(2), when given, is the one table.
        ''' </summary>
        Public Function GetOleDbSchemaTable(schema As Guid, restrictions As Object()) As DataTable
            Dim Rowset As New DataTable
            Rowset.Columns.Add("TABLE_NAME", GetType(String))
            If schema = OleDbSchemaGuid.Tables Then
                Rowset.Columns.Add("TABLE_TYPE", GetType(String))
            Else
                Rowset.Columns.Add("COLUMN_NAME", GetType(String))
                Rowset.Columns.Add("COLUMN_HASDEFAULT", GetType(Boolean))
                Rowset.Columns.Add("COLUMN_DEFAULT", GetType(String))
                Rowset.Columns.Add("DATA_TYPE", GetType(Integer))
                Rowset.Columns.Add("CHARACTER_MAXIMUM_LENGTH", GetType(Long))
            End If
            Dim Tabelas As New List(Of String)
            Using Cmd As New SqliteCommand("SELECT name FROM sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite%' ORDER BY name", Interna)
                Using Rd As SqliteDataReader = Cmd.ExecuteReader()
                    While Rd.Read()
                        If restrictions Is Nothing OrElse restrictions(2) Is Nothing OrElse
                           String.Equals(CStr(restrictions(2)), Rd.GetString(0), StringComparison.OrdinalIgnoreCase) Then Tabelas.Add(Rd.GetString(0))
                    End While
                End Using
            End Using
            For Each Tabela As String In Tabelas
                If schema = OleDbSchemaGuid.Tables Then
                    Rowset.Rows.Add(Tabela, "TABLE")
                    Continue For
                End If
                ' cid, name, type, notnull, dflt_value, pk
                Using Cmd As New SqliteCommand("PRAGMA table_info([" & Tabela & "])", Interna)
                    Using Rd As SqliteDataReader = Cmd.ExecuteReader()
                        While Rd.Read()
                            Dim Tipo As String = Rd.GetString(2).ToUpperInvariant()
                            Dim Tam As Object = DBNull.Value
                            Dim TipoOleDb As OleDbType = OleDbType.WChar
                            If Tipo.Contains("BOOL") OrElse Tipo = "BIT" Then
                                TipoOleDb = OleDbType.Boolean
                            ElseIf Tipo.Contains("TINYINT") Then
                                TipoOleDb = OleDbType.UnsignedTinyInt
                            ElseIf Tipo.Contains("SMALLINT") Then
                                TipoOleDb = OleDbType.SmallInt
                            ElseIf Tipo.Contains("INT") Then
                                TipoOleDb = OleDbType.Integer
                            ElseIf Tipo = "REAL" Then
                                TipoOleDb = OleDbType.Single
                            ElseIf Tipo.Contains("DOUB") OrElse Tipo.Contains("FLOAT") Then
                                TipoOleDb = OleDbType.Double
                            ElseIf Tipo = "BLOB" OrElse Tipo = "IMAGE" Then
                                TipoOleDb = OleDbType.Binary
                            Else
                                ' a text; no length is a memo, as Jet gives it
                                Dim M As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(Tipo, "\((\d+)\)")
                                Tam = If(M.Success, CLng(M.Groups(1).Value), 0L)
                            End If
                            Rowset.Rows.Add(Tabela, Rd.GetString(1), Not Rd.IsDBNull(4),
                                            If(Rd.IsDBNull(4), Nothing, Rd.GetString(4)), CInt(TipoOleDb), Tam)
                        End While
                    End Using
                End Using
            Next
            Return Rowset
        End Function

        Public Function BeginTransaction(isolationLevel As IsolationLevel) As OleDbTransaction
            Return New OleDbTransaction(Interna.BeginTransaction(isolationLevel))
        End Function

        ''' <summary>
        ''' Closes the file; a transaction left pending is rolled back.
        ''' </summary>
        Public Sub Close()
            If Interna IsNot Nothing Then Interna.Dispose()
            Interna = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    ''' <summary>The two schema rowsets GetOleDbSchemaTable answers (Mono's own class leaves them empty).</summary>
    Public NotInheritable Class OleDbSchemaGuid
        Public Shared ReadOnly Tables As New Guid("c8b52229-5cf3-11ce-ade5-00aa0044773d")
        Public Shared ReadOnly Columns As New Guid("c8b52214-5cf3-11ce-ade5-00aa0044773d")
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

        Public Sub Rollback()
            Interna.Rollback()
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
