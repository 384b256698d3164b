''' <summary>
''' Gives the client forms one shared module. It holds constants for help topics, preferences,
''' states and transport types, and process-wide fields such as the COM server object maxE and the
''' login it uses. It also holds file-logging helpers, two time-text helpers, and one thin wrapper
''' function per server call. A caller assigns maxE and then calls LoginW; only a zero result stores
''' iLoginId, sUserId and sUserPassword, which the later wrappers pass back to the server. Each
''' integer-returning wrapper seeds its result with VARIABLE_INTEGER_INITIALVALUE, makes one call,
''' catches any exception and returns the server's code, so a caller can tell a call that never
''' returned from a real code. Failures go through LogException or LogComFnctError into PrintToLog,
''' which appends a line to a relatively named file and may also show a message box.
''' </summary>
Module Module1

    ''' <summary>
    ''' Help command and navigation-tab values. The TB_ ones are typed Short, while the untyped
    ''' constants take Integer from their literals.
    ''' </summary>
    Public Const HELP_CONTENTS = 3
    Public Const HELP_CONTEXT = 1
    Public Const HELP_KEY = &H101
    Public Const HELP_TAB = &HF
    Public Const TB_CONTENTS As Short = 0
    Public Const TB_INDEX As Short = -2
    Public Const TB_FIND As Short = -1

    ''' <summary>
    ''' Identifiers for per-dialog help topics. The values are neither ordered nor contiguous, so
    ''' each must be used by its name and none can be computed from another.
    ''' </summary>
    Public Const HELP_CONNECTED_SITES_DLG = 32
    Public Const HELP_IMPORT_LID_DLG = 307
    Public Const HELP_MAXEX_MAIN_WINDOW = 300
    Public Const HELP_ABMAINTENANCE_DLG = 150
    Public Const HELP_ABVERIFICATION_DLG = 350
    Public Const HELP_LOGGING_PREF_DLG = 110
    Public Const HELP_TIMING_PREF_DLG = 100
    Public Const HELP_EMAIL_PREF_DLG = 70
    Public Const HELP_SYNCH_ABFOLDER_DLG = 310
    Public Const HELP_SYNCED_FOLDERS_DLG = 101
    Public Const HELP_FTP_CONNECT_DLG = 131913
    Public Const HELP_HTTP_CONNECT_DLG = 131914
    Public Const HELP_FTP_TEST_DLG = 501
    Public Const HELP_TRANS_PROP_DLG = 500
    Public Const HELP_AB_VERIFY_OUTCOME_DLG = 103
    Public Const HELP_VERIFICATION_TYPE_DLG = 102
    Public Const HELP_SELECT_AB_DLG = 502
    Public Const HELP_PROCESS_AB_DLG = 503

    'define e-mail client that we will default to
    Public Const EMPREF_MSMAIL_OUTLOOK = 0
    Public Const EMPREF_MSMAIL_OUTLOOKEXPRESS = 1
    Public Const EMPREF_MSEXCS = 2
    ''' <summary>
    ''' The client choices otherwise run from 0 to 7, with EMPREF_OFFOLD alone at -1, so a range
    ''' check written as 0 to 7 would reject that choice.
    ''' </summary>
    Public Const EMPREF_OFFOLD = -1
    Public Const EMPREF_LTMAIL = 3
    Public Const EMPREF_LTNOTE = 4
    Public Const EMPREF_LTCCML = 5
    Public Const EMPREF_NOVGRW = 6
    Public Const EMPREF_OTHER = 7


    'logging preference constants
    Public Const LGPREF_LOGLEV_LOW = 0
    Public Const LGPREF_LOGLEV_MED = 1
    Public Const LGPREF_LOGLEV_HIGH = 2

    ''' <summary>
    ''' Summary frequencies reuse 0 to 2, the same numbers as the log levels above, so a bare
    ''' integer cannot show which of the two groups it came from.
    ''' </summary>
    Public Const LGPREF_SUMFRQ_EVPCK = 0
    Public Const LGPREF_SUMFRQ_EVSITE = 1
    Public Const LGPREF_SUMFRQ_EVPSES = 2

    ''' <summary>
    ''' Processing types start at 1, so a zero Integer, the default before anything is read, matches
    ''' none of them.
    ''' </summary>
    Public Const PRSTYP_MANUAL = 1
    Public Const PRSTYP_SIMULT = 2
    Public Const PRSTYP_INDEPT = 3

    ''' <summary>
    ''' Days run from Monday 1 to Sunday 7, unlike the .NET DayOfWeek enumeration, where Sunday is 0
    ''' and Monday is 1. Converting from DayOfWeek needs Sunday mapped from 0 to 7, while Monday to
    ''' Saturday carry over unchanged.
    ''' </summary>
    Public Const DAY_MONDAY = 1
    Public Const DAY_TUESDAY = 2
    Public Const DAY_WEDNESDAY = 3
    Public Const DAY_THURSDAY = 4
    Public Const DAY_FRIDAY = 5
    Public Const DAY_SATURDAY = 6
    Public Const DAY_SUNDAY = 7

    ''' <summary>
    ''' Several source values equal the CURRENTSTATE_ value of a related state: 4 synchronizing, 5
    ''' address book maintenance, 6 importing the initial list, and 2 with paused. However, 7 and 10
    ''' equal CURRENTSTATE_ALIVE and CURRENTSTATE_ABVERIFICATION, so a source number should be
    ''' compared only with EVENT_CURRENTSTATE_SOURCE_ constants.
    ''' </summary>
    Public Const EVENT_CURRENTSTATE_SOURCE_SYNCHRONIZING = 4
    Public Const EVENT_CURRENTSTATE_SOURCE_PAUSING = 2
    Public Const EVENT_CURRENTSTATE_SOURCE_RESUMING = 22
    Public Const EVENT_CURRENTSTATE_SOURCE_IMPORTINGLISTINITDIST = 6
    Public Const EVENT_CURRENTSTATE_SOURCE_ABMAINT = 5
    Public Const EVENT_CURRENTSTATE_SOURCE_IMPORTINGPACKET = 7
    Public Const EVENT_CURRENTSTATE_SOURCE_DIRECTCALLTOGETCURRENTSTATEFUNCTION = 10
    Public Const EVENT_CURRENTSTATE_SOURCE_UNKNOWN = -1


    ''' <summary>
    ''' State values are contiguous from 0 to 10.
    ''' </summary>
    Public Const CURRENTSTATE_INITIALIZING = 0
    Public Const CURRENTSTATE_IDLE = 1
    Public Const CURRENTSTATE_PAUSED = 2
    Public Const CURRENTSTATE_SHUTDOWN = 3
    Public Const CURRENTSTATE_SYNCHRONIZING = 4
    Public Const CURRENTSTATE_ABMAINTENANCE = 5
    Public Const CURRENTSTATE_IMPORTINITIALLIST = 6
    Public Const CURRENTSTATE_ALIVE = 7
    Public Const CURRENTSTATE_MESSAGEBOX = 8
    Public Const CURRENTSTATE_INITIALIZING_MESSAGEBOX = 9
    Public Const CURRENTSTATE_ABVERIFICATION = 10


    'added these to fix the initial integer value caused by clients that are not connected. if the number changed from the 
    'original value, we're connected and ITS OK TO CONTINUE!!!
    Public Const VARIABLE_INTEGER_INITIALVALUE = 123321
    ''' <summary>
    ''' The source reads as unknown until something assigns it.
    ''' </summary>
    Public iCurrentStateSource As Integer = EVENT_CURRENTSTATE_SOURCE_UNKNOWN
    ''' <summary>
    ''' Starts at the sentinel, which is no CURRENTSTATE_ value, so until a real state is stored
    ''' here every comparison with those constants is false.
    ''' </summary>
    Public iCurrentState As Integer = VARIABLE_INTEGER_INITIALVALUE
    'end of new constants

    'consts to use for TransportAddress's ConnectedSites Types
    Public Const CONNECTEDSITES_TRNSP_FTP = 5
    ''' <summary>
    ''' Transport type values are 4, 5, 7 and, just below, 8 for HTTP. There is no 6, so they cannot
    ''' be treated as a continuous range.
    ''' </summary>
    Public Const CONNECTEDSITES_TRNSP_FTP2 = 7
    Public Const CONNECTEDSITES_TRNSP_NTWRK = 4

    'consts to use for TransportAddress's ConnectedSites Direction
    Public Const CONNECTEDSITES_TRNSP_HTTP = 8
    ''' <summary>
    ''' Direction is a two-valued code: 0 for outgoing and 1 for incoming.
    ''' </summary>
    Public Const CONNECTEDSITES_DIRECTION_OUTGOING = 0
    Public Const CONNECTEDSITES_DIRECTION_INCOMING = 1

    'for password validation
    Public Const ERROR_INVALIDUSERPASSWORD = 1
    Public Const OS_TYPE_NT4 = 1
    Public Const OS_TYPE_W98 = 2
    Public Const OS_TYPE_W95 = 3
    Public Const OS_TYPE_WMe = 4
    Public Const OS_TYPE_W2000 = 5
    Public Const OS_TYPE_WXP = 6
    'end of new stuff for password validation...

    Public bSameMachineAsService As Boolean
    Public bCursorIsAppStart As Boolean
    ''' <summary>
    ''' The COM server object the wrappers call. It is Nothing until assigned, so a wrapper called
    ''' before then raises NullReferenceException inside its Try; that exception is caught, logged
    ''' and shown, and an integer wrapper returns the sentinel.
    ''' </summary>
    Public maxE As MaxExchSvrLib.MaxExchSvr
    Public sHelpFile As String = "maxpeer_CS.chm"

    Public sMasterPassword As String
    Public iVerificationOptions As Integer
    ''' <summary>
    ''' Zero until LoginW succeeds. Every wrapper except LoginW and GetCurrentStateW passes it as
    ''' the first argument, so those calls carry 0 if made before a successful login.
    ''' </summary>
    Public iLoginId As Integer
    Public bServerReady As Boolean
    Public bDebugLog As Boolean
    Public iOSType As Integer


    Public bAboutDlgOpen As Boolean
    '[MaxE24CL]
    Public sUserId As String
    Public sUserPassword As String

    ''' <summary>
    ''' Win32 SetSystemCursor from user32, which replaces the system cursor identified by id with
    ''' the cursor handle hcur; a nonzero return means success. Both arguments are declared as
    ''' 32-bit Integer.
    ''' </summary>
    Public Declare Ansi Function SetSystemCursor Lib "user32" (ByVal hcur As Integer, ByVal id As Integer) As Integer

    '[maxCSFSNC]
    Public rm As New System.Resources.ResourceManager("pelnelor.MaxExRs", _
        System.Reflection.Assembly.GetExecutingAssembly)

    ''' <summary>
    ''' Read when the module's fields are first initialized. Application.StartupPath is the folder
    ''' holding the executable and does not follow later changes to the current directory.
    ''' </summary>
    Public sAppPath As String = Application.StartupPath
    ''' <summary>
    ''' The full executable path with ".cnfg" appended, so "app.exe" yields "app.exe.cnfg" in the
    ''' same folder.
    ''' </summary>
    Public configFileName As String = Application.ExecutablePath & ".cnfg"

    'debug logging info
    Public sDebugFile As String = "DbgLog"

    'log file info
    Public sLogFile As String = "MaxeGlog"
    Public sLogFileExt As String = ".txt"

    'common resources
    Public sErrIn As String = rm.GetString("ErrIn")
    ''' <summary>
    ''' These strings, like sErrIn above, are looked up through rm when the module is initialized.
    ''' Field initializers run in declaration order, so rm must stay declared above them. A missing
    ''' resource key makes GetString return Nothing, which leaves the field Nothing.
    ''' </summary>
    Public sExceptIn As String = rm.GetString("ExcIn")
    ''' <summary>
    ''' Private, and used only by PrintToLog's failure box, since a failure to write the log cannot
    ''' be reported through the log itself.
    ''' </summary>
    Private sErrPrintToLog As String = rm.GetString("ErrPrintToLog")
    Public sFunctionErr As String = rm.GetString("FnctErr")
    Public sFunctionErrIn As String = rm.GetString("FnctErrIn")
    Public sNoSvrResponse As String = rm.GetString("MsgNoSvrResponse")
    ''' <summary>
    ''' Also serves as the caption of PrintToLog's failure box.
    ''' </summary>
    Public sMainFormTitle As String = rm.GetString("MESvrTitle")
    Public bClosingFromTray As Boolean = False


    Public bLoginSuccessful As Boolean = False
    Public iNumOfMainFormInstances As Integer = 0
    Public bOnce As Boolean = False

    Public sTestFtpAddress As String = ""
    Public sTestFtpAddress2 As String = ""
    Public sTestFtpAddressBookId As String = ""
    Public sTestFtpPwd As String = ""
    ''' <summary>
    ''' Defaults to 21, the standard FTP control port.
    ''' </summary>
    Public lTestFtpMainPort As Integer = 21

    'Error log writing subs...

    'Purpose: Write to error log that pertains to function that
    '   makes calls to MaxExch component
    'Input parameters: 1) Function that returned an error
    '                  2) Value returned to the client program
    Sub LogComFnctError(ByRef iRet As Integer, ByRef sFnct As String, Optional ByVal bMsgBox As Boolean = False)
        Dim sMsg As String

        ' The file line adds a timestamp from Now in the current culture's format. For iRet 5 and
        ' sFnct "SyncW" it reads the timestamp followed by ":  COM function SyncW returned error:
        ' 5". The wrappers never pass bMsgBox, so their codes reach only the file.
        sMsg = Now() & ":  COM function " & sFnct & " returned error: " & iRet
        PrintToLog(sMsg, False)
        If bMsgBox Then
            'errors that happen from ShowHistoryDlg() method should not be displayed over dialog
            MsgBox(":  COM function " & sFnct & " returned error: " & iRet)
        End If

    End Sub
    'Purpose: Write to error log that pertains to an exception
    '   error raised from try catch block
    'Input parameters: 1) message indicating an exception happened
    '                  2) function where exception happened
    Sub LogException(ByRef sMsg As String, ByRef sFnct As String, Optional ByVal bMsgBox As Boolean = True)
        Dim sErrMsg As String

        ' bMsgBox defaults to True here, and the wrappers call this with two arguments. Each
        ' exception caught in a wrapper therefore writes a file line and also shows a modal box
        ' that blocks until it is dismissed.
        sErrMsg = Now() & ": Exception in " & sFnct & " returned string: " & sMsg
        PrintToLog(sErrMsg, False)
        If bMsgBox Then
            'errors that happen from ShowHistoryDlg() method should not be displayed over dialog
            MsgBox(": Exception in " & sFnct & " returned string: " & sMsg)
        End If
    End Sub
    ''' <summary>
    ''' Writes the text to the main log exactly as given, with no timestamp added.
    ''' </summary>
    Sub LogMessage(ByRef sMsg As String)
        PrintToLog(sMsg, False)
    End Sub

    ''' <summary>
    ''' Writes to the debug file whether or not bDebugLog is set; any check of that flag has to
    ''' happen at the caller.
    ''' </summary>
    Sub DebugTestPrint(ByRef sMsg As String)
        PrintToLog(sMsg, True)
    End Sub

    ''' <summary>
    ''' Appends day, month and year without zero padding: day 5 and month 3 give "-5-3-" followed by
    ''' the year. The string is ByRef, so the caller's own variable is changed.
    ''' </summary>
    Sub AddDateTagToString(ByRef sStr As String)
        sStr = sStr & "-" & Today.Day & "-" & Today.Month & "-" & Today.Year
    End Sub

    ''' <summary>
    ''' sFile is a bare name with no folder or extension, so the file is created in the process's
    ''' current directory, which can differ from sAppPath.
    ''' </summary>
    Sub PrintToLog(ByRef sMsg As String, ByVal bDebug As Boolean)
        Dim fileStrm As System.IO.FileStream = Nothing
        Dim errLogWrite As System.IO.StreamWriter
        Dim sFile As String

        If bDebug Then
            sFile = sDebugFile
        Else
            sFile = sLogFile
        End If
        ' OpenOrCreate with write access keeps any existing content and starts at offset 0. The
        ' Seek to the end inside this block is what makes each call append; without it, a new line
        ' would overwrite the start of the file. The constructor's default sharing lets others
        ' read but not write, so if another write handle is already open the constructor throws.
        Try
            'create and/or open the error log file
            fileStrm = New System.IO.FileStream(sFile, System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.Write)

            'use a stream writer to write data to the file
            errLogWrite = New System.IO.StreamWriter(fileStrm)

            'set the insertion point to end of file
            errLogWrite.BaseStream.Seek(0, System.IO.SeekOrigin.End)

            ' Write to the file.
            errLogWrite.WriteLine(sMsg)

            'flush the buffer
            errLogWrite.Flush()

            'close file
            errLogWrite.Close()
            ' Closing the writer already closes the underlying stream; closing the FileStream
            ' again has no further effect.
            fileStrm.Close()

        Catch ex As Exception
            ' Reports through a message box instead of the log, since writing the log is what
            ' failed; the line that was to be logged is not kept anywhere.
            MsgBox(sErrPrintToLog & ": " & ex.Message, , sMainFormTitle)
        Finally
            ' Runs on both the success and exception paths, so the file handle is released even
            ' when the writer fails. Text still buffered in a writer that was never closed is not
            ' written.
            If fileStrm IsNot Nothing Then fileStrm.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Str puts a leading space before non-negative numbers, which Trim removes. Minutes below 10
    ''' get a leading zero, hours never do: 9 and 5 give "9:05", while 14 and 30 give "14:30".
    ''' GetTimes parses this form back into numbers.
    ''' </summary>
    Function GetFormatedString(ByVal iHour As Integer, ByVal iMin As Integer) As String

        If iMin < 10 Then
            GetFormatedString = Trim(Str(iHour)) & ":" & "0" & Trim(Str(iMin))
        Else
            GetFormatedString = Trim(Str(iHour)) & ":" & Trim(Str(iMin))
        End If

    End Function

    Sub GetTimes(ByRef iHour As Integer, ByRef iMin As Integer, ByVal sStr As String)
        Dim iIndex As Integer

        ' The colon's position decides how many leading characters form the hour; minutes are
        ' always the last two characters. For example, "9:05" has its colon at index 1, giving
        ' hour 9 and minute 5.
        iIndex = sStr.IndexOf(":")
        ' With no colon, as in "0930", the first two characters give hour 9 and the last two give
        ' minute 30. The branch for a colon at index 2, as in "09:30", and the final Else read the
        ' string the same way.
        If iIndex = -1 Then
            iHour = CType(sStr.Substring(0, 2), Integer)
            iMin = CType(sStr.Substring(sStr.Length - 2), Integer)
        ElseIf iIndex = 2 Then
            iHour = CType(sStr.Substring(0, 2), Integer)
            iMin = CType(sStr.Substring(sStr.Length - 2), Integer)
        ElseIf iIndex = 1 Then
            iHour = CType(sStr.Substring(0, 1), Integer)
            iMin = CType(sStr.Substring(sStr.Length - 2), Integer)
        ElseIf iIndex = 0 Then
            iHour = 0
            iMin = CType(sStr.Substring(sStr.Length - 2), Integer)
        Else
            ' A colon further right, as in "123:45", still reads only the first two characters,
            ' giving hour 12 and minute 45. Input shorter than two characters makes Substring
            ' throw, and non-digit text makes the conversion throw; neither exception is caught
            ' here.
            iHour = CType(sStr.Substring(0, 2), Integer)
            iMin = CType(sStr.Substring(sStr.Length - 2), Integer)
        End If

    End Sub

    ''' <summary>
    ''' Logs in with the given credentials. Only on a zero result does it keep the user, password
    ''' and login id in the module fields the later wrappers use; the server's code is returned
    ''' either way.
    ''' </summary>
    Function LoginW(ByRef sUser As String, ByRef sPsw As String) As Integer
        Dim tmpLoginId As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE
        Try
            ' The id is read into a local variable first, so a failed attempt leaves the previous
            ' iLoginId in place.
            iRes = maxE.Login(sUser, sPsw, tmpLoginId)
            If iRes = 0 Then
                sUserId = sUser
                sUserPassword = sPsw
                iLoginId = tmpLoginId
            End If
        Catch ex As Exception
            LogException(ex.Message, "LoginW")
        Finally
            ' Unlike most wrappers, this skips the sentinel, so an exception during login produces
            ' only the exception line and box, with no second code line.
            If iRes <> 0 And iRes <> VARIABLE_INTEGER_INITIALVALUE Then
                LogComFnctError(iRes, "LoginW")
            End If
        End Try
        LoginW = iRes

    End Function

    ''' <summary>
    ''' Returns the server's code and leaves the server's value in sPath. Like the wrappers below
    ''' it, it returns the sentinel if the call threw.
    ''' </summary>
    Function GetLogFilePathW(ByRef sPath As String) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE
        Try
            iRes = maxE.GetLogFilePath(iLoginId, sPath)
        Catch ex As Exception
            LogException(ex.Message, "GetLogFilePathW")
        Finally
            ' Finally runs on both paths. After an exception iRes still holds the sentinel, so a
            ' second line reporting that value follows the exception line; the same pattern
            ' repeats in the wrappers below.
            If iRes <> 0 Then
                LogComFnctError(iRes, "GetLogFilePathW")
            End If
        End Try
        GetLogFilePathW = iRes
    End Function

    Function GetMachineNameW(ByRef sName As String) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE
        Try
            ' The machine name comes back through the ByRef sName.
            iRes = maxE.GetMachineName(iLoginId, sName)
        Catch ex As Exception
            LogException(ex.Message, "GetMachineNameW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "GetMachineNameW")
            End If
        End Try
        GetMachineNameW = iRes
    End Function


    Function GetAliveIntervalW(ByRef lInterval As Long) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE
        Try
            ' Fills lInterval from the server's GetIsRunningTimeout method; lInterval is a 64-bit
            ' Long, unlike the Integer outputs elsewhere.
            iRes = maxE.GetIsRunningTimeout(iLoginId, lInterval)
        Catch ex As Exception
            LogException(ex.Message, "GetAliveIntervalW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "GetAliveIntervalW")
            End If
        End Try
        GetAliveIntervalW = iRes
    End Function

    Function GetProcessRefreshOnlyW(ByRef bRefrOnly As Boolean) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE
        Try
            ' The flag comes back through the ByRef bRefrOnly and is only meaningful when the
            ' result is 0.
            iRes = maxE.GetProcessRefreshOnly(iLoginId, bRefrOnly)
        Catch ex As Exception
            LogException(ex.Message, "GetProcessRefreshOnlyW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "GetProcessRefreshOnlyW")
            End If
        End Try
        GetProcessRefreshOnlyW = iRes
    End Function

    Function GetSynchronizedAddressBookW(ByRef sAddressBook As String, ByRef sSncAB As String, ByRef sSncDb As String, ByRef iSncABID As Integer, ByRef sSncAddr As String, ByRef sSncRems As String) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE
        Try
            ' All six arguments after the login id are ByRef and passed in the server method's
            ' order, so the caller's variables receive whatever the server returns in them.
            iRes = maxE.GetSynchronizedAddressBookInfo(iLoginId, sAddressBook, sSncAB, sSncDb, iSncABID, sSncAddr, sSncRems)
        Catch ex As Exception
            LogException(ex.Message, "GetSynchronizedAddressBookW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "GetSynchronizedAddressBookW")
            End If
        End Try
        GetSynchronizedAddressBookW = iRes

    End Function

    Function SetProcessRefreshOnlyW(ByRef bRefrOnly As Boolean) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE
        Try
            ' The flag is passed ByRef, so any value the server writes back reaches the caller's
            ' variable, even in a setter.
            iRes = maxE.SetProcessRefreshOnly(iLoginId, bRefrOnly)
        Catch ex As Exception
            LogException(ex.Message, "SetProcessRefreshOnlyW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "SetProcessRefreshOnlyW")
            End If
        End Try
        SetProcessRefreshOnlyW = iRes
    End Function

    Function GetLoggingOptsW(ByRef bSvrActivity As Boolean, _
                             ByRef bPckSummary As Boolean, _
                             ByRef iDetail As Integer, _
                             ByRef iSummaryDetail As Integer) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE
        Try
            ' Uses the same four arguments, in the same order, as SetLoggingOptsW, so one set of
            ' variables can be read, edited and written back.
            iRes = maxE.GetLoggingOpts(iLoginId, bSvrActivity, bPckSummary, iDetail, _
                iSummaryDetail)

        Catch ex As Exception
            LogException(ex.Message, "GetLoggingOptsW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "GetLoggingOptsW")
            End If
        End Try
        GetLoggingOptsW = iRes
    End Function
    Function GetSitesW(ByVal sAddressBook As String, ByRef udtSiteData() As MaxExchSvrLib.SiteData) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE
        Try
            ' The site array is ByRef, so the server can replace the caller's array, including its
            ' length.
            iRes = maxE.GetSites(iLoginId, sAddressBook, udtSiteData)
        Catch ex As Exception
            LogException(ex.Message, "GetSitesW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "GetSitesW")
            End If
        End Try
        GetSitesW = iRes
    End Function
    Function GetConnectedSitesW(ByVal sAddress As String, ByRef udtConnSiteData() As MaxExchSvrLib.ConnectedSiteData) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE
        Try
            ' As with the sites, the connected-site array is ByRef and the server can replace it
            ' whole.
            iRes = maxE.GetConnectedSites(iLoginId, sAddress, udtConnSiteData)
        Catch ex As Exception
            LogException(ex.Message, "GetConnectedSitesW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "GetConnectedSitesW")
            End If
        End Try
        GetConnectedSitesW = iRes
    End Function

    Function GetCurrentStateW(ByRef iCurrState As Integer) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE
        Try
            ' This call passes no iLoginId, so it does not depend on LoginW having stored one.
            iRes = maxE.GetCurrentState(iCurrState)
        Catch ex As Exception
            LogException(ex.Message, "GetCurrentStateW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "GetCurrentStateW")
            End If
        End Try
        GetCurrentStateW = iRes
    End Function

    Function GetFavoritesW(ByVal sAddress As String, ByRef udtFavData() As MaxExchSvrLib.FavoriteData) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE
        Try
            ' The favorites array is ByRef, so the caller's array can be replaced by the server's.
            iRes = maxE.GetFavorites(iLoginId, sAddress, udtFavData)
        Catch ex As Exception
            LogException(ex.Message, "GetFavoritesW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "GetFavoritesW")
            End If
        End Try
        GetFavoritesW = iRes
    End Function
    Function SetLoggingOptsW(ByRef bSvrActivity As Boolean, _
                             ByRef bPckSummary As Boolean, _
                             ByRef iDetail As Integer, _
                             ByRef iSummaryDetail As Integer) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE
        Try
            iRes = maxE.SetLoggingOpts(iLoginId, bSvrActivity, bPckSummary, _
                iDetail, iSummaryDetail)
        Catch ex As Exception
            LogException(ex.Message, "SetLoggingOptsW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "SetLoggingOptsW")
            End If
        End Try
        SetLoggingOptsW = iRes
    End Function

    Function GetEmailTypeW(ByRef iEmailType As Integer, _
         ByRef sLoginId As String, _
         ByRef sPassword As String) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE
        Try
            ' The getter receives the login and password ByRef, while SetEmailTypeW below takes
            ' them ByVal, so the setter never alters the caller's strings.
            iRes = maxE.GetEmailType(iLoginId, iEmailType, sLoginId, sPassword)
        Catch ex As Exception
            LogException(ex.Message, "GetEmailTypeW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "GetEmailTypeW")
            End If
        End Try
        GetEmailTypeW = iRes
    End Function

    Function SetEmailTypeW(ByRef iEmailType As Integer, _
    ByVal sLoginId As String, _
    ByVal sPassword As String) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE
        Try
            ' Only iEmailType is ByRef here; the two strings are copies.
            iRes = maxE.SetEmailType(iLoginId, iEmailType, sLoginId, sPassword)
        Catch ex As Exception
            LogException(ex.Message, "SetEmailTypeW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "SetEmailTypeW")
            End If
        End Try
        SetEmailTypeW = iRes
    End Function


    Function GetAddressBookMaintSchedW(ByRef bABMSchOn As Boolean, _
    ByRef iDayOfWeek As Integer, _
    ByRef iHr As Integer, _
    ByRef iMin As Integer) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE
        Try
            ' Shares its four arguments and their order with SetAddressBookMaintSchedW.
            iRes = maxE.GetAddressBookMaintSched(iLoginId, bABMSchOn, iDayOfWeek, _
            iHr, iMin)
        Catch ex As Exception
            LogException(ex.Message, "GetAddressBookMaintSchedW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "GetAddressBookMaintSchedW")
            End If
        End Try
        GetAddressBookMaintSchedW = iRes
    End Function

    Function SetAddressBookMaintSchedW(ByRef bABMSchOn As Boolean, _
    ByRef iDayOfWeek As Integer, _
    ByRef iHr As Integer, _
    ByRef iMin As Integer) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE
        Try
            iRes = maxE.SetAddressBookMaintSched(iLoginId, bABMSchOn, iDayOfWeek, _
            iHr, iMin)
        Catch ex As Exception
            LogException(ex.Message, "SetAddressBookMaintSchedW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "SetAddressBookMaintSchedW")
            End If
        End Try
        SetAddressBookMaintSchedW = iRes
    End Function

    Function GetAddressBookMaintSettingsW(ByRef bABMaintOnRefresh As Boolean, _
      ByRef bMaintPacs As Boolean, _
      ByRef iSiteId As Integer, _
      ByRef bJustThisSite As Boolean, _
       ByRef bAllowVerifyDRBOnProcess As Boolean, _
      ByRef bVerifyDRBOnProcess As Boolean) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE

        Try
            ' The getter returns six flags and ids, but the setter below takes five:
            ' bAllowVerifyDRBOnProcess is read here and never sent back.
            iRes = maxE.GetAddressBookMaintSettings(iLoginId, bABMaintOnRefresh, bMaintPacs, _
            iSiteId, bJustThisSite, bAllowVerifyDRBOnProcess, bVerifyDRBOnProcess)
        Catch ex As Exception
            LogException(ex.Message, "GetAddressBookMaintSettingsW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "GetAddressBookMaintSettingsW")
            End If
        End Try
        GetAddressBookMaintSettingsW = iRes
    End Function
    Function SetAddressBookMaintSettingsW(ByRef bABMaintOnRefresh As Boolean, _
      ByRef bMaintPacs As Boolean, _
      ByRef iSiteId As Integer, _
      ByRef bJustThisSite As Boolean, _
      ByRef bVerifyDRBOnProcess As Boolean) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE

        Try
            ' Sends five settings; compare the six the getter returns.
            iRes = maxE.SetAddressBookMaintSettings(iLoginId, bABMaintOnRefresh, bMaintPacs, _
            iSiteId, bJustThisSite, bVerifyDRBOnProcess)
        Catch ex As Exception
            LogException(ex.Message, "SetAddressBookMaintSettingsW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "SetAddressBookMaintSettingsW")
            End If
        End Try
        SetAddressBookMaintSettingsW = iRes
    End Function

    Function DoAddressBookMaintenanceW(ByVal sAddress As String, _
      ByRef iSiteTeamId As Integer) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE

        Try
            ' iSiteTeamId is ByRef, so the server can update the caller's variable.
            iRes = maxE.AddressBookMaintenance(iLoginId, sAddress, iSiteTeamId)
        Catch ex As Exception
            LogException(ex.Message, "DoAddressBookMaintenanceW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "DoAddressBookMaintenanceW")
            End If
        End Try
        DoAddressBookMaintenanceW = iRes
    End Function

    ''' <summary>
    ''' Verifies the address book; iOptions as frmVerificationType sets iVerificationOptions (1 verify
    ''' only, 0 verify and recover). sOutcome is the report frmABVerifOutcome shows.
    ''' </summary>
    Function VerifyAddressBookW(ByVal sAddress As String, ByVal iOptions As Integer, ByRef sOutcome As String) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE

        Try
            ' sOutcome is ByRef, so the caller receives the server's text only through that
            ' variable.
            iRes = maxE.VerifyAddressBook(iLoginId, sAddress, iOptions, sOutcome)
        Catch ex As Exception
            LogException(ex.Message, "VerifyAddressBookW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "VerifyAddressBookW")
            End If
        End Try
        VerifyAddressBookW = iRes
    End Function

    Function GetEmailOptsW(ByRef iMaxPckSize As Integer, _
                     ByRef bPartialPckWarn As Boolean, _
                     ByRef b7BitIntFormat As Boolean) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE

        Try
            ' The three email options use the same order as SetEmailOptsW.
            iRes = maxE.GetEmailOpts(iLoginId, iMaxPckSize, bPartialPckWarn, b7BitIntFormat)
        Catch ex As Exception
            LogException(ex.Message, "GetEmailOptsW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "GetEmailOptsW")
            End If
        End Try
        GetEmailOptsW = iRes
    End Function
    Function SetEmailOptsW(ByRef iMaxPckSize As Integer, _
                     ByRef bPartialPckWarn As Boolean, _
                     ByRef b7BitIntFormat As Boolean) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE
        Try
            iRes = maxE.SetEmailOpts(iLoginId, iMaxPckSize, bPartialPckWarn, b7BitIntFormat)
        Catch ex As Exception
            LogException(ex.Message, "SetEmailOptsW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "SetEmailOptsW")
            End If
        End Try
        SetEmailOptsW = iRes
    End Function
    Function GetProcessingTypeW(ByRef iProcessingType As Integer) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE
        Try
            ' The processing type comes back through the ByRef argument; PRSTYP_ constants start
            ' at 1.
            iRes = maxE.GetProcessingType(iLoginId, iProcessingType)
        Catch ex As Exception
            LogException(ex.Message, "GetProcessingTypeW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "GetProcessingTypeW")
            End If
        End Try
        GetProcessingTypeW = iRes
    End Function

    Function GetSyncProcessSchedW(ByRef iHour_PS As Integer, _
       ByRef iMinute_PS As Integer, _
       ByRef iSecond_PS As Integer, _
       ByRef iInterval_PS As Integer, _
       ByRef iUnits_PS As Integer) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE

        Try
            ' Each schedule carries hour, minute, second, interval and units; the transport getter
            ' below has the same shape.
            iRes = maxE.GetSyncProcessSched(iLoginId, iHour_PS, iMinute_PS, _
              iSecond_PS, iInterval_PS, iUnits_PS)
        Catch ex As Exception
            LogException(ex.Message, "GetSyncProcessSchedW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "GetSyncProcessSchedW")
            End If
        End Try
        GetSyncProcessSchedW = iRes
    End Function

    Function GetSyncTransportSchedW(ByRef iHour_TS As Integer, _
        ByRef iMinute_TS As Integer, _
        ByRef iSecond_TS As Integer, _
        ByRef iInterval_TS As Integer, _
        ByRef iUnits_TS As Integer) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE

        Try
            iRes = maxE.GetSyncTransportSched(iLoginId, iHour_TS, iMinute_TS, _
              iSecond_TS, iInterval_TS, iUnits_TS)
        Catch ex As Exception
            LogException(ex.Message, "GetSyncTransportSchedW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "GetSyncTransportSchedW")
            End If
        End Try
        GetSyncTransportSchedW = iRes
    End Function
    Function SetToManualProcessingW() As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE
        Try
            ' Takes only the login id and no schedule values.
            iRes = maxE.SetToManualProcessing(iLoginId)
        Catch ex As Exception
            LogException(ex.Message, "SetToManualProcessingW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "SetToManualProcessingW")
            End If
        End Try
        SetToManualProcessingW = iRes
    End Function

    Function SetSyncProcessSchedW(ByRef iHour_PS As Integer, _
        ByRef iMinute_PS As Integer, _
        ByRef iSecond_PS As Integer, _
        ByRef iInterval_PS As Integer, _
        ByRef iUnits_PS As Integer) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE
        Try
            ' Mirrors GetSyncProcessSchedW argument for argument.
            iRes = maxE.SetSyncProcessSched(iLoginId, iHour_PS, iMinute_PS, _
            iSecond_PS, iInterval_PS, iUnits_PS)
        Catch ex As Exception
            LogException(ex.Message, "SetSyncProcessSchedW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "SetSyncProcessSchedW")
            End If
        End Try
        SetSyncProcessSchedW = iRes
    End Function


    Function SetSyncTransportSchedW(ByRef iHour_TS As Integer, _
        ByRef iMinute_TS As Integer, _
        ByRef iSecond_TS As Integer, _
        ByRef iInterval_TS As Integer, _
        ByRef iUnits_TS As Integer) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE
        Try
            ' Mirrors GetSyncTransportSchedW argument for argument.
            iRes = maxE.SetSyncTransportSched(iLoginId, iHour_TS, iMinute_TS, _
            iSecond_TS, iInterval_TS, iUnits_TS)
        Catch ex As Exception
            LogException(ex.Message, "SetSyncTransportSchedW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "SetSyncTransportSchedW")
            End If
        End Try
        SetSyncTransportSchedW = iRes
    End Function

    Function SetSimultaneousProcessingW(ByRef iHour_Sim As Integer, _
    ByRef iMinute_Sim As Integer, _
    ByRef iSecond_Sim As Integer, _
    ByRef iInterval_Sim As Integer, _
    ByRef iUnits_Sim As Integer) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE
        Try
            ' Sends a single five-part schedule.
            iRes = maxE.SetSimultaneousProcessing(iLoginId, iHour_Sim, iMinute_Sim, _
            iSecond_Sim, iInterval_Sim, iUnits_Sim)
        Catch ex As Exception
            LogException(ex.Message, "SetSimultaneousProcessingW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "SetSimultaneousProcessingW")
            End If
        End Try
        SetSimultaneousProcessingW = iRes
    End Function

    Function SetIndependentProcessingW(ByRef iHour_Proc As Integer, _
      ByRef iMinute_Proc As Integer, _
      ByRef iSecond_Proc As Integer, _
      ByRef iInterval_Proc As Integer, _
      ByRef iUnits_Proc As Integer, _
      ByRef iHour_Tr As Integer, _
      ByRef iMinute_Tr As Integer, _
      ByRef iSecond_Tr As Integer, _
      ByRef iInterval_Tr As Integer, _
      ByRef iUnits_Tr As Integer) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE
        Try
            ' The first five values after the login id form the processing schedule and the last
            ' five the transport schedule, passed in that order.
            iRes = maxE.SetIndependentProcessing(iLoginId, iHour_Proc, iMinute_Proc, _
            iSecond_Proc, iInterval_Proc, iUnits_Proc, iHour_Tr, iMinute_Tr, _
            iSecond_Tr, iInterval_Tr, iUnits_Tr)
        Catch ex As Exception
            LogException(ex.Message, "SetIndependentProcessingW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "SetIndependentProcessingW")
            End If
        End Try
        SetIndependentProcessingW = iRes
    End Function

    Function SyncW(ByRef sAddress As String) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE

        Try
            ' The address is ByRef, so the server can change the caller's string.
            iRes = maxE.Sync(iLoginId, sAddress)
        Catch ex As Exception
            LogException(ex.Message, "SyncW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "SyncW")
            End If
        End Try
        SyncW = iRes
    End Function

    Function PauseW() As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE

        Try
            ' Takes only the login id.
            iRes = maxE.Pause(iLoginId)
        Catch ex As Exception
            LogException(ex.Message, "PauseW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "PauseW")
            End If
        End Try
        PauseW = iRes
    End Function

    Function ResumeW() As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE

        Try
            ' Takes only the login id, like PauseW.
            iRes = maxE.Resume(iLoginId)
        Catch ex As Exception
            LogException(ex.Message, "ResumeW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "ResumeW")
            End If
        End Try
        ResumeW = iRes
    End Function
    Function ImportLstInitialDistLstW(ByRef sAddress As String, ByRef iSeqNo As Integer) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE

        Try
            ' iSeqNo is ByRef, so the server can return a sequence number in it.
            iRes = maxE.ImportLstInitialDistLst(iLoginId, sAddress, iSeqNo)
        Catch ex As Exception
            LogException(ex.Message, "ImportLstInitialDistLstW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "ImportLstInitialDistLstW")
            End If
        End Try
        ImportLstInitialDistLstW = iRes
    End Function

    Function ImportPacketW(ByVal sAddressBook As String, ByRef sPackPath As String) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE

        Try
            ' sAddressBook is a copy, while sPackPath is ByRef.
            iRes = maxE.ImportPacket(iLoginId, sAddressBook, sPackPath)
        Catch ex As Exception
            LogException(ex.Message, "ImportPacketW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "ImportPacketW")
            End If
        End Try
        ImportPacketW = iRes
    End Function

    Function MessageBoxResponseW(ByVal iResponse As Integer) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE
        Try
            ' There is no Finally here, so a nonzero code returned normally goes back to the
            ' caller unlogged. Only an exception writes lines: first the exception, then the
            ' sentinel as a code.
            iRes = maxE.MessageBoxResponse(iLoginId, iResponse)
        Catch ex As Exception
            LogException(ex.Message, "MessageBoxResponseW")
            LogComFnctError(iRes, "MessageBoxResponseW")
        End Try
        MessageBoxResponseW = iRes
    End Function

    Function GetServerTypeW(ByRef lServerType As Integer) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE
        Try
            ' Same structure as MessageBoxResponseW: a normal nonzero return is not logged, and
            ' only an exception produces log lines.
            iRes = maxE.GetServerType(iLoginId, lServerType)
        Catch ex As Exception
            LogException(ex.Message, "GetCurrentStateW")
            LogComFnctError(iRes, "GetCurrentStateW")
        End Try
        GetServerTypeW = iRes
    End Function
    Function GetFtpSettingsW(ByRef sAddress As String, ByRef sAddress2 As String, ByRef sAddressBookId As String, ByRef sEncryptedPwd As String, ByRef lMainPort As Integer, ByRef lSecondaryPort As Integer) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE
        Try
            ' Both addresses, the id, the password string and both ports come back ByRef.
            iRes = maxE.GetFTPSettings(iLoginId, sAddress, sAddress2, sAddressBookId, sEncryptedPwd, lMainPort, lSecondaryPort)
        Catch ex As Exception
            LogException(ex.Message, "GetFtpSettingsW(")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "GetFtpSettingsW(")
            End If
        End Try
        GetFtpSettingsW = iRes
    End Function
    Function SetFtpSettingsW(ByVal sAddress As String, ByVal sAddress2 As String, ByVal sAddressBookId As String, ByVal sEncryptedPwd As String, ByVal lMainPort As Integer, ByVal lSecondaryPort As Integer) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE
        Try
            ' The setter takes every value ByVal, so the caller's variables are left unchanged.
            iRes = maxE.SetFTPSettings(iLoginId, sAddress, sAddress2, sAddressBookId, sEncryptedPwd, lMainPort, lSecondaryPort)
        Catch ex As Exception
            LogException(ex.Message, "SetFtpSettingsW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "SetFtpSettingsW")
            End If
        End Try
        SetFtpSettingsW = iRes
    End Function

    Function GetHttpSettingsW(ByRef sAddress As String, ByRef sAddressBookId As String, ByRef sEncryptedPwd As String) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE
        Try
            ' The three strings come back ByRef.
            iRes = maxE.GetHttpSettings(iLoginId, sAddress, sAddressBookId, sEncryptedPwd)
        Catch ex As Exception
            LogException(ex.Message, "GetHttpSettingsW(")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "GetHttpSettingsW(")
            End If
        End Try
        GetHttpSettingsW = iRes
    End Function
    Function SetHttpSettingsW(ByVal sAddress As String, ByVal sAddressBookId As String, ByVal sEncryptedPwd As String) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE
        Try
            ' Sends the three strings ByVal.
            iRes = maxE.SetHttpSettings(iLoginId, sAddress, sAddressBookId, sEncryptedPwd)
        Catch ex As Exception
            LogException(ex.Message, "SetHttpSettingsW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "SetHttpSettingsW")
            End If
        End Try
        SetHttpSettingsW = iRes
    End Function


    ''' <summary>
    ''' Address, port and address book id are supplied per call rather than read from the sTestFtp
    ''' fields, so the caller chooses what is tested.
    ''' </summary>
    Function TestFtpConnectionW(ByVal sAddress As String, ByVal lPort As Integer, ByVal sEncryptedPassword As String, ByVal lServerMode As Integer, ByVal sAddressBookId As String) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE
        Try
            'when serverMode = 0, test FTP push
            'when servermode = 1, test FTP pull
            iRes = maxE.TestFTPConnection(iLoginId, sAddress, lPort, sEncryptedPassword, lServerMode, sAddressBookId)
        Catch ex As Exception
            LogException(ex.Message, "TestFtpConnectionW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "TestFtpConnectionW")
            End If
        End Try
        TestFtpConnectionW = iRes
    End Function

    Function GetSynchronizedAddrBksW(ByVal sAddressBook As String, ByRef udtSynchronizedAddrBookData() As MaxExchSvrLib.SynchronizedAddrBookData) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE
        Try
            ' Calls the server's GetRemoteSynchronizedAddressBook method, and the server can
            ' replace the ByRef array.
            iRes = maxE.GetRemoteSynchronizedAddressBook(iLoginId, sAddressBook, udtSynchronizedAddrBookData)
        Catch ex As Exception
            LogException(ex.Message, "GetSynchronizedAddrBksW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "GetSynchronizedAddrBksW")
            End If
        End Try
        GetSynchronizedAddrBksW = iRes
    End Function

    Function SetTransportAddressW(ByVal sAddressBook As String, ByVal lAddrBkId As Integer, ByVal lAddrType As Integer, ByVal sAddress As String, ByVal sAddress2 As String, ByVal sPwd As String) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE
        Try
            ' lAddrBkId and lAddrType pick the entry. The setter sends the three strings ByVal,
            ' while GetTransportAddressW returns them ByRef.
            iRes = maxE.SetTransportAddress(iLoginId, sAddressBook, lAddrBkId, lAddrType, sAddress, sAddress2, sPwd)
        Catch ex As Exception
            LogException(ex.Message, "SetTransportAddressW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "SetTransportAddressW")
            End If
        End Try
        SetTransportAddressW = iRes
    End Function


    Function GetTransportAddressW(ByVal sAddressBook As String, ByVal lAddrBkId As Integer, ByVal lAddrType As Integer, ByRef sAddress As String, ByRef sAddress2 As String, ByRef sPwd As String) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE
        Try
            ' The two addresses and the password come back through the ByRef strings.
            iRes = maxE.GetTransportAddress(iLoginId, sAddressBook, lAddrBkId, lAddrType, sAddress, sAddress2, sPwd)
        Catch ex As Exception
            LogException(ex.Message, "GetTransportAddressW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "GetTransportAddressW")
            End If
        End Try
        GetTransportAddressW = iRes
    End Function

    Function SetFtpPortW(ByVal lPort As Integer) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE
        Try
            ' Sets the main FTP port for this login.
            iRes = maxE.SetFtpPort(iLoginId, lPort)
        Catch ex As Exception
            LogException(ex.Message, "SetFtpPortW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "SetFtpPortW")
            End If
        End Try
        SetFtpPortW = iRes
    End Function

    Function SetFtpPort2W(ByVal lPort As Integer) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE
        Try
            ' Sets the second FTP port; otherwise identical to SetFtpPortW.
            iRes = maxE.SetFtpPort2(iLoginId, lPort)
        Catch ex As Exception
            LogException(ex.Message, "SetFtpPort2W")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "SetFtpPort2W")
            End If
        End Try
        SetFtpPort2W = iRes
    End Function

    Function GetSaveToDiskW(ByRef bSaveToDisk As Boolean) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE
        Try
            ' The flag comes back through the ByRef bSaveToDisk.
            iRes = maxE.GetSaveToDisk(iLoginId, bSaveToDisk)
        Catch ex As Exception
            LogException(ex.Message, "GetSaveToDiskW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "GetSaveToDiskW")
            End If
        End Try
        GetSaveToDiskW = iRes
    End Function


    Function SetSaveToDiskW(ByVal bSaveToDisk As Boolean) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE
        Try
            ' The flag is sent ByVal, unlike SetProcessRefreshOnlyW.
            iRes = maxE.SetSaveToDisk(iLoginId, bSaveToDisk)
        Catch ex As Exception
            LogException(ex.Message, "SetSaveToDiskW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "SetSaveToDiskW")
            End If
        End Try
        SetSaveToDiskW = iRes
    End Function

    Function GetMessageBoxInfoW(ByRef sMsg As String, ByRef lButton As Integer, ByRef lIcon As Integer, ByRef lDefaultButton As Integer) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE
        Try
            ' Returns the text and three Integer codes ByRef, for a box whose answer
            ' MessageBoxResponseW sends back.
            iRes = maxE.GetMessageBoxInfo(iLoginId, sMsg, lButton, lIcon, lDefaultButton)
        Catch ex As Exception
            LogException(ex.Message, "GetMessageBoxInfoW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "GetMessageBoxInfoW")
            End If
        End Try
        GetMessageBoxInfoW = iRes
    End Function

    Function GetDatabaseDescriptionW(ByRef sDatabase As String) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE
        Try
            ' The description comes back through the ByRef sDatabase.
            iRes = maxE.GetDatabaseDescription(iLoginId, sDatabase)
        Catch ex As Exception
            LogException(ex.Message, "GetDatabaseDescriptionW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "GetDatabaseDescriptionW")
            End If
        End Try
        GetDatabaseDescriptionW = iRes
    End Function

    ''' <summary>
    ''' Returns a Boolean that starts False, so an exception reads the same as invalid settings.
    ''' There is no code to log, so only the exception is recorded.
    ''' </summary>
    Function ValidServerSettingsW() As Boolean
        Dim bValidResult As Boolean = False
        Try
            bValidResult = maxE.ValidServerSettings(iLoginId)
        Catch ex As Exception
            LogException(ex.Message, "ValidSettingsW")
        End Try
        ValidServerSettingsW = bValidResult
    End Function


    Function GetSynchedDatabasesW(ByRef udtDatabasesData() As MaxExchSvrLib.SynchronizedDatabaseData) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE
        ' Sets the wait cursor before the call and restores the default after the Try block.
        ' Because the Catch stops exceptions, the restore is also reached after a failed call.
        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        Try
            ' Sends the user id and password stored by LoginW in addition to iLoginId.
            iRes = maxE.GetSynchronizedAddressBooks(iLoginId, sUserId, sUserPassword, udtDatabasesData)
        Catch ex As Exception
            LogException(ex.Message, "GetSynchedDatabasesW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "GetSynchedDatabasesW")
            End If
        End Try
        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
        GetSynchedDatabasesW = iRes
    End Function

    Function GetDbVersionW(ByRef sVersion As String) As Integer
        Dim iRes As Integer = VARIABLE_INTEGER_INITIALVALUE
        ' Handles the cursor the same way as GetSynchedDatabasesW.
        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        Try
            iRes = maxE.GetDbVersion(iLoginId, sVersion)
        Catch ex As Exception
            LogException(ex.Message, "GetDbVersionW")
        Finally
            If iRes <> 0 Then
                LogComFnctError(iRes, "GetDbVersionW")
            End If
        End Try
        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
        GetDbVersionW = iRes
    End Function

End Module
