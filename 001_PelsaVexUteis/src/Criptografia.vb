Imports System.Security
Imports System.Text
Imports System.IO
Imports System.Security.Cryptography

Public Module Criptografia
#Region "Variáveis para GeraHash"
    Dim IV(7) As Byte
    Dim key(7) As Byte

#End Region

#Region "Funções"
    ''' <summary>
    ''' Realiza criptografia de uma string segundo uma chave passada.
    ''' </summary>
    ''' <param name="chave">Chave de acesso à termperação de crip/decriptografia.</param>
    ''' <param name="Valor">String a ser Crip/Decriptografado.</param>
    ''' <returns>Retorna uma string representando a dado cript/decriptografado.</returns>
    ''' <remarks>
    ''' Realiza o CryptoStream Encriptografia de uma string usando objetos do .Net
    ''' Cada par chave,senha gera uma senha diferente, para decriptar um senha
    ''' é necessário usar a mesma chave.
    ''' </remarks>
    Public Function Encripta(ByVal chave As String, ByVal Valor As String) As String
        If ChaveIni(chave) = True Then
            Dim crip As CryptoStream                 'Saida Criptgrafada
            Dim myDES As New DESCryptoServiceProvider   'Tipo de Criptografia
            Dim senha() As Byte                         'Array com a senha a Criptografar
            Dim sai As String                           'Entrada a ser Criptografada

            Dim key() As Byte = System.Text.Encoding.UTF8.GetBytes(chave)
            Try
                senha = System.Text.Encoding.UTF8.GetBytes(Valor)
                Dim ms As New MemoryStream

                crip = New CryptoStream(ms, myDES.CreateEncryptor(key, IV), _
                  CryptoStreamMode.Write)

                crip.Write(senha, 0, senha.Length)
                crip.FlushFinalBlock()

                sai = Convert.ToBase64String(ms.ToArray())
            Catch ex As Exception
                sai = ("Erro")
            End Try
            Return sai
        Else
            Return "Erro"
        End If
    End Function

    ''' <summary>
    ''' Realiza decriptografia de uma string segundo uma chave passada.
    ''' </summary>
    ''' <param name="chave">Chave de acesso à termperação de crip/decriptografia.</param>
    ''' <param name="Valor">String que será Crip/Decriptografado.</param>
    ''' <returns>Retorna uma string representando a dado cript/decriptografado.</returns>
    ''' <remarks>
    ''' Realiza o uso de um CryptoStream para realizar a decriptografia de uma
    ''' string utilizando objetos do .Net.
    ''' Cada par chave,senha gera uma senha diferente, para decriptar uma senha
    ''' é necessário usar a mesma chave.
    ''' </remarks>
    Public Function Decripta(ByVal chave As String, ByVal Valor As String) As String
        If ChaveIni(chave) = True Then
            Dim DeCrip As CryptoStream                          'Saida Decriptada
            Dim myDES As New DESCryptoServiceProvider           'Tipo de DesCriptografia
            Dim senha(Valor.Length) As Byte                     'Array com a senha a Decriptografar
            Dim sai As String                                   'Entrada a ser DeCriptografada

            Dim key() As Byte = System.Text.Encoding.UTF8.GetBytes(chave)

            Try
                senha = Convert.FromBase64String(Valor)
                Dim ms As New MemoryStream
                DeCrip = New CryptoStream(ms, myDES.CreateDecryptor(key, IV), CryptoStreamMode.Write)

                DeCrip.Write(senha, 0, senha.Length)
                DeCrip.FlushFinalBlock()

                Dim utf8 As System.Text.Encoding = System.Text.Encoding.UTF8
                sai = utf8.GetString(ms.ToArray())

            Catch ex As Exception
                sai = "Erro"
            End Try
            Return sai
        Else
            Return "Erro"
        End If
    End Function

    ''' <summary>
    ''' Cria as duas chaves de criptografia IV e DES com base em uma chave passada.
    ''' </summary>
    ''' <param name="chave">String que deve gerar uma Hash via encriptação SHA1</param>
    ''' <returns>Retorna um True se bem sucedido ou False em caso de erro.</returns>
    ''' <remarks>
    ''' As dias chaves IV e DES devem ser criadas cara utilização da Crip/Decriptografia
    ''' A mesma chave é enviada para as duas operações
    ''' </remarks>
    Public Function ChaveIni(ByVal chave As String) As Boolean
        Dim ChvCript() As Byte                          'Chave a ser encriptada em SHA1
        Dim EncHash As SHA1CryptoServiceProvider        'objeto SHA1
        Dim Hash() As Byte                              'Resultado Encriptografado
        Dim j As Integer                                'Demonstrativo

        Try
            ReDim ChvCript(chave.Length - 1)
            Dim unicEncoding As New System.Text.ASCIIEncoding()
            unicEncoding.GetBytes(chave, 0, chave.Length, ChvCript, 0)

            EncHash = New SHA1CryptoServiceProvider()
            Hash = EncHash.ComputeHash(ChvCript)

            For i As Integer = 0 To 7
                key(i) = Hash(i)
            Next

            For j = 8 To 15
                IV(j - 8) = Hash(j)
            Next

            ChaveIni = True
        Catch ex As Exception
            ChaveIni = False
        End Try
    End Function

    ''' <summary>
    ''' Realiza uma encriptação MD5 e converte esta para um array de bytes e
    ''' retorna o array por referência e uma string "" ou retorna
    ''' "Erro" em caso de falha durante o processo
    ''' </summary>
    ''' <param name="resp">Array de bytes que irá guardar o resultado do processo.</param>
    ''' <param name="dado">String a ser encriptada MD5.</param>
    ''' <returns>Retorna uma string que pode ser "" ou "Erro e o resutlado via ByRef" senha</returns>
    ''' <remarks>
    ''' Realiza uma encriptação MD5 da frase passada por referência no array de bytes.
    ''' Em caso de erro retorna "Erro"
    ''' </remarks>
    Public Function SenhaMD5(ByRef resp() As Byte, ByVal dado As String) As String
        Try
            ' Create a new instance of the UnicodeEncoding class.
            Dim ByteConverter As New System.Text.UnicodeEncoding()

            ' Convert to an array of bytes.
            Dim dataToHash As Byte() = ByteConverter.GetBytes(dado)

            ' Create a new instance of the MD5CryptoServiceProvider object.
            Dim md5Hasher As New MD5CryptoServiceProvider()

            ' Compute the hash.
            Dim data As Byte() = md5Hasher.ComputeHash(dataToHash)

            resp = data
            Return ("")
        Catch ex As Exception
            Return "Erro"
        End Try
    End Function

    ''' <summary>
    ''' Realiza uma encriptação SHA1 e converte esta para um array de bytes e
    ''' retorna o array por referência e uma string "" ou retorna
    ''' "Erro" em caso de falha durante o processo
    ''' </summary>
    ''' <param name="resp">Array de bytes que irá guardar o resultado do processo.</param>
    ''' <param name="dado">String a ser encriptada SHA1.</param>
    ''' <returns>Retorna uma string que pode ser "" ou "Erro e o resutlado via ByRef" senha</returns>
    ''' <remarks>
    ''' Realiza uma encriptação SHA1 da frase passada por referência no array de bytes.
    ''' Em caso de erro retorna "Erro"
    ''' </remarks>
    Public Function SenhaSHA(ByRef resp() As Byte, ByVal dado As String) As String
        Try
            ' Create a new instance of the UnicodeEncoding class.
            Dim ByteConverter As New System.Text.UnicodeEncoding()

            ' Convert to an array of bytes.
            Dim dataToHash As Byte() = ByteConverter.GetBytes(dado)

            ' Create a new instance of the SHA1CryptoServiceProvider object.
            Dim SHA1Hasher As New SHA1CryptoServiceProvider()

            ' Compute the hash.
            Dim data As Byte() = SHA1Hasher.ComputeHash(dataToHash)

            resp = data
            Return ("")
        Catch ex As Exception
            Return "Erro"
        End Try
    End Function

#End Region

End Module
