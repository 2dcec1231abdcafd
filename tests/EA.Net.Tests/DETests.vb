Imports System.ComponentModel
Imports System.Linq
Imports Xunit
Imports EA.Net

Public Class DETests
    ' Shifted sphere; the third target lies beyond the upper bound, so the minimum is at x3 = 200
    ' with FO = 50^2. Cons returns the sum of the vector.
    Private Shared ReadOnly Alvo() As Double = {10, 50, 250}

    ''' <summary>
    ''' Every run works on three variables bounded to 0..200, with a population of 30, CR 0.9 and F
    ''' 0.6, so only the strategy, the generation count and the objective vary.
    ''' </summary>
    Private Shared Function NovoDE(ByVal Estrategia As Integer, ByVal MaxGEN As Integer, ByVal FO As DEConfig.delegateFO) As DE
        Dim de As New DE With {.NVars = 3, .XLower = {0, 0, 0}, .XUpper = {200, 200, 200}}
        de.DEConfig = New DEConfig With {.CR = 0.9, .F = 0.6, .Estrategia = Estrategia, .NP = 30, .MaxGEN = MaxGEN, .CalculaFO = FO}
        Return de
    End Function

    ''' <summary>
    ''' The range check makes the test fail if DE ever evaluates a point outside its bounds. At the
    ''' expected optimum (10, 50, 200) the objective is 0 + 0 + (200 - 250)^2 = 2500, and Cons is
    ''' 260.
    ''' </summary>
    Private Shared Function Esfera(ByVal x() As Double, ByRef Cons As Double) As Double
        For j = 0 To 2
            Assert.InRange(x(j), 0.0, 200.0)
        Next
        Cons = x.Sum()
        Return x.Select(Function(v, j) (v - Alvo(j)) ^ 2).Sum()
    End Function

    <Theory>
    <InlineData(1)> <InlineData(2)> <InlineData(3)> <InlineData(4)> <InlineData(10)>
    Public Sub Optimize_AchaOMinimoDentroDosLimitesEReportaProgresso(ByVal Estrategia As Integer)
        ' 400 generations per strategy is the budget each strategy in the theory must converge
        ' within.
        Dim de = NovoDE(Estrategia, 400, AddressOf Esfera)
        Dim ultimo As ProgressChangedEventArgs = Nothing
        Using w As New BackgroundWorker With {.WorkerReportsProgress = True}
            ' Only the last ProgressChanged event is kept, so the asserts below see the final
            ' report.
            AddHandler w.ProgressChanged, Sub(s, e) ultimo = e
            de.Optimize(w)
        End Using

        ' The free variables are checked to 2 decimals, but x3 to 6, because it should sit exactly
        ' on the upper bound.
        Assert.Equal(10, de.vMelhor(0), 2)
        Assert.Equal(50, de.vMelhor(1), 2)
        Assert.Equal(200, de.vMelhor(2), 6)
        Assert.Equal(2500, de.FOMinGlobal, 2)
        ' ConstMin must be the Cons returned for the best vector, here the sum of its components.
        Assert.Equal(de.vMelhor.Sum(), de.ConstMin, 9)
        Assert.Equal(100, ultimo.ProgressPercentage)
        ' The final report must carry the full generation count as its state.
        Assert.Equal("400", ultimo.UserState.ToString())
    End Sub

    <Fact>
    Public Sub Optimize_ParaQuandoCancelado()
        Dim chamadas = 0
        Using w As New BackgroundWorker With {.WorkerSupportsCancellation = True, .WorkerReportsProgress = True}
            ' 100000 generations cannot finish in a test run, so only the cancellation ends this
            ' run.
            Dim de = NovoDE(3, 100000, Function(x() As Double, ByRef Cons As Double)
                                            chamadas += 1
                                            If chamadas = 100 Then w.CancelAsync()
                                            Return Esfera(x, Cons)
                                        End Function)
            de.Optimize(w)
            ' A best vector is still expected when the run is cancelled.
            Assert.NotNull(de.vMelhor)
        End Using
        ' Stops at the end of the generation in which cancellation was asked (30 calls each).
        Assert.InRange(chamadas, 100, 120)
    End Sub
End Class
