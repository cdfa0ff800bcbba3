''' <summary>
''' Checks the license rules against the registry, the temp folder and the system table of the test
''' database, with each test starting from the blank state the constructor sets up. Expiry dates are
''' kept encrypted with PW in all three places, so tests decrypt them with Crypto to compare, or
''' plant a date before asking License for it. A client-PC check reads the result that a trial check
''' stored, so the trial check has to run first.
''' </summary>
Public Class LicenseTests
    ' the stand-in's secret DLL gives an empty password
    Private Const PW As String = ""

    ' A fresh machine: no expiry date in the registry, the temp files or the database, and no
    ' earlier check remembered.
    Public Sub New()
        ' License reaches the same server as TestDb; only the DataSource part of the connection
        ' string is passed.
        License.SetServerName = New SqlClient.SqlConnectionStringBuilder(TestDb.ConnectionString).DataSource
        For Each name As String In {"RCode-d", "RCode-p", "RCode-n"}
            Common.SetRegValue("System", name, "")
        Next
        For Each name As String In {"_Temp_d", "_Temp_p", "_Temp_n"}
            File.Delete(Path.GetTempPath() & name & ".tmp")
        Next
        TestDb.Scalar("UPDATE mst_システム情報 SET system_体験版期限日 = NULL, system_製品版期限日 = NULL, system_キーなし期限日 = NULL, system_ライセンス認証結果 = 0, system_ライセンス認証日時 = NULL")
        ' is_ok_license is a private shared field, so without this reset a check passed in one
        ' test would carry into the next.
        GetType(License).GetField("is_ok_license", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).SetValue(Nothing, False)
    End Sub

    <Fact>
    Public Sub TrialOnAFreshMachineRuns30Days()
        ' A trial check with no stored date writes today plus 30 days to every store; run on
        ' 2026/06/01 it stores 2026/07/01 and leaves 30 days.
        Assert.Equal(License.ResultCode.OK, License.CheckLicense(License.CheckType.Trial))
        Assert.Equal(30, License.GetRunRestDate)
        Dim expiry As Date = Today.AddDays(30)
        Assert.Equal(expiry, CDate(Crypto.DecryptString(Common.GetRegValue("System", "RCode-d", ""), PW)))
        Assert.Equal(expiry, CDate(Crypto.DecryptString(TestDb.Scalar("SELECT system_体験版期限日 FROM mst_システム情報"), PW)))
        Assert.Equal(expiry, CDate(Crypto.DecryptString(File.ReadAllText(Path.GetTempPath() & "_Temp_d.tmp"), PW)))

        ' the client PCs read the stored result
        Assert.Equal(License.ResultCode.OK, License.CheckLicense(License.CheckType.ClientPC))
        ' Index 0 holds the stored success flag as text, 1 the time of the check and 2 the expiry
        ' date.
        Dim result As String() = License.GetSystemLicenseCheckResult()
        Assert.Equal("True", result(0))
        Assert.True(IsDate(result(1)))
        Assert.Equal(expiry, CDate(result(2)))
    End Sub

    ' An expiry on 12/31 runs 7 days longer; the check rewrites the stored date, which must keep
    ' reading yyyy/MM/dd (the program's ja-JP culture) for the rule to hold on the next check.
    <Fact>
    Public Sub YearEndExpiryKeepsItsExtraDaysOnEveryCheck()
        Dim yearEnd As String = Today.Year & "/12/31"
        License.SetTerminateDate(License.CheckType.Trial, yearEnd)
        ' Run on 2026/12/01, the 12/31 expiry moves to 2027/01/07, which leaves 37 days.
        Dim expected As Integer = (New Date(Today.Year + 1, 1, 7) - Today).Days
        Assert.True(License.IsInExpireDate(0))
        Assert.Equal(expected, License.GetRunRestDate)
        Assert.True(License.IsInExpireDate(0))
        Assert.Equal(expected, License.GetRunRestDate)
        ' The registry keeps the date as it was set, not the extended one.
        Assert.Equal(yearEnd, Crypto.DecryptString(Common.GetRegValue("System", "RCode-d", ""), PW))
    End Sub

    <Fact>
    Public Sub TrialPastItsDateIsExpired()
        Assert.True(License.SetTerminateDate(License.CheckType.Trial, Today.AddDays(-1).ToString("yyyy/MM/dd")))
        Assert.Equal(License.ResultCode.Expired, License.CheckLicense(License.CheckType.Trial))
        ' With the trial expired the stored result turns False, which a client PC reports as
        ' ServerNG rather than Expired.
        Assert.Equal(License.ResultCode.ServerNG, License.CheckLicense(License.CheckType.ClientPC))
        Assert.Equal("False", License.GetSystemLicenseCheckResult()(0))
    End Sub

    <Fact>
    Public Sub ProductWithoutDongle()
        Assert.Equal(License.ResultCode.NoDongle, License.CheckLicense(License.CheckType.Product))
        Assert.Equal(Today.AddDays(30).ToString("yyyy/MM/dd"), License.GetTerminateDate_NoDongle())
    End Sub

    <Fact>
    Public Sub TerminateDateIsTheEarlierOfRegistryAndTempFile()
        Assert.Equal("", License.GetTerminateDateFromRegAndTmp(License.CheckType.Product))
        License.SetTerminateDate(License.CheckType.Product, "2027/01/10")
        Common.SetRegValue("System", "RCode-p", Crypto.EncryptString("2027/02/01", PW))
        ' The registry's 2027/02/01 is later, so the 2027/01/10 that SetTerminateDate also left in
        ' the temp file wins; at 2027/01/05 the registry holds the earlier date.
        Assert.Equal("2027/01/10", License.GetTerminateDateFromRegAndTmp(License.CheckType.Product))
        Common.SetRegValue("System", "RCode-p", Crypto.EncryptString("2027/01/05", PW))
        Assert.Equal("2027/01/05", License.GetTerminateDateFromRegAndTmp(License.CheckType.Product))
    End Sub

    <Fact>
    Public Sub MalformedCodesAreRefused()
        Assert.False(License.CheckProductCode("ABC"))
        Assert.False(License.CheckLicenseCode("A"))
        Assert.False(License.CheckLicenseCode("AB-1234-5678"))
        Assert.False(License.CheckLicenseCode("AB-1234-5678-9012-345X-7890"))
        Assert.Equal({"", "", "", ""}, License.GetOptDecode("AB-1234-5678"))
        Assert.Equal({"", "", "", ""}, License.GetOptDecode("AB-1234-5678-9012-345X"))
    End Sub
End Class
