' Stand-in for System.Data.OleDb with the Microsoft Jet 4.0 provider (Access databases): the data
' reader, over SQLite through Mono.Data.Sqlite.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    ''' <summary>
    ''' Rows of a query, read whole when the command runs so that no SQLite lock outlives the call.
    ''' Typed getters convert the stored value (SQLite gives Int64 where Jet gave Int32) and throw on
    ''' a null, as Jet's do; GetString wants a text value.
    ''' </summary>
    Public Class OleDbDataReader
        Implements IDisposable

        Private ReadOnly Nomes As String()
        Private ReadOnly Linhas As New List(Of Object())
        Private Pos As Integer = -1
        Private ReadOnly CnxFecha As OleDbConnection
        Public ReadOnly Property IsClosed As Boolean

        Friend Sub New(cmd As SqliteCommand, cnxFecha As OleDbConnection)
            Using Rd As SqliteDataReader = cmd.ExecuteReader()
                ReDim Nomes(Rd.FieldCount - 1)
                For i As Integer = 0 To Nomes.Length - 1
                    Nomes(i) = Rd.GetName(i)
                Next
                While Rd.Read()
                    Dim Valores(Nomes.Length - 1) As Object
                    Rd.GetValues(Valores)
                    Linhas.Add(Valores)
                End While
            End Using
            Me.CnxFecha = cnxFecha
        End Sub

        ''' <summary>
        ''' Read and the getters ignore IsClosed and go on serving the copied rows. The real
        ''' OleDbDataReader throws InvalidOperationException once it is closed.
        ''' </summary>
        Public Function Read() As Boolean
            Pos += 1
            Return Pos < Linhas.Count
        End Function

        Public Sub Close()
            _IsClosed = True
            If CnxFecha IsNot Nothing Then CnxFecha.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        Public ReadOnly Property FieldCount As Integer
            Get
                Return Nomes.Length
            End Get
        End Property

        Default Public ReadOnly Property Item(i As Integer) As Object
            Get
                Return GetValue(i)
            End Get
        End Property

        Default Public ReadOnly Property Item(name As String) As Object
            Get
                Return GetValue(GetOrdinal(name))
            End Get
        End Property

        Public Function GetName(i As Integer) As String
            Return Nomes(i)
        End Function

        Public Function GetOrdinal(name As String) As Integer
            Dim i As Integer = Array.FindIndex(Nomes, Function(n) String.Equals(n, name, StringComparison.OrdinalIgnoreCase))
            If i < 0 Then Throw New IndexOutOfRangeException(name)
            Return i
        End Function

        Public Function GetValue(i As Integer) As Object
            If Pos < 0 OrElse Pos >= Linhas.Count Then Throw New InvalidOperationException("No data exists for the row/column.")
            Return Linhas(Pos)(i)
        End Function

        Public Function IsDBNull(i As Integer) As Boolean
            Return TypeOf GetValue(i) Is DBNull
        End Function

        Public Function GetString(i As Integer) As String
            Return DirectCast(GetValue(i), String)
        End Function

        Public Function GetBoolean(i As Integer) As Boolean
            Return Convert.ToBoolean(GetValue(i))
        End Function

        Public Function GetByte(i As Integer) As Byte
            Return Convert.ToByte(GetValue(i))
        End Function

        Public Function GetInt16(i As Integer) As Short
            Return Convert.ToInt16(GetValue(i))
        End Function

        Public Function GetInt32(i As Integer) As Integer
            Return Convert.ToInt32(GetValue(i))
        End Function

        Public Function GetFloat(i As Integer) As Single
            Return Convert.ToSingle(GetValue(i))
        End Function

        Public Function GetDouble(i As Integer) As Double
            Return Convert.ToDouble(GetValue(i))
        End Function
    End Class

End Namespace
