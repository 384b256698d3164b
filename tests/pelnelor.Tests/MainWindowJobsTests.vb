Imports System.Linq
Imports Xunit
Imports pelnelor

' The jobs the main window starts, through the dialogs and the server's events as the program joins
' them (server data: server-data.txt).
Public Class MainWindowJobsTests

    Shared Sub New()
        Environment.SetEnvironmentVariable("MAXEXCHSVR_DATA",
            IO.Path.Combine(IO.Path.GetDirectoryName(GetType(MainWindowJobsTests).Assembly.Location), "server-data.txt"))
    End Sub

    Private Shared Sub Login()
        Dim sPwd As String = Nothing
        Call New MaxExchEventsLib.MaxExchEvents().Encrypt("secret", sPwd)
        If maxE Is Nothing Then maxE = New MaxExchSvrLib.MaxExchSvr
        Assert.Equal(0, LoginW("TESTER", sPwd))
    End Sub

    ' Runs the message loop (server events are marshalled onto it) until done or 10 s passed.
    Private Shared Sub PumpUntil(ByVal done As Func(Of Boolean))
        Dim tEnd As Date = Now.AddSeconds(10)
        While Not done() AndAlso Now < tEnd
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    ' A timer on this thread that hands each modal form to the answer, as a user would; a box the
    ' answer leaves open (an error message) is closed.
    Private Shared Function Answering(ByVal answer As Action(Of Form)) As Timer
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                   If f.Modal Then answer(f)
                                   If f.Modal AndAlso f.Visible AndAlso f.GetType().Namespace <> "pelnelor" Then f.Close()
                               Next
                           End Sub
        t.Start()
        Return t
    End Function

    ' The main window shown after the login (its Load reads the server's address book; events reach it
    ' on its thread).
    Private Shared Function MainWindow() As frmMain
        Login()
        bLoginSuccessful = True
        Dim main As New frmMain
        main.Show()
        Return main
    End Function

    <Fact>
    Public Sub LoggingPreferencesLoadAndSave()
        Dim bActivity, bSummary As Boolean
        Dim iDetail, iSummary As Integer
        Login()
        Using f As New frmLoggingPref
            f.Show()
            Assert.True(f.optMedium.Checked)
            Assert.True(f.chkMaintSvrAct.Checked)
            f.optHigh.Checked = True
            f.optEverySite.Checked = True
            f.chkMaintSvrAct.Checked = False
            f.cmdOK.PerformClick()
        End Using
        Assert.Equal(0, GetLoggingOptsW(bActivity, bSummary, iDetail, iSummary))
        Assert.False(bActivity)
        Assert.Equal(LGPREF_LOGLEV_HIGH, iDetail)
        Assert.Equal(LGPREF_SUMFRQ_EVSITE, iSummary)
    End Sub

    <Fact>
    Public Sub TimingPreferencesLoadAndSave()
        Dim iType, h, m, s, iInterval, iUnits As Integer
        Login()
        Using f As New frmTimingPref
            f.Show()
            Assert.True(f.optIndependent.Checked)
            Assert.Equal("4", f.txtProcInterval.Text)
            Assert.Equal(30, f.dtpFirstTranspAt.Value.Minute)
            f.optSimult.Checked = True
            f.txtProcInterval.Text = "6"
            f.cmdOK.PerformClick()
        End Using
        Assert.Equal(0, GetProcessingTypeW(iType))
        Assert.Equal(PRSTYP_SIMULT, iType)
        Assert.Equal(0, GetSyncTransportSchedW(h, m, s, iInterval, iUnits))
        Assert.Equal(6, iInterval)
    End Sub

    <Fact>
    Public Sub EmailPreferencesSaveOnlyASizeFrom0To32000()
        Dim iSize As Integer
        Dim bWarn, b7Bit As Boolean
        Login()
        Dim closer As Timer = Answering(Sub(box) box.Close())
        Try
            Using f As New frmEmailPref
                f.Show()
                Assert.Equal("1024", f.txtMaxSize.Text)
                f.txtMaxSize.Text = "32001"
                f.cmdOK.PerformClick()
                Assert.True(f.Visible)
                Assert.Equal(0, GetEmailOptsW(iSize, bWarn, b7Bit))
                Assert.Equal(1024, iSize)
                f.txtMaxSize.Text = "32000"
                f.cmdOK.PerformClick()
            End Using
        Finally
            closer.Stop()
        End Try
        Assert.Equal(0, GetEmailOptsW(iSize, bWarn, b7Bit))
        Assert.Equal(32000, iSize)
    End Sub

    <Fact>
    Public Sub AddressBookMaintenanceSettingsLoadAndSave()
        Dim bOnRefresh, bMaintPacs, bJustThisSite, bAllow, bVerify, bOn As Boolean
        Dim iSiteId, iDay, iHour, iMinute As Integer
        Login()
        Using f As New frmABMaint
            f.sAddressBook = "Books"
            f.Show()
            Assert.Equal(2, f.cboSites.Items.Count)
            Assert.Equal(rm.GetString("Sunday"), f.cboDays.Text)
            f.cboDays.Text = rm.GetString("Tuesday")
            f.chkPerfSMOnRefr.Checked = True
            f.chkJustThisSite.Checked = True
            f.cboSites.SelectedIndex = 1
            f.cmdOK.PerformClick()
        End Using
        Assert.Equal(0, GetAddressBookMaintSchedW(bOn, iDay, iHour, iMinute))
        Assert.Equal(DAY_TUESDAY, iDay)
        Assert.Equal(0, GetAddressBookMaintSettingsW(bOnRefresh, bMaintPacs, iSiteId, bJustThisSite, bAllow, bVerify))
        Assert.True(bOnRefresh)
        Assert.True(bJustThisSite)
        Assert.Equal(2, iSiteId)
    End Sub

    <Fact>
    Public Sub SyncShowsStateProgressAndSitesInTheMainWindow()
        Using main As frmMain = MainWindow()
            Assert.Equal(0, SyncW("Books"))
            ' The server has announced the sync before it returns: the window shows it.
            Assert.Equal("Processing data packets", main.lblState.Text)
            Assert.False(main.mnuServerProcess.Enabled)
            Assert.Single(Application.OpenForms.OfType(Of Progress)())
            PumpUntil(Function() iCurrentState = CURRENTSTATE_IDLE)
            Assert.True(bServerReady)
            Assert.Equal(100, main.pnlProgress.Value)
            Assert.StartsWith("Books, South", main.lblSiteInfo.Text)
            Assert.Equal("Synchronization of Books complete", main.pnlStatus.Text)
            Assert.Empty(Application.OpenForms.OfType(Of Progress)())
            Assert.True(main.mnuServerProcess.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub MissingPacketQuestionSendsTheAnswerChosen()
        Dim iNext As Integer
        Using main As frmMain = MainWindow()
            Dim chooser As Timer = Answering(Sub(f)
                                                 Dim box = TryCast(f, FormResendWaitNext)
                                                 If box Is Nothing Then Exit Sub
                                                 iNext = box.nextPacket
                                                 box.ButtonWait.PerformClick()
                                             End Sub)
            Try
                Assert.Equal(0, SyncW("Late"))
                PumpUntil(Function() iCurrentState = CURRENTSTATE_IDLE)
            Finally
                chooser.Stop()
            End Try
            Assert.Equal(6, iNext)
            Assert.Equal("Waiting for packet no. 5", main.pnlStatus.Text)
        End Using
    End Sub
    <Fact>
    Public Sub VerificationChosenRunsAndItsOutcomeIsShown()
        Dim sOutcome As String = ""
        Using main As frmMain = MainWindow()
            Dim user As Timer = Answering(Sub(f)
                                              If TypeOf f Is frmVerificationType Then
                                                  CType(f, frmVerificationType).VerifyNrecover.Checked = True
                                                  CType(f, frmVerificationType).OK_Button.PerformClick()
                                              ElseIf TypeOf f Is frmABVerifOutcome Then
                                                  sOutcome = CType(f, frmABVerifOutcome).TextBoxOutcome.Text
                                                  f.Close()
                                              End If
                                          End Sub)
            Try
                main.mnuServerVerify.PerformClick()
            Finally
                user.Stop()
            End Try
        End Using
        Assert.Equal(0, iVerificationOptions)
        Assert.StartsWith("Address book Books: 2 sites", sOutcome)
        Assert.Equal(CURRENTSTATE_IDLE, iCurrentState)
    End Sub

    <Fact>
    Public Sub ServerConnectionSavesTheFtpSettingsWithThePasswordEncrypted()
        Dim sAddr As String = "", sAddr2 As String = "", sId As String = "", sPwd As String = "", sTyped As String = Nothing
        Dim lPort, lPort2 As Integer
        Call New MaxExchEventsLib.MaxExchEvents().Encrypt("ftppw", sTyped)
        Using main As frmMain = MainWindow()
            Dim user As Timer = Answering(Sub(f)
                                              Dim dlg = TryCast(f, FrmFtpConnect)
                                              If dlg Is Nothing Then Exit Sub
                                              dlg.TextBoxSvrAddr.Text = "ftp.example.org"
                                              dlg.TextBoxPwd.Text = "ftppw"
                                              dlg.TextBoxAddrBkId.Text = "FF"
                                              dlg.cmdOK.PerformClick()
                                          End Sub)
            Try
                main.mnuServerConnect.PerformClick()
            Finally
                user.Stop()
            End Try
        End Using
        Assert.Equal(0, GetFtpSettingsW(sAddr, sAddr2, sId, sPwd, lPort, lPort2))
        Assert.Equal("ftp.example.org", sAddr)
        Assert.Equal(sTyped, sPwd)
    End Sub
End Class
