Imports PelsaVex.Uteis.FuncoesComuns
Imports SyteRel.Comum
Imports FarPoint.Win.Spread

Public Class frmDadLnk

    ''' <summary>
    ''' The link being edited, found under the right click; its Uid is the UID of its Tk_Link_FEA
    ''' row.
    ''' </summary>
    Public Shp As TatukGIS.NDK.TGIS_Shape

    ''' <summary>
    ''' As in frmDadRes: only Ok saves, and only after an edit; loading is not an edit.
    ''' </summary>
    Private flagClicouBtnOk, flagEstaCarregando, flagMudouValor As Boolean

    ''' <summary>
    ''' The Tk_Link_FEA column of each row of the five grids, in the order MontaPlanFrmDadLnk
    ''' builds them (Qual 1 to 5). Row 0 of the first grid, ComprGeo, is shown only.
    ''' </summary>
    Private ReadOnly Colunas()() As String = { _
        New String() {"ComprGeo", "ComprCalc", "Qual_Base", "Qual_Decliv", "Qual_Manning", "Qual_Veloc", _
                      "Qual_Classe", "Qual_Altitude", "Qual_T1", "Qual_T2"}, _
        New String() {"Qual_CoefColi", "Qual_CoefFosf"}, _
        New String() {"Qual_CoefKd", "Qual_CoefKs", "Qual_FormulaK2", "Qual_CoefK2", "Qual_CoefSOD"}, _
        New String() {"Qual_Gmax", "Qual_Kra", "Qual_Va", "Qual_RoA", "Qual_RoRA", "Qual_N", "Qual_P", _
                      "Qual_FatorF", "Qual_SD", "Qual_Ia", "Qual_Il"}, _
        New String() {"Qual_CoefNitrogenio", "Qual_CoefAmonia", "Qual_CoefNitrito", "Qual_Fnit", "Qual_Ksn", "Qual_Ksp"}}

    Private Function Grades() As FpSpread()
        Return New FpSpread() {sprCarac, sprColiFosf, sprDboOd, sprAlgas, sprNitro}
    End Function

    ''' <summary>
    ''' The combo rows keep the position of their text in the combo's items, as Comum_FrDados does.
    ''' </summary>
    Private Function Combo(ByVal Coluna As String) As CellType.ComboBoxCellType
        Select Case Coluna
            Case "Qual_Classe" : Return CellCmbCaracClasse
            Case "Qual_FormulaK2" : Return CellCmbDboOdFormulaK2
        End Select
        Return Nothing
    End Function

    Private Sub botOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles botOk.Click
        flagClicouBtnOk = True
    End Sub

    Private Sub botCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles botCancelar.Click
        flagClicouBtnOk = False
    End Sub

    Private Sub frmDadLnk_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        flagEstaCarregando = True
        Try
            Dim Spr() As FpSpread = Grades()
            Dim q, l As Integer
            For q = 0 To 4
                Qual_modRotinas.MontaPlanFrmDadLnk(Spr(q).Sheets(0), q + 1)
            Next
            Dim Cnx As New OleDb.OleDbConnection(CnxString)
            Cnx.Open()
            Dim Cmd As New OleDb.OleDbCommand("SELECT * FROM Tk_Link_FEA WHERE UID = @UID", Cnx)
            Cmd.Parameters.AddWithValue("@UID", Shp.Uid)
            Dim Rd As OleDb.OleDbDataReader = Cmd.ExecuteReader
            If Rd.Read Then
                TxtNome.Text = Rd.GetString(Rd.GetOrdinal("Nome"))
                Me.Text &= " " & TxtNome.Text
                TxtQref.Text = Rd.GetDouble(Rd.GetOrdinal("Qref")).ToString("0.000")
                TxtQrestr.Text = Rd.GetDouble(Rd.GetOrdinal("Qrestr")).ToString("0.000")
                For q = 0 To 4
                    For l = 0 To Colunas(q).Length - 1
                        Dim V As Object = Rd.GetValue(Rd.GetOrdinal(Colunas(q)(l)))
                        If Combo(Colunas(q)(l)) Is Nothing Then
                            Spr(q).Sheets(0).Cells(l, 0).Value = V
                        Else
                            Spr(q).Sheets(0).Cells(l, 0).Text = Combo(Colunas(q)(l)).Items(CInt(V))
                        End If
                    Next
                Next
            End If
            Rd.Close()
            Cnx.Close()

            ' Read-only cells, shaded as in Comum_FrDados: the geographic length; the velocity when it
            ' is worked out from slope and Manning's n, else those two; the reaeration
            ' coefficient unless its formula is "Manual".
            With sprCarac.Sheets(0)
                Bloqueia(.Cells(0, 0))
                If Tk_G.Qual_CalcVeloc Then Bloqueia(.Cells(5, 0)) Else Bloqueia(.Cells(3, 0, 4, 0))
            End With
            AcertaFormulaK2(sprDboOd.Sheets(0), 3, 0, sprDboOd.Sheets(0).Cells(2, 0).Text)
        Catch ex As Exception
            MessageBox.Show("Erro na Rotina frmDadLnk_Load." & Environment.NewLine & ex.Message, _
                            "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
        End Try
        flagEstaCarregando = False
        flagMudouValor = False
    End Sub

    Private Sub Bloqueia(ByVal Celula As Cell)
        Celula.Locked = True
        Celula.BackColor = Color.FromArgb(255, 255, 204)
    End Sub

    ''' <summary>
    ''' Checks every value when Ok closes the form, then writes the name and flows to the shape and
    ''' the grids to Tk_Link_FEA, and clears the results, which no longer match the data. A
    ''' rejected value keeps the form open on it.
    ''' </summary>
    Private Sub frmDadLnk_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Mono raises FormClosing before the Ok button's Click, whose flag would outlast a refused Ok, so the DialogResult alone marks an Ok close.
        flagClicouBtnOk = (DialogResult = DialogResult.OK)
        If Not (flagClicouBtnOk And flagMudouValor) Then Exit Sub
        flagClicouBtnOk = False
        Try
            Dim Spr() As FpSpread = Grades()
            Dim q, l As Integer
            Dim Nome As String = TxtNome.Text.Trim
            If Nome = "" Then
                MostraMensagem("É necessário fornecer um nome para o link.", TxtNome, 0, Nothing, 0, 0, 0)
                e.Cancel = True
                Exit Sub
            End If
            For Each Txt As TextBox In New TextBox() {TxtQref, TxtQrestr}
                If Not IsNumeric(Txt.Text.Trim) OrElse CDbl(Txt.Text) < 0 Then
                    MostraMensagem("O valor da vazão deve ser um número maior ou igual a zero.", Txt, 0, Nothing, 0, 0, 0)
                    e.Cancel = True
                    Exit Sub
                End If
            Next
            For q = 0 To 4
                For l = 0 To Colunas(q).Length - 1
                    If Combo(Colunas(q)(l)) Is Nothing AndAlso Not IsNumeric(Spr(q).Sheets(0).Cells(l, 0).Text) Then
                        tabQual.SelectedIndex = q
                        MostraMensagem("O valor não é válido.", Nothing, 0, Spr(q), 0, l, 0)
                        e.Cancel = True
                        Exit Sub
                    End If
                Next
            Next
            If CSng(sprCarac.Sheets(0).Cells(1, 0).Value) <= 0 Then
                tabQual.SelectedIndex = 0
                MostraMensagem("O comprimento de cálculo deve ser maior que zero.", Nothing, 0, sprCarac, 0, 1, 0)
                e.Cancel = True
                Exit Sub
            End If

            Shp = Shp.MakeEditable
            Shp.SetField("Nome", Nome)
            Shp.SetField("Qref", CDbl(TxtQref.Text))
            Shp.SetField("Qrestr", CDbl(TxtQrestr.Text))
            Shp.Invalidate()

            Dim Cnx As New OleDb.OleDbConnection(CnxString)
            Cnx.Open()
            Dim Cmd As New OleDb.OleDbCommand
            Cmd.Connection = Cnx
            Dim Trans As OleDb.OleDbTransaction = Cnx.BeginTransaction(IsolationLevel.ReadCommitted)
            Cmd.Transaction = Trans
            Dim Sets As New List(Of String)
            For q = 0 To 4
                ' ComprGeo (first row of the first grid) is not written.
                Dim Ini As Integer = 0
                If q = 0 Then Ini = 1
                For l = Ini To Colunas(q).Length - 1
                    Sets.Add(Colunas(q)(l) & " = ?")
                    With Spr(q).Sheets(0).Cells(l, 0)
                        If Combo(Colunas(q)(l)) Is Nothing Then
                            Cmd.Parameters.AddWithValue("@" & Colunas(q)(l), .Value)
                        Else
                            Cmd.Parameters.AddWithValue("@" & Colunas(q)(l), Array.IndexOf(Combo(Colunas(q)(l)).Items, .Text))
                        End If
                    End With
                Next
            Next
            Cmd.CommandText = "UPDATE Tk_Link_FEA SET " & String.Join(", ", Sets) & " WHERE UID = ?"
            Cmd.Parameters.AddWithValue("@UID", Shp.Uid)
            Cmd.ExecuteNonQuery()
            Trans.Commit()
            Cmd.Dispose()
            Cnx.Close()

            flagPrecisaSalvar = True
            Comum_MdRotinas.ApagaResultados(0)
            Comum_MdRotinas.ApagaResultados(2)
        Catch ex As Exception
            MessageBox.Show("Erro na Rotina frmDadLnk_FormClosing." & Environment.NewLine & ex.Message, _
                            "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
        End Try
    End Sub

    Private Sub Spr_Change(ByVal sender As Object, ByVal e As ChangeEventArgs) _
            Handles sprCarac.Change, sprColiFosf.Change, sprDboOd.Change, sprAlgas.Change, sprNitro.Change
        If Not flagEstaCarregando Then flagMudouValor = True
    End Sub

    Private Sub sprDboOd_ComboCloseUp(ByVal sender As Object, ByVal e As EditorNotifyEventArgs) Handles sprDboOd.ComboCloseUp
        ' The reaeration coefficient follows the formula chosen in row 2.
        AcertaFormulaK2(sprDboOd.Sheets(0), 3, 0, sprDboOd.Sheets(0).Cells(2, 0).Text)
        flagMudouValor = True
    End Sub

    Private Sub Txt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles TxtNome.TextChanged, TxtQref.TextChanged, TxtQrestr.TextChanged
        If Not flagEstaCarregando Then flagMudouValor = True
    End Sub

    Private Sub Txt_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) _
            Handles TxtNome.KeyPress, TxtQref.KeyPress, TxtQrestr.KeyPress
        ' 2 lets text through, 1 numbers only (Aloca_MdRotinas.ObjKeyPress).
        If sender Is TxtNome Then
            e.Handled = Aloca_MdRotinas.ObjKeyPress(e.KeyChar, 2)
        Else
            e.Handled = Aloca_MdRotinas.ObjKeyPress(e.KeyChar, 1)
        End If
    End Sub

End Class
