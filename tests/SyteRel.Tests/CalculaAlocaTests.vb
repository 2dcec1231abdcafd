Imports System.Globalization
Imports System.IO
Imports SyteRel.Comum
Imports Xunit

''' <summary>A network the calculation tests share.</summary>
Friend Module RedesDeTeste
    ' R1 (Qreg 5) -> N2 -> D3 (4 m3/s, priority 5) -> D4 (4 m3/s, priority 1) -> N5; link 2 brings 0.5 of
    ' its own into D3. 5.5 m3/s for 8 of demand: D4, the higher priority though downstream, is served first.
    Friend Sub Rede(ByVal Arq As String, ByVal LancD4 As Double)
        BancoDeTeste.Executa(Arq,
            "INSERT INTO Tk_Res_FEA (UID, Nome, NumPonto, Tipo, Qreg) VALUES (1, 'R1', 1, 2, 5)",
            "INSERT INTO Tk_No_FEA (UID, Nome, NumPonto, Tipo) VALUES (1, 'N2', 2, 1), (2, 'N5', 5, 1)",
            "INSERT INTO Tk_Dem_FEA (UID, Nome, NumPonto, Tipo, Dem, DemPrior) VALUES (1, 'D3', 3, 3, 4, 5)",
            "INSERT INTO Tk_Dem_FEA (UID, Nome, NumPonto, Tipo, Dem, DemPrior, Lanc, PtoLanc) VALUES (2, 'D4', 4, 3, 4, 1, " &
                LancD4.ToString(CultureInfo.InvariantCulture) & ", 2)",
            "INSERT INTO Tk_Link_FEA (UID, Nome, NoIni, NoFim, Qref) VALUES (1, 'L1', 1, 2, 0), (2, 'L2', 2, 3, 0.5), " &
                "(3, 'L3', 3, 4, 0), (4, 'L4', 4, 5, 0)")
    End Sub
End Module

''' <summary>
''' "Calcular" with the Out-of-Kilter engine (Aloca_MdRotinas.CalculaAloca) end to end: network file,
''' NetFlowV5.exe, results file and results tables. The program runs NetFlowV5.exe and writes its files
''' beside the running exe, which under dotnet test is the test host, so the solver is copied there
''' (paths end in "\": needs MONO_IOMAP=all).
''' </summary>
Public Class CalculaAlocaTests
    Implements IDisposable

    Private ReadOnly Arq As String = BancoDeTeste.Novo()
    Private ReadOnly Pasta As String = Path.GetDirectoryName(Application.ExecutablePath)
    Private ReadOnly Avisos As New List(Of String)

    Private ReadOnly Cultura As CultureInfo = Threading.Thread.CurrentThread.CurrentCulture

    Public Sub New()
        ' The users' culture: numbers the program writes into its SQL as text carry a decimal comma.
        Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("pt-BR")
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "NetFlowV5.exe"), Path.Combine(Pasta, "NetFlowV5.exe"), True)
        WorkBco = Arq
        CnxString = "Provider=Microsoft.Jet.OLEDB.4.0;Data source=" & Arq
        NomeBcoAcqua = ""
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Threading.Thread.CurrentThread.CurrentCulture = Cultura
        Dim Topo As String = Path.GetFileNameWithoutExtension(Arq)
        For Each F As String In {"NetFlowV5.exe", "TesteMls.mls", "TesteOut.out", "ExecErro.xxx", "FimCalc.out", Topo & ".mls", Topo & ".out"}
            File.Delete(Path.Combine(Pasta, F))
        Next
        File.Delete(Arq)
    End Sub

    ''' Runs the calculation, closing (and noting the caption of) every message box it shows.
    Private Function Calcula() As Boolean
        Dim R As Boolean
        Dialogos(Sub(D) Anota(Avisos, D), Sub() R = CalculaAloca(Nothing))
        Return R
    End Function

    ' One column of a results table by its key.
    Private Function Tabela(ByVal Nome As String, ByVal Chave As String, ByVal Campo As String) As Dictionary(Of Integer, Double)
        Dim R As New Dictionary(Of Integer, Double)
        For Each Par As String In CStr(BancoDeTeste.Valor(Arq, "SELECT group_concat(" & Chave & " || '=' || " & Campo & ", ';') FROM " & Nome)).Split(";"c)
            R(CInt(Par.Split("="c)(0))) = Math.Round(Double.Parse(Par.Split("="c)(1), CultureInfo.InvariantCulture), 4)
        Next
        Return R
    End Function

    Private Sub Rede(ByVal LancD4 As Double)
        RedesDeTeste.Rede(Arq, LancD4)
    End Sub

    <Fact>
    Public Sub Calcular_AtendeAntesAPrioridadeMaiorEODeficitFicaNaMenor()
        Rede(0)
        Assert.True(Calcula())
        Assert.Empty(Avisos)
        Assert.Equal(New Dictionary(Of Integer, Double) From {{3, 2.5}, {4, 0}}, Tabela("Aloca_ResulDem", "Dem", "Deficit"))
        Assert.Equal(New Dictionary(Of Integer, Double) From {{1, 5}, {2, 5}, {3, 4}, {4, 0}}, Tabela("Aloca_ResulLnk", "Lnk", "VazOtima"))
        Assert.Equal(0.625, CDbl(BancoDeTeste.Valor(Arq, "SELECT Falha FROM Tk_Dem_FEA WHERE NumPonto = 3")), 4)
    End Sub

    <Fact>
    Public Sub Calcular_RetornoDaDemandaReentraNoSeuPonto()
        ' D4 returns 50 % of what it takes to N2, upstream of D3, which then lacks only 0.5.
        Rede(2)
        Assert.True(Calcula())
        Assert.Equal(New Dictionary(Of Integer, Double) From {{3, 0.5}, {4, 0}}, Tabela("Aloca_ResulDem", "Dem", "Deficit"))
        Assert.Equal(2.0, CDbl(BancoDeTeste.Valor(Arq, "SELECT TransfPara FROM Aloca_ResulDem WHERE Dem = 4")), 4)
        Assert.Equal(7.0, CDbl(BancoDeTeste.Valor(Arq, "SELECT VazOtima FROM Aloca_ResulLnk WHERE Lnk = 2")), 4)
    End Sub

    <Fact>
    Public Sub Calcular_RedeSemSaidaNaoTemSolucao()
        ' R1 -> D3 <-> N2: the water D3 does not take has nowhere to go.
        BancoDeTeste.Executa(Arq,
            "INSERT INTO Tk_Res_FEA (UID, Nome, NumPonto, Tipo, Qreg) VALUES (1, 'R1', 1, 2, 5)",
            "INSERT INTO Tk_No_FEA (UID, Nome, NumPonto, Tipo) VALUES (1, 'N2', 2, 1)",
            "INSERT INTO Tk_Dem_FEA (UID, Nome, NumPonto, Tipo, Dem, DemPrior) VALUES (1, 'D3', 3, 3, 2, 1)",
            "INSERT INTO Tk_Link_FEA (UID, Nome, NoIni, NoFim) VALUES (1, 'L1', 1, 3), (2, 'L2', 3, 2), (3, 'L3', 2, 3)")
        Assert.False(Calcula())
        Assert.Equal({"Aviso"}, Avisos)
        Assert.Equal("F", File.ReadAllLines(Path.Combine(Pasta, "FimCalc.out"))(0))
        Assert.Equal(0L, CLng(BancoDeTeste.Valor(Arq, "SELECT COUNT(*) FROM Aloca_ResulDem")))
    End Sub
End Class

''' <summary>
''' "Calcular" with the evolutive engine (Aloca_MdRotinasEvol, differential evolution on a
''' background worker), run from the main window's menu on a saved project.
''' </summary>
Public Class CalculaAlocaEvolTests
    Inherits CalculoTeste

    ''' A column of a results table by its key.
    Private Function Coluna(ByVal Sql As String) As Dictionary(Of Integer, Double)
        Return CStr(BancoDeTeste.Valor(WorkBco, "SELECT group_concat(Chave || '=' || Valor, ';') FROM (" & Sql & ")")).Split(";"c) _
            .ToDictionary(Function(P) CInt(P.Split("="c)(0)), Function(P) Double.Parse(P.Split("="c)(1), Globalization.CultureInfo.InvariantCulture))
    End Function

    ' R1 (Qreg 5) -> N2 -> D3 (4 m3/s) -> D4 (2 m3/s); link 2 brings 0.5 of its own into D3. The
    ' engine weighs each demand's squared relative deficit alike, so 5.5 of 6 are shared as 3.6
    ' and 1.9 (deficits 0.4 and 0.1).
    <Fact>
    Public Sub Calcular_RepartePelosDeficitsRelativosEGravaOsResultados()
        BancoDeTeste.Executa(WorkBco,
            "INSERT INTO Tk_Res_FEA (UID, Nome, NumPonto, Tipo, Qreg) VALUES (1, 'R1', 1, 2, 5)",
            "INSERT INTO Tk_No_FEA (UID, Nome, NumPonto, Tipo) VALUES (1, 'N2', 2, 1)",
            "INSERT INTO Tk_Dem_FEA (UID, Nome, NumPonto, Tipo, Dem, DemPrior) VALUES (1, 'D3', 3, 3, 4, 1), (2, 'D4', 4, 3, 2, 1)",
            "INSERT INTO Tk_Link_FEA (UID, Nome, NoIni, NoFim, Qref) VALUES (1, 'L1', 1, 2, 0), (2, 'L2', 2, 3, 0.5), (3, 'L3', 3, 4, 0)")
        Tk_G.FlagUsaOFK = False
        Tk_G.DE_AutoPopSize = False
        Tk_G.DE_PopSize = 40
        Tk_G.DE_MaxGen = 1500

        Calcular()

        Assert.Equal({"Resumo Resultados"}, Avisos)
        Assert.True(Tk_G.TemResulAloca)
        Assert.True(F.MenuAcquaResul.Enabled)
        Dim Deficit = Coluna("SELECT Dem AS Chave, Deficit AS Valor FROM Aloca_ResulDem")
        Assert.Equal(0.4, Deficit(3), 2)
        Assert.Equal(0.1, Deficit(4), 2)
        Dim Vazao = Coluna("SELECT Lnk AS Chave, VazOtima AS Valor FROM Aloca_ResulLnk")
        Assert.Equal(5, Vazao(1), 2)
        Assert.Equal(5, Vazao(2), 2)
        Assert.Equal(1.9, Vazao(3), 2)
        Assert.Equal(0.05, CDbl(BancoDeTeste.Valor(WorkBco, "SELECT Falha FROM Tk_Dem_FEA WHERE NumPonto = 4")), 2)
        ' The project was saved with its results.
        Assert.Equal(2L, BancoDeTeste.Valor(NomeBcoAcqua, "SELECT COUNT(*) FROM Aloca_ResulDem"))
    End Sub

    ' R1 (Qreg 10) -> N2 -> D3 (6) -> D4 (4, returns 1 to N5) -> N5 -> D6 (5; link 5 brings 2) -> N7.
    ' Each demand's supply is what it takes from its links, and it discharges only its return.
    <Fact>
    Public Sub Calcular_DeficitELancamentoFechamOBalancoDasDemandas()
        BancoDeTeste.Executa(WorkBco,
            "INSERT INTO Tk_Res_FEA (UID, Nome, NumPonto, Tipo, Qreg) VALUES (1, 'R1', 1, 2, 10)",
            "INSERT INTO Tk_No_FEA (UID, Nome, NumPonto, Tipo) VALUES (1, 'N2', 2, 1), (2, 'N5', 5, 1), (3, 'N7', 7, 1)",
            "INSERT INTO Tk_Dem_FEA (UID, Nome, NumPonto, Tipo, Dem, Lanc, PtoLanc) VALUES " &
                "(1, 'D3', 3, 3, 6, 0, 0), (2, 'D4', 4, 3, 4, 1, 5), (3, 'D6', 6, 3, 5, 0, 0)",
            "INSERT INTO Tk_Link_FEA (UID, Nome, NoIni, NoFim, Qref) VALUES (1, 'L1', 1, 2, 0), (2, 'L2', 2, 3, 0), " &
                "(3, 'L3', 3, 4, 0), (4, 'L4', 4, 5, 0), (5, 'L5', 5, 6, 2), (6, 'L6', 6, 7, 0)")
        Tk_G.FlagUsaOFK = False
        Tk_G.DE_MaxGen = 2000
        Calcular()

        Assert.InRange(CDbl(BancoDeTeste.Valor(WorkBco, "SELECT MAX(ABS(Demanda - Deficit - VazAflu + VazEflu) + " &
            "ABS(TransfPara - (Demanda - Deficit) * Lanc / Demanda)) FROM Aloca_ResulDem JOIN Tk_Dem_FEA ON NumPonto = Aloca_ResulDem.Dem")), 0, 0.01)
    End Sub

    ' The same network drawn nodes first: N5 is point 3 and D4, which returns to it, point 6.
    ' N5 sends on through L5 what it receives through L4 plus that return.
    <Fact>
    Public Sub Calcular_RetornoAUmPontoDeNumeroMenorFechaSeuBalanco()
        BancoDeTeste.Executa(WorkBco,
            "INSERT INTO Tk_Res_FEA (UID, Nome, NumPonto, Tipo, Qreg) VALUES (1, 'R1', 1, 2, 10)",
            "INSERT INTO Tk_No_FEA (UID, Nome, NumPonto, Tipo) VALUES (1, 'N2', 2, 1), (2, 'N5', 3, 1), (3, 'N7', 4, 1)",
            "INSERT INTO Tk_Dem_FEA (UID, Nome, NumPonto, Tipo, Dem, Lanc, PtoLanc) VALUES " &
                "(1, 'D3', 5, 3, 6, 0, 0), (2, 'D4', 6, 3, 4, 1, 3), (3, 'D6', 7, 3, 5, 0, 0)",
            "INSERT INTO Tk_Link_FEA (UID, Nome, NoIni, NoFim, Qref) VALUES (1, 'L1', 1, 2, 0), (2, 'L2', 2, 5, 0), " &
                "(3, 'L3', 5, 6, 0), (4, 'L4', 6, 3, 0), (5, 'L5', 3, 7, 2), (6, 'L6', 7, 4, 0)")
        Tk_G.FlagUsaOFK = False
        Tk_G.DE_MaxGen = 2000
        Calcular()

        Dim Vazao = Coluna("SELECT Lnk AS Chave, VazOtima AS Valor FROM Aloca_ResulLnk")
        Dim Retorno = CDbl(BancoDeTeste.Valor(WorkBco, "SELECT TransfPara FROM Aloca_ResulDem WHERE Dem = 6"))
        Assert.InRange(Retorno, 0.5, 1)
        Assert.Equal(Vazao(4) + Retorno, Vazao(5), 2)
    End Sub

    ' R1 (Qreg 190) -> N2, which feeds D3 and D4 (100 each) by links 3 and 4 (no link 2 any more);
    ' link 4 should carry 100. Short of 10, each m3/s its restriction lacks costs 1, so D4 lacks 2.5.
    <Fact>
    Public Sub Calcular_RestricaoDoLinkDepoisDeUmLinkApagado()
        BancoDeTeste.Executa(WorkBco,
            "INSERT INTO Tk_Res_FEA (UID, Nome, NumPonto, Tipo, Qreg) VALUES (1, 'R1', 1, 2, 190)",
            "INSERT INTO Tk_No_FEA (UID, Nome, NumPonto, Tipo) VALUES (1, 'N2', 2, 1)",
            "INSERT INTO Tk_Dem_FEA (UID, Nome, NumPonto, Tipo, Dem) VALUES (1, 'D3', 3, 3, 100), (2, 'D4', 4, 3, 100)",
            "INSERT INTO Tk_Link_FEA (UID, Nome, NoIni, NoFim, Qrestr) VALUES (1, 'L1', 1, 2, 0), (3, 'L3', 2, 3, 0), (4, 'L4', 2, 4, 100)")
        Tk_G.FlagUsaOFK = False
        Tk_G.DE_MaxGen = 2000
        Calcular()

        Assert.Equal(2.5, CDbl(BancoDeTeste.Valor(WorkBco, "SELECT Deficit FROM Aloca_ResulDem WHERE Dem = 4")), 1)
    End Sub

    ' N1 -> D2 (4 m3/s) -> N3 with no reservoir: link 1 brings 3 m3/s of its own to D2.
    <Fact>
    Public Sub Calcular_RedeSemReservatorio()
        BancoDeTeste.Executa(WorkBco,
            "INSERT INTO Tk_No_FEA (UID, Nome, NumPonto, Tipo) VALUES (1, 'N1', 1, 1), (2, 'N3', 3, 1)",
            "INSERT INTO Tk_Dem_FEA (UID, Nome, NumPonto, Tipo, Dem, DemPrior) VALUES (1, 'D2', 2, 3, 4, 1)",
            "INSERT INTO Tk_Link_FEA (UID, Nome, NoIni, NoFim, Qref) VALUES (1, 'L1', 1, 2, 3), (2, 'L2', 2, 3, 0)")
        Tk_G.FlagUsaOFK = False
        Tk_G.DE_MaxGen = 1000
        Calcular()

        Assert.Equal({"Resumo Resultados"}, Avisos)
        Assert.Equal(1.0, CDbl(BancoDeTeste.Valor(WorkBco, "SELECT Deficit FROM Aloca_ResulDem WHERE Dem = 2")), 1)
    End Sub

    <Fact>
    Public Sub Calcular_ReservatorioComDoisLinksDeSaidaAvisaENaoCalcula()
        BancoDeTeste.Executa(WorkBco,
            "INSERT INTO Tk_Res_FEA (UID, Nome, NumPonto, Tipo, Qreg) VALUES (1, 'R1', 1, 2, 5)",
            "INSERT INTO Tk_Dem_FEA (UID, Nome, NumPonto, Tipo, Dem, DemPrior) VALUES (1, 'D2', 2, 3, 1, 1), (2, 'D3', 3, 3, 1, 1)",
            "INSERT INTO Tk_Link_FEA (UID, Nome, NoIni, NoFim, Qref) VALUES (1, 'L1', 1, 2, 0), (2, 'L2', 1, 3, 0)")
        Tk_G.FlagUsaOFK = False
        Tk_G.DE_MaxGen = 10

        Calcular()

        Assert.Equal({"Aviso"}, Avisos)
        Assert.False(Tk_G.TemResulAloca)
        Assert.Empty(Application.OpenForms.OfType(Of frmCalculoEvol)())
        Assert.Equal(0L, BancoDeTeste.Valor(WorkBco, "SELECT COUNT(*) FROM Aloca_ResulDem"))
    End Sub
End Class
