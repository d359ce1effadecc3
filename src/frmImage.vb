' Keeps an off-screen bitmap at data resolution, draws data points on it as small coloured
' squares, and shows a scaled copy in the picture box that the user can export. defineImage sets
' the data size, the square size and the display width. clearImage blanks the bitmap and shows it.
' addDataPoint then paints one square per call, with the colour taken from a hue value. Until
' defineImage runs, the 255 by 255 bitmap and the defaults set in the constructor are used.
#Region " Imports "

Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D

#End Region

Public Class frmImage

#Region " Declarations "

    ''' <summary>
    ''' Reassigned on every redraw and never held between calls.
    ''' </summary>
    Dim GFX As Graphics 'Graphics object of the bmp
    Private _BMP As New Bitmap(255, 255) 'Form bitmap
#End Region

#Region " Properties "

    Private _XMax As Integer
    Private _YMax As Integer
    Private _XPix As Integer
    Private _YPix As Integer
    Private _pbxSizeX As Integer
    Private _pbxSizeY As Integer

#End Region

#Region " Initializing "

    'Constructor
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Defaults match the 255 by 255 bitmap created with the field, with 2 by 2 pixel squares
        ' per point.
        _XMax = 255
        _YMax = 255
        _XPix = 2
        _YPix = 2
        _pbxSizeX = 255
        _pbxSizeY = 255
    End Sub


#End Region

#Region " Form "

    Private Sub frmImage_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try

        Catch ex As Exception
            modLogfile.newLogEvent(Now, EventSeverity.ERRO, "frmImage_Load error: " & ex.Message)
        End Try
        Return
    End Sub

#End Region

#Region " Picturebox "

    Private Sub pbxImage_Click(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles pbxImage.Click

        ' The tooltip shows picture-box pixel coordinates, not data units, so they differ from
        ' data coordinates whenever the display is scaled.
        Me.Cursor = Cursors.Cross

        'Display coordinates
        pbxToolTip.SetToolTip(pbxImage, "X: " & e.X & " Y: " & e.Y & "Color: RGB")

        Return

    End Sub

#End Region

#Region " Image "

    ''' <summary>
    ''' Returns False if any step throws. The fields are already updated by then, so a later
    ''' clearImage or addDataPoint uses the new sizes. Nothing is displayed here; call clearImage to
    ''' show the blank image.
    ''' </summary>
    Friend Function defineImage(ByRef xSize As Integer, ySize As Integer, xPixel As Integer, yPixel As Integer) As Boolean
        Dim myBrush As SolidBrush

        Try
            _XMax = xSize
            _YMax = ySize
            _XPix = xPixel
            _YPix = yPixel

            _BMP = Nothing
            _BMP = New Bitmap(_XMax, _YMax)
            GFX = Graphics.FromImage(_BMP)

            myBrush = New SolidBrush(Color.FromArgb(255, 255, 255, 255))
            GFX.FillRectangle(myBrush, New Rectangle(0, 0, _XMax, _YMax))

            'Adapt new Size of picture box, so heigth always max, correct width
            _pbxSizeX = (255 * xSize) / ySize
            _pbxSizeY = 255
            pbxImage.Width = _pbxSizeX
            lblYMax.Text = ySize
            lblXMax.Text = xSize
            ' Moves the X-max label so it follows the right edge of the resized picture box.
            lblXMax.Location = New Point(58 + _pbxSizeX, lblXMax.Location.Y)

            Return True
        Catch ex As Exception
            modLogfile.newLogEvent(Now, EventSeverity.ERRO, "defineImage error: " & ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' The Bitmap(Image, Size) constructor stretches the source image to the new size. Every
    ''' display copy is made this way, so each copy is a separate bitmap.
    ''' </summary>
    Private Shared Function ResizeImage(ByVal InputImage As Image, ByVal newX As Integer, ByVal newY As Integer) As Image
        Return New Bitmap(InputImage, New Size(newX, newY))
    End Function


    ''' <summary>
    ''' Rebuilds the bitmap at the current _XMax by _YMax. Any points drawn earlier are lost.
    ''' </summary>
    Friend Sub clearImage()
        Dim img As Image
        Dim myBrush As SolidBrush
        Try
            _BMP = Nothing
            _BMP = New Bitmap(_XMax, _YMax)
            GFX = Graphics.FromImage(_BMP)

            myBrush = New SolidBrush(Color.FromArgb(255, 255, 255, 255))
            GFX.FillRectangle(myBrush, New Rectangle(0, 0, _XMax, _YMax))

            img = ResizeImage(_BMP, _pbxSizeX, _pbxSizeY)
            pbxImage.Image = img
        Catch ex As Exception
            modLogfile.newLogEvent(Now, EventSeverity.ERRO, "clearImage error: " & ex.Message)
        End Try
        Return
    End Sub

    ''' <summary>
    ''' X and Y are in data pixels and are not range-checked. A square outside the bitmap is simply
    ''' clipped by GDI+.
    ''' </summary>
    Friend Function addDataPoint(ByVal X As Decimal, ByVal Y As Decimal, HSV_Hue As Decimal) As Boolean
        Dim aColor As Color
        Dim myBrush As SolidBrush
        Dim img As Image

        Try
            GFX = Graphics.FromImage(_BMP)

            ' Maps HSV_Hue from 0 to 100 onto hues from 0 to 270 degrees. For example, 0 gives
            ' pure red (255,0,0). 100 gives 270, so hi is 4 and f is 0.5, and t =
            ' Convert.ToInt32(127.5) = 128 with banker's rounding, giving (128,0,255).
            Dim hue As Double = 2.7 * Convert.ToDouble(HSV_Hue)
            Dim saturation As Double = 1.0
            Dim value As Double = 1.0

            aColor = ColorFromHSV(hue, saturation, value)
            myBrush = New SolidBrush(aColor)

            ' Y is flipped so larger values sit higher, because bitmap rows count down from the
            ' top. The square of _XPix by _YPix pixels has its bottom-left corner at that point, so
            ' Y = 0 fills the last rows.
            GFX.FillRectangle(myBrush, Convert.ToSingle(X), Convert.ToSingle(_YMax - Y - _YPix), _XPix, _YPix)
            myBrush.Dispose()
            GFX.Dispose()
            ' _BMP stays at data resolution, one data unit per pixel. Only a new scaled copy is
            ' shown, and the copy shown before is released.
            img = ResizeImage(_BMP, _pbxSizeX, _pbxSizeY)
            Dim oldImg As Image = pbxImage.Image
            pbxImage.Image = img
            If oldImg IsNot Nothing Then oldImg.Dispose()

            Return True

        Catch ex As Exception
            modLogfile.newLogEvent(Now, EventSeverity.ERRO, "fImage.addDataPoint error: " & ex.Message)
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Standard HSV-to-RGB conversion. hi picks one of six 60-degree sectors, and f is the position
    ''' within that sector.
    ''' </summary>
    Private Function ColorFromHSV(hue As Double, saturation As Double, value As Double) As Color
        Try

            ' VB Mod keeps the sign, so a negative hue gives a negative hi, which ends up in the
            ' Else branch.
            Dim hi As Integer = Convert.ToInt32(Math.Floor(hue / 60)) Mod 6
            Dim f As Double = hue / 60 - Math.Floor(hue / 60)

            value = value * 255
            Dim v As Integer = Convert.ToInt32(value)
            Dim p As Integer = Convert.ToInt32(value * (1.0 - saturation))
            Dim q As Integer = Convert.ToInt32(value * (1.0 - (f * saturation)))
            Dim t As Integer = Convert.ToInt32(value * (1.0 - ((1.0 - f) * saturation)))

            If hi = 0 Then
                Return Color.FromArgb(255, v, t, p)
            ElseIf hi = 1 Then
                Return Color.FromArgb(255, q, v, p)
            ElseIf hi = 2 Then
                Return Color.FromArgb(255, p, v, t)
            ElseIf hi = 3 Then
                Return Color.FromArgb(255, p, q, v)
            ElseIf hi = 4 Then
                Return Color.FromArgb(255, t, p, v)
            Else
                Return Color.FromArgb(255, v, p, q)
            End If
        Catch ex As Exception
            ' Any failure, such as a channel value outside 0 to 255 when saturation or value is
            ' out of range, yields opaque red.
            Return Color.FromArgb(255, 255, 0, 0)
        End Try
    End Function

#End Region

#Region " Buttons "

    'Export of image
    Private Sub btnSaveImage_Click(sender As Object, e As EventArgs) Handles btnSaveImage.Click
        Dim oResult As DialogResult
        Dim TargetFileName As String
        Dim myImgFileFormat As System.Drawing.Imaging.ImageFormat
        Try

            ' This default is always overwritten by the extension check below before anything is
            ' saved.
            myImgFileFormat = ImageFormat.Jpeg

            If IsNothing(pbxImage.Image) Then
                MessageBox.Show("No image to save yet!", DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                oResult = SaveFileDialogImage.ShowDialog()
                If oResult = System.Windows.Forms.DialogResult.OK Then
                    TargetFileName = SaveFileDialogImage.FileName
                    ' The format comes only from the typed extension, compared case-insensitively.
                    ' Any other extension shows an error and saves nothing.
                    Select Case IO.Path.GetExtension(TargetFileName).ToLower
                        Case ".jpg"
                            myImgFileFormat = ImageFormat.Jpeg
                        Case ".png"
                            myImgFileFormat = ImageFormat.Png
                        Case ".bmp"
                            myImgFileFormat = ImageFormat.Bmp
                        Case Else
                            MessageBox.Show("Failed to determine file extension to save!", DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            'Warning: nothing saved
                            Return
                    End Select
                    ' Saves the scaled display copy, so the file has the picture box size rather
                    ' than the data resolution.
                    pbxImage.Image.Save(TargetFileName, myImgFileFormat)
                End If
            End If

        Catch ex As Exception
            modLogfile.newLogEvent(Now, EventSeverity.ERRO, "btnSaveImage error: " & ex.Message)
            MessageBox.Show("Failed to save the image: " & ex.Message, DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

End Class
