' Draws a WPF circular gauge: a dial of coloured range arcs, major and minor ticks, labels and a
' bezel, plus a needle whose angle follows a clamped value. Property setters store settings in
' private fields and raise the dialchange flag. drawpointer rebuilds the dial face through
' CreateNewSmallDial when that flag is set, then maps the needle value onto the arc. GaugeType
' loads preset ranges, colour bands and alarm limits for several kinds of gauge. Data takes one
' reading from a shared data object, picked by DataSource, and routes it through NeedleValue,
' where the alarm limits switch the Light1 glow.
Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Shapes
Imports System.Windows.Resources


Public Class SmallGauge


    Dim GPen As New System.Drawing.Pen(System.Drawing.Color.Gold, 6)
    ''' <summary>
    ''' Kept between MinValueL and MaxValueL by the NeedleValue setter.
    ''' </summary>
    Dim needleValueL As Single = 0.0F
    ''' <summary>
    ''' Read while drawing: it picks the tick colour and decides whether the bezel is drawn.
    ''' </summary>
    Dim isNight As Boolean = False

    Dim GaugeTypeL As Integer = 1
    ''' <summary>
    ''' drawpointer rebuilds the whole dial face while this is True. Setters that change layout set
    ''' it.
    ''' </summary>
    Dim dialchange As Boolean = True

    ''' <summary>
    ''' With the defaults (range 0 to 100, low 0, high 1000), a value of 0 lights the alarm. The
    ''' clamped needle can never reach the high limit.
    ''' </summary>
    Dim AlarmLowL As Single = 0
    Dim AlarmHighL As Single = 1000

    Dim MajorDivsL As Integer = 4
    Dim ArcDegreesL As Integer = 240

    Dim MinValueL As Single = 0.0F
    Dim MaxValueL As Single = 100.0F

    ''' <summary>
    ''' A band whose min equals its max has zero angular width, so CreateNewSmallDial does not draw
    ''' it. All three bands start hidden this way.
    ''' </summary>
    Dim RedMin As Single = 0
    Dim RedMax As Single = 0
    Dim GreenMin As Single = 0
    Dim GreenMax As Single = 0
    Dim BlueMin As Single = 0
    Dim BlueMax As Single = 0
    Dim TicsPerDivL As Integer = 2
    Dim UseTextLabelsL As Boolean = False

    Dim MyDataType As Integer = IS_Gauge



    Public Property DataType() As Integer
        Get
            Return MyDataType
        End Get
        Set(ByVal value As Integer)
            MyDataType = value
        End Set
    End Property


    ''' <summary>
    ''' Forces a full rebuild of the dial face, then repositions the needle. Call it after changing
    ''' settings whose setters do not redraw.
    ''' </summary>
    Public Sub redraw()
        dialchange = True
        Call drawpointer()
    End Sub


    ' NEW PROPERTIES FOR THE REPLACEMENT GAUGE WITH AUTO SCALING
    Public ReadOnly Property AlarmOn() As Boolean
        Get
            Return Light1.GlowOn
        End Get
    End Property

    ''' <summary>
    ''' These six band setters only store their value. They neither set dialchange nor redraw, so a
    ''' new band appears at the next rebuild (redraw, NeedleValue, ArcDegrees, NightMode or
    ''' GaugeType).
    ''' </summary>
    Public Property RedAreaMin() As Single
        Get
            Return RedMin
        End Get
        Set(ByVal value As Single)
            RedMin = value
        End Set
    End Property

    Public Property RedAreaMax() As Single
        Get
            Return RedMax
        End Get
        Set(ByVal value As Single)
            RedMax = value
        End Set
    End Property

    Public Property GreenAreaMin() As Single
        Get
            Return GreenMin
        End Get
        Set(ByVal value As Single)
            GreenMin = value
        End Set
    End Property

    Public Property GreenAreaMax() As Single
        Get
            Return GreenMax
        End Get
        Set(ByVal value As Single)
            GreenMax = value
        End Set
    End Property

    Public Property BlueAreaMin() As Single
        Get
            Return BlueMin
        End Get
        Set(ByVal value As Single)
            BlueMin = value
        End Set
    End Property

    Public Property BlueAreaMax() As Single
        Get
            Return BlueMax
        End Get
        Set(ByVal value As Single)
            BlueMax = value
        End Set
    End Property

    ''' <summary>
    ''' Changing either alarm limit does not update the light. The new limit is applied at the next
    ''' NeedleValue assignment.
    ''' </summary>
    Public Property AlarmHigh() As Single
        Get
            Return AlarmHighL
        End Get
        Set(ByVal value As Single)
            AlarmHighL = value
        End Set
    End Property

    Public Property AlarmLow() As Single
        Get
            Return AlarmLowL
        End Get
        Set(ByVal value As Single)
            AlarmLowL = value
        End Set
    End Property


    ''' <summary>
    ''' Clamps first, then evaluates the alarms on the clamped value. Example on the temperature
    ''' preset: 140 becomes 130, which is at least 120, so the light turns on.
    ''' </summary>
    Public Property NeedleValue() As Single
        Get
            Return needleValueL
        End Get
        Set(ByVal value As Single)
            needleValueL = value
            If (needleValueL < MinValueL) Then
                needleValueL = MinValueL
            End If
            If (needleValueL > MaxValueL) Then
                needleValueL = MaxValueL
            End If

            ' The low check both sets and clears the glow. The high check after it can only set
            ' it, so either limit can raise the alarm, and it clears only when the value lies
            ' strictly between them.
            If (needleValueL <= AlarmLowL) Then
                Light1.GlowOn = True
            Else
                Light1.GlowOn() = False
            End If
            If (needleValueL >= AlarmHighL) Then
                Light1.GlowOn = True
            End If
            ' Every assignment rebuilds the dial and moves the needle, including the assignments
            ' made inside the GaugeType presets.
            dialchange = True
                Call drawpointer()
            End Set
    End Property

    ''' <summary>
    ''' Presets assign through the public properties, so the clamping and redraw logic runs for each
    ''' one. NeedleValue is often assigned before the alarm limits. Its alarm check then uses the
    ''' limits that were in force before the preset.
    ''' </summary>
    Public Property GaugeType() As Integer
        Get
            Return GaugeTypeL
        End Get
        Set(ByVal value As Integer)
            GaugeTypeL = value
            Select Case GaugeTypeL
                ' Tank preset: 0 to 100 in 4 divisions of 25, each split into 5 by 4 minor ticks.
                ' With text labels, the ends show the "0" and "100" strings drawpointer passes.
                ' The red band covers 0 to 10, and the alarm lights at 5 or below.
                Case 0 ' tank level
                    LabelText = My.Resources.strings.Tank

                    UseTextLabelsL = True

                    MinValue = 0.0F
                    MaxValue = 100.0F
                    MajorDivs = 4
                    TicsPerDiv = 5
                    GreenAreaMax = 0.0F
                    GreenAreaMin = 0.0F
                    BlueAreaMax = 0.0F
                    BlueAreaMin = 0.0F
                    RedAreaMax = 10.0F
                    RedAreaMin = 0.0F
                    NeedleValue = 0.0F
                    AlarmLow = 5.0F
                    AlarmHigh = 1000
                ' Temperature preset: blue 70 to 90, green 90 to 110, red 110 to 130, with labels
                ' 70, 85, 100, 115 and 130. AlarmLow 0 lies below the minimum, so only the high
                ' limit of 120 can trigger.
                Case 1
                    LabelText = My.Resources.strings.Temp


                    UseTextLabelsL = False

                    MinValue = 70.0F
                    MaxValue = 130.0F
                    MajorDivs = 4
                    TicsPerDiv = 3
                    GreenAreaMax = 110.0F
                    GreenAreaMin = 90.0F
                    BlueAreaMax = 90.0F
                    BlueAreaMin = 70.0F
                    RedAreaMax = 130.0F
                    RedAreaMin = 110.0F
                    NeedleValue = 70.0F
                    AlarmHigh = 120
                    AlarmLow = 0

                ' Percent-load preset: 10 divisions labelled 0, 10 … 100. AlarmLow -1 is below the
                ' clamped minimum of 0, so only the high limit of 95 can trigger. The red band
                ' covers 95 to 100.
                Case 2
                    LabelText = My.Resources.strings.PercentLoad

                    UseTextLabelsL = False
                    MinValue = 0
                    MaxValue = 100
                    AlarmHigh = 95
                    AlarmLow = -1
                    MajorDivs = 10
                    TicsPerDiv = 2
                    GreenAreaMax = 0.0F
                    GreenAreaMin = 0.0F
                    BlueAreaMax = 0.0F
                    BlueAreaMin = 0.0F
                    RedAreaMax = 100
                    RedAreaMin = 95
                    NeedleValue = 0

                ' Voltage preset: labels 8, 10, 12, 14 and 16. The alarm lights at 10 or below and
                ' at 14.8 or above, inside the blue and red bands.
                Case 3
                    LabelText = My.Resources.strings.Voltage

                    UseTextLabelsL = False
                    MinValue = 8.0F
                    MaxValue = 16.0F
                    MajorDivs = 4
                    TicsPerDiv = 4
                    GreenAreaMax = 14.5F
                    GreenAreaMin = 10.0F
                    BlueAreaMax = 10.0F
                    BlueAreaMin = 8.0F
                    RedAreaMax = 16.0F
                    RedAreaMin = 14.5F
                    NeedleValue = 12.0F
                    AlarmHigh = 14.8F
                    AlarmLow = 10.0F
                ' Holding preset: same layout as the tank preset, with a red band from 90 to 100
                ' and only the high limit of 95 able to trigger.
                Case 4
                    LabelText = My.Resources.strings.Holding
                    UseTextLabelsL = True
                    MinValue = 0
                    MaxValue = 100
                    MajorDivs = 4
                    TicsPerDiv = 5
                    GreenAreaMax = 0.0F
                    GreenAreaMin = 0.0F
                    BlueAreaMax = 0.0F
                    BlueAreaMin = 0.0F
                    RedAreaMax = 100.0F
                    RedAreaMin = 90.0F
                    NeedleValue = 0.0F
                    AlarmHigh = 95
                    AlarmLow = -1
                ' Case 5, and any unlisted value, changes no setting. The dial is simply redrawn
                ' with the current configuration.
                Case 5

            End Select
            dialchange = True
            Call drawpointer()
        End Set
    End Property

    ''' <summary>
    ''' The lower bound of 1 keeps ArcDegrees / MajorDiv in CreateNewSmallDial from dividing by
    ''' zero. The setter does not redraw.
    ''' </summary>
    Public Property MajorDivs() As Integer
        Get
            Return MajorDivsL
        End Get
        Set(ByVal value As Integer)
            MajorDivsL = value
            If (MajorDivsL < 1) Then
                MajorDivsL = 1
            End If
            If (MajorDivsL > 16) Then
                MajorDivsL = 16
            End If

            dialchange = True

        End Set
    End Property

    ''' <summary>
    ''' Both 0 and 1 give no minor ticks, because the minor-tick loop runs only when the count
    ''' exceeds 1. Example: 3 gives 2 minor ticks per division.
    ''' </summary>
    Public Property TicsPerDiv() As Integer
        Get
            Return TicsPerDivL
        End Get
        Set(ByVal value As Integer)
            TicsPerDivL = value
            If (TicsPerDivL < 0) Then
                TicsPerDivL = 0
            End If
            If (TicsPerDivL > 30) Then
                TicsPerDivL = 30
            End If

            dialchange = True

        End Set
    End Property

    ''' <summary>
    ''' Unlike MajorDivs and TicsPerDiv, this setter redraws at once.
    ''' </summary>
    Public Property ArcDegrees() As Integer
        Get
            Return ArcDegreesL
        End Get
        Set(ByVal value As Integer)
            ArcDegreesL = value
            If (ArcDegreesL < 30) Then
                ArcDegreesL = 30
            End If
            If (ArcDegreesL > 360) Then
                ArcDegreesL = 360
            End If
            dialchange = True
            Call drawpointer()

        End Set
    End Property

    ''' <summary>
    ''' The needle angle and the band positions divide by MaxValue - MinValue, so the two must
    ''' differ. Changing the range does not re-clamp the current needle value, and it does not
    ''' redraw.
    ''' </summary>
    Public Property MinValue() As Single
        Get
            Return MinValueL
        End Get
        Set(ByVal value As Single)
            MinValueL = value
        End Set
    End Property

    Public Property MaxValue() As Single
        Get
            Return MaxValueL
        End Get
        Set(ByVal value As Single)
            MaxValueL = value
        End Set
    End Property

    ''' <summary>
    ''' Always passes a size of 420 and the end labels "0" and "100". Those labels show only when
    ''' text labels are on.
    ''' </summary>
    Public Sub drawpointer()


        If (dialchange) Then
            ' first time or modified
            CreateNewSmallDial(420, ArcDegreesL, MajorDivsL, TicsPerDivL, _
                          MinValue, MaxValue, _
                          RedMin, RedMax, _
                          GreenMin, GreenMax, _
                          BlueMin, BlueMax, _
                          isNight, UseTextLabelsL, "0", "100")
        End If

        ' make it easier presuming angle is - arcdegrees/2 to + /2
        Dim needleAngle As Single
        ' Maps the value linearly onto -Arc/2 … +Arc/2. Example on the temperature preset: value
        ' 100 gives (30/60)*240 - 120 = 0, the centre of the arc, and value 70 gives -120.
        needleAngle = CSng((needleValueL - MinValueL) / (MaxValueL - MinValueL) * ArcDegreesL - ArcDegreesL * 0.5)

        MyPointer.PointAngle = needleAngle

    End Sub


    ''' <summary>
    ''' The text lives in Glabel, not in a field of this class.
    ''' </summary>
    Public Property LabelText() As String
        Get
            Return Glabel.ShowText
        End Get
        Set(ByVal value As String)
            Glabel.ShowText = value
        End Set
    End Property

    ' property for setting colors to night mode
    Public Property NightMode() As Boolean
        Get
            Return isNight
        End Get
        Set(ByVal value As Boolean)

            If isNight = value Then Exit Property

            isNight = value
            If isNight Then
                Border1.BorderBrush.Opacity = 0.5
                Border2.BorderBrush.Opacity = 0.5
                Border2.BorderBrush.Opacity = 0.5
                Glabel.NightMode = True
            Else
                Border1.BorderBrush.Opacity = 1.0
                Border2.BorderBrush.Opacity = 1
                Border2.BorderBrush.Opacity = 1
                Glabel.NightMode = False
            End If

            dialchange = True
            Call drawpointer()
        End Set
    End Property
    ''' <summary>
    ''' Clears DialFace and redraws the face, back to front: colour bands, then ticks and labels per
    ''' major division, then the bezel in day mode. The bezel reads the ArcDegreesL and isNight
    ''' fields instead of the parameters; drawpointer passes those same fields.
    ''' </summary>
    Sub CreateNewSmallDial(ByVal Size As Integer, _
                           ByVal ArcDegrees As Integer, _
                           ByVal MajorDiv As Integer, _
                           ByVal TicsPerDiv As Integer, _
                           ByVal Min As Single, _
                           ByVal Max As Single, _
                           ByVal RedMin As Single, _
                           ByVal RedMax As Single, _
                           ByVal GreenMin As Single, _
                           ByVal GreenMax As Single, _
                           ByVal BlueMin As Single, _
                           ByVal BlueMax As Single, _
                           ByVal nightmode As Boolean, _
                           ByVal useTextLabels As Boolean, _
                           ByVal labelmin As String, _
                           ByVal labelmax As String)


        ' A size under 20 returns before Clear, so the existing face stays on screen.
        If (Size < 20) Then
            Exit Sub
        End If

        Dim BigPolyLine As New Polyline()

        ' Points are computed around the origin, then shifted by the centre. Y is subtracted
        ' because WPF y grows downward.
        Dim centerPoint As Single = CSng(Size * 0.5)

        DialFace.Children.Clear()

        Dim j As Integer
        Dim temp As Double
        Dim k As Integer
        Dim pt As System.Windows.Point

        Dim Largeline As New System.Windows.Shapes.Line
        BigPolyLine = New Polyline()
        ' With size 420, the radius is 189 and the bands sit at 0.7 of it, about 132.
        Dim mainRadius As Single = CSng(Size * 0.45)
        ' This return comes after Clear, so a maximum of 0 leaves the face empty.
        If (Max = 0) Then
            Exit Sub
        End If

        Largeline = New Shapes.Line()

        ' Degrees per unit of value. Example on the temperature preset: 240/60 = 4. Red 110 to 130
        ' gives RedConvert 80 and RedStart (40/60)*240 - 120 = 40, an arc from 40 to 120 degrees.
        Dim AngleScale As Single = ArcDegrees / (Max - Min)
        Dim RedConvert As Single = (RedMax - RedMin) * AngleScale
        Dim RedStart As Single = CSng((RedMin - Min) / (Max - Min) * ArcDegrees - ArcDegrees * 0.5)
        Dim x As Single
        Dim y As Single
        Dim tx As Single
        Dim ty As Single

        If RedConvert <> 0.0F Then
            BigPolyLine = New Polyline()

            ' Each band is approximated by 11 points at tenths of its sweep, drawn as a 20-wide
            ' stroke.
            For j = 0 To 10
                temp = j / 10
                Call PolarToRect(mainRadius * 0.7, RedStart + temp * RedConvert, x, y)
                pt = New Point()
                pt.X() = x + centerPoint
                pt.Y() = (centerPoint - y)
                BigPolyLine.Points.Add(pt)

            Next

            BigPolyLine.Stroke = Brushes.Red
            BigPolyLine.StrokeThickness = 20

            DialFace.Children.Add(BigPolyLine)
        End If

        Dim GreenConvert As Single = (GreenMax - GreenMin) * AngleScale
        Dim GreenStart As Single = CSng((GreenMin - Min) / (Max - Min) * ArcDegrees - ArcDegrees * 0.5)
        If GreenConvert <> 0.0F Then
            BigPolyLine = New Polyline()

            For j = 0 To 10
                temp = j / 10
                Call PolarToRect(mainRadius * 0.7, GreenStart + temp * GreenConvert, x, y)

                pt = New Point()
                pt.X() = x + centerPoint
                pt.Y() = centerPoint - y
                BigPolyLine.Points.Add(pt)

            Next

            BigPolyLine.Stroke() = Brushes.Green
            BigPolyLine.StrokeThickness() = 20

            DialFace.Children.Add(BigPolyLine)
        End If

        Dim BlueConvert As Single = (BlueMax - BlueMin) * AngleScale
        Dim BlueStart As Single = CSng((BlueMin - Min) / (Max - Min) * ArcDegrees - ArcDegrees * 0.5)

        If BlueConvert <> 0.0F Then
            BigPolyLine = New Polyline()

            For j = 0 To 10
                temp = j / 10
                Call PolarToRect(mainRadius * 0.7, BlueStart + temp * BlueConvert, x, y)


                pt = New Point()
                pt.X() = x + centerPoint
                pt.Y() = centerPoint - y
                BigPolyLine.Points.Add(pt)

            Next

            BigPolyLine.Stroke() = Brushes.Blue
            BigPolyLine.StrokeThickness() = 20
            DialFace.Children.Add(BigPolyLine)
        End If

        Dim ThisAngle As Single
        ' Degrees per major division. Example: 240/4 = 60, so major ticks fall at -120, -60, 0, 60
        ' and 120.
        Dim JIncrement As Single = ArcDegrees / MajorDiv
        For j = 0 To MajorDiv
            ThisAngle = JIncrement * j - ArcDegrees * 0.5
            If TicsPerDiv > 1 Then

                For k = 1 To TicsPerDiv - 1
                    ' Minor ticks are drawn after each major tick except the last, so none extend
                    ' past the end of the arc.
                    If j < MajorDiv Then
                        ' Minor ticks span 0.62 to 0.75 of the radius at width 4. Major ticks
                        ' reach 0.8 at width 8.
                        Call PolarToRect(mainRadius * 0.62, ThisAngle + k * JIncrement / TicsPerDiv, _
                                x, y)
                        Call PolarToRect(mainRadius * 0.75, ThisAngle + k * JIncrement / TicsPerDiv, _
                                tx, ty)

                        Largeline = New Shapes.Line()
                        Largeline.X1 = x + centerPoint
                        Largeline.X2 = tx + centerPoint
                        Largeline.Y1 = centerPoint - y
                        Largeline.Y2 = centerPoint - ty

                        If isNight Then
                            Largeline.Stroke = Brushes.DarkOrange
                        Else
                            Largeline.Stroke = Brushes.White
                        End If
                        Largeline.StrokeThickness = 4
                        DialFace.Children.Add(Largeline)
                    End If

                Next
            End If

            'main tick

            Call PolarToRect(mainRadius * 0.62, ThisAngle, _
                            x, y)
            Call PolarToRect(mainRadius * 0.8, ThisAngle, _
            tx, ty)

            Largeline = New Shapes.Line()
            Largeline.X1 = x + centerPoint
            Largeline.X2 = tx + centerPoint
            Largeline.Y1 = centerPoint - y
            Largeline.Y2 = centerPoint - ty

            If isNight Then
                Largeline.Stroke = Brushes.DarkOrange
            Else
                Largeline.Stroke = Brushes.White
            End If
            Largeline.StrokeThickness = 8
            DialFace.Children.Add(Largeline)

            Dim TheLabel As String 'text to convert to label


            ' Labels are placed at 0.95 of the radius, just outside the tick tips.
            Call PolarToRect(mainRadius * 0.95, ThisAngle, _
                            tx, ty)
            Dim LPt As New System.Drawing.Point()
            If (useTextLabels = False) Then
                ' The "0" format rounds to whole numbers. Example: range 0 to 100 with 4 divisions
                ' gives 0, 25, 50, 75 and 100.
                TheLabel = Format(Min + j * (Max - Min) / MajorDiv, "0")
                LPt.X = tx + centerPoint
                LPt.Y = centerPoint - ty
                ' The label takes the major tick's stroke, so its colour follows the night or day
                ' choice.
                Call MakeLabel(TheLabel, 0, LPt, 30, _
                               DialFace, _
                               Largeline.Stroke)


            Else
                ' work out labels
                If (j = 0) Then
                    ' min label
                    LPt.X = tx + centerPoint
                    LPt.Y = centerPoint - ty
                    ' In text-label mode, only the first and last major ticks use the supplied
                    ' strings. The ticks between them still show numbers.
                    Call MakeLabel(labelmin, 0, LPt, 28, _
                                   DialFace, _
                                   Largeline.Stroke)

                Else
                    If (j = MajorDiv) Then
                        LPt.X = tx + centerPoint
                        LPt.Y = centerPoint - ty
                        Call MakeLabel(labelmax, 0, LPt, 28, _
                                       DialFace, _
                                       Largeline.Stroke)
                        '  numbers inbetween
                    Else

                        TheLabel = Format(Min + j * (Max - Min) / MajorDiv, "0")
                        LPt.X = tx + centerPoint
                        LPt.Y = centerPoint - ty
                        Call MakeLabel(TheLabel, 0, LPt, 28, _
                                       DialFace, _
                                       Largeline.Stroke)

                    End If
                End If
            End If


        Next


        ' Create new bezel


        ' build bezel
        If (isNight = False) Then
            ' The bezel traces the arc at the ticks' inner radius with 31 points. A full circle of
            ' diameter Size is then drawn around the face.
            Dim BezelLine As New Polyline()
            For j = 0 To 30
                temp = j / 30
                Call PolarToRect(mainRadius * 0.62, (-(ArcDegreesL * 0.5) + (temp * ArcDegreesL)), x, y)


                pt = New Point()
                pt.X() = x + centerPoint
                pt.Y() = centerPoint - y
                BezelLine.Points.Add(pt)

            Next

            BezelLine.Stroke = Activate.MyAccent
            BezelLine.StrokeThickness = 8
            DialFace.Children.Add(BezelLine)

            Dim BorderEllipse As System.Windows.Shapes.Ellipse = New Shapes.Ellipse
            Dim borderthick As Thickness
            borderthick.Top = 0
            borderthick.Left = 0
            BorderEllipse.Margin = borderthick
            BorderEllipse.Width = Size
            BorderEllipse.Height = Size
            BorderEllipse.Stroke = Activate.MyAccent
            BorderEllipse.StrokeThickness = 8
            DialFace.Children.Add(BorderEllipse)

        End If
    End Sub

    ''' <summary>
    ''' Builds the face and places the needle the first time the control loads.
    ''' </summary>
    Private Sub SmallGauge_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        dialchange = True
        Call drawpointer()
    End Sub


    ''' <summary>
    ''' Chooses which reading the Data setter takes from the data object.
    ''' </summary>
    Dim MyDataSource As Integer

    Public Property DataSource() As Integer
        Get
            Return MyDataSource
        End Get
        Set(ByVal value As Integer)
            MyDataSource = value
        End Set
    End Property


    Dim mydata As common.Idata
    ''' <summary>
    ''' Sources 0 to 15 index tank levels, 100 to 115 index battery voltages (offset by 100), and 20
    ''' to 81 pick port or starboard readings. Any other source leaves the needle value unchanged.
    ''' </summary>
    Public Property Data() As common.Idata
        Get
            Return mydata
        End Get
        Set(ByVal value As common.Idata)
            mydata = value
            Select Case MyDataSource
                Case 0 To 15
                    NeedleValue = mydata.TankPercent(MyDataSource)

                Case 100 To 115
                    NeedleValue = mydata.BatVoltage(MyDataSource - 100)
                Case 20
                    NeedleValue = mydata.OilTempPort
                Case 21
                    NeedleValue = mydata.OilTempStbd
                Case 30
                    NeedleValue = mydata.OilPressPort

                Case 31
                    NeedleValue = mydata.OilPressStbd
                Case 40
                    NeedleValue = mydata.EngineTempPort

                Case 41
                    NeedleValue = mydata.EngineTempStbd
                Case 50
                    NeedleValue = mydata.BoostPort

                Case 51
                    NeedleValue = mydata.BoostStbd
                Case 60
                    NeedleValue = mydata.PctLoadPort

                Case 61
                    NeedleValue = mydata.PctLoadStbd
                Case 70
                    NeedleValue = mydata.VoltagePort

                Case 71
                    NeedleValue = mydata.VoltageStbd
                Case 80
                    NeedleValue = mydata.TiltPort

                Case 81
                    NeedleValue = mydata.TiltStbd
            End Select

            ' Matched sources already redraw through NeedleValue. This call also redraws when the
            ' source matched no case.
            Call drawpointer()

        End Set
    End Property


End Class
