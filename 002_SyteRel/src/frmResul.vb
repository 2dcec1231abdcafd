' Fills a results window with read-only spreadsheets loaded from an OLE DB database. One group
' holds water-allocation results for demands, links, reservoirs and passage nodes, plus a summary;
' the other holds water-quality results for reservoirs, demands, nodes and links. On load the
' allocation routine runs first and the quality routine second. Each opens one connection and, for
' every sheet, counts rows, has a builder method size, label and format the sheet (removing its
' tab when the count is zero), then writes a joined query's values cell by cell in row order. The
' quality column layout depends on the flags in Comum_MdVariaveis.Tk_G, which are counted into the
' NumParams field before any quality sheet is built. Radio buttons filter demand and link rows by
' deficit or failure, and tab clicks move focus to the matching sheet.
Imports PelsaVex.Uteis
Imports SyteRel.Comum

Public Class frmResul

    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Number of quality parameters shown per entry: one for each enabled flag among coliforms,
    ''' phosphorus, BOD, DO, TDS and algae, four when the nitrogen group is on, plus one for
    ''' temperature, which is always present. fncQualNew fills it and MontaFpSpreadResulQ reads it
    ''' to size ParamQual and compute column counts, so it must be counted before any quality sheet
    ''' is built. It is only ever added to, starting from zero on a new form.
    ''' </summary>
    Private NumParams As Integer

    ''' <summary>
    ''' Closes the window; nothing else is changed.
    ''' </summary>
    Private Sub BtnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Builds and fills the four quality sheets in the order reservoir, demand, node, link. For
    ''' each one, a COUNT(*) on the entity table sizes the sheet through MontaFpSpreadResulQ. Only
    ''' when that leaves rows does it run the detail queries, write cells and fit column widths to
    ''' their content. Any exception shows a message box and abandons every sheet not yet reached.
    ''' </summary>
    Private Sub fncQualNew()
        ' Preenche a tabela de qualidade
        Dim CommandQ As New OleDb.OleDbCommand
        Dim ConnectionQ As OleDb.OleDbConnection
        Dim ReaderQ As OleDb.OleDbDataReader
        Dim SqlQ As String
        Dim NumRegsQ As String
        Dim TableQual(4) As String
        Dim Conta, LinhaTab, NumReg As Integer
        Dim FpSpreadQ As FarPoint.Win.Spread.FpSpread
        Dim FpShForm As FarPoint.Win.Spread.SheetView
        ' These local copies are used only for counting; the fill loops below read Tk_G again
        ' directly, so the flags must not change between the count and the fill, or columns and
        ' headers would disagree.
        Dim CalcColi As Boolean
        Dim CalcFosf As Boolean
        Dim CalcDBO As Boolean
        Dim CalcOD As Boolean
        Dim CalcTDS As Boolean
        Dim CalcAlgas As Boolean
        Dim CalcNitro As Boolean
        Dim Vaz As Single
        Dim Prof As Double

        Try
            ' Define o número de parâmetros a serem calculados
            With Comum_MdVariaveis.Tk_G
                CalcColi = .Qual_CalcColi
                CalcFosf = .Qual_CalcFosf
                CalcDBO = .Qual_CalcDBO
                CalcOD = .Qual_CalcOD
                CalcTDS = .Qual_CalcTDS
                CalcAlgas = .Qual_CalcAlgas
                CalcNitro = .Qual_CalcNitro
            End With

            ' Counting example: coliforms and BOD on with nitrogen on gives 1 + 1 + 4 = 6, and the
            ' unconditional temperature increment makes NumParams = 7. This must give the same
            ' total as the header list built in MontaFpSpreadResulQ, which fills ParamQual up to
            ' NumParams.
            If CalcColi Then NumParams += 1
            If CalcFosf Then NumParams += 1
            If CalcDBO Then NumParams += 1
            If CalcOD Then NumParams += 1
            If CalcTDS Then NumParams += 1
            If CalcAlgas Then NumParams += 1
            If CalcNitro Then NumParams += 4
            NumParams += 1
            FpSpreadQ = Nothing

            ' Index 0 is left unused so the array lines up with LinhaTab 1 to 4. These entity
            ' tables are counted to size the sheets, and each also supplies the names in its
            ' detail query.
            TableQual(1) = "Tk_Res_FEA"
            TableQual(2) = "Tk_Dem_FEA"
            TableQual(3) = "Tk_No_FEA"
            TableQual(4) = "Tk_Link_FEA"
            ' One connection serves every query in the loop and is closed only after the loop
            ' finishes without error.
            ConnectionQ = New OleDb.OleDbConnection(CnxString)
            ConnectionQ.Open()

            ' LinhaTab picks both the target sheet and the layout: 1 reservoirs, 2 demands, 3
            ' nodes, 4 links, the same numbering MontaFpSpreadResulQ uses for Qual.
            For LinhaTab = 1 To 4
                ' Definição da planilha
                Select Case LinhaTab
                    Case 1 : FpSpreadQ = FpSpreadResulResQ
                    Case 2 : FpSpreadQ = FpSpreadResulDemQ
                    Case 3 : FpSpreadQ = FpSpreadResulPasQ
                    Case 4 : FpSpreadQ = FpSpreadResulLnkQ
                End Select

                ' Executa a leitura para ver se há algum dado
                CommandQ.CommandText = "SELECT COUNT (*) FROM " & TableQual(LinhaTab)
                CommandQ.Connection = ConnectionQ
                ReaderQ = CommandQ.ExecuteReader
                ' Reset for every sheet so that an earlier sheet's OK cannot carry over and
                ' trigger detail queries for an empty one.
                NumRegsQ = ""

                With ReaderQ
                    If .Read Then
                        ' MontaFpSpreadResulQ sets RowCount to this count. When the count is zero
                        ' it removes the sheet's tab and NumRegsQ stays empty, which skips the
                        ' detail queries for that sheet.
                        MontaFpSpreadResulQ(FpSpreadQ, LinhaTab, .GetInt32(0))
                        FpShForm = FpSpreadQ.Sheets(0)
                        If FpShForm.RowCount > 0 Then NumRegsQ = "OK"
                        FpSpreadQ.Enabled = True
                        FpShForm = Nothing
                    End If
                End With

                ' The count reader is closed before the same connection is used for the next
                ' reader.
                ReaderQ.Close()
                ReaderQ = Nothing
                CommandQ.Dispose()

                If NumRegsQ = "OK" Then

                    Select Case LinhaTab
                        Case 1
                            ' Reservoir layout: column 0 is the name, followed by one column per
                            ' enabled parameter in the fixed order coliform, phosphorus, BOD, DO,
                            ' TDS, algae, nitrogen group, temperature. Reader fields keep fixed
                            ' positions 1 to 11 whatever is enabled, while Conta packs them
                            ' together. Example: with only BOD on, field 3 goes to column 1 and
                            ' temperature (field 11) goes to column 2.
                            SqlQ = "SELECT Nome, Qual_ConcColi, Qual_ConcFosf, Qual_ConcDBO, Qual_ConcOD, Qual_ConcTDS, Qual_ConcAlgas, Qual_ConcNitro, Qual_ConcAmonia, Qual_ConcNitri, Qual_ConcNitra, Qual_ConcTemp FROM Tk_Res_FEA ORDER BY Nome"

                            CommandQ.CommandText = SqlQ
                            CommandQ.Connection = ConnectionQ
                            ReaderQ = CommandQ.ExecuteReader

                            With ReaderQ
                                NumReg = 0
                                While .Read
                                    Conta = 0
                                    ' Conta restarts at 0 for each record, and NumReg is the sheet
                                    ' row, following the ORDER BY Nome sequence.
                                    FpSpreadQ.Sheets(0).Cells(NumReg, Conta).Value = .GetValue(0)
                                    If Comum_MdVariaveis.Tk_G.Qual_CalcColi Then
                                        Conta += 1
                                        FpSpreadQ.Sheets(0).Cells(NumReg, Conta).Value = .GetValue(1)
                                    End If
                                    If Comum_MdVariaveis.Tk_G.Qual_CalcFosf Then
                                        Conta += 1
                                        FpSpreadQ.Sheets(0).Cells(NumReg, Conta).Value = .GetValue(2)
                                    End If
                                    If Comum_MdVariaveis.Tk_G.Qual_CalcDBO Then
                                        Conta += 1
                                        FpSpreadQ.Sheets(0).Cells(NumReg, Conta).Value = .GetValue(3)
                                    End If
                                    If Comum_MdVariaveis.Tk_G.Qual_CalcOD Then
                                        Conta += 1
                                        FpSpreadQ.Sheets(0).Cells(NumReg, Conta).Value = .GetValue(4)
                                    End If
                                    If Comum_MdVariaveis.Tk_G.Qual_CalcTDS Then
                                        Conta += 1
                                        FpSpreadQ.Sheets(0).Cells(NumReg, Conta).Value = .GetValue(5)
                                    End If
                                    If Comum_MdVariaveis.Tk_G.Qual_CalcAlgas Then
                                        Conta += 1
                                        FpSpreadQ.Sheets(0).Cells(NumReg, Conta).Value = .GetValue(6)
                                    End If
                                    ' The nitrogen flag brings in four fields (7 to 10) as
                                    ' consecutive columns, matching the four names and the count
                                    ' of 4 added for it.
                                    If Comum_MdVariaveis.Tk_G.Qual_CalcNitro Then
                                        Conta += 1
                                        FpSpreadQ.Sheets(0).Cells(NumReg, Conta).Value = .GetValue(7)
                                        Conta += 1
                                        FpSpreadQ.Sheets(0).Cells(NumReg, Conta).Value = .GetValue(8)
                                        Conta += 1
                                        FpSpreadQ.Sheets(0).Cells(NumReg, Conta).Value = .GetValue(9)
                                        Conta += 1
                                        FpSpreadQ.Sheets(0).Cells(NumReg, Conta).Value = .GetValue(10)

                                    End If
                                    ' Temperature is written for every record regardless of flags,
                                    ' matching the always-added last parameter.
                                    Conta += 1
                                    FpSpreadQ.Sheets(0).Cells(NumReg, Conta).Value = .GetValue(11)

                                    NumReg += 1
                                End While
                                .Close()
                            End With
                            ReaderQ = Nothing
                            CommandQ.Dispose()

                        ' Demand and node sheets share one layout in which each parameter takes a
                        ' pair of columns. The odd column 2k - 1 gets the value from Qual_ResulPto
                        ' in this first pass; the even column 2k is filled by the second pass
                        ' below, matching the Lanc and Qnat headers.
                        Case 2, 3
                            If LinhaTab = 2 Then
                                SqlQ = "SELECT Tk_Dem_FEA.Nome, Qual_ResulPto.ConcColi, Qual_ResulPto.ConcFosf, Qual_ResulPto.ConcDBO, Qual_ResulPto.ConcOD, Qual_ResulPto.ConcTDS, Qual_ResulPto.ConcAlgas, Qual_ResulPto.ConcNitro, Qual_ResulPto.ConcAmonia, Qual_ResulPto.ConcNitri, Qual_ResulPto.ConcNitra, Qual_ResulPto.ConcTemp FROM Tk_Dem_FEA INNER JOIN Qual_ResulPto ON Tk_Dem_FEA.NumPonto = Qual_ResulPto.NumPto ORDER BY Tk_Dem_FEA.Nome"
                            Else
                                SqlQ = "SELECT Tk_No_FEA.Nome, Qual_ResulPto.ConcColi, Qual_ResulPto.ConcFosf, Qual_ResulPto.ConcDBO, Qual_ResulPto.ConcOD, Qual_ResulPto.ConcTDS, Qual_ResulPto.ConcAlgas, Qual_ResulPto.ConcNitro, Qual_ResulPto.ConcAmonia, Qual_ResulPto.ConcNitri, Qual_ResulPto.ConcNitra, Qual_ResulPto.ConcTemp FROM Tk_No_FEA INNER JOIN Qual_ResulPto ON Tk_No_FEA.NumPonto = Qual_ResulPto.NumPto ORDER BY Tk_No_FEA.Nome"
                            End If

                            CommandQ.CommandText = SqlQ
                            CommandQ.Connection = ConnectionQ
                            ReaderQ = CommandQ.ExecuteReader

                            With ReaderQ
                                NumReg = 0
                                While .Read
                                    Conta = 0
                                    FpSpreadQ.Sheets(0).Cells(NumReg, Conta).Value = .GetValue(0)

                                    If Comum_MdVariaveis.Tk_G.Qual_CalcColi Then
                                        Conta += 1
                                        ' (Conta * 2) - 1 maps the k-th enabled parameter to its
                                        ' odd column. Example: with coliforms and BOD on, coliform
                                        ' goes to column 1 and BOD, as the second parameter, goes
                                        ' to column 3.
                                        FpSpreadQ.Sheets(0).Cells(NumReg, (Conta * 2) - 1).Value = .GetValue(1)
                                    End If

                                    If Comum_MdVariaveis.Tk_G.Qual_CalcFosf Then
                                        Conta += 1
                                        FpSpreadQ.Sheets(0).Cells(NumReg, (Conta * 2) - 1).Value = .GetValue(2)
                                    End If

                                    If Comum_MdVariaveis.Tk_G.Qual_CalcDBO Then
                                        Conta += 1
                                        FpSpreadQ.Sheets(0).Cells(NumReg, (Conta * 2) - 1).Value = .GetValue(3)
                                    End If

                                    If Comum_MdVariaveis.Tk_G.Qual_CalcOD Then
                                        Conta += 1
                                        FpSpreadQ.Sheets(0).Cells(NumReg, (Conta * 2) - 1).Value = .GetValue(4)
                                    End If

                                    If Comum_MdVariaveis.Tk_G.Qual_CalcTDS Then
                                        Conta += 1
                                        FpSpreadQ.Sheets(0).Cells(NumReg, (Conta * 2) - 1).Value = .GetValue(5)
                                    End If

                                    If Comum_MdVariaveis.Tk_G.Qual_CalcAlgas Then
                                        Conta += 1
                                        FpSpreadQ.Sheets(0).Cells(NumReg, (Conta * 2) - 1).Value = .GetValue(6)
                                    End If

                                    If Comum_MdVariaveis.Tk_G.Qual_CalcNitro Then
                                        Conta += 1
                                        FpSpreadQ.Sheets(0).Cells(NumReg, (Conta * 2) - 1).Value = .GetValue(7)
                                        Conta += 1
                                        FpSpreadQ.Sheets(0).Cells(NumReg, (Conta * 2) - 1).Value = .GetValue(8)
                                        Conta += 1
                                        FpSpreadQ.Sheets(0).Cells(NumReg, (Conta * 2) - 1).Value = .GetValue(9)
                                        Conta += 1
                                        FpSpreadQ.Sheets(0).Cells(NumReg, (Conta * 2) - 1).Value = .GetValue(10)
                                    End If
                                    Conta += 1
                                    ' Temperature always takes the last pair, so its odd column is
                                    ' 2 * NumParams - 1.
                                    FpSpreadQ.Sheets(0).Cells(NumReg, (Conta * 2) - 1).Value = .GetValue(11)

                                    NumReg += 1
                                End While
                                .Close()
                            End With
                            ReaderQ = Nothing
                            CommandQ.Dispose()

                            ' The second pass writes the even columns. Its rows are matched to the
                            ' first pass only by position, so both queries must return the same
                            ' entities in the same Nome order. A name missing from one join, or an
                            ' extra row, would shift values onto other rows.
                            If LinhaTab = 2 Then
                                SqlQ = "SELECT Aloca_ResulDem.VazNat FROM Tk_Dem_FEA INNER JOIN Aloca_ResulDem ON Tk_Dem_FEA.NumPonto = Aloca_ResulDem.Dem ORDER BY Tk_Dem_FEA.Nome"
                            Else
                                SqlQ = "SELECT Aloca_ResulPas.VazNat, Tk_No_FEA.Lanc FROM Tk_No_FEA INNER JOIN Aloca_ResulPas ON Tk_No_FEA.NumPonto = Aloca_ResulPas.Pas ORDER BY Tk_No_FEA.Nome"
                            End If
                            CommandQ.CommandText = SqlQ
                            CommandQ.Connection = ConnectionQ
                            ReaderQ = CommandQ.ExecuteReader

                            With ReaderQ
                                NumReg = 0
                                While .Read
                                    ' For nodes, the flow tested is VazNat minus the node's own
                                    ' Lanc; for demands it is VazNat alone. Example: VazNat 3.0
                                    ' and Lanc 1.0 give 2.0, which is positive, so the node row
                                    ' receives the concentrations. A null field makes CSng raise
                                    ' an error, which ends the routine through the Catch.
                                    If LinhaTab = 3 Then
                                        Vaz = CSng(.GetValue(0)) - CSng(.GetValue(1))
                                    Else
                                        Vaz = CSng(.GetValue(0))
                                    End If
                                    ' With positive flow, each even column receives the single
                                    ' global concentration for its parameter from Tk_G, so every
                                    ' such row shows the same values. With zero or negative flow,
                                    ' every even column is set to 0.
                                    If Vaz > 0 Then
                                        Conta = 0
                                        If Comum_MdVariaveis.Tk_G.Qual_CalcColi Then
                                            Conta += 1
                                            ' Conta * 2 is the even partner of the column the
                                            ' first pass used for the same parameter, e.g.
                                            ' parameter 2 writes column 4 next to column 3.
                                            FpSpreadQ.Sheets(0).Cells(NumReg, Conta * 2).Value = Comum_MdVariaveis.Tk_G.Qual_ConcColi
                                        End If

                                        If Comum_MdVariaveis.Tk_G.Qual_CalcFosf Then
                                            Conta += 1
                                            FpSpreadQ.Sheets(0).Cells(NumReg, Conta * 2).Value = Comum_MdVariaveis.Tk_G.Qual_ConcFosf
                                        End If

                                        If Comum_MdVariaveis.Tk_G.Qual_CalcDBO Then
                                            Conta += 1
                                            FpSpreadQ.Sheets(0).Cells(NumReg, Conta * 2).Value = Comum_MdVariaveis.Tk_G.Qual_ConcDBO
                                        End If

                                        If Comum_MdVariaveis.Tk_G.Qual_CalcOD Then
                                            Conta += 1
                                            FpSpreadQ.Sheets(0).Cells(NumReg, Conta * 2).Value = Comum_MdVariaveis.Tk_G.Qual_ConcOD
                                        End If

                                        If Comum_MdVariaveis.Tk_G.Qual_CalcTDS Then
                                            Conta += 1
                                            FpSpreadQ.Sheets(0).Cells(NumReg, Conta * 2).Value = Comum_MdVariaveis.Tk_G.Qual_ConcTDS
                                        End If

                                        If Comum_MdVariaveis.Tk_G.Qual_CalcAlgas Then
                                            Conta += 1
                                            FpSpreadQ.Sheets(0).Cells(NumReg, Conta * 2).Value = Comum_MdVariaveis.Tk_G.Qual_ConcAlgas
                                        End If

                                        If Comum_MdVariaveis.Tk_G.Qual_CalcNitro Then
                                            Conta += 1
                                            FpSpreadQ.Sheets(0).Cells(NumReg, Conta * 2).Value = Comum_MdVariaveis.Tk_G.Qual_ConcNitro
                                            Conta += 1
                                            FpSpreadQ.Sheets(0).Cells(NumReg, Conta * 2).Value = Comum_MdVariaveis.Tk_G.Qual_ConcAmonia
                                            Conta += 1
                                            FpSpreadQ.Sheets(0).Cells(NumReg, Conta * 2).Value = Comum_MdVariaveis.Tk_G.Qual_ConcNitri
                                            Conta += 1
                                            FpSpreadQ.Sheets(0).Cells(NumReg, Conta * 2).Value = Comum_MdVariaveis.Tk_G.Qual_ConcNitra
                                        End If

                                        Conta += 1
                                        FpSpreadQ.Sheets(0).Cells(NumReg, Conta * 2).Value = Comum_MdVariaveis.Tk_G.Qual_ConcTemp
                                    Else
                                        ' Conta is reused as the parameter index 1 to NumParams,
                                        ' so columns 2, 4, ..., 2 * NumParams are zeroed. This
                                        ' reaches every even column because NumParams counts
                                        ' exactly the parameters laid out above.
                                        For Conta = 1 To NumParams
                                            FpSpreadQ.Sheets(0).Cells(NumReg, Conta * 2).Value = 0
                                        Next Conta
                                    End If
                                    NumReg += 1
                                End While
                                .Close()
                            End With
                            ReaderQ = Nothing
                            CommandQ.Dispose()

                        ' Link layout: columns 0 to 3 hold name, computed length, V and H, copied
                        ' straight from fields 0 to 3. Column 4 is calculated. From column 5 on,
                        ' each enabled parameter takes a start/end pair. Example with only
                        ' coliforms on: coliform start and end go to columns 5 and 6, temperature
                        ' start and end to 7 and 8, and MontaFpSpreadResulQ's NumCol is 5 + 2 * 2
                        ' = 9.
                        Case 4
                            Prof = 0
                            SqlQ = "SELECT Tk_Link_FEA.Nome, Tk_Link_FEA.ComprCalc, Qual_ResulLnk.V, Qual_ResulLnk.H, Qual_ResulLnk.ConcColiIni, Qual_ResulLnk.ConcColiFim, Qual_ResulLnk.ConcFosfIni, Qual_ResulLnk.ConcFosfFim, Qual_ResulLnk.ConcDBOIni, Qual_ResulLnk.ConcDBOFim, Qual_ResulLnk.ConcODIni, Qual_ResulLnk.ConcODFim, Qual_ResulLnk.ConcTDSIni, Qual_ResulLnk.ConcTDSFim, Qual_ResulLnk.ConcAlgasIni, Qual_ResulLnk.ConcAlgasFim, Qual_ResulLnk.ConcNitroIni, Qual_ResulLnk.ConcNitroFim, Qual_ResulLnk.ConcAmoniaIni, Qual_ResulLnk.ConcAmoniaFim, Qual_ResulLnk.ConcNitriIni, Qual_ResulLnk.ConcNitriFim, Qual_ResulLnk.ConcNitraIni, Qual_ResulLnk.ConcNitraFim, Qual_ResulLnk.ConcTempIni, Qual_ResulLnk.ConcTempFim FROM Tk_Link_FEA INNER JOIN Qual_ResulLnk ON Tk_Link_FEA.UID = Qual_ResulLnk.NumLnk ORDER BY Tk_Link_FEA.Nome"

                            CommandQ.CommandText = SqlQ
                            CommandQ.Connection = ConnectionQ
                            ReaderQ = CommandQ.ExecuteReader

                            With ReaderQ
                                NumReg = 0
                                While .Read
                                    Conta = 0
                                    ' Do...Loop While runs for Conta 0, 1, 2 and 3 and leaves
                                    ' Conta at 4.
                                    Do
                                        FpSpreadQ.Sheets(0).Cells(NumReg, Conta).Value = .GetValue(Conta)
                                        Conta += 1
                                    Loop While Conta <= 3
                                    'Calcula o PSat
                                    Prof = CDbl(.GetValue(24))
                                    ' Converts the temperature to kelvin (T = Prof + 273.15) and
                                    ' evaluates -139.34411 + 157570.1/T - 66423080/T^2 +
                                    ' 12438000000/T^3 - 862194900000/T^4. The whole sum is
                                    ' multiplied by 0.9799 before Math.Exp is taken, and the
                                    ' result fills the column headed O.Sat. A null field 24 makes
                                    ' CDbl fail, which ends the routine through the Catch.
                                    FpSpreadQ.Sheets(0).Cells(NumReg, 4).Value = Math.Exp((-139.34411 + (157570.1 / (Prof + 273.15)) - (66423080.0 / ((Prof + 273.15) ^ 2)) + (12438000000.0 / (Prof + 273.15) ^ 3) - (862194900000.0 / (Prof + 273.15) ^ 4)) * 0.9799)

                                    ' Conta is reset to the last fixed column so that the first
                                    ' pre-increment lands on column 5.
                                    Conta = 4

                                    ' Each parameter copies its start and end fields, which sit at
                                    ' fixed reader positions: coliform 4 and 5, phosphorus 6 and
                                    ' 7, and so on up to nitrate 22 and 23.
                                    If Comum_MdVariaveis.Tk_G.Qual_CalcColi Then
                                        Conta += 1
                                        FpSpreadQ.Sheets(0).Cells(NumReg, Conta).Value = .GetValue(4)
                                        Conta += 1
                                        FpSpreadQ.Sheets(0).Cells(NumReg, Conta).Value = .GetValue(5)
                                    End If
                                    If Comum_MdVariaveis.Tk_G.Qual_CalcFosf Then
                                        Conta += 1
                                        FpSpreadQ.Sheets(0).Cells(NumReg, Conta).Value = .GetValue(6)
                                        Conta += 1
                                        FpSpreadQ.Sheets(0).Cells(NumReg, Conta).Value = .GetValue(7)
                                    End If
                                    If Comum_MdVariaveis.Tk_G.Qual_CalcDBO Then
                                        Conta += 1
                                        FpSpreadQ.Sheets(0).Cells(NumReg, Conta).Value = .GetValue(8)
                                        Conta += 1
                                        FpSpreadQ.Sheets(0).Cells(NumReg, Conta).Value = .GetValue(9)
                                    End If
                                    If Comum_MdVariaveis.Tk_G.Qual_CalcOD Then
                                        Conta += 1
                                        FpSpreadQ.Sheets(0).Cells(NumReg, Conta).Value = .GetValue(10)
                                        Conta += 1
                                        FpSpreadQ.Sheets(0).Cells(NumReg, Conta).Value = .GetValue(11)
                                    End If
                                    If Comum_MdVariaveis.Tk_G.Qual_CalcTDS Then
                                        Conta += 1
                                        FpSpreadQ.Sheets(0).Cells(NumReg, Conta).Value = .GetValue(12)
                                        Conta += 1
                                        FpSpreadQ.Sheets(0).Cells(NumReg, Conta).Value = .GetValue(13)
                                    End If
                                    If Comum_MdVariaveis.Tk_G.Qual_CalcAlgas Then
                                        Conta += 1
                                        FpSpreadQ.Sheets(0).Cells(NumReg, Conta).Value = .GetValue(14)
                                        Conta += 1
                                        FpSpreadQ.Sheets(0).Cells(NumReg, Conta).Value = .GetValue(15)
                                    End If
                                    If Comum_MdVariaveis.Tk_G.Qual_CalcNitro Then
                                        Conta += 1
                                        FpSpreadQ.Sheets(0).Cells(NumReg, Conta).Value = .GetValue(16)
                                        Conta += 1
                                        FpSpreadQ.Sheets(0).Cells(NumReg, Conta).Value = .GetValue(17)
                                        Conta += 1
                                        FpSpreadQ.Sheets(0).Cells(NumReg, Conta).Value = .GetValue(18)
                                        Conta += 1
                                        FpSpreadQ.Sheets(0).Cells(NumReg, Conta).Value = .GetValue(19)
                                        Conta += 1
                                        FpSpreadQ.Sheets(0).Cells(NumReg, Conta).Value = .GetValue(20)
                                        Conta += 1
                                        FpSpreadQ.Sheets(0).Cells(NumReg, Conta).Value = .GetValue(21)
                                        Conta += 1
                                        FpSpreadQ.Sheets(0).Cells(NumReg, Conta).Value = .GetValue(22)
                                        Conta += 1
                                        FpSpreadQ.Sheets(0).Cells(NumReg, Conta).Value = .GetValue(23)
                                    End If

                                    ' Temperature start and end (fields 24 and 25) always close
                                    ' the row, matching the always-counted temperature parameter.
                                    Conta += 1
                                    FpSpreadQ.Sheets(0).Cells(NumReg, Conta).Value = .GetValue(24)
                                    Conta += 1
                                    FpSpreadQ.Sheets(0).Cells(NumReg, Conta).Value = .GetValue(25)

                                    NumReg += 1
                                End While
                                .Close()
                            End With
                            ReaderQ = Nothing
                            CommandQ.Dispose()
                    End Select

                    ' Resizes every column to its preferred width plus 4, replacing the fixed
                    ' width 200 set when the sheet was built. This runs only for sheets that had
                    ' rows.
                    With FpSpreadQ.Sheets(0)
                        For Conta = 0 To .ColumnCount - 1
                            .Columns(Conta).Width = .Columns(Conta).GetPreferredWidth + 4
                        Next
                    End With
                End If
            Next

            ConnectionQ.Close()

        Catch ex As Exception
            ' Any failure above lands here, including a cast of a null field. Sheets not yet
            ' reached are left as they were, and the rest of the loop does not run.
            Windows.Forms.MessageBox.Show("Erro na Rotina Qual_frmResul.Sub New." & Environment.NewLine & _
                                          ex.Message, "Mensagem de Erro", _
                                          Windows.Forms.MessageBoxButtons.OK, _
                                          Windows.Forms.MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Sizes and labels one quality sheet. Qual selects the layout and tab (1 reservoirs, 2
    ''' demands, 3 nodes, 4 links), and Nr becomes the row count. Column counts are 1 + NumParams
    ''' for reservoirs, 1 + 2 * NumParams for demands and nodes, and 5 + 2 * NumParams for links;
    ''' e.g. NumParams = 3 gives 4, 7 and 11. With Nr = 0 no headers are written, and the tab page
    ''' is removed from TabControl1Q instead.
    ''' </summary>
    Private Sub MontaFpSpreadResulQ(ByVal QualPlan As FarPoint.Win.Spread.FpSpread, _
                                    ByVal Qual As Integer, ByVal Nr As Integer)
        ' Monta a planilha Spread adaptado dependendo do tipo de variável
        Dim Cont, NumCol As Integer
        ' Sized from NumParams, so the count must already be done. Slot 0 is unused, and slots 1
        ' to NumParams receive names in the same order the fill routine writes values, so header k
        ' labels parameter k.
        Dim ParamQual(NumParams) As String
        Dim TabPageResul As System.Windows.Forms.TabPage = Nothing

        With Comum_MdVariaveis.Tk_G
            If .Qual_CalcColi Then
                Cont += 1
                ParamQual(Cont) = "Coliformes (N/100ml)"
            End If
            If .Qual_CalcFosf Then
                Cont += 1
                ParamQual(Cont) = "Fósforo (mg/l)"
            End If
            If .Qual_CalcDBO Then
                Cont += 1
                ParamQual(Cont) = "DBO (mg/l)"
            End If
            If .Qual_CalcOD Then
                Cont += 1
                ParamQual(Cont) = "OD (mg/l)"
            End If
            If .Qual_CalcTDS Then
                Cont += 1
                ParamQual(Cont) = "TDS (mg/l)"
            End If
            If .Qual_CalcAlgas Then
                Cont += 1
                ParamQual(Cont) = "Algas (mg/l)"
            End If
            ' Four names for the nitrogen group, matching the four added to NumParams and the four
            ' fields the fill loops copy.
            If .Qual_CalcNitro Then
                Cont += 1
                ParamQual(Cont) = "Nitrogênio (mg/l)"
                Cont += 1
                ParamQual(Cont) = "Amônia (mg/l)"
                Cont += 1
                ParamQual(Cont) = "Nitrito (mg/l)"
                Cont += 1
                ParamQual(Cont) = "Nitrato (mg/l)"
            End If
        End With

        ' Temperature is always the last name, mirroring the unconditional extra count in
        ' NumParams.
        Cont += 1
        ParamQual(Cont) = "Temperatura (°C)"

        Select Case Qual
            Case 1
                TabPageResul = TabPageRes
                NumCol = (1) + NumParams
            Case 2
                TabPageResul = TabPageDem
                NumCol = (1) + (NumParams * 2)
            Case 3
                TabPageResul = TabPagePas
                NumCol = (1) + (NumParams * 2)
            Case 4
                TabPageResul = TabPageLnk
                NumCol = (5) + (NumParams * 2)
        End Select

        With QualPlan.Sheets(0)
            .ColumnCount = NumCol
            .RowCount = Nr
            If .RowCount > 0 Then
                ' Clears the range and then locks every cell, so the sheet is display-only; the
                ' name column stays frozen while scrolling.
                .ClearRange(0, 0, .RowCount, .ColumnCount, True)
                .Cells(0, 0, .RowCount - 1, .ColumnCount - 1).Locked = True
                .RowHeader.Visible = False
                .ColumnHeader.Cells(0, 0).Text = "Nome"
                .FrozenColumnCount = 1

                Select Case Qual
                    Case 1
                        For Cont = 1 To NumParams
                            .ColumnHeader.Cells(0, Cont).Text = ParamQual(Cont)
                        Next

                    Case 2, 3
                        For Cont = 1 To NumParams
                            ' Column pair for parameter k: 2k - 1 is labeled Lanc and 2k is
                            ' labeled Qnat, e.g. k = 2 gives columns 3 and 4.
                            .ColumnHeader.Cells(0, (2 * Cont) - 1).Text = "Lanc: " & ParamQual(Cont)
                            .ColumnHeader.Cells(0, (2 * Cont)).Text = "Qnat: " & ParamQual(Cont)
                        Next

                    Case 4
                        .ColumnHeader.Cells(0, 1).Text = "Comprimento de cálculo (km)"
                        .ColumnHeader.Cells(0, 2).Text = "Velocidade (m/s)"
                        .ColumnHeader.Cells(0, 3).Text = "Nível d'água (m)"
                        .ColumnHeader.Cells(0, 4).Text = "O.Sat (mg/L)"

                        For Cont = 1 To NumParams
                            ' 4 + 2k - 1 and 4 + 2k place parameter k after the four fixed
                            ' columns: k = 1 uses columns 5 and 6, and k = 2 uses 7 and 8.
                            .ColumnHeader.Cells(0, 4 + (2 * Cont) - 1).Text = "Ini: " & ParamQual(Cont)
                            .ColumnHeader.Cells(0, 4 + (2 * Cont)).Text = "Fim: " & ParamQual(Cont)
                        Next
                End Select

                ' Column 0 gets the text cell type, and every other column gets the numeric type
                ' CellNum01 at width 200 until the caller autosizes.
                .Cells(0, 0, .RowCount - 1, 0).CellType = CellTxtGeral01

                For Cont = 1 To .ColumnCount - 1
                    .Columns(Cont).Width = 200
                    .Cells(0, Cont, .RowCount - 1, Cont).CellType = CellNum01
                Next
            Else
                ' An empty result removes the tab chosen by Qual from TabControl1Q, so that sheet
                ' is no longer reachable.
                TabControl1Q.Controls.Remove(TabPageResul)
            End If
            QualPlan.Enabled = True
        End With
    End Sub

    ''' <summary>
    ''' Moves keyboard focus to the quality sheet of the clicked tab, matching by tab name; tabs
    ''' removed for lack of data are never selected, so they never match.
    ''' </summary>
    Private Sub TabControl1Q_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1Q.Click
        Select Case TabControl1Q.SelectedTab.Name
            Case TabPageRes.Name : FpSpreadResulResQ.Focus()
            Case TabPageDem.Name : FpSpreadResulDemQ.Focus()
            Case TabPagePas.Name : FpSpreadResulPasQ.Focus()
            Case TabPageLnk.Name : FpSpreadResulLnkQ.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' Builds and fills the four allocation sheets (demands, links, reservoirs, passage nodes),
    ''' then derives the summary sheet from values already written to the demand and link sheets, so
    ''' those two must be filled first. Each sheet follows the same pattern as the quality routine:
    ''' count, build with MontaFpSpreadResul, and run the detail query only when rows exist. Any
    ''' exception shows a message box and skips everything after it, including the summary.
    ''' </summary>
    Private Sub fncAlocaNew()
        Dim Command As New OleDb.OleDbCommand
        Dim Connection As OleDb.OleDbConnection
        Dim Reader As OleDb.OleDbDataReader
        Dim Sql As String
        Dim NumRegs As String
        Dim TabelaResul(4) As String
        Dim Conta, LinhaTab As Integer
        Dim FpSpreadAloca As FarPoint.Win.Spread.FpSpread
        Dim FpSpdSheet As FarPoint.Win.Spread.SheetView
        ' Summary accumulators: deficit counts at any level, above 20% and above 50% of demand,
        ' plus flow totals. They start at zero and are filled once per run.
        Dim NumDeficit, Def20, Def50 As Integer
        Dim Dem, VazDef As Single

        Dim Proc, ProcTot As Single
        Dim NumDefLnk As Integer

        Try

            FpSpreadAloca = Nothing
            ' Here the result tables are counted rather than the entity tables, so a sheet's row
            ' count equals the number of stored results; index 0 is unused.
            TabelaResul(1) = "Aloca_ResulDem"
            TabelaResul(2) = "Aloca_ResulLnk"
            TabelaResul(3) = "Aloca_ResulRes"
            TabelaResul(4) = "Aloca_ResulPas"

            Connection = New OleDb.OleDbConnection(CnxString)
            Connection.Open()

            For LinhaTab = 1 To 4
                ' Definição da planilha
                Select Case LinhaTab
                    Case 1 : FpSpreadAloca = FpSpreadResulDem
                    Case 2 : FpSpreadAloca = FpSpreadResulLnk
                    Case 3 : FpSpreadAloca = FpSpreadResulRes
                    Case 4 : FpSpreadAloca = FpSpreadResulPas
                End Select

                Command.CommandText = "SELECT COUNT (*) FROM " & TabelaResul(LinhaTab)
                Command.Connection = Connection
                Reader = Command.ExecuteReader
                NumRegs = ""

                With Reader
                    If .Read Then
                        ' Sheets with no results lose their tab inside MontaFpSpreadResul and are
                        ' then skipped, because NumRegs stays empty.
                        MontaFpSpreadResul(FpSpreadAloca, LinhaTab, .GetInt32(0))
                        FpSpdSheet = FpSpreadAloca.Sheets(0)
                        If FpSpdSheet.RowCount > 0 Then NumRegs = "OK"
                        FpSpreadAloca.Enabled = True
                        FpSpdSheet = Nothing
                    End If
                End With
                Reader.Close()
                Reader = Nothing
                Command.Dispose()

                If NumRegs = "OK" Then

                    Select Case LinhaTab
                        Case 1
                            ' Demand sheet columns: 0 name, 1 demand, 2 priority, 3 incremental
                            ' flow, 4 upstream flow (field 5), 5 the sum of 3 and 4, 6 desired
                            ' release (field 4), 7 release made (field 6), 8 release point name, 9
                            ' effluent flow, 10 deficit. Fields 4 and 5 are written crossed to fit
                            ' this column order.
                            Sql = "SELECT Tk_Dem_FEA.Nome, Aloca_ResulDem.Demanda, Tk_Dem_FEA.DemPrior, Aloca_ResulDem.VazNat, Tk_Dem_FEA.Lanc, Aloca_ResulDem.VazAflu, Aloca_ResulDem.TransfPara, Tk_Dem_FEA.PtoLanc, Aloca_ResulDem.VazEflu, Aloca_ResulDem.Deficit FROM Tk_Dem_FEA INNER JOIN Aloca_ResulDem ON Tk_Dem_FEA.NumPonto = Aloca_ResulDem.Dem ORDER BY Tk_Dem_FEA.Nome"
                            Command.CommandText = Sql
                            Command.Connection = Connection
                            Reader = Command.ExecuteReader
                            With Reader
                                Conta = 0
                                While .Read
                                    FpSpreadAloca.Sheets(0).Cells(Conta, 0).Value = .GetValue(0)
                                    FpSpreadAloca.Sheets(0).Cells(Conta, 1).Value = .GetValue(1)
                                    FpSpreadAloca.Sheets(0).Cells(Conta, 2).Value = .GetValue(2)
                                    FpSpreadAloca.Sheets(0).Cells(Conta, 3).Value = .GetValue(3)
                                    FpSpreadAloca.Sheets(0).Cells(Conta, 4).Value = .GetValue(5)
                                    ' Total inflow is computed from the two cells just written
                                    ' rather than from the reader, e.g. 1.2 + 0.8 = 2.0. Columns 3
                                    ' and 4 must already hold their values, so these lines must
                                    ' stay in this order.
                                    FpSpreadAloca.Sheets(0).Cells(Conta, 5).Value = CSng(FpSpreadAloca.Sheets(0).Cells(Conta, 3).Value) + CSng(FpSpreadAloca.Sheets(0).Cells(Conta, 4).Value)
                                    FpSpreadAloca.Sheets(0).Cells(Conta, 6).Value = .GetValue(4)
                                    FpSpreadAloca.Sheets(0).Cells(Conta, 7).Value = .GetValue(6)
                                    ' With no desired release (column 6 equal to 0), the point is
                                    ' shown as dashes and PtoLanc is not looked up. Otherwise its
                                    ' number is turned into a name by
                                    ' Comum_MdRotinas.NumPontoToNome.
                                    If CSng(FpSpreadAloca.Sheets(0).Cells(Conta, 6).Value) = 0 Then
                                        FpSpreadAloca.Sheets(0).Cells(Conta, 8).Value = "-----"
                                    Else
                                        FpSpreadAloca.Sheets(0).Cells(Conta, 8).Value = Comum_MdRotinas.NumPontoToNome(CInt(.GetValue(7)))
                                    End If
                                    FpSpreadAloca.Sheets(0).Cells(Conta, 9).Value = .GetValue(8)
                                    ' Deficits of zero or below are stored as 0; a positive
                                    ' deficit is kept and its cell is shaded light red. The
                                    ' summary and the demand filter later test this column with >
                                    ' 0, so this clamping decides what counts as a deficit.
                                    If CSng(.GetValue(9)) <= 0 Then
                                        FpSpreadAloca.Sheets(0).Cells(Conta, 10).Value = 0
                                    Else
                                        FpSpreadAloca.Sheets(0).Cells(Conta, 10).Value = .GetValue(9)
                                        FpSpreadAloca.Sheets(0).Cells(Conta, 10).BackColor = Color.FromArgb(255, 204, 204)
                                    End If
                                    Conta += 1
                                End While
                                .Close()
                            End With
                            Reader = Nothing
                            Command.Dispose()

                        Case 2
                            ' The query computes the link failure as Qrestr - VazOtima and the
                            ' downstream flow as VazOtima + Qref. Example: restriction 3.0 and
                            ' optimal flow 2.5 give 0.5, which is shown shaded; an optimal flow of
                            ' 4.0 gives -1.0, which is stored as 0.
                            Sql = "SELECT Tk_Link_FEA.Nome, Aloca_ResulLnk.VazOtima, Aloca_ResulLnk.Qrestr, Aloca_ResulLnk.Qrestr - Aloca_ResulLnk.VazOtima, Aloca_ResulLnk.Qref, Aloca_ResulLnk.VazOtima + Aloca_ResulLnk.Qref FROM Tk_Link_FEA INNER JOIN Aloca_ResulLnk ON Tk_Link_FEA.UID = Aloca_ResulLnk.Lnk ORDER BY Tk_Link_FEA.Nome"
                            Command.CommandText = Sql
                            Command.Connection = Connection
                            Reader = Command.ExecuteReader
                            With Reader
                                Conta = 0
                                While .Read
                                    FpSpreadAloca.Sheets(0).Cells(Conta, 0).Value = .GetValue(0)
                                    FpSpreadAloca.Sheets(0).Cells(Conta, 1).Value = .GetValue(1)
                                    FpSpreadAloca.Sheets(0).Cells(Conta, 2).Value = .GetValue(2)
                                    If CSng(.GetValue(3)) <= 0 Then
                                        FpSpreadAloca.Sheets(0).Cells(Conta, 3).Value = 0
                                    Else
                                        FpSpreadAloca.Sheets(0).Cells(Conta, 3).Value = .GetValue(3)
                                        FpSpreadAloca.Sheets(0).Cells(Conta, 3).BackColor = Color.FromArgb(255, 204, 204)
                                    End If
                                    FpSpreadAloca.Sheets(0).Cells(Conta, 4).Value = .GetValue(4)
                                    FpSpreadAloca.Sheets(0).Cells(Conta, 5).Value = .GetValue(5)
                                    Conta += 1
                                End While
                                .Close()
                            End With
                            Reader = Nothing
                            Command.Dispose()

                        Case 3
                            ' Reservoir column 3 is the regularized flow plus the upstream flow,
                            ' summed in SQL, e.g. 1.5 + 2.0 = 3.5.
                            Sql = "SELECT Tk_Res_FEA.Nome, Aloca_ResulRes.Qreg, Aloca_ResulRes.VazAflu, Aloca_ResulRes.Qreg + Aloca_ResulRes.VazAflu, Aloca_ResulRes.VazEflu FROM Tk_Res_FEA INNER JOIN Aloca_ResulRes ON Tk_Res_FEA.NumPonto = Aloca_ResulRes.Res ORDER BY Tk_Res_FEA.Nome"
                            Command.CommandText = Sql
                            Command.Connection = Connection
                            Reader = Command.ExecuteReader
                            With Reader
                                Conta = 0
                                While .Read
                                    FpSpreadAloca.Sheets(0).Cells(Conta, 0).Value = .GetValue(0)
                                    FpSpreadAloca.Sheets(0).Cells(Conta, 1).Value = .GetValue(1)
                                    FpSpreadAloca.Sheets(0).Cells(Conta, 2).Value = .GetValue(2)
                                    FpSpreadAloca.Sheets(0).Cells(Conta, 3).Value = .GetValue(3)
                                    FpSpreadAloca.Sheets(0).Cells(Conta, 4).Value = .GetValue(4)
                                    Conta += 1
                                End While
                                .Close()
                            End With
                            Reader = Nothing
                            Command.Dispose()

                        Case 4
                            ' Field 4 is VazNat + VazAflu + TransfDe - Lanc, computed in SQL, and
                            ' field 6 is the node's own Lanc.
                            Sql = "SELECT Tk_No_FEA.Nome, Aloca_ResulPas.VazNat, Aloca_ResulPas.VazAflu, Aloca_ResulPas.TransfDe, Aloca_ResulPas.VazNat + Aloca_ResulPas.VazAflu + Aloca_ResulPas.TransfDe - Tk_No_FEA.Lanc, Aloca_ResulPas.VazEflu, Tk_No_FEA.Lanc FROM Tk_No_FEA INNER JOIN Aloca_ResulPas ON Tk_No_FEA.NumPonto = Aloca_ResulPas.Pas ORDER BY Tk_No_FEA.Nome"

                            Command.CommandText = Sql
                            Command.Connection = Connection
                            Reader = Command.ExecuteReader
                            With Reader
                                Conta = 0
                                While .Read
                                    FpSpreadAloca.Sheets(0).Cells(Conta, 0).Value = .GetValue(0)
                                    ' Incremental flow is shown net of the node's own release.
                                    ' Example: VazNat 5.0, Lanc 1.0, VazAflu 2.0 and TransfDe 0.5
                                    ' give column 1 = 4.0 and column 4 = 6.5. Column 5 shows the
                                    ' release 1.0, and column 6 shows the effluent from field 5.
                                    FpSpreadAloca.Sheets(0).Cells(Conta, 1).Value = CSng(.GetValue(1)) - CSng(.GetValue(6))
                                    FpSpreadAloca.Sheets(0).Cells(Conta, 2).Value = .GetValue(2)
                                    FpSpreadAloca.Sheets(0).Cells(Conta, 3).Value = .GetValue(3)
                                    FpSpreadAloca.Sheets(0).Cells(Conta, 4).Value = .GetValue(4)
                                    FpSpreadAloca.Sheets(0).Cells(Conta, 5).Value = .GetValue(6)
                                    FpSpreadAloca.Sheets(0).Cells(Conta, 6).Value = .GetValue(5)
                                    Conta += 1
                                End While
                                .Close()
                            End With
                            Reader = Nothing
                            Command.Dispose()
                    End Select

                    With FpSpreadAloca.Sheets(0)
                        For Conta = 0 To .ColumnCount - 1
                            .Columns(Conta).Width = .Columns(Conta).GetPreferredWidth + 4
                        Next
                    End With
                End If
            Next

            ' The summary below reads only from the sheets, not the database, so the connection
            ' can close first.
            Connection.Close()

            ' Constroi a tabela de resumo e a preenche
            MontaFpSpreadResul(FpSpreadResulResum, 5, 8)

            ' The summary sheet is built just before this with 8 fixed rows, so it is never
            ' removed. This pass skips demands whose priority (column 2) is 99 or more; for the
            ' rest, column 1 is the demand and column 10 the clamped deficit. Example: demand 10
            ' with deficit 3 counts toward NumDeficit and Def20 (3 > 2) but not Def50 (3 is not
            ' above 5), and adds 10 to ProcTot and 3 to VazDef.
            With FpSpreadResulDem.Sheets(0)
                For Conta = 0 To .RowCount - 1
                    If CInt(.Cells(Conta, 2).Value) < 99 Then
                        Proc = CSng(.Cells(Conta, 1).Value)
                        Dem = CSng(.Cells(Conta, 10).Value)
                        If Dem > 0 Then NumDeficit += 1
                        If Dem > (0.5 * Proc) Then Def50 += 1
                        If Dem > (0.2 * Proc) Then Def20 += 1
                        ProcTot += Proc
                        VazDef += Dem
                    End If
                Next
            End With

            ' A link counts as failing when its failure column, already clamped to 0 or a positive
            ' value, is above zero.
            With FpSpreadResulLnk.Sheets(0)
                For Conta = 0 To .RowCount - 1
                    If CSng(.Cells(Conta, 3).Value) > 0 Then NumDefLnk += 1
                Next
            End With

            ' Rows 0 and 6 take the full row counts of the demand and link sheets, so demands
            ' excluded by priority still count toward the total number of demands. Row 5 is the
            ' requested flow minus the total deficit, e.g. 10 - 3 = 7.
            With FpSpreadResulResum.Sheets(0)
                .Cells(0, 1).Value = FpSpreadResulDem.Sheets(0).RowCount
                .Cells(1, 1).Value = NumDeficit
                .Cells(2, 1).Value = Def50
                .Cells(3, 1).Value = Def20
                .Cells(4, 1).Value = ProcTot
                .Cells(5, 1).Value = ProcTot - VazDef
                .Cells(6, 1).Value = FpSpreadResulLnk.Sheets(0).RowCount
                .Cells(7, 1).Value = NumDefLnk

            End With

            ' Sets both filter groups to show all rows, matching the unfiltered sheets just
            ' filled.
            RBtnDemAll.Checked = True
            RBtnLnkAll.Checked = True

        Catch ex As Exception
            Windows.Forms.MessageBox.Show("Erro na Rotina Fr_Resul.Sub New." & Environment.NewLine & _
                                          ex.Message, "Mensagem de Erro", _
                                          Windows.Forms.MessageBoxButtons.OK, _
                                          Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Sizes and labels one allocation sheet by Qual: 1 demands with 11 columns, 2 links with 6, 3
    ''' reservoirs with 5, 4 passage nodes with 7, and 5 the summary with 2. These counts must match
    ''' the cell indexes that fncAlocaNew writes. With Nr = 0 the chosen tab is removed from
    ''' tabResAloca and no headers are set.
    ''' </summary>
    Private Sub MontaFpSpreadResul(ByVal QualPlan As FarPoint.Win.Spread.FpSpread, _
                                ByVal Qual As Integer, ByVal Nr As Integer)
        ' Monta a planilha Spread adaptado dependendo do tipo de variável
        Dim Cont, NumCol As Integer
        Dim TabPageResul As System.Windows.Forms.TabPage = Nothing

        Select Case Qual
            Case 1
                TabPageResul = TabPage3
                NumCol = 11
            Case 2
                TabPageResul = TabPage4
                NumCol = 6
            Case 3
                TabPageResul = TabPage5
                NumCol = 5
            Case 4
                TabPageResul = TabPage6
                NumCol = 7
            Case 5
                TabPageResul = tabResumo
                NumCol = 2
        End Select

        With QualPlan.Sheets(0)
            .ColumnCount = NumCol
            .RowCount = Nr
            If .RowCount > 0 Then
                .ClearRange(0, 0, .RowCount, .ColumnCount, True)
                .Cells(0, 0, .RowCount - 1, .ColumnCount - 1).Locked = True
                .RowHeader.Visible = False
                .ColumnHeader.Cells(0, 0).Text = "Nome"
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

                .Cells(0, 0, .RowCount - 1, 0).CellType = CellTxtGeral01

                ' Data sheets give every non-name column width 200 and the numeric type CellNum01.
                ' The exceptions are the demand priority in column 2, which gets CellNumGeral01,
                ' and the release point in column 8, which holds a name and gets the text type.
                If Qual <= 4 Then
                    For Cont = 1 To .ColumnCount - 1
                        .Columns(Cont).Width = 200
                        If Qual = 1 And Cont = 2 Then
                            .Cells(0, Cont, .RowCount - 1, Cont).CellType = CellNumGeral01
                        ElseIf Qual = 1 And Cont = 8 Then
                            .Cells(0, Cont, .RowCount - 1, Cont).CellType = CellTxtGeral01
                        Else
                            .Cells(0, Cont, .RowCount - 1, Cont).CellType = CellNum01
                        End If
                    Next
                Else
                    ' Summary branch: it writes labels directly to rows 0 to 7, so it relies on Nr
                    ' being 8. Count rows 0 to 3 and 6 to 7 use CellNumGeral01, and flow rows 4
                    ' and 5 use CellNum01.
                    .Columns(0).Width = 300
                    .Columns(1).Width = 90
                    .Cells(0, 0, .RowCount - 1, 0).CellType = CellTxtGeral01

                    For Cont = 0 To .RowCount - 1
                        If Cont <= 3 Or Cont >= 6 Then
                            .Cells(Cont, 1).CellType = CellNumGeral01
                        Else
                            .Cells(Cont, 1).CellType = CellNum01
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
            Else
                ' An empty result removes its tab from tabResAloca, leaving the sheet unreachable.
                tabResAloca.Controls.Remove(TabPageResul)
            End If
            QualPlan.Enabled = True
        End With
    End Sub

    ''' <summary>
    ''' One handler serves all three demand filter buttons and checks which one is selected rather
    ''' than using sender. "All" shows every row. Otherwise a row is shown when its deficit (column
    ''' 10) is positive and Com is checked, or when the deficit is zero and Sem is checked. Example:
    ''' with Sem checked, a row with deficit 0.4 is hidden and a row with 0 is shown.
    ''' </summary>
    Private Sub RBtnDem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBtnDemAll.Click, RBtnDemSem.Click, RBtnDemCom.Click
        Dim IRow As Integer
        Dim FpSheet As FarPoint.Win.Spread.SheetView = FpSpreadResulDem.Sheets(0)
        Dim FpRow As FarPoint.Win.Spread.Row

        For IRow = 0 To FpSheet.RowCount - 1
            FpRow = FpSheet.Rows(IRow)
            If RBtnDemAll.Checked Then
                FpRow.Visible = True
            Else
                If CDbl(FpSheet.Cells(IRow, 10).Value) > 0 Then
                    FpRow.Visible = RBtnDemCom.Checked
                Else
                    FpRow.Visible = RBtnDemSem.Checked
                End If
            End If
        Next
        FpSheet = Nothing
        FpSpreadResulDem.Focus()
    End Sub

    ''' <summary>
    ''' Same filtering for the link sheet, using the failure value in column 3 in place of the
    ''' deficit.
    ''' </summary>
    Private Sub RBtnLnk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBtnLnkAll.Click, RBtnLnkSem.Click, RBtnLnkCom.Click
        Dim IRow As Integer
        Dim FpSheet As FarPoint.Win.Spread.SheetView = FpSpreadResulLnk.Sheets(0)
        Dim FpRow As FarPoint.Win.Spread.Row

        For IRow = 0 To FpSheet.RowCount - 1
            FpRow = FpSheet.Rows(IRow)
            If RBtnLnkAll.Checked Then
                FpRow.Visible = True
            Else
                If CDbl(FpSheet.Cells(IRow, 3).Value) > 0 Then
                    FpRow.Visible = RBtnLnkCom.Checked
                Else
                    FpRow.Visible = RBtnLnkSem.Checked
                End If
            End If
        Next
        FpSheet = Nothing
        FpSpreadResulLnk.Focus()
    End Sub

    ''' <summary>
    ''' Moves focus to the allocation sheet of the selected tab, matching by tab name.
    ''' </summary>
    Private Sub TabControl1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabResAloca.Click
        Select Case tabResAloca.SelectedTab.Name
            Case TabPage3.Name : FpSpreadResulDem.Focus()
            Case TabPage4.Name : FpSpreadResulLnk.Focus()
            Case TabPage5.Name : FpSpreadResulRes.Focus()
            Case TabPage6.Name : FpSpreadResulPas.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' Allocation runs before quality. Each routine catches its own errors, so a failure in one
    ''' still lets the other fill its sheets.
    ''' </summary>
    Private Sub Qual_frmResul_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        fncAlocaNew()
        fncQualNew()

    End Sub


End Class
