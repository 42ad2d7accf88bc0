''' <summary>
''' Holds the shared state and helpers that turn comma-separated evnoRenServer packets into
''' per-channel readings and keep a first and a last reading for each of 199 channels.
''' BuildUdpRecord parses and checks one packet into a UdpRecord. InsertChannels merges such a
''' record into a FirstLast, filling only empty channels unless told to overwrite.
''' SavePacketFirstLast writes FirstPacketData and LastPacketData to application settings as 797
''' invariant-culture fields each, and GetPacketFirst and GetPacketLast read them back, falling back
''' to all zeros. MainForm must be set before any of these log.
''' </summary>
Module modGlobal
    Public MainForm As frmMain

    'breaker orders
    Friend Const uAccumWatts As Integer = 0
    Friend Const uWatts As Integer = 1
    Friend Const uAccumPolar As Integer = 2
    Friend Const uPolar As Integer = 3

    'references to entries in the Expnadable Records Structure
    Friend Const sTime As Integer = 0
    Friend Const sSecs As Integer = 1
    Friend Const sWatts As Integer = 2
    Friend Const sPolar As Integer = 3

    Friend PacketQ As Queue
    Friend SyncPacketQ As Queue
    Friend Qcount As Integer = 0
    Friend MaxQcount As Integer = 0
    Friend SavedFirstDate As DateTime
    Friend DebugTickCount As Integer = 0
    Friend DebugOn As Boolean

    Friend Channels() As ChannelData

    Friend Structure ChannelData
        Dim AccumWattSecs As Double
        Dim WattSecsThisPacket As Double
        Dim AccumPolarWattSecs As Double
        Dim PolarWattSecsThisPacket As Double
    End Structure


    Friend Structure Ecm
        Dim First As EcmData
        Dim Last As EcmData
        Dim Packets As Int64
    End Structure

    Friend Structure EcmData
        Dim Time As Double
        Dim Seconds As Int64
        Dim Ch1 As Double
        Dim Ch2 As Double
        Dim Ch1Polar As Double
        Dim Ch2Polar As Double
        Dim Aux1 As Double      'no need to double the entire structure for CH3 This filed will be used in a different way
        Dim Aux2 As Double
        Dim Aux3 As Double
        Dim Aux4 As Double
        Dim Aux5 As Double
    End Structure

    Friend Ecms(4) As Ecm
    Friend TotalPackets As Int64 = 0

    ''' <summary>
    ''' One channel's saved reading: the packet time, plus that packet's accumulated seconds,
    ''' watt-seconds and polar watt-seconds.
    ''' </summary>
    Friend Structure FirstLastEntry
        Dim Time As DateTime
        Dim AccumSecs As Double
        Dim AccumWatts As Double
        Dim AccumPolar As Double
    End Structure


    ''' <summary>
    ''' Declared with New, but as structures their Channels lists stay Nothing until assigned, for
    ''' example from GetPacketFirst. InsertChannels and SavePacketFirstLast need lists of 199
    ''' entries.
    ''' </summary>
    Friend FirstPacketData As New FirstLast
    Friend LastPacketData As New FirstLast
    ''' <summary>
    ''' When built by GetPacketFirst or GetPacketLast, Channels holds 199 entries, with list index i
    ''' for channel i + 1.
    ''' </summary>
    Friend Structure FirstLast
        Dim RecordTime As DateTime
        Dim Channels As List(Of FirstLastEntry)
    End Structure


    Friend Structure UdpRecord
        Dim SequenceNumber As Int32
        Dim RecordTime As DateTime
        Dim FirstChannel As Integer
        Dim LastChannel As Integer
        Dim AccumSecs As Int32
        Dim SecondsThisRecord As Int32
        Dim Channels As List(Of UdpChannel)
    End Structure

    Friend Structure UdpChannel
        Dim ChannelNumber As Integer
        Dim AccumWattSecs As Double
        Dim WattSecsThisRecord As Double
        Dim AccumPolarWattSecs As Double
        Dim PolarWattSecsThisRecord As Double
    End Structure

    ''' <summary>
    ''' Reads the FirstPacketData setting in the layout SavePacketFirstLast writes. Field 0 is the
    ''' record time as an OLE date, followed by four fields per channel, so 1 + 199 * 4 = 797
    ''' fields.
    ''' </summary>
    Friend Function GetPacketFirst() As FirstLast
        Dim FirstString As String = My.Settings.FirstPacketData
        Dim StringArray() As String = FirstString.Split(",")

        Dim ReturnValue As New FirstLast
        Dim FirstLastEntry As FirstLastEntry
        ReturnValue.Channels = New List(Of FirstLastEntry)

        'Check for Overall Validity of the String.  If invalid then return ALL zeros.
        If StringArray.Length < 797 Then
            MainForm.tenLog("GetPacketFirst: No saved record, create all zeroes")
            ReturnValue.RecordTime = DateTime.FromOADate(0)
            For i As Integer = 0 To 198
                FirstLastEntry = New FirstLastEntry
                FirstLastEntry.Time = DateTime.FromOADate(0)
                FirstLastEntry.AccumSecs = 0
                FirstLastEntry.AccumWatts = 0D
                FirstLastEntry.AccumPolar = 0D
                ReturnValue.Channels.Add(FirstLastEntry)
            Next
        Else
            'good to go 
            ReturnValue.RecordTime = DateTime.FromOADate(Double.Parse(StringArray(0), Globalization.CultureInfo.InvariantCulture))
            For i As Integer = 0 To 198
                FirstLastEntry = New FirstLastEntry
                ' Channel i reads fields i * 4 + 1 to i * 4 + 4, so i = 2 reads fields 9 to 12.
                ' Double.Parse accepts the space that SavePacketFirstLast writes after AccumWatts.
                FirstLastEntry.Time = DateTime.FromOADate(Double.Parse(StringArray(i * 4 + 1), Globalization.CultureInfo.InvariantCulture))
                FirstLastEntry.AccumSecs = Double.Parse(StringArray(i * 4 + 2), Globalization.CultureInfo.InvariantCulture)
                FirstLastEntry.AccumWatts = Double.Parse(StringArray(i * 4 + 3), Globalization.CultureInfo.InvariantCulture)
                FirstLastEntry.AccumPolar = Double.Parse(StringArray(i * 4 + 4), Globalization.CultureInfo.InvariantCulture)
                ReturnValue.Channels.Add(FirstLastEntry)
            Next
        End If

        Return ReturnValue

    End Function

    ''' <summary>
    ''' Same parse and fallback as GetPacketFirst, applied to the LastPacketData setting.
    ''' </summary>
    Friend Function GetPacketLast() As FirstLast
        Dim LastString As String = My.Settings.LastPacketData
        Dim StringArray() As String = LastString.Split(",")

        Dim ReturnValue As New FirstLast
        Dim FirstLastEntry As FirstLastEntry
        ReturnValue.Channels = New List(Of FirstLastEntry)

        'Check for Overall Validity of the String.  If invalid then return ALL zeros.
        If StringArray.Length < 797 Then
            MainForm.tenLog("GetPacketLast: No saved record, create all zeroes")
            ReturnValue.RecordTime = DateTime.FromOADate(0)
            For i As Integer = 0 To 198
                FirstLastEntry = New FirstLastEntry
                FirstLastEntry.Time = DateTime.FromOADate(0)
                FirstLastEntry.AccumSecs = 0
                FirstLastEntry.AccumWatts = 0D
                FirstLastEntry.AccumPolar = 0D
                ReturnValue.Channels.Add(FirstLastEntry)
            Next
        Else
            'good to go 
            ReturnValue.RecordTime = DateTime.FromOADate(Double.Parse(StringArray(0), Globalization.CultureInfo.InvariantCulture))
            For i As Integer = 0 To 198
                ' No New is needed per pass: FirstLastEntry is a structure, all four fields are
                ' assigned each time, and Add stores a copy.
                FirstLastEntry.Time = DateTime.FromOADate(Double.Parse(StringArray(i * 4 + 1), Globalization.CultureInfo.InvariantCulture))
                FirstLastEntry.AccumSecs = Double.Parse(StringArray(i * 4 + 2), Globalization.CultureInfo.InvariantCulture)
                FirstLastEntry.AccumWatts = Double.Parse(StringArray(i * 4 + 3), Globalization.CultureInfo.InvariantCulture)
                FirstLastEntry.AccumPolar = Double.Parse(StringArray(i * 4 + 4), Globalization.CultureInfo.InvariantCulture)
                ReturnValue.Channels.Add(FirstLastEntry)
            Next
        End If

        Return ReturnValue

    End Function

    ''' <summary>
    ''' Writes both FirstLast values to settings as comma-separated lists in the form GetPacketFirst
    ''' and GetPacketLast read, then saves the settings.
    ''' </summary>
    Friend Sub SavePacketFirstLast()
        Try
            Dim SaveFirst As String = FirstPacketData.RecordTime.ToOADate.ToString(Globalization.CultureInfo.InvariantCulture) & ","
            Dim SaveLast As String = LastPacketData.RecordTime.ToOADate.ToString(Globalization.CultureInfo.InvariantCulture) & ","
            Dim FirstEntry, LastEntry As FirstLastEntry

            ' Both Channels lists must hold at least 199 entries. A shorter or missing list
            ' throws, the exception is logged below and no setting is changed.
            For i As Integer = 0 To 198
                FirstEntry = FirstPacketData.Channels(i)
                LastEntry = LastPacketData.Channels(i)
                SaveFirst = SaveFirst &
                            FirstEntry.Time.ToOADate.ToString(Globalization.CultureInfo.InvariantCulture) & "," &
                            FirstEntry.AccumSecs.ToString(Globalization.CultureInfo.InvariantCulture) & "," &
                            FirstEntry.AccumWatts.ToString(Globalization.CultureInfo.InvariantCulture) & " ," &
                            FirstEntry.AccumPolar.ToString(Globalization.CultureInfo.InvariantCulture) & ","

                SaveLast = SaveLast &
                            LastEntry.Time.ToOADate.ToString(Globalization.CultureInfo.InvariantCulture) & "," &
                            LastEntry.AccumSecs.ToString(Globalization.CultureInfo.InvariantCulture) & "," &
                            LastEntry.AccumWatts.ToString(Globalization.CultureInfo.InvariantCulture) & " ," &
                            LastEntry.AccumPolar.ToString(Globalization.CultureInfo.InvariantCulture) & ","
            Next
            ' Drops the trailing comma so each string has exactly 797 fields.
            SaveFirst = SaveFirst.Substring(0, SaveFirst.Length - 1)
            SaveLast = SaveLast.Substring(0, SaveLast.Length - 1)
            My.Settings.FirstPacketData = SaveFirst
            My.Settings.LastPacketData = SaveLast
            My.Settings.Save()
        Catch ex As Exception
            modGlobal.MainForm.tenLog("Exception in SavePacketFirstLast: " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Parses one packet. Field 1 is the sequence number, 2 the timestamp, 3 and 4 the first and
    ''' last channel, 5 the accumulated seconds and 6 the seconds in this record; from field 7 come
    ''' four values per channel. Field 0 is not read. A rejected packet comes back with RecordTime
    ''' at OLE date 0, which callers can test.
    ''' </summary>
    Friend Function BuildUdpRecord(ByVal s As String) As UdpRecord

        Dim UdpRecord As New UdpRecord
        Dim StringArray() As String
        StringArray = s.Split(",")

        UdpRecord.Channels = New List(Of UdpChannel)

        ' A packet too short or with non-numeric channel fields keeps FirstChannel 0 and is
        ' rejected below.
        If StringArray.Length > 4 AndAlso IsNumeric(StringArray(3)) AndAlso IsNumeric(StringArray(4)) Then
            UdpRecord.FirstChannel = CInt(StringArray(3))
            UdpRecord.LastChannel = CInt(StringArray(4))
        End If

        ' Requires exactly 7 header fields plus 4 per channel. Channels 1 to 3 need (3 - 1) * 4 +
        ' 11 = 19 fields, the same as 7 + 3 * 4.
        If UdpRecord.FirstChannel < 1 OrElse
           UdpRecord.LastChannel > 199 OrElse
           UdpRecord.LastChannel < UdpRecord.FirstChannel OrElse
           StringArray.Length <> (UdpRecord.LastChannel - UdpRecord.FirstChannel) * 4 + 11 Then
            MainForm.tenLog("Invalid evnoRenServer Packet. Length=" & s.Length.ToString & " # Values=" & StringArray.Length.ToString)
            UdpRecord.RecordTime = DateTime.FromOADate(0)
            Return UdpRecord
        Else
            ' Timestamp characters: 0-1 month, 2-3 day, 4-7 year, 8-9 hour, 10-11 minute, 12-13
            ' second. A malformed timestamp or number from here on throws to the caller instead of
            ' being rejected.
            Dim DateString As String = StringArray(2)
            UdpRecord.RecordTime = New DateTime(CInt(DateString.Substring(4, 4)),
                                                                    CInt(DateString.Substring(0, 2)),
                                                                    CInt(DateString.Substring(2, 2)),
                                                                    CInt(DateString.Substring(8, 2)),
                                                                    CInt(DateString.Substring(10, 2)),
                                                                    CInt(DateString.Substring(12, 2))
                                                                    )

            ' The CLng results are narrowed into Int32 fields, so a value beyond Int32 range
            ' throws.
            UdpRecord.SequenceNumber = CLng(StringArray(1))
            UdpRecord.AccumSecs = CLng(StringArray(5))
            UdpRecord.SecondsThisRecord = CLng(StringArray(6))

            UdpRecord.Channels.Clear()

            For Channelnumber As Integer = UdpRecord.FirstChannel To UdpRecord.LastChannel
                ' Start of this channel's group: with FirstChannel 3, channel 5 starts at (5 - 3)
                ' * 4 + 7 = 15 and reads fields 15 to 18.
                Dim Index As Integer = (Channelnumber - UdpRecord.FirstChannel) * 4 + 7
                Dim UdpChannel As New UdpChannel
                UdpChannel.ChannelNumber = Channelnumber
                UdpChannel.AccumWattSecs = CDbl(StringArray(Index + uAccumWatts))
                UdpChannel.WattSecsThisRecord = CDbl(StringArray(Index + uWatts))
                UdpChannel.AccumPolarWattSecs = CDbl(StringArray(Index + uAccumPolar))
                UdpChannel.PolarWattSecsThisRecord = CDbl(StringArray(Index + uPolar))
                UdpRecord.Channels.Add(UdpChannel)
            Next

            Return UdpRecord
        End If

    End Function

    ''' <summary>
    ''' Merges a parsed record into aFirstLast. ByRef is needed because FirstLast is a structure:
    ''' without it the RecordTime change would land on a copy, while list writes would still reach
    ''' the shared list. aFirstLast.Channels must already hold 199 entries, and aUdpRecord must be
    ''' one BuildUdpRecord accepted, because channel numbers outside 1 to 199 index outside the list
    ''' and throw.
    ''' </summary>
    Friend Sub InsertChannels(ByVal aUdpRecord As UdpRecord,
                              ByRef aFirstLast As FirstLast,
                              ByVal Clear As Boolean,
                              ByVal Overwrite As Boolean,
                              ByVal UpdateDate As Boolean)

        ' Clearing every channel first means the next record fills only the channels it carries.
        If Clear Then
            For ChannelNumber As Integer = 0 To 198
                Dim Channel As New FirstLastEntry
                Channel.Time = DateTime.FromOADate(0)
                Channel.AccumSecs = 0
                Channel.AccumWatts = 0
                Channel.AccumPolar = 0
                aFirstLast.Channels(ChannelNumber) = Channel
            Next
        End If

        If UpdateDate Then aFirstLast.RecordTime = aUdpRecord.RecordTime

        For ChannelNumber As Integer = aUdpRecord.FirstChannel To aUdpRecord.LastChannel
            ' Channel n sits at list index n - 1 and at index n - FirstChannel in the record, so
            ' channel 5 with FirstChannel 3 is list index 4 and record index 2.
            Dim ExistingEntry As FirstLastEntry = aFirstLast.Channels(ChannelNumber - 1)
            ' An entry at OLE date 0 was never set or was cleared, so it is filled even without
            ' Overwrite. With Overwrite False the earliest reading stays; with True the newest
            ' replaces it.
            If ExistingEntry.Time.ToOADate = 0 Or Overwrite Then
                Dim UdpChannelIndex = ChannelNumber - aUdpRecord.FirstChannel
                Dim Entry As New FirstLastEntry
                Entry.Time = aUdpRecord.RecordTime
                ' Every channel from one record gets the same AccumSecs, taken from the packet
                ' header.
                Entry.AccumSecs = aUdpRecord.AccumSecs
                Entry.AccumWatts = aUdpRecord.Channels(UdpChannelIndex).AccumWattSecs
                Entry.AccumPolar = aUdpRecord.Channels(UdpChannelIndex).AccumPolarWattSecs
                aFirstLast.Channels(ChannelNumber - 1) = Entry
            End If
        Next
    End Sub

End Module
