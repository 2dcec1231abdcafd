' Stand-in for the TatukGIS Developer Kernel (TatukGIS.NDK): layers. A vector layer keeps its shapes
' and fields in memory, finds shapes by extent, query and DE-9IM relation, locates the nearest shape,
' and remembers what changed since it was read so a stored layer can write back only that.
Imports Borland.Vcl
Imports NetTopologySuite.Geometries

Namespace TatukGIS.NDK

    Public Class TGIS_FieldInfo
        Public Property NewName As String
        Public Property FieldType As TGIS_FieldType
        Public Property Width As Integer
        Public Property Decimals As Integer
        Public Property Deleted As Boolean

        ''' <summary>A value as the field keeps it: numbers as Double (Integer with no decimals), enums as numbers.</summary>
        Friend Shared Function Converte(value As Object, campo As TGIS_FieldInfo) As Object
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return Nothing
            If value.GetType().IsEnum Then value = Convert.ToInt64(value)
            If campo Is Nothing Then Return value
            Select Case campo.FieldType
                Case TGIS_FieldType.String : Return CStr(value)
                Case TGIS_FieldType.Boolean : Return CBool(value)
                Case TGIS_FieldType.Date : Return CDate(value)
                Case TGIS_FieldType.Number
                    If campo.Decimals = 0 Then Return CLng(value)
                    Return CDbl(value)
                Case Else : Return CDbl(value)
            End Select
        End Function
    End Class

    Public Class TGIS_LayerAbstract
        Private mAtivo As Boolean = True
        Friend Visor As TGIS_Viewer
        Friend Aberto As Boolean

        Public Property Name As String = ""
        Public Property Caption As String = ""
        Public Property Path As String = ""
        Public Property Tag As Integer
        Public Property Transparency As Integer
        Public ReadOnly Property ParamsList As New TGIS_ParamsList

        Public ReadOnly Property SubType As TGIS_LayerSubType
            Get
                Return TGIS_LayerSubType.Vector
            End Get
        End Property

        ''' <summary>The current section (the last added one, or the one chosen by ParamsList).</summary>
        Public Property Params As TGIS_ParamsSection
            Get
                Return ParamsList.Corrente
            End Get
            Set(value As TGIS_ParamsSection)
                ParamsList.Corrente = value
            End Set
        End Property

        ''' <summary>Shown or hidden; making it active opens (reads) it the first time.</summary>
        Public Property Active As Boolean
            Get
                Return mAtivo
            End Get
            Set(value As Boolean)
                mAtivo = value
                If value Then Abre()
                Visor?.Mudou()
            End Set
        End Property

        Public Overridable Property Extent As TGIS_Extent
            Get
                Return TGIS_Utils.GisNoWorld()
            End Get
            Set(value As TGIS_Extent)
            End Set
        End Property

        ''' <summary>Position from the top of the viewer's drawing order: 0 is drawn last, over the others.</summary>
        Public Property ZOrder As Integer
            Get
                If Visor Is Nothing Then Return 0
                Return Visor.Items.Count - 1 - Visor.Items.Lista.IndexOf(Me)
            End Get
            Set(value As Integer)
                If Visor Is Nothing Then Exit Property
                Dim L = Visor.Items.Lista
                L.Remove(Me)
                L.Insert(Math.Max(0, Math.Min(L.Count, L.Count - value)), Me)
                Visor.Mudou()
            End Set
        End Property

        Public Property ZOrderEx As Integer
            Get
                Return ZOrder
            End Get
            Set(value As Integer)
                ZOrder = value
            End Set
        End Property

        Friend Sub Abre()
            If Aberto Then Exit Sub
            Aberto = True
            Le()
        End Sub

        ''' <summary>Reads the layer from its source.</summary>
        Protected Overridable Sub Le()
        End Sub

        Public Sub Lock()
        End Sub

        Public Sub Unlock()
            Visor?.Invalidate()
        End Sub

        Public Overridable Sub SaveAll()
        End Sub

        Public Overridable Sub RevertAll()
        End Sub
    End Class

    Partial Public Class TGIS_LayerVector
        Inherits TGIS_LayerAbstract

        Friend ReadOnly Formas As New List(Of TGIS_Shape)
        Friend ReadOnly PorUid As New Dictionary(Of Integer, TGIS_Shape)
        ''' <summary>Shapes added, changed or deleted since the layer was read or saved.</summary>
        Friend ReadOnly Mudados As New HashSet(Of TGIS_Shape)
        Friend ReadOnly Novos As New HashSet(Of Integer)
        Friend ReadOnly Apagados As New HashSet(Of Integer)
        Friend UltimoUid As Integer
        Private ReadOnly mFields As New TObjectList
        Private mExtent As TGIS_Extent
        Private mBusca As List(Of TGIS_Shape)
        Private mBuscaPos As Integer

        Public Shadows Property Params As TGIS_ParamsSectionVector
            Get
                Return CType(ParamsList.Corrente, TGIS_ParamsSectionVector)
            End Get
            Set(value As TGIS_ParamsSectionVector)
                ParamsList.Corrente = value
            End Set
        End Property

        Public ReadOnly Property Fields As TObjectList
            Get
                Return mFields
            End Get
        End Property

        Public ReadOnly Property FieldInfo(index As Integer) As TGIS_FieldInfo
            Get
                Return CType(mFields.Items(index), TGIS_FieldInfo)
            End Get
        End Property

        Friend Function Campo(name As String) As TGIS_FieldInfo
            For Each F As TGIS_FieldInfo In mFields.Lista
                If Not F.Deleted AndAlso String.Equals(F.NewName, name, StringComparison.OrdinalIgnoreCase) Then Return F
            Next
            Return Nothing
        End Function

        Public Sub AddField(name As String, type As TGIS_FieldType, width As Integer, decimals As Integer)
            If Campo(name) IsNot Nothing Then Exit Sub
            mFields.Lista.Add(New TGIS_FieldInfo With {.NewName = name, .FieldType = type, .Width = width, .Decimals = decimals})
            CampoNovo(mFields.Lista.Count - 1)
        End Sub

        ''' <summary>Called when a field is added after the layer was read.</summary>
        Protected Overridable Sub CampoNovo(index As Integer)
        End Sub

        ''' <summary>A shape given the next uid; the value changes mark it for the next save.</summary>
        Friend Sub Insere(s As TGIS_Shape)
            UltimoUid += 1
            s.Uid = UltimoUid
            s.Camada = Me
            Formas.Add(s)
            PorUid(s.Uid) = s
            Novos.Add(s.Uid)
            Mudados.Add(s)
            Visor?.Invalidate()
        End Sub

        ''' <summary>A shape read from the source: not marked as changed.</summary>
        Friend Sub InsereLido(s As TGIS_Shape)
            s.Camada = Me
            Formas.Add(s)
            PorUid(s.Uid) = s
            UltimoUid = Math.Max(UltimoUid, s.Uid)
            s.CamposMudados.Clear()
            s.GeometriaMudou = False
        End Sub

        Friend Sub MarcaMudado(s As TGIS_Shape)
            Mudados.Add(s)
        End Sub

        ''' <summary>Forgets what changed (after a save or a read).</summary>
        Friend Sub LimpaMudancas()
            For Each S In Formas
                S.CamposMudados.Clear()
                S.GeometriaMudou = False
            Next
            Mudados.Clear() : Novos.Clear() : Apagados.Clear()
        End Sub

        Friend Sub Esvazia()
            Formas.Clear() : PorUid.Clear() : mFields.Lista.Clear()
            UltimoUid = 0
            LimpaMudancas()
        End Sub

        Public Function CreateShape(type As TGIS_ShapeType) As TGIS_Shape
            Abre()
            Dim S = TGIS_Shape.Cria(type)
            Insere(S)
            Return S
        End Function

        Public Function AddShape(shp As TGIS_Shape) As TGIS_Shape
            Return AddShape(shp, True)
        End Function

        ''' <summary>Adds a copy of shp with a new uid; copy also brings its values, adding the fields of its layer that this one lacks.</summary>
        Public Function AddShape(shp As TGIS_Shape, copy As Boolean) As TGIS_Shape
            Abre()
            If copy AndAlso shp.Camada IsNot Nothing AndAlso shp.Camada IsNot Me Then
                For I = 0 To shp.Camada.Fields.Count - 1
                    Dim F = shp.Camada.FieldInfo(I)
                    If Not F.Deleted Then AddField(F.NewName, F.FieldType, F.Width, F.Decimals)
                Next
            End If
            Dim S = shp.Copia()
            S.Valores.Clear()
            Insere(S)
            If copy Then
                For Each Par In shp.Valores
                    If Campo(Par.Key) IsNot Nothing Then S.SetField(Par.Key, Par.Value)
                Next
            End If
            S.GeometriaMudou = True
            Return S
        End Function

        Public Sub Delete(uid As Integer)
            Dim S As TGIS_Shape = Nothing
            If Not PorUid.TryGetValue(uid, S) Then Exit Sub
            Formas.Remove(S)
            PorUid.Remove(uid)
            Mudados.Remove(S)
            If Not Novos.Remove(uid) Then Apagados.Add(uid)
            Visor?.Invalidate()
        End Sub

        Public Sub DeselectAll()
            For Each S In Formas
                S.IsSelected = False
            Next
        End Sub

        Public Function GetLastUid() As Integer
            Return UltimoUid
        End Function

        Public Function GetShape(uid As Integer) As TGIS_Shape
            Abre()
            Dim S As TGIS_Shape = Nothing
            PorUid.TryGetValue(uid, S)
            Return S
        End Function

        ''' <summary>The extent of the shapes, or the one set on the layer.</summary>
        Public Overrides Property Extent As TGIS_Extent
            Get
                If mExtent IsNot Nothing Then Return mExtent.Copia()
                Dim E = TGIS_Utils.GisNoWorld()
                For Each S In Formas
                    E = TGIS_Extent.Uniao(E, S.Extent)
                Next
                Return E
            End Get
            Set(value As TGIS_Extent)
                mExtent = value?.Copia()
            End Set
        End Property

        Public Function FindFirst(extent As TGIS_Extent) As TGIS_Shape
            Return FindFirst(extent, "", Nothing, "", True)
        End Function

        ''' <summary>
        ''' Starts a walk over the shapes whose extent meets extent, that match the query and, when a
        ''' shape and a DE-9IM pattern are given, to which that shape relates by the pattern (so
        ''' "T*****FF*" finds the shapes the given polygon contains).
        ''' </summary>
        Public Function FindFirst(extent As TGIS_Extent, query As String, shape As TGIS_Shape, de9im As String, skipDeleted As Boolean) As TGIS_Shape
            Abre()
            Dim Outra As Geometry = Nothing
            If shape IsNot Nothing AndAlso Not String.IsNullOrEmpty(de9im) Then Outra = shape.Geometria()
            mBusca = Formas.Where(Function(s) (extent Is Nothing OrElse s.Extent.Cruza(extent)) AndAlso
                Consulta.Casa(s, query) AndAlso (Outra Is Nothing OrElse Outra.Relate(s.Geometria(), de9im))).ToList()
            mBuscaPos = 0
            Return FindNext()
        End Function

        Public Function FindNext() As TGIS_Shape
            If mBusca Is Nothing OrElse mBuscaPos >= mBusca.Count Then Return Nothing
            mBuscaPos += 1
            Return mBusca(mBuscaPos - 1)
        End Function

        ''' <summary>The shape nearest to pt within prec map units (inside a polygon counts as 0); the later drawn wins a tie.</summary>
        Public Function Locate(pt As TGIS_Point, prec As Double) As TGIS_Shape
            Abre()
            Dim P = Geometry.DefaultFactory.CreatePoint(New Coordinate(pt.X, pt.Y))
            Dim Melhor As TGIS_Shape = Nothing
            Dim MelhorD = Double.MaxValue
            For I = Formas.Count - 1 To 0 Step -1
                Dim S = Formas(I)
                Dim E = S.Extent
                If E.Vazio OrElse pt.X < E.XMin - prec OrElse pt.X > E.XMax + prec OrElse pt.Y < E.YMin - prec OrElse pt.Y > E.YMax + prec Then Continue For
                Dim G = S.Geometria()
                If G.IsEmpty Then Continue For
                Dim D = G.Distance(P)
                If D <= prec AndAlso D < MelhorD Then
                    Melhor = S : MelhorD = D
                End If
            Next
            Return Melhor
        End Function

        ''' <summary>
        ''' Copies the fields of layer, then the shapes of layer within extent, of the given type
        ''' (Unknown for all) and matching scope (a query, or empty for all), and saves.
        ''' </summary>
        Public Sub ImportLayer(layer As TGIS_LayerVector, extent As TGIS_Extent, type As TGIS_ShapeType, scope As String, truncated As Boolean)
            If layer Is Me Then Exit Sub
            Abre()
            layer.Abre()
            For I = 0 To layer.Fields.Count - 1
                Dim F = layer.FieldInfo(I)
                If Not F.Deleted Then AddField(F.NewName, F.FieldType, F.Width, F.Decimals)
            Next
            For Each S In layer.Formas.ToList()
                If (type = TGIS_ShapeType.Unknown OrElse S.ShapeType = type) AndAlso (extent Is Nothing OrElse S.Extent.Cruza(extent)) AndAlso Consulta.Casa(S, scope) Then
                    AddShape(S, True)
                End If
            Next
            SaveAll()
        End Sub

        Public Overrides Sub SaveAll()
            LimpaMudancas()
        End Sub

        ''' <summary>The section that styles s: its own, else the last section whose Query it matches.</summary>
        Friend Function SecaoDe(s As TGIS_Shape) As TGIS_ParamsSectionVector
            If s.ParamsProprio IsNot Nothing Then Return s.ParamsProprio
            Dim L = ParamsList.Secoes
            For I = L.Count - 1 To 0 Step -1
                If I = 0 AndAlso L.Count > 1 AndAlso String.IsNullOrWhiteSpace(L(0).Query) Then Exit For
                If Consulta.Casa(s, L(I).Query) Then Return CType(L(I), TGIS_ParamsSectionVector)
            Next
            Return Nothing
        End Function
    End Class

    ''' <summary>A layer read from an ESRI shapefile (.shp with its .dbf) by NetTopologySuite.</summary>
    Public Class TGIS_LayerSHP
        Inherits TGIS_LayerVector

        Protected Overrides Sub Le()
            If Path = "" OrElse Not IO.File.Exists(Path) Then Exit Sub
            LeShapefile(Path)
        End Sub
    End Class

    ''' <summary>DXF drawings: no reader is available, so the layer opens with no shapes.</summary>
    Public Class TGIS_LayerDXF
        Inherits TGIS_LayerVector
    End Class

    ''' <summary>MapInfo TAB files: no reader is available, so the layer opens with no shapes.</summary>
    Public Class TGIS_LayerTAB
        Inherits TGIS_LayerVector
    End Class

    ''' <summary>The simple attribute queries of the program: "Campo op valor" joined by and/or.</summary>
    Friend Module Consulta
        Private ReadOnly Clausula As New Text.RegularExpressions.Regex("^\s*\[?(\w+)\]?\s*(<=|>=|<>|=|<|>)\s*'?(.*?)'?\s*$")

        Friend Function Casa(s As TGIS_Shape, query As String) As Boolean
            If String.IsNullOrWhiteSpace(query) Then Return True
            For Each Ou In Text.RegularExpressions.Regex.Split(query, "\s+or\s+", Text.RegularExpressions.RegexOptions.IgnoreCase)
                If Text.RegularExpressions.Regex.Split(Ou, "\s+and\s+", Text.RegularExpressions.RegexOptions.IgnoreCase).All(Function(c) CasaClausula(s, c)) Then Return True
            Next
            Return False
        End Function

        Private Function CasaClausula(s As TGIS_Shape, c As String) As Boolean
            Dim M = Clausula.Match(c)
            If Not M.Success Then Return False
            Dim V = s.GetField(M.Groups(1).Value)
            If V Is Nothing Then Return False
            Dim Lit = M.Groups(3).Value
            Dim Num As Double, Comp As Integer
            If Not TypeOf V Is String AndAlso Double.TryParse(Lit, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, Num) Then
                Comp = Convert.ToDouble(V).CompareTo(Num)
            Else
                Comp = String.Compare(Convert.ToString(V, Globalization.CultureInfo.InvariantCulture), Lit, StringComparison.OrdinalIgnoreCase)
            End If
            Select Case M.Groups(2).Value
                Case "=" : Return Comp = 0
                Case "<>" : Return Comp <> 0
                Case "<" : Return Comp < 0
                Case ">" : Return Comp > 0
                Case "<=" : Return Comp <= 0
                Case Else : Return Comp >= 0
            End Select
        End Function
    End Module

End Namespace
