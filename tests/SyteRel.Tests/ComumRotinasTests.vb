Imports System.IO
Imports FarPoint.Win.Spread
Imports SyteRel.Comum
Imports Xunit

''' <summary>
''' Comum_MdRotinas on a project database made from the program's template (Bcos/BcoVazioTk.sql).
''' </summary>
Public Class ComumRotinasTests
    Implements IDisposable

    Private ReadOnly Arq As String = BancoDeTeste.Novo()

    Public Sub New()
        CnxString = "Provider=Microsoft.Jet.OLEDB.4.0;Data source=" & Arq
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(Arq)
    End Sub

    Private Sub Executa(ByVal ParamArray Sqls() As String)
        BancoDeTeste.Executa(Arq, Sqls)
    End Sub

    Private Function Valor(ByVal Sql As String) As Object
        Return BancoDeTeste.Valor(Arq, Sql)
    End Function

    <Fact>
    Public Sub ApagaResultados_AlocacaoEQualidadeSeparadas()
        Executa("INSERT INTO Aloca_ResulRes (Res) VALUES (2)", "INSERT INTO Aloca_ResulDem (Dem) VALUES (3)",
                "INSERT INTO Aloca_ResulPas (Pas) VALUES (1)", "INSERT INTO Aloca_ResulLnk (Lnk) VALUES (7)",
                "INSERT INTO Tk_Dem_FEA (UID, Nome, NumPonto, Falha) VALUES (1, 'D1', 3, 0.5)",
                "INSERT INTO Tk_Link_FEA (UID, Nome, Falha) VALUES (7, 'L1', 0.25)",
                "INSERT INTO Qual_ResulPto (NumPto) VALUES (3)", "INSERT INTO Qual_ResulLnk (NumLnk) VALUES (7)")
        Tk_G.TemResulAloca = True
        Tk_G.TemResulQual = True

        ApagaResultados(0)
        Assert.Equal(0L, CLng(Valor("SELECT (SELECT COUNT(*) FROM Aloca_ResulRes) + (SELECT COUNT(*) FROM Aloca_ResulDem) + " &
                                    "(SELECT COUNT(*) FROM Aloca_ResulPas) + (SELECT COUNT(*) FROM Aloca_ResulLnk)")))
        Assert.Equal(0.0, CDbl(Valor("SELECT Falha FROM Tk_Dem_FEA")))
        Assert.Equal(0.0, CDbl(Valor("SELECT Falha FROM Tk_Link_FEA")))
        Assert.False(Tk_G.TemResulAloca)
        ' The quality results stay until the quality data or settings change.
        Assert.Equal(1L, CLng(Valor("SELECT COUNT(*) FROM Qual_ResulLnk")))
        Assert.True(Tk_G.TemResulQual)

        ApagaResultados(enuQualidade.enuGerais)
        Assert.Equal(0L, CLng(Valor("SELECT (SELECT COUNT(*) FROM Qual_ResulPto) + (SELECT COUNT(*) FROM Qual_ResulLnk)")))
        Assert.False(Tk_G.TemResulQual)
    End Sub

    <Fact>
    Public Sub NomesENumeros_NasTabelasDaRede()
        Executa("INSERT INTO Tk_No_FEA (UID, Nome, NumPonto) VALUES (1, 'N1', 1)",
                "INSERT INTO Tk_Res_FEA (UID, Nome, NumPonto) VALUES (1, 'R1', 2)",
                "INSERT INTO Tk_Dem_FEA (UID, Nome, NumPonto) VALUES (1, 'D1', 3)",
                "INSERT INTO Tk_Link_FEA (UID, Nome, NoIni, NoFim) VALUES (7, 'L1', 2, 3)")
        Assert.Equal(1, NomeToNumPonto("N1"))
        Assert.Equal(2, NomeToNumPonto("R1"))
        Assert.Equal(3, NomeToNumPonto("D1"))
        Assert.Equal(0, NomeToNumPonto("L1"))
        Assert.Equal("R1", NumPontoToNome(2))
        Assert.Equal("D1", NumPontoToNome(3))
        Assert.Equal("", NumPontoToNome(9))
        Assert.Equal(7, NomeToNumLink("L1"))
        Assert.Equal(0, NomeToNumLink("D1"))
    End Sub

    <Fact>
    Public Sub MontaPlanDados_UmaLinhaPorElementoEUmaColunaPorValor()
        Dados = DadGlo.QualLnk_DBOOD
        TotDados = 2
        VarDados = New VariavelDados() {Nothing, New VariavelDados With {.NomeElemento = "L1"}, New VariavelDados With {.NomeElemento = "L2"}}
        Dim Plan As New SheetView
        MontaPlanDados(Plan)
        Assert.Equal(2, Plan.RowCount)
        Assert.Equal(5, Plan.ColumnCount)
        Assert.Equal("L2", Plan.RowHeader.Cells(1, 0).Text)
        Assert.Equal("Fórmula do coeficiente de reaeração", Plan.ColumnHeader.Cells(0, 2).Text)
        Assert.Same(CellCmbDboOdFormulaK2, Plan.Cells(1, 2).CellType)
        Assert.Same(CellNum02, Plan.Cells(1, 3).CellType)

        ' The reaeration coefficient is typed only with the "Manual" formula.
        AcertaFormulaK2(Plan, 1, 3, "Owens et al.")
        Assert.True(Plan.Cells(1, 3).Locked)
        AcertaFormulaK2(Plan, 1, 3, "Manual")
        Assert.False(Plan.Cells(1, 3).Locked)
    End Sub

End Class
