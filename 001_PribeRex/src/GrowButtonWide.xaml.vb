' Code-behind for a wide version of the glowing button, with GlowCol as the fill brush and OutCol
' as the rim brush. Hover grows GridIn outward, shades the rim from the glow color and brings the
' label to full opacity. Leave reverses this, except the label returns to 0.3 here. Press and
' release dim and restore Orb, then raise Click. NightMode draws both colors at alpha 140 through
' copies.
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows
Imports System.Windows.Media.Animation
Imports System.Windows.Input
Public Class GrowButtonWide

    Dim Gcolor As Color
    Dim Rcolor As Color
    Dim isnight As Boolean = False
    Public Event Click()
    Public Property NightMode As Boolean
        Get
            Return isnight
        End Get
        Set(value As Boolean)
            isnight = value
            If isnight Then
                ' Ncolor is a copy of the Color structure, so the stored colors keep their alpha.
                Dim Ncolor = New Color
                Ncolor = Gcolor
                Ncolor.A = 140
                GlowCol.Color = Ncolor
                Ncolor = Rcolor
                Ncolor.A = 140
                OutCol.Color = Ncolor
            Else
                ' Switching night mode off writes alpha 255 into the stored colors themselves,
                ' replacing any alpha they had.
                Gcolor.A = 255
                Rcolor.A = 255
                GlowCol.Color = Gcolor
                OutCol.Color = Rcolor
            End If
        End Set
    End Property
    Dim Rbright As Color
    Private Sub GridIn_MouseEnter(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles GridIn.MouseEnter
        Rbright = New Color
        ' The channel is scaled to 80%. For example, green 100 becomes 80.
        Rbright.R = SmallerOf(Gcolor.R * 0.8, 255)
        Rbright.G = SmallerOf(Gcolor.G * 0.8, 255)
        Rbright.B = SmallerOf(Gcolor.B * 0.8, 255)
        ' Alpha must be set explicitly, because a new Color has alpha 0.
        Rbright.A = 255
        OutCol.Color = Rbright
        ' The -10 margin on each side absorbs the added 20, so the grid grows evenly about its
        ' center. The leave handler must subtract exactly this amount.
        GridIn.Width = GridIn.Width + 20
        GridIn.Height = GridIn.Height + 20
        GridIn.Margin = New Thickness(-10, -10, -10, -10)
        MyLabel.Opacity = 1
    End Sub

    Private Sub Gridin_MouseLeave(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles GridIn.MouseLeave
        GridIn.Width = GridIn.Width - 20
        GridIn.Height = GridIn.Height - 20
        GridIn.Margin = New Thickness(0, 0, 0, 0)
        MyLabel.Opacity = 0.3
        ' The rim goes back to the stored Rcolor rather than its night-mode alpha-140 form.
        OutCol.Color = Rcolor
    End Sub

    Public Property ShowText As String
        Get
            Return MyLabel.Content
        End Get
        Set(value As String)
            MyLabel.Content = value
        End Set
    End Property


    Public Property GlowColor As Color
        Get
            Return Gcolor
        End Get
        Set(value As Color)
            Gcolor = value
            GlowCol.Color = Gcolor
        End Set
    End Property

    Public Property RimColor As Color
        Get
            Return Rcolor
        End Get
        Set(value As Color)
            Rcolor = value
            OutCol.Color = Rcolor
        End Set
    End Property

    Private Sub GridIn_MouseDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles GridIn.MouseDown
        Orb.Opacity = 0.2

    End Sub

    Private Sub GridIn_MouseUp(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles GridIn.MouseUp
        Orb.Opacity = 1

        ' Raised on mouse release over GridIn, wherever the press started.
        RaiseEvent Click()
    End Sub



    Private Sub GrowBtn_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ' The initial label opacity of 0.3 matches the value MouseLeave restores.
        MyLabel.Opacity = 0.3
    End Sub
End Class
