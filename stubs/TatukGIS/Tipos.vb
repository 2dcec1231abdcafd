' Stand-in for the TatukGIS Developer Kernel (TatukGIS.NDK): enumerations, points, extents and the
' GisXxx helper functions. Both the old (TGIS_BrushStyleSolid) and new (TGIS_BrushStyle.Solid) enum
' names exist, as the callers use both.

Namespace TatukGIS.NDK

    Public Enum TGIS_BrushStyle
        Solid
        Clear
        TGIS_BrushStyleSolid = Solid
        TGIS_BrushStyleClear = Clear
    End Enum

    Public Enum TGIS_PenStyle
        Solid
        Dot
        Clear
        TGIS_PenStyleSolid = Solid
    End Enum

    Public Enum TGIS_MarkerStyle
        Box
        Circle
        TriangleLeft
        TGIS_MarkerStyleBox = Box
        TGIS_MarkerStyleCircle = Circle
        TGIS_MarkerStyleTriangleLeft = TriangleLeft
    End Enum

    ''' <summary>Codes as stored in ttkGISLayerSQL.SHAPETYPE (Point 2, Arc 4).</summary>
    Public Enum TGIS_ShapeType
        Unknown = 0
        Point = 2
        MultiPoint = 3
        Arc = 4
        Polygon = 5
        TGIS_ShapeTypeUnknown = Unknown
        TGIS_ShapeTypePoint = Point
    End Enum

    Public Enum TGIS_Lock
        Internal
        Extent
        TGIS_LockExtent = Extent
    End Enum

    Public Enum TGIS_LayerSubType
        Vector = 0
        Image = 1
        TGIS_LayerSubTypeBMPItem = Image
    End Enum

    Public Enum TGIS_FieldType
        [String]
        Number
        Float
        [Boolean]
        [Date]
    End Enum

    Public Enum TGIS_LabelAlignment
        TGIS_LabelAlignmentSingle
        TGIS_LabelAlignmentFollow
    End Enum

    Public Enum TGIS_LabelPositions
        TGIS_LabelPositionMiddleCenter
        TGIS_LabelPositionUpCenter
    End Enum

    Public Enum TGIS_ViewerMode
        [Select] = 0
        Drag
        Zoom
        ZoomEx
        Edit
        UserDefined
    End Enum

    Public Enum TGIS_Device
        Screen
        Printer
        Bitmap
    End Enum

    Public Enum TGIS_UnitsType
        Pixels
        Metric
        Imperial
    End Enum

    <Flags> Public Enum TGIS_ControlLegendOptions
        None = 0
        AllowMove = 1
        AllowActive = 2
        AllowExpand = 4
        AllowParams = 8
        AllowSelect = 16
    End Enum

    Public Enum TGIS_TopologyCombineType
        Union
        Intersection
        Difference
    End Enum

    ''' <summary>A value, as the program reads it: an unassigned point is (0,0).</summary>
    Public Structure TGIS_Point
        Public X As Double
        Public Y As Double

        Public Sub New(x As Double, y As Double)
            Me.X = x
            Me.Y = y
        End Sub
    End Structure

    Public Class TGIS_Extent
        Public XMin As Double
        Public YMin As Double
        Public XMax As Double
        Public YMax As Double

        Public Sub New()
        End Sub

        Public Sub New(xmin As Double, ymin As Double, xmax As Double, ymax As Double)
            Me.XMin = xmin : Me.YMin = ymin : Me.XMax = xmax : Me.YMax = ymax
        End Sub

        Friend Function Copia() As TGIS_Extent
            Return New TGIS_Extent(XMin, YMin, XMax, YMax)
        End Function

        ''' <summary>True for GisNoWorld and any extent whose minimum lies beyond its maximum.</summary>
        Friend ReadOnly Property Vazio As Boolean
            Get
                Return XMin > XMax OrElse YMin > YMax
            End Get
        End Property

        Friend Function Cruza(o As TGIS_Extent) As Boolean
            Return Not (Vazio OrElse o.Vazio OrElse o.XMin > XMax OrElse o.XMax < XMin OrElse o.YMin > YMax OrElse o.YMax < YMin)
        End Function

        Friend Shared Function Uniao(a As TGIS_Extent, b As TGIS_Extent) As TGIS_Extent
            If a.Vazio Then Return b.Copia()
            If b.Vazio Then Return a.Copia()
            Return New TGIS_Extent(Math.Min(a.XMin, b.XMin), Math.Min(a.YMin, b.YMin), Math.Max(a.XMax, b.XMax), Math.Max(a.YMax, b.YMax))
        End Function
    End Class

    Public Class TGIS_Utils

        Public Shared Function GisPoint(x As Double, y As Double) As TGIS_Point
            Return New TGIS_Point(x, y)
        End Function

        Public Shared Function GisExtent(xmin As Double, ymin As Double, xmax As Double, ymax As Double) As TGIS_Extent
            Return New TGIS_Extent(xmin, ymin, xmax, ymax)
        End Function

        ''' <summary>The empty extent: minimum at +max, maximum at -max, so any union replaces it.</summary>
        Public Shared Function GisNoWorld() As TGIS_Extent
            Return New TGIS_Extent(Double.MaxValue, Double.MaxValue, -Double.MaxValue, -Double.MaxValue)
        End Function

        Public Shared Function GisIsSameExtent(e1 As TGIS_Extent, e2 As TGIS_Extent) As Boolean
            Return e1.XMin = e2.XMin AndAlso e1.YMin = e2.YMin AndAlso e1.XMax = e2.XMax AndAlso e1.YMax = e2.YMax
        End Function

        Public Shared Function Point(x As Integer, y As Integer) As Point
            Return New Point(x, y)
        End Function

        ''' <summary>A layer chosen by the extension of the path: .shp, .dxf, .tab, .ttkls (SQL layer).</summary>
        Public Shared Function GisCreateLayer(name As String, path As String) As TGIS_LayerAbstract
            Dim Lay As TGIS_LayerAbstract
            Select Case IO.Path.GetExtension(path).ToLowerInvariant()
                Case ".shp" : Lay = New TGIS_LayerSHP
                Case ".dxf" : Lay = New TGIS_LayerDXF
                Case ".tab" : Lay = New TGIS_LayerTAB
                Case ".ttkls"
                    Dim Sql As New TGIS_LayerSqlAdo
                    For Each Linha In IO.File.ReadAllLines(path)
                        Dim P = Linha.IndexOf("="c)
                        If P > 0 Then Sql.SQLParameter(Linha.Substring(0, P).Trim()) = Linha.Substring(P + 1).Trim()
                    Next
                    Lay = Sql
                ' A path whose extension is not one of the four above gives a plain, empty vector
                ' layer in this stub. TatukGIS instead gives Nothing for a path that no registered
                ' layer format supports.
                Case Else : Lay = New TGIS_LayerVector
            End Select
            Lay.Name = name
            Lay.Path = path
            Return Lay
        End Function
    End Class

End Namespace
