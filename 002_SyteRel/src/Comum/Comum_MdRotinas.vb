Imports System.Data.OleDb
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model

Namespace Comum
''' <summary>
''' Routines shared by the data forms and the calculations: clearing stored results, name and
''' number look-ups in the network tables, and the layout and keyboard helpers of the data grid.
''' </summary>
Module Comum_MdRotinas

    ''' <summary>
    ''' What changed, for ApagaResultados. enuGerais (the quality settings) clears the quality
    ''' results only, as ApagaResultados(2) does.
    ''' </summary>
    Public Enum enuQualidade
        enuGerais = 2
    End Enum

    ''' <summary>
    ''' Tipo 0 clears the allocation results (Aloca_Resul*, the Falha columns, TemResulAloca); Tipo 2
    ''' clears the quality results (Qual_Resul*, TemResulQual). Callers that change data used by
    ''' both call it twice. Tk_G is written to the database when the project is saved.
    ''' </summary>
    Public Sub ApagaResultados(ByVal Tipo As Integer)
        Dim Sqls() As String = Nothing
        Select Case Tipo
            Case 0
                Sqls = New String() {"DELETE FROM Aloca_ResulRes", "DELETE FROM Aloca_ResulDem", _
                                     "DELETE FROM Aloca_ResulPas", "DELETE FROM Aloca_ResulLnk", _
                                     "UPDATE Tk_Dem_FEA SET Falha = 0", "UPDATE Tk_Link_FEA SET Falha = 0"}
            Case 2
                Sqls = New String() {"DELETE FROM Qual_ResulPto", "DELETE FROM Qual_ResulLnk"}
            Case Else
                Exit Sub
        End Select
        Try
            Dim Cnx As New OleDbConnection(CnxString)
            Cnx.Open()
            Dim Trans As OleDbTransaction = Cnx.BeginTransaction(IsolationLevel.ReadCommitted)
            Dim Cmd As New OleDbCommand
            Cmd.Connection = Cnx
            Cmd.Transaction = Trans
            For Each S As String In Sqls
                Cmd.CommandText = S
                Cmd.ExecuteNonQuery()
            Next
            Trans.Commit()
            Cmd.Dispose()
            Cnx.Close()
            If Tipo = 0 Then Tk_G.TemResulAloca = False Else Tk_G.TemResulQual = False
        Catch ex As Exception
            MessageBox.Show("Erro na Rotina ApagaResultados." & Environment.NewLine & ex.Message, _
                            "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' NumPonto of the node, reservoir or demand with this name; 0 when none has it.
    ''' </summary>
    Public Function NomeToNumPonto(ByVal Nome As String) As Integer
        For i As Integer = 1 To 3
            Dim V As Object = Consulta("SELECT NumPonto FROM " & NomeTabela(i) & "_FEA WHERE Nome = ?", Nome)
            If V IsNot Nothing AndAlso Not IsDBNull(V) Then Return CInt(V)
        Next
        Return 0
    End Function

    ''' <summary>
    ''' UID of the link with this name; 0 when none has it.
    ''' </summary>
    Public Function NomeToNumLink(ByVal Nome As String) As Integer
        Dim V As Object = Consulta("SELECT UID FROM Tk_Link_FEA WHERE Nome = ?", Nome)
        If V Is Nothing OrElse IsDBNull(V) Then Return 0
        Return CInt(V)
    End Function

    ''' <summary>
    ''' Name of the node, reservoir or demand with this NumPonto; "" when none has it.
    ''' </summary>
    Public Function NumPontoToNome(ByVal NumPonto As Integer) As String
        For i As Integer = 1 To 3
            Dim V As Object = Consulta("SELECT Nome FROM " & NomeTabela(i) & "_FEA WHERE NumPonto = ?", NumPonto)
            If V IsNot Nothing AndAlso Not IsDBNull(V) Then Return CStr(V)
        Next
        Return ""
    End Function

    ''' <summary>
    ''' First column of the first row of a one-parameter query on the work database.
    ''' </summary>
    Private Function Consulta(ByVal Sql As String, ByVal Valor As Object) As Object
        Dim Cnx As New OleDbConnection(CnxString)
        Cnx.Open()
        Try
            Dim Cmd As New OleDbCommand(Sql, Cnx)
            Cmd.Parameters.AddWithValue("@A", Valor)
            Return Cmd.ExecuteScalar()
        Finally
            Cnx.Close()
        End Try
    End Function

    ''' <summary>
    ''' A part of a path: "Nome" gives the file name after the last separator (either slash),
    ''' anything else the folder before it.
    ''' </summary>
    Public Function NomeArq_Rota(ByVal Caminho As String, ByVal Parte As String) As String
        Dim k As Integer = Caminho.LastIndexOfAny(New Char() {"\"c, "/"c})
        If Parte = "Nome" Then Return Caminho.Substring(k + 1)
        If k < 0 Then Return ""
        Return Caminho.Substring(0, k)
    End Function

    ''' <summary>
    ''' Shows the message, then puts the focus on Ctl when given, or on the cell (Lin, Col) of sheet
    ''' Plan of Spr. Tipo is 0 at every call and selects nothing.
    ''' </summary>
    Public Sub MostraMensagem(ByVal Msg As String, ByVal Ctl As Object, ByVal Tipo As Integer, _
                              ByVal Spr As FpSpread, ByVal Plan As Integer, ByVal Lin As Integer, ByVal Col As Integer)
        MessageBox.Show(Msg, "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
        If Ctl IsNot Nothing Then
            CType(Ctl, Control).Focus()
        ElseIf Spr IsNot Nothing Then
            Spr.Focus()
            Spr.Sheets(Plan).SetActiveCell(Lin, Col)
        End If
    End Sub

    ''' <summary>
    ''' Lays out the grid of Comum_FrDados for Dados: one row per element of VarDados(1..TotDados)
    ''' and one column per value, in the order the form reads and writes them. The quality
    ''' columns are the rows of the single-element grids turned into columns.
    ''' </summary>
    Public Sub MontaPlanDados(ByVal Plan As SheetView)
        Dim i As Integer
        With Plan
            .RowCount = TotDados
            .RowHeader.Columns(0).Width = 120
            For i = 1 To TotDados
                .RowHeader.Cells(i - 1, 0).Text = VarDados(i).NomeElemento
            Next
            Select Case Dados
                Case DadGlo.AlocaRes
                    Colunas(Plan, New String() {"Vazão regularizada (m³/s)"}, CellNum02)
                Case DadGlo.AlocaDem
                    Colunas(Plan, New String() {"Demanda (m³/s)", "Prioridade", "Lançamento (m³/s)", "Ponto de lançamento"}, CellNum02)
                    .Cells(0, 1, .RowCount - 1, 1).CellType = CellNum05
                    .Cells(0, 3, .RowCount - 1, 3).CellType = CellCmbDemLanc
                Case DadGlo.AlocaPas
                    Colunas(Plan, New String() {"Lançamento (m³/s)"}, CellNum02)
                Case DadGlo.AlocaLnk
                    Colunas(Plan, New String() {"Vazão de referência (m³/s)", "Vazão restrita (m³/s)"}, CellNum02)
                Case Else
                    ' The single-element grid of the same data is built aside and turned.
                    Dim Aux As New SheetView
                    Select Case Dados
                        Case DadGlo.QualRes_CondIni, DadGlo.QualDem_Lanc, DadGlo.QualPas_Lanc
                            Qual_modRotinas.MontaPlanLancTratCond(Aux, 1)
                        Case DadGlo.QualDem_Trat, DadGlo.QualPas_Trat
                            Qual_modRotinas.MontaPlanLancTratCond(Aux, 2)
                        Case Else
                            Qual_modRotinas.MontaPlanFrmDadLnk(Aux, Dados - DadGlo.QualLnk_Carac + 1)
                    End Select
                    Dim Nomes(Aux.RowCount - 1) As String
                    For i = 0 To Aux.RowCount - 1
                        Nomes(i) = Aux.RowHeader.Cells(i, 0).Text.TrimEnd(":"c)
                    Next
                    Colunas(Plan, Nomes, Nothing)
                    For i = 0 To Aux.RowCount - 1
                        .Cells(0, i, .RowCount - 1, i).CellType = Aux.Cells(i, 0).CellType
                    Next
            End Select
        End With
    End Sub

    Private Sub Colunas(ByVal Plan As SheetView, ByVal Nomes() As String, ByVal Tipo As CellType.BaseCellType)
        With Plan
            .ColumnCount = Nomes.Length
            .ClearRange(0, 0, .RowCount, .ColumnCount, True)
            For i As Integer = 0 To Nomes.Length - 1
                .ColumnHeader.Cells(0, i).Text = Nomes(i)
                .Columns(i).Width = PlanLargCol
            Next
            With .Cells(0, 0, .RowCount - 1, .ColumnCount - 1)
                .HorizontalAlignment = CellHorizontalAlignment.Center
                .VerticalAlignment = CellVerticalAlignment.Center
                If Tipo IsNot Nothing Then .CellType = Tipo
            End With
        End With
    End Sub

    ''' <summary>
    ''' The reaeration coefficient in (Lin, Col) is typed only with the "Manual" formula (the last
    ''' item); with the other formulas the calculation works it out, so the cell is locked.
    ''' </summary>
    Public Sub AcertaFormulaK2(ByVal Plan As SheetView, ByVal Lin As Integer, ByVal Col As Integer, ByVal Formula As String)
        Dim Manual As Boolean = (Formula = CellCmbDboOdFormulaK2.Items(4))
        With Plan.Cells(Lin, Col)
            .Locked = Not Manual
            If Manual Then
                .BackColor = Color.White
            Else
                .BackColor = Color.FromArgb(255, 255, 204)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Ctrl+C copies the selected rows as tab-separated text; Ctrl+V pastes such text (for example
    ''' from a spreadsheet) from the first selected row on, skipping locked cells. Returns True
    ''' when cells were pasted.
    ''' </summary>
    Public Function CopiaPlan(ByVal Plan As SheetView, ByVal e As KeyEventArgs) As Boolean
        If Not e.Control OrElse (e.KeyCode <> Keys.C AndAlso e.KeyCode <> Keys.V) Then Return False
        Dim Sel() As CellRange = Plan.GetSelections()
        If Sel Is Nothing OrElse Sel.Length = 0 Then Return False
        Dim l, c As Integer
        e.Handled = True
        If e.KeyCode = Keys.C Then
            Dim Txt As New System.Text.StringBuilder
            For l = Sel(0).Row To Sel(0).Row + Sel(0).RowCount - 1
                For c = 0 To Plan.ColumnCount - 1
                    Txt.Append(Plan.Cells(l, c).Text)
                    If c < Plan.ColumnCount - 1 Then
                        Txt.Append(vbTab)
                    Else
                        Txt.Append(vbCrLf)
                    End If
                Next
            Next
            Clipboard.SetText(Txt.ToString)
            Return False
        End If
        If Not Clipboard.ContainsText Then Return False
        Dim Linhas() As String = Clipboard.GetText.Replace(vbCr, "").TrimEnd(vbLf(0)).Split(vbLf(0))
        For l = 0 To Math.Min(Linhas.Length, Plan.RowCount - Sel(0).Row) - 1
            Dim Vals() As String = Linhas(l).Split(vbTab(0))
            For c = 0 To Math.Min(Vals.Length, Plan.ColumnCount) - 1
                If Not Plan.Cells(Sel(0).Row + l, c).Locked Then Plan.Cells(Sel(0).Row + l, c).Text = Vals(c)
            Next
        Next
        Return True
    End Function

End Module
End Namespace
