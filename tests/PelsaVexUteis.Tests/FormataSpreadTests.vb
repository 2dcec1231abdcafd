Imports Xunit
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports PelsaVex.Uteis

Public Class FormataSpreadTests

    ''' <summary>
    ''' Formats a new sheet with 2 rows and 0 columns, so Formata* calls with -1 add columns from
    ''' index 0. The control comes back through ByRef, so the caller holds it as well as the sheet.
    ''' </summary>
    Private Shared Function NovaPlanilha(ByRef spread As FpSpread) As SheetView
        spread = New FpSpread
        Dim sheet As New SheetView
        spread.Sheets.Add(sheet)
        FormataSpread.FormataSpreadGeral(spread, sheet, 2, 0)
        Return sheet
    End Function

    <Fact>
    Public Sub FormataSpreadGeral_ConfiguraControleEPlanilha()
        Dim spread As New FpSpread
        Dim sheet As New SheetView
        spread.Sheets.Add(sheet)
        ' The last two arguments give the row count (3) and the column count (2); everything else
        ' checked below is fixed formatting.
        FormataSpread.FormataSpreadGeral(spread, sheet, 3, 2)

        Assert.Equal(3, sheet.RowCount)
        Assert.Equal(2, sheet.ColumnCount)
        Assert.False(sheet.AutoGenerateColumns)
        Assert.False(sheet.RowHeader.Visible)
        Assert.Equal(ScrollBarPolicy.Never, spread.VerticalScrollBarPolicy)
        Assert.Equal(FarPoint.Win.Spread.Model.SelectionUnit.Row, sheet.SelectionUnit)
        Assert.Equal(Color.RoyalBlue, sheet.ColumnHeader.DefaultStyle.BackColor)
        Assert.True(sheet.ColumnHeader.DefaultStyle.Font.Bold)
        Assert.Equal(Color.Gray, sheet.DefaultStyle.ForeColor)
    End Sub

    <Fact>
    Public Sub FormataColunas_AcrescentamColunasComTipoCabecalhoELargura()
        Dim spread As FpSpread = Nothing
        Dim sheet As SheetView = NovaPlanilha(spread)

        ' Index -1 appends a column, so the four calls give columns 0 to 3 in call order. The last
        ' Boolean is True only here, which is why column 0's TextCellType is read-only.
        FormataSpread.FormataColunaTexto(sheet, -1, 120, "Nome", "NOME", CellHorizontalAlignment.Left, True)
        FormataSpread.FormataColunaNumero(sheet, -1, 80, "Vazão", "VAZAO", 2, CellHorizontalAlignment.Right, False)
        ' The date column takes one Boolean more than the other column types.
        FormataSpread.FormataColunaData(sheet, -1, 70, "Mês", "MES", CellHorizontalAlignment.Center, False, True)
        FormataSpread.FormataColunaCheckBox(sheet, -1, 30, "Ativo", "ATIVO", CellHorizontalAlignment.Center, False)

        Assert.Equal(4, sheet.ColumnCount)
        Assert.Equal("Vazão", sheet.ColumnHeader.Cells(0, 1).Text)
        Assert.Equal("VAZAO", sheet.Columns(1).DataField)
        Assert.Equal(80.0F, sheet.Columns(1).Width)
        Assert.Equal(CellHorizontalAlignment.Right, sheet.Columns(1).HorizontalAlignment)
        Assert.True(CType(sheet.Columns(0).CellType, TextCellType).ReadOnly)
        Assert.IsType(Of CheckBoxCellType)(sheet.Columns(3).CellType)

        ' The number column shows its decimal places; the month column shows only month and year.
        sheet.Cells(0, 1).Value = 1.5
        ' F2 uses the current culture, so the expected text follows the machine's decimal
        ' separator rather than a fixed "1.50".
        Assert.Equal((1.5).ToString("F2"), sheet.Cells(0, 1).Text)
        sheet.Cells(0, 2).Value = New Date(2024, 3, 15)
        Assert.Equal("03/2024", sheet.Cells(0, 2).Text)
    End Sub

    <Fact>
    Public Sub FormataColunaNumero_LimiteZeroUsaFaixaPadrao()
        Dim spread As FpSpread = Nothing
        Dim sheet As SheetView = NovaPlanilha(spread)

        ' The first call passes no limits and gets the default range: 99999999 passes, 100000000
        ' fails, and the floor reaches -999999999. The second call passes 10.0 and 1.0, so 10 is
        ' valid and 0.5 falls outside.
        FormataSpread.FormataColunaNumero(sheet, -1, 80, "A", "A", 0, CellHorizontalAlignment.Right, False)
        FormataSpread.FormataColunaNumero(sheet, -1, 80, "B", "B", 0, CellHorizontalAlignment.Right, 10.0, 1.0, False)

        Dim padrao As NumberCellType = CType(sheet.Columns(0).CellType, NumberCellType)
        Assert.True(padrao.IsValid(99999999))
        Assert.False(padrao.IsValid(100000000))
        Assert.True(padrao.IsValid(-999999999))
        Dim faixa As NumberCellType = CType(sheet.Columns(1).CellType, NumberCellType)
        Assert.True(faixa.IsValid(10))
        Assert.False(faixa.IsValid(0.5))
        ' IsValid also rejects non-numeric text, not only numbers out of range.
        Assert.False(faixa.IsValid("abc"))
    End Sub

    <Fact>
    Public Sub FormataColunaCombo_CelulaGuardaOValorDoItemEscolhido()
        Dim spread As FpSpread = Nothing
        Dim sheet As SheetView = NovaPlanilha(spread)

        ' Items and values are parallel arrays matched by position. Typing "Classe 1", item 1,
        ' stores "1", and storing "0" shows item 0, "Especial".
        FormataSpread.FormataColunaCombo(sheet, -1, 100, "Classe", "CLASSE", New String() {"Especial", "Classe 1"}, New String() {"0", "1"}, CellHorizontalAlignment.Left, False)

        sheet.Cells(0, 0).Text = "Classe 1"
        Assert.Equal("1", sheet.Cells(0, 0).Value)
        sheet.Cells(1, 0).Value = "0"
        Assert.Equal("Especial", sheet.Cells(1, 0).Text)
        Assert.False(CType(sheet.Columns(0).CellType, ComboBoxCellType).Editable)
    End Sub

    <Fact>
    Public Sub ColunasFormatadas_RecebemOsCamposDaConsultaPeloNome()
        Dim spread As FpSpread = Nothing
        Dim sheet As SheetView = NovaPlanilha(spread)
        ' The columns are declared VAZAO then NOME, while the table orders them NOME, EXTRA,
        ' VAZAO. Binding goes by DataField name, and FormataSpreadGeral turned AutoGenerateColumns
        ' off, so EXTRA gets no column and the count stays 2.
        FormataSpread.FormataColunaNumero(sheet, -1, 80, "Vazão", "VAZAO", 1, CellHorizontalAlignment.Right, False)
        FormataSpread.FormataColunaTexto(sheet, -1, 120, "Nome", "NOME", CellHorizontalAlignment.Left, False)

        Dim tabela As New DataTable
        tabela.Columns.Add("NOME", GetType(String))
        tabela.Columns.Add("EXTRA", GetType(Integer))
        tabela.Columns.Add("VAZAO", GetType(Double))
        tabela.Rows.Add("Rio A", 7, 2.25)
        ' The DBNull in VAZAO must show as empty text in the number column, as checked on row 1
        ' below.
        tabela.Rows.Add("Rio B", 8, DBNull.Value)
        sheet.DataSource = tabela

        Assert.Equal(2, sheet.ColumnCount)
        Assert.Equal(2, sheet.RowCount)
        Assert.Equal("Rio B", sheet.Cells(1, 1).Text)
        Assert.Equal(2.25, sheet.Cells(0, 0).Value)
        Assert.Equal("", sheet.Cells(1, 0).Text)
        ' Binding keeps the header label from FormataColunaNumero instead of taking the field
        ' name.
        Assert.Equal("Vazão", sheet.Columns(0).Label)
    End Sub

End Class
