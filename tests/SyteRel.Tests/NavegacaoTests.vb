Imports System.Reflection
Imports SyteRel.Comum
Imports TatukGIS.NDK
Imports Xunit

''' <summary>
''' Moving about the map and asking it what is there: the toolbar's pointer, pan and zoom tools, the
''' wheel, the keys, the minimap, Ferramentas ▸ Área de Trabalho, and the left click on a feature.
''' </summary>
Public Class NavegacaoTests
    Inherits JanelaPrincipalTeste

    ''' A protected On... event raiser of a control.
    Private Shared Sub Evento(ByVal C As Control, ByVal Nome As String, ByVal E As EventArgs)
        GetType(Control).GetMethod(Nome, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(C, {E})
    End Sub

    Private Shared Function Focado(ByVal C As Control) As Control
        If C.Focused Then Return C
        Return C.Controls.Cast(Of Control)().Select(AddressOf Focado).FirstOrDefault(Function(X) X IsNot Nothing)
    End Function

    Private Function Centro() As TGIS_Point
        Dim E As TGIS_Extent = F.GIS.VisibleExtent
        Return TGIS_Utils.GisPoint((E.XMin + E.XMax) / 2, (E.YMin + E.YMax) / 2)
    End Function

    ''' A node of the network at (X, Y).
    Private Function No(ByVal Nome As String, ByVal X As Double, ByVal Y As Double) As TGIS_Shape
        Dim Lay As TGIS_LayerVector = CType(F.GIS.Get(NomeLayer(1)), TGIS_LayerVector)
        Dim S As TGIS_Shape = Lay.CreateShape(TGIS_ShapeType.Point)
        S.AddPart()
        S.AddPoint(TGIS_Utils.GisPoint(X, Y))
        S.SetField("Nome", Nome)
        S.SetField("Tipo", 1)
        Lay.SaveAll()
        Return S
    End Function

    <Fact>
    Public Sub Ferramentas_PanArrastaEZoomAproxima()
        Botao(F.BtnPan)
        Assert.Equal(TGIS_ViewerMode.Drag, F.GIS.Mode)
        Dim Cx As Integer = F.GIS.ClientSize.Width \ 2, Cy As Integer = F.GIS.ClientSize.Height \ 2
        Evento(F.GIS, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, Cx, Cy, 0))
        Evento(F.GIS, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, Cx - 30, Cy + 20, 0))
        Evento(F.GIS, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, Cx - 30, Cy + 20, 0))
        Assert.Equal(30, Centro().X, 6)
        Assert.Equal(20, Centro().Y, 6)

        Botao(F.BtnZoom)
        Assert.Equal(TGIS_ViewerMode.Zoom, F.GIS.Mode)
        Clique(0, 0)
        Assert.Equal(2, F.GIS.Zoom, 6)

        Botao(F.BtnPointer)
        Assert.Equal(TGIS_ViewerMode.Select, F.GIS.Mode)
        Botao(F.botZoomArea)
        Assert.Equal(TGIS_ViewerMode.Zoom, F.GIS.Mode)
        ' The right button leaves zoom and pan for the pointer.
        Clique(0, 0, MouseButtons.Right)
        Assert.Equal(TGIS_ViewerMode.Select, F.GIS.Mode)
        Assert.Equal(2, F.GIS.Zoom, 6)
        F.CtxMenuZoomArraste.PerformClick()
        Assert.Equal(TGIS_ViewerMode.ZoomEx, F.GIS.Mode)
    End Sub

    ''' Zoom total and Ajustar à janela show every shape of the network.
    <Fact>
    Public Sub ZoomTotal_MostraARedeInteira()
        No("N1", 1000, 2000) : No("N2", 5000, 2500)
        For Each Acao As Action In {Sub() Botao(F.botZoom0), AddressOf F.CtxMenuAjustar.PerformClick}
            F.GIS.VisibleExtent = TGIS_Utils.GisExtent(-100, -100, 100, 100)
            Acao()
            Dim E As TGIS_Extent = F.GIS.VisibleExtent
            Assert.True(E.XMin <= 1000 AndAlso E.XMax >= 5000 AndAlso E.YMin <= 2000 AndAlso E.YMax >= 2500)
        Next
    End Sub

    <Fact>
    Public Sub RodaETeclas_AproximamEAfastam()
        Evento(F.GIS, "OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, 0, 0, 120))
        Assert.Equal(1.25, F.GIS.Zoom, 6)
        Evento(F.GIS, "OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, 0, 0, -120))
        Assert.Equal(1, F.GIS.Zoom, 6)

        ' The keys go to the control the click on the map gave the focus to.
        Clique(80, 80)
        Dim Foco As Control = Focado(F)
        Assert.NotNull(Foco)
        Evento(Foco, "OnKeyPress", New KeyPressEventArgs("+"c))
        Assert.Equal(1.5, F.GIS.Zoom, 6)
        Evento(Foco, "OnKeyPress", New KeyPressEventArgs("p"c))
        Assert.Equal(TGIS_ViewerMode.Drag, F.GIS.Mode)
        Evento(Foco, "OnKeyPress", New KeyPressEventArgs("Z"c))
        Assert.Equal(TGIS_ViewerMode.Zoom, F.GIS.Mode)
        Evento(F.GisLegenda, "OnKeyPress", New KeyPressEventArgs("-"c))
        Assert.Equal(0.99, F.GIS.Zoom, 6)
    End Sub

    ''' A click on the minimap centres the main map there, with the zoom kept.
    <Fact>
    Public Sub MiniMapa_CliqueCentraOMapa()
        ' On the new, empty project there is nowhere to go: the view stays.
        Dim Antes As TGIS_Point = Centro()
        Evento(F.GisM, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 3, 3, 0))
        Evento(F.GisM, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 3, 3, 0))
        Assert.Equal(Antes.X, Centro().X, 6)
        Assert.Equal(Antes.Y, Centro().Y, 6)

        No("N1", -1000, -1000) : No("N2", 1000, 1000)
        Botao(F.botZoom0)
        F.GIS.Zoom = F.GIS.Zoom * 4
        Dim Zoom As Double = F.GIS.Zoom
        Dim Alvo As TGIS_Point = F.GisM.ScreenToMap(New Point(F.GisM.ClientSize.Width \ 2 + 10, F.GisM.ClientSize.Height \ 2 + 5))
        Dim E As New MouseEventArgs(MouseButtons.Left, 1, F.GisM.ClientSize.Width \ 2 + 10, F.GisM.ClientSize.Height \ 2 + 5, 0)
        Evento(F.GisM, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 3, 3, 0))
        Evento(F.GisM, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 5, 4, 0))
        Evento(F.GisM, "OnMouseMove", E)
        Evento(F.GisM, "OnMouseUp", E)
        Assert.Equal(Alvo.X, Centro().X, 3)
        Assert.Equal(Alvo.Y, Centro().Y, 3)
        Assert.Equal(Zoom, F.GIS.Zoom, 6)
    End Sub

    ''' Aumenta and Diminui widen or narrow the network layers' box by a quarter on each side;
    ''' Ajusta fits a square around the links, and with no link keeps the box.
    <Fact>
    Public Sub AreaDeTrabalho_AumentaDiminuiEAjustaARede()
        For i As Integer = 1 To 4
            CType(F.GIS.Get(NomeLayer(i)), TGIS_LayerVector).Extent = TGIS_Utils.GisExtent(0, 0, 100, 200)
        Next
        F.mnuAreaTrabalhoAjusta.PerformClick()
        Assert.Equal("0 0 100 200", Caixa(F.GIS.Extent))
        Dim Lnk As TGIS_LayerVector = CType(F.GIS.Get(NomeLayer(4)), TGIS_LayerVector)
        Dim S As TGIS_Shape = Lnk.CreateShape(TGIS_ShapeType.Arc)
        S.AddPart()
        S.AddPoint(TGIS_Utils.GisPoint(-30, 0))
        S.AddPoint(TGIS_Utils.GisPoint(50, 40))
        Lnk.SaveAll()
        F.mnuAreaTrabalhoAumenta.PerformClick()
        Assert.Equal("-25 -50 125 250", Caixa(F.GIS.Extent))
        F.mnuAreaTrabalhoDiminui.PerformClick()
        Assert.Equal("12.5 25 87.5 175", Caixa(F.GIS.Extent))
        F.mnuAreaTrabalhoAjusta.PerformClick()
        Assert.Equal("-30 -20 50 60", Caixa(F.GIS.Extent))
        Assert.Equal("-30 -20 50 60", Caixa(CType(F.GIS.Get(NomeLayer(1)), TGIS_LayerVector).Extent))
    End Sub

    Private Shared Function Caixa(ByVal E As TGIS_Extent) As String
        Return String.Join(" ", {E.XMin, E.YMin, E.XMax, E.YMax}.Select(Function(V) V.ToString(Globalization.CultureInfo.InvariantCulture)))
    End Function

    ''' Informação shows the fields of the clicked feature; Seleção toggles its selection.
    <Fact>
    Public Sub CliqueNoMapa_InformaOuSeleciona()
        Dim N As TGIS_Shape = No("Captacao", 20, 10)
        F.CtxMenuPointerInfo.PerformClick()
        Clique(22, 12)
        Dim Info As frmInfo = Application.OpenForms.OfType(Of frmInfo)().Single()
        Assert.Equal(NomeLayer(1), Info.LblNomeLayer.Text)
        Dim Linhas = Info.LstInfo.Items.Cast(Of ListViewItem)().Where(Function(I) I.SubItems.Count > 1).ToDictionary(Function(I) I.Text, Function(I) I.SubItems(1).Text)
        Assert.Equal("Captacao", Linhas("Nome"))
        Assert.True(N.IsSelected)
        Info.BtnOk.PerformClick()
        Assert.False(N.IsSelected)

        F.CtxMenuPointerSelecao.PerformClick()
        Assert.Equal(5, F.BtnPointer.ImageIndex)
        Clique(20, 10)
        Assert.True(N.IsSelected)
        Clique(80, 80)
        Clique(20, 10)
        Assert.False(N.IsSelected)
        Assert.Empty(Application.OpenForms.OfType(Of frmInfo)())
    End Sub

    ''' Over two polygons the click asks which layer; the choice gets the information.
    <Fact>
    Public Sub PoligonosSobrepostos_PerguntaOLayer()
        Camada("Bacias", TGIS_ShapeType.Polygon, {-50, -50, 50, -50, 50, 50, -50, 50})
        Camada("Municipios", TGIS_ShapeType.Polygon, {-20, -20, 80, -20, 80, 80, -20, 80})
        F.CtxMenuPointerInfo.PerformClick()
        ' Mono's menu loop ticks no timer outside Application.Run, but it runs what is posted to the window.
        Dim Opcoes As String = Nothing, Onde As Point
        F.BeginInvoke(New Action(Sub()
                                     Opcoes = String.Join(",", F.CtxMenuLayers.MenuItems.Cast(Of MenuItem)().Select(Function(M) M.Text))
                                     Onde = CType(GetType(Menu).GetField("Wnd", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(F.CtxMenuLayers), Control).Location
                                     ' As Mono's menu does on a click: it closes, then the item's Click runs.
                                     Dim Menu As Object = GetType(Menu).GetField("tracker", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(F.CtxMenuLayers)
                                     Menu.GetType().GetMethod("Deactivate", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Menu, Nothing)
                                     F.CtxMenuLayers.MenuItems(1).PerformClick()
                                 End Sub))
        Clique(0, 0)
        Assert.Equal("Municipios,Bacias,-,Cancela", Opcoes)
        ' The menu opens where the map was clicked.
        Assert.Equal(F.GIS.PointToScreen(New Point(F.GIS.ClientSize.Width \ 2, F.GIS.ClientSize.Height \ 2)), Onde)
        Dim Info As frmInfo = Application.OpenForms.OfType(Of frmInfo)().Single()
        Assert.Equal("Bacias", Info.LblNomeLayer.Text)
        Info.Close()
    End Sub

    ''' Moving over the map shows the feature's name and the coordinates in the status bar.
    <Fact>
    Public Sub MoverOMouse_MostraNomeECoordenadas()
        No("Foz", 30, -40)
        For Each Sobre As Boolean In {True, False}
            Dim P As New Point(F.GIS.ClientSize.Width \ 2 + If(Sobre, 31, 70), F.GIS.ClientSize.Height \ 2 + 41)
            Evento(F.GIS, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, P.X, P.Y, 0))
            Dim Pt As TGIS_Point = F.GIS.ScreenToMap(P)
            Assert.Equal(If(Sobre, "Foz", ""), F.StatBar.Panels(0).Text)
            Assert.Equal(" UTM_E: " & Pt.X.ToString("###,###,##0.00"), F.StatBar.Panels(1).Text)
            Assert.Equal(" UTM_N: " & Pt.Y.ToString("###,###,##0.00"), F.StatBar.Panels(2).Text)
        Next
    End Sub
End Class
