' Shows a grid for editing one kind of per-element data and writes the edited rows back to the
' database. The shared Dados value picks the kind, and VarDados(1..TotDados) lists the elements,
' one per grid row. On load the form sets its title, builds the sheet with MontaPlanDados and
' fills row i-1 from the table row of VarDados(i). That row is found by NumPonto for reservoirs,
' demands and pass-through nodes, and by UID for links. Cell changes after loading, and pastes
' reported by CopiaPlan, mark the grid as edited. An OK close after an edit checks every cell,
' cancels the close at the first bad value, and otherwise updates all rows in one transaction,
' sets flagPrecisaSalvar and calls ApagaResultados(0).
Imports System.Data.OleDb
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports PelsaVex.Uteis

Namespace Comum
''' <summary>
''' The form depends on state its caller sets first: Dados chooses the columns, the title, the
''' checks and the target table, VarDados and TotDados give the elements in row order, and CnxString
''' names the database used for both reading and saving.
''' </summary>
Public Class Comum_FrDados

#Region "Variáveis globais"
    ''' <summary>
    ''' Becomes True only at the end of Load, after every row has been filled, so Change events
    ''' raised while the sheet is built and filled are not taken as user edits.
    ''' </summary>
    Private Carregou As Boolean
    ''' <summary>
    ''' Tells FormClosing whether this close counts as an OK close; FormClosing sets it from
    ''' DialogResult and then clears it before validating.
    ''' </summary>
    Private ClicouBotOk As Boolean
    ''' <summary>
    ''' Set by a cell change once loading is done, or by a paste that CopiaPlan reports; nothing in
    ''' this form resets it, so after one edit every later OK close validates and saves the whole
    ''' grid, not only the changed cells.
    ''' </summary>
    Private Mudou As Boolean
#End Region

#Region "Form"

    ''' <summary>
    ''' Records the Ok press; FormClosing overwrites this value from DialogResult before it reads
    ''' it, so this assignment alone does not decide whether data is saved.
    ''' </summary>
    Private Sub botOk_Click(ByVal sender As Object, _
                            ByVal e As System.EventArgs) Handles botOk.Click
        ClicouBotOk = True
    End Sub

    ''' <summary>
    ''' Validates the grid and then saves it, keeping the form open through e.Cancel when a value is
    ''' refused or the save throws. Rows are checked top to bottom and columns left to right; the
    ''' first bad cell ends the method, so each attempt reports one message, and MostraMensagem gets
    ''' the sheet, row and column of that cell.
    ''' </summary>
    Private Sub Comum_FrDados_FormClosing(ByVal sender As Object, _
                                          ByVal e As System.Windows.Forms.FormClosingEventArgs) _
                                          Handles Me.FormClosing
        Try
            ' Tst and St carry a failed check and its message to the report step at the end of
            ' each column; Tst starts False and is never set back, because the first failure
            ' leaves the sub.
            Dim Tst As Boolean
            Dim St, NomeTb As String
            Dim i, j, k, l As Integer
            ' Holds the format the current cell must match; before any use it is replaced by one
            ' of the shared types CellNum02, CellNum03, CellNum04 or CellNum05, chosen by data
            ' kind or by column.
            Dim Cell As New CellType.NumberCellType
            ' Changes are written only when the close came from Ok and at least one edit was seen.
            ' Closing with Cancel, with the window button, or with no edits writes nothing. The
            ' flag is cleared before validation, so after a rejected value the user must press Ok
            ' again to retry the save.
            ' Mono raises FormClosing before the Ok button's Click, whose flag would outlast a refused Ok, so the DialogResult alone marks an Ok close.
            ClicouBotOk = (DialogResult = DialogResult.OK)
            If ClicouBotOk And Mudou Then
                ClicouBotOk = False
                ' Picks one format for the kinds whose columns all share it: two-decimal for
                ' allocations, concentrations, coliform/phosphorus and algae, three-decimal for
                ' treatment. Demands, link characteristics, BOD/DO and nitrogen choose per column
                ' inside their own loops.
                Select Case Dados
                    Case DadGlo.AlocaRes, DadGlo.AlocaPas, DadGlo.AlocaLnk, _
                         DadGlo.QualRes_CondIni, DadGlo.QualDem_Lanc, _
                         DadGlo.QualPas_Lanc, DadGlo.QualLnk_ColiFosf, _
                         DadGlo.QualLnk_Algas
                        Cell = CellNum02
                    Case DadGlo.QualDem_Trat, DadGlo.QualPas_Trat
                        Cell = CellNum03
                End Select
                ' First group: every cell of every row must hold numeric text that fits the chosen
                ' format, and only after the whole sheet passes do the range checks below run, so
                ' they can convert with CSng without failing on text.
                Select Case Dados
                    Case DadGlo.AlocaRes, DadGlo.AlocaPas, _
                        DadGlo.AlocaLnk, DadGlo.QualRes_CondIni, _
                        DadGlo.QualDem_Lanc, DadGlo.QualDem_Trat, _
                        DadGlo.QualPas_Lanc, DadGlo.QualPas_Trat, _
                        DadGlo.QualLnk_ColiFosf, DadGlo.QualLnk_Algas
                        With sprDados.Sheets(0)
                            For l = 0 To .RowCount - 1
                                For k = 0 To .ColumnCount - 1
                                    ' Both tests are needed: IsNumeric looks at the displayed
                                    ' text, while IsValid checks the stored value against the
                                    ' limits of the cell format.
                                    If Not FuncoesComuns.IsNumeric(.Cells(l, k).Text) Or _
                                            Not Cell.IsValid(.Cells(l, k).Value) Then
                                        MostraMensagem("O valor não é válido.", Nothing, 0, sprDados, 0, l, k)
                                        e.Cancel = True
                                        Exit Sub
                                    End If
                                Next
                            Next
                        End With
                        ' Coliform and phosphorus decay coefficients, columns 0 and 1, are capped
                        ' at 10; exactly 10 passes, 10.01 is refused with the message for its
                        ' column.
                        If Dados = DadGlo.QualLnk_ColiFosf Then
                            With sprDados.Sheets(0)
                                For l = 0 To .RowCount - 1
                                    For k = 0 To .ColumnCount - 1
                                        Select Case k
                                            Case 0
                                                If CSng(.Cells(l, k).Value) > 10 Then
                                                    Tst = True
                                                    St = "O coeficiente de decaimento de coliformes deve ser menor ou igual a 10."
                                                End If
                                            Case 1
                                                If CSng(.Cells(l, k).Value) > 10 Then
                                                    Tst = True
                                                    St = "O coeficiente de decaimento do fósforo deve ser menor ou igual a 10."
                                                End If
                                        End Select
                                        If Tst Then
                                            MostraMensagem(St, Nothing, 0, sprDados, 0, l, k)
                                            e.Cancel = True
                                            Exit Sub
                                        End If
                                    Next
                                Next
                            End With
                        End If
                        ' Algae parameters, one per column; columns 2 and 8 have no range of their
                        ' own and are only held to the format check above. Each failing case
                        ' stores its message and the shared step after the Select reports it at
                        ' that cell.
                        If Dados = DadGlo.QualLnk_Algas Then
                            With sprDados.Sheets(0)
                                For l = 0 To .RowCount - 1
                                    For k = 0 To .ColumnCount - 1
                                        Select Case k
                                            Case 0
                                                If CSng(.Cells(l, k).Value) < 1 Or _
                                                        CSng(.Cells(l, k).Value) > 3 Then
                                                    Tst = True
                                                    St = "A taxa de crescimento máximo das algas deve ser maior ou igual a 1 e " & _
                                                        "menor ou igual a 3."
                                                End If
                                            Case 1
                                                If CSng(.Cells(l, k).Value) < 0.05 Or _
                                                        CSng(.Cells(l, k).Value) > 0.5 Then
                                                    Tst = True
                                                    St = "A taxa de respiração das algas deve ser maior ou igual a 0.05 e " & _
                                                        "menor ou igual a 0.5."
                                                End If
                                            ' The lower bound 1.4 is compared with a Single, and a
                                            ' Single rounded near 1.4 can land just under the
                                            ' Double literal, so the Abs test lets values within
                                            ' 0.0001 pass. Example: 1.39995 differs by 0.00005 and
                                            ' is accepted, 1.39 differs by 0.01 and is refused;
                                            ' 1.8 is a plain upper bound.
                                            Case 3
                                                If (CSng(.Cells(l, k).Value) < 1.4 And _
                                                        Math.Abs(CSng(.Cells(l, k).Value) - 1.4) > 0.0001) Or _
                                                       CSng(.Cells(l, k).Value) > 1.8 Then
                                                    Tst = True
                                                    St = "A produção de oxigênio pelo crescimento das algas deve ser maior ou igual a " & _
                                                        "1.4 e menor ou igual a 1.8."
                                                End If
                                            Case 4
                                                If CSng(.Cells(l, k).Value) < 1.6 Or _
                                                        CSng(.Cells(l, k).Value) > 2.3 Then
                                                    Tst = True
                                                    St = "O consumo de oxigênio pela respiração das algas deve ser maior ou igual a " & _
                                                        "1.6 e menor ou igual a 2.3."
                                                End If
                                            ' Only an upper bound, with the same 0.0001 allowance
                                            ' for Single rounding near 0.09. Example: 0.09005
                                            ' exceeds 0.09 by 0.00005 and passes, 0.0902 exceeds
                                            ' it by 0.0002 and is refused; there is no lower limit
                                            ' beyond the format.
                                            Case 5
                                                If CSng(.Cells(l, k).Value) > 0.09 And _
                                                        Math.Abs(CSng(.Cells(l, k).Value) - 0.09) > 0.0001 Then
                                                    Tst = True
                                                    St = "A presença de nitrogênio deve ser menor ou igual a 0.09."
                                                End If
                                            Case 6
                                                If CSng(.Cells(l, k).Value) < 0.012 Or _
                                                        CSng(.Cells(l, k).Value) > 0.015 Then
                                                    Tst = True
                                                    St = "A presença de fósforo deve ser maior ou igual a 0.012 e " & _
                                                        "menor ou igual a 0.015."
                                                End If
                                            Case 7
                                                If CSng(.Cells(l, k).Value) < 0.4 Or _
                                                        CSng(.Cells(l, k).Value) > 0.5 Then
                                                    Tst = True
                                                    St = "O fator da luz disponível para fotossíntese deve ser maior ou igual a 0.4 e " & _
                                                        "menor ou igual a 0.5."
                                                End If
                                            ' Mean daylight intensity has only an upper bound of
                                            ' 400, while column 10 must lie between 250 and 500
                                            ' inclusive.
                                            Case 9
                                                If CSng(.Cells(l, k).Value) > 400 Then
                                                    Tst = True
                                                    St = "A intensidade média da luz do dia deve ser menor ou igual a 400."
                                                End If
                                            Case 10
                                                If CSng(.Cells(l, k).Value) < 250 Or _
                                                        CSng(.Cells(l, k).Value) > 500 Then
                                                    Tst = True
                                                    St = "A intensidade da luz para o desenvolvimento ótimo das algas deve ser maior ou " & _
                                                        "igual a 250 e menor ou igual a 500."
                                                End If
                                        End Select
                                        If Tst Then
                                            MostraMensagem(St, Nothing, 0, sprDados, 0, l, k)
                                            e.Cancel = True
                                            Exit Sub
                                        End If
                                    Next
                                Next
                            End With
                        End If
                    ' Demands: columns 0 to 2 are numbers, column 1 with CellNum05 and columns 0
                    ' and 2 with CellNum02; column 3 holds the name of the launch point chosen
                    ' from a combo and skips the format test.
                    Case DadGlo.AlocaDem
                        With sprDados.Sheets(0)
                            For l = 0 To .RowCount - 1
                                For k = 0 To .ColumnCount - 1
                                    If k < 3 Then
                                        Select Case k
                                            Case 0, 2
                                                Cell = CellNum02
                                            Case 1
                                                Cell = CellNum05
                                        End Select
                                        If Not FuncoesComuns.IsNumeric(.Cells(l, k).Text) Or _
                                                Not Cell.IsValid(.Cells(l, k).Value) Then
                                            Tst = True
                                            St = "O valor não é válido."
                                        End If
                                    End If
                                    ' Range checks run only while no format failure has been
                                    ' found, since CSng on non-numeric text would throw.
                                    If Not Tst Then
                                        Select Case k
                                            ' The launch in column 2 may not exceed the demand in
                                            ' column 0 of the same row; the 0.00001 allowance
                                            ' absorbs Single rounding. Example: demand 5 with
                                            ' launch 5.000005 differs by 0.000005 and passes,
                                            ' launch 5.1 is refused.
                                            Case 2
                                                If CSng(.Cells(l, k).Value) > CSng(.Cells(l, 0).Value) And _
                                                        Math.Abs(CSng(.Cells(l, k).Value) - CSng(.Cells(l, 0).Value)) > 0.00001 Then
                                                    Tst = True
                                                    St = "O lançamento não pode ser maior que a demanda."
                                                End If
                                            ' A positive launch needs a point name; with zero
                                            ' launch the name is cleared here, during validation,
                                            ' so the sheet already shows it empty even if a later
                                            ' row then stops the save, and the save writes 0 for
                                            ' that point.
                                            Case 3
                                                If CSng(.Cells(l, 2).Value) > 0 Then
                                                    If CStr(.Cells(l, k).Value) = "" Then
                                                        Tst = True
                                                        St = "É necessário definir um ponto de lançamento."
                                                    End If
                                                Else
                                                    .Cells(l, k).Value = ""
                                                End If
                                        End Select
                                    End If
                                    If Tst Then
                                        MostraMensagem(St, Nothing, 0, sprDados, 0, l, k)
                                        e.Cancel = True
                                        Exit Sub
                                    End If
                                Next
                            Next
                        End With
                    ' Link characteristics: column 6 is the class combo and is skipped, column 3
                    ' (slope) uses CellNum04 and the others CellNum02. Column 0 is the geographic
                    ' length, locked at load and never written back, yet it still has to pass the
                    ' format check.
                    Case DadGlo.QualLnk_Carac
                        With sprDados.Sheets(0)
                            For l = 0 To .RowCount - 1
                                For k = 0 To .ColumnCount - 1
                                    If k <> 6 Then
                                        Select Case k
                                            Case 0, 1, 2, 4, 5, 7, 8, 9
                                                Cell = CellNum02
                                            Case 3
                                                Cell = CellNum04
                                        End Select
                                        If Not FuncoesComuns.IsNumeric(.Cells(l, k).Text) Or _
                                                Not Cell.IsValid(.Cells(l, k).Value) Then
                                            Tst = True
                                            St = "O valor não é válido."
                                        End If
                                    End If
                                    If Not Tst Then
                                        Select Case k
                                            ' A calculation length of exactly zero is refused; any
                                            ' bound on negatives is left to the cell format.
                                            Case 1
                                                If CSng(.Cells(l, k).Value) = 0 Then
                                                    Tst = True
                                                    St = "O comprimento de cálculo deve ser maior que zero."
                                                End If
                                            ' Which of slope, Manning n and velocity must be
                                            ' nonzero depends on Tk_G.Qual_CalcVeloc, matching
                                            ' Load, which locks velocity when it is computed and
                                            ' locks slope and Manning n otherwise; only the
                                            ' editable ones are checked against zero.
                                            Case 3
                                                If CSng(.Cells(l, k).Value) = 0 And Tk_G.Qual_CalcVeloc Then
                                                    Tst = True
                                                    St = "A declividade do canal deve ser maior que zero."
                                                End If
                                            Case 4
                                                If CSng(.Cells(l, k).Value) = 0 And Tk_G.Qual_CalcVeloc Then
                                                    Tst = True
                                                    St = "O valor do n de Manning deve ser maior que zero."
                                                End If
                                            Case 5
                                                If CSng(.Cells(l, k).Value) = 0 And Not Tk_G.Qual_CalcVeloc Then
                                                    Tst = True
                                                    St = "O valor da velocidade deve ser maior que zero."
                                                End If
                                        End Select
                                    End If
                                    If Tst Then
                                        MostraMensagem(St, Nothing, 0, sprDados, 0, l, k)
                                        e.Cancel = True
                                        Exit Sub
                                    End If
                                Next
                            Next
                        End With
                    ' BOD/DO: column 2 is the K2 formula combo and skips the format test; every
                    ' other column uses CellNum02, with upper limits 10, 10, 100 and 1 for columns
                    ' 0, 1, 3 and 4.
                    Case DadGlo.QualLnk_DBOOD
                        With sprDados.Sheets(0)
                            For l = 0 To .RowCount - 1
                                For k = 0 To .ColumnCount - 1
                                    If k <> 2 Then
                                        Cell = CellNum02
                                        If Not FuncoesComuns.IsNumeric(.Cells(l, k).Text) Or _
                                                Not Cell.IsValid(.Cells(l, k).Value) Then
                                            Tst = True
                                            St = "O valor não é válido."
                                        End If
                                    End If
                                    If Not Tst Then
                                        Select Case k
                                            Case 0
                                                If CSng(.Cells(l, k).Value) > 10 Then
                                                    Tst = True
                                                    St = "A taxa de decaimento da DBO deve ser menor ou igual a 10."
                                                End If
                                            Case 1
                                                If CSng(.Cells(l, k).Value) > 10 Then
                                                    Tst = True
                                                    St = "A taxa de sedimentação da DBO deve ser menor ou igual a 10."
                                                End If
                                            Case 3
                                                If CSng(.Cells(l, k).Value) > 100 Then
                                                    Tst = True
                                                    St = "O coeficiente de reaeração deve ser menor ou igual a 100."
                                                End If
                                            Case 4
                                                If CSng(.Cells(l, k).Value) > 1 Then
                                                    Tst = True
                                                    St = "A demanda de oxigênio do sedimento deve ser menor ou igual a 1."
                                                End If
                                        End Select
                                    End If
                                    If Tst Then
                                        MostraMensagem(St, Nothing, 0, sprDados, 0, l, k)
                                        e.Cancel = True
                                        Exit Sub
                                    End If
                                Next
                            Next
                        End With
                    ' Nitrogen: columns 0 to 4 use CellNum02 and column 5 uses CellNum04; column 3
                    ' has no range beyond its format.
                    Case DadGlo.QualLnk_Nitro
                        With sprDados.Sheets(0)
                            For l = 0 To .RowCount - 1
                                For k = 0 To .ColumnCount - 1
                                    Select Case k
                                        Case 0, 1, 2, 3, 4
                                            Cell = CellNum02
                                        Case 5
                                            Cell = CellNum04
                                    End Select
                                    If Not FuncoesComuns.IsNumeric(.Cells(l, k).Text) Or _
                                            Not Cell.IsValid(.Cells(l, k).Value) Then
                                        Tst = True
                                        St = "O valor não é válido."
                                    End If
                                    If Not Tst Then
                                        Select Case k
                                            Case 0
                                                If CSng(.Cells(l, k).Value) > 10 Then
                                                    Tst = True
                                                    St = "A taxa de reação do nitrogênio orgânico deve ser menor ou igual a 10."
                                                End If
                                            Case 1
                                                If CSng(.Cells(l, k).Value) > 10 Then
                                                    Tst = True
                                                    St = "A taxa de reação da amônia deve ser menor ou igual a 10."
                                                End If
                                            Case 2
                                                If CSng(.Cells(l, k).Value) > 10 Then
                                                    Tst = True
                                                    St = "A taxa de reação do nitrito deve ser menor ou igual a 10."
                                                End If
                                            Case 4
                                                ' Both ends of 0.02 to 0.4 allow 0.0001 for Single
                                                ' rounding. Example: 0.40005 is over by 0.00005 and
                                                ' passes, 0.41 is refused, 0.01995 passes, 0.019 is
                                                ' refused.
                                                If (CSng(.Cells(l, k).Value) < 0.02 And _
                                                        Math.Abs(CSng(.Cells(l, k).Value) - 0.02) > 0.0001) Or _
                                                        (CSng(.Cells(l, k).Value) > 0.4 And _
                                                        Math.Abs(CSng(.Cells(l, k).Value) - 0.4) > 0.0001) Then
                                                    Tst = True
                                                    St = "O coeficiente de meia saturação do nitrogênio deve ser maior ou igual a " & _
                                                            "0.02 e menor ou igual a 0.4."
                                                End If
                                            Case 5
                                                ' The allowance here is 0.00001, ten times tighter
                                                ' than in column 4. Example: 0.100005 is over by
                                                ' 0.000005 and passes, while 0.10005 is over by
                                                ' 0.00005 and is refused, though the same excess
                                                ' passes in column 4.
                                                If (CSng(.Cells(l, k).Value) < 0.02 And _
                                                        Math.Abs(CSng(.Cells(l, k).Value) - 0.02) > 0.00001) Or _
                                                        (CSng(.Cells(l, k).Value) > 0.1 And _
                                                        Math.Abs(CSng(.Cells(l, k).Value) - 0.1) > 0.00001) Then
                                                    Tst = True
                                                    St = "O coeficiente de meia saturação do fósforo deve ser maior ou igual a " & _
                                                            "0.02 e menor ou igual a 0.1."
                                                End If
                                        End Select
                                    End If
                                    If Tst Then
                                        MostraMensagem(St, Nothing, 0, sprDados, 0, l, k)
                                        e.Cancel = True
                                        Exit Sub
                                    End If
                                Next
                            Next
                        End With
                End Select
                ' Reached only when every cell passed. One connection and one ReadCommitted
                ' transaction cover all rows, so either every row of this grid is updated or, on
                ' an exception, none are.
                Dim Cnx As New OleDbConnection(CnxString)
                Cnx.Open()
                Dim Comd As New OleDbCommand
                Comd.Connection = Cnx
                Dim Trans As OleDbTransaction
                Trans = Cnx.BeginTransaction(IsolationLevel.ReadCommitted)
                Comd.Transaction = Trans
                Try
                Select Case Dados
                    Case DadGlo.AlocaRes
                        ' Row i-1 of the sheet belongs to VarDados(i); the element key is joined
                        ' into the WHERE text, the cell values go as parameters. OleDb binds
                        ' parameters by position, not by name, so the AddWithValue calls must keep
                        ' the order of the placeholders in the SQL.
                        For i = 1 To TotDados
                            Comd.CommandText = "UPDATE Tk_Res_FEA " & _
                                    "SET Qreg = @A " & _
                                    "WHERE NumPonto = " & VarDados(i).NumElemento
                            With sprDados.Sheets(0)
                                ' The one command object is reused for every UPDATE, so the
                                ' previous row's parameters must be cleared before adding new
                                ' ones.
                                Comd.Parameters.Clear()
                                Comd.Parameters.AddWithValue("@A", .Cells(i - 1, 0).Value)
                                Comd.ExecuteNonQuery()
                            End With
                        Next
                    Case DadGlo.AlocaDem
                        For i = 1 To TotDados
                            Comd.CommandText = "UPDATE Tk_Dem_FEA " & _
                                    "SET Dem = @A, DemPrior = @B, Lanc = @C, " & _
                                        "PtoLanc = @D " & _
                                    "WHERE NumPonto = " & VarDados(i).NumElemento
                            With sprDados.Sheets(0)
                                Comd.Parameters.Clear()
                                Comd.Parameters.AddWithValue("@A", .Cells(i - 1, 0).Value)
                                Comd.Parameters.AddWithValue("@B", .Cells(i - 1, 1).Value)
                                Comd.Parameters.AddWithValue("@C", .Cells(i - 1, 2).Value)
                                ' An empty point name is stored as 0, which Load reads back as no
                                ' point; any other name is turned back into a point number by
                                ' NomeToNumPonto.
                                If CStr(.Cells(i - 1, 3).Value) <> "" Then
                                    Comd.Parameters.AddWithValue("@D", NomeToNumPonto(CStr(.Cells(i - 1, 3).Value)))
                                Else
                                    Comd.Parameters.AddWithValue("@D", 0)
                                End If
                                Comd.ExecuteNonQuery()
                            End With
                        Next
                    ' Pass-through nodes store one launch value, in Tk_No_FEA by NumPonto.
                    Case DadGlo.AlocaPas
                        For i = 1 To TotDados
                            Comd.CommandText = "UPDATE Tk_No_FEA " & _
                                    "SET Lanc = @A " & _
                                    "WHERE NumPonto = " & VarDados(i).NumElemento
                            With sprDados.Sheets(0)
                                Comd.Parameters.Clear()
                                Comd.Parameters.AddWithValue("@A", .Cells(i - 1, 0).Value)
                                Comd.ExecuteNonQuery()
                            End With
                        Next
                    ' Links are keyed by UID rather than NumPonto; columns 0 and 1 map to Qref and
                    ' Qrestr.
                    Case DadGlo.AlocaLnk
                        For i = 1 To TotDados
                            Comd.CommandText = "UPDATE Tk_Link_FEA " & _
                                    "SET Qref = @A, Qrestr = @B " & _
                                    "WHERE UID = " & VarDados(i).NumElemento
                            With sprDados.Sheets(0)
                                Comd.Parameters.Clear()
                                Comd.Parameters.AddWithValue("@A", .Cells(i - 1, 0).Value)
                                Comd.Parameters.AddWithValue("@B", .Cells(i - 1, 1).Value)
                                Comd.ExecuteNonQuery()
                            End With
                        Next
                    ' These three kinds share the eleven concentration columns in the same order
                    ' and differ only in the table, chosen into NomeTb before the loop.
                    Case DadGlo.QualRes_CondIni, DadGlo.QualDem_Lanc, _
                         DadGlo.QualPas_Lanc
                        If Dados = DadGlo.QualRes_CondIni Then
                            NomeTb = "Tk_Res_FEA"
                        ElseIf Dados = DadGlo.QualDem_Lanc Then
                            NomeTb = "Tk_Dem_FEA"
                        ElseIf Dados = DadGlo.QualPas_Lanc Then
                            NomeTb = "Tk_No_FEA"
                        End If
                        For i = 1 To TotDados
                            Comd.CommandText = "UPDATE " & NomeTb & " " & _
                                    "SET Qual_ConcColi = @A, Qual_ConcFosf = @B, " & _
                                        "Qual_ConcDBO = @C, Qual_ConcOD = @D, " & _
                                        "Qual_ConcTDS = @E, Qual_ConcAlgas = @F, " & _
                                        "Qual_ConcNitro = @G, Qual_ConcAmonia = @H, " & _
                                        "Qual_ConcNitri = @I, Qual_ConcNitra = @J, " & _
                                        "Qual_ConcTemp = @K " & _
                                    "WHERE NumPonto = " & VarDados(i).NumElemento
                            With sprDados.Sheets(0)
                                Comd.Parameters.Clear()
                                Comd.Parameters.AddWithValue("@A", .Cells(i - 1, 0).Value)
                                Comd.Parameters.AddWithValue("@B", .Cells(i - 1, 1).Value)
                                Comd.Parameters.AddWithValue("@C", .Cells(i - 1, 2).Value)
                                Comd.Parameters.AddWithValue("@D", .Cells(i - 1, 3).Value)
                                Comd.Parameters.AddWithValue("@E", .Cells(i - 1, 4).Value)
                                Comd.Parameters.AddWithValue("@F", .Cells(i - 1, 5).Value)
                                Comd.Parameters.AddWithValue("@G", .Cells(i - 1, 6).Value)
                                Comd.Parameters.AddWithValue("@H", .Cells(i - 1, 7).Value)
                                Comd.Parameters.AddWithValue("@I", .Cells(i - 1, 8).Value)
                                Comd.Parameters.AddWithValue("@J", .Cells(i - 1, 9).Value)
                                Comd.Parameters.AddWithValue("@K", .Cells(i - 1, 10).Value)
                                Comd.ExecuteNonQuery()
                            End With
                        Next
                    ' The four treatment columns are saved the same way for demands and
                    ' pass-through nodes, the table again chosen into NomeTb.
                    Case DadGlo.QualDem_Trat, DadGlo.QualPas_Trat
                        If Dados = DadGlo.QualDem_Trat Then
                            NomeTb = "Tk_Dem_FEA"
                        ElseIf Dados = DadGlo.QualPas_Trat Then
                            NomeTb = "Tk_No_FEA"
                        End If
                        For i = 1 To TotDados
                            Comd.CommandText = "UPDATE " & NomeTb & " " & _
                                    "SET Qual_TratColi = @A, Qual_TratFosf = @B, " & _
                                        "Qual_TratDBO = @C, Qual_TratNitro = @D " & _
                                    "WHERE NumPonto = " & VarDados(i).NumElemento
                            With sprDados.Sheets(0)
                                Comd.Parameters.Clear()
                                Comd.Parameters.AddWithValue("@A", .Cells(i - 1, 0).Value)
                                Comd.Parameters.AddWithValue("@B", .Cells(i - 1, 1).Value)
                                Comd.Parameters.AddWithValue("@C", .Cells(i - 1, 2).Value)
                                Comd.Parameters.AddWithValue("@D", .Cells(i - 1, 3).Value)
                                Comd.ExecuteNonQuery()
                            End With
                        Next
                    ' Column 0, the geographic length, is read-only and not written, so the saved
                    ' fields start at column 1 with ComprCalc.
                    Case DadGlo.QualLnk_Carac
                        For i = 1 To TotDados
                            Comd.CommandText = "UPDATE Tk_Link_FEA " & _
                                    "SET ComprCalc = @A, Qual_Base = @B, " & _
                                        "Qual_Decliv = @C, Qual_Manning = @D, " & _
                                        "Qual_Veloc = @E, Qual_Classe = @F, " & _
                                        "Qual_Altitude = @G, Qual_T1 = @H, " & _
                                        "Qual_T2 = @I " & _
                                    "WHERE UID = " & VarDados(i).NumElemento
                            With sprDados.Sheets(0)
                                Comd.Parameters.Clear()
                                Comd.Parameters.AddWithValue("@A", .Cells(i - 1, 1).Value)
                                Comd.Parameters.AddWithValue("@B", .Cells(i - 1, 2).Value)
                                Comd.Parameters.AddWithValue("@C", .Cells(i - 1, 3).Value)
                                Comd.Parameters.AddWithValue("@D", .Cells(i - 1, 4).Value)
                                Comd.Parameters.AddWithValue("@E", .Cells(i - 1, 5).Value)
                                ' The class is stored as its index in CellCmbCaracClasse: the cell
                                ' text is compared to items 0 to 4 and the first match supplies
                                ' @F, which must be added between @E and @G to keep the positional
                                ' order.
                                For j = 0 To 4
                                    If .Cells(i - 1, 6).Text = CellCmbCaracClasse.Items(j) Then
                                        Comd.Parameters.AddWithValue("@F", j)
                                        Exit For
                                    End If
                                Next
                                Comd.Parameters.AddWithValue("@G", .Cells(i - 1, 7).Value)
                                Comd.Parameters.AddWithValue("@H", .Cells(i - 1, 8).Value)
                                Comd.Parameters.AddWithValue("@I", .Cells(i - 1, 9).Value)
                                Comd.ExecuteNonQuery()
                            End With
                        Next
                    Case DadGlo.QualLnk_ColiFosf
                        For i = 1 To TotDados
                            Comd.CommandText = "UPDATE Tk_Link_FEA " & _
                                    "SET Qual_CoefColi = @A, " & _
                                        "Qual_CoefFosf = @B " & _
                                    "WHERE UID = " & VarDados(i).NumElemento
                            With sprDados.Sheets(0)
                                Comd.Parameters.Clear()
                                Comd.Parameters.AddWithValue("@A", .Cells(i - 1, 0).Value)
                                Comd.Parameters.AddWithValue("@B", .Cells(i - 1, 1).Value)
                                Comd.ExecuteNonQuery()
                            End With
                        Next
                    Case DadGlo.QualLnk_DBOOD
                        For i = 1 To TotDados
                            Comd.CommandText = "UPDATE Tk_Link_FEA " & _
                                    "SET Qual_CoefKd = @A, Qual_CoefKs = @B, " & _
                                        "Qual_FormulaK2 = @C, Qual_CoefK2 = @D, " & _
                                        "Qual_CoefSOD = @E " & _
                                    "WHERE UID = " & VarDados(i).NumElemento
                            With sprDados.Sheets(0)
                                Comd.Parameters.Clear()
                                Comd.Parameters.AddWithValue("@A", .Cells(i - 1, 0).Value)
                                Comd.Parameters.AddWithValue("@B", .Cells(i - 1, 1).Value)
                                ' The K2 formula is stored as its index in CellCmbDboOdFormulaK2,
                                ' found the same way; Load turns the index back into text.
                                For j = 0 To 4
                                    If .Cells(i - 1, 2).Text = CellCmbDboOdFormulaK2.Items(j) Then
                                        Comd.Parameters.AddWithValue("@C", j)
                                        Exit For
                                    End If
                                Next
                                Comd.Parameters.AddWithValue("@D", .Cells(i - 1, 3).Value)
                                Comd.Parameters.AddWithValue("@E", .Cells(i - 1, 4).Value)
                                Comd.ExecuteNonQuery()
                            End With
                        Next
                    ' Eleven algae columns map in order to the eleven fields, the same order Load
                    ' reads them in.
                    Case DadGlo.QualLnk_Algas
                        For i = 1 To TotDados
                            Comd.CommandText = "UPDATE Tk_Link_FEA " & _
                                    "SET Qual_Gmax = @A, Qual_Kra = @B, " & _
                                        "Qual_Va = @C, Qual_RoA = @D, " & _
                                        "Qual_RoRA = @E, Qual_N = @F, " & _
                                        "Qual_P = @G, Qual_FatorF = @H, " & _
                                        "Qual_SD = @I, Qual_Ia = @J, " & _
                                        " Qual_Il = @K " & _
                                    "WHERE UID = " & VarDados(i).NumElemento
                            With sprDados.Sheets(0)
                                Comd.Parameters.Clear()
                                Comd.Parameters.AddWithValue("@A", .Cells(i - 1, 0).Value)
                                Comd.Parameters.AddWithValue("@B", .Cells(i - 1, 1).Value)
                                Comd.Parameters.AddWithValue("@C", .Cells(i - 1, 2).Value)
                                Comd.Parameters.AddWithValue("@D", .Cells(i - 1, 3).Value)
                                Comd.Parameters.AddWithValue("@E", .Cells(i - 1, 4).Value)
                                Comd.Parameters.AddWithValue("@F", .Cells(i - 1, 5).Value)
                                Comd.Parameters.AddWithValue("@G", .Cells(i - 1, 6).Value)
                                Comd.Parameters.AddWithValue("@H", .Cells(i - 1, 7).Value)
                                Comd.Parameters.AddWithValue("@I", .Cells(i - 1, 8).Value)
                                Comd.Parameters.AddWithValue("@J", .Cells(i - 1, 9).Value)
                                Comd.Parameters.AddWithValue("@K", .Cells(i - 1, 10).Value)
                                Comd.ExecuteNonQuery()
                            End With
                        Next
                    ' Six nitrogen columns map in order to the six fields read by Load.
                    Case DadGlo.QualLnk_Nitro
                        For i = 1 To TotDados
                            Comd.CommandText = "UPDATE Tk_Link_FEA " & _
                                    "SET Qual_CoefNitrogenio = @A, Qual_CoefAmonia = @B, " & _
                                        "Qual_CoefNitrito = @C, Qual_Fnit = @D, " & _
                                        "Qual_Ksn = @E, Qual_Ksp = @F " & _
                                    "WHERE UID = " & VarDados(i).NumElemento
                            With sprDados.Sheets(0)
                                Comd.Parameters.Clear()
                                Comd.Parameters.AddWithValue("@A", .Cells(i - 1, 0).Value)
                                Comd.Parameters.AddWithValue("@B", .Cells(i - 1, 1).Value)
                                Comd.Parameters.AddWithValue("@C", .Cells(i - 1, 2).Value)
                                Comd.Parameters.AddWithValue("@D", .Cells(i - 1, 3).Value)
                                Comd.Parameters.AddWithValue("@E", .Cells(i - 1, 4).Value)
                                Comd.Parameters.AddWithValue("@F", .Cells(i - 1, 5).Value)
                                Comd.ExecuteNonQuery()
                            End With
                        Next
                End Select
                ' Commit runs only after every row's UPDATE has executed; any exception rolls the
                ' transaction back and is rethrown to the outer handler. The Finally disposes the
                ' command and closes the connection on both paths.
                Trans.Commit()
                Catch
                    Trans.Rollback()
                    Throw
                Finally
                    Comd.Dispose()
                    Cnx.Close()
                End Try
                ' Reached only after a commit: marks the project as needing to be saved and calls
                ' ApagaResultados(0).
                flagPrecisaSalvar = True
                ApagaResultados(0)
            End If
        Catch ex As Exception
            ' Errors from validation or from the save, including a database error rethrown after
            ' rollback, end here; the close is cancelled so the grid and its edits stay on screen.
            MessageBox.Show("Erro na rotina Comum_FrDados_FormClosing." & _
                            Environment.NewLine & ex.Message, _
                            "Mensagem de Erro", MessageBoxButtons.OK, _
                            MessageBoxIcon.Error)
            e.Cancel = True
        End Try
    End Sub

    ''' <summary>
    ''' Sets the title for the data kind, builds the sheet with MontaPlanDados, then reads one
    ''' database row per element into grid row j-1. When no database row matches, that grid row
    ''' keeps whatever MontaPlanDados put there.
    ''' </summary>
    Private Sub Comum_FrDados_Load(ByVal sender As Object, _
                                   ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Select Case Dados
                Case DadGlo.AlocaRes
                    Me.Text = "Reservatórios"
                Case DadGlo.AlocaDem
                    Me.Text = "Demandas"
                Case DadGlo.AlocaPas
                    Me.Text = "Nós de passagem"
                Case DadGlo.AlocaLnk
                    Me.Text = "Links"
                Case DadGlo.QualRes_CondIni
                    Me.Text = "Reservatórios - condição inicial"
                Case DadGlo.QualDem_Lanc
                    Me.Text = "Demandas - lançamento"
                Case DadGlo.QualDem_Trat
                    Me.Text = "Demandas - tratamento"
                Case DadGlo.QualPas_Lanc
                    Me.Text = "Nós de passagem - lançamento"
                Case DadGlo.QualPas_Trat
                    Me.Text = "Nós de passagem - tratamento"
                Case DadGlo.QualLnk_Carac
                    Me.Text = "Links - características"
                Case DadGlo.QualLnk_ColiFosf
                    Me.Text = "Links - coliformes e fósforo"
                Case DadGlo.QualLnk_DBOOD
                    Me.Text = "Links - DBO e OD"
                Case DadGlo.QualLnk_Algas
                    Me.Text = "Links - algas"
                Case DadGlo.QualLnk_Nitro
                    Me.Text = "Links - nitrogênio"
            End Select
            ' The sheet must be built, with its columns and cell types, before any cell is written
            ' below.
            MontaPlanDados(sprDados.Sheets(0))
            Dim Tb As String = Nothing
            Dim j, k As Integer
            ' Holds the launch point number read for a demand row; 0 means no point.
            Dim NoIn As Integer = Nothing
            Dim PtoLanc() As String = Nothing
            Dim Cmd As OleDbCommand
            Dim Rd As OleDbDataReader = Nothing
            ' One connection serves every read; the inner Finally closes a reader left open and
            ' the connection even when a read throws, and the outer handler then reports the
            ' error.
            Dim Cnx As New OleDbConnection(CnxString)
            Cnx.Open()
            Try
            Select Case Dados
                Case DadGlo.AlocaRes
                    For j = 1 To TotDados
                        Cmd = New OleDbCommand("SELECT Qreg FROM Tk_Res_FEA " & _
                                               "WHERE NumPonto = " & VarDados(j).NumElemento, _
                                               Cnx)
                        Rd = Cmd.ExecuteReader
                        With Rd
                            If .Read Then
                                sprDados.Sheets(0).Cells(j - 1, 0).Value = .GetValue(0)
                            End If
                            .Close()
                        End With
                        Cmd.Dispose()
                    Next
                Case DadGlo.AlocaDem
                    k = 0
                    ' Fills the launch point combo: names from the table NomeTabela(1) & "_FEA"
                    ' are collected, growing the array by one per name, sorted, and set as items
                    ' only when at least one was found; otherwise the list stays empty after
                    ' Clear.
                    CellCmbDemLanc.Clear()
                    Cmd = New OleDbCommand("SELECT Nome FROM " & NomeTabela(1) & "_FEA", Cnx)
                    Rd = Cmd.ExecuteReader
                    With Rd
                        Do While .Read
                            ReDim Preserve PtoLanc(k)
                            PtoLanc(k) = .GetString(.GetOrdinal("Nome"))
                            k += 1
                        Loop
                        .Close()
                    End With
                    If k > 0 Then
                        Array.Sort(PtoLanc)
                        CellCmbDemLanc.Items = PtoLanc
                    End If
                    For j = 1 To TotDados
                        Cmd = New OleDbCommand("SELECT Dem, DemPrior, Lanc, PtoLanc " & _
                                               "FROM Tk_Dem_FEA " & _
                                               "WHERE NumPonto = " & VarDados(j).NumElemento, _
                                               Cnx)
                        Rd = Cmd.ExecuteReader
                        With Rd
                            If .Read Then
                                sprDados.Sheets(0).Cells(j - 1, 0).Value = .GetValue(0)
                                sprDados.Sheets(0).Cells(j - 1, 1).Value = .GetValue(1)
                                sprDados.Sheets(0).Cells(j - 1, 2).Value = .GetValue(2)
                                ' GetInt16 does no conversion, so PtoLanc must come back as a
                                ' 16-bit integer; a positive number is then looked up in Tk_No_FEA
                                ' and its name shown in column 3.
                                NoIn = .GetInt16(3)
                            End If
                            .Close()
                        End With
                        Cmd.Dispose()
                        If NoIn > 0 Then
                            Cmd = New OleDbCommand("SELECT Nome FROM Tk_No_FEA " & _
                                                   "WHERE NumPonto = " & NoIn, _
                                                   Cnx)
                            Rd = Cmd.ExecuteReader
                            With Rd
                                If .Read Then
                                    sprDados.Sheets(0).Cells(j - 1, 3).Value = .GetValue(0)
                                End If
                                .Close()
                            End With
                            Cmd.Dispose()
                        End If
                    Next
                Case DadGlo.AlocaPas
                    For j = 1 To TotDados
                        Cmd = New OleDbCommand("SELECT Lanc FROM Tk_No_FEA " & _
                                               "WHERE NumPonto = " & VarDados(j).NumElemento, _
                                               Cnx)
                        Rd = Cmd.ExecuteReader
                        With Rd
                            If .Read Then
                                sprDados.Sheets(0).Cells(j - 1, 0).Value = .GetValue(0)
                            End If
                            .Close()
                        End With
                        Cmd.Dispose()
                    Next
                Case DadGlo.AlocaLnk
                    For j = 1 To TotDados
                        Cmd = New OleDbCommand("SELECT Qref, Qrestr " & _
                                               "FROM Tk_Link_FEA " & _
                                               "WHERE UID = " & VarDados(j).NumElemento, _
                                               Cnx)
                        Rd = Cmd.ExecuteReader
                        With Rd
                            If .Read Then
                                sprDados.Sheets(0).Cells(j - 1, 0).Value = .GetValue(0)
                                sprDados.Sheets(0).Cells(j - 1, 1).Value = .GetValue(1)
                            End If
                            .Close()
                        End With
                        Cmd.Dispose()
                    Next
                ' Same eleven concentration columns for three kinds; only the table differs,
                ' chosen into Tb.
                Case DadGlo.QualRes_CondIni, DadGlo.QualDem_Lanc, _
                     DadGlo.QualPas_Lanc
                    If Dados = DadGlo.QualRes_CondIni Then
                        Tb = "Tk_Res_FEA"
                    ElseIf Dados = DadGlo.QualDem_Lanc Then
                        Tb = "Tk_Dem_FEA"
                    ElseIf Dados = DadGlo.QualPas_Lanc Then
                        Tb = "Tk_No_FEA"
                    End If
                    For j = 1 To TotDados
                        Cmd = New OleDbCommand("SELECT Qual_ConcColi, Qual_ConcFosf, " & _
                                                    "Qual_ConcDBO, Qual_ConcOD, " & _
                                                    "Qual_ConcTDS, Qual_ConcAlgas, " & _
                                                    "Qual_ConcNitro, Qual_ConcAmonia, " & _
                                                    "Qual_ConcNitri, Qual_ConcNitra, " & _
                                                    "Qual_ConcTemp " & _
                                               "FROM " & Tb & " " & _
                                               "WHERE NumPonto = " & VarDados(j).NumElemento, _
                                               Cnx)
                        Rd = Cmd.ExecuteReader
                        With Rd
                            If .Read Then
                                sprDados.Sheets(0).Cells(j - 1, 0).Value = .GetValue(0)
                                sprDados.Sheets(0).Cells(j - 1, 1).Value = .GetValue(1)
                                sprDados.Sheets(0).Cells(j - 1, 2).Value = .GetValue(2)
                                sprDados.Sheets(0).Cells(j - 1, 3).Value = .GetValue(3)
                                sprDados.Sheets(0).Cells(j - 1, 4).Value = .GetValue(4)
                                sprDados.Sheets(0).Cells(j - 1, 5).Value = .GetValue(5)
                                sprDados.Sheets(0).Cells(j - 1, 6).Value = .GetValue(6)
                                sprDados.Sheets(0).Cells(j - 1, 7).Value = .GetValue(7)
                                sprDados.Sheets(0).Cells(j - 1, 8).Value = .GetValue(8)
                                sprDados.Sheets(0).Cells(j - 1, 9).Value = .GetValue(9)
                                sprDados.Sheets(0).Cells(j - 1, 10).Value = .GetValue(10)
                            End If
                            .Close()
                        End With
                        Cmd.Dispose()
                    Next
                ' Treatment columns for demands and pass-through nodes, again with the table
                ' chosen into Tb.
                Case DadGlo.QualDem_Trat, DadGlo.QualPas_Trat
                    If Dados = DadGlo.QualDem_Trat Then
                        Tb = "Tk_Dem_FEA"
                    ElseIf Dados = DadGlo.QualPas_Trat Then
                        Tb = "Tk_No_FEA"
                    End If
                    For j = 1 To TotDados
                        Cmd = New OleDbCommand("SELECT Qual_TratColi, Qual_TratFosf, " & _
                                                    "Qual_TratDBO, Qual_TratNitro " & _
                                               "FROM " & Tb & " " & _
                                               "WHERE NumPonto = " & VarDados(j).NumElemento, _
                                               Cnx)
                        Rd = Cmd.ExecuteReader
                        With Rd
                            If .Read Then
                                sprDados.Sheets(0).Cells(j - 1, 0).Value = .GetValue(0)
                                sprDados.Sheets(0).Cells(j - 1, 1).Value = .GetValue(1)
                                sprDados.Sheets(0).Cells(j - 1, 2).Value = .GetValue(2)
                                sprDados.Sheets(0).Cells(j - 1, 3).Value = .GetValue(3)
                            End If
                            .Close()
                        End With
                        Cmd.Dispose()
                    Next
                Case DadGlo.QualLnk_Carac
                    For j = 1 To TotDados
                        Cmd = New OleDbCommand("SELECT ComprGeo, ComprCalc, Qual_Base, " & _
                                                    "Qual_Decliv, Qual_Manning, " & _
                                                    "Qual_Veloc, Qual_Classe, " & _
                                                    "Qual_Altitude, Qual_T1, Qual_T2 " & _
                                               "FROM Tk_Link_FEA " & _
                                               "WHERE UID = " & VarDados(j).NumElemento, _
                                               Cnx)
                        Rd = Cmd.ExecuteReader
                        With Rd
                            If .Read Then
                                ' Column 0 is the geographic length, shown locked on a light
                                ' yellow background so it cannot be edited; the save skips it.
                                sprDados.Sheets(0).Cells(j - 1, 0).Value = .GetValue(0)
                                With sprDados.Sheets(0).Cells(j - 1, 0)
                                    .Locked = True
                                    .BackColor = Color.FromArgb(255, 255, 204)
                                End With
                                sprDados.Sheets(0).Cells(j - 1, 1).Value = .GetValue(1)
                                sprDados.Sheets(0).Cells(j - 1, 2).Value = .GetValue(2)
                                sprDados.Sheets(0).Cells(j - 1, 3).Value = .GetValue(3)
                                sprDados.Sheets(0).Cells(j - 1, 4).Value = .GetValue(4)
                                sprDados.Sheets(0).Cells(j - 1, 5).Value = .GetValue(5)
                                ' The class is stored as an index and shown here as the combo text
                                ' at that index; the save maps the text back to the index.
                                sprDados.Sheets(0).Cells(j - 1, 6).Text = _
                                    CellCmbCaracClasse.Items(CInt(.GetValue(6)))
                                sprDados.Sheets(0).Cells(j - 1, 7).Value = .GetValue(7)
                                sprDados.Sheets(0).Cells(j - 1, 8).Value = .GetValue(8)
                                sprDados.Sheets(0).Cells(j - 1, 9).Value = .GetValue(9)
                                ' With Tk_G.Qual_CalcVeloc set, velocity is computed and its cell
                                ' locked; otherwise slope and Manning n, columns 3 and 4, are
                                ' locked. The zero checks in FormClosing follow the same split.
                                If Tk_G.Qual_CalcVeloc Then
                                    With sprDados.Sheets(0).Cells(j - 1, 5)
                                        .Locked = True
                                        .BackColor = Color.FromArgb(255, 255, 204)
                                    End With
                                Else
                                    With sprDados.Sheets(0)
                                        With .Cells(j - 1, 3, j - 1, 4)
                                            .Locked = True
                                            .BackColor = Color.FromArgb(255, 255, 204)
                                        End With
                                    End With
                                End If
                            End If
                            .Close()
                        End With
                        Cmd.Dispose()
                    Next
                Case DadGlo.QualLnk_ColiFosf
                    For j = 1 To TotDados
                        Cmd = New OleDbCommand("SELECT Qual_CoefColi, Qual_CoefFosf " & _
                                               "FROM Tk_Link_FEA " & _
                                               "WHERE UID = " & VarDados(j).NumElemento, _
                                               Cnx)
                        Rd = Cmd.ExecuteReader
                        With Rd
                            If .Read Then
                                sprDados.Sheets(0).Cells(j - 1, 0).Value = .GetValue(0)
                                sprDados.Sheets(0).Cells(j - 1, 1).Value = .GetValue(1)
                            End If
                            .Close()
                        End With
                        Cmd.Dispose()
                    Next
                Case DadGlo.QualLnk_DBOOD
                    For j = 1 To TotDados
                        Cmd = New OleDbCommand("SELECT Qual_CoefKd, Qual_CoefKs, " & _
                                                    "Qual_FormulaK2, Qual_CoefK2, " & _
                                                    "Qual_CoefSOD " & _
                                               "FROM Tk_Link_FEA " & _
                                               "WHERE UID = " & VarDados(j).NumElemento, _
                                               Cnx)
                        Rd = Cmd.ExecuteReader
                        With Rd
                            If .Read Then
                                sprDados.Sheets(0).Cells(j - 1, 0).Value = .GetValue(0)
                                sprDados.Sheets(0).Cells(j - 1, 1).Value = .GetValue(1)
                                ' The stored formula index becomes combo text, and AcertaFormulaK2
                                ' then gets the row, column 3 and that text. The same call runs
                                ' when the user closes the formula combo, so loaded and edited
                                ' rows are handled alike.
                                sprDados.Sheets(0).Cells(j - 1, 2).Value = _
                                    CellCmbDboOdFormulaK2.Items(CInt(.GetValue(2)))
                                sprDados.Sheets(0).Cells(j - 1, 3).Value = .GetValue(3)
                                sprDados.Sheets(0).Cells(j - 1, 4).Value = .GetValue(4)
                                AcertaFormulaK2(sprDados.Sheets(0), j - 1, 3, _
                                    CStr(sprDados.Sheets(0).Cells(j - 1, 2).Value))
                            End If
                            .Close()
                        End With
                        Cmd.Dispose()
                    Next
                Case DadGlo.QualLnk_Algas
                    For j = 1 To TotDados
                        Cmd = New OleDbCommand("SELECT Qual_Gmax, Qual_Kra, " & _
                                                    "Qual_Va, Qual_RoA, " & _
                                                    "Qual_RoRA, Qual_N, " & _
                                                    "Qual_P, Qual_FatorF, " & _
                                                    "Qual_SD, Qual_Ia, " & _
                                                    "Qual_Il " & _
                                               "FROM Tk_Link_FEA " & _
                                               "WHERE UID = " & VarDados(j).NumElemento, _
                                               Cnx)
                        Rd = Cmd.ExecuteReader
                        With Rd
                            If .Read Then
                                sprDados.Sheets(0).Cells(j - 1, 0).Value = .GetValue(0)
                                sprDados.Sheets(0).Cells(j - 1, 1).Value = .GetValue(1)
                                sprDados.Sheets(0).Cells(j - 1, 2).Value = .GetValue(2)
                                sprDados.Sheets(0).Cells(j - 1, 3).Value = .GetValue(3)
                                sprDados.Sheets(0).Cells(j - 1, 4).Value = .GetValue(4)
                                sprDados.Sheets(0).Cells(j - 1, 5).Value = .GetValue(5)
                                sprDados.Sheets(0).Cells(j - 1, 6).Value = .GetValue(6)
                                sprDados.Sheets(0).Cells(j - 1, 7).Value = .GetValue(7)
                                sprDados.Sheets(0).Cells(j - 1, 8).Value = .GetValue(8)
                                sprDados.Sheets(0).Cells(j - 1, 9).Value = .GetValue(9)
                                sprDados.Sheets(0).Cells(j - 1, 10).Value = .GetValue(10)
                            End If
                            .Close()
                        End With
                        Cmd.Dispose()
                    Next
                Case DadGlo.QualLnk_Nitro
                    For j = 1 To TotDados
                        Cmd = New OleDbCommand("SELECT Qual_CoefNitrogenio, " & _
                                                    "Qual_CoefAmonia, " & _
                                                    "Qual_CoefNitrito, " & _
                                                    "Qual_Fnit, Qual_Ksn, Qual_Ksp " & _
                                               "FROM Tk_Link_FEA " & _
                                               "WHERE UID = " & VarDados(j).NumElemento, _
                                               Cnx)
                        Rd = Cmd.ExecuteReader
                        With Rd
                            If .Read Then
                                sprDados.Sheets(0).Cells(j - 1, 0).Value = .GetValue(0)
                                sprDados.Sheets(0).Cells(j - 1, 1).Value = .GetValue(1)
                                sprDados.Sheets(0).Cells(j - 1, 2).Value = .GetValue(2)
                                sprDados.Sheets(0).Cells(j - 1, 3).Value = .GetValue(3)
                                sprDados.Sheets(0).Cells(j - 1, 4).Value = .GetValue(4)
                                sprDados.Sheets(0).Cells(j - 1, 5).Value = .GetValue(5)
                            End If
                            .Close()
                        End With
                        Cmd.Dispose()
                    Next
            End Select
            Finally
                ' A reader is still open here only if a read threw before its own Close ran.
                If Rd IsNot Nothing AndAlso Not Rd.IsClosed Then Rd.Close()
                Cnx.Close()
            End Try
            ' Set only after every row is filled; from here on cell changes count as edits.
            Carregou = True
        Catch ex As Exception
            MessageBox.Show("Erro na rotina Comum_FrDados_Load." & _
                            Environment.NewLine & ex.Message, _
                            "Mensagem de Erro", MessageBoxButtons.OK, _
                            MessageBoxIcon.Error)
            ' After a load error the form closes itself; Carregou stays False, so Change events
            ' from the partly filled sheet never set Mudou.
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Marks the grid as edited, but only once Load has finished, so the values written while
    ''' loading are not taken as user changes.
    ''' </summary>
    Private Sub Spr_Change(ByVal sender As Object, _
                           ByVal e As FarPoint.Win.Spread.ChangeEventArgs) _
                           Handles sprDados.Change
        If Carregou Then
            Mudou = True
        End If
    End Sub

    ''' <summary>
    ''' After a combo closes on a BOD/DO grid, the row, column 3 and the newly chosen formula text
    ''' are passed to AcertaFormulaK2; the active cell is then put back on the cell whose combo
    ''' closed.
    ''' </summary>
    Private Sub Spr_ComboCloseUp(ByVal sender As Object, _
                                 ByVal e As FarPoint.Win.Spread.EditorNotifyEventArgs) _
                                 Handles sprDados.ComboCloseUp
        If Dados = DadGlo.QualLnk_DBOOD Then
            AcertaFormulaK2(sprDados.Sheets(0), e.Row, 3, CStr(sprDados.Sheets(0).Cells(e.Row, 2).Value))
        End If
        sprDados.Sheets(0).SetActiveCell(e.Row, e.Column)
    End Sub

    ''' <summary>
    ''' A True result from CopiaPlan counts as an edit on its own, whether or not Carregou is set
    ''' and whether or not a Change event follows.
    ''' </summary>
    Private Sub Spr_KeyDown(ByVal sender As Object, _
                            ByVal e As System.Windows.Forms.KeyEventArgs) _
                            Handles sprDados.KeyDown
        If CopiaPlan(sprDados.ActiveSheet, e) Then
            Mudou = True
        End If
    End Sub

#End Region

End Class
End Namespace
