' The hex and text conversions that build applet IDs and X-key input.
Public Class HexConversionTests

    <Fact>
    Public Sub AppletIdBecomesItsBytesBothWays()
        Dim util As New Utilities()
        Dim bytes() As Byte = Nothing
        Dim n As Integer
        ' Sixteen hex digits give n = 8, and the array holds one more byte, a trailing 0, after
        ' the eight decoded bytes.
        util.Str2Bin("A000000054480001", bytes, n)
        Assert.Equal(8, n)
        Assert.Equal(New Byte() {&HA0, 0, 0, 0, &H54, &H48, 0, 1, 0}, bytes)

        Dim fromModule() As Byte = Nothing
        ' Lowercase and uppercase digits both decode, so "0a1F" gives 10 and 31, again with a
        ' trailing 0.
        SCAPI_UTILS.StrToBin("0a1F", fromModule)
        Assert.Equal(New Byte() {10, 31, 0}, fromModule)
    End Sub

    <Fact>
    Public Sub TextBecomesHexDigits()
        ' Each character becomes the two hex digits of its code, so 3 characters give 6 digits.
        Assert.Equal("414263", New Utilities().Bin2Str("ABc", 3))
        Dim outText As String = "  "
        SCAPI_UTILS.BinToStr("AB", outText, 2)
        Assert.Equal("4142", outText)
        Dim hexOut As String = ""
        ' A tab becomes "09", so each code is padded to two digits.
        SCAPI_UTILS.StrToHexStr("A" & vbTab, hexOut)
        Assert.Equal("4109", hexOut)
        Dim chars As String = ""
        SCAPI_UTILS.StrHexToCharCode("4142", chars)
        Assert.Equal("AB", chars)
        Dim binText As String = ""
        SCAPI_UTILS.StrToBin2("4142", binText)
        Assert.Equal("AB", binText)
    End Sub

    <Fact>
    Public Sub BadHexDigitsCountAsZeroAndOddLengthsRoundHalfToEven()
        Dim d As Short
        ' A character that is not a hex digit converts to 0 instead of raising an error.
        Call New Utilities().HexToDec("z", d)
        Assert.Equal(0S, d)
        SCAPI_UTILS.HexToDec("f", d)
        Assert.Equal(15S, d)
        Dim bytes() As Byte = Nothing
        Dim n As Integer
        ' Five digits give 5 / 2 = 2.5, which rounds half to even to 2, so the odd last digit is
        ' dropped.
        Call New Utilities().Str2Bin("ABCDE", bytes, n)
        Assert.Equal(2, n)
    End Sub

    <Fact>
    Public Sub PinxReadsEveryOtherCharacter()
        Dim pin2 As String = ""
        Dim pin2Len As Integer = 0
        ' With "7x7" and length 3, the asserted result is "50505050" with a length of 4, per the
        ' every-other-character reading in the test name.
        SCAPI_UTILS.pinx("7x7", 3, pin2, pin2Len)
        Assert.Equal("50505050", pin2)
        Assert.Equal(4, pin2Len)
    End Sub

End Class
