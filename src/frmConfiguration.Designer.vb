<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfiguration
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfiguration))
        Me.gpbCommunication = New System.Windows.Forms.GroupBox()
        Me.ckbAutoStation = New System.Windows.Forms.CheckBox()
        Me.txbIPAddress = New System.Windows.Forms.TextBox()
        Me.txbSBusAddress = New System.Windows.Forms.TextBox()
        Me.lblIPAddress = New System.Windows.Forms.Label()
        Me.ckbAutoConnect = New System.Windows.Forms.CheckBox()
        Me.rbtUsb = New System.Windows.Forms.RadioButton()
        Me.rbtSocket = New System.Windows.Forms.RadioButton()
        Me.lblSBusAddress = New System.Windows.Forms.Label()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.gpbGeneral = New System.Windows.Forms.GroupBox()
        Me.ckbExportRaw = New System.Windows.Forms.CheckBox()
        Me.ckbQuickExport = New System.Windows.Forms.CheckBox()
        Me.ckbIndexExportFile = New System.Windows.Forms.CheckBox()
        Me.btnBrowseExport = New System.Windows.Forms.Button()
        Me.txbExportFile = New System.Windows.Forms.TextBox()
        Me.lblExportFile = New System.Windows.Forms.Label()
        Me.txbCurrentConfig = New System.Windows.Forms.TextBox()
        Me.lblCurrent = New System.Windows.Forms.Label()
        Me.btnBrowseConfig = New System.Windows.Forms.Button()
        Me.txbConfigFile = New System.Windows.Forms.TextBox()
        Me.lblConfigurationFile = New System.Windows.Forms.Label()
        Me.FolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.SaveExportFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.OpenConfigFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.gpbLicense = New System.Windows.Forms.GroupBox()
        Me.txbLicenseLeve = New System.Windows.Forms.TextBox()
        Me.lblLevel = New System.Windows.Forms.Label()
        Me.btnRegister = New System.Windows.Forms.Button()
        Me.txbPG5User = New System.Windows.Forms.TextBox()
        Me.lblPG5User = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbPG5Version = New System.Windows.Forms.ComboBox()
        Me.gpbCommunication.SuspendLayout()
        Me.gpbGeneral.SuspendLayout()
        Me.gpbLicense.SuspendLayout()
        Me.SuspendLayout()
        '
        'gpbCommunication
        '
        Me.gpbCommunication.Controls.Add(Me.cmbPG5Version)
        Me.gpbCommunication.Controls.Add(Me.Label1)
        Me.gpbCommunication.Controls.Add(Me.ckbAutoStation)
        Me.gpbCommunication.Controls.Add(Me.txbIPAddress)
        Me.gpbCommunication.Controls.Add(Me.txbSBusAddress)
        Me.gpbCommunication.Controls.Add(Me.lblIPAddress)
        Me.gpbCommunication.Controls.Add(Me.ckbAutoConnect)
        Me.gpbCommunication.Controls.Add(Me.rbtUsb)
        Me.gpbCommunication.Controls.Add(Me.rbtSocket)
        Me.gpbCommunication.Controls.Add(Me.lblSBusAddress)
        Me.gpbCommunication.Location = New System.Drawing.Point(12, 156)
        Me.gpbCommunication.Name = "gpbCommunication"
        Me.gpbCommunication.Size = New System.Drawing.Size(477, 121)
        Me.gpbCommunication.TabIndex = 9
        Me.gpbCommunication.TabStop = False
        Me.gpbCommunication.Text = "Communication (only for StandAlone mode)"
        '
        'ckbAutoStation
        '
        Me.ckbAutoStation.AutoSize = True
        Me.ckbAutoStation.Location = New System.Drawing.Point(111, 48)
        Me.ckbAutoStation.Name = "ckbAutoStation"
        Me.ckbAutoStation.Size = New System.Drawing.Size(48, 17)
        Me.ckbAutoStation.TabIndex = 10
        Me.ckbAutoStation.Text = "Auto"
        Me.ckbAutoStation.UseVisualStyleBackColor = True
        '
        'txbIPAddress
        '
        Me.txbIPAddress.Location = New System.Drawing.Point(172, 91)
        Me.txbIPAddress.Name = "txbIPAddress"
        Me.txbIPAddress.Size = New System.Drawing.Size(100, 20)
        Me.txbIPAddress.TabIndex = 15
        '
        'txbSBusAddress
        '
        Me.txbSBusAddress.Location = New System.Drawing.Point(172, 46)
        Me.txbSBusAddress.Name = "txbSBusAddress"
        Me.txbSBusAddress.Size = New System.Drawing.Size(47, 20)
        Me.txbSBusAddress.TabIndex = 11
        '
        'lblIPAddress
        '
        Me.lblIPAddress.AutoSize = True
        Me.lblIPAddress.Location = New System.Drawing.Point(109, 94)
        Me.lblIPAddress.Name = "lblIPAddress"
        Me.lblIPAddress.Size = New System.Drawing.Size(57, 13)
        Me.lblIPAddress.TabIndex = 11
        Me.lblIPAddress.Text = "IP address"
        '
        'ckbAutoConnect
        '
        Me.ckbAutoConnect.AutoSize = True
        Me.ckbAutoConnect.Location = New System.Drawing.Point(343, 48)
        Me.ckbAutoConnect.Name = "ckbAutoConnect"
        Me.ckbAutoConnect.Size = New System.Drawing.Size(116, 17)
        Me.ckbAutoConnect.TabIndex = 12
        Me.ckbAutoConnect.Text = "Connect on startup"
        Me.ckbAutoConnect.UseVisualStyleBackColor = True
        '
        'rbtUsb
        '
        Me.rbtUsb.AutoSize = True
        Me.rbtUsb.Location = New System.Drawing.Point(9, 69)
        Me.rbtUsb.Name = "rbtUsb"
        Me.rbtUsb.Size = New System.Drawing.Size(47, 17)
        Me.rbtUsb.TabIndex = 13
        Me.rbtUsb.TabStop = True
        Me.rbtUsb.Text = "USB"
        Me.rbtUsb.UseVisualStyleBackColor = True
        '
        'rbtSocket
        '
        Me.rbtSocket.AutoSize = True
        Me.rbtSocket.Location = New System.Drawing.Point(9, 92)
        Me.rbtSocket.Name = "rbtSocket"
        Me.rbtSocket.Size = New System.Drawing.Size(59, 17)
        Me.rbtSocket.TabIndex = 14
        Me.rbtSocket.TabStop = True
        Me.rbtSocket.Text = "Socket"
        Me.rbtSocket.UseVisualStyleBackColor = True
        '
        'lblSBusAddress
        '
        Me.lblSBusAddress.AutoSize = True
        Me.lblSBusAddress.Location = New System.Drawing.Point(6, 49)
        Me.lblSBusAddress.Name = "lblSBusAddress"
        Me.lblSBusAddress.Size = New System.Drawing.Size(75, 13)
        Me.lblSBusAddress.TabIndex = 2
        Me.lblSBusAddress.Text = "S-Bus address"
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(391, 336)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(98, 23)
        Me.btnSave.TabIndex = 31
        Me.btnSave.Text = "Save && Close"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(12, 336)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(101, 23)
        Me.btnCancel.TabIndex = 30
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'gpbGeneral
        '
        Me.gpbGeneral.Controls.Add(Me.ckbExportRaw)
        Me.gpbGeneral.Controls.Add(Me.ckbQuickExport)
        Me.gpbGeneral.Controls.Add(Me.ckbIndexExportFile)
        Me.gpbGeneral.Controls.Add(Me.btnBrowseExport)
        Me.gpbGeneral.Controls.Add(Me.txbExportFile)
        Me.gpbGeneral.Controls.Add(Me.lblExportFile)
        Me.gpbGeneral.Controls.Add(Me.txbCurrentConfig)
        Me.gpbGeneral.Controls.Add(Me.lblCurrent)
        Me.gpbGeneral.Controls.Add(Me.btnBrowseConfig)
        Me.gpbGeneral.Controls.Add(Me.txbConfigFile)
        Me.gpbGeneral.Controls.Add(Me.lblConfigurationFile)
        Me.gpbGeneral.Location = New System.Drawing.Point(12, 12)
        Me.gpbGeneral.Name = "gpbGeneral"
        Me.gpbGeneral.Size = New System.Drawing.Size(477, 138)
        Me.gpbGeneral.TabIndex = 0
        Me.gpbGeneral.TabStop = False
        Me.gpbGeneral.Text = "General"
        '
        'ckbExportRaw
        '
        Me.ckbExportRaw.AutoSize = True
        Me.ckbExportRaw.Location = New System.Drawing.Point(113, 115)
        Me.ckbExportRaw.Name = "ckbExportRaw"
        Me.ckbExportRaw.Size = New System.Drawing.Size(165, 17)
        Me.ckbExportRaw.TabIndex = 22
        Me.ckbExportRaw.Text = "Export raw data (PCD values)"
        Me.ckbExportRaw.UseVisualStyleBackColor = True
        '
        'ckbQuickExport
        '
        Me.ckbQuickExport.AutoSize = True
        Me.ckbQuickExport.Location = New System.Drawing.Point(271, 97)
        Me.ckbQuickExport.Name = "ckbQuickExport"
        Me.ckbQuickExport.Size = New System.Drawing.Size(175, 17)
        Me.ckbQuickExport.TabIndex = 21
        Me.ckbQuickExport.Text = "Quick export (always all buffers)"
        Me.ckbQuickExport.UseVisualStyleBackColor = True
        '
        'ckbIndexExportFile
        '
        Me.ckbIndexExportFile.AutoSize = True
        Me.ckbIndexExportFile.Location = New System.Drawing.Point(113, 97)
        Me.ckbIndexExportFile.Name = "ckbIndexExportFile"
        Me.ckbIndexExportFile.Size = New System.Drawing.Size(100, 17)
        Me.ckbIndexExportFile.TabIndex = 6
        Me.ckbIndexExportFile.Text = "Index export file"
        Me.ckbIndexExportFile.UseVisualStyleBackColor = True
        '
        'btnBrowseExport
        '
        Me.btnBrowseExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBrowseExport.Location = New System.Drawing.Point(396, 69)
        Me.btnBrowseExport.Name = "btnBrowseExport"
        Me.btnBrowseExport.Size = New System.Drawing.Size(75, 23)
        Me.btnBrowseExport.TabIndex = 5
        Me.btnBrowseExport.Text = "Browse"
        Me.btnBrowseExport.UseVisualStyleBackColor = True
        '
        'txbExportFile
        '
        Me.txbExportFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txbExportFile.Location = New System.Drawing.Point(112, 71)
        Me.txbExportFile.Name = "txbExportFile"
        Me.txbExportFile.Size = New System.Drawing.Size(280, 20)
        Me.txbExportFile.TabIndex = 4
        '
        'lblExportFile
        '
        Me.lblExportFile.AutoSize = True
        Me.lblExportFile.Location = New System.Drawing.Point(6, 74)
        Me.lblExportFile.Name = "lblExportFile"
        Me.lblExportFile.Size = New System.Drawing.Size(53, 13)
        Me.lblExportFile.TabIndex = 20
        Me.lblExportFile.Text = "Export file"
        '
        'txbCurrentConfig
        '
        Me.txbCurrentConfig.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txbCurrentConfig.Location = New System.Drawing.Point(112, 19)
        Me.txbCurrentConfig.Name = "txbCurrentConfig"
        Me.txbCurrentConfig.ReadOnly = True
        Me.txbCurrentConfig.Size = New System.Drawing.Size(280, 20)
        Me.txbCurrentConfig.TabIndex = 1
        '
        'lblCurrent
        '
        Me.lblCurrent.AutoSize = True
        Me.lblCurrent.Location = New System.Drawing.Point(6, 22)
        Me.lblCurrent.Name = "lblCurrent"
        Me.lblCurrent.Size = New System.Drawing.Size(70, 13)
        Me.lblCurrent.TabIndex = 17
        Me.lblCurrent.Text = "Current mode"
        '
        'btnBrowseConfig
        '
        Me.btnBrowseConfig.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBrowseConfig.Location = New System.Drawing.Point(396, 43)
        Me.btnBrowseConfig.Name = "btnBrowseConfig"
        Me.btnBrowseConfig.Size = New System.Drawing.Size(75, 23)
        Me.btnBrowseConfig.TabIndex = 3
        Me.btnBrowseConfig.Text = "Browse"
        Me.btnBrowseConfig.UseVisualStyleBackColor = True
        '
        'txbConfigFile
        '
        Me.txbConfigFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txbConfigFile.Location = New System.Drawing.Point(112, 45)
        Me.txbConfigFile.Name = "txbConfigFile"
        Me.txbConfigFile.Size = New System.Drawing.Size(280, 20)
        Me.txbConfigFile.TabIndex = 2
        '
        'lblConfigurationFile
        '
        Me.lblConfigurationFile.AutoSize = True
        Me.lblConfigurationFile.Location = New System.Drawing.Point(6, 48)
        Me.lblConfigurationFile.Name = "lblConfigurationFile"
        Me.lblConfigurationFile.Size = New System.Drawing.Size(53, 13)
        Me.lblConfigurationFile.TabIndex = 11
        Me.lblConfigurationFile.Text = "Config file"
        '
        'SaveExportFileDialog
        '
        Me.SaveExportFileDialog.Filter = "Excel file|*.xlsx"
        '
        'OpenConfigFileDialog
        '
        Me.OpenConfigFileDialog.FileName = "UserBuffer"
        Me.OpenConfigFileDialog.Filter = "NG-Trace config|*.ngtr"
        '
        'gpbLicense
        '
        Me.gpbLicense.Controls.Add(Me.txbLicenseLeve)
        Me.gpbLicense.Controls.Add(Me.lblLevel)
        Me.gpbLicense.Controls.Add(Me.btnRegister)
        Me.gpbLicense.Controls.Add(Me.txbPG5User)
        Me.gpbLicense.Controls.Add(Me.lblPG5User)
        Me.gpbLicense.Location = New System.Drawing.Point(12, 283)
        Me.gpbLicense.Name = "gpbLicense"
        Me.gpbLicense.Size = New System.Drawing.Size(477, 47)
        Me.gpbLicense.TabIndex = 22
        Me.gpbLicense.TabStop = False
        Me.gpbLicense.Text = "License"
        '
        'txbLicenseLeve
        '
        Me.txbLicenseLeve.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txbLicenseLeve.Location = New System.Drawing.Point(337, 19)
        Me.txbLicenseLeve.Name = "txbLicenseLeve"
        Me.txbLicenseLeve.ReadOnly = True
        Me.txbLicenseLeve.Size = New System.Drawing.Size(53, 20)
        Me.txbLicenseLeve.TabIndex = 21
        '
        'lblLevel
        '
        Me.lblLevel.AutoSize = True
        Me.lblLevel.Location = New System.Drawing.Point(298, 22)
        Me.lblLevel.Name = "lblLevel"
        Me.lblLevel.Size = New System.Drawing.Size(33, 13)
        Me.lblLevel.TabIndex = 23
        Me.lblLevel.Text = "Level"
        '
        'btnRegister
        '
        Me.btnRegister.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRegister.Location = New System.Drawing.Point(396, 17)
        Me.btnRegister.Name = "btnRegister"
        Me.btnRegister.Size = New System.Drawing.Size(75, 23)
        Me.btnRegister.TabIndex = 22
        Me.btnRegister.Text = "Register"
        Me.btnRegister.UseVisualStyleBackColor = True
        '
        'txbPG5User
        '
        Me.txbPG5User.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txbPG5User.Location = New System.Drawing.Point(113, 19)
        Me.txbPG5User.Name = "txbPG5User"
        Me.txbPG5User.ReadOnly = True
        Me.txbPG5User.Size = New System.Drawing.Size(160, 20)
        Me.txbPG5User.TabIndex = 20
        '
        'lblPG5User
        '
        Me.lblPG5User.AutoSize = True
        Me.lblPG5User.Location = New System.Drawing.Point(7, 22)
        Me.lblPG5User.Name = "lblPG5User"
        Me.lblPG5User.Size = New System.Drawing.Size(51, 13)
        Me.lblPG5User.TabIndex = 22
        Me.lblPG5User.Text = "PG5 user"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(97, 13)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "PG5 version to use"
        '
        'cmbPG5Version
        '
        Me.cmbPG5Version.FormattingEnabled = True
        Me.cmbPG5Version.Location = New System.Drawing.Point(111, 19)
        Me.cmbPG5Version.Name = "cmbPG5Version"
        Me.cmbPG5Version.Size = New System.Drawing.Size(121, 21)
        Me.cmbPG5Version.TabIndex = 17
        '
        'frmConfiguration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(501, 368)
        Me.Controls.Add(Me.gpbLicense)
        Me.Controls.Add(Me.gpbGeneral)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.gpbCommunication)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmConfiguration"
        Me.Text = "Application configuration"
        Me.gpbCommunication.ResumeLayout(False)
        Me.gpbCommunication.PerformLayout()
        Me.gpbGeneral.ResumeLayout(False)
        Me.gpbGeneral.PerformLayout()
        Me.gpbLicense.ResumeLayout(False)
        Me.gpbLicense.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gpbCommunication As System.Windows.Forms.GroupBox
    Friend WithEvents txbIPAddress As System.Windows.Forms.TextBox
    Friend WithEvents txbSBusAddress As System.Windows.Forms.TextBox
    Friend WithEvents lblIPAddress As System.Windows.Forms.Label
    Friend WithEvents rbtUsb As System.Windows.Forms.RadioButton
    Friend WithEvents rbtSocket As System.Windows.Forms.RadioButton
    Friend WithEvents lblSBusAddress As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents gpbGeneral As System.Windows.Forms.GroupBox
    Friend WithEvents btnBrowseConfig As System.Windows.Forms.Button
    Friend WithEvents txbConfigFile As System.Windows.Forms.TextBox
    Friend WithEvents lblConfigurationFile As System.Windows.Forms.Label
    Friend WithEvents lblCurrent As System.Windows.Forms.Label
    Friend WithEvents btnBrowseExport As System.Windows.Forms.Button
    Friend WithEvents txbExportFile As System.Windows.Forms.TextBox
    Friend WithEvents lblExportFile As System.Windows.Forms.Label
    Friend WithEvents ckbAutoConnect As System.Windows.Forms.CheckBox
    Friend WithEvents ckbIndexExportFile As System.Windows.Forms.CheckBox
    Friend WithEvents ckbAutoStation As System.Windows.Forms.CheckBox
    Friend WithEvents FolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents SaveExportFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents txbCurrentConfig As System.Windows.Forms.TextBox
    Friend WithEvents OpenConfigFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents gpbLicense As System.Windows.Forms.GroupBox
    Friend WithEvents txbLicenseLeve As System.Windows.Forms.TextBox
    Friend WithEvents lblLevel As System.Windows.Forms.Label
    Friend WithEvents btnRegister As System.Windows.Forms.Button
    Friend WithEvents txbPG5User As System.Windows.Forms.TextBox
    Friend WithEvents lblPG5User As System.Windows.Forms.Label
    Friend WithEvents ckbQuickExport As System.Windows.Forms.CheckBox
    Friend WithEvents ckbExportRaw As System.Windows.Forms.CheckBox
    Friend WithEvents cmbPG5Version As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
