<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmXYChart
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
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Me.XYChart = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.dgvValuesForX = New System.Windows.Forms.DataGridView()
        CType(Me.XYChart, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvValuesForX, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'XYChart
        '
        ChartArea1.Name = "ChartArea1"
        ChartArea1.AxisX.Minimum = 0
        ChartArea1.AxisX.Maximum = 10
        Me.XYChart.ChartAreas.Add(ChartArea1)
        Me.XYChart.Dock = System.Windows.Forms.DockStyle.Fill
        Me.XYChart.Location = New System.Drawing.Point(0, 0)
        Me.XYChart.Name = "XYChart"
        Me.XYChart.Size = New System.Drawing.Size(644, 221)
        Me.XYChart.TabIndex = 0
        '
        'dgvValuesForX
        '
        Me.dgvValuesForX.AllowUserToAddRows = False
        Me.dgvValuesForX.AllowUserToDeleteRows = False
        Me.dgvValuesForX.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.dgvValuesForX.Location = New System.Drawing.Point(0, 221)
        Me.dgvValuesForX.Name = "dgvValuesForX"
        Me.dgvValuesForX.ReadOnly = True
        Me.dgvValuesForX.Size = New System.Drawing.Size(644, 100)
        Me.dgvValuesForX.TabIndex = 1
        '
        'frmXYChart
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(644, 321)
        Me.Controls.Add(Me.XYChart)
        Me.Controls.Add(Me.dgvValuesForX)
        Me.Name = "frmXYChart"
        Me.Text = "XY graph"
        CType(Me.XYChart, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvValuesForX, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents XYChart As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents dgvValuesForX As System.Windows.Forms.DataGridView
End Class
