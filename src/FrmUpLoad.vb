''' <summary>
''' Runs a two-phase FTP upload based on saved connection profiles. It keeps those profiles, each
''' with a cached copy of its remote directory tree, in UpLoad.UIF.ini in the application folder.
''' Phase one can log in and rescan the remote tree, then compares the local folder with the cached
''' tree. Phase two logs in if needed and sends the differences, using RootLocale and RootRemota
''' left by phase one. The form's fields show the profile at CurrProfiloId, and ProfiloChanged
''' tracks unsaved edits, so switching profiles or closing the form asks whether to store them.
''' </summary>
Public Class FrmUpLoad
	Private Structure RecProfilo
		Public NomeProfilo As String
		''' <summary>
		''' Seconds; multiplied by 1000 before every FTP call. 0 means unset and is shown as 15 when
		''' the record is loaded into the form.
		''' </summary>
		Public TimeOut As Integer
		Public ForzaLettura As Boolean
		Public HashEnable As Boolean
		Public UploadConfirmation As Boolean
		Public NomeUtente As String
		Public Password As String
		Public PathLocale As String
		Public PathRemoto As String
		Public PathServer As String
		Public RootRemota As ClsDirectory
	End Structure
	''' <summary>
	''' Profiles sit at indices 0 to UBound-1, in the same order as the LstProfili items, and the
	''' last slot stays spare. For example, with two profiles UBound is 2 and slot 2 is empty.
	''' Adding, removing, loading and saving all rely on this layout.
	''' </summary>
	Private VtrProfili(0) As RecProfilo
	''' <summary>
	''' Index of the record whose values are in the form; -1 after a removal, meaning none.
	''' </summary>
	Private CurrProfiloId As Integer
	Private ProfiloChanged As Boolean
	''' <summary>
	''' True while code changes the list selection itself, so the selection handler ignores those
	''' events.
	''' </summary>
	Private Annullando As Boolean
	''' <summary>
	''' Set when the user picks Cancel in the save prompt; FormClosing reads it to cancel the close.
	''' </summary>
	Private AnnullaUnload As Boolean = False
	Private RootRemota As ClsDirectory
	''' <summary>
	''' Filled by TrovaFileModificati in phase one and consumed by UpLoadFiles in phase two.
	''' </summary>
	Private RootLocale As ClsDirectory
	
	Private Sub CmdUpload1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdUpload1.Click
		If New System.IO.DirectoryInfo(TxtPathLocale.Text).Exists = False Then
			MessageBox.Show("La directory locale non è stata trovata: " & TxtPathLocale.Text, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			Exit Sub
		End If
		FrConnetti.Hide()
		FrLog.Show()

		TxtLogLocale.Text = ""
		AbilitaGUI(False)
		' Lets the form repaint the log panel and disabled controls before the blocking work
		' starts.
		MdlUtilGUI.AppDoEvents()
		MdlErrore.ClearAllError()
		' Phase one makes CmdUpload2 visible only when it finishes with changes to send, so its
		' visibility decides whether phase two runs.
		CmdUpload2.Visible = False
		EseguiUploadAutomatico1()
		' With confirmation on, the user starts phase two later through CmdUpload2. Only
		' CmdUpload2_Click writes the error summary and the log file.
		If CmdUpload2.Visible = True AndAlso ChkUploadConfirmation.Checked = False Then EseguiUploadAutomatico2()
		AbilitaGUI(True)
	End Sub

	''' <summary>
	''' Runs phase two, appends error and warning summaries to the log box, then saves the whole log
	''' text, headed by a timestamp, to Trasferimento.log.
	''' </summary>
	Private Sub CmdUpload2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdUpload2.Click
		AbilitaGUI(False)
		CmdUpload2.Visible = False
		MdlErrore.ClearAllError()
		EseguiUploadAutomatico2()
		If MdlErrore.HasErrors() Then InterfacciaFtpMdl.FtpLogLocale("Riassunto degli errori rilevati:" & ChrW(13) & ChrW(10) & MdlErrore.GetErrore())
		If MdlErrore.HasWarning() Then InterfacciaFtpMdl.FtpLogLocale("Riassunto dei warning rilevati:" & ChrW(13) & ChrW(10) & MdlErrore.GetWarning())
		MdlErrore.ClearAllError()
		Dim LogFile As System.IO.FileStream = MdlFile.FOpen(MdlFile.AppPath() & "Trasferimento.log", True, False, False)
		If Not LogFile Is Nothing Then
			MdlFile.FWrite(LogFile, "Log creato il " & Now() & ChrW(13) & ChrW(10))
			MdlFile.FWrite(LogFile, TxtLogLocale.Text & ChrW(13) & ChrW(10))
			LogFile.Close()
		End If
		AbilitaGUI(True)
	End Sub

	''' <summary>
	''' Phase one. When it logs in and then finds changes, it does not log out, so phase two finds
	''' the connection already open.
	''' </summary>
	Private Sub EseguiUploadAutomatico1()
	
		' A trailing backslash is removed after adjustment, so C:\Sito\ ends as C:\Sito.
		TxtPathLocale.Text = MdlFile.AggiustaPath(TxtPathLocale.Text).TrimEnd("\".ToCharArray)
		TxtPathRemoto.Text = MdlFile.AggiustaPath(TxtPathRemoto.Text).TrimEnd("\".ToCharArray)
		' A timeout longer than two characters, empty or not a number falls back to 15. The value
		' is passed in milliseconds, so "30" becomes 30000.
		If TxtTimeout.Text.Length > 2 Or Not IsNumeric(TxtTimeout.Text) Then TxtTimeout.Text = "15"
		' With no tree there is nothing to compare against, so a rescan is forced. An empty tree
		' is different: a profile saved before any scan loads back as an empty tree, so in that
		' case the user is asked.
		If RootRemota Is Nothing Then
			If ChkForzaLettura.CheckState = CheckState.Unchecked Then
				ChkForzaLettura.CheckState = CheckState.Checked
				InterfacciaFtpMdl.FtpLogLocale("Forzo la lettura della directory remota.")
				MessageBox.Show("La directory remota non è mai stata letta. Occorre forzare la sua lettura.", "Informazione", MessageBoxButtons.OK, MessageBoxIcon.Information)
			End If
		ElseIf RootRemota.ClListaFiles.Count = 0 And RootRemota.ClDirs.Count = 0 And ChkForzaLettura.CheckState = CheckState.Unchecked Then
			If MessageBox.Show("La directory remota non è mai stata letta. Forzo la lettura della directory remota?", "Infomrazione", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
				ChkForzaLettura.CheckState = CheckState.Checked
				InterfacciaFtpMdl.FtpLogLocale("Forzo la lettura della directory remota.")
			End If
		End If
		Dim Modificati, RemoteDirOK As Boolean
		If ChkForzaLettura.CheckState = CheckState.Checked Then
			InterfacciaFtpMdl.FtpLogLocale("Connessione con l'host remoto: " & TxtURL.Text & ":21")
			ImgStatus.Image = ImgList_2.Image
			ImgStatus.Refresh()
			MdlErrore.ClearAllError()
			RemoteDirOK = FtpMdl.FtpLogin(TxtURL.Text, TxtUserName.Text, TxtPassword.Text, CInt(TxtTimeout.Text) * 1000)
			If MdlErrore.HasErrors() Then
				InterfacciaFtpMdl.FtpLogLocale(MdlErrore.GetErrore())
				InterfacciaFtpMdl.FtpLogLocale("Chiudo la connessione.")
				FtpMdl.FtpLogout(CInt(TxtTimeout.Text) * 1000)
				Exit Sub
			End If
			If MdlErrore.HasWarning() Then InterfacciaFtpMdl.FtpLogLocale(MdlErrore.GetWarning())
			ImgStatus.Image = ImgList_0.Image
			ImgStatus.Refresh()
			InterfacciaFtpMdl.FtpLogLocale("Connessione OK.")

			InterfacciaFtpMdl.FtpLogLocale("Lettura della Direcoty remota...")
			ImgStatus.Image = ImgList_1.Image
			ImgStatus.Refresh()
			' Marks the profile as changed, so the new tree is offered for saving on a profile
			' switch or on close.
			ProfiloChanged = True
			' From here on the previous snapshot is gone, even if the scan fails.
			RootRemota = New ClsDirectory()
			RemoteDirOK = MdlDirectoryFtp.ScannaDirectoryRemota(RootRemota, TxtPathRemoto.Text.Replace("\", "/"), CInt(TxtTimeout.Text) * 1000)
			If RemoteDirOK = True Then
				InterfacciaFtpMdl.FtpLogLocale("Lettura Directory OK.")
			Else
				InterfacciaFtpMdl.FtpLogLocale("--- Errore nella lettura della Directory remota! ---")
				InterfacciaFtpMdl.FtpLogLocale("Chiudo la connessione.")
				FtpMdl.FtpLogout(CInt(TxtTimeout.Text) * 1000)
				Exit Sub
			End If
		End If
		
		InterfacciaFtpMdl.FtpLogLocale("Confronto della Directory locale con quella remota...")
		ImgStatus.Image = ImgList_5.Image
		ImgStatus.Refresh()
		' Without a rescan this compares against the cached tree and no connection is open. It
		' produces RootLocale and the Modificati flag.
		RemoteDirOK = MdlDirectoryFtp.TrovaFileModificati(TxtPathLocale.Text, RootRemota, RootLocale, Modificati)
		If MdlErrore.HasErrors() Then
			InterfacciaFtpMdl.FtpLogLocale(MdlErrore.GetErrore())
			InterfacciaFtpMdl.FtpLogLocale("Chiudo la connessione.")
			FtpMdl.FtpLogout(CInt(TxtTimeout.Text) * 1000)
			Exit Sub
		End If
		If MdlErrore.HasWarning() Then InterfacciaFtpMdl.FtpLogLocale(MdlErrore.GetWarning())
		If Modificati = False Then
			InterfacciaFtpMdl.FtpLogLocale("Nessuna modifica da apportare in remoto.")
			InterfacciaFtpMdl.FtpLogLocale("*************************************************")
			InterfacciaFtpMdl.FtpLogLocale("Nessuna modifica deve essere apportata in remoto.")
			InterfacciaFtpMdl.FtpLogLocale("*************************************************")
			InterfacciaFtpMdl.FtpLogLocale("Chiudo la connessione.")
			FtpMdl.FtpLogout(CInt(TxtTimeout.Text) * 1000)
			CmdUpload2.Visible = False
			Exit Sub
		End If
		' Tells CmdUpload1_Click, or the user when confirmation is on, that phase two can run.
		CmdUpload2.Visible = True

	End Sub

	''' <summary>
	''' Phase two. The success banner appears only when UpLoadFiles returns True and no error was
	''' recorded.
	''' </summary>
	Private Sub EseguiUploadAutomatico2()
	
		Dim Connected As Boolean
		
		Connected = True

		If Connected = True Then
			' When ChkForzaLettura is checked, phase one logged in and left the connection open,
			' so no second login happens here.
			If ChkForzaLettura.CheckState = CheckState.Unchecked Then
				'devo comunque aprire la connessione in quanto il processo di upload
				'si aspetta che la connessione sia gia' aperta
				MdlErrore.ClearAllError()
				Connected = FtpMdl.FtpLogin(TxtURL.Text, TxtUserName.Text, TxtPassword.Text, CInt(TxtTimeout.Text) * 1000)
				If MdlErrore.HasErrors() Then
					InterfacciaFtpMdl.FtpLogLocale(MdlErrore.GetErrore())
					InterfacciaFtpMdl.FtpLogLocale("Chiudo la connessione.")
					FtpMdl.FtpLogout(CInt(TxtTimeout.Text) * 1000)
					Exit Sub
				End If
				If MdlErrore.HasWarning() Then InterfacciaFtpMdl.FtpLogLocale(MdlErrore.GetWarning())
			End If
			If Connected = False Then
				InterfacciaFtpMdl.FtpLogLocale("Chiudo la connessione.")
				FtpMdl.FtpLogout(CInt(TxtTimeout.Text) * 1000)
			End If

			InterfacciaFtpMdl.FtpLogLocale("UpLoad...")
			ImgStatus.Image = ImgList_3.Image
			' The remote path gets the same adjustment as in phase one, plus forward slashes; the
			' timeout goes in milliseconds.
			Connected = MdlDirectoryFtp.UpLoadFiles(TxtPathLocale.Text, MdlFile.AggiustaPath(TxtPathRemoto.Text).Replace("\", "/"), RootLocale, RootRemota, ProfiloChanged, CInt(TxtTimeout.Text) * 1000)
			If MdlErrore.HasErrors() Then
				InterfacciaFtpMdl.FtpLogLocale(MdlErrore.GetErrore())
				InterfacciaFtpMdl.FtpLogLocale("Chiudo la connessione.")
				FtpMdl.FtpLogout(CInt(TxtTimeout.Text) * 1000)
				Exit Sub
			End If
			If MdlErrore.HasWarning() Then InterfacciaFtpMdl.FtpLogLocale(MdlErrore.GetWarning())

			InterfacciaFtpMdl.FtpLogLocale("Trasferimento OK.")
			InterfacciaFtpMdl.FtpLogLocale("Chiudo la connessione.")
			FtpMdl.FtpLogout(CInt(TxtTimeout.Text) * 1000)
			
			If Connected = True Then
				InterfacciaFtpMdl.FtpLogLocale("*********************************")
				InterfacciaFtpMdl.FtpLogLocale("Processo completato con successo!")
				InterfacciaFtpMdl.FtpLogLocale("*********************************")
			End If

		End If
	End Sub

	''' <summary>
	''' Blocks closing, a second upload and the panel switches while a transfer runs.
	''' </summary>
	Private Sub AbilitaGUI(ByVal GuiAbilitata As Boolean)
		CmdChiudiLog.Enabled = GuiAbilitata
		ImgExit.Visible = GuiAbilitata
		CmdUpload1.Enabled = GuiAbilitata
		CmdUpload2.Enabled = GuiAbilitata
		CmdMostraLog.Enabled = GuiAbilitata
	End Sub

	Private Sub ImgExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImgExit.Click
		Close()
	End Sub

	''' <summary>
	''' Each field's change event marks the profile changed. These events also fire when code fills
	''' the fields, so callers reset ProfiloChanged afterwards.
	''' </summary>
	Private Sub TxtURL_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtURL.TextChanged
		ProfiloChanged = True
	End Sub

	Private Sub TxtUserName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtUserName.TextChanged
		ProfiloChanged = True
	End Sub

	Private Sub TxtPassword_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtPassword.TextChanged
		ProfiloChanged = True
	End Sub

	Private Sub TxtPathLocale_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtPathLocale.TextChanged
		ProfiloChanged = True
	End Sub

	Private Sub TxtPathRemoto_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtPathRemoto.TextChanged
		ProfiloChanged = True
	End Sub
	
	Private Sub TxtTimeout_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtTimeout.TextChanged
		ProfiloChanged = True
	End Sub
	
	Private Sub ChkForzaLettura_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkForzaLettura.CheckedChanged
		ProfiloChanged = True
	End Sub
	
	Private Sub ChkHashEnable_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkHashEnable.CheckedChanged
		ProfiloChanged = True
	End Sub

	Private Sub ChkUploadConfirmation_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkUploadConfirmation.CheckedChanged
		ProfiloChanged = True
	End Sub

	''' <summary>
	''' Resolves pending edits of the old profile: Yes copies the form into its record, No drops the
	''' edits, Cancel restores the old selection. Then it loads the selected record into the form.
	''' FormClosing also calls it directly.
	''' </summary>
	Private Sub LstProfili_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LstProfili.SelectedIndexChanged
		If LstProfili.Items.Count = 0 Or Annullando = True Then Exit Sub
		' CurrProfiloId is -1 only after a removal, when there is no record to save into.
		If ProfiloChanged = True And CurrProfiloId >= 0 Then
			Select Case MessageBox.Show("Il profilo corrente è cambiato: salvare i cambiamenti?", "Informazione", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
			Case DialogResult.Yes
				With VtrProfili(CurrProfiloId)
					' Same fallback as phase one, so the stored TimeOut is a number of at most two
					' digits.
					If TxtTimeout.Text.Length > 2 Or Not IsNumeric(TxtTimeout.Text) Then TxtTimeout.Text = "15"
					.TimeOut = CInt(TxtTimeout.Text)
					.ForzaLettura = ChkForzaLettura.Checked
					.HashEnable = ChkHashEnable.Checked
					.UploadConfirmation = ChkUploadConfirmation.Checked
					.NomeUtente = TxtUserName.Text
					.Password = TxtPassword.Text
					.PathServer = TxtURL.Text
					.PathLocale = TxtPathLocale.Text
					.PathRemoto = TxtPathRemoto.Text
					.RootRemota = RootRemota
				End With
			Case DialogResult.Cancel
				' Annullando blocks the events raised by the two SetSelected calls, which move the
				' selection back to CurrProfiloId.
				Annullando = True
				LstProfili.SetSelected(LstProfili.SelectedIndex, False)
				LstProfili.SetSelected(CurrProfiloId, True)
				Annullando = False
				AnnullaUnload = True
				Exit Sub
			End Select
		End If
		CurrProfiloId = LstProfili.SelectedIndex
		' A cleared selection falls back to the first profile.
		If CurrProfiloId < 0 Then CurrProfiloId = 0
		With VtrProfili(CurrProfiloId)
			' A record just made by CmdSalvaConNome has TimeOut 0, so it shows 15.
			If .TimeOut = 0 Then .TimeOut = 15
			TxtTimeout.Text = .TimeOut.ToString()
			ChkForzaLettura.Checked = .ForzaLettura
			ChkHashEnable.Checked = .HashEnable
			ChkUploadConfirmation.Checked = .UploadConfirmation
			TxtUserName.Text = .NomeUtente
			TxtPassword.Text = .Password
			TxtURL.Text = .PathServer
			TxtPathLocale.Text = .PathLocale
			TxtPathRemoto.Text = .PathRemoto
			RootRemota = .RootRemota
		End With
		' Must come last, because filling the fields above fired their change events.
		ProfiloChanged = False
	End Sub

	''' <summary>
	''' An empty name, which InputBox also returns on Cancel, adds nothing. Only the URL, user,
	''' password and paths are copied into the new record.
	''' </summary>
	Private Sub CmdSalvaConNome_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSalvaConNome.Click
		Dim NewProfile As RecProfilo
		NewProfile = New RecProfilo
		NewProfile.NomeProfilo = InputBox("Nome del profilo:", "Nome")
		If NewProfile.NomeProfilo <> "" Then
			NewProfile.NomeUtente = TxtUserName.Text
			NewProfile.Password = TxtPassword.Text
			NewProfile.PathServer = TxtURL.Text
			NewProfile.PathLocale = TxtPathLocale.Text
			NewProfile.PathRemoto = TxtPathRemoto.Text
			' Keeps the spare-slot layout. An empty list restarts the array with two slots and the
			' profile at 0; with two profiles UBound goes from 2 to 3 and the new profile lands at
			' 2.
			If LstProfili.Items.Count = 0 Then ReDim VtrProfili(1) Else ReDim Preserve VtrProfili(VtrProfili.GetUpperBound(0) + 1)
			CurrProfiloId = VtrProfili.GetUpperBound(0) - 1
			VtrProfili(CurrProfiloId) = NewProfile
			LstProfili.Items.Add(NewProfile.NomeProfilo)
		End If
		' This runs even when the name was left empty, so pending edits of the current profile
		' stop counting as changed. Only a new profile is selected: with an empty name there may
		' be no profile to select.
		ProfiloChanged = False
		' The selection handler then runs without a prompt and reloads the new record into the
		' form. So the timeout shows 15, the check boxes clear and RootRemota becomes Nothing.
		If NewProfile.NomeProfilo <> "" Then LstProfili.SetSelected(CurrProfiloId, True)
	End Sub

	Private Sub CmdRimuovi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRimuovi.Click
		If LstProfili.SelectedIndex < 0 Then Exit Sub
		If MessageBox.Show("Sei sicuro di voler cancellare definitivamente questo profilo?", "Attenzione", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
			Annullando = True
			' Deselecting with Annullando set skips the save prompt for a profile about to be
			' deleted.
			LstProfili.SetSelected(CurrProfiloId, False)
			Annullando = False
			LstProfili.Items.RemoveAt(CurrProfiloId)
			Dim i As Integer
			' Example: three profiles (UBound 3), removing index 1. Slot 1 takes slot 2, slot 2
			' takes spare slot 3, then the array shrinks to UBound 2. With one profile there is no
			' shrink, and slot 0 becomes the empty spare.
			For i = CurrProfiloId To VtrProfili.GetUpperBound(0) - 1
				VtrProfili(i) = VtrProfili(i + 1)
			Next
			If VtrProfili.GetUpperBound(0) > 1 Then
				ReDim Preserve VtrProfili(VtrProfili.GetUpperBound(0) - 1)
			End If
			CurrProfiloId = -1
			TxtURL.Text = ""
			TxtUserName.Text = ""
			TxtPassword.Text = ""
			TxtPathLocale.Text = ""
			TxtPathRemoto.Text = ""
			RootRemota = Nothing
			' Set after the clears, whose change events set it to True.
			ProfiloChanged = False
		End If
	End Sub

	''' <summary>
	''' Profiles are written even when the close gets cancelled. Any runtime error shows its message
	''' and cancels the close.
	''' </summary>
	Private Sub FrmUpLoad_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
	
		On Error GoTo ErrHandler
		
		Dim i As Integer
		Dim UIFStream As System.IO.FileStream
		UIFStream = MdlUIF.OpenUIF(MdlFile.AppPath() & "UpLoad.UIF.ini", True, False)
		
		AnnullaUnload = False
		If LstProfili.Items.Count > 0 And CurrProfiloId >= 0 Then
			' LstProfili_SelectedIndexChanged, run here for the current profile (the list raises no
			' event for a selection that does not change), asks to save pending edits. Choosing
			' Cancel there sets AnnullaUnload and the close is cancelled.
			LstProfili_SelectedIndexChanged(LstProfili, EventArgs.Empty)
			If AnnullaUnload = True Then
				AnnullaUnload = False
				e.Cancel = True
			End If
		End If

		If LstProfili.Items.Count > 0 Then
			For i = 0 To UBound(VtrProfili) - 1
				MdlUIF.SalvaSezioneUIF(UIFStream, "Profilo")
		
				With VtrProfili(i)
					MdlUIF.SalvaVoceUIF(UIFStream, "NomeProfilo", .NomeProfilo, "")
					MdlUIF.SalvaVoceUIF(UIFStream, "TimeOut", .TimeOut.ToString(), "")
					' Stored as 1 or 0, which CBool in Load reads back as True and False.
					MdlUIF.SalvaVoceUIF(UIFStream, "ForzaLettura", IIf(.ForzaLettura = True, "1", "0").ToString(), "")
					MdlUIF.SalvaVoceUIF(UIFStream, "HashEnable", IIf(.HashEnable = True, "1", "0").ToString(), "")
					MdlUIF.SalvaVoceUIF(UIFStream, "UploadConfirmation", IIf(.UploadConfirmation = True, "1", "0").ToString(), "")
					MdlUIF.SalvaVoceUIF(UIFStream, "TxtUserName", .NomeUtente, "")
					' Only the password entry carries a key argument, and Load reads it back with
					' the same one.
					MdlUIF.SalvaVoceUIF(UIFStream, "TxtPassword", .Password, "UIF_PASSWORD_KEY_PLACEHOLDER")
					MdlUIF.SalvaVoceUIF(UIFStream, "TxtURL", .PathServer, "")
					MdlUIF.SalvaVoceUIF(UIFStream, "TxtPathLocale", .PathLocale, "")
					MdlUIF.SalvaVoceUIF(UIFStream, "TxtPathRemoto", .PathRemoto, "")
					' The tree gets its own section and ends with a .. section, which is where
					' CaricaDirectoryRemota stops reading.
					MdlUIF.SalvaSezioneUIF(UIFStream, "Directory Remota")
					SalvaDirectoryRemota(UIFStream, .RootRemota)
				End With
				
			Next
		End If
		
		' Written after all profiles, so when Load meets it the list is already full and the index
		' can be range-checked.
		MdlUIF.SalvaVoceUIF(UIFStream, "CurrProfiloId", CStr(CurrProfiloId), "")
		
		UIFStream.Close()
		Exit Sub
ErrHandler:
		MessageBox.Show(Err.Description, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
		If Not UIFStream Is Nothing Then UIFStream.Close()
		e.Cancel = True
		Exit Sub
	End Sub

	''' <summary>
	''' Writes the tree depth-first: each file as FileName, Date, Hash and Size, then each
	''' subdirectory as a Directory entry followed by its contents. Every level closes with a ..
	''' section; a Nothing tree writes only that section.
	''' </summary>
	Private Sub SalvaDirectoryRemota(ByVal SaveFile As System.IO.FileStream, ByRef DirRemota As ClsDirectory)
		Dim i As Integer
		Dim SubDirRemota As ClsDirectory
		Dim Fil As ClsDirectory.RecFile
		If Not DirRemota Is Nothing Then
			For i = 1 To DirRemota.ClListaFiles.Count
				Fil = DirRemota.ClListaFiles(i)
				MdlUIF.SalvaVoceUIF(SaveFile, "FileName", Fil.Nome, "")
				MdlUIF.SalvaVoceUIF(SaveFile, "Date", Fil.Data.ToString(), "")
				' Adds a leading Chr(0) marker, which CaricaDirectoryRemota strips when present.
				MdlUIF.SalvaVoceUIF(SaveFile, "Hash", Chr(0) & UtilString.ByteArray2String(Fil.Hash, -1), "")
				MdlUIF.SalvaVoceUIF(SaveFile, "Size", Fil.Dimensione.ToString(), "")
			Next
			For Each SubDirRemota In DirRemota.ClDirs
				MdlUIF.SalvaVoceUIF(SaveFile, "Directory", SubDirRemota.Name, "")
				SalvaDirectoryRemota(SaveFile, SubDirRemota)
			Next
		End If
		MdlUIF.SalvaSezioneUIF(SaveFile, "..")
	End Sub

	''' <summary>
	''' Reads entries until GetUIF returns an empty key, building VtrProfili and LstProfili in step.
	''' A missing file leaves no profiles.
	''' </summary>
	Private Sub FrmUpLoad_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
	
		Me.Text = "UpLoad-Me " & MdlUtilGUI.AppVersion()
		
		Dim s As String
		s = ""
		Dim UIFStream As System.IO.FileStream
		Dim Cmd As String
		Cmd = ""
		UIFStream = MdlUIF.OpenUIF(MdlFile.AppPath() & "UpLoad.UIF.ini", False, False)
		If UIFStream Is Nothing Then Exit Sub
		Do
			MdlUIF.GetUIF(UIFStream, s, Cmd, "")
			If s = "[Profilo]" Then
				' Grows the array by one and points CurrProfiloId at the new slot, which the
				' following entries fill. For the first profile UBound goes from 0 to 1 and it
				' lands at 0.
				ReDim Preserve VtrProfili(VtrProfili.GetUpperBound(0) + 1)
				CurrProfiloId = VtrProfili.GetUpperBound(0) - 1
			
			ElseIf s = "NomeProfilo" Then
				VtrProfili(CurrProfiloId).NomeProfilo = Cmd
				' Adding the name here keeps list indices equal to array indices.
				LstProfili.Items.Add(Cmd)
			ElseIf s = "TimeOut" Then
				VtrProfili(CurrProfiloId).TimeOut = CInt(Cmd)
			ElseIf s = "ForzaLettura" Then
				VtrProfili(CurrProfiloId).ForzaLettura = CBool(Cmd)
			ElseIf s = "HashEnable" Then
				VtrProfili(CurrProfiloId).HashEnable = CBool(Cmd)
			ElseIf s = "UploadConfirmation" Then
				VtrProfili(CurrProfiloId).UploadConfirmation = CBool(Cmd)
			ElseIf s = "TxtUserName" Then
				VtrProfili(CurrProfiloId).NomeUtente = Cmd
				' The password entry must come right after the user name. Otherwise a warning is
				' shown and the password stays unset.
				MdlUIF.GetUIF(UIFStream, s, Cmd, "UIF_PASSWORD_KEY_PLACEHOLDER")
				If s = "TxtPassword" Then
					VtrProfili(CurrProfiloId).Password = Cmd
				Else
					MessageBox.Show("Errore nel caricamento dei profili personali.", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
				End If
			ElseIf s = "TxtURL" Then
				VtrProfili(CurrProfiloId).PathServer = Cmd
			ElseIf s = "TxtPathLocale" Then
				VtrProfili(CurrProfiloId).PathLocale = Cmd
			ElseIf s = "TxtPathRemoto" Then
				VtrProfili(CurrProfiloId).PathRemoto = Cmd
			ElseIf s = "CurrProfiloId" Then
				' An index outside the list selects nothing. Clearing ProfiloChanged first lets
				' the selection load the profile without a save prompt.
				CurrProfiloId = UtilString.String2Num(Cmd)
				If CurrProfiloId < LstProfili.Items.Count And CurrProfiloId >= 0 Then
					ProfiloChanged = False
					LstProfili.SetSelected(CurrProfiloId, True)
				End If
			ElseIf s = "[Directory Remota]" Then
				' Creates the tree here, so a profile saved without one loads back with an empty
				' tree, not Nothing.
				VtrProfili(CurrProfiloId).RootRemota = New ClsDirectory
				CaricaDirectoryRemota(UIFStream, VtrProfili(CurrProfiloId).RootRemota)
			End If
		Loop While (s <> "")
		UIFStream.Close()
	End Sub

	''' <summary>
	''' Reads entries into DirRemota until a [..] section or the end of the file, recursing on each
	''' Directory entry. A file record is added only when its Size entry is read, so Size must come
	''' last, as SalvaDirectoryRemota writes it.
	''' </summary>
	Private Sub CaricaDirectoryRemota(ByVal ReadFile As System.IO.FileStream, ByRef DirRemota As ClsDirectory)
		Dim s As String
		s = ""
		Dim Cmd As String
		Cmd = ""
		Dim Fil As ClsDirectory.RecFile
		Fil = New ClsDirectory.RecFile()
		Dim SubDirRemota As ClsDirectory
		Do
			MdlUIF.GetUIF(ReadFile, s, Cmd, "")
			If s = "FileName" Then
				Fil = New ClsDirectory.RecFile()
				Fil.Nome = Cmd
			ElseIf s = "Date" Then
				Try
					' A date that cannot be parsed is ignored, and the record keeps its default
					' date.
					Fil.Data = CDate(Cmd)
				Catch
				End Try
			ElseIf s = "Hash" Then
				If Cmd.Length > 0 Then
					If Cmd.Substring(0, 1) = Chr(0) Then
						Fil.Hash = UtilString.String2ByteArray(Cmd.Substring(1))
					Else
						Fil.Hash = UtilString.String2ByteArray(Cmd)
					End If
				End If
				
			ElseIf s = "Size" Then
				Fil.Dimensione = UtilString.String2Num(Cmd)
				DirRemota.ClListaFiles.Add(Fil)
			ElseIf s = "Directory" Then
				SubDirRemota = New ClsDirectory()
				SubDirRemota.Name = Cmd
				' The recursive call consumes the subdirectory's entries up to its own [..], so
				' this loop resumes with the parent's next entry.
				CaricaDirectoryRemota(ReadFile, SubDirRemota)
				DirRemota.ClDirs.Add(SubDirRemota)
			End If
		Loop While Not ((s = "[..]") Or (s = ""))
	End Sub

	''' <summary>
	''' Switches back to the connection panel; CmdMostraLog does the reverse.
	''' </summary>
	Private Sub CmdChiudiLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdChiudiLog.Click
		FrConnetti.Show()
		FrLog.Hide()
	End Sub

	Private Sub CmdBrowseLocale_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdBrowseLocale.Click
		FolderBrowserDialog1.SelectedPath = TxtPathLocale.Text
		If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
			TxtPathLocale.Text = FolderBrowserDialog1.SelectedPath
		End If
	End Sub

	Private Sub CmdMostraLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdMostraLog.Click
		FrLog.Show()
		FrConnetti.Hide()
	End Sub
	
End Class
