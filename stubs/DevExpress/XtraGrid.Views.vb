' Stand-in for DevExpress.XtraGrid.Views (the DevExpress UI suite is not served by any registry here).
' GridView keeps the rows it shows (data source -> ActiveFilterString -> find text -> sort) and draws
' them through its GridControl's DataGridView; row handles are positions in that list.
' Only what the project uses.
Imports System.Collections
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo

Namespace DevExpress.XtraGrid.Views.Base

    Public Enum ShowFilterPanelMode
        [Default] = 0
        ShowAlways = 1
        Never = 2
    End Enum

    ''' <summary>A view of a GridControl's data.</summary>
    Public MustInherit Class BaseView
        Inherits Component
        Implements ISupportInitialize

        Private _grid As XtraGrid.GridControl
        Private _initCount As Integer

        Public Property Name As String = String.Empty

        Public Property GridControl As XtraGrid.GridControl
            Get
                Return _grid
            End Get
            Set(value As XtraGrid.GridControl)
                If _grid Is value Then Return
                _grid = value
                If value IsNot Nothing AndAlso value.MainView Is Nothing Then value.MainView = Me
                OnLayoutChanged()
            End Set
        End Property

        Friend ReadOnly Property IsInitializing As Boolean
            Get
                Return _initCount > 0 OrElse (_grid IsNot Nothing AndAlso _grid.IsInitializing)
            End Get
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initCount += 1
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initCount = Math.Max(0, _initCount - 1)
            If _initCount = 0 Then OnLayoutChanged()
        End Sub

        ''' <summary>Columns, options or the grid changed: rebuild the shown columns and rows.</summary>
        Friend MustOverride Sub OnLayoutChanged()

        ''' <summary>The data source or its list changed.</summary>
        Friend MustOverride Sub OnDataChanged()
    End Class

    Public Class CustomDrawEventArgs
        Inherits EventArgs

        Public ReadOnly Property Graphics As Graphics
        Public ReadOnly Property Bounds As Rectangle

        Public Sub New(graphics As Graphics, bounds As Rectangle)
            Me.Graphics = graphics
            Me.Bounds = bounds
        End Sub
    End Class

    Public Class FocusedRowObjectChangedEventArgs
        Inherits EventArgs

        Public ReadOnly Property FocusedRowHandle As Integer
        Public ReadOnly Property Row As Object

        Public Sub New(focusedRowHandle As Integer, row As Object)
            Me.FocusedRowHandle = focusedRowHandle
            Me.Row = row
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Views.Grid

    Public Enum DrawFocusRectStyle
        None = 0
        CellFocus = 1
        RowFocus = 2
        RowFullFocus = 3
    End Enum

    Public Class GridViewAppearances
        Public ReadOnly Property HeaderPanel As New AppearanceObject()
        Public ReadOnly Property Row As New AppearanceObject()
    End Class

    Public Class GridOptionsBehavior
        ''' <summary>Held only: the stand-in never edits cells.</summary>
        Public Property Editable As Boolean = True
        ''' <summary>
        ''' Held only: the stub never reads it, while in the library a True value keeps the user
        ''' from changing cell values.
        ''' </summary>
        Public Property [ReadOnly] As Boolean
    End Class

    Public Class GridOptionsFind
        Public Property AlwaysVisible As Boolean
        Public Property FindNullPrompt As String = String.Empty
        Public Property ShowClearButton As Boolean = True
        Public Property ShowCloseButton As Boolean = True
        Public Property ShowFindButton As Boolean = True
    End Class

    Public Class GridOptionsSelection
        ''' <summary>
        ''' Held only: the stub never marks a single focused cell, while the library highlights the
        ''' focused cell when this is True.
        ''' </summary>
        Public Property EnableAppearanceFocusedCell As Boolean = True
    End Class

    Public Class GridOptionsView
        Public Property ColumnAutoWidth As Boolean = True
        Public Property EnableAppearanceEvenRow As Boolean
        ''' <summary>
        ''' Held only: the stub draws no filter panel in any mode, while the library can show one
        ''' below the rows when a filter is active.
        ''' </summary>
        Public Property ShowFilterPanelMode As ShowFilterPanelMode = ShowFilterPanelMode.Default
        ''' <summary>
        ''' Held only: the stub draws no group panel, while the library shows one above the column
        ''' headers when this is True.
        ''' </summary>
        Public Property ShowGroupPanel As Boolean = True
        Public Property ShowIndicator As Boolean = True
    End Class

    ''' <summary>Set Appearance to colour the row RowHandle.</summary>
    Public Class RowStyleEventArgs
        Inherits EventArgs

        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Appearance As AppearanceObject

        Public Sub New(rowHandle As Integer, appearance As AppearanceObject)
            Me.RowHandle = rowHandle
            Me.Appearance = appearance
        End Sub
    End Class

    ''' <summary>A click on a row: Clicks is 2 on a double-click; the location is in grid coordinates.</summary>
    Public Class RowClickEventArgs
        Inherits MouseEventArgs

        Public ReadOnly Property RowHandle As Integer

        Public Sub New(button As MouseButtons, clicks As Integer, x As Integer, y As Integer, delta As Integer, rowHandle As Integer)
            MyBase.New(button, clicks, x, y, delta)
            Me.RowHandle = rowHandle
        End Sub
    End Class

    ''' <summary>
    ''' A table view. Row handles are positions among the rows shown after the filter, the find text
    ''' and the sort; a negative handle means no row.
    ''' </summary>
    Public Class GridView
        Inherits BaseView

        Private Const NoRow As Integer = Integer.MinValue
        Private Shared ReadOnly FilterPattern As New Regex("^\s*\[([^\]]+)\]\s*=\s*(.+?)\s*$")

        Private ReadOnly _rows As New List(Of Object)()
        Private ReadOnly _properties As New Dictionary(Of Type, PropertyDescriptorCollection)()
        Private _visibleColumns As New List(Of GridColumn)()
        Private _filterString As String = String.Empty
        Private _filterField As String
        Private _filterValue As Object
        Private _findText As String = String.Empty
        Private _sortColumn As GridColumn
        Private _sortDescending As Boolean
        Private _updateCount As Integer
        Private _focusedHandle As Integer = NoRow
        Private _focusedRow As Object
        Private _syncing As Boolean
        Private _rowHeight As Integer = -1
        Private _styledRow As Integer = -1
        Private _rowAppearance As AppearanceObject

        Public ReadOnly Property Columns As GridColumnCollection
        Public ReadOnly Property Appearance As New GridViewAppearances()
        Public ReadOnly Property OptionsBehavior As New GridOptionsBehavior()
        Public ReadOnly Property OptionsFind As New GridOptionsFind()
        Public ReadOnly Property OptionsSelection As New GridOptionsSelection()
        Public ReadOnly Property OptionsView As New GridOptionsView()
        ''' <summary>
        ''' Held only: the stub always shows focus as a selected full row, while in the library this
        ''' property picks how the focus rectangle is drawn.
        ''' </summary>
        Public Property FocusRectStyle As DrawFocusRectStyle = DrawFocusRectStyle.CellFocus

        ''' <summary>Raised for each row drawn; the handler's Appearance colours the row.</summary>
        Public Event RowStyle As EventHandler(Of RowStyleEventArgs)
        ''' <summary>Raised when no row is shown; the handler draws in e.Bounds.</summary>
        Public Event CustomDrawEmptyForeground As EventHandler(Of CustomDrawEventArgs)
        Public Event FocusedRowObjectChanged As EventHandler(Of FocusedRowObjectChangedEventArgs)
        Public Event RowClick As EventHandler(Of RowClickEventArgs)
        Public Event KeyDown As KeyEventHandler
        ''' <summary>Mouse button released over the rows; the location is in grid coordinates.</summary>
        Public Event MouseUp As MouseEventHandler

        Public Sub New()
            Columns = New GridColumnCollection(Me)
        End Sub

        ''' <summary>Row height in pixels; -1 for the font's height.</summary>
        Public Property RowHeight As Integer
            Get
                Return _rowHeight
            End Get
            Set(value As Integer)
                _rowHeight = value
                OnLayoutChanged()
            End Set
        End Property

        ''' <summary>
        ''' The filter, "[Field] = value" where value is True, False, a number or a 'quoted' string;
        ''' empty for none.
        ''' </summary>
        Public Property ActiveFilterString As String
            Get
                Return _filterString
            End Get
            Set(value As String)
                value = If(value, String.Empty).Trim()
                If value.Length = 0 Then
                    _filterField = Nothing
                    _filterValue = Nothing
                Else
                    ' The stub reads only a single equality between a bracketed field and a
                    ' literal. The library's criteria language also takes And, Or, other operators
                    ' and functions, and here those give an ArgumentException.
                    Dim m As Match = FilterPattern.Match(value)
                    If Not m.Success Then Throw New ArgumentException("The stand-in grid does not read this filter: " & value)
                    _filterValue = ParseLiteral(m.Groups(2).Value)
                    _filterField = m.Groups(1).Value.Trim()
                End If
                _filterString = value
                BuildRows(False)
            End Set
        End Property

        ''' <summary>The text in the find panel.</summary>
        Public ReadOnly Property FindFilterText As String
            Get
                Return _findText
            End Get
        End Property

        ''' <summary>The number of rows shown.</summary>
        Public ReadOnly Property RowCount As Integer
            Get
                Return _rows.Count
            End Get
        End Property

        ''' <summary>The number of data rows shown (the stand-in has no group rows).</summary>
        Public ReadOnly Property DataRowCount As Integer
            Get
                Return _rows.Count
            End Get
        End Property

        ''' <summary>The row object at a handle, or Nothing.</summary>
        Public Function GetRow(rowHandle As Integer) As Object
            If rowHandle < 0 OrElse rowHandle >= _rows.Count Then Return Nothing
            Return _rows(rowHandle)
        End Function

        Public Property FocusedRowHandle As Integer
            Get
                Return _focusedHandle
            End Get
            Set(value As Integer)
                If value >= _rows.Count Then Return
                SetFocus(If(value < 0, NoRow, value), True)
            End Set
        End Property

        Public Sub BeginDataUpdate()
            _updateCount += 1
        End Sub

        Public Sub EndDataUpdate()
            _updateCount = Math.Max(0, _updateCount - 1)
            BuildRows()
        End Sub

        ''' <summary>Reads the rows again (filter, find and sort included) and redraws them.</summary>
        Public Sub RefreshData()
            BuildRows()
        End Sub

        ''' <summary>What is under a point given in grid coordinates.</summary>
        Public Function CalcHitInfo(pt As Point) As GridHitInfo
            ' The stub's GridHitInfo carries only InRow, InRowCell and RowHandle. The library's
            ' hit info also names the column and the kind of element under the point, such as a
            ' column header.
            Dim grid As XtraGrid.GridControl = GridControl
            If grid IsNot Nothing Then
                Dim host As DataGridView = grid.Host
                Dim hit As DataGridView.HitTestInfo = host.HitTest(pt.X - host.Left, pt.Y - host.Top)
                If hit.Type = DataGridViewHitTestType.Cell Then Return New GridHitInfo(True, True, hit.RowIndex)
                If hit.Type = DataGridViewHitTestType.RowHeader Then Return New GridHitInfo(True, False, hit.RowIndex)
            End If
            Return New GridHitInfo(False, False, NoRow)
        End Function

        ' ---- Called by the GridControl and its parts ----

        Friend Overrides Sub OnDataChanged()
            BuildRows()
        End Sub

        Friend Overrides Sub OnLayoutChanged()
            Dim grid As XtraGrid.GridControl = GridControl
            If grid Is Nothing OrElse IsInitializing Then Return
            Dim host As GridViewHost = grid.Host
            _visibleColumns = Columns.Where(Function(c) c.Visible).OrderBy(Function(c) c.VisibleIndex).ToList()
            _syncing = True
            Try
                host.Rows.Clear()
                host.Columns.Clear()
                host.RowHeadersVisible = OptionsView.ShowIndicator
                host.AutoSizeColumnsMode = If(OptionsView.ColumnAutoWidth, DataGridViewAutoSizeColumnsMode.Fill, DataGridViewAutoSizeColumnsMode.None)
                If Appearance.HeaderPanel.HasFont Then host.ColumnHeadersDefaultCellStyle.Font = Appearance.HeaderPanel.Font
                ApplyAppearance(Appearance.Row, host.DefaultCellStyle)
                host.AlternatingRowsDefaultCellStyle.BackColor = If(OptionsView.EnableAppearanceEvenRow, Color.FromArgb(246, 248, 251), Color.Empty)
                host.RowTemplate.Height = If(_rowHeight > 0, _rowHeight, host.Font.Height + 9)
                For Each col As GridColumn In _visibleColumns
                    Dim c As New DataGridViewTextBoxColumn() With {
                        .Name = col.Name,
                        .HeaderText = If(col.Caption.Length > 0, col.Caption, col.FieldName),
                        .Width = col.Width,
                        .FillWeight = col.Width,
                        .SortMode = DataGridViewColumnSortMode.Programmatic,
                        .ReadOnly = True,
                        .Tag = col}
                    c.DefaultCellStyle.Alignment = CellAlignment(col)
                    host.Columns.Add(c)
                Next
                ShowSortGlyphs()
                grid.FindPanel.Apply(OptionsFind)
            Finally
                _syncing = False
            End Try
            BuildRows()
        End Sub

        Friend Function GetCellText(rowHandle As Integer, column As GridColumn) As String
            Dim row As Object = GetRow(rowHandle)
            If row Is Nothing OrElse column Is Nothing Then Return String.Empty
            Return column.DisplayFormat.GetDisplayText(ValueOf(row, column.FieldName))
        End Function

        Friend Sub ApplyFindText(text As String)
            text = If(text, String.Empty)
            If text = _findText Then Return
            _findText = text
            BuildRows(False)
        End Sub

        Friend Sub OnHeaderClick(column As GridColumn)
            If column Is Nothing Then Return
            _sortDescending = column Is _sortColumn AndAlso Not _sortDescending
            _sortColumn = column
            ShowSortGlyphs()
            BuildRows(False)
        End Sub

        Friend Sub OnHostCurrentRowChanged(rowIndex As Integer)
            If Not _syncing Then SetFocus(If(rowIndex < 0, NoRow, rowIndex), False)
        End Sub

        ''' <summary>A new paint starts: RowStyle is asked again for each row.</summary>
        Friend Sub ResetRowStyles()
            _styledRow = -1
        End Sub

        ''' <summary>Applies the RowStyle handler's colours to a cell of the row.</summary>
        Friend Sub ApplyRowStyle(rowHandle As Integer, style As DataGridViewCellStyle)
            If rowHandle <> _styledRow OrElse _rowAppearance Is Nothing Then
                _styledRow = rowHandle
                _rowAppearance = New AppearanceObject()
                RaiseEvent RowStyle(Me, New RowStyleEventArgs(rowHandle, _rowAppearance))
            End If
            ApplyAppearance(_rowAppearance, style)
        End Sub

        Friend Sub DrawEmptyForeground(g As Graphics, bounds As Rectangle)
            RaiseEvent CustomDrawEmptyForeground(Me, New CustomDrawEventArgs(g, bounds))
        End Sub

        Friend Sub RaiseRowClick(e As RowClickEventArgs)
            RaiseEvent RowClick(Me, e)
        End Sub

        Friend Sub RaiseKeyDown(e As KeyEventArgs)
            RaiseEvent KeyDown(Me, e)
        End Sub

        Friend Sub RaiseMouseUp(e As MouseEventArgs)
            RaiseEvent MouseUp(Me, e)
        End Sub

        ' ---- Rows ----

        ''' <summary>
        ''' Reads the shown rows again: the source list, then the filter, the find text and the sort.
        ''' The focused row object keeps the focus when it is still shown; otherwise the focus stays
        ''' at its handle after a data change (keepHandle), or goes to the first row.
        ''' </summary>
        Private Sub BuildRows(Optional keepHandle As Boolean = True)
            Dim grid As XtraGrid.GridControl = GridControl
            If grid Is Nothing OrElse IsInitializing OrElse _updateCount > 0 Then Return
            Dim rows As IEnumerable(Of Object) = If(grid.DataList Is Nothing, Enumerable.Empty(Of Object)(), grid.DataList.Cast(Of Object)())
            If _filterField IsNot Nothing Then rows = rows.Where(AddressOf MatchesFilter)
            Dim find As String = _findText.Trim()
            If find.Length > 0 Then rows = rows.Where(Function(r) MatchesFind(r, find))
            If _sortColumn IsNot Nothing Then
                Dim field As String = _sortColumn.FieldName
                Dim comparer As New ValueComparer()
                rows = If(_sortDescending,
                          rows.OrderByDescending(Function(r) ValueOf(r, field), comparer),
                          rows.OrderBy(Function(r) ValueOf(r, field), comparer))
            End If
            Dim shown As List(Of Object) = rows.ToList()
            _rows.Clear()
            _rows.AddRange(shown)

            Dim handle As Integer = NoRow
            If _rows.Count > 0 Then
                handle = If(_focusedRow Is Nothing, -1, _rows.IndexOf(_focusedRow))
                If handle < 0 Then handle = If(keepHandle, Math.Min(Math.Max(_focusedHandle, 0), _rows.Count - 1), 0)
            End If
            _syncing = True
            Try
                grid.Host.SetRowCount(_rows.Count)
            Finally
                _syncing = False
            End Try
            SetFocus(handle, True)
        End Sub

        ''' <summary>Focuses a handle (NoRow for none) and raises FocusedRowObjectChanged when the row object changes.</summary>
        Private Sub SetFocus(handle As Integer, moveHost As Boolean)
            Dim row As Object = GetRow(handle)
            If handle < 0 OrElse handle >= _rows.Count Then handle = NoRow
            _focusedHandle = handle
            If moveHost AndAlso GridControl IsNot Nothing Then
                _syncing = True
                Try
                    GridControl.Host.FocusRow(handle)
                Finally
                    _syncing = False
                End Try
            End If
            If Not ReferenceEquals(row, _focusedRow) Then
                _focusedRow = row
                RaiseEvent FocusedRowObjectChanged(Me, New FocusedRowObjectChangedEventArgs(handle, row))
            End If
        End Sub

        Private Function MatchesFilter(row As Object) As Boolean
            Dim value As Object = ValueOf(row, _filterField)
            If value Is Nothing OrElse _filterValue Is Nothing Then Return value Is _filterValue
            Try
                Return Object.Equals(Convert.ChangeType(value, _filterValue.GetType(), CultureInfo.InvariantCulture), _filterValue)
            Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is FormatException OrElse TypeOf ex Is OverflowException
                Return False
            End Try
        End Function

        ''' <summary>True when a shown cell of the row contains the text, ignoring case.</summary>
        Private Function MatchesFind(row As Object, text As String) As Boolean
            For Each col As GridColumn In _visibleColumns
                If col.DisplayFormat.GetDisplayText(ValueOf(row, col.FieldName)).IndexOf(text, StringComparison.OrdinalIgnoreCase) >= 0 Then Return True
            Next
            Return False
        End Function

        ''' <summary>The value of a row object's property, or Nothing.</summary>
        Private Function ValueOf(row As Object, fieldName As String) As Object
            If row Is Nothing OrElse String.IsNullOrEmpty(fieldName) Then Return Nothing
            Dim props As PropertyDescriptorCollection = Nothing
            If Not _properties.TryGetValue(row.GetType(), props) Then
                props = TypeDescriptor.GetProperties(row)
                _properties(row.GetType()) = props
            End If
            Dim prop As PropertyDescriptor = props.Find(fieldName, False)
            Return If(prop Is Nothing, Nothing, prop.GetValue(row))
        End Function

        Private Shared Function ParseLiteral(text As String) As Object
            If text.Length >= 2 AndAlso text.StartsWith("'") AndAlso text.EndsWith("'") Then
                Return text.Substring(1, text.Length - 2).Replace("''", "'")
            End If
            Dim flag As Boolean
            If Boolean.TryParse(text, flag) Then Return flag
            Dim number As Decimal
            If Decimal.TryParse(text, NumberStyles.Number, CultureInfo.InvariantCulture, number) Then Return number
            Throw New ArgumentException("The stand-in grid does not read this filter value: " & text)
        End Function

        ' ---- Looks ----

        Private Sub ShowSortGlyphs()
            If GridControl Is Nothing Then Return
            For Each c As DataGridViewColumn In GridControl.Host.Columns
                c.HeaderCell.SortGlyphDirection = If(c.Tag IsNot _sortColumn, SortOrder.None, If(_sortDescending, SortOrder.Descending, SortOrder.Ascending))
            Next
        End Sub

        ''' <summary>The column's horizontal alignment with the row's vertical one (centred when unset).</summary>
        Private Function CellAlignment(col As GridColumn) As DataGridViewContentAlignment
            Dim a As New AppearanceObject()
            If col.AppearanceCell.Options.UseTextOptions Then a.TextOptions.HAlignment = col.AppearanceCell.TextOptions.HAlignment
            Dim v As VertAlignment = If(Appearance.Row.Options.UseTextOptions, Appearance.Row.TextOptions.VAlignment, VertAlignment.Default)
            a.TextOptions.VAlignment = If(v = VertAlignment.Default, VertAlignment.Center, v)
            ' ContentAlignment and DataGridViewContentAlignment share their values.
            Return CType(CInt(a.TextOptions.ToContentAlignment()), DataGridViewContentAlignment)
        End Function

        Private Shared Sub ApplyAppearance(appearance As AppearanceObject, style As DataGridViewCellStyle)
            If appearance.HasFont Then style.Font = appearance.Font
            If appearance.Options.UseBackColor AndAlso Not appearance.BackColor.IsEmpty Then style.BackColor = appearance.BackColor
            If appearance.Options.UseForeColor AndAlso Not appearance.ForeColor.IsEmpty Then style.ForeColor = appearance.ForeColor
        End Sub

        ''' <summary>Orders cell values: Nothing first, then by the values' own order.</summary>
        Private NotInheritable Class ValueComparer
            Implements IComparer(Of Object)

            Public Function Compare(x As Object, y As Object) As Integer Implements IComparer(Of Object).Compare
                If x Is Nothing OrElse y Is Nothing Then Return If(x Is Nothing, If(y Is Nothing, 0, -1), 1)
                If x.GetType() Is y.GetType() AndAlso TypeOf x Is IComparable Then Return Comparer.Default.Compare(x, y)
                Return String.Compare(Convert.ToString(x), Convert.ToString(y), StringComparison.CurrentCulture)
            End Function
        End Class
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Views.Grid.ViewInfo

    ''' <summary>What lies under a point of the grid.</summary>
    Public Class GridHitInfo
        Public ReadOnly Property InRow As Boolean
        Public ReadOnly Property InRowCell As Boolean
        Public ReadOnly Property RowHandle As Integer

        Friend Sub New(inRow As Boolean, inRowCell As Boolean, rowHandle As Integer)
            Me.InRow = inRow
            Me.InRowCell = inRowCell
            Me.RowHandle = rowHandle
        End Sub
    End Class

End Namespace
