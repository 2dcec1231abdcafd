' Menu and toolbar handlers of the main form. They open a network database, run the allocation and
' quality calculations, manage layers and start the measuring tools on the TatukGIS viewer GIS and
' the second viewer GisM. Opening a network copies the chosen database into the working folder and
' upgrades it if needed. It then loads the project and the four network layers named by
' NomeLayer(1..4), and the reloading, symbol and mini-map steps all find layers through those
' names. Most handlers make their viewer changes between GIS.Lock and GIS.Unlock and finish with
' GIS.Update, while the measuring items only raise the Pegando flags that opening the Ferramentas
' menu clears.
Imports System.IO
Imports TatukGIS.NDK
Imports PelsaVex.Uteis
Imports System.Data.OleDb
Imports SyteRel.Comum


Partial Public Class frmPrincipal
    Inherits System.Windows.Forms.Form

#Region "Controles GIS"

#End Region

#Region "Variáveis com os Estados"

#End Region

    ''' <summary>
    ''' Returns the shape under screen point (x, y), preferring points, then lines, then polygons. A
    ''' first GIS.Locate over all layers acts as a quick check. Only if it finds something are the
    ''' layers searched one by one, from the highest index down to 0, in up to three passes. When
    ''' several layers have a polygon under the click, the user picks the layer from CtxMenuLayers.
    ''' Any exception is shown in a message box and Nothing is returned.
    ''' </summary>
    Private Function LocateSeletivo(ByVal x As Integer, ByVal y As Integer) As TGIS_Shape
        Dim I As Integer
        Dim LayerAtual As TGIS_LayerVector
        Dim ShapeVal As TGIS_Shape
        Dim ListaLayers As New ArrayList
        Dim ListaNonActive As New ArrayList
        Dim tem_Area As Boolean = False
        Dim Ptmapa As TGIS_Point = GIS.ScreenToMap(TGIS_Utils.Point(x, y))

        ' The search radius is 10.0 / GIS.Zoom map units, so it stays a fixed screen distance: at
        ' Zoom 2 the radius is 5 map units, and at Zoom 0.5 it is 20. Every later Locate call uses
        ' the same radius.
        ShapeVal = CType(GIS.Locate(Ptmapa, 10.0 / GIS.Zoom), TGIS_Shape)
        If ShapeVal Is Nothing Then
            Return Nothing
        Else
            LocateSeletivo = Nothing
            Try
                ' Primeiro busca em layers de pontos, que ficam por cima
                For I = GIS.Items.Count - 1 To 0 Step -1
                    ' Image layers are recorded in ListaNonActive so the line and polygon passes
                    ' skip them. Those passes cast every other item to TGIS_LayerVector without
                    ' checking the subtype again.
                    If GIS.Items.Items(I).SubType = TGIS_LayerSubType.Image Then
                        ListaNonActive.Add(I)
                    Else
                        LayerAtual = CType(GIS.Items.Items(I), TGIS_LayerVector)
                        If LayerAtual.Active Then
                            ShapeVal = LayerAtual.Locate(Ptmapa, 10.0 / GIS.Zoom)
                            ' A hit that is not a point leaves tem_Area False and the scan goes on
                            ' to lower layers, so a point on any active layer wins over a line or
                            ' polygon above it.
                            If Not ShapeVal Is Nothing Then
                                If ShapeVal.ShapeType = TGIS_ShapeType.Point OrElse _
                                   ShapeVal.ShapeType = TGIS_ShapeType.MultiPoint _
                                   Then
                                    tem_Area = True
                                Else
                                    tem_Area = False
                                End If

                                If tem_Area Then
                                    Exit For
                                End If
                            Else
                                ' Active layers with nothing under the click are also excluded
                                ' from the later passes, so a Locate that already came back empty
                                ' is not repeated.
                                ListaNonActive.Add(I)
                            End If
                        End If
                    End If
                Next I

                If tem_Area Then
                    LocateSeletivo = ShapeVal
                    Exit Function
                Else
                    ' The first layer from the top whose nearest shape is an Arc wins. ShapeVal is
                    ' overwritten on each layer, so it is only returned when tem_Area was set just
                    ' before Exit For.
                    For I = GIS.Items.Count - 1 To 0 Step -1
                        ' Depois busca em layers de linhas
                        If Not ListaNonActive.Contains(I) Then
                            LayerAtual = CType(GIS.Items.Items(I), TGIS_LayerVector)
                            If LayerAtual.Active Then
                                ShapeVal = LayerAtual.Locate(Ptmapa, 10.0 / GIS.Zoom)
                                If Not ShapeVal Is Nothing AndAlso ShapeVal.ShapeType = TGIS_ShapeType.Arc Then
                                    tem_Area = True
                                    Exit For
                                End If
                            End If
                        End If
                    Next I

                    If tem_Area Then
                        LocateSeletivo = ShapeVal
                        Exit Function
                    Else
                        ' This pass does not stop at the first hit. It collects the name of every
                        ' active layer whose nearest shape is a Polygon, so overlapping polygon
                        ' layers can be told apart.
                        For I = GIS.Items.Count - 1 To 0 Step -1
                            ' Por fim busca em layers de polígonos
                            If Not ListaNonActive.Contains(I) Then
                                LayerAtual = CType(GIS.Items.Items(I), TGIS_LayerVector)
                                If LayerAtual.Active Then
                                    ShapeVal = LayerAtual.Locate(Ptmapa, 10.0 / GIS.Zoom)
                                    If Not ShapeVal Is Nothing AndAlso ShapeVal.ShapeType = TGIS_ShapeType.Polygon Then
                                        tem_Area = True
                                        ListaLayers.Add(LayerAtual.Name)
                                    End If
                                End If
                            End If
                        Next I

                        If tem_Area Then
                            ' Verifica mais de um layer ativo
                            If ListaLayers.Count > 1 Then
                                LayerAtual = Nothing
                                ' Menu de contexto para resolver a pendencia
                                Me.CtxMenuLayers.MenuItems.Clear()
                                ' The menu gets one item per collected layer name, each wired to
                                ' CtxMenuLayers_Click, then a separator and a Cancela item with no
                                ' handler.
                                Dim MenuLayer As ContextMenu = Me.CtxMenuLayers
                                Dim O1 As Object
                                For Each O1 In ListaLayers
                                    MenuLayer.MenuItems.Add(O1.ToString, New EventHandler(AddressOf CtxMenuLayers_Click))
                                Next
                                ' Acrescenta menu de cancela
                                MenuLayer.MenuItems.Add("-")
                                MenuLayer.MenuItems.Add("Cancela")

                                ' x, y are a point of the map, not of the window.
                                MenuLayer.Show(GIS, New Point(x, y))
                                MenuLayer = Nothing
                                ' DoEvents processes pending window messages before the menu items
                                ' are inspected below.
                                Application.DoEvents()

                                ' Procura pelo situação do menu para selecionar o layer
                                Dim Obj As MenuItem
                                ' The chosen layer is the first item found with Checked set. If
                                ' none is checked, LayerAtual stays Nothing and the function
                                ' returns Nothing.
                                For Each Obj In Me.CtxMenuLayers.MenuItems
                                    If Obj.Checked Then
                                        LayerAtual = CType(GIS.Get(Obj.Text), TGIS_LayerVector)
                                        Exit For
                                    End If
                                Next
                                ' Clearing the items means each call rebuilds the menu from
                                ' scratch and no Checked state carries over to the next click.
                                Me.CtxMenuLayers.MenuItems.Clear()
                            Else
                                ' With exactly one polygon layer there is nothing to choose, and
                                ' its name is resolved back to the layer through GIS.Get.
                                LayerAtual = CType(GIS.Get(ListaLayers.Item(0).ToString), TGIS_LayerVector)
                            End If

                            If LayerAtual Is Nothing Then
                                ShapeVal = Nothing
                            Else
                                ' The shape is located again on the chosen layer, because ShapeVal
                                ' at this point belongs to whichever layer the polygon pass
                                ' visited last.
                                ShapeVal = LayerAtual.Locate(Ptmapa, 10.0 / GIS.Zoom)
                            End If
                            LocateSeletivo = ShapeVal
                            Exit Function
                        End If
                    End If
                End If

                LocateSeletivo = Nothing

            Catch ex As Exception
                MessageBox.Show("Erro na Rotina LocateSeletivo." & Environment.NewLine & _
                                ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return Nothing
            End Try
        End If

    End Function

    ''' <summary>
    ''' Goes through the overload without a path, so the file dialog is shown.
    ''' </summary>
    Private Sub mnuAbreSyteRel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        fncAbreSyteRel()
    End Sub

    Private Sub fncAbreSyteRel()
        Call fncAbreSyteRel(Nothing)
    End Sub

    ''' <summary>
    ''' Opens a network database. It offers to save unsaved work, takes the path from the argument
    ''' or the dialog, and closes the current network. It then works on a copy in WorkPath, upgrades
    ''' its format, and loads the project and the network. Every Exit Sub inside the Try still runs
    ''' the Finally, so GIS.Unlock is called on cancel, on a failed conversion and after an
    ''' exception.
    ''' </summary>
    Private Sub fncAbreSyteRel(ByVal Arquivo As String)
        If flagPrecisaSalvar Then
            If MessageBox.Show("Deseja Salvar a Rede que está na tela?", "Confirme", _
                  MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                  MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                Call fncSalvaProjeto(False)
            End If
        End If
        Try
            GIS.Lock()

            If Arquivo Is Nothing Then
                With OpenDlg
                    .Filter = "Arquivos OutorgLS (*.OutLSDB)|*.OutLSDB"
                    .Title = "Abre arquivo do SyteRel"
                    .DefaultExt = "OutLSDB"
                    ' With CheckFileExists and ValidateNames off, the dialog accepts any typed
                    ' name. A path that does not exist makes the File.Copy below throw, and the
                    ' Catch reports it.
                    .CheckFileExists = False
                    .ValidateNames = False
                End With
                If OpenDlg.ShowDialog = DialogResult.OK Then
                    NomeBcoAcqua = OpenDlg.FileName
                Else
                    Exit Sub
                End If
            Else
                NomeBcoAcqua = Arquivo
            End If

            ' The flag is cleared before the current network is closed, since the save question
            ' was already asked above.
            flagPrecisaSalvar = False
            Call fncFechaAcqua()

            ' Garante que a pasta de trabalho existe
            If Not Directory.Exists(WorkPath) Then
                Directory.CreateDirectory(WorkPath)
            End If

            ' Copia o banco para a pasta de trabalho
            File.Copy(NomeBcoAcqua, WorkBco, True)

            ' Conversao para evolutiva
            Dim FlagSemErro As Boolean = True
            ' The working copy is overwritten on each open. If this returns True, the copy was
            ' converted and is written back over the user's file so the conversion is kept. If it
            ' returns False with FlagSemErro cleared, the copy is deleted and opening stops. If it
            ' returns False with FlagSemErro still True, opening goes on with the unchanged copy.
            If AtualizaVersaoBcoAcquaNet(FlagSemErro) Then
                ' Deu certo, copia porque o bco den foi convertido
                File.Copy(WorkBco, NomeBcoAcqua, True)
            Else
                If Not FlagSemErro Then
                    ' Apaga o arquivo para não passar batido...
                    File.Delete(WorkBco)
                    Exit Sub
                End If
            End If

            Call GIS_AbreArqTTKGP()

            Call Acq_IniciaRede()
            GIS.RecalcExtent()
            GIS.FullExtent()
            GIS.Update()
            ' The title shows the product version and the user's path, not the working copy.
            Me.Text = "SyteRel - v. " & Application.ProductVersion & " - " & NomeBcoAcqua

            ' Each of the four network layer names in NomeLayer(1..4) goes through
            ' GIS_IncluiExcluiMiniMapa once the network is loaded.
            For aux = 1 To 4
                GIS_IncluiExcluiMiniMapa(NomeLayer(aux))
            Next
        Catch ex As Exception
            MessageBox.Show("Erro na Rotina AbreSyteRel: " & Environment.NewLine & _
                            ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        Finally
            GIS.Unlock()
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the four network layers from the working database after AcertaDimLayersAcquaNet has
    ''' run on both viewers. Layer 4 is read first, so layers 1 to 3 are added after it and sit
    ''' above it in GIS.Items, which is the order LayerSeletivo scans from the top. Only layers 1 to
    ''' 3 are then passed to GIS_IncluiExcluiMiniMapa.
    ''' </summary>
    Private Sub MenuAcquaAjustaLay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAcquaAjustaLay.Click
        GIS.Lock()
        Call AcertaDimLayersAcquaNet(GIS, GisM)
        For I = 1 To 4
            GIS.Delete(NomeLayer(I))
        Next
        LeDoWorkBco(NomeTabela(4), NomeLayer(4), GIS)
        For I = 1 To 3
            LeDoWorkBco(NomeTabela(I), NomeLayer(I), GIS)
            GIS_IncluiExcluiMiniMapa(NomeLayer(I))
        Next
        GIS.Unlock()
        GIS.Update()
    End Sub

    ''' <summary>
    ''' Runs the allocation with one of two engines chosen by Tk_G.FlagUsaOFK, then optionally the
    ''' quality calculation. A failed allocation unlocks the viewer and stops before any save or
    ''' quality step. Only the Aloca_MdRotinas path reloads the layers through
    ''' MenuAcquaAjustaLay_Click. Both paths enable the result menus from Tk_G.TemResulAloca and
    ''' open the summary through MenuAcquaResum_Click.
    ''' </summary>
    Private Sub MenuAcquaCalc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAcquaCalc.Click
        GIS.Lock()

        If Tk_G.FlagUsaOFK Then
            If Aloca_MdRotinas.CalculaAloca(GIS) Then
                ' Coloca as opções de menu para Consultar Resultados
                MenuAcquaResul.Enabled = Tk_G.TemResulAloca
                MenuAcquaResum.Enabled = Tk_G.TemResulAloca
                ' Both toolbar buttons copy MenuAcquaResul.Enabled, and both menu items were set
                ' from the same value, so buttons and menus agree.
                TBar.Buttons(BtnResul.Name).Enabled = MenuAcquaResul.Enabled
                TBar.Buttons(botResumo.Name).Enabled = MenuAcquaResul.Enabled

                ' Precisa gravar o projeto para possibilitar a simulação de qualidade
                Call fncSalvaProjeto(False)

                ' Atualiza a construtora para apresentar as novas informações.
                ' Coloca no raster e no database o resultado.
                Call MenuAcquaAjustaLay_Click(New Object, e)

                Call MenuAcquaResum_Click(New Object, e)
            Else
                GIS.Unlock()
                Exit Sub
            End If
        Else
            ' This engine is an instance, and on both outcomes it is released and GC.Collect is
            ' forced before going on.
            Dim Eo As New Aloca_MdRotinasEvol
            If Eo.CalculaAloca(GIS) Then
                ' Precisa gravar o projeto para possibilitar a simulação de qualidade
                Call fncSalvaProjeto(False)

                ' Coloca as opções de menu para Consultar Resultados
                MenuAcquaResul.Enabled = Tk_G.TemResulAloca
                MenuAcquaResum.Enabled = Tk_G.TemResulAloca
                TBar.Buttons(BtnResul.Name).Enabled = MenuAcquaResul.Enabled
                TBar.Buttons(botResumo.Name).Enabled = MenuAcquaResul.Enabled

                Eo = Nothing
                GC.Collect()

                Call MenuAcquaResum_Click(New Object, e)
            Else
                Eo = Nothing
                GC.Collect()

                GIS.Unlock()
                Exit Sub
            End If
        End If

        ' The quality step only runs while the botSimulaQual button is pushed, and only after the
        ' allocation was saved above. On success the project is saved again.
        If Me.botSimulaQual.Pushed Then
            If Qual_modRotinas.CalculaQual(GIS) Then

                ' Coloca as opções de menu para Consultar Resultados
                TBar.Buttons(BtnResul.Name).Enabled = MenuAcquaResul.Enabled
                TBar.Buttons(botResumo.Name).Enabled = MenuAcquaResul.Enabled

                Call fncSalvaProjeto(False)
            End If
        End If

        ' The extent is recalculated and reset to full only on the success path, so the early
        ' exits above leave the view as it was.
        GIS.Update()
        GIS.Unlock()
        GIS.RecalcExtent()
        GIS.FullExtent()
    End Sub

    ''' <summary>
    ''' Opens frmDefDados modally with the viewer locked, then redraws the viewer once the dialog
    ''' closes.
    ''' </summary>
    Private Sub MenuAcquaDados_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAcquaDados.Click
        GIS.Lock()
        Dim Result As New frmDefDados()
        Result.ShowDialog()
        GIS.Update()
        GIS.Unlock()
    End Sub

    ''' <summary>
    ''' Same pattern as MenuAcquaDados_Click, for frmDefGerais.
    ''' </summary>
    Private Sub MenuAcquaDefGer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAcquaDefGer.Click
        GIS.Lock()
        Dim Result As New frmDefGerais()
        Result.ShowDialog()
        GIS.Update()
        GIS.Unlock()
    End Sub

    Private Sub MenuAcquaNovo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAcquaNovo.Click
        Call fncNovoProjeto()
    End Sub

    ''' <summary>
    ''' The results window is modeless. As an owned form it stays above the main form and closes
    ''' with it.
    ''' </summary>
    Private Sub MenuAcquaResul_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAcquaResul.Click
        Dim ResulAloca As New frmResul

        Me.AddOwnedForm(ResulAloca)
        ResulAloca.Show()
    End Sub

    ''' <summary>
    ''' After the symbol-size dialog returns OK, AjustaParametros is reapplied to the layers named
    ''' NomeLayer(1..3), skipping image layers. MenuAcquaFecha.Enabled serves as the test that a
    ''' project is open. These layers are cast to TGIS_LayerSqlAdo, so they must be of that type or
    ''' CType throws.
    ''' </summary>
    Private Sub MenuAcquaSimbolos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAcquaSimbolos.Click
        Dim MudaIco As New frmTamIco

        If MudaIco.ShowDialog() = DialogResult.OK Then
            ' Só é pra rodar se já tiver dado projeto aberto
            If MenuAcquaFecha.Enabled = True Then
                Dim I As Integer
                Dim Lay As TGIS_LayerVector

                For I = 0 To GIS.Items.Count - 1
                    ' Assume que irá trabalhar apenas com layers vetoriais
                    If GIS.Items.Items(I).SubType = TGIS_LayerSubType.Image Then
                        ' Layers de imagem não são tratados
                    Else
                        Lay = CType(GIS.Items.Items(I), TGIS_LayerVector)
                        ' Somente nesses layers
                        If Lay.Name = NomeLayer(1) Or _
                           Lay.Name = NomeLayer(2) Or _
                           Lay.Name = NomeLayer(3) Then
                            AjustaParametros(CType(Lay, TGIS_LayerSqlAdo))
                        End If
                    End If
                Next
                GIS.Update()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Starts picking a polygon for its area through the PegandoArea flag and the cross cursor.
    ''' MenuFerramentas_Select clears this state along with the other Pegando flags.
    ''' </summary>
    Private Sub MenuArea_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuArea.Click
        StatBar.Panels(4).Text = "Clique num polígono"
        PegandoArea = True
        GIS.Cursor = Cursors.Cross
    End Sub


    ''' <summary>
    ''' Same as MenuArea_Click, but for a line length through PegandoCompr.
    ''' </summary>
    Private Sub MenuCompr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCompr.Click
        StatBar.Panels(4).Text = "Clique numa linha"
        PegandoCompr = True
        GIS.Cursor = Cursors.Cross
    End Sub

    ''' <summary>
    ''' Builds a layer from the selected shapes of all active vector layers and saves it through
    ''' GravaFeicao. The first selected shape fixes ShapeType, replacing the -999 sentinel, and a
    ''' selected shape of any other type aborts the operation. The in-memory layer is removed from
    ''' GIS on every path that reaches GIS.Add. Only after a successful save is the stored table
    ''' read back with LeDoBancoTTKLS.
    ''' </summary>
    Private Sub MenuCriaLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCriaLayer.Click
        Dim I As Integer
        Dim Lay As TGIS_LayerVector
        Dim LayVecto As TGIS_LayerVector
        Dim NomeTab As String = ""
        Dim flgTemShape As Boolean
        Dim ValClickado As TGIS_Shape
        Dim ShapeType As Integer = -999

        ' Gera um novo layer
        LayVecto = New TGIS_LayerVector

        Me.Cursor = Cursors.WaitCursor
        Try
            ' Entra com um nome para o novo layer...
            LayVecto.Name = PelsaVex.Uteis.InputBox.Show("Forneça um nome para este novo layer.", "Nome do layer", "").Text
            ' Longer names are cut, so a 35-character name keeps its first 30.
            If LayVecto.Name.Length > 30 Then
                LayVecto.Name = LayVecto.Name.Substring(0, 30)
            End If

            ' Acrescenta os selecionados a esta nova camada
            For I = 0 To GIS.Items.Count - 1
                ' Assume que irá trabalhar apenas com layers vetoriais
                If GIS.Items.Items(I).SubType = TGIS_LayerSubType.Image Then
                    ' Layers de imagem não são tratados
                Else
                    Lay = CType(GIS.Items.Items(I), TGIS_LayerVector)

                    ' Esta checagem é necessária, porque nem todos os itens do GIS são layers.
                    If Not Lay Is Nothing Then

                        ' Verifica se o layer está ligado
                        If Lay.Active Then
                            ' FindFirst and FindNext walk every shape of the layer inside
                            ' GIS.Extent until Nothing, and only shapes with IsSelected are
                            ' copied.
                            ValClickado = CType(Lay.FindFirst(GIS.Extent, "", Nothing, "", True), TGIS_Shape)
                            Do Until ValClickado Is Nothing
                                If ValClickado.IsSelected Then
                                    If ShapeType = -999 Then
                                        ShapeType = ValClickado.ShapeType
                                    End If

                                    If ShapeType <> ValClickado.ShapeType Then
                                        MessageBox.Show("Apenas elementos de um mesmo tipo (Ponto, Linha ou Polígono) podem ser agrupados em um layer.", _
                                                        "Aviso", _
                                                        MessageBoxButtons.OK, _
                                                        MessageBoxIcon.Warning)
                                        ' This exit skips the cursor reset at the end, so the
                                        ' cursor is restored here. LayVecto was never added to
                                        ' GIS, and the selection stays as it was.
                                        Me.Cursor = Cursors.Default
                                        Exit Sub
                                    End If

                                    LayVecto.AddShape(ValClickado, True)
                                    flgTemShape = True
                                End If
                                ValClickado = CType(Lay.FindNext, TGIS_Shape)
                            Loop
                        End If
                    End If
                End If
            Next

            ' Adiciona o novo layer ao projeto anexando as feições selecionadas do(s) outro(s).
            GIS.Add(LayVecto)

            ' Se tiver algum shape, fará a gravação no backup.
            ' Caso não haja nada há delete das feições do novo layer bem como o próprio layer (GIS.Delete)
            If flgTemShape Then
                Dim flgGravacaoAcqua As Boolean

                ' NomeTab is empty when passed here, and the value it holds afterwards is what
                ' AcertaNome receives below.
                flgGravacaoAcqua = GravaFeicao(GIS, LayVecto, NomeTab, 0, "", False)
                If flgGravacaoAcqua Then
                    GIS.Delete(LayVecto.Name)

                    ' Lê o Banco no Layer para visualizar alteraçoes
                    LeDoBancoTTKLS(AcertaNome(NomeTab), True, GIS, False)
                Else
                    GIS.Delete(LayVecto.Name)
                End If
            Else
                GIS.Delete(LayVecto.Name)
                MessageBox.Show("Selecione ao menos um elemento para criar um novo layer.", _
                                "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

            Lay = Nothing
            ValClickado = Nothing
            ' DeSelect runs after both the saved and the empty outcomes, but not after an
            ' exception or the type-mismatch exit.
            DeSelect()

        Catch ex As Exception
            MessageBox.Show("Erro na Rotina MenuCriaLayer_Click." & Environment.NewLine & _
                            ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        GIS.Update()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Same as MenuArea_Click, for a distance between points through PegandoDist.
    ''' </summary>
    Private Sub MenuDist_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDist.Click
        StatBar.Panels(4).Text = "Clique no primeiro ponto"
        PegandoDist = True
        GIS.Cursor = Cursors.Cross
    End Sub

    ''' <summary>
    ''' Same as MenuDist_Click, for an accumulated distance through PegandoDistAcum.
    ''' </summary>
    Private Sub MenuDistAcum_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDistAcum.Click
        StatBar.Panels(4).Text = "Clique no primeiro ponto."
        PegandoDistAcum = True
        GIS.Cursor = Cursors.Cross
    End Sub

    ''' <summary>
    ''' Opening the Ferramentas menu returns the viewer to Select mode, ending any editor session
    ''' first. It removes a layer named LayDist if one exists, and cancels every pending pick by
    ''' clearing the four Pegando flags and the status prompt. The area-limit items are enabled only
    ''' when NomeArea holds a name, and the save item follows PrecisaGravarArea.
    ''' </summary>
    Private Sub MenuFerramentas_Select(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFerramentas.Select
        If GIS.Mode <> TGIS_ViewerMode.Select Then
            ' Se está editando layer, encerra a edição
            If GIS.Editor.InEdit Then
                GIS.Editor.EndEdit()
            End If
            GIS.Mode = TGIS_ViewerMode.Select
        End If

        Dim LayDist As TGIS_LayerAbstract = GIS.Get("LayDist")
        If Not LayDist Is Nothing Then
            GIS.Delete("LayDist")
            GIS.Update()
        End If

        MenuAreaLimEdita.Enabled = Not (NomeArea = "")
        MenuAreaLimApaga.Enabled = Not (NomeArea = "")
        MenuAreaLimDenFor.Enabled = Not (NomeArea = "")
        mnuAreaLimSomatoria.Enabled = Not (NomeArea = "")
        MenuAreaLimSalva.Enabled = PrecisaGravarArea

        PegandoDist = False
        PegandoDistAcum = False
        PegandoCompr = False
        PegandoArea = False
        StatBar.Panels(4).Text = ""
    End Sub

    ''' <summary>
    ''' Adds a Shapefile, MapInfo TAB or DXF file as a layer and registers it through GravaFeicao,
    ''' even when it holds no shapes.
    ''' </summary>
    Private Sub MenuLayImporta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuLayImporta.Click, CtxMenuImporta.Click
        Dim SomenteNome As String
        Dim Layer As TGIS_LayerAbstract = Nothing
        Dim LayVetor As TGIS_LayerVector
        Dim K As Integer

        Try
            ' ajusta as opções de busca e carga
            With Me.OpenDlg
                .Filter = "Shapes (*.shp), MapInfo TAB (*.tab), AutoCad DXF (*.dxf) |*.shp; *.tab; *.dxf;"
                .Title = "Adiciona um layer"
                .DefaultExt = "shp"
                .CheckFileExists = True
                If .ShowDialog = DialogResult.Cancel Then
                    Exit Sub
                End If
            End With

            If OpenDlg.FileName = "" Then
                Exit Sub
            End If

            ' The extension is everything from the last dot, so rios.shp gives .shp, and it is
            ' compared in upper case.
            SomenteNome = OpenDlg.FileName.Substring(OpenDlg.FileName.LastIndexOf("."))
            ' Any other extension leaves Layer as Nothing, so setting Path raises an exception
            ' that the Catch reports.
            Select Case SomenteNome.ToUpper
                Case ".SHP"
                    Layer = New TGIS_LayerSHP
                Case ".DXF"
                    Layer = New TGIS_LayerDXF
                Case ".TAB"
                    Layer = New TGIS_LayerTAB
            End Select

            Layer.Path = OpenDlg.FileName
            If Not File.Exists(Layer.Path) Then
                MessageBox.Show("Este arquivo não existe. Ou foi excluido.", _
                                  "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            ' The layer name is the file name without its extension, so rios.shp becomes rios.
            Layer.Name = (New FileInfo(Layer.Path)).Name
            Layer.Name = Layer.Name.Substring(0, Layer.Name.LastIndexOf("."))

            ' Saiu tudo bem...
            GIS.Lock()
            GIS.Add(Layer)
            GIS.Update()

            ' Virado para BcoTTKLS, mesmo que em branco (pode ter atributos)
            Call GravaFeicao(GIS, CType(Layer, TGIS_LayerVector), SomenteNome, 0, Layer.Name, False)
            ' Five items means the four network layers plus this one. The network layers then take
            ' the imported layer's extent before AcertaDimLayersAcquaNet runs.
            If GIS.Items.Count = 5 Then
                For K = 1 To 4
                    LayVetor = CType(GIS.Get(NomeLayer(K)), TGIS_LayerVector)
                    LayVetor.Extent = TGIS_Utils.GisExtent(Layer.Extent.XMin, _
                                                    Layer.Extent.YMin, _
                                                    Layer.Extent.XMax, _
                                                    Layer.Extent.YMax)
                Next
                AcertaDimLayersAcquaNet(GIS, GisM)
            End If

            GIS.RecalcExtent()
            ' GisM is set to show the recalculated full extent of GIS.
            GisM.VisibleExtent = TGIS_Utils.GisExtent(GIS.Extent.XMin, _
                                           GIS.Extent.YMin, _
                                           GIS.Extent.XMax, _
                                           GIS.Extent.YMax)
            GisM.Update()
            GIS.Update()
            GIS.FullExtent()

            ' Finaliza para nao monopolizar para sua ferramenta...
            GIS.Unlock()
            ' ZoomBase records the zoom reached by FullExtent.
            ZoomBase = GIS.Zoom
        Catch ex As Exception
            MessageBox.Show("Erro na Rotina MenuLayImporta_Click." & Environment.NewLine & ex.Message, _
                                "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Reads the layers picked in frmViewLayer from the database into GIS. primeiro is taken before
    ''' loading. With exactly four items, the view jumps to the full extent afterwards; otherwise
    ''' the current view is kept.
    ''' </summary>
    Private Sub MenuLayLeBco_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuLayLeBco.Click, CtxMenuLeBco.Click
        Dim ListaLayers As New frmViewLayer(0)
        Dim primeiro As Boolean = GIS.Items.Count = 4

        Me.AddOwnedForm(ListaLayers)
        If ListaLayers.ShowDialog(Me) = DialogResult.OK Then
            If ListaLayers.ListLayer.SelectedItems.Count > 0 Then
                Dim I As Integer
                Dim LayerName As String
                For I = 0 To ListaLayers.ListLayer.SelectedItems.Count - 1
                    ' Each selected entry is mapped to its table name through GetNomesTabLayer
                    ' before LeDoBancoTTKLS reads it.
                    LayerName = GetNomesTabLayer(ListaLayers.ListLayer.SelectedItems(I).ToString).NomeTabela
                    Call LeDoBancoTTKLS(LayerName, True, GIS, False)
                Next
                GIS.RecalcExtent()
                GIS.Update()
            End If
        End If
        ListaLayers.Dispose()
        If primeiro Then
            GIS.FullExtent()
        End If
    End Sub

End Class
