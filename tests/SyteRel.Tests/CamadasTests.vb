Imports System.IO
Imports System.Reflection
Imports NetTopologySuite.Features
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri
Imports SyteRel.Comum
Imports TatukGIS.NDK
Imports Xunit

''' <summary>
''' The layer and map jobs of the main window: opening a project, importing, creating, reading back
''' and removing layers, the minimap, the attribute table and the map image, run from frmPrincipal's
''' menus with the dialogs answered as a user would.
''' </summary>
Public Class CamadasTests
    Inherits JanelaPrincipalTeste

    ''' Answers the window D: a name prompt gets Texto, a file dialog gets Texto as the file, a layer
    ''' list gets Texto selected, a Yes/No question gets Yes; any other window is noted and closed.
    Private Sub Responde(ByVal Texto As String, ByVal D As Form)
        ' The checks run in order, and the first match wins. An InputBox gets Texto typed in. The
        ' two layer-list dialogs are answered. Dialogs nested in CommonDialog get Texto as a file.
        ' The "Confirme" question gets Yes. Anything else is added to Avisos, which the tests read
        ' to catch windows they did not expect.
        If TypeOf D Is PelsaVex.Uteis.InputBox Then
            Digita(D, Texto)
        ElseIf TypeOf D Is frmViewLayer OrElse TypeOf D Is frmDelLayer Then
            ' Once, and clicked after this tick: a timer does not tick again inside its own tick,
            ' so a question the click asks would go unanswered.
            Dim Lista As ListBox = D.Controls.Find("ListLayer", True).OfType(Of ListBox)().First()
            ' A selected item shows that this dialog was already answered, so a later call for the
            ' same window returns without queuing a second click.
            If Lista.SelectedItem IsNot Nothing Then Return
            Lista.SelectedItem = Texto
            ' The button is found by name among nested controls: BotOk on frmViewLayer, BotApaga
            ' on frmDelLayer.
            D.BeginInvoke(New Action(AddressOf D.Controls.Find(If(TypeOf D Is frmViewLayer, "BotOk", "BotApaga"), True).OfType(Of Button)().First().PerformClick))
        ElseIf D.GetType().DeclaringType Is GetType(CommonDialog) Then
            ' The path is handed over through Arquivo with F.OpenDlg rather than typed into the
            ' window.
            Arquivo(F.OpenDlg, Texto)
        ElseIf D.Text = "Confirme" Then
            ' Setting DialogResult on the modal question closes it with Yes.
            D.DialogResult = DialogResult.Yes
        Else
            Anota(Avisos, D)
        End If
    End Sub

    ''' Three squares on the layer "Quadras"; the first two are selected with the pointer and become
    ''' the layer Nome through Ferramentas ▸ Cria Layer com Selecionados (the name prompt closed
    ''' with Botao).
    Private Sub CriaLayer(ByVal Nome As String, Optional ByVal Botao As String = "OK")
        ' The first square spans x -60..-20 and y -20..20, centred on (-40,0). The second spans x
        ' 0..40, centred on (20,0). The third lies at 50..60 on both axes. The two clicks below
        ' hit only the first two squares.
        Camada("Quadras", TGIS_ShapeType.Polygon, {-60, -20, -20, -20, -20, 20, -60, 20}, {0, -20, 40, -20, 40, 20, 0, 20}, {50, 50, 60, 50, 60, 60})
        F.CtxMenuPointerSelecao.PerformClick()
        Clique(-40, 0) : Clique(20, 0)
        ' The name prompt is handled here so that Botao can be pressed instead of OK, letting a
        ' test cancel it. Every other window goes to Responde with the same name.
        Dialogos(Sub(D)
                     If TypeOf D Is PelsaVex.Uteis.InputBox Then
                         Digita(D, Nome, Botao)
                     Else
                         Responde(Nome, D)
                     End If
                 End Sub, AddressOf F.MenuCriaLayer.PerformClick)
    End Sub

    Private Function Formas(ByVal Nome As String) As Integer
        Dim Lay As TGIS_LayerVector = CType(F.GIS.Get(Nome), TGIS_LayerVector)
        Dim N As Integer = 0
        ' Counts the layer's shapes by walking FindFirst and FindNext over an extent of ±1e9,
        ' which covers every coordinate these tests draw. A name missing from F.GIS makes Lay
        ' Nothing, and this call then throws.
        Dim S As TGIS_Shape = Lay.FindFirst(TGIS_Utils.GisExtent(-1.0E+9, -1.0E+9, 1.0E+9, 1.0E+9), "", Nothing, "", True)
        Do Until S Is Nothing
            N += 1
            S = Lay.FindNext
        Loop
        Return N
    End Function

    <Fact>
    Public Sub CriaLayer_GravaOsSelecionadosNoBanco()
        CriaLayer("Rios São Francisco")
        Assert.Empty(Avisos)
        ' The table name is the feature name in lower case, without accents and with underscores
        ' for spaces: "Rios São Francisco" becomes "rios_sao_francisco". Its features sit in the
        ' table of that name with the suffix _FEA.
        Assert.Equal("rios_sao_francisco", BancoDeTeste.Valor(WorkBco, "SELECT Nome_Table FROM Nome_Layer WHERE Nome_Feicao = 'Rios São Francisco'"))
        Assert.Equal(2L, BancoDeTeste.Valor(WorkBco, "SELECT COUNT(*) FROM rios_sao_francisco_FEA"))
        Assert.Equal(2, Formas("Rios São Francisco"))
        ' The source layer keeps all three squares; the new layer got copies of only the two
        ' selected ones.
        Assert.Equal(3, Formas("Quadras"))
        Assert.IsType(Of TGIS_LayerSqlAdo)(F.GIS.Get("Rios São Francisco"))

        ' The selection was cleared: a second layer has nothing to take.
        Dialogos(Sub(D) Responde("Vazio", D), AddressOf F.MenuCriaLayer.PerformClick)
        ' With nothing selected, exactly one unhandled window is noted and no layer is made.
        Assert.Equal({"Aviso"}, Avisos)
        Assert.Null(F.GIS.Get("Vazio"))
    End Sub

    <Fact>
    Public Sub CriaLayer_CanceladoNaoGrava()
        CriaLayer("Lotes", "Cancelar")
        Assert.Empty(Avisos)
        Assert.Null(F.GIS.Get("Lotes"))
        ' Cancelling the prompt leaves Nome_Layer with no rows at all.
        Assert.Equal(0L, BancoDeTeste.Valor(WorkBco, "SELECT COUNT(*) FROM Nome_Layer"))
    End Sub

    <Fact>
    Public Sub CriaLayer_RecusaPontosEPoligonosJuntos()
        ' A point at (80,80) and a square centred on (-40,0) are both clicked below, so the
        ' selection mixes two shape types.
        Camada("Poços", TGIS_ShapeType.Point, {80, 80})
        Camada("Quadras", TGIS_ShapeType.Polygon, {-60, -20, -20, -20, -20, 20, -60, 20})
        F.CtxMenuPointerSelecao.PerformClick()
        Clique(80, 80) : Clique(-40, 0)
        Dialogos(Sub(D) Responde("Mistura", D), AddressOf F.MenuCriaLayer.PerformClick)
        Assert.Equal({"Aviso"}, Avisos)
        Assert.Null(F.GIS.Get("Mistura"))
        Assert.Equal(0L, BancoDeTeste.Valor(WorkBco, "SELECT COUNT(*) FROM Nome_Layer"))
    End Sub

    <Fact>
    Public Sub CriaLayer_ComNomeJaGravadoAvisaENaoGrava()
        CriaLayer("Lotes")
        ' Taking "Lotes" off the legend frees the name in F.GIS while its rows stay in the
        ' database. The clash is therefore with the saved name, not with the map.
        Dialogos(Sub(D) Responde("Lotes", D), AddressOf F.MenuLayRetLeg.PerformClick)
        Clique(-40, 0)
        Dialogos(Sub(D) Responde("Lotes", D), AddressOf F.MenuCriaLayer.PerformClick)
        Assert.Equal({"Aviso"}, Avisos)
        Assert.Null(F.GIS.Get("Lotes"))
        ' The feature table still holds only the two rows of the first creation, so the refused
        ' attempt wrote nothing.
        Assert.Equal(2L, BancoDeTeste.Valor(WorkBco, "SELECT COUNT(*) FROM lotes_FEA"))
    End Sub

    <Fact>
    Public Sub AbreProjeto_PeloMenuTrazOLayerDoUsuario()
        CriaLayer("Área Norte")
        ' A copy of the working database, with the extension .OutLSDB, is the project file the
        ' open dialog receives.
        Dim Projeto As String = Path.Combine(Pasta, "Projeto.OutLSDB")
        File.Copy(WorkBco, Projeto)
        ' Removing the layer from the map first means its return can only come from the opened
        ' project.
        F.GIS.Delete("Área Norte")

        Dialogos(Sub(D) Responde(Projeto, D), AddressOf F.MenuAbreProj.PerformClick)

        Assert.Empty(Avisos)
        Assert.EndsWith(Projeto, F.Text)
        ' "Quadras" is gone after opening, so the project replaced the map rather than adding to
        ' it.
        Assert.Null(F.GIS.Get("Quadras"))
        Assert.Equal(2, Formas("Área Norte"))
        Assert.True(F.MenuAcquaFecha.Enabled)
    End Sub

    <Fact>
    Public Sub LeDoBanco_TrazDeVoltaOLayerRetiradoDaLegenda()
        CriaLayer("Lotes")
        Dialogos(Sub(D) Responde("Lotes", D), AddressOf F.MenuLayRetLeg.PerformClick)
        Assert.Null(F.GIS.Get("Lotes"))
        Assert.Equal(2L, BancoDeTeste.Valor(WorkBco, "SELECT COUNT(*) FROM lotes_FEA"))

        ' The layer comes back from its saved tables with the same two shapes.
        Dialogos(Sub(D) Responde("Lotes", D), AddressOf F.MenuLayLeBco.PerformClick)
        Assert.Empty(Avisos)
        Assert.Equal(2, Formas("Lotes"))
    End Sub

    <Fact>
    Public Sub RetiraDoBanco_ApagaAsTabelasEORegistro()
        CriaLayer("Lotes")
        Dialogos(Sub(D) Responde("Lotes", D), AddressOf F.MenuLayRetBco.PerformClick)
        Assert.Empty(Avisos)
        Assert.Null(F.GIS.Get("Lotes"))
        Assert.Equal(0L, BancoDeTeste.Valor(WorkBco, "SELECT COUNT(*) FROM Nome_Layer WHERE Nome_Table = 'lotes'"))
        ' sqlite_master lists the tables of the SQLite file; no table named with the prefix
        ' "lotes" may remain.
        Assert.Equal(0L, BancoDeTeste.Valor(WorkBco, "SELECT COUNT(*) FROM sqlite_master WHERE name LIKE 'lotes%'"))
        Assert.False(File.Exists(Path.Combine(Pasta, "lotes.ttkls")))
    End Sub

    <Fact>
    Public Sub ImportaShp_GravaNoBancoEDaAExtensaoARede()
        Dim Shp As String = Path.Combine(Pasta, "Rios.shp")
        Dim Fab As New GeometryFactory
        ' The two lines together span x 1000 to 5000 and y 2000 to 6000, which is the extent
        ' checked below.
        Shapefile.WriteAllFeatures({
            New Feature(Fab.CreateLineString({New Coordinate(1000, 2000), New Coordinate(3000, 2500)}), New AttributesTable From {{"NOME", "Verde"}}),
            New Feature(Fab.CreateLineString({New Coordinate(3000, 2500), New Coordinate(5000, 6000)}), New AttributesTable From {{"NOME", "Azul"}})}, Shp)

        Dialogos(Sub(D) Responde(Shp, D), AddressOf F.MenuLayImporta.PerformClick)

        Assert.Empty(Avisos)
        Assert.Equal("rios", BancoDeTeste.Valor(WorkBco, "SELECT Nome_Table FROM Nome_Layer WHERE Nome_Feicao = 'Rios'"))
        Assert.Equal("Verde,Azul", BancoDeTeste.Valor(WorkBco, "SELECT group_concat(NOME) FROM rios_FEA"))
        Assert.IsType(Of TGIS_LayerSqlAdo)(F.GIS.Get("Rios"))
        Assert.Equal(2, Formas("Rios"))
        ' The first layer imported gives the network its extent.
        Dim Ext As TGIS_Extent = F.GIS.Get(NomeLayer(1)).Extent
        ' The extent of the layer NomeLayer(1) matches the bounding box of the imported lines: min
        ' (1000,2000), max (5000,6000).
        Assert.Equal({1000.0, 2000, 5000, 6000}, {Ext.XMin, Ext.YMin, Ext.XMax, Ext.YMax})
    End Sub

    <Fact>
    Public Sub MiniMapa_IncluiEExcluiOLayerDaLegenda()
        CriaLayer("Lotes")
        ' Setting the legend's layer chooses which layer the context menu acts on.
        F.GisLegenda.GIS_Layer = F.GIS.Get("Lotes")
        ' The first click adds "Lotes" to the minimap GisM, and the second click removes it again.
        F.CtxMenuIncExc.PerformClick()
        Assert.Equal(2, CType(F.GisM.Get("Lotes"), TGIS_LayerVector).GetLastUid())
        F.CtxMenuIncExc.PerformClick()
        Assert.Null(F.GisM.Get("Lotes"))
        Assert.Empty(Avisos)
    End Sub

    <Fact>
    Public Sub TabelaDeAtributos_MostraAsFormasDoLayer()
        CriaLayer("Lotes")
        F.GisLegenda.GIS_Layer = F.GIS.Get("Lotes")
        F.CtxMenuTabela.PerformClick()
        ' DoEvents lets the window opened by the menu appear before OpenForms is searched.
        Application.DoEvents()
        Dim Tabela As frmConsultas = Application.OpenForms.OfType(Of frmConsultas)().Single()
        Try
            Assert.Equal(2, Tabela.Planilha.Sheets(0).RowCount)
        Finally
            ' The window is closed in Finally so that a failed assertion does not leave it open.
            Tabela.Close()
        End Try
    End Sub

    <Fact>
    Public Sub Foto_CopiaOMapaParaAAreaDeTransferencia()
        ' The clipboard is cleared first, so ContainsImage can only turn true because of the
        ' click.
        Clipboard.Clear()
        Assert.False(Clipboard.ContainsImage())
        ' OnButtonClick is protected on ToolBar, so reflection raises the click for BtnFoto as the
        ' toolbar itself would.
        F.TBar.GetType().GetMethod("OnButtonClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(F.TBar, {New ToolBarButtonClickEventArgs(F.BtnFoto)})
        ' Mono's X11 clipboard gives no bitmap back to the program that set it, but it does show one is there.
        Assert.True(Clipboard.ContainsImage())
    End Sub

    <Fact>
    Public Sub ImportaVersao2_ConverteACopiaEAbre()
        Dim Mdb As String = BancoDeTeste.Novo(Path.Combine(Pasta, "rede.mdb"))
        ' The fresh database is made to look older: DE_Strategy is dropped and Versao is set to
        ' 1.1.
        BancoDeTeste.Executa(Mdb, "ALTER TABLE Tk_Gerais DROP COLUMN DE_Strategy", "UPDATE Tk_Gerais SET Versao = 1.1")

        Dialogos(Sub(D) Responde(Mdb, D), AddressOf F.mnuImporta.PerformClick)

        Assert.Empty(Avisos)
        ' The converted copy is placed in Pasta, named after the source with the extension
        ' .OutLSDB.
        Dim Projeto As String = Path.Combine(Pasta, "rede.OutLSDB")
        Assert.EndsWith(Projeto, F.Text)
        ' The conversion adds DE_Strategy back with the value 3.
        Assert.Equal(3L, BancoDeTeste.Valor(Projeto, "SELECT DE_Strategy FROM Tk_Gerais"))
        ' The source keeps version 1.1, so only the copy was converted. The comparison allows 3
        ' decimals.
        Assert.Equal(1.1, CDbl(BancoDeTeste.Valor(Mdb, "SELECT Versao FROM Tk_Gerais")), 3)
        Assert.True(F.MenuAcquaFecha.Enabled)
    End Sub

End Class
