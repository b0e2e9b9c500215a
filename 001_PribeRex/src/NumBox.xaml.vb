''' <summary>
''' The editable number of SpinButtonL. Its LostFocus is the text box's, bubbled up.
''' </summary>
Public Class NumBox

    Public Property ShowText() As String
        Get
            Return Num.Text
        End Get
        Set(ByVal value As String)
            Num.Text = value
        End Set
    End Property

    ''' <summary>
    ''' The font size of the number itself; once set, it wins over the control's FontSize.
    ''' </summary>
    Public Property NFontSize() As Double
        Get
            Return Num.FontSize
        End Get
        Set(ByVal value As Double)
            Num.FontSize = value
        End Set
    End Property

    ''' <summary>
    ''' The most characters that can be typed; 0 is no limit.
    ''' </summary>
    Public Property MaxDigits() As Integer
        Get
            Return Num.MaxLength
        End Get
        Set(ByVal value As Integer)
            Num.MaxLength = value
        End Set
    End Property
End Class
