' A WPF control that draws a sailing performance dial with speed rings, angle ticks, a polar curve
' of target boat speed against apparent wind angle, wind and true-wind pointers, a boat-speed
' marker and an efficiency percentage. Setting Data, AWA, AWS or BoatSpeed stores the value only
' when it moves past a small threshold, and then calls drawpointer. drawpointer rebuilds the dial
' only when Dialchange is set and reapplies zoom only when Zoomchange is set. It then computes
' true wind and redraws the polar. Clicking the background toggles between the full view and a
' zoomed view chosen by the apparent wind angle, and a context menu lists polar files that can be
' loaded into the PolarStore.
Imports System.Windows
Imports System.Windows.Shapes
Imports System.Windows.Media
Imports System.Windows.Controls

Partial Public Class SuperSailW
    Dim AWAL As Single = 0
    Dim AWSL As Single = 0
    Dim MaxSpeedL As Integer = 10
    Dim TargetSpeedL As Single = 0
    Dim LastTarget As Single = 0
    Dim speedL As Single = 0
    Dim LastSpeed As Single = 0
    Dim isNight As Boolean
    Dim penwidth As Single
    ''' <summary>
    ''' drawpointer reads both flags and then clears them. Dialchange makes it rebuild the rings and
    ''' ticks through CreateDial, and Zoomchange makes it reapply the scale and offset.
    ''' </summary>
    Dim Dialchange As Boolean = False
    Dim Zoomchange As Boolean = False
    Dim MyPolar As New PolarStore
    ''' <summary>
    ''' A value of 0 means the full view. Values 1 to 7 pick a zoomed region by apparent wind angle
    ''' band, set by ChangeZoom and followed by checkzoom.
    ''' </summary>
    Dim ZoomQuadrant As Integer = 0
    Dim SpeedUnitsL As String
    ''' <summary>
    ''' This factor is set by SpeedUnits and copied into MyPolar so that its target speeds come out
    ''' in the chosen units.
    ''' </summary>
    Dim SpeedMultL As Single = 1
    Dim myDataType As Integer = IS_Polar
    Property DataType() As Integer
        Get
            DataType = myDataType
        End Get
        Set(ByVal value As Integer)
            myDataType = value
        End Set
    End Property

    Property SpeedUnits() As String
        Get
            SpeedUnits = SpeedUnitsL
        End Get
        Set(ByVal value As String)
            SpeedUnitsL = value
            ' Only the exact strings "Knots" and "MPH" change the factor. Any other string,
            ' including an empty one, gives a factor of 1.
            If SpeedUnitsL = "Knots" Then
                SpeedMultL = 1.944
            ElseIf SpeedUnitsL = "MPH" Then
                SpeedMultL = 2.237
            Else
                SpeedMultL = 1
            End If
            MyPolar.SpeedMult = SpeedMultL

        End Set
    End Property
    Function LoadPolar(ByVal filename As String) As String
        ' The PolarStore is only asked to read when the polar folder exists. Otherwise a message
        ' string is returned in place of its result.
        If My.Computer.FileSystem.DirectoryExists("C:\Zenredor Polars") Then
            LoadPolar = MyPolar.getPolar(filename)
        Else
            LoadPolar = "No Polars on file, function disabled."
        End If
    End Function
    Property NightMode() As Boolean
        Get
            NightMode = isNight
        End Get
        Set(ByVal value As Boolean)
            isNight = value
            EffPercent.NightMode = value
            ' Night mode halves the border opacity. It also sets Dialchange, so the redraw below
            ' rebuilds the ticks and labels in DarkOrange instead of White.
            If isNight Then
                Border1.BorderBrush.Opacity = 0.5
                Border2.BorderBrush.Opacity = 0.5
                Border3.BorderBrush.Opacity = 0.5

            Else
                Border1.BorderBrush.Opacity = 1
                Border2.BorderBrush.Opacity = 1
                Border3.BorderBrush.Opacity = 1
            End If
            Dialchange = True
            drawpointer()

        End Set

    End Property
    Property MaxSpeed() As Integer
        Get
            MaxSpeed = MaxSpeedL
        End Get
        Set(ByVal value As Integer)
            MaxSpeedL = value
            ' The value is floored at 5 and the dial is marked for rebuild, but nothing is drawn
            ' here. The new rings appear on the next drawpointer call, such as the next AWS, AWA
            ' or BoatSpeed change.
            If MaxSpeedL < 5 Then MaxSpeedL = 5
            Dialchange = True
        End Set
    End Property
    Property AWS() As Single
        Get
            AWS = AWSL
        End Get
        Set(ByVal value As Single)

            ' Changes of 0.1 or less are ignored and not stored. For example, AWSL 10 set to 10.08
            ' stays 10, which avoids redrawing for tiny fluctuations.
            If Math.Abs(value - AWSL) > 0.1 Then
                AWSL = value
                drawpointer()
            End If

        End Set

    End Property
    Property AWA() As Single
        Get
            AWA = AWAL
        End Get
        Set(ByVal value As Single)

            ' The angle deadband is 0.5, so a new AWA is only stored and drawn once it differs by
            ' more than half a degree.
            If Math.Abs(value - AWAL) > 0.5 Then
                AWAL = value
                drawpointer()
            End If

        End Set

    End Property
    Property BoatSpeed() As Single
        Get
            BoatSpeed = speedL
        End Get
        Set(ByVal value As Single)

            ' The speed deadband is 0.05. Small speed jitter neither updates speedL nor triggers a
            ' redraw.
            If Math.Abs(value - speedL) > 0.05 Then
                speedL = value
                drawpointer()
            End If

        End Set

    End Property
    Sub drawpointer()
        Dim VMG As Single
        Dim TrueDirection As Single
        Dim TrueWindspeed As Single
        Dim TargetSpeed As Single
        ' Nothing is drawn until the library is activated. The flags stay set, so the pending
        ' rebuild and zoom happen on the first call after activation.
        If Not Activate.LibActivated Then Exit Sub
        If Dialchange Then
            CreateDial()
        End If

        Dialchange = False
        ' checkzoom runs first so that a quadrant change caused by the new AWA sets Zoomchange
        ' before the transform block below.
        checkzoom()
        If Zoomchange Then
            ' The full view uses scale 1.0. Every zoomed quadrant uses 1.8.
            Select Case ZoomQuadrant
                Case 0
                    MainScale.ScaleX = 1.0
                    MainScale.ScaleY = MainScale.ScaleX
                Case Else
                    MainScale.ScaleX = 1.8
                    MainScale.ScaleY = MainScale.ScaleX
            End Select

            ' Each quadrant shifts the 1000-unit dial so that its region fills the view. Odd
            ' quadrants show the percentage box in a corner, and even ones hide it. Quadrant 0
            ' falls to Case Else, which ends with a zero translation and the box at the top right.
            Select Case ZoomQuadrant
                Case 1
                    MainMove.X = -800
                    MainMove.Y = 0
                    EffPercent.Opacity = 1
                    Dim Edge As New System.Windows.Thickness()
                    Edge.Top = 0
                    Edge.Left = 680
                    EffPercent.Margin = Edge
                Case 2
                    MainMove.X = -800
                    MainMove.Y = -400
                    EffPercent.Opacity = 0
                Case 3
                    EffPercent.Opacity = 1

                    Dim Edge As New System.Windows.Thickness
                    Edge.Top = 770
                    Edge.Left = 680
                    EffPercent.Margin = Edge

                    MainMove.X = -800
                    MainMove.Y = -800
                Case 4
                    MainMove.X = -400
                    MainMove.Y = -800
                    EffPercent.Opacity = 0
                Case 5
                    EffPercent.Opacity = 1

                    Dim Edge As New System.Windows.Thickness
                    Edge.Top = 770
                    Edge.Left = 0
                    EffPercent.Margin = Edge

                    MainMove.X = 0
                    MainMove.Y = -800
                Case 6
                    MainMove.X = 0
                    MainMove.Y = -400
                    EffPercent.Opacity = 0
                Case 7
                    EffPercent.Opacity = 1

                    Dim Edge As New System.Windows.Thickness
                    Edge.Top = 0
                    Edge.Left = 0
                    EffPercent.Margin = Edge

                    MainMove.X = 0
                    MainMove.Y = 0
                Case Else
                    MainMove.X = -800
                    MainMove.Y = 0
                    EffPercent.Opacity = 1

                    Dim Edge As New System.Windows.Thickness()
                    Edge.Top = 0
                    Edge.Left = 680
                    EffPercent.Margin = Edge
                    MainMove.X = 0
                    MainMove.Y = 0

            End Select

        End If
        Zoomchange = False

        ' Of the values CalcTrueWind fills in, only TrueDirection is used here, to aim the
        ' true-wind pointer.
        common.CalcTrueWind(AWSL, AWAL, speedL, TrueWindspeed, TrueDirection, VMG)
        Twind.TargetAngle = TrueDirection
        DrawPolar(AWSL, MaxSpeedL)
        Wind.Angle = AWAL

        Dim midframe As New System.Windows.Thickness
        ' The marker sits 350 units down at zero speed and at the top at MaxSpeedL. For example,
        ' with MaxSpeed 10 and speed 6 the margin is 350 × 0.4 = 140.
        midframe.Top = 350 * ((MaxSpeedL - speedL) / MaxSpeedL)
        Head.Margin = midframe
        ' DrawPolar leaves MyPolar.AWDirection at its last sweep angle. The real AWA is restored
        ' here before TargetSpeed is read.
        MyPolar.APWindSpeed = AWSL
        MyPolar.AWDirection = AWAL
        MyPolar.BoatSpeed = speedL
        TargetSpeed = MyPolar.TargetSpeed

        ' Efficiency is speed divided by target. For example, 6 against 7.5 shows "80%". A target
        ' of 0.01 or less blanks the text instead of dividing by almost zero.
        If TargetSpeed > 0.01 Then
            EffPercent.ShowText = FormatPercent(speedL / TargetSpeed, 0)
        Else
            EffPercent.ShowText = ""
        End If

        ' The arrow is fully opaque at or above target speed and dimmed to 0.7 below it.
        If speedL >= TargetSpeed Then
            ArrowBrush.Opacity = 1
        Else
            ArrowBrush.Opacity = 0.7
        End If
    End Sub

    Private Sub CreateDial()

        ' The dial is rebuilt from scratch in a 1000 × 1000 space centred at (500, 500), with an
        ' outer radius of 350.
        DialFace.Children.Clear()
        Dim penwidth As Single
        penwidth = 350
        Dim numberpos, ay As Single

        Dim scalecenter As New System.Drawing.Point
        numberpos = 30     'degreees between lines
        ay = 10        'degrees between minor divisions

        If MaxSpeed < 5 Then MaxSpeed = 5
        Dim ringSpacing As Single
        ' Each speed unit gets an equal share of the radius. For example, MaxSpeed 10 gives 35 per
        ' unit.
        ringSpacing = penwidth / MaxSpeed

        Dim ring As New Ellipse
        Dim margin As New System.Windows.Thickness
        Dim diameter, ringMargin As Single

        ' Ring z has a diameter of 2·z·spacing and a margin of 500 − z·spacing, so it stays
        ' centred. For example, z = 3 with spacing 35 gives a diameter of 210 spanning 395 to 605.
        For z = 1 To MaxSpeed
            'Draw ellipse
            ringMargin = 500 - (z * ringSpacing)

            diameter = (2 * z * ringSpacing)

            ring = New Ellipse
            margin.Top = ringMargin
            margin.Left = ringMargin

            ring.Margin = margin
            ring.Height = diameter
            ring.Width = diameter
            ring.StrokeThickness = 3
            ring.Stroke = Activate.MyAccent
            DialFace.Children.Add(ring)
        Next

        Dim ScaleLine As New Line

        For q = 0 To 12
            'Draw lines
            Dim j As Single
            Dim PX As Single
            Dim PY As Single

            Dim X1 As Single
            Dim Y1 As Single


            ' Major ticks run from −180 to 180 in steps of 30, giving 13 ticks whose ends coincide
            ' at the bottom. Labels use Abs(j), so both sides read 0 to 180.
            j = numberpos * q - 180
            common.PolarToRect(0, j, PX, PY)
            common.PolarToRect(penwidth * 1.02, j, X1, Y1)


            ScaleLine = New Line
            ScaleLine.StrokeThickness = 7
            If isNight Then
                ScaleLine.Stroke = Brushes.DarkOrange
            Else
                ScaleLine.Stroke = Brushes.White
            End If

            ' Each point is offset by the centre in X and mirrored about the centre in Y.
            ScaleLine.X1 = PX + 500
            ScaleLine.Y1 = 500 - PY
            ScaleLine.X2 = X1 + 500
            ScaleLine.Y2 = 500 - Y1


            DialFace.Children.Add(ScaleLine)

            ''Draw Label

            common.PolarToRect(penwidth * 1.13, j, X1, Y1)

            ' Labels sit at 1.13 times the radius, just outside the major tick ends at 1.02.
            scalecenter.X = X1 + 500
            scalecenter.Y = 500 - Y1

            If isNight Then
                common.MakeLabel(Format(Math.Abs(j), "0"), 0, scalecenter, 40, DialFace, Brushes.DarkOrange)
            Else
                common.MakeLabel(Format(Math.Abs(j), "0"), 0, scalecenter, 40, DialFace, Brushes.White)
            End If

            ' Two minor ticks go at j+10 and j+20 between each pair of majors. They are drawn from
            ' radius 350 out to 385.
            For z = 1 To 2
                'draw minor divisions

                common.PolarToRect(penwidth * 1.1, j + (z * ay), PX, PY)
                common.PolarToRect(penwidth, j + (z * ay), X1, Y1)
                ScaleLine = New Line
                ScaleLine.StrokeThickness = 7

                If isNight Then
                    ScaleLine.Stroke = Brushes.DarkOrange
                Else
                    ScaleLine.Stroke = Brushes.White
                End If


                ScaleLine.X1 = PX + 500
                ScaleLine.Y1 = 500 - PY
                ScaleLine.X2 = X1 + 500
                ScaleLine.Y2 = 500 - Y1

                DialFace.Children.Add(ScaleLine)

            Next

        Next

    End Sub
    ''' <summary>
    ''' The sweep uses finer steps near close-hauled and downwind angles: 12–50 in steps of 2,
    ''' 60–150 in steps of 5, and 156–180 in steps of 2. Each target speed becomes a radius, and
    ''' each point is mirrored in X so that both tacks are drawn.
    ''' </summary>
    Private Sub DrawPolar(ByVal Windspeed As Single, ByVal maxSpeed As Integer)

        Dim Scalemaster As Single
        Dim scalecenter As Single
        Dim RadialwindDir, radialspeed As Single
        Scalemaster = 350
        scalecenter = 500
        ' The divisor is kept at 5 or more, matching the ring scaling in CreateDial.
        If maxSpeed < 5 Then maxSpeed = 5
        MyPolar.BoatSpeed = speedL

        PolarFace.Children.Clear()
        MyPolar.APWindSpeed = Windspeed

        Dim PX, PY As Single
        Dim tp1 As PointCollection
        Dim tp2 As PointCollection
        Dim TpP As Polyline
        Dim BpP As Polyline

        ' Point is a structure, so each Add stores a copy, and reusing bp1 and bp2 across
        ' iterations is fine.
        Dim bp1, bp2 As New Point
        Try
            tp1 = New PointCollection
            tp2 = New PointCollection
            TpP = New Polyline
            BpP = New Polyline


            TpP.StrokeThickness = 5
            TpP.StrokeEndLineCap = PenLineCap.Round
            TpP.StrokeLineJoin = PenLineJoin.Round

            TpP.Stroke = Brushes.Red
            BpP.StrokeThickness = 5
            BpP.StrokeEndLineCap = PenLineCap.Round
            BpP.StrokeLineJoin = PenLineJoin.Round
            BpP.Stroke = Brushes.Red

            RadialwindDir = 12
            Do
                MyPolar.AWDirection = RadialwindDir

                ' The radius is scaled like the rings. For example, a target of 7 with maxSpeed 10
                ' gives 7 × 350 / 10 = 245 units.
                radialspeed = MyPolar.TargetSpeed * Scalemaster / maxSpeed

                common.PolarToRect(radialspeed, RadialwindDir, PX, PY)

                ' Angles with no positive target speed are skipped on both sides, so tp1 and tp2
                ' always grow together.
                If radialspeed > 0 Then
                    bp1.X = PX + scalecenter
                    bp1.Y = scalecenter - PY
                    tp1.Add(bp1)
                    bp2.X = -PX + scalecenter
                    bp2.Y = scalecenter - PY
                    tp2.Add(bp2)
                End If

                RadialwindDir += 2
            Loop Until RadialwindDir > 50
            RadialwindDir = 60
            Do
                MyPolar.AWDirection = RadialwindDir
                radialspeed = MyPolar.TargetSpeed * Scalemaster / maxSpeed
                common.PolarToRect(radialspeed, RadialwindDir, PX, PY)
                If radialspeed > 0 Then
                    bp1.X = PX + scalecenter
                    bp1.Y = scalecenter - PY
                    tp1.Add(bp1)
                    bp2.X = -PX + scalecenter
                    bp2.Y = scalecenter - PY
                    tp2.Add(bp2)
                End If

                RadialwindDir += 5
            Loop Until RadialwindDir > 150
            RadialwindDir = 156
            Do
                MyPolar.AWDirection = RadialwindDir
                radialspeed = MyPolar.TargetSpeed * Scalemaster / maxSpeed

                common.PolarToRect(radialspeed, RadialwindDir, PX, PY)
                If radialspeed > 0 Then
                    bp1.X = PX + scalecenter
                    bp1.Y = scalecenter - PY
                    tp1.Add(bp1)
                    bp2.X = -PX + scalecenter
                    bp2.Y = scalecenter - PY
                    tp2.Add(bp2)
                End If

                RadialwindDir += 2

            Loop Until RadialwindDir > 180
            ' The two collections have equal counts because both are added to in the same branch.
            For z As Integer = 0 To tp1.Count - 1
                TpP.Points.Add(tp1(z))
                BpP.Points.Add(tp2(z))
            Next
            PolarFace.Children.Add(BpP)
            PolarFace.Children.Add(TpP)


        Catch
            ' Any failure shows the error text. The polylines are added only after all sweeps
            ' succeed, so a failed draw leaves the face empty.
            MsgBox(ErrorToString())
        End Try
    End Sub
    ''' <summary>
    ''' This toggles the zoom. From the full view, the AWA band picks a quadrant; for example, 135
    ''' gives 3. From any zoomed view, it returns to 0.
    ''' </summary>
    Private Sub ChangeZoom()
        If ZoomQuadrant = 0 Then

            Select Case AWAL
                Case Is < 60
                    ZoomQuadrant = 1
                Case Is < 120
                    ZoomQuadrant = 2
                Case Is < 170
                    ZoomQuadrant = 3
                Case Is < 190
                    ZoomQuadrant = 4
                Case Is < 240
                    ZoomQuadrant = 5
                Case Is < 300
                    ZoomQuadrant = 6
                Case Is < 360
                    ZoomQuadrant = 7
                ' An AWA of 360 or more keeps the full view. A negative AWA matches the first case
                ' and gives 1.
                Case Else
                    ZoomQuadrant = 0
            End Select
        Else
            ZoomQuadrant = 0
        End If
        ' The transform is forced to reapply even when the quadrant is unchanged.
        Zoomchange = True
        drawpointer()
    End Sub
    ''' <summary>
    ''' While zoomed, the view follows the AWA into its current band. The full view is never changed
    ''' here, and an AWA of 360 or more leaves the quadrant as it was.
    ''' </summary>
    Private Sub checkzoom()
        Dim LastQ As Integer
        LastQ = ZoomQuadrant

        If ZoomQuadrant > 0 Then
            Select Case AWAL
                Case Is < 60
                    ZoomQuadrant = 1
                Case Is < 120
                    ZoomQuadrant = 2
                Case Is < 170
                    ZoomQuadrant = 3
                Case Is < 190
                    ZoomQuadrant = 4
                Case Is < 240
                    ZoomQuadrant = 5
                Case Is < 300
                    ZoomQuadrant = 6
                Case Is < 360
                    ZoomQuadrant = 7
            End Select
        End If
        If ZoomQuadrant <> LastQ Then
            Zoomchange = True

        End If

    End Sub
    Private Sub SuperSailW_Checked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim filename As String
        ' The header is read late-bound from the clicked MenuItem. It is the bare file name that
        ' GetPolarList stripped, and the folder and extension are rebuilt around it.
        filename = e.Source.header()
        If Len(filename) > 0 Then
            filename = "C:\Zenredor Polars\" & filename & ".plr"
            LoadPolar(filename)
        End If

    End Sub
    Private Sub UserControl_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles MyBase.Loaded
        Me.FontFamily = Activate.GlobalFont
        ' Both flags are set so the first draw builds the dial and applies the view. The menu is
        ' filled afterwards.
        Dialchange = True
        Zoomchange = True
        drawpointer()
        GetPolarList()
    End Sub

    Public Event Checked As RoutedEventHandler
    Private Sub GetPolarList()

        ' The polar folder is created when it is missing, so the file listing below has a folder
        ' to read.
        If Not My.Computer.FileSystem.DirectoryExists("C:\Zenredor Polars") Then
            My.Computer.FileSystem.CreateDirectory("C:\Zenredor Polars")

        End If

        Dim files As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
        files = My.Computer.FileSystem.GetFiles("C:\Zenredor Polars", FileIO.SearchOption.SearchTopLevelOnly, New String() {"*.plr"})
        Dim filename As String
        Dim myhandler As RoutedEventHandler

        ' Old items are cleared first. With no .plr files, the menu is left empty.
        Grid2.ContextMenu.Items.Clear()
        If files.Count = 0 Then Exit Sub
        For x = 0 To files.Count - 1
            filename = files(x)
            ' The folder prefix and the extension are cut by length. For example, "…\Boat.plr"
            ' becomes "Boat".
            filename = Right(filename, Len(filename) - Len("C:\Zenredor Polars\"))
            filename = Left(filename, Len(filename) - Len(".plr"))
            Dim MI As New MenuItem
            MI.Header = filename
            ' Every item's Click goes to SuperSailW_Checked, which loads the file named by its
            ' header.
            myhandler = New RoutedEventHandler(AddressOf Me.SuperSailW_Checked)
            AddHandler MI.Click, myhandler
            Grid2.ContextMenu.Items.Add(MI)
        Next
    End Sub

    Private mydata As common.Idata
    Property Data() As PribeRex.common.Idata
        Get
            Data = mydata
        End Get
        Set(ByVal value As PribeRex.common.Idata)
            mydata = value
            ' Values go through the property setters, so each deadband applies and each accepted
            ' change redraws.
            BoatSpeed = mydata.STW
            AWA = mydata.AWA
            AWS = mydata.AWS
            ' MaxSpeed grows to fit a faster STW. The Single is rounded to an Integer on
            ' assignment; for example, 12.4 gives 12. The rings rebuild on the next redraw.
            If mydata.STW > MaxSpeedL Then
                MaxSpeed = mydata.STW
            End If
        End Set
    End Property

    Private Sub Gback_MouseLeftButtonDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles Gback.MouseLeftButtonDown
        ' A left click on the background toggles between the full and zoomed views.
        ChangeZoom()
    End Sub

    Dim MyDataSource As Integer
    Property DataSource() As Integer
        Get
            DataSource = MyDataSource
        End Get
        Set(value As Integer)
            MyDataSource = value
        End Set
    End Property
End Class
