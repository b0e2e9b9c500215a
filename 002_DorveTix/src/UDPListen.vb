' Listens for UDP datagrams on the first free port of three consecutive ports, PortNum to
' PortNum+2 (52101 to 52103 by default). Start binds a UdpClient, records 1 to 3 in MyOpenPort,
' and starts a thread. Each thread blocks in one Receive, stores the bytes in MyBytes, raises
' GotData, and then starts a fresh thread for the next datagram. GotData handlers run on the
' listener thread, so they can read DataBytes before the next receive replaces it. ShutDown clears
' MyOpenPort and closes the client.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Public Class UDPListen

    Private MyPort As Integer = 52101
    Private LocalEndPoint1 As New IPEndPoint(IPAddress.Any, MyPort)
    Private LocalEndPoint2 As New IPEndPoint(IPAddress.Any, MyPort + 1)
    Private LocalEndPoint3 As New IPEndPoint(IPAddress.Any, MyPort + 2)
    Private Client As UdpClient
    Private ListThread As Thread
    Private Shuttingdown As Boolean = False
    Private MyOpenPort As Integer = 0
    Private Message As String = ""
    Private MyBytes(-1) As Byte
    Public Property PortNum() As Integer
        Get
            Return MyPort
        End Get
        Set(value As Integer)
            ' Only takes effect if set before Start, because a client that is already bound keeps
            ' its port.
            MyPort = value
            LocalEndPoint1 = New IPEndPoint(IPAddress.Any, MyPort)
            LocalEndPoint2 = New IPEndPoint(IPAddress.Any, MyPort + 1)
            LocalEndPoint3 = New IPEndPoint(IPAddress.Any, MyPort + 2)
        End Set
    End Property
    ' message received
    Public Event GotData()
    ' message bytes
    Public ReadOnly Property DataBytes As Byte()
        Get
            Return MyBytes
        End Get
    End Property
    Private Sub Listening()
        If Shuttingdown Then Exit Sub
        Dim FromEndPoint As IPEndPoint = Nothing
        Try
            ' MyOpenPort is 0 after ShutDown, so a thread that starts late exits without
            ' receiving.
            Select Case MyOpenPort
                Case 1, 2, 3
                    If Shuttingdown = False Then
                        MyBytes = Client.Receive(FromEndPoint)
                        RaiseEvent GotData()
                        ' If Receive throws, for example because the client was closed, this line
                        ' is never reached and the chain of threads ends.
                        NewInitialize()
                    End If

                Case Else
                    Exit Sub
            End Select

        Catch ex As Exception

        End Try

    End Sub

    Private Sub NewInitialize()
        Try

            Shuttingdown = False
            ListThread = New Thread(AddressOf Listening)
            ListThread.Start()
        Catch ex As Exception

        End Try
    End Sub

    Public Sub ShutDown()
        MyOpenPort = 0
        Shuttingdown = True
        Try
            ListThread = Nothing
            Client.Close()
        Catch ex As Exception

        End Try
    End Sub

    Public Function Start() As Boolean
        Try
            ' If 52101 is taken, the constructor throws and 52102 is tried, then 52103; if all
            ' three fail, a message box is shown and False is returned.
            Client = New UdpClient(LocalEndPoint1)
            MyOpenPort = 1
            NewInitialize()
            Return True
        Catch
            Try
                Client = New UdpClient(LocalEndPoint2)
                MyOpenPort = 2
                NewInitialize()
                Return True
            Catch
                Try
                    Client = New UdpClient(LocalEndPoint3)
                    MyOpenPort = 3
                    NewInitialize()
                    Return True
                Catch ex As Exception
                    MsgBox("All 3 Server Ports in Use!")
                    Return False
                End Try
            End Try
        End Try
    End Function
End Class
