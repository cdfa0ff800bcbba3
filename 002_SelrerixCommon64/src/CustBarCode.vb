' Builds a black-on-white bar code image from a seven-character postcode and an address.
' GetCustBarCode checks the input. GetAddrDispNum reduces the address to digits, capital letters
' and hyphens. The drawing code then lays 23 equal blocks from left to right. The address text is
' split into codes, a letter becoming a control code plus a digit, and is padded or cut to 13
' codes. A modulo-19 check code over the postcode and address codes follows. The running x
' position is the only state carried between steps: the main routine adds one block width after
' each symbol, while the per-symbol helpers receive it by value and place their bars inside that
' block.
Imports System.Drawing

''' <summary>
''' Holds only Shared members and no mutable fields; the read-only sizes fix the geometry, so each
''' call to GetCustBarCode works from its arguments alone and leaves nothing behind for the next
''' call.
''' </summary>
Public Class CustBarCode

#Region " パラメータ"
    '幅
    Private Shared ReadOnly UNIT_SIZE As Integer = 2

    'ブロックサイズ
    Private Shared ReadOnly BLOCK_SIZE As Integer = UNIT_SIZE * 6

    '長バー
    Private Shared ReadOnly LONG_BAR As Integer = UNIT_SIZE * 6

    '半長バー
    Private Shared ReadOnly SEMILONG_BAR As Integer = UNIT_SIZE * 4

    '中囲みバー
    Private Shared ReadOnly TIMING_BAR As Integer = UNIT_SIZE * 2
#End Region

#Region "外部エントリ"
    ''' <summary>
    ''' Returns Nothing if the postcode is not 7 characters after hyphens are removed, if its last
    ''' four characters are 0000, if addr is empty, or if drawing throws, and msg then says why.
    ''' Otherwise the caller owns the new Bitmap.
    ''' </summary>
    Public Shared Function GetCustBarCode(postcode As String, addr As String, ByRef msg As String) As Image
        ' Passes its arguments straight through; msg is written only on the paths that return
        ' Nothing, so a caller should test the returned image rather than msg.
        Return _GetCustBarCode(postcode, addr, msg)
    End Function
#End Region

#Region "事前チェックとメインルーチン"
    ''' <summary>
    ''' The input checks, the bitmap creation and GetAddrDispNum all run before the Try, so an
    ''' exception from them reaches the caller instead of being put into msg; only the drawing steps
    ''' are caught.
    ''' </summary>
    Private Shared Function _GetCustBarCode(postcode As String, addr As String, ByRef msg As String) As Image
        Dim pos_x As Integer, i As Integer

        Dim addr_text As String
        Dim bmp As Bitmap

        Dim post_list As List(Of String)
        Dim addr_list As List(Of String)

        'もっと正しく出力するならここでデータのチェックをする
        postcode = postcode.Replace("-", "")

        ' Only ASCII hyphens are removed before this count, so "123-4567" becomes 1234567 and
        ' passes, while "123 4567" still has 8 characters and is refused here.
        If postcode.Length <> 7 Then
            msg = "郵便番号が7桁ではありません"
            Return Nothing
        End If

        ' Looks at the last four of the seven characters, so 1000000 is refused but 1000001
        ' passes.
        If postcode.Substring(postcode.Length - 4).Equals("0000") Then
            msg = "郵便番号が代表番号(町域番号が｢0000｣)のため出力しません"
            Return Nothing
        End If

        ' Only the exact empty string is refused; an address of spaces passes, reduces to an empty
        ' address text, and later gives 13 CC4 codes.
        If addr.Equals("") Then
            msg = "住所が空欄です"
            Return Nothing
        End If

        ' addr_text is the address reduced to digits, capital letters and single hyphens; for
        ' example 依田133F4ホカ gives 133-4.
        addr_text = GetAddrDispNum(addr)

        ' 23 blocks of 12 pixels give a 276 by 12 image: one start code, 7 postcode codes, 13
        ' address codes, one check code and one stop code, one symbol per block.
        bmp = New Bitmap(BLOCK_SIZE * 23, BLOCK_SIZE)


        'ここからバーコードを描画する
        Try
            Using g As Graphics = Graphics.FromImage(bmp)
                ' A new Bitmap starts fully transparent, so the whole area is painted white before
                ' any black bar goes on it.
                g.FillRectangle(Brushes.White, 0, 0, bmp.Width, bmp.Height)
                pos_x = 0

                ' The start code takes block 0; DrawCodeStart gets pos_x by value, so the block
                ' step is added here after it returns.
                DrawCodeStart(g, pos_x)
                pos_x += BLOCK_SIZE

                '郵便でバーコード描画
                post_list = New List(Of String)
                ' Each character becomes one entry without a digit check; a character with no case
                ' in DrawBarCode or GetCheckDigit, such as a space, leaves its block white and
                ' adds 0 to the check total.
                For Each s As Char In postcode.ToArray
                    post_list.Add(CStr(s))
                Next

                ' After this loop pos_x is 12 + 7 × 12 = 96, the left edge of the first address
                ' block.
                For i = 0 To post_list.Count - 1
                    DrawBarCode(g, post_list(i), pos_x)
                    pos_x += BLOCK_SIZE
                Next

                '住所のバーコード描画
                addr_list = New List(Of String)
                ' addr_text holds only 0-9, A-Z and "-" here. A letter takes two entries, a control
                ' code and a digit (A is CC1 0, K is CC2 0, U is CC3 0), and the rest one each.
                For Each s As Char In addr_text.ToArray
                    If s >= "A"c AndAlso s <= "Z"c Then
                        ' Example M: Asc gives 77, minus 65 is 12, so 12 \ 10 + 1 gives CC2 and 12
                        ' Mod 10 gives 2, the same pair GetCheckDigit and DrawBarCode use for M.
                        addr_list.Add("CC" & CStr((Asc(s) - 65) \ 10 + 1))
                        addr_list.Add(CStr((Asc(s) - 65) Mod 10))
                    Else
                        ' Digits and "-" pass through as one entry each.
                        addr_list.Add(CStr(s))
                    End If
                Next

                ' Pads the address part to exactly 13 codes with CC4, or cuts it there. Example: "11-3"
                ' gives 4 entries, so 9 CC4 are added. Each padding code counts 14 in the check digit.
                If addr_list.Count < 13 Then
                    For i = addr_list.Count To 12
                        addr_list.Add("CC4")
                    Next
                Else
                    ' With Count exactly 13 this removes nothing; beyond 13 the later codes are
                    ' dropped before both drawing and the check digit, so the two see the same 13
                    ' codes.
                    addr_list.RemoveRange(13, addr_list.Count - 13)
                End If

                ' The 13 address blocks run from x 96 to 252, leaving pos_x at the check digit
                ' block.
                For i = 0 To addr_list.Count - 1
                    DrawBarCode(g, addr_list(i), pos_x)
                    pos_x += BLOCK_SIZE
                Next

                '顧客コード描画
                DrawCheckDigit(g, post_list, addr_list, pos_x)

                ' DrawCheckDigit takes pos_x ByRef and has already moved it past the check digit,
                ' so the stop code lands in the last block.
                DrawCodeStop(g, pos_x)
            End Using
        Catch ex As Exception
            ' Any exception while drawing makes the method return Nothing with the exception text
            ' in msg; the partly drawn bitmap is not returned.
            msg = ex.Message
            bmp = Nothing
        End Try
        Return bmp
    End Function
#End Region

#Region "作成用補助ルーチン"
    ''' <summary>
    ''' Works in passes over one string. It narrows and uppercases the text, drops punctuation, and
    ''' turns kanji numerals before a set of markers into Arabic numbers. Every other character then
    ''' becomes "-", runs of letters are blanked, and hyphens are collapsed. Last, it tidies hyphens
    ''' next to letters and an F between or after digits. Each pass either rebuilds the text into
    ''' str or edits strAddress in place, and the two are handed over between passes.
    ''' </summary>
    Private Shared Function GetAddrDispNum(strAddress As String) As String
        '住所をバーコード表現用に変換するルーチン
        '漢数字を算用数字に変換し記号や全角を半角に変換する．
        '本来は「-」「F」「\」なども扱えるが，機能を簡素化するため扱っていない．
        Dim str As String, strCharacter As String, strOld As String
        Dim strLetter As String, strTmpAddress As String
        Dim intCount As Integer, intLen As Integer
        Dim intNumber As Integer, intUnit As Integer, intI As Integer, intJ As Integer

        str = ""
        strCharacter = ""
        strOld = ""
        strLetter = ""

        intLen = Len(strAddress)

        '住所の中の英数を半角にする
        For intI = 1 To intLen
            strCharacter = Mid(strAddress, intI, 1)
            ' StrConv Narrow also turns full-width katakana such as ノ into half-width, which is
            ' why ﾉ is mapped back to ノ further down before the marker search.
            strTmpAddress = StrConv(StrConv(strCharacter, VbStrConv.Narrow), VbStrConv.Uppercase)
            str = str & strTmpAddress
        Next intI

        '無効コードの削除
        'ex. :
        str = Replace(str, "&", "")
        str = Replace(str, "/", "")
        ' The half-width forms ･ and ｡ are what the narrowing above makes of ・ and 。, so removing
        ' them covers both widths.
        str = Replace(str, "･", "")
        'ex. 県道
        str = Replace(str, ".", "")
        str = Replace(str, "｡", "")
        '＊例外
        'ex. 加茂川本通り(トオリ)
        str = Replace(str, "(", "")
        str = Replace(str, ")", "")
        'ex. 鳥飼さぬきノ町
        str = Replace(str, "ﾉ", "ノ")

        strAddress = str

        '「丁,丁目,番、番地,号,地割,線」に続く漢数字を算用数字に変換
        '「の(ex.1の1)」、「ノ(ex.出屋敷上之町ノ5番地の4)」に続く漢数字を算用数字に変換
        For intI = 1 To 9
            ' The markers are tried in this order, each only at its first occurrence. 丁 comes
            ' before 丁目 and 番 before 番地, so after 丁 has converted its numerals, the longer marker
            ' finds digits right before it; the scan stops at once and nothing changes.
            If intI = 1 Then
                strLetter = "丁"
            ElseIf intI = 2 Then
                strLetter = "丁目"
            ElseIf intI = 3 Then
                strLetter = "番"
            ElseIf intI = 4 Then
                strLetter = "番地"
            ElseIf intI = 5 Then
                strLetter = "号"
            ElseIf intI = 6 Then
                strLetter = "地割"
            ElseIf intI = 7 Then
                strLetter = "線"
            ElseIf intI = 8 Then
                strLetter = "の"
            ElseIf intI = 9 Then
                strLetter = "ノ"
            End If
            intCount = 0    '算用数字への変換文字数
            intCount = InStr(1, strAddress, strLetter)  ' "丁","丁目","番","番地","号","地割","線"の登場文字位置
            ' intNumber collects the value and intUnit counts numerals read; both restart for each
            ' marker.
            intNumber = 0
            intUnit = 0
            ' InStr returns 0 when the marker is absent. A marker at position 1 has nothing to its
            ' left, so the inner loop does not run and intNumber stays 0.
            If intCount > 0 Then    '単語が存在する
                For intJ = intCount - 1 To 1 Step -1   ' "丁","丁目","番","番地","号","地割","線"の直前文字から左に向かって処理
                    strCharacter = Mid(strAddress, intJ, 1) '一文字取り出し
                    ' strOld is the character and its left neighbour, used to spot a tens pair
                    ' such as 三十; at intJ 1, Math.Max keeps the start at 1, so it then holds the
                    ' character and the one to its right.
                    strOld = Mid(strAddress, Math.Max(intJ - 1, 1), 2)   '二文字取り出し
                    ' The scan reads right to left, and intUnit counts the numerals read, a tens pair
                    ' as one. Example 十一番: 一 gives 1, then 十 with intUnit 1 adds 10, giving 11
                    ' with intUnit 2.
                    If strCharacter = "一" Then
                        intNumber = intNumber + 1 + (intUnit * 10)
                    ElseIf strCharacter = "二" Then
                        intNumber = intNumber + 2 + (intUnit * 10)
                    ElseIf strCharacter = "三" Then
                        intNumber = intNumber + 3 + (intUnit * 10)
                    ElseIf strCharacter = "四" Then
                        intNumber = intNumber + 4 + (intUnit * 10)
                    ElseIf strCharacter = "五" Then
                        intNumber = intNumber + 5 + (intUnit * 10)
                    ElseIf strCharacter = "六" Then
                        intNumber = intNumber + 6 + (intUnit * 10)
                    ElseIf strCharacter = "七" Then
                        intNumber = intNumber + 7 + (intUnit * 10)
                    ElseIf strCharacter = "八" Then
                        intNumber = intNumber + 8 + (intUnit * 10)
                    ElseIf strCharacter = "九" Then
                        intNumber = intNumber + 9 + (intUnit * 10)
                    ElseIf strCharacter = "十" Then
                        ' 二十 to 九十 are read as one pair: intJ steps over the multiplier. The tens
                        ' are added when at most one digit sat to their right.
                        If strOld = "二十" Then
                            ' Example 三十五番: 五 gives 5 with intUnit 1, then 十 sees 三十 and adds 30
                            ' for 35, and intJ moves onto 三, so the loop ends after this step.
                            If intUnit <= 1 Then intNumber = intNumber + 20
                            intJ = intJ - 1
                        ElseIf strOld = "三十" Then
                            If intUnit <= 1 Then intNumber = intNumber + 30
                            intJ = intJ - 1
                        ElseIf strOld = "四十" Then
                            If intUnit <= 1 Then intNumber = intNumber + 40
                            intJ = intJ - 1
                        ElseIf strOld = "五十" Then
                            If intUnit <= 1 Then intNumber = intNumber + 50
                            intJ = intJ - 1
                        ElseIf strOld = "六十" Then
                            If intUnit <= 1 Then intNumber = intNumber + 60
                            intJ = intJ - 1
                        ElseIf strOld = "七十" Then
                            If intUnit <= 1 Then intNumber = intNumber + 70
                            intJ = intJ - 1
                        ElseIf strOld = "八十" Then
                            If intUnit <= 1 Then intNumber = intNumber + 80
                            intJ = intJ - 1
                        ElseIf strOld = "九十" Then
                            If intUnit <= 1 Then intNumber = intNumber + 90
                            intJ = intJ - 1
                        Else
                            ' A lone 十 with nothing read yet is 10; after one digit it adds 10, so
                            ' 十五番 gives 15.
                            If intUnit = 0 Then
                                intNumber = 10
                            ElseIf intUnit = 1 Then
                                intNumber = intNumber + 10
                            End If
                        End If
                    Else
                        Exit For    '漢数字が無ければ変換処理を抜ける　ex. 下之町A4番地
                    End If
                    intUnit = intUnit + 1
                Next intJ
                ' The prefix is cut at intJ, the last character that is not a numeral read, which
                ' drops the numerals that were read, a tens pair included. Example X十一番: intJ 1
                ' keeps "X", giving X11番.
                If intNumber > 0 Then
                    '漢数字を算用数字に変換:strLetterは漢数字に続く"丁","丁目","番","番地","号","地割","線","の","ノ"
                    str = Mid(strAddress, 1, intJ) & Trim(Conversion.Str(intNumber)) & Mid(strAddress, intCount)
                    ' str holds the prefix, the number without the leading space Conversion.Str
                    ' gives positive values, and the rest from the marker on; later markers search
                    ' this updated text. When the scan ran out instead of hitting Exit For, intJ
                    ' ended at 0 and the prefix was empty.
                    strAddress = str
                End If
            End If
        Next intI
        ' str already equals strAddress here, whether or not any marker converted, because each
        ' conversion stores the same text in both.
        strAddress = str
        intLen = Len(strAddress)
        str = ""

        '数字"0-9"と英字"A-Z"以外の文字を"-"に変換
        For intI = 1 To intLen
            strCharacter = Mid(strAddress, intI, 1)
            ' Only codes 48-57 (0-9) and 65-90 (A-Z) are kept; every kanji, kana, space or symbol
            ' left becomes one "-", so the length does not change in this pass.
            If Asc(strCharacter) >= 48 And Asc(strCharacter) <= 57 Then
                str = str & strCharacter
            ElseIf Asc(strCharacter) >= 65 And Asc(strCharacter) <= 90 Then
                str = str & strCharacter
            Else
                str = str & "-"
            End If
        Next intI
        strAddress = str
        intLen = Len(strAddress)

        '依田A11番地-3
        str = ""
        ' Single letters are kept, and runs of two or more letters are replaced by hyphens of the
        ' same length. Example: "--AB12" becomes "----12", while "--A12" stays.
        For intI = 1 To intLen
            strCharacter = Mid(strAddress, intI, 1)  ':  Mid(文字列, 開始位置, 取り出す文字数)
            intCount = 0
            If Asc(strCharacter) >= 65 And Asc(strCharacter) <= 90 Then
                intCount = 1
                For intJ = intI + 1 To intLen
                    strCharacter = Mid(strAddress, intJ, 1)
                    If Asc(strCharacter) >= 65 And Asc(strCharacter) <= 90 Then
                        intCount = intCount + 1
                    Else
                        Exit For
                    End If
                Next intJ
            End If
            If intCount > 1 Then   '依田の場合
                strAddress = Mid(strAddress, 1, intI - 1) & Mid("------------------------------", 1, intCount) & Mid(strAddress, intI + intCount)
            End If
            ' intI jumps past the run so its letters are not counted again; after a single letter
            ' the next character is skipped too, and it is never a letter, since a letter there
            ' would have made the run longer.
            intI = intI + intCount
        Next intI

        '文字"-"の複数表現を削除,"-"直続く"-"を削除
        intLen = Len(strAddress)  ' 9
        str = ""
        For intI = 1 To intLen
            strCharacter = Mid(strAddress, intI, 1)   ' "-"
            ' strLetter still holds ノ from the marker loop, so the first character is never taken
            ' as a repeat. Example: "--A11---3" becomes "-A11-3".
            If strLetter = "-" And strCharacter = "-" Then
                str = str
            Else
                str = str & strCharacter
            End If
            strLetter = strCharacter  ' "-"
        Next intI
        strAddress = str  ' 99-8-1

        '先頭の"-"を削除
        If strAddress.Substring(0, 1) = "-" Then strAddress = Mid(strAddress, 2)

        '末尾の"-"を削除
        If strAddress.Length <> 0 Then
            ' After the leading and trailing hyphens are cut, "-A11-3-" for example becomes
            ' "A11-3".
            If strAddress.Substring(strAddress.Length - 1) = "-" Then
                strAddress = Mid(strAddress, 1, Len(strAddress) - 1)
            End If
        End If

        str = strAddress
        intLen = Len(str)

        '予定に「A1」の後にハイフンは付けない．(例A-1)
        str = ""
        For intI = 1 To intLen
            strCharacter = Mid(strAddress, intI, 1)  '1文字
            If (Asc(strCharacter) >= 65 And Asc(strCharacter) <= 90) Then
                ' intI moves to the character after the letter; a "-" there is marked with "\"
                ' rather than removed, so length and positions stay fixed until all marks are
                ' deleted together below. Example: "A-1" becomes "A\1", then "A1".
                intI = intI + 1
                strCharacter = Mid(strAddress, intI, 1)
                If strCharacter = "-" Then strAddress = Mid(strAddress, 1, intI - 1) & "\" & Mid(strAddress, intI + 1) ' 半端箇所に"\"置き換え
            End If
        Next intI

        '予定に「1」の前にハイフンは付けない．(例-1)
        For intI = intLen To 2 Step -1
            strCharacter = Mid(strAddress, intI, 1)  '1文字取り出し
            If (Asc(strCharacter) >= 65 And Asc(strCharacter) <= 90) Then
                ' The same marking toward the left: "1-B" becomes "1\B" and then "1B". A hyphen
                ' between two letters is marked by whichever pass reaches it first.
                intI = intI - 1
                strCharacter = Mid(strAddress, intI, 1)  '1文字取り出し
                If strCharacter = "-" Then strAddress = Mid(strAddress, 1, intI - 1) & "\" & Mid(strAddress, intI + 1) ' 半端箇所に"\"置き換え
            End If
        Next intI

        ' Deleting all marks at once is what shortens the text, so intLen is taken again here.
        str = strAddress.Replace("\", "")  '"\"を削除
        intLen = Len(str)
        strAddress = str

        '依田133F4ホカ(F4は「-」に変換)
        str = ""
        ' A three-character window moves along the text; a digit, F, digit run has its F marked
        ' with "\", which then turns into "-". Example: 133F4 becomes 133-4.
        For intI = 1 To intLen - 2
            strCharacter = Mid(strAddress, intI, 3)
            If (Asc(strCharacter.Substring(0, 1)) >= 48 And Asc(strCharacter.Substring(0, 1)) <= 57) And Mid(strCharacter, 2, 1) = "F" And (Asc(strCharacter.Substring(strCharacter.Length - 1)) >= 48 And Asc(strCharacter.Substring(strCharacter.Length - 1)) <= 57) Then
                ' Mid up to intI keeps the digit, and the rest starts at intI + 2, the character
                ' after F, so the text keeps its length during the scan.
                strAddress = Mid(strAddress, 1, intI) & Chr(92) & Mid(strAddress, intI + 2)
            End If
        Next intI
        str = strAddress.Replace("\", "-")

        ' An address with nothing left returns empty here, and the caller then fills all 13
        ' address codes with CC4.
        If (str.Equals("")) Then Return str

        intLen = Len(str)
        strAddress = str

        '依田七46の「-x」を削除
        For intI = intLen To Math.Max(intLen - 1, 1) Step -1
            ' Only the last two start positions are checked. At intLen the pair is a single
            ' character and cannot match, so the cut happens only when the text ends in a digit
            ' followed by F; for example, 12F gives 12.
            strCharacter = Mid(strAddress, intI, 2)

            If (Asc(strCharacter.Substring(0, 1)) >= 48 And Asc(strCharacter.Substring(0, 1)) <= 57) And Mid(strCharacter, 2, 1) = "F" Then
                strAddress = Mid(strAddress, 1, intI)
            End If
        Next intI
        str = strAddress


        Return str
    End Function

    ''' <summary>
    ''' Draws the check code as one block after the 13 address codes and moves the caller's pos_x
    ''' ByRef from 252 to 264, so the stop code gets the last block.
    ''' </summary>
    Private Shared Sub DrawCheckDigit(g As Graphics, post_list As List(Of String), addr_list As List(Of String), ByRef pos_x As Integer)
        Dim chk_str = GetCheckDigitCode(GetCheckDigit(post_list, addr_list))
        DrawBarCode(g, chk_str, pos_x)
        pos_x += BLOCK_SIZE
    End Sub

    ''' <summary>
    ''' Inverts the weights GetCheckDigit uses: 0-9 map to digits, 10 to "-", and 11-18 to CC1-CC8,
    ''' which covers every value a Mod 19 result can take.
    ''' </summary>
    Private Shared Function GetCheckDigitCode(chkdigit_int As Integer) As String
        Dim str_code As String = ""

        Select Case chkdigit_int
            Case 0 To 9
                str_code = CStr(chkdigit_int)
            Case 10
                str_code = "-"
            Case 11
                str_code = "CC1"
            Case 12
                str_code = "CC2"
            Case 13
                str_code = "CC3"
            Case 14
                str_code = "CC4"
            Case 15
                str_code = "CC5"
            Case 16
                str_code = "CC6"
            Case 17
                str_code = "CC7"
            Case 18
                str_code = "CC8"
        End Select

        Return str_code
    End Function


    ''' <summary>
    ''' Merges the postcode entries, then the address entries, into one list in drawn order; an
    ''' entry that is already a digit, "-" or a control code passes through Case Else unchanged.
    ''' </summary>
    Private Shared Function GetCheckDigit(post_list As List(Of String), addr_list As List(Of String)) As Integer

        Dim str_list = New List(Of String)
        str_list.AddRange(post_list)

        'CheckDigit用のADDRバーコードリストを作成
        For Each s As String In addr_list
            Select Case s
                Case "A"
                    str_list.Add("CC1")
                    str_list.Add("0")
                Case "B"
                    str_list.Add("CC1")
                    str_list.Add("1")
                Case "C"
                    str_list.Add("CC1")
                    str_list.Add("2")
                Case "D"
                    str_list.Add("CC1")
                    str_list.Add("3")
                Case "E"
                    str_list.Add("CC1")
                    str_list.Add("4")
                Case "F"
                    str_list.Add("CC1")
                    str_list.Add("5")
                Case "G"
                    str_list.Add("CC1")
                    str_list.Add("6")
                Case "H"
                    str_list.Add("CC1")
                    str_list.Add("7")
                Case "I"
                    str_list.Add("CC1")
                    str_list.Add("8")
                Case "J"
                    str_list.Add("CC1")
                    str_list.Add("9")
                Case "K"
                    str_list.Add("CC2")
                    str_list.Add("0")
                Case "L"
                    str_list.Add("CC2")
                    str_list.Add("1")
                Case "M"
                    str_list.Add("CC2")
                    str_list.Add("2")
                Case "N"
                    str_list.Add("CC2")
                    str_list.Add("3")
                Case "O"
                    str_list.Add("CC2")
                    str_list.Add("4")
                Case "P"
                    str_list.Add("CC2")
                    str_list.Add("5")
                Case "Q"
                    str_list.Add("CC2")
                    str_list.Add("6")
                Case "R"
                    str_list.Add("CC2")
                    str_list.Add("7")
                Case "S"
                    str_list.Add("CC2")
                    str_list.Add("8")
                Case "T"
                    str_list.Add("CC2")
                    str_list.Add("9")
                Case "U"
                    str_list.Add("CC3")
                    str_list.Add("0")
                Case "V"
                    str_list.Add("CC3")
                    str_list.Add("1")
                Case "W"
                    str_list.Add("CC3")
                    str_list.Add("2")
                Case "X"
                    str_list.Add("CC3")
                    str_list.Add("3")
                Case "Y"
                    str_list.Add("CC3")
                    str_list.Add("4")
                Case "Z"
                    str_list.Add("CC3")
                    str_list.Add("5")
                Case Else
                    str_list.Add(s)
            End Select
        Next

        Return GetCheckDigit(str_list)
    End Function

    ''' <summary>
    ''' Digits weigh their own value, "-" weighs 10, and CCn weighs 10 + n, so CC4 adds 14; a string
    ''' with no case adds 0. The result is what must be added to reach the next multiple of 19.
    ''' </summary>
    Private Shared Function GetCheckDigit(bar_list As List(Of String)) As Integer

        Dim total = 0

        For i As Integer = 0 To bar_list.Count - 1
            Dim s = bar_list(i)
            Select Case s
                Case "1", "2", "3", "4", "5", "6", "7", "8", "9", "0"
                    total += CInt(s)
                Case "CC1", "CC2", "CC3", "CC4", "CC5", "CC6", "CC7", "CC8"
                    total += 10 + CInt(s.Substring(2))
                Case "-"
                    total += 10
            End Select
        Next

        ' Example: postcode 1234567 (28) with address 11-3 (1 + 1 + 10 + 3 = 15) and 9 CC4 (126)
        ' totals 169. 169 \ 19 = 8, 9 × 19 = 171, and 171 - 169 = 2, so the code drawn is "2". A
        ' total of 171 gives 19 Mod 19 = 0.
        Return (((total \ 19) + 1) * 19 - total) Mod 19
    End Function

    ''' <summary>
    ''' Picks the bar pattern for one code at pos_x; a string with no case draws nothing, and the
    ''' caller still moves on one block.
    ''' </summary>
    Private Shared Sub DrawBarCode(g As Graphics, s As String, pos_x As Integer)
        Select Case s
            Case "1"
                DrawCode1(g, pos_x)
            Case "2"
                DrawCode2(g, pos_x)
            Case "3"
                DrawCode3(g, pos_x)
            Case "4"
                DrawCode4(g, pos_x)
            Case "5"
                DrawCode5(g, pos_x)
            Case "6"
                DrawCode6(g, pos_x)
            Case "7"
                DrawCode7(g, pos_x)
            Case "8"
                DrawCode8(g, pos_x)
            Case "9"
                DrawCode9(g, pos_x)
            Case "0"
                DrawCode0(g, pos_x)
            Case "-"
                DrawCodeHyphen(g, pos_x)
            Case "CC1"
                DrawCodeCC1(g, pos_x)
            Case "CC2"
                DrawCodeCC2(g, pos_x)
            Case "CC3"
                DrawCodeCC3(g, pos_x)
            Case "CC4"
                DrawCodeCC4(g, pos_x)
            Case "CC5"
                DrawCodeCC5(g, pos_x)
            Case "CC6"
                DrawCodeCC6(g, pos_x)
            Case "CC7"
                DrawCodeCC7(g, pos_x)
            Case "CC8"
                DrawCodeCC8(g, pos_x)
            Case "A"
                DrawCodeCC1(g, pos_x)
                DrawCode0(g, pos_x)
            Case "B"
                DrawCodeCC1(g, pos_x)
                DrawCode1(g, pos_x)
            Case "C"
                DrawCodeCC1(g, pos_x)
                DrawCode2(g, pos_x)
            Case "D"
                DrawCodeCC1(g, pos_x)
                DrawCode3(g, pos_x)
            Case "E"
                DrawCodeCC1(g, pos_x)
                DrawCode4(g, pos_x)
            Case "F"
                DrawCodeCC1(g, pos_x)
                DrawCode5(g, pos_x)
            Case "G"
                DrawCodeCC1(g, pos_x)
                DrawCode6(g, pos_x)
            Case "H"
                DrawCodeCC1(g, pos_x)
                DrawCode7(g, pos_x)
            Case "I"
                DrawCodeCC1(g, pos_x)
                DrawCode8(g, pos_x)
            Case "J"
                DrawCodeCC1(g, pos_x)
                DrawCode9(g, pos_x)
            Case "K"
                DrawCodeCC2(g, pos_x)
                DrawCode0(g, pos_x)
            Case "L"
                DrawCodeCC2(g, pos_x)
                DrawCode1(g, pos_x)
            Case "M"
                DrawCodeCC2(g, pos_x)
                DrawCode2(g, pos_x)
            Case "N"
                DrawCodeCC2(g, pos_x)
                DrawCode3(g, pos_x)
            Case "O"
                DrawCodeCC2(g, pos_x)
                DrawCode4(g, pos_x)
            Case "P"
                DrawCodeCC2(g, pos_x)
                DrawCode5(g, pos_x)
            Case "Q"
                DrawCodeCC2(g, pos_x)
                DrawCode6(g, pos_x)
            Case "R"
                DrawCodeCC2(g, pos_x)
                DrawCode7(g, pos_x)
            Case "S"
                DrawCodeCC2(g, pos_x)
                DrawCode8(g, pos_x)
            Case "T"
                DrawCodeCC2(g, pos_x)
                DrawCode9(g, pos_x)
            Case "U"
                DrawCodeCC3(g, pos_x)
                DrawCode0(g, pos_x)
            Case "V"
                DrawCodeCC3(g, pos_x)
                DrawCode1(g, pos_x)
            Case "W"
                DrawCodeCC3(g, pos_x)
                DrawCode2(g, pos_x)
            Case "X"
                DrawCodeCC3(g, pos_x)
                DrawCode3(g, pos_x)
            Case "Y"
                DrawCodeCC3(g, pos_x)
                DrawCode4(g, pos_x)
            Case "Z"
                DrawCodeCC3(g, pos_x)
                DrawCode5(g, pos_x)
        End Select
    End Sub
#End Region

#Region "作成用基本ルーチン"
    ''' <summary>
    ''' Start code: no bar at the block's left edge, a full-height bar at +4 and a lower bar at +8;
    ''' pos_x is ByVal, so the increments here stay local.
    ''' </summary>
    Private Shared Sub DrawCodeStart(g As Graphics, pos_x As Integer)
        pos_x += UNIT_SIZE * 2
        DrawLongBar(g, pos_x)
        pos_x += UNIT_SIZE * 2
        DrawSemiLongBarUnder(g, pos_x)
    End Sub

    ''' <summary>
    ''' Stop code: a lower bar at the block's left edge and a full-height bar at +4, the start
    ''' code's order reversed.
    ''' </summary>
    Private Shared Sub DrawCodeStop(g As Graphics, pos_x As Integer)
        DrawSemiLongBarUnder(g, pos_x)
        pos_x += UNIT_SIZE * 2
        DrawLongBar(g, pos_x)
    End Sub

    ''' <summary>
    ''' Each symbol method puts three 2-pixel bars at pos_x, +4 and +8 inside its 12-pixel block,
    ''' and only the sequence of shapes tells the symbols apart; 1 is full, full, middle.
    ''' </summary>
    Private Shared Sub DrawCode1(g As Graphics, pos_x As Integer)
        DrawLongBar(g, pos_x)
        pos_x += UNIT_SIZE * 2
        DrawLongBar(g, pos_x)
        pos_x += UNIT_SIZE * 2
        DrawTimingBar(g, pos_x)
    End Sub

    Private Shared Sub DrawCode2(g As Graphics, pos_x As Integer)
        DrawLongBar(g, pos_x)
        pos_x += UNIT_SIZE * 2
        DrawSemiLongBarUnder(g, pos_x)
        pos_x += UNIT_SIZE * 2
        DrawSemiLongBarOver(g, pos_x)
    End Sub

    Private Shared Sub DrawCode3(g As Graphics, pos_x As Integer)
        DrawSemiLongBarUnder(g, pos_x)
        pos_x += UNIT_SIZE * 2
        DrawLongBar(g, pos_x)
        pos_x += UNIT_SIZE * 2
        DrawSemiLongBarOver(g, pos_x)
    End Sub

    Private Shared Sub DrawCode4(g As Graphics, pos_x As Integer)
        DrawLongBar(g, pos_x)
        pos_x += UNIT_SIZE * 2
        DrawSemiLongBarOver(g, pos_x)
        pos_x += UNIT_SIZE * 2
        DrawSemiLongBarUnder(g, pos_x)
    End Sub

    Private Shared Sub DrawCode5(g As Graphics, pos_x As Integer)
        DrawLongBar(g, pos_x)
        pos_x += UNIT_SIZE * 2
        DrawTimingBar(g, pos_x)
        pos_x += UNIT_SIZE * 2
        DrawLongBar(g, pos_x)
    End Sub

    Private Shared Sub DrawCode6(g As Graphics, pos_x As Integer)
        DrawSemiLongBarUnder(g, pos_x)
        pos_x += UNIT_SIZE * 2
        DrawSemiLongBarOver(g, pos_x)
        pos_x += UNIT_SIZE * 2
        DrawLongBar(g, pos_x)
    End Sub

    Private Shared Sub DrawCode7(g As Graphics, pos_x As Integer)
        DrawSemiLongBarOver(g, pos_x)
        pos_x += UNIT_SIZE * 2
        DrawLongBar(g, pos_x)
        pos_x += UNIT_SIZE * 2
        DrawSemiLongBarUnder(g, pos_x)
    End Sub

    Private Shared Sub DrawCode8(g As Graphics, pos_x As Integer)
        DrawSemiLongBarOver(g, pos_x)
        pos_x += UNIT_SIZE * 2
        DrawSemiLongBarUnder(g, pos_x)
        pos_x += UNIT_SIZE * 2
        DrawLongBar(g, pos_x)
    End Sub

    Private Shared Sub DrawCode9(g As Graphics, pos_x As Integer)
        DrawTimingBar(g, pos_x)
        pos_x += UNIT_SIZE * 2
        DrawLongBar(g, pos_x)
        pos_x += UNIT_SIZE * 2
        DrawLongBar(g, pos_x)
    End Sub

    Private Shared Sub DrawCode0(g As Graphics, pos_x As Integer)
        DrawLongBar(g, pos_x)
        pos_x += UNIT_SIZE * 2
        DrawTimingBar(g, pos_x)
        pos_x += UNIT_SIZE * 2
        DrawTimingBar(g, pos_x)
    End Sub

    ''' <summary>
    ''' Hyphen: middle, full, middle.
    ''' </summary>
    Private Shared Sub DrawCodeHyphen(g As Graphics, pos_x As Integer)
        DrawTimingBar(g, pos_x)
        pos_x += UNIT_SIZE * 2
        DrawLongBar(g, pos_x)
        pos_x += UNIT_SIZE * 2
        DrawTimingBar(g, pos_x)
    End Sub

    ''' <summary>
    ''' CC1, CC2 and CC3 lead the address codes for letters A-J, K-T and U-Z, each followed by a
    ''' digit symbol.
    ''' </summary>
    Private Shared Sub DrawCodeCC1(g As Graphics, pos_x As Integer)
        DrawSemiLongBarUnder(g, pos_x)
        pos_x += UNIT_SIZE * 2
        DrawSemiLongBarOver(g, pos_x)
        pos_x += UNIT_SIZE * 2
        DrawTimingBar(g, pos_x)
    End Sub

    Private Shared Sub DrawCodeCC2(g As Graphics, pos_x As Integer)
        DrawSemiLongBarUnder(g, pos_x)
        pos_x += UNIT_SIZE * 2
        DrawTimingBar(g, pos_x)
        pos_x += UNIT_SIZE * 2
        DrawSemiLongBarOver(g, pos_x)
    End Sub

    Private Shared Sub DrawCodeCC3(g As Graphics, pos_x As Integer)
        DrawSemiLongBarOver(g, pos_x)
        pos_x += UNIT_SIZE * 2
        DrawSemiLongBarUnder(g, pos_x)
        pos_x += UNIT_SIZE * 2
        DrawTimingBar(g, pos_x)
    End Sub

    ''' <summary>
    ''' CC4 is also the padding code for unused address slots.
    ''' </summary>
    Private Shared Sub DrawCodeCC4(g As Graphics, pos_x As Integer)
        DrawTimingBar(g, pos_x)
        pos_x += UNIT_SIZE * 2
        DrawSemiLongBarUnder(g, pos_x)
        pos_x += UNIT_SIZE * 2
        DrawSemiLongBarOver(g, pos_x)
    End Sub

    ''' <summary>
    ''' CC5 to CC8 come only from GetCheckDigitCode, for check values 15 to 18.
    ''' </summary>
    Private Shared Sub DrawCodeCC5(g As Graphics, pos_x As Integer)
        DrawSemiLongBarOver(g, pos_x)
        pos_x += UNIT_SIZE * 2
        DrawTimingBar(g, pos_x)
        pos_x += UNIT_SIZE * 2
        DrawSemiLongBarUnder(g, pos_x)
    End Sub

    Private Shared Sub DrawCodeCC6(g As Graphics, pos_x As Integer)
        DrawTimingBar(g, pos_x)
        pos_x += UNIT_SIZE * 2
        DrawSemiLongBarOver(g, pos_x)
        pos_x += UNIT_SIZE * 2
        DrawSemiLongBarUnder(g, pos_x)
    End Sub

    Private Shared Sub DrawCodeCC7(g As Graphics, pos_x As Integer)
        DrawTimingBar(g, pos_x)
        pos_x += UNIT_SIZE * 2
        DrawTimingBar(g, pos_x)
        pos_x += UNIT_SIZE * 2
        DrawLongBar(g, pos_x)
    End Sub

    Private Shared Sub DrawCodeCC8(g As Graphics, pos_x As Integer)
        DrawLongBar(g, pos_x)
        pos_x += UNIT_SIZE * 2
        DrawLongBar(g, pos_x)
        pos_x += UNIT_SIZE * 2
        DrawLongBar(g, pos_x)
    End Sub

    ''' <summary>
    ''' Full-height bar covering y 0 to 12.
    ''' </summary>
    Private Shared Sub DrawLongBar(g As Graphics, x As Integer)
        g.FillRectangle(Brushes.Black, x, 0, UNIT_SIZE, LONG_BAR)
    End Sub

    ''' <summary>
    ''' Upper bar covering y 0 to 8.
    ''' </summary>
    Private Shared Sub DrawSemiLongBarOver(g As Graphics, x As Integer)
        g.FillRectangle(Brushes.Black, x, 0, UNIT_SIZE, SEMILONG_BAR)
    End Sub

    ''' <summary>
    ''' Lower bar covering y 4 to 12.
    ''' </summary>
    Private Shared Sub DrawSemiLongBarUnder(g As Graphics, x As Integer)
        g.FillRectangle(Brushes.Black, x, UNIT_SIZE * 2, UNIT_SIZE, SEMILONG_BAR)
    End Sub

    ''' <summary>
    ''' Middle bar covering y 4 to 8, the band every bar shape shares.
    ''' </summary>
    Private Shared Sub DrawTimingBar(g As Graphics, x As Integer)
        g.FillRectangle(Brushes.Black, x, UNIT_SIZE * 2, UNIT_SIZE, TIMING_BAR)
    End Sub

#End Region


End Class
