<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmCrypto
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCrypto))
        Me.btnUncryptOne = New System.Windows.Forms.Button()
        Me.btnCryptOne = New System.Windows.Forms.Button()
        Me.ImgList = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'btnUncryptOne
        '
        Me.btnUncryptOne.Enabled = False
        Me.btnUncryptOne.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnUncryptOne.ImageKey = "openfile.bmp"
        Me.btnUncryptOne.ImageList = Me.ImgList
        Me.btnUncryptOne.Location = New System.Drawing.Point(38, 108)
        Me.btnUncryptOne.Name = "btnUncryptOne"
        Me.btnUncryptOne.Size = New System.Drawing.Size(115, 45)
        Me.btnUncryptOne.TabIndex = 8
        Me.btnUncryptOne.Text = "Browse Binary || "
        Me.btnUncryptOne.UseVisualStyleBackColor = True
        '
        'btnCryptOne
        '
        Me.btnCryptOne.Enabled = False
        Me.btnCryptOne.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCryptOne.ImageKey = "openfile.bmp"
        Me.btnCryptOne.ImageList = Me.ImgList
        Me.btnCryptOne.Location = New System.Drawing.Point(38, 23)
        Me.btnCryptOne.Name = "btnCryptOne"
        Me.btnCryptOne.Size = New System.Drawing.Size(115, 45)
        Me.btnCryptOne.TabIndex = 7
        Me.btnCryptOne.Text = "Browse ASCII ||"
        Me.btnCryptOne.UseVisualStyleBackColor = True
        '
        'ImgList
        '
        Me.ImgList.ImageStream = CType(resources.GetObject("ImgList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgList.TransparentColor = System.Drawing.Color.Transparent
        Me.ImgList.Images.SetKeyName(0, "openfile.bmp")
        '
        'frmCrypto
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(197, 173)
        Me.Controls.Add(Me.btnUncryptOne)
        Me.Controls.Add(Me.btnCryptOne)
        Me.Name = "frmCrypto"
        Me.Text = "Crypto"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnUncryptOne As System.Windows.Forms.Button
    Friend WithEvents btnCryptOne As System.Windows.Forms.Button
    Friend WithEvents ImgList As System.Windows.Forms.ImageList
End Class
