''' <summary>
''' The active engine warnings of the NMEA 2000 discrete status words (PGN 127489), for
''' SquareWarning. Warnings are counted in a fixed order: Status1 bits 0-15, then Status2 bits 0-7.
''' </summary>
Public Class Warnings
    Public EngStatus1 As UShort
    Public EngStatus2 As UShort

    Private Shared ReadOnly Status1Text() As String = {"Check Engine", "Over Temperature", "Low Oil Pressure",
        "Low Oil Level", "Low Fuel Pressure", "Low System Voltage", "Low Coolant Level", "Water Flow",
        "Water In Fuel", "Charge Indicator", "Preheat Indicator", "High Boost Pressure",
        "Rev Limit Exceeded", "EGR System", "Throttle Position Sensor", "Emergency Stop"}
    Private Shared ReadOnly Status2Text() As String = {"Warning Level 1", "Warning Level 2", "Power Reduction",
        "Maintenance Needed", "Engine Comm Error", "Sub or Secondary Throttle", "Neutral Start Protect",
        "Engine Shutting Down"}

    ''' <summary>
    ''' The texts of the bits set now, in order.
    ''' </summary>
    Private Function Active() As List(Of String)
        Dim list As New List(Of String)
        For b As Integer = 0 To 15
            If (EngStatus1 >> b And 1) = 1 Then list.Add(Status1Text(b))
        Next
        For b As Integer = 0 To 7
            If (EngStatus2 >> b And 1) = 1 Then list.Add(Status2Text(b))
        Next
        Return list
    End Function

    ''' <summary>
    ''' The number of active warnings.
    ''' </summary>
    Public Function Count() As Integer
        Return Active().Count
    End Function

    ''' <summary>
    ''' The text of the i-th active warning, i from 1 to Count(). Any other i gives "", as the
    ''' status may change between a caller's Count() and this call.
    ''' </summary>
    Public Function Item(ByVal i As Integer) As String
        Dim list As List(Of String) = Active()
        If i < 1 Or i > list.Count Then Return ""
        Return list(i - 1)
    End Function
End Class
