' A WPF speedometer control that draws a numbered dial on DialFace, turns SpeedPoint to the
' current speed and Tspeed to a target speed, and shows max, average, trip and odometer readouts.
' The scale setters and NightMode set Dialchange, and drawpointer rebuilds the dial face once
' through CreateNewSpeedDial before it places the needles. BoatSpeed records new maxima in MyODO
' and can rescale the dial when AutoScale is on. Loaded restores the recorded max from
' My.Settings, and Unloaded writes the ODO values back and saves them. The trip and average reset
' buttons only raise events, so the host does the actual reset.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Shapes

Public Class SpeedoW
    Inherits UserControl

    ''' <summary>
    ''' Holds the recorded max speed and the trip and average values saved on unload; ODOset can
    ''' replace it.
    ''' </summary>
    Private MyODO As New ODO
    Private MaxSpeedL As Integer = 5
    Private MajorDivsL As Integer = 5
    Private BigTicsPerDivL As Integer = 1
    Private ArcDegreesL As Integer = 270
    Private TargetSpeedL As New Single
    Private LastTarget As New Single
    Private TicsPerDivL As Integer = 5
    Private speedL As New Single
    Private LastSpeed As New Single
    Private isNight As Boolean
    Private penwidth As Single
    ''' <summary>
    ''' Dirty flag for the dial face: drawpointer rebuilds the ticks and numbers only while it is
    ''' True, then clears it.
    ''' </summary>
    Private Dialchange As New Boolean
    Private AutoScaleL As Boolean = False
    Private speedUnitsL As String = ""
    Private SpeedMultL As Single = 1
    Private distmultL As Single = 1
    Private myDataType As Integer = IS_Speed
    Private MeSlave As Boolean = False
    ''' <summary>
    ''' A value of -1 here and in the next two fields means no reading, and the readouts show "--"
    ''' or are hidden.
    ''' </summary>
    Private TripDistL As Double = -1
    Private OdoDistL As Double = -1
    Private AVGspeedl As Single = -1
    Private isSOGL As Boolean = False
    Const JLeft As Integer = -1
    Const JRight As Integer = 1
    Const JMid As Integer = 0
    Private mydata As common.Idata = Nothing


    Public Event ResetTripHit()
    Public Event ResetAVGhit()
    Property DataType() As Integer
        Get
            Return myDataType
        End Get
        Set(ByVal value As Integer)
            myDataType = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the recorded max to the current speed, not to zero. Clearing LastSpeed stops the next
    ''' nonzero BoatSpeed from being skipped as unchanged. Unlike ResetMax_Click, it does not
    ''' rescale.
    ''' </summary>
    Sub MaxReset()
        MyODO.MaxSpeedHit = speedL
        MaxShow.ShowText = Format(MyODO.MaxSpeedHit, "0.0")
        LastSpeed = 0
    End Sub

    ''' <summary>
    ''' Only the exact strings "Knots" and "MPH" are matched, and any other value is treated as m/s.
    ''' The label variant is chosen from isSOG at the moment this is set, so set isSOG first;
    ''' changing isSOG later does not refresh UnitLabel.
    ''' </summary>
    Property SpeedUnits() As String 'Sets the speed units to display

        Get
            Return speedUnitsL
        End Get
        Set(ByVal value As String)
            speedUnitsL = value
            If speedUnitsL = "Knots" Then 'Knots
                SpeedMultL = 1

                If isSOGL Then
                    UnitLabel.ShowText = My.Resources.strings.SOGknots
                Else
                    UnitLabel.ShowText = My.Resources.strings.SpeedKnots
                End If

                TripLabel.ShowText = My.Resources.strings.TripNM
                distmultL = 1
            ElseIf speedUnitsL = "MPH" Then 'MPH
                SpeedMultL = 1

                If isSOGL Then
                    UnitLabel.ShowText = My.Resources.strings.SOGmph
                Else
                    UnitLabel.ShowText = My.Resources.strings.SpeedMPH
                End If

                TripLabel.ShowText = My.Resources.strings.TripMiles
                distmultL = 1
            Else 'm/s
                SpeedMultL = 1
                If isSOGL Then
                    UnitLabel.ShowText = My.Resources.strings.SOGms
                Else
                    UnitLabel.ShowText = My.Resources.strings.SpeedMS
                End If

                TripLabel.ShowText = My.Resources.strings.TripKm
                distmultL = 3.6

            End If

        End Set
    End Property


    Property isSOG() As Boolean
        Get
            Return isSOGL
        End Get
        Set(value As Boolean)
            isSOGL = value
        End Set
    End Property

    ''' <summary>
    ''' Picks the smallest range on the fixed ladder 2, 5, 10, 16, 20, 25, 40 that covers max. For
    ''' example, 12.3 gives a 16 dial with 8 divisions, each split into 4 ticks. Anything above 25
    ''' gets the 40 dial. The MaxSpeed, MajorDivs and TicsPerDiv setters each call drawpointer, so
    ''' one rescale rebuilds the face more than once.
    ''' </summary>
    Private Sub AutoRescale(ByVal max As Single)

        Dim scale As Single = max

        ' The branches are tested in order, so a boundary value such as exactly 5 lands in the
        ' lower band (the 5 dial). Zero and negative values get the 2 dial.
        If scale <= 2 Then
            MaxSpeed = 2
            MajorDivs = 2
            BigTicsPerDiv = 2
            TicsPerDiv = 10
        ElseIf scale >= 2 And scale <= 5 Then
            MaxSpeed = 5
            MajorDivs = 5
            BigTicsPerDiv = 2
            TicsPerDiv = 10
        ElseIf scale >= 5 And scale <= 10 Then
            MaxSpeed = 10
            MajorDivs = 10
            BigTicsPerDiv = 0
            TicsPerDiv = 5
        ElseIf scale >= 10 And scale <= 16 Then
            MaxSpeed = 16
            MajorDivs = 8
            BigTicsPerDiv = 2
            TicsPerDiv = 4
        ElseIf scale >= 16 And scale <= 20 Then
            MaxSpeed = 20
            MajorDivs = 4
            BigTicsPerDiv = 5
            TicsPerDiv = 10
        ElseIf scale >= 20 And scale <= 25 Then
            MaxSpeed = 25
            MajorDivs = 5
            BigTicsPerDiv = 5
            TicsPerDiv = 10
        Else
            MaxSpeed = 40
            MajorDivs = 8
            BigTicsPerDiv = 0
            TicsPerDiv = 5
        End If

        Dialchange = True
        drawpointer()

    End Sub

    ''' <summary>
    ''' Turning this on only flags the face for a rebuild. The rescale itself happens on the next
    ''' new max speed, or on a target above MaxSpeed.
    ''' </summary>
    Property AutoScale() As Boolean
        Get
            AutoScale = AutoScaleL
        End Get
        Set(ByVal value As Boolean)
            AutoScaleL = value
            If AutoScale Then
                Dialchange = True
            End If
        End Set
    End Property


    Property ODOset() As ODO 'Input/output for the ODO object 
        Get
            ODOset = MyODO
        End Get
        Set(ByVal value As ODO)
            MyODO = value
        End Set
    End Property

    ''' <summary>
    ''' Values outside 0 to 200 are ignored, and values below 2 are raised to 2. Setting this also
    ''' picks the division layout, using the same table as AutoRescale.
    ''' </summary>
    Property MaxSpeed() As Integer
        Get
            MaxSpeed = MaxSpeedL

        End Get
        Set(ByVal value As Integer) 'set max speed 

            If value < 0 Or value > 200 Then Return

            MaxSpeedL = value

            If MaxSpeedL < 2 Then MaxSpeedL = 2
            ' Select Case takes the first matching case, so 5 uses "2 To 5" and 10 uses "5 To 10".
            Select Case MaxSpeedL
                Case Is <= 2
                    MajorDivs = 2
                    BigTicsPerDiv = 2
                    TicsPerDiv = 10
                Case 2 To 5
                    MajorDivs = 5
                    BigTicsPerDiv = 2
                    TicsPerDiv = 10
                Case 5 To 10
                    MajorDivs = 10
                    BigTicsPerDiv = 0
                    TicsPerDiv = 5
                Case 10 To 16
                    MajorDivs = 8
                    BigTicsPerDiv = 2
                    TicsPerDiv = 4
                Case 16 To 20
                    MajorDivs = 4
                    BigTicsPerDiv = 5
                    TicsPerDiv = 10
                Case 20 To 25
                    MajorDivs = 5
                    BigTicsPerDiv = 5
                    TicsPerDiv = 10
                Case Else
                    MajorDivs = 8
                    BigTicsPerDiv = 0
                    TicsPerDiv = 5
            End Select

            Dialchange = True
            drawpointer()

        End Set
    End Property

    ''' <summary>
    ''' This setter does not call drawpointer, so the change appears on the next redraw. A value of
    ''' 0 or 1 draws no extra heavy ticks, because CreateNewSpeedDial needs more than 1.
    ''' </summary>
    Property BigTicsPerDiv() As Integer
        Get
            BigTicsPerDiv = BigTicsPerDivL
        End Get
        Set(ByVal value As Integer)             'set Big Tic marks per major division
            BigTicsPerDivL = value
            Dialchange = True
        End Set
    End Property

    Property MajorDivs() As Integer         'numbered major divisions on dial
        Get
            MajorDivs = MajorDivsL
        End Get
        Set(ByVal value As Integer)
            MajorDivsL = value
            If MajorDivsL < 1 Then MajorDivsL = 1
            If MajorDivsL > 16 Then MajorDivsL = 16

            Dialchange = True
            drawpointer()
        End Set
    End Property

    ''' <summary>
    ''' Clamped to 0 to 30. A value of n draws n-1 thin ticks inside each major division, for
    ''' example 5 gives 4.
    ''' </summary>
    Property TicsPerDiv() As Integer    'set smallest Tic mark divisions
        Get                             'normal tics done seperate from big tics
            TicsPerDiv = TicsPerDivL
        End Get
        Set(ByVal value As Integer)
            TicsPerDivL = value
            If TicsPerDivL < 0 Then TicsPerDivL = 0
            If TicsPerDivL > 30 Then TicsPerDivL = 30
            Dialchange = True
            drawpointer()
        End Set
    End Property

    ''' <summary>
    ''' Clamped to 30 to 360. The arc is centred on zero degrees, so 270 runs from -135 to +135.
    ''' </summary>
    Property ArcDegrees() As Integer    'degrees at start of arc clockwise to end of arc
        Get
            ArcDegrees = ArcDegreesL
        End Get
        Set(ByVal value As Integer)
            ArcDegreesL = value
            If ArcDegreesL < 30 Then ArcDegreesL = 30

            If ArcDegreesL > 360 Then ArcDegreesL = 360

            Dialchange = True
            drawpointer()
        End Set
    End Property


    ''' <summary>
    ''' Returns at once, drawing nothing, while the library is not activated. Dialchange stays set,
    ''' so the face is built on the first call after activation.
    ''' </summary>
    Sub drawpointer()

        If Not PribeRex.Activate.LibActivated Then Return

        If Dialchange And MajorDivsL > 0 Then

            ' The face is always built at 920 units with a minimum of 0.
            CreateNewSpeedDial(920, ArcDegreesL, MajorDivsL, BigTicsPerDivL, TicsPerDivL, 0, MaxSpeedL, isNight)
            Dialchange = False
        End If

        Dim myAngle As Single

        If speedL >= 0 Then
            ' Maps speed onto the arc. For example, 7.5 on a 10 dial with 270 degrees gives
            ' 7.5/10*270 - 135 = 67.5. The angle is not clamped, so a speed above MaxSpeed points
            ' past the end of the arc.
            myAngle = (speedL / MaxSpeedL * ArcDegreesL - ArcDegreesL * 0.5)
            SpeedPoint.PointAngle = myAngle
        Else
            ' A negative speed (BoatSpeed accepts down to -1) puts the needle at the start of the
            ' arc.
            myAngle = (0.0 / MaxSpeedL * ArcDegreesL - ArcDegreesL * 0.5)
            SpeedPoint.PointAngle = myAngle
        End If

        ' The target marker is shown only for targets above 0.1 and no higher than MaxSpeed;
        ' otherwise it is hidden by zero opacity.
        If TargetSpeedL > 0.1 And TargetSpeedL <= MaxSpeedL Then
            Tspeed.Opacity = 1.0
            Dim TargetAngle As Single = (TargetSpeedL / MaxSpeedL * ArcDegreesL) - (ArcDegreesL * 0.5)
            Tspeed.TargetAngle = TargetAngle
        Else
            Tspeed.Opacity = 0.0
        End If


    End Sub


    Property NightMode() As Boolean
        Get
            NightMode = isNight
        End Get
        Set(ByVal value As Boolean) 'set night mode

            ' Acts only on a real change, which avoids rebuilding the dial again. At night the
            ' ticks are DarkOrange and the accent arc and ring are left out.
            If isNight <> value Then

                isNight = value
                AvgShow.NightMode = value
                MaxShow.NightMode = value
                TripDist.NightMode = value
                TripLabel.NightMode = value
                UnitLabel.NightMode = value


                If isNight Then
                    Me.ResetAvg.Opacity = 0.5
                    Me.ResetMax.Opacity = 0.5
                    Me.ResetTrip.Opacity = 0.5
                    Me.Logo.Opacity = 0.5

                Else
                    Me.ResetAvg.Opacity = 1.0
                    Me.ResetMax.Opacity = 1.0
                    Me.ResetTrip.Opacity = 1.0
                    Me.Logo.Opacity = 1.0

                End If

                Label3.NightMode = isNight
                Label4.NightMode = isNight

                If isNight Then
                    Me.Border1.BorderBrush.Opacity = 0.5
                    Me.Border2.BorderBrush.Opacity = 0.5
                    Me.Border3.BorderBrush.Opacity = 0.5
                Else
                    Me.Border1.BorderBrush.Opacity = 1.0
                    Me.Border2.BorderBrush.Opacity = 1.0
                    Me.Border3.BorderBrush.Opacity = 1.0
                End If
                Dialchange = True
                drawpointer()

            End If

        End Set
    End Property

    ''' <summary>
    ''' Values outside -1 to 200 are ignored. A value equal to LastSpeed skips the redraw but is
    ''' still stored.
    ''' </summary>
    Property BoatSpeed() As Single 'set current speed
        Get
            BoatSpeed = speedL

        End Get
        Set(ByVal value As Single)
            If value < -1 Or value > 200 Then Return

            speedL = value

            If speedL = LastSpeed Then Return

            ' For example, with AutoScale on, a 10 dial and an old max of 9, a speed of 11.2
            ' records the new max and rescales to the 16 dial.
            If speedL > MyODO.MaxSpeedHit Then
                MyODO.MaxSpeedHit = speedL
                MaxShow.ShowText = Format(MyODO.MaxSpeedHit, "0.0")
                If AutoScaleL Then AutoRescale(speedL)
            End If

            drawpointer()

            LastSpeed = speedL

        End Set
    End Property

    ''' <summary>
    ''' The target is always stored, but the marker is redrawn only when it moves more than 0.1 from
    ''' the last drawn target. So 5.0 to 5.08 leaves the marker at 5.0.
    ''' </summary>
    Property TargetSpeed() As Single    'set target speed
        ' usage MyTargetSpeedo.Targetspeed = desired speed
        Get
            TargetSpeed = TargetSpeedL

        End Get
        Set(ByVal value As Single)
            TargetSpeedL = value
            ' The dial rescales for the target only when AutoScale is on and the target is above
            ' the current MaxSpeed.
            If TargetSpeedL > MaxSpeed Then
                If AutoScaleL Then AutoRescale(TargetSpeedL)
            End If

            If Math.Abs(TargetSpeedL - LastTarget) > 0.1 Then
                LastTarget = TargetSpeedL
                drawpointer()
            End If

        End Set
    End Property


    Property Trip() As Double
        Get
            Return TripDistL
        End Get
        Set(ByVal value As Double)
            TripDistL = value
            ' Zero shows "0.00" and negative values show "--". The format adds thousands
            ' separators, so 1234.5 shows as "1,234.50".
            If TripDistL >= 0 Then
                TripDist.ShowText = Format(TripDistL, "#,##0.00")
            Else
                TripDist.ShowText = "--"
            End If

        End Set
    End Property


    Property Odo2000() As Double
        Get
            Return OdoDistL
        End Get
        Set(ByVal value As Double)
            OdoDistL = value
            ' Zero or negative values hide the odometer readout instead of showing "--".
            If OdoDistL > 0 Then
                OdoDist.Visibility = Windows.Visibility.Visible
                OdoDist.ShowText = Format(OdoDistL, "0.0")
            Else
                OdoDist.Visibility = Windows.Visibility.Hidden
            End If
        End Set
    End Property

    Property AVGspeed() As Single
        Get
            Return AVGspeedl
        End Get
        Set(ByVal value As Single)
            AVGspeedl = value
            ' The same 0 to 200 range as BoatSpeed; outside it the readout shows "--", while 0
            ' shows "0.0".
            If AVGspeedl < 0 Or AVGspeedl > 200 Then
                AvgShow.ShowText = "--"
            Else
                AvgShow.ShowText = Format(AVGspeedl, "0.0")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Does the same as MaxReset, then rescales to the current speed when AutoScale is on.
    ''' </summary>
    Private Sub ResetMax_Click() Handles ResetMax.Click
        MyODO.MaxSpeedHit = speedL
        MaxShow.ShowText = Format(MyODO.MaxSpeedHit, "0.0")
        LastSpeed = 0
        ' With auto-scaling on, rescales to the current speed so the dial can shrink again after a
        ' reset.
        If AutoScaleL Then AutoRescale(speedL)

    End Sub

    ''' <summary>
    ''' Only the display is cleared here. The host does the real reset by handling ResetAVGhit.
    ''' </summary>
    Private Sub ResetAvg_Click() Handles ResetAvg.Click
        AvgShow.ShowText = "--"
        RaiseEvent ResetAVGhit()
    End Sub

    Private Sub ResetTrip_Click() Handles ResetTrip.Click
        RaiseEvent ResetTripHit()
    End Sub

    ''' <summary>
    ''' Restores the saved max and forces a full dial build, because scale settings applied earlier
    ''' may not have drawn anything.
    ''' </summary>
    Private Sub UserControl_Loaded(ByVal sender As Object, ByVal e As Windows.RoutedEventArgs) Handles Me.Loaded
        MyODO.MaxSpeedHit = My.Settings.odo_MaxSpeedHit
        Dialchange = True
        drawpointer()

    End Sub


    ''' <summary>
    ''' Clears DialFace and rebuilds it. Ticks start at radius 0.3*Size (276 for 920): thin ticks
    ''' reach 1.15 times that radius, heavy and major ticks 1.22, and numbers sit at 1.35.
    ''' PolarToRect results are shifted by the radius and Y is subtracted, because WPF's Y axis
    ''' points down. An exception in the tick loop ends it with no message, leaving what was already
    ''' added.
    ''' </summary>
    Sub CreateNewSpeedDial(ByVal Size As Single, ByVal ArcDegrees As Integer, ByVal MajorDiv As Integer, ByVal BigTicsPerDiv As Integer, ByVal TicsPerDiv As Integer, ByVal Min As Integer, ByVal Max As Integer, ByVal isnight As Boolean)

        If ArcDegrees = 0 Then Return
        'this creates a round dial face on the Photoface
        Dim px, py, a, b As Single
        Dim radiusC As Single = Size * 0.5 'get center of PhotoFace control
        Dim bigtic As Integer
        Dim smalltic As Integer
        If radiusC < 20 Then Return

        DialFace.Children.Clear()
        Dim lineG As New Line
        Dim tlength As Single
        Dim tickangle As Single

        'Do each major division(numbered on dial)
        'first get length of tics on each division

        tlength = Size * 0.3
        If Max = 0 Then Return

        Try
            Dim divlength As Single
            ' get smallest tics within each major gradation
            divlength = ArcDegrees / MajorDiv
            ' Runs MajorDiv+1 times so the last number at the end of the arc is drawn. The bigtic
            ' < MajorDiv checks stop the sub-ticks from running past that last mark.
            For bigtic = 0 To MajorDiv ' do number plus for all gradations
                tickangle = bigtic * divlength - ArcDegrees * 0.5
                'calculate smallest tics
                If TicsPerDiv > 1 Then
                    ' With 27 degrees per division and TicsPerDiv 5, thin ticks fall at +5.4,
                    ' +10.8, +16.2 and +21.6 from the major tick.
                    For smalltic = 1 To (TicsPerDiv - 1)
                        If bigtic < MajorDiv Then
                            common.PolarToRect(tlength, tickangle + (smalltic * (divlength) / (TicsPerDiv)), px, py)
                            common.PolarToRect(tlength * 1.15, tickangle + (smalltic * (divlength) / (TicsPerDiv)), a, b)
                            lineG = New Line()
                            lineG.X1 = px + radiusC
                            lineG.X2 = a + radiusC
                            lineG.Y1 = radiusC - py
                            lineG.Y2 = radiusC - b
                            If isnight Then
                                lineG.Stroke = Brushes.DarkOrange

                            Else
                                lineG.Stroke = Brushes.White

                            End If

                            lineG.StrokeThickness = 5
                            DialFace.Children.Add(lineG)

                        End If
                    Next
                End If
                'add in BigTics for dial divisions
                If BigTicsPerDiv > 1 Then
                    ' With BigTicsPerDiv 2, one heavy tick is drawn halfway through each division.
                    For smalltic = 1 To (BigTicsPerDiv - 1)
                        If bigtic < MajorDiv Then
                            common.PolarToRect(tlength, tickangle + (smalltic * (divlength) / (BigTicsPerDiv)), px, py)
                            common.PolarToRect(tlength * 1.22, tickangle + (smalltic * (divlength) / (BigTicsPerDiv)), a, b)
                            lineG = New Line()
                            lineG.X1 = px + radiusC
                            lineG.X2 = a + radiusC
                            lineG.Y1 = radiusC - py
                            lineG.Y2 = radiusC - b
                            If isnight Then
                                lineG.Stroke = Brushes.DarkOrange
                            Else
                                lineG.Stroke = Brushes.White
                            End If

                            lineG.StrokeThickness = 12
                            DialFace.Children.Add(lineG)
                        End If
                    Next
                End If
                'Add in Major Tics
                common.PolarToRect(tlength, tickangle, px, py)
                common.PolarToRect(tlength * 1.22, tickangle, a, b)
                lineG = New Line()
                lineG.X1 = px + radiusC
                lineG.X2 = a + radiusC
                lineG.Y1 = radiusC - py
                lineG.Y2 = radiusC - b
                If isnight Then
                    lineG.Stroke = Brushes.DarkOrange
                Else
                    lineG.Stroke = Brushes.White
                End If

                lineG.StrokeThickness = 12
                DialFace.Children.Add(lineG)
                ' add numbers to major Tics on Dial
                common.PolarToRect(tlength * 1.35, tickangle, a, b)
                Dim pt As System.Drawing.Point
                pt.X = CInt(a + radiusC)
                pt.Y = CInt(radiusC - b)
                ' The label is bigtic times range over MajorDiv, formatted "0.#". For example, on
                ' a 30 dial with 8 divisions, tick 1 reads 3.75, shown as "3.8". Passing
                ' lineG.Stroke makes the numbers match the day or night tick colour.
                common.MakeLabel(Format(bigtic * (Max - Min) / (MajorDiv), "0.#"), 0, pt, 55, DialFace, lineG.Stroke)

            Next

        Catch ex As Exception

        End Try

        ' In day mode only, adds an accent arc drawn as a 31-point polyline across the sweep at
        ' the tick radius, plus a full-size ring.
        If Not isnight Then
            Dim myPline As New Polyline
            For bigtic = 0 To 30
                Dim w As Single = (bigtic) / 30
                common.PolarToRect(tlength, -ArcDegreesL * 0.5 + w * (ArcDegreesL), px, py)
                Dim myPoint As Point = Nothing
                myPoint.X = px + radiusC
                myPoint.Y = radiusC - py
                myPline.Points.Add(myPoint)
            Next
            myPline.Stroke = Activate.MyAccent
            myPline.StrokeThickness = 10
            DialFace.Children.Add(myPline)

            Dim myellipse As New Ellipse
            Dim mymargin As New Thickness
            mymargin.Top = 0
            mymargin.Left = 0
            myellipse.Margin = mymargin
            myellipse.Width = Size
            myellipse.Height = Size
            myellipse.Stroke = Activate.MyAccent
            myellipse.StrokeThickness = 10
            DialFace.Children.Add(myellipse)

        End If
    End Sub
    ''' <summary>
    ''' STW goes through BoatSpeed, so it gets max tracking and redraw. Trip, average and odometer
    ''' are written straight to the readouts without updating TripDistL, AVGspeedl or OdoDistL, so
    ''' those getters do not show these values. Unlike the AVGspeed setter, an average of 0 shows
    ''' "--", and the odometer uses the "0,000" format rather than "0.0".
    ''' </summary>
    Property Data As common.Idata
        Get
            Return mydata
        End Get
        Set(ByVal value As common.Idata)
            mydata = value
            BoatSpeed = mydata.STW
            If mydata.TripDist >= 0 Then
                TripDist.ShowText = Format(mydata.TripDist, "#,##0.00")
            Else
                TripDist.ShowText = "--"
            End If

            If mydata.AVGspeed > 0 Then
                AvgShow.ShowText = Format(mydata.AVGspeed, "0.0")
            Else
                AvgShow.ShowText = "--"
            End If

            If mydata.OdoDist > 0 Then
                OdoDist.Visibility = Windows.Visibility.Visible
                OdoDist.ShowText = Format(mydata.OdoDist, "0,000")
            Else
                OdoDist.Visibility = Windows.Visibility.Hidden
            End If
        End Set
    End Property


    ''' <summary>
    ''' Writes every ODO value to My.Settings and saves. Only MaxSpeedHit is read back in this
    ''' control, in Loaded.
    ''' </summary>
    Private Sub SpeedoW_Unloaded(ByVal sender As Object, ByVal e As Windows.RoutedEventArgs) Handles Me.Unloaded
        My.Settings.odo_MaxSpeedHit = MyODO.MaxSpeedHit
        My.Settings.odo_MovingSecs = MyODO.MovingSecs
        My.Settings.odo_TripDist = MyODO.TripDist
        My.Settings.odo_AvgStart = MyODO.AVGstart
        My.Settings.odo_AvgStartDist = MyODO.AVGstartDist
        My.Settings.odo_AvgSpeed = MyODO.AVGspeed
        My.Settings.Save()

    End Sub

    ''' <summary>
    ''' An untyped property. True hides the trip and average reset buttons; the max reset button
    ''' stays visible.
    ''' </summary>
    Property SlaveMode
        Get
            Return MeSlave
        End Get
        Set(ByVal value)
            MeSlave = value
            If MeSlave Then
                Me.ResetTrip.Visibility = Visibility.Hidden
                Me.ResetAvg.Visibility = Visibility.Hidden
            Else
                Me.ResetTrip.Visibility = Visibility.Visible
                Me.ResetAvg.Visibility = Visibility.Visible
            End If
        End Set
    End Property
    Private MyDataSource As Integer
    Property DataSource() As Integer

        Get
            Return MyDataSource
        End Get

        Set(ByVal value As Integer)
            MyDataSource = value
        End Set
    End Property
End Class
