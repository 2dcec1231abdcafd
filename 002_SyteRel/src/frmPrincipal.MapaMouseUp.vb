' Handles mouse, wheel and key events for the main map, its legend, scale bar and mini map, and
' saves or reopens the network project. A mouse-up on the main map is routed by form-level flags:
' two-click distance measuring, accumulated distance along a clicked polyline, or moving a network
' node and the links attached to it in table Tk_Link_FEA. The handlers share state held on the
' form: PtDist, ShpPontoAcum, ShpLinhaAcum, FlagDesenha and fMiniMove. fncSalvaProjeto and
' Acq_IniciaRede both reload layer 4 before layers 1 to 3 through LeDoWorkBco.
Imports PelsaVex.Uteis.FuncoesComuns
Imports TatukGIS.NDK
Imports SyteRel.Comum.Comum_MdVariaveis
Imports SyteRel.Comum.Comum_MdRotinas

Partial Public Class frmPrincipal
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region


    ''' <summary>
    ''' The modes are checked in a fixed order (distance, accumulated distance, node move), and each
    ''' of the first two ends with Exit Sub, so only one mode acts per click. The mini map is
    ''' resynced before any mode is checked.
    ''' </summary>
    Private Sub GIS_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GIS.MouseUp
        Try
            '---- sincroniza a visão do miniMap
            MiniMapRefresh(GIS, GisM)
            ' Right and middle clicks still resync the mini map but never place measuring points
            ' or move nodes.
            If e.Button = Windows.Forms.MouseButtons.Right OrElse e.Button = Windows.Forms.MouseButtons.Middle Then Exit Sub
            '****************************************************************************************
            '----------------------------------------------------
            '----------  OPÇÃO CALCULAR A DISTÂNCIA -------------
            '----------------------------------------------------
            If PegandoDist Then
                ' Clicks made while zooming or dragging neither add points nor reset the
                ' measurement state.
                If GIS.Mode <> TGIS_ViewerMode.Select Then Exit Sub
                Dim lDist As New TGIS_LayerVector, Res As String
                Dim ShpPt As TGIS_ShapePoint
                ' PtDist at (0,0) is the marker for "no first point yet". It is reset to a default
                ' TGIS_Point after each measurement and after any error.
                If (PtDist.X = 0 AndAlso PtDist.Y = 0) Then 'Primeiro clique
                    Try
                        ' Removes the layer from the previous measurement. The empty Catch covers
                        ' the case where no such layer exists yet, such as the first measurement.
                        GIS.Delete("LayDist")
                    Catch
                    End Try
                    PtDist = GIS.ScreenToMap(TGIS_Utils.Point(e.X, e.Y))

                    With lDist
                        .Name = "LayDist"
                        With .Params.Marker
                            .Style = TGIS_MarkerStyle.Circle
                            .Color = Color.FromArgb(255, 255, 0)
                            .Size = -10
                            .OutlineWidth = -1
                            .ShowLegend = False
                        End With
                        .Params.Line.Style = TGIS_PenStyle.Dot
                    End With

                    GIS.Add(lDist)
                    ShpPt = CType(lDist.CreateShape(TGIS_ShapeType.Point), TGIS_ShapePoint)
                    With ShpPt
                        .Lock(TGIS_Lock.Internal)
                        .AddPart()
                        .AddPoint(PtDist)
                        .Unlock()
                        .Invalidate()
                    End With
                Else  'Segundo clique
                    Dim Pt As TGIS_Point, lShp As TGIS_ShapeArc
                    Pt = GIS.ScreenToMap(TGIS_Utils.Point(e.X, e.Y))
                    ' The second click finds the first click's layer by its name, then adds the
                    ' end marker and a two-point arc from PtDist to the new point.
                    lDist = CType(GIS.Get("LayDist"), TGIS_LayerVector)
                    lShp = CType(lDist.CreateShape(TGIS_ShapeType.Arc), TGIS_ShapeArc)
                    ShpPt = CType(lDist.CreateShape(TGIS_ShapeType.Point), TGIS_ShapePoint)
                    With ShpPt
                        .Lock(TGIS_Lock.Internal)
                        .AddPart()
                        .AddPoint(Pt)
                        .Unlock()
                        .Invalidate()
                    End With
                    With lShp
                        .Lock(TGIS_Lock.Internal)
                        .AddPart()
                        .AddPoint(PtDist)
                        .AddPoint(Pt)
                        .Unlock()
                        .Invalidate()
                    End With
                    ' Lengths over 1000 are shown in km and the rest in m. For example, 1534.2
                    ' gives "1.53 km", 850 gives "850.00 m", and exactly 1000 gives "1000.00 m".
                    If lShp.Length > 1000.0# Then
                        Res = (lShp.Length / 1000).ToString("0.00") & " km"
                    Else
                        Res = lShp.Length.ToString("0.00") & " m"
                    End If
                    MessageBox.Show("Distância = " & Res, "Distância entre dois pontos", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Re-arms the first-click branch. The layer stays on the map until the next
                    ' first click deletes it.
                    PtDist = New TGIS_Point

                    GIS.Update()
                    StatBar.Panels(4).Text = "Clique no primeiro ponto"
                    GIS.Cursor = Cursors.Cross
                End If
                Exit Sub
            End If
            '------------------------------------------------------------------
            '------------- OPÇÃO CALCULAR DISTÂNCIA ACUMULADA -----------------
            '------------------------------------------------------------------
            If PegandoDistAcum Then
                If GIS.Mode <> TGIS_ViewerMode.Select Then Exit Sub
                Dim lDist As New TGIS_LayerVector, Pt As TGIS_Point
                Pt = GIS.ScreenToMap(TGIS_Utils.Point(e.X, e.Y))
                ' A Nothing multipoint starts a new measurement. It replaces any old "LayDistAcum"
                ' layer and creates both shapes once.
                If ShpPontoAcum Is Nothing Then ' Primeiro Ponto
                    Try
                        GIS.Delete("LayDistAcum")
                    Catch
                    End Try
                    With lDist
                        .Name = "LayDistAcum"
                        With .Params.Marker
                            .Style = TGIS_MarkerStyle.Circle
                            .Color = Color.FromArgb(255, 255, 0)
                            .Size = -10
                            .OutlineWidth = -1
                            .ShowLegend = False
                        End With
                        .Params.Line.Style = TGIS_PenStyle.Dot
                    End With
                    GIS.Add(lDist)
                    ShpPontoAcum = CType(lDist.CreateShape(TGIS_ShapeType.MultiPoint), TGIS_ShapeMultiPoint)
                    ShpLinhaAcum = CType(lDist.CreateShape(TGIS_ShapeType.Arc), TGIS_ShapeArc)
                End If
                With ShpPontoAcum
                    .Lock(TGIS_Lock.Internal)
                    ' A part is added only while the shape is empty, so all points go into one
                    ' part and the arc draws as one continuous polyline.
                    If .GetNumPoints = 0 Then .AddPart()
                    .AddPoint(Pt)
                    .Unlock()
                    .Invalidate()
                End With
                With ShpLinhaAcum
                    .Lock(TGIS_Lock.Internal)
                    If .GetNumPoints = 0 Then .AddPart()
                    .AddPoint(Pt)
                    .Unlock()
                    .Invalidate()
                End With
                GIS.Update()
                Exit Sub
            End If
            If FlagDesenha = Flag.K_Mov Then
                Dim Pt As TGIS_Point, Shp As TGIS_Shape, ShpNo As TGIS_ShapePoint
                Dim NoEscolhido As Integer, Lay As TGIS_LayerSqlAbstract
                Dim Cnx As OleDb.OleDbConnection, Cmd As OleDb.OleDbCommand
                Dim Dtrd As OleDb.OleDbDataReader, S As String, Sh As TGIS_ShapeArc
                Pt = GIS.ScreenToMap(TGIS_Utils.Point(e.X, e.Y))
                ' The clicked map point is passed to PegaNoAcqua. If it returns Nothing, no link
                ' is touched, but GIS.SaveAll below still runs.
                ShpNo = CType(PegaNoAcqua(Pt), TGIS_ShapePoint)
                If ShpNo IsNot Nothing Then
                    ' The node's NumPonto value is the key matched against NoIni and NoFim in the
                    ' link table.
                    NoEscolhido = CInt(ShpNo.GetField("NumPonto"))

                    Lay = CType(GIS.Get(NomeLayer(4)), TGIS_LayerSqlAbstract)
                    Cnx = New OleDb.OleDbConnection(CnxString)
                    Cnx.Open()
                    ' Links that start at the node are handled first and passed to SetPoint with
                    ' True. Links that end at it follow with False. Each UID is used as a shape
                    ' uid in layer NomeLayer(4).
                    S = "SELECT UID FROM Tk_Link_FEA WHERE NoIni = " & NoEscolhido.ToString
                    Cmd = New OleDb.OleDbCommand(S, Cnx)
                    Dtrd = Cmd.ExecuteReader()
                    Do While Dtrd.Read

                        Shp = Lay.GetShape(CInt(Dtrd.GetValue(0)))
                        ' The editable copy is given to SetPoint. The shape is then fetched again
                        ' by UID so its length reflects the change.
                        Shp = Shp.MakeEditable
                        SetPoint(Lay, Shp, True, Pt)
                        Shp = Nothing
                        Sh = CType(Lay.GetShape(CInt(Dtrd.GetValue(0))), TGIS_ShapeArc)
                        With Sh
                            ' Both length fields get Length/1000. For example, an arc of length
                            ' 2450 stores 2.45 in ComprGeo and in ComprCalc.
                            .SetField("ComprGeo", .Length / 1000.0#)
                            .SetField("ComprCalc", .Length / 1000.0#)
                        End With
                    Loop
                    Dtrd.Close()
                    S = "SELECT UID FROM Tk_Link_FEA WHERE NoFim = " & NoEscolhido.ToString
                    Cmd = New OleDb.OleDbCommand(S, Cnx)
                    Dtrd = Cmd.ExecuteReader()
                    Do While Dtrd.Read
                        Shp = Lay.GetShape(CInt(Dtrd.GetValue(0)))
                        Shp = Shp.MakeEditable
                        SetPoint(Lay, Shp, False, Pt)
                        Shp = Nothing
                        Sh = CType(Lay.GetShape(CInt(Dtrd.GetValue(0))), TGIS_ShapeArc)
                        With Sh
                            .SetField("ComprGeo", .Length / 1000.0#)
                            .SetField("ComprCalc", .Length / 1000.0#)
                        End With
                    Loop
                    ' The node's stored coordinates come from vertex 0 of part 0 of the picked
                    ' point shape.
                    With ShpNo
                        .SetField("Coord_X", .GetPoint(0, 0).X)
                        .SetField("Coord_Y", .GetPoint(0, 0).Y)
                    End With
                    ' The SQL layer is saved once, after both link loops and the node fields have
                    ' been updated.
                    Lay.SaveAll()
                    Dtrd.Close()
                    Dtrd = Nothing
                    Cmd.Dispose()
                    Cnx.Close()
                End If
                GIS.SaveAll()
            End If
        Catch ex As Exception
            MessageBox.Show("Erro na Rotina GIS_OnMouseUp." _
                                & Environment.NewLine & ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' After any error, distance measuring restarts at the first click.
            PtDist = New TGIS_Point
        End Try

        ' This is reached only by paths that do not Exit Sub: node-move mode, no active mode, or
        ' an exception.
        If GIS.Mode = TGIS_ViewerMode.ZoomEx Then GIS.Update()
    End Sub

    ''' <summary>
    ''' Zoom in multiplies by 1.25 and zoom out by 0.8, so one notch each way returns to the same
    ''' zoom (1.25 × 0.8 = 1). Zooming out to ZoomBase or below snaps to the full extent.
    ''' </summary>
    Private Sub GIS_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GIS.MouseWheel
        With GIS
            If e.Delta > 0 Then
                .Zoom = .Zoom * 1.25
            Else
                .Zoom = .Zoom * 0.8
                If .Zoom <= ZoomBase Then .FullExtent()
            End If
        End With
    End Sub

    ''' <summary>
    ''' Returns True only after saving and reloading succeed. Cancel, an empty file name or an
    ''' exception leave the default False.
    ''' </summary>
    Private Function fncSalvaProjeto(ByVal FlagSaveAs As Boolean) As Boolean
        Dim ex As TGIS_Extent, OldCursor As Object = New Object
        Dim i As Integer
        ex = GIS.Extent
        ' A dialog is shown for Save As or when the project has no file yet. Cancel returns
        ' False and nothing is saved.
        If FlagSaveAs OrElse NomeBcoAcqua = "" Then
            With SaveDlg
                .Filter = "Arquivos de Projeto (*.OutLSDB)|*.OutLSDB"
                .Title = "Salva o projeto atual"
                .DefaultExt = "OutLSDB"
                .CheckFileExists = False
                If .ShowDialog() = DialogResult.Cancel Then
                    Exit Function
                End If
            End With
            ' An empty FileName keeps the current name. If that is also empty, the next check
            ' exits without saving.
            If SaveDlg.FileName <> "" Then
                NomeBcoAcqua = SaveDlg.FileName
            End If
        End If

        If NomeBcoAcqua = "" Then Exit Function
        Try
            ' The boundary area is written before the project when PrecisaGravarArea is set.
            If PrecisaGravarArea Then SalvaAreaLimite()
            SalvaProjeto(GIS, GisM)
            Me.Text = "SyteRel - v. " & Application.ProductVersion & " - " & NomeBcoAcqua
            ' The Finally block pairs this Lock with GIS.Unlock, so the map is unlocked even if
            ' reloading throws.
            GIS.Lock()
            ' Each reloaded layer is also passed to GIS_IncluiExcluiMiniMapa, in the same
            ' 4-then-1-to-3 order used when the network is opened.
            LeDoWorkBco(NomeTabela(4), NomeLayer(4), GIS)
            GIS_IncluiExcluiMiniMapa(NomeLayer(4))
            For i = 1 To 3
                LeDoWorkBco(NomeTabela(i), NomeLayer(i), GIS)
                GIS_IncluiExcluiMiniMapa(NomeLayer(i))
            Next i
            GIS.Update()
            ' After reloading, the view is reset to show the whole extent.
            GIS.VisibleExtent = GIS.Extent
            GIS.Refresh()

            Return True
        Catch ex1 As Exception
            MessageBox.Show("Erro na Rotina SalvaProjeto." _
                & Environment.NewLine & ex1.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            GIS.Unlock()
        End Try
    End Function

    Private Sub GIS_ZoomChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles GIS.ZoomChange
        MiniMapRefresh(GIS, GisM)
    End Sub

    ''' <summary>
    ''' One handler serves the form, the legend and the map. Z switches to zoom mode and changes the
    ''' toolbar icon. P switches to drag mode and clears FlagDesenha. + and - scale the zoom by 1.5
    ''' and 0.66, which are not exact inverses (1.5 × 0.66 = 0.99).
    ''' </summary>
    Private Sub GisLegenda_KeyPressEx(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress, GisLegenda.KeyPressEx, GIS.KeyPressEx
        Select Case e.KeyChar
            Case "Z"c, "z"c
                TBar.Buttons(BtnZoom.Name).ImageIndex = 7
                GIS.Mode = TGIS_ViewerMode.Zoom
            Case "P"c, "p"c
                GIS.Mode = TGIS_ViewerMode.Drag
                FlagDesenha = Flag.NaoDesenha
            Case CHR(ASC("+"c))
                GIS.Zoom = GIS.Zoom * 1.5
            Case CHR(ASC("-"c))
                GIS.Zoom = GIS.Zoom * 0.66
        End Select
    End Sub

    Private Sub GisLegenda_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GisLegenda.MouseUp
        ' The context menu opens 20 pixels right and below the click. If reading the selected
        ' layer's name throws, the select entry shows a prompt and is disabled.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim P As Point
            P = New Point(e.X + 20, e.Y + 20)
            Try
                CtxMenuSeleciona.Text = GisLegenda.GIS_Layer.Name
                CtxMenuSeleciona.Enabled = True
            Catch ex As Exception
                CtxMenuSeleciona.Text = "Seleciona um Layer"
                CtxMenuSeleciona.Enabled = False
            End Try
            CtxMenuLegenda.Show(Me, P)
        End If
    End Sub

    Private Sub GisLegenda_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GisLegenda.MouseWheel
        With GIS
            ' Focus moves to the map so later wheel and key input reach it. The zoom rules match
            ' GIS_MouseWheel.
            .Focus()
            If e.Delta > 0 Then
                .Zoom = .Zoom * 1.25
            Else
                .Zoom = .Zoom * 0.8
                If .Zoom <= ZoomBase Then .FullExtent()
            End If
        End With
    End Sub

    Private Sub GisM_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GisM.MouseDown
        ' Only left or middle presses arm mini-map dragging.
        If e.Button = Windows.Forms.MouseButtons.Right Then Exit Sub
        fMiniMove = True
    End Sub

    Private Sub GisM_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GisM.MouseMove
        ' The rectangle follows the pointer while dragging is armed or Control is held.
        If (Not fMiniMove) AndAlso ModifierKeys <> Keys.Control Then Exit Sub

        Dim Pt As TGIS_Point = GisM.ScreenToMap(TGIS_Utils.Point(e.X, e.Y))
        ' MiniRecalc takes the pointer position and the main map's extent. The result places the
        ' rectangle shape on layer "minimap_rect".
        MiniShp.SetPosition(MiniRecalc(Pt, GIS.Extent),
            CType(GisM.Get("minimap_rect"), TGIS_LayerVector), 5)
        GisM.Update()
        ' With Control held, the main view is moved on every mouse move rather than only on
        ' release.
        If System.Windows.Forms.Control.ModifierKeys = System.Windows.Forms.Keys.Control Then _MouseUp(e.X, e.Y)
    End Sub

    Private Sub GisM_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GisM.MouseUp
        ' Releasing the button applies the final rectangle position through _MouseUp.
        _MouseUp(e.X, e.Y)
    End Sub

    Private Sub GisScale_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GisScale.MouseUp
        ' Clicking the scale bar hands keyboard and wheel focus back to the map.
        GIS.Focus()
    End Sub

    ''' <summary>
    ''' Loads the network layers and enables its commands. Any exception returns False with no
    ''' message, leaving the controls as they were when it failed.
    ''' </summary>
    Private Function Acq_IniciaRede() As Boolean
        Try
            AcertaDimLayersAcquaNet(GIS, GisM)
            Tk_G = LeGeraisDoWorkBco()
            LeDoWorkBco(NomeTabela(4), NomeLayer(4), GIS)
            For i As Integer = 1 To 3
                LeDoWorkBco(NomeTabela(i), NomeLayer(i), GIS)
            Next i
            ' The layers were just read from storage, so there is nothing unsaved yet.
            flagPrecisaSalvar = False
            GIS.Refresh()
            With TBar.Buttons
                ' Toolbar buttons at indexes 19 to 26 are enabled by position, not by name.
                For i As Integer = 19 To 26
                    .Item(i).Enabled = True
                Next i
                ' The results and summary entries are enabled when either result flag is set. Both
                ' toolbar buttons follow MenuAcquaResul.
                MenuAcquaResul.Enabled = (Tk_G.TemResulAloca) Or (Tk_G.TemResulQual)
                MenuAcquaResum.Enabled = (Tk_G.TemResulAloca) Or (Tk_G.TemResulQual)
                .Item(BtnResul.Name).Enabled = MenuAcquaResul.Enabled
                .Item(botResumo.Name).Enabled = MenuAcquaResul.Enabled
            End With
            MenuAcquaDefGer.Enabled = True
            MenuAcquaDados.Enabled = True
            MenuAcquaSalva.Enabled = True
            MenuAcquaSalvaComo.Enabled = True
            MenuAcquaFecha.Enabled = True
            MenuAcquaCalc.Enabled = True
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
