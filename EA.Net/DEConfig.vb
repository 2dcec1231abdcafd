' EA.Net: settings of the differential-evolution optimiser (DE) used by the evolutive
' allocation engine (Aloca_MdRotinasEvol).
Public Class DEConfig

    ''' <summary>Objective: returns the value to minimise; cons receives the constraint value.</summary>
    Public Delegate Function delegateFO(ByVal x() As Double, ByRef cons As Double) As Double

    ''' <summary>Crossover probability.</summary>
    Public Property CR As Double
    ''' <summary>Differential weight.</summary>
    Public Property F As Double
    ''' <summary>1 best/1/exp, 2 rand/1/exp, 3 rand-to-best/1/exp, 4 best/2/exp, 5 rand/2/exp; 6 to 10 the same with binomial crossover.</summary>
    Public Property Estrategia As Integer
    ''' <summary>Population size.</summary>
    Public Property NP As Integer
    ''' <summary>Number of generations.</summary>
    Public Property MaxGEN As Integer
    Public Property CalculaFO As delegateFO

End Class
