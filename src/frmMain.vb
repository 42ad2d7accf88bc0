' Receives UDP packets carrying per-channel accumulator readings and turns them into one hourly
' database row per hour, while showing live counters, a channel grid and a tray icon. The
' receiver's PacketReceived event only enqueues raw strings onto a synchronized queue. Qtimer
' drains that queue one packet per tick into ProcessPacket. ProcessPacket checks sequence numbers
' for gaps and keeps two shared snapshots, FirstPacketData and LastPacketData, that bracket the
' current hour. When their hours differ, WriteToDb converts the pair into a row of per-channel
' deltas and rates, and both snapshots are reseeded and saved. frmMain_Load must finish the
' settings, database, snapshots and queue before the receiver is created.
Imports System.Net
Imports System.Xml

Public Class frmMain

    ''' <summary>
    ''' Its PacketReceived and ReceiveError events are handled by EnqueuePackets and
    ''' HandleReceiveError.
    ''' </summary>
    Friend WithEvents Receiver As tenPacketReceive
    ''' <summary>
    ''' Stays 0 until the first packet, so the first gap check after startup is skipped.
    ''' </summary>
    Friend LastSequenceNumber As Long = 0
    ''' <summary>
    ''' Running total of missing sequence numbers, shown in txtDroppedPackets.
    ''' </summary>
    Friend SequenceErrors As Integer = 0
    Friend db As evnoRenDB
    Friend UdpPort As Integer
    ''' <summary>
    ''' Counts rows written by WriteToDb in this run. ProcessedRecords counts packets that got past
    ''' parsing.
    ''' </summary>
    Friend SavedRecords As Long = 0
    Friend ProcessedRecords As Long = 0
    Friend OptionForm As frmOptions
    ''' <summary>
    ''' Full path of the debug file. It is built in frmMain_Load in the desktop folder.
    ''' </summary>
    Friend DebugFn As String
    Friend IgnoredMessagedDisplayed As Boolean = False
    ''' <summary>
    ''' Record count at startup. ProcessPacket sets it to 100 after seeding, so an empty database
    ''' forces initialization only once.
    ''' </summary>
    Friend InitialDbRecordCount As Integer

#Region "Misc Startup and Shutdown Stuff"

    ''' <summary>
    ''' The order matters. Logging and settings come first, then the options form, interface and
    ''' database. The snapshots and packet queue follow, and the receiver comes last so incoming
    ''' packets already have a queue to land in.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        tenLog("zenleVik(" & Version() & ") Started")

        ' Upgrade copies the previous version's settings. The flag is then cleared so this happens
        ' only on the first run of a new build.
        If My.Settings.SettingsNeedUpgrading = True Then
            My.Settings.Upgrade()
            My.Settings.SettingsNeedUpgrading = False
            tenLog("New version of zenleVik detected, settings copied from prior version")
        End If

        DebugFn = My.Computer.FileSystem.SpecialDirectories.Desktop
        ' Adds a trailing backslash if needed, so appending the file name yields a valid path.
        If DebugFn.Substring(DebugFn.Length - 1, 1) <> "\" Then DebugFn = DebugFn & "\"
        DebugFn = DebugFn & "zenleVik.log"
        DebugOn = My.Settings.DebugFileEnabled
        If DebugOn Then
            tenDebug("===============================================================")
            tenLog("Writing Debug Log to: " & DebugFn)
        End If

        MainForm = Me

        OptionForm = New frmOptions
        OptionForm.Hide()
        frmErrorOccurred.Hide()

        Dim dbpath As String = My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData
        ' AllUsersApplicationData includes a version folder. Cutting the path just after
        ' "zenleVik" and the directory separator keeps the database in the same folder across
        ' versions.
        Dim ix1 As Integer = dbpath.IndexOf("zenleVik" & IO.Path.DirectorySeparatorChar)
        Dim dbroot As String = dbpath.Substring(0, ix1 + ("zenleVik" & IO.Path.DirectorySeparatorChar).Length)
        Dim dbfolder As String
        ' A stored folder shorter than 2 characters counts as unset. The default root, which ends
        ' with a separator, is saved back so later runs reuse it. A custom folder must also end
        ' with a separator because the file name is appended directly.
        If My.Settings.DbFolder.Length < 2 Then
            dbfolder = dbroot
            My.Settings.DbFolder = dbroot
            My.Settings.Save()
        Else
            dbfolder = My.Settings.DbFolder
        End If
        Dim dbfn As String
        ' An empty file name falls back to the default database file name.
        If My.Settings.DbFilename.Length < 1 Then
            dbfn = "zenleVik.db3"
        Else
            dbfn = My.Settings.DbFilename
        End If
        tenLog("Database File: " & dbfolder & dbfn)

        '-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-
        '-- Get the network interfaces into the Options form

        Dim intfce As IPAddress
        Dim IpAddresses() As String = GetIpAddresses()
        For ix1 = 0 To IpAddresses.Length - 1
            OptionForm.cboNetworkInterfaces.Items.Add(IpAddresses(ix1))
            tenDebug("NIC: " & IpAddresses(ix1))
        Next

        If (OptionForm.cboNetworkInterfaces.FindStringExact(My.Settings.NetworkInterface) >= 0) Then
            OptionForm.cboNetworkInterfaces.SelectedIndex = OptionForm.cboNetworkInterfaces.FindStringExact(My.Settings.NetworkInterface)
        Else
            OptionForm.cboNetworkInterfaces.SelectedIndex = 0
        End If
        ' The combo items were added in array order, so SelectedIndex indexes IpAddresses
        ' directly. dbpath is reused here to hold the interface text.
        dbpath = IpAddresses(OptionForm.cboNetworkInterfaces.SelectedIndex)
        If dbpath = "Any" Then
            intfce = IPAddress.Any
        Else
            intfce = IPAddress.Parse(dbpath)
        End If
        OptionForm.cboNetworkInterfaces.Enabled = True
        OptionForm.btnSaveInterfaces.Visible = True
        tenLog("Using Network Interface: " & dbpath)

        OptionForm.txtReceiveTimeout.Text = My.Settings.ReceiveTimeout.ToString
        OptionForm.chkDebugEnabled.Checked = My.Settings.DebugFileEnabled

        '-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-
        '-- Open the database

        db = New evnoRenDB(dbfolder & dbfn, Me)

        '-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-
        '-- Process received data

        tenLog("Database contains " & db.RecordCount.ToString & " records")
        ' ProcessPacket reads this copy to decide whether the first packet must seed an empty
        ' database.
        InitialDbRecordCount = db.RecordCount

        ' These are the persisted snapshots. A RecordTime whose OADate is below 0.5 is treated by
        ' ProcessPacket as "nothing saved".
        FirstPacketData = GetPacketFirst()
        LastPacketData = GetPacketLast()
        PacketQ = New Queue
        ' Count and Dequeue are still wrapped in SyncLock on SyncRoot, so the pair runs as one
        ' step against EnqueuePackets.
        SyncPacketQ = Queue.Synchronized(PacketQ)
        Qtimer.Start()

        '-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=
        '-- Setup packet receiving

        Receiver = New tenPacketReceive(intfce, My.Settings.UdpPort)
        Receiver.TimeOutSeconds = My.Settings.ReceiveTimeout
        tenLog("Listening on UDP Port " & My.Settings.UdpPort.ToString)
        ' The version check runs from this timer, so it happens after Load returns and the form is
        ' up.
        tmrStartup.Start()
    End Sub

    ''' <summary>
    ''' Stops itself first, so it acts once. Versions are compared as numbers: "3.1" against a
    ''' current "2.5" shows the button. A failed lookup returns "0", which hides it.
    ''' </summary>
    Private Sub tmrStartup_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrStartup.Tick
        tmrStartup.Stop()
        SavedFirstDate = Now

        Try
            ' Check for new version
            Dim CurVer As String() = GetCurrentVersion("zenleVik")
            Dim CurrentVersion As String = Version()
            Me.Text = "zenleVik " & Version()
            If CDbl(CurVer(0)) > CDbl(CurrentVersion) Then
                btnNewVersion.Text = "Version " & CurVer(0).Trim & " is Available"
                btnNewVersion.Show()
            Else
                btnNewVersion.Hide()
            End If
        Catch ex As Exception
            tenLog("Error comparing program version to current version")
            tenLog("  Ex: " & ex.Message)
            frmErrorOccurred.Text = "tmrStartup/New Version Check Exception: " & ex.Message
            frmErrorOccurred.Show()
        End Try

    End Sub

    ''' <summary>
    ''' Returns two elements. Index 0 holds the current version text and defaults to "0". Index 1
    ''' holds the download address and stays Nothing if absent. A load failure returns early after
    ''' showing the error form.
    ''' </summary>
    Private Function GetCurrentVersion(ByVal theProduct As String) As String()
        Dim VerXmlFileURI As String = "http://updates.example/products/ProductVersions.xml"
        Dim xmldoc As New XmlDocument()
        Dim xmlnode As XmlNodeList
        Dim results(1) As String
        results(0) = "0"

        Try
            xmldoc.Load(VerXmlFileURI)
        Catch ex As Exception
            tenLog("GetCurrentVersion Failed to retrieve " & VerXmlFileURI)
            frmErrorOccurred.Text = "GetCurrentVersion Exception: " & ex.Message
            frmErrorOccurred.Show()
            Return results
        End Try

        ' Get current version from ProductVersions.xml file and verify
        xmlnode = xmldoc.DocumentElement.SelectNodes("/Products/" & theProduct & "/CurrentVersion")
        If xmlnode.Count > 0 Then
            Dim node As XmlNode = xmlnode.Item(0)
            results(0) = node.FirstChild.InnerText
        End If

        ' Get URL from ProductVersions.xml file
        xmlnode = xmldoc.DocumentElement.SelectNodes("/Products/" & theProduct & "/URL")
        If xmlnode.Count > 0 Then
            Dim node As XmlNode = xmlnode.Item(0)
            results(1) = node.FirstChild.InnerText
        End If

        Return results
    End Function


#End Region

#Region "Code for Receiving and Processing Udp Multicast Data"

    ''' <summary>
    ''' The timer is stopped while one packet is handled and restarted at the end, so ticks never
    ''' overlap. Qcount is taken before the dequeue, so the displayed depth includes the packet
    ''' being processed.
    ''' </summary>
    Friend Sub CheckQueueForPackets(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Qtimer.Tick
        Dim packet As String = ""
        Qtimer.Stop()
        If DebugOn Then
            lblDebugOn.Visible = True
            ' Blinks the debug label. The counter runs 1 through 7, turning red on 3 and gray on
            ' 6; at 7 it resets to 0 and the increment makes it 1.
            Select Case DebugTickCount
                Case 3
                    lblDebugOn.ForeColor = Color.Red
                Case 6
                    lblDebugOn.ForeColor = Color.Gray
                Case Is > 6
                    DebugTickCount = 0
            End Select
            DebugTickCount += 1
        Else
            lblDebugOn.Visible = False
        End If
        SyncLock (SyncPacketQ.SyncRoot)
            Qcount = SyncPacketQ.Count
            If Qcount > 0 Then
                packet = CStr(SyncPacketQ.Dequeue())
            End If
        End SyncLock
        txtQueueNow.Text = Qcount.ToString

        If Qcount > 0 Then ProcessPacket(packet)

        ' High-water mark, cleared by btnResetQueueMax. The text box updates only when a new peak
        ' is seen.
        If Qcount > MaxQcount Then
            MaxQcount = Qcount
            txtQueueMax.Text = MaxQcount.ToString
        End If
        Qtimer.Start()
    End Sub

    ''' <summary>
    ''' Touches no controls and only enqueues under the lock shared with CheckQueueForPackets, so
    ''' all parsing and UI work happens in the timer tick.
    ''' </summary>
    Private Sub EnqueuePackets(ByVal s As String) Handles Receiver.PacketReceived
        SyncLock (SyncPacketQ.SyncRoot)
            SyncPacketQ.Enqueue(s)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Parses one packet, updates counters and the sequence gap total, then follows one of three
    ''' paths: first packet, hour rollover, or an update within the hour.
    ''' </summary>
    Private Sub ProcessPacket(ByVal s As String)
        '-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=
        '== The UDP Multicast packets contain accumulators since the start of the
        '== evnoRenDbserver program execution.  The number of watts or polaratized
        '== watts might be 32MM, 1BB, etc.  The accumulators contained in the UDP 
        '== multicast packets become floating point numbers (not exactly an and) started
        '== at 9BB or 1QQ (trillion for you mere mortals).
        '== 
        '== This multicast packet processing program, regardless of whether it is the 
        '== zenleVik or evnoRenDbServer, extracts the data from the UDP
        '== multicast packets and saves the first and last values of non-volatile out of
        '== the first and last packets recieved after the current hour has ticked.
        '==
        '== After an hour change, the data is splattered into the semi-permenant datainbase,
        '== the first and last data is initialized for accumulation and the non-volatile
        '== copy is updated.
        '==
        '== Accumulators are kilo-watt-seconds, MegaWattSeconds, etc unless they have 
        '== rolled over, and then they become plane old watt-seconds.  To repetitively 
        '== check to make sure they are not overflowed is pointless, so the program uses
        '== the largest possible accumulator value in determining the number of watt-
        '== seconds or polarized=watt-secons in the timeslice.  Ex:  CurrentAtts=20  
        '== PrevAtts=9223372036854775807 [9,223,372,036,854,775,807] the actual amount
        '== saved = the largest value possible, 1TB wWs + CurrentWs.  The result is
        '== 1TB + 20 ws used in the accumulation.
        '=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-
        Dim LastPacketRecordDate, FirstPacketRecordDate As DateTime
        Dim ixGridDataRow As Integer
        Dim adr As Integer
        Dim Where As Integer

        Try
            ' Where records progress and is written to the debug log if an exception occurs.
            Where = 0
            tenDebug("Packet:" & s)
            Dim p As UdpRecord = BuildUdpRecord(s)
            ' BuildUdpRecord signals an unusable packet with a zero date; such packets leave every
            ' counter untouched.
            If p.RecordTime.ToOADate = 0 Then Exit Sub
            Where = 5

            '-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-
            '-- Show data on screen 
            grdEcmData.Rows.Clear()
            For ix As Integer = p.FirstChannel To p.LastChannel
                ixGridDataRow = grdEcmData.Rows.Add
                grdEcmData.Rows(ixGridDataRow).Cells(0).Value = ix.ToString
            Next
            TotalPackets += 1
            txtTotalPackets.Text = Format(TotalPackets, "#,0")
            pnlCounters.Refresh()

            ProcessedRecords += 1
            Where = 10

            '-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-
            '-- Process UDP Multicast packets first making sure they are from the correct instance 
            '-- of evnoRen equipment

            tenDebug("ProcessPacket packet with date: " & p.RecordTime.ToString)
            Where = 15

            Dim sequenceNumber As Long = p.SequenceNumber
            If sequenceNumber = 1 Then               ' Starting list of UDP packets
                tenLog("Detected evnoRenServer Restart")
            End If
            tenDebug("SequenceNumber:" & sequenceNumber.ToString & " LastSequenceNumber:" & LastSequenceNumber.ToString)

            ' Gaps are counted only when both numbers exceed 1. This skips the first packet after
            ' startup, where Last is 0, and a sender restart, where This is 1. Example: Last 10,
            ' This 14 adds 3 dropped. This at or below Last is logged as a sequence error and the
            ' form is shown.
            If LastSequenceNumber > 1 And sequenceNumber > 1 Then
                If sequenceNumber = LastSequenceNumber + 1 Then
                    ' Ignore it
                ElseIf sequenceNumber > LastSequenceNumber + 1 Then
                    SequenceErrors = SequenceErrors + sequenceNumber - LastSequenceNumber - 1
                    tenLog("Dropped " & (sequenceNumber - LastSequenceNumber - 1).ToString & " Packets")
                    txtDroppedPackets.Text = Format(SequenceErrors, "#,0")
                    pnlCounters.Refresh()
                Else
                    tenLog("Sequence Error. Last: " & LastSequenceNumber.ToString & "  This: " & sequenceNumber.ToString)
                    Visible = True
                End If
            End If
            ' Updated on every path, including after a sequence error, so the next gap is measured
            ' from this packet.
            LastSequenceNumber = sequenceNumber


            '-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=
            '-- Handle the First packet of program execution

            If FirstPacketData.RecordTime.ToOADate < 0.5 Or InitialDbRecordCount < 1 Then
                tenDebug("First Packet for program execution being processed. FirstPacketData.RecordTime=" & FirstPacketData.RecordTime.ToString)
                InsertChannels(p, FirstPacketData, True, True, True)
                InsertChannels(p, LastPacketData, True, True, True)
                SavePacketFirstLast()
                If FirstPacketData.RecordTime.ToOADate < 0.05 Then
                    tenLog("No Saved Accumulators found, Initializing")
                End If
                If InitialDbRecordCount < 1 Then tenLog("Empty database, initializing")
                InitialDbRecordCount = 100
            Else

                '-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-
                '-- Check for Hour rollover.  If so, put a record in the database 

                FirstPacketRecordDate = FirstPacketData.RecordTime
                LastPacketRecordDate = LastPacketData.RecordTime
                If LastPacketRecordDate.Year <> FirstPacketRecordDate.Year _
                        Or FirstPacketRecordDate.Month <> LastPacketRecordDate.Month _
                        Or FirstPacketRecordDate.Day <> LastPacketRecordDate.Day _
                        Or FirstPacketRecordDate.Hour <> LastPacketRecordDate.Hour Then
                    tenDebug("Hour Rolled Over. First: " & FirstPacketRecordDate.ToString & "  Last: " & LastPacketRecordDate.ToString)

                    ' The row must be written before reseeding, because InsertChannels overwrites
                    ' the snapshots WriteToDb reads.
                    WriteToDb(FirstPacketData, LastPacketData)
                    InsertChannels(p, FirstPacketData, True, True, True)
                    InsertChannels(p, LastPacketData, True, True, True)
                    SavePacketFirstLast()
                Else
                    '-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-
                    '-- On this and every subsequent packet from the first packed of this hour, save
                    '-- the accumulators in the most recent packet.  Force all records that have data.
                    InsertChannels(p, FirstPacketData, False, False, False)
                    InsertChannels(p, LastPacketData, False, True, True)
                    SavePacketFirstLast()
                End If
            End If


            '-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=-=
            '-- Finally, show data on the screen.  First channel (or pair) at point 0 in the grid. 

            For c As Integer = p.FirstChannel To p.LastChannel
                adr = c - p.FirstChannel
                grdEcmData.Rows(adr).Cells(0).Value = Format(c, "00")
                grdEcmData.Rows(adr).Cells(1).Value = p.Channels(adr).WattSecsThisRecord.ToString()
                grdEcmData.Rows(adr).Cells(2).Value = p.Channels(adr).PolarWattSecsThisRecord.ToString()
                grdEcmData.Rows(adr).Cells(3).Value = p.SecondsThisRecord.ToString()
                grdEcmData.Rows(adr).Cells(4).Value = p.Channels(adr).AccumWattSecs.ToString
                grdEcmData.Rows(adr).Cells(5).Value = p.Channels(adr).AccumPolarWattSecs.ToString()
                grdEcmData.Rows(adr).Cells(6).Value = p.AccumSecs.ToString()
            Next

            Me.lblFrom.Text = "From:  " & Format(FirstPacketRecordDate, "MM/dd/yyyy HH:mm:ss")
            Me.lblTo.Text = "To:    " & Format(LastPacketRecordDate, "MM/dd/yyyy HH:mm:ss")

            NotifyIcon1.Text = "zenleVik Count " & TotalPackets.ToString()
        Catch ex As Exception
            tenDebug("Exception in ProcessPacket")
            tenDebug("  ex: " & ex.Message)
            If ex.InnerException IsNot Nothing Then
                tenDebug("      innerexception: " & ex.InnerException.Message)
            End If
            tenDebug("  at= " & Where.ToString)
            frmErrorOccurred.Text = "ProcessPacket Exception: " & ex.Message
            frmErrorOccurred.Show()
            Shutdown()
        End Try
    End Sub

    ''' <summary>
    ''' Builds one hourly row. Column 0 is the OADate of the first snapshot, and columns 1 to 4 are
    ''' its year, month, day and hour. Channels 0 to 198 each take 10 columns starting at 5 + 10 ×
    ''' channel, so the last block ends at 1994 and 1995 is the final column.
    ''' </summary>
    Friend Sub WriteToDb(ByVal FirstPacket As FirstLast, ByVal LastPacket As FirstLast)
        Dim RecordNow, LastPacketRecordDate As Date
        Dim ix0, ix1 As Integer
        Dim Divisor As Double
        Dim Divisor2 As Double = 0.001

        Try
            RecordNow = FirstPacket.RecordTime
            LastPacketRecordDate = LastPacket.RecordTime

            db.Year = RecordNow.Year
            db.Month = RecordNow.Month
            db.Day = RecordNow.Day
            db.Hour = RecordNow.Hour

            ' The row and the db key fields both use the first snapshot's time, so the row is
            ' labeled with the hour being closed.
            db.Record(0) = RecordNow.ToOADate      ' Index
            db.Record(1) = RecordNow.Year
            db.Record(2) = RecordNow.Month
            db.Record(3) = RecordNow.Day
            db.Record(4) = RecordNow.Hour
            For ix0 = 0 To 198
                ix1 = 5 + (10 * ix0)
                db.Record(ix1 + 0) = FirstPacket.Channels(ix0).Time.ToOADate     ' Save First Date/Time
                db.Record(ix1 + 1) = LastPacket.Channels(ix0).Time.ToOADate      ' Save Last Date/Time
                db.Record(ix1 + 2) = FirstPacket.Channels(ix0).AccumSecs        ' firstBreakTime
                db.Record(ix1 + 3) = LastPacket.Channels(ix0).AccumSecs         ' LastBreakTime

                ' Elapsed seconds use 3-byte rollover. Example: first 16777200 and last 10 give
                ' (16777215 − 16777200) + 10 = 25. Values below 1 are clamped to 1 to avoid
                ' dividing by zero.
                Divisor = AccumulatorDelta(LastPacket.Channels(ix0).AccumSecs, FirstPacket.Channels(ix0).AccumSecs, 3)  ' Second Elapsed time in Slice
                If Divisor < 1.0 Then Divisor = 1.0
                db.Record(ix1 + 6) = FirstPacket.Channels(ix0).AccumWatts    ' firstBreakAtts
                db.Record(ix1 + 7) = LastPacket.Channels(ix0).AccumWatts     ' LastBreakAtts
                ' Reads back columns +6 and +7, so it must follow their assignment. The delta uses
                ' 5-byte rollover, is divided by the seconds and scaled by 0.001. Example: 360000
                ' over 3600 s gives 100, then 0.1.
                db.Record(ix1 + 4) = AccumulatorDelta(CDbl(db.Record(ix1 + 7)), CDbl(db.Record(ix1 + 6)), 5) / Divisor * Divisor2
                db.Record(ix1 + 8) = FirstPacket.Channels(ix0).AccumPolar       ' firstBreakPws
                db.Record(ix1 + 9) = LastPacket.Channels(ix0).AccumPolar        ' lastBreakPws
                ' Same calculation for the polar pair in columns +8 and +9.
                db.Record(ix1 + 5) = AccumulatorDelta(CDbl(db.Record(ix1 + 9)), CDbl(db.Record(ix1 + 8)), 5) / Divisor * Divisor2
            Next
            db.Record(1995) = 0
            db.InsertRow()
            SavedRecords += 1
            txtWrittenDb.Text = Format(SavedRecords, "#,0.")

        Catch ex As Exception
            ' The exception is not rethrown, so ProcessPacket still reseeds both snapshots after a
            ' failed write.
            tenLog("Exception in WriteToDb: " & ex.Message)
            frmErrorOccurred.Text = "WriteToDb Exception: " & ex.Message
            frmErrorOccurred.Show()
        End Try

    End Sub

    Private Sub HandleReceiveError(ByVal s As String) Handles Receiver.ReceiveError
        tenLog(s)
    End Sub

#End Region

#Region "Options and Exit Menu items"
    ' Kill it, if it was completely shutdown, it couldn't write to the log
    ' in the cleanup, because the form is already GC'd.  Log messages don't 
    ' belong in FormClosing.

    Private Sub frmMain_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Detect if the user is closing the form. If so, hide it instead.
        If (e.CloseReason = CloseReason.UserClosing) Then
            ' A user close hides the form to the tray instead. Every other close reason is allowed
            ' through.
            e.Cancel = True  ' don't really close
            Me.Visible = False  ' just hide it
            NotifyIcon1.ShowBalloonTip(2000, "zenleVik", _
              "Active in Notification Area", ToolTipIcon.Info)
        Else
            e.Cancel = False  ' respect Application.Exit (or whatever) otherwise
        End If
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Shutdown()
    End Sub

    ''' <summary>
    ''' Hides the tray icon and stops the receiver before closing. End then terminates the process
    ''' whether or not frmMain_FormClosing cancelled the Close.
    ''' </summary>
    Public Sub Shutdown()
        tenDebug("Shutting Down")
        NotifyIcon1.Visible = False
        Receiver.ShutDown()
        Close()
        End
    End Sub

    Private Sub RestoreToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestoreToolStripMenuItem.Click
        Me.Visible = True
    End Sub

    Private Sub OptionsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionsToolStripMenuItem.Click
        OptionForm.Show()
    End Sub

#End Region

#Region "Help Functions"

    ''' <summary>
    ''' Mirrors each message to the debug file. The on-screen list keeps at most 50 entries,
    ''' dropping the oldest when a 51st arrives, and selects the newest so it scrolls into view. Its
    ''' own errors go to the error form rather than back into the log.
    ''' </summary>
    Friend Sub tenLog(ByVal Message As String)
        Try
            lstLog.Items.Add(Format(Now, "MM/dd HH:mm:ss ") & Message)
            tenDebug(Message)
            If lstLog.Items.Count > 50 Then
                lstLog.Items.RemoveAt(0)
            End If
            lstLog.SelectedIndex = lstLog.Items.Count - 1
        Catch ex As Exception
            frmErrorOccurred.Text = "tenLog Exception: " & ex.Message
            frmErrorOccurred.Show()
        End Try
    End Sub

    ''' <summary>
    ''' Keeps only IPv4 addresses, growing the array one slot at a time, then appends "Any".
    ''' Example: two IPv4 addresses give {addr1, addr2, "Any"}; none gives {"Any"}.
    ''' </summary>
    Private Function GetIpAddresses() As String()
        Dim host As IPHostEntry = Dns.GetHostEntry(Dns.GetHostName)
        Dim Address As IPAddress() = host.AddressList
        Dim localIp() As String
        Dim counter As Integer
        Dim ixIp As Integer = 0

        For counter = 0 To Address.GetUpperBound(0)
            If Address(counter).AddressFamily.ToString.Trim = "InterNetwork" Then
                ReDim Preserve localIp(ixIp)
                localIp(ixIp) = Address(counter).ToString
                ixIp += 1
            End If

        Next
        ReDim Preserve localIp(ixIp)
        localIp(ixIp) = "Any"

        Return localIp
    End Function

    ''' <summary>
    ''' Returns "major.minor" from the executable's file version, such as "3.2". It is used in the
    ''' title and in the numeric version comparison.
    ''' </summary>
    Public Function Version() As String
        Dim fvi As System.Diagnostics.FileVersionInfo
        fvi = System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location)
        Return fvi.FileMajorPart & "." & fvi.FileMinorPart
    End Function

    ''' <summary>
    ''' Does nothing unless DebugOn is set. The file is opened, appended, flushed and closed for
    ''' each line, so nothing is held open between messages.
    ''' </summary>
    Friend Sub tenDebug(ByVal s As String)
        Dim sw As IO.TextWriter
        Try
            If DebugOn Then
                sw = IO.File.AppendText(DebugFn)
                sw.WriteLine(Format(Now, "MM/dd HH:mm:ss ") & s)
                sw.Flush()
                sw.Close()
            End If
        Catch ex As Exception
            If sw IsNot Nothing Then sw.Dispose()
            frmErrorOccurred.Text = "tenDebug Exception: " & ex.Message
            frmErrorOccurred.Show()
        End Try
    End Sub

    Private Sub NotifyIcon1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        Me.Visible = True
    End Sub

    ''' <summary>
    ''' A current value below the previous one is treated as a wrap at the given byte width: (max −
    ''' prev) + current. Example: width 3, prev 16777210, current 5 gives 10. A width other than 3,
    ''' 4 or 5 is logged and returns 0.
    ''' </summary>
    Private Function AccumulatorDelta(ByVal CurrentAccumWattSecs As Double, ByVal PrevAccumWattSecs As Double, ByVal Bytes As Integer) As Double
        Dim DB5 As Double = 1099511627775.0    ' 0xFF FF FF FF FF is the largest number this can save. When it reaches this, it rolls back over to 0
        Dim DW4 As Double = 4294967295.0       ' 0xFF FF FF FF
        Dim DU3 As Double = 16777215.0         ' 0xFF FF FF 
        If CurrentAccumWattSecs < PrevAccumWattSecs Then
            Select Case Bytes
                Case 3
                    Return (DU3 - PrevAccumWattSecs) + CurrentAccumWattSecs
                Case 4
                    Return (DW4 - PrevAccumWattSecs) + CurrentAccumWattSecs
                Case 5
                    Return (DB5 - PrevAccumWattSecs) + CurrentAccumWattSecs
                Case Else
                    tenLog("Function h1:  Invalid Bytes parameter=" & Bytes.ToString)
                    Return 0
            End Select
        Else
            Return CurrentAccumWattSecs - PrevAccumWattSecs
        End If
    End Function

    Private Sub btnResetQueueMax_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResetQueueMax.Click
        MaxQcount = 0
    End Sub

    ''' <summary>
    ''' Fetches the version file again to get the address. Only an absolute http or https address is
    ''' opened, with the system's default handler; anything else is logged.
    ''' </summary>
    Private Sub btnNewVersion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewVersion.Click
        Dim URL As String = GetCurrentVersion("zenleVik")(1)
        Dim target As Uri = Nothing
        If Uri.TryCreate(URL, UriKind.Absolute, target) AndAlso _
                (target.Scheme = Uri.UriSchemeHttp OrElse target.Scheme = Uri.UriSchemeHttps) Then
            System.Diagnostics.Process.Start(target.AbsoluteUri)
        Else
            tenLog("New version URL is not a web address: " & URL)
        End If
    End Sub
#End Region

End Class
