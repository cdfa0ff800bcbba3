' The library's example: its jobs, one line each.
Module Program
    Sub Main()
        ' The same password string is used to encrypt and decrypt, and the decrypted text is
        ' printed beside the Base64 form.
        Dim encrypted As String = Crypto.EncryptString("セルフレジ 2026/12/31", "password")
        Console.WriteLine("string:  " & encrypted & " -> " & Crypto.DecryptString(encrypted, "password"))

        Dim plain As String = Path.Combine(Path.GetTempPath(), "example.txt")
        ' EncryptFile removes the source file; it takes files of 123 bytes or more once encrypted
        File.WriteAllText(plain, String.Join(Environment.NewLine, Linq.Enumerable.Repeat("ファイルの中身", 20)))
        Crypto.EncryptFile(plain, plain & ".enc", "password")
        ' Decryption writes back to the original path, so the file is recreated there from the
        ' .enc copy.
        Crypto.DecryptFile(plain & ".enc", plain, "password")
        ' Twenty copies of one line were joined above. A faithful round trip therefore prints 20
        ' lines, followed by that line.
        Console.WriteLine("file:    " & plain & ".enc -> " & File.ReadAllLines(plain).Length & " lines of " & File.ReadAllLines(plain)(0))

        Dim barcode As Drawing.Image = CustBarCode.GetCustBarCode("263-0023", "千葉市稲毛区緑町3丁目30-8", "")
        barcode.Save("barcode.png", Drawing.Imaging.ImageFormat.Png)
        Console.WriteLine("barcode: " & Path.GetFullPath("barcode.png") & " (" & barcode.Width & "x" & barcode.Height & ")")

        ' The server name from the ServerName appSetting is set before the licence check and
        ' remaining-days values are read on the next line.
        License.SetServerName = Configuration.ConfigurationManager.AppSettings("ServerName")
        Console.WriteLine("licence: trial " & License.CheckLicense(License.CheckType.Trial).ToString() & ", " & License.GetRunRestDate & " days left")
    End Sub
End Module
