' Code-behind for an icon tile button. On load it takes the shared font from Activate. MainRect's
' border shows Activate.MyAccent while the pointer is over the tile and black after the pointer
' leaves. NightMode raises Dimmer to half opacity over the tile. BackColor reads and writes
' BackRect's fill directly.
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Public Class IphoneButton
    Dim isnight As Boolean = False
    Dim iconBrush As New ImageBrush
    Private Sub IphoneButton_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        Me.FontFamily = Activate.GlobalFont

    End Sub

    Private Sub UserControl_MouseEnter(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles Me.MouseEnter
        MainRect.Stroke = Activate.MyAccent
    End Sub

    Private Sub IphoneButton_MouseLeave(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles Me.MouseLeave
        MainRect.Stroke = Brushes.Black
    End Sub


    Public Property IconImage As ImageBrush
        Get
            Return iconBrush
        End Get
        Set(value As ImageBrush)
            iconBrush = value
            ' Only the brush's ImageSource reaches IconImg, so its other brush settings have no
            ' effect on the shown icon.
            IconImg.ImageSource = iconBrush.ImageSource
        End Set
    End Property
    Public Property NightMode As Boolean
        Get
            Return isnight
        End Get
        Set(value As Boolean)
            isnight = value
            If isnight Then
                ' Dimmer at 0.5 darkens the tile. At 0 it is invisible.
                Dimmer.Opacity = 0.5
            Else
                Dimmer.Opacity = 0
            End If
        End Set
    End Property

    Public Property BackColor As SolidColorBrush
        Get
            ' The getter returns BackRect.Fill as a SolidColorBrush, so it expects the fill to be
            ' one.
            Return BackRect.Fill
        End Get
        Set(ByVal value As SolidColorBrush)
            BackRect.Fill = value
        End Set
    End Property
End Class
