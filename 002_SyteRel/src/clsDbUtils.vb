' Copies a file's bytes into a new row of the MyImages table through an OleDb adapter, then reads
' that table back and writes the first row's imgField bytes to a fixed file path. Both steps share
' one connection object, which is opened and closed once for each direction. The function returns
' True when both steps finish. A missing input file raises FileNotFoundException, and any other
' exception is rethrown unchanged.
Imports System.IO
Imports System.Data
Imports System.Data.OleDb

Public Class clsDbUtils


    Public Function fncSaveFileToDb(ByVal ShapeFile As String) As Boolean
        Try
            If File.Exists(ShapeFile) Then
                Dim FInfo As New FileInfo(ShapeFile)
                Dim FileName As String = FInfo.Name.Substring(0, FInfo.Name.LastIndexOf(".") - 1)
                Dim Path As String = FInfo.DirectoryName

                Dim ms As New MemoryStream()

                'Database code starts here ................
                Dim cn As New OleDbConnection()

                'Copy FROM file TO database .........
                Dim cmd As New OleDbDataAdapter("Select * From MyImages", cn)
                ' The command builder generates the INSERT command from the adapter's SELECT, and
                ' the Update call at the end of the write step relies on it.
                Dim temp As New OleDbCommandBuilder(cmd)
                Dim Ds As New DataSet()
                ' AddWithKey makes Fill load the table's primary key as well as its columns.
                cmd.MissingSchemaAction = MissingSchemaAction.AddWithKey
                Dim fs As New FileStream(ShapeFile, FileMode.OpenOrCreate, FileAccess.Read)

                ' read stream into Byte array
                Dim imgBA(fs.Length - 1) As Byte
                fs.Read(imgBA, 0, fs.Length)
                fs.Close()

                ' Enter data in DataBase ....
                cn.Open()
                ' Finally closes the connection even when Fill or Update throws.
                Try
                    cmd.Fill(Ds, "MyImages")
                    Dim dRow As DataRow = Ds.Tables("MyImages").NewRow()
                    dRow("Description") = "This would be description text"
                    dRow("imgField") = imgBA
                    Ds.Tables("MyImages").Rows.Add(dRow)
                    ' Update sends the single added row to the database as an INSERT.
                    cmd.Update(Ds, "MyImages")
                Finally
                    cn.Close()
                End Try

                fs = Nothing
                temp = Nothing
                Ds = Nothing
                cmd = Nothing

                'Copy FROM database TO file  ............
                cmd = New OleDbDataAdapter("Select * From MyImages", cn)
                temp = New OleDbCommandBuilder(cmd)
                Ds = New DataSet()

                ' Get data from DataBase ....
                cn.Open()
                cmd.Fill(Ds, "MyImages")
                ' Rows(0) is simply the first row the query returns, and an empty table makes this
                ' line throw.
                Dim row As DataRow = Ds.Tables("MyImages").Rows(0)
                imgBA = row("imgField")

                ' Copy stream into file
                Dim fSize As Long = imgBA.Length
                ' FileMode.Create replaces any existing file at this path.
                fs = New FileStream("C:\winnt\Gone Fishing2.BMP", FileMode.Create, FileAccess.Write)
                fs.Write(imgBA, 0, fSize)
                fs.Close()

                fs = Nothing
                temp = Nothing
                Ds = Nothing
                cmd = Nothing
                cn.Close()
                cn = Nothing

            Else
                Throw New FileNotFoundException("Aruivo não encontrado", ShapeFile)
            End If

            Return True
        Catch ex As Exception
            ' A bare Throw rethrows the exception and keeps its original stack trace.
            Throw
        End Try

    End Function


End Class
