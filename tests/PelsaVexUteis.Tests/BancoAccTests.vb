Imports System.IO
Imports PelsaVex.Uteis
Imports Xunit

''' <summary>
''' BancoAcc on a project database made from the program's template (002_SyteRel/src/Bcos/BcoVazioTk.sql),
''' through the Jet stand-in over SQLite.
''' </summary>
Public Class BancoAccTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own uniquely named file, so tests never share a database.
    ''' </summary>
    Private ReadOnly Arq As String = Path.Combine(Path.GetTempPath(), "BancoAcc_" & Guid.NewGuid().ToString("N") & ".OutLSDB")
    Private ReadOnly CnxStr As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data source=" & Arq

    Public Sub New()
        ' The database file must exist before any test connects to it.
        BancoDeTeste.Novo(Arq)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The file is deleted after each test, so no state carries over to the next one.
        File.Delete(Arq)
    End Sub

    Private Function Banco() As BancoAcc
        Dim B As New BancoAcc
        ' Every test relies on a successful connection.
        Assert.True(B.Conecta(CnxStr))
        Return B
    End Function

    <Fact>
    Public Sub DataReader_LeOsPadroesDoTemplate()
        Dim B = Banco()
        Assert.True(B.SetCom("SELECT * FROM Tk_Gerais"))
        ' In DataReader mode the open reader is exposed through Qr.rdAcc.
        B.ReQueryAcc(Tp_Retorno.DataReader)
        Dim Rd = B.Qr.rdAcc
        Assert.True(Rd.Read())
        ' These are the template's default values in its single Tk_Gerais row, which the second
        ' Read confirms.
        Assert.Equal(1.23F, CSng(Rd.GetValue(Rd.GetOrdinal("Versao"))))
        Assert.False(Rd.GetBoolean(Rd.GetOrdinal("ComLabel")))
        Assert.Equal(CByte(0), Rd.GetByte(Rd.GetOrdinal("IconSize")))
        Assert.Equal(15000, CInt(Rd.GetValue(Rd.GetOrdinal("DE_MaxGen"))))
        Assert.Equal(0.6F, CSng(Rd.GetValue(Rd.GetOrdinal("DE_F"))))
        Assert.True(CBool(Rd.GetValue(Rd.GetOrdinal("FlagUsaOFK"))))
        Assert.False(Rd.Read())
        ' The reader was opened with CloseConnection: closing it closes the connection.
        Rd.Close()
        Assert.True(Rd.IsClosed)
        ' Fecha still reports success after the reader has already closed the connection, and no
        ' error is left behind.
        Assert.True(B.Fecha())
        Assert.Null(B.Erro)
    End Sub

    <Fact>
    Public Sub InsertParametrizado_DepoisSelect()
        Dim B = Banco()
        Assert.True(B.SetCom("INSERT INTO Nome_Layer (Nome_Table, Nome_Feicao) VALUES (@A, @B)"))
        B.AddPar("A", "rio_doce")
        B.AddPar("B", "Rio Doce")
        B.ReQueryAcc(Tp_Retorno.NonQuery)
        ' dp stays False when the command succeeds, and nl carries the affected row count.
        Assert.False(B.Qr.dp)
        Assert.Equal(1, B.Qr.nl)

        ' A repeated name is one parameter, as under Jet (BaseGis_MdRotinas.vb:692).
        Assert.True(B.SetCom("SELECT Nome_Feicao FROM Nome_Layer WHERE Nome_Table = @A OR Nome_Feicao = @A"))
        ' The value differs from the stored 'rio_doce' only in case, so the row is found only if
        ' the text comparison ignores case.
        B.AddPar("A", "RIO_DOCE")
        B.ReQueryAcc(Tp_Retorno.Scalar)
        Assert.Equal("Rio Doce", B.Qr.sc)

        ' A positional ? marker takes the parameter added under any name.
        Assert.True(B.SetCom("SELECT Classe, ConcOD FROM Qual_Classes WHERE Classe >= ? ORDER BY Classe"))
        B.AddPar("Classe", 3)
        B.ReQueryAcc(Tp_Retorno.DataSet)
        Dim T As DataTable = B.Qr.ds.Tables(0)
        ' Two template rows have Classe >= 3, and the first of them in order has ConcOD 4.
        Assert.Equal(2, T.Rows.Count)
        Assert.Equal(4.0F, CSng(T.Rows(0)("ConcOD")))

        ' The next DataSet query holds only its own rows.
        Assert.True(B.SetCom("SELECT Classe FROM Qual_Classes WHERE Classe = ?"))
        B.AddPar("Classe", 1)
        B.ReQueryAcc(Tp_Retorno.DataSet)
        ' If rows were appended to the previous table, the count here would be 2 + 1 = 3.
        Assert.Equal(1, B.Qr.ds.Tables(0).Rows.Count)
    End Sub

    <Fact>
    Public Sub ChaveDuplicada_DaOCodigoDeNomeJaExistente()
        Dim B = Banco()
        ' The two inserts differ in Nome_Table but share Nome_Feicao, so the second insert
        ' violates a unique key.
        For i As Integer = 1 To 2
            Assert.True(B.SetCom("INSERT INTO Nome_Layer (Nome_Table, Nome_Feicao) VALUES (@A, @B)"))
            B.AddPar("A", "Grp_Usu" & i)
            B.AddPar("B", "grupo")
            B.ReQueryAcc(Tp_Retorno.NonQuery)
        Next
        ' dp marks the command that failed.
        Assert.True(B.Qr.dp)
        Assert.Equal(-2147467259, B.Erro.ErrorCode)
        ' The first read of Erro returns the duplicate-key error; the second returns Nothing, so
        ' reading the error clears it.
        Assert.Null(B.Erro)
    End Sub

    <Fact>
    Public Sub ComandoInvalido_GuardaErroSemCodigoDeDuplicado()
        Dim B = Banco()
        Assert.True(B.SetCom("SELECT Nada FROM TabelaQueNaoExiste"))
        B.ReQueryAcc(Tp_Retorno.DataReader)
        Assert.True(B.Qr.dp)
        Dim E = B.Erro
        Assert.NotNull(E)
        ' A failure that is not a duplicate must not carry the duplicate code.
        Assert.NotEqual(-2147467259, E.ErrorCode)
    End Sub

    <Fact>
    Public Sub Conecta_ArquivoInexistenteFalha()
        Dim B As New BancoAcc
        Assert.False(B.Conecta("Provider=Microsoft.Jet.OLEDB.4.0;Data source=" & Arq & ".nao"))
        Assert.NotNull(B.Erro)
        ' A failed Conecta must not create the missing database file.
        Assert.False(File.Exists(Arq & ".nao"))
    End Sub
End Class
