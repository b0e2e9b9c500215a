Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

''' <summary>
''' Long Button - simple button for the Navigation bar (indeed this could be a base for other buttons)
''' </summary>
Partial Public Class LongButton : Inherits UserControl
    Dim Gcolor As System.Windows.Media.Color, hColor As System.Windows.Media.Color = Colors.White
    Dim isnight As Boolean = False

    ''' <summary>
    ''' Raised when the button is pressed
    ''' </summary>
    Public Event Click()

    ''' <summary>
    ''' Access to the Night mode switch
    ''' </summary>
    ''' <value>Sets the night mode for the button and its label, and dims the glow colours.</value>
    ''' <returns>Returns the current state of the night mode.</returns>
    Public Property NightMode() As Boolean
        Get
            Return isnight
        End Get
        Set(ByVal value As Boolean)
            isnight = value
            MyLabel.NightMode = value
            Dim mycolor As Color
            If isnight Then
                mycolor = New Color
                mycolor = Gcolor
                ' Color is a structure, so the alpha of 140 out of 255, roughly 55% opacity,
                ' changes only the copy. Gcolor keeps its full alpha for leaving night mode.
                mycolor.A = 140
                GlowCol.Color = mycolor
                mycolor = hColor
                ' The highlight takes the same 140 alpha as the glow, so both dim together.
                mycolor.A = 140
                Highlite.Color = mycolor
            Else
                ' Gcolor and hColor were never altered in night mode, so their original alpha comes
                ' back here.
                GlowCol.Color = Gcolor
                Highlite.Color = hColor
            End If
        End Set
    End Property

    ''' <summary>
    ''' Shows the content of the button
    ''' </summary>
    ''' <value>Main access to the LabelAutoSize control. INcludes ShowText (a string).</value>
    ''' <returns>Returns the current content of the button.</returns>
    Public Property ShowText() As String
        Get
            Return MyLabel.ShowText
        End Get
        Set(ByVal value As String)
            MyLabel.ShowText = value
        End Set
    End Property

    ''' <summary>
    ''' Shows the Glow colour
    ''' </summary>
    ''' <value>Access to the glow colour - this sets the colour for the active glow on the 
    ''' button control. Gets the instance field of the current glow code.</value>
    ''' <returns>Gets the current glow colour of the button.</returns>
    Public Property GlowColor() As Color
        Get
            Return Gcolor
        End Get
        Set(ByVal value As Color)
            Gcolor = value
            GlowCol.Color = Gcolor
        End Set
    End Property

    Private Sub MyLabel_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles MyLabel.MouseDown
        ' The button fades as pressed feedback. MouseUp or MouseLeave restores full opacity.
        Grid1.Opacity = 0.2
        ' Click is raised on the press, not on release.
        RaiseEvent Click()
    End Sub

    Private Sub MyLabel_MouseEnter(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles MyLabel.MouseEnter
        ' Moving the stop inward widens the glow band on hover.
        GlowCol.Offset = 0.5
        ' The negative margin lets the grid spill 15 units past each edge of the control.
        Grid1.Margin = New Thickness(-15, -15, -15, -15)
    End Sub

    Private Sub MyLabel_MouseLeave(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles MyLabel.MouseLeave
        ' These values must match the XAML defaults, 0.608 and no margin, or hovering leaves the
        ' button changed.
        GlowCol.Offset = 0.608
        Grid1.Margin = New Thickness(0, 0, 0, 0)
        ' Restored here too, because a press followed by leaving the label raises no MouseUp.
        Grid1.Opacity = 1
    End Sub

    Private Sub MyLabel_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles MyLabel.MouseUp
        Grid1.Opacity = 1
    End Sub
End Class
