' Lets the user try an FTP connection before its settings are kept. On load the form preselects
' Passive and fills the port box from GetFtpSettingsW. On Test it checks the address, port and
' password, encrypts the password with the form's maxEEventsEncr object and hands everything to
' TestFtpConnectionW. While that call runs the inputs are disabled, and its integer result becomes
' one line in ListBoxTestResult. Only a result of zero copies the tested values into the sTestFtp
' variables; KeyPress keeps typed port input to digits, and F1 opens this form's help topic.
Option Strict Off
Option Explicit On

Public Class FrmTestFtp
	''' <summary>
	''' One encryptor instance lives as long as the form and is reused by every Test click to turn
	''' the typed password into the form sent to the test call.
	''' </summary>
	Dim maxEEventsEncr As New MaxExchEventsLib.MaxExchEvents

	Public Sub New()
		MyBase.New()
		
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub

    ''' <summary>
    ''' Result codes returned by TestFtpConnectionW; any other value falls to the unspecified-error
    ''' message, and codes 3 and 7 both report an address book ID error.
    ''' </summary>
    Const FTPTEST_ERR_OK As Integer = &H0
    Const FTPTEST_ERR_USR_PWD As Integer = &H1
    Const FTPTEST_ERR_CONNECT As Integer = &H2
    Const FTPTEST_ERR_GET_DIR_INFO As Integer = &H3
    Const FTPTEST_ERR_SEND_FILE As Integer = &H4
    Const FTPTEST_ERR_RECEIVE_FILE As Integer = &H5
    Const FTPTEST_ERR_DELETE_FILE As Integer = &H6
    Const FTPTEST_ERR_CHDIR As Integer = &H7

    '--------------------------------------------------------------------------------
    '* @doc
    '*
    '* @module FTP_Test.frm |
    '*
    '*****************************************************************************/
    Private Sub FrmTestFtp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim iResult As Integer
        Dim sAddress As String
        Dim sAddress2 As String
        Dim sAddressBookId As String
        Dim sEncryptedPwd As String
        Dim lMainPort As Integer
        Dim lSecondaryPort As Integer

        ' Passive is the mode preselected each time the form loads.
        RadioButtonPassive.Checked = True

        sAddress = ""
        sAddress2 = ""
        sAddressBookId = ""
        sEncryptedPwd = ""
        ' 21 is seeded so lMainPort holds a value before GetFtpSettingsW is called.
        lMainPort = 21 'Default FTP port number
        lSecondaryPort = 21
        iResult = GetFtpSettingsW(sAddress, sAddress2, sAddressBookId, sEncryptedPwd, lMainPort, lSecondaryPort)

        ' The port box is filled only when the call returns 0; on any other result it keeps the
        ' text it already had.
        If (iResult = 0) Then
            TextBoxPort.Text = lMainPort.ToString
        End If
    End Sub


    '--------------------------------------------------------------------------------
    '* @doc 
    '*
    '* @module FTP_Test.frm |
    '*
    '* <C>
    '*
    '*****************************************************************************/
    Private Sub ButtonTestFtp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonTestFtp.Click
        Dim iResult As Integer
        Dim lPort As Integer
        Dim iPassiveMode As Integer
        Dim sEncrPwd As String = ""

        iPassiveMode = 1

        ' Checks run in the order address, port, password; the first failure shows a message,
        ' focuses that box and leaves before any control is disabled. The address book ID may be
        ' empty.
        If TextBoxIPAddr.Text = "" Then
            MsgBox("Please enter an FTP address.", MsgBoxStyle.Exclamation, sMainFormTitle)
            TextBoxIPAddr.Focus()
            Return
        End If

        ' TryParse rejects empty, non-numeric or too-large text, so "" or "abc" stops here with a
        ' message.
        If Not Integer.TryParse(TextBoxPort.Text, lPort) Then
            MsgBox("Please enter a port number", MsgBoxStyle.Exclamation, sMainFormTitle)
            TextBoxPort.Focus()
            Return
        End If

        If TextBoxPassword.Text = "" Then
            MsgBox("Please enter a password.", MsgBoxStyle.Exclamation, sMainFormTitle)
            TextBoxPassword.Focus()
            Return
        End If

        'Disable various objects until FTP test has completed to prevent
        'the user from overlapping button presses
        TextBoxIPAddr.Enabled = False
        TextBoxPort.Enabled = False
        TextBoxPassword.Enabled = False
        TextBoxAddrBkId.Enabled = False
        RadioButtonPassive.Enabled = False
        RadioButtonActive.Enabled = False
        RadioButtonEither.Enabled = False
        ButtonTestFtp.Enabled = False
        ListBoxTestResult.Enabled = False
        cmdCancel.Enabled = False
        ' Refresh repaints now so the greyed controls show before the blocking call below occupies
        ' the UI thread.
        Refresh()

        ' The port was checked above as a whole number (a pasted text bypasses KeyPress), and
        ' MaxLength is 5, so it is at most 99999.
        lPort = Integer.Parse(TextBoxPort.Text)


        ' Maps the selected mode to the value the test call receives: Passive gives 0, Active 1
        ' and Either 2.
        If RadioButtonPassive.Checked = True Then
            iPassiveMode = 0
        ElseIf RadioButtonActive.Checked = True Then
            iPassiveMode = 1
        ElseIf RadioButtonEither.Checked = True Then
            iPassiveMode = 2
        End If

        'Change mouse cursor
        Cursor = System.Windows.Forms.Cursors.WaitCursor

        ' Encrypt fills sEncrPwd by reference; only this encrypted text goes to the test, while
        ' the plain text is what gets kept on success.
        maxEEventsEncr.Encrypt(TextBoxPassword.Text, sEncrPwd)

        'Call DLL
        iResult = TestFtpConnectionW(TextBoxIPAddr.Text, lPort, sEncrPwd, iPassiveMode, TextBoxAddrBkId.Text)

        'Revert to normal mouse cursor
        Cursor = System.Windows.Forms.Cursors.Default

        'Enable disabled objects now that FTP test has completed
        TextBoxIPAddr.Enabled = True
        TextBoxPort.Enabled = True
        TextBoxPassword.Enabled = True
        TextBoxAddrBkId.Enabled = True
        RadioButtonPassive.Enabled = True
        RadioButtonActive.Enabled = True
        RadioButtonEither.Enabled = True
        ButtonTestFtp.Enabled = True
        ListBoxTestResult.Enabled = True
        cmdCancel.Enabled = True
        Refresh()

        ' Each test appends one line and earlier results stay in the list, so repeated tests build
        ' up a history.
        Select Case iResult

            Case FTPTEST_ERR_OK
                ListBoxTestResult.Items.Add("FTP test successful.")
                ' Values are read from the boxes as they stand now, which match what was tested
                ' because the boxes were disabled during the call.
                sTestFtpAddress = TextBoxIPAddr.Text
                sTestFtpAddressBookId = TextBoxAddrBkId.Text
                sTestFtpPwd = TextBoxPassword.Text
                lTestFtpMainPort = Integer.Parse(TextBoxPort.Text)
            Case FTPTEST_ERR_USR_PWD
                ListBoxTestResult.Items.Add("FTP test failed: user/password error.")
            Case FTPTEST_ERR_CONNECT
                ListBoxTestResult.Items.Add("FTP test failed: connect error; please check that MaxExchange Server is running and that the FTP address and the port number are correct.")
            Case FTPTEST_ERR_GET_DIR_INFO
                ListBoxTestResult.Items.Add("FTP test failed: address book ID error.")
            Case FTPTEST_ERR_SEND_FILE
                ListBoxTestResult.Items.Add("FTP test failed: send error.")
            Case FTPTEST_ERR_RECEIVE_FILE
                ListBoxTestResult.Items.Add("FTP test failed: receive error.")
            Case FTPTEST_ERR_DELETE_FILE
                ListBoxTestResult.Items.Add("FTP test failed: delete error.")
            Case FTPTEST_ERR_CHDIR
                ListBoxTestResult.Items.Add("FTP test failed: address book ID error.")
            Case Else
                ListBoxTestResult.Items.Add("FTP test failed: unspecified error.")
        End Select

      
    End Sub

	
    '--------------------------------------------------------------------------------
    '* @doc 
    '*
    '* @module FTP_Test.frm |
    '*
    '* <C>
    '*
    '*****************************************************************************/
    Private Sub TextBoxPort_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxPort.KeyPress
        ' Only non-digits are examined; backspace is passed on and any other key is discarded with
        ' a beep, so letters, spaces and signs never reach the box by typing.
        If Not Char.IsDigit(e.KeyChar) Then
            ' Backspace must be allowed so digits can be deleted.
            If e.KeyChar = ChrW(Keys.Back) Then
                e.Handled = False
            Else
                e.Handled = True
                Beep()
            End If
        End If
    End Sub

    '--------------------------------------------------------------------------------
    '* @doc UCLIENT
    '*
    '* @module FTP_Test.frm |
    '*
    '* KeyDown event handler so F1 key can be used to get help
    '*
    '*****************************************************************************/
    Private Sub FrmTestFtp_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' F1 opens the FTP_Test topic inside sHelpFile, with this form as the parent of the help
        ' window.
        If e.KeyCode = System.Windows.Forms.Keys.F1 Then
            Call Help.ShowHelp(Me, sHelpFile, "maxpeer/FTP_Test.htm")
        End If
    End Sub

End Class
