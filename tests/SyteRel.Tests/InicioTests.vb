Imports System.IO
Imports SyteRel.Comum
Imports Xunit

''' <summary>
''' The start of the program: the default instance of frmPrincipal is the main window, and its Load
''' begins a new project from the template.
''' </summary>
Public Class InicioTests
    Inherits JanelaPrincipalTeste

    <Fact>
    Public Sub JanelaPrincipal_AbreComMapaLegendaMiniMapaEUmProjetoNovo()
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
    End Sub
End Class
