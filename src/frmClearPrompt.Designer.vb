<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmClearPrompt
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
        Me.gpbSelectBuffer = New System.Windows.Forms.GroupBox
        Me.cmbBuffers = New System.Windows.Forms.ComboBox
        Me.rbtClearAll = New System.Windows.Forms.RadioButton
        Me.rbtKeep = New System.Windows.Forms.RadioButton
        Me.btnOK = New System.Windows.Forms.Button
        Me.gpbSelectBuffer.SuspendLayout()
        Me.SuspendLayout()
        '
        'gpbSelectBuffer
        '
        Me.gpbSelectBuffer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gpbSelectBuffer.Controls.Add(Me.cmbBuffers)
        Me.gpbSelectBuffer.Controls.Add(Me.rbtClearAll)
        Me.gpbSelectBuffer.Controls.Add(Me.rbtKeep)
        Me.gpbSelectBuffer.Location = New System.Drawing.Point(12, 12)
        Me.gpbSelectBuffer.Name = "gpbSelectBuffer"
        Me.gpbSelectBuffer.Size = New System.Drawing.Size(266, 68)
        Me.gpbSelectBuffer.TabIndex = 0
        Me.gpbSelectBuffer.TabStop = False
        Me.gpbSelectBuffer.Text = "Select elements to clear"
        '
        'cmbBuffers
        '
        Me.cmbBuffers.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbBuffers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBuffers.FormattingEnabled = True
        Me.cmbBuffers.Location = New System.Drawing.Point(133, 18)
        Me.cmbBuffers.Name = "cmbBuffers"
        Me.cmbBuffers.Size = New System.Drawing.Size(121, 21)
        Me.cmbBuffers.TabIndex = 2
        '
        'rbtClearAll
        '
        Me.rbtClearAll.AutoSize = True
        Me.rbtClearAll.Location = New System.Drawing.Point(6, 42)
        Me.rbtClearAll.Name = "rbtClearAll"
        Me.rbtClearAll.Size = New System.Drawing.Size(97, 17)
        Me.rbtClearAll.TabIndex = 1
        Me.rbtClearAll.TabStop = True
        Me.rbtClearAll.Text = "Clear all buffers"
        Me.rbtClearAll.UseVisualStyleBackColor = True
        '
        'rbtKeep
        '
        Me.rbtKeep.AutoSize = True
        Me.rbtKeep.Location = New System.Drawing.Point(6, 19)
        Me.rbtKeep.Name = "rbtKeep"
        Me.rbtKeep.Size = New System.Drawing.Size(105, 17)
        Me.rbtKeep.TabIndex = 0
        Me.rbtKeep.TabStop = True
        Me.rbtKeep.Text = "Keep this buffer: "
        Me.rbtKeep.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(115, 93)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "Clear"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'frmClearPrompt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(288, 130)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.gpbSelectBuffer)
        Me.Name = "frmClearPrompt"
        Me.Text = "frmClearPrompt"
        Me.gpbSelectBuffer.ResumeLayout(False)
        Me.gpbSelectBuffer.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gpbSelectBuffer As System.Windows.Forms.GroupBox
    Friend WithEvents cmbBuffers As System.Windows.Forms.ComboBox
    Friend WithEvents rbtClearAll As System.Windows.Forms.RadioButton
    Friend WithEvents rbtKeep As System.Windows.Forms.RadioButton
    Friend WithEvents btnOK As System.Windows.Forms.Button
End Class
