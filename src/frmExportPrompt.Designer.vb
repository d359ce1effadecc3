<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExportPrompt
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
        Me.btnOK = New System.Windows.Forms.Button()
        Me.gpbSelectBuffer = New System.Windows.Forms.GroupBox()
        Me.cmbBuffers = New System.Windows.Forms.ComboBox()
        Me.rbtExportAll = New System.Windows.Forms.RadioButton()
        Me.rbtExportSingle = New System.Windows.Forms.RadioButton()
        Me.gpbSelectBuffer.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(115, 93)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "Export"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'gpbSelectBuffer
        '
        Me.gpbSelectBuffer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gpbSelectBuffer.Controls.Add(Me.cmbBuffers)
        Me.gpbSelectBuffer.Controls.Add(Me.rbtExportAll)
        Me.gpbSelectBuffer.Controls.Add(Me.rbtExportSingle)
        Me.gpbSelectBuffer.Location = New System.Drawing.Point(12, 12)
        Me.gpbSelectBuffer.Name = "gpbSelectBuffer"
        Me.gpbSelectBuffer.Size = New System.Drawing.Size(269, 68)
        Me.gpbSelectBuffer.TabIndex = 2
        Me.gpbSelectBuffer.TabStop = False
        Me.gpbSelectBuffer.Text = "Select elements to export"
        '
        'cmbBuffers
        '
        Me.cmbBuffers.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbBuffers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBuffers.FormattingEnabled = True
        Me.cmbBuffers.Location = New System.Drawing.Point(136, 18)
        Me.cmbBuffers.Name = "cmbBuffers"
        Me.cmbBuffers.Size = New System.Drawing.Size(121, 21)
        Me.cmbBuffers.TabIndex = 2
        '
        'rbtExportAll
        '
        Me.rbtExportAll.AutoSize = True
        Me.rbtExportAll.Location = New System.Drawing.Point(6, 42)
        Me.rbtExportAll.Name = "rbtExportAll"
        Me.rbtExportAll.Size = New System.Drawing.Size(103, 17)
        Me.rbtExportAll.TabIndex = 1
        Me.rbtExportAll.TabStop = True
        Me.rbtExportAll.Text = "Export all buffers"
        Me.rbtExportAll.UseVisualStyleBackColor = True
        '
        'rbtExportSingle
        '
        Me.rbtExportSingle.AutoSize = True
        Me.rbtExportSingle.Location = New System.Drawing.Point(6, 19)
        Me.rbtExportSingle.Name = "rbtExportSingle"
        Me.rbtExportSingle.Size = New System.Drawing.Size(110, 17)
        Me.rbtExportSingle.TabIndex = 0
        Me.rbtExportSingle.TabStop = True
        Me.rbtExportSingle.Text = "Export this buffer: "
        Me.rbtExportSingle.UseVisualStyleBackColor = True
        '
        'frmExportPrompt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(287, 129)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.gpbSelectBuffer)
        Me.Name = "frmExportPrompt"
        Me.Text = "frmExportPrompt"
        Me.gpbSelectBuffer.ResumeLayout(False)
        Me.gpbSelectBuffer.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents gpbSelectBuffer As System.Windows.Forms.GroupBox
    Friend WithEvents cmbBuffers As System.Windows.Forms.ComboBox
    Friend WithEvents rbtExportAll As System.Windows.Forms.RadioButton
    Friend WithEvents rbtExportSingle As System.Windows.Forms.RadioButton
End Class
