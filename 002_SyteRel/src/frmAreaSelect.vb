Imports TatukGIS.NDK
Imports SyteRel.BaseGis_MdVariaveis

Public Class frmAreaSelect
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Must be set before the form loads; if Nothing, Load shows the error message and the list
    ''' stays empty.
    ''' </summary>
    Public GisAux As TGIS_ViewerWnd

    Private Sub Fr_AreaSelect_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim Fei As TGIS_LayerAbstract
            Dim PS As Integer
            ComboFei.Items.Clear()
            With GisAux.Items
                For PS = 0 To (.Count - 1)
                    If (CType(.Items(PS), TGIS_LayerAbstract).SubType <> 1) Then
                        ' A layer that throws is skipped, so the others still get listed.
                        Try
                            Fei = .Items(PS)
                            If Fei IsNot Nothing Then
                                If (Fei.Name <> NomeArea) Then
                                    ComboFei.Items.Add(Fei.Name)
                                End If
                            End If
                        Catch
                        End Try
                    End If
                Next PS
            End With
            ' Sorting reorders the list, so entry indexes don't match GisAux.Items; find layers by
            ' name.
            ComboFei.Sorted = True
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("Erro na Rotina Fr_AreaSelect_Load." & Environment.NewLine & ex.Message, "Mensagem de Erro", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub
End Class
