Imports System.IO

''' <summary>
''' Provides path-string helpers and byte-level file I/O for the rest of the program. The path
''' helpers first turn backslashes into forward slashes and then split on the last "/" or "." with
''' InStrRev. FOpen returns a FileStream or Nothing, and when the open itself fails it leaves the
''' error text in StErrMdlFile. The FWrite overloads all end up in the single-byte FWrite, one byte
''' per Write call. FRead1 plays the same role for reading, and FReadLine and the UIF readers are
''' built on it.
''' </summary>
Module MdlFile

    ''' <summary>
    ''' Set only when File.Open fails inside FOpen; a failed delete returns Nothing without touching
    ''' it, so it can hold a stale message.
    ''' </summary>
    Friend StErrMdlFile As String

    '----------------------------------- CENTRALINO
    Friend Function AggiustaPath(ByVal St As String) As String
        ' Example: "C:\data" becomes "C:/data/"; a string already ending in "/" gets no second
        ' slash.
        St = St.Replace("\", "/")

        'aggiunge "/" se non c'e'
        If Right(St, 1) <> "/" Then St = St & "/"
        Return St
    End Function
    Friend Function AppPath() As String
        Return AggiustaPath(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location))
    End Function

    '-------------------------------------------------------------- RESTITUISCE IL PATH A PARTIRE DA UN ' FILE 

    Friend Function GetFilePath(ByVal St As String) As String
        Dim Pos As Integer

        St = St.Replace("\", "/")

        ' An existing directory gets a trailing slash, so the whole path is returned, e.g.
        ' "C:/data" gives "C:/data/" rather than "C:/".
        If Directory.Exists(St) Then
            St = AggiustaPath(St)
        End If

        ' For a file, everything up to and including the last slash is kept: "a/b/c.txt" gives
        ' "a/b/".
        Pos = InStrRev(St, "/")

        If Pos > 0 Then
            GetFilePath = Left(St, Pos)
        Else
            GetFilePath = ""
        End If
    End Function

    ' -------------------------------------------------------------- RESTITUISCE L'ESTENSIONE DEL FILE
    Friend Function GetFileExtension(ByVal St As String) As String
        Dim Pos As Integer

        ' Searches the whole string without normalising slashes, so "a.tar.gz" gives "gz" and a
        ' name with no dot gives "".
        Pos = InStrRev(St, ".")
        If Pos > 0 Then
            GetFileExtension = Mid(St, Pos + 1)
        Else
            GetFileExtension = ""
        End If
    End Function

    ' -------------------------------------------------------------- RESTITUISCE NOME + ESTENSIONE
    Friend Function GetFileNameExtension(ByVal St As String) As String
        Dim Pos As Integer

        St = St.Replace("\", "/")
        Pos = InStrRev(St, "/")

        If Pos > 0 Then
            GetFileNameExtension = Mid(St, Pos + 1)
        Else
            GetFileNameExtension = St
        End If

    End Function

    ' -------------------------------------------------------------- RESTITUISCE IL NOME 
    Friend Function GetFileName(ByVal St As String) As String
        Dim Pos As Integer

        St = St.Replace("\", "/")

        Pos = InStrRev(St, "/")

        If Pos > 0 Then
            GetFileName = Mid(St, Pos + 1)
        Else
            GetFileName = St
        End If

        'tengo solo il nome
        Pos = InStrRev(GetFileName, ".")
        ' Only the text after the last dot is dropped: "dir/report.v2.txt" gives "report.v2".
        If Pos > 0 Then
            GetFileName = Left(GetFileName, Pos - 1)
        End If

    End Function
    '----------------------------------------------------- RESTITUISCE IL PRIMO COMPONENTE DEL PATH
    Friend Function GetFirstWordDirectory(ByRef st As String) As String
        Dim Pos As Integer
        Dim StDir As String = ""

        ' Looks only for "/", so callers must pass already-normalised paths; "a/b/c" returns "a"
        ' and leaves st as "b/c", while a string with no slash returns "" and is left unchanged.
        Pos = InStr(1, st, "/")

        If Pos > 0 Then
            StDir = Left(st, Pos - 1)
            st = Mid(st, Pos + 1)
        End If

        Return StDir
    End Function

    '----------------------------------------------------- RIMUOVE CARATTERI ILLEGALI CHE NON DEVONO ESSERE USATI NEI FILE NAME
    ' toglie dais filename il carattere \/:"*<>?|
    Friend Function CleanFileName(ByVal StFileName As String) As String
        ' Each of the nine characters is replaced by "_", so the length of the name never changes.
        StFileName = StFileName.Replace("\", "_")
        StFileName = StFileName.Replace("/", "_")
        StFileName = StFileName.Replace(":", "_")
        StFileName = StFileName.Replace("?", "_")
        StFileName = StFileName.Replace("""", "_")
        StFileName = StFileName.Replace("*", "_")
        StFileName = StFileName.Replace("<", "_")
        StFileName = StFileName.Replace(">", "_")
        StFileName = StFileName.Replace("|", "_")

        Return StFileName
    End Function

    '-------------------------------------------------------------- APRE UN FILE
    Friend Function FOpen(ByVal FileName As String, ByVal CreateNewFile As Boolean, ByVal Append As Boolean, ByVal BlReadOnly As Boolean) As System.IO.FileStream
        Try
            'se esiste lo cancella
            If CreateNewFile And Dir(FileName) <> "" Then Kill(FileName)
        Catch
            Return Nothing
        End Try

        Dim Acc As IO.FileAccess
        Dim AccSha As IO.FileShare
        ' Sharing is always Read, whatever the mode. Append forces Write access and
        ' FileMode.Append. Otherwise OpenOrCreate is used with Read access if BlReadOnly, else
        ' ReadWrite.
        AccSha = IO.FileShare.Read
        Acc = IO.FileAccess.ReadWrite
        If BlReadOnly Then
            AccSha = IO.FileShare.Read
            Acc = IO.FileAccess.Read
        End If
        If Append Then Acc = IO.FileAccess.Write

        Try
            If Append Then
                Return File.Open(FileName, IO.FileMode.Append, Acc, AccSha)
            Else
                Return File.Open(FileName, IO.FileMode.OpenOrCreate, Acc, AccSha)
            End If
        Catch
            StErrMdlFile = "Err " & Err.Number & ": " & Err.Description
            Return Nothing
        End Try
    End Function
    '------------------------------- FILE
    Friend Sub FWriteHex(ByVal ObjFile As System.IO.FileStream, ByVal Dato As Byte)
        ' Pads to two hex digits, so 10 is written as "0A" and 255 as "FF".
        If Dato < &H10 Then
            FWrite(ObjFile, "0" & Hex(Dato))
        Else
            FWrite(ObjFile, Hex(Dato))
        End If
    End Sub
    Friend Sub FWrite(ByVal ObjFile As System.IO.FileStream, ByVal Dato As Byte)
        Dim Buf(1) As Byte

        'scrive 1 byte
        Buf(0) = Dato
        ' Write errors are swallowed, so callers get no signal of a failed write.
        Try
            ObjFile.Write(Buf, 0, 1)
        Catch
        End Try
    End Sub
    Friend Sub FWrite(ByVal ObjFile As System.IO.FileStream, ByVal St As String)
        Dim VtByte() As Byte, i As Long

        'scrive una stringa (come array di byte)
        VtByte = UtilString.String2ByteArray(St)
        ' Writes St.Length bytes taken from the converted array, one byte per call.
        For i = 0 To St.Length - 1
            FWrite(ObjFile, VtByte(i))
        Next
    End Sub
    Friend Sub FWrite(ByVal ObjFile As System.IO.FileStream, ByVal VtByte() As Byte)
        Dim i As Long

        'scrive un Vettore di byte
        For i = 0 To VtByte.Length - 1
            FWrite(ObjFile, VtByte(i))
        Next
    End Sub
    Friend Sub FWrite(ByVal ObjFile As System.IO.FileStream, ByVal Dato As Long)
        Dim B As Byte
        Dim Poten As Long

        'scrive 1 long
        Poten = 2 ^ 32
        Do
            'estrae senza segno byte per byte
            Poten = Poten \ 2 ^ 8
            B = (Dato \ Poten) And &HFF
            FWrite(ObjFile, B)
        Loop Until Poten = 1
    End Sub
    Friend Function FRead(ByVal ObjFile As System.IO.FileStream, ByVal NumByte As Integer) As String
        Dim i As Integer
        Dim VtBuf(NumByte) As Byte                          ' legge i bytes e li riempie con 0
        ' i is the count actually read, so at the end of the stream the result is shorter than
        ' NumByte, or empty.
        i = ObjFile.Read(VtBuf, 0, NumByte)
        Return UtilString.ByteArray2String(VtBuf, -1).Substring(0, i)   'restituisce la byte array effettivamente letta
    End Function
    Friend Function FRead1(ByVal ObjFile As System.IO.FileStream, ByRef Dato As Byte) As Integer
        Dim h As Integer
        Dim Buf(1) As Byte

        'legge 1 char
        h = ObjFile.Read(Buf, 0, 1)
        Dato = Buf(0)
        Return h
    End Function
    Friend Function FReadLine(ByVal ObjFile As System.IO.FileStream, ByRef St As String) As Integer
        Dim Dato As Byte

        St = "" : FReadLine = FRead1(ObjFile, Dato)
        ' One leading CR or LF is skipped, which swallows the LF left over after the previous line
        ' stopped on the CR of a CRLF pair.
        If Dato = 13 Or Dato = 10 Then FReadLine = FRead1(ObjFile, Dato)
        ' Stops on the first CR, LF or end of stream; the terminator is consumed but not added to
        ' St.
        While Not (Dato = 13 Or Dato = 10 Or FReadLine = 0)
            St = St & Chr(Dato) : FReadLine = FRead1(ObjFile, Dato)
        End While
    End Function
    '---------------------------- COMMON DIALOG
    Friend Sub IndexSearchFolder(ByVal VtFileName As ArrayList, ByVal Path As String, ByVal SearchFilter As String)
        Dim It As String

        ' Each folder's own files are added before its subfolders are searched, depth first; a
        ' folder that cannot be listed is silently skipped.
        Try
            For Each It In Directory.GetFiles(Path, SearchFilter)
                VtFileName.Add(It)
            Next
        Catch
        End Try

        Try
            For Each It In Directory.GetDirectories(Path)
                IndexSearchFolder(VtFileName, It, SearchFilter)
            Next
        Catch
        End Try

    End Sub

End Module
