' Runs a single-pass water quality calculation over a directed network of links and points stored
' in OleDb tables, and lays out the FarPoint sheets used to enter quality data. CalculaQual first
' validates link geometry and sizes arrays from the point and link tables. Hierarquia then orders
' the links so that each one follows every link ending at its start node. Point discharges,
' allocated flows and reservoir values are read into arrays indexed by point number and by link
' UID. In that order, each link blends its inflows by flow at its start node, gets depth and
' velocity (Fibonacci gives the Manning normal depth when velocity is derived), and applies decay,
' nitrogen chain and oxygen deficit equations along its length before the results go to
' Qual_ResulPto and Qual_ResulLnk. The three MontaPlan routines only build sheets and use none of
' the calculation's arrays.
Imports System.Math
Imports PelsaVex.Uteis.FuncoesComuns
Imports FarPoint.Win.Spread
Imports System.Data.OleDb
Imports SyteRel.Comum

Module Qual_modRotinas
    ''' <summary>
    ''' Returns True after all results are written. It returns False when no quality variable is
    ''' selected, when a link fails the geometry check, or when an exception is caught; the two
    ''' early exits rely on the default False of a Function left by Exit Function. The steps run in
    ''' a fixed order on one connection: validate, size arrays, order links, read point data, read
    ''' link flows, read reservoirs, compute links, save. Each later step reads arrays filled by
    ''' earlier ones, so the reads cannot move past the link loop.
    ''' </summary>
    Public Function CalculaQual(ByVal QualVW As TatukGIS.NDK.TGIS_ViewerWnd) As Boolean
        Dim FrmCalc As New frmCalculo
        Dim ConTk_Link_FEA As OleDbConnection
        Dim Limnol As OleDbCommand
        Dim Limnol_Record As OleDbDataReader
        Dim Tabela As String
        Dim StrSQL As String
        Dim I, J, I1 As Integer
        Dim NDem As Integer 'Número máximo de demandas, nós de passagem e
        'reservatórios
        Dim NLnk As Integer 'Número de links
        Dim ArcoMax As Integer 'Número máximo do arco
        Dim NoMaxRede As Integer 'Número máximo de nós
        Dim NoIni As Integer 'Nó de montante do link
        Dim UIDLink As Integer
        Dim NLinksMONTA As Integer
        Dim IdMONTA() As Integer
        'Dados do link:
        Dim ComprCalcKm, Base, Decliv, ManN, T1, T2 As Single
        Dim CoefColi, CoefFosf, CoefKd, CoefKs, CoefK2, CoefSOD As Single
        Dim FormulaK2 As Integer
        Dim Gmax, Kra, Va, NAlg, PAlg, FatorF, SD, Ia, Il As Single
        Dim CoefNitrog, CoefAmonia, CoefNitrito, Ksn, Ksp, VelocS As Single
        'Variáveis de cálculo:
        Dim Aux, Soma1, Soma2 As Single
        Dim KColi, KFosf, Kb, K2, K2T, SODT As Single
        Dim I0, Ro, Ch, Lz, Gz, Fz, Ksa As Single
        Dim ODC, ODSatMont, ODMont, DefMont As Single
        Dim VaProf, FotoS, ConcODFoto, NFoto, SomaNitro As Single
        Dim DeficitAux, ValBase, ValInc As Single
        Dim XIni, BAux, Xv, XL, LReal, LContr, XContr, AONC As Single
        ' The per-link arrays are later sized to ArcoMax, the largest link UID, and indexed by UID
        ' rather than by position in the processing order. Gaps in UID numbering just leave zero
        ' slots.
        Dim KAmon(), KrDBO(), K1(), CrescAlg(), TaxaLiqAlg(), RespAlg() As Single
        Dim KNitri(), KNitrog(), SedAlg() As Single
        Dim Deficit() As Single
        Dim Prof(), Veloc(), ODSat(), VazN(), VazOD() As Single
        Dim EhRes() As Boolean
        Dim ExisteLnk() As Boolean
        Dim ExistePto() As Boolean
        'Concentrações nos links (1 = início, 2 = fim):
        Dim LnkAlgas(,), LnkAmonia(,), LnkColi(,), LnkDBO(,), LnkFosf(,), LnkNitra(,) As Single
        Dim LnkNitri(,), LnkNitro(,), LnkOD(,), LnkTDS(,), LnkTemp(,) As Single
        'Concentrações nos pontos:
        Dim PtoAlgas(), PtoAmonia(), PtoColi(), PtoDBO(), PtoFosf(), PtoNitra() As Single
        ' PtoLanc holds the total discharge flow already blended into each point and is the
        ' running weight for every later blend into that point. It is also saved as the point's
        ' Lanc result.
        Dim PtoNitri(), PtoNitro(), PtoOD(), PtoTDS(), PtoTemp(), PtoLanc(), PtoODLanc() As Single
        Dim CoefAeracao(), VolumeRes() As Single
        Try
            With Tk_G
            ' Nothing is opened before this check, so leaving here needs no cleanup. Temperature
            ' is not in the list because it is carried for every link with flow; at least one of
            ' the seven flags must be on.
            If Not (.Qual_CalcColi Or _
                    .Qual_CalcFosf Or _
                    .Qual_CalcDBO Or _
                    .Qual_CalcOD Or _
                    .Qual_CalcTDS Or _
                    .Qual_CalcAlgas Or _
                    .Qual_CalcNitro) Then
                MessageBox.Show("Você deve selecionar, através do menu ou do botão " & _
                    CHR(34) & "Definições Gerais" & CHR(34) & _
                    ", as variáveis de qualidade da água que deseja simular.", "Aviso", _
                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function
            End If
            End With

            ' The same connection serves every reader and insert below. Each reader is closed and
            ' its command disposed before the next command is built.
            ConTk_Link_FEA = New OleDbConnection(CnxString)
            ConTk_Link_FEA.Open()
            Limnol = New OleDbCommand("SELECT Nome, ComprCalc, Qual_Base," & _
                                     " Qual_Decliv, Qual_Veloc FROM Tk_Link_FEA", _
                                     ConTk_Link_FEA)
            Limnol_Record = Limnol.ExecuteReader()
            With Limnol_Record
                While .Read()
                    ' Rejects the run if any link has zero calculation length or zero base, zero
                    ' slope when velocity is derived from Manning (Qual_CalcVeloc), or zero
                    ' velocity when velocity is taken as given. Depth and velocity are computed
                    ' from these fields; for example, a zero given velocity would divide the link
                    ' flow by zero when the flow area is found.
                    If CSng(Limnol_Record(1)) = 0 Or _
                       CSng(Limnol_Record(2)) = 0 Or _
                       (CSng(Limnol_Record(3)) = 0 And Tk_G.Qual_CalcVeloc) Or _
                       (CSng(Limnol_Record(4)) = 0 And Not Tk_G.Qual_CalcVeloc) Then
                        MessageBox.Show("O link " & CStr(Limnol_Record(0)) & _
                            " tem comprimento, base menor, declividade e/ou velocidade iguais a zero, o que impede a realização dos cálculos. Acerte os dados dos links e efetue novamente o cálculo.", "Aviso", _
                                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ' Leaves before the progress form is shown and closes the connection
                        ' itself.
                        Limnol.Dispose()
                        ConTk_Link_FEA.Close()
                        Exit Function
                    End If
                End While
                .Close()
            End With
            Limnol.Dispose()
            ' The progress form appears only after validation has passed. LblCalc text followed by
            ' Refresh is the only feedback during the long loops, because all the work runs
            ' synchronously in this call.
            FrmCalc.Show()
            FrmCalc.Cursor = Cursors.WaitCursor
            FrmCalc.LblCalc.Text = "Inicializando as variáveis..."
            FrmCalc.Refresh()

            'Calcula o número de demandas, nós de passagem e reservatórios:
            NDem = 0
            ' NDem becomes the largest NumPonto across the three point tables named by
            ' NomeTabela(1 to 3) plus the _FEA suffix. NULL maxima from empty tables are skipped,
            ' so with all three tables empty NDem stays 0 and the point arrays have only index 0.
            For I = 1 To 3
                Tabela = NomeTabela(I)
                Limnol = New OleDbCommand("SELECT MAX(NumPonto) FROM " & _
                                          Tabela & "_FEA", ConTk_Link_FEA)
                Limnol_Record = Limnol.ExecuteReader()
                With Limnol_Record
                    If .Read() Then
                        If Not .IsDBNull(0) Then
                            If CInt(Limnol_Record(0)) > NDem Then
                                NDem = CInt(Limnol_Record(0))
                            End If
                        End If
                    End If
                    .Close()
                End With
                Limnol.Dispose()
            Next
            'Calcula o número de links:
            Limnol = New OleDbCommand("SELECT COUNT (*) FROM Tk_Link_FEA", ConTk_Link_FEA)
            ' NLnk counts link rows and sizes M1 and M2, while ArcoMax below is the largest UID
            ' and sizes the per-link arrays. The two differ whenever UIDs are not dense from 1 to
            ' N; for example, UIDs 1, 2 and 5 give NLnk 3 and ArcoMax 5.
            Limnol_Record = Limnol.ExecuteReader()
            With Limnol_Record
                If .Read() Then
                    If Not .IsDBNull(0) Then
                        NLnk = CInt(Limnol_Record(0))
                    End If
                End If
                .Close()
            End With
            Limnol.Dispose()
            Limnol = New OleDbCommand("SELECT MAX(UID) FROM Tk_Link_FEA", ConTk_Link_FEA)
            Limnol_Record = Limnol.ExecuteReader()
            With Limnol_Record
                If .Read() Then
                    If Not .IsDBNull(0) Then
                        ArcoMax = CInt(Limnol_Record(0))
                    End If
                End If
                .Close()
            End With
            Limnol.Dispose()

            ' ReDim leaves every element at zero, and the blending code relies on this. PtoLanc
            ' and all Pto concentrations start at zero, so the first discharge blended into a
            ' point takes its own concentration: (Q·C + 0·0) / (Q + 0) = C.
            ReDim KAmon(ArcoMax)
            ReDim KrDBO(ArcoMax)
            ReDim K1(ArcoMax)
            ReDim CrescAlg(ArcoMax)
            ReDim TaxaLiqAlg(ArcoMax)
            ReDim RespAlg(ArcoMax)
            ReDim KNitri(ArcoMax)
            ReDim KNitrog(ArcoMax)
            ReDim SedAlg(ArcoMax)
            ' Deficit(1) and Deficit(2) are the oxygen deficits at the link start and end; index 0
            ' is not read.
            ReDim Deficit(2)
            ReDim EhRes(NDem)
            ReDim Prof(ArcoMax)
            ReDim LnkAlgas(ArcoMax, 2)
            ReDim LnkAmonia(ArcoMax, 2)
            ReDim LnkColi(ArcoMax, 2)
            ReDim LnkDBO(ArcoMax, 2)
            ReDim LnkFosf(ArcoMax, 2)
            ReDim LnkNitra(ArcoMax, 2)
            ReDim LnkNitri(ArcoMax, 2)
            ReDim LnkNitro(ArcoMax, 2)
            ReDim LnkOD(ArcoMax, 2)
            ReDim LnkTDS(ArcoMax, 2)
            ReDim LnkTemp(ArcoMax, 2)
            ' M1 and M2 are module-level matrices with one row per link plus one extra row. Their
            ' columns are 1 UID, 2 start node and 3 end node, and in M1 column 4 is the placed
            ' flag. M1 holds the input in UID order, and M2 holds the upstream-first order that
            ' Hierarquia fills.
            ReDim M1(NLnk + 1, 4)
            ReDim M2(NLnk + 1, 4)
            ReDim ExisteLnk(ArcoMax)
            ReDim ODSat(ArcoMax)
            ReDim PtoAlgas(NDem)
            ReDim PtoAmonia(NDem)
            ReDim PtoColi(NDem)
            ReDim PtoDBO(NDem)
            ReDim PtoFosf(NDem)
            ReDim PtoNitra(NDem)
            ReDim PtoNitri(NDem)
            ReDim PtoNitro(NDem)
            ReDim PtoOD(NDem)
            ReDim PtoTDS(NDem)
            ReDim PtoTemp(NDem)
            ReDim ExistePto(NDem)
            ReDim PtoLanc(NDem)
            ReDim Veloc(ArcoMax)
            ReDim VazN(ArcoMax)
            ReDim VazOD(ArcoMax)
            ReDim CoefAeracao(NDem)
            ReDim VolumeRes(NDem)

            'Neste ponto ordenamos a rede de links para podermos chamar a sub-rotina
            'que roteia a rede na ordem dos links:
            FrmCalc.LblCalc.Text = "Ordenando a rede..."
            FrmCalc.Refresh()

            ' Rows are read in UID order into M1 from row 1, and each is marked unplaced (column 4
            ' = 0) so that Hierarquia can pick it.
            Limnol = New OleDbCommand("SELECT UID, NoIni, NoFim" & _
                        " FROM Tk_Link_FEA ORDER BY UID", _
                        ConTk_Link_FEA)
            Limnol_Record = Limnol.ExecuteReader()
            With Limnol_Record
                I = 1
                While .Read()
                    M1(I, 1) = CInt(Limnol_Record(0))
                    M1(I, 2) = CInt(Limnol_Record(1))
                    M1(I, 3) = CInt(Limnol_Record(2))
                    If NoMaxRede < M1(I, 3) Then
                        NoMaxRede = M1(I, 3)
                    End If
                    If NoMaxRede < M1(I, 2) Then
                        NoMaxRede = M1(I, 3)
                    End If
                    M1(I, 4) = 0
                    I = I + 1
                End While
                M1(I, 1) = M1(I - 1, 1) + 1
                M1(I, 2) = M1(I - 1, 3)
                M1(I, 3) = NoMaxRede + 1
                M1(I, 4) = 0
                .Close()
            End With
            Limnol.Dispose()

            ' Hierarquia fills M2 rows 1 to NLnk so that a link appears only after every link
            ' ending at its start node. The link loop depends on this, because each start blend
            ' reads upstream end values that must already be computed earlier in the loop.
            Hierarquia(1, NLnk)

            'Lê todos os pontos individualmente e armazena também em vetores.
            'Para relacionar corretamente os dados com os arcos, devemos ler primeiro a matriz de
            'resultados e somente depois a de pontos. Assim, os dados de pontos
            'podem transitar para os links sem problemas, com o link encontrado na leitura
            'dos pontos:
            Limnol = New OleDbCommand("SELECT Tk_Dem_FEA.Nome, Tk_Dem_FEA.NumPonto," & _
                                    " Tk_Dem_FEA.Dem, Tk_Dem_FEA.Lanc," & _
                                    " Tk_Dem_FEA.PtoLanc, Tk_Dem_FEA.Qual_ConcColi," & _
                                    " Tk_Dem_FEA.Qual_ConcFosf, Tk_Dem_FEA.Qual_ConcDBO," & _
                                    " Tk_Dem_FEA.Qual_ConcOD, Tk_Dem_FEA.Qual_ConcTDS," & _
                                    " Tk_Dem_FEA.Qual_ConcAlgas, Tk_Dem_FEA.Qual_ConcNitro," & _
                                    " Tk_Dem_FEA.Qual_ConcAmonia, Tk_Dem_FEA.Qual_ConcNitri," & _
                                    " Tk_Dem_FEA.Qual_ConcNitra, Tk_Dem_FEA.Qual_ConcTemp," & _
                                    " Tk_Dem_FEA.Qual_TratColi, Tk_Dem_FEA.Qual_TratFosf," & _
                                    " Tk_Dem_FEA.Qual_TratDBO, Tk_Dem_FEA.Qual_TratNitro," & _
                                    " Aloca_ResulDem.VazNat, Aloca_ResulDem.TransfPara" & _
                                    " FROM Tk_Dem_FEA INNER JOIN Aloca_ResulDem" & _
                                    " ON Tk_Dem_FEA.NumPonto = Aloca_ResulDem.Dem" & _
                                    " ORDER BY Tk_Dem_FEA.NumPonto", ConTk_Link_FEA)
            ' Each demand row is joined with its allocation result. Columns by position are 3
            ' Lanc, 4 PtoLanc (the receiving point), 5 to 15 concentrations, 16 to 19 treatment
            ' percentages, 20 VazNat and 21 TransfPara. The blend goes into the point named by
            ' column 4, not into the demand's own NumPonto, and is weighted by TransfPara.
            Limnol_Record = Limnol.ExecuteReader()
            With Limnol_Record
                While .Read()
                    FrmCalc.LblCalc.Text = "Lendo dados de qualidade e resultados" & _
                        " da demanda " & CStr(Limnol_Record(0)) & "..."
                    FrmCalc.Refresh()
                    ' A demand contributes only when Lanc is positive and the receiving point's
                    ' total flow would be nonzero, which keeps the division below away from zero.
                    ' The receiving point's PtoLanc is read before it is increased at the end of
                    ' the block.
                    If CSng(Limnol_Record(3)) > 0 AndAlso CSng(Limnol_Record(21)) + PtoLanc(CInt(Limnol_Record(4))) > 0 Then
                        ' Each concentration is a flow-weighted blend: (Q·C·(1 − treatment/100) +
                        ' PtoLanc·C_old) / (Q + PtoLanc). Example: an empty point receives Q = 2
                        ' at 10 with 20% treatment, giving 8; a second source of Q = 1 at 5 with
                        ' no treatment then gives (1·5 + 2·8) / 3 = 7.
                        PtoColi(CInt(Limnol_Record(4))) = ((CSng(Limnol_Record(21)) * (CSng(Limnol_Record(5)) * (1 - CSng(Limnol_Record(16)) / 100))) + PtoLanc(CInt(Limnol_Record(4))) * PtoColi(CInt(Limnol_Record(4)))) / (CSng(Limnol_Record(21)) + PtoLanc(CInt(Limnol_Record(4))))
                        PtoFosf(CInt(Limnol_Record(4))) = ((CSng(Limnol_Record(21)) * (CSng(Limnol_Record(6)) * (1 - CSng(Limnol_Record(17)) / 100))) + PtoLanc(CInt(Limnol_Record(4))) * PtoFosf(CInt(Limnol_Record(4)))) / (CSng(Limnol_Record(21)) + PtoLanc(CInt(Limnol_Record(4))))
                        PtoDBO(CInt(Limnol_Record(4))) = ((CSng(Limnol_Record(21)) * (CSng(Limnol_Record(7)) * (1 - CSng(Limnol_Record(18)) / 100))) + PtoLanc(CInt(Limnol_Record(4))) * PtoDBO(CInt(Limnol_Record(4)))) / (CSng(Limnol_Record(21)) + PtoLanc(CInt(Limnol_Record(4))))
                        ' Oxygen, TDS, algae and temperature are blended with no treatment
                        ' reduction.
                        PtoOD(CInt(Limnol_Record(4))) = ((CSng(Limnol_Record(21)) * CSng(Limnol_Record(8))) + PtoLanc(CInt(Limnol_Record(4))) * PtoOD(CInt(Limnol_Record(4)))) / (CSng(Limnol_Record(21)) + PtoLanc(CInt(Limnol_Record(4))))
                        PtoTDS(CInt(Limnol_Record(4))) = (CSng(Limnol_Record(21)) * CSng(Limnol_Record(9)) + PtoLanc(CInt(Limnol_Record(4))) * PtoTDS(CInt(Limnol_Record(4)))) / (CSng(Limnol_Record(21)) + PtoLanc(CInt(Limnol_Record(4))))
                        PtoAlgas(CInt(Limnol_Record(4))) = (CSng(Limnol_Record(21)) * CSng(Limnol_Record(10)) + PtoLanc(CInt(Limnol_Record(4))) * PtoAlgas(CInt(Limnol_Record(4)))) / (CSng(Limnol_Record(21)) + PtoLanc(CInt(Limnol_Record(4))))
                        ' The single TratNitro percentage (column 19) reduces organic nitrogen,
                        ' ammonia, nitrite and nitrate alike.
                        PtoNitro(CInt(Limnol_Record(4))) = (CSng(Limnol_Record(21)) * (CSng(Limnol_Record(11)) * (1 - CSng(Limnol_Record(19)) / 100)) + PtoLanc(CInt(Limnol_Record(4))) * PtoNitro(CInt(Limnol_Record(4)))) / (CSng(Limnol_Record(21)) + PtoLanc(CInt(Limnol_Record(4))))
                        PtoAmonia(CInt(Limnol_Record(4))) = (CSng(Limnol_Record(21)) * (CSng(Limnol_Record(12)) * (1 - CSng(Limnol_Record(19)) / 100)) + PtoLanc(CInt(Limnol_Record(4))) * PtoAmonia(CInt(Limnol_Record(4)))) / (CSng(Limnol_Record(21)) + PtoLanc(CInt(Limnol_Record(4))))
                        PtoNitri(CInt(Limnol_Record(4))) = (CSng(Limnol_Record(21)) * (CSng(Limnol_Record(13)) * (1 - CSng(Limnol_Record(19)) / 100)) + PtoLanc(CInt(Limnol_Record(4))) * PtoNitri(CInt(Limnol_Record(4)))) / (CSng(Limnol_Record(21)) + PtoLanc(CInt(Limnol_Record(4))))
                        PtoNitra(CInt(Limnol_Record(4))) = (CSng(Limnol_Record(21)) * (CSng(Limnol_Record(14)) * (1 - CSng(Limnol_Record(19)) / 100)) + PtoLanc(CInt(Limnol_Record(4))) * PtoNitra(CInt(Limnol_Record(4)))) / (CSng(Limnol_Record(21)) + PtoLanc(CInt(Limnol_Record(4))))
                        PtoTemp(CInt(Limnol_Record(4))) = (CSng(Limnol_Record(21)) * CSng(Limnol_Record(15)) + PtoLanc(CInt(Limnol_Record(4))) * PtoTemp(CInt(Limnol_Record(4)))) / (CSng(Limnol_Record(21)) + PtoLanc(CInt(Limnol_Record(4))))
                        ' The accumulated flow is updated only after all eleven blends, so every
                        ' blend for this row uses the weight from before this source. Moving this
                        ' line up would count the new flow twice.
                        PtoLanc(CInt(Limnol_Record(4))) = PtoLanc(CInt(Limnol_Record(4))) + CSng(Limnol_Record(21))
                    End If
                End While
                .Close()
            End With
            Limnol.Dispose()

            ' Pass-through nodes use the same blend, keyed by their own NumPonto and weighted by
            ' their Lanc (column 2). Here the treatment percentages sit in columns 14 to 17, and
            ' TratNitro (column 17) again covers all four nitrogen forms.
            Limnol = New OleDbCommand("SELECT Tk_No_FEA.Nome, Tk_No_FEA.NumPonto," & _
                                    " Tk_No_FEA.Lanc, Tk_No_FEA.Qual_ConcColi," & _
                                    " Tk_No_FEA.Qual_ConcFosf, Tk_No_FEA.Qual_ConcDBO," & _
                                    " Tk_No_FEA.Qual_ConcOD, Tk_No_FEA.Qual_ConcTDS," & _
                                    " Tk_No_FEA.Qual_ConcAlgas, Tk_No_FEA.Qual_ConcNitro," & _
                                    " Tk_No_FEA.Qual_ConcAmonia, Tk_No_FEA.Qual_ConcNitri," & _
                                    " Tk_No_FEA.Qual_ConcNitra, Tk_No_FEA.Qual_ConcTemp," & _
                                    " Tk_No_FEA.Qual_TratColi, Tk_No_FEA.Qual_TratFosf," & _
                                    " Tk_No_FEA.Qual_TratDBO, Tk_No_FEA.Qual_TratNitro," & _
                                    " Aloca_ResulPas.VazNat, Tk_No_FEA.Qual_CoefAeracao" & _
                                    " FROM Tk_No_FEA INNER JOIN Aloca_ResulPas" & _
                                    " ON Tk_No_FEA.NumPonto = Aloca_ResulPas.Pas" & _
                                    " ORDER BY Tk_No_FEA.NumPonto", ConTk_Link_FEA)
            Limnol_Record = Limnol.ExecuteReader()
            With Limnol_Record
                While .Read()
                    FrmCalc.LblCalc.Text = "Lendo dados de qualidade e resultados" & _
                        " do nó de passagem " & CStr(Limnol_Record(0)) & "..."
                    FrmCalc.Refresh()

                    ' Unlike demands, a node's blend is guarded only by its own Lanc being
                    ' positive, so the denominator always contains that positive flow term.
                    If CSng(Limnol_Record(2)) > 0 Then
                        PtoColi(CInt(Limnol_Record(1))) = ((CSng(Limnol_Record(2)) * (CSng(Limnol_Record(3)) * (1 - CSng(Limnol_Record(14)) / 100))) + PtoLanc(CInt(Limnol_Record(1))) * PtoColi(CInt(Limnol_Record(1)))) / (CSng(Limnol_Record(2)) + PtoLanc(CInt(Limnol_Record(1))))
                        PtoFosf(CInt(Limnol_Record(1))) = ((CSng(Limnol_Record(2)) * (CSng(Limnol_Record(4)) * (1 - CSng(Limnol_Record(15)) / 100))) + PtoLanc(CInt(Limnol_Record(1))) * PtoFosf(CInt(Limnol_Record(1)))) / (CSng(Limnol_Record(2)) + PtoLanc(CInt(Limnol_Record(1))))
                        PtoDBO(CInt(Limnol_Record(1))) = ((CSng(Limnol_Record(2)) * (CSng(Limnol_Record(5)) * (1 - CSng(Limnol_Record(16)) / 100))) + PtoLanc(CInt(Limnol_Record(1))) * PtoDBO(CInt(Limnol_Record(1)))) / (CSng(Limnol_Record(2)) + PtoLanc(CInt(Limnol_Record(1))))
                        PtoOD(CInt(Limnol_Record(1))) = ((CSng(Limnol_Record(2)) * CSng(Limnol_Record(6))) + PtoLanc(CInt(Limnol_Record(1))) * PtoOD(CInt(Limnol_Record(1)))) / (CSng(Limnol_Record(2)) + PtoLanc(CInt(Limnol_Record(1))))
                        PtoTDS(CInt(Limnol_Record(1))) = (CSng(Limnol_Record(2)) * CSng(Limnol_Record(7)) + PtoLanc(CInt(Limnol_Record(1))) * PtoTDS(CInt(Limnol_Record(1)))) / (CSng(Limnol_Record(2)) + PtoLanc(CInt(Limnol_Record(1))))
                        PtoAlgas(CInt(Limnol_Record(1))) = (CSng(Limnol_Record(2)) * CSng(Limnol_Record(8)) + PtoLanc(CInt(Limnol_Record(1))) * PtoAlgas(CInt(Limnol_Record(1)))) / (CSng(Limnol_Record(2)) + PtoLanc(CInt(Limnol_Record(1))))
                        PtoNitro(CInt(Limnol_Record(1))) = (CSng(Limnol_Record(2)) * (CSng(Limnol_Record(9)) * (1 - CSng(Limnol_Record(17)) / 100)) + PtoLanc(CInt(Limnol_Record(1))) * PtoNitro(CInt(Limnol_Record(1)))) / (CSng(Limnol_Record(2)) + PtoLanc(CInt(Limnol_Record(1))))
                        PtoAmonia(CInt(Limnol_Record(1))) = (CSng(Limnol_Record(2)) * (CSng(Limnol_Record(10)) * (1 - CSng(Limnol_Record(17)) / 100)) + PtoLanc(CInt(Limnol_Record(1))) * PtoAmonia(CInt(Limnol_Record(1)))) / (CSng(Limnol_Record(2)) + PtoLanc(CInt(Limnol_Record(1))))
                        PtoNitri(CInt(Limnol_Record(1))) = (CSng(Limnol_Record(2)) * (CSng(Limnol_Record(11)) * (1 - CSng(Limnol_Record(17)) / 100)) + PtoLanc(CInt(Limnol_Record(1))) * PtoNitri(CInt(Limnol_Record(1)))) / (CSng(Limnol_Record(2)) + PtoLanc(CInt(Limnol_Record(1))))
                        PtoNitra(CInt(Limnol_Record(1))) = (CSng(Limnol_Record(2)) * (CSng(Limnol_Record(12)) * (1 - CSng(Limnol_Record(17)) / 100)) + PtoLanc(CInt(Limnol_Record(1))) * PtoNitra(CInt(Limnol_Record(1)))) / (CSng(Limnol_Record(2)) + PtoLanc(CInt(Limnol_Record(1))))
                        PtoTemp(CInt(Limnol_Record(1))) = (CSng(Limnol_Record(2)) * CSng(Limnol_Record(13)) + PtoLanc(CInt(Limnol_Record(1))) * PtoTemp(CInt(Limnol_Record(1)))) / (CSng(Limnol_Record(2)) + PtoLanc(CInt(Limnol_Record(1))))
                        ' CoefAeracao is read by name and stored only for nodes with a positive
                        ' discharge. A node without discharge keeps aeration 0, so its oxygen
                        ' deficit passes into the link start unchanged.
                        CoefAeracao(CInt(Limnol_Record(1))) = CSng(Limnol_Record("Qual_CoefAeracao"))
                        PtoLanc(CInt(Limnol_Record(1))) = PtoLanc(CInt(Limnol_Record(1))) + CSng(Limnol_Record(2))
                    End If
                End While
                .Close()
            End With
            Limnol.Dispose()

            ' VazN is the allocated link flow (VazOtima) and VazOD the reference flow (Qref), both
            ' indexed by UID. Links with no row in Aloca_ResulLnk keep zero flows and fall into
            ' the no-flow branch of the link loop.
            Limnol = New OleDbCommand("SELECT Tk_Link_FEA.Nome, Aloca_ResulLnk.Lnk," & _
                                        " Aloca_ResulLnk.VazOtima," & _
                                        " Aloca_ResulLnk.Qref" & _
                                        " FROM Tk_Link_FEA INNER JOIN Aloca_ResulLnk" & _
                                        " ON Tk_Link_FEA.UID = Aloca_ResulLnk.Lnk" & _
                                        " ORDER BY Aloca_ResulLnk.Lnk", ConTk_Link_FEA)
            Limnol_Record = Limnol.ExecuteReader()
            With Limnol_Record
                While .Read()
                    FrmCalc.LblCalc.Text = "Lendo resultados do link " & CStr(Limnol_Record(0)) & "..."
                    FrmCalc.Refresh()
                    VazN(CInt(Limnol_Record(1))) = CSng(Limnol_Record(2))
                    VazOD(CInt(Limnol_Record(1))) = CSng(Limnol_Record(3))
                End While
                .Close()
            End With
            Limnol.Dispose()

            ' Reservoirs are read last and overwrite any blended values at their point with their
            ' own concentrations. EhRes then makes every link leaving that point start from these
            ' values instead of blending upstream inflows. Reservoir rows do not change PtoLanc.
            Limnol = New OleDbCommand("SELECT Nome, NumPonto, Qual_ConcColi," & _
                                    " Qual_ConcFosf, Qual_ConcDBO, Qual_ConcOD," & _
                                    " Qual_ConcTDS, Qual_ConcAlgas, Qual_ConcNitro," & _
                                    " Qual_ConcAmonia, Qual_ConcNitri, Qual_ConcNitra," & _
                                    " Qual_ConcTemp, Qual_CoefAeracao, Volume" & _
                                    " FROM Tk_Res_FEA ORDER BY NumPonto", ConTk_Link_FEA)
            Limnol_Record = Limnol.ExecuteReader()
            With Limnol_Record
                While .Read()
                    FrmCalc.LblCalc.Text = "Inicializando dados do reservatório " & CStr(Limnol_Record(0)) & "..."
                    FrmCalc.Refresh()
                    EhRes(CInt(Limnol_Record(1))) = True
                    PtoColi(CInt(Limnol_Record(1))) = CSng(Limnol_Record(2))
                    PtoFosf(CInt(Limnol_Record(1))) = CSng(Limnol_Record(3))
                    PtoDBO(CInt(Limnol_Record(1))) = CSng(Limnol_Record(4))
                    PtoOD(CInt(Limnol_Record(1))) = CSng(Limnol_Record(5))
                    PtoTDS(CInt(Limnol_Record(1))) = CSng(Limnol_Record(6))
                    PtoAlgas(CInt(Limnol_Record(1))) = CSng(Limnol_Record(7))
                    PtoNitro(CInt(Limnol_Record(1))) = CSng(Limnol_Record(8))
                    PtoAmonia(CInt(Limnol_Record(1))) = CSng(Limnol_Record(9))
                    PtoNitri(CInt(Limnol_Record(1))) = CSng(Limnol_Record(10))
                    PtoNitra(CInt(Limnol_Record(1))) = CSng(Limnol_Record(11))
                    PtoTemp(CInt(Limnol_Record(1))) = CSng(Limnol_Record(12))
                    CoefAeracao(CInt(Limnol_Record(1))) = CSng(Limnol_Record("Qual_CoefAeracao"))
                    VolumeRes(CInt(Limnol_Record(1))) = CSng(Limnol_Record("Volume"))
                End While
                .Close()
            End With
            Limnol.Dispose()
            ' The DO discharged at each point, kept apart from PtoOD, which takes the aerated mix below.
            PtoODLanc = PtoOD.Clone

            ' Links are processed in M2 order, upstream first. As a result, the end concentrations
            ' of the links in IdMONTA, and any PtoOD written back at a shared node, are already
            ' set when a downstream link reads them.
            For J = 1 To NLnk
                NoIni = M2(J, 2)
                UIDLink = M2(J, 1)
                ' Columns are read by position in the order of this SELECT. Adding or moving a
                ' column here must be matched in the assignments that follow.
                Limnol = New OleDbCommand("SELECT Nome, ComprCalc, Qual_Base," & _
                                    " Qual_Decliv, Qual_Manning, Qual_T1," & _
                                    " Qual_T2, Qual_CoefColi, Qual_CoefFosf," & _
                                    " Qual_CoefKd, Qual_CoefKs, Qual_FormulaK2," & _
                                    " Qual_CoefK2, Qual_CoefSOD, Qual_Gmax," & _
                                    " Qual_Kra, Qual_Va, Qual_N, Qual_P," & _
                                    " Qual_FatorF, Qual_SD, Qual_Ia, Qual_Il," & _
                                    " Qual_CoefNitrogenio," & _
                                    " Qual_CoefAmonia, Qual_CoefNitrito," & _
                                    " Qual_Ksn, Qual_Ksp, Qual_Veloc" & _
                                    " FROM Tk_Link_FEA WHERE UID = " & CStr(M2(J, 1)), _
                                    ConTk_Link_FEA)
                Limnol_Record = Limnol.ExecuteReader()
                With Limnol_Record
                    If .Read() Then
                        FrmCalc.LblCalc.Text = "Calculando o link " & CStr(Limnol_Record(0)) & "..."
                        FrmCalc.Refresh()
                        ComprCalcKm = CSng(Limnol_Record(1))
                        Base = CSng(Limnol_Record(2))
                        Decliv = CSng(Limnol_Record(3))
                        ManN = CSng(Limnol_Record(4))
                        T1 = CSng(Limnol_Record(5))
                        T2 = CSng(Limnol_Record(6))
                        CoefColi = CSng(Limnol_Record(7))
                        CoefFosf = CSng(Limnol_Record(8))
                        CoefKd = CSng(Limnol_Record(9))
                        CoefKs = CSng(Limnol_Record(10))
                        FormulaK2 = CInt(Limnol_Record(11))
                        CoefK2 = CSng(Limnol_Record(12))
                        CoefSOD = CSng(Limnol_Record(13))
                        Gmax = CSng(Limnol_Record(14))
                        Kra = CSng(Limnol_Record(15))
                        Va = CSng(Limnol_Record(16))
                        NAlg = CSng(Limnol_Record(17))
                        PAlg = CSng(Limnol_Record(18))
                        FatorF = CSng(Limnol_Record(19))
                        SD = CSng(Limnol_Record(20))
                        Ia = CSng(Limnol_Record(21))
                        Il = CSng(Limnol_Record(22))
                        CoefNitrog = CSng(Limnol_Record(23))
                        CoefAmonia = CSng(Limnol_Record(24))
                        CoefNitrito = CSng(Limnol_Record(25))
                        Ksn = CSng(Limnol_Record(26))
                        Ksp = CSng(Limnol_Record(27))
                        VelocS = CSng(Limnol_Record(28))
                    End If
                    .Close()
                End With
                Limnol.Dispose()

                'Se não há vazão no trecho, zera as concentrações do início e
                'usa os valores gerais no fim quando há vazão de referência:
                If VazN(M2(J, 1)) = 0 Then
                    LnkTemp(UIDLink, 1) = 0
                    LnkColi(UIDLink, 1) = 0
                    LnkFosf(UIDLink, 1) = 0
                    LnkDBO(UIDLink, 1) = 0
                    LnkOD(UIDLink, 1) = 0
                    LnkTDS(UIDLink, 1) = 0
                    LnkAlgas(UIDLink, 1) = 0
                    LnkNitro(UIDLink, 1) = 0
                    LnkAmonia(UIDLink, 1) = 0
                    LnkNitri(UIDLink, 1) = 0
                    LnkNitra(UIDLink, 1) = 0
                    If VazOD(M2(J, 1)) = 0 Then
                        LnkTemp(UIDLink, 2) = 0
                        LnkColi(UIDLink, 2) = 0
                        LnkFosf(UIDLink, 2) = 0
                        LnkDBO(UIDLink, 2) = 0
                        LnkOD(UIDLink, 2) = 0
                        LnkTDS(UIDLink, 2) = 0
                        LnkAlgas(UIDLink, 2) = 0
                        LnkNitro(UIDLink, 2) = 0
                        LnkAmonia(UIDLink, 2) = 0
                        LnkNitri(UIDLink, 2) = 0
                        LnkNitra(UIDLink, 2) = 0
                    Else
                        ' Temperature is always set from the general value. The other variables
                        ' are set only when they are simulated; the rest keep the zero from ReDim,
                        ' since each UID is visited once.
                        LnkTemp(UIDLink, 2) = Tk_G.Qual_ConcTemp
                        If Tk_G.Qual_CalcColi Then
                            LnkColi(UIDLink, 2) = Tk_G.Qual_ConcColi
                        End If
                        If Tk_G.Qual_CalcFosf Then
                            LnkFosf(UIDLink, 2) = Tk_G.Qual_ConcFosf
                        End If
                        If Tk_G.Qual_CalcDBO Then
                            LnkDBO(UIDLink, 2) = Tk_G.Qual_ConcDBO
                        End If
                        If Tk_G.Qual_CalcOD Then
                            LnkOD(UIDLink, 2) = Tk_G.Qual_ConcOD
                        End If
                        If Tk_G.Qual_CalcTDS Then
                            LnkTDS(UIDLink, 2) = Tk_G.Qual_ConcTDS
                        End If
                        If Tk_G.Qual_CalcAlgas Then
                            LnkAlgas(UIDLink, 2) = Tk_G.Qual_ConcAlgas
                        End If
                        If Tk_G.Qual_CalcNitro Then
                            LnkNitro(UIDLink, 2) = Tk_G.Qual_ConcNitro
                            LnkAmonia(UIDLink, 2) = Tk_G.Qual_ConcAmonia
                            LnkNitri(UIDLink, 2) = Tk_G.Qual_ConcNitri
                            LnkNitra(UIDLink, 2) = Tk_G.Qual_ConcNitra
                        End If
                    End If
                    ' An ODSat of 0 is what gets saved as ConcODOS for a link without flow.
                    ODSat(UIDLink) = 0
                Else
                    ' Depth and velocity come from one of two routes. With Qual_CalcVeloc,
                    ' Fibonacci finds the Manning normal depth for the link flow and velocity is
                    ' flow over the trapezoid area. Otherwise the stored velocity is used and
                    ' depth is solved from the area.
                    If Tk_G.Qual_CalcVeloc Then
                        Prof(UIDLink) = Fibonacci(VazN(M2(J, 1)), ManN, Decliv, Base, T1, T2)
                        ' The area is h·(B + T1·h/2 + T2·h/2), a trapezoid whose sides have slopes
                        ' T1 and T2. A zero area leaves velocity at 0.
                        Aux = Prof(UIDLink) * (Base + T1 * Prof(UIDLink) / 2 + T2 * Prof(UIDLink) / 2)
                        Veloc(UIDLink) = 0
                        If Aux <> 0 Then
                            Veloc(UIDLink) = VazN(M2(J, 1)) / Aux
                        End If
                    Else
                        Veloc(UIDLink) = VelocS
                        Aux = VazN(M2(J, 1)) / Veloc(UIDLink)
                        ' Solving A = B·h + (T1 + T2)·h²/2 for h gives the positive root used
                        ' here. Example: Q = 6, V = 1, B = 2 and T1 = T2 = 1 give A = 6 and h =
                        ' (−2 + √28) / 2 ≈ 1.65. With T1 + T2 = 0 the section is a rectangle and h
                        ' = A/B.
                        If T1 + T2 > 0 Then
                            Prof(UIDLink) = (-Base + (Base ^ 2 + 2 * Aux * (T1 + T2)) ^ 0.5) / (T1 + T2)
                        Else
                            Prof(UIDLink) = Aux / Base
                        End If
                    End If
                    ' A FormulaK2 above 4 picks the reaeration formula from the hydraulics. Depth
                    ' up to 0.6 uses formula 2, greater depth with velocity up to 1.9 uses formula
                    ' 1, and anything else uses formula 0. The choice is written back into
                    ' FormulaK2, which is read again from the table for the next link.
                    If FormulaK2 > 4 Then
                        If Prof(UIDLink) <= 0.6 Then
                            FormulaK2 = 2
                        ElseIf Prof(UIDLink) > 0.6 And Veloc(UIDLink) <= 1.9 Then
                            FormulaK2 = 1
                        Else
                            FormulaK2 = 0
                        End If
                    End If
                    ' K2 is a rate per day at 20 °C. Formula 4 takes the entered CoefK2, and
                    ' formulas 0 to 3 are power laws in velocity and depth. Example: V = 0.5 and h
                    ' = 1 select formula 1 and give K2 = 3.95·√0.5 ≈ 2.79.
                    If FormulaK2 = 4 Then
                        K2 = CoefK2
                    ElseIf FormulaK2 = 0 Then
                        K2 = 5.03 * Veloc(UIDLink) ^ 0.969 / Prof(UIDLink) ^ 1.673 * 0.997
                    ElseIf FormulaK2 = 1 Then
                        K2 = 3.95 * Veloc(UIDLink) ^ 0.5 / Prof(UIDLink) ^ 1.5
                    ElseIf FormulaK2 = 2 Then
                        K2 = 5.34 * Veloc(UIDLink) ^ 0.67 / Prof(UIDLink) ^ 1.85 * 0.9975
                    ElseIf FormulaK2 = 3 Then
                        K2 = 5.13 * Veloc(UIDLink) / Prof(UIDLink) ^ 1.33 * 1.0007
                    End If
                    ' Equal decay and reaeration coefficients are split by taking 98% of the decay
                    ' coefficient; for example, both at 0.5 gives CoefKd = 0.49.
                    If CoefKd = K2 Then
                        CoefKd = 0.98 * CoefKd
                    End If

                    'Verifica os links de montante:
                    ReDim IdMONTA(ArcoMax)
                    ' IdMONTA collects the UIDs of every link whose end node is this link's start
                    ' node, scanning M2 rows 1 to NLnk. It is re-created for each link, so the
                    ' count NLinksMONTA, not the array length, bounds the reads.
                    NLinksMONTA = 0
                    For I1 = 1 To NLnk
                        If M2(I1, 3) = NoIni Then
                            NLinksMONTA = NLinksMONTA + 1
                            IdMONTA(NLinksMONTA) = M2(I1, 1)
                        End If
                    Next

                    'Temperatura:
                    If EhRes(NoIni) Then
                        ' A reservoir start node ignores upstream links and the point discharge
                        ' and passes its own value into the link.
                        LnkTemp(UIDLink, 1) = PtoTemp(NoIni)
                    Else
                        Soma1 = 0
                        Soma2 = 0
                        For I1 = 1 To NLinksMONTA
                            If Soma2 + VazN(IdMONTA(I1)) + VazOD(IdMONTA(I1)) <> 0 Then
                                ' Keeps a running flow-weighted average over the upstream links.
                                ' Each link contributes its allocated flow at its end temperature
                                ' plus its reference flow at the general temperature
                                ' Tk_G.Qual_ConcTemp. Links with no flow at all are skipped, so
                                ' the divisor is never zero. Example: VazN 4 at 20 and VazOD 1 at
                                ' a general 25 give Soma1 = 21 and Soma2 = 5.
                                Soma1 = (Soma2 * Soma1 + VazN(IdMONTA(I1)) * LnkTemp(IdMONTA(I1), 2) + VazOD(IdMONTA(I1)) * Tk_G.Qual_ConcTemp) / (Soma2 + VazN(IdMONTA(I1)) + VazOD(IdMONTA(I1)))
                                Soma2 += VazN(IdMONTA(I1)) + VazOD(IdMONTA(I1))
                            End If
                        Next
                        ' The upstream average is then blended with the point's total discharge.
                        ' Continuing the example with PtoLanc 1 at 30: (5·21 + 1·30) / 6 = 22.5.
                        ' The same pattern repeats below for every variable.
                        LnkTemp(UIDLink, 1) = (Soma2 * Soma1 + PtoLanc(NoIni) * PtoTemp(NoIni)) / (Soma2 + PtoLanc(NoIni))
                    End If
                    ' Temperature is treated as conservative along the link. Its start value
                    ' drives the temperature correction of every rate below, so this block must
                    ' stay first.
                    LnkTemp(UIDLink, 2) = LnkTemp(UIDLink, 1)

                    'Coliformes:
                    If Not Tk_G.Qual_CalcColi Then
                        LnkColi(UIDLink, 1) = 0
                        LnkColi(UIDLink, 2) = 0
                    Else
                        If EhRes(NoIni) Then
                            LnkColi(UIDLink, 1) = PtoColi(NoIni)
                        Else
                            Soma1 = 0
                            Soma2 = 0
                            For I1 = 1 To NLinksMONTA
                                If Soma2 + VazN(IdMONTA(I1)) + VazOD(IdMONTA(I1)) <> 0 Then
                                    Soma1 = (Soma2 * Soma1 + VazN(IdMONTA(I1)) * LnkColi(IdMONTA(I1), 2) + VazOD(IdMONTA(I1)) * Tk_G.Qual_ConcColi) / (Soma2 + VazN(IdMONTA(I1)) + VazOD(IdMONTA(I1)))
                                    Soma2 += VazN(IdMONTA(I1)) + VazOD(IdMONTA(I1))
                                End If
                            Next
                            LnkColi(UIDLink, 1) = (Soma2 * Soma1 + PtoLanc(NoIni) * PtoColi(NoIni)) / (Soma2 + PtoLanc(NoIni))
                        End If
                        ' Rates are per day at 20 °C and are corrected as k·θ^(T − 20), here with
                        ' θ = 1.047. Travel time in days is length·1000 / (velocity·86400).
                        ' Example: k = 1, T = 20 and 10 km at 0.5 give t ≈ 0.231 day and an end
                        ' value of about 79% of the start.
                        KColi = CoefColi * (1.047 ^ (LnkTemp(UIDLink, 1) - 20))
                        LnkColi(UIDLink, 2) = LnkColi(UIDLink, 1) * Exp(-KColi * (ComprCalcKm * 1000) / (Veloc(UIDLink) * 86400))
                    End If

                    'Fósforo:
                    If Not Tk_G.Qual_CalcFosf Then
                        LnkFosf(UIDLink, 1) = 0
                        LnkFosf(UIDLink, 2) = 0
                    Else
                        If EhRes(NoIni) Then
                            LnkFosf(UIDLink, 1) = PtoFosf(NoIni)
                        Else
                            Soma1 = 0
                            Soma2 = 0
                            For I1 = 1 To NLinksMONTA
                                If Soma2 + VazN(IdMONTA(I1)) + VazOD(IdMONTA(I1)) <> 0 Then
                                    Soma1 = (Soma2 * Soma1 + VazN(IdMONTA(I1)) * LnkFosf(IdMONTA(I1), 2) + VazOD(IdMONTA(I1)) * Tk_G.Qual_ConcFosf) / (Soma2 + VazN(IdMONTA(I1)) + VazOD(IdMONTA(I1)))
                                    Soma2 += VazN(IdMONTA(I1)) + VazOD(IdMONTA(I1))
                                End If
                            Next
                            LnkFosf(UIDLink, 1) = (Soma2 * Soma1 + PtoLanc(NoIni) * PtoFosf(NoIni)) / (Soma2 + PtoLanc(NoIni))
                        End If
                        ' Phosphorus uses the same θ and the same first-order decay as coliforms,
                        ' with its own coefficient.
                        KFosf = CoefFosf * (1.047 ^ (LnkTemp(UIDLink, 1) - 20))
                        LnkFosf(UIDLink, 2) = LnkFosf(UIDLink, 1) * Exp(-KFosf * (ComprCalcKm * 1000) / (Veloc(UIDLink) * 86400))
                    End If

                    'TDS:
                    If Not Tk_G.Qual_CalcTDS Then
                        LnkTDS(UIDLink, 1) = 0
                        LnkTDS(UIDLink, 2) = 0
                    Else
                        If EhRes(NoIni) Then
                            LnkTDS(UIDLink, 1) = PtoTDS(NoIni)
                        Else
                            Soma1 = 0
                            Soma2 = 0
                            For I1 = 1 To NLinksMONTA
                                If Soma2 + VazN(IdMONTA(I1)) + VazOD(IdMONTA(I1)) <> 0 Then
                                    Soma1 = (Soma2 * Soma1 + VazN(IdMONTA(I1)) * LnkTDS(IdMONTA(I1), 2) + VazOD(IdMONTA(I1)) * Tk_G.Qual_ConcTDS) / (Soma2 + VazN(IdMONTA(I1)) + VazOD(IdMONTA(I1)))
                                    Soma2 += VazN(IdMONTA(I1)) + VazOD(IdMONTA(I1))
                                End If
                            Next
                            LnkTDS(UIDLink, 1) = (Soma2 * Soma1 + PtoLanc(NoIni) * PtoTDS(NoIni)) / (Soma2 + PtoLanc(NoIni))
                        End If
                        ' TDS is conservative: only blending changes it, so its end value equals
                        ' its start value.
                        LnkTDS(UIDLink, 2) = LnkTDS(UIDLink, 1)
                    End If

                    'DBO:
                    ' K1 is decomposition (theta 1.047) and Kb is settling (theta 1.024).
                    ' Their sum KrDBO removes BOD along the link. K1 alone drives the oxygen
                    ' demand in the DO block, which divides by these rates even with BOD off.
                    K1(UIDLink) = CoefKd * 1.047 ^ (LnkTemp(UIDLink, 1) - 20)
                    Kb = CoefKs * 1.024 ^ (LnkTemp(UIDLink, 1) - 20)
                    KrDBO(UIDLink) = K1(UIDLink) + Kb
                    If Not Tk_G.Qual_CalcDBO Then
                        LnkDBO(UIDLink, 1) = 0
                        LnkDBO(UIDLink, 2) = 0
                    Else
                        If EhRes(NoIni) Then
                            LnkDBO(UIDLink, 1) = PtoDBO(NoIni)
                        Else
                            Soma1 = 0
                            Soma2 = 0
                            For I1 = 1 To NLinksMONTA
                                If Soma2 + VazN(IdMONTA(I1)) + VazOD(IdMONTA(I1)) <> 0 Then
                                    Soma1 = (Soma2 * Soma1 + VazN(IdMONTA(I1)) * LnkDBO(IdMONTA(I1), 2) + VazOD(IdMONTA(I1)) * Tk_G.Qual_ConcDBO) / (Soma2 + VazN(IdMONTA(I1)) + VazOD(IdMONTA(I1)))
                                    Soma2 += VazN(IdMONTA(I1)) + VazOD(IdMONTA(I1))
                                End If
                            Next
                            LnkDBO(UIDLink, 1) = (Soma2 * Soma1 + PtoLanc(NoIni) * PtoDBO(NoIni)) / (Soma2 + PtoLanc(NoIni))
                        End If
                        ' BOD decays with KrDBO, decomposition plus settling. With Kd 0.3 and Ks
                        ' 0.1 at 20 °C and a travel time of 0.231 day, the end value is
                        ' exp(−0.4·0.231) ≈ 0.91 of the start.
                        LnkDBO(UIDLink, 2) = LnkDBO(UIDLink, 1) * Exp(-KrDBO(UIDLink) * (ComprCalcKm * 1000) / (Veloc(UIDLink) * 86400))
                    End If

                    'Algas:
                    If Not Tk_G.Qual_CalcAlgas Then
                        LnkAlgas(UIDLink, 1) = 0
                        LnkAlgas(UIDLink, 2) = 0
                    Else
                        If EhRes(NoIni) Then
                            LnkAlgas(UIDLink, 1) = PtoAlgas(NoIni)
                        Else
                            Soma1 = 0
                            Soma2 = 0
                            For I1 = 1 To NLinksMONTA
                                If Soma2 + VazN(IdMONTA(I1)) + VazOD(IdMONTA(I1)) <> 0 Then
                                    Soma1 = (Soma2 * Soma1 + VazN(IdMONTA(I1)) * LnkAlgas(IdMONTA(I1), 2) + VazOD(IdMONTA(I1)) * Tk_G.Qual_ConcAlgas) / (Soma2 + VazN(IdMONTA(I1)) + VazOD(IdMONTA(I1)))
                                    Soma2 += VazN(IdMONTA(I1)) + VazOD(IdMONTA(I1))
                                End If
                            Next
                            LnkAlgas(UIDLink, 1) = (Soma2 * Soma1 + PtoLanc(NoIni) * PtoAlgas(NoIni)) / (Soma2 + PtoLanc(NoIni))
                        End If
                        'Coeficiente de extinção da luz pelo disco de Secchi:
                        If SD <> 0 Then
                            ' With SD = 2 the extinction coefficient is 0.9. A zero SD skips this
                            ' assignment.
                            I0 = 1.8 / SD
                        End If
                        ' Ro is the light ratio Ia/Il attenuated by exp(−I0·depth), Ch is the same
                        ' ratio without attenuation, and Lz averages light limitation over the
                        ' depth, scaled by 2.718 and FatorF. Because Ro < Ch, exp(−Ro) > exp(−Ch),
                        ' so Lz is positive whenever I0, depth and FatorF are.
                        Ro = Ia / Il * Exp(-I0 * Prof(UIDLink))
                        Ch = Ia / Il
                        Lz = 2.718 * FatorF / (I0 * Prof(UIDLink)) * (Exp(-Ro) - Exp(-Ch))
                        ' The nutrient factors are the terms P/(Ksp + P) and N/(Ksn + N). The
                        ' branch only decides which one goes into Gz and which into Fz. Both are
                        ' multiplied into Ksa, so the growth rate is the same either way.
                        If PAlg / (Ksp + PAlg) > NAlg / (Ksn + NAlg) Then
                            Gz = PAlg / (Ksp + PAlg)
                            Fz = NAlg / (Ksn + NAlg)
                        Else
                            Gz = NAlg / (Ksn + NAlg)
                            Fz = PAlg / (Ksp + PAlg)
                        End If
                        Ksa = Gmax * Gz * Lz * Fz
                        ' Growth and respiration use θ 1.047 and settling uses 1.024. The net rate
                        ' subtracts settling velocity over depth; for example, Va 0.2 at depth 2
                        ' removes 0.1 per day.
                        CrescAlg(UIDLink) = Ksa * 1.047 ^ (LnkTemp(UIDLink, 1) - 20)
                        RespAlg(UIDLink) = Kra * 1.047 ^ (LnkTemp(UIDLink, 1) - 20)
                        SedAlg(UIDLink) = Va * 1.024 ^ (LnkTemp(UIDLink, 1) - 20)
                        TaxaLiqAlg(UIDLink) = CrescAlg(UIDLink) - RespAlg(UIDLink) - SedAlg(UIDLink) / Prof(UIDLink)
                        ' A positive net rate makes algae grow along the link, and a negative one
                        ' removes them.
                        LnkAlgas(UIDLink, 2) = LnkAlgas(UIDLink, 1) * Exp(TaxaLiqAlg(UIDLink) * (ComprCalcKm * 1000) / (Veloc(UIDLink) * 86400))
                    End If

                    'Nitrogênio orgânico:
                    If Not Tk_G.Qual_CalcNitro Then
                        LnkNitro(UIDLink, 1) = 0
                        LnkNitro(UIDLink, 2) = 0
                    Else
                        If EhRes(NoIni) Then
                            LnkNitro(UIDLink, 1) = PtoNitro(NoIni)
                        Else
                            Soma1 = 0
                            Soma2 = 0
                            For I1 = 1 To NLinksMONTA
                                If Soma2 + VazN(IdMONTA(I1)) + VazOD(IdMONTA(I1)) <> 0 Then
                                    Soma1 = (Soma2 * Soma1 + VazN(IdMONTA(I1)) * LnkNitro(IdMONTA(I1), 2) + VazOD(IdMONTA(I1)) * Tk_G.Qual_ConcNitro) / (Soma2 + VazN(IdMONTA(I1)) + VazOD(IdMONTA(I1)))
                                    Soma2 += VazN(IdMONTA(I1)) + VazOD(IdMONTA(I1))
                                End If
                            Next
                            LnkNitro(UIDLink, 1) = (Soma2 * Soma1 + PtoLanc(NoIni) * PtoNitro(NoIni)) / (Soma2 + PtoLanc(NoIni))
                        End If
                        ' Organic nitrogen decays first-order with θ 1.045. The KNitrog, KAmon and
                        ' KNitri values set in these blocks feed the ammonia, nitrite, nitrate and
                        ' oxygen equations that follow, so the nitrogen blocks must keep this
                        ' order.
                        KNitrog(UIDLink) = CoefNitrog * 1.045 ^ (LnkTemp(UIDLink, 1) - 20)
                        LnkNitro(UIDLink, 2) = LnkNitro(UIDLink, 1) * Exp(-KNitrog(UIDLink) * (ComprCalcKm * 1000) / (Veloc(UIDLink) * 86400))
                    End If

                    'Amônia:
                    If Not Tk_G.Qual_CalcNitro Then
                        LnkAmonia(UIDLink, 1) = 0
                        LnkAmonia(UIDLink, 2) = 0
                    Else
                        If EhRes(NoIni) Then
                            LnkAmonia(UIDLink, 1) = PtoAmonia(NoIni)
                        Else
                            Soma1 = 0
                            Soma2 = 0
                            For I1 = 1 To NLinksMONTA
                                If Soma2 + VazN(IdMONTA(I1)) + VazOD(IdMONTA(I1)) <> 0 Then
                                    Soma1 = (Soma2 * Soma1 + VazN(IdMONTA(I1)) * LnkAmonia(IdMONTA(I1), 2) + VazOD(IdMONTA(I1)) * Tk_G.Qual_ConcAmonia) / (Soma2 + VazN(IdMONTA(I1)) + VazOD(IdMONTA(I1)))
                                    Soma2 += VazN(IdMONTA(I1)) + VazOD(IdMONTA(I1))
                                End If
                            Next
                            LnkAmonia(UIDLink, 1) = (Soma2 * Soma1 + PtoLanc(NoIni) * PtoAmonia(NoIni)) / (Soma2 + PtoLanc(NoIni))
                        End If
                        KAmon(UIDLink) = CoefAmonia * 1.083 ^ (LnkTemp(UIDLink, 1) - 20)
                        ' End ammonia is its own decayed start value plus the ammonia produced
                        ' from organic nitrogen, given by the two-step chain term KN·N0/(KA −
                        ' KN)·(e^(−KN·t) − e^(−KA·t)). Only the start values of the earlier
                        ' species enter, not their end values.
                        LnkAmonia(UIDLink, 2) = LnkAmonia(UIDLink, 1) * Exp(-KAmon(UIDLink) * (ComprCalcKm * 1000) / (Veloc(UIDLink) * 86400)) + _
                            KNitrog(UIDLink) * LnkNitro(UIDLink, 1) / (KAmon(UIDLink) - KNitrog(UIDLink)) * _
                            (Exp(-KNitrog(UIDLink) * (ComprCalcKm * 1000) / (Veloc(UIDLink) * 86400)) - Exp(-KAmon(UIDLink) * (ComprCalcKm * 1000) / (Veloc(UIDLink) * 86400)))
                    End If

                    'Nitrito:
                    If Not Tk_G.Qual_CalcNitro Then
                        LnkNitri(UIDLink, 1) = 0
                        LnkNitri(UIDLink, 2) = 0
                    Else
                        If EhRes(NoIni) Then
                            LnkNitri(UIDLink, 1) = PtoNitri(NoIni)
                        Else
                            Soma1 = 0
                            Soma2 = 0
                            For I1 = 1 To NLinksMONTA
                                If Soma2 + VazN(IdMONTA(I1)) + VazOD(IdMONTA(I1)) <> 0 Then
                                    Soma1 = (Soma2 * Soma1 + VazN(IdMONTA(I1)) * LnkNitri(IdMONTA(I1), 2) + VazOD(IdMONTA(I1)) * Tk_G.Qual_ConcNitri) / (Soma2 + VazN(IdMONTA(I1)) + VazOD(IdMONTA(I1)))
                                    Soma2 += VazN(IdMONTA(I1)) + VazOD(IdMONTA(I1))
                                End If
                            Next
                            LnkNitri(UIDLink, 1) = (Soma2 * Soma1 + PtoLanc(NoIni) * PtoNitri(NoIni)) / (Soma2 + PtoLanc(NoIni))
                        End If
                        KNitri(UIDLink) = CoefNitrito * 1.047 ^ (LnkTemp(UIDLink, 1) - 20)
                        ' Nitrite adds three parts: its own decay, ingrowth from the starting
                        ' ammonia, and the three-step chain from the starting organic nitrogen
                        ' through ammonia.
                        LnkNitri(UIDLink, 2) = LnkNitri(UIDLink, 1) * Exp(-KNitri(UIDLink) * (ComprCalcKm * 1000) / (Veloc(UIDLink) * 86400)) + _
                            KAmon(UIDLink) * LnkAmonia(UIDLink, 1) / (KNitri(UIDLink) - KAmon(UIDLink)) * _
                            (Exp(-KAmon(UIDLink) * (ComprCalcKm * 1000) / (Veloc(UIDLink) * 86400)) - Exp(-KNitri(UIDLink) * (ComprCalcKm * 1000) / (Veloc(UIDLink) * 86400))) + _
                            KAmon(UIDLink) * KNitrog(UIDLink) * LnkNitro(UIDLink, 1) / (KAmon(UIDLink) - KNitrog(UIDLink)) * _
                            ((Exp(-KNitrog(UIDLink) * (ComprCalcKm * 1000) / (Veloc(UIDLink) * 86400)) - Exp(-KNitri(UIDLink) * (ComprCalcKm * 1000) / (Veloc(UIDLink) * 86400))) / (KNitri(UIDLink) - KNitrog(UIDLink)) - _
                             (Exp(-KAmon(UIDLink) * (ComprCalcKm * 1000) / (Veloc(UIDLink) * 86400)) - Exp(-KNitri(UIDLink) * (ComprCalcKm * 1000) / (Veloc(UIDLink) * 86400))) / (KNitri(UIDLink) - KAmon(UIDLink)))
                    End If

                    'Nitrato:
                    If Not Tk_G.Qual_CalcNitro Then
                        LnkNitra(UIDLink, 1) = 0
                        LnkNitra(UIDLink, 2) = 0
                    Else
                        If EhRes(NoIni) Then
                            LnkNitra(UIDLink, 1) = PtoNitra(NoIni)
                        Else
                            Soma1 = 0
                            Soma2 = 0
                            For I1 = 1 To NLinksMONTA
                                If Soma2 + VazN(IdMONTA(I1)) + VazOD(IdMONTA(I1)) <> 0 Then
                                    Soma1 = (Soma2 * Soma1 + VazN(IdMONTA(I1)) * LnkNitra(IdMONTA(I1), 2) + VazOD(IdMONTA(I1)) * Tk_G.Qual_ConcNitra) / (Soma2 + VazN(IdMONTA(I1)) + VazOD(IdMONTA(I1)))
                                    Soma2 += VazN(IdMONTA(I1)) + VazOD(IdMONTA(I1))
                                End If
                            Next
                            LnkNitra(UIDLink, 1) = (Soma2 * Soma1 + PtoLanc(NoIni) * PtoNitra(NoIni)) / (Soma2 + PtoLanc(NoIni))
                        End If
                        ' Nitrate closes the nitrogen balance. It equals the total of the four
                        ' start values minus the end amounts of organic nitrogen, ammonia and
                        ' nitrite, with the last two written out using the same chain terms as
                        ' above. Nitrate itself has no loss term.
                        LnkNitra(UIDLink, 2) = LnkNitra(UIDLink, 1) + LnkNitro(UIDLink, 1) + LnkAmonia(UIDLink, 1) + LnkNitri(UIDLink, 1) - _
                            LnkNitro(UIDLink, 1) * Exp(-KNitrog(UIDLink) * (ComprCalcKm * 1000) / (Veloc(UIDLink) * 86400)) - _
                            LnkAmonia(UIDLink, 1) * Exp(-KAmon(UIDLink) * (ComprCalcKm * 1000) / (Veloc(UIDLink) * 86400)) - _
                            LnkNitri(UIDLink, 1) * Exp(-KNitri(UIDLink) * (ComprCalcKm * 1000) / (Veloc(UIDLink) * 86400)) - _
                            KNitrog(UIDLink) * LnkNitro(UIDLink, 1) / (KAmon(UIDLink) - KNitrog(UIDLink)) * _
                            (Exp(-KNitrog(UIDLink) * (ComprCalcKm * 1000) / (Veloc(UIDLink) * 86400)) - Exp(-KAmon(UIDLink) * (ComprCalcKm * 1000) / (Veloc(UIDLink) * 86400))) - _
                            KAmon(UIDLink) * LnkAmonia(UIDLink, 1) / (KNitri(UIDLink) - KAmon(UIDLink)) * _
                            (Exp(-KAmon(UIDLink) * (ComprCalcKm * 1000) / (Veloc(UIDLink) * 86400)) - Exp(-KNitri(UIDLink) * (ComprCalcKm * 1000) / (Veloc(UIDLink) * 86400))) - _
                            KAmon(UIDLink) * KNitrog(UIDLink) * LnkNitro(UIDLink, 1) / (KAmon(UIDLink) - KNitrog(UIDLink)) * _
                            ((Exp(-KNitrog(UIDLink) * (ComprCalcKm * 1000) / (Veloc(UIDLink) * 86400)) - Exp(-KNitri(UIDLink) * (ComprCalcKm * 1000) / (Veloc(UIDLink) * 86400))) / (KNitri(UIDLink) - KNitrog(UIDLink)) - _
                             (Exp(-KAmon(UIDLink) * (ComprCalcKm * 1000) / (Veloc(UIDLink) * 86400)) - Exp(-KNitri(UIDLink) * (ComprCalcKm * 1000) / (Veloc(UIDLink) * 86400))) / (KNitri(UIDLink) - KAmon(UIDLink)))
                    End If

                    'Oxigênio dissolvido:
                    If Not Tk_G.Qual_CalcOD Then
                        LnkOD(UIDLink, 1) = 0
                        LnkOD(UIDLink, 2) = 0
                    Else
                        ' Oxygen saturation uses the well-known freshwater fit of ln Cs in powers
                        ' of 1/T_K up to 1/T_K⁴, with the bracket scaled by 0.9799 before
                        ' exponentiation. At 20 °C the bracket is about 2.2, so the factor lowers
                        ' ln Cs by about 0.044, roughly 4% off Cs.
                        ODC = (-139.34411 + 157570.1 / (LnkTemp(UIDLink, 1) + 273.15) - _
                              66423080.0 / (LnkTemp(UIDLink, 1) + 273.15) ^ 2 + _
                              12438000000.0 / (LnkTemp(UIDLink, 1) + 273.15) ^ 3 - _
                              862194900000.0 / (LnkTemp(UIDLink, 1) + 273.15) ^ 4) * 0.9799
                        ODSat(UIDLink) = Exp(ODC)

                        ' ODSatMont uses the start node's own temperature PtoTemp, while ODSat
                        ' uses the blended link start temperature. The aeration step works against
                        ' ODSatMont, and the deficit along the link works against ODSat.
                        ODC = (-139.34411 + 157570.1 / (PtoTemp(NoIni) + 273.15) - _
                              66423080.0 / (PtoTemp(NoIni) + 273.15) ^ 2 + _
                              12438000000.0 / (PtoTemp(NoIni) + 273.15) ^ 3 - _
                              862194900000.0 / (PtoTemp(NoIni) + 273.15) ^ 4) * 0.9799
                        ODSatMont = Exp(ODC)

                        If EhRes(NoIni) Then
                            'Se o nó de montante é reservatório, aplica a aeração ao déficit do reservatório:
                            DefMont = ODSatMont - PtoOD(NoIni)
                            ' A supersaturated reservoir has its deficit clipped to 0, so the link
                            ' starts at saturation rather than above it.
                            If DefMont < 0 Then
                                DefMont = 0
                            End If
                            ' CoefAeracao is a percentage removed from the start deficit. Example:
                            ' saturation 9 and DO 5 give a deficit of 4; with CoefAeracao 25 the
                            ' deficit drops to 3 and the link starts at 6.
                            DefMont *= 1 - CoefAeracao(NoIni) / 100
                            ODMont = ODSatMont - DefMont
                            LnkOD(UIDLink, 1) = ODMont
                        Else
                            'Se há contribuição de montante, calcula OD de montante:
                            Soma1 = 0
                            ' The upstream oxygen average follows the same running pattern as the
                            ' other variables, using each link's end oxygen and the general
                            ' Tk_G.Qual_ConcOD for the reference flow.
                            Soma2 = 0
                            For I1 = 1 To NLinksMONTA
                                If Soma2 + VazN(IdMONTA(I1)) + VazOD(IdMONTA(I1)) <> 0 Then
                                    Soma1 = (Soma2 * Soma1 + VazN(IdMONTA(I1)) * LnkOD(IdMONTA(I1), 2) + VazOD(IdMONTA(I1)) * Tk_G.Qual_ConcOD) / (Soma2 + VazN(IdMONTA(I1)) + VazOD(IdMONTA(I1)))
                                    Soma2 += VazN(IdMONTA(I1)) + VazOD(IdMONTA(I1))
                                End If
                            Next
                            ' PtoODLanc, not PtoOD, supplies the point's discharged oxygen here.
                            ' PtoOD is overwritten below, so a second link leaving the same node
                            ' would otherwise blend in the already aerated value.
                            ODMont = (Soma2 * Soma1 + PtoLanc(NoIni) * PtoODLanc(NoIni)) / (Soma2 + PtoLanc(NoIni))
                            DefMont = ODSatMont - ODMont
                            If DefMont < 0 Then
                                DefMont = 0
                            End If
                            DefMont *= 1 - CoefAeracao(NoIni) / 100
                            ODMont = ODSatMont - DefMont
                            ' Writing the aerated value back to the node makes the saved point
                            ' result use it.
                            PtoOD(NoIni) = ODMont
                            LnkOD(UIDLink, 1) = ODMont
                        End If

                        ' Reaeration and sediment demand are both temperature-corrected with θ
                        ' 1.0159.
                        K2T = K2 * 1.0159 ^ (LnkTemp(UIDLink, 1) - 20)
                        SODT = CoefSOD * 1.0159 ^ (LnkTemp(UIDLink, 1) - 20)
                        ' Equal K2T and KrDBO would make the K2T − KrDBO denominators in the
                        ' deficit equation zero, so KrDBO is cut to 98% of itself; for example,
                        ' both at 0.8 gives KrDBO = 0.784. The change stays in KrDBO(UIDLink).
                        If K2T = KrDBO(UIDLink) Then
                            KrDBO(UIDLink) = 0.98 * KrDBO(UIDLink)
                        End If

                        If Not Tk_G.Qual_CalcAlgas Then
                            ' Va is read again for each link, so zeroing it here affects only this
                            ' link. When algae are off, it removes the photosynthesis terms
                            ' through VaProf, FotoS and NFoto.
                            Va = 0
                        End If
                        VaProf = Va / Prof(UIDLink)
                        FotoS = 1.3 * VaProf * Prof(UIDLink) * LnkDBO(UIDLink, 1)
                        ' FotoS works out to 1.3·Va·start BOD, because the depth factors cancel.
                        ' At a start oxygen of 4 or more it is used as is; below that it is scaled
                        ' by DO/(0.7 + DO), so DO 2 keeps 2/2.7 ≈ 74%.
                        If LnkOD(UIDLink, 1) >= 4 Then
                            ConcODFoto = FotoS
                        Else
                            ConcODFoto = FotoS * LnkOD(UIDLink, 1) / (0.7 + LnkOD(UIDLink, 1))
                        End If
                        ' NFoto spreads the oxygen term over depth and enters the deficit equation
                        ' together with K1 in the two photosynthesis terms.
                        NFoto = ConcODFoto / Prof(UIDLink)

                        If LnkOD(UIDLink, 1) >= 1 Then
                            ' Nitrogenous demand counts start organic nitrogen plus ammonia only
                            ' while start oxygen is at least 1; below that it is dropped.
                            SomaNitro = LnkNitro(UIDLink, 1) + LnkAmonia(UIDLink, 1)
                        Else
                            SomaNitro = 0
                        End If
                        ' Deficit(1) is taken from the (aerated) start DO against the link saturation at its start
                        ' temperature. Deficit(2) is the end deficit. In order, the terms are
                        ' reaeration of the start deficit, carbonaceous demand, sediment demand,
                        ' the photosynthesis terms, and nitrogenous demand.
                        Deficit(1) = ODSat(UIDLink) - LnkOD(UIDLink, 1)
                        ' Every exponential shares the travel time length·1000 / (velocity·86400)
                        ' in days. For the first term alone, Deficit(1) = 2, K2T = 2.8 and t =
                        ' 0.231 leave 2·exp(−0.648) ≈ 1.05 at the end.
                        Deficit(2) = Deficit(1) * Exp(-K2T * ComprCalcKm * 1000 / (Veloc(UIDLink) * 86400)) + _
                            K1(UIDLink) * LnkDBO(UIDLink, 1) / (K2T - KrDBO(UIDLink)) * _
                            (Exp(-KrDBO(UIDLink) * ComprCalcKm * 1000 / (Veloc(UIDLink) * 86400)) - Exp(-K2T * ComprCalcKm * 1000 / (Veloc(UIDLink) * 86400))) + _
                            SODT / Prof(UIDLink) / K2T * (1 - Exp(-K2T * ComprCalcKm * 1000 / (Veloc(UIDLink) * 86400))) + _
                            K1(UIDLink) * NFoto / (KrDBO(UIDLink) * K2T) * (1 - Exp(-K2T * ComprCalcKm * 1000 / (Veloc(UIDLink) * 86400))) - _
                            K1(UIDLink) * NFoto / (KrDBO(UIDLink) * (K2T - KrDBO(UIDLink))) * _
                            (Exp(-KrDBO(UIDLink) * ComprCalcKm * 1000 / (Veloc(UIDLink) * 86400)) - Exp(-K2T * ComprCalcKm * 1000 / (Veloc(UIDLink) * 86400))) + _
                            KAmon(UIDLink) * SomaNitro / (K2T - KAmon(UIDLink)) * _
                            (Exp(-KAmon(UIDLink) * ComprCalcKm * 1000 / (Veloc(UIDLink) * 86400)) - Exp(-K2T * ComprCalcKm * 1000 / (Veloc(UIDLink) * 86400)))
                        ' End oxygen is saturation minus the end deficit, capped at saturation. A
                        ' result of zero or below is handled by the anoxic search below.
                        LnkOD(UIDLink, 2) = ODSat(UIDLink) - Deficit(2)
                        If LnkOD(UIDLink, 2) >= ODSat(UIDLink) Then
                            LnkOD(UIDLink, 2) = ODSat(UIDLink)
                        End If
                        ' When oxygen would fall to zero or below, end oxygen is pinned at 0. The
                        ' link is then walked from its start in 0.01 km steps to find where oxygen
                        ' first reaches zero, using a reduced deficit with only reaeration and
                        ' decomposition (K1).
                        If LnkOD(UIDLink, 2) <= 0 Then
                            LnkOD(UIDLink, 2) = 0
                            XL = 0
                            ValBase = 0
                            ValInc = 0.01
                            Do
                                ValBase += ValInc
                                DeficitAux = Deficit(1) * Exp(-K2T * ValBase * 1000 / (Veloc(UIDLink) * 86400)) + _
                                    K1(UIDLink) * LnkDBO(UIDLink, 1) / (K2T - K1(UIDLink)) * _
                                    (Exp(-K1(UIDLink) * ValBase * 1000 / (Veloc(UIDLink) * 86400)) - Exp(-K2T * ValBase * 1000 / (Veloc(UIDLink) * 86400)))
                                ' Stops at the first step whose reduced deficit reaches
                                ' saturation, meaning zero oxygen, and leaves ValBase at that
                                ' distance. Otherwise the walk ends at the link length.
                                If ODSat(UIDLink) - DeficitAux <= 0 Then Exit Do
                                If ValBase = ComprCalcKm Then
                                    Deficit(2) = AONC * Exp(-K2T * ValBase * 1000 / (Veloc(UIDLink) * 86400)) + _
                                        K1(UIDLink) * LnkDBO(UIDLink, 1) / (K2T - KrDBO(UIDLink)) * _
                                        (Exp(-KrDBO(UIDLink) * ValBase * 1000 / (Veloc(UIDLink) * 86400)) - Exp(-K2T * ValBase * 1000 / (Veloc(UIDLink) * 86400)))
                                    LnkOD(UIDLink, 2) = ODSat(UIDLink) - Deficit(2)
                                End If
                                If ValBase >= ComprCalcKm Then Exit Do
                            Loop
                            If ODSat(UIDLink) - DeficitAux <= 0 Then
                                ' At the zero-oxygen point, XIni is the travel time and BAux the
                                ' BOD left after K1 decay. While oxygen stays at zero, BOD is
                                ' treated as consumed at the constant rate K2T·ODSat, the
                                ' reaeration supply, so LReal is BAux minus that rate times the
                                ' anoxic time.
                                XIni = ValBase * 1000 / (Veloc(UIDLink) * 86400)
                                BAux = LnkDBO(UIDLink, 1) * Exp(-K1(UIDLink) * ValBase * 1000 / (Veloc(UIDLink) * 86400))
                                ' Xv is the travel time at which the anoxic stretch ends, and XL
                                ' is its distance in km. The stretch is cut at the link end, in
                                ' which case LReal becomes the end BOD.
                                Xv = XIni + 1 / K1(UIDLink) * (K1(UIDLink) * BAux - K2T * ODSat(UIDLink)) / (K2T * ODSat(UIDLink))
                                XL = Xv * Veloc(UIDLink) * 86400 / 1000
                                If XL > ComprCalcKm Then
                                    XL = ComprCalcKm
                                    Xv = XL / (Veloc(UIDLink) * 86400 / 1000)
                                End If
                                LReal = BAux - K2T * ODSat(UIDLink) * (Xv - XIni)
                                LnkDBO(UIDLink, 2) = LReal
                            End If

                            ' If oxygen recovers inside the link, the rest of the link restarts at
                            ' XContr with BOD LContr and a deficit equal to saturation (zero
                            ' oxygen). Over the remaining length, BOD then decays with KrDBO and
                            ' oxygen recovers through the decomposition and reaeration terms.
                            If XL < ComprCalcKm And XL <> 0 Then
                                LContr = LReal
                                XContr = XL
                                AONC = ODSat(UIDLink)
                                LnkDBO(UIDLink, 2) = LContr * Exp(-KrDBO(UIDLink) * (ComprCalcKm - XContr) * 1000 / (Veloc(UIDLink) * 86400))
                                Deficit(2) = AONC * Exp(-K2T * (ComprCalcKm - XContr) * 1000 / (Veloc(UIDLink) * 86400)) + _
                                    K1(UIDLink) * LContr / (K2T - KrDBO(UIDLink)) * _
                                    (Exp(-KrDBO(UIDLink) * (ComprCalcKm - XContr) * 1000 / (Veloc(UIDLink) * 86400)) - Exp(-K2T * (ComprCalcKm - XContr) * 1000 / (Veloc(UIDLink) * 86400)))
                                LnkOD(UIDLink, 2) = ODSat(UIDLink) - Deficit(2)
                            End If
                        End If
                    End If
                End If
            Next

            ' Called once every link has been computed and before any result row is written.
            ApagaResultados(2)

            FrmCalc.LblCalc.Text = "Salvando resultados dos pontos..."
            FrmCalc.Refresh()

            ' ExistePto marks the point numbers present in any of the three point tables. Only
            ' those get a Qual_ResulPto row, so unused numbers between 1 and NDem are skipped, and
            ' point 0 is never saved.
            For I = 1 To 3
                Tabela = NomeTabela(I)
                Limnol = New OleDbCommand("SELECT NumPonto FROM " & _
                                          Tabela & "_FEA ORDER BY NumPonto", _
                                          ConTk_Link_FEA)
                Limnol_Record = Limnol.ExecuteReader()
                With Limnol_Record
                    While .Read()
                        If Not .IsDBNull(0) Then
                            ExistePto(CInt(Limnol_Record(0))) = True
                        End If
                    End While
                    .Close()
                End With
                Limnol.Dispose()
            Next
            For I = 1 To NDem
                If ExistePto(I) Then
                    ' OleDb parameters are positional, so the @ names only document order and the
                    ' AddWithValue calls must match the column list one for one. PtoOD holds the
                    ' aerated value for non-reservoir nodes that start a link with flow when
                    ' oxygen is simulated.
                    StrSQL = "INSERT INTO Qual_ResulPto" & _
                                " (NumPto, Lanc, ConcColi, ConcFosf, ConcDBO, ConcOD," & _
                                " ConcTDS, ConcAlgas, ConcNitro, ConcAmonia, ConcNitri," & _
                                " ConcNitra, ConcTemp) VALUES (@A, @B, @C, @D, @E," & _
                                " @F, @G, @H, @I, @J, @K, @L, @M)"
                    Limnol = New OleDbCommand(StrSQL, ConTk_Link_FEA)
                    With Limnol.Parameters
                        .Clear()
                        .AddWithValue("@A", CObj(I))
                        .AddWithValue("@B", CObj(PtoLanc(I)))
                        .AddWithValue("@C", CObj(PtoColi(I)))
                        .AddWithValue("@D", CObj(PtoFosf(I)))
                        .AddWithValue("@E", CObj(PtoDBO(I)))
                        .AddWithValue("@F", CObj(PtoOD(I)))
                        .AddWithValue("@G", CObj(PtoTDS(I)))
                        .AddWithValue("@H", CObj(PtoAlgas(I)))
                        .AddWithValue("@I", CObj(PtoNitro(I)))
                        .AddWithValue("@J", CObj(PtoAmonia(I)))
                        .AddWithValue("@K", CObj(PtoNitri(I)))
                        .AddWithValue("@L", CObj(PtoNitra(I)))
                        .AddWithValue("@M", CObj(PtoTemp(I)))
                    End With
                    Limnol.ExecuteNonQuery()
                    Limnol.Dispose()
                End If
            Next

            FrmCalc.LblCalc.Text = "Salvando resultados dos links..."
            FrmCalc.Refresh()
            Limnol = New OleDbCommand("SELECT UID FROM Tk_Link_FEA ORDER BY UID", _
                                      ConTk_Link_FEA)
            Limnol_Record = Limnol.ExecuteReader()
            With Limnol_Record
                While .Read()
                    If Not .IsDBNull(0) Then
                        ExisteLnk(CInt(Limnol_Record(0))) = True
                    End If
                End While
                .Close()
            End With
            Limnol.Dispose()
            ' A row is written for each existing UID from 1 to ArcoMax, with ODSat as ConcODOS,
            ' velocity as V and depth as H. Links without flow save zero start values and zero V
            ' and H.
            For I = 1 To ArcoMax
                If ExisteLnk(I) Then
                    StrSQL = "INSERT INTO Qual_ResulLnk" & _
                                " (NumLnk, ConcColiIni, ConcColiFim, ConcFosfIni," & _
                                " ConcFosfFim, ConcDBOIni, ConcDBOFim, ConcODIni, ConcODFim," & _
                                " ConcODOS, ConcTDSIni, ConcTDSFim, ConcAlgasIni," & _
                                " ConcAlgasFim, ConcNitroIni, ConcNitroFim, ConcAmoniaIni," & _
                                " ConcAmoniaFim, ConcNitriIni, ConcNitriFim, ConcNitraIni," & _
                                " ConcNitraFim, ConcTempIni, ConcTempFim, V, H)" & _
                                " VALUES (@A, @B, @C, @D, @E, @F, @G, @H, @I, @J, @K, @L," & _
                                " @M, @N, @O, @P, @Q, @R, @S, @T, @U, @V, @W, @X, @Y, @Z)"
                    Limnol = New OleDbCommand(StrSQL, ConTk_Link_FEA)
                    With Limnol.Parameters
                        .Clear()
                        .AddWithValue("@A", CObj(I))
                        .AddWithValue("@B", CObj(LnkColi(I, 1)))
                        .AddWithValue("@C", CObj(LnkColi(I, 2)))
                        .AddWithValue("@D", CObj(LnkFosf(I, 1)))
                        .AddWithValue("@E", CObj(LnkFosf(I, 2)))
                        .AddWithValue("@F", CObj(LnkDBO(I, 1)))
                        .AddWithValue("@G", CObj(LnkDBO(I, 2)))
                        .AddWithValue("@H", CObj(LnkOD(I, 1)))
                        .AddWithValue("@I", CObj(LnkOD(I, 2)))
                        .AddWithValue("@J", CObj(ODSat(I)))
                        .AddWithValue("@K", CObj(LnkTDS(I, 1)))
                        .AddWithValue("@L", CObj(LnkTDS(I, 2)))
                        .AddWithValue("@M", CObj(LnkAlgas(I, 1)))
                        .AddWithValue("@N", CObj(LnkAlgas(I, 2)))
                        .AddWithValue("@O", CObj(LnkNitro(I, 1)))
                        .AddWithValue("@P", CObj(LnkNitro(I, 2)))
                        .AddWithValue("@Q", CObj(LnkAmonia(I, 1)))
                        .AddWithValue("@R", CObj(LnkAmonia(I, 2)))
                        .AddWithValue("@S", CObj(LnkNitri(I, 1)))
                        .AddWithValue("@T", CObj(LnkNitri(I, 2)))
                        .AddWithValue("@U", CObj(LnkNitra(I, 1)))
                        .AddWithValue("@V", CObj(LnkNitra(I, 2)))
                        .AddWithValue("@W", CObj(LnkTemp(I, 1)))
                        .AddWithValue("@X", CObj(LnkTemp(I, 2)))
                        .AddWithValue("@Y", CObj(Veloc(I)))
                        .AddWithValue("@Z", CObj(Prof(I)))
                    End With
                    Limnol.ExecuteNonQuery()
                    Limnol.Dispose()
                End If
            Next
            ConTk_Link_FEA.Close()

            ' These flags are set only after every insert has succeeded, so a failure partway
            ' through leaves both flags as they were.
            Tk_G.TemResulQual = True
            flagPrecisaSalvar = True
            FrmCalc.Cursor = Cursors.Default
            FrmCalc.Close()
            Return True
        Catch ex As Exception
            ' Any exception from the calculation or the database work lands here. The form is
            ' closed, the message shows the exception text, and the function returns False.
            FrmCalc.Cursor = Cursors.Default
            FrmCalc.Close()
            MessageBox.Show("Erro na Rotina CalculaQual." & System.Environment.NewLine & ex.Message, "Mensagem de Erro", _
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the normal depth at which Manning's discharge for the trapezoid matches Q, found by
    ''' a Fibonacci line search over depths 0 to 100. Fibonaccirov is the lower bound (0 as a fresh
    ''' Single) and Alt the upper bound. Each step drops the part of the bracket beyond the probe
    ''' whose discharge misses Q by more.
    ''' </summary>
    Private Function Fibonacci(ByVal Q As Single, _
                               ByVal nMan As Single, _
                               ByVal Decliv As Single, _
                               ByVal Base As Single, _
                               ByVal T1 As Single, _
                               ByVal T2 As Single) As Single

        'Procedimento que determina a altura normal correspondente a uma
        'determinada vazão de referência, admitindo seção trapezoidal.
        'A vazão é calculada pela equação de Manning.
        'Q = Vazão de referência (m3/s)

        Dim Razao1 As Single 'Diferença de vazões do critério de Fibonacci
        Dim Fibonaccirov As Single
        Dim I, IMax As Integer
        Dim N1, DeltaN, NES, NID, WP As Single
        Dim FIBO(), NAlt, TRap As Single
        Dim QEst, Lim, Alt As Single
        Dim Hz As Integer
        ' The loop needs IMax − Hz − 2 ≥ 0 after each step, so IMax 50 allows at most 49 steps.
        ' Alt 100 is the largest depth searched.
        IMax = 50
        Alt = 100
        ReDim FIBO(IMax)
        'Cálculo dos fatores para o critério de Fibonacci:
        FIBO(0) = 1
        ' FIBO(0) = FIBO(1) = 1, and each later term is the sum of the two before it: 1, 1, 2, 3,
        ' 5, 8 and so on.
        FIBO(1) = 1
        For I = 2 To IMax
            FIBO(I) = FIBO(I - 1) + FIBO(I - 2)
        Next
        'Inicializando as variáveis antes do início do loop:
        Hz = 0
        'Precisão exigida na determinação da altura normal (normal depth)
        'para uma vazão e uma seção transversal determinada:
        DeltaN = 0.0000000001
        ' NAlt is the length the next pair of probes is placed in. On the first step N1 =
        ' FIBO(48)/FIBO(50)·100 ≈ 38.2, so the probes sit at 38.2 and 61.8.
        NAlt = Alt
        Do
            'Início do loop
            N1 = FIBO(IMax - Hz - 2) / FIBO(IMax - Hz) * NAlt
            ' NES probes above the lower bound and NID below the upper bound. Each probe gives how
            ' far the Manning discharge is from Q: A / n * (A / P)^(2/3) * S^0.5. The wetted
            ' perimeter uses sqrt(1 + T^2) per side.
            NES = Fibonaccirov + N1
            NID = Alt - N1
            TRap = Base * NES + T1 * NES ^ 2 / 2 + T2 * NES ^ 2 / 2
            WP = Base + NES * (1 + T1 ^ 2) ^ 0.5 + NES * (1 + T2 ^ 2) ^ 0.5
            ' QEst and Lim are the absolute discharge mismatches at NES and NID, respectively.
            QEst = Abs(TRap / nMan * (TRap / WP) ^ 0.6666666666666666 * Decliv ^ 0.5 - Q)
            TRap = Base * NID + T1 * NID ^ 2 / 2 + T2 * NID ^ 2 / 2
            WP = Base + NID * (1 + T1 ^ 2) ^ 0.5 + NID * (1 + T2 ^ 2) ^ 0.5
            Lim = Abs(TRap / nMan * (TRap / WP) ^ 0.6666666666666666 * Decliv ^ 0.5 - Q)
            'Cálculo da diferença de vazões:
            Razao1 = QEst - Lim

            'Cálculo dos novos limites do intervalo:
            If Lim > QEst Then
                ' The next step length is NID − NES, the gap between the two probes. The loop ends
                ' once both mismatches agree within DeltaN or the table runs out, and the lower
                ' probe NES of the last step is returned.
                Alt = NID
            Else
                Fibonaccirov = NES
            End If
            'Cálculo da nova diferença a analisar:
            NAlt = NID - NES
            'Computa a iteração:
            Hz = Hz + 1
        Loop While Abs(Razao1) > DeltaN And IMax - Hz - 2 >= 0
        Fibonacci = NES
    End Function

    ''' <summary>
    ''' Orders M1 into M2 recursively. Each call places one link in row Cont, marks it in M1 column
    ''' 4, and calls itself with Cont + 1 until all NLink rows are placed, so the recursion goes
    ''' NLink calls deep.
    ''' </summary>
    Private Sub Hierarquia(ByVal Cont As Integer, ByVal NLink As Integer)

        Dim I1, i2 As Integer
        Dim DarCerto As Boolean

        ' Example: UID 1 runs 2→3 and UID 2 runs 1→2. The first call rejects row 1, because UID 2
        ' ends at node 2 and is unplaced, and accepts row 2. The next call accepts row 1, since
        ' the link ending at node 2 is now placed. M2 becomes UID 2, then UID 1.
        I1 = 1
        DarCerto = False
        ' A candidate row I1 is accepted only after a full pass finds no unplaced link ending at
        ' its start node. A conflict or an already placed candidate moves I1 to the next row, which
        ' a new pass checks. The network must have no closed loop, or no row ever qualifies.
        While DarCerto = False
            DarCerto = True
            For i2 = 1 To NLink
                If M1(I1, 2) = M1(i2, 3) And M1(i2, 4) = 0 Then
                    DarCerto = False
                    I1 = I1 + 1
                End If
                ' The placed check uses the current I1, which may already have moved in this same
                ' pass. I1 never goes back within a call, so each call scans candidate rows
                ' forward from row 1.
                If M1(I1, 4) = 1 Then
                    DarCerto = False
                    I1 = I1 + 1
                End If
            Next
        End While
        ' M2 takes the UID, start node and end node of the accepted row.
        M2(Cont, 1) = M1(I1, 1)
        M2(Cont, 2) = M1(I1, 2)
        M2(Cont, 3) = M1(I1, 3)
        M1(I1, 4) = 1
        DarCerto = True
        ' Looks for any row still unplaced; if none is left, the recursion stops.
        For i2 = 1 To NLink
            If M1(i2, 4) = 0 Then
                DarCerto = False
            End If
        Next
        Cont = Cont + 1
        If DarCerto = False Then
            Hierarquia(Cont, NLink)
        End If
    End Sub
    ''' <summary>
    ''' Lays out a one-column sheet with a hidden column header. Qual 1, 3 and 4 give 11 rows
    ''' labelled with the quality variables and their units; Qual 2 gives 4 rows for coliforms,
    ''' phosphorus, BOD and nitrogen. RowCount is set first, so every row header index used by the
    ''' labels exists.
    ''' </summary>
    Public Sub MontaPlanLancTratCond(ByVal QualPlanSheet As SheetView, _
                                     ByVal Qual As Integer)
        'Qual = 1: lançamentos e tratamentos (células numéricas com 2 decimais)
        'Qual = 2: parâmetros ambientais (células numéricas com 3 decimais)
        'Qual = 3: tabela de classificação (células numéricas com 2 decimais)
        'Qual = 4: lançamentos e tratamentos alternativos (células numéricas com 2 decimais)
        With QualPlanSheet
            .ColumnCount = 1
            Select Case Qual
                Case 1, 3, 4 : .RowCount = 11
                Case 2 : .RowCount = 4
            End Select
            ' Resets the whole new range before the labels, cell types and values are applied.
            .ClearRange(0, 0, .RowCount, .ColumnCount, True)
            .ColumnHeader.Visible = False

            .RowHeader.Columns(0).Width = 120
            .Columns(0).Width = 120

            Select Case Qual
                Case 1, 3, 4
                    .RowHeader.Cells(0, 0).Text = "Coliformes (N/100ml):"
                    .RowHeader.Cells(1, 0).Text = "Fósforo (mg/l):"
                    .RowHeader.Cells(2, 0).Text = "DBO (mg/l):"
                    .RowHeader.Cells(3, 0).Text = "OD (mg/l):"
                    .RowHeader.Cells(4, 0).Text = "TDS (mg/l):"
                    .RowHeader.Cells(5, 0).Text = "Algas (mgChla/l):"
                    .RowHeader.Cells(6, 0).Text = "Nitrogênio (mg/l):"
                    .RowHeader.Cells(7, 0).Text = "Amônia (mg/l):"
                    .RowHeader.Cells(8, 0).Text = "Nitrito (mg/l):"
                    .RowHeader.Cells(9, 0).Text = "Nitrato (mg/l):"
                    .RowHeader.Cells(10, 0).Text = "Temperatura (°C):"
                Case 2
                    .RowHeader.Cells(0, 0).Text = "Coliformes:"
                    .RowHeader.Cells(1, 0).Text = "Fósforo:"
                    .RowHeader.Cells(2, 0).Text = "DBO:"
                    .RowHeader.Cells(3, 0).Text = "Nitrogênio:"
            End Select

            ' Every value cell is centered and white. Qual 2 uses CellNum03 and the other layouts
            ' use CellNum02.
            With .Cells(0, 0, .RowCount - 1, .ColumnCount - 1)
                .HorizontalAlignment = CellHorizontalAlignment.Center
                .VerticalAlignment = CellVerticalAlignment.Center
                .BackColor = Color.White
                Select Case Qual
                    Case 1, 3, 4
                        .CellType = CellNum02
                    Case 2
                        .CellType = CellNum03
                End Select
                ' Every cell starts at 0, so a sheet reused for another record shows zeros until
                ' values are loaded into it.
                .Value = 0
            End With

        End With

    End Sub

    ''' <summary>
    ''' Builds the 11 × 5 class table. Rows are the same quality variables as in
    ''' MontaPlanLancTratCond, and the columns are the special class and classes 1 to 4. All cells
    ''' are locked, centered, zeroed and given CellNum02.
    ''' </summary>
    Public Sub MontaPlanClasses(ByVal QualPlanSheet As SheetView)

        With QualPlanSheet
            .ColumnCount = 5
            .RowCount = 11
            .ClearRange(0, 0, .RowCount, .ColumnCount, True)
            ' Locking is applied to the whole grid as soon as its size is set, before the labels
            ' and widths.
            .Cells(0, 0, .RowCount - 1, .ColumnCount - 1).Locked = True

            .RowHeader.Cells(0, 0).Text = "Coliformes (N/100ml)"
            .RowHeader.Cells(1, 0).Text = "Fósforo (mg/l)"
            .RowHeader.Cells(2, 0).Text = "DBO (mg/l)"
            .RowHeader.Cells(3, 0).Text = "OD (mg/l)"
            .RowHeader.Cells(4, 0).Text = "TDS (mg/l)"
            .RowHeader.Cells(5, 0).Text = "Algas (mgChla/l)"
            .RowHeader.Cells(6, 0).Text = "Nitrogênio (mg/l)"
            .RowHeader.Cells(7, 0).Text = "Amônia (mg/l)"
            .RowHeader.Cells(8, 0).Text = "Nitrito (mg/l)"
            .RowHeader.Cells(9, 0).Text = "Nitrato (mg/l)"
            .RowHeader.Cells(10, 0).Text = "Temperatura (°C)"

            .RowHeader.Columns(0).Width = 120

            .ColumnHeader.Cells(0, 0).Text = "Classe especial"
            .ColumnHeader.Cells(0, 1).Text = "Classe 1"
            .ColumnHeader.Cells(0, 2).Text = "Classe 2"
            .ColumnHeader.Cells(0, 3).Text = "Classe 3"
            .ColumnHeader.Cells(0, 4).Text = "Classe 4"

            Dim I As Integer

            For I = 0 To .ColumnCount - 1
                .Columns(I).Width = 92
            Next

            With .Cells(0, 0, .RowCount - 1, .ColumnCount - 1)
                .HorizontalAlignment = CellHorizontalAlignment.Center
                .VerticalAlignment = CellVerticalAlignment.Center
                .BackColor = Color.White
                .CellType = CellNum02
                .Value = 0
            End With

        End With

    End Sub
    ''' <summary>
    ''' Lays out one-column link data sheets for five groups: general geometry, coliform and
    ''' phosphorus decay, BOD and oxygen, algae, and nitrogen. The row count and row header width
    ''' depend on the group, and each row is labelled and given a numeric or combo cell type.
    ''' </summary>
    Public Sub MontaPlanFrmDadLnk(ByVal QualPlanSheet As SheetView, _
                                  ByVal Qual As Integer)

        'Qual = 1: dados gerais (células numéricas com 2 decimais)
        'Qual = 2: coliformes e fósforo (células numéricas com 2 decimais)
        'Qual = 3: DBO e OD (células numéricas com 2 decimais)
        'Qual = 4: algas (células numéricas com 2 decimais)
        'Qual = 5: Nitrogenio (células numéricas com 2 decimais)
        With QualPlanSheet
            Dim I As Integer
            Dim Opcoes() As String
            Dim Opcoes2() As String

            .ColumnCount = 1
            Select Case Qual
                Case 1
                    .RowCount = 10
                Case 2
                    .RowCount = 2
                Case 3
                    .RowCount = 5
                Case 4
                    .RowCount = 11
                Case 5
                    .RowCount = 6
            End Select
            .ClearRange(0, 0, .RowCount, .ColumnCount, True)
            .ColumnHeader.Visible = False
            ' Row header widths grow with the label lengths of each group, from 160 for group 1 to
            ' 360 for the long algae labels.
            Select Case Qual
                Case 1 : .RowHeader.Columns(0).Width = 160
                Case 2, 3 : .RowHeader.Columns(0).Width = 260
                Case 4 : .RowHeader.Columns(0).Width = 360
                Case 5 : .RowHeader.Columns(0).Width = 240
            End Select
            .Columns(0).Width = 120

            Select Case Qual
                Case 1
                    .RowHeader.Cells(0, 0).Text = "Comprimento geográfico (km):"
                    .RowHeader.Cells(1, 0).Text = "Comprimento de cálculo (km):"
                    .RowHeader.Cells(2, 0).Text = "Base menor (m):"
                    .RowHeader.Cells(3, 0).Text = "Declividade do canal (m/m):"
                    .RowHeader.Cells(4, 0).Text = "n de Manning:"
                    .RowHeader.Cells(5, 0).Text = "Velocidade (m/s):"
                    .RowHeader.Cells(6, 0).Text = "Classificação do rio:"
                    .RowHeader.Cells(7, 0).Text = "Altitude da bacia (m):"
                    .RowHeader.Cells(8, 0).Text = "T1:"
                    .RowHeader.Cells(9, 0).Text = "T2:"
                Case 2
                    .RowHeader.Cells(0, 0).Text = "Coeficiente de decaimento de coliformes (1/dia):"
                    .RowHeader.Cells(1, 0).Text = "Coeficiente de decaimento do fósforo (1/dia):"
                Case 3
                    .RowHeader.Cells(0, 0).Text = "Taxa de decaimento da DBO (1/dia):"
                    .RowHeader.Cells(1, 0).Text = "Taxa de sedimentação da DBO (1/dia):"
                    .RowHeader.Cells(2, 0).Text = "Fórmula do coeficiente de reaeração:"
                    .RowHeader.Cells(3, 0).Text = "Coeficiente de reaeração (1/dia):"
                    .RowHeader.Cells(4, 0).Text = "Demanda de oxigênio do sedimento (g/m² dia):"
                Case 4
                    .RowHeader.Cells(0, 0).Text = "Taxa de crescimento máximo das algas (1/dia):"
                    .RowHeader.Cells(1, 0).Text = "Taxa de respiração das algas (1/dia):"
                    .RowHeader.Cells(2, 0).Text = "Velocidade de sedimentação do fitoplâncton (m/dia):"
                    .RowHeader.Cells(3, 0).Text = "Produção de oxigênio pelo crescimento das algas:"
                    .RowHeader.Cells(4, 0).Text = "Consumo de oxigênio pela respiração das algas:"
                    .RowHeader.Cells(5, 0).Text = "Presença de nitrogênio (mg N/mg A):"
                    .RowHeader.Cells(6, 0).Text = "Presença de fósforo (mg P/mg A):"
                    .RowHeader.Cells(7, 0).Text = "Fator da luz disponível para fotossíntese:"
                    .RowHeader.Cells(8, 0).Text = "Profundidade do disco de Secchi (m):"
                    .RowHeader.Cells(9, 0).Text = "Intensidade média da luz do dia (ly/dia):"
                    .RowHeader.Cells(10, 0).Text = "Intensidade da luz para o desenvolvimento ótimo das algas (ly/dia):"
                Case 5
                    .RowHeader.Cells(0, 0).Text = "Taxa de reação do nitrogênio orgânico (1/dia):"
                    .RowHeader.Cells(1, 0).Text = "Taxa de reação da amônia (1/dia):"
                    .RowHeader.Cells(2, 0).Text = "Taxa de reação do nitrito (1/dia):"
                    .RowHeader.Cells(3, 0).Text = "Coeficiente do fator de nitrificação:"
                    .RowHeader.Cells(4, 0).Text = "Coeficiente de meia saturação do nitrogênio:"
                    .RowHeader.Cells(5, 0).Text = "Coeficiente de meia saturação do fósforo:"
            End Select

            With .Cells(0, 0, .RowCount - 1, .ColumnCount - 1)
                .HorizontalAlignment = CellHorizontalAlignment.Center
                .VerticalAlignment = CellVerticalAlignment.Center
                .BackColor = Color.White
            End With
            ' Group 1 uses CellNum04 for the slope row and a class combo for row 6. The combo row
            ' gets no initial value.
            Select Case Qual
                Case 1
                    For I = 0 To .RowCount - 1
                        With .Cells(I, 0)
                            Select Case I
                                Case 0, 1, 2, 4, 5, 7, 8, 9
                                    .CellType = CellNum02
                                    .Value = 0
                                Case 3
                                    .CellType = CellNum04
                                    .Value = 0
                                Case 6
                                    .CellType = CellCmbCaracClasse
                                    ReDim Opcoes(4)
                                    Opcoes(0) = "Especial"
                                    Opcoes(1) = "Classe 1"
                                    Opcoes(2) = "Classe 2"
                                    Opcoes(3) = "Classe 3"
                                    Opcoes(4) = "Classe 4"
                                    ' The class combo offers five entries in the same order as the
                                    ' class columns of MontaPlanClasses, with index 0 being the
                                    ' special class.
                                    CellCmbCaracClasse.Items = Opcoes
                            End Select
                        End With
                    Next
                Case 2, 4
                    For I = 0 To .RowCount - 1
                        With .Cells(I, 0)
                            .CellType = CellNum02
                            .Value = 0
                        End With
                    Next
                Case 3
                    For I = 0 To .RowCount - 1
                        With .Cells(I, 0)
                            Select Case I
                                Case 0, 1, 3, 4
                                    .CellType = CellNum02
                                    .Value = 0
                                Case 2
                                    ' The reaeration formula combo lists five options. Row 2 gets
                                    ' no initial value.
                                    .CellType = CellCmbDboOdFormulaK2
                                    ReDim Opcoes2(4)
                                    Opcoes2(0) = "Churchill et al."
                                    Opcoes2(1) = "O'Connor e Dobbins"
                                    Opcoes2(2) = "Owens et al."
                                    Opcoes2(3) = "Langbien e Durum"
                                    Opcoes2(4) = "Manual"
                                    CellCmbDboOdFormulaK2.Items = Opcoes2
                            End Select
                        End With
                    Next
                Case 5
                    For I = 0 To .RowCount - 1
                        With .Cells(I, 0)
                            Select Case I
                                Case 0, 1, 2, 3, 4
                                    .CellType = CellNum02
                                Case 5
                                    .CellType = CellNum04
                            End Select
                            ' In group 5 the value is set after the Select, so every row,
                            ' including the CellNum04 row, starts at 0.
                            .Value = 0
                        End With
                    Next
            End Select
        End With
    End Sub

End Module
