''' <summary>
''' A recessed panel whose text is scaled to fill it, for grid cells with no font size of their
''' own.
''' </summary>
Public Class RecessPanel

    Dim isnight As Boolean = False

    Public Property ShowText() As String
        Get
            Return Reading.Text
        End Get
        Set(ByVal value As String)
            Reading.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Night mode darkens the panel and shows the text in DarkOrange.
    ''' </summary>
    Public Property NightMode() As Boolean
        Get
            Return isnight
        End Get
        Set(ByVal value As Boolean)
            isnight = value
            If isnight Then
                Shade.Color = Colors.Black
                Reading.Foreground = Brushes.DarkOrange
            Else
                Shade.Color = Color.FromRgb(&H20, &H20, &H20)
                Reading.Foreground = Brushes.White
            End If
        End Set
    End Property
End Class
