' Stand-in for the TatukGIS Developer Kernel (TatukGIS.NDK): the legend (lists the viewer's layers,
' a click selects one and its box switches it on or off, dragging a row reorders the layers) and
' the scale bar.

Namespace TatukGIS.NDK

    Public Class TGIS_ControlLegend
        Inherits UserControl

        Public Event OrderChange As EventHandler
        Public Event KeyPressEx As KeyPressEventHandler

        Private mVisor As TGIS_Viewer
        Private mCamada As TGIS_LayerAbstract
        Private mArrasto As Integer = -1

        Public Property ColorSelected As Color = SystemColors.Highlight
        Public Property FontSubtitle As Font
        Public Property FontSubtitleColor As Color
        Public Property FontTitle As Font
        Public Property FontTitleColor As Color = Color.Black
        Public Property Options As TGIS_ControlLegendOptions
        Public Property ReverseOrder As Boolean
        Public Property Spacing As Integer = 4

        Public Sub New()
            DoubleBuffered = True
            BackColor = Color.White
        End Sub

        ''' <summary>The selected layer.</summary>
        Public Property GIS_Layer As TGIS_LayerAbstract
            Get
                Return mCamada
            End Get
            Set(value As TGIS_LayerAbstract)
                mCamada = value
                Invalidate()
            End Set
        End Property

        Public Property GIS_Viewer As TGIS_Viewer
            Get
                Return mVisor
            End Get
            Set(value As TGIS_Viewer)
                If mVisor IsNot Nothing Then RemoveHandler mVisor.CamadasMudaram, AddressOf CamadasMudaram
                mVisor = value
                If mVisor IsNot Nothing Then AddHandler mVisor.CamadasMudaram, AddressOf CamadasMudaram
                Invalidate()
            End Set
        End Property

        Private Sub CamadasMudaram(sender As Object, e As EventArgs)
            If mCamada IsNot Nothing AndAlso mCamada.Visor Is Nothing Then mCamada = Nothing
            Invalidate()
        End Sub

        ''' <summary>The layers as listed: the topmost first, or the bottom one first with ReverseOrder.</summary>
        Private Function Linhas() As List(Of TGIS_LayerAbstract)
            If mVisor Is Nothing Then Return New List(Of TGIS_LayerAbstract)
            Dim L = mVisor.Items.Lista.Cast(Of TGIS_LayerAbstract)().ToList()
            If Not ReverseOrder Then L.Reverse()
            Return L
        End Function

        Private ReadOnly Property Fonte As Font
            Get
                Return If(FontTitle, Font)
            End Get
        End Property

        Private ReadOnly Property AlturaLinha As Integer
            Get
                Return Fonte.Height + Spacing
            End Get
        End Property

        ''' <summary>
        ''' Each layer is drawn as one row with only a check box and its caption, whereas the
        ''' TatukGIS legend also draws each layer's symbols and sections; in this stub Options,
        ''' FontSubtitle and FontSubtitleColor are never read.
        ''' </summary>
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim Y = 0
            For Each L In Linhas()
                If L Is mCamada Then
                    Using B As New SolidBrush(ColorSelected)
                        e.Graphics.FillRectangle(B, 0, Y, Width, AlturaLinha)
                    End Using
                End If
                Dim Caixa As New Rectangle(3, Y + (AlturaLinha - 11) \ 2, 11, 11)
                e.Graphics.FillRectangle(Brushes.White, Caixa)
                e.Graphics.DrawRectangle(Pens.Black, Caixa)
                If L.Active Then e.Graphics.FillRectangle(Brushes.Black, Rectangle.Inflate(Caixa, -3, -3))
                Using B As New SolidBrush(FontTitleColor)
                    e.Graphics.DrawString(If(String.IsNullOrEmpty(L.Caption), L.Name, L.Caption), Fonte, B, 18, Y + Spacing \ 2)
                End Using
                Y += AlturaLinha
            Next
        End Sub

        Private Function LinhaEm(y As Integer) As Integer
            Dim I = y \ AlturaLinha
            Return If(I < Linhas().Count, I, -1)
        End Function

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            Focus()
            mArrasto = LinhaEm(e.Y)
            If mArrasto >= 0 Then
                Dim L = Linhas()(mArrasto)
                If e.X < 16 Then L.Active = Not L.Active
                GIS_Layer = L
            End If
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            Dim Destino = LinhaEm(e.Y)
            If mArrasto >= 0 AndAlso Destino >= 0 AndAlso Destino <> mArrasto Then
                Dim Ls = Linhas()
                Dim Lista = mVisor.Items.Lista
                Dim Alvo = Lista.IndexOf(Ls(Destino))
                Lista.Remove(Ls(mArrasto))
                Lista.Insert(Alvo, Ls(mArrasto))
                mVisor.Mudou()
                RaiseEvent OrderChange(Me, EventArgs.Empty)
            End If
            mArrasto = -1
            MyBase.OnMouseUp(e)
        End Sub

        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            RaiseEvent KeyPressEx(Me, e)
            MyBase.OnKeyPress(e)
        End Sub
    End Class

    ''' <summary>A scale bar for the viewer: a round map length with its divisions and the scale 1:N (map units taken as metres).</summary>
    Public Class TGIS_ControlScale
        Inherits UserControl

        Private mVisor As TGIS_Viewer

        Public Property DividerColor1 As Color = Color.Black
        Public Property DividerColor2 As Color = Color.White
        Public Property Dividers As Integer = 4
        Public Property UnitsTxt As String
        Public Property UnitsType As TGIS_UnitsType

        Public Sub New()
            DoubleBuffered = True
            ' It sits on the viewer: taking the focus it would take the viewer's keys.
            SetStyle(ControlStyles.Selectable, False)
        End Sub

        Public Property GIS_Viewer As TGIS_Viewer
            Get
                Return mVisor
            End Get
            Set(value As TGIS_Viewer)
                If mVisor IsNot Nothing Then RemoveHandler mVisor.ZoomChange, AddressOf Mudou
                mVisor = value
                If mVisor IsNot Nothing Then AddHandler mVisor.ZoomChange, AddressOf Mudou
                Invalidate()
            End Set
        End Property

        Private Sub Mudou(sender As Object, e As EventArgs)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If mVisor Is Nothing OrElse mVisor.Zoom <= 0 Then Exit Sub
            ' The longest 1, 2 or 5 x 10^n map length that fits in the control.
            Dim Maximo = Math.Max(Width - 20, 10) / mVisor.Zoom
            Dim Pot = Math.Pow(10, Math.Floor(Math.Log10(Maximo)))
            Dim Comp = {5, 2, 1}.Select(Function(m) m * Pot).First(Function(v) v <= Maximo)
            Dim Px = CSng(Comp * mVisor.Zoom)
            Dim N = Math.Max(Dividers, 1)
            For I = 0 To N - 1
                Using B As New SolidBrush(If(I Mod 2 = 0, DividerColor1, DividerColor2))
                    e.Graphics.FillRectangle(B, 10 + I * Px / N, 4, Px / N, 6)
                End Using
            Next
            e.Graphics.DrawRectangle(Pens.Black, 10, 4, Px, 6)
            Dim Escala = 1 / mVisor.Zoom / (0.0254 / 96)
            Dim Texto = Comp.ToString("G6") & " " & If(UnitsTxt, "") & "   1:" & Math.Round(Escala).ToString("N0")
            Using B As New SolidBrush(ForeColor)
                e.Graphics.DrawString(Texto, Font, B, 10, 12)
            End Using
        End Sub
    End Class

End Namespace
