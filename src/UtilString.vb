''' <summary>
''' Collects string helpers for the listing parser and the socket code. They cover splitting on
''' spaces with quote grouping, one-byte-per-character conversion between strings and byte arrays,
''' hex text, line extraction, number parsing and engineering formatting, and an ordered character
''' match score. GetLine relies on NoACapo, and ClsDirectory.AddFiles relies on GetLine and
''' String2Num.
''' </summary>
Module UtilString
    Friend Function String2Collection(ByVal St As String) As Collection
        Dim N As Integer
        Dim InGroup As Boolean
        Dim cl As New Collection
        N = 0
        InGroup = False
        ' Splits on spaces that are outside double quotes and keeps the quotes in the tokens.
        ' After each cut, N is set to -1 so scanning restarts at index 0 of the shortened St. For
        ' example, a "b c" d gives a, "b c", d. Two spaces in a row give an empty token, and an
        ' empty input gives one empty item.
        While N < St.Length
            Dim StChar As String = St.Substring(N, 1)

            If StChar = " " Then
                If Not InGroup Then
                    cl.Add(St.Substring(0, N))
                    St = St.Substring(N + 1)
                    N = -1
                End If
            ElseIf StChar = Chr(34) Then
                InGroup = Not InGroup
            End If
            N = N + 1
        End While

        cl.Add(St)
        Return cl
    End Function

    Friend Function String2ByteArray(ByVal StInput As String) As Byte()
        Dim VtChar() As Char = StInput.ToCharArray
        Dim VtByte(VtChar.Length - 1) As Byte
        Dim A As Integer
        For A = 0 To VtChar.Length - 1
            ' Each character maps to exactly one byte, so only single-byte text converts.
            VtByte(A) = CByte(Asc(VtChar(A)))
        Next

        Return VtByte
    End Function

    Friend Function ByteArray2String(ByVal ArrayInput() As Byte, Optional ByVal MaxNumByte As Integer = -1) As String
        If ArrayInput Is Nothing Then Return ""
        If MaxNumByte = -1 Then MaxNumByte = ArrayInput.Length
        If MaxNumByte <= 0 Then Return ""
        Dim StRis As String = ""
        Dim A As Byte
        For Each A In ArrayInput
            ' Stops after MaxNumByte bytes, so passing the count returned by Receive reads only
            ' the bytes just received.
            StRis = StRis & Chr(A)
            MaxNumByte = MaxNumByte - 1

            If MaxNumByte <= 0 Then Exit For
        Next
        Return StRis

    End Function
    Friend Function ByteArray2Hex(ByVal ArrayInput() As Byte, Optional ByVal MaxNumByte As Integer = -1) As String
        If ArrayInput Is Nothing Then Return ""
        If MaxNumByte = -1 Then MaxNumByte = ArrayInput.Length
        If MaxNumByte <= 0 Then Return ""
        Dim StRis As String = ""
        Dim A As Byte
        For Each A In ArrayInput
            ' Each byte becomes two hex digits plus a space, for example {10, 255} gives "0A FF ".
            If A < 16 Then StRis = StRis & "0"
            StRis = StRis & Hex(A) & " "
            MaxNumByte = MaxNumByte - 1
            If MaxNumByte <= 0 Then Exit For
        Next
        Return StRis

    End Function
    Friend Function RemoveLeadTrailQuotes(ByVal St As String) As String
        ' St must not be empty. A leading quote is removed, and the trailing one too if present:
        ' both "abc" and "abc become abc.
        If St.Substring(0, 1) = Chr(34) Then
            If St.Length > 1 AndAlso St.Substring(St.Length - 1, 1) = Chr(34) Then
                Return St.Substring(1, St.Length - 2)
            Else
                Return St.Substring(1, St.Length - 1)
            End If
        Else
            Return St
        End If

    End Function

    Friend Function NoACapo(ByVal St As String) As String
        ' Removes at most two line-break characters from each end, enough for one CR LF pair on
        ' either side.
        If St.StartsWith(vbCr) Or St.StartsWith(vbLf) Then St = St.Substring(1)
        If St.StartsWith(vbCr) Or St.StartsWith(vbLf) Then St = St.Substring(1)
        If St.EndsWith(vbCr) Or St.EndsWith(vbLf) Then St = St.Substring(0, St.Length - 1)
        If St.EndsWith(vbCr) Or St.EndsWith(vbLf) Then St = St.Substring(0, St.Length - 1)
        Return St
    End Function

    Friend Function GetLine(ByRef St As String) As String
        Dim A As Integer = St.IndexOf(vbCr)
        Dim B As Integer = St.IndexOf(vbLf)
        ' Picks the earlier of CR and LF, or whichever one exists. For "ab" CR LF "cd" the
        ' function returns "ab" and leaves "cd" in St. Trim also strips the rest of the line break
        ' and any blank lines. With no break at all, the whole text is returned and St becomes
        ' empty.
        If (B < A) And (B >= 0) Then A = B

        If A < 0 Then A = B

        If A >= 0 Then
            GetLine = St.Substring(0, A).Trim
            St = NoACapo(St.Substring(A + 1).Trim)
        Else
            GetLine = St
            St = ""
        End If

    End Function

    'Restituisce il valore espresso in forma estesa
    Friend Function Num2Eng(ByVal Numero As Double) As String
        Dim Esponente As Byte
        If Numero = 0 Then Return "0"

        Num2Eng = ""

        If Numero < 0 Then
            Num2Eng = Num2Eng & "-"

            Numero = -Numero
        End If

        ' Shifts the mantissa so the exponent is a multiple of 3 and adds an SI suffix. For 4700,
        ' Log10 gives exponent 3 and mantissa 4.7, so the result is "4.7K". For 0.0047, three
        ' multiplications reach 4.7 at exponent 3, giving "4.7m".
        If Numero >= 1 Then
            'Stilla l'esponente
            Esponente = CByte(Int(Math.Log10(Numero)))

            'Normallizza la mantissa
            Numero = Numero / (10 ^ (Esponente))

            'Fa in modo che l'esponente sia multiplo di 3
            While (Esponente Mod 3) <> 0
                Esponente = Esponente - 1

                Numero = Numero * 10
            End While

            Num2Eng = Num2Eng & Format(Numero, "0.##")

            Select Case Esponente
                Case 0
                Case 3 : Num2Eng = Num2Eng & "K"
                Case 6 : Num2Eng = Num2Eng & "M"
                Case 9 : Num2Eng = Num2Eng & "G"
                Case 12 : Num2Eng = Num2Eng & "T"
                ' Any other exponent is written out, for example "E15".
                Case Else : Num2Eng = Num2Eng & "E" & Esponente
            End Select
        Else

            ' Esponente is a Byte, so the 255 limit stops both loops for extremely small values.
            While (Numero < 1) And (Esponente <> 255)
                Esponente = Esponente + 1
                Numero = Numero * 10
            End While

            While ((Esponente Mod 3) <> 0) And (Esponente <> 255)
                Esponente = Esponente + 1
                Numero = Numero * 10
            End While

            Num2Eng = Num2Eng & Format(Numero, "0.##")
            Select Case Esponente
                Case 0

                Case 3 : Num2Eng = Num2Eng & "m"
                Case 6 : Num2Eng = Num2Eng & "u"
                Case 9 : Num2Eng = Num2Eng & "n"
                Case 12 : Num2Eng = Num2Eng & "p"
                Case 15 : Num2Eng = Num2Eng & "f"
                Case Else : Num2Eng = Num2Eng & "E-" & Esponente
            End Select
        End If


    End Function

    'Convert the current local time to a suitable string to the B/L
    Friend Function Now2LogString() As String
        ' Gives an "yyyyMMdd hhmmss " string that ends in a space.
        Return Date.Now.ToString("yyyyMMdd hhmmss ")
    End Function

    Friend Function String2Num(ByVal St As String) As Integer

        ' Nothing converts to 0 for an Integer. Only leading digits are read: "123abc" gives 123.
        ' "abc" leaves StNum empty, CInt throws and the result is 0; overflow also gives 0.
        If St = "" Then Return Nothing
        Dim StNum As String = ""
        Do
            If Not IsNumeric(St.Substring(0, 1)) Then Exit Do

            StNum = StNum & St.Substring(0, 1)
            St = St.Substring(1)
            If St = "" Then Exit Do
        Loop

        Try
            String2Num = CInt(StNum)
        Catch
            String2Num = Nothing
        End Try
    End Function

    Friend Function Hex2(ByVal Dato As Byte) As String
        Hex2 = ""

        ' Pads to two digits, for example 5 gives "05".
        If Dato < 16 Then Hex2 = Hex2 & "0"

        Hex2 = Hex2 & Hex(Dato)

    End Function

    Friend Function Byte2Hex(ByVal St As String) As String
        Dim A As Integer
        Dim C As Byte

        Byte2Hex = ""

        For A = 1 To Len(St)
            ' Works like ByteArray2Hex, but on the character codes of a string.
            C = CByte(Asc(Mid(St, A, 1)))
            If C < 16 Then Byte2Hex = Byte2Hex & "0"
            Byte2Hex = Byte2Hex & Hex(C) & " "
        Next


    End Function

    Friend Function Hex2Byte(ByVal St As String) As String
        St = Trim(St)
        Hex2Byte = ""
        Dim dato As Byte
        Do While Len(St) > 0
            ' Reads two hex digits at a time and trims the spaces between pairs, so "0A FF" gives
            ' two characters. A pair that is not valid hex gives 0.
            dato = CByte(Val("&h" & Mid(St, 1, 2)))
            St = Trim(Mid(St, 3))
            Hex2Byte = Hex2Byte & Chr(dato)

        Loop


    End Function

    Friend Function StringPatternMatchRate(ByVal StringBase As String, ByVal Pattern As String) As Byte
        Dim StA() As Char = StringBase.ToLower.ToCharArray
        Dim StB() As Char = Pattern.ToLower.ToCharArray
        Dim i As Integer = 0
        Dim j As Integer = 0

        Dim numMatched As Integer = 0
        Dim inMatchRun As Integer = 0
        Dim numBreaks As Integer = 0

        ' Walks the base once and moves along the pattern whenever the next pattern character
        ' appears in order. Each run of matches broken by a mismatch counts as one break. For base
        ' "abxc" and pattern "abc": three matches and one break give 3/3 × 100 / 2 = 50.
        While (i < StA.Length) And (j < StB.Length)
            If StA(i) = StB(j) Then
                j += 1
                numMatched += 1
                inMatchRun = 1
            Else
                numBreaks += inMatchRun
                inMatchRun = 0
            End If
            i += 1
        End While
        StringPatternMatchRate = CByte((numMatched / StB.Length) * 100 / (numBreaks + 1))

    End Function
End Module
