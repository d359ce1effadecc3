''' <summary>
''' Lets the user choose a Standard, User or Public buffer type and whether a buffer symbol is used,
''' and returns the choice through the three Friend properties once OK sets DialogResult.OK. On
''' load, getBufferDBSymbols fills _BufferSymbols and sorts the symbols by name: public ones set a
''' flag and check their box, user ones set a flag, and the rest fill the standard combo. The radio
''' and checkbox handlers share ShowBufferSymbolSelections, so only the chosen type's controls are
''' enabled. btnOK_Click then reads those controls back into the properties.
''' </summary>
Public Class frmBufferTypeSelection
    Friend Property SelectedBuffer As BufferTypes
    Friend Property UseBufferSymbol As Boolean
    Friend Property BufferSymbol As PCDMedia
    Dim _sFile As String

#Region "form constructor"
    Public Sub New(ByVal sFileName As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me._sFile = sFileName
        ' Defaults give a Standard buffer and a non-null BufferSymbol, which OK keeps if no listed
        ' symbol matches the combo.
        Me.SelectedBuffer = BufferTypes.Standard
        Me.BufferSymbol = New PCDMedia
        ' Both flags start False and only getBufferDBSymbols sets them True.
        _PubEBBufferSymb = False
        _UserBufferSymb = False
    End Sub
#End Region

#Region "load dialog"
    Private Sub frmBufferTypeSelection_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Try
            Me.Icon = DisplayIcon
            Me.Text = DisplayName & " buffer type selection"
            Me.txbStandardBuffer.Text = "This buffer type is used to trace events from an FBox library provided by Belrarex sàrl or SBC AG." & vbCrLf & _
            "To use this buffer, place an FBox from the NG-Trace FBox library in a Fupla file."
            Me.txbUserBuffer.Text = "This buffer type is used to visualize data from your program." & vbCrLf & _
            "To use this buffer, define the Register to visualize in the Buffer Configuration and compile the NG-Trace Configuration."
            Me.txbPublicBuffer.Text = "This buffer type is used to trace events from your PCD IL program." & vbCrLf & _
            "To use this buffer, extend your program by the FB calls for logging your events to the NG-Trace buffer."

            ' Checking ckbStdUseBufferSymbol in code raises its CheckedChanged, so the enable
            ' state is recomputed as the symbols load.
            getBufferDBSymbols()

        Catch ex As Exception

        End Try

    End Sub
#End Region

#Region "get buffer symbols"

    Private _BufferSymbols As List(Of PCDMedia)
    Private _PubEBBufferSymb As Boolean
    Private _UserBufferSymb As Boolean
    Private Sub getBufferDBSymbols()

        Try
            _BufferSymbols = New List(Of PCDMedia)
            ' The list is filled by the call; on False the combo and checkboxes keep their
            ' previous contents and states.
            If getChannelsSymbols(_BufferSymbols) Then
                Me.cmbStdBufferSymbols.Items.Clear()
                For Each p As PCDMedia In _BufferSymbols
                    ' The match is case-sensitive, and the PubEB test comes first, so a name
                    ' containing both markers, e.g. "PubEB_Configurator", counts only as public
                    ' and is not listed.
                    If (p.SymbolName.IndexOf("PubEB") >= 0) Then
                        _PubEBBufferSymb = True
                        Me.ckbPEBUseBufferSymbol.Checked = True
                    ElseIf (p.SymbolName.IndexOf("Configurator") >= 0) Then
                        _UserBufferSymb = True
                    Else
                        Me.cmbStdBufferSymbols.Items.Add(p.SymbolName)
                    End If
                Next
                ' The standard checkbox is checked exactly when at least one standard symbol was
                ' listed.
                If Me.cmbStdBufferSymbols.Items.Count > 0 Then
                    Me.ckbStdUseBufferSymbol.Checked = True
                Else
                    Me.ckbStdUseBufferSymbol.Checked = False
                End If
            End If
            ' Selecting the first entry gives OK a SelectedItem to match against _BufferSymbols.
            If Me.cmbStdBufferSymbols.Items.Count > 0 Then
                Me.cmbStdBufferSymbols.SelectedIndex = 0
            End If
        Catch ex As Exception
        End Try

    End Sub

#End Region

#Region "OK button"

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Try

            If Me.rbtStandardBuffer.Checked = True Then
                Me.SelectedBuffer = BufferTypes.Standard
                Me.UseBufferSymbol = Me.ckbStdUseBufferSymbol.Checked
                For Each p As PCDMedia In _BufferSymbols
                    ' The comparison ignores case, and the loop has no Exit, so if several symbols
                    ' match, the last one wins.
                    If String.Compare(p.SymbolName, Me.cmbStdBufferSymbols.SelectedItem, True) = 0 Then
                        BufferSymbol = p
                    End If
                Next
            ElseIf Me.rbtUserBuffer.Checked = True Then
                Me.SelectedBuffer = BufferTypes.User
                ' A User buffer never uses a symbol, whatever _UserBufferSymb holds.
                Me.UseBufferSymbol = False
            ElseIf Me.rbtPublicBuffer.Checked = True Then
                Me.SelectedBuffer = BufferTypes.[Public]
                Me.UseBufferSymbol = Me.ckbPEBUseBufferSymbol.Checked
                ' This only informs: the dialog still closes with OK and UseBufferSymbol stays
                ' True.
                If (Me.ckbPEBUseBufferSymbol.Checked = True And _PubEBBufferSymb = False) Then
                    MessageBox.Show("You have selected the option 'Use buffer symbol' for a Public Event Buffer, but the symbol is not yet declared in the project." & _
                                    vbCrLf & vbCrLf & _
                                    "Please rebuild the PG5 project before going online with " & DisplayName & ".", _
                                    DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                ' With no radio button checked, the dialog stays open and the properties are left
                ' unchanged.
                MessageBox.Show("Please select the buffer type for this configuration!", DisplayName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()

        Catch ex As Exception
            ' Close is skipped on error, so the dialog stays open after the failure is logged.
            newLogEvent(Now, EventSeverity.ERRO, "frmBufferTypeSelection.btnOK_Click error: " & ex.Message)
        End Try

    End Sub

#End Region

#Region "selct the buffer symbol"

    ''' <summary>
    ''' One handler serves all three radios. It runs for both the button being unchecked and the one
    ''' being checked, which is harmless because it reads only the current state.
    ''' </summary>
    Private Sub rbtStandardBuffer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtPublicBuffer.CheckedChanged, rbtStandardBuffer.CheckedChanged, rbtUserBuffer.CheckedChanged
        Try
            ShowBufferSymbolSelections()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ShowBufferSymbolSelections()

        Try

            ' If no radio button is checked, every control keeps its current Enabled value.
            If Me.rbtStandardBuffer.Checked = True Then
                If cmbStdBufferSymbols.Items.Count > 0 Then
                    ckbStdUseBufferSymbol.Enabled = True
                    If ckbStdUseBufferSymbol.Checked Then
                        Me.cmbStdBufferSymbols.Enabled = True
                    Else
                        Me.cmbStdBufferSymbols.Enabled = False
                    End If
                Else
                    ckbStdUseBufferSymbol.Enabled = False
                    Me.cmbStdBufferSymbols.Enabled = False
                End If
                Me.ckbPEBUseBufferSymbol.Enabled = False
            ElseIf Me.rbtUserBuffer.Checked = True Then
                Me.ckbStdUseBufferSymbol.Enabled = False
                Me.cmbStdBufferSymbols.Enabled = False
                Me.ckbPEBUseBufferSymbol.Enabled = False
            ElseIf Me.rbtPublicBuffer.Checked = True Then
                Me.ckbStdUseBufferSymbol.Enabled = False
                Me.cmbStdBufferSymbols.Enabled = False
                Me.ckbPEBUseBufferSymbol.Enabled = True
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Re-running the layout makes the combo's Enabled state follow this checkbox while Standard is
    ''' selected.
    ''' </summary>
    Private Sub ckbStdUseBufferSymbol_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbStdUseBufferSymbol.CheckedChanged
        Try
            ShowBufferSymbolSelections()
        Catch ex As Exception

        End Try
    End Sub
#End Region

End Class
