''' <summary>
''' Shows one engine warning, on red while WarningActive. SquareWarning sets it from a
''' System.Timers thread, so each setter only stores the value and hands the redraw to the
''' control's Dispatcher.
''' </summary>
Public Class WarnLabel

    Dim WarnText As String = ""
    Dim isactive As Boolean = False
    Dim isnight As Boolean = False

    Public Property Warning() As String
        Get
            Return WarnText
        End Get
        Set(ByVal value As String)
            WarnText = value
            Dispatcher.BeginInvoke(New Action(AddressOf ShowWarning))
        End Set
    End Property

    Public Property WarningActive() As Boolean
        Get
            Return isactive
        End Get
        Set(ByVal value As Boolean)
            isactive = value
            Dispatcher.BeginInvoke(New Action(AddressOf ShowWarning))
        End Set
    End Property

    ''' <summary>
    ''' Night mode shows the text in DarkOrange and an active warning on dark red.
    ''' </summary>
    Public Property NightMode() As Boolean
        Get
            Return isnight
        End Get
        Set(ByVal value As Boolean)
            isnight = value
            Dispatcher.BeginInvoke(New Action(AddressOf ShowWarning))
        End Set
    End Property

    Private Sub ShowWarning()
        Display.Text = WarnText
        If isnight Then
            Display.Foreground = Brushes.DarkOrange
        Else
            Display.Foreground = Brushes.White
        End If
        If isactive And isnight Then
            Back.Background = Brushes.DarkRed
        ElseIf isactive Then
            Back.Background = Brushes.Red
        Else
            Back.Background = Brushes.Black
        End If
    End Sub
End Class
