Imports System.IO
Imports System.Reflection
Imports SyteRel.Comum
Imports TatukGIS.NDK
Imports Xunit

''' <summary>
''' The Arquivo menu of the main window: Novo, Salva, Salva como... (and the toolbar's Salva) and
''' Encerra, with the questions and the file dialog answered as a user would.
''' </summary>
Public Class ArquivoTests
    Inherits JanelaPrincipalTeste

    ''' Answers the window D: "Deseja salvar o projeto?" gets Resposta, the file dialog gets Arq;
    ''' any other window is noted and closed.
    Private Sub Responde(ByVal Resposta As DialogResult, ByVal Arq As String, ByVal D As Form)
        If D.GetType().DeclaringType Is GetType(CommonDialog) Then
            Arquivo(F.SaveDlg, Arq)
        ElseIf D.Text = "Confirme" Then
            D.DialogResult = Resposta
        Else
            Anota(Avisos, D)
        End If
    End Sub

    ''' A node drawn on the map, as an unsaved change.
    Private Sub NovoNo(ByVal Nome As String)
        Dim Lay As TGIS_LayerVector = CType(F.GIS.Get(NomeLayer(1)), TGIS_LayerVector)
        Dim S As TGIS_Shape = Lay.CreateShape(TGIS_ShapeType.Point)
        S.AddPart()
        S.AddPoint(TGIS_Utils.GisPoint(10, 20))
        S.SetField("Nome", Nome)
        S.SetField("Tipo", 1)
        Lay.SaveAll()
        flagPrecisaSalvar = True
    End Sub

    Private Shared Function Nos(ByVal Arq As String) As String
        Return CStr(BancoDeTeste.Valor(Arq, "SELECT ifnull(group_concat(Nome), '') FROM Tk_No_FEA"))
    End Function

    ''' Novo asks to save the changes first: No drops them, Yes saves them into the file chosen;
    ''' either way the new project is the empty template.
    <Theory>
    <InlineData(DialogResult.No)>
    <InlineData(DialogResult.Yes)>
    Public Sub Novo_PerguntaSeSalvaEComecaVazio(ByVal Resposta As DialogResult)
        Dim Arq As String = Path.Combine(Pasta, "antes.OutLSDB")
        NovoNo("N1")

        Dialogos(Sub(D) Responde(Resposta, Arq, D), AddressOf F.MenuAcquaNovo.PerformClick)

        Assert.Empty(Avisos)
        Assert.Equal(Resposta = DialogResult.Yes, File.Exists(Arq))
        If Resposta = DialogResult.Yes Then Assert.Equal("N1", Nos(Arq))
        Assert.Equal("", Nos(WorkBco))
        Assert.Null(CType(F.GIS.Get(NomeLayer(1)), TGIS_LayerVector).FindFirst(TGIS_Utils.GisExtent(-1.0E+9, -1.0E+9, 1.0E+9, 1.0E+9)))
        Assert.Equal("", NomeBcoAcqua)
        Assert.False(flagPrecisaSalvar)
        Assert.True(F.MenuAcquaFecha.Enabled)
        Assert.Equal(4, F.GIS.Items.Count)
    End Sub

    ''' Salva como... asks for the file and names the window after it; then the toolbar's Salva
    ''' writes the next change to the same file without asking; a cancelled Salva como saves nothing.
    <Fact>
    Public Sub SalvaComo_GravaNoArquivoEScolhidoESalvaRepete()
        Dim Arq As String = Path.Combine(Pasta, "bacia.OutLSDB")
        NovoNo("N1")
        Dialogos(Sub(D) Responde(DialogResult.None, Arq, D), AddressOf F.MenuAcquaSalvaComo.PerformClick)
        Assert.Empty(Avisos)
        Assert.Equal("N1", Nos(Arq))
        Assert.EndsWith(" - " & Arq, F.Text)
        Assert.False(flagPrecisaSalvar)

        NovoNo("N2")
        Dialogos(Sub(D) Responde(DialogResult.None, Path.Combine(Pasta, "outro.OutLSDB"), D),
                 Sub() F.TBar.GetType().GetMethod("OnButtonClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(F.TBar, {New ToolBarButtonClickEventArgs(F.BtnSalvaProj)}))
        Assert.Empty(Avisos)
        Assert.Equal("N1,N2", Nos(Arq))
        Assert.False(File.Exists(Path.Combine(Pasta, "outro.OutLSDB")))

        NovoNo("N3")
        Dialogos(Sub(D) D.Close(), AddressOf F.MenuAcquaSalvaComo.PerformClick)
        Assert.Equal("N1,N2", Nos(Arq))
    End Sub

    ''' Abre with the save declined and the file dialog cancelled keeps the project, still to be saved.
    <Fact>
    Public Sub Abre_CanceladoMantemOProjetoPorSalvar()
        NovoNo("N1")
        Dialogos(Sub(D)
                     If D.GetType().DeclaringType Is GetType(CommonDialog) Then D.Close() Else Responde(DialogResult.No, "", D)
                 End Sub, AddressOf F.MenuAbreProj.PerformClick)
        Assert.Empty(Avisos)
        Assert.True(flagPrecisaSalvar)
        Assert.Equal("N1", Nos(WorkBco))
    End Sub

    ''' Encerra with nothing to save closes the window without asking.
    <Fact>
    Public Sub Encerra_FechaAJanela()
        Dialogos(Sub(D) Responde(DialogResult.Cancel, "", D), AddressOf F.MenuEncerra.PerformClick)
        Assert.Empty(Avisos)
        Assert.True(F.IsDisposed)
    End Sub
End Class
