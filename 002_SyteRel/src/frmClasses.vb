' Reads concentration limits per class from Qual_Classes when the form loads and shows them in a
' spreadsheet, one class per column and one parameter per row. It first lays out the sheet, then
' copies each record's non-null values into place. Next it blanks and tints every zero cell. Any
' error closes the reader and connection, shows the message and closes the form.
Imports System.Data
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports SyteRel.Comum.Comum_MdVariaveis
Imports SyteRel.Comum
Imports FarPoint.Win.Spread

Public Class frmClasses

   Inherits System.Windows.Forms.Form

   Private Sub Qual_frmClasses_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

      Dim OleDbCommand01 As New OleDbCommand
      Dim OleDbConn01 As OleDbConnection
      Dim OleDbDataReader01 As OleDbDataReader
      Dim intI, intC As Integer
      Dim strSql As String

      Try

         'Define o planilha de exibição
         MontaPlanClasses(Me.sprClasses.Sheets(0))

         OleDbConn01 = New System.Data.OleDb.OleDbConnection(CnxString)
         OleDbConn01.Open()

         strSql = "SELECT Classe, ConcColi, ConcFosf, ConcDBO, ConcOD, ConcTDS, ConcAlgas, ConcNitro, " & _
                  "ConcAmonia, ConcNitri, ConcNitra, ConcTemp " & _
                  "FROM Qual_Classes ORDER BY Classe"
         OleDbCommand01.CommandText = strSql
         OleDbCommand01.Connection = OleDbConn01

         OleDbDataReader01 = OleDbCommand01.ExecuteReader()

         With OleDbDataReader01
            Do While .Read()

               ' Fields 1 to 11 go to rows 0 to 10, and field 0 (Classe) chooses the column, so
               ' ConcDBO (field 3) of class 2 lands at row 2, column 2.
               For intI = 1 To 11
                  If Not .IsDBNull(intI) Then
                     ' Classe must be a valid column index of the sheet.
                     Me.sprClasses.Sheets(0).Cells(intI - 1, CInt(.GetValue(0))).Value = .GetValue(intI)
                  End If
               Next

            Loop

            .Close()
         End With

         OleDbCommand01.Dispose()
         OleDbConn01.Close()

         'Configura a exibição dos dados
         With Me.sprClasses.Sheets(0)
            For intI = 0 To .RowCount - 1
               For intC = 0 To .ColumnCount - 1
                  With .Cells(intI, intC)
                     ' An empty cell converts to 0 here, so slots left unfilled by null fields are
                     ' blanked too.
                     If CSng(.Value) = 0 Then
                        .CellType = CellTxtGeral01
                        .Text = ""
                        .BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(204, Byte), Integer))
                     End If
                  End With
               Next
            Next
         End With

      Catch ex As Exception
         ' Either object may still be Nothing if the failure came before it was assigned.
         If OleDbDataReader01 IsNot Nothing Then OleDbDataReader01.Close()
         If OleDbConn01 IsNot Nothing Then OleDbConn01.Close()
         MessageBox.Show("Erro na Rotina Qual_frmClasses_Load." & System.Environment.NewLine & ex.Message, "Mensagem de Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
         Me.Close()
      End Try

   End Sub

End Class
