Imports System.Data.SQLite
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts frmMain as the application shows it, on a temporary database folder and a free UDP port,
''' and stops its receiver without frmMain.Shutdown, whose End would end the test run.
''' </summary>
Friend Class Harness
    Implements IDisposable

    Friend ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
    Friend ReadOnly Port As Integer
    Friend ReadOnly Form As frmMain
    Private ReadOnly Culture As Globalization.CultureInfo = Thread.CurrentThread.CurrentCulture

    ''' <summary>
    ''' CultureName, when given, is the culture the form runs in until Dispose.
    ''' </summary>
    Friend Sub New(Optional ByVal StopVersionCheck As Boolean = True, Optional ByVal CultureName As String = Nothing)
        If CultureName IsNot Nothing Then Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo(CultureName)
        Directory.CreateDirectory(Folder)
        Using u As New UdpClient(0)
            Port = CType(u.Client.LocalEndPoint, IPEndPoint).Port
        End Using
        Dim Settings As Global.zenleVik.My.MySettings = Global.zenleVik.My.Settings
        Settings.SettingsNeedUpgrading = False
        Settings.DebugFileEnabled = False
        Settings.DbFolder = Folder & "/"
        Settings.DbFilename = ""
        Settings.NetworkInterface = "Any"
        Settings.UdpPort = Port
        Settings.FirstPacketData = ""
        Settings.LastPacketData = ""
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Form = New frmMain
        Form.Show()
        If StopVersionCheck Then Form.tmrStartup.Stop()
        WaitFor(Function() Logged("UDP Connect OK"))
    End Sub

    Friend Function Logged(ByVal Text As String) As Boolean
        Return Form.lstLog.Items.Cast(Of String).Any(Function(Line) Line.Contains(Text))
    End Function

    Friend Shared Sub WaitFor(ByVal Condition As Func(Of Boolean))
        Dim Limit As DateTime = Now.AddSeconds(15)
        While Not Condition()
            If Now > Limit Then Throw New TimeoutException()
            Application.DoEvents()
            Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>
    ''' Hands a packet to the queue, as EnqueuePackets does, and lets CheckQueueForPackets take it.
    ''' </summary>
    Friend Sub Process(ByVal Packet As String)
        SyncPacketQ.Enqueue(Packet)
        Form.CheckQueueForPackets(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' A packet as the server sends it: channels FirstChannel to LastChannel, channel c drawing
    ''' Watts times c, over AccumSecs and over Seconds. Polar values are a tenth of those.
    ''' </summary>
    Friend Shared Function Packet(ByVal Sequence As Integer, ByVal Time As DateTime, ByVal AccumSecs As Integer, ByVal Seconds As Integer,
                                  ByVal FirstChannel As Integer, ByVal LastChannel As Integer, ByVal Watts As Double) As String
        Dim s As String = "0," & Sequence & "," & Format(Time, "MMddyyyyHHmmss") & "," & FirstChannel & "," & LastChannel & "," & AccumSecs & "," & Seconds
        For Channel As Integer = FirstChannel To LastChannel
            s = s & "," & Watts * Channel * AccumSecs & "," & Watts * Channel * Seconds & "," & Watts * Channel * AccumSecs / 10 & "," & Watts * Channel * Seconds / 10
        Next
        Return s
    End Function

    Friend Function Query(ByVal Sql As String) As Object()
        Using conn As New SQLiteConnection("data source=""" & Path.Combine(Folder, "zenleVik.db3") & """")
            conn.Open()
            Using reader = New SQLiteCommand(Sql, conn).ExecuteReader()
                If Not reader.Read() Then Return Nothing
                Dim Values(reader.FieldCount - 1) As Object
                reader.GetValues(Values)
                Return Values
            End Using
        End Using
    End Function

    Friend Sub Dispose() Implements IDisposable.Dispose
        Dim Stopping As Tasks.Task = Tasks.Task.Run(Sub() Form.Receiver.ShutDown())
        ' The listener sees the shutdown only when a receive returns, so a datagram wakes it.
        Using u As New UdpClient
            While Not Stopping.Wait(50)
                u.Send({0}, 1, "127.0.0.1", Port)
            End While
        End Using
        Form.NotifyIcon1.Visible = False
        Form.Dispose()
        Directory.Delete(Folder, True)
        Thread.CurrentThread.CurrentCulture = Culture
    End Sub
End Class
