' EA.Net: differential-evolution optimiser (Storn and Price) used by the evolutive allocation
' engine (Aloca_MdRotinasEvol). Minimises DEConfig.CalculaFO within XLower..XUpper.
Public Class DE

    Public Property XLower As Double()
    Public Property XUpper As Double()
    Public Property NVars As Integer
    Public Property DEConfig As DEConfig
    ''' <summary>Best objective found.</summary>
    Public Property FOMinGlobal As Double
    ''' <summary>Constraint value of the best vector.</summary>
    Public Property ConstMin As Double
    ''' <summary>Copy of the best vector.</summary>
    Public Property vMelhor As Double()

    ''' <summary>
    ''' Runs DEConfig.MaxGEN generations, one objective call at a time. Reports progress through
    ''' the worker (percentage, generation number as UserState) and stops early when
    ''' CancellationPending is set.
    ''' </summary>
    Public Sub Optimize(ByVal worker As BackgroundWorker)
        Dim c = DEConfig
        Dim D = NVars
        ' The two-difference strategies need five members besides the target.
        Dim NP = Math.Max(c.NP, 6)
        Dim rnd As New Random()
        Dim pop(NP - 1)() As Double
        Dim fit(NP - 1) As Double
        Dim cons As Double

        FOMinGlobal = Double.MaxValue
        For i = 0 To NP - 1
            pop(i) = New Double(D - 1) {}
            For j = 0 To D - 1
                pop(i)(j) = XLower(j) + rnd.NextDouble() * (XUpper(j) - XLower(j))
            Next
            cons = 0
            fit(i) = c.CalculaFO(pop(i), cons)
            If fit(i) < FOMinGlobal Then Guarda(pop(i), fit(i), cons)
        Next

        Dim binomial = c.Estrategia > 5
        Dim esquema = (c.Estrategia - 1) Mod 5 + 1
        Dim r(4) As Integer
        Dim relogio = Stopwatch.StartNew()

        For gen = 1 To c.MaxGEN
            If worker IsNot Nothing AndAlso worker.CancellationPending Then Exit For

            For i = 0 To NP - 1
                ' Five distinct members, all different from the target.
                For k = 0 To 4
                    Do
                        r(k) = rnd.Next(NP)
                    Loop While r(k) = i OrElse Array.IndexOf(r, r(k), 0, k) >= 0
                Next
                Dim x = pop(i)
                Dim trial = CType(x.Clone(), Double())
                Dim jr = rnd.Next(D)
                If binomial Then
                    ' Each component with probability CR, plus one forced.
                    For j = 0 To D - 1
                        If j = jr OrElse rnd.NextDouble() < c.CR Then trial(j) = Mutante(j, x, pop, r, esquema, c.F, rnd)
                    Next
                Else
                    ' Consecutive components from a random start while rand < CR.
                    Dim L = 0
                    Do
                        trial(jr) = Mutante(jr, x, pop, r, esquema, c.F, rnd)
                        jr = (jr + 1) Mod D
                        L += 1
                    Loop While L < D AndAlso rnd.NextDouble() < c.CR
                End If

                cons = 0
                Dim f = c.CalculaFO(trial, cons)
                If f <= fit(i) Then
                    pop(i) = trial
                    fit(i) = f
                    If f <= FOMinGlobal Then Guarda(trial, f, cons)
                End If
            Next

            If worker IsNot Nothing AndAlso (relogio.ElapsedMilliseconds >= 100 OrElse gen = c.MaxGEN) Then
                worker.ReportProgress(CInt(100L * gen \ c.MaxGEN), gen)
                relogio.Restart()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Component j of the mutant for the target x, from the members pop(r(0..4)) and the best vector
    ''' under the scheme (1..5).
    ''' </summary>
    Private Function Mutante(ByVal j As Integer, ByVal x() As Double, ByVal pop()() As Double, ByVal r() As Integer,
                             ByVal esquema As Integer, ByVal F As Double, ByVal rnd As Random) As Double
        Dim a = pop(r(0)), b = pop(r(1)), e = pop(r(2)), g = pop(r(3)), h = pop(r(4))
        Dim v As Double
        Select Case esquema
            Case 1 : v = vMelhor(j) + F * (a(j) - b(j))
            Case 2 : v = a(j) + F * (b(j) - e(j))
            Case 3 : v = x(j) + F * (vMelhor(j) - x(j)) + F * (a(j) - b(j))
            Case 4 : v = vMelhor(j) + F * (a(j) + b(j) - e(j) - g(j))
            Case Else : v = h(j) + F * (a(j) + b(j) - e(j) - g(j))
        End Select
        ' Out of bounds: a random point between the target's value and the bound
        ' crossed, so members can close in on a bound without piling up on it.
        If v < XLower(j) Then v = XLower(j) + rnd.NextDouble() * (x(j) - XLower(j))
        If v > XUpper(j) Then v = XUpper(j) - rnd.NextDouble() * (XUpper(j) - x(j))
        Return v
    End Function

    Private Sub Guarda(ByVal x() As Double, ByVal f As Double, ByVal cons As Double)
        vMelhor = CType(x.Clone(), Double())
        FOMinGlobal = f
        ConstMin = cons
    End Sub

End Class
