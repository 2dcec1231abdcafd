Imports System.IO
Imports SyteRel.Comum
Imports TatukGIS.NDK
Imports Xunit

''' <summary>
''' The start of the program: the default instance of frmPrincipal is the main window, and its Load
''' begins a new project from the template.
''' </summary>
Public Class InicioTests
    <Fact>
    Public Sub JanelaPrincipal_AbreComMapaLegendaMiniMapaEUmProjetoNovo()
        Dim Pasta As String = Path.Combine(Path.GetTempPath(), "SyteRel_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Pasta)
        BancoDeTeste.Novo(Path.Combine(Pasta, BcoVazio))
        PathBancos = Pasta & Path.DirectorySeparatorChar
        WorkPath = Pasta & Path.DirectorySeparatorChar
        WorkBco = Path.Combine(Pasta, "Work.OutLSDB")
        CnxString = "Provider=Microsoft.Jet.OLEDB.4.0;Data source=" & WorkBco
        flagPrecisaSalvar = False

        Dim F As frmPrincipal = Global.SyteRel.My.MyProject.Forms.frmPrincipal
        Try
            F.Show()
            Application.DoEvents()
            Assert.Same(F, Global.SyteRel.My.MyProject.Forms.frmPrincipal)
            Assert.True(F.Visible)
            Assert.StartsWith(Titulo, F.Text)
            Assert.Equal(27, F.TBar.Buttons.Count)
            Assert.Equal(5, F.MainMenu1.MenuItems.Count)
            Assert.Same(F.GIS, F.GisLegenda.GIS_Viewer)
            ' The new project: the four network layers on the map and, besides its rectangle, on the minimap.
            For i As Integer = 1 To 4
                Assert.NotNull(F.GIS.Get(NomeLayer(i)))
                Assert.NotNull(F.GisM.Get(NomeLayer(i)))
            Next
            Assert.NotNull(F.GisM.Get(MINIMAP_R_NAME))
            Assert.True(F.MenuAcquaFecha.Enabled)
            Assert.True(File.Exists(WorkBco))
        Finally
            flagPrecisaSalvar = False
            F.Close()
            Directory.Delete(Pasta, True)
        End Try
    End Sub
End Class
