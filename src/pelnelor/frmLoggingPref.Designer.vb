<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLoggingPref
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents fraLogs As System.Windows.Forms.GroupBox
    Friend WithEvents chkMaintPackSumm As System.Windows.Forms.CheckBox
    Friend WithEvents chkMaintSvrAct As System.Windows.Forms.CheckBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents fraLogLevel As System.Windows.Forms.GroupBox
    Friend WithEvents optLow As System.Windows.Forms.RadioButton
    Friend WithEvents optHigh As System.Windows.Forms.RadioButton
    Friend WithEvents optMedium As System.Windows.Forms.RadioButton
    Friend WithEvents fraSumFreq As System.Windows.Forms.GroupBox
    Friend WithEvents optEveryProcSes As System.Windows.Forms.RadioButton
    Friend WithEvents optEverySite As System.Windows.Forms.RadioButton
    Friend WithEvents optEveryPacket As System.Windows.Forms.RadioButton
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.fraLogs = New System.Windows.Forms.GroupBox
        Me.chkMaintSvrAct = New System.Windows.Forms.CheckBox
        Me.chkMaintPackSumm = New System.Windows.Forms.CheckBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.fraLogLevel = New System.Windows.Forms.GroupBox
        Me.optHigh = New System.Windows.Forms.RadioButton
        Me.optMedium = New System.Windows.Forms.RadioButton
        Me.optLow = New System.Windows.Forms.RadioButton
        Me.fraSumFreq = New System.Windows.Forms.GroupBox
        Me.optEveryProcSes = New System.Windows.Forms.RadioButton
        Me.optEverySite = New System.Windows.Forms.RadioButton
        Me.optEveryPacket = New System.Windows.Forms.RadioButton
        Me.fraLogs.SuspendLayout()
        Me.fraLogLevel.SuspendLayout()
        Me.fraSumFreq.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraLogs
        '
        Me.fraLogs.Controls.Add(Me.chkMaintSvrAct)
        Me.fraLogs.Controls.Add(Me.chkMaintPackSumm)
        Me.fraLogs.Location = New System.Drawing.Point(6, 7)
        Me.fraLogs.Name = "fraLogs"
        Me.fraLogs.Size = New System.Drawing.Size(237, 62)
        Me.fraLogs.TabIndex = 2
        Me.fraLogs.TabStop = False
        Me.fraLogs.Text = "Logs"
        '
        'chkMaintSvrAct
        '
        Me.chkMaintSvrAct.Location = New System.Drawing.Point(8, 37)
        Me.chkMaintSvrAct.Name = "chkMaintSvrAct"
        Me.chkMaintSvrAct.Size = New System.Drawing.Size(184, 16)
        Me.chkMaintSvrAct.TabIndex = 4
        Me.chkMaintSvrAct.Text = "Maintain &server activity"
        '
        'chkMaintPackSumm
        '
        Me.chkMaintPackSumm.Location = New System.Drawing.Point(8, 16)
        Me.chkMaintPackSumm.Name = "chkMaintPackSumm"
        Me.chkMaintPackSumm.Size = New System.Drawing.Size(184, 16)
        Me.chkMaintPackSumm.TabIndex = 3
        Me.chkMaintPackSumm.Text = "Maintain &packet summary"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(252, 13)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 24)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "&OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(252, 43)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 24)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "&Cancel"
        '
        'fraLogLevel
        '
        Me.fraLogLevel.Controls.Add(Me.optHigh)
        Me.fraLogLevel.Controls.Add(Me.optMedium)
        Me.fraLogLevel.Controls.Add(Me.optLow)
        Me.fraLogLevel.Location = New System.Drawing.Point(6, 74)
        Me.fraLogLevel.Name = "fraLogLevel"
        Me.fraLogLevel.Size = New System.Drawing.Size(237, 80)
        Me.fraLogLevel.TabIndex = 5
        Me.fraLogLevel.TabStop = False
        Me.fraLogLevel.Text = "Log Level"
        '
        'optHigh
        '
        Me.optHigh.Location = New System.Drawing.Point(11, 56)
        Me.optHigh.Name = "optHigh"
        Me.optHigh.Size = New System.Drawing.Size(208, 16)
        Me.optHigh.TabIndex = 2
        Me.optHigh.Text = "&High (Field level activity)"
        '
        'optMedium
        '
        Me.optMedium.Location = New System.Drawing.Point(11, 36)
        Me.optMedium.Name = "optMedium"
        Me.optMedium.Size = New System.Drawing.Size(208, 16)
        Me.optMedium.TabIndex = 1
        Me.optMedium.Text = "&Medium (General activity)"
        '
        'optLow
        '
        Me.optLow.Location = New System.Drawing.Point(11, 16)
        Me.optLow.Name = "optLow"
        Me.optLow.Size = New System.Drawing.Size(208, 16)
        Me.optLow.TabIndex = 6
        Me.optLow.Text = "&Low (Errors only)"
        '
        'fraSumFreq
        '
        Me.fraSumFreq.Controls.Add(Me.optEveryProcSes)
        Me.fraSumFreq.Controls.Add(Me.optEverySite)
        Me.fraSumFreq.Controls.Add(Me.optEveryPacket)
        Me.fraSumFreq.Location = New System.Drawing.Point(6, 160)
        Me.fraSumFreq.Name = "fraSumFreq"
        Me.fraSumFreq.Size = New System.Drawing.Size(237, 77)
        Me.fraSumFreq.TabIndex = 9
        Me.fraSumFreq.TabStop = False
        Me.fraSumFreq.Text = "Summary frequency"
        '
        'optEveryProcSes
        '
        Me.optEveryProcSes.Location = New System.Drawing.Point(11, 54)
        Me.optEveryProcSes.Name = "optEveryProcSes"
        Me.optEveryProcSes.Size = New System.Drawing.Size(208, 16)
        Me.optEveryProcSes.TabIndex = 2
        Me.optEveryProcSes.Text = "Every p&rocessing session"
        '
        'optEverySite
        '
        Me.optEverySite.Location = New System.Drawing.Point(11, 36)
        Me.optEverySite.Name = "optEverySite"
        Me.optEverySite.Size = New System.Drawing.Size(208, 16)
        Me.optEverySite.TabIndex = 1
        Me.optEverySite.Text = "Every s&ite"
        '
        'optEveryPacket
        '
        Me.optEveryPacket.Location = New System.Drawing.Point(11, 18)
        Me.optEveryPacket.Name = "optEveryPacket"
        Me.optEveryPacket.Size = New System.Drawing.Size(208, 16)
        Me.optEveryPacket.TabIndex = 10
        Me.optEveryPacket.Text = "Every p&acket"
        '
        'frmLoggingPref
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(334, 245)
        Me.ControlBox = False
        Me.Controls.Add(Me.fraSumFreq)
        Me.Controls.Add(Me.fraLogLevel)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.fraLogs)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLoggingPref"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Logging Preferences"
        Me.fraLogs.ResumeLayout(False)
        Me.fraLogLevel.ResumeLayout(False)
        Me.fraSumFreq.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
