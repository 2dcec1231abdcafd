Imports System.Reflection
Imports SyteRel.Comum
Imports Xunit

''' <summary>
''' Entering data: one element's data by a right click on it, the global data tables (Dados Globais)
''' and the general settings (Definições Gerais), with the dialogs filled in as a user would.
''' </summary>
Public Class DadosTests
    Inherits JanelaPrincipalTeste

    ''' A reservoir at (-50,0), a passage node at (0,0) and a demand at (50,0), drawn with the
    ''' toolbar (NumPonto 1, 2, 3), and a result of an earlier calculation.
    Public Sub New()
        ' Each Botao picks a drawing tool, and the following Clique places that element. The
        ' pointer is picked last so that later clicks select rather than draw.
        Botao(F.botRes) : Clique(-50, 0)
        Botao(F.botNode) : Clique(0, 0)
        Botao(F.botDem) : Clique(50, 0)
        Botao(F.BtnPointer)
        ' The drawn elements are saved so that the SQL checks find them in the *_FEA tables.
        F.GIS.SaveAll()
        ' One row each in Aloca_ResulDem and Qual_ResulPto stands for an earlier result; tests
        ' check whether saving data deletes them.
        BancoDeTeste.Executa(WorkBco, "INSERT INTO Aloca_ResulDem (Dem) VALUES (3)", "INSERT INTO Qual_ResulPto (NumPto) VALUES (3)")
    End Sub

    Private Function Sql(ByVal Texto As String) As Object
        ' COUNT(*) comes back as Long, which is why the assertions compare with 0L and 1L.
        Return BancoDeTeste.Valor(WorkBco, Texto)
    End Function

    ''' A right click at (X,0) whose dialog, of type T, gets Preenche then its Ok; a dialog that
    ''' stays open (a value refused) is left by Cancel and gives False. Any other window is noted and
    ''' closed, the top window first.
    Private Function Dados(Of T As Form)(ByVal X As Integer, ByVal Preenche As Action(Of T)) As Boolean
        ' Feito marks that the first dialog of type T was filled in. Recusado marks that the
        ' dialog came back on top after Ok, meaning a value was refused.
        Dim Feito As Boolean = False, Recusado As Boolean = False
        Dialogos(Sub(D)
                     ' Only the top visible modal form is answered. A call for a window behind it
                     ' returns, so a warning on top of the dialog is noted before the dialog is
                     ' handled again.
                     If D IsNot Application.OpenForms.Cast(Of Form)().Last(Function(Y) Y.Modal AndAlso Y.Visible) Then Return
                     If TypeOf D Is T AndAlso Not Feito Then
                         Feito = True
                         Preenche(CType(D, T))
                         ' BeginInvoke runs Ok after this handler returns, so a refusal message
                         ' raised by the click can be answered by a later call.
                         D.BeginInvoke(New Action(AddressOf D.Controls.Find("botOk", True).OfType(Of Button)().First().PerformClick))
                     ElseIf TypeOf D Is T Then
                         ' Reaching the same dialog again means Ok did not close it. This counts
                         ' as a refusal, and Cancel closes it so the test can go on.
                         Recusado = True
                         D.Controls.Find("botCancelar", True).OfType(Of Button)().First().PerformClick()
                     Else
                         Anota(Avisos, D)
                     End If
                 End Sub, Sub() Clique(X, 0, MouseButtons.Right))
        Assert.True(Feito)
        Return Not Recusado
    End Function

    <Fact>
    Public Sub DadosDoNo_OkGravaEApagaResultados()
        Dados(Of frmDadDem)(0, Sub(D)
                                   D.txtNomeNo.Text = "Ponte"
                                   D.txtLancNo.Text = "1.5"
                                   D.txtCoefDiss.Text = "20"
                                   ' The cell at row 2, column 0 of the discharge sheet ends up in
                                   ' Qual_ConcDBO.
                                   D.sprLanc.Sheets(0).Cells(2, 0).Value = 7.5
                               End Sub)
        Assert.Empty(Avisos)
        ' SQLite renders stored reals with a decimal point, so "20" reads back as 20.0.
        Assert.Equal("Ponte|1.5|20.0|7.5", Sql("SELECT Nome||'|'||Lanc||'|'||Qual_CoefAeracao||'|'||Qual_ConcDBO FROM Tk_No_FEA"))
        ' Both result tables are emptied: saving an element's data drops earlier results.
        Assert.Equal(0L, Sql("SELECT COUNT(*) FROM Aloca_ResulDem"))
        Assert.Equal(0L, Sql("SELECT COUNT(*) FROM Qual_ResulPto"))
    End Sub

    ''' A node's blank concentration is refused and the dialog stays open, with nothing written.
    <Fact>
    Public Sub DadosDoNo_ConcentracaoEmBrancoMantemODialogo()
        Assert.False(Dados(Of frmDadDem)(0, Sub(D)
                                                D.txtNomeNo.Text = "Ponte"
                                                ' Clearing the cell leaves the concentration blank,
                                                ' which the dialog refuses.
                                                D.sprLanc.Sheets(0).Cells(2, 0).Value = Nothing
                                            End Sub))
        Assert.Equal({"Aviso"}, Avisos)
        ' The name is still No_1 from drawing, so nothing was written.
        Assert.Equal("No_1", Sql("SELECT Nome FROM Tk_No_FEA"))
        Assert.Equal(1L, Sql("SELECT COUNT(*) FROM Aloca_ResulDem"))
    End Sub

    <Fact>
    Public Sub DadosDoReservatorio_OkGravaEApagaResultados()
        Dados(Of frmDadRes)(-50, Sub(D)
                                     D.TxtNome.Text = "Oros"
                                     D.TxtQreg.Text = "2.5"
                                     ' The cell at row 10, column 0 of the conditions sheet ends
                                     ' up in Qual_ConcTemp.
                                     D.sprCond.Sheets(0).Cells(10, 0).Value = 25
                                 End Sub)
        Assert.Empty(Avisos)
        Assert.Equal("Oros|2.5|25.0", Sql("SELECT Nome||'|'||Qreg||'|'||Qual_ConcTemp FROM Tk_Res_FEA"))
        Assert.Equal(0L, Sql("SELECT COUNT(*) FROM Aloca_ResulDem"))
    End Sub

    ''' The volume and the aeration are saved even when they are the only values changed.
    <Fact>
    Public Sub DadosDoReservatorio_SoVolumeEAeracaoTambemSaoGravados()
        Dados(Of frmDadRes)(-50, Sub(D)
                                     D.txtVolRes.Text = "1900"
                                     D.txtCoefAerDiss.Text = "30"
                                 End Sub)
        Assert.Empty(Avisos)
        ' Both values are written even though the name and the other fields are left unchanged.
        Assert.Equal("1900.0|30.0", Sql("SELECT Volume||'|'||Qual_CoefAeracao FROM Tk_Res_FEA"))
    End Sub

    ''' A volume that is not a number is refused and the dialog stays open to mend it.
    <Fact>
    Public Sub DadosDoReservatorio_VolumeInvalidoMantemODialogo()
        Assert.False(Dados(Of frmDadRes)(-50, Sub(D)
                                                  D.TxtNome.Text = "Oros"
                                                  D.txtVolRes.Text = "muito"
                                              End Sub))
        Assert.Equal({"Aviso"}, Avisos)
        ' The name stays Res_1, so the refused dialog wrote nothing.
        Assert.Equal("Res_1", Sql("SELECT Nome FROM Tk_Res_FEA"))
    End Sub

    <Fact>
    Public Sub DadosDaDemanda_RetornoEmPorcentoGravaVazaoEPonto()
        Dados(Of frmDadDem)(50, Sub(D)
                                    D.TxtNome.Text = "Irrigacao"
                                    D.TxtDem.Text = "2"
                                    D.TxtDemPrior.Text = "3"
                                    D.txtLanc.Text = "25"
                                    D.cboPtoLanc.SelectedItem = "No_1"
                                End Sub)
        Assert.Empty(Avisos)
        ' The return of 25 percent on a demand of 2 is stored as the flow 0.5 (2 × 25 / 100). The
        ' chosen node No_1 is stored as its point number 2, the order in which it was drawn.
        Assert.Equal("Irrigacao|2.0|3|0.5|2", Sql("SELECT Nome||'|'||Dem||'|'||DemPrior||'|'||Lanc||'|'||PtoLanc FROM Tk_Dem_FEA"))
        Assert.Equal(0L, Sql("SELECT COUNT(*) FROM Aloca_ResulDem"))
    End Sub

    ''' A return with no discharge point is refused and the dialog stays open to mend it.
    <Fact>
    Public Sub DadosDaDemanda_RetornoSemPontoMantemODialogo()
        ' Only the return is set; cboPtoLanc is left without a point.
        Assert.False(Dados(Of frmDadDem)(50, Sub(D) D.txtLanc.Text = "20"))
        Assert.Equal({"Aviso"}, Avisos)
        ' The earlier result survives because nothing was saved.
        Assert.Equal(1L, Sql("SELECT COUNT(*) FROM Aloca_ResulDem"))
    End Sub

    ''' Dados Globais (BtnDadGlob): the elements Nomes chosen in the list Lista, then BotDados, whose
    ''' grid (Comum_FrDados) gets Edita (a user's typing) and Ok; a grid that stays open (a value
    ''' refused) is left by Cancel and gives False. The top window is answered first.
    Private Function DadosGlobais(ByVal Lista As Func(Of frmDefDados, ListBox), ByVal BotDados As Func(Of frmDefDados, Button),
                                  ByVal Nomes As String(), ByVal Edita As Action(Of DataGridView)) As Boolean
        ' Etapa goes from 0 to 1 when the elements are chosen and BotDados is queued. It goes from
        ' 1 to 2 when the grid is edited and its Ok is queued. It goes from 2 to 3 when
        ' frmDefDados shows again and is left by botSair. The assertion at the end needs 3.
        Dim Etapa As Integer = 0, Recusado As Boolean = False
        Dialogos(Sub(D)
                     If D IsNot Application.OpenForms.Cast(Of Form)().Last(Function(X) X.Modal AndAlso X.Visible) Then Return
                     Dim Grade = TryCast(D, Comum.Comum_FrDados)
                     Dim Def = TryCast(D, frmDefDados)
                     If Def IsNot Nothing AndAlso Etapa = 0 Then
                         For Each N As String In Nomes
                             ' Each name must be in the list, since IndexOf returns -1 otherwise
                             ' and SetSelected then throws.
                             Lista(Def).SetSelected(Lista(Def).Items.IndexOf(N), True)
                         Next
                         ' The pages that hold the button, opened as the user would.
                         Dim C As Control = BotDados(Def)
                         ' Walks up from the button to the form, selecting each TabPage in its
                         ' TabControl, so every enclosing page is opened.
                         Do Until C Is Def
                             If TypeOf C Is TabPage Then CType(C.Parent, TabControl).SelectedTab = CType(C, TabPage)
                             C = C.Parent
                         Loop
                         Etapa = 1
                         Def.BeginInvoke(New Action(AddressOf BotDados(Def).PerformClick))
                     ElseIf Def IsNot Nothing AndAlso Etapa = 2 Then
                         Etapa = 3
                         ' frmDefDados is back on top after the grid closed, so the run ends here.
                         Def.botSair.PerformClick()
                     ElseIf Grade IsNot Nothing AndAlso Etapa = 1 Then
                         ' Edita gets the DataGridView hosted in the spread control. Its indexer
                         ' takes (column, row).
                         Edita(Grade.sprDados.Controls.OfType(Of DataGridView)().First())
                         Etapa = 2
                         Grade.BeginInvoke(New Action(AddressOf Grade.botOk.PerformClick))
                     ElseIf Grade IsNot Nothing Then
                         ' Seeing the grid again after step 1 means its Ok was refused.
                         Recusado = True
                         Grade.botCanc.PerformClick()
                     ElseIf Def Is Nothing Then
                         Anota(Avisos, D)
                     End If
                 End Sub, Sub() Botao(F.BtnDadGlob))
        Assert.Equal(3, Etapa)
        Return Not Recusado
    End Function

    <Fact>
    Public Sub DadosGlobais_DemandasEditadasNaGradeSaoGravadas()
        ' A second demand at (80,0) becomes Dem_2.
        Botao(F.botDem) : Clique(80, 0)
        Botao(F.BtnPointer)
        F.GIS.SaveAll()

        Assert.True(DadosGlobais(Function(D) D.lstDefDem, Function(D) D.botDadosDem, {"Dem_1", "Dem_2"},
                                 Sub(G)
                                     ' Column 0, row 1 is Dem_2's demand, set to 3. Column 1, row
                                     ' 1 is its priority, set to 2.
                                     G(0, 1).Value = "3"
                                     G(1, 1).Value = "2"
                                 End Sub))

        Assert.Empty(Avisos)
        Assert.Equal("3.0|2", Sql("SELECT Dem||'|'||DemPrior FROM Tk_Dem_FEA WHERE Nome = 'Dem_2'"))
        ' Dem_1 keeps its defaults, demand 0.0 and priority 1.
        Assert.Equal("0.0|1", Sql("SELECT Dem||'|'||DemPrior FROM Tk_Dem_FEA WHERE Nome = 'Dem_1'"))
        Assert.Equal(0L, Sql("SELECT COUNT(*) FROM Aloca_ResulDem"))
    End Sub

    <Fact>
    Public Sub DadosGlobais_LancamentoMaiorQueADemandaERecusado()
        Dim Ok As Boolean = DadosGlobais(Function(D) D.lstDefDem, Function(D) D.botDadosDem, {"Dem_1"},
                                         Sub(G)
                                             ' In row 0, column 0 gets the demand 2, column 2 a
                                             ' return of 3 and column 3 the point No_1. A return
                                             ' of 3 is larger than the demand of 2.
                                             G(0, 0).Value = "2"
                                             G(2, 0).Value = "3"
                                             G(3, 0).Value = "No_1"
                                         End Sub)

        Assert.False(Ok)
        Assert.Equal({"Aviso"}, Avisos)
        ' The demand and the return stay 0.0, so the refused grid wrote nothing.
        Assert.Equal("0.0|0.0", Sql("SELECT Dem||'|'||Lanc FROM Tk_Dem_FEA"))
        Assert.Equal(1L, Sql("SELECT COUNT(*) FROM Aloca_ResulDem"))
    End Sub

    ''' Definições Gerais (BtnDG): Preenche fills frmDefGerais, which then gets Ok.
    Private Sub DefinicoesGerais(ByVal Preenche As Action(Of frmDefGerais))
        Dim Feito As Boolean = False
        Dialogos(Sub(D)
                     If TypeOf D Is frmDefGerais AndAlso Not Feito Then
                         Feito = True
                         Preenche(CType(D, frmDefGerais))
                         ' Ok is queued so that it runs after this handler returns.
                         D.BeginInvoke(New Action(AddressOf CType(D, frmDefGerais).botOk.PerformClick))
                     ElseIf Not TypeOf D Is frmDefGerais Then
                         Anota(Avisos, D)
                     End If
                 End Sub, Sub() Botao(F.BtnDG))
        Assert.True(Feito)
    End Sub

    <Fact>
    Public Sub DefinicoesGerais_MotorEvolutivoEParametrosVaoParaTkG()
        ' A link result is added, which changing the settings is expected to delete.
        BancoDeTeste.Executa(WorkBco, "INSERT INTO Qual_ResulLnk (NumLnk) VALUES (1)")
        DefinicoesGerais(Sub(D)
                             D.rdNaoLinear.Checked = True
                             ' ToString uses the current culture's decimal separator, as a user
                             ' would type it.
                             D.txtF.Text = (0.8).ToString()
                             D.txtCR.Text = (0.3).ToString()
                             D.txtMaxGen.Text = "300"
                             D.cboEstrategia.SelectedIndex = 5
                             D.chkAutoPopSize.Checked = False
                             D.txtPopSize.Text = "40"
                             D.chkConsiderarRestricoesLInks.Checked = False
                             D.chkColi.Checked = True
                         End Sub)
        Assert.Empty(Avisos)
        Assert.False(Tk_G.FlagUsaOFK)
        Assert.Equal(0.8F, Tk_G.DE_F)
        Assert.Equal(0.3F, Tk_G.DE_CR)
        ' Strategy index 5 in the combo box is stored as 6, one above the list index.
        Assert.Equal({300, 6, 40}, {Tk_G.DE_MaxGen, Tk_G.DE_Strategy, Tk_G.DE_PopSize})
        Assert.False(Tk_G.DE_AutoPopSize)
        Assert.False(Tk_G.DE_RestricoesLinks)
        Assert.True(Tk_G.Qual_CalcColi)
        Assert.True(flagPrecisaSalvar)
        Assert.Equal(0L, Sql("SELECT COUNT(*) FROM Qual_ResulLnk"))
    End Sub

    ''' Ok with nothing changed keeps the settings and the results.
    <Fact>
    Public Sub DefinicoesGerais_OkSemMudarNadaMantemOsResultados()
        ' The flag is cleared first, so True afterwards could only come from this Ok.
        flagPrecisaSalvar = False
        DefinicoesGerais(Sub(D)
                         End Sub)
        Assert.Empty(Avisos)
        Assert.False(flagPrecisaSalvar)
        Assert.Equal(1L, Sql("SELECT COUNT(*) FROM Qual_ResulPto"))
    End Sub

    <Fact>
    Public Sub Classes_MostraOsLimitesDeQualClasses()
        Dim Valor As Object = Nothing, Vazia As String = Nothing
        Dialogos(Sub(D)
                     If TypeOf D Is frmDefGerais Then
                         ' On the first visit Classes is opened. Once Valor has been read, the
                         ' visit after frmClasses closes cancels frmDefGerais.
                         If Valor Is Nothing Then D.BeginInvoke(New Action(AddressOf CType(D, frmDefGerais).botClasses.PerformClick)) Else CType(D, frmDefGerais).botCancelar.PerformClick()
                     ElseIf TypeOf D Is frmClasses Then
                         With CType(D, frmClasses).sprClasses.Sheets(0)
                             Valor = .Cells(2, 1).Value
                             ' Text is the displayed string, so a blank cell compares equal to the
                             ' empty string.
                             Vazia = .Cells(0, 4).Text
                         End With
                         ' Closing frmClasses brings frmDefGerais back on top, where the branch
                         ' above cancels it.
                         CType(D, frmClasses).botSair.PerformClick()
                     Else
                         Anota(Avisos, D)
                     End If
                 End Sub, Sub() Botao(F.BtnDG))
        Assert.Empty(Avisos)
        ' Row 2 is DBO and column 1 class 1; a zero limit shows blank.
        Assert.Equal(CDbl(Sql("SELECT ConcDBO FROM Qual_Classes WHERE Classe = 1")), CDbl(Valor), 6)
        Assert.Equal("", Vazia)
    End Sub
End Class
