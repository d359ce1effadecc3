Imports NGTrace2

''' <summary>
''' Checks the round trip of a clear description file through ClassCrypto and its refusal of other
''' file extensions.
''' </summary>
Public Class CryptoTests

    <Fact>
    Public Sub ClearDescriptionIsEncryptedAndDecryptedBack()
        Dim sDir As String = NewTempDir()
        Dim sClear As String = Path.Combine(sDir, "APPL." & ClearDescriptionFile)
        Dim clearLines() As String = {"[NGTRACE]", "App=APPL", "HeaderLenght=16", "", "[REGISTER_0]", "Long0=0,100,Time,%t"}
        File.WriteAllLines(sClear, clearLines)

        Dim crypto As New ClassCrypto
        Dim sMessage As String = ""
        ' The encrypted file is APPL.ngtd beside the clear file, its path is reported in sMessage,
        ' and none of the clear key text can be found in it.
        Assert.True(crypto.CryptFile(sClear, sMessage))
        Dim sCrypted As String = Path.Combine(sDir, "APPL.ngtd")
        Assert.Contains(sCrypted, sMessage)
        Assert.DoesNotContain("HeaderLenght", File.ReadAllText(sCrypted))

        Dim sBack As String = Path.Combine(sDir, "back.txt")
        ' Decrypting into a new file must restore every clear line exactly, the blank line
        ' included.
        Assert.True(crypto.UncryptFile(sCrypted, sBack, sMessage))
        Assert.Equal(clearLines, File.ReadAllLines(sBack))
    End Sub

    <Fact>
    Public Sub WrongExtensionsAreRefused()
        Dim sDir As String = NewTempDir()
        Dim sOther As String = Path.Combine(sDir, "APPL.txt")
        File.WriteAllText(sOther, "[NGTRACE]")
        Dim crypto As New ClassCrypto
        Dim sMessage As String = ""
        ' Both calls refuse a .txt file, and sMessage keeps the text of the last refusal.
        Assert.False(crypto.CryptFile(sOther, sMessage))
        Assert.False(crypto.UncryptFile(sOther, Path.Combine(sDir, "out.txt"), sMessage))
        Assert.Equal("Bad source file extension !", sMessage)
    End Sub

End Class
