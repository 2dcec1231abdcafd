' Shows flow and water-quality results for a sequence of river links, first in a spreadsheet and
' on request as a line chart built from that sheet. The constructor counts the quality parameters
' enabled in Tk_G into NumParams, builds the sheet columns, and loads per-class limits into
' ConcClasse. It then writes a start row and an end row for each link in Ordem order, with
' cumulative distance, flow and concentrations, and shades any cell that breaks its class limit.
' The row filter buttons later find violations by that shade. The chart reads everything,
' including the distance axis, back from the sheet cells.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports Steema.TeeChart
Imports Steema.TeeChart.Styles
Imports SyteRel.Comum

Public Class frmResulRio
    ''' <summary>
    ''' Count of parameter columns: one for each enabled parameter, four for nitrogen (nitrogen,
    ''' ammonia, nitrite, nitrate), plus one for temperature. It must be set before
    ''' MontaFpSpreadResul, which sizes the sheet from it.
    ''' </summary>
    Dim NumParams As Integer
    Public Sub New()

        'Chamada para o método exigido pelo Windows Form Designer.
        InitializeComponent()

        Dim CnxDB As OleDb.OleDbConnection = Nothing
        Try
            With Tk_G
                ' The order of these checks must match the order in MontaFpSpreadResul and in the
                ' ConcClasse fills below, because limit index k belongs to sheet column 3 + k.
                ' Example: only Coli and OD enabled gives NumParams 3, with columns 4, 5 and 6
                ' holding Coliformes, OD and Temperatura.
                If .Qual_CalcColi = True Then NumParams = NumParams + 1
                If .Qual_CalcFosf = True Then NumParams = NumParams + 1
                If .Qual_CalcDBO = True Then NumParams = NumParams + 1
                If .Qual_CalcOD = True Then NumParams = NumParams + 1
                If .Qual_CalcTDS = True Then NumParams = NumParams + 1
                If .Qual_CalcAlgas = True Then NumParams = NumParams + 1
                If .Qual_CalcNitro = True Then NumParams = NumParams + 4
            End With
            ' Temperature is always counted, whatever flags are set.
            NumParams = NumParams + 1

            ' Runs after NumParams is final, and before the result loop, which reads back the
            ' header texts written here.
            MontaFpSpreadResul()

            ' The first index is the class number (0 to 4) and the second is the parameter
            ' position 1..NumParams; index 0 of the second dimension stays unused. A Classe above
            ' 4 in Qual_Classes would raise an index error that the Catch reports.
            Dim ConcClasse(4, NumParams) As Single
            Dim Param As Integer
            With Tk_G
                Param = 0
                ' Row 0 is first filled from Tk_G and is overwritten if Qual_Classes returns a row
                ' with Classe 0.
                If .Qual_CalcColi = True Then Param = Param + 1 : ConcClasse(0, Param) = .Qual_ConcColi
                If .Qual_CalcFosf = True Then Param = Param + 1 : ConcClasse(0, Param) = .Qual_ConcFosf
                If .Qual_CalcDBO = True Then Param = Param + 1 : ConcClasse(0, Param) = .Qual_ConcDBO
                If .Qual_CalcOD = True Then Param = Param + 1 : ConcClasse(0, Param) = .Qual_ConcOD
                If .Qual_CalcTDS = True Then Param = Param + 1 : ConcClasse(0, Param) = .Qual_ConcTDS
                If .Qual_CalcAlgas = True Then Param = Param + 1 : ConcClasse(0, Param) = .Qual_ConcAlgas
                If .Qual_CalcNitro = True Then
                    Param = Param + 1 : ConcClasse(0, Param) = .Qual_ConcNitro
                    Param = Param + 1 : ConcClasse(0, Param) = .Qual_ConcAmonia
                    Param = Param + 1 : ConcClasse(0, Param) = .Qual_ConcNitri
                    Param = Param + 1 : ConcClasse(0, Param) = .Qual_ConcNitra
                End If

                ' Temperature gets a slot so that limit positions stay aligned with columns; the
                ' comparisons below never test it.
                Param = Param + 1 : ConcClasse(0, Param) = .Qual_ConcTemp

            End With

            CnxDB = New OleDb.OleDbConnection(CnxString)
            CnxDB.Open()
            Dim sSQL As String

            ' Reader ordinals 1 to 10 follow the same parameter order as the header list and
            ' ParamY codes 1 to 10.
            sSQL = "SELECT Classe, ConcColi, ConcFosf, ConcDBO, ConcOD, ConcTDS, ConcAlgas, ConcNitro, ConcAmonia, ConcNitri, ConcNitra " & _
                    "FROM Qual_Classes ORDER BY Classe"

            Dim odbSQL As New OleDb.OleDbCommand
            odbSQL.CommandText = sSQL
            odbSQL.Connection = CnxDB
            Dim rReader As OleDb.OleDbDataReader = odbSQL.ExecuteReader

            With rReader
                While .Read()
                    Param = 0
                    ' Each table row fills the ConcClasse row named by its Classe, advancing Param
                    ' in the same order as the columns. Temperature is not read from the table, so
                    ' only row 0 ever holds a temperature value.
                    If Tk_G.Qual_CalcColi = True Then Param = Param + 1 : ConcClasse(CInt(.GetValue(0)), Param) = CSng(.GetValue(1))
                    If Tk_G.Qual_CalcFosf = True Then Param = Param + 1 : ConcClasse(CInt(.GetValue(0)), Param) = CSng(.GetValue(2))
                    If Tk_G.Qual_CalcDBO = True Then Param = Param + 1 : ConcClasse(CInt(.GetValue(0)), Param) = CSng(.GetValue(3))
                    If Tk_G.Qual_CalcOD = True Then Param = Param + 1 : ConcClasse(CInt(.GetValue(0)), Param) = CSng(.GetValue(4))
                    If Tk_G.Qual_CalcTDS = True Then Param = Param + 1 : ConcClasse(CInt(.GetValue(0)), Param) = CSng(.GetValue(5))
                    If Tk_G.Qual_CalcAlgas = True Then Param = Param + 1 : ConcClasse(CInt(.GetValue(0)), Param) = CSng(.GetValue(6))
                    If Tk_G.Qual_CalcNitro = True Then
                        Param = Param + 1 : ConcClasse(CInt(.GetValue(0)), Param) = CSng(.GetValue(7))
                        Param = Param + 1 : ConcClasse(CInt(.GetValue(0)), Param) = CSng(.GetValue(8))
                        Param = Param + 1 : ConcClasse(CInt(.GetValue(0)), Param) = CSng(.GetValue(9))
                        Param = Param + 1 : ConcClasse(CInt(.GetValue(0)), Param) = CSng(.GetValue(10))
                    End If
                End While

                ' The reader is closed before the next command runs on this connection.
                .Close()
            End With
            odbSQL.Dispose()


            Dim i As Integer
            Dim YY As Integer
            Dim Y As Integer
            Dim rReader2 As OleDb.OleDbDataReader
            Dim Classstr As String
            Dim ClassYY As Integer
            Dim ParamStr As String
            Dim ParamY As Integer

            ' i is the display position. The inner loop finds the link whose Ordem equals i, so
            ' links appear in Ordem order, not array order.
            For i = 1 To TotLnkResulRio

                For YY = 1 To TotLnkResulRio
                    If LnkResulRio(YY).Ordem = i Then Exit For
                Next YY

                ' Link i takes rows 2i-2 (start) and 2i-1 (end); for example i = 3 uses rows 4 and
                ' 5.
                FpSpreadResul.Sheets(0).Cells(2 * i - 2, 0).Value = LnkResulRio(YY).Nome & " ini"
                FpSpreadResul.Sheets(0).Cells(2 * i - 1, 0).Value = LnkResulRio(YY).Nome & " fim"

                ' Class 0 is labelled Especial. The end row copies the start row label, and that
                ' label is parsed back into a class number further down.
                If LnkResulRio(YY).Qual_Classe = 0 Then
                    FpSpreadResul.Sheets(0).Cells(2 * i - 2, 1).Value = "Especial"
                    FpSpreadResul.Sheets(0).Cells(2 * i - 1, 1).Value = FpSpreadResul.Sheets(0).Cells(2 * i - 2, 1).Value
                Else
                    FpSpreadResul.Sheets(0).Cells(2 * i - 2, 1).Value = "Classe " & LnkResulRio(YY).Qual_Classe
                    FpSpreadResul.Sheets(0).Cells(2 * i - 1, 1).Value = FpSpreadResul.Sheets(0).Cells(2 * i - 2, 1).Value
                End If

                ' Distances accumulate along the sequence: each start row repeats the previous
                ' link's end distance, and its end row adds ComprCalc. Example: ComprCalc 12 then
                ' 8 gives 0, 12, 12, 20.
                If i = 1 Then
                    FpSpreadResul.Sheets(0).Cells(2 * i - 2, 2).Value = 0
                    FpSpreadResul.Sheets(0).Cells(2 * i - 1, 2).Value = LnkResulRio(YY).ComprCalc
                Else
                    FpSpreadResul.Sheets(0).Cells(2 * i - 2, 2).Value = FpSpreadResul.Sheets(0).Cells(2 * i - 3, 2).Value
                    FpSpreadResul.Sheets(0).Cells(2 * i - 1, 2).Value = CSng(FpSpreadResul.Sheets(0).Cells(2 * i - 2, 2).Value) + LnkResulRio(YY).ComprCalc
                End If

                ' The start row gets VazOtima and the end row gets VazOtima + Qref. With no
                ' matching row, both flow cells stay empty and the chart skips them.
                sSQL = "SELECT VazOtima, VazOtima + Qref FROM Aloca_ResulLnk WHERE Lnk = " & LnkResulRio(YY).UID
                odbSQL.CommandText = sSQL
                odbSQL.Connection = CnxDB
                rReader2 = odbSQL.ExecuteReader

                With rReader2
                    If .Read Then
                        FpSpreadResul.Sheets(0).Cells(2 * i - 2, 3).Value = .GetValue(0)
                        FpSpreadResul.Sheets(0).Cells(2 * i - 1, 3).Value = .GetValue(1)
                    End If
                    .Close()
                End With
                odbSQL.Dispose()

                ' Each parameter returns an Ini/Fim pair, so ParamY n sits at ordinals 2n-2 and
                ' 2n-1. Example: DBO, ParamY 3, reads ordinals 4 and 5.
                sSQL = "SELECT ConcColiIni, ConcColiFim, ConcFosfIni, ConcFosfFim, ConcDBOIni, ConcDBOFim, ConcODIni, ConcODFim, ConcTDSIni, ConcTDSFim, " & _
                                  "ConcAlgasIni, ConcAlgasFim, ConcNitroIni, ConcNitroFim, ConcAmoniaIni, ConcAmoniaFim, ConcNitriIni, ConcNitriFim, " & _
                                  "ConcNitraIni, ConcNitraFim, ConcTempIni, ConcTempFim " & _
                                  "FROM Qual_ResulLnk WHERE NumLnk = " & LnkResulRio(YY).UID
                odbSQL.CommandText = sSQL
                odbSQL.Connection = CnxDB
                rReader2 = odbSQL.ExecuteReader

                With rReader2
                    If .Read Then

                        ' The class is recovered from the label text written above, so the label
                        ' format and this mapping must change together.
                        Classstr = CStr(FpSpreadResul.Sheets(0).Cells(2 * i - 2, 1).Value)

                        If Classstr = "Especial" Then
                            ClassYY = 0
                        ElseIf Classstr = "Classe 1" Then
                            ClassYY = 1
                        ElseIf Classstr = "Classe 2" Then
                            ClassYY = 2
                        ElseIf Classstr = "Classe 3" Then
                            ClassYY = 3
                        ElseIf Classstr = "Classe 4" Then
                            ClassYY = 4
                        End If

                        ' YY is reused here as the parameter position; the link index is no longer
                        ' needed for this i.
                        For YY = 1 To NumParams

                            Y = 3 + YY

                            ' Header text is mapped back to a fixed ParamY code. These strings
                            ' must match MontaFpSpreadResul exactly, otherwise ParamY keeps its
                            ' previous value and the wrong ordinals are read.
                            ParamStr = FpSpreadResul.Sheets(0).ColumnHeader.Cells(0, Y).Text

                            If ParamStr = "Coliformes (N/100ml)" Then
                                ParamY = 1
                            ElseIf ParamStr = "Fósforo (mg/l)" Then
                                ParamY = 2
                            ElseIf ParamStr = "DBO (mg/l)" Then
                                ParamY = 3
                            ElseIf ParamStr = "OD (mg/l)" Then
                                ParamY = 4
                            ElseIf ParamStr = "TDS (mg/l)" Then
                                ParamY = 5
                            ElseIf ParamStr = "Algas (mg/l)" Then
                                ParamY = 6
                            ElseIf ParamStr = "Nitrogênio (mg/l)" Then
                                ParamY = 7
                            ElseIf ParamStr = "Amônia (mg/l)" Then
                                ParamY = 8
                            ElseIf ParamStr = "Nitrito (mg/l)" Then
                                ParamY = 9
                            ElseIf ParamStr = "Nitrato (mg/l)" Then
                                ParamY = 10
                            ElseIf ParamStr = "Temperatura (°C)" Then
                                ParamY = 11
                            End If

                            FpSpreadResul.Sheets(0).Cells(2 * i - 2, Y).Value = .GetValue(2 * ParamY - 2)
                            FpSpreadResul.Sheets(0).Cells(2 * i - 1, Y).Value = .GetValue(2 * ParamY - 1)

                            ' Temperature (11) is never checked, and a limit of 0 or less means
                            ' the parameter has no limit for that class. OD is treated as a
                            ' minimum and flagged when below, while all others are maxima flagged
                            ' when above. Example: an OD limit of 5 with a value of 4.2 shades the
                            ' cell.
                            If ParamY < 11 Then
                                If ConcClasse(ClassYY, YY) > 0 Then
                                    If ParamY <> 4 Then ' OD
                                        If CSng(FpSpreadResul.Sheets(0).Cells(2 * i - 2, Y).Value) > ConcClasse(ClassYY, YY) Then
                                            ' RBtn_Click detects violations by this exact colour,
                                            ' so any change must be made in both places.
                                            FpSpreadResul.Sheets(0).Cells(2 * i - 2, Y).BackColor = Color.FromArgb(255, 204, 204)
                                        End If
                                        If CSng(FpSpreadResul.Sheets(0).Cells(2 * i - 1, Y).Value) > ConcClasse(ClassYY, YY) Then
                                            FpSpreadResul.Sheets(0).Cells(2 * i - 1, Y).BackColor = Color.FromArgb(255, 204, 204)
                                        End If
                                    Else
                                        If CSng(FpSpreadResul.Sheets(0).Cells(2 * i - 2, Y).Value) < ConcClasse(ClassYY, YY) Then
                                            FpSpreadResul.Sheets(0).Cells(2 * i - 2, Y).BackColor = Color.FromArgb(255, 204, 204)
                                        End If
                                        If CSng(FpSpreadResul.Sheets(0).Cells(2 * i - 1, Y).Value) < ConcClasse(ClassYY, YY) Then
                                            FpSpreadResul.Sheets(0).Cells(2 * i - 1, Y).BackColor = Color.FromArgb(255, 204, 204)
                                        End If
                                    End If
                                End If
                            End If
                        Next YY
                    End If

                    .Close()
                End With
                odbSQL.Dispose()

            Next i

            CnxDB.Close()

            ' Widths are fitted to the content after filling, replacing the fixed 200 set in
            ' MontaFpSpreadResul.
            For i = 0 To FpSpreadResul.Sheets(0).ColumnCount - 1
                FpSpreadResul.Sheets(0).Columns(i).Width = FpSpreadResul.Sheets(0).Columns(i).GetPreferredWidth + 4
            Next i

            ' The sheet and the chart share the same bounds, and the buttons switch between them
            ' by visibility.
            With FpSpreadResul
                .Height = 360
                .Location = New System.Drawing.Point(8, 8)
                .Width = 620
            End With

            With tchResul
                .Height = 360
                .Location = New System.Drawing.Point(8, 8)
                .Width = 620
            End With

            ' The form opens in sheet view with every row shown.
            BtnPlan.Enabled = False
            BtnGraf.Enabled = True
            tchResul.Visible = False
            FpSpreadResul.Visible = True
            RBtnAll.Checked = True

        Catch ex As Exception
            ' The message names this routine. The connection is disposed here only when an
            ' exception occurs, so a partly filled sheet can still be shown.
            MessageBox.Show("Erro na Rotina frmResulRio.Sub New." & vbNewLine & ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            If CnxDB IsNot Nothing Then CnxDB.Dispose()
        End Try

    End Sub

#Region "Eventos"

    ''' <summary>
    ''' Rebuilds the chart from the current sheet on each click. It plots every row, including rows
    ''' hidden by the filter, which is why the filter buttons are disabled while the chart is shown.
    ''' </summary>
    Private Sub BtnGraf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnGraf.Click

        MontaGrafResul()

        BtnPlan.Enabled = True
        BtnGraf.Enabled = False

        tchResul.Visible = True
        RBtnAll.Enabled = False
        RBtnCom.Enabled = False
        RBtnSem.Enabled = False

        ' Processes pending messages so the chart is shown before the sheet is hidden.
        Application.DoEvents()

        FpSpreadResul.Visible = False

        With tchResul
            ' Ticks fall every tenth of each axis maximum; for example, a maximum of 25 gives an
            ' increment of 2.5.
            .Axes.Left.Increment = .Axes.Left.Maximum / 10
            .Axes.Right.Increment = .Axes.Right.Maximum / 10
            .Refresh()
        End With

        tchResul.Focus()
    End Sub

    ''' <summary>
    ''' Returns to sheet view and re-enables the row filter; the row visibility set earlier is kept.
    ''' </summary>
    Private Sub BtnPlan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPlan.Click
        BtnPlan.Enabled = False
        BtnGraf.Enabled = True

        tchResul.Visible = False
        RBtnAll.Enabled = True
        RBtnCom.Enabled = True
        RBtnSem.Enabled = True
        FpSpreadResul.Visible = True

        FpSpreadResul.Focus()
    End Sub

    Private Sub BtnSair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSair.Click
        Me.Close()

    End Sub

#End Region

#Region "Sub Rotinas"

    ''' <summary>
    ''' Writes the parameter headers in the same order used for NumParams and ConcClasse;
    ''' ParamStr(0) stays unused. Columns 0 to 3 are fixed (name, class, distance, flow), and
    ''' parameters start at column 4.
    ''' </summary>
    Private Sub MontaFpSpreadResul()

        Dim iRow As Integer
        Dim ParamStr(NumParams) As String

        With Tk_G
            iRow = 0
            If .Qual_CalcColi = True Then iRow = iRow + 1 : ParamStr(iRow) = "Coliformes (N/100ml)"
            If .Qual_CalcFosf = True Then iRow = iRow + 1 : ParamStr(iRow) = "Fósforo (mg/l)"
            If .Qual_CalcDBO = True Then iRow = iRow + 1 : ParamStr(iRow) = "DBO (mg/l)"
            If .Qual_CalcOD = True Then iRow = iRow + 1 : ParamStr(iRow) = "OD (mg/l)"
            If .Qual_CalcTDS = True Then iRow = iRow + 1 : ParamStr(iRow) = "TDS (mg/l)"
            If .Qual_CalcAlgas = True Then iRow = iRow + 1 : ParamStr(iRow) = "Algas (mg/l)"
            If .Qual_CalcNitro = True Then
                iRow = iRow + 1 : ParamStr(iRow) = "Nitrogênio (mg/l)"
                iRow = iRow + 1 : ParamStr(iRow) = "Amônia (mg/l)"
                iRow = iRow + 1 : ParamStr(iRow) = "Nitrito (mg/l)"
                iRow = iRow + 1 : ParamStr(iRow) = "Nitrato (mg/l)"
            End If
        End With
        iRow = iRow + 1 : ParamStr(iRow) = "Temperatura (°C)"

        With FpSpreadResul.Sheets(0)

            ' começa a inserir linhas e a setup a formatação
            ' inicial do fpSpread
            .ColumnCount = 4 + NumParams
            ' Two rows per link, one for the start and one for the end.
            .RowCount = TotLnkResulRio * 2

            ' zera valores da planilha
            .ClearRange(0, 0, .RowCount, .ColumnCount, True)

            ' coloca planilha em modo somente leitura
            .Cells(0, 0, .RowCount - 1, .ColumnCount - 1).Locked = True

            ' não aparece o cabeçalho de linhas
            .RowHeader.Visible = False
            ' primeiras x colunas congeladas na rolagem
            .FrozenColumnCount = 4

            .ColumnHeader.Cells(0, 0).Text = "Nome"
            .ColumnHeader.Cells(0, 1).Text = "Classificação"
            .ColumnHeader.Cells(0, 2).Text = "Distância (km)"
            .ColumnHeader.Cells(0, 3).Text = "Vazão no rio (m³/s)"
            Dim iCol As Integer = 3
            For iRow = 1 To NumParams
                iCol += 1
                .ColumnHeader.Cells(0, iCol).Text = ParamStr(iRow)
            Next iRow

            ' Name and class use the text cell type, and distance, flow and all parameters use the
            ' numeric type.
            .Cells(0, 0, .RowCount - 1, 1).CellType = CellTxtGeral01

            For iCol = 2 To .ColumnCount - 1
                .Columns(iCol).Width = 200
                .Cells(0, iCol, .RowCount - 1, iCol).CellType = CellNum01
            Next iCol

        End With

    End Sub

    ''' <summary>
    ''' Creates one line series for each sheet column from 3 (flow) onward. Distance from column 2
    ''' is the x value and the cell value is y. Flow uses the left axis and all concentrations share
    ''' the right axis, with both axes starting at 0.
    ''' </summary>
    Private Sub MontaGrafResul()
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer

        Dim oLine As Line

        With tchResul

            .Series.Clear()

            .Aspect.View3D = False
            .Legend.Visible = True
            .Legend.LegendStyle = LegendStyles.Series
            .Header.Visible = False

            With .Axes.Bottom
                .Title.Angle = 0
                .Title.Caption = FpSpreadResul.Sheets(0).ColumnHeader.Cells(0, 2).Text
                .Labels.ValueFormat = "0"
            End With

            With .Axes.Left
                .AutomaticMinimum = False
                .Minimum = 0
                .AutomaticMaximum = True
                .Title.Angle = 90
                .Title.Caption = "Vazão"
                .Labels.ValueFormat = "0.000"
            End With
            With .Axes.Right
                .AutomaticMinimum = False
                .Minimum = 0
                .AutomaticMaximum = True
                .Title.Angle = 90
                .Title.Caption = "Concentração"
                .Labels.ValueFormat = "0.000"
            End With
            i = 3
            For j = i To FpSpreadResul.Sheets(0).ColumnCount - 1

                oLine = New Line
                .Series.Add(oLine)

                With oLine

                    .Marks.Visible = False
                    With .Pointer
                        .HorizSize = 3
                        .VertSize = 3
                        .Style = Steema.TeeChart.Styles.PointerStyles.Circle
                        .Pen.Color = .Color
                        .Visible = True
                    End With
                    With .LinePen
                        .Width = 1
                        .Color = .Color
                    End With

                    ' Only the first plotted column, flow, goes on the left axis.
                    If j = i Then
                        .VertAxis = Steema.TeeChart.Styles.VerticalAxis.Left
                    Else
                        .VertAxis = Steema.TeeChart.Styles.VerticalAxis.Right
                    End If
                    .Title = FpSpreadResul.Sheets(0).ColumnHeader.Cells(0, j).Text
                    .ShowInLegend = True
                    For k = 0 To FpSpreadResul.Sheets(0).RowCount - 1
                        ' Blank cells add no point, so a link without results leaves that series
                        ' with fewer points rather than zeros.
                        If FpSpreadResul.Sheets(0).Cells(k, j).Text <> "" Then .Add(CDbl(FpSpreadResul.Sheets(0).Cells(k, 2).Text), CDbl(FpSpreadResul.Sheets(0).Cells(k, j).Text), .Color)
                    Next k

                End With
            Next j
        End With

    End Sub

    ''' <summary>
    ''' Shared handler for the three filter buttons. All shows every row, Com shows only rows with
    ''' at least one shaded cell, and Sem shows only rows with none. A row counts as violating if
    ''' any of its cells has the exact shade set in the constructor.
    ''' </summary>
    Private Sub RBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBtnAll.Click, RBtnCom.Click, RBtnSem.Click
        With FpSpreadResul.Sheets(0)
            Dim rowsYY As FarPoint.Win.Spread.Row
            Dim RowTem As Boolean

            For Y As Integer = 0 To .RowCount - 1
                rowsYY = .Rows(Y)

                If RBtnAll.Checked = True Then
                    rowsYY.Visible = True
                Else
                    RowTem = False
                    For X As Integer = 0 To .ColumnCount - 1
                        If .Cells(Y, X).BackColor = Color.FromArgb(255, 204, 204) Then
                            RowTem = True
                            Exit For
                        End If
                    Next X
                    If RowTem Then
                        rowsYY.Visible = RBtnCom.Checked
                    Else
                        rowsYY.Visible = RBtnSem.Checked
                    End If
                End If
            Next Y
        End With
        FpSpreadResul.Focus()
    End Sub

    ''' <summary>
    ''' Double-clicking the chart opens the TeeChart editor so the user can change its appearance at
    ''' run time.
    ''' </summary>
    Private Sub Tch_DoubleClick(ByVal sender As Object, _
        ByVal e As System.EventArgs) Handles tchResul.DoubleClick

        tchResul.ShowEditor()

    End Sub

#End Region

End Class
