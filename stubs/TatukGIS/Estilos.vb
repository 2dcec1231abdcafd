' Stand-in for the TatukGIS Developer Kernel (TatukGIS.NDK): the drawing parameters of a layer (its
' sections, each with a Query choosing the shapes it styles), symbols and the ini that carries a
' layer's style to another layer.

Namespace TatukGIS.NDK

    Public Class TGIS_ParamsArea
        Public Property Color As Color = Color.Silver
        Public Property OutlineColor As Color = Color.Black
        Public Property OutlineWidth As Integer = 1
        Public Property Pattern As TGIS_BrushStyle = TGIS_BrushStyle.Solid
        Public Property ShowLegend As Boolean = True

        Friend Function Clona() As TGIS_ParamsArea
            Return CType(MemberwiseClone(), TGIS_ParamsArea)
        End Function
    End Class

    Public Class TGIS_ParamsLabel
        Public Property Alignment As TGIS_LabelAlignment
        Public Property Color As Color = Color.Black
        Public Property Field As String = ""
        Public Property OutlinePattern As TGIS_BrushStyle = TGIS_BrushStyle.Clear
        Public Property Pattern As TGIS_BrushStyle = TGIS_BrushStyle.Clear
        Public Property Position As TGIS_LabelPositions = TGIS_LabelPositions.TGIS_LabelPositionUpCenter

        Friend Function Clona() As TGIS_ParamsLabel
            Return CType(MemberwiseClone(), TGIS_ParamsLabel)
        End Function
    End Class

    Public Class TGIS_ParamsLine
        Public Property Color As Color = Color.Black
        Public Property OutlineColor As Color = Color.Black
        Public Property ShowLegend As Boolean = True
        Public Property Style As TGIS_PenStyle = TGIS_PenStyle.Solid
        Public Property Symbol As TGIS_SymbolAbstract
        Public Property SymbolGap As Integer
        Public Property Width As Integer = 1

        Friend Function Clona() As TGIS_ParamsLine
            Return CType(MemberwiseClone(), TGIS_ParamsLine)
        End Function
    End Class

    Public Class TGIS_ParamsMarker
        Public Property Color As Color = Color.Red
        Public Property OutlineColor As Color = Color.Black
        Public Property OutlinePattern As TGIS_BrushStyle = TGIS_BrushStyle.Solid
        Public Property OutlineStyle As TGIS_PenStyle = TGIS_PenStyle.Solid
        Public Property OutlineWidth As Integer = 1
        Public Property Pattern As TGIS_BrushStyle = TGIS_BrushStyle.Solid
        Public Property ShowLegend As Boolean = True
        ''' <summary>Positive: map units; negative: pixels (as the callers set it).</summary>
        Public Property Size As Integer = -8
        Public Property SmartSize As Integer
        Public Property Style As TGIS_MarkerStyle = TGIS_MarkerStyle.Box
        Public Property SymbolRotate As Double

        Friend Function Clona() As TGIS_ParamsMarker
            Return CType(MemberwiseClone(), TGIS_ParamsMarker)
        End Function
    End Class

    Public Class TGIS_ParamsSection
        Public Property Query As String = ""
        Public Property Legend As String = ""
        ''' <summary>The list holding this section, so LoadFromIni can replace the whole style.</summary>
        Friend Dono As TGIS_ParamsList

        ''' <summary>Keeps a copy of every section of the ini's layer.</summary>
        Public Sub SaveToIni(ini As TGIS_Ini)
            ini.Secoes.Clear()
            Dim Lista = If(Dono, ini.Layer?.ParamsList)
            If Lista Is Nothing Then
                ini.Secoes.Add(Clona())
            Else
                For Each S In Lista.Secoes
                    ini.Secoes.Add(S.Clona())
                Next
            End If
        End Sub

        ''' <summary>Replaces the style of the list holding this section by the sections kept in the ini.</summary>
        Public Sub LoadFromIni(ini As TGIS_Ini)
            If ini.Secoes.Count = 0 OrElse Dono Is Nothing Then Exit Sub
            Dono.Secoes.Clear()
            For Each S In ini.Secoes
                Dim C = S.Clona()
                C.Dono = Dono
                Dono.Secoes.Add(C)
            Next
            Dono.Atual = 0
        End Sub

        Friend Overridable Function Clona() As TGIS_ParamsSection
            Dim C = CType(MemberwiseClone(), TGIS_ParamsSection)
            C.Dono = Nothing
            Return C
        End Function
    End Class

    Public Class TGIS_ParamsSectionVector
        Inherits TGIS_ParamsSection

        Public Property Area As New TGIS_ParamsArea
        Public Property Labels As New TGIS_ParamsLabel
        Public Property Line As New TGIS_ParamsLine
        Public Property Marker As New TGIS_ParamsMarker

        Friend Overrides Function Clona() As TGIS_ParamsSection
            Dim C = CType(MyBase.Clona(), TGIS_ParamsSectionVector)
            C.Area = Area.Clona()
            C.Labels = Labels.Clona()
            C.Line = Line.Clona()
            C.Marker = Marker.Clona()
            Return C
        End Function
    End Class

    ''' <summary>
    ''' The sections of a layer. It always holds at least the default section 0; Add appends a new
    ''' section and makes it the current one (the layer's Params).
    ''' </summary>
    Public Class TGIS_ParamsList
        Friend ReadOnly Secoes As New List(Of TGIS_ParamsSection)
        Friend Atual As Integer

        Public Sub New()
            Clear()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Secoes.Count
            End Get
        End Property

        Public ReadOnly Property Items(index As Integer) As TGIS_ParamsSection
            Get
                Return Secoes(index)
            End Get
        End Property

        Public Sub Add()
            Secoes.Add(New TGIS_ParamsSectionVector With {.Dono = Me})
            Atual = Secoes.Count - 1
        End Sub

        ''' <summary>Leaves only a new default section.</summary>
        Public Sub Clear()
            Secoes.Clear()
            Add()
        End Sub

        Friend Property Corrente As TGIS_ParamsSection
            Get
                Return Secoes(Atual)
            End Get
            Set(value As TGIS_ParamsSection)
                If value Is Nothing Then Exit Property
                ' A section of another layer is copied, so the two layers do not share it.
                If value.Dono IsNot Nothing AndAlso value.Dono IsNot Me Then value = value.Clona()
                value.Dono = Me
                Secoes(Atual) = value
            End Set
        End Property
    End Class

    Public Class TGIS_Ini
        Friend ReadOnly Layer As TGIS_LayerAbstract
        Friend ReadOnly Secoes As New List(Of TGIS_ParamsSection)

        Public Sub New(layer As TGIS_LayerAbstract, path As String)
            Me.Layer = layer
        End Sub
    End Class

    ''' <summary>A symbol named as "Font:char:style"; drawn as its character along lines.</summary>
    Public Class TGIS_SymbolAbstract
        Public ReadOnly Property Name As String

        Public Sub New(name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class TGIS_SymbolList
        Public Function Prepare(name As String) As TGIS_SymbolAbstract
            Return New TGIS_SymbolAbstract(name)
        End Function
    End Class

End Namespace
