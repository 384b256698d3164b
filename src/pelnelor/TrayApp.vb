' Runs the program from the system tray and keeps only one copy alive. Main tries to open a named
' semaphore: if another copy already holds it, this copy releases it and quits. Otherwise it
' creates the semaphore and starts a thread that waits on it and shows the existing window, so
' starting the program again brings that window forward. Main then builds file paths, sets up the
' tray icon and its menu, and runs the main form. The tray menu and double-click lead to
' ActivateMainForm or ExitApp, and the exit paths save settings through the form and put back the
' system cursor that Main replaced.
Option Explicit On
Imports System.Threading
Imports System.Reflection
Imports System.ComponentModel
Imports System.Resources

Public Module TrayApp

    Private sOpen As String = rm.GetString("TrayIconOpenMenu")
    Private sExit As String = rm.GetString("TrayIconExitMenu")
    Private sText As String = rm.GetString("TrayIconText")

    ''' <summary>
    ''' Command-line argument that GetCommandLineParameters compares against each argument as a
    ''' whole string, not as a prefix.
    ''' </summary>
    Const STARTBOTH As String = "f"

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below can bind the tray icon's double-click and
    ''' mouse-down events.
    ''' </summary>
    Private WithEvents AppIcon As New NotifyIcon
    Private SysTrayMenu As New ContextMenu
    Private WithEvents mnuOpenMEServer As New MenuItem(sOpen)
    Private WithEvents mnuExitApp As New MenuItem(sExit)

    ''' <summary>
    ''' Shared by Main, ShowWindowThread and ExitApp; it has an initial count of 0 and a maximum of
    ''' 1.
    ''' </summary>
    Private semaphoreShowWindow As Semaphore
    Private threadShowWindow As Thread

    ''' <summary>
    ''' The single form instance that ActivateMainForm and ShowWindowThread act on; the exit methods
    ''' set it to Nothing, so later users must test it first.
    ''' </summary>
    Private frmMain1 As New frmMain
    Private bStartBoth As Boolean

    ''' <summary>
    ''' 32 Main
    ''' 32    Access type:         Public
    ''' 32    Description:	    Entry point of the application
    ''' 32    Returns:			Nothing
    ''' 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Main()
        Try
            Try
                ' OpenExisting succeeds only while another copy holds the semaphore. The Release
                ' wakes that copy's ShowWindowThread, which brings its window forward, and then
                ' this copy ends.
                semaphoreShowWindow =
                    Semaphore.OpenExisting("Contoso Exchange Server Manager ShowWindow")
                semaphoreShowWindow.Release()
                Application.Exit()
                Exit Sub
            Catch Exc As WaitHandleCannotBeOpenedException
                Dim bCreatedNew As Boolean
                ' With a count of 0, WaitOne in ShowWindowThread blocks until another copy calls
                ' Release. If the count is already at its maximum of 1, that copy's Release throws
                ' and its general Catch makes it exit anyway.
                semaphoreShowWindow = New Semaphore(0, 1, "Contoso Exchange Server Manager ShowWindow", bCreatedNew)
                ' Another copy created it since the check above: it is signalled, and this copy quits.
                If Not bCreatedNew Then
                    semaphoreShowWindow.Release()
                    Application.Exit()
                    Exit Sub
                End If
                ' Starts the waiting thread before any form is shown; ExitApp aborts it, because
                ' its loop never ends by itself.
                threadShowWindow = New Thread(New ThreadStart(AddressOf ShowWindowThread))
                threadShowWindow.Start()
                ' Sleep(0) gives up the rest of the time slice, so the new thread gets a chance to
                ' start.
                Thread.Sleep(0)
            Catch Exc As Exception
                Application.Exit()
                Exit Sub
            End Try
            ' Each file name first gets its date tag and extension, then the application folder in
            ' front. The folder is given a trailing backslash first, so "C:\App" becomes "C:\App\"
            ' before it is joined.
            AddDateTagToString(sLogFile)
            sLogFile = sLogFile + sLogFileExt
            AddDateTagToString(sDebugFile)
            sDebugFile = sDebugFile + ".txt"
            If Not sAppPath.Substring(sAppPath.Length - 1) = "\" Then
                sAppPath = sAppPath + "\"
            End If
            sHelpFile = sAppPath + sHelpFile
            sDebugFile = sAppPath + sDebugFile
            sLogFile = sAppPath + sLogFile
            Dim rm As New ResourceManager("pelnelor.Resource", System.Reflection.Assembly.GetExecutingAssembly())
            AppIcon.Icon = CType(rm.GetObject("AppIcon"), System.Drawing.Icon)
            AppIcon.Text = sText
            SysTrayMenu.MenuItems.Add(mnuOpenMEServer)
            SysTrayMenu.MenuItems.Add(mnuExitApp)
            AppIcon.ContextMenu = SysTrayMenu
            AppIcon.Visible = True

            GetCommandLineParameters()

            iOSType = GetOSType()

            bStartBoth = True
            If bStartBoth Then
                ' The result of 1 is recorded in bCursorIsAppStart, so the exit methods put back
                ' the arrow under the same cursor id only when this replacement worked.
                Dim iSetCursorResult As Integer = _
                    SetSystemCursor( _
                        Cursors.AppStarting.Handle.ToInt32(), 32512)
                If iSetCursorResult = 1 Then
                    bCursorIsAppStart = True
                End If
                ' The message loop ends when frmMain1 closes, which ExitApp does.
                Application.Run(frmMain1)
            Else
                Application.Run()
            End If
        Catch Exc As Exception
            MsgBox(sExceptIn + "Sub Main: " + Exc.Message, , sMainFormTitle)
        Finally
        End Try
    End Sub
    Private Sub mnuExitApp_Click( _
        ByVal sender As System.Object, ByVal e As System.EventArgs _
    ) Handles mnuExitApp.Click
        ExitApp()
    End Sub
    ''' <summary>
    ''' 247 ExitApp
    ''' 247     Access type:         Public
    ''' 247     Description:        Terminate this program
    ''' 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ExitApp()
        ' The thread is stopped before the form goes away, so it cannot Invoke on a form that is
        ' closing.
        If threadShowWindow IsNot Nothing Then threadShowWindow.Abort()
        If semaphoreShowWindow IsNot Nothing Then semaphoreShowWindow.Close()

        ' While the About dialog is open, this returns without closing the form or the
        ' application.
        If bAboutDlgOpen Then Exit Sub
        If frmMain1 IsNot Nothing Then
            ' Settings are saved before Close, and bClosingFromTray is already True while the form
            ' closes.
            frmMain1.SetConfigSettings()
            bClosingFromTray = True
            frmMain1.Close()
            frmMain1 = Nothing
        End If
        AppIcon.Icon = Nothing
        ' Takes the icon out of the tray now: under Mono an icon still shown when the process
        ' ends is removed by its finalizer after the display is gone, which aborts the process.
        AppIcon.Visible = False
        ' The flag is cleared only when SetSystemCursor returns 1, so a failed restore leaves it
        ' set.
        If bCursorIsAppStart Then
            Dim iSetCursorResult As Integer
            ' Every system gets the arrow handle back.
            If iOSType = OSType.Win98 Then
                iSetCursorResult = _
                    SetSystemCursor( _
                        Cursors.Arrow.Handle.ToInt32(), 32512)
            Else
                iSetCursorResult = _
                    SetSystemCursor( _
                        Cursors.Arrow.Handle.ToInt32(), 32512)
            End If
            If iSetCursorResult = 1 Then
                bCursorIsAppStart = False
            End If
        End If
        Application.Exit()
    End Sub
    ''' <summary>
    ''' 32 ExitAppBySystemShutDown
    ''' 32    Access type:         Public
    ''' 32    Description:        Terminate this program when the system shuts down
    ''' 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ExitAppBySystemShutDown()
        ' Only saves settings and puts back the cursor. It does not close the form, stop the
        ' thread, hide the icon or call Application.Exit.
        If frmMain1 IsNot Nothing Then
            frmMain1.SetConfigSettings()
            frmMain1 = Nothing
        End If
        AppIcon.Icon = Nothing
        If bCursorIsAppStart Then
            Dim iSetCursorResult As Integer
            If iOSType = OSType.Win98 Then
                iSetCursorResult = _
                    SetSystemCursor( _
                        Cursors.Arrow.Handle.ToInt32(), 32512)
            Else
                iSetCursorResult = _
                    SetSystemCursor( _
                        Cursors.Arrow.Handle.ToInt32(), 32512)
            End If
            If iSetCursorResult = 1 Then
                bCursorIsAppStart = False
            End If
        End If
    End Sub
    Private Sub mnuOpenMEServer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuOpenMEServer.Click
    End Sub

    Private Sub OpenMainForm(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpenMEServer.Click, AppIcon.DoubleClick
        ActivateMainForm()
    End Sub
    ''' <summary>
    ''' 274 ActivateMainForm
    ''' 274     Access type:        Public
    ''' 274     Description:        this method activates the main meserver form
    ''' 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ActivateMainForm()
        ' A minimized window is set back to Normal first, because Show and Activate leave its size
        ' state as it is.
        If frmMain1.WindowState = FormWindowState.Minimized Then
            frmMain1.WindowState = FormWindowState.Normal
        End If
        frmMain1.Show()
        frmMain1.Activate()
    End Sub

    ''' <summary>
    ''' MouseDown runs before the context menu opens, so the enabled states match the current
    ''' state. The open item is disabled only while running.
    ''' </summary>
    Private Sub CheckExit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles AppIcon.MouseDown
        ' Open is enabled on each click and disabled only while MEServerRunning. Exit is enabled
        ' in the offline, test, completely-off and running states, and disabled while starting and
        ' in any other state.
        mnuOpenMEServer.Enabled = True
        If (iCurrentState = States.AllOffline) Or (iCurrentState = States.TestState) Or (iCurrentState = States.CompletelyOff) Then
            mnuExitApp.Enabled = True
        ElseIf iCurrentState = States.MEServerStarting Then
            mnuExitApp.Enabled = False
        ElseIf iCurrentState = States.MEServerRunning Then
            mnuOpenMEServer.Enabled = False
            mnuExitApp.Enabled = True
        Else
            mnuExitApp.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' 280 ShowWindowThread
    ''' 280     Access type:        Public
    ''' 280     Description:        This thread waits for the signal to show the main window
    ''' 280     Returns:            Nothing
    ''' 
    ''' </summary>
    ''' <remarks></remarks>
    Sub ShowWindowThread()
        ' Invoke runs ActivateMainForm on the form's own UI thread, since this worker thread
        ' cannot use the form's controls directly. Each Release from another copy gives one pass
        ' of the loop.
        Dim activateDelegate As New MethodInvoker(AddressOf ActivateMainForm)
        Do
            semaphoreShowWindow.WaitOne()
            ' ExitApp sets frmMain1 to Nothing, so the form is checked before each Invoke.
            If Not frmMain1 Is Nothing Then
                frmMain1.Invoke(activateDelegate)
            End If
        Loop
    End Sub

    Private Function PrevInstance() As Boolean
        ' Returns True when more than one process has this program's process name; otherwise it
        ' reaches the end of the function and returns False.
        If System.Diagnostics.Process.GetProcessesByName( _
            System.Diagnostics.Process.GetCurrentProcess.ProcessName).Length > 1 Then
            Return True
        End If
    End Function

    Private Sub GetCommandLineParameters()
        Dim iCount As Integer

        Dim arrParams As String() = System.Environment.GetCommandLineArgs()
        ' Starts at 1 because element 0 is the program itself; with no arguments, UBound is 0 and
        ' the loop is skipped.
        For iCount = 1 To UBound(arrParams)
            If arrParams(iCount).ToString = STARTBOTH Then
                bStartBoth = True
            End If
        Next iCount
    End Sub

    Private Function GetOSType() As Integer
        'Win Server 2003 is version 5.2
        'Win XP is 5.1
        'Win2000 is 5.0
        Dim iMajorVersion As Integer = System.Environment.OSVersion.Version.Major
        Dim iMinorVersion As Integer = System.Environment.OSVersion.Version.Minor
        ' On NT, 5.0 maps to Win2000, while 5.1 and every later version map to WinXP_Vista. On
        ' other platforms, 4.90 maps to WinMe, 4.10 to Win98, and 4.0 to Win95.
        If System.Environment.OSVersion.Platform = PlatformID.Win32NT Then
            If iMajorVersion <= 4 Then
                Return OSType.WinNT
            ElseIf (iMajorVersion = 5 And iMinorVersion = 0) Then
                Return OSType.Win2000
            Else
                Return OSType.WinXP_Vista
            End If
        Else
            'Win 9x
            If iMajorVersion > 4 Or (iMajorVersion = 4 And iMinorVersion >= 90) Then
                Return OSType.WinMe
            ElseIf iMajorVersion = 4 And iMinorVersion >= 10 And iMinorVersion < 90 Then
                Return OSType.Win98
            Else
                Return OSType.Win95
            End If
        End If
    End Function
End Module
