''' <summary>
''' Packet handling, through the queue that EnqueuePackets fills and CheckQueueForPackets empties.
''' </summary>
Public Class PacketTests

    ''' <summary>
    ''' 10:59:00 lets a packet 60 s later fall in hour 11, which the hourly test needs.
    ''' </summary>
    Private Shared ReadOnly Start As New DateTime(2026, 12, 15, 10, 59, 0)

    <Fact>
    Public Sub PacketFillsGridAndCounters()
        Using h As New Harness
            Dim Before As Long = TotalPackets
            ' Channels 2 to 4 draw 100 W times the channel number. Channel 3 is 300 W, giving
            ' 300000 Ws accumulated over 1000 s and 9000 Ws over 30 s, with polar values a tenth
            ' of those.
            h.Process(Harness.Packet(1, Start, 1000, 30, 2, 4, 100))
            Assert.Equal(Before + 1, TotalPackets)
            Assert.Equal(Format(TotalPackets, "#,0"), h.Form.txtTotalPackets.Text)
            Assert.Equal("zenleVik Count " & TotalPackets, h.Form.NotifyIcon1.Text)
            ' There is one grid row per channel in the packet, 2 through 4.
            Assert.Equal(3, h.Form.grdEcmData.Rows.Count)
            Dim Row As DataGridViewRow = h.Form.grdEcmData.Rows(1)
            ' The cells read channel, watt-seconds this record, polar this record, seconds,
            ' accumulated watt-seconds, accumulated polar and accumulated seconds. The channel is
            ' padded to two digits.
            Assert.Equal({"03", "9000", "900", "30", "300000", "30000", "1000"}, Row.Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.Value)).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub GapInSequenceNumbersCountsDroppedPackets()
        Using h As New Harness
            h.Process(Harness.Packet(5, Start, 1000, 30, 1, 1, 100))
            h.Process(Harness.Packet(6, Start.AddSeconds(30), 1030, 30, 1, 1, 100))
            ' The jump from 6 to 9 skips 7 and 8, so two packets count as dropped.
            h.Process(Harness.Packet(9, Start.AddSeconds(120), 1120, 30, 1, 1, 100))
            Assert.Equal(2, h.Form.SequenceErrors)
            Assert.Equal("2", h.Form.txtDroppedPackets.Text)
            Assert.True(h.Logged("Dropped 2 Packets"))
        End Using
    End Sub

    <Fact>
    Public Sub HourChangeWritesOneHourlyDataRow()
        ' A comma as the decimal separator must not change the row's SQL.
        Using h As New Harness(CultureName:="de-DE")
            ' The packets arrive at 10:59:00, 10:59:30, 11:00:00 and 11:00:30. The third is the
            ' first in hour 11, so that is when the hour 10 row is written.
            For i As Integer = 0 To 3
                h.Process(Harness.Packet(i + 1, Start.AddSeconds(30 * i), 1000 + 30 * i, 30, 1, 3, 100))
            Next
            Assert.Equal(1L, h.Query("SELECT COUNT(*) FROM HourlyData")(0))
            ' The slice runs from the hour's first packet to the first packet of the next hour.
            Dim Row As Object() = h.Query("SELECT DateTime, Hour, CH03FirstTime, CH03LastTime, CH03FirstSecs, CH03LastSecs, CH03kWs, CH03PolarkWs, CH03FirstWs, CH03LastWs, CH04LastTime FROM HourlyData")
            Assert.Equal(Start.ToOADate, CDbl(Row(0)), 8)
            ' Hour holds the hour that was finished, 10, not the new one.
            Assert.Equal(10L, Row(1))
            Assert.Equal(Start.ToOADate, CDbl(Row(2)), 8)
            Assert.Equal(Start.AddSeconds(60).ToOADate, CDbl(Row(3)), 8)
            ' The first packet's accumulated seconds are 1000, and the third's are 1000 + 30 × 2 =
            ' 1060.
            Assert.Equal(1000L, Row(4))
            Assert.Equal(1060L, Row(5))
            ' 300 W for 60 s is 18000 Ws, 300 Ws per second, times 0.001.
            Assert.Equal(0.3, CDbl(Row(6)), 9)
            Assert.Equal(0.03, CDbl(Row(7)), 9)
            ' Channel 3 at 300 W gives 300 × 1000 and 300 × 1060 watt-seconds.
            Assert.Equal(300000.0, CDbl(Row(8)))
            Assert.Equal(318000.0, CDbl(Row(9)))
            ' Channel 4 was never sent, so its last time stays 0.
            Assert.Equal(0.0, CDbl(Row(10)))
            Assert.Equal(1L, h.Form.SavedRecords)
        End Using
    End Sub

    <Fact>
    Public Sub SavedAccumulatorsComeBack()
        ' A comma as the decimal separator must not change the saved fields.
        Using h As New Harness(CultureName:="de-DE")
            ' The first packet carries channels 2 and 3, and the second carries only channel 3.
            h.Process(Harness.Packet(1, Start, 1000, 30, 2, 3, 100))
            h.Process(Harness.Packet(2, Start.AddSeconds(30), 1030, 30, 3, 3, 100))
            Dim First As FirstLast = GetPacketFirst()
            Dim Last As FirstLast = GetPacketLast()
            Assert.Equal(Start, First.RecordTime)
            Assert.Equal(Start.AddSeconds(30), Last.RecordTime)
            ' Channels is indexed by channel number minus one, so index 2 is channel 3: 300 W ×
            ' 1000 s in the first packet and 300 W × 1030 s in the last.
            Assert.Equal(300000.0, First.Channels(2).AccumWatts)
            Assert.Equal(309000.0, Last.Channels(2).AccumWatts)
            Assert.Equal(30900.0, Last.Channels(2).AccumPolar)
            Assert.Equal(1030.0, Last.Channels(2).AccumSecs)
            ' Channel 2 came only in the first packet, so its last reading stays that packet's.
            Assert.Equal(200000.0, Last.Channels(1).AccumWatts)
            ' Channel 1 never arrived, so its slot keeps zero.
            Assert.Equal(0.0, Last.Channels(0).AccumWatts)
        End Using
    End Sub

    <Fact>
    Public Sub WrongFieldCountIsRejectedAndTheNextPacketIsProcessed()
        Using h As New Harness
            Dim Before As Long = TotalPackets
            ' The extra ",0" adds a field, so the packet is rejected without being counted. The
            ' next good packet is still handled.
            h.Process(Harness.Packet(1, Start, 1000, 30, 1, 3, 100) & ",0")
            Assert.True(h.Logged("Invalid evnoRenServer Packet. Length="))
            Assert.Equal(Before, TotalPackets)
            h.Process(Harness.Packet(2, Start.AddSeconds(30), 1030, 30, 1, 3, 100))
            Assert.Equal(Before + 1, TotalPackets)
            Assert.Equal(3, h.Form.grdEcmData.Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub ReceiverDeliversDatagramOnTheConfiguredPort()
        Using h As New Harness
            Assert.NotEqual(3741, h.Port)
            Dim Before As Long = TotalPackets
            ' Unlike Process, this goes through the real UDP receiver. WaitFor polls because
            ' delivery happens on another thread.
            Dim Bytes As Byte() = Text.Encoding.ASCII.GetBytes(Harness.Packet(1, Start, 1000, 30, 1, 2, 100))
            Using u As New UdpClient
                u.Send(Bytes, Bytes.Length, "127.0.0.1", h.Port)
            End Using
            Harness.WaitFor(Function() TotalPackets = Before + 1)
            Assert.Equal("02", h.Form.grdEcmData.Rows(1).Cells(0).Value)
        End Using
    End Sub

    <Fact>
    Public Sub BuildUdpRecordChecksFieldCountAndChannelRange()
        Using h As New Harness
            ' The rejected cases are a first channel of 0, channels up to 200, first above last,
            ' one extra field, too few fields and a non-numeric first channel.
            For Each Rejected As String In {Harness.Packet(1, Start, 10, 10, 0, 2, 1),
                                             Harness.Packet(1, Start, 10, 10, 198, 200, 1),
                                             Harness.Packet(1, Start, 10, 10, 3, 2, 1),
                                             Harness.Packet(1, Start, 10, 10, 1, 3, 1) & ",0",
                                             "0,1,12152026105900",
                                             "0,1,12152026105900,a,1,10,10,1,1,1,1"}
                Dim r As UdpRecord = BuildUdpRecord(Rejected)
                ' A rejected packet comes back with its time at OADate 0 and no channels, not as
                ' an exception.
                Assert.Equal(0.0, r.RecordTime.ToOADate)
                Assert.Empty(r.Channels)
            Next
            Dim Good As UdpRecord = BuildUdpRecord(Harness.Packet(7, Start, 100, 10, 5, 6, 1))
            Assert.Equal(7, Good.SequenceNumber)
            Assert.Equal(Start, Good.RecordTime)
            ' Channels is indexed by position in the packet, so index 1 is channel 6. Channel 6
            ' gives 6 W × 100 s = 600, 6 × 10 = 60, and polar values a tenth of those.
            Assert.Equal(6, Good.Channels(1).ChannelNumber)
            Assert.Equal({600.0, 60.0, 60.0, 6.0}, {Good.Channels(1).AccumWattSecs, Good.Channels(1).WattSecsThisRecord,
                                                     Good.Channels(1).AccumPolarWattSecs, Good.Channels(1).PolarWattSecsThisRecord})
        End Using
    End Sub

    <Fact>
    Public Sub WriteToDbWrapsSecondsAtThreeBytesAndWattSecondsAtFive()
        Using h As New Harness
            Dim First As FirstLast = Slots()
            Dim Last As FirstLast = Slots()
            First.RecordTime = Start
            Last.RecordTime = Start.AddSeconds(25)
            ' The first seconds sit just below the 3-byte limit, and the first watt-seconds sit
            ' just below the 5-byte limit.
            First.Channels(0) = New FirstLastEntry With {.Time = Start, .AccumSecs = 16777200, .AccumWatts = 1099511627000.0, .AccumPolar = 1099511627770.0}
            Last.Channels(0) = New FirstLastEntry With {.Time = Start.AddSeconds(25), .AccumSecs = 10, .AccumWatts = 225, .AccumPolar = 5}
            h.Form.WriteToDb(First, Last)
            Dim Row As Object() = h.Query("SELECT CH01kWs, CH01PolarkWs FROM HourlyData")
            ' 25 seconds past the 3-byte wrap; 1000 and 10 watt-seconds past the 5-byte wrap.
            Assert.Equal(0.04, CDbl(Row(0)), 9)
            ' Polar is 1099511627775 − 1099511627770 + 5 = 10 Ws over 25 s, which is 0.4 × 0.001.
            Assert.Equal(0.0004, CDbl(Row(1)), 9)
        End Using
    End Sub

    <Fact>
    Public Sub InsertChannelsClearsAndOverwritesOnlyWhenAsked()
        Dim Slots As FirstLast = PacketTests.Slots()
        Dim A As UdpRecord = BuildUdpRecord(Harness.Packet(1, Start, 100, 10, 1, 2, 1))
        ' A holds channels 1 and 2 at 100 and 200 Ws. B holds channels 2 and 3 at 220 and 330 Ws.
        Dim B As UdpRecord = BuildUdpRecord(Harness.Packet(2, Start.AddSeconds(10), 110, 10, 2, 3, 1))
        InsertChannels(A, Slots, True, False, False)
        InsertChannels(B, Slots, False, False, True)
        Assert.Equal(Start.AddSeconds(10), Slots.RecordTime)
        ' Without overwriting, channel 2 keeps A's 200, and only the empty channel 3 takes B's
        ' value.
        Assert.Equal({100.0, 200.0, 330.0}, Slots.Channels.Take(3).Select(Function(c) c.AccumWatts).ToArray())
        InsertChannels(B, Slots, False, True, False)
        ' With the fourth argument true, B's 220 replaces channel 2.
        Assert.Equal({100.0, 220.0, 330.0}, Slots.Channels.Take(3).Select(Function(c) c.AccumWatts).ToArray())
        InsertChannels(B, Slots, True, False, False)
        ' With the third argument true, channel 1, which B lacks, is cleared to 0 along with its
        ' time.
        Assert.Equal({0.0, 220.0, 330.0}, Slots.Channels.Take(3).Select(Function(c) c.AccumWatts).ToArray())
        Assert.Equal(0.0, Slots.Channels(0).Time.ToOADate)
    End Sub

    ''' <summary>
    ''' Each of the 199 slots stands for one channel, and every slot starts with its time at OADate
    ''' 0.
    ''' </summary>
    Private Shared Function Slots() As FirstLast
        Return New FirstLast With {.RecordTime = DateTime.FromOADate(0),
                                   .Channels = Enumerable.Repeat(New FirstLastEntry With {.Time = DateTime.FromOADate(0)}, 199).ToList()}
    End Function

End Class
