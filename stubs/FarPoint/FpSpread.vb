' Stand-in for FarPoint Spread for Windows Forms, namespace FarPoint.Win.Spread: the FpSpread grid
' control (a DataGridView inside shows the active sheet and lets the user edit it), its events,
' input map and appearance settings.
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model

Namespace FarPoint.Win.Spread

    Public Enum ScrollBarPolicy
        AsNeeded
        Always
        Never
    End Enum

    Public Enum SplitBoxPolicy
        AsNeeded
        Always
        Never
    End Enum

    Public Enum GridLines
        None
        Horizontal
        Vertical
        Both
    End Enum

    Public Enum InputMapMode
        WhenFocused
        WhenAncestorOfFocused
    End Enum

    Public Delegate Sub ChangeEventHandler(ByVal sender As Object, ByVal e As ChangeEventArgs)
    Public Delegate Sub EditorNotifyEventHandler(ByVal sender As Object, ByVal e As EditorNotifyEventArgs)
    Public Delegate Sub CellClickEventHandler(ByVal sender As Object, ByVal e As CellClickEventArgs)

    Public Class ChangeEventArgs
        Inherits EventArgs
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer

        Public Sub New(ByVal row As Integer, ByVal column As Integer)
            Me.Row = row
            Me.Column = column
        End Sub
    End Class

    Public Class EditorNotifyEventArgs
        Inherits EventArgs
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer

        Public Sub New(ByVal row As Integer, ByVal column As Integer)
            Me.Row = row
            Me.Column = column
        End Sub
    End Class

    Public Class CellClickEventArgs
        Inherits EventArgs
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer
        Public ReadOnly Property Button As MouseButtons

        Public Sub New(ByVal row As Integer, ByVal column As Integer, ByVal button As MouseButtons)
            Me.Row = row
            Me.Column = column
            Me.Button = button
        End Sub
    End Class

    Public Class TipAppearance
        Public Property BackColor As Color
        Public Property Font As Font
        Public Property ForeColor As Color
    End Class

    ''' <summary>A colour scheme for a sheet; held as given.</summary>
    Public Class SheetSkin
        Public ReadOnly Property Name As String

        ''' <summary>
        ''' Only the name is kept: every colour, the grid-line setting and the header and
        ''' alternate-row flags are dropped. The real SheetSkin keeps them, and applying it restyles
        ''' the sheet.
        ''' </summary>
        Public Sub New(ByVal name As String, ByVal backColor As Color, ByVal cellBackColor As Color, ByVal cellForeColor As Color, ByVal gridLineColor As Color, ByVal gridLines As GridLines, ByVal headerBackColor As Color, ByVal headerForeColor As Color, ByVal selectionBackColor As Color, ByVal selectionForeColor As Color, ByVal alternateBackColor As Color, ByVal alternateForeColor As Color, ByVal flatHeaders As Boolean, ByVal flatColumnFooter As Boolean, ByVal showHeaderSelection As Boolean, ByVal showColumnFooterSelection As Boolean, ByVal showAlternateRow As Boolean)
            Me.Name = name
        End Sub
    End Class

    Public Class Keystroke
        Friend ReadOnly KeyData As Keys

        Public Sub New(ByVal keyCode As Keys, ByVal modifiers As Keys)
            KeyData = keyCode Or modifiers
        End Sub
    End Class

    Public Class SpreadActions
        Public Shared ReadOnly MoveToNextRow As Object = New SpreadActions()

        Private Sub New()
        End Sub
    End Class

    ''' <summary>Keys mapped to grid actions.</summary>
    Public Class InputMap
        Friend ReadOnly Map As New Dictionary(Of Keys, Object)

        Public Sub Put(ByVal k As Keystroke, ByVal actionKey As Object)
            Map(k.KeyData) = actionKey
        End Sub
    End Class

    ''' <summary>The DataGridView inside an FpSpread; keys of the spread's input map go to the spread.</summary>
    Friend Class SpreadGrid
        Inherits DataGridView
        Friend Spread As FpSpread

        Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
            Return Spread.DoKeyAction(keyData) OrElse MyBase.ProcessDialogKey(keyData)
        End Function

        Protected Overrides Function ProcessDataGridViewKey(ByVal e As KeyEventArgs) As Boolean
            Return Spread.DoKeyAction(e.KeyData) OrElse MyBase.ProcessDataGridViewKey(e)
        End Function
    End Class

    Public Class FpSpread
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly _grid As New SpreadGrid
        Private ReadOnly _maps As New Dictionary(Of InputMapMode, InputMap)
        Private _active As SheetView
        Private _hPolicy, _vPolicy As ScrollBarPolicy
        Private _refreshPending, _refreshing As Boolean

        Public Event Change As ChangeEventHandler
        Public Event ComboCloseUp As EditorNotifyEventHandler
        Public Event CellClick As CellClickEventHandler
        Public Event CellDoubleClick As CellClickEventHandler

        Public Property About As String
        ''' <summary>
        ''' EditModeReplace, RowSplitBoxPolicy and TextTipAppearance are only held here and never
        ''' read. Editing keeps the DataGridView's own behaviour, no row split box is drawn and tips
        ''' get no custom look, whereas in the real control these settings take effect.
        ''' </summary>
        Public Property EditModeReplace As Boolean
        Public Property RowSplitBoxPolicy As SplitBoxPolicy
        Public Property TextTipAppearance As TipAppearance

        Public Sub New()
            Sheets = New SheetViewCollection(Me)
            With _grid
                .Spread = Me
                .Dock = DockStyle.Fill
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToResizeRows = False
                .EnableHeadersVisualStyles = False
                .EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2
            End With
            AddHandler _grid.CellValueChanged, AddressOf Grid_CellValueChanged
            AddHandler _grid.CurrentCellDirtyStateChanged, AddressOf Grid_DirtyStateChanged
            AddHandler _grid.EditingControlShowing, AddressOf Grid_EditingControlShowing
            AddHandler _grid.CellMouseClick, AddressOf Grid_CellMouseClick
            AddHandler _grid.CellMouseDoubleClick, AddressOf Grid_CellMouseDoubleClick
            AddHandler _grid.CurrentCellChanged, AddressOf Grid_CurrentCellChanged
            AddHandler _grid.DataError, Sub(s, e) e.ThrowException = False
            AddHandler _grid.KeyDown, Sub(s, e) OnKeyDown(e)
            AddHandler _grid.MouseUp, Sub(s, e) OnMouseUp(e)
            Controls.Add(_grid)
        End Sub

        Public ReadOnly Property Sheets As SheetViewCollection

        ''' <summary>The sheet shown: the one set, else the first.</summary>
        Public Property ActiveSheet As SheetView
            Get
                If _active Is Nothing AndAlso Sheets.Count > 0 Then Return Sheets(0)
                Return _active
            End Get
            Set(ByVal value As SheetView)
                _active = value
                RequestRefresh(value)
            End Set
        End Property

        Public Property BorderStyle As BorderStyle
            Get
                Return _grid.BorderStyle
            End Get
            Set(ByVal value As BorderStyle)
                _grid.BorderStyle = value
            End Set
        End Property

        Public Property HorizontalScrollBarPolicy As ScrollBarPolicy
            Get
                Return _hPolicy
            End Get
            Set(ByVal value As ScrollBarPolicy)
                _hPolicy = value
                ApplyScrollBars()
            End Set
        End Property

        Public Property VerticalScrollBarPolicy As ScrollBarPolicy
            Get
                Return _vPolicy
            End Get
            Set(ByVal value As ScrollBarPolicy)
                _vPolicy = value
                ApplyScrollBars()
            End Set
        End Property

        Private Sub ApplyScrollBars()
            ' AsNeeded and Always both become a DataGridView bar that appears only when the
            ' content overflows. In the real control, Always keeps the bar visible even when
            ' nothing scrolls.
            Dim h As Boolean = _hPolicy <> ScrollBarPolicy.Never, v As Boolean = _vPolicy <> ScrollBarPolicy.Never
            _grid.ScrollBars = If(h AndAlso v, ScrollBars.Both, If(h, ScrollBars.Horizontal, If(v, ScrollBars.Vertical, ScrollBars.None)))
        End Sub

        Public Function GetInputMap(ByVal mode As InputMapMode) As InputMap
            If Not _maps.ContainsKey(mode) Then _maps(mode) = New InputMap
            Return _maps(mode)
        End Function

        ''' <summary>Runs the action the input map gives the key, if any.</summary>
        Friend Function DoKeyAction(ByVal keyData As Keys) As Boolean
            Dim action As Object = Nothing
            ' Only the WhenFocused map is consulted, so keys put into the WhenAncestorOfFocused
            ' map do nothing here, unlike the real control, which also uses that map.
            If Not GetInputMap(InputMapMode.WhenFocused).Map.TryGetValue(keyData, action) Then Return False
            If action Is SpreadActions.MoveToNextRow AndAlso _grid.CurrentCell IsNot Nothing Then
                _grid.EndEdit()
                Dim c As Integer = _grid.CurrentCell.ColumnIndex
                For r As Integer = _grid.CurrentCell.RowIndex + 1 To _grid.RowCount - 1
                    If _grid.Rows(r).Visible Then
                        _grid.CurrentCell = _grid(c, r)
                        Exit For
                    End If
                Next
            End If
            ' Any mapped action other than MoveToNextRow still swallows the key here without doing
            ' anything.
            Return True
        End Function

        Protected Overrides Sub OnBackColorChanged(ByVal e As EventArgs)
            MyBase.OnBackColorChanged(e)
            _grid.BackgroundColor = BackColor
        End Sub

        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            _grid.Focus()
        End Sub

        Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
            MyBase.OnHandleCreated(e)
            ' Mono makes the form's BindingContext on first use, and that rebinds the grid and ends
            ' its edit; make it now, before any combo cell is edited.
            If _grid.BindingContext IsNot Nothing AndAlso _refreshPending Then RefreshGrid()
        End Sub

        ''' <summary>Redraws the grid from the sheet once the caller's current work is done.</summary>
        Friend Sub RequestRefresh(ByVal sheet As SheetView)
            If sheet IsNot ActiveSheet OrElse _refreshPending Then Return
            _refreshPending = True
            If IsHandleCreated Then BeginInvoke(New MethodInvoker(AddressOf RefreshGrid))
        End Sub

        Private Sub RefreshGrid()
            If Not _refreshPending Then Return
            _refreshPending = False
            _refreshing = True
            Try
                FillGrid(ActiveSheet)
            Finally
                _refreshing = False
            End Try
        End Sub

        Private Sub FillGrid(ByVal sh As SheetView)
            Dim g As DataGridView = _grid
            g.CancelEdit()
            g.Rows.Clear()
            g.Columns.Clear()
            If sh Is Nothing Then Return
            g.RowHeadersVisible = sh.RowHeader.Visible
            g.RowHeadersWidth = Math.Max(4, CInt(sh.RowHeader.Columns(0).Width))
            g.ColumnHeadersVisible = sh.ColumnHeader.Visible
            ApplyStyle(g.DefaultCellStyle, sh.DefaultStyle)
            ApplyStyle(g.ColumnHeadersDefaultCellStyle, sh.ColumnHeader.DefaultStyle)
            g.SelectionMode = If(sh.SelectionUnit = SelectionUnit.Row, DataGridViewSelectionMode.FullRowSelect, DataGridViewSelectionMode.CellSelect)
            g.MultiSelect = sh.SelectionPolicy <> SelectionPolicy.Single
            For c As Integer = 0 To sh.ColumnCount - 1
                Dim col As Column = sh.Columns(c)
                Dim gc As New DataGridViewColumn(NewCell(col.CellType))
                gc.HeaderText = If(col.Label = "", ColumnLetter(c), col.Label)
                gc.MinimumWidth = 2
                gc.Width = Math.Max(2, CInt(col.Width))
                gc.Visible = col.Visible AndAlso col.Width > 0
                gc.SortMode = DataGridViewColumnSortMode.NotSortable
                g.Columns.Add(gc)
            Next
            For c As Integer = 0 To Math.Min(sh.FrozenColumnCount, sh.ColumnCount) - 1
                g.Columns(c).Frozen = True
            Next
            If sh.ColumnCount = 0 Then Return
            Dim rows(sh.RowCount - 1) As DataGridViewRow
            For r As Integer = 0 To sh.RowCount - 1
                Dim row As New DataGridViewRow
                For c As Integer = 0 To sh.ColumnCount - 1
                    Dim d As CellData = sh.Store.GetData(r, c)
                    Dim t As BaseCellType = sh.Store.TypeAt(r, c)
                    Dim cell As DataGridViewCell = NewCell(t)
                    row.Cells.Add(cell)
                    If TypeOf cell Is DataGridViewComboBoxCell Then CType(cell, DataGridViewComboBoxCell).Items.AddRange(CType(t, ComboBoxCellType).Items)
                    cell.Value = If(TypeOf t Is CheckBoxCellType, CObj(CheckBoxCellType.ToBoolean(If(d Is Nothing, Nothing, d.Value))), sh.Store.TextAt(r, c))
                    cell.ReadOnly = (d IsNot Nothing AndAlso d.Locked) OrElse (t IsNot Nothing AndAlso t.IsReadOnly)
                    If d IsNot Nothing AndAlso Not d.BackColor.IsEmpty Then cell.Style.BackColor = d.BackColor
                    Dim h As CellHorizontalAlignment = If(d Is Nothing, CellHorizontalAlignment.General, d.HorizontalAlignment)
                    If h = CellHorizontalAlignment.General Then h = sh.Columns(c).HorizontalAlignment
                    If h = CellHorizontalAlignment.General AndAlso TypeOf t Is NumberCellType Then h = CellHorizontalAlignment.Right
                    Dim v As CellVerticalAlignment = If(d Is Nothing, CellVerticalAlignment.General, d.VerticalAlignment)
                    If h <> CellHorizontalAlignment.General OrElse v <> CellVerticalAlignment.General Then cell.Style.Alignment = Alignment(h, v)
                Next
                Dim head As CellData = sh.RowHeader.Store.GetData(r, 0)
                row.HeaderCell.Value = If(head Is Nothing, CStr(r + 1), Convert.ToString(head.Value))
                rows(r) = row
            Next
            g.Rows.AddRange(rows)
            For r As Integer = 0 To sh.RowCount - 1
                Dim rw As Row = sh.Rows.Peek(r)
                If rw IsNot Nothing AndAlso Not rw.Visible Then g.Rows(r).Visible = False
            Next
            ShowActiveCell(sh)
        End Sub

        Private Shared Function NewCell(ByVal t As BaseCellType) As DataGridViewCell
            If TypeOf t Is ComboBoxCellType Then Return New DataGridViewComboBoxCell With {.FlatStyle = FlatStyle.Flat}
            If TypeOf t Is CheckBoxCellType Then Return New DataGridViewCheckBoxCell
            Return New DataGridViewTextBoxCell
        End Function

        Private Shared Sub ApplyStyle(ByVal target As DataGridViewCellStyle, ByVal s As StyleInfo)
            If s.Font IsNot Nothing Then target.Font = s.Font
            If Not s.ForeColor.IsEmpty Then target.ForeColor = s.ForeColor
            If Not s.BackColor.IsEmpty Then target.BackColor = s.BackColor
        End Sub

        Private Shared Function Alignment(ByVal h As CellHorizontalAlignment, ByVal v As CellVerticalAlignment) As DataGridViewContentAlignment
            Dim col As Integer = If(h = CellHorizontalAlignment.Center, 1, If(h = CellHorizontalAlignment.Right, 2, 0))
            Dim line As Integer = If(v = CellVerticalAlignment.Top, 0, If(v = CellVerticalAlignment.Bottom, 2, 1))
            ' TopLeft = 1, TopCenter = 2, TopRight = 4, then x16 for Middle and x256 for Bottom.
            Return CType((1 << col) << (4 * line), DataGridViewContentAlignment)
        End Function

        Private Shared Function ColumnLetter(ByVal c As Integer) As String
            Dim s As String = ""
            c += 1
            While c > 0
                c -= 1
                s = ChrW(AscW("A"c) + c Mod 26) & s
                c \= 26
            End While
            Return s
        End Function

        ''' <summary>Moves the grid's current cell to the sheet's active cell, when it is shown.</summary>
        Friend Sub ShowActiveCell(ByVal sh As SheetView)
            If sh IsNot ActiveSheet OrElse _refreshPending Then Return
            Dim r As Integer = sh.ActiveRow, c As Integer = sh.ActiveColumn
            If r < 0 OrElse c < 0 OrElse r >= _grid.RowCount OrElse c >= _grid.ColumnCount Then Return
            If Not _grid.Rows(r).Visible OrElse Not _grid.Columns(c).Visible Then Return
            Dim was As Boolean = _refreshing
            _refreshing = True
            Try
                _grid.CurrentCell = _grid(c, r)
            Catch ex As InvalidOperationException
            Finally
                _refreshing = was
            End Try
        End Sub

        ''' <summary>
        ''' Rows of the selected cells are grouped into runs of consecutive indexes, and each run
        ''' spans the widest column range seen across all selected cells; a sheet that is not active
        ''' gives an empty array. The real GetSelections returns the ranges as the user made them.
        ''' </summary>
        Friend Function GetSelections(ByVal sh As SheetView) As CellRange()
            Dim result As New List(Of CellRange)
            If sh Is ActiveSheet Then
                Dim rowsSel As New SortedSet(Of Integer)
                Dim c1 As Integer = Integer.MaxValue, c2 As Integer = -1
                For Each cell As DataGridViewCell In _grid.SelectedCells
                    rowsSel.Add(cell.RowIndex)
                    c1 = Math.Min(c1, cell.ColumnIndex)
                    c2 = Math.Max(c2, cell.ColumnIndex)
                Next
                Dim start As Integer = -1, last As Integer = -2
                For Each r As Integer In rowsSel
                    If r <> last + 1 Then
                        If start >= 0 Then result.Add(New CellRange(start, c1, last - start + 1, c2 - c1 + 1))
                        start = r
                    End If
                    last = r
                Next
                If start >= 0 Then result.Add(New CellRange(start, c1, last - start + 1, c2 - c1 + 1))
            End If
            Return result.ToArray()
        End Function

        Private Sub Grid_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
            If _refreshing OrElse e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            ActiveSheet.SetFromEditor(e.RowIndex, e.ColumnIndex, _grid(e.ColumnIndex, e.RowIndex).Value)
            RaiseEvent Change(Me, New ChangeEventArgs(e.RowIndex, e.ColumnIndex))
        End Sub

        Private Sub Grid_DirtyStateChanged(ByVal sender As Object, ByVal e As EventArgs)
            If TypeOf _grid.CurrentCell Is DataGridViewCheckBoxCell AndAlso _grid.IsCurrentCellDirty Then _grid.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End Sub

        Private Sub Grid_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs)
            Dim cb As ComboBox = TryCast(e.Control, ComboBox)
            If cb Is Nothing Then Return
            RemoveHandler cb.DropDownClosed, AddressOf Combo_DropDownClosed
            AddHandler cb.DropDownClosed, AddressOf Combo_DropDownClosed
        End Sub

        Private Sub Combo_DropDownClosed(ByVal sender As Object, ByVal e As EventArgs)
            Dim cell As DataGridViewCell = _grid.CurrentCell
            If cell Is Nothing Then Return
            _grid.CommitEdit(DataGridViewDataErrorContexts.Commit)
            RaiseEvent ComboCloseUp(Me, New EditorNotifyEventArgs(cell.RowIndex, cell.ColumnIndex))
        End Sub

        Private Sub Grid_CellMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs)
            ' Clicks on row or column headers raise nothing here, while the real control raises
            ' CellClick for them too, marked as header clicks.
            If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then RaiseEvent CellClick(Me, New CellClickEventArgs(e.RowIndex, e.ColumnIndex, e.Button))
        End Sub

        Private Sub Grid_CellMouseDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs)
            If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then RaiseEvent CellDoubleClick(Me, New CellClickEventArgs(e.RowIndex, e.ColumnIndex, e.Button))
        End Sub

        Private Sub Grid_CurrentCellChanged(ByVal sender As Object, ByVal e As EventArgs)
            If _refreshing OrElse _grid.CurrentCell Is Nothing OrElse ActiveSheet Is Nothing Then Return
            ActiveSheet.ActiveRow = _grid.CurrentCell.RowIndex
            ActiveSheet.ActiveColumn = _grid.CurrentCell.ColumnIndex
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
