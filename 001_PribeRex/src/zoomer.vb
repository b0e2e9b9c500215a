' Sizes a window by following the cursor, using a translucent borderless ShowForm overlay.
' StartZoom lays the overlay over the target window, shows it and starts a 100 ms timer. Each tick
' stretches the overlay from the target's top-left corner to the cursor, optionally locked to an
' aspect ratio and clipped to the screen working area. EndZoom stops the timer, copies the overlay
' size onto the target and hides the overlay. The module-level TargetWindow, SizeForm and
' Target_aspect carry state between these calls, so StartZoom must run first.
Imports System.Windows

Module zoomer

    Public ZoomStarted As Boolean = False
    WithEvents zTimer As New System.Windows.Forms.Timer
    Dim TargetWindow As Object
    ''' <summary>
    ''' Height-to-width ratio the overlay keeps while sizing; zero or less leaves the size free.
    ''' </summary>
    Dim Target_aspect As Single = 0
    Dim timecount As Integer = 0
    ''' <summary>
    ''' One overlay is created with the module and reused by every zoom and maximize call.
    ''' </summary>
    Dim SizeForm As New ShowForm

    ''' <summary>
    ''' Late-bound, so any window object with these members works. Sizes under 100 reset to 400 by
    ''' 350, and a window running past the working area's right or bottom edge moves back to 0 on
    ''' that axis.
    ''' </summary>
    Sub RestoreLoc(ByVal myform)
        myform.windowstate = WindowState.Normal
        If myform.top < 0 Then myform.top = 0
        If myform.left < 0 Then myform.left = 0
        If myform.width < 100 Then myform.width = 400
        If myform.height < 100 Then myform.height = 350
        If (myform.top + myform.height) > My.Computer.Screen.WorkingArea.Size.Height Then myform.top = 0
        If (myform.left + myform.width) > My.Computer.Screen.WorkingArea.Size.Width Then myform.left = 0
    End Sub


    Sub StartMaximize(ByVal myform As Window)
        TargetWindow = myform
        Dim mypoint As System.Drawing.Point = Nothing
        SizeForm.Width = TargetWindow.Width
        SizeForm.Height = TargetWindow.Width
        mypoint.X = 0
        mypoint.Y = 0
        SizeForm.WindowStyle = WindowStyle.None
        SizeForm.Show()
        SizeForm.Opacity = 0.5
        SizeForm.Left = mypoint.X
        SizeForm.Width = My.Computer.Screen.WorkingArea.Size.Width
        TargetWindow.opacity = 1
    End Sub

    Sub StartZoom(ByVal myform As Object, ByVal aspect As Single)
        TargetWindow = myform
        ZoomStarted = True
        Target_aspect = aspect
        SizeForm.WindowStyle = WindowStyle.None
        ' WPF rejects changing AllowsTransparency once the window has been shown, so it is set
        ' only while still False.
        If SizeForm.AllowsTransparency = False Then
            SizeForm.AllowsTransparency = True
        End If

        SizeForm.Opacity = 0.7
        SizeForm.Topmost = True
        SizeForm.Top = TargetWindow.top
        SizeForm.Height = TargetWindow.height
        SizeForm.Left = TargetWindow.left
        SizeForm.Width = TargetWindow.width
        SizeForm.Show()
        zTimer.Interval = 100
        zTimer.Enabled = True
    End Sub

    Private Sub ztimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles zTimer.Tick
        Dim mypoint As System.Drawing.Point
        Dim myaspect As Single = 1
        Dim newsize As System.Drawing.Size

        ' Cursor position is in screen pixels, the same space as the working-area size and the
        ' window's Left and Top.
        mypoint.X = System.Windows.Forms.Cursor.Position.X + 2
        mypoint.Y = System.Windows.Forms.Cursor.Position.Y + 2



        If mypoint.X > My.Computer.Screen.WorkingArea.Size.Width Then
            mypoint.X = My.Computer.Screen.WorkingArea.Size.Width
        End If
        If mypoint.Y > My.Computer.Screen.WorkingArea.Size.Height Then
            mypoint.Y = My.Computer.Screen.WorkingArea.Size.Height
        End If

        ' The point becomes a width and height measured from the target's top-left corner.
        mypoint.X -= TargetWindow.left
        mypoint.Y -= TargetWindow.top
        ' A cursor left of or above that corner gives a zero side, as a window size can't be negative.
        If mypoint.X < 0 Then mypoint.X = 0
        If mypoint.Y < 0 Then mypoint.Y = 0

        ' Stays 1 when X is 0, which avoids dividing by zero.
        If mypoint.X <> 0 Then myaspect = mypoint.Y / mypoint.X

        newsize.Width = mypoint.X
        newsize.Height = mypoint.Y
        ' With Target_aspect 0.75, a point of 400 by 200 gives ratio 0.5, so width stays 400 and
        ' height becomes 300. A point of 400 by 400 gives ratio 1, so height stays 400 and width
        ' becomes 533.
        If Target_aspect > 0 Then
            If myaspect < Target_aspect Then
                newsize.Width = mypoint.X
                newsize.Height = CInt(mypoint.X * Target_aspect)
            Else
                newsize.Height = mypoint.Y
                newsize.Width = CInt(mypoint.Y / Target_aspect)
            End If
        End If

        ' Clipping keeps the overlay inside the working area but can break the locked aspect
        ' ratio.
        If newsize.Width > My.Computer.Screen.WorkingArea.Size.Width - TargetWindow.left Then newsize.Width = My.Computer.Screen.WorkingArea.Size.Width - TargetWindow.left
        If newsize.Height > My.Computer.Screen.WorkingArea.Size.Height - TargetWindow.top Then newsize.Height = My.Computer.Screen.WorkingArea.Size.Height - TargetWindow.top

        SizeForm.Width = newsize.Width
        SizeForm.Height = newsize.Height
    End Sub

    Sub EndZoom()
        ZoomStarted = False
        ' The timer stops before the copy, so no later tick resizes the overlay.
        zTimer.Enabled = False
        timecount = 0

        ' StartZoom must have set TargetWindow before this runs.
        TargetWindow.width = SizeForm.Width
        TargetWindow.height = SizeForm.Height
        SizeForm.Hide()

    End Sub

    Sub EndMaximize()

        ' Returns the overlay to the target's left position and size at full opacity.
        SizeForm.Opacity = 1
        SizeForm.Left = TargetWindow.left
        SizeForm.Height = TargetWindow.height
        SizeForm.Width = TargetWindow.width
        SizeForm.Show()
    End Sub

End Module
