Module SCAPI_UTILS

    ''' <summary>
    ''' The strings are passed as ANSI text because the Declare names no character set.
    ''' </summary>
    Declare Function SHA1Hash Lib "scapi_ope.dll" (ByVal inBuf As String, ByVal inSize As Integer, ByVal outBuf As String, ByRef outSize As Integer, ByRef status As Integer) As Short

    Public Sub BinToStr(ByRef BinIn As String, ByRef StrOut As String, ByVal size As Short)

        Dim Indice As Short
        Dim HexChar As String

        ' size must not exceed Len(BinIn), since Asc("") raises an error. The output is appended
        ' to StrOut, which is trimmed first.
        For Indice = 0 To size - 1
            'Conversion to hex string
            HexChar = Right$("0" & Hex(Asc(Mid(BinIn, Indice + 1, 1))), 2)
            'Hex character concatenation
            StrOut = Trim(StrOut) & HexChar

        Next

    End Sub
    Public Sub StrToBin(ByRef StrIn As String, ByRef ByteOut As Byte())

        Dim d As Short
        Dim c As Short
        Dim Indice As Short
        Dim Dec1, Dec2, DecResult As Short
        Dim HexChar As String

        d = Len(StrIn)
        c = 1
        ' Assigning d / 2 to a Short rounds half to even: length 5 gives 2, length 7 gives 4. An
        ' extra digit read past the end is "" and counts as 0.
        Dim LenFina As Short = d / 2
        ' ReDim gives LenFina + 1 elements, so the last byte stays 0, e.g. "0A1F" gives {10, 31,
        ' 0}.
        ReDim ByteOut(LenFina)


        For Indice = 0 To LenFina - 1
            'Recuperation d'un caractere hexa
            HexChar = Mid$(StrIn, c, 1)
            'Conversion caractere hexa en decim
            HexToDec(HexChar, Dec1)
            'Incrementation compteur
            c = c + 1
            'Recuperation d'un caractere hexa
            HexChar = Mid$(StrIn, c, 1)
            'Conversion caractere hexa en decim
            HexToDec(HexChar, Dec2)
            'Incrementation compteur
            c = c + 1
            'Calcul de la val decimale resultante
            DecResult = (Dec1 * 16) + Dec2
            'Concatenation
            ByteOut(Indice) = DecResult

        Next

    End Sub
    Public Sub StrToBin2(ByRef StrIn As String, ByRef BinOut As String)

        Dim d As Short
        Dim Indice As Short
        Dim c As Short
        Dim Dec1, Dec2, DecResult As Short
        Dim HexChar As String

        d = Len(StrIn)
        c = 1


        For Indice = 0 To CShort(d / 2) - 1
            'Recuperation d'un caractere hexa
            HexChar = Mid$(StrIn, c, 1)
            'Conversion caractere hexa en decim
            HexToDec(HexChar, Dec1)
            'Incrementation compteur
            c = c + 1
            'Recuperation d'un caractere hexa
            HexChar = Mid$(StrIn, c, 1)
            'Conversion caractere hexa en decim
            HexToDec(HexChar, Dec2)
            'Incrementation compteur
            c = c + 1
            'Calcul de la val decimale resultante
            DecResult = (Dec1 * 16) + Dec2
            'Concatenation
            BinOut = BinOut & Chr(DecResult)

        Next

    End Sub
    Public Sub StrHexToCharCode(ByRef StrIn As String, ByRef StrChar As String)

        Dim d As Short
        Dim c As Short
        Dim Indice As Short
        Dim Dec1, Dec2, DecResult As Short
        Dim HexChar As String

        d = Len(StrIn)
        c = 1
        Dim LenFina As Short = d / 2


        For Indice = 0 To LenFina - 1
            'Recuperation d'un caractere hexa
            HexChar = Mid$(StrIn, c, 1)
            'Conversion caractere hexa en decim
            HexToDec(HexChar, Dec1)
            'Incrementation compteur
            c = c + 1
            'Recuperation d'un caractere hexa
            HexChar = Mid$(StrIn, c, 1)
            'Conversion caractere hexa en decim
            HexToDec(HexChar, Dec2)
            'Incrementation compteur
            c = c + 1
            'Calcul de la val decimale resultante
            DecResult = (Dec1 * 16) + Dec2
            'Concatenation
            'Avec la valeur decimale on recupere le caractere associé
            StrChar = StrChar & Chr(DecResult)

        Next

    End Sub
    Public Sub HexToDec(ByRef iHex As String, ByRef oDec As Short)

        Select Case iHex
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
                ' Val returns 0 for "" or any non-digit, so bad hex digits become 0 instead of
                ' raising an error.
                oDec = Val(iHex)
        End Select

    End Sub
    ''' <summary>
    ''' The loop also adds 1 to i, so only characters 1, 3, 5... are read. "7" (code 55) gives 5
    ''' and 5, appending "5050"; pin2_len grows by 2 per character read.
    ''' </summary>
    Public Sub pinx(ByVal pin As String, ByVal pin_len As Integer, ByRef pin2 As String, ByRef pin2_len As Integer)
        Dim i, pin1, pin0 As Short
        For i = 1 To pin_len Step 1
            pin0 = Asc(Mid(pin, i, 1))
            pin1 = pin0 \ 10
            pin0 = pin0 Mod 10
            pin2 = pin2 & (pin1 * 10) & (pin0 * 10)
            pin2_len = pin2_len + 2
            i = i + 1
        Next
    End Sub
    Sub StrToHexStr(ByRef StrIn As String, ByRef HexOut As String)

        Dim d As Short
        Dim Indice As Short
        Dim ASCValue As Short

        d = Len(StrIn)

        For Indice = 1 To d
            'Recuperation de la valeur ascci du caractere
            ASCValue = Asc(Mid(StrIn, Indice, 1))

            'Conversion en hexa de la nouvelle val decimale
            HexOut = HexOut & Right$("0" & Hex(ASCValue), 2)

        Next

    End Sub

End Module
