<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditOnline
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
        Me.gpbEditOnline = New System.Windows.Forms.GroupBox()
        Me.btnWrite = New System.Windows.Forms.Button()
        Me.lblEdit = New System.Windows.Forms.Label()
        Me.lblOnline = New System.Windows.Forms.Label()
        Me.txbNewValue = New System.Windows.Forms.TextBox()
        Me.txbOnlineValue = New System.Windows.Forms.TextBox()
        Me.RefreshTimer = New System.Windows.Forms.Timer(Me.components)
        Me.gpbEditOnline.SuspendLayout()
        Me.SuspendLayout()
        '
        'gpbEditOnline
        '
        Me.gpbEditOnline.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gpbEditOnline.Controls.Add(Me.btnWrite)
        Me.gpbEditOnline.Controls.Add(Me.lblEdit)
        Me.gpbEditOnline.Controls.Add(Me.lblOnline)
        Me.gpbEditOnline.Controls.Add(Me.txbNewValue)
        Me.gpbEditOnline.Controls.Add(Me.txbOnlineValue)
        Me.gpbEditOnline.Location = New System.Drawing.Point(13, 13)
        Me.gpbEditOnline.Name = "gpbEditOnline"
        Me.gpbEditOnline.Size = New System.Drawing.Size(259, 76)
        Me.gpbEditOnline.TabIndex = 0
        Me.gpbEditOnline.TabStop = False
        Me.gpbEditOnline.Text = "Edit online Data"
        '
        'btnWrite
        '
        Me.btnWrite.Location = New System.Drawing.Point(164, 43)
        Me.btnWrite.Name = "btnWrite"
        Me.btnWrite.Size = New System.Drawing.Size(89, 23)
        Me.btnWrite.TabIndex = 2
        Me.btnWrite.Text = "Write"
        Me.btnWrite.UseVisualStyleBackColor = True
        '
        'lblEdit
        '
        Me.lblEdit.AutoSize = True
        Me.lblEdit.Location = New System.Drawing.Point(6, 48)
        Me.lblEdit.Name = "lblEdit"
        Me.lblEdit.Size = New System.Drawing.Size(54, 13)
        Me.lblEdit.TabIndex = 3
        Me.lblEdit.Text = "Edit value"
        '
        'lblOnline
        '
        Me.lblOnline.AutoSize = True
        Me.lblOnline.Location = New System.Drawing.Point(6, 22)
        Me.lblOnline.Name = "lblOnline"
        Me.lblOnline.Size = New System.Drawing.Size(66, 13)
        Me.lblOnline.TabIndex = 2
        Me.lblOnline.Text = "Online value"
        '
        'txbNewValue
        '
        Me.txbNewValue.Location = New System.Drawing.Point(79, 45)
        Me.txbNewValue.Name = "txbNewValue"
        Me.txbNewValue.Size = New System.Drawing.Size(79, 20)
        Me.txbNewValue.TabIndex = 1
        '
        'txbOnlineValue
        '
        Me.txbOnlineValue.Location = New System.Drawing.Point(79, 19)
        Me.txbOnlineValue.Name = "txbOnlineValue"
        Me.txbOnlineValue.ReadOnly = True
        Me.txbOnlineValue.Size = New System.Drawing.Size(79, 20)
        Me.txbOnlineValue.TabIndex = 0
        Me.txbOnlineValue.TabStop = False
        '
        'RefreshTimer
        '
        Me.RefreshTimer.Interval = 1000
        '
        'frmEditOnline
        '
        Me.AcceptButton = Me.btnWrite
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 99)
        Me.Controls.Add(Me.gpbEditOnline)
        Me.Name = "frmEditOnline"
        Me.Text = "Edit Online Data"
        Me.gpbEditOnline.ResumeLayout(False)
        Me.gpbEditOnline.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gpbEditOnline As System.Windows.Forms.GroupBox
    Friend WithEvents btnWrite As System.Windows.Forms.Button
    Friend WithEvents lblEdit As System.Windows.Forms.Label
    Friend WithEvents lblOnline As System.Windows.Forms.Label
    Friend WithEvents txbNewValue As System.Windows.Forms.TextBox
    Friend WithEvents txbOnlineValue As System.Windows.Forms.TextBox
    Friend WithEvents RefreshTimer As System.Windows.Forms.Timer

End Class
