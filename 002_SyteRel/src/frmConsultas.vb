' Provides a form that either filters a map layer's feature table by up to three chained field
' conditions, or, when given a layer name, shows that layer's whole attribute table; both modes
' fill the Planilha spreadsheet. In query mode, picking a layer fills the field combos, and
' picking a field fills the value combos with that field's distinct values. Bot_Processa then
' joins MontaWhere fragments with AND or OR, counts the matches, sizes and types the sheet, and
' copies the rows in. In table mode, the first activation runs ProcessaTabAtrib, binds a DataSet
' and removes the criteria tab. Clicking or selecting sheet rows uses the first column's value as
' the shape key on the layer, either to zoom to the shape or to select it on the map in
' frmPrincipal.
Imports TatukGIS.NDK
Imports System
Imports System.Drawing
Imports System.Drawing.Bitmap
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model

Imports System.Data
Imports System.Data.OleDb
Imports SyteRel.Comum

Public Class frmConsultas
    ''' <summary>
    ''' Cleared by ProcessaTabAtrib when the layer cannot be fetched; the Load and Activated
    ''' handlers close the form while it is False.
    ''' </summary>
    Dim TudoOk As Boolean = True
    Const IndBetween As Integer = 5

    ''' <summary>
    ''' Row and column of the last clicked sheet cell. A value of -1 means no cell is clicked, and
    ''' Localiza then returns at once; both are reset on every tab change.
    ''' </summary>
    Dim RClick As Integer = -1, CClick As Integer = -1
    ''' <summary>
    ''' Name of the layer whose table is to be shown. A non-empty value selects attribute-table
    ''' mode, and it is emptied after the first setup.
    ''' </summary>
    Dim NomeLay As String

    ''' <summary>
    ''' Passing an empty name opens the form as the criteria query; any other name makes the first
    ''' activation load that layer's whole table.
    ''' </summary>
    Public Sub New(ByVal NomeLayer1 As String)  ' Show Tabela de Atributos

        InitializeComponent()
        NomeLay = NomeLayer1

        ' 272 is the collapsed height, with only the first condition group; the radio handlers
        ' grow it to 360 and 448 as the second and third groups appear.
        Me.Height = 272
        Call BaseGis_MdRotinas.AtualizaListaLayers_Combo(ComboFei, True)

        ' All three criterion combos get the same labels in Crits column order, so a combo's
        ' SelectedIndex is also the column of the SQL operator that MontaWhere uses.
        Call CarregaComboCrit(ComboCriterio1)
        Call CarregaComboCrit(ComboCriterio2)
        Call CarregaComboCrit(ComboCriterio3)

    End Sub


    ''' <summary>
    ''' Runs on every activation. NomeLay is cleared at the end, so the attribute-table setup
    ''' happens only once. Shown runs it as well, for a display with no window manager, where no
    ''' activation comes.
    ''' </summary>
    Sub BaseGis_FrConsultas_Activated(ByVal sender As Object, ByVal e As System.EventArgs) _
         Handles Me.Activated, Me.Shown

        If Not TudoOk Then
            Me.Close()
        End If

        If NomeLay <> "" Then

            ' If the layer lookup fails, ProcessaTabAtrib clears TudoOk and the form closes here
            ' instead of showing an empty table.
            ProcessaTabAtrib()
            If Not TudoOk Then
                Me.Close()
            End If

            ' The criteria tab has no use when the whole table is shown, so it is dropped and the
            ' buttons shift into the freed space.
            TabControl1.Controls.Remove(TabPage1)

            BotLoca.Left = 524
            BotZoomIn.Left = 472
            BotZoomOut.Left = 424
            Bot_Processa.Visible = False

            Me.Text = frmPrincipal.CtxMenuTabela.Text
            ' Emptied so that later activations, such as focus returning to the form, don't reload
            ' and rebind the table.
            NomeLay = ""
        End If

    End Sub

    Sub BaseGis_FrConsultas_Load(ByVal sender As Object, ByVal e As EventArgs) _
        Handles Me.Load

        If Not TudoOk Then
            Me.Close()
        End If
    End Sub

    Private Sub BotFecha2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles BotFecha2.Click

        GrpBox2.Visible = False
        ' Unchecking a checked radio button fires RBot1_CheckedChanged, which may set the height
        ' to 360; the height test below runs afterwards, so its value is the one kept.
        RBotE1.Checked = False
        RBotOu1.Checked = False
        LblCond2.ForeColor = Color.Silver

        ' Shrink only when the third group is hidden as well, otherwise that group would be cut
        ' off.
        If GrpBox3.Visible = False Then
            Me.Height = 272
        End If
    End Sub

    Private Sub BotFecha3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles BotFecha3.Click

        GrpBox3.Visible = False
        ' Unchecking fires RBot2_CheckedChanged, which sets the height to 448; the branch below
        ' then sets the height that fits the groups still shown.
        RBotE2.Checked = False
        RBotOu2.Checked = False
        LblCond3.ForeColor = Color.Silver

        If GrpBox2.Visible = False Then
            Me.Height = 272
        Else
            Me.Height = 360
        End If
    End Sub

    Private Sub BotLoca_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BotLoca.Click
        Call Localiza()
    End Sub

    Private Sub Bot_Processa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bot_Processa.Click

        Dim Sql1, Sql2 As String
        Dim O_Comando As New OleDbCommand
        Dim Conexao As OleDbConnection
        Dim DataReader1 As OleDbDataReader
        Dim i As Integer

        Dim Sql_Processa As String = ""
        Dim LayFei As TGIS_LayerSqlAbstract


        Try

            Me.Cursor = Cursors.WaitCursor
            PBar.Minimum = 0
            PBar.Value = 0
            PBar.Visible = True
            LblAguarde.Text = "Aguarde..."
            LblAguarde.Visible = True
            Me.Refresh()

            ' Clears the selection on the main map, so that only rows picked from this query are
            ' later highlighted.
            Call BaseGis_MdRotinas.DeSelect()       ' Desselect dos elementos da tela principal


            ' --- Monta Sql do 1o campo --- '
            LayFei = frmPrincipal.GIS.Get(ComboFei.Text)
            ' Offsets 0, 2 and 4 give each condition its own pair of placeholders, @A/@B, @C/@D
            ' and @E/@F, matching the names added to O_Comando below.
            Sql1 = MontaWhere(ComboField1.Text, ComboCriterio1.selectedindex, 0)

            ' An empty fragment means MontaWhere has already warned about a blank field or
            ' criterion, so the progress display is reset and nothing is queried.
            If Sql1 <> "" Then
                Sql_Processa &= Sql1
            Else
                Me.Cursor = Cursors.Default
                PBar.Visible = False
                LblAguarde.Visible = False
                Exit Sub
            End If

            ' Values are added in the same order as their placeholders appear in the WHERE text,
            ' and the second value only for BETWEEN (index 5). Example: ALTURA with "está entre"
            ' plus AND TIPO "é igual a" builds "(ALTURA BETWEEN @A AND @B) AND (TIPO = @C)".
            O_Comando.Parameters.AddWithValue("@A", ComboV1a.Text)
            If ComboCriterio1.selectedindex = 5 Then
                O_Comando.Parameters.AddWithValue("@B", ComboV1b.Text)
            End If

            ' --- Monta Sql do 2o. Campo --- '
            If RBotE1.Checked = True Then
                Sql1 = " AND "
            ElseIf RBotOu1.Checked = True Then
                Sql1 = " OR "
            Else
                Sql1 = ""
            End If

            ' The second condition joins only when its AND or OU radio is checked; with neither
            ' checked, its combos are ignored even if they are filled.
            If Sql1 <> "" Then
                Sql_Processa &= Sql1

                Sql2 = MontaWhere(ComboField2.Text, ComboCriterio2.SelectedIndex, 2)

                If Sql2 <> "" Then
                    Sql_Processa &= Sql2
                Else
                    Me.Cursor = Cursors.Default
                    PBar.Visible = False
                    LblAguarde.Visible = False
                    Exit Sub
                End If

                O_Comando.Parameters.AddWithValue("@C", ComboV2a.Text)
                If ComboCriterio2.SelectedIndex = 5 Then
                    O_Comando.Parameters.AddWithValue("@D", ComboV2b.Text)
                End If
            End If


            ' --- Monta Sql do 3o. Campo --- '
            If RBotE2.Checked = True Then
                Sql1 = " AND "
            ElseIf RBotOu2.Checked = True Then
                Sql1 = " OR "
            Else
                Sql1 = ""
            End If

            ' The third condition always uses @E/@F, so its placeholders don't depend on whether
            ' the second condition was used.
            If Sql1 <> "" Then
                Sql_Processa &= Sql1

                Sql2 = MontaWhere(ComboField3.Text, ComboCriterio3.SelectedIndex, 4)

                If Sql2 <> "" Then
                    Sql_Processa &= Sql2
                Else
                    Me.Cursor = Cursors.Default
                    PBar.Visible = False
                    LblAguarde.Visible = False
                    Exit Sub
                End If

                O_Comando.Parameters.AddWithValue("@E", ComboV3a.Text)
                If ComboCriterio3.SelectedIndex = 5 Then
                    O_Comando.Parameters.AddWithValue("@F", ComboV3b.Text)
                End If

            End If

            ' ----- Processa Planilha -------- '

            Sql1 = Sql_Processa
            ' Counts the matches first, so the sheet can be sized and typed and the progress bar
            ' scaled before any row is copied; the table name is the layer's Table plus "_FEA".
            O_Comando.CommandText = "SELECT COUNT (*) FROM " & LayFei.Table & "_FEA WHERE " & Sql1

            ' Any exception here, not only a connection failure, retries the same command against
            ' the layer's own ADO connection.
            Try
                Conexao = New OleDbConnection(CnxString)
                Conexao.Open()
                O_Comando.Connection = Conexao
                DataReader1 = O_Comando.ExecuteReader

            Catch
                Conexao = New OleDbConnection(LayFei.SQLParameter("ADO"))
                Conexao.Open()
                O_Comando.Connection = Conexao
                DataReader1 = O_Comando.ExecuteReader
            End Try

            If DataReader1.Read() Then

                With Planilha.Sheets(0)
                    .ColumnCount = LayFei.Fields.Count
                    ' The row count comes straight from COUNT(*); a result of 0 leaves Sql1 as the
                    ' WHERE text, which leads to the no-match message below.
                    .RowCount = DataReader1.GetInt32(0)

                    ' Above 1000 rows the user must confirm; No, the default button, jumps to Sai,
                    ' which restores the cursor and hides the progress bar.
                    If .RowCount > 1000 Then
                        If MessageBox.Show("Esta consulta retorna mais de 1000 elementos e pode ser demorada. Continua?", _
                            "Confirme", MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                            MessageBoxDefaultButton.Button2) = DialogResult.No Then
                            LblAguarde.Text = ""
                            GoTo Sai
                        End If
                    End If

                    If .RowCount > 0 Then

                        ' PBar.Value rises by one per copied row, so after the last row it ends
                        ' one below this maximum.
                        PBar.Maximum = .RowCount + 1
                        ' Clears values left from a previous query before the new cell types are
                        ' set.
                        .ClearRange(0, 0, .RowCount, .ColumnCount, True)
                        .Cells(0, 0, .RowCount - 1, .ColumnCount - 1).Locked = True

                        For i = 0 To .ColumnCount - 1
                            ' Header i is field i's NewName, while the data loop later fills
                            ' column i from the reader's column i.
                            .ColumnHeader.Cells(0, i).Text = LayFei.FieldInfo(i).NewName
                            .Columns(i).Width = .Columns(i).GetPreferredWidth + 4
                            .Columns(i).AllowAutoSort = True

                            ' The cell type follows the field type: Boolean fields get the text
                            ' cell type, and types not listed keep the default.
                            Select Case LayFei.FieldInfo(i).FieldType
                                Case TGIS_FieldType.String
                                    .Cells(0, i, .RowCount - 1, i).CellType = CellTxtGeral01
                                Case TGIS_FieldType.Date
                                    .Cells(0, i, .RowCount - 1, i).CellType = CellDateGeral01
                                Case TGIS_FieldType.Float
                                    .Cells(0, i, .RowCount - 1, i).CellType = CellNum01
                                Case TGIS_FieldType.Number
                                    .Cells(0, i, .RowCount - 1, i).CellType = CellNumGeral01
                                Case TGIS_FieldType.Boolean
                                    .Cells(0, i, .RowCount - 1, i).CellType = CellTxtGeral01
                            End Select

                        Next

                        ' Sql1 is reused as a flag meaning that matching rows exist.
                        Sql1 = "OK"
                    End If
                End With

                ' Closed before the second query, because the same connection runs it and an OleDb
                ' connection cannot execute a new command while a reader is open.
                DataReader1.Close()
            End If

            If Sql1 = "OK" Then

                ' Uses the same WHERE text, and O_Comando still holds the parameters added above,
                ' so the same values bind again.
                Sql1 = "SELECT * FROM " & LayFei.Table & "_FEA WHERE " & Sql_Processa

                O_Comando.CommandText = Sql1
                DataReader1 = O_Comando.ExecuteReader

                Dim j As Integer = 0

                ' Each reader row goes to sheet row j, with its fields written in reader order.
                While DataReader1.Read()

                    For i = 0 To DataReader1.FieldCount - 1
                        Planilha.Sheets(0).Cells(j, i).Value = DataReader1.GetValue(i)
                    Next
                    j += 1
                    PBar.Value += 1
                End While

                ' ------ Ajusta colunas ----'
                For i = 0 To Planilha.Sheets(0).ColumnCount - 1
                    ' Set wide and then reduced to the preferred width plus 4, now that the values
                    ' are in and are covered by the measure.
                    Planilha.Sheets(0).Columns(i).Width = 1000
                    Planilha.Sheets(0).Columns(i).Width = Planilha.Sheets(0).Columns(i).GetPreferredWidth + 4
                Next

                ' Switching tabs fires TabControl1_SelectedIndexChanged, which resets the clicked
                ' cell and shows LblAguarde.
                TabControl1.SelectedTab = TabPage2
                LblAguarde.Text = "Elementos: " & Planilha.Sheets(0).RowCount.ToString
            Else
                Me.Cursor = Cursors.Default
                MessageBox.Show("Nenhum elemento deste layer satisfaz os critérios escolhidos.", _
                "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

            LayFei = Nothing
            DataReader1.Close()
            DataReader1 = Nothing
            O_Comando.Dispose()
            Conexao.Close()

        Catch ex As OleDbException
            LblAguarde.Text = ""
            MessageBox.Show("Erro na Rotina Bot_Processa_Click." & System.Environment.NewLine & ex.Message, _
                            "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Catch ex As Exception
            LblAguarde.Text = ""
            MessageBox.Show("Erro na Rotina Bot_Processa.Click." & System.Environment.NewLine & ex.Message, _
                            "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

Sai:
        Me.Cursor = Cursors.Default
        PBar.Visible = False
    End Sub

    Private Sub BotZoomIn_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles BotZoomIn.Click

        ' Each step multiplies the zoom by 1.5; zooming in and then out (×0.66) leaves 0.99 of the
        ' starting zoom.
        frmPrincipal.GIS.Zoom = frmPrincipal.GIS.Zoom * 1.5
    End Sub

    Private Sub BotZoomOut_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles BotZoomOut.Click

        frmPrincipal.GIS.Zoom = frmPrincipal.GIS.Zoom * 0.66
    End Sub

    ''' <summary>
    ''' Adds only the row 0 labels. Sorted is turned off so that each item's position stays the same
    ''' as its Crits column.
    ''' </summary>
    Private Sub CarregaComboCrit(ByRef Combo As ComboBox)

        With Combo
            .Items.Clear()
            .Sorted = False

            Dim i As Integer
            For i = 0 To Crits.GetUpperBound(1)
                .Items.Add(Crits(0, i))
            Next
        End With
    End Sub

    ''' <summary>
    ''' Row 0 holds the labels shown to the user, and row 1 the SQL operator in the same column.
    ''' Column 5 (BETWEEN) is the only one taking two values; for LIKE the typed text is bound
    ''' unchanged, so any wildcard must be typed.
    ''' </summary>
    Dim Crits(,) As String = {{"é igual a", "é maior ou igual a", "é menor ou igual a", "é maior que", _
                                "é menor que", "está entre", "é diferente de", "possui os caracteres"}, _
                              {" = ", " >= ", " <= ", " > ", _
                               " < ", " BETWEEN ", " <> ", " LIKE "}}

    Private Sub ComboCriterio_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles ComboCriterio3.SelectedIndexChanged, ComboCriterio2.SelectedIndexChanged, _
                ComboCriterio1.SelectedIndexChanged

        Dim CbCrit As ComboBox = CType(sender, ComboBox)

        Select Case CbCrit.Name
            Case ComboCriterio1.Name
                ' The second value combo and its label show only for "está entre", matched by text
                ' against Crits(0, 5).
                LblE1.Visible = (CbCrit.Text = Crits(0, 5))
                ComboV1b.Visible = LblE1.Visible

            Case ComboCriterio2.Name
                LblE2.Visible = (CbCrit.Text = Crits(0, 5))
                ComboV2b.Visible = LblE2.Visible

            Case ComboCriterio3.Name
                LblE3.Visible = (CbCrit.Text = Crits(0, 5))
                ComboV3b.Visible = LblE3.Visible
        End Select

        ' Any change of criterion clears the result sheet, so it never shows rows for conditions
        ' that no longer apply.
        Call LimpaPlanilha()
    End Sub

    Private Sub ComboFei_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles ComboFei.SelectedIndexChanged
        Dim i As Integer
        Dim LayFei As TGIS_LayerSqlAbstract

        Try

            ' Empties every combo directly inside a group box on the criteria tab, except combos
            ' with a Tag set, which keep their items.
            For Each Contr As Control In TabPage1.Controls
                If Contr.GetType Is GetType(GroupBox) Then
                    For Each Contr1 As Control In Contr.Controls
                        If Contr1.GetType Is GetType(ComboBox) AndAlso Contr1.Tag Is Nothing Then
                            CType(Contr1, ComboBox).Items.Clear()
                            CType(Contr1, ComboBox).Sorted = False
                        End If
                    Next
                End If
            Next

            LayFei = frmPrincipal.GIS.Get(ComboFei.Text)

            Call LimpaPlanilha()

            ' ---- Carrega lista de campos ---- '
            For i = 0 To LayFei.Fields.Count - 1

                ' Field names are added unsorted, and Sorted is switched on once all are in, which
                ' sorts each list.
                ComboField1.Items.Add(LayFei.FieldInfo(i).NewName)
                ComboField2.Items.Add(LayFei.FieldInfo(i).NewName)
                ComboField3.Items.Add(LayFei.FieldInfo(i).NewName)
            Next

            ComboField1.Sorted = True
            ComboField2.Sorted = True
            ComboField3.Sorted = True

            ' ----  Muda rótulo do título ----- '
            Me.Text = "Seleção por Atributos - Layer: " & ComboFei.Text

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MessageBox.Show("Erro na Rotina ComboFei_SelectedIndexChanged." & System.Environment.NewLine & ex.Message, _
                            "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        LayFei = Nothing
    End Sub

    Private Sub ComboField_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles ComboField3.SelectedIndexChanged, ComboField2.SelectedIndexChanged, _
         ComboField1.SelectedIndexChanged

        Dim Conexao As OleDbConnection
        Dim O_Comando As OleDbCommand
        Dim Cb_Valores, Cb_LinkedField As ComboBox
        Dim DataReader1 As OleDbDataReader
        Dim LayFei As TGIS_LayerSqlAbstract
        Dim l As Integer

        Try

            Dim Combo As ComboBox = CType(sender, ComboBox)

            Cb_Valores = Nothing
            Cb_LinkedField = Nothing

            Select Case Combo.Name
                Case ComboField1.Name
                    Cb_Valores = ComboV1a
                    Cb_LinkedField = ComboV1b
                Case ComboField2.Name
                    Cb_Valores = ComboV2a
                    Cb_LinkedField = ComboV2b
                Case ComboField3.Name
                    Cb_Valores = ComboV3a
                    Cb_LinkedField = ComboV3b
            End Select

            ' Sorting stays off, so the values keep the ORDER BY order from the query.
            Cb_Valores.Sorted = False
            Cb_LinkedField.Sorted = False

            LayFei = frmPrincipal.GIS.Get(ComboFei.Text)

            Me.Cursor = Cursors.WaitCursor

            Conexao = Nothing
            O_Comando = Nothing
            DataReader1 = Nothing

            Try
                Conexao = New OleDbConnection(CnxString)
                Conexao.Open()

                ' Distinct values of the chosen field feed both value combos; this attempt and the
                ' fallback below differ only in the connection.
                O_Comando = New OleDbCommand("SELECT DISTINCT " & Combo.Text & _
                    " FROM " & LayFei.Table & "_FEA" & _
                    " ORDER BY " & Combo.Text, Conexao)
                DataReader1 = O_Comando.ExecuteReader

            Catch
                Conexao = New OleDbConnection(LayFei.SQLParameter("ADO"))
                Conexao.Open()

                O_Comando = New OleDbCommand("SELECT DISTINCT " & Combo.Text & _
                    " FROM " & LayFei.Table & "_FEA" & _
                    " ORDER BY " & Combo.Text, Conexao)
                DataReader1 = O_Comando.ExecuteReader
            End Try

            Cb_Valores.Items.Clear()
            Cb_LinkedField.Items.Clear()

            While DataReader1.Read()
                ' DBNull values are skipped; l keeps the longest value length, as text, to size
                ' the dropdowns.
                If DataReader1.GetValue(0).GetType IsNot GetType(DBNull) Then

                    Cb_Valores.Items.Add(DataReader1.GetValue(0))
                    Cb_LinkedField.Items.Add(DataReader1.GetValue(0))

                    If l < CStr(DataReader1.GetValue(0)).Length Then
                        l = CStr(DataReader1.GetValue(0)).Length
                    End If
                End If
            End While
            DataReader1.Close()
            DataReader1 = Nothing

            O_Comando.Dispose()
            Conexao.Close()

            ' ---- Ajusta dropdown das combos de valores ---- '
            Select Case l
                ' About 7 pixels per character, held between 112 and 350: a longest value of 30
                ' characters gives 210, 14 or fewer gives 112, and 60 gives 350.
                Case Is <= 14
                    Cb_Valores.DropDownWidth = 112
                    Cb_LinkedField.DropDownWidth = 112

                Case Is > 50
                    Cb_Valores.DropDownWidth = 350
                    Cb_LinkedField.DropDownWidth = 350

                Case Else
                    Cb_Valores.DropDownWidth = l * 7
                    Cb_LinkedField.DropDownWidth = l * 7
            End Select

            ' A new field makes earlier results stale, so the sheet is cleared.
            Call LimpaPlanilha()

        Catch ex As Exception
            MessageBox.Show("Erro na Rotina ComboField_SelectedIndexChanged." & System.Environment.NewLine & ex.Message, _
                            "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Unbinds any DataSet left from table mode before clearing, then shrinks the sheet to one
    ''' cell, so the next query starts blank.
    ''' </summary>
    Private Sub LimpaPlanilha()
        With Planilha.Sheets(0)
            .DataSource = Nothing
            .ClearRange(0, 0, .RowCount, .ColumnCount, True)
            .RowCount = 1
            .ColumnCount = 1
            LblAguarde.Text = ""
        End With
    End Sub

    Private Sub Localiza()

        Dim i As Integer
        Dim LayFei As TGIS_LayerSqlAbstract

        Try
            ' No sheet cell has been clicked since the form opened or the tab last changed.
            If RClick = -1 Then
                Exit Sub
            End If

            Dim Shp As TGIS_Shape
            LayFei = CType(frmPrincipal.GIS.Get(ComboFei.Text), TGIS_LayerSqlAbstract)
            ' The first column's text is the shape key on the layer; assigning it to an Integer
            ' converts it, and a non-numeric value raises an error that is reported below.
            i = Planilha.Sheets(0).Cells(RClick, 0).Text

            Shp = LayFei.GetShape(i).MakeEditable
            AjustaZoom(Shp)

        Catch ex As Exception
            MessageBox.Show("Erro na Rotina Localiza." & System.Environment.NewLine & ex.Message, _
                            "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one parenthesised condition from a field, a Crits column and a placeholder offset; it
    ''' returns "" after warning when the field or criterion is missing.
    ''' </summary>
    Private Function MontaWhere(ByVal campo As String, ByVal crit As Integer, ByVal Ind As Integer) As String

        Dim Sql_Processa As String = "Ok"
        Dim letra1, letra2 As String

        '--- Caso 1 ----
        If campo = "" Or crit = -1 Then  ' Verifica se campos não estão em branco
            MessageBox.Show("Dados não fornecidos. Verifique campos em branco.", _
                    "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Sql_Processa = ""
        End If

        '---- Caso 2 ----
        If Sql_Processa <> "" Then
            ' Ind (0, 2 or 4) is added to the value ASC gives for "A", and CHR turns that value
            ' and the next back into placeholder letters, so 0 gives @A and @B.
            Ind += PelsaVex.Uteis.FuncoesComuns.ASC("A"c)

            letra1 = "@" & PelsaVex.Uteis.FuncoesComuns.CHR(Ind)
            letra2 = "@" & PelsaVex.Uteis.FuncoesComuns.CHR(Ind + 1)

            ' ---- Abaixo faz tratamento dos parâmetros ----
            If crit <> 5 Then

                ' Example: campo ALTURA, crit 1 and Ind 0 give "(ALTURA >= @A)".
                Sql_Processa = "(" & campo & Crits(1, crit) & letra1 & ")"

            Else    'Verifica se crit é BETWEEN

                ' Example: crit 5 and Ind 2 give "(ALTURA BETWEEN @C AND @D)".
                Sql_Processa = "(" & campo & Crits(1, crit) & letra1 & " AND " & letra2 & ")"
            End If

        End If

        MontaWhere = Sql_Processa
    End Function

    Private Sub Planilha_CellClick(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.CellClickEventArgs) Handles Planilha.CellClick
        ' Kept for Localiza; the locate button is enabled only once a cell has been clicked.
        RClick = e.Row
        CClick = e.Column
        BotLoca.Enabled = True
    End Sub

    Private Sub Planilha_CellDoubleClick(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.CellClickEventArgs) Handles Planilha.CellDoubleClick
        Call Localiza()
    End Sub

    Private Sub Planilha_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Planilha.MouseUp

        Try

            Dim i, j, r As Integer
            Dim LayFei As TGIS_LayerSqlAbstract
            Dim Shp As TGIS_Shape

            ' Clears the map first, so that only the current sheet selection shows.
            DeSelect()
            LayFei = CType(frmPrincipal.GIS.Get(ComboFei.Text), TGIS_LayerSqlAbstract)
            r = 0

            If LayFei Is Nothing Then
            Else
                ' Walks every selected range row by row: the first column's text gives the shape,
                ' which is marked selected and redrawn, and r counts the shapes.
                Dim myRanges() As CellRange = Planilha.Sheets(0).GetSelections()

                For i = 0 To myRanges.GetLength(0) - 1
                    For j = 0 To myRanges(i).RowCount - 1

                        Shp = LayFei.GetShape(Planilha.Sheets(0).Cells(myRanges(i).Row + j, 0).Text).MakeEditable
                        Shp.IsSelected = True
                        Shp.Invalidate()
                        r += 1
                    Next
                Next
                LblAguarde.Text = "Elementos: " & Planilha.Sheets(0).RowCount.ToString & _
                                " -- Selecionados: " & r.ToString
            End If

        Catch ex As Exception
            MessageBox.Show("Erro na Rotina Planilha_MouseUp." & System.Environment.NewLine & ex.Message, _
                            "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Table mode: loads every row of the layer's feature table into a DataSet through a data
    ''' adapter and binds it, so columns and headers come from the table itself.
    ''' </summary>
    Private Sub ProcessaTabAtrib()
        Dim Conexao As OleDbConnection
        Dim O_Comando As New OleDbCommand
        Dim O_Adaptador As OleDbDataAdapter
        Dim DataSetAtrib As New DataSet("Dataset1")

        Dim i As Integer
        Dim LayFei As TGIS_LayerSqlAbstract
        Dim Sql_Processa As String = ""

        Try
            Me.Cursor = Cursors.WaitCursor
            DeSelect()

            Try
                LayFei = frmPrincipal.GIS.Get(NomeLay)
            Catch ex As Exception
                ' TudoOk set to False makes the activation handler close the form after this
                ' returns.
                TudoOk = False
                MessageBox.Show("Tipo de layer incompatível com esta função.", _
                "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.Cursor = Cursors.Default
                Exit Sub
            End Try

            ' --- Confg. Stru do Spread  --- '
            Conexao = New OleDbConnection(CnxString)
            Conexao.Open()
            O_Comando.Connection = Conexao

            ' Setting ComboFei.Text lets Localiza and Planilha_MouseUp find this layer by the
            ' combo's text.
            ComboFei.Text = NomeLay

            ' --- Monta sql select  --- '
            Sql_Processa = "SELECT * FROM " & LayFei.Table & "_FEA"

            O_Comando.CommandText = Sql_Processa


            O_Adaptador = New OleDbDataAdapter(O_Comando)
            O_Adaptador.Fill(DataSetAtrib)

            With Planilha.Sheets(0)
                ' The table is bound rather than copied; LimpaPlanilha sets DataSource back to
                ' Nothing before any reuse.
                .DataSource = DataSetAtrib

                ' ------ Ajusta colunas ----'
                For i = 0 To .ColumnCount - 1
                    .Columns(i).Width = 1000
                    .Columns(i).Width = .Columns(i).GetPreferredWidth + 4
                    .Columns(i).AllowAutoSort = True
                Next
            End With

            LayFei = Nothing
            DataSetAtrib.Dispose()
            O_Adaptador.Dispose()
            O_Comando.Dispose()
            Conexao.Close()
            TabControl1.SelectedTab = TabPage2
            LblAguarde.Visible = True
            LblAguarde.Text = "Elementos: " & Planilha.Sheets(0).RowCount.ToString

        Catch ex As OleDbException
            LblAguarde.Text = ""
            MessageBox.Show("Erro na Rotina Bot_Processa.Click." & System.Environment.NewLine & ex.Message, _
                                "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            LblAguarde.Text = ""
            MessageBox.Show("Erro na Rotina Bot_Processa.Click." & System.Environment.NewLine & ex.Message, _
                            "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub RBot1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
      Handles RBotE1.CheckedChanged, RBotOu1.CheckedChanged

        ' The second group shows while either its AND or its OU radio is checked.
        GrpBox2.Visible = RBotE1.Checked Or RBotOu1.Checked

        If GrpBox2.Enabled Then
            LblCond2.ForeColor = System.Drawing.Color.Black
        Else
            LblCond2.ForeColor = System.Drawing.Color.Silver
        End If

        ' Grows to 360 only when the third group is hidden, so a 448-high form showing three
        ' groups isn't shrunk.
        If GrpBox3.Visible = False Then
            Me.Height = 360
        End If
    End Sub

    Private Sub RBot2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
      Handles RBotE2.CheckedChanged, RBotOu2.CheckedChanged

        GrpBox3.Visible = RBotE2.Checked Or RBotOu2.Checked

        If GrpBox3.Enabled Then
            LblCond3.ForeColor = System.Drawing.Color.Black
        Else
            LblCond3.ForeColor = System.Drawing.Color.Silver
        End If
        ' Always 448, the height for all three groups; BotFecha3 sets the height again after
        ' unchecking these radios.
        Me.Height = 448
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        ' Clicked cells from the other tab no longer apply, so Localiza is disarmed.
        RClick = -1
        CClick = -1

        ' ----- Ajusta Uso de Botões -----'
        If Me.TabControl1.SelectedIndex = 0 Then BotLoca.Enabled = False

        ' Processing is enabled only on the criteria tab, and the element count label shows only
        ' on the results tab.
        Bot_Processa.Enabled = (TabControl1.SelectedIndex = 0)
        LblAguarde.Visible = (TabControl1.SelectedIndex = 1)

    End Sub
End Class
