' Stand-in for the TatukGIS Developer Kernel (TatukGIS.NDK): the stored layers. TGIS_LayerSHP reads an
' ESRI shapefile through NetTopologySuite.IO.Esri.Shapefile; TGIS_LayerSqlAdo keeps its layer in the
' project database (SQLite, through Mono.Data.Sqlite): attributes in <LAYER>_FEA (UID plus one column
' per field, a plain table the program also reads and writes by SQL), geometry in <LAYER>_GEO and the
' layer's row in ttkGISLayerSQL. Its fields are the table's columns, UID first, as the program's grids
' (SELECT * under FieldInfo(i) titles) and attribute lists (field 0 shown as the shape's Uid) read them.
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri

Namespace TatukGIS.NDK

    Partial Public Class TGIS_LayerVector
        ''' <summary>A field as read from the source: not to be added to it again.</summary>
        Friend Sub AddFieldLido(name As String, type As TGIS_FieldType, width As Integer, decimals As Integer)
            Fields.Lista.Add(New TGIS_FieldInfo With {.NewName = name, .FieldType = type, .Width = width, .Decimals = decimals})
        End Sub

        Friend Shared Function TipoDaGeometria(g As Geometry) As TGIS_ShapeType
            If TypeOf g Is Point Then Return TGIS_ShapeType.Point
            If TypeOf g Is MultiPoint Then Return TGIS_ShapeType.MultiPoint
            If TypeOf g Is LineString OrElse TypeOf g Is MultiLineString Then Return TGIS_ShapeType.Arc
            If TypeOf g Is Polygon OrElse TypeOf g Is MultiPolygon Then Return TGIS_ShapeType.Polygon
            Return TGIS_ShapeType.Unknown
        End Function

        Friend Sub LeShapefile(path As String)
            Using R = Shapefile.OpenRead(path)
                For Each F In R.Fields
                    Dim Tipo As TGIS_FieldType
                    Select Case F.FieldType
                        Case Dbf.DbfType.Character : Tipo = TGIS_FieldType.String
                        Case Dbf.DbfType.Date : Tipo = TGIS_FieldType.Date
                        Case Dbf.DbfType.Logical : Tipo = TGIS_FieldType.Boolean
                        Case Dbf.DbfType.Numeric : Tipo = If(F.NumericScale = 0, TGIS_FieldType.Number, TGIS_FieldType.Float)
                        Case Else : Tipo = TGIS_FieldType.Float
                    End Select
                    AddFieldLido(F.Name, Tipo, F.Length, F.NumericScale)
                Next
                Dim Uid = 0
                While R.Read()
                    Uid += 1
                    Dim S = TGIS_Shape.Cria(TipoDaGeometria(R.Geometry))
                    S.DeGeometria(R.Geometry)
                    S.Uid = Uid
                    For Each F In R.Fields
                        S.Valores(F.Name) = TGIS_FieldInfo.Converte(F.Value, Campo(F.Name))
                    Next
                    InsereLido(S)
                End While
            End Using
        End Sub
    End Class

    Public Class TGIS_LayerSqlAbstract
        Inherits TGIS_LayerVector

        Private ReadOnly mParametros As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>LAYER (table name), DIALECT, ADO (Jet connection string naming the SQLite file), ...</summary>
        Public Property SQLParameter(name As String) As String
            Get
                Dim V As String = Nothing
                Return If(mParametros.TryGetValue(name, V), V, "")
            End Get
            Set(value As String)
                mParametros(name) = value
            End Set
        End Property

        Public ReadOnly Property Table As String
            Get
                Return SQLParameter("LAYER")
            End Get
        End Property
    End Class

    Public Class TGIS_LayerSqlAdo
        Inherits TGIS_LayerSqlAbstract

        ''' <summary>True while the layer's tables do not exist yet; the first save creates them.</summary>
        Private mNova As Boolean
        Private ReadOnly mCamposNovos As New List(Of TGIS_FieldInfo)

        Private Function Conecta() As SqliteConnection
            Dim Jet As New Common.DbConnectionStringBuilder With {.ConnectionString = SQLParameter("ADO")}
            ' Only the Data source key of the ADO string is used, and it is opened as a SQLite
            ' file, so the provider and every other key are ignored; TatukGIS instead passes the
            ' whole connection string to ADO.
            Dim Cs As New SqliteConnectionStringBuilder With {.DataSource = CStr(Jet("Data source")), .FailIfMissing = True, .DefaultTimeout = 30}
            Dim Cnx As New SqliteConnection(Cs.ConnectionString)
            Cnx.Open()
            Return Cnx
        End Function

        Private Shared Function Comando(cnx As SqliteConnection, sql As String, ParamArray valores() As Object) As SqliteCommand
            Dim Cmd As New SqliteCommand(sql, cnx)
            For I = 0 To valores.Length - 1
                Cmd.Parameters.AddWithValue("@p" & I, If(valores(I), DBNull.Value))
            Next
            Return Cmd
        End Function

        Private Shared Sub Executa(cnx As SqliteConnection, sql As String, ParamArray valores() As Object)
            Using Cmd = Comando(cnx, sql, valores)
                Cmd.ExecuteNonQuery()
            End Using
        End Sub

        Private Shared Function Existe(cnx As SqliteConnection, tabela As String) As Boolean
            Using Cmd = Comando(cnx, "SELECT COUNT(*) FROM sqlite_master WHERE type = 'table' AND name = @p0 COLLATE NOCASE", tabela)
                Return CLng(Cmd.ExecuteScalar()) > 0
            End Using
        End Function

        Private Shared Function TipoDoCampo(declarado As String) As TGIS_FieldType
            Dim D = declarado.ToUpperInvariant()
            If D = "" OrElse D.Contains("CHAR") OrElse D.Contains("TEXT") OrElse D.Contains("MEMO") Then Return TGIS_FieldType.String
            If D.Contains("BIT") OrElse D.Contains("BOOL") OrElse D.Contains("YESNO") Then Return TGIS_FieldType.Boolean
            If D.Contains("INT") OrElse D.Contains("COUNTER") OrElse D.Contains("BYTE") OrElse D.Contains("LONG") Then Return TGIS_FieldType.Number
            If D.Contains("DATE") OrElse D.Contains("TIME") Then Return TGIS_FieldType.Date
            Return TGIS_FieldType.Float
        End Function

        Private Shared Function TipoSql(f As TGIS_FieldInfo) As String
            Select Case f.FieldType
                Case TGIS_FieldType.String : Return "VARCHAR(" & Math.Max(f.Width, 1) & ")"
                Case TGIS_FieldType.Boolean : Return "BIT"
                Case TGIS_FieldType.Date : Return "DATETIME"
                Case TGIS_FieldType.Number : Return If(f.Decimals = 0, "INTEGER", "DOUBLE")
                Case Else : Return "DOUBLE"
            End Select
        End Function

        ''' <summary>The parts as text: "x y,x y;x y,..." (parts split by ';').</summary>
        Private Shared Function GeometriaTexto(s As TGIS_Shape) As Byte()
            ' In this stub the GEOMETRY blob holds UTF-8 text of the coordinates, unlike TatukGIS,
            ' which stores a binary shape there, so tables written by one cannot be read by the
            ' other.
            Return Encoding.UTF8.GetBytes(String.Join(";", s.Partes.Select(Function(p) String.Join(",", p.Select(Function(q) q.X.ToString("R", CultureInfo.InvariantCulture) & " " & q.Y.ToString("R", CultureInfo.InvariantCulture))))))
        End Function

        Private Shared Sub TextoGeometria(s As TGIS_Shape, valor As Object)
            Dim Texto = If(TypeOf valor Is Byte(), Encoding.UTF8.GetString(CType(valor, Byte())), Convert.ToString(valor))
            If Texto = "" Then Exit Sub
            For Each Parte In Texto.Split(";"c)
                s.Partes.Add(Parte.Split(","c).Where(Function(q) q.Trim() <> "").Select(Function(q)
                                                                                         Dim XY = q.Trim().Split(" "c)
                                                                                         Return New TGIS_Point(Double.Parse(XY(0), CultureInfo.InvariantCulture), Double.Parse(XY(1), CultureInfo.InvariantCulture))
                                                                                     End Function).ToList())
            Next
        End Sub

        ''' <summary>Reads fields and shapes from &lt;LAYER&gt;_FEA and &lt;LAYER&gt;_GEO; a missing table leaves the layer empty and new.</summary>
        Protected Overrides Sub Le()
            Esvazia()
            mCamposNovos.Clear()
            Dim T = Table
            Using Cnx = Conecta()
                mNova = Not Existe(Cnx, T & "_FEA")
                If mNova Then Exit Sub
                Using Cmd = Comando(Cnx, "PRAGMA table_info([" & T & "_FEA])"), R = Cmd.ExecuteReader()
                    While R.Read()
                        Dim Decl = Convert.ToString(R("type"))
                        Dim Larg = Regex.Match(Decl, "\((\d+)")
                        AddFieldLido(CStr(R("name")), TipoDoCampo(Decl), If(Larg.Success, CInt(Larg.Groups(1).Value), 0), 0)
                    End While
                End Using
                Dim TipoCamada = TGIS_ShapeType.Unknown
                If Existe(Cnx, "ttkGISLayerSQL") Then
                    Using Cmd = Comando(Cnx, "SELECT SHAPETYPE FROM ttkGISLayerSQL WHERE NAME = @p0 COLLATE NOCASE", T)
                        Dim V = Cmd.ExecuteScalar()
                        If V IsNot Nothing AndAlso Not TypeOf V Is DBNull Then TipoCamada = CType(Convert.ToInt32(V), TGIS_ShapeType)
                    End Using
                End If
                Dim Geos As New Dictionary(Of Integer, Tuple(Of TGIS_ShapeType, Object))
                If Existe(Cnx, T & "_GEO") Then
                    Using Cmd = Comando(Cnx, "SELECT UID, SHAPETYPE, GEOMETRY FROM [" & T & "_GEO]"), R = Cmd.ExecuteReader()
                        While R.Read()
                            Geos(Convert.ToInt32(R.GetValue(0))) = Tuple.Create(If(R.IsDBNull(1), TipoCamada, CType(Convert.ToInt32(R.GetValue(1)), TGIS_ShapeType)), R.GetValue(2))
                        End While
                    End Using
                End If
                Using Cmd = Comando(Cnx, "SELECT * FROM [" & T & "_FEA]"), R = Cmd.ExecuteReader()
                    While R.Read()
                        Dim Uid = Convert.ToInt32(R("UID"))
                        Dim Geo As Tuple(Of TGIS_ShapeType, Object) = Nothing
                        Geos.TryGetValue(Uid, Geo)
                        Geos.Remove(Uid)
                        Dim S = TGIS_Shape.Cria(If(Geo Is Nothing, TipoCamada, Geo.Item1))
                        S.Uid = Uid
                        If Geo IsNot Nothing Then TextoGeometria(S, Geo.Item2)
                        For I = 0 To R.FieldCount - 1
                            Dim Campo = Me.Campo(R.GetName(I))
                            If Campo Is Nothing Then Continue For
                            Try
                                S.Valores(Campo.NewName) = TGIS_FieldInfo.Converte(R.GetValue(I), Campo)
                            Catch
                                S.Valores(Campo.NewName) = Nothing
                            End Try
                        Next
                        InsereLido(S)
                    End While
                End Using
                For Each Par In Geos
                    Dim S = TGIS_Shape.Cria(Par.Value.Item1)
                    S.Uid = Par.Key
                    TextoGeometria(S, Par.Value.Item2)
                    InsereLido(S)
                Next
            End Using
        End Sub

        ''' <summary>The UID column is the shape's uid: never written as a field.</summary>
        Private Shared Function EhUid(nome As String) As Boolean
            Return nome.Equals("UID", StringComparison.OrdinalIgnoreCase)
        End Function

        Protected Overrides Sub CampoNovo(index As Integer)
            mCamposNovos.Add(FieldInfo(index))
        End Sub

        ''' <summary>
        ''' Writes the shapes added, changed (only the fields set) or deleted since the last read or
        ''' save; creates the tables and the ttkGISLayerSQL row when the layer is new.
        ''' </summary>
        Public Overrides Sub SaveAll()
            Abre()
            Dim T = Table
            Using Cnx = Conecta(), Tr = Cnx.BeginTransaction()
                If mNova Then
                    Dim Colunas = String.Concat(Enumerable.Range(0, Fields.Count).Select(Function(i) FieldInfo(i)).Where(Function(f) Not f.Deleted AndAlso Not EhUid(f.NewName)).Select(Function(f) ", [" & f.NewName & "] " & TipoSql(f)))
                    Executa(Cnx, "CREATE TABLE [" & T & "_FEA] (UID INTEGER NOT NULL PRIMARY KEY" & Colunas & ")")
                    Executa(Cnx, "CREATE TABLE IF NOT EXISTS [" & T & "_GEO] (UID INTEGER NOT NULL PRIMARY KEY, XMIN DOUBLE NOT NULL, XMAX DOUBLE NOT NULL, YMIN DOUBLE NOT NULL, YMAX DOUBLE NOT NULL, SHAPETYPE SMALLINT, GEOMETRY BLOB)")
                    Executa(Cnx, "CREATE TABLE IF NOT EXISTS ttkGISLayerSQL (NAME VARCHAR(64) COLLATE NOCASE NOT NULL, XMIN DOUBLE, XMAX DOUBLE, YMIN DOUBLE, YMAX DOUBLE, SHAPETYPE SMALLINT)")
                    Dim E = Extent
                    If E.Vazio Then E = New TGIS_Extent(0, 0, 0, 0)
                    Dim Tipo = If(Formas.Count > 0, Formas(0).ShapeType, TGIS_ShapeType.Unknown)
                    Executa(Cnx, "DELETE FROM ttkGISLayerSQL WHERE NAME = @p0", T)
                    Executa(Cnx, "INSERT INTO ttkGISLayerSQL (NAME, XMIN, XMAX, YMIN, YMAX, SHAPETYPE) VALUES (@p0, @p1, @p2, @p3, @p4, @p5)", T, E.XMin, E.XMax, E.YMin, E.YMax, CInt(Tipo))
                Else
                    For Each F In mCamposNovos
                        Executa(Cnx, "ALTER TABLE [" & T & "_FEA] ADD COLUMN [" & F.NewName & "] " & TipoSql(F))
                    Next
                End If
                For Each Uid In Apagados
                    Executa(Cnx, "DELETE FROM [" & T & "_FEA] WHERE UID = @p0", Uid)
                    Executa(Cnx, "DELETE FROM [" & T & "_GEO] WHERE UID = @p0", Uid)
                Next
                For Each S In Mudados
                    If Novos.Contains(S.Uid) Then
                        Dim Nomes = S.Valores.Where(Function(v) v.Value IsNot Nothing AndAlso Campo(v.Key) IsNot Nothing AndAlso Not EhUid(v.Key)).Select(Function(v) v.Key).ToList()
                        Dim Sql = "INSERT INTO [" & T & "_FEA] (UID" & String.Concat(Nomes.Select(Function(n) ", [" & n & "]")) & ") VALUES (@p0" & String.Concat(Nomes.Select(Function(n, i) ", @p" & (i + 1))) & ")"
                        Executa(Cnx, Sql, {CObj(S.Uid)}.Concat(Nomes.Select(Function(n) S.Valores(n))).ToArray())
                    ElseIf S.CamposMudados.Any(Function(n) Not EhUid(n)) Then
                        Dim Nomes = S.CamposMudados.Where(Function(n) Not EhUid(n)).Select(Function(n) Campo(n).NewName).ToList()
                        Dim Sql = "UPDATE [" & T & "_FEA] SET " & String.Join(", ", Nomes.Select(Function(n, i) "[" & n & "] = @p" & (i + 1))) & " WHERE UID = @p0"
                        Executa(Cnx, Sql, {CObj(S.Uid)}.Concat(Nomes.Select(Function(n) S.GetField(n))).ToArray())
                    End If
                    If Novos.Contains(S.Uid) OrElse S.GeometriaMudou Then
                        Dim E = S.Extent
                        If E.Vazio Then E = New TGIS_Extent(0, 0, 0, 0)
                        Executa(Cnx, "INSERT OR REPLACE INTO [" & T & "_GEO] (UID, XMIN, XMAX, YMIN, YMAX, SHAPETYPE, GEOMETRY) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6)",
                                S.Uid, E.XMin, E.XMax, E.YMin, E.YMax, CInt(S.ShapeType), GeometriaTexto(S))
                    End If
                Next
                Tr.Commit()
            End Using
            ' A new table's UID column becomes the first field, as when the layer is read.
            If mNova AndAlso Campo("UID") Is Nothing Then Fields.Lista.Insert(0, New TGIS_FieldInfo With {.NewName = "UID", .FieldType = TGIS_FieldType.Number})
            For Each S In Formas
                S.Valores("UID") = CLng(S.Uid)
            Next
            mNova = False
            mCamposNovos.Clear()
            LimpaMudancas()
        End Sub

        ''' <summary>Drops the changes not saved by reading the layer again.</summary>
        Public Overrides Sub RevertAll()
            Aberto = False
            Abre()
        End Sub
    End Class

End Namespace
