''' <summary>
''' Edits saved program settings (UDP port, network interface, receive timeout, database folder and
''' filename, debug file flag) and writes each change to My.Settings at once. Load copies the saved
''' port, filename and folder into the text boxes. Each save button stores its value, or a fallback,
''' then hides the form, asks for a restart and calls MainForm.Shutdown. Only the debug checkbox
''' saves without shutting down, and it also updates the shared DebugOn flag.
''' </summary>
Public Class frmOptions
    Private Sub frmOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtUdpPort.Text = My.Settings.UdpPort.ToString
        txtFilename.Text = My.Settings.DbFilename
        txtFolder.Text = My.Settings.DbFolder
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Hide()
    End Sub

    Private Sub btnSavePort_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSavePort.Click
        Try
            ' CInt throws on empty or non-numeric text such as "abc", and the Catch then saves
            ' 3741 instead.
            My.Settings.UdpPort = CInt(txtUdpPort.Text)
            My.Settings.Save()
        Catch ex As Exception
            My.Settings.UdpPort = 3741
            My.Settings.Save()
            Beep()
            txtUdpPort.Text = "3741"
        End Try
        Me.Hide()
        MsgBox("Restart zenleVik", MsgBoxStyle.OkOnly, "UDP Port Changed")
        MainForm.Shutdown()

    End Sub

    Private Sub btnSaveInterfaces_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveInterfaces.Click
        ' With nothing selected, SelectedIndex is -1: nothing is saved and the form stays open.
        If cboNetworkInterfaces.SelectedIndex < 0 Then
            Beep()
            Exit Sub
        End If
        My.Settings.NetworkInterface = CType(cboNetworkInterfaces.Items.Item(cboNetworkInterfaces.SelectedIndex), String)
        My.Settings.Save()

        Me.Hide()
        MsgBox("Restart zenleVik", MsgBoxStyle.OkOnly, "Interface Changed")
        MainForm.Shutdown()

    End Sub

    Private Sub btnSaveReceiveTimeout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveReceiveTimeout.Click
        Try
            ' Values of 15 or less, such as "10", leave the saved timeout unchanged, yet the form
            ' still hides and shuts down. Non-numeric text throws and saves 60.
            If CType(txtReceiveTimeout.Text, Integer) > 15 Then
                My.Settings.ReceiveTimeout = CType(txtReceiveTimeout.Text, Integer)
                My.Settings.Save()
            End If
        Catch ex As Exception
            txtReceiveTimeout.Text = "60"
            Beep()
            My.Settings.ReceiveTimeout = 60
            My.Settings.Save()

        End Try

        Me.Hide()

        MsgBox("Restart zenleVik", MsgBoxStyle.OkOnly, "Timeout Changed")
        MainForm.Shutdown()

    End Sub

    Private Sub btnSaveLocation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveLocation.Click
        txtFolder.Text = txtFolder.Text.Trim
        ' An empty folder skips the backslash check and is saved empty.
        If txtFolder.Text.Length > 0 Then
            ' Appends a trailing backslash, so "C:\data" is saved as "C:\data\".
            If txtFolder.Text.Substring(txtFolder.Text.Length - 1, 1) <> "\" Then
                txtFolder.Text = txtFolder.Text + "\"
            End If
        End If
            My.Settings.DbFolder = txtFolder.Text
            My.Settings.DbFilename = txtFilename.Text
            My.Settings.Save()

            Me.Hide()
            MsgBox("Restart zenleVik", MsgBoxStyle.OkOnly, "Database Location Changed")

            MainForm.Shutdown()

    End Sub

    Private Sub chkDebugEnabled_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDebugEnabled.CheckedChanged
        My.Settings.DebugFileEnabled = chkDebugEnabled.Checked
        My.Settings.Save()
        ' CheckedChanged also fires when Checked is set in code, so any such change is saved too.
        DebugOn = My.Settings.DebugFileEnabled
    End Sub
End Class
