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

    ' D4 returns half of what it takes to N2; with coliforms and DO simulated on every link.
    <Fact>
    Public Sub Resultados_MostraAlocacaoEQualidadeEFiltraAsDemandasComFalha()
        RedesDeTeste.Rede(WorkBco, 2)
        BancoDeTeste.Executa(WorkBco, "UPDATE Tk_Res_FEA SET Qual_ConcColi = 1000, Qual_ConcTemp = 20, Qual_ConcOD = 8",
                             "UPDATE Tk_Link_FEA SET ComprCalc = 8.64, Qual_Base = 10, Qual_Veloc = 0.1, Qual_CoefColi = 1")
        Tk_G.Qual_CalcVeloc = False
        Tk_G.Qual_CalcColi = True
        Tk_G.Qual_CalcOD = True
        F.botSimulaQual.Pushed = True
        Calcular()
        Dialogos(Sub(D)
                     Anota(Avisos, D)
                 End Sub, AddressOf F.MenuAcquaResul.PerformClick)

        Assert.Equal({"Resumo Resultados"}, Avisos)
        Dim R As frmResul = F.OwnedForms.OfType(Of frmResul)().Single()
        Assert.True(R.Visible)
        Dim Dem As SheetView = R.FpSpreadResulDem.Sheets(0)
        Assert.Equal(New Object() {"D3", "-----", "D4", "N2"}, {Dem.Cells(0, 0).Value, Dem.Cells(0, 8).Value, Dem.Cells(1, 0).Value, Dem.Cells(1, 8).Value})
        Assert.Equal(0.5, CDbl(Dem.Cells(0, 10).Value), 4)
        Assert.Equal(0.0, CDbl(Dem.Cells(1, 10).Value))
        Dim Lnk As SheetView = R.FpSpreadResulLnkQ.Sheets(0)
        Assert.Equal("Fim: Coliformes (N/100ml)", Lnk.ColumnHeader.Cells(0, 6).Text)
        Assert.Equal("L1", Lnk.Cells(0, 0).Value)
        Assert.Equal(1000, CDbl(Lnk.Cells(0, 5).Value), 2)
        Assert.Equal(1000 * Math.Exp(-1), CDbl(Lnk.Cells(0, 6).Value), 2)

        R.RBtnDemCom.PerformClick()
        Assert.True(Dem.Rows(0).Visible)
        Assert.False(Dem.Rows(1).Visible)
        ' The junction N2 shows its DO result, the mix that leaves it.
        Dim ODN2 As Object = R.FpSpreadResulPasQ.Sheets(0).Cells(0, 3).Value
        R.Close()
        Assert.InRange(R.FpSpreadResulDem.Right, 0, R.TabPage3.Width)
        Assert.Equal(CDbl(BancoDeTeste.Valor(WorkBco, "SELECT ConcOD FROM Qual_ResulPto WHERE NumPto = 2")), CDbl(ODN2), 4)
        Assert.True(CDbl(ODN2) > 0)
    End Sub
End Class
