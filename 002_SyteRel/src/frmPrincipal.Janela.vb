Imports TatukGIS.NDK

Imports PelsaVex.Eventos
Imports PelsaVex.IO
Imports PelsaVex.Arrays
Imports PelsaVex.Geo

Imports System.IO
Imports SyteRel.Comum


Partial Public Class frmPrincipal
	Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "
	
#End Region
	
#Region " Janela "

    ''' <summary>
    ''' Sets up what the rest of the code reads before anything writes it, then starts with a new
    ''' empty project, so every enabled menu and button has the work copy and the network layers
    ''' it needs.
    ''' </summary>
    Private Sub frmPrincipal_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Directory.CreateDirectory(WorkPath)
        If WorkBco = "" Then WorkBco = WorkPath & "Trabalho.OutLSDB"
        ' The designer leaves both controls without a viewer.
        GisLegenda.GIS_Viewer = GIS
        GisScale.GIS_Viewer = GIS

        ' The minimap shows the visible part of the main map as a rectangle (MiniShp) and its
        ' outline (MiniShpo); MiniMapRefresh and GisM_MouseMove move their points.
        Dim LayRet As New TGIS_LayerVector, LayCont As New TGIS_LayerVector
        LayRet.Name = MINIMAP_R_NAME
        LayRet.Transparency = 60
        LayRet.Params.Area.Color = Color.Red
        LayCont.Name = MINIMAP_O_NAME
        LayCont.Params.Line.Color = Color.Red
        GisM.Add(LayRet)
        GisM.Add(LayCont)
        MiniShp = LayRet.CreateShape(TGIS_ShapeType.Polygon)
        MiniShpo = LayCont.CreateShape(TGIS_ShapeType.Arc)

        Me.Text = Titulo & Application.ProductVersion
        GIS.Mode = TGIS_ViewerMode.Select
        fncNovoProjeto()
    End Sub

    ''' <summary>
    ''' Unsaved changes are offered for saving as in fncNovoProjeto. Cancel, or a save that does
    ''' not happen, keeps the window open; otherwise the project is closed.
    ''' </summary>
    Private Sub frmPrincipal_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If flagPrecisaSalvar OrElse PrecisaGravarArea Then
            Select Case MessageBox.Show("Deseja salvar o projeto?", "Confirme", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                Case DialogResult.Cancel
                    e.Cancel = True
                    Exit Sub
                Case DialogResult.Yes
                    If Not fncSalvaProjeto(False) Then
                        e.Cancel = True
                        Exit Sub
                    End If
            End Select
        End If
        flagPrecisaSalvar = False
        fncFechaAcqua()
    End Sub

#End Region

#Region " Ferramentas do mapa "

    ''' <summary>
    ''' Leaves any drawing tool as the BtnPointer button does: the edit ends, buttons 11 to 16 come
    ''' up, nothing is drawn, the map is back in Select mode and the area menus are enabled again.
    ''' </summary>
    Private Sub SoltaFerramentas()
        If GIS.Mode = TGIS_ViewerMode.Edit Then GIS.Editor.EndEdit()
        For i As Integer = 11 To 16
            TBar.Buttons(i).Pushed = False
        Next
        FlagDesenha = Flag.NaoDesenha
        GIS.Mode = TGIS_ViewerMode.Select
        MenuAreaLim.Enabled = True
        CtxMenuAreaLim.Enabled = True
    End Sub

    ''' <summary>
    ''' BtnPointer's drop-down: the left click then selects (image 5) or shows information (image
    ''' 13), see ProcessaTipoInfo.
    ''' </summary>
    Private Sub CtxMenuPointer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CtxMenuPointerSelecao.Click, CtxMenuPointerInfo.Click
        SoltaFerramentas()
        If sender Is CtxMenuPointerSelecao Then
            TipoInfo = Pointer.Selecao
        Else
            TipoInfo = Pointer.Informacao
        End If
        TBar.Buttons(BtnPointer.Name).ImageIndex = TipoInfo
    End Sub

    ''' <summary>
    ''' BtnZoom's drop-down and the map menu's Zoom. The button takes the image of the chosen tool
    ''' (10 fit, 7 area, 8 drag, 12 previous) and zp keeps the view shown before, so "Zoom
    ''' Anterior" goes back to it, and a second time forth again.
    ''' </summary>
    Private Sub CtxMenuZoom_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CtxMenuAjustar.Click, CtxMenuZoomArea.Click, CtxMenuZoomArraste.Click, CtxMenuZoomAnterior.Click, ctxMenuZoom.Click
        Dim Ext As TGIS_Extent = GIS.VisibleExtent
        Dim Anterior As TGIS_Extent = TGIS_Utils.GisExtent(zp.XMin, zp.YMin, zp.XMax, zp.YMax)
        SoltaFerramentas()
        zp = TGIS_Utils.GisExtent(Ext.XMin, Ext.YMin, Ext.XMax, Ext.YMax)
        If sender Is CtxMenuAjustar Then
            BtnZoom.ImageIndex = 10
            GIS.RecalcExtent()
            GIS.FullExtent()
        ElseIf sender Is CtxMenuZoomArraste Then
            BtnZoom.ImageIndex = 8
            GIS.Mode = TGIS_ViewerMode.ZoomEx
        ElseIf sender Is CtxMenuZoomAnterior Then
            BtnZoom.ImageIndex = 12
            ' zp is empty until a view has been kept.
            If Anterior.XMax > Anterior.XMin Then GIS.VisibleExtent = Anterior
        Else
            BtnZoom.ImageIndex = 7
            GIS.Mode = TGIS_ViewerMode.Zoom
        End If
    End Sub

    Private Sub ctxMenuPan_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxMenuPan.Click
        SoltaFerramentas()
        GIS.Mode = TGIS_ViewerMode.Drag
    End Sub

    Private Sub CtxMenuDeseleciona_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CtxMenuDeseleciona.Click
        DeSelect()
        GIS.Update()
    End Sub

    ''' <summary>
    ''' "Encerra traçado": a link still being traced is removed, as TracaRede does after an error,
    ''' and the drawing tool is left.
    ''' </summary>
    Private Sub CtxMenuCancela_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CtxMenuCancela.Click
        If TracandoLink Then
            CType(GIS.Get(NomeLayer(4)), TGIS_LayerVector).Delete(ShpLnk.Uid)
            TracandoLink = False
        End If
        SoltaFerramentas()
        GIS.Cursor = Cursors.Default
        StatBar.Panels(4).Text = ""
        GIS.Update()
    End Sub

#End Region

#Region " Legenda "

    Private Sub CtxMenuTabela_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CtxMenuTabela.Click
        Dim FrConsultas As New frmConsultas(GisLegenda.GIS_Layer.Name)
        FrConsultas.Show()
    End Sub

    Private Sub CtxMenuIncExc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CtxMenuIncExc.Click
        GIS_IncluiExcluiMiniMapa(GisLegenda.GIS_Layer.Name)
    End Sub

    ''' <summary>
    ''' Takes the layer chosen in the legend off both maps. The network layers stay, as in
    ''' frmDelLayer's list; the limit area goes as with Área Limite ▸ Apaga.
    ''' </summary>
    Private Sub CtxMenuRetira_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CtxMenuRetira.Click
        Dim Nome As String = GisLegenda.GIS_Layer.Name
        If Nome.StartsWith("Acq", StringComparison.Ordinal) Then Exit Sub
        If Nome = NomeArea Then
            MenuAreaLimApaga_Click(sender, e)
        Else
            GIS.Delete(Nome)
        End If
        If GisM.Get(Nome) IsNot Nothing Then GisM.Delete(Nome)
        GIS.RecalcExtent()
        GIS.Update()
    End Sub

#End Region

#Region " Área Limite "

    ''' <summary>
    ''' Edita, Apaga, Dentro/Fora and Somatória need an area; Salva needs changes not yet saved.
    ''' </summary>
    Private Sub HabilitaArea()
        Dim TemArea As Boolean = (NomeArea <> "")
        MenuAreaLimEdita.Enabled = TemArea : CtxMenuAreaLimEdita.Enabled = TemArea
        MenuAreaLimApaga.Enabled = TemArea : CtxMenuAreaLimApaga.Enabled = TemArea
        MenuAreaLimDenFor.Enabled = TemArea : CtxMenuAreaLimDenFor.Enabled = TemArea
        mnuAreaLimSomatoria.Enabled = TemArea : ctxmnuAreaLimSomatoria.Enabled = TemArea
        MenuAreaLimSalva.Enabled = PrecisaGravarArea : CtxMenuAreaLimSalva.Enabled = PrecisaGravarArea
    End Sub

    ''' <summary>
    ''' Each left click then adds a vertex (TracaArea); the right click closes the area.
    ''' </summary>
    Private Sub MenuAreaLimDesenha_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuAreaLimDesenha.Click, CtxMenuAreaLimDesenha.Click
        SoltaFerramentas()
        TipoInfo = Pointer.Area
        TBar.Buttons(BtnPointer.Name).ImageIndex = TipoInfo
        GIS.Cursor = Cursors.Cross
        StatBar.Panels(4).Text = "Clique nos vértices da área. O botão direito encerra."
        MenuAreaLim.Enabled = False
        CtxMenuAreaLim.Enabled = False
    End Sub

    ''' <summary>
    ''' A left click on the area starts moving its vertices; the right click ends and keeps them.
    ''' </summary>
    Private Sub MenuAreaLimEdita_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuAreaLimEdita.Click, CtxMenuAreaLimEdita.Click
        SoltaFerramentas()
        MovendoArea = True
        PrecisaGravarArea = True
        GIS.Mode = TGIS_ViewerMode.Edit
        StatBar.Panels(4).Text = "Clique na área para editá-la. O botão direito encerra."
    End Sub

    ''' <summary>
    ''' Takes the area off the map; a stored area stays in the database (Retira do Banco removes it).
    ''' </summary>
    Private Sub MenuAreaLimApaga_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuAreaLimApaga.Click, CtxMenuAreaLimApaga.Click
        If GIS.Get(NomeArea) IsNot Nothing Then GIS.Delete(NomeArea)
        If GisM.Get(NomeArea) IsNot Nothing Then GisM.Delete(NomeArea)
        NomeArea = ""
        LayArea = Nothing
        ShpArea = Nothing
        MovendoArea = False
        PrecisaGravarArea = False
        HabilitaArea()
        GIS.Update()
    End Sub

    ''' <summary>
    ''' Each left click then picks a polygon; the right click joins the picked ones into the area.
    ''' </summary>
    Private Sub MenuAreaLimCaptura_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuAreaLimCaptura.Click, CtxMenuAreaLimCaptura.Click
        SoltaFerramentas()
        TipoInfo = Pointer.Informacao
        TBar.Buttons(BtnPointer.Name).ImageIndex = TipoInfo
        ArrayShapes.Clear()
        CapturandoArea = True
        GIS.Cursor = Cursors.Cross
        StatBar.Panels(4).Text = "Clique nos polígonos da área. O botão direito encerra."
        MenuAreaLim.Enabled = False
        CtxMenuAreaLim.Enabled = False
    End Sub

    ''' <summary>
    ''' Lists the stored areas (Ar_Lmt tables) and puts the chosen one on the map in place of the
    ''' current area.
    ''' </summary>
    Private Sub MenuAreaLimLeBco_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuAreaLimLeBco.Click, CtxMenuAreaLimLeBco.Click
        Dim ListaAreas As New frmViewLayer(1)
        Me.AddOwnedForm(ListaAreas)
        If ListaAreas.ShowDialog(Me) = DialogResult.OK AndAlso ListaAreas.ListLayer.SelectedItems.Count > 0 Then
            Dim Tabela As String = GetNomesTabLayer(ListaAreas.ListLayer.SelectedItems(0).ToString).NomeTabela
            If GIS.Get(NomeArea) IsNot Nothing Then GIS.Delete(NomeArea)
            LeDoBancoTTKLS(Tabela, True, GIS, True)
            LayArea = GIS.Get(NomeArea)
            ShpArea = LayArea.GetShape(LayArea.GetLastUid)
            MovendoArea = False
            PrecisaGravarArea = False
            HabilitaArea()
            GIS.Update()
        End If
        ListaAreas.Dispose()
    End Sub

    Private Sub MenuAreaLimSalva_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuAreaLimSalva.Click, CtxMenuAreaLimSalva.Click
        SalvaAreaLimite()
        HabilitaArea()
    End Sub

    ''' <summary>
    ''' Selects the shapes of the chosen layer that lie inside the area ("dentro") or the others
    ''' ("fora"), after clearing any selection.
    ''' </summary>
    Private Sub MenuAreaLimDenFor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuAreaLimDenFor.Click, CtxMenuAreaLimDenFor.Click
        Dim FrAreaSelect As New frmAreaSelect
        FrAreaSelect.GisAux = GIS
        Me.AddOwnedForm(FrAreaSelect)
        If FrAreaSelect.ShowDialog(Me) = DialogResult.OK AndAlso FrAreaSelect.ComboFei.Text <> "" Then
            Dim Layer As TGIS_LayerVector = GIS.Get(FrAreaSelect.ComboFei.Text)
            Dim Dentro As New ArrayList
            Dim Shp As TGIS_Shape
            DeSelect()
            ' The same relation as Usuários ▸ Grupos ▸ Criar com área limite.
            Shp = Layer.FindFirst(ShpArea.Extent, "", ShpArea, "T*****FF*", True)
            Do Until Shp Is Nothing
                Dentro.Add(Shp.Uid)
                Shp = Layer.FindNext()
            Loop
            Shp = Layer.FindFirst(Layer.Extent)
            Do Until Shp Is Nothing
                If Dentro.Contains(Shp.Uid) = FrAreaSelect.RBotDentro.Checked Then
                    Shp = Shp.MakeEditable()
                    Shp.IsSelected = True
                    Shp.Invalidate()
                End If
                Shp = Layer.FindNext()
            Loop
            GIS.Update()
        End If
        FrAreaSelect.Dispose()
    End Sub

    ''' <summary>
    ''' Modeless, because frmSomatoria's Processa button has DialogResult OK and would close a
    ''' dialog before its total could be read.
    ''' </summary>
    Private Sub mnuAreaLimSomatoria_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAreaLimSomatoria.Click, ctxmnuAreaLimSomatoria.Click
        Dim FrSomatoria As New frmSomatoria
        Me.AddOwnedForm(FrSomatoria)
        FrSomatoria.Show()
    End Sub

#End Region

End Class
