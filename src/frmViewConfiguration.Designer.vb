<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmViewConfiguration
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
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.gpbXYGraph = New System.Windows.Forms.GroupBox()
        Me.ckbForceY2Limits = New System.Windows.Forms.CheckBox()
        Me.ckbForceY1Limits = New System.Windows.Forms.CheckBox()
        Me.ckbDefineY2 = New System.Windows.Forms.CheckBox()
        Me.ckbDefineY1 = New System.Windows.Forms.CheckBox()
        Me.txbY2Max = New System.Windows.Forms.TextBox()
        Me.txbY2Min = New System.Windows.Forms.TextBox()
        Me.lblY2Min = New System.Windows.Forms.Label()
        Me.lblY2Max = New System.Windows.Forms.Label()
        Me.txbY1Max = New System.Windows.Forms.TextBox()
        Me.lblY1Max = New System.Windows.Forms.Label()
        Me.txbY1Min = New System.Windows.Forms.TextBox()
        Me.lblY1Min = New System.Windows.Forms.Label()
        Me.gpbDataGrid = New System.Windows.Forms.GroupBox()
        Me.ckbShowPCTimeCol = New System.Windows.Forms.CheckBox()
        Me.ckbShowPCDTimeCol = New System.Windows.Forms.CheckBox()
        Me.ckbShowTimeOffsetCol = New System.Windows.Forms.CheckBox()
        Me.cmbOffsetTimeFormat = New System.Windows.Forms.ComboBox()
        Me.lblOffsetTimeFormat = New System.Windows.Forms.Label()
        Me.gpbXYGraph.SuspendLayout()
        Me.gpbDataGrid.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(12, 179)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(101, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(499, 179)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(98, 23)
        Me.btnSave.TabIndex = 3
        Me.btnSave.Text = "Save && Close"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'gpbXYGraph
        '
        Me.gpbXYGraph.Controls.Add(Me.ckbForceY2Limits)
        Me.gpbXYGraph.Controls.Add(Me.ckbForceY1Limits)
        Me.gpbXYGraph.Controls.Add(Me.ckbDefineY2)
        Me.gpbXYGraph.Controls.Add(Me.ckbDefineY1)
        Me.gpbXYGraph.Controls.Add(Me.txbY2Max)
        Me.gpbXYGraph.Controls.Add(Me.txbY2Min)
        Me.gpbXYGraph.Controls.Add(Me.lblY2Min)
        Me.gpbXYGraph.Controls.Add(Me.lblY2Max)
        Me.gpbXYGraph.Controls.Add(Me.txbY1Max)
        Me.gpbXYGraph.Controls.Add(Me.lblY1Max)
        Me.gpbXYGraph.Controls.Add(Me.txbY1Min)
        Me.gpbXYGraph.Controls.Add(Me.lblY1Min)
        Me.gpbXYGraph.Location = New System.Drawing.Point(12, 95)
        Me.gpbXYGraph.Name = "gpbXYGraph"
        Me.gpbXYGraph.Size = New System.Drawing.Size(585, 78)
        Me.gpbXYGraph.TabIndex = 1
        Me.gpbXYGraph.TabStop = False
        Me.gpbXYGraph.Text = "XY Graph"
        '
        'ckbForceY2Limits
        '
        Me.ckbForceY2Limits.AutoSize = True
        Me.ckbForceY2Limits.Location = New System.Drawing.Point(471, 47)
        Me.ckbForceY2Limits.Name = "ckbForceY2Limits"
        Me.ckbForceY2Limits.Size = New System.Drawing.Size(94, 17)
        Me.ckbForceY2Limits.TabIndex = 11
        Me.ckbForceY2Limits.Text = "Force Y2 limits"
        Me.ckbForceY2Limits.UseVisualStyleBackColor = True
        '
        'ckbForceY1Limits
        '
        Me.ckbForceY1Limits.AutoSize = True
        Me.ckbForceY1Limits.Location = New System.Drawing.Point(471, 21)
        Me.ckbForceY1Limits.Name = "ckbForceY1Limits"
        Me.ckbForceY1Limits.Size = New System.Drawing.Size(94, 17)
        Me.ckbForceY1Limits.TabIndex = 5
        Me.ckbForceY1Limits.Text = "Force Y1 limits"
        Me.ckbForceY1Limits.UseVisualStyleBackColor = True
        '
        'ckbDefineY2
        '
        Me.ckbDefineY2.AutoSize = True
        Me.ckbDefineY2.Location = New System.Drawing.Point(6, 47)
        Me.ckbDefineY2.Name = "ckbDefineY2"
        Me.ckbDefineY2.Size = New System.Drawing.Size(98, 17)
        Me.ckbDefineY2.TabIndex = 6
        Me.ckbDefineY2.Text = "Define Y2 limits"
        Me.ckbDefineY2.UseVisualStyleBackColor = True
        '
        'ckbDefineY1
        '
        Me.ckbDefineY1.AutoSize = True
        Me.ckbDefineY1.Location = New System.Drawing.Point(6, 21)
        Me.ckbDefineY1.Name = "ckbDefineY1"
        Me.ckbDefineY1.Size = New System.Drawing.Size(98, 17)
        Me.ckbDefineY1.TabIndex = 0
        Me.ckbDefineY1.Text = "Define Y1 limits"
        Me.ckbDefineY1.UseVisualStyleBackColor = True
        '
        'txbY2Max
        '
        Me.txbY2Max.Location = New System.Drawing.Point(379, 45)
        Me.txbY2Max.Name = "txbY2Max"
        Me.txbY2Max.Size = New System.Drawing.Size(86, 20)
        Me.txbY2Max.TabIndex = 10
        '
        'txbY2Min
        '
        Me.txbY2Min.Location = New System.Drawing.Point(208, 45)
        Me.txbY2Min.Name = "txbY2Min"
        Me.txbY2Min.Size = New System.Drawing.Size(86, 20)
        Me.txbY2Min.TabIndex = 8
        '
        'lblY2Min
        '
        Me.lblY2Min.AutoSize = True
        Me.lblY2Min.Location = New System.Drawing.Point(129, 48)
        Me.lblY2Min.Name = "lblY2Min"
        Me.lblY2Min.Size = New System.Drawing.Size(63, 13)
        Me.lblY2Min.TabIndex = 7
        Me.lblY2Min.Text = "Y2 minimum"
        '
        'lblY2Max
        '
        Me.lblY2Max.AutoSize = True
        Me.lblY2Max.Location = New System.Drawing.Point(307, 48)
        Me.lblY2Max.Name = "lblY2Max"
        Me.lblY2Max.Size = New System.Drawing.Size(66, 13)
        Me.lblY2Max.TabIndex = 9
        Me.lblY2Max.Text = "Y2 maximum"
        '
        'txbY1Max
        '
        Me.txbY1Max.Location = New System.Drawing.Point(379, 19)
        Me.txbY1Max.Name = "txbY1Max"
        Me.txbY1Max.Size = New System.Drawing.Size(86, 20)
        Me.txbY1Max.TabIndex = 4
        '
        'lblY1Max
        '
        Me.lblY1Max.AutoSize = True
        Me.lblY1Max.Location = New System.Drawing.Point(307, 22)
        Me.lblY1Max.Name = "lblY1Max"
        Me.lblY1Max.Size = New System.Drawing.Size(66, 13)
        Me.lblY1Max.TabIndex = 3
        Me.lblY1Max.Text = "Y1 maximum"
        '
        'txbY1Min
        '
        Me.txbY1Min.Location = New System.Drawing.Point(208, 19)
        Me.txbY1Min.Name = "txbY1Min"
        Me.txbY1Min.Size = New System.Drawing.Size(86, 20)
        Me.txbY1Min.TabIndex = 2
        '
        'lblY1Min
        '
        Me.lblY1Min.AutoSize = True
        Me.lblY1Min.Location = New System.Drawing.Point(129, 22)
        Me.lblY1Min.Name = "lblY1Min"
        Me.lblY1Min.Size = New System.Drawing.Size(63, 13)
        Me.lblY1Min.TabIndex = 1
        Me.lblY1Min.Text = "Y1 minimum"
        '
        'gpbDataGrid
        '
        Me.gpbDataGrid.Controls.Add(Me.lblOffsetTimeFormat)
        Me.gpbDataGrid.Controls.Add(Me.cmbOffsetTimeFormat)
        Me.gpbDataGrid.Controls.Add(Me.ckbShowPCTimeCol)
        Me.gpbDataGrid.Controls.Add(Me.ckbShowPCDTimeCol)
        Me.gpbDataGrid.Controls.Add(Me.ckbShowTimeOffsetCol)
        Me.gpbDataGrid.Location = New System.Drawing.Point(12, 12)
        Me.gpbDataGrid.Name = "gpbDataGrid"
        Me.gpbDataGrid.Size = New System.Drawing.Size(585, 70)
        Me.gpbDataGrid.TabIndex = 0
        Me.gpbDataGrid.TabStop = False
        Me.gpbDataGrid.Text = "Data Grid"
        '
        'ckbShowPCTimeCol
        '
        Me.ckbShowPCTimeCol.AutoSize = True
        Me.ckbShowPCTimeCol.Location = New System.Drawing.Point(6, 21)
        Me.ckbShowPCTimeCol.Name = "ckbShowPCTimeCol"
        Me.ckbShowPCTimeCol.Size = New System.Drawing.Size(133, 17)
        Me.ckbShowPCTimeCol.TabIndex = 0
        Me.ckbShowPCTimeCol.Text = "Show PC Time column"
        Me.ckbShowPCTimeCol.UseVisualStyleBackColor = True
        '
        'ckbShowPCDTimeCol
        '
        Me.ckbShowPCDTimeCol.AutoSize = True
        Me.ckbShowPCDTimeCol.Location = New System.Drawing.Point(292, 21)
        Me.ckbShowPCDTimeCol.Name = "ckbShowPCDTimeCol"
        Me.ckbShowPCDTimeCol.Size = New System.Drawing.Size(203, 17)
        Me.ckbShowPCDTimeCol.TabIndex = 1
        Me.ckbShowPCDTimeCol.Text = "Show PCD-Time (millisecond counter)"
        Me.ckbShowPCDTimeCol.UseVisualStyleBackColor = True
        Me.ckbShowPCDTimeCol.Visible = False
        '
        'ckbShowTimeOffsetCol
        '
        Me.ckbShowTimeOffsetCol.AutoSize = True
        Me.ckbShowTimeOffsetCol.Location = New System.Drawing.Point(6, 43)
        Me.ckbShowTimeOffsetCol.Name = "ckbShowTimeOffsetCol"
        Me.ckbShowTimeOffsetCol.Size = New System.Drawing.Size(172, 17)
        Me.ckbShowTimeOffsetCol.TabIndex = 2
        Me.ckbShowTimeOffsetCol.Text = "Show PCD Time Offset column"
        Me.ckbShowTimeOffsetCol.UseVisualStyleBackColor = True
        '
        'cmbOffsetTimeFormat
        '
        Me.cmbOffsetTimeFormat.FormattingEnabled = True
        Me.cmbOffsetTimeFormat.Items.AddRange(New Object() {"Milliseconds", "Seconds", "HH:MM:SS "})
        Me.cmbOffsetTimeFormat.Location = New System.Drawing.Point(416, 41)
        Me.cmbOffsetTimeFormat.Name = "cmbOffsetTimeFormat"
        Me.cmbOffsetTimeFormat.Size = New System.Drawing.Size(121, 21)
        Me.cmbOffsetTimeFormat.TabIndex = 3
        '
        'lblOffsetTimeFormat
        '
        Me.lblOffsetTimeFormat.AutoSize = True
        Me.lblOffsetTimeFormat.Location = New System.Drawing.Point(289, 44)
        Me.lblOffsetTimeFormat.Name = "lblOffsetTimeFormat"
        Me.lblOffsetTimeFormat.Size = New System.Drawing.Size(121, 13)
        Me.lblOffsetTimeFormat.TabIndex = 4
        Me.lblOffsetTimeFormat.Text = "PCD Offset Time format:"
        '
        'frmViewConfiguration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(606, 207)
        Me.Controls.Add(Me.gpbDataGrid)
        Me.Controls.Add(Me.gpbXYGraph)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.MaximumSize = New System.Drawing.Size(622, 245)
        Me.MinimumSize = New System.Drawing.Size(622, 245)
        Me.Name = "frmViewConfiguration"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmViewConfiguration"
        Me.gpbXYGraph.ResumeLayout(False)
        Me.gpbXYGraph.PerformLayout()
        Me.gpbDataGrid.ResumeLayout(False)
        Me.gpbDataGrid.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents gpbXYGraph As System.Windows.Forms.GroupBox
    Friend WithEvents txbY1Min As System.Windows.Forms.TextBox
    Friend WithEvents lblY1Min As System.Windows.Forms.Label
    Friend WithEvents txbY1Max As System.Windows.Forms.TextBox
    Friend WithEvents lblY1Max As System.Windows.Forms.Label
    Friend WithEvents txbY2Max As System.Windows.Forms.TextBox
    Friend WithEvents lblY2Max As System.Windows.Forms.Label
    Friend WithEvents txbY2Min As System.Windows.Forms.TextBox
    Friend WithEvents lblY2Min As System.Windows.Forms.Label
    Friend WithEvents ckbDefineY2 As System.Windows.Forms.CheckBox
    Friend WithEvents ckbDefineY1 As System.Windows.Forms.CheckBox
    Friend WithEvents ckbForceY2Limits As System.Windows.Forms.CheckBox
    Friend WithEvents ckbForceY1Limits As System.Windows.Forms.CheckBox
    Friend WithEvents gpbDataGrid As System.Windows.Forms.GroupBox
    Friend WithEvents ckbShowPCDTimeCol As System.Windows.Forms.CheckBox
    Friend WithEvents ckbShowTimeOffsetCol As System.Windows.Forms.CheckBox
    Friend WithEvents ckbShowPCTimeCol As System.Windows.Forms.CheckBox
    Friend WithEvents cmbOffsetTimeFormat As System.Windows.Forms.ComboBox
    Friend WithEvents lblOffsetTimeFormat As System.Windows.Forms.Label
End Class
