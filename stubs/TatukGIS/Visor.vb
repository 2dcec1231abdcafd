' Stand-in for the TatukGIS Developer Kernel (TatukGIS.NDK): the map viewer (a UserControl that holds
' the layers, draws them plainly in their Params styles, and pans, zooms and edits with the mouse by
' its Mode) and its shape editor.
Imports System.Drawing.Drawing2D
Imports Borland.Vcl

Namespace TatukGIS.NDK

    Public Class TGIS_Editor
        Private ReadOnly mVisor As TGIS_Viewer
        Friend Forma As TGIS_Shape
        Friend Parte As Integer

        Friend Sub New(visor As TGIS_Viewer)
            mVisor = visor
        End Sub

        ''' <summary>A moved vertex snaps to the nearest vertex of this layer within a few pixels.</summary>
        Public Property SnapLayer As TGIS_LayerVector

        Public ReadOnly Property InEdit As Boolean
            Get
                Return Forma IsNot Nothing
            End Get
        End Property

        ''' <summary>Shows the vertices of part of shp; in Edit mode the user drags them.</summary>
        Public Sub EditShape(shp As TGIS_Shape, part As Integer)
            Forma = shp
            Parte = part
            mVisor.Invalidate()
        End Sub

        Public Sub EndEdit()
            Forma = Nothing
            mVisor.Invalidate()
        End Sub
    End Class

    Public Class TGIS_Viewer
        Inherits UserControl

        Public Event ZoomChange As EventHandler
        Public Event KeyPressEx As KeyPressEventHandler
        ''' <summary>Layers added, removed, reordered or switched on or off (for the legend).</summary>
        Friend Event CamadasMudaram As EventHandler

        Private ReadOnly mItems As New TObjectList
        Private mZoom As Double = 1
        Private mCx, mCy As Double
        Private mVistaDefinida As Boolean
        Private mTrava As Integer
        Private mModo As TGIS_ViewerMode
        Private mAvisando As Boolean
        ' Mouse state: the press point, the rectangle being drawn (Zoom) and the vertex being dragged (Edit).
        Private mApertado As Point?
        Private mUltimo As Point
        Private mVertice As Integer = -1

        Public ReadOnly Property Editor As TGIS_Editor

        ' Printing, cursors, code pages, projection and the rest of the designer settings: plain properties.
        Public Property BigExtentMargin As Integer
        Public Property CodePage As Integer
        Public Property OutCodePage As Integer
        Public Property Copyright As String
        Public Property CursorForDrag As Cursor
        Public Property CursorForEdit As Cursor
        Public Property CursorForSelect As Cursor
        Public Property CursorForUserDefined As Cursor
        Public Property CursorForZoom As Cursor
        Public Property CursorForZoomEx As Cursor
        Public Property Device As TGIS_Device
        Public Property FullPaint As Boolean
        Public Property MinZoomSize As Integer
        Public Property PrintFooter As String
        Public Property PrintFooterFont As Font
        Public Property PrintFooterFontColor As Color
        Public Property PrintSubtitle As String
        Public Property PrintSubtitleFont As Font
        Public Property PrintSubtitleFontColor As Color
        Public Property PrintTitle As String
        Public Property PrintTitleFont As Font
        Public Property PrintTitleFontColor As Color
        Public Property PrinterModeForceBitmap As Boolean
        Public Property PrinterTileSize As Integer
        Public Property Projection As Object
        ''' <summary>
        ''' RotationAngle is stored but never used when drawing or in ScreenToMap, so the map is
        ''' always shown unrotated. The TatukGIS viewer rotates the map by this angle.
        ''' </summary>
        Public Property RotationAngle As Double
        ''' <summary>
        ''' Setting ScaleAsFloat or ScaleAsText only stores the value, and the view is set by Zoom
        ''' and VisibleExtent alone. In TatukGIS, setting the scale changes the view.
        ''' </summary>
        Public Property ScaleAsFloat As Double
        Public Property ScaleAsText As String
        Public Property ScrollBars As ScrollBars
        Public Property SelectionColor As Color = Color.Red
        ''' <summary>
        ''' SelectionPattern and SelectionTransparency are kept but never read by DesenhaForma,
        ''' which paints selected shapes in SelectionColor at full opacity. TatukGIS uses both
        ''' settings when painting a selection.
        ''' </summary>
        Public Property SelectionPattern As Bitmap
        Public Property SelectionTransparency As Short = 100
        Public Property SelectionWidth As Short = 2
        Public Property ViewportOffset As Point

        Public Sub New()
            Editor = New TGIS_Editor(Me)
            DoubleBuffered = True
            BackColor = Color.White
        End Sub

        Public ReadOnly Property Items As TObjectList
            Get
                Return mItems
            End Get
        End Property

        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return mItems.Count = 0
            End Get
        End Property

        Friend Sub Mudou()
            Invalidate()
            RaiseEvent CamadasMudaram(Me, EventArgs.Empty)
        End Sub

        ''' <summary>Opens the layer and draws it over the others; a name already present throws with the message
        ''' "already exists", the one LeDoBancoTTKLS looks for.</summary>
        Public Sub Add(layer As TGIS_LayerAbstract)
            If [Get](layer.Name) IsNot Nothing Then Throw New InvalidOperationException("already exists")
            layer.Abre()
            layer.Visor = Me
            mItems.Lista.Add(layer)
            If Not mVistaDefinida AndAlso Not Extent.Vazio Then FullExtent()
            Mudou()
        End Sub

        Public Function [Get](name As String) As TGIS_LayerAbstract
            For Each L As TGIS_LayerAbstract In mItems.Lista
                If String.Equals(L.Name, name, StringComparison.OrdinalIgnoreCase) Then Return L
            Next
            Return Nothing
        End Function

        Public Sub Delete(name As String)
            Dim L = [Get](name)
            If L Is Nothing Then Exit Sub
            If Editor.Forma IsNot Nothing AndAlso Editor.Forma.Camada Is L Then Editor.Forma = Nothing
            mItems.Lista.Remove(L)
            L.Visor = Nothing
            Mudou()
        End Sub

        Private Iterator Function Vetoriais() As IEnumerable(Of TGIS_LayerVector)
            For Each L In mItems.Lista
                Dim V = TryCast(L, TGIS_LayerVector)
                If V IsNot Nothing Then Yield V
            Next
        End Function

        ''' <summary>The extent of all layers (GisNoWorld when there is nothing).</summary>
        Public ReadOnly Property Extent As TGIS_Extent
            Get
                Dim E = TGIS_Utils.GisNoWorld()
                For Each L As TGIS_LayerAbstract In mItems.Lista
                    E = TGIS_Extent.Uniao(E, L.Extent)
                Next
                Return E
            End Get
        End Property

        Public Sub RecalcExtent()
            Invalidate()
        End Sub

        Public Sub FullExtent()
            Dim E = Extent
            If E.Vazio Then Exit Sub
            ' A margin of 5% on each side keeps the outermost shapes off the edges.
            Dim Mx = (E.XMax - E.XMin) * 0.05, My = (E.YMax - E.YMin) * 0.05
            VisibleExtent = New TGIS_Extent(E.XMin - Mx, E.YMin - My, E.XMax + Mx, E.YMax + My)
        End Sub

        Private ReadOnly Property Largura As Integer
            Get
                Return Math.Max(ClientSize.Width, 1)
            End Get
        End Property

        Private ReadOnly Property Altura As Integer
            Get
                Return Math.Max(ClientSize.Height, 1)
            End Get
        End Property

        ''' <summary>The map area shown; setting it fits the given extent into the window.</summary>
        Public Property VisibleExtent As TGIS_Extent
            Get
                Return New TGIS_Extent(mCx - Largura / 2 / mZoom, mCy - Altura / 2 / mZoom, mCx + Largura / 2 / mZoom, mCy + Altura / 2 / mZoom)
            End Get
            Set(value As TGIS_Extent)
                If value Is Nothing OrElse value.Vazio Then Exit Property
                Dim W = value.XMax - value.XMin, H = value.YMax - value.YMin
                If W <= 0 AndAlso H <= 0 Then W = 100 : H = 100
                Vista((value.XMin + value.XMax) / 2, (value.YMin + value.YMax) / 2, Math.Min(Largura / Math.Max(W, 0.000000001), Altura / Math.Max(H, 0.000000001)))
            End Set
        End Property

        ''' <summary>Pixels per map unit; a new zoom keeps the centre.</summary>
        Public Property Zoom As Double
            Get
                Return mZoom
            End Get
            Set(value As Double)
                Vista(mCx, mCy, value)
            End Set
        End Property

        Public Property ZoomEx As Double
            Get
                Return Zoom
            End Get
            Set(value As Double)
                Zoom = value
            End Set
        End Property

        Private Sub Vista(cx As Double, cy As Double, zoom As Double)
            If Double.IsNaN(zoom) OrElse Double.IsInfinity(zoom) OrElse zoom <= 0 Then Exit Sub
            mCx = cx : mCy = cy : mZoom = zoom
            If Not IsEmpty Then mVistaDefinida = True
            Invalidate()
            If mAvisando Then Exit Sub
            mAvisando = True
            Try
                RaiseEvent ZoomChange(Me, EventArgs.Empty)
            Finally
                mAvisando = False
            End Try
        End Sub

        Public Function ScreenToMap(pt As Point) As TGIS_Point
            Return New TGIS_Point(mCx + (pt.X - Largura / 2) / mZoom, mCy - (pt.Y - Altura / 2) / mZoom)
        End Function

        Friend Function MapToScreen(x As Double, y As Double) As PointF
            Return New PointF(CSng(Math.Max(-100000, Math.Min(100000, Largura / 2 + (x - mCx) * mZoom))), CSng(Math.Max(-100000, Math.Min(100000, Altura / 2 - (y - mCy) * mZoom))))
        End Function

        ''' <summary>The shape within prec of pt on the topmost active vector layer that has one.</summary>
        Public Function Locate(pt As TGIS_Point, prec As Double) As TGIS_Shape
            For Each L In Vetoriais().Reverse()
                If Not L.Active Then Continue For
                Dim S = L.Locate(pt, prec)
                If S IsNot Nothing Then Return S
            Next
            Return Nothing
        End Function

        Public Sub Lock()
            mTrava += 1
        End Sub

        Public Sub Unlock()
            mTrava = Math.Max(0, mTrava - 1)
            If mTrava = 0 Then Invalidate()
        End Sub

        Public Overloads Sub Update()
            Invalidate()
            MyBase.Update()
        End Sub

        Public Sub SaveAll()
            For Each L As TGIS_LayerAbstract In mItems.Lista.ToList()
                L.SaveAll()
            Next
        End Sub

        ''' <summary>Puts the drawn map on the clipboard as a bitmap.</summary>
        Public Sub PrintClipboard()
            ' Not disposed: the clipboard may read the image later.
            Dim B As New Bitmap(Largura, Altura)
            Using G = Graphics.FromImage(B)
                Desenha(G)
            End Using
            Clipboard.SetImage(B)
        End Sub

        Public Property Mode As TGIS_ViewerMode
            Get
                Return mModo
            End Get
            Set(value As TGIS_ViewerMode)
                mModo = value
                Dim C = {CursorForSelect, CursorForDrag, CursorForZoom, CursorForZoomEx, CursorForEdit, CursorForUserDefined}(CInt(value))
                If C IsNot Nothing Then Cursor = C
            End Set
        End Property

        ' ---------------------------------------------------------------- drawing

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Desenha(e.Graphics)
        End Sub

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            Invalidate()
        End Sub

        Private Sub Desenha(g As Graphics)
            g.Clear(BackColor)
            g.SmoothingMode = SmoothingMode.AntiAlias
            Dim Tela = VisibleExtent
            For Each L In Vetoriais()
                If Not L.Active Then Continue For
                Dim Rotulos As New List(Of Tuple(Of TGIS_Shape, TGIS_ParamsSectionVector))
                For Each S In L.Formas
                    If Not S.Extent.Cruza(Tela) Then Continue For
                    Dim Sec = L.SecaoDe(S)
                    If Sec Is Nothing Then Continue For
                    DesenhaForma(g, S, Sec, L.Transparency)
                    If Not String.IsNullOrEmpty(Sec.Labels.Field) Then Rotulos.Add(Tuple.Create(S, Sec))
                Next
                For Each R In Rotulos
                    Dim Valor = R.Item1.GetField(R.Item2.Labels.Field)
                    If Valor Is Nothing OrElse R.Item1.Geometria().IsEmpty Then Continue For
                    Dim C = R.Item1.Centroid()
                    Dim P = MapToScreen(C.X, C.Y)
                    Dim Tam = g.MeasureString(CStr(Valor), Font)
                    Dim Caixa As New RectangleF(P.X - Tam.Width / 2, P.Y - Tam.Height - 4, Tam.Width, Tam.Height)
                    ' Labels.Color and Pattern are the label's box; the text takes the viewer's ForeColor.
                    If R.Item2.Labels.Pattern = TGIS_BrushStyle.Solid Then
                        Using B As New SolidBrush(R.Item2.Labels.Color)
                            g.FillRectangle(B, Caixa)
                        End Using
                    End If
                    Using B As New SolidBrush(ForeColor)
                        g.DrawString(CStr(Valor), Font, B, Caixa.Location)
                    End Using
                Next
            Next
            If Editor.Forma IsNot Nothing AndAlso Editor.Parte < Editor.Forma.Partes.Count Then
                For Each Pt In Editor.Forma.Partes(Editor.Parte)
                    Dim P = MapToScreen(Pt.X, Pt.Y)
                    g.FillRectangle(Brushes.Black, P.X - 3, P.Y - 3, 6, 6)
                Next
            End If
            If mApertado.HasValue AndAlso (mModo = TGIS_ViewerMode.Zoom OrElse mModo = TGIS_ViewerMode.ZoomEx) Then
                Using Caneta As New Pen(Color.Black) With {.DashStyle = DashStyle.Dash}
                    g.DrawRectangle(Caneta, Retangulo(mApertado.Value, mUltimo))
                End Using
            End If
        End Sub

        Private Shared Function Retangulo(a As Point, b As Point) As Rectangle
            Return Rectangle.FromLTRB(Math.Min(a.X, b.X), Math.Min(a.Y, b.Y), Math.Max(a.X, b.X), Math.Max(a.Y, b.Y))
        End Function

        ''' <summary>Sizes and widths as the callers give them: negative values are pixels, kept within reason.</summary>
        Private Shared Function Pixels(v As Integer, minimo As Integer, maximo As Integer) As Single
            Return Math.Max(minimo, Math.Min(maximo, Math.Abs(v)))
        End Function

        Private Sub DesenhaForma(g As Graphics, s As TGIS_Shape, sec As TGIS_ParamsSectionVector, transparencia As Integer)
            Dim Destaque = s.IsSelected OrElse s.Piscando
            ' The selection colour, or red where it would not show against the background.
            Dim CorSel = If(Math.Abs(SelectionColor.GetBrightness() - BackColor.GetBrightness()) < 0.3, Color.Red, SelectionColor)
            Dim Extra = If(Destaque, Pixels(SelectionWidth, 2, 4), 0)
            Dim Partes = s.Partes.Where(Function(p) p.Count > 0).Select(Function(p) p.Select(Function(q) MapToScreen(q.X, q.Y)).ToArray()).ToList()
            If Partes.Count = 0 Then Exit Sub
            Select Case s.ShapeType
                Case TGIS_ShapeType.Point, TGIS_ShapeType.MultiPoint
                    Dim M = sec.Marker
                    Dim Tam = Pixels(M.Size, 6, 40) + Extra
                    Using Preenche As New SolidBrush(If(Destaque, CorSel, M.Color)), Contorno As New Pen(M.OutlineColor, Pixels(M.OutlineWidth, 1, 5))
                        For Each P In Partes.SelectMany(Function(x) x)
                            Dim R As New RectangleF(P.X - Tam / 2, P.Y - Tam / 2, Tam, Tam)
                            Dim Forma As New GraphicsPath
                            Select Case M.Style
                                Case TGIS_MarkerStyle.Circle : Forma.AddEllipse(R)
                                Case TGIS_MarkerStyle.TriangleLeft : Forma.AddPolygon({New PointF(R.Left, P.Y), New PointF(R.Right, R.Top), New PointF(R.Right, R.Bottom)})
                                Case Else : Forma.AddRectangle(R)
                            End Select
                            If M.Pattern = TGIS_BrushStyle.Solid OrElse Destaque Then g.FillPath(Preenche, Forma)
                            If M.OutlinePattern = TGIS_BrushStyle.Solid Then g.DrawPath(Contorno, Forma)
                        Next
                    End Using
                Case TGIS_ShapeType.Arc
                    Dim Ln = sec.Line
                    Using Caneta As New Pen(If(Destaque, CorSel, Ln.Color), Pixels(Ln.Width, 1, 8) + Extra)
                        If Ln.Style = TGIS_PenStyle.Dot Then Caneta.DashStyle = DashStyle.Dot
                        For Each P In Partes
                            If P.Length > 1 Then g.DrawLines(Caneta, P)
                        Next
                    End Using
                Case TGIS_ShapeType.Polygon
                    Dim A = sec.Area
                    Using Caminho As New GraphicsPath(FillMode.Alternate)
                        For Each P In Partes
                            If P.Length > 2 Then Caminho.AddPolygon(P) Else If P.Length = 2 Then Caminho.AddLines(P)
                        Next
                        Dim Alfa = If(transparencia <= 0 OrElse transparencia >= 100, 255, transparencia * 255 \ 100)
                        If A.Pattern = TGIS_BrushStyle.Solid Then
                            Using B As New SolidBrush(Color.FromArgb(Alfa, A.Color))
                                g.FillPath(B, Caminho)
                            End Using
                        End If
                        Using Caneta As New Pen(If(Destaque, CorSel, A.OutlineColor), Pixels(A.OutlineWidth, 1, 6) + Extra)
                            g.DrawPath(Caneta, Caminho)
                        End Using
                    End Using
            End Select
        End Sub

        ' ---------------------------------------------------------------- mouse and keys

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            Focus()
            MyBase.OnMouseDown(e)
            mApertado = e.Location
            mUltimo = e.Location
            mVertice = -1
            If mModo = TGIS_ViewerMode.Edit AndAlso Editor.Forma IsNot Nothing AndAlso Editor.Parte < Editor.Forma.Partes.Count Then
                Dim Parte = Editor.Forma.Partes(Editor.Parte)
                For I = 0 To Parte.Count - 1
                    Dim P = MapToScreen(Parte(I).X, Parte(I).Y)
                    If Math.Abs(P.X - e.X) <= 5 AndAlso Math.Abs(P.Y - e.Y) <= 5 Then mVertice = I : Exit For
                Next
            End If
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            If mApertado.HasValue Then
                Select Case mModo
                    Case TGIS_ViewerMode.Drag
                        mCx -= (e.X - mUltimo.X) / mZoom
                        mCy += (e.Y - mUltimo.Y) / mZoom
                        Invalidate()
                    Case TGIS_ViewerMode.Zoom, TGIS_ViewerMode.ZoomEx
                        Invalidate()
                    Case TGIS_ViewerMode.Edit
                        If mVertice >= 0 Then
                            Editor.Forma.Partes(Editor.Parte)(mVertice) = ScreenToMap(e.Location)
                            Invalidate()
                        End If
                End Select
                mUltimo = e.Location
            End If
            MyBase.OnMouseMove(e)
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            If mApertado.HasValue Then
                Dim Inicio = mApertado.Value
                mApertado = Nothing
                Select Case mModo
                    Case TGIS_ViewerMode.Drag
                        Vista(mCx, mCy, mZoom)
                    Case TGIS_ViewerMode.Zoom, TGIS_ViewerMode.ZoomEx
                        Dim R = Retangulo(Inicio, e.Location)
                        If R.Width < 4 OrElse R.Height < 4 Then
                            Dim P = ScreenToMap(e.Location)
                            Vista(P.X, P.Y, mZoom * If(e.Button = MouseButtons.Right, 0.5, 2))
                        Else
                            Dim A = ScreenToMap(New Point(R.Left, R.Bottom)), B = ScreenToMap(New Point(R.Right, R.Top))
                            VisibleExtent = New TGIS_Extent(A.X, A.Y, B.X, B.Y)
                        End If
                    Case TGIS_ViewerMode.Edit
                        If mVertice >= 0 Then
                            Dim Parte = Editor.Forma.Partes(Editor.Parte)
                            Parte(mVertice) = Encaixa(Parte(mVertice), Parte)
                            Editor.Forma.MudouGeometria()
                            Invalidate()
                        End If
                End Select
                mVertice = -1
            End If
            MyBase.OnMouseUp(e)
        End Sub

        ''' <summary>pt moved onto the nearest vertex of the editor's SnapLayer within 8 pixels
        ''' (vertices of its own part left out).</summary>
        Private Function Encaixa(pt As TGIS_Point, Propria As List(Of TGIS_Point)) As TGIS_Point
            If Editor.SnapLayer Is Nothing Then Return pt
            Dim Melhor = pt, MelhorD = 8 / mZoom
            For Each S In Editor.SnapLayer.Formas
                For Each Parte In S.Partes
                    If Parte Is Propria Then Continue For
                    For Each P In Parte
                        Dim D = Math.Sqrt((P.X - pt.X) ^ 2 + (P.Y - pt.Y) ^ 2)
                        If D <= MelhorD Then Melhor = P : MelhorD = D
                    Next
                Next
            Next
            Return Melhor
        End Function

        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            RaiseEvent KeyPressEx(Me, e)
            MyBase.OnKeyPress(e)
        End Sub
    End Class

    Public Class TGIS_ViewerWnd
        Inherits TGIS_Viewer
    End Class

End Namespace
