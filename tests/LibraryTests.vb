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

        ' a file too short for the header move, or one held open elsewhere, is refused and kept
        File.WriteAllText(plain, "short")
        Dim encrypted As Boolean = True
        Assert.Equal(1, ToolTests.Answering(Sub() encrypted = Crypto.EncryptFile(plain, plain & ".enc", "password")).Count)
        Assert.False(encrypted)
        Using File.Open(plain, FileMode.Open, FileAccess.Read, FileShare.None)
            Assert.Equal(1, ToolTests.Answering(Sub() encrypted = Crypto.EncryptFile(plain, plain & ".enc", "password")).Count)
        End Using
        Assert.False(encrypted)
        Assert.Equal("short", File.ReadAllText(plain))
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

    ' Reads the barcode back, one entry a block: its bars at offsets 0, 4 and 8 as L (long),
    ' U (upper), D (lower), T (timing) or a blank.
    Private Shared Function Bars(postcode As String, address As String) As String()
        Using image As Drawing.Bitmap = CType(CustBarCode.GetCustBarCode(postcode, address, ""), Drawing.Bitmap)
            Return Enumerable.Range(0, 23).Select(Function(block) String.Concat({0, 4, 8}.Select(
                Function(offset)
                    Dim x As Integer = block * 12 + offset
                    Dim top As Boolean = image.GetPixel(x, 0).R = 0, bottom As Boolean = image.GetPixel(x, 11).R = 0
                    Return If(top, If(bottom, "L", "U"), If(bottom, "D", If(image.GetPixel(x, 6).R = 0, "T", " ")))
                End Function))).ToArray()
        End Using
    End Function

    <Theory>
    <InlineData("三丁目5番", "3-5")>
    <InlineData("緑町三丁目", "3")>
    <InlineData("緑町3丁目二十番地", "3-20")>
    <InlineData("A棟12号", "A12")>
    Public Sub BarcodeReducesTheAddressToItsNumbers(address As String, reduced As String)
        Assert.Equal(Bars("1000001", reduced), Bars("1000001", address))
    End Sub

    <Fact>
    Public Sub BarcodeGivesALetterTwoBlocksAndCutsTheAddressAt13()
        ' A is CC1 then 0, ten CC4 pad the address part to 13 codes, and the check digit is CC7
        Dim blocks As String() = Bars("1000001", "A1")
        Assert.Equal({"DUT", "LTT", "LLT", "TDU"}, blocks.Skip(8).Take(4))
        Assert.Equal("TTL", blocks(21))
        ' 15 codes: the last two are cut, so the check digit (5) and the stop code fit
        blocks = Bars("1000001", "1-2-3-4-5-6-7-8")
        Assert.Equal({"LTL", "DL "}, blocks.Skip(21))
    End Sub

    <Theory>
    <InlineData("263-002", "緑町3丁目30-8")>
    <InlineData("263-0000", "緑町3丁目30-8")>
    <InlineData("263-0023", "")>
    Public Sub BarcodeRefuses(postcode As String, address As String)
        Assert.Null(CustBarCode.GetCustBarCode(postcode, address, ""))
    End Sub
End Class
