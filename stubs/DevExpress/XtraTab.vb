' Stand-in for DevExpress.XtraTab (the DevExpress UI suite is not served by any registry here).
' A tab control built on the Windows Forms TabControl; only what the project uses.
Namespace DevExpress.XtraTab

    Public Class TabPageChangedEventArgs
        Inherits EventArgs

        Public ReadOnly Property PrevPage As XtraTabPage
        Public ReadOnly Property Page As XtraTabPage

        Public Sub New(prevPage As XtraTabPage, page As XtraTabPage)
            Me.PrevPage = prevPage
            Me.Page = page
        End Sub
    End Class

    Public Delegate Sub TabPageChangedEventHandler(sender As Object, e As TabPageChangedEventArgs)

    ''' <summary>A page of an XtraTabControl; its Text is the caption of its tab.</summary>
    Public Class XtraTabPage
        Inherits TabPage

        Public ReadOnly Property ImageOptions As New Utils.ImageOptions()

        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(value As String)
                If value = MyBase.Text Then Return
                MyBase.Text = value
                ' The tab header is measured from the caption: ask the owner to lay its tabs out again.
                Dim owner As Control = Parent
                If owner IsNot Nothing Then
                    owner.PerformLayout()
                    owner.Invalidate()
                End If
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Tabs over pages. SelectedTabPage is remembered even before the page is added, and
    ''' SelectedPageChanged follows every change of the selection, by click or by code,
    ''' except while the designer initializes the control.
    ''' </summary>
    Public Class XtraTabControl
        Inherits TabControl
        Implements ISupportInitialize

        Private _selected As XtraTabPage
        Private _initializing As Boolean
        Private _syncing As Boolean

        Public Event SelectedPageChanged As TabPageChangedEventHandler

        ''' <summary>Tooltips of the tabs; the stand-in keeps the controller only.</summary>
        Public Property ToolTipController As Utils.ToolTipController

        Public Property SelectedTabPage As XtraTabPage
            Get
                If _selected IsNot Nothing AndAlso TabPages.Contains(_selected) Then Return _selected
                Return TryCast(SelectedTab, XtraTabPage)
            End Get
            Set(value As XtraTabPage)
                Dim previous As XtraTabPage = SelectedTabPage
                _selected = value
                ApplySelection()
                ' A page not added yet is only remembered; it is selected, silently, when added.
                If previous IsNot value AndAlso Not _initializing AndAlso (value Is Nothing OrElse TabPages.Contains(value)) Then
                    RaiseEvent SelectedPageChanged(Me, New TabPageChangedEventArgs(previous, value))
                End If
            End Set
        End Property

        Private Sub ApplySelection()
            If _selected Is Nothing OrElse Not TabPages.Contains(_selected) OrElse SelectedTab Is _selected Then Return
            _syncing = True
            Try
                SelectedTab = _selected
            Finally
                _syncing = False
            End Try
        End Sub

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            ' The designer may name the selected page before adding the pages.
            ApplySelection()
        End Sub

        Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            If _syncing Then Return
            Dim page As XtraTabPage = TryCast(SelectedTab, XtraTabPage)
            Dim previous As XtraTabPage = _selected
            ' A page added before the remembered one may take the selection on its own; keep the remembered one.
            If _initializing OrElse (previous IsNot Nothing AndAlso Not TabPages.Contains(previous)) Then
                ApplySelection()
                Return
            End If
            If page Is previous Then Return
            _selected = page
            RaiseEvent SelectedPageChanged(Me, New TabPageChangedEventArgs(previous, page))
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initializing = False
            If _selected Is Nothing OrElse Not TabPages.Contains(_selected) Then _selected = TryCast(SelectedTab, XtraTabPage)
            ApplySelection()
        End Sub
    End Class

End Namespace
