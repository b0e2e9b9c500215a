Imports System.Net.Sockets
Imports System.Text


Public Class IPhoneSender
    Dim Client As New UdpClient
    Dim Message As String = ""
    Dim MyBytes(-1) As Byte
    Dim MyIPstring As String = "255.255.255.255"
    Dim MyPort As Integer = 52107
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
    Public Sub SendString(message As String)
        Try
            ' Connect runs on every send and only sets the default remote endpoint used by Send,
            ' so a change to IPstring or PortNum takes effect on the next call.
            Client.Connect(MyIPstring, MyPort)
            ' Encoding.ASCII writes a question mark byte for each character outside ASCII.
            MyBytes = Encoding.ASCII.GetBytes(message)
            Client.Send(MyBytes, MyBytes.Length)
        Catch
        End Try
    End Sub
    Public Sub SendBytes(Dbytes() As Byte)
        Try
            Client.Connect(MyIPstring, MyPort)
            Client.Send(Dbytes, Dbytes.Length)
        Catch ex As Exception

        End Try
    End Sub
End Class
