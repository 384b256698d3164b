' Edits the FTP transport settings of one address-book entry: primary and secondary server
' addresses, their ports and a password. Load snapshots the address and port boxes as the caller
' filled them, then reads the stored encrypted password into the password box. OK checks that
' addresses and ports are paired, saves the addresses and password only when one of them changed,
' and saves each port only when its text changed and is not empty. Any nonzero save result turns
' the result to Cancel. The Load snapshots decide which saves run and whether the restart notice
' appears.
Option Strict Off
Option Explicit On


Partial Public Class FrmFtpTransportProperties
    ''' <summary>
    ''' Passed as the address kind to both the read and the save call, so both work on the same
    ''' entry.
    ''' </summary>
    Private Const FTP_ADDR As Integer = 0

    ''' <summary>
    ''' Box contents captured at Load; OK compares against them to skip saves of unchanged values.
    ''' </summary>
    Dim sOldFtpAddr As String = ""
    Dim sOldFtpAddr2 As String = ""
    Dim sOldFtpPort As String = ""
    Dim sOldFtpPort2 As String = ""
    ''' <summary>
    ''' Encrypted password read at Load. A password box that still matches it means the user typed
    ''' no new password.
    ''' </summary>
    Dim sEncryptedPwd As String = ""

    ''' <summary>
    ''' Must be set before the form loads, because Load reads the transport address with it.
    ''' </summary>
    Public Property sAddressBook() As String
        Get
            sAddressBook = m_sAddressBook
        End Get
        Set(ByVal Value As String)
            m_sAddressBook = Value
        End Set
    End Property

    Dim m_sAddressBook As String = ""

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim AddrBkId As Integer
        Dim lRet As Integer
        Dim iPort As Integer
        Dim bInvalidFtpPort As Boolean = False

        ' A port is checked as a whole number, since a pasted text bypasses the KeyPress filter.
        If TextBoxSvrAddr.Text.Length > 0 And Not Integer.TryParse(TextBoxPort.Text, iPort) Then
            MsgBox("Primary FTP port cannot be empty.", MsgBoxStyle.Exclamation, "MaxExchange")
            TextBoxPort.Focus()
            Exit Sub
        End If

        ' A port without an address is rejected. An address without a port is caught by the check
        ' above.
        If TextBoxPort.Text.Length > 0 And TextBoxSvrAddr.Text.Length = 0 Then
            MsgBox("Primary FTP address cannot be empty.", MsgBoxStyle.Exclamation, "MaxExchange")
            TextBoxSvrAddr.Focus()
            Exit Sub
        End If

        If TextBoxSvrAddr2.Text.Length > 0 And Not Integer.TryParse(TextBoxPort2.Text, iPort) Then
            MsgBox("Secondary FTP port cannot be empty.", MsgBoxStyle.Exclamation, "MaxExchange")
            TextBoxPort2.Focus()
            Exit Sub
        End If

        If TextBoxPort2.Text.Length > 0 And TextBoxSvrAddr2.Text.Length = 0 Then
            MsgBox("Secondary FTP address cannot be empty.", MsgBoxStyle.Exclamation, "MaxExchange")
            TextBoxSvrAddr2.Focus()
            Exit Sub
        End If

        ' A secondary address needs a primary one; only the secondary filled is rejected, with
        ' focus on the primary.
        If TextBoxSvrAddr2.Text.Length > 0 And TextBoxSvrAddr.Text.Length = 0 Then
            MsgBox("Primary FTP address cannot be empty.", MsgBoxStyle.Exclamation, "MaxExchange")
            TextBoxSvrAddr.Focus()
            Exit Sub
        End If

        ' Starts as OK only once the fields are accepted, and is lowered to Cancel by any failed
        ' save below, so the restart notice further down appears only when every save succeeded.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        ' The id box holds hexadecimal text, so "1A" parses to 26. Text that is not hex throws
        ' here.
        AddrBkId = Integer.Parse(TextBoxAddrBkId.Text, System.Globalization.NumberStyles.HexNumber)

        ' Addresses and password are written by one call, so a change to any one of them rewrites
        ' all three.
        If sOldFtpAddr <> TextBoxSvrAddr.Text Or _
          sOldFtpAddr2 <> TextBoxSvrAddr2.Text Or _
          TextBoxPwd.Text <> sEncryptedPwd Then

            If (TextBoxPwd.Text <> sEncryptedPwd) Then
                ' if the current password
                ' in its raw form is not the same as the encrypted password
                ' then, encrypt it
                Dim maxEEventsEncr As MaxExchEventsLib.MaxExchEvents
                maxEEventsEncr = New MaxExchEventsLib.MaxExchEventsClass
                ' sEncryptedPwd is handed to Encrypt and is then sent as the password in the save
                ' below.
                maxEEventsEncr.Encrypt(TextBoxPwd.Text, sEncryptedPwd)
            End If
            lRet = SetTransportAddressW(sAddressBook, AddrBkId, FTP_ADDR, TextBoxSvrAddr.Text, TextBoxSvrAddr2.Text, sEncryptedPwd)
            If lRet <> 0 Then
                MsgBox("Failed to save transport address", MsgBoxStyle.Exclamation, sMainFormTitle)
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            End If

        End If

        ' A port cleared to empty is never saved. A port with an address is a whole number (checked
        ' above) and the box holds at most five characters, so it stays within 0 to 99999.
        If sOldFtpPort <> TextBoxPort.Text And TextBoxPort.Text.Length > 0 Then
            iPort = Integer.Parse(TextBoxPort.Text)
            lRet = SetFtpPortW(iPort)
            If lRet <> 0 Then
                MsgBox("Failed to save FTP port number", MsgBoxStyle.Exclamation, sMainFormTitle)
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            End If
        End If

        ' Same rule for the secondary port, through its own setter.
        If sOldFtpPort2 <> TextBoxPort2.Text And TextBoxPort2.Text.Length > 0 Then
            iPort = Integer.Parse(TextBoxPort2.Text)
            lRet = SetFtpPort2W(iPort)
            If lRet <> 0 Then
                MsgBox("Failed to save FTP port number", MsgBoxStyle.Exclamation, sMainFormTitle)
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            End If
        End If

        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
            ' Only address or port changes bring the notice; a password-only change does not.
            If sOldFtpAddr <> TextBoxSvrAddr.Text Or _
             sOldFtpAddr2 <> TextBoxSvrAddr2.Text Or _
             sOldFtpPort <> TextBoxPort.Text Or _
             sOldFtpPort2 <> TextBoxPort2.Text Then
                MsgBox("The MaxExchange Service must be re-started for the new settings to take affect.")
            End If
        End If
        ' Reached on every path past the field checks, failed saves included, so the caller reads
        ' DialogResult for the outcome.
        Me.Close()
    End Sub

    Private Sub FrmFtpTransportProperties_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        ' Shifts the modifier bits down: Shift (&H10000) gives 1, Ctrl (&H20000) gives 2, Alt
        ' (&H40000) gives 4.
        Dim Shift As Integer = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.F1 Then
        End If
    End Sub


    Private Sub TextBoxPort_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxPort.KeyPress
        ' Only digits and Backspace reach the box; any other key is swallowed with a beep, so
        ' typing "2a1" leaves "21".
        If Not System.Char.IsDigit(eventArgs.KeyChar) Then
            If eventArgs.KeyChar = ChrW(Keys.Back) Then
                eventArgs.Handled = False
            Else
                eventArgs.Handled = True
                Beep()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same filter as the primary port box.
    ''' </summary>
    Private Sub TextBoxPort2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxPort2.KeyPress
        If Not System.Char.IsDigit(eventArgs.KeyChar) Then
            If eventArgs.KeyChar = ChrW(Keys.Back) Then
                eventArgs.Handled = False
            Else
                eventArgs.Handled = True
                Beep()
            End If
        End If
    End Sub

    Private Sub FrmFtpTransportProperties_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Taken before the stored values are read, so the snapshot is what the caller put in the
        ' boxes.
        sOldFtpAddr = TextBoxSvrAddr.Text
        sOldFtpAddr2 = TextBoxSvrAddr2.Text
        sOldFtpPort = TextBoxPort.Text
        sOldFtpPort2 = TextBoxPort2.Text

        Dim AddrBkId As Integer
        Dim Addr As String = ""
        Dim Addr2 As String = ""

        AddrBkId = Integer.Parse(TextBoxAddrBkId.Text, System.Globalization.NumberStyles.HexNumber)
        ' The stored addresses land in Addr and Addr2. Only the password is shown on the form.
        GetTransportAddressW(sAddressBook, AddrBkId, FTP_ADDR, Addr, Addr2, sEncryptedPwd)

        ' The box shows the encrypted text, so leaving it untouched makes it equal sEncryptedPwd
        ' and OK encrypts nothing.
        TextBoxPwd.Text = sEncryptedPwd
    End Sub

    ''' <summary>
    ''' Checks only the primary pair: an address with an empty port cancels validation and selects
    ''' the port text.
    ''' </summary>
    Private Sub FrmFtpTransportProperties_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles MyBase.Validating

        If TextBoxSvrAddr.Text.Length > 0 And TextBoxPort.Text.Length = 0 Then
            eventArgs.Cancel = True
            TextBoxPort.Select(0, TextBoxPort.Text.Length)
            MsgBox("Primary FTP port cannot be empty.", MsgBoxStyle.Exclamation, "MaxExchange")
        End If
    End Sub
End Class
