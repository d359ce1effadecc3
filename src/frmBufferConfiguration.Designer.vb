<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBufferConfiguration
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
        Me.gpbBuffer = New System.Windows.Forms.GroupBox()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.txbTitle = New System.Windows.Forms.TextBox()
        Me.lblHeaderKey = New System.Windows.Forms.Label()
        Me.txbHeaderKey = New System.Windows.Forms.TextBox()
        Me.lblStartReg = New System.Windows.Forms.Label()
        Me.txbStartReg = New System.Windows.Forms.TextBox()
        Me.lblRecordInterval = New System.Windows.Forms.Label()
        Me.txbRecordInterval = New System.Windows.Forms.TextBox()
        Me.lblRecordChange = New System.Windows.Forms.Label()
        Me.txbRecordChange = New System.Windows.Forms.TextBox()
        Me.lblRecordMemory = New System.Windows.Forms.Label()
        Me.cmbRecordMemory = New System.Windows.Forms.ComboBox()
        Me.lblRecordLength = New System.Windows.Forms.Label()
        Me.txbRecordLength = New System.Windows.Forms.TextBox()
        Me.lblRecordNumber = New System.Windows.Forms.Label()
        Me.txbRecordNumber = New System.Windows.Forms.TextBox()
        Me.gpbAddresses = New System.Windows.Forms.GroupBox()
        Me.lblRecordEnable = New System.Windows.Forms.Label()
        Me.txbRecordEnable = New System.Windows.Forms.TextBox()
        Me.lblRecordCommand = New System.Windows.Forms.Label()
        Me.txbRecordCommand = New System.Windows.Forms.TextBox()
        Me.lblClearBuf = New System.Windows.Forms.Label()
        Me.txbClearBuf = New System.Windows.Forms.TextBox()
        Me.lblSerialNr = New System.Windows.Forms.Label()
        Me.txbSerialNr = New System.Windows.Forms.TextBox()
        Me.lblCloseNgt = New System.Windows.Forms.Label()
        Me.txbCloseNgt = New System.Windows.Forms.TextBox()
        Me.lblEditDataReg = New System.Windows.Forms.Label()
        Me.txbEditDataReg = New System.Windows.Forms.TextBox()
        Me.lblGraphXLabel = New System.Windows.Forms.Label()
        Me.txbGraphXLabel = New System.Windows.Forms.TextBox()
        Me.lblGraphY1Label = New System.Windows.Forms.Label()
        Me.txbGraphY1Label = New System.Windows.Forms.TextBox()
        Me.lblGraphY1Max = New System.Windows.Forms.Label()
        Me.txbGraphY1Max = New System.Windows.Forms.TextBox()
        Me.lblGraphY2Label = New System.Windows.Forms.Label()
        Me.txbGraphY2Label = New System.Windows.Forms.TextBox()
        Me.lblGraphY2Max = New System.Windows.Forms.Label()
        Me.txbGraphY2Max = New System.Windows.Forms.TextBox()
        Me.gpbColumns = New System.Windows.Forms.GroupBox()
        Me.txbColumns = New System.Windows.Forms.TextBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.gpbBuffer.SuspendLayout()
        Me.gpbAddresses.SuspendLayout()
        Me.gpbColumns.SuspendLayout()
        Me.SuspendLayout()
        '
        'gpbBuffer
        '
        Me.gpbBuffer.Controls.Add(Me.lblTitle)
        Me.gpbBuffer.Controls.Add(Me.txbTitle)
        Me.gpbBuffer.Controls.Add(Me.lblHeaderKey)
        Me.gpbBuffer.Controls.Add(Me.txbHeaderKey)
        Me.gpbBuffer.Controls.Add(Me.lblStartReg)
        Me.gpbBuffer.Controls.Add(Me.txbStartReg)
        Me.gpbBuffer.Controls.Add(Me.lblRecordInterval)
        Me.gpbBuffer.Controls.Add(Me.txbRecordInterval)
        Me.gpbBuffer.Controls.Add(Me.lblRecordChange)
        Me.gpbBuffer.Controls.Add(Me.txbRecordChange)
        Me.gpbBuffer.Controls.Add(Me.lblRecordMemory)
        Me.gpbBuffer.Controls.Add(Me.cmbRecordMemory)
        Me.gpbBuffer.Controls.Add(Me.lblRecordLength)
        Me.gpbBuffer.Controls.Add(Me.txbRecordLength)
        Me.gpbBuffer.Controls.Add(Me.lblRecordNumber)
        Me.gpbBuffer.Controls.Add(Me.txbRecordNumber)
        Me.gpbBuffer.Location = New System.Drawing.Point(12, 12)
        Me.gpbBuffer.Name = "gpbBuffer"
        Me.gpbBuffer.Size = New System.Drawing.Size(290, 232)
        Me.gpbBuffer.TabIndex = 0
        Me.gpbBuffer.TabStop = False
        Me.gpbBuffer.Text = "Buffer"
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Location = New System.Drawing.Point(6, 25)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Text = "Title"
        '
        'txbTitle
        '
        Me.txbTitle.Location = New System.Drawing.Point(130, 22)
        Me.txbTitle.Name = "txbTitle"
        Me.txbTitle.Size = New System.Drawing.Size(150, 20)
        Me.txbTitle.TabIndex = 1
        '
        'lblHeaderKey
        '
        Me.lblHeaderKey.AutoSize = True
        Me.lblHeaderKey.Location = New System.Drawing.Point(6, 51)
        Me.lblHeaderKey.Name = "lblHeaderKey"
        Me.lblHeaderKey.Text = "Header key"
        '
        'txbHeaderKey
        '
        Me.txbHeaderKey.Location = New System.Drawing.Point(130, 48)
        Me.txbHeaderKey.Name = "txbHeaderKey"
        Me.txbHeaderKey.Size = New System.Drawing.Size(150, 20)
        Me.txbHeaderKey.TabIndex = 2
        '
        'lblStartReg
        '
        Me.lblStartReg.AutoSize = True
        Me.lblStartReg.Location = New System.Drawing.Point(6, 77)
        Me.lblStartReg.Name = "lblStartReg"
        Me.lblStartReg.Text = "Start register"
        '
        'txbStartReg
        '
        Me.txbStartReg.Location = New System.Drawing.Point(130, 74)
        Me.txbStartReg.Name = "txbStartReg"
        Me.txbStartReg.Size = New System.Drawing.Size(150, 20)
        Me.txbStartReg.TabIndex = 3
        '
        'lblRecordInterval
        '
        Me.lblRecordInterval.AutoSize = True
        Me.lblRecordInterval.Location = New System.Drawing.Point(6, 103)
        Me.lblRecordInterval.Name = "lblRecordInterval"
        Me.lblRecordInterval.Text = "Record interval [ms]"
        '
        'txbRecordInterval
        '
        Me.txbRecordInterval.Location = New System.Drawing.Point(130, 100)
        Me.txbRecordInterval.Name = "txbRecordInterval"
        Me.txbRecordInterval.Size = New System.Drawing.Size(150, 20)
        Me.txbRecordInterval.TabIndex = 4
        '
        'lblRecordChange
        '
        Me.lblRecordChange.AutoSize = True
        Me.lblRecordChange.Location = New System.Drawing.Point(6, 129)
        Me.lblRecordChange.Name = "lblRecordChange"
        Me.lblRecordChange.Text = "Record change"
        '
        'txbRecordChange
        '
        Me.txbRecordChange.Location = New System.Drawing.Point(130, 126)
        Me.txbRecordChange.Name = "txbRecordChange"
        Me.txbRecordChange.Size = New System.Drawing.Size(150, 20)
        Me.txbRecordChange.TabIndex = 5
        '
        'lblRecordMemory
        '
        Me.lblRecordMemory.AutoSize = True
        Me.lblRecordMemory.Location = New System.Drawing.Point(6, 155)
        Me.lblRecordMemory.Name = "lblRecordMemory"
        Me.lblRecordMemory.Text = "Record memory"
        '
        'cmbRecordMemory
        '
        Me.cmbRecordMemory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRecordMemory.Items.AddRange(New Object() {"RAM DB", "Register"})
        Me.cmbRecordMemory.Location = New System.Drawing.Point(130, 152)
        Me.cmbRecordMemory.Name = "cmbRecordMemory"
        Me.cmbRecordMemory.Size = New System.Drawing.Size(150, 20)
        Me.cmbRecordMemory.TabIndex = 6
        '
        'lblRecordLength
        '
        Me.lblRecordLength.AutoSize = True
        Me.lblRecordLength.Location = New System.Drawing.Point(6, 181)
        Me.lblRecordLength.Name = "lblRecordLength"
        Me.lblRecordLength.Text = "Record length"
        '
        'txbRecordLength
        '
        Me.txbRecordLength.Location = New System.Drawing.Point(130, 178)
        Me.txbRecordLength.Name = "txbRecordLength"
        Me.txbRecordLength.Size = New System.Drawing.Size(150, 20)
        Me.txbRecordLength.TabIndex = 7
        '
        'lblRecordNumber
        '
        Me.lblRecordNumber.AutoSize = True
        Me.lblRecordNumber.Location = New System.Drawing.Point(6, 207)
        Me.lblRecordNumber.Name = "lblRecordNumber"
        Me.lblRecordNumber.Text = "Record number"
        '
        'txbRecordNumber
        '
        Me.txbRecordNumber.Location = New System.Drawing.Point(130, 204)
        Me.txbRecordNumber.Name = "txbRecordNumber"
        Me.txbRecordNumber.Size = New System.Drawing.Size(150, 20)
        Me.txbRecordNumber.TabIndex = 8
        '
        'gpbAddresses
        '
        Me.gpbAddresses.Controls.Add(Me.lblRecordEnable)
        Me.gpbAddresses.Controls.Add(Me.txbRecordEnable)
        Me.gpbAddresses.Controls.Add(Me.lblRecordCommand)
        Me.gpbAddresses.Controls.Add(Me.txbRecordCommand)
        Me.gpbAddresses.Controls.Add(Me.lblClearBuf)
        Me.gpbAddresses.Controls.Add(Me.txbClearBuf)
        Me.gpbAddresses.Controls.Add(Me.lblSerialNr)
        Me.gpbAddresses.Controls.Add(Me.txbSerialNr)
        Me.gpbAddresses.Controls.Add(Me.lblCloseNgt)
        Me.gpbAddresses.Controls.Add(Me.txbCloseNgt)
        Me.gpbAddresses.Controls.Add(Me.lblEditDataReg)
        Me.gpbAddresses.Controls.Add(Me.txbEditDataReg)
        Me.gpbAddresses.Controls.Add(Me.lblGraphXLabel)
        Me.gpbAddresses.Controls.Add(Me.txbGraphXLabel)
        Me.gpbAddresses.Controls.Add(Me.lblGraphY1Label)
        Me.gpbAddresses.Controls.Add(Me.txbGraphY1Label)
        Me.gpbAddresses.Controls.Add(Me.lblGraphY1Max)
        Me.gpbAddresses.Controls.Add(Me.txbGraphY1Max)
        Me.gpbAddresses.Controls.Add(Me.lblGraphY2Label)
        Me.gpbAddresses.Controls.Add(Me.txbGraphY2Label)
        Me.gpbAddresses.Controls.Add(Me.lblGraphY2Max)
        Me.gpbAddresses.Controls.Add(Me.txbGraphY2Max)
        Me.gpbAddresses.Location = New System.Drawing.Point(312, 12)
        Me.gpbAddresses.Name = "gpbAddresses"
        Me.gpbAddresses.Size = New System.Drawing.Size(290, 310)
        Me.gpbAddresses.TabIndex = 9
        Me.gpbAddresses.TabStop = False
        Me.gpbAddresses.Text = "Addresses"
        '
        'lblRecordEnable
        '
        Me.lblRecordEnable.AutoSize = True
        Me.lblRecordEnable.Location = New System.Drawing.Point(6, 25)
        Me.lblRecordEnable.Name = "lblRecordEnable"
        Me.lblRecordEnable.Text = "Record enable"
        '
        'txbRecordEnable
        '
        Me.txbRecordEnable.Location = New System.Drawing.Point(130, 22)
        Me.txbRecordEnable.Name = "txbRecordEnable"
        Me.txbRecordEnable.Size = New System.Drawing.Size(150, 20)
        Me.txbRecordEnable.TabIndex = 10
        '
        'lblRecordCommand
        '
        Me.lblRecordCommand.AutoSize = True
        Me.lblRecordCommand.Location = New System.Drawing.Point(6, 51)
        Me.lblRecordCommand.Name = "lblRecordCommand"
        Me.lblRecordCommand.Text = "Record command"
        '
        'txbRecordCommand
        '
        Me.txbRecordCommand.Location = New System.Drawing.Point(130, 48)
        Me.txbRecordCommand.Name = "txbRecordCommand"
        Me.txbRecordCommand.Size = New System.Drawing.Size(150, 20)
        Me.txbRecordCommand.TabIndex = 11
        '
        'lblClearBuf
        '
        Me.lblClearBuf.AutoSize = True
        Me.lblClearBuf.Location = New System.Drawing.Point(6, 77)
        Me.lblClearBuf.Name = "lblClearBuf"
        Me.lblClearBuf.Text = "Clear buffer"
        '
        'txbClearBuf
        '
        Me.txbClearBuf.Location = New System.Drawing.Point(130, 74)
        Me.txbClearBuf.Name = "txbClearBuf"
        Me.txbClearBuf.Size = New System.Drawing.Size(150, 20)
        Me.txbClearBuf.TabIndex = 12
        '
        'lblSerialNr
        '
        Me.lblSerialNr.AutoSize = True
        Me.lblSerialNr.Location = New System.Drawing.Point(6, 103)
        Me.lblSerialNr.Name = "lblSerialNr"
        Me.lblSerialNr.Text = "Serial number"
        '
        'txbSerialNr
        '
        Me.txbSerialNr.Location = New System.Drawing.Point(130, 100)
        Me.txbSerialNr.Name = "txbSerialNr"
        Me.txbSerialNr.Size = New System.Drawing.Size(150, 20)
        Me.txbSerialNr.TabIndex = 13
        '
        'lblCloseNgt
        '
        Me.lblCloseNgt.AutoSize = True
        Me.lblCloseNgt.Location = New System.Drawing.Point(6, 129)
        Me.lblCloseNgt.Name = "lblCloseNgt"
        Me.lblCloseNgt.Text = "Close NG-Trace"
        '
        'txbCloseNgt
        '
        Me.txbCloseNgt.Location = New System.Drawing.Point(130, 126)
        Me.txbCloseNgt.Name = "txbCloseNgt"
        Me.txbCloseNgt.Size = New System.Drawing.Size(150, 20)
        Me.txbCloseNgt.TabIndex = 14
        '
        'lblEditDataReg
        '
        Me.lblEditDataReg.AutoSize = True
        Me.lblEditDataReg.Location = New System.Drawing.Point(6, 155)
        Me.lblEditDataReg.Name = "lblEditDataReg"
        Me.lblEditDataReg.Text = "Edit data register"
        '
        'txbEditDataReg
        '
        Me.txbEditDataReg.Location = New System.Drawing.Point(130, 152)
        Me.txbEditDataReg.Name = "txbEditDataReg"
        Me.txbEditDataReg.Size = New System.Drawing.Size(150, 20)
        Me.txbEditDataReg.TabIndex = 15
        '
        'lblGraphXLabel
        '
        Me.lblGraphXLabel.AutoSize = True
        Me.lblGraphXLabel.Location = New System.Drawing.Point(6, 181)
        Me.lblGraphXLabel.Name = "lblGraphXLabel"
        Me.lblGraphXLabel.Text = "Graph X label"
        '
        'txbGraphXLabel
        '
        Me.txbGraphXLabel.Location = New System.Drawing.Point(130, 178)
        Me.txbGraphXLabel.Name = "txbGraphXLabel"
        Me.txbGraphXLabel.Size = New System.Drawing.Size(150, 20)
        Me.txbGraphXLabel.TabIndex = 16
        '
        'lblGraphY1Label
        '
        Me.lblGraphY1Label.AutoSize = True
        Me.lblGraphY1Label.Location = New System.Drawing.Point(6, 207)
        Me.lblGraphY1Label.Name = "lblGraphY1Label"
        Me.lblGraphY1Label.Text = "Graph Y1 label"
        '
        'txbGraphY1Label
        '
        Me.txbGraphY1Label.Location = New System.Drawing.Point(130, 204)
        Me.txbGraphY1Label.Name = "txbGraphY1Label"
        Me.txbGraphY1Label.Size = New System.Drawing.Size(150, 20)
        Me.txbGraphY1Label.TabIndex = 17
        '
        'lblGraphY1Max
        '
        Me.lblGraphY1Max.AutoSize = True
        Me.lblGraphY1Max.Location = New System.Drawing.Point(6, 233)
        Me.lblGraphY1Max.Name = "lblGraphY1Max"
        Me.lblGraphY1Max.Text = "Graph Y1 max"
        '
        'txbGraphY1Max
        '
        Me.txbGraphY1Max.Location = New System.Drawing.Point(130, 230)
        Me.txbGraphY1Max.Name = "txbGraphY1Max"
        Me.txbGraphY1Max.Size = New System.Drawing.Size(150, 20)
        Me.txbGraphY1Max.TabIndex = 18
        '
        'lblGraphY2Label
        '
        Me.lblGraphY2Label.AutoSize = True
        Me.lblGraphY2Label.Location = New System.Drawing.Point(6, 259)
        Me.lblGraphY2Label.Name = "lblGraphY2Label"
        Me.lblGraphY2Label.Text = "Graph Y2 label"
        '
        'txbGraphY2Label
        '
        Me.txbGraphY2Label.Location = New System.Drawing.Point(130, 256)
        Me.txbGraphY2Label.Name = "txbGraphY2Label"
        Me.txbGraphY2Label.Size = New System.Drawing.Size(150, 20)
        Me.txbGraphY2Label.TabIndex = 19
        '
        'lblGraphY2Max
        '
        Me.lblGraphY2Max.AutoSize = True
        Me.lblGraphY2Max.Location = New System.Drawing.Point(6, 285)
        Me.lblGraphY2Max.Name = "lblGraphY2Max"
        Me.lblGraphY2Max.Text = "Graph Y2 max"
        '
        'txbGraphY2Max
        '
        Me.txbGraphY2Max.Location = New System.Drawing.Point(130, 282)
        Me.txbGraphY2Max.Name = "txbGraphY2Max"
        Me.txbGraphY2Max.Size = New System.Drawing.Size(150, 20)
        Me.txbGraphY2Max.TabIndex = 20
        '
        'gpbColumns
        '
        Me.gpbColumns.Controls.Add(Me.txbColumns)
        Me.gpbColumns.Location = New System.Drawing.Point(12, 332)
        Me.gpbColumns.Name = "gpbColumns"
        Me.gpbColumns.Size = New System.Drawing.Size(590, 150)
        Me.gpbColumns.TabIndex = 21
        Me.gpbColumns.TabStop = False
        Me.gpbColumns.Text = "Columns (element, size, data position, symbol, width, name, format, delta, axis, image role)"
        '
        'txbColumns
        '
        Me.txbColumns.Font = New System.Drawing.Font("Courier New", 8.25!)
        Me.txbColumns.Location = New System.Drawing.Point(6, 19)
        Me.txbColumns.Multiline = True
        Me.txbColumns.Name = "txbColumns"
        Me.txbColumns.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txbColumns.Size = New System.Drawing.Size(578, 125)
        Me.txbColumns.TabIndex = 22
        Me.txbColumns.WordWrap = False
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(501, 492)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(101, 23)
        Me.btnSave.TabIndex = 23
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(12, 492)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(101, 23)
        Me.btnCancel.TabIndex = 24
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmBufferConfiguration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(614, 527)
        Me.Controls.Add(Me.gpbBuffer)
        Me.Controls.Add(Me.gpbAddresses)
        Me.Controls.Add(Me.gpbColumns)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmBufferConfiguration"
        Me.Text = "Buffer configuration"
        Me.gpbBuffer.ResumeLayout(False)
        Me.gpbBuffer.PerformLayout()
        Me.gpbAddresses.ResumeLayout(False)
        Me.gpbAddresses.PerformLayout()
        Me.gpbColumns.ResumeLayout(False)
        Me.gpbColumns.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gpbBuffer As System.Windows.Forms.GroupBox
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents txbTitle As System.Windows.Forms.TextBox
    Friend WithEvents lblHeaderKey As System.Windows.Forms.Label
    Friend WithEvents txbHeaderKey As System.Windows.Forms.TextBox
    Friend WithEvents lblStartReg As System.Windows.Forms.Label
    Friend WithEvents txbStartReg As System.Windows.Forms.TextBox
    Friend WithEvents lblRecordInterval As System.Windows.Forms.Label
    Friend WithEvents txbRecordInterval As System.Windows.Forms.TextBox
    Friend WithEvents lblRecordChange As System.Windows.Forms.Label
    Friend WithEvents txbRecordChange As System.Windows.Forms.TextBox
    Friend WithEvents lblRecordMemory As System.Windows.Forms.Label
    Friend WithEvents cmbRecordMemory As System.Windows.Forms.ComboBox
    Friend WithEvents lblRecordLength As System.Windows.Forms.Label
    Friend WithEvents txbRecordLength As System.Windows.Forms.TextBox
    Friend WithEvents lblRecordNumber As System.Windows.Forms.Label
    Friend WithEvents txbRecordNumber As System.Windows.Forms.TextBox
    Friend WithEvents gpbAddresses As System.Windows.Forms.GroupBox
    Friend WithEvents lblRecordEnable As System.Windows.Forms.Label
    Friend WithEvents txbRecordEnable As System.Windows.Forms.TextBox
    Friend WithEvents lblRecordCommand As System.Windows.Forms.Label
    Friend WithEvents txbRecordCommand As System.Windows.Forms.TextBox
    Friend WithEvents lblClearBuf As System.Windows.Forms.Label
    Friend WithEvents txbClearBuf As System.Windows.Forms.TextBox
    Friend WithEvents lblSerialNr As System.Windows.Forms.Label
    Friend WithEvents txbSerialNr As System.Windows.Forms.TextBox
    Friend WithEvents lblCloseNgt As System.Windows.Forms.Label
    Friend WithEvents txbCloseNgt As System.Windows.Forms.TextBox
    Friend WithEvents lblEditDataReg As System.Windows.Forms.Label
    Friend WithEvents txbEditDataReg As System.Windows.Forms.TextBox
    Friend WithEvents lblGraphXLabel As System.Windows.Forms.Label
    Friend WithEvents txbGraphXLabel As System.Windows.Forms.TextBox
    Friend WithEvents lblGraphY1Label As System.Windows.Forms.Label
    Friend WithEvents txbGraphY1Label As System.Windows.Forms.TextBox
    Friend WithEvents lblGraphY1Max As System.Windows.Forms.Label
    Friend WithEvents txbGraphY1Max As System.Windows.Forms.TextBox
    Friend WithEvents lblGraphY2Label As System.Windows.Forms.Label
    Friend WithEvents txbGraphY2Label As System.Windows.Forms.TextBox
    Friend WithEvents lblGraphY2Max As System.Windows.Forms.Label
    Friend WithEvents txbGraphY2Max As System.Windows.Forms.TextBox
    Friend WithEvents gpbColumns As System.Windows.Forms.GroupBox
    Friend WithEvents txbColumns As System.Windows.Forms.TextBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
