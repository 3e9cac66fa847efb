<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmUpLoad
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing Then
				If Not components Is Nothing Then
					components.Dispose()
				End If
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmUpLoad))
		Me.FrConnetti = New System.Windows.Forms.GroupBox
		Me.ChkUploadConfirmation = New System.Windows.Forms.CheckBox
		Me.ChkHashEnable = New System.Windows.Forms.CheckBox
		Me.CmdMostraLog = New System.Windows.Forms.Button
		Me.TxtPathRemoto = New System.Windows.Forms.TextBox
		Me.Label7 = New System.Windows.Forms.Label
		Me.CmdUpload1 = New System.Windows.Forms.Button
		Me.ChkForzaLettura = New System.Windows.Forms.CheckBox
		Me.CmdBrowseLocale = New System.Windows.Forms.Button
		Me.TxtPathLocale = New System.Windows.Forms.TextBox
		Me.FrProfiliSalvati = New System.Windows.Forms.GroupBox
		Me.TxtTimeout = New System.Windows.Forms.TextBox
		Me.CmdSalvaConNome = New System.Windows.Forms.Button
		Me.CmdRimuovi = New System.Windows.Forms.Button
		Me.LstProfili = New System.Windows.Forms.ListBox
		Me.Label6 = New System.Windows.Forms.Label
		Me.TxtPassword = New System.Windows.Forms.TextBox
		Me.TxtUserName = New System.Windows.Forms.TextBox
		Me.TxtURL = New System.Windows.Forms.TextBox
		Me.Image3 = New System.Windows.Forms.PictureBox
		Me.Image2 = New System.Windows.Forms.PictureBox
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.FrLog = New System.Windows.Forms.GroupBox
		Me.CmdUpload2 = New System.Windows.Forms.Button
		Me.CmdChiudiLog = New System.Windows.Forms.Button
		Me.TxtLogLocale = New System.Windows.Forms.TextBox
		Me.FrEsplora = New System.Windows.Forms.GroupBox
		Me.CmdChiudiEsplora = New System.Windows.Forms.Button
		Me.LstEsplora = New System.Windows.Forms.ListBox
		Me.ImgList_5 = New System.Windows.Forms.PictureBox
		Me.ImgExit = New System.Windows.Forms.PictureBox
		Me.Label5 = New System.Windows.Forms.Label
		Me.ImgStatus = New System.Windows.Forms.PictureBox
		Me.ImgList_4 = New System.Windows.Forms.PictureBox
		Me.ImgList_3 = New System.Windows.Forms.PictureBox
		Me.ImgList_2 = New System.Windows.Forms.PictureBox
		Me.ImgList_1 = New System.Windows.Forms.PictureBox
		Me.ImgList_0 = New System.Windows.Forms.PictureBox
		Me.ImgJaldetix = New System.Windows.Forms.PictureBox
		Me.Shape1 = New System.Windows.Forms.Label
		Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
		Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
		Me.FrConnetti.SuspendLayout()
		Me.FrProfiliSalvati.SuspendLayout()
		CType(Me.Image3, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Image2, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.FrLog.SuspendLayout()
		Me.FrEsplora.SuspendLayout()
		CType(Me.ImgList_5, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.ImgExit, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.ImgStatus, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.ImgList_4, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.ImgList_3, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.ImgList_2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.ImgList_1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.ImgList_0, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.ImgJaldetix, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'FrConnetti
		'
		Me.FrConnetti.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.FrConnetti.BackColor = System.Drawing.SystemColors.Control
		Me.FrConnetti.Controls.Add(Me.ChkUploadConfirmation)
		Me.FrConnetti.Controls.Add(Me.ChkHashEnable)
		Me.FrConnetti.Controls.Add(Me.CmdMostraLog)
		Me.FrConnetti.Controls.Add(Me.TxtPathRemoto)
		Me.FrConnetti.Controls.Add(Me.Label7)
		Me.FrConnetti.Controls.Add(Me.CmdUpload1)
		Me.FrConnetti.Controls.Add(Me.ChkForzaLettura)
		Me.FrConnetti.Controls.Add(Me.CmdBrowseLocale)
		Me.FrConnetti.Controls.Add(Me.TxtPathLocale)
		Me.FrConnetti.Controls.Add(Me.FrProfiliSalvati)
		Me.FrConnetti.Controls.Add(Me.TxtPassword)
		Me.FrConnetti.Controls.Add(Me.TxtUserName)
		Me.FrConnetti.Controls.Add(Me.TxtURL)
		Me.FrConnetti.Controls.Add(Me.Image3)
		Me.FrConnetti.Controls.Add(Me.Image2)
		Me.FrConnetti.Controls.Add(Me.Label4)
		Me.FrConnetti.Controls.Add(Me.Label3)
		Me.FrConnetti.Controls.Add(Me.Label2)
		Me.FrConnetti.Controls.Add(Me.Label1)
		Me.FrConnetti.ForeColor = System.Drawing.SystemColors.ControlText
		Me.FrConnetti.Location = New System.Drawing.Point(12, 69)
		Me.FrConnetti.Name = "FrConnetti"
		Me.FrConnetti.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FrConnetti.Size = New System.Drawing.Size(747, 422)
		Me.FrConnetti.TabIndex = 34
		Me.FrConnetti.TabStop = False
		Me.FrConnetti.Text = "Connessione..."
		'
		'ChkUploadConfirmation
		'
		Me.ChkUploadConfirmation.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
		Me.ChkUploadConfirmation.BackColor = System.Drawing.SystemColors.Control
		Me.ChkUploadConfirmation.Checked = True
		Me.ChkUploadConfirmation.CheckState = System.Windows.Forms.CheckState.Checked
		Me.ChkUploadConfirmation.Cursor = System.Windows.Forms.Cursors.Default
		Me.ChkUploadConfirmation.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ChkUploadConfirmation.Location = New System.Drawing.Point(582, 242)
		Me.ChkUploadConfirmation.Name = "ChkUploadConfirmation"
		Me.ChkUploadConfirmation.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ChkUploadConfirmation.Size = New System.Drawing.Size(157, 33)
		Me.ChkUploadConfirmation.TabIndex = 26
		Me.ChkUploadConfirmation.Text = "Chiedi conferma prima di trasferire"
		Me.ChkUploadConfirmation.UseVisualStyleBackColor = False
		'
		'ChkHashEnable
		'
		Me.ChkHashEnable.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
		Me.ChkHashEnable.BackColor = System.Drawing.SystemColors.Control
		Me.ChkHashEnable.Cursor = System.Windows.Forms.Cursors.Default
		Me.ChkHashEnable.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ChkHashEnable.Location = New System.Drawing.Point(582, 203)
		Me.ChkHashEnable.Name = "ChkHashEnable"
		Me.ChkHashEnable.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ChkHashEnable.Size = New System.Drawing.Size(157, 33)
		Me.ChkHashEnable.TabIndex = 25
		Me.ChkHashEnable.Text = "Abilita verifica Hash"
		Me.ChkHashEnable.UseVisualStyleBackColor = False
		'
		'CmdMostraLog
		'
		Me.CmdMostraLog.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
		Me.CmdMostraLog.BackColor = System.Drawing.SystemColors.Control
		Me.CmdMostraLog.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdMostraLog.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdMostraLog.Location = New System.Drawing.Point(582, 391)
		Me.CmdMostraLog.Name = "CmdMostraLog"
		Me.CmdMostraLog.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdMostraLog.Size = New System.Drawing.Size(70, 25)
		Me.CmdMostraLog.TabIndex = 24
		Me.CmdMostraLog.Text = "Mostra Log"
		Me.CmdMostraLog.UseVisualStyleBackColor = False
		'
		'TxtPathRemoto
		'
		Me.TxtPathRemoto.AcceptsReturn = True
		Me.TxtPathRemoto.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.TxtPathRemoto.BackColor = System.Drawing.SystemColors.Window
		Me.TxtPathRemoto.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TxtPathRemoto.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TxtPathRemoto.Location = New System.Drawing.Point(108, 138)
		Me.TxtPathRemoto.MaxLength = 0
		Me.TxtPathRemoto.Name = "TxtPathRemoto"
		Me.TxtPathRemoto.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TxtPathRemoto.Size = New System.Drawing.Size(631, 20)
		Me.TxtPathRemoto.TabIndex = 22
		'
		'Label7
		'
		Me.Label7.BackColor = System.Drawing.SystemColors.Control
		Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label7.Location = New System.Drawing.Point(8, 142)
		Me.Label7.Name = "Label7"
		Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label7.Size = New System.Drawing.Size(97, 13)
		Me.Label7.TabIndex = 23
		Me.Label7.Text = "Directory remota:"
		Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'CmdUpload1
		'
		Me.CmdUpload1.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
		Me.CmdUpload1.Location = New System.Drawing.Point(658, 391)
		Me.CmdUpload1.Name = "CmdUpload1"
		Me.CmdUpload1.Size = New System.Drawing.Size(81, 25)
		Me.CmdUpload1.TabIndex = 0
		Me.CmdUpload1.Text = "Upload..."
		'
		'ChkForzaLettura
		'
		Me.ChkForzaLettura.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
		Me.ChkForzaLettura.BackColor = System.Drawing.SystemColors.Control
		Me.ChkForzaLettura.Cursor = System.Windows.Forms.Cursors.Default
		Me.ChkForzaLettura.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ChkForzaLettura.Location = New System.Drawing.Point(582, 164)
		Me.ChkForzaLettura.Name = "ChkForzaLettura"
		Me.ChkForzaLettura.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ChkForzaLettura.Size = New System.Drawing.Size(157, 33)
		Me.ChkForzaLettura.TabIndex = 16
		Me.ChkForzaLettura.Text = "Forza la lettura della directory remota"
		Me.ChkForzaLettura.UseVisualStyleBackColor = False
		'
		'CmdBrowseLocale
		'
		Me.CmdBrowseLocale.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
		Me.CmdBrowseLocale.BackColor = System.Drawing.SystemColors.Control
		Me.CmdBrowseLocale.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdBrowseLocale.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdBrowseLocale.Image = CType(resources.GetObject("CmdBrowseLocale.Image"), System.Drawing.Image)
		Me.CmdBrowseLocale.Location = New System.Drawing.Point(706, 112)
		Me.CmdBrowseLocale.Name = "CmdBrowseLocale"
		Me.CmdBrowseLocale.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdBrowseLocale.Size = New System.Drawing.Size(33, 21)
		Me.CmdBrowseLocale.TabIndex = 12
		Me.CmdBrowseLocale.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.CmdBrowseLocale.UseVisualStyleBackColor = False
		'
		'TxtPathLocale
		'
		Me.TxtPathLocale.AcceptsReturn = True
		Me.TxtPathLocale.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.TxtPathLocale.BackColor = System.Drawing.SystemColors.Window
		Me.TxtPathLocale.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TxtPathLocale.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TxtPathLocale.Location = New System.Drawing.Point(108, 112)
		Me.TxtPathLocale.MaxLength = 0
		Me.TxtPathLocale.Name = "TxtPathLocale"
		Me.TxtPathLocale.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TxtPathLocale.Size = New System.Drawing.Size(591, 20)
		Me.TxtPathLocale.TabIndex = 7
		'
		'FrProfiliSalvati
		'
		Me.FrProfiliSalvati.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.FrProfiliSalvati.BackColor = System.Drawing.SystemColors.Control
		Me.FrProfiliSalvati.Controls.Add(Me.TxtTimeout)
		Me.FrProfiliSalvati.Controls.Add(Me.CmdSalvaConNome)
		Me.FrProfiliSalvati.Controls.Add(Me.CmdRimuovi)
		Me.FrProfiliSalvati.Controls.Add(Me.LstProfili)
		Me.FrProfiliSalvati.Controls.Add(Me.Label6)
		Me.FrProfiliSalvati.ForeColor = System.Drawing.SystemColors.ControlText
		Me.FrProfiliSalvati.Location = New System.Drawing.Point(6, 164)
		Me.FrProfiliSalvati.Name = "FrProfiliSalvati"
		Me.FrProfiliSalvati.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FrProfiliSalvati.Size = New System.Drawing.Size(570, 252)
		Me.FrProfiliSalvati.TabIndex = 9
		Me.FrProfiliSalvati.TabStop = False
		Me.FrProfiliSalvati.Text = "Profili salvati"
		'
		'TxtTimeout
		'
		Me.TxtTimeout.AcceptsReturn = True
		Me.TxtTimeout.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.TxtTimeout.BackColor = System.Drawing.SystemColors.Window
		Me.TxtTimeout.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TxtTimeout.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TxtTimeout.Location = New System.Drawing.Point(521, 223)
		Me.TxtTimeout.MaxLength = 0
		Me.TxtTimeout.Name = "TxtTimeout"
		Me.TxtTimeout.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TxtTimeout.Size = New System.Drawing.Size(37, 20)
		Me.TxtTimeout.TabIndex = 20
		Me.TxtTimeout.Text = "15"
		'
		'CmdSalvaConNome
		'
		Me.CmdSalvaConNome.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.CmdSalvaConNome.BackColor = System.Drawing.SystemColors.Control
		Me.CmdSalvaConNome.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdSalvaConNome.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdSalvaConNome.Location = New System.Drawing.Point(469, 16)
		Me.CmdSalvaConNome.Name = "CmdSalvaConNome"
		Me.CmdSalvaConNome.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdSalvaConNome.Size = New System.Drawing.Size(93, 29)
		Me.CmdSalvaConNome.TabIndex = 14
		Me.CmdSalvaConNome.Text = "Salva come..."
		Me.CmdSalvaConNome.UseVisualStyleBackColor = False
		'
		'CmdRimuovi
		'
		Me.CmdRimuovi.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.CmdRimuovi.BackColor = System.Drawing.SystemColors.Control
		Me.CmdRimuovi.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdRimuovi.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdRimuovi.Location = New System.Drawing.Point(469, 52)
		Me.CmdRimuovi.Name = "CmdRimuovi"
		Me.CmdRimuovi.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdRimuovi.Size = New System.Drawing.Size(93, 29)
		Me.CmdRimuovi.TabIndex = 15
		Me.CmdRimuovi.Text = "Rimuovi"
		Me.CmdRimuovi.UseVisualStyleBackColor = False
		'
		'LstProfili
		'
		Me.LstProfili.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.LstProfili.BackColor = System.Drawing.SystemColors.Window
		Me.LstProfili.Cursor = System.Windows.Forms.Cursors.Default
		Me.LstProfili.ForeColor = System.Drawing.SystemColors.WindowText
		Me.LstProfili.Location = New System.Drawing.Point(8, 16)
		Me.LstProfili.Name = "LstProfili"
		Me.LstProfili.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LstProfili.Size = New System.Drawing.Size(454, 225)
		Me.LstProfili.TabIndex = 10
		'
		'Label6
		'
		Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label6.Location = New System.Drawing.Point(469, 227)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(61, 13)
		Me.Label6.TabIndex = 21
		Me.Label6.Text = "Timeout:"
		'
		'TxtPassword
		'
		Me.TxtPassword.AcceptsReturn = True
		Me.TxtPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.TxtPassword.BackColor = System.Drawing.SystemColors.Window
		Me.TxtPassword.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TxtPassword.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TxtPassword.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.TxtPassword.Location = New System.Drawing.Point(108, 84)
		Me.TxtPassword.MaxLength = 0
		Me.TxtPassword.Name = "TxtPassword"
		Me.TxtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(183)
		Me.TxtPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TxtPassword.Size = New System.Drawing.Size(631, 20)
		Me.TxtPassword.TabIndex = 6
		'
		'TxtUserName
		'
		Me.TxtUserName.AcceptsReturn = True
		Me.TxtUserName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.TxtUserName.BackColor = System.Drawing.SystemColors.Window
		Me.TxtUserName.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TxtUserName.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TxtUserName.Location = New System.Drawing.Point(108, 52)
		Me.TxtUserName.MaxLength = 0
		Me.TxtUserName.Name = "TxtUserName"
		Me.TxtUserName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TxtUserName.Size = New System.Drawing.Size(631, 20)
		Me.TxtUserName.TabIndex = 4
		'
		'TxtURL
		'
		Me.TxtURL.AcceptsReturn = True
		Me.TxtURL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.TxtURL.BackColor = System.Drawing.SystemColors.Window
		Me.TxtURL.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TxtURL.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TxtURL.Location = New System.Drawing.Point(108, 20)
		Me.TxtURL.MaxLength = 0
		Me.TxtURL.Name = "TxtURL"
		Me.TxtURL.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TxtURL.Size = New System.Drawing.Size(631, 20)
		Me.TxtURL.TabIndex = 2
		'
		'Image3
		'
		Me.Image3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Image3.Image = CType(resources.GetObject("Image3.Image"), System.Drawing.Image)
		Me.Image3.Location = New System.Drawing.Point(4, 56)
		Me.Image3.Name = "Image3"
		Me.Image3.Size = New System.Drawing.Size(18, 17)
		Me.Image3.TabIndex = 20
		Me.Image3.TabStop = False
		'
		'Image2
		'
		Me.Image2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Image2.Image = CType(resources.GetObject("Image2.Image"), System.Drawing.Image)
		Me.Image2.Location = New System.Drawing.Point(4, 84)
		Me.Image2.Name = "Image2"
		Me.Image2.Size = New System.Drawing.Size(18, 18)
		Me.Image2.TabIndex = 21
		Me.Image2.TabStop = False
		'
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label4.Location = New System.Drawing.Point(8, 116)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(97, 13)
		Me.Label4.TabIndex = 11
		Me.Label4.Text = "Directory locale:"
		Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Location = New System.Drawing.Point(8, 88)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(97, 13)
		Me.Label3.TabIndex = 8
		Me.Label3.Text = "Password:"
		Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(8, 56)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(97, 13)
		Me.Label2.TabIndex = 5
		Me.Label2.Text = "Nome utente:"
		Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(8, 24)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(97, 13)
		Me.Label1.TabIndex = 3
		Me.Label1.Text = "Indirizzo del server:"
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'FrLog
		'
		Me.FrLog.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.FrLog.BackColor = System.Drawing.SystemColors.Control
		Me.FrLog.Controls.Add(Me.CmdUpload2)
		Me.FrLog.Controls.Add(Me.CmdChiudiLog)
		Me.FrLog.Controls.Add(Me.TxtLogLocale)
		Me.FrLog.ForeColor = System.Drawing.SystemColors.ControlText
		Me.FrLog.Location = New System.Drawing.Point(12, 69)
		Me.FrLog.Name = "FrLog"
		Me.FrLog.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FrLog.Size = New System.Drawing.Size(747, 422)
		Me.FrLog.TabIndex = 39
		Me.FrLog.TabStop = False
		Me.FrLog.Text = "Log: UpLoad guidato..."
		'
		'CmdUpload2
		'
		Me.CmdUpload2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.CmdUpload2.Location = New System.Drawing.Point(658, 391)
		Me.CmdUpload2.Name = "CmdUpload2"
		Me.CmdUpload2.Size = New System.Drawing.Size(81, 25)
		Me.CmdUpload2.TabIndex = 20
		Me.CmdUpload2.Text = "Upload-Me!"
		Me.CmdUpload2.Visible = False
		'
		'CmdChiudiLog
		'
		Me.CmdChiudiLog.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.CmdChiudiLog.BackColor = System.Drawing.SystemColors.Control
		Me.CmdChiudiLog.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdChiudiLog.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdChiudiLog.Location = New System.Drawing.Point(582, 391)
		Me.CmdChiudiLog.Name = "CmdChiudiLog"
		Me.CmdChiudiLog.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdChiudiLog.Size = New System.Drawing.Size(70, 25)
		Me.CmdChiudiLog.TabIndex = 19
		Me.CmdChiudiLog.Text = "Chiudi Log"
		Me.CmdChiudiLog.UseVisualStyleBackColor = False
		'
		'TxtLogLocale
		'
		Me.TxtLogLocale.AcceptsReturn = True
		Me.TxtLogLocale.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.TxtLogLocale.BackColor = System.Drawing.SystemColors.Window
		Me.TxtLogLocale.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TxtLogLocale.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.TxtLogLocale.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TxtLogLocale.Location = New System.Drawing.Point(8, 16)
		Me.TxtLogLocale.MaxLength = 0
		Me.TxtLogLocale.Multiline = True
		Me.TxtLogLocale.Name = "TxtLogLocale"
		Me.TxtLogLocale.ReadOnly = True
		Me.TxtLogLocale.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TxtLogLocale.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.TxtLogLocale.Size = New System.Drawing.Size(731, 366)
		Me.TxtLogLocale.TabIndex = 18
		'
		'FrEsplora
		'
		Me.FrEsplora.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.FrEsplora.BackColor = System.Drawing.SystemColors.Control
		Me.FrEsplora.Controls.Add(Me.CmdChiudiEsplora)
		Me.FrEsplora.Controls.Add(Me.LstEsplora)
		Me.FrEsplora.ForeColor = System.Drawing.SystemColors.ControlText
		Me.FrEsplora.Location = New System.Drawing.Point(12, 69)
		Me.FrEsplora.Name = "FrEsplora"
		Me.FrEsplora.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FrEsplora.Size = New System.Drawing.Size(747, 422)
		Me.FrEsplora.TabIndex = 40
		Me.FrEsplora.TabStop = False
		Me.FrEsplora.Text = "Esplora Directory..."
		'
		'CmdChiudiEsplora
		'
		Me.CmdChiudiEsplora.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.CmdChiudiEsplora.BackColor = System.Drawing.SystemColors.Control
		Me.CmdChiudiEsplora.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdChiudiEsplora.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdChiudiEsplora.Location = New System.Drawing.Point(658, 391)
		Me.CmdChiudiEsplora.Name = "CmdChiudiEsplora"
		Me.CmdChiudiEsplora.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdChiudiEsplora.Size = New System.Drawing.Size(81, 25)
		Me.CmdChiudiEsplora.TabIndex = 24
		Me.CmdChiudiEsplora.Text = "Chiudi Esplora"
		Me.CmdChiudiEsplora.UseVisualStyleBackColor = False
		'
		'LstEsplora
		'
		Me.LstEsplora.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.LstEsplora.BackColor = System.Drawing.SystemColors.Window
		Me.LstEsplora.Cursor = System.Windows.Forms.Cursors.Default
		Me.LstEsplora.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LstEsplora.ForeColor = System.Drawing.SystemColors.WindowText
		Me.LstEsplora.ItemHeight = 14
		Me.LstEsplora.Location = New System.Drawing.Point(4, 16)
		Me.LstEsplora.Name = "LstEsplora"
		Me.LstEsplora.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LstEsplora.Size = New System.Drawing.Size(739, 368)
		Me.LstEsplora.TabIndex = 23
		'
		'ImgList_5
		'
		Me.ImgList_5.Cursor = System.Windows.Forms.Cursors.Default
		Me.ImgList_5.Image = CType(resources.GetObject("ImgList_5.Image"), System.Drawing.Image)
		Me.ImgList_5.Location = New System.Drawing.Point(485, 7)
		Me.ImgList_5.Name = "ImgList_5"
		Me.ImgList_5.Size = New System.Drawing.Size(45, 42)
		Me.ImgList_5.TabIndex = 41
		Me.ImgList_5.TabStop = False
		Me.ImgList_5.Tag = "Aggiorna Locale"
		Me.ImgList_5.Visible = False
		'
		'ImgExit
		'
		Me.ImgExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.ImgExit.Cursor = System.Windows.Forms.Cursors.Default
		Me.ImgExit.Image = CType(resources.GetObject("ImgExit.Image"), System.Drawing.Image)
		Me.ImgExit.Location = New System.Drawing.Point(538, 7)
		Me.ImgExit.Name = "ImgExit"
		Me.ImgExit.Size = New System.Drawing.Size(50, 50)
		Me.ImgExit.TabIndex = 42
		Me.ImgExit.TabStop = False
		'
		'Label5
		'
		Me.Label5.AutoSize = True
		Me.Label5.BackColor = System.Drawing.Color.White
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.Font = New System.Drawing.Font("Verdana", 27.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label5.Location = New System.Drawing.Point(65, 9)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(324, 45)
		Me.Label5.TabIndex = 38
		Me.Label5.Text = "UpLoad Me .NET"
		'
		'ImgStatus
		'
		Me.ImgStatus.BackColor = System.Drawing.Color.White
		Me.ImgStatus.Cursor = System.Windows.Forms.Cursors.Default
		Me.ImgStatus.Image = CType(resources.GetObject("ImgStatus.Image"), System.Drawing.Image)
		Me.ImgStatus.Location = New System.Drawing.Point(9, 7)
		Me.ImgStatus.Name = "ImgStatus"
		Me.ImgStatus.Size = New System.Drawing.Size(48, 50)
		Me.ImgStatus.TabIndex = 43
		Me.ImgStatus.TabStop = False
		'
		'ImgList_4
		'
		Me.ImgList_4.Cursor = System.Windows.Forms.Cursors.Default
		Me.ImgList_4.Image = CType(resources.GetObject("ImgList_4.Image"), System.Drawing.Image)
		Me.ImgList_4.Location = New System.Drawing.Point(429, 7)
		Me.ImgList_4.Name = "ImgList_4"
		Me.ImgList_4.Size = New System.Drawing.Size(48, 49)
		Me.ImgList_4.TabIndex = 44
		Me.ImgList_4.TabStop = False
		Me.ImgList_4.Tag = "UpLoad OK"
		Me.ImgList_4.Visible = False
		'
		'ImgList_3
		'
		Me.ImgList_3.Cursor = System.Windows.Forms.Cursors.Default
		Me.ImgList_3.Image = CType(resources.GetObject("ImgList_3.Image"), System.Drawing.Image)
		Me.ImgList_3.Location = New System.Drawing.Point(377, 7)
		Me.ImgList_3.Name = "ImgList_3"
		Me.ImgList_3.Size = New System.Drawing.Size(45, 50)
		Me.ImgList_3.TabIndex = 45
		Me.ImgList_3.TabStop = False
		Me.ImgList_3.Tag = "UpLoad"
		Me.ImgList_3.Visible = False
		'
		'ImgList_2
		'
		Me.ImgList_2.Cursor = System.Windows.Forms.Cursors.Default
		Me.ImgList_2.Image = CType(resources.GetObject("ImgList_2.Image"), System.Drawing.Image)
		Me.ImgList_2.Location = New System.Drawing.Point(321, 7)
		Me.ImgList_2.Name = "ImgList_2"
		Me.ImgList_2.Size = New System.Drawing.Size(48, 50)
		Me.ImgList_2.TabIndex = 46
		Me.ImgList_2.TabStop = False
		Me.ImgList_2.Tag = "Connessione"
		Me.ImgList_2.Visible = False
		'
		'ImgList_1
		'
		Me.ImgList_1.Cursor = System.Windows.Forms.Cursors.Default
		Me.ImgList_1.Image = CType(resources.GetObject("ImgList_1.Image"), System.Drawing.Image)
		Me.ImgList_1.Location = New System.Drawing.Point(265, 7)
		Me.ImgList_1.Name = "ImgList_1"
		Me.ImgList_1.Size = New System.Drawing.Size(49, 49)
		Me.ImgList_1.TabIndex = 47
		Me.ImgList_1.TabStop = False
		Me.ImgList_1.Tag = "Aggiorna Lista Remota"
		Me.ImgList_1.Visible = False
		'
		'ImgList_0
		'
		Me.ImgList_0.Cursor = System.Windows.Forms.Cursors.Default
		Me.ImgList_0.Image = CType(resources.GetObject("ImgList_0.Image"), System.Drawing.Image)
		Me.ImgList_0.Location = New System.Drawing.Point(209, 7)
		Me.ImgList_0.Name = "ImgList_0"
		Me.ImgList_0.Size = New System.Drawing.Size(50, 50)
		Me.ImgList_0.TabIndex = 48
		Me.ImgList_0.TabStop = False
		Me.ImgList_0.Tag = "Connesso"
		Me.ImgList_0.Visible = False
		'
		'ImgJaldetix
		'
		Me.ImgJaldetix.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.ImgJaldetix.Cursor = System.Windows.Forms.Cursors.Default
		Me.ImgJaldetix.Image = CType(resources.GetObject("ImgJaldetix.Image"), System.Drawing.Image)
		Me.ImgJaldetix.Location = New System.Drawing.Point(594, 2)
		Me.ImgJaldetix.Name = "ImgJaldetix"
		Me.ImgJaldetix.Size = New System.Drawing.Size(178, 60)
		Me.ImgJaldetix.TabIndex = 49
		Me.ImgJaldetix.TabStop = False
		'
		'Shape1
		'
		Me.Shape1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Shape1.BackColor = System.Drawing.Color.White
		Me.Shape1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Shape1.Location = New System.Drawing.Point(1, 1)
		Me.Shape1.Name = "Shape1"
		Me.Shape1.Size = New System.Drawing.Size(778, 62)
		Me.Shape1.TabIndex = 50
		'
		'ImageList1
		'
		Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
		Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
		Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
		'
		'FrmUpLoad
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(771, 503)
		Me.Controls.Add(Me.ImgList_5)
		Me.Controls.Add(Me.ImgExit)
		Me.Controls.Add(Me.ImgStatus)
		Me.Controls.Add(Me.ImgList_4)
		Me.Controls.Add(Me.ImgList_3)
		Me.Controls.Add(Me.ImgList_2)
		Me.Controls.Add(Me.ImgList_1)
		Me.Controls.Add(Me.ImgList_0)
		Me.Controls.Add(Me.ImgJaldetix)
		Me.Controls.Add(Me.Label5)
		Me.Controls.Add(Me.Shape1)
		Me.Controls.Add(Me.FrConnetti)
		Me.Controls.Add(Me.FrLog)
		Me.Controls.Add(Me.FrEsplora)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Name = "FrmUpLoad"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "UpLoad-Me"
		Me.FrConnetti.ResumeLayout(False)
		Me.FrConnetti.PerformLayout()
		Me.FrProfiliSalvati.ResumeLayout(False)
		Me.FrProfiliSalvati.PerformLayout()
		CType(Me.Image3, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.Image2, System.ComponentModel.ISupportInitialize).EndInit()
		Me.FrLog.ResumeLayout(False)
		Me.FrLog.PerformLayout()
		Me.FrEsplora.ResumeLayout(False)
		CType(Me.ImgList_5, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.ImgExit, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.ImgStatus, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.ImgList_4, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.ImgList_3, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.ImgList_2, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.ImgList_1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.ImgList_0, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.ImgJaldetix, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Public WithEvents FrConnetti As System.Windows.Forms.GroupBox
	Public WithEvents CmdUpload1 As System.Windows.Forms.Button
	Public WithEvents ChkForzaLettura As System.Windows.Forms.CheckBox
	Public WithEvents CmdBrowseLocale As System.Windows.Forms.Button
	Public WithEvents TxtPathLocale As System.Windows.Forms.TextBox
	Public WithEvents FrProfiliSalvati As System.Windows.Forms.GroupBox
	Public WithEvents TxtTimeout As System.Windows.Forms.TextBox
	Public WithEvents CmdSalvaConNome As System.Windows.Forms.Button
	Public WithEvents CmdRimuovi As System.Windows.Forms.Button
	Public WithEvents LstProfili As System.Windows.Forms.ListBox
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents TxtPassword As System.Windows.Forms.TextBox
	Public WithEvents TxtUserName As System.Windows.Forms.TextBox
	Public WithEvents TxtURL As System.Windows.Forms.TextBox
	Public WithEvents Image3 As System.Windows.Forms.PictureBox
	Public WithEvents Image2 As System.Windows.Forms.PictureBox
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents FrLog As System.Windows.Forms.GroupBox
	Public WithEvents CmdChiudiLog As System.Windows.Forms.Button
	Public WithEvents TxtLogLocale As System.Windows.Forms.TextBox
	Public WithEvents FrEsplora As System.Windows.Forms.GroupBox
	Public WithEvents CmdChiudiEsplora As System.Windows.Forms.Button
	Public WithEvents LstEsplora As System.Windows.Forms.ListBox
	Public WithEvents ImgList_5 As System.Windows.Forms.PictureBox
	Public WithEvents ImgExit As System.Windows.Forms.PictureBox
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents ImgStatus As System.Windows.Forms.PictureBox
	Public WithEvents ImgList_4 As System.Windows.Forms.PictureBox
	Public WithEvents ImgList_3 As System.Windows.Forms.PictureBox
	Public WithEvents ImgList_2 As System.Windows.Forms.PictureBox
	Public WithEvents ImgList_1 As System.Windows.Forms.PictureBox
	Public WithEvents ImgList_0 As System.Windows.Forms.PictureBox
	Public WithEvents ImgJaldetix As System.Windows.Forms.PictureBox
	Public WithEvents Shape1 As System.Windows.Forms.Label
	Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
	Public WithEvents TxtPathRemoto As System.Windows.Forms.TextBox
	Public WithEvents Label7 As System.Windows.Forms.Label
	Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
	Public WithEvents CmdMostraLog As System.Windows.Forms.Button
	Public WithEvents CmdUpload2 As System.Windows.Forms.Button
	Public WithEvents ChkUploadConfirmation As System.Windows.Forms.CheckBox
	Public WithEvents ChkHashEnable As System.Windows.Forms.CheckBox
#End Region 
End Class
