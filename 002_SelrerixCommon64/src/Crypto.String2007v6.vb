Imports System.Text

Partial Public Class Crypto

#Region "Private Members"

    ''' <summary>
    ''' 暗号化アルゴリズムの秘密鍵（８バイト：６４ビット）
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared m_strPrivateKey As String = "12345678"

    ''' <summary>
    ''' 暗号化アルゴリズムの初期ベクトル（８バイト：６４ビット）
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared m_strInitialVector As String = "ABCDEFGH"

#End Region

#Region "Constructors"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub New()
    End Sub

#End Region

#Region "Methods"
    ''' <summary>
    ''' 暗号化する関数(2007-v6対応)
    ''' </summary>
    ''' <param name="inputText">暗号化する文字列</param>
    ''' <param name="password">暗号化に使用するパスワード</param>
    ''' <returns>暗号化された文字列</returns>
    ''' <remarks>パスワードで暗号化、複合する</remarks>
    Public Shared Function EncryptString_2007v6(ByVal inputText As String, ByVal password As String) As String

        '共有キーと初期化ベクタを作成
        Dim key As Byte() = System.Text.Encoding.UTF8.GetBytes(m_strPrivateKey)
        ' DES needs an 8-byte key and an 8-byte IV. Both fields are 8 ASCII characters, which
        ' UTF-8 encodes as 8 bytes each, and CreateEncryptor would reject any other length.
        Dim iv As Byte() = System.Text.Encoding.UTF8.GetBytes(m_strInitialVector)

        ' The provider keeps its defaults, CBC mode with PKCS7 padding, so the output is always
        ' whole 8-byte blocks. For example, a 10-byte UTF-8 input pads to 16 bytes, which is 24
        ' Base64 characters. An empty input still yields one 8-byte block, which is 12 characters.
        Dim des As New System.Security.Cryptography.DESCryptoServiceProvider()
        '暗号化するためのオブジェクトを作成
        Dim encryptor As System.Security.Cryptography.ICryptoTransform =
            des.CreateEncryptor(key, iv)

        '文字列をバイト型配列に変換する
        Dim byteText As Byte() = System.Text.Encoding.UTF8.GetBytes(inputText)

        '暗号化後にデータを書き込むためのストリーム
        Dim outputStream As New System.IO.MemoryStream()

        '暗号化するためのオブジェクトを作成
        Dim encryptStream As New System.Security.Cryptography.CryptoStream(
            outputStream, encryptor, System.Security.Cryptography.CryptoStreamMode.Write)
        '出力元のデータを書き込み、暗号化する
        encryptStream.Write(byteText, 0, byteText.Length)
        ' This writes the last padded block. Without it, ToArray below would lack the final block.
        encryptStream.FlushFinalBlock()

        '暗号化後に書き込まれた値をバイト型配列として取得する
        Dim outputText As Byte() = outputStream.ToArray()

        '使用したオブジェクトをすべて破棄する
        encryptStream.Close()
        ' ToArray has already copied the bytes, so closing the streams here does not lose the
        ' result.
        outputStream.Close()
        ' Clear disposes the DES provider once its transform has done its work.
        des.Clear()

        '後でファイルに書き込む可能性があるのでBase64で文字列に変換する
        Return System.Convert.ToBase64String(outputText)
    End Function

    ''' <summary>
    ''' 復号化する関数(2007-v6対応)
    ''' </summary>
    ''' <param name="inputText">復号化する文字列</param>
    ''' <param name="password">暗号化に使用したパスワード</param>
    ''' <returns>復号化された文字列</returns>
    ''' <remarks>パスワードで複合する</remarks>
    Public Shared Function DecryptString_2007v6(ByVal inputText As String, ByVal password As String) As String

        '共有キーと初期化ベクタを作成
        Dim key As Byte() = System.Text.Encoding.UTF8.GetBytes(m_strPrivateKey)
        ' Decryption succeeds only with the same key and IV that EncryptString_2007v6 used, and
        ' both are read from the same shared fields.
        Dim iv As Byte() = System.Text.Encoding.UTF8.GetBytes(m_strInitialVector)

        ' FromBase64String below throws FormatException for text that is not valid Base64, before
        ' any decryption happens.
        Dim des As System.Security.Cryptography.DESCryptoServiceProvider =
            New System.Security.Cryptography.DESCryptoServiceProvider()

        '復号化するためのオブジェクトを作成
        Dim decryptor As System.Security.Cryptography.ICryptoTransform =
            des.CreateDecryptor(key, iv)

        '暗号化された文字列をバイト型配列に戻す
        Dim byteText As Byte() =
            System.Convert.FromBase64String(inputText)

        '復号したデータを書き込むためのストリーム
        Dim outputStream As New System.IO.MemoryStream()

        '復号化するためのオブジェクトを作成
        Dim decryptStream As System.Security.Cryptography.CryptoStream =
            New System.Security.Cryptography.CryptoStream(outputStream, decryptor,
            System.Security.Cryptography.CryptoStreamMode.Write)
        '出力元のデータを書き込み、復号化する
        decryptStream.Write(byteText, 0, byteText.Length)
        ' This strips the PKCS7 padding from the last block. A wrong key or altered input usually
        ' fails here with CryptographicException, because the padding does not check out.
        decryptStream.FlushFinalBlock()

        '復号後に書き込まれた値をバイト型配列として取得する
        Dim outputText As Byte() = outputStream.ToArray()

        '文字列に変換する
        Dim returnText As String = System.Text.Encoding.UTF8.GetString(outputText)

        '使用したオブジェクトをすべて破棄する
        decryptStream.Close()
        outputStream.Close()
        des.Clear()

        ' Both directions use UTF-8, so Japanese text, as in the example, comes back as it was
        ' written.
        Return returnText
    End Function

#End Region

End Class
