Imports System
Imports System.IO
Imports System.Reflection
Imports System.Security.Cryptography
Imports System.Text
Imports System.Linq
Imports System.Collections.Generic
Imports System.Windows.Forms

Partial Public Class Crypto
    ''' <summary>
    ''' ファイルを暗号化する
    ''' </summary>
    ''' <param name="path_src">暗号化するファイルのパス</param>
    ''' <param name="path_dest">暗号化されたファイルのパス</param>
    ''' <param name="password">暗号化するときに使うパスワード</param>
    ''' <returns>
    ''' ファイルを暗号化するDLL_True / False 
    ''' </returns>
    Public Shared Function EncryptFile(ByVal path_src As String, ByVal path_dest As String, ByVal password As String) As Boolean

        ' Public entry point that hands straight to _EncryptFile; callers only receive True or
        ' False, because every error is reported to the user in a message box inside the helpers.
        Return _EncryptFile(path_src, path_dest, password)

    End Function
    ''' <summary>
    ''' ファイル暗号化処理
    ''' </summary>
    ''' <param name="path_src">暗号化するファイルのパス</param>
    ''' <param name="path_dest">暗号化されたファイルのパス</param>
    ''' <param name="password">暗号化するときに使うパスワード</param>
    ''' <returns>
    ''' ファイルを暗号化するDLL_True / False 
    ''' </returns>
    Private Shared Function _EncryptFile(ByVal path_src As String, ByVal path_dest As String, ByVal password As String) As Boolean
        'DLLの配置されているディレクトリにある一時ファイル名を取得する
        Dim tmpFileName As String = System.IO.Path.GetDirectoryName( _
            System.Reflection.Assembly.GetExecutingAssembly().Location) & _
            "\" & System.IO.Path.GetRandomFileName() & ".tmp"

        ' Declared outside the Try so the Catch block can close whichever of the two streams was
        ' already opened before the failure.
        Dim fileOut As System.IO.FileStream = Nothing
        Dim fileIn As System.IO.FileStream = Nothing
        '暗号化する
        Try
            'RijndaelManagedオブジェクトを作成
            Dim rijndael As System.Security.Cryptography.RijndaelManaged = _
                New System.Security.Cryptography.RijndaelManaged()

            '共有キーと初期化ベクタを作成
            Dim key As Byte() = Nothing
            Dim iv As Byte() = Nothing
            ' Key and IV come from the password alone, so the same password always reproduces the
            ' same pair; _DecryptFile depends on this to rebuild them. With the RijndaelManaged
            ' defaults (256-bit key, 128-bit block) this asks for 32 and 16 bytes.
            GenerateKeyFromPW(password, rijndael.KeySize, key, _
                rijndael.BlockSize, iv)
            '共有キーと初期化ベクタを設定
            rijndael.Key = key
            rijndael.IV = iv

            '暗号化されたファイルを書き込むためのFileStreamを開く
            fileOut = New System.IO.FileStream(tmpFileName, _
                System.IO.FileMode.Create, System.IO.FileAccess.Write)
            'CryptoStreamを作成
            Dim encryptor As System.Security.Cryptography.ICryptoTransform = _
                rijndael.CreateEncryptor()
            ' Bytes written to cout are encrypted into the temp file, not into path_dest;
            ' path_dest is produced later by the header move step.
            Dim cout As New System.Security.Cryptography.CryptoStream(fileOut, _
                encryptor, _
                System.Security.Cryptography.CryptoStreamMode.Write)

            '入力ファイルを開く
            fileIn = New System.IO.FileStream(path_src, _
                System.IO.FileMode.Open, System.IO.FileAccess.Read)

            '入力ファイルからの読み込みとストリームへの書き込みを行う
            Dim data(1023) As Byte
            ' The source is copied in 1024-byte pieces, so memory use stays fixed whatever the
            ' plaintext size. An empty source exits on the first read, and the output then holds
            ' only the padding block.
            Dim readSize As Integer
            Do
                readSize = fileIn.Read(data, 0, data.Length)
                If readSize = 0 Then
                    Exit Do
                End If
                cout.Write(data, 0, readSize)
            Loop
            '閉じる
            fileIn.Close()
            ' Closing cout flushes the final padded block and also closes fileOut; without it the
            ' temp file would lack its last block and could not be decrypted. The later
            ' fileOut.Close is then harmless.
            cout.Close()
            encryptor.Dispose()
            fileOut.Close()
        Catch ex As Exception
            '開いたファイルを閉じ、一時ファイルが存在する時は、削除しておく
            If fileIn IsNot Nothing Then fileIn.Close()
            ' Clean-up on failure: the streams are closed first so the partial temp file is no
            ' longer locked and can be deleted.
            If fileOut IsNot Nothing Then fileOut.Close()
            If System.IO.File.Exists(tmpFileName) Then
                System.IO.File.Delete(tmpFileName)
            End If
            ' The error is shown to the user here, and the caller only sees False.
            MsgBox("バックアップデータ作成中にエラーが発生しました(データ作成A-1):" + vbCrLf + _
                   "エラー情報：" + ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "DLLエラー")
            '_encryptFile失敗
            Return False
        End Try

        ' Turns the temp ciphertext into path_dest by moving its first 123 bytes to the end. On
        ' success that step deletes the temp file itself, so only its failure path needs clean-up
        ' here.
        If Not CreateHeaderByteMoveFile_Rev0005(tmpFileName, path_dest) Then
            '一時ファイルが存在する時は、削除しておく
            If System.IO.File.Exists(tmpFileName) Then
                System.IO.File.Delete(tmpFileName)
            End If
            Return False
        End If
        '暗号化されたファイルができてから元ファイル削除
        If System.IO.File.Exists(path_src) Then
            ' The plaintext source is removed only after path_dest has been written in full, so an
            ' earlier failure leaves the original file in place.
            System.IO.File.Delete(path_src)
        End If
        '_encryptFile(DLL)完了
        Return True

    End Function

    ''' <summary>
    ''' テキスト（文字）を暗号化する
    ''' </summary>
    ''' <param name="str_src">暗号化する文字列</param>
    ''' <param name="password">暗号化に使用するパスワード</param>
    ''' <returns>
    ''' 暗号化された文字列
    ''' </returns>
    Public Shared Function EncryptString(ByVal str_src As String, ByVal password As String) As String

        ' Public entry point for string encryption. The result is Base64 text that only
        ' DecryptString with the same password reverses.
        Return _EncryptString(str_src, password)

    End Function

    ''' <summary>
    ''' 文字列を暗号の文字列に変換する
    ''' </summary>
    ''' <param name="str_src">暗号化する文字列</param>
    ''' <param name="password">暗号化に使用するパスワード</param>
    ''' <returns>
    ''' 暗号化された文字列
    ''' </returns>
    Private Shared Function _EncryptString(ByVal str_src As String, ByVal password As String) As String

        'RijndaelManagedオブジェクトを作成
        Dim rijndael As System.Security.Cryptography.RijndaelManaged = _
            New System.Security.Cryptography.RijndaelManaged()


        '共有キーと初期化ベクタを作成
        Dim key As Byte() = Nothing
        Dim iv As Byte() = Nothing
        ' Same password-based derivation as the file routines, so a string and a file encrypted
        ' with the same password share a key and IV.
        GenerateKeyFromPW(password, rijndael.KeySize, key, _
            rijndael.BlockSize, iv)

        '共有キーと初期化ベクタを設定
        rijndael.Key = key
        rijndael.IV = iv

        '文字列をバイト型配列に変換する
        Dim strBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(str_src)

        '暗号化する
        Dim encryptor As System.Security.Cryptography.ICryptoTransform = _
            rijndael.CreateEncryptor()
        ' TransformFinalBlock encrypts the whole buffer in one call and adds padding, so the
        ' output length is a whole number of 16-byte blocks (16 bytes for an empty string, 32 for
        ' 20 UTF-8 bytes).
        Dim encBytes As Byte() = encryptor.TransformFinalBlock( _
            strBytes, 0, strBytes.Length)
        encryptor.Dispose()

        '追加：前処理
        Dim encBytes2(encBytes.Length - 1) As Byte
        ' The ciphertext is reversed byte by byte before the rotation below; _DecryptString undoes
        ' the two steps in the opposite order.
        For i As Integer = 0 To encBytes.Length - 1
            '反転コピー
            encBytes2(encBytes2.Length - 1 - i) = encBytes(i)
        Next

        '追加：位置転換 encBytes2

        Dim strVal As List(Of Byte)
        Dim array1 As Byte()
        Dim array2 As Byte()

        strVal = New List(Of Byte)()
        ' The second half (from index Length\2, taking the larger part when the length is odd) is
        ' moved in front of the first half. For a reversed buffer [a b c d e], Length\2 = 2, so
        ' array1 = [c d e], array2 = [a b], and the output is [c d e a b].
        array1 = encBytes2.Skip(encBytes2.Length \ 2).Take(encBytes2.Length - encBytes2.Length \ 2).ToArray()
        array2 = encBytes2.Skip(0).Take(encBytes2.Length \ 2).ToArray()

        ' The order of these two AddRange calls defines the rotation; swapping them would produce
        ' strings that _DecryptString cannot restore.
        strVal.AddRange(array1)
        strVal.AddRange(array2)

        'バイト型配列を、Base64エンコードされた文字列に変換する
        Return System.Convert.ToBase64String(strVal.ToArray())

    End Function


    ''' <summary>
    ''' Derives the key and IV with PBKDF2 (Rfc2898DeriveBytes) from the password, a fixed salt and
    ''' 1000 iterations. The result therefore depends only on the password and the requested sizes,
    ''' and all four encrypt and decrypt routines must call it with the same arguments.
    ''' </summary>
    Private Shared Sub GenerateKeyFromPW(ByVal password As String, ByVal keySize As Integer, ByRef key As Byte(), ByVal blockSize As Integer, ByRef iv As Byte())
        ' The salt is a constant, which is what lets the decrypting side derive identical bytes
        ' without storing anything next to the ciphertext.
        Dim b As Byte() = System.Text.Encoding.UTF8.GetBytes("pks_ALTALIO7")
        Dim db As System.Security.Cryptography.Rfc2898DeriveBytes = New System.Security.Cryptography.Rfc2898DeriveBytes(password, b)
        db.IterationCount = 1000
        ' Sizes arrive in bits and are converted to bytes. The second GetBytes call continues the
        ' same derived stream, so the IV is the 16 bytes that follow the 32 key bytes, never a
        ' repeat of them.
        key = db.GetBytes(keySize \ 8)
        iv = db.GetBytes(blockSize \ 8)
    End Sub

    ''' <summary>
    ''' ヘッダ部をファイルの末尾に移動してセット
    ''' </summary>
    ''' <param name="path_src">元ファイルのパス</param>
    ''' <param name="path_dest">変換するファイルのパス</param>
    ''' <returns>
    ''' ヘッダ部を移動セットするDLL_True / False 
    ''' </returns>
    Private Shared Function CreateHeaderByteMoveFile(ByVal path_src As String, ByVal path_dest As String) As Boolean

        ' The header block is fixed at 123 bytes (indices 0 to 122). This length must match the
        ' 123 used by the footer routines, or the rearranged file cannot be restored.
        Dim HeaderByte() As Byte = New Byte(122) {}     '変換したいヘッダー部分の配列
        Dim NextByte() As Byte                          '変換したいボディ部分の配列

        Dim NextByteSize As Integer = 0

        '暗号化されたファイルを読み込む
        'Using FileStream オブジェクト
        Using fileIn As New System.IO.FileStream(path_src, _
            System.IO.FileMode.Open, System.IO.FileAccess.Read)

            'ボディ部分のファイルサイズを取得する
            Try
                ' Body length is the file length minus 123. CInt throws for files of 2 GB or more,
                ' and a file shorter than 123 bytes gives a negative size that makes the
                ' allocation fail; both are caught and reported as False.
                NextByteSize = CInt(fileIn.Length) - HeaderByte.Length
                NextByte = New Byte(NextByteSize - 1) {}
            Catch ex As Exception
                MsgBox("バックアップデータ作成中にエラーが発生しました(データ作成B-1-1) (" & NextByteSize & " Byte)" + vbCrLf + vbCrLf + _
                       "エラー情報：" + ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "DLLエラー")
                '_encryptFile失敗
                Return False
            End Try

            'ヘッダー部分を読み込む
            Try
                ' The stream position advances with each Read, so this read takes bytes 0 to 122
                ' and the next read continues at byte 123 with the body.
                fileIn.Read(HeaderByte, 0, HeaderByte.Length)
            Catch ex As Exception
                MsgBox("バックアップデータ作成中にエラーが発生しました(データ作成B-1-2) (" & HeaderByte.Length & " Byte)" + vbCrLf + vbCrLf + _
                       "エラー情報：" + ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "DLLエラー")
                '_encryptFile失敗
                Return False
            End Try

            'ボディ部分を読み込む
            Try
                fileIn.Read(NextByte, 0, NextByte.Length)
            Catch ex As Exception
                MsgBox("バックアップデータ作成中にエラーが発生しました(データ作成B-1-3) (" & NextByteSize & " Byte)" + vbCrLf + vbCrLf + _
                       "エラー情報：" + ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "DLLエラー")
                '_encryptFile失敗
                Return False
            End Try
        End Using

        '元のファイルを削除する
        Try
            ' The source is removed before the output is written, and any delete error is ignored
            ' so that the output is still attempted.
            System.IO.File.Delete(path_src)
        Catch ex As Exception
        End Try

        '変換後のファイルを作成する
        'Using FileStream オブジェクト
        Try
            ' Writing the body first and the header last moves the first 123 bytes to the end;
            ' CreateFooterByteMoveFile performs the reverse.
            Using SetFileIn As New System.IO.FileStream(path_dest, _
                System.IO.FileMode.Create, System.IO.FileAccess.Write)
                'ボディ部分を先にセットしてから
                SetFileIn.Write(NextByte, 0, NextByte.Length)

                '後にヘッダー部分をセット
                SetFileIn.Write(HeaderByte, 0, HeaderByte.Length)
            End Using
        Catch ex As Exception
            MsgBox("バックアップデータ作成中にエラーが発生しました(データ作成B-3)" + vbCrLf + vbCrLf + _
                   "エラー情報：" + ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "DLLエラー")
            '_encryptFile失敗
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' ヘッダ部をファイルの末尾に移動してセット(50MB単位で処理)
    ''' </summary>
    ''' <param name="path_src">元ファイルのパス</param>
    ''' <param name="path_dest">変換するファイルのパス</param>
    ''' <returns>
    ''' ヘッダ部を移動セットするDLL_True / False 
    ''' </returns>
    Private Shared Function CreateHeaderByteMoveFile_Rev0005(ByVal path_src As String, ByVal path_dest As String) As Boolean

        ' Same 123-byte header length as the other move routines; the chunked and single-buffer
        ' branches below must both keep it.
        Dim HeaderByte() As Byte = New Byte(122) {}     '変換したいヘッダー部分の配列

        Dim NextByteSize As Long = 0
        Dim NextByteSizeInt As Integer = 0

        ' FileInfo.Length is a Long, so the size check works for sources beyond the Integer range.
        Dim FileInfo As New System.IO.FileInfo(path_src)

        '容量を取得
        NextByteSize = FileInfo.Length

        '透明性のことを考えて 50MB で分ける(Rev0005)
        '50MBの塊に分ける処理を追加(2015/03/06)
        NextByteSizeInt = 52428800
        ' Files up to 52428800 bytes (50 MB) are handled in one buffer in the Else branch; larger
        ' ones are copied in 50 MB chunks so that no single array has to hold the whole file.
        If NextByteSize > NextByteSizeInt Then
            '透明性の処理

            Dim cntInt As Integer = CInt(NextByteSize \ NextByteSizeInt) + 1
            ' Example: a 120,000,000-byte file gives 120000000 \ 52428800 = 2, plus 1, so 3
            ' passes: i = 0 for header and first body part, i = 1 for a full chunk, and i = 2 for
            ' the remainder.
            For i As Integer = 0 To (cntInt - 1)
                Select Case i
                    ' First pass: reads the 123-byte header plus 52428677 body bytes, so exactly
                    ' 52428800 source bytes are consumed and later chunks can start at 52428800 ×
                    ' i.
                    Case = 0

                        'ボディ部分の配列を用意する
                        Dim NextByteBody() As Byte = New Byte(NextByteSizeInt - HeaderByte.Length - 1) {}
                        '暗号化されたファイルを読み込む
                        'Using FileStream オブジェクト
                        Try
                            ' Each pass opens the source anew and closes it at End Using, so no
                            ' file handle is held across chunks.
                            Using fileIn As New System.IO.FileStream(path_src, _
                                System.IO.FileMode.Open, System.IO.FileAccess.Read)

                                'ヘッダー部分を読み込む
                                Try
                                    ' The header is kept in HeaderByte for the whole loop and
                                    ' written only after all body chunks.
                                    fileIn.Read(HeaderByte, 0, HeaderByte.Length)
                                Catch ex As Exception
                                    MsgBox("バックアップデータ作成中にエラーが発生しました(データ作成B-L1-R1) (" & NextByteSize & " Byte)" + vbCrLf + vbCrLf + _
                                           "エラー情報：" + ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "DLLエラー")
                                    '_encryptFile失敗
                                    Return False
                                End Try
                                'ボディ部分を読み込む
                                Try
                                    ' Continues from byte 123, so the first body part covers
                                    ' source bytes 123 to 52428799.
                                    fileIn.Read(NextByteBody, 0, NextByteBody.Length)
                                Catch ex As Exception
                                    MsgBox("バックアップデータ作成中にエラーが発生しました(データ作成B-L1-R2) (" & NextByteSize & " Byte)" + vbCrLf + vbCrLf + _
                                           "エラー情報：" + ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "DLLエラー")
                                    '_encryptFile失敗
                                    Return False
                                End Try
                            End Using
                        Catch ex As Exception
                            MsgBox("バックアップデータ作成中にエラーが発生しました(データ作成B-L1-R3) (" & NextByteSize & " Byte)" + vbCrLf + vbCrLf + _
                                   "エラー情報：" + ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "DLLエラー")
                            '_encryptFile失敗
                            Return False
                        End Try

                        '変換後のファイルを作成する
                        'Using FileStream オブジェクト
                        Try
                            ' Create truncates any existing path_dest, so only this first pass
                            ' starts the file; all later passes append to it.
                            Using SetFileIn As New System.IO.FileStream(path_dest, _
                                System.IO.FileMode.Create, System.IO.FileAccess.Write)
                                'ボディ部分を先にセット
                                SetFileIn.Write(NextByteBody, 0, NextByteBody.Length)
                            End Using
                        Catch ex As Exception
                            MsgBox("バックアップデータ作成中にエラーが発生しました(データ作成B-L1-W) (" & NextByteSize & " Byte)" + vbCrLf + vbCrLf + _
                                   "エラー情報：" + ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "DLLエラー")
                            '_encryptFile失敗
                            Return False
                        End Try

                        'メモリ解放
                        NextByteBody = Nothing
                        ' Dropping the 50 MB array and forcing a collection keeps at most about
                        ' one chunk buffer alive at a time.
                        System.GC.Collect()


                    ' Passes after the first read whole chunks straight from the source at
                    ' 52428800 × i, with no header handling.
                    Case Else

                        Dim ReadSizeInt As Integer
                        ' Every chunk but the last is a full 52428800 bytes. The last one is the
                        ' remainder (120,000,000 Mod 52428800 = 15142400 in the example above).
                        ' When the size is an exact multiple, the remainder is 0 and the last pass
                        ' reads and appends nothing.
                        If i <> cntInt - 1 Then
                            ReadSizeInt = NextByteSizeInt
                        Else
                            ReadSizeInt = CInt(NextByteSize Mod NextByteSizeInt)
                        End If

                        'ボディ部分の配列を用意する
                        Dim NextByteBody() As Byte = New Byte(ReadSizeInt - 1) {}
                        '暗号化されたファイルを読み込む
                        'Using FileStream オブジェクト
                        Try
                            Using fileIn As New System.IO.FileStream(path_src, _
                                System.IO.FileMode.Open, System.IO.FileAccess.Read)

                                ' CLng keeps 52428800 × i from overflowing Integer once i reaches
                                ' 41.
                                fileIn.Seek(CLng(NextByteSizeInt) * i, System.IO.SeekOrigin.Begin)
                                fileIn.Read(NextByteBody, 0, NextByteBody.Length)
                            End Using
                        Catch ex As Exception
                            MsgBox("バックアップデータ作成中にエラーが発生しました(データ作成B-L" & i + 1 & "-R" & ") (" & NextByteSize & " Byte)" + vbCrLf + vbCrLf + _
                                   "エラー情報：" + ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "DLLエラー")
                            '_encryptFile失敗
                            Return False
                        End Try

                        '変換後のファイルに追記する
                        'Using FileStream オブジェクト
                        Try
                            ' Append mode adds each chunk after the bytes written by the earlier
                            ' passes, so the chunks land in source order.
                            Using SetFileIn As New System.IO.FileStream(path_dest, _
                                System.IO.FileMode.Append, System.IO.FileAccess.Write)
                                SetFileIn.Write(NextByteBody, 0, NextByteBody.Length)
                            End Using
                        Catch ex As Exception
                            MsgBox("バックアップデータ作成中にエラーが発生しました(データ作成B-L" & i + 1 & "-W) (" & NextByteSize & " Byte)" + vbCrLf + vbCrLf + _
                                   "エラー情報：" + ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "DLLエラー")
                            '_encryptFile失敗
                            Return False
                        End Try

                        'メモリ解放
                        NextByteBody = Nothing
                        System.GC.Collect()

                End Select
            Next

            '変換後のファイルの末尾にヘッダー部分をセット
            'Using FileStream オブジェクト
            Try
                ' The header goes last, after every body chunk, giving the same layout as the
                ' single-buffer branch: bytes 123 to end, then bytes 0 to 122.
                Using SetFileIn As New System.IO.FileStream(path_dest, _
                    System.IO.FileMode.Append, System.IO.FileAccess.Write)
                    SetFileIn.Write(HeaderByte, 0, HeaderByte.Length)
                End Using
            Catch ex As Exception
                MsgBox("バックアップデータ作成中にエラーが発生しました(データ作成B-3)" + vbCrLf + vbCrLf + _
                       "エラー情報：" + ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "DLLエラー")
                '_encryptFile失敗
                Return False
            End Try

            '元のファイルを削除する
            Try
                ' The source here is the temporary ciphertext; it is removed only after the header
                ' is written, and a failed delete is ignored.
                System.IO.File.Delete(path_src)
            Catch ex As Exception
            End Try

        Else

            'ボディ部分の配列
            Dim NextByteBody() As Byte = Nothing
            '暗号化されたファイルを読み込む
            'Using FileStream オブジェクト
            Using fileIn As New System.IO.FileStream(path_src, _
                System.IO.FileMode.Open, System.IO.FileAccess.Read)

                'ボディ部分のファイルサイズを取得する
                Try
                    ' Single-buffer branch for files up to 50 MB; the length fits in an Integer
                    ' here. Ciphertext shorter than 123 bytes gives a negative size, the
                    ' allocation throws, and the method returns False.
                    NextByteSizeInt = CInt(fileIn.Length) - HeaderByte.Length
                    NextByteBody = New Byte(NextByteSizeInt - 1) {}
                Catch ex As Exception
                    MsgBox("バックアップデータ作成中にエラーが発生しました(データ作成B-1-1) (" & NextByteSizeInt & " Byte)" + vbCrLf + vbCrLf + _
                           "エラー情報：" + ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "DLLエラー")
                    '_encryptFile失敗
                    Return False
                End Try

                'ヘッダー部分を読み込む
                Try
                    ' Reads bytes 0 to 122 first, so the following read starts at byte 123.
                    fileIn.Read(HeaderByte, 0, HeaderByte.Length)
                Catch ex As Exception
                    MsgBox("バックアップデータ作成中にエラーが発生しました(データ作成B-1-2) (" & HeaderByte.Length & " Byte)" + vbCrLf + vbCrLf + _
                           "エラー情報：" + ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "DLLエラー")
                    '_encryptFile失敗
                    Return False
                End Try

                'ボディ部分を読み込む
                Try
                    fileIn.Read(NextByteBody, 0, NextByteBody.Length)
                Catch ex As Exception
                    MsgBox("バックアップデータ作成中にエラーが発生しました(データ作成B-1-3) (" & NextByteSizeInt & " Byte)" + vbCrLf + vbCrLf + _
                           "エラー情報：" + ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "DLLエラー")
                    '_encryptFile失敗
                    Return False
                End Try
            End Using

            '元のファイルを削除する
            Try
                ' The temp source is deleted before the output is written; errors are ignored so
                ' that the write still runs.
                System.IO.File.Delete(path_src)
            Catch ex As Exception
            End Try

            '変換後のファイルを作成する
            'Using FileStream オブジェクト
            Try
                ' Body first, then header: the same layout the chunked branch builds, so
                ' CreateFooterByteMoveFile_Rev0005 can undo either one.
                Using SetFileIn As New System.IO.FileStream(path_dest, _
                    System.IO.FileMode.Create, System.IO.FileAccess.Write)
                    'ボディ部分を先にセットしてから、後にヘッダー部分をセット
                    SetFileIn.Write(NextByteBody, 0, NextByteBody.Length)
                    SetFileIn.Write(HeaderByte, 0, HeaderByte.Length)
                End Using
            Catch ex As Exception
                MsgBox("バックアップデータ作成中にエラーが発生しました(データ作成B-3)" + vbCrLf + vbCrLf + _
                       "エラー情報：" + ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "DLLエラー")
                '_encryptFile失敗
                Return False
            End Try


        End If

        ' True means path_dest holds the rearranged ciphertext; every failure has already shown a
        ' message and returned False.
        Return True

    End Function

    ''' <summary>
    ''' ファイルを復号する
    ''' </summary>
    ''' <param name="path_src">暗号化されたファイルのパス</param>
    ''' <param name="path_dest">復号されたファイルのパス</param>
    ''' <returns>
    ''' ファイルを復号するDLL_True / False 
    ''' </returns>
    Public Shared Function DecryptFile(ByVal path_src As String, ByVal path_dest As String, ByVal password As String) As Boolean

        ' Public entry point for file decryption; it mirrors EncryptFile and must receive the
        ' password used there.
        Return _DecryptFile(path_src, path_dest, password)

    End Function

    ''' <summary>
    ''' ファイルの内容を復号化する
    ''' </summary>
    ''' <param name="path_src">暗号化されたファイルのパス</param>
    ''' <param name="path_dest">復号されたファイルのパス</param>
    ''' <returns>
    ''' ファイルの内容を復号化するDLL_True / False 
    ''' </returns>
    Private Shared Function _DecryptFile(ByVal path_src As String, ByVal path_dest As String, ByVal password As String) As Boolean
        ' Set to True only when the whole ciphertext decrypts without an exception; it decides at
        ' the end whether path_dest is kept.
        Dim JudgBool As Boolean = False

        'DLLの配置されているディレクトリにある一時ファイル名を取得する
        Dim tmpFileName As String = System.IO.Path.GetDirectoryName( _
            System.Reflection.Assembly.GetExecutingAssembly().Location) & _
            "\" & System.IO.Path.GetRandomFileName() & ".tmp"

        '一時ファイル作成
        If Not CreateFooterByteMoveFile_Rev0005(path_src, tmpFileName) Then
            '途中まで書いた一時ファイルを削除
            If System.IO.File.Exists(tmpFileName) Then
                ' The temp file may be partly written when the rearrangement stops early, so it is
                ' removed before False is returned.
                System.IO.File.Delete(tmpFileName)
            End If
            Return False
        End If

        ' Declared outside the Try so the Catch block can close the temp stream before deleting
        ' the file.
        Dim fileCRT As System.IO.FileStream = Nothing
        Try
            '復号化する
            'RijndaelManagedオブジェクトを作成
            '復号化に失敗すると例外CryptographicExceptionが発生

            fileCRT = New System.IO.FileStream(tmpFileName, _
                System.IO.FileMode.Open, System.IO.FileAccess.Read)
            ' Key and IV are rebuilt from the password exactly as _EncryptFile built them; a
            ' different password yields different bytes and makes the read below fail.
            Dim rijndael As System.Security.Cryptography.RijndaelManaged = _
                New System.Security.Cryptography.RijndaelManaged()

            '共有キーと初期化ベクタを作成
            Dim key As Byte() = Nothing
            Dim iv As Byte() = Nothing
            GenerateKeyFromPW(password, rijndael.KeySize, key, _
                rijndael.BlockSize, iv)

            '共有キーと初期化ベクタを設定
            rijndael.Key = key
            rijndael.IV = iv

            '復号化するためのICryptoTransformとCryptoStreamを作成
            Dim decryptor As System.Security.Cryptography.ICryptoTransform = _
                rijndael.CreateDecryptor()
            ' In Read mode the stream decrypts while pulling from the temp file; the padding of
            ' the last block is checked as the end of the data is reached.
            Dim cin As New System.Security.Cryptography.CryptoStream(fileCRT, _
                decryptor, _
                System.Security.Cryptography.CryptoStreamMode.Read)

            '出力ファイルを開く
            Using fileOut As New System.IO.FileStream(path_dest, _
                    System.IO.FileMode.Create, System.IO.FileAccess.Write)
                '復号化されたデータを書き込む
                '復号化に失敗すると例外CryptographicExceptionが発生
                Dim data(1023) As Byte
                Dim readSize As Integer
                ' Plaintext is copied 1024 bytes at a time. Blocks written before a failure remain
                ' in path_dest until the failure check below deletes the file.
                Do
                    Try
                        readSize = cin.Read(data, 0, data.Length)
                    Catch ex As Exception
                        ' Setting cin to Nothing is the only failure signal: it marks the result
                        ' as failed and also skips closing the CryptoStream below.
                        cin = Nothing
                        Exit Do
                    End Try
                    If readSize = 0 Then
                        Exit Do
                    End If
                    fileOut.Write(data, 0, readSize)
                Loop
                ' A read loop that finished without an exception leaves cin set, so success is
                ' judged by whether it is Nothing.
                If cin IsNot Nothing Then
                    JudgBool = True
                Else
                    JudgBool = False
                End If
                ' Closes the output before End Using disposes it again, which is harmless;
                ' path_dest must be released before it can be deleted below.
                fileOut.Close()
            End Using

            '閉じる
            If cin IsNot Nothing Then
                ' Closing the CryptoStream also closes fileCRT, so the later fileCRT.Close is a
                ' no-op on the success path.
                cin.Close()
            End If
            ' After a failed read, fileCRT is closed here directly, which releases the temp file
            ' so it can be deleted.
            decryptor.Dispose()
            fileCRT.Close()

        Catch ex As Exception
            '一時ファイルを閉じて削除
            If fileCRT IsNot Nothing Then fileCRT.Close()
            ' Errors outside the read loop, such as failing to open path_dest, end here; the temp
            ' file is deleted, but path_dest is left as it is.
            If System.IO.File.Exists(tmpFileName) Then
                System.IO.File.Delete(tmpFileName)
            End If
            MessageBox.Show("復元データ作成中にエラーが発生しました(DLLエラー：データ作成B-1):" + vbCrLf + _
                            "エラー情報：" + ex.Message, "DLLエラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            '_decryptFile失敗
            Return False
        End Try

        '一時ファイル削除
        If System.IO.File.Exists(tmpFileName) Then
            ' The temp file holds ciphertext with its header restored and is removed on every path
            ' that gets this far.
            System.IO.File.Delete(tmpFileName)
        End If

        ' A failed decryption may have left partial plaintext in path_dest, so the file is deleted
        ' and False is returned.
        If Not JudgBool Then
            'ファイル削除
            If System.IO.File.Exists(path_dest) Then
                System.IO.File.Delete(path_dest)
            End If
            Return JudgBool
        End If

        '_decryptFile(DLL)完了
        Return JudgBool

    End Function

    ''' <summary>
    ''' テキスト（文字）を復号化する
    ''' </summary>
    ''' <param name="str_src">暗号化された文字列</param>
    ''' <param name="password">暗号化に使用したパスワード</param>
    ''' <returns>
    ''' 復号化された文字列
    ''' </returns>
    Public Shared Function DecryptString(ByVal str_src As String, ByVal password As String) As String

        ' Public entry point for string decryption. It returns Nothing for input that is not valid
        ' Base64, and an empty string when decryption fails.
        Return _DecryptString(str_src, password)

    End Function

    ''' <summary>
    ''' 暗号化された文字列を復号化する
    ''' </summary>
    ''' <param name="str_src">暗号化された文字列</param>
    ''' <param name="password">暗号化に使用したパスワード</param>
    ''' <returns>
    ''' 復号化された文字列
    ''' </returns>
    Private Shared Function _DecryptString(ByVal str_src As String, ByVal password As String) As String

        ' A Nothing or malformed str_src makes FromBase64String throw, which is turned into a
        ' Nothing result instead of an exception.
        Dim encBytes As Byte()
        Try
            'Base64エンコードされた文字列をバイト型配列に戻す
            encBytes = System.Convert.FromBase64String(str_src)
        Catch ex As Exception
            ' Callers can tell bad Base64 (Nothing) apart from a wrong password or damaged
            ' ciphertext (empty string).
            Return Nothing
        End Try

        '追加：位置転換 encBytes

        Dim strVal As List(Of Byte)
        Dim array1 As Byte()
        Dim array2 As Byte()

        strVal = New List(Of Byte)()
        ' Reverses the rotation from _EncryptString. For [c d e a b]: Length - Length\2 = 3, so
        ' array1 = the last 2 bytes [a b] and array2 = the first 3 bytes [c d e], which rebuilds
        ' [a b c d e].
        array1 = encBytes.Skip(encBytes.Length - encBytes.Length \ 2).Take(encBytes.Length \ 2).ToArray()
        array2 = encBytes.Skip(0).Take(encBytes.Length - encBytes.Length \ 2).ToArray()

        strVal.AddRange(array1)
        strVal.AddRange(array2)

        '追加：前処理
        Dim encBytes3 As Byte() = strVal.ToArray()
        Dim encBytes2(encBytes3.Length - 1) As Byte
        ' Reversing again restores the ciphertext order that the encryptor produced; this must
        ' come after the rotation is undone, the opposite order from _EncryptString.
        For i As Integer = 0 To encBytes3.Length - 1
            '反転コピー
            encBytes2(encBytes2.Length - 1 - i) = encBytes3(i)
        Next


        'RijndaelManagedオブジェクトを作成
        Dim rijndael As System.Security.Cryptography.RijndaelManaged = _
            New System.Security.Cryptography.RijndaelManaged()

        '共有キーと初期化ベクタを作成
        Dim key As Byte() = Nothing
        Dim iv As Byte() = Nothing
        ' Same derivation as _EncryptString; the key and IV match only when the password does.
        GenerateKeyFromPW(password, rijndael.KeySize, key, _
            rijndael.BlockSize, iv)

        '共有キーと初期化ベクタを設定
        rijndael.Key = key
        rijndael.IV = iv

        '復号化する
        '復号化に失敗すると例外CryptographicExceptionが発生
        Dim decryptor As System.Security.Cryptography.ICryptoTransform = _
            rijndael.CreateDecryptor()
        Dim decBytes As Byte()
        Try
            ' The whole buffer is decrypted in one call; a wrong password or an altered string
            ' normally fails the padding check and throws.
            decBytes = decryptor.TransformFinalBlock( _
                encBytes2, 0, encBytes2.Length)
            decryptor.Dispose()
        Catch ex As Exception
            decryptor.Dispose()
            ' The decryptor is disposed on both paths before leaving, and a decryption failure
            ' yields an empty string.
            Return ""
        End Try

        'バイト型配列を文字列に変換
        Return System.Text.Encoding.UTF8.GetString(decBytes)

    End Function

    ''' <summary>
    ''' 末尾のヘッダ部を元のファイル用に先頭へ移動
    ''' </summary>
    ''' <param name="path_src">元ファイルのパス</param>
    ''' <param name="path_dest">変換するファイルのパス</param>
    ''' <returns>
    ''' ヘッダ部を移動セットするDLL_True / False 
    ''' </returns>
    Private Shared Function CreateFooterByteMoveFile(ByVal path_src As String, ByVal path_dest As String) As Boolean

        ' Inverse of CreateHeaderByteMoveFile in one buffer: the last 123 bytes of path_src are
        ' moved back to the front in path_dest.
        Dim HeaderByte() As Byte = New Byte(122) {}     '変換したいヘッダー部分の配列
        Dim NextByte() As Byte                          '変換したいボディ部分の配列

        Dim NextByteSize As Integer = 0

        '暗号化されたファイルを読み込む
        'Using FileStream オブジェクト
        Using fileIn As New System.IO.FileStream(path_src, _
            System.IO.FileMode.Open, System.IO.FileAccess.Read)

            'ボディ部分のファイルサイズを取得する
            Try
                ' Everything except the final 123 bytes is body. Files shorter than 123 bytes or
                ' of 2 GB or more make this step throw, which is reported as False.
                NextByteSize = CInt(fileIn.Length) - HeaderByte.Length
                NextByte = New Byte(NextByteSize - 1) {}
            Catch ex As Exception
                MsgBox("復元データ作成中にエラーが発生しました(データ作成A-1-1) (" & NextByteSize & " Byte)" + vbCrLf + vbCrLf + _
                       "エラー情報：" + ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "DLLエラー")
                '_decryptFile失敗
                Return False
            End Try

            'ボディ部分を読み込む
            Try
                ' The body is read first, so the stream position then lies exactly 123 bytes
                ' before the end, where the header read picks up.
                fileIn.Read(NextByte, 0, NextByte.Length)
            Catch ex As Exception
                MsgBox("復元データ作成中にエラーが発生しました(データ作成A-1-2) (" & NextByteSize & " Byte)" + vbCrLf + vbCrLf + _
                       "エラー情報：" + ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "DLLエラー")
                '_decryptFile失敗
                Return False
            End Try

            'ヘッダー部分を読み込む
            Try
                fileIn.Read(HeaderByte, 0, HeaderByte.Length)
            Catch ex As Exception
                MsgBox("復元データ作成中にエラーが発生しました(データ作成A-1-3) (" & HeaderByte.Length & " Byte)" + vbCrLf + vbCrLf + _
                       "エラー情報：" + ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "DLLエラー")
                '_decryptFile失敗
                Return False
            End Try

        End Using

        'ボディの前にヘッダー部分をセットして移動する
        Try
            ' Header first, then body, restoring the order the ciphertext had before
            ' CreateHeaderByteMoveFile moved it; unlike the encrypt side, path_src is not deleted
            ' here.
            Using SetFileIn As New System.IO.FileStream(path_dest, _
                    System.IO.FileMode.Create, System.IO.FileAccess.Write)
                SetFileIn.Write(HeaderByte, 0, HeaderByte.Length)
                SetFileIn.Write(NextByte, 0, NextByte.Length)
            End Using
        Catch ex As Exception
            MsgBox("復元データ作成中にエラーが発生しました(データ作成A-2)" + vbCrLf + vbCrLf + _
                   "エラー情報：" + ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "DLLエラー")
            '_decryptFile失敗
            Return False
        End Try

        'メモリ解放
        Try
            ' Releases both arrays and forces a collection so a large body buffer does not outlive
            ' the call; errors here are ignored.
            NextByte = Nothing
            HeaderByte = Nothing
            System.GC.Collect()
        Catch ex As Exception

        End Try

        '完了
        Return True

    End Function

    ''' <summary>
    ''' 末尾のヘッダ部を元のファイル用に先頭へ移動(50MB単位で処理)
    ''' </summary>
    ''' <param name="path_src">元ファイルのパス</param>
    ''' <param name="path_dest">変換するファイルのパス</param>
    ''' <returns>
    ''' ヘッダ部を移動セットするDLL_True / False 
    ''' </returns>
    Private Shared Function CreateFooterByteMoveFile_Rev0005(ByVal path_src As String, ByVal path_dest As String) As Boolean

        ' Chunked inverse of CreateHeaderByteMoveFile_Rev0005: the trailing 123-byte header is
        ' written first, then the body is appended. The routine accepts either layout the encrypt
        ' side produces, because both end with the header.
        Dim HeaderByte() As Byte = New Byte(122) {}     '変換したいヘッダー部分の配列

        Dim FileInfo As New System.IO.FileInfo(path_src)
        ' Taken from FileInfo as a Long so that sizes beyond the Integer range can still be offset
        ' and chunked.
        Dim NextByteSize As Long = FileInfo.Length
        Dim NextByteSizeInt As Integer = 0

        '暗号化されたファイルを読み込む
        'Using FileStream オブジェクト

        'ヘッダーをコピー
        Try
            Using fileIn As New System.IO.FileStream(path_src, _
                System.IO.FileMode.Open, System.IO.FileAccess.Read)

                ' Seeking to length minus 123 reads the trailing header. A file shorter than 123
                ' bytes gives a negative offset, which throws and is reported as False.
                fileIn.Seek((NextByteSize - HeaderByte.Length), System.IO.SeekOrigin.Begin)
                fileIn.Read(HeaderByte, 0, HeaderByte.Length)
            End Using

        Catch ex As Exception
            MsgBox("復元データ作成中にエラーが発生しました(データ作成A-1-R)(Rev0005) (" & NextByteSize & " Byte)" + vbCrLf + vbCrLf + _
                   "エラー情報：" + ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "DLLエラー")
            '_decryptFile失敗
            Return False
        End Try

        'ボディの前にヘッダー部分をセットする
        Try
            Using SetFileIn As New System.IO.FileStream(path_dest, _
                    System.IO.FileMode.Create, System.IO.FileAccess.Write)
                ' Create starts path_dest with only the header; each body chunk below is appended
                ' after it.
                SetFileIn.Write(HeaderByte, 0, HeaderByte.Length)
            End Using
        Catch ex As Exception
            MsgBox("復元データ作成中にエラーが発生しました(データ作成A-1-W)(Rev0005) (" & NextByteSize & " Byte)" + vbCrLf + vbCrLf + _
                   "エラー情報：" + ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "DLLエラー")
            '_decryptFile失敗
            Return False
        End Try


        ' From here on NextByteSize is the body length, which is also the offset of the header, so
        ' chunk reads never include the trailing 123 bytes.
        NextByteSize = NextByteSize - HeaderByte.Length

        '透明性のことを考え 50MBの塊に分ける処理を追加(2015/03/06)
        NextByteSizeInt = 52428800
        ' The threshold applies to the body length. A 120,000,000-byte file has a 119,999,877-byte
        ' body and takes the chunked branch.
        If NextByteSize > NextByteSizeInt Then
            '透明性の処理
            Dim cntInt As Integer = CInt(NextByteSize \ NextByteSizeInt) + 1
            ' Example: 119999877 \ 52428800 = 2, plus 1, so 3 passes reading offsets 0, 52428800
            ' and 104857600.
            For i As Integer = 0 To (cntInt - 1)
                Dim ReadSizeInt As Integer
                If i <> cntInt - 1 Then
                    ReadSizeInt = NextByteSizeInt
                Else
                    ' The last pass reads the remainder, 119999877 - 104857600 = 15142277 bytes,
                    ' and stops just before the header. An exact multiple gives a zero-length last
                    ' pass.
                    ReadSizeInt = CInt(NextByteSize Mod NextByteSizeInt)
                End If

                'ボディ部分の配列を用意する
                Dim NextByteBody() As Byte = New Byte(ReadSizeInt - 1) {}
                '暗号化されたファイルを読み込む
                'Using FileStream オブジェクト
                Try
                    Using fileIn As New System.IO.FileStream(path_src, _
                        System.IO.FileMode.Open, System.IO.FileAccess.Read)

                        ' Body chunks start at the beginning of the file, because on this side the
                        ' header sits at the end; CLng avoids Integer overflow in the offset.
                        fileIn.Seek(CLng(NextByteSizeInt) * i, System.IO.SeekOrigin.Begin)
                        fileIn.Read(NextByteBody, 0, NextByteBody.Length)
                    End Using
                Catch ex As Exception
                    MsgBox("復元データ作成中にエラーが発生しました(データ作成A-L" & i + 1 & "-R" & ")(Rev0005) (" & FileInfo.Length & " Byte)" + vbCrLf + vbCrLf + _
                           "エラー情報：" + ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "DLLエラー")
                    '_decryptFile失敗
                    Return False
                End Try

                '変換後のファイルに追記する
                'Using FileStream オブジェクト
                Try
                    ' Append keeps the chunks in order after the header written above.
                    Using SetFileIn As New System.IO.FileStream(path_dest, _
                        System.IO.FileMode.Append, System.IO.FileAccess.Write)
                        SetFileIn.Write(NextByteBody, 0, NextByteBody.Length)
                    End Using
                Catch ex As Exception
                    MsgBox("復元データ作成中にエラーが発生しました(データ作成A-L" & i + 1 & "-W)(Rev0005) (" & FileInfo.Length & " Byte)" + vbCrLf + vbCrLf + _
                           "エラー情報：" + ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "DLLエラー")
                    '_decryptFile失敗
                    Return False
                End Try

            Next

        Else
            'ボディ部分の配列を用意する
            Dim NextByte() As Byte = New Byte(CInt(NextByteSize - 1)) {}

            'ボディ部分を読み込む
            Try
                ' Single-buffer branch for bodies up to 50 MB: one read from offset 0 covers the
                ' body and stops before the trailing header.
                Using fileIn As New System.IO.FileStream(path_src, _
                    System.IO.FileMode.Open, System.IO.FileAccess.Read)
                    fileIn.Read(NextByte, 0, NextByte.Length)
                End Using
            Catch ex As Exception
                MsgBox("復元データ作成中にエラーが発生しました(データ作成A-2-R)(Rev0005) (" & FileInfo.Length & " Byte)" + vbCrLf + vbCrLf + _
                       "エラー情報：" + ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "DLLエラー")
                '_decryptFile失敗
                Return False
            End Try


            'ヘッダー部分の後にボディ部分をセットする
            Try
                ' Append adds the body after the header already written to path_dest, finishing
                ' the header-then-body layout.
                Using SetFileIn As New System.IO.FileStream(path_dest, _
                            System.IO.FileMode.Append, System.IO.FileAccess.Write)
                    SetFileIn.Write(NextByte, 0, NextByte.Length)

                End Using
            Catch ex As Exception
                MsgBox("復元データ作成中にエラーが発生しました(データ作成A-2-W)(Rev0005) (" & FileInfo.Length & " Byte)" + vbCrLf + vbCrLf + _
                       "エラー情報：" + ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "DLLエラー")
                '_decryptFile失敗
                Return False
            End Try

        End If

        ' True means path_dest holds the ciphertext in its original order, ready for the
        ' decrypting CryptoStream in _DecryptFile.
        Return True

    End Function



End Class
