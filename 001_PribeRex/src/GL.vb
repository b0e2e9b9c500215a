' Fades the control's opacity between full (1) and dim (0.2) over 0.3 seconds, reusing one
' DoubleAnimation for every change of GlowOn; reading GlowOn reports the current opacity instead
' of a stored flag.
Imports System.Windows.Controls
Imports System.Windows.Media.Animation
Partial Public Class GL
    Dim Animate As New DoubleAnimation
    Dim rb As New RepeatBehavior(1)

    Public Property GlowOn As Boolean
        Get
            ' Exact comparison, so a fade still running or any opacity other than 1 reads as off.
            If Me.Opacity = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            If value = True Then
                Animate.To = 1
                Animate.Duration = New Duration(TimeSpan.FromSeconds(0.3))
                Animate.RepeatBehavior = rb
                Me.BeginAnimation(Control.OpacityProperty, Animate)
            Else
                Animate.To = 0.2
                Animate.Duration = New Duration(TimeSpan.FromSeconds(0.3))
                Animate.RepeatBehavior = rb
                Me.BeginAnimation(Control.OpacityProperty, Animate)
            End If
        End Set
    End Property


End Class
