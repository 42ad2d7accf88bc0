' Listens for UDP text packets on a dedicated thread. It hands each packet, and each status or
' error message, back to the thread that created the object through an AsyncOperation, where they
' are raised as PacketReceived and ReceiveError. The listener binds a socket and receives with a
' 10 second timeout. It rebuilds the socket after too many consecutive timeouts or after a setup
' failure, pausing before each retry. ShutDown sets a flag the listener checks after each receive
' and waits for the thread before closing the socket.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.ComponentModel

Public Class tenPacketReceive
    Private t As New Thread(AddressOf Listener)
    Private AsynOp As AsyncOperation
    Private _UdpPort As Integer
    Private _ShuttingDown As Boolean
    Private _LocalIP As IPAddress
    ''' <summary>
    ''' Counts consecutive 10 second receive timeouts, not seconds. It is untyped, so it holds
    ''' whatever the setter's division yields.
    ''' </summary>
    Private _TimeOutSeconds

    Event PacketReceived(ByVal Packet As String)
    Event ReceiveError(ByVal packet As String)

    Public Sub New(ByVal LocalIpAddress As System.Net.IPAddress, ByVal UdpPort As Integer)
        _UdpPort = UdpPort
        _LocalIP = LocalIpAddress
        ' Captures the creating thread's synchronization context so posted callbacks run there.
        ' The fields are set before t.Start because Listener reads them at once.
        AsynOp = AsyncOperationManager.CreateOperation(Nothing)
        ' Set directly, bypassing the setter's division, so the default allows 15 timeouts of 10
        ' seconds each.
        _TimeOutSeconds = 15
        t.Start()
    End Sub

    Public Property TimeOutSeconds As Integer
        Get
            Return _TimeOutSeconds
        End Get
        Set(ByVal value As Integer)
            ' Converts seconds to a count of 10 second timeouts: 60 gives 6, and the listener
            ' reconnects when the count exceeds it, on the seventh consecutive timeout. Values
            ' under 10 become 1. The getter returns this count, not the seconds set.
            _TimeOutSeconds = value / 10  'each receive time out is actually 10 seconds 
            If _TimeOutSeconds < 1 Then _TimeOutSeconds = 1
        End Set
    End Property

    Public Property LocalIP As IPAddress
        Get
            Return _LocalIP
        End Get
        Set(ByVal value As IPAddress)
            _LocalIP = value
        End Set
    End Property

    Dim aUdpClient As System.Net.Sockets.UdpClient
    Dim RemoteEP As System.Net.IPEndPoint

    Public Sub ShutDown()
        _ShuttingDown = True
        ' A blocked Receive wakes within its 10 second timeout, sees the flag and returns, so the
        ' 20 second wait covers it.
        t.Join(20000)
        aUdpClient.Close()
        aUdpClient = Nothing
        RemoteEP = Nothing
    End Sub


    Private Sub Listener()
        Dim ErrorMessage As String
        Dim ByteArray As Byte()
        Dim Packet As String
        Dim enc As System.Text.Encoding = System.Text.Encoding.ASCII
        Dim LoopCounter As Integer = 0
        Dim LocalEP As System.Net.IPEndPoint

        While True
            Try
                ErrorMessage = "Attempting UDP Connect"
                AsynOp.Post(AddressOf ErrorCallback, ErrorMessage)

                ' Receive overwrites this with the sender's endpoint; the Any value only gives it
                ' a starting object.
                RemoteEP = New IPEndPoint(IPAddress.Any, _UdpPort)
                ' Packets are received on port _UdpPort of _LocalIP.
                LocalEP = New IPEndPoint(_LocalIP, _UdpPort)
                aUdpClient = New UdpClient
                ' ReuseAddress lets the port be bound again when the socket is rebuilt after a
                ' timeout or failure.
                aUdpClient.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
                aUdpClient.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReceiveBuffer, 10000)
                ' The timeout lets the loop check _ShuttingDown and count idle periods instead of
                ' blocking indefinitely.
                aUdpClient.Client.ReceiveTimeout = 10000

                aUdpClient.Client.Bind(LocalEP)
                ErrorMessage = "UDP Connect OK"
                AsynOp.Post(AddressOf ErrorCallback, ErrorMessage)

                While True
                    Try
                        ByteArray = aUdpClient.Receive(RemoteEP)
                        If _ShuttingDown Then Exit Sub
                        ' ASCII decoding turns any byte above 127 into a question mark.
                        Packet = enc.GetString(ByteArray)
                        AsynOp.Post(AddressOf ReceivedCallback, Packet)
                        ' Any received packet resets the consecutive-timeout count.
                        LoopCounter = 0

                    Catch SE As System.Net.Sockets.SocketException

                        If _ShuttingDown Then Exit Sub

                        If SE.SocketErrorCode = Sockets.SocketError.TimedOut Then
                            LoopCounter = LoopCounter + 1
                            If LoopCounter > _TimeOutSeconds Then
                                LoopCounter = 0
                                ErrorMessage = "Packet Receive Timeout.  Will try to Reconnect"
                                AsynOp.Post(AddressOf ErrorCallback, ErrorMessage)
                                Exit While
                            End If
                        Else
                            ' Socket errors other than a timeout are reported, and the same socket
                            ' keeps receiving.
                            ErrorMessage = "Packet Receive Socket Error= " & SE.SocketErrorCode.ToString()
                            AsynOp.Post(AddressOf ErrorCallback, ErrorMessage)
                        End If
                    Catch ex As Exception
                        If _ShuttingDown Then Exit Sub
                        ErrorMessage = "Packet Listener Exception= " & ex.Message
                        AsynOp.Post(AddressOf ErrorCallback, ErrorMessage)
                    End Try
                    If _ShuttingDown Then Exit Sub

                End While

                ' Reached only after too many timeouts; the outer loop then creates and binds a
                ' new socket.
                aUdpClient.Close()
            Catch ex As System.Net.Sockets.SocketException
                If _ShuttingDown Then
                    Exit While
                End If
                ErrorMessage = "UDP Connect Failed: " & ex.Message
                AsynOp.Post(AddressOf ErrorCallback, ErrorMessage)
                Try
                    aUdpClient.Close()
                Catch exx As Exception
                    If _ShuttingDown Then
                        Exit While
                    End If
                End Try
                Thread.Sleep(3000)
            Catch ex As Exception
                ' Any other failure is reported and retried after 6 seconds.
                ErrorMessage = "UDP Listener Exception= " & ex.Message
                AsynOp.Post(AddressOf ErrorCallback, ErrorMessage)
                Try
                    aUdpClient.Close()
                Catch ex2 As Exception
                    If _ShuttingDown Then
                        Exit While
                    End If
                    ErrorMessage = "UDP Listener Exception trying to Close Conncection= " & ex2.Message
                    AsynOp.Post(AddressOf ErrorCallback, ErrorMessage)
                End Try
                Thread.Sleep(6000)
            End Try
        End While
    End Sub

    Private Sub ReceivedCallback(ByVal s As Object)
        ' Runs on the context captured at construction, not on the listener thread.
        RaiseEvent PacketReceived(s)
    End Sub

    Private Sub ErrorCallback(ByVal s As Object)
        RaiseEvent ReceiveError(s)
    End Sub

End Class
