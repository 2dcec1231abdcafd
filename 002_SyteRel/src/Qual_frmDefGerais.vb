' Lets the user edit the general water-quality settings kept in Tk_G: eleven concentrations in
' column 0 of the grid, seven calculation flags in check boxes, and the velocity mode in two radio
' buttons. Load copies Tk_G into the controls, and the change handlers note any user edit.
' FormClosing writes the controls back to Tk_G only when OK was clicked and something changed. It
' then marks the project as needing a save and clears the dependent results.
Imports SyteRel.Comum.Comum_MdVariaveis
Imports SyteRel.Comum.Comum_MdRotinas

Public Class Qual_frmDefGerais
    ''' <summary>
    ''' ClicouBtnOk is set by OK and cleared by Cancel; EstaCarregando mutes the change handlers
    ''' while Load fills the controls; MudouValor records any user edit since Load.
    ''' </summary>
    Private ClicouBtnOk, EstaCarregando, MudouValor As Boolean

    Private Sub botCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles botCancelar.Click
        ' With this cleared, FormClosing skips the write-back, so Tk_G keeps its values.
        ClicouBtnOk = False
    End Sub

    Private Sub botClasses_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles botClasses.Click
        ' Using disposes the dialog once ShowDialog returns.
        Using frm As New frmClasses
            frm.ShowDialog()
        End Using
    End Sub

    Private Sub botOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles botOk.Click
        ClicouBtnOk = True
    End Sub

    Private Sub Chk_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAlgas.CheckedChanged, chkColi.CheckedChanged, chkDBO.CheckedChanged, chkFosf.CheckedChanged, chkNitro.CheckedChanged, chkOD.CheckedChanged, chkTDS.CheckedChanged
        ' Without this guard, the values Load assigns would count as user edits.
        If EstaCarregando Then Exit Sub
        MudouValor = True
    End Sub

    Private Sub Qual_frmDefGerais_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' If nothing changed, nothing is written back, even after OK, so saved results are
            ' kept.
            If ClicouBtnOk And MudouValor Then
                ' This is reset before validating. If the close is cancelled below, a later close
                ' through the window's close box will not commit unless OK is pressed again.
                ClicouBtnOk = False
                'valida grid de condição
                With sprCond.Sheets(0)
                    ' Every row's text must be numeric. The first bad row gets focus, and the
                    ' close is cancelled so the user can correct it.
                    For i As Integer = 0 To (.RowCount - 1)
                        If Not PelsaVex.Uteis.FuncoesComuns.IsNumeric(.Cells(i, 0).Text) Then
                            MessageBox.Show("O valor da condição natural não é válido.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            sprCond.Focus()
                            .SetActiveCell(i, 0)
                            e.Cancel = True
                            Exit Sub
                        End If
                    Next
                End With

                With Tk_G
                    ' Rows 0 to 10 map to fixed fields, and this order must match the one used in
                    ' Load.
                    .Qual_ConcColi = CSng(sprCond.Sheets(0).Cells(0, 0).Value)
                    .Qual_ConcFosf = CSng(sprCond.Sheets(0).Cells(1, 0).Value)
                    .Qual_ConcDBO = CSng(sprCond.Sheets(0).Cells(2, 0).Value)
                    .Qual_ConcOD = CSng(sprCond.Sheets(0).Cells(3, 0).Value)
                    .Qual_ConcTDS = CSng(sprCond.Sheets(0).Cells(4, 0).Value)
                    .Qual_ConcAlgas = CSng(sprCond.Sheets(0).Cells(5, 0).Value)
                    .Qual_ConcNitro = CSng(sprCond.Sheets(0).Cells(6, 0).Value)
                    .Qual_ConcAmonia = CSng(sprCond.Sheets(0).Cells(7, 0).Value)
                    .Qual_ConcNitri = CSng(sprCond.Sheets(0).Cells(8, 0).Value)
                    .Qual_ConcNitra = CSng(sprCond.Sheets(0).Cells(9, 0).Value)
                    .Qual_ConcTemp = CSng(sprCond.Sheets(0).Cells(10, 0).Value)

                    .Qual_CalcColi = chkColi.Checked
                    .Qual_CalcFosf = chkFosf.Checked
                    .Qual_CalcDBO = chkDBO.Checked
                    .Qual_CalcOD = chkOD.Checked
                    .Qual_CalcTDS = chkTDS.Checked
                    .Qual_CalcAlgas = chkAlgas.Checked
                    .Qual_CalcNitro = chkNitro.Checked

                    ' Only the automatic option is stored; manual is its inverse.
                    .Qual_CalcVeloc = rbtnAuto.Checked
                End With

                flagPrecisaSalvar = True

                ' The results are cleared because they were computed from the old settings.
                ApagaResultados(enuQualidade.enuGerais)
            End If
        Catch ex As Exception
            MessageBox.Show("Erro na Rotina Qual_frmDefGerais_FormClosing." & Environment.NewLine & ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ClicouBtnOk = False
            ' On any error the form stays open, and ClicouBtnOk was reset above, so a retry needs
            ' OK again.
            e.Cancel = True
        End Try
    End Sub

    Private Sub Qual_frmDefGerais_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' These flags are reset on every load, so each opening starts unchanged.
        EstaCarregando = True
        MudouValor = False
        ClicouBtnOk = False
        Try
            Qual_modRotinas.MontaPlanLancTratCond(sprCond.Sheets(0), 4)
            With Tk_G
                sprCond.Sheets(0).Cells(0, 0).Value = .Qual_ConcColi
                sprCond.Sheets(0).Cells(1, 0).Value = .Qual_ConcFosf
                sprCond.Sheets(0).Cells(2, 0).Value = .Qual_ConcDBO
                sprCond.Sheets(0).Cells(3, 0).Value = .Qual_ConcOD
                sprCond.Sheets(0).Cells(4, 0).Value = .Qual_ConcTDS
                sprCond.Sheets(0).Cells(5, 0).Value = .Qual_ConcAlgas
                sprCond.Sheets(0).Cells(6, 0).Value = .Qual_ConcNitro
                sprCond.Sheets(0).Cells(7, 0).Value = .Qual_ConcAmonia
                sprCond.Sheets(0).Cells(8, 0).Value = .Qual_ConcNitri
                sprCond.Sheets(0).Cells(9, 0).Value = .Qual_ConcNitra
                sprCond.Sheets(0).Cells(10, 0).Value = .Qual_ConcTemp

                chkColi.Checked = .Qual_CalcColi
                chkFosf.Checked = .Qual_CalcFosf
                chkDBO.Checked = .Qual_CalcDBO
                chkOD.Checked = .Qual_CalcOD
                chkTDS.Checked = .Qual_CalcTDS
                chkAlgas.Checked = .Qual_CalcAlgas
                chkNitro.Checked = .Qual_CalcNitro

                rbtnAuto.Checked = .Qual_CalcVeloc
                ' This keeps the two options consistent whatever the stored value.
                rbtnManu.Checked = Not rbtnAuto.Checked
            End With

            ' This runs only on success. After a failure the form closes, and the guard stays
            ' raised.
            EstaCarregando = False
        Catch ex As Exception
            MessageBox.Show("Erro na Rotina Qual_frmDefGerais_Load." & Environment.NewLine & ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
        End Try
    End Sub

    Private Sub Rbtn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtnAuto.CheckedChanged, rbtnManu.CheckedChanged
        If EstaCarregando Then Exit Sub
        MudouValor = True
    End Sub

    Private Sub Spr_Change(ByVal sender As System.Object, ByVal e As FarPoint.Win.Spread.ChangeEventArgs) Handles sprCond.Change
        If EstaCarregando Then Exit Sub
        MudouValor = True
    End Sub

    Private Sub Spr_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles sprCond.KeyDown
        ' There is no loading guard here: any key pressed in the grid counts as a change, even if
        ' no cell value ends up different.
        MudouValor = True
    End Sub
End Class
