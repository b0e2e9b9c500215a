' A WPF user control that shows a battery's voltage, current and temperature in four child
' displays, Volts, Amps, Temp and BatLabel. Each property setter stores its value and at once
' writes formatted text to the matching child. The Data setter can instead fill all three readings
' from one shared record, picking the battery by DataSource, so DataSource must be set before
' Data. Metric must be set before TempC, because the unit is only applied when TempC is assigned.
Imports System.Windows.Controls
Partial Public Class BatGauge
    Inherits UserControl

    'define data members
    Private myVoltage As Single = 0
    Private myCurrent As Single = 0
    Private myLabel As String = My.Resources.strings.Battery
    Private myTemp As Single = 0
    Private isNight As Boolean = False
    Private isMetric As Boolean = True

    Private MyDataType As Integer = IS_Battery
    Private MyDataSource As Integer
    ''' <summary>
    ''' Starts as a new instance, so the Data getter returns an object even before Data is assigned.
    ''' </summary>
    Private mydata As common.Idata = New common.Idata

    Public Property DataType() As Integer
        Get
            Return MyDataType
        End Get
        Set(ByVal value As Integer)
            MyDataType = value
        End Set
    End Property

    'define public proporties
    Public Property Label() As String
        Get
            Return myLabel
        End Get
        Set(ByVal value As String)
            myLabel = value
            BatLabel.ShowText = myLabel
        End Set
    End Property
    Public Property Voltage() As Single
        Get
            Return myVoltage
        End Get
        Set(ByVal Value As Single)
            myVoltage = Value
            ' Always two decimals; for example, 12.6 shows as "12.60".
            Volts.ShowText = Format(myVoltage, "0.00")
        End Set
    End Property
    Public Property NightMode() As Boolean
        Get
            Return isNight
        End Get
        Set(ByVal Value As Boolean)
            ' Only an actual change is passed to the four children.
            If isNight <> Value Then
                isNight = Value
                Volts.NightMode = isNight
                Temp.NightMode = isNight
                Amps.NightMode = isNight
                BatLabel.NightMode = isNight
            End If
        End Set
    End Property
    Public Property Current() As Single
        Get
            Return myCurrent
        End Get
        Set(ByVal Value As Single)
            myCurrent = Value
            ' Positive values get an explicit plus sign, while negative values already carry a
            ' minus; 2.34 shows "+2.3", -1.5 shows "-1.5" and 0 shows "0.0".
            If myCurrent > 0 Then
                Amps.ShowText = "+" & Format(myCurrent, "0.0")
            Else
                Amps.ShowText = Format(myCurrent, "0.0")
            End If
        End Set
    End Property
    Public Property Metric() As Boolean
        Get
            Return isMetric
        End Get
        Set(ByVal Value As Boolean)
            ' The Temp text is not redrawn here, so a change of unit shows only on the next TempC
            ' assignment.
            isMetric = Value
        End Set
    End Property
    Public Property TempC() As Single
        Get
            Return myTemp
        End Get
        Set(ByVal Value As Single)
            myTemp = Value
            If isMetric = True Then
                Temp.ShowText = Format(myTemp, "0") & Chr(176) & " C"
            Else ' we want Fahrenehit
                ' For example, 25 °C converts to 77 and shows "77° F"; Chr(176) is the degree
                ' sign.
                Temp.ShowText = Format(Me.FahFromCelsius(myTemp), "0") & Chr(176) & " F"
            End If
        End Set
    End Property
    Public Function FahFromCelsius(ByRef DegC As Double) As Double
        FahFromCelsius = (DegC * 9 / 5) + 32
    End Function
    ''' <summary>
    ''' read or write what is the source of data
    ''' </summary>
    Public Property DataSource() As Integer
        Get
            Return MyDataSource
        End Get
        Set(ByVal Value As Integer)
            MyDataSource = Value
        End Set
    End Property
    Public Property Data() As common.Idata
        Get
            Return mydata
        End Get
        Set(ByVal Value As common.Idata)
            mydata = Value
            Dim idx As Integer
            ' Values 100 to 115 select battery index 0 to 15, so 103 reads index 3. This path
            ' shows current without a plus sign and temperature with two decimals and no unit. Any
            ' other DataSource stores the record but leaves the displays unchanged.
            Select Case MyDataSource
                Case 100 To 115
                    idx = MyDataSource - 100
                    Volts.ShowText = Format(mydata.BatVoltage(idx), "0.00")
                    Amps.ShowText = Format(mydata.BatCurrent(idx), "0.00")
                    Temp.ShowText = Format(mydata.BatTemp(idx), "0.00")
                Case Else
            End Select
        End Set
    End Property

End Class
