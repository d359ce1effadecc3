''' <summary>
''' Lets the user watch and overwrite one register-like value, held as a PCDMedia passed to the
''' constructor. RefreshTimer, started on Load and stopped on Closing, polls on each tick: while
''' frmControl reports a trace Running or Paused, it reads the value through
''' frmControl.readDataRegister and enables the Write button; otherwise it shows "-" and disables
''' writing. Write checks the typed text with checkInt32Value, then hands the integer to
''' frmControl.writeDataRegister and shows an error box if that returns False.
''' </summary>
Public Class frmEditOnline

    Private _bRefreshing As Boolean
    Private _PCDMedia As PCDMedia

    Public Sub New(Reg As PCDMedia)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _PCDMedia = Reg

    End Sub

    Private Sub frmEditOnline_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            ' Stops polling so no tick reads the register while the form is being closed.
            RefreshTimer.Enabled = False
        Catch ex As Exception
            newLogEvent(Now(), EventSeverity.ERRO, "frmEditOnline_Closing error: " & ex.Message)
        End Try
    End Sub

    Private Sub frmEditOnline_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Me.Icon = DisplayIcon

        RefreshTimer.Enabled = True

    End Sub


    Private Sub btnWrite_Click(sender As System.Object, e As System.EventArgs) Handles btnWrite.Click
        Try
            If checkInt32Value(txbNewValue.Text) Then
                ' A valid value that the write call rejects gets its own message, naming the
                ' target's FullAddress.
                If Not frmControl.writeDataRegister(_PCDMedia, CInt(txbNewValue.Text)) Then
                    MessageBox.Show("The value could not be written to " & _PCDMedia.FullAddress & ".", DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Else
                MessageBox.Show("Please specify a valid integer value to write.", DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Function checkInt32Value(sVal As String) As Boolean
        Dim result As Boolean
        Try
            ' IsNumeric also accepts decimals such as "2.5", which pass here; CInt in
            ' btnWrite_Click then rounds to even, giving 2.
            If (sVal.Length > 0) And IsNumeric(sVal) Then
                ' Both bounds are strict, so "2147483647" and "-2147483648" themselves are
                ' rejected, while "2147483646" passes.
                If CDbl(sVal) > System.Int32.MinValue And CDbl(sVal) < System.Int32.MaxValue Then
                    Return True
                End If
            End If
            result = False
        Catch ex As Exception
            newLogEvent(Now(), EventSeverity.ERRO, "checkInt32Value error: " & ex.Message)
            Return False
        End Try
        Return result
    End Function

    Private Sub RefreshTimer_Tick(sender As System.Object, e As System.EventArgs) Handles RefreshTimer.Tick
        Try

            If Me._bRefreshing = False Then Me._bRefreshing = True
            ' Paused counts as online as well, so the value keeps refreshing and stays writable
            ' during a pause.
            If (frmControl.TraceStatus = frmControl.TraceStatuses.Running Or frmControl.TraceStatus = frmControl.TraceStatuses.Paused) Then
                setGUI(True)
                Me.txbOnlineValue.Text = frmControl.readDataRegister(_PCDMedia)
            Else
                setGUI(False)
            End If

            Me._bRefreshing = False
        Catch ex As Exception
            newLogEvent(Now(), EventSeverity.ERRO, "RefreshTimer_Tick error: " & ex.Message)
            Me._bRefreshing = False
        End Try

    End Sub

    Private Sub setGUI(bEnabled As Boolean)

        Try
            If bEnabled Then
                Me.btnWrite.Enabled = True
            Else
                Me.btnWrite.Enabled = False
                ' The "-" placeholder replaces the last read value, so a stale reading is not
                ' shown while offline.
                Me.txbOnlineValue.Text = "-"
            End If

        Catch ex As Exception
            newLogEvent(Now(), EventSeverity.ERRO, "setGUIDisabled error: " & ex.Message)
        End Try

    End Sub

End Class
