Imports System.IO
Imports System.Data.OleDb
Imports TatukGIS.NDK
Imports SyteRel.Comum

Partial Public Class frmPrincipal
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

#Region " Projeto "

    ''' <summary>
    ''' Closes the open project: every layer leaves the map, and the minimap keeps only its
    ''' rectangle, so no layer holds the work database any more. The area, the drawing state and
    ''' the project menus and buttons go back to "no project".
    ''' </summary>
    Private Sub fncFechaAcqua()
        Dim i As Integer
        If GIS.Editor.InEdit Then GIS.Editor.EndEdit()
        For i = GIS.Items.Count - 1 To 0 Step -1
            GIS.Delete(CType(GIS.Items.Items(i), TGIS_LayerAbstract).Name)
        Next
        For i = GisM.Items.Count - 1 To 0 Step -1
            Dim Nome As String = CType(GisM.Items.Items(i), TGIS_LayerAbstract).Name
            If Nome <> MINIMAP_R_NAME AndAlso Nome <> MINIMAP_O_NAME Then GisM.Delete(Nome)
        Next
        NomeArea = ""
        LayArea = Nothing
        ShpArea = Nothing
        PrecisaGravarArea = False
        TracandoLink = False
        FlagDesenha = Flag.NaoDesenha
        ' The reverse of Acq_IniciaRede.
        For i = 11 To 16
            TBar.Buttons(i).Pushed = False
        Next
        For i = 19 To 26
            TBar.Buttons(i).Enabled = False
        Next
        MenuAcquaDefGer.Enabled = False
        MenuAcquaDados.Enabled = False
        MenuAcquaSalva.Enabled = False
        MenuAcquaSalvaComo.Enabled = False
        MenuAcquaFecha.Enabled = False
        MenuAcquaCalc.Enabled = False
        MenuAcquaResul.Enabled = False
        MenuAcquaResum.Enabled = False
        GIS.Update()
        GisM.Update()
    End Sub

    ''' <summary>
    ''' Opens the layers the project keeps besides the network: each table registered in Nome_Layer,
    ''' except the limit areas and the user groups, which have their own "Lê do Banco" items.
    ''' </summary>
    Private Sub GIS_AbreArqTTKGP()
        Dim Tabelas As New List(Of String)
        Dim Cnx As New OleDbConnection(CnxString)
        Cnx.Open()
        Dim Rd As OleDbDataReader = New OleDbCommand("SELECT Nome_Table FROM Nome_Layer", Cnx).ExecuteReader
        While Rd.Read
            Tabelas.Add(Rd.GetString(0))
        End While
        Rd.Close()
        Cnx.Close()
        For Each Tabela As String In Tabelas
            If Not Tabela.StartsWith(PrefixArea) AndAlso Not Tabela.StartsWith(PrefixGrpUsu) Then
                LeDoBancoTTKLS(Tabela, True, GIS, False)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Saves the open project into NomeBcoAcqua: the edits of every layer, Tk_G into the row of
    ''' Tk_Gerais (the columns LeGeraisDoWorkBco reads), then a copy of the work database. The four
    ''' network layers leave both maps first, releasing the file; fncSalvaProjeto adds them again.
    ''' </summary>
    Friend Sub SalvaProjeto(ByVal GisV As TGIS_ViewerWnd, ByVal GisMini As TGIS_ViewerWnd)
        ' A link still being traced is dropped first, as "Encerra traçado" drops it.
        If TracandoLink Then CtxMenuCancela.PerformClick()
        GisV.SaveAll()

        Dim Cnx As New OleDbConnection(CnxString)
        Cnx.Open()
        Dim Cmd As New OleDbCommand("UPDATE Tk_Gerais SET " & _
            "Versao = ?, ComLabel = ?, IconSize = ?, LastNumPto = ?, TemResulAloca = ?, " & _
            "TemResulQual = ?, Qual_CalcColi = ?, Qual_CalcFosf = ?, Qual_CalcDBO = ?, " & _
            "Qual_CalcOD = ?, Qual_CalcTDS = ?, Qual_CalcAlgas = ?, Qual_CalcNitro = ?, " & _
            "Qual_ConcColi = ?, Qual_ConcFosf = ?, Qual_ConcDBO = ?, Qual_ConcOD = ?, " & _
            "Qual_ConcTDS = ?, Qual_ConcAlgas = ?, Qual_ConcNitro = ?, Qual_ConcAmonia = ?, " & _
            "Qual_ConcNitri = ?, Qual_ConcNitra = ?, Qual_ConcTemp = ?, Qual_CalcVeloc = ?, " & _
            "DE_AutoPopSize = ?, DE_MaxGen = ?, DE_CR = ?, DE_F = ?, DE_PopSize = ?, " & _
            "DE_Strategy = ?, FlagUsaOFK = ?, DE_RestricoesLinks = ?", Cnx)
        With Cmd.Parameters
            .AddWithValue("@Versao", Tk_G.Versao)
            .AddWithValue("@ComLabel", Tk_G.ComLabel)
            .AddWithValue("@IconSize", Tk_G.IconSize)
            .AddWithValue("@LastNumPto", Tk_G.LastNumPto)
            .AddWithValue("@TemResulAloca", Tk_G.TemResulAloca)
            .AddWithValue("@TemResulQual", Tk_G.TemResulQual)
            .AddWithValue("@Qual_CalcColi", Tk_G.Qual_CalcColi)
            .AddWithValue("@Qual_CalcFosf", Tk_G.Qual_CalcFosf)
            .AddWithValue("@Qual_CalcDBO", Tk_G.Qual_CalcDBO)
            .AddWithValue("@Qual_CalcOD", Tk_G.Qual_CalcOD)
            .AddWithValue("@Qual_CalcTDS", Tk_G.Qual_CalcTDS)
            .AddWithValue("@Qual_CalcAlgas", Tk_G.Qual_CalcAlgas)
            .AddWithValue("@Qual_CalcNitro", Tk_G.Qual_CalcNitro)
            .AddWithValue("@Qual_ConcColi", Tk_G.Qual_ConcColi)
            .AddWithValue("@Qual_ConcFosf", Tk_G.Qual_ConcFosf)
            .AddWithValue("@Qual_ConcDBO", Tk_G.Qual_ConcDBO)
            .AddWithValue("@Qual_ConcOD", Tk_G.Qual_ConcOD)
            .AddWithValue("@Qual_ConcTDS", Tk_G.Qual_ConcTDS)
            .AddWithValue("@Qual_ConcAlgas", Tk_G.Qual_ConcAlgas)
            .AddWithValue("@Qual_ConcNitro", Tk_G.Qual_ConcNitro)
            .AddWithValue("@Qual_ConcAmonia", Tk_G.Qual_ConcAmonia)
            .AddWithValue("@Qual_ConcNitri", Tk_G.Qual_ConcNitri)
            .AddWithValue("@Qual_ConcNitra", Tk_G.Qual_ConcNitra)
            .AddWithValue("@Qual_ConcTemp", Tk_G.Qual_ConcTemp)
            .AddWithValue("@Qual_CalcVeloc", Tk_G.Qual_CalcVeloc)
            .AddWithValue("@DE_AutoPopSize", Tk_G.DE_AutoPopSize)
            .AddWithValue("@DE_MaxGen", Tk_G.DE_MaxGen)
            .AddWithValue("@DE_CR", Tk_G.DE_CR)
            .AddWithValue("@DE_F", Tk_G.DE_F)
            .AddWithValue("@DE_PopSize", Tk_G.DE_PopSize)
            .AddWithValue("@DE_Strategy", Tk_G.DE_Strategy)
            .AddWithValue("@FlagUsaOFK", Tk_G.FlagUsaOFK)
            .AddWithValue("@DE_RestricoesLinks", Tk_G.DE_RestricoesLinks)
        End With
        Cmd.ExecuteNonQuery()
        Cmd.Dispose()
        Cnx.Close()

        For i As Integer = 1 To 4
            GisV.Delete(NomeLayer(i))
            If GisMini.Get(NomeLayer(i)) IsNot Nothing Then GisMini.Delete(NomeLayer(i))
        Next
        File.Copy(WorkBco, NomeBcoAcqua, True)
        flagPrecisaSalvar = False
    End Sub

    ''' <summary>
    ''' Brings the work copy of an opened project up to the empty template (PathBancos): tables it
    ''' lacks are created with the template's rows, columns it lacks are added with the template's
    ''' defaults, and Tk_Gerais.Versao becomes VersaoBcoSyteRel. Returns True when the copy was
    ''' changed; False with FlagSemErro True when it was already current; False with FlagSemErro
    ''' False when it is not a project database that can be read.
    ''' </summary>
    Friend Function AtualizaVersaoBcoAcquaNet(ByRef FlagSemErro As Boolean) As Boolean
        Dim Cnx As New OleDbConnection(CnxString)
        Dim Modelo As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data source=" & PathBancos & BcoVazio)
        Dim Rd As OleDbDataReader
        Dim Versao As Single = 0
        Dim TemLinha As Boolean
        FlagSemErro = True
        Try
            Cnx.Open()
            Rd = New OleDbCommand("SELECT * FROM Tk_Gerais", Cnx).ExecuteReader
            TemLinha = Rd.Read
            For i As Integer = 0 To Rd.FieldCount - 1
                If TemLinha AndAlso Rd.GetName(i) = "Versao" Then Versao = CSng(Rd.GetValue(i))
            Next
            Rd.Close()
        Catch ex As Exception
            Cnx.Close()
            FlagSemErro = False
            MessageBox.Show("O arquivo não é um projeto do SyteRel que possa ser lido." & Environment.NewLine & ex.Message, _
                            "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End Try
        If Versao >= VersaoBcoSyteRel Then
            Cnx.Close()
            Return False
        End If

        Try
            Modelo.Open()
            For Each Tabela As DataRow In Modelo.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"}).Rows
                Dim Nome As String = CStr(Tabela("TABLE_NAME"))
                Dim Restricao() As Object = New Object() {Nothing, Nothing, Nome, Nothing}
                Dim ColModelo As DataTable = Modelo.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, Restricao)
                Dim ColProjeto As DataTable = Cnx.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, Restricao)
                If ColProjeto.Rows.Count = 0 Then
                    ' Missing table: the template's columns and rows.
                    Dim Defs As String = ""
                    For Each Col As DataRow In ColModelo.Rows
                        If Defs <> "" Then Defs &= ", "
                        Defs &= "[" & CStr(Col("COLUMN_NAME")) & "] " & DefColunaJet(Col)
                    Next
                    Call New OleDbCommand("CREATE TABLE [" & Nome & "] (" & Defs & ")", Cnx).ExecuteNonQuery()
                    Rd = New OleDbCommand("SELECT * FROM [" & Nome & "]", Modelo).ExecuteReader
                    Dim Colunas As String = "", Marcas As String = ""
                    For i As Integer = 0 To Rd.FieldCount - 1
                        If i > 0 Then Colunas &= ", " : Marcas &= ", "
                        Colunas &= "[" & Rd.GetName(i) & "]"
                        Marcas &= "?"
                    Next
                    While Rd.Read
                        Dim Ins As New OleDbCommand("INSERT INTO [" & Nome & "] (" & Colunas & ") VALUES (" & Marcas & ")", Cnx)
                        For i As Integer = 0 To Rd.FieldCount - 1
                            Ins.Parameters.AddWithValue("@" & i, Rd.GetValue(i))
                        Next
                        Ins.ExecuteNonQuery()
                    End While
                    Rd.Close()
                Else
                    ' Missing columns: the template's type and default, which the rows already there take too.
                    For Each Col As DataRow In ColModelo.Rows
                        Dim Coluna As String = CStr(Col("COLUMN_NAME"))
                        If ColProjeto.Select("COLUMN_NAME = '" & Coluna & "'").Length = 0 Then
                            Call New OleDbCommand("ALTER TABLE [" & Nome & "] ADD COLUMN [" & Coluna & "] " & DefColunaJet(Col), Cnx).ExecuteNonQuery()
                            If CBool(Col("COLUMN_HASDEFAULT")) Then
                                Call New OleDbCommand("UPDATE [" & Nome & "] SET [" & Coluna & "] = " & CStr(Col("COLUMN_DEFAULT")), Cnx).ExecuteNonQuery()
                            End If
                        End If
                    Next
                End If
            Next
            Dim Cmd As New OleDbCommand("UPDATE Tk_Gerais SET Versao = ?", Cnx)
            If Not TemLinha Then Cmd.CommandText = "INSERT INTO Tk_Gerais (Versao) VALUES (?)"
            Cmd.Parameters.AddWithValue("@Versao", VersaoBcoSyteRel)
            Cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            FlagSemErro = False
            MessageBox.Show("Erro na Rotina AtualizaVersaoBcoAcquaNet." & Environment.NewLine & ex.Message, _
                            "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Finally
            Modelo.Close()
            Cnx.Close()
        End Try
    End Function

    ''' <summary>
    ''' A column of the Columns schema rowset in Jet DDL: its type and, when it has one, its default.
    ''' </summary>
    Private Shared Function DefColunaJet(ByVal Col As DataRow) As String
        Dim Def As String
        Select Case CInt(Col("DATA_TYPE"))
            Case OleDbType.Boolean : Def = "BIT"
            Case OleDbType.UnsignedTinyInt : Def = "TINYINT"
            Case OleDbType.SmallInt : Def = "SMALLINT"
            Case OleDbType.Integer : Def = "INT"
            Case OleDbType.Single : Def = "REAL"
            Case OleDbType.Double : Def = "DOUBLE"
            Case OleDbType.Binary : Def = "IMAGE"
            Case Else
                If CLng(Col("CHARACTER_MAXIMUM_LENGTH")) > 0 Then
                    Def = "VARCHAR(" & CStr(Col("CHARACTER_MAXIMUM_LENGTH")) & ")"
                Else
                    Def = "LONGTEXT"
                End If
        End Select
        If CBool(Col("COLUMN_HASDEFAULT")) Then Def &= " DEFAULT " & CStr(Col("COLUMN_DEFAULT"))
        Return Def
    End Function

#End Region

#Region " Rede e mapa "

    ''' <summary>
    ''' Deletes from the link layer every link that starts or ends at the node NumPonto.
    ''' </summary>
    Private Sub ApagaLinks(ByVal NumPonto As Integer)
        Dim Lay As TGIS_LayerVector = CType(GIS.Get(NomeLayer(4)), TGIS_LayerVector)
        Dim Uids As New List(Of Integer)
        Dim Cnx As New OleDbConnection(CnxString)
        Cnx.Open()
        Dim Cmd As New OleDbCommand("SELECT UID FROM Tk_Link_FEA WHERE NoIni = @No OR NoFim = @No", Cnx)
        Cmd.Parameters.AddWithValue("@No", NumPonto)
        Dim Rd As OleDbDataReader = Cmd.ExecuteReader
        While Rd.Read
            Uids.Add(CInt(Rd.GetValue(0)))
        End While
        Rd.Close()
        Cnx.Close()
        For Each Uid As Integer In Uids
            Lay.Delete(Uid)
        Next
        Lay.SaveAll()
    End Sub

    ''' <summary>
    ''' The point (x, y) of the minimap becomes the centre of the main map, kept inside the map's
    ''' extent as the rectangle is (MiniRecalc); the zoom stays. Acts only while the minimap is
    ''' being dragged or Control is held.
    ''' </summary>
    Private Sub _MouseUp(ByVal x As Integer, ByVal y As Integer)
        If (Not fMiniMove AndAlso ModifierKeys <> Keys.Control) OrElse GIS.IsEmpty Then Exit Sub
        fMiniMove = False
        ' A map with nothing on it yet has no extent to keep the view in (as CheckExtent tests it).
        If TGIS_Utils.GisIsSameExtent(TGIS_Utils.GisNoWorld, GIS.Extent) Then MiniMapRefresh(GIS, GisM) : Exit Sub
        Dim Pt As TGIS_Point = MiniRecalc(GisM.ScreenToMap(TGIS_Utils.Point(x, y)), GIS.Extent)
        Dim Ext As TGIS_Extent = GIS.VisibleExtent
        Dim Dx As Double = (Ext.XMax - Ext.XMin) / 2, Dy As Double = (Ext.YMax - Ext.YMin) / 2
        GIS.VisibleExtent = TGIS_Utils.GisExtent(Pt.X - Dx, Pt.Y - Dy, Pt.X + Dx, Pt.Y + Dy)
        MiniMapRefresh(GIS, GisM)
    End Sub

    ''' <summary>
    ''' A choice in the menu of overlapping layers (LocateSeletivo): the item is checked, and
    ''' LocateSeletivo reads the checked item back.
    ''' </summary>
    Private Sub CtxMenuLayers_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        CType(sender, MenuItem).Checked = True
    End Sub

    ''' <summary>
    ''' Stores the shapes selected on the active layers as a new layer of the database, as
    ''' "Cria Layer com Selecionados" does. Tipo is GravaFeicao's QuemCria: 0 a layer named by the
    ''' user here, 1 a user group (GravaFeicao asks its name; NomeGrpUsu receives it). Returns True
    ''' when the layer was stored.
    ''' </summary>
    Public Function CriaLayerComSelecionados(ByVal Tipo As Integer) As Boolean
        Dim LayVecto As New TGIS_LayerVector
        Dim Lay As TGIS_LayerVector
        Dim Shp As TGIS_Shape
        Dim NomeTab As String = ""
        Dim TipoShape As Integer = -999
        Dim Gravou As Boolean
        Me.Cursor = Cursors.WaitCursor
        Try
            If Tipo = 0 Then
                LayVecto.Name = PelsaVex.Uteis.InputBox.Show("Forneça um nome para este novo layer.", "Nome do layer", "").Text
            Else
                LayVecto.Name = PrefixGrpUsu
            End If
            For i As Integer = 0 To GIS.Items.Count - 1
                Lay = TryCast(GIS.Items.Items(i), TGIS_LayerVector)
                If Lay IsNot Nothing AndAlso Lay.Active Then
                    Shp = Lay.FindFirst(GIS.Extent, "", Nothing, "", True)
                    Do Until Shp Is Nothing
                        If Shp.IsSelected Then
                            If TipoShape = -999 Then TipoShape = Shp.ShapeType
                            If TipoShape <> Shp.ShapeType Then
                                MessageBox.Show("Apenas elementos de um mesmo tipo (Ponto, Linha ou Polígono) podem ser agrupados em um layer.", _
                                                "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                Return False
                            End If
                            LayVecto.AddShape(Shp, True)
                        End If
                        Shp = Lay.FindNext
                    Loop
                End If
            Next
            If TipoShape = -999 Then
                MessageBox.Show("Selecione ao menos um elemento para criar um novo layer.", _
                                "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
            GIS.Add(LayVecto)
            ' On success the stored layer replaces the temporary one on the map.
            Gravou = GravaFeicao(GIS, LayVecto, NomeTab, Tipo, "", False)
            If Not Gravou Then GIS.Delete(LayVecto.Name)
            If Gravou AndAlso Tipo = 1 Then NomeGrpUsu = NomeTab
            DeSelect()
            Return Gravou
        Catch ex As Exception
            MessageBox.Show("Erro na Rotina CriaLayerComSelecionados." & Environment.NewLine & ex.Message, _
                            "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Finally
            GIS.Update()
            Me.Cursor = Cursors.Default
        End Try
    End Function

#End Region

End Class
