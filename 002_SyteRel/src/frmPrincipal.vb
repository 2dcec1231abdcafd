' Declares the main window's controls and the GIS working state shared by the rest of the partial
' frmPrincipal class. Construction runs the field initializers first. InitializeComponent then
' builds the designer controls, and only after that is the progress bar reset. The WithEvents
' fields let any Handles clause in the class attach to the menus, toolbar buttons and TatukGIS
' viewer, legend and scale controls as soon as each field is assigned. The private flags, shapes
' and layer fields keep their values between event handlers for the life of the form, and Dispose
' releases the designer component container when the form is disposed.
Imports System.Reflection

Imports TatukGIS.NDK

Imports System.Data.OleDb

Imports PelsaVex.Uteis
Imports PelsaVex.FTP

Imports SyteRel.BaseGis_MdVariaveis
Imports SyteRel.MultiDatas

Imports Updater

Partial Public Class frmPrincipal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' In Visual Basic, field initializers run right after MyBase.New and before the rest of this
    ''' body. These include ArrayShapes, zp, GisUtils, gisAux and the flags with explicit values. So
    ''' those objects already exist while InitializeComponent runs.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' This line must follow InitializeComponent, because ProgBar is Nothing until then and the
        ' assignment would throw NullReferenceException. Zero must also lie within the bar's
        ' Minimum to Maximum range, or the setter throws ArgumentOutOfRangeException.
        ProgBar.Value = 0
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only when Dispose is called explicitly. On the finalizer path it is
        ' False, and managed objects such as the component container must not be touched there
        ' because they may already have been finalized.
        If disposing Then
            ' components stays Nothing when the designer never created a container. The check
            ' prevents a NullReferenceException in that case.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' This call runs on both the explicit and the finalizer path, so the base Form always
        ' releases its window handle and child controls. Skipping it would leave them alive.
        MyBase.Dispose(disposing)
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' With WithEvents, assigning one of these fields detaches every Handles-bound handler from the
    ''' old object and attaches it to the new one. Replacing a control at run time therefore keeps
    ''' its handlers, while setting a field to Nothing stops its events without any error.
    ''' </summary>
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents StatBar As System.Windows.Forms.StatusBar
    Friend WithEvents TBar As System.Windows.Forms.ToolBar
    Friend WithEvents ImgListTbar As System.Windows.Forms.ImageList
    Friend WithEvents OpenDlg As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Pan0 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents Pan1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents Pan2 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents Pan3 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents Split1 As System.Windows.Forms.Splitter
    Friend WithEvents PanelGis As System.Windows.Forms.Panel
    Friend WithEvents CtxMenuBarZoom As System.Windows.Forms.ContextMenu
    Friend WithEvents SaveDlg As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ImgListGrafGrid As System.Windows.Forms.ImageList
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents CtxMenuBot2 As System.Windows.Forms.ContextMenu
    Friend WithEvents CtxMenuLayers As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents Pan4 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents ProgBar As System.Windows.Forms.ProgressBar
    Friend WithEvents PanelStatbar As System.Windows.Forms.Panel
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents CtxMenuLegenda As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuArquivos As System.Windows.Forms.MenuItem
    Friend WithEvents MenuLayers As System.Windows.Forms.MenuItem
    Friend WithEvents MenuLayRetLeg As System.Windows.Forms.MenuItem
    Friend WithEvents MenuLayRetBco As System.Windows.Forms.MenuItem
    Friend WithEvents MenuLayLeBco As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSalvaProj As System.Windows.Forms.MenuItem
    Friend WithEvents MenuEncerra As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFerramentas As System.Windows.Forms.MenuItem
    Friend WithEvents MenuDist As System.Windows.Forms.MenuItem
    Friend WithEvents MenuDistAcum As System.Windows.Forms.MenuItem
    Friend WithEvents MenuCompr As System.Windows.Forms.MenuItem
    Friend WithEvents MenuArea As System.Windows.Forms.MenuItem
    Friend WithEvents MenuAreaLim As System.Windows.Forms.MenuItem
    Friend WithEvents MenuAreaLimDesenha As System.Windows.Forms.MenuItem
    Friend WithEvents MenuAreaLimEdita As System.Windows.Forms.MenuItem
    Friend WithEvents MenuAreaLimApaga As System.Windows.Forms.MenuItem
    Friend WithEvents MenuAreaLimCaptura As System.Windows.Forms.MenuItem
    Friend WithEvents MenuAreaLimLeBco As System.Windows.Forms.MenuItem
    Friend WithEvents MenuAreaLimSalva As System.Windows.Forms.MenuItem
    Friend WithEvents MenuAreaLimDenFor As System.Windows.Forms.MenuItem
    Friend WithEvents MenuLocaliza As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSelecao As System.Windows.Forms.MenuItem
    Friend WithEvents MenuCriaLayer As System.Windows.Forms.MenuItem
    Friend WithEvents CtxMenuPointer As System.Windows.Forms.ContextMenu
    Friend WithEvents CtxMenuAjustar As System.Windows.Forms.MenuItem
    Friend WithEvents CtxMenuZoomArea As System.Windows.Forms.MenuItem
    Friend WithEvents CtxMenuZoomArraste As System.Windows.Forms.MenuItem
    Friend WithEvents CtxMenuZoomAnterior As System.Windows.Forms.MenuItem
    Friend WithEvents CtxMenuPointerSelecao As System.Windows.Forms.MenuItem
    Friend WithEvents CtxMenuPointerInfo As System.Windows.Forms.MenuItem
    Friend WithEvents CtxMenuAreaLim As System.Windows.Forms.MenuItem
    Friend WithEvents CtxMenuAreaLimDesenha As System.Windows.Forms.MenuItem
    Friend WithEvents CtxMenuAreaLimEdita As System.Windows.Forms.MenuItem
    Friend WithEvents CtxMenuAreaLimApaga As System.Windows.Forms.MenuItem
    Friend WithEvents CtxMenuAreaLimCaptura As System.Windows.Forms.MenuItem
    Friend WithEvents CtxMenuAreaLimLeBco As System.Windows.Forms.MenuItem
    Friend WithEvents CtxMenuAreaLimSalva As System.Windows.Forms.MenuItem
    Friend WithEvents CtxMenuAreaLimDenFor As System.Windows.Forms.MenuItem
    Friend WithEvents CtxMenuDeseleciona As System.Windows.Forms.MenuItem
    Friend WithEvents CtxMenuCancela As System.Windows.Forms.MenuItem
    Friend WithEvents CtxMenuLeBco As System.Windows.Forms.MenuItem
    Friend WithEvents CtxMenuSeleciona As System.Windows.Forms.MenuItem
    Friend WithEvents CtxMenuTabela As System.Windows.Forms.MenuItem
    Friend WithEvents CtxMenuIncExc As System.Windows.Forms.MenuItem
    Friend WithEvents CtxMenuRetira As System.Windows.Forms.MenuItem
    Friend WithEvents MenuAcquaNet As System.Windows.Forms.MenuItem
    Friend WithEvents MenuAcquaArq As System.Windows.Forms.MenuItem
    Friend WithEvents MenuAcquaNovo As System.Windows.Forms.MenuItem
    Friend WithEvents MenuAcquaSalva As System.Windows.Forms.MenuItem
    Friend WithEvents MenuAcquaSalvaComo As System.Windows.Forms.MenuItem
    Friend WithEvents MenuAcquaFecha As System.Windows.Forms.MenuItem
    Friend WithEvents MenuAcquaDefGer As System.Windows.Forms.MenuItem
    Friend WithEvents MenuAcquaDados As System.Windows.Forms.MenuItem
    Friend WithEvents MenuAcquaResul As System.Windows.Forms.MenuItem
    Friend WithEvents MenuAcquaAnaComp As System.Windows.Forms.MenuItem
    Friend WithEvents MenuAcquaFerramentas As System.Windows.Forms.MenuItem
    Friend WithEvents MenuAcquaSimbolos As System.Windows.Forms.MenuItem
    Friend WithEvents BtnDG As System.Windows.Forms.ToolBarButton
    Friend WithEvents BtnModelos As System.Windows.Forms.ToolBarButton
    Friend WithEvents BtnSalvaProj As System.Windows.Forms.ToolBarButton
    Friend WithEvents BtnSep1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents BtnPointer As System.Windows.Forms.ToolBarButton
    Friend WithEvents BtnPan As System.Windows.Forms.ToolBarButton
    Friend WithEvents BtnZoom As System.Windows.Forms.ToolBarButton
    Friend WithEvents BtnFoto As System.Windows.Forms.ToolBarButton
    Friend WithEvents BtnSep2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents BtnRede As System.Windows.Forms.ToolBarButton
    Friend WithEvents BtnDadGlob As System.Windows.Forms.ToolBarButton
    Friend WithEvents BtnEp As System.Windows.Forms.ToolBarButton
    Friend WithEvents BtnResul As System.Windows.Forms.ToolBarButton
    Friend WithEvents BtnRun As System.Windows.Forms.ToolBarButton
    Friend WithEvents MenuAbreProj As System.Windows.Forms.MenuItem
    Friend WithEvents BtnAbreProj As System.Windows.Forms.ToolBarButton
    Friend WithEvents MenuUsuarios As System.Windows.Forms.MenuItem
    Friend WithEvents MenuLayImporta As System.Windows.Forms.MenuItem
    Friend WithEvents CtxMenuImporta As System.Windows.Forms.MenuItem
    Friend WithEvents MenuUsuGrp As System.Windows.Forms.MenuItem
    Friend WithEvents MenuUsuGrpArea As System.Windows.Forms.MenuItem
    Friend WithEvents MenuUsuGrpAtrib As System.Windows.Forms.MenuItem
    Friend WithEvents MenuUsuGrpLeBco As System.Windows.Forms.MenuItem
    Friend WithEvents MenuAcquaCalc As System.Windows.Forms.MenuItem
    Friend WithEvents MenuUsuLayAtrib As System.Windows.Forms.MenuItem
    Friend WithEvents PanLegMini As System.Windows.Forms.Panel
    Friend WithEvents SplitLegMini As System.Windows.Forms.Splitter
    ''' <summary>
    ''' GisM and GIS share the TGIS_ViewerWnd type but are two separate viewer windows, each with
    ''' its own state. Handlers must address the intended one.
    ''' </summary>
    Friend WithEvents GisM As TGIS_ViewerWnd
    Friend WithEvents GisLegenda As TGIS_ControlLegend
    Friend WithEvents GIS As TGIS_ViewerWnd
    Friend WithEvents GisScale As TGIS_ControlScale
    Friend WithEvents MenuAjuda As System.Windows.Forms.MenuItem
    Friend WithEvents MenuAjudaSobre As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSobreManual As System.Windows.Forms.MenuItem
    Friend WithEvents botNode As System.Windows.Forms.ToolBarButton
    Friend WithEvents botRes As System.Windows.Forms.ToolBarButton
    Friend WithEvents botDem As System.Windows.Forms.ToolBarButton
    Friend WithEvents botLink As System.Windows.Forms.ToolBarButton
    Friend WithEvents botDelete As System.Windows.Forms.ToolBarButton
    Friend WithEvents botMove As System.Windows.Forms.ToolBarButton
    Friend WithEvents botSep As System.Windows.Forms.ToolBarButton
    Friend WithEvents botSimulaQual As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuImporta As System.Windows.Forms.MenuItem
    Friend WithEvents botResumo As System.Windows.Forms.ToolBarButton
    Friend WithEvents MenuAcquaResum As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents ctxMenuZoom As System.Windows.Forms.MenuItem
    Friend WithEvents ctxMenuPan As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAreaTrabalho As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAreaTrabalhoAumenta As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAreaTrabalhoDiminui As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAreaTrabalhoAjusta As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAreaLimSomatoria As System.Windows.Forms.MenuItem
    Friend WithEvents ctxmnuAreaLimSomatoria As System.Windows.Forms.MenuItem
    Friend WithEvents botZoom0 As System.Windows.Forms.ToolBarButton
    Friend WithEvents botZoomArea As System.Windows.Forms.ToolBarButton
    Friend WithEvents botLayer As System.Windows.Forms.ToolBarButton
    Friend WithEvents MenuAcquaAjustaLay As System.Windows.Forms.MenuItem

    '««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««
    '   Variáveis de Global para o GIS
    '»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»»
    Private ArrayShapes As New ArrayList
    ''' <summary>
    ''' This field has no initializer, so it holds Nothing until a form is assigned. Code must test
    ''' for Nothing before calling into it.
    ''' </summary>
    Private FrInfo As frmInfo
    ''' <summary>
    ''' CapturandoArea and TracandoArea are initialised explicitly, and the other Boolean flags take
    ''' False as their default value. Every flag therefore starts False on a new form.
    ''' </summary>
    Private CapturandoArea As Boolean = False
    Private fMiniMove As Boolean
    Private MovendoArea As Boolean
    Private PegandoArea As Boolean
    Private PegandoCompr As Boolean
    Private PegandoDist As Boolean
    Private PegandoDistAcum As Boolean
    Private PrecisaGravarArea As Boolean
    Private TracandoArea As Boolean = False
    Private TracandoLink As Boolean = False
    ''' <summary>
    ''' This WithEvents field is declared Friend among private state. Code elsewhere in the assembly
    ''' may reassign it, and doing so moves its Handles-bound handlers to the new menu item.
    ''' </summary>
    Friend WithEvents MnuItems As MenuItem
    ''' <summary>
    ''' TipoInfo starts as Pointer.Informacao on every new form. The enum is qualified with its
    ''' module even though BaseGis_MdVariaveis is imported.
    ''' </summary>
    Private TipoInfo As BaseGis_MdVariaveis.Pointer = BaseGis_MdVariaveis.Pointer.Informacao

    ''' <summary>
    ''' zp is created once per form instance by its initializer, so it is not Nothing unless code
    ''' reassigns it.
    ''' </summary>
    Private zp As New TGIS_Extent

    ''' <summary>
    ''' LayArea has no initializer and stays Nothing until a layer is assigned. Any member access
    ''' before then throws NullReferenceException.
    ''' </summary>
    Private LayArea As TGIS_LayerVector
    Private PtDist As TGIS_Point

    ''' <summary>
    ''' None of these shape fields has an initializer, so each starts as Nothing and must be
    ''' assigned before its members are used. They are typed as the specific arc, multipoint and
    ''' polygon shape classes, so only shapes of that kind, or Nothing, can be stored in each.
    ''' </summary>
    Private ShpDem As TGIS_Shape
    Private ShpLinhaAcum As TGIS_ShapeArc
    Private ShpLnk As TGIS_ShapeArc
    Private ShpPontoAcum As TGIS_ShapeMultiPoint
    Private ShpArea As TGIS_ShapePolygon

    ''' <summary>
    ''' GisUtils is Public and created by its initializer, so any code holding a reference to the
    ''' form can use this helper instance as soon as the form is constructed.
    ''' </summary>
    Public GisUtils As New TGIS_Utils

    ''' <summary>
    ''' gisAux is a plain TGIS_Viewer object created by its field initializer rather than by
    ''' InitializeComponent. It already exists before the designer controls do, and it is not one of
    ''' the visible viewer windows declared above.
    ''' </summary>
    Private gisAux As New TGIS_Viewer

End Class
