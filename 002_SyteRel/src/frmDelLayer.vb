' Lists map layers and removes the selected ones from the viewer, and can also delete their layer
' files, tables and registry rows from the local database. The Boolean passed to the constructor
' sets the mode: it shapes the list that the load handler fills and picks which removal path the
' delete button takes. Each selected entry is resolved to a table record by GetNomesTabLayer
' before a path is chosen.
Option Strict Off
Option Explicit On
Imports System.Windows
Imports TatukGIS.NDK
Public Class frmDelLayer
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set once in the constructor and read by both the load and the delete handlers.
    ''' </summary>
    Dim TiradoBco As Boolean

    Public Sub New(ByVal RetiraBco As Boolean)
        MyBase.New()
        Me.InitializeComponent()
        TiradoBco = RetiraBco
    End Sub

    Private Sub BotApaga_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BotApaga.Click
        Dim TabelaLayer As BaseGis_MdVariaveis.t_TabelaLayer
        Dim ConBcoLocal As OleDb.OleDbConnection
        Dim Comando As OleDb.OleDbCommand
        Dim I As Integer

        ' With nothing selected the handler returns before any connection is opened.
        If Me.ListLayer.SelectedItems.Count = 0 Then
            Return
        End If

        If TiradoBco = True Then
            ' Confirmation is asked only on the permanent path, and Button2 (No) is the default,
            ' so pressing Enter cancels.
            If MessageBox.Show("Isto retira DEFINITIVAMENTE do Banco os layers selecionados. Continua?", "Confirme", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                Exit Sub
            End If
        End If

        Try

            ConBcoLocal = New OleDb.OleDbConnection(Comum.Comum_MdVariaveis.CnxString)
            ConBcoLocal.Open()
            For Each I In Me.ListLayer.SelectedIndices
                TabelaLayer = BaseGis_MdRotinas.GetNomesTabLayer(Me.ListLayer.Items(I).ToString)
                ' An empty NomeLayer means no table record was found, so the entry's own text is
                ' removed from the viewer and nothing is touched in the database.
                If TabelaLayer.NomeLayer = "" Then
                    DirectCast(frmPrincipal.GIS, TGIS_Viewer).Delete(Me.ListLayer.Items(I).ToString())
                    Continue For
                End If
                ' NomeArea is cleared whenever a table with the Ar_Lmt prefix is removed, in
                ' either mode.
                If TabelaLayer.NomeTabela.StartsWith("Ar_Lmt") Then
                    BaseGis_MdVariaveis.NomeArea = ""
                End If
                If TiradoBco = True Then
                    ' Each step has its own empty Catch, so a missing file or table does not stop
                    ' the later steps or the remaining layers.
                    Try
                        IO.File.Delete(Comum.Comum_MdVariaveis.WorkPath & TabelaLayer.NomeTabela & ".ttkls")
                    Catch
                    End Try
                    Try
                        DirectCast(frmPrincipal.GIS, TGIS_Viewer).Delete(TabelaLayer.NomeLayer)
                    Catch
                    End Try

                    ' Each layer owns two tables named by suffix; for table X this drops X_GEO and
                    ' then X_FEA.
                    Dim Comando_sql As String = "DROP TABLE " & TabelaLayer.NomeTabela & "_GEO"
                    Comando = New OleDb.OleDbCommand(Comando_sql, ConBcoLocal)
                    Try
                        Comando.ExecuteNonQuery()
                    Catch
                    End Try
                    Comando_sql = "DROP TABLE " & TabelaLayer.NomeTabela & "_FEA"
                    Comando = New OleDb.OleDbCommand(Comando_sql, ConBcoLocal)
                    Try
                        Comando.ExecuteNonQuery()
                    Catch
                    End Try
                    ' Registry rows keyed by the base table name are removed from ttkGISLayerSQL
                    ' and Nome_Layer.
                    Comando_sql = "DELETE * FROM ttkGISLayerSQL WHERE NAME= @A"
                    Comando = New OleDb.OleDbCommand(Comando_sql, ConBcoLocal)
                    Comando.Parameters.AddWithValue("@A", TabelaLayer.NomeTabela)
                    Try
                        Comando.ExecuteNonQuery()
                    Catch
                    End Try
                    Comando_sql = "DELETE * FROM Nome_Layer WHERE Nome_Table= @A"
                    Comando = New OleDb.OleDbCommand(Comando_sql, ConBcoLocal)
                    Comando.Parameters.AddWithValue("@A", TabelaLayer.NomeTabela)
                    Try
                        Comando.ExecuteNonQuery()
                    Catch
                    End Try
                    Comando.Dispose()
                Else
                    Try
                        ' Viewer-only path: tries the record's layer name first, then the list
                        ' text; an error in that fallback reaches the outer handler and ends the
                        ' loop.
                        DirectCast(frmPrincipal.GIS, TGIS_Viewer).Delete(TabelaLayer.NomeLayer)
                    Catch
                        DirectCast(frmPrincipal.GIS, TGIS_Viewer).Delete(Me.ListLayer.Items(I).ToString())
                    End Try
                End If
            Next
            ConBcoLocal.Close()
        Catch ex As Exception
            MessageBox.Show("Erro na Rotina BotApaga_Click." & Environment.NewLine & ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If ConBcoLocal IsNot Nothing Then ConBcoLocal.Dispose()
        End Try
    End Sub

    Private Sub Fr_DelLayer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The mode flag fills two argument positions, so the listed layers follow the same mode as
        ' the delete button.
        BaseGis_MdRotinas.AtualizaListaLayers_List(Me.ListLayer, TiradoBco, 0, TiradoBco, 1)
        Me.ListLayer.Sorted = True
    End Sub
End Class
