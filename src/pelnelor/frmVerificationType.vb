''' <summary>
''' Dialog for choosing a verification mode: OK sets the shared iVerificationOptions to 1 when
''' rbVerifyOnly is checked, else 0, and closes with DialogResult.OK. Cancel closes without touching
''' that value, and F1 opens a help topic.
''' </summary>
Public Class frmVerificationType

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If rbVerifyOnly.Checked Then
            iVerificationOptions = 1
        Else
            iVerificationOptions = 0
        End If
        ' Callers can check this result to know whether iVerificationOptions was just set or left
        ' as before.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub frmVerificationType_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F1 Then
            Help.ShowHelp(Me, sHelpFile, "maxpeer/Verification_Options.htm")
        End If
    End Sub
End Class
