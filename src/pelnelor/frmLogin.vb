' Asks for a user ID and password and authenticates them. On OK, the typed password is passed to
' Encrypt along with the shared sMasterPassword, and LoginW then receives sMasterPassword instead
' of the raw text. Success sets DialogResult to OK and closes the dialog; Cancel sets Cancel. Any
' failure shows a message and leaves the dialog open for another try.
Option Strict Off
Option Explicit On
Imports MaxExchEventsLib
Public Class frmLogin
    Inherits System.Windows.Forms.Form

    Private m_ParentX As Integer
    Private m_ParentY As Integer
    Private m_ParentHeight As Integer
    Private m_ParentWidth As Integer

    'One private events class instance
    Private maxEEventsEncr As New MaxExchEventsLib.MaxExchEvents

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        ' Variables
        Dim iCRV As Integer

        maxEEventsEncr.Encrypt(txtPassword.Text, sMasterPassword)

        'Authenticate the entered user ID and password
        iCRV = VARIABLE_INTEGER_INITIALVALUE
        ' While the application is shutting down, OK does nothing and the dialog stays open.
        If iCurrentState <> CURRENTSTATE_SHUTDOWN Then
            iCRV = LoginW(txtUserID.Text, sMasterPassword)
            If iCRV <> 0 And iCRV <> VARIABLE_INTEGER_INITIALVALUE And iCRV <> ERROR_INVALIDUSERPASSWORD Then
                MsgBox(sFunctionErrIn & " [Login: " & iCRV & "]", , sMainFormTitle)
            ElseIf iCRV = VARIABLE_INTEGER_INITIALVALUE Then
                MsgBox(sNoSvrResponse & " [Login]", , sMainFormTitle)
            ElseIf iCRV = ERROR_INVALIDUSERPASSWORD Then
                MsgBox("Incorrect password.", , sMainFormTitle)
                ' Focus returns to the password box so the user can retype it straight away.
                txtPassword.Select()
            ElseIf iCRV = 0 Then
                'Success: the user has logged in
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        End If
    End Sub

End Class
