<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEmailPref
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.fraEmailSys = New System.Windows.Forms.GroupBox()
        Me.optOutlook = New System.Windows.Forms.RadioButton()
        Me.optOtherEm = New System.Windows.Forms.RadioButton()
        Me.optNovellGW = New System.Windows.Forms.RadioButton()
        Me.optLotusCC = New System.Windows.Forms.RadioButton()
        Me.optLotusMail = New System.Windows.Forms.RadioButton()
        Me.optMicrosoftES = New System.Windows.Forms.RadioButton()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.fraEmPacketOpt = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkShowPartWarn = New System.Windows.Forms.CheckBox()
        Me.chkUse7bit = New System.Windows.Forms.CheckBox()
        Me.txtMaxSize = New System.Windows.Forms.TextBox()
        Me.lblMaximumSize = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TextBoxLoginPwd = New System.Windows.Forms.TextBox()
        Me.LabelPwd = New System.Windows.Forms.Label()
        Me.TextBoxLoginId = New System.Windows.Forms.TextBox()
        Me.LabelLoginId = New System.Windows.Forms.Label()
        Me.fraEmailSys.SuspendLayout()
        Me.fraEmPacketOpt.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraEmailSys
        '
        Me.fraEmailSys.Controls.Add(Me.optOutlook)
        Me.fraEmailSys.Controls.Add(Me.optOtherEm)
        Me.fraEmailSys.Controls.Add(Me.optNovellGW)
        Me.fraEmailSys.Controls.Add(Me.optLotusCC)
        Me.fraEmailSys.Controls.Add(Me.optLotusMail)
        Me.fraEmailSys.Controls.Add(Me.optMicrosoftES)
        Me.fraEmailSys.Location = New System.Drawing.Point(8, 12)
        Me.fraEmailSys.Name = "fraEmailSys"
        Me.fraEmailSys.Size = New System.Drawing.Size(256, 195)
        Me.fraEmailSys.TabIndex = 0
        Me.fraEmailSys.TabStop = False
        Me.fraEmailSys.Text = "Select your primary email system"
        '
        'optOutlook
        '
        Me.optOutlook.Location = New System.Drawing.Point(48, 30)
        Me.optOutlook.Name = "optOutlook"
        Me.optOutlook.Size = New System.Drawing.Size(168, 16)
        Me.optOutlook.TabIndex = 1
        Me.optOutlook.Text = "Outloo&k"
        '
        'optOtherEm
        '
        Me.optOtherEm.Location = New System.Drawing.Point(48, 155)
        Me.optOtherEm.Name = "optOtherEm"
        Me.optOtherEm.Size = New System.Drawing.Size(168, 16)
        Me.optOtherEm.TabIndex = 7
        Me.optOtherEm.Text = "Other email &system"
        '
        'optNovellGW
        '
        Me.optNovellGW.Location = New System.Drawing.Point(48, 130)
        Me.optNovellGW.Name = "optNovellGW"
        Me.optNovellGW.Size = New System.Drawing.Size(168, 16)
        Me.optNovellGW.TabIndex = 6
        Me.optNovellGW.Text = "Novell &GroupWise"
        '
        'optLotusCC
        '
        Me.optLotusCC.Location = New System.Drawing.Point(48, 105)
        Me.optLotusCC.Name = "optLotusCC"
        Me.optLotusCC.Size = New System.Drawing.Size(168, 16)
        Me.optLotusCC.TabIndex = 5
        Me.optLotusCC.Text = "Lot&us cc:Mail (MAPI)"
        '
        'optLotusMail
        '
        Me.optLotusMail.Location = New System.Drawing.Point(48, 80)
        Me.optLotusMail.Name = "optLotusMail"
        Me.optLotusMail.Size = New System.Drawing.Size(168, 16)
        Me.optLotusMail.TabIndex = 4
        Me.optLotusMail.Text = "&Lotus Mail (MAPI)"
        '
        'optMicrosoftES
        '
        Me.optMicrosoftES.Location = New System.Drawing.Point(48, 55)
        Me.optMicrosoftES.Name = "optMicrosoftES"
        Me.optMicrosoftES.Size = New System.Drawing.Size(168, 16)
        Me.optMicrosoftES.TabIndex = 3
        Me.optMicrosoftES.Text = "M&icrosoft Exchange Server"
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(142, 415)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(74, 23)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(63, 415)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(74, 23)
        Me.cmdOK.TabIndex = 3
        Me.cmdOK.Text = "&OK"
        '
        'fraEmPacketOpt
        '
        Me.fraEmPacketOpt.Controls.Add(Me.Label1)
        Me.fraEmPacketOpt.Controls.Add(Me.chkShowPartWarn)
        Me.fraEmPacketOpt.Controls.Add(Me.chkUse7bit)
        Me.fraEmPacketOpt.Controls.Add(Me.txtMaxSize)
        Me.fraEmPacketOpt.Controls.Add(Me.lblMaximumSize)
        Me.fraEmPacketOpt.Location = New System.Drawing.Point(8, 212)
        Me.fraEmPacketOpt.Name = "fraEmPacketOpt"
        Me.fraEmPacketOpt.Size = New System.Drawing.Size(256, 92)
        Me.fraEmPacketOpt.TabIndex = 1
        Me.fraEmPacketOpt.TabStop = False
        Me.fraEmPacketOpt.Text = "Email data packet options"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(188, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(30, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "KB"
        '
        'chkShowPartWarn
        '
        Me.chkShowPartWarn.Location = New System.Drawing.Point(48, 65)
        Me.chkShowPartWarn.Name = "chkShowPartWarn"
        Me.chkShowPartWarn.Size = New System.Drawing.Size(170, 16)
        Me.chkShowPartWarn.TabIndex = 4
        Me.chkShowPartWarn.Text = "Show &partial packet warning"
        '
        'chkUse7bit
        '
        Me.chkUse7bit.Location = New System.Drawing.Point(48, 44)
        Me.chkUse7bit.Name = "chkUse7bit"
        Me.chkUse7bit.Size = New System.Drawing.Size(170, 16)
        Me.chkUse7bit.TabIndex = 3
        Me.chkUse7bit.Text = "Use &7-bit Internet format"
        '
        'txtMaxSize
        '
        Me.txtMaxSize.Location = New System.Drawing.Point(122, 22)
        Me.txtMaxSize.MaxLength = 8
        Me.txtMaxSize.Name = "txtMaxSize"
        Me.txtMaxSize.Size = New System.Drawing.Size(60, 20)
        Me.txtMaxSize.TabIndex = 1
        Me.txtMaxSize.Text = "0"
        '
        'lblMaximumSize
        '
        Me.lblMaximumSize.Location = New System.Drawing.Point(34, 22)
        Me.lblMaximumSize.Name = "lblMaximumSize"
        Me.lblMaximumSize.Size = New System.Drawing.Size(88, 16)
        Me.lblMaximumSize.TabIndex = 0
        Me.lblMaximumSize.Text = "Maximum si&ze:"
        Me.lblMaximumSize.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TextBoxLoginPwd)
        Me.GroupBox1.Controls.Add(Me.LabelPwd)
        Me.GroupBox1.Controls.Add(Me.TextBoxLoginId)
        Me.GroupBox1.Controls.Add(Me.LabelLoginId)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 311)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(256, 88)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Email login"
        '
        'TextBoxLoginPwd
        '
        Me.TextBoxLoginPwd.Location = New System.Drawing.Point(88, 50)
        Me.TextBoxLoginPwd.MaxLength = 255
        Me.TextBoxLoginPwd.Name = "TextBoxLoginPwd"
        Me.TextBoxLoginPwd.PasswordChar = "*"c
        Me.TextBoxLoginPwd.Size = New System.Drawing.Size(152, 20)
        Me.TextBoxLoginPwd.TabIndex = 3
        '
        'LabelPwd
        '
        Me.LabelPwd.Location = New System.Drawing.Point(8, 50)
        Me.LabelPwd.Name = "LabelPwd"
        Me.LabelPwd.Size = New System.Drawing.Size(80, 20)
        Me.LabelPwd.TabIndex = 2
        Me.LabelPwd.Text = "Pass&word:"
        Me.LabelPwd.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBoxLoginId
        '
        Me.TextBoxLoginId.Location = New System.Drawing.Point(88, 25)
        Me.TextBoxLoginId.MaxLength = 1023
        Me.TextBoxLoginId.Name = "TextBoxLoginId"
        Me.TextBoxLoginId.Size = New System.Drawing.Size(152, 20)
        Me.TextBoxLoginId.TabIndex = 1
        '
        'LabelLoginId
        '
        Me.LabelLoginId.Location = New System.Drawing.Point(8, 25)
        Me.LabelLoginId.Name = "LabelLoginId"
        Me.LabelLoginId.Size = New System.Drawing.Size(80, 20)
        Me.LabelLoginId.TabIndex = 0
        Me.LabelLoginId.Text = "Email pro&file:"
        Me.LabelLoginId.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmEmailPref
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(274, 462)
        Me.ControlBox = False
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.fraEmPacketOpt)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.fraEmailSys)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEmailPref"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Email Preferences"
        Me.fraEmailSys.ResumeLayout(False)
        Me.fraEmPacketOpt.ResumeLayout(False)
        Me.fraEmPacketOpt.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents fraEmailSys As System.Windows.Forms.GroupBox
    Friend WithEvents optLotusMail As System.Windows.Forms.RadioButton
    Friend WithEvents optLotusCC As System.Windows.Forms.RadioButton
    Friend WithEvents optNovellGW As System.Windows.Forms.RadioButton
    Friend WithEvents optOtherEm As System.Windows.Forms.RadioButton
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents fraEmPacketOpt As System.Windows.Forms.GroupBox
    Friend WithEvents txtMaxSize As System.Windows.Forms.TextBox
    Friend WithEvents chkUse7bit As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowPartWarn As System.Windows.Forms.CheckBox
    Friend WithEvents lblMaximumSize As System.Windows.Forms.Label
    Friend WithEvents optMicrosoftES As System.Windows.Forms.RadioButton
    Friend WithEvents optOutlook As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBoxLoginId As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxLoginPwd As System.Windows.Forms.TextBox
    Friend WithEvents LabelPwd As System.Windows.Forms.Label
    Friend WithEvents LabelLoginId As System.Windows.Forms.Label
End Class
