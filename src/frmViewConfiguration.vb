''' <summary>
''' Lets the user edit the view settings held in the shared NGTraceConfig and save them. On load,
''' the integer flags in ViewSettings become check box states and the graph Y-axis limits become
''' text, and the check box handlers show, hide or enable the controls that depend on them. Saving
''' runs checkValues, then applyValues copies the controls back into _Config.ViewSettings, and
''' frmControl.writeViewSettings persists them, while Cancel closes without touching _Config.
''' checkValues must run before applyValues, because applyValues converts the limit texts with CDec
''' and relies on them being numeric.
''' </summary>
Public Class frmViewConfiguration
    Private _Config As NGTraceConfig    'this should be a reference to NGTraceConfig in frmControl

    Public Sub New(ByRef NGT As NGTraceConfig)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _Config = NGT
    End Sub

    ''' <summary>
    ''' Each stored flag counts as on when it is greater than zero, so a stored 2 shows as checked
    ''' and is written back as 1 by applyValues.
    ''' </summary>
    Private Sub frmViewConfiguration_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Me.Icon = DisplayIcon
        Me.Text = DisplayName & " view configuration"

        If (_Config.ViewSettings.DataGridTimeOffset > 0) Then
            ckbShowTimeOffsetCol.Checked = True
        Else
            ckbShowTimeOffsetCol.Checked = False
        End If
        ' The enabled state is set here directly because assigning Checked the value it already
        ' has raises no CheckedChanged, so the handler below may not run during load.
        lblOffsetTimeFormat.Enabled = ckbShowTimeOffsetCol.Checked
        cmbOffsetTimeFormat.Enabled = ckbShowTimeOffsetCol.Checked
        ' The stored format is used as a list index, so it must be -1 or a valid index of the
        ' combo box, or the setter throws; Load has no Try around it.
        cmbOffsetTimeFormat.SelectedIndex = _Config.ViewSettings.DataGridTimeOffsetFormat

        If (_Config.ViewSettings.DataGridPCDTime > 0) Then
            ckbShowPCDTimeCol.Checked = True
        Else
            ckbShowPCDTimeCol.Checked = False
        End If

        If (_Config.ViewSettings.DataGridPC_Time > 0) Then
            ckbShowPCTimeCol.Checked = True
        Else
            ckbShowPCTimeCol.Checked = False
        End If

        If (_Config.ViewSettings.GraphY1Override > 0) Then
            ckbDefineY1.Checked = True
        Else
            ckbDefineY1.Checked = False
        End If
        If (_Config.ViewSettings.GraphY1Forced > 0) Then
            ckbForceY1Limits.Checked = True
        Else
            ckbForceY1Limits.Checked = False
        End If
        ' The decimal limits are converted implicitly to text in the current culture, and CDec
        ' reads them back in applyValues.
        txbY1Min.Text = _Config.ViewSettings.GraphY1Min
        txbY1Max.Text = _Config.ViewSettings.GraphY1Max
        ' Called directly for the same reason as the offset controls: CheckedChanged does not fire
        ' when the value is unchanged.
        setGraphY1ConfigVisible(ckbDefineY1.Checked)

        If (_Config.ViewSettings.GraphY2Override > 0) Then
            ckbDefineY2.Checked = True
        Else
            ckbDefineY2.Checked = False
        End If
        If (_Config.ViewSettings.GraphY2Forced > 0) Then
            ckbForceY2Limits.Checked = True
        Else
            ckbForceY2Limits.Checked = False
        End If
        txbY2Min.Text = _Config.ViewSettings.GraphY2Min
        txbY2Max.Text = _Config.ViewSettings.GraphY2Max
        setGraphY2ConfigVisible(ckbDefineY2.Checked)
    End Sub
    ''' <summary>
    ''' The Try swallows any error, so a failure to toggle visibility leaves the controls as they
    ''' were without a message.
    ''' </summary>
    Private Sub ckbDefineY1_CheckedChanged(sender As Object, e As EventArgs) Handles ckbDefineY1.CheckedChanged
        Try
            setGraphY1ConfigVisible(ckbDefineY1.Checked)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The force check box is only hidden, not cleared, so its state is still saved by applyValues
    ''' when the override is off.
    ''' </summary>
    Private Sub setGraphY1ConfigVisible(bVisible As Boolean)
        Try
            txbY1Min.Visible = bVisible
            txbY1Max.Visible = bVisible
            lblY1Min.Visible = bVisible
            lblY1Max.Visible = bVisible
            ckbForceY1Limits.Visible = bVisible
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ckbDefineY2_CheckedChanged(sender As Object, e As EventArgs) Handles ckbDefineY2.CheckedChanged
        setGraphY2ConfigVisible(ckbDefineY2.Checked)
    End Sub
    Private Sub setGraphY2ConfigVisible(ByVal bVisible As Boolean)
        Try
            txbY2Min.Visible = bVisible
            txbY2Max.Visible = bVisible
            lblY2Min.Visible = bVisible
            lblY2Max.Visible = bVisible
            ckbForceY2Limits.Visible = bVisible
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Closing without applyValues leaves _Config exactly as it was loaded.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnSave_Click(sender As Object, e As System.EventArgs) Handles btnSave.Click
        Try
            If checkValues() Then
                applyValues()
                ' The confirmation appears only when the write returns True, but the dialog closes
                ' in both cases.
                If frmControl.writeViewSettings(_Config) Then
                    MessageBox.Show("View settings correcly written to settings file." & vbNewLine & vbNewLine & _
                                    "The new settings will be applied the next time the connection to the PCD is established.", _
                                    "Edit view settings check", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                End If

                ' When checkValues fails, nothing is applied or written and the dialog stays open
                ' for the value to be corrected.
                Me.Close()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Limit texts are tested only when their override box is checked, because applyValues reads
    ''' them only then. Only the numeric form is tested, so a min of 10 with a max of 5 passes.
    ''' </summary>
    Private Function checkValues() As Boolean
        Try
            'graph y1 min & max
            If ckbDefineY1.Checked Then
                If Not IsNumeric(txbY1Min.Text) Then
                    MessageBox.Show("Graph Y1 min value is invalid!" & vbNewLine & vbNewLine & _
                                    "Please correct the value before values can be saved", _
                                    "Value check", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If

                If Not IsNumeric(txbY1Max.Text) Then
                    MessageBox.Show("Graph Y1 max value is invalid!" & vbNewLine & vbNewLine & _
                                    "Please correct the value before values can be saved", _
                                    "Value check", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
            End If

            'graph y2 min & max
            If ckbDefineY2.Checked Then
                If Not IsNumeric(txbY2Min.Text) Then
                    MessageBox.Show("Graph Y2 min value is invalid!" & vbNewLine & vbNewLine & _
                                    "Please correct the value before values can be saved", _
                                    "Value check", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If

                If Not IsNumeric(txbY2Max.Text) Then
                    MessageBox.Show("Graph Y2 max value is invalid!" & vbNewLine & vbNewLine & _
                                    "Please correct the value before values can be saved", _
                                    "Value check", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
            End If
            Return True
        Catch ex As Exception
            ' Any unexpected error is logged and reported as a failed check, so btnSave neither
            ' applies nor writes anything.
            newLogEvent(Now(), EventSeverity.ERRO, "frmViewConfiguration.checkValues error: " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Each check box is stored as 1 or 0 rather than a Boolean, matching the greater-than-zero
    ''' test on load.
    ''' </summary>
    Private Sub applyValues()
        Try
            If ckbShowTimeOffsetCol.Checked Then
                _Config.ViewSettings.DataGridTimeOffset = 1
            Else
                _Config.ViewSettings.DataGridTimeOffset = 0
            End If
            ' SelectedIndex is stored even when the offset column is off, and is -1 if no format
            ' is selected.
            _Config.ViewSettings.DataGridTimeOffsetFormat = cmbOffsetTimeFormat.SelectedIndex

            If ckbShowPCDTimeCol.Checked Then
                _Config.ViewSettings.DataGridPCDTime = 1
            Else
                _Config.ViewSettings.DataGridPCDTime = 0
            End If

            If ckbShowPCTimeCol.Checked Then
                _Config.ViewSettings.DataGridPC_Time = 1
            Else
                _Config.ViewSettings.DataGridPC_Time = 0
            End If

            If ckbDefineY1.Checked Then
                _Config.ViewSettings.GraphY1Override = 1
                ' If CDec throws here, the catch below logs the error and the remaining settings
                ' keep their old values, yet btnSave still goes on to write _Config.
                _Config.ViewSettings.GraphY1Min = CDec(txbY1Min.Text)
                _Config.ViewSettings.GraphY1Max = CDec(txbY1Max.Text)
            Else
                ' With the override off, the old min and max stay in the settings and show up
                ' again when the box is next checked.
                _Config.ViewSettings.GraphY1Override = 0
            End If
            If ckbForceY1Limits.Checked Then
                _Config.ViewSettings.GraphY1Forced = 1
            Else
                _Config.ViewSettings.GraphY1Forced = 0
            End If

            If ckbDefineY2.Checked Then
                _Config.ViewSettings.GraphY2Override = 1
                _Config.ViewSettings.GraphY2Min = CDec(txbY2Min.Text)
                _Config.ViewSettings.GraphY2Max = CDec(txbY2Max.Text)
            Else
                _Config.ViewSettings.GraphY2Override = 0
            End If
            If ckbForceY2Limits.Checked Then
                _Config.ViewSettings.GraphY2Forced = 1
            Else
                _Config.ViewSettings.GraphY2Forced = 0
            End If
        Catch ex As Exception
            newLogEvent(Now(), EventSeverity.ERRO, "frmViewConfiguration.applyValues error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the format label and combo box usable only while the offset column is shown, matching
    ''' what Load sets.
    ''' </summary>
    Private Sub ckbShowTimeOffsetCol_CheckedChanged(sender As Object, e As EventArgs) Handles ckbShowTimeOffsetCol.CheckedChanged
        lblOffsetTimeFormat.Enabled = ckbShowTimeOffsetCol.Checked
        cmbOffsetTimeFormat.Enabled = ckbShowTimeOffsetCol.Checked
    End Sub
End Class
