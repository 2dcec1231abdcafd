' Handles the main form's menu commands: it opens auxiliary forms, fills group spreadsheets from
' the database, owner-draws context-menu items, picks the nearest network shape at a point,
' applies the pointer mode to a clicked shape, saves the boundary area and moves a link's end
' vertex. Every method works on the shared GIS map control, and after layers change it calls
' RecalcExtent and then Update. Both spreadsheet handlers follow the same order: pick the records,
' size the sheet with MontaFpSpreadGrupos, fill cells while summing the DefUsu.NomeAtrib column,
' multiply by FatorConvDemGrupos, then auto-size the columns and show the total. Saving the
' boundary reads and updates the form-level LayArea, ShpArea, NomeArea and PrecisaGravarArea.
Option Strict Off
Option Explicit On

Imports TatukGIS.NDK

Partial Public Class frmPrincipal
    Inherits System.Windows.Forms.Form


#Region "Globais"
    'Janela que mostra informação do elementos

    'Indica se é necessário gravar a área limite

    'Indica o Tipo de cursor

    'Layer da Área Limite
    'Área Limite

#End Region

#Region "Manipula Formularios"

    'Executa exclusão de Layer
    Private Sub MenuLayRet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuLayRetLeg.Click, MenuLayRetBco.Click
        Dim FrDelLayer As frmDelLayer
        ' The flag is True only when the clicked item's caption equals MenuLayRetBco's caption, so
        ' the comparison is by text and not by item identity.
        FrDelLayer = New frmDelLayer(CType(sender, MenuItem).Text = MenuLayRetBco.Text)
        Me.AddOwnedForm(FrDelLayer)
        ' ShowDialog blocks, so the dialog is disposed and the map extent recalculated only after
        ' the user has finished deleting layers.
        FrDelLayer.ShowDialog()
        FrDelLayer.Dispose()
        Me.GIS.RecalcExtent()
        Me.GIS.Update()
    End Sub

    'Mostra Localiza
    Private Sub MenuLocaliza_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuLocaliza.Click
        Dim FrLocaliza As frmLocaliza
        FrLocaliza = New frmLocaliza
        Me.AddOwnedForm(FrLocaliza)
        ' Shown modeless and owned, so it stays above the main form; it is not disposed here.
        FrLocaliza.Show()
    End Sub

    'Mostra sub forma com botões de seleção
    Private Sub MenuSelecao_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuSelecao.Click
        Dim FrConsultas As frmConsultas
        ' Unlike the other forms in this file, it is not added as an owned form.
        FrConsultas = New frmConsultas("")
        FrConsultas.Show()
    End Sub

    'Faz ajustes na tela
    Private Sub MenuUsuarios_Select(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuUsuarios.Select
        With DefUsu
            ' AndAlso short-circuits, so Active is read only when the users layer exists; GIS.Get
            ' is called again for each test.
            MenuUsuGrp.Enabled = (Not (GIS.Get(.NomeLay) Is Nothing)) AndAlso (GIS.Get(.NomeLay).Active)
            ' The area query also needs a boundary area name, which SalvaAreaLimite sets.
            MenuUsuGrpArea.Enabled = (Not (GIS.Get(.NomeLay) Is Nothing)) AndAlso (GIS.Get(.NomeLay).Active) AndAlso (NomeArea <> "")
            MenuUsuGrpAtrib.Enabled = (Not (GIS.Get(.NomeLay) Is Nothing)) AndAlso (GIS.Get(.NomeLay).Active)
            MenuUsuGrpLeBco.Enabled = (Not (GIS.Get(.NomeLay) Is Nothing)) AndAlso (GIS.Get(.NomeLay).Active)
        End With
    End Sub

    'Executa Consulta a partir da Área Limite
    Private Sub MenuUsuGrpArea_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuUsuGrpArea.Click
        Dim Layer As TGIS_LayerVector
        Dim Resp As Integer
        Dim Shp As TGIS_Shape
        Dim UIDs As New ArrayList
        Try
            Layer = GIS.Get(DefUsu.NomeLay)    'Layer Usuários

            'Seleciona por área
            Layer.RevertAll()
            ' Candidates are limited to the boundary's extent and then filtered by the DE-9IM
            ' pattern T*****FF* against ShpArea. RevertAll above has already dropped earlier
            ' selections and edits.
            Shp = Layer.FindFirst(ShpArea.Extent, "", ShpArea, "T*****FF*", True)
            While Not Shp Is Nothing
                ' The UID is the key used later to read this shape's attribute row, so UIDs holds
                ' one entry for each matching shape.
                UIDs.Add(Shp.Uid)
                ' Selection is set on the editable shape that MakeEditable returns.
                Shp = Shp.MakeEditable()
                Shp.IsSelected = True
                Shp.Invalidate()
                ' FindNext continues the query that FindFirst started and returns Nothing when no
                ' matches remain, which ends the loop.
                Shp = Layer.FindNext()
            End While
            ' With no matches, the handler exits before the wait cursor or the group form is
            ' created.
            If UIDs.Count = 0 Then
                MessageBox.Show("Não existe nenhum usuário na área limite.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                Shp = Nothing
                Layer = Nothing
            End If
            Cursor = Cursors.WaitCursor
            '------------------------------------------------------------------------------------------
            Dim FrGrupos As New frmGrupos(0)
            Me.AddOwnedForm(FrGrupos)
            ' The sheet is sized before any cell is written. Row Resp belongs to the Resp-th UID,
            ' so with three UIDs their data goes to rows 0, 1 and 2.
            FrGrupos.MontaFpSpreadGrupos(DefUsu.NumCampos, UIDs.Count)
            With FrGrupos.FpSpreadGrupos.Sheets(0)
                ' Using disposes the connection even if a query throws, and one connection serves
                ' every UID query.
                Using CnxBanco As New OleDb.OleDbConnection(Comum.CnxString)
                CnxBanco.Open()
                Dim TotUsuario As Double = 0   'Total de consumo de usuários
                For Resp = 0 To UIDs.Count - 1
                    ' One query runs per UID. If a UID matched two records, the second would
                    ' overwrite the same row; with none, the row stays empty.
                    Dim ComandoLe As New OleDb.OleDbCommand("SELECT * FROM " & DefUsu.NomeTab & "_FEA WHERE UID = " & UIDs.Item(Resp).ToString, CnxBanco)
                    Dim RegistroLe As OleDb.OleDbDataReader
                    RegistroLe = ComandoLe.ExecuteReader
                    While RegistroLe.Read
                        'Le dados da tabela
                        For C = 0 To RegistroLe.FieldCount - 1
                            'Grava dados da tabela na Planilha
                            .Cells(Resp, C).Value = RegistroLe.GetValue(C)
                            ' Only the column named DefUsu.NomeAtrib adds to the demand total.
                            If RegistroLe.GetName(C) = DefUsu.NomeAtrib AndAlso Not RegistroLe.IsDBNull(C) Then
                                ' With Option Strict Off this is a late-bound conversion to
                                ' Double. A null value in the demand column adds nothing.
                                TotUsuario += RegistroLe.GetValue(C)
                            End If
                        Next C
                    End While
                    ' The reader is closed before the next command runs on the same connection.
                    RegistroLe.Close()
                    ComandoLe.Dispose()
                Next Resp
                CnxBanco.Close()
                '------------------------------------------------------------------------------------------
                'Exibindo o consumo total do usuário a partir dos grupos
                TotUsuario *= FatorConvDemGrupos
                'Ajusta a Coluna
                For Resp = 0 To .ColumnCount - 1
                    .Columns(Resp).Width = 1000 ' Seta uma largura exagerada
                    ' The final width is the preferred width plus 4, so a preferred width of 57
                    ' becomes 61.
                    .Columns(Resp).Width = .Columns(Resp).GetPreferredWidth + 4
                Next Resp
                ' The total has already been multiplied by FatorConvDemGrupos and is shown with
                ' four decimals: a sum of 12.5 times a factor of 0.001 displays as "0.0125".
                FrGrupos.LblAguarde.Text = "Elementos: " & .RowCount.ToString & ", Demanda total (m³/s): " & TotUsuario.ToString("0.0000")
                FrGrupos.LblAguarde.Visible = True
                End Using
            End With
            ' The form is shown only after the sheet is filled and the label set.
            FrGrupos.Show()
            Cursor = Cursors.Default
        Catch ex As Exception
            ' On any error the cursor is restored and the group form created above is never shown.
            Cursor = Cursors.Default
            MessageBox.Show("Erro na Rotina MenuUsuGrpArea_Click." & Environment.NewLine & ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    'Mostra os grupos de usuários por atributo
    Private Sub MenuUsuGrpAtrib_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuUsuGrpAtrib.Click
        Dim FrGrupos As frmGrupos
        ' frmGrupos gets 0 from the area query, 1 here and 2 from the database load.
        FrGrupos = New frmGrupos(1)
        Me.AddOwnedForm(FrGrupos)
        FrGrupos.Show()
    End Sub

    'Carrega um layer do banco e monta a planilha com os dados de usuários
    Private Sub MenuUsuGrpLeBco_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuUsuGrpLeBco.Click
        Dim ComandoLe As OleDb.OleDbCommand
        Dim CnxBanco As OleDb.OleDbConnection
        Dim RegistroLe As OleDb.OleDbDataReader
        Dim FrViewLayer As New frmViewLayer(2)
        Dim NomesTabelas As String
        Dim TotUsuario As Double   'Total de consumo de usuários
        Dim FrGrupos As frmGrupos
        Dim Col, Lin As Integer
        Try
            Me.AddOwnedForm(FrViewLayer)
            ' Work continues only when the dialog returns OK with an item selected; otherwise the
            ' dialog is disposed and nothing is loaded.
            If FrViewLayer.ShowDialog(Me) = DialogResult.OK AndAlso FrViewLayer.ListLayer.SelectedItems.Count > 0 Then
                ' The chosen layer's caption is mapped to its table name, and the attribute table
                ' is that name plus "_FEA".
                NomesTabelas = GetNomesTabLayer(FrViewLayer.ListLayer.SelectedItems(0).ToString).NomeTabela
                ' The layer is loaded into the map first, so the extent is recalculated before the
                ' spreadsheet is built.
                LeDoBancoTTKLS(NomesTabelas, True, GIS, False)
                GIS.RecalcExtent()
                GIS.Update()
            Else
                FrViewLayer.Dispose()
                Exit Sub
            End If
            FrViewLayer.Dispose()
            Cursor = Cursors.WaitCursor
            '------------------------------------------------------------------------------------------
            'Conta os registros do layer
            CnxBanco = New OleDb.OleDbConnection(Comum.CnxString)
            CnxBanco.Open()
            ' Rows are counted first so the sheet has its size before filling. If the count can't
            ' be read, MontaFpSpreadGrupos is not called.
            ComandoLe = New OleDb.OleDbCommand("SELECT COUNT (*) FROM " & NomesTabelas & "_FEA", CnxBanco)
            RegistroLe = ComandoLe.ExecuteReader
            FrGrupos = New frmGrupos(2)
            Me.AddOwnedForm(FrGrupos)
            If RegistroLe.Read Then
                FrGrupos.MontaFpSpreadGrupos(DefUsu.NumCampos, RegistroLe.GetInt32(0))
            End If
            RegistroLe.Close()
            ComandoLe.Dispose()
            CnxBanco.Close()
            With FrGrupos.FpSpreadGrupos.Sheets(0)
                CnxBanco = New OleDb.OleDbConnection(Comum.CnxString)
                CnxBanco.Open()
                ' A second connection reads every record of the table. This differs from the area
                ' query, which reads only the UIDs found inside the boundary.
                ComandoLe = New OleDb.OleDbCommand("SELECT * FROM " & NomesTabelas & "_FEA", CnxBanco)
                RegistroLe = ComandoLe.ExecuteReader
                TotUsuario = 0
                Lin = 0
                While RegistroLe.Read
                    'Le dados da tabela
                    For Col = 0 To RegistroLe.FieldCount - 1
                        'Grava dados da tabela na Planilha
                        .Cells(Lin, Col).Value = RegistroLe.GetValue(Col)
                        If RegistroLe.GetName(Col) = DefUsu.NomeAtrib AndAlso Not RegistroLe.IsDBNull(Col) Then
                            TotUsuario += RegistroLe.GetValue(Col)
                        End If
                    Next Col
                    ' Lin advances once per record, so rows follow the reader's order starting at
                    ' 0.
                    Lin += 1
                End While
                RegistroLe.Close()
                ComandoLe.Dispose()
                CnxBanco.Close()
                '------------------------------------------------------------------------------------------
                TotUsuario *= FatorConvDemGrupos
                'Ajusta a Coluna
                For Col = 0 To .ColumnCount - 1
                    ' Widening first and then setting the preferred width plus 4 follows the same
                    ' sizing step as the area query.
                    .Columns(Col).Width = 1000 ' Seta uma largura exagerada
                    .Columns(Col).Width = .Columns(Col).GetPreferredWidth + 4
                Next Col
                FrGrupos.LblAguarde.Text = "Elementos: " & .RowCount.ToString & ", Demanda total (m³/s): " & TotUsuario.ToString("0.0000")
                FrGrupos.LblAguarde.Visible = True
            End With
            ' Shown modeless after the total label is filled in.
            FrGrupos.Show()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            MessageBox.Show("Erro na Rotina MenuUsuGrpLeBco_Click." & Environment.NewLine & ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on success and on error. Readers and connections left as Nothing by an early
            ' failure are skipped, and closing an already closed connection does nothing.
            If Not (RegistroLe Is Nothing) Then RegistroLe.Close()
            If Not (CnxBanco Is Nothing) Then CnxBanco.Close()
        End Try
    End Sub

    'Mostra a forma de atributos do layer de usuários
    Private Sub MenuUsuLayAtrib_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuUsuLayAtrib.Click
        Dim FrUsuLayAtrib As frmUsuLayAtrib
        ' Shown modeless and owned by the main form, like frmLocaliza.
        FrUsuLayAtrib = New frmUsuLayAtrib()
        Me.AddOwnedForm(FrUsuLayAtrib)
        FrUsuLayAtrib.Show()
    End Sub

#End Region

#Region "Colocação de Imagem no Menus"

    'Desenha itens de Menu
    Private Sub MnuItems_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)
        ' Img picks an entry in ImgListTbar from the parent menu and the item index. Index 2 under
        ' CtxMenuBarZoom draws image 8, and an unmatched index leaves Img at 0.
        Dim Img As Integer
        ' Parent menus are identified by comparing the GetHashCode values of the two context
        ' menus, recomputed on every draw.
        Dim MnuPai() As Integer = {CtxMenuBarZoom.GetHashCode, CtxMenuPointer.GetHashCode}
        With (CType(sender, MenuItem))
            Dim CorOriginal As Color = Me.BackColor
            Select Case .Parent.GetHashCode
                Case MnuPai(0)
                    Select Case e.Index
                        Case 0
                            Img = 10
                        Case 1
                            Img = 7
                        Case 2
                            Img = 8
                        Case 3
                            Img = 12
                    End Select
                Case MnuPai(1)
                    Select Case e.Index
                        Case 0
                            Img = 5
                        Case 1
                            Img = 13
                    End Select
                Case MnuPai(2)
                    Select Case e.Index
                        Case 0
                            Img = 23
                        Case 1
                            Img = 27
                    End Select
            End Select
            ' Only a state exactly equal to NoAccelerator gets the plain style; any other state
            ' value, including combined flags, gets the highlighted style.
            If e.State <> DrawItemState.NoAccelerator Then
                With e.Graphics
                    Using BrFundo As New SolidBrush(System.Drawing.ColorTranslator.FromHtml("#316AC5")), BrTexto As New SolidBrush(Color.White), BrIcone As New SolidBrush(System.Drawing.ColorTranslator.FromHtml("#DEEFFD"))
                        ' Highlight style: a blue band starts 33 pixels in, leaving a 33-pixel
                        ' light-blue icon strip, with white text at x = 35 and a dark-blue border.
                        .FillRectangle(BrFundo, e.Bounds.X + 33, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height - 2)
                        .DrawString(CType(sender, MenuItem).Text, Me.Font, BrTexto, 35, e.Bounds.Y + 3)
                        .FillRectangle(BrIcone, e.Bounds.X, e.Bounds.Y, 33, e.Bounds.Height)
                    End Using
                    .DrawRectangle(System.Drawing.Pens.DarkBlue, e.Bounds.X, e.Bounds.Y, e.Bounds.Width - 1, e.Bounds.Height - 2)
                    ' The icon is drawn one pixel inside the item's top-left corner, over the
                    ' strip.
                    .DrawImage(Me.ImgListTbar.Images.Item(Img), e.Bounds.X + 1, e.Bounds.Y + 1)
                End With
            Else
                With e.Graphics
                    ' Plain style: the form's own BackColor behind the text, a cream icon strip
                    ' and black text.
                    Using BrFundo As New SolidBrush(CorOriginal), BrIcone As New SolidBrush(System.Drawing.ColorTranslator.FromHtml("#F6F5ED")), BrTexto As New SolidBrush(Color.Black)
                        .FillRectangle(BrFundo, e.Bounds.X + 33, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)
                        .FillRectangle(BrIcone, e.Bounds.X, e.Bounds.Y, 33, e.Bounds.Height)
                        .DrawString(CType(sender, MenuItem).Text, Me.Font, BrTexto, 35, e.Bounds.Y + 3)
                    End Using
                    .DrawImage(Me.ImgListTbar.Images.Item(Img), e.Bounds.X + 1, e.Bounds.Y + 1)
                End With
            End If
        End With
    End Sub

    ''' <summary>
    ''' Separators (caption "-") are 5 pixels high and other items 32. Width is 110 under
    ''' CtxMenuBarZoom and 120 under CtxMenuPointer, and any other parent keeps the default width.
    ''' </summary>
    Private Sub MnuItems_MeasureItem(ByVal sender As Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs)
        Dim MnuPai() As Integer = {CtxMenuBarZoom.GetHashCode, CtxMenuPointer.GetHashCode}
        With CType(sender, MenuItem)
            If .Text = "-" Then
                e.ItemHeight = 5
            Else
                e.ItemHeight = 32
            End If
            Select Case .Parent.GetHashCode
                Case MnuPai(0)
                    e.ItemWidth = 110
                Case MnuPai(1)
                    e.ItemWidth = 120
                Case MnuPai(2)
                    e.ItemWidth = 90
            End Select
        End With
    End Sub

#End Region

#Region "Rotinas diversas"

    'Pega o Link mais próximo
    Private Function PegaLinkAcqua(ByVal Pnt As TGIS_Point) As TGIS_Shape
        ' Searches the NomeLayer(4) layer within 10 / GIS.Zoom map units of Pnt; at a Zoom of 2
        ' that is 5 units. A found arc is flashed as feedback.
        Dim Layer As TGIS_LayerVector
        Dim Lay As TGIS_LayerAbstract
        Dim Shp As TGIS_ShapeArc
        Try
            Lay = GIS.Get(NomeLayer(4))
            Layer = CType(Lay, TGIS_LayerVector)
            ' If the nearest shape is not an arc the cast throws, the catch shows a message and
            ' the function returns Nothing.
            Shp = CType(Layer.Locate(Pnt, (10 / GIS.Zoom)), TatukGIS.NDK.TGIS_ShapeArc)
            If Not (Shp Is Nothing) Then
                Shp.Flash(1, 50)
            End If
            Return Shp
        Catch ex As Exception
            MessageBox.Show("Erro na Rotina PegaLinkAcqua." & Environment.NewLine & ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End Try
    End Function

    'Pega o no Aquaview mais próximo
    Private Function PegaNoAcqua(ByVal Pnt As TGIS_Point) As TGIS_Shape
        ' Tries the NomeLayer(1), (2) and (3) layers in that order with the same zoom-scaled
        ' tolerance, and the first layer with a hit wins.
        Dim Lay As TGIS_LayerAbstract
        Dim Layer As TGIS_LayerVector
        Dim Shp As TGIS_ShapePoint
        Try
            Lay = GIS.Get(NomeLayer(1))
            Layer = CType(Lay, TGIS_LayerVector)
            Shp = CType(Layer.Locate(Pnt, (10 / GIS.Zoom)), TatukGIS.NDK.TGIS_ShapePoint)
            If Shp Is Nothing Then
                Lay = GIS.Get(NomeLayer(2))
                Layer = CType(Lay, TGIS_LayerVector)
                Shp = CType(Layer.Locate(Pnt, (10 / GIS.Zoom)), TatukGIS.NDK.TGIS_ShapePoint)
            End If
            If Shp Is Nothing Then
                Lay = GIS.Get(NomeLayer(3))
                Layer = CType(Lay, TGIS_LayerVector)
                Shp = CType(Layer.Locate(Pnt, (10 / GIS.Zoom)), TatukGIS.NDK.TGIS_ShapePoint)
            End If
            If Not (Shp Is Nothing) Then
                Shp.Flash(1, 50)
            End If
            Return Shp
        Catch ex As Exception
            MessageBox.Show("Erro na Rotina PegaNoAcqua." & Environment.NewLine & ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End Try
    End Function

    'Processa os tipos de informação
    Private Sub ProcessaTipoInfo(ByVal Shape As TGIS_Shape, ByVal XShift As Boolean)
        ' A Static local keeps its value across calls to this method.
        Static BkpShpVarrer As TGIS_ShapePolygon
        Try
            ' In information mode the remembered polygon is deselected first. If repainting it
            ' throws, the reference is dropped so later calls skip it.
            If TipoInfo = Pointer.Informacao AndAlso Not (BkpShpVarrer Is Nothing) Then
                BkpShpVarrer.IsSelected = False
                Try
                    BkpShpVarrer.Invalidate()
                Catch
                    BkpShpVarrer = Nothing
                End Try
            End If
            Select Case TipoInfo
                Case Is = Pointer.Selecao
                    ' Selection mode toggles the clicked shape's selection on its editable copy,
                    ' and a remembered polygon is set to the same state.
                    Shape = Shape.MakeEditable()
                    With Shape
                        .IsSelected = Not .IsSelected
                        .Invalidate()
                    End With
                    If Not (BkpShpVarrer Is Nothing) Then
                        BkpShpVarrer.IsSelected = Shape.IsSelected
                        BkpShpVarrer.Invalidate()
                    End If
                    '----------------------------------------------------------------------------------------
                    'Declara o frmInfo Aqui para que o design Exporte o formulário de informação do usuario
                Case Is = Pointer.Informacao
                    ' A single info window is reused across clicks and recreated only when it was
                    ' never made or has been closed.
                    If FrInfo Is Nothing OrElse FrInfo.IsDisposed Then
                        FrInfo = New frmInfo
                        Me.AddOwnedForm(FrInfo)
                    End If
                    FrInfo.MostraInfo(Shape)
            End Select
        Catch ex As Exception
            ' Errors are swallowed: the cursor is reset and no message is shown.
            Cursor = Cursors.Default
        End Try
    End Sub

    'Grava a Área Limite no Banco de Dados
    Private Function SalvaAreaLimite() As Boolean
        Dim LayerArea As New TGIS_LayerVector
        ' The boundary is the last shape of the area layer: a captured area comes after the empty
        ' polygon TracaArea made first.
        ShpArea = LayArea.GetShape(LayArea.GetLastUid)
        With LayerArea
            ' An empty caption, from cancelling or a blank entry, returns False before the new
            ' layer is added to the map and leaves PrecisaGravarArea unchanged.
            .Caption = PelsaVex.Uteis.InputBox.Show("Forneça um nome para esta Área Limite.", "Nome da Área Limite", "").Text
            If .Caption = "" Then
                Return False
            End If
            ' Names longer than 30 characters keep their first 30, so a 35-character name loses
            ' its last 5.
            If .Caption.Length > 30 Then
                .Caption = .Caption.Substring(0, 30)
            End If
            .Name = AcertaNome(.Caption)
        End With
        LayerArea.AddShape(ShpArea)
        GIS.Add(LayerArea)
        ' Only after the database write succeeds is the map's area replaced by the copy read back
        ' from the database.
        If GravaFeicao(GIS, LayerArea, LayerArea.Name, 0, "", True) Then
            '--------------------------------------------------------
            'Grava Área Limite na variável TatuKGIS
            Dim DadosLayerArea As t_TabelaLayer = GetNomesTabLayer(LayerArea.Name)
            ' The previous area layer and the temporary layer are removed before NomeArea points
            ' to the stored layer, so the reload does not meet a layer of the same name.
            GIS.Delete(NomeArea)
            GIS.Delete(LayerArea.Name)
            NomeArea = DadosLayerArea.NomeLayer
            LeDoBancoTTKLS(DadosLayerArea.NomeTabela, True, GIS, True)
            LayArea = GIS.Get(NomeArea)
            ' After the reload the boundary is read as shape UID 1 of the reloaded layer.
            ShpArea = LayArea.GetShape(1)
            '----------------------------------------------------------------------------
            PrecisaGravarArea = False
        Else
            ' On failure the temporary layer is removed and the flag stays True, marking the area
            ' as still unsaved.
            GIS.Delete(LayerArea.Name)
            PrecisaGravarArea = True
        End If
        GIS.Update()
        ' Returns True only when the area was written and reloaded.
        Return Not (PrecisaGravarArea)
    End Function

    'Seta PointZ
    Private Sub SetPoint(ByVal Lay As TGIS_LayerSqlAbstract, ByRef Lk As TGIS_Shape, ByVal Ini As Boolean, ByVal Pt As TGIS_Point)
        Dim Resp As Integer
        Dim PtsLk As New ArrayList
        ' Only part 0 is copied, so the shape is expected to hold a single part with at least one
        ' point.
        For Resp = 0 To Lk.GetNumPoints - 1
            PtsLk.Add(Lk.GetPoint(0, Resp))
        Next
        ' Ini chooses the first vertex and otherwise the last; for a 4-point link with Ini False,
        ' index 3 is replaced by Pt.
        If Ini Then
            Resp = 0
        Else
            Resp = PtsLk.Count - 1
        End If
        PtsLk.Item(Resp) = Pt
        With Lk
            ' The shape is cleared and rebuilt as one part from the edited list, so the other
            ' vertices keep their order.
            .Reset()
            .Lock(TGIS_Lock.Extent)
            .AddPart()
            For Resp = 0 To PtsLk.Count - 1
                .AddPoint(PtsLk.Item(Resp))
            Next
            .Unlock()
        End With
    End Sub

#End Region

End Class
