' Stand-in: the tool's own strings are hidden from a reader and are not decoded here
' (see the README). Each LiteralAt... member stands for one hidden
' string and returns String.Empty; DummyButtonName gives the dummy button's name.
Namespace GridUtilities
''' <summary>
''' Only shared functions live here, with no fields, so each call returns the same fixed text
''' regardless of order or timing.
''' </summary>
Friend NotInheritable Class StringLiterals
    Friend Shared Function DummyButtonName() As String
        Return "btn_dummy"
    End Function
    Friend Shared Function LiteralAt1112Len8() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt1130Len50() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt1180Len4() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt1282Len8() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt1332Len92() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt1496Len34() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt1566Len16() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt1620Len32() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt1620Len74() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt1642Len8() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt1694Len14() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt1818Len46() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt1864Len10() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt186Len28() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt186Len4() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt1978Len12() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt1978Len14() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt2098Len14() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt20Len4() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt2128Len28() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt2128Len54() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt214Len12() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt214Len14() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt2530Len14() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt2596Len24() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt2620Len52() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt2764Len4() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt2768Len20() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt2826Len28() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt2854Len18() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt2924Len8() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt320Len4() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt322Len2() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt3342Len28() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt3342Len70() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt3360Len8() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt340Len2() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt340Len28() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt3416Len10() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt3438Len10() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt348Len2() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt3568Len4() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt368Len2() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt3822Len16() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt3964Len48() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt4012Len72() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt4184Len32() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt420Len26() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt4216Len8() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt4312Len30() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt4312Len72() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt4330Len10() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt4384Len38() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt4434Len62() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt446Len22() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt468Len24() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt4690Len14() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt4808Len46() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt4854Len6() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt4860Len24() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt5172Len14() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt5234Len8() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt5452Len30() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt5452Len72() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt548Len8() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt5524Len50() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt5574Len18() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt5714Len6() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt5720Len24() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt5744Len60() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt5816Len14() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt5816Len28() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt5908Len8() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt6018Len14() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt6044Len44() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt6088Len40() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt6196Len20() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt624Len20() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt6400Len30() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt64Len2() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt6692Len6() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt6698Len92() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt66Len12() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt6834Len38() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt6872Len14() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt6918Len52() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt7012Len18() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt7030Len38() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt7140Len8() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt7148Len16() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt7228Len16() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt722Len26() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt7270Len14() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt7284Len14() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt7298Len120() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt7418Len38() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt7418Len4() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt7418Len6() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt748Len46() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt748Len88() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt7524Len10() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt7534Len56() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt7622Len26() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt7696Len14() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt7710Len48() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt7710Len92() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt7842Len14() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt8026Len52() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt8126Len62() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt8188Len24() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt836Len18() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt8542Len20() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt8562Len52() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt8614Len88() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt8812Len36() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt8946Len24() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt8970Len22() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt8992Len6() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt8998Len38() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt9132Len22() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt9154Len12() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt9298Len44() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt9398Len32() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt9430Len82() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt9512Len64() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt9690Len18() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt9776Len54() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt9830Len28() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt984Len38() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt9858Len92() As String
        Return String.Empty
    End Function
    Friend Shared Function LiteralAt9950Len14() As String
        Return String.Empty
    End Function
End Class
End Namespace
