' Lets the user view and change four logging settings: whether server activity and packet
' summaries are logged, the detail level, and how often summaries are written. On load,
' GetLoggingOptsW fills the form fields, which then set two checkboxes and two radio-button
' groups. On OK, the controls are read back into locals and sent through SetLoggingOptsW, and the
' form closes. Cancel closes without writing anything, and F1 opens the help page.
Option Strict Off
Option Explicit On
Public Class frmLoggingPref
    Inherits System.Windows.Forms.Form

    ' Local variables to hold values for logging preferences
    Dim m_bServerActivity As Boolean
    Dim m_bPacketSummary As Boolean
    Dim m_iDetail As Integer
    Dim m_iSummaryDetail As Integer

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' The settings are written before closing, but the dialog closes even if the write fails
        ' and a message was shown.
        SetLoggingPrefs()
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    'Purpose: Get logging preferences
    Private Sub GetLoggingPrefs()

        'Variables
        Dim iCRV As Integer

        iCRV = VARIABLE_INTEGER_INITIALVALUE
        ' A return of 0 is success. If the code is still the initial value, a no-response message
        ' is shown; any other code is shown with its number. On either failure the method exits,
        ' so the controls keep their designer defaults.
        iCRV = GetLoggingOptsW(m_bServerActivity, m_bPacketSummary, m_iDetail, m_iSummaryDetail)
        Select Case iCRV
        Case VARIABLE_INTEGER_INITIALVALUE
            MsgBox(sNoSvrResponse & " [GetLoggingPrefs]", , sMainFormTitle)
            Exit Sub
        Case 0
            'Success
        Case Else
            MsgBox(sFunctionErrIn & " [GetLoggingPrefs: " & iCRV & "]", , sMainFormTitle)
            Exit Sub
        End Select

        'Reset control values
        chkMaintSvrAct.Checked = m_bServerActivity
        chkMaintPackSumm.Checked = m_bPacketSummary
        ' A detail value that matches none of the three constants falls back to Medium.
        Select Case m_iDetail
        Case LGPREF_LOGLEV_LOW
            optLow.Checked = True
        Case LGPREF_LOGLEV_MED
            optMedium.Checked = True
        Case LGPREF_LOGLEV_HIGH
            optHigh.Checked = True
        Case Else
            optMedium.Checked = True
        End Select

        ' A frequency value that matches none of the three constants falls back to Every packet.
        Select Case m_iSummaryDetail
        Case LGPREF_SUMFRQ_EVPCK
            optEveryPacket.Checked = True
        Case LGPREF_SUMFRQ_EVSITE
            optEverySite.Checked = True
        Case LGPREF_SUMFRQ_EVPSES
            optEveryProcSes.Checked = True
        Case Else
            optEveryPacket.Checked = True
        End Select

    End Sub

    'Purpose: Set logging preferences
    Private Sub SetLoggingPrefs()

        'Variables
        Dim iCRV As Integer

        iCRV = VARIABLE_INTEGER_INITIALVALUE
        Dim bServerActivity As Boolean
        Dim bPacketSummary As Boolean
        ' These defaults match the fallbacks in GetLoggingPrefs, so a group with no button checked
        ' sends Medium or Every packet.
        Dim iDetail As Integer = LGPREF_LOGLEV_MED
        Dim iSummaryDetail As Integer = LGPREF_SUMFRQ_EVPCK

        'Reset variables from control values
        bServerActivity = chkMaintSvrAct.Checked
        bPacketSummary = chkMaintPackSumm.Checked

        ' The If tests are independent, so if several buttons in a group were checked, the last
        ' one tested would win; for example, Low and High both checked would send High.
        If optLow.Checked Then
            iDetail = LGPREF_LOGLEV_LOW
        End If
        If optMedium.Checked Then
            iDetail = LGPREF_LOGLEV_MED
        End If
        If optHigh.Checked Then
            iDetail = LGPREF_LOGLEV_HIGH
        End If

        If optEveryPacket.Checked Then
            iSummaryDetail = LGPREF_SUMFRQ_EVPCK
        End If
        If optEverySite.Checked Then
            iSummaryDetail = LGPREF_SUMFRQ_EVSITE
        End If
        If optEveryProcSes.Checked Then
            iSummaryDetail = LGPREF_SUMFRQ_EVPSES
        End If

        iCRV = SetLoggingOptsW(bServerActivity, bPacketSummary, iDetail, iSummaryDetail)
        Select Case iCRV
        Case 0
            'Success
        Case VARIABLE_INTEGER_INITIALVALUE
            MsgBox(sNoSvrResponse & " [SetLoggingPrefs]", , sMainFormTitle)
        Case Else
            MsgBox(sFunctionErrIn & " [SetLoggingPrefs: " & iCRV & "]", , sMainFormTitle)
        End Select

    End Sub

    Private Sub frmLoggingPref_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' This lets the form's KeyDown handler see F1 even while a child control has focus.
        KeyPreview = True

        GetLoggingPrefs()
    End Sub

    Private Sub frmLoggingPref_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.F1 Then
            System.Windows.Forms.Help.ShowHelp(Me, sHelpFile, "maxpeer/Logging_Options_dialog.htm")
        End If
    End Sub
End Class
