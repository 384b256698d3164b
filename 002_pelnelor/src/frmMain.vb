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
                ExitApp()
                Exit Sub
            End If
            bLoginSuccessful = True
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

    ''' <summary>
    ''' Keeps iCurrentState and bServerReady current: the server is ready for a new request
    ''' when it is idle or paused.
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
    End Sub

    ''' <summary>
    ''' First cut: the server's question is shown as the status text; answering it
    ''' (MessageBoxResponseW) belongs to the main window's dialogs.
    ''' </summary>
    Private Sub maxEEvents_OpenMessageBox(ByVal bstrMsg As String, ByVal lButton As Integer, ByVal lIcon As Integer, ByVal lDefaultButton As Integer) Handles maxEEvents.OpenMessageBox
        If Me.InvokeRequired Then
            Me.Invoke(New IMaxExchEvents_OpenMessageBoxEventHandler(AddressOf maxEEvents_OpenMessageBox), bstrMsg, lButton, lIcon, lDefaultButton)
            Exit Sub
        End If
        pnlStatus.Text = bstrMsg
    End Sub

    Private Sub maxEEvents_CloseMessageBox(ByVal lButtonId As Integer) Handles maxEEvents.CloseMessageBox
        If Me.InvokeRequired Then
            Me.Invoke(New IMaxExchEvents_CloseMessageBoxEventHandler(AddressOf maxEEvents_CloseMessageBox), lButtonId)
            Exit Sub
        End If
        pnlStatus.Text = ""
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
