Imports System.Linq
Imports Xunit
Imports pelnelor

' The jobs the main window starts, through the dialogs and the server's events as the program joins
' them (server data: server-data.txt).
Public Class MainWindowJobsTests

    ''' <summary>
    ''' Each test class sets the same variable in its own static constructor, so the data file is
    ''' found whichever class runs first.
    ''' </summary>
    Shared Sub New()
        Environment.SetEnvironmentVariable("MAXEXCHSVR_DATA",
            IO.Path.Combine(IO.Path.GetDirectoryName(GetType(MainWindowJobsTests).Assembly.Location), "server-data.txt"))
    End Sub

    Private Shared Sub Login()
        Dim sPwd As String = Nothing
        ' Encrypt fills its output parameter with the encrypted password, which is the form LoginW
        ' expects.
        Call New MaxExchEventsLib.MaxExchEvents().Encrypt("secret", sPwd)
        ' A server object is created only when maxE is Nothing, so an existing one is reused
        ' across tests.
        If maxE Is Nothing Then maxE = New MaxExchSvrLib.MaxExchSvr
        Assert.Equal(0, LoginW("TESTER", sPwd))
    End Sub

    ' Runs the message loop (server events are marshalled onto it) until done or 10 s passed.
    Private Shared Sub PumpUntil(ByVal done As Func(Of Boolean))
        ' The 10-second deadline stops a test that never reaches its condition from hanging;
        ' PumpUntil then returns quietly and the asserts after it report the failure.
        Dim tEnd As Date = Now.AddSeconds(10)
        While Not done() AndAlso Now < tEnd
            ' DoEvents handles queued messages, including the server events, and the 10 ms sleep
            ' keeps the loop from spinning a core.
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    ' A timer on this thread that hands each modal form to the answer, as a user would; a box the
    ' answer leaves open (an error message) is closed.
    Private Shared Function Answering(ByVal answer As Action(Of Form)) As Timer
        ' Tick runs on this thread inside the message loop of whatever modal dialog is open, so it
        ' can reach a dialog while the click that opened it has not yet returned.
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                   ' answer gets every modal form on every tick, so callers check
                                   ' the form's type and ignore forms they do not handle.
                                   If f.Modal Then answer(f)
                                   ' The Modal and Visible checks come after answer, so a form
                                   ' that answer already closed is skipped; only boxes from
                                   ' outside the pelnelor namespace are closed here.
                                   If f.Modal AndAlso f.Visible AndAlso f.GetType().Namespace <> "pelnelor" Then f.Close()
                               Next
                           End Sub
        t.Start()
        ' The caller must stop the returned timer, as every caller does in a Finally block, or it
        ' goes on answering dialogs in later tests.
        Return t
    End Function

    ' The main window shown after the login (its Load reads the server's address book; events reach it
    ' on its thread).
    Private Shared Function MainWindow() As frmMain
        Login()
        ' The flag is set before frmMain is built, to match the state after a completed login.
        bLoginSuccessful = True
        Dim main As New frmMain
        ' Show runs the form's Load; callers dispose the window through Using.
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
            ' These starting values, medium detail and maintenance activity checked, come from the
            ' server data that the dialog loads.
            Assert.True(f.optMedium.Checked)
            Assert.True(f.chkMaintSvrAct.Checked)
            f.optHigh.Checked = True
            f.optEverySite.Checked = True
            f.chkMaintSvrAct.Checked = False
            ' The asserts below read the options back from the server, which shows OK stored the
            ' new values and did not only close the dialog.
            f.cmdOK.PerformClick()
        End Using
        Assert.Equal(0, GetLoggingOptsW(bActivity, bSummary, iDetail, iSummary))
        ' Clearing chkMaintSvrAct is reported back as bActivity = False.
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
            ' Independent processing, interval 4 and a first transport at minute 30 are the values
            ' in the server data.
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
        ' The interval read back is 6, the text typed before OK.
        Assert.Equal(6, iInterval)
    End Sub

    <Fact>
    Public Sub EmailPreferencesSaveOnlyASizeFrom0To32000()
        Dim iSize As Integer
        Dim bWarn, b7Bit As Boolean
        Login()
        ' Every modal box is closed, which removes the error message each refused OK shows.
        Dim closer As Timer = Answering(Sub(box) box.Close())
        Try
            Using f As New frmEmailPref
                f.Show()
                Assert.Equal("1024", f.txtMaxSize.Text)
                ' "32001" is one above the limit and "abc" is not a number; each OK is refused and
                ' the dialog stays open.
                For Each sSize As String In {"32001", "abc"}
                    f.txtMaxSize.Text = sSize
                    f.cmdOK.PerformClick()
                    Assert.True(f.Visible)
                Next
                Assert.Equal(0, GetEmailOptsW(iSize, bWarn, b7Bit))
                ' The server still holds 1024, so neither refused OK stored anything.
                Assert.Equal(1024, iSize)
                ' 32000, the upper bound, is accepted; the check after the Using block reads it
                ' back.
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
            ' sAddressBook is set before Show so that the dialog loads the settings and sites of
            ' Books.
            f.sAddressBook = "Books"
            f.Show()
            Assert.Equal(2, f.cboSites.Items.Count)
            ' Day names are compared through rm, the same way the dialog fills cboDays, so the
            ' test does not depend on one language.
            Assert.Equal(rm.GetString("Sunday"), f.cboDays.Text)
            f.cboDays.Text = rm.GetString("Tuesday")
            f.chkPerfSMOnRefr.Checked = True
            f.chkJustThisSite.Checked = True
            ' Choosing the second entry, index 1, saves site id 2, as the assert on iSiteId below
            ' checks.
            f.cboSites.SelectedIndex = 1
            f.cmdOK.PerformClick()
        End Using
        Assert.Equal(0, GetAddressBookMaintSchedW(bOn, iDay, iHour, iMinute))
        ' The day chosen by its display text is stored as DAY_TUESDAY.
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
            ' While the sync runs, the process menu is disabled and exactly one Progress window is
            ' open.
            Assert.False(main.mnuServerProcess.Enabled)
            Assert.Single(Application.OpenForms.OfType(Of Progress)())
            ' The rest of the sync reaches the window through server events, so the loop pumps
            ' messages until the state returns to idle.
            PumpUntil(Function() iCurrentState = CURRENTSTATE_IDLE)
            Assert.True(bServerReady)
            ' When the sync ends, the bar is at 100, the site info and status are set, the
            ' Progress window is gone and the menu is enabled again.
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
            ' Only the resend question is answered: the packet number it offers is recorded and
            ' Wait is clicked.
            Dim chooser As Timer = Answering(Sub(f)
                                                 Dim box = TryCast(f, FormResendWaitNext)
                                                 If box Is Nothing Then Exit Sub
                                                 iNext = box.nextPacket
                                                 box.ButtonWait.PerformClick()
                                             End Sub)
            Try
                ' In the server data, syncing "Late" is what raises the missing-packet question.
                Assert.Equal(0, SyncW("Late"))
                PumpUntil(Function() iCurrentState = CURRENTSTATE_IDLE)
            Finally
                chooser.Stop()
            End Try
            ' The box offered packet 6 as the next one, and after Wait the status names packet 5.
            Assert.Equal(6, iNext)
            Assert.Equal("Waiting for packet no. 5", main.pnlStatus.Text)
        End Using
    End Sub
    <Fact>
    Public Sub VerificationChosenRunsAndItsOutcomeIsShown()
        Dim sOutcome As String = ""
        Using main As frmMain = MainWindow()
            ' Both dialogs of this job are answered: the type dialog gets VerifyNrecover and OK,
            ' and the text of the outcome dialog is captured before it is closed.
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
                ' The click returns only after the modal dialogs it opens have been closed by the
                ' timer.
                main.mnuServerVerify.PerformClick()
            Finally
                user.Stop()
            End Try
        End Using
        ' Choosing VerifyNrecover leaves iVerificationOptions at 0.
        Assert.Equal(0, iVerificationOptions)
        Assert.StartsWith("Address book Books: 2 sites", sOutcome)
        Assert.Equal(CURRENTSTATE_IDLE, iCurrentState)
    End Sub

    <Fact>
    Public Sub ServerConnectionSavesTheFtpSettingsWithThePasswordEncrypted()
        Dim sAddr As String = "", sAddr2 As String = "", sId As String = "", sPwd As String = "", sTyped As String = Nothing
        Dim lPort, lPort2 As Integer
        ' sTyped is the typed password encrypted the same way as the login password; the saved FTP
        ' password must equal it, not the plain "ftppw".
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

    <Fact>
    Public Sub SelectedAddressBookIsTheOneTheNextDialogsGet()
        Dim sites As String() = Nothing
        Using main As frmMain = MainWindow()
            Dim user As Timer = Answering(Sub(f)
                                              If TypeOf f Is DialogSelectAddressBook Then
                                                  CType(f, DialogSelectAddressBook).ComboBoxAddressBooks.Text = "Late"
                                                  CType(f, DialogSelectAddressBook).OK_Button.PerformClick()
                                              ElseIf TypeOf f Is frmABMaint Then
                                                  ' Each site entry is read late bound through its
                                                  ' StringMain member.
                                                  sites = CType(f, frmABMaint).cboSites.Items.Cast(Of Object).Select(Function(i) CStr(i.StringMain)).ToArray()
                                                  f.Close()
                                              End If
                                          End Sub)
            Try
                main.mnuFileSelectAB.PerformClick()
                ' The maintenance dialog opens for the book chosen by the first menu, so it lists
                ' only Late's site East, while Books has two sites.
                main.mnuServerABMaint.PerformClick()
            Finally
                user.Stop()
            End Try
            Assert.Equal("Late", main.lblAddressBook.Text)
        End Using
        Assert.Equal({"East"}, sites)
    End Sub

    <Fact>
    Public Sub ImportPacketChosenIsImportedIntoTheAddressBook()
        ' GetTempFileName creates an empty file, which the test deletes at the end.
        Dim sPacket As String = IO.Path.GetTempFileName()
        Using main As frmMain = MainWindow()
            Dim user As Timer = Answering(Sub(f)
                                              ' Under Mono the file dialog is a form: its file name box and Open button.
                                              Dim name = f.Controls.OfType(Of ComboBox).FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                                              ' Forms without such a combo box, which are not the
                                              ' file dialog, are skipped.
                                              If name Is Nothing Then Exit Sub
                                              name.Text = sPacket
                                              ' The form's AcceptButton is the Open button, so
                                              ' clicking it sends the chosen file name.
                                              CType(f.AcceptButton, Button).PerformClick()
                                          End Sub)
            Try
                main.mnuFileImportPacket.PerformClick()
            Finally
                user.Stop()
            End Try
            PumpUntil(Function() iCurrentState = CURRENTSTATE_IDLE)
            ' The status names only the file name, not the full temporary path.
            Assert.Equal("Packet " & IO.Path.GetFileName(sPacket) & " imported", main.pnlStatus.Text)
            Assert.True(bServerReady)
        End Using
        IO.File.Delete(sPacket)
    End Sub

    ' The rows of a dialog's list, each as its cells joined with "|".
    Private Shared Function Rows(ByVal list As ListView) As String()
        ' SubItems includes the item's own text as its first cell, so a row reads like
        ' "North|12C|FTP|Outgoing".
        Return list.Items.Cast(Of ListViewItem).Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(c) c.Text))).ToArray()
    End Function

    ' The rows of the list shown by the dialog T that a main window menu opens.
    Private Shared Function RowsShown(Of T As Form)(ByVal menu As Func(Of frmMain, MenuItem), ByVal list As Func(Of T, ListView)) As String()
        ' shown stays Nothing if dialog T never appears, which makes the caller's assert fail.
        Dim shown As String() = Nothing
        Using main As frmMain = MainWindow()
            Dim user As Timer = Answering(Sub(f)
                                              Dim dlg As T = TryCast(f, T)
                                              If dlg Is Nothing Then Exit Sub
                                              shown = Rows(list(dlg))
                                              f.Close()
                                          End Sub)
            Try
                menu(main).PerformClick()
            Finally
                user.Stop()
            End Try
        End Using
        Return shown
    End Function

    <Fact>
    Public Sub ConnectedSitesListsTheAddressBooksConnectedSites()
        ' Books has two connected sites, one using FTP and outgoing, one using a network share and
        ' incoming.
        Assert.Equal({"North|12C|FTP|Outgoing", "Annex|12D|Network|Incoming"},
                     RowsShown(Of frmConnSites)(Function(m) m.mnuViewConnSites, Function(f) f.ListView1))
    End Sub

    <Fact>
    Public Sub SynchronizedAddressBookShowsItsData()
        ' The last column joins the names of the connected sites, here "North, Annex".
        Assert.Equal({"Books|BooksDSN|FF|bookhost|North, Annex"},
                     RowsShown(Of frmSynchAB)(Function(m) m.mnuViewSynchAB, Function(f) f.ListView1))
    End Sub

    <Fact>
    Public Sub SynchronizedFoldersPropertiesSaveTheNewAddressesAndPorts()
        Dim iRow As Integer
        Dim bPortLeftEmpty As Boolean
        Dim shown As String() = Nothing
        Using main As frmMain = MainWindow()
            ' Clicks are posted so that the dialogs they open are answered by later ticks.
            Dim user As Timer = Answering(Sub(f)
                                              ' Only the topmost open form is handled, so the
                                              ' folder list is left alone while a properties
                                              ' dialog is open above it.
                                              If Application.OpenForms(Application.OpenForms.Count - 1) IsNot f Then Exit Sub
                                              If TypeOf f Is FrmSynchedFolders Then
                                                  Dim list = CType(f, FrmSynchedFolders)
                                                  shown = Rows(list.ListViewAddrBks)
                                                  ' iRow counts the rows already edited; after the
                                                  ' second, the list is closed, and shown keeps the
                                                  ' rows read in this same tick.
                                                  If iRow = 2 Then f.Close() : Exit Sub
                                                  list.ListViewAddrBks.Items(iRow).Selected = True
                                                  iRow += 1
                                                  ' iRow is advanced before the click is posted, so
                                                  ' the next tick that finds the list on top moves on
                                                  ' to the next row.
                                                  f.BeginInvoke(New MethodInvoker(AddressOf list.ButtonProperties.PerformClick))
                                              ElseIf TypeOf f Is FrmFtpTransportProperties Then
                                                  Dim ftp = CType(f, FrmFtpTransportProperties)
                                                  ftp.TextBoxSvrAddr.Text = "ftp.new.example"
                                                  ftp.TextBoxSvrAddr2.Text = "ftp2.new.example"
                                                  ' The first OK, with an empty port, is refused and leaves the dialog open.
                                                  ftp.TextBoxPort.Text = If(bPortLeftEmpty, "2121", "")
                                                  ' The flag is set after the first attempt, so the
                                                  ' tick that finds the dialog still open fills in
                                                  ' port 2121.
                                                  bPortLeftEmpty = True
                                                  ftp.TextBoxPort2.Text = "2122"
                                                  f.BeginInvoke(New MethodInvoker(AddressOf ftp.cmdOK.PerformClick))
                                              ElseIf TypeOf f Is FrmTransportProperties Then
                                                  ' A network row gets only an address; its port
                                                  ' column shows "n/a".
                                                  CType(f, FrmTransportProperties).TextBoxSvrAddr.Text = "\\new\share"
                                                  CType(f, FrmTransportProperties).cmdOK.PerformClick()
                                              End If
                                          End Sub)
            Try
                main.mnuViewSynchedFolders.PerformClick()
                ' The menu is clicked a second time so the list is loaded again, and shown ends up
                ' holding the values as saved, not just as the first list showed them.
                main.mnuViewSynchedFolders.PerformClick()
            Finally
                user.Stop()
            End Try
        End Using
        Assert.Equal({"Books Remote|FTP|1A0|ftp.new.example, ftp2.new.example|2121, 2122",
                      "Books Share|Network|1A1|\\new\share|n/a"}, shown)
    End Sub

    <Fact>
    Public Sub TestFtpReportsAReachableServerAndAClosedPort()
        Dim results As New List(Of String)
        ' Port 0 lets the system pick a free port; closed is stopped at once, so its port has no
        ' listener and connecting to it fails.
        Dim ftp As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0), closed As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        ftp.Start()
        closed.Start()
        closed.Stop()
        ' The one accepted client gets an FTP greeting; 11 bytes is "220 ready" (9) plus CR LF
        ' (2).
        ftp.AcceptTcpClientAsync().ContinueWith(Sub(t) t.Result.GetStream().Write(Text.Encoding.ASCII.GetBytes("220 ready" & vbCrLf), 0, 11))
        Using main As frmMain = MainWindow()
            Dim user As Timer = Answering(Sub(f)
                                              Dim dlg = TryCast(f, FrmTestFtp)
                                              If dlg Is Nothing Then Exit Sub
                                              dlg.TextBoxIPAddr.Text = "127.0.0.1"
                                              ' The FTP password ServerConnectionSavesTheFtpSettings... saves, if it ran first.
                                              dlg.TextBoxPassword.Text = "ftppw"
                                              For Each l As Net.Sockets.TcpListener In {ftp, closed}
                                                  dlg.TextBoxPort.Text = CStr(CType(l.LocalEndpoint, Net.IPEndPoint).Port)
                                                  ' Each test adds one line to ListBoxTestResult:
                                                  ' first the listening port, then the closed one.
                                                  dlg.ButtonTestFtp.PerformClick()
                                              Next
                                              results.AddRange(dlg.ListBoxTestResult.Items.Cast(Of String))
                                              f.Close()
                                          End Sub)
            Try
                main.mnuServerTestFtp.PerformClick()
            Finally
                user.Stop()
                ' The listener is stopped even when the click fails, so its port is freed.
                ftp.Stop()
            End Try
        End Using
        Assert.Equal(2, results.Count)
        Assert.Equal("FTP test successful.", results(0))
        Assert.StartsWith("FTP test failed: connect error", results(1))
        ' A pasted port that is no number is refused before the test starts, and the dialog stays usable.
        Dim closer As Timer = Answering(Sub(box) box.Close())
        ' Setting Visible in the initializer shows the dialog without a modal loop, so this thread
        ' can go on.
        Using dlg As New FrmTestFtp With {.Visible = True}
            dlg.TextBoxIPAddr.Text = "127.0.0.1"
            dlg.TextBoxPassword.Text = "ftppw"
            dlg.TextBoxPort.Text = "21x"
            dlg.ButtonTestFtp.PerformClick()
            closer.Stop()
            ' After the refused port, Cancel is still enabled and no result line was added.
            Assert.True(dlg.cmdCancel.Enabled)
            Assert.Empty(dlg.ListBoxTestResult.Items)
        End Using
    End Sub

    <Fact>
    Public Sub ImportInitialListRunsForTheAddressBook()
        Using main As frmMain = MainWindow()
            Dim user As Timer = Answering(Sub(f)
                                              Dim dlg = TryCast(f, frmImportLstID)
                                              ' The dialog is answered only while its OK button is
                                              ' enabled; ticks that find it disabled do nothing.
                                              If dlg Is Nothing OrElse Not dlg.cmdOK.Enabled Then Exit Sub
                                              ' OK with no list chosen does nothing.
                                              dlg.cmdOK.PerformClick()
                                              ' The first list is the one the status below names,
                                              ' Book club.
                                              dlg.lstList.SelectedIndex = 0
                                              dlg.cmdOK.PerformClick()
                                          End Sub)
            Try
                main.mnuServerImportList.PerformClick()
            Finally
                user.Stop()
            End Try
            Assert.Equal("Import of list Book club complete", main.pnlStatus.Text)
            Assert.StartsWith("Books, South", main.lblSiteInfo.Text)
            Assert.Equal(CURRENTSTATE_IDLE, iCurrentState)
        End Using
    End Sub

    <Fact>
    Public Sub HttpServerConnectionSavesTheAddress()
        Dim sAddr As String = "", sId As String = "", sPwd As String = ""
        ' Binding a TcpListener to port 0 finds a free port, which is then freed again for
        ' HttpListener; the prefix ends with "/", as HttpListener requires.
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim sUrl As String = "http://127.0.0.1:" & CType(probe.LocalEndpoint, Net.IPEndPoint).Port & "/"
        probe.Stop()
        Dim http As New Net.HttpListener
        http.Prefixes.Add(sUrl)
        http.Start()
        ' The background loop answers each request with an empty response until http.Stop makes
        ' GetContext throw, and the empty Catch ends the task.
        Threading.Tasks.Task.Run(Sub()
                                     Try
                                         While True
                                             http.GetContext().Response.Close()
                                         End While
                                     Catch ex As Exception
                                     End Try
                                 End Sub)
        ' The server type has no setter: the stand-in's store is switched to HTTP for this test only.
        Dim setting = GetType(MaxExchSvrLib.MaxExchSvr).Assembly.GetType("MaxExchSvrLib.DataFile").GetMethod("Set", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        Using main As frmMain = MainWindow()
            Dim user As Timer = Answering(Sub(f)
                                              Dim dlg = TryCast(f, FrmHttpConnect)
                                              ' Any other modal form is closed.
                                              If dlg Is Nothing Then f.Close() : Exit Sub
                                              dlg.TextBoxSvrAddr.Text = sUrl
                                              dlg.TextBoxPwd.Text = "httppw"
                                              dlg.TextBoxAddrBkId.Text = "FF"
                                              dlg.cmdOK.PerformClick()
                                          End Sub)
            Try
                ' With the type set to HTTP, the connect menu opens FrmHttpConnect instead of
                ' FrmFtpConnect.
                setting.Invoke(Nothing, {"server", "type", CONNECTEDSITES_TRNSP_HTTP})
                main.mnuServerConnect.PerformClick()
            Finally
                ' The Finally block writes back 1 even when the click fails, so later tests do not
                ' see the HTTP type.
                setting.Invoke(Nothing, {"server", "type", 1})
                user.Stop()
                http.Stop()
            End Try
        End Using
        Assert.Equal(0, GetHttpSettingsW(sAddr, sId, sPwd))
        Assert.Equal(sUrl, sAddr)
        Assert.Equal("FF", sId)
    End Sub

    <Fact>
    Public Sub ExitSavesTheWindowsPlaceForTheNextStart()
        ' configFileName points at a temporary file, so the saved placement stays out of the real
        ' configuration, and the file is deleted at the end.
        configFileName = IO.Path.GetTempFileName()
        Login()
        bLoginSuccessful = True
        ' The window TrayApp runs and ExitApp saves.
        Dim main As frmMain = GetType(TrayApp).GetField("frmMain1", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing)
        main.Show()
        ' The window is moved and resized, for example 20 right, 10 down, 60 wider and 40 taller,
        ' so the saved bounds differ from where it opened.
        main.Bounds = New Drawing.Rectangle(main.Left + 20, main.Top + 10, main.Width + 60, main.Height + 40)
        Dim saved = main.Bounds
        main.mnuFileExit.PerformClick()
        ' DoEvents lets messages left by the exit run before IsDisposed is checked.
        Application.DoEvents()
        Assert.True(main.IsDisposed)
        ' A new frmMain takes its bounds from the saved configuration when shown, so they must
        ' equal the bounds before exit.
        Using again As New frmMain
            again.Show()
            Assert.Equal(saved, again.Bounds)
        End Using
        IO.File.Delete(configFileName)
    End Sub
End Class
