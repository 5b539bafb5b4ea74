''' <summary>
''' Converts between hexadecimal text and bytes. Str2Bin reads two characters per byte and turns
''' each into a digit through HexToDec. Bin2Str writes each character's code as two hex digits.
''' </summary>
Public Class Utilities
    Public Function Str2Bin(ByVal StrIn As String, ByRef BinOut() As Byte, ByRef BinLen As Integer) As String
        Str2Bin = ""

        Dim Len1 As Short
        Dim i As Short
        Dim SubStr As String
        Dim Pos As Short
        Dim CurByte As Short
        Dim Dec1 As Short
        Dim Dec2 As Short
        Dim HalfLen As Short

        Len1 = Len(StrIn)
        Pos = 1


        ' This division rounds rather than truncates, so 5 characters give 2 bytes and 7 give 4;
        ' reads past the end get an empty string from Mid, which becomes 0.
        HalfLen = CShort(Len1 / 2)
        ReDim BinOut(0 To HalfLen)

        For i = 0 To HalfLen - 1


            SubStr = Mid(StrIn, Pos, 1)
            HexToDec(SubStr, Dec1)
            Pos = Pos + 1

            SubStr = Mid(StrIn, Pos, 1)
            HexToDec(SubStr, Dec2)
            Pos = Pos + 1

            ' The high digit comes first: "1F" gives 1 * 16 + 15 = 31.
            CurByte = Dec1 * 16 + Dec2
            BinOut(i) = CurByte

        Next

        BinLen = HalfLen

    End Function

    Public Function Bin2Str(ByRef BinIn As String, ByVal BinInSize As Integer) As String

        ' Convert characters to hex digits
        Dim i As Short
        Dim SubStr As String

        Bin2Str = Space(BinInSize * 2)

        For i = 0 To BinInSize - 1
            SubStr = Right("0" + Hex(Asc(Mid(BinIn, i + 1, 1))), 2)
            ' Trim discards the padding from Space, so the output grows from empty: "A" (code 65)
            ' yields "41".
            Bin2Str = Trim(Bin2Str) + SubStr
        Next



    End Function
    Public Function HexToDec(ByRef iHex As String, ByRef oDec As Short) As String
        Select Case (iHex)
            Case "A", "a"
                oDec = 10
            Case "B", "b"
                oDec = 11
            Case "C", "c"
                oDec = 12
            Case "D", "d"
                oDec = 13
            Case "E", "e"
                oDec = 14
            Case "F", "f"
                oDec = 15
            Case Else
                ' Digits go through Val, and any other character yields 0.
                oDec = CShort(Val(iHex))
        End Select
        Return ""
    End Function

End Class
