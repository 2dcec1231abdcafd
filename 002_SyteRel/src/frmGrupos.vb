' Lets the user pick features of the current GIS layer (the one named by DefUsu.NomeLay) by up to
' three attribute conditions, list them in a spreadsheet, select them on the map and save them as
' a user group. The condition controls are filled from the layer's fields and from the distinct
' values stored in its "_FEA" table. BtnProcessa_Click assembles a parameterized WHERE clause
' through MontaWhere, counts the matches to size the grid in MontaFpSpreadGrupos, and then fills
' the grid, sums a demand attribute and marks each listed shape as selected. Any change to a
' condition calls LimpaPlanilha, which empties the grid and disables saving, so a saved group
' always comes from the current conditions. Saving itself is handed to
' frmPrincipal.CriaLayerComSelecionados.
Option Strict On
Option Explicit On 

Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.OleDb
Imports FarPoint.Win.Spread
Imports TatukGIS.NDK
Imports SyteRel.Comum.Comum_MdVariaveis
Imports PelsaVex.Uteis.FuncoesComuns

Public Class frmGrupos

    ''' <summary>
    ''' Position of BETWEEN in Crits; it is the only criterion that takes two values.
    ''' </summary>
    Private Const IndBetween As Integer = 5

    ''' <summary>
    ''' Row 0 holds the criterion labels shown in the CmbCrit combos, and row 1 holds the matching
    ''' SQL operators. A combo's SelectedIndex is used directly as the column, so the two rows must
    ''' stay in the same order.
    ''' </summary>
    Private Crits(,) As String = New String(1, 7) {{"é igual a", "é maior ou igual a", "é menor ou igual a", _
             "é maior que", "é menor que", "está entre", "é diferente de", "possui os caracteres"}, _
          {" = ", " >= ", " <= ", _
             " > ", " < ", " BETWEEN ", " <> ", " LIKE "}}

    ''' <summary>
    ''' AreaAtrib picks the form's mode. 0 and 2 show an already filled grid without the criteria
    ''' tab, and 1 is the criteria-driven search.
    ''' </summary>
    Public Sub New(ByVal AreaAtrib As Integer)
        MyBase.New()
        InitializeComponent()

        Select Case AreaAtrib
            Case 0, 2
                ' LimpaPlanilha disables the grid, so the grid is re-enabled on the next line and
                ' not before.
                TabControl1.Controls.Remove(TabPage1) : LimpaPlanilha()
                FpSpreadGrupos.Enabled = True
                ' Only mode 0 can save at once. Mode 2 hides the Localiza button instead.
                If AreaAtrib = 0 Then BtnGrava.Enabled = True Else BtnLoca.Visible = False
            Case 1
                Call CarregaCmbAtrib()

                ' Attribute lists are sorted alphabetically. The criterion combos are filled
                ' unsorted by CarregaCmbCrit so their indexes keep matching Crits.
                CmbAtrib1.Sorted = True : Me.CmbAtrib2.Sorted = True : CmbAtrib3.Sorted = True

                Me.CarregaCmbCrit(CmbCrit1)
                Me.CarregaCmbCrit(CmbCrit2)
                Me.CarregaCmbCrit(CmbCrit3)

                ' Checking "no further condition" fires RBtnNAO1_CheckedChanged, which disables
                ' the second and third condition groups.
                Me.RBtnNAO1.Checked = True

                Me.LblE1.Visible = False : Me.LblE2.Visible = False : Me.LblE3.Visible = False
                Me.CmbValor1b.Visible = False : Me.CmbValor2b.Visible = False : Me.CmbValor3b.Visible = False

                ' Neither grid nor save is usable until a search has produced rows.
                Me.FpSpreadGrupos.Enabled = False : Me.BtnGrava.Enabled = False
        End Select

    End Sub

    Private Sub BtnGrava_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnGrava.Click

        ' Cleared before the call, so the success message shows whatever group name
        ' CriaLayerComSelecionados leaves in NomeGrpUsu.
        NomeGrpUsu = ""

        Try
            If frmPrincipal.CriaLayerComSelecionados(1) Then
                MessageBox.Show("Grupo de usuários '" & NomeGrpUsu & "' gravado com sucesso no Banco", "OK", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("Não foi possível gravar o grupo de usuários no banco de dados.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        Catch ex As Exception
            MessageBox.Show("Erro na Rotina BtnGrava_Click." & Environment.NewLine & ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    Private Sub BtnLoca_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnLoca.Click
        Call Localiza()
    End Sub
    ''' <summary>
    ''' Runs the search in two passes over the same command and parameters: a COUNT(*) that sizes
    ''' the grid, then a SELECT * that fills it. The parameters are added in the same order as their
    ''' markers appear in the WHERE text, because OleDb binds them by position. If a condition in
    ''' use has no field or criterion, the method stops after MontaWhere's warning.
    ''' </summary>
    Private Sub BtnProcessa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnProcessa.Click
        Dim i, r As Integer
        Dim L As TGIS_LayerSqlAbstract
        Dim Rede As Double
        Dim Cmd As New OleDbCommand
        Dim Cnx As OleDbConnection = Nothing : Dim reader As OleDbDataReader = Nothing
        Dim vStr As String = ""
        Dim vStr1 As String
        Dim Shape As TGIS_Shape

        Try
            Me.Cursor = Cursors.WaitCursor
            PBar.Minimum = 0 : PBar.Value = 0 : PBar.Visible = True
            LblAguarde.Text = "Aguarde..." : LblAguarde.Visible = True
            Me.Refresh()

            DeSelect()

            L = CType(frmPrincipal.GIS.Get(DefUsu.NomeLay), TGIS_LayerSqlAbstract)

            ' Offset 0 makes MontaWhere emit the @A and @B markers that the next two lines supply.
            vStr1 = MontaWhere(CmbAtrib1.Text, CmbCrit1.SelectedIndex, 0)
            If vStr1 <> "" Then
                vStr = vStr & vStr1
            Else
                Me.Cursor = Cursors.Default : PBar.Visible = False : LblAguarde.Visible = False
                Exit Sub
            End If
            Cmd.Parameters.AddWithValue("@A", CmbValor1a.Text)
            ' A second value is bound only for BETWEEN, matching the "AND @B" that MontaWhere adds
            ' in that case.
            If CmbCrit1.SelectedIndex = 5 Then Cmd.Parameters.AddWithValue("@B", CmbValor1b.Text)

            ' The AND/OR choice after the first condition decides whether a second condition is
            ' joined at all. If neither is checked, the clause ends here.
            If RBtnE1.Checked Then
                vStr1 = " AND "
            ElseIf RBtnOU1.Checked Then
                vStr1 = " OR "
            Else
                vStr1 = ""
            End If

            If vStr1 <> "" Then
                vStr = vStr & vStr1
                ' Offset 2 yields @C/@D, so they never collide with the first condition's markers.
                vStr1 = MontaWhere(CmbAtrib2.Text, CmbCrit2.SelectedIndex, 2)
                If vStr1 <> "" Then
                    vStr = vStr & vStr1
                Else
                    Me.Cursor = Cursors.Default : PBar.Visible = False : LblAguarde.Visible = False
                    Exit Sub
                End If

                Cmd.Parameters.AddWithValue("@C", CmbValor2a.Text)
                If CmbCrit2.SelectedIndex = 5 Then Cmd.Parameters.AddWithValue("@D", CmbValor2b.Text)
            End If

            If RBtnE2.Checked Then
                vStr1 = " AND "
            ElseIf RBtnOU2.Checked Then
                vStr1 = " OR "
            Else
                vStr1 = ""
            End If

            If vStr1 <> "" Then
                vStr = vStr & vStr1
                ' Offset 4 yields @E/@F for the third condition.
                vStr1 = MontaWhere(CmbAtrib3.Text, CmbCrit3.SelectedIndex, 4)
                If vStr1 <> "" Then
                    vStr = vStr & vStr1
                Else
                    Me.Cursor = Cursors.Default : PBar.Visible = False : LblAguarde.Visible = False
                    Exit Sub
                End If

                Cmd.Parameters.AddWithValue("@E", CmbValor3a.Text)
                If CmbCrit3.SelectedIndex = 5 Then Cmd.Parameters.AddWithValue("@F", CmbValor3b.Text)
            End If

            ' vStr1 keeps the finished WHERE text, because vStr is reused below as the "rows
            ' found" flag.
            vStr1 = vStr
            Cmd.CommandText = "SELECT COUNT (*) FROM " & L.Table & "_FEA WHERE " & vStr1

            Cnx = New OleDbConnection(CnxString) : Cnx.Open()

            Cmd.Connection = Cnx

            reader = Cmd.ExecuteReader

            With reader
                If .Read Then
                    MontaFpSpreadGrupos(L.Fields.Count, reader.GetInt32(0))

                    With CType(Me.FpSpreadGrupos.Sheets(0), SheetView)
                        ' Both statements after Then are conditional. For example, a count of 12
                        ' sets the progress maximum to 13 and the flag to "OK", while a count of 0
                        ' leaves vStr holding the WHERE text, so the warning branch runs.
                        If .RowCount > 0 Then PBar.Maximum = .RowCount + 1 : vStr = "OK"
                    End With

                    Me.FpSpreadGrupos.Enabled = True

                    .Close()
                End If
            End With

            If vStr = "OK" Then
                vStr = "SELECT * FROM " & L.Table & "_FEA WHERE " & vStr1
                Cmd.CommandText = vStr

                ' Reuses Cmd with its parameters already bound. The count reader was closed above,
                ' so the connection is free for this second reader.
                reader = Cmd.ExecuteReader
                Rede = 0

                With reader
                    Dim Linha As Integer = 0

                    ' Grid row i receives the i-th record field by field. Only the column named
                    ' DefUsu.NomeAtrib feeds the total, and nulls are skipped.
                    While .Read
                        For i = 0 To .FieldCount - 1
                            Me.FpSpreadGrupos.Sheets(0).Cells(Linha, i).Value = .GetValue(i)
                            If .GetName(i) = DefUsu.NomeAtrib AndAlso Not .IsDBNull(i) Then Rede += CDbl(.GetValue(i))
                        Next
                        Linha += 1
                        PBar.Value += 1
                    End While
                End With

                ' Example: two matches with 0.5 and 1.5 give Rede = 2.0 before scaling by
                ' FatorConvDemGrupos. The label then shows the scaled value with four decimals.
                Rede *= FatorConvDemGrupos

                For i = 0 To CType(Me.FpSpreadGrupos.Sheets(0), SheetView).ColumnCount - 1
                    Me.FpSpreadGrupos.Sheets(0).Columns(i).Width = 1000
                    Me.FpSpreadGrupos.Sheets(0).Columns(i).Width = Me.FpSpreadGrupos.Sheets(0).Columns(i).GetPreferredWidth() + 4
                Next

                Me.TabControl1.SelectedTab = Me.TabPage2
                Me.BtnGrava.Enabled = True

                Me.LblAguarde.Text = "Elementos: " & Me.FpSpreadGrupos.Sheets(0).RowCount.ToString() & _
                    ", Demanda total (m³/s): " & Rede.ToString("0.0000")

                ' The first column of each grid row is converted to an integer and used as the
                ' shape id in L.GetShape. Each shape is made editable, flagged as selected and
                ' invalidated so the map redraws it highlighted.
                For r = 0 To CType(Me.FpSpreadGrupos.Sheets(0), SheetView).RowCount - 1
                    Shape = L.GetShape(CInt(Me.FpSpreadGrupos.Sheets(0).Cells(r, 0).Text)).MakeEditable()
                    Shape.IsSelected = True : Shape.Invalidate()
                Next
                Shape = Nothing
            Else
                Me.Cursor = Cursors.Default
                MessageBox.Show("Nenhum elemento deste layer satisfaz os critérios escolhidos.", _
                    "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

            L = Nothing
            reader.Close() : Cmd.Dispose() : Cnx.Close()

        Catch ex As OleDbException
            LblAguarde.Text = ""
            MessageBox.Show("Erro na Rotina BtnProcessa_Click." & Environment.NewLine & ex.Message, _
                "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            LblAguarde.Text = ""
            MessageBox.Show("Erro na Rotina BtnProcessa_Click." & Environment.NewLine & ex.Message, _
                "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Closes the connection even when a query throws. The normal path has already closed
            ' it above.
            If Cnx IsNot Nothing Then Cnx.Close()
        End Try

        Me.Cursor = Cursors.Default : PBar.Visible = False

    End Sub
    Private Sub BtnZoomIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnZoomIn.Click
        ' Zooming in (×1.5) and then out (×0.66) leaves 0.99 of the original zoom, not exactly the
        ' start.
        frmPrincipal.GIS.Zoom = frmPrincipal.GIS.Zoom * 1.5
    End Sub
    Private Sub BtnZoomOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnZoomOut.Click
        frmPrincipal.GIS.Zoom = frmPrincipal.GIS.Zoom * 0.66
    End Sub

    ''' <summary>
    ''' Field 0 is skipped, so the first field of the layer cannot be used as a criterion. Every
    ''' other field name goes into all three attribute combos.
    ''' </summary>
    Private Sub CarregaCmbAtrib()
        Dim i As Integer
        Dim L As TGIS_LayerSqlAbstract

        Try
            L = CType(frmPrincipal.GIS.Get(DefUsu.NomeLay), TGIS_LayerSqlAbstract)

            For i = 1 To CInt(L.Fields.Count) - 1
                CmbAtrib1.Items.Add(L.FieldInfo(i).NewName)
                Me.CmbAtrib2.Items.Add(L.FieldInfo(i).NewName)
                Me.CmbAtrib3.Items.Add(L.FieldInfo(i).NewName)
            Next

            L = Nothing
        Catch ex As Exception
            MessageBox.Show("Erro na Rotina CarregaCmbAtrib." & Environment.NewLine & ex.Message, _
                "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Turns off sorting before filling so that item index i stays equal to Crits column i.
    ''' MontaWhere and BtnProcessa_Click depend on that.
    ''' </summary>
    Private Sub CarregaCmbCrit(ByRef Combo As ComboBox)
        Dim i As Integer

        With Combo
            .Items.Clear() : .Sorted = False
            For i = 0 To Crits.GetUpperBound(1)
                .Items.Add(Crits(0, i))
            Next
        End With
    End Sub

    ''' <summary>
    ''' The combo that raised the event picks its pair of value combos. Both are filled with the
    ''' distinct values of the chosen field, read in the ORDER BY order, which is why sorting is
    ''' turned off.
    ''' </summary>
    Private Sub CmbAtrib_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbAtrib1.SelectedIndexChanged, CmbAtrib2.SelectedIndexChanged, CmbAtrib3.SelectedIndexChanged

        Dim Cmd As OleDbCommand
        Dim Cnx As OleDbConnection = Nothing : Dim reader As OleDbDataReader
        Dim CmbNew As System.Windows.Forms.ComboBox = Nothing
        Dim CmbNew2 As System.Windows.Forms.ComboBox = Nothing
        Dim cmb As ComboBox
        Dim L As TGIS_LayerSqlAbstract

        Try
            cmb = CType(sender, ComboBox)
            Select Case cmb.Name
                Case CmbAtrib1.Name
                    CmbNew = CmbValor1a : CmbNew2 = CmbValor1b
                Case CmbAtrib2.Name
                    CmbNew = CmbValor2a : CmbNew2 = CmbValor2b
                Case CmbAtrib3.Name
                    CmbNew = CmbValor3a : CmbNew2 = CmbValor3b
            End Select

            CmbNew.Sorted = False : CmbNew2.Sorted = False

            L = CType(frmPrincipal.GIS.Get(DefUsu.NomeLay), TGIS_LayerSqlAbstract)

            Me.Cursor = Cursors.WaitCursor

            Cnx = New OleDbConnection(CnxString) : Cnx.Open()
            Cmd = New OleDbCommand("SELECT DISTINCT " & cmb.Text & " FROM " & _
                    L.Table & "_FEA ORDER BY " & cmb.Text, Cnx)

            reader = Cmd.ExecuteReader

            CmbNew.Items.Clear() : CmbNew2.Items.Clear()
            With reader
                While .Read
                    ' Null and blank values are left out. Each remaining value goes into both
                    ' combos, so a BETWEEN range can use any listed value on either side.
                    If Not .GetValue(0).GetType Is GetType(System.DBNull) And .GetValue(0).ToString.Trim <> "" Then
                        CmbNew.Items.Add(.GetValue(0)) : CmbNew2.Items.Add(.GetValue(0))
                    End If
                End While
                .Close()
            End With

            Cmd.Dispose() : Cnx.Close()

            ' Changing the field invalidates any previous result.
            LimpaPlanilha()

        Catch ex As Exception
            MessageBox.Show("Erro na Rotina CmbAtrib_SelectedIndexChanged." & Environment.NewLine & ex.Message, _
                "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If Cnx IsNot Nothing Then Cnx.Close()
        End Try

        Me.Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' The second value combo and its label are shown only when the chosen text equals the BETWEEN
    ''' label.
    ''' </summary>
    Private Sub CmbCrit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbCrit1.SelectedIndexChanged, CmbCrit2.SelectedIndexChanged, CmbCrit3.SelectedIndexChanged

        Dim cmb As ComboBox

        cmb = CType(sender, ComboBox)
        Select Case cmb.Name

            Case CmbCrit1.Name
                LblE1.Visible = cmb.Text = Crits(0, 5)
                Me.CmbValor1b.Visible = LblE1.Visible
            Case CmbCrit2.Name
                LblE2.Visible = cmb.Text = Crits(0, 5)
                Me.CmbValor2b.Visible = LblE2.Visible
            Case CmbCrit3.Name
                LblE3.Visible = cmb.Text = Crits(0, 5)
                Me.CmbValor3b.Visible = LblE3.Visible
        End Select
        LimpaPlanilha()
    End Sub
    Private Sub CmbValor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbValor1a.SelectedIndexChanged, CmbValor2a.SelectedIndexChanged, CmbValor3a.SelectedIndexChanged, CmbValor1b.SelectedIndexChanged, CmbValor2b.SelectedIndexChanged, CmbValor3b.SelectedIndexChanged

        LimpaPlanilha()

    End Sub

    ''' <summary>
    ''' Shrinks the grid to a single empty cell and disables both the grid and the save button. It
    ''' is called after every change to the conditions, so an old result cannot be saved against new
    ''' conditions.
    ''' </summary>
    Private Sub LimpaPlanilha()

        Dim spv As SheetView = Me.FpSpreadGrupos.Sheets(0)

        spv.DataSource = Nothing
        spv.ClearRange(0, 0, spv.RowCount, spv.ColumnCount, True)

        spv.RowCount = 1 : spv.ColumnCount = 1

        spv = Nothing

        With Me
            .FpSpreadGrupos.Enabled = False
            .LblAguarde.Text = ""
            .BtnGrava.Enabled = False
        End With
    End Sub

    ''' <summary>
    ''' Zooms the map to the shape in the last grid row and then selects the shapes of all rows.
    ''' Column 0 must hold integer shape ids. On the empty 1×1 grid the conversion fails, and the
    ''' error goes to the message box.
    ''' </summary>
    Private Sub Localiza()
        Dim r As Integer
        Dim L As TGIS_LayerSqlAbstract
        Dim Shape As TGIS_Shape

        Try
            L = CType(frmPrincipal.GIS.Get(DefUsu.NomeLay), TGIS_LayerSqlAbstract)

            r = CInt(FpSpreadGrupos.Sheets(0).Cells(FpSpreadGrupos.Sheets(0).RowCount - 1, 0).Text)

            Shape = L.GetShape(r).MakeEditable() : AjustaZoom(Shape) : Shape = Nothing

            For r = 0 To CType(FpSpreadGrupos.Sheets(0), SheetView).RowCount - 1
                Shape = L.GetShape(CInt(FpSpreadGrupos.Sheets(0).Cells(r, 0).Text)).MakeEditable()
                Shape.IsSelected = True : Shape.Invalidate()
            Next

            Shape = Nothing : L = Nothing

        Catch ex As Exception
            MessageBox.Show("Erro na Rotina Localiza." & Environment.NewLine & ex.Message, _
                "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Sizes the grid to Nc columns by Nr rows. When there are rows, it clears and locks every
    ''' cell, titles each column with the layer field's name and sets the cell type from the field
    ''' type. Boolean and String fields get a text cell, and a field type not listed keeps the
    ''' default cell type. The grid is enabled even when Nr is 0.
    ''' </summary>
    Public Sub MontaFpSpreadGrupos(ByVal Nc As Integer, ByVal Nr As Integer)
        Dim J As Integer
        Dim L As TGIS_LayerSqlAbstract

        Dim spv As SheetView = Me.FpSpreadGrupos.Sheets(0)

        spv.ColumnCount = Nc : spv.RowCount = Nr
        If spv.RowCount > 0 Then
            PBar.Maximum = spv.RowCount + 1
            spv.ClearRange(0, 0, spv.RowCount, spv.ColumnCount, True)
            spv.Cells(0, 0, spv.RowCount - 1, spv.ColumnCount - 1).Locked = True
            L = CType(frmPrincipal.GIS.Get(DefUsu.NomeLay), TGIS_LayerSqlAbstract)

            For J = 0 To CType(L.Fields.Count, Integer) - 1
                spv.ColumnHeader.Cells(0, J).Text = L.FieldInfo(J).NewName
                spv.Columns(J).Width = spv.Columns(J).GetPreferredWidth() + 4
                spv.Columns(J).AllowAutoSort = True

                Select Case L.FieldInfo(J).FieldType
                    Case TGIS_FieldType.[Boolean]
                        spv.Cells(0, J, spv.RowCount - 1, J).CellType = SyteRel.Comum.Comum_MdVariaveis.CellTxtGeral01
                    Case TGIS_FieldType.[Date]
                        spv.Cells(0, J, spv.RowCount - 1, J).CellType = SyteRel.Comum.Comum_MdVariaveis.CellDateGeral01
                    Case TGIS_FieldType.Float
                        spv.Cells(0, J, spv.RowCount - 1, J).CellType = SyteRel.Comum.Comum_MdVariaveis.CellNum01
                    Case TGIS_FieldType.Number
                        spv.Cells(0, J, spv.RowCount - 1, J).CellType = SyteRel.Comum.Comum_MdVariaveis.CellNumGeral01
                    Case TGIS_FieldType.[String]
                        spv.Cells(0, J, spv.RowCount - 1, J).CellType = SyteRel.Comum.Comum_MdVariaveis.CellTxtGeral01
                End Select
            Next

        End If
        Me.FpSpreadGrupos.Enabled = True

        spv = Nothing
    End Sub

    Private Function MontaWhere(ByVal Campo As String, ByVal Crit As Integer, ByVal Ind As Integer) As String

        Dim vParm1 As String
        Dim vParm2 As String

        ' "Ok" is only a marker that the inputs passed the check. It is always replaced before
        ' returning.
        MontaWhere = "Ok"

        If Campo = "" Or Crit = -1 Then
            MessageBox.Show("Dados não fornecidos. Verifique campos em branco.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            MontaWhere = ""
        End If

        If MontaWhere <> "" Then
            Ind += PelsaVex.Uteis.FuncoesComuns.ASC("A"c) : vParm1 = "@" & PelsaVex.Uteis.FuncoesComuns.CHR(Ind) : vParm2 = "@" & PelsaVex.Uteis.FuncoesComuns.CHR(Ind + 1)

            If Crit <> 5 Then
                MontaWhere = "(" & Campo & Crits(1, Crit) & vParm1 & ")"
            Else
                MontaWhere = "(" & Campo & Crits(1, Crit) & vParm1 & " AND " & vParm2 & ")"
            End If
        End If

    End Function

    Private Sub RBtnEOU_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBtnE1.CheckedChanged, RBtnOU1.CheckedChanged, RBtnE2.CheckedChanged, RBtnOU2.CheckedChanged
        LimpaPlanilha()
    End Sub
    ''' <summary>
    ''' Choosing no second condition also forces "no third condition" through RBtnNAO2, whose
    ''' handler disables the third group. Unchecking it does not re-enable the third condition by
    ''' itself.
    ''' </summary>
    Private Sub RBtnNAO1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBtnNAO1.CheckedChanged
        GBoxCond2.Enabled = Not RBtnNAO1.Checked
        If RBtnNAO1.Checked Then RBtnNAO2.Checked = RBtnNAO1.Checked
        PnlCond2.Enabled = Not RBtnNAO1.Checked
    End Sub
    Private Sub RBtnNAO2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBtnNAO2.CheckedChanged
        GBoxCond3.Enabled = Not RBtnNAO2.Checked
    End Sub

    ''' <summary>
    ''' The search button works only on the first tab, and the status label with the count and
    ''' demand is visible only on the second.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        BtnProcessa.Enabled = (TabControl1.SelectedIndex = 0)
        LblAguarde.Visible = (TabControl1.SelectedIndex = 1)
    End Sub

End Class
