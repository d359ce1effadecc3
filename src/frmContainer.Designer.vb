<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmContainer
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
        Me.TabCtrlGraphs = New System.Windows.Forms.TabControl()
        Me.TabDataGrid = New System.Windows.Forms.TabPage()
        Me.TabXYGraph = New System.Windows.Forms.TabPage()
        Me.TabImage = New System.Windows.Forms.TabPage()
        Me.lblContainerName = New System.Windows.Forms.Label()
        Me.txbContainerName = New System.Windows.Forms.TextBox()
        Me.SaveFileDialogExport = New System.Windows.Forms.SaveFileDialog()
        Me.txbBufferNbr = New System.Windows.Forms.TextBox()
        Me.lblBufferCount = New System.Windows.Forms.Label()
        Me.OpenImportFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.lblRemanentBuffer = New System.Windows.Forms.Label()
        Me.cmbRemanentBuffer = New System.Windows.Forms.ComboBox()
        Me.btnSetCurrentBufferRemanent = New System.Windows.Forms.Button()
        Me.lblBufferNbr = New System.Windows.Forms.Label()
        Me.TabCtrlGraphs.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabCtrlGraphs
        '
        Me.TabCtrlGraphs.AllowDrop = True
        Me.TabCtrlGraphs.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabCtrlGraphs.Controls.Add(Me.TabDataGrid)
        Me.TabCtrlGraphs.Controls.Add(Me.TabXYGraph)
        Me.TabCtrlGraphs.Controls.Add(Me.TabImage)
        Me.TabCtrlGraphs.Location = New System.Drawing.Point(12, 36)
        Me.TabCtrlGraphs.Name = "TabCtrlGraphs"
        Me.TabCtrlGraphs.SelectedIndex = 0
        Me.TabCtrlGraphs.Size = New System.Drawing.Size(740, 358)
        Me.TabCtrlGraphs.TabIndex = 4
        '
        'TabDataGrid
        '
        Me.TabDataGrid.Location = New System.Drawing.Point(4, 22)
        Me.TabDataGrid.Name = "TabDataGrid"
        Me.TabDataGrid.Padding = New System.Windows.Forms.Padding(3)
        Me.TabDataGrid.Size = New System.Drawing.Size(732, 332)
        Me.TabDataGrid.TabIndex = 0
        Me.TabDataGrid.Text = "Data grid"
        Me.TabDataGrid.UseVisualStyleBackColor = True
        '
        'TabXYGraph
        '
        Me.TabXYGraph.Location = New System.Drawing.Point(4, 22)
        Me.TabXYGraph.Name = "TabXYGraph"
        Me.TabXYGraph.Padding = New System.Windows.Forms.Padding(3)
        Me.TabXYGraph.Size = New System.Drawing.Size(732, 332)
        Me.TabXYGraph.TabIndex = 1
        Me.TabXYGraph.Text = "XY graph"
        Me.TabXYGraph.UseVisualStyleBackColor = True
        '
        'TabImage
        '
        Me.TabImage.Location = New System.Drawing.Point(4, 22)
        Me.TabImage.Name = "TabImage"
        Me.TabImage.Size = New System.Drawing.Size(732, 332)
        Me.TabImage.TabIndex = 2
        Me.TabImage.Text = "Image"
        Me.TabImage.UseVisualStyleBackColor = True
        '
        'lblContainerName
        '
        Me.lblContainerName.AutoSize = True
        Me.lblContainerName.Location = New System.Drawing.Point(12, 9)
        Me.lblContainerName.Name = "lblContainerName"
        Me.lblContainerName.Size = New System.Drawing.Size(38, 13)
        Me.lblContainerName.TabIndex = 5
        Me.lblContainerName.Text = "Name:"
        '
        'txbContainerName
        '
        Me.txbContainerName.Enabled = False
        Me.txbContainerName.Location = New System.Drawing.Point(56, 6)
        Me.txbContainerName.Name = "txbContainerName"
        Me.txbContainerName.Size = New System.Drawing.Size(268, 20)
        Me.txbContainerName.TabIndex = 6
        '
        'SaveFileDialogExport
        '
        Me.SaveFileDialogExport.Filter = "Excel file|*.xlsx"
        Me.SaveFileDialogExport.RestoreDirectory = True
        '
        'txbBufferNbr
        '
        Me.txbBufferNbr.Enabled = False
        Me.txbBufferNbr.Location = New System.Drawing.Point(430, 6)
        Me.txbBufferNbr.Name = "txbBufferNbr"
        Me.txbBufferNbr.Size = New System.Drawing.Size(34, 20)
        Me.txbBufferNbr.TabIndex = 8
        '
        'lblBufferCount
        '
        Me.lblBufferCount.AutoSize = True
        Me.lblBufferCount.Location = New System.Drawing.Point(330, 9)
        Me.lblBufferCount.Name = "lblBufferCount"
        Me.lblBufferCount.Size = New System.Drawing.Size(94, 13)
        Me.lblBufferCount.TabIndex = 7
        Me.lblBufferCount.Text = "Number of buffers:"
        '
        'OpenImportFileDialog
        '
        Me.OpenImportFileDialog.FileName = "ImportFile"
        Me.OpenImportFileDialog.Filter = "Excel file|*.xlsx"
        Me.OpenImportFileDialog.RestoreDirectory = True
        Me.OpenImportFileDialog.ShowReadOnly = True
        '
        'lblRemanentBuffer
        '
        Me.lblRemanentBuffer.AutoSize = True
        Me.lblRemanentBuffer.Enabled = False
        Me.lblRemanentBuffer.Location = New System.Drawing.Point(470, 9)
        Me.lblRemanentBuffer.Name = "lblRemanentBuffer"
        Me.lblRemanentBuffer.Size = New System.Drawing.Size(89, 13)
        Me.lblRemanentBuffer.TabIndex = 9
        Me.lblRemanentBuffer.Text = "Remanent buffer:"
        Me.lblRemanentBuffer.Visible = False
        '
        'cmbRemanentBuffer
        '
        Me.cmbRemanentBuffer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRemanentBuffer.Enabled = False
        Me.cmbRemanentBuffer.FormattingEnabled = True
        Me.cmbRemanentBuffer.Items.AddRange(New Object() {"First", "Last"})
        Me.cmbRemanentBuffer.Location = New System.Drawing.Point(567, 6)
        Me.cmbRemanentBuffer.Name = "cmbRemanentBuffer"
        Me.cmbRemanentBuffer.Size = New System.Drawing.Size(93, 21)
        Me.cmbRemanentBuffer.TabIndex = 10
        Me.cmbRemanentBuffer.Visible = False
        '
        'btnSetCurrentBufferRemanent
        '
        Me.btnSetCurrentBufferRemanent.Enabled = False
        Me.btnSetCurrentBufferRemanent.Location = New System.Drawing.Point(666, 4)
        Me.btnSetCurrentBufferRemanent.Name = "btnSetCurrentBufferRemanent"
        Me.btnSetCurrentBufferRemanent.Size = New System.Drawing.Size(82, 23)
        Me.btnSetCurrentBufferRemanent.TabIndex = 11
        Me.btnSetCurrentBufferRemanent.Text = "Set current"
        Me.btnSetCurrentBufferRemanent.UseVisualStyleBackColor = True
        Me.btnSetCurrentBufferRemanent.Visible = False
        '
        'lblBufferNbr
        '
        Me.lblBufferNbr.AutoSize = True
        Me.lblBufferNbr.Location = New System.Drawing.Point(442, 9)
        Me.lblBufferNbr.Name = "lblBufferNbr"
        Me.lblBufferNbr.Size = New System.Drawing.Size(10, 13)
        Me.lblBufferNbr.TabIndex = 12
        Me.lblBufferNbr.Text = " "
        '
        'frmContainer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(762, 404)
        Me.Controls.Add(Me.lblBufferNbr)
        Me.Controls.Add(Me.btnSetCurrentBufferRemanent)
        Me.Controls.Add(Me.cmbRemanentBuffer)
        Me.Controls.Add(Me.lblRemanentBuffer)
        Me.Controls.Add(Me.txbBufferNbr)
        Me.Controls.Add(Me.lblBufferCount)
        Me.Controls.Add(Me.txbContainerName)
        Me.Controls.Add(Me.lblContainerName)
        Me.Controls.Add(Me.TabCtrlGraphs)
        Me.Name = "frmContainer"
        Me.Text = "frmContainer"
        Me.TabCtrlGraphs.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TabCtrlGraphs As System.Windows.Forms.TabControl
    Friend WithEvents TabDataGrid As System.Windows.Forms.TabPage
    Friend WithEvents TabXYGraph As System.Windows.Forms.TabPage
    Friend WithEvents TabImage As System.Windows.Forms.TabPage
    Friend WithEvents lblContainerName As System.Windows.Forms.Label
    Friend WithEvents txbContainerName As System.Windows.Forms.TextBox
    Friend WithEvents SaveFileDialogExport As System.Windows.Forms.SaveFileDialog
    Friend WithEvents txbBufferNbr As System.Windows.Forms.TextBox
    Friend WithEvents lblBufferCount As System.Windows.Forms.Label
    Friend WithEvents OpenImportFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents lblRemanentBuffer As System.Windows.Forms.Label
    Friend WithEvents cmbRemanentBuffer As System.Windows.Forms.ComboBox
    Friend WithEvents btnSetCurrentBufferRemanent As System.Windows.Forms.Button
    Friend WithEvents lblBufferNbr As System.Windows.Forms.Label

End Class
