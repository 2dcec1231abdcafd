Imports Xunit
Imports PelsaVex.Uteis

Public Class InputBoxTests
    ''' Answers the dialog from a timer running in its own message loop.
    Private Shared Function Responde(ByVal Texto As String, ByVal Botao As String) As InputBoxResult
        Dim T As New Timer With {.Interval = 100}
        Dim Prompt As String = Nothing, Padrao As String = Nothing
        AddHandler T.Tick, Sub()
                               Dim F As Form = Application.OpenForms.OfType(Of InputBox)().FirstOrDefault()
                               If F Is Nothing Then Return
                               T.Stop()
                               Dim Txt As TextBox = F.Controls.OfType(Of TextBox)().First()
                               Padrao = Txt.Text
                               Prompt = F.Controls.OfType(Of Label)().First().Text
                               Txt.Text = Texto
                               F.Controls.OfType(Of Button)().First(Function(b) b.Text = Botao).PerformClick()
                           End Sub
        T.Start()
        Dim Res As InputBoxResult = InputBox.Show("Nome da camada:", "Nova camada", "Camada1")
        T.Dispose()
        Assert.Equal("Nome da camada:", Prompt)
        Assert.Equal("Camada1", Padrao)
        Return Res
    End Function

    <Fact>
    Public Sub Show_DevolveOBotaoEOTextoDigitado()
        Dim Res As InputBoxResult = Responde("Rios", "OK")
        Assert.Equal(DialogResult.OK, Res.ReturnCode)
        Assert.Equal("Rios", Res.Text)
        Assert.Equal(DialogResult.Cancel, Responde("x", "Cancelar").ReturnCode)
    End Sub
End Class
