Imports System.IO
Imports System.Reflection
Imports SyteRel.Comum
Imports TatukGIS.NDK
Imports Xunit

''' <summary>
''' The menus of the main window that had no handler: each job is run from frmPrincipal (its default
''' instance, on a new project from the template), with the mouse on the map and the dialogs answered
''' as a user would.
''' </summary>
Public Class FrmPrincipalEventosTests
    Inherits JanelaPrincipalTeste

    ''' Answers the name prompt of SalvaAreaLimite; any other window is noted and closed.
    Private Sub DaNome(ByVal Nome As String, ByVal D As Form)
        ' Only the input box of SalvaAreaLimite gets the name typed into it; any other dialog is
        ' recorded in Avisos, and the tests that use DaNome then require Avisos to be empty.
        If TypeOf D Is PelsaVex.Uteis.InputBox Then
            Digita(D, Nome)
        Else
            Anota(Avisos, D)
        End If
    End Sub

    ''' Área Limite ▸ Desenha, then the square (X0,Y0)-(X1,Y1) clicked on the map and closed by the right button.
    Private Sub DesenhaArea(ByVal X0 As Integer, ByVal Y0 As Integer, ByVal X1 As Integer, ByVal Y1 As Integer)
        ' Clique turns map units into pixels from the centre of GIS, which the base class sets to
        ' one unit a pixel. The four left clicks are the corners of the square in order, and the
        ' right click then ends the drawing.
        F.MenuAreaLimDesenha.PerformClick()
        Clique(X0, Y0) : Clique(X1, Y0) : Clique(X1, Y1) : Clique(X0, Y1)
        Clique(0, 0, MouseButtons.Right)
    End Sub

    ''' <summary>
    ''' Reads the shape with the highest Uid of the layer named by NomeArea, so after a draw, a
    ''' capture or a load it returns the latest boundary.
    ''' </summary>
    Private Function Area() As TGIS_ShapePolygon
        Dim Lay As TGIS_LayerVector = CType(F.GIS.Get(NomeArea), TGIS_LayerVector)
        Return CType(Lay.GetShape(Lay.GetLastUid), TGIS_ShapePolygon)
    End Function


    <Fact>
    Public Sub AreaLimite_DesenhadaESalvaFicaNoBanco()
        DesenhaArea(-50, -50, 50, 50)
        ' The square from -50 to 50 on each axis has sides of 100 map units, so its area is 100 ×
        ' 100 = 10000. Precision 3 allows for floating-point error.
        Assert.Equal(10000, Area().Area(), 3)
        Assert.True(F.MenuAreaLimSalva.Enabled)

        ' The Salva menu item is clicked while DaNome answers the dialogs that it opens.
        Dialogos(Sub(D) DaNome("Área Norte", D), AddressOf F.MenuAreaLimSalva.PerformClick)

        Assert.Empty(Avisos)
        ' The typed name "Área Norte" comes back as the layer name "area_norte", and its table is
        ' recorded in Nome_Layer as "Ar_Lmtarea_norte".
        Assert.Equal("area_norte", NomeArea)
        Assert.Equal("Ar_Lmtarea_norte", BancoDeTeste.Valor(WorkBco, "SELECT Nome_Table FROM Nome_Layer WHERE Nome_Feicao = 'area_norte'"))
        Assert.Equal(10000, Area().Area(), 3)
        Assert.False(F.MenuAreaLimSalva.Enabled)
        Assert.True(F.MenuAreaLimDenFor.Enabled)
    End Sub

    <Fact>
    Public Sub AreaLimite_CapturadaDePoligonosVoltaDoBanco()
        ' Each point array is one shape: two rectangles of 60 × 40 and 40 × 40, and a triangle
        ' near (55, 55) that the capture clicks never touch.
        Camada("Quadras", TGIS_ShapeType.Polygon, {-60, -20, 0, -20, 0, 20, -60, 20}, {0, -20, 40, -20, 40, 20, 0, 20}, {50, 50, 60, 50, 60, 60})
        F.MenuAreaLimCaptura.PerformClick()
        ' One click falls in each rectangle, so the boundary takes both: 2400 + 1600 = 4000. The
        ' right click far off ends the capture.
        Clique(-30, 0) : Clique(20, 0)
        Clique(90, -90, MouseButtons.Right)
        Assert.Equal(4000, Area().Area(), 3)

        Dialogos(Sub(D) DaNome("Lotes A", D), AddressOf F.MenuAreaLimSalva.PerformClick)
        ' Apaga must remove the saved layer from the map and disable Dentro/Fora, so the later
        ' load really comes from the database.
        F.MenuAreaLimApaga.PerformClick()
        Assert.Null(F.GIS.Get("lotes_a"))
        Assert.False(F.MenuAreaLimDenFor.Enabled)

        ' Lê Banco opens frmViewLayer, and picking "lotes_a" with Ok brings the saved boundary
        ' back with the same area of 4000.
        Dialogos(Sub(D)
                     If TypeOf D Is frmViewLayer Then
                         Dim Lista As ListBox = CType(D, frmViewLayer).ListLayer
                         Lista.SelectedItem = "lotes_a"
                         CType(D, frmViewLayer).BotOk.PerformClick()
                     Else
                         Anota(Avisos, D)
                     End If
                 End Sub, AddressOf F.MenuAreaLimLeBco.PerformClick)

        Assert.Empty(Avisos)
        Assert.Equal("lotes_a", NomeArea)
        Assert.Equal(4000, Area().Area(), 3)
        Assert.True(F.MenuAreaLimDenFor.Enabled)
        Assert.False(F.MenuAreaLimSalva.Enabled)
    End Sub

    ''' Dentro/Fora selects the chosen layer's shapes inside the area, or the others.
    <Theory>
    <InlineData(True, "0,1")>
    <InlineData(False, "2")>
    Public Sub DentroFora_SelecionaAsFormasDeUmLado(ByVal Dentro As Boolean, ByVal Esperadas As String)
        ' Of the three points, (-10,-10) and (20,30) lie inside the square from -50 to 50, and
        ' (70,0) lies outside.
        Dim Pocos As TGIS_LayerVector = Camada("Pocos", TGIS_ShapeType.Point, {-10, -10}, {20, 30}, {70, 0})
        DesenhaArea(-50, -50, 50, 50)

        Dialogos(Sub(D)
                     Dim A As frmAreaSelect = CType(D, frmAreaSelect)
                     A.ComboFei.SelectedItem = "Pocos"
                     A.RBotDentro.Checked = Dentro
                     A.RBotFora.Checked = Not Dentro
                     A.BotOk.PerformClick()
                 End Sub, AddressOf F.MenuAreaLimDenFor.PerformClick)

        ' The shapes get Uids 1 to 3 in the order they were created, so Uid - 1 is their position
        ' in the InlineData list. For example, Dentro selects Uids 1 and 2, which gives "0,1".
        Dim Selecionadas = Enumerable.Range(1, 3).Where(Function(Uid) Pocos.GetShape(Uid).IsSelected).Select(Function(Uid) (Uid - 1).ToString())
        Assert.Equal(Esperadas, String.Join(",", Selecionadas))
    End Sub

    <Fact>
    Public Sub Somatoria_SomaOCampoDasDemandasNaArea()
        Dim Dem As TGIS_LayerVector = CType(F.GIS.Get(NomeLayer(3)), TGIS_LayerVector)
        ' Each array holds x, y and the demand. Only the first two points fall inside the square,
        ' so the sum is 1.25 + 2.5 = 3.75 over two rows, and the 7 at (80,80) is left out.
        For Each D As Double() In {New Double() {-10, 10, 1.25}, New Double() {30, -20, 2.5}, New Double() {80, 80, 7}}
            Dim S As TGIS_Shape = Dem.CreateShape(TGIS_ShapeType.Point)
            S.AddPart()
            S.AddPoint(TGIS_Utils.GisPoint(D(0), D(1)))
            S.SetField("Nome", "D" & D(2))
            S.SetField("Dem", D(2))
        Next
        Dem.SaveAll()
        DesenhaArea(-50, -50, 50, 50)

        F.mnuAreaLimSomatoria.PerformClick()
        ' Somatória opens without a modal loop, so the form is found among the open forms, and
        ' Single also checks that there is just one.
        Dim Soma As frmSomatoria = Application.OpenForms.OfType(Of frmSomatoria)().Single()
        ' Ok and copy before anything is chosen do nothing.
        Soma.BtnOk.PerformClick()
        Soma.botCopy.PerformClick()
        Assert.Equal("", Soma.lblValorSomatoria.Text)
        Soma.CmbLay.SelectedItem = NomeLayer(3)
        Soma.CmbId.SelectedItem = "Nome"
        Soma.CmbValor.SelectedItem = "Dem"
        Soma.BtnOk.PerformClick()

        ' The expected text is formatted with the same "#0.000" pattern and culture as the label,
        ' so the decimal separator matches.
        Assert.Equal((3.75).ToString("#0.000"), Soma.lblValorSomatoria.Text)
        Assert.Equal(2, Soma.LstInfo.Items.Count)
        Soma.Close()
    End Sub

    <Fact>
    Public Sub ZoomAnterior_VoltaAVistaDeAntesDoZoom()
        Dim Antes As TGIS_Extent = F.GIS.VisibleExtent
        F.CtxMenuZoomArea.PerformClick()
        Assert.Equal(TGIS_ViewerMode.Zoom, F.GIS.Mode)
        Clique(20, 10)
        ' In zoom mode one left click doubles the zoom from 1 to 2.
        Assert.Equal(2, F.GIS.Zoom, 6)

        F.CtxMenuZoomAnterior.PerformClick()

        Dim Depois As TGIS_Extent = F.GIS.VisibleExtent
        ' XMin and YMax together fix the top-left corner. With zoom back at 1, that corner shows
        ' the view before the zoom was restored.
        Assert.Equal(Antes.XMin, Depois.XMin, 6)
        Assert.Equal(Antes.YMax, Depois.YMax, 6)
        Assert.Equal(1, F.GIS.Zoom, 6)
        Assert.Equal(TGIS_ViewerMode.Select, F.GIS.Mode)
    End Sub

    ''' Calcular with the evolutive engine shows its progress window, whose Parar stops the run: no results.
    <Fact>
    Public Sub CalculoEvolutivo_PararInterrompeSemResultados()
        ' One reservoir, one demand and one link joined from point 1 to point 2 give the engine a
        ' network to start on.
        BancoDeTeste.Executa(WorkBco,
            "INSERT INTO Tk_Res_FEA (UID, Nome, NumPonto, Tipo, Qreg) VALUES (1, 'R1', 1, 2, 5)",
            "INSERT INTO Tk_Dem_FEA (UID, Nome, NumPonto, Tipo, Dem, DemPrior) VALUES (1, 'D2', 2, 3, 4, 1)",
            "INSERT INTO Tk_Link_FEA (UID, Nome, NoIni, NoFim, Qref) VALUES (1, 'L1', 1, 2, 0)")
        Tk_G.FlagUsaOFK = False
        Tk_G.DE_MaxGen = Integer.MaxValue
        ' Parar is clicked once; a window still open on the next tick means it did not stop, and the
        ' run is then ended another way so the test does not wait for ever.
        Dim Parou, Continuou As Boolean
        ' A WinForms timer ticks on the UI thread, so the tick can reach the progress window while
        ' the calculation holds the main window.
        Dim T As New Windows.Forms.Timer With {.Interval = 500}
        AddHandler T.Tick, Sub()
                               Dim Fr As frmCalculoEvol = Application.OpenForms.OfType(Of frmCalculoEvol)().FirstOrDefault()
                               If Fr Is Nothing Then Return
                               If Parou Then
                                   Continuou = True
                                   Fr.bgWorker.CancelAsync()
                               Else
                                   Parou = True
                                   Fr.botParar.PerformClick()
                               End If
                           End Sub
        T.Start()
        Dialogos(Sub(D) Avisos.Add(D.Text), AddressOf F.MenuAcquaCalc.PerformClick)
        ' About a second of message pumping, 20 × 50 ms, lets timer ticks still queued after the
        ' run run before the timer is disposed. Otherwise a late tick could go unseen.
        For I As Integer = 1 To 20
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Next
        T.Dispose()

        Assert.True(Parou)
        Assert.False(Continuou)
        Assert.Empty(Avisos)
        Assert.Empty(Application.OpenForms.OfType(Of frmCalculoEvol)())
        ' Stopping must leave no allocation results, either in Tk_G or in the Aloca_ResulDem
        ' table.
        Assert.False(Tk_G.TemResulAloca)
        Assert.Equal(0L, BancoDeTeste.Valor(WorkBco, "SELECT COUNT(*) FROM Aloca_ResulDem"))
    End Sub

    ''' Closing with unsaved changes asks first: Cancel keeps the window, No closes the project and it.
    <Fact>
    Public Sub Fechar_ComMudancasPerguntaECancelaMantemAJanela()
        ' With flagPrecisaSalvar set, closing asks the question titled "Confirme". The answer
        ' given decides whether the form survives.
        flagPrecisaSalvar = True
        Dim Pergunta As String = Nothing
        Dialogos(Sub(D)
                     Pergunta = D.Text
                     D.DialogResult = DialogResult.Cancel
                 End Sub, AddressOf F.Close)
        Assert.Equal("Confirme", Pergunta)
        Assert.False(F.IsDisposed)
        Assert.True(F.MenuAcquaFecha.Enabled)

        ' "No" closes without saving. The form is disposed and Fechar is disabled.
        Dialogos(Sub(D) D.DialogResult = DialogResult.No, AddressOf F.Close)
        Assert.True(F.IsDisposed)
        Assert.False(F.MenuAcquaFecha.Enabled)
    End Sub
End Class
