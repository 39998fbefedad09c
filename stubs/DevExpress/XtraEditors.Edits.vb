' Stand-in for DevExpress.XtraEditors editors (the DevExpress UI suite is not served by any registry here).
' TextEdit, MemoEdit, SpinEdit, CheckEdit and PictureEdit, each hosting a Windows Forms control;
' their Properties objects hold the editor settings. Only what the project uses.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls

Namespace DevExpress.XtraEditors

    ''' <summary>The Properties of an editor; the designers' BeginInit/EndInit have nothing to hold.</summary>
    Public MustInherit Class EditorProperties
        Implements ISupportInitialize

        ''' <summary>
        ''' Empty in this stub, so nothing is held between BeginInit and EndInit; in DevExpress, a
        ''' repository item's BeginInit and EndInit hold back property-change updates until EndInit.
        ''' </summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>Settings of a TextEdit. Appearance sets the text box's font and colours.</summary>
    Public Class TextEditProperties
        Inherits EditorProperties

        Friend ReadOnly Owner As TextEdit
        Private _nullValuePrompt As String = String.Empty
        Private _showForEmpty As Boolean

        Public ReadOnly Property Appearance As AppearanceObject
        ''' <summary>
        ''' This stub only stores these options and never draws a context image, unlike DevExpress,
        ''' where the TextEdit shows the image inside the edit box.
        ''' </summary>
        Public ReadOnly Property ContextImageOptions As New ImageOptions()

        Friend Sub New(owner As TextEdit)
            Me.Owner = owner
            Appearance = New AppearanceObject(owner)
        End Sub

        Public Property [ReadOnly] As Boolean
            Get
                Return Owner.Box.ReadOnly
            End Get
            Set(value As Boolean)
                Owner.Box.ReadOnly = value
            End Set
        End Property

        ''' <summary>Grey text shown while the editor is empty and not focused.</summary>
        Public Property NullValuePrompt As String
            Get
                Return _nullValuePrompt
            End Get
            Set(value As String)
                _nullValuePrompt = If(value, String.Empty)
                Owner.UpdatePrompt()
            End Set
        End Property

        ''' <summary>Shows the prompt for an empty text too, not only before any value was entered.</summary>
        Public Property NullValuePromptShowForEmptyValue As Boolean
            Get
                Return _showForEmpty
            End Get
            Set(value As Boolean)
                _showForEmpty = value
                Owner.UpdatePrompt()
            End Set
        End Property
    End Class

    Public Class MemoEditProperties
        Inherits TextEditProperties

        Friend Sub New(owner As TextEdit)
            MyBase.New(owner)
        End Sub

        Public Property ScrollBars As ScrollBars
            Get
                Return Owner.Box.ScrollBars
            End Get
            Set(value As ScrollBars)
                Owner.Box.ScrollBars = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A one-line text editor: a Windows Forms TextBox inside. Text, TextChanged, EditValueChanged
    ''' and KeyDown (SuppressKeyPress is honoured) come from the text box; the height follows the font.
    ''' </summary>
    Public Class TextEdit
        Inherits BaseControl

        Friend ReadOnly Box As New TextBox()
        Private ReadOnly _prompt As New Label()
        Private ReadOnly _properties As TextEditProperties
        Private ReadOnly _binder As AppearanceBinder
        Private _edited As Boolean

        Public Event EditValueChanged As EventHandler

        Public Sub New()
            _properties = CreateProperties()
            HostControl(Box)
            _prompt.ForeColor = SystemColors.GrayText
            _prompt.BackColor = SystemColors.Window
            _prompt.UseMnemonic = False
            _prompt.Visible = False
            Controls.Add(_prompt)
            _prompt.BringToFront()
            AddHandler _prompt.MouseDown, Sub(s, e) Box.Focus()
            AddHandler Box.TextChanged, AddressOf Box_TextChanged
            AddHandler Box.KeyDown, Sub(s, e) OnKeyDown(e)
            AddHandler Box.GotFocus, Sub(s, e) UpdatePrompt()
            AddHandler Box.LostFocus, Sub(s, e) UpdatePrompt()
            AddHandler Box.Resize, Sub(s, e) PlacePrompt()
            _binder = New AppearanceBinder(_properties.Appearance, Box)
            AddHandler _binder.Applied, Sub(s, e)
                                            _prompt.Font = Box.Font
                                            UpdateAutoHeight()
                                            PlacePrompt()
                                        End Sub
        End Sub

        Protected Overridable Function CreateProperties() As TextEditProperties
            Return New TextEditProperties(Me)
        End Function

        Public ReadOnly Property Properties As TextEditProperties
            Get
                Return _properties
            End Get
        End Property

        Protected Overrides ReadOnly Property AutoHeight As Boolean
            Get
                Return True
            End Get
        End Property

        Protected Overrides ReadOnly Property DefaultSize As Size
            Get
                Return New Size(100, 20)
            End Get
        End Property

        Public Overrides Property Text As String
            Get
                If Box Is Nothing Then Return MyBase.Text
                Return Box.Text
            End Get
            Set(value As String)
                If Box Is Nothing Then
                    MyBase.Text = value
                Else
                    Box.Text = value
                End If
            End Set
        End Property

        Private Sub Box_TextChanged(sender As Object, e As EventArgs)
            _edited = True
            OnTextChanged(e)
            RaiseEvent EditValueChanged(Me, EventArgs.Empty)
            UpdatePrompt()
        End Sub

        Friend Sub UpdatePrompt()
            If _properties Is Nothing Then Return
            _prompt.Text = _properties.NullValuePrompt
            _prompt.Visible = _prompt.Text.Length > 0 AndAlso Box.TextLength = 0 AndAlso Not Box.Focused AndAlso
                              (_properties.NullValuePromptShowForEmptyValue OrElse Not _edited)
            PlacePrompt()
        End Sub

        ''' <summary>Puts the prompt over the text area, inside the text box's border.</summary>
        Private Sub PlacePrompt()
            If Not _prompt.Visible Then Return
            Dim r As Rectangle = Box.Bounds
            Dim lineHeight As Integer = TextRenderer.MeasureText("Ag", Box.Font).Height
            Dim h As Integer = If(Box.Multiline, r.Height - 6, Math.Min(lineHeight, r.Height - 4))
            Dim y As Integer = If(Box.Multiline, r.Y + 3, r.Y + (r.Height - h) \ 2)
            _prompt.SetBounds(r.X + 3, y, Math.Max(0, r.Width - 6), Math.Max(0, h))
        End Sub
    End Class

    ''' <summary>A multi-line TextEdit; Enter starts a new line.</summary>
    Public Class MemoEdit
        Inherits TextEdit

        Public Sub New()
            Box.Multiline = True
            Box.AcceptsReturn = True
            Box.WordWrap = True
        End Sub

        Protected Overrides Function CreateProperties() As TextEditProperties
            Return New MemoEditProperties(Me)
        End Function

        Public Shadows ReadOnly Property Properties As MemoEditProperties
            Get
                Return DirectCast(MyBase.Properties, MemoEditProperties)
            End Get
        End Property

        Protected Overrides ReadOnly Property AutoHeight As Boolean
            Get
                Return False
            End Get
        End Property

        Protected Overrides ReadOnly Property DefaultSize As Size
            Get
                Return New Size(100, 96)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Settings of a SpinEdit. MinValue and MaxValue bound the value (both 0: no bounds); a value
    ''' that is not IsFloatValue, or an EditMask of "d", is a whole number.
    ''' </summary>
    Public Class SpinEditProperties
        Inherits EditorProperties

        Private ReadOnly _owner As SpinEdit
        Private _minValue, _maxValue As Decimal
        Private _isFloatValue As Boolean = True
        Private _editMask As String = String.Empty

        ''' <summary>
        ''' The collection is only stored here; the hosted NumericUpDown draws its own up and down
        ''' arrows whatever the collection holds, unlike DevExpress, where the editor's buttons come
        ''' from this collection.
        ''' </summary>
        Public ReadOnly Property Buttons As New EditorButtonCollection()

        Friend Sub New(owner As SpinEdit)
            _owner = owner
        End Sub

        Public Property MinValue As Decimal
            Get
                Return _minValue
            End Get
            Set(value As Decimal)
                _minValue = value
                _owner.ApplySettings()
            End Set
        End Property

        Public Property MaxValue As Decimal
            Get
                Return _maxValue
            End Get
            Set(value As Decimal)
                _maxValue = value
                _owner.ApplySettings()
            End Set
        End Property

        Public Property Increment As Decimal
            Get
                Return _owner.Spin.Increment
            End Get
            Set(value As Decimal)
                _owner.Spin.Increment = value
            End Set
        End Property

        Public Property IsFloatValue As Boolean
            Get
                Return _isFloatValue
            End Get
            Set(value As Boolean)
                _isFloatValue = value
                _owner.ApplySettings()
            End Set
        End Property

        Public Property EditMask As String
            Get
                Return _editMask
            End Get
            Set(value As String)
                _editMask = If(value, String.Empty)
                _owner.ApplySettings()
            End Set
        End Property

        Friend ReadOnly Property WholeNumbers As Boolean
            Get
                Return Not _isFloatValue OrElse String.Equals(_editMask, "d", StringComparison.OrdinalIgnoreCase)
            End Get
        End Property

        Friend ReadOnly Property HasBounds As Boolean
            Get
                Return _minValue <> 0D OrElse _maxValue <> 0D
            End Get
        End Property
    End Class

    ''' <summary>A numeric editor with spin buttons: a Windows Forms NumericUpDown inside.</summary>
    Public Class SpinEdit
        Inherits BaseControl

        Friend ReadOnly Spin As New NumericUpDown()

        Public ReadOnly Property Properties As SpinEditProperties

        Public Sub New()
            Properties = New SpinEditProperties(Me)
            HostControl(Spin)
            ApplySettings()
        End Sub

        Protected Overrides ReadOnly Property AutoHeight As Boolean
            Get
                Return True
            End Get
        End Property

        Protected Overrides ReadOnly Property DefaultSize As Size
            Get
                Return New Size(100, 20)
            End Get
        End Property

        ''' <summary>The value, kept within MinValue and MaxValue; a number typed into the box counts.</summary>
        Public Property Value As Decimal
            Get
                Dim typed As Decimal
                If Decimal.TryParse(Spin.Text, typed) AndAlso typed <> Spin.Value Then Me.Value = typed
                Return Spin.Value
            End Get
            Set(value As Decimal)
                If Properties.WholeNumbers Then value = Math.Round(value)
                Spin.Value = Math.Max(Spin.Minimum, Math.Min(Spin.Maximum, value))
            End Set
        End Property

        Public Property EditValue As Object
            Get
                Return Value
            End Get
            Set(value As Object)
                If value Is Nothing OrElse Convert.IsDBNull(value) Then
                    Me.Value = If(Properties.HasBounds, Properties.MinValue, 0D)
                Else
                    Me.Value = Convert.ToDecimal(value)
                End If
            End Set
        End Property

        Friend Sub ApplySettings()
            If Properties Is Nothing Then Return
            ' Any editor that is not limited to whole numbers gets a fixed two decimal places,
            ' whatever EditMask says; DevExpress instead formats the value by its mask and display
            ' settings.
            Spin.DecimalPlaces = If(Properties.WholeNumbers, 0, 2)
            If Properties.HasBounds Then
                Spin.Minimum = Properties.MinValue
                Spin.Maximum = Math.Max(Properties.MinValue, Properties.MaxValue)
            Else
                Spin.Minimum = Decimal.MinValue
                Spin.Maximum = Decimal.MaxValue
            End If
            If Properties.WholeNumbers Then Value = Spin.Value
        End Sub
    End Class

    Public Class CheckEditProperties
        Inherits EditorProperties

        Private ReadOnly _owner As CheckEdit

        Friend Sub New(owner As CheckEdit)
            _owner = owner
        End Sub

        ''' <summary>The text shown beside the check box.</summary>
        Public Property Caption As String
            Get
                Return _owner.Box.Text
            End Get
            Set(value As String)
                _owner.Box.Text = value
            End Set
        End Property
    End Class

    ''' <summary>A check box with a caption: a Windows Forms CheckBox inside. EditValue is the Boolean.</summary>
    Public Class CheckEdit
        Inherits BaseControl

        Friend ReadOnly Box As New CheckBox()

        Public ReadOnly Property Properties As CheckEditProperties

        Public Sub New()
            Properties = New CheckEditProperties(Me)
            Box.UseMnemonic = False
            HostControl(Box)
        End Sub

        Protected Overrides ReadOnly Property DefaultSize As Size
            Get
                Return New Size(75, 19)
            End Get
        End Property

        Public Property Checked As Boolean
            Get
                Return Box.Checked
            End Get
            Set(value As Boolean)
                Box.Checked = value
            End Set
        End Property

        Public Property EditValue As Object
            Get
                Return Box.Checked
            End Get
            Set(value As Object)
                Box.Checked = value IsNot Nothing AndAlso Not Convert.IsDBNull(value) AndAlso Convert.ToBoolean(value)
            End Set
        End Property
    End Class

    ''' <summary>Settings of a PictureEdit. Appearance gives its background; BorderStyle its frame.</summary>
    Public Class PictureEditProperties
        Inherits EditorProperties

        Private ReadOnly _owner As PictureEdit
        Private _allowFocused As Boolean = True
        Private _borderStyle As BorderStyles = BorderStyles.Default

        Public ReadOnly Property Appearance As AppearanceObject
        ''' <summary>
        ''' ReadOnly, ShowMenu and SizeMode are only stored in this stub and change nothing. In
        ''' DevExpress they block editing, show the context menu and set how the image is scaled.
        ''' </summary>
        Public Property [ReadOnly] As Boolean
        Public Property ShowMenu As Boolean = True
        Public Property SizeMode As PictureSizeMode = PictureSizeMode.Clip

        Friend Sub New(owner As PictureEdit)
            _owner = owner
            Appearance = New AppearanceObject(owner)
        End Sub

        Public Property AllowFocused As Boolean
            Get
                Return _allowFocused
            End Get
            Set(value As Boolean)
                _allowFocused = value
                _owner.SetFocusable(value)
            End Set
        End Property

        Public Property BorderStyle As BorderStyles
            Get
                Return _borderStyle
            End Get
            Set(value As BorderStyles)
                _borderStyle = value
                _owner.Invalidate()
            End Set
        End Property
    End Class

    ''' <summary>An image box. The stand-in holds the SvgImage and draws only background and frame.</summary>
    Public Class PictureEdit
        Inherits BaseControl

        Private ReadOnly _binder As AppearanceBinder
        Private _svgImage As Svg.SvgImage

        Public ReadOnly Property Properties As PictureEditProperties

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            Properties = New PictureEditProperties(Me)
            _binder = New AppearanceBinder(Properties.Appearance, Me)
        End Sub

        Protected Overrides ReadOnly Property DefaultSize As Size
            Get
                Return New Size(100, 96)
            End Get
        End Property

        Public Property SvgImage As Svg.SvgImage
            Get
                Return _svgImage
            End Get
            Set(value As Svg.SvgImage)
                _svgImage = value
                Invalidate()
            End Set
        End Property

        Friend Sub SetFocusable(value As Boolean)
            SetStyle(ControlStyles.Selectable, value)
        End Sub

        ''' <summary>
        ''' Only the background and frame are drawn, so the SvgImage never shows in this stub,
        ''' unlike DevExpress, where the PictureEdit renders its image.
        ''' </summary>
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            ' Every style except NoBorder gives the same one-pixel solid frame here; DevExpress
            ' draws a different frame for each BorderStyles value.
            If Properties.BorderStyle <> BorderStyles.NoBorder Then
                ControlPaint.DrawBorder(e.Graphics, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid)
            End If
        End Sub
    End Class

End Namespace
