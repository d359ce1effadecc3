''' <summary>
''' Asks whether to export one buffer or all of them and reports the choice through ExportThis once
''' OK closes the dialog with DialogResult.OK. The constructor takes the buffer count, and Load
''' fills a combo box with one entry per buffer and labels everything with DisplayBufferText.
''' </summary>
Public Class frmExportPrompt

    Private _BufferNumber As Integer
    ''' <summary>
    ''' -1 means all buffers; any other value is the zero-based combo index, so the entry labelled 1
    ''' gives 0.
    ''' </summary>
    Friend ReadOnly Property ExportThis As Integer

    Public Sub New(BufferNmb As Integer)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _BufferNumber = BufferNmb

    End Sub

    Private Sub frmExportPrompt_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Me.Text = "Export " & DisplayBufferText & "s"
        Me.Icon = DisplayIcon
        rbtExportSingle.Text = "Export this " & DisplayBufferText & ":"
        rbtExportAll.Text = "Export all " & DisplayBufferText & "s"
        fillCmbBox()

    End Sub

    Private Sub fillCmbBox()
        Try
            cmbBuffers.Items.Clear()
            ' Labels run 1 to _BufferNumber while their indexes run from 0; a count of zero or
            ' less adds no entries.
            For i As Integer = 1 To _BufferNumber
                cmbBuffers.Items.Add(DisplayBufferText & " " & CStr(i))
            Next
            ' With no entries nothing is selected and SelectedIndex stays -1, the same value that
            ' means all.
            If _BufferNumber > 0 Then cmbBuffers.SelectedIndex = 0
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
        Try

            If rbtExportAll.Checked Then
                _ExportThis = -1
            Else
                _ExportThis = cmbBuffers.SelectedIndex
            End If

            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()

        Catch ex As Exception

        End Try

    End Sub

End Class
