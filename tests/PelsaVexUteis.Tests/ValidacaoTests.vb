Imports Xunit

Public Class ValidacaoTests
    <Fact>
    Public Sub ValidarTxt_LimitesInclusivosENulo()
        ' Both length bounds are inclusive, so 3 passes 3..3, and empty text fails a minimum of 1.
        ' The last argument decides whether Nothing is accepted.
        Assert.True(PelsaVex.Uteis.Validacao.ValidarTxt("abc", 3, 3, False))
        Assert.False(PelsaVex.Uteis.Validacao.ValidarTxt("abcd", 1, 3, False))
        Assert.False(PelsaVex.Uteis.Validacao.ValidarTxt("", 1, 3, False))
        Assert.True(PelsaVex.Uteis.Validacao.ValidarTxt(Nothing, 1, 3, True))
        Assert.False(PelsaVex.Uteis.Validacao.ValidarTxt(Nothing, 1, 3, False))
    End Sub
End Class
