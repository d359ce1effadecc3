''' <summary>
''' Describes one controller memory item: a media kind, a numeric address, and an optional symbol
''' name and comment. The string constructor parses text such as "R 100" or "RAM DB 5" into kind and
''' address. The Set methods then fill in the symbol details, and FullAddress turns kind and address
''' back into display text. isValidRegister accepts an item that is either a register in range or
''' carries any symbol name.
''' </summary>
Public Class PCDMedia

    Friend Property Address As Integer
    Friend Property Media As PCDMediaType
    Friend Property SymbolName As String
    Friend Property Comment As String

    ''' <summary>
    ''' Undefined media gives empty text. A negative address gives only the enum name, such as "R".
    ''' Otherwise the name and address are joined, so Media R with Address 100 gives "R 100".
    ''' </summary>
    Friend ReadOnly Property FullAddress As String
        Get
            If (Media = PCDMediaType.Undefined) Then Return ""
            If (Address < 0) Then
                Return Media.ToString

            Else
                Return Media.ToString & " " & Address
            End If
        End Get
    End Property


#Region "construction"
    ''' <summary>
    ''' Address -1 means no address. FullAddress then drops the number, and SymbolContainer.addMedia
    ''' ignores the item.
    ''' </summary>
    Friend Sub New()
        Address = -1
        Media = PCDMediaType.Undefined
        SymbolName = ""
        Comment = ""
    End Sub

    Friend Sub New(ByVal sMediaAndAddress As String)
        MyClass.New()
        Try
            Dim sAddr As String
            Dim astr() As String
            Dim bStringMediaType As Boolean = False

            If (sMediaAndAddress.Length > 0) Then

                ' The text is split on single spaces and the first token picks the media kind. RAM
                ' or ROM need a second token of DB or TEXT, which moves the address to the third
                ' token.
                astr = sMediaAndAddress.Split(CChar(" "))
                If (astr.Length > 0) Then

                    Select Case astr(0).Trim.ToUpper
                        Case "R"
                            Media = PCDMediaType.R
                        Case "F"
                            Media = PCDMediaType.F
                        Case "T"
                            Media = PCDMediaType.T
                        Case "C"
                            Media = PCDMediaType.C
                        Case "I"
                            Media = PCDMediaType.I
                        Case "O"
                            Media = PCDMediaType.O
                        ' A bare DB or TEXT maps to the ROM kind and takes its address from the
                        ' second token, so "DB 3" gives ROM_DB with Address 3.
                        Case "DB"
                            Media = PCDMediaType.ROM_DB
                        Case "TEXT"
                            Media = PCDMediaType.ROM_TEXT

                        Case "RAM" 'RAM DB|TEXT XXX
                            If (astr.Length > 1) Then
                                If (String.Compare(astr(1).ToUpper, "DB") = 0) Then
                                    Media = PCDMediaType.RAM_DB
                                    bStringMediaType = True
                                ElseIf (String.Compare(astr(1).ToUpper, "TEXT") = 0) Then
                                    Media = PCDMediaType.RAM_TEXT
                                    bStringMediaType = True
                                End If
                            End If
                        Case "ROM" 'ROM DB|TEXT XXX
                            If (astr.Length > 1) Then
                                If (String.Compare(astr(1).ToUpper, "DB") = 0) Then
                                    Media = PCDMediaType.ROM_DB
                                    bStringMediaType = True
                                ElseIf (String.Compare(astr(1).ToUpper, "TEXT") = 0) Then
                                    Media = PCDMediaType.ROM_TEXT
                                    bStringMediaType = True
                                End If
                            End If

                    End Select
                End If

                sAddr = ""
                ' "RAM DB 5" gives RAM_DB with Address 5. "ROM X 5" leaves Media Undefined and
                ' reads "X" as the address, which fails IsNumeric, so Address stays -1.
                If (bStringMediaType = True) Then
                    If (astr.Length > 2) Then sAddr = astr(2)
                Else
                    If (astr.Length > 1) Then sAddr = astr(1)
                End If
                ' An unknown first token still has its address parsed, so "Q 7" gives Undefined
                ' media with Address 7.
                If IsNumeric(sAddr) Then
                    Address = CInt(Val(sAddr))
                End If


            End If

        Catch ex As Exception

        End Try
    End Sub

    Friend Sub SetSymbolName(ByVal sName As String)
        Try
            If (sName.Length > 0) Then SymbolName = sName
        Catch ex As Exception

        End Try
    End Sub

    Friend Sub SetSymbolComment(ByVal sComment As String)
        Try
            ' A comment wrapped in double quotes is stored without them. Empty input keeps the
            ' previous comment.
            If (sComment.Length > 0) Then Comment = sComment.Trim(CChar(""""))
        Catch ex As Exception

        End Try
    End Sub


#End Region

    Friend Function isValidRegister() As Boolean
        Try
            If (Media = PCDMediaType.R) Then
                ' Registers 0 through 16382 pass. Any item with a non-empty symbol name also
                ' passes, whatever its kind or address.
                If ((Address >= 0) And (Address < 16383)) Then Return True
            End If
            If (SymbolName.Length > 0) Then Return True

            Return False

        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
