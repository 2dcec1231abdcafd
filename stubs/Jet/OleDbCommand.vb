' Stand-in for System.Data.OleDb with the Microsoft Jet 4.0 provider (Access databases): the command
' and its parameters, run on SQLite through Mono.Data.Sqlite.
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbCommand
        Implements IDisposable

        Public Property CommandText As String
        Public Property Connection As OleDbConnection
        ''' <summary>Kept for the callers: an SQLite transaction covers every command of its connection.</summary>
        Public Property Transaction As OleDbTransaction
        Public Property CommandType As CommandType = CommandType.Text
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(cmdText As String, connection As OleDbConnection)
            CommandText = cmdText
            Me.Connection = connection
        End Sub

        ''' <summary>
        ''' The SQLite command for the Jet SQL. "DELETE * FROM" loses its "*". Parameters are bound as
        ''' Jet binds them, by position: each "?" takes the next value, each distinct "@name" (a repeated
        ''' name is one parameter) takes the next value in order of first appearance.
        ''' </summary>
        Friend Function ParaSqlite() As SqliteCommand
            Dim Marcas As New List(Of String)
            Dim Sql As String = Regex.Replace(CommandText, "^\s*DELETE\s+\*\s+FROM\b", "DELETE FROM", RegexOptions.IgnoreCase)
            Sql = Regex.Replace(Sql, "'[^']*'|""[^""]*""|\[[^\]]*\]|\?|@\w+",
                Function(m As Match) As String
                    If m.Value <> "?" AndAlso Not m.Value.StartsWith("@") Then Return Numero(m.Value)
                    Dim i As Integer = If(m.Value = "?", -1, Marcas.FindIndex(Function(x) String.Equals(x, m.Value, StringComparison.OrdinalIgnoreCase)))
                    If i < 0 Then
                        Marcas.Add(m.Value)
                        i = Marcas.Count - 1
                    End If
                    Return "@p" & i
                End Function)
            Dim Cmd As New SqliteCommand(Sql, Connection.Interna)
            For i As Integer = 0 To Math.Min(Marcas.Count, Parameters.Count) - 1
                Dim Valor As Object = Parameters(i).Value
                ' Jet also reads a number passed as text in the user's format (Single.ToString under a
                ' decimal comma) as that number.
                If TypeOf Valor Is String Then
                    Dim Lido As String = Numero("'" & CStr(Valor) & "'")
                    If Lido <> "'" & CStr(Valor) & "'" Then Valor = Lido
                End If
                Cmd.Parameters.AddWithValue("@p" & i, Valor)
            Next
            Return Cmd
        End Function

        ''' <summary>
        ''' Jet reads a quoted number written in the user's format ('0,5' under a decimal comma) as that
        ''' number; SQLite would keep the text, so it becomes a plain SQL number.
        ''' </summary>
        Private Shared Function Numero(Literal As String) As String
            Dim Sep As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            If Sep = "." OrElse Not Regex.IsMatch(Literal, "^'-?\d+" & Regex.Escape(Sep) & "\d+'$") Then Return Literal
            Return Literal.Trim("'"c).Replace(Sep, ".")
        End Function

        Public Function ExecuteNonQuery() As Integer
            Return Executa(Function(c) c.ExecuteNonQuery())
        End Function

        Public Function ExecuteScalar() As Object
            Return Executa(Function(c) c.ExecuteScalar())
        End Function

        Public Function ExecuteReader(Optional behavior As CommandBehavior = CommandBehavior.Default) As OleDbDataReader
            Return Executa(Function(c) New OleDbDataReader(c, If((behavior And CommandBehavior.CloseConnection) <> 0, Connection, Nothing)))
        End Function

        Private Function Executa(Of T)(acao As Func(Of SqliteCommand, T)) As T
            Try
                Using Cmd As SqliteCommand = ParaSqlite()
                    Return acao(Cmd)
                End Using
            Catch ex As SqliteException
                Throw New OleDbException(ex)
            End Try
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>A value bound by position, as Jet binds them: its name is not kept.</summary>
    Public Class OleDbParameter
        Public Property Value As Object
    End Class

    Public Class OleDbParameterCollection
        Inherits List(Of OleDbParameter)

        Public Function AddWithValue(parameterName As String, value As Object) As OleDbParameter
            Dim Par As New OleDbParameter With {.Value = value}
            Add(Par)
            Return Par
        End Function
    End Class

End Namespace
