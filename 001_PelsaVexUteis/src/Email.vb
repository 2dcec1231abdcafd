Imports System
Imports System.Net.Mail
Imports System.Net.Mime
''' <summary>
''' Classe que lida com o envio de Mensagens eletronicas.
''' </summary>
''' <remarks></remarks>
Public Class Email

    Sub New()

    End Sub

    ''' <summary>
    ''' Função que envia um email com mensagem de texto, ou html.
    ''' </summary>
    ''' <param name="Texto">Mensagem a ser enviada. Deve ser em formato HTML ou texto</param>
    ''' <param name="Assunto">Assunto da mensagem</param>
    ''' <param name="Destinatarios">Lista de destinatários da mensagem</param>
    ''' <param name="Remente">MailAddress do remetente da mensagem</param>
    ''' <param name="FormatoHtml">Indica se O texto é HTML ou texto simples true=html, false=texto simples</param>
    ''' <param name="ServidorSMTP">String com o endereço do smtp saída do email</param>
    ''' <param name="PortaSMTP">Valor inteiro com a porta de conexão do smtp de saída</param>
    ''' <remarks>Se ocorrerem erros no acesso ao SMTP, a exceção é repassada ao chamador.</remarks>
    Public Sub EnviaEmail(ByVal Texto As String, ByVal Assunto As String,
                        ByVal Destinatarios As List(Of MailAddress), ByVal Remente As MailAddress,
                        ByVal FormatoHtml As Boolean, ByVal ServidorSMTP As String, ByVal PortaSMTP As Integer)
        Try
            ' Cria mensagem
            Using Email As New System.Net.Mail.MailMessage

            'Corpo da mensagem
            Email.Body = Texto
            'Assunto
            Email.Subject = Assunto
            'Destinatário
            For i As Integer = 0 To Destinatarios.Count - 1
                Email.To.Add(Destinatarios(i))
            Next
            'misturar Plain text e campos HTML
            Email.IsBodyHtml = FormatoHtml

            'De: (Remetent)
            Email.From = Remente

            'Usei ISO-8859-1 para me adequar ao formato do Exchange
            Email.BodyEncoding = System.Text.Encoding.GetEncoding("ISO-8859-1")

            Using SMTP As New SmtpClient(ServidorSMTP, PortaSMTP)
            SMTP.Send(Email)
            End Using
            End Using

        Catch
            Throw
        End Try
    End Sub

End Class
