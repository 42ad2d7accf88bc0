<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOptions))
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lblUdpPort = New System.Windows.Forms.Label
        Me.txtUdpPort = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.cboNetworkInterfaces = New System.Windows.Forms.ComboBox
        Me.btnSaveInterfaces = New System.Windows.Forms.Button
        Me.btnSavePort = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtReceiveTimeout = New System.Windows.Forms.TextBox
        Me.btnSaveReceiveTimeout = New System.Windows.Forms.Button
        Me.txtFilename = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label5 = New System.Windows.Forms.Label
        Me.btnSaveLocation = New System.Windows.Forms.Button
        Me.Label37 = New System.Windows.Forms.Label
        Me.txtFolder = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.chkDebugEnabled = New System.Windows.Forms.CheckBox
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(131, 334)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Close"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblUdpPort
        '
        Me.lblUdpPort.AutoSize = True
        Me.lblUdpPort.Location = New System.Drawing.Point(73, 15)
        Me.lblUdpPort.Name = "lblUdpPort"
        Me.lblUdpPort.Size = New System.Drawing.Size(52, 13)
        Me.lblUdpPort.TabIndex = 2
        Me.lblUdpPort.Text = "UDP Port"
        '
        'txtUdpPort
        '
        Me.txtUdpPort.Location = New System.Drawing.Point(131, 12)
        Me.txtUdpPort.Name = "txtUdpPort"
        Me.txtUdpPort.Size = New System.Drawing.Size(100, 20)
        Me.txtUdpPort.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(11, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(92, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Network Interface"
        '
        'cboNetworkInterfaces
        '
        Me.cboNetworkInterfaces.FormattingEnabled = True
        Me.cboNetworkInterfaces.Location = New System.Drawing.Point(110, 44)
        Me.cboNetworkInterfaces.Name = "cboNetworkInterfaces"
        Me.cboNetworkInterfaces.Size = New System.Drawing.Size(121, 21)
        Me.cboNetworkInterfaces.TabIndex = 6
        '
        'btnSaveInterfaces
        '
        Me.btnSaveInterfaces.Location = New System.Drawing.Point(237, 42)
        Me.btnSaveInterfaces.Name = "btnSaveInterfaces"
        Me.btnSaveInterfaces.Size = New System.Drawing.Size(94, 23)
        Me.btnSaveInterfaces.TabIndex = 7
        Me.btnSaveInterfaces.Text = "Save Interface"
        Me.btnSaveInterfaces.UseVisualStyleBackColor = True
        '
        'btnSavePort
        '
        Me.btnSavePort.Location = New System.Drawing.Point(237, 10)
        Me.btnSavePort.Name = "btnSavePort"
        Me.btnSavePort.Size = New System.Drawing.Size(94, 23)
        Me.btnSavePort.TabIndex = 8
        Me.btnSavePort.Text = "Save Port"
        Me.btnSavePort.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(47, 80)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(137, 13)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Recieve Timeout (seconds)"
        '
        'txtReceiveTimeout
        '
        Me.txtReceiveTimeout.Location = New System.Drawing.Point(190, 77)
        Me.txtReceiveTimeout.Name = "txtReceiveTimeout"
        Me.txtReceiveTimeout.Size = New System.Drawing.Size(41, 20)
        Me.txtReceiveTimeout.TabIndex = 10
        '
        'btnSaveReceiveTimeout
        '
        Me.btnSaveReceiveTimeout.Location = New System.Drawing.Point(237, 75)
        Me.btnSaveReceiveTimeout.Name = "btnSaveReceiveTimeout"
        Me.btnSaveReceiveTimeout.Size = New System.Drawing.Size(94, 23)
        Me.btnSaveReceiveTimeout.TabIndex = 11
        Me.btnSaveReceiveTimeout.Text = "Save Timeout"
        Me.btnSaveReceiveTimeout.UseVisualStyleBackColor = True
        '
        'txtFilename
        '
        Me.txtFilename.Location = New System.Drawing.Point(62, 15)
        Me.txtFilename.Name = "txtFilename"
        Me.txtFilename.Size = New System.Drawing.Size(142, 20)
        Me.txtFilename.TabIndex = 12
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(7, 18)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(49, 13)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Filename"
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.btnSaveLocation)
        Me.Panel1.Controls.Add(Me.Label37)
        Me.Panel1.Controls.Add(Me.txtFolder)
        Me.Panel1.Controls.Add(Me.txtFilename)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Location = New System.Drawing.Point(14, 162)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(317, 154)
        Me.Panel1.TabIndex = 14
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(213, 44)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(89, 13)
        Me.Label5.TabIndex = 17
        Me.Label5.Text = "(blank for default)"
        '
        'btnSaveLocation
        '
        Me.btnSaveLocation.Location = New System.Drawing.Point(80, 123)
        Me.btnSaveLocation.Name = "btnSaveLocation"
        Me.btnSaveLocation.Size = New System.Drawing.Size(147, 23)
        Me.btnSaveLocation.TabIndex = 16
        Me.btnSaveLocation.Text = "Save Database Location"
        Me.btnSaveLocation.UseVisualStyleBackColor = True
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(17, 62)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(36, 13)
        Me.Label37.TabIndex = 15
        Me.Label37.Text = "Folder"
        '
        'txtFolder
        '
        Me.txtFolder.Location = New System.Drawing.Point(62, 59)
        Me.txtFolder.Multiline = True
        Me.txtFolder.Name = "txtFolder"
        Me.txtFolder.Size = New System.Drawing.Size(238, 46)
        Me.txtFolder.TabIndex = 14
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(13, 147)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 13)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "Database Location:"
        '
        'chkDebugEnabled
        '
        Me.chkDebugEnabled.AutoSize = True
        Me.chkDebugEnabled.Location = New System.Drawing.Point(14, 111)
        Me.chkDebugEnabled.Name = "chkDebugEnabled"
        Me.chkDebugEnabled.Size = New System.Drawing.Size(113, 17)
        Me.chkDebugEnabled.TabIndex = 16
        Me.chkDebugEnabled.Text = "Enable Debug File"
        Me.chkDebugEnabled.UseVisualStyleBackColor = True
        '
        'frmOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(344, 371)
        Me.ControlBox = False
        Me.Controls.Add(Me.chkDebugEnabled)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnSaveReceiveTimeout)
        Me.Controls.Add(Me.txtReceiveTimeout)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnSavePort)
        Me.Controls.Add(Me.btnSaveInterfaces)
        Me.Controls.Add(Me.cboNetworkInterfaces)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtUdpPort)
        Me.Controls.Add(Me.lblUdpPort)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "zenleVik Options"
        Me.TopMost = True
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblUdpPort As System.Windows.Forms.Label
    Friend WithEvents txtUdpPort As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboNetworkInterfaces As System.Windows.Forms.ComboBox
    Friend WithEvents btnSaveInterfaces As System.Windows.Forms.Button
    Friend WithEvents btnSavePort As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtReceiveTimeout As System.Windows.Forms.TextBox
    Friend WithEvents btnSaveReceiveTimeout As System.Windows.Forms.Button
    Friend WithEvents txtFilename As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents txtFolder As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnSaveLocation As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents chkDebugEnabled As System.Windows.Forms.CheckBox
End Class
