' A WPF window frame control that passes clicks and drags on its title bar, minimize, maximize and
' close buttons and two corner grips to the host window as events, so the host does the moving and
' resizing. It also manages its own background. On two images, a vertical drag cycles a value:
' mouse-down stores the start point, and the matching mouse-up compares the vertical distance
' against a 10-unit threshold. Image4 cycles the background style and Bright cycles the screen
' number. ShowButtons and Nightmode both write Rectangle1's opacity, so whichever was set last
' decides it.
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

Partial Public Class BigBorder

    ''' <summary>
    ''' Raised after a BackStyle set completes, carrying the style value after it has been wrapped
    ''' into range.
    ''' </summary>
    Public Event BackChanged(bstyle As Byte)
    Public Event MinButtonPressed()
    Public Event MaxButtonPressed()
    Public Event CloseButtonPressed()
    Public Event MoveBarPressed()
    Public Event MoveBarUp()

    ''' <summary>
    ''' These pass the corner images' raw mouse arguments straight through, so the host reads
    ''' positions and button state itself.
    ''' </summary>
    Public Event SizeButtonDown(sender As Object, e As MouseButtonEventArgs)
    Public Event SizeButtonUp(sender As Object, e As MouseButtonEventArgs)
    Public Event SizeButtonMoving(sender As Object, e As MouseEventArgs)
    Public Event LLButtonDown(sender As Object, e As MouseButtonEventArgs)
    Public Event LLButtonUp(sender As Object, e As MouseButtonEventArgs)
    Public Event LLButtonMoving(sender As Object, e As MouseEventArgs)
    ''' <summary>
    ''' Carries the screen number after a drag on Bright, normally in the range 1 to NScreens.
    ''' </summary>
    Public Event ScreenChanged(ByVal NewItem As Integer)
    Private MyWidth As Single = 30

    Private bstyle As Int32 = 0
    ''' <summary>
    ''' A single 100x100 tile viewport reused by every tiled style; Rect is a structure, so each
    ''' brush receives its own copy when it is assigned.
    ''' </summary>
    Private vp As New Rect()

    Private isnight As Boolean = False

    ''' <summary>
    ''' Set on mouse-down over Image4 or Bright and cleared on the next mouse-up over either one; a
    ''' release is only treated as a drag when this flag is set.
    ''' </summary>
    Private ChangeBack As Boolean = False


    ''' <summary>
    ''' Start point of the drag, in this control's coordinates, which are also used on mouse-up.
    ''' </summary>
    Private ChangeMouse As Point
    Private NScreens As Integer = 0
    Private ScreentoShow As Integer = 0
    Private ShowButtonsL As Boolean = True
    ''' <summary>
    ''' Grid1's background whenever night mode is off, or when night mode is on and the buttons are
    ''' hidden.
    ''' </summary>
    Private MB As System.Windows.Media.ImageBrush

    Public Property ShowButtons() As Boolean
        Get
            Return ShowButtonsL
        End Get
        Set(value As Boolean)
            ShowButtonsL = value
            ' Hidden, unlike Collapsed, keeps the buttons' layout space, so the title bar does not
            ' reflow when they are toggled.
            If ShowButtonsL Then
                Me.CloseBtn.Visibility = Visibility.Visible
                Me.MinButton.Visibility = Visibility.Visible
                Me.MaxButton.Visibility = Visibility.Visible
                Me.Rectangle1.Opacity = 1
            Else
                Me.CloseBtn.Visibility = Visibility.Hidden
                Me.MinButton.Visibility = Visibility.Hidden
                Me.MaxButton.Visibility = Visibility.Hidden
                Me.Rectangle1.Opacity = 0


            End If
        End Set
    End Property

    Public Property BackStyle() As Int32
        Get
            Return bstyle
        End Get
        Set(value As Int32)
            ' Any exception, for example a resource image failing to load, is swallowed; bstyle
            ' has already been updated by then, but BackChanged is skipped.
            Try


                bstyle = value
                ' Resets the whole control's opacity on every style change.
                Me.Opacity = 1
                ' Wraps around at both ends: 4 plus 1 gives 5, which becomes 0, and 0 minus 1
                ' gives -1, which becomes 4. Any larger jump, such as 7, also lands on 0.
                If bstyle > 4 Then
                    bstyle = 0
                End If
                If bstyle < 0 Then
                    bstyle = 4
                End If

                Select Case bstyle
                    Case 0
                        Me.Rectangle1.Fill = myBorderBack
                    Case 1
                        ' A pack URI loads the image embedded in the PribeRex assembly's Resources
                        ' folder.
                        Dim imageSource As New BitmapImage(New Uri("pack://application:,,,/PribeRex;component/Resources/TilingPerfs.PNG"))

                        Dim myBrush As New ImageBrush()
                        myBrush.ImageSource = imageSource
                        myBrush.TileMode = TileMode.Tile
                        myBrush.Stretch = Stretch.None
                        ' With absolute units, each tile is 100x100 device-independent units
                        ' whatever Rectangle1's size, and Stretch.None draws the image at its
                        ' natural size inside each tile.
                        myBrush.ViewportUnits = BrushMappingMode.Absolute
                        vp.Width = 100
                        vp.X = 0
                        vp.Y = 0
                        vp.Height = 100
                        myBrush.Viewport = vp

                        Me.Rectangle1.Fill = myBrush
                    Case 2
                        Dim imageSource As New BitmapImage(New Uri("pack://application:,,,/PribeRex;component/Resources/RedMahogTile.PNG"))

                        Dim myBrush As New ImageBrush()
                        myBrush.ImageSource = imageSource
                        myBrush.TileMode = TileMode.Tile
                        myBrush.Stretch = Stretch.None
                        myBrush.ViewportUnits = BrushMappingMode.Absolute
                        vp.Width = 100
                        vp.X = 0
                        vp.Y = 0
                        vp.Height = 100
                        myBrush.Viewport = vp

                        Me.Rectangle1.Fill = myBrush
                    Case 3
                        Dim imageSource As New BitmapImage(New Uri("pack://application:,,,/PribeRex;component/Resources/blackbrushed.PNG"))

                        Dim myBrush As New ImageBrush()
                        myBrush.ImageSource = imageSource
                        myBrush.TileMode = TileMode.Tile
                        myBrush.Stretch = Stretch.None
                        myBrush.ViewportUnits = BrushMappingMode.Absolute
                        vp.Width = 100
                        vp.X = 0
                        vp.Y = 0
                        vp.Height = 100
                        myBrush.Viewport = vp

                        Me.Rectangle1.Fill = myBrush
                    Case 4
                        Dim imageSource As New BitmapImage(New Uri("pack://application:,,,/PribeRex;component/Resources/brushedAlum.PNG"))

                        Dim myBrush As New ImageBrush()
                        myBrush.ImageSource = imageSource
                        myBrush.TileMode = TileMode.Tile
                        myBrush.Stretch = Stretch.None
                        myBrush.ViewportUnits = BrushMappingMode.Absolute
                        vp.Width = 100
                        vp.X = 0
                        vp.Y = 0
                        vp.Height = 100
                        myBrush.Viewport = vp

                        Me.Rectangle1.Fill = myBrush
                    Case 5
                        Me.Opacity = 0.15
                        Me.Rectangle1.Fill = myBorderBack


                End Select
                ' The value is already limited to 0 to 4, so CByte cannot overflow here.
                RaiseEvent BackChanged(CByte(bstyle))
            Catch
            End Try
        End Set
    End Property

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    Private Sub Image4_MouseDown(sender As Object, e As Windows.Input.MouseButtonEventArgs) Handles Image4.MouseDown
        ChangeBack = True
        ' Records where the press began; Image4_MouseUp compares the release point against it.
        ChangeMouse = e.GetPosition(Me)
    End Sub

    Private Sub Image4_MouseUp(sender As Object, e As Windows.Input.MouseButtonEventArgs) Handles Image4.MouseUp
        Try


            If ChangeBack Then
                ChangeBack = False
                Dim pos As Point = e.GetPosition(Me)

                ' Moving down more than 10 units selects the next style, and moving up more than
                ' 10 selects the previous one. For example, a press at Y=50 and release at Y=65
                ' adds 1, while a release at Y=55 does nothing. Style changes by drag are ignored
                ' in night mode.
                If pos.Y > ChangeMouse.Y + 10 Then

                    If Not isnight Then

                        Me.BackStyle = Me.BackStyle + 1


                    End If
                ElseIf pos.Y < ChangeMouse.Y - 10 Then

                    If Not isnight Then

                        Me.BackStyle = Me.BackStyle - 1


                    End If
                End If
            End If
        Catch
        End Try
    End Sub

    Private Sub topBorder_MouseDown(sender As Object, e As Windows.Input.MouseButtonEventArgs) Handles TopBorder.MouseDown
        ' LeftButton is a MouseButtonState; Pressed converts to True and Released converts to
        ' False.
        If e.LeftButton Then
            RaiseEvent MoveBarPressed()
        End If
    End Sub

    Private Sub LR_MouseDown(sender As Object, e As Windows.Input.MouseButtonEventArgs) Handles LRimage.MouseDown
        RaiseEvent SizeButtonDown(sender, e)
    End Sub

    Private Sub LR_MouseUp(sender As Object, e As Windows.Input.MouseButtonEventArgs) Handles LRimage.MouseUp
        RaiseEvent SizeButtonUp(sender, e)
    End Sub

    Private Sub LR_MouseMove(sender As Object, e As Windows.Input.MouseEventArgs) Handles LRimage.MouseMove
        RaiseEvent SizeButtonMoving(sender, e)
    End Sub

    Private Sub LL_MouseDown(sender As Object, e As Windows.Input.MouseButtonEventArgs) Handles LLimage.MouseDown
        RaiseEvent LLButtonDown(sender, e)
    End Sub

    Private Sub LL_MouseUp(sender As Object, e As Windows.Input.MouseButtonEventArgs) Handles LLimage.MouseUp
        RaiseEvent LLButtonUp(sender, e)
    End Sub

    Private Sub LL_MouseMove(sender As Object, e As Windows.Input.MouseEventArgs) Handles LLimage.MouseMove
        RaiseEvent LLButtonMoving(sender, e)
    End Sub

    Private Sub BigBorder_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles MyBase.Loaded
        ' High-quality scaling applies to the tiled background images, and the control takes the
        ' program-wide font once it has loaded.
        Me.VisualBitmapScalingMode = Media.BitmapScalingMode.HighQuality
        Me.FontFamily = GlobalFont
    End Sub

    Private Sub Bright_MouseDown(sender As Object, e As Windows.Input.MouseButtonEventArgs) Handles Bright.MouseDown
        ChangeBack = True
        ChangeMouse = e.GetPosition(Me)
    End Sub

    Private Sub Bright_MouseUp(sender As Object, e As Windows.Input.MouseButtonEventArgs) Handles Bright.MouseUp
        Try


            If ChangeBack Then
                ChangeBack = False
                Dim pos As Point = e.GetPosition(Me)

                ' Cycles through 1 to NScreens. With NScreens=3, dragging down from 3 gives 4,
                ' which wraps to 1, and dragging up from 1 gives 0, which wraps to 3. With
                ' NScreens=0, dragging down yields 1 and dragging up yields 0.
                If pos.Y > ChangeMouse.Y + 10 Then

                    ScreentoShow += 1
                    If ScreentoShow > NScreens Then

                        ScreentoShow = 1

                    End If

                ElseIf pos.Y < ChangeMouse.Y - 10 Then

                    ScreentoShow -= 1
                    If ScreentoShow < 1 Then

                        ScreentoShow = NScreens

                    End If
                End If
                ' Raised on every release that follows a press, including moves within the 10-unit
                ' threshold, so the event can repeat an unchanged screen number.
                RaiseEvent ScreenChanged(ScreentoShow)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Set by the host to give the upper limit for screen cycling.
    ''' </summary>
    Public Property NumScreens() As Integer
        Get
            Return NScreens
        End Get
        Set(value As Integer)
            NScreens = value
        End Set
    End Property

    Public Property ActiveScreen() As Integer
        Get
            Return ScreentoShow
        End Get
        Set(value As Integer)
            ScreentoShow = value
            ' Wraps differently from the drag logic: values above NScreens become 0 and negative
            ' values become NScreens, so 0 is accepted here.
            If ScreentoShow > NScreens Then

                ScreentoShow = 0

            End If
            If ScreentoShow < 0 Then

                ScreentoShow = NScreens

            End If

        End Set
    End Property


    Property Nightmode As Boolean
        Get
            Return isnight
        End Get
        Set(value As Boolean)
            isnight = value
            ' Passes the mode down to the three title buttons before changing this control's own
            ' colours.
            Me.MinButton.NightMode = value
            Me.MaxButton.NightMode = value
            Me.CloseBtn.NightMode = value
            ' In night mode Rectangle1's background disappears and the logo is dimmed to half
            ' opacity. Grid1 turns black if the buttons are shown and falls back to MB otherwise.
            If isnight Then
                Me.Rectangle1.Opacity = 0
                If ShowButtonsL Then


                    Me.Rectangle1.Opacity = 0

                    Me.Grid1.Background = New SolidColorBrush(Media.Colors.Black)
                    Me.Grid1.Opacity = 1

                Else
                    Me.Grid1.Background = MB
                End If
                Me.Logo.Opacity = 0.5
            Else

                Me.Grid1.Background = MB
                Me.Grid1.Opacity = 1
                Me.Logo.Opacity = 1


                ' Leaving night mode restores Rectangle1 fully only when the buttons are shown;
                ' otherwise it is set almost transparent.
                If ShowButtonsL Then
                    Me.Rectangle1.Opacity = 1
                Else
                    Me.Rectangle1.Opacity = 0.01
                End If
            End If

        End Set
    End Property
    Private Sub MinButton_Click() Handles MinButton.Click
        RaiseEvent MinButtonPressed()
    End Sub
    Private Sub MaxButton_Click() Handles MaxButton.Click
        RaiseEvent MaxButtonPressed()
    End Sub
    Private Sub CloseBtn_Click() Handles CloseBtn.Click
        RaiseEvent CloseButtonPressed()
    End Sub

    Private Sub topBorder_MouseUp(sender As Object, e As Windows.Input.MouseButtonEventArgs) Handles TopBorder.MouseUp
        RaiseEvent MoveBarUp()
    End Sub

    ''' <summary>
    ''' MouseUp is a bubbling routed event, so a release over TopBorder reaches both this handler
    ''' and topBorder_MouseUp, and MoveBarUp can be raised twice for a single release.
    ''' </summary>
    Private Sub BigBorder_MouseUp(sender As Object, e As Windows.Input.MouseButtonEventArgs) Handles MyBase.MouseUp
        RaiseEvent MoveBarUp()
    End Sub
End Class
