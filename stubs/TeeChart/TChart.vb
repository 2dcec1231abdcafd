' Stand-in for the Steema TeeChart for .NET chart control (Steema.TeeChart), which only frmResulRio
' uses: a plain WinForms control that keeps the series and axis settings it is given, without drawing.
Imports Steema.TeeChart.Styles

Namespace Steema.TeeChart

    Public Enum LegendStyles
        Series
    End Enum

    Public Class TChart
        Inherits Control

        Public ReadOnly Property Aspect As New Aspect
        Public ReadOnly Property Legend As New Legend
        Public ReadOnly Property Header As New Title
        Public ReadOnly Property Panel As New Panel
        Public ReadOnly Property Series As New SeriesCollection
        Public ReadOnly Property Axes As New Axes

        ''' <summary>Opens a property editor on the chart.</summary>
        Public Sub ShowEditor()
            ' The stub shows a plain PropertyGrid over the chart in a modal form, rather than
            ' TeeChart's own chart editor dialog.
            Using f As New Form With {.Text = "Editor", .Width = 400, .Height = 500}
                f.Controls.Add(New PropertyGrid With {.Dock = DockStyle.Fill, .SelectedObject = Me})
                f.ShowDialog(FindForm())
            End Using
        End Sub
    End Class

    Public Class Aspect
        Public Property View3D As Boolean = True
    End Class

    Public Class Legend
        Public Property Visible As Boolean = True
        Public Property LegendStyle As LegendStyles
    End Class

    Public Class Title
        Public Property Visible As Boolean = True
        Public Property Lines As String() = {}
    End Class

    Public Class Panel
        Public Property MarginBottom As Double
        Public Property MarginLeft As Double
        Public Property MarginRight As Double
        Public Property MarginTop As Double
    End Class

    Public Class ChartPen
        Public Property Color As Color = Color.Black
        Public Property Width As Integer = 1
    End Class

    Public Class AxisTitle
        Public Property Angle As Integer
        Public Property Caption As String = ""
        Public Property Lines As String() = {}
    End Class

    Public Class AxisLabels
        Public Property ValueFormat As String = ""
    End Class

    Public Class Axes
        Public ReadOnly Property Bottom As New Axis
        Public ReadOnly Property Left As New Axis
        Public ReadOnly Property Right As New Axis
    End Class

    Public Class Axis
        Public Property AutomaticMinimum As Boolean = True
        Public Property AutomaticMaximum As Boolean = True
        Public Property Minimum As Double
        Public Property Maximum As Double
        Public Property Increment As Double
        Public ReadOnly Property Labels As New AxisLabels
        Public ReadOnly Property Title As New AxisTitle
    End Class

    Public Class SeriesCollection
        Inherits System.Collections.ObjectModel.Collection(Of Series)

        Public Overloads Function Add(s As Series) As Series
            MyBase.Add(s)
            Return s
        End Function
    End Class

End Namespace
