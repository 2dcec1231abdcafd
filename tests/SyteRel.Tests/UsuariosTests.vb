Imports System.Reflection
Imports SyteRel.BaseGis_MdVariaveis
Imports SyteRel.Comum
Imports TatukGIS.NDK
Imports Xunit

''' <summary>
''' The Usuários menu of the main window: the users' layer and demand attribute, and user groups made
''' from the limit area or by attributes, saved and read back. The users are wells of a layer stored in
''' the project, with their withdrawal in l/s.
''' </summary>
Public Class UsuariosTests
    Inherits JanelaPrincipalTeste
    Implements IDisposable

    Private ReadOnly Pocos As TGIS_LayerVector

    Public Sub New()
        Dim Lay As TGIS_LayerVector = Camada("Poços", TGIS_ShapeType.Point, {-10, 10}, {30, -20}, {80, 80})
        Lay.AddField("Nome", TGIS_FieldType.String, 20, 0)
        Lay.AddField("Vazao", TGIS_FieldType.Float, 10, 3)
        For Uid As Integer = 1 To 3
            Lay.GetShape(Uid).SetField("Nome", "P" & Uid)
            Lay.GetShape(Uid).SetField("Vazao", {1.5, 2, 7}(Uid - 1))
        Next
        Dim NomeTab As String = ""
        Assert.True(GravaFeicao(F.GIS, Lay, NomeTab, 0, "", False))
        Pocos = CType(F.GIS.Get("Poços"), TGIS_LayerVector)
    End Sub

    ''' Puts back the users' definition.
    Public Shadows Sub Dispose() Implements IDisposable.Dispose
        DefUsu = New DefUsuarios : FatorConvDemGrupos = 0 : NomeGrpUsu = Nothing : NomeArea = ""
        MyBase.Dispose()
    End Sub

    ''' Names the group in the prompt; message boxes are noted as "title: text" and closed, other windows by title.
    Private Sub Responde(ByVal D As Form)
        If TypeOf D Is PelsaVex.Uteis.InputBox Then
            Digita(D, "Grupo Sul")
            Return
        End If
        Dim Texto As FieldInfo = D.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Avisos.Add(D.Text & If(Texto Is Nothing, "", ": " & CStr(Texto.GetValue(D))))
        D.Close()
    End Sub

    ''' Usuários ▸ Layer e atributo: the wells, their withdrawal, in l/s.
    Private Function DefineUsuarios() As frmUsuLayAtrib
        F.MenuUsuLayAtrib.PerformClick()
        Dim U As frmUsuLayAtrib = Application.OpenForms.OfType(Of frmUsuLayAtrib)().Single()
        U.CmbLay.SelectedItem = "Poços"
        U.CmbAtrib.SelectedItem = "Vazao"
        U.CmbUnid.SelectedItem = "l/s"
        U.BtnOk.PerformClick()
        Return U
    End Function

    ''' Ferramentas ▸ Área Limite ▸ Desenha: the square of half side L around the origin, closed by the right button.
    Private Sub DesenhaArea(ByVal L As Integer)
        F.MenuAreaLimDesenha.PerformClick()
        Clique(-L, -L) : Clique(L, -L) : Clique(L, L) : Clique(-L, L)
        Clique(0, 0, MouseButtons.Right)
    End Sub

    Private Function Grupos() As frmGrupos
        Return Application.OpenForms.OfType(Of frmGrupos)().Single()
    End Function

    ''' The grid's column titles, then its rows as "value|value|...".
    Private Function Grade(ByVal G As frmGrupos) As String()
        Dim P As FarPoint.Win.Spread.SheetView = G.FpSpreadGrupos.Sheets(0)
        Dim Colunas As IEnumerable(Of Integer) = Enumerable.Range(0, P.ColumnCount)
        Return {String.Join("|", Colunas.Select(Function(C) P.ColumnHeader.Cells(0, C).Text))}.Concat(
            Enumerable.Range(0, P.RowCount).Select(Function(R) String.Join("|", Colunas.Select(Function(C) P.Cells(R, C).Text)))).ToArray()
    End Function

    Private Function Selecionados() As IEnumerable(Of Integer)
        Return Enumerable.Range(1, 3).Where(Function(Uid) Pocos.GetShape(Uid).IsSelected).ToList()
    End Function

    ''' Grupos ▸ Criar por atributos, withdrawals between 1.5 and 2 (picked from the lists): the two wells.
    Private Function GrupoPorAtributos() As frmGrupos
        F.MenuUsuarios.PerformSelect()
        F.MenuUsuGrpAtrib.PerformClick()
        Dim G As frmGrupos = Grupos()
        Dialogos(AddressOf Responde, Sub()
                                         G.CmbAtrib1.SelectedItem = "Vazao"
                                         G.CmbCrit1.SelectedIndex = 5 ' está entre
                                         G.CmbValor1a.SelectedIndex = 0
                                         G.CmbValor1b.SelectedIndex = 1
                                         G.BtnProcessa.PerformClick()
                                     End Sub)
        Return G
    End Function

    <Fact>
    Public Sub LayerEAtributo_DefineOsUsuariosEHabilitaOsGrupos()
        ' With no unit chosen, Ok only asks for it.
        F.MenuUsuLayAtrib.PerformClick()
        Dim U As frmUsuLayAtrib = Application.OpenForms.OfType(Of frmUsuLayAtrib)().Single()
        U.CmbLay.SelectedItem = "Poços"
        U.CmbAtrib.SelectedItem = "Vazao"
        Dialogos(AddressOf Responde, AddressOf U.BtnOk.PerformClick)
        Assert.Equal({"Aviso: É necessário definir o layer, o atributo e a unidade das vazões."}, Avisos)
        Assert.Null(DefUsu.NomeLay)
        U.Close()

        U = DefineUsuarios()
        Assert.True(U.IsDisposed)
        Assert.Equal("Poços", DefUsu.NomeLay)
        Assert.Equal("pocos", DefUsu.NomeTab)
        Assert.Equal("Vazao", DefUsu.NomeAtrib)
        Assert.Equal(2, DefUsu.QualUnidade)
        Assert.Equal(0.001, FatorConvDemGrupos, 6)
        Assert.Equal(Pocos.Fields.Count, DefUsu.NumCampos)
        F.MenuUsuarios.PerformSelect()
        Assert.True(F.MenuUsuGrpAtrib.Enabled)
        Assert.False(F.MenuUsuGrpArea.Enabled)

        ' Opened again, the window shows the choice made; the network layers are not offered.
        F.MenuUsuLayAtrib.PerformClick()
        U = Application.OpenForms.OfType(Of frmUsuLayAtrib)().Single()
        Assert.Equal({"Poços", "Vazao", "l/s"}, {U.CmbLay.Text, U.CmbAtrib.Text, U.CmbUnid.Text})
        Assert.DoesNotContain(NomeLayer(3), U.CmbLay.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub GrupoDaAreaLimite_ListaSomaEGrava()
        DefineUsuarios()
        DesenhaArea(50)
        F.MenuUsuarios.PerformSelect()
        Assert.True(F.MenuUsuGrpArea.Enabled)

        Dialogos(AddressOf Responde, AddressOf F.MenuUsuGrpArea.PerformClick)
        Dim G As frmGrupos = Grupos()
        Assert.Equal("Elementos: 2, Demanda total (m³/s): 0.0035", G.LblAguarde.Text)
        Assert.Equal({"UID|Nome|Vazao", "1|P1|1.5", "2|P2|2"}, Grade(G))
        Assert.Equal({1, 2}, Selecionados())

        Dialogos(AddressOf Responde, AddressOf G.BtnGrava.PerformClick)
        Assert.Equal({"OK: Grupo de usuários 'Grupo Sul' gravado com sucesso no Banco"}, Avisos)
        Assert.Equal(2L, BancoDeTeste.Valor(WorkBco, "SELECT COUNT(*) FROM Grp_Usugrupo_sul_FEA"))
        Assert.Equal("Grupo Sul", BancoDeTeste.Valor(WorkBco, "SELECT Nome_Feicao FROM Nome_Layer WHERE Nome_Table = 'Grp_Usugrupo_sul'"))
    End Sub

    <Fact>
    Public Sub GrupoDaAreaLimite_SemUsuariosNaAreaSoAvisa()
        DefineUsuarios()
        DesenhaArea(5)
        F.MenuUsuarios.PerformSelect()
        Dialogos(AddressOf Responde, AddressOf F.MenuUsuGrpArea.PerformClick)
        Assert.Equal({"Aviso: Não existe nenhum usuário na área limite."}, Avisos)
        Assert.Empty(Application.OpenForms.OfType(Of frmGrupos)())
    End Sub

    ''' A well with no withdrawal recorded is listed and adds nothing, in a group of the area and in one by attributes.
    <Fact>
    Public Sub Grupos_UsuarioSemVazaoNaoSoma()
        BancoDeTeste.Executa(WorkBco, "UPDATE pocos_FEA SET Vazao = NULL WHERE UID = 2")
        DefineUsuarios()
        DesenhaArea(50)
        F.MenuUsuarios.PerformSelect()
        Dialogos(AddressOf Responde, AddressOf F.MenuUsuGrpArea.PerformClick)
        Assert.Equal("Elementos: 2, Demanda total (m³/s): 0.0015", Grupos().LblAguarde.Text)
        Grupos().Close()

        F.MenuUsuGrpAtrib.PerformClick()
        Dim G As frmGrupos = Grupos()
        Dialogos(AddressOf Responde, Sub()
                                         G.CmbAtrib1.SelectedItem = "Nome"
                                         G.CmbCrit1.SelectedIndex = 0 ' é igual a
                                         G.CmbValor1a.SelectedItem = "P2"
                                         G.BtnProcessa.PerformClick()
                                     End Sub)
        Assert.Empty(Avisos)
        Assert.Equal("Elementos: 1, Demanda total (m³/s): 0.0000", G.LblAguarde.Text)
    End Sub

    <Fact>
    Public Sub GrupoPorAtributos_ListaSomaEGrava()
        DefineUsuarios()
        Dim G As frmGrupos = GrupoPorAtributos()
        Assert.Empty(Avisos)
        Assert.Equal({"Nome", "Vazao"}, G.CmbAtrib1.Items.Cast(Of String)())
        Assert.Equal("Elementos: 2, Demanda total (m³/s): 0.0035", G.LblAguarde.Text)
        Assert.Equal({1, 2}, Selecionados())

        Dialogos(AddressOf Responde, AddressOf G.BtnGrava.PerformClick)
        Assert.Equal({"OK: Grupo de usuários 'Grupo Sul' gravado com sucesso no Banco"}, Avisos)
        Assert.Equal(2L, BancoDeTeste.Valor(WorkBco, "SELECT COUNT(*) FROM Grp_Usugrupo_sul_FEA"))

        ' Localiza centres the map on the last one listed.
        G.BtnLoca.PerformClick()
        Dim V As TGIS_Extent = F.GIS.VisibleExtent
        Assert.Equal({30.0, -20.0}, {(V.XMin + V.XMax) / 2, (V.YMin + V.YMax) / 2})
    End Sub

    <Fact>
    Public Sub LeGrupo_MostraOsUsuariosDoGrupoGravado()
        DefineUsuarios()
        Dim G As frmGrupos = GrupoPorAtributos()
        Dialogos(AddressOf Responde, AddressOf G.BtnGrava.PerformClick)
        G.Close()
        F.GIS.Delete("Grupo Sul")
        Avisos.Clear()

        F.MenuUsuarios.PerformSelect()
        Dim Le As Action(Of Form) = Sub(D)
                                        If TypeOf D Is frmViewLayer Then
                                            Dim V As frmViewLayer = CType(D, frmViewLayer)
                                            V.ListLayer.SelectedItem = "Grupo Sul"
                                            V.BotOk.PerformClick()
                                        Else
                                            Responde(D)
                                        End If
                                    End Sub
        Dialogos(Le, AddressOf F.MenuUsuGrpLeBco.PerformClick)

        Assert.Empty(Avisos)
        Assert.NotNull(F.GIS.Get("Grupo Sul"))
        G = Grupos()
        Assert.Equal("Elementos: 2, Demanda total (m³/s): 0.0035", G.LblAguarde.Text)
        Assert.Equal({"UID|Nome|Vazao", "1|P1|1.5", "2|P2|2"}, Grade(G))

        ' Read again while its layer is on the map: the layer stays and no error is shown.
        G.Close()
        Dialogos(Le, AddressOf F.MenuUsuGrpLeBco.PerformClick)
        Assert.Empty(Avisos)
        Assert.Equal("Elementos: 2, Demanda total (m³/s): 0.0035", Grupos().LblAguarde.Text)
    End Sub
End Class
