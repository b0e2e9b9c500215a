Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

''' <summary>
''' A class for making simeple labels - it has been changed to generate a stock label.
''' 
''' The textblock object does not auto resize itself so fonts are only looking their best
''' in the designer. So, we just use a resizing label and no extra code. The label is recognised
''' in the same way as the previos 
''' </summary>
Partial Public Class LabelAutoSize : Inherits UserControl
    ''' <summary>
    ''' The current night state, kept so the getter can report it.
    ''' </summary>
    Dim isnight As Boolean = False
    Dim TextAngle As Single = 0
    Private MyDayBrush As Brush = New SolidColorBrush(Colors.White)

    ''' <summary>
    ''' Allows access to the dayy Brush so we can keep it for later
    ''' </summary>
    ''' <value>Creates a property for the Dayt mode text brush.</value>
    ''' <returns>A brush for the label.</returns>
    Public Property DayBrush() As Brush
        Get
            Return MyDayBrush
        End Get
        Set(ByVal value As Brush)
            MyDayBrush = value
        End Set
    End Property

    ''' <summary>
    ''' Allows access to the text rotation
    ''' </summary>
    ''' <value>Adds the rotation for the text in Degrees (default is 0). This uses the 
    ''' rotate transform of the Label.</value>
    ''' <returns>Returns the current text rotation.</returns>
    Public Property Rotate() As Single
        Get
            Return TextAngle
        End Get
        Set(ByVal value As Single)
            ' The angle is also stored here so the getter reads it back without going through the
            ' transform.
            TextAngle = value
            ' TAngle is a LayoutTransform, so a rotation such as 90 re-measures the label and
            ' swaps its width and height.
            TAngle.Angle = value
        End Set
    End Property

    ''' <summary>
    ''' Allows access to the night mode
    ''' </summary>
    ''' <value>Adds access to the night mode switch. This simply sets the color to DarkOrange.</value>
    ''' <returns>Gets the current night mode state. Setting is True or Yes.</returns>
    Public Property NightMode() As Boolean
        Get
            Return isnight
        End Get
        Set(ByVal value As Boolean)
            isnight = value
            If isnight Then
                ' Night colour is fixed and DayBrush is kept untouched, so switching back restores
                ' it.
                Display.Foreground = Brushes.DarkOrange
            Else
                ' A DayBrush assigned earlier shows only from this point, because the DayBrush
                ' setter does not repaint the label.
                Display.Foreground = MyDayBrush
            End If
        End Set
    End Property

    ''' <summary>
    ''' Access the text that is shown
    ''' </summary>
    ''' <value>Adds access to the text property. Setting sets the Text.</value>
    ''' <returns>Returns the current label text.</returns>
    Public Property ShowText() As String
        Get
            ' The content is only ever assigned a String through ShowText, so this conversion
            ' returns that string, or Nothing before any text is set.
            Return CStr(Display.Content)
        End Get
        Set(ByVal value As String)
            Display.Content = value
        End Set
    End Property

    Private Sub UserControl_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ' FontFamily is inherited, so setting it on the control also restyles Display.
        Me.FontFamily = Activate.GlobalFont
    End Sub
End Class
