Option Explicit On

#Region "CLASS: Progress Form"
''' <summary>
''' 236 Progress Form
''' 236    Access type:         Public
''' 236    Description:	        This method creates a new Progress form
''' 236                          allowing the user to know how many
''' 236                          records are currently being processed
''' 236    Private Variables:   none
''' 236    Returns:             Nothing
''' 
''' </summary>
''' <remarks></remarks>
Public Class Progress

    ''' <summary>
    ''' Setting DialogResult before Close lets a caller of ShowDialog read which button closed
    ''' the form.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Cancel is reported the same way, so callers must check the result rather than assume
        ' OK.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub
End Class
#End Region
