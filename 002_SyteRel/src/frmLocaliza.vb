' Lets the user pick a layer, one of its attributes and then a feature by that attribute's value,
' lists the feature's field values, and zooms to and selects it on the main map. Choosing a layer
' fills the attribute combo. Choosing an attribute queries the layer's _FEA table over OleDb and
' fills the element combo. Choosing an element fills the info list, and the locate button acts on
' that element. The form-level Hash links these steps: it maps each element combo text to a
' feature UID, and both later handlers read it back with the combo text.
Imports TatukGIS.NDK
Imports SyteRel.Comum.Comum_MdVariaveis
Public Class frmLocaliza

    ''' <summary>
    ''' Keys are the element combo texts, made unique by the empty-value and duplicate handling in
    ''' CmbAtrib_SelectedIndexChanged; values are feature UIDs.
    ''' </summary>
    Dim Hash As New Hashtable

    Private Sub BtnLoca_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                                     Handles BtnLoca.Click
        Dim Lay As TGIS_LayerSqlAbstract
        Dim Uid As Integer
        Dim Elem As TGIS_Shape
        Try
            ' With nothing chosen there is no key to look up in Hash.
            If CmbElem.SelectedIndex = -1 Then Exit Sub
            Lay = CType(frmPrincipal.GIS.Get(CmbLay.Text), TGIS_LayerSqlAbstract)
            Uid = Hash(CmbElem.Text)
            ' The shape is fetched by the UID stored for the chosen text and made editable before
            ' its selection state is changed.
            Elem = Lay.GetShape(Uid).MakeEditable

            AjustaZoom(Elem)
            Elem.IsSelected = True
            Elem.Invalidate()
            Elem = Nothing : Lay = Nothing

            ' The form closes only when every step succeeded; on an error the message is shown and
            ' the form stays open.
            Me.Close()
        Catch ex As Exception
            MessageBox.Show("Erro na Rotina BtnLoca_Click." & Environment.NewLine & ex.Message, _
                            "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub CmbAtrib_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                                             Handles CmbAtrib.SelectedIndexChanged
        Dim CnxOle As OleDb.OleDbConnection, DR As OleDb.OleDbDataReader
        Dim CmdOle As OleDb.OleDbCommand
        Dim Lay As TGIS_LayerSqlAbstract, Elem As TGIS_Shape
        Dim Descr As String
        Dim NomeTabEla As String, Campo As String = ""
        Dim ExcVazios As Integer
        Try
            Lay = CType(frmPrincipal.GIS.Get(CmbLay.Text), TGIS_LayerSqlAbstract)
            ' Hash is cleared after this check, together with the element combo. The check only looks for a shape inside the map's
            ' current extent; with none, the method returns before the combos are reset.
            Elem = CType(Lay, TGIS_LayerVector).FindFirst(frmPrincipal.GIS.Extent)
            If Elem Is Nothing Then _
                MessageBox.Show("Não há elementos neste layer.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning) : Exit Sub

            ' The locate button stays disabled while Hash and the combo are rebuilt; both the
            ' success path and the error path turn it back on.
            Cursor = Cursors.WaitCursor : BtnLoca.Enabled = False
            PBar.Value = 0 : PBar.Minimum = 0
            PBar.Visible = True : PBar.Refresh() : LblAguarde.Visible = True : LblAguarde.Refresh()
            Hash.Clear() : CmbElem.Items.Clear() : CmbElem.Sorted = False : CmbElem.Text = "" : CmbElem.Enabled = False

            LstInfo.Items.Clear() : LstInfo.Refresh()

            ' The shared connection string is tried first; if opening or counting fails, the
            ' connection is rebuilt from the layer's own ADO parameter and the same query is
            ' repeated, with no further fallback.
            Try
                CnxOle = New OleDb.OleDbConnection(CnxString)
                CnxOle.Open()
                CmdOle = New OleDb.OleDbCommand("SELECT COUNT(*) FROM " & Lay.Table & "_FEA", CnxOle)
                DR = CmdOle.ExecuteReader()
            Catch
                If CnxOle IsNot Nothing Then CnxOle.Dispose()
                CnxOle = New OleDb.OleDbConnection(Lay.SQLParameter("ADO"))
                CnxOle.Open()
                CmdOle = New OleDb.OleDbCommand("SELECT COUNT(*) FROM " & Lay.Table & "_FEA", CnxOle)
                DR = CmdOle.ExecuteReader()
            End Try

            DR.Read()
            ' One is added to the row count, so for 10 rows Maximum is 11 and the loop below
            ' raises Value to 10.
            PBar.Maximum = CInt(DR.GetValue(0)) + 1
            DR.Close()

            ExcVazios = 1
            NomeTabEla = GetNomesTabLayer(CmbLay.Text).NomeTabela
            Campo = CStr(CmbAtrib.Text)

            With CmdOle
                ' Rows arrive sorted by the chosen field, and CmbElem.Sorted was turned off above
                ' so the combo keeps this database order.
                .CommandText = "SELECT UID, " & Campo & " FROM " & Lay.Table & "_FEA ORDER BY " & Campo & ";"
                DR = CmdOle.ExecuteReader()

                While DR.Read()
                    ' Null or blank values get numbered placeholders as keys: the first becomes
                    ' Campo_Vazio_1, the next Campo_Vazio_2.
                    If DR.GetValue(1).GetType Is GetType(DBNull) OrElse DR.GetValue(1).ToString().Trim() = "" Then

                        Descr = "Campo_Vazio_" & ExcVazios.ToString()
                        ExcVazios += 1
                        Hash.Add(Descr, DR.GetInt32(0))
                    Else
                        Descr = CStr(DR.GetValue(1).ToString())
                        ' Hashtable.Add throws on a repeated key, so a second row with value Rua A
                        ' and UID 9 is stored as Rua A_9 while the first keeps Rua A.
                        Try
                            Hash.Add(Descr, DR.GetInt32(0))
                        Catch
                            Descr &= "_" & DR.GetInt32(0).ToString()
                            Hash.Add(Descr, DR.GetInt32(0))
                        End Try
                    End If
                    CmbElem.Items.Add(Descr)
                    PBar.Value += 1
                End While
            End With

            CmbElem.Enabled = True
            PBar.Visible = False : LblAguarde.Visible = False
            ' Maximum minus one is the row count, so the label changes only with two or more rows;
            ' for 10 rows it offers 10 elements.
            If PBar.Maximum > 2 Then LblElem.Text = "Escolha um dos " & (PBar.Maximum - 1).ToString() & " elementos:"

            DR.Close() : CmdOle.Dispose() : CnxOle.Close()
            BtnLoca.Enabled = True : Cursor = Cursors.Default

        Catch ex As Exception
            ' Cleanup mirrors the success path and re-enables the button even though Hash may hold
            ' only part of the rows.
            If DR IsNot Nothing Then DR.Close()
            If CmdOle IsNot Nothing Then CmdOle.Dispose()
            If CnxOle IsNot Nothing Then CnxOle.Close()
            BtnLoca.Enabled = True
            Me.Cursor = System.Windows.Forms.Cursors.Default
            PBar.Visible = False : LblAguarde.Visible = False
            MessageBox.Show("Erro na Rotina CmbAtrib_SelectedIndexChanged." & Environment.NewLine & ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub CmbElem_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                                            Handles CmbElem.SelectedIndexChanged

        Dim Lay As TGIS_LayerSqlAbstract
        Dim Uid As Integer, Shape As TGIS_Shape
        Dim NomeTabEla As String, NomeCampo As String
        Dim I As Integer

        Try
            Lay = CType(frmPrincipal.GIS.Get(CmbLay.Text), TGIS_LayerSqlAbstract)
            Uid = Hash(CmbElem.Text)
            Shape = Lay.GetShape(Uid)
            NomeTabEla = GetNomesTabLayer(Shape.Layer.Name).NomeTabela

            LstInfo.Items.Clear()

            I = 0
            With LstInfo
                ' Uid is reused here as the field index. Deleted fields are skipped.
                For Uid = 0 To CType(Lay, TGIS_LayerVector).Fields.Count - 1
                    If CType(Lay, TGIS_LayerVector).FieldInfo(Uid).Deleted = True Then Continue For
                    NomeCampo = CType(Lay, TGIS_LayerVector).FieldInfo(Uid).NewName
                    .Items.Add("")
                    ' SubItems(0) is the row's first column and holds the field name; the value
                    ' goes into a second subitem.
                    .Items(I).SubItems(0).Text = NomeCampo

                    ' The first field's row shows the shape's own Uid instead of a stored field
                    ' value.
                    If Uid = 0 Then
                        .Items(I).SubItems.Add(Shape.Uid.ToString())
                    Else
                        ' A Nothing value leaves the row with only its name; Double and Single
                        ' values get three decimals, and everything else uses ToString.
                        If Not Shape.GetField(NomeCampo) Is Nothing Then
                            If Shape.GetField(NomeCampo).GetType Is GetType(Double) Then
                                .Items(I).SubItems.Add(CDbl(Shape.GetField(NomeCampo)).ToString("0.000"))
                            ElseIf Shape.GetField(NomeCampo).GetType Is GetType(Single) Then
                                .Items(I).SubItems.Add(CSng(Shape.GetField(NomeCampo)).ToString("0.000"))
                            Else
                                .Items(I).SubItems.Add(Shape.GetField(NomeCampo).ToString())
                            End If
                        End If

                    End If
                    I += 1
                Next
            End With

        Catch ex As Exception
            MessageBox.Show("Erro na Rotina CmbElem_SelectedIndexChanged." & Environment.NewLine & ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Lay = Nothing
    End Sub

    Private Sub CmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                                           Handles CmbLay.SelectedIndexChanged
        Dim Lay As TGIS_LayerSqlAbstract, I As Integer
        Dim NomeTabEla As String
        Try
            CmbAtrib.Items.Clear() : CmbAtrib.Sorted = False : CmbAtrib.Text = ""
            CmbElem.Items.Clear() : CmbElem.Sorted = False : CmbElem.Text = ""
            NomeTabEla = GetNomesTabLayer(CmbLay.Text).NomeTabela
            LstInfo.Items.Clear()
            LblElem.Text = "Escolha um elemento:"

            Lay = CType(frmPrincipal.GIS.Get(CmbLay.Text), TGIS_LayerSqlAbstract)

            For I = 0 To CType(Lay, TGIS_LayerVector).Fields.Count - 1
                CmbAtrib.Items.Add(CType(Lay, TGIS_LayerVector).FieldInfo(I).NewName)
            Next
            ' Sorting is switched on only after all names are added, so the attribute combo shows
            ' them alphabetically.
            CmbAtrib.Sorted = True
            Lay = Nothing

        Catch ex As Exception
            Me.Cursor = System.Windows.Forms.Cursors.Default
            MessageBox.Show("Erro na Rotina CmbLay_SelectedIndexChanged." & Environment.NewLine & ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub Fr_Localiza_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Filling the layer combo starts the chain; the other handlers depend on a layer being
        ' chosen here.
        AtualizaListaLayers_Combo(CmbLay, True)
    End Sub

End Class
