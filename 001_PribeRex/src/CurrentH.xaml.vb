Imports System.Windows.Media
''' <summary>
''' Draws the water current as an arrow over a compass whose top is the boat's heading. Every input
''' setter redraws straight away, so inputs can arrive in any order.
''' </summary>
Public Class CurrentH

    Private isnight As Boolean = False
    Private myCTS As Single = 0.0F
    Private mySOG As Single = 0.0F
    Private myCOG As Single = 0.0F

    Private myHDG As Single

    Private SW As Single


    ''' <summary>Speed Water</summary>
    Public Property SpeedWater() As Single
        Get

            Return SW
        End Get
        Set(ByVal value As Single)
            SW = value
            ShowCurrent()
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the vessel's heading in degrees
    ''' </summary>
    Public Property BoatHeading() As Single

        Get
            Return myHDG
        End Get
        Set(ByVal value As Single)
            myHDG = value
            Me.CDial.HDGtop = myHDG
            Me.PointAngle.Angle = myCTS - myHDG
            ShowCurrent()
        End Set

    End Property

    ''' <summary>
    ''' Gets or sets the vessel's course over ground in degrees
    ''' </summary>
    Public Property COG() As Single
        Get

            Return myCOG
        End Get
        Set(ByVal value As Single)
            myCOG = value
            ShowCurrent()
        End Set

    End Property

    ''' <summary>
    ''' Gets or sets the vessel's speed over ground in knots
    ''' </summary>
    Public Property SOG() As Single
        Get
            Return mySOG
        End Get
        Set(ByVal value As Single)
            mySOG = value
            ShowCurrent()
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the vessel's Course Through Water in degrees
    ''' </summary>
    Public Property CTS() As Single
        Get
            Return myCTS
        End Get
        Set(ByVal value As Single)
            myCTS = value
            ' The pointer is drawn relative to the heading at the top of the dial, so BoatHeading
            ' recomputes it too.
            Me.PointAngle.Angle = myCTS - myHDG

            Me.ShowCurrent()

        End Set
    End Property
    ''' <summary>
    ''' Sets or gets current night mode from instrument panel
    ''' </summary>
    ''' <value>Current night setting</value>
    ''' <returns>Current night setting</returns>
    Public Property nightmode() As Boolean
        Get

            Return isnight
        End Get
        Set(ByVal value As Boolean)
            Me.isnight = value


            Me.CDial.nightmode = value
            Me.CurKts.NightMode = value

            If isnight Then
                BoatRight.Stroke = Brushes.DarkOrange
                BoatLeft.Stroke = Brushes.DarkOrange
            Else
                BoatRight.Stroke = Brushes.White
                BoatLeft.Stroke = Brushes.White
            End If

        End Set
    End Property

    ''' <summary>
    ''' The current is the ground vector (SOG at COG) minus the water vector (SW at HDG). For
    ''' example, SOG 6 at 0 with SW 5 at 0 gives a magnitude of 1. At SOG 0.01 or below it returns
    ''' 0 and leaves the ByRef arguments untouched.
    ''' </summary>
    Public Function CurrentMagnitude(ByRef angle As Double, ByRef StartX As Single, ByRef startY As Single) As Single
        Dim magnitude As Double = 0
        Dim myLength As Double = SOG
        Dim groundX As Single
        Dim groundY As Single
        Dim waterX As Single
        Dim waterY As Single
        Dim currentX As Single
        Dim currentY As Single

        ' This guard also keeps the divisions by SOG below from dividing by zero.
        If SOG > 0.01 Then
            common.PolarToRect(myLength, myCOG, groundX, groundY)
            myLength = SW
            common.PolarToRect(myLength, myHDG, waterX, waterY)
            currentX = groundX - waterX
            currentY = groundY - waterY
            angle = common.PolarAngfromRect(currentX, currentY)
            magnitude = Math.Sqrt(currentX * currentX + currentY * currentY)
            StartX = waterX / SOG
            startY = waterY / SOG
        End If

        Return magnitude
    End Function

    Dim myCurrentAngle As Single = 0.0F
    Dim myCurrentSpeed As Single = 0.0F
    Dim mouseloc As System.Windows.Point
    Dim startLeft As Single = 0
    Dim startTop As Single = 0
    Dim mySpeedUnits As String = ""

    ''' <summary>
    ''' Gets or sets the speed units, such as kts, mph etc.  This string is displayed after the numerica value.
    ''' </summary>
    Public Property SpeedUnits() As String
        Get
            Return mySpeedUnits
        End Get
        Set(ByVal value As String)
            mySpeedUnits = value
        End Set
    End Property

    ''' <summary>
    ''' Hides the arrow by scaling it to zero length when there is no usable SOG. The label then
    ''' keeps its last text.
    ''' </summary>
    Public Sub ShowCurrent()
        Dim startx As Single
        Dim startY As Single

        If SOG > 0.01 Then
            ' The arrow is always drawn full length. The speed appears only in the label.
            Currentscale.ScaleY = 1.0
            Me.myCurrentSpeed = CurrentMagnitude(Me.myCurrentAngle, startx, startY)
            ' The dial is turned so the heading is at the top, so the arrow angle is made relative
            ' to the heading.
            CurrentAngle.Angle = Me.myCurrentAngle - myHDG
            ' SpeedUnits does not redraw, so a new unit string appears only on the next input
            ' change.
            Me.CurKts.ShowText = Format(myCurrentSpeed, "0.00") & " " & mySpeedUnits

        Else
            Currentscale.ScaleY = 0.0
        End If
    End Sub

    Private Sub CurrentH_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        Me.FontFamily = Activate.GlobalFont
    End Sub


    Private MyDataSource As Integer
    ''' <summary>
    ''' Property DataSource As Integer  Is not used
    ''' </summary>
    ''' <remarks>Reserved for future use</remarks>
    Public Property DataSource() As Integer
        Get
            Return MyDataSource
        End Get
        Set(ByVal value As Integer)
            MyDataSource = value
        End Set
    End Property

End Class
