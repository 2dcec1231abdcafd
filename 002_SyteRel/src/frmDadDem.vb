' Shows and edits one network point picked on the map, either a pass-through node (type 1, table
' Tk_No_FEA) or a demand (type 3, table Tk_Dem_FEA), together with its load-concentration and
' treatment sheets. The constructor picks the type, and Load then reads the point's row (keyed by
' PtoClicado) into text boxes, the receiving-node list and both sheets, setting EstaCarregando so
' that filling controls does not count as an edit. The change handlers set MudouValor, and OK
' validates the input and copies it into the p-properties. Only when MudouValor is set does OK
' write those values to the shape's fields and the sheet values to the table in one transaction.
Option Explicit On
Imports PelsaVex.Uteis.FuncoesComuns
Imports PelsaVex.Uteis
Imports SyteRel.Comum.Comum_MdVariaveis, SyteRel.Comum.Comum_MdRotinas

Public Class frmDadDem

    ''' <summary>
    ''' True while Load fills controls, so that the TextChanged, Click and Change handlers do not
    ''' set MudouValor.
    ''' </summary>
    Private EstaCarregando As Boolean
    ''' <summary>
    ''' Set by any user edit, and it decides whether OK validates demand fields and whether anything
    ''' is written to the shape and the database.
    ''' </summary>
    Private MudouValor As Boolean

    ''' <summary>
    ''' Point type given to the constructor: 1 for a pass-through node, 3 for a demand; it selects
    ''' which panel, validation and fields are used.
    ''' </summary>
    Private mTipoPto As Integer
    ''' <summary>
    ''' Table name used by Load's final SELECT and by OK's UPDATE, chosen in the constructor.
    ''' </summary>
    Private QualTab As String

    Private _Shp As TatukGIS.NDK.TGIS_Shape
    ''' <summary>
    ''' Map shape edited by OK; OK replaces it with the result of MakeEditable before setting
    ''' fields, so callers reading it afterwards get the editable shape.
    ''' </summary>
    Public Property Shp() As TatukGIS.NDK.TGIS_Shape
        Get
            Return _Shp
        End Get
        Set(ByVal value As TatukGIS.NDK.TGIS_Shape)
            _Shp = value
        End Set
    End Property

    Private _GIS As TatukGIS.NDK.TGIS_ViewerWnd
    Public Property GIS() As TatukGIS.NDK.TGIS_ViewerWnd
        Get
            Return _GIS
        End Get
        Set(ByVal value As TatukGIS.NDK.TGIS_ViewerWnd)
            _GIS = value
        End Set
    End Property

    Private _pNome As String
    Public Property pNome() As String
        Get
            Return _pNome
        End Get
        Set(ByVal value As String)
            _pNome = value
        End Set
    End Property

    Private _pCoefAeracao As Double
    Public Property pCoefAeracao() As Double
        Get
            Return _pCoefAeracao
        End Get
        Set(ByVal value As Double)
            _pCoefAeracao = value
        End Set
    End Property


    Private _pDem As Double
    ''' <summary>
    ''' Demand flow as typed, with three decimals shown; must be zero or more.
    ''' </summary>
    Public Property pDem() As Double
        Get
            Return _pDem
        End Get
        Set(ByVal value As Double)
            _pDem = value
        End Set
    End Property


    Private _pDemPrior As Integer
    ''' <summary>
    ''' Demand priority, kept between 1 and 99 by OK's validation.
    ''' </summary>
    Public Property pDemPrior() As Integer
        Get
            Return _pDemPrior
        End Get
        Set(ByVal value As Integer)
            _pDemPrior = value
        End Set
    End Property

    Private _pLanc As Double
    ''' <summary>
    ''' Discharge as a flow, not a percentage; OK derives it as pDem times the typed percentage over
    ''' 100, and Load reads it straight from the Lanc column.
    ''' </summary>
    Public Property pLanc() As Double
        Get
            Return _pLanc
        End Get
        Set(ByVal value As Double)
            _pLanc = value
        End Set
    End Property

    Private _pPtoLanc As String
    ''' <summary>
    ''' Name of the receiving node, or an empty string when none; OK converts it to a point number
    ''' with NomeToNumPonto before storing it in PtoLanc.
    ''' </summary>
    Public Property pPtoLanc() As String
        Get
            Return _pPtoLanc
        End Get
        Set(ByVal value As String)
            _pPtoLanc = value
        End Set
    End Property

    Private _pLancNo As Double
    ''' <summary>
    ''' Pass-through node discharge, non-negative, stored in the node shape's Lanc field.
    ''' </summary>
    Public Property pLancNo() As Double
        Get
            Return _pLancNo
        End Get
        Set(ByVal value As Double)
            _pLancNo = value
        End Set
    End Property

    Private _pNomeNo As String
    Public Property pNomeNo() As String
        Get
            Return _pNomeNo
        End Get
        Set(ByVal value As String)
            _pNomeNo = value
        End Set
    End Property


    Private Sub botCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles botCancelar.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Validates the panel for the current point type, checks every sheet cell, and, if anything
    ''' was edited, writes the shape fields and the quality columns; any validation failure shows a
    ''' message, focuses the offending control and returns with the form still open.
    ''' </summary>
    Private Sub botOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles botOk.Click
        Try
            If mTipoPto = 1 Then
                'nó de passagem
                Dim NomeNo As String = txtNomeNo.Text.Trim
                If NomeNo.Length = 0 Then
                    MessageBox.Show("É necessário fornecer um nome para o nó de passagem.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    txtNomeNo.Focus()
                    Exit Sub
                End If
                ' Names longer than 10 characters are cut, e.g. "NoPassagem12" becomes
                ' "NoPassagem".
                If NomeNo.Length > 10 Then NomeNo = NomeNo.Substring(0, 10)

                If Not IsNumeric(txtLancNo.Text.Trim) Then
                    MessageBox.Show("O valor do lançamento não é válido.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    txtLancNo.Focus()
                    Exit Sub
                End If
                ' The text is already known to be numeric here, so the implicit conversion to
                ' Single succeeds.
                Dim LancNo As Single = txtLancNo.Text.Trim
                If LancNo < 0 Then
                    MessageBox.Show("O lançamento não pode ser negativo.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    txtLancNo.Focus()
                    Exit Sub
                End If

                'coef aeracao em %
                If Not IsNumeric(txtCoefDiss.Text.Trim) Then
                    MessageBox.Show("O coeficiente de aeração de ver numérico.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    txtCoefDiss.Focus()
                    Exit Sub
                End If
                Dim COefAer As Double = txtCoefDiss.Text
                ' Accepts 0 through 100 inclusive; only values outside that range are rejected.
                If COefAer > 100 Or COefAer < 0 Then
                    MessageBox.Show("O coeficiente de aeração deve ser maior que 0 e menor que 100.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    txtCoefDiss.Focus()
                    Exit Sub
                End If

                ' Node values are copied to the properties whenever validation passes, even if
                ' MudouValor is false; they reach the shape only in the later MudouValor block.
                pNomeNo = NomeNo
                pLancNo = LancNo
                pCoefAeracao = COefAer

                Comum.Comum_MdVariaveis.flagPrecisaSalvar = True
            ElseIf mTipoPto = 3 Then
                'dem
                If MudouValor Then
                    Dim Nome As String = TxtNome.Text.Trim
                    If Nome.Length = 0 Then
                        MessageBox.Show("É necessário fornecer um nome para a demanda.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        TxtNome.Focus()
                        Exit Sub
                    End If
                    If Nome.Length > 10 Then Nome = Nome.Substring(0, 10)

                    If Not IsNumeric(TxtDem.Text.Trim) Then
                        MessageBox.Show("O valor da demanda não é válido.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        TxtDem.Focus()
                        Exit Sub
                    End If
                    Dim Dem As Double = TxtDem.Text.Trim
                    If Dem < 0 Then
                        MessageBox.Show("O valor da demanda não pode ser negativo.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        TxtDem.Focus()
                        Exit Sub
                    End If
                    If Not IsNumeric(TxtDemPrior.Text.Trim) Then
                        MessageBox.Show("O valor da prioridade não é válido.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        TxtDemPrior.Focus()
                        Exit Sub
                    End If
                    Dim DemPrior As Integer = TxtDemPrior.Text.Trim
                    ' Priority 1 and 99 are accepted; 0 or 100 are rejected.
                    If DemPrior < 1 Or DemPrior > 99 Then
                        MessageBox.Show("A prioridade não pode ser menor que 1 e nem maior que 99.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        TxtDemPrior.Focus()
                        Exit Sub
                    End If
                    If Not IsNumeric(txtLanc.Text.Trim) Then
                        MessageBox.Show("O valor do lançamento não é válido.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        txtLanc.Focus()
                        Exit Sub
                    End If
                    Dim Lanc As Single = txtLanc.Text.Trim
                    If Lanc < 0 Then
                        MessageBox.Show("O lançamento não pode ser negativo.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        txtLanc.Focus()
                        Exit Sub
                    End If
                    ' Lanc here is a percentage of the demand, e.g. 25 means a quarter of the
                    ' demand flow is discharged.
                    If Lanc > 100 Or Lanc < 0 Then
                        MessageBox.Show("O lançamento deve ser entre 0 e 100% .", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        txtLanc.Focus()
                        Exit Sub
                    End If
                    ' A positive discharge needs a receiving node; with zero discharge the combo
                    ' text is cleared.
                    If Lanc > 0 Then
                        If cboPtoLanc.Text = "" Then
                            MessageBox.Show("É necessário definir um ponto de lançamento.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            cboPtoLanc.Focus()
                            Exit Sub
                        End If
                    Else
                        cboPtoLanc.Text = Nothing
                    End If

                    pNome = Nome
                    pDem = Dem
                    pDemPrior = DemPrior
                    ' Converts the percentage to a flow: Dem 2.000 and Lanc 25 give pLanc 0.5, the
                    ' inverse of Load's Lanc / Dem * 100.
                    pLanc = Dem * Lanc / 100
                    ' The stored receiving node comes from the selected list item, not from the
                    ' combo text, so a name typed into the combo but not selected is stored as
                    ' empty.
                    If (Not (cboPtoLanc.SelectedItem Is Nothing)) Then
                        pPtoLanc = cboPtoLanc.SelectedItem.ToString
                    Else
                        pPtoLanc = ""
                    End If
                    Comum.Comum_MdVariaveis.flagPrecisaSalvar = True

                End If
            End If

                ' The sheet cells are checked for both point types even when nothing else changed, because
                ' the UPDATE sends every row as a parameter.
                With sprLanc.Sheets(0)
                    For i As Integer = 0 To .RowCount - 1
                        If Not IsNumeric(.Cells(i, 0).Text) Then
                            MessageBox.Show("O valor do lançamento não é válido.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            sprLanc.Focus()
                            .SetActiveCell(i, 0)
                            Exit Sub
                        End If
                    Next i
                End With
                With sprTrat.Sheets(0)
                    For i As Integer = 0 To .RowCount - 1
                        If Not IsNumeric(.Cells(i, 0).Text) Then
                            MessageBox.Show("O valor do tratamento não é válido.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            sprTrat.Focus()
                            .SetActiveCell(i, 0)
                            Exit Sub
                        End If
                    Next i
                End With

            If MudouValor Then
                ' MakeEditable's result is kept in Shp so the SetField calls act on the editable
                ' shape.
                Shp = Shp.MakeEditable
                If mTipoPto = 1 Then
                    Shp.SetField("Nome", pNomeNo)
                    Shp.SetField("Lanc", pLancNo)
                    Shp.SetField("Qual_CoefAeracao", pCoefAeracao)
                ElseIf mTipoPto = 3 Then
                    Shp.SetField("Nome", pNome)
                    Shp.SetField("Dem", pDem)
                    Shp.SetField("DemPrior", pDemPrior)
                    Shp.SetField("Lanc", pLanc)
                    Dim NumPont As Integer
                    ' NumPont keeps its default 0 when no receiving node is set, which Load treats
                    ' as none because it looks a node up only when PtoLanc is above 0.
                    If pPtoLanc <> "" Then NumPont = Comum.Comum_MdRotinas.NomeToNumPonto(pPtoLanc)
                    Shp.SetField("PtoLanc", NumPont)
                End If
                ' Invalidate is called after the fields change so the viewer redraws the shape.
                Shp.Invalidate()

                Dim Cnx As New OleDb.OleDbConnection(CnxString)
                Cnx.Open()
                Dim Cmd As New OleDb.OleDbCommand
                Cmd.Connection = Cnx
                ' The UPDATE runs inside a ReadCommitted transaction; on failure it is rolled back
                ' and the exception rethrown to the outer handler, so DialogResult is not set and
                ' the form stays open.
                Dim myTrans As OleDb.OleDbTransaction = Cnx.BeginTransaction(IsolationLevel.ReadCommitted)
                Cmd.Transaction = myTrans
                Try

                ' OleDb binds parameters by position, not name, so the AddWithValue calls below
                ' must keep the same order as these SET columns.
                Cmd.CommandText = "UPDATE " & QualTab & " SET " & _
                "Qual_ConcColi = @A, " & _
                "Qual_ConcFosf = @B, " & _
                "Qual_ConcDBO = @C, " & _
                "Qual_ConcOD = @D, " & _
                "Qual_ConcTDS = @E, " & _
                "Qual_ConcAlgas = @F, " & _
                "Qual_ConcNitro = @G, " & _
                "Qual_ConcAmonia = @H, " & _
                "Qual_ConcNitri = @I, " & _
                "Qual_ConcNitra = @J, " & _
                "Qual_ConcTemp = @K, " & _
                "Qual_TratColi = @L, " & _
                "Qual_TratFosf = @M, " & _
                "Qual_TratDBO = @N, " & _
                "Qual_TratNitro = @O " & _
                "WHERE NumPonto = " & PtoClicado
                ' Rows 0 to 10 of the load sheet map to the eleven Qual_Conc columns and rows 0 to
                ' 3 of the treatment sheet to the four Qual_Trat columns, the same mapping Load
                ' uses when filling the cells.
                Cmd.Parameters.Clear()

                With sprLanc.Sheets(0)
                    Cmd.Parameters.AddWithValue("@A", .Cells(0, 0).Value)
                    Cmd.Parameters.AddWithValue("@B", .Cells(1, 0).Value)
                    Cmd.Parameters.AddWithValue("@C", .Cells(2, 0).Value)
                    Cmd.Parameters.AddWithValue("@D", .Cells(3, 0).Value)
                    Cmd.Parameters.AddWithValue("@E", .Cells(4, 0).Value)
                    Cmd.Parameters.AddWithValue("@F", .Cells(5, 0).Value)
                    Cmd.Parameters.AddWithValue("@G", .Cells(6, 0).Value)
                    Cmd.Parameters.AddWithValue("@H", .Cells(7, 0).Value)
                    Cmd.Parameters.AddWithValue("@I", .Cells(8, 0).Value)
                    Cmd.Parameters.AddWithValue("@J", .Cells(9, 0).Value)
                    Cmd.Parameters.AddWithValue("@K", .Cells(10, 0).Value)
                End With
                With sprTrat.Sheets(0)
                    Cmd.Parameters.AddWithValue("@L", .Cells(0, 0).Value)
                    Cmd.Parameters.AddWithValue("@M", .Cells(1, 0).Value)
                    Cmd.Parameters.AddWithValue("@N", .Cells(2, 0).Value)
                    Cmd.Parameters.AddWithValue("@O", .Cells(3, 0).Value)
                End With
                Cmd.ExecuteNonQuery()
                myTrans.Commit()
                Catch
                    myTrans.Rollback()
                    Throw
                Finally
                    Cmd.Dispose()
                    ' The connection is closed whether the commit succeeded or not.
                    Cnx.Close()
                End Try

                Comum.Comum_MdVariaveis.flagPrecisaSalvar = True

                ' Called with 0 and 2 only after a successful save.
                ApagaResultados(0)
                ApagaResultados(2)
            End If
            ' DialogResult is OK on every path that reaches here, including when nothing changed
            ' and nothing was written.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()

        Catch ex As Exception
            MessageBox.Show("Erro na Rotina Qual_frmDadDem_OK_Click()." & Environment.NewLine & ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Only types 1 and 3 set a table and title; the type is kept for Load and OK.
    ''' </summary>
    Public Sub New(ByVal TipoPto As Integer)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        mTipoPto = TipoPto
        Select Case TipoPto
            Case 1
                QualTab = "Tk_No_FEA"
                Me.Text = "Dados do nó de passagem"
            Case 3
                QualTab = "Tk_Dem_FEA"
                Me.Text = "Dados da demanda"
        End Select
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub cboPtoLanc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPtoLanc.Click
        ' Choosing from the receiving-node list counts as an edit once loading has finished.
        If Not EstaCarregando Then MudouValor = True
    End Sub

    ''' <summary>
    ''' Selects the whole text on focus so typing replaces the current value.
    ''' </summary>
    Private Sub Txt_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtDemPrior.GotFocus, TxtDem.GotFocus, TxtNome.GotFocus, txtCoefDiss.GotFocus
        Dim Txt As TextBox = CType(sender, TextBox)
        Txt.SelectAll()
    End Sub

    ''' <summary>
    ''' Filters keystrokes per box through ObjKeyPress, whose return value becomes e.Handled; the
    ''' mode is 2 for the name, 1 for demand and discharge, and 0 for priority.
    ''' </summary>
    Private Sub Txt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtLanc.KeyPress, TxtDemPrior.KeyPress, TxtNome.KeyPress, TxtDem.KeyPress
        Dim txt As String = CType(sender, TextBox).Name
        Select Case txt
            Case TxtNome.Name
                e.Handled = Aloca_MdRotinas.ObjKeyPress(e.KeyChar, 2) 'texto

            Case TxtDem.Name, txtLanc.Name
                e.Handled = Aloca_MdRotinas.ObjKeyPress(e.KeyChar, 1) 'num

            Case TxtDemPrior.Name
                e.Handled = Aloca_MdRotinas.ObjKeyPress(e.KeyChar, 0) 'int

        End Select
    End Sub

    Private Sub Txt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLanc.TextChanged, TxtNome.TextChanged, TxtDemPrior.TextChanged, TxtDem.TextChanged, txtCoefDiss.TextChanged
        If Not EstaCarregando Then MudouValor = True
    End Sub

    ''' <summary>
    ''' Shows the panel for the point type, then loads both the node row and the demand row for
    ''' PtoClicado on one connection, fills the receiving-node list, resolves the stored
    ''' receiving-node number to a name, and finally fills both sheets from the QualTab row on a
    ''' second connection.
    ''' </summary>
    Private Sub Qual_frmDadDem_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If mTipoPto = 1 Then
            gprNoPassagem.Visible = True
            gprDemanda.Visible = False
        Else
            gprNoPassagem.Visible = False
            gprDemanda.Visible = True
        End If

        ' Set before any control is filled so the change handlers leave MudouValor false.
        EstaCarregando = True
        MudouValor = False
        Dim Cnx As OleDb.OleDbConnection = Nothing
        Dim Rst As OleDb.OleDbDataReader = Nothing
        Try
            Dim Cmd As OleDb.OleDbCommand
            Dim ptoLanc As Integer
            Cnx = New OleDb.OleDbConnection(CnxString)
            Cnx.Open()

            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++ NO DE PASSAGEM
            Cmd = New OleDb.OleDbCommand("SELECT Nome, Lanc, Qual_CoefAeracao " & _
                                         "FROM Tk_No_FEA " & _
                                         "WHERE NumPonto = " & PtoClicado, Cnx)
            Rst = Cmd.ExecuteReader
            With Rst
                If .Read Then
                    txtNomeNo.Text = .GetString(.GetOrdinal("Nome"))
                    pNomeNo = txtNomeNo.Text
                    ' The title gets the node name appended when a node row exists, and the demand
                    ' name below is appended the same way.
                    Me.Text &= " " & txtNomeNo.Text
                    txtLancNo.Text = .GetFloat(.GetOrdinal("Lanc")).ToString("0.000")
                    ' pLancNo comes from the column rather than the formatted text, so it keeps
                    ' full precision.
                    pLancNo = .GetFloat(.GetOrdinal("Lanc"))
                    txtCoefDiss.Text = .GetFloat(.GetOrdinal("Qual_CoefAeracao")).ToString("0.0")
                End If
            End With
            Rst.Close()

            ' The list holds every node name in Tk_No_FEA; these are the choices for a demand's
            ' receiving node.
            cboPtoLanc.Items.Clear()
            Cmd = New OleDb.OleDbCommand("SELECT Nome FROM Tk_No_FEA", Cnx)
            Rst = Cmd.ExecuteReader
            With Rst
                While .Read
                    cboPtoLanc.Items.Add(.GetString(.GetOrdinal("Nome")))
                End While
            End With
            Rst.Close()
            Cmd.Dispose()

            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++ DEMANDA
            Cmd = New OleDb.OleDbCommand("SELECT Nome, Dem, DemPrior, Lanc, PtoLanc " & _
                                         "FROM Tk_Dem_FEA " & _
                                         "WHERE NumPonto = " & PtoClicado, Cnx)
            Rst = Cmd.ExecuteReader
            With Rst
                If .Read Then
                    TxtNome.Text = .GetString(.GetOrdinal("Nome"))
                    Me.Text &= " " & TxtNome.Text
                    TxtDem.Text = .GetDouble(.GetOrdinal("Dem")).ToString("0.000")
                    TxtDemPrior.Text = .GetInt16(.GetOrdinal("DemPrior")).ToString
                    ' Dem above zero avoids dividing by zero; Lanc 0.5 with Dem 2 shows "25.0",
                    ' and a zero demand shows "0.0".
                    If .GetDouble(.GetOrdinal("Dem")) > 0 Then
                        txtLanc.Text = ((.GetFloat(.GetOrdinal("Lanc")) / .GetDouble(.GetOrdinal("Dem"))) * 100).ToString("0.0")
                    Else
                        txtLanc.Text = "0.0"
                    End If
                    ' Receiving-node number as stored; 0 means none, matching what OK writes when
                    ' no node is chosen.
                    ptoLanc = .GetInt16(.GetOrdinal("PtoLanc"))

                    pNome = TxtNome.Text
                    pDem = .GetDouble(.GetOrdinal("Dem"))
                    pDemPrior = .GetInt16(.GetOrdinal("DemPrior"))
                    If .GetDouble(.GetOrdinal("Dem")) > 0 Then
                        ' After loading, pLanc holds the flow in m³/s, the same unit that OK
                        ' stores.
                        pLanc = .GetFloat(.GetOrdinal("Lanc"))
                    Else
                        pLanc = 0
                    End If
                    ' Reset here and filled only if the stored number resolves to a node name
                    ' below.
                    pPtoLanc = ""

                End If
            End With
            Rst.Close()
            Cmd.Dispose()
            ' With no nodes at all, the receiving-node list is disabled.
            If cboPtoLanc.Items.Count = 0 Then
                cboPtoLanc.Enabled = False
            Else
                If ptoLanc > 0 Then
                    Cmd = New OleDb.OleDbCommand("SELECT Nome FROM Tk_No_FEA WHERE NumPonto = " & ptoLanc, Cnx)
                    Rst = Cmd.ExecuteReader
                    With Rst
                        If .Read Then
                            cboPtoLanc.Text = .GetString(.GetOrdinal("Nome"))
                            pPtoLanc = .GetString(.GetOrdinal("Nome"))
                        End If
                    End With
                    Rst.Close()
                    Cmd.Dispose()
                End If
            End If

            Cnx.Close()

            ' The two sheets are prepared, mode 1 for loads and 2 for treatment, before the row
            ' values are written into their column 0.
            Qual_modRotinas.MontaPlanLancTratCond(sprLanc.Sheets(0), 1)
            Qual_modRotinas.MontaPlanLancTratCond(sprTrat.Sheets(0), 2)

            Cnx = New OleDb.OleDbConnection(CnxString)
            Cnx.Open()
            Cmd = New OleDb.OleDbCommand("SELECT * FROM " & QualTab & " WHERE NumPonto = " & PtoClicado, Cnx)
            Rst = Cmd.ExecuteReader
            With Rst
                If .Read Then
                    ' lblLanc shows the Lanc value of the QualTab row with three decimals.
                    lblLanc.Text = .GetFloat(.GetOrdinal("Lanc")).ToString("0.000")
                    With sprLanc.Sheets(0)
                        .Cells(0, 0).Value = Rst.GetValue(Rst.GetOrdinal("Qual_ConcColi"))
                        .Cells(1, 0).Value = Rst.GetValue(Rst.GetOrdinal("Qual_ConcFosf"))
                        .Cells(2, 0).Value = Rst.GetValue(Rst.GetOrdinal("Qual_ConcDBO"))
                        .Cells(3, 0).Value = Rst.GetValue(Rst.GetOrdinal("Qual_ConcOD"))
                        .Cells(4, 0).Value = Rst.GetValue(Rst.GetOrdinal("Qual_ConcTDS"))
                        .Cells(5, 0).Value = Rst.GetValue(Rst.GetOrdinal("Qual_ConcAlgas"))
                        .Cells(6, 0).Value = Rst.GetValue(Rst.GetOrdinal("Qual_ConcNitro"))
                        .Cells(7, 0).Value = Rst.GetValue(Rst.GetOrdinal("Qual_ConcAmonia"))
                        .Cells(8, 0).Value = Rst.GetValue(Rst.GetOrdinal("Qual_ConcNitri"))
                        .Cells(9, 0).Value = Rst.GetValue(Rst.GetOrdinal("Qual_ConcNitra"))
                        .Cells(10, 0).Value = Rst.GetValue(Rst.GetOrdinal("Qual_ConcTemp"))
                    End With
                    With sprTrat.Sheets(0)
                        .Cells(0, 0).Value = Rst.GetValue(Rst.GetOrdinal("Qual_TratColi"))
                        .Cells(1, 0).Value = Rst.GetValue(Rst.GetOrdinal("Qual_TratFosf"))
                        .Cells(2, 0).Value = Rst.GetValue(Rst.GetOrdinal("Qual_TratDBO"))
                        .Cells(3, 0).Value = Rst.GetValue(Rst.GetOrdinal("Qual_TratNitro"))
                    End With
                End If
            End With
            Rst.Close()
            Cmd.Dispose()
            Cnx.Close()

            ' Only a load that completes clears the flag; after that, edits start counting.
            EstaCarregando = False
        Catch ex As Exception
            ' On failure the reader and connection are closed, the error is shown and the form
            ' closes.
            If Rst IsNot Nothing AndAlso Not Rst.IsClosed Then Rst.Close()
            If Cnx IsNot Nothing Then Cnx.Close()
            MessageBox.Show("Erro na Rotina Qual_frmDadDem_Load." & Environment.NewLine & ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
        End Try
        ' Runs on both the success and failure paths.
        cboPtoLanc.Visible = True
        lblPtoLanc.Visible = True
    End Sub

    ''' <summary>
    ''' Sheet edits count as changes only after loading finishes.
    ''' </summary>
    Private Sub Spr_Change(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.ChangeEventArgs) Handles sprLanc.Change, sprTrat.Change
        If Not EstaCarregando Then MudouValor = True
    End Sub

    ''' <summary>
    ''' Any key pressed in a sheet counts as an edit, regardless of EstaCarregando.
    ''' </summary>
    Private Sub Spr_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles sprLanc.KeyDown, sprTrat.KeyDown
        MudouValor = True
    End Sub

    Private Sub TxtNo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLancNo.GotFocus, txtNomeNo.GotFocus
        Dim Txt As TextBox = CType(sender, TextBox)
        Txt.SelectAll()
    End Sub

    ''' <summary>
    ''' Same filtering as Txt_KeyPress for the node panel: mode 2 for the name, 1 for the discharge.
    ''' </summary>
    Private Sub TxtNo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtLancNo.KeyPress, txtNomeNo.KeyPress
        Dim txt As String = CType(sender, TextBox).Name
        Select Case txt
            Case txtNomeNo.Name
                e.Handled = Aloca_MdRotinas.ObjKeyPress(e.KeyChar, 2) 'texto

            Case txtLancNo.Name
                e.Handled = Aloca_MdRotinas.ObjKeyPress(e.KeyChar, 1) 'num

        End Select
    End Sub

    ''' <summary>
    ''' txtCoefDiss is also handled by Txt_TextChanged, so both handlers run for it and both set the
    ''' same flag.
    ''' </summary>
    Private Sub TxtNo_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLancNo.TextChanged, txtNomeNo.TextChanged, txtCoefDiss.TextChanged
        If Not EstaCarregando Then MudouValor = True
    End Sub
End Class
