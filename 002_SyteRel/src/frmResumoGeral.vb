''' <summary>
''' Builds a read-only summary of water allocation results when the form loads. fncAlocaNew walks
''' four result tables (demands, links, reservoirs and passing nodes) and fills one local grid for
''' each. For every table, MontaFpSpreadResul first sizes and formats the grid from a row count, and
''' then a join query fills the rows. The demand and link grids are then reduced to eight totals in
''' FpSpreadResulResum. All queries share one OleDb connection and one command object. Sizing must
''' come before filling, because rows are written by index into the sheet.
''' </summary>
Public Class frmResumoGeral
    Private NumParams As Integer

    Private Sub BtnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Loads the four result tables into scratch grids, then derives the summary counts and flows
    ''' from them. Only FpSpreadResulResum, a control on the form, receives the final figures.
    ''' </summary>
    Private Sub fncAlocaNew()
        Dim ConnectionAloca As OleDb.OleDbConnection
        Dim CommandAloca As OleDb.OleDbCommand
        Dim RecordAloca As OleDb.OleDbDataReader
        ' One grid per result table, indexed later through QualSpread. Each needs a sheet at index
        ' 0 before MontaFpSpreadResul sets its columns and rows.
        Dim SpreadDem As New FarPoint.Win.Spread.FpSpread
        Dim SpreadLnk As New FarPoint.Win.Spread.FpSpread
        Dim SpreadRes As New FarPoint.Win.Spread.FpSpread
        Dim SpreadPas As New FarPoint.Win.Spread.FpSpread
        SpreadDem.Sheets.Add(New FarPoint.Win.Spread.SheetView())
        SpreadLnk.Sheets.Add(New FarPoint.Win.Spread.SheetView())
        SpreadRes.Sheets.Add(New FarPoint.Win.Spread.SheetView())
        SpreadPas.Sheets.Add(New FarPoint.Win.Spread.SheetView())
        CommandAloca = New OleDb.OleDbCommand
        Dim TabelaBD(4) As String
        Dim SQLTXT, StrRotinas As String
        Dim TotalPonto, Linha, Colunas, I As Integer
        Dim Deficit70, Deficit20, Deficit50 As Integer
        Dim ValReq01, ValDef01, SomaDef01, SomaReq01 As Single
        Dim TotalFalta As Integer

        Try
            Dim QualSpread As FarPoint.Win.Spread.FpSpread = Nothing
            Dim SheetBandas As FarPoint.Win.Spread.SheetView = Nothing

            TabelaBD(1) = "Aloca_ResulDem"
            TabelaBD(2) = "Aloca_ResulLnk"
            TabelaBD(3) = "Aloca_ResulRes"
            TabelaBD(4) = "Aloca_ResulPas"

            ConnectionAloca = New OleDb.OleDbConnection(SyteRel.Comum.Comum_MdVariaveis.CnxString)
            ConnectionAloca.Open()

            For I = 1 To 4
                Select Case I
                    Case 1
                        QualSpread = SpreadDem
                    Case 2
                        QualSpread = SpreadLnk
                    Case 3
                        QualSpread = SpreadRes
                    Case 4
                        QualSpread = SpreadPas
                End Select
                'Fazer o count
                CommandAloca.CommandText = "SELECT COUNT (*) FROM " & TabelaBD(I)
                ' The row count sizes the sheet before any data is written. For example, 12 rows
                ' in Aloca_ResulDem give a 12-row demand sheet.
                CommandAloca.Connection = ConnectionAloca
                RecordAloca = CommandAloca.ExecuteReader()

                StrRotinas = ""
                With RecordAloca
                    If .Read Then
                        ' This sets ColumnCount and RowCount for layout I. The fill loop below
                        ' assumes the join returns no more rows than this count.
                        MontaFpSpreadResul(QualSpread, I, .GetInt32(0))
                        SheetBandas = QualSpread.Sheets(0)
                        ' StrRotinas first acts as a flag. "OK" is set only when the table has
                        ' rows, so an empty table skips both the fill query and the column
                        ' autosize. Below, the variable is reused to hold the SQL text.
                        If SheetBandas.RowCount > 0 Then StrRotinas = "OK"
                        QualSpread.Enabled = True
                        SheetBandas = Nothing
                    End If
                End With
                RecordAloca.Close()
                RecordAloca = Nothing
                CommandAloca.Dispose()
                'Faz os intervalos
                If StrRotinas = "OK" Then
                    Select Case I
                        Case 1
                            ' Reader columns 0 to 9 are not copied in order. VazAflu (5) goes to
                            ' sheet column 4 and Lanc (4) to column 6. TransfPara (6) goes to
                            ' column 7, PtoLanc (7) to column 8, VazEflu (8) to column 9 and
                            ' Deficit (9) to column 10.
                            StrRotinas = "SELECT Tk_Dem_FEA.Nome, Aloca_ResulDem.Demanda, Tk_Dem_FEA.DemPrior," & _
                                " Aloca_ResulDem.VazNat, Tk_Dem_FEA.Lanc," & _
                                " Aloca_ResulDem.VazAflu, Aloca_ResulDem.TransfPara, Tk_Dem_FEA.PtoLanc," & _
                                " Aloca_ResulDem.VazEflu, Aloca_ResulDem.Deficit" & _
                                " FROM Tk_Dem_FEA INNER JOIN Aloca_ResulDem ON Tk_Dem_FEA.NumPonto = Aloca_ResulDem.Dem ORDER BY Tk_Dem_FEA.Nome"
                            CommandAloca.CommandText = StrRotinas
                            CommandAloca.Connection = ConnectionAloca
                            RecordAloca = CommandAloca.ExecuteReader()
                            With RecordAloca
                                Linha = 0
                                While .Read
                                    QualSpread.Sheets(0).Cells(Linha, 0).Value = .GetValue(0)
                                    QualSpread.Sheets(0).Cells(Linha, 1).Value = .GetValue(1)
                                    QualSpread.Sheets(0).Cells(Linha, 2).Value = .GetValue(2)
                                    QualSpread.Sheets(0).Cells(Linha, 3).Value = .GetValue(3)
                                    QualSpread.Sheets(0).Cells(Linha, 4).Value = .GetValue(5)
                                    ' Total inflow is incremental plus upstream flow, read back
                                    ' from the cells just written. For example, 1.5 + 2.0 gives
                                    ' 3.5.
                                    QualSpread.Sheets(0).Cells(Linha, 5).Value = _
                                        CSng(QualSpread.Sheets(0).Cells(Linha, 3).Value) + _
                                        CSng(QualSpread.Sheets(0).Cells(Linha, 4).Value)
                                    QualSpread.Sheets(0).Cells(Linha, 6).Value = .GetValue(4)
                                    QualSpread.Sheets(0).Cells(Linha, 7).Value = .GetValue(6)
                                    ' When the desired release is zero there is no release point
                                    ' to name, so dashes are shown instead of the name that
                                    ' NumPontoToNome would give.
                                    If CSng(QualSpread.Sheets(0).Cells(Linha, 6).Value) = 0 Then
                                        QualSpread.Sheets(0).Cells(Linha, 8).Value = "-----"
                                    Else
                                        QualSpread.Sheets(0).Cells(Linha, 8).Value = SyteRel.Comum.Comum_MdRotinas.NumPontoToNome(CInt(.GetValue(7)))
                                    End If
                                    QualSpread.Sheets(0).Cells(Linha, 9).Value = .GetValue(8)
                                    ' A deficit of zero or less is shown as 0. A positive deficit
                                    ' is kept and shaded pink. For example, -0.3 shows as 0, while
                                    ' 0.8 shows as 0.8 in pink. The summary later depends on this
                                    ' column never going negative.
                                    If CSng(.GetValue(9)) <= 0 Then
                                        QualSpread.Sheets(0).Cells(Linha, 10).Value = 0
                                    Else
                                        QualSpread.Sheets(0).Cells(Linha, 10).Value = .GetValue(9)
                                        QualSpread.Sheets(0).Cells(Linha, 10).BackColor = Color.FromArgb(255, 204, 204)
                                    End If

                                    Linha = Linha + 1
                                End While
                                .Close()
                            End With
                            RecordAloca = Nothing
                            CommandAloca.Dispose()

                        Case 2
                            ' The link failure (Qrestr - VazOtima) and the downstream flow
                            ' (VazOtima + Qref) are computed in SQL, so the loop copies them
                            ' straight from the reader.
                            StrRotinas = "SELECT Tk_Link_FEA.Nome, Aloca_ResulLnk.VazOtima, Aloca_ResulLnk.Qrestr, " & _
                                "Aloca_ResulLnk.Qrestr - Aloca_ResulLnk.VazOtima," & _
                                " Aloca_ResulLnk.Qref, Aloca_ResulLnk.VazOtima + Aloca_ResulLnk.Qref" & _
                                " FROM Tk_Link_FEA INNER JOIN Aloca_ResulLnk ON Tk_Link_FEA.UID = Aloca_ResulLnk.Lnk ORDER BY Tk_Link_FEA.Nome"
                            CommandAloca.CommandText = StrRotinas
                            CommandAloca.Connection = ConnectionAloca
                            RecordAloca = CommandAloca.ExecuteReader()
                            With RecordAloca
                                Linha = 0
                                While .Read
                                    QualSpread.Sheets(0).Cells(Linha, 0).Value = .GetValue(0)
                                    QualSpread.Sheets(0).Cells(Linha, 1).Value = .GetValue(1)
                                    QualSpread.Sheets(0).Cells(Linha, 2).Value = .GetValue(2)
                                    ' Failure is clamped the same way as the demand deficit. With
                                    ' Qrestr 5 and VazOtima 3.2, 1.8 is shown pink. With Qrestr 3
                                    ' and VazOtima 4, the value -1 is shown as 0. The link count
                                    ' in the summary reads this column.
                                    If CSng(.GetValue(3)) <= 0 Then
                                        QualSpread.Sheets(0).Cells(Linha, 3).Value = 0
                                    Else
                                        QualSpread.Sheets(0).Cells(Linha, 3).Value = .GetValue(3)
                                        QualSpread.Sheets(0).Cells(Linha, 3).BackColor = Color.FromArgb(255, 204, 204)
                                    End If
                                    QualSpread.Sheets(0).Cells(Linha, 4).Value = .GetValue(4)
                                    QualSpread.Sheets(0).Cells(Linha, 5).Value = .GetValue(5)

                                    Linha = Linha + 1
                                End While
                                .Close()
                            End With
                            RecordAloca = Nothing
                            CommandAloca.Dispose()

                        Case 3
                            ' Total reservoir inflow, Qreg + VazAflu, comes from the query, and
                            ' the five reader columns map one to one onto the five sheet columns.
                            StrRotinas = "SELECT Tk_Res_FEA.Nome, Aloca_ResulRes.Qreg, Aloca_ResulRes.VazAflu, " & _
                                "Aloca_ResulRes.Qreg + Aloca_ResulRes.VazAflu," & _
                                " Aloca_ResulRes.VazEflu FROM Tk_Res_FEA INNER JOIN Aloca_ResulRes ON Tk_Res_FEA.NumPonto = Aloca_ResulRes.Res ORDER BY Tk_Res_FEA.Nome"
                            CommandAloca.CommandText = StrRotinas
                            CommandAloca.Connection = ConnectionAloca
                            RecordAloca = CommandAloca.ExecuteReader()
                            With RecordAloca
                                Linha = 0
                                While .Read
                                    QualSpread.Sheets(0).Cells(Linha, 0).Value = .GetValue(0)
                                    QualSpread.Sheets(0).Cells(Linha, 1).Value = .GetValue(1)
                                    QualSpread.Sheets(0).Cells(Linha, 2).Value = .GetValue(2)
                                    QualSpread.Sheets(0).Cells(Linha, 3).Value = .GetValue(3)
                                    QualSpread.Sheets(0).Cells(Linha, 4).Value = .GetValue(4)

                                    Linha = Linha + 1
                                End While
                                .Close()
                            End With
                            RecordAloca = Nothing
                            CommandAloca.Dispose()
                        Case 4
                            ' The total inflow column is VazNat + VazAflu + TransfDe - Lanc, so
                            ' the node's own release is already taken out of the total.
                            StrRotinas = "SELECT Tk_No_FEA.Nome, Aloca_ResulPas.VazNat, Aloca_ResulPas.VazAflu, " & _
                                "Aloca_ResulPas.TransfDe," & _
                                " Aloca_ResulPas.VazNat + Aloca_ResulPas.VazAflu + Aloca_ResulPas.TransfDe - Tk_No_FEA.Lanc," & _
                                " Aloca_ResulPas.VazEflu, Tk_No_FEA.Lanc" & _
                                " FROM Tk_No_FEA INNER JOIN Aloca_ResulPas ON Tk_No_FEA.NumPonto = Aloca_ResulPas.Pas ORDER BY Tk_No_FEA.Nome"
                            CommandAloca.CommandText = StrRotinas
                            CommandAloca.Connection = ConnectionAloca
                            RecordAloca = CommandAloca.ExecuteReader()
                            With RecordAloca
                                Linha = 0
                                While .Read
                                    QualSpread.Sheets(0).Cells(Linha, 0).Value = .GetValue(0)
                                    ' The incremental column shows VazNat minus Lanc, for example
                                    ' 4.0 - 1.0 = 3.0. This keeps column 4 equal to the sum of
                                    ' columns 1, 2 and 3.
                                    QualSpread.Sheets(0).Cells(Linha, 1).Value = _
                                        CSng(.GetValue(1)) - CSng(.GetValue(6))
                                    QualSpread.Sheets(0).Cells(Linha, 2).Value = .GetValue(2)
                                    QualSpread.Sheets(0).Cells(Linha, 3).Value = .GetValue(3)
                                    QualSpread.Sheets(0).Cells(Linha, 4).Value = .GetValue(4)
                                    ' Lanc and VazEflu are placed in the reverse of their reader
                                    ' order, matching the headers "Lançamento próprio" at column 5
                                    ' and "Vazão efluente" at column 6.
                                    QualSpread.Sheets(0).Cells(Linha, 5).Value = .GetValue(6)
                                    QualSpread.Sheets(0).Cells(Linha, 6).Value = .GetValue(5)

                                    Linha = Linha + 1
                                End While
                                .Close()
                            End With
                            RecordAloca = Nothing
                            CommandAloca.Dispose()
                    End Select
                    ' ajustar as colunas
                    For Colunas = 0 To QualSpread.Sheets(0).ColumnCount - 1
                        ' This replaces the fixed width of 200 set in MontaFpSpreadResul with the
                        ' content width plus a 4-pixel margin. It runs only for grids that were
                        ' filled.
                        QualSpread.Sheets(0).Columns(Colunas).Width = QualSpread.Sheets(0).Columns(Colunas).GetPreferredWidth + 4
                    Next
                End If
            Next
            ConnectionAloca.Close()

            ' The summary layout, code 5, has exactly eight rows, one for each label that
            ' MontaFpSpreadResul writes and each total written below.
            MontaFpSpreadResul(FpSpreadResulResum, 5, 8)

            With SpreadDem.Sheets(0)
                For Linha = 0 To .RowCount - 1
                    ' Only demands with a priority below 99 enter the deficit counts and flow
                    ' sums. Rows with priority 99 or higher are still counted in the total number
                    ' of demands.
                    If CInt(.Cells(Linha, 2).Value) < 99 Then
                        ValReq01 = CSng(.Cells(Linha, 1).Value)
                        ValDef01 = CSng(.Cells(Linha, 10).Value)
                        ' The thresholds are strict. For a request of 10, a deficit of 6 counts as
                        ' unmet and in both the 50% and 20% counts, while a deficit of 3 counts as
                        ' unmet and in the 20% count only. Every demand in the 50% count is
                        ' therefore also in the 20% count.
                        If ValDef01 > 0 Then TotalFalta = TotalFalta + 1
                        If ValDef01 > (0.5 * ValReq01) Then Deficit50 = Deficit50 + 1
                        If ValDef01 > (0.2 * ValReq01) Then Deficit20 = Deficit20 + 1
                        SomaReq01 = SomaReq01 + ValReq01
                        ' Column 10 was clamped at zero during the fill, so every deficit added
                        ' here is zero or positive.
                        SomaDef01 = SomaDef01 + ValDef01
                    End If
                Next
            End With

            With SpreadLnk.Sheets(0)
                For Linha = 0 To .RowCount - 1
                    ' A link counts as failing only when its clamped failure value is positive.
                    If CSng(.Cells(Linha, 3).Value) > 0 Then TotalPonto = TotalPonto + 1
                Next
            End With

            With FpSpreadResulResum.Sheets(0)
                ' Row 0 counts every demand row, whatever its priority, while rows 1 to 5 come
                ' only from demands with priority below 99.
                .Cells(0, 1).Value = SpreadDem.Sheets(0).RowCount
                .Cells(1, 1).Value = TotalFalta
                .Cells(2, 1).Value = Deficit50
                .Cells(3, 1).Value = Deficit20
                .Cells(4, 1).Value = SomaReq01
                ' Granted flow is the requested total minus the summed deficit. For example, a
                ' request of 10 with a deficit of 2.5 gives 7.5.
                .Cells(5, 1).Value = SomaReq01 - SomaDef01
                .Cells(6, 1).Value = SpreadLnk.Sheets(0).RowCount
                .Cells(7, 1).Value = TotalPonto
            End With

        Catch Ex As Exception
            ' Any failure in the queries, conversions or cell writes ends the whole routine. Grids
            ' filled so far keep their contents, and the summary may stay unwritten.
            MessageBox.Show("Erro na Rotina Fr_Resul.Sub New." & Environment.NewLine & Ex.Message, _
                "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the column count and the row count Nr for layout Qual. Codes 1 to 4 are the result
    ''' tables and 5 is the summary. It writes headers and cell types, but a code outside 1 to 5
    ''' leaves NumCol at 0.
    ''' </summary>
    Private Sub MontaFpSpreadResul(ByVal QualPlan As FarPoint.Win.Spread.FpSpread, ByVal Qual As Integer, ByVal Nr As Integer)
        Dim I, NumCol As Integer
        Dim TabControl As System.Windows.Forms.TabPage = Nothing

        Select Case Qual
            Case 1
                NumCol = 11
            Case 2
                NumCol = 6
            Case 3
                NumCol = 5
            Case 4
                NumCol = 7
            Case 5
                NumCol = 2
        End Select

        With QualPlan.Sheets(0)
            .ColumnCount = NumCol
            .RowCount = Nr
            ' With zero rows, all formatting is skipped and only the grid is enabled. The caller
            ' then also skips the fill for that table.
            If .RowCount > 0 Then
                ' Clears the whole sized range before the caller refills it, then locks every
                ' cell.
                .ClearRange(0, 0, .RowCount, .ColumnCount, True)
                .Cells(0, 0, .RowCount - 1, .ColumnCount - 1).Locked = True
                .RowHeader.Visible = False
                .ColumnHeader.Cells(0, 0).Text = "Nome"
                ' Keeps the name column visible while the wider tables are scrolled sideways.
                .FrozenColumnCount = 1
                Select Case Qual
                    Case 1
                        .ColumnHeader.Cells(0, 1).Text = "Demanda (m³/s)"
                        .ColumnHeader.Cells(0, 2).Text = "Prioridade"
                        .ColumnHeader.Cells(0, 3).Text = "Vazão incremental (m³/s)"
                        .ColumnHeader.Cells(0, 4).Text = "Vazão de montante (m³/s)"
                        .ColumnHeader.Cells(0, 5).Text = "Vazão total afluente (m³/s)"
                        .ColumnHeader.Cells(0, 6).Text = "Lançamento desejado (m³/s)"
                        .ColumnHeader.Cells(0, 7).Text = "Lançamento efetuado (m³/s)"
                        .ColumnHeader.Cells(0, 8).Text = "Ponto de lançamento"
                        .ColumnHeader.Cells(0, 9).Text = "Vazão efluente (m³/s)"
                        .ColumnHeader.Cells(0, 10).Text = "Déficit (m³/s)"
                    Case 2
                        .ColumnHeader.Cells(0, 1).Text = "Vazão no link (m³/s)"
                        .ColumnHeader.Cells(0, 2).Text = "Vazão de restrição (m³/s)"
                        .ColumnHeader.Cells(0, 3).Text = "Falha no link (m³/s)"
                        .ColumnHeader.Cells(0, 4).Text = "Vazão de referência (m³/s)"
                        .ColumnHeader.Cells(0, 5).Text = "Vazão no ponto de jusante (m³/s)"
                    Case 3
                        .ColumnHeader.Cells(0, 1).Text = "Vazão regularizada (m³/s)"
                        .ColumnHeader.Cells(0, 2).Text = "Vazão de montante (m³/s)"
                        .ColumnHeader.Cells(0, 3).Text = "Vazão total afluente (m³/s)"
                        .ColumnHeader.Cells(0, 4).Text = "Vazão efluente (m³/s)"
                    Case 4
                        .ColumnHeader.Cells(0, 1).Text = "Vazão incremental (m³/s)"
                        .ColumnHeader.Cells(0, 2).Text = "Vazão de montante (m³/s)"
                        .ColumnHeader.Cells(0, 3).Text = "Vazão transferida (m³/s)"
                        .ColumnHeader.Cells(0, 4).Text = "Vazão total afluente (m³/s)"
                        .ColumnHeader.Cells(0, 5).Text = "Lançamento próprio (m³/s)"
                        .ColumnHeader.Cells(0, 6).Text = "Vazão efluente (m³/s)"
                    Case 5
                        .ColumnHeader.Cells(0, 1).Text = "Valor"
                End Select
                .Cells(0, 0, .RowCount - 1, 0).CellType = SyteRel.Comum.Comum_MdVariaveis.CellTxtGeral01
                ' The result tables get per-column cell types. Demand priority (column 2) uses
                ' CellNumGeral01 and the release point name (column 8) uses the text type. Every
                ' other value column uses CellNum01.
                If Qual < 5 Then
                    For I = 1 To .ColumnCount - 1
                        .Columns(I).Width = 200
                        If Qual = 1 And I = 2 Then
                            .Cells(0, I, .RowCount - 1, I).CellType = SyteRel.Comum.Comum_MdVariaveis.CellNumGeral01
                        Else
                            If Qual = 1 And I = 8 Then
                                .Cells(0, I, .RowCount - 1, I).CellType = SyteRel.Comum.Comum_MdVariaveis.CellTxtGeral01
                            Else
                                .Cells(0, I, .RowCount - 1, I).CellType = SyteRel.Comum.Comum_MdVariaveis.CellNum01
                            End If
                        End If
                    Next
                Else
                    .Columns(0).Width = 300
                    .Columns(1).Width = 90
                    .Cells(0, 0, .RowCount - 1, 0).CellType = SyteRel.Comum.Comum_MdVariaveis.CellTxtGeral01
                    ' Summary rows 0 to 3 and 6 to 7 hold counts and use CellNumGeral01, while
                    ' rows 4 and 5 hold flows and use CellNum01. The labels below expect at least
                    ' eight rows.
                    For I = 0 To .RowCount - 1
                        If I <= 3 Or I >= 6 Then
                            .Cells(I, 1).CellType = SyteRel.Comum.Comum_MdVariaveis.CellNumGeral01
                        Else
                            .Cells(I, 1).CellType = SyteRel.Comum.Comum_MdVariaveis.CellNum01
                        End If
                    Next
                    .Cells(0, 0).Text = "Número total de demandas:"
                    .Cells(1, 0).Text = "Número de demandas não atendidas:"
                    .Cells(2, 0).Text = "Número de demandas com 50% ou mais de déficit:"
                    .Cells(3, 0).Text = "Número de demandas com 20% ou mais de déficit:"
                    .Cells(4, 0).Text = "Vazão total solicitada (m³/s):"
                    .Cells(5, 0).Text = "Vazão total outorgada (m³/s):"
                    .Cells(6, 0).Text = "Número total de trechos:"
                    .Cells(7, 0).Text = "Número de trechos que não atendem a vazão de restrição:"
                End If
            End If
        End With

        ' The grid is enabled even when Nr is zero and no formatting was applied.
        QualPlan.Enabled = True

    End Sub

    ''' <summary>
    ''' Each load of the form runs the full query and build once. The OK button only closes the
    ''' form.
    ''' </summary>
    Private Sub Qual_frmResul_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        fncAlocaNew()
    End Sub

End Class
