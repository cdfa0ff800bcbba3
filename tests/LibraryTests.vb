Public Class LibraryTests
    <Fact>
    Public Sub StringRoundTrip()
        Dim encrypted As String = Crypto.EncryptString("セルフレジ 2026/12/31", "password")
        Assert.Equal("セルフレジ 2026/12/31", Crypto.DecryptString(encrypted, "password"))
        Assert.NotEqual("セルフレジ 2026/12/31", Crypto.DecryptString(encrypted, "wrong"))
    End Sub

    <Fact>
    Public Sub FileRoundTrip()
        Dim plain As String = Path.Combine(Path.GetTempPath(), "libtest.txt")
        Dim text As String = New String("あ"c, 200)
        File.WriteAllText(plain, text)
        Assert.True(Crypto.EncryptFile(plain, plain & ".enc", "password"))
        Assert.False(File.Exists(plain))
        File.Copy(plain & ".enc", plain & ".enc2", True)
        Assert.False(Crypto.DecryptFile(plain & ".enc2", plain, "wrong"))
        Assert.False(File.Exists(plain))
        Assert.True(Crypto.DecryptFile(plain & ".enc", plain, "password"))
        Assert.Equal(text, File.ReadAllText(plain))
    End Sub

    <Fact>
    Public Sub String2007v6RoundTripUsesItsFixedKey()
        Dim encrypted As String = Crypto.EncryptString_2007v6("2007-v6", "password")
        Assert.Equal("2007-v6", Crypto.DecryptString_2007v6(encrypted, "password"))
        ' the 2007-v6 pair keeps its own key: the password takes no part
        Assert.Equal("2007-v6", Crypto.DecryptString_2007v6(encrypted, "wrong"))
        Assert.NotEqual("2007-v6", Crypto.DecryptString(encrypted, "password"))
    End Sub

    <Fact>
    Public Sub ShortCodeRoundTripsEveryTime()
        For i As Integer = 1 To 2000
            Assert.Equal("A1b9", CryptoALTALIO6.DecryptString(CryptoALTALIO6.EncryptString("A1b9")))
        Next
        ' a code whose check sum doesn't match gives nothing back
        Dim code As String = CryptoALTALIO6.EncryptString("A1b9")
        Dim last As Char = code(code.Length - 1)
        Dim digit As Integer = If(Char.IsDigit(last), AscW(last) - 48, ("JIHGFEDCBA".IndexOf(last) + 1) Mod 10)
        Assert.Equal("", CryptoALTALIO6.DecryptString(code.Substring(0, code.Length - 1) & ((digit + 1) Mod 10).ToString()))
    End Sub

    <Fact>
    Public Sub BarcodeIs23BlocksWide()
        Using image As Drawing.Image = CustBarCode.GetCustBarCode("263-0023", "千葉市稲毛区緑町3丁目30-8", "")
            Assert.Equal(276, image.Width)
            Assert.Equal(12, image.Height)
        End Using
    End Sub

    <Theory>
    <InlineData("263-002", "緑町3丁目30-8")>
    <InlineData("263-0000", "緑町3丁目30-8")>
    <InlineData("263-0023", "")>
    Public Sub BarcodeRefuses(postcode As String, address As String)
        Assert.Null(CustBarCode.GetCustBarCode(postcode, address, ""))
    End Sub
End Class
