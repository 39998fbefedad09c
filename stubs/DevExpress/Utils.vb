' Stand-in for DevExpress.Utils (the DevExpress UI suite is not served by any registry here).
' Appearance objects, tooltips and enums built on System.Windows.Forms; only what the project uses.
Namespace DevExpress.Utils

    Public Enum DefaultBoolean
        [True] = 0
        [False] = 1
        [Default] = 2
    End Enum

    Public Enum HorzAlignment
        [Default] = 0
        Near = 1
        Center = 2
        Far = 3
    End Enum

    Public Enum VertAlignment
        [Default] = 0
        Top = 1
        Center = 2
        Bottom = 3
    End Enum

    Public Enum WordWrap
        [Default] = 0
        Wrap = 1
        NoWrap = 2
    End Enum

    Public Enum FormatType
        None = 0
        Numeric = 1
        DateTime = 2
        Custom = 3
    End Enum

    Public Enum SvgImageColorizationMode
        [Default] = 0
        None = 1
        Full = 2
        CommonPalette = 3
    End Enum

    Public Enum ToolTipType
        [Default] = 0
        Standard = 1
        SuperTip = 2
    End Enum

    ''' <summary>Format applied to a value for display: String.Format(FormatString, value).</summary>
    Public Class FormatInfo
        Public Property FormatType As FormatType = FormatType.None
        Public Property FormatString As String = String.Empty

        Public Function GetDisplayText(value As Object) As String
            If value Is Nothing Then Return String.Empty
            If FormatType = FormatType.None OrElse String.IsNullOrEmpty(FormatString) Then Return Convert.ToString(value)
            If FormatString.Contains("{") Then Return String.Format(FormatString, value)
            Return String.Format("{0:" & FormatString & "}", value)
        End Function
    End Class

    Public Class TextOptions
        Friend ReadOnly Owner As AppearanceObject
        Private _hAlignment As HorzAlignment
        Private _vAlignment As VertAlignment
        Private _wordWrap As WordWrap

        Friend Sub New(owner As AppearanceObject)
            Me.Owner = owner
        End Sub

        Public Property HAlignment As HorzAlignment
            Get
                Return _hAlignment
            End Get
            Set(value As HorzAlignment)
                _hAlignment = value
                Owner.OnChanged()
            End Set
        End Property

        Public Property VAlignment As VertAlignment
            Get
                Return _vAlignment
            End Get
            Set(value As VertAlignment)
                _vAlignment = value
                Owner.OnChanged()
            End Set
        End Property

        Public Property WordWrap As WordWrap
            Get
                Return _wordWrap
            End Get
            Set(value As WordWrap)
                _wordWrap = value
                Owner.OnChanged()
            End Set
        End Property

        ''' <summary>The alignment as a ContentAlignment, Near/Top when unset.</summary>
        Public Function ToContentAlignment() As ContentAlignment
            Dim row As Integer = If(_vAlignment = VertAlignment.Center, 1, If(_vAlignment = VertAlignment.Bottom, 2, 0))
            Dim col As Integer = If(_hAlignment = HorzAlignment.Center, 1, If(_hAlignment = HorzAlignment.Far, 2, 0))
            Return CType(1 << (row * 4 + col), ContentAlignment)
        End Function

        ''' <summary>TextRenderer flags for this alignment and wrapping.</summary>
        Public Function ToTextFormatFlags() As TextFormatFlags
            Dim flags As TextFormatFlags = TextFormatFlags.EndEllipsis
            If _wordWrap = WordWrap.Wrap Then flags = TextFormatFlags.WordBreak
            If _hAlignment = HorzAlignment.Center Then flags = flags Or TextFormatFlags.HorizontalCenter
            If _hAlignment = HorzAlignment.Far Then flags = flags Or TextFormatFlags.Right
            If _vAlignment = VertAlignment.Center OrElse _vAlignment = VertAlignment.Default Then flags = flags Or TextFormatFlags.VerticalCenter
            If _vAlignment = VertAlignment.Bottom Then flags = flags Or TextFormatFlags.Bottom
            Return flags
        End Function
    End Class

    Public Class AppearanceOptions
        Friend ReadOnly Owner As AppearanceObject
        Private _useFont, _useForeColor, _useBackColor, _useTextOptions As Boolean

        Friend Sub New(owner As AppearanceObject)
            Me.Owner = owner
        End Sub

        Public Property UseFont As Boolean
            Get
                Return _useFont
            End Get
            Set(value As Boolean)
                _useFont = value
                Owner.OnChanged()
            End Set
        End Property

        Public Property UseForeColor As Boolean
            Get
                Return _useForeColor
            End Get
            Set(value As Boolean)
                _useForeColor = value
                Owner.OnChanged()
            End Set
        End Property

        Public Property UseBackColor As Boolean
            Get
                Return _useBackColor
            End Get
            Set(value As Boolean)
                _useBackColor = value
                Owner.OnChanged()
            End Set
        End Property

        Public Property UseTextOptions As Boolean
            Get
                Return _useTextOptions
            End Get
            Set(value As Boolean)
                _useTextOptions = value
                Owner.OnChanged()
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Font, colours and text options of a control or a painted element. Setting a value also turns
    ''' its Options.Use flag on; Changed tells the owner to apply it. An unset Font returns the
    ''' owner's font (FontSource), so callers can measure text with it.
    ''' </summary>
    Public Class AppearanceObject
        Private _font As Font
        Private _foreColor As Color = Color.Empty
        Private _backColor As Color = Color.Empty

        Public Event Changed As EventHandler

        Public ReadOnly Property Options As AppearanceOptions
        Public ReadOnly Property TextOptions As TextOptions

        ''' <summary>Gives the font to return while none is set.</summary>
        Public Property FontSource As Func(Of Font)

        Public Sub New()
            Options = New AppearanceOptions(Me)
            TextOptions = New TextOptions(Me)
        End Sub

        Public Sub New(owner As Control)
            Me.New()
            FontSource = Function() owner.Font
        End Sub

        Public Property Font As Font
            Get
                If _font IsNot Nothing Then Return _font
                If FontSource IsNot Nothing Then Return FontSource.Invoke()
                Return Control.DefaultFont
            End Get
            Set(value As Font)
                _font = value
                Options.UseFont = value IsNot Nothing
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Return _foreColor
            End Get
            Set(value As Color)
                _foreColor = value
                Options.UseForeColor = Not value.IsEmpty
            End Set
        End Property

        Public Property BackColor As Color
            Get
                Return _backColor
            End Get
            Set(value As Color)
                _backColor = value
                Options.UseBackColor = Not value.IsEmpty
            End Set
        End Property

        Friend ReadOnly Property HasFont As Boolean
            Get
                Return _font IsNot Nothing AndAlso Options.UseFont
            End Get
        End Property

        Friend Sub OnChanged()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        ''' <summary>Applies the values in use to a Windows Forms control.</summary>
        Public Sub ApplyTo(target As Control)
            If HasFont Then target.Font = _font
            If Options.UseForeColor AndAlso Not _foreColor.IsEmpty Then target.ForeColor = _foreColor
            If Options.UseBackColor AndAlso Not _backColor.IsEmpty Then target.BackColor = _backColor
        End Sub
    End Class

    ''' <summary>The image of a button, item or tab. The stand-in holds the SvgImage; it draws none.</summary>
    Public Class ImageOptions
        Public Property SvgImage As Svg.SvgImage
        Public Property SvgImageColorizationMode As SvgImageColorizationMode
        Public Property SvgImageSize As Size
    End Class

    Public MustInherit Class BaseToolTipItem
        Public Property Text As String = String.Empty
    End Class

    Public Class ToolTipTitleItem
        Inherits BaseToolTipItem
    End Class

    Public Class ToolTipItem
        Inherits BaseToolTipItem
    End Class

    Public Class SuperToolTip
        ''' <summary>
        ''' This stub only stores AllowHtmlText, and ToString returns the item texts exactly as
        ''' written; DevExpress renders HTML tags in the items when the setting allows it.
        ''' </summary>
        Public Property AllowHtmlText As DefaultBoolean = DefaultBoolean.Default
        Public ReadOnly Property Items As New List(Of BaseToolTipItem)()

        ''' <summary>The tooltip as plain text: the title line, then the body.</summary>
        Public Overrides Function ToString() As String
            Return String.Join(Environment.NewLine, Items.Select(Function(i) i.Text).Where(Function(t) Not String.IsNullOrEmpty(t)))
        End Function
    End Class

    ''' <summary>Shows tooltips for the controls that name it, through a Windows Forms ToolTip.</summary>
    Public Class ToolTipController
        Inherits Component

        Private ReadOnly _toolTip As New ToolTip()

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            Me.New()
            container.Add(Me)
        End Sub

        Public Property AutoPopDelay As Integer
            Get
                Return _toolTip.AutoPopDelay
            End Get
            Set(value As Integer)
                _toolTip.AutoPopDelay = value
            End Set
        End Property

        Public Property InitialDelay As Integer
            Get
                Return _toolTip.InitialDelay
            End Get
            Set(value As Integer)
                _toolTip.InitialDelay = value
            End Set
        End Property

        Public Property ReshowDelay As Integer
            Get
                Return _toolTip.ReshowDelay
            End Get
            Set(value As Integer)
                _toolTip.ReshowDelay = value
            End Set
        End Property

        ''' <summary>
        ''' Rounded and ToolTipType are only stored in this stub, and every tooltip is a plain
        ''' Windows Forms ToolTip; in DevExpress these settings change the tooltip's shape and
        ''' decide whether a standard tip or a SuperTip is shown.
        ''' </summary>
        Public Property Rounded As Boolean
        Public Property ToolTipType As ToolTipType

        ''' <summary>The controller used by controls that name none.</summary>
        Public Shared ReadOnly Property DefaultController As New ToolTipController()

        Public Sub SetToolTip(target As Control, text As String)
            _toolTip.SetToolTip(target, text)
        End Sub

        Public Function GetToolTip(target As Control) As String
            Return _toolTip.GetToolTip(target)
        End Function

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then _toolTip.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace

Namespace DevExpress.Utils.Svg

    ''' <summary>An SVG image. The stand-in only holds the document; it draws nothing.</summary>
    Public Class SvgImage
        Public ReadOnly Property Document As String

        Public Sub New(document As String)
            Me.Document = If(document, String.Empty)
        End Sub

        Public Shared Function FromString(document As String) As SvgImage
            Return New SvgImage(document)
        End Function
    End Class

End Namespace
