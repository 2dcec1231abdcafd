' Stand-in for System.Data.OleDb with the Microsoft Jet 4.0 provider (Access databases): the data
' adapter and command builder, over SQLite through Mono.Data.Sqlite.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbDataAdapter
        Implements IDisposable

        Private ReadOnly Cmd As OleDbCommand
        Friend ReadOnly Interno As New SqliteDataAdapter

        Public Sub New(selectCommand As OleDbCommand)
            Cmd = selectCommand
        End Sub

        Public Sub New(selectCommandText As String, selectConnection As OleDbConnection)
            Cmd = New OleDbCommand(selectCommandText, selectConnection)
        End Sub

        Public Property MissingSchemaAction As MissingSchemaAction
            Get
                Return Interno.MissingSchemaAction
            End Get
            Set(value As MissingSchemaAction)
                Interno.MissingSchemaAction = value
            End Set
        End Property

        Public Function Fill(dataSet As DataSet, Optional srcTable As String = "Table") As Integer
            Try
                ' The SQLite select command is built here, on each Fill, from the command as it
                ' then stands. The real adapter holds its SelectCommand from construction, so its
                ' command builder can serve an Update before any Fill; here it cannot.
                Interno.SelectCommand = Cmd.ParaSqlite()
                Return Interno.Fill(dataSet, srcTable)
            Catch ex As SqliteException
                Throw New OleDbException(ex)
            End Try
        End Function

        Public Function Update(dataSet As DataSet, srcTable As String) As Integer
            Try
                Return Interno.Update(dataSet, srcTable)
            Catch ex As SqliteException
                Throw New OleDbException(ex)
            End Try
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Interno.Dispose()
        End Sub
    End Class

    ''' <summary>Gives the adapter the INSERT, UPDATE and DELETE commands its Update uses.</summary>
    Public Class OleDbCommandBuilder
        Private ReadOnly Interno As SqliteCommandBuilder

        Public Sub New(adapter As OleDbDataAdapter)
            Interno = New SqliteCommandBuilder(adapter.Interno)
        End Sub
    End Class

End Namespace
