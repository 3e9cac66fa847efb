Module MdlDirectoryFtp

    ''' <summary>
    ''' Entry paths pass through Replace(" ", ReplaceSpazio); with this value of a single space,
    ''' paths keep their spaces.
    ''' </summary>
    Private Const ReplaceSpazio As String = " "

    'Scanna la directory remota e riempe la struttura dati Directory
    Friend Function ScannaDirectoryRemota(ByRef Radice As ClsDirectory, ByRef StPath As String, ByVal MilliTimeOut As Integer) As Boolean
        ' The result of NOOP is ignored, and the listing below does not depend on it.
        Dim StCommand As String = "NOOP"

        'Riattiva il socket dati sul server remoto.
        FtpEseguiComando(StCommand, Nothing, MilliTimeOut)

        'Ottiene la lista con il formato binario che poi può essere decodificato.
        Dim RispostaServer As String = ""
        Dim ok As Boolean = FtpEseguiComando("DIR " & StPath, RispostaServer, MilliTimeOut)
        If Not ok Then
            AppendWarning("Impossibile accedere alla directory /" & Radice.Name)
            Return False
        End If

        'Analizza le risposte riempiendo la struttura dati binaria.
        Radice.AddFiles(RispostaServer)

        'Richiede una DoEvents per non inchiodare il programma in ambiente single thread.
        AppDoEvents()

        'Ricorre nelle directory.
        For Each SottoDir As ClsDirectory In Radice.ClDirs
            'Il nome della directory è preceduto dal percorso completo.
            If StPath = "" Then
                ScannaDirectoryRemota(SottoDir, SottoDir.Name, MilliTimeOut)
            Else
                ScannaDirectoryRemota(SottoDir, StPath & "/" & SottoDir.Name, MilliTimeOut)
            End If
        Next
        ' A subfolder that cannot be listed only logs a warning. The recursive results are
        ' ignored, and the caller still gets True.
        Return True
    End Function

    'Scanna la directory locale e riempe la struttura dati Directory
    Private Function ScannaDirectoryLocale(ByRef Radice As ClsDirectory, ByRef Path As String) As Boolean
        Dim Nome As String
        ' Path must end with a separator, because names are appended to it directly.
        ' FileAttribute.Directory makes Dir return folders as well as normal files; hidden entries
        ' are dropped below.
        Nome = Dir(Path, FileAttribute.Directory)
        Do Until (Nome = "")
            If Not (Nome = ".") And Not (Nome = "..") Then
                'Se il file ha gli attributi di Hidden lo ignora.
                If ((GetAttr(Path & Nome) And FileAttribute.Hidden)) = 0 Then
                    'Controlla se è una directory o un file
                    If (GetAttr(Path & Nome) And FileAttribute.Directory) <> 0 Then
                        'Crea una nuova directory
                        Dim SubDir As New ClsDirectory
                        SubDir.Name = Nome
                        'Crea le sottodirectory.
                        Radice.ClDirs.Add(SubDir)
                        SubDir = Nothing
                    Else
                        Dim InfFile As New ClsDirectory.RecFile
                        Dim InfoFile As New System.IO.FileInfo(Path & Nome)
                        InfFile.Nome = Nome
                        InfFile.Data = InfoFile.LastWriteTime
                        InfFile.Dimensione = FileLen(Path & Nome)
                        InfFile.Archive = 0
                        If ((InfoFile.Attributes) And (IO.FileAttributes.Archive)) = IO.FileAttributes.Archive Then InfFile.Archive = 1
                        Radice.ClListaFiles.Add(InfFile) 'Quando è files lo aggiunge alla struttura.
                    End If
                End If
            End If
            ' Dir() continues the one enumeration opened by Dir(Path, ...) above. That state is
            ' shared, so subfolders are scanned only after this loop ends. A nested Dir(path) call
            ' would restart the enumeration and lose the rest of this folder.
            Nome = Dir()
        Loop

        'Ricorre nelle directory.
        For Each SottoDir As ClsDirectory In Radice.ClDirs
            'Il nome della directory è preceduto dal percorso completo.
            ScannaDirectoryLocale(SottoDir, (Path & SottoDir.Name) & "/")
        Next
        ' Always returns False, and callers do not use the result.
        Return False
    End Function

    'Collezione necessaria per memorizzare le modifiche da apportare.
    Public ClModifiche As ClsFastCollection

    'Trova tutte le modifiche tra la directory locale e quella remota (le directory debbono essere già scannate)
    Friend Function TrovaFileModificati(ByVal StPath As String, ByVal RootRemota As ClsDirectory, ByRef RootLocale As ClsDirectory, ByRef TrovatiNuoviFile As Boolean) As Boolean
        'Ora confronta le strutture per vedere tutte le modifiche da eseguire.
        RootLocale = New ClsDirectory

        'Scanna la directory locale riempiendo la struttura binaria.
        ScannaDirectoryLocale(RootLocale, MdlFile.AggiustaPath(StPath))

        TrovatiNuoviFile = False

        ' The local tree is rebuilt before this check, so RootLocale is replaced even when the
        ' function returns False.
        If RootRemota Is Nothing Then
            AppendErrore("La directory remota non è disponibile: occorre scaricarla a mano.")
            Return False
        End If

        'Quindi effettua il confronto remoto e locale.
        'Prima crea la struttura delle modifiche.
        ClModifiche = New ClsFastCollection
        'Aggiunge le modifiche.
        ConfrontaLocaleRemota(RootLocale, RootRemota, "", MdlFile.AggiustaPath(StPath))

        'Poi aggiunge all'elenco delle modifiche gli eventuali file esistenti in remoto non esistenti in locale.
        ConfrontaRemotaLocale(RootLocale, RootRemota, "")

        'Qui sono già tutte le modifiche fatte.
        If (ClModifiche.Count > 0) Then TrovatiNuoviFile = True
        ' True means the comparison ran; TrovatiNuoviFile tells whether anything must change.
        Return True
    End Function

    'Confronta le due directory alla ricerca di file da rimuovere.
    Private Sub ConfrontaRemotaLocale(ByRef DirLocale As ClsDirectory, ByRef DirRemota As ClsDirectory, ByRef ViewPath As String)
        Dim DeleteDirect As Boolean = False

        'Questa funzione può gestire anche i file totalmente mancanti.
        If DirLocale Is Nothing Then
            ' GetDir found no local counterpart, so every remote file below is marked for removal
            ' and the folder itself after them. The root never reaches this state, because the
            ' caller always passes a local tree.
            DirLocale = New ClsDirectory
            DeleteDirect = True
        End If

        Dim RecFileRemoto As ClsDirectory.RecFile
        ' Subfolders are handled before this folder's files, and the RimuoviDirectory entry comes
        ' last. A remote folder is therefore emptied, deepest level first, before its own RMD is
        ' sent.
        For Each SottoDirRemota As ClsDirectory In DirRemota.ClDirs
            ' Names starting with "." are skipped together with their whole subtree, which also
            ' covers "." and "..". Names must not be empty.
            If SottoDirRemota.Name.Substring(0, 1) = "." Then
                FtpLogRemoto("Ignora:" & vbTab & ViewPath & SottoDirRemota.Name)
            Else
                'Per le directory le confronta ricorsivamente.
                ConfrontaRemotaLocale(DirLocale.GetDir(SottoDirRemota.Name), SottoDirRemota, ViewPath & SottoDirRemota.Name & "/")
            End If
        Next
        For Each RecFileRemoto In DirRemota.ClListaFiles
            'Ricerca solo i files ignorando le directory.
            If RecFileRemoto.Nome.Substring(0, 1) = "." Then
                FtpLogRemoto("Ignora:" & vbTab & ViewPath & RecFileRemoto.Nome)
            Else
                'Il file era presente nella directory remota ma non in quella locale: lo deve cancellare.
                If DirLocale.FileExist(RecFileRemoto.Nome) = False Then
                    'Il riferimento dell'elenco cambiamenti deve essere fatto sommando ViewPath+RecFileRemoto.Nome poichè lì non è aggiunto.
                    ClModifiche.Add("RimuoviFile: " & (ViewPath & RecFileRemoto.Nome).Replace(" ", ReplaceSpazio))
                    FtpLogRemoto("Rimuovi:" & vbTab & ViewPath & RecFileRemoto.Nome)
                End If
            End If
        Next

        'Cancella la directory remota vuota.
        If DeleteDirect Then
            ' ViewPath ends with "/" here, and the RimuoviDirectory branch of UpLoadFiles relies
            ' on that.
            ClModifiche.Add("RimuoviDirectory: " & ViewPath.Replace(" ", ReplaceSpazio))
            FtpLogRemoto("RimuoviDir:" & vbTab & ViewPath)
        End If
    End Sub

    'Confronta le due directory alla ricerca di nuove directory/file.
    Private Sub ConfrontaLocaleRemota(ByRef DirLocale As ClsDirectory, ByRef DirRemota As ClsDirectory, ByRef ViewPath As String, ByVal FullPath As String)
        'Confronta le due directory alla ricerca di files modificati.
        'Ricerca solo i files ignorando le directory.
        Dim RecFileLocale As ClsDirectory.RecFile

        For Each RecFileLocale In DirLocale.ClListaFiles
            'Controlla il file.
            If RecFileLocale.Nome.Substring(0, 1) = "." Then
                FtpLogRemoto("Ignora:" & vbTab & ViewPath & RecFileLocale.Nome)
            Else
                'Se la directory radice del confronto in remoto non esiste significa che tutta la ramificazione non è
                'presente in remoto: basta copiare tutto.
                If DirRemota Is Nothing Then
                    ClModifiche.Add("AggiungiFile: " & (ViewPath & RecFileLocale.Nome).Replace(" ", ReplaceSpazio))
                    FtpLogRemoto("Aggiungi:" & vbTab & ViewPath & RecFileLocale.Nome)
                Else
                    'Se il file locale non esiste in remoto deve essere copiato.
                    If DirRemota.FileExist(RecFileLocale.Nome) Then
                        'Qui testa se il file è cambiato.
                        'Determinazione delle modifiche sui file esistenti.
                        'Se ne ricava i link alla struttura e testa l'eventuale modifica testando la data e le dimensioni.
                        Dim InfFileLocali As ClsDirectory.RecFile = DirLocale.GetFileStruct(RecFileLocale.Nome)
                        Dim InfFileRemoto As ClsDirectory.RecFile = DirRemota.GetFileStruct(RecFileLocale.Nome)

                        Dim HashFileLocale() As Byte = DirLocale.GetFileStruct(RecFileLocale.Nome).Hash
                        Dim HashFileRemoto() As Byte = DirRemota.GetFileStruct(RecFileLocale.Nome).Hash

                        ' The local scan never fills Hash. With hashing on, every file present on
                        ' both sides is therefore read and hashed in full.
                        If FrmUpLoad.ChkHashEnable.Checked Then
                            If HashFileLocale Is Nothing Then
                                HashFileLocale = GetFileHash(FullPath & RecFileLocale.Nome)
                            End If
                        End If

                        'Ora testa se sono differenti.
                        If InfFileLocali.Dimensione <> InfFileRemoto.Dimensione Then
                            'Il file si è modificato: lo ricopia.
                            ClModifiche.Add("ModificaFile: " & (ViewPath & RecFileLocale.Nome).Replace(" ", ReplaceSpazio))
                            FtpLogRemoto("Modifica:" & vbTab & ViewPath & RecFileLocale.Nome & " (diff size)(size locale " & InfFileLocali.Dimensione & ", size remota " & InfFileRemoto.Dimensione & ", data locale " & InfFileLocali.Data.ToString & ", data remota " & InfFileRemoto.Data.ToString & ")")

                            'Stessa dimensione, ma con data diversa: testa la data.
                        Else
                            'Ora la data: cambiano i secondi (pare che il server usi interi invece che float).
                            'Aggiunge un secondo di errore.
                            Dim DiffData As System.TimeSpan = InfFileLocali.Data.Subtract(InfFileRemoto.Data)
                            ' Only a local copy newer by more than one second counts, and a local
                            ' file older than the remote one never triggers here. Local 10:00:01.6
                            ' against remote 10:00:00 gives 1.6 s and is re-sent; 10:00:00.9 gives
                            ' 0.9 s and is not.
                            If DiffData.TotalSeconds > 1 Then
                                'Il file si è modificato: lo ricopia.
                                ClModifiche.Add("ModificaFile: " & (ViewPath & RecFileLocale.Nome).Replace(" ", ReplaceSpazio))
                                FtpLogRemoto("Modifica:" & vbTab & ViewPath & RecFileLocale.Nome & " (diff date)(size locale " & InfFileLocali.Dimensione & ", size remota " & InfFileRemoto.Dimensione & ", data locale " & InfFileLocali.Data.ToString & ", data remota " & InfFileRemoto.Data.ToString & ")")
                                'Stessa dimensione e data: testa l'hash superiore.
                            Else
                                If FrmUpLoad.ChkHashEnable.Checked Then
                                    ' The remote record has no stored hash, so the file is re-sent
                                    ' and UpLoadFiles stores one for it. From then on, equal files
                                    ' are compared by hash.
                                    If HashFileRemoto Is Nothing Then
                                        'Il file precedente non ha hash e quindi viene creato il nuovo hash.
                                        ClModifiche.Add("ModificaFile: " & (ViewPath & RecFileLocale.Nome).Replace(" ", ReplaceSpazio))
                                        FtpLogRemoto("Modifica:" & vbTab & ViewPath & RecFileLocale.Nome & " (crea hash)")
                                    Else
                                        If ByteArray2String(HashFileLocale, -1) <> ByteArray2String(HashFileRemoto, -1) Then
                                            'file modificato in modo imprevedibile.
                                            ClModifiche.Add("ModificaFile: " & (ViewPath & RecFileLocale.Nome).Replace(" ", ReplaceSpazio))
                                            FtpLogRemoto("Modifica:" & vbTab & ViewPath & RecFileLocale.Nome & " (diff hash)(size locale " & InfFileLocali.Dimensione & ", size remota " & InfFileRemoto.Dimensione & ", data locale " & InfFileLocali.Data.ToString & ", data remota " & InfFileRemoto.Data.ToString & ")")
                                        Else
                                            'il file non è cambiato: aggiusta la data.
                                            DirRemota.SetDate(RecFileLocale.Nome, InfFileLocali.Data)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Else
                        ClModifiche.Add("AggiungiFile: " & (ViewPath & RecFileLocale.Nome).Replace(" ", ReplaceSpazio))
                        FtpLogRemoto("Aggiungi:" & vbTab & ViewPath & RecFileLocale.Nome)
                    End If
                End If
            End If
        Next

        'Verifica che tutte le cartelle locali siano presenti nella directory remota (se esiste)
        For Each SottoDirLocale As ClsDirectory In DirLocale.ClDirs
            If SottoDirLocale.Name.Substring(0, 1) = "." Then
                FtpLogRemoto("Ignora:" & vbTab & ViewPath & SottoDirLocale.Name)
            Else
                'Se lo stadio a monte non esiste è necessario ricorrere sia per le sottodirectory che per i files.
                If DirRemota Is Nothing Then
                    ClModifiche.Add("AggiungiDirectory: " & (ViewPath & SottoDirLocale.Name).Replace(" ", ReplaceSpazio))
                    FtpLogRemoto("Directory:" & vbTab & ViewPath & SottoDirLocale.Name & "/")
                    'Ricorre con la directory spuria.
                    ConfrontaLocaleRemota(SottoDirLocale, Nothing, ViewPath & SottoDirLocale.Name & "/", FullPath & SottoDirLocale.Name & "/")
                Else
                    'Se lo stadio a monte esiste ma questa directory no.
                    If Not DirRemota.DirExist(SottoDirLocale.Name) Then
                        ClModifiche.Add("AggiungiDirectory: " & (ViewPath & SottoDirLocale.Name).Replace(" ", ReplaceSpazio))
                        FtpLogRemoto("Directory:" & vbTab & ViewPath & SottoDirLocale.Name & "/")
                        'Ricorre con la directory spuria.
                        ConfrontaLocaleRemota(SottoDirLocale, DirRemota.GetDir(SottoDirLocale.Name), ViewPath & SottoDirLocale.Name & "/", FullPath & SottoDirLocale.Name & "/")
                    Else
                        'Se lo stadio a monte esiste e anche questa directory.
                        ConfrontaLocaleRemota(SottoDirLocale, DirRemota.GetDir(SottoDirLocale.Name), ViewPath & SottoDirLocale.Name & "/", FullPath & SottoDirLocale.Name & "/")
                    End If
                End If
            End If
        Next


    End Sub


    ''' <summary>
    ''' Returns Nothing if the file cannot be opened or hashed. Otherwise it returns the 64-byte
    ''' SHA-512 of the whole content.
    ''' </summary>
    Public Function GetFileHash(ByVal FileName As String) As Byte()
        'Calcola l'hash dell'intero file.
        'Apre lo stream.
        Dim ReadStream As System.IO.FileStream
        Try
            ReadStream = New System.IO.FileStream(FileName, IO.FileMode.Open, IO.FileAccess.Read)
        Catch
            Return Nothing
        End Try

        'Crea le informazioni sul hash.
        Dim BufferHash() As Byte = Nothing
        Try
            BufferHash = System.Security.Cryptography.SHA512.Create.ComputeHash(ReadStream)
        Catch
        End Try
        ReadStream.Close()
        ReadStream.Dispose()

        Return BufferHash
    End Function

    'Esegue l'update del file inviando le modifiche.
    Friend Function UpLoadFiles(ByVal BasePath As String, ByVal RemotePath As String, ByRef RootLocale As ClsDirectory, ByRef RootRemota As ClsDirectory, ByRef ProfiloChanged As Boolean, ByVal MilliTimeOut As Integer) As Boolean
        Dim DirBack As ClsDirectory
        Dim DirCorrente As ClsDirectory
        Dim nomeNuovo As String = ""

        'Passa attraverso tutte le modifiche da apportare.
        If ClModifiche Is Nothing Then
            AppendErrore("La lista delle modifiche locali non è disponibile.")
            Return False
        End If

        'Se la collezione è vuota segnala e restituisce errore.
        If ClModifiche.Count = 0 Then
            AppendWarning("Nessuna modifica deve essere apportata.")
            Return False
        End If

        'Ora Effettua le modifiche alla struttura ed ai files remoti.
        Dim Idx As Integer
        Dim Ris As Boolean = True

        'Effettua tutte le operazioni.
        For Each StTmp As String In ClModifiche
            'Ritenta per ogni azione (inutile).
            Ris = True
            If StTmp Like "Rimuovi*" Then
                ' Each entry has the form "Verb: path". Everything after the first space is the
                ' path, so spaces inside the path stay part of it.
                FtpLogRemoto("Cancellazione di " & Mid(StTmp, InStr(1, StTmp, " ") + 1))
            Else
                FtpLogRemoto("UpLoad di " & Mid(StTmp, InStr(1, StTmp, " ") + 1))
            End If

            'La sintassi del file comando è del tipo
            'ModificaFile: nomefile.txt
            'accetta le seguenti funzioni.
            'ModificaFile:       Send/Modify file: occorre eseguire una delete e lo stor del file.
            If StTmp Like "ModificaFile*" Then FtpEseguiComando("DELE " & RemotePath & Mid(StTmp, InStr(1, StTmp, " ") + 1), Nothing, MilliTimeOut)

            'AggiungiFile:		Aggiunge il file 
            If StTmp Like "ModificaFile*" Or StTmp Like "AggiungiFile*" Then

                'Apre in modo passivo il canale dati.
                If Ris Then Ris = FtpEseguiComando("PASV", Nothing, MilliTimeOut)

                'Manda lo stor.
                If Ris Then Ris = FtpEseguiComando("STOR " & RemotePath & Mid(StTmp, InStr(1, StTmp, " ") + 1), Nothing, MilliTimeOut)

                If Ris = False Then
                    AppendErrore("Errore durante comando STOR di '" & RemotePath & Mid(StTmp, InStr(1, StTmp, " ") + 1) & "'")
                Else
                    'Trasferisce il file.
                    Dim TmpFile As System.IO.FileStream = FOpen(BasePath & "/" & StTmp.Substring(StTmp.IndexOf(" ") + 1), False, False, True)
                    If TmpFile Is Nothing Then
                        AppendErrore("Impossibile aprire il file " & BasePath & "/" & StTmp.Substring(StTmp.IndexOf(" ") + 1))
                        FtpLogRemoto("Impossibile aprire il file " & BasePath & "/" & StTmp.Substring(StTmp.IndexOf(" ") + 1))
                        ' Returns at once, so the remaining entries are not run.
                        Return False
                    End If
                    Dim StTxt As String
                    Do
                        ' Sends the file in chunks of 1024 until FRead returns an empty string.
                        StTxt = FRead(TmpFile, 1024)
                        If StTxt.Length > 0 Then SocketSendToServer(SendSocketData, StTxt, 5000)
                        AppDoEvents()
                    Loop Until StTxt = ""
                    ' In FTP stream mode, closing the data connection marks the end of the file.
                    ' Only then does the server send its final reply on the control socket.
                    SendSocketData.Close()
                    TmpFile.Close()

                    'Poll a code 226 to check operation ok.
                    StResponseComandi = ""
                    SocketReceiveFromServer(SendSocketComandi, StResponseComandi, MilliTimeOut)
                    FtpLogRemoto(StResponseComandi)

                    ' 226 is the FTP reply for a completed transfer. Any other code leaves the
                    ' stored remote tree unchanged for this file.
                    If String2Num(StResponseComandi) <> 226 Then
                        AppendErrore("Errore nel trasferimento di " & Mid(StTmp, InStr(1, StTmp, " ") + 1))
                        FtpLogRemoto("Errore nel trasferimento di " & Mid(StTmp, InStr(1, StTmp, " ") + 1))
                    Else
                        'Effettua anche la sincronia remoto/locale.
                        'Se il file non esistesse ricrea la directory.
                        'Va a recuperare il link nella directory corretta: aggiorna le informazioni nel contenitore remoto
                        'Aquisendo le informazioni dalla struttura locale.
                        DirCorrente = RootRemota
                        Dim DirLocaleCorrente As ClsDirectory = RootLocale

                        'Determina il nome del file da creare.
                        nomeNuovo = Mid(StTmp, InStr(1, StTmp, " ") + 1)

                        'Può eventualmente ricercare tutta la struttura delle directory.
                        Do
                            DirBack = DirCorrente

                            'Funzione che esplode il path della directory.
                            Dim StNomeDir As String = GetFirstWordDirectory(nomeNuovo)

                            DirCorrente = DirCorrente.GetDir(StNomeDir)

                            If Not (DirCorrente Is Nothing) Then
                                DirLocaleCorrente = DirLocaleCorrente.GetDir(StNomeDir)
                            End If
                        Loop Until DirCorrente Is Nothing

                        DirCorrente = DirBack

                        ' ClListaFiles is indexed from 1 to Count. Idx = -1 marks the old record
                        ' as found and removed.
                        Idx = 1
                        Do Until Idx < 0 Or Idx > DirCorrente.ClListaFiles.Count
                            If nomeNuovo.ToUpper = CType(DirCorrente.ClListaFiles.Item(Idx), ClsDirectory.RecFile).Nome.ToUpper Then
                                DirCorrente.ClListaFiles.Remove(Idx)
                                Idx = -1
                            Else
                                Idx += 1
                            End If
                        Loop
                        If Idx <> -1 Then
                            AppendWarning("Impossibile trovare nelle strutture interne '" & nomeNuovo & "'")
                            FtpLogRemoto("Impossibile trovare nelle strutture interne '" & nomeNuovo & "'")
                        End If

                        ' The new remote record copies date, size and archive flag from the local
                        ' record and stores the hash of the uploaded file. The next comparison
                        ' then sees both sides as equal.
                        Dim RecNuovoFile As New ClsDirectory.RecFile
                        RecNuovoFile.Nome = nomeNuovo
                        RecNuovoFile.Data = DirLocaleCorrente.GetFileStruct(nomeNuovo).Data
                        RecNuovoFile.Dimensione = DirLocaleCorrente.GetFileStruct(nomeNuovo).Dimensione
                        RecNuovoFile.Archive = DirLocaleCorrente.GetFileStruct(nomeNuovo).Archive
                        RecNuovoFile.Hash = GetFileHash(BasePath & "/" & StTmp.Substring(StTmp.IndexOf(" ") + 1))

                        DirCorrente.ClListaFiles.Add(RecNuovoFile)
                        ProfiloChanged = True
                    End If

                End If
            ElseIf StTmp Like "AggiungiDirectory*" Then
                'Creazione remota della directory.
                'AggiungiDirectory:
                Ris = FtpEseguiComando("MKD " & RemotePath & Mid(StTmp, InStr(1, StTmp, " ") + 1), Nothing, MilliTimeOut)
                If Ris Then
                    'Aggiunge la directory.
                    DirCorrente = RootRemota

                    'Determina il nome della directory da creare.
                    nomeNuovo = Mid(StTmp, InStr(1, StTmp, " ") + 1)

                    'Può eventualmente ricercare tutta la struttura delle directory.
                    Do
                        DirBack = DirCorrente

                        'Funzione che esplode il path della directory.
                        StTmp = GetFirstWordDirectory(nomeNuovo)

                        DirCorrente = DirCorrente.GetDir(StTmp)
                    Loop Until DirCorrente Is Nothing

                    'Aggiunge al nodo gestito dalla struttura in memoria.
                    DirCorrente = DirBack

                    DirBack = New ClsDirectory
                    ' The part of the path still left after the walk becomes the new folder's
                    ' name.
                    DirBack.Name = nomeNuovo
                    DirCorrente.ClDirs.Add(DirBack)
                    ProfiloChanged = True
                Else
                    AppendErrore("Errore nella creazione directory " & Mid(StTmp, InStr(1, StTmp, " ") + 1))
                    FtpLogRemoto("Errore nella creazione directory " & Mid(StTmp, InStr(1, StTmp, " ") + 1))
                End If

            ElseIf StTmp Like "RimuoviFile*" Then
                'Cancella il file sia in remoto che in locale.
                nomeNuovo = Mid(StTmp, InStr(1, StTmp, " ") + 1)
                Ris = FtpEseguiComando("DELE " & RemotePath & nomeNuovo, Nothing, MilliTimeOut)
                If Ris Then
                    'Ora frega i files cancellati.
                    'Il file deve essere ricercato andando di directory in directory.
                    'Determina i nomi delle directories da cui scendere.
                    'E poi le directory.
                    DirCorrente = RootRemota

                    'Deve risalire tutta la ricorsione fino alla directory madre.
                    Do
                        DirBack = DirCorrente

                        StTmp = GetFirstWordDirectory(nomeNuovo)

                        DirCorrente = DirCorrente.GetDir(StTmp)
                    Loop Until DirCorrente Is Nothing

                    DirCorrente = DirBack

                    'Qualora il file esista deve cancellarlo.
                    'Va a recuperare il link nella directory corretta: cancella l'elemento dalla lista remota.
                    Idx = 1
                    Do Until Idx < 0 Or Idx > DirCorrente.ClListaFiles.Count
                        If nomeNuovo.ToUpper = CType(DirCorrente.ClListaFiles.Item(Idx), ClsDirectory.RecFile).Nome.ToUpper Then
                            DirCorrente.ClListaFiles.Remove(Idx)

                            Idx = -1
                            ProfiloChanged = True
                        Else
                            Idx += 1
                        End If
                    Loop
                    If Idx <> -1 Then
                        AppendWarning("Impossibile trovare nelle strutture interne '" & nomeNuovo & "'")
                        FtpLogRemoto("Impossibile trovare nelle strutture interne '" & nomeNuovo & "'")
                    End If
                Else
                    AppendErrore("Errore nella cancellazione di " & Mid(StTmp, InStr(1, StTmp, " ") + 1))
                    FtpLogRemoto("Errore nella cancellazione di " & Mid(StTmp, InStr(1, StTmp, " ") + 1))
                End If
            ElseIf StTmp Like "RimuoviDirectory*" Then
                'Cancella la directory sia in remoto che in locale.
                Ris = FtpEseguiComando("RMD " & RemotePath & StTmp.Substring(StTmp.IndexOf(" ") + 1), Nothing, MilliTimeOut)
                If Ris Then
                    DirBack = RootRemota
                    Dim DirDaCanc As String = StTmp.Substring(StTmp.IndexOf(" ") + 1).ToUpper
                    Idx = 1
                    Do Until Idx < 0 Or Idx > DirBack.ClDirs.Count
                        ' Walks the remote tree one path segment at a time, uppercasing both sides
                        ' so case is ignored. The path must end with "/", as ConfrontaRemotaLocale
                        ' builds it. "IMG/OLD/" matches "IMG" and leaves "OLD/", then descends,
                        ' matches "OLD", leaves "" and removes that node. Without the trailing
                        ' slash IndexOf gives -1 and Substring cannot take the segment.
                        If DirDaCanc.Substring(0, DirDaCanc.IndexOf("/")) = CType(DirBack.ClDirs.Item(Idx), ClsDirectory).Name.ToUpper Then
                            DirDaCanc = DirDaCanc.Substring(DirDaCanc.IndexOf("/") + 1)
                            If DirDaCanc = "" Then
                                DirBack.ClDirs.Remove(Idx)
                                Idx = -1
                            Else
                                DirBack = CType(DirBack.ClDirs.Item(Idx), ClsDirectory)
                                Idx = 1
                            End If
                        Else
                            'Incrementa una sola volta! (NON DI TUTTO IL VALORE DELLE DIR RETROSTANTI!)
                            Idx += 1
                        End If
                    Loop
                    If Idx <> -1 Then
                        AppendWarning("Impossibile trovare nelle strutture interne '" & DirDaCanc & "'")
                        FtpLogRemoto("Impossibile trovare nelle strutture interne '" & DirDaCanc & "'")
                    End If
                    ProfiloChanged = True
                Else
                    AppendErrore("Errore nella cancellazione directory " & Mid(StTmp, InStr(1, StTmp, " ") + 1))
                    FtpLogRemoto("Errore nella cancellazione directory " & Mid(StTmp, InStr(1, StTmp, " ") + 1))
                End If
            Else
                AppendErrore("Questa operazione non può essere interpretata: """ & StTmp & """.")
                FtpLogRemoto("Questa operazione non può essere interpretata: """ & StTmp & """.")
            End If
            AppDoEvents()
        Next
        ' Only the outcome of the last entry is returned; earlier failures are reported through
        ' AppendErrore.
        Return Ris
    End Function

End Module
