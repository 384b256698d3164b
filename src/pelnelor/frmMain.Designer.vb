<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuServer As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOptions As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileSelectAB As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileImportPacket As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileSep1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileExit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuServerProcess As System.Windows.Forms.MenuItem
    Friend WithEvents mnuServerPause As System.Windows.Forms.MenuItem
    Friend WithEvents mnuServerResume As System.Windows.Forms.MenuItem
    Friend WithEvents mnuServerSep1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuServerABMaint As System.Windows.Forms.MenuItem
    Friend WithEvents mnuServerVerify As System.Windows.Forms.MenuItem
    Friend WithEvents mnuServerImportList As System.Windows.Forms.MenuItem
    Friend WithEvents mnuServerSep2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuServerConnect As System.Windows.Forms.MenuItem
    Friend WithEvents mnuServerTestFtp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuViewConnSites As System.Windows.Forms.MenuItem
    Friend WithEvents mnuViewSynchAB As System.Windows.Forms.MenuItem
    Friend WithEvents mnuViewSynchedFolders As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOptionsLogging As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOptionsTiming As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOptionsEmail As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOptionsSep1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOptionsSaveToDisk As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOptionsRefreshOnly As System.Windows.Forms.MenuItem
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblState As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblSiteInfo As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblAddressBook As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblMachine As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblDbVersion As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblLogFile As System.Windows.Forms.Label
    Friend WithEvents StatusBar1 As ProgressStatusBar
    Friend WithEvents pnlStatus As System.Windows.Forms.StatusBarPanel
    Friend WithEvents pnlProgress As ProgressPanel
    Friend WithEvents tmrAlive As System.Windows.Forms.Timer
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuServer = New System.Windows.Forms.MenuItem
        Me.mnuView = New System.Windows.Forms.MenuItem
        Me.mnuOptions = New System.Windows.Forms.MenuItem
        Me.mnuFileSelectAB = New System.Windows.Forms.MenuItem
        Me.mnuFileImportPacket = New System.Windows.Forms.MenuItem
        Me.mnuFileSep1 = New System.Windows.Forms.MenuItem
        Me.mnuFileExit = New System.Windows.Forms.MenuItem
        Me.mnuServerProcess = New System.Windows.Forms.MenuItem
        Me.mnuServerPause = New System.Windows.Forms.MenuItem
        Me.mnuServerResume = New System.Windows.Forms.MenuItem
        Me.mnuServerSep1 = New System.Windows.Forms.MenuItem
        Me.mnuServerABMaint = New System.Windows.Forms.MenuItem
        Me.mnuServerVerify = New System.Windows.Forms.MenuItem
        Me.mnuServerImportList = New System.Windows.Forms.MenuItem
        Me.mnuServerSep2 = New System.Windows.Forms.MenuItem
        Me.mnuServerConnect = New System.Windows.Forms.MenuItem
        Me.mnuServerTestFtp = New System.Windows.Forms.MenuItem
        Me.mnuViewConnSites = New System.Windows.Forms.MenuItem
        Me.mnuViewSynchAB = New System.Windows.Forms.MenuItem
        Me.mnuViewSynchedFolders = New System.Windows.Forms.MenuItem
        Me.mnuOptionsLogging = New System.Windows.Forms.MenuItem
        Me.mnuOptionsTiming = New System.Windows.Forms.MenuItem
        Me.mnuOptionsEmail = New System.Windows.Forms.MenuItem
        Me.mnuOptionsSep1 = New System.Windows.Forms.MenuItem
        Me.mnuOptionsSaveToDisk = New System.Windows.Forms.MenuItem
        Me.mnuOptionsRefreshOnly = New System.Windows.Forms.MenuItem
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblState = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblSiteInfo = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblAddressBook = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblMachine = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.lblDbVersion = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.lblLogFile = New System.Windows.Forms.Label
        Me.StatusBar1 = New ProgressStatusBar
        Me.pnlStatus = New System.Windows.Forms.StatusBarPanel
        Me.pnlProgress = New ProgressPanel
        Me.tmrAlive = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox1.SuspendLayout()
        CType(Me.pnlStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlProgress, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuServer, Me.mnuView, Me.mnuOptions})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFileSelectAB, Me.mnuFileImportPacket, Me.mnuFileSep1, Me.mnuFileExit})
        Me.mnuFile.Text = "&File"
        '
        'mnuFileSelectAB
        '
        Me.mnuFileSelectAB.Index = 0
        Me.mnuFileSelectAB.Text = "&Select Address Book..."
        '
        'mnuFileImportPacket
        '
        Me.mnuFileImportPacket.Index = 1
        Me.mnuFileImportPacket.Text = "&Import Data Packet..."
        '
        'mnuFileSep1
        '
        Me.mnuFileSep1.Index = 2
        Me.mnuFileSep1.Text = "-"
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Index = 3
        Me.mnuFileExit.Text = "E&xit"
        '
        'mnuServer
        '
        Me.mnuServer.Index = 1
        Me.mnuServer.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuServerProcess, Me.mnuServerPause, Me.mnuServerResume, Me.mnuServerSep1, Me.mnuServerABMaint, Me.mnuServerVerify, Me.mnuServerImportList, Me.mnuServerSep2, Me.mnuServerConnect, Me.mnuServerTestFtp})
        Me.mnuServer.Text = "&Server"
        '
        'mnuServerProcess
        '
        Me.mnuServerProcess.Index = 0
        Me.mnuServerProcess.Text = "&Process Data Packets..."
        '
        'mnuServerPause
        '
        Me.mnuServerPause.Index = 1
        Me.mnuServerPause.Text = "P&ause"
        '
        'mnuServerResume
        '
        Me.mnuServerResume.Index = 2
        Me.mnuServerResume.Text = "&Resume"
        '
        'mnuServerSep1
        '
        Me.mnuServerSep1.Index = 3
        Me.mnuServerSep1.Text = "-"
        '
        'mnuServerABMaint
        '
        Me.mnuServerABMaint.Index = 4
        Me.mnuServerABMaint.Text = "Address Book &Maintenance..."
        '
        'mnuServerVerify
        '
        Me.mnuServerVerify.Index = 5
        Me.mnuServerVerify.Text = "&Verify Address Book..."
        '
        'mnuServerImportList
        '
        Me.mnuServerImportList.Index = 6
        Me.mnuServerImportList.Text = "Import &List for Initial Distribution..."
        '
        'mnuServerSep2
        '
        Me.mnuServerSep2.Index = 7
        Me.mnuServerSep2.Text = "-"
        '
        'mnuServerConnect
        '
        Me.mnuServerConnect.Index = 8
        Me.mnuServerConnect.Text = "Server &Connection..."
        '
        'mnuServerTestFtp
        '
        Me.mnuServerTestFtp.Index = 9
        Me.mnuServerTestFtp.Text = "FTP &Test..."
        '
        'mnuView
        '
        Me.mnuView.Index = 2
        Me.mnuView.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuViewConnSites, Me.mnuViewSynchAB, Me.mnuViewSynchedFolders})
        Me.mnuView.Text = "&View"
        '
        'mnuViewConnSites
        '
        Me.mnuViewConnSites.Index = 0
        Me.mnuViewConnSites.Text = "&Connected Sites..."
        '
        'mnuViewSynchAB
        '
        Me.mnuViewSynchAB.Index = 1
        Me.mnuViewSynchAB.Text = "&Synchronized Address Book..."
        '
        'mnuViewSynchedFolders
        '
        Me.mnuViewSynchedFolders.Index = 2
        Me.mnuViewSynchedFolders.Text = "Synchronized Address Book Ser&vers..."
        '
        'mnuOptions
        '
        Me.mnuOptions.Index = 3
        Me.mnuOptions.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuOptionsLogging, Me.mnuOptionsTiming, Me.mnuOptionsEmail, Me.mnuOptionsSep1, Me.mnuOptionsSaveToDisk, Me.mnuOptionsRefreshOnly})
        Me.mnuOptions.Text = "&Options"
        '
        'mnuOptionsLogging
        '
        Me.mnuOptionsLogging.Index = 0
        Me.mnuOptionsLogging.Text = "&Logging..."
        '
        'mnuOptionsTiming
        '
        Me.mnuOptionsTiming.Index = 1
        Me.mnuOptionsTiming.Text = "Processing and &Transport Times..."
        '
        'mnuOptionsEmail
        '
        Me.mnuOptionsEmail.Index = 2
        Me.mnuOptionsEmail.Text = "&E-mail..."
        '
        'mnuOptionsSep1
        '
        Me.mnuOptionsSep1.Index = 3
        Me.mnuOptionsSep1.Text = "-"
        '
        'mnuOptionsSaveToDisk
        '
        Me.mnuOptionsSaveToDisk.Index = 4
        Me.mnuOptionsSaveToDisk.Text = "&Save Data Packets to Disk"
        '
        'mnuOptionsRefreshOnly
        '
        Me.mnuOptionsRefreshOnly.Index = 5
        Me.mnuOptionsRefreshOnly.Text = "Process &Refresh Packets Only"
        '
        'GroupBox1
        
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.lblState)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.lblSiteInfo)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.lblAddressBook)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.lblMachine)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.lblDbVersion)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.lblLogFile)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(420, 176)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Server"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(90, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "State:"
        '
        'lblState
        '
        Me.lblState.Location = New System.Drawing.Point(110, 24)
        Me.lblState.Name = "lblState"
        Me.lblState.Size = New System.Drawing.Size(300, 16)
        Me.lblState.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(90, 16)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Processing:"
        '
        'lblSiteInfo
        '
        Me.lblSiteInfo.Location = New System.Drawing.Point(110, 48)
        Me.lblSiteInfo.Name = "lblSiteInfo"
        Me.lblSiteInfo.Size = New System.Drawing.Size(300, 16)
        Me.lblSiteInfo.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(90, 16)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Address book:"
        '
        'lblAddressBook
        '
        Me.lblAddressBook.Location = New System.Drawing.Point(110, 72)
        Me.lblAddressBook.Name = "lblAddressBook"
        Me.lblAddressBook.Size = New System.Drawing.Size(300, 16)
        Me.lblAddressBook.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 96)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(90, 16)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Machine:"
        '
        'lblMachine
        '
        Me.lblMachine.Location = New System.Drawing.Point(110, 96)
        Me.lblMachine.Name = "lblMachine"
        Me.lblMachine.Size = New System.Drawing.Size(300, 16)
        Me.lblMachine.TabIndex = 8
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(16, 120)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(90, 16)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Database version:"
        '
        'lblDbVersion
        '
        Me.lblDbVersion.Location = New System.Drawing.Point(110, 120)
        Me.lblDbVersion.Name = "lblDbVersion"
        Me.lblDbVersion.Size = New System.Drawing.Size(300, 16)
        Me.lblDbVersion.TabIndex = 10
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(16, 144)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(90, 16)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "Log file:"
        '
        'lblLogFile
        '
        Me.lblLogFile.Location = New System.Drawing.Point(110, 144)
        Me.lblLogFile.Name = "lblLogFile"
        Me.lblLogFile.Size = New System.Drawing.Size(300, 16)
        Me.lblLogFile.TabIndex = 12
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 206)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.pnlStatus, Me.pnlProgress})
        Me.StatusBar1.Size = New System.Drawing.Size(444, 22)
        Me.StatusBar1.TabIndex = 13
        '
        'pnlStatus
        '
        Me.pnlStatus.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.pnlStatus.Name = "pnlStatus"
        Me.pnlStatus.Width = 304
        '
        'pnlProgress
        '
        Me.pnlProgress.Name = "pnlProgress"
        Me.pnlProgress.Width = 140
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(444, 228)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.StatusBar1)
        Me.KeyPreview = True
        Me.Menu = Me.MainMenu1
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Server Manager"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.pnlStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlProgress, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
