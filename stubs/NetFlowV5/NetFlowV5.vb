' Stand-in for NetFlowV5.exe, the external Out-of-Kilter allocation solver that SyteRel starts from
' Aloca_MdRotinas.ChamaExecutavel: NetFlowV5.exe entrada.mls saida.out erro.xxx FimCalc.out
' Reads the data file written by GravaArqDados (one value a line, decimal point, records closed by
' the slash line, points and links named by their position in the file), computes a minimum-cost
' flow for the single period written (natural inflows at the points, link bounds, the reservoir's
' fixed release, demands served by priority, returns re-entering at their point) and writes the
' fixed-width results LeArqOut reads, plus "T", or "F" when no feasible allocation exists, in
' FimCalc.out. Errors go to the error file.
Module NetFlowV5

    Private Const LINHA_SEPARADORA As String = "///////////////"
    Private Const EPS As Double = 0.000000001
    Private Const TOLERANCIA As Double = 0.000001
    ' Reward of the arcs that force a link's lower bound (the reservoir's release) to be met first.
    Private Const CUSTO_LIMINF As Double = -1000000000.0

    ' Point of the network: Tipo 1 junction, 2 reservoir, 3 demand.
    Private Class Ponto
        Public Pos As Integer, Tipo As Integer, Qnat As Double, Prior As Double
        Public Dem As Double, Vmax As Double, Vini As Double, Meta As Double
        Public PtoRet As Integer, PctRet As Double
    End Class

    Private Class Link
        Public Pos As Integer, Ini As Integer, Fim As Integer, Lo As Double, Cap As Double
    End Class

    Private Class Arco
        Public De As Integer, Para As Integer, Cap As Double, Custo As Double, Fluxo As Double
    End Class

    Private Linhas() As String, Lin As Integer, TotPto As Integer
    Private Pontos As New List(Of Ponto), Lnks As New List(Of Link)
    Private Arcos As List(Of Arco)

    Function Main(ByVal Args() As String) As Integer
        '
        If Args.Length < 4 Then
            Console.Error.WriteLine("Uso: NetFlowV5 entrada.mls saida.out erro.xxx FimCalc.out")
            Return 1
        End If
        '
        Dim Saida As New List(Of String), Ok As Boolean
        '
        Try
            LeDados(Args(0))
            Ok = Resolve(Saida)
            If Not Ok Then File.WriteAllText(Args(2), "Não existe alocação viável: a água não tem " &
                "saída ou as descargas obrigatórias dos reservatórios não podem ser atendidas." & Environment.NewLine)
        Catch ex As Exception
            Saida.Clear() : Saida.Add("NetFlowV5: " & ex.Message)
            File.WriteAllText(Args(2), ex.Message & Environment.NewLine)
        End Try
        ' The results file is written even on failure, because the caller converts it before it
        ' looks at FimCalc.out.
        File.WriteAllLines(Args(1), Saida)
        File.WriteAllText(Args(3), If(Ok, "T", "F") & Environment.NewLine)
        Return If(Ok, 0, 2)
        '
    End Function

    Private Function Prox() As String
        If Lin >= Linhas.Length Then Throw New InvalidDataException("Fim inesperado do arquivo de dados.")
        Lin += 1
        Return Linhas(Lin - 1)
    End Function

    Private Function Num() As Double
        Return Double.Parse(Prox().Trim, NumberStyles.Float, CultureInfo.InvariantCulture)
    End Function

    ' A whole number within Min..Max (a position in the file).
    Private Function Inteiro(ByVal Min As Integer, ByVal Max As Integer) As Integer
        Dim V = CInt(Num())
        If V < Min Or V > Max Then Throw New InvalidDataException("Posição " & V & " fora da rede na linha " & Lin & ".")
        Return V
    End Function

    Private Function Logico() As Boolean
        Return Prox().Trim.ToUpperInvariant = ".TRUE."
    End Function

    ' A flag and, when true, 12 monthly values. GravaArqDados writes 12 equal values, so month 1
    ' is the value of the period.
    Private Function Serie() As Double
        If Not Logico() Then Return 0
        Dim V = Num()
        For M = 2 To 12 : Num() : Next
        Return V
    End Function

    Private Sub Separador()
        If Prox().Trim <> LINHA_SEPARADORA Then Throw New InvalidDataException("Separador esperado na linha " & Lin & ".")
    End Sub

    Private Function NovoPonto(ByVal Tipo As Integer, ByVal Visto() As Boolean) As Ponto
        Dim P As New Ponto With {.Tipo = Tipo, .Pos = Inteiro(1, TotPto)}
        If Visto(P.Pos) Then Throw New InvalidDataException("Ponto " & P.Pos & " repetido.")
        Visto(P.Pos) = True : Prox() 'nome
        Pontos.Add(P)
        Return P
    End Function

    Private Sub LeDados(ByVal Arq As String)
        '
        Linhas = File.ReadAllLines(Arq) : Lin = 0
        For I = 1 To 4 : Num() : Next
        Separador()
        Dim Cont(9) As Integer
        For I = 0 To 9 : Cont(I) = CInt(Num()) : Next
        Separador()
        For I = 1 To 3 : Num() : Next
        Separador()
        '
        TotPto = Cont(0)
        ' The counts are table row counts and the records are chosen by type, so they must agree.
        If Cont(2) + Cont(4) + Cont(5) <> TotPto Then
            Throw New InvalidDataException("O total de pontos não confere com reservatórios, demandas e nós.")
        End If
        Dim Visto(TotPto) As Boolean, VistoLnk(Cont(1)) As Boolean
        '
        For I = 1 To Cont(2)
            Dim R = NovoPonto(2, Visto)
            Logico() : R.Qnat = Serie() : Logico()
            R.Prior = Num() : Num() : Num() : R.Vmax = Num() : R.Vini = Num()
            For J = 1 To 16 : Num() : Next 'tabela e evaporação
            R.Meta = Serie()
            Separador()
        Next
        '
        For I = 1 To Cont(4)
            Dim D = NovoPonto(3, Visto)
            Logico() : D.Qnat = Serie() : D.Prior = Num() : D.Dem = Serie()
            If CInt(Num()) = 1 Then D.PtoRet = Inteiro(0, TotPto) : D.PctRet = Num()
            Separador()
        Next
        '
        For I = 1 To Cont(5)
            NovoPonto(1, Visto).Qnat = Serie()
            Separador()
        Next
        '
        For I = 1 To Cont(1)
            Dim L As New Link With {.Pos = Inteiro(1, Cont(1))}
            If VistoLnk(L.Pos) Then Throw New InvalidDataException("Link " & L.Pos & " repetido.")
            VistoLnk(L.Pos) = True
            L.Ini = Inteiro(1, TotPto) : L.Fim = Inteiro(1, TotPto) : Num()
            L.Lo = Num() : L.Cap = Serie() : Logico() : Num()
            Separador()
            Lnks.Add(L)
        Next
        '
    End Sub

    ''' <summary>
    ''' Solves the allocation, feeding each demand's return back in at its point until the returns
    ''' settle, and writes the results in LeArqOut's layout. Returns False when infeasible.
    ''' </summary>
    Private Function Resolve(ByVal Saida As List(Of String)) As Boolean
        '
        Dim Ret(TotPto) As Double, Novo() As Double, Ok As Boolean
        Dim ALnk() As Arco = Nothing, APto() As Arco = Nothing, ASai() As Arco = Nothing
        '
        For Iter = 1 To 50
            Ok = Aloca(Ret, ALnk, APto, ASai)
            ReDim Novo(TotPto)
            For Each D In Pontos
                If D.Tipo = 3 AndAlso D.PtoRet > 0 Then Novo(D.PtoRet) += APto(D.Pos).Fluxo * D.PctRet / 100
            Next
            Dim Dif = 0.0
            For P = 1 To TotPto : Dif = Max(Dif, Abs(Novo(P) - Ret(P))) : Next
            If Dif < TOLERANCIA / 10 Then Exit For
            If Iter < 50 Then Ret = Novo
        Next
        '
        Dim Aflu(TotPto) As Double, Eflu(TotPto) As Double, Meses As String = ""
        For Each L In Lnks
            Aflu(L.Fim) += ALnk(L.Pos).Fluxo + L.Lo : Eflu(L.Ini) += ALnk(L.Pos).Fluxo + L.Lo
        Next
        For P = 1 To TotPto
            If ASai(P) IsNot Nothing Then Eflu(P) += ASai(P).Fluxo
        Next
        For M = 1 To 12 : Meses &= M.ToString.PadLeft(5) : Next
        '
        Saida.Add("NetFlowV5 - resultados") : Saida.Add(Meses)
        If Lnks.Count > 0 Then Saida.Add("LINKS: VazMin VazMax VazOtima VazPerda Custo")
        For Each L In Lnks
            Escreve(Saida, L.Pos, L.Lo, L.Cap, ALnk(L.Pos).Fluxo + L.Lo, 0, 0)
        Next
        For Each T In {2, 3, 1}
            If Pontos.Exists(Function(X) X.Tipo = T) Then
                Saida.Add({"", "NOS: VazNat VazAflu TransfDe VazEflu",
                           "RESERVATORIOS: VolIni VolFim VolMeta VolVert VazNat VazAflu TransfDe Evap VazEflu Custo",
                           "DEMANDAS: Demanda Deficit VazNat VazAflu TransfDe TransfPara VazEflu Custo"}(T))
            End If
            For Each P In Pontos.FindAll(Function(X) X.Tipo = T)
                Dim N = P.Pos
                Select Case T
                    Case 2 : Escreve(Saida, N, P.Vini, P.Vini + APto(N).Fluxo, P.Vmax * P.Meta / 100, 0,
                                     P.Qnat, Aflu(N), Ret(N), 0, Eflu(N), APto(N).Custo)
                    Case 3 : Escreve(Saida, N, P.Dem, P.Dem - APto(N).Fluxo, P.Qnat, Aflu(N), Ret(N),
                                     APto(N).Fluxo * P.PctRet / 100, Eflu(N), APto(N).Custo)
                    Case 1 : Escreve(Saida, N, P.Qnat, Aflu(N), Ret(N), Eflu(N))
                End Select
            Next
        Next
        Return Ok
        '
    End Function

    ''' <summary>
    ''' Builds and solves the network for the given returns. Nodes are the file positions plus a
    ''' source S (the inflows) and a sink T. Links are arcs of cost 0; each demand and reservoir has
    ''' an arc to T worth -(100 - priority), so priority 1 is served first; a point with no link
    ''' leaving it spills to T at cost 0. Feasible when every inflow reaches T and every lower bound
    ''' is met.
    ''' </summary>
    Private Function Aloca(ByVal Ret() As Double, ByRef ALnk() As Arco, ByRef APto() As Arco,
                           ByRef ASai() As Arco) As Boolean
        '
        Dim S = TotPto + 1, T = TotPto + 2, Bal(TotPto) As Double, Saem(TotPto) As Integer
        Arcos = New List(Of Arco)
        ReDim ALnk(Lnks.Count), APto(TotPto), ASai(TotPto)
        '
        For Each P In Pontos : Bal(P.Pos) = P.Qnat + Ret(P.Pos) : Next
        For Each L In Lnks
            ' A lower bound moves its flow from the start node's balance to the end node's.
            ALnk(L.Pos) = NovoArco(L.Ini, L.Fim, Max(L.Cap - L.Lo, 0), 0)
            Bal(L.Ini) -= L.Lo : Bal(L.Fim) += L.Lo : Saem(L.Ini) += 1
        Next
        For Each P In Pontos
            If P.Tipo = 3 Then APto(P.Pos) = NovoArco(P.Pos, T, P.Dem, -(100 - P.Prior))
            If P.Tipo = 2 Then APto(P.Pos) = NovoArco(P.Pos, T, Max(P.Vmax - P.Vini, 0), -(100 - P.Prior))
            If Saem(P.Pos) = 0 Then ASai(P.Pos) = NovoArco(P.Pos, T, Double.MaxValue, 0)
        Next
        '
        Dim Total = 0.0, LimInf As New List(Of Arco)
        For P = 1 To TotPto
            If Bal(P) > EPS Then Total += Bal(P) : NovoArco(S, P, Bal(P), 0)
            If Bal(P) < -EPS Then LimInf.Add(NovoArco(P, T, -Bal(P), CUSTO_LIMINF))
        Next
        '
        Aloca = Total - FluxoCustoMinimo(T, S, T, Total) < TOLERANCIA
        For Each A In LimInf
            If A.Cap - A.Fluxo > TOLERANCIA Then Aloca = False
        Next
        '
    End Function

    Private Function NovoArco(ByVal De As Integer, ByVal Para As Integer, ByVal Cap As Double,
                              ByVal Custo As Double) As Arco
        Dim A As New Arco With {.De = De, .Para = Para, .Cap = Cap, .Custo = Custo}
        Arcos.Add(A)
        Return A
    End Function

    ''' <summary>
    ''' Successive shortest paths: sends up to Total from S to T, each time along the cheapest path
    ''' of the residual network (Bellman-Ford, since costs are negative). Returns the flow sent.
    ''' </summary>
    Private Function FluxoCustoMinimo(ByVal N As Integer, ByVal S As Integer, ByVal T As Integer,
                                      ByVal Total As Double) As Double
        '
        Dim Enviado = 0.0
        '
        Do While Total - Enviado > EPS
            Dim D(N) As Double, Pred(N) As Arco, Frente(N) As Boolean
            For I = 0 To N : D(I) = Double.PositiveInfinity : Next
            D(S) = 0
            For K = 0 To N
                Dim Mudou = False
                For Each A In Arcos
                    If A.Cap - A.Fluxo > EPS AndAlso D(A.De) + A.Custo < D(A.Para) Then
                        D(A.Para) = D(A.De) + A.Custo : Pred(A.Para) = A : Frente(A.Para) = True : Mudou = True
                    End If
                    If A.Fluxo > EPS AndAlso D(A.Para) - A.Custo < D(A.De) Then
                        D(A.De) = D(A.Para) - A.Custo : Pred(A.De) = A : Frente(A.De) = False : Mudou = True
                    End If
                Next
                If Not Mudou Then Exit For
            Next
            If Double.IsInfinity(D(T)) Then Exit Do
            '
            Dim F = Total - Enviado, V = T
            Do While V <> S
                If Frente(V) Then F = Min(F, Pred(V).Cap - Pred(V).Fluxo) : V = Pred(V).De Else F = Min(F, Pred(V).Fluxo) : V = Pred(V).Para
            Loop
            V = T
            Do While V <> S
                If Frente(V) Then Pred(V).Fluxo += F : V = Pred(V).De Else Pred(V).Fluxo -= F : V = Pred(V).Para
            Loop
            Enviado += F
        Loop
        '
        Return Enviado
        '
    End Function

    ' One record: the position and the first value on the first line, then one value a line.
    Private Sub Escreve(ByVal Saida As List(Of String), ByVal Pos As Integer, ByVal ParamArray V() As Double)
        For I = 0 To V.Length - 1
            Saida.Add(If(I = 0, Pos.ToString.PadLeft(4), "    ") & Valor(V(I)))
        Next
    End Sub

    ' 13 columns with a decimal point, in exponent form when the number does not fit.
    Private Function Valor(ByVal V As Double) As String
        Dim T = V.ToString("0.0000", CultureInfo.InvariantCulture)
        If T.Length > 13 Then T = V.ToString("0.0000E+00", CultureInfo.InvariantCulture)
        Return T.PadLeft(13)
    End Function

End Module
