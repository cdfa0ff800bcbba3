Public Class CryptoTests
    <Fact>
    Public Sub StringRoundTrip()
        Dim enc As String = Crypto.EncryptString("2026/12/31", "pw")
        Assert.Equal("2026/12/31", Crypto.DecryptString(enc, "pw"))
        Assert.NotEqual("2026/12/31", Crypto.DecryptString(enc, "other"))
    End Sub
    <Fact>
    Public Sub License1()
        License.SetServerName = "127.0.0.1,14333"
        Assert.Equal(License.ResultCode.OK, License.CheckLicense(0))
        Assert.Equal(30, License.GetRunRestDate)
        Console.WriteLine(Environment.CurrentDirectory)
    End Sub
End Class
