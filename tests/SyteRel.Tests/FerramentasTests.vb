Imports System.Reflection
Imports SyteRel.BaseGis_MdVariaveis
Imports TatukGIS.NDK
Imports Xunit

''' <summary>
''' The Ferramentas menu of the main window (measure, locate, select by attributes) and Ajuda ▸ Sobre,
''' run from the menus with the mouse on the map and every window answered as a user would.
''' </summary>
Public Class FerramentasTests
    Inherits JanelaPrincipalTeste

    ''' Notes each message box as "title: text" and presses its button; other windows are noted by title and closed.
    Private Sub Anota(ByVal D As Form)
        Dim Texto As FieldInfo = D.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Avisos.Add(D.Text & If(Texto Is Nothing, "", ": " & CStr(Texto.GetValue(D))))
        D.Close()
    End Sub

    ''' The mouse moved over the map to a point of the map.
    Private Sub Move(ByVal X As Integer, ByVal Y As Integer)
        Dim E As New MouseEventArgs(MouseButtons.None, 0, F.GIS.ClientSize.Width \ 2 + X, F.GIS.ClientSize.Height \ 2 - Y, 0)
        GetType(Control).GetMethod("OnMouseMove", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(F.GIS, {E})
    End Sub

    ''' Opens Ferramentas and picks a measuring item, then runs the mouse on the map.
    Private Sub Mede(ByVal Item As MenuItem, ByVal Mouse As Action)
        Dialogos(AddressOf Anota, Sub()
                                      F.MenuFerramentas.PerformSelect()
                                      Item.PerformClick()
                                      Mouse()
                                  End Sub)
    End Sub

    ''' The demand layer of the network with points (X, Y) named Nomes and with the demands Dems.
    Private Function Demandas(ByVal Nomes() As String, ByVal Dems() As Double, ByVal ParamArray Pts() As Double) As TGIS_LayerVector
        Dim Dem As TGIS_LayerVector = CType(F.GIS.Get(NomeLayer(3)), TGIS_LayerVector)
        For I As Integer = 0 To Nomes.Length - 1
            Dim S As TGIS_Shape = Dem.CreateShape(TGIS_ShapeType.Point)
            S.AddPart()
            S.AddPoint(TGIS_Utils.GisPoint(Pts(2 * I), Pts(2 * I + 1)))
            S.SetField("Nome", Nomes(I))
            S.SetField("Dem", Dems(I))
        Next
        Dem.SaveAll()
        Return Dem
    End Function

    <Fact>
    Public Sub Distancia_MedeEntreDoisCliquesEMostraNaBarra()
        Dim Barra As String = ""
        Mede(F.MenuDist, Sub()
                             Clique(-30, -40) : Move(0, 0)
                             Barra = F.StatBar.Panels(4).Text
                             Clique(0, 0)
                             Clique(10, 10) : Clique(10, 1510)
                         End Sub)
        Assert.Equal("Distância = 50.00 m", Barra)
        Assert.Equal({"Distância entre dois pontos: Distância = 50.00 m", "Distância entre dois pontos: Distância = 1.50 km"}, Avisos)
    End Sub

    <Fact>
    Public Sub DistanciaAcumulada_SomaOsTrechosAteOBotaoDireito()
        Dim Barra As String = ""
        Mede(F.MenuDistAcum, Sub()
                                 Clique(-30, -40) : Clique(0, 0) : Clique(0, 100) : Move(50, 50)
                                 Barra = F.StatBar.Panels(4).Text
                                 Clique(0, 0, MouseButtons.Right)
                                 Clique(0, 0, MouseButtons.Right)
                             End Sub)
        Assert.Equal("Dist. Acum. = 150.00 m", Barra)
        Assert.Equal({"Distância : Distância Acumulada = 150.00 m"}, Avisos)
        Assert.Null(F.GIS.Get("LayDistAcum"))
    End Sub

    <Fact>
    Public Sub ComprimentoEArea_DaFormaClicada()
        Camada("Rios", TGIS_ShapeType.Arc, {-60, 0, 60, 0, 60, 80})
        Camada("Lotes", TGIS_ShapeType.Polygon, {-90, -90, 9910, -90, 9910, -40, -90, -40})
        Mede(F.MenuCompr, Sub() Clique(0, 0))
        Mede(F.MenuArea, Sub() Clique(-60, -60))
        Assert.Equal({"Comprimento de uma linha: Comprimento = 0.20 km.", "Área de um polígono: Área = 0.50 km²."}, Avisos)
    End Sub

    ''' Localiza Elemento: layer, attribute and element chosen; the map is centred on it and it is selected.
    <Fact>
    Public Sub Localiza_CentraESelecionaOElemento()
        Dim Dem As TGIS_LayerVector = Demandas({"Rio", "", "Rio"}, {1, 2, 3}, -10, 10, 30, -20, 60, 40)
        F.MenuLocaliza.PerformClick()
        Dim L As frmLocaliza = Application.OpenForms.OfType(Of frmLocaliza)().Single()
        Dialogos(AddressOf Anota, Sub()
                                      L.CmbLay.SelectedItem = NomeLayer(3)
                                      L.CmbAtrib.SelectedItem = "Nome"
                                      ' Blank values and repeated ones each get their own entry.
                                      Assert.Equal({"Campo_Vazio_1", "Rio", "Rio_3"}, L.CmbElem.Items.Cast(Of String)())
                                      L.CmbElem.SelectedItem = "Rio_3"
                                      Dim Info As ListViewItem = L.LstInfo.Items(1)
                                      Assert.Equal("UID 3, Nome Rio", L.LstInfo.Items(0).Text & " " & L.LstInfo.Items(0).SubItems(1).Text & ", " & Info.Text & " " & Info.SubItems(1).Text)
                                      L.BtnLoca.PerformClick()
                                  End Sub)
        Assert.Empty(Avisos)
        Assert.True(L.IsDisposed)
        Assert.Equal({3}, Enumerable.Range(1, 3).Where(Function(Uid) Dem.GetShape(Uid).IsSelected))
        Dim V As TGIS_Extent = F.GIS.VisibleExtent
        Assert.Equal(60, (V.XMin + V.XMax) / 2, 6)
        Assert.Equal(40, (V.YMin + V.YMax) / 2, 6)
    End Sub

    ''' Seleção por Atributos: the rows that meet the condition fill the grid; a row clicked there enables
    ''' Localiza and selects its element on the map.
    <Fact>
    Public Sub SelecaoPorAtributos_ListaESelecionaNoMapa()
        Dim Dem As TGIS_LayerVector = Demandas({"A", "B", "C"}, {1.5, 2.5, 7}, -10, 10, 30, -20, 60, 40)
        F.MenuSelecao.PerformClick()
        Dim C As frmConsultas = Application.OpenForms.OfType(Of frmConsultas)().Single()
        Dialogos(AddressOf Anota, Sub()
                                      C.ComboFei.SelectedItem = NomeLayer(3)
                                      C.ComboField1.SelectedItem = "Dem"
                                      C.ComboCriterio1.SelectedIndex = 3 ' é maior que
                                      C.ComboV1a.Text = "2"
                                      C.Bot_Processa.PerformClick()
                                  End Sub)
        Application.DoEvents()
        Assert.Empty(Avisos)
        Assert.Equal("Elementos: 2", C.LblAguarde.Text)
        Dim P As FarPoint.Win.Spread.SheetView = C.Planilha.Sheets(0)
        Assert.Equal({"UID", "Nome", "2", "B", "3", "C"}, {P.ColumnHeader.Cells(0, 0).Text, P.ColumnHeader.Cells(0, 1).Text, P.Cells(0, 0).Text, P.Cells(0, 1).Text, P.Cells(1, 0).Text, P.Cells(1, 1).Text})

        Dim Grade As DataGridView = C.Planilha.Controls.OfType(Of DataGridView)().Single()
        Dim R As Rectangle = Grade.GetCellDisplayRectangle(1, 1, False)
        Dim E As New MouseEventArgs(MouseButtons.Left, 1, R.X + 3, R.Y + 3, 0)
        For Each Nome As String In {"OnMouseDown", "OnMouseUp", "OnMouseClick"}
            GetType(DataGridView).GetMethod(Nome, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Grade, {E})
        Next
        Assert.True(C.BotLoca.Enabled)
        Assert.Equal({3}, Enumerable.Range(1, 3).Where(Function(Uid) Dem.GetShape(Uid).IsSelected))
        Assert.Equal("Elementos: 2 -- Selecionados: 1", C.LblAguarde.Text)
        Dialogos(AddressOf Anota, AddressOf C.BotLoca.PerformClick)
        Dim V As TGIS_Extent = F.GIS.VisibleExtent
        Assert.Equal(60, (V.XMin + V.XMax) / 2, 6)
        Assert.Empty(Avisos)
    End Sub

    ''' Ajuda ▸ Sobre o Modelo shows the program's name and version until Ok.
    <Fact>
    Public Sub Sobre_MostraNomeEVersao()
        Dim Visto As String = ""
        Dialogos(Sub(D)
                     Dim S As frmSobre = CType(D, frmSobre)
                     Visto = S.lblNome.Text & " " & S.lblVersao.Text
                     S.botOk.PerformClick()
                 End Sub, AddressOf F.MenuAjudaSobre.PerformClick)
        Assert.Equal("SyteRel Versão " & Application.ProductVersion, Visto)
    End Sub
End Class
