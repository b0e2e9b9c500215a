''' <summary>
''' Gauges are passed As Object and set by late binding, so property names are checked only at run
''' time. A gauge lacking one throws MissingMemberException partway through, with the earlier
''' properties already set.
''' </summary>
Public Module GaugeSetup

    ''' <summary>
    ''' Sets the scale parameters for a tach to the nearest multiple of 1000
    ''' </summary>
    ''' <param name="g">The gauge object</param>
    ''' <param name="redline">Redline value in rpms</param>
    Public Sub SetTach(ByVal g As Object, ByVal redline As Integer)
        ' Select Case takes the first matching branch, so a redline exactly on a boundary gets the
        ' lower scale: 2000 gives maxrevs 2000, not 3000.
        Select Case redline
            Case Is <= 1000
                g.maxrevs = 1000
                g.redline = redline
                ' 1000 over 2 major divisions gives 500 per division. The 2000 scale also gives
                ' 500, and every higher range gives 1000.
                g.majordivs = 2
                g.bigticsperdiv = 0
                g.ticsperdiv = 5
                g.numzeros = 3
            Case 1000 To 2000
                g.maxrevs = 2000
                g.redline = redline
                g.majordivs = 4
                g.bigticsperdiv = 0
                g.ticsperdiv = 5
                g.numzeros = 3
            Case 2000 To 3000
                g.maxrevs = 3000
                g.redline = redline
                g.majordivs = 3
                g.bigticsperdiv = 2
                g.ticsperdiv = 10
                g.numzeros = 1
            Case 3000 To 4000
                g.maxrevs = 4000
                g.redline = redline
                g.majordivs = 4
                g.bigticsperdiv = 2
                g.ticsperdiv = 10
                g.numzeros = 1
            Case 4000 To 6000
                g.maxrevs = 6000
                g.redline = redline
                g.majordivs = 6
                g.bigticsperdiv = 2
                g.ticsperdiv = 10
                g.numzeros = 1
            ' Every redline above 6000 gets the 8000 scale, while redline itself is stored as
            ' given.
            Case Else
                g.maxrevs = 8000
                g.redline = redline
                g.majordivs = 8
                g.bigticsperdiv = 2
                g.ticsperdiv = 10
                g.numzeros = 1
        End Select
    End Sub

    ''' <summary>
    ''' Sets the scale parameters for a speedo to match max boat speed.
    ''' </summary>
    ''' <param name="g">Gauge Object</param>
    ''' <param name="max">Maximum expected boat speed</param>
    Public Sub SetSpeedoSailing(ByVal g As Object, ByVal max As Single)
        ' Autoscale is cleared first so the fixed ranges below apply. Only Case Else turns it back
        ' on, and that branch leaves the scale properties as they were.
        g.autoscale = False
        Select Case max
            Case Is <= 5
                g.MaxSpeed = 5
                g.MajorDivs = 5
                g.BigTicsPerDiv = 2
                g.TicsPerDiv = 10
            Case 5 To 10
                g.MaxSpeed = 10
                g.MajorDivs = 10
                g.BigTicsPerDiv = 0
                g.TicsPerDiv = 5
            ' From 15 upward each major division is 5: 15/3, 20/4, 25/5. Below 15 it is 1 per
            ' division.
            Case 10 To 15
                g.MaxSpeed = 15
                g.MajorDivs = 3
                g.BigTicsPerDiv = 5
                g.TicsPerDiv = 10
            Case 15 To 20
                g.MaxSpeed = 20
                g.MajorDivs = 4
                g.BigTicsPerDiv = 5
                g.TicsPerDiv = 10
            Case 20 To 25
                g.MaxSpeed = 25
                g.MajorDivs = 5
                g.BigTicsPerDiv = 5
                g.TicsPerDiv = 10
            Case Else
                g.autoscale = True

        End Select
    End Sub

    ''' <summary>
    ''' Sets the scale parameters for a speedo to match max boat speed.
    ''' </summary>
    ''' <param name="g">Gauge Object</param>
    ''' <param name="max">Maximum expected boat speed in MPH</param>
    Public Sub SetSpeedoPower(ByVal g As Object, ByVal max As Single)
        ' Unlike the sailing speedo, this never writes autoscale.
        Select Case max
            Case Is <= 5
                g.maxspeed = 5
                g.majordivs = 5
                g.bigticsperdiv = 2
                g.ticsperdiv = 10
            Case 5 To 10
                g.maxspeed = 10
                g.majordivs = 10
                g.ticsperdiv = 4
                g.bigticsperdiv = 2
            ' 20/4, 30/6 and 40/8 give 5 per division, while 60/6 and 100/10 give 10.
            Case 10 To 20
                g.maxspeed = 20
                g.majordivs = 4
                g.ticsperdiv = 10
                g.bigticsperdiv = 5
            Case 20 To 30
                g.maxspeed = 30
                g.majordivs = 6
                g.bigticsperdiv = 0
                g.ticsperdiv = 5
            Case 30 To 40
                g.maxspeed = 40
                g.majordivs = 8
                g.bigticsperdiv = 0
                g.ticsperdiv = 5
            Case 40 To 60
                g.maxspeed = 60
                g.majordivs = 6
                g.bigticsperdiv = 0
                g.ticsperdiv = 2
            ' 60 itself is caught by the 40 To 60 branch, so only speeds above 60 get the 100
            ' scale.
            Case Is > 60
                g.maxspeed = 100
                g.majordivs = 10
                g.bigticsperdiv = 0
                g.ticsperdiv = 2
        End Select
    End Sub

    ''' <summary>
    ''' Sets object to type Tank
    ''' </summary>
    ''' <param name="g">Gauge Object</param>
    ''' <param name="TankLabel">Gauage Label</param>
    Public Sub SetTank(ByVal g As Object, ByVal TankLabel As String)
        g.gaugetype = 0
        g.LabelText = TankLabel

    End Sub


    ''' <summary>
    ''' Sets object to type Volt meter
    ''' </summary>
    ''' <param name="g">Gauge Object</param>
    ''' <param name="BatLabel">Gauage Label</param>
    Public Sub SetVolts(ByVal g As Object, ByVal BatLabel As String)
        g.gaugetype = 3
        g.LabelText = BatLabel

    End Sub

    ''' <summary>
    ''' Sets object to type Percent
    ''' </summary>
    ''' <param name="g">Gauge Object</param>
    ''' <param name="myLabel">Gauage Label</param>
    Public Sub SetPercent(ByVal g As Object, ByVal myLabel As String)
        g.gaugetype = 2
        g.LabelText = myLabel

    End Sub


    ''' <summary>
    ''' Sets object as an oil temperature gauge.
    ''' All other parameters are hard coded.
    ''' </summary>
    ''' <param name="g">Gauge object</param>
    Public Sub SetTempHigh(ByVal g As Object, ByVal text As String, ByVal metric As Boolean)

        ' All temperature and pressure setters share gaugetype 1 and differ only in limits, zones
        ' and alarm level.
        g.gaugetype = 1
        g.labeltext = text

        If metric Then
            g.minvalue = 50
            g.maxvalue = 150
            g.redareaMin = 120
            g.RedAreaMax = 150
            ' Green bounds are equal, so the green zone spans no range.
            g.greenAreaMax = 50
            g.greenareaMin = 50
            g.blueAreaMax = 60
            g.blueareaMin = 50
            g.needlevalue = 50

            g.majordivs = 4
            g.ticsperdiv = 5
            ' The alarm at 125 lies inside the 120 to 150 red zone. The span of 100 over 4
            ' divisions gives 25 per division.
            g.AlarmHigh = 125
            g.needlevalue = 50

        Else

            g.minvalue = 120
            g.maxvalue = 320
            g.RedAreaMax = 320
            g.redareaMin = 240
            g.greenAreaMax = 120
            g.greenareaMin = 120
            g.blueAreaMax = 140
            g.blueareaMin = 120
            g.needlevalue = 120

            ' A span of 200 over 5 divisions gives 40 per division.
            g.majordivs = 5
            g.ticsperdiv = 4
            g.AlarmHigh = 250
            g.needlevalue = 120

        End If

    End Sub

    ''' <summary>
    ''' Sets object as a coolant temperature gauge.
    ''' All other parameters are hard coded.
    ''' </summary>
    ''' <param name="g">Gauge object</param>
    Public Sub SetTempLow(ByVal g As Object, ByVal text As String, ByVal metric As Boolean)

        g.gaugetype = 1
        g.labeltext = text

        If metric Then
            g.minvalue = 40
            g.maxvalue = 130
            g.redareaMin = 110
            g.RedAreaMax = 130
            g.greenAreaMax = 40
            g.greenareaMin = 40
            g.blueAreaMax = 60
            g.blueareaMin = 40
            ' A span of 90 over 6 divisions gives 15 per division.
            g.majordivs = 6
            g.ticsperdiv = 3
            g.AlarmHigh = 115
            g.needlevalue = 40
        Else
            g.minvalue = 100
            g.maxvalue = 260
            g.RedAreaMax = 260
            g.redareaMin = 230
            g.greenAreaMax = 0
            g.greenareaMin = 0
            g.blueAreaMax = 120
            g.blueareaMin = 100
            ' A span of 160 over 4 divisions gives 40 per division.
            g.majordivs = 4
            g.ticsperdiv = 4
            g.AlarmHigh = 240
            g.needlevalue = 100
        End If

    End Sub


    ''' <summary>
    ''' Sets object as a low pressure gauge.
    ''' All other parameters are hard coded.
    ''' </summary>
    ''' <param name="g">Gauge object</param>
    Public Sub SetPressLow(ByVal g As Object, ByVal text As String, ByVal metric As Boolean)

        g.gaugetype = 1
        g.labeltext = text
        ' 1000 is above the scale, so a pressure gauge never raises the high alarm.
        g.AlarmHigh = 1000

        If metric Then
            ' On the pressure gauges the red zone starts at zero, so low readings fall in red.
            ' Here alarm 10 sits inside the 0 to 20 red zone, and 140 over 7 divisions gives 20
            ' per division.
            g.minvalue = 0
            g.maxvalue = 140
            g.redareaMin = 0
            g.RedAreaMax = 20
            g.greenAreaMax = 0
            g.greenareaMin = 0
            g.blueAreaMax = 0
            g.blueareaMin = 0
            g.majordivs = 7
            g.ticsperdiv = 2
            g.AlarmLow = 10
            g.needlevalue = 0
        Else
            g.minvalue = 0
            g.maxvalue = 20
            g.RedAreaMax = 2
            g.redareaMin = 0
            g.greenAreaMax = 0
            g.greenareaMin = 0
            g.blueAreaMax = 0
            g.blueareaMin = 0
            g.majordivs = 4
            g.ticsperdiv = 5
            g.AlarmLow = 1
            g.needlevalue = 0
        End If

    End Sub


    ''' <summary>
    ''' Sets object as a high pressure gauge.
    ''' All other parameters are hard coded.
    ''' </summary>
    ''' <param name="g">Gauge object</param>
    Public Sub SetPressHigh(ByVal g As Object, ByVal text As String, ByVal metric As Boolean)

        g.gaugetype = 1
        g.labeltext = text
        ' 1000 is above the scale, so a pressure gauge never raises the high alarm.
        g.AlarmHigh = 1000

        If metric Then
            g.minvalue = 0
            g.maxvalue = 500
            g.redareaMin = 0
            g.RedAreaMax = 50
            g.greenAreaMax = 0
            g.greenareaMin = 0
            g.blueAreaMax = 0
            g.blueareaMin = 0
            ' A span of 500 over 5 divisions gives 100 per division, and the alarm at 40 sits
            ' inside the 0 to 50 red zone.
            g.majordivs = 5
            g.ticsperdiv = 10
            g.AlarmLow = 40
            g.needlevalue = 0
        Else
            g.minvalue = 0
            g.maxvalue = 80
            g.RedAreaMax = 5
            g.redareaMin = 0
            g.greenAreaMax = 0
            g.greenareaMin = 0
            g.blueAreaMax = 0
            g.blueareaMin = 0
            g.majordivs = 4
            g.ticsperdiv = 10
            ' The alarm equals the top of the 0 to 5 red zone.
            g.AlarmLow = 5
            g.needlevalue = 0
        End If
    End Sub
End Module
