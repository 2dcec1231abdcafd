''' <summary>
''' Helpers for a GIS main window built on TatukGIS viewers and an OLE DB database: they create,
''' register, open and style SQL layers, keep a mini-map in step with the main map, pan the view and
''' fill list controls with layer names. The Nome_Layer table links each display name (Nome_Feicao)
''' to its storage table (Nome_Table); GravaFeicao writes that link through InsereNomeLayer, and
''' GetNomesTabLayer, LeDoBancoTTKLS and AtualizaListaLayers_List read it back. Layers saved by
''' GravaFeicao or opened by LeDoBancoTTKLS get a .ttkls file under WorkPath from GravaTTKLS.
''' AjustaParametros picks a layer's symbology by its Name, so the name has to be set before
''' styling. MiniMapRefresh stores the visible rectangle in the shared MiniShp shape, and MiniRecalc
''' later reads that shape corner by corner.
''' </summary>
Public Module BaseGis_MdRotinas

    ''' <summary>
    ''' Writes the main viewer's current extent into the XMIN, XMAX, YMIN and YMAX columns of
    ''' ttkGISLayerSQL. The UPDATE has no WHERE clause, so every row gets the same bounds. Nothing
    ''' happens when the viewer holds no layers. The bounds are stored as text from Double.ToString,
    ''' so their format follows the current culture.
    ''' </summary>
    Public Sub AcertaDimLayersAcquaNet(ByVal GisViewer As TatukGIS.NDK.TGIS_ViewerWnd, ByVal GisMiniViewer As TatukGIS.NDK.TGIS_ViewerWnd)
        Try
            'Corrige as dimensões dos Layers ligados ao AcquaNet para permitir inserir novos elementos no futuro

            If GisViewer.Items.Count > 0 Then
                Dim ExtApoio As TatukGIS.NDK.TGIS_Extent
                Dim NovoXMin As Double, NovoXMax As Double, NovoYMin As Double, NovoYMax As Double

                ExtApoio = GisViewer.Extent
                NovoXMin = ExtApoio.XMin
                NovoXMax = ExtApoio.XMax
                NovoYMin = ExtApoio.YMin
                NovoYMax = ExtApoio.YMax

                Dim OleDbConn As New OleDb.OleDbConnection(Comum.Comum_MdVariaveis.CnxString)
                OleDbConn.Open()

                Dim c As New OleDb.OleDbCommand
                c.Connection = OleDbConn
                ' The single UPDATE runs in a ReadCommitted transaction that is committed right
                ' after it. If ExecuteNonQuery throws, the commit is never reached and the catch
                ' below shows the message.
                Dim OleDbTrans As OleDb.OleDbTransaction = OleDbConn.BeginTransaction(IsolationLevel.ReadCommitted)
                c.Transaction = OleDbTrans
                c.CommandText = "UPDATE ttkGISLayerSQL SET XMIN = '" & _
                                NovoXMin.ToString & "', XMAX = '" & _
                                NovoXMax.ToString & "', YMIN = '" & _
                                NovoYMin.ToString & "', YMAX = '" & _
                                NovoYMax.ToString & "'"

                c.ExecuteNonQuery()
                OleDbTrans.Commit()
                c.Dispose()
                OleDbConn.Close()
            End If

        Catch ex As System.Exception
            MessageBox.Show("Erro na rotina AcertaLayersAcquaNet." & Environment.NewLine & ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Turns a user-given name into a table-safe identifier. It lowercases the name, maps the
    ''' listed accented vowels and ç to plain letters, and then swaps every other character that is
    ''' not a letter or digit for an underscore. For example, "Área Sul-1" becomes "area sul-1" and
    ''' then "area_sul_1". An empty name gives an empty string.
    ''' </summary>
    Public Function AcertaNome(ByVal Nome As String) As String
        'Retira espaços, acentos, entupe-el (piriri), da Nome definido pelo usuário

        Dim Teste As String = ""
        ' Lowercasing comes first so that capital accented letters such as "Á" are caught by the
        ' lowercase replacements below.
        Nome = Nome.ToLower
        Nome = Nome.Replace("ã", "a")
        Nome = Nome.Replace("â", "a")
        Nome = Nome.Replace("á", "a")
        Nome = Nome.Replace("à", "a")
        Nome = Nome.Replace("é", "e")
        Nome = Nome.Replace("ê", "e")
        Nome = Nome.Replace("í", "i")
        Nome = Nome.Replace("ô", "o")
        Nome = Nome.Replace("õ", "o")
        Nome = Nome.Replace("ó", "o")
        Nome = Nome.Replace("ú", "u")
        Nome = Nome.Replace("ü", "u")
        Nome = Nome.Replace("ç", "c")

        Dim N1 As Integer
        For N1 = 0 To Nome.Length - 1
            ' Accented letters missing from the list above, such as "è", still count as letters
            ' and pass through unchanged. Spaces, hyphens and punctuation become underscores.
            If Char.IsLetterOrDigit(Nome.Chars(N1)) Then
                Teste &= CType(Nome.Chars(N1), String)
            Else
                Teste &= "_" 'Just replace with the underscore.
            End If
        Next N1
        Return Teste
    End Function

    ''' <summary>
    ''' Applies fixed symbology to a layer, chosen by comparing its Name against NomeArea and the
    ''' NomeLayer entries. A name that matches none is left untouched, and if two of those names are
    ''' equal only the first matching Case runs. Callers therefore set Name before calling. Most
    ''' cases replace the layer's params with query-driven sections, one per value range of a field.
    ''' </summary>
    Public Sub AjustaParametros(ByRef Tk_LaySqlA As TatukGIS.NDK.TGIS_LayerSqlAdo) 'Seta parametos do Layer

        'Parametros de Layer que pode ser Ativo ou Inativo
        Dim SymbList As New TatukGIS.NDK.TGIS_SymbolList

        Select Case Tk_LaySqlA.Name
            Case NomeArea
                ' Only the area case wraps its edits in Lock/Unlock, and only it sets Tag to 1 and
                ' the transparency to 40.
                With Tk_LaySqlA
                    .Lock()
                    With .Params.Area
                        .Color = CorArea
                        .Pattern = TatukGIS.NDK.TGIS_BrushStyle.TGIS_BrushStyleSolid
                        .OutlineWidth = -2
                        .OutlineColor = Color.FromArgb(0, 0, 160)
                    End With
                    .Tag = 1  '1 => layer de poligono, que oferece a possibilidade de zoom, por exemplo.
                    .Transparency = 40
                    .Unlock()
                End With

            Case NomeLayer(3) 'Falha

                ' Clearing only when more than one section exists means repeated calls end with
                ' the same section count. A fresh layer keeps its default section and gains four.
                ' A second call clears back to one and adds four again.
                If Tk_LaySqlA.ParamsList.Count > 1 Then
                    Tk_LaySqlA.ParamsList.Clear() 'Apaga os parametros, mas deixa um default
                End If
                ' The four sections split Falha into contiguous ranges: exactly 0, above 0 up to
                ' 0.2, above 0.2 up to 0.5, and above 0.5. A value of 0.3 falls only in the third
                ' range, while a negative Falha matches no section.
                Dim Secao1 As New TatukGIS.NDK.TGIS_ParamsSectionVector
                Dim Secao2 As New TatukGIS.NDK.TGIS_ParamsSectionVector
                Dim Secao3 As New TatukGIS.NDK.TGIS_ParamsSectionVector
                Dim Secao4 As New TatukGIS.NDK.TGIS_ParamsSectionVector

                ' Secao1 is filled completely first because Secao2 to Secao4 copy its marker and
                ' label settings. Changing a shared style here changes it in all four sections.
                With Secao1
                    .Query = "Falha = 0"
                    ' The legend text is the query itself, for example "Falha = 0".
                    .Legend = .Query
                    'Marker('Style','Size', 'SymbolRotate', 'OutlineStyle', 'OutlineWidth', 'OutlineColor', 'OutlinePattern' e 'Smart_Size'.)
                    With .Marker
                        .Style = TatukGIS.NDK.TGIS_MarkerStyle.TGIS_MarkerStyleBox
                        .Color = Color.FromArgb(0, 255, 0)
                        ' Marker size grows with the IconSize setting. IconSize 3 gives -4 - 6 =
                        ' -10, and IconSize 0 gives -4.
                        .Size = -4 - (2 * Comum.Comum_MdVariaveis.Tk_G.IconSize)
                        .Pattern = TatukGIS.NDK.TGIS_BrushStyle.TGIS_BrushStyleSolid
                        .SymbolRotate = 0
                        .OutlineStyle = TatukGIS.NDK.TGIS_PenStyle.TGIS_PenStyleSolid
                        .OutlineWidth = -1
                        .OutlineColor = Color.FromArgb(0, 0, 0)
                        .OutlinePattern = TatukGIS.NDK.TGIS_BrushStyle.TGIS_BrushStyleSolid
                        .SmartSize = -2
                        .ShowLegend = True
                    End With
                    With .Labels
                        ' With ComLabel off, the label field is the empty string, so no attribute
                        ' is bound to the labels.
                        If Comum.Comum_MdVariaveis.Tk_G.ComLabel Then
                            .Field = "Nome".ToString
                        Else
                            .Field = "".ToString
                        End If
                        .Color = Color.FromArgb(255, 255, 255)
                        .OutlinePattern = TatukGIS.NDK.TGIS_BrushStyle.TGIS_BrushStyleClear
                        .Pattern = TatukGIS.NDK.TGIS_BrushStyle.TGIS_BrushStyleClear
                        .Position = TatukGIS.NDK.TGIS_LabelPositions.TGIS_LabelPositionUpCenter
                    End With
                    ' Every section follows the same pair of calls, ParamsList.Add and then
                    ' assignment to Params. Keep that order when adding a range.
                    Tk_LaySqlA.ParamsList.Add()
                    'Tem que forçar um refresh para acertar o Params(0)
                    Tk_LaySqlA.Params = Secao1
                End With

                With Secao2
                    ' Marker colors run green, yellow, orange and red across the four ranges in
                    ' ascending order of Falha.
                    .Query = "Falha > 0 and Falha <= 0.2"
                    .Legend = .Query
                    With .Marker
                        .Style = Secao1.Marker.Style
                        .Color = Color.FromArgb(255, 255, 0)
                        .Size = Secao1.Marker.Size
                        .Pattern = Secao1.Marker.Pattern
                        .SymbolRotate = Secao1.Marker.SymbolRotate
                        .OutlineStyle = Secao1.Marker.OutlineStyle
                        .OutlineWidth = Secao1.Marker.OutlineWidth
                        .OutlineColor = Secao1.Marker.OutlineColor
                        .OutlinePattern = Secao1.Marker.OutlinePattern
                        .SmartSize = Secao1.Marker.SmartSize
                        .ShowLegend = True
                    End With
                    With .Labels
                        .Field = Secao1.Labels.Field
                        .Color = Secao1.Labels.Color
                        .OutlinePattern = Secao1.Labels.OutlinePattern
                        .Pattern = Secao1.Labels.Pattern
                        .Position = Secao1.Labels.Position
                    End With
                    Tk_LaySqlA.ParamsList.Add()
                    Tk_LaySqlA.Params = Secao2
                End With

                With Secao3
                    .Query = "Falha > 0.2 and Falha <= 0.5"
                    .Legend = .Query
                    With .Marker
                        .Style = Secao1.Marker.Style
                        .Color = Color.FromArgb(255, 192, 0)
                        .Size = Secao1.Marker.Size
                        .Pattern = Secao1.Marker.Pattern
                        .SymbolRotate = Secao1.Marker.SymbolRotate
                        .OutlineStyle = Secao1.Marker.OutlineStyle
                        .OutlineWidth = Secao1.Marker.OutlineWidth
                        .OutlineColor = Secao1.Marker.OutlineColor
                        .OutlinePattern = Secao1.Marker.OutlinePattern
                        .SmartSize = Secao1.Marker.SmartSize
                        .ShowLegend = True
                    End With
                    With .Labels
                        .Field = Secao1.Labels.Field
                        .Color = Secao1.Labels.Color
                        .OutlinePattern = Secao1.Labels.OutlinePattern
                        .Pattern = Secao1.Labels.Pattern
                        .Position = Secao1.Labels.Position
                    End With
                    Tk_LaySqlA.ParamsList.Add()
                    Tk_LaySqlA.Params = Secao3
                End With

                With Secao4
                    .Query = "Falha > 0.5"
                    .Legend = .Query
                    With .Marker
                        .Style = Secao1.Marker.Style
                        .Color = Color.FromArgb(255, 0, 0)
                        .Size = Secao1.Marker.Size
                        .Pattern = Secao1.Marker.Pattern
                        .SymbolRotate = Secao1.Marker.SymbolRotate
                        .OutlineStyle = Secao1.Marker.OutlineStyle
                        .OutlineWidth = Secao1.Marker.OutlineWidth
                        .OutlineColor = Secao1.Marker.OutlineColor
                        .OutlinePattern = Secao1.Marker.OutlinePattern
                        .SmartSize = Secao1.Marker.SmartSize
                        .ShowLegend = True
                    End With
                    With .Labels
                        .Field = Secao1.Labels.Field
                        .Color = Secao1.Labels.Color
                        .OutlinePattern = Secao1.Labels.OutlinePattern
                        .Pattern = Secao1.Labels.Pattern
                        .Position = Secao1.Labels.Position
                    End With
                    Tk_LaySqlA.ParamsList.Add()
                    Tk_LaySqlA.Params = Secao4
                End With
            ' Lanc splits into two sections: exactly 0 draws red circles and anything above 0
            ' draws grey ones. A negative value matches neither section.
            Case NomeLayer(1) 'Lançamentos
                If Tk_LaySqlA.ParamsList.Count > 1 Then
                    Tk_LaySqlA.ParamsList.Clear() 'Apaga os parametros, mas deixa um default
                End If
                Dim Secao1 As New TatukGIS.NDK.TGIS_ParamsSectionVector
                Dim Secao2 As New TatukGIS.NDK.TGIS_ParamsSectionVector

                With Secao1
                    .Query = "Lanc = 0"
                    .Legend = .Query
                    With .Marker
                        .Style = TatukGIS.NDK.TGIS_MarkerStyle.TGIS_MarkerStyleCircle
                        .Color = Color.FromArgb(255, 0, 0)
                        .Size = -4 - (2 * Comum.Comum_MdVariaveis.Tk_G.IconSize)
                        .Pattern = TatukGIS.NDK.TGIS_BrushStyle.TGIS_BrushStyleSolid
                        .SymbolRotate = 0
                        .OutlineStyle = TatukGIS.NDK.TGIS_PenStyle.TGIS_PenStyleSolid
                        .OutlineWidth = -1
                        .OutlineColor = Color.FromArgb(0, 0, 0)
                        .OutlinePattern = TatukGIS.NDK.TGIS_BrushStyle.TGIS_BrushStyleSolid
                        .SmartSize = -2
                        .ShowLegend = True
                    End With
                    With .Labels
                        If Comum.Comum_MdVariaveis.Tk_G.ComLabel Then
                            .Field = "Nome".ToString
                        Else
                            .Field = "".ToString
                        End If
                        .Color = Color.FromArgb(255, 255, 255)
                        .OutlinePattern = TatukGIS.NDK.TGIS_BrushStyle.TGIS_BrushStyleClear
                        .Pattern = TatukGIS.NDK.TGIS_BrushStyle.TGIS_BrushStyleClear
                        .Position = TatukGIS.NDK.TGIS_LabelPositions.TGIS_LabelPositionUpCenter
                    End With
                    Tk_LaySqlA.ParamsList.Add()
                    'Tem que forçar um refresh para acertar o Params(0)
                    Tk_LaySqlA.Params = Secao1
                End With

                With Secao2
                    .Query = "Lanc > 0"
                    .Legend = .Query
                    With .Marker
                        .Style = Secao1.Marker.Style
                        .Color = Color.FromArgb(192, 192, 192)
                        .Size = Secao1.Marker.Size
                        .Pattern = Secao1.Marker.Pattern
                        .SymbolRotate = Secao1.Marker.SymbolRotate
                        .OutlineStyle = Secao1.Marker.OutlineStyle
                        .OutlineWidth = Secao1.Marker.OutlineWidth
                        .OutlineColor = Secao1.Marker.OutlineColor
                        .OutlinePattern = Secao1.Marker.OutlinePattern
                        .SmartSize = Secao1.Marker.SmartSize
                        .ShowLegend = True
                    End With
                    With .Labels
                        .Field = Secao1.Labels.Field
                        .Color = Secao1.Labels.Color
                        .OutlinePattern = Secao1.Labels.OutlinePattern
                        .Pattern = Secao1.Labels.Pattern
                        .Position = Secao1.Labels.Position
                    End With
                    Tk_LaySqlA.ParamsList.Add()
                    Tk_LaySqlA.Params = Secao2
                End With

            ' This case builds no sections. It edits the layer's current Params directly, so any
            ' sections already in ParamsList are kept.
            Case NomeLayer(2) 'Rgh

                With Tk_LaySqlA.Params.Marker
                    .Style = TatukGIS.NDK.TGIS_MarkerStyle.TGIS_MarkerStyleTriangleLeft
                    .Color = Color.FromArgb(0, 0, 255)
                    .Size = -4 - (2 * Comum.Comum_MdVariaveis.Tk_G.IconSize)
                    .Pattern = TatukGIS.NDK.TGIS_BrushStyle.TGIS_BrushStyleSolid
                    .SymbolRotate = 0
                    .OutlineStyle = TatukGIS.NDK.TGIS_PenStyle.TGIS_PenStyleSolid
                    .OutlineWidth = -1
                    .OutlineColor = Color.FromArgb(0, 0, 0)
                    .OutlinePattern = TatukGIS.NDK.TGIS_BrushStyle.TGIS_BrushStyleSolid
                    .SmartSize = -2
                    .ShowLegend = True
                End With
                With Tk_LaySqlA.Params.Labels
                    If Comum.Comum_MdVariaveis.Tk_G.ComLabel Then
                        .Field = "Nome".ToString
                    Else
                        .Field = "".ToString
                    End If
                    .Color = Color.FromArgb(255, 255, 255)
                    .OutlinePattern = TatukGIS.NDK.TGIS_BrushStyle.TGIS_BrushStyleClear
                    .Pattern = TatukGIS.NDK.TGIS_BrushStyle.TGIS_BrushStyleClear
                    .Position = TatukGIS.NDK.TGIS_LabelPositions.TGIS_LabelPositionUpCenter
                End With

            ' This is a line layer with the same Falha = 0 / Falha > 0 split, drawn cyan and then
            ' blue. Both sections share width, outline and symbol from Secao1.
            Case NomeLayer(4) 'Ottb
                If Tk_LaySqlA.ParamsList.Count > 1 Then
                    Tk_LaySqlA.ParamsList.Clear() 'Apaga os parametros, mas deixa um default
                End If
                Dim Secao1 As New TatukGIS.NDK.TGIS_ParamsSectionVector
                Dim Secao2 As New TatukGIS.NDK.TGIS_ParamsSectionVector

                With Secao1
                    .Query = "Falha = 0"
                    .Legend = .Query
                    With .Line
                        .Width = -10
                        .Style = TatukGIS.NDK.TGIS_PenStyle.TGIS_PenStyleSolid
                        .Color = Color.FromArgb(0, 255, 255)
                        .OutlineColor = Color.FromArgb(0, 0, 64)
                        ' The line symbol is prepared from a font symbol spec through the SymbList
                        ' created at the top of this method. Only this case uses that list.
                        .Symbol = SymbList.Prepare("Wingdings 3:218:NORMAL")
                        .SymbolGap = -3
                        .ShowLegend = True
                    End With
                    With .Labels
                        If Comum.Comum_MdVariaveis.Tk_G.ComLabel Then
                            .Field = "Nome".ToString
                        Else
                            .Field = "".ToString
                        End If
                        .Color = Color.FromArgb(255, 255, 255)
                        .OutlinePattern = TatukGIS.NDK.TGIS_BrushStyle.TGIS_BrushStyleClear
                        .Pattern = TatukGIS.NDK.TGIS_BrushStyle.TGIS_BrushStyleClear
                        ' Labels follow the line direction here, instead of the UpCenter position
                        ' used by the point layers.
                        .Alignment = TatukGIS.NDK.TGIS_LabelAlignment.TGIS_LabelAlignmentFollow
                    End With
                    Tk_LaySqlA.ParamsList.Add()
                    'Tem que forçar um refresh para acertar o Params(0)
                    Tk_LaySqlA.Params = Secao1
                End With

                With Secao2
                    .Query = "Falha > 0"
                    .Legend = .Query
                    With .Line
                        .Width = Secao1.Line.Width
                        .Style = Secao1.Line.Style
                        .Color = Color.FromArgb(0, 0, 255)
                        .OutlineColor = Secao1.Line.OutlineColor
                        .Symbol = Secao1.Line.Symbol
                        .SymbolGap = Secao1.Line.SymbolGap
                        .ShowLegend = True
                    End With
                    With .Labels
                        .Field = Secao1.Labels.Field
                        .Color = Secao1.Labels.Color
                        .OutlinePattern = Secao1.Labels.OutlinePattern
                        .Pattern = Secao1.Labels.Pattern
                        .Alignment = Secao1.Labels.Alignment
                    End With
                    Tk_LaySqlA.ParamsList.Add()
                    Tk_LaySqlA.Params = Secao2
                End With
        End Select

    End Sub

    ''' <summary>
    ''' Pans the main viewer so that a shape sits at the center while the visible width and height
    ''' stay as they are. A box around the shape is built first: a square around a point's centroid,
    ''' or the full bounding box grown by 500 on each side for other shapes. Only the center of that
    ''' box is used by the final formula.
    ''' </summary>
    Public Sub AjustaZoom(ByVal Sp As TatukGIS.NDK.TGIS_Shape)

        Dim DiferencaX As Double
        Dim DiferencaY As Double
        Dim novoXmin, novoXMax, NovoYMin, NovoYMax As Double
        Dim ptoApoio As New TatukGIS.NDK.TGIS_Point

        Dim txmin As Double
        Dim txmax As Double
        Dim tymin As Double
        Dim tymax As Double
        Dim tdif As Double

        'retangulo da tela.
        Dim ExtantesAtuais As TatukGIS.NDK.TGIS_Extent = frmPrincipal.GIS.VisibleExtent
        ' The current visible width and height are kept here and reused as the size of the new
        ' extent.
        DiferencaX = ExtantesAtuais.XMax - ExtantesAtuais.XMin
        DiferencaY = ExtantesAtuais.YMax - ExtantesAtuais.YMin
        ptoApoio = Sp.Centroid

        With Sp
            If Sp.ShapeType = TatukGIS.NDK.TGIS_ShapeType.TGIS_ShapeTypePoint Then 'Se for um ponto , cria um quadrado para o zoom
                Dim ExtApoio As TatukGIS.NDK.TGIS_Extent = frmPrincipal.GIS.VisibleExtent
                ' Point case: when the current view is wider or taller than 5000, the box is 5000
                ' on a side. Otherwise its half-side is half of the smaller view dimension, so a
                ' 1000 by 600 view gives a half-side of 300.
                If ExtApoio.XMax - ExtApoio.XMin > 5000 OrElse ExtApoio.YMax - ExtApoio.YMin > 5000 Then 'Zoom de 5000 metros de lado; resolve warps não georeferenciados.
                    txmin = ptoApoio.X - 2500
                    txmax = ptoApoio.X + 2500
                    tymin = ptoApoio.Y - 2500
                    tymax = ptoApoio.Y + 2500
                Else
                    tdif = ExtApoio.XMax - ExtApoio.XMin
                    If tdif > (ExtApoio.YMax - ExtApoio.YMin) Then
                        tdif = (ExtApoio.YMax - ExtApoio.YMin) / 2
                    Else
                        tdif = tdif / 2
                    End If
                    txmin = ptoApoio.X - tdif
                    txmax = ptoApoio.X + tdif
                    tymin = ptoApoio.Y - tdif
                    tymax = ptoApoio.Y + tdif
                End If
            Else 'Se não for ponto, desenha o retangulo envolvente +DX.
                ' For lines and polygons the 500 margin widens the box equally on both sides.
                ' Because only the box center is used below, the margin does not move the result.
                Dim ExtApoio As TatukGIS.NDK.TGIS_Extent = Sp.BoundingBoxFull
                txmin = ExtApoio.XMin - 500
                txmax = ExtApoio.XMax + 500
                tymin = ExtApoio.YMin - 500
                tymax = ExtApoio.YMax + 500
            End If
        End With

        ' novoXmin works out to the box center minus half the current width. Traced example: a
        ' point at (5000, 7000) in a 1000 by 600 view gives a box of 4700..5300 by 6700..7300. The
        ' new extent is then 4500..5500 by 6700..7300, centered on the point.
        novoXmin = ((txmax - txmin - DiferencaX) / 2) + txmin
        novoXMax = novoXmin + DiferencaX
        NovoYMin = ((tymax - tymin - DiferencaY) / 2) + tymin
        NovoYMax = NovoYMin + DiferencaY

        With frmPrincipal.GIS
            ' GisExtent takes xmin, ymin, xmax, ymax in that order, and Refresh redraws at once.
            .VisibleExtent = TatukGIS.NDK.TGIS_Utils.GisExtent(novoXmin, NovoYMin, novoXMax, NovoYMax)
            .Refresh()
        End With

    End Sub

    ''' <summary>
    ''' Refills a combo box with the names of the SQL layers loaded in the main viewer, optionally
    ''' only the active ones, and then sorts it. Bitmap items are skipped. Any layer that cannot be
    ''' cast to TGIS_LayerSqlAbstract throws inside the inner Try and is silently left out.
    ''' </summary>
    Public Sub AtualizaListaLayers_Combo(ByRef ComboF As ComboBox, ByVal SoAtivas As Boolean)

        'Deve ser usado quando o conteudo da caixa de combinação não depende do banco. 
        'Para verificar o nome de Layers vivos.
        Dim I As Integer
        Try

            ComboF.Items.Clear()

            Dim Tk_ItemsList As Borland.Vcl.TObjectList = frmPrincipal.GIS.Items

            For I = 0 To Tk_ItemsList.Count - 1

                ' The cast to TGIS_LayerAbstract sits outside the inner Try. An item that fails it
                ' ends the whole loop through the outer handler, leaving the combo holding only
                ' the names added so far.
                If CType(Tk_ItemsList.Items(I), TatukGIS.NDK.TGIS_LayerAbstract).SubType <> TatukGIS.NDK.TGIS_LayerSubType.TGIS_LayerSubTypeBMPItem Then
                    Try
                        Dim Tk_Lay As TatukGIS.NDK.TGIS_LayerSqlAbstract = CType(Tk_ItemsList.Items(I), TatukGIS.NDK.TGIS_LayerSqlAbstract)
                        Dim Permite As Boolean

                        If SoAtivas Then
                            Permite = Tk_Lay.Active
                        Else
                            Permite = True
                        End If

                        If Tk_Lay IsNot Nothing Then
                            If Permite Then
                                ComboF.Items.Add(Tk_Lay.Name)
                            End If
                        End If
                    Catch 'Para permitir olhar só os Layers carregados
                    End Try
                End If
            Next I
            ' Setting Sorted after the loop sorts the items already added, so the final order does
            ' not depend on the viewer's layer order.
            ComboF.Sorted = True
        Catch ex As System.Exception
            MessageBox.Show("Erro na Rotina AtualizaListaLayers_Combo." & Environment.NewLine & ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Fills a list box with layer names, either from Nome_Layer in the database or from the main
    ''' viewer, and sets its selection mode from TipodeSelecao. On any error the list is cleared
    ''' after the message, so callers see an empty list rather than a partial one.
    ''' </summary>
    Public Sub AtualizaListaLayers_List(ByRef Lst As ListBox, ByVal LedoBanco As Boolean, ByVal QuemChama As Integer, ByVal VaiTirardoBco As Boolean, ByVal TipodeSelecao As Integer)
        'QuemChama 0=> Qualquer um; 1 => Areas de Limite; 2 => Grupos de Outorga; 3=> Grupos de Usuários
        'TipodeSelecao is the SelectionMode value: 1 => One; 2 => MultiSimple; 3 => MultiExtended
        Dim RSet As OleDb.OleDbDataReader
        Dim Comando As OleDb.OleDbCommand
        Dim Conexao As OleDb.OleDbConnection
        Try
            Dim PrefixoFeicoes As New Collections.Hashtable
            Dim k As Integer
            Lst.Items.Clear()
            ' The integer is converted to the SelectionMode enum, where 1, 2 and 3 are One,
            ' MultiSimple and MultiExtended and 0 is None.
            Lst.SelectionMode = TipodeSelecao

            If LedoBanco Then

                Conexao = New OleDb.OleDbConnection(Comum.Comum_MdVariaveis.CnxString)
                Conexao.Open()

                ' For the filtered callers, a lookup from feature name (column 1) to table name
                ' (column 0) is built first. Hashtable.Add throws on a repeated feature name,
                ' which lands in the outer handler and empties the list.
                If QuemChama = 1 Or QuemChama = 2 Or QuemChama = 3 Then
                    Comando = New OleDb.OleDbCommand("SELECT Nome_Table, Nome_Feicao FROM Nome_Layer", Conexao)
                    RSet = Comando.ExecuteReader
                    With RSet
                        While .Read
                            PrefixoFeicoes.Add(.GetString(1), .GetString(0))
                        End While
                        .Close()
                    End With
                End If

                Dim SQL As String = "SELECT Nome_Feicao FROM Nome_Layer"

                Comando = New OleDb.OleDbCommand(SQL, Conexao)
                RSet = Comando.ExecuteReader
                Dim A As String

                With RSet
                    While .Read
                        A = .GetString(0)

                        Select Case QuemChama
                            Case 1
                                ' The filter uses the table prefix written by GravaFeicao: Ar_Lmt
                                ' for limit areas and Grp_Usu for groups. Callers 2 and 3 share
                                ' the same prefix. A feature name missing from the lookup gives
                                ' Nothing, and ToString on it throws.
                                Dim B As String = PrefixoFeicoes.Item(A).ToString
                                ' k is an Integer, so the Boolean result becomes -1 for True and 0
                                ' for False. The If k below treats any nonzero value as true.
                                k = B.StartsWith("Ar_Lmt")
                            Case 2, 3
                                Dim B As String = PrefixoFeicoes.Item(A).ToString
                                k = B.StartsWith("Grp_Usu")
                            Case Else
                                k = True
                        End Select

                        If k Then
                            Lst.Items.Add(A)
                        End If
                    End While
                    .Close()
                End With

                Comando.Dispose()
                Conexao.Close()

            Else

                If frmPrincipal.GIS.Items.Count = 0 Then
                    Exit Sub
                End If

                ' k is reused here as the loop index over the viewer's items.
                For k = 0 To frmPrincipal.GIS.Items.Count - 1
                    Dim Lay As TatukGIS.NDK.TGIS_LayerAbstract = CType(frmPrincipal.GIS.Items.Items(k), TatukGIS.NDK.TGIS_LayerAbstract)
                    If Lay IsNot Nothing Then
                        ' Viewer path: every loaded layer is listed except those whose name starts
                        ' with "Acq", compared case-sensitively.
                        If Not Lay.Name.StartsWith("Acq", StringComparison.Ordinal) Then
                            Lst.Items.Add(Lay.Name)
                        End If
                    End If
                Next k
            End If


        Catch ex As System.Exception
            MessageBox.Show("Erro na Rotina AtualizaListalayers_List." & Environment.NewLine & ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Lst.Items.Clear()
        End Try

    End Sub

    ''' <summary>
    ''' Runs only when the viewer has layers but its extent is still GisNoWorld. It then gives the
    ''' first layer a fixed extent and zooms to full extent so the view has a usable area. The first
    ''' item must be a TGIS_LayerSHP; otherwise the cast throws to the caller, because nothing here
    ''' catches it.
    ''' </summary>
    Public Sub CheckExtent(ByVal Tk_VW As TatukGIS.NDK.TGIS_ViewerWnd)

        Dim gui As New TatukGIS.NDK.TGIS_Utils
        Dim Rater As Integer

        If Tk_VW.Items.Count = 0 Then
            Exit Sub ' Se não há mapas
        End If

        If TatukGIS.NDK.TGIS_Utils.GisIsSameExtent(TatukGIS.NDK.TGIS_Utils.GisNoWorld, Tk_VW.Extent) Then
            Dim Ext_1 As TatukGIS.NDK.TGIS_LayerSHP
            Dim xmin, ymin, xmax, ymax As Integer
            Ext_1 = CType(Tk_VW.Items.Items(0), TatukGIS.NDK.TGIS_LayerSHP)
            xmin = 100
            ymin = 100
            Rater = 500
            xmax = 500
            ' The arguments passed are 100, 100, 500, 500. With the xmin, ymin, xmax, ymax order,
            ' the layer extent becomes the square 100..500 on both axes.
            Ext_1.Extent = TatukGIS.NDK.TGIS_Utils.GisExtent(xmin, ymin, Rater, xmax)
            Tk_VW.FullExtent()
        End If

    End Sub

    ''' <summary>
    ''' Clears the selection on every non-bitmap layer of the main viewer. Each such item is cast to
    ''' TGIS_LayerVector with no Try, so a layer of another kind raises an error to the caller.
    ''' </summary>
    Public Sub DeSelect()
        Dim I As Integer
        With frmPrincipal
            For I = 0 To .GIS.Items.Count - 1
                If CType(.GIS.Items.Items(I), TatukGIS.NDK.TGIS_LayerAbstract).SubType <> TatukGIS.NDK.TGIS_LayerSubType.TGIS_LayerSubTypeBMPItem Then
                    Dim Tk_Lay As TatukGIS.NDK.TGIS_LayerVector = CType(.GIS.Items.Items(I), TatukGIS.NDK.TGIS_LayerVector)
                    If Tk_Lay IsNot Nothing Then
                        Tk_Lay.DeselectAll()
                    End If
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Looks up a Nome_Layer row whose table name or feature name equals Nome, so either form can
    ''' be passed. Returns both names from the first row read.
    ''' </summary>
    Public Function GetNomesTabLayer(ByVal Nome As String) As t_TabelaLayer

        'Esta rotina aceita o nome do Layer, bem como o da Tabela correspondente do Banco de Dados

        Dim RSet As OleDb.OleDbDataReader
        Dim Comando As OleDb.OleDbCommand
        Dim Conexao As OleDb.OleDbConnection
        Dim Ret As New t_TabelaLayer

        Try
            ' Both names start empty. With no match, or after an error shown in a message box,
            ' callers get empty strings; LeDoBancoTTKLS, for example, stops on an empty NomeLayer.
            Ret.NomeLayer = ""
            Ret.NomeTabela = ""

            Conexao = New OleDb.OleDbConnection(Comum.Comum_MdVariaveis.CnxString)
            Conexao.Open()

            Dim SQL As String = "SELECT Nome_Table, Nome_Feicao FROM Nome_Layer WHERE Nome_Table = @A OR Nome_Feicao = @A"

            Comando = New OleDb.OleDbCommand(SQL, Conexao)
            Comando.Parameters.AddWithValue("@A", Nome)
            RSet = Comando.ExecuteReader
            ' There is no ORDER BY, so if several rows match, the database decides which one is
            ' read first.
            If RSet.Read Then
                Ret.NomeTabela = RSet.GetString(0)
                Ret.NomeLayer = RSet.GetString(1)
            End If
            RSet.Close()

            Comando.Dispose()
            Conexao.Close()

        Catch ex As System.Exception
            MessageBox.Show("Erro na Rotina GetNomesTabLayer." & Environment.NewLine & ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return Ret

    End Function

    ''' <summary>
    ''' Saves an in-memory vector layer as a new database-backed SQL layer and swaps it into the
    ''' viewer under its display name. The loop repeats until a save succeeds, the name comes out
    ''' empty, or the user declines a retry. NewName receives the final display name whenever one
    ''' was set, even if the save failed.
    ''' </summary>
    Public Function GravaFeicao(ByRef GisViewer As TatukGIS.NDK.TGIS_ViewerWnd, ByRef Lay As TatukGIS.NDK.TGIS_LayerVector, ByRef NewName As String, ByVal QuemCria As Integer, _
    ByVal NomeLayer As String, ByVal EhAreaLim As Boolean) As Boolean

        Dim ObsRep As Boolean = True
        Dim Grv As Boolean
        Dim Nomes As New t_TabelaLayer

        'EhAreaLim define se pode ter mais de uma área de limite ou não
        'QuemCria: 0 => Layer normal(nome da Tabela incrementado); 1 => Grupos de Outorga.

        While ObsRep
            Try
                Dim UmLayer As New TatukGIS.NDK.TGIS_LayerSqlAdo
                With Nomes
                    If QuemCria = 0 Then
                        .NomeLayer = Lay.Name
                    ElseIf QuemCria = 1 Then
                        ' For user groups the name comes from an input box. An empty or all-blank
                        ' answer ends the loop with False below.
                        Dim Nome As String = PelsaVex.Uteis.InputBox.Show("Forneça um nome para o novo grupo de usuários.", "Nome do grupo", "").Text
                        .NomeLayer = Nome.Trim
                    End If

                    ' Display names are cut to 30 characters, so a 35-character name keeps its
                    ' first 30. The Else branch leaves shorter names unchanged.
                    If .NomeLayer.Length > 30 Then
                        .NomeLayer = .NomeLayer.Substring(0, 30)
                    Else
                        .NomeLayer = .NomeLayer.Substring(0, .NomeLayer.Length)
                    End If
                End With

                If Nomes.NomeLayer <> "" Then

                    ' An INI object with an empty path carries the source layer's params into the
                    ' new layer through SaveToIni and LoadFromIni.
                    Dim TK_TTKLs As New TatukGIS.NDK.TGIS_Ini(Lay, "")

                    If QuemCria = 0 Then
                        ' Table name examples: a layer "Rio Azul" gives "rio_azul", and a group
                        ' "Grupo A" gives "Grp_Usugrupo_a". With EhAreaLim, "Ar_Lmt" is put in
                        ' front of either, as in "Ar_Lmtrio_azul". AtualizaListaLayers_List and
                        ' LeDoBancoTTKLS test these prefixes with StartsWith.
                        Nomes.NomeTabela = AcertaNome(Nomes.NomeLayer)
                    ElseIf QuemCria = 1 Then
                        Nomes.NomeTabela = "Grp_Usu" & AcertaNome(Nomes.NomeLayer)
                    End If

                    With UmLayer
                        If EhAreaLim Then
                            Nomes.NomeTabela = "Ar_Lmt" & Nomes.NomeTabela
                        End If
                        .SQLParameter("LAYER") = Nomes.NomeTabela
                        .SQLParameter("DIALECT") = "MSJET"
                        .SQLParameter("ADO") = Comum.Comum_MdVariaveis.CnxString
                        .Name = Nomes.NomeLayer
                        Lay.Params.SaveToIni(TK_TTKLs)
                        .Params.LoadFromIni(TK_TTKLs)
                        .Transparency = Lay.Transparency
                    End With

                    ' The name pair is registered before any data is moved. A refused insert, such
                    ' as a duplicate name, therefore leaves the original layer in the viewer
                    ' untouched.
                    If InsereNomeLayer(Nomes, True) Then
                        ' Shapes are imported from Lay before Lay is deleted from the viewer. The
                        ' old layer is removed before the new one is added, since both can carry
                        ' the same name. GravaTTKLS writes the .ttkls file and sets Path before
                        ' the new layer is added.
                        UmLayer.ImportLayer(Lay, GisViewer.Extent, TatukGIS.NDK.TGIS_ShapeType.TGIS_ShapeTypeUnknown, "", False)
                        GisViewer.Delete(Lay.Name)
                        GravaTTKLS(UmLayer)
                        GisViewer.Add(UmLayer)
                        UmLayer = Nothing
                        ObsRep = False
                        Grv = True
                    Else
                        UmLayer = Nothing
                        ' Only QuemCria 1 asks again.
                        ObsRep = (QuemCria = 1)
                    End If
                Else
                    ObsRep = False
                    Grv = False
                End If
            Catch ex As System.Exception
                ' After an exception the user chooses. Yes repeats the whole attempt, including
                ' the input box for groups. No ends the loop, and the method returns False.
                ObsRep = MessageBox.Show("Erro tentando gravar layer " & Nomes.NomeLayer & "." & System.Environment.NewLine & ex.Message & Environment.NewLine & "Tenta outra vez?", "Mensagem de Erro", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes
                Grv = ObsRep
            End Try
        End While

        If Nomes.NomeLayer <> "" Then
            NewName = Nomes.NomeLayer
        End If
        Return Grv

    End Function

    ''' <summary>
    ''' Writes a four-line .ttkls description (section header, LAYER, DIALECT, ADO) for the layer's
    ''' table into WorkPath, overwriting any file of that name. It also records the file in the
    ''' layer's Path. WorkPath is joined directly to the name, so it must already end with a path
    ''' separator.
    ''' </summary>
    Public Sub GravaTTKLS(ByVal ll As TatukGIS.NDK.TGIS_LayerSqlAdo)

        Dim Arquivo As IO.StreamWriter
        Dim nTable As String

        Try
            ' The file name comes from the layer's LAYER parameter, which is its table name, not
            ' its display Name.
            nTable = ll.SQLParameter("LAYER")
            Arquivo = New IO.StreamWriter(Comum.Comum_MdVariaveis.WorkPath & nTable & ".ttkls")
            'gravando o path para outras rotinas.
            ll.Path = Comum.Comum_MdVariaveis.WorkPath & nTable & ".ttkls"
            With Arquivo
                .WriteLine("[TatukGIS Layer]")
                .WriteLine("LAYER=" & nTable)
                .WriteLine("DIALECT=MSJET")
                .WriteLine("ADO=" & Comum.Comum_MdVariaveis.CnxString)
                .Close()
            End With

        Catch ex As System.Exception
            MessageBox.Show("Erro na rotina GravaTTKLS." & Environment.NewLine & ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Writes the same file content as the overload above, keyed by a table name alone and without
    ''' touching any layer. ListaDoBancoTTKLS calls it once for each registered table.
    ''' </summary>
    Public Sub GravaTTKLS(ByVal NomeLayer As String)

        Dim Arquivo As IO.StreamWriter

        Try
            Arquivo = New IO.StreamWriter(Comum.Comum_MdVariaveis.WorkPath & NomeLayer & ".ttkls")
            With Arquivo
                .WriteLine("[TatukGIS Layer]")
                .WriteLine("LAYER=" & NomeLayer)
                .WriteLine("DIALECT=MSJET")
                .WriteLine("ADO=" & Comum.Comum_MdVariaveis.CnxString)
                .Close()
            End With

        Catch ex As System.Exception
            MessageBox.Show("Erro na Rotina GravaTTKLS." & Environment.NewLine & ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Adds a Nome_Layer row pairing NomeTabela with NomeLayer and returns True when a row was
    ''' written. An OleDbException with the error code tested below is reported as an existing name;
    ''' other OleDb errors get a generic message, and both cases return False. Exceptions of other
    ''' types are not caught here and reach GravaFeicao's handler.
    ''' </summary>
    Public Function InsereNomeLayer(ByVal Nomes As t_TabelaLayer, ByVal Apagavel As Boolean) As Boolean

        Dim Conexao As OleDb.OleDbConnection
        Dim Comando As OleDb.OleDbCommand
        Dim Ret As Integer

        Try
            Conexao = New OleDb.OleDbConnection(Comum.Comum_MdVariaveis.CnxString)
            Conexao.Open()

            Dim SQL As String = "INSERT INTO Nome_Layer (Nome_Table, Nome_Feicao) VALUES(@A, @B)"
            Comando = New OleDb.OleDbCommand(SQL, Conexao)

            ' OLE DB parameters bind by position, so @A and @B are added in the same order as
            ' their placeholders in the VALUES list.
            With Comando.Parameters
                .Clear()
                .AddWithValue("@A", Nomes.NomeTabela)
                .AddWithValue("@B", Nomes.NomeLayer)
            End With

            Ret = Comando.ExecuteNonQuery

            Comando.Dispose()
            Conexao.Close()

            If Ret <> 0 Then
                Return True
            Else
                Return False
            End If

        Catch ex As OleDb.OleDbException
            If ex.ErrorCode = -2147467259 Then
                MessageBox.Show("Este nome já existe. Tente outro.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                MessageBox.Show("Erro na Rotina InsereNomeLayer." & Environment.NewLine & ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Rewrites a .ttkls file in WorkPath for every table listed in Nome_Layer. Any error ends the
    ''' loop silently. The Finally block disposes the command and closes the connection either way.
    ''' </summary>
    Public Sub ListaDoBancoTTKLS()

        Dim Conexao As OleDb.OleDbConnection = Nothing
        Dim Comando As OleDb.OleDbCommand = Nothing
        Dim RSet As OleDb.OleDbDataReader

        Try
            Conexao = New OleDb.OleDbConnection(Comum.Comum_MdVariaveis.CnxString)
            Conexao.Open()

            Comando = New OleDb.OleDbCommand("SELECT Nome_Table, Nome_Feicao FROM Nome_Layer", Conexao)
            RSet = Comando.ExecuteReader

            While RSet.Read
                GravaTTKLS(RSet.GetString(0))
            End While

            RSet.Close()

        Catch ex As System.Exception
        Finally
            If Comando IsNot Nothing Then
                Comando.Dispose()
            End If
            If Conexao IsNot Nothing Then
                Conexao.Close()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Opens one registered table as a new SQL layer in the given viewer, names it with its
    ''' Nome_Layer display name, styles it, writes its .ttkls file and sets its active state. An
    ''' empty table name, or one not found in Nome_Layer, does nothing.
    ''' </summary>
    Public Sub LeDoBancoTTKLS(ByVal Tabela As String, ByVal Ativa As Boolean, ByRef Tk_VW As TatukGIS.NDK.TGIS_ViewerWnd, ByVal AreaLim As Boolean)

        Dim UmLayer As New TatukGIS.NDK.TGIS_LayerSqlAdo
        Dim NomeLayer As String = ""

        If Tabela = "" Then
            Exit Sub
        End If

        Try
            NomeLayer = GetNomesTabLayer(Tabela).NomeLayer

            If NomeLayer = "" Then
                Exit Sub
            End If

            ' NomeArea is updated before AjustaParametros runs. That way this layer's name matches
            ' the area case there and gets the area styling.
            If AreaLim Then
                If Tabela.StartsWith("Ar_Lmt") Then
                    BaseGis_MdVariaveis.NomeArea = NomeLayer
                End If
            End If

            ' Name is set first because AjustaParametros chooses the styling by it.
            UmLayer.Name = NomeLayer
            AjustaParametros(UmLayer)

            UmLayer.SQLParameter("Storage") = "Native"

            ' Every layer is opened by its table name, the LAYER that GravaFeicao created it with.
            UmLayer.SQLParameter("LAYER") = Tabela

            UmLayer.SQLParameter("DIALECT") = "MSJET"
            UmLayer.SQLParameter("ADO") = Comum.Comum_MdVariaveis.CnxString
            ' GravaTTKLS runs after Add and sets Path. The next line assigns the same path again,
            ' built from Tabela, which is also the LAYER value set above.
            Tk_VW.Add(UmLayer)
            GravaTTKLS(UmLayer)
            UmLayer.Path = Comum.Comum_MdVariaveis.WorkPath & Tabela & ".ttkls" 'Registrando o path para outras rotinas.
            UmLayer.Active = Ativa

        Catch ex As System.Exception
            ' Adding a layer whose name the viewer already holds fails. When the message without
            ' its last character is exactly "already exist", the existing layer only has its
            ' Active flag updated; any other error is shown.
            If ex.Message.Substring(0, ex.Message.Length - 1) = "already exist" Then
                Tk_VW.Get(NomeLayer).Active = Ativa
            Else
                MessageBox.Show("Erro na Rotina LeDoBanco." & Environment.NewLine & ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End Try

        UmLayer = Nothing

    End Sub

    ''' <summary>
    ''' Opens a table as an active SQL layer under a given name without consulting Nome_Layer or
    ''' writing a .ttkls file. Unlike LeDoBancoTTKLS, it adds the layer to the viewer before
    ''' AjustaParametros styles it.
    ''' </summary>
    Public Sub LeDoWorkBco(ByVal Tabela As String, ByVal NomeLay As String, ByVal Tk_VW As TatukGIS.NDK.TGIS_ViewerWnd)

        Try
            Dim UmLayer As New TatukGIS.NDK.TGIS_LayerSqlAdo
            With UmLayer
                .SQLParameter("LAYER") = Tabela
                .SQLParameter("DIALECT") = "MSJET"
                .SQLParameter("ADO") = Comum.Comum_MdVariaveis.CnxString
                .Name = NomeLay
            End With

            UmLayer.Active = True
            Tk_VW.Add(UmLayer)
            AjustaParametros(UmLayer)

        Catch ex As System.Exception
            MessageBox.Show("Erro na Rotina LeDoWorkBco." & Environment.NewLine & ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Reads the first row of Tk_Gerais into a t_Gerais value, one field per named column. Columns
    ''' are found by name, so their order in the table does not matter. A missing column, or a type
    ''' mismatch in GetBoolean or GetByte, throws; the method then shows a message and returns
    ''' Nothing. With an empty table the fields keep their defaults.
    ''' </summary>
    Friend Function LeGeraisDoWorkBco() As Comum.Comum_MdVariaveis.t_Gerais

        Dim Conexao As OleDb.OleDbConnection
        Dim RSet As OleDb.OleDbDataReader
        Dim Comando As OleDb.OleDbCommand
        Dim ParamRegis As New Comum.Comum_MdVariaveis.t_Gerais

        Try

            Conexao = New OleDb.OleDbConnection(Comum.Comum_MdVariaveis.CnxString)
            Conexao.Open()
            Dim SQL As String = "SELECT * FROM Tk_Gerais"
            Comando = New OleDb.OleDbCommand(SQL, Conexao)
            RSet = Comando.ExecuteReader

            If RSet.Read Then
                With RSet
                    ' GetValue returns Object, so these assignments rely on implicit conversion to
                    ' each field's type.
                    ParamRegis.Versao = .GetValue(.GetOrdinal("Versao"))
                    ParamRegis.ComLabel = .GetBoolean(.GetOrdinal("ComLabel"))
                    ParamRegis.IconSize = .GetByte(.GetOrdinal("IconSize"))
                    ParamRegis.LastNumPto = .GetValue(.GetOrdinal("LastNumPto"))
                    ParamRegis.TemResulAloca = .GetBoolean(.GetOrdinal("TemResulAloca"))
                    ParamRegis.TemResulQual = .GetBoolean(.GetOrdinal("TemResulQual"))
                    ParamRegis.Qual_CalcColi = .GetBoolean(.GetOrdinal("Qual_CalcColi"))
                    ParamRegis.Qual_CalcFosf = .GetBoolean(.GetOrdinal("Qual_CalcFosf"))
                    ParamRegis.Qual_CalcDBO = .GetBoolean(.GetOrdinal("Qual_CalcDBO"))
                    ParamRegis.Qual_CalcOD = .GetBoolean(.GetOrdinal("Qual_CalcOD"))
                    ParamRegis.Qual_CalcTDS = .GetBoolean(.GetOrdinal("Qual_CalcTDS"))
                    ParamRegis.Qual_CalcAlgas = .GetBoolean(.GetOrdinal("Qual_CalcAlgas"))
                    ParamRegis.Qual_CalcNitro = .GetBoolean(.GetOrdinal("Qual_CalcNitro"))
                    ParamRegis.Qual_ConcColi = .GetValue(.GetOrdinal("Qual_ConcColi"))
                    ParamRegis.Qual_ConcFosf = .GetValue(.GetOrdinal("Qual_ConcFosf"))
                    ParamRegis.Qual_ConcDBO = .GetValue(.GetOrdinal("Qual_ConcDBO"))
                    ParamRegis.Qual_ConcOD = .GetValue(.GetOrdinal("Qual_ConcOD"))
                    ParamRegis.Qual_ConcTDS = .GetValue(.GetOrdinal("Qual_ConcTDS"))
                    ParamRegis.Qual_ConcAlgas = .GetValue(.GetOrdinal("Qual_ConcAlgas"))
                    ParamRegis.Qual_ConcNitro = .GetValue(.GetOrdinal("Qual_ConcNitro"))
                    ParamRegis.Qual_ConcAmonia = .GetValue(.GetOrdinal("Qual_ConcAmonia"))
                    ParamRegis.Qual_ConcNitri = .GetValue(.GetOrdinal("Qual_ConcNitri"))
                    ParamRegis.Qual_ConcNitra = .GetValue(.GetOrdinal("Qual_ConcNitra"))
                    ParamRegis.Qual_ConcTemp = .GetValue(.GetOrdinal("Qual_ConcTemp"))
                    ParamRegis.Qual_CalcVeloc = .GetBoolean(.GetOrdinal("Qual_CalcVeloc"))
                    ParamRegis.DE_AutoPopSize = .GetValue(.GetOrdinal("DE_AutoPopSize"))
                    ParamRegis.DE_MaxGen = .GetValue(.GetOrdinal("DE_MaxGen"))
                    ParamRegis.DE_CR = .GetValue(.GetOrdinal("DE_CR"))
                    ParamRegis.DE_F = .GetValue(.GetOrdinal("DE_F"))
                    ParamRegis.DE_PopSize = .GetValue(.GetOrdinal("DE_PopSize"))
                    ParamRegis.DE_Strategy = .GetValue(.GetOrdinal("DE_Strategy"))
                    ParamRegis.FlagUsaOFK = .GetValue(.GetOrdinal("FlagUsaOFK"))
                    ParamRegis.DE_RestricoesLinks = .GetValue(.GetOrdinal("DE_RestricoesLinks"))
                End With
            End If

            RSet.Close()
            Comando.Dispose()
            Conexao.Close()
            Return ParamRegis

        Catch ex As System.Exception
            MessageBox.Show("Erro na Rotina LeGeraisDoWorkBco." & Environment.NewLine & ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns True as soon as any of the three tables named by NomeTabela(1) to NomeTabela(3) plus
    ''' "_FEA" holds at least one row. Returns False when all three are empty. Nothing is caught
    ''' here, so a missing table or a failed connection raises an error to the caller.
    ''' </summary>
    Public Function TemElementoAcquaNet() As Boolean

        Dim RSet As OleDb.OleDbDataReader
        Dim Comando As OleDb.OleDbCommand
        Dim i As Integer
        Dim Conexao As New OleDb.OleDbConnection(Comum.Comum_MdVariaveis.CnxString)
        Conexao.Open()

        For i = 1 To 3 'Não checa as áreas 
            Dim SQL As String = "SELECT COUNT (*) FROM  " & Comum.Comum_MdVariaveis.NomeTabela(i) & "_FEA"
            Comando = New OleDb.OleDbCommand(SQL, Conexao)
            RSet = Comando.ExecuteReader

            With RSet
                If .Read Then
                    ' Reader, command and connection are closed by hand before the early return,
                    ' since there is no Finally block to do it.
                    If .GetInt32(0) > 0 Then
                        RSet.Close()
                        Comando.Dispose()
                        Conexao.Close()
                        Return True
                    End If
                End If
            End With
            RSet.Close()
            Comando.Dispose()
        Next i

        Conexao.Close()
        Return False

    End Function

    ''' <summary>
    ''' Draws the main viewer's visible rectangle into the shared MiniShp and MiniShpo shapes, then
    ''' shows the main viewer's full extent in the mini viewer. When the main viewer is empty it
    ''' does nothing, and both shapes keep their previous geometry.
    ''' </summary>
    Public Sub MiniMapRefresh(ByRef Gis As TatukGIS.NDK.TGIS_ViewerWnd, ByRef gismini As TatukGIS.NDK.TGIS_ViewerWnd)

        Dim P1, P2, P3, P4 As TatukGIS.NDK.TGIS_Point
        Dim ExtApoio As TatukGIS.NDK.TGIS_Extent

        If Gis.IsEmpty Then
            Exit Sub
        End If

        ExtApoio = Gis.VisibleExtent
        ' Corners go counter-clockwise from the lower left: P1 (xmin, ymin), P2 (xmax, ymin), P3
        ' (xmax, ymax), P4 (xmin, ymax). MiniRecalc takes the width from P2 minus P1 and the
        ' height from P3 minus P2, so this order must be kept.
        P1 = TatukGIS.NDK.TGIS_Utils.GisPoint(ExtApoio.XMin, ExtApoio.YMin)
        P2 = TatukGIS.NDK.TGIS_Utils.GisPoint(ExtApoio.XMax, ExtApoio.YMin)
        P3 = TatukGIS.NDK.TGIS_Utils.GisPoint(ExtApoio.XMax, ExtApoio.YMax)
        P4 = TatukGIS.NDK.TGIS_Utils.GisPoint(ExtApoio.XMin, ExtApoio.YMax)

        With Comum.Comum_MdVariaveis.MiniShp
            ' Reset clears the old geometry, so each refresh replaces the rectangle instead of
            ' adding another part.
            .Reset()
            .Lock(TatukGIS.NDK.TGIS_Lock.TGIS_LockExtent)
            .AddPart()
            .AddPoint(P1)
            .AddPoint(P2)
            .AddPoint(P3)
            .AddPoint(P4)
            .Unlock()
        End With
        ' MiniShpo gets the same four corners plus P1 again, closing the ring explicitly. MiniShp
        ' gets only the four corners.
        With Comum.Comum_MdVariaveis.MiniShpo
            .Reset()
            .Lock(TatukGIS.NDK.TGIS_Lock.TGIS_LockExtent)
            .AddPart()
            .AddPoint(P1)
            .AddPoint(P2)
            .AddPoint(P3)
            .AddPoint(P4)
            .AddPoint(P1)
            .Unlock()
        End With
        ' The mini viewer shows the main viewer's whole data extent, not just its visible part.
        gismini.VisibleExtent = TatukGIS.NDK.TGIS_Utils.GisExtent(Gis.Extent.XMin, Gis.Extent.YMin, Gis.Extent.XMax, Gis.Extent.YMax)
        gismini.Update()

    End Sub

    ''' <summary>
    ''' Clamps a point so that a rectangle the size of the one in MiniShp, centered on that point,
    ''' stays inside GisExtent. MiniMapRefresh must have filled MiniShp first, because the first
    ''' four points of part 0 are read here.
    ''' </summary>
    Public Function MiniRecalc(ByVal ptg As TatukGIS.NDK.TGIS_Point, ByRef GisExtent As TatukGIS.NDK.TGIS_Extent) As TatukGIS.NDK.TGIS_Point

        Dim minhalxdif As Double
        Dim minhalydif As Double
        Dim minPNT1, minPNT2, minPNT3, minPNT4, minpnto As TatukGIS.NDK.TGIS_Point

        With Comum.Comum_MdVariaveis.MiniShp
            minPNT1 = .GetPoint(0, 0)
            minPNT2 = .GetPoint(0, 1)
            minPNT3 = .GetPoint(0, 2)
            minPNT4 = .GetPoint(0, 3)
        End With
        minhalxdif = (minPNT2.X - minPNT1.X) / 2
        minhalydif = (minPNT3.Y - minPNT2.Y) / 2

        'Evita os zooms fora do retângulo. Moove para a borda
        minpnto = ptg

        ' Example: with an X extent of 0..1000 and a rectangle 200 wide, the half-width is 100, so
        ' X = 50 becomes 100 and X = 970 becomes 900. The tests read the original ptg, and the max
        ' tests run last. When the rectangle is wider than the extent, both tests apply and the
        ' max bound wins: a half-width of 600 moves X = 500 to 400.
        If ptg.X < GisExtent.XMin + minhalxdif Then
            minpnto.X = GisExtent.XMin + minhalxdif
        End If
        If ptg.Y < GisExtent.YMin + minhalydif Then
            minpnto.Y = GisExtent.YMin + minhalydif
        End If
        If ptg.X > GisExtent.XMax - minhalxdif Then
            minpnto.X = GisExtent.XMax - minhalxdif
        End If
        If ptg.Y > GisExtent.YMax - minhalydif Then
            minpnto.Y = GisExtent.YMax - minhalydif
        End If

        Return minpnto

    End Function

End Module
