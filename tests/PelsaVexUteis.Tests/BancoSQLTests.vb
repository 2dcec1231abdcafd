Imports System.IO
Imports System.Data.SqlClient
Imports PelsaVex.Uteis
Imports Xunit

''' <summary>
''' Starts the SQL Server stand-in (stubs/SqlServer) on a free loopback port over an SQLite file with
''' three rows in Pessoa, and points Vars._StrCon at it.
''' </summary>
Public Class ServidorSqlFixture
    Implements IDisposable

    Private ReadOnly Arq As String = Path.Combine(Path.GetTempPath(), "BancoSQL_" & Guid.NewGuid().ToString("N") & ".db")
    Private ReadOnly Servidor As Process

    Public Sub New()
        ' Ana's padded name, the NULL values in Obs and Caio's NULL Nasc give the trimming and
        ' null handling something to test.
        Dim Sql As String = "CREATE TABLE Pessoa (Id INTEGER PRIMARY KEY, Nome TEXT, Peso REAL, Ativo BIT, Nasc DATETIME, Obs TEXT);" & _
            "INSERT INTO Pessoa VALUES (1, '  Ana  ', 60.5, 1, '1990-01-02 03:04:05', NULL);" & _
            "INSERT INTO Pessoa VALUES (2, 'Bia', 70.25, 0, '1985-06-07 00:00:00', 'x');" & _
            "INSERT INTO Pessoa VALUES (3, 'Caio', 80, 1, NULL, NULL);"
        ' The sqlite3 command-line tool builds the file, and the fixture waits for it to exit
        ' before the server opens the file.
        Using P As Process = Process.Start(New ProcessStartInfo("sqlite3", """" & Arq & """ """ & Sql & """") With {.UseShellExecute = False})
            P.WaitForExit()
        End Using
        ' Port 0 makes the OS pick a free port; the listener is stopped at once so the server
        ' process can bind that port.
        Dim L As New System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0)
        L.Start()
        Dim Porta As Integer = CType(L.LocalEndpoint, System.Net.IPEndPoint).Port
        L.Stop()
        Dim Exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SqlServerStandIn.exe")
        Servidor = Process.Start(New ProcessStartInfo("mono", """" & Exe & """ " & Porta & " """ & Arq & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' This blocks until the server prints its ready line; any other first line fails the
        ' fixture.
        Assert.Equal("pronto", Servidor.StandardOutput.ReadLine())
        Vars._StrCon = "Data Source=127.0.0.1," & Porta & ";Initial Catalog=SyteRel;User ID=sa;Password=x"
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Pooled connections are released before the server is killed.
        SqlConnection.ClearAllPools()
        Servidor.Kill()
        Servidor.WaitForExit()
        ' WaitForExit first, so the server no longer holds the file when it is deleted.
        File.Delete(Arq)
    End Sub
End Class

''' <summary>
''' One server and one database serve every test in the class, so each test filters with Id &lt;= 3
''' or updates with Obs = Obs, leaving the seeded rows and counts intact whatever order the tests
''' run in.
''' </summary>
Public Class BancoSQLTests
    Implements IClassFixture(Of ServidorSqlFixture)

    ''' <summary>
    ''' The fixture is taken only so that xUnit starts the server before these tests.
    ''' </summary>
    Public Sub New(ByVal F As ServidorSqlFixture)
    End Sub

    <Fact>
    Public Sub NonQuery_InsereComParametros_EScalarLeDeVolta()
        Dim B As New BancoSQL
        B._SetCom(CommandType.Text, "INSERT INTO Pessoa (Nome, Peso, Ativo, Nasc) VALUES (@Nome, @Peso, @Ativo, @Nasc)")
        B._AddPar("Nome", "Davi")
        B._AddPar("Peso", 72.5)
        B._AddPar("Ativo", False)
        B._AddPar("Nasc", New DateTime(2001, 2, 3, 4, 5, 6))
        ' NonQuery returns the affected row count, here the one inserted row.
        Assert.Equal(1, B._Requery(Tp_Retorno.NonQuery))

        B._SetCom(CommandType.Text, "SELECT Nasc FROM Pessoa WHERE Nome = @Nome AND Peso = @Peso AND Ativo = @Ativo")
        B._AddPar("Nome", "Davi")
        B._AddPar("Peso", 72.5)
        B._AddPar("Ativo", False)
        ' Scalar returns the value as a DateTime, with the time part kept.
        Assert.Equal(New DateTime(2001, 2, 3, 4, 5, 6), B._Requery(Tp_Retorno.Scalar))
        B.Dispose()
    End Sub

    <Fact>
    Public Sub NonQuery_DevolveAsLinhasAfetadas()
        Dim B As New BancoSQL
        B._SetCom(CommandType.Text, "UPDATE Pessoa SET Obs = Obs WHERE Ativo = 1 AND Id <= 3")
        ' Ana and Caio are the active rows with Id <= 3, so 2 rows are affected; Obs = Obs leaves
        ' the data unchanged.
        Assert.Equal(2, B._Requery(Tp_Retorno.NonQuery))
        B._SetCom(CommandType.Text, "DELETE FROM Pessoa WHERE Id = 99")
        ' No row has Id 99, so NonQuery returns 0.
        Assert.Equal(0, B._Requery(Tp_Retorno.NonQuery))
        B.Dispose()
    End Sub

    <Fact>
    Public Sub DataReader_GetAparaETrocaNuloPorVazio()
        Dim B As New BancoSQL
        B._SetCom(CommandType.Text, "SELECT * FROM Pessoa WHERE Id = @Id")
        B._AddPar("Id", 1)
        Assert.Equal(1, B._Requery(Tp_Retorno.DataReader))
        Assert.True(B._Rd.Read())
        ' _Get trims "  Ana  " to "Ana" and turns the NULL in Obs into "".
        Assert.Equal("Ana", B._Get("Nome"))
        Assert.Equal("", B._Get("Obs"))
        ' Indexing _Rd directly gives the typed column values, not strings.
        Assert.Equal(60.5, B._Rd("Peso"))
        Assert.Equal(True, B._Rd("Ativo"))
        Assert.Equal(New DateTime(1990, 1, 2, 3, 4, 5), B._Rd("Nasc"))
        Assert.False(B._Rd.Read())
        ' A new query closes the open reader (and with it the connection) and runs on a new connection.
        Assert.Equal(1, CInt(B._Requery(Tp_Retorno.Scalar)))
        ' The reader is left open on purpose, to show that the next query still runs.
        B._Requery(Tp_Retorno.DataReader)
        B._SetCom(CommandType.Text, "SELECT COUNT(*) FROM Pessoa WHERE Id <= 3")
        ' Rows inserted by other tests have Id > 3, so the count stays 3.
        Assert.Equal(3, CInt(B._Requery(Tp_Retorno.Scalar)))
        B.Dispose()
    End Sub

    <Fact>
    Public Sub DataSetEDataTable_PreenchemComOsTiposDasColunas()
        Dim B As New BancoSQL
        B._SetCom(CommandType.Text, "SELECT Id, Nome, Peso, Ativo, Nasc FROM Pessoa WHERE Id <= 3 ORDER BY Id")
        B._Requery(Tp_Retorno.DataSet, "P")
        B._Requery(Tp_Retorno.DataSet, "P") ' a tabela é limpa antes de encher de novo
        ' Without the clearing, the second fill would leave 3 + 3 = 6 rows.
        Assert.Equal(3, B._Ds.Tables("P").Rows.Count)

        B._Requery(Tp_Retorno.DataTable, "Pessoas")
        Dim Dt As DataTable = B._Dt
        Assert.Equal("Pessoas", Dt.TableName)
        Assert.Equal(3, Dt.Rows.Count)
        ' Column types follow the SQL types: INTEGER, REAL, BIT and DATETIME become Integer,
        ' Double, Boolean and DateTime.
        Assert.Equal(GetType(Integer), Dt.Columns("Id").DataType)
        Assert.Equal(GetType(Double), Dt.Columns("Peso").DataType)
        Assert.Equal(GetType(Boolean), Dt.Columns("Ativo").DataType)
        Assert.Equal(GetType(DateTime), Dt.Columns("Nasc").DataType)
        Assert.Equal("Bia", Dt.Rows(1)("Nome"))
        Assert.Equal(New DateTime(1985, 6, 7), Dt.Rows(1)("Nasc"))
        ' In a DataTable a NULL stays DBNull; it is not replaced by "" as _Get does.
        Assert.True(IsDBNull(Dt.Rows(2)("Nasc")))
        B.Dispose()
    End Sub

    <Fact>
    Public Sub Requery2_DevolveCadaTipoNoQueryResult()
        Dim B As New BancoSQL
        Const Sql = "SELECT Nome FROM Pessoa WHERE Id BETWEEN 2 AND 3 ORDER BY Id"
        B._SetCom(CommandType.Text, Sql)
        ' _Requery2 returns a QueryResult with the field for the chosen mode set: rd, sc, ds, dt
        ' or nl.
        Dim Q = B._Requery2(Tp_Retorno.DataReader)
        Assert.True(Q.rd.Read())
        Assert.Equal("Bia", Q.rd.GetString(0))
        Q.rd.Close() ' fecha também a conexão (CloseConnection): o próximo comando pede _SetCom
        B._SetCom(CommandType.Text, Sql)
        ' After _SetCom the same command serves Scalar, DataSet and DataTable in turn; only
        ' closing a reader forces a new _SetCom.
        Assert.Equal("Bia", B._Requery2(Tp_Retorno.Scalar).sc)
        Assert.Equal(2, B._Requery2(Tp_Retorno.DataSet).ds.Tables(0).Rows.Count)
        ' Rows are ordered by Id, so row 1 of the two is Caio.
        Assert.Equal("Caio", B._Requery2(Tp_Retorno.DataTable).dt.Rows(1)("Nome"))
        B._SetCom(CommandType.Text, "UPDATE Pessoa SET Obs = Obs WHERE Id BETWEEN 2 AND 3")
        Assert.Equal(2, B._Requery2(Tp_Retorno.NonQuery).nl)
        B.Dispose()
    End Sub

    <Fact>
    Public Sub ComandoInvalido_LancaSqlException_EOObjetoSeReconecta()
        Dim B As New BancoSQL
        B._SetCom(CommandType.Text, "SELECT * FROM Inexistente")
        ' Unlike BancoAcc, which stores the error, BancoSQL lets the SqlException reach the
        ' caller.
        Dim Ex = Assert.Throws(Of SqlException)(Function() B._Requery(Tp_Retorno.DataTable))
        Assert.Contains("Inexistente", Ex.Message)
        B._SetCom(CommandType.Text, "UPDATE Inexistente SET X = 1")
        Assert.Throws(Of SqlException)(Function() B._Requery2(Tp_Retorno.NonQuery))

        B._SetCom(CommandType.Text, "SELECT COUNT(*) FROM Pessoa WHERE Id <= 3")
        ' After two failures the same object still connects and queries normally.
        Assert.Equal(3, B._Requery(Tp_Retorno.Scalar))
        B.Dispose()
    End Sub
End Class
