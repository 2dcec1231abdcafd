Imports System.Text.RegularExpressions
Imports System.Security.Cryptography
Imports System.Text
Imports System.Net.Mail
''' <summary>
''' Shared conversion and check helpers. Most of them treat Nothing, DBNull and empty text as no
''' value.
''' </summary>
Public Class FuncoesComuns
  ''' <summary>
  ''' Pairs a value with its display text. ToString returns the text, so list controls show Texto
  ''' while Valor stays available.
  ''' </summary>
  Public Class ParValorTexto
    Private Vlr As Object
    Private Txt As String

    Public ReadOnly Property Valor() As Object
      Get
        Return Vlr
      End Get
    End Property

    Public ReadOnly Property Texto() As String
      Get
        Return Txt
      End Get
    End Property

    Public Sub New(ByVal NovoValor As Object, ByVal NovoTexto As String)
      Vlr = NovoValor
      Txt = NovoTexto
    End Sub

    Public Overrides Function ToString() As String
      Return Txt
    End Function

  End Class

  ''' <summary>
  ''' Hashes the UTF-16 little-endian bytes of the text. The 16-byte result therefore differs from
  ''' an MD5 of the same text encoded as UTF-8 or ASCII.
  ''' </summary>
  Shared Function MD5Encripta(ByVal strEnc As String) As Byte()
    Dim strEncBytes As Byte() = (New UnicodeEncoding).GetBytes(strEnc)
    Dim objMD5 As New MD5CryptoServiceProvider
    Dim strEncryp As Byte() = objMD5.ComputeHash(strEncBytes)
    Return strEncryp
  End Function

  Shared Function ASC(ByVal c As Char) As Integer
    ASC = System.Convert.ToInt16(c)
  End Function

  Shared Function CHR(ByVal i As Integer) As Char
    CHR = System.Convert.ToChar(i)
  End Function

  '********************************************************************************
  '* Função:       TestaExp
  '*    Retorn: 'True'     - Conforme Padrão Estabelecido
  '*            'False'    - Inválido
  '*               parâmetros
  '*           'Testar'    - String a ser Testada
  '*           'Pattern'   - Padão usado para teste
  ' Retornos Uteis:
  '        Cpf('True' = Válido, 'False' = Inválido)
  '        Cgc('True' = Válido, 'False' = Inválido)
  '        Chassi('True' = Válido, 'False' = Inválido)
  '        Email('True' = Válido, 'False' = Inválido)
  '   Para outros padrões veja documentação ' RegularExpressionValidator()'
  '
  Public Shared Function TestaExp(ByVal Testar As String, _
                                  ByVal Pattern As String) As Boolean
    TestaExp = Regex.IsMatch(Testar, Pattern, RegexOptions.None)
  End Function
  '********************************************************************************
  '* Função:       SoData
  '* Objetivo:     Retorna apenas a data sem horário
  '*
  '*               parâmetros
  '*           'Data'        - Data com Horário
  Public Shared Function SoData(ByVal Data As Date) As Date
    SoData = New Date(Data.Year, Data.Month, Data.Day)
  End Function

  ''' <summary>
  ''' Turns DBNull into Nothing. Any other value, including Nothing, is returned unchanged.
  ''' </summary>
  Public Shared Function IsNull(ByVal obj As Object) As Object
    If Not obj Is Nothing Then
      If obj.Equals(DBNull.Value) Then
        Return Nothing
      End If
      Return obj
    Else
      Return obj
    End If
  End Function
  Public Shared Function ToBool(ByVal obj As Object, ByVal OQueVolta As Boolean) As Boolean
    If Not obj Is Nothing AndAlso Not obj Is DBNull.Value Then
      ToBool = CBool(obj)
    Else
      ToBool = OQueVolta
    End If
  End Function
  '********************************************************************************
  '* Função:       ToNothing
  '* Objetivo:     Retorna Nothing se o valor do indicado no par. Valor
  '*               Também Se Obj for NULL retorna nothing
  '*
  '*               parâmetros
  '*           'Obj'        - Valor a ser Testado
  '*           'Valor'    - Valor a Verificar erros, retorna Nothing se Obj.equals(Valor)
  '*
  Public Shared Function ToNothing(ByVal Obj As Object, _
                                   ByVal Valor As Object) As Object
    ' Compares the text forms, so 0 and "0" match. Valor must not be Nothing.
    If Obj Is Nothing OrElse Obj.ToString.Equals(Valor.ToString) Then
      Return Nothing
    Else
      Return Obj
    End If
  End Function
  '********************************************************************************
  '* Função:       ToDate
  '* Objetivo:     Converte Object para date, retorna NOTHING se der algum erro
  '*
  '*               parâmetros
  '*           'Obj'        - Valor a ser Testado
  '*
  Public Shared Function ToDate(ByVal Obj As Object) As Object

    ' Returning Object keeps a failure as Nothing instead of the Date default. DBNull's text is
    ' empty, so DBNull also gives Nothing. Text is read with the current culture.
    If Not Obj Is Nothing AndAlso Not Obj.ToString = String.Empty Then
      Try
        Return Convert.ToDateTime(Obj)
      Catch ex As Exception
        Return Nothing
      End Try
    Else
      Return Nothing
    End If

  End Function

  '********************************************************************************
  '* Função:       ToDateStr
  '* Objetivo:     Converte Object para string no formato indicado, volta "" em caso de erro
  '*
  '*               parâmetros
  '*           'Obj'        - Valor a ser Testado
  '*
  Public Shared Function ToDateStr(ByVal Obj As Object, _
                                   ByVal Formato As String) As String

    If Not Obj Is Nothing AndAlso Not Obj.ToString = String.Empty Then
      Try
        Return Convert.ToDateTime(Obj).ToString(Formato)
      Catch ex As Exception
        Return ""
      End Try
    Else
      Return ""
    End If

  End Function

  Public Shared Function ToDateStr(ByVal Obj As Object, _
                                   ByVal Formato As String, _
                                   ByVal strRetorno As String) As String

    If Not Obj Is Nothing AndAlso Not Obj.ToString = String.Empty Then
      Try
        Return Convert.ToDateTime(Obj).ToString(Formato)
      Catch ex As Exception
        Return strRetorno
      End Try
    Else
      Return strRetorno
    End If

  End Function


  '********************************************************************************
  '* Função:       IsNumeric
  '* Objetivo:     Testa se Obj (pode ser um string por ex) é numérico
  '*
  '*               parâmetros
  '*           'Obj'        - Valor a ser Testado
  '*
  Public Shared Function IsNumeric(ByVal num As Object) As Boolean
    Try
      Convert.ToDouble(num)
      Return True
    Catch ex As System.Exception
      Return False
    End Try

  End Function
  Public Shared Function IsNumeric(ByVal num As Object, ByVal PodeNulo As Boolean) As Boolean

    ' And evaluates both sides, so num.ToString runs even when PodeNulo is False. num must not be
    ' Nothing.
    If PodeNulo And num.ToString.Length = 0 Then Return True
    Return IsNumeric(num)
  End Function
  Public Shared Function IsDate(ByVal obj As Object) As Boolean
    Try
      ' Convert.ToDateTime returns the minimum date for Nothing, so Nothing counts as a date.
      Convert.ToDateTime(obj)
      Return True
    Catch ex As System.Exception
      Return False
    End Try
  End Function

  Public Shared Function IsDate(ByVal obj As Object, _
                                ByVal PodeNulo As Boolean) As Boolean

    If PodeNulo And obj.ToString.Length = 0 Then Return True
    Return IsDate(obj)

  End Function
  Public Shared Function TestaTamanho(ByRef str As String, _
                                   ByVal TamMax As Integer, _
                                   Optional ByVal PodeNulo As Boolean = False) As Boolean
    '
    '      parâmetros
    '           'str'        - String a ser Testado
    '           'TamMax'    - Tamanho Máximo a Ser Testado
    '
    Dim Ok As Boolean = True
    ' str must not be Nothing. Empty text passes only when PodeNulo is True, and a length equal to
    ' TamMax passes.
    If str.Length > TamMax Then Ok = False
    If Not PodeNulo AndAlso str.Length = 0 Then Ok = False
    Return Ok
  End Function
  '---------------------------------------------------------------------------------
  ' ** FUNÇÃO       : ToStr
  ' ** OBJETIVO     : Converter um Objeto a um String, específico para DataReader
  ' **                Testa se o Objeto é nulo antes de converter
  ' **                Voltando Zero se obj.ToString = "" ou DbNull.Value
  '                 Use a outra função caso precise retornar um outro valor
  ' ** PARÂMETROS:
  ' **    obj - Objeto a ser Convertido
  ' **  VoltaZero - Retornar 0 se vazio (senão volta "")
  ' ** RETORNO      : Valor Convertido
  ' ** DEPENDENCIAS : Rotinas Visual Basic
  '----------------------------
  Public Shared Function ToStr(ByVal obj As Object, _
                               ByVal VoltaZero As Boolean) As String
    ' Text of only spaces is not empty at this test, so it comes back trimmed to "" rather than
    ' "0".
    If Not obj Is Nothing AndAlso Not obj Is DBNull.Value AndAlso obj.ToString <> "" Then
      Return CStr(obj).Trim
    Else
      If VoltaZero Then
        Return "0"
      Else
        Return ""
      End If
    End If
  End Function
  Public Shared Function ToStr(ByVal obj As Object, _
                               ByVal OqueVolta As String) As String
    If Not obj Is Nothing AndAlso Not obj Is DBNull.Value AndAlso obj.ToString <> "" Then
      Return obj.ToString.Trim
    Else
      Return OqueVolta
    End If
  End Function
  Public Shared Function ToStr(ByVal obj As Object, _
                                ByVal Numero As Double) As String
    Try
      If obj Is Nothing Then
        Return Nothing
      Else
        ' DBNull's text is empty, so DBNull returns Numero as text. Unlike the other overloads,
        ' the result is not trimmed.
        If obj.ToString.Equals(String.Empty) Then Return Numero.ToString
        Return obj.ToString
      End If
    Catch
      Return Nothing
    End Try

  End Function
  '---------------------------------------------------------------------------------
  ' ** FUNÇÃO       : ToStr
  ' ** OBJETIVO     : Converter String para o formato indicado
  ' ** PARÂMETROS:
  ' **    valor - valor a ser mostrado
  ' **  formato - formato a ser usado
  ' ** RETORNO      : Valor Convertido
  '----------------------------
  Public Shared Function ToStr(ByVal valor As String, _
                               ByVal formato As String) As String
    If valor.Length > 0 Then
      Return (CDbl(valor).ToString(formato))
    Else
      Return ""
    End If
  End Function
  
  Public Shared Function ObjDblToStr(ByVal obj As Object, _
                                     ByVal Ncasas As Integer, _
                                     ByVal OqueVolta As String) As String
    Try
      If Not obj Is Nothing AndAlso Not obj Is DBNull.Value Then
        ' "F" plus Ncasas gives a fixed-decimal format, so 3.14159 with 2 gives "3.14". A value
        ' that cannot convert returns OqueVolta.
        Return CDbl(obj).ToString("F" & Ncasas.ToString)
      Else
        Return OqueVolta
      End If
    Catch ex As Exception
      Return OqueVolta
    End Try
  End Function

  ''' <summary>
  ''' Replaces all content with a single red label.
  ''' </summary>
  Public Shared Sub DescarregaPagina(ByVal pag As System.Web.UI.Page)
    ' Limpa Pagina
    For x As Integer = 0 To pag.Controls.Count - 1
      pag.Controls.Remove(pag.Controls.Item(0))
    Next
    Dim lbl As New System.Web.UI.WebControls.Label
    lbl.Text = "Sem acesso a este item."
    lbl.Font.Name = "Verdana"
    lbl.Font.Bold = True
    lbl.ForeColor = Drawing.Color.Red
    lbl.Font.Size = System.Web.UI.WebControls.FontUnit.XSmall
    pag.Controls.Add(lbl)
  End Sub

  Public Shared Sub DescarregaPagina(ByVal pag As System.Web.UI.Page, ByVal msg As String)
    ' Limpa Pagina
    For x As Integer = 0 To pag.Controls.Count - 1
      pag.Controls.Remove(pag.Controls.Item(0))
    Next
    Dim lbl As New System.Web.UI.WebControls.Label
    lbl.Text = msg
    lbl.Font.Name = "Verdana"
    lbl.Font.Bold = True
    lbl.ForeColor = Drawing.Color.Red
    lbl.Font.Size = System.Web.UI.WebControls.FontUnit.XSmall
    pag.Controls.Add(lbl)
  End Sub

  Public Shared Sub DescarregaPagina(ByVal pag As System.Web.UI.UserControl)
    ' Limpa Pagina
    For x As Integer = 0 To pag.Controls.Count - 1
      pag.Controls.Remove(pag.Controls.Item(0))
    Next
    Dim lbl As New System.Web.UI.WebControls.Label
    lbl.Text = "Sem acesso a este item."
    lbl.Font.Name = "Verdana"
    lbl.Font.Bold = True
    lbl.ForeColor = Drawing.Color.Red
    lbl.Font.Size = System.Web.UI.WebControls.FontUnit.XSmall
    pag.Controls.Add(lbl)
  End Sub

  Public Shared Sub DescarregaPagina(ByVal pag As System.Web.UI.UserControl, ByVal msg As String)
    ' Limpa Pagina
    For x As Integer = 0 To pag.Controls.Count - 1
      pag.Controls.Remove(pag.Controls.Item(0))
    Next
    Dim lbl As New System.Web.UI.WebControls.Label
    lbl.Text = msg
    lbl.Font.Name = "Verdana"
    lbl.Font.Bold = True
    lbl.ForeColor = Drawing.Color.Red
    lbl.Font.Size = System.Web.UI.WebControls.FontUnit.XSmall
    pag.Controls.Add(lbl)
  End Sub

  Shared Function RGB(ByVal R As Byte, ByVal G As Byte, ByVal B As Byte) As Integer
    ' Red goes in the low byte, as in a Win32 COLORREF: RGB(0,0,255) is &HFF0000, which is
    ' 16711680.
    RGB = R + G * &H100 + B * &H10000
  End Function

  ' Mesma coisa que o RGB de cima, mudando o nome da função e tipo de retorno
  <CLSCompliant(False)> _
  Shared Function RGB_UInt32(ByVal R As Byte, ByVal G As Byte, ByVal B As Byte) As UInt32
    RGB_UInt32 = System.Convert.ToUInt32(R + G * &H100 + B * &H10000)
  End Function

  ''' <summary>
  ''' Divides by powers of 1024: 1536 gives "1.50 KB". Values below 1024, including negatives, are
  ''' shown as whole bytes. The decimal separator follows the current culture.
  ''' </summary>
  Public Shared Function FormataTam(ByVal tamanho As Long) As String
    Dim kb, mb, gb As Long
    kb = 1024
    mb = kb * 1024
    gb = mb * 1024
    If tamanho < gb Then
      If tamanho < mb Then
        If tamanho < kb Then
          Return tamanho.ToString & " B"
        Else
          Return (tamanho / kb).ToString("#.00") & " KB"
        End If
      Else
        Return (tamanho / mb).ToString("#.00") & " MB"
      End If
    Else
      Return (tamanho / gb).ToString("#.00") & " GB"
    End If
  End Function

  ''' <summary>
  ''' Each address in para is added to To, and a malformed address throws before anything is sent.
  ''' The send is synchronous and any error reaches the caller.
  ''' </summary>
  Public Shared Sub EnviaEmail(ByVal para As List(Of String), _
                                   ByVal de As String, _
                                   ByVal texto As String, _
                                   ByVal assunto As String, _
                                   ByVal smtpserver As String, _
                                   ByVal porta As Integer, _
                                   Optional ByVal FlagIsHTML As Boolean = False)

    Try

      Dim SmtpMail As New SmtpClient
      Dim objMensagem As New MailMessage
      For x As Integer = 0 To para.Count - 1
        objMensagem.To.Add(para.Item(x))
      Next
      objMensagem.From = New MailAddress(de)
      objMensagem.Body = texto
      objMensagem.Subject = assunto
      objMensagem.IsBodyHtml = FlagIsHTML

      SmtpMail.Host = smtpserver
      SmtpMail.Port = porta
      SmtpMail.Send(objMensagem)

    Catch ex As Exception
      Throw
    End Try

  End Sub

  ''' <summary>
  ''' Example: 12.3045 is 12 degrees 30 minutes 45 seconds, so 12 + 30/60 + 45/3600 = 12.5125. Input
  ''' is expected to be non-negative, since Floor rounds a negative value down to the next lower
  ''' degree.
  ''' </summary>
  Public Shared Function GMStoGD(ByVal GMS As Double) As Double
    '--------------------------------------------------------------------------
    ' Converte GMS (formato GG.MMSSss) em GD (graus decimais)
    '--------------------------------------------------------------------------
    Dim GD As Double
    Dim Graus As Integer = Math.Floor(GMS)
    Dim Minutos As Integer = Math.Floor(Math.Round((GMS - Graus) * 100, 6))
    Dim Segundos As Double = (GMS - Graus - Minutos / 100) * 10000
    GD = Graus + Minutos / 60 + Segundos / 3600

    Return GD

  End Function

  ''' <summary>
  ''' Copies rows as tab-separated text, with a tab after every field and a new line after every
  ''' row. Returns False on any error, including a caller thread that is not STA.
  ''' </summary>
  Public Shared Function ListViewToClipboard(ByVal LView As ListView, _
                                        Optional ByVal IncluiHeaders As Boolean = False, _
                                        Optional ByVal CopiaTudo As Boolean = False) As Boolean

    ' Joga Conteudo da ListView para Area de Transferencia
    Dim lvItems As ListView.ListViewItemCollection
    Dim Contadorx As Integer
    Dim Linha As String = ""
    Dim Buffer As String = ""
    Try
      lvItems = LView.Items
      Contadorx = LView.Columns.Count

      ' Atribui Headers
      If IncluiHeaders Then
        For x As Integer = 0 To Contadorx - 1
          Linha &= LView.Columns(x).Text & CHR(9)
        Next
        Buffer &= Linha & System.Environment.NewLine
      End If

      For y As Integer = 0 To lvItems.Count - 1
        If lvItems(y).Selected OrElse CopiaTudo Then ' Se está Selecionado copia
          Linha = ""
          For x As Integer = 0 To lvItems.Item(y).SubItems.Count - 1
            Linha &= lvItems.Item(y).SubItems(x).Text & CHR(9)
          Next
          Buffer &= Linha & System.Environment.NewLine
        End If
      Next
      lvItems = Nothing

      ' Envia para Area de Transferencia
      Clipboard.Clear()
      Clipboard.SetText(Buffer)
      Return True
    Catch ex As Exception
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Letters are replaced by position, so the two strings must stay aligned character by character.
  ''' Remove followed by Insert keeps the length, so Cont stays within range.
  ''' </summary>
  Public Shared Function TrocaAcento(ByVal Palavra As String) As String

    Dim Cont As Integer
    Dim maiusculas As String = "àáâãäèéêëìíîïòóôõöùúûüÀÁÂÃÄÈÉÊËÌÍÎÒÓÔÕÖÙÚÛÜçÇñÑ"
    Dim resultado As Integer
    '                           aaaaaeeeeiiiiooooouuuuAAAAAEEEEIIIOOOOOUUUUcCnN
    Dim minusculas As String = "aaaaaeeeeiiiiooooouuuuAAAAAEEEEIIIOOOOOUUUUcCnN"

    If Palavra <> "" Then

      For Cont = 0 To Palavra.Length - 1
        resultado = maiusculas.IndexOf(Palavra(Cont))
        If resultado >= 0 Then
          Palavra = Palavra.Remove(Cont, 1)
          Palavra = Palavra.Insert(Cont, minusculas(resultado))
        End If
      Next

    End If

    Return Palavra

  End Function

  ''' <summary>
  ''' Accepts only 11 unformatted digits, so dots and the dash must be stripped first.
  ''' </summary>
  Public Shared Function ValidaCPF(ByVal CPF As String) As Boolean
    ' Valida Cpf
    Dim Sum As Integer
    Dim Res As Integer
    If Not IsNumeric(CPF) OrElse CPF.Length <> 11 Then Return False
    ' Padão de Numero:
    ' xxx.xxx.xxx-dg -> dg = Digitos Verificadores

    ' 0 a 8 -> é o número em si, do 9 até o 11 os digitos verificadores
    For Dgs As Integer = 0 To 1
      Sum = 0
      For Scont As Integer = 0 To 8 + Dgs
        ' The first pass weights digits 0 to 8 by 10 down to 2. The second pass weights digits 0
        ' to 9 by 11 down to 2, so it includes the first check digit.
        Sum += CInt(CPF.Substring(Scont, 1)) * (10 + Dgs - Scont)
      Next
      ' Sum - (Sum \ 11) * 11 is Sum Mod 11. A sum of 162 leaves 8, so the check digit must be 3.
      ' Remainders 0 and 1 give 11 and 10, and both are stored as 0.
      Res = 11 - (Sum - (Sum \ 11) * 11)
      If Res = 10 Or Res = 11 Then Res = 0
      If Res <> CInt(CPF.Substring(9 + Dgs, 1)) Then Return False
    Next
    Return True
  End Function

  Public Shared Function FormataCPF(ByVal cpf As String) As String
    If cpf.Length = 11 Then
      ' Each offset counts the characters already inserted: "12345678901" becomes
      ' "123.456.789-01".
      Return cpf.Insert(3, ".").Insert(7, ".").Insert(11, "-")
    Else : Return cpf
    End If
  End Function

  Public Shared Function ValidaEmail(ByVal Email As String) As Boolean
    ' Valida Formato Email
    ' Padroes:
    ' <login>@<servidor>
    ' <servidor> : <servidor>.<dominio> ou <servicos>.<servidor>.<dominio>
    ' <dominio> : com, net, gov, br etc...
    If Email.Length <= 0 Then Return False
    If Not (Email.Contains("@") And Email.Contains(".") And Not Email.Contains(" ")) Then Return False
    ' Existe @, ., não existe espaco, vamos dividir, primeiro pelo @
    Dim x() As String = Email.Split("@"c)
    If x.Length > 2 Then Return False
    x = x(1).Split("."c)
    If x.Length > 3 Then Return False
    Return True
  End Function

End Class
