' Wraps one SerialPort for line-based text traffic. OpenPort sets the port name and baud and opens
' it. Each received line is logged through Write0183Log and then raised as DataIn, and Send writes
' a line and logs it. The opened and Paused flags gate both directions, and close sets Paused
' before closing the port.
Imports System.IO.Ports
Public Class SerialOut
    Private PortNum As String = ""
    Private opened As Boolean = False
    Private Paused As Boolean = False
    Private WithEvents MySerial As New SerialPort
    Public Event DataIn(ByVal dstr As String)
    Public ReadOnly Property IsOpen() As Boolean
        Get
            Return opened
        End Get
    End Property
    Public ReadOnly Property PortName() As String
        Get
            Return MySerial.PortName()
        End Get
    End Property
    Public Sub OpenPort(ByVal OutPort As String, ByVal baud As Integer)
        ' A second OpenPort call while the port is open is ignored, so changing the port or baud
        ' rate needs close first.
        If opened Then Exit Sub ' already open
        If OutPort = "" Then Exit Sub ' no ports
        If GetSerial.SerialExists(OutPort) = False Then Exit Sub ' doesn't exist
        Try
            MySerial.PortName = OutPort
            MySerial.BaudRate = baud
            ' NewLine is used both by ReadLine on input and by WriteLine in Send, so every line in
            ' or out is terminated by CR LF.
            MySerial.NewLine = vbCrLf     ' linefeed is "end of data" for serial line
            MySerial.Open()
        Catch ex As Exception
            ' On any failure the object stays closed, and Send then does nothing.
            opened = False
            Exit Sub
        End Try

        Paused = False
        opened = True
    End Sub
    Private Sub MySerial_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles MySerial.DataReceived
        If Paused Then Exit Sub

        ' something has been received on the serial line.
        Dim datain As String
        Try
            ' ReadLine waits for a full CR LF line, and any exception, such as a closed port,
            ' silently drops this event.
            datain = MySerial.ReadLine() ' read the data line
            Write0183Log(MySerial.PortName & " in: " & datain)
            RaiseEvent DataIn(datain)
        Catch
            Exit Sub
        End Try
    End Sub

    Public Sub Send(ByVal d As String)
        If opened And Paused = False Then
            ' send data to the serial line
            MySerial.WriteLine(d)
            Write0183Log(MySerial.PortName & " out: " & d)
        End If
    End Sub
    Public Sub close()
        If opened = True Then
            ' Paused is set before Close so that a DataReceived event arriving during shutdown
            ' returns early instead of reading.
            Paused = True
            MySerial.Close()
        End If
        opened = False
    End Sub
End Class
