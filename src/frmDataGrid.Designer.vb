<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDataGrid
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.dgvValues = New System.Windows.Forms.DataGridView()
        Me.lblSelectBuffer = New System.Windows.Forms.Label()
        Me.cmbBuffer = New System.Windows.Forms.ComboBox()
        Me.mnuCell = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CellInfoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblBufferStartReason = New System.Windows.Forms.Label()
        Me.txbFilterText = New System.Windows.Forms.TextBox()
        Me.cmbFilterCol = New System.Windows.Forms.ComboBox()
        Me.btnFilterApply = New System.Windows.Forms.Button()
        Me.lblFilterState = New System.Windows.Forms.Label()
        Me.cmbFilterMethod = New System.Windows.Forms.ComboBox()
        CType(Me.dgvValues, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuCell.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgvValues
        '
        Me.dgvValues.AllowUserToAddRows = False
        Me.dgvValues.AllowUserToDeleteRows = False
        Me.dgvValues.AllowUserToResizeRows = False
        Me.dgvValues.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvValues.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvValues.Location = New System.Drawing.Point(12, 33)
        Me.dgvValues.MultiSelect = False
        Me.dgvValues.Name = "dgvValues"
        Me.dgvValues.ReadOnly = True
        Me.dgvValues.RowHeadersVisible = False
        Me.dgvValues.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgvValues.ShowCellToolTips = False
        Me.dgvValues.ShowEditingIcon = False
        Me.dgvValues.Size = New System.Drawing.Size(791, 275)
        Me.dgvValues.TabIndex = 8
        '
        'lblSelectBuffer
        '
        Me.lblSelectBuffer.AutoSize = True
        Me.lblSelectBuffer.Location = New System.Drawing.Point(12, 9)
        Me.lblSelectBuffer.Name = "lblSelectBuffer"
        Me.lblSelectBuffer.Size = New System.Drawing.Size(82, 13)
        Me.lblSelectBuffer.TabIndex = 0
        Me.lblSelectBuffer.Text = "Buffer to display"
        '
        'cmbBuffer
        '
        Me.cmbBuffer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBuffer.FormattingEnabled = True
        Me.cmbBuffer.Location = New System.Drawing.Point(100, 6)
        Me.cmbBuffer.Name = "cmbBuffer"
        Me.cmbBuffer.Size = New System.Drawing.Size(107, 21)
        Me.cmbBuffer.TabIndex = 1
        '
        'mnuCell
        '
        Me.mnuCell.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CellInfoToolStripMenuItem})
        Me.mnuCell.Name = "mnuCell"
        Me.mnuCell.Size = New System.Drawing.Size(138, 26)
        '
        'CellInfoToolStripMenuItem
        '
        Me.CellInfoToolStripMenuItem.Font = New System.Drawing.Font("Courier New", 9.0!)
        Me.CellInfoToolStripMenuItem.Name = "CellInfoToolStripMenuItem"
        Me.CellInfoToolStripMenuItem.Size = New System.Drawing.Size(137, 22)
        Me.CellInfoToolStripMenuItem.Text = "Cell info"
        '
        'lblBufferStartReason
        '
        Me.lblBufferStartReason.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblBufferStartReason.AutoSize = True
        Me.lblBufferStartReason.ForeColor = System.Drawing.Color.Blue
        Me.lblBufferStartReason.Location = New System.Drawing.Point(699, 9)
        Me.lblBufferStartReason.Name = "lblBufferStartReason"
        Me.lblBufferStartReason.Size = New System.Drawing.Size(104, 13)
        Me.lblBufferStartReason.TabIndex = 7
        Me.lblBufferStartReason.Text = "lblBufferStartReason"
        Me.lblBufferStartReason.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txbFilterText
        '
        Me.txbFilterText.Location = New System.Drawing.Point(342, 6)
        Me.txbFilterText.Name = "txbFilterText"
        Me.txbFilterText.Size = New System.Drawing.Size(79, 20)
        Me.txbFilterText.TabIndex = 3
        Me.txbFilterText.Text = "Filter string"
        '
        'cmbFilterCol
        '
        Me.cmbFilterCol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFilterCol.FormattingEnabled = True
        Me.cmbFilterCol.Location = New System.Drawing.Point(427, 6)
        Me.cmbFilterCol.Name = "cmbFilterCol"
        Me.cmbFilterCol.Size = New System.Drawing.Size(87, 21)
        Me.cmbFilterCol.TabIndex = 4
        '
        'btnFilterApply
        '
        Me.btnFilterApply.Location = New System.Drawing.Point(519, 6)
        Me.btnFilterApply.Name = "btnFilterApply"
        Me.btnFilterApply.Size = New System.Drawing.Size(54, 21)
        Me.btnFilterApply.TabIndex = 5
        Me.btnFilterApply.Text = "Apply"
        Me.btnFilterApply.UseVisualStyleBackColor = True
        '
        'lblFilterState
        '
        Me.lblFilterState.AutoSize = True
        Me.lblFilterState.ForeColor = System.Drawing.Color.Blue
        Me.lblFilterState.Location = New System.Drawing.Point(579, 10)
        Me.lblFilterState.Name = "lblFilterState"
        Me.lblFilterState.Size = New System.Drawing.Size(58, 13)
        Me.lblFilterState.TabIndex = 6
        Me.lblFilterState.Text = "Not filtered"
        Me.lblFilterState.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbFilterMethod
        '
        Me.cmbFilterMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFilterMethod.FormattingEnabled = True
        Me.cmbFilterMethod.Items.AddRange(New Object() {"Match", "Content"})
        Me.cmbFilterMethod.Location = New System.Drawing.Point(249, 6)
        Me.cmbFilterMethod.Name = "cmbFilterMethod"
        Me.cmbFilterMethod.Size = New System.Drawing.Size(87, 21)
        Me.cmbFilterMethod.TabIndex = 2
        '
        'frmDataGrid
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(834, 321)
        Me.Controls.Add(Me.cmbFilterMethod)
        Me.Controls.Add(Me.lblFilterState)
        Me.Controls.Add(Me.btnFilterApply)
        Me.Controls.Add(Me.cmbFilterCol)
        Me.Controls.Add(Me.txbFilterText)
        Me.Controls.Add(Me.lblBufferStartReason)
        Me.Controls.Add(Me.cmbBuffer)
        Me.Controls.Add(Me.lblSelectBuffer)
        Me.Controls.Add(Me.dgvValues)
        Me.Name = "frmDataGrid"
        Me.Text = "frmDataGrid"
        CType(Me.dgvValues, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuCell.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgvValues As System.Windows.Forms.DataGridView
    Friend WithEvents lblSelectBuffer As System.Windows.Forms.Label
    Friend WithEvents cmbBuffer As System.Windows.Forms.ComboBox
    Friend WithEvents mnuCell As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CellInfoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblBufferStartReason As System.Windows.Forms.Label
    Friend WithEvents txbFilterText As System.Windows.Forms.TextBox
    Friend WithEvents cmbFilterCol As System.Windows.Forms.ComboBox
    Friend WithEvents btnFilterApply As System.Windows.Forms.Button
    Friend WithEvents lblFilterState As System.Windows.Forms.Label
    Friend WithEvents cmbFilterMethod As System.Windows.Forms.ComboBox

End Class
