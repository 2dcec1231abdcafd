Imports System.Reflection
Imports SyteRel.Comum
Imports TatukGIS.NDK
Imports Xunit

''' <summary>
''' Drawing and editing the network on the map with the toolbar's tools, as a user would: nodes,
''' reservoirs and demands, links between them, deleting and moving.
''' </summary>
Public Class RedeTests
    Inherits JanelaPrincipalTeste

    ''' A press at (X0,Y0), a move to (X1,Y1) with the button down and the release there.
    Private Sub Arrasta(ByVal X0 As Integer, ByVal Y0 As Integer, ByVal X1 As Integer, ByVal Y1 As Integer)
        Dim W As Integer = F.GIS.ClientSize.Width \ 2, H As Integer = F.GIS.ClientSize.Height \ 2
        For Each Passo In {("OnMouseDown", X0, Y0), ("OnMouseMove", X1, Y1), ("OnMouseUp", X1, Y1)}
            GetType(Control).GetMethod(Passo.Item1, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(F.GIS,
                {New MouseEventArgs(MouseButtons.Left, 1, W + Passo.Item2, H - Passo.Item3, 0)})
        Next
    End Sub

    ''' The network of the tests: a reservoir at (-50,0), a passage node at (0,0) and a demand at
    ''' (50,0) (NumPonto 1, 2, 3), with links reservoir → node → demand.
    Private Sub Rede()
        Botao(F.botRes) : Clique(-50, 0)
        Botao(F.botNode) : Clique(0, 0)
        Botao(F.botDem) : Clique(50, 0)
        Botao(F.botLink) : Clique(-50, 0) : Clique(0, 0)
        Clique(0, 0) : Clique(50, 0)
    End Sub

    ''' Any window that opens is noted and closed.
    Private Sub Nota(ByVal D As Form)
        Anota(Avisos, D)
    End Sub

    Private Function Sql(ByVal Texto As String) As Object
        F.GIS.SaveAll()
        Return BancoDeTeste.Valor(WorkBco, Texto)
    End Function

    <Fact>
    Public Sub Desenha_NoReservatorioEDemandaGravadosEApagaResultados()
        BancoDeTeste.Executa(WorkBco, "INSERT INTO Aloca_ResulDem (Dem) VALUES (1)")

        Dialogos(AddressOf Nota, AddressOf Rede)

        Assert.Empty(Avisos)
        Assert.Equal("Res_1|1|2|8", Sql("SELECT Nome||'|'||NumPonto||'|'||Tipo||'|'||CAST(Qual_ConcOD AS INT) FROM Tk_Res_FEA"))
        Assert.Equal("No_1|2|1", Sql("SELECT Nome||'|'||NumPonto||'|'||Tipo FROM Tk_No_FEA"))
        Assert.Equal("Dem_1|3|3|1", Sql("SELECT Nome||'|'||NumPonto||'|'||Tipo||'|'||DemPrior FROM Tk_Dem_FEA"))
        ' Where it was clicked (to the pixel).
        Assert.Equal(-50, CDbl(Sql("SELECT Coord_X FROM Tk_Res_FEA")), 1.0)
        Assert.Equal(50, CDbl(Sql("SELECT Coord_X FROM Tk_Dem_FEA")), 1.0)
        Assert.Equal(3, Tk_G.LastNumPto)
        Assert.Equal(0L, Sql("SELECT COUNT(*) FROM Aloca_ResulDem"))
        Assert.True(flagPrecisaSalvar)
    End Sub

    <Fact>
    Public Sub Link_LigaOsNosComVerticesEComprimentoEmKm()
        Botao(F.botRes) : Clique(-50, 0)
        Botao(F.botDem) : Clique(50, 0)
        Botao(F.botLink)
        Clique(0, 90)               ' no node here: no link starts
        Clique(-50, 0) : Clique(-50, 0)   ' the start node again: the link goes on
        Clique(0, 30) : Clique(50, 0)

        Assert.Equal("1|2|2|3|1|1", Sql("SELECT NoIni||'|'||NoFim||'|'||TipoNoIni||'|'||TipoNoFim||'|'||UidNoIni||'|'||UidNoFim FROM Tk_Link_FEA"))
        Dim Compr As Double = 2 * Math.Sqrt(50 ^ 2 + 30 ^ 2) / 1000
        Assert.Equal(Compr, CDbl(Sql("SELECT ComprGeo FROM Tk_Link_FEA")), 6)
        Assert.Equal(Compr, CDbl(Sql("SELECT ComprCalc FROM Tk_Link_FEA")), 6)
        Assert.Equal(1L, Sql("SELECT COUNT(*) FROM Tk_Link_FEA"))
    End Sub

    ''' "Encerra traçado" (right-click menu) drops the link being traced; the next one starts anew.
    ''' Salva drops a link being traced too.
    <Fact>
    Public Sub Link_EncerraTracadoAbandonaOLinkIniciado()
        Botao(F.botRes) : Clique(-50, 0)
        Botao(F.botDem) : Clique(50, 0)
        Botao(F.botLink) : Clique(-50, 0) : Clique(0, 30)

        F.CtxMenuCancela.PerformClick()
        Assert.Equal(0L, Sql("SELECT COUNT(*) FROM Tk_Link_FEA"))

        Botao(F.botLink) : Clique(50, 0) : Clique(-50, 0)
        Assert.Equal("2|1|1", Sql("SELECT NoIni||'|'||NoFim||'|'||COUNT(*) FROM Tk_Link_FEA"))

        Clique(-50, 0)
        NomeBcoAcqua = IO.Path.Combine(Pasta, "p.OutLSDB")
        Botao(F.BtnSalvaProj)
        Assert.Equal(1L, BancoDeTeste.Valor(NomeBcoAcqua, "SELECT COUNT(*) FROM Tk_Link_FEA"))
    End Sub

    <Fact>
    Public Sub Apaga_NoLevaSeusLinksELancamentos_LinkSozinho()
        Rede()
        BancoDeTeste.Executa(WorkBco, "UPDATE Tk_Dem_FEA SET Lanc = 1, PtoLanc = 2")
        Botao(F.botDelete)

        Clique(0, 0)

        Assert.Equal(0L, Sql("SELECT COUNT(*) FROM Tk_No_FEA"))
        Assert.Equal(0L, Sql("SELECT COUNT(*) FROM Tk_Link_FEA"))
        Assert.Equal(0L, Sql("SELECT COUNT(*) FROM Tk_Dem_FEA WHERE Lanc <> 0 OR PtoLanc <> 0"))

        Botao(F.botLink) : Clique(-50, 0) : Clique(50, 0)
        Botao(F.botDelete)
        Clique(0, 0)
        Assert.Equal(0L, Sql("SELECT COUNT(*) FROM Tk_Link_FEA"))
        Assert.Equal(1L, Sql("SELECT COUNT(*) FROM Tk_Res_FEA"))
        Assert.Equal(1L, Sql("SELECT COUNT(*) FROM Tk_Dem_FEA"))
    End Sub

    <Fact>
    Public Sub Move_NoArrastadoLevaAsPontasDosLinks()
        Rede()
        Botao(F.botMove)
        Assert.Equal(TGIS_ViewerMode.Edit, F.GIS.Mode)
        flagPrecisaSalvar = False

        Arrasta(0, 0, 0, 40)

        Assert.Equal(40, CDbl(Sql("SELECT Coord_Y FROM Tk_No_FEA")), 1.0)
        Dim Compr As Double = Math.Sqrt(50 ^ 2 + 40 ^ 2) / 1000
        Assert.Equal(Compr, CDbl(Sql("SELECT ComprGeo FROM Tk_Link_FEA WHERE NoFim = 2")), 6)
        Assert.Equal(Compr, CDbl(Sql("SELECT ComprCalc FROM Tk_Link_FEA WHERE NoIni = 2")), 6)
        Dim Links As TGIS_LayerVector = CType(F.GIS.Get(NomeLayer(4)), TGIS_LayerVector)
        Dim Lnk As TGIS_Shape = Links.GetShape(CInt(Sql("SELECT UID FROM Tk_Link_FEA WHERE NoIni = 2")))
        Assert.Equal(40, Lnk.GetPoint(0, 0).Y, 1.0)
        Assert.True(flagPrecisaSalvar)
    End Sub
End Class
