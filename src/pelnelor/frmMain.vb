Option Strict Off
Option Explicit On
Imports MaxExchEventsLib

''' <summary>
''' The main window. TrayApp creates it once and runs it. It creates the server object (maxE)
''' and the events object, asks for a login before it first shows, and keeps the server's
''' state (iCurrentState, bServerReady) and status text current from the server's events.
''' Its settings are kept in configFileName.
''' </summary>
Public Class frmMain

    ' Events raised by the server; they may arrive on a server thread, so each handler moves
    ' itself onto the form's thread with Invoke.
    Private WithEvents maxEEvents As New MaxExchEventsLib.MaxExchEvents

    ' The address book the dialogs work on: the server's current one until another is selected.
    Private sAddressBook As String = ""
    ' Shown while a long operation runs (ShowCurrentState).
    Private frmProgress As Progress
    ' The server's question while it is open, and whether CloseMessageBox closed it.
    Private bBoxOpen As Boolean
    Private bBoxClosed As Boolean
    Private frmBox As Form
    ' The packet last announced by ProcessSiteInfo: the missing one when the server asks.
    Private lLastPacket As Integer

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.Text = sMainFormTitle
        Try
            maxE = New MaxExchSvrLib.MaxExchSvr
        Catch ex As Exception
            ' Without a server every wrapper returns 123321, which the forms report.
            LogException(ex.Message, "frmMain.New", False)
        End Try
    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim iState As Integer

        ' Read here, after the form has scaled itself, so the saved size is kept as it is.
        GetConfigSettings()
        ' The state is read before the login, which it needs (frmLogin does not log in while the
        ' server shuts down).
        iCurrentStateSource = EVENT_CURRENTSTATE_SOURCE_DIRECTCALLTOGETCURRENTSTATEFUNCTION
        If GetCurrentStateW(iState) = 0 Then
            ShowCurrentState(iState)
        End If
        If Not bLoginSuccessful Then
            Dim dlgLogin As New frmLogin
            If dlgLogin.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
                ' Ends the program once Load has returned: a form cannot close while it loads.
                Me.BeginInvoke(New MethodInvoker(AddressOf ExitApp))
                Exit Sub
            End If
            bLoginSuccessful = True
        End If
        ShowServerInfo()
    End Sub

    ''' <summary>
    ''' After the login: the server's details and options, the address book to work on, the
    ''' connection dialog when the server's settings are not valid, a question the server is
    ''' already waiting on, and the timer that checks the server still answers.
    ''' </summary>
    Private Sub ShowServerInfo()
        Dim sText As String = ""
        Dim bOn As Boolean
        Dim lInterval As Long
        Dim lButton, lIcon, lDefaultButton As Integer

        If GetMachineNameW(sText) = 0 Then lblMachine.Text = sText
        If GetDbVersionW(sText) = 0 Then lblDbVersion.Text = sText
        If GetLogFilePathW(sText) = 0 Then lblLogFile.Text = sText
        If GetDatabaseDescriptionW(sText) = 0 Then SetAddressBook(sText)
        If GetSaveToDiskW(bOn) = 0 Then mnuOptionsSaveToDisk.Checked = bOn
        If GetProcessRefreshOnlyW(bOn) = 0 Then mnuOptionsRefreshOnly.Checked = bOn
        If Not ValidServerSettingsW() Then ServerConnect(True)
        If iCurrentState = CURRENTSTATE_MESSAGEBOX Or iCurrentState = CURRENTSTATE_INITIALIZING_MESSAGEBOX Then
            If GetMessageBoxInfoW(sText, lButton, lIcon, lDefaultButton) = 0 Then
                Me.BeginInvoke(New IMaxExchEvents_OpenMessageBoxEventHandler(AddressOf ShowServerMessage), sText, lButton, lIcon, lDefaultButton)
            End If
        End If
        If GetAliveIntervalW(lInterval) = 0 And lInterval > 0 Then
            tmrAlive.Interval = CInt(lInterval * 1000)
            tmrAlive.Start()
        End If
    End Sub

    Private Sub SetAddressBook(ByVal sName As String)
        sAddressBook = sName
        lblAddressBook.Text = sName
    End Sub

    ''' <summary>
    ''' 0 is success; 123321 is reported as no server response and any other code as an error, as
    ''' the dialogs report them.
    ''' </summary>
    Private Function ResultOk(ByVal iRet As Integer, ByVal sWhere As String) As Boolean
        Select Case iRet
            Case 0
                Return True
            Case VARIABLE_INTEGER_INITIALVALUE
                MsgBox(sNoSvrResponse & " [" & sWhere & "]", , sMainFormTitle)
            Case Else
                MsgBox(sFunctionErrIn & " [" & sWhere & ": " & iRet & "]", , sMainFormTitle)
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Checks every alive interval that the server still answers; one that does not is shown
    ''' and no longer asked.
    ''' </summary>
    Private Sub tmrAlive_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrAlive.Tick
        Dim iState As Integer
        tmrAlive.Stop()
        If GetCurrentStateW(iState) = 0 Then
            ShowCurrentState(iState)
            tmrAlive.Start()
        Else
            bServerReady = False
            lblState.Text = sNoSvrResponse
        End If
    End Sub

    Private Sub frmMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F1 Then
            Help.ShowHelp(Me, sHelpFile, HelpNavigator.TopicId, CStr(HELP_MAXEX_MAIN_WINDOW))
        End If
    End Sub

    ''' <summary>
    ''' Closing the window only hides it to the tray; TrayApp.ExitApp sets bClosingFromTray
    ''' before it closes the window for good.
    ''' </summary>
    Private Sub frmMain_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If e.CloseReason = CloseReason.WindowsShutDown Then
            ExitAppBySystemShutDown()
        ElseIf Not bClosingFromTray Then
            e.Cancel = True
            Me.Hide()
        End If
    End Sub

    Private Sub mnuFileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click
        ExitApp()
    End Sub

    ' A disposed window takes no more server events.
    Private Sub frmMain_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        maxEEvents = Nothing
    End Sub

    Private Sub mnuFileSelectAB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSelectAB.Click
        Dim udtBooks() As MaxExchSvrLib.SynchronizedDatabaseData = Nothing
        If Not ResultOk(GetSynchedDatabasesW(udtBooks), "GetSynchedDatabasesW") Then Exit Sub
        Dim dlg As New DialogSelectAddressBook(udtBooks)
        If dlg.ShowDialog(Me) = DialogResult.OK And dlg.ComboBoxAddressBooks.Text <> "" Then
            SetAddressBook(dlg.ComboBoxAddressBooks.Text)
        End If
    End Sub

    Private Sub mnuFileImportPacket_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileImportPacket.Click
        Dim dlg As New OpenFileDialog
        If dlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
        iCurrentStateSource = EVENT_CURRENTSTATE_SOURCE_IMPORTINGPACKET
        ResultOk(ImportPacketW(sAddressBook, dlg.FileName), "ImportPacketW")
    End Sub

    ''' <summary>
    ''' Processes the data packets of every address book (an empty name) or of the one selected.
    ''' </summary>
    Private Sub mnuServerProcess_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuServerProcess.Click
        Dim udtBooks() As MaxExchSvrLib.SynchronizedDatabaseData = Nothing
        Dim sBook As String = ""
        If Not ResultOk(GetSynchedDatabasesW(udtBooks), "GetSynchedDatabasesW") Then Exit Sub
        Dim dlg As New DlgProcessAddressBook(udtBooks)
        If dlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
        If dlg.RadioButtonSelected.Checked Then sBook = dlg.ComboBoxSelectedAddrBook.Text
        iCurrentStateSource = EVENT_CURRENTSTATE_SOURCE_SYNCHRONIZING
        ResultOk(SyncW(sBook), "SyncW")
    End Sub

    Private Sub mnuServerPause_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuServerPause.Click
        iCurrentStateSource = EVENT_CURRENTSTATE_SOURCE_PAUSING
        ResultOk(PauseW(), "PauseW")
    End Sub

    Private Sub mnuServerResume_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuServerResume.Click
        iCurrentStateSource = EVENT_CURRENTSTATE_SOURCE_RESUMING
        ResultOk(ResumeW(), "ResumeW")
    End Sub

    Private Sub mnuServerABMaint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuServerABMaint.Click
        Dim dlg As New frmABMaint
        dlg.sAddressBook = sAddressBook
        dlg.ShowDialog(Me)
    End Sub

    Private Sub mnuServerVerify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuServerVerify.Click
        Dim sOutcome As String = ""
        If New frmVerificationType().ShowDialog(Me) <> DialogResult.OK Then Exit Sub
        If Not ResultOk(VerifyAddressBookW(sAddressBook, iVerificationOptions, sOutcome), "VerifyAddressBookW") Then Exit Sub
        Dim dlg As New frmABVerifOutcome
        dlg.sOutcome = sOutcome
        dlg.ShowDialog(Me)
    End Sub

    Private Sub mnuServerImportList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuServerImportList.Click
        Dim dlg As New frmImportLstID
        dlg.sAddressBook = sAddressBook
        dlg.ShowDialog(Me)
    End Sub

    Private Sub mnuServerConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuServerConnect.Click
        ServerConnect(False)
    End Sub

    ''' <summary>
    ''' The connection to the server's FTP or HTTP transport (by its server type), entered in
    ''' FrmFtpConnect or FrmHttpConnect; bRetry when the settings were found not valid.
    ''' </summary>
    Private Sub ServerConnect(ByVal bRetry As Boolean)
        Dim lType As Integer
        Dim sAddress As String = "", sAddress2 As String = "", sId As String = "", sPwd As String = ""
        Dim lPort, lPort2 As Integer

        If Not ResultOk(GetServerTypeW(lType), "GetServerTypeW") Then Exit Sub
        If lType = CONNECTEDSITES_TRNSP_HTTP Then
            If Not ResultOk(GetHttpSettingsW(sAddress, sId, sPwd), "GetHttpSettingsW") Then Exit Sub
            Dim dlg As New FrmHttpConnect
            dlg.bRetry = bRetry
            dlg.TextBoxSvrAddr.Text = sAddress
            dlg.TextBoxAddrBkId.Text = sId
            dlg.TextBoxPwd.Text = sPwd
            If dlg.ShowDialog(Me) = DialogResult.OK Then
                ResultOk(SetHttpSettingsW(dlg.TextBoxSvrAddr.Text, dlg.TextBoxAddrBkId.Text, Encrypted(dlg.TextBoxPwd.Text, sPwd)), "SetHttpSettingsW")
            End If
        Else
            If Not ResultOk(GetFtpSettingsW(sAddress, sAddress2, sId, sPwd, lPort, lPort2), "GetFtpSettingsW") Then Exit Sub
            Dim dlg As New FrmFtpConnect
            dlg.bRetry = bRetry
            dlg.TextBoxSvrAddr.Text = sAddress
            dlg.TextBoxSvrAddr2.Text = sAddress2
            dlg.TextBoxAddrBkId.Text = sId
            dlg.TextBoxPwd.Text = sPwd
            dlg.TextBoxMainPort.Text = CStr(lPort)
            dlg.TextBoxSecondaryPort.Text = CStr(lPort2)
            If dlg.ShowDialog(Me) = DialogResult.OK Then
                ResultOk(SetFtpSettingsW(dlg.TextBoxSvrAddr.Text, dlg.TextBoxSvrAddr2.Text, dlg.TextBoxAddrBkId.Text, _
                    Encrypted(dlg.TextBoxPwd.Text, sPwd), CInt(Val(dlg.TextBoxMainPort.Text)), CInt(Val(dlg.TextBoxSecondaryPort.Text))), "SetFtpSettingsW")
            End If
        End If
    End Sub

    ''' <summary>
    ''' As frmEmailPref: the stored encrypted password left in the box is sent as it is, a newly
    ''' typed one encrypted.
    ''' </summary>
    Private Function Encrypted(ByVal sTyped As String, ByVal sStored As String) As String
        Dim sOut As String = ""
        If sTyped = sStored Or sTyped = "" Then Return sTyped
        maxEEvents.Encrypt(sTyped, sOut)
        Return sOut
    End Function

    Private Sub mnuServerTestFtp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuServerTestFtp.Click
        Dim dlg As New FrmTestFtp
        dlg.ShowDialog(Me)
    End Sub

    Private Sub mnuViewConnSites_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewConnSites.Click
        Dim dlg As New frmConnSites
        dlg.sAddressBook = sAddressBook
        dlg.ShowDialog(Me)
    End Sub

    Private Sub mnuViewSynchAB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewSynchAB.Click
        Dim dlg As New frmSynchAB
        dlg.sAddressBook = sAddressBook
        dlg.ShowDialog(Me)
    End Sub

    Private Sub mnuViewSynchedFolders_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewSynchedFolders.Click
        Dim dlg As New FrmSynchedFolders
        dlg.sAddressBook = sAddressBook
        dlg.ShowDialog(Me)
    End Sub

    Private Sub mnuOptionsLogging_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOptionsLogging.Click
        Dim dlg As New frmLoggingPref
        dlg.ShowDialog(Me)
    End Sub

    Private Sub mnuOptionsTiming_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOptionsTiming.Click
        Dim dlg As New frmTimingPref
        dlg.ShowDialog(Me)
    End Sub

    Private Sub mnuOptionsEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOptionsEmail.Click
        Dim dlg As New frmEmailPref
        dlg.ShowDialog(Me)
    End Sub

    Private Sub mnuOptionsSaveToDisk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOptionsSaveToDisk.Click
        If ResultOk(SetSaveToDiskW(Not mnuOptionsSaveToDisk.Checked), "SetSaveToDiskW") Then
            mnuOptionsSaveToDisk.Checked = Not mnuOptionsSaveToDisk.Checked
        End If
    End Sub

    Private Sub mnuOptionsRefreshOnly_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOptionsRefreshOnly.Click
        If ResultOk(SetProcessRefreshOnlyW(Not mnuOptionsRefreshOnly.Checked), "SetProcessRefreshOnlyW") Then
            mnuOptionsRefreshOnly.Checked = Not mnuOptionsRefreshOnly.Checked
        End If
    End Sub

    ''' <summary>
    ''' Keeps iCurrentState and bServerReady current: the server is ready for a new request
    ''' when it is idle or paused. New work starts only when it is idle; the Progress form is
    ''' shown while a long operation runs.
    ''' </summary>
    Private Sub ShowCurrentState(ByVal lState As Integer)
        iCurrentState = lState
        bServerReady = (lState = CURRENTSTATE_IDLE Or lState = CURRENTSTATE_PAUSED)
        Select Case lState
            Case CURRENTSTATE_INITIALIZING
                lblState.Text = "Initializing"
            Case CURRENTSTATE_IDLE
                lblState.Text = "Idle"
            Case CURRENTSTATE_PAUSED
                lblState.Text = "Paused"
            Case CURRENTSTATE_SHUTDOWN
                lblState.Text = "Shut down"
            Case CURRENTSTATE_SYNCHRONIZING
                lblState.Text = "Processing data packets"
            Case CURRENTSTATE_ABMAINTENANCE
                lblState.Text = "Address book maintenance"
            Case CURRENTSTATE_IMPORTINITIALLIST
                lblState.Text = "Importing the initial distribution list"
            Case CURRENTSTATE_ALIVE
                lblState.Text = "Running"
            Case CURRENTSTATE_MESSAGEBOX, CURRENTSTATE_INITIALIZING_MESSAGEBOX
                lblState.Text = "Waiting for an answer"
            Case CURRENTSTATE_ABVERIFICATION
                lblState.Text = "Address book verification"
            Case Else
                lblState.Text = CStr(lState)
        End Select
        Dim bIdle As Boolean = (lState = CURRENTSTATE_IDLE)
        mnuServerProcess.Enabled = bIdle
        mnuServerPause.Enabled = bIdle
        mnuServerResume.Enabled = (lState = CURRENTSTATE_PAUSED)
        mnuServerABMaint.Enabled = bIdle
        mnuServerVerify.Enabled = bIdle
        mnuServerImportList.Enabled = bIdle
        mnuFileImportPacket.Enabled = bIdle
        Select Case lState
            Case CURRENTSTATE_SYNCHRONIZING, CURRENTSTATE_ABMAINTENANCE, CURRENTSTATE_IMPORTINITIALLIST, CURRENTSTATE_ABVERIFICATION
                If frmProgress Is Nothing Then
                    frmProgress = New Progress
                    frmProgress.Label2.Text = lblState.Text
                    frmProgress.Show()
                End If
            Case Else
                If frmProgress IsNot Nothing Then
                    frmProgress.Close()
                    frmProgress = Nothing
                End If
        End Select
    End Sub

    Private Sub maxEEvents_CurrentState(ByVal lState As Integer) Handles maxEEvents.CurrentState
        If Me.InvokeRequired Then
            Me.Invoke(New IMaxExchEvents_CurrentStateEventHandler(AddressOf maxEEvents_CurrentState), lState)
            Exit Sub
        End If
        If bDebugLog Then DebugTestPrint(Now & ":  CurrentState " & lState & ", source " & iCurrentStateSource)
        ShowCurrentState(lState)
    End Sub

    Private Sub maxEEvents_Status(ByVal bstrStatus As String) Handles maxEEvents.Status
        If Me.InvokeRequired Then
            Me.Invoke(New IMaxExchEvents_StatusEventHandler(AddressOf maxEEvents_Status), bstrStatus)
            Exit Sub
        End If
        pnlStatus.Text = bstrStatus
        If frmProgress IsNot Nothing Then frmProgress.Label2.Text = bstrStatus
    End Sub

    Private Sub maxEEvents_Progress(ByVal lPercent As Integer) Handles maxEEvents.Progress
        If Me.InvokeRequired Then
            Me.Invoke(New IMaxExchEvents_ProgressEventHandler(AddressOf maxEEvents_Progress), lPercent)
            Exit Sub
        End If
        StatusBar1.UpdateValue(pnlProgress, lPercent)
    End Sub

    Private Sub maxEEvents_ProcessSiteInfo(ByVal bstrAddressBookName As String, ByVal bstrSiteName As String, ByVal lSiteId As Integer, ByVal lPacketNumber As Integer) Handles maxEEvents.ProcessSiteInfo
        If Me.InvokeRequired Then
            Me.Invoke(New IMaxExchEvents_ProcessSiteInfoEventHandler(AddressOf maxEEvents_ProcessSiteInfo), bstrAddressBookName, bstrSiteName, lSiteId, lPacketNumber)
            Exit Sub
        End If
        lblSiteInfo.Text = bstrAddressBookName & ", " & bstrSiteName & ", packet " & lPacketNumber
        lLastPacket = lPacketNumber
    End Sub

    ''' <summary>
    ''' The server asks the user and waits for the answer. BeginInvoke lets the server's thread
    ''' go on waiting, so that a CloseMessageBox can still reach a box that is open. A window
    ''' never shown takes no questions; the login asks for one already waiting.
    ''' </summary>
    Private Sub maxEEvents_OpenMessageBox(ByVal bstrMsg As String, ByVal lButton As Integer, ByVal lIcon As Integer, ByVal lDefaultButton As Integer) Handles maxEEvents.OpenMessageBox
        If Not Me.IsHandleCreated Then Exit Sub
        Me.BeginInvoke(New IMaxExchEvents_OpenMessageBoxEventHandler(AddressOf ShowServerMessage), bstrMsg, lButton, lIcon, lDefaultButton)
    End Sub

    ''' <summary>
    ''' A Yes/No/Cancel question is the server's offer to resend, wait for or skip a missing
    ''' packet (FormResendWaitNext: Yes resend, No process next, Cancel wait); any other is a
    ''' message box with the server's buttons, icon and default button. The answer (a
    ''' DialogResult, numbered as the message box results) goes back with MessageBoxResponseW
    ''' unless CloseMessageBox closed the box.
    ''' </summary>
    Private Sub ShowServerMessage(ByVal sMsg As String, ByVal lButton As Integer, ByVal lIcon As Integer, ByVal lDefaultButton As Integer)
        Dim iAnswer As Integer
        pnlStatus.Text = sMsg
        bBoxOpen = True
        bBoxClosed = False
        If lButton = MsgBoxStyle.YesNoCancel Then
            Dim frm As New FormResendWaitNext
            frm.nextPacket = lLastPacket + 1
            frm.DefaultButton = CType(lDefaultButton, MessageBoxDefaultButton)
            frm.LabelMissingPacketInfo.Text = sMsg
            frmBox = frm
            iAnswer = frm.ShowDialog(Me)
        Else
            iAnswer = MsgBox(sMsg, CType(lButton Or lIcon Or lDefaultButton, MsgBoxStyle), sMainFormTitle)
        End If
        bBoxOpen = False
        frmBox = Nothing
        If Not bBoxClosed Then ResultOk(MessageBoxResponseW(iAnswer), "MessageBoxResponseW")
    End Sub

    ''' <summary>
    ''' The server no longer waits (another client answered): a box still open is closed. A
    ''' message box is the last modal form open.
    ''' </summary>
    Private Sub maxEEvents_CloseMessageBox(ByVal lButtonId As Integer) Handles maxEEvents.CloseMessageBox
        If Me.InvokeRequired Then
            Me.Invoke(New IMaxExchEvents_CloseMessageBoxEventHandler(AddressOf maxEEvents_CloseMessageBox), lButtonId)
            Exit Sub
        End If
        pnlStatus.Text = ""
        If Not bBoxOpen Then Exit Sub
        bBoxClosed = True
        If frmBox Is Nothing Then
            For Each f As Form In Application.OpenForms
                If f.Modal Then frmBox = f
            Next
        End If
        If frmBox IsNot Nothing Then frmBox.Close()
    End Sub

    ''' <summary>
    ''' Writes the window's place and size and the debug log switch to configFileName, one
    ''' Name=Value line each. GetConfigSettings reads them back at start.
    ''' </summary>
    Public Sub SetConfigSettings()
        Dim rBounds As Rectangle = Me.Bounds
        If Me.WindowState <> FormWindowState.Normal Then rBounds = Me.RestoreBounds
        Try
            System.IO.File.WriteAllLines(configFileName, New String() { _
                "Left=" & rBounds.Left, "Top=" & rBounds.Top, _
                "Width=" & rBounds.Width, "Height=" & rBounds.Height, _
                "DebugLog=" & CInt(bDebugLog)})
        Catch ex As Exception
            LogException(ex.Message, "SetConfigSettings", False)
        End Try
    End Sub

    Private Sub GetConfigSettings()
        Dim sLine As String
        Dim iPos As Integer
        Dim rBounds As Rectangle = Me.Bounds

        If Not System.IO.File.Exists(configFileName) Then Exit Sub
        Try
            For Each sLine In System.IO.File.ReadAllLines(configFileName)
                iPos = sLine.IndexOf("=")
                If iPos > 0 Then
                    Select Case sLine.Substring(0, iPos)
                        Case "Left" : rBounds.X = CInt(sLine.Substring(iPos + 1))
                        Case "Top" : rBounds.Y = CInt(sLine.Substring(iPos + 1))
                        Case "Width" : rBounds.Width = CInt(sLine.Substring(iPos + 1))
                        Case "Height" : rBounds.Height = CInt(sLine.Substring(iPos + 1))
                        Case "DebugLog" : bDebugLog = CInt(sLine.Substring(iPos + 1)) <> 0
                    End Select
                End If
            Next
            Me.StartPosition = FormStartPosition.Manual
            Me.Bounds = rBounds
        Catch ex As Exception
            LogException(ex.Message, "GetConfigSettings", False)
        End Try
    End Sub

End Class
