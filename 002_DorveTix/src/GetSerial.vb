Imports System.IO.Ports

Public Module GetSerial
    ''' <summary>
    ''' True when port is one of the serial port names the system reports.
    ''' </summary>
    Public Function SerialExists(ByVal port As String) As Boolean
        Return Array.IndexOf(SerialPort.GetPortNames(), port) >= 0
    End Function
End Module
