''' <summary>
''' Keeps one directory of a Unix-style "ls -l" listing in memory. AddFiles splits the text into
''' lines and stores each subdirectory as a child ClsDirectory in ClDirs and each regular file as a
''' RecFile in ClListaFiles. For each file it records the name, the size and a date parsed by
''' ConvertiDataFtp. The lookup methods scan these 1-based collections from item 1, compare names
''' ignoring case and act on the first match. RecFile is a structure, so SetDate must replace the
''' stored copy to change it.
''' </summary>
Class ClsDirectory
    Public Name As String
    Public ClDirs As New Collection
    Public ClListaFiles As New Collection

    'Controlla se esiste o se è stata cancellata DA CLDir
    Friend Function DirExist(ByVal DirName As String) As Boolean
        ' A is both the index and the found flag: -1 stops the loop at the first match. With no
        ' match it ends at Count + 1, so an empty collection returns False.
        Dim A As Integer = 1
        While (A <= ClDirs.Count) And (A <> -1)
            If DirectCast(ClDirs(A), ClsDirectory).Name.ToUpper = DirName.ToUpper Then
                A = -1
            Else
                A = A + 1
            End If
        End While
        Return A = -1
    End Function

    Friend Structure RecFile
        Friend Nome As String
        Friend Dimensione As Long
        Friend Data As Date
        Friend Hash() As Byte
        Friend Archive As Byte

    End Structure

    Friend Function GetDir(ByVal DirName As String) As ClsDirectory
        Dim A As Integer
        A = 1
        While (A <= ClDirs.Count) And (A > 0)
            If DirectCast(ClDirs(A), ClsDirectory).Name.ToUpper = DirName.ToUpper Then
                ' A match is marked by negating the index so it can be recovered after the loop. A
                ' match at item 3 leaves A = -3 and returns ClDirs(3); no match leaves A positive
                ' and returns Nothing.
                A = 0 - A
            Else
                A = A + 1
            End If
        End While
        If A < 0 Then
            Return DirectCast(ClDirs(0 - A), ClsDirectory)
        End If
        Return Nothing
    End Function

    Friend Function FileExist(ByVal FileName As String) As Boolean
        Dim A As Integer = 1
        Dim clFile As ClsDirectory.RecFile
        While (A <= ClListaFiles.Count) And (A <> -1)
            clFile = DirectCast(ClListaFiles(A), ClsDirectory.RecFile)
            If clFile.Nome.ToUpper = FileName.ToUpper Then
                A = -1
            Else
                A = A + 1
            End If
        End While
        Return A = -1
    End Function

    Public Function SetDate(ByVal FileName As String, ByVal NewDate As Date) As Boolean
        Dim A As Integer = 1
        Dim clFile As ClsDirectory.RecFile
        While (A <= ClListaFiles.Count) And (A > 0)
            clFile = DirectCast(ClListaFiles(A), ClsDirectory.RecFile)
            If clFile.Nome.ToUpper = FileName.ToUpper Then
                A = 0 - A
            Else
                A = A + 1
            End If
        End While
        If A < 0 Then
            clFile = DirectCast(ClListaFiles(0 - A), ClsDirectory.RecFile)
            ' clFile is a copy of the stored structure, so setting Data alone would leave the
            ' collection unchanged. The old item is removed and the copy appended, which moves
            ' this file to the end of ClListaFiles.
            clFile.Data = NewDate
            ClListaFiles.Remove(0 - A)
            ClListaFiles.Add(clFile)
            Return True
        Else
            Return False
        End If
    End Function

    Public Function GetFileStruct(ByVal FileName As String) As ClsDirectory.RecFile
        Dim A As Integer
        A = 1
        Dim recFile As ClsDirectory.RecFile
        While (A <= ClListaFiles.Count) And (A > 0)
            recFile = DirectCast(ClListaFiles(A), ClsDirectory.RecFile)
            If recFile.Nome.ToUpper = FileName.ToUpper Then
                A = 0 - A
            Else
                A = A + 1
            End If
        End While
        If A < 0 Then
            Return DirectCast(ClListaFiles(0 - A), ClsDirectory.RecFile)


        End If
        ' With no match a default RecFile is returned: Nome is Nothing, Dimensione is 0 and Data
        ' is the minimum date. Callers can test Nome to tell the two cases apart.
        Return New ClsDirectory.RecFile
    End Function

    Friend Sub AddFiles(ByVal St As String)
        Do
            ' GetLine takes the next line and cuts it from St. GetLine trims away blank lines, so
            ' an empty result means the text is used up or began with a line break.
            Dim StFile As String = UtilString.GetLine(St)
            If StFile = "" Then Exit Sub

            ' Only file ("-") and directory ("d" or "D") entries are kept; any other line is
            ' skipped.
            If StFile.StartsWith("-") Or StFile.ToUpper.StartsWith("D") Then
                ' From the 1-based column after 34, the loops skip the spaces, then the field that
                ' follows, and then one more character. A ends on the first character of the
                ' 12-character date field, for example "Mar  7 14:05". The name is whatever
                ' follows that field, trimmed.
                Dim A As Integer = 34
                Do
                    A = A + 1
                Loop While (Mid(StFile, A, 1) = " ") And (A <= StFile.Length)
                Do
                    A = A + 1
                Loop While (Mid(StFile, A, 1) <> " ") And (A <= StFile.Length)
                A = A + 1
                Dim StNome As String = ""
                ' The length check keeps Substring from throwing on short lines. Entries named
                ' ".", ".." or left empty are dropped.
                If StFile.Length >= A + 11 Then StNome = StFile.Substring(A + 11).Trim
                If (StNome <> ".") And (StNome <> "..") And (StNome <> "") Then
                    If StFile.ToUpper.StartsWith("D") Then
                        Dim clDir As New ClsDirectory
                        clDir.Name = StNome
                        ClDirs.Add(clDir)
                        clDir = Nothing

                    ElseIf StFile.StartsWith("-") Then
                        Dim RecFile = New ClsDirectory.RecFile
                        RecFile.Nome = StNome
                        ' The size is taken from 0-based column 33 onward. String2Num keeps only
                        ' the leading digits, so "1234 Mar ..." gives 1234. A value that does not
                        ' fit an Integer comes back as 0.
                        RecFile.Dimensione = UtilString.String2Num(StFile.Substring(33).Trim)
                        RecFile.Data = ConvertiDataFtp(StFile.Substring(A - 1, 12))
                        ClListaFiles.Add(RecFile)

                    End If
                End If

            End If
        Loop

    End Sub

    Private Function ConvertiDataFtp(ByVal StData As String) As Date
        Dim Mese As Integer
        Dim StMese As String = StData.Substring(0, 3).ToUpper
        Select Case StMese
            Case "JAN" : Mese = 1
            Case "FEB" : Mese = 2
            Case "MAR" : Mese = 3
            Case "APR" : Mese = 4
            Case "MAY" : Mese = 5
            Case "JUN" : Mese = 6
            Case "JUL" : Mese = 7
            Case "AUG" : Mese = 8
            Case "SEP" : Mese = 9
            Case "OCT" : Mese = 10
            Case "NOV" : Mese = 11
            Case "DEC" : Mese = 12
        End Select
        ' Characters 4–6 hold the space-padded day. Everything from character 7 is either a time
        ' such as "14:05" or a year.
        StMese = StData.Substring(4, 3).Trim
        Dim Giorno As Integer = UtilString.String2Num(StMese)

        StMese = StData.Substring(7).Trim
        Dim Anno As Integer
        Dim OraMin As String
        ' A colon means the listing gives a time instead of a year: the date lies in the last months,
        ' so a month later than the current one belongs to last year. For example "Mar  7 14:05"
        ' gives month 3, day 7, time 14:05.
        If StMese.IndexOf(":") > 0 Then
            Anno = If(Mese > Now.Month, Now.Year - 1, Now.Year)
            OraMin = StMese
        Else
            Anno = UtilString.String2Num(StMese)
            OraMin = ""
        End If

        ' Builds a "year/month/day time" string. When the listing gives a year, the time part is
        ' empty and the date falls at midnight.
        Return CDate(Anno & "/" & Mese & "/" & Giorno & " " & OraMin)
    End Function
End Class
