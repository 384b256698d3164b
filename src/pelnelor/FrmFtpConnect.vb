'-----------------------------------------------------------
'' Summary: Add ftp Server name dialog
'-----------------------------------------------------------

Option Strict On
Option Explicit On

'-----------------------------------------------------------
Public Class FrmFtpConnect
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When set to True before the form is shown, the Load handler gives the window a retry title;
    ''' otherwise the designer's title stays.
    ''' </summary>
    Public bRetry As Boolean = False

    '-------------------------------------------------------
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        ' The checks run in a fixed order, and the first empty field shows its message and
        ' returns, so each click reports one missing field and the dialog stays open.
        If TextBoxSvrAddr.Text = "" Then
            MsgBox("Please enter the address of your FTP server provided to you by your system administrator.", MsgBoxStyle.Exclamation, sMainFormTitle)
            Exit Sub
        End If

        If TextBoxPwd.Text = "" Then
            MsgBox("Please enter the password of the FTP server provided to you by your system administrator.", MsgBoxStyle.Exclamation, sMainFormTitle)
            Exit Sub
        End If

        If TextBoxMainPort.Text = "" Then
            MsgBox("Please enter the Port number you wish to use for your FTP connection.", MsgBoxStyle.Exclamation, sMainFormTitle)
            Exit Sub
        End If

        ' A secondary port is required only when a second server address has been typed; with no
        ' second address, an empty secondary port is accepted.
        If (TextBoxSvrAddr2.TextLength > 0 And TextBoxSecondaryPort.TextLength = 0) Then
            MsgBox("Please enter the Secondary Port number you wish to use for your FTP connection.", MsgBoxStyle.Exclamation, sMainFormTitle)
            Exit Sub
        End If

        If TextBoxAddrBkId.Text = "" Then
            MsgBox("Please enter the Address Book ID provided to you by your system administrator.", MsgBoxStyle.Exclamation, sMainFormTitle)
            Exit Sub
        Else
            ' The dialog reports OK only after every check above has passed.
            Me.Close()
            Me.DialogResult = DialogResult.OK
        End If

    End Sub

    '-------------------------------------------------------
    Private Sub TextBoxPort_KeyPress(ByVal sender As Object, _
                                   ByVal e As System.Windows.Forms.KeyPressEventArgs) _
                                   Handles TextBoxMainPort.KeyPress
        'allow number only in textbox
        If Not Char.IsDigit(e.KeyChar) Then
            ' Backspace still passes through so digits can be deleted; any other non-digit key is
            ' swallowed with a beep. This filter applies only to the main port box.
            If e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Back) Then
                e.Handled = False
            Else
                e.Handled = True
                Microsoft.VisualBasic.Beep()
            End If
        End If

    End Sub


    Private Sub FrmFtpConnect_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' F1 opens this dialog's page in the help file.
        If e.KeyCode = Keys.F1 Then
            Help.ShowHelp(Me, sHelpFile, "maxpeer/FTP_Server_Connect.htm")
        End If
    End Sub

    Private Sub FrmFtpConnect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If bRetry Then Me.Text = "Retry FTP Server Connect"
    End Sub
End Class
