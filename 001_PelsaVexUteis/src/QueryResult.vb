' Holds a SQL Server reader, an OLE DB reader, an Object, an Int32, a DataSet, a DataTable and a
' Boolean together; Tp_Retorno lists five return kinds.
Imports System.Data
Imports System.Data.Sql

Public Structure QueryResult
    Dim rd As SqlClient.SqlDataReader
    Dim rdAcc As System.Data.OleDb.OleDbDataReader
    Dim sc As Object
    Dim nl As Int32
    Dim ds As System.Data.DataSet
    Dim dt As DataTable
    Dim dp As Boolean
End Structure


Public Enum Tp_Retorno
    DataReader = 0
    NonQuery = 1
    Scalar = 2
    DataSet = 3
    DataTable = 4
End Enum
