' Edits one reservoir record identified by PtoClicado. On load it fills text boxes with the name,
' regulated flow, volume and aeration coefficient, and fills column 0 of the sprCond grid with
' eleven initial-condition values. Text and grid events raise flagMudouValor, except while
' flagEstaCarregando is set during loading. When the form closes with DialogResult OK and
' something changed, FormClosing validates the text boxes, writes the name and Qreg onto the
' TatukGIS shape held in Shp, and then updates the Tk_Res_FEA row inside a transaction. A failed
' check or an exception cancels the close so the user can correct the input.
Imports PelsaVex.Uteis.FuncoesComuns
Imports SyteRel.Comum

Public Class frmDadRes

    ''' <summary>
    ''' Set from DialogResult when FormClosing starts and cleared by the failing checks; the save
    ''' block runs only while it is still true.
    ''' </summary>
    Private flagClicouBtnOk As Boolean
    ''' <summary>
    ''' True while Load assigns controls, so its own text and cell assignments are not counted as
    ''' user edits.
    ''' </summary>
    Private flagEstaCarregando As Boolean
    ''' <summary>
    ''' Gates the whole save: closing with OK but no change validates nothing and writes nothing.
    ''' </summary>
    Private flagMudouValor As Boolean
    ''' <summary>
    ''' FormClosing dereferences this on an OK close with changes, so it must be assigned before
    ''' then; a Nothing value raises an exception that the catch turns into a cancelled close.
    ''' </summary>
    Private _Shp As TatukGIS.NDK.TGIS_Shape
    Private _GIS As TatukGIS.NDK.TGIS_ViewerWnd

    ''' <summary>
    ''' FormClosing replaces the stored shape with the object returned by MakeEditable, so callers
    ''' reading Shp afterwards get that object rather than the one they assigned.
    ''' </summary>
    Public Property Shp() As TatukGIS.NDK.TGIS_Shape
        Get
            Return _Shp
        End Get
        Set(ByVal Value As TatukGIS.NDK.TGIS_Shape)
            _Shp = Value
        End Set
    End Property

    Public Property GIS() As TatukGIS.NDK.TGIS_ViewerWnd
        Get
            Return _GIS
        End Get
        Set(ByVal Value As TatukGIS.NDK.TGIS_ViewerWnd)
            _GIS = Value
        End Set
    End Property

    Private Sub botCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles botCancelar.Click
        flagClicouBtnOk = False
    End Sub

    Private Sub botOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles botOk.Click
        flagClicouBtnOk = True
    End Sub

    Private Sub Qual_frmDadRes_FormClosing(ByVal sender As Object, _
                                           ByVal e As FormClosingEventArgs) Handles Me.FormClosing

        ' These carry the validated values from the first Try into the SQL parameters of the
        ' second; they stay 0 when nothing changed, but the save is skipped in that case too.
        Dim _CoefAeracaoDiss As Double
        Dim _volResh As Double

        ' Mono raises FormClosing before the Ok button's Click, whose flag would outlast a refused Ok, so the DialogResult alone marks an Ok close.
        flagClicouBtnOk = (DialogResult = DialogResult.OK)
        If flagClicouBtnOk Then

            Try

                ' With no edits, validation is skipped and the form closes without saving.
                If flagMudouValor Then

                    Dim nome As String = TxtNome.Text.Trim
                    If nome.Length = 0 Then
                        MessageBox.Show("É necessário fornecer um nome para o reservatório.", _
                                        "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        TxtNome.Focus()
                        flagClicouBtnOk = False
                        e.Cancel = True
                        Exit Sub
                    ElseIf nome.Length > 10 Then
                        nome = nome.Substring(0, 10)
                    End If
                    ' IsNumeric and CDbl both parse with the current culture's decimal separator,
                    ' so the text accepted here is read the same way by the conversion below.
                    If Not IsNumeric(TxtQreg.Text.Trim()) Then
                        MessageBox.Show("O valor da vazão regularizada não é válido.", _
                                        "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        TxtQreg.Focus()
                        flagClicouBtnOk = False
                        e.Cancel = True
                        Exit Sub
                    End If
                    Dim valor As Double = CDbl(TxtQreg.Text.Trim())
                    ' Zero is accepted; only negative flows are refused.
                    If valor < 0 Then
                        MessageBox.Show("O valor da vazão regularizada não pode ser negativo.", _
                                        "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        TxtQreg.Focus()
                        flagClicouBtnOk = False
                        e.Cancel = True
                        Exit Sub
                    End If

                    If Not IsNumeric(txtCoefAerDiss.Text.Trim) Then
                        MessageBox.Show("O coeficiente de aeração de ver numérico.", _
                                       "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        txtCoefAerDiss.Focus()
                        flagClicouBtnOk = False
                        e.Cancel = True
                        Exit Sub
                    End If
                    _CoefAeracaoDiss = CDbl(txtCoefAerDiss.Text)
                    ' Both bounds are inclusive: 0 and 100 pass, while 100.5 or -0.1 are refused.
                    If _CoefAeracaoDiss > 100 Or _CoefAeracaoDiss < 0 Then
                        MessageBox.Show("O coeficiente de aeração deve ser maior que 0 e menor igual 100.", _
                                              "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        txtCoefAerDiss.Focus()
                        flagClicouBtnOk = False
                        e.Cancel = True
                        Exit Sub
                    End If

                    ' These volume failures cancel without clearing flagClicouBtnOk, but Exit Sub
                    ' still skips the save, and the flag is recomputed on the next close attempt.
                    If Not IsNumeric(txtVolRes.Text.Trim) Then
                        MessageBox.Show("O volume do reservatório de ver numérico.", _
                                       "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        txtVolRes.Focus()
                        e.Cancel = True
                        Exit Sub
                    End If
                    _volResh = CDbl(txtVolRes.Text)
                    ' The accepted range is 0 to 1,000,000, both ends included.
                    If _volResh > 1000000.0 Or _volResh < 0 Then
                        MessageBox.Show("O coeficiente de aeração deve ser maior que 0 e menor que 1.000.000 (hm3).", _
                                              "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        txtVolRes.Focus()
                        e.Cancel = True
                        Exit Sub
                    End If

                    ' Writing the parsed values back normalizes the text, so "05,50" under a
                    ' comma-decimal culture becomes "5,5". The save block reads TxtNome and
                    ' TxtQreg rather than the local variables, which is how the truncated name
                    ' reaches the shape.
                    txtCoefAerDiss.Text = _CoefAeracaoDiss.ToString
                    txtVolRes.Text = _volResh.ToString
                    TxtNome.Text = nome
                    TxtQreg.Text = CStr(valor)

                    ' Raised as soon as validation passes, before the database update is
                    ' attempted.
                    flagPrecisaSalvar = True

                End If

            Catch ex As Exception
                MessageBox.Show("Erro na Rotina Fr_DadRes_Closing." + Environment.NewLine + _
                                ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' An exception during validation clears the flag, so the save block below is
                ' skipped, and the close is cancelled.
                flagClicouBtnOk = False
                e.Cancel = True
            End Try

        End If

        Try

            ' Every failure path above either cleared flagClicouBtnOk or left through Exit Sub, so
            ' reaching this point with the flag set means validation passed.
            If flagClicouBtnOk And flagMudouValor Then

                Dim strSQL As String
                Dim cnx As OleDb.OleDbConnection
                Dim cmd As OleDb.OleDbCommand
                Dim i As Integer
                Dim Transacao As OleDb.OleDbTransaction

                flagClicouBtnOk = False
                ' The shape is modified through the object MakeEditable returns; Invalidate marks
                ' it for redraw after both fields are set.
                Shp = Shp.MakeEditable
                Shp.SetField("Nome", TxtNome.Text)
                Shp.SetField("Qreg", CDbl(TxtQreg.Text))
                Shp.Invalidate()

                With sprCond.Sheets(0)
                    For i = 0 To .RowCount - 1
                        ' Every row of column 0 must be numeric. The first failing row becomes the
                        ' active cell, the close is cancelled, and Exit Try leaves before any
                        ' database work.
                        If Not IsNumeric(.Cells(i, 0).Text) Then
                            MessageBox.Show("O valor da condição inicial não é válido.", _
                                            "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            sprCond.Focus()
                            .SetActiveCell(i, 0)
                            e.Cancel = True
                            Exit Try
                        End If
                    Next i
                End With

                cnx = New OleDb.OleDbConnection(CnxString)
                cnx.Open()
                cmd = New OleDb.OleDbCommand
                cmd.Connection = cnx
                ' The single UPDATE runs inside a ReadCommitted transaction; an exception from
                ' ExecuteNonQuery jumps to the catch before Commit is reached.
                Transacao = cnx.BeginTransaction(IsolationLevel.ReadCommitted)
                cmd.Transaction = Transacao

                ' OleDb binds parameters by position, not by name, so the AddWithValue calls below
                ' must stay in the same order as @A to @N appear in this text.
                strSQL = "UPDATE Tk_Res_FEA SET " + _
                            "Qual_ConcColi = @A, " + _
                            "Qual_ConcFosf = @B, " + _
                            "Qual_ConcDBO = @C, " + _
                            "Qual_ConcOD = @D, " + _
                            "Qual_ConcTDS = @E, " + _
                            "Qual_ConcAlgas = @F, " + _
                            "Qual_ConcNitro = @G, " + _
                            "Qual_ConcAmonia = @H, " + _
                            "Qual_ConcNitri = @I, " + _
                            "Qual_ConcNitra = @J, " + _
                            "Qual_ConcTemp = @K, " + _
                            "Qual_CoefAeracao = @L, " + _
                            "Volume = @M " + _
                          " WHERE NumPonto = @N"
                cmd.CommandText = strSQL
                cmd.Parameters.Clear()
                With sprCond.Sheets(0)
                    ' Rows 0 to 10 map to the same columns, in the same order, that Load reads
                    ' into the grid. The cell values are passed as they are, without the CDbl
                    ' conversion used for Qreg.
                    cmd.Parameters.AddWithValue("@A", .Cells(0, 0).Value)
                    cmd.Parameters.AddWithValue("@B", .Cells(1, 0).Value)
                    cmd.Parameters.AddWithValue("@C", .Cells(2, 0).Value)
                    cmd.Parameters.AddWithValue("@D", .Cells(3, 0).Value)
                    cmd.Parameters.AddWithValue("@E", .Cells(4, 0).Value)
                    cmd.Parameters.AddWithValue("@F", .Cells(5, 0).Value)
                    cmd.Parameters.AddWithValue("@G", .Cells(6, 0).Value)
                    cmd.Parameters.AddWithValue("@H", .Cells(7, 0).Value)
                    cmd.Parameters.AddWithValue("@I", .Cells(8, 0).Value)
                    cmd.Parameters.AddWithValue("@J", .Cells(9, 0).Value)
                    cmd.Parameters.AddWithValue("@K", .Cells(10, 0).Value)
                End With
                cmd.Parameters.AddWithValue("@L", _CoefAeracaoDiss)
                cmd.Parameters.AddWithValue("@M", _volResh)
                ' Load reads the row by this same key, so PtoClicado must not change while the
                ' form is open.
                cmd.Parameters.AddWithValue("@N", PtoClicado)
                cmd.ExecuteNonQuery()
                Transacao.Commit()
                cmd.Dispose()
                cnx.Close()

                flagPrecisaSalvar = True
                ' ApagaResultados is called with 0 and then 2, and only after the commit has
                ' succeeded.
                Comum_MdRotinas.ApagaResultados(0)
                Comum_MdRotinas.ApagaResultados(2)

            End If

        Catch ex As Exception
            MessageBox.Show("Erro na Rotina Qual_frmDadRes_FormClosing." + Environment.NewLine + _
                            ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            flagClicouBtnOk = False
            e.Cancel = True
        End Try
    End Sub

    Private Sub Qual_frmDadRes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Loading stays flagged through the first read, so assigning the text boxes there does not
        ' raise flagMudouValor.
        flagEstaCarregando = True
        flagClicouBtnOk = False

        flagClicouBtnOk = False
        Try
            Dim cnx As New OleDb.OleDbConnection(Comum_MdVariaveis.CnxString)
            cnx.Open()
            Dim cmd As New OleDb.OleDbCommand("SELECT Nome, Qreg, Volume, Qual_CoefAeracao " + _
                                               "FROM Tk_Res_FEA WHERE NumPonto = @NumPonto", cnx)
            cmd.Parameters.AddWithValue("@NumPonto", PtoClicado)

            Dim rsRetangular As OleDb.OleDbDataReader
            rsRetangular = cmd.ExecuteReader
            With rsRetangular
                If .Read Then
                    TxtNome.Text = .GetString(.GetOrdinal("Nome"))
                    Me.Text = Me.Text + " " + TxtNome.Text
                    ' Qreg is read as a Double and shown with three decimals, so 2.5 becomes
                    ' "2.500". Volume and Qual_CoefAeracao are read with GetFloat, which expects
                    ' single-precision columns, and are shown with one decimal.
                    TxtQreg.Text = CStr(.GetDouble(.GetOrdinal("Qreg")).ToString("0.000"))
                    txtVolRes.Text = CStr(.GetFloat(.GetOrdinal("Volume")).ToString("0.0"))
                    txtCoefAerDiss.Text = CStr(.GetFloat(.GetOrdinal("Qual_CoefAeracao")).ToString("0.0"))
                End If
            End With
            rsRetangular.Close()

            cmd.Dispose()
            cnx.Close()

            flagEstaCarregando = False

        Catch ex As Exception
            MessageBox.Show("Erro na Rotina Fr_DadRes_Load." + Environment.NewLine + _
                            ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Me.Close inside Load raises FormClosing with DialogResult not OK, so nothing is
            ' saved; execution then continues into the second read.
            Me.Close()
        End Try

        ' The flags are reset after the first read, so nothing assigned above can leave the form
        ' marked as changed.
        flagEstaCarregando = True
        flagMudouValor = False
        flagClicouBtnOk = False

        Try
            ' The grid is prepared by MontaPlanLancTratCond before values are placed in rows 0 to
            ' 10 of column 0.
            Qual_modRotinas.MontaPlanLancTratCond(sprCond.Sheets(0), 4)
            Dim cnx As New OleDb.OleDbConnection(Comum_MdVariaveis.CnxString)

            cnx.Open()
            Dim cmd As New OleDb.OleDbCommand("SELECT * FROM Tk_Res_FEA WHERE NumPonto = @NumPonto", cnx)
            cmd.Parameters.AddWithValue("@NumPonto", PtoClicado)

            Dim rs As OleDb.OleDbDataReader = cmd.ExecuteReader
            With rs
                If .Read Then
                    Me.Text = Me.Text + " " + .GetString(.GetOrdinal("Nome"))

                    ' GetValue passes the raw column value, so the database column types decide
                    ' what each cell holds.
                    sprCond.Sheets(0).Cells(0, 0).Value = .GetValue(.GetOrdinal("Qual_ConcColi"))
                    sprCond.Sheets(0).Cells(1, 0).Value = .GetValue(.GetOrdinal("Qual_ConcFosf"))
                    sprCond.Sheets(0).Cells(2, 0).Value = .GetValue(.GetOrdinal("Qual_ConcDBO"))
                    sprCond.Sheets(0).Cells(3, 0).Value = .GetValue(.GetOrdinal("Qual_ConcOD"))
                    sprCond.Sheets(0).Cells(4, 0).Value = .GetValue(.GetOrdinal("Qual_ConcTDS"))
                    sprCond.Sheets(0).Cells(5, 0).Value = .GetValue(.GetOrdinal("Qual_ConcAlgas"))
                    sprCond.Sheets(0).Cells(6, 0).Value = .GetValue(.GetOrdinal("Qual_ConcNitro"))
                    sprCond.Sheets(0).Cells(7, 0).Value = .GetValue(.GetOrdinal("Qual_ConcAmonia"))
                    sprCond.Sheets(0).Cells(8, 0).Value = .GetValue(.GetOrdinal("Qual_ConcNitri"))
                    sprCond.Sheets(0).Cells(9, 0).Value = .GetValue(.GetOrdinal("Qual_ConcNitra"))
                    sprCond.Sheets(0).Cells(10, 0).Value = .GetValue(.GetOrdinal("Qual_ConcTemp"))

                End If
                .Close()
            End With

            cmd.Dispose()
            cnx.Close()

            flagEstaCarregando = False

        Catch ex As Exception
            MessageBox.Show("Erro na Rotina Qual_frmDadRes_Load." + Environment.NewLine + _
                            ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Cell changes count as edits only once loading has finished.
    ''' </summary>
    Private Sub Spr_Change(ByVal sender As System.Object, ByVal e As FarPoint.Win.Spread.ChangeEventArgs) Handles sprCond.Change
        If Not flagEstaCarregando Then
            flagMudouValor = True
        End If
    End Sub

    ''' <summary>
    ''' Any key down in the grid, including navigation keys, marks the form as changed regardless of
    ''' the loading flag, so OK then runs the full validation and update.
    ''' </summary>
    Private Sub Spr_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles sprCond.KeyDown
        flagMudouValor = True
    End Sub

    ''' <summary>
    ''' Selecting the whole text on focus lets typing replace the value; only the name and flow
    ''' boxes are wired to this handler.
    ''' </summary>
    Private Sub Txt_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtNome.GotFocus, TxtQreg.GotFocus
        Dim Txt As TextBox = sender
        Txt.SelectAll()
    End Sub

    ''' <summary>
    ''' The return value of ObjKeyPress becomes e.Handled, so a True result drops the typed
    ''' character; the name box passes 2 and the flow box passes 1.
    ''' </summary>
    Private Sub Txt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtQreg.KeyPress, TxtNome.KeyPress
        Dim Txt As TextBox = CType(sender, TextBox)
        Dim Nome As String = Txt.Name
        Select Case Nome
            Case TxtNome.Name
                e.Handled = Aloca_MdRotinas.ObjKeyPress(e.KeyChar, 2)
            Case TxtQreg.Name
                e.Handled = Aloca_MdRotinas.ObjKeyPress(e.KeyChar, 1)
        End Select
    End Sub

    ''' <summary>
    ''' All four text boxes feed this handler. The write-backs in FormClosing also arrive here, but
    ''' the flag is already set by then.
    ''' </summary>
    Private Sub Txt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtQreg.TextChanged, TxtNome.TextChanged, txtCoefAerDiss.TextChanged, txtVolRes.TextChanged
        If Not flagEstaCarregando Then
            flagMudouValor = True
        End If
    End Sub

End Class
