''' <summary>
''' Reads and writes the UIF format, a sequence of Chr(0)-terminated records. Each record is either
''' a "[Section]" or an entry "Name = Value". When a value contains Chr(0) or Chr(1), it is stored
''' in length-prefixed form: Chr(1), then the decimal length, then Chr(0), then the raw bytes.
''' OpenUIF writes a version entry to a new file, the Salva routines append records, and GetUIF
''' reads them back one per call until it returns True at end of stream. Values can be passed
''' through a chained XOR scramble keyed by a password, and they must be read back with the same
''' password.
''' </summary>
Module MdlUIF

    '-------------------------------------------- GESTIONE FILE UIF
    Friend Sub SalvaVoceUIF(ByVal DestFile As System.IO.FileStream, ByVal NomeVoce As String, ByVal Valore As String, Optional ByVal ScramblePassword As String = "")
        Dim StDato As String

        StDato = Valore
        'se richiesto fa lo scramble
        If ScramblePassword <> "" Then Call ScrambleUIF(StDato, ScramblePassword)
        Valore = StDato
        'lungo
        If InStr(1, Valore, Chr(0)) > 0 Or InStr(1, Valore, Chr(1)) > 0 Then
            StDato = NomeVoce & " = " & Chr(1) & Len(Valore) & Chr(0) & Valore
        Else 'Corto
            StDato = NomeVoce & " = " & Valore & Chr(0)
        End If

        'scrive
        Call FWrite(DestFile, StDato)
    End Sub

    Friend Sub SalvaSezioneUIF(ByVal DestFile As System.IO.FileStream, ByVal NomeSezione As String)
        Dim StDato As String

        StDato = "[" & NomeSezione & "]" & Chr(0)
        Call FWrite(DestFile, StDato)
    End Sub

    Friend Function GetUIF(ByVal SrcFile As System.IO.FileStream, ByRef Nome As String, ByRef Valore As String, Optional ByVal ScramblePassword As String = "") As Boolean
        Dim Dato As Byte, Lung As Long, St As String

        Nome = "" : St = ""
        ' Returns True only at end of stream, or on an oversized length; every record read returns
        ' False.
        If FRead1(SrcFile, Dato) = 0 Then Return True
        'se trova ChR(13)prima di una sezione, deve continuare a leggere
        If Dato <> 13 Then St = Chr(Dato)
        Do
            If FRead1(SrcFile, Dato) = 0 Then Exit Do
            If Dato <> 0 Then St = St + Chr(Dato)
        Loop While Not (Dato = 0 Or Dato = 1)
        If Dato = 1 Then 'Stringa molto lunga 
            Lung = 0
            Do
                If FRead1(SrcFile, Dato) = 0 Then Exit Do
                ' Digits are decoded as ASCII minus 48, so "12" gives 1*10+2 = 12 and exactly 12
                ' value bytes are read next.
                If Dato <> 0 Then Lung = Lung * 10 + Dato - 48
                ' A length above 429496729 stops reading, with an empty value and a True result,
                ' as if the stream had ended.
                If Lung > 429496729 Or Lung < 0 Then Valore = "" : Return True
            Loop While Not Dato = 0
            Nome = Trim(Microsoft.VisualBasic.Left(St, InStr(1, St, "=") - 1))

            St = ""
            While Lung <> 0
                If FRead1(SrcFile, Dato) = 0 Then Exit While
                St = St & Chr(Dato)
                Lung -= 1
            End While

            If ScramblePassword <> "" Then DeScrambleUIF(St, ScramblePassword)
            Valore = St
            Return False
        ElseIf InStr(1, St, "=") > 0 Then
            Nome = Trim(Microsoft.VisualBasic.Left(St, InStr(1, St, "=") - 1))
            ' The +2 skips the "=" and the following space, matching the " = " separator written
            ' by SalvaVoceUIF.
            Valore = Mid(St, InStr(1, St, "=") + 2)
            If ScramblePassword <> "" Then DeScrambleUIF(Valore, ScramblePassword)
            Return False
        Else 'Stringa senza = . è una categoria
            ' Section records keep their brackets in Nome, e.g. "[Main]", and Valore keeps
            ' whatever the caller passed in.
            Nome = Trim(St)
            Return False
        End If
    End Function
    'Legge una linea da un file UIF (senza legare categorie, stringhe lunghe o password)
    Friend Function GetUIFText(ByVal SrcFile As System.IO.FileStream, ByRef Nome As String, ByRef Valore As String, Optional ByVal ScramblePassword As String = "") As Boolean
        Dim Dato As Byte


        Nome = "" : Dim St As String = ""
        If FRead1(SrcFile, Dato) = 0 Then Return True
        'se trova ChR(13)prima di una sezione, deve continuare a leggere
        If Dato <> 13 Then St = Chr(Dato)
        Do
            If FRead1(SrcFile, Dato) = 0 Then Exit Do
            ' Stops only at Chr(0), so a length-prefixed record is not decoded here and its prefix
            ' ends up in the value.
            If Dato <> 0 Then St = St & Chr(Dato)
        Loop While Dato <> 0

        If InStr(1, St, "=") > 0 Then
            Nome = Trim(Microsoft.VisualBasic.Left(St, InStr(1, St, "=") - 1))
            Valore = Mid(St, InStr(1, St, "=") + 2)
            If ScramblePassword <> "" Then DeScrambleUIF(Valore, ScramblePassword)
            Return False
        Else 'Stringa senza = . è una categoria
            Nome = Trim(St)
            Return False
        End If
    End Function

    Friend Sub SalvaVersioneUIF(ByVal DestFile As System.IO.FileStream)
        Call SalvaVoceUIF(DestFile, "UIF - Versione", "1.0")
    End Sub

    Friend Function OpenUIF(ByVal FileName As String, ByVal CreateNewFile As Boolean, ByVal Append As Boolean) As System.IO.FileStream
        Try
            'se esiste lo cancella
            If CreateNewFile And Dir(FileName) <> "" Then Kill(FileName)
        Catch
            Return Nothing
        End Try
        Dim FileOut As System.IO.FileStream

        FileOut = FOpen(FileName, False, False, False)
        If FileOut Is Nothing Then Return Nothing

        ' Only an empty file gets the version entry. Without Append, an existing file stays
        ' positioned at its start, ready for reading.
        If FileOut.Length = 0 Then
            Call SalvaVersioneUIF(FileOut)
        Else
            If Append Then FileOut.Seek(FileOut.Length, IO.SeekOrigin.Begin)
        End If

        Return FileOut
    End Function
    Friend Sub CloseUIF(ByVal DestFile As System.IO.FileStream)
        DestFile.Close()
    End Sub

    Friend Sub ScrambleUIF(ByRef StData As String, ByVal Password As String)
        Dim Dato As Byte, L As Integer, LenTot As Integer, St As String

        LenTot = Len(Password)
        If StData = "" Then Exit Sub

        L = 1
        ' The password character is chosen by L Mod LenTot + 1, so with a three-character password
        ' positions 1, 2, 3 use password characters 2, 3, 1. Each output byte is the previous
        ' output byte XORed with the input byte and that password byte.
        Dato = Asc(Mid(StData, L, 1)) Xor Asc(Mid(Password, L Mod LenTot + 1, 1))
        St = Chr(Dato)
        L += 1
        While L <= Len(StData)
            Dato = Dato Xor Asc(Mid(StData, L, 1)) Xor Asc(Mid(Password, L Mod LenTot + 1, 1))
            St &= Chr(Dato)
            L += 1
        End While
        StData = St
    End Sub

    Friend Sub DeScrambleUIF(ByRef StData As String, ByVal Password As String)
        Dim Dato As Byte, L As Integer
        Dim LenTot As Integer, St As String

        If Len(StData) = 0 Then Exit Sub
        LenTot = Len(Password)
        St = ""

        L = Len(StData)
        ' Works backwards from the end: each original byte is recovered as the previous scrambled
        ' byte XOR the current scrambled byte XOR the same password byte that ScrambleUIF used.
        Do Until L = 1
            Dato = Asc(Mid(StData, L - 1, 1))
            Dato = Dato Xor Asc(Mid(StData, L, 1)) Xor Asc(Mid(Password, L Mod LenTot + 1, 1))
            St = Chr(Dato) & St
            L -= 1
        Loop
        Dato = Asc(Mid(StData, L, 1)) Xor Asc(Mid(Password, L Mod LenTot + 1, 1))
        St = Chr(Dato) & St

        StData = St
    End Sub


End Module
