Imports System.Net.Sockets
Imports System.Text

Public Class UDPSender
    Dim Client As New UdpClient
    Dim Message As String = ""
    Dim MyBytes(-1) As Byte
    Dim MyIPstring As String = "255.255.255.255"
    Dim MyPort As Integer = 52101
    Public Property IPstring As String
        Get
            Return MyIPstring
        End Get
        Set(value As String)
            MyIPstring = value
        End Set
    End Property
    Public Property PortNum As Integer
        Get
            Return MyPort
        End Get
        Set(value As Integer)
            MyPort = value
        End Set
    End Property
    ''' <summary>
    ''' Unlike SendBytes, this method does not catch anything, so connect, encoding and send
    ''' exceptions reach the caller.
    ''' </summary>
    Public Sub SendString(message As String)
        Client.Connect(MyIPstring, MyPort)
        MyBytes = Encoding.ASCII.GetBytes(message)
        Client.Send(MyBytes, MyBytes.Length)
    End Sub
    Public Sub SendBytes(Dbytes() As Byte)
        Try
            Client.Connect(MyIPstring, MyPort)
            Client.Send(Dbytes, Dbytes.Length)
            ' Each Connect replaces the default endpoint, so the same payload reaches PortNum,
            ' PortNum+1 and PortNum+2; with the default of 52101 these are 52101, 52102 and 52103.
            ' An exception on one port skips the ports after it.
            Client.Connect(MyIPstring, MyPort + 1)
            Client.Send(Dbytes, Dbytes.Length)
            Client.Connect(MyIPstring, MyPort + 2)
            Client.Send(Dbytes, Dbytes.Length)
        Catch ex As Exception

        End Try
    End Sub
End Class
