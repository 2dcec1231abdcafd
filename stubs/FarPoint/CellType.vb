' Stand-in for FarPoint Spread for Windows Forms, namespace FarPoint.Win.Spread.CellType: the cell
' types that turn a cell's Value into its shown Text and typed text back into a Value.
Imports System.Globalization

Namespace FarPoint.Win.Spread.CellType

    Public Enum DateTimeFormat
        ShortDate
        LongDate
        UserDefined
    End Enum

    ''' <summary>What a combo cell stores as its Value: the item text, its index or its ItemData entry.</summary>
    Public Enum EditorValue
        Item
        Index
        ItemData
    End Enum

    Public Class BaseCellType
        ''' <summary>True when the grid must not let the user edit cells of this type.</summary>
        Friend Overridable ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property

        Friend Overridable Function Format(ByVal value As Object) As String
            Return Convert.ToString(value)
        End Function

        Friend Overridable Function Parse(ByVal text As String) As Object
            Return text
        End Function

        Public Overridable Function IsValid(ByVal value As Object) As Boolean
            Return True
        End Function
    End Class

    Public Class TextCellType
        Inherits BaseCellType
        Public Property [ReadOnly] As Boolean

        Friend Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return [ReadOnly]
            End Get
        End Property
    End Class

    Public Class NumberCellType
        Inherits BaseCellType
        Public Property [ReadOnly] As Boolean
        ''' <summary>Digits shown after the decimal point; below 0 shows the number as it is.</summary>
        Public Property DecimalPlaces As Integer = -1
        Public Property MaximumValue As Double = Double.MaxValue
        Public Property MinimumValue As Double = Double.MinValue

        Friend Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return [ReadOnly]
            End Get
        End Property

        Friend Overrides Function Format(ByVal value As Object) As String
            If DecimalPlaces >= 0 AndAlso value IsNot Nothing AndAlso Not TypeOf value Is String AndAlso IsNumeric(value) Then
                Return CDbl(value).ToString("F" & DecimalPlaces)
            End If
            Return Convert.ToString(value)
        End Function

        Friend Overrides Function Parse(ByVal text As String) As Object
            Dim d As Double
            If String.IsNullOrEmpty(text) Then Return Nothing
            If Double.TryParse(text, NumberStyles.Float, CultureInfo.CurrentCulture, d) Then Return d
            Return text
        End Function

        Public Overrides Function IsValid(ByVal value As Object) As Boolean
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return True
            Dim d As Double
            If TypeOf value Is String Then
                If Not Double.TryParse(CStr(value), NumberStyles.Float, CultureInfo.CurrentCulture, d) Then Return False
            ElseIf IsNumeric(value) Then
                d = CDbl(value)
            Else
                Return False
            End If
            Return d >= MinimumValue AndAlso d <= MaximumValue
        End Function
    End Class

    Public Class DateTimeCellType
        Inherits BaseCellType
        Public Property [ReadOnly] As Boolean
        Public Property DateTimeFormat As DateTimeFormat = DateTimeFormat.ShortDate
        Public Property UserDefinedFormat As String = ""

        Friend Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return [ReadOnly]
            End Get
        End Property

        Private ReadOnly Property Pattern As String
            Get
                Select Case DateTimeFormat
                    Case DateTimeFormat.UserDefined : Return UserDefinedFormat
                    Case DateTimeFormat.LongDate : Return "D"
                    Case Else : Return "d"
                End Select
            End Get
        End Property

        Friend Overrides Function Format(ByVal value As Object) As String
            If TypeOf value Is Date Then Return CDate(value).ToString(Pattern)
            Return Convert.ToString(value)
        End Function

        Friend Overrides Function Parse(ByVal text As String) As Object
            Dim d As Date
            If String.IsNullOrEmpty(text) Then Return Nothing
            If Date.TryParseExact(text, Pattern, CultureInfo.CurrentCulture, DateTimeStyles.None, d) OrElse Date.TryParse(text, d) Then Return d
            Return text
        End Function

        Public Overrides Function IsValid(ByVal value As Object) As Boolean
            Return value Is Nothing OrElse TypeOf value Is Date OrElse TypeOf Parse(Convert.ToString(value)) Is Date
        End Function
    End Class

    Public Class CheckBoxCellType
        Inherits BaseCellType

        Friend Overrides Function Format(ByVal value As Object) As String
            Return If(ToBoolean(value), "True", "False")
        End Function

        Friend Overrides Function Parse(ByVal text As String) As Object
            Return ToBoolean(text)
        End Function

        Friend Shared Function ToBoolean(ByVal value As Object) As Boolean
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return False
            If TypeOf value Is String Then
                Dim s As String = CStr(value).Trim()
                Return s = "1" OrElse s.Equals("True", StringComparison.OrdinalIgnoreCase)
            End If
            Return CBool(value)
        End Function
    End Class

    Public Class ComboBoxCellType
        Inherits BaseCellType
        Private _items As String() = New String() {}
        ''' <summary>
        ''' Editable is stored, but the grid never reads it, so a combo cell here accepts only
        ''' listed items. In FarPoint, an editable combo also lets the user type text that is not in
        ''' the list.
        ''' </summary>
        Public Property Editable As Boolean
        Public Property ItemData As String()
        Public Property EditorValue As EditorValue = EditorValue.Item

        Public Property Items As String()
            Get
                Return _items
            End Get
            Set(ByVal value As String())
                _items = If(value, New String() {})
            End Set
        End Property

        Public Sub Clear()
            _items = New String() {}
            ItemData = Nothing
        End Sub

        ''' <summary>The shown text of a stored Value, by EditorValue.</summary>
        Friend Overrides Function Format(ByVal value As Object) As String
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return ""
            Dim i As Integer = -1
            Select Case EditorValue
                Case EditorValue.Index
                    If IsNumeric(value) Then i = CInt(value)
                Case EditorValue.ItemData
                    If ItemData IsNot Nothing Then i = Array.IndexOf(ItemData, Convert.ToString(value))
                Case Else
                    Return Convert.ToString(value)
            End Select
            If i >= 0 AndAlso i < _items.Length Then Return _items(i)
            Return ""
        End Function

        ''' <summary>The Value to store for a shown text, by EditorValue.</summary>
        Friend Overrides Function Parse(ByVal text As String) As Object
            Dim i As Integer = Array.IndexOf(_items, text)
            Select Case EditorValue
                Case EditorValue.Index
                    Return If(i >= 0, CObj(i), Nothing)
                Case EditorValue.ItemData
                    If i >= 0 AndAlso ItemData IsNot Nothing AndAlso i < ItemData.Length Then Return ItemData(i)
                    Return Nothing
                Case Else
                    Return text
            End Select
        End Function
    End Class

End Namespace
