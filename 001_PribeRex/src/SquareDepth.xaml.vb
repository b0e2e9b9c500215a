' A WPF user control that shows the current depth as text, together with a filled graph of the
' last 21 depth readings scaled against a full-scale depth that depends on the units, plus water
' temperature and a keel picture. Readings arrive through Data or Depth. Depth's setter shifts the
' history buffer and calls ShowDepth, which rebuilds Dgraph's points. Metric and NightMode also
' redraw at once through ShowDepth, while alarm settings only take effect on the next redraw. In
' demo mode a one-second timer feeds random depths through Depth.
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Public Class SquareDepth

    ''' <summary>
    ''' A Windows Forms timer raises Tick on the thread that created it, so dtimer_Tick can set
    ''' Depth and touch the control's elements directly.
    ''' </summary>
    Private WithEvents dTimer As New System.Windows.Forms.Timer

    Private isNight As Boolean = False
    Private IsMetric As Boolean = False
    Private isDemo As Boolean = False
    Private KeelTypeL As Integer
    ''' <summary>
    ''' Starts above twice either full-scale value, so a redraw before the first real reading keeps
    ''' the graph hidden.
    ''' </summary>
    Private DepthL As Single = 1000.0F
    ''' <summary>
    ''' Full-scale graph depth: 50 in feet or 20 in metres, set by Metric and also shown by
    ''' LabelMax.
    ''' </summary>
    Private DepthMaxL As Single = 50.0F
    Private AlarmDepthL As Single = 0
    Private AlarmOnL As Boolean = False
    Private WatertempstringL As String = ""
    ''' <summary>
    ''' Counts the history held in depths. It jumps to 20 on the first valid reading and is capped
    ''' at 21, and ShowDepth draws only above 19.
    ''' </summary>
    Private depthCount As Integer
    Private DUnits As String = "Depth Ft."
    ''' <summary>
    ''' Holds 21 readings, with index 0 the newest and index 20 the oldest.
    ''' </summary>
    Private depths(20) As Single
    ''' <summary>
    ''' Captured from the XAML in Initialized so that turning night mode off can restore the day
    ''' colours.
    ''' </summary>
    Private BackBrush, GraphBrush As Brush
    Private myDataType As Integer = IS_Depth
    Private mydata As New common.Idata

    Public Property DataType() As Integer
        Get
            Return myDataType
        End Get
        Set(ByVal value As Integer)
            myDataType = value
        End Set
    End Property
    Public Property Keeltype() As Integer
        Get
            Return KeelTypeL
        End Get
        Set(ByVal value As Integer)
            KeelTypeL = value
            ' Values 0 to 5 each pick an image. Any other value falls back to the full keel and
            ' stores 0, so the getter returns 0 after setting, say, 9.
            Select Case KeelTypeL
                Case 0
                    Keel.Source = New BitmapImage(New Uri("pack://application:,,,/PribeRex;component/Resources/fullkeel.PNG"))
                Case 1
                    Keel.Source = New BitmapImage(New Uri("pack://application:,,,/PribeRex;component/Resources/finkeel.PNG"))
                Case 2
                    Keel.Source = New BitmapImage(New Uri("pack://application:,,,/PribeRex;component/Resources/keeltype2.PNG"))
                Case 3
                    Keel.Source = New BitmapImage(New Uri("pack://application:,,,/PribeRex;component/Resources/keeltype3.PNG"))
                Case 4
                    Keel.Source = New BitmapImage(New Uri("pack://application:,,,/PribeRex;component/Resources/keeltype4.PNG"))
                Case 5
                    Keel.Source = New BitmapImage(New Uri("pack://application:,,,/PribeRex;component/Resources/keeltype5.PNG"))
                Case Else
                    Keel.Source = New BitmapImage(New Uri("pack://application:,,,/PribeRex;component/Resources/fullkeel.PNG"))
                    KeelTypeL = 0
            End Select
        End Set
    End Property

    Public Property Metric() As Boolean
        Get
            Return IsMetric
        End Get
        Set(ByVal value As Boolean)
            IsMetric = value
            ' Only the labels and the scale change here. Readings already in depths are not
            ' converted, so older samples are drawn against the new scale until they are pushed
            ' out.
            If IsMetric Then
                DUnits = "Depth M."
                LabelMax.ShowText = "20"
                DepthMaxL = 20.0F
            Else
                DUnits = "Depth Ft."
                DepthMaxL = 50.0F
                LabelMax.ShowText = "50"
            End If
            UnitLabel.ShowText = DUnits
            ShowDepth()
        End Set
    End Property
    Public Property DemoMode() As Boolean
        Get
            Return isDemo
        End Get
        Set(ByVal value As Boolean)
            ' The interval is fixed at one second, and the timer runs only while demo mode is on.
            dTimer.Interval = 1000
            isDemo = value
            If isDemo Then
                dTimer.Enabled = True
            Else
                dTimer.Enabled = False
            End If
        End Set
    End Property
    Public Property Depth() As Single
        Get
            Return DepthL
        End Get
        Set(ByVal value As Single)
            DepthL = value
            ' A reading of -1 or above 10000 shows "--" and returns before the history and graph
            ' are touched. DepthL still keeps that value, though, for later redraws.
            If DepthL = -1 Or Depth > 10000 Then
                DepthLabel.ShowText = "--"
                Exit Property
            End If
            ' Under 10 the depth keeps one decimal (7.34 shows "7.3"); otherwise it is rounded to
            ' a whole number (12.6 shows "13").
            If Depth < 10.0 Then
                DepthLabel.ShowText = Format(DepthL, "0.0")
            Else
                DepthLabel.ShowText = Format(DepthL, "00")
            End If
            Dim i As Integer
            ' The first valid reading fills every slot with itself and sets the count to 20, so
            ' after the shift below the count is 21 and a flat graph appears at once.
            If depthCount = 0 Then
                For i = 0 To 20
                    depths(i) = DepthL
                Next
                depthCount = 20
            End If
            ' Moves each older reading one slot toward index 20, dropping the oldest one.
            For i = 20 To 1 Step -1
                depths(i) = depths(i - 1)
            Next
            depths(0) = Depth
            depthCount += 1
            If depthCount > 21 Then
                depthCount = 21
            End If

            ShowDepth()
        End Set
    End Property
    Public Property AlarmDepth() As Single
        Get
            Return AlarmDepthL
        End Get
        Set(ByVal value As Single)
            AlarmDepthL = value
        End Set
    End Property
    Public Property AlarmOn() As Boolean
        Get
            Return AlarmOnL
        End Get
        Set(ByVal value As Boolean)
            AlarmOnL = value
        End Set
    End Property
    ''' <summary>
    ''' Builds 23 polygon points. The 21 samples run from x=930 (newest) leftward in steps of 46.5
    ''' down to x=0 (oldest). Depth maps linearly from y=0 to y=820 at full scale, so 25 ft on the
    ''' 50 ft scale gives y=410, and anything at or beyond full scale is clamped to 820. Two extra
    ''' points at y=1640 close the shape below the curve.
    ''' </summary>
    Private Sub ShowDepth()
        Dim margin As Single = 0.0
        Dim y, graphHeight, xoffset, xscale As Integer
        Dim gp(22) As System.Windows.Point
        Dim ax, ay As Single

        ' Drawing is skipped while the control's Height is below 10.
        If Me.Height < 10 Then
            Exit Sub
        End If
        xoffset = 0
        graphHeight = 820
        xscale = 930
        ' The graph is hidden when the current depth is more than twice full scale, for example
        ' above 100 ft.
        If DepthL > DepthMaxL * 2 Then
            Dgraph.Opacity = 0
        Else
            Dgraph.Opacity = 1
        End If
        If depthCount > 19 Then
            If DepthL <= DepthMaxL * 2 Then Dgraph.Opacity = 1
            margin = 46.5
            For i As Integer = 0 To 20
                ax = xscale - (margin * i)
                If depths(i) < DepthMaxL Then
                    ay = (depths(i) * graphHeight / DepthMaxL + xoffset)
                    gp(i).X = ax
                    gp(i).Y = ay
                Else
                    gp(i).X = ax
                    gp(i).Y = graphHeight
                End If
            Next
            gp(21).X = 0
            gp(21).Y = graphHeight * 2
            gp(22).X = xscale
            gp(22).Y = graphHeight * 2
            ' The alarm colour wins over both the night and day fills whenever the alarm is on and
            ' the current depth is at or below the alarm depth.
            If DepthL <= AlarmDepthL And AlarmOnL Then
                Dgraph.Fill = Brushes.Red
            Else
                If isNight Then
                    Dgraph.Fill = Brushes.Brown
                Else
                    Dgraph.Fill = GraphBrush
                End If
            End If
            ' The whole point list is rebuilt on each redraw rather than updated in place.
            Dgraph.Points.Clear()
            For y = 0 To 22
                Dgraph.Points.Add(gp(y))
            Next
        Else
            Dgraph.Opacity = 0
        End If

    End Sub
    ''' <summary>
    ''' Besides its own colours, this pushes the mode to every child label and dims the borders. The
    ''' closing ShowDepth call re-applies red if the alarm condition still holds.
    ''' </summary>
    Public Property NightMode() As Boolean
        Get
            Return isNight
        End Get
        Set(ByVal value As Boolean)
            isNight = value
            DepthLabel.NightMode = value
            LabelMax.NightMode = value
            ZeroLabel.NightMode = value
            UnitLabel.NightMode = value
            WaterTempLabel.NightMode = value
            If isNight Then
                DGrid.Background = Brushes.Black
                Dgraph.Fill = Brushes.Brown
                Border1.Opacity = 0.5
                Border2.Opacity = 0.5
            Else
                DGrid.Background = BackBrush
                Dgraph.Fill = GraphBrush
                Border1.Opacity = 1
                Border2.Opacity = 1
            End If
            ShowDepth()
        End Set
    End Property
    Public Property WaterTempString() As String
        Get
            Return WatertempstringL
        End Get
        Set(ByVal value As String)
            WatertempstringL = value
            WaterTempLabel.ShowText = WaterTempString
        End Set
    End Property
    ''' <summary>
    ''' Rnd returns values in [0,1), so metric demo depths fall between 1 and 6 m, and feet demo
    ''' depths fall between 8 and 20 ft.
    ''' </summary>
    Private Sub dtimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dTimer.Tick
        If IsMetric Then
            Depth = 4.0F + (Rnd() * 2) - (Rnd() * 3)
        Else
            Depth = 16.0F + (Rnd() * 4) - (Rnd() * 8)
        End If
    End Sub

    Private Sub DepthGraph_Initialized(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Initialized
        ' These are read before any NightMode change so that they hold the XAML's day brushes.
        BackBrush = DGrid.Background
        GraphBrush = Dgraph.Fill
        Me.FontFamily = Activate.GlobalFont
    End Sub

    Private Sub UserControl_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ' Disabling the timer on load stops a demo that was switched on before the control loaded.
        dTimer.Enabled = False
        Me.VisualBitmapScalingMode = BitmapScalingMode.HighQuality
    End Sub
    Public Property Data() As common.Idata
        Get
            Return mydata
        End Get
        Set(ByVal value As common.Idata)
            mydata = value
            ' Depth is applied before the alarm fields, so the redraw it triggers checks the alarm
            ' settings from the previous Data. A temperature of -100 or below counts as absent and
            ' leaves the label empty.
            Depth = mydata.Depth
            If mydata.WaterTemp > -100 Then
                WaterTempString = Format(mydata.WaterTemp, "0.0") & " " & mydata.TempUnits
            Else
                WaterTempString = ""
            End If
            AlarmOn = mydata.DepthAlarm
            AlarmDepth = mydata.AlarmDepth
        End Set
    End Property
    ''' <summary>
    ''' Only stored and returned here.
    ''' </summary>
    Private MyDataSource As Integer
    Public Property DataSource() As Integer
        Get
            Return MyDataSource
        End Get
        Set(ByVal value As Integer)
            MyDataSource = value
        End Set
    End Property
End Class
