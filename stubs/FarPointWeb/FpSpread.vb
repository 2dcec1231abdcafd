' Stand-in for FarPoint Spread for Web Forms (FarPoint.Web.Spread): plain types that hold the
' sheets, columns, styles and cell types set on the grid, so the formatting can be read back.
Namespace FarPoint.Web.Spread

    Public Class FpSpread
        Inherits WebControl

        Public Property ClientAutoCalculation As Boolean
        Public Property EditModeReplace As Boolean
        Public Property EnableAjaxCall As Boolean
        Public Property EnableClientScript As Boolean
        Public Property EncodeValue As Boolean
        Public Property ScrollBar3DLightColor As Color
        Public Property ScrollBarBaseColor As Color
        Public ReadOnly Property CommandBar As New CommandBarInfo
        Public ReadOnly Property RowHeader As New RowHeader
        Public ReadOnly Property Sheets As New SheetViewCollection

        Public Sub New()
            Sheets.Add(New SheetView)
        End Sub

        ''' <summary>The columns of the active (first) sheet.</summary>
        Public ReadOnly Property Columns As Columns
            Get
                Return Sheets(0).Columns
            End Get
        End Property
    End Class

    Public Class SheetViewCollection
        Inherits System.Collections.ObjectModel.Collection(Of SheetView)
    End Class

    Public Class CommandBarInfo
        Public Property Visible As Boolean = True
    End Class

    Public Class RowHeader
        Public Property Visible As Boolean = True
    End Class

    Public Class SheetView
        Public Property AllowPage As Boolean = True
        Public Property ColumnCount As Integer
        Public Property RowCount As Integer
        Public Property PageSize As Integer = 10
        Public Property ColumnHeaderVisible As Boolean = True
        Public Property RowHeaderVisible As Boolean = True
        Public Property HeaderGrayAreaColor As Color
        Public ReadOnly Property ColumnHeader As New ColumnHeader
        Public ReadOnly Property Columns As New Columns
        Public ReadOnly Property DefaultStyle As New StyleInfo
    End Class

    Public Class ColumnHeader
        Public Property RowCount As Integer = 1
        Public ReadOnly Property DefaultStyle As New StyleInfo
    End Class

    ''' <summary>Columns of a sheet; a column is created the first time its index is used.</summary>
    Public Class Columns
        Private ReadOnly lista As New Dictionary(Of Integer, Column)
        Public ReadOnly Property [Default] As New Column

        Default Public ReadOnly Property Item(ByVal index As Integer) As Column
            Get
                If Not lista.ContainsKey(index) Then lista(index) = New Column
                Return lista(index)
            End Get
        End Property
    End Class

    Public Class Column
        Public Property CellType As BaseCellType
        Public Property DataField As String
        Public Property Label As String
        Public Property Width As Integer
        Public Property HorizontalAlign As HorizontalAlign
        Public Property Locked As Boolean
    End Class

    Public Class StyleInfo
        Private ReadOnly estilo As New Style
        Public Property BackColor As Color
        Public Property CellType As BaseCellType
        Public Property HorizontalAlign As HorizontalAlign
        Public Property VerticalAlign As VerticalAlign

        Public ReadOnly Property Font As FontInfo
            Get
                Return estilo.Font
            End Get
        End Property
    End Class

    Public MustInherit Class BaseCellType
    End Class

    Public Class LabelCellType
        Inherits BaseCellType
        Public Property BackgroundImageUrl As String
    End Class

    Public Class TextCellType
        Inherits BaseCellType
    End Class

    Public Class ComboBoxCellType
        Inherits BaseCellType
        Public Property Items As String()
        Public Property Values As String()
        Public Property UseValue As Boolean
    End Class

    Public Class DoubleCellType
        Inherits BaseCellType
        Public Property MaximumValue As Double
        Public Property MinimumValue As Double
        Public Property NumberFormat As NumberFormatInfo
    End Class

    Public Class DateTimeCellType
        Inherits BaseCellType
        Public Property DateTimeFormat As DateTimeFormatInfo
    End Class

End Namespace
