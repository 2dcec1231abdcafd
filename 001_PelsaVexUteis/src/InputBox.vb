''' <summary>
''' Caixa de dialogo modal que pede um texto ao usuario.
''' </summary>
''' <remarks>
''' Mostra a mensagem, uma caixa de texto com o valor padrao e os botoes OK e Cancelar.
''' Retorna o botao pressionado e o texto digitado em um InputBoxResult.
''' </remarks>
Public Class InputBox
    Inherits Form

    Private ReadOnly LblPrompt As New Label
    Private ReadOnly TxtResposta As New TextBox
    Private ReadOnly BotOK As New Button
    Private ReadOnly BotCancela As New Button

    Private Sub New(ByVal Prompt As String, ByVal Titulo As String, ByVal Padrao As String)
        Text = Titulo
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        MinimizeBox = False
        MaximizeBox = False
        ShowInTaskbar = False
        ClientSize = New Size(360, 130)

        LblPrompt.SetBounds(10, 10, 340, 50)
        LblPrompt.Text = Prompt
        TxtResposta.SetBounds(10, 65, 340, 20)
        TxtResposta.Text = Padrao
        BotOK.SetBounds(194, 95, 75, 25)
        BotOK.Text = "OK"
        BotOK.DialogResult = DialogResult.OK
        BotCancela.SetBounds(275, 95, 75, 25)
        BotCancela.Text = "Cancelar"
        BotCancela.DialogResult = DialogResult.Cancel

        Controls.AddRange(New Control() {LblPrompt, TxtResposta, BotOK, BotCancela})
        AcceptButton = BotOK
        CancelButton = BotCancela
    End Sub

    ''' <summary>
    ''' Mostra a caixa e espera a resposta do usuario.
    ''' </summary>
    ''' <param name="Prompt">Mensagem mostrada acima da caixa de texto</param>
    ''' <param name="Titulo">Titulo da janela</param>
    ''' <param name="Padrao">Texto inicial da caixa de texto</param>
    ''' <returns>O botao pressionado (OK ou Cancel) e o texto digitado; com Cancel, texto vazio (os chamadores so leem o texto)</returns>
    Public Overloads Shared Function Show(ByVal Prompt As String, ByVal Titulo As String, ByVal Padrao As String) As InputBoxResult
        Using F As New InputBox(Prompt, Titulo, Padrao)
            Dim Res As New InputBoxResult
            Res.ReturnCode = F.ShowDialog()
            Res.Text = ""
            If Res.ReturnCode = DialogResult.OK Then Res.Text = F.TxtResposta.Text
            Return Res
        End Using
    End Function

End Class
