' Handles mouse input on the GIS map control of the main form, where the current state flags
' decide what each click means. GIS_MouseDown uses the middle button to toggle drag and select
' modes. The right button finishes or cancels the current action (area tracing or capture, area
' moving, measurements) or opens dialogs and context menus. The left button feeds points and shape
' picks into those same actions. GIS_MouseMove reports map coordinates, the shape under the cursor
' and live measurement lengths in the status bar. Both handlers share form-level state such as
' ShpArea, LayArea, the Pegando* flags and PtDist with the routines that start these actions.
Imports SyteRel.BaseGis_MdVariaveis
Imports SyteRel.Comum.Comum_MdVariaveis
Imports TatukGIS.NDK
Partial Public Class frmPrincipal
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

#Region "Variables"

#End Region
    ''' <summary>
    ''' Dispatches on button first and then on the state flags in a fixed order. The first matching
    ''' flag wins, so reordering the ElseIf chain changes which action a right-click ends when more
    ''' than one flag is set.
    ''' </summary>
    Private Sub GIS_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GIS.MouseDown
        Dim ptGis As TGIS_Point
        ' The middle button only flips between Drag and Select and returns before the Try, so no
        ' map coordinate is computed and the Finally block does not run.
        If (e.Button = MouseButtons.Middle) Then
            With GIS
                If (.Mode = TGIS_ViewerMode.Drag) Then
                    .Mode = TGIS_ViewerMode.[Select]
                Else
                    .Mode = TGIS_ViewerMode.Drag
                End If
            End With
            Exit Sub
        End If
        Try
            ' Converts the pixel position to map coordinates once. The Acqua lookups and the
            ' tracing routines below receive this point.
            ptGis = GIS.ScreenToMap(TGIS_Utils.Point(e.X, e.Y))
            Select Case e.Button
                Case MouseButtons.Right
                    If TracandoArea Then
                        ' A traced area with fewer than four points, for example after only three
                        ' clicks, is discarded. Its layer, named by NomeArea, is deleted and
                        ' nothing is marked for saving.
                        If (ShpArea.GetNumPoints < 4) Then
                            GIS.Delete(NomeArea)
                            NomeArea = ""
                            PrecisaGravarArea = False
                            GIS.Update()
                        Else
                            NomeArea = LayArea.Name
                            ' Reassigns ShpArea to the layer's shape with the highest Uid, which
                            ' the following Flash, SetField and later move/edit steps act on.
                            ShpArea = CType(LayArea.GetShape(LayArea.GetLastUid), TGIS_ShapePolygon)

                            ShpArea.Flash(2, 50)
                            ' Divides the shape area by 1,000,000, so an area of 2,500,000 is
                            ' written as 2.5 to Area_Km2.
                            ShpArea.SetField("Area_Km2", ShpArea.Area / 1000000)
                            PrecisaGravarArea = True
                            CtxMenuAreaLimApaga.Enabled = True
                            CtxMenuAreaLimDenFor.Enabled = True
                            CtxMenuAreaLimEdita.Enabled = True
                            CtxMenuAreaLimSalva.Enabled = True
                            ctxmnuAreaLimSomatoria.Enabled = True
                            MenuAreaLimApaga.Enabled = True
                            MenuAreaLimDenFor.Enabled = True
                            MenuAreaLimEdita.Enabled = True
                            MenuAreaLimSalva.Enabled = True
                            mnuAreaLimSomatoria.Enabled = True
                        End If
                        ' Both outcomes of tracing end here: the cursor, pointer mode, toolbar
                        ' icon and status text are restored, and the area menus are re-enabled.
                        GIS.Cursor = Cursors.Default
                        TracandoArea = False
                        TipoInfo = Pointer.Informacao
                        ' The TipoInfo enum value is used directly as the toolbar button's image
                        ' index.
                        TBar.Buttons(BtnPointer.Name).ImageIndex = TipoInfo
                        StatBar.Panels(4).Text = ""
                        MenuAreaLim.Enabled = True
                        CtxMenuAreaLim.Enabled = True
                        Exit Sub
                    ElseIf MovendoArea Then
                        MovendoArea = False
                        GIS.Editor.EndEdit()
                        GIS.Mode = TGIS_ViewerMode.[Select]
                        LayArea.SaveAll()
                        Exit Sub
                    ElseIf GIS.Mode = TGIS_ViewerMode.Zoom OrElse GIS.Mode = TGIS_ViewerMode.Drag OrElse GIS.Mode = TGIS_ViewerMode.UserDefined Then
                        GIS.Mode = TGIS_ViewerMode.[Select]
                        Dim ext As TGIS_Extent = GIS.VisibleExtent
                        zp.XMax = ext.XMax
                        zp.XMin = ext.XMin
                        zp.YMax = ext.YMax
                        zp.YMin = ext.YMin
                        Exit Sub
                    ElseIf CapturandoArea Then

                        Dim topology As New TGIS_Topology
                        Dim GeoNew As TGIS_ShapePolygon
                        Dim ext As TGIS_Extent
                        Dim ef As System.Collections.IEnumerator
                        Dim ptArea As TGIS_Point
                        ' ArrayShapes holds the polygons picked with left-clicks while
                        ' CapturandoArea is set. Each one still selected is deselected and unioned
                        ' into ShpArea, so ShpArea accumulates the union of all picks.
                        ef = ArrayShapes.GetEnumerator
                        TracaArea(ptArea)
                        Do While ef.MoveNext()
                            GeoNew = ef.Current
                            If GeoNew.IsSelected Then
                                GeoNew.MakeEditable()
                                GeoNew.IsSelected = False
                                ShpArea = CType(topology.Combine(GeoNew, ShpArea, TGIS_TopologyCombineType.Union, False), TGIS_ShapePolygon)
                            End If
                        Loop
                        ext = ShpArea.Extent
                        GeoNew = Nothing
                        ArrayShapes.Clear()
                        NomeArea = LayArea.Name
                        ShpArea.Flash(2, 50)
                        ' Adds the combined polygon to the area layer, then reassigns ShpArea to
                        ' the layer's shape with the latest Uid, as in the tracing branch.
                        LayArea.AddShape(ShpArea)
                        ShpArea = CType(LayArea.GetShape(LayArea.GetLastUid), TGIS_ShapePolygon)

                        PrecisaGravarArea = True
                        TipoInfo = Pointer.Informacao
                        TBar.Buttons(BtnPointer.Name).ImageIndex = TipoInfo
                        StatBar.Panels(4).Text = ""
                        CapturandoArea = False
                        MenuAreaLim.Enabled = True
                        CtxMenuAreaLim.Enabled = True
                        CtxMenuAreaLimApaga.Enabled = True
                        CtxMenuAreaLimDenFor.Enabled = True
                        CtxMenuAreaLimEdita.Enabled = True
                        CtxMenuAreaLimSalva.Enabled = True
                        ctxmnuAreaLimSomatoria.Enabled = True
                        MenuAreaLimApaga.Enabled = True
                        MenuAreaLimDenFor.Enabled = True
                        MenuAreaLimEdita.Enabled = True
                        MenuAreaLimSalva.Enabled = True
                        mnuAreaLimSomatoria.Enabled = True
                        LayArea.DeselectAll()
                        GIS.Zoom = GIS.Zoom
                        GIS.Cursor = Cursors.Default
                        Exit Sub
                    ElseIf PegandoDistAcum Then
                        ' A right-click during accumulated measurement either restarts or ends the
                        ' mode. If a first point exists, it shows the total, deletes the temporary
                        ' line and point, and waits for a new first point. If no point was clicked
                        ' yet, the mode ends and the layer is removed.
                        PegandoDistAcum = Not ShpPontoAcum Is Nothing
                        If PegandoDistAcum Then
                            Dim strAux As String
                            ' Lengths above 1000 are shown in km, otherwise in m. For example,
                            ' 1500 gives "1.50 km" and exactly 1000 gives "1000.00 m".
                            If ShpLinhaAcum.Length > 1000 Then
                                strAux = (ShpLinhaAcum.Length / 1000).ToString("0.00") & " km"
                            Else
                                strAux = ShpLinhaAcum.Length.ToString("0.00") & " m"
                            End If
                            MessageBox.Show("Distância Acumulada = " & strAux, "Distância ", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ShpLinhaAcum.Delete()
                            ShpLinhaAcum = Nothing
                            ShpPontoAcum.Delete()
                            ShpPontoAcum = Nothing
                            GIS.Cursor = Cursors.Cross
                            GIS.Update()
                            StatBar.Panels(4).Text = "Clique no primeiro ponto."
                        Else
                            StatBar.Panels(4).Text = ""
                            GIS.Cursor = Cursors.Default
                            ' The empty Catch lets the mode end even if deleting or redrawing the
                            ' layer fails.
                            Try
                                GIS.Delete("LayDistAcum")
                                GIS.Update()
                            Catch
                            End Try
                        End If
                        Exit Sub
                    ElseIf PegandoDist OrElse PegandoCompr OrElse PegandoArea OrElse CapturandoArea Then
                        PegandoDist = False
                        PegandoCompr = False
                        PegandoArea = False
                        CapturandoArea = False
                        StatBar.Panels(4).Text = ""
                        GIS.Cursor = Cursors.Default
                        Try
                            GIS.Delete("LayDist")
                            GIS.Update()
                        Catch
                        End Try
                        Exit Sub
                    ElseIf MenuAcquaFecha.Enabled Then
                        Dim shp As TGIS_Shape = PegaNoAcqua(ptGis)
                        Dim dadDem As frmDadDem
                        Dim dadRes As frmDadRes
                        Dim dadLnk As frmDadLnk
                        If Not shp Is Nothing Then
                            PtoClicado = shp.GetField("NumPonto")
                            ' The node's Tipo field selects the dialog. Values 1 and 3 both use
                            ' frmDadDem with that value as its argument, and 2 uses frmDadRes. Any
                            ' other value opens nothing.
                            Select Case CInt(shp.GetField("Tipo"))
                                Case 1
                                    GIS.Lock()
                                    dadDem = New frmDadDem(1)
                                    dadDem.Shp = shp
                                    If dadDem.ShowDialog = DialogResult.OK Then
                                        ' For Tipo 1 and 2, the result and summary commands are
                                        ' enabled if either TemResulAloca or TemResulQual is set.
                                        ' For Tipo 3 and for links, only TemResulAloca counts.
                                        MenuAcquaResul.Enabled = Tk_G.TemResulAloca Or Tk_G.TemResulQual
                                        MenuAcquaResum.Enabled = Tk_G.TemResulAloca Or Tk_G.TemResulQual
                                        TBar.Buttons(BtnResul.Name).Enabled = MenuAcquaResul.Enabled
                                        TBar.Buttons(botResumo.Name).Enabled = MenuAcquaResul.Enabled
                                    End If
                                    GIS.SaveAll()
                                    GIS.Update()
                                    GIS.Unlock()
                                Case 2
                                    GIS.Lock()
                                    dadRes = New frmDadRes
                                    dadRes.Shp = shp
                                    dadRes.GIS = GIS
                                    If dadRes.ShowDialog = DialogResult.OK Then
                                        MenuAcquaResul.Enabled = Tk_G.TemResulAloca Or Tk_G.TemResulQual
                                        MenuAcquaResum.Enabled = Tk_G.TemResulAloca Or Tk_G.TemResulQual
                                        TBar.Buttons(BtnResul.Name).Enabled = MenuAcquaResul.Enabled
                                        TBar.Buttons(botResumo.Name).Enabled = MenuAcquaResul.Enabled
                                    End If
                                    GIS.SaveAll()
                                    GIS.Unlock()
                                    GIS.Update()
                                Case 3
                                    GIS.Lock()
                                    dadDem = New frmDadDem(3)
                                    dadDem.Shp = shp
                                    dadDem.GIS = GIS
                                    If dadDem.ShowDialog = DialogResult.OK Then
                                        MenuAcquaResul.Enabled = Tk_G.TemResulAloca
                                        MenuAcquaResum.Enabled = Tk_G.TemResulAloca
                                        TBar.Buttons(BtnResul.Name).Enabled = MenuAcquaResul.Enabled
                                        TBar.Buttons(botResumo.Name).Enabled = MenuAcquaResul.Enabled
                                    End If
                                    GIS.SaveAll()
                                    GIS.Unlock()
                                    GIS.Update()
                            End Select
                        Else
                            ' No node was hit, so the click is tested against links. The Uid of
                            ' the link found is kept in LnkClicado.
                            GIS.Lock()
                            shp = PegaLinkAcqua(ptGis)
                            If Not shp Is Nothing Then
                                LnkClicado = shp.Uid
                                dadLnk = New frmDadLnk
                                dadLnk.Shp = shp
                                If dadLnk.ShowDialog = DialogResult.OK Then
                                    MenuAcquaResul.Enabled = Tk_G.TemResulAloca
                                    MenuAcquaResum.Enabled = Tk_G.TemResulAloca
                                    TBar.Buttons(BtnResul.Name).Enabled = MenuAcquaResul.Enabled
                                    TBar.Buttons(botResumo.Name).Enabled = MenuAcquaResul.Enabled
                                End If
                                GIS.Update()
                                GIS.Unlock()
                                GIS.SaveAll()
                            Else
                                GIS.Lock()
                                With GIS
                                    If .Mode = TGIS_ViewerMode.Zoom OrElse .Mode = TGIS_ViewerMode.Drag Then
                                        .Mode = TGIS_ViewerMode.[Select]
                                    Else
                                        .ContextMenu = CtxMenuBot2
                                        ' The menu position is the click point shifted by the
                                        ' control's Left and Top, which turns control coordinates
                                        ' into form coordinates for Show(Me, ...). The menu is
                                        ' attached to the control only for this call.
                                        .ContextMenu.Show(Me, New Drawing.Point(e.X + GIS.Left, e.Y + GIS.Top + 40))
                                        .ContextMenu = Nothing
                                    End If
                                End With
                                GIS.Update()
                                GIS.Unlock()
                            End If
                        End If
                        Exit Sub
                    ElseIf GIS.Mode <> TGIS_ViewerMode.Edit Then
                        CtxMenuAreaLimEdita.Enabled = (NomeArea <> "")
                        CtxMenuAreaLimApaga.Enabled = CtxMenuAreaLimEdita.Enabled
                        CtxMenuAreaLimDenFor.Enabled = CtxMenuAreaLimEdita.Enabled
                        ctxmnuAreaLimSomatoria.Enabled = CtxMenuAreaLimEdita.Enabled
                        CtxMenuAreaLimSalva.Enabled = PrecisaGravarArea
                        With GIS
                            .ContextMenu = CtxMenuBot2
                            .ContextMenu.Show(Me, New Drawing.Point(e.X + GIS.Left, e.Y + GIS.Top + 40))
                            .ContextMenu = Nothing
                        End With
                    End If
                Case MouseButtons.Left
                    ' Left clicks are ignored here while either distance measurement is active.
                    If PegandoDist OrElse PegandoDistAcum Then
                        Exit Sub
                    End If
                    Select Case GIS.Mode
                        Case TGIS_ViewerMode.[Select]
                            ' In Select mode, network drawing takes precedence over area tracing,
                            ' and both take precedence over picking a shape under the cursor.
                            If FlagDesenha > 0 Then
                                TracaRede(ptGis)
                            ElseIf TipoInfo = Pointer.Area Then
                                TracaArea(ptGis)
                            Else
                                Dim Shape As TGIS_Shape
                                Shape = LocateSeletivo(e.X, e.Y)
                                If Shape Is Nothing Then Exit Sub
                                ' The length is always reported in km, with no metre fallback: for
                                ' example, 12345 gives "12.35 km".
                                If PegandoCompr AndAlso Shape.ShapeType = TGIS_ShapeType.Arc Then
                                    Shape.Flash()
                                    MessageBox.Show("Comprimento = " & (Shape.Length / 1000).ToString("0.00") & " km.", "Comprimento de uma linha", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    GIS.Cursor = Cursors.Cross
                                    Exit Sub
                                ElseIf PegandoArea AndAlso Shape.ShapeType = TGIS_ShapeType.Polygon Then
                                    Shape.Flash()
                                    MessageBox.Show("Área = " & (Shape.Area / 1000000).ToString("0.00") & " km².", "Área de um polígono", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Sub
                                ElseIf CapturandoArea AndAlso Shape.ShapeType = TGIS_ShapeType.Polygon Then
                                    ' Works on the editable version of the picked polygon. It is
                                    ' added to ArrayShapes only when not already selected, so
                                    ' clicking the same polygon twice does not add it twice.
                                    Shape = Shape.MakeEditable
                                    If Not Shape.IsSelected Then
                                        With Shape
                                            .IsSelected = Not .IsSelected
                                            .Invalidate()
                                        End With
                                        ArrayShapes.Add(Shape)
                                    End If
                                    Shape = Nothing
                                    Exit Sub
                                ElseIf (PegandoArea Or PegandoCompr Or PegandoDist Or PegandoDistAcum) = False Then
                                    ProcessaTipoInfo(Shape, ModifierKeys = Keys.Shift)
                                End If
                            End If
                        Case TGIS_ViewerMode.Edit
                            Dim Shape As TGIS_Shape
                            ' In Edit mode, K_Mov starts editing the Acqua node under the cursor,
                            ' snapped to its own layer, and marks the network as needing a save.
                            ' Otherwise, when MovendoArea is set, the current area shape is edited
                            ' instead.
                            If FlagDesenha = Flag.K_Mov Then
                                Shape = PegaNoAcqua(ptGis)
                                If Not Shape Is Nothing Then
                                    GIS.Editor.EditShape(Shape, 0)
                                    GIS.Editor.SnapLayer = Shape.Layer
                                    flagPrecisaSalvar = True
                                End If
                            ElseIf MovendoArea = True Then
                                GIS.Editor.EditShape(ShpArea, 0)
                                GIS.Editor.SnapLayer = ShpArea.Layer
                            End If
                    End Select
            End Select
        Catch ex As Exception
            ' Any exception in the handler is reported in a message box and the event ends.
            MessageBox.Show("Erro na Rotina Gis_OnMouseDown." & System.Environment.NewLine & _
            ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The Finally block also runs after the Exit Sub statements inside the Try, so this
            ' Unlock follows every branch that entered the Try.
            GIS.Unlock()
        End Try
        GIS.Unlock()
    End Sub
    Private Sub GIS_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GIS.MouseMove
        ' No status updates happen while editing, so the editor's drag handling is left alone.
        If GIS.Mode = TGIS_ViewerMode.Edit Then Exit Sub
        Dim gisShp As TGIS_Shape
        Dim ptGis As TGIS_Point
        Try
            ptGis = GIS.ScreenToMap(TGIS_Utils.Point(e.X, e.Y))
            ' The search tolerance is 5 divided by the current zoom. For example, a zoom of 0.5
            ' gives a tolerance of 10 map units.
            gisShp = GIS.Locate(ptGis, 5 / GIS.Zoom)
            If gisShp Is Nothing Then
                StatBar.Panels(0).Text = ""
            Else
                ' The status panel shows the NOME field of the located shape, and is cleared when
                ' no shape is found.
                StatBar.Panels(0).Text = gisShp.GetField("NOME")
            End If
            ' The coordinates use grouped formatting with the current culture's separators. For
            ' example, 7654321.5 is shown as 7,654,321.50 in an English culture.
            StatBar.Panels(1).Text = " UTM_E: " & ptGis.X.ToString("###,###,##0.00")
            StatBar.Panels(2).Text = " UTM_N: " & ptGis.Y.ToString("###,###,##0.00")
            If TracandoLink Then
                Dim ptAux As TGIS_Point
                Dim lnkAux As TGIS_ShapeArc = ShpLnk
                Dim dist As Double = lnkAux.Length
                ptAux = lnkAux.GetLastPoint
                ' The live link length is the length already drawn plus the straight distance from
                ' its last vertex to the cursor. For example, 800 plus the distance from (0,0) to
                ' (300,400), which is 500, gives 1300, shown as "1.30 km".
                dist = dist + Math.Sqrt((ptAux.X - ptGis.X) ^ 2 + (ptAux.Y - ptGis.Y) ^ 2)
                Dim dst As String
                If dist > 1000 Then
                    dst = (dist / 1000).ToString("#0.00") & " km"
                Else
                    dst = dist.ToString("#0.00") & " m"
                End If
                StatBar.Panels(4).Text = ("Compr.Link = " & dst)
                lnkAux = Nothing
            ElseIf PegandoDist Then
                ' A PtDist of (0,0) is treated as "no first point yet", so nothing is shown until
                ' the first click sets it.
                If Not (PtDist.X = 0 AndAlso PtDist.Y = 0) Then
                    Dim strAux As String
                    Dim distNova As Double = Math.Sqrt((PtDist.X - ptGis.X) ^ 2 + (PtDist.Y - ptGis.Y) ^ 2)
                    If distNova > 1000 Then
                        strAux = (distNova / 1000).ToString("0.00") & " km"
                    Else
                        strAux = distNova.ToString("0.00") & " m"
                    End If
                    StatBar.Panels(4).Text = ("Distância = " & strAux)
                End If
            ElseIf PegandoDistAcum AndAlso Not ShpLinhaAcum Is Nothing Then
                Dim strAux As String
                Dim distNova As Double = ShpLinhaAcum.Length
                If distNova > 1000 Then
                    strAux = (distNova / 1000).ToString("0.00") & " km"
                Else
                    strAux = distNova.ToString("0.00") & " m"
                End If
                StatBar.Panels(4).Text = ("Dist. Acum. = " & strAux)
            End If
        Catch
        End Try
    End Sub

End Class
