Imports System.IO

''' <summary>The rules, branches and error paths the jobs rest on.</summary>
Public Class Rules

    <Fact>
    Public Sub ListingLinesBecomeFilesAndFolders()
        Dim D As New ClsDirectory
        ' The listing has a "total" line, "." and ".." entries, and names that contain spaces.
        D.AddFiles("total 12" & vbCrLf &
                   "drwxr-xr-x    2 0        0            4096 Dec 16 12:40 ." & vbCrLf &
                   "drwxr-xr-x    5 0        0            4096 Dec 16 12:40 .." & vbCrLf &
                   "drwxr-xr-x    2 0        0            4096 Dec 07 14:05 sub dir" & vbCrLf &
                   "-rw-r--r--    1 1001     1001           12 Dec 07 14:05 a b.txt" & vbCrLf &
                   "-rw-r--r--    1 1001     1001      1234567 Jan 01  2020 old.txt" & vbCrLf)

        ' "." and ".." are dropped, and the full name "sub dir" is kept with its space.
        Assert.Equal({"sub dir"}, D.ClDirs.Cast(Of ClsDirectory)().Select(Function(X) X.Name))
        Dim Files As List(Of ClsDirectory.RecFile) = D.ClListaFiles.Cast(Of ClsDirectory.RecFile)().ToList()
        Assert.Equal({"a b.txt", "old.txt"}, Files.Select(Function(X) X.Nome))
        ' Sizes are read as Long, so 1234567 fits.
        Assert.Equal({12L, 1234567L}, Files.Select(Function(X) X.Dimensione))
        ' A time instead of a year means the last months: December is last year's until December.
        Assert.Equal({New Date(If(Now.Month < 12, Now.Year - 1, Now.Year), 12, 7, 14, 5, 0), New Date(2020, 1, 1)}, Files.Select(Function(X) X.Data))
    End Sub

    <Fact>
    Public Sub ChangeListComparesSizeDateAndHashAndLeavesDotNamesAlone()
        Dim Local As String = Folders("changes")
        ' Every local file holds "abc" (3 bytes) dated 2020-01-01, so each has the same hash as
        ' same.txt.
        For Each Name In {"new.txt", "size.txt", "date.txt", "older.txt", "hash.txt", "same.txt", ".hidden", "newdir/n.txt"}
            Put(Local, Name, "abc")
        Next
        ' date.txt is 5 seconds newer than its remote record, and that alone must mark it as
        ' changed.
        File.SetLastWriteTime(Local & "/date.txt", New Date(2020, 1, 1, 0, 0, 5))
        Dim Remota As New ClsDirectory
        Dim Stored = Sub(Folder As ClsDirectory, Name As String, Size As Long, Day As Date, Hash As String)
                         Folder.ClListaFiles.Add(New ClsDirectory.RecFile With {.Nome = Name, .Dimensione = Size, .Data = Day, .Hash = If(Hash Is Nothing, Nothing, UtilString.String2ByteArray(Hash))})
                     End Sub
        ' Same is the hash of "abc", so it matches every local file.
        Dim Same As String = UtilString.ByteArray2String(MdlDirectoryFtp.GetFileHash(Local & "/same.txt"))
        Stored(Remota, "size.txt", 5, New Date(2020, 1, 1), Nothing)
        Stored(Remota, "date.txt", 3, New Date(2020, 1, 1), Nothing)
        ' older.txt matches by size and hash, and its remote copy is newer, so it must not appear
        ' in the changes.
        Stored(Remota, "older.txt", 3, New Date(2021, 1, 1), Same)
        Stored(Remota, "hash.txt", 3, New Date(2020, 1, 1), "altro")
        Stored(Remota, "same.txt", 3, New Date(2020, 1, 1), Same)
        Stored(Remota, "gone.txt", 3, New Date(2020, 1, 1), Nothing)
        ' Remote .htaccess, like the .cache folder and local .hidden, starts with a dot and must
        ' be neither removed nor added.
        Stored(Remota, ".htaccess", 3, New Date(2020, 1, 1), Nothing)
        For Each Name In {"olddir", ".cache"}
            Dim Sub1 As New ClsDirectory With {.Name = Name}
            Stored(Sub1, "x.txt", 3, New Date(2020, 1, 1), Nothing)
            Remota.ClDirs.Add(Sub1)
        Next
        ' Hash comparison is turned on through the default form's checkbox, so hash.txt, whose
        ' size and date match, is caught by its hash alone.
        NewForm().ChkHashEnable.Checked = True

        Dim Root As ClsDirectory = Nothing, Found As Boolean
        Assert.True(MdlDirectoryFtp.TrovaFileModificati(Local, Remota, Root, Found))

        Dim Changes As List(Of String) = MdlDirectoryFtp.ClModifiche.Cast(Of String)().ToList()
        Assert.True(Found)
        ' Sorting ordinally makes the check independent of the order in which changes are emitted,
        ' except for the ordering checked next.
        Assert.Equal({"AggiungiDirectory: newdir", "AggiungiFile: new.txt", "AggiungiFile: newdir/n.txt",
                      "ModificaFile: date.txt", "ModificaFile: hash.txt", "ModificaFile: size.txt",
                      "RimuoviDirectory: olddir/", "RimuoviFile: gone.txt", "RimuoviFile: olddir/x.txt"}, Changes.OrderBy(Function(X) X, StringComparer.Ordinal))
        ' A folder's files are removed before the folder itself, since the folder must be empty
        ' before it can be removed.
        Assert.True(Changes.IndexOf("RimuoviFile: olddir/x.txt") < Changes.IndexOf("RimuoviDirectory: olddir/"))
    End Sub

    <Fact>
    Public Sub ProfileFileKeepsShortLongAndScrambledValuesAndTheRemoteTree()
        Dim Ini As FileStream = MdlUIF.OpenUIF(IniFile, True, False)
        ' The leading and trailing spaces must survive the round trip.
        MdlUIF.SalvaVoceUIF(Ini, "Corto", " valore ")
        MdlUIF.SalvaVoceUIF(Ini, "Lungo", ChrW(0) & "a" & ChrW(1) & "b")
        ' The value is written scrambled with the key "chiave", so "upload" must not appear in the
        ' file.
        MdlUIF.SalvaVoceUIF(Ini, "Segreto", "upload", "chiave")
        Ini.Close()
        Assert.DoesNotContain("upload", File.ReadAllText(IniFile))
        Ini = MdlUIF.OpenUIF(IniFile, False, False)
        Dim Name As String = "", Value As String = ""
        ' One entry is read before the loop; the three reads after it return the entries in order,
        ' the scrambled one with its key.
        MdlUIF.GetUIF(Ini, Name, Value)
        Dim Read As New List(Of String)
        For Each Key In {"", "", "chiave"}
            MdlUIF.GetUIF(Ini, Name, Value, Key)
            Read.Add(Name & "=" & Value)
        Next
        Ini.Close()
        Assert.Equal({"Corto= valore ", "Lungo=" & ChrW(0) & "a" & ChrW(1) & "b", "Segreto=upload"}, Read)

        Ini = MdlUIF.OpenUIF(IniFile, True, False)
        MdlUIF.SalvaSezioneUIF(Ini, "Profilo")
        For Each Pair In {"NomeProfilo=sito", "TimeOut=20", "ForzaLettura=0", "HashEnable=1", "UploadConfirmation=1",
                          "TxtUserName=mario", "TxtPassword=", "TxtURL=ftp.example", "TxtPathLocale=/tmp", "TxtPathRemoto=www"}
            MdlUIF.SalvaVoceUIF(Ini, Pair.Split("="c)(0), Pair.Split("="c)(1))
        Next
        MdlUIF.SalvaSezioneUIF(Ini, "Directory Remota")
        MdlUIF.SalvaVoceUIF(Ini, "Directory", "sub")
        MdlUIF.SalvaVoceUIF(Ini, "FileName", "a.txt")
        MdlUIF.SalvaVoceUIF(Ini, "Date", New Date(2020, 1, 1).ToString())
        ' The hash value starts with ChrW(0), and it must still be written out and read back
        ' without loss.
        MdlUIF.SalvaVoceUIF(Ini, "Hash", ChrW(0) & UtilString.ByteArray2String(MdlDirectoryFtp.GetFileHash(IniFile)))
        MdlUIF.SalvaVoceUIF(Ini, "Size", "3")
        MdlUIF.SalvaSezioneUIF(Ini, "..")
        MdlUIF.SalvaSezioneUIF(Ini, "..")
        MdlUIF.SalvaVoceUIF(Ini, "CurrProfiloId", "0")
        Ini.Close()
        Dim Written As Byte() = File.ReadAllBytes(IniFile)

        Using D As New Dialogs()
            ' Opening the profile file and closing the form with no edits must not show any
            ' dialog.
            NewForm(KeepIni:=True).Close()
            Assert.Empty(D.Seen)
        End Using

        ' Loading and then closing must write the profile file back byte for byte.
        Assert.Equal(Written, File.ReadAllBytes(IniFile))
    End Sub

    <Fact>
    Public Sub ReplyCodesSortIntoFailureWarningAndUnknown()
        ' The FTP module logs to the default form, so one is created first.
        NewForm()
        MdlErrore.ClearAllError()
        Assert.True(FtpMdl.FtpLogin(Server, User, Password, 5000))

        ' CWD to a missing folder is an error and returns False.
        Assert.False(FtpMdl.FtpEseguiComando("CWD nessuna", Nothing, 5000))
        Assert.Contains("Errore nell'esecuzione di ""CWD nessuna""", MdlErrore.GetAndResetErrore())
        ' RMD on a missing folder is only a warning, so the call still returns True.
        Assert.True(FtpMdl.FtpEseguiComando("RMD www/nessuna", Nothing, 5000))
        Assert.Contains("Directory non esistente: ""RMD www/nessuna""", MdlErrore.GetAndResetWarning())
        ' STOR without PASV draws a 425 reply, which is not recognised and is reported as an
        ' error.
        Assert.False(FtpMdl.FtpEseguiComando("STOR www/senza-pasv.txt", Nothing, 5000))
        Assert.Contains("Codice di risposta non riconosciuto: ""425", MdlErrore.GetAndResetErrore())
        Dim Listing As String = Nothing
        ' DIR on a missing folder succeeds with an empty listing.
        Assert.True(FtpMdl.FtpEseguiComando("DIR www/nessuna", Listing, 5000))
        Assert.Equal("", Listing)
        FtpMdl.FtpLogout(5000)
    End Sub

    <Fact>
    Public Sub FolderGoneLocallyIsRemovedOnTheServer()
        Dim Local As String = Folders("gone")
        Put(Local, "a.txt", "a")
        Put(Local, "sub/deep/d.txt", "d")
        Dim F As FrmUpLoad = NewForm()
        Connect(F, Local, "gone")
        ' The first run, with forced reading on, sends the whole tree.
        F.CmdUpload1.PerformClick()
        Assert.True(File.Exists(Remote("gone") & "/sub/deep/d.txt"))

        Directory.Delete(Local & "/sub/deep", True)
        F.CmdChiudiLog.PerformClick()
        F.ChkForzaLettura.Checked = False
        F.CmdUpload1.PerformClick()

        ' The removed folder's RMD carries a trailing slash.
        Assert.Contains("-> RMD www/gone/sub/deep/", F.TxtLogLocale.Text)
        ' Both d.txt and the deep folder are removed, leaving sub empty.
        Assert.Empty(Directory.GetFileSystemEntries(Remote("gone") & "/sub"))
    End Sub

    <Fact>
    Public Sub AnalysisStopsOnMistakesAndSendsNothing()
        Dim Local As String = Folders("mistakes")
        Put(Local, "a.txt", "a")
        Dim F As FrmUpLoad = NewForm()
        ' A local folder that does not exist stops the job in an "Errore" dialog before any
        ' connection, leaving the log empty and the connection panel shown.
        Connect(F, Local & "/manca", "mistakes")
        Using D As New Dialogs(Dialogs.Press("OK"))
            F.CmdUpload1.PerformClick()
            Assert.Equal({"Errore"}, D.Seen)
        End Using
        Assert.True(F.FrConnetti.Visible)
        Assert.Equal("", F.TxtLogLocale.Text)

        ' The two attempts are an address with no server and a wrong password; each must be logged
        ' and must not offer the transfer.
        For Each Attempt As String() In {New String() {"127.0.0.2", Password, "Il server non risponde: 127.0.0.2:21"}, New String() {Server, "sbagliata", "Nome utente o Password errati."}}
            F.TxtPathLocale.Text = Local
            F.TxtURL.Text = Attempt(0)
            F.TxtPassword.Text = Attempt(1)
            F.CmdUpload1.PerformClick()
            Assert.Contains(Attempt(2), F.TxtLogLocale.Text)
            Assert.False(F.CmdUpload2.Visible)
            ' The log is closed so that the next attempt starts from the connection panel.
            F.CmdChiudiLog.PerformClick()
        Next
        Assert.Empty(Directory.GetFileSystemEntries(Remote("mistakes")))

        Dim Root As ClsDirectory = Nothing, Found As Boolean
        MdlErrore.ClearAllError()
        ' With no remote tree, the comparison fails and reports why.
        Assert.False(MdlDirectoryFtp.TrovaFileModificati(Local, Nothing, Root, Found))
        Assert.Contains("La directory remota non è disponibile", MdlErrore.GetAndResetErrore())
    End Sub

    <Fact>
    Public Sub ProfileMistakesChangeNothing()
        Dim F As FrmUpLoad = NewForm()
        F.TxtURL.Text = "uno.example"
        ' An empty profile name saves nothing; the "Yes" answer is never used, because removing
        ' with no profile shows no dialog.
        Using D As New Dialogs(Dialogs.Type(""), Dialogs.Press("Yes"))
            F.CmdSalvaConNome.PerformClick()
            F.CmdRimuovi.PerformClick()
            Assert.Equal({"Nome"}, D.Seen)
        End Using
        Assert.Empty(F.LstProfili.Items)
        Assert.Equal("uno.example", F.TxtURL.Text)
    End Sub
End Class
