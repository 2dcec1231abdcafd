''' <summary>
''' Lists the attribute values of one map shape and highlights that shape while the form is open.
''' MostraInfo selects the shape, fills one list row for each non-deleted field of its layer, then
''' shows the form. ShpObj holds the highlighted shape so that the next MostraInfo call, or closing
''' the form, can unselect and redraw it.
''' </summary>
Public Class frmInfo

    Public Sub New()
        MyBase.New()

        'Chamada necessária pelo Windows Form Designer.
        InitializeComponent()

        'Adicionar os códigos de inicialização após a chamada InitializeComponent()
    End Sub

    ''' <summary>
    ''' Shape currently highlighted by this form; it is set by MostraInfo and read again when the
    ''' form closes.
    ''' </summary>
    Private ShpObj As TatukGIS.NDK.TGIS_Shape

    Private Sub BtnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Closing the form, including through BtnOk, removes the highlight from the shape on the map.
    ''' </summary>
    Private Sub Fr_Info_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        With ShpObj
            .IsSelected = False
            .Invalidate()
        End With
    End Sub

    Sub MostraInfo(ByRef shp As TatukGIS.NDK.TGIS_Shape)
        Dim n As Integer
        Dim flayer As TatukGIS.NDK.TGIS_LayerVector
        Dim Item As Integer
        Dim NomeCam, NomeTab As String
        Try
            ' Unselect the previously shown shape first, so reusing the form leaves only one shape
            ' highlighted.
            If ShpObj IsNot Nothing Then
                With ShpObj
                    .IsSelected = False
                    .Invalidate()
                End With
            End If
            ShpObj = shp.MakeEditable()
            ShpObj.IsSelected = True
            ShpObj.Invalidate()
            NomeTab = BaseGis_MdRotinas.GetNomesTabLayer(ShpObj.Layer.Name).NomeTabela
            LblNomeLayer.Text = ShpObj.Layer.Name
            flayer = ShpObj.Layer
            LstInfo.Items.Clear()
            LstInfo.Visible = True
            ' Row counter kept apart from n, because skipped fields add no row; for example, if
            ' field 1 is deleted, field 2 fills row 1.
            Item = 0
            With LstInfo
                For n = 0 To flayer.Fields.Count - 1
                    ' Deleted fields are skipped, so later fields are still shown.
                    If flayer.FieldInfo(n).Deleted Then Continue For
                    NomeCam = flayer.FieldInfo(n).NewName
                    .Items.Add("")
                    .Items(Item).SubItems(0).Text = NomeCam
                    ' The first field's row shows the shape Uid in place of a stored value.
                    If n = 0 Then
                        .Items(Item).SubItems.Add(ShpObj.Uid.ToString)
                    ElseIf Not ShpObj.GetField(NomeCam) Is Nothing Then
                        ' Double and Single values are shown with three decimals, so 2.5 becomes
                        ' "2.500"; a field with no value leaves its row with only the name.
                        If ShpObj.GetField(NomeCam).GetType Is GetType(Double) Then
                            .Items(Item).SubItems.Add(CDbl(ShpObj.GetField(NomeCam)).ToString("0.000"))
                        ElseIf ShpObj.GetField(NomeCam).GetType Is GetType(Single) Then
                            .Items(Item).SubItems.Add(CSng(ShpObj.GetField(NomeCam)).ToString("0.000"))
                        Else
                            .Items(Item).SubItems.Add(ShpObj.GetField(NomeCam).ToString)
                        End If
                    End If
                    Item += 1
                Next
            End With
            Me.Show()
        Catch ex As Exception
            ' Any error is reported in a message box and the form is not shown.
            MessageBox.Show("Erro na Rotina MostraInfo." + Environment.NewLine + ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
