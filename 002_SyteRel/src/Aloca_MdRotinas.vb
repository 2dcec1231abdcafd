Option Strict Off
Option Explicit On
Imports System.Data
Imports System.Data.OleDb
Imports System.Globalization
Imports System.IO
Imports TatukGIS.NDK
Imports PelsaVex.Uteis.FuncoesComuns
Imports System.Windows.Forms
Imports System.Math
Imports SyteRel.Comum.Comum_MdVariaveis
Imports SyteRel.Comum.Comum_MdRotinas
''' <summary>
''' Computes a flow allocation for a network stored in database tables of junction, reservoir and
''' demand points plus links, by handing the network to an external solver program and storing what
''' it returns. CalculaAloca drives the sequence: it prepares the inflow columns in the database,
''' builds shared arrays that map each NumPonto and link UID to a sequential file position, has
''' GravaArqDados (through MontaVarArqDados) write the solver input, swaps decimal separators, runs
''' the program, checks its end flag, parses results with LeArqOut and stores them with SalvaResul.
''' The position arrays must be filled before any file is written or read, because both directions
''' of the mapping go through them. Point and link data live in shared arrays indexed directly by
''' NumPonto and UID, and the result arrays are sized from the largest of each. Each stage shows its
''' own error and returns False, and CalculaAloca stops at the first False.
''' </summary>
Module Aloca_MdRotinas

    ''' <summary>
    ''' Returns True only after the results are saved; every early Exit Function, whether from an
    ''' empty table, a failed stage or a solver reporting no solution, leaves the Boolean default of
    ''' False.
    ''' </summary>
    Public Function CalculaAloca( _
           ByVal QualVW As TGIS_ViewerWnd) As Boolean
        '
        Const MSG_NAO_EXISTE_SOLUCAO As String = _
            "Não existe solução possível utilizando o algoritmo Out-of-Kilter !!!"
        '
        Dim Atencao As Integer
        ' The progress form is created before the Try so the Catch can close it.
        Dim Arq_Dados As New frmCalculoAlocacao
        Dim I As Integer, J As Integer, Npto As Integer, Nlnk As Integer, NumNo As Integer, TotA As Integer
        Dim TotNo_Link As Integer, TotNo_Res As Integer, TotNo_Dem As Integer
        Dim NomVar(3) As String
        Dim NumPtoLnk() As Integer
        Dim VazaoLnk() As Double
        Dim VerN(3) As String
        Dim NomArq As String
        Dim CnxBco As OleDbConnection
        Dim CmdBco As OleDbCommand
        Dim rdrBco As OleDbDataReader
        Dim Transaction As OleDbTransaction
        Dim TotPtoBD As Integer
        '
        Dim ExecutavelDir As New IO.FileInfo(Application.ExecutablePath)
        ' Keeps the trailing backslash, because every file name below is appended to this path
        ' directly.
        PathExeAloca = ExecutavelDir.DirectoryName & "\"
        '
        VerN(1) = "Tk_No_FEA" : VerN(2) = "Tk_Res_FEA"
        VerN(3) = "Tk_Dem_FEA"
        ' NomVar pairs with VerN by index: junctions and demands receive the summed link inflow in
        ' Qnat, reservoirs receive it in QnatRef.
        NomVar(1) = "Qnat" : NomVar(2) = "QnatRef"
        NomVar(3) = "Qnat"
        FlagDesenha = Flag.NaoDesenha
        '
        Try
            '
            CnxBco = New OleDbConnection(CnxString)
            ' One connection serves every count, update and listing below, and it is closed before
            ' the files are built.
            CnxBco.Open()
            '
            For I = 1 To 3
                ' Counts the junction, reservoir and demand tables in that order; the checks after
                ' each count stop the run when reservoirs or demands are empty, while an empty
                ' junction table is allowed.
                CmdBco = New OleDbCommand("SELECT COUNT (*) FROM " & VerN(I), CnxBco)
                rdrBco = CmdBco.ExecuteReader
                '
                If rdrBco.Read Then
                    Select Case I
                        ' The COUNT value arrives as an Object and becomes an Integer through
                        ' implicit conversion, which Option Strict Off permits.
                        Case 1 : TotNo_Link = rdrBco.Item(0)
                        Case 2 : TotNo_Res = rdrBco.Item(0)
                        Case 3 : TotNo_Dem = rdrBco.Item(0)
                    End Select
                End If
                '
                rdrBco.Close()
                CmdBco.Dispose()
                '
                If I = 2 And TotNo_Res = 0 Then
                    MessageBox.Show("Para efetuar os cálculos é necessário que exista " &
                            "pelo menos um reservatório.",
                            "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    CnxBco.Close()
                    Exit Function
                ElseIf I = 3 And TotNo_Dem = 0 Then
                    MessageBox.Show("Para efetuar os cálculos é necessário que exista " &
                            "pelo menos uma demanda.",
                            "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    CnxBco.Close()
                    Exit Function
                End If
                '
            Next
            ' The total number of points across the three tables sizes NumPtoArqDados.
            TotPtoBD = TotNo_Link + TotNo_Res + TotNo_Dem
            ' The link count TotA sizes NumLnkArqDados and is the link total written to the input
            ' file, so at least one link is required.
            CmdBco = New OleDbCommand("SELECT COUNT (*) FROM Tk_Link_FEA", CnxBco)
            rdrBco = CmdBco.ExecuteReader
            '
            If rdrBco.Read Then TotA = rdrBco.Item(0)
            '
            rdrBco.Close()
            CmdBco.Dispose()
            '
            If TotA = 0 Then
                MessageBox.Show("Para efetuar os cálculos é necessário que exista " &
                        "pelo menos um link.",
                        "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                CnxBco.Close()
                Exit Function
            End If
            '
            Arq_Dados.Show()
            ' The progress form is shown only after all the count checks pass, so the early exits
            ' above have no form to close.
            Arq_Dados.Cursor = System.Windows.Forms.Cursors.WaitCursor
            Arq_Dados.LblCalc.Text = "Preparando dados para o cálculo ..."
            Arq_Dados.Refresh()
            '
            For I = 1 To 3
                ' For each point table the flow column is zeroed first and then refilled from the
                ' links, so a point with no incoming link ends at 0 instead of keeping a value
                ' from an earlier run.
                CmdBco = New OleDbCommand
                CmdBco.Connection = CnxBco
                ' Each statement runs in its own transaction, committed at once, so updates
                ' already made stay in place if a later one fails.
                Transaction = CnxBco.BeginTransaction(System.Data.IsolationLevel.ReadCommitted)
                CmdBco.Transaction = Transaction
                '
                If I <> 2 Then
                    CmdBco.CommandText = "UPDATE " & VerN(I) & " SET " & NomVar(I) & " = 0"
                Else
                    ' The reservoir table fills QnatRef but also has its Qnat cleared. Qnat is
                    ' rebuilt after this loop.
                    CmdBco.CommandText = "UPDATE " & VerN(I) & " SET " & NomVar(I) & " = 0, " &
                        "Qnat = 0"
                End If
                CmdBco.ExecuteNonQuery()
                '
                Transaction.Commit()
                CmdBco.Dispose()
                '
                If I > 1 Or (I = 1 And TotNo_Link > 0) Then
                    '
                    CmdBco = New OleDbCommand("SELECT " & VerN(I) & ".NumPonto, SUM(Tk_Link_FEA.Qref) " &
                                "FROM " & VerN(I) & " INNER JOIN Tk_Link_FEA " &
                                "ON " & VerN(I) & ".NumPonto = Tk_Link_FEA.NoFim " &
                                "GROUP BY (" & VerN(I) & ".NumPonto)",
                                CnxBco)
                    '
                    rdrBco = CmdBco.ExecuteReader
                    ' The arrays are cleared for each table so values from the previous table are
                    ' not rewritten. J counts the rows read; J > 0 is checked below because Length
                    ' on Nothing throws.
                    J = 0 : VazaoLnk = Nothing : NumPtoLnk = Nothing
                    '
                    Do While rdrBco.Read
                        ' Each row pairs a point with the sum of Qref over links whose NoFim is
                        ' that point, and a point with no incoming link yields no row. For
                        ' example, two links ending at point 5 with Qref 2.0 and 3.5 give the row
                        ' (5, 5.5). The arrays grow by one per row, so N rows fill indexes 0 to
                        ' N-1.
                        ReDim Preserve NumPtoLnk(J)
                        ReDim Preserve VazaoLnk(J)
                        NumPtoLnk(J) = rdrBco.Item(0)
                        VazaoLnk(J) = rdrBco.Item(1)
                        J += 1
                    Loop
                    '
                    rdrBco.Close()
                    CmdBco.Dispose()
                    '                    
                    If J > 0 Then
                        For J = 0 To NumPtoLnk.Length - 1
                            CmdBco = New OleDbCommand
                            CmdBco.Connection = CnxBco
                            Transaction = CnxBco.BeginTransaction(System.Data.IsolationLevel.ReadCommitted)
                            CmdBco.Transaction = Transaction
                            ' Writes the summed inflow into column NomVar(I) of the point with
                            ' that NumPonto; with the example above, demand point 5 gets Qnat 5.5,
                            ' or a reservoir at point 5 would get QnatRef 5.5.
                            CmdBco.CommandText = "UPDATE " & VerN(I) & " SET " & NomVar(I) &
                                            " = '" & VazaoLnk(J).ToString & "' WHERE NumPonto = " & NumPtoLnk(J).ToString
                            CmdBco.ExecuteNonQuery()
                            Transaction.Commit()
                            CmdBco.Dispose()
                        Next
                    End If
                    '
                End If
            Next
            '
            CmdBco = New OleDbCommand
            CmdBco.Connection = CnxBco
            Transaction = CnxBco.BeginTransaction(System.Data.IsolationLevel.ReadCommitted)
            CmdBco.Transaction = Transaction
            ' This must run after the loop above, which fills QnatRef with the inflow from
            ' incoming links. Reservoir Qnat becomes regulated flow plus that inflow.
            CmdBco.CommandText = "UPDATE Tk_Res_FEA SET Qnat = Qreg + QnatRef"
            ' For a reservoir with Qreg 10 whose incoming links sum to 5.5, Qnat becomes 15.5; a
            ' reservoir with no incoming link keeps QnatRef 0 and gets Qnat equal to Qreg.
            CmdBco.ExecuteNonQuery()
            Transaction.Commit()
            CmdBco.Dispose()
            '
            Dim TotNumPto As Integer = 0
            '
            For I = 1 To 3
                If I > 1 Or (I = 1 And TotNo_Link > 0) Then
                    ' The junction table is skipped when empty because MAX over no rows returns
                    ' NULL, which CInt below could not convert.
                    CmdBco = New OleDbCommand("SELECT MAX(NumPonto) FROM " & VerN(I), CnxBco)
                    rdrBco = CmdBco.ExecuteReader
                    '
                    With rdrBco
                        If .Read Then
                            ' Keeps the highest NumPonto across the tables, not a count; for
                            ' NumPonto values 1, 3, 7 and 12 it is 12 though there are four
                            ' points, and it sizes VarResulPto so it can be indexed directly by
                            ' NumPonto.
                            If CInt(.Item(0)) > TotNumPto Then TotNumPto = .Item(0)
                        End If
                    End With
                    '
                    rdrBco.Close()
                    CmdBco.Dispose()
                End If
            Next
            '
            Dim TotNumLnk As Integer = 0
            '
            CmdBco = New OleDbCommand("SELECT MAX(UID) FROM Tk_Link_FEA", CnxBco)
            rdrBco = CmdBco.ExecuteReader
            '
            With rdrBco
                ' TotNumLnk is the largest UID and sizes DadNlnk and VarResulLnk for direct
                ' indexing by UID; the link check above guarantees MAX is not NULL here.
                If .Read Then TotNumLnk = .Item(0)
            End With
            '
            rdrBco.Close()
            CmdBco.Dispose()
            '
            ReDim NumPtoArqDados(TotPtoBD)
            J = 0
            '
            For I = 1 To 3
                CmdBco = New OleDbCommand("SELECT NumPonto FROM " & VerN(I) & " ORDER BY NumPonto", CnxBco)
                rdrBco = CmdBco.ExecuteReader
                '
                Do While rdrBco.Read
                    J += 1
                    NumPtoArqDados(J) = rdrBco.Item(0)
                Loop
                '
                rdrBco.Close()
                CmdBco.Dispose()
            Next
            '
            ReDim NumLnkArqDados(TotA)
            ' Link positions follow UID order, so UIDs 2, 5 and 9 become positions 1, 2 and 3.
            J = 0
            '
            CmdBco = New OleDbCommand("SELECT UID FROM Tk_Link_FEA ORDER BY UID", CnxBco)
            rdrBco = CmdBco.ExecuteReader
            '
            Do While rdrBco.Read
                J += 1
                NumLnkArqDados(J) = rdrBco.Item(0)
            Loop
            '
            rdrBco.Close()
            CmdBco.Dispose()
            '
            CnxBco.Close()

            ' The result arrays are indexed by NumPonto and UID like DadNpto and DadNlnk, so
            ' LeArqOut has to translate each file position back before storing a value.
            ReDim VarResulLnk(TotNumLnk)
            ReDim VarResulPto(TotNumPto)
            '
            Arq_Dados.LblCalc.Text = "Montando o arquivo de dados:"
            Arq_Dados.Refresh()
            '
            If IO.File.Exists(PathExeAloca & "FimCalc.out") Then IO.File.Delete(PathExeAloca & "FimCalc.out")
            If IO.File.Exists(PathExeAloca & "TesteMls.mls") Then IO.File.Delete(PathExeAloca & "TesteMls.mls")
            If IO.File.Exists(PathExeAloca & "TesteOut.out") Then IO.File.Delete(PathExeAloca & "TesteOut.out")
            If IO.File.Exists(PathExeAloca & "ExecErro.xxx") Then IO.File.Delete(PathExeAloca & "ExecErro.xxx")
            '
            If NomeBcoAcqua.Length > 0 Then
                ' NomeArqTopo is the base name of the input and output files in the program
                ' folder; it comes from NomeBcoAcqua without its extension, passed through
                ' NomeArq_Rota, when that is set, and otherwise from the file name of WorkBco
                ' without extension.
                NomeArqTopo = NomeArq_Rota(NomeBcoAcqua.Substring(0, NomeBcoAcqua.LastIndexOf("."c)), "Nome")
            Else
                NomeArqTopo = New IO.FileInfo(WorkBco).Name
                NomeArqTopo = NomeArqTopo.Substring(0, NomeArqTopo.LastIndexOf("."c))
            End If
            '
            If Not GravaArqDados(TotNumPto, TotNumLnk, TotPtoBD, TotA, TotNo_Res, TotNo_Dem, _
                                 TotNo_Link, Arq_Dados) Then
                ' GravaArqDados has already shown its own message, so this branch only restores
                ' the cursor and closes the form.
                Arq_Dados.Cursor = Cursors.Default
                Arq_Dados.Close()
                Exit Function
            End If
            '
            Arq_Dados.LblCalc.Text = "Preparando o cálculo ..."
            ' GravaArqDados writes numbers with the current culture's separator; mode 1 turns
            ' commas into dots in TesteMls.mls, which is the copy handed to the solver.
            Arq_Dados.Refresh()
            '
            If Not TrocaSeparadorDecimal(PathExeAloca & NomeArqTopo & ".mls", _
                                         PathExeAloca & "TesteMls.mls", 1) Then
                Arq_Dados.Cursor = Cursors.Default
                Arq_Dados.Close()
                Exit Function
            End If
            '
            Arq_Dados.LblCalc.Text = "Calculando ..."
            ' ChamaExecutavel blocks this thread until the solver exits, so the form shows only
            ' the text set by this Refresh meanwhile. The solver writes NomeArqTopo.out, which
            ' mode 2 then converts back to the culture's separator as TesteOut.out for LeArqOut.
            Arq_Dados.Refresh()
            '
            If Not ChamaExecutavel() Then
                Arq_Dados.Cursor = Cursors.Default
                Arq_Dados.Close()
                Exit Function
            End If
            '
            If Not TrocaSeparadorDecimal(PathExeAloca & NomeArqTopo & ".out", _
                                         PathExeAloca & "TesteOut.out", 2) Then
                Arq_Dados.Cursor = Cursors.Default
                Arq_Dados.Close()
                Exit Function
            End If
            '
            If Not LeArqTmpFimCalc() Then
                ' Reached when FimCalc.out holds F, and also when it could not be read, after
                ' LeArqTmpFimCalc's own error message; only the input file is removed here, and
                ' the other outputs stay until the next run's cleanup.
                Arq_Dados.Cursor = Cursors.Default
                '
                IO.File.Delete(PathExeAloca & NomeArqTopo & ".mls")
                '
                MessageBox.Show(MSG_NAO_EXISTE_SOLUCAO,
                                "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                '
                Arq_Dados.Close()
                '
                Exit Function
            End If
            '
            Arq_Dados.LblCalc.Text = "Lendo os resultados:"
            ' LeArqOut relies on the counts passed to it matching the records in the output, read
            ' as links, reservoirs, demands and then junctions.
            Arq_Dados.Refresh()
            '
            If Not LeArqOut(TotA, TotNo_Res, TotNo_Dem, TotNo_Link) Then
                Arq_Dados.Cursor = Cursors.Default
                Arq_Dados.Close()
                Exit Function
            End If
            '
            IO.File.Delete(PathExeAloca & NomeArqTopo & ".mls")
            ' Only these three files are removed on success; TesteMls.mls, TesteOut.out and
            ' ExecErro.xxx remain until the cleanup at the start of the next run.
            IO.File.Delete(PathExeAloca & NomeArqTopo & ".out")
            IO.File.Delete(PathExeAloca & "FimCalc.out")
            '
            Arq_Dados.LblCalc.Text = "Salvando resultados:"
            Arq_Dados.Refresh()
            '
            If Not SalvaResul(TotNumPto, TotNumLnk) Then
                Arq_Dados.Cursor = Cursors.Default
                Arq_Dados.Close()
                Exit Function
            End If
            '
            Tk_G.TemResulAloca = True
            ' These flags are set only on the full success path, never after an early exit or in
            ' the Catch.
            flagPrecisaSalvar = True
            Arq_Dados.Cursor = Cursors.Default
            Arq_Dados.Close()
            CalculaAloca = True

        Catch ex As Exception
            ' The form was created before the Try, so it can be closed whatever stage failed; the
            ' reader and connection are closed if they were ever assigned, and closing one that a
            ' stage already closed has no effect.
            Arq_Dados.Cursor = Cursors.Default
            Arq_Dados.Close()
            If rdrBco IsNot Nothing Then rdrBco.Close()
            If CnxBco IsNot Nothing Then CnxBco.Close()
            MessageBox.Show("Erro na Rotina CalculaAloca." & _
                            Environment.NewLine & ex.Message, "Mensagem de Erro", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
        '

    End Function

    ''' <summary>
    ''' Runs the external flow program and blocks until it exits, with no timeout. The arguments are
    ''' the input file, the output file, an error file and the end-of-calculation flag file, each
    ''' quoted so paths with spaces stay one argument.
    ''' </summary>
    Public Function ChamaExecutavel() As Boolean
        '
        Dim ChamaExe As New Process
        '
        'Documentação para "Process" no MSDN (Sugere-se: Process Component)
        '
        Try
            '
            With ChamaExe
                With .StartInfo
                    ' The program is expected in PathExeAloca, next to the application executable;
                    ' a missing file makes Start throw, which the Catch reports before returning
                    ' False.
                    .FileName = PathExeAloca & "NetFlowV5.exe"
                    ' The input is the separator-converted TesteMls.mls, while the output is the
                    ' raw NomeArqTopo.out that CalculaAloca converts afterwards.
                    .Arguments = CHR(34) & PathExeAloca & "TesteMls.mls" & CHR(34) &
                                " " & CHR(34) & PathExeAloca & NomeArqTopo & ".out" & CHR(34) &
                                " " & CHR(34) & PathExeAloca & "ExecErro.xxx" & CHR(34) &
                                " " & CHR(34) & PathExeAloca & "FimCalc.out" & CHR(34)
                    .WindowStyle = ProcessWindowStyle.Hidden
                End With
                '
                .Start()
                ' True is returned whatever the exit code. Success is judged afterwards from
                ' FimCalc.out.
                .WaitForExit()

            End With
            '
            Return True

        Catch ex As Exception
            MessageBox.Show("Erro na Rotina ChamaExecutavel." & _
                            Environment.NewLine & ex.Message, "Mensagem de Erro", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Writes the program's input file, one value per line, with sections separated by the slash
    ''' line. The program reads by position, so adding or removing any WriteLine shifts every later
    ''' value.
    ''' </summary>
    Public Function GravaArqDados(ByVal tNumMaxPto As Integer, _
                                  ByVal tNumMaxLnk As Integer, _
                                  ByVal tTotPto As Integer, ByVal tTotLnk As Integer, _
                                  ByVal tTotRes As Integer, ByVal tTotDem As Integer, _
                                  ByVal tTotPas As Integer, ByVal Fr As frmCalculoAlocacao) As Boolean
        '
        Dim ArqDados As StreamWriter
        Dim I As Integer, J As Integer
        Dim TotPtoCmax As Integer
        Dim Gerar As Boolean
        Dim NomArq As String
        Dim V_Aux As Double
        '
        Try
            '
            If Not MontaVarArqDados(tNumMaxPto, tNumMaxLnk) Then
                ' MontaVarArqDados has already shown its message, so returning the default False
                ' is enough, and no input file is created in that case.
                Exit Function
            End If
            '
            NomArq = PathExeAloca & NomeArqTopo & ".mls"
            '
            ArqDados = New StreamWriter(NomArq)
            '
            With ArqDados
                Fr.LblCalc.Text = "Montando o arquivo de dados: definições gerais"
                Fr.Refresh()
                ' These four fixed values open the file and do not depend on the network data.
                .WriteLine(2) : .WriteLine(1) : .WriteLine(1) : .WriteLine(100)
                .WriteLine("///////////////") : Fr.LblCalc.Text = "Montando o arquivo de dados: elementos"
                Fr.Refresh()
                ' These counts must match the records written below. The counts come from table
                ' row counts, but records are chosen by DadNpto().Tipo, so each table's Tipo
                ' column must hold its own type.
                .WriteLine(tTotPto) : .WriteLine(tTotLnk) : .WriteLine(tTotRes)
                '
                .WriteLine(0) : .WriteLine(tTotDem) : .WriteLine(tTotPas)
                '
                TotPtoCmax = 0
                '
                For I = 1 To tNumMaxPto
                    ' TotPtoCmax counts points with positive inflow, using Qnat plus Lanc for
                    ' junctions and Qnat alone otherwise. A junction with Qnat 0 and Lanc 2 is
                    ' counted, a demand with Qnat 0 and Lanc 3 is not, and indexes with no point
                    ' add nothing because their Qnat is 0.
                    V_Aux = DadNpto(I).Qnat : If DadNpto(I).Tipo = 1 Then V_Aux += DadNpto(I).Lanc
                    If V_Aux > 0 Then TotPtoCmax += 1
                Next
                '
                .WriteLine(TotPtoCmax) : .WriteLine(0)
                .WriteLine(tTotLnk) : .WriteLine(0) : .WriteLine("///////////////")
                Fr.LblCalc.Text = "Montando o arquivo de dados: dados temporais"
                Fr.Refresh()
                .WriteLine(1) : .WriteLine(1)
                .WriteLine(1) : .WriteLine("///////////////") 'Dados
                '
                For I = 1 To tNumMaxPto
                    ' Records are written grouped by type, reservoirs, then demands, then
                    ' junctions, then links, each group in ascending index order.
                    If DadNpto(I).Tipo = 2 Then
                        Fr.LblCalc.Text = "Montando o arquivo de dados: reservatório " & DadNpto(I).Nome
                        Fr.Refresh()
                        ' Points are identified in the file by their position in NumPtoArqDados,
                        ' not by NumPonto.
                        .WriteLine(RetornaNumPtoArqDados(I, tTotPto))
                        .WriteLine(DadNpto(I).Nome)
                        ' The first .FALSE. is always written; the next flag is .TRUE. followed by
                        ' twelve copies of Qnat only when Qnat is positive, so a reservoir with
                        ' Qnat 0 gets a single .FALSE. there.
                        .WriteLine(".FALSE.") : Gerar = False
                        '
                        If DadNpto(I).Qnat > 0 Then Gerar = True
                        '
                        If Gerar Then
                            .WriteLine(".TRUE.")
                            For J = 1 To 12
                                .WriteLine(DadNpto(I).Qnat)
                            Next
                        Else
                            .WriteLine(".FALSE.")
                        End If
                        '
                        .WriteLine(".FALSE.")
                        .WriteLine(99)
                        ' The reservoir's own file position is written a second time in this part
                        ' of the record.
                        .WriteLine(RetornaNumPtoArqDados(I, tTotPto))
                        .WriteLine(0)
                        ' Every reservoir record carries the shared capacity CmaxLnk computed in
                        ' MontaVarArqDados.
                        .WriteLine(CmaxLnk)
                        .WriteLine(0)
                        .WriteLine(1)
                        .WriteLine(0)
                        .WriteLine(0)
                        .WriteLine(0)
                        '
                        For J = 1 To 12
                            ' Twelve zeros, then .TRUE. with twelve values of 100, close every
                            ' reservoir record whatever its data.
                            .WriteLine(0)
                        Next
                        '
                        .WriteLine(".TRUE.")
                        For J = 1 To 12
                            .WriteLine(100)
                        Next
                        .WriteLine("///////////////") 'Pontos
                    End If
                Next
                '
                For I = 1 To tNumMaxPto
                    If DadNpto(I).Tipo = 3 Then
                        Fr.LblCalc.Text = "Montando o arquivo de dados: demanda " & DadNpto(I).Nome
                        Fr.Refresh()
                        ' Demand records open like reservoir records: position, name, .FALSE.,
                        ' then the Qnat flag with its twelve values when Qnat is positive.
                        .WriteLine(RetornaNumPtoArqDados(I, tTotPto))
                        .WriteLine(DadNpto(I).Nome)
                        .WriteLine(".FALSE.") : Gerar = False
                        '
                        If DadNpto(I).Qnat > 0 Then Gerar = True
                        '
                        If Gerar Then
                            .WriteLine(".TRUE.")
                            For J = 1 To 12
                                .WriteLine(DadNpto(I).Qnat)
                            Next
                        Else
                            .WriteLine(".FALSE.")
                        End If
                        '
                        .WriteLine(DadNpto(I).DemPrior)
                        .WriteLine(".TRUE.")
                        For J = 1 To 12
                            .WriteLine(DadNpto(I).Dem)
                        Next
                        '
                        If DadNpto(I).Dem > 0 And DadNpto(I).Lanc > 0 Then
                            ' A return flow is written only when Dem and Lanc are both positive:
                            ' 1, the file position of PtoLanc, and Lanc as a whole percentage of
                            ' Dem. Dem 4 with Lanc 1 gives 25; CInt rounds halves to even, so Dem
                            ' 8 with Lanc 0.2 gives 2.5 and then 2. Otherwise a single 0 ends this
                            ' part.
                            .WriteLine(1)
                            .WriteLine(RetornaNumPtoArqDados(DadNpto(I).PtoLanc, tTotPto))
                            .WriteLine(CInt(DadNpto(I).Lanc / DadNpto(I).Dem * 100))
                        Else
                            .WriteLine(0)
                        End If
                        '
                        .WriteLine("///////////////") 'Pontos
                    End If
                Next
                '
                For I = 1 To tNumMaxPto
                    If DadNpto(I).Tipo = 1 Then
                        Fr.LblCalc.Text = "Montando o arquivo de dados: nó de passagem " & DadNpto(I).Nome
                        Fr.Refresh()
                        ' Junction records hold only position, name and the inflow flag with its
                        ' values, so they are shorter than the other point records.
                        .WriteLine(RetornaNumPtoArqDados(I, tTotPto))
                        .WriteLine(DadNpto(I).Nome)
                        ' For junctions Qnat and Lanc are written as a single inflow.
                        V_Aux = DadNpto(I).Qnat + DadNpto(I).Lanc : Gerar = False
                        '
                        If V_Aux > 0 Then Gerar = True
                        '
                        If Gerar Then
                            .WriteLine(".TRUE.")
                            For J = 1 To 12
                                .WriteLine(V_Aux)
                            Next
                        Else
                            .WriteLine(".FALSE.")
                        End If
                        '
                        .WriteLine("///////////////") 'Pontos
                    End If
                Next
                '
                For I = 1 To tNumMaxLnk
                    ' Unused UID indexes keep NoIni 0 and write nothing, and a link stored with
                    ' NoIni 0 would be skipped the same way.
                    If DadNlnk(I).NoIni > 0 Then
                        Fr.LblCalc.Text = "Montando o arquivo de dados: link " & DadNlnk(I).Nome
                        Fr.Refresh()
                        .WriteLine(RetornaNumLnkArqDados(I, tTotLnk))
                        ' Both ends are converted from NumPonto to file position; an end missing
                        ' from the point tables makes RetornaNumPtoArqDados return 0.
                        .WriteLine(RetornaNumPtoArqDados(DadNlnk(I).NoIni, tTotPto))
                        .WriteLine(RetornaNumPtoArqDados(DadNlnk(I).NoFim, tTotPto))
                        ' After this 0 the link's Cmax is written only when the link leaves a
                        ' reservoir, where MontaVarArqDados set it to that reservoir's Qreg; other
                        ' links write 0 there but still carry the shared CmaxLnk in the twelve
                        ' values below.
                        .WriteLine(0)
                        '
                        If DadNlnk(I).TemResIni Then .WriteLine(DadNlnk(I).Cmax) Else _
                            .WriteLine(0)
                        '
                        .WriteLine(".TRUE.")
                        '
                        For J = 1 To 12
                            .WriteLine(DadNlnk(I).Cmax)
                        Next
                        '
                        .WriteLine(".FALSE.")
                        .WriteLine(0)
                        .WriteLine("///////////////") 'Links
                    End If
                Next
                '
                .Close()
                '
            End With
            '
            Return True

        Catch ex As Exception
            MessageBox.Show("Erro na Rotina GravaArqDados." & _
                            Environment.NewLine & ex.Message, "Mensagem de Erro", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Reads the fixed-width results file. On each record's first line, columns 0–3 hold the file
    ''' position and columns 4–16 the value; the following lines carry only a value in columns 4–16.
    ''' Records use 5 lines for a link, 10 for a reservoir, 8 for a demand and 4 for a junction.
    ''' Each section starts with one header line, read only when the section has records.
    ''' </summary>
    Public Function LeArqOut(ByVal tTotLnk As Integer, ByVal tTotRes As Integer, _
                             ByVal tTotDem As Integer, ByVal tTotPas As Integer) As Boolean
        '
        Dim ArqLe As StreamReader
        Dim I As Integer, J As Integer, NumNo As Integer
        Dim NomeArq As String
        Dim NumNo_Link As Integer
        Dim Linha As String
        '
        Try
            '
            NomeArq = PathExeAloca & "TesteOut.out"
            ' Parsing is purely positional, so the counts passed in must match the sections the
            ' solver wrote; a count that is too high reads past the end, where ReadLine returns
            ' Nothing and Substring throws into the Catch.
            ArqLe = New StreamReader(NomeArq)
            '
            Linha = ArqLe.ReadLine : Linha = ArqLe.ReadLine
            '
            For I = 1 To 12
                NumNo = CInt(Linha.Substring((I - 1) * 5, 5).Trim)
            Next
            '
            If tTotLnk > 0 Then
                ' Skips the header line of the link section.
                Linha = ArqLe.ReadLine
                '
                For I = 1 To tTotLnk
                    ' A first line whose columns 0–3 hold 3 gives NumNo 3; with link UIDs 2, 5 and
                    ' 9 at positions 1 to 3, position 3 maps to UID 9, whose slot receives the
                    ' five values. A line shorter than 17 characters makes Substring throw.
                    Linha = ArqLe.ReadLine
                    '
                    NumNo = CInt(Linha.Substring(0, 4).Trim)
                    ' Turns a file position back into the UID that indexes VarResulLnk.
                    NumNo_Link = RetornaNumLnkBcoDados(NumNo)
                    '
                    With VarResulLnk(NumNo_Link)
                        ' The trimmed text is converted to Double under the current culture, which
                        ' is why the separators were swapped before reading.
                        .VazMin = Linha.Substring(4, 13).Trim
                        ' The five link lines come in this order: minimum, maximum, optimal flow,
                        ' loss and cost.
                        Linha = ArqLe.ReadLine
                        .VazMax = Linha.Substring(4, 13).Trim
                        Linha = ArqLe.ReadLine
                        .VazOtima = Linha.Substring(4, 13).Trim
                        Linha = ArqLe.ReadLine
                        .VazPerda = Linha.Substring(4, 13).Trim
                        Linha = ArqLe.ReadLine
                        .Custo = Linha.Substring(4, 13).Trim
                        ' Reference and restriction flows are copied from the input so SalvaResul
                        ' can store them next to the results.
                        .Qref = DadNlnk(NumNo_Link).Qref : .Qrestr = DadNlnk(NumNo_Link).Qrestr
                    End With
                Next
            End If
            '
            If tTotRes > 0 Then
                ' Reservoir section: one header line, then ten lines per reservoir in the order
                ' assigned below.
                Linha = ArqLe.ReadLine
                '
                For I = 1 To tTotRes
                    '
                    Linha = ArqLe.ReadLine
                    '
                    NumNo = CInt(Linha.Substring(0, 4).Trim)
                    ' Turns a file position back into the NumPonto. The variable name is reused
                    ' for points.
                    NumNo_Link = RetornaNumPtoBcoDados(NumNo)
                    '
                    With VarResulPto(NumNo_Link)
                        ' With the example positions from CalculaAloca, file position 3 maps back
                        ' to NumPonto 1, so that reservoir's results land in VarResulPto(1).
                        .VolIni = Linha.Substring(4, 13).Trim
                        Linha = ArqLe.ReadLine
                        .VolFim = Linha.Substring(4, 13).Trim
                        Linha = ArqLe.ReadLine
                        .VolMeta = Linha.Substring(4, 13).Trim
                        Linha = ArqLe.ReadLine
                        .VolVert = Linha.Substring(4, 13).Trim
                        Linha = ArqLe.ReadLine
                        .VazNat = Linha.Substring(4, 13).Trim
                        Linha = ArqLe.ReadLine
                        .VazAflu = Linha.Substring(4, 13).Trim
                        Linha = ArqLe.ReadLine
                        .TransfDe = Linha.Substring(4, 13).Trim
                        Linha = ArqLe.ReadLine
                        .Evap = Linha.Substring(4, 13).Trim
                        Linha = ArqLe.ReadLine
                        .VazEflu = Linha.Substring(4, 13).Trim
                        Linha = ArqLe.ReadLine
                        .Custo = Linha.Substring(4, 13).Trim
                        ' Qreg is copied from the input so SalvaResul can store it alongside the
                        ' reservoir results.
                        .Qreg = DadNpto(NumNo_Link).Qreg
                    End With
                Next
            End If
            '
            If tTotDem > 0 Then
                ' Demand section: one header line, then eight lines per demand, beginning with
                ' Demanda and Deficit, which SalvaResul later divides.
                Linha = ArqLe.ReadLine
                '
                For I = 1 To tTotDem
                    '
                    Linha = ArqLe.ReadLine
                    '
                    NumNo = CInt(Linha.Substring(0, 4).Trim)
                    NumNo_Link = RetornaNumPtoBcoDados(NumNo)
                    '
                    With VarResulPto(NumNo_Link)
                        .Demanda = Linha.Substring(4, 13).Trim
                        Linha = ArqLe.ReadLine
                        .Deficit = Linha.Substring(4, 13).Trim
                        Linha = ArqLe.ReadLine
                        .VazNat = Linha.Substring(4, 13).Trim
                        Linha = ArqLe.ReadLine
                        .VazAflu = Linha.Substring(4, 13).Trim
                        Linha = ArqLe.ReadLine
                        .TransfDe = Linha.Substring(4, 13).Trim
                        Linha = ArqLe.ReadLine
                        .TransfPara = Linha.Substring(4, 13).Trim
                        Linha = ArqLe.ReadLine
                        .VazEflu = Linha.Substring(4, 13).Trim
                        Linha = ArqLe.ReadLine
                        .Custo = Linha.Substring(4, 13).Trim
                    End With
                Next
            End If
            '
            If tTotPas > 0 Then
                ' Junction section: one header line, then four lines per junction.
                Linha = ArqLe.ReadLine
                '
                For I = 1 To tTotPas
                    '
                    Linha = ArqLe.ReadLine
                    '
                    NumNo = CInt(Linha.Substring(0, 4).Trim)
                    NumNo_Link = RetornaNumPtoBcoDados(NumNo)
                    '
                    With VarResulPto(NumNo_Link)
                        .VazNat = Linha.Substring(4, 13).Trim
                        Linha = ArqLe.ReadLine
                        .VazAflu = Linha.Substring(4, 13).Trim
                        Linha = ArqLe.ReadLine
                        .TransfDe = Linha.Substring(4, 13).Trim
                        Linha = ArqLe.ReadLine
                        .VazEflu = Linha.Substring(4, 13).Trim
                    End With
                Next
            End If
            '
            ArqLe.Close()
            Return True
        Catch ex As Exception
            ' The reader is closed only if the file opened; the result arrays may already hold
            ' values read before the failure.
            If ArqLe IsNot Nothing Then ArqLe.Close()
            MessageBox.Show("Erro na Rotina LeArqOut." & _
                            Environment.NewLine & ex.Message, "Mensagem de Erro", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
        '
    End Function

    ''' <summary>
    ''' Only the first line matters and it is compared after trimming, so F with surrounding spaces
    ''' means no solution while any other text counts as success. A missing file, or an empty one
    ''' where ReadLine returns Nothing and Trim throws, ends in the Catch and returns False.
    ''' </summary>
    Public Function LeArqTmpFimCalc() As Boolean

        'Rotina que lê o arquivo para saber se o cálculo foi bem 
        'sucedido ou se não há solução (F) com o algoritmo Out-of-Kilter 

        Dim ArqLe As StreamReader
        Dim NomeArq As String
        Dim Linha As String
        '
        Try
            '
            NomeArq = PathExeAloca & "FimCalc.out"
            ArqLe = New StreamReader(NomeArq)
            '
            With ArqLe
                Linha = .ReadLine()
                .Close()
            End With
            '
            If Linha.Trim = "F" Then
                Return False
            Else
                Return True
            End If
            '
        Catch ex As Exception
            MessageBox.Show("Erro na Rotina LeArqTmpFimCalc." &
                            Environment.NewLine & ex.Message, "Mensagem de Erro",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Loads points and links into arrays indexed by NumPonto and UID. NumPonto must be unique
    ''' across the three point tables, since a later table overwrites an earlier one at the same
    ''' index. Unused indexes keep Tipo 0 and NoIni 0.
    ''' </summary>
    Public Function MontaVarArqDados(ByVal tNumMaxPto As Integer, _
                                     ByVal tNumMaxLnk As Integer) As Boolean
        '
        Dim I As Integer, J As Integer
        Dim CnxBco As OleDbConnection
        Dim CmdBco As OleDbCommand
        Dim rdrBco As OleDbDataReader
        Dim Qreservatorio As Integer
        '
        Try
            ' The arrays are sized by the largest NumPonto and UID, so every index up to those
            ' values exists even when no row uses it, and ReDim clears data from a previous run.
            ReDim DadNlnk(tNumMaxLnk)
            ReDim DadNpto(tNumMaxPto)
            '
            For I = 1 To tNumMaxPto
                ' DemPrior starts at 1 for every index, so any index no demand row overwrites
                ' keeps 1.
                DadNpto(I).DemPrior = 1
            Next
            '
            CnxBco = New OleDbConnection(CnxString)
            CnxBco.Open()
            '
            CmdBco = New OleDbCommand("SELECT NumPonto, Nome, Tipo, Qnat, Lanc " & _
                                      "FROM Tk_No_FEA ORDER BY NumPonto", CnxBco)
            rdrBco = CmdBco.ExecuteReader
            '
            With rdrBco
                ' Each row writes into the slot given by its own NumPonto; the Object from Item(0)
                ' becomes the index through implicit conversion.
                Do While .Read
                    DadNpto(.Item(0)).Nome = .Item(1)
                    DadNpto(.Item(0)).Tipo = .Item(2)
                    DadNpto(.Item(0)).Qnat = .Item(3)
                    DadNpto(.Item(0)).Lanc = .Item(4)
                Loop
                .Close()
            End With
            '
            CmdBco.Dispose()
            '
            CmdBco = New OleDbCommand("SELECT NumPonto, Nome, Tipo, Qreg, QnatRef, Qnat " & _
                                      "FROM Tk_Res_FEA ORDER BY NumPonto", CnxBco)
            rdrBco = CmdBco.ExecuteReader
            '
            With rdrBco
                Do While .Read
                    DadNpto(.Item(0)).Nome = .Item(1)
                    DadNpto(.Item(0)).Tipo = .Item(2)
                    DadNpto(.Item(0)).Qreg = .Item(3)
                    DadNpto(.Item(0)).QnatRef = .Item(4)
                    ' This Qnat already includes Qreg + QnatRef, set in CalculaAloca.
                    DadNpto(.Item(0)).Qnat = .Item(5)
                Loop
                .Close()
            End With
            '
            CmdBco.Dispose()
            CmdBco = New OleDbCommand("SELECT NumPonto, Nome, Tipo, Dem, DemPrior, Qnat, Lanc, PtoLanc " & _
                                      "FROM Tk_Dem_FEA ORDER BY NumPonto", CnxBco)
            rdrBco = CmdBco.ExecuteReader
            '
            With rdrBco
                Do While .Read
                    DadNpto(.Item(0)).Nome = .Item(1)
                    DadNpto(.Item(0)).Tipo = .Item(2)
                    ' Demand rows also carry PtoLanc, the NumPonto that receives the return flow,
                    ' which GravaArqDados converts to a file position.
                    DadNpto(.Item(0)).Dem = .Item(3)
                    DadNpto(.Item(0)).DemPrior = .Item(4)
                    DadNpto(.Item(0)).Qnat = .Item(5)
                    DadNpto(.Item(0)).Lanc = .Item(6)
                    DadNpto(.Item(0)).PtoLanc = .Item(7)
                Loop
                .Close()
            End With
            '
            CmdBco.Dispose()
            CmdBco = New OleDbCommand("SELECT UID, Nome, NoIni, NoFim, Qref, Qrestr " & _
                                      "FROM Tk_Link_FEA ORDER BY UID", CnxBco)
            rdrBco = CmdBco.ExecuteReader
            '
            With rdrBco
                Do While .Read
                    ' Links are stored by UID, with NoIni and NoFim holding the NumPonto of the
                    ' two ends.
                    DadNlnk(.Item(0)).Nome = .Item(1)
                    DadNlnk(.Item(0)).NoIni = .Item(2)
                    DadNlnk(.Item(0)).NoFim = .Item(3)
                    DadNlnk(.Item(0)).Qref = .Item(4)
                    DadNlnk(.Item(0)).Qrestr = .Item(5)
                Loop
                .Close()
            End With
            '
            CmdBco.Dispose()
            ' The connection closes once all four tables are loaded; the remaining steps work on
            ' the arrays only.
            CnxBco.Close()
            '
            CmaxLnk = 0.0#
            '
            For I = 1 To tNumMaxPto
                If DadNpto(I).Tipo = 1 Then
                    ' CmaxLnk is ten times the total inflow, using Qnat plus Lanc for junctions
                    ' and Qnat alone for other indexes. With a junction of Qnat 2 and Lanc 1, a
                    ' reservoir with Qnat 15.5 and a demand with Qnat 0.5, the sum is 19 and
                    ' CmaxLnk becomes 190.
                    CmaxLnk = CmaxLnk + DadNpto(I).Qnat + DadNpto(I).Lanc
                Else
                    CmaxLnk += DadNpto(I).Qnat
                End If
            Next
            '
            CmaxLnk *= 10
            '
            For I = 1 To tNumMaxLnk
                ' Every link index, used or not, starts with the shared capacity and no reservoir
                ' at its start.
                DadNlnk(I).Cmax = CmaxLnk : DadNlnk(I).TemResIni = False
            Next
            '
            For I = 1 To tNumMaxPto
                If DadNpto(I).Tipo = 2 Then
                    ' Each reservoir may feed only one link: the first link whose NoIni is the
                    ' reservoir gets TemResIni and a capacity equal to Qreg, and a second one
                    ' stops the build. A reservoir with Qreg 10 thus limits its outlet link to 10
                    ' instead of CmaxLnk.
                    Qreservatorio = 0
                    For J = 1 To tNumMaxLnk
                        If DadNlnk(J).NoIni = I Then
                            DadNlnk(J).TemResIni = True
                            Qreservatorio += 1
                            If Qreservatorio > 1 Then
                                MessageBox.Show("Existe mais de um link saindo do reservatório " & _
                                        DadNpto(I).Nome & ", o que não é permitido. É necessário corrigir " & _
                                        "a rede para poder efetuar os cálculos.",
                                        "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                ' The connection is already closed at this point, so returning
                                ' here leaves nothing open.
                                Return False
                            End If
                            DadNlnk(J).Cmax = DadNpto(I).Qreg
                        End If
                    Next
                End If
            Next
            '
            Return True
        Catch ex As Exception
            If rdrBco IsNot Nothing Then rdrBco.Close()
            If CnxBco IsNot Nothing Then CnxBco.Close()
            MessageBox.Show("Erro na Rotina MontaVarArqDados." & _
                            Environment.NewLine & ex.Message, "Mensagem de Erro", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' True marks the key as not allowed for the given field type; False, including for an unknown
    ''' Tipo, allows it. Type 0 rejects both separators.
    ''' </summary>
    Public Function ObjKeyPress( _
             ByVal QualTecla As Char, _
             ByVal Tipo As Integer) As Boolean
        '
        Select Case Tipo
            Case 0 'numérico
                If QualTecla = "," Or QualTecla = "." Then
                    Return True
                End If
                '
            Case 1 'real
                ' And binds tighter than Or, so this reads (comma typed while the culture uses
                ' dots) Or (dot typed while the culture uses commas). Only the separator the
                ' culture does not use is rejected.
                If QualTecla = "," And NumberFormatInfo.CurrentInfo.NumberDecimalSeparator = "." _
                Or QualTecla = "." And NumberFormatInfo.CurrentInfo.NumberDecimalSeparator = "," Then
                    Return True
                End If
                '
            Case 2 'alfanumérico
                ' Allows backspace, hyphen, digits, unaccented letters and underscore. Everything
                ' else is rejected, including spaces and accented letters.
                Select Case ASC(QualTecla)
                    ' Allowed keys match these empty cases and leave the Select without a Return,
                    ' so the function ends with the Boolean default False.
                    Case 8, 45 'retorno ou traço
                    Case 48 To 57      ' 0 a 9
                    Case 65 To 90      ' A a Z
                    Case 95            'traço sub
                    Case 97 To 122     ' a a z
                    Case Else : Return True
                End Select

        End Select
        '
    End Function

    ''' <summary>
    ''' Linear search from UID to file position. Returns 0 when the UID is absent.
    ''' </summary>
    Public Function RetornaNumLnkArqDados(ByVal QualNum As Integer, _
                                          ByVal TotLnk As Integer) As Integer
        '
        Dim J As Integer
        '
        For J = 1 To TotLnk
            ' GravaArqDados calls this once per link, so total cost grows with the square of the
            ' link count; NumLnkArqDados must already be filled by CalculaAloca.
            If NumLnkArqDados(J) = QualNum Then
                Return J
            End If
        Next
        '
    End Function

    ''' <summary>
    ''' Maps a file position back to a UID by indexing NumLnkArqDados directly: with UIDs 2, 5 and
    ''' 9, position 2 returns 5. Position 0 returns the never-filled slot 0, and a position above
    ''' the link count throws IndexOutOfRangeException.
    ''' </summary>
    Public Function RetornaNumLnkBcoDados( _
           ByVal QualNum As Integer) As Integer
        '
        Dim NumArqDados As Integer
        '
        NumArqDados = NumLnkArqDados(QualNum)
        Return NumArqDados
        '
    End Function

    ''' <summary>
    ''' Linear search from NumPonto to file position. Returns 0 when the point is absent.
    ''' </summary>
    Public Function RetornaNumPtoArqDados(ByVal QualNum As Integer, _
                                          ByVal TotPto As Integer) As Integer
        '
        Dim J As Integer
        '
        For J = 1 To TotPto
            ' With the order built in CalculaAloca (junctions 3 and 7, reservoir 1, demand 5),
            ' NumPonto 1 is found at position 3.
            If NumPtoArqDados(J) = QualNum Then
                Return J
            End If
        Next
    End Function

    ''' <summary>
    ''' Reverses RetornaNumPtoArqDados by direct indexing: in that example position 4 returns
    ''' NumPonto 5. The position must lie between 1 and the point count.
    ''' </summary>
    Public Function RetornaNumPtoBcoDados( _
           ByVal QualNum As Integer) As Integer
        '
        Dim NumArqDados As Integer
        '
        NumArqDados = NumPtoArqDados(QualNum)
        Return NumArqDados
        '
    End Function

    ''' <summary>
    ''' Stores results keyed by NumPonto or UID, then writes each demand's shortfall fraction and
    ''' each link's shortfall below Qrestr into the Falha columns.
    ''' </summary>
    Public Function SalvaResul( _
                        ByVal tNumMaxPto As Integer, _
                        ByVal tNumMaxLnk As Integer) As Boolean
        '
        Dim Cmd As OleDbCommand
        Dim Cnx As OleDbConnection
        ' These arrays are sized by the largest NumPonto and UID and start at zero, so any demand
        ' or link with no shortfall writes 0 to Falha.
        Dim DeficPto(tNumMaxPto) As Single, ExcesLnk(tNumMaxLnk) As Single
        Dim J As Integer
        Dim Transaction As OleDbTransaction
        Dim Txt As String
        '
        Try
            '
            Call ApagaResultados(0)
            ' All inserts and updates share this one connection; the inserts run without an
            ' explicit transaction.
            Cnx = New OleDbConnection(CnxString) : Cnx.Open()
            '
            For J = 1 To tNumMaxPto
                If DadNpto(J).Tipo = 2 Then
                    ' Reservoir rows are keyed by NumPonto in the Res column, as the other result
                    ' tables are keyed by NumPonto or UID.
                    Txt = "INSERT INTO Aloca_ResulRes " & _
                              "(Res, VolIni, VolFim, VolMeta, VolVert, " & _
                              "VazNat, VazAflu, TransfDe, Evap, VazEflu, Custo, Qreg) " & _
                              "VALUES (@A, @B, @C, @D, @E, @F, @G, @H, @I, @J, @K, @L)"
                    Cmd = New OleDbCommand(Txt, Cnx)
                    '
                    With Cmd.Parameters
                        .Clear()
                        ' The OleDb provider binds parameters by position rather than name, so the
                        ' AddWithValue calls must follow the order of the VALUES list.
                        .AddWithValue("@A", J)
                        .AddWithValue("@B", VarResulPto(J).VolIni)
                        .AddWithValue("@C", VarResulPto(J).VolFim)
                        .AddWithValue("@D", VarResulPto(J).VolMeta)
                        .AddWithValue("@E", VarResulPto(J).VolVert)
                        .AddWithValue("@F", VarResulPto(J).VazNat)
                        .AddWithValue("@G", VarResulPto(J).VazAflu)
                        .AddWithValue("@H", VarResulPto(J).TransfDe)
                        .AddWithValue("@I", VarResulPto(J).Evap)
                        .AddWithValue("@J", VarResulPto(J).VazEflu)
                        .AddWithValue("@K", VarResulPto(J).Custo)
                        .AddWithValue("@L", VarResulPto(J).Qreg)
                    End With
                    '
                    Cmd.ExecuteNonQuery()
                    Cmd.Dispose()
                End If
            Next
            '
            For J = 1 To tNumMaxPto
                If DadNpto(J).Tipo = 3 Then
                    Txt = "INSERT INTO Aloca_ResulDem " & _
                              "(Dem, Demanda, Deficit, VazNat, VazAflu, " & _
                              "TransfDe, TransfPara, VazEflu, Custo) " & _
                              "VALUES (@A, @B, @C, @D, @E, @F, @G, @H, @I)"
                    Cmd = New OleDbCommand(Txt, Cnx)
                    With Cmd.Parameters
                        .Clear()
                        .AddWithValue("@A", J)
                        .AddWithValue("@B", VarResulPto(J).Demanda)
                        .AddWithValue("@C", VarResulPto(J).Deficit)
                        .AddWithValue("@D", VarResulPto(J).VazNat)
                        .AddWithValue("@E", VarResulPto(J).VazAflu)
                        .AddWithValue("@F", VarResulPto(J).TransfDe)
                        .AddWithValue("@G", VarResulPto(J).TransfPara)
                        .AddWithValue("@H", VarResulPto(J).VazEflu)
                        .AddWithValue("@I", VarResulPto(J).Custo)
                        '
                        If VarResulPto(J).Demanda > 0 Then
                            ' Shortfall fraction: Demanda 4 with Deficit 1 gives 0.25. A demand of
                            ' 0 leaves the fraction at 0 and avoids dividing by zero.
                            DeficPto(J) = VarResulPto(J).Deficit / VarResulPto(J).Demanda
                        End If
                        '
                    End With
                    '
                    Cmd.ExecuteNonQuery()
                    Cmd.Dispose()
                End If
            Next
            '
            For J = 1 To tNumMaxPto
                If DadNpto(J).Tipo = 1 Then
                    Txt = "INSERT INTO Aloca_ResulPas " & _
                              "(Pas, VazNat, VazAflu, TransfDe, VazEflu) " & _
                              "VALUES (@A, @B, @C, @D, @E)"
                    Cmd = New OleDbCommand(Txt, Cnx)
                    With Cmd.Parameters
                        .Clear()
                        .AddWithValue("@A", J)
                        .AddWithValue("@B", VarResulPto(J).VazNat)
                        .AddWithValue("@C", VarResulPto(J).VazAflu)
                        .AddWithValue("@D", VarResulPto(J).TransfDe)
                        .AddWithValue("@E", VarResulPto(J).VazEflu)
                    End With
                    Cmd.ExecuteNonQuery()
                    Cmd.Dispose()
                End If
            Next
            '
            For J = 1 To tNumMaxLnk
                ' Uses the same NoIni test as GravaArqDados, so the links written to the input are
                ' the ones that get a result row.
                If DadNlnk(J).NoIni > 0 Then
                    Txt = "INSERT INTO Aloca_ResulLnk " & _
                              "(Lnk, VazMin, VazMax, VazOtima, VazPerda, Custo, Qref, Qrestr) " & _
                              "VALUES (@A, @B, @C, @D, @E, @F, @G, @H)"
                    Cmd = New OleDbCommand(Txt, Cnx)
                    '
                    With Cmd.Parameters
                        .Clear()
                        .AddWithValue("@A", J)
                        .AddWithValue("@B", VarResulLnk(J).VazMin)
                        .AddWithValue("@C", VarResulLnk(J).VazMax)
                        .AddWithValue("@D", VarResulLnk(J).VazOtima)
                        .AddWithValue("@E", VarResulLnk(J).VazPerda)
                        .AddWithValue("@F", VarResulLnk(J).Custo)
                        .AddWithValue("@G", VarResulLnk(J).Qref)
                        .AddWithValue("@H", VarResulLnk(J).Qrestr)
                        '
                        If VarResulLnk(J).VazOtima < VarResulLnk(J).Qrestr Then
                            ' Qrestr 3 with VazOtima 2.2 gives 0.8; when the optimal flow meets or
                            ' exceeds Qrestr the value stays 0.
                            ExcesLnk(J) = VarResulLnk(J).Qrestr - VarResulLnk(J).VazOtima
                        End If
                        '
                    End With
                    '
                    Cmd.ExecuteNonQuery()
                    Cmd.Dispose()
                End If
            Next
            '
            For J = 1 To tNumMaxPto
                ' Falha is written for every demand, so a demand whose fraction is 0 has any older
                ' value replaced.
                If DadNpto(J).Tipo = 3 Then
                    Cmd = New OleDbCommand
                    Cmd.Connection = Cnx
                    Transaction = Cnx.BeginTransaction(System.Data.IsolationLevel.ReadCommitted)
                    Cmd.Transaction = Transaction
                    ' The fraction is written as quoted text in the current culture's format.
                    Cmd.CommandText = "UPDATE Tk_Dem_FEA SET Falha = '" & _
                        DeficPto(J).ToString & "' WHERE NumPonto = " & J.ToString
                    Cmd.ExecuteNonQuery()
                    Transaction.Commit()
                    Cmd.Dispose()
                End If
            Next
            '
            For J = 1 To tNumMaxLnk
                ' Likewise every written link gets Falha, which is 0 when its optimal flow reached
                ' Qrestr.
                If DadNlnk(J).NoIni > 0 Then
                    Cmd = New OleDbCommand
                    Cmd.Connection = Cnx
                    Transaction = Cnx.BeginTransaction(System.Data.IsolationLevel.ReadCommitted)
                    Cmd.Transaction = Transaction
                    Cmd.CommandText = "UPDATE Tk_Link_FEA SET Falha = '" & _
                        ExcesLnk(J).ToString & "' WHERE UID = " & J.ToString
                    Cmd.ExecuteNonQuery()
                    Transaction.Commit()
                    Cmd.Dispose()
                End If
            Next
            '
            Cnx.Close()
            '
            Return True
        Catch ex As Exception
            MessageBox.Show("Erro na Rotina SalvaResul." &
                            Environment.NewLine & ex.Message, "Mensagem de Erro",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Mode 1 turns every comma into a dot, including any commas in names. Mode 2 turns every dot
    ''' into the current culture's separator. Any other mode copies the file unchanged.
    ''' </summary>
    Public Function TrocaSeparadorDecimal(ByVal NomeArqOld As String, _
        ByVal NomeArqNew As String, ByVal QualTroca As Integer) As Boolean
        '
        Dim ArqNew As StreamWriter, ArqOld As StreamReader
        Dim Temp As String
        '
        Try
            '
            ArqOld = New StreamReader(NomeArqOld)
            ' StreamWriter replaces any existing file with this name.
            ArqNew = New StreamWriter(NomeArqNew)
            '
            With ArqOld
                ' The whole file is read into memory and replaced in one pass. In mode 2 under a
                ' culture whose separator is a comma, 12.5 becomes 12,5; under a dot culture the
                ' text is unchanged.
                Temp = .ReadToEnd
                If QualTroca = 1 Then 'de SSD para Out-Of-Kilter
                    Temp = Temp.Replace(",", ".")
                ElseIf QualTroca = 2 Then 'de Out-Of-Kilter para SSD
                    Temp = Temp.Replace(".", NumberFormatInfo.CurrentInfo.NumberDecimalSeparator)
                End If
                ' WriteLine adds one more line break after the copied text.
                ArqNew.WriteLine(Temp)
                ' The new file is complete only after this Close flushes it, which is why callers
                ' read it only once this method has returned True.
                ArqNew.Close() : .Close()
            End With
            '
            Return True
            '
        Catch ex As Exception
            MessageBox.Show("Erro na Rotina TrocaSeparadorDecimal." & _
                            Environment.NewLine & ex.Message, "Mensagem de Erro", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
        '


    End Function

End Module
