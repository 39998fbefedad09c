' Stand-in for DevExpress.XtraEditors (the DevExpress UI suite is not served by any registry here).
' Form, message box, the common control base, buttons, labels and panels, built on
' System.Windows.Forms; only what the project uses. The editors are in XtraEditors.Edits.vb.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls

Namespace DevExpress.XtraEditors

    Public Enum LabelAutoSizeMode
        [Default] = 0
        None = 1
        Horizontal = 2
        Vertical = 3
    End Enum

    Public Enum ImageAlignToText
        None = 0
        LeftTop = 1
        LeftCenter = 2
        LeftBottom = 3
        RightTop = 4
        RightCenter = 5
        RightBottom = 6
        TopLeft = 7
        TopCenter = 8
        TopRight = 9
        BottomLeft = 10
        BottomCenter = 11
        BottomRight = 12
    End Enum

    ''' <summary>
    ''' Arguments of XtraForm.OnDpiChanged. Mono's Windows Forms has no DpiChangedEventArgs, so the
    ''' stand-in has its own, raised from WM_DPICHANGED where Windows sends it.
    ''' </summary>
    Public Class DpiChangedEventArgs
        Inherits EventArgs

        Public ReadOnly Property DeviceDpiNew As Integer

        Public Sub New(deviceDpiNew As Integer)
            Me.DeviceDpiNew = deviceDpiNew
        End Sub
    End Class

    ''' <summary>
    ''' A Form. It names neither Form.OnDpiChanged nor Control.DeviceDpi (Mono has neither): its own
    ''' OnDpiChanged hides the Form one and is called when the window gets WM_DPICHANGED.
    ''' </summary>
    Public Class XtraForm
        Inherits Form

        Private Const WM_DPICHANGED As Integer = &H2E0

        ''' <summary>
        ''' Empty in this stub, so a DPI change does nothing unless a subclass overrides this,
        ''' whereas Windows Forms' Form.OnDpiChanged raises the DpiChanged event and rescales the
        ''' form.
        ''' </summary>
        Protected Shadows Overridable Sub OnDpiChanged(e As DpiChangedEventArgs)
        End Sub

        Protected Overrides Sub WndProc(ByRef m As Message)
            MyBase.WndProc(m)
            If m.Msg = WM_DPICHANGED Then
                ' The new DPI is in the low word of wParam (the X and Y values are equal).
                OnDpiChanged(New DpiChangedEventArgs(CInt(m.WParam.ToInt64() And &HFFFF)))
            End If
        End Sub
    End Class

    ''' <summary>A message box; the caller gets the button the user chose.</summary>
    Public NotInheritable Class XtraMessageBox
        Private Sub New()
        End Sub

        ''' <summary>
        ''' This stub shows the standard System.Windows.Forms MessageBox, not the skinned dialog
        ''' that DevExpress's XtraMessageBox draws. A null owner takes the MessageBox overload that
        ''' has no owner.
        ''' </summary>
        Public Shared Function Show(owner As IWin32Window, text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon) As DialogResult
            If owner Is Nothing Then Return MessageBox.Show(text, caption, buttons, icon)
            Return MessageBox.Show(owner, text, caption, buttons, icon)
        End Function
    End Class

    ''' <summary>
    ''' Applies an AppearanceObject to a control whenever it changes, and gives a value back to the
    ''' control's default when its Options.Use flag is turned off again.
    ''' </summary>
    Friend Class AppearanceBinder
        Private ReadOnly _appearance As AppearanceObject
        Private ReadOnly _target As Control
        Private _font, _fore, _back As Boolean

        Public Event Applied As EventHandler

        Public Sub New(appearance As AppearanceObject, target As Control)
            _appearance = appearance
            _target = target
            AddHandler appearance.Changed, Sub(s, e) Apply()
        End Sub

        Public Sub Apply()
            With _appearance
                If .HasFont Then
                    _target.Font = .Font
                    _font = True
                ElseIf _font Then
                    _target.ResetFont()
                    _font = False
                End If
                If .Options.UseForeColor AndAlso Not .ForeColor.IsEmpty Then
                    _target.ForeColor = .ForeColor
                    _fore = True
                ElseIf _fore Then
                    _target.ResetForeColor()
                    _fore = False
                End If
                If .Options.UseBackColor AndAlso Not .BackColor.IsEmpty Then
                    _target.BackColor = .BackColor
                    _back = True
                ElseIf _back Then
                    _target.ResetBackColor()
                    _back = False
                End If
            End With
            RaiseEvent Applied(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>
    ''' Common base of the stand-in's controls. SuperTip shows as the tooltip (title line, then body)
    ''' through ToolTipController, or ToolTipController.DefaultController when none is set. A control
    ''' that hosts a Windows Forms control (an editor, a button) passes focus on to it.
    ''' </summary>
    Public Class BaseControl
        Inherits Control

        Private _superTip As SuperToolTip
        Private _toolTipController As DevExpress.Utils.ToolTipController
        Private _inner As Control

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        End Sub

        Public Property SuperTip As SuperToolTip
            Get
                Return _superTip
            End Get
            Set(value As SuperToolTip)
                _superTip = value
                UpdateToolTip()
            End Set
        End Property

        Public Property ToolTipController As DevExpress.Utils.ToolTipController
            Get
                Return _toolTipController
            End Get
            Set(value As DevExpress.Utils.ToolTipController)
                If value Is _toolTipController Then Return
                If _superTip IsNot Nothing Then SetTip(ActiveController, Nothing)
                _toolTipController = value
                UpdateToolTip()
            End Set
        End Property

        Private ReadOnly Property ActiveController As DevExpress.Utils.ToolTipController
            Get
                Return If(_toolTipController, DevExpress.Utils.ToolTipController.DefaultController)
            End Get
        End Property

        Private Sub UpdateToolTip()
            If _superTip Is Nothing Then Return
            SetTip(ActiveController, _superTip.ToString())
        End Sub

        ''' <summary>Sets the tip on this control and on every control inside it.</summary>
        Private Sub SetTip(controller As DevExpress.Utils.ToolTipController, text As String)
            Dim pending As New Stack(Of Control)()
            pending.Push(Me)
            While pending.Count > 0
                Dim c As Control = pending.Pop()
                controller.SetToolTip(c, text)
                For Each child As Control In c.Controls
                    pending.Push(child)
                Next
            End While
        End Sub

        ''' <summary>Hosts a Windows Forms control that fills this one and takes its focus.</summary>
        Protected Sub HostControl(inner As Control)
            _inner = inner
            SetStyle(ControlStyles.Selectable, False)
            inner.Dock = DockStyle.Fill
            inner.TabIndex = 0
            Controls.Add(inner)
            UpdateAutoHeight()
        End Sub

        ''' <summary>True for an editor whose height follows its font, as a one-line text box does.</summary>
        Protected Overridable ReadOnly Property AutoHeight As Boolean
            Get
                Return False
            End Get
        End Property

        Protected Overrides Sub SetBoundsCore(x As Integer, y As Integer, width As Integer, height As Integer, specified As BoundsSpecified)
            If AutoHeight AndAlso _inner IsNot Nothing Then height = InnerPreferredHeight()
            MyBase.SetBoundsCore(x, y, width, height, specified)
        End Sub

        Private Function InnerPreferredHeight() As Integer
            If TypeOf _inner Is TextBoxBase Then Return DirectCast(_inner, TextBoxBase).PreferredHeight
            If TypeOf _inner Is UpDownBase Then Return DirectCast(_inner, UpDownBase).PreferredHeight
            Return _inner.Height
        End Function

        Friend Sub UpdateAutoHeight()
            If AutoHeight AndAlso _inner IsNot Nothing AndAlso Height <> InnerPreferredHeight() Then Height = InnerPreferredHeight()
        End Sub

        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            UpdateAutoHeight()
        End Sub

        Public Shadows Function Focus() As Boolean
            If _inner IsNot Nothing Then Return _inner.Focus()
            Return MyBase.Focus()
        End Function

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            If _inner IsNot Nothing AndAlso _inner.CanFocus Then _inner.Focus()
        End Sub
    End Class

    ''' <summary>Image settings of a SimpleButton; the stand-in holds the SvgImage and draws none.</summary>
    Public Class SimpleButtonImageOptions
        Inherits ImageOptions

        Public Property ImageToTextAlignment As ImageAlignToText = ImageAlignToText.None
        Public Property ImageToTextIndent As Integer = -1
    End Class

    ''' <summary>
    ''' A push button, painted by the stand-in so that it is itself the focused control (Mono's
    ''' Form only clicks an AcceptButton/CancelButton that becomes its ActiveControl). A click, Enter
    ''' or Space raises Click and hands DialogResult to the form. Appearance gives font and colours.
    ''' </summary>
    Public Class SimpleButton
        Inherits BaseControl
        Implements IButtonControl

        Private _dialogResult As DialogResult = DialogResult.None
        Private _isDefault, _pressed As Boolean

        Public ReadOnly Property Appearance As AppearanceObject
        Public ReadOnly Property ImageOptions As New SimpleButtonImageOptions()

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or
                     ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            Appearance = New AppearanceObject(Me)
            AddHandler Appearance.Changed, Sub(s, e) Invalidate()
        End Sub

        Protected Overrides ReadOnly Property DefaultSize As Size
            Get
                Return New Size(75, 23)
            End Get
        End Property

        Public Property DialogResult As DialogResult Implements IButtonControl.DialogResult
            Get
                Return _dialogResult
            End Get
            Set(value As DialogResult)
                _dialogResult = value
            End Set
        End Property

        Public Sub NotifyDefault(value As Boolean) Implements IButtonControl.NotifyDefault
            _isDefault = value
            Invalidate()
        End Sub

        Public Sub PerformClick() Implements IButtonControl.PerformClick
            If CanSelect Then OnClick(EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnClick(e As EventArgs)
            If _dialogResult <> DialogResult.None Then
                Dim form As Form = FindForm()
                If form IsNot Nothing Then form.DialogResult = _dialogResult
            End If
            MyBase.OnClick(e)
        End Sub

        Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
            Return keyData = Keys.Enter OrElse MyBase.IsInputKey(keyData)
        End Function

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.KeyCode = Keys.Space Then SetPressed(True)
            If e.KeyCode = Keys.Enter AndAlso e.Modifiers = Keys.None Then PerformClick()
        End Sub

        Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
            MyBase.OnKeyUp(e)
            If e.KeyCode = Keys.Space AndAlso _pressed Then
                SetPressed(False)
                PerformClick()
            End If
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If e.Button = MouseButtons.Left Then
                Focus()
                SetPressed(True)
            End If
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            ' Control raises Click itself when the left button comes up over the control.
            MyBase.OnMouseUp(e)
            SetPressed(False)
        End Sub

        Protected Overrides Sub OnLostFocus(e As EventArgs)
            MyBase.OnLostFocus(e)
            SetPressed(False)
        End Sub

        Private Sub SetPressed(value As Boolean)
            If _pressed = value Then Return
            _pressed = value
            Invalidate()
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnEnabledChanged(e As EventArgs)
            MyBase.OnEnabledChanged(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            Dim r As Rectangle = ClientRectangle
            Dim face As Color = If(Appearance.Options.UseBackColor AndAlso Not Appearance.BackColor.IsEmpty, Appearance.BackColor, SystemColors.Control)
            Dim fore As Color = If(Appearance.Options.UseForeColor AndAlso Not Appearance.ForeColor.IsEmpty, Appearance.ForeColor, SystemColors.ControlText)
            If Not Enabled Then
                face = ControlPaint.Light(face, 0.6F)
                fore = SystemColors.GrayText
            End If
            Using brush As New SolidBrush(face)
                g.FillRectangle(brush, r)
            End Using
            ControlPaint.DrawBorder3D(g, r, If(_pressed, Border3DStyle.Sunken, Border3DStyle.Raised))
            If _isDefault AndAlso Enabled Then ControlPaint.DrawBorder(g, r, SystemColors.WindowFrame, ButtonBorderStyle.Solid)
            Dim textRect As Rectangle = Rectangle.Inflate(r, -4, -2)
            If _pressed Then textRect.Offset(1, 1)
            TextRenderer.DrawText(g, Text, Appearance.Font, textRect, fore,
                                  TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.SingleLine)
            If Focused Then ControlPaint.DrawFocusRectangle(g, Rectangle.Inflate(r, -4, -4), fore, face)
        End Sub
    End Class

    ''' <summary>
    ''' A painted text label. Appearance gives font, colour, alignment and wrapping; AutoSizeMode
    ''' sizes it to its text (Default/Horizontal: width and height, Vertical: height for its width,
    ''' None: not at all). AutoEllipsis ends clipped text with "...".
    ''' </summary>
    Public Class LabelControl
        Inherits BaseControl

        Private ReadOnly _binder As AppearanceBinder
        Private _autoSizeMode As LabelAutoSizeMode = LabelAutoSizeMode.Default
        Private _autoEllipsis As Boolean

        Public ReadOnly Property Appearance As AppearanceObject

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or
                     ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor, True)
            SetStyle(ControlStyles.Selectable, False)
            TabStop = False
            Appearance = New AppearanceObject(Me)
            _binder = New AppearanceBinder(Appearance, Me)
            AddHandler _binder.Applied, Sub(s, e) UpdateSize()
        End Sub

        Protected Overrides ReadOnly Property DefaultSize As Size
            Get
                Return New Size(63, 13)
            End Get
        End Property

        Public Property AutoSizeMode As LabelAutoSizeMode
            Get
                Return _autoSizeMode
            End Get
            Set(value As LabelAutoSizeMode)
                _autoSizeMode = value
                UpdateSize()
            End Set
        End Property

        Public Property AutoEllipsis As Boolean
            Get
                Return _autoEllipsis
            End Get
            Set(value As Boolean)
                _autoEllipsis = value
                Invalidate()
            End Set
        End Property

        Private ReadOnly Property Wraps As Boolean
            Get
                Dim wrap As WordWrap = Appearance.TextOptions.WordWrap
                Return wrap = WordWrap.Wrap OrElse (wrap = WordWrap.Default AndAlso _autoSizeMode = LabelAutoSizeMode.Vertical)
            End Get
        End Property

        Private Function TextFlags() As TextFormatFlags
            Dim flags As TextFormatFlags = Appearance.TextOptions.ToTextFormatFlags() And Not TextFormatFlags.EndEllipsis
            If Wraps Then
                flags = flags Or TextFormatFlags.WordBreak
            ElseIf _autoEllipsis Then
                flags = flags Or TextFormatFlags.EndEllipsis
            End If
            Return flags
        End Function

        ''' <summary>The size the text needs at the given width (Vertical) or on one line.</summary>
        Private Function MeasureFor(width As Integer) As Size
            Dim shown As String = If(String.IsNullOrEmpty(Text), " ", Text)
            Dim pad As Padding = Padding
            Dim textSize As Size
            If _autoSizeMode = LabelAutoSizeMode.Vertical Then
                Dim avail As Integer = Math.Max(1, width - pad.Horizontal)
                textSize = TextRenderer.MeasureText(shown, Font, New Size(avail, Integer.MaxValue), TextFlags())
                Return New Size(width, textSize.Height + pad.Vertical)
            End If
            textSize = TextRenderer.MeasureText(shown, Font, Size.Empty, TextFlags() And Not TextFormatFlags.WordBreak)
            If String.IsNullOrEmpty(Text) Then textSize.Width = 0
            Return New Size(textSize.Width + pad.Horizontal, textSize.Height + pad.Vertical)
        End Function

        Public Overrides Function GetPreferredSize(proposedSize As Size) As Size
            Return MeasureFor(If(proposedSize.Width > 0 AndAlso proposedSize.Width < Integer.MaxValue, proposedSize.Width, Width))
        End Function

        Protected Overrides Sub SetBoundsCore(x As Integer, y As Integer, width As Integer, height As Integer, specified As BoundsSpecified)
            If Appearance IsNot Nothing AndAlso _autoSizeMode <> LabelAutoSizeMode.None Then
                Dim wanted As Size = MeasureFor(width)
                If _autoSizeMode <> LabelAutoSizeMode.Vertical Then width = wanted.Width
                height = wanted.Height
            End If
            MyBase.SetBoundsCore(x, y, width, height, specified)
        End Sub

        Private Sub UpdateSize()
            If Appearance IsNot Nothing AndAlso _autoSizeMode <> LabelAutoSizeMode.None Then
                Dim wanted As Size = MeasureFor(Width)
                If wanted <> Size Then Size = wanted
            End If
            Invalidate()
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            UpdateSize()
        End Sub

        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            UpdateSize()
        End Sub

        Protected Overrides Sub OnPaddingChanged(e As EventArgs)
            MyBase.OnPaddingChanged(e)
            UpdateSize()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim r As Rectangle = ClientRectangle
            Dim pad As Padding = Padding
            r = New Rectangle(r.X + pad.Left, r.Y + pad.Top, r.Width - pad.Horizontal, r.Height - pad.Vertical)
            Dim color As Color = If(Enabled, ForeColor, SystemColors.GrayText)
            TextRenderer.DrawText(e.Graphics, Text, Font, r, color, TextFlags())
        End Sub
    End Class

    ''' <summary>A panel with a thin border (BorderStyles) and an Appearance for its background.</summary>
    Public Class PanelControl
        Inherits Panel
        Implements ISupportInitialize

        Private ReadOnly _binder As AppearanceBinder
        Private _borderStyle As BorderStyles = BorderStyles.Default

        Public ReadOnly Property Appearance As AppearanceObject

        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor Or ControlStyles.OptimizedDoubleBuffer, True)
            Appearance = New AppearanceObject(Me)
            _binder = New AppearanceBinder(Appearance, Me)
        End Sub

        Public Shadows Property BorderStyle As BorderStyles
            Get
                Return _borderStyle
            End Get
            Set(value As BorderStyles)
                _borderStyle = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Select Case _borderStyle
                Case BorderStyles.NoBorder
                Case BorderStyles.Style3D
                    ControlPaint.DrawBorder3D(e.Graphics, ClientRectangle, Border3DStyle.Sunken)
                Case Else
                    ControlPaint.DrawBorder(e.Graphics, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid)
            End Select
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>
    ''' A framed group with its Text as a caption band on top (font from AppearanceCaption). Docked
    ''' children are laid out below the caption.
    ''' </summary>
    Public Class GroupControl
        Inherits Panel
        Implements ISupportInitialize

        Public ReadOnly Property AppearanceCaption As AppearanceObject

        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor Or ControlStyles.OptimizedDoubleBuffer, True)
            AppearanceCaption = New AppearanceObject(Me)
            AddHandler AppearanceCaption.Changed, Sub(s, e)
                                                      PerformLayout()
                                                      Invalidate()
                                                  End Sub
        End Sub

        Private ReadOnly Property CaptionHeight As Integer
            Get
                Return TextRenderer.MeasureText("Ag", AppearanceCaption.Font).Height + 8
            End Get
        End Property

        Public Overrides ReadOnly Property DisplayRectangle As Rectangle
            Get
                Dim r As Rectangle = MyBase.DisplayRectangle
                If AppearanceCaption Is Nothing Then Return r
                Dim top As Integer = CaptionHeight
                Return New Rectangle(r.X + 1, r.Y + top, Math.Max(0, r.Width - 2), Math.Max(0, r.Height - top - 1))
            End Get
        End Property

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim bounds As Rectangle = ClientRectangle
            Dim caption As New Rectangle(0, 0, bounds.Width, CaptionHeight)
            Using band As New SolidBrush(ControlPaint.Light(SystemColors.Control, 0.5F))
                e.Graphics.FillRectangle(band, caption)
            End Using
            Dim textColor As Color = If(AppearanceCaption.Options.UseForeColor AndAlso Not AppearanceCaption.ForeColor.IsEmpty, AppearanceCaption.ForeColor, ForeColor)
            Dim textRect As New Rectangle(8, 0, Math.Max(0, bounds.Width - 16), caption.Height)
            TextRenderer.DrawText(e.Graphics, Text, AppearanceCaption.Font, textRect, textColor,
                                  TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.SingleLine)
            Using pen As New Pen(SystemColors.ControlDark)
                e.Graphics.DrawLine(pen, 0, caption.Bottom - 1, bounds.Width, caption.Bottom - 1)
            End Using
            ControlPaint.DrawBorder(e.Graphics, bounds, SystemColors.ControlDark, ButtonBorderStyle.Solid)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Controls

    Public Enum BorderStyles
        [Default] = 0
        NoBorder = 1
        Simple = 2
        Flat = 3
        HotFlat = 4
        UltraFlat = 5
        Style3D = 6
        Office2003 = 7
    End Enum

    Public Enum ButtonPredefines
        Glyph = 0
        Close = 1
        Ellipsis = 2
        Combo = 3
        SpinUp = 4
        SpinDown = 5
        Clear = 6
        Search = 7
    End Enum

    Public Enum PictureSizeMode
        Clip = 0
        Stretch = 1
        Zoom = 2
        StretchHorizontal = 3
        StretchVertical = 4
        Squeeze = 5
    End Enum

    ''' <summary>A button of a button edit. The stand-in's SpinEdit holds them; its spin buttons are its own.</summary>
    Public Class EditorButton
        Public Property Kind As ButtonPredefines

        Public Sub New(kind As ButtonPredefines)
            Me.Kind = kind
        End Sub
    End Class

    Public Class EditorButtonCollection
        Inherits System.Collections.ObjectModel.Collection(Of EditorButton)

        Public Sub AddRange(buttons As EditorButton())
            For Each b As EditorButton In buttons
                Add(b)
            Next
        End Sub
    End Class

End Namespace
