' Edits the transport settings for one address book entry and saves them when the user clicks OK.
' On load, an HTTP entry has its stored encrypted password read into the password box through
' GetTransportAddressW. On OK, an HTTP entry with a server address is first checked by requesting
' the base URL and then the transport service page under it. A changed password is re-encrypted
' before SetTransportAddressW stores the settings. The caller must set sAddressBook before the
' form loads, because both the load and the save use it.
Imports System.Net

Partial Public Class FrmTransportProperties

    ''' <summary>
    ''' Transport type codes passed to GetTransportAddressW and SetTransportAddressW. A type text
    ''' other than "Network" or "HTTP" leaves the code at 0.
    ''' </summary>
    Private Const NET_ADDR As Integer = 1
    Private Const NET_HTTP As Integer = 2

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Address book identifier supplied by the caller and passed unchanged to both the load and the
    ''' save calls.
    ''' </summary>
    Private m_sAddressBook As String = ""
    Public Property sAddressBook() As String
        Get
            sAddressBook = m_sAddressBook
        End Get
        Set(ByVal Value As String)
            m_sAddressBook = Value
        End Set
    End Property

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        Dim nTransType As Integer
        Dim nNetAddrBookId As Integer
        ' The ID box is read as hexadecimal, so "1A" becomes 26.
        nNetAddrBookId = Integer.Parse(TextBoxAddrBkId.Text, Globalization.NumberStyles.HexNumber)

        If TextBoxTransType.Text = "Network" Then
            nTransType = NET_ADDR

        ' However, if the network type is HTTP we must
        ' verify that the networkload balancing address is valid

        ElseIf TextBoxTransType.Text = "HTTP" Then
            nTransType = NET_HTTP

            ' An empty server address skips the connection check entirely and goes straight to the
            ' password step.
            If TextBoxSvrAddr.Text <> "" Then

                Dim objWebReq As WebRequest
                Dim svrAddr As String = ""
                Dim objWebResp As WebResponse

                Try

                    svrAddr = TextBoxSvrAddr.Text
                    objWebReq = WebRequest.Create(svrAddr)
                    ' The wait cursor is shown only while GetResponse blocks, and is reset as soon
                    ' as it returns.
                    Cursor.Current = Cursors.WaitCursor
                    objWebResp = objWebReq.GetResponse
                    Cursor.Current = Cursors.Default

                    If svrAddr.EndsWith("/") Then

                        svrAddr = svrAddr + "MaxExchWebServiceTransport.asmx"

                    Else

                        svrAddr = svrAddr + "/MaxExchWebServiceTransport.asmx"
                    End If

                    ' The first request is aborted and its response closed before the second
                    ' probe, so no connection stays open.
                    objWebReq.Abort()
                    objWebReq = WebRequest.Create(svrAddr)
                    objWebResp.Close()
                    Cursor.Current = Cursors.WaitCursor
                    objWebResp = objWebReq.GetResponse
                    Cursor.Current = Cursors.Default
                    objWebResp.Close()

                Catch er As UriFormatException

                    MessageBox.Show(Me, "The HTTP connection failed. Please ensure the server's URL is correct. If the connection issue persists, check with the system administrator to ensure the MaxExchange server, the IIS Admin and World Wide Web services are running, and that the firewall is set up properly." & vbLf & er.Message, "MaxExchange", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub

                Catch we As WebException

                    ' A protocol error means the server answered with an HTTP status. Any other
                    ' failure, such as a timeout or a name lookup error, falls to the generic
                    ' message.
                    Select Case we.Status

                        Case WebExceptionStatus.ProtocolError

                            Dim wr As HttpWebResponse

                            wr = CType(we.Response, HttpWebResponse)

                            Select Case wr.StatusCode

                                ' A 403 from the base URL is tolerated. The service page is probed
                                ' instead, and only a failure there rejects the address.
                                Case HttpStatusCode.Forbidden

                                    If svrAddr.EndsWith("/") Then
                                        svrAddr = svrAddr + "MaxExchWebServiceTransport.asmx"
                                    Else
                                        svrAddr = svrAddr + "/MaxExchWebServiceTransport.asmx"
                                    End If

                                    Try
                                        Dim oReq As WebRequest = WebRequest.Create(svrAddr)
                                        Cursor.Current = Cursors.WaitCursor
                                        Dim oResp As WebResponse = oReq.GetResponse
                                        Cursor.Current = Cursors.Default
                                        oResp.Close()
                                    Catch e3 As WebException
                                        ' Reaching this point means the host answered but has no
                                        ' working transport service page.
                                        MessageBox.Show("The URL address you have entered is not a MaxExchange transport server.", "MaxExchange", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        Exit Sub
                                    Catch e2 As Exception
                                        MessageBox.Show(Me, "The HTTP connection failed. Please ensure the server's URL is correct. If the connection issue persists, check with the system administrator to ensure the MaxExchange server, the IIS Admin and World Wide Web services are running, and that the firewall is set up properly." & vbLf & e2.Message, "MaxExchange", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        Exit Sub
                                    End Try

                                ' Every status other than 403 shows the same message, whatever the
                                ' actual code was.
                                Case Else

                                    MessageBox.Show("HTTP Error 404 - The HTTP connection failed. Please ensure the server's URL is correct. If the connection issue persists, check with the system administrator to ensure the MaxExchange server, the IIS Admin and World Wide Web services are running, and that the firewall is set up properly.", "MaxExchange", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    Exit Sub

                            End Select

                        Case Else

                            MessageBox.Show("The HTTP connection failed. Please ensure the server's URL is correct. If the connection issue persists, check with the system administrator to ensure the MaxExchange server, the IIS Admin and World Wide Web services are running, and that the firewall is set up properly.", "MaxExchange", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Sub

                    End Select

                Catch ex As System.Exception

                    MessageBox.Show(Me, "The HTTP connection failed. Please ensure the server's URL is correct. If the connection issue persists, check with the system administrator to ensure the MaxExchange server, the IIS Admin and World Wide Web services are running, and that the firewall is set up properly." & vbLf & ex.Message, "MaxExchange", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub

                End Try
            End If

            ' Check to see if the password entered is different than the
            ' one stored in our local variable. If the password has been
            ' changed we need to make sure this new password gets encrypted.

            If TextBoxPwd.Text <> sEncryptedPwd Then

                Dim oMeRaiseEvent As MaxExchEventsLib.IMaxExchRaiseEvents
                oMeRaiseEvent = New MaxExchEventsLib.MaxExchEventsClass

                oMeRaiseEvent.Encrypt(TextBoxPwd.Text, sEncryptedPwd)

            End If

        End If

        ' A nonzero return counts as failure, and the dialog stays open so the user can retry. On
        ' success, setting DialogResult closes a modal dialog.
        If SetTransportAddressW(Me.sAddressBook, nNetAddrBookId, nTransType, TextBoxSvrAddr.Text, "", sEncryptedPwd) <> 0 Then
            MsgBox("Failed to save transport address", MsgBoxStyle.Exclamation, sMainFormTitle)
        Else
            Me.DialogResult = DialogResult.OK
        End If

    End Sub

    Private Sub FrmTransportProperties_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' F1 opens the "Properties.htm" topic in the application help file.
        If e.KeyCode = Keys.F1 Then
            Help.ShowHelp(Me, sHelpFile, "Properties.htm")
        End If
    End Sub

    ''' <summary>
    ''' Stored encrypted password, filled by the load handler for HTTP entries and compared against
    ''' the password box on OK. It stays empty for other types.
    ''' </summary>
    Dim sEncryptedPwd As String = ""
    Private Sub FrmTransportProperties_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Figures out if the user's selected network is HTTP.
        If (TextBoxTransType.Text = "HTTP") Then
            Dim nNetAddrBookId As Integer
            Dim sNET_ADDR As String = ""
            nNetAddrBookId = Integer.Parse(TextBoxAddrBkId.Text, Globalization.NumberStyles.HexNumber)
            ' The HTTP type code is passed, and sEncryptedPwd is given to receive the stored
            ' password that is shown next.
            GetTransportAddressW(Me.sAddressBook, nNetAddrBookId, NET_HTTP, "", sNET_ADDR, sEncryptedPwd)
            TextBoxPwd.Enabled = True
            TextBoxPwd.Text = sEncryptedPwd
        Else
            TextBoxPwd.Enabled = False
        End If

    End Sub

End Class
