Imports System.IO

''' <summary>One test for each job of JOBS.md, run the way a user runs it, against vsftpd.</summary>
Public Class Jobs

    ''' <summary>
    ''' Inheriting the program's application class gives the test access to the protected
    ''' OnCreateMainForm and MainForm, so it can build the startup window the way start-up does,
    ''' without running a message loop.
    ''' </summary>
    Private Class Start
        Inherits UploadMe.My.MyApplication
        Friend Function MainWindow() As Form
            OnCreateMainForm()
            Return MainForm
        End Function
    End Class

    <Fact>
    Public Sub J1_StartOpensTheWindowAndReadsTheProfileBesideTheExe()
        ' The profile file is written beside the executable, in the same layout the program reads:
        ' a "Profilo" section, an empty "Directory Remota" section, and CurrProfiloId 0, which
        ' points at the first profile.
        Dim Ini As FileStream = MdlUIF.OpenUIF(IniFile, True, False)
        MdlUIF.SalvaSezioneUIF(Ini, "Profilo")
        MdlUIF.SalvaVoceUIF(Ini, "NomeProfilo", "sito")
        MdlUIF.SalvaVoceUIF(Ini, "TimeOut", "20")
        MdlUIF.SalvaVoceUIF(Ini, "TxtUserName", "mario")
        MdlUIF.SalvaVoceUIF(Ini, "TxtPassword", "")
        MdlUIF.SalvaVoceUIF(Ini, "TxtURL", "ftp.example")
        MdlUIF.SalvaVoceUIF(Ini, "TxtPathRemoto", "www")
        MdlUIF.SalvaSezioneUIF(Ini, "Directory Remota")
        MdlUIF.SalvaSezioneUIF(Ini, "..")
        MdlUIF.SalvaVoceUIF(Ini, "CurrProfiloId", "0")
        Ini.Close()
        ' Clearing the default instance makes the window built below a new FrmUpLoad, whose Load
        ' reads the file just written.
        UploadMe.My.MyProject.Forms.FrmUpLoad = Nothing

        Dim F As FrmUpLoad = DirectCast(New Start().MainWindow(), FrmUpLoad)
        F.Show()

        Assert.Equal("UpLoad-Me 1.0 (0)", F.Text)
        Assert.Equal({"sito"}, F.LstProfili.Items.Cast(Of String)())
        Assert.Equal(0, F.LstProfili.SelectedIndex)
        ' Each text box must hold the value stored under its own name in the profile.
        Assert.Equal({"20", "mario", "ftp.example", "www"}, {F.TxtTimeout.Text, F.TxtUserName.Text, F.TxtURL.Text, F.TxtPathRemoto.Text})

        ' An UpLoad.UIF.ini that another program holds open starts the window with no profiles.
        Dim Failures As New List(Of Exception)
        ' Every exception raised through Application.ThreadException while the locked window loads
        ' is recorded, so a failed Load shows up in the assertion below instead of passing
        ' unnoticed.
        Dim Record As Threading.ThreadExceptionEventHandler = Sub(Sender, E) Failures.Add(E.Exception)
        AddHandler Application.ThreadException, Record
        ' FileShare.None keeps the program from opening UpLoad.UIF.ini at all until the Using
        ' block ends.
        Using File.Open(IniFile, FileMode.Open, FileAccess.Read, FileShare.None)
            UploadMe.My.MyProject.Forms.FrmUpLoad = Nothing
            F = DirectCast(New Start().MainWindow(), FrmUpLoad)
            F.Show()
        End Using
        ' The handler is removed before asserting, so it cannot record exceptions from later
        ' tests.
        RemoveHandler Application.ThreadException, Record
        Assert.Empty(Failures)
        Assert.Empty(F.LstProfili.Items)
    End Sub

    ''' <summary>Local a.txt and sub/b.txt, remote old.txt, analysed with "Chiedi conferma" on.</summary>
    Private Function Analysed(ByVal Name As String) As FrmUpLoad
        Dim Local As String = Folders(Name)
        Put(Local, "a.txt", "nuovo")
        Put(Local, "sub/b.txt", "b")
        ' Remote() is the server's folder on this machine's disk, so old.txt appears on the server
        ' without any FTP command.
        File.WriteAllText(Remote(Name) & "/old.txt", "vecchio")
        Dim F As FrmUpLoad = NewForm()
        Connect(F, Local, Name, Confirm:=True)
        ' An empty timeout is left for the analysis to fill; J2 expects "15" afterwards.
        F.TxtTimeout.Text = ""
        ' With "Chiedi conferma" on, this click only lists the changes and waits for CmdUpload2.
        F.CmdUpload1.PerformClick()
        Return F
    End Function

    <Fact>
    Public Sub J2_AnalyseListsTheChangesAndSendsNothing()
        Dim F As FrmUpLoad = Analysed("j2")

        Dim Log As String = F.TxtLogLocale.Text
        ' The log echoes each command sent, prefixed with "-> ".
        Assert.Contains("-> LIST www/j2/", Log)
        Assert.Contains("Aggiungi:" & vbTab & "a.txt", Log)
        Assert.Contains("Directory:" & vbTab & "sub/", Log)
        Assert.Contains("Aggiungi:" & vbTab & "sub/b.txt", Log)
        Assert.Contains("Rimuovi:" & vbTab & "old.txt", Log)
        Assert.True(F.FrLog.Visible And F.CmdUpload2.Visible)
        Assert.Equal("15", F.TxtTimeout.Text)
        ' After analysis only old.txt is on the server, so nothing was sent or removed.
        Assert.Equal({"old.txt"}, Directory.GetFileSystemEntries(Remote("j2")).Select(AddressOf Path.GetFileName))
    End Sub

    <Fact>
    Public Sub J3_TransferSendsTheChangesAndWritesTheLog()
        Dim F As FrmUpLoad = Analysed("j3")

        F.CmdUpload2.PerformClick()

        Assert.Equal("nuovo", File.ReadAllText(Remote("j3") & "/a.txt"))
        Assert.Equal("b", File.ReadAllText(Remote("j3") & "/sub/b.txt"))
        Assert.False(File.Exists(Remote("j3") & "/old.txt"))
        Assert.Contains("Processo completato con successo!", F.TxtLogLocale.Text)
        Assert.False(F.CmdUpload2.Visible)
        ' Trasferimento.log sits beside the executable and records the commands of the transfer.
        Assert.Contains("-> STOR www/j3/sub/b.txt", File.ReadAllText(MdlFile.AppPath() & "Trasferimento.log"))
    End Sub

    <Fact>
    Public Sub J4_HashCheckSendsAFileOnceForItsHashThenWhenTheContentChanges()
        Dim Local As String = Folders("j4")
        Put(Local, "a.txt", "uno")
        ' The server copy has the same content, size and 2020 date as the local file, so only a
        ' hash can decide whether to send it.
        File.WriteAllText(Remote("j4") & "/a.txt", "uno")
        File.SetLastWriteTime(Remote("j4") & "/a.txt", New Date(2020, 1, 1))
        Dim F As FrmUpLoad = NewForm()
        Connect(F, Local, "j4")
        F.ChkHashEnable.Checked = True

        ' Another program reading a.txt does not keep its hash from being taken.
        Using File.Open(Local & "/a.txt", FileMode.Open, FileAccess.Read, FileShare.Read)
            ' The local file is open with FileShare.Read during this run, and the hash must still
            ' be taken.
            F.CmdUpload1.PerformClick()
        End Using
        Assert.Contains("a.txt (crea hash)", F.TxtLogLocale.Text)

        ' "uno" and "due" are both 3 characters and Put dates them 2020-01-01, so size and date
        ' stay equal and only the hash changes.
        Put(Local, "a.txt", "due")
        F.CmdChiudiLog.PerformClick()
        ' With forced reading off, the second run must find the change by comparing against the
        ' hash taken in the first run.
        F.ChkForzaLettura.Checked = False
        F.CmdUpload1.PerformClick()

        Assert.Contains("a.txt (diff hash)", F.TxtLogLocale.Text)
        Assert.Equal("due", File.ReadAllText(Remote("j4") & "/a.txt"))
    End Sub

    <Fact>
    Public Sub J5_ProfilesAreSavedSwitchedAndRemoved()
        Dim F As FrmUpLoad = NewForm()
        F.TxtURL.Text = "uno.example"
        Using New Dialogs(Dialogs.Type("uno"))
            ' The answer types "uno" into the name prompt, and that name becomes the profile's
            ' name.
            F.CmdSalvaConNome.PerformClick()
        End Using
        F.TxtURL.Text = "due.example"
        Using New Dialogs(Dialogs.Type("due"))
            F.CmdSalvaConNome.PerformClick()
        End Using
        Assert.Equal({"uno", "due"}, F.LstProfili.Items.Cast(Of String)())

        ' This is an unsaved edit to "due", the profile just saved and now current.
        F.TxtTimeout.Text = "30"
        Using D As New Dialogs(Dialogs.Press("Cancel"))
            ' Switching profiles asks, in a dialog captioned "Informazione", whether to save the
            ' edit; Cancel keeps both the selection and the edit.
            F.LstProfili.SelectedIndex = 0
            Assert.Equal({"Informazione"}, D.Seen)
        End Using
        Assert.Equal({"1", "30"}, {F.LstProfili.SelectedIndex.ToString(), F.TxtTimeout.Text})
        ' "Yes" stores the timeout of 30 in "due" before loading "uno", whose timeout is the
        ' default of 15.
        Using New Dialogs(Dialogs.Press("Yes"))
            F.LstProfili.SelectedIndex = 0
        End Using
        Assert.Equal({"uno.example", "15"}, {F.TxtURL.Text, F.TxtTimeout.Text})
        F.LstProfili.SelectedIndex = 1
        Assert.Equal({"due.example", "30"}, {F.TxtURL.Text, F.TxtTimeout.Text})

        Using New Dialogs(Dialogs.Press("Yes"))
            ' Removing the current profile "due" leaves only "uno" and clears the fields.
            F.CmdRimuovi.PerformClick()
        End Using
        Assert.Equal({"uno"}, F.LstProfili.Items.Cast(Of String)())
        Assert.Equal("", F.TxtURL.Text)

        ' With no current profile left, edits are not offered for saving.
        F.TxtURL.Text = "tre.example"
        Using D As New Dialogs(Dialogs.Press("Yes"))
            F.LstProfili.SelectedIndex = 0
            Assert.Empty(D.Seen)
        End Using
        Assert.Equal("uno.example", F.TxtURL.Text)
    End Sub

    <Fact>
    Public Sub J6_ClosingOffersPendingEditsAndKeepsEveryProfile()
        Dim F As FrmUpLoad = NewForm()
        Connect(F, "/tmp", "j6")
        ' This saves the connection filled in by Connect as profile "sito".
        Using New Dialogs(Dialogs.Type("sito"))
            F.CmdSalvaConNome.PerformClick()
        End Using
        F.TxtTimeout.Text = "20"

        Using D As New Dialogs(Dialogs.Press("Yes"))
            ' Closing with the timeout edit pending asks once; "Yes" saves it to "sito".
            F.Close()
            Assert.Equal({"Informazione"}, D.Seen)
        End Using
        Assert.True(F.IsDisposed)
        ' The password must not be written in plain form.
        Assert.DoesNotContain("TxtPassword = " & Password, File.ReadAllText(IniFile))

        F = NewForm(KeepIni:=True)
        Assert.Equal({"sito"}, F.LstProfili.Items.Cast(Of String)())
        ' After reopening, the saved password comes back intact, and the timeout is the 20 saved
        ' on close.
        Assert.Equal({"20", Server, User, Password, "www/j6"}, {F.TxtTimeout.Text, F.TxtURL.Text, F.TxtUserName.Text, F.TxtPassword.Text, F.TxtPathRemoto.Text})
    End Sub

    <Fact>
    Public Sub J7_BrowseFillsTheLocalFolder()
        Dim F As FrmUpLoad = NewForm()

        ' The answer picks "Personal" among the children of the folder tree's first root node and
        ' confirms with OK.
        Using New Dialogs(Sub(Dialog)
                              Dim Tree As TreeView = Dialog.Controls.OfType(Of TreeView)().First()
                              Tree.SelectedNode = Tree.Nodes(0).Nodes.Cast(Of TreeNode)().First(Function(N) N.Text = "Personal")
                              Dialogs.Button(Dialog, "OK").PerformClick()
                          End Sub)
            F.CmdBrowseLocale.PerformClick()
        End Using

        Assert.Equal(Environment.GetFolderPath(Environment.SpecialFolder.Personal), F.TxtPathLocale.Text)
    End Sub

    <Fact>
    Public Sub J8_LogPanelSwitchesWithTheConnectionPanel()
        Dim F As FrmUpLoad = NewForm()
        F.CmdMostraLog.PerformClick()
        ' The log panel and the connection panel are never shown together.
        Assert.Equal({True, False}, {F.FrLog.Visible, F.FrConnetti.Visible})
        F.CmdChiudiLog.PerformClick()
        Assert.Equal({False, True}, {F.FrLog.Visible, F.FrConnetti.Visible})
    End Sub
End Class
