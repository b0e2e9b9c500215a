' Draws and drives an engine tachometer: a dial of arcs, ticks and numbers built on DialFace, a
' needle turned by RPM, and text readouts for fuel flow, fuel economy and engine hours. The
' dial-shape setters clamp their input, set Dialchange and call drawpointer. drawpointer rebuilds
' the whole dial through CreateNewTachDial only while Dialchange is set, then moves the needle.
' The readings (RPM, LpH, Hours, BoatSpeed, or Data for all of them at once) update only the
' needle and the labels. Volunits sets isMetric, which SpeedUnits reads when it picks the unit
' labels, so set Volunits first.
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Media.Effects
Imports System.Windows.Shapes

Partial Public Class TachW
    ''' <summary>
    ''' Multiplies litres to give US gallons, e.g. 10 L/H shows as 2.6 GPH.
    ''' </summary>
    Const GallonsPerLiter As Double = 0.2642
    ''' <summary>
    ''' Selects the engine: 1 port, 2 starboard, any other value the main engine. Datasource sets
    ''' it, and the Data setter reads it to pick which readings to copy.
    ''' </summary>
    Private MPS As Integer = 0
    Private MaxRevsL As Integer = 4000
    Private RedlineL As Integer = 3500
    Private MajorDivsL As Integer = 4
    Private BigTicsPerDivL As Integer = 2
    Private ArcDegreesL As Integer = 270
    Private isMetric As Boolean = False
    Private MySpeedUnits As String = ""
    Private myVolunits As String = ""
    Private myDataType As Integer = IS_Tach

    ''' <summary>
    ''' When True, the next drawpointer call clears DialFace and redraws it. It stays True while
    ''' drawpointer returns early.
    ''' </summary>
    Private Dialchange As Boolean = False

    Private Const JLeft As Integer = -1
    Private Const JRight As Integer = 1
    Private Const JMid As Integer = 0

    Public Property DataType As Integer
        Set(ByVal value As Integer)
            myDataType = value
        End Set
        Get
            Return myDataType
        End Get
    End Property

    ''' <summary>
    ''' The current economy figure from MPG, in the units chosen by Volunits and SpeedUnits.
    ''' </summary>
    ReadOnly Property FuelUse As Single
        Get
            Return MPG()
        End Get
    End Property

    Public Property BigTicsPerDiv As Integer
        Get
            Return BigTicsPerDivL
        End Get
        Set(ByVal value As Integer)
            ' This setter sets Dialchange but does not call drawpointer, so the new value shows on
            ' the next drawpointer call.
            BigTicsPerDivL = value
            Dialchange = True
        End Set
    End Property

    Public Property SpeedUnits As String
        Get
            Return MySpeedUnits
        End Get
        Set(ByVal value As String)
            MySpeedUnits = value
            ' "M/S" gives distance in kilometres. Other units give "MPG" when not metric. isMetric
            ' is read here, so Volunits must already be set.
            Select Case value
                Case "M/S"
                    If isMetric Then
                        Label4.ShowText = "L/H"
                        Label3.ShowText = "Km/L"
                    Else
                        Label4.ShowText = "GPH"
                        Label3.ShowText = "Km/Gal"
                    End If
                Case Else
                    If isMetric Then
                        Label4.ShowText = "L/H"
                        Label3.ShowText = "L/G"
                    Else
                        Label4.ShowText = "GPH"
                        Label3.ShowText = "MPG"
                    End If
            End Select
            UpdateLabels()
        End Set
    End Property

    Public Property Volunits As String
        Get
            Return myVolunits
        End Get
        Set(ByVal value As String)
            ' determine if L/H or Gph
            myVolunits = value
            ' Only the exact text "Liters" selects metric. The labels are not refreshed here.
            If myVolunits = "Liters" Then
                isMetric = True
            Else
                isMetric = False
            End If
        End Set
    End Property


    ''' <summary>
    ''' Digits dropped from the dial numbers. NumZeros keeps it in 0..3 and RPMmultL follows it.
    ''' </summary>
    Dim NumZerosL As Integer = 1
    Dim RPMmultL As Single = 0.01!
    Dim LPHL As Single = 0.0!
    Dim HoursL As Single = 0.0!
    Dim speedL As Single = 0.0!

    Public Property NumZeros() As Integer
        Get
            Return NumZerosL
        End Get
        Set(ByVal value As Integer)
            NumZerosL = value
            If NumZerosL < 0 Then NumZerosL = 0
            If NumZerosL > 3 Then NumZerosL = 3
            ' RPMmultL scales the dial numbers to match MultLabel, e.g. NumZeros 1 gives 0.01, so
            ' 3500 RPM is printed as 35 under "RPM x 100".
            Select Case NumZerosL
                Case 0
                    RPMmultL = 0.001!
                    MultLabel.ShowText = "RPM x 1000"
                Case 1
                    RPMmultL = 0.01!
                    MultLabel.ShowText = "RPM x 100"
                Case 2
                    RPMmultL = 0.1!
                    MultLabel.ShowText = "RPM x 10"
                Case 3
                    RPMmultL = 1.0!
                    MultLabel.ShowText = "RPM"
                Case Else
            End Select
            ' The dial numbers depend on RPMmultL, but no redraw is called here. The change shows
            ' on the next drawpointer call.
            Dialchange = True

        End Set
    End Property

    Public Property MaxRevs() As Integer
        Get
            Return MaxRevsL
        End Get
        Set(ByVal value As Integer)
            MaxRevsL = value
            ' Kept in 1000..8000. drawpointer divides by this value to place the needle.
            If MaxRevsL < 1000 Then MaxRevsL = 1000
            If MaxRevsL > 8000 Then MaxRevsL = 8000
            Dialchange = True
            drawpointer()
        End Set
    End Property

    Public Property Redline() As Integer
        Get
            Return RedlineL
        End Get
        Set(ByVal value As Integer)
            ' Not clamped. The red band runs from this value to MaxRevs on the dial.
            RedlineL = value
            Dialchange = True
            drawpointer()
        End Set
    End Property

    Public Property MajorDivs() As Integer
        Get
            Return MajorDivsL
        End Get
        Set(ByVal value As Integer)
            MajorDivsL = value
            If MajorDivsL < 1 Then MajorDivsL = 1
            If MajorDivsL > 16 Then MajorDivsL = 16
            Dialchange = True
            drawpointer()
        End Set
    End Property

    Dim TicsPerDivL As Integer = 10

    Public Property TicsPerDiv() As Integer
        Get
            Return TicsPerDivL

        End Get
        Set(ByVal value As Integer)
            TicsPerDivL = value
            ' Kept in 0..30. Values 0 and 1 both draw no minor ticks, because CreateNewTachDial
            ' needs more than 1.
            If TicsPerDivL < 0 Then TicsPerDivL = 0
            If TicsPerDivL > 30 Then TicsPerDivL = 30
            Dialchange = True
            drawpointer()

        End Set
    End Property

    Public Property ArcDegrees() As Integer
        Get
            Return ArcDegreesL
        End Get
        Set(ByVal value As Integer)
            ArcDegreesL = value
            ' Kept in 30..360. The dial is centred on 12 o'clock, so 270 spans -135 to +135
            ' degrees.
            If ArcDegreesL < 30 Then ArcDegreesL = 30
            If ArcDegreesL > 360 Then ArcDegreesL = 360
            Dialchange = True
            drawpointer()

        End Set
    End Property


    Public Sub UpdateLabels()
        ' A value of -1 or below means no reading, and both fuel labels show "--". Any higher
        ' value, even -0.5, is formatted.
        If LPHL > -1.0! Then
            If isMetric Then
                LR.ShowText = Format(LPHL, "#0.0")
            Else
                LR.ShowText = Format(LPHL * GallonsPerLiter, "#0.0")
            End If
            ' The economy label uses MPG, which needs speedL and LPHL, so it is refreshed whenever
            ' either of them changes.
            LL.ShowText = Format(MPG(), "0.00")
        Else
            LR.ShowText = "--"
            LL.ShowText = "--"
        End If
        ' Same no-reading rule as fuel, e.g. 12.3 hours shows as "0012.3".
        If HoursL > -1.0! Then
            EngHours1.ShowText = Format(HoursL, "0000.0")
        Else
            EngHours1.ShowText = "----"
        End If
    End Sub

    Public Sub drawpointer()
        ' Nothing is drawn until DialFace has been laid out to at least 20 units high, or while
        ' the library is not activated. In that case Dialchange stays set for a later call.
        If DialFace.ActualHeight < 20 Then Return
        If Activate.LibActivated = False Then Return
        If Dialchange Then
            ' The dial is always drawn at 920 units with a minimum of 0 RPM. This matches the
            ' needle formula below, which also starts at 0.
            CreateNewTachDial(920.0!, ArcDegreesL, MajorDivsL, BigTicsPerDivL, TicsPerDivL, 0, MaxRevsL, RedlineL, RPMmultL, isNight)
            Dialchange = False
        End If

        Dim dangle As Single
        ' Maps 0..MaxRevs onto -Arc/2..+Arc/2, e.g. 2000 of 4000 RPM on 270 degrees gives
        ' 0.5*270-135 = 0, straight up. The value is not clamped, so RPM above MaxRevs turns the
        ' needle past the end of the arc.
        dangle = (RPML / MaxRevsL) * ArcDegreesL - (ArcDegreesL * 0.5)
        Pointer1.PointAngle = dangle

    End Sub

    ''' <summary>
    ''' Kept as Single so that the Data setter can copy readings without rounding. The Integer
    ''' getter rounds it.
    ''' </summary>
    Dim RPML As Single

    Public Property RPM() As Integer
        Get
            Return RPML
        End Get
        Set(ByVal value As Integer)
            RPML = value
            drawpointer()
        End Set
    End Property

    Public Property Hours As Single
        Get
            Return HoursL
        End Get
        Set(ByVal value As Single)
            HoursL = value
            UpdateLabels()
        End Set
    End Property

    Public Property LpH() As Single
        Get
            Return LPHL
        End Get
        Set(ByVal value As Single)
            LPHL = value
            UpdateLabels()
        End Set
    End Property

    Dim isNight As Boolean = False
    Public Property NightMode As Boolean
        Get
            Return isNight
        End Get
        Set(value As Boolean)
            ' Acts only on a real change. It forces a full dial redraw because the tick colours
            ' and the accent arc and ring depend on night mode.
            If isNight <> value Then
                isNight = value
                LL.NightMode = value
                LR.NightMode = value
                EngHours1.NightMode = value
                EngLabel.NightMode = value
                MultLabel.NightMode = value
                Label3.NightMode = isNight
                Label4.NightMode = isNight
                If isNight Then
                    ' Halves the border and logo opacity at night. Day mode restores full opacity.
                    Border1.BorderBrush.Opacity = 0.5!
                    Border2.BorderBrush.Opacity = 0.5!
                    Border3.BorderBrush.Opacity = 0.5!
                    Logo.Opacity = 0.5!
                Else
                    Border1.BorderBrush.Opacity = 1.0!
                    Border2.BorderBrush.Opacity = 1.0!
                    Border3.BorderBrush.Opacity = 1.0!
                    Logo.Opacity = 1.0!
                End If
                Dialchange = True
                drawpointer()
                UpdateLabels()
            End If
        End Set
    End Property

    Public Property Datasource As Integer
        Get
            Return MPS
        End Get
        Set(ByVal value As Integer)
            MPS = value
            Select Case MPS
                Case 1
                    EngLabel.ShowText = My.Resources.strings.Tach_PortLabel
                Case 2
                    EngLabel.ShowText = My.Resources.strings.Tach_StbdLabel
                Case Else
                    EngLabel.ShowText = My.Resources.strings.Tach_MainLabel
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Returns distance per unit of fuel. 0 fuel flow returns 0 instead of dividing, and any
    ''' exception from the helper conversions also returns 0.
    ''' </summary>
    Private Function MPG() As Single
        If LPHL = 0 Then
            Return 0
        Else
            Try
                If isMetric Then
                    Return SCommonStuff.KMHperMS(speedL) / LPHL
                ElseIf MySpeedUnits = "M/S" Then
                    Return SCommonStuff.KMHperMS(speedL) / (LPHL * GallonsPerLiter)
                ElseIf MySpeedUnits = "Knots" Then
                    Return SCommonStuff.KnotsFromMS(speedL) / (LPHL * GallonsPerLiter)
                Else
                    ' 2.237 miles per hour per metre per second.
                    Return speedL * 2.237 / (LPHL * GallonsPerLiter)
                End If
            Catch ex As Exception
                Return 0.0
            End Try
        End If

    End Function

    Public Property BoatSpeed() As Single
        Get
            Return speedL
        End Get
        Set(ByVal value As Single)
            speedL = value
            UpdateLabels()
        End Set
    End Property

    ''' <summary>
    ''' Clears DialFace and rebuilds it from parts: a red band from Redline to Max, tick marks for
    ''' each major division with its number, and, by day only, an accent arc and an outer ring.
    ''' Points are placed about (radius, radius). The y value from PolarToRect is subtracted because
    ''' screen y grows downward.
    ''' </summary>
    Public Sub CreateNewTachDial(ByVal Size As Single, ByVal ArcDegrees As Integer, ByVal MajorDiv As Integer, ByVal BigTicsPerDiv As Integer,
                           ByVal TicsPerDiv As Integer, ByVal Min As Integer, ByVal Max As Integer, ByVal Redline As Integer, ByVal RPMmult As Single, ByVal isnight As Boolean)
        ' Worksspace for drawing polars
        Dim radius As Single = Size * 0.5!
        If radius < 20 Then Return
        DialFace.Children.Clear()

        Dim px, py, divangle, xr, yr As Single
        Dim theta As Double
        ' Radius of dial face with major div ticks
        Dim tr As Single = Size * 0.32
        ' DialFace has already been cleared, so a Max of 0 leaves an empty face.
        If Max = 0 Then Return
        ' Degree of arc per RPM
        Dim rpmspan As Single = ArcDegrees / (Max - Min)
        Dim rangesize As Single = (Max - Redline) * rpmspan
        ' The angle where the red band starts, e.g. 3500*0.0675-135 = 101.25, stored as the
        ' Integer 101. rangesize is then 500*0.0675 = 33.75 degrees.
        Dim zerodeg As Integer = Redline * rpmspan - ArcDegrees * 0.5
        Dim q1, q2 As Integer
        Dim RedlineArc As New Polyline
        ' 11 points spaced along the band, drawn just outside the tick ring (tr*1.08) as a
        ' 40-unit-wide stroke.
        For q1 = 0 To 10
            ' theta of the poly point in degrees
            Dim fq As Double = q1 / 10.0
            theta = zerodeg + (fq * rangesize)
            common.PolarToRect(tr * 1.08, theta, xr, yr)
            Dim q As New Point
            q.X = xr + radius
            q.Y = radius - yr
            RedlineArc.Points.Add(q)
        Next
        RedlineArc.Stroke = Brushes.Red
        RedlineArc.StrokeThickness = 40
        DialFace.Children.Add(RedlineArc)

        Dim mline As New Line
        ' Degree of arc per Major div
        Dim degreesin As Single = ArcDegrees / (MajorDiv)
        For q1 = 0 To MajorDiv
            divangle = (degreesin * q1) - ArcDegrees * 0.5
            ' minor divisions
            If TicsPerDiv > 1 Then
                For q2 = 1 To TicsPerDiv - 1
                    ' The last major tick has no division after it, so its in-between ticks are
                    ' skipped.
                    If q1 >= MajorDiv Then Continue For
                    common.PolarToRect(tr, divangle + q2 * degreesin / TicsPerDiv, xr, yr)
                    ' Minor ticks run from tr out to tr*1.15 and are 5 units wide. The larger
                    ' in-between ticks and the major ticks reach tr*1.22 and are 12 units wide.
                    common.PolarToRect(tr * 1.15, divangle + q2 * degreesin / TicsPerDiv, px, py)

                    mline = New Line
                    mline.X1 = xr + radius
                    mline.X2 = px + radius
                    mline.Y1 = radius - yr
                    mline.Y2 = radius - py

                    If isnight Then
                        mline.Stroke = Brushes.DarkOrange
                    Else
                        mline.Stroke = Brushes.White
                    End If
                    mline.StrokeThickness = 5
                    DialFace.Children.Add(mline)
                Next
            End If

            If BigTicsPerDiv > 1 Then
                For q2 = 1 To BigTicsPerDiv - 1
                    If q1 >= MajorDiv Then Continue For
                    common.PolarToRect(tr, divangle + q2 * degreesin / BigTicsPerDiv, xr, yr)
                    common.PolarToRect(tr * 1.22, divangle + q2 * degreesin / BigTicsPerDiv, px, py)

                    mline = New Line
                    mline.X1 = xr + radius
                    mline.X2 = px + radius
                    mline.Y1 = radius - yr
                    mline.Y2 = radius - py

                    If isnight Then
                        mline.Stroke = Brushes.DarkOrange
                    Else
                        mline.Stroke = Brushes.White
                    End If
                    mline.StrokeThickness = 12
                    DialFace.Children.Add(mline)
                Next
            End If

            common.PolarToRect(tr, divangle, xr, yr)
            common.PolarToRect(tr * 1.22, divangle, px, py)

            mline = New Line
            mline.X1 = xr + radius
            mline.X2 = px + radius
            mline.Y1 = radius - yr
            mline.Y2 = radius - py

            If isnight Then
                mline.Stroke = Brushes.DarkOrange
            Else
                mline.Stroke = Brushes.White
            End If
            mline.StrokeThickness = 12
            DialFace.Children.Add(mline)

            ' draw the RPM label
            common.PolarToRect(tr * 1.35, divangle, px, py)
            Dim q As System.Drawing.Point
            q.X = CInt(px + radius)
            q.Y = CInt(radius - py)
            ' The number for this tick, e.g. q1=2 with Max 4000, MajorDiv 4 and RPMmult 0.01 gives
            ' 2*4000*0.01/4 = "20". It is coloured with the same brush as the tick.
            common.MakeLabel(Format(q1 * (Max - Min) * RPMmult / MajorDiv, "0.#"), 0, q, 55.0!, DialFace, mline.Stroke)
        Next


        If Not isnight Then
            Dim ElipseLine As New Polyline
            Dim ring As Ellipse
            Dim margign As Thickness

            ' Poly curves as more detailed arcs
            For q1 = 0 To 30
                ' 31 points spread evenly over the arc, drawn along the inner edge of the ticks.
                theta = q1 / 30.0
                common.PolarToRect(tr, -ArcDegreesL * 0.5 + theta * ArcDegreesL, xr, yr)
                Dim QPoint As New Point
                QPoint.X = xr + radius
                QPoint.Y = radius - yr
                ElipseLine.Points.Add(QPoint)
            Next
            ElipseLine.Stroke = Activate.MyAccent
            ElipseLine.StrokeThickness = 10
            DialFace.Children.Add(ElipseLine)

            ' A full circle the size of the dial, drawn by day only, like the arc above.
            ring = New Ellipse
            margign.Top = 0
            margign.Left = 0
            ring.Margin = margign
            ring.Width = Size
            ring.Height = Size
            ring.Stroke = Activate.MyAccent
            ring.StrokeThickness = 10
            DialFace.Children.Add(ring)
        End If
    End Sub


    Dim mydata As common.Idata ' Copies of websource data removes one layer of indirection
    Public Property Data() As common.Idata
        Get
            Return mydata
        End Get
        Set(ByVal value As common.Idata)
            mydata = value
            ' Only 0 and 1 take port values, and 2 takes starboard. Any other Datasource leaves
            ' RPM, fuel and hours unchanged, though speed is still updated.
            Select Case MPS
                Case 0, 1
                    RPML = mydata.RPMPort
                    ' The source fuel rate is scaled by 1000 and then treated as litres per hour
                    ' throughout.
                    LPHL = mydata.FuelRatePort * 1000.0
                    HoursL = mydata.HoursPort
                Case 2
                    RPML = mydata.RPMStbd
                    LPHL = mydata.FuelRateStbd * 1000.0
                    HoursL = mydata.HoursStbd
            End Select
            speedL = mydata.STW
            ' The fields were written directly above, so there is one redraw for the whole update
            ' instead of one for each property setter.
            drawpointer()
            UpdateLabels()
        End Set
    End Property

    Private Sub UserControl_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ' Forces a dial build once the control is loaded, since calls made before layout return
        ' before drawing.
        Dialchange = True
        drawpointer()
    End Sub
End Class
