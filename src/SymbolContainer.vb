''' <summary>
''' Keeps a symbol table of PCDMedia items in six dictionaries, one per media kind, each keyed by
''' address. addMedia files parsed items into the matching dictionary. The two lookup functions take
''' a numeric media code plus an address and return the stored SymbolName or Comment. Items must be
''' added before a lookup can find them, and any miss, unlisted code or error returns empty text.
''' </summary>
Public Class SymbolContainer

    ''' <summary>
    ''' Keys equal PCDMedia.Address, so each dictionary holds at most one item per address.
    ''' </summary>
    Friend Property Registers As New Dictionary(Of Integer, PCDMedia)
    Friend Property Flags As New Dictionary(Of Integer, PCDMedia)
    Friend Property Inputs As New Dictionary(Of Integer, PCDMedia)
    Friend Property Outputs As New Dictionary(Of Integer, PCDMedia)
    Friend Property Timers As New Dictionary(Of Integer, PCDMedia)
    Friend Property Counters As New Dictionary(Of Integer, PCDMedia)

    Friend Sub addMedia(ByVal newMedia As PCDMedia)
        Try
            ' Items without an address, which the PCDMedia constructor marks with -1, are dropped
            ' whatever their name.
            If (newMedia.Address < 0) Then Exit Sub
            ' Only the six kinds below are stored. Any other kind, including the DB, TEXT and
            ' Undefined ones, passes through without effect.
            Select Case newMedia.Media
                Case PCDMediaType.F
                    ' The first item added for an address wins, and later duplicates are discarded
                    ' rather than replacing it.
                    If Not (Flags.ContainsKey(newMedia.Address)) Then
                        Flags.Add(newMedia.Address, newMedia)
                    End If
                Case PCDMediaType.I
                    If Not (Inputs.ContainsKey(newMedia.Address)) Then
                        Inputs.Add(newMedia.Address, newMedia)
                    End If
                Case PCDMediaType.O
                    If Not (Outputs.ContainsKey(newMedia.Address)) Then
                        Outputs.Add(newMedia.Address, newMedia)
                    End If
                Case PCDMediaType.R
                    If Not (Registers.ContainsKey(newMedia.Address)) Then
                        Registers.Add(newMedia.Address, newMedia)
                    End If
                Case PCDMediaType.T
                    If Not (Timers.ContainsKey(newMedia.Address)) Then
                        Timers.Add(newMedia.Address, newMedia)
                    End If
                Case PCDMediaType.C
                    If Not (Counters.ContainsKey(newMedia.Address)) Then
                        Counters.Add(newMedia.Address, newMedia)
                    End If
            End Select

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Routes a media code to the dictionaries it covers and searches them in the order shown. For
    ''' example, code 5 with address 100 returns Registers(100).SymbolName.
    ''' </summary>
    Friend Function getBVSymbolName(ByVal iMedia, ByVal iAddr) As String
        Try
            Select Case iMedia
                Case 2 'input (I/O)
                    ' Inputs are searched before Outputs, so if both hold address 3, code 2
                    ' returns the input's name.
                    If Inputs.ContainsKey(iAddr) Then
                        Return Inputs.Item(iAddr).SymbolName
                    ElseIf Outputs.ContainsKey(iAddr) Then
                        Return Outputs.Item(iAddr).SymbolName
                    End If
                Case 3 'flag
                    If Flags.ContainsKey(iAddr) Then
                        Return Flags.Item(iAddr).SymbolName
                    End If
                Case 4 'timer/counter
                    ' In the same way, Timers hide Counters at the same address for code 4.
                    If Timers.ContainsKey(iAddr) Then
                        Return Timers.Item(iAddr).SymbolName
                    ElseIf Counters.ContainsKey(iAddr) Then
                        Return Counters.Item(iAddr).SymbolName
                    End If
                Case 5 'register
                    If Registers.ContainsKey(iAddr) Then
                        Return Registers.Item(iAddr).SymbolName
                    End If
                Case 18 'BV-TMR
                    If Timers.ContainsKey(iAddr) Then
                        Return Timers.Item(iAddr).SymbolName
                    End If
                Case 19 'BV-CNT
                    If Counters.ContainsKey(iAddr) Then
                        Return Counters.Item(iAddr).SymbolName
                    End If
                Case 20 'BV-IN
                    If Inputs.ContainsKey(iAddr) Then
                        Return Inputs.Item(iAddr).SymbolName
                    End If
                Case 21 'BV-OUT
                    If Outputs.ContainsKey(iAddr) Then
                        Return Outputs.Item(iAddr).SymbolName
                    End If
            End Select
            ' Reached when the code is not listed or no searched dictionary holds the address.
            Return ""
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Uses the same routing and search order as getBVSymbolName but returns the stored comment,
    ''' which is unquoted when it was set through SetSymbolComment.
    ''' </summary>
    Friend Function getBVSymbolComment(ByVal iMedia, ByVal iAddr) As String
        Try
            Select Case iMedia
                Case 2 'input (I/O)
                    If Inputs.ContainsKey(iAddr) Then
                        Return Inputs.Item(iAddr).Comment
                    ElseIf Outputs.ContainsKey(iAddr) Then
                        Return Outputs.Item(iAddr).Comment
                    End If
                Case 3 'flag
                    If Flags.ContainsKey(iAddr) Then
                        Return Flags.Item(iAddr).Comment
                    End If
                Case 4 'timer/counter
                    If Timers.ContainsKey(iAddr) Then
                        Return Timers.Item(iAddr).Comment
                    ElseIf Counters.ContainsKey(iAddr) Then
                        Return Counters.Item(iAddr).Comment
                    End If
                Case 5 'register
                    If Registers.ContainsKey(iAddr) Then
                        Return Registers.Item(iAddr).Comment
                    End If
                Case 18 'BV-TMR
                    If Timers.ContainsKey(iAddr) Then
                        Return Timers.Item(iAddr).Comment
                    End If
                Case 19 'BV-CNT
                    If Counters.ContainsKey(iAddr) Then
                        Return Counters.Item(iAddr).Comment
                    End If
                Case 20 'BV-IN
                    If Inputs.ContainsKey(iAddr) Then
                        Return Inputs.Item(iAddr).Comment
                    End If
                Case 21 'BV-OUT
                    If Outputs.ContainsKey(iAddr) Then
                        Return Outputs.Item(iAddr).Comment
                    End If
            End Select
            Return ""
        Catch ex As Exception
            ' Errors are caught and reported as empty text, the same as a miss.
            Return ""
        End Try
    End Function

End Class
