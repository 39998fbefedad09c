' Stand-in for DevExpress.XtraBars (the DevExpress UI suite is not served by any registry here).
' A BarManager turns its bars, items and links into Windows Forms menus and strips inside its
' BarDockControls; a PopupMenu is a ContextMenuStrip. Only what the project uses.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraBars

    Public Enum BarDockStyle
        None = 0
        Left = 1
        Top = 2
        Right = 3
        Bottom = 4
        Standalone = 5
    End Enum

    <Flags>
    Public Enum BarCanDockStyle
        None = 0
        Floating = 1
        Left = 2
        Top = 4
        Right = 8
        Bottom = 16
        Standalone = 32
        All = 63
    End Enum

    Public Enum BarItemLinkAlignment
        [Default] = 0
        Left = 1
        Right = 2
    End Enum

    Public Enum BarItemPaintStyle
        Standard = 0
        Caption = 1
        CaptionInMenu = 2
        CaptionGlyph = 3
    End Enum

    Public Enum BarStaticItemSize
        None = 0
        Content = 1
        Spring = 2
    End Enum

    ''' <summary>The key combination that clicks an item.</summary>
    Public Class BarShortcut
        Public ReadOnly Property Key As Keys

        Public Sub New(key As Keys)
            Me.Key = key
        End Sub
    End Class

    Public Delegate Sub ItemClickEventHandler(sender As Object, e As ItemClickEventArgs)

    Public Class ItemClickEventArgs
        Inherits EventArgs

        Public ReadOnly Property Item As BarItem
        Public ReadOnly Property Link As BarItemLink

        Public Sub New(item As BarItem, link As BarItemLink)
            Me.Item = item
            Me.Link = link
        End Sub
    End Class

    Public Delegate Sub HighlightedLinkChangedEventHandler(sender As Object, e As HighlightedLinkChangedEventArgs)

    Public Class HighlightedLinkChangedEventArgs
        Inherits EventArgs

        ''' <summary>The link under the pointer, or Nothing when the pointer is on no item.</summary>
        Public ReadOnly Property Link As BarItemLink
        Public ReadOnly Property PrevLink As BarItemLink

        Public Sub New(link As BarItemLink, prevLink As BarItemLink)
            Me.Link = link
            Me.PrevLink = prevLink
        End Sub
    End Class

    ''' <summary>Where a link is shown; it decides which kind of ToolStripItem stands for it.</summary>
    Friend Enum LinkPlace
        MainMenu
        Toolbar
        StatusBar
        Menu
    End Enum

    ''' <summary>One place where an item is shown: a ToolStripItem in a strip or a menu.</summary>
    Public Class BarItemLink
        Public ReadOnly Property Item As BarItem
        Public ReadOnly Property BeginGroup As Boolean
        Friend ReadOnly ToolStripItem As ToolStripItem
        Friend ReadOnly Manager As BarManager

        Friend Sub New(item As BarItem, manager As BarManager, toolStripItem As ToolStripItem, beginGroup As Boolean)
            Me.Item = item
            Me.Manager = manager
            Me.ToolStripItem = toolStripItem
            Me.BeginGroup = beginGroup
        End Sub
    End Class

    ''' <summary>An item placed in a bar or a menu; BeginGroup puts a separator before it.</summary>
    Public Class LinkPersistInfo
        Public ReadOnly Property Item As BarItem
        Public ReadOnly Property BeginGroup As Boolean

        Public Sub New(item As BarItem, Optional beginGroup As Boolean = False)
            Me.Item = item
            Me.BeginGroup = beginGroup
        End Sub
    End Class

    ''' <summary>The links of a bar, sub menu or popup menu, in order.</summary>
    Public Class LinksInfo
        Inherits List(Of LinkPersistInfo)

        ''' <summary>Makes a ToolStripItem for every link, with a separator where a group begins.</summary>
        Friend Sub AddTo(target As ToolStripItemCollection, manager As BarManager, place As LinkPlace)
            For Each info As LinkPersistInfo In Me
                If info.Item Is Nothing Then Continue For
                Dim link As BarItemLink = info.Item.CreateLink(manager, place, info.BeginGroup)
                If info.BeginGroup AndAlso target.Count > 0 Then
                    target.Add(New ToolStripSeparator() With {.Alignment = link.ToolStripItem.Alignment})
                End If
                target.Add(link.ToolStripItem)
            Next
        End Sub
    End Class

    ''' <summary>Font and colours of an item, normally and under the pointer.</summary>
    Public Class BarItemAppearances
        Public ReadOnly Property Normal As New AppearanceObject()
        Public ReadOnly Property Hovered As New AppearanceObject()
    End Class

    ''' <summary>
    ''' A command that can stand in several places at once (menus, toolbar, status bar, popup menu).
    ''' Each place is a link with its own ToolStripItem; Caption, Enabled and the tooltip change
    ''' them all, and clicking any of them raises ItemClick.
    ''' </summary>
    Public MustInherit Class BarItem
        Inherits Component

        Private _caption As String = String.Empty
        Private _enabled As Boolean = True
        Private _hint As String = String.Empty
        Private _superTip As SuperToolTip
        Friend ReadOnly Links As New List(Of BarItemLink)()

        Public Event ItemClick As ItemClickEventHandler

        Public Property Id As Integer
        Public Property Name As String = String.Empty
        Public Property Alignment As BarItemLinkAlignment
        Public Property PaintStyle As BarItemPaintStyle
        Public ReadOnly Property ImageOptions As New ImageOptions()
        Public ReadOnly Property ItemAppearance As New BarItemAppearances()

        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = If(value, String.Empty)
                UpdateLinks()
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value
                UpdateLinks()
            End Set
        End Property

        ''' <summary>A plain tooltip, used when there is no SuperTip.</summary>
        Public Property Hint As String
            Get
                Return _hint
            End Get
            Set(value As String)
                _hint = If(value, String.Empty)
                UpdateLinks()
            End Set
        End Property

        Public Property SuperTip As SuperToolTip
            Get
                Return _superTip
            End Get
            Set(value As SuperToolTip)
                _superTip = value
                UpdateLinks()
            End Set
        End Property

        Friend ReadOnly Property ToolTipText As String
            Get
                Dim text As String = If(_superTip IsNot Nothing, _superTip.ToString(), String.Empty)
                Return If(String.IsNullOrEmpty(text), _hint, text)
            End Get
        End Property

        ''' <summary>The ToolStripItem that shows this item in the given place.</summary>
        Friend MustOverride Function CreateToolStripItem(manager As BarManager, place As LinkPlace) As ToolStripItem

        Friend Function CreateLink(manager As BarManager, place As LinkPlace, beginGroup As Boolean) As BarItemLink
            Dim tsi As ToolStripItem = CreateToolStripItem(manager, place)
            Dim link As New BarItemLink(Me, manager, tsi, beginGroup)
            If Alignment = BarItemLinkAlignment.Right AndAlso place <> LinkPlace.Menu Then tsi.Alignment = ToolStripItemAlignment.Right
            ' A sub menu's click only opens its drop-down.
            If Not TypeOf Me Is BarSubItem Then AddHandler tsi.Click, Sub(sender, e) OnItemClick(link)
            AddHandler tsi.MouseEnter,
                Sub(sender, e)
                    ApplyAppearance(tsi, True)
                    If manager IsNot Nothing Then manager.SetHighlightedLink(link)
                End Sub
            AddHandler tsi.MouseLeave,
                Sub(sender, e)
                    ApplyAppearance(tsi, False)
                    If manager IsNot Nothing AndAlso manager.HighlightedLink Is link Then manager.SetHighlightedLink(Nothing)
                End Sub
            Links.Add(link)
            UpdateLink(link)
            ApplyAppearance(tsi, False)
            Return link
        End Function

        Private Sub ApplyAppearance(tsi As ToolStripItem, hovered As Boolean)
            Dim normal As AppearanceObject = ItemAppearance.Normal
            Dim hover As AppearanceObject = ItemAppearance.Hovered
            If Not (normal.Options.UseFont OrElse normal.Options.UseForeColor OrElse hover.Options.UseFont OrElse hover.Options.UseForeColor) Then Return
            Dim look As AppearanceObject = If(hovered AndAlso (hover.Options.UseFont OrElse hover.Options.UseForeColor), hover, normal)
            tsi.Font = If(look.HasFont, look.Font, Nothing)
            tsi.ForeColor = If(look.Options.UseForeColor, look.ForeColor, Color.Empty)
        End Sub

        Protected Sub UpdateLinks()
            For Each link As BarItemLink In Links
                UpdateLink(link)
            Next
        End Sub

        ''' <summary>Copies the item's state onto one of its ToolStripItems.</summary>
        Friend Overridable Sub UpdateLink(link As BarItemLink)
            Dim tsi As ToolStripItem = link.ToolStripItem
            tsi.Text = _caption
            tsi.Enabled = _enabled
            tsi.ToolTipText = ToolTipText
        End Sub

        Friend Sub OnItemClick(link As BarItemLink)
            If Not _enabled Then Return
            RaiseEvent ItemClick(Me, New ItemClickEventArgs(Me, link))
        End Sub
    End Class

    ''' <summary>A command button: a menu item in menus, a button on bars.</summary>
    Public Class BarButtonItem
        Inherits BarItem

        Private _shortcut As BarShortcut

        ''' <summary>The keys that click the item anywhere in the manager's form.</summary>
        Public Property ItemShortcut As BarShortcut
            Get
                Return _shortcut
            End Get
            Set(value As BarShortcut)
                _shortcut = value
                UpdateLinks()
            End Set
        End Property

        Friend Overrides Function CreateToolStripItem(manager As BarManager, place As LinkPlace) As ToolStripItem
            If place = LinkPlace.Menu OrElse place = LinkPlace.MainMenu Then Return New ToolStripMenuItem()
            Return New ToolStripButton() With {.DisplayStyle = ToolStripItemDisplayStyle.Text, .AutoToolTip = False}
        End Function

        Friend Overrides Sub UpdateLink(link As BarItemLink)
            MyBase.UpdateLink(link)
            ' The menu shows the keys; the manager's form handles them (see BarManager.ProcessShortcut).
            Dim menuItem As ToolStripMenuItem = TryCast(link.ToolStripItem, ToolStripMenuItem)
            If menuItem IsNot Nothing Then
                menuItem.ShortcutKeyDisplayString = If(_shortcut IsNot Nothing, New KeysConverter().ConvertToString(_shortcut.Key), Nothing)
            End If
        End Sub
    End Class

    ''' <summary>A sub menu: a menu item with a drop-down in menus, a drop-down button on bars.</summary>
    Public Class BarSubItem
        Inherits BarItem

        Public ReadOnly Property LinksPersistInfo As New LinksInfo()

        Friend Overrides Function CreateToolStripItem(manager As BarManager, place As LinkPlace) As ToolStripItem
            Dim result As ToolStripDropDownItem
            If place = LinkPlace.Menu OrElse place = LinkPlace.MainMenu Then
                result = New ToolStripMenuItem()
            Else
                result = New ToolStripDropDownButton() With {.DisplayStyle = ToolStripItemDisplayStyle.Text, .AutoToolTip = False}
            End If
            LinksPersistInfo.AddTo(result.DropDownItems, manager, LinkPlace.Menu)
            result.DropDown.ShowItemToolTips = True
            Return result
        End Function
    End Class

    ''' <summary>Text on a bar; on a status bar AutoSize = Spring makes it fill the free width.</summary>
    Public Class BarStaticItem
        Inherits BarItem

        Public Property AutoSize As BarStaticItemSize = BarStaticItemSize.Content
        ''' <summary>A DevExpress.XtraEditors.Controls.BorderStyles value; the stand-in draws no border.</summary>
        Public Property Border As Object
        Public Property TextAlignment As StringAlignment = StringAlignment.Near

        Friend Overrides Function CreateToolStripItem(manager As BarManager, place As LinkPlace) As ToolStripItem
            Dim align As ContentAlignment = If(TextAlignment = StringAlignment.Center, ContentAlignment.MiddleCenter,
                                               If(TextAlignment = StringAlignment.Far, ContentAlignment.MiddleRight, ContentAlignment.MiddleLeft))
            Dim label As New ToolStripStatusLabel() With {.TextAlign = align}
            label.Spring = AutoSize = BarStaticItemSize.Spring
            Return label
        End Function
    End Class

    ''' <summary>An editor on a bar; a RepositoryItemProgressBar shows EditValue (0 to 100) as progress.</summary>
    Public Class BarEditItem
        Inherits BarItem

        Private _edit As RepositoryItem
        Private _editValue As Object
        Private _editWidth As Integer = 100
        Private _editHeight As Integer = -1

        Public Property Edit As RepositoryItem
            Get
                Return _edit
            End Get
            Set(value As RepositoryItem)
                If _edit IsNot Nothing Then RemoveHandler _edit.PropertiesChanged, AddressOf OnEditChanged
                _edit = value
                If _edit IsNot Nothing Then AddHandler _edit.PropertiesChanged, AddressOf OnEditChanged
                UpdateLinks()
            End Set
        End Property

        Public Property EditValue As Object
            Get
                Return _editValue
            End Get
            Set(value As Object)
                _editValue = value
                UpdateLinks()
            End Set
        End Property

        Public Property EditWidth As Integer
            Get
                Return _editWidth
            End Get
            Set(value As Integer)
                _editWidth = value
                UpdateLinks()
            End Set
        End Property

        ''' <summary>The editor's height; -1 lets the bar choose.</summary>
        Public Property EditHeight As Integer
            Get
                Return _editHeight
            End Get
            Set(value As Integer)
                _editHeight = value
                UpdateLinks()
            End Set
        End Property

        Private Sub OnEditChanged(sender As Object, e As EventArgs)
            UpdateLinks()
        End Sub

        Friend Overrides Function CreateToolStripItem(manager As BarManager, place As LinkPlace) As ToolStripItem
            Return New ToolStripControlHost(New BarProgressView(Me)) With {.AutoSize = False}
        End Function

        Friend Overrides Sub UpdateLink(link As BarItemLink)
            Dim host As ToolStripItem = link.ToolStripItem
            host.Enabled = Enabled
            host.ToolTipText = ToolTipText
            Dim size As New Size(Math.Max(1, _editWidth), If(_editHeight > 0, _editHeight, 16))
            If host.Size <> size Then host.Size = size
            DirectCast(host, ToolStripControlHost).Control.Invalidate()
        End Sub
    End Class

    ''' <summary>Paints a BarEditItem: its progress bar with the title text, or its value as text.</summary>
    Friend Class BarProgressView
        Inherits Control

        Private ReadOnly _item As BarEditItem

        Public Sub New(item As BarEditItem)
            _item = item
            TabStop = False
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim bounds As Rectangle = ClientRectangle
            If _item.EditHeight > 0 AndAlso _item.EditHeight < bounds.Height Then
                bounds = New Rectangle(0, (bounds.Height - _item.EditHeight) \ 2, bounds.Width, _item.EditHeight)
            End If
            If bounds.Width < 2 OrElse bounds.Height < 2 Then Return
            Dim progress As RepositoryItemProgressBar = TryCast(_item.Edit, RepositoryItemProgressBar)
            Dim text As String
            e.Graphics.FillRectangle(SystemBrushes.Window, bounds)
            If progress IsNot Nothing Then
                Dim filled As Integer = (bounds.Width - 2) * RepositoryItemProgressBar.ToPosition(_item.EditValue) \ 100
                If filled > 0 Then e.Graphics.FillRectangle(SystemBrushes.Highlight, 1, bounds.Y + 1, filled, bounds.Height - 2)
                text = progress.GetDisplayText(_item.EditValue)
            Else
                text = Convert.ToString(_item.EditValue)
            End If
            e.Graphics.DrawRectangle(SystemPens.ControlDark, 0, bounds.Y, bounds.Width - 1, bounds.Height - 1)
            If text.Length > 0 Then
                TextRenderer.DrawText(e.Graphics, text, Font, bounds, If(Enabled, SystemColors.ControlText, SystemColors.GrayText),
                                      TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine)
            End If
        End Sub
    End Class

    Public Class BarOptions
        Public Property AllowQuickCustomization As Boolean = True
        Public Property DisableClose As Boolean
        Public Property DisableCustomization As Boolean
        Public Property DrawDragBorder As Boolean = True
        Public Property MultiLine As Boolean
        Public Property UseWholeRow As Boolean
    End Class

    ''' <summary>A bar: the manager's MainMenu becomes a MenuStrip, its StatusBar a StatusStrip, any other bar a ToolStrip.</summary>
    Public Class Bar
        Public Property BarName As String = String.Empty
        Public Property Text As String = String.Empty
        Public Property DockStyle As BarDockStyle = BarDockStyle.Top
        Public Property CanDockStyle As BarCanDockStyle = BarCanDockStyle.All
        Public Property DockRow As Integer
        Public Property DockCol As Integer
        Public ReadOnly Property OptionsBar As New BarOptions()
        Public ReadOnly Property LinksPersistInfo As New LinksInfo()

        Friend Function CreateStrip(manager As BarManager) As ToolStrip
            Dim strip As ToolStrip
            Dim place As LinkPlace
            If Me Is manager.MainMenu Then
                strip = New MenuStrip()
                place = LinkPlace.MainMenu
            ElseIf Me Is manager.StatusBar Then
                ' A fixed height: Mono's StatusStrip stretches its items and then grows to fit them.
                strip = New StatusStrip() With {.SizingGrip = False, .AutoSize = False}
                strip.Height = strip.Font.Height + 12
                place = LinkPlace.StatusBar
            Else
                strip = New ToolStrip() With {.GripStyle = If(OptionsBar.DrawDragBorder, ToolStripGripStyle.Visible, ToolStripGripStyle.Hidden)}
                place = LinkPlace.Toolbar
            End If
            strip.Name = BarName
            strip.Text = Text
            strip.ShowItemToolTips = True
            strip.TabStop = False
            LinksPersistInfo.AddTo(strip.Items, manager, place)
            ' A ToolStrip puts its first right-aligned item at the right edge; a bar keeps their order.
            Dim rightItems = strip.Items.Cast(Of ToolStripItem)().Where(Function(i) i.Alignment = ToolStripItemAlignment.Right).Reverse().ToList()
            For Each item As ToolStripItem In rightItems
                strip.Items.Remove(item)
                strip.Items.Add(item)
            Next
            Return strip
        End Function
    End Class

    ''' <summary>
    ''' Holds the bars and items of a form and puts them in its BarDockControls once initialized
    ''' (EndInit). Handles the item shortcuts for the form, and reports the link under the pointer.
    ''' </summary>
    Public Class BarManager
        Inherits Component
        Implements ISupportInitialize, IMessageFilter

        Private _highlighted As BarItemLink
        Private _built As Boolean
        Private _filtering As Boolean

        Public Event HighlightedLinkChanged As HighlightedLinkChangedEventHandler

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            Me.New()
            container.Add(Me)
        End Sub

        Public Property AllowCustomization As Boolean = True
        Public Property AllowMoveBarOnToolbar As Boolean = True
        Public Property AllowQuickCustomization As Boolean = True
        Public Property AllowShowToolbarsPopup As Boolean = True
        Public Property MaxItemId As Integer
        Public Property MainMenu As Bar
        Public Property StatusBar As Bar
        Public Property ToolTipController As ToolTipController
        Public ReadOnly Property Bars As New List(Of Bar)()
        Public ReadOnly Property Items As New List(Of BarItem)()
        Public ReadOnly Property DockControls As New List(Of BarDockControl)()
        Public ReadOnly Property RepositoryItems As New List(Of RepositoryItem)()

        ''' <summary>The form whose keys go to the item shortcuts.</summary>
        Public Property Form As Control

        Friend ReadOnly Property HighlightedLink As BarItemLink
            Get
                Return _highlighted
            End Get
        End Property

        Friend Sub SetHighlightedLink(link As BarItemLink)
            If link Is _highlighted Then Return
            Dim previous As BarItemLink = _highlighted
            _highlighted = link
            RaiseEvent HighlightedLinkChanged(Me, New HighlightedLinkChangedEventArgs(link, previous))
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            Build()
        End Sub

        ''' <summary>Puts a strip for every bar in the dock control on the bar's side, row 0 nearest the form's edge.</summary>
        Private Sub Build()
            If _built Then Return
            _built = True
            For Each dockControl As BarDockControl In DockControls
                dockControl.Manager = Me
                Dim side As BarDockStyle = dockControl.BarSide
                ' Controls added later dock first (nearer the edge), so the rows are added from the last.
                Dim bars = Me.Bars.Where(Function(b) b.DockStyle = side).OrderByDescending(Function(b) b.DockRow).ThenByDescending(Function(b) b.DockCol).ToList()
                If bars.Count = 0 Then Continue For
                dockControl.SuspendLayout()
                For Each bar As Bar In bars
                    Dim strip As ToolStrip = bar.CreateStrip(Me)
                    strip.Dock = dockControl.Dock
                    If side = BarDockStyle.Left OrElse side = BarDockStyle.Right Then strip.LayoutStyle = ToolStripLayoutStyle.VerticalStackWithOverflow
                    dockControl.Controls.Add(strip)
                Next
                dockControl.ResumeLayout(True)
                dockControl.FitToStrips()
            Next
            If Items.OfType(Of BarButtonItem)().Any(Function(i) i.ItemShortcut IsNot Nothing) Then
                Application.AddMessageFilter(Me)
                _filtering = True
            End If
        End Sub

        ''' <summary>Clicks the enabled item whose shortcut was pressed while the manager's form is active.</summary>
        Private Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
            Const WM_KEYDOWN As Integer = &H100, WM_SYSKEYDOWN As Integer = &H104
            If m.Msg <> WM_KEYDOWN AndAlso m.Msg <> WM_SYSKEYDOWN Then Return False
            Dim host As Form = TryCast(Form, Form)
            If host Is Nothing OrElse Not host.ContainsFocus Then Return False
            Dim keys As Keys = CType(CInt(m.WParam.ToInt64()) And &HFFFF, Keys) Or Control.ModifierKeys
            Return ProcessShortcut(keys)
        End Function

        Friend Function ProcessShortcut(keys As Keys) As Boolean
            For Each item As BarButtonItem In Items.OfType(Of BarButtonItem)()
                If item.ItemShortcut IsNot Nothing AndAlso item.ItemShortcut.Key = keys AndAlso item.Enabled Then
                    item.OnItemClick(Nothing)
                    Return True
                End If
            Next
            Return False
        End Function

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing AndAlso _filtering Then
                Application.RemoveMessageFilter(Me)
                _filtering = False
            End If
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>The area on one side of the form that holds the manager's bars; it fits its height (or width) to them.</summary>
    Public Class BarDockControl
        Inherits Control

        Public Sub New()
            TabStop = False
        End Sub

        Public Property Manager As BarManager

        Friend ReadOnly Property BarSide As BarDockStyle
            Get
                Select Case Dock
                    Case DockStyle.Top : Return BarDockStyle.Top
                    Case DockStyle.Bottom : Return BarDockStyle.Bottom
                    Case DockStyle.Left : Return BarDockStyle.Left
                    Case DockStyle.Right : Return BarDockStyle.Right
                    Case Else : Return BarDockStyle.None
                End Select
            End Get
        End Property

        Friend Sub FitToStrips()
            If Controls.Count = 0 Then Return
            Dim total As Integer = 0
            For Each child As Control In Controls
                total += If(Dock = DockStyle.Left OrElse Dock = DockStyle.Right, child.Width, child.Height)
            Next
            If Dock = DockStyle.Left OrElse Dock = DockStyle.Right Then Width = total Else Height = total
        End Sub

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            e.Control.Cursor = Cursor
            AddHandler e.Control.SizeChanged, AddressOf OnStripSizeChanged
            AddHandler e.Control.MouseLeave, AddressOf OnStripMouseLeave
        End Sub

        Private Sub OnStripSizeChanged(sender As Object, e As EventArgs)
            FitToStrips()
        End Sub

        ''' <summary>The strips fill this control, so leaving one of them is leaving the dock area.</summary>
        Private Sub OnStripMouseLeave(sender As Object, e As EventArgs)
            If Not ClientRectangle.Contains(PointToClient(MousePosition)) Then OnMouseLeave(e)
        End Sub

        ''' <summary>The strips cover this control, so they take its cursor.</summary>
        Protected Overrides Sub OnCursorChanged(e As EventArgs)
            MyBase.OnCursorChanged(e)
            For Each child As Control In Controls
                child.Cursor = Cursor
            Next
        End Sub
    End Class

    ''' <summary>A context menu of bar items; BeforePopup may cancel it, CloseUp follows its closing.</summary>
    Public Class PopupMenu
        Inherits Component
        Implements ISupportInitialize

        Private _menu As ContextMenuStrip

        Public Event BeforePopup As CancelEventHandler
        Public Event CloseUp As EventHandler

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            Me.New()
            container.Add(Me)
        End Sub

        Public Property Name As String = String.Empty
        Public Property Manager As BarManager
        Public ReadOnly Property LinksPersistInfo As New LinksInfo()

        Public Sub ShowPopup(screenPoint As Point)
            Dim e As New CancelEventArgs()
            RaiseEvent BeforePopup(Me, e)
            If e.Cancel Then Return
            If _menu Is Nothing Then
                _menu = New ContextMenuStrip() With {.ShowItemToolTips = True}
                LinksPersistInfo.AddTo(_menu.Items, Manager, LinkPlace.Menu)
                AddHandler _menu.Closed, AddressOf OnMenuClosed
            End If
            _menu.Show(screenPoint)
        End Sub

        ''' <summary>CloseUp is raised after the click of the chosen item has been handled.</summary>
        Private Sub OnMenuClosed(sender As Object, e As ToolStripDropDownClosedEventArgs)
            If _menu.IsHandleCreated Then
                _menu.BeginInvoke(New MethodInvoker(Sub() RaiseEvent CloseUp(Me, EventArgs.Empty)))
            Else
                RaiseEvent CloseUp(Me, EventArgs.Empty)
            End If
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing AndAlso _menu IsNot Nothing Then _menu.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
