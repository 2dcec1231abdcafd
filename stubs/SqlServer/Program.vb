' Stand-in for Microsoft SQL Server, the database server that PelsaVex.Uteis.BancoSQL reaches through
' System.Data.SqlClient: a TDS 7.4 listener on a loopback port (pre-login without encryption, login,
' SQL batches, sp_executesql RPCs, result sets, row counts and errors) that runs the received SQL,
' untranslated, on an SQLite database file through Mono.Data.Sqlite.
' Uso: mono SqlServerStandIn.exe <porta> <arquivo SQLite>
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports Mono.Data.Sqlite

Module Program

    Private ArquivoBanco As String
    ' colação Latin1_General_CI_AS enviada ao cliente (LCID 1033 + flags + sort id)
    Private ReadOnly Colacao As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    Sub Main(ByVal args As String())
        ArquivoBanco = args(1)
        Dim escuta As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        escuta.Start()
        Console.WriteLine("pronto")
        Do
            Dim cli = escuta.AcceptTcpClient()
            Dim t As New Thread(Sub() Sessao(cli))
            t.IsBackground = True
            t.Start()
        Loop
    End Sub

    ''' Atende uma conexão: lê mensagens TDS e responde a cada uma.
    Private Sub Sessao(ByVal cliente As TcpClient)
        Using cli As TcpClient = cliente, con As New SqliteConnection("Data Source=" & ArquivoBanco & ";Default Timeout=30")
            con.Open()
            Dim s = cli.GetStream()
            Try
                Do
                    Dim tipo As Byte
                    Dim msg = LeMensagem(s, tipo)
                    If msg Is Nothing Then Exit Do
                    Dim resp As New MemoryStream
                    Dim w As New BinaryWriter(resp)
                    Select Case tipo
                        Case &H12 : PreLogin(w)
                        Case &H10 : Login(w)
                        Case &H1 ' SQL batch: ALL_HEADERS + texto
                            Dim ini = BitConverter.ToInt32(msg, 0)
                            Executa(w, con, Encoding.Unicode.GetString(msg, ini, msg.Length - ini), Nothing, False)
                        Case &H3 : Rpc(w, con, msg)
                        Case &H6 : Done(w, &HFD, &H20, 0, 0) ' attention
                        ' Transaction manager requests (type 14), which SqlClient sends for
                        ' BeginTransaction, end up here and get an error, whereas SQL Server
                        ' carries them out.
                        Case Else
                            Erro(w, "Tipo de mensagem TDS não suportado: " & tipo)
                            Done(w, &HFD, 2, 0, 0)
                    End Select
                    Envia(s, resp.ToArray())
                Loop
            Catch ex As IOException ' o cliente caiu
            End Try
        End Using
    End Sub

    ''' Lê os pacotes de uma mensagem até o fim de mensagem; Nothing se a conexão fechou.
    Private Function LeMensagem(ByVal s As Stream, ByRef tipo As Byte) As Byte()
        Dim msg As New MemoryStream
        Do
            Dim cab = LeBytes(s, 8)
            If cab Is Nothing Then Return Nothing
            tipo = cab(0)
            Dim dados = LeBytes(s, (CInt(cab(2)) << 8 Or cab(3)) - 8)
            If dados Is Nothing Then Return Nothing
            msg.Write(dados, 0, dados.Length)
            If (cab(1) And 1) <> 0 Then Return msg.ToArray()
        Loop
    End Function

    Private Function LeBytes(ByVal s As Stream, ByVal n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Dim lidos = 0
        While lidos < n
            Dim k = s.Read(b, lidos, n - lidos)
            If k <= 0 Then Return Nothing
            lidos += k
        End While
        Return b
    End Function

    ''' Envia a resposta em pacotes do tipo resultado tabular (4).
    Private Sub Envia(ByVal s As Stream, ByVal dados As Byte())
        Const Max = 4088
        Dim pos = 0, num = 1
        Do
            Dim n = Math.Min(Max, dados.Length - pos)
            Dim fim = pos + n >= dados.Length
            Dim cab As Byte() = {4, CByte(If(fim, 1, 0)), CByte((n + 8) >> 8), CByte((n + 8) And &HFF), 0, 0, CByte(num And &HFF), 0}
            s.Write(cab, 0, 8)
            s.Write(dados, pos, n)
            pos += n : num += 1
            If fim Then Exit Do
        Loop
    End Sub

    ''' Resposta ao pre-login: versão 11.0, criptografia não suportada, instância aceita, sem MARS.
    Private Sub PreLogin(ByVal w As BinaryWriter)
        Dim opcoes As Byte() = {0, 1, 2, 4}
        Dim dados As Byte()() = {New Byte() {11, 0, 0, 0, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {0}}
        Dim pos = opcoes.Length * 5 + 1
        For i = 0 To opcoes.Length - 1
            w.Write(opcoes(i))
            w.Write(New Byte() {CByte(pos >> 8), CByte(pos And &HFF), 0, CByte(dados(i).Length)})
            pos += dados(i).Length
        Next
        w.Write(CByte(&HFF))
        For Each d In dados : w.Write(d) : Next
    End Sub

    ''' Aceita qualquer login: banco e colação atuais, LOGINACK TDS 7.4 e DONE.
    Private Sub Login(ByVal w As BinaryWriter)
        ' The database change always names master, whatever database the login asked for, while
        ' SQL Server switches to the requested database and reports that one.
        w.Write(CByte(&HE3)) : w.Write(CUShort(3 + 12)) : w.Write(CByte(1)) : BVarChar(w, "master") : BVarChar(w, "")
        w.Write(CByte(&HE3)) : w.Write(CUShort(8)) : w.Write(CByte(7)) : w.Write(CByte(5)) : w.Write(Colacao) : w.Write(CByte(0))
        Const Nome = "SqlServerStandIn"
        w.Write(CByte(&HAD)) : w.Write(CUShort(1 + 4 + 1 + Nome.Length * 2 + 4)) : w.Write(CByte(1))
        w.Write(New Byte() {&H74, 0, 0, 4}) : BVarChar(w, Nome) : w.Write(New Byte() {11, 0, 0, 0})
        Done(w, &HFD, 0, 0, 0)
    End Sub

    ''' Chamada RPC: só sp_executesql (id 10), o texto vem no 1º parâmetro e os valores a partir do 3º.
    Private Sub Rpc(ByVal w As BinaryWriter, ByVal con As SqliteConnection, ByVal msg As Byte())
        Dim r As New BinaryReader(New MemoryStream(msg))
        r.ReadBytes(r.ReadInt32() - 4) ' ALL_HEADERS
        Dim n = r.ReadUInt16()
        Dim proc = If(n = &HFFFF, "#" & r.ReadUInt16(), Encoding.Unicode.GetString(r.ReadBytes(n * 2)))
        r.ReadUInt16() ' opções
        Dim sql As String = Nothing
        Dim pars As New List(Of KeyValuePair(Of String, Object))
        Try
            If proc <> "#10" AndAlso proc.ToLower <> "sp_executesql" Then Throw New NotSupportedException("Procedimento não suportado: " & proc)
            Dim i = 0
            While r.BaseStream.Position < msg.Length
                Dim nome = Encoding.Unicode.GetString(r.ReadBytes(r.ReadByte() * 2))
                r.ReadByte() ' status
                Dim v = LeValor(r)
                If i = 0 Then sql = CStr(v) Else If i > 1 Then pars.Add(New KeyValuePair(Of String, Object)(nome, v))
                i += 1
            End While
        Catch ex As Exception
            Erro(w, ex.Message)
            Done(w, &HFE, 2, 0, 0)
            Return
        End Try
        Executa(w, con, sql, pars, True)
    End Sub

    ''' Lê TYPE_INFO e valor de um parâmetro RPC.
    Private Function LeValor(ByVal r As BinaryReader) As Object
        Dim tipo = r.ReadByte()
        Select Case tipo
            Case &H26, &H68, &H6D, &H6F, &H24 ' INTN, BITN, FLTN, DATETIMN, GUID
                r.ReadByte()
                Dim n = r.ReadByte()
                If n = 0 Then Return DBNull.Value
                Dim b = r.ReadBytes(n)
                Select Case tipo
                    Case &H26 : Return If(n = 1, b(0), If(n = 2, BitConverter.ToInt16(b, 0), If(n = 4, BitConverter.ToInt32(b, 0), BitConverter.ToInt64(b, 0))))
                    Case &H68 : Return b(0) <> 0
                    Case &H6D : Return If(n = 4, CDbl(BitConverter.ToSingle(b, 0)), BitConverter.ToDouble(b, 0))
                    Case &H6F : Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(b, 0)).AddTicks(CLng(BitConverter.ToUInt32(b, 4)) * 100000 \ 3)
                    Case Else : Return New Guid(b)
                End Select
            Case &H6A, &H6C ' DECIMALN, NUMERICN
                r.ReadBytes(2)
                Dim escala = r.ReadByte()
                Dim n = r.ReadByte()
                If n = 0 Then Return DBNull.Value
                Dim positivo = r.ReadByte() = 1
                Dim m(15) As Byte
                Array.Copy(r.ReadBytes(n - 1), m, n - 1)
                Return New Decimal(BitConverter.ToInt32(m, 0), BitConverter.ToInt32(m, 4), BitConverter.ToInt32(m, 8), Not positivo, escala)
            Case &HE7, &HEF, &HA5 ' NVARCHAR, NCHAR, BIGVARBINARY
                Dim max = r.ReadUInt16()
                If tipo <> &HA5 Then r.ReadBytes(5)
                Dim b As Byte()
                If max = &HFFFF Then
                    b = LePlp(r)
                Else
                    Dim n = r.ReadUInt16()
                    b = If(n = &HFFFF, Nothing, r.ReadBytes(n))
                End If
                If b Is Nothing Then Return DBNull.Value
                If tipo = &HA5 Then Return b
                Return Encoding.Unicode.GetString(b)
            Case &H63 ' NTEXT
                r.ReadInt32() : r.ReadBytes(5)
                Dim n = r.ReadInt32()
                If n = -1 Then Return DBNull.Value
                Return Encoding.Unicode.GetString(r.ReadBytes(n))
        End Select
        Throw New NotSupportedException("Tipo de parâmetro não suportado: 0x" & Hex(tipo))
    End Function

    Private Function LePlp(ByVal r As BinaryReader) As Byte()
        If r.ReadUInt64() = &HFFFFFFFFFFFFFFFFUL Then Return Nothing
        Dim m As New MemoryStream
        Do
            Dim n = r.ReadInt32()
            If n = 0 Then Return m.ToArray()
            m.Write(r.ReadBytes(n), 0, n)
        Loop
    End Function

    ''' Executa o SQL no SQLite e escreve resultados, contagem de linhas ou erro.
    Private Sub Executa(ByVal w As BinaryWriter, ByVal con As SqliteConnection, ByVal sql As String, _
            ByVal pars As List(Of KeyValuePair(Of String, Object)), ByVal emProc As Boolean)
        Dim tokDone As Byte = If(emProc, &HFF, &HFD)
        Try
            Using cmd As New SqliteCommand(sql, con)
                If pars IsNot Nothing Then
                    For Each p In pars : cmd.Parameters.AddWithValue(p.Key, p.Value) : Next
                End If
                Using rd = cmd.ExecuteReader()
                    Do
                        If rd.FieldCount > 0 Then Resultado(w, rd, tokDone)
                    Loop While rd.NextResult()
                    rd.Close()
                    If rd.RecordsAffected >= 0 Then
                        ' Only one DONE goes out for the whole batch, carrying SQLite's total
                        ' change count, whereas SQL Server sends a DONE after each statement in
                        ' the batch.
                        Done(w, tokDone, &H10, 0, rd.RecordsAffected)
                    Else
                        Done(w, tokDone, 0, 0, 0)
                    End If
                End Using
            End Using
        Catch ex As Exception
            Erro(w, ex.Message)
            Done(w, tokDone, 2, 0, 0)
        End Try
        If emProc Then Done(w, &HFE, 0, 0, 0)
    End Sub

    ''' Escreve COLMETADATA, as linhas e o DONE de um conjunto de resultados.
    ''' Tipos: inteiros -> int/bigint, reais -> float, bit, datetime, binário -> varbinary(max), resto -> nvarchar(max).
    Private Sub Resultado(ByVal w As BinaryWriter, ByVal rd As SqliteDataReader, ByVal tokDone As Byte)
        Dim n = rd.FieldCount
        Dim linhas As New List(Of Object())
        While rd.Read()
            Dim v(n - 1) As Object
            rd.GetValues(v)
            linhas.Add(v)
        End While
        Dim tipos(n - 1) As Char
        w.Write(CByte(&H81)) : w.Write(CUShort(n))
        For c = 0 To n - 1
            ' Column types come from the first non-null value in the column, or from SQLite's
            ' field type when every value is null, not from a declared column type as in SQL
            ' Server; a text column of digits is therefore still sent as nvarchar(max).
            Dim t = rd.GetFieldType(c)
            For Each l In linhas
                If Not IsDBNull(l(c)) Then t = l(c).GetType() : Exit For
            Next
            Select Case Type.GetTypeCode(t)
                Case TypeCode.Boolean : tipos(c) = "B"c
                Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64
                    tipos(c) = "I"c
                    For Each l In linhas
                        ' An integer column is widened to bigint only when some row falls outside
                        ' the int range, so one query's column can be int while the next query's
                        ' is bigint, unlike SQL Server, whose type follows the column definition.
                        If Not IsDBNull(l(c)) AndAlso (CLng(l(c)) > Integer.MaxValue OrElse CLng(l(c)) < Integer.MinValue) Then tipos(c) = "L"c
                    Next
                Case TypeCode.Single, TypeCode.Double, TypeCode.Decimal : tipos(c) = "F"c
                Case TypeCode.DateTime : tipos(c) = "D"c
                Case Else : tipos(c) = If(t Is GetType(Byte()), "X"c, "S"c)
            End Select
            w.Write(0) : w.Write(CUShort(1)) ' tipo de usuário, flags (aceita nulo)
            Select Case tipos(c)
                Case "I"c : w.Write(New Byte() {&H26, 4})
                Case "L"c : w.Write(New Byte() {&H26, 8})
                Case "B"c : w.Write(New Byte() {&H68, 1})
                Case "F"c : w.Write(New Byte() {&H6D, 8})
                Case "D"c : w.Write(New Byte() {&H6F, 8})
                Case "X"c : w.Write(New Byte() {&HA5, &HFF, &HFF})
                Case Else : w.Write(New Byte() {&HE7, &HFF, &HFF}) : w.Write(Colacao)
            End Select
            BVarChar(w, rd.GetName(c))
        Next
        For Each l In linhas
            w.Write(CByte(&HD1))
            For c = 0 To n - 1
                Dim v = l(c)
                Dim nulo = IsDBNull(v)
                Select Case tipos(c)
                    Case "I"c : w.Write(CByte(If(nulo, 0, 4))) : If Not nulo Then w.Write(CInt(v))
                    Case "L"c : w.Write(CByte(If(nulo, 0, 8))) : If Not nulo Then w.Write(CLng(v))
                    Case "B"c : w.Write(CByte(If(nulo, 0, 1))) : If Not nulo Then w.Write(CBool(v))
                    Case "F"c : w.Write(CByte(If(nulo, 0, 8))) : If Not nulo Then w.Write(CDbl(v))
                    Case "D"c
                        w.Write(CByte(If(nulo, 0, 8)))
                        If Not nulo Then
                            Dim d = CDate(v)
                            w.Write(CInt((d.Date - New DateTime(1900, 1, 1)).TotalDays))
                            w.Write(CUInt(Math.Round((d - d.Date).Ticks * 3 / 100000.0)))
                        End If
                    Case Else
                        If nulo Then
                            w.Write(&HFFFFFFFFFFFFFFFFUL)
                        Else
                            Dim b = If(tipos(c) = "X"c, CType(v, Byte()), Encoding.Unicode.GetBytes(Convert.ToString(v)))
                            w.Write(CULng(b.Length))
                            If b.Length > 0 Then w.Write(b.Length) : w.Write(b)
                            w.Write(0)
                        End If
                End Select
            Next
        Next
        Done(w, tokDone, &H11, &HC1, linhas.Count) ' MORE + COUNT, comando SELECT
    End Sub

    Private Sub Done(ByVal w As BinaryWriter, ByVal tok As Byte, ByVal status As Integer, ByVal cmd As Integer, ByVal linhas As Long)
        w.Write(tok) : w.Write(CUShort(status)) : w.Write(CUShort(cmd)) : w.Write(linhas)
    End Sub

    Private Sub Erro(ByVal w As BinaryWriter, ByVal msg As String)
        Const Servidor = "SqlServerStandIn"
        w.Write(CByte(&HAA)) : w.Write(CUShort(4 + 1 + 1 + 2 + msg.Length * 2 + 1 + Servidor.Length * 2 + 1 + 4))
        w.Write(50000) : w.Write(CByte(1)) : w.Write(CByte(16))
        w.Write(CUShort(msg.Length)) : w.Write(Encoding.Unicode.GetBytes(msg))
        BVarChar(w, Servidor) : BVarChar(w, "") : w.Write(1)
    End Sub

    Private Sub BVarChar(ByVal w As BinaryWriter, ByVal s As String)
        w.Write(CByte(s.Length)) : w.Write(Encoding.Unicode.GetBytes(s))
    End Sub

End Module
