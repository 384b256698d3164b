' Collects an HTTP server URL, password and address book ID, and before accepting them probes the
' URL to check that it answers and that a fixed .asmx service page exists under it. The OK handler
' first requests the entered URL. On success it appends the page name and requests that too, and
' on an HTTP 403 it tries the page directly. Any failed probe shows a message and leaves the
' dialog open, and only after the probes pass are the three boxes checked for blanks.
Option Explicit On
Option Strict On

Imports System.Net
Imports System.ComponentModel

''' <summary>
''' Form that asks for connection info to connect to an HTTP server.
''' </summary>
Public Class FrmHttpConnect
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Read only by the Load handler, so the caller must set it before the form is shown; True
    ''' switches the caption to the retry title.
    ''' </summary>
    Public bRetry As Boolean = False

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The probe runs first whenever the URL box is non-empty and every failure exits early, so the
    ''' password and address book ID are checked only once the server has answered.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles cmdOK.Click
        Dim oReq As WebRequest
        Dim oRes As WebResponse
        Dim sUrl As String = ""

        If Me.TextBoxSvrAddr.Text <> "" Then
            Try
                sUrl = Me.TextBoxSvrAddr.Text

                ' Retrieving a WebReqest and WebResponse Object
                oReq = WebRequest.Create(sUrl)
                Cursor.Current = Cursors.WaitCursor
                ' GetResponse blocks until the server replies, and an HTTP error status surfaces
                ' as a WebException, so reaching the next line means the entered URL answered
                ' successfully.
                oRes = oReq.GetResponse
                Cursor.Current = Cursors.Default
                ' If still here, it's a web page
                If sUrl.EndsWith("/") Then
                    sUrl &= "MaxExchWebServiceTransport.asmx"
                Else
                    sUrl &= "/MaxExchWebServiceTransport.asmx"
                End If
                ' Get a web request from the new Url and nullify the response info
                ' oRes returned from the original server
                oReq.Abort()
                oReq = WebRequest.Create(sUrl)
                oRes.Close()
                Cursor.Current = Cursors.WaitCursor
                oRes = oReq.GetResponse()
                Cursor.Current = Cursors.Default
                ' Only success matters here; the body is never read, and closing the response
                ' frees the connection.
                oRes.Close()

            Catch UriExcept As UriFormatException
                MessageBox.Show(Me, "The HTTP connection failed. Please ensure " & _
                "the server's URL is correct. If the connection issue persists, " & _
                "check with the system administrator to ensure the MaxExchange " & _
                "server, the IIS Admin and World Wide Web services are running, and that" & _
                " the firewall is set up properly." & vbLf & _
                UriExcept.Message, "MaxExchange", MessageBoxButtons.OK, _
                MessageBoxIcon.Stop)
                Exit Sub
            Catch WebExec As WebException
                ' If WebException, "unwrap" and check status
                Select Case WebExec.Status
                    Case WebExceptionStatus.ProtocolError
                        Dim r As HttpWebResponse = _
                        CType(WebExec.Response, HttpWebResponse)
                        Select Case r.StatusCode

                            ' A 403 on the entered address is not treated as failure: the service
                            ' page under it is tried instead, and if that answers the code falls
                            ' through to the field checks.
                            Case HttpStatusCode.Forbidden
                                If sUrl.EndsWith("/") Then
                                    sUrl &= "MaxExchWebServiceTransport.asmx"
                                Else
                                    sUrl &= "/MaxExchWebServiceTransport.asmx"
                                End If

                                Try
                                    ' Retrieving a WebReqest and WebResponse Object
                                    oReq = WebRequest.Create(sUrl)
                                    Cursor.Current = Cursors.WaitCursor
                                    oRes = oReq.GetResponse()
                                    Cursor.Current = Cursors.Default
                                    oRes.Close()

                                Catch WebExc2 As WebException
                                    MessageBox.Show("The URL address you have " & _
                                    "entered is not a MaxExchange transport server.", "MaxExchange", MessageBoxButtons.OK, _
                                    MessageBoxIcon.Stop)
                                    Exit Sub
                                Catch eTest As Exception
                                    MessageBox.Show(Me, "The HTTP connection failed. " & _
                                    "Please ensure the server's URL is correct. If the connection issue persists, " & _
                                    "check with the system administrator to ensure the MaxExchange server, the " & _
                                    "IIS Admin and World Wide Web services are running, and that the firewall " & _
                                    "is set up properly." & vbLf & eTest.Message, "MaxExchange", MessageBoxButtons.OK, _
                                    MessageBoxIcon.Stop)
                                    Exit Sub
                                End Try

                            ' Every status other than 403 gets this same message, whatever its
                            ' code.
                            Case Else
                                MessageBox.Show("HTTP Error 404 - The HTTP connection failed. " & _
                                                    "Please ensure the server's URL is correct. If the connection issue persists, " & _
                                                    "check with the system administrator to ensure the MaxExchange server, the " & _
                                                    "IIS Admin and World Wide Web services are running, and that the firewall " & _
                                                    "is set up properly.", "MaxExchange", MessageBoxButtons.OK, _
                                                    MessageBoxIcon.Stop)
                                Exit Sub

                        End Select

                    Case Else 'Other WebExceptionStatus Codes
                        MessageBox.Show("The HTTP connection failed. Please ensure " & _
                        "the server's URL is correct. If the connection issue persists, " & _
                        "check with the system administrator to ensure the MaxExchange " & _
                        "server, the IIS Admin and World Wide Web services are running, and that" & _
                        " the firewall is set up properly.", "MaxExchange", MessageBoxButtons.OK, _
                        MessageBoxIcon.Stop)
                        Exit Sub

                End Select

            Catch eTest As Exception
                ' Catch any other exception
                MessageBox.Show(Me, "The HTTP connection failed. Please ensure " & _
                "the server's URL is correct. If the connection issue persists, " & _
                "check with the system administrator to ensure the MaxExchange " & _
                "server, the IIS Admin and World Wide Web services are running, and that" & _
                " the firewall is set up properly." & vbLf & eTest.Message, "MaxExchange", MessageBoxButtons.OK, _
                MessageBoxIcon.Stop)
                Exit Sub
            End Try

        End If

        'Some verification of the other fields
        If Me.TextBoxSvrAddr.Text = "" Then
            MsgBox("Please enter the URL of your HTTP server provided to you by " & _
            "your system administrator.", MsgBoxStyle.Exclamation, sMainFormTitle)
        ElseIf Me.TextBoxPwd.Text = "" Then
            MsgBox("Please enter the password of the HTTP server provided to " & _
            "you by your system administrator.", MsgBoxStyle.Exclamation, sMainFormTitle)
        ElseIf Me.TextBoxAddrBkId.Text = "" Then
            MsgBox("Please enter the Address Book ID provided to you by your " & _
            "system administrator.", MsgBoxStyle.Exclamation, sMainFormTitle)
        Else
            'Valid entry
            Me.Close()
            ' OK tells the caller that all three fields passed the probe and the blank checks.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub FrmHttpConnect_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' F1 opens this dialog's topic in the help file named by sHelpFile.
        If e.KeyCode = Keys.F1 Then
            Help.ShowHelp(Me, sHelpFile, "maxpeer/HTTP_Server_Connect_Retry_HTTP_Server_Connect.htm")
        End If
    End Sub

    ''' <summary>
    ''' Shows the retry title when the connection is being retried.
    ''' </summary>
    Private Sub FrmHttpConnect_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If bRetry Then
            Me.Text = "Retry HTTP Server Connect"
        End If
    End Sub

End Class 'class FrmHttpConnect
