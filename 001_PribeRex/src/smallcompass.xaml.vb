' Draws a horizontal compass strip that shifts sideways to show the heading, with a goldenrod line
' marking the course to steer (CTS) and two arrows showing which way to turn. CreateDialMarks
' fills the Cdial canvas with ticks and labels, and adds the course line last; the placement
' methods find that line as the canvas's last child. Setting Heading shifts the canvas margin,
' lights one arrow and places the course line. Setting CTS stores the course and reruns the
' Heading setter. nightmode rebuilds the dial in dark orange.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Public Class SmallCompass
    Private isnight As Boolean = False
    Private myheading As Single = 0
    Private Mylinebrush As System.Windows.Media.Brushes
    Private MyTextbrush As System.Windows.Media.SolidColorBrush
    ''' <summary>
    ''' True until the dial has been built. While it is true, CreateDialMarks may rebuild the dial
    ''' and the line-placing code leaves the canvas alone.
    ''' </summary>
    Private UpdateFirst As Boolean = True
    ''' <summary>
    ''' Course to steer in degrees. Any negative value, including the starting -1, means no course
    ''' is set.
    ''' </summary>
    Private CTSL As Single = -1

    Property CTS() As Single
        Get
            Return CTSL
        End Get
        Set(ByVal value As Single)
            ' Starting from -1, a first value of 0 differs by exactly 1, so it is still taken.
            If Math.Abs(CTSL - value) < 1 Then Exit Property 'only redraw if more than 1 degree change 
            CTSL = value
            If CTSL >= 0 Then
                ' The Heading setter sets the arrows and places the line on the copy near the heading.
                Heading = myheading
            Else
                ' With no course, both arrows are dimmed and the course line is collapsed to x 0
                ' and hidden.
                LeftArrow.Opacity = 0.1
                RightArrow.Opacity = 0.1
                Try
                    If Not UpdateFirst Then
                        Dim t As Integer = Cdial.Children.Count
                        Dim ctsline As Object = Cdial.Children(t - 1)
                        ctsline.X1 = 0
                        ctsline.X2 = 0
                        ctsline.opacity = 0
                    End If
                Catch
                End Try
            End If
        End Set
    End Property

    Sub CreateDialMarks()
        ' The dial is built only once, unless nightmode sets the flag again.
        If Not UpdateFirst Then Exit Sub
        Me.FontFamily = PribeRex.Activate.GlobalFont
        Cdial.Children.Clear()
        Dim sp As System.Drawing.Point
        Dim ctsline As Shapes.Line
        ' Degree d sits at x = 5d + 200. The strip runs from -30 to 390 so that marks near north
        ' exist on both sides of 0/360. That gives 43 main ticks, each with one shorter tick 25 px
        ' (5 degrees) to its right.
        For n As Integer = -30 To 390 Step 10 'main indicators
            Dim tl As New Shapes.Line
            tl.X1 = (n + 40) * 5
            tl.X2 = tl.X1
            tl.Y1 = 100
            tl.Y2 = 180
            If isnight Then tl.Stroke = Brushes.DarkOrange Else tl.Stroke = Brushes.White
            tl.StrokeThickness = 6
            Cdial.Children.Add(tl)
            For x As Integer = 1 To 1  'inner indicators
                Dim ti As New Shapes.Line
                ti.X1 = tl.X1 + (25 * x)
                ti.X2 = ti.X1
                ti.Y1 = 110
                ti.Y2 = 180
                If isnight Then ti.Stroke = Brushes.DarkOrange Else ti.Stroke = Brushes.White
                ti.StrokeThickness = 4
                Cdial.Children.Add(ti)
            Next x
        Next n

        Dim TextBrush = New System.Windows.Media.SolidColorBrush
        If isnight Then TextBrush = Brushes.DarkOrange Else TextBrush = Brushes.White
        For z As Integer = -30 To 390 Step 30 'main indicator labels (30 degrees)
            Dim z2 As Integer = z
            ' Label text is wrapped into 0..360, so -30 reads 330 and 390 reads 30.
            If z2 > 360 Then
                z2 = z2 - 360
            End If
            If z2 < 0 Then
                z2 = z2 + 360
            End If
            sp.X = (z + 40) * 5 'xcoord
            sp.Y = 68 'from bottom of canvas
            Dim Ltext As String, TextSize As Integer
            Select Case z2
                Case 0, 360 : Ltext = "N" : TextSize = 60
                Case 90 : Ltext = "E" : TextSize = 60
                Case 180 : Ltext = "S" : TextSize = 60
                Case 270 : Ltext = "W" : TextSize = 60
                Case Else : Ltext = Format(z2, "0") : TextSize = 45
            End Select
            MakeLabel(Ltext, 0, sp, TextSize, Cdial, TextBrush)
        Next

        'draw CTS line
        ctsline = New Shapes.Line
        ' The course line must be added last, because the placement code takes the canvas's last
        ' child to be this line.
        ctsline.Stroke = Brushes.Goldenrod : ctsline.StrokeThickness = 5
        ctsline.X1 = 0 : ctsline.X2 = 0 : ctsline.Y2 = 180 'start off screen
        ctsline.Name = "CTSline"
        Cdial.Children.Add(ctsline)
        UpdateFirst = False
    End Sub

    Property nightmode() As Boolean
        Get
            Return isnight
        End Get
        Set(value As Boolean)
            isnight = value
            If isnight Then
                Border1.BorderBrush.Opacity = 0.5
                Border2.BorderBrush.Opacity = 0.5
            Else
                Border1.BorderBrush.Opacity = 1
                Border2.BorderBrush.Opacity = 1
            End If
            ' Setting the flag again makes CreateDialMarks redraw in the new colours. The rebuilt
            ' course line sits at x 0 until Heading or CTS places it again.
            UpdateFirst = True
            CreateDialMarks()
        End Set
    End Property
    Property Heading() As Single
        Get
            Return myheading
        End Get
        Set(value As Single)
            myheading = value
            Dim t As New Thickness
            ' Shifting the canvas left by 5 × heading + 23 keeps the heading's mark at x 177
            ' within the control. For example, heading 90 has its mark at 650 and the canvas moves
            ' by -473.
            t.Left = -DegreeLoc(myheading)
            Cdial.Margin = t
            ' Positive delta means the heading is clockwise of the course, so turn left. Across
            ' north the short way round is taken: for CTS 50 and heading 350, delta 300 becomes
            ' -60, which means turn right.
            Dim delta As Single = myheading - CTSL
            If delta > 180 Then
                delta = delta - 360
            ElseIf delta < -180 Then
                delta = delta + 360
            End If
            If CTSL >= 0 Then
                If delta > 2 Then
                    LeftArrow.Opacity = 1
                    RightArrow.Opacity = 0.1
                ElseIf delta < -2 Then
                    LeftArrow.Opacity = 0.1
                    RightArrow.Opacity = 1
                Else
                    LeftArrow.Opacity = 0.1 : RightArrow.Opacity = 0.1
                End If
                ' Near north, the course line is drawn on the copy of the dial on the same side as
                ' the heading. CTS 10 with heading 350 goes to 370, at x 2050. CTS 340 with
                ' heading 10 goes to -20, at x 100.
                If Heading >= 330 And CTSL <= 30 Then
                    PlaceCTSHigh()
                ElseIf CTSL > 330 And Heading < 30 Then
                    PlaceCTSLow()
                Else : PlaceCTSNormal()
                End If
            End If
        End Set
    End Property
    Sub PlaceCTSHigh()
        'handle 0 crossing
        Try
            If Not UpdateFirst Then
                ' The course line is reached as the canvas's last child through late binding, and
                ' any failure is silently ignored.
                Dim t As Integer = Cdial.Children.Count
                Dim ctsline As Object = Cdial.Children(t - 1)
                ctsline.X1 = (CTSL + 360) * 5 + 200
                ctsline.X2 = (CTSL + 360) * 5 + 200
                ctsline.opacity = 1
            End If
        Catch
        End Try
    End Sub
    Sub PlaceCTSLow()
        'handle 0 crossing
        Try
            If Not UpdateFirst Then
                Dim t As Integer = Cdial.Children.Count
                Dim ctsline As Object = Cdial.Children(t - 1)
                ctsline.X1 = (CTSL - 360) * 5 + 200
                ctsline.X2 = (CTSL - 360) * 5 + 200
                ctsline.opacity = 1
            End If
        Catch
        End Try
    End Sub
    Sub PlaceCTSNormal()
        Try
            If Not UpdateFirst Then
                Dim t As Integer = Cdial.Children.Count
                Dim ctsline As Object = Cdial.Children(t - 1)
                ' Maps the course straight onto the dial, so CTS 90 lands at x 650.
                ctsline.X1 = CTSL * 5 + 200
                ctsline.X2 = CTSL * 5 + 200
                ctsline.opacity = 1
            End If
        Catch
        End Try
    End Sub
    Function DegreeLoc(ByVal ang As Single) As Single
        ' Wraps only one turn in each direction, so 370 becomes 10, which gives x 73.
        If ang > 360 Then ang = ang - 360
        If ang < 0 Then ang = ang + 360
        Return ang * 5 + 23
    End Function
    Private Sub SmallCompass_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ' Applies the shared font once the control is loaded, as CreateDialMarks also does on each
        ' build.
        Me.FontFamily = PribeRex.Activate.GlobalFont
    End Sub
End Class
