''' <summary>
''' Chooses the layer and numeric attribute that hold the user demands and the flow unit they are
''' given in, and stores the choice in DefUsu. Load fills the layer list, drops the layers named by
''' NomeLayer(1) to NomeLayer(4), fills the units and restores an earlier choice. Picking a layer
''' refills the attribute list. OK saves the selection, sets FatorConvDemGrupos to convert the
''' chosen unit into m³/s and records the layer's field count.
''' </summary>
Public Class frmUsuLayAtrib

    ''' <summary>
    ''' QualUnidade is the 1-based position in this array, and the factors in BtnOk_Click follow the
    ''' same order.
    ''' </summary>
    Dim UsuUnids As String() = {"m³/s", "l/s", "m³/h", "l/h"}

    Private Sub BaseGis_FrUsuLayAtrib_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        AtualizaListaLayers_Combo(CmbLay, True)
        ' Errors raised while removing these names are swallowed, so the form still opens.
        Try
            Dim i As Integer
            For i = 1 To 4
                CmbLay.Items.Remove(NomeLayer(i))
            Next
        Catch ex As Exception

        End Try
        CarregaCmbUnid()
        With DefUsu
            ' A saved unit of 0 means no unit was chosen yet, so the combos are left empty.
            If .NomeLay <> "" And .NomeAtrib <> "" And .QualUnidade > 0 Then
                CmbLay.Text = .NomeLay
                CmbAtrib.Text = .NomeAtrib
                CmbUnid.Text = UsuUnids(.QualUnidade - 1)
            End If
        End With
    End Sub

    Private Sub BtnCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancelar.Click
        Me.Close()
    End Sub

    Private Sub BtnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        If CmbLay.Text <> "" And CmbAtrib.Text <> "" And CmbUnid.Text <> "" Then
            With DefUsu
                .NomeLay = CmbLay.Text
                .NomeTab = GetNomesTabLayer(CmbLay.Text).NomeTabela
                .NomeAtrib = CmbAtrib.Text
                ' An index of -1, from text that matches no item, gives 0; no case matches it, so
                ' FatorConvDemGrupos keeps its previous value.
                .QualUnidade = CmbUnid.SelectedIndex + 1
                Select Case .QualUnidade
                    Case 1
                        FatorConvDemGrupos = 1
                    Case 2
                        FatorConvDemGrupos = 0.001
                    Case 3
                        ' One m³/h is 1/3600 m³/s, and l/h adds a further factor of 0.001, giving
                        ' about 2.78e-7.
                        FatorConvDemGrupos = 0.000277777778
                    Case 4
                        FatorConvDemGrupos = 0.000000277777778
                End Select
                Dim layer As TatukGIS.NDK.TGIS_LayerSqlAbstract = frmPrincipal.GIS.Get(CmbLay.Text)
                .NumCampos = layer.Fields.Count
            End With
            Me.Close()
        Else
            MessageBox.Show("É necessário definir o layer, o atributo e a unidade das vazões.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub


    Private Sub CarregaCmbUnid()
        With CmbUnid
            .Items.Clear()
            .Sorted = False
            Dim i As Integer
            For i = 0 To UsuUnids.GetUpperBound(0)
                .Items.Add(UsuUnids(i))
            Next
        End With
    End Sub

    Private Sub CmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbLay.SelectedIndexChanged
        Dim i As Integer
        Dim Tab As String
        Try
            CmbAtrib.Items.Clear()
            CmbAtrib.Sorted = False
            CmbAtrib.Text = ""

            Tab = GetNomesTabLayer(CmbLay.Text).NomeTabela

            Dim layer As TatukGIS.NDK.TGIS_LayerSqlAbstract = frmPrincipal.GIS.Get(CmbLay.Text)

            For i = 0 To layer.Fields.Count - 1
                ' Only Float and Number fields are offered, because the attribute must hold flow
                ' values.
                If layer.FieldInfo(i).FieldType = TatukGIS.NDK.TGIS_FieldType.Float Or layer.FieldInfo(i).FieldType = TatukGIS.NDK.TGIS_FieldType.Number Then
                    CmbAtrib.Items.Add(layer.FieldInfo(i).NewName)
                End If
            Next
            CmbAtrib.Sorted = True
        Catch ex As Exception
            MessageBox.Show("Erro na Rotina CmbLay_SelectedIndexChanged." & Environment.NewLine & ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
