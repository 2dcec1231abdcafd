Imports Xunit
Imports PelsaVex.Uteis

Public Class InputBoxTests
    ''' Answers the dialog, noting its prompt and default text, with Texto and the button Botao.
    Private Shared Function Responde(ByVal Texto As String, ByVal Botao As String) As InputBoxResult
        ' Set inside the callback so the assertions can run after InputBox.Show returns.
        Dim Prompt As String = Nothing, Padrao As String = Nothing
        Dim Res As InputBoxResult = Nothing
        ' Dialogos runs this callback on the modal form while Show blocks. Reading the first
        ' TextBox and Label before typing captures the default text and the prompt.
        BancoDeTeste.Dialogos(Sub(F)
                                  Padrao = F.Controls.OfType(Of TextBox)().First().Text
                                  Prompt = F.Controls.OfType(Of Label)().First().Text
                                  BancoDeTeste.Digita(F, Texto, Botao)
                              End Sub, Sub() Res = InputBox.Show("Nome da camada:", "Nova camada", "Camada1"))
        Assert.Equal("Nome da camada:", Prompt)
        Assert.Equal("Camada1", Padrao)
        Return Res
    End Function

    <Fact>
    Public Sub Show_DevolveOBotaoEOTextoDigitado()
        Dim Res As InputBoxResult = Responde("Rios", "OK")
        Assert.Equal(DialogResult.OK, Res.ReturnCode)
        Assert.Equal("Rios", Res.Text)
        ' The button captioned "Cancelar" gives DialogResult.Cancel; the typed text is not checked
        ' in that case.
        Assert.Equal(DialogResult.Cancel, Responde("x", "Cancelar").ReturnCode)
    End Sub
End Class
