' Stand-in for FarPoint Spread for Windows Forms, namespace FarPoint.Win.Spread.Model: the selection
' range and selection settings of a sheet.

Namespace FarPoint.Win.Spread.Model

    Public Enum SelectionPolicy
        [Single]
        Range
        MultiRange
    End Enum

    Public Enum SelectionUnit
        Cell
        Row
        Column
    End Enum

    ''' <summary>A block of cells: first row and column and how many rows and columns.</summary>
    Public Class CellRange
        Public ReadOnly Row As Integer
        Public ReadOnly Column As Integer
        Public ReadOnly RowCount As Integer
        Public ReadOnly ColumnCount As Integer

        Public Sub New(ByVal row As Integer, ByVal column As Integer, ByVal rowCount As Integer, ByVal columnCount As Integer)
            Me.Row = row
            Me.Column = column
            Me.RowCount = rowCount
            Me.ColumnCount = columnCount
        End Sub
    End Class

End Namespace
