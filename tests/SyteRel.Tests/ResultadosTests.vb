Imports FarPoint.Win.Spread
Imports SyteRel.Comum
Imports Xunit

''' <summary>
''' The results of "Calcular" as the user reads them: the summary that opens after the calculation
''' (frmResumoGeral, also Modelo ▸ Resumo) and the results window (Modelo ▸ Resultados, frmResul).
''' </summary>
Public Class ResultadosTests
    Inherits CalculoTeste

    ''' The eight figures of a summary sheet.
    Private Shared Function Figuras(ByVal Resumo As FpSpread) As Double()
        Return Enumerable.Range(0, 8).Select(Function(L) CDbl(Resumo.Sheets(0).Cells(L, 1).Value)).ToArray()
    End Function

    ' The shared network without D4's return: D3 lacks 2.5 of 4 (over 50 %), D4 is served, and L4
    ' carries nothing for a restriction of 1.
    <Fact>
    Public Sub Resumo_AbreAposCalcularComAsOitoFiguras()
        RedesDeTeste.Rede(WorkBco, 0)
        BancoDeTeste.Executa(WorkBco, "UPDATE Tk_Link_FEA SET Qrestr = 1 WHERE UID = 4")
        Dim Resumo As Double() = Nothing
        Calcular(Sub(D) Resumo = Figuras(CType(D, frmResumoGeral).FpSpreadResulResum))

        Assert.Equal({"Resumo Resultados"}, Avisos)
        Assert.Equal(New Double() {2, 1, 1, 1, 8, 5.5, 4, 1}, Resumo.Select(Function(V) Math.Round(V, 4)))
    End Sub
End Class
