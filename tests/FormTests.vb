Imports System.Threading.Tasks

''' <summary>
''' The version check, the debug log and the tray of frmMain.
''' </summary>
Public Class FormTests

    ''' <summary>
    ''' Serves ProductVersions.xml for the given number of requests, as the update server does, and
    ''' makes it the proxy of the program's web requests.
    ''' </summary>
    Private Shared Function ServeVersions(ByVal Version As String, ByVal URL As String, ByVal Requests As Integer) As Task
        ' Port 0 lets the system pick a free port. Making that port the default proxy sends the
        ' program's default-proxied web requests here, whatever host the URL names.
        Dim Listener As New TcpListener(IPAddress.Loopback, 0)
        Listener.Start()
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & CType(Listener.LocalEndpoint, IPEndPoint).Port)
        Dim Body As Byte() = Text.Encoding.UTF8.GetBytes("<Products><zenleVik><CurrentVersion>" & Version & "</CurrentVersion><URL>" & URL & "</URL></zenleVik></Products>")
        ' The loop accepts exactly Requests connections and then stops the listener. The returned
        ' task finishes only after that many requests, so a caller's Wait shows how many arrived.
        Return Task.Run(Sub()
                            For i As Integer = 1 To Requests
                                Using Client As TcpClient = Listener.AcceptTcpClient(), Stream As NetworkStream = Client.GetStream()
                                    Dim Reader As New StreamReader(Stream)
                                    ' The headers are read up to the blank line and thrown away.
                                    ' Every request gets the same 200 reply, whatever its path.
                                    While Reader.ReadLine() <> ""
                                    End While
                                    Dim Head As Byte() = Text.Encoding.ASCII.GetBytes("HTTP/1.1 200 OK" & vbCrLf & "Content-Length: " & Body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                                    Stream.Write(Head, 0, Head.Length)
                                    Stream.Write(Body, 0, Body.Length)
                                End Using
                            Next
                            Listener.Stop()
                        End Sub)
    End Function

    <Fact>
    Public Sub HigherVersionShowsTheButtonWhichOpensOnlyAWebAddress()
        ' Two requests are served here, against one in the next test. Server.Wait below passes
        ' only if the form makes both.
        Dim Server As Task = ServeVersions("1.5", "ftp://updates.example/zenleVik.zip", 2)
        Using h As New Harness(StopVersionCheck:=False)
            ' WaitFor pumps messages with DoEvents for up to 15 s. The test takes the "zenleVik
            ' 1.0" title as the point where the button can be checked.
            Harness.WaitFor(Function() h.Form.Text = "zenleVik 1.0")
            Assert.True(h.Form.btnNewVersion.Visible)
            Assert.Equal("Version 1.5 is Available", h.Form.btnNewVersion.Text)
            h.Form.btnNewVersion.PerformClick()
            ' An ftp URL is logged instead of opened, which is what the test name means by only a
            ' web address.
            Assert.True(h.Logged("New version URL is not a web address: ftp://updates.example/zenleVik.zip"))
        End Using
        ' This fails if fewer requests arrived than ServeVersions was told to serve.
        Assert.True(Server.Wait(5000))
    End Sub

    <Fact>
    Public Sub VersionNotHigherHidesTheButton()
        Dim Server As Task = ServeVersions("1.0", "http://updates.example/zenleVik.zip", 1)
        Using h As New Harness(StopVersionCheck:=False)
            Harness.WaitFor(Function() h.Form.Text = "zenleVik 1.0")
            Assert.False(h.Form.btnNewVersion.Visible)
        End Using
        Assert.True(Server.Wait(5000))
    End Sub

    <Fact>
    Public Sub DebugCheckBoxSendsLogLinesToTheDebugFileAtOnce()
        Using h As New Harness
            ' Pointing DebugFn into the harness folder lets Harness.Dispose delete the log with
            ' the folder.
            h.Form.DebugFn = Path.Combine(h.Folder, "zenleVik.log")
            h.Form.OptionForm.chkDebugEnabled.Checked = True
            h.Form.tenLog("written while debug is on")
            ' lblDebugOn is checked only after this call, so the test relies on
            ' CheckQueueForPackets to bring the label up to date.
            h.Form.CheckQueueForPackets(Nothing, Nothing)
            Assert.True(h.Form.lblDebugOn.Visible)
            h.Form.OptionForm.chkDebugEnabled.Checked = False
            h.Form.tenLog("written while debug is off")
            Dim Lines As String = File.ReadAllText(h.Form.DebugFn)
            Assert.Contains("written while debug is on", Lines)
            Assert.DoesNotContain("written while debug is off", Lines)
            ' Unchecking the box also clears the saved setting, not just the log output.
            Assert.False(Global.zenleVik.My.Settings.DebugFileEnabled)
        End Using
    End Sub

    <Fact>
    Public Sub UserCloseHidesToTheTrayAndRestoreShowsTheWindow()
        Using h As New Harness
            ' Close leaves the form hidden but not disposed. Harness.Dispose later hides the tray
            ' icon and disposes it.
            h.Form.Close()
            Assert.False(h.Form.Visible)
            Assert.False(h.Form.IsDisposed)
            h.Form.RestoreToolStripMenuItem.PerformClick()
            Assert.True(h.Form.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub SaveInterfaceWithNothingSelectedSavesNothing()
        Using h As New Harness
            h.Form.OptionForm.Show()
            ' An index of -1 means nothing is selected. The save must then leave the form open and
            ' keep the "Any" that the harness stored.
            h.Form.OptionForm.cboNetworkInterfaces.SelectedIndex = -1
            h.Form.OptionForm.btnSaveInterfaces.PerformClick()
            Assert.True(h.Form.OptionForm.Visible)
            Assert.Equal("Any", Global.zenleVik.My.Settings.NetworkInterface)
            ' OptionForm was shown at 198 and is disposed here, before the harness tears down
            ' frmMain.
            h.Form.OptionForm.Dispose()
        End Using
    End Sub

    <Fact>
    Public Sub ResetQueueMaxSetsTheMaximumToZero()
        Using h As New Harness
            ' MaxQcount is a shared value outside the harness, so the test sets it directly before
            ' the click.
            MaxQcount = 5
            h.Form.btnResetQueueMax.PerformClick()
            Assert.Equal(0, MaxQcount)
        End Using
    End Sub

End Class
