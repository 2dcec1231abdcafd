Imports Xunit
Imports System.Net.Mail
Imports netDumbster.smtp
Imports PelsaVex.Uteis

Public Class EmailTests
    ''' <summary>
    ''' Binding to port 0 makes the OS choose a free loopback port. The listener is stopped at once,
    ''' so the port can go to the test SMTP server or, in the error test, have nothing listening.
    ''' </summary>
    Private Shared Function PortaLivre() As Integer
        Dim L As New System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0)
        L.Start()
        Dim P As Integer = CType(L.LocalEndpoint, System.Net.IPEndPoint).Port
        L.Stop()
        Return P
    End Function

    <Fact>
    Public Sub EnviaEmail_EntregaAMensagemAoServidorSMTP()
        Dim Porta As Integer = PortaLivre()
        ' SimpleSmtpServer keeps every message it receives in memory, so the test can inspect what
        ' both EnviaEmail versions sent. Finally stops it even when an assertion fails.
        Dim Servidor As SimpleSmtpServer = SimpleSmtpServer.Start(Porta)
        Try
            Dim Para As New List(Of MailAddress) From {New MailAddress("a@exemplo.com.br"), New MailAddress("b@exemplo.com.br")}
            ' The two entry points order their arguments differently. Email.EnviaEmail takes body,
            ' subject, MailAddress recipients and sender, while FuncoesComuns.EnviaEmail takes
            ' string recipients, sender, body and subject. Both end with host and port, and both
            ' deliver to the same local server.
            Call New Email().EnviaEmail("<p>ação</p>", "Assunto um", Para, New MailAddress("de@exemplo.com.br"), True, "127.0.0.1", Porta)
            FuncoesComuns.EnviaEmail(New List(Of String) From {"c@exemplo.com.br"}, "de@exemplo.com.br", "<b>corpo dois</b>", "Assunto dois", "127.0.0.1", Porta, True)

            Assert.Equal(2, Servidor.ReceivedEmailCount)
            Dim M1 = Servidor.ReceivedEmail.First(Function(m) m.Subject = "Assunto um")
            Dim M2 = Servidor.ReceivedEmail.First(Function(m) m.Subject = "Assunto dois")
            Assert.Equal(2, M1.ToAddresses.Length)
            ' um só Content-Type, o do HTML, com o charset
            Assert.Equal(M1.Data.IndexOf("Content-Type:"), M1.Data.LastIndexOf("Content-Type:"))
            Assert.Contains("Content-Type: text/html; charset=iso-8859-1", M1.Data)
            Assert.Equal("de@exemplo.com.br", M1.FromAddress.Address)
            Assert.Equal("c@exemplo.com.br", M2.ToAddresses(0).Address)
            Assert.Contains("corpo dois", M2.MessageParts(0).BodyData)
        Finally
            Servidor.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub EnviaEmail_RepassaOErroDeSMTP()
        Dim Porta As Integer = PortaLivre()
        ' Nothing listens on the released port, so sending must fail. ThrowsAny accepts any
        ' exception type, so this only checks that the error reaches the caller.
        Assert.ThrowsAny(Of Exception)(Sub() FuncoesComuns.EnviaEmail(New List(Of String) From {"c@exemplo.com.br"}, "de@exemplo.com.br", "x", "y", "127.0.0.1", Porta))
    End Sub
End Class
