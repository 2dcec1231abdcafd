' Computes a water allocation for a network of passage points, reservoirs and demands joined by
' links, all kept in database tables, by searching with differential evolution for link flows and
' demand supplies. CalculaAloca is the entry point. It prepares the tables and loads them through
' MontaVarEvol into the shared DadNpto and DadNlnk arrays. It then builds one MatrizProblema entry
' per point number and gives every link and demand an index into the decision vector. Finally it
' starts the worker, whose optimizer calls FO once per candidate vector. When the worker
' completes, bgWorkerFinalizou runs LeArqOutEvol, which turns de.vMelhor into VarResulLnk and
' VarResulPto, and then SalvaResulEvol, which writes those results, so the two must run in that
' order. ObjKeyPress stands apart from this path and only classifies a typed character.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.IO
Imports PelsaVex.Uteis.FuncoesComuns
Imports System.Globalization
Imports SyteRel.Comum.Comum_MdVariaveis
Imports SyteRel.Comum.Comum_MdRotinas

''' <summary>
''' Its fields are shared state between CalculaAloca, the worker callbacks and FO, so they hold the
''' data of the last run started.
''' </summary>
Public Class Aloca_MdRotinasEvol
    ''' <summary>
    ''' Start and end point numbers of the link being wired into MatrizProblema in CalculaAloca;
    ''' only that loop uses them.
    ''' </summary>
    Dim idNoIni As Integer
    Dim idNoFim As Integer
    Dim QVars() As Double
    ''' <summary>
    ''' Indexed directly by point number (NumPonto). Each entry holds the point's data, its incoming
    ''' links (ArrayLinkAdd), its outgoing links (ArrayLinkSub) and the partial sums FO, FO1, FO2
    ''' and FO3 that FO rebuilds on every call.
    ''' </summary>
    Dim MatrizProblema As List(Of NodeProblem) = New List(Of NodeProblem)
#Region "100.100 - CALCULO DAS GARANTIAS PELA FUNÇÃO DE ALOCAÇÃO"
    ''' <summary>
    ''' The optimizer. After the run, vMelhor holds the best vector, which LeArqOutEvol reads;
    ''' FOMinGlobal and ConstMin are shown by bgWorkerProgresso while the run goes on.
    ''' </summary>
    Dim de As EA.Net.DE = New EA.Net.DE()
    ''' <summary>
    ''' Per-variable search bounds; CalculaAloca sets every entry to 0 and 200.
    ''' </summary>
    Dim XLowerReal() As Double
    Dim XUpperReal() As Double
    Dim ga As EA.Net.GA = New EA.Net.GA()

    ''' <summary>
    ''' Its DoWork, ProgressChanged and RunWorkerCompleted handlers are attached at the start of
    ''' CalculaAloca rather than through Handles clauses.
    ''' </summary>
    Friend WithEvents bgWorker As BackgroundWorker = New BackgroundWorker() With _
        {.WorkerSupportsCancellation = True, _
         .WorkerReportsProgress = True
        }
    ''' <summary>
    ''' Parallel arrays built per table in CalculaAloca: QualNo holds a point number and QualQnat
    ''' the summed Qref of the links ending at that point.
    ''' </summary>
    Dim QualQnat() As Double
    ''' <summary>
    ''' Progress form. It is set to Nothing when a run is cancelled, and both worker handlers test
    ''' for that.
    ''' </summary>
    Dim Fr As frmCalculoEvol = New frmCalculoEvol()
    ''' <summary>
    ''' TotPas counts Tk_No_FEA rows, TotRes reservoirs, TotDem demands and TotLnk links. NumMaxPto
    ''' and NumMaxLnk are the largest NumPonto and UID, which size the arrays indexed by those
    ''' numbers.
    ''' </summary>
    Dim i, j, NumMaxLnk, NumMaxPto, TotDem, TotLnk, TotPas, TotPto, TotRes As Integer
    Dim QualNo() As Integer
    Dim Cmd As OleDbCommand
    Dim CnxTrab As OleDbConnection
    Dim DtReader As OleDbDataReader
    Dim QualTrans As OleDbTransaction
    ''' <summary>
    ''' Only indexes 1 to 3 are used: 1 is the point table, 2 the reservoir table, 3 the demand
    ''' table, each paired with the field that receives the summed inflow reference.
    ''' </summary>
    Dim QualCampo(3), QualTab(3) As String

    ''' <summary>
    ''' Penalty weights in FO. A reservoir imbalance (1e9) and a node imbalance (1e8) outweigh a
    ''' full demand deficit, which costs at most 1000, so the search favours balanced flows first.
    ''' </summary>
    Dim PesoBalRes As Double = 1.0E+9
    Dim PesoBalNo As Double = 1.0E+8
    ''' <summary>
    ''' Weight for flows below a link's Qrestr; CalculaAloca overwrites it with 0 or 1 from
    ''' Tk_G.DE_RestricoesLinks before the run.
    ''' </summary>
    Dim PesoBalRest As Double = 10
    Dim PesoBalDem As Double = 1000.0
    ''' <summary>
    ''' Tolerance: in FO, any gap of Erro or less adds no penalty.
    ''' </summary>
    Dim Erro As Double = 0.00001
    ''' <summary>
    ''' Scratch value for FO's gaps; it is a field, so each call overwrites it.
    ''' </summary>
    Dim temp As Double

    ''' <summary>
    ''' Returns True once the worker stops without a cancellation request; the results are read and
    ''' saved in bgWorkerFinalizou. It returns False when there are no demands or links, when
    ''' MontaVarEvol refuses the network, or when the run is cancelled.
    ''' </summary>
    Public Function CalculaAloca(ByVal QualVW As TatukGIS.NDK.TGIS_ViewerWnd) As Boolean
        'Inicio do algoritmo de otimizacao
        AddHandler bgWorker.DoWork, AddressOf bgWorker_DoWork
        AddHandler bgWorker.ProgressChanged, AddressOf bgWorkerProgresso
        AddHandler bgWorker.RunWorkerCompleted, AddressOf bgWorkerFinalizou

        Dim rLocalizacaoPrj As FileInfo = New FileInfo(Application.ExecutablePath)
        ' Shared path of the executable's folder, kept with a trailing backslash.
        PathExeAloca = rLocalizacaoPrj.DirectoryName & "\"

        'Determina o total de No, Links, Demandas e Pontos de passagem
        QualTab(1) = "Tk_No_FEA" ' Nos
        QualTab(2) = "Tk_Res_FEA" ' Reservatorios
        QualTab(3) = "Tk_Dem_FEA" ' Demandas

        QualCampo(1) = "Qnat" ' nos
        QualCampo(2) = "QnatRef" ' Reservatórios
        QualCampo(3) = "Qnat" ' demanda

        FlagDesenha = Flag.NaoDesenha

        'Inicializa os tabelas
        CnxTrab = New OleDbConnection(CnxString)
        CnxTrab.Open()

        ' Counts rows per table; the demand check comes only after the third table is counted, so
        ' a missing demand stops the run before the form is shown.
        For i = 1 To 3
            Cmd = New OleDbCommand("SELECT COUNT (*) FROM " & QualTab(i), CnxTrab)
            DtReader = Cmd.ExecuteReader
            If DtReader.Read Then
                Select Case i
                    Case 1 ' Pas
                        TotPas = DtReader.Item(0)
                    Case 2 ' Res
                        TotRes = DtReader.Item(0)
                    Case 3 ' Dem
                        TotDem = DtReader.Item(0)
                End Select
            End If
            DtReader.Close()
            Cmd.Dispose()
            If i = 3 And TotDem = 0 Then
                MessageBox.Show("Para efetuar os cálculos é necessário que exista pelo menos uma demanda.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                CnxTrab.Close()
                Exit Function
            End If
        Next
        ' Number of point rows across the three tables; it sizes NumPtoArqDados.
        TotPto = TotPas + TotRes + TotDem

        'Determina o total de links
        Cmd = New OleDbCommand("SELECT COUNT (*) FROM Tk_Link_FEA", CnxTrab)
        DtReader = Cmd.ExecuteReader
        If DtReader.Read Then
            TotLnk = DtReader.Item(0)
        End If
        DtReader.Close()
        Cmd.Dispose()

        If TotLnk = 0 Then
            MessageBox.Show("Para efetuar os cálculos é necessário que exista pelo menos um link.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
            CnxTrab.Close()
            Exit Function
        End If

        ' The form receives the worker before it is shown.
        Fr.bgWorker = bgWorker
        Fr.Show()

        Fr.Cursor = Cursors.Default
        Fr.LblCalc.Text = "Preparando dados para o cálculo ..."

        'Acerta variaveis principais para uso na otimização

        For i = 1 To 3

            Cmd = New OleDbCommand

            Cmd.Connection = CnxTrab
            QualTrans = CnxTrab.BeginTransaction(IsolationLevel.ReadCommitted)
            Cmd.Transaction = QualTrans
            If i <> 2 Then
                Cmd.CommandText = "UPDATE " & QualTab(i) & " SET " & QualCampo(i) & " = 0"
            Else
                Cmd.CommandText = "UPDATE " & QualTab(i) & " SET " & QualCampo(i) & " = 0, Qnat = 0"
            End If
            Cmd.ExecuteNonQuery()
            QualTrans.Commit()
            Cmd.Dispose()

            ' And binds tighter than Or, so this reads i > 1 Or (i = 1 And TotPas > 0): the point
            ' table is skipped only when it is empty, while its fields are still zeroed above.
            If i > 1 Or i = 1 And TotPas > 0 Then
                Cmd = New OleDbCommand("SELECT " & QualTab(i) & ".NumPonto, SUM(Tk_Link_FEA.Qref) FROM " & QualTab(i) & _
                              " INNER JOIN Tk_Link_FEA ON " & QualTab(i) & _
                              ".NumPonto = Tk_Link_FEA.NoFim GROUP BY (" & QualTab(i) & ".NumPonto)", CnxTrab)

                DtReader = Cmd.ExecuteReader

                j = 0

                ' Clearing the arrays first means a table with no joined rows leaves them Nothing;
                ' the j > 0 test below then keeps QualNo.Length from being read.
                Erase QualQnat, QualNo
                Do While DtReader.Read
                    ReDim Preserve QualNo(j)
                    ReDim Preserve QualQnat(j)

                    QualNo(j) = DtReader.Item(0)
                    QualQnat(j) = DtReader.Item(1)
                    j = j + 1
                Loop

                DtReader.Close()
                Cmd.Dispose()

                If j > 0 Then
                    For j = 0 To QualNo.Length - 1

                        Cmd = New OleDbCommand

                        Cmd.Connection = CnxTrab
                        QualTrans = CnxTrab.BeginTransaction(IsolationLevel.ReadCommitted)
                        Cmd.Transaction = QualTrans
                        ' OleDb binds parameters by position, so @A must be added before @B to
                        ' match the order of the placeholders.
                        Cmd.CommandText = "UPDATE " & QualTab(i) & " SET " & QualCampo(i) & " = @A WHERE NumPonto = @B"
                        Cmd.Parameters.AddWithValue("@A", QualQnat(j).ToString)
                        Cmd.Parameters.AddWithValue("@B", QualNo(j))
                        Cmd.ExecuteNonQuery()
                        QualTrans.Commit()
                        Cmd.Dispose()
                    Next
                End If
            End If
        Next

        Cmd = New OleDbCommand

        Cmd.Connection = CnxTrab
        QualTrans = CnxTrab.BeginTransaction(IsolationLevel.ReadCommitted)
        Cmd.Transaction = QualTrans
        ' Runs after the loop, because it needs the fresh QnatRef: a reservoir with Qreg 5 and
        ' incoming Qref 7 gets Qnat 12.
        Cmd.CommandText = "UPDATE Tk_Res_FEA SET Qnat = Qreg + QnatRef"
        Cmd.ExecuteNonQuery()
        QualTrans.Commit()
        Cmd.Dispose()

        ' Arrays are indexed by point number, not by row position, so their size comes from the
        ' largest NumPonto of any table. The IsDBNull test covers an empty table, whose MAX is
        ' NULL.
        NumMaxPto = 0 'utilizado para redimenssionar os vetores de resultados
        For i = 1 To 3
            If i > 1 Or i = 1 And TotPas > 0 Then
                Cmd = New OleDbCommand("SELECT MAX(NumPonto) FROM " & QualTab(i), CnxTrab)
                DtReader = Cmd.ExecuteReader
                With DtReader
                    If .Read AndAlso Not .IsDBNull(0) Then
                        If CInt(.Item(0)) > NumMaxPto Then NumMaxPto = .Item(0)
                    End If
                End With

                DtReader.Close()
                Cmd.Dispose()
            End If
        Next

        'Determinação numero máximo de links
        NumMaxLnk = 0 'utilizado para redimenssionar os vetores de resultados
        ' TotLnk is already known to be above zero, so MAX(UID) has a value here.
        Cmd = New OleDbCommand("SELECT MAX(UID) FROM Tk_Link_FEA", CnxTrab)
        DtReader = Cmd.ExecuteReader
        With DtReader
            If .Read Then
                NumMaxLnk = .Item(0)
            End If
        End With

        DtReader.Close()
        Cmd.Dispose()

        'Inicializa os vetores utilizados para armazenar os resultados e dados de entrada

        ReDim NumPtoArqDados(TotPto)

        i = 0
        For j = 1 To 3
            Cmd = New OleDbCommand("SELECT NumPonto FROM " & QualTab(j) & _
             " ORDER BY NumPonto", CnxTrab)

            DtReader = Cmd.ExecuteReader
            Do While DtReader.Read
                i = i + 1
                NumPtoArqDados(i) = DtReader.Item(0)
            Loop

            DtReader.Close()
            Cmd.Dispose()
        Next

        ' NumLnkArqDados(k) is the UID of the k-th link in UID order. That link later gets idEvol
        ' k - 1, and FO maps idEvol back through NumLnkArqDados(idEvol + 1).
        ReDim NumLnkArqDados(TotLnk)
        i = 0

        Cmd = New OleDbCommand("SELECT UID FROM Tk_Link_FEA" & _
         " ORDER BY UID", CnxTrab)

        DtReader = Cmd.ExecuteReader
        Do While DtReader.Read
            i = i + 1
            NumLnkArqDados(i) = DtReader.Item(0)
        Loop

        DtReader.Close()
        Cmd.Dispose()

        CnxTrab.Close()

        ' Result arrays are indexed by UID and by NumPonto, hence sized by the maxima rather than
        ' the counts.
        ReDim VarResulLnk(NumMaxLnk)
        ReDim VarResulPto(NumMaxPto)

        Fr.LblCalc.Text = "Montando variáveis..."
        Fr.Refresh()

        ' A network it refuses (it has said why) is not calculated, as in the OFK engine.
        If Not MontaVarEvol(NumMaxPto, NumMaxLnk) Then
            Fr.Close()
            Return False
        End If

        Fr.LblCalc.Text = "Iniciando o cálculo ..."
        Fr.Refresh()

        ReDim QVars(TotLnk + TotDem - 1)

        ' Adds NumMaxPto + 2 entries (indexes 0 to NumMaxPto + 1), so any point number indexes the
        ' list directly.
        For Cnt As Integer = 0 To NumMaxPto + 1
            MatrizProblema.Add(New NodeProblem)
        Next
        ' The decision vector has one slot per link flow (indexes 0 to TotLnk - 1) followed by one
        ' slot per demand supply (from TotLnk on).
        ReDim XLowerReal(TotLnk + TotDem - 1)
        ReDim XUpperReal(TotLnk + TotDem - 1)

        For Cnt As Integer = 0 To TotLnk + TotDem - 1
            XLowerReal(Cnt) = 0
            XUpperReal(Cnt) = 200
        Next

        de.XLower = XLowerReal
        de.XUpper = XUpperReal
        With de
            .DEConfig = New EA.Net.DEConfig
            .DEConfig.CR = Tk_G.DE_CR
            .DEConfig.F = Tk_G.DE_F
            .DEConfig.Estrategia = Tk_G.DE_Strategy

            ' Automatic size is five individuals per variable with a floor of 100: 15 variables
            ' give 75, raised to 100, while 30 give 150.
            If Tk_G.DE_AutoPopSize Then
                .DEConfig.NP = Math.Max((TotLnk + TotDem) * 5, 100)
            Else
                .DEConfig.NP = Tk_G.DE_PopSize
            End If


            .DEConfig.MaxGEN = Tk_G.DE_MaxGen

            ' FO adds link restriction penalties only while PesoBalRest > 0, so 0 switches them
            ' off.
            If Not Tk_G.DE_RestricoesLinks Then
                PesoBalRest = 0
            Else
                PesoBalRest = 1
            End If

            ' The optimizer scores each candidate through FO, which also returns the balance part
            ' through Cons.
            .DEConfig.CalculaFO = New EA.Net.DEConfig.delegateFO(AddressOf FO)

            .NVars = TotLnk + TotDem
        End With

        With Me
            Dim idLnk As Integer = 0
            Dim idNode As Integer = 0
            ' Walks the links in UID order. Each link gets idEvol Cnt - 1 before it is added to
            ' its start point's outgoing list and its end point's incoming list, so the listed
            ' entries carry the index FO uses; IndexOf keeps a link from being listed twice.
            For Cnt As Integer = 1 To TotLnk

                idLnk = NumLnkArqDados(Cnt)
                idNoIni = DadNlnk(idLnk).NoIni
                idNoFim = DadNlnk(idLnk).NoFim
                DadNlnk(idLnk).idEvol = Cnt - 1

                If MatrizProblema(idNoIni).ArrayLinkSub.IndexOf(DadNlnk(idLnk)) < 0 Then
                    MatrizProblema(idNoIni).ArrayLinkSub.Add(DadNlnk(idLnk))
                End If

                MatrizProblema(idNoIni).Node = DadNpto(idNoIni)

                ' A demand point gets its supply index the first time any link touches it: with
                ' TotLnk 4, the first demand met gets 4 and the next gets 5. Here idEvol 0 means
                ' not yet assigned, which cannot clash, because supply indexes start at TotLnk,
                ' which is at least 1. The index is stored in both MatrizProblema and DadNpto.
                If DadNpto(idNoIni).Tipo = 3 _
                AndAlso DadNpto(idNoIni).idEvol = 0 Then
                    MatrizProblema(idNoIni).Node.idEvol = TotLnk + idNode
                    DadNpto(idNoIni).idEvol = TotLnk + idNode
                    idNode = idNode + 1
                End If

                MatrizProblema(idNoFim).Node = DadNpto(idNoFim)

                If MatrizProblema(idNoFim).ArrayLinkAdd.IndexOf(DadNlnk(idLnk)) < 0 Then
                    MatrizProblema(idNoFim).ArrayLinkAdd.Add(DadNlnk(idLnk))
                End If

                If DadNpto(idNoFim).Tipo = 3 _
                AndAlso DadNpto(idNoFim).idEvol = 0 Then
                    MatrizProblema(idNoFim).Node.idEvol = TotLnk + idNode
                    DadNpto(idNoFim).idEvol = TotLnk + idNode
                    idNode = idNode + 1
                End If
            Next
        End With

        ' de.Optimize now runs on the worker thread and calls FO there.
        bgWorker.RunWorkerAsync()

        ' DoEvents keeps the form responsive while this method waits, until the worker finishes or
        ' a cancellation is requested.
        Do
            Application.DoEvents()
        Loop While bgWorker.IsBusy And Not bgWorker.CancellationPending

        ' Disposing the worker and setting Fr to Nothing makes both handlers ignore any event that
        ' arrives later.
        If bgWorker.CancellationPending Then
            bgWorker.Dispose()
            bgWorker = Nothing

            Fr.Close()
            Fr.Dispose()
            Fr = Nothing

            Return False
        Else
            Return True
        End If

    End Function

#Region "999.005 BackGroundWorkerCTR"

    ''' <summary>
    ''' Reads the best vector into the result arrays and then saves them, in that order. Each
    ''' failure closes the form and stops, and only a full success sets TemResulAloca and
    ''' flagPrecisaSalvar.
    ''' </summary>
    Private Sub bgWorkerFinalizou(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
        ' After Parar, CalculaAloca has already closed Fr and given up the run.
        If Fr Is Nothing Then Exit Sub
        ' An error on the worker leaves the best vector unfinished, so it is shown and nothing is read or saved.
        If e.Error IsNot Nothing Then
            MessageBox.Show("Erro na Rotina CalculaAloca." & Environment.NewLine & e.Error.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Fr.Cursor = Cursors.Default
            Fr.Close()
            Exit Sub
        End If
        Fr.LblCalc.Text = "Fim da otimização..."
        Fr.Refresh()

        Fr.LblCalc.Text = "Lendo os resultados:"
        Fr.Refresh()

        ' Must run before SalvaResulEvol, which writes only what this fills into VarResulLnk and
        ' VarResulPto.
        If Not LeArqOutEvol(TotLnk, TotRes, TotDem, TotPas) Then
            Fr.Cursor = Cursors.Default
            Fr.Close()
            Exit Sub
        End If

        Fr.LblCalc.Text = "Salvando resultados:"
        Fr.Refresh()


        If Not SalvaResulEvol(NumMaxPto, NumMaxLnk) Then
            Fr.Cursor = Cursors.Default
            Fr.Close()
            Exit Sub
        End If

        Tk_G.TemResulAloca = True
        flagPrecisaSalvar = True
        Fr.Cursor = Cursors.Default
        Fr.Close()
    End Sub

    ''' <summary>
    ''' The generation number arrives in e.UserState. The labels read FOMinGlobal and ConstMin
    ''' straight from the optimizer, so they show its values at the moment the report is handled.
    ''' </summary>
    Private Sub bgWorkerProgresso(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)
        ' A report already on its way when Parar closed Fr is dropped.
        If Fr Is Nothing Then Exit Sub
        Fr.lblProgresso.Text = "Geração n. " + e.UserState.ToString()
        Fr.LblCalc.Text = "Função Objetivo: " + de.FOMinGlobal.ToString("0.00")
        ' A remaining balance penalty above 0.01 is shown in red, otherwise in blue.
        If de.ConstMin > 0.01 Then
            Fr.lblConstraints.ForeColor = Drawing.Color.Red
        Else
            Fr.lblConstraints.ForeColor = Drawing.Color.Blue
        End If
        Fr.lblConstraints.Text = "Balanço nos nós: " + de.ConstMin.ToString("0.000")
        Fr.pgBar.Value = e.ProgressPercentage
    End Sub

    ''' <summary>
    ''' The worker is passed to Optimize, so this one call runs the whole search off the UI thread.
    ''' </summary>
    Private Sub bgWorker_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)
        de.Optimize(bgWorker)
    End Sub

#End Region
    ''' <summary>
    ''' Scores one candidate. QLink holds link flows at their idEvol and demand supplies at the
    ''' demand's idEvol. The result is the sum of the link restriction penalties and every node's FO
    ''' (deficit plus imbalance). Cons receives only the imbalanced nodes' FO, which
    ''' bgWorkerProgresso shows as ConstMin.
    ''' </summary>
    Public Function FO(ByVal QLink() As Double, Optional ByRef Cons As Double = 0) As Double
        Dim total As Double = 0
        Cons = 0

        ' Resets FO and FO3 on every entry, including skipped ones. FO3 collects return flows
        ' from other nodes, and every entry's FO is summed at the end.
        For Each Node In MatrizProblema
            Node.FO = 0
            Node.FO3 = 0
        Next

        ' Return flow: a demand sends supply × Lanc / Dem to node PtoLanc. For example, supply
        ' 8, Lanc 2 and Dem 10 give 1.6. All returns are in FO3 before any balance is checked,
        ' so the order of NumPonto does not matter.
        For Each Node In MatrizProblema
            If Node.Node.Tipo = 3 AndAlso Node.Node.PtoLanc > 0 Then
                MatrizProblema(Node.Node.PtoLanc).FO3 += QLink(Node.Node.idEvol) * (Node.Node.Lanc / Node.Node.Dem)
            End If
        Next

        ' Clearing every link's FORest lets each restricted link be penalised at most once per
        ' call, although it appears in the lists of both its end points.
        For idLnk = 0 To DadNlnk.GetUpperBound(0)
            DadNlnk(idLnk).FORest = 0
        Next

        For Each Node In MatrizProblema
            ' Entries for point numbers with no table row have no name and are skipped, so their
            ' FO stays 0.
            If Node.Node.Nome Is Nothing Then
                Continue For
            End If


            Node.FO1 = 0
            Node.FO2 = 0

            ' FO1 is the total inflow. A link below its positive Qrestr adds |Qrestr - flow| ×
            ' PesoBalRest: Qrestr 5 with flow 3 adds 2 when the weight is 1. The flag is set on
            ' the shared DadNlnk entry, found through NumLnkArqDados, so the other end point skips
            ' the same link.
            For Each linkAdd As t_DadNlnk In Node.ArrayLinkAdd
                Node.FO1 += QLink(linkAdd.idEvol)
                If linkAdd.Qrestr > 0 _
                AndAlso DadNlnk(NumLnkArqDados(linkAdd.idEvol + 1)).FORest = 0 _
                AndAlso PesoBalRest > 0 _
                AndAlso QLink(linkAdd.idEvol) < linkAdd.Qrestr Then
                    DadNlnk(NumLnkArqDados(linkAdd.idEvol + 1)).FORest = 1
                    temp = Math.Abs(DadNlnk(NumLnkArqDados(linkAdd.idEvol + 1)).Qrestr - QLink(linkAdd.idEvol))
                    If temp > Erro Then
                        total = total + temp * PesoBalRest
                    End If
                End If
            Next
            ' Same rule for outgoing links, with FO2 collecting the outflow as a negative sum.
            For Each linkSub As t_DadNlnk In Node.ArrayLinkSub
                Node.FO2 += -QLink(linkSub.idEvol)
                If linkSub.Qrestr > 0 _
                AndAlso DadNlnk(NumLnkArqDados(linkSub.idEvol + 1)).FORest = 0 _
                AndAlso PesoBalRest > 0 _
                AndAlso QLink(linkSub.idEvol) < linkSub.Qrestr Then
                    DadNlnk(NumLnkArqDados(linkSub.idEvol + 1)).FORest = 1
                    temp = Math.Abs(DadNlnk(NumLnkArqDados(linkSub.idEvol + 1)).Qrestr - QLink(linkSub.idEvol))
                    If temp > Erro Then
                        total = total + temp * PesoBalRest
                    End If
                End If
            Next

            ' Squared relative deficit: Dem 10 and supply 5 give 0.5² × 1000 = 250. A supply above
            ' Dem leaves FO at the 0 from the reset, so oversupply costs nothing here.
            If Node.Node.Tipo = 3 Then
                If Node.Node.Dem > 0 Then
                    If QLink(Node.Node.idEvol) <= Node.Node.Dem Then
                        Node.FO = ((Node.Node.Dem - QLink(Node.Node.idEvol)) / Node.Node.Dem) ^ 2 * PesoBalDem
                    End If
                Else
                    Node.FO = 0
                End If

                ' Demand balance: inflows + Qnat must equal supply plus outflows, since
                ' FO2 is already negative. For example, in 6, out 2, Qnat 1 and supply 5 give
                ' 0. A gap above Erro is weighted by PesoBalNo, and the node's whole FO,
                ' deficit term included, goes into Cons.
                temp = Math.Abs(Node.FO1 + Node.FO2 + Node.Node.Qnat - QLink(Node.Node.idEvol))
                If temp > Erro Then
                    Node.FO += temp * PesoBalNo
                    Cons = Cons + Node.FO
                End If
            ElseIf Node.Node.Tipo = 1 Then
                ' Passage balance: inflow plus returns in FO3, plus Lanc and Qnat, must equal the
                ' outflow. In 3, return 1, Lanc 0, Qnat 2 and out 6 give 0, while a gap of 1 costs
                ' 1e8.
                temp = Math.Abs(Node.FO3 + Node.FO1 + Node.FO2 + Node.Node.Lanc + Node.Node.Qnat)
                If temp > Erro Then
                    Node.FO = temp * PesoBalNo
                    Cons = Cons + Node.FO
                End If
            Else
                ' Every other type, reservoirs included, checks only that the outflow equals Qreg;
                ' out 5 with Qreg 5 gives 0. Inflows are not counted, and a gap is weighted at the
                ' highest rate.
                temp = Math.Abs(Node.FO2 + Node.Node.Qreg)
                If temp > Erro Then
                    Node.FO = temp * PesoBalRes
                    Cons = Cons + Node.FO
                End If

            End If
        Next
        ' The link penalties already in total are joined by every entry's FO, including entries
        ' skipped above, whose FO was reset to 0.
        For Each Node In MatrizProblema
            total = total + Node.FO
        Next


        Return total
    End Function

    ''' <summary>
    ''' Copies the best vector into the result arrays. Link Cnt reads vMelhor(Cnt - 1), which
    ''' matches the idEvol given in CalculaAloca, and each point type sums vMelhor over its incoming
    ''' and outgoing lists. Any exception shows a message and returns False, and bgWorkerFinalizou
    ''' then saves nothing.
    ''' </summary>
    Public Function LeArqOutEvol(ByVal tTotLnk As Integer, ByVal tTotRes As Integer, ByVal tTotDem As Integer, ByVal tTotPas As Integer) As Boolean
        'Grava os resultados do algoritmo de otimização
        Dim Cnt As Integer, idLnk As Integer
        Dim SomaQnatRef As Double

        Try
            If tTotLnk > 0 Then
                For Cnt = 1 To tTotLnk

                    ' The returned number indexes both VarResulLnk and DadNlnk.
                    idLnk = RetornaNumLnkBcoDados(Cnt)

                    With VarResulLnk(idLnk)
                        ' VazMax takes the Cmax set in MontaVarEvol: the network-wide cap, or Qreg
                        ' for a reservoir's outgoing link.
                        .VazMin = DadNlnk(idLnk).Qrestr
                        .VazMax = DadNlnk(idLnk).Cmax
                        .VazOtima = de.vMelhor(Cnt - 1)
                        .VazPerda = 0
                        .Custo = 0
                        .Qref = DadNlnk(idLnk).Qref
                        .Qrestr = DadNlnk(idLnk).Qrestr
                    End With
                Next
            End If

            ' Visits every point listed in NumPtoArqDados and fills only the fields of its type;
            ' stored values are rates taken from the vector, not volumes, so the volume fields are
            ' zeroed.
            For Cnt = 1 To NumPtoArqDados.GetUpperBound(0)

                idLnk = RetornaNumPtoBcoDados(Cnt)

                If MatrizProblema(idLnk).Node.Tipo = 2 Then
                    With VarResulPto(idLnk)
                        .VolIni = 0
                        .VolFim = 0
                        .VolMeta = 0
                        .VolVert = 0
                        .VazNat = DadNpto(idLnk).Qnat

                        SomaQnatRef = 0
                        For idx As Integer = 0 To MatrizProblema(idLnk).ArrayLinkAdd.Count - 1
                            SomaQnatRef = SomaQnatRef + de.vMelhor(MatrizProblema(idLnk).ArrayLinkAdd(idx).idEvol)
                        Next

                        .VazAflu = SomaQnatRef
                        .TransfDe = 0
                        .Evap = 0

                        SomaQnatRef = 0
                        For idx As Integer = 0 To MatrizProblema(idLnk).ArrayLinkSub.Count - 1
                            SomaQnatRef = SomaQnatRef + de.vMelhor(MatrizProblema(idLnk).ArrayLinkSub(idx).idEvol)
                        Next
                        .VazEflu = SomaQnatRef
                        ' For reservoirs Custo takes DemPrior, which MontaVarEvol sets to 1 for
                        ' every point that is not a demand.
                        .Custo = MatrizProblema(idLnk).Node.DemPrior
                        .Qreg = DadNpto(idLnk).Qreg
                    End With
                ElseIf MatrizProblema(idLnk).Node.Tipo = 1 Then
                    With VarResulPto(idLnk)
                        .VazNat = DadNpto(idLnk).Qnat

                        SomaQnatRef = 0
                        For idx As Integer = 0 To MatrizProblema(idLnk).ArrayLinkAdd.Count - 1
                            SomaQnatRef = SomaQnatRef + de.vMelhor(MatrizProblema(idLnk).ArrayLinkAdd(idx).idEvol)
                        Next

                        .VazAflu = SomaQnatRef
                        .TransfDe = 0

                        SomaQnatRef = 0
                        For idx As Integer = 0 To MatrizProblema(idLnk).ArrayLinkSub.Count - 1
                            SomaQnatRef = SomaQnatRef + de.vMelhor(MatrizProblema(idLnk).ArrayLinkSub(idx).idEvol)
                        Next

                        .VazEflu = SomaQnatRef
                    End With
                ElseIf MatrizProblema(idLnk).Node.Tipo = 3 Then

                    With VarResulPto(idLnk)
                        .Demanda = DadNpto(idLnk).Dem

                        SomaQnatRef = 0
                        For idx As Integer = 0 To MatrizProblema(idLnk).ArrayLinkAdd.Count - 1
                            SomaQnatRef = SomaQnatRef + de.vMelhor(MatrizProblema(idLnk).ArrayLinkAdd(idx).idEvol)
                        Next
                        ' Unlike reservoirs and passage points, a demand's VazAflu adds its Qnat
                        ' to the inflow from links.
                        SomaQnatRef = SomaQnatRef + MatrizProblema(idLnk).Node.Qnat
                        ' Deficit counts supply and Qreg against demand: Dem 10, supply 5 and
                        ' Qreg 0 give 5.
                        .Deficit = .Demanda - de.vMelhor(MatrizProblema(idLnk).Node.idEvol) - MatrizProblema(idLnk).Node.Qreg
                        .VazNat = MatrizProblema(idLnk).Node.Qnat
                        .VazAflu = SomaQnatRef
                        ' The return sent to PtoLanc in FO: supply 8, Lanc 2 and Dem 10 give 1.6.
                        If MatrizProblema(idLnk).Node.PtoLanc > 0 Then .TransfPara = de.vMelhor(MatrizProblema(idLnk).Node.idEvol) * MatrizProblema(idLnk).Node.Lanc / .Demanda
                        SomaQnatRef = 0
                        For idx As Integer = 0 To MatrizProblema(idLnk).ArrayLinkSub.Count - 1
                            SomaQnatRef = SomaQnatRef + de.vMelhor(MatrizProblema(idLnk).ArrayLinkSub(idx).idEvol)
                        Next
                        .VazEflu = SomaQnatRef

                        .Custo = DadNpto(idLnk).DemPrior
                    End With
                End If

            Next

            Return True

        Catch ex As Exception
            MessageBox.Show("Erro na Rotina LeArqOut." & Environment.NewLine & ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Fills DadNpto, indexed by NumPonto, and DadNlnk, indexed by UID, from the four tables, then
    ''' sets link capacities. It returns False, with a message, when a reservoir has more than one
    ''' outgoing link or any read fails.
    ''' </summary>
    Public Function MontaVarEvol(ByVal tNumMaxPto As Integer, ByVal tNumMaxLnk As Integer) As Boolean
        Dim Qry As OleDbCommand, Stb As OleDbConnection, DtReader As OleDbDataReader, Cnt1 As Integer, Cnt2 As Integer, TemLnkSaindo As Integer

        Try
            'Dimenciona o vetor com as variaveis e no de leitura de dados
            ReDim DadNlnk(tNumMaxLnk), DadNpto(tNumMaxPto)

            'Inicializa as variaveis no
            For Cnt1 = 1 To tNumMaxPto
                ' Default priority for every point; demand rows overwrite it below.
                DadNpto(Cnt1).DemPrior = 1
            Next Cnt1

            'Lê o banco de dados com os resultados
            Stb = New OleDbConnection(CnxString)
            Stb.Open()

            'Lê Dado de Entrada/Saida Tipo No *****************************************************
            Qry = New OleDbCommand("SELECT NumPonto, Nome, Tipo, Qnat, Lanc" & _
               " FROM Tk_No_FEA ORDER BY NumPonto", Stb)

            DtReader = Qry.ExecuteReader

            With DtReader
                ' Each row goes to the slot of its NumPonto. If a number appears in more than one
                ' table, the table read later wins, demands being read last.
                Do While .Read
                    DadNpto(.Item(0)).Nome = .Item(1)
                    DadNpto(.Item(0)).Tipo = .Item(2)
                    DadNpto(.Item(0)).Qnat = .Item(3)
                    DadNpto(.Item(0)).Lanc = .Item(4)
                Loop
            End With
            DtReader.Close()

            Qry.Dispose()


            'Lê Dado de Entrada/Saida Tipo Res *****************************************************
            Qry = New OleDbCommand("SELECT NumPonto, Nome, Tipo, Qreg, QnatRef, Qnat" & _
               " FROM Tk_Res_FEA ORDER BY NumPonto", Stb)

            DtReader = Qry.ExecuteReader

            With DtReader
                Do While .Read
                    DadNpto(.Item(0)).Nome = .Item(1)
                    DadNpto(.Item(0)).Tipo = .Item(2)

                    DadNpto(.Item(0)).Qreg = .Item(3)
                    DadNpto(.Item(0)).QnatRef = .Item(4)
                    DadNpto(.Item(0)).Qnat = .Item(5)
                Loop
            End With
            DtReader.Close()

            Qry.Dispose()


            'Lê Dado de Entrada/Saida Tipo Dem *****************************************************
            Qry = New OleDbCommand("SELECT NumPonto, Nome, Tipo, Dem, DemPrior, Qnat, Lanc, PtoLanc" & _
               " FROM Tk_Dem_FEA ORDER BY NumPonto", Stb)

            DtReader = Qry.ExecuteReader

            With DtReader
                Do While .Read
                    DadNpto(.Item(0)).Nome = .Item(1)
                    DadNpto(.Item(0)).Tipo = .Item(2)
                    DadNpto(.Item(0)).Dem = .Item(3)
                    DadNpto(.Item(0)).DemPrior = .Item(4)
                    DadNpto(.Item(0)).Qnat = .Item(5)
                    DadNpto(.Item(0)).Lanc = .Item(6)
                    DadNpto(.Item(0)).PtoLanc = .Item(7)
                Loop
            End With
            DtReader.Close()

            Qry.Dispose()

            Qry = New OleDbCommand("SELECT UID, Nome, NoIni, NoFim, Qref, Qrestr" & _
                " FROM Tk_Link_FEA ORDER BY UID", Stb)

            DtReader = Qry.ExecuteReader

            With DtReader
                Do While .Read
                    DadNlnk(.Item(0)).Nome = .Item(1)
                    DadNlnk(.Item(0)).NoIni = .Item(2)
                    DadNlnk(.Item(0)).NoFim = .Item(3)
                    DadNlnk(.Item(0)).Qref = .Item(4)
                    DadNlnk(.Item(0)).Qrestr = .Item(5)
                Loop
            End With
            DtReader.Close()


            Qry.Dispose()

            Stb.Close()

            ' Network-wide link cap: ten times the summed Qnat, plus Lanc for passage points. A
            ' passage point with Qnat 2 and Lanc 1 and a reservoir with Qnat 12 give (3 + 12) × 10
            ' = 150.
            CmaxLnk = 0
            For Cnt1 = 1 To tNumMaxPto
                If DadNpto(Cnt1).Tipo = 1 Then
                    CmaxLnk = CmaxLnk + DadNpto(Cnt1).Qnat + DadNpto(Cnt1).Lanc
                Else
                    CmaxLnk = CmaxLnk + DadNpto(Cnt1).Qnat
                End If
            Next Cnt1
            CmaxLnk = CmaxLnk * 10.0

            For Cnt1 = 1 To tNumMaxLnk
                DadNlnk(Cnt1).Cmax = CmaxLnk
                DadNlnk(Cnt1).TemResIni = False
            Next

            'localiza qual é o link de restrição na saida do reservatório
            For Cnt1 = 1 To tNumMaxPto
                If DadNpto(Cnt1).Tipo = 2 Then
                    TemLnkSaindo = 0

                    For Cnt2 = 1 To tNumMaxLnk
                        If DadNlnk(Cnt2).NoIni = Cnt1 Then
                            DadNlnk(Cnt2).TemResIni = True
                            TemLnkSaindo = TemLnkSaindo + 1
                            If TemLnkSaindo > 1 Then
                                MessageBox.Show("Existe mais de um link saindo do reservatório " & DadNpto(Cnt1).Nome & ", o que não é permitido. É necessário corrigir a rede para poder efetuar os cálculos.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Return False
                            End If
                            DadNlnk(Cnt2).Cmax = DadNpto(Cnt1).Qreg
                        End If
                    Next
                End If
            Next

            Return True
        Catch ex As Exception
            ' Closes whatever reader or connection was open when the error was raised before
            ' showing it.
            If DtReader IsNot Nothing Then DtReader.Close()
            If Stb IsNot Nothing Then Stb.Close()
            MessageBox.Show("Erro na Rotina MontaVariaveis." & Environment.NewLine & ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns True for a character outside the class chosen by Tipo and False otherwise, including
    ''' for any Tipo other than 0 to 2.
    ''' </summary>
    Public Function ObjKeyPress(ByVal QualTecla As Char, ByVal Tipo As Integer) As Boolean
        Select Case Tipo
            Case 0 'Inteiro
                ' For integers, both comma and period count as outside the class.
                If QualTecla = "," Or QualTecla = "." Then
                    Return True
                End If
            Case 1 'Real
                ' And binds tighter than Or, so only the separator that differs from the current
                ' culture's decimal separator returns True.
                If QualTecla = "," And NumberFormatInfo.CurrentInfo.NumberDecimalSeparator = "." Or _
                (QualTecla = "." And NumberFormatInfo.CurrentInfo.NumberDecimalSeparator = ",") Then
                    Return True
                End If
            Case 2 'string
                ' The allowed set is backspace, hyphen, digits, letters of either case and
                ' underscore. Keys.D0 to D9 and Keys.A to Z share their codes with the ASCII
                ' digits and uppercase letters, which is why these ranges work on character codes.
                Select Case ASC(QualTecla)
                    Case Keys.Back, 45 ' retrocesso e hífen
                    Case Keys.D0 To Keys.D9
                    Case Keys.A To Keys.Z
                    Case 95 ' sublinhado
                    Case 97 To 122 ' letras minúsculas
                    Case Else
                        Return True
                End Select
        End Select

    End Function

    'Grava os resultados do algoritmo de otimização
    Public Function SalvaResulEvol(ByVal tNumMaxPto As Integer, ByVal tNumMaxLnk As Integer) As Boolean
        ' QualDeficit and QualCorrViol are indexed by point number and UID and start at 0, so
        ' points and links with nothing computed below write 0 to Falha.
        Dim Cnt As Integer, Stb As OleDbConnection, Qry As OleDbCommand, QualSt As String,
            QualDeficit(tNumMaxPto) As Single, QualCorrViol(tNumMaxLnk) As Single, QualTrans As OleDbTransaction

        ' Inserts reservoir, demand, passage and link rows into the Aloca_Resul tables, then
        ' writes the relative deficit and the restriction shortfall into the Falha columns. The
        ' inserts run without a transaction, while each Falha update commits on its own.
        Try
            ApagaResultados(0)

            Stb = New OleDbConnection(CnxString)
            Stb.Open()

            'Grava os resultados dos reservatórios
            For Cnt = 1 To tNumMaxPto
                If DadNpto(Cnt).Tipo = 2 Then
                    QualSt = "INSERT INTO Aloca_ResulRes (Res, VolIni, VolFim, VolMeta, VolVert, VazNat, VazAflu, " & _
                             "TransfDe, Evap, VazEflu, Custo, Qreg) VALUES (@A, @B, @C, @D, @E, @F, @G, @H, @I, @J, @K, @L)"
                    Qry = New OleDbCommand(QualSt, Stb)
                    With Qry.Parameters
                        .Clear()
                        .AddWithValue("@A", Cnt)
                        .AddWithValue("@B", VarResulPto(Cnt).VolIni)
                        .AddWithValue("@C", VarResulPto(Cnt).VolFim)
                        .AddWithValue("@D", VarResulPto(Cnt).VolMeta)
                        .AddWithValue("@E", VarResulPto(Cnt).VolVert)
                        .AddWithValue("@F", VarResulPto(Cnt).VazNat)
                        .AddWithValue("@G", VarResulPto(Cnt).VazAflu)
                        .AddWithValue("@H", VarResulPto(Cnt).TransfDe)
                        .AddWithValue("@I", VarResulPto(Cnt).Evap)
                        .AddWithValue("@J", VarResulPto(Cnt).VazEflu)
                        .AddWithValue("@K", VarResulPto(Cnt).Custo)
                        .AddWithValue("@L", VarResulPto(Cnt).Qreg)
                    End With

                    Qry.ExecuteNonQuery()
                    Qry.Dispose()
                End If
            Next


            For Cnt = 1 To tNumMaxPto
                If DadNpto(Cnt).Tipo = 3 Then

                    QualSt = "INSERT INTO Aloca_ResulDem (Dem, Demanda, Deficit, VazNat, VazAflu, " & _
                             "TransfDe, TransfPara, VazEflu, Custo) VALUES (@A, @B, @C, @D, @E, @F, @G, @H, @I)"
                    Qry = New OleDbCommand(QualSt, Stb)
                    With Qry.Parameters
                        .Clear()
                        .AddWithValue("@A", Cnt)
                        .AddWithValue("@B", VarResulPto(Cnt).Demanda)
                        .AddWithValue("@C", VarResulPto(Cnt).Deficit)
                        .AddWithValue("@D", VarResulPto(Cnt).VazNat)
                        .AddWithValue("@E", VarResulPto(Cnt).VazAflu)
                        .AddWithValue("@F", VarResulPto(Cnt).TransfDe)
                        .AddWithValue("@G", VarResulPto(Cnt).TransfPara)
                        .AddWithValue("@H", VarResulPto(Cnt).VazEflu)
                        .AddWithValue("@I", VarResulPto(Cnt).Custo)

                        If VarResulPto(Cnt).Demanda > 0 Then
                            ' Relative deficit: Deficit 5 of Demanda 10 stores 0.5; a zero demand
                            ' leaves 0.
                            QualDeficit(Cnt) = VarResulPto(Cnt).Deficit / VarResulPto(Cnt).Demanda
                        End If
                    End With

                    With Qry
                        .ExecuteNonQuery()
                        .Dispose()
                    End With
                End If
            Next


            'Grava os resultados dos pontos de passagem
            For Cnt = 1 To tNumMaxPto
                If DadNpto(Cnt).Tipo = 1 Then
                    QualSt = "INSERT INTO Aloca_ResulPas (Pas, VazNat, VazAflu, " & _
                             "TransfDe, VazEflu) VALUES (@A, @B, @C, @D, @E)"

                    Qry = New OleDbCommand(QualSt, Stb)
                    With Qry.Parameters
                        .Clear()
                        .AddWithValue("@A", Cnt)
                        .AddWithValue("@B", VarResulPto(Cnt).VazNat)
                        .AddWithValue("@C", VarResulPto(Cnt).VazAflu)
                        .AddWithValue("@D", VarResulPto(Cnt).TransfDe)
                        .AddWithValue("@E", VarResulPto(Cnt).VazEflu)
                    End With

                    With Qry
                        .ExecuteNonQuery()
                        .Dispose()
                    End With

                End If
            Next Cnt

            'Grava os resultados dos links
            For Cnt = 1 To tNumMaxLnk
                ' NoIni > 0 picks the UIDs that had a link row, skipping gaps left in DadNlnk by
                ' ReDim.
                If DadNlnk(Cnt).NoIni > 0 Then

                    QualSt = "INSERT INTO Aloca_ResulLnk (Lnk, VazMin, VazMax, VazOtima, VazPerda, Custo, Qref, Qrestr) VALUES " & _
                         "(@A, @B, @C, @D, @E, @F, @G, @H)"

                    Qry = New OleDbCommand(QualSt, Stb)
                    With Qry.Parameters
                        .Clear()
                        .AddWithValue("@A", Cnt)
                        .AddWithValue("@B", VarResulLnk(Cnt).VazMin)
                        .AddWithValue("@C", VarResulLnk(Cnt).VazMax)
                        .AddWithValue("@D", VarResulLnk(Cnt).VazOtima)
                        .AddWithValue("@E", VarResulLnk(Cnt).VazPerda)
                        .AddWithValue("@F", VarResulLnk(Cnt).Custo)
                        .AddWithValue("@G", VarResulLnk(Cnt).Qref)
                        .AddWithValue("@H", VarResulLnk(Cnt).Qrestr)

                        ' Shortfall below the restriction: Qrestr 5 with optimum 3 gives 2; a flow
                        ' at or above Qrestr leaves 0.
                        If VarResulLnk(Cnt).VazOtima < VarResulLnk(Cnt).Qrestr Then
                            QualCorrViol(Cnt) = VarResulLnk(Cnt).Qrestr - VarResulLnk(Cnt).VazOtima
                        End If

                    End With

                    Qry.ExecuteNonQuery()
                    Qry.Dispose()
                End If
            Next

            For Cnt = 1 To tNumMaxPto
                If DadNpto(Cnt).Tipo = 3 Then
                    Qry = New OleDbCommand


                    Qry.Connection = Stb
                    QualTrans = Stb.BeginTransaction(IsolationLevel.ReadCommitted)
                    Qry.Transaction = QualTrans
                    Qry.CommandText = "UPDATE Tk_Dem_FEA SET Falha = @A WHERE NumPonto = @B"
                    ' Falha receives the ratio as text, formatted by the current culture.
                    Qry.Parameters.AddWithValue("@A", QualDeficit(Cnt).ToString)
                    Qry.Parameters.AddWithValue("@B", Cnt)
                    Qry.ExecuteNonQuery()
                    QualTrans.Commit()
                    Qry.Dispose()
                End If
            Next

            For Cnt = 1 To tNumMaxLnk
                If DadNlnk(Cnt).NoIni > 0 Then
                    Qry = New OleDbCommand


                    Qry.Connection = Stb
                    QualTrans = Stb.BeginTransaction(IsolationLevel.ReadCommitted)
                    Qry.Transaction = QualTrans
                    Qry.CommandText = "UPDATE Tk_Link_FEA SET Falha = @A WHERE UID = @B"
                    ' Same pattern for links: the shortfall computed above goes to Falha, keyed by
                    ' UID.
                    Qry.Parameters.AddWithValue("@A", QualCorrViol(Cnt).ToString)
                    Qry.Parameters.AddWithValue("@B", Cnt)
                    Qry.ExecuteNonQuery()
                    QualTrans.Commit()
                    Qry.Dispose()
                End If
            Next

            Stb.Close()


            Return True
        Catch ex As Exception
            MessageBox.Show("Erro na Rotina SalvaResul." & Environment.NewLine & ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function
#End Region

End Class
