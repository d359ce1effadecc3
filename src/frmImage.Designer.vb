<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImage))
        Me.pbxImage = New System.Windows.Forms.PictureBox()
        Me.pbxToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnSaveImage = New System.Windows.Forms.Button()
        Me.lblXAxis = New System.Windows.Forms.Label()
        Me.lblYAxis = New System.Windows.Forms.Label()
        Me.lblZero = New System.Windows.Forms.Label()
        Me.lblYMax = New System.Windows.Forms.Label()
        Me.lblXMax = New System.Windows.Forms.Label()
        Me.SaveFileDialogImage = New System.Windows.Forms.SaveFileDialog()
        CType(Me.pbxImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pbxImage
        '
        Me.pbxImage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.pbxImage.BackColor = System.Drawing.SystemColors.Window
        Me.pbxImage.BackgroundImage = CType(resources.GetObject("pbxImage.BackgroundImage"), System.Drawing.Image)
        Me.pbxImage.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pbxImage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pbxImage.Location = New System.Drawing.Point(71, 12)
        Me.pbxImage.Name = "pbxImage"
        Me.pbxImage.Size = New System.Drawing.Size(450, 255)
        Me.pbxImage.TabIndex = 6
        Me.pbxImage.TabStop = False
        '
        'pbxToolTip
        '
        ' Under Mono a tooltip shows only while its form is the active one, which this form, placed
        ' in the container's tab, never is.
        Me.pbxToolTip.ShowAlways = True
        '
        'btnSaveImage
        '
        Me.btnSaveImage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSaveImage.Location = New System.Drawing.Point(71, 286)
        Me.btnSaveImage.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSaveImage.Name = "btnSaveImage"
        Me.btnSaveImage.Size = New System.Drawing.Size(125, 24)
        Me.btnSaveImage.TabIndex = 7
        Me.btnSaveImage.Text = "Save image as..."
        Me.btnSaveImage.UseVisualStyleBackColor = True
        '
        'lblXAxis
        '
        Me.lblXAxis.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblXAxis.AutoSize = True
        Me.lblXAxis.Location = New System.Drawing.Point(193, 270)
        Me.lblXAxis.Name = "lblXAxis"
        Me.lblXAxis.Size = New System.Drawing.Size(43, 13)
        Me.lblXAxis.TabIndex = 8
        Me.lblXAxis.Text = "X value"
        '
        'lblYAxis
        '
        Me.lblYAxis.AutoSize = True
        Me.lblYAxis.Location = New System.Drawing.Point(22, 127)
        Me.lblYAxis.Name = "lblYAxis"
        Me.lblYAxis.Size = New System.Drawing.Size(43, 13)
        Me.lblYAxis.TabIndex = 9
        Me.lblYAxis.Text = "Y value"
        '
        'lblZero
        '
        Me.lblZero.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblZero.AutoSize = True
        Me.lblZero.Location = New System.Drawing.Point(50, 270)
        Me.lblZero.Name = "lblZero"
        Me.lblZero.Size = New System.Drawing.Size(30, 13)
        Me.lblZero.TabIndex = 10
        Me.lblZero.Text = "0 / 0"
        '
        'lblYMax
        '
        Me.lblYMax.AutoSize = True
        Me.lblYMax.Location = New System.Drawing.Point(35, 9)
        Me.lblYMax.Name = "lblYMax"
        Me.lblYMax.Size = New System.Drawing.Size(25, 13)
        Me.lblYMax.TabIndex = 11
        Me.lblYMax.Text = "255"
        '
        'lblXMax
        '
        Me.lblXMax.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblXMax.AutoSize = True
        Me.lblXMax.Location = New System.Drawing.Point(508, 270)
        Me.lblXMax.Name = "lblXMax"
        Me.lblXMax.Size = New System.Drawing.Size(25, 13)
        Me.lblXMax.TabIndex = 12
        Me.lblXMax.Text = "450"
        '
        'SaveFileDialogImage
        '
        Me.SaveFileDialogImage.Filter = "JPEG Image|*.jpg|Bitmap Image|*.bmp|PNG Image|*.png"
        Me.SaveFileDialogImage.RestoreDirectory = True
        '
        'frmImage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(644, 321)
        Me.Controls.Add(Me.lblXMax)
        Me.Controls.Add(Me.lblYMax)
        Me.Controls.Add(Me.lblZero)
        Me.Controls.Add(Me.lblYAxis)
        Me.Controls.Add(Me.lblXAxis)
        Me.Controls.Add(Me.btnSaveImage)
        Me.Controls.Add(Me.pbxImage)
        Me.Name = "frmImage"
        Me.Text = "frmImage"
        CType(Me.pbxImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pbxImage As System.Windows.Forms.PictureBox
    Friend WithEvents pbxToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents btnSaveImage As System.Windows.Forms.Button
    Friend WithEvents lblXAxis As System.Windows.Forms.Label
    Friend WithEvents lblYAxis As System.Windows.Forms.Label
    Friend WithEvents lblZero As System.Windows.Forms.Label
    Friend WithEvents lblYMax As System.Windows.Forms.Label
    Friend WithEvents lblXMax As System.Windows.Forms.Label
    Friend WithEvents SaveFileDialogImage As System.Windows.Forms.SaveFileDialog
End Class
