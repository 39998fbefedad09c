' Stand-in for DevExpress.XtraGrid (the DevExpress UI suite is not served by any registry here).
' GridControl: a Windows Forms control holding a find panel and a virtual-mode DataGridView that
' shows the rows of its main GridView (see XtraGrid.Views.vb). Only what the project uses.
Imports System.Collections
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid

Namespace DevExpress.XtraGrid

    ''' <summary>
    ''' Shows the rows of DataSource through its MainView. Rows follow the list's ListChanged events;
    ''' the view filters, searches and sorts them.
    ''' </summary>
    Public Class GridControl
        Inherits Control
        Implements ISupportInitialize

        Friend ReadOnly Host As GridViewHost
        Friend ReadOnly FindPanel As FindPanel
        Private _dataSource As Object
        Private _bindingList As IBindingList
        Private _mainView As BaseView
        Private _initCount As Integer

        Public ReadOnly Property ViewCollection As New List(Of BaseView)()

        ''' <summary>The menu manager (a BarManager); the stand-in only holds it.</summary>
        Public Property MenuManager As Object

        ''' <summary>
        ''' Held only: the stub shows no tooltips through it, unlike the library's grid, which uses
        ''' the assigned controller for its hints.
        ''' </summary>
        Public Property ToolTipController As DevExpress.Utils.ToolTipController

        Public Sub New()
            ' The grid itself takes no focus: the find box and the rows do, in that order.
            SetStyle(ControlStyles.Selectable, False)
            Host = New GridViewHost(Me) With {.TabIndex = 1}
            FindPanel = New FindPanel(Me) With {.TabIndex = 0}
            ' The fill control first, the top panel last: docking lays out the last one added first.
            Controls.Add(Host)
            Controls.Add(FindPanel)
        End Sub

        ''' <summary>The rows: an IList (a BindingList sends its changes) or an IListSource.</summary>
        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                If _bindingList IsNot Nothing Then RemoveHandler _bindingList.ListChanged, AddressOf OnListChanged
                _dataSource = value
                Dim source As IListSource = TryCast(value, IListSource)
                DataList = If(source IsNot Nothing, source.GetList(), TryCast(value, IList))
                _bindingList = TryCast(DataList, IBindingList)
                If _bindingList IsNot Nothing Then AddHandler _bindingList.ListChanged, AddressOf OnListChanged
                View?.OnDataChanged()
            End Set
        End Property

        Friend Property DataList As IList

        Public Property MainView As BaseView
            Get
                Return _mainView
            End Get
            Set(value As BaseView)
                If _mainView Is value Then Return
                _mainView = value
                If value IsNot Nothing Then value.GridControl = Me
                View?.OnLayoutChanged()
            End Set
        End Property

        Friend ReadOnly Property View As GridView
            Get
                Return TryCast(_mainView, GridView)
            End Get
        End Property

        Friend ReadOnly Property IsInitializing As Boolean
            Get
                Return _initCount > 0
            End Get
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initCount += 1
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initCount = Math.Max(0, _initCount - 1)
            If _initCount = 0 Then View?.OnLayoutChanged()
        End Sub

        Private Sub OnListChanged(sender As Object, e As ListChangedEventArgs)
            View?.OnDataChanged()
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing AndAlso _bindingList IsNot Nothing Then
                RemoveHandler _bindingList.ListChanged, AddressOf OnListChanged
                _bindingList = Nothing
            End If
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>
    ''' The DataGridView that draws the view's rows in virtual mode: row i is the view's row handle i.
    ''' It hands cell values, row colours, focus, clicks and keys to the view.
    ''' </summary>
    Friend Class GridViewHost
        Inherits DataGridView

        Private ReadOnly _grid As GridControl
        Private _downHandle As Integer = -1
        Private _downClicks As Integer
        Private _downButton As MouseButtons
        Private _lastDownTime As Integer
        Private _lastDownHandle As Integer = -1
        Private _lastDownPoint As Point

        Public Sub New(grid As GridControl)
            _grid = grid
            Dock = DockStyle.Fill
            VirtualMode = True
            [ReadOnly] = True
            EditMode = DataGridViewEditMode.EditProgrammatically
            AllowUserToAddRows = False
            AllowUserToDeleteRows = False
            AllowUserToResizeRows = False
            SelectionMode = DataGridViewSelectionMode.FullRowSelect
            MultiSelect = False
            RowHeadersVisible = False
            StandardTab = True
            BorderStyle = BorderStyle.None
            BackgroundColor = SystemColors.Window
            ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        End Sub

        Private ReadOnly Property View As GridView
            Get
                Return _grid.View
            End Get
        End Property

        ''' <summary>Shows count rows (none while there are no columns).</summary>
        Friend Sub SetRowCount(count As Integer)
            If count = 0 OrElse ColumnCount = 0 Then
                If RowCount > 0 Then Rows.Clear()
            ElseIf RowCount <> count Then
                RowCount = count
            End If
            Invalidate()
        End Sub

        ''' <summary>Makes row handle the current, selected row; a negative handle clears it.</summary>
        Friend Sub FocusRow(handle As Integer)
            If handle < 0 OrElse handle >= RowCount OrElse ColumnCount = 0 Then
                If CurrentCell IsNot Nothing Then CurrentCell = Nothing
                ClearSelection()
            ElseIf CurrentCell Is Nothing OrElse CurrentCell.RowIndex <> handle Then
                CurrentCell = Rows(handle).Cells(0)
                Rows(handle).Selected = True
            End If
        End Sub

        Protected Overrides Sub OnCellValueNeeded(e As DataGridViewCellValueEventArgs)
            MyBase.OnCellValueNeeded(e)
            If View IsNot Nothing AndAlso e.ColumnIndex >= 0 Then
                e.Value = View.GetCellText(e.RowIndex, TryCast(Columns(e.ColumnIndex).Tag, GridColumn))
            End If
        End Sub

        Protected Overrides Sub OnCellFormatting(e As DataGridViewCellFormattingEventArgs)
            MyBase.OnCellFormatting(e)
            If View IsNot Nothing AndAlso e.RowIndex >= 0 Then View.ApplyRowStyle(e.RowIndex, e.CellStyle)
        End Sub

        Protected Overrides Sub OnCurrentCellChanged(e As EventArgs)
            MyBase.OnCurrentCellChanged(e)
            View?.OnHostCurrentRowChanged(If(CurrentCell Is Nothing, -1, CurrentCell.RowIndex))
        End Sub

        Protected Overrides Sub OnColumnHeaderMouseClick(e As DataGridViewCellMouseEventArgs)
            MyBase.OnColumnHeaderMouseClick(e)
            If e.Button = MouseButtons.Left AndAlso e.ColumnIndex >= 0 AndAlso View IsNot Nothing Then
                View.OnHeaderClick(TryCast(Columns(e.ColumnIndex).Tag, GridColumn))
            End If
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            View?.ResetRowStyles()
            MyBase.OnPaint(e)
            If View IsNot Nothing AndAlso View.RowCount = 0 Then
                Dim top As Integer = If(ColumnHeadersVisible AndAlso ColumnCount > 0, ColumnHeadersHeight, 0)
                View.DrawEmptyForeground(e.Graphics, New Rectangle(0, top, ClientSize.Width, Math.Max(0, ClientSize.Height - top)))
            End If
        End Sub

        Protected Overrides Sub OnSizeChanged(e As EventArgs)
            MyBase.OnSizeChanged(e)
            ' The guidance text of an empty grid is laid out on the whole area.
            If View IsNot Nothing AndAlso View.RowCount = 0 Then Invalidate()
        End Sub

        Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
            ' Enter reaches OnKeyDown, so the view's KeyDown sees it.
            If (keyData And Keys.KeyCode) = Keys.Enter AndAlso (keyData And Keys.Alt) = 0 Then Return True
            Return MyBase.IsInputKey(keyData)
        End Function

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            View?.RaiseKeyDown(e)
            If Not e.Handled Then MyBase.OnKeyDown(e)
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Dim hit As HitTestInfo = HitTest(e.X, e.Y)
            _downHandle = If(hit.Type = DataGridViewHitTestType.Cell OrElse hit.Type = DataGridViewHitTestType.RowHeader, hit.RowIndex, -1)
            _downButton = e.Button
            ' A second press on the same row within the double-click time and area is a double-click,
            ' whatever Clicks the platform reports.
            Dim area As Size = SystemInformation.DoubleClickSize
            Dim isDouble As Boolean = e.Clicks >= 2 OrElse
                (_downHandle >= 0 AndAlso _downHandle = _lastDownHandle AndAlso
                 Environment.TickCount - _lastDownTime <= SystemInformation.DoubleClickTime AndAlso
                 Math.Abs(e.X - _lastDownPoint.X) <= area.Width AndAlso Math.Abs(e.Y - _lastDownPoint.Y) <= area.Height)
            _downClicks = If(isDouble, 2, 1)
            _lastDownHandle = If(isDouble OrElse e.Button <> MouseButtons.Left, -1, _downHandle)
            _lastDownTime = Environment.TickCount
            _lastDownPoint = e.Location
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            Dim view As GridView = Me.View
            If view Is Nothing Then Return
            Dim handle As Integer = _downHandle
            _downHandle = -1
            If handle >= 0 AndAlso e.Button = _downButton Then
                view.RaiseRowClick(New RowClickEventArgs(e.Button, _downClicks, e.X + Left, e.Y + Top, 0, handle))
            End If
            view.RaiseMouseUp(New MouseEventArgs(e.Button, e.Clicks, e.X + Left, e.Y + Top, e.Delta))
        End Sub
    End Class

    ''' <summary>The find panel: a text box with the null prompt and the Find and Clear buttons.</summary>
    Friend Class FindPanel
        Inherits Panel

        Private ReadOnly _grid As GridControl
        Private ReadOnly Box As New TextBox()
        Private ReadOnly _prompt As New Label()
        Private ReadOnly _findButton As New Button() With {.Text = "検索"}
        Private ReadOnly _clearButton As New Button() With {.Text = "クリア"}
        Private _showFind As Boolean = True
        Private _showClear As Boolean = True

        Public Sub New(grid As GridControl)
            _grid = grid
            Dock = DockStyle.Top
            Visible = False
            _prompt.AutoSize = False
            _prompt.TextAlign = ContentAlignment.MiddleLeft
            _prompt.ForeColor = SystemColors.GrayText
            _prompt.BackColor = SystemColors.Window
            _prompt.Cursor = Cursors.IBeam
            Box.Controls.Add(_prompt)
            Controls.AddRange(New Control() {Box, _findButton, _clearButton})
            AddHandler _prompt.MouseDown, Sub() Box.Focus()
            AddHandler Box.TextChanged, Sub() OnFindTextChanged()
            AddHandler Box.Resize, Sub() LayoutParts()
            AddHandler _findButton.Click, Sub() _grid.View?.ApplyFindText(Box.Text)
            AddHandler _clearButton.Click, Sub()
                                               Box.Text = String.Empty
                                               Box.Focus()
                                           End Sub
            LayoutParts()
        End Sub

        Friend Sub Apply(options As GridOptionsFind)
            ' ShowCloseButton is never read here, so the stub's find panel has no close button.
            ' The library's find panel shows one when that option is True.
            Visible = options.AlwaysVisible
            _prompt.Text = options.FindNullPrompt
            _showFind = options.ShowFindButton
            _showClear = options.ShowClearButton
            _findButton.Visible = _showFind
            _clearButton.Visible = _showClear
            LayoutParts()
        End Sub

        Private Sub OnFindTextChanged()
            _prompt.Visible = Box.TextLength = 0
            _grid.View?.ApplyFindText(Box.Text)
        End Sub

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            LayoutParts()
        End Sub

        Private Sub LayoutParts()
            ' Buttons get 8 px more than the text box: Mono draws no caption in a button too low
            ' for the fallback font of Japanese text.
            Dim h As Integer = Box.PreferredHeight
            If Height <> h + 14 Then Height = h + 14
            Dim right As Integer = ClientSize.Width - 6
            If _showClear Then
                right -= 76
                _clearButton.SetBounds(right + 4, 3, 72, h + 8)
            End If
            If _showFind Then
                right -= 76
                _findButton.SetBounds(right + 4, 3, 72, h + 8)
            End If
            Box.SetBounds(6, 7, Math.Max(40, right - 6), h)
            _prompt.SetBounds(1, 0, Math.Max(0, Box.ClientSize.Width - 2), Box.ClientSize.Height)
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Columns

    ''' <summary>A column: shows the FieldName property of each row, formatted by DisplayFormat.</summary>
    Public Class GridColumn
        Private _caption As String = String.Empty
        Private _fieldName As String = String.Empty
        Private _visibleIndex As Integer = -1
        Private _width As Integer = 75

        Friend View As GridView

        Public Property Name As String = String.Empty
        Public ReadOnly Property DisplayFormat As New FormatInfo()
        Public ReadOnly Property AppearanceCell As New AppearanceObject()

        Public Sub New()
            AddHandler AppearanceCell.Changed, Sub() Changed()
        End Sub

        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = If(value, String.Empty)
                Changed()
            End Set
        End Property

        ''' <summary>The name of the row object's property shown in this column.</summary>
        Public Property FieldName As String
            Get
                Return _fieldName
            End Get
            Set(value As String)
                _fieldName = If(value, String.Empty)
                Changed()
            End Set
        End Property

        ''' <summary>Turning a hidden column on places it after the visible ones.</summary>
        Public Property Visible As Boolean
            Get
                Return _visibleIndex >= 0
            End Get
            Set(value As Boolean)
                If value = Visible Then Return
                _visibleIndex = If(Not value, -1, If(View Is Nothing, 0, View.Columns.Where(Function(c) c.Visible).Count()))
                Changed()
            End Set
        End Property

        ''' <summary>The column's place among the shown columns; negative hides it.</summary>
        Public Property VisibleIndex As Integer
            Get
                Return _visibleIndex
            End Get
            Set(value As Integer)
                _visibleIndex = Math.Max(-1, value)
                Changed()
            End Set
        End Property

        Public Property Width As Integer
            Get
                Return _width
            End Get
            Set(value As Integer)
                _width = Math.Max(5, value)
                Changed()
            End Set
        End Property

        Private Sub Changed()
            View?.OnLayoutChanged()
        End Sub
    End Class

    Public Class GridColumnCollection
        Inherits ObjectModel.Collection(Of GridColumn)

        Private ReadOnly _view As GridView

        Friend Sub New(view As GridView)
            _view = view
        End Sub

        Public Sub AddRange(columns As GridColumn())
            For Each column As GridColumn In columns
                Add(column)
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As GridColumn)
            item.View = _view
            MyBase.InsertItem(index, item)
            _view.OnLayoutChanged()
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As GridColumn)
            Me(index).View = Nothing
            item.View = _view
            MyBase.SetItem(index, item)
            _view.OnLayoutChanged()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Me(index).View = Nothing
            MyBase.RemoveItem(index)
            _view.OnLayoutChanged()
        End Sub

        Protected Overrides Sub ClearItems()
            For Each column As GridColumn In Me
                column.View = Nothing
            Next
            MyBase.ClearItems()
            _view.OnLayoutChanged()
        End Sub
    End Class

End Namespace
