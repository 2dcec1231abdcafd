' Menu handlers of the main form for project files, the mini-map and the work area. A new project
' copies an empty database template over the working database and reinitialises the network under
' a map lock. Importing copies a chosen .mdb next to itself with the .OutLSDB extension and opens
' the copy. The mini-map (GisM) mirrors layers of the main map (GIS): one routine toggles a layer
' in it, and the legend handler keeps its z-order following the main map. The work-area handlers
' grow, shrink or fit the extent of the four named layers, then resynchronise the mini-map.
Option Strict Off
Option Explicit On
Imports System.IO
Imports TatukGIS.NDK
Imports PelsaVex.Rotinas_Comuns
Imports PelsaVex.BaseGis
Imports SyteRel.Comum
Partial Public Class frmPrincipal
	Inherits System.Windows.Forms.Form
#Region "Arquivos"
	''' <summary>
	''' The save prompt appears only when flagPrecisaSalvar is set, and answering No discards
	''' pending changes. The rest runs under GIS.Lock, and Finally always restores the cursor and
	''' unlocks, so a failed reset never leaves the map locked.
	''' </summary>
	Private Sub fncNovoProjeto()
		If (flagPrecisaSalvar) Then
			If (MessageBox.Show("Deseja salvar o projeto?", "Confirme", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes) Then
				fncSalvaProjeto(False)
			End If
		End If

		Try
			GIS.Lock()

			fncFechaAcqua()

			Me.Cursor = Cursors.WaitCursor

			' Criando o banco da Acqua
			File.Copy(PathBancos & "BcoVazioTk.OutLSDB", WorkBco, True)
			' File.Copy carries over the template's attributes, such as ReadOnly. Replacing them
			' with Archive alone keeps the working database writable.
			File.SetAttributes(WorkBco, FileAttributes.Archive)
			'Atualizando o formulario
			NomeBcoAcqua = ""
			Acq_IniciaRede()
			GIS.RecalcExtent()
			GIS.FullExtent()
			Me.Text = "SyteRel - v. " & Application.ProductVersion

			Dim Contador As Integer
			' Each call toggles the layer: a layer already in the mini-map is removed, and a
			' missing one is added.
			For Contador = 1 To 4
				GIS_IncluiExcluiMiniMapa(NomeLayer(Contador))
			Next
		Catch Excecao As Exception
			MessageBox.Show("Erro na Rotina MenuAcquaNovo_Click." & System.Environment.NewLine & Excecao.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
		Finally
			Me.Cursor = Cursors.Default
			GIS.Update()
			GIS.Refresh()
			GIS.Unlock()
		End Try
	End Sub
	Private Sub MenuAbreProj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAbreProj.Click

		fncAbreSyteRel()

	End Sub
	Private Sub MenuAcquaSalva_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAcquaSalva.Click

		fncSalvaProjeto(False)
	End Sub
	Private Sub MenuAcquaSalvaComo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAcquaSalvaComo.Click

		fncSalvaProjeto(True)

	End Sub
	Private Sub mnuImporta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuImporta.Click
		ImportarV2()
	End Sub
	Private Sub ImportarV2()
		Dim NomeArq As String
		Try
			With OpenDlg
				.Filter = "Arquivos da Topologia (*.mdb)|*.mdb"
				.Title = "Abre arquivo da Topologia"
				.DefaultExt = "mdb"
				.CheckFileExists = True
				.ValidateNames = True

				If .ShowDialog = DialogResult.OK Then
					' Cuts the path at the last dot. For example, C:\dados\rede.mdb gives
					' C:\dados\rede, and the copy goes to C:\dados\rede.OutLSDB, overwriting any
					' file of that name. The chosen .mdb itself is left untouched.
					NomeArq = .FileName.Substring(0, .FileName.LastIndexOf("."c))
					File.Copy(.FileName, NomeArq + ".OutLSDB", True)
					fncAbreSyteRel(NomeArq & ".OutLSDB")
				End If
			End With
		Catch Excecao As Exception
			MessageBox.Show("Erro na Rotina MenuAcquaAbre." & System.Environment.NewLine & Excecao.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try
	End Sub
#End Region
	Private Sub MenuAcquaResum_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAcquaResum.Click

		Dim frm As New frmResumoGeral
		frm.Owner = Me
		frm.ShowDialog()

	End Sub
	Private Sub MenuEncerra_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuEncerra.Click
		Me.Close()
	End Sub
	''' <summary>
	''' Walks the main map's layers in order and gives each same-named mini-map layer the main
	''' layer's ZOrderEx plus 2. A Get that throws is treated as the layer being absent from the
	''' mini-map.
	''' </summary>
	Private Sub ttkclLeg_OrderChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles GisLegenda.OrderChange, GisLegenda.Invalidated
		Dim Contador1 As Integer
		Dim v_Layer1 As TatukGIS.NDK.TGIS_LayerAbstract
		Dim v_Layer2 As TatukGIS.NDK.TGIS_LayerAbstract
		For Contador1 = 0 To CType(GIS.Items, Borland.Vcl.TList).Count - 1
			v_Layer1 = CType(GIS.Items, Borland.Vcl.TList).Items(Contador1)
			Try
				v_Layer2 = GisM.Get(v_Layer1.Name)
			Catch Excecao As Exception
				v_Layer2 = Nothing
			End Try
			If (v_Layer2 IsNot Nothing) Then v_Layer2.ZOrderEx = v_Layer1.ZOrderEx + 2
		Next

		GisM.Refresh()
	End Sub
	''' <summary>
	''' Removes the layer if the mini-map already holds it and returns at once. Otherwise it adds
	''' the layer, styled by name for the four fixed layers or copied from the main map for any
	''' other layer.
	''' </summary>
	Private Sub GIS_IncluiExcluiMiniMapa(ByVal NomeDoLayer As String)

		Dim FlagJaEstaAtivo As Boolean = False
		Dim Layer1 As TGIS_LayerAbstract
		Dim Layer0 As TGIS_LayerAbstract
		Dim Contador As Integer
		Dim Contador1 As Integer
		Dim vParam As TGIS_ParamsSectionVector
		Dim SQLQuery As String
		Dim Contador2 As Integer
		Try
			For Contador = 0 To CType(GisM.Items, Borland.Vcl.TList).Count - 1
				If NomeDoLayer = CType(CType(GisM.Items, Borland.Vcl.TList).Items(Contador), TGIS_LayerAbstract).Name Then
					'O layer ja esta incluido no Mini-Mapa; entao, iremos excluir.
					GisM.Delete(NomeDoLayer)
					GisM.Refresh()
					GisM.Zoom = GisM.Zoom
					Return
				End If
			Next
			'Iremos incluir o layer solicitado no Mini-Mapa.
			For Contador1 = 1 To 4
				' Only the four fixed layers are read from the work database. Layer 4 matches no
				' marker case, so it keeps the default marker style and colour but gets the shared
				' size and outline settings.
				If NomeDoLayer = NomeLayer(Contador1) Then
					vParam = New TGIS_ParamsSectionVector
					LeDoWorkBco(NomeTabela(Contador1), NomeLayer(Contador1), Me.GisM)
					Layer1 = GisM.Get(NomeDoLayer)
					With vParam
						'============================================================
						With .Marker
							Select Case Layer1.Name
								Case NomeLayer(1)
									.Style = TGIS_MarkerStyle.Circle
									.Color = Color.FromArgb(255, 0, 0)
								Case NomeLayer(2)
									.Style = TGIS_MarkerStyle.TriangleLeft
									.Color = Color.FromArgb(0, 0, 255)
								Case NomeLayer(3)
									.Style = TGIS_MarkerStyle.Box
									.Color = Color.FromArgb(255, 0, 255)
							End Select
							.Size = -6
							.Pattern = TGIS_BrushStyle.Solid
							.SymbolRotate = 0
							.OutlineStyle = TGIS_PenStyle.Solid
							.OutlineWidth = -1
							.OutlineColor = Color.FromArgb(0, 0, 0)
							.OutlinePattern = TGIS_BrushStyle.Solid
							.SmartSize = -2
							.ShowLegend = False
						End With
						'============================================================
						With .Line
							.Style = TGIS_PenStyle.Solid
							.Symbol = Nothing
						End With
						'============================================================
					End With
					' A new params section is added, and the built style is assigned as the
					' layer's Params.
					Layer1.ParamsList.Add()
					Layer1.Params = vParam
					FlagJaEstaAtivo = True
				End If
				If FlagJaEstaAtivo Then Exit For
			Next
			If Not FlagJaEstaAtivo Then
				' The table comes from the layer selected in the legend, not from NomeDoLayer, so
				' the two are expected to match. The loop then copies each style section of the
				' main map layer to its mini-map copy.
				SQLQuery = GetNomesTabLayer(GisLegenda.GIS_Layer.Name).NomeTabela
				LeDoBancoTTKLS(SQLQuery, True, GisM, False)
				Layer1 = GIS.Get(NomeDoLayer)
				Layer0 = GisM.Get(NomeDoLayer)
				For Contador2 = 0 To Layer1.ParamsList.Count - 1
					Layer0.ParamsList.Add()
					Layer0.Params = Layer1.ParamsList.Items(Contador2)
				Next
			End If
			'Ajusta o Box
			Try
				' The viewport rectangle layers are moved back to z-order 0 after the layer list
				' changes. Errors here are ignored so the toggle still completes.
				GisM.Get("minimap_rect").ZOrder = 0
				GisM.Get("minimap_rect_outline").ZOrder = 0
				GisM.Update()
				MiniMapRefresh(GIS, GisM)
			Catch excecao As Exception
			End Try
		Catch Excecao As Exception
			MessageBox.Show("Erro na rotina de inclusão/exclusão de layer no mini-mapa: " & Excecao.Message, "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try
	End Sub
	Private Sub mnuAreaTrab_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAreaTrabalhoDiminui.Click, _
																																														 mnuAreaTrabalhoAumenta.Click, _
																																														 mnuAreaTrabalhoAjusta.Click
		Dim DeltaY, DeltaX, Maior As Double
		Dim v_Layer As TGIS_LayerVector
		Dim v_Setor As TGIS_Point
		Dim v_Shape As TGIS_Shape
		Dim X_Min, X_Max, Y_Min, Y_Max As Double
		Dim CentroX, CentroY As Double
		Dim Contador As Integer
		Dim Contador2 As Integer

		Dim v_BoxFull As TGIS_Extent = GIS.Extent
		X_Max = v_BoxFull.XMax
		X_Min = v_BoxFull.XMin
		Y_Max = v_BoxFull.YMax
		Y_Min = v_BoxFull.YMin

		' A quarter of the width and height is used as the step. With X 0..100, Aumenta gives
		' -25..125 (1.5 times the width) and Diminui gives 25..75 (half the width).
		DeltaX = (X_Max - X_Min) / 4
		DeltaY = (Y_Max - Y_Min) / 4

		' The case is chosen by comparing the sender's menu text with each item's text.
		Select Case CType(sender, System.Windows.Forms.MenuItem).Text
			Case mnuAreaTrabalhoAumenta.Text
				X_Max += DeltaX : Y_Max += DeltaY
				X_Min -= DeltaX : Y_Min -= DeltaY
			Case mnuAreaTrabalhoDiminui.Text
				X_Max -= DeltaX : Y_Max -= DeltaY
				X_Min += DeltaX : Y_Min += DeltaY
			Case mnuAreaTrabalhoAjusta.Text
				X_Max = Double.MinValue : Y_Max = Double.MinValue
				X_Min = Double.MaxValue : Y_Min = Double.MaxValue
				v_Layer = GIS.Get(NomeLayer(4))
				v_Shape = v_Layer.FindFirst(v_Layer.Extent)

				Do While Not (v_Shape Is Nothing)
					For Contador = 0 To v_Shape.GetNumPoints - 1
						' Reads each point by index within part 0 and widens the running bounding
						' box.
						v_Setor = v_Shape.GetPoint(0, Contador)

						If v_Setor.X > X_Max Then X_Max = v_Setor.X
						If v_Setor.X < X_Min Then X_Min = v_Setor.X

						If v_Setor.Y > Y_Max Then Y_Max = v_Setor.Y
						If v_Setor.Y < Y_Min Then Y_Min = v_Setor.Y
					Next
					v_Shape = v_Layer.FindNext()
				Loop
				' If layer 4 has no shapes, X_Min is still Double.MaxValue, above X_Max, so the
				' handler exits and leaves every extent unchanged.
				If X_Min > X_Max Then Exit Sub

				DeltaX = X_Max - X_Min
				DeltaY = Y_Max - Y_Min
				CentroX = (X_Max + X_Min) / 2
				CentroY = (Y_Max + Y_Min) / 2

				' Builds a square around the centre using the larger dimension. For example,
				' points spanning X 10..50 and Y 20..40 give centre (30,30) and half-side 20, so
				' the square is 10..50 by 10..50.
				If (DeltaX > DeltaY) Then
					Maior = DeltaX / 2
				Else
					Maior = DeltaY / 2
				End If

				X_Min = CentroX - Maior
				X_Max = CentroX + Maior
				Y_Min = CentroY - Maior
				Y_Max = CentroY + Maior
		End Select

		' The same extent goes to all four layers, and RecalcExtent then derives the map extent
		' from them.
		For Contador2 = 1 To 4
			v_Layer = GIS.Get(NomeLayer(Contador2))
			v_Layer.Extent = TGIS_Utils.GisExtent(X_Min, Y_Min, X_Max, Y_Max)
		Next Contador2
		GIS.RecalcExtent()

		' O boxFull do mapa pode ser diferente do BoxFull da área de trabalho.
		GisM.VisibleExtent = TGIS_Utils.GisExtent(GIS.Extent.XMin, GIS.Extent.YMin, GIS.Extent.XMax, GIS.Extent.YMax)
		' The mini-map takes the recalculated map extent before the main map zooms to its full
		' extent, so both views show the new work area.
		GisM.Update()
		GIS.FullExtent()

	End Sub
End Class
