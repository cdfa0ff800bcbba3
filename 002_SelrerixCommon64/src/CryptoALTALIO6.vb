Imports VB6 = Microsoft.VisualBasic

Public Class CryptoALTALIO6


    Public Shared Function EncryptString(str_src As String) As String
        Return _EncryptString(str_src)
    End Function

    Private Shared Function _EncryptString(str As String) As String
        Dim strValue As String
        Dim strOrg As String = str
        Dim strChar As String
        Dim strAsc As String = ""
        Dim i As Integer = 1
        Dim strTemp01 As String
        Dim strTemp As String
        Dim intPos As Integer
        Dim intSum As Integer
        Dim strRtn As String

        ' Only the first four characters are encoded, each as its character code padded to three
        ' digits, so "ABCD" gives "065066067068". The input needs at least four characters: past
        ' the end, Mid returns an empty string, which AscW rejects with an exception.
        Do
            strChar = VB6.Mid(strOrg, i, 1)
            strValue = VB6.Format(VB6.AscW(strChar), "000")
            strAsc &= strValue
            i += 1
            If i >= 5 Then Exit Do
        Loop
        '자리수 맞추기
        Randomize()
        ' The random digit 1 to 9 is written first, then the string is rotated left by that many
        ' places. With 3, "065066067068" becomes "3066067068065", 13 digits.
        intPos = CInt(Int(9 * Rnd() + 1))
        strTemp = intPos & VB6.Mid(strAsc, intPos + 1) & strAsc.Substring(0, intPos)
        strTemp01 = strTemp
        Randomize()
        ' A second rotation is applied the same way to the 13-digit result, giving 14 digits; the
        ' decoder undoes it first.
        intPos = CInt(Int(9 * Rnd() + 1))
        strTemp = intPos & VB6.Mid(strTemp01, intPos + 1) & strTemp01.Substring(0, intPos)

        intSum = 0
        ' Only 14 digits exist here. Mid returns an empty string at position 15, and Val of that
        ' is 0, so the sum covers exactly the 14 digits.
        For i = 1 To 15
            intSum = CInt(intSum + Val(VB6.Mid(strTemp, i, 1)))
        Next
        ' The three-digit sum prefix brings the string to 17 characters. The decoder recomputes
        ' this sum to reject altered input.
        strTemp = intSum.ToString("000") & strTemp

        strRtn = ""
        For i = 1 To 17
            strChar = VB6.Mid(strTemp, i, 1)
            If strChar = "" Then Exit For
            Randomize()
            ' CInt rounds a value from 1 up to below 3, so intPos is 1, 2 or 3. Only 2 swaps the
            ' digit for its letter, so the same input encrypts differently on each call.
            intPos = CInt(2 * Rnd() + 1)

            If intPos = 2 Then
                Select Case strChar
                    Case "1"
                        strChar = "J"
                    Case "2"
                        strChar = "I"
                    Case "3"
                        strChar = "H"
                    Case "4"
                        strChar = "G"
                    Case "5"
                        strChar = "F"
                    Case "6"
                        strChar = "E"
                    Case "7"
                        strChar = "D"
                    Case "8"
                        strChar = "C"
                    Case "9"
                        strChar = "B"
                    Case "0"
                        strChar = "A"
                End Select
            End If
            strRtn &= strChar
        Next

        ' The leading "0" carries no data and is stripped by the decoder.
        Return "0" & strRtn

    End Function

    Public Shared Function DecryptString(str_src As String) As String
        Return _DecryptString(str_src)
    End Function

    Private Shared Function _DecryptString(str As String) As String
        Dim strSum As String
        Dim strChar As String
        Dim strTemp As String
        Dim strAsc As String = ""
        Dim i As Integer = 1
        Dim strRtn As String
        Dim intPos As Integer
        Dim sumTotal As Integer, sumLoop As Integer

        If str = "" Then Return ""
        If str.Length < 1 Then Return ""

        strTemp = str.Substring(1)

        strAsc = ""
        ' Digits have no Case and pass through unchanged. Letters A to J map back to the digits
        ' they replaced.
        For i = 1 To 17
            strChar = VB6.Mid(strTemp, i, 1)
            If strChar = "" Then Exit For
            Select Case strChar
                Case "J"
                    strChar = "1"
                Case "I"
                    strChar = "2"
                Case "H"
                    strChar = "3"
                Case "G"
                    strChar = "4"
                Case "F"
                    strChar = "5"
                Case "E"
                    strChar = "6"
                Case "D"
                    strChar = "7"
                Case "C"
                    strChar = "8"
                Case "B"
                    strChar = "9"
                Case "A"
                    strChar = "0"
            End Select
            strAsc &= strChar
        Next

        sumTotal = CInt(strAsc.Substring(0, 3))

        sumLoop = 0
        For i = 4 To 17
            sumLoop = CInt(sumLoop + Val(VB6.Mid(strAsc, i, 1)))
        Next
        ' A checksum mismatch yields an empty string, the same result as empty input.
        If sumTotal <> sumLoop Then Return ""

        strAsc = VB6Strings.Right(strAsc, 14)
        ' This reads the outer rotation count, then rotates the remaining 13 digits right by it to
        ' restore the first-stage string.
        intPos = CInt(strAsc.Substring(0, 1))
        strAsc = VB6Strings.Right(strAsc, 13)
        strSum = VB6Strings.Right(strAsc, intPos) & strAsc.Substring(0, 13 - intPos)

        ' The same undoing is applied to the inner rotation, leaving the original 12 digits.
        intPos = CInt(strSum.Substring(0, 1))
        strAsc = VB6Strings.Right(strSum, 12)
        strSum = VB6Strings.Right(strAsc, intPos) & VB6Strings.Left(strAsc, 12 - intPos)

        strRtn = ""
        ' The loop reads four three-digit codes at positions 1, 4, 7 and 10 and turns them back
        ' into characters.
        For i = 1 To 10 Step 3
            strChar = ChrW(CInt(VB6.Mid(strSum, i, 3)))
            strRtn &= strChar
        Next
        Return strRtn
    End Function

End Class
