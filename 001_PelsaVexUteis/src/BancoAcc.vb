Imports System.Data
Imports System.Data.OleDb

''' <summary>
''' Classe para manipulacao de objetos e consultas no banco de dados.
''' </summary>
Public Class BancoAcc

#Region "Variaveis"
    ''' <summary>
    ''' Objeto de conexão para banco OleDb
    ''' </summary>
    Private Cnx As OleDbConnection
    ''' <summary>
    ''' Objeto de comandos para banco OleDb
    ''' </summary>
    Private Cmd As OleDbCommand
    ''' <summary>
    ''' Exceção ocorrida durante a execução de instruções no banco de dados.
    ''' </summary>
    Private AccEx As System.Data.OleDb.OleDbException
    ''' <summary>
    ''' Objeto que guarda o retorno de uma consulta realizada.
    ''' </summary>
    ''' <remarks>Objeto do tipo QueryResult contendo o resultado de uma consulta requerida.</remarks>
    Private QueryRes As QueryResult

#End Region

#Region "Propriedades"
    ''' <summary>
    ''' Propriedade diretamente ligada ao atributo Cnx onde retorna a string
    ''' de conexão ao Banco de Dados.
    ''' </summary>
    ''' <remarks>Retorna a string de conexao em tempo de execução.</remarks>
    Public ReadOnly Property StringConex() As String
        Get
            Return Cnx.ConnectionString
        End Get
    End Property

    ''' <summary>
    ''' Propriedade diretamente ligada ao atributo QueryRes.
    ''' </summary>
    ''' <remarks>Retorna um objeto do tipo QueryResult com o resultado da consulta requerida</remarks>
    Public ReadOnly Property Qr() As QueryResult
        Get
            Return QueryRes
        End Get
    End Property

    ''' <summary>
    ''' Propriedade diretamente ligada ao atributo AccEx que informa o ultimo erro
    ''' ocorrido durante a execucao de todos os metodos desta classe.
    ''' </summary>
    ''' <remarks>Retorna um erro ou Nothing caso nao haja erro.</remarks>
    Public ReadOnly Property Erro() As OleDbException
        Get
            Dim temp As System.Data.OleDb.OleDbException
            temp = AccEx
            AccEx = Nothing
            Return temp
        End Get
    End Property

#End Region

#Region "Sub New"
    Public Sub New()
        AccEx = Nothing
        Try
            If Cnx IsNot Nothing Then
                If Cnx.State <> ConnectionState.Closed Then
                    Cnx.Close()
                End If
                Cnx.Dispose()
            End If

            Cnx = New OleDbConnection
            QueryRes.ds = New DataSet
        Catch ex As OleDbException
            AccEx = ex
            Cnx = Nothing
        End Try

    End Sub

#End Region

#Region "Métodos"
    Function Conecta(Optional ByVal CnxStr As String = "") As Boolean
        If Cnx.State <> ConnectionState.Open Then
            Try
                If CnxStr <> "" Then
                    Cnx.ConnectionString = CnxStr
                End If
                Cnx.Open()
                Return True
            Catch ex As OleDbException
                AccEx = ex
                Return False
            End Try
        Else
            Return (Cnx.State = ConnectionState.Open)
        End If
    End Function

    Function Fecha() As Boolean
        If Cnx.State <> ConnectionState.Closed Then
            Try
                Cnx.Close()
                Return True
            Catch ex As OleDbException
                AccEx = ex
                Return False
            End Try
        Else
            Return True
        End If
    End Function
#End Region

#Region "Comandos"
    Function SetCom(ByVal StrSql As String, Optional ByVal TipoCmd As CommandType = CommandType.Text) As Boolean
        Try
            If QueryRes.rdAcc IsNot Nothing Then
                QueryRes.rdAcc.Close()
            End If
            If Not Conecta("") Then
                Throw Erro
            End If

            Cmd = New OleDbCommand
            With Cmd
                .Connection = Cnx
                .CommandType = TipoCmd
                .CommandText = StrSql
            End With
            Return True
        Catch ex As OleDbException
            AccEx = ex
            Return False
        End Try
    End Function

    Sub AddPar(ByVal nomePar As String, ByVal valor As Object)
        Cmd.Parameters.AddWithValue("@" & nomePar, valor)
    End Sub

#End Region

#Region "Requery"
    Sub ReQueryAcc(ByVal Retorno As Tp_Retorno)
        Try
            ' Limpa o indicador de erro do metodo Requery.
            QueryRes.dp = False

            ' Determine o tipo de retorno da Query para executar o Comando
            Select Case Retorno
                Case Tp_Retorno.DataReader
                    If QueryRes.rdAcc IsNot Nothing Then
                        If (Not QueryRes.rdAcc.IsClosed) Then QueryRes.rdAcc.Close()
                    End If
                    If Not Conecta("") Then Throw Erro
                    QueryRes.rdAcc = Cmd.ExecuteReader(System.Data.CommandBehavior.CloseConnection)

                Case Tp_Retorno.Scalar
                    QueryRes.sc = Cmd.ExecuteScalar()

                Case Tp_Retorno.NonQuery
                    QueryRes.nl = Cmd.ExecuteNonQuery()

                Case Tp_Retorno.DataSet
                    Dim ad As OleDbDataAdapter = New OleDbDataAdapter(Cmd)
                    QueryRes.ds.Reset()
                    ad.Fill(QueryRes.ds)

            End Select

            'Close the database connection.
            If Retorno <> Tp_Retorno.DataReader Then Fecha()

        Catch ex As OleDbException

            ' Close the data reader and the connection objects.
            If QueryRes.rdAcc IsNot Nothing Then
                If Not QueryRes.rdAcc.IsClosed Then
                    QueryRes.rdAcc.Close()
                End If
            End If
            Fecha()
            ' Keep the exception.
            AccEx = ex
            ' Set the flag to indicate an error in the Requery method.
            QueryRes.dp = True
        End Try
    End Sub
#End Region

End Class
