#Region " Option Statements "

Option Strict On
Option Explicit On

#End Region

#Region " Imports "

Imports System
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Drawing
Imports System.ComponentModel

Imports PelsaVex.Uteis

Imports TatukGIS.RTL
Imports TatukGIS.NDK
Imports System.Data.SqlClient
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.CellType
Imports System.Collections.Generic
Imports System.Data.Common

Imports Lisflood

#End Region

#Region " Modelo "

Partial Public Class frmPrincipal
	Inherits System.Windows.Forms.Form

#Region " InitializeComponent "

	Private Sub InitializeComponent()
           Me.components = New System.ComponentModel.Container
           Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrincipal))
           Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
           Me.MenuArquivos = New System.Windows.Forms.MenuItem
           Me.MenuAcquaNovo = New System.Windows.Forms.MenuItem
           Me.MenuAbreProj = New System.Windows.Forms.MenuItem
           Me.mnuImporta = New System.Windows.Forms.MenuItem
           Me.MenuAcquaSalva = New System.Windows.Forms.MenuItem
           Me.MenuAcquaSalvaComo = New System.Windows.Forms.MenuItem
           Me.MenuLayers = New System.Windows.Forms.MenuItem
           Me.MenuLayLeBco = New System.Windows.Forms.MenuItem
           Me.MenuLayImporta = New System.Windows.Forms.MenuItem
           Me.MenuLayRetLeg = New System.Windows.Forms.MenuItem
           Me.MenuLayRetBco = New System.Windows.Forms.MenuItem
           Me.MenuItem9 = New System.Windows.Forms.MenuItem
           Me.MenuSalvaProj = New System.Windows.Forms.MenuItem
           Me.MenuEncerra = New System.Windows.Forms.MenuItem
           Me.MenuAcquaNet = New System.Windows.Forms.MenuItem
           Me.MenuAcquaArq = New System.Windows.Forms.MenuItem
           Me.MenuAcquaFecha = New System.Windows.Forms.MenuItem
           Me.MenuAcquaDefGer = New System.Windows.Forms.MenuItem
           Me.MenuAcquaDados = New System.Windows.Forms.MenuItem
           Me.MenuAcquaResul = New System.Windows.Forms.MenuItem
           Me.MenuAcquaResum = New System.Windows.Forms.MenuItem
           Me.MenuAcquaCalc = New System.Windows.Forms.MenuItem
           Me.MenuAcquaAnaComp = New System.Windows.Forms.MenuItem
           Me.MenuAcquaFerramentas = New System.Windows.Forms.MenuItem
           Me.MenuAcquaSimbolos = New System.Windows.Forms.MenuItem
           Me.MenuAcquaAjustaLay = New System.Windows.Forms.MenuItem
           Me.MenuUsuarios = New System.Windows.Forms.MenuItem
           Me.MenuUsuLayAtrib = New System.Windows.Forms.MenuItem
           Me.MenuUsuGrp = New System.Windows.Forms.MenuItem
           Me.MenuUsuGrpArea = New System.Windows.Forms.MenuItem
           Me.MenuUsuGrpAtrib = New System.Windows.Forms.MenuItem
           Me.MenuUsuGrpLeBco = New System.Windows.Forms.MenuItem
           Me.MenuFerramentas = New System.Windows.Forms.MenuItem
           Me.MenuDist = New System.Windows.Forms.MenuItem
           Me.MenuDistAcum = New System.Windows.Forms.MenuItem
           Me.MenuCompr = New System.Windows.Forms.MenuItem
           Me.MenuArea = New System.Windows.Forms.MenuItem
           Me.MenuItem5 = New System.Windows.Forms.MenuItem
           Me.MenuAreaLim = New System.Windows.Forms.MenuItem
           Me.MenuAreaLimDesenha = New System.Windows.Forms.MenuItem
           Me.MenuAreaLimEdita = New System.Windows.Forms.MenuItem
           Me.MenuAreaLimApaga = New System.Windows.Forms.MenuItem
           Me.MenuItem10 = New System.Windows.Forms.MenuItem
           Me.MenuAreaLimCaptura = New System.Windows.Forms.MenuItem
           Me.MenuAreaLimLeBco = New System.Windows.Forms.MenuItem
           Me.MenuAreaLimSalva = New System.Windows.Forms.MenuItem
           Me.MenuItem7 = New System.Windows.Forms.MenuItem
           Me.MenuAreaLimDenFor = New System.Windows.Forms.MenuItem
           Me.mnuAreaLimSomatoria = New System.Windows.Forms.MenuItem
           Me.MenuItem6 = New System.Windows.Forms.MenuItem
           Me.MenuLocaliza = New System.Windows.Forms.MenuItem
           Me.MenuSelecao = New System.Windows.Forms.MenuItem
           Me.MenuCriaLayer = New System.Windows.Forms.MenuItem
           Me.MenuItem11 = New System.Windows.Forms.MenuItem
           Me.mnuAreaTrabalho = New System.Windows.Forms.MenuItem
           Me.mnuAreaTrabalhoAumenta = New System.Windows.Forms.MenuItem
           Me.mnuAreaTrabalhoDiminui = New System.Windows.Forms.MenuItem
           Me.mnuAreaTrabalhoAjusta = New System.Windows.Forms.MenuItem
           Me.MenuAjuda = New System.Windows.Forms.MenuItem
           Me.MenuAjudaSobre = New System.Windows.Forms.MenuItem
           Me.MenuSobreManual = New System.Windows.Forms.MenuItem
           Me.StatBar = New System.Windows.Forms.StatusBar
           Me.Pan0 = New System.Windows.Forms.StatusBarPanel
           Me.Pan1 = New System.Windows.Forms.StatusBarPanel
           Me.Pan2 = New System.Windows.Forms.StatusBarPanel
           Me.Pan3 = New System.Windows.Forms.StatusBarPanel
           Me.Pan4 = New System.Windows.Forms.StatusBarPanel
           Me.ImgListGrafGrid = New System.Windows.Forms.ImageList(Me.components)
           Me.TBar = New System.Windows.Forms.ToolBar
           Me.BtnAbreProj = New System.Windows.Forms.ToolBarButton
           Me.BtnSalvaProj = New System.Windows.Forms.ToolBarButton
           Me.BtnSep1 = New System.Windows.Forms.ToolBarButton
           Me.BtnPointer = New System.Windows.Forms.ToolBarButton
           Me.CtxMenuPointer = New System.Windows.Forms.ContextMenu
           Me.CtxMenuPointerSelecao = New System.Windows.Forms.MenuItem
           Me.CtxMenuPointerInfo = New System.Windows.Forms.MenuItem
           Me.BtnPan = New System.Windows.Forms.ToolBarButton
           Me.BtnZoom = New System.Windows.Forms.ToolBarButton
           Me.CtxMenuBarZoom = New System.Windows.Forms.ContextMenu
           Me.CtxMenuAjustar = New System.Windows.Forms.MenuItem
           Me.CtxMenuZoomArea = New System.Windows.Forms.MenuItem
           Me.CtxMenuZoomArraste = New System.Windows.Forms.MenuItem
           Me.CtxMenuZoomAnterior = New System.Windows.Forms.MenuItem
           Me.BtnFoto = New System.Windows.Forms.ToolBarButton
           Me.BtnSep2 = New System.Windows.Forms.ToolBarButton
           Me.botNode = New System.Windows.Forms.ToolBarButton
           Me.botRes = New System.Windows.Forms.ToolBarButton
           Me.botDem = New System.Windows.Forms.ToolBarButton
           Me.botLink = New System.Windows.Forms.ToolBarButton
           Me.botDelete = New System.Windows.Forms.ToolBarButton
           Me.botMove = New System.Windows.Forms.ToolBarButton
           Me.botSep = New System.Windows.Forms.ToolBarButton
           Me.BtnRede = New System.Windows.Forms.ToolBarButton
           Me.BtnDG = New System.Windows.Forms.ToolBarButton
           Me.BtnDadGlob = New System.Windows.Forms.ToolBarButton
           Me.BtnEp = New System.Windows.Forms.ToolBarButton
           Me.BtnResul = New System.Windows.Forms.ToolBarButton
           Me.BtnRun = New System.Windows.Forms.ToolBarButton
           Me.BtnModelos = New System.Windows.Forms.ToolBarButton
           Me.botSimulaQual = New System.Windows.Forms.ToolBarButton
           Me.botResumo = New System.Windows.Forms.ToolBarButton
           Me.ImgListTbar = New System.Windows.Forms.ImageList(Me.components)
           Me.OpenDlg = New System.Windows.Forms.OpenFileDialog
           Me.Split1 = New System.Windows.Forms.Splitter
           Me.PanelGis = New System.Windows.Forms.Panel
           Me.GIS = New TatukGIS.NDK.TGIS_ViewerWnd
           Me.GisScale = New TatukGIS.NDK.TGIS_ControlScale
           Me.PanLegMini = New System.Windows.Forms.Panel
           Me.SplitLegMini = New System.Windows.Forms.Splitter
           Me.GisM = New TatukGIS.NDK.TGIS_ViewerWnd
           Me.GisLegenda = New TatukGIS.NDK.TGIS_ControlLegend
           Me.SaveDlg = New System.Windows.Forms.SaveFileDialog
           Me.CtxMenuBot2 = New System.Windows.Forms.ContextMenu
           Me.CtxMenuAreaLim = New System.Windows.Forms.MenuItem
           Me.CtxMenuAreaLimDesenha = New System.Windows.Forms.MenuItem
           Me.CtxMenuAreaLimEdita = New System.Windows.Forms.MenuItem
           Me.CtxMenuAreaLimApaga = New System.Windows.Forms.MenuItem
           Me.MenuItem2 = New System.Windows.Forms.MenuItem
           Me.CtxMenuAreaLimCaptura = New System.Windows.Forms.MenuItem
           Me.CtxMenuAreaLimLeBco = New System.Windows.Forms.MenuItem
           Me.CtxMenuAreaLimSalva = New System.Windows.Forms.MenuItem
           Me.MenuItem8 = New System.Windows.Forms.MenuItem
           Me.CtxMenuAreaLimDenFor = New System.Windows.Forms.MenuItem
           Me.ctxmnuAreaLimSomatoria = New System.Windows.Forms.MenuItem
           Me.MenuItem1 = New System.Windows.Forms.MenuItem
           Me.CtxMenuDeseleciona = New System.Windows.Forms.MenuItem
           Me.MenuItem3 = New System.Windows.Forms.MenuItem
           Me.CtxMenuCancela = New System.Windows.Forms.MenuItem
           Me.MenuItem4 = New System.Windows.Forms.MenuItem
           Me.ctxMenuZoom = New System.Windows.Forms.MenuItem
           Me.ctxMenuPan = New System.Windows.Forms.MenuItem
           Me.CtxMenuLayers = New System.Windows.Forms.ContextMenu
           Me.ProgBar = New System.Windows.Forms.ProgressBar
           Me.PanelStatbar = New System.Windows.Forms.Panel
           Me.CtxMenuLegenda = New System.Windows.Forms.ContextMenu
           Me.CtxMenuLeBco = New System.Windows.Forms.MenuItem
           Me.CtxMenuImporta = New System.Windows.Forms.MenuItem
           Me.CtxMenuSeleciona = New System.Windows.Forms.MenuItem
           Me.CtxMenuTabela = New System.Windows.Forms.MenuItem
           Me.CtxMenuIncExc = New System.Windows.Forms.MenuItem
           Me.CtxMenuRetira = New System.Windows.Forms.MenuItem
           Me.botZoom0 = New System.Windows.Forms.ToolBarButton
           Me.botZoomArea = New System.Windows.Forms.ToolBarButton
           Me.botLayer = New System.Windows.Forms.ToolBarButton
           CType(Me.Pan0, System.ComponentModel.ISupportInitialize).BeginInit()
           CType(Me.Pan1, System.ComponentModel.ISupportInitialize).BeginInit()
           CType(Me.Pan2, System.ComponentModel.ISupportInitialize).BeginInit()
           CType(Me.Pan3, System.ComponentModel.ISupportInitialize).BeginInit()
           CType(Me.Pan4, System.ComponentModel.ISupportInitialize).BeginInit()
           Me.PanelGis.SuspendLayout()
           Me.GIS.SuspendLayout()
           Me.PanLegMini.SuspendLayout()
           Me.PanelStatbar.SuspendLayout()
           Me.SuspendLayout()
           '
           'MainMenu1
           '
           Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuArquivos, Me.MenuAcquaNet, Me.MenuUsuarios, Me.MenuFerramentas, Me.MenuAjuda})
           '
           'MenuArquivos
           '
           Me.MenuArquivos.Index = 0
           Me.MenuArquivos.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuAcquaNovo, Me.MenuAbreProj, Me.mnuImporta, Me.MenuAcquaSalva, Me.MenuAcquaSalvaComo, Me.MenuLayers, Me.MenuItem9, Me.MenuSalvaProj, Me.MenuEncerra})
           Me.MenuArquivos.Text = "Arquivo"
           '
           'MenuAcquaNovo
           '
           Me.MenuAcquaNovo.Index = 0
           Me.MenuAcquaNovo.Text = "Novo"
           '
           'MenuAbreProj
           '
           Me.MenuAbreProj.Index = 1
           Me.MenuAbreProj.Text = "Abre projeto..."
           '
           'mnuImporta
           '
           Me.mnuImporta.Index = 2
           Me.mnuImporta.Text = "Importar da Versão 2.0"
           '
           'MenuAcquaSalva
           '
           Me.MenuAcquaSalva.Enabled = False
           Me.MenuAcquaSalva.Index = 3
           Me.MenuAcquaSalva.Text = "Salva"
           '
           'MenuAcquaSalvaComo
           '
           Me.MenuAcquaSalvaComo.Enabled = True
           Me.MenuAcquaSalvaComo.Visible = True
           Me.MenuAcquaSalvaComo.Index = 4
           Me.MenuAcquaSalvaComo.Text = "Salva como..."
           '
           'MenuLayers
           '
           Me.MenuLayers.Index = 5
           Me.MenuLayers.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuLayLeBco, Me.MenuLayImporta, Me.MenuLayRetLeg, Me.MenuLayRetBco})
           Me.MenuLayers.Text = "Layers"
           '
           'MenuLayLeBco
           '
           Me.MenuLayLeBco.Index = 0
           Me.MenuLayLeBco.Text = "Lê do Banco..."
           '
           'MenuLayImporta
           '
           Me.MenuLayImporta.Index = 1
           Me.MenuLayImporta.Text = "Importa"
           '
           'MenuLayRetLeg
           '
           Me.MenuLayRetLeg.Index = 2
           Me.MenuLayRetLeg.Text = "Retira da Legenda"
           '
           'MenuLayRetBco
           '
           Me.MenuLayRetBco.Index = 3
           Me.MenuLayRetBco.Text = "Retira do Banco"
           '
           'MenuItem9
           '
           Me.MenuItem9.Index = 6
           Me.MenuItem9.Text = "-"
           '
           'MenuSalvaProj
           '
           Me.MenuSalvaProj.Index = 7
           Me.MenuSalvaProj.Text = "Salva projeto..."
           Me.MenuSalvaProj.Visible = False
           '
           'MenuEncerra
           '
           Me.MenuEncerra.Index = 8
           Me.MenuEncerra.Text = "Encerra"
           '
           'MenuAcquaNet
           '
           Me.MenuAcquaNet.Index = 1
           Me.MenuAcquaNet.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuAcquaArq, Me.MenuAcquaDefGer, Me.MenuAcquaDados, Me.MenuAcquaResul, Me.MenuAcquaResum, Me.MenuAcquaCalc, Me.MenuAcquaAnaComp, Me.MenuAcquaFerramentas, Me.MenuAcquaAjustaLay})
           Me.MenuAcquaNet.Text = "Modelo"
           '
           'MenuAcquaArq
           '
           Me.MenuAcquaArq.Index = 0
           Me.MenuAcquaArq.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuAcquaFecha})
           Me.MenuAcquaArq.Text = "Arquivo da Topologia"
           Me.MenuAcquaArq.Visible = False
           '
           'MenuAcquaFecha
           '
           Me.MenuAcquaFecha.Enabled = False
           Me.MenuAcquaFecha.Index = 0
           Me.MenuAcquaFecha.Text = " Fecha"
           '
           'MenuAcquaDefGer
           '
           Me.MenuAcquaDefGer.Enabled = False
           Me.MenuAcquaDefGer.Index = 1
           Me.MenuAcquaDefGer.Text = "Definições Gerais"
           Me.MenuAcquaDefGer.Visible = False
           '
           'MenuAcquaDados
           '
           Me.MenuAcquaDados.Enabled = False
           Me.MenuAcquaDados.Index = 2
           Me.MenuAcquaDados.Text = "Dados Globais"
           '
           'MenuAcquaResul
           '
           Me.MenuAcquaResul.Enabled = False
           Me.MenuAcquaResul.Index = 3
           Me.MenuAcquaResul.Text = "Resultados"
           '
           'MenuAcquaResum
           '
           Me.MenuAcquaResum.Index = 4
           Me.MenuAcquaResum.Text = "Resumo"
           '
           'MenuAcquaCalc
           '
           Me.MenuAcquaCalc.Enabled = False
           Me.MenuAcquaCalc.Index = 5
           Me.MenuAcquaCalc.Text = "Calcular"
           '
           'MenuAcquaAnaComp
           '
           Me.MenuAcquaAnaComp.Index = 6
           Me.MenuAcquaAnaComp.Text = "Análise/Comparações"
           Me.MenuAcquaAnaComp.Visible = False
           '
           'MenuAcquaFerramentas
           '
           Me.MenuAcquaFerramentas.Index = 7
           Me.MenuAcquaFerramentas.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuAcquaSimbolos})
           Me.MenuAcquaFerramentas.Text = "Ferramentas"
           Me.MenuAcquaFerramentas.Visible = False
           '
           'MenuAcquaSimbolos
           '
           Me.MenuAcquaSimbolos.Index = 0
           Me.MenuAcquaSimbolos.Text = "Símbolos"
           '
           'MenuAcquaAjustaLay
           '
           Me.MenuAcquaAjustaLay.Index = 8
           Me.MenuAcquaAjustaLay.Text = "Ajusta layers da Topologia"
           Me.MenuAcquaAjustaLay.Visible = False
           '
           'MenuUsuarios
           '
           Me.MenuUsuarios.Index = 2
           Me.MenuUsuarios.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuUsuLayAtrib, Me.MenuUsuGrp})
           Me.MenuUsuarios.Text = "Usuários"
           '
           'MenuUsuLayAtrib
           '
           Me.MenuUsuLayAtrib.Index = 0
           Me.MenuUsuLayAtrib.Text = "Layer e atributo"
           '
           'MenuUsuGrp
           '
           Me.MenuUsuGrp.Index = 1
           Me.MenuUsuGrp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuUsuGrpArea, Me.MenuUsuGrpAtrib, Me.MenuUsuGrpLeBco})
           Me.MenuUsuGrp.Text = "Grupos"
           '
           'MenuUsuGrpArea
           '
           Me.MenuUsuGrpArea.Index = 0
           Me.MenuUsuGrpArea.Text = "Criar com área limite"
           '
           'MenuUsuGrpAtrib
           '
           Me.MenuUsuGrpAtrib.Index = 1
           Me.MenuUsuGrpAtrib.Text = "Criar por atributos"
           '
           'MenuUsuGrpLeBco
           '
           Me.MenuUsuGrpLeBco.Index = 2
           Me.MenuUsuGrpLeBco.Text = "Lê do Banco..."
           '
           'MenuFerramentas
           '
           Me.MenuFerramentas.Index = 3
           Me.MenuFerramentas.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuDist, Me.MenuDistAcum, Me.MenuCompr, Me.MenuArea, Me.MenuItem5, Me.MenuAreaLim, Me.MenuItem6, Me.MenuLocaliza, Me.MenuSelecao, Me.MenuCriaLayer, Me.MenuItem11, Me.mnuAreaTrabalho})
           Me.MenuFerramentas.Text = "Ferramentas"
           '
           'MenuDist
           '
           Me.MenuDist.Index = 0
           Me.MenuDist.Text = "Distância"
           '
           'MenuDistAcum
           '
           Me.MenuDistAcum.Index = 1
           Me.MenuDistAcum.Text = "Distância Acumulada"
           '
           'MenuCompr
           '
           Me.MenuCompr.Index = 2
           Me.MenuCompr.Text = "Comprimento (km)"
           '
           'MenuArea
           '
           Me.MenuArea.Index = 3
           Me.MenuArea.Text = "Área (km²)"
           '
           'MenuItem5
           '
           Me.MenuItem5.Index = 4
           Me.MenuItem5.Text = "-"
           '
           'MenuAreaLim
           '
           Me.MenuAreaLim.Index = 5
           Me.MenuAreaLim.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuAreaLimDesenha, Me.MenuAreaLimEdita, Me.MenuAreaLimApaga, Me.MenuItem10, Me.MenuAreaLimCaptura, Me.MenuAreaLimLeBco, Me.MenuAreaLimSalva, Me.MenuItem7, Me.MenuAreaLimDenFor, Me.mnuAreaLimSomatoria})
           Me.MenuAreaLim.Text = "Área Limite"
           '
           'MenuAreaLimDesenha
           '
           Me.MenuAreaLimDesenha.Index = 0
           Me.MenuAreaLimDesenha.Tag = "MenuAreaLimDesenha"
           Me.MenuAreaLimDesenha.Text = "Desenha"
           '
           'MenuAreaLimEdita
           '
           Me.MenuAreaLimEdita.Enabled = False
           Me.MenuAreaLimEdita.Index = 1
           Me.MenuAreaLimEdita.Tag = "MenuAreaLimEdita"
           Me.MenuAreaLimEdita.Text = "Edita"
           '
           'MenuAreaLimApaga
           '
           Me.MenuAreaLimApaga.Enabled = False
           Me.MenuAreaLimApaga.Index = 2
           Me.MenuAreaLimApaga.Tag = "MenuAreaLimApaga"
           Me.MenuAreaLimApaga.Text = "Apaga"
           '
           'MenuItem10
           '
           Me.MenuItem10.Index = 3
           Me.MenuItem10.Text = "-"
           '
           'MenuAreaLimCaptura
           '
           Me.MenuAreaLimCaptura.Index = 4
           Me.MenuAreaLimCaptura.Tag = "MenuAreaLimCaptura"
           Me.MenuAreaLimCaptura.Text = "Captura"
           '
           'MenuAreaLimLeBco
           '
           Me.MenuAreaLimLeBco.Index = 5
           Me.MenuAreaLimLeBco.Tag = "MenuAreaLimLeBco"
           Me.MenuAreaLimLeBco.Text = "Lê do Banco..."
           '
           'MenuAreaLimSalva
           '
           Me.MenuAreaLimSalva.Enabled = False
           Me.MenuAreaLimSalva.Index = 6
           Me.MenuAreaLimSalva.Tag = "MenuAreaLimSalva"
           Me.MenuAreaLimSalva.Text = "Salva..."
           '
           'MenuItem7
           '
           Me.MenuItem7.Index = 7
           Me.MenuItem7.Text = "-"
           '
           'MenuAreaLimDenFor
           '
           Me.MenuAreaLimDenFor.Enabled = False
           Me.MenuAreaLimDenFor.Index = 8
           Me.MenuAreaLimDenFor.Tag = "MenuAreaLimDenFor"
           Me.MenuAreaLimDenFor.Text = "Dentro/Fora"
           '
           'mnuAreaLimSomatoria
           '
           Me.mnuAreaLimSomatoria.Enabled = False
           Me.mnuAreaLimSomatoria.Index = 9
           Me.mnuAreaLimSomatoria.Tag = "mnuAreaLimSomatoria"
           Me.mnuAreaLimSomatoria.Text = "Somatória"
           '
           'MenuItem6
           '
           Me.MenuItem6.Index = 6
           Me.MenuItem6.Text = "-"
           '
           'MenuLocaliza
           '
           Me.MenuLocaliza.Index = 7
           Me.MenuLocaliza.Text = "Localiza Elemento"
           '
           'MenuSelecao
           '
           Me.MenuSelecao.Index = 8
           Me.MenuSelecao.Text = "Seleção por Atributos"
           '
           'MenuCriaLayer
           '
           Me.MenuCriaLayer.Index = 9
           Me.MenuCriaLayer.Text = "Cria Layer com Selecionados"
           '
           'MenuItem11
           '
           Me.MenuItem11.Index = 10
           Me.MenuItem11.Text = "-"
           '
           'mnuAreaTrabalho
           '
           Me.mnuAreaTrabalho.Index = 11
           Me.mnuAreaTrabalho.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAreaTrabalhoAumenta, Me.mnuAreaTrabalhoDiminui, Me.mnuAreaTrabalhoAjusta})
           Me.mnuAreaTrabalho.Text = "Área de Trabalho"
           '
           'mnuAreaTrabalhoAumenta
           '
           Me.mnuAreaTrabalhoAumenta.Index = 0
           Me.mnuAreaTrabalhoAumenta.Text = "Aumenta"
           '
           'mnuAreaTrabalhoDiminui
           '
           Me.mnuAreaTrabalhoDiminui.Index = 1
           Me.mnuAreaTrabalhoDiminui.Text = "Diminui"
           '
           'mnuAreaTrabalhoAjusta
           '
           Me.mnuAreaTrabalhoAjusta.Index = 2
           Me.mnuAreaTrabalhoAjusta.Text = "Ajusta à Rede"
           '
           'MenuAjuda
           '
           Me.MenuAjuda.Index = 4
           Me.MenuAjuda.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuAjudaSobre, Me.MenuSobreManual})
           Me.MenuAjuda.Text = "Ajuda"
           '
           'MenuAjudaSobre
           '
           Me.MenuAjudaSobre.Index = 0
           Me.MenuAjudaSobre.Text = "Sobre o Modelo"
           '
           'MenuSobreManual
           '
           Me.MenuSobreManual.Index = 1
           Me.MenuSobreManual.Text = "Manual de Utilização"
           '
           'StatBar
           '
           Me.StatBar.Dock = System.Windows.Forms.DockStyle.Left
           Me.StatBar.Location = New System.Drawing.Point(0, 0)
           Me.StatBar.Name = "StatBar"
           Me.StatBar.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.Pan0, Me.Pan1, Me.Pan2, Me.Pan3, Me.Pan4})
           Me.StatBar.ShowPanels = True
           Me.StatBar.Size = New System.Drawing.Size(724, 20)
           Me.StatBar.SizingGrip = False
           Me.StatBar.TabIndex = 2
           '
           'Pan0
           '
           Me.Pan0.Name = "Pan0"
           Me.Pan0.Width = 110
           '
           'Pan1
           '
           Me.Pan1.Name = "Pan1"
           Me.Pan1.Width = 120
           '
           'Pan2
           '
           Me.Pan2.Name = "Pan2"
           Me.Pan2.Width = 120
           '
           'Pan3
           '
           Me.Pan3.Name = "Pan3"
           Me.Pan3.Width = 120
           '
           'Pan4
           '
           Me.Pan4.Name = "Pan4"
           Me.Pan4.Width = 250
           '
           'ImgListGrafGrid
           '
           Me.ImgListGrafGrid.ImageStream = CType(resources.GetObject("ImgListGrafGrid.ImageStream"), System.Windows.Forms.ImageListStreamer)
           Me.ImgListGrafGrid.TransparentColor = System.Drawing.Color.Transparent
           Me.ImgListGrafGrid.Images.SetKeyName(0, "")
           Me.ImgListGrafGrid.Images.SetKeyName(1, "")
           Me.ImgListGrafGrid.Images.SetKeyName(2, "")
           Me.ImgListGrafGrid.Images.SetKeyName(3, "")
           '
           'TBar
           '
           Me.TBar.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
           Me.TBar.AutoSize = False
           Me.TBar.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.BtnAbreProj, Me.BtnSalvaProj, Me.BtnSep1, Me.BtnPointer, Me.BtnPan, Me.BtnZoom, Me.botZoom0, Me.botZoomArea, Me.botLayer, Me.BtnFoto, Me.BtnSep2, Me.botNode, Me.botRes, Me.botDem, Me.botLink, Me.botDelete, Me.botMove, Me.botSep, Me.BtnRede, Me.BtnDG, Me.BtnDadGlob, Me.BtnEp, Me.BtnResul, Me.BtnRun, Me.BtnModelos, Me.botSimulaQual, Me.botResumo})
           Me.TBar.ButtonSize = New System.Drawing.Size(48, 48)
           Me.TBar.CausesValidation = False
           Me.TBar.DropDownArrows = True
           Me.TBar.ImageList = Me.ImgListTbar
           Me.TBar.Location = New System.Drawing.Point(0, 0)
           Me.TBar.Name = "TBar"
           Me.TBar.ShowToolTips = True
           Me.TBar.Size = New System.Drawing.Size(1014, 50)
           Me.TBar.TabIndex = 6
           '
           'BtnAbreProj
           '
           Me.BtnAbreProj.ImageIndex = 3
           Me.BtnAbreProj.Name = "BtnAbreProj"
           Me.BtnAbreProj.ToolTipText = "Abre projeto"
           '
           'BtnSalvaProj
           '
           Me.BtnSalvaProj.ImageIndex = 0
           Me.BtnSalvaProj.Name = "BtnSalvaProj"
           Me.BtnSalvaProj.ToolTipText = "Salva projeto"
           '
           'BtnSep1
           '
           Me.BtnSep1.Name = "BtnSep1"
           Me.BtnSep1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
           '
           'BtnPointer
           '
           Me.BtnPointer.DropDownMenu = Me.CtxMenuPointer
           Me.BtnPointer.ImageIndex = 13
           Me.BtnPointer.Name = "BtnPointer"
           Me.BtnPointer.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
           Me.BtnPointer.ToolTipText = "Fornece informações ou seleciona componentes"
           '
           'CtxMenuPointer
           '
           Me.CtxMenuPointer.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.CtxMenuPointerSelecao, Me.CtxMenuPointerInfo})
           '
           'CtxMenuPointerSelecao
           '
           Me.CtxMenuPointerSelecao.Index = 0
           Me.CtxMenuPointerSelecao.Text = "Seleção"
           '
           'CtxMenuPointerInfo
           '
           Me.CtxMenuPointerInfo.Index = 1
           Me.CtxMenuPointerInfo.Text = "Informação"
           '
           'BtnPan
           '
           Me.BtnPan.ImageIndex = 4
           Me.BtnPan.Name = "BtnPan"
           Me.BtnPan.ToolTipText = "Desloca o conteúdo da tela"
           '
           'BtnZoom
           '
           Me.BtnZoom.DropDownMenu = Me.CtxMenuBarZoom
           Me.BtnZoom.ImageIndex = 7
           Me.BtnZoom.Name = "BtnZoom"
           Me.BtnZoom.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
           Me.BtnZoom.ToolTipText = "Ferramentas de Zoom"
           '
           'CtxMenuBarZoom
           '
           Me.CtxMenuBarZoom.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.CtxMenuAjustar, Me.CtxMenuZoomArea, Me.CtxMenuZoomArraste, Me.CtxMenuZoomAnterior})
           '
           'CtxMenuAjustar
           '
           Me.CtxMenuAjustar.Index = 0
           Me.CtxMenuAjustar.Text = "Ajustar à janela"
           '
           'CtxMenuZoomArea
           '
           Me.CtxMenuZoomArea.Index = 1
           Me.CtxMenuZoomArea.Text = "Zoom Área"
           '
           'CtxMenuZoomArraste
           '
           Me.CtxMenuZoomArraste.Index = 2
           Me.CtxMenuZoomArraste.Text = "Zoom Arraste"
           '
           'CtxMenuZoomAnterior
           '
           Me.CtxMenuZoomAnterior.Index = 3
           Me.CtxMenuZoomAnterior.Text = "Zoom Anterior"
           '
           'BtnFoto
           '
           Me.BtnFoto.ImageIndex = 36
           Me.BtnFoto.Name = "BtnFoto"
           Me.BtnFoto.ToolTipText = "Copia a imagem"
           '
           'BtnSep2
           '
           Me.BtnSep2.Name = "BtnSep2"
           Me.BtnSep2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
           '
           'botNode
           '
           Me.botNode.ImageIndex = 15
           Me.botNode.Name = "botNode"
           Me.botNode.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
           '
           'botRes
           '
           Me.botRes.ImageIndex = 23
           Me.botRes.Name = "botRes"
           Me.botRes.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
           '
           'botDem
           '
           Me.botDem.ImageIndex = 38
           Me.botDem.Name = "botDem"
           Me.botDem.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
           '
           'botLink
           '
           Me.botLink.ImageIndex = 18
           Me.botLink.Name = "botLink"
           Me.botLink.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
           '
           'botDelete
           '
           Me.botDelete.ImageIndex = 24
           Me.botDelete.Name = "botDelete"
           Me.botDelete.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
           '
           'botMove
           '
           Me.botMove.ImageIndex = 25
           Me.botMove.Name = "botMove"
           Me.botMove.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
           '
           'botSep
           '
           Me.botSep.Name = "botSep"
           Me.botSep.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
           '
           'BtnRede
           '
           Me.BtnRede.ImageIndex = 29
           Me.BtnRede.Name = "BtnRede"
           Me.BtnRede.ToolTipText = "Traçado da Topologia"
           Me.BtnRede.Visible = False
           '
           'BtnDG
           '
           Me.BtnDG.ImageIndex = 14
           Me.BtnDG.Name = "BtnDG"
           Me.BtnDG.ToolTipText = "Definições Gerais"
           '
           'BtnDadGlob
           '
           Me.BtnDadGlob.ImageIndex = 19
           Me.BtnDadGlob.Name = "BtnDadGlob"
           Me.BtnDadGlob.ToolTipText = "Dados Globais"
           '
           'BtnEp
           '
           Me.BtnEp.ImageIndex = 28
           Me.BtnEp.Name = "BtnEp"
           Me.BtnEp.ToolTipText = "Ordem de Prioridades/Benefícios"
           Me.BtnEp.Visible = False
           '
           'BtnResul
           '
           Me.BtnResul.ImageIndex = 21
           Me.BtnResul.Name = "BtnResul"
           Me.BtnResul.ToolTipText = "Resultados"
           '
           'BtnRun
           '
           Me.BtnRun.ImageIndex = 26
           Me.BtnRun.Name = "BtnRun"
           Me.BtnRun.ToolTipText = "Calcular"
           '
           'BtnModelos
           '
           Me.BtnModelos.ImageIndex = 23
           Me.BtnModelos.Name = "BtnModelos"
           Me.BtnModelos.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
           Me.BtnModelos.ToolTipText = "Modelos"
           Me.BtnModelos.Visible = False
           '
           'botSimulaQual
           '
           Me.botSimulaQual.ImageIndex = 27
           Me.botSimulaQual.Name = "botSimulaQual"
           Me.botSimulaQual.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
           Me.botSimulaQual.ToolTipText = "Sim. Qual."
           '
           'botResumo
           '
           Me.botResumo.ImageIndex = 37
           Me.botResumo.Name = "botResumo"
           '
           'ImgListTbar
           '
           Me.ImgListTbar.ImageStream = CType(resources.GetObject("ImgListTbar.ImageStream"), System.Windows.Forms.ImageListStreamer)
           Me.ImgListTbar.TransparentColor = System.Drawing.Color.Transparent
           Me.ImgListTbar.Images.SetKeyName(0, "")
           Me.ImgListTbar.Images.SetKeyName(1, "")
           Me.ImgListTbar.Images.SetKeyName(2, "")
           Me.ImgListTbar.Images.SetKeyName(3, "")
           Me.ImgListTbar.Images.SetKeyName(4, "")
           Me.ImgListTbar.Images.SetKeyName(5, "")
           Me.ImgListTbar.Images.SetKeyName(6, "")
           Me.ImgListTbar.Images.SetKeyName(7, "")
           Me.ImgListTbar.Images.SetKeyName(8, "")
           Me.ImgListTbar.Images.SetKeyName(9, "")
           Me.ImgListTbar.Images.SetKeyName(10, "")
           Me.ImgListTbar.Images.SetKeyName(11, "")
           Me.ImgListTbar.Images.SetKeyName(12, "")
           Me.ImgListTbar.Images.SetKeyName(13, "")
           Me.ImgListTbar.Images.SetKeyName(14, "")
           Me.ImgListTbar.Images.SetKeyName(15, "")
           Me.ImgListTbar.Images.SetKeyName(16, "")
           Me.ImgListTbar.Images.SetKeyName(17, "")
           Me.ImgListTbar.Images.SetKeyName(18, "")
           Me.ImgListTbar.Images.SetKeyName(19, "")
           Me.ImgListTbar.Images.SetKeyName(20, "")
           Me.ImgListTbar.Images.SetKeyName(21, "")
           Me.ImgListTbar.Images.SetKeyName(22, "")
           Me.ImgListTbar.Images.SetKeyName(23, "")
           Me.ImgListTbar.Images.SetKeyName(24, "")
           Me.ImgListTbar.Images.SetKeyName(25, "")
           Me.ImgListTbar.Images.SetKeyName(26, "")
           Me.ImgListTbar.Images.SetKeyName(27, "")
           Me.ImgListTbar.Images.SetKeyName(28, "")
           Me.ImgListTbar.Images.SetKeyName(29, "")
           Me.ImgListTbar.Images.SetKeyName(30, "")
           Me.ImgListTbar.Images.SetKeyName(31, "")
           Me.ImgListTbar.Images.SetKeyName(32, "")
           Me.ImgListTbar.Images.SetKeyName(33, "")
           Me.ImgListTbar.Images.SetKeyName(34, "")
           Me.ImgListTbar.Images.SetKeyName(35, "")
           Me.ImgListTbar.Images.SetKeyName(36, "")
           Me.ImgListTbar.Images.SetKeyName(37, "summary_icon.jpg")
           Me.ImgListTbar.Images.SetKeyName(38, "TlbDem.gif")
           Me.ImgListTbar.Images.SetKeyName(39, "botLayer.png")
           '
           'Split1
           '
           Me.Split1.Location = New System.Drawing.Point(200, 0)
           Me.Split1.Name = "Split1"
           Me.Split1.Size = New System.Drawing.Size(4, 354)
           Me.Split1.TabIndex = 3
           Me.Split1.TabStop = False
           '
           'PanelGis
           '
           Me.PanelGis.Controls.Add(Me.GIS)
           Me.PanelGis.Controls.Add(Me.Split1)
           Me.PanelGis.Controls.Add(Me.PanLegMini)
           Me.PanelGis.Dock = System.Windows.Forms.DockStyle.Left
           Me.PanelGis.Location = New System.Drawing.Point(0, 50)
           Me.PanelGis.Name = "PanelGis"
           Me.PanelGis.Size = New System.Drawing.Size(920, 354)
           Me.PanelGis.TabIndex = 7
           '
           'GIS
           '
           Me.GIS.BackColor = System.Drawing.SystemColors.Window
           Me.GIS.BigExtentMargin = -10
           Me.GIS.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
           Me.GIS.CodePage = 0
           Me.GIS.Controls.Add(Me.GisScale)
           Me.GIS.Copyright = "TatukGIS Developer Kernel. $Version: DK 8.12.0 $ $Copyright   (c)1997-2000 TATUK," & _
               " (c)2000-2008 TatukGIS Inc. ALL RIGHTS RESERVED. $"
           Me.GIS.Cursor = System.Windows.Forms.Cursors.Default
           Me.GIS.CursorForDrag = System.Windows.Forms.Cursors.Default
           Me.GIS.CursorForEdit = System.Windows.Forms.Cursors.Default
           Me.GIS.CursorForSelect = System.Windows.Forms.Cursors.Default
           Me.GIS.CursorForUserDefined = System.Windows.Forms.Cursors.Default
           Me.GIS.CursorForZoom = System.Windows.Forms.Cursors.Default
           Me.GIS.CursorForZoomEx = System.Windows.Forms.Cursors.Default
           Me.GIS.Device = CType(1, TatukGIS.NDK.TGIS_Device)
           Me.GIS.Dock = System.Windows.Forms.DockStyle.Fill
           Me.GIS.FullPaint = True
           Me.GIS.Location = New System.Drawing.Point(204, 0)
           Me.GIS.MinZoomSize = -5
           Me.GIS.Mode = CType(0, TatukGIS.NDK.TGIS_ViewerMode)
           Me.GIS.Name = "GIS"
           Me.GIS.OutCodePage = 0
           Me.GIS.PrinterModeForceBitmap = False
           Me.GIS.PrinterTileSize = 512
           Me.GIS.PrintFooter = Nothing
           Me.GIS.PrintFooterFont = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
           Me.GIS.PrintFooterFontColor = System.Drawing.SystemColors.WindowText
           Me.GIS.PrintSubtitle = Nothing
           Me.GIS.PrintSubtitleFont = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
           Me.GIS.PrintSubtitleFontColor = System.Drawing.SystemColors.WindowText
           Me.GIS.PrintTitle = Nothing
           Me.GIS.PrintTitleFont = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
           Me.GIS.PrintTitleFontColor = System.Drawing.SystemColors.WindowText
           Me.GIS.Projection = Nothing
           Me.GIS.RotationAngle = 0
           Me.GIS.ScaleAsFloat = 1
           Me.GIS.ScaleAsText = "1:1"
           Me.GIS.ScrollBars = System.Windows.Forms.ScrollBars.Both
           Me.GIS.SelectionColor = System.Drawing.Color.White
           Me.GIS.SelectionPattern = CType(resources.GetObject("GIS.SelectionPattern"), System.Drawing.Bitmap)
           Me.GIS.SelectionTransparency = CType(100, Short)
           Me.GIS.SelectionWidth = CType(100, Short)
           Me.GIS.Size = New System.Drawing.Size(716, 354)
           Me.GIS.TabIndex = 15
           Me.GIS.ViewportOffset = New System.Drawing.Point(0, 0)
           Me.GIS.ZoomEx = 15.047123889803848
           '
           'GisScale
           '
           Me.GisScale.BackColor = System.Drawing.Color.White
           Me.GisScale.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
           Me.GisScale.DividerColor1 = System.Drawing.Color.Black
           Me.GisScale.DividerColor2 = System.Drawing.Color.White
           Me.GisScale.Dividers = 5
           Me.GisScale.GIS_Viewer = Nothing
           Me.GisScale.Location = New System.Drawing.Point(4, 299)
           Me.GisScale.Name = "GisScale"
           Me.GisScale.Size = New System.Drawing.Size(130, 30)
           Me.GisScale.TabIndex = 16
           Me.GisScale.UnitsTxt = Nothing
           Me.GisScale.UnitsType = CType(2, TatukGIS.NDK.TGIS_UnitsType)
           '
           'PanLegMini
           '
           Me.PanLegMini.Controls.Add(Me.SplitLegMini)
           Me.PanLegMini.Controls.Add(Me.GisM)
           Me.PanLegMini.Controls.Add(Me.GisLegenda)
           Me.PanLegMini.Dock = System.Windows.Forms.DockStyle.Left
           Me.PanLegMini.Location = New System.Drawing.Point(0, 0)
           Me.PanLegMini.Name = "PanLegMini"
           Me.PanLegMini.Size = New System.Drawing.Size(200, 354)
           Me.PanLegMini.TabIndex = 11
           '
           'SplitLegMini
           '
           Me.SplitLegMini.Dock = System.Windows.Forms.DockStyle.Bottom
           Me.SplitLegMini.Location = New System.Drawing.Point(0, 193)
           Me.SplitLegMini.Name = "SplitLegMini"
           Me.SplitLegMini.Size = New System.Drawing.Size(200, 4)
           Me.SplitLegMini.TabIndex = 16
           Me.SplitLegMini.TabStop = False
           '
           'GisM
           '
           Me.GisM.BackColor = System.Drawing.SystemColors.Window
           Me.GisM.BigExtentMargin = -10
           Me.GisM.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
           Me.GisM.CodePage = 0
           Me.GisM.Copyright = "TatukGIS Developer Kernel. $Version: DK 8.12.0 $ $Copyright   (c)1997-2000 TATUK," & _
               " (c)2000-2008 TatukGIS Inc. ALL RIGHTS RESERVED. $"
           Me.GisM.Cursor = System.Windows.Forms.Cursors.Default
           Me.GisM.CursorForDrag = System.Windows.Forms.Cursors.Default
           Me.GisM.CursorForEdit = System.Windows.Forms.Cursors.Default
           Me.GisM.CursorForSelect = System.Windows.Forms.Cursors.Default
           Me.GisM.CursorForUserDefined = System.Windows.Forms.Cursors.Default
           Me.GisM.CursorForZoom = System.Windows.Forms.Cursors.Default
           Me.GisM.CursorForZoomEx = System.Windows.Forms.Cursors.Default
           Me.GisM.Device = CType(1, TatukGIS.NDK.TGIS_Device)
           Me.GisM.Dock = System.Windows.Forms.DockStyle.Bottom
           Me.GisM.FullPaint = True
           Me.GisM.Location = New System.Drawing.Point(0, 197)
           Me.GisM.MinZoomSize = -5
           Me.GisM.Mode = CType(0, TatukGIS.NDK.TGIS_ViewerMode)
           Me.GisM.Name = "GisM"
           Me.GisM.OutCodePage = 0
           Me.GisM.PrinterModeForceBitmap = False
           Me.GisM.PrinterTileSize = 512
           Me.GisM.PrintFooter = Nothing
           Me.GisM.PrintFooterFont = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
           Me.GisM.PrintFooterFontColor = System.Drawing.SystemColors.WindowText
           Me.GisM.PrintSubtitle = Nothing
           Me.GisM.PrintSubtitleFont = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
           Me.GisM.PrintSubtitleFontColor = System.Drawing.SystemColors.WindowText
           Me.GisM.PrintTitle = Nothing
           Me.GisM.PrintTitleFont = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
           Me.GisM.PrintTitleFontColor = System.Drawing.SystemColors.WindowText
           Me.GisM.Projection = Nothing
           Me.GisM.RotationAngle = 0
           Me.GisM.ScaleAsFloat = 1
           Me.GisM.ScaleAsText = "1:1"
           Me.GisM.SelectionColor = System.Drawing.Color.White
           Me.GisM.SelectionPattern = CType(resources.GetObject("GisM.SelectionPattern"), System.Drawing.Bitmap)
           Me.GisM.SelectionTransparency = CType(100, Short)
           Me.GisM.SelectionWidth = CType(100, Short)
           Me.GisM.Size = New System.Drawing.Size(200, 157)
           Me.GisM.TabIndex = 0
           Me.GisM.ViewportOffset = New System.Drawing.Point(0, 0)
           Me.GisM.ZoomEx = 15.047123889803848
           '
           'GisLegenda
           '
           Me.GisLegenda.ColorSelected = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(255, Byte), Integer))
           Me.GisLegenda.Dock = System.Windows.Forms.DockStyle.Fill
           Me.GisLegenda.FontSubtitle = New System.Drawing.Font("Arial", 7.0!)
           Me.GisLegenda.FontSubtitleColor = System.Drawing.SystemColors.WindowText
           Me.GisLegenda.FontTitle = New System.Drawing.Font("Arial", 8.0!)
           Me.GisLegenda.FontTitleColor = System.Drawing.SystemColors.WindowText
           Me.GisLegenda.GIS_Layer = Nothing
           Me.GisLegenda.GIS_Viewer = Nothing
           Me.GisLegenda.Location = New System.Drawing.Point(0, 0)
           Me.GisLegenda.Name = "GisLegenda"
           Me.GisLegenda.Options = CType(31, TatukGIS.NDK.TGIS_ControlLegendOptions)
           Me.GisLegenda.ReverseOrder = True
           Me.GisLegenda.Size = New System.Drawing.Size(200, 354)
           Me.GisLegenda.Spacing = 3
           Me.GisLegenda.TabIndex = 2
           Me.GisLegenda.TabStop = True
           '
           'CtxMenuBot2
           '
           Me.CtxMenuBot2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.CtxMenuAreaLim, Me.MenuItem1, Me.CtxMenuDeseleciona, Me.MenuItem3, Me.CtxMenuCancela, Me.MenuItem4, Me.ctxMenuZoom, Me.ctxMenuPan})
           '
           'CtxMenuAreaLim
           '
           Me.CtxMenuAreaLim.Index = 0
           Me.CtxMenuAreaLim.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.CtxMenuAreaLimDesenha, Me.CtxMenuAreaLimEdita, Me.CtxMenuAreaLimApaga, Me.MenuItem2, Me.CtxMenuAreaLimCaptura, Me.CtxMenuAreaLimLeBco, Me.CtxMenuAreaLimSalva, Me.MenuItem8, Me.CtxMenuAreaLimDenFor, Me.ctxmnuAreaLimSomatoria})
           Me.CtxMenuAreaLim.Text = "Área Limite"
           '
           'CtxMenuAreaLimDesenha
           '
           Me.CtxMenuAreaLimDesenha.Index = 0
           Me.CtxMenuAreaLimDesenha.Tag = "CtxMenuAreaLimDesenha"
           Me.CtxMenuAreaLimDesenha.Text = "Desenha"
           '
           'CtxMenuAreaLimEdita
           '
           Me.CtxMenuAreaLimEdita.Enabled = False
           Me.CtxMenuAreaLimEdita.Index = 1
           Me.CtxMenuAreaLimEdita.Tag = "CtxMenuAreaLimEdita"
           Me.CtxMenuAreaLimEdita.Text = "Edita"
           '
           'CtxMenuAreaLimApaga
           '
           Me.CtxMenuAreaLimApaga.Enabled = False
           Me.CtxMenuAreaLimApaga.Index = 2
           Me.CtxMenuAreaLimApaga.Tag = "CtxMenuAreaLimApaga"
           Me.CtxMenuAreaLimApaga.Text = "Apaga"
           '
           'MenuItem2
           '
           Me.MenuItem2.Index = 3
           Me.MenuItem2.Text = "-"
           '
           'CtxMenuAreaLimCaptura
           '
           Me.CtxMenuAreaLimCaptura.Index = 4
           Me.CtxMenuAreaLimCaptura.Tag = "CtxMenuAreaLimCaptura"
           Me.CtxMenuAreaLimCaptura.Text = "Captura"
           '
           'CtxMenuAreaLimLeBco
           '
           Me.CtxMenuAreaLimLeBco.Index = 5
           Me.CtxMenuAreaLimLeBco.Tag = "CtxMenuAreaLimLeBco"
           Me.CtxMenuAreaLimLeBco.Text = "Lê do Banco..."
           '
           'CtxMenuAreaLimSalva
           '
           Me.CtxMenuAreaLimSalva.Enabled = False
           Me.CtxMenuAreaLimSalva.Index = 6
           Me.CtxMenuAreaLimSalva.Tag = "CtxMenuAreaLimSalva"
           Me.CtxMenuAreaLimSalva.Text = "Salva..."
           '
           'MenuItem8
           '
           Me.MenuItem8.Index = 7
           Me.MenuItem8.Text = "-"
           '
           'CtxMenuAreaLimDenFor
           '
           Me.CtxMenuAreaLimDenFor.Enabled = False
           Me.CtxMenuAreaLimDenFor.Index = 8
           Me.CtxMenuAreaLimDenFor.Tag = "CtxMenuAreaLimDenFor"
           Me.CtxMenuAreaLimDenFor.Text = "Dentro/Fora"
           '
           'ctxmnuAreaLimSomatoria
           '
           Me.ctxmnuAreaLimSomatoria.Enabled = False
           Me.ctxmnuAreaLimSomatoria.Index = 9
           Me.ctxmnuAreaLimSomatoria.Tag = "ctxmnuAreaLimSomatoria"
           Me.ctxmnuAreaLimSomatoria.Text = "Somatória"
           '
           'MenuItem1
           '
           Me.MenuItem1.Index = 1
           Me.MenuItem1.Text = "-"
           '
           'CtxMenuDeseleciona
           '
           Me.CtxMenuDeseleciona.Index = 2
           Me.CtxMenuDeseleciona.Tag = "CtxMenuDeseleciona"
           Me.CtxMenuDeseleciona.Text = "Deseleciona"
           '
           'MenuItem3
           '
           Me.MenuItem3.Index = 3
           Me.MenuItem3.Text = "-"
           '
           'CtxMenuCancela
           '
           Me.CtxMenuCancela.Index = 4
           Me.CtxMenuCancela.Tag = "CtxMenuCancela"
           Me.CtxMenuCancela.Text = "Encerra traçado "
           '
           'MenuItem4
           '
           Me.MenuItem4.Index = 5
           Me.MenuItem4.Text = "-"
           '
           'ctxMenuZoom
           '
           Me.ctxMenuZoom.Index = 6
           Me.ctxMenuZoom.Tag = "ctxMenuZoom"
           Me.ctxMenuZoom.Text = "Zoom"
           '
           'ctxMenuPan
           '
           Me.ctxMenuPan.Index = 7
           Me.ctxMenuPan.Tag = "ctxMenuPan"
           Me.ctxMenuPan.Text = "Pan"
           '
           'ProgBar
           '
           Me.ProgBar.Dock = System.Windows.Forms.DockStyle.Fill
           Me.ProgBar.Location = New System.Drawing.Point(724, 0)
           Me.ProgBar.Name = "ProgBar"
           Me.ProgBar.Size = New System.Drawing.Size(290, 20)
           Me.ProgBar.TabIndex = 8
           Me.ProgBar.Value = 50
           '
           'PanelStatbar
           '
           Me.PanelStatbar.Controls.Add(Me.ProgBar)
           Me.PanelStatbar.Controls.Add(Me.StatBar)
           Me.PanelStatbar.Dock = System.Windows.Forms.DockStyle.Bottom
           Me.PanelStatbar.Location = New System.Drawing.Point(0, 404)
           Me.PanelStatbar.Name = "PanelStatbar"
           Me.PanelStatbar.Size = New System.Drawing.Size(1014, 20)
           Me.PanelStatbar.TabIndex = 9
           '
           'CtxMenuLegenda
           '
           Me.CtxMenuLegenda.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.CtxMenuLeBco, Me.CtxMenuImporta, Me.CtxMenuSeleciona})
           '
           'CtxMenuLeBco
           '
           Me.CtxMenuLeBco.Index = 0
           Me.CtxMenuLeBco.Text = "Lê do Banco"
           '
           'CtxMenuImporta
           '
           Me.CtxMenuImporta.Index = 1
           Me.CtxMenuImporta.Text = "Importa"
           '
           'CtxMenuSeleciona
           '
           Me.CtxMenuSeleciona.Enabled = False
           Me.CtxMenuSeleciona.Index = 2
           Me.CtxMenuSeleciona.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.CtxMenuTabela, Me.CtxMenuIncExc, Me.CtxMenuRetira})
           Me.CtxMenuSeleciona.Text = "Seleciona um Layer"
           '
           'CtxMenuTabela
           '
           Me.CtxMenuTabela.Index = 0
           Me.CtxMenuTabela.Text = "Tabela de Atributos"
           '
           'CtxMenuIncExc
           '
           Me.CtxMenuIncExc.Index = 1
           Me.CtxMenuIncExc.Text = "Inclui/Exclui Mini-Mapa"
           '
           'CtxMenuRetira
           '
           Me.CtxMenuRetira.Index = 2
           Me.CtxMenuRetira.Text = "Retira da Legenda"
           '
           'botZoom0
           '
           Me.botZoom0.ImageIndex = 10
           Me.botZoom0.Name = "botZoom0"
           '
           'botZoomArea
           '
           Me.botZoomArea.ImageIndex = 7
           Me.botZoomArea.Name = "botZoomArea"
           '
           'botLayer
           '
           Me.botLayer.ImageIndex = 39
           Me.botLayer.Name = "botLayer"
           '
           'frmPrincipal
           '
           Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
           Me.ClientSize = New System.Drawing.Size(1014, 424)
           Me.Controls.Add(Me.PanelGis)
           Me.Controls.Add(Me.TBar)
           Me.Controls.Add(Me.PanelStatbar)
           Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
           Me.Menu = Me.MainMenu1
           Me.Name = "frmPrincipal"
           Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
           CType(Me.Pan0, System.ComponentModel.ISupportInitialize).EndInit()
           CType(Me.Pan1, System.ComponentModel.ISupportInitialize).EndInit()
           CType(Me.Pan2, System.ComponentModel.ISupportInitialize).EndInit()
           CType(Me.Pan3, System.ComponentModel.ISupportInitialize).EndInit()
           CType(Me.Pan4, System.ComponentModel.ISupportInitialize).EndInit()
           Me.PanelGis.ResumeLayout(False)
           Me.GIS.ResumeLayout(False)
           Me.PanLegMini.ResumeLayout(False)
           Me.PanelStatbar.ResumeLayout(False)
           Me.ResumeLayout(False)

       End Sub

#End Region

End Class

#End Region
