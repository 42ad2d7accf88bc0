' Stand-in for the evnoRen server, the energy-monitor device that sends zenleVik its packets. It is
' not the device: it computes packets in the format BuildUdpRecord reads from its arguments and
' sends them as UDP datagrams to 127.0.0.1.
'
' evnoRenServer <port> <first channel> <last channel> <watts of each channel, comma-separated>
'               <start time MMddyyyyHHmmss> <seconds between packets> <packet count> [left-out sequence numbers, comma-separated]
Imports System.Net.Sockets

Module evnoRenServer

    Function Main(ByVal args() As String) As Integer
        If args.Length < 7 Then
            Console.WriteLine("evnoRenServer port firstChannel lastChannel watts,watts,... MMddyyyyHHmmss seconds count [leftOut,leftOut,...]")
            Return 1
        End If
        Dim Port As Integer = CInt(args(0))
        Dim FirstChannel As Integer = CInt(args(1))
        Dim LastChannel As Integer = CInt(args(2))
        Dim Watts() As Double = args(3).Split(","c).Select(Function(w) CDbl(w)).ToArray()
        Dim StartTime As DateTime = DateTime.ParseExact(args(4), "MMddyyyyHHmmss", Nothing)
        Dim Seconds As Integer = CInt(args(5))
        Dim Count As Integer = CInt(args(6))
        Dim LeftOut() As String = If(args.Length > 7, args(7).Split(","c), New String() {})

        Using Sender As New UdpClient
            For Sequence As Integer = 1 To Count
                If LeftOut.Contains(Sequence.ToString) Then Continue For
                Dim AccumSecs As Integer = Sequence * Seconds
                Dim Packet As New Text.StringBuilder
                Packet.Append("0," & Sequence & "," & StartTime.AddSeconds((Sequence - 1) * Seconds).ToString("MMddyyyyHHmmss") & "," &
                              FirstChannel & "," & LastChannel & "," & AccumSecs & "," & Seconds)
                For Channel As Integer = FirstChannel To LastChannel
                    ' A channel past the end of the list takes the last watts given.
                    Dim w As Double = Watts(Math.Min(Channel - FirstChannel, Watts.Length - 1))
                    ' Accumulated and this record's watt-seconds, then the same for polar watt-seconds.
                    Packet.Append("," & w * AccumSecs & "," & w * Seconds & "," & w * AccumSecs & "," & w * Seconds)
                Next
                Dim Bytes() As Byte = Text.Encoding.ASCII.GetBytes(Packet.ToString)
                Sender.Send(Bytes, Bytes.Length, "127.0.0.1", Port)
                Console.WriteLine(Packet.ToString)
                ' zenleVik takes one queued packet every 100 ms.
                Threading.Thread.Sleep(200)
            Next
        End Using
        Return 0
    End Function

End Module
