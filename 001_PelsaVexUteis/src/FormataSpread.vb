Imports FarPoint.Win
Imports FarPoint.Win.Spread

Public Class FormataSpread

    Public Enum SpreadTipoColuna
        ComboBox = 1
        TextBox = 2
        Numero = 3
        Data = 4
        CheckBox = 5
    End Enum

    ''' <summary>
    ''' ColumnCount and RowCount are assigned outright, so the default of 0 for both leaves an empty
    ''' sheet that columns are then appended to with Coluna = -1; called after columns exist, it
    ''' cuts them back to Colunas.
    ''' </summary>
    Public Shared Sub FormataSpreadGeral(ByRef Spread As Spread.FpSpread, ByRef Sheet As SheetView, Optional ByVal Linhas As Int32 = 0, Optional ByVal Colunas As Int32 = 0)

        ' Desabiltando Barrar de Scrolls
        Spread.HorizontalScrollBarPolicy = ScrollBarPolicy.Never
        Spread.VerticalScrollBarPolicy = ScrollBarPolicy.Never

        Spread.BackColor = Color.AliceBlue
        Spread.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle

        ' Configurar a quantidade de linhas e colunas em Códio
        Sheet.ColumnCount = Colunas
        Sheet.RowCount = Linhas

        ' Não deixar autogerar colunas
        Sheet.AutoGenerateColumns = False

        ' Cabeçalho da linha Invisível
        Sheet.RowHeader.Visible = False

        ' Não deixa que a linha receba o Tipo de Dados(Texto, numéricos , boolean  ....) apenas quando a coluna é criada
        Sheet.DataAutoCellTypes = False

        ' Faz com que ao digitar algum valor no grid a celula anterior seja substituído
        ' Defaul é false
        Spread.EditModeReplace = True

        ' Permite selecionar uma linha inteira
        Sheet.SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.Single
        ' Single policy with a Row unit means one whole row is selected at a time, not a cell
        ' range or several rows.
        Sheet.SelectionUnit = FarPoint.Win.Spread.Model.SelectionUnit.Row
        Sheet.OperationMode = FarPoint.Win.Spread.OperationMode.Normal

        ' Pula para o proximo campo
        Dim myMap As InputMap = Spread.GetInputMap(InputMapMode.WhenFocused)
        ' The WhenFocused map is the one consulted while the grid itself has focus; putting Enter
        ' there with no modifier sends the active cell to the next row.
        Dim myKeystroke As New Keystroke(Keys.Enter, Keys.None)

        myMap.Put(myKeystroke, SpreadActions.MoveToNextRow)

        ' Formatando Cabeçalho do Grid
        Sheet.ColumnHeader.DefaultStyle.Font = New Drawing.Font(FontFamily.GenericSansSerif, 9.0, FontStyle.Bold)
        Sheet.ColumnHeader.DefaultStyle.ForeColor = Color.White
        Sheet.ColumnHeader.DefaultStyle.BackColor = Color.RoyalBlue

        ' Estilo padrão das linhas caso o tipo de dados não seja inserido nas colunas.
        Sheet.DefaultStyle.Font = New Drawing.Font(FontFamily.GenericSansSerif, 8.25!, FontStyle.Regular)
        Sheet.DefaultStyle.ForeColor = Color.Gray
        Sheet.DefaultStyle.BackColor = Color.White

    End Sub

    Public Shared Sub FormataSpreadOffice2007Skin(ByRef Sheet As SheetView)

        Dim Skin As New FarPoint.Win.Spread.SheetSkin("Office2007", Color.AliceBlue, Color.AliceBlue, _
                                                      Color.AntiqueWhite, Color.AliceBlue, FarPoint.Win.Spread.GridLines.Both, _
                                                      Color.AntiqueWhite, Color.Beige, Color.Beige, Color.Aquamarine, _
                                                      Color.Aqua, Color.AntiqueWhite, False, False, True, True, True)

    End Sub

    Public Shared Sub FormataColunaNumero(ByRef Sheet As SheetView, ByVal Coluna As Int32, ByVal Largura As Int32, ByVal HeaderTxt As String, ByVal NomePropriedade As String, ByVal CasasDecimais As Int32, ByVal AlinhamentoH As CellHorizontalAlignment, ByVal SomenteLeitura As Boolean)
        ' Passes 0 for both bounds, which FormataColuna reads as unset and replaces with 99999999
        ' and -999999999.
        FormataColuna(SpreadTipoColuna.Numero, Sheet, Coluna, Largura, HeaderTxt, NomePropriedade, Nothing, Nothing, CasasDecimais, AlinhamentoH, 0, 0, SomenteLeitura)
    End Sub

    ''' <summary>
    ''' A bound given as exactly 0 is treated as unset: with ValorMaximo 0 and ValorMinimo -10 the
    ''' column accepts -10 up to 99999999.
    ''' </summary>
    Public Shared Sub FormataColunaNumero(ByRef Sheet As SheetView, ByVal Coluna As Int32, ByVal Largura As Int32, ByVal HeaderTxt As String, ByVal NomePropriedade As String, ByVal CasasDecimais As Int32, ByVal AlinhamentoH As CellHorizontalAlignment, ByVal ValorMaximo As Double, ByVal ValorMinimo As Double, ByVal SomenteLeitura As Boolean)
        FormataColuna(SpreadTipoColuna.Numero, Sheet, Coluna, Largura, HeaderTxt, NomePropriedade, Nothing, Nothing, CasasDecimais, AlinhamentoH, ValorMaximo, ValorMinimo, SomenteLeitura)
    End Sub


    Public Shared Sub FormataColunaData(ByRef Sheet As SheetView, ByVal Coluna As Int32, ByVal Largura As Int32, ByVal HeaderTxt As String, ByVal NomePropriedade As String, ByVal AlinhamentoH As CellHorizontalAlignment, ByVal SomenteLeitura As Boolean, Optional ByVal SomenteAnoMes As Boolean = False)
        ' Forwards SomenteAnoMes so the column can show month and year only; otherwise the
        ' short-date format is used.
        FormataColuna(SpreadTipoColuna.Data, Sheet, Coluna, Largura, HeaderTxt, NomePropriedade, Nothing, Nothing, 0, AlinhamentoH, 0, 0, SomenteLeitura, SomenteAnoMes)
    End Sub


    Public Shared Sub FormataColunaCheckBox(ByRef Sheet As SheetView, ByVal Coluna As Int32, ByVal Largura As Int32, ByVal HeaderTxt As String, ByVal NomePropriedade As String, ByVal AlinhamentoH As CellHorizontalAlignment, ByVal SomenteLeitura As Boolean)
        FormataColuna(SpreadTipoColuna.CheckBox, Sheet, Coluna, Largura, HeaderTxt, NomePropriedade, Nothing, Nothing, 0, AlinhamentoH, 0, 0, SomenteLeitura)
    End Sub


    Public Shared Sub FormataColunaTexto(ByRef Sheet As SheetView, ByVal Coluna As Int32, ByVal Largura As Int32, ByVal HeaderTxt As String, ByVal NomePropriedade As String, ByVal AlinhamentoH As CellHorizontalAlignment, ByVal SomenteLeitura As Boolean)
        FormataColuna(SpreadTipoColuna.TextBox, Sheet, Coluna, Largura, HeaderTxt, NomePropriedade, Nothing, Nothing, 0, AlinhamentoH, 0, 0, SomenteLeitura)
    End Sub


    ''' <summary>
    ''' Itens are the texts shown and Valores the values stored, matched by index: Itens
    ''' {"Sim","Não"} with Valores {"S","N"} stores "N" when Não is picked.
    ''' </summary>
    Public Shared Sub FormataColunaCombo(ByRef Sheet As SheetView, ByVal Coluna As Int32, ByVal Largura As Int32, ByVal HeaderTxt As String, ByVal NomePropriedade As String, ByVal Itens As String(), ByVal Valores As String(), ByVal AlinhamentoH As CellHorizontalAlignment, ByVal SomenteLeitura As Boolean)
        FormataColuna(SpreadTipoColuna.ComboBox, Sheet, Coluna, Largura, HeaderTxt, NomePropriedade, Itens, Valores, 0, AlinhamentoH, 0, 0, SomenteLeitura)
    End Sub


    ''' <summary>
    ''' Coluna = -1 appends a column instead of reusing an index; after the Select Case, DataField,
    ''' Label, Width and HorizontalAlignment are set for every type, and a tipo outside the enum
    ''' still gets them while its cell type stays as it was.
    ''' </summary>
    Protected Shared Sub FormataColuna(ByVal tipo As SpreadTipoColuna, ByRef Sheet As SheetView, ByVal Coluna As Int32, ByVal Largura As Int32, ByVal HeaderTxt As String, ByVal NomePropriedade As String, ByVal Itens As String(), ByRef Valores As String(), ByVal CasasDecimais As Int32, ByVal AlinhamentoH As CellHorizontalAlignment, ByVal ValorMaximo As Double, ByVal ValorMinimo As Double, ByVal SomenteLeitura As Boolean, Optional ByVal SomenteAnoMes As Boolean = False)
        ' Se for menos 1 na coluna então catcula a quantidade de colunas que foi inserida para depois somar 1
        If Coluna = -1 Then
            ' With 3 columns present, Coluna becomes 3 and ColumnCount grows to 4, so the new
            ' column is the last one.
            Coluna = Sheet.ColumnCount
            Sheet.ColumnCount = Coluna + 1
        End If
        Select Case tipo
            Case SpreadTipoColuna.CheckBox
                Dim ColunaCheck As New FarPoint.Win.Spread.CellType.CheckBoxCellType()
                Sheet.Columns(Coluna).CellType = ColunaCheck
            Case SpreadTipoColuna.ComboBox
                Dim cboCidadeDesti As New FarPoint.Win.Spread.CellType.ComboBoxCellType
                ' Editable False limits the cell to picking from the list, and EditorValue
                ' ItemData makes the cell's value the Valores entry at the chosen item's index
                ' rather than the shown text.
                cboCidadeDesti.Editable = False
                cboCidadeDesti.Items = Itens
                cboCidadeDesti.ItemData = Valores
                cboCidadeDesti.EditorValue = Spread.CellType.EditorValue.ItemData
                Sheet.Columns(Coluna).CellType = cboCidadeDesti

            Case SpreadTipoColuna.TextBox
                Dim ColunaText As New FarPoint.Win.Spread.CellType.TextCellType
                ColunaText.ReadOnly = SomenteLeitura
                Sheet.Columns(Coluna).CellType = ColunaText

            Case SpreadTipoColuna.Numero
                Dim CellNumerico As New FarPoint.Win.Spread.CellType.NumberCellType()
                CellNumerico.DecimalPlaces = CasasDecimais
                CellNumerico.ReadOnly = SomenteLeitura


                ' Maior valor possivel
                If ValorMaximo = 0 Then
                    CellNumerico.MaximumValue = 99999999
                Else
                    CellNumerico.MaximumValue = ValorMaximo
                End If

                ' Menor valor possivel
                If ValorMinimo = 0 Then
                    CellNumerico.MinimumValue = -999999999
                Else
                    CellNumerico.MinimumValue = ValorMinimo
                End If

                CellNumerico.ReadOnly = SomenteLeitura
                Sheet.Columns(Coluna).CellType = CellNumerico

            Case SpreadTipoColuna.Data
                Dim cellData As New FarPoint.Win.Spread.CellType.DateTimeCellType()
                If SomenteAnoMes Then
                    ' UserDefinedFormat only takes effect with DateTimeFormat set to UserDefined,
                    ' hence the pair; MM/yyyy shows a two-digit month and a four-digit year.
                    cellData.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.UserDefined
                    cellData.UserDefinedFormat = "MM/yyyy"

                Else
                    cellData.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.ShortDate
                End If
                cellData.ReadOnly = SomenteLeitura
                Sheet.Columns(Coluna).CellType = cellData

        End Select

        'Diz qual o campo do sql que irei associar para cada coluna
        Sheet.Columns(Coluna).DataField = NomePropriedade
        Sheet.Columns(Coluna).Label = HeaderTxt
        Sheet.Columns(Coluna).Width = Largura
        Sheet.Columns(Coluna).HorizontalAlignment = AlinhamentoH
    End Sub
End Class
