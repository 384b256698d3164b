''' <summary>
''' A dialog that loads the current processing mode and the processing and transport schedules
''' through GetProcessingTypeW, GetSyncProcessSchedW and GetSyncTransportSchedW when it opens. It
''' shows them in option buttons, time pickers, interval boxes and unit combos. On OK it sends the
''' checked mode back through the matching Set...W function. The CheckedChanged handlers of the
''' option buttons enable or disable the two groups of schedule controls, so checking a button while
''' loading also decides which controls can be edited. Cancel closes without writing anything.
''' </summary>
Public Class frmTimingPref
    ''' <summary>
    ''' These localized strings are both the combo items and the only test for the unit code: the
    ''' minute text maps to 0 and anything else maps to 1 (hours).
    ''' </summary>
    Private sHr As String = rm.GetString("ItemHour")
    Private sMin As String = rm.GetString("ItemMinute")

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Mode code read by GetProcessingTypeW; GetTimingPrefs maps it to one of the three option
    ''' buttons.
    ''' </summary>
    Private m_iProcessingType As Integer
    ''' <summary>
    ''' Processing schedule values read back after GetSyncProcessSchedW returns 0 and copied into
    ''' the processing controls.
    ''' </summary>
    Private m_iHour_PS As Integer, m_iMinute_PS As Integer, m_iSecond_PS As Integer, m_iInterval_PS As Integer, m_iUnits_PS As Integer
    Private m_iHour_TS As Integer, m_iMinute_TS As Integer, m_iSecond_TS As Integer, m_iInterval_TS As Integer, m_iUnits_TS As Integer

    ''' <summary>
    ''' Switches the processing label, picker, interval box and unit combo as one group. Manual
    ''' disables it, while the simultaneous and independent modes enable it.
    ''' </summary>
    Private Sub EnableEditingProcessing(ByVal bYes As Boolean)
        If bYes Then
            Me.lblFirstProcAt.Enabled = True
            Me.dtpFirstProcAt.Enabled = True
            Me.lblProcInterval.Enabled = True
            Me.txtProcInterval.Enabled = True
            Me.cboProcUnit.Enabled = True
        Else
            Me.lblFirstProcAt.Enabled = False
            Me.dtpFirstProcAt.Enabled = False
            Me.lblProcInterval.Enabled = False
            Me.txtProcInterval.Enabled = False
            Me.cboProcUnit.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Switches the transport group the same way, but only the independent mode enables it.
    ''' </summary>
    Private Sub EnableEditingTransport(ByVal bYes As Boolean)
        If bYes Then
            Me.lblFirstTranspAt.Enabled = True
            Me.dtpFirstTranspAt.Enabled = True
            Me.lblTranspInterval.Enabled = True
            Me.txtTranspInterval.Enabled = True
            Me.cboTranspUnit.Enabled = True
        Else
            Me.lblFirstTranspAt.Enabled = False
            Me.dtpFirstTranspAt.Enabled = False
            Me.lblTranspInterval.Enabled = False
            Me.txtTranspInterval.Enabled = False
            Me.cboTranspUnit.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Runs three reads in turn, and each result is handled on its own, so a failed read still lets
    ''' the later ones fill their controls.
    ''' </summary>
    Private Sub GetTimingPrefs()
        Dim iRet As Integer
        Dim iHour As Integer, iMinutes As Integer


        ' The preset is overwritten by the call's return value. The sentinel branch therefore
        ' fires only when the function itself returns that value, and it is reported as no server
        ' response. A return of 0 means success, and any other value is shown as an error code.
        iRet = VARIABLE_INTEGER_INITIALVALUE 'start with this value always before calling the function
        iRet = GetProcessingTypeW(m_iProcessingType)
        Select Case iRet
            Case VARIABLE_INTEGER_INITIALVALUE
                MsgBox(sNoSvrResponse & " [GetTimingPrefs, GetProcessingTypeW]", , sMainFormTitle)
            Case 0
                ' An unknown mode code falls back to simultaneous. Checking a button here fires
                ' its CheckedChanged handler, which sets which controls are enabled.
                Select Case m_iProcessingType
                    Case PRSTYP_MANUAL
                        optManual.Checked = True
                    Case PRSTYP_SIMULT
                        optSimult.Checked = True
                    Case PRSTYP_INDEPT
                        optIndependent.Checked = True
                    Case Else
                        optSimult.Checked = True
                End Select
            Case Else
                MsgBox(sFunctionErrIn & " [GetTimingPrefs  calling GetProcessingTypeW: " & iRet & "]", , sMainFormTitle)
        End Select

        iRet = VARIABLE_INTEGER_INITIALVALUE 'start with this value always before calling the function
        iRet = GetSyncProcessSchedW(m_iHour_PS, m_iMinute_PS, m_iSecond_PS, m_iInterval_PS, m_iUnits_PS)
        Select Case iRet
            Case VARIABLE_INTEGER_INITIALVALUE
                MsgBox(sNoSvrResponse & " [GetTimingPrefs, GetSyncProcessSchedW]", , sMainFormTitle)
            Case 0
                ' The picker is shifted by differences, which keeps its date and seconds. For
                ' example, with the picker at 14:50 and a stored 9:05, iHour is -5, giving 9:50.
                ' Then iMinutes is 5-50 = -45, giving 9:05.
                iHour = m_iHour_PS - Me.dtpFirstProcAt.Value.Hour
                Me.dtpFirstProcAt.Value = Me.dtpFirstProcAt.Value.AddHours(iHour)
                iMinutes = m_iMinute_PS - Me.dtpFirstProcAt.Value.Minute
                Me.dtpFirstProcAt.Value = Me.dtpFirstProcAt.Value.AddMinutes(iMinutes)
                ' The Integer is converted to text implicitly.
                Me.txtProcInterval.Text = m_iInterval_PS
                ' A unit code other than 0 or 1 leaves the combo text as it was.
                If m_iUnits_PS = 0 Then
                    Me.cboProcUnit.Text = sMin
                ElseIf m_iUnits_PS = 1 Then
                    Me.cboProcUnit.Text = sHr
                End If
            Case Else
                MsgBox(sFunctionErrIn & " [GetTimingPrefs, GetSyncProcessSchedW: " & iRet & "]", , sMainFormTitle)
        End Select

        iRet = VARIABLE_INTEGER_INITIALVALUE 'start with this value always before calling the function
        iRet = GetSyncTransportSchedW(m_iHour_TS, m_iMinute_TS, m_iSecond_TS, m_iInterval_TS, m_iUnits_TS)
        Select Case iRet
            Case VARIABLE_INTEGER_INITIALVALUE
                MsgBox(sNoSvrResponse & " [GetTimingPrefs, GetSyncTransportSchedW]", , sMainFormTitle)
            Case 0
                ' Same shift as for processing, applied to the transport picker.
                iHour = m_iHour_TS - Me.dtpFirstTranspAt.Value.Hour
                Me.dtpFirstTranspAt.Value = Me.dtpFirstTranspAt.Value.AddHours(iHour)
                iMinutes = m_iMinute_TS - Me.dtpFirstTranspAt.Value.Minute
                Me.dtpFirstTranspAt.Value = Me.dtpFirstTranspAt.Value.AddMinutes(iMinutes)
                Me.txtTranspInterval.Text = m_iInterval_TS
                If m_iUnits_TS = 0 Then
                    Me.cboTranspUnit.Text = sMin
                ElseIf m_iUnits_TS = 1 Then
                    Me.cboTranspUnit.Text = sHr
                End If
            Case Else
                MsgBox(sFunctionErrIn & " [GetTimingPrefs, GetSyncTransportSchedW: " & iRet & "]", , sMainFormTitle)
        End Select
    End Sub

    ''' <summary>
    ''' Each checked option calls its own setter. Seconds are always sent as 0, and only the hour
    ''' and minute of each picker are used.
    ''' </summary>
    Private Sub SetTimingPrefs()
        Dim iRet As Integer
        'Manual
        iRet = VARIABLE_INTEGER_INITIALVALUE
        ' Manual mode sends no schedule values.
        If Me.optManual.Checked Then
            iRet = SetToManualProcessingW()
            Select Case iRet
                Case 0
                Case VARIABLE_INTEGER_INITIALVALUE
                    MsgBox(sNoSvrResponse & " [SetTimingPrefs, SetToManualProcessingW]", , sMainFormTitle)
                Case Else
                    MsgBox(sFunctionErrIn & " [SetTimingPrefs, SetToManualProcessingW: " & iRet & "]", , sMainFormTitle)
            End Select
        End If

        'Simultaneous
        If Me.optSimult.Checked Then
            Dim h As Integer, m As Integer, s As Integer = 0, i As Integer, u As Integer
            h = Me.dtpFirstProcAt.Value.Hour
            m = Me.dtpFirstProcAt.Value.Minute
            ' Val reads only a leading number, so "12abc" gives 12 and empty or non-numeric text
            ' gives 0.
            i = Val(Me.txtProcInterval.Text)
            ' Any text other than the minute string, including an empty combo, is sent as 1
            ' (hours).
            If Me.cboProcUnit.Text = sMin Then u = 0 Else u = 1
            iRet = SetSimultaneousProcessingW(h, m, s, i, u)
            Select Case iRet
                Case 0
                Case VARIABLE_INTEGER_INITIALVALUE
                    MsgBox(sNoSvrResponse & " [SetTimingPrefs, SetSimultaneousProcessingW]", , sMainFormTitle)
                Case Else
                    MsgBox(sFunctionErrIn & " [SetTimingPrefs, SetSimultaneousProcessingW: " & iRet & "]", , sMainFormTitle)
            End Select
        End If

        'Independent
        If Me.optIndependent.Checked Then
            ' Names starting with hp hold the processing schedule and names starting with ht hold
            ' the transport schedule; both seconds stay 0.
            Dim hp As Integer, hpm As Integer, hps As Integer = 0, hpi As Integer, hpu As Integer
            Dim ht As Integer, htm As Integer, hts As Integer = 0, hti As Integer, htu As Integer

            hp = Me.dtpFirstProcAt.Value.Hour
            hpm = Me.dtpFirstProcAt.Value.Minute
            hpi = Val(Me.txtProcInterval.Text)
            If Me.cboProcUnit.Text = sMin Then hpu = 0 Else hpu = 1

            ht = Me.dtpFirstTranspAt.Value.Hour
            htm = Me.dtpFirstTranspAt.Value.Minute
            hti = Val(Me.txtTranspInterval.Text)
            If Me.cboTranspUnit.Text = sMin Then htu = 0 Else htu = 1

            ' Arguments go as five processing values and then five transport values, each in the
            ' order hour, minute, second, interval, unit.
            iRet = SetIndependentProcessingW(hp, hpm, hps, hpi, hpu, ht, htm, hts, hti, htu)
            Select Case iRet
                Case 0
                Case VARIABLE_INTEGER_INITIALVALUE
                    MsgBox(sNoSvrResponse & " [SetTimingPrefs, SetIndependentProcessingW]", , sMainFormTitle)
                Case Else
                    MsgBox(sFunctionErrIn & " [SetTimingPrefs, SetIndependentProcessingW: " & iRet & "]", , sMainFormTitle)
            End Select
        End If
    End Sub

    Private Sub fraProcAndTransT_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fraProcAndTransT.Enter

    End Sub

    ''' <summary>
    ''' The form closes even when a setter reported an error; any message box is shown before
    ''' closing.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        SetTimingPrefs()
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub optManual_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optManual.CheckedChanged
        EnableEditingProcessing(False)
        EnableEditingTransport(False)
    End Sub

    Private Sub optManual_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optManual.Click

    End Sub

    ''' <summary>
    ''' KeyPreview lets F1 reach the form's KeyDown handler while a child control has focus. Unit
    ''' items are added before GetTimingPrefs sets the combo text.
    ''' </summary>
    Private Sub frmTimingPref_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.KeyPreview = True

        cboProcUnit.Items.Add(sHr)
        cboProcUnit.Items.Add(sMin)
        cboTranspUnit.Items.Add(sHr)
        cboTranspUnit.Items.Add(sMin)

        GetTimingPrefs()
    End Sub

    Private Sub optSimult_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optSimult.CheckedChanged
        EnableEditingProcessing(True)
        EnableEditingTransport(False)
    End Sub

    Private Sub optSimult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSimult.Click

    End Sub

    Private Sub optIndependent_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optIndependent.CheckedChanged
        EnableEditingProcessing(True)
        EnableEditingTransport(True)
    End Sub

    Private Sub optIndependent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optIndependent.Click

    End Sub

    ''' <summary>
    ''' F1 opens this dialog's topic in the help file named by sHelpFile.
    ''' </summary>
    Private Sub frmTimingPref_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F1 Then
            Help.ShowHelp(Me, sHelpFile, "maxpeer/Processing_and_Transport_Times_dialog.htm")
        End If
    End Sub
End Class
