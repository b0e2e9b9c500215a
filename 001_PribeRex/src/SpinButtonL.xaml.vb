' Implements an editable spin control: a numeric text box (NumB) with up and down arrow images.
' The value is held only as the text of NumB, and NumValue parses it on read. Every write goes
' through the NumValue setter, which clamps to MinValue..MaxValue and formats with FormatStr.
' Arrow presses, focus loss and programmatic sets all take that same path. The Loaded, SizeChanged
' and LayoutUpdated handlers scale NumB's font to the control's smaller side.
Imports System.Windows.Media.Imaging

''' <summary>Editable spin Button </summary>
Public Class SpinButtonL
#Region "Private Fields"
    ''' <summary>
    ''' Format string for the displayed value; the default "0" rounds to whole numbers, so
    ''' Format(3.6, "0") shows "4".
    ''' </summary>
    Private FS As String = "0"
    Private Max As Double = 100
    Private Min As Double = 0
    Private inC As Double = 1
    Private MaxDigitsL As Integer = 4
#End Region

    ''' <summary>
    ''' One step per press: the pressed image is swapped in here and restored on MouseUp, and
    ''' holding the button does not repeat.
    ''' </summary>
    Private Sub Uparrow_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles Uparrow.MouseDown
        Uparrow.Source = New BitmapImage(New Uri("pack://application:,,,/PribeRex;component/Images/Uparwdn.PNG"))
        ' Goes through the NumValue setter so the clamp applies: with Max 100, a value of 99.5 and
        ' Increment 1, the result 100.5 is stored as 100.
        NumValue = NumValue + inC
    End Sub

    Private Sub Uparrow_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles Uparrow.MouseUp
        Uparrow.Source = New BitmapImage(New Uri("pack://application:,,,/PribeRex;component/Images/upArwUp.png"))
    End Sub

    Private Sub DownArrow_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles DownArrow.MouseDown
        DownArrow.Source = New BitmapImage(New Uri("pack://application:,,,/PribeRex;component/Images/dwnarwdn.PNG"))
        NumValue = NumValue - inC
    End Sub

    Private Sub DownArrow_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles DownArrow.MouseUp
        DownArrow.Source = New BitmapImage(New Uri("pack://application:,,,/PribeRex;component/Images/dwnarwup.PNG"))
    End Sub

    Property MaxDigits() As Integer
        Get
            Return MaxDigitsL
        End Get
        Set(ByVal value As Integer)
            MaxDigitsL = value
            ' Passed on to NumB each time; the local copy only serves the getter.
            NumB.MaxDigits = MaxDigitsL
        End Set
    End Property

    Property NumValue() As Double
        Get
            ' Val reads only the leading number in the text. Text that does not start with a
            ' number gives 0. Format wrote the culture's decimal separator, which Val reads as a point.
            Return Val(NumB.ShowText.Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, "."))
        End Get
        Set(ByVal value As Double)
            ' Max is checked before Min, so if Min were set above Max the result would end up
            ' equal to Min.
            If value > Max Then value = Max
            If value < Min Then value = Min
            ' The stored text is the formatted value, so the next read of NumValue returns the
            ' rounded number, not the exact one assigned.
            NumB.ShowText = Format(value, FS)
        End Set
    End Property

    Property MinValue() As Double
        Get
            Return Min
        End Get
        Set(ByVal value As Double)
            ' Changing the bounds does not re-clamp the current text; that happens on the next
            ' NumValue write or focus loss.
            Min = value
        End Set
    End Property

    Public Property MaxValue() As Double
        Get
            Return Max
        End Get
        Set(ByVal value As Double)
            Max = value
        End Set
    End Property

    Property FormatStr() As String
        Get
            Return FS
        End Get
        Set(ByVal value As String)
            FS = value
        End Set
    End Property

    Public Property Increment() As Double
        Get
            Return inC
        End Get
        Set(ByVal value As Double)
            inC = value
        End Set
    End Property

    Public Property NFontSize() As Double
        Get
            Return NumB.NFontSize
        End Get
        Set(ByVal value As Double)
            NumB.NFontSize = value
        End Set
    End Property

    Private Sub SpinButtonL_LayoutUpdated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LayoutUpdated
        ' Height and Width are the explicitly set sizes; when unset they are NaN, the comparisons
        ' are false and the font is left alone. Example: 100 x 40 gives a font size of 40 * 0.2 =
        ' 8.
        If Me.Height > 5 And Me.Width > 5 Then

            If Me.Height > Me.Width Then
                NumB.FontSize = Me.Width * 0.2
            Else
                NumB.FontSize = Me.Height * 0.2
            End If

        End If
    End Sub

    Private Sub SpinButtonL_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        If Me.Height > 5 And Me.Width > 5 Then

            If Me.Height > Me.Width Then
                NumB.FontSize = Me.Width * 0.2
            Else
                NumB.FontSize = Me.Height * 0.2
            End If

        End If
    End Sub

    Private Sub SpinButtonL_LostFocus(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.LostFocus
        ' Reading and writing back re-parses whatever was typed, then clamps and reformats it:
        ' "250" with Max 100 becomes "100", and text with no leading number reads as 0 before
        ' clamping.
        NumValue = NumValue
    End Sub

    Private Sub NumB_LostFocus(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles NumB.LostFocus
        NumValue = NumValue
    End Sub

    Private Sub SpinButtonL_SizeChanged(ByVal sender As Object, ByVal e As System.Windows.SizeChangedEventArgs) Handles Me.SizeChanged
        If Me.Height > 5 And Me.Width > 5 Then

            If Me.Height > Me.Width Then
                NumB.FontSize = Me.Width * 0.2
            Else
                NumB.FontSize = Me.Height * 0.2
            End If

        End If
    End Sub

End Class
