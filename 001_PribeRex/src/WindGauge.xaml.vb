' Draws a round wind dial in a WPF user control and fills four corner readouts and one enlarged
' readout from apparent wind, boat speed and related values. Callers supply values through the
' properties. Only setting AWA, directly or through Data, triggers drawpointer, so the other
' values must be set before it. drawpointer rebuilds the static face through CreateDial only when
' DialChange is set, which happens on load and on a night mode change. It then works out true wind
' with CalcTrueWind and formats the readouts, and clicking a corner readout or the big number
' picks which value the big display mirrors.
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Shapes
Imports PribeRex.common
''' <summary>
''' Interaction logic for WindGauge.xaml
''' </summary>
Public Class WindGauge

    ''' <summary>
    ''' Backing stores for the public properties; an AWAL of -1 makes drawpointer show dashes
    ''' instead of values.
    ''' </summary>
    Private AWAL As Single = 0
    Private VMGL As Single = 0
    Private AWSL As Single = 0
    Private STWL As Single = 0
    Private TWSL As Single = 0
    Private TWAL As Single = 0
    Private isNight As Boolean = False
    ''' <summary>
    ''' Set on load and on a night mode change so the next drawpointer rebuilds the dial face once,
    ''' then cleared there.
    ''' </summary>
    Private DialChange As Boolean = False
    Private penwidth As Single
    Private SpeedMultL As Single = 1
    ''' <summary>
    ''' Index 0 to 3 of the readout mirrored in the big display: 0 upper right, 1 lower right, 2
    ''' lower left, 3 upper left.
    ''' </summary>
    Private BigValue As Byte = 0
    Private myDataType As Integer = IS_Wind
    ''' <summary>
    ''' Sets the type of wind data the gauge displays.
    ''' </summary>
    ''' <value>Data type to display</value>
    ''' <returns>Data type to display</returns>
    Public Property DataType() As Integer
        Get
            DataType = Me.myDataType
        End Get
        Set(ByVal value As Integer)
            Me.myDataType = value
        End Set
    End Property
    'Creates all the stuff in the background
    ''Shall change colour if appropriate in day/night mode
    ''opacity of elements defined by alpha values in the brushes
    Private Sub CreateDial(ByVal Size As Single)
        Dim FatRed As Polyline
        Dim PrincY As Single
        Dim TxtPos As Point
        Dim LblPos As System.Drawing.Point
        Dim MajorX As Single
        Dim MajorY As Single
        Dim MinorX As Single
        Dim MinorY As Single
        Dim greenStart As Single
        Dim MajorAngle As Single
        Dim MinorAngle As Single
        Dim MinorIndex As Integer
        Dim MinorStep As Integer
        Dim minorInc As Single
        Dim MajorSpacing As Single
        Dim DriftIncr As Single
        Dim FatLine As Line
        Dim arcSpan As Single
        Dim redStart As Single
        Dim Radius As Single

        ' Geometry is centred on (Size/2, Size/2) with Radius 0.4 of Size, so for the Size of 920
        ' used by drawpointer the centre is 460 and the radius 368. Each PolarToRect result is
        ' shifted by the centre and its Y is subtracted, so a positive Y from the conversion
        ' points up the screen.
        PrincY = Size * 0.5
        penwidth = Size * 0.015

        Radius = Size * 0.4
        ' Removes every earlier child so repeated rebuilds do not stack shapes on top of each
        ' other.
        DialFace.Children.Clear()
        DriftIncr = 0
        arcSpan = 60
        redStart = 300

        FatRed = New Polyline
        TxtPos = New Point
        MinorIndex = 0

        Dim thisOne As Ellipse
        Dim thisMargin As New Thickness

        ' Eleven points (MinorIndex 0 to 10), a tenth of the 60 degree span apart, trace the red
        ' arc from 300 to 360 degrees at 0.8 of the radius; index 5 gives 300 + 0.5 * 60 = 330.
        Do
            DriftIncr = MinorIndex / 10

            PolarToRect(Radius * 0.8,
                        redStart + (DriftIncr) * arcSpan,
                        MinorX, MinorY)
            TxtPos = New Point
            TxtPos.X = MinorX + PrincY
            TxtPos.Y = PrincY - MinorY
            FatRed.Points.Add(TxtPos)
            MinorIndex += 1
        Loop While MinorIndex <= 10
        FatRed.Stroke = Brushes.Red
        FatRed.StrokeThickness = 40
        DialFace.Children.Add(FatRed)

        '-----------
        greenStart = 0
        FatRed = New Polyline
        MinorIndex = 0
        ' Same eleven point trace for the green arc, covering 0 to 60 degrees.
        Do
            DriftIncr = MinorIndex / 10

            PolarToRect(Radius * 0.8,
                        greenStart + DriftIncr * arcSpan,
                        MinorX, MinorY)
            TxtPos = New Point
            TxtPos.X = MinorX + PrincY
            TxtPos.Y = PrincY - MinorY
            FatRed.Points.Add(TxtPos)
            MinorIndex += 1
        Loop While MinorIndex <= 10
        FatRed.Stroke = Brushes.Green
        FatRed.StrokeThickness = 40
        DialFace.Children.Add(FatRed)

        'Major scale marks
        MinorStep = 0
        FatLine = New Line
        MajorSpacing = 30
        minorInc = 10
        MinorAngle = 0
        ' Thirteen major marks at MajorAngle = 30 * index - 180, from -180 to 180, so the first
        ' and last land on the same spot. Each major mark gets two minor marks 10 and 20 degrees
        ' further on, drawn shorter (0.75 to 0.85 of the radius) and thinner.
        For MinorIndex = 0 To 12
            MajorAngle = MajorSpacing * MinorIndex - 180
            PolarToRect(Radius * 0.75, MajorAngle, MinorX, MinorY)
            PolarToRect(Radius * 0.95, MajorAngle, MajorX, MajorY)
            FatLine = New Line
            FatLine.X1 = MinorX + PrincY
            FatLine.X2 = MajorX + PrincY
            FatLine.Y1 = PrincY - MinorY
            FatLine.Y2 = PrincY - MajorY
            If isNight Then
                FatLine.Stroke = Brushes.DarkOrange
            Else
                FatLine.Stroke = Brushes.White
            End If
            FatLine.StrokeThickness = 12
            DialFace.Children.Add(FatLine)
            'Minor scale marks
            For MinorStep = 1 To 2
                MinorAngle = MajorAngle + MinorStep * minorInc
                PolarToRect(Radius * 0.75, MinorAngle, MinorX, MinorY)
                PolarToRect(Radius * 0.85, MinorAngle, MajorX, MajorY)
                FatLine = New Line
                FatLine.X1 = MinorX + PrincY
                FatLine.X2 = MajorX + PrincY
                FatLine.Y1 = PrincY - MinorY
                FatLine.Y2 = PrincY - MajorY
                If isNight Then
                    FatLine.Stroke = Brushes.DarkOrange
                Else
                    FatLine.Stroke = Brushes.White
                End If
                FatLine.StrokeThickness = 6
                DialFace.Children.Add(FatLine)
            Next
            'Scale labels
            PolarToRect(Radius * 1.08, MajorAngle, MajorX, MajorY)
            LblPos.X = CInt(MajorX + PrincY)
            LblPos.Y = CInt(PrincY - MajorY)
            MakeLabel(Format(Math.Abs(MajorAngle), "0"), 0, LblPos, 55, DialFace, FatLine.Stroke)
        Next
        ' Outline rings are drawn only in day mode. The inner ring is 0.62 of Size, centred by a
        ' margin of (Size - 0.62 * Size) / 2, which is 174.8 for Size 920. The outer ring spans
        ' the full Size.
        If Not isNight Then
            'outline
            thisOne = New Ellipse
            thisMargin.Top = ((Size) - ((Size) * 0.62)) * 0.5
            thisMargin.Left = thisMargin.Top
            thisOne.Margin = thisMargin
            thisOne.Width = Size * 0.62
            thisOne.Height = Size * 0.62
            thisOne.Stroke = Activate.MyAccent
            thisOne.StrokeThickness = 10
            DialFace.Children.Add(thisOne)

            thisOne = New Ellipse
            ' Thickness is a structure, so the inner ring keeps its own copy of the margin and
            ' resetting thisMargin to 0 here does not move it.
            thisMargin.Top = 0
            thisMargin.Left = 0
            thisOne.Margin = thisMargin
            thisOne.Width = Size
            thisOne.Height = Size
            thisOne.Stroke = Activate.MyAccent
            thisOne.StrokeThickness = 10
            DialFace.Children.Add(thisOne)
        End If

    End Sub

    Public Sub drawpointer()
        ' Nothing is drawn until the library is activated, including the first dial build.
        If Not Activate.LibActivated Then Exit Sub
        Dim AWACalc As Double
        Dim TWS As Single
        Dim VMGCalc As Single
        Dim Size As Single


        Size = 46 * 20

        ' Rebuilds the static face only when flagged, since CreateDial clears and recreates every
        ' shape.
        If DialChange Then
            CreateDial(Size)
            DialChange = False
        End If

        AWACalc = AWAL
        ' -1 marks a missing apparent wind angle. Every readout shows dashes, and the pointers
        ' keep their last position.
        If AWACalc = -1 Then
            UR.ShowText = "--"
            UL.ShowText = "--"
            LR.ShowText = "--"
            LL.ShowText = "--"
            BigNumber.ShowText = "--"
            Exit Sub
        End If

        ' CalcTrueWind receives apparent wind speed, apparent angle and boat speed. The readouts
        ' below use TWS, TWAL and VMGCalc after this call, and TWAL, which the TWA setter also
        ' writes, positions the true wind marker.
        CalcTrueWind(AWSL, AWACalc, STWL, TWS, TWAL, VMGCalc)
        Twind.TargetAngle = TWAL

        Pointer1.PointAngle = AWAL
        ' Apparent wind speeds above 200 count as invalid and blank all readouts, though the
        ' pointer has already moved to AWAL above.
        If AWSL > 200 Then
            UR.ShowText = "--"
            UL.ShowText = "--"
            LL.ShowText = "--"
            LR.ShowText = "--"
            BigNumber.ShowText = "--"
            Exit Sub
        End If
        ' Speeds under 10 get one decimal and larger ones none, so 7.4 shows 7.4 and 12.6 shows
        ' 13.
        If AWSL < 10 Then
            UR.ShowText = Format(Me.AWSL, "#0.0")
        Else
            UR.ShowText = Format(Me.AWSL, "#0")
        End If
        LL.ShowText = Format(VMGCalc, "#0.0")
        If TWS < 10 Then
            LR.ShowText = Format(TWS, "#0.0")
        Else
            LR.ShowText = Format(TWS, "#0")
        End If

        ' Angles are shown as 0 to 180 with a side letter: 45 becomes 45° S, 300 becomes 360 - 300
        ' = 60° P, and exactly 180 has no letter.
        If AWAL = 180 Then
            UL.ShowText = Format(AWAL, "##0") & Chr(176)

        ElseIf AWAL < 180 Then
            UL.ShowText = Format(AWAL, "##0") & Chr(176) & "S"

        ElseIf AWAL > 180 Then
            UL.ShowText = Format(Math.Abs(-(360 - AWAL)), "##0") & Chr(176) & "P"
        End If

        LL.ShowText = Format(VMGL, "#0.0")
        ' The big display copies the chosen corner's text and its label, so this must run after
        ' the corner texts are set; a BigValue outside 0 to 3 leaves it unchanged.
        Select Case BigValue
            Case 0
                BigNumber.ShowText = Me.UR.ShowText
                BigLabel.ShowText = Me.Label2.ShowText
            Case 1
                BigNumber.ShowText = Me.LR.ShowText
                BigLabel.ShowText = Me.Label4.ShowText
            Case 2
                BigNumber.ShowText = Me.LL.ShowText
                BigLabel.ShowText = Me.Label3.ShowText
            Case 3
                BigNumber.ShowText = Me.UL.ShowText
                BigLabel.ShowText = Me.Label1.ShowText

        End Select
    End Sub

    Private Sub UR_MouseDown(sender As Object, e As Input.MouseButtonEventArgs) Handles UR.click
        ' Each corner click selects that readout for the big display and redraws at once.
        BigValue = 0
        drawpointer()
    End Sub

    Private Sub LR_MouseDown(sender As Object, e As Input.MouseButtonEventArgs) Handles LR.click
        BigValue = 1
        drawpointer()
    End Sub

    Private Sub LL_MouseDown(sender As Object, e As Input.MouseButtonEventArgs) Handles LL.click
        BigValue = 2
        drawpointer()
    End Sub

    Private Sub UL_MouseDown(sender As Object, e As Input.MouseButtonEventArgs) Handles UL.click
        BigValue = 3
        drawpointer()
    End Sub

    Public Property AWS() As Single
        Get
            AWS = Me.AWSL
        End Get
        Set(ByVal value As Single)
            Me.AWSL = value
        End Set
    End Property

    Public Property VMG() As Single
        Get
            VMG = VMGL
        End Get
        Set(ByVal value As Single)
            Me.VMGL = value
        End Set
    End Property

    Public Property AWA() As Single
        Get
            AWA = Me.AWAL
        End Get
        Set(ByVal value As Single)
            Me.AWAL = value
            ' Only this setter redraws, so the other inputs must be set before AWA.
            drawpointer()
        End Set
    End Property

    Public Property BoatSpeed() As Single
        Get
            BoatSpeed = Me.STWL
        End Get
        Set(ByVal value As Single)
            Me.STWL = value
        End Set
    End Property

    Public Property TWS() As Single
        Get
            TWS = TWSL
        End Get
        Set(ByVal value As Single)
            TWSL = value
        End Set
    End Property

    Public Property TWA() As Single
        Get
            TWA = Me.TWAL
        End Get
        Set(ByVal value As Single)
            Me.TWAL = value
        End Set
    End Property

    Public Property NightMode() As Boolean
        Get
            NightMode = Me.isNight
        End Get
        Set(ByVal value As Boolean)
            ' Acts only on a real change, because it forces a full dial rebuild. Night mode halves
            ' border opacity and passes the mode to every readout and label. It also flags the
            ' dial so the marks change colour and the day-only outline rings are dropped or
            ' restored.
            If Me.isNight <> value Then
                Me.isNight = value
                If Me.isNight Then
                    Me.Border1.BorderBrush.Opacity = 0.5
                    Me.Border2.BorderBrush.Opacity = 0.5
                    Me.Border3.BorderBrush.Opacity = 0.5
                Else
                    Me.Border1.BorderBrush.Opacity = 1
                    Me.Border2.BorderBrush.Opacity = 1
                    Me.Border3.BorderBrush.Opacity = 1
                End If
                UL.NightMode = value
                UR.NightMode = value
                LL.NightMode = value
                LR.NightMode = value
                Label1.NightMode = value
                Label2.NightMode = value
                Label3.NightMode = value
                Label4.NightMode = value
                BigLabel.NightMode = value
                BigNumber.NightMode = value
                DialChange = True
                Me.drawpointer()
            End If
        End Set
    End Property

    Private Sub BigNumber_click(sender As Object, e As Input.MouseButtonEventArgs) Handles BigNumber.click
        ' Cycles through the four readouts, wrapping from 3 back to 0.
        BigValue += 1
        If BigValue > 3 Then BigValue = 0
        Me.drawpointer()
    End Sub

    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Flags the first dial build and pushes the current mode to all children, since the
        ' NightMode setter does that only on a change and the default False never triggers it.
        DialChange = True
        UL.NightMode = isNight
        UR.NightMode = isNight
        LL.NightMode = isNight
        LR.NightMode = isNight
        Label1.NightMode = isNight
        Label2.NightMode = isNight
        Label3.NightMode = isNight
        Label4.NightMode = isNight
        BigLabel.NightMode = isNight
        BigNumber.NightMode = isNight
        Me.drawpointer()
    End Sub

    Public Property Data() As common.Idata
        Get
            Data = Me.mydata
        End Get
        Set(ByVal value As common.Idata)
            ' Assigning Nothing throws at the first member read. AWA is set last because the AWA
            ' setter redraws straight away.
            mydata = value

            BoatSpeed = mydata.STW
            AWS = mydata.AWS
            TWS = mydata.TWS
            TWA = mydata.TWA
            VMG = mydata.VMG
            AWA = mydata.AWA
        End Set
    End Property
    Private mydata As common.Idata = Nothing
    Private MyDataSource As Integer
    ''' <summary>
    ''' Sets the input data source.
    ''' </summary>
    ''' <value>Input data source</value>
    ''' <returns>Input data source</returns>
    Public Property DataSource() As Integer
        Get
            DataSource = Me.MyDataSource
        End Get
        Set(ByVal value As Integer)
            MyDataSource = value
        End Set
    End Property

End Class
