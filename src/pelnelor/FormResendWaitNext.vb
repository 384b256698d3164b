' Shows a modal prompt for a data packet with three results: Yes for resend, No for process next,
' and Cancel for wait. The caller sets nextPacket and DefaultButton before showing the form. Load
' puts the packet number in the label, and the first activation moves focus to the button that
' DefaultButton names. If the form closes without a button click, OnClosing maps DefaultButton to
' a result.
Option Strict On
Option Explicit On 

Public Class FormResendWaitNext
    Inherits System.Windows.Forms.Form

    Public nextPacket As Integer
    Public DefaultButton As MessageBoxDefaultButton

    ''' <summary>
    ''' Stays True until a button is clicked, which tells OnClosing that the user closed the form
    ''' some other way.
    ''' </summary>
    Private bDefault As Boolean = True
    ''' <summary>
    ''' Activated fires every time the form regains focus, so this flag limits the focus change to
    ''' the first activation.
    ''' </summary>
    Private bOnce As Boolean = True
#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    Private Sub FormResendWaitNext_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' For example, with nextPacket 7 the label reads "...data packet: no. 7. This may result
        ' in loss of data."
        LabelProcessNextInfo.Text = "Choose 'Process Next' to process the next available data packet: no. "
        LabelProcessNextInfo.Text &= nextPacket.ToString
        LabelProcessNextInfo.Text &= ". This may result in loss of data."
    End Sub

    Private Sub ButtonResend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonResend.Click
        bDefault = False
        DialogResult = System.Windows.Forms.DialogResult.Yes
        Close()
    End Sub

    Private Sub ButtonWait_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonWait.Click
        bDefault = False
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub ButtonNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonNext.Click
        bDefault = False
        DialogResult = System.Windows.Forms.DialogResult.No
        Close()
    End Sub

    ''' <summary>
    ''' If the form is closed from the title bar with DefaultButton set to Button2, the result is
    ''' No. Button3 or any other value gives Cancel.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        If (bDefault) Then
            If (DefaultButton = MessageBoxDefaultButton.Button1) Then
                DialogResult = System.Windows.Forms.DialogResult.Yes
            ElseIf (DefaultButton = MessageBoxDefaultButton.Button2) Then
                DialogResult = System.Windows.Forms.DialogResult.No
            Else
                DialogResult = System.Windows.Forms.DialogResult.Cancel
            End If
        End If
    End Sub

    ''' <summary>
    ''' Button1 focuses Resend, Button2 focuses Next and Button3 focuses Wait. Any other value
    ''' leaves focus where the form put it.
    ''' </summary>
    Private Sub FormResendWaitNext_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If (bOnce) Then
            If (DefaultButton = MessageBoxDefaultButton.Button1) Then
                ButtonResend.Focus()
            ElseIf (DefaultButton = MessageBoxDefaultButton.Button2) Then
                ButtonNext.Focus()
            ElseIf (DefaultButton = MessageBoxDefaultButton.Button3) Then
                ButtonWait.Focus()
            End If
            bOnce = False
        End If
    End Sub
End Class
