' Stand-in for the Steema TeeChart for .NET chart control (Steema.TeeChart): a plain WinForms
' control that keeps the series, points and axis settings it is given and draws them as lines.
Imports Steema.TeeChart.Styles

Namespace Steema.TeeChart

    Public Enum LegendStyles
        Auto
        Series
        Values
    End Enum

    Public Class TChart
        Inherits Control

        Public ReadOnly Property Aspect As New Aspect
        Public ReadOnly Property Legend As New Legend
        Public ReadOnly Property Header As New Title
        Public ReadOnly Property Panel As New Panel
        Public ReadOnly Property Series As New SeriesCollection
        Public ReadOnly Property Axes As Axes

        Public Sub New()
            Axes = New Axes(Me)
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            BackColor = Color.White
        End Sub

        ''' <summary>Opens a property editor on the chart.</summary>
        Public Sub ShowEditor()
            Using f As New Form With {.Text = "Editor", .Width = 400, .Height = 500}
                f.Controls.Add(New PropertyGrid With {.Dock = DockStyle.Fill, .SelectedObject = Me})
                f.ShowDialog(FindForm())
            End Using
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g = e.Graphics
            Dim legW = If(Legend.Visible AndAlso Series.Count > 0, 110, 0)
            Dim r As New Rectangle(50 + CInt(Panel.MarginLeft), 10 + CInt(Panel.MarginTop) + If(Header.Visible, Font.Height, 0),
                                   Width - 100 - legW - CInt(Panel.MarginLeft + Panel.MarginRight),
                                   Height - 40 - CInt(Panel.MarginTop + Panel.MarginBottom) - If(Header.Visible, Font.Height, 0))
            If r.Width < 10 OrElse r.Height < 10 Then Return
            If Header.Visible Then g.DrawString(String.Join(" ", Header.Lines), Font, Brushes.Black, r.Left, 2)
            g.DrawRectangle(Pens.Gray, r)
            Dim xa = Axes.Bottom, ya = Axes.Left, yb = Axes.Right
            g.DrawString(xa.Minimum.ToString(xa.Labels.ValueFormat), Font, Brushes.Black, r.Left, r.Bottom + 2)
            g.DrawString(xa.Maximum.ToString(xa.Labels.ValueFormat), Font, Brushes.Black, r.Right - 30, r.Bottom + 2)
            g.DrawString(xa.Title.Caption, Font, Brushes.Black, r.Left + r.Width \ 2 - 30, r.Bottom + 2 + Font.Height)
            g.DrawString(ya.Maximum.ToString(ya.Labels.ValueFormat), Font, Brushes.Black, 2, r.Top)
            g.DrawString(ya.Title.Caption, Font, Brushes.Black, 2, r.Top + r.Height \ 2)
            g.DrawString(yb.Maximum.ToString(yb.Labels.ValueFormat), Font, Brushes.Black, r.Right + 2, r.Top)
            g.DrawString(yb.Title.Caption, Font, Brushes.Black, r.Right + 2, r.Top + r.Height \ 2)
            For n = 0 To Series.Count - 1
                Dim s = Series(n)
                Dim ax = If(s.VertAxis = VerticalAxis.Right, yb, ya)
                Dim dx = Math.Max(xa.Maximum - xa.Minimum, 1.0E-30), dy = Math.Max(ax.Maximum - ax.Minimum, 1.0E-30)
                Dim pts = s.XValues.Select(Function(x, k) New PointF(CSng(r.Left + (x - xa.Minimum) / dx * r.Width),
                                                                       CSng(r.Bottom - (s.YValues(k) - ax.Minimum) / dy * r.Height))).ToArray()
                Using p As New Pen(s.Color, s.LinePen.Width)
                    If pts.Length > 1 Then g.DrawLines(p, pts)
                End Using
                If s.Pointer.Visible Then
                    Using b As New SolidBrush(s.Pointer.Color)
                        For Each pt In pts
                            g.FillEllipse(b, pt.X - s.Pointer.HorizSize, pt.Y - s.Pointer.VertSize, 2 * s.Pointer.HorizSize, 2 * s.Pointer.VertSize)
                        Next
                    End Using
                End If
                If legW > 0 AndAlso s.ShowInLegend Then
                    Using b As New SolidBrush(s.Color)
                        g.FillRectangle(b, Width - legW, r.Top + n * Font.Height + 3, 10, 8)
                    End Using
                    g.DrawString(s.Title, Font, Brushes.Black, Width - legW + 12, r.Top + n * Font.Height)
                End If
            Next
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
        Public Property Lines As String()
            Get
                Return Caption.Split(ControlChars.Lf)
            End Get
            Set(value As String())
                Caption = String.Join(ControlChars.Lf, value)
            End Set
        End Property
    End Class

    Public Class AxisLabels
        Public Property ValueFormat As String = "0.###"
    End Class

    Public Class Axes
        Public ReadOnly Property Bottom As Axis
        Public ReadOnly Property Left As Axis
        Public ReadOnly Property Right As Axis

        Friend Sub New(c As TChart)
            Bottom = New Axis(c, Nothing)
            Left = New Axis(c, VerticalAxis.Left)
            Right = New Axis(c, VerticalAxis.Right)
        End Sub
    End Class

    ''' <summary>An axis; while automatic, its limits follow the values of the series drawn on it.</summary>
    Public Class Axis
        Private ReadOnly chart As TChart
        Private ReadOnly vert As VerticalAxis?
        Private mMin, mMax As Double

        Public Property AutomaticMinimum As Boolean = True
        Public Property AutomaticMaximum As Boolean = True
        Public Property Increment As Double
        Public ReadOnly Property Labels As New AxisLabels
        Public ReadOnly Property Title As New AxisTitle

        Friend Sub New(c As TChart, v As VerticalAxis?)
            chart = c
            vert = v
        End Sub

        Public Property Minimum As Double
            Get
                Return If(AutomaticMinimum, Values().DefaultIfEmpty(0).Min(), mMin)
            End Get
            Set(value As Double)
                mMin = value
            End Set
        End Property

        Public Property Maximum As Double
            Get
                Return If(AutomaticMaximum, Values().DefaultIfEmpty(0).Max(), mMax)
            End Get
            Set(value As Double)
                mMax = value
            End Set
        End Property

        Private Function Values() As IEnumerable(Of Double)
            If vert Is Nothing Then Return chart.Series.SelectMany(Function(s) s.XValues)
            Return chart.Series.Where(Function(s) s.VertAxis = vert.Value).SelectMany(Function(s) s.YValues)
        End Function
    End Class

    Public Class SeriesCollection
        Inherits System.Collections.ObjectModel.Collection(Of Series)

        Private Shared ReadOnly Paleta As Color() = {Color.Red, Color.Green, Color.Blue, Color.Orange, Color.Fuchsia,
                                                     Color.Teal, Color.Navy, Color.Maroon, Color.Olive, Color.Purple, Color.Gray, Color.Black}

        ''' <summary>Adds the series, giving it the next palette colour when it has none.</summary>
        Public Overloads Function Add(s As Series) As Series
            If s.Color.IsEmpty Then s.Color = Paleta(Count Mod Paleta.Length)
            MyBase.Add(s)
            Return s
        End Function
    End Class

End Namespace
