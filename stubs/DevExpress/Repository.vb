' Stand-in for DevExpress.XtraEditors.Repository (the DevExpress UI suite is not served by any registry here).
' Repository items: editor settings shared by the cells of a bar or grid. Only what the project uses.
Namespace DevExpress.XtraEditors.Repository

    ''' <summary>The settings of an in-place editor. The control that shows it reads them.</summary>
    Public Class RepositoryItem
        Inherits Component
        Implements ISupportInitialize

        Public Property Name As String = String.Empty

        ''' <summary>Raised when a setting changes, so the places that show the editor repaint.</summary>
        Friend Event PropertiesChanged As EventHandler

        Protected Sub OnPropertiesChanged()
            RaiseEvent PropertiesChanged(Me, EventArgs.Empty)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            OnPropertiesChanged()
        End Sub
    End Class

    ''' <summary>A progress bar from 0 to 100; ShowTitle writes the value on it, PercentView with a % sign.</summary>
    Public Class RepositoryItemProgressBar
        Inherits RepositoryItem

        Private _percentView As Boolean
        Private _showTitle As Boolean

        Public Property PercentView As Boolean
            Get
                Return _percentView
            End Get
            Set(value As Boolean)
                _percentView = value
                OnPropertiesChanged()
            End Set
        End Property

        Public Property ShowTitle As Boolean
            Get
                Return _showTitle
            End Get
            Set(value As Boolean)
                _showTitle = value
                OnPropertiesChanged()
            End Set
        End Property

        ''' <summary>The value as a position from 0 to 100; anything not a number is 0.</summary>
        Friend Shared Function ToPosition(value As Object) As Integer
            Dim number As Double
            If value Is Nothing OrElse Not Double.TryParse(Convert.ToString(value, Globalization.CultureInfo.InvariantCulture), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, number) Then Return 0
            Return CInt(Math.Max(0, Math.Min(100, Math.Round(number))))
        End Function

        ''' <summary>The text written on the bar, or an empty string when ShowTitle is off.</summary>
        Friend Function GetDisplayText(value As Object) As String
            If Not _showTitle Then Return String.Empty
            Dim position As Integer = ToPosition(value)
            Return If(_percentView, position.ToString() & "%", position.ToString())
        End Function
    End Class

End Namespace
