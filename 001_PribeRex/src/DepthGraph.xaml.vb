Imports System.Windows.Shapes
Imports System.Windows
Imports System.Windows.Media
Imports System.Timers
Partial Public Class DepthGraph

    ''' <summary>
    ''' This timer raises Tick on the thread that created the control, so the demo handler can set
    ''' Depth and touch the UI directly.
    ''' </summary>
    Private WithEvents dTimer As New Windows.Forms.Timer
    Private isNight As Boolean = False
    Private IsMetric As Boolean = False
    Private isDemo As Boolean = False
    Private KeelTypeL As Integer
    Private DepthL As Single = 1000.0F

    ''' <summary>
    ''' Full-scale depth of the graph. It must match the LabelMax text; Metric sets both together.
    ''' </summary>
    Private DepthMaxL As Single = 50.0F
    Private AlarmDepthL As Single = 0.0F
    Private AlarmOnL As Boolean = False
    Private WatertempStringL As String = ""
    Private depthCount As Integer = 0
    Private DUnits As String = "Depth Ft."
    ''' <summary>
    ''' Keeltype As Integer    Determines which keel shape to display
    ''' </summary>
    ''' <value>0 for full keel, 1 for fin keel</value>
    ''' <returns>0 for full keel, 1 for fin keel</returns>
    ''' <remarks>Optional</remarks>
    Public Property Keeltype() As Integer
        Get
            Return KeelTypeL
        End Get
        Set(ByVal value As Integer)
            KeelTypeL = value

            ' Values outside 0 to 5 show the same image as 5.
            Select Case KeelTypeL
                Case 0
                    Me.Keel.Source = New Imaging.BitmapImage(New Uri("pack://application:,,,/PribeRex;component/Resources/fullkeel.PNG"))
                Case 1
                    Me.Keel.Source = New Imaging.BitmapImage(New Uri("pack://application:,,,/PribeRex;component/Resources/finkeel.PNG"))
                Case 2
                    Me.Keel.Source = New Imaging.BitmapImage(New Uri("pack://application:,,,/PribeRex;component/Resources/keeltype2.PNG"))
                Case 3
                    Me.Keel.Source = New Imaging.BitmapImage(New Uri("pack://application:,,,/PribeRex;component/Resources/keeltype3.PNG"))
                Case 4
                    Me.Keel.Source = New Imaging.BitmapImage(New Uri("pack://application:,,,/PribeRex;component/Resources/keeltype4.PNG"))
                Case 5
                    Me.Keel.Source = New Imaging.BitmapImage(New Uri("pack://application:,,,/PribeRex;component/Resources/keeltype5.PNG"))
                Case Else
                    Me.Keel.Source = New Imaging.BitmapImage(New Uri("pack://application:,,,/PribeRex;component/Resources/keeltype5.PNG"))
            End Select

        End Set
    End Property

    ''' <summary>
    ''' Metric As Boolean   True for Metric units (Depth meters) False for Standard(Depth Ft)
    ''' </summary>
    ''' <value>True for Metric, False for Standard</value>
    ''' <returns>True for Metric, False for Standard</returns>
    Public Property Metric() As Boolean
        Get
            Return IsMetric
        End Get
        Set(ByVal value As Boolean)
            IsMetric = value

            ' Changing units rescales the existing history at once. Stored depths are not
            ' converted.
            If IsMetric Then
                DUnits = My.Resources.strings.DepthM
                Me.LabelMax.ShowText = "20"
                DepthMaxL = 20.0F
            Else
                DUnits = My.Resources.strings.DepthFt
                DepthMaxL = 50.0F
                Me.LabelMax.ShowText = "50"
            End If
            Me.UnitLabel.ShowText = DUnits
            ShowDepth()
        End Set
    End Property

    ''' <summary>
    ''' DemoMode As Boolean    Set to true to display randomly generated depths
    ''' </summary>
    ''' <value>True to start Demo Mode</value>
    ''' <returns>True to start Demo Mode</returns>
    ''' <remarks>Random numbers for testing</remarks>
    Public Property DemoMode() As Boolean
        Get

            Return isDemo
        End Get
        Set(ByVal value As Boolean)
            ' Demo readings arrive once a second.
            dTimer.Interval = 1000
            isDemo = value

            If isDemo Then
                dTimer.Enabled = True
            Else
                dTimer.Enabled = False

            End If
        End Set
    End Property

    ''' <summary>
    ''' Depth As Single  Water Depth in same units as metric/standard
    ''' </summary>
    ''' <value>Measured depth</value>
    ''' <returns>Most current measured depth</returns>
    ''' <remarks>Depth is plotted in scrolling chart</remarks>
    Public Property Depth() As Single
        Get
            Return DepthL
        End Get
        Set(ByVal value As Single)
            DepthL = value

            ' -1 or above 10000 means no reading. The label shows "--" and the history is left
            ' unchanged.
            If (DepthL = -1) Or Depth > 10000 Then
                Me.DepthLabel.ShowText = "--"
                Return
            End If

            ' Shallow depths get one decimal: 9.46 shows "9.5" and 12.6 shows "13".
            If Depth < 10 Then
                Me.DepthLabel.ShowText = Microsoft.VisualBasic.Format(DepthL, "0.0")
            Else
                Me.DepthLabel.ShowText = Microsoft.VisualBasic.Format(DepthL, "00")
            End If

            Dim i As Integer
            ' The first valid reading fills every slot, so the graph appears at once as a flat
            ' line instead of waiting for 20 readings.
            If depthCount = 0 Then
                For i = 0 To 20
                    depths(i) = DepthL

                Next
                depthCount = 20

            End If

            ' depths(0) is newest and depths(20) oldest; the oldest value is dropped.
            For i = 20 To 1 Step -1   'shift the array down one slot
                depths(i) = depths(i - 1)
            Next

            depths(0) = Depth
            depthCount = depthCount + 1

            ' Only zero versus non-zero and the "> 19" test in ShowDepth use this count, so it is
            ' capped.
            If depthCount > 21 Then
                depthCount = 21
            End If
            ShowDepth() 'display the depth on the graph
        End Set
    End Property

    ''' <summary>
    ''' AlarmDepth As Single  Depth at or below which the graph is shown in red while the alarm is on
    ''' </summary>
    Public Property AlarmDepth() As Single
        Get
            Return AlarmDepthL
        End Get
        Set(ByVal value As Single)
            AlarmDepthL = value
        End Set
    End Property

    ''' <summary>
    ''' AlarmOn As Boolean  True to enable the depth alarm
    ''' </summary>
    Public Property AlarmOn() As Boolean
        Get
            Return AlarmOnL
        End Get
        Set(ByVal value As Boolean)
            AlarmOnL = value
        End Set
    End Property

    ''' <summary>
    ''' 21 slots, indices 0 to 20.
    ''' </summary>
    Private depths(20) As Single    'storage for depth array
    Private BackBrush As Brush
    Private GraphBrush As Brush

    ''' <summary>
    ''' Plots the history on a 930 by 630 canvas that the Viewbox stretches. Y grows downward, so
    ''' deeper water is drawn lower.
    ''' </summary>
    Private Sub ShowDepth()

        Dim dx As Single = 0.0F

        If Me.Height < 10 Then Return

        Dim Y As Single
        Dim x As Single
        Dim i As Integer
        Dim zeroY As Integer = 0        'bottom of graph
        Dim botY As Integer = 630       'bottom of graph
        Dim rightX As Integer = 930       'right side of graph
        Dim pointArray(22) As Point     'graph point array
        If depthCount > 19 Then         'wait for the first 20 values

            Me.Dgraph.Opacity = 1
            ' 930 / 20 spaces the 21 points across the full width. The newest point is at x=930,
            ' and i=20 lands at x=0.
            dx = 46.5F
            For i = 0 To 20   'calculate the graph point array values
                x = rightX - dx * i                   'x and y are the screen coordinates
                If depths(i) < DepthMaxL Then
                    ' Example: metric full scale 20 and depth 5 give Y = 5 * 630 / 20 = 157.5.
                    ' Depths at or beyond full scale sit on the bottom edge.
                    Y = depths(i) * botY / DepthMaxL + zeroY
                    pointArray(i).X = x
                    pointArray(i).Y = Y
                Else
                    pointArray(i).X = x
                    pointArray(i).Y = botY
                End If


            Next

            ' Two bottom corners close the shape so Fill shades the band between the depth line
            ' and the bottom of the graph.
            pointArray(21).X = 0
            pointArray(21).Y = botY
            pointArray(22).X = rightX
            pointArray(22).Y = botY
            ' The alarm tests only the latest depth. Red overrides the night colour.
            If DepthL <= AlarmDepthL And AlarmOnL Then
                'display brush in red
                Dgraph.Fill = Brushes.Red
            ElseIf isNight Then
                Dgraph.Fill = Brushes.Brown
            Else
                Dgraph.Fill = GraphBrush
            End If

            Dgraph.Points.Clear()
            For i = 0 To 22

                Dgraph.Points.Add(pointArray(i))

            Next

        Else
            ' Hidden until the first valid reading, while depthCount is still 0.
            Me.Dgraph.Opacity = 0
        End If
    End Sub
    ''' <summary>
    ''' WaterTempString As String  String that specifies water temperature for display
    ''' </summary>
    ''' <remarks>Water temperature is a string to allow it to be in any units</remarks>
    Public Property WaterTempString() As String
        Get
            Return WatertempStringL
        End Get
        Set(ByVal value As String)
            WatertempStringL = value
            WaterTempLabel.ShowText = WatertempStringL
        End Set
    End Property

    ''' <summary>
    ''' NightMode As Boolean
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
            Me.WaterTempLabel.NightMode = value
            If isNight Then
                DGrid.Background = Brushes.Black
                ' ShowDepth below re-applies the alarm colour over this fill.
                Dgraph.Fill = Brushes.Brown
                Border1.Opacity = 0.5
                Border2.Opacity = 0.5
            Else
                DGrid.Background = BackBrush
                Dgraph.Fill = GraphBrush
                Border1.Opacity = 1.0
                Border2.Opacity = 1.0

            End If
            ShowDepth()
        End Set

    End Property

    Private Sub dtimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dTimer.Tick
        If IsMetric Then
            ' Rnd returns values from 0 up to 1, so metric demo depths fall roughly between 1 and
            ' 6, and standard ones between 8 and 20.
            Depth = 4.0F + (Rnd() * 2.0F) - (Rnd() * 3.0F)
        Else
            Depth = 16.0F + (Rnd() * 4.0F) - (Rnd() * 8.0F)
        End If
    End Sub

    Private Sub DepthGraph_Initialized(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Initialized
        ' Keeps the colours set in the XAML so that turning night mode off can restore them.
        BackBrush = DGrid.Background
        GraphBrush = Dgraph.Fill
        Me.FontFamily = Activate.GlobalFont
    End Sub


    Private Sub UserControl_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ' This stops a demo started before the control loaded, so DemoMode must be set after
        ' Loaded to keep running.
        dTimer.Enabled = False


        Me.VisualBitmapScalingMode = Media.BitmapScalingMode.HighQuality
    End Sub
    Dim mydata As New common.Idata
    Public Property Data() As common.Idata
        Get
            Return mydata
        End Get
        Set(ByVal value As common.Idata)
            mydata = value

        End Set
    End Property

End Class
