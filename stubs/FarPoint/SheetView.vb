' Stand-in for FarPoint Spread for Windows Forms, namespace FarPoint.Win.Spread: the sheet model
' (SheetView with its cells, columns, rows, headers and styles) that an FpSpread shows and edits.
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model

Namespace FarPoint.Win.Spread

    Public Enum CellHorizontalAlignment
        General
        Left
        Center
        Right
    End Enum

    Public Enum CellVerticalAlignment
        General
        Top
        Center
        Bottom
    End Enum

    Public Enum OperationMode
        Normal
        [ReadOnly]
        RowMode
        SingleSelect
        MultiSelect
        ExtendedSelect
    End Enum

    ''' <summary>What one cell holds.</summary>
    Friend Class CellData
        Public Value As Object
        Public CellType As BaseCellType
        Public Locked As Boolean
        Public BackColor As Color = Color.Empty
        Public HorizontalAlignment As CellHorizontalAlignment
        Public VerticalAlignment As CellVerticalAlignment
    End Class

    ''' <summary>The cells of one area (the sheet, its column header or its row header), kept sparse.</summary>
    Friend Class CellStore
        Private Const Span As Long = 1048576
        Friend ReadOnly Sheet As SheetView
        Friend ReadOnly Data As New Dictionary(Of Long, CellData)
        Private ReadOnly _columns As Columns

        Friend Sub New(ByVal sheet As SheetView, ByVal columns As Columns)
            Me.Sheet = sheet
            _columns = columns
        End Sub

        Friend Function GetData(ByVal row As Integer, ByVal column As Integer) As CellData
            Dim d As CellData = Nothing
            Data.TryGetValue(row * Span + column, d)
            Return d
        End Function

        Friend Function Ensure(ByVal row As Integer, ByVal column As Integer) As CellData
            Dim d As CellData = GetData(row, column)
            If d Is Nothing Then
                d = New CellData
                Data(row * Span + column) = d
            End If
            Return d
        End Function

        Friend Sub Remove(ByVal row As Integer, ByVal column As Integer)
            Data.Remove(row * Span + column)
        End Sub

        Friend Function ColumnOf(ByVal column As Integer) As Column
            If _columns Is Nothing Then Return Nothing
            Return _columns.Peek(column)
        End Function

        ''' <summary>The cell's own type, else its column's, else Nothing (general).</summary>
        Friend Function TypeAt(ByVal row As Integer, ByVal column As Integer) As BaseCellType
            Dim d As CellData = GetData(row, column)
            If d IsNot Nothing AndAlso d.CellType IsNot Nothing Then Return d.CellType
            Dim c As Column = ColumnOf(column)
            Return If(c Is Nothing, Nothing, c.CellType)
        End Function

        Friend Function TextAt(ByVal row As Integer, ByVal column As Integer) As String
            Dim d As CellData = GetData(row, column)
            Dim v As Object = If(d Is Nothing, Nothing, d.Value)
            Dim t As BaseCellType = TypeAt(row, column)
            Return If(t Is Nothing, Convert.ToString(v), t.Format(v))
        End Function

        Friend Sub SetText(ByVal row As Integer, ByVal column As Integer, ByVal text As String)
            Dim t As BaseCellType = TypeAt(row, column)
            Ensure(row, column).Value = If(t Is Nothing, CObj(text), t.Parse(text))
        End Sub

        Friend Sub Trim(ByVal rowCount As Integer, ByVal columnCount As Integer)
            Dim gone As New List(Of Long)
            For Each k As Long In Data.Keys
                If k \ Span >= rowCount OrElse k Mod Span >= columnCount Then gone.Add(k)
            Next
            For Each k As Long In gone
                Data.Remove(k)
            Next
        End Sub
    End Class

    ''' <summary>One cell, or a block of cells when made by Cells(row, column, row2, column2): reads
    ''' come from the first cell, writes go to every cell of the block.</summary>
    Public Class Cell
        Private ReadOnly _s As CellStore
        Private ReadOnly _r, _c, _r2, _c2 As Integer

        Friend Sub New(ByVal store As CellStore, ByVal row As Integer, ByVal column As Integer, ByVal row2 As Integer, ByVal column2 As Integer)
            _s = store
            _r = row : _c = column : _r2 = row2 : _c2 = column2
        End Sub

        Private ReadOnly Property First As CellData
            Get
                Return If(_s.GetData(_r, _c), New CellData)
            End Get
        End Property

        Private Sub SetAll(ByVal action As Action(Of Integer, Integer))
            For r As Integer = _r To _r2
                For c As Integer = _c To _c2
                    action(r, c)
                Next
            Next
            _s.Sheet.Changed()
        End Sub

        Public Property Value As Object
            Get
                Return First.Value
            End Get
            Set(ByVal value As Object)
                SetAll(Sub(r, c) _s.Ensure(r, c).Value = value)
            End Set
        End Property

        Public Property Text As String
            Get
                Return _s.TextAt(_r, _c)
            End Get
            Set(ByVal value As String)
                SetAll(Sub(r, c) _s.SetText(r, c, value))
            End Set
        End Property

        Public Property CellType As BaseCellType
            Get
                Return _s.TypeAt(_r, _c)
            End Get
            Set(ByVal value As BaseCellType)
                SetAll(Sub(r, c) _s.Ensure(r, c).CellType = value)
            End Set
        End Property

        Public Property Locked As Boolean
            Get
                Return First.Locked
            End Get
            Set(ByVal value As Boolean)
                SetAll(Sub(r, c) _s.Ensure(r, c).Locked = value)
            End Set
        End Property

        Public Property BackColor As Color
            Get
                Return First.BackColor
            End Get
            Set(ByVal value As Color)
                SetAll(Sub(r, c) _s.Ensure(r, c).BackColor = value)
            End Set
        End Property

        Public Property HorizontalAlignment As CellHorizontalAlignment
            Get
                Return First.HorizontalAlignment
            End Get
            Set(ByVal value As CellHorizontalAlignment)
                SetAll(Sub(r, c) _s.Ensure(r, c).HorizontalAlignment = value)
            End Set
        End Property

        Public Property VerticalAlignment As CellVerticalAlignment
            Get
                Return First.VerticalAlignment
            End Get
            Set(ByVal value As CellVerticalAlignment)
                SetAll(Sub(r, c) _s.Ensure(r, c).VerticalAlignment = value)
            End Set
        End Property
    End Class

    Public Class Cells
        Private ReadOnly _s As CellStore

        Friend Sub New(ByVal store As CellStore)
            _s = store
        End Sub

        Default Public ReadOnly Property Item(ByVal row As Integer, ByVal column As Integer) As Cell
            Get
                Return New Cell(_s, row, column, row, column)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal row As Integer, ByVal column As Integer, ByVal row2 As Integer, ByVal column2 As Integer) As Cell
            Get
                Return New Cell(_s, row, column, row2, column2)
            End Get
        End Property
    End Class

    Public Class Column
        Private ReadOnly _sheet As SheetView
        Private ReadOnly _labels As CellStore
        Private ReadOnly _index As Integer
        Private _width As Single = 60
        Private _visible As Boolean = True
        Private _cellType As BaseCellType
        Private _align As CellHorizontalAlignment

        Public Property DataField As String
        Public Property AllowAutoSort As Boolean

        Friend Sub New(ByVal sheet As SheetView, ByVal labels As CellStore, ByVal index As Integer)
            _sheet = sheet
            _labels = labels
            _index = index
        End Sub

        Public Property Width As Single
            Get
                Return _width
            End Get
            Set(ByVal value As Single)
                _width = value
                _sheet.Changed()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                _visible = value
                _sheet.Changed()
            End Set
        End Property

        Public Property CellType As BaseCellType
            Get
                Return _cellType
            End Get
            Set(ByVal value As BaseCellType)
                _cellType = value
                _sheet.Changed()
            End Set
        End Property

        Public Property HorizontalAlignment As CellHorizontalAlignment
            Get
                Return _align
            End Get
            Set(ByVal value As CellHorizontalAlignment)
                _align = value
                _sheet.Changed()
            End Set
        End Property

        ''' <summary>The text of this column's header cell.</summary>
        Public Property Label As String
            Get
                Return If(_labels Is Nothing, "", _labels.TextAt(0, _index))
            End Get
            Set(ByVal value As String)
                If _labels Is Nothing Then Return
                _labels.Ensure(0, _index).Value = value
                _sheet.Changed()
            End Set
        End Property

        ''' <summary>Width that fits the header and every cell text of the column.</summary>
        Public Function GetPreferredWidth() As Single
            Dim f As Font = If(_sheet.DefaultStyle.Font, Control.DefaultFont)
            Dim w As Integer = TextRenderer.MeasureText(Label, f).Width
            For r As Integer = 0 To _sheet.RowCount - 1
                w = Math.Max(w, TextRenderer.MeasureText(_sheet.Store.TextAt(r, _index), f).Width)
            Next
            Return w + 4
        End Function
    End Class

    Public Class Columns
        Private ReadOnly _sheet As SheetView
        Private ReadOnly _labels As CellStore
        Private ReadOnly _list As New List(Of Column)

        Friend Sub New(ByVal sheet As SheetView, ByVal labels As CellStore)
            _sheet = sheet
            _labels = labels
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As Column
            Get
                While _list.Count <= index
                    _list.Add(New Column(_sheet, _labels, _list.Count))
                End While
                Return _list(index)
            End Get
        End Property

        Friend Function Peek(ByVal index As Integer) As Column
            Return If(index >= 0 AndAlso index < _list.Count, _list(index), Nothing)
        End Function

        Friend Sub Trim(ByVal count As Integer)
            If _list.Count > count Then _list.RemoveRange(count, _list.Count - count)
        End Sub
    End Class

    Public Class Row
        Private ReadOnly _sheet As SheetView
        Private _visible As Boolean = True

        Friend Sub New(ByVal sheet As SheetView)
            _sheet = sheet
        End Sub

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                _visible = value
                _sheet.Changed()
            End Set
        End Property
    End Class

    Public Class Rows
        Private ReadOnly _sheet As SheetView
        Private ReadOnly _list As New List(Of Row)

        Friend Sub New(ByVal sheet As SheetView)
            _sheet = sheet
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As Row
            Get
                While _list.Count <= index
                    _list.Add(New Row(_sheet))
                End While
                Return _list(index)
            End Get
        End Property

        Friend Function Peek(ByVal index As Integer) As Row
            Return If(index >= 0 AndAlso index < _list.Count, _list(index), Nothing)
        End Function

        Friend Sub Trim(ByVal count As Integer)
            If _list.Count > count Then _list.RemoveRange(count, _list.Count - count)
        End Sub
    End Class

    Public Class StyleInfo
        Private ReadOnly _sheet As SheetView
        Private _font As Font
        Private _fore As Color = Color.Empty
        Private _back As Color = Color.Empty

        Friend Sub New(ByVal sheet As SheetView)
            _sheet = sheet
        End Sub

        Public Property Font As Font
            Get
                Return _font
            End Get
            Set(ByVal value As Font)
                _font = value
                _sheet.Changed()
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Return _fore
            End Get
            Set(ByVal value As Color)
                _fore = value
                _sheet.Changed()
            End Set
        End Property

        Public Property BackColor As Color
            Get
                Return _back
            End Get
            Set(ByVal value As Color)
                _back = value
                _sheet.Changed()
            End Set
        End Property
    End Class

    Public Class ColumnHeader
        Private ReadOnly _sheet As SheetView
        Private _visible As Boolean = True
        Friend ReadOnly Store As CellStore

        Friend Sub New(ByVal sheet As SheetView)
            _sheet = sheet
            Store = New CellStore(sheet, Nothing)
            DefaultStyle = New StyleInfo(sheet)
        End Sub

        Public ReadOnly Property DefaultStyle As StyleInfo

        Public ReadOnly Property Cells As Cells
            Get
                Return New Cells(Store)
            End Get
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                _visible = value
                _sheet.Changed()
            End Set
        End Property
    End Class

    Public Class RowHeader
        Private ReadOnly _sheet As SheetView
        Private _visible As Boolean = True
        Friend ReadOnly Store As CellStore

        Friend Sub New(ByVal sheet As SheetView)
            _sheet = sheet
            Store = New CellStore(sheet, Nothing)
            Columns = New Columns(sheet, Nothing)
        End Sub

        Public ReadOnly Property Columns As Columns

        Public ReadOnly Property Cells As Cells
            Get
                Return New Cells(Store)
            End Get
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                _visible = value
                _sheet.Changed()
            End Set
        End Property
    End Class

    ''' <summary>One sheet: RowCount x ColumnCount cells with their headers, shown by the FpSpread that holds it.</summary>
    Public Class SheetView
        Implements ISupportInitialize

        ''' <summary>Saved models from a designer resource; held as given.</summary>
        Public Class DocumentModels
        End Class

        Friend Owner As FpSpread
        Friend ReadOnly Store As CellStore
        Friend ActiveRow, ActiveColumn As Integer
        Private _rowCount, _columnCount, _frozen As Integer
        Private _dataSource As Object
        Private _policy As SelectionPolicy = SelectionPolicy.MultiRange
        Private _unit As SelectionUnit = SelectionUnit.Cell

        Public Property Models As DocumentModels
        Public Property AutoGenerateColumns As Boolean = True
        Public Property DataAutoCellTypes As Boolean = True
        Public Property OperationMode As OperationMode = OperationMode.Normal

        Public Sub New()
            ColumnHeader = New ColumnHeader(Me)
            RowHeader = New RowHeader(Me)
            Columns = New Columns(Me, ColumnHeader.Store)
            Rows = New Rows(Me)
            Store = New CellStore(Me, Columns)
            DefaultStyle = New StyleInfo(Me)
        End Sub

        Public ReadOnly Property ColumnHeader As ColumnHeader
        Public ReadOnly Property RowHeader As RowHeader
        Public ReadOnly Property Columns As Columns
        Public ReadOnly Property Rows As Rows
        Public ReadOnly Property DefaultStyle As StyleInfo

        Public ReadOnly Property Cells As Cells
            Get
                Return New Cells(Store)
            End Get
        End Property

        Public Property RowCount As Integer
            Get
                Return _rowCount
            End Get
            Set(ByVal value As Integer)
                _rowCount = Math.Max(0, value)
                Store.Trim(_rowCount, Integer.MaxValue)
                RowHeader.Store.Trim(_rowCount, Integer.MaxValue)
                Rows.Trim(_rowCount)
                Changed()
            End Set
        End Property

        Public Property ColumnCount As Integer
            Get
                Return _columnCount
            End Get
            Set(ByVal value As Integer)
                _columnCount = Math.Max(0, value)
                Store.Trim(Integer.MaxValue, _columnCount)
                ColumnHeader.Store.Trim(Integer.MaxValue, _columnCount)
                Columns.Trim(_columnCount)
                Changed()
            End Set
        End Property

        Public Property FrozenColumnCount As Integer
            Get
                Return _frozen
            End Get
            Set(ByVal value As Integer)
                _frozen = value
                Changed()
            End Set
        End Property

        Public Property SelectionPolicy As SelectionPolicy
            Get
                Return _policy
            End Get
            Set(ByVal value As SelectionPolicy)
                _policy = value
                Changed()
            End Set
        End Property

        Public Property SelectionUnit As SelectionUnit
            Get
                Return _unit
            End Get
            Set(ByVal value As SelectionUnit)
                _unit = value
                Changed()
            End Set
        End Property

        ''' <summary>A DataSet (its first table), DataTable or DataView fills the sheet: with
        ''' AutoGenerateColumns one column per field, else into the columns whose DataField names a field.</summary>
        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(ByVal value As Object)
                ' Cell values are copied out of the table once, when this setter runs. In Spread a
                ' bound sheet stays tied to its source, so cell edits reach the data rows and
                ' changes to the rows show up in the sheet. In this stub, later edits on either
                ' side are not carried across; for a DataView, even the copy comes from a separate
                ' table made by ToTable.
                _dataSource = value
                Dim t As DataTable = Nothing
                If TypeOf value Is DataSet AndAlso CType(value, DataSet).Tables.Count > 0 Then
                    t = CType(value, DataSet).Tables(0)
                ElseIf TypeOf value Is DataTable Then
                    t = CType(value, DataTable)
                ElseIf TypeOf value Is DataView Then
                    t = CType(value, DataView).ToTable()
                End If
                If t Is Nothing Then Return
                If AutoGenerateColumns Then
                    ColumnCount = t.Columns.Count
                    For c As Integer = 0 To t.Columns.Count - 1
                        Columns(c).DataField = t.Columns(c).ColumnName
                        Columns(c).Label = t.Columns(c).ColumnName
                    Next
                End If
                RowCount = t.Rows.Count
                ' Unlike Spread, this setter never reads DataAutoCellTypes and gives the columns
                ' no cell types from the fields' data types. With DataAutoCellTypes on, Spread
                ' would give a Boolean field check boxes, for example. Here every filled column
                ' keeps whatever CellType it already had.
                For c As Integer = 0 To ColumnCount - 1
                    Dim f As String = Columns(c).DataField
                    If String.IsNullOrEmpty(f) OrElse Not t.Columns.Contains(f) Then Continue For
                    For r As Integer = 0 To t.Rows.Count - 1
                        Dim v As Object = t.Rows(r)(f)
                        Store.Ensure(r, c).Value = If(TypeOf v Is DBNull, Nothing, v)
                    Next
                Next
                Changed()
            End Set
        End Property

        ''' <summary>Clears the block: only the values when dataOnly, else the whole cells.</summary>
        Public Sub ClearRange(ByVal row As Integer, ByVal column As Integer, ByVal rowCount As Integer, ByVal columnCount As Integer, ByVal dataOnly As Boolean)
            For r As Integer = row To row + rowCount - 1
                For c As Integer = column To column + columnCount - 1
                    If dataOnly Then
                        Dim d As CellData = Store.GetData(r, c)
                        If d IsNot Nothing Then d.Value = Nothing
                    Else
                        Store.Remove(r, c)
                    End If
                Next
            Next
            Changed()
        End Sub

        ''' <summary>The blocks the user has selected in the grid showing this sheet.</summary>
        Public Function GetSelections() As CellRange()
            If Owner Is Nothing Then Return New CellRange() {}
            Return Owner.GetSelections(Me)
        End Function

        Public Sub SetActiveCell(ByVal row As Integer, ByVal column As Integer)
            ActiveRow = row
            ActiveColumn = column
            If Owner IsNot Nothing Then Owner.ShowActiveCell(Me)
        End Sub

        ''' <summary>Stores a value the user entered in the grid, by the cell's type.</summary>
        Friend Sub SetFromEditor(ByVal row As Integer, ByVal column As Integer, ByVal value As Object)
            If TypeOf Store.TypeAt(row, column) Is CheckBoxCellType Then
                Store.Ensure(row, column).Value = CheckBoxCellType.ToBoolean(value)
            Else
                Store.SetText(row, column, Convert.ToString(value))
            End If
        End Sub

        Friend Sub Changed()
            If Owner IsNot Nothing Then Owner.RequestRefresh(Me)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            Changed()
        End Sub
    End Class

    Public Class SheetViewCollection
        Private ReadOnly _owner As FpSpread
        Private ReadOnly _list As New List(Of SheetView)

        Friend Sub New(ByVal owner As FpSpread)
            _owner = owner
        End Sub

        Public Function Add(ByVal sheet As SheetView) As Integer
            sheet.Owner = _owner
            _list.Add(sheet)
            sheet.Changed()
            Return _list.Count - 1
        End Function

        Public Sub AddRange(ByVal sheets As SheetView())
            For Each s As SheetView In sheets
                Add(s)
            Next
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As SheetView
            Get
                Return _list(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property
    End Class

End Namespace
