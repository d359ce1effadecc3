<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBufferTypeSelection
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
        Me.gpbBufferTypes = New System.Windows.Forms.GroupBox()
        Me.ckbPEBUseBufferSymbol = New System.Windows.Forms.CheckBox()
        Me.ckbStdUseBufferSymbol = New System.Windows.Forms.CheckBox()
        Me.cmbStdBufferSymbols = New System.Windows.Forms.ComboBox()
        Me.txbStandardBufferHead = New System.Windows.Forms.TextBox()
        Me.txbUserBufferHead = New System.Windows.Forms.TextBox()
        Me.txbPublicBufferHead = New System.Windows.Forms.TextBox()
        Me.lblSelection = New System.Windows.Forms.Label()
        Me.txbPublicBuffer = New System.Windows.Forms.TextBox()
        Me.rbtPublicBuffer = New System.Windows.Forms.RadioButton()
        Me.txbUserBuffer = New System.Windows.Forms.TextBox()
        Me.rbtUserBuffer = New System.Windows.Forms.RadioButton()
        Me.txbStandardBuffer = New System.Windows.Forms.TextBox()
        Me.rbtStandardBuffer = New System.Windows.Forms.RadioButton()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.gpbBufferTypes.SuspendLayout()
        Me.SuspendLayout()
        '
        'gpbBufferTypes
        '
        Me.gpbBufferTypes.Controls.Add(Me.ckbPEBUseBufferSymbol)
        Me.gpbBufferTypes.Controls.Add(Me.ckbStdUseBufferSymbol)
        Me.gpbBufferTypes.Controls.Add(Me.cmbStdBufferSymbols)
        Me.gpbBufferTypes.Controls.Add(Me.txbStandardBufferHead)
        Me.gpbBufferTypes.Controls.Add(Me.txbUserBufferHead)
        Me.gpbBufferTypes.Controls.Add(Me.txbPublicBufferHead)
        Me.gpbBufferTypes.Controls.Add(Me.lblSelection)
        Me.gpbBufferTypes.Controls.Add(Me.txbPublicBuffer)
        Me.gpbBufferTypes.Controls.Add(Me.rbtPublicBuffer)
        Me.gpbBufferTypes.Controls.Add(Me.txbUserBuffer)
        Me.gpbBufferTypes.Controls.Add(Me.rbtUserBuffer)
        Me.gpbBufferTypes.Controls.Add(Me.txbStandardBuffer)
        Me.gpbBufferTypes.Controls.Add(Me.rbtStandardBuffer)
        Me.gpbBufferTypes.Location = New System.Drawing.Point(13, 13)
        Me.gpbBufferTypes.Name = "gpbBufferTypes"
        Me.gpbBufferTypes.Size = New System.Drawing.Size(482, 338)
        Me.gpbBufferTypes.TabIndex = 0
        Me.gpbBufferTypes.TabStop = False
        Me.gpbBufferTypes.Text = "Buffer types"
        '
        'ckbPEBUseBufferSymbol
        '
        Me.ckbPEBUseBufferSymbol.AutoSize = True
        Me.ckbPEBUseBufferSymbol.Location = New System.Drawing.Point(33, 305)
        Me.ckbPEBUseBufferSymbol.Name = "ckbPEBUseBufferSymbol"
        Me.ckbPEBUseBufferSymbol.Size = New System.Drawing.Size(110, 17)
        Me.ckbPEBUseBufferSymbol.TabIndex = 11
        Me.ckbPEBUseBufferSymbol.Text = "Use buffer symbol"
        Me.ckbPEBUseBufferSymbol.UseVisualStyleBackColor = True
        '
        'ckbStdUseBufferSymbol
        '
        Me.ckbStdUseBufferSymbol.AutoSize = True
        Me.ckbStdUseBufferSymbol.Location = New System.Drawing.Point(33, 115)
        Me.ckbStdUseBufferSymbol.Name = "ckbStdUseBufferSymbol"
        Me.ckbStdUseBufferSymbol.Size = New System.Drawing.Size(110, 17)
        Me.ckbStdUseBufferSymbol.TabIndex = 10
        Me.ckbStdUseBufferSymbol.Text = "Use buffer symbol"
        Me.ckbStdUseBufferSymbol.UseVisualStyleBackColor = True
        '
        'cmbStdBufferSymbols
        '
        Me.cmbStdBufferSymbols.FormattingEnabled = True
        Me.cmbStdBufferSymbols.Location = New System.Drawing.Point(149, 113)
        Me.cmbStdBufferSymbols.Name = "cmbStdBufferSymbols"
        Me.cmbStdBufferSymbols.Size = New System.Drawing.Size(186, 21)
        Me.cmbStdBufferSymbols.TabIndex = 2
        '
        'txbStandardBufferHead
        '
        Me.txbStandardBufferHead.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txbStandardBufferHead.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txbStandardBufferHead.Location = New System.Drawing.Point(33, 47)
        Me.txbStandardBufferHead.Name = "txbStandardBufferHead"
        Me.txbStandardBufferHead.ReadOnly = True
        Me.txbStandardBufferHead.Size = New System.Drawing.Size(211, 13)
        Me.txbStandardBufferHead.TabIndex = 9
        Me.txbStandardBufferHead.Text = "Standard buffer"
        '
        'txbUserBufferHead
        '
        Me.txbUserBufferHead.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txbUserBufferHead.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txbUserBufferHead.Location = New System.Drawing.Point(33, 150)
        Me.txbUserBufferHead.Name = "txbUserBufferHead"
        Me.txbUserBufferHead.ReadOnly = True
        Me.txbUserBufferHead.Size = New System.Drawing.Size(211, 13)
        Me.txbUserBufferHead.TabIndex = 8
        Me.txbUserBufferHead.Text = "User buffer"
        '
        'txbPublicBufferHead
        '
        Me.txbPublicBufferHead.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txbPublicBufferHead.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txbPublicBufferHead.Location = New System.Drawing.Point(33, 238)
        Me.txbPublicBufferHead.Name = "txbPublicBufferHead"
        Me.txbPublicBufferHead.ReadOnly = True
        Me.txbPublicBufferHead.Size = New System.Drawing.Size(211, 13)
        Me.txbPublicBufferHead.TabIndex = 7
        Me.txbPublicBufferHead.Text = "Public buffer"
        '
        'lblSelection
        '
        Me.lblSelection.AutoSize = True
        Me.lblSelection.Location = New System.Drawing.Point(8, 21)
        Me.lblSelection.Name = "lblSelection"
        Me.lblSelection.Size = New System.Drawing.Size(239, 13)
        Me.lblSelection.TabIndex = 6
        Me.lblSelection.Text = "Please select the buffer type for this configuration"
        '
        'txbPublicBuffer
        '
        Me.txbPublicBuffer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txbPublicBuffer.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txbPublicBuffer.Location = New System.Drawing.Point(33, 257)
        Me.txbPublicBuffer.Multiline = True
        Me.txbPublicBuffer.Name = "txbPublicBuffer"
        Me.txbPublicBuffer.ReadOnly = True
        Me.txbPublicBuffer.Size = New System.Drawing.Size(443, 42)
        Me.txbPublicBuffer.TabIndex = 5
        '
        'rbtPublicBuffer
        '
        Me.rbtPublicBuffer.AutoSize = True
        Me.rbtPublicBuffer.Location = New System.Drawing.Point(13, 238)
        Me.rbtPublicBuffer.Name = "rbtPublicBuffer"
        Me.rbtPublicBuffer.Size = New System.Drawing.Size(14, 13)
        Me.rbtPublicBuffer.TabIndex = 4
        Me.rbtPublicBuffer.TabStop = True
        Me.rbtPublicBuffer.UseVisualStyleBackColor = True
        '
        'txbUserBuffer
        '
        Me.txbUserBuffer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txbUserBuffer.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txbUserBuffer.Location = New System.Drawing.Point(33, 168)
        Me.txbUserBuffer.Multiline = True
        Me.txbUserBuffer.Name = "txbUserBuffer"
        Me.txbUserBuffer.ReadOnly = True
        Me.txbUserBuffer.Size = New System.Drawing.Size(443, 54)
        Me.txbUserBuffer.TabIndex = 3
        '
        'rbtUserBuffer
        '
        Me.rbtUserBuffer.AutoSize = True
        Me.rbtUserBuffer.Location = New System.Drawing.Point(13, 150)
        Me.rbtUserBuffer.Name = "rbtUserBuffer"
        Me.rbtUserBuffer.Size = New System.Drawing.Size(14, 13)
        Me.rbtUserBuffer.TabIndex = 2
        Me.rbtUserBuffer.TabStop = True
        Me.rbtUserBuffer.UseVisualStyleBackColor = True
        '
        'txbStandardBuffer
        '
        Me.txbStandardBuffer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txbStandardBuffer.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txbStandardBuffer.Location = New System.Drawing.Point(33, 66)
        Me.txbStandardBuffer.Multiline = True
        Me.txbStandardBuffer.Name = "txbStandardBuffer"
        Me.txbStandardBuffer.ReadOnly = True
        Me.txbStandardBuffer.Size = New System.Drawing.Size(443, 43)
        Me.txbStandardBuffer.TabIndex = 1
        '
        'rbtStandardBuffer
        '
        Me.rbtStandardBuffer.AutoSize = True
        Me.rbtStandardBuffer.Location = New System.Drawing.Point(13, 47)
        Me.rbtStandardBuffer.Name = "rbtStandardBuffer"
        Me.rbtStandardBuffer.Size = New System.Drawing.Size(14, 13)
        Me.rbtStandardBuffer.TabIndex = 0
        Me.rbtStandardBuffer.TabStop = True
        Me.rbtStandardBuffer.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(177, 357)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(147, 26)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'frmBufferTypeSelection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(506, 395)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.gpbBufferTypes)
        Me.MaximumSize = New System.Drawing.Size(522, 434)
        Me.MinimumSize = New System.Drawing.Size(522, 434)
        Me.Name = "frmBufferTypeSelection"
        Me.Text = "frmBufferTypeSelection"
        Me.gpbBufferTypes.ResumeLayout(False)
        Me.gpbBufferTypes.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gpbBufferTypes As System.Windows.Forms.GroupBox
    Friend WithEvents lblSelection As System.Windows.Forms.Label
    Friend WithEvents txbPublicBuffer As System.Windows.Forms.TextBox
    Friend WithEvents rbtPublicBuffer As System.Windows.Forms.RadioButton
    Friend WithEvents txbUserBuffer As System.Windows.Forms.TextBox
    Friend WithEvents rbtUserBuffer As System.Windows.Forms.RadioButton
    Friend WithEvents txbStandardBuffer As System.Windows.Forms.TextBox
    Friend WithEvents rbtStandardBuffer As System.Windows.Forms.RadioButton
    Friend WithEvents txbStandardBufferHead As System.Windows.Forms.TextBox
    Friend WithEvents txbUserBufferHead As System.Windows.Forms.TextBox
    Friend WithEvents txbPublicBufferHead As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents cmbStdBufferSymbols As System.Windows.Forms.ComboBox
    Friend WithEvents ckbStdUseBufferSymbol As System.Windows.Forms.CheckBox
    Friend WithEvents ckbPEBUseBufferSymbol As System.Windows.Forms.CheckBox
End Class
