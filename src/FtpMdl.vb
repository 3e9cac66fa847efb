Imports System.Net
Imports System.Net.Sockets

Module FtpMdl

    ''' <summary>
    ''' One control socket and one data socket are shared by every caller. StResponseComandi holds
    ''' the latest control-channel reply text.
    ''' </summary>
    Friend SendSocketComandi As Socket
    Friend StResponseComandi As String
    Friend SendSocketData As Socket

    ''' <summary>
    ''' Connects to port 21 and reads the greeting, then sends USER and PASS. Once PASS is accepted
    ''' it sets binary mode and runs SYST and PWD; their results do not change the outcome, so True
    ''' means the login was accepted.
    ''' </summary>
    Friend Function FtpLogin(ByVal RemoteAddress As String, ByVal UserName As String, ByVal Password As String, ByVal MilliTimeOut As Integer) As Boolean
        Dim StResp As String
        Dim StCommand As String
        Dim T As Double

        'Chiude gli eventuali socket aperti
        If Not SendSocketComandi Is Nothing Then SendSocketComandi.Close()

        'Si aganca al server
        SendSocketComandi = SocketConnectToServer(RemoteAddress, 21)

        If SendSocketComandi Is Nothing Then
            AppendErrore("Il server non risponde: " & RemoteAddress & ":21")
            Return False
        End If

        'Riceve la prima risposta
        StResponseComandi = ""
        SocketReceiveFromServer(SendSocketComandi, StResponseComandi, MilliTimeOut)
        FtpLogRemoto("<- " & StResponseComandi)

        StCommand = "USER " & UserName
        If FtpEseguiComando(StCommand, StResp, MilliTimeOut) Then
            StCommand = "PASS " & Password
            If FtpEseguiComando(StCommand, StResp, MilliTimeOut) Then
                ' The server may send more reply lines after 230. Reading continues until a reply
                ' carries login-confirmation text or a read comes back empty.
                While Not StResponseComandi.ToUpper Like "*LOGGED IN*" And Not StResponseComandi.ToUpper Like "*LOGGED-IN*" And Not StResponseComandi.ToUpper Like "*SUCCES*" And Not StResponseComandi.ToUpper Like "*OK.*" And StResponseComandi <> ""
                    ' Pumps UI messages until Timer moves on from T (also when it wraps at
                    ' midnight), so the form stays responsive between reads.
                    T = DateAndTime.Timer
                    Do
                        Application.DoEvents()
                    Loop Until DateAndTime.Timer <> T
                    SocketReceiveFromServer(SendSocketComandi, StResponseComandi, MilliTimeOut)
                    FtpLogRemoto("<- " & StResponseComandi)
                End While

                ' Tries each binary-mode command in turn. Failure of the last one is not checked,
                ' so login still returns True.
                StCommand = "TYPE I"
                If Not FtpEseguiComando(StCommand, StResp, MilliTimeOut) Then
                    StCommand = "BIN"
                    If Not FtpEseguiComando(StCommand, StResp, MilliTimeOut) Then
                        StCommand = "TYPE BINARY"
                        FtpEseguiComando(StCommand, StResp, MilliTimeOut)
                    End If
                End If

                StCommand = "SYST"
                FtpEseguiComando(StCommand, StResp, MilliTimeOut)

                StCommand = "PWD"
                FtpEseguiComando(StCommand, StResp, MilliTimeOut)

                Return True

            End If

        End If

        ' Reached whenever USER or PASS returns False, which includes a timeout or an unrecognised
        ' code, not only wrong credentials.
        AppendErrore("Nome utente o Password errati.")

        Return False

    End Function
    Friend Function FtpLogout(ByVal MilliTimeOut As Integer) As Boolean
        Dim StCommand As String
        Dim StResp As String

        ' No open control socket means there is nothing to quit, so this counts as success.
        If SendSocketComandi Is Nothing Then Return True

        StCommand = "QUIT"
        If FtpEseguiComando(StCommand, StResp, MilliTimeOut) Then
            SendSocketComandi.Close()
            SendSocketComandi = Nothing
            Return True
        Else
            ' The socket is closed and cleared on both paths, so the next FtpLogin always starts
            ' from a fresh connection.
            SendSocketComandi.Close()
            SendSocketComandi = Nothing
            AppendErrore("QUIT non riuscito")
            Return False
        End If


    End Function
    ''' <summary>
    ''' Sends one command and sorts the reply code into failure (False), tolerated warning (True) or
    ''' success (True). "DIR path" becomes PASV plus LIST, and StRisposta receives the listing. DELE
    ''' first checks that the target exists; RMD is always sent, as a folder to remove lists empty.
    ''' Commands not listed below are never sent.
    ''' </summary>
    Friend Function FtpEseguiComando(ByVal Op As String, ByRef StRisposta As String, ByVal MilliTimeOut As Integer) As Boolean
        Dim IndTemp As Integer
        Dim StLista As String
        Dim Porta As Integer
        Dim Host As String
        Dim T As Double
        Dim ControlloNoErr As New ClsFastCollection
        Dim ControlloWarning As New ClsFastCollection
        Dim ControlloErr As New ClsFastCollection
        Dim PassivoOk As Boolean
        Dim StFormattata As String
        Dim StTemp As String

        ' Substring(4) requires Op to be at least "DIR " long. Everything after those four
        ' characters is passed to LIST as the path.
        If Op.ToUpper Like "DIR*" Then

            T = DateAndTime.Timer
            Do
                Application.DoEvents()
            Loop Until DateAndTime.Timer <> T

            PassivoOk = FtpEseguiComando("PASV", StRisposta, MilliTimeOut)
            'Se il server non prevede lo smanettamento, di sicuro è UNIX. Lo fanno loro lo smanettamento
            'In questo modo evitiamo di sbattere la botte per trovare la corretta descrizione della response
            If Not PassivoOk Then
                PassivoOk = FtpEseguiComando("PASSIVE", StRisposta, MilliTimeOut)
            End If

            If PassivoOk Then
                StResponseComandi = ""
                If Not FtpEseguiComando("LIST " & Op.Substring(4).Trim(), StResponseComandi, MilliTimeOut) Then
                    AppendErrore("Errore nell'esecuzione del comando 'LIST " & Op.Substring(4).Trim() & "'")
                    Return False
                End If
                StLista = ""
                ' The listing is a single read from the data socket, bounded by MilliTimeOut. The
                ' data socket is closed afterwards and is not reused.
                SocketReceiveFromServer(SendSocketData, StLista, MilliTimeOut)
                SendSocketData.Close()
                FtpLogRemoto("D< " & StLista)
                StRisposta = StLista

                'Riceve il "codice 226" sulla porta 21
                GetLine(StResponseComandi)
                ' Text left in StResponseComandi means the completion reply arrived together with
                ' the LIST reply, so no further read is made.
                If StResponseComandi <> "" Then
                    FtpLogRemoto(":  Double RX")
                Else
                    SocketReceiveFromServer(SendSocketComandi, StResponseComandi, MilliTimeOut)
                End If
                FtpLogRemoto("<- " & StResponseComandi)
                ' Skips lines until code 226. If the lines run out first, the call returns False
                ' even though the listing was received.
                While String2Num(StResponseComandi) <> 226 And StResponseComandi <> ""
                    Application.DoEvents()
                    GetLine(StResponseComandi)
                End While

                If StResponseComandi = "" Then Return False

                StRisposta = StLista
            Else
                AppendErrore("Errore nell'esecuzione del comando PASV")
                Return False
            End If

            Return True

        End If

        If Op.ToUpper Like "DELE*" Then

            ' The target is the text after the first space; for example, "DELE a.txt" gives
            ' "a.txt".
            StTemp = Op.Substring(Op.IndexOf(" "c) + 1).Trim
            StRisposta = ""
            If Not FtpEseguiComando("DIR " & StTemp, StRisposta, MilliTimeOut) Then
                AppendWarning("Impossibile accedere al file " & StTemp)
                Return False
            End If
            ' A listing of two characters or fewer (such as a bare CRLF) counts as "not found". In
            ' that case the call returns True and the delete command is never sent.
            If StRisposta.Length <= 2 Then
                FtpLogRemoto("File non tovato: """ & StTemp & """")
                Return True
            End If

        End If

        'Manda i Comandi
        If Op.ToUpper Like "PASS *" Then
            FtpLogRemoto("-> PASS <<Encrypted>>")
        ElseIf Op.ToUpper Like "USER *" Then
            ' Anything after a second space is masked in the log; for example, "USER name secret"
            ' is logged as "USER name <<Encrypted>>".
            Dim StPass As String
            StPass = Op
            IndTemp = Op.IndexOf(" ", 0)
            If IndTemp > 0 And IndTemp < Op.Length Then
                IndTemp = Op.IndexOf(" ", IndTemp + 1)
                If IndTemp > 0 Then
                    StPass = Op.Substring(0, IndTemp + 1) & "<<Encrypted>>"
                End If
            End If
            FtpLogRemoto("-> " & StPass)
        Else
            FtpLogRemoto("-> " & Op)
        End If

        ' The send timeout is fixed at 5000 ms, whatever MilliTimeOut is.
        SocketSendToServer(SendSocketComandi, Op & vbCrLf, 5000)

        ControlloNoErr.Clear()
        ControlloErr.Clear()
        ControlloWarning.Clear()

        ' Codes 530 and 500 mean failure for every command.
        ControlloWarning.Add(530) 'Nome utente o password errati
        ControlloWarning.Add(500) 'Sintassi errata

        If Op.ToUpper Like "USER*" Then

            ControlloNoErr.Add(331) 'Nome utente accettato
            ControlloWarning.Add(421) 'Impossibile accedere

        ElseIf Op.ToUpper Like "PASS*" Then

            ControlloNoErr.Add(230) 'User is logged in, proceed 

        ElseIf Op.ToUpper Like "TYPE*" Then

            ControlloNoErr.Add(200) 'Type set to

        ElseIf Op.ToUpper Like "SYST" Then

            ControlloNoErr.Add(215) 'Linea di sistema

        ElseIf Op.ToUpper Like "PWD" Then

            ControlloNoErr.Add(257) 'Directory corrente

        ElseIf Op.ToUpper Like "PASV" Then

            ControlloNoErr.Add(227) 'Entered Passive Mode

        ElseIf Op.ToUpper Like "LIST*" Then

            ControlloNoErr.Add(150) 'File status okay; about to open data connection.
            ControlloWarning.Add(450) 'Requested file action not taken. File unavailable (e.g., file busy).

        ElseIf Op.ToUpper Like "CWD*" Then

            ControlloNoErr.Add(250) 'Requested file action okay, completed.
            ControlloWarning.Add(550) 'Requested action not taken.  File unavailable (e.g., file not found, no access).

        ElseIf Op.ToUpper Like "QUIT" Then

            ControlloNoErr.Add(221) 'Chiusura del controllo

        ElseIf Op.ToUpper Like "DELE*" Then

            ControlloNoErr.Add(250) 'Requested file action okay, completed.
            ControlloWarning.Add(550) 'Requested action not taken.  File unavailable (e.g., file not found, no access).

        ElseIf Op.ToUpper Like "STOR*" Then

            ControlloNoErr.Add(150) 'File status okay; about to open data connection.
            ControlloWarning.Add(550) 'Action not taken

        ElseIf Op.ToUpper Like "MKD*" Then

            ControlloNoErr.Add(257) 'Directory creata
            ControlloNoErr.Add(250) 'Requested file action okay, completed.
            ' For MKD, a 550 reply counts as success, and 521 is reported as a warning but still
            ' returns True.
            ControlloNoErr.Add(550)
            ControlloErr.Add(521) 'Directory già esistente

        ElseIf Op.ToUpper Like "NOOP" Then

            ControlloNoErr.Add(200) 'Command okay.

        ElseIf Op.ToUpper Like "RMD*" Then

            ' For RMD, a 550 reply is only a warning, and the call still returns True.
            ControlloErr.Add(550) 'Non esiste
            ControlloNoErr.Add(250) 'Cancellata
            ControlloNoErr.Add(200) 

        Else

            AppendErrore("Comando sconosciuto: " & Op)
            Return False

        End If

        'Riceve le risposte
        StResponseComandi = ""

        SocketReceiveFromServer(SendSocketComandi, StResponseComandi, MilliTimeOut)

        FtpLogRemoto("<- " & StResponseComandi)


        ' Only an empty reply is treated as a timeout. The checks below read the code from the
        ' first three characters.
        If StResponseComandi.Length = 0 Then
            AppendErrore("Timeout nella risposta")
            FtpLogRemoto("Errore Timeout nella risposta")
            Return False
        End If


        ' The warning list is checked first, so a code that is also in another list counts as
        ' failure.
        If ControlloWarning.Find(String2Num(StResponseComandi.Substring(0, 3))) IsNot Nothing Then
            If Op.ToUpper Like "PASS*" Then
                AppendErrore("Errore nell'esecuzione di ""PASS <<Encrypted>>""")
                FtpLogRemoto("Errore nell'esecuzione di ""PASS <<Encrypted>>""")
            Else
                AppendErrore("Errore nell'esecuzione di """ & Op & """")
                FtpLogRemoto("Errore nell'esecuzione di """ & Op & """")
            End If
            Return False
        ElseIf ControlloErr.Find(String2Num(StResponseComandi.Substring(0, 3))) IsNot Nothing Then
            If Op.ToUpper Like "MKD*" Then
                AppendWarning("Directory già esistente: """ & Op & """")
                FtpLogRemoto("Warning Directory già esistente: """ & Op & """")
            ElseIf Op.ToUpper Like "RMD*" Then
                AppendWarning("Directory non esistente: """ & Op & """")
                FtpLogRemoto("Warning Directory non esistente: """ & Op & """")
            ElseIf Op.ToUpper Like "DELE*" Then
                AppendWarning("File non esistente: """ & Op & """")
                FtpLogRemoto("Warning File non esistente: """ & Op & """")
            End If
        ElseIf ControlloNoErr.Find(String2Num(StResponseComandi.Substring(0, 3))) Is Nothing Then
            AppendErrore("Codice di risposta non riconosciuto: """ & StResponseComandi & """")
            FtpLogRemoto("Errore Codice di risposta non riconosciuto: """ & StResponseComandi & """")
            Return False
        End If

        If Op.ToUpper Like "PASV*" Then

            'Cambia la risposta del tipo 
            '"227 Entering Passive Mode (203,0,113,10,36,42)."
            'in
            'Host="203.0.113.10" (poi sostituito con l'indirizzo della connessione comandi)
            'Porta=36*256+42=9258
            StFormattata = Mid$(StResponseComandi, InStr(1, StResponseComandi, "(") + 1)
            IndTemp = InStr(1, StFormattata, ",")
            Mid$(StFormattata, IndTemp, 1) = "."
            IndTemp = InStr(IndTemp + 1, StFormattata, ",")
            Mid$(StFormattata, IndTemp, 1) = "."
            IndTemp = InStr(IndTemp + 1, StFormattata, ",")
            Mid$(StFormattata, IndTemp, 1) = "."
            IndTemp = InStr(IndTemp + 1, StFormattata, ",")
            Host = Left$(StFormattata, IndTemp - 1)
            StFormattata = Mid$(StFormattata, IndTemp + 1)
            IndTemp = Integer.Parse(StFormattata.Substring(0, StFormattata.IndexOf(",")))
            StFormattata = Mid$(StFormattata, InStr(1, StFormattata, ",") + 1)
            Porta = IndTemp * 256 + Integer.Parse(StFormattata.Substring(0, StFormattata.IndexOf(")")))

            'Il canale dati si apre verso lo stesso server della connessione comandi
            With CType(SendSocketComandi.RemoteEndPoint, IPEndPoint).Address
                Host = If(.IsIPv4MappedToIPv6, .MapToIPv4().ToString(), .ToString())
            End With

            FtpLogRemoto(":  Aggancio alla porta " & Porta)

            ' SendSocketData stays open after this call returns, for the LIST or STOR transfer
            ' that follows.
            SendSocketData = SocketConnectToServer(Host, Porta)
            If SendSocketData Is Nothing Then
                AppendErrore("Errore nella connessione alla porta " & Host & ":" & Porta)
                FtpLogRemoto("Errore nella connessione alla porta " & Host & ":" & Porta)
                Return False
            End If

        End If

        Return True

    End Function

End Module
