' Holds the map-drawing part of the main form: toolbar clicks pick a drawing mode or a viewer
' tool, and later map clicks are handled by TracaRede or TracaArea according to that choice. The
' toolbar handler stores the choice in FlagDesenha and sets the GIS viewer mode. TracaRede then
' reads that flag to create node, reservoir or demand points, draw links between existing points,
' or delete points and links, saving the layer after each change. TracaArea builds a single
' polygon layer one click at a time, using TracandoArea and ShpArea to carry the shape being drawn
' between calls. Both drawing routines, and the link state (TracandoLink, ShpLnk), live on the
' form, so a click only makes sense in the context of earlier clicks.
Imports System.Data.OleDb
Imports SyteRel.Comum
Imports SyteRel.Comum.Comum_MdVariaveis

Imports TatukGIS.NDK


Partial Public Class frmPrincipal
    Inherits System.Windows.Forms.Form

#Region " Variaveis Locais "

    ' Variaveis para tracar as diversas camadas 

#End Region


#Region " TBarButtons "

    ''' <summary>
    ''' Runs on every toolbar click. It first resets the viewer to a neutral state, then applies the
    ''' clicked button's action, so no mode from an earlier button carries over.
    ''' </summary>
    Private Sub TBar_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles TBar.ButtonClick

        'Atualiza Botões da ToolBar
        If Me.GIS.Mode = TGIS_ViewerMode.Edit Then
            ' Ends any edit in progress (for example a shape being moved) before the mode changes,
            ' so the edit is closed rather than lost.
            CType(Me.GIS, TGIS_Viewer).Editor.EndEdit()
            Me.GIS.Mode = TGIS_ViewerMode.Select
        End If

        ' Buttons at positions 11 through 16 act as a toggle group. All of them are released here,
        ' and only the clicked one is pressed again below.
        For i As Integer = 11 To 16
            TBar.Buttons(i).Pushed = False
        Next
        Me.GIS.Mode = TGIS_ViewerMode.Select

        ' Indica os botões em uso
        If (TBar.Buttons.IndexOf(e.Button) >= 11) And (TBar.Buttons.IndexOf(e.Button) <= 16) Then
            ' While a tool from that group is active, both area-limit menus are disabled. The
            ' pointer button turns them back on just below.
            e.Button.Pushed = True
            Me.CtxMenuAreaLim.Enabled = False
            Me.MenuAreaLim.Enabled = False
        End If

        ' This check runs after the disable step, so when the pointer sits in the toggle group it
        ' still ends with the menus enabled.
        If e.Button.Name = BtnPointer.Name Then
            Me.CtxMenuAreaLim.Enabled = True : Me.MenuAreaLim.Enabled = True
        End If

        ' Verrifica qual botão foi pressionado
        Select Case e.Button.Name

            ' Desenhar objetos
            Case botNode.Name : FlagDesenha = Flag.k_No
            ' Each drawing button only records its mode in FlagDesenha. The actual drawing happens
            ' later, when TracaRede receives a map click.
            Case botRes.Name : FlagDesenha = Flag.K_Res
            Case botDem.Name : FlagDesenha = Flag.K_Dem
            Case botLink.Name : FlagDesenha = Flag.K_Link
            Case botDelete.Name : FlagDesenha = Flag.K_Apaga
            Case botMove.Name : FlagDesenha = Flag.K_Mov

                ' Projeto 
            Case BtnAbreProj.Name : fncAbreSyteRel()
            Case BtnSalvaProj.Name : fncSalvaProjeto(False)

                ' Ferramentas do GIS 
            Case BtnPointer.Name : Me.GIS.Mode = TGIS_ViewerMode.Select : FlagDesenha = Flag.NaoDesenha
            Case BtnPan.Name : Me.GIS.Mode = TGIS_ViewerMode.Drag : FlagDesenha = Flag.NaoDesenha
            Case BtnZoom.Name
                ' Unless the zoom button currently shows image 12, the visible extent is copied
                ' into zp before zooming, so the previous view can be restored later.
                If e.Button.ImageIndex <> 12 Then ' Armazena zoom anterior
                    Dim zpTemp As TGIS_Extent = CType(Me.GIS, TGIS_Viewer).VisibleExtent
                    zp.XMax = zpTemp.XMax
                    zp.XMin = zpTemp.XMin
                    zp.YMax = zpTemp.YMax
                    zp.YMin = zpTemp.YMin
                End If
                ' The zoom button's current image picks the viewer mode. Images other than 7 and 8
                ' change nothing here.
                Select Case e.Button.ImageIndex
                    Case 7
                        Me.GIS.Mode = TGIS_ViewerMode.Zoom : FlagDesenha = Flag.NaoDesenha
                    Case 8
                        Me.GIS.Mode = TGIS_ViewerMode.ZoomEx
                End Select
            Case BtnFoto.Name : CType(Me.GIS, TGIS_Viewer).PrintClipboard()
                ' Outros
            Case BtnDG.Name : Me.MenuAcquaDefGer_Click(sender, e) : FlagDesenha = Flag.NaoDesenha
            Case BtnDadGlob.Name : Me.MenuAcquaDados_Click(sender, e)
            Case BtnResul.Name : Me.MenuAcquaResul_Click(sender, e)
            Case BtnRun.Name : Me.MenuAcquaCalc_Click(sender, e)
            Case BtnModelos.Name : FlagDesenha = Flag.NaoDesenha
            Case botResumo.Name : Me.MenuAcquaResum_Click(sender, e)

            Case botZoom0.Name            ' Zoom Total
                ' The extent is recalculated from the layers before FullExtent, so shapes added
                ' since the last calculation are included in the full view.
                CType(Me.GIS, TGIS_Viewer).RecalcExtent()
                Me.GIS.FullExtent()
            Case botZoomArea.Name : Me.GIS.Mode = TGIS_ViewerMode.Zoom
            Case botLayer.Name : Me.MenuLayImporta_Click(sender, e)
        End Select

        ' The move mode needs the viewer in Edit mode. This is set last because the earlier steps
        ' always force Select mode.
        If FlagDesenha = Flag.K_Mov Then Me.GIS.Mode = TGIS_ViewerMode.Edit

    End Sub


#End Region


#Region " TracaArea "

    ''' <summary>
    ''' Adds one clicked point to the area-limit polygon. The first call creates the layer and
    ''' shape, and later calls append vertices while TracandoArea is True. A point of exactly (0,0)
    ''' means "merge": the layer and shape are created but no vertex is added, TracandoArea stays
    ''' False, and the viewer is not refreshed.
    ''' </summary>
    Private Sub TracaArea(ByVal pt As TGIS_Point)

        Dim FlagMerge As Boolean
        If pt.X = 0 And pt.Y = 0 Then
            FlagMerge = True
        Else
            FlagMerge = False
        End If

        If Me.TracandoArea Then
            Me.ShpArea.AddPoint(pt)
        Else

            Me.LayArea = New TGIS_LayerVector

            Try
                ' Removes any earlier area layer registered under NomeArea, so only one area layer
                ' exists. Lookup or delete errors are ignored, so a missing layer does not stop
                ' the new one.
                If CType(Me.GIS, TGIS_Viewer).Get(NomeArea) IsNot Nothing Then CType(Me.GIS, TGIS_Viewer).Delete(NomeArea)
            Catch ex As Exception
            End Try
            With Me.LayArea
                .Name = "Area_Limite"
                .Path = "Area_Limite.shp"
                .Caption = .Name
                NomeArea = .Name
            End With

            ' The layer object built above only supplies a name and a path. It is replaced by the
            ' layer GisCreateLayer returns for that path, and everything after this line works on
            ' the returned layer.
            Me.LayArea = TatukGIS.NDK.TGIS_Utils.GisCreateLayer(Me.LayArea.Name, Me.LayArea.Path)
            Me.LayArea.ImportLayer(Me.LayArea, Me.LayArea.Extent, TGIS_ShapeType.Polygon, "", False)

            CType(Me.GIS, TGIS_Viewer).Add(Me.LayArea)

            With Me.LayArea
                ' Lock and Unlock wrap the style changes so they are applied together: a solid
                ' fill in CorArea, a dark blue outline, 40% transparency and no legend entry.
                .Lock()
                With .Params.Area
                    .Color = CorArea
                    .Pattern = TGIS_BrushStyle.Solid
                    .OutlineWidth = -2
                    .OutlineColor = Color.FromArgb(0, 0, 160)
                    .ShowLegend = False
                End With
                .Tag = 1
                .Transparency = 40
                .Unlock()
                NomeArea = .Name
            End With

            ' Area_Km2 is added with 8 digits and 2 decimals, and the new polygon starts at 0.0.
            ' No area value is computed in this routine.
            Me.LayArea.AddField("Area_Km2", TGIS_FieldType.Number, 8, 2)
            Me.ShpArea = Me.LayArea.CreateShape(TGIS_ShapeType.Polygon)
            Me.ShpArea.SetField("Area_Km2", 0.0)

            If Not (FlagMerge) Then
                With Me.ShpArea
                    ' A new part must exist before the first vertex is added. After this,
                    ' TracandoArea routes later clicks to AddPoint on the same shape.
                    .AddPart()
                    .AddPoint(pt)
                End With
                Me.TracandoArea = True
            End If
        End If

        If Not (FlagMerge) Then
            CType(Me.GIS, TGIS_Viewer).Update()

        End If

    End Sub


#End Region


    ' *******************************************************************************
    '   Procedimento      : TracaRede
    '   Data              : 07/2003 
    ' *******************************************************************************
    Private Sub TracaRede(ByVal pt As TGIS_Point)

        Dim SqlCmd As OleDbCommand

        Dim PegaNo As TGIS_Shape
        Dim CnxBD As OleDbConnection
        Dim trans As OleDbTransaction
        Dim layIni As TGIS_LayerVector


        ' FlagDesenha is used directly as an index into this array. Index 0 is a placeholder, and
        ' the node, reservoir and demand prefixes sit at 1 to 3.
        Dim NomesPadroes() As String = New String(3) {"xxx", "No_", "Res_", "Dem_"}
        layIni = Nothing

        Try

            ' The viewer stays locked during every change. The Finally block updates and unlocks
            ' it even when a branch leaves through Exit Sub or an exception.
            CType(Me.GIS, TGIS_Viewer).Lock()

            Select Case FlagDesenha


                ' Clicks in no-draw or move mode do nothing here. They also skip the save flag and
                ' the clearing of results below.
                Case Flag.NaoDesenha, Flag.K_Mov
                    FlagDesenha = Flag.NaoDesenha
                    Exit Sub


                    ' Rede Acqua
                Case Flag.k_No, Flag.K_Res, Flag.K_Dem

                    ' Filtra o Layer a receber o ponto
                    layIni = CType(CType(Me.GIS, TGIS_Viewer).Get(NomeLayer(FlagDesenha)), TGIS_LayerVector)

                    ' The new point goes into the layer named for the current flag. Its NumPonto
                    ' comes from the shared counter Tk_G.LastNumPto, which is incremented first:
                    ' if the counter is 41, this point gets 42.
                    PegaNo = layIni.CreateShape(TGIS_ShapeType.Point)
                    With PegaNo

                        .Lock(TGIS_Lock.Extent)
                        .AddPart()

                        .AddPoint(pt)

                        With Tk_G
                            .LastNumPto += 1
                        End With
                        ' The display name joins the type prefix with the shape's Uid, for example
                        ' "Res_" plus Uid 7 gives "Res_7". NumPonto, not the name, is what links
                        ' refer to.
                        .SetField("Nome", NomesPadroes(FlagDesenha) + PegaNo.Uid.ToString)
                        .SetField("NumPonto", Tk_G.LastNumPto)
                        .SetField("Coord_X", pt.X)
                        .SetField("Coord_Y", pt.Y)
                        .SetField("Tipo", FlagDesenha)
                        ' No
                        If FlagDesenha = Flag.k_No Then
                            .SetField("Qnat", 0)
                            .SetField("Lanc", 0)
                            .SetField("Qual_ConcColi", 0)
                            .SetField("Qual_ConcFosf", 0)
                            .SetField("Qual_ConcDBO", 0)
                            .SetField("Qual_ConcOD", 0)
                            .SetField("Qual_ConcTDS", 0)
                            .SetField("Qual_ConcAlgas", 0)
                            .SetField("Qual_ConcNitro", 0)
                            .SetField("Qual_ConcAmonia", 0)
                            .SetField("Qual_ConcNitri", 0)
                            .SetField("Qual_ConcNitra", 0)
                            .SetField("Qual_ConcTemp", 0)
                            .SetField("Qual_TratColi", 0)
                            .SetField("Qual_TratFosf", 0)
                            .SetField("Qual_TratDBO", 0)
                            .SetField("Qual_TratNitro", 0)
                            .SetField("Qual_CoefAeracao", 0)
                        ElseIf FlagDesenha = Flag.K_Res Then
                            .SetField("Qreg", 0)
                            .SetField("QnatRef", 0)
                            .SetField("Qnat", 0)
                            .SetField("Qual_ConcColi", 0)
                            .SetField("Qual_ConcFosf", 0)
                            .SetField("Qual_ConcDBO", 0)
                            .SetField("Qual_ConcOD", 8)
                            .SetField("Qual_ConcTDS", 0)
                            .SetField("Qual_ConcAlgas", 0)
                            .SetField("Qual_ConcNitro", 0)
                            .SetField("Qual_ConcAmonia", 0)
                            .SetField("Qual_ConcNitri", 0)
                            .SetField("Qual_ConcNitra", 0)
                            .SetField("Qual_ConcTemp", 20)
                            .SetField("Qual_CoefAeracao", 0)
                            .SetField("Volume", 0)
                        ElseIf FlagDesenha = Flag.K_Dem Then
                            .SetField("Dem", 0)
                            .SetField("DemPrior", 1)
                            .SetField("Qnat", 0)
                            .SetField("Lanc", 0)
                            .SetField("PtoLanc", 0)
                            .SetField("Falha", 0)
                            .SetField("Qual_ConcColi", 0)
                            .SetField("Qual_ConcFosf", 0)
                            .SetField("Qual_ConcDBO", 0)
                            .SetField("Qual_ConcOD", 0)
                            .SetField("Qual_ConcTDS", 0)
                            .SetField("Qual_ConcAlgas", 0)
                            .SetField("Qual_ConcNitro", 0)
                            .SetField("Qual_ConcAmonia", 0)
                            .SetField("Qual_ConcNitri", 0)
                            .SetField("Qual_ConcNitra", 0)
                            .SetField("Qual_ConcTemp", 0)
                            .SetField("Qual_TratColi", 0)
                            .SetField("Qual_TratFosf", 0)
                            .SetField("Qual_TratDBO", 0)
                            .SetField("Qual_TratNitro", 0)
                        End If
                        .Unlock()
                    End With


                    ' Salva
                    With layIni
                        ' The layer is saved right after each insertion, so the point is stored
                        ' before any later click.
                        .SaveAll()

                    End With


                Case Flag.K_Link

                    ' Verifica se já existe um no
                    PegaNo = Me.PegaNoAcqua(pt)

                    ' Layer dos links
                    layIni = CType(CType(Me.GIS, TGIS_Viewer).Get(NomeLayer(4)), TGIS_LayerVector)


                    ' A link is drawn over several clicks. The first click must hit a point,
                    ' middle clicks on empty map add vertices, and a click on a different point
                    ' ends the link.
                    If Me.TracandoLink Then  'Iniciou um Link                 

                        If PegaNo Is Nothing Then
                            Me.ShpLnk.AddPoint(pt)
                        ElseIf CType(Me.ShpLnk.GetField("NoIni"), Integer) <> CType(PegaNo.GetField("Numponto"), Integer) Then
                            With Me.ShpLnk
                                ' The end vertex snaps to the point's stored coordinate rather
                                ' than the click, and the end node's NumPonto, type and Uid are
                                ' recorded.
                                .AddPoint(PegaNo.GetPoint(0, 0))
                                .SetField("NoFim", PegaNo.GetField("NumPonto"))

                                ' ##### 34 - Linha que trata o salvamento do código do Tipo de Nó (TipoNoFim) #####
                                ' ######################## ROTINA SUBSTITUÍDA / ADICIONADA ########################

                                .SetField("TipoNoFim", PegaNo.GetField("Tipo"))

                                ' ######################## ROTINA SUBSTITUÍDA / ADICIONADA ########################
                                ' ##### 34 - Linha que trata o salvamento do código do Tipo de Nó (TipoNoFim) #####

                                .SetField("UidNoFim", PegaNo.Uid)

                                ' COMPRIMENTO
                                .SetField("ComprGeo", Me.ShpLnk.Length / 1000)
                                ' Shape length is divided by 1000. A length of 2500 is stored as
                                ' 2.5, and the calculated length starts equal to the geometric
                                ' one.
                                .SetField("ComprCalc", Me.ShpLnk.Length / 1000)
                                ' QUALIDADE DA ÁGUA
                                .SetField("Qref", 0)
                                .SetField("Qrestr", 0)
                                .SetField("Falha", 0)
                                .SetField("Qual_Base", 0)
                                .SetField("Qual_Decliv", 0)
                                .SetField("Qual_Manning", 0.03)
                                .SetField("Qual_Classe", 2)
                                .SetField("Qual_Altitude", 0)
                                .SetField("Qual_T1", 0)
                                .SetField("Qual_T2", 0)
                                .SetField("Qual_CoefColi", 0.5)
                                .SetField("Qual_CoefFosf", 0.5)
                                .SetField("Qual_CoefKd", 0.5)
                                .SetField("Qual_CoefKs", 0.5)
                                ' Fórmula K2
                                .SetField("Qual_FormulaK2", 4)
                                ' velocidades subcríticas
                                .SetField("Qual_CoefK2", 0.5)
                                ' velocidades supercríticas
                                .SetField("Qual_CoefSOD", 0)
                                .SetField("Qual_Gmax", 2.5)
                                .SetField("Qual_Kra", 0.05)
                                .SetField("Qual_Va", 0.3)
                                .SetField("Qual_RoA", 1.6)
                                .SetField("Qual_RoRA", 2)
                                .SetField("Qual_N", 0)
                                .SetField("Qual_P", 0.013)
                                .SetField("Qual_FatorF", 0.4)
                                .SetField("Qual_SD", 1.34)
                                .SetField("Qual_Ia", 400)
                                .SetField("Qual_Il", 400)
                                .SetField("Qual_CoefNitrogenio", 0.5)
                                .SetField("Qual_CoefAmonia", 0.48)
                                .SetField("Qual_CoefNitrito", 0.46)
                                .SetField("Qual_Fnit", 0.6)
                                .SetField("Qual_Ksn", 0.155)
                                .SetField("Qual_Ksp", 0.0255)
                                .SetField("Qual_Veloc", 0)
                            End With

                            ' Clearing TracandoLink ends the link, so the next click starts a new
                            ' one.
                            Me.TracandoLink = False

                            With layIni
                                .SaveAll()
                            End With

                        End If

                    Else

                        ' Checagem se Partiu de um no
                        If PegaNo IsNot Nothing Then
                            ' A link starts only from an existing point. A first click on empty
                            ' map creates nothing.
                            Me.ShpLnk = layIni.CreateShape(TGIS_ShapeType.Arc)
                            With Me.ShpLnk
                                .SetField("Nome", "Link_" + ShpLnk.Uid.ToString)
                                .SetField("NoIni", PegaNo.GetField("NumPonto"))
                                ' ##### 34 - Linha que trata o salvamento do código do Tipo de Nó (TipoNoIni) #####
                                ' ######################## ROTINA SUBSTITUÍDA / ADICIONADA ########################

                                .SetField("TipoNoIni", PegaNo.GetField("Tipo"))

                                ' ######################## ROTINA SUBSTITUÍDA / ADICIONADA ########################
                                ' ##### 34 - Linha que trata o salvamento do código do Tipo de Nó (TipoNoIni) #####
                                .SetField("UidNoIni", PegaNo.Uid)
                                .AddPart()
                                .AddPoint(PegaNo.GetPoint(0, 0))
                                ' The link in progress is styled cyan with width -2 and no symbol.
                                With ShpLnk.Params.Line
                                    .Color = Color.FromArgb(0, 255, 255)
                                    .Width = -2
                                    .Symbol = Nothing
                                End With
                            End With
                            Me.TracandoLink = True
                        End If
                    End If

                ' Delete mode looks for a point first and only then for a link. FlagLink remembers
                ' which was found, because only points need related data cleaned up.
                Case Flag.K_Apaga
                    Dim FlagLink As Boolean = False


                    ' Verifica se já existe um no
                    PegaNo = Me.PegaNoAcqua(pt)

                    If PegaNo Is Nothing Then
                        ' Tenta pegar o link
                        PegaNo = PegaLinkAcqua(pt)
                        FlagLink = Not (PegaNo Is Nothing)
                    End If

                    If Not (PegaNo Is Nothing) Then
                        ' The deletion works on the editable shape returned by MakeEditable, and
                        ' any link in progress is abandoned.
                        PegaNo = PegaNo.MakeEditable()
                        PegaNo.IsSelected = True
                        PegaNo.Invalidate()

                        Me.TracandoLink = False

                        layIni = PegaNo.Layer

                        With PegaNo

                            If Not (FlagLink) Then
                                ' Atualiza tk_dem
                                ApagaLinks(CInt(.GetField("NumPonto")))

                                '' Conexao DirectOle
                                CnxBD = New OleDb.OleDbConnection(CnxString)
                                ' Demand records whose discharge point (PtoLanc) is the deleted
                                ' point are reset to no discharge. The update runs in its own
                                ' transaction and is committed before the connection closes.
                                CnxBD.Open()

                                SqlCmd = New OleDb.OleDbCommand
                                Try
                                SqlCmd.Connection = CnxBD
                                trans = CnxBD.BeginTransaction(IsolationLevel.ReadCommitted)
                                SqlCmd.Transaction = trans

                                ' Atualiza Tabela tk_dem
                                SqlCmd.CommandText = "UPDATE Tk_Dem_FEA SET Lanc = 0, PtoLanc = 0 WHERE PtoLanc = ?"
                                ' OleDb binds "?" placeholders by position, so the parameter name
                                ' does not matter; only the order of added parameters does.
                                SqlCmd.Parameters.AddWithValue("@PtoLanc", CInt(.GetField("NumPonto")))
                                SqlCmd.ExecuteNonQuery()
                                trans.Commit()

                                Finally
                                ' The command is disposed and the connection closed even if the
                                ' update fails. The exception then reaches the outer Catch, and
                                ' the shape is not deleted.
                                SqlCmd.Dispose()
                                CnxBD.Close()
                                End Try
                            End If

                            layIni.Delete(.Uid)
                        End With

                        layIni.SaveAll()
                    End If

                ' Any other flag value shows a "not ready yet" message. The Finally block still
                ' updates and unlocks the viewer.
                Case Else
                    MessageBox.Show("Em elaboração.")
                    Exit Sub
            End Select

            ' Sinaliza existencia de um projeto
            flagPrecisaSalvar = True

            ' Apaga resultados existentes
            ApagaResultados(0)

            ' Acerta menus do módulo de Gerenciamento de Recursos Hídricos
            Me.MenuAcquaResul.Enabled = Tk_G.TemResulAloca Or Tk_G.TemResulQual
            ' The results menu and both related toolbar buttons are enabled only when allocation
            ' or quality results exist. Because of this, clearing results with ApagaResultados(0)
            ' can disable them.
            TBar.Buttons(BtnResul.Name).Enabled = Me.MenuAcquaResul.Enabled
            TBar.Buttons(botResumo.Name).Enabled = Me.MenuAcquaResul.Enabled

        Catch ex As Exception
            MessageBox.Show("Erro na Rotina TracaRede." & Environment.NewLine & ex.Message, _
                              "Mensagem de Erro", _
                              MessageBoxButtons.OK, _
                              MessageBoxIcon.Error)

            ' After an error, a half-drawn link is removed from its layer, so no incomplete arc
            ' stays on the map.
            If Me.TracandoLink Then
                Me.ShpLnk.Layer.Delete(Me.ShpLnk.Uid)
                Me.TracandoLink = False
            End If


        Finally
            ' The update comes before the unlock so all changes made while locked are redrawn in a
            ' single pass.
            CType(Me.GIS, TGIS_Viewer).Update()
            CType(Me.GIS, TGIS_Viewer).Unlock()
        End Try
    End Sub


#Region " Sobre "

    ''' <summary>
    ''' Opens the About window as a modal dialog, which blocks the main form until it is closed.
    ''' </summary>
    Private Sub MenuAjudaSobre_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuAjudaSobre.Click

        Dim Win As New frmSobre
        Win.ShowDialog()

    End Sub


#End Region
End Class
