' Stand-in for the Steema TeeChart for .NET series styles (Steema.TeeChart.Styles): series that
' keep their points, colour, pointer and line pen for the stand-in TChart to draw.
Imports Steema.TeeChart

Namespace Steema.TeeChart.Styles

    Public Enum VerticalAxis
        Left
        Right
        Both
    End Enum

    Public Enum PointerStyles
        Rectangle
        Circle
        Triangle
    End Enum

    Public Class Marks
        Public Property Visible As Boolean = True
    End Class

    Public Class Series
        Public Property Color As Color
        Public Property Title As String = ""
        Public Property ShowInLegend As Boolean = True
        Public Property VertAxis As VerticalAxis
        Public ReadOnly Property Marks As New Marks
        Public ReadOnly Property XValues As New List(Of Double)
        Public ReadOnly Property YValues As New List(Of Double)
        Public ReadOnly Property Colors As New List(Of Color)
        Public ReadOnly Property Pointer As SeriesPointer
        Public ReadOnly Property LinePen As New ChartPen

        Public Sub New()
            Pointer = New SeriesPointer(Me)
        End Sub

        ''' <summary>Adds a point and returns its index.</summary>
        Public Function Add(x As Double, y As Double, c As Color) As Integer
            XValues.Add(x)
            YValues.Add(y)
            Colors.Add(c)
            Return XValues.Count - 1
        End Function
    End Class

    Public Class SeriesPointer
        Private ReadOnly owner As Series
        Private mColor As Color
        Public Property HorizSize As Integer = 4
        Public Property VertSize As Integer = 4
        Public Property Style As PointerStyles
        Public Property Visible As Boolean
        Public ReadOnly Property Pen As New ChartPen

        Friend Sub New(s As Series)
            owner = s
        End Sub

        ''' <summary>The pointer colour; the series colour until one is set.</summary>
        Public Property Color As Color
            Get
                Return If(mColor.IsEmpty, owner.Color, mColor)
            End Get
            Set(value As Color)
                mColor = value
            End Set
        End Property
    End Class

    Public Class Line
        Inherits Series
    End Class

End Namespace
