Imports System.Data
Imports System.Data.SqlClient

''' <summary>
''' Classe controle de acesso ao sistema de banco de dados, irá abstrair as
''' operações de conexão e aplicação de querys através de chamadas simples.
''' 
''' Todo o controle de abertura e fechamento de conexão será implmentado
''' por esta classe, sendo necessário apenas a chamada para suas funções
''' para que os comandos sejam executados
''' </summary>
''' <remarks></remarks>
Public Class BancoSQL

#Region "Variáveis"
    ''' formador de comandos SQL
    <CLSCompliant(False)> _
    Public _Com As System.Data.SqlClient.SqlCommand
    ''' resultado do select
    <CLSCompliant(False)> _
    Public _Rd As System.Data.SqlClient.SqlDataReader
    ''' objeto erro recebido pela conexão
    Private _SqlEx As SqlException
    ''' objeto resultado do select
    <CLSCompliant(False)> _
    Public _Ds As DataSet
    <CLSCompliant(False)> _
    Public _Dt As DataTable
    <CLSCompliant(False)> _
    Private _Trans As SqlTransaction
    <CLSCompliant(False)> _
    Private _Conexao As SqlConnection

#End Region

#Region "Construtor"

    Public Sub New()
        _Ds = New DataSet
        _Dt = New DataTable
    End Sub

#End Region

#Region "métodos"

    '''<summary>
    ''' Conecta o acesso ao banco de dados usando a string de conexao _StrCon
    '''</summary>
    <CLSCompliant(False)> _
    Public Function _conectar() As Boolean

        If _Conexao Is Nothing Then
            _Conexao = New SqlConnection(Vars._StrCon)
            _Conexao.Open()
            Return True
        End If

        If _Conexao.State <> ConnectionState.Open Then
            Try
                _Conexao = New SqlConnection(Vars._StrCon)
                _Conexao.Open()
                Return True
            Catch ex As SqlException
                _SqlEx = ex
                Throw ex
            End Try
        Else
            Return True
        End If
    End Function

    '''<summary>
    ''' Desconecta o acesso ao banco de dados
    '''</summary>
    <CLSCompliant(False)> _
    Public Function _fechar() As Boolean
        Try
            If _Conexao IsNot Nothing Then
                If _Conexao.State = ConnectionState.Open Then
                    Try
                        _Conexao.Close()
                        Return True
                    Catch ex As SqlException
                        _SqlEx = ex
                        Throw ex
                    End Try
                End If
            End If
            Return True
        Catch ex As Exception
            Return True
        End Try
    End Function

    '''<summary>
    ''' Permite o preenchimento de um comando sem que seja necessária a declaração
    ''' de variáveis no escopo da instrução
    '''</summary>
    <CLSCompliant(False)> _
    Public Sub _AddPar(ByVal nomePar As String, ByVal valor As Object)
        _Com.Parameters.AddWithValue("@" & nomePar, valor)
    End Sub

    '''<summary>
    ''' Cria um objeto de comando, ele prepara a conexão, limpa objetos não
    ''' utilizado até a próxima chamada. Retorna true se bem sucedido ou 
    ''' exception em caso de erro
    '''</summary>
    <CLSCompliant(False)> _
    Public Function _SetCom(ByVal tp_com As CommandType, _
            ByVal strSql As String, Optional ByVal LimpaPar As Boolean = True) As Boolean
        Try

            If _Rd IsNot Nothing Then
                _Rd.Close()
            End If
            _conectar()

            _Com = New SqlCommand

            With _Com
                .Connection = _Conexao
                .CommandType = tp_com
                .CommandText = strSql
                .CommandTimeout = 120
                If LimpaPar Then .Parameters.Clear()
            End With

            Return True
        Catch ex As SqlException
            _SqlEx = ex
            Throw ex
        End Try
    End Function

    '''<summary>
    '''  Requery junta as etapas de execução do comando e retorno 
    '''  do resultado de acordo com o tipo informado.
    '''  
    '''  Retorna 1 caso DataReader (o leitor fica em _Rd), o primeiro valor caso
    '''  Scalar, inteiro com a quantidade de linhas afetadas caso NonQuery ou
    '''  preenche _Ds e _Dt caso DataSet e DataTable
    '''</summary>
    <CLSCompliant(False)> _
    Public Function _Requery(ByVal retorno As Tp_Retorno, Optional ByVal TableName As String = "tmp") As Object

        Try
            If Not _conectar() Then Return Nothing
            If _Rd IsNot Nothing Then
                If Not _Rd.IsClosed Then
                    _Rd.Close()
                    _conectar()
                    _Com.Connection = _Conexao
                End If
            End If

            'Determine the type of return value to give the command object.
            ' When setting the return, ExecuteNoQuery returns the number of affected rows
            ' When setting the return, ExecuteScalar returns the first column of the first returned row
            ' When setting the return, ExecuteReader returns a SqlDataReader object
            Select Case retorno
                Case Tp_Retorno.DataReader ' Retorna um SqlDataReader
                    _Rd = _Com.ExecuteReader(CommandBehavior.CloseConnection)
                    If _Rd IsNot Nothing Then
                        Return 1
                    End If
                    Return -1

                Case Tp_Retorno.Scalar ' Retorna o primeiro valor da primeira linha
                    Return (_Com.ExecuteScalar)

                Case Tp_Retorno.NonQuery ' Retorna o numero de linhas afetadas
                    Return _Com.ExecuteNonQuery

                Case Tp_Retorno.DataSet ' Retorna um DataSet
                    If _Ds.Tables(TableName) IsNot Nothing Then _Ds.Tables(TableName).Clear()
                    Dim Da As SqlDataAdapter = New SqlDataAdapter(_Com)
                    Da.Fill(_Ds, TableName)
                Case Tp_Retorno.DataTable ' Retorna um DataTable
                    _Dt.Clear()
                    Dim Da As SqlDataAdapter = New SqlDataAdapter(_Com)
                    Da.Fill(_Dt)
                    _Dt.TableName = TableName
            End Select

            Return -1

        Catch ex As SqlException
            ' Close the connection objects.
            _fechar()
            _SqlEx = ex
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Requery junta as etapas de execução do comando e retorno 
    ''' do resultado de acordo com o tipo informado.
    ''' </summary>
    ''' <param name="retorno">Tipo de retorno da query.</param>
    ''' <param name="TableName">Nome da tabela default é = tmp</param>
    ''' <returns></returns>
    ''' <remarks>
    ''' Retorna objeto SqlDataReader caso tp_ret = Datareader, inteiro com a 
    ''' quantidade de linhas afetadas caso NonQuery ou ainda objetos dos tipos 
    ''' DataSet e DataTable se os parâmetros adequados forem informados
    ''' </remarks>
    <CLSCompliant(False)> _
    Public Function _Requery2(ByVal retorno As Tp_Retorno, Optional ByVal TableName As String = "tmp") As QueryResult
        Dim QueryRes As New QueryResult
        QueryRes.ds = New DataSet
        QueryRes.dt = New DataTable
        QueryRes.dp = False
        Try
            _conectar()

            'Determine the type of return value to give the command object.
            ' When setting the return, ExecuteNoQuery returns the number of affected rows
            ' When setting the return, ExecuteScalar returns the first column of the first returned row
            ' When setting the return, ExecuteReader returns a SqlDataReader object
            Select Case retorno
                Case Tp_Retorno.DataReader ' Retorna um SqlDataReader
                    If _Rd IsNot Nothing Then
                        If Not _Rd.IsClosed Then
                            _Rd.Close()
                            _conectar()
                        End If
                    End If
                    QueryRes.rd = _Com.ExecuteReader(CommandBehavior.CloseConnection)

                Case Tp_Retorno.Scalar ' Retorna o primeiro valor da primeira linha
                    QueryRes.sc = _Com.ExecuteScalar

                Case Tp_Retorno.NonQuery ' Retorna o numero de linhas afetadas
                    QueryRes.nl = _Com.ExecuteNonQuery

                Case Tp_Retorno.DataSet ' Retorna um DataSet
                    Dim Da As SqlDataAdapter = New SqlDataAdapter(_Com)
                    Da.Fill(QueryRes.ds)

                Case Tp_Retorno.DataTable ' Retorna um DataTable
                    _Dt = New DataTable
                    Dim Da As SqlDataAdapter = New SqlDataAdapter(_Com)
                    Da.Fill(QueryRes.dt)

            End Select

        Catch ex As SqlException
            ' Close the data reader and the connection objects.
            If QueryRes.rd IsNot Nothing Then
                If Not QueryRes.rd.IsClosed Then
                    QueryRes.rd.Close()
                End If
            End If
            _fechar()
            _SqlEx = ex
            Throw ex
        End Try
        Return QueryRes
    End Function

    '''<summary>
    ''' Retorna o item da coluna do SqlDataReader caso o item seja nulo
    ''' retorna vazio, faz o trim da informação retornada
    '''</summary>
    <CLSCompliant(False)> _
    Public Function _Get(ByVal nomeitem As String) As String

        If Not _Rd.IsDBNull(_Rd.GetOrdinal(nomeitem)) Then
            Return CStr(_Rd.Item(nomeitem)).Trim
        Else
            Return "" ' Se o campo não possuir valor
        End If

    End Function

    '''<summary>
    ''' Fecha qualquer conexação aberto, libera variáveis e objetos instanciados
    '''</summary>
    Public Sub Dispose()
        _fechar()
        _Com = Nothing
        If _Rd IsNot Nothing Then
            _Rd.Close()
        End If
    End Sub

#End Region 'métodos

End Class
