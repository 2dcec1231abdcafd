Imports System.IO
Imports Mono.Data.Sqlite
Imports Xunit

' The program keeps its state in modules (CnxString, Tk_G, Dados...), so no two tests may run at once.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A new project database from the program's template, in the temporary folder.
''' </summary>
Friend Module BancoDeTeste
    Friend Function Novo(Optional ByVal Arq As String = Nothing) As String
        If Arq Is Nothing Then Arq = Path.Combine(Path.GetTempPath(), "SyteRel_" & Guid.NewGuid().ToString("N") & ".OutLSDB")
        Dim Sql As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "BcoVazioTk.sql")
        Using P As Process = Process.Start(New ProcessStartInfo("sqlite3", """" & Arq & """ "".read '" & Sql & "'""") With {.UseShellExecute = False})
            P.WaitForExit()
            Assert.Equal(0, P.ExitCode)
        End Using
        Return Arq
    End Function

    Friend Sub Executa(ByVal Arq As String, ByVal ParamArray Sqls() As String)
        Using Cnx As New SqliteConnection("Data Source=" & Arq)
            Cnx.Open()
            For Each S As String In Sqls
                Using Cmd As New SqliteCommand(S, Cnx)
                    Cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

    Friend Function Valor(ByVal Arq As String, ByVal Sql As String) As Object
        Using Cnx As New SqliteConnection("Data Source=" & Arq)
            Cnx.Open()
            Using Cmd As New SqliteCommand(Sql, Cnx)
                Return Cmd.ExecuteScalar()
            End Using
        End Using
    End Function
End Module
