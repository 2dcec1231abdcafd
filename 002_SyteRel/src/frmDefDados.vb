''' <summary>
''' Lets the user pick network elements from lists, in quality-result and allocation-result tab
''' sets, and opens Comum.Comum_FrDados to display their data. Two Load handlers run the same four
''' queries against the NomeTabela(1..4) &amp; "_FEA" tables and fill two lists per table, one for
''' each tab set. When a "Dados" button is pressed, its handler stores the data kind in
''' Comum_MdVariaveis.Dados. It then stores the selection count in TotDados and the selected names
''' and numbers in VarDados, and shows the data form modally. These shared module variables are the
''' only channel to that form, so they must be set before ShowDialog.
''' </summary>
Public Class frmDefDados

    Private Sub BotDadosQ_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles botDadosResQ.Click, botDadosDemQ.Click, botDadosPasQ.Click, botDadosLnkQ.Click

        Dim lst As ListBox

        ' Sized for the largest option group, the five link buttons; the Res group uses only slot
        ' 0.
        Dim RadioBot(4) As RadioButton
        lst = Nothing

        Dim i As Integer
        Dim TipoAx As Integer = 0

        ' One handler serves four buttons, so the sender's name picks the list, the data kind and
        ' the element type.
        Select Case CType(sender, Button).Name

            Case botDadosResQ.Name
                lst = lstDefResQ
                RadioBot(0) = rbotRes0                          ' Res
                ' The reservoir tab has one option, so Dados is fixed here without checking any
                ' button.
                Comum.Comum_MdVariaveis.Dados = Comum.Comum_MdVariaveis.DadGlo.QualRes_CondIni
                TipoAx = 2

            Case botDadosDemQ.Name
                lst = lstDefDemQ
                RadioBot(0) = rbotDem0                          ' Dem
                RadioBot(1) = rbotDem1
                ' Finds the first checked option. If none is checked, i ends at 2, no Case
                ' matches, and Dados keeps whatever value an earlier call left in it.
                For i = 0 To 1
                    If RadioBot(i).Checked Then Exit For
                Next
                Select Case i
                    Case 0
                        Comum.Comum_MdVariaveis.Dados = Comum.Comum_MdVariaveis.DadGlo.QualDem_Lanc
                    Case 1
                        Comum.Comum_MdVariaveis.Dados = Comum.Comum_MdVariaveis.DadGlo.QualDem_Trat
                End Select
                ' TipoAx uses the same numbering as NomeTabela in the Load handlers: 1 Pas, 2 Res,
                ' 3 Dem, 4 Lnk.
                TipoAx = 3

            Case botDadosPasQ.Name
                lst = lstDefPasQ
                RadioBot(0) = rbotPas0Q                          ' Pas
                RadioBot(1) = rbotPas1Q
                For i = 0 To 1
                    If RadioBot(i).Checked Then Exit For
                Next
                Select Case i
                    Case 0
                        Comum.Comum_MdVariaveis.Dados = Comum.Comum_MdVariaveis.DadGlo.QualPas_Lanc
                    Case 1
                        Comum.Comum_MdVariaveis.Dados = Comum.Comum_MdVariaveis.DadGlo.QualPas_Trat
                End Select
                TipoAx = 1

            Case botDadosLnkQ.Name
                lst = lstDefLnkQ
                RadioBot(0) = rbotLnk0                          ' Lnk
                RadioBot(1) = rbotLnk1
                RadioBot(2) = rbotLnk2
                RadioBot(3) = rbotLnk3
                RadioBot(4) = rbotLnk4
                ' Same search over five link options; with none checked, i ends at 5 and Dados is
                ' left unchanged.
                For i = 0 To 4
                    If RadioBot(i).Checked Then Exit For
                Next
                Select Case i
                    Case 0
                        Comum.Comum_MdVariaveis.Dados = Comum.Comum_MdVariaveis.DadGlo.QualLnk_Carac
                    Case 1
                        Comum.Comum_MdVariaveis.Dados = Comum.Comum_MdVariaveis.DadGlo.QualLnk_ColiFosf
                    Case 2
                        Comum.Comum_MdVariaveis.Dados = Comum.Comum_MdVariaveis.DadGlo.QualLnk_DBOOD
                    Case 3
                        Comum.Comum_MdVariaveis.Dados = Comum.Comum_MdVariaveis.DadGlo.QualLnk_Algas
                    Case 4
                        Comum.Comum_MdVariaveis.Dados = Comum.Comum_MdVariaveis.DadGlo.QualLnk_Nitro
                End Select
                TipoAx = 4

        End Select

        ' The selection is walked twice: first to count it, so VarDados can be sized, then to fill
        ' it.
        Comum.Comum_MdVariaveis.TotDados = 0
        With lst
            For i = 0 To .Items.Count - 1
                If .GetSelected(i) Then
                    Comum.Comum_MdVariaveis.TotDados = Comum.Comum_MdVariaveis.TotDados + 1
                End If
            Next
        End With

        ' With nothing selected, the data form is not opened and the shared arrays keep their
        ' previous contents.
        If Comum.Comum_MdVariaveis.TotDados = 0 Then
            MessageBox.Show("Para visualizar os dados é necessário escolher algum elemento.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' The upper bound is TotDados, so slots 0..TotDados exist and slot 0 is left empty. For
        ' example, items 0, 2 and 5 selected give TotDados = 3 and fill VarDados(1) to
        ' VarDados(3).
        ReDim Comum.Comum_MdVariaveis.VarDados(Comum.Comum_MdVariaveis.TotDados)

        Dim j As Integer = 0

        With lst
            For i = 0 To .Items.Count - 1
                If .GetSelected(i) Then
                    j += 1
                    With Comum.Comum_MdVariaveis.VarDados(j)
                        .NomeElemento = lst.Items.Item(i).ToString
                        ' Links are numbered separately from points (Pas, Res, Dem), so type 4
                        ' needs its own name-to-number lookup.
                        If TipoAx <> 4 Then
                            .NumElemento = Comum.Comum_MdRotinas.NomeToNumPonto(.NomeElemento)
                        Else
                            .NumElemento = Comum.Comum_MdRotinas.NomeToNumLink(.NomeElemento)
                        End If
                    End With
                End If
            Next
        End With

        ' The data form reads Dados, TotDados and VarDados set above. ShowDialog does not dispose
        ' the form, so Dispose is called after it closes.
        Dim frDist As Comum.Comum_FrDados
        frDist = New Comum.Comum_FrDados
        frDist.ShowDialog()
        frDist.Dispose()

    End Sub

    ''' <summary>
    ''' Fills the four quality lists and then sets the default options.
    ''' </summary>
    Private Sub Qual_frmDefDados_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim ErroMsg = "Erro na Rotina Qual_frmDefDados_Load." & System.Environment.NewLine

        Dim Cmd As OleDb.OleDbCommand = Nothing
        Dim cnx As OleDb.OleDbConnection = Nothing
        Dim rd As OleDb.OleDbDataReader = Nothing

        Try

            cnx = New OleDb.OleDbConnection(Comum.Comum_MdVariaveis.CnxString)
            cnx.Open()
            Dim i As Integer
            Dim lst As ListBox = Nothing

            ' i picks both the table, NomeTabela(i) & "_FEA", and the list that receives its
            ' names. For example, i = 4 sends rows to lstDefLnkQ.
            For i = 1 To 4
                Cmd = New OleDb.OleDbCommand("SELECT Nome FROM " & Comum.Comum_MdVariaveis.NomeTabela(i) & "_FEA", cnx)
                rd = Cmd.ExecuteReader
                With rd
                    While .Read()
                        Select Case i
                            Case 1
                                lst = Me.lstDefPasQ
                            Case 2
                                lst = Me.lstDefResQ
                            Case 3
                                lst = Me.lstDefDemQ
                            Case 4
                                lst = Me.lstDefLnkQ
                        End Select
                        ' Each row adds the Nome column as text; list order follows the order in
                        ' which the reader returns rows.
                        lst.Items.Add(.GetString(.GetOrdinal("Nome")))
                    End While
                    ' The reader is closed before the next command runs on the same connection,
                    ' because an OleDb connection allows only one open reader at a time.
                    .Close()
                    rd = Nothing
                End With
            Next

            Cmd.Dispose()
            cnx.Close()
            ' The first option of each group is checked, so the button handlers find a checked
            ' option whenever the user has not chosen one.
            rbotRes0.Checked = True
            rbotDem0.Checked = True
            rbotPas0Q.Checked = True
            rbotLnk0.Checked = True

        Catch Ex As Exception
            ' On any failure, open objects are closed, the message is shown and the form closes
            ' instead of showing partly filled lists.
            If rd IsNot Nothing Then rd.Close()
            If cnx IsNot Nothing Then cnx.Close()
            MessageBox.Show(ErroMsg & Ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Moves focus to the list on the chosen tab, so keyboard selection works there at once.
    ''' </summary>
    Private Sub tabDadosQ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tabDadosQ.Click

        Select Case tabDadosQ.SelectedTab.Name

            Case TabPage1.Name '"TabPage1"
                lstDefResQ.Focus()

            Case TabPage2.Name ' "TabPage2"
                lstDefDemQ.Focus()

            Case TabPage3.Name ' "TabPage3"
                lstDefPasQ.Focus()

            Case TabPage4.Name
                lstDefLnkQ.Focus()

        End Select

    End Sub

    ''' <summary>
    ''' Allocation tabs have no option groups, so each button maps to exactly one Dados value.
    ''' </summary>
    Private Sub botDados_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles botDadosRes.Click, botDadosDem.Click, botDadosPas.Click, botDadosLnk.Click

        Dim lst As ListBox

        lst = Nothing

        Dim i As Integer
        Dim j As Integer
        Dim TipoAx As Integer = 0

        Select Case CType(sender, Button).Name

            Case botDadosRes.Name
                lst = lstDefRes
                Comum.Comum_MdVariaveis.Dados = Comum.Comum_MdVariaveis.DadGlo.AlocaRes
                TipoAx = 2
            Case botDadosDem.Name
                lst = lstDefDem
                Comum.Comum_MdVariaveis.Dados = Comum.Comum_MdVariaveis.DadGlo.AlocaDem
                TipoAx = 3

            Case botDadosPas.Name
                lst = lstDefPas
                Comum.Comum_MdVariaveis.Dados = Comum.Comum_MdVariaveis.DadGlo.AlocaPas
                TipoAx = 1

            Case botDadosLnk.Name
                lst = lstDefLnk
                Comum.Comum_MdVariaveis.Dados = Comum.Comum_MdVariaveis.DadGlo.AlocaLnk
                TipoAx = 4

        End Select

        ' Same count-then-fill scheme as BotDadosQ_Click; i and j swap roles here, with i as the
        ' VarDados index.
        Comum.Comum_MdVariaveis.TotDados = 0
        With lst
            For i = 0 To .Items.Count - 1
                If .GetSelected(i) Then
                    Comum.Comum_MdVariaveis.TotDados = Comum.Comum_MdVariaveis.TotDados + 1
                End If
            Next
        End With

        If Comum.Comum_MdVariaveis.TotDados = 0 Then
            MessageBox.Show("Para visualizar os dados é necessário escolher algum elemento.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' Slot 0 stays empty and entries run from 1 to TotDados, matching the layout used by the
        ' quality buttons.
        ReDim Comum.Comum_MdVariaveis.VarDados(Comum.Comum_MdVariaveis.TotDados)

        i = 0

        With lst
            For j = 0 To .Items.Count - 1
                If .GetSelected(j) Then
                    i += 1
                    With Comum.Comum_MdVariaveis.VarDados(i)
                        .NomeElemento = lst.Items.Item(j).ToString
                        ' Type 4 (Lnk) uses the link lookup; other types use the point lookup.
                        If TipoAx <> 4 Then
                            .NumElemento = Comum.Comum_MdRotinas.NomeToNumPonto(.NomeElemento)
                        Else
                            .NumElemento = Comum.Comum_MdRotinas.NomeToNumLink(.NomeElemento)
                        End If
                    End With
                End If
            Next
        End With

        ' Opened modally and disposed after closing, as in the quality handler.
        Dim frDist As Comum.Comum_FrDados
        frDist = New Comum.Comum_FrDados
        frDist.ShowDialog()
        frDist.Dispose()

    End Sub

    ''' <summary>
    ''' A second handler on Me.Load; it opens its own connection and fills the allocation lists from
    ''' the same four tables.
    ''' </summary>
    Private Sub Aloca_FrDefDados_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim ErroMsg = "Erro na rotina Aloca_FrDefDados_Load." & System.Environment.NewLine

        Dim Cmd As OleDb.OleDbCommand = Nothing
        Dim cnx As OleDb.OleDbConnection = Nothing
        Dim rd As OleDb.OleDbDataReader = Nothing

        Try

            cnx = New OleDb.OleDbConnection(Comum.Comum_MdVariaveis.CnxString)
            cnx.Open()
            Dim i As Integer
            Dim lst As ListBox = Nothing
            ' Same mapping as the quality loader: 1 Pas, 2 Res, 3 Dem, 4 Lnk, with different
            ' target lists.
            For i = 1 To 4
                Cmd = New OleDb.OleDbCommand("SELECT Nome FROM " & Comum.Comum_MdVariaveis.NomeTabela(i) & "_FEA", cnx)
                rd = Cmd.ExecuteReader
                With rd
                    While .Read()
                        Select Case i
                            Case 1
                                lst = Me.lstDefPas
                            Case 2
                                lst = Me.lstDefRes
                            Case 3
                                lst = Me.lstDefDem
                            Case 4
                                lst = Me.lstDefLnk
                        End Select
                        lst.Items.Add(.GetString(.GetOrdinal("Nome")))
                    End While
                    .Close()
                    rd = Nothing
                End With
            Next

            Cmd.Dispose()
            cnx.Close()
        Catch Ex As Exception
            ' Any error closes the form, so it does not stay open with partly filled lists.
            If rd IsNot Nothing Then rd.Close()
            If cnx IsNot Nothing Then cnx.Close()
            MessageBox.Show(ErroMsg & Ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Focuses the allocation list on the chosen tab, as tabDadosQ_Click does for the quality tabs.
    ''' </summary>
    Private Sub tabDados_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tabDados.Click

        Select Case tabDados.SelectedTab.Name

            Case TabPage5.Name
                lstDefRes.Focus()

            Case TabPage6.Name
                lstDefDem.Focus()

            Case TabPage7.Name
                lstDefPas.Focus()

            Case TabPage8.Name
                lstDefLnk.Focus()

        End Select

    End Sub

End Class
