Imports System.IO

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: the FTP server of README (vsftpd on 127.0.0.1:21, user upload, its folder www),
''' folders made fresh for each test, and the program's own default FrmUpLoad, the one its modules log to.
''' </summary>
Friend Module Site
    Friend Const Server As String = "127.0.0.1"
    Friend Const User As String = "upload"
    Friend Const Password As String = "upload"
    Friend Const FtpHome As String = "/home/upload/"
    Friend ReadOnly IniFile As String = MdlFile.AppPath() & "UpLoad.UIF.ini"

    ''' <summary>A local folder and a remote folder (www/name) of the test's own, both new and empty.</summary>
    Friend Function Folders(ByVal Name As String) As String
        Dim Local As String = Path.Combine(Path.GetTempPath(), "uploadme-tests", Name)
        If Directory.Exists(Local) Then Directory.Delete(Local, True)
        Directory.CreateDirectory(Local)
        If Directory.Exists(Remote(Name)) Then Directory.Delete(Remote(Name), True)
        MdlErrore.ClearAllError()
        FtpMdl.FtpLogin(Server, User, Password, 5000)
        FtpMdl.FtpEseguiComando("MKD www/" & Name, Nothing, 5000)
        FtpMdl.FtpLogout(5000)
        Return Local
    End Function

    Friend Function Remote(ByVal Name As String) As String
        Return FtpHome & "www/" & Name
    End Function

    ''' <summary>Writes a file dated in 2020, older than anything the server lists.</summary>
    Friend Sub Put(ByVal Local As String, ByVal Name As String, ByVal Text As String)
        Dim Full As String = Path.Combine(Local, Name)
        Directory.CreateDirectory(Path.GetDirectoryName(Full))
        File.WriteAllText(Full, Text)
        File.SetLastWriteTime(Full, New Date(2020, 1, 1))
    End Sub

    ''' <summary>A fresh default FrmUpLoad, shown, so that its Load reads UpLoad.UIF.ini as at start.</summary>
    Friend Function NewForm(Optional ByVal KeepIni As Boolean = False) As FrmUpLoad
        If Not KeepIni AndAlso File.Exists(IniFile) Then File.Delete(IniFile)
        UploadMe.My.MyProject.Forms.FrmUpLoad = Nothing
        Dim F As FrmUpLoad = UploadMe.My.MyProject.Forms.FrmUpLoad
        F.Show()
        Return F
    End Function

    ''' <summary>Fills the connection fields as a user types them.</summary>
    Friend Sub Connect(ByVal F As FrmUpLoad, ByVal Local As String, ByVal Name As String, Optional ByVal Confirm As Boolean = False)
        F.TxtURL.Text = Server
        F.TxtUserName.Text = User
        F.TxtPassword.Text = Password
        F.TxtPathLocale.Text = Local
        F.TxtPathRemoto.Text = "www/" & Name
        F.ChkForzaLettura.Checked = True
        F.ChkUploadConfirmation.Checked = Confirm
    End Sub
End Module

''' <summary>
''' Answers, in order, the modal dialogs a job shows, from a timer on the test's thread: a button by its
''' text, or text typed into an input box before OK. A dialog past the answers given is cancelled, so no
''' test waits on one; Seen lists the caption of every dialog.
''' </summary>
Friend Class Dialogs
    Implements IDisposable
    Private ReadOnly Answers As New Queue(Of Action(Of Form))
    Private ReadOnly Answered As New List(Of Form)
    Private ReadOnly Clock As New Timer With {.Interval = 50}
    Friend ReadOnly Seen As New List(Of String)

    Friend Sub New(ByVal ParamArray Given() As Action(Of Form))
        For Each A In Given
            Answers.Enqueue(A)
        Next
        AddHandler Clock.Tick, AddressOf Answer
        Clock.Start()
    End Sub

    Friend Shared Function Press(ByVal Text As String) As Action(Of Form)
        Return Sub(Dialog) Button(Dialog, Text).PerformClick()
    End Function

    Friend Shared Function Type(ByVal Text As String) As Action(Of Form)
        Return Sub(Dialog)
                   Dialog.Controls.OfType(Of TextBox)().First().Text = Text
                   Button(Dialog, "OK").PerformClick()
               End Sub
    End Function

    Friend Shared Function Button(ByVal Dialog As Control, ByVal Text As String) As Button
        For Each C As Control In Dialog.Controls
            If TypeOf C Is Button AndAlso C.Text = Text Then Return DirectCast(C, Button)
        Next
        Return Nothing
    End Function

    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs)
        For Each Dialog As Form In Application.OpenForms
            If Dialog.Modal AndAlso Not Answered.Contains(Dialog) Then
                Answered.Add(Dialog)
                Seen.Add(Dialog.Text)
                If Answers.Count > 0 Then Answers.Dequeue()(Dialog) Else Dialog.DialogResult = DialogResult.Cancel
                Exit For
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Clock.Dispose()
    End Sub
End Class
