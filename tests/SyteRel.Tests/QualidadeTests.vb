Imports System.IO
Imports SyteRel.Comum
Imports Xunit

''' <summary>
''' The main window on a saved project, in the users' culture, where "Calcular" runs the allocation
''' (with the Out-of-Kilter engine, its NetFlowV5.exe runs beside the test host).
''' </summary>
Public MustInherit Class CalculoTeste
    Inherits JanelaPrincipalTeste
    Implements IDisposable

    Private ReadOnly PastaExe As String = Path.GetDirectoryName(Application.ExecutablePath)
    Private ReadOnly Cultura As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture

    Public Sub New()
        ' The users' culture, with its decimal comma.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "NetFlowV5.exe"), Path.Combine(PastaExe, "NetFlowV5.exe"), True)
        NomeBcoAcqua = Path.Combine(Pasta, "Projeto.OutLSDB")
    End Sub

    Public Shadows Sub Dispose() Implements IDisposable.Dispose
        For Each Arq As String In {"NetFlowV5.exe", "TesteMls.mls", "TesteOut.out", "ExecErro.xxx", "FimCalc.out", "Projeto.mls", "Projeto.out"}
            File.Delete(Path.Combine(PastaExe, Arq))
        Next
        Threading.Thread.CurrentThread.CurrentCulture = Cultura
        MyBase.Dispose()
    End Sub

    ''' Modelo ▸ Calcular; every modal window it opens is noted, handed to Responde and closed.
    Protected Sub Calcular(Optional ByVal Responde As Action(Of Form) = Nothing)
        Dialogos(Sub(D)
                     Avisos.Add(D.Text)
                     If Responde IsNot Nothing Then Responde(D)
                     D.Close()
                 End Sub, AddressOf F.MenuAcquaCalc.PerformClick)
    End Sub
End Class

''' <summary>
''' "Calcular" with the "Sim. Qual." toggle pushed: the allocation and then the water-quality
''' simulation (Qual_modRotinas.CalculaQual) on its flows.
''' </summary>
Public Class QualidadeTests
    Inherits CalculoTeste

    Public Sub New()
        ' R1 (Qreg 3, 1000 coliforms) -> N2, which discharges 1 m3/s of 5000 treated at 50 % ->
        ' D3 (1 m3/s) -> N4. Every link is 8.64 km at 0.1 m/s, one day, decaying at 1/day at 20 °C.
        BancoDeTeste.Executa(WorkBco,
            "INSERT INTO Tk_Res_FEA (UID, Nome, NumPonto, Tipo, Qreg, Qual_ConcColi, Qual_ConcTemp) VALUES (1, 'R1', 1, 2, 3, 1000, 20)",
            "INSERT INTO Tk_No_FEA (UID, Nome, NumPonto, Tipo, Lanc, Qual_ConcColi, Qual_TratColi, Qual_ConcTemp) VALUES " &
                "(1, 'N2', 2, 1, 1, 5000, 50, 20), (2, 'N4', 4, 1, 0, 0, 0, 0)",
            "INSERT INTO Tk_Dem_FEA (UID, Nome, NumPonto, Tipo, Dem, DemPrior) VALUES (1, 'D3', 3, 3, 1, 1)",
            "INSERT INTO Tk_Link_FEA (UID, Nome, NoIni, NoFim, ComprCalc, Qual_Base, Qual_Veloc, Qual_CoefColi) VALUES " &
                "(1, 'L1', 1, 2, 8.64, 10, 0.1, 1), (2, 'L2', 2, 3, 8.64, 10, 0.1, 1), (3, 'L3', 3, 4, 8.64, 10, 0.1, 1)")
        Tk_G.Qual_CalcVeloc = False
        F.botSimulaQual.Pushed = True
    End Sub

    Private Function Lnk(ByVal Campo As String, ByVal NumLnk As Integer) As Double
        Return CDbl(BancoDeTeste.Valor(WorkBco, "SELECT " & Campo & " FROM Qual_ResulLnk WHERE NumLnk = " & NumLnk))
    End Function

    <Fact>
    Public Sub Calcular_MisturaOLancamentoTratadoEDecaiAoLongoDosLinks()
        Tk_G.Qual_CalcColi = True
        Calcular()

        Assert.Equal({"Resumo Resultados"}, Avisos)
        Assert.True(Tk_G.TemResulQual)
        Dim Fim1 As Double = 1000 * Math.Exp(-1)
        Assert.Equal(1000, Lnk("ConcColiIni", 1), 1)
        Assert.Equal(Fim1, Lnk("ConcColiFim", 1), 1)
        ' 3 m3/s from L1 and 1 m3/s at 2500 after treatment.
        Dim Ini2 As Double = (3 * Fim1 + 2500) / 4
        Assert.Equal(Ini2, Lnk("ConcColiIni", 2), 1)
        Assert.Equal(Ini2 * Math.Exp(-1), Lnk("ConcColiFim", 2), 1)
        Assert.Equal(Ini2 * Math.Exp(-2), Lnk("ConcColiFim", 3), 1)
        Assert.Equal(0.1, Lnk("V", 3), 4)
        Assert.Equal(2500.0, CDbl(BancoDeTeste.Valor(WorkBco, "SELECT ConcColi FROM Qual_ResulPto WHERE NumPto = 2")), 1)
        ' Saved with the project.
        Assert.Equal(4L, BancoDeTeste.Valor(NomeBcoAcqua, "SELECT COUNT(*) FROM Qual_ResulPto"))
    End Sub

    <Fact>
    Public Sub Calcular_SemVariavelEscolhidaAvisaENaoSimula()
        Calcular()

        Assert.Equal({"Resumo Resultados", "Aviso"}, Avisos)
        Assert.True(Tk_G.TemResulAloca)
        Assert.False(Tk_G.TemResulQual)
        Assert.Equal(0L, BancoDeTeste.Valor(WorkBco, "SELECT COUNT(*) FROM Qual_ResulLnk"))
    End Sub

    <Fact>
    Public Sub Calcular_LinkSemVelocidadeAvisaENaoSimula()
        Tk_G.Qual_CalcColi = True
        BancoDeTeste.Executa(WorkBco, "UPDATE Tk_Link_FEA SET Qual_Veloc = 0 WHERE UID = 2")
        Calcular()

        Assert.Equal({"Resumo Resultados", "Aviso"}, Avisos)
        Assert.False(Tk_G.TemResulQual)
        Assert.Equal(0L, BancoDeTeste.Valor(WorkBco, "SELECT COUNT(*) FROM Qual_ResulLnk"))
    End Sub

    ' Links drawn as L1 (N2 -> D3), L2 (R1 -> N2), L3 (R5 -> N2), L4 (D3 -> N4), L5 (R6 -> N2): L4 starts
    ' with what L1 brings, so L1 is simulated first.
    <Fact>
    Public Sub Calcular_SimulaOsLinksDeMontanteAntes()
        Tk_G.Qual_CalcColi = True
        BancoDeTeste.Executa(WorkBco, "DELETE FROM Tk_Link_FEA",
            "INSERT INTO Tk_Res_FEA (UID, Nome, NumPonto, Tipo, Qreg) VALUES (2, 'R5', 5, 2, 1), (3, 'R6', 6, 2, 1)",
            "INSERT INTO Tk_Link_FEA (UID, Nome, NoIni, NoFim, ComprCalc, Qual_Base, Qual_Veloc) VALUES (1, 'L1', 2, 3, 1, 1, 1), " &
                "(2, 'L2', 1, 2, 1, 1, 1), (3, 'L3', 5, 2, 1, 1, 1), (4, 'L4', 3, 4, 1, 1, 1), (5, 'L5', 6, 2, 1, 1, 1)")
        Calcular()

        Assert.Equal(Lnk("ConcColiFim", 1), Lnk("ConcColiIni", 4), 1)
    End Sub

    ' 24 m3/s in L1 (base 10 m, sides 2 and 2, n 0.03, slope 0.001): Manning's normal depth is 1.544 m.
    <Fact>
    Public Sub Calcular_VelocidadeAutomaticaPelaAlturaNormal()
        Tk_G.Qual_CalcColi = True
        Tk_G.Qual_CalcVeloc = True
        BancoDeTeste.Executa(WorkBco, "UPDATE Tk_Link_FEA SET Qual_Decliv = 0.001, Qual_T1 = 2, Qual_T2 = 2", "UPDATE Tk_Res_FEA SET Qreg = 24")
        Calcular()

        Assert.Equal(1.544, Lnk("H", 1), 3)
    End Sub

    ' OD and DBO from R1 (5 and 10 mg/l), which aerates half its deficit: L1 starts there and
    ' follows Streeter-Phelps over its day (K2 0.5; Kd 0.49, taken off 0.5 as it equals K2; Ks 0.5).
    <Fact>
    Public Sub Calcular_ODDoReservatorioAeradoSegueStreeterPhelps()
        Tk_G.Qual_CalcDBO = True
        Tk_G.Qual_CalcOD = True
        BancoDeTeste.Executa(WorkBco, "UPDATE Tk_Res_FEA SET Qual_ConcOD = 5, Qual_ConcDBO = 10, Qual_CoefAeracao = 50")
        Calcular()

        Assert.Equal({"Resumo Resultados"}, Avisos)
        Dim Sat As Double = Lnk("ConcODOS", 1)
        Dim D0 As Double = (Sat - 5) / 2
        Assert.Equal(Sat - D0, Lnk("ConcODIni", 1), 3)
        Dim D1 As Double = D0 * Math.Exp(-0.5) + 0.49 * 10 / (0.5 - 0.99) * (Math.Exp(-0.99) - Math.Exp(-0.5))
        Assert.Equal(Sat - D1, Lnk("ConcODFim", 1), 3)
        Assert.Equal(10 * Math.Exp(-0.99), Lnk("ConcDBOFim", 1), 3)
    End Sub

    ' L1 (BOD 40 from R1, Kd 1, Ks 0, K2 2) runs out of oxygen and gets some back before its end. L2,
    ' with a sediment demand of 40, ends with none, though its BOD alone would not use it up: its BOD
    ' then decays over its day at 0.99 (Kd 0.49, as in the test above), whatever L1's anoxic stretch was.
    <Fact>
    Public Sub Calcular_LinkSemODNaoHerdaOTrechoAnoxicoDeOutro()
        Tk_G.Qual_CalcDBO = True
        Tk_G.Qual_CalcOD = True
        BancoDeTeste.Executa(WorkBco, "UPDATE Tk_Res_FEA SET Qual_ConcOD = 8, Qual_ConcDBO = 40",
            "UPDATE Tk_No_FEA SET Qual_ConcOD = 9 WHERE UID = 1",
            "UPDATE Tk_Link_FEA SET Qual_CoefKd = 1, Qual_CoefKs = 0, Qual_CoefK2 = 2 WHERE UID = 1",
            "UPDATE Tk_Link_FEA SET Qual_CoefSOD = 40 WHERE UID = 2")
        Calcular()

        Assert.Equal(0, Lnk("ConcODFim", 2))
        Assert.Equal(Lnk("ConcDBOIni", 2) * Math.Exp(-0.99), Lnk("ConcDBOFim", 2), 3)
    End Sub

    ' DO alone, without BOD: L1 only takes up oxygen from the air over its day (K2 0.5).
    <Fact>
    Public Sub Calcular_ODSemDBOSoReaera()
        Tk_G.Qual_CalcOD = True
        BancoDeTeste.Executa(WorkBco, "UPDATE Tk_Res_FEA SET Qual_ConcOD = 5")
        Calcular()

        Dim Sat As Double = Lnk("ConcODOS", 1)
        Assert.Equal(Sat - (Sat - 5) * Math.Exp(-0.5), Lnk("ConcODFim", 1), 3)
    End Sub

    ' N2 also feeds D5 (1 m3/s) by L4: both links leave N2 with the same mix of L1 and N2's discharge.
    <Fact>
    Public Sub Calcular_LinksQueSaemDoMesmoNoComecamComOMesmoOD()
        Tk_G.Qual_CalcOD = True
        BancoDeTeste.Executa(WorkBco, "UPDATE Tk_Res_FEA SET Qual_ConcOD = 8",
            "INSERT INTO Tk_Dem_FEA (UID, Nome, NumPonto, Tipo, Dem, DemPrior) VALUES (2, 'D5', 5, 3, 1, 1)",
            "INSERT INTO Tk_Link_FEA (UID, Nome, NoIni, NoFim, ComprCalc, Qual_Base, Qual_Veloc) VALUES (4, 'L4', 2, 5, 8.64, 10, 0.1)")
        Calcular()

        Assert.Equal(Lnk("ConcODIni", 2), Lnk("ConcODIni", 4), 3)
    End Sub

    ' Algae from R1 (10) grow over L1's day at Gmax 2 times the light factor averaged over the depth H
    ' (Secchi depth 1 m, light twice the saturating light, f 0.5); no respiration or settling.
    <Fact>
    Public Sub Calcular_AlgasCrescemComALuzMediaNaProfundidade()
        Tk_G.Qual_CalcAlgas = True
        BancoDeTeste.Executa(WorkBco, "UPDATE Tk_Res_FEA SET Qual_ConcAlgas = 10",
            "UPDATE Tk_Link_FEA SET Qual_Gmax = 2, Qual_Kra = 0, Qual_Va = 0, Qual_N = 1, Qual_P = 1, Qual_Ksn = 0, Qual_Ksp = 0, " &
                "Qual_FatorF = 0.5, Qual_SD = 1, Qual_Ia = 400, Qual_Il = 200")
        Calcular()

        Dim H As Double = Lnk("H", 1)
        Dim Luz As Double = 2.718 * 0.5 / (1.8 * H) * (Math.Exp(-2 * Math.Exp(-1.8 * H)) - Math.Exp(-2))
        Assert.Equal(10 * Math.Exp(2 * Luz), Lnk("ConcAlgasFim", 1), 2)
    End Sub

    ' Organic nitrogen from R1 (10 mg/l) turns into ammonia, nitrite and nitrate along L1, and the four
    ' forms still add up to 10. N2 discharges 100 m3/s with no oxygen, so L2 starts below 1 mg/l of DO,
    ' where nitrogen takes up no oxygen: its DO follows the carbonaceous demand and reaeration only.
    <Fact>
    Public Sub Calcular_NitrogenioSeConservaESoConsomeODAcimaDe1mgl()
        Tk_G.Qual_CalcNitro = True
        Tk_G.Qual_CalcDBO = True
        Tk_G.Qual_CalcOD = True
        BancoDeTeste.Executa(WorkBco, "UPDATE Tk_Res_FEA SET Qual_ConcNitro = 10, Qual_ConcOD = 8, Qual_ConcDBO = 10",
            "UPDATE Tk_No_FEA SET Lanc = 100 WHERE UID = 1")
        Calcular()

        Assert.Equal(10, Lnk("ConcNitroFim", 1) + Lnk("ConcAmoniaFim", 1) + Lnk("ConcNitriFim", 1) + Lnk("ConcNitraFim", 1), 3)
        Dim Sat As Double = Lnk("ConcODOS", 2)
        Assert.InRange(Lnk("ConcODIni", 2), 0, 1)
        Dim D As Double = (Sat - Lnk("ConcODIni", 2)) * Math.Exp(-0.5) + 0.5 * Lnk("ConcDBOIni", 2) / (0.5 - 1) * (Math.Exp(-1) - Math.Exp(-0.5))
        Assert.Equal(Sat - D, Lnk("ConcODFim", 2), 2)
    End Sub
End Class
