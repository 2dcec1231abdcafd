' Stand-in for the Steema TeeChart for .NET series styles (Steema.TeeChart.Styles): a line series
' that keeps its settings and counts its points, for the stand-in TChart.
Imports Steema.TeeChart

Namespace Steema.TeeChart.Styles

    Public Enum VerticalAxis
        Left
        Right
    End Enum

    Public Enum PointerStyles
        Circle
    End Enum

    Public Class Marks
        Public Property Visible As Boolean = True
    End Class

    Public Class Series
        Private Pontos As Integer
        Public Property Color As Color
        Public Property Title As String = ""
        Public Property ShowInLegend As Boolean = True
        Public Property VertAxis As VerticalAxis
        Public ReadOnly Property Marks As New Marks
        Public ReadOnly Property Pointer As New SeriesPointer
        Public ReadOnly Property LinePen As New ChartPen

        ''' <summary>Adds a point and returns its index.</summary>
        Public Function Add(x As Double, y As Double, c As Color) As Integer
            Pontos += 1
            Return Pontos - 1
        End Function
    End Class

    Public Class SeriesPointer
        Public Property Color As Color
        Public Property HorizSize As Integer = 4
        Public Property VertSize As Integer = 4
        Public Property Style As PointerStyles
        Public Property Visible As Boolean
        Public ReadOnly Property Pen As New ChartPen
    End Class

    Public Class Line
        Inherits Series
    End Class

End Namespace
