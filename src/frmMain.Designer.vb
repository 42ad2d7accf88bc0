<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RestoreToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.lstLog = New System.Windows.Forms.ListBox()
        Me.pnlCounters = New System.Windows.Forms.Panel()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtQueueMax = New System.Windows.Forms.TextBox()
        Me.txtQueueNow = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblTo = New System.Windows.Forms.Label()
        Me.lblFrom = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtWrittenDb = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtDroppedPackets = New System.Windows.Forms.TextBox()
        Me.txtTotalPackets = New System.Windows.Forms.TextBox()
        Me.grdEcmData = New System.Windows.Forms.DataGridView()
        Me.tmrStartup = New System.Windows.Forms.Timer(Me.components)
        Me.Qtimer = New System.Windows.Forms.Timer(Me.components)
        Me.btnResetQueueMax = New System.Windows.Forms.Button()
        Me.lblDebugOn = New System.Windows.Forms.Label()
        Me.btnNewVersion = New System.Windows.Forms.Button()
        Me.colChannel = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colWatts = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPolar = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSeconds = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAccumWatts = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAccumPolar = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAccumSeconds = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.pnlCounters.SuspendLayout()
        CType(Me.grdEcmData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.BalloonTipText = "Running"
        Me.NotifyIcon1.BalloonTipTitle = "zenleVik"
        Me.NotifyIcon1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "zenleVik"
        Me.NotifyIcon1.Visible = True
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RestoreToolStripMenuItem, Me.ToolStripSeparator1, Me.OptionsToolStripMenuItem, Me.ExitToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(173, 124)
        '
        'RestoreToolStripMenuItem
        '
        Me.RestoreToolStripMenuItem.Name = "RestoreToolStripMenuItem"
        Me.RestoreToolStripMenuItem.Size = New System.Drawing.Size(172, 38)
        Me.RestoreToolStripMenuItem.Text = "Restore"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(169, 6)
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Size = New System.Drawing.Size(172, 38)
        Me.OptionsToolStripMenuItem.Text = "Options"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(172, 38)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'lstLog
        '
        Me.lstLog.BackColor = System.Drawing.SystemColors.Control
        Me.lstLog.FormattingEnabled = True
        Me.lstLog.HorizontalScrollbar = True
        Me.lstLog.ItemHeight = 25
        Me.lstLog.Location = New System.Drawing.Point(24, 442)
        Me.lstLog.Margin = New System.Windows.Forms.Padding(6)
        Me.lstLog.Name = "lstLog"
        Me.lstLog.Size = New System.Drawing.Size(1314, 254)
        Me.lstLog.TabIndex = 15
        '
        'pnlCounters
        '
        Me.pnlCounters.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlCounters.Controls.Add(Me.Label9)
        Me.pnlCounters.Controls.Add(Me.Label1)
        Me.pnlCounters.Controls.Add(Me.Label6)
        Me.pnlCounters.Controls.Add(Me.txtQueueMax)
        Me.pnlCounters.Controls.Add(Me.txtQueueNow)
        Me.pnlCounters.Controls.Add(Me.Label2)
        Me.pnlCounters.Controls.Add(Me.lblTo)
        Me.pnlCounters.Controls.Add(Me.lblFrom)
        Me.pnlCounters.Controls.Add(Me.Label11)
        Me.pnlCounters.Controls.Add(Me.Label3)
        Me.pnlCounters.Controls.Add(Me.txtWrittenDb)
        Me.pnlCounters.Controls.Add(Me.Label8)
        Me.pnlCounters.Controls.Add(Me.Label7)
        Me.pnlCounters.Controls.Add(Me.Label4)
        Me.pnlCounters.Controls.Add(Me.Label5)
        Me.pnlCounters.Controls.Add(Me.txtDroppedPackets)
        Me.pnlCounters.Controls.Add(Me.txtTotalPackets)
        Me.pnlCounters.Location = New System.Drawing.Point(24, 23)
        Me.pnlCounters.Margin = New System.Windows.Forms.Padding(6)
        Me.pnlCounters.Name = "pnlCounters"
        Me.pnlCounters.Size = New System.Drawing.Size(912, 117)
        Me.pnlCounters.TabIndex = 132
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.ForeColor = System.Drawing.Color.Blue
        Me.Label9.Location = New System.Drawing.Point(260, 35)
        Me.Label9.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(53, 25)
        Me.Label9.TabIndex = 25
        Me.Label9.Text = "Max"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.Location = New System.Drawing.Point(198, 10)
        Me.Label1.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(76, 25)
        Me.Label1.TabIndex = 24
        Me.Label1.Text = "Queue"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.ForeColor = System.Drawing.Color.Blue
        Me.Label6.Location = New System.Drawing.Point(164, 35)
        Me.Label6.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(54, 25)
        Me.Label6.TabIndex = 23
        Me.Label6.Text = "Now"
        '
        'txtQueueMax
        '
        Me.txtQueueMax.Enabled = False
        Me.txtQueueMax.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtQueueMax.ForeColor = System.Drawing.Color.Red
        Me.txtQueueMax.Location = New System.Drawing.Point(248, 62)
        Me.txtQueueMax.Margin = New System.Windows.Forms.Padding(6)
        Me.txtQueueMax.Name = "txtQueueMax"
        Me.txtQueueMax.Size = New System.Drawing.Size(82, 32)
        Me.txtQueueMax.TabIndex = 22
        Me.txtQueueMax.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtQueueNow
        '
        Me.txtQueueNow.Enabled = False
        Me.txtQueueNow.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtQueueNow.ForeColor = System.Drawing.Color.Red
        Me.txtQueueNow.Location = New System.Drawing.Point(150, 62)
        Me.txtQueueNow.Margin = New System.Windows.Forms.Padding(6)
        Me.txtQueueNow.Name = "txtQueueNow"
        Me.txtQueueNow.Size = New System.Drawing.Size(82, 32)
        Me.txtQueueNow.TabIndex = 21
        Me.txtQueueNow.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.Location = New System.Drawing.Point(702, 10)
        Me.Label2.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(141, 25)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "Accumulating"
        '
        'lblTo
        '
        Me.lblTo.AutoSize = True
        Me.lblTo.ForeColor = System.Drawing.Color.Blue
        Me.lblTo.Location = New System.Drawing.Point(620, 75)
        Me.lblTo.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(43, 25)
        Me.lblTo.TabIndex = 20
        Me.lblTo.Text = "To:"
        '
        'lblFrom
        '
        Me.lblFrom.AutoSize = True
        Me.lblFrom.ForeColor = System.Drawing.Color.Blue
        Me.lblFrom.Location = New System.Drawing.Point(614, 42)
        Me.lblFrom.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(67, 25)
        Me.lblFrom.TabIndex = 19
        Me.lblFrom.Text = "From:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.ForeColor = System.Drawing.Color.Green
        Me.Label11.Location = New System.Drawing.Point(462, 10)
        Me.Label11.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(104, 25)
        Me.Label11.TabIndex = 17
        Me.Label11.Text = "Database"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.Green
        Me.Label3.Location = New System.Drawing.Point(468, 35)
        Me.Label3.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(92, 25)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "Updates"
        '
        'txtWrittenDb
        '
        Me.txtWrittenDb.Enabled = False
        Me.txtWrittenDb.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWrittenDb.ForeColor = System.Drawing.Color.Green
        Me.txtWrittenDb.Location = New System.Drawing.Point(450, 62)
        Me.txtWrittenDb.Margin = New System.Windows.Forms.Padding(6)
        Me.txtWrittenDb.Name = "txtWrittenDb"
        Me.txtWrittenDb.Size = New System.Drawing.Size(122, 32)
        Me.txtWrittenDb.TabIndex = 14
        Me.txtWrittenDb.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.ForeColor = System.Drawing.Color.Red
        Me.Label8.Location = New System.Drawing.Point(346, 10)
        Me.Label8.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(94, 25)
        Me.Label8.TabIndex = 11
        Me.Label8.Text = "Dropped"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(24, 10)
        Me.Label7.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(102, 25)
        Me.Label7.TabIndex = 10
        Me.Label7.Text = "Received"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.Red
        Me.Label4.Location = New System.Drawing.Point(348, 35)
        Me.Label4.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(89, 25)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Packets"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(30, 35)
        Me.Label5.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(89, 25)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Packets"
        '
        'txtDroppedPackets
        '
        Me.txtDroppedPackets.Enabled = False
        Me.txtDroppedPackets.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDroppedPackets.ForeColor = System.Drawing.Color.Red
        Me.txtDroppedPackets.Location = New System.Drawing.Point(352, 62)
        Me.txtDroppedPackets.Margin = New System.Windows.Forms.Padding(6)
        Me.txtDroppedPackets.Name = "txtDroppedPackets"
        Me.txtDroppedPackets.Size = New System.Drawing.Size(82, 32)
        Me.txtDroppedPackets.TabIndex = 4
        Me.txtDroppedPackets.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtTotalPackets
        '
        Me.txtTotalPackets.Enabled = False
        Me.txtTotalPackets.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTotalPackets.Location = New System.Drawing.Point(12, 62)
        Me.txtTotalPackets.Margin = New System.Windows.Forms.Padding(6)
        Me.txtTotalPackets.Name = "txtTotalPackets"
        Me.txtTotalPackets.Size = New System.Drawing.Size(122, 32)
        Me.txtTotalPackets.TabIndex = 0
        Me.txtTotalPackets.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'grdEcmData
        '
        Me.grdEcmData.AllowUserToAddRows = False
        Me.grdEcmData.AllowUserToDeleteRows = False
        Me.grdEcmData.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdEcmData.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.grdEcmData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdEcmData.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colChannel, Me.colWatts, Me.colPolar, Me.colSeconds, Me.colAccumWatts, Me.colAccumPolar, Me.colAccumSeconds})
        Me.grdEcmData.Location = New System.Drawing.Point(24, 154)
        Me.grdEcmData.Margin = New System.Windows.Forms.Padding(6)
        Me.grdEcmData.Name = "grdEcmData"
        Me.grdEcmData.ReadOnly = True
        Me.grdEcmData.RowHeadersVisible = False
        Me.grdEcmData.RowHeadersWidth = 82
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.grdEcmData.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.grdEcmData.Size = New System.Drawing.Size(1318, 276)
        Me.grdEcmData.TabIndex = 133
        '
        'tmrStartup
        '
        '
        'Qtimer
        '
        '
        'btnResetQueueMax
        '
        Me.btnResetQueueMax.Location = New System.Drawing.Point(950, 40)
        Me.btnResetQueueMax.Margin = New System.Windows.Forms.Padding(6)
        Me.btnResetQueueMax.Name = "btnResetQueueMax"
        Me.btnResetQueueMax.Size = New System.Drawing.Size(232, 44)
        Me.btnResetQueueMax.TabIndex = 134
        Me.btnResetQueueMax.Text = "Reset Queue Max"
        Me.btnResetQueueMax.UseVisualStyleBackColor = True
        '
        'lblDebugOn
        '
        Me.lblDebugOn.AutoSize = True
        Me.lblDebugOn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDebugOn.ForeColor = System.Drawing.Color.Red
        Me.lblDebugOn.Location = New System.Drawing.Point(1004, 8)
        Me.lblDebugOn.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.lblDebugOn.Name = "lblDebugOn"
        Me.lblDebugOn.Size = New System.Drawing.Size(221, 26)
        Me.lblDebugOn.TabIndex = 135
        Me.lblDebugOn.Text = "Debug File Enabled"
        '
        'btnNewVersion
        '
        Me.btnNewVersion.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnNewVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.875!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNewVersion.ForeColor = System.Drawing.Color.Red
        Me.btnNewVersion.Location = New System.Drawing.Point(990, 99)
        Me.btnNewVersion.Name = "btnNewVersion"
        Me.btnNewVersion.Size = New System.Drawing.Size(348, 46)
        Me.btnNewVersion.TabIndex = 136
        Me.btnNewVersion.Text = "Version 10.99 Available"
        Me.btnNewVersion.UseVisualStyleBackColor = True
        '
        'colChannel
        '
        Me.colChannel.HeaderText = "CH"
        Me.colChannel.MinimumWidth = 10
        Me.colChannel.Name = "colChannel"
        Me.colChannel.ReadOnly = True
        Me.colChannel.Width = 91
        '
        'colWatts
        '
        Me.colWatts.HeaderText = "Watts/sec"
        Me.colWatts.MinimumWidth = 10
        Me.colWatts.Name = "colWatts"
        Me.colWatts.ReadOnly = True
        Me.colWatts.Width = 162
        '
        'colPolar
        '
        Me.colPolar.HeaderText = "PolarWatts/sec"
        Me.colPolar.MinimumWidth = 10
        Me.colPolar.Name = "colPolar"
        Me.colPolar.ReadOnly = True
        Me.colPolar.Width = 218
        '
        'colSeconds
        '
        Me.colSeconds.HeaderText = "Secs"
        Me.colSeconds.MinimumWidth = 10
        Me.colSeconds.Name = "colSeconds"
        Me.colSeconds.ReadOnly = True
        Me.colSeconds.Width = 110
        '
        'colAccumWatts
        '
        Me.colAccumWatts.HeaderText = "AccumWs"
        Me.colAccumWatts.MinimumWidth = 10
        Me.colAccumWatts.Name = "colAccumWatts"
        Me.colAccumWatts.ReadOnly = True
        Me.colAccumWatts.Width = 164
        '
        'colAccumPolar
        '
        Me.colAccumPolar.HeaderText = "AccumPolarWs"
        Me.colAccumPolar.MinimumWidth = 10
        Me.colAccumPolar.Name = "colAccumPolar"
        Me.colAccumPolar.ReadOnly = True
        Me.colAccumPolar.Width = 220
        '
        'colAccumSeconds
        '
        Me.colAccumSeconds.HeaderText = "AccumSecs"
        Me.colAccumSeconds.MinimumWidth = 10
        Me.colAccumSeconds.Name = "colAccumSeconds"
        Me.colAccumSeconds.ReadOnly = True
        Me.colAccumSeconds.Width = 183
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(12.0!, 25.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1362, 721)
        Me.Controls.Add(Me.btnNewVersion)
        Me.Controls.Add(Me.lblDebugOn)
        Me.Controls.Add(Me.btnResetQueueMax)
        Me.Controls.Add(Me.grdEcmData)
        Me.Controls.Add(Me.pnlCounters)
        Me.Controls.Add(Me.lstLog)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(6)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "zenleVik"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.pnlCounters.ResumeLayout(False)
        Me.pnlCounters.PerformLayout()
        CType(Me.grdEcmData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RestoreToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents lstLog As System.Windows.Forms.ListBox
    Friend WithEvents pnlCounters As System.Windows.Forms.Panel
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtWrittenDb As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtDroppedPackets As System.Windows.Forms.TextBox
    Friend WithEvents txtTotalPackets As System.Windows.Forms.TextBox
    Friend WithEvents grdEcmData As System.Windows.Forms.DataGridView
    Friend WithEvents tmrStartup As System.Windows.Forms.Timer
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtQueueMax As System.Windows.Forms.TextBox
    Friend WithEvents txtQueueNow As System.Windows.Forms.TextBox
    Friend WithEvents Qtimer As System.Windows.Forms.Timer
    Friend WithEvents btnResetQueueMax As System.Windows.Forms.Button
    Friend WithEvents lblDebugOn As System.Windows.Forms.Label
    Friend WithEvents btnNewVersion As System.Windows.Forms.Button
    Friend WithEvents colChannel As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colWatts As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPolar As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSeconds As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAccumWatts As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAccumPolar As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAccumSeconds As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
