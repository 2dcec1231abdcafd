Imports Xunit
Imports PelsaVex.Uteis
Imports FarPoint.Web.Spread
Imports System.Web.UI.WebControls

Public Class FormataSpreadWebTests
    <Theory>
    <InlineData(1, "/utils/imagens/toolbar.Horizontal.background.gif")>
    <InlineData(2, "/utils/imagens/toolbar.Horizontal.background2.gif")>
    Public Sub FormataSpreadWebJallazaGeral_AplicaOFormatoGeral(ByVal LinhasCabecalho As Integer, ByVal ImagemCabecalho As String)
        Dim Spw As New FpSpread
        ' After the base folder come header rows, rows (20) and columns (6). The base folder
        ' prefixes every image path checked below, e.g. "/utils/" plus "imagens/bg.bmp".
        FormataSpreadWeb.FormataSpreadWebJallazaGeral(Spw, "/utils/", LinhasCabecalho, 20, 6)

        Assert.False(Spw.EnableViewState)
        Assert.False(Spw.CommandBar.Visible)
        Assert.False(Spw.RowHeader.Visible)
        ' The default column width is a fixed 66, whatever the number of columns requested.
        Assert.Equal(66, Spw.Columns.Default.Width)
        Dim Sheet As SheetView = Spw.Sheets(0)
        Assert.Equal(6, Sheet.ColumnCount)
        Assert.Equal(20, Sheet.RowCount)
        Assert.Equal(LinhasCabecalho, Sheet.ColumnHeader.RowCount)
        Assert.Equal("/utils/imagens/bg.bmp", DirectCast(Sheet.Columns(0).CellType, LabelCellType).BackgroundImageUrl)
        Assert.Equal("Verdana", Sheet.DefaultStyle.Font.Name)
        Assert.Equal(HorizontalAlign.Center, Sheet.DefaultStyle.HorizontalAlign)
        With Sheet.ColumnHeader.DefaultStyle
            Assert.True(.Font.Bold)
            Assert.Equal(Color.LightSteelBlue, .BackColor)
            Assert.Equal(ImagemCabecalho, DirectCast(.CellType, LabelCellType).BackgroundImageUrl)
        End With
    End Sub

    <Fact>
    Public Sub FormataColunas_DefinemTipoLimitesEVinculo()
        ' The sheet starts with 2 columns, so indices 0 and 1 reformat existing columns and the
        ' three -1 calls append, giving 5 in all.
        Dim Sheet As New SheetView With {.ColumnCount = 2}
        ' The overload without limits gets the range 99999999 down to -999999999 and "." as the
        ' decimal separator, whatever the culture. The second overload's 10 and -5 become
        ' MaximumValue and MinimumValue.
        FormataSpreadWeb.FormataColunaNumero(Sheet, 0, 80, "Vazão", "Vazao", 3, HorizontalAlign.Right, False)
        FormataSpreadWeb.FormataColunaNumero(Sheet, 1, 80, "Nível", "Nivel", 2, HorizontalAlign.Right, 10, -5, False)
        ' Items and values are matched by position, so "A" pairs with "1" and "B" with "2".
        FormataSpreadWeb.FormataColunaCombo(Sheet, -1, 90, "Tipo", "Tipo", {"A", "B"}, {"1", "2"}, HorizontalAlign.Left, False)
        FormataSpreadWeb.FormataColunaData(Sheet, -1, 70, "Data", "Data", HorizontalAlign.Center, False)
        FormataSpreadWeb.FormataColunaTexto(Sheet, -1, 120, "Nome", "Nome", HorizontalAlign.Left, True)

        Assert.Equal(5, Sheet.ColumnCount)
        Dim Padrao = DirectCast(Sheet.Columns(0).CellType, DoubleCellType)
        Assert.Equal(99999999, Padrao.MaximumValue)
        Assert.Equal(-999999999, Padrao.MinimumValue)
        Assert.Equal(".", Padrao.NumberFormat.NumberDecimalSeparator)
        Assert.Equal(3, Padrao.NumberFormat.NumberDecimalDigits)
        ' The final Boolean maps to Locked: False here leaves the column open, and True on the
        ' text column locks it.
        Assert.False(Sheet.Columns(0).Locked)
        Dim Limitado = DirectCast(Sheet.Columns(1).CellType, DoubleCellType)
        Assert.Equal(10, Limitado.MaximumValue)
        Assert.Equal(-5, Limitado.MinimumValue)
        Assert.Equal(2, Limitado.NumberFormat.NumberDecimalDigits)
        With DirectCast(Sheet.Columns(2).CellType, ComboBoxCellType)
            Assert.Equal({"A", "B"}, .Items)
            Assert.Equal({"1", "2"}, .Values)
            Assert.True(.UseValue)
        End With
        ' The date pattern is fixed as day/month/year, independent of the test machine's culture.
        Assert.Equal("dd/MM/yyyy", DirectCast(Sheet.Columns(3).CellType, DateTimeCellType).DateTimeFormat.ShortDatePattern)
        With Sheet.Columns(4)
            Assert.IsType(Of TextCellType)(.CellType)
            Assert.Equal("Nome", .DataField)
            Assert.Equal("Nome", .Label)
            Assert.Equal(120, .Width)
            Assert.Equal(HorizontalAlign.Left, .HorizontalAlign)
            Assert.True(.Locked)
        End With
    End Sub
End Class
