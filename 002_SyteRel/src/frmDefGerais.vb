''' <summary>
''' Edits the general model settings held in SyteRel.Comum.Comum_MdVariaveis.Tk_G. Load copies
''' eleven concentration values into column 0 of the sprCond grid, and copies the calculation flags,
''' velocity mode, OFK choice and DE_ parameters into check boxes, radio buttons, text boxes and the
''' strategy combo. After loading, change handlers set MudouValor. FormClosing is the only place
''' values go back: it validates the grid, writes the controls into Tk_G, raises flagPrecisaSalvar
''' and calls ApagaResultados(2), or cancels the close to keep the dialog open.
''' </summary>
Public Class frmDefGerais
    ''' <summary>
    ''' FormClosing recomputes this from DialogResult, so the values stored by the Ok and Cancel
    ''' click handlers are overwritten before they are read.
    ''' </summary>
    Private ClicouBtnOk As Boolean
    Private EstaCarregando As Boolean
    ''' <summary>
    ''' Set by the grid, check box, speed, model and F/CR text handlers. The MaxGen and PopSize
    ''' boxes, the strategy combo, and the auto size and link restriction check boxes have no
    ''' handler here, so changing only those and pressing OK writes nothing.
    ''' </summary>
    Private MudouValor As Boolean

    Private Sub botCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles botCancelar.Click
        ClicouBtnOk = False
    End Sub

    Private Sub botClasses_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles botClasses.Click
        ' Opens the classes dialog modally and disposes it once it returns; nothing here sets
        ' MudouValor, so work done in that dialog does not trigger the write-back on close.
        Dim f As New frmClasses
        f.ShowDialog()
        f.Dispose()
    End Sub


    Private Sub botOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles botOk.Click
        ClicouBtnOk = True
    End Sub

    Private Sub Chk_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAlgas.CheckedChanged, chkColi.CheckedChanged, chkDBO.CheckedChanged, chkFosf.CheckedChanged, chkNitro.CheckedChanged, chkOD.CheckedChanged, chkTDS.CheckedChanged
        If EstaCarregando = True Then Exit Sub
        MudouValor = True
    End Sub

    Private Sub Qual_frmDefGerais_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try

            ' Settings are written only when OK was pressed and a handler flagged a change.
            ' Cancel, or OK with nothing flagged, closes without touching Tk_G.
            ' Mono raises FormClosing before the Ok button's Click, whose flag would outlast a refused Ok, so the DialogResult alone marks an Ok close.
            ClicouBtnOk = (DialogResult = DialogResult.OK)
            If ClicouBtnOk = True And MudouValor = True Then
                ClicouBtnOk = False
                With sprCond.Sheets(0)
                    ' Every row of column 0 is checked before anything is written, so a rejected
                    ' value leaves Tk_G untouched; for example, text "abc" in row 3 shows the
                    ' warning, activates cell (3,0) and cancels the close so the user can correct
                    ' it.
                    For K As Integer = 0 To .RowCount - 1
                        If PelsaVex.Uteis.FuncoesComuns.IsNumeric(.Cells(K, 0).Text) = False Then
                            MessageBox.Show("O valor da condição natural não é válido.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            sprCond.Focus()
                            .SetActiveCell(K, 0)
                            e.Cancel = True
                            Exit Sub
                        End If
                    Next
                End With


                With SyteRel.Comum.Comum_MdVariaveis.Tk_G
                    ' Rows 0 to 10 map to fixed fields in the same order Load uses, so reordering
                    ' grid rows means changing both lists together; the cell Value is stored, not
                    ' the Text that was validated.
                    .Qual_ConcColi = sprCond.Sheets(0).Cells(0, 0).Value
                    .Qual_ConcFosf = sprCond.Sheets(0).Cells(1, 0).Value
                    .Qual_ConcDBO = sprCond.Sheets(0).Cells(2, 0).Value
                    .Qual_ConcOD = sprCond.Sheets(0).Cells(3, 0).Value
                    .Qual_ConcTDS = sprCond.Sheets(0).Cells(4, 0).Value
                    .Qual_ConcAlgas = sprCond.Sheets(0).Cells(5, 0).Value
                    .Qual_ConcNitro = sprCond.Sheets(0).Cells(6, 0).Value
                    .Qual_ConcAmonia = sprCond.Sheets(0).Cells(7, 0).Value
                    .Qual_ConcNitri = sprCond.Sheets(0).Cells(8, 0).Value
                    .Qual_ConcNitra = sprCond.Sheets(0).Cells(9, 0).Value
                    .Qual_ConcTemp = sprCond.Sheets(0).Cells(10, 0).Value

                    .Qual_CalcColi = chkColi.Checked
                    .Qual_CalcFosf = chkFosf.Checked
                    .Qual_CalcDBO = chkDBO.Checked
                    .Qual_CalcOD = chkOD.Checked
                    .Qual_CalcTDS = chkTDS.Checked
                    .Qual_CalcAlgas = chkAlgas.Checked
                    .Qual_CalcNitro = chkNitro.Checked
                    ' Only rbtnAuto is read because Load sets rbtnManu to its opposite.
                    .Qual_CalcVeloc = rbtnAuto.Checked

                    ' Text is converted implicitly to the numeric fields; text that cannot convert
                    ' throws into the Catch below, which cancels the close, while the fields
                    ' assigned above it already hold their new values.
                    .DE_F = txtF.Text
                    .DE_CR = txtCR.Text
                    .DE_MaxGen = txtMaxGen.Text
                    ' The combo index is zero based and the stored strategy one based: index 2
                    ' saves 3, and Load subtracts 1 again.
                    .DE_Strategy = cboEstrategia.SelectedIndex + 1
                    .DE_RestricoesLinks = chkConsiderarRestricoesLInks.Checked
                    .DE_PopSize = txtPopSize.Text
                    .DE_AutoPopSize = chkAutoPopSize.Checked

                    If rdOFK.Checked = True Then
                        .FlagUsaOFK = True
                    Else
                        .FlagUsaOFK = False
                    End If

                End With
                ' Reached only after a complete write, marking the project as needing a save
                ' before ApagaResultados is called with 2.
                SyteRel.Comum.Comum_MdVariaveis.flagPrecisaSalvar = True
                SyteRel.Comum.Comum_MdRotinas.ApagaResultados(2)
            End If

        Catch ex As Exception
            MessageBox.Show("Erro na Rotina Qual_frmDefGerais_FormClosing." & Environment.NewLine & ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Cancelling keeps the form open after any error in validation or write-back.
            ClicouBtnOk = False
            e.Cancel = True
        End Try


    End Sub


    Private Sub Qual_frmDefGerais_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Suppresses the change flag in the grid, check box, speed, model and text handlers while
        ' the controls are filled from Tk_G.
        EstaCarregando = True
        MudouValor = False
        ClicouBtnOk = False
        Try
            ' The sheet is built first so the cells filled below exist.
            Qual_modRotinas.MontaPlanLancTratCond(Me.sprCond.Sheets(0), 4)

            With SyteRel.Comum.Comum_MdVariaveis.Tk_G
                With sprCond.Sheets(0)
                    .Cells(0, 0).Value = SyteRel.Comum.Comum_MdVariaveis.Tk_G.Qual_ConcColi
                    .Cells(1, 0).Value = SyteRel.Comum.Comum_MdVariaveis.Tk_G.Qual_ConcFosf
                    .Cells(2, 0).Value = SyteRel.Comum.Comum_MdVariaveis.Tk_G.Qual_ConcDBO
                    .Cells(3, 0).Value = SyteRel.Comum.Comum_MdVariaveis.Tk_G.Qual_ConcOD
                    .Cells(4, 0).Value = SyteRel.Comum.Comum_MdVariaveis.Tk_G.Qual_ConcTDS
                    .Cells(5, 0).Value = SyteRel.Comum.Comum_MdVariaveis.Tk_G.Qual_ConcAlgas
                    .Cells(6, 0).Value = SyteRel.Comum.Comum_MdVariaveis.Tk_G.Qual_ConcNitro
                    .Cells(7, 0).Value = SyteRel.Comum.Comum_MdVariaveis.Tk_G.Qual_ConcAmonia
                    .Cells(8, 0).Value = SyteRel.Comum.Comum_MdVariaveis.Tk_G.Qual_ConcNitri
                    .Cells(9, 0).Value = SyteRel.Comum.Comum_MdVariaveis.Tk_G.Qual_ConcNitra
                    .Cells(10, 0).Value = SyteRel.Comum.Comum_MdVariaveis.Tk_G.Qual_ConcTemp
                End With
                chkColi.Checked = SyteRel.Comum.Comum_MdVariaveis.Tk_G.Qual_CalcColi
                chkFosf.Checked = SyteRel.Comum.Comum_MdVariaveis.Tk_G.Qual_CalcFosf
                chkDBO.Checked = SyteRel.Comum.Comum_MdVariaveis.Tk_G.Qual_CalcDBO
                chkOD.Checked = SyteRel.Comum.Comum_MdVariaveis.Tk_G.Qual_CalcOD
                chkTDS.Checked = SyteRel.Comum.Comum_MdVariaveis.Tk_G.Qual_CalcTDS
                chkAlgas.Checked = SyteRel.Comum.Comum_MdVariaveis.Tk_G.Qual_CalcAlgas
                chkNitro.Checked = SyteRel.Comum.Comum_MdVariaveis.Tk_G.Qual_CalcNitro
                rbtnAuto.Checked = SyteRel.Comum.Comum_MdVariaveis.Tk_G.Qual_CalcVeloc
                rbtnManu.Checked = Not rbtnAuto.Checked

                rdNaoLinear.Checked = Not .FlagUsaOFK
                rdOFK.Checked = .FlagUsaOFK

                ' F and CR show two decimals (0.5 becomes "0.50") and MaxGen and PopSize show
                ' whole numbers; these are the strings FormClosing converts back.
                txtCR.Text = .DE_CR.ToString("0.00")
                txtF.Text = .DE_F.ToString("0.00")
                txtMaxGen.Text = .DE_MaxGen.ToString("0")
                txtPopSize.Text = .DE_PopSize.ToString("0")
                cboEstrategia.SelectedIndex = .DE_Strategy - 1
                chkAutoPopSize.Checked = .DE_AutoPopSize
                ' Called directly because assigning an unchanged Checked value raises no event,
                ' and txtPopSize's enabled state must still match the check box.
                chkAutoPopSize_CheckedChanged(sender, e)
                chkConsiderarRestricoesLInks.Checked = .DE_RestricoesLinks


            End With
            ' Reached only when loading succeeds; after an error the flag stays True while the
            ' form closes.
            EstaCarregando = False

        Catch ex As Exception
            MessageBox.Show("Erro na Rotina Qual_frmDefGerais_Load." & Environment.NewLine & ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Closing here runs FormClosing, which finds no OK DialogResult and writes nothing.
            Me.Close()
        End Try

    End Sub

    Private Sub Rbtn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtnAuto.CheckedChanged, rbtnManu.CheckedChanged
        If EstaCarregando = True Then Exit Sub
        MudouValor = True
    End Sub

    Private Sub Spr_Change(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.ChangeEventArgs) Handles sprCond.Change
        If EstaCarregando = True Then Exit Sub

        MudouValor = True
    End Sub

    Private Sub Spr_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles sprCond.KeyDown
        ' Unlike the other handlers, this one ignores EstaCarregando and fires on any key,
        ' including arrow keys, so moving around the grid is enough to enable the write-back on
        ' OK.
        MudouValor = True
    End Sub
    Private Sub rd_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdOFK.CheckedChanged, rdNaoLinear.CheckedChanged
        If EstaCarregando = True Then Exit Sub
        MudouValor = True
    End Sub

    ''' <summary>
    ''' Handles only txtF and txtCR.
    ''' </summary>
    Private Sub txtF_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtF.TextChanged, txtCR.TextChanged
        If EstaCarregando = True Then Exit Sub
        MudouValor = True
    End Sub

    Private Sub chkAutoPopSize_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutoPopSize.CheckedChanged

        ' A checked auto size disables txtPopSize, though FormClosing still saves its text to
        ' DE_PopSize.
        If chkAutoPopSize.Checked = True Then
            txtPopSize.Enabled = False
        Else
            txtPopSize.Enabled = True
        End If

    End Sub

    Private Sub frmDefGerais_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LocationChanged

    End Sub
End Class
