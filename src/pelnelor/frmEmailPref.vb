' Lets the user view and change email preferences: the mail system, a login name or profile, a
' password, a maximum packet size and two option flags. frmEmailPref_Load calls GetEmailPrefs,
' which reads the type and the options through GetEmailTypeW and GetEmailOptsW and sets the
' controls. Setting the radio buttons and the seven-bit box raises their CheckedChanged handlers,
' which enable or disable the matching fields. cmdOK_Click checks the size, then SetEmailPrefs
' writes the values back through SetEmailTypeW and SetEmailOptsW. The fields hold the loaded
' values, so a save can tell whether anything changed.
Imports MaxExchEventsLib
Public Class frmEmailPref

    ''' <summary>
    ''' Email type as last loaded or saved, compared in SetEmailPrefs to decide whether
    ''' SetEmailTypeW is called again.
    ''' </summary>
    Private m_iEmailType As Integer
    Private m_sLoginId As String = ""
    ''' <summary>
    ''' Password text as of the last save; it starts empty and is never filled on load, unlike
    ''' m_sEncryptedPwd.
    ''' </summary>
    Private m_sPassword As String = ""
    ''' <summary>
    ''' Encrypted password exactly as GetEmailTypeW returned it, and the value that SetEmailTypeW
    ''' writes back.
    ''' </summary>
    Private m_sEncryptedPwd As String = ""
    Private m_iMaxPacketSize As Integer
    Private m_bPartialPacketWarning As Boolean
    Private m_bSevenBitInternetFormat As Boolean
    ''' <summary>
    ''' Used only to encrypt a newly typed password before it is saved.
    ''' </summary>
    Private maxEEventsEncr As New MaxExchEvents

    Private Sub GetEmailPrefs()
        ' retval starts at the sentinel, so a result still equal to it after the call is reported
        ' as no server response rather than as an error code.
        Dim retval As Integer = VARIABLE_INTEGER_INITIALVALUE

        ' The three fields passed here are read right after the call to fill the controls.
        retval = GetEmailTypeW(m_iEmailType, m_sLoginId, m_sEncryptedPwd)
        Select Case retval
            Case VARIABLE_INTEGER_INITIALVALUE
                MsgBox(sNoSvrResponse & " [GetEmailPrefs, GetEmailTypeW]", MsgBoxStyle.OkOnly, sMainFormTitle)
            Case 0
                ' Both Outlook values select the same button, and EMPREF_OFFOLD shares one with
                ' EMPREF_MSEXCS, so saving without changes writes EMPREF_MSMAIL_OUTLOOK or
                ' EMPREF_MSEXCS, not the loaded value. Unknown types fall back to the Other
                ' button.
                Select Case m_iEmailType
                    Case EMPREF_MSMAIL_OUTLOOK
                        optOutlook.Checked = True
                        TextBoxLoginId.Text = m_sLoginId
                    Case EMPREF_MSMAIL_OUTLOOKEXPRESS
                        optOutlook.Checked = True
                        TextBoxLoginId.Text = m_sLoginId
                    Case EMPREF_OFFOLD, EMPREF_MSEXCS
                        optMicrosoftES.Checked = True
                        TextBoxLoginId.Text = m_sLoginId
                    Case EMPREF_LTMAIL
                        optLotusMail.Checked = True
                        TextBoxLoginId.Text = m_sLoginId
                        ' The encrypted string, not plain text, goes into the password box;
                        ' SetEmailPrefs relies on this to avoid encrypting it a second time.
                        TextBoxLoginPwd.Text = m_sEncryptedPwd
                    Case EMPREF_LTCCML
                        optLotusCC.Checked = True
                        TextBoxLoginId.Text = m_sLoginId
                        TextBoxLoginPwd.Text = m_sEncryptedPwd
                    Case EMPREF_NOVGRW
                        optNovellGW.Checked = True
                        TextBoxLoginId.Text = m_sLoginId
                        TextBoxLoginPwd.Text = m_sEncryptedPwd
                    Case EMPREF_OTHER
                        optOtherEm.Checked = True
                        TextBoxLoginId.Text = m_sLoginId
                        TextBoxLoginPwd.Text = m_sEncryptedPwd
                    Case Else
                        optOtherEm.Checked = True
                        TextBoxLoginId.Text = m_sLoginId
                        TextBoxLoginPwd.Text = m_sEncryptedPwd
                End Select
            Case Else
                MsgBox(sFunctionErrIn & " [GetEmailPrefs, GetEmailTypeW: " & retval & "]", MsgBoxStyle.OkOnly, sMainFormTitle)
        End Select

        retval = VARIABLE_INTEGER_INITIALVALUE
        retval = GetEmailOptsW(m_iMaxPacketSize, m_bPartialPacketWarning, m_bSevenBitInternetFormat)

        Select Case retval
            Case VARIABLE_INTEGER_INITIALVALUE
                MsgBox(sNoSvrResponse & " [GetEmailPrefs, GetEmailOptsW]", MsgBoxStyle.OkOnly, sMainFormTitle)
            Case 0
                ' The size is set before the seven-bit box, because checking that box runs
                ' chkUse7bit_CheckedChanged, which disables the size field and replaces its text
                ' with "0".
                txtMaxSize.Text = m_iMaxPacketSize.ToString
                chkUse7bit.Checked = m_bSevenBitInternetFormat
                chkShowPartWarn.Checked = m_bPartialPacketWarning
            Case Else
                MsgBox(sFunctionErrIn & " [GetEmailPrefs, GetEmailOptsW: " & retval & "]", MsgBoxStyle.OkOnly, sMainFormTitle)
        End Select
    End Sub

    Private Sub SetEmailPrefs()
        ' Starts as EMPREF_OTHER so a type is saved even if no button is checked; each checked
        ' button then overwrites it in turn.
        Dim iEmailType As Integer = EMPREF_OTHER
        Dim iMaxsize As Integer
        Dim retval As Integer = VARIABLE_INTEGER_INITIALVALUE
        Dim bSevenBit As Boolean
        Dim bPartialWarn As Boolean

        If optOutlook.Checked = True Then
            iEmailType = EMPREF_MSMAIL_OUTLOOK
        End If
        If optMicrosoftES.Checked = True Then
            iEmailType = EMPREF_MSEXCS
        End If
        If optLotusMail.Checked = True Then
            iEmailType = EMPREF_LTMAIL
        End If
        If optLotusCC.Checked = True Then
            iEmailType = EMPREF_LTCCML
        End If
        If optNovellGW.Checked = True Then
            iEmailType = EMPREF_NOVGRW
        End If
        If optOtherEm.Checked = True Then
            iEmailType = EMPREF_OTHER
        End If
        ' Or evaluates all three comparisons. Because m_sPassword starts empty, the first save
        ' after loading takes this branch whenever the password box is not empty.
        If iEmailType <> m_iEmailType Or _
            m_sLoginId <> TextBoxLoginId.Text Or _
            m_sPassword <> TextBoxLoginPwd.Text Then
            m_sLoginId = TextBoxLoginId.Text
            m_sPassword = TextBoxLoginPwd.Text
            ' A password box that still holds the loaded encrypted text equals m_sEncryptedPwd, so
            ' it is saved unchanged. For example, loaded "X9" with the box untouched gives
            ' m_sPassword = "X9" and no call to Encrypt. Any other text is encrypted, and an empty
            ' box clears the stored value.
            If m_sPassword <> m_sEncryptedPwd Then
                If m_sPassword = "" Then
                    m_sEncryptedPwd = ""
                Else
                    maxEEventsEncr.Encrypt(m_sPassword, m_sEncryptedPwd)
                End If
            End If
            retval = SetEmailTypeW(iEmailType, m_sLoginId, m_sEncryptedPwd)

            Select Case retval
                ' Success shows nothing; failures only show a message, and saving continues with
                ' the options.
                Case 0
                Case VARIABLE_INTEGER_INITIALVALUE
                    MsgBox(sNoSvrResponse & " [SetEmailPrefs, SetEmailTypeW]", MsgBoxStyle.OkOnly, sMainFormTitle)
                Case Else
                    MsgBox(sFunctionErrIn & " [SetEmailPrefs, SetEmailTypeW: " & retval & "]", MsgBoxStyle.OkOnly, sMainFormTitle)
            End Select
        End If

        ' Val reads leading digits and returns a Double, which is narrowed to Integer here. The
        ' options are written on every save, even when nothing changed.
        iMaxsize = Val(txtMaxSize.Text)
        bSevenBit = chkUse7bit.Checked
        bPartialWarn = chkShowPartWarn.Checked
        retval = VARIABLE_INTEGER_INITIALVALUE
        retval = SetEmailOptsW(iMaxsize, bPartialWarn, bSevenBit)

        Select Case retval
            Case 0
            Case VARIABLE_INTEGER_INITIALVALUE
                MsgBox(sNoSvrResponse & " [SetEmailPrefs, SetEmailOptsW]", MsgBoxStyle.OkOnly, sMainFormTitle)
            Case Else
                MsgBox(sFunctionErrIn & " [SetEmailPrefs, SetEmailOptsW: " & retval & "]", MsgBoxStyle.OkOnly, sMainFormTitle)
        End Select

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' When seven-bit format is checked the size field is disabled and holds "0", so it is not
        ' checked.
        If txtMaxSize.Enabled = True Then
            If txtMaxSize.Text.Length < 1 Then
                MsgBox("Maximum size must be between 0 and 32000 KB", MsgBoxStyle.Critical, sMainFormTitle)
                txtMaxSize.Focus()
                Exit Sub
            End If
            ' IsNumeric comes first so that a numeric comparison is only reached with numeric
            ' text. Val caps the value at 32000 KB, so "32001" is rejected and "32000" passes.
            If Not IsNumeric(txtMaxSize.Text) OrElse txtMaxSize.Text < 0 Or Val(txtMaxSize.Text) > 32000 Then
                MsgBox("Maximum size must be between 0 and 32000 KB", MsgBoxStyle.Critical, sMainFormTitle)
                txtMaxSize.Focus()
                Exit Sub
            End If
        End If

        ' The form closes after saving, even if a save call reported a failure in a message box.
        SetEmailPrefs()
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Closes without writing anything, so values changed in the form are dropped.
        Me.Close()
    End Sub

    Private Sub frmEmailPref_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' KeyPreview lets the form's KeyDown handler see F1 while a child control has focus.
        Me.KeyPreview = True
        GetEmailPrefs()
    End Sub

    ''' <summary>
    ''' Each CheckedChanged handler acts only when its own button becomes checked, so the handler of
    ''' the button being unchecked leaves the fields alone. Password-capable types enable both
    ''' fields.
    ''' </summary>
    Private Sub optOtherEm_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optOtherEm.CheckedChanged
        If optOtherEm.Checked = True Then
            LabelLoginId.Text = "User &name:"
            LabelLoginId.Enabled = True
            TextBoxLoginId.MaxLength = 255
            TextBoxLoginId.Enabled = True
            LabelPwd.Enabled = True
            TextBoxLoginPwd.Enabled = True
        End If
    End Sub

    Private Sub chkUse7bit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUse7bit.CheckedChanged
        ' Unchecking re-enables the size field but leaves its "0" in place, so the earlier size
        ' has to be typed again.
        If chkUse7bit.Checked Then
            txtMaxSize.Enabled = False
            txtMaxSize.Text = "0"
        Else
            txtMaxSize.Enabled = True
        End If
    End Sub

    Private Sub frmEmailPref_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F1 Then
            Help.ShowHelp(Me, sHelpFile, "maxpeer/Advanced_Email_Preferences_Dialog_Box.htm")
        End If
    End Sub

    Private Sub optMicrosoftES_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optMicrosoftES.CheckedChanged
        ' Profile-based types use only the name field, so the password controls are disabled, but
        ' their text is kept and still compared and saved by SetEmailPrefs.
        If optMicrosoftES.Checked = True Then
            LabelLoginId.Text = "Email pro&file:"
            LabelLoginId.Enabled = True
            TextBoxLoginId.MaxLength = 255
            TextBoxLoginId.Enabled = True
            LabelPwd.Enabled = False
            TextBoxLoginPwd.Enabled = False
        End If
    End Sub

    Private Sub optLotusMail_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optLotusMail.CheckedChanged
        If optLotusMail.Checked = True Then
            LabelLoginId.Text = "User &name:"
            LabelLoginId.Enabled = True
            TextBoxLoginId.MaxLength = 255
            TextBoxLoginId.Enabled = True
            LabelPwd.Enabled = True
            TextBoxLoginPwd.Enabled = True
        End If
    End Sub

    Private Sub optLotusCC_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optLotusCC.CheckedChanged
        If optLotusCC.Checked = True Then
            LabelLoginId.Text = "User &name:"
            LabelLoginId.Enabled = True
            TextBoxLoginId.MaxLength = 255
            TextBoxLoginId.Enabled = True
            LabelPwd.Enabled = True
            TextBoxLoginPwd.Enabled = True
        End If
    End Sub

    Private Sub optNovellGW_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optNovellGW.CheckedChanged
        If optNovellGW.Checked = True Then
            LabelLoginId.Text = "User &name:"
            LabelLoginId.Enabled = True
            TextBoxLoginId.MaxLength = 255
            TextBoxLoginId.Enabled = True
            LabelPwd.Enabled = True
            TextBoxLoginPwd.Enabled = True
        End If
    End Sub

    Private Sub txtMaxSize_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMaxSize.KeyPress
        ' Blocks every typed character except digits and control keys such as Backspace; text
        ' entered any other way is still caught by the checks in cmdOK_Click.
        If Char.IsControl(e.KeyChar) = False And Char.IsDigit(e.KeyChar) = False Then
            e.Handled = True
        End If
    End Sub

    Private Sub optOutlook_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optOutlook.CheckedChanged
        ' Same field layout as optMicrosoftES_CheckedChanged: a profile name, with the password
        ' controls disabled.
        If optOutlook.Checked = True Then
            LabelLoginId.Text = "Email pro&file:"
            LabelLoginId.Enabled = True
            TextBoxLoginId.MaxLength = 255
            TextBoxLoginId.Enabled = True
            LabelPwd.Enabled = False
            TextBoxLoginPwd.Enabled = False
        End If
    End Sub
End Class
