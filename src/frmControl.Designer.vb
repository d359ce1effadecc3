<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmControl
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmControl))
        Me.pnlControls = New System.Windows.Forms.Panel()
        Me.gpbSettings = New System.Windows.Forms.GroupBox()
        Me.btnEditViewConfig = New System.Windows.Forms.Button()
        Me.btnEditBufferConfig = New System.Windows.Forms.Button()
        Me.btnEditSettings = New System.Windows.Forms.Button()
        Me.gpbHelp = New System.Windows.Forms.GroupBox()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.btnAbout = New System.Windows.Forms.Button()
        Me.gpbData = New System.Windows.Forms.GroupBox()
        Me.btnEditOnline = New System.Windows.Forms.Button()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.btnLoad = New System.Windows.Forms.Button()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.gpbConnection = New System.Windows.Forms.GroupBox()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.btnStop = New System.Windows.Forms.Button()
        Me.btnRunPause = New System.Windows.Forms.Button()
        Me.btnConnect = New System.Windows.Forms.Button()
        Me.imgListPauseResume = New System.Windows.Forms.ImageList(Me.components)
        Me.imgListStartStop = New System.Windows.Forms.ImageList(Me.components)
        Me.imgListConnectDisconnect = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlBelow = New System.Windows.Forms.Panel()
        Me.gpbContainers = New System.Windows.Forms.GroupBox()
        Me.pnlContainers = New System.Windows.Forms.Panel()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.tssApplicationLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tssApplication = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tssConnectionLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tssConnection = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ReadTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ttpControls = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlControls.SuspendLayout
        Me.gpbSettings.SuspendLayout
        Me.gpbHelp.SuspendLayout
        Me.gpbData.SuspendLayout
        Me.gpbConnection.SuspendLayout
        Me.pnlBelow.SuspendLayout
        Me.gpbContainers.SuspendLayout
        Me.StatusStrip.SuspendLayout
        Me.SuspendLayout
        '
        'pnlControls
        '
        Me.pnlControls.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.pnlControls.Controls.Add(Me.gpbSettings)
        Me.pnlControls.Controls.Add(Me.gpbHelp)
        Me.pnlControls.Controls.Add(Me.gpbData)
        Me.pnlControls.Controls.Add(Me.gpbConnection)
        Me.pnlControls.Location = New System.Drawing.Point(4, 3)
        Me.pnlControls.Name = "pnlControls"
        Me.pnlControls.Size = New System.Drawing.Size(1004, 63)
        Me.pnlControls.TabIndex = 1
        '
        'gpbSettings
        '
        Me.gpbSettings.Controls.Add(Me.btnEditViewConfig)
        Me.gpbSettings.Controls.Add(Me.btnEditBufferConfig)
        Me.gpbSettings.Controls.Add(Me.btnEditSettings)
        Me.gpbSettings.Location = New System.Drawing.Point(588, 9)
        Me.gpbSettings.Name = "gpbSettings"
        Me.gpbSettings.Size = New System.Drawing.Size(246, 51)
        Me.gpbSettings.TabIndex = 10
        Me.gpbSettings.TabStop = false
        Me.gpbSettings.Text = "Configuration"
        '
        'btnEditViewConfig
        '
        Me.btnEditViewConfig.Location = New System.Drawing.Point(86, 19)
        Me.btnEditViewConfig.Name = "btnEditViewConfig"
        Me.btnEditViewConfig.Size = New System.Drawing.Size(74, 26)
        Me.btnEditViewConfig.TabIndex = 10
        Me.btnEditViewConfig.Text = "Edit View"
        Me.ttpControls.SetToolTip(Me.btnEditViewConfig, "Edit XYGraph view settings (min and max values of scales)")
        Me.btnEditViewConfig.UseVisualStyleBackColor = true
        '
        'btnEditBufferConfig
        '
        Me.btnEditBufferConfig.Location = New System.Drawing.Point(166, 19)
        Me.btnEditBufferConfig.Name = "btnEditBufferConfig"
        Me.btnEditBufferConfig.Size = New System.Drawing.Size(74, 26)
        Me.btnEditBufferConfig.TabIndex = 8
        Me.btnEditBufferConfig.Text = "Edit Buffer"
        Me.ttpControls.SetToolTip(Me.btnEditBufferConfig, "Edit buffer configuation to define which values to record on the PCD")
        Me.btnEditBufferConfig.UseVisualStyleBackColor = true
        '
        'btnEditSettings
        '
        Me.btnEditSettings.Location = New System.Drawing.Point(6, 19)
        Me.btnEditSettings.Name = "btnEditSettings"
        Me.btnEditSettings.Size = New System.Drawing.Size(74, 26)
        Me.btnEditSettings.TabIndex = 9
        Me.btnEditSettings.Text = "Edit Settings"
        Me.ttpControls.SetToolTip(Me.btnEditSettings, "Edit application settings and register software")
        Me.btnEditSettings.UseVisualStyleBackColor = true
        '
        'gpbHelp
        '
        Me.gpbHelp.Controls.Add(Me.btnHelp)
        Me.gpbHelp.Controls.Add(Me.btnAbout)
        Me.gpbHelp.Location = New System.Drawing.Point(840, 9)
        Me.gpbHelp.Name = "gpbHelp"
        Me.gpbHelp.Size = New System.Drawing.Size(152, 51)
        Me.gpbHelp.TabIndex = 11
        Me.gpbHelp.TabStop = false
        Me.gpbHelp.Text = "Help"
        '
        'btnHelp
        '
        Me.btnHelp.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnHelp.Location = New System.Drawing.Point(6, 19)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(65, 26)
        Me.btnHelp.TabIndex = 10
        Me.btnHelp.Text = "Help"
        Me.ttpControls.SetToolTip(Me.btnHelp, "Show the online help")
        Me.btnHelp.UseVisualStyleBackColor = true
        '
        'btnAbout
        '
        Me.btnAbout.Location = New System.Drawing.Point(77, 19)
        Me.btnAbout.Name = "btnAbout"
        Me.btnAbout.Size = New System.Drawing.Size(65, 26)
        Me.btnAbout.TabIndex = 9
        Me.btnAbout.Text = "About"
        Me.ttpControls.SetToolTip(Me.btnAbout, "Version information of the software")
        Me.btnAbout.UseVisualStyleBackColor = true
        '
        'gpbData
        '
        Me.gpbData.Controls.Add(Me.btnEditOnline)
        Me.gpbData.Controls.Add(Me.btnClear)
        Me.gpbData.Controls.Add(Me.btnLoad)
        Me.gpbData.Controls.Add(Me.btnExport)
        Me.gpbData.Location = New System.Drawing.Point(271, 9)
        Me.gpbData.Name = "gpbData"
        Me.gpbData.Size = New System.Drawing.Size(311, 51)
        Me.gpbData.TabIndex = 9
        Me.gpbData.TabStop = false
        Me.gpbData.Text = "Data"
        '
        'btnEditOnline
        '
        Me.btnEditOnline.Enabled = false
        Me.btnEditOnline.Location = New System.Drawing.Point(234, 19)
        Me.btnEditOnline.Name = "btnEditOnline"
        Me.btnEditOnline.Size = New System.Drawing.Size(70, 26)
        Me.btnEditOnline.TabIndex = 9
        Me.btnEditOnline.Text = "Edit Online"
        Me.ttpControls.SetToolTip(Me.btnEditOnline, "Edit a PCD Register value")
        Me.btnEditOnline.UseVisualStyleBackColor = true
        '
        'btnClear
        '
        Me.btnClear.Enabled = false
        Me.btnClear.Location = New System.Drawing.Point(6, 19)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(70, 26)
        Me.btnClear.TabIndex = 4
        Me.btnClear.Text = "Clear"
        Me.ttpControls.SetToolTip(Me.btnClear, "Clear the present buffers")
        Me.btnClear.UseVisualStyleBackColor = true
        '
        'btnLoad
        '
        Me.btnLoad.Location = New System.Drawing.Point(82, 19)
        Me.btnLoad.Name = "btnLoad"
        Me.btnLoad.Size = New System.Drawing.Size(70, 26)
        Me.btnLoad.TabIndex = 8
        Me.btnLoad.Text = "Import..."
        Me.ttpControls.SetToolTip(Me.btnLoad, "Import previously exported data from Excel file")
        Me.btnLoad.UseVisualStyleBackColor = true
        Me.btnLoad.Visible = false
        '
        'btnExport
        '
        Me.btnExport.Location = New System.Drawing.Point(158, 19)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(70, 26)
        Me.btnExport.TabIndex = 1
        Me.btnExport.Text = "Export..."
        Me.ttpControls.SetToolTip(Me.btnExport, "Export the read data to Excel file")
        Me.btnExport.UseVisualStyleBackColor = true
        '
        'gpbConnection
        '
        Me.gpbConnection.Controls.Add(Me.btnStart)
        Me.gpbConnection.Controls.Add(Me.btnStop)
        Me.gpbConnection.Controls.Add(Me.btnRunPause)
        Me.gpbConnection.Controls.Add(Me.btnConnect)
        Me.gpbConnection.Location = New System.Drawing.Point(0, 9)
        Me.gpbConnection.Name = "gpbConnection"
        Me.gpbConnection.Size = New System.Drawing.Size(265, 51)
        Me.gpbConnection.TabIndex = 0
        Me.gpbConnection.TabStop = false
        Me.gpbConnection.Text = "Connection"
        '
        'btnStart
        '
        Me.btnStart.Enabled = false
        Me.btnStart.Location = New System.Drawing.Point(87, 19)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(53, 26)
        Me.btnStart.TabIndex = 4
        Me.btnStart.Text = "Start"
        Me.btnStart.UseVisualStyleBackColor = true
        '
        'btnStop
        '
        Me.btnStop.Enabled = false
        Me.btnStop.ImageIndex = 0
        Me.btnStop.Location = New System.Drawing.Point(205, 19)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(53, 26)
        Me.btnStop.TabIndex = 3
        Me.btnStop.Text = "Stop"
        Me.btnStop.UseVisualStyleBackColor = true
        '
        'btnRunPause
        '
        Me.btnRunPause.Enabled = false
        Me.btnRunPause.ImageIndex = 0
        Me.btnRunPause.Location = New System.Drawing.Point(146, 19)
        Me.btnRunPause.Name = "btnRunPause"
        Me.btnRunPause.Size = New System.Drawing.Size(53, 26)
        Me.btnRunPause.TabIndex = 1
        Me.btnRunPause.Text = "Run"
        Me.btnRunPause.UseVisualStyleBackColor = true
        '
        'btnConnect
        '
        Me.btnConnect.Location = New System.Drawing.Point(7, 19)
        Me.btnConnect.Name = "btnConnect"
        Me.btnConnect.Size = New System.Drawing.Size(74, 26)
        Me.btnConnect.TabIndex = 0
        Me.btnConnect.Text = "Connect"
        Me.btnConnect.UseVisualStyleBackColor = true
        '
        'imgListPauseResume
        '
        Me.imgListPauseResume.ImageStream = CType(resources.GetObject("imgListPauseResume.ImageStream"),System.Windows.Forms.ImageListStreamer)
        Me.imgListPauseResume.TransparentColor = System.Drawing.Color.Transparent
        Me.imgListPauseResume.Images.SetKeyName(0, "pause.ico")
        Me.imgListPauseResume.Images.SetKeyName(1, "resume.ico")
        '
        'imgListStartStop
        '
        Me.imgListStartStop.ImageStream = CType(resources.GetObject("imgListStartStop.ImageStream"),System.Windows.Forms.ImageListStreamer)
        Me.imgListStartStop.TransparentColor = System.Drawing.Color.Transparent
        Me.imgListStartStop.Images.SetKeyName(0, "start.ico")
        Me.imgListStartStop.Images.SetKeyName(1, "stop.ico")
        '
        'imgListConnectDisconnect
        '
        Me.imgListConnectDisconnect.ImageStream = CType(resources.GetObject("imgListConnectDisconnect.ImageStream"),System.Windows.Forms.ImageListStreamer)
        Me.imgListConnectDisconnect.TransparentColor = System.Drawing.Color.Transparent
        Me.imgListConnectDisconnect.Images.SetKeyName(0, "Connect.ico")
        Me.imgListConnectDisconnect.Images.SetKeyName(1, "disconnect.ico")
        '
        'pnlBelow
        '
        Me.pnlBelow.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.pnlBelow.Controls.Add(Me.gpbContainers)
        Me.pnlBelow.Location = New System.Drawing.Point(4, 72)
        Me.pnlBelow.Name = "pnlBelow"
        Me.pnlBelow.Size = New System.Drawing.Size(1004, 651)
        Me.pnlBelow.TabIndex = 2
        '
        'gpbContainers
        '
        Me.gpbContainers.Controls.Add(Me.pnlContainers)
        Me.gpbContainers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gpbContainers.Location = New System.Drawing.Point(0, 0)
        Me.gpbContainers.Name = "gpbContainers"
        Me.gpbContainers.Size = New System.Drawing.Size(1004, 651)
        Me.gpbContainers.TabIndex = 1
        Me.gpbContainers.TabStop = false
        '
        'pnlContainers
        '
        Me.pnlContainers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlContainers.Location = New System.Drawing.Point(3, 16)
        Me.pnlContainers.Name = "pnlContainers"
        Me.pnlContainers.Size = New System.Drawing.Size(998, 632)
        Me.pnlContainers.TabIndex = 0
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tssApplicationLabel, Me.tssApplication, Me.tssConnectionLabel, Me.tssConnection})
        Me.StatusStrip.Location = New System.Drawing.Point(0, 724)
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.Size = New System.Drawing.Size(1008, 24)
        Me.StatusStrip.TabIndex = 4
        Me.StatusStrip.Text = "StatusStrip"
        '
        'tssApplicationLabel
        '
        Me.tssApplicationLabel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tssApplicationLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.tssApplicationLabel.Name = "tssApplicationLabel"
        Me.tssApplicationLabel.Size = New System.Drawing.Size(74, 19)
        Me.tssApplicationLabel.Text = "Application: "
        Me.tssApplicationLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tssApplication
        '
        Me.tssApplication.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom),System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.tssApplication.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.tssApplication.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tssApplication.Name = "tssApplication"
        Me.tssApplication.Size = New System.Drawing.Size(422, 19)
        Me.tssApplication.Spring = true
        Me.tssApplication.Text = "App status..."
        Me.tssApplication.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tssApplication.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        '
        'tssConnectionLabel
        '
        Me.tssConnectionLabel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tssConnectionLabel.Name = "tssConnectionLabel"
        Me.tssConnectionLabel.Size = New System.Drawing.Size(75, 19)
        Me.tssConnectionLabel.Text = "Connection: "
        Me.tssConnectionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tssConnection
        '
        Me.tssConnection.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom),System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.tssConnection.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.tssConnection.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tssConnection.Name = "tssConnection"
        Me.tssConnection.Size = New System.Drawing.Size(422, 19)
        Me.tssConnection.Spring = true
        Me.tssConnection.Text = "Connection status..."
        Me.tssConnection.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ReadTimer
        '
        '
        'ttpControls
        '
        Me.ttpControls.UseFading = false
        '
        'frmControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1008, 748)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.pnlBelow)
        Me.Controls.Add(Me.pnlControls)
        Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(1024, 320)
        Me.Name = "frmControl"
        Me.Text = "NG-Trace2 / TSData V2.0"
        Me.pnlControls.ResumeLayout(false)
        Me.gpbSettings.ResumeLayout(false)
        Me.gpbHelp.ResumeLayout(false)
        Me.gpbData.ResumeLayout(false)
        Me.gpbConnection.ResumeLayout(false)
        Me.pnlBelow.ResumeLayout(false)
        Me.gpbContainers.ResumeLayout(false)
        Me.StatusStrip.ResumeLayout(false)
        Me.StatusStrip.PerformLayout
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents pnlControls As System.Windows.Forms.Panel
    Friend WithEvents gpbConnection As System.Windows.Forms.GroupBox
    Friend WithEvents pnlBelow As System.Windows.Forms.Panel
    Friend WithEvents gpbContainers As System.Windows.Forms.GroupBox
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents btnStop As System.Windows.Forms.Button
    Friend WithEvents btnRunPause As System.Windows.Forms.Button
    Friend WithEvents btnConnect As System.Windows.Forms.Button
    Friend WithEvents btnLoad As System.Windows.Forms.Button
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents tssApplicationLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tssApplication As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tssConnectionLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tssConnection As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ReadTimer As System.Windows.Forms.Timer
    Friend WithEvents pnlContainers As System.Windows.Forms.Panel
    Friend WithEvents gpbData As System.Windows.Forms.GroupBox
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents gpbSettings As System.Windows.Forms.GroupBox
    Friend WithEvents btnEditBufferConfig As System.Windows.Forms.Button
    Friend WithEvents btnEditSettings As System.Windows.Forms.Button
    Friend WithEvents btnEditOnline As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnEditViewConfig As System.Windows.Forms.Button
    Friend WithEvents gpbHelp As System.Windows.Forms.GroupBox
    Friend WithEvents btnAbout As System.Windows.Forms.Button
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents imgListStartStop As System.Windows.Forms.ImageList
    Friend WithEvents imgListPauseResume As System.Windows.Forms.ImageList
    Friend WithEvents imgListConnectDisconnect As System.Windows.Forms.ImageList
    Friend WithEvents ttpControls As System.Windows.Forms.ToolTip
End Class
