''' <summary>
''' Dialog that asks whether to clear every buffer or keep a single one. The constructor stores the
''' buffer count and the clear-all default, Load labels the controls and fills the combo with one
''' entry per buffer, and OK stores the choice in KeepThis before closing with an OK result.
''' KeepThis stays -2 unless OK is clicked while Keep is selected.
''' </summary>
Public Class frmClearPrompt
    Private _BufferNumber As Integer                                'Number of buffers passed


    ''' <summary>
    ''' BufferNmb is the number of buffers (elements) to display on the prompt
    ''' </summary>
    Sub New(ByVal BufferNmb As Integer)
        InitializeComponent()

        _BufferNumber = BufferNmb
        _KeepThis = -2                          'Default behavior is clear all buffers.
    End Sub
    Private Sub frmClearPrompt_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Clear " & DisplayBufferText & "s"
        Me.Icon = DisplayIcon
        rbtKeep.Text = "Keep this " & DisplayBufferText & ":"
        rbtClearAll.Text = "Clear all " & DisplayBufferText & "s"
        fillCmbBox()
    End Sub

    Private Sub fillCmbBox()
        Try
            cmbBuffers.Items.Clear()
            For idx As Integer = 1 To _BufferNumber
                cmbBuffers.Items.Add(DisplayBufferText & " " & idx)
            Next

            ' With zero buffers the combo is empty and nothing is selected, so SelectedIndex stays
            ' -1.
            If _BufferNumber > 0 Then cmbBuffers.SelectedIndex = 0

        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If rbtClearAll.Checked Then
            'All buffers
            _KeepThis = -2
        Else
            ' SelectedIndex is zero based, so the entry ending in 3 yields 2, and an empty combo
            ' yields -1.
            _KeepThis = cmbBuffers.SelectedIndex
        End If
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub


    ''' <summary>
    ''' Handles both radio buttons, so the combo is enabled only while Keep is checked.
    ''' </summary>
    Private Sub rbtKeep_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtClearAll.CheckedChanged, rbtKeep.CheckedChanged
        Try
            cmbBuffers.Enabled = rbtKeep.Checked
        Catch ex As Exception

        End Try
    End Sub


    Friend ReadOnly Property KeepThis() As Integer     'zero based: returns -2 for clear all
        Get
            Return _KeepThis
        End Get
    End Property
    Private _KeepThis As Integer
End Class
