' Runs a dialog that loads, edits and saves the address book maintenance schedule and settings,
' and can start a maintenance run at once. On load, the day combo and the site list are filled
' first, and then GetABMaintPrefs reads the stored schedule and settings into the controls. OK
' calls SetABMaintPrefs, which writes the schedule and the settings back, then starts an immediate
' run only if the settings write succeeded and "right now" is ticked. The check box handlers only
' turn dependent controls on and off, so the server sees nothing until OK is pressed.
Option Explicit On 

Imports System
Imports MaxExchSvrLib
Imports System.Resources      ' For ResourceManager
Imports System.Globalization  ' For CultureInfo
Imports System.Threading      ' For Thread

Partial Public Class frmABMaint

    ''' <summary>
    ''' Day names are fetched once per form and serve both as the combo items and as the text
    ''' matched when loading and saving the day, so both directions must use these same strings.
    ''' </summary>
    Dim sMon As String = rm.GetString("Monday")
    Dim sTue As String = rm.GetString("Tuesday")
    Dim sWed As String = rm.GetString("Wednesday")
    Dim sThu As String = rm.GetString("Thursday")
    Dim sFri As String = rm.GetString("Friday")
    Dim sSat As String = rm.GetString("Saturday")
    Dim sSun As String = rm.GetString("Sunday")

    ''' <summary>
    ''' The address book passed to GetSitesW and DoAddressBookMaintenanceW; it starts empty, so a
    ''' caller sets it before the form loads.
    ''' </summary>
    Dim m_sAddressBook As String = ""
    Public Property sAddressBook() As String
        Get
            Return m_sAddressBook
        End Get
        Set(ByVal Value As String)
            m_sAddressBook = Value
        End Set
    End Property

    Public Sub EnableEditingDayAndTime_Weekly(ByVal bYes As Boolean)
        cboDays.Enabled = bYes
        txtTime.Enabled = bYes
    End Sub

    ''' <summary>
    ''' When "right now" is switched on, the site combo is not simply enabled: it follows
    ''' chkJustThisSite through CheckJustThisSiteStatus. When switched off, all three controls are
    ''' disabled regardless of the check state.
    ''' </summary>
    Public Sub EnableEditingThisSiteAndMaintDataPacks_RightNow(ByVal bYes As Boolean)
        If bYes = True Then
            ' Enable the items in question
            chkJustThisSite.Enabled = True
            chkDontCreateMaintDataPacks.Enabled = True
            ' Now, set the Enabled property of the Sites combo based on chkJustThisSite state:
            CheckJustThisSiteStatus()
        Else
            chkJustThisSite.Enabled = False
            chkDontCreateMaintDataPacks.Enabled = False
            cboSites.Enabled = False
        End If
    End Sub

    Public Sub CheckJustThisSiteStatus()
        cboSites.Enabled = chkJustThisSite.Checked
    End Sub

    Private Sub FillComboBoxWithDays()
        ' Fill "Day of the week" combo:
        cboDays.Items.Add(sMon)
        cboDays.Items.Add(sTue)
        cboDays.Items.Add(sWed)
        cboDays.Items.Add(sThu)
        cboDays.Items.Add(sFri)
        cboDays.Items.Add(sSat)
        cboDays.Items.Add(sSun)
    End Sub

    ''' <summary>
    ''' Filled by GetSitesW and kept for the life of the form; its entries become the items of
    ''' cboSites.
    ''' </summary>
    Dim m_SiteData() As SiteData
    Private Sub PopulateSites()
        Dim ec As Integer = INT_ERROR_UNDEFINED

        ' On either error code the combo stays empty, and the later site matching in
        ' GetABMaintPrefs then finds nothing to select.
        ec = GetSitesW(sAddressBook, m_SiteData)
        Select Case ec
            Case INT_ERROR_UNDEFINED
                MsgBox(sNoSvrResponse & " [PopulateSites]", , sMainFormTitle)
                Exit Sub
            Case EC_SUCCESS
            Case Else
                MsgBox(sFunctionErrIn & " [PopulateSites: " & ec & "]", , sMainFormTitle)
                Exit Sub
        End Select

        ' Now, fill the combo:
        Dim i As Integer
        Dim mi As MultItem

        For i = 0 To m_SiteData.GetUpperBound(0)
            ' Each item shows the site name (StringMain is the display member) and carries the
            ' team id as its key, which GetABMaintPrefs matches against the stored site id and
            ' SetABMaintPrefs sends back.
            mi = New MultItem(m_SiteData(i).bstrSiteName, m_SiteData(i).lSiteTeamId)
            cboSites.DisplayMember = "StringMain"
            cboSites.Items.Add(mi)
        Next
    End Sub

    ''' <summary>
    ''' Values read from the server by GetABMaintPrefs and copied into the controls; SetABMaintPrefs
    ''' reads the controls again and does not use these fields.
    ''' </summary>
    Private m_bABMSchOn As Boolean
    Private m_iDayOfWeek As Integer
    Private m_iHour As Integer
    Private m_iMinute As Integer
    Private m_bABMaintOnRefresh As Boolean
    Private m_bMaintPacs As Boolean
    Private m_iSiteId As Integer
    Private m_bJustThisSite As Boolean
    Private m_bAllowVerifyDRBOnProcess As Boolean
    Private m_bVerifyDRBOnProcess As Boolean

    Private Sub GetABMaintPrefs()
        Dim ec As Integer = INT_ERROR_UNDEFINED

        ec = GetAddressBookMaintSchedW(m_bABMSchOn, m_iDayOfWeek, m_iHour, m_iMinute)
        Select Case ec
            Case INT_ERROR_UNDEFINED
                MsgBox(sNoSvrResponse & " [GetABMaintPrefs, GetAddressBookMaintSchedW]", , sMainFormTitle)
                ' A failed schedule read skips only the schedule controls and still tries to load
                ' the settings, so the two halves succeed or fail on their own.
                GoTo GetSettings
            Case EC_SUCCESS
                ' Good...
            Case Else
                MsgBox(sFunctionErrIn & " [GetABMaintPrefs, GetAddressBookMaintSchedW: " & ec & "]", , sMainFormTitle)
                GoTo GetSettings
        End Select

        chkWeekly.Checked = m_bABMSchOn

        Select Case m_iDayOfWeek
            Case DAY_MONDAY
                cboDays.Text = sMon
            Case DAY_TUESDAY
                cboDays.Text = sTue
            Case DAY_WEDNESDAY
                cboDays.Text = sWed
            Case DAY_THURSDAY
                cboDays.Text = sThu
            Case DAY_FRIDAY
                cboDays.Text = sFri
            Case DAY_SATURDAY
                cboDays.Text = sSat
            Case DAY_SUNDAY
                cboDays.Text = sSun
            Case Else
                ' An unknown stored day shows Saturday, which matches the default SetABMaintPrefs
                ' sends for unmatched combo text.
                cboDays.Text = sSat     ' Default to Saturday
        End Select

        Dim iTemp As Integer

        ' The picker is moved by the difference rather than given a new time, so its date part
        ' stays unchanged. For example, with 14:37 showing and 3:05 stored, it adds -11 hours to
        ' give 3:37, then -32 minutes to give 3:05.
        iTemp = m_iHour - dtpTime.Value.Hour
        dtpTime.Value = dtpTime.Value.AddHours(iTemp)

        iTemp = m_iMinute - dtpTime.Value.Minute
        dtpTime.Value = dtpTime.Value.AddMinutes(iTemp)

GetSettings:
        ec = INT_ERROR_UNDEFINED

        ec = GetAddressBookMaintSettingsW(m_bABMaintOnRefresh, m_bMaintPacs, m_iSiteId, m_bJustThisSite, m_bAllowVerifyDRBOnProcess, m_bVerifyDRBOnProcess)
        Select Case ec
            Case INT_ERROR_UNDEFINED
                MsgBox(sNoSvrResponse & " [GetABMaintPrefs, GetAddressBookMaintSettingsW]", , sMainFormTitle)
                Exit Sub
            Case EC_SUCCESS
                ' Good...
            Case Else
                MsgBox(sFunctionErrIn & " [GetABMaintPrefs, GetAddressBookMaintSettingsW: " & ec & "]", , sMainFormTitle)
                Exit Sub
        End Select

        If m_bAllowVerifyDRBOnProcess = False Then
            chkVerifyDRB.Visible = False
        Else
            chkVerifyDRB.Visible = True
            chkVerifyDRB.Checked = m_bVerifyDRBOnProcess
        End If

        chkPerfSMOnRefr.Checked = m_bABMaintOnRefresh

        ' The check box states the opposite of the stored flag, so ticked means maintenance data
        ' packs are off; SetABMaintPrefs inverts it back.
        chkDontCreateMaintDataPacks.Checked = Not (m_bMaintPacs)

        Dim j As Integer
        Dim mi As MultItem

        ' The site is chosen by setting the combo text to the matching name. If no key equals
        ' m_iSiteId, for example 0, the text is left as it was.
        For j = 0 To cboSites.Items.Count - 1
            mi = cboSites.Items(j)
            If Val(mi.StringKey) = m_iSiteId Then cboSites.Text = mi.StringMain
        Next

        If m_bJustThisSite = True Then
            chkJustThisSite.Checked = True
        Else
            chkJustThisSite.Checked = False
        End If

        ' Always default to False
        chkRightNow.Checked = False
    End Sub

    Private Sub SetABMaintPrefs()
        Dim ec As Integer = INT_ERROR_UNDEFINED
        Dim bABMSchOn As Boolean
        Dim bABMaintOnRefresh As Boolean
        Dim bMaintPacs As Boolean
        Dim iSiteId As Integer
        Dim bJustThisSite As Boolean
        Dim bVerifyDRBOnProcess As Boolean

        ec = INT_ERROR_UNDEFINED

        bABMSchOn = chkWeekly.Checked

        Dim iDayOfWeek As Integer

        ' The day is mapped back from the displayed text, so the text must equal one of the
        ' fetched names; anything else, including empty text, saves Saturday.
        Select Case cboDays.Text
            Case sMon
                iDayOfWeek = DAY_MONDAY
            Case sTue
                iDayOfWeek = DAY_TUESDAY
            Case sWed
                iDayOfWeek = DAY_WEDNESDAY
            Case sThu
                iDayOfWeek = DAY_THURSDAY
            Case sFri
                iDayOfWeek = DAY_FRIDAY
            Case sSat
                iDayOfWeek = DAY_SATURDAY
            Case sSun
                iDayOfWeek = DAY_SUNDAY
            Case Else
                iDayOfWeek = DAY_SATURDAY      ' Default to Saturday
        End Select

        Dim iHour As Integer
        Dim iMinute As Integer

        ' Only the hour and minute of the picker are sent; its date is ignored.
        iHour = dtpTime.Value.Hour
        iMinute = dtpTime.Value.Minute

        ' A failed schedule write only shows a message. It does not stop the settings write, and
        ' it does not block the immediate run, because ec is overwritten below.
        ec = SetAddressBookMaintSchedW(bABMSchOn, iDayOfWeek, iHour, iMinute)
        Select Case ec
            Case EC_SUCCESS
                ' Good....
            Case INT_ERROR_UNDEFINED
                MsgBox(sNoSvrResponse & " [SetABMaintPrefs, SetAddressBookMaintSchedW]", , sMainFormTitle)
            Case Else
                MsgBox(sFunctionErrIn & " [SetABMaintPrefs, SetAddressBookMaintSchedW: " & ec & "]", , sMainFormTitle)
        End Select

        ec = INT_ERROR_UNDEFINED

        bABMaintOnRefresh = chkPerfSMOnRefr.Checked

        bMaintPacs = Not (chkDontCreateMaintDataPacks.Checked)

        bJustThisSite = chkJustThisSite.Checked
        ' A site id of 0 is sent when the scope is not limited to one site, and also when no site
        ' name is shown. Otherwise the key of the selected item is converted from text to an
        ' integer.
        If bJustThisSite = True Then
            If cboSites.Text <> "" Then
                Dim mi As MultItem

                mi = cboSites.SelectedItem
                iSiteId = CInt(mi.StringKey)
            Else
                iSiteId = 0
            End If
        Else
            iSiteId = 0
        End If

        bVerifyDRBOnProcess = chkVerifyDRB.Checked

        ec = SetAddressBookMaintSettingsW(bABMaintOnRefresh, bMaintPacs, iSiteId, bJustThisSite, bVerifyDRBOnProcess)
        Select Case ec
            Case EC_SUCCESS
                ' Good...
            Case INT_ERROR_UNDEFINED
                MsgBox(sNoSvrResponse & " [SetABMaintPrefs, SetAddressBookMaintSettingsW]", , sMainFormTitle)
            Case Else
                MsgBox(sFunctionErrIn & " [SetABMaintPrefs, SetAddressBookMaintSettingsW: " & ec & "]", , sMainFormTitle)
        End Select

        ' Only the result of the settings write decides whether an immediate run may go ahead; if
        ' "right now" was ticked, the user is told it did not start.
        If ec <> EC_SUCCESS Then
            If chkRightNow.Checked = True Then
                MsgBox(rm.GetString("InfoNoABMaint"))
            End If
            Exit Sub
        End If

        If chkRightNow.Checked = True Then
            ' Fire an Address Book maintenance right now...
            Dim ecMaint As Integer = INT_ERROR_UNDEFINED

            ' The state source is set before the call, so anything that reads iCurrentStateSource
            ' during the run sees address book maintenance as the cause.
            iCurrentStateSource = EVENT_CURRENTSTATE_SOURCE_ABMAINT
            If bDebugLog = True Then
                DebugTestPrint(Now & ":  iCurrentStateSource just set to EVENT_CURRENTSTATE_SOURCE_ABMAINT = " & EVENT_CURRENTSTATE_SOURCE_ABMAINT)
            End If
            ' The run uses the site id just computed, so 0 here matches the "all sites" case sent
            ' in the settings.
            ecMaint = DoAddressBookMaintenanceW(Me.sAddressBook, iSiteId)
            If ecMaint <> EC_SUCCESS Then
                ' Check EC
                Select Case ecMaint
                    Case INT_ERROR_UNDEFINED
                        MsgBox(sNoSvrResponse & "SetABMaintPrefs, DoAddressBookMaintenanceW]", , sMainFormTitle)
                        Exit Sub
                    Case Else
                        MsgBox(sFunctionErrIn & " [SetABMaintPrefs, DoAddressBookMaintenanceW: " & ecMaint & "]", , sMainFormTitle)
                        Exit Sub
                End Select
            End If
        End If

    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub frmABMaint_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Key preview lets the form's KeyDown handler see F1 even while a child control has focus.
        Me.KeyPreview = True
        FillComboBoxWithDays()
        ' The sites must be loaded before GetABMaintPrefs, which selects the stored site by
        ' scanning the combo items; the days must be filled before the stored day is shown as
        ' text.
        PopulateSites()
        GetABMaintPrefs()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Saving happens before closing, and its failures are reported only through message boxes,
        ' so the form closes even when a write fails.
        SetABMaintPrefs()
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Closing without calling SetABMaintPrefs discards every edit, since the controls are the
        ' only place changes are held.
        Me.Close()
    End Sub

    Private Sub chkWeekly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkWeekly.CheckedChanged
        If chkWeekly.Checked = True Then
            EnableEditingDayAndTime_Weekly(True)
        Else
            EnableEditingDayAndTime_Weekly(False)
        End If
    End Sub

    Private Sub chkRightNow_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRightNow.CheckedChanged
        If chkRightNow.Checked = True Then
            EnableEditingThisSiteAndMaintDataPacks_RightNow(True)
        Else
            EnableEditingThisSiteAndMaintDataPacks_RightNow(False)
        End If
    End Sub

    Private Sub chkJustThisSite_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkJustThisSite.CheckedChanged
        ' The site combo follows this check box directly, even while "right now" is off. In that
        ' case the combo can become enabled although
        ' EnableEditingThisSiteAndMaintDataPacks_RightNow disabled it.
        CheckJustThisSiteStatus()
    End Sub

    Private Sub chkJustThisSite_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkJustThisSite.CheckStateChanged

    End Sub

    Private Sub chkJustThisSite_AppearanceChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkJustThisSite.AppearanceChanged

    End Sub

    Private Sub chkJustThisSite_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkJustThisSite.EnabledChanged

    End Sub

    Private Sub chkDontCreateMaintDataPacks_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDontCreateMaintDataPacks.CheckedChanged

    End Sub

    Private Sub chkPerfSMOnRefr_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPerfSMOnRefr.CheckedChanged

    End Sub

    Private Sub frmABMaint_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' F1 opens the dialog's topic in the help file named by sHelpFile.
        If e.KeyCode = Keys.F1 Then
            Help.ShowHelp(Me, sHelpFile, "maxpeer/Address_Book_Folder_Maintenance_dialog_box.htm")
        End If

    End Sub


End Class
