Imports System.IO
Imports System.Reflection
Imports SyteRel.Comum
Imports TatukGIS.NDK
Imports Xunit

''' <summary>
''' Opening, saving and converting project files through the main window (not shown), with the
''' template and the work database in a temporary folder.
''' </summary>
Public Class ProjetoTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own empty folder, so the template and work databases of
    ''' different tests never collide.
    ''' </summary>
    Private ReadOnly Pasta As String = Path.Combine(Path.GetTempPath(), "SyteRel_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Work As String = Path.Combine(Pasta, "Work.OutLSDB")

    ''' <summary>
    ''' The module-level paths and the Jet OLEDB connection string are set before any form is
    ''' created, so every database call in the test reaches this folder.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(Pasta)
        ' The empty template BcoVazio is created here, because new projects are made from it.
        BancoDeTeste.Novo(Path.Combine(Pasta, BcoVazio))
        PathBancos = Pasta & Path.DirectorySeparatorChar
        WorkBco = Work
        CnxString = "Provider=Microsoft.Jet.OLEDB.4.0;Data source=" & Work
        flagPrecisaSalvar = False
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Later tests start from no project and nothing to save.
        flagPrecisaSalvar = False
        NomeBcoAcqua = ""
        ' The recursive delete removes every database the test created in the folder.
        Directory.Delete(Pasta, True)
    End Sub

    ''' <summary>A private routine of the main window, as its menu items call it.</summary>
    Private Shared Function Chama(ByVal F As frmPrincipal, ByVal Nome As String, ByVal Arg As Object) As Object
        ' The private method is found by name and by the run-time type of Arg, for example String
        ' for fncAbreSyteRel and Boolean for fncSalvaProjeto. Arg must not be Nothing, since
        ' GetType is called on it.
        Return GetType(frmPrincipal).GetMethod(Nome, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing,
                                               New Type() {Arg.GetType()}, Nothing).Invoke(F, New Object() {Arg})
    End Function

    ''' <summary>Runs the routine; a message box it shows is closed and fails the test.</summary>
    Private Shared Function SemAvisos(ByVal Rotina As Func(Of Object)) As Object
        Dim Avisos As New List(Of String), R As Object = Nothing
        ' The routine's result is captured through the closure R, because Dialogos takes an action
        ' and returns nothing.
        Dialogos(Sub(D) Anota(Avisos, D), Sub() R = Rotina())
        Assert.Empty(Avisos)
        Return R
    End Function

    <Fact>
    Public Sub AtualizaVersao_BancoAntigoGanhaTabelasEColunasDoModelo()
        BancoDeTeste.Novo(Work)
        ' Dropping Qual_Classes and setting Versao to 1.1 makes the work database look like an old
        ' one that the update must complete.
        BancoDeTeste.Executa(Work, "DROP TABLE Qual_Classes", "UPDATE Tk_Gerais SET Versao = 1.1")
        Using F As New frmPrincipal
            Dim SemErro As Boolean = False
            Assert.True(F.AtualizaVersaoBcoAcquaNet(SemErro))
            Assert.True(SemErro)
            ' The restored table must hold 4 rows, and the version must equal VersaoBcoSyteRel.
            Assert.Equal(4L, CLng(BancoDeTeste.Valor(Work, "SELECT COUNT(*) FROM Qual_Classes")))
            Assert.Equal(VersaoBcoSyteRel, CSng(BancoDeTeste.Valor(Work, "SELECT Versao FROM Tk_Gerais")))

            ' Now current: nothing to change, and no error.
            Assert.False(F.AtualizaVersaoBcoAcquaNet(SemErro))
            Assert.True(SemErro)
        End Using
    End Sub

    <Fact>
    Public Sub DadosDoLink_OkGravaOsValoresEApagaOsResultados()
        ' The row in Aloca_ResulLnk stands for earlier results, which Ok on the link dialog must
        ' delete.
        BancoDeTeste.Novo(Work)
        BancoDeTeste.Executa(Work, "INSERT INTO Aloca_ResulLnk (Lnk) VALUES (1)")
        ' A standalone viewer is enough here. LeDoWorkBco loads the link table into it as a layer,
        ' and no main window is needed.
        Dim V As New TGIS_ViewerWnd
        LeDoWorkBco(NomeTabela(4), NomeLayer(4), V)
        Dim Lay As TGIS_LayerVector = CType(V.Get(NomeLayer(4)), TGIS_LayerVector)
        Dim Lnk As TGIS_Shape = Lay.CreateShape(TGIS_ShapeType.Arc)
        Lnk.AddPart()
        Lnk.AddPoint(TGIS_Utils.GisPoint(0, 0))
        Lnk.AddPoint(TGIS_Utils.GisPoint(1000, 0))
        Lnk.SetField("Nome", "L1")
        Lnk.SetField("ComprCalc", 1.0)
        Lay.SaveAll()

        Using F As New frmDadLnk With {.Shp = Lnk}
            SemAvisos(Function()
                          F.Show()
                          ' The template's defaults: class 2, and the "Manual" K2 formula, whose coefficient is typed.
                          Assert.Equal("Classe 2", F.sprCarac.Sheets(0).Cells(6, 0).Text)
                          Assert.False(F.sprDboOd.Sheets(0).Cells(3, 0).Locked)
                          F.TxtQref.Text = "2.5"
                          F.sprColiFosf.Sheets(0).Cells(0, 0).Value = 0.8
                          F.botOk.PerformClick()
                          F.Close()
                          Return Nothing
                      End Function)
        End Using
        ' The layer is saved again after the dialog and before Tk_Link_FEA is queried.
        Lay.SaveAll()
        Assert.Equal(2.5, CDbl(BancoDeTeste.Valor(Work, "SELECT Qref FROM Tk_Link_FEA")))
        ' The coefficient is compared as a Single, as it is read back.
        Assert.Equal(0.8F, CSng(BancoDeTeste.Valor(Work, "SELECT Qual_CoefColi FROM Tk_Link_FEA")))
        Assert.Equal(0L, CLng(BancoDeTeste.Valor(Work, "SELECT COUNT(*) FROM Aloca_ResulLnk")))
    End Sub

    <Fact>
    Public Sub SalvaProjeto_ReabrirDevolveTkGEARede()
        ' BancoDeTeste.Novo returns the path of the database that it creates.
        Dim Original As String = BancoDeTeste.Novo(Path.Combine(Pasta, "Original.OutLSDB"))
        Dim Salvo As String = Path.Combine(Pasta, "Salvo.OutLSDB")
        Using F As New frmPrincipal
            ' Shown as the program starts it: Load builds the minimap and opens a new project.
            SemAvisos(Function()
                          F.Show()
                          Return Nothing
                      End Function)
            SemAvisos(Function() Chama(F, "fncAbreSyteRel", Original))
            Dim Lay As TGIS_LayerVector = CType(F.GIS.Get(NomeLayer(1)), TGIS_LayerVector)
            Dim Shp As TGIS_Shape = Lay.CreateShape(TGIS_ShapeType.Point)
            Shp.AddPart()
            Shp.AddPoint(TGIS_Utils.GisPoint(10, 20))
            Shp.SetField("Nome", "N1")
            Shp.SetField("NumPonto", 1)
            Shp.SetField("Tipo", 1)
            Lay.SaveAll()
            ' These Tk_G values are set only to check that saving and reopening preserve them.
            Tk_G.LastNumPto = 1
            Tk_G.DE_F = 0.7F
            Tk_G.ComLabel = True

            ' The assertions read the saved data from Salvo, the file named by NomeBcoAcqua.
            NomeBcoAcqua = Salvo
            Assert.True(CBool(SemAvisos(Function() Chama(F, "fncSalvaProjeto", False))))
            Assert.Equal("N1", CStr(BancoDeTeste.Valor(Salvo, "SELECT Nome FROM Tk_No_FEA WHERE NumPonto = 1")))
            ' The network layers were reloaded, not doubled.
            Assert.Equal(4, F.GIS.Items.Count)

            ' Tk_G is replaced by a fresh t_Gerais, so the checked values can only come from
            ' reopening Salvo.
            Tk_G = New t_Gerais
            SemAvisos(Function() Chama(F, "fncAbreSyteRel", Salvo))
            Assert.Equal(1, Tk_G.LastNumPto)
            Assert.Equal(0.7F, Tk_G.DE_F)
            Assert.True(Tk_G.ComLabel)
            Assert.Equal(4, F.GIS.Items.Count)
            Lay = CType(F.GIS.Get(NomeLayer(1)), TGIS_LayerVector)
            ' The node is found by the Uid it had before saving, which shows that the reload keeps
            ' Uids.
            Assert.Equal("N1", CStr(Lay.GetShape(Shp.Uid).GetField("Nome")))
        End Using
    End Sub

End Class
