' Sets up server-side Spread grids: one routine gives a whole grid its look and behaviour, and a
' group of column routines set each column's cell type, data binding, header text, width,
' alignment and lock state without loading any data. FormataSpreadWebJallazaGeral sets the first
' sheet's ColumnCount, RowCount and header row count outright, so calling it after columns were
' appended with -1 keeps or cuts them depending on the count passed. FormataColunaNumero,
' FormataColunaData, FormataColunaTexto and FormataColunaCombo put Nothing or 0 in the arguments
' that do not apply to their type and forward to FormataColuna. FormataColuna picks the cell type
' through SpreadTipoColuna and then applies the settings every type shares.
Imports System.Globalization
Imports System.Web.UI.WebControls

Public Class FormataSpreadWeb

  ''' <summary>
  ''' FormataColuna's Select Case reads these values to pick the Spread cell type. A value outside
  ''' the four listed gets no cell type but still receives the field binding, header, width, lock
  ''' and alignment.
  ''' </summary>
  Public Enum SpreadTipoColuna
    ComboBox = 1
    TextBox = 2
    Numero = 3
    Data = 4
  End Enum

  ''' <summary>
  ''' The control-wide options are set first, then the first sheet. Column 0 and the header cells
  ''' are label cells with background images taken from rootWebEditor.
  ''' </summary>
  Public Shared Sub FormataSpreadWebJallazaGeral(ByRef spwPlan As FarPoint.Web.Spread.FpSpread, _
                                              ByVal rootWebEditor As String, _
                                              ByVal LinhasCabecalho As Integer, _
                                              ByVal linhas As Integer, _
                                              ByVal colunas As Integer)
    ' --------------------------------------------------------------------------
    '
    '  SUB      : FormataSpreadWebJallazaGeral
    '
    '  OBJETIVO : Formatação para uso geral de grids
    '
    '  PARÂMETROS : 'spwPlan' - Grid a ser formatado
    '               'rootWebEditor' - Root da Web-Utils
    '               'LinhasCabecalho' - número de linhas de header
    '               'colunas' - número de colunas a serem criadas
    '               'linhas' - número de linhas a ser criadas
    ' 
    ' -------------------------------------------------------------------------
    Dim StyleCabecalho As FarPoint.Web.Spread.StyleInfo
    Dim CellBarraVertical As FarPoint.Web.Spread.LabelCellType
    Dim CellHeader As FarPoint.Web.Spread.LabelCellType

    With spwPlan
      ' With view state off, the grid does not carry its contents across postbacks, so the caller
      ' has to rebuild and refill it on each request.
      .EnableViewState = False
      .EncodeValue = True
      .CommandBar.Visible = False
      .EditModeReplace = True
      .EnableClientScript = True
      .RowHeader.Visible = False
      .ScrollBarBaseColor = Drawing.Color.LightSteelBlue
      .ScrollBar3DLightColor = Drawing.Color.CornflowerBlue
      .EnableAjaxCall = False
      .ClientAutoCalculation = False
      .Sheets(0).HeaderGrayAreaColor = Color.LightSteelBlue
      .Width = 300
      .Height = 300
      .Sheets(0).AllowPage = False

      '---------------------
      ' Barra Vertical 
      CellBarraVertical = New FarPoint.Web.Spread.LabelCellType ' Cell para Barra Vertical
      ' rootWebEditor is concatenated with no separator, so it has to end with a slash. For
      ' example, "/web/" gives "/web/imagens/bg.bmp".
      CellBarraVertical.BackgroundImageUrl = rootWebEditor & "imagens/bg.bmp"
      .Columns.Item(0).CellType = CellBarraVertical
      ' This default width applies only to columns that are never given their own width.
      ' FormataColuna overwrites it with Largura for each column it formats.
      .Columns.Default.Width = 66


      '----------
      ' Estilos
      With .Sheets(0)
        '---------------------
        ' Configuração do Sheet
        .ColumnCount = colunas
        ' The row and column counts are replaced, not added to. A later FormataColuna call with
        ' Coluna -1 appends after colunas, so with colunas = 5 the new column gets index 5.
        .RowCount = linhas
        .DefaultStyle.Font.Name = "Verdana"
        .DefaultStyle.Font.Size = FontUnit.XXSmall
        .PageSize = 100
        .RowHeaderVisible = False
        ' The header row count also selects the header background image below.
        .ColumnHeader.RowCount = LinhasCabecalho
        .ColumnHeaderVisible = True
        .DefaultStyle.HorizontalAlign = HorizontalAlign.Center
        .Columns(0).CellType = CellBarraVertical 'Barra Vertical

        '-------------------------------------------------------------------------------
        ' Estilo do Cabeçalho
        '---------------------------------------------------------------------------
        StyleCabecalho = (.ColumnHeader.DefaultStyle)
        With StyleCabecalho
          .Font.Name = "Verdana"
          .Font.Size = FontUnit.XXSmall
          .Font.Bold = True
          .VerticalAlign = VerticalAlign.Middle
          .HorizontalAlign = Web.UI.WebControls.HorizontalAlign.Center
          .BackColor = Color.LightSteelBlue '---/ Cor cabeçalho 
          CellHeader = New FarPoint.Web.Spread.LabelCellType '------/ Cell para Cabeçalho
          ' Exactly one header row uses the single-row image. Any other count, including 0 or 3,
          ' uses the background2 image.
          If LinhasCabecalho = 1 Then
            CellHeader.BackgroundImageUrl = rootWebEditor & "imagens/toolbar.Horizontal.background.gif"
          Else
            CellHeader.BackgroundImageUrl = rootWebEditor & "imagens/toolbar.Horizontal.background2.gif"
          End If
          ' Setting the header style's cell type makes header cells render as labels carrying the
          ' chosen background image.
          .CellType = CellHeader


        End With 'Fim da configuração do estilo do cabeçalho

      End With
    End With 'Fim da configuração do Grid

  End Sub

  '---------------------------------------------------------------------------------
  ' ** FUNÇÃO       : FormataColuna
  ' ** OBJETIVO     : Procedimento para a configuração de uma coluna de Spread
  ' **                (APENAS FORMATAÇÃO, SEM PREENCHER DADOS)
  ' ** PARÂMETROS:
  ' **              tipo
  ' **                'tipo' :         (Enum SpreadTipoColuna) - Define o Tipo do Item
  ' **                                'SpreadTipoColuna.ComboBox'    - LitBox
  ' **                                'SpreadTipoColuna.TextBox'       - Caixa de Entrada
  ' **                                'SpreadTipoColuna.Numero '       - Campo Numero
  ' **              Sheet 
  ' **                'Sheet' :       Folha a que se refere, pode ser Sheets(0)
  ' **              Largura 
  ' **                'Largura'       Largura de Coluna
  ' **              HeaderTxt  
  ' **                'HeaderTxt      Texto do Cabeçalho da coluna
  ' **              NomePropriedade  
  ' **                'NomePropriedades       Nome da Propriedade da Coluna (nome do Campo)
  ' **              Itens 
  ' **                'Itens''         (String Array) - Itens do ComboBox (lista)
  ' **              AlinhamentoH    
  ' **                'AlinhamentoH - Alinhamento automático do item
  ' **              SomenteLeitura 
  ' **                'SomenteLeitura' - Flag, Somente Leitura? (True = Sim)
  ' ** DEPENDENCIAS : FarPoint.Web.Spread
  '---------------------------------------------------------------------------------
  Public Shared Sub FormataColunaNumero(ByRef Sheet As FarPoint.Web.Spread.SheetView, _
                                       ByVal Coluna As Integer, _
                                       ByVal Largura As Integer, _
                                       ByVal HeaderTxt As String, _
                                       ByVal NomePropriedade As String, _
                                       ByVal CasasDecimais As Integer, _
                                       ByVal AlinhamentoH As System.Web.UI.WebControls.HorizontalAlign, _
                                       ByVal SomenteLeitura As Boolean)
    ' Passing 0 for both bounds makes FormataColuna use its default limits of 99999999 and
    ' -999999999.
    FormataColuna(SpreadTipoColuna.Numero, Sheet, Coluna, Largura, HeaderTxt, NomePropriedade, Nothing, Nothing, CasasDecimais, AlinhamentoH, 0, 0, SomenteLeitura)
  End Sub
  ''' <summary>
  ''' This overload takes explicit bounds. A bound passed as 0 still counts as not given and falls
  ''' back to its default.
  ''' </summary>
  Public Shared Sub FormataColunaNumero(ByRef Sheet As FarPoint.Web.Spread.SheetView, _
                                       ByVal Coluna As Integer, _
                                       ByVal Largura As Integer, _
                                       ByVal HeaderTxt As String, _
                                       ByVal NomePropriedade As String, _
                                       ByVal CasasDecimais As Integer, _
                                       ByVal AlinhamentoH As System.Web.UI.WebControls.HorizontalAlign, _
                                       ByVal ValorMaximo As Double, _
                                       ByVal ValorMinimo As Double, _
                                       ByVal SomenteLeitura As Boolean)
    ' The bounds are forwarded maximum first, then minimum, which is the order FormataColuna
    ' expects.
    FormataColuna(SpreadTipoColuna.Numero, Sheet, Coluna, Largura, HeaderTxt, NomePropriedade, Nothing, Nothing, CasasDecimais, AlinhamentoH, ValorMaximo, ValorMinimo, SomenteLeitura)
  End Sub

  Public Shared Sub FormataColunaData(ByRef Sheet As FarPoint.Web.Spread.SheetView, _
                                       ByVal Coluna As Integer, _
                                       ByVal Largura As Integer, _
                                       ByVal HeaderTxt As String, _
                                       ByVal NomePropriedade As String, _
                                       ByVal AlinhamentoH As System.Web.UI.WebControls.HorizontalAlign, _
                                       ByVal SomenteLeitura As Boolean, _
                                       Optional ByVal SomenteAnoMes As Boolean = False)
    ' SomenteAnoMes is passed through. The decimals and the bounds are sent as 0 and are not used
    ' by the date branch.
    FormataColuna(SpreadTipoColuna.Data, Sheet, Coluna, Largura, HeaderTxt, NomePropriedade, Nothing, Nothing, 0, AlinhamentoH, 0, 0, SomenteLeitura, SomenteAnoMes)
  End Sub

  '---------------------------------------------------------------------------------
  Public Shared Sub FormataColunaTexto(ByRef Sheet As FarPoint.Web.Spread.SheetView, _
                                       ByVal Coluna As Integer, _
                                       ByVal Largura As Integer, _
                                       ByVal HeaderTxt As String, _
                                       ByVal NomePropriedade As String, _
                                       ByVal AlinhamentoH As System.Web.UI.WebControls.HorizontalAlign, _
                                       ByVal SomenteLeitura As Boolean)
    ' The text branch reads none of Itens, Valores, the decimals or the bounds, so Nothing and 0
    ' stand in for them.
    FormataColuna(SpreadTipoColuna.TextBox, Sheet, Coluna, Largura, HeaderTxt, NomePropriedade, Nothing, Nothing, 0, AlinhamentoH, 0, 0, SomenteLeitura)
  End Sub
  ' Combo
  Public Shared Sub FormataColunaCombo(ByRef Sheet As FarPoint.Web.Spread.SheetView, _
                                            ByVal Coluna As Integer, _
                                            ByVal Largura As Integer, _
                                            ByVal HeaderTxt As String, _
                                            ByVal NomePropriedade As String, _
                                            ByVal Itens() As String, _
                                            ByVal Valores() As String, _
                                            ByVal AlinhamentoH As System.Web.UI.WebControls.HorizontalAlign, _
                                            ByVal SomenteLeitura As Boolean)
    ' Itens and Valores are forwarded in their given order. Each shown item corresponds to the
    ' entry at the same position in Valores.
    FormataColuna(SpreadTipoColuna.ComboBox, Sheet, Coluna, Largura, HeaderTxt, NomePropriedade, Itens, Valores, 0, AlinhamentoH, 0, 0, SomenteLeitura)
  End Sub
  ''' <summary>
  ''' Builds the cell type for tipo and binds column Coluna to field NomePropriedade, without
  ''' writing any data. Coluna -1 appends a new column. The bounds and decimals apply only to Numero,
  ''' and Itens and Valores only to ComboBox, whose cells keep the entry of Valores, not the text shown.
  ''' </summary>
  Public Shared Sub FormataColuna(ByVal tipo As SpreadTipoColuna, _
                                  ByRef Sheet As FarPoint.Web.Spread.SheetView, _
                                  ByVal Coluna As Integer, _
                                  ByVal Largura As Integer, _
                                  ByVal HeaderTxt As String, _
                                  ByVal NomePropriedade As String, _
                                  ByVal Itens() As String, _
                                  ByRef Valores() As String, _
                                  ByVal CasasDecimais As Integer, _
                                  ByVal AlinhamentoH As System.Web.UI.WebControls.HorizontalAlign, _
                                  ByVal ValorMaximo As Double, _
                                  ByVal ValorMinimo As Double, _
                                  ByVal SomenteLeitura As Boolean, _
                                  Optional ByVal SomenteAnoMes As Boolean = False)

    ' Only -1 triggers an append. Any other value is used directly as an existing column index.
    If Coluna = -1 Then
      Coluna = Sheet.ColumnCount
      Sheet.ColumnCount = Coluna + 1
    End If

    Select Case tipo
      Case SpreadTipoColuna.ComboBox
        Dim TipoColuna As New FarPoint.Web.Spread.ComboBoxCellType
        TipoColuna.Items = Itens
        TipoColuna.Values = Valores
        TipoColuna.UseValue = True
        Sheet.Columns(Coluna).CellType = TipoColuna
      ' A plain text cell with no format, range or list applied.
      Case SpreadTipoColuna.TextBox
        Dim TipoColuna As New FarPoint.Web.Spread.TextCellType
        Sheet.Columns(Coluna).CellType = TipoColuna
      Case SpreadTipoColuna.Numero
        Dim TipoColuna As New FarPoint.Web.Spread.DoubleCellType
        ' A new NumberFormatInfo starts with invariant-culture symbols, where the decimal
        ' separator is a point. Only the number of decimal digits is changed from CasasDecimais.
        Dim NumFormat As New System.Globalization.NumberFormatInfo()
        NumFormat.NumberDecimalDigits = CasasDecimais
        TipoColuna.NumberFormat = NumFormat
        ' A maximum of 0 means no maximum was given. For example, ValorMaximo 0 gives 99999999,
        ' while ValorMaximo 500 gives 500.
        If ValorMaximo = 0 Then
          TipoColuna.MaximumValue = 99999999
        Else
          TipoColuna.MaximumValue = ValorMaximo
        End If
        ' In the same way, a minimum of 0 means none was given and -999999999 is used. A negative
        ' minimum such as -10 is applied as passed.
        If ValorMinimo = 0 Then
          TipoColuna.MinimumValue = -999999999
        Else
          TipoColuna.MinimumValue = ValorMinimo
        End If
        Sheet.Columns(Coluna).CellType = TipoColuna
      Case SpreadTipoColuna.Data
        Dim TipoColuna As New FarPoint.Web.Spread.DateTimeCellType
        ' A new DateTimeFormatInfo starts from the invariant culture. Both the short and the long
        ' patterns are set to day/month/year, so dates display the same way whichever pattern the
        ' cell uses: day and month with two digits and the year with four.
        Dim DataFormat As New System.Globalization.DateTimeFormatInfo()
        DataFormat.ShortDatePattern = "dd/MM/yyyy"
        DataFormat.LongDatePattern = "dd/MM/yyyy"
        If SomenteAnoMes Then

        End If
        TipoColuna.DateTimeFormat = DataFormat
        Sheet.Columns(Coluna).CellType = TipoColuna
    End Select

    ' These settings run for every type after the Select Case. DataField ties the column to the
    ' data source field named NomePropriedade when the sheet is bound.
    Sheet.Columns(Coluna).DataField = NomePropriedade
    Sheet.Columns(Coluna).Label = HeaderTxt
    ' Largura here replaces the default width of 66 set in FormataSpreadWebJallazaGeral.
    Sheet.Columns(Coluna).Width = Largura
    ' Locked is set from SomenteLeitura, so passing True marks the column's cells as locked
    ' against editing.
    Sheet.Columns(Coluna).Locked = SomenteLeitura

    ' Difere atribuição - Para não ferir o código
    ' acima onde já atribui Largura.
    Sheet.Columns(Coluna).HorizontalAlign = AlinhamentoH

  End Sub


End Class
