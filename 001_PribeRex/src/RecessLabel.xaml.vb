''' <summary>
''' A reading shown in a recessed box, with its caption (LabelText) small in the top-left corner.
''' The reading takes the control's FontSize.
''' </summary>
Public Class RecessLabel

    ''' <summary>
    ''' A dependency property, so that the caption can be bound to another control's text.
    ''' </summary>
    Public Shared ReadOnly LabelTextProperty As DependencyProperty =
        DependencyProperty.Register("LabelText", GetType(String), GetType(RecessLabel), New PropertyMetadata(""))

    Dim isnight As Boolean = False
    Dim MyValueBrush As Brush = Brushes.White

    ''' <summary>
    ''' Raised when the box is pressed with any mouse button.
    ''' </summary>
    Public Event Click(sender As Object, e As MouseButtonEventArgs)

    Public Property LabelText() As String
        Get
            Return CStr(GetValue(LabelTextProperty))
        End Get
        Set(ByVal value As String)
            SetValue(LabelTextProperty, value)
        End Set
    End Property

    Public Property ShowText() As String
        Get
            Return Reading.Text
        End Get
        Set(ByVal value As String)
            Reading.Text = value
        End Set
    End Property

    ''' <summary>
    ''' The day colour of the reading; night mode shows the reading in DarkOrange instead.
    ''' </summary>
    Public Property ValueBrush() As Brush
        Get
            Return MyValueBrush
        End Get
        Set(ByVal value As Brush)
            MyValueBrush = value
            If Not isnight Then Reading.Foreground = MyValueBrush
        End Set
    End Property

    Public Property LabelBrush() As Brush
        Get
            Return Caption.Foreground
        End Get
        Set(ByVal value As Brush)
            Caption.Foreground = value
        End Set
    End Property

    ''' <summary>
    ''' Night mode darkens the box and shows the reading in DarkOrange.
    ''' </summary>
    Public Property NightMode() As Boolean
        Get
            Return isnight
        End Get
        Set(ByVal value As Boolean)
            isnight = value
            If isnight Then
                Shade.Opacity = 0.8
                Reading.Foreground = Brushes.DarkOrange
            Else
                Shade.Opacity = 0.4
                Reading.Foreground = MyValueBrush
            End If
        End Set
    End Property

    Private Sub RecessLabel_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles Me.MouseDown
        RaiseEvent Click(Me, e)
    End Sub
End Class
