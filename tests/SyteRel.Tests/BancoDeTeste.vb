Imports System.IO
Imports Mono.Data.Sqlite
Imports Xunit

' The program keeps its state in modules (CnxString, Tk_G, Dados...), so no two tests may run at once.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A new project database from the program's template, in the temporary folder; the answering of
''' the windows a routine opens.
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

    ''' Runs Acao while a timer hands every modal window that opens to Responde.
    Friend Sub Dialogos(ByVal Responde As Action(Of Form), ByVal Acao As Action)
        Dim T As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler T.Tick, Sub()
                               For Each D As Form In Application.OpenForms.Cast(Of Form)().Where(Function(X) X.Modal AndAlso X.Visible).ToList()
                                   Responde(D)
                               Next
                           End Sub
        T.Start()
        Try
            Acao()
        Finally
            T.Dispose()
        End Try
    End Sub

    ''' Types Texto into the InputBox D and clicks its button Botao.
    Friend Sub Digita(ByVal D As Form, ByVal Texto As String, Optional ByVal Botao As String = "OK")
        D.Controls.OfType(Of TextBox)().First().Text = Texto
        D.Controls.OfType(Of Button)().First(Function(B) B.Text = Botao).PerformClick()
    End Sub

    ''' Notes the caption of the window D in Avisos and closes it.
    Friend Sub Anota(ByVal Avisos As List(Of String), ByVal D As Form)
        Avisos.Add(D.Text)
        D.Close()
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
