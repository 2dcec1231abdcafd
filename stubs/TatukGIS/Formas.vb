' Stand-in for the TatukGIS Developer Kernel (TatukGIS.NDK): shapes (point, multipoint, arc, polygon)
' made of parts and points, with attribute values, and the topology combine. Area, length, centroid
' and relations are computed by NetTopologySuite on the real points.
Imports NetTopologySuite.Geometries

Namespace TatukGIS.NDK

    Public Class TGIS_Shape
        Friend ReadOnly Partes As New List(Of List(Of TGIS_Point))
        Friend ReadOnly Valores As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        ''' <summary>Fields set since the layer was read or saved, so a save writes only them.</summary>
        Friend ReadOnly CamposMudados As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Friend GeometriaMudou As Boolean
        Friend Camada As TGIS_LayerVector
        Friend Piscando As Boolean
        Private ReadOnly mTipo As TGIS_ShapeType
        Private mSelecionado As Boolean
        Private mParams As TGIS_ParamsSectionVector

        Friend Sub New(tipo As TGIS_ShapeType)
            mTipo = tipo
        End Sub

        Friend Shared Function Cria(tipo As TGIS_ShapeType) As TGIS_Shape
            Select Case tipo
                Case TGIS_ShapeType.Point : Return New TGIS_ShapePoint
                Case TGIS_ShapeType.MultiPoint : Return New TGIS_ShapeMultiPoint
                Case TGIS_ShapeType.Arc : Return New TGIS_ShapeArc
                Case TGIS_ShapeType.Polygon : Return New TGIS_ShapePolygon
                Case Else : Return New TGIS_Shape(tipo)
            End Select
        End Function

        Public Property Uid As Integer

        Public ReadOnly Property Layer As TGIS_LayerVector
            Get
                Return Camada
            End Get
        End Property

        Public ReadOnly Property ShapeType As TGIS_ShapeType
            Get
                Return mTipo
            End Get
        End Property

        Public Property IsSelected As Boolean
            Get
                Return mSelecionado
            End Get
            Set(value As Boolean)
                mSelecionado = value
                Invalidate()
            End Set
        End Property

        ''' <summary>The shape's own style; once asked for, it is drawn with it instead of its layer's.</summary>
        Public ReadOnly Property Params As TGIS_ParamsSectionVector
            Get
                If mParams Is Nothing Then
                    Dim Base = Camada?.Params
                    mParams = If(Base Is Nothing, New TGIS_ParamsSectionVector, CType(Base.Clona(), TGIS_ParamsSectionVector))
                End If
                Return mParams
            End Get
        End Property

        Friend ReadOnly Property ParamsProprio As TGIS_ParamsSectionVector
            Get
                Return mParams
            End Get
        End Property

        Public Function MakeEditable() As TGIS_Shape
            Return Me
        End Function

        ''' <summary>
        ''' Lock does nothing in this stub, and its lock kind is ignored. Unlock only repaints. In
        ''' the TatukGIS kernel, Lock and Unlock bracket a batch of changes to the shape.
        ''' </summary>
        Public Sub Lock(lock As TGIS_Lock)
        End Sub

        Public Sub Unlock()
            Invalidate()
        End Sub

        Public Sub Invalidate()
            Camada?.Visor?.Invalidate()
        End Sub

        Friend Sub MudouGeometria()
            GeometriaMudou = True
            Camada?.MarcaMudado(Me)
        End Sub

        Public Sub AddPart()
            Partes.Add(New List(Of TGIS_Point))
            MudouGeometria()
        End Sub

        Public Sub AddPoint(pt As TGIS_Point)
            If Partes.Count = 0 Then Partes.Add(New List(Of TGIS_Point))
            Partes(Partes.Count - 1).Add(New TGIS_Point(pt.X, pt.Y))
            MudouGeometria()
        End Sub

        Public Sub Reset()
            Partes.Clear()
            MudouGeometria()
        End Sub

        Public Function GetNumPoints() As Integer
            Return Partes.Sum(Function(p) p.Count)
        End Function

        ''' <summary>A point of a part by its index; a point shape holds its one point at index 0.</summary>
        Public Function GetPoint(part As Integer, index As Integer) As TGIS_Point
            Dim P = Partes(part)(index)
            Return New TGIS_Point(P.X, P.Y)
        End Function

        Public Function GetLastPoint() As TGIS_Point
            Dim Parte = Partes.LastOrDefault(Function(p) p.Count > 0)
            If Parte Is Nothing Then Return Nothing
            Return New TGIS_Point(Parte(Parte.Count - 1).X, Parte(Parte.Count - 1).Y)
        End Function

        ''' <summary>Moves the shape so that the centre of its extent lies at pt.</summary>
        Public Sub SetPosition(pt As TGIS_Point, layer As TGIS_LayerVector, prec As Double)
            Dim E = Extent
            If E.Vazio Then Exit Sub
            Dim Dx = pt.X - (E.XMin + E.XMax) / 2, Dy = pt.Y - (E.YMin + E.YMax) / 2
            For Each Parte In Partes
                For I = 0 To Parte.Count - 1
                    Parte(I) = New TGIS_Point(Parte(I).X + Dx, Parte(I).Y + Dy)
                Next
            Next
            MudouGeometria()
        End Sub

        Public Sub Delete()
            Camada?.Delete(Uid)
        End Sub

        Public ReadOnly Property Extent As TGIS_Extent
            Get
                Dim E = TGIS_Utils.GisNoWorld()
                For Each Parte In Partes
                    For Each P In Parte
                        E.XMin = Math.Min(E.XMin, P.X) : E.XMax = Math.Max(E.XMax, P.X)
                        E.YMin = Math.Min(E.YMin, P.Y) : E.YMax = Math.Max(E.YMax, P.Y)
                    Next
                Next
                Return E
            End Get
        End Property

        Public ReadOnly Property BoundingBoxFull As TGIS_Extent
            Get
                Return Extent
            End Get
        End Property

        Public Function Area() As Double
            Return If(mTipo = TGIS_ShapeType.Polygon, Geometria().Area, 0)
        End Function

        ''' <summary>The length of an arc, the perimeter of a polygon.</summary>
        Public Function Length() As Double
            Return Geometria().Length
        End Function

        Public Function Centroid() As TGIS_Point
            Dim G = Geometria()
            If G.IsEmpty Then Return Nothing
            Dim C = G.Centroid
            Return New TGIS_Point(C.X, C.Y)
        End Function

        Public Sub Flash()
            Flash(3, 100)
        End Sub

        ''' <summary>Draws the shape highlighted and plain again, times times, delay ms each.</summary>
        Public Sub Flash(times As Integer, delay As Integer)
            Dim V = Camada?.Visor
            If V Is Nothing Then Exit Sub
            For I = 1 To times
                For Each Estado In {True, False}
                    Piscando = Estado
                    V.Refresh()
                    Threading.Thread.Sleep(Math.Max(delay, 0))
                Next
            Next
        End Sub

        Public Function GetField(name As String) As Object
            Dim V As Object = Nothing
            Valores.TryGetValue(name, V)
            Return V
        End Function

        ''' <summary>Sets a field of the layer, converted to the field's type; an unknown field throws.</summary>
        Public Sub SetField(name As String, value As Object)
            Dim Campo = Camada?.Campo(name)
            If Camada IsNot Nothing AndAlso Campo Is Nothing Then
                Throw New ArgumentException("Field " & name & " does not exist in layer " & Camada.Name)
            End If
            Valores(If(Campo Is Nothing, name, Campo.NewName)) = TGIS_FieldInfo.Converte(value, Campo)
            CamposMudados.Add(name)
            Camada?.MarcaMudado(Me)
        End Sub

        ''' <summary>The shape as a NetTopologySuite geometry (polygon parts combined even-odd, so inner parts are holes).</summary>
        Friend Function Geometria() As Geometry
            Dim F = Geometry.DefaultFactory
            Dim Coords = Partes.Where(Function(p) p.Count > 0).Select(Function(p) p.Select(Function(q) New Coordinate(q.X, q.Y)).ToArray()).ToList()
            Select Case mTipo
                Case TGIS_ShapeType.Point
                    If Coords.Count = 0 Then Return F.CreatePoint()
                    Return F.CreatePoint(Coords(0)(0))
                Case TGIS_ShapeType.MultiPoint
                    Return F.CreateMultiPointFromCoords(Coords.SelectMany(Function(c) c).ToArray())
                Case TGIS_ShapeType.Arc
                    Dim Linhas = Coords.Where(Function(c) c.Length > 1).Select(Function(c) F.CreateLineString(c)).ToArray()
                    If Linhas.Length = 1 Then Return Linhas(0)
                    Return F.CreateMultiLineString(Linhas)
                Case TGIS_ShapeType.Polygon
                    Dim G As Geometry = F.CreatePolygon()
                    For Each C In Coords
                        If C.Length < 3 Then Continue For
                        If Not C(0).Equals2D(C(C.Length - 1)) Then C = C.Concat({C(0).Copy()}).ToArray()
                        If C.Length < 4 Then Continue For
                        Dim P As Geometry = F.CreatePolygon(C)
                        If Not P.IsValid Then P = P.Buffer(0)
                        G = G.SymmetricDifference(P)
                    Next
                    Return G
                Case Else
                    Return F.CreateGeometryCollection()
            End Select
        End Function

        ''' <summary>Replaces the parts by the rings, lines or points of g.</summary>
        Friend Sub DeGeometria(g As Geometry)
            Partes.Clear()
            For I = 0 To g.NumGeometries - 1
                Dim Parte = g.GetGeometryN(I)
                Dim Aneis As IEnumerable(Of Geometry) = {Parte}
                Dim Pol = TryCast(Parte, Polygon)
                If Pol IsNot Nothing Then Aneis = {CType(Pol.ExteriorRing, Geometry)}.Concat(Pol.InteriorRings)
                For Each A In Aneis
                    Partes.Add(A.Coordinates.Select(Function(c) New TGIS_Point(c.X, c.Y)).ToList())
                Next
            Next
            MudouGeometria()
        End Sub

        ''' <summary>A copy of the geometry and the values, in no layer.</summary>
        Friend Function Copia() As TGIS_Shape
            Dim C = Cria(mTipo)
            For Each Parte In Partes
                C.Partes.Add(Parte.Select(Function(p) New TGIS_Point(p.X, p.Y)).ToList())
            Next
            For Each Par In Valores
                C.Valores(Par.Key) = Par.Value
            Next
            C.mParams = mParams
            Return C
        End Function
    End Class

    Public Class TGIS_ShapePoint
        Inherits TGIS_Shape
        Public Sub New()
            MyBase.New(TGIS_ShapeType.Point)
        End Sub
    End Class

    Public Class TGIS_ShapeMultiPoint
        Inherits TGIS_Shape
        Public Sub New()
            MyBase.New(TGIS_ShapeType.MultiPoint)
        End Sub
    End Class

    Public Class TGIS_ShapeArc
        Inherits TGIS_Shape
        Public Sub New()
            MyBase.New(TGIS_ShapeType.Arc)
        End Sub
    End Class

    Public Class TGIS_ShapePolygon
        Inherits TGIS_Shape
        Public Sub New()
            MyBase.New(TGIS_ShapeType.Polygon)
        End Sub
    End Class

    Public Class TGIS_Topology
        ''' <summary>A new shape (in no layer) of the union, intersection or difference of the two shapes.</summary>
        Public Function Combine(shp1 As TGIS_Shape, shp2 As TGIS_Shape, op As TGIS_TopologyCombineType, fixShape As Boolean) As TGIS_Shape
            Dim A = shp1.Geometria(), B = shp2.Geometria()
            Dim R As Geometry
            Select Case op
                Case TGIS_TopologyCombineType.Intersection : R = A.Intersection(B)
                Case TGIS_TopologyCombineType.Difference : R = A.Difference(B)
                Case Else : R = A.Union(B)
            End Select
            Dim S = TGIS_Shape.Cria(shp1.ShapeType)
            S.DeGeometria(R)
            Return S
        End Function
    End Class

End Namespace
