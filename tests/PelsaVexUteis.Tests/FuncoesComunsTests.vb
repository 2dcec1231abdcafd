Imports Xunit
Imports PelsaVex.Uteis

Public Class FuncoesComunsTests
    <Fact>
    Public Sub Conversoes_TratamNuloEVazio()
        ' ToStr trims its text. With a Boolean, True turns DBNull into "0" and False turns Nothing
        ' into "". With a string, that string replaces DBNull, and a pattern such as "0.00"
        ' formats the number instead.
        Assert.Equal("abc", FuncoesComuns.ToStr(" abc ", False))
        Assert.Equal("0", FuncoesComuns.ToStr(DBNull.Value, True))
        Assert.Equal("", FuncoesComuns.ToStr(Nothing, False))
        Assert.Equal("nd", FuncoesComuns.ToStr(DBNull.Value, "nd"))
        ' Replace makes the check independent of the culture's decimal separator.
        Assert.Equal("1.50", FuncoesComuns.ToStr("1.5", "0.00").Replace(",", "."))
        ' ToDate returns Nothing instead of throwing for unparsable text and DBNull, so callers
        ' must handle a null result.
        Assert.Null(FuncoesComuns.ToDate("nao e data"))
        Assert.Null(FuncoesComuns.ToDate(DBNull.Value))
        Assert.Equal(New Date(2020, 5, 17), FuncoesComuns.ToDate(New Date(2020, 5, 17)))
        Assert.True(FuncoesComuns.IsNumeric("12"))
        Assert.False(FuncoesComuns.IsNumeric("12a"))
        ' The second argument decides how empty text counts: True accepts it as numeric, False
        ' rejects it.
        Assert.True(FuncoesComuns.IsNumeric("", True))
        Assert.False(FuncoesComuns.IsNumeric("", False))
    End Sub

    <Fact>
    Public Sub ValidaEFormataCPFeEmail()
        ' 52998224725 has valid check digits. Changing the last digit breaks them, and 10 digits
        ' fail. FormataCPF punctuates only a full number and returns short input unchanged.
        Assert.True(FuncoesComuns.ValidaCPF("52998224725"))
        Assert.False(FuncoesComuns.ValidaCPF("52998224724"))
        Assert.False(FuncoesComuns.ValidaCPF("5299822472"))
        Assert.Equal("529.982.247-25", FuncoesComuns.FormataCPF("52998224725"))
        Assert.Equal("123", FuncoesComuns.FormataCPF("123"))
        Assert.True(FuncoesComuns.ValidaEmail("nome@servidor.com.br"))
        Assert.False(FuncoesComuns.ValidaEmail("nome servidor@x.com"))
        Assert.False(FuncoesComuns.ValidaEmail("a@b@c.com"))
        Assert.False(FuncoesComuns.ValidaEmail("a@w.x.y.z"))
    End Sub

    <Fact>
    Public Sub GMStoGD_FormataTam_TrocaAcento()
        ' GMStoGD reads the value as degrees.MMSS: 45.153 is 45°15'30", that is 45 + 15/60 +
        ' 30/3600 ≈ 45.2583. 10.29 has no seconds and gives 10 + 29/60, compared to 9 decimals.
        Assert.Equal(45 + 15 / 60 + 30 / 3600, FuncoesComuns.GMStoGD(45.153), 9)
        Assert.Equal(10 + 29 / 60, FuncoesComuns.GMStoGD(10.29), 9)
        ' Each unit is 1024 of the one below, shown with two decimals: 1536 bytes is 1.50 KB, and
        ' values under 1024 stay whole bytes.
        Assert.Equal("512 B", FuncoesComuns.FormataTam(512))
        Assert.Equal("1.50 KB", FuncoesComuns.FormataTam(1536).Replace(",", "."))
        Assert.Equal("2.00 MB", FuncoesComuns.FormataTam(2 * 1024 * 1024).Replace(",", "."))
        ' Accented letters and ñ/Ñ become their base letters, keeping case.
        Assert.Equal("acao Ecologica nN", FuncoesComuns.TrocaAcento("ação Ecológica ñÑ"))
    End Sub

    <Fact>
    Public Sub DescarregaPagina_TrocaOConteudoPelaMensagem()
        Dim Pag As New System.Web.UI.Page
        Pag.Controls.Add(New System.Web.UI.WebControls.TextBox)
        Pag.Controls.Add(New System.Web.UI.WebControls.Button)
        ' Every existing control is removed and a single bold Label with the message is left.
        ' Without a message, the second call shows the default text.
        FuncoesComuns.DescarregaPagina(Pag, "Sem permissão")
        Assert.Equal(1, Pag.Controls.Count)
        Dim Lbl = Assert.IsType(Of System.Web.UI.WebControls.Label)(Pag.Controls(0))
        Assert.Equal("Sem permissão", Lbl.Text)
        Assert.True(Lbl.Font.Bold)

        FuncoesComuns.DescarregaPagina(Pag)
        Assert.Equal("Sem acesso a este item.", CType(Pag.Controls(0), System.Web.UI.WebControls.Label).Text)
    End Sub
End Class
