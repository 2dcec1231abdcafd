' Sums a numeric attribute over the features of a chosen layer that relate to the most recently
' added polygon of the area layer named by NomeArea, listing each feature's ID and value. Loading
' fills the layer combo, and choosing a layer fills the ID combo with every field and the value
' combo with only Float or Number fields. The OK button runs the spatial search, totals the values
' and selects the matched shapes. Changing any combo clears the list and total, so a shown total
' always matches the current choices.
Imports System.Windows.Forms
Public Class frmSomatoria

    Private Sub frmSomatoria_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.lblValorSomatoria.Text = ""
        Dim n As Object
        BaseGis_MdRotinas.AtualizaListaLayers_Combo(Me.CmbLay, True)
        ' Exit For after Remove is required, because continuing a For Each over a collection that
        ' was just changed would raise an exception. The area layer is dropped so it cannot be
        ' summed against itself.
        For Each n In CmbLay.Items
            If n.ToString = NomeArea Then
                Me.CmbLay.Items.Remove(n)
                Exit For
            End If
        Next
    End Sub

    Private Sub BtnCancela_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancela.Click
        Me.Close()
    End Sub

    Private Sub CmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbLay.SelectedIndexChanged
        Dim i As Integer
        Dim LayerShape As TatukGIS.NDK.TGIS_LayerSqlAbstract
        Dim NomeTab As String
        Try
            Me.LstInfo.Items.Clear()
            Me.lblValorSomatoria.Text = ""
            Me.CmbId.Enabled = True
            Me.CmbValor.Enabled = True
            ' Both field combos are emptied before refilling, so fields from the previously chosen
            ' layer never remain.
            With Me.CmbId
                .Items.Clear()
                .Text = ""
            End With
            With Me.CmbValor
                .Items.Clear()
                .Text = ""
            End With

            NomeTab = BaseGis_MdRotinas.GetNomesTabLayer(CmbLay.Text).NomeTabela
            LayerShape = frmPrincipal.GIS.Get(CmbLay.Text)

            For i = 0 To LayerShape.Fields.Count - 1
                Me.CmbId.Items.Add(LayerShape.FieldInfo(i).NewName)
                If LayerShape.FieldInfo(i).FieldType = TatukGIS.NDK.TGIS_FieldType.Float OrElse _
                        LayerShape.FieldInfo(i).FieldType = TatukGIS.NDK.TGIS_FieldType.Number Then
                    Me.CmbValor.Items.Add(LayerShape.FieldInfo(i).NewName)
                End If
            Next

            'Coloco os dados em ordem alfabética
            Me.CmbId.Sorted = True
            ' Setting Sorted after the items are added still sorts the existing entries.
            Me.CmbValor.Sorted = True


        Catch ex As Exception
            MessageBox.Show("Erro na Rotina CmbLay_SelectedIndexChanged." & Environment.NewLine & ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub BtnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        Dim GIS As TatukGIS.NDK.TGIS_ViewerWnd

        Dim Shape As TatukGIS.NDK.TGIS_Shape
        Dim ShapePoligono As TatukGIS.NDK.TGIS_ShapePolygon
        Dim LayerShape As TatukGIS.NDK.TGIS_LayerVector
        Dim temp As Double
        Dim total As Double = 0
        GIS = frmPrincipal.GIS
        LayerShape = GIS.Get(NomeArea)
        If LayerShape Is Nothing Then Exit Sub
        'Procuro a área que irá ser recortada
        ShapePoligono = LayerShape.GetShape(LayerShape.GetLastUid)
        If ShapePoligono Is Nothing Then Exit Sub
        LayerShape = GIS.Get(Me.CmbLay.Text)
        If LayerShape Is Nothing OrElse Me.CmbValor.Text = "" Then Exit Sub
        'Procuro os objetos que estão dentro dessa área
        Shape = LayerShape.FindFirst(ShapePoligono.Extent, "", ShapePoligono, "T*T******", True)

        'Para cada área selecionada le o atributo e adiciona a variável total
        Me.LstInfo.Items.Clear()
        Me.lblValorSomatoria.Text = ""
        Do While Not (Shape Is Nothing)
            ' The matched shape is made editable so it can be marked as selected and redrawn.
            Shape = Shape.MakeEditable()
            With Shape
                ' Parsing uses the current culture; an empty value or text that is not a number
                ' counts as zero.
                Dim valor As Object = .GetField(Me.CmbValor.Text)
                If valor Is Nothing OrElse Not Double.TryParse(valor.ToString, temp) Then temp = 0
                ' For example, values "2.5", empty and "abc" add 2.5, 0 and 0, so the label shows
                ' 2.500.
                total += temp
                Me.LstInfo.Items.Add(.GetField(Me.CmbId.Text).ToString)
                Me.LstInfo.Items(Me.LstInfo.Items.Count - 1).SubItems.Add(temp.ToString())
                .IsSelected = True
                .Invalidate()
            End With
            ' FindNext continues the same query started by FindFirst and returns Nothing when no
            ' matches remain, which ends the loop.
            Shape = LayerShape.FindNext()
        Loop
        Me.lblValorSomatoria.Text = total.ToString("#0.000")
        Shape = Nothing
        LayerShape = Nothing
    End Sub

    Private Sub botCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles botCopy.Click
        ' The clipboard is emptied even when there is no total, so stale content is never left
        ' behind.
        Clipboard.Clear()
        ' SetText throws on empty text, so it is only called once a total is shown.
        If lblValorSomatoria.Text <> "" Then Clipboard.SetText(lblValorSomatoria.Text)
    End Sub

    Private Sub CmbValor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbValor.SelectedIndexChanged
        Me.LstInfo.Items.Clear()
        lblValorSomatoria.Text = ""
    End Sub

    Private Sub CmbId_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbId.SelectedIndexChanged
        Me.LstInfo.Items.Clear()
        lblValorSomatoria.Text = ""
    End Sub
End Class
