''' <summary>
''' Dialog that displays an outcome text: the caller assigns sOutcome before showing it, the Shown
''' handler copies it into TextBoxOutcome, OK closes with DialogResult.OK, and F1 opens a help
''' topic.
''' </summary>
Public Class frmABVerifOutcome
    Public sOutcome As String = "AB Verification done"

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub OnShow(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown

        ' This runs on Shown rather than in the constructor, so a value assigned after
        ' construction but before display is still picked up.
        Me.TextBoxOutcome.Text = sOutcome

    End Sub

    Private Sub frmABVerifOutcome_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Windows.Forms.Keys.F1 Then Help.ShowHelp(Me, sHelpFile, "maxpeer/Address_Book_Verification_and_Recovery_Information.htm")
    End Sub

End Class
