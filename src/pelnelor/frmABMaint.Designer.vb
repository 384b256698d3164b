Partial Public Class frmABMaint
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents fraMaintSched As System.Windows.Forms.GroupBox
    Friend WithEvents chkPerfSMOnRefr As System.Windows.Forms.CheckBox
    Friend WithEvents chkWeekly As System.Windows.Forms.CheckBox
    Friend WithEvents chkRightNow As System.Windows.Forms.CheckBox
    Friend WithEvents chkJustThisSite As System.Windows.Forms.CheckBox
    Friend WithEvents cboSites As System.Windows.Forms.ComboBox
    Friend WithEvents lblDay As System.Windows.Forms.Label
    Friend WithEvents lblTime As System.Windows.Forms.Label
    Friend WithEvents txtTime As System.Windows.Forms.TextBox
    Friend WithEvents cboDays As System.Windows.Forms.ComboBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents chkDontCreateMaintDataPacks As System.Windows.Forms.CheckBox
    Friend WithEvents chkVerifyDRB As System.Windows.Forms.CheckBox
    Friend WithEvents dtpTime As System.Windows.Forms.DateTimePicker

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.fraMaintSched = New System.Windows.Forms.GroupBox()
        Me.dtpTime = New System.Windows.Forms.DateTimePicker()
        Me.txtTime = New System.Windows.Forms.TextBox()
        Me.lblTime = New System.Windows.Forms.Label()
        Me.cboDays = New System.Windows.Forms.ComboBox()
        Me.lblDay = New System.Windows.Forms.Label()
        Me.cboSites = New System.Windows.Forms.ComboBox()
        Me.chkDontCreateMaintDataPacks = New System.Windows.Forms.CheckBox()
        Me.chkJustThisSite = New System.Windows.Forms.CheckBox()
        Me.chkRightNow = New System.Windows.Forms.CheckBox()
        Me.chkWeekly = New System.Windows.Forms.CheckBox()
        Me.chkPerfSMOnRefr = New System.Windows.Forms.CheckBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.chkVerifyDRB = New System.Windows.Forms.CheckBox()
        Me.fraMaintSched.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraMaintSched
        '
        Me.fraMaintSched.Controls.Add(Me.dtpTime)
        Me.fraMaintSched.Controls.Add(Me.txtTime)
        Me.fraMaintSched.Controls.Add(Me.lblTime)
        Me.fraMaintSched.Controls.Add(Me.cboDays)
        Me.fraMaintSched.Controls.Add(Me.lblDay)
        Me.fraMaintSched.Controls.Add(Me.cboSites)
        Me.fraMaintSched.Controls.Add(Me.chkDontCreateMaintDataPacks)
        Me.fraMaintSched.Controls.Add(Me.chkJustThisSite)
        Me.fraMaintSched.Controls.Add(Me.chkRightNow)
        Me.fraMaintSched.Controls.Add(Me.chkWeekly)
        Me.fraMaintSched.Location = New System.Drawing.Point(10, 12)
        Me.fraMaintSched.Name = "fraMaintSched"
        Me.fraMaintSched.Size = New System.Drawing.Size(391, 97)
        Me.fraMaintSched.TabIndex = 2
        Me.fraMaintSched.TabStop = False
        Me.fraMaintSched.Text = "Maintenance scheduling"
        '
        'dtpTime
        '
        Me.dtpTime.CustomFormat = "hh:mm tt"
        Me.dtpTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpTime.Location = New System.Drawing.Point(246, 21)
        Me.dtpTime.Name = "dtpTime"
        Me.dtpTime.ShowUpDown = True
        Me.dtpTime.Size = New System.Drawing.Size(76, 20)
        Me.dtpTime.TabIndex = 5
        '
        'txtTime
        '
        Me.txtTime.Location = New System.Drawing.Point(246, 21)
        Me.txtTime.MaxLength = 8
        Me.txtTime.Name = "txtTime"
        Me.txtTime.Size = New System.Drawing.Size(72, 20)
        Me.txtTime.TabIndex = 8
        Me.txtTime.TabStop = False
        Me.txtTime.Text = "9:00 PM"
        '
        'lblTime
        '
        Me.lblTime.Location = New System.Drawing.Point(213, 25)
        Me.lblTime.Name = "lblTime"
        Me.lblTime.Size = New System.Drawing.Size(40, 16)
        Me.lblTime.TabIndex = 7
        Me.lblTime.Text = "&Time:"
        '
        'cboDays
        '
        Me.cboDays.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDays.Location = New System.Drawing.Point(120, 20)
        Me.cboDays.Name = "cboDays"
        Me.cboDays.Size = New System.Drawing.Size(86, 21)
        Me.cboDays.TabIndex = 4
        '
        'lblDay
        '
        Me.lblDay.Location = New System.Drawing.Point(88, 25)
        Me.lblDay.Name = "lblDay"
        Me.lblDay.Size = New System.Drawing.Size(32, 16)
        Me.lblDay.TabIndex = 5
        Me.lblDay.Text = "&Day:"
        '
        'cboSites
        '
        Me.cboSites.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSites.Enabled = False
        Me.cboSites.Location = New System.Drawing.Point(185, 48)
        Me.cboSites.Name = "cboSites"
        Me.cboSites.Size = New System.Drawing.Size(152, 21)
        Me.cboSites.TabIndex = 8
        '
        'chkDontCreateMaintDataPacks
        '
        Me.chkDontCreateMaintDataPacks.Enabled = False
        Me.chkDontCreateMaintDataPacks.Location = New System.Drawing.Point(91, 72)
        Me.chkDontCreateMaintDataPacks.Name = "chkDontCreateMaintDataPacks"
        Me.chkDontCreateMaintDataPacks.Size = New System.Drawing.Size(240, 16)
        Me.chkDontCreateMaintDataPacks.TabIndex = 9
        Me.chkDontCreateMaintDataPacks.Text = "Do not create &maintenance data packets"
        '
        'chkJustThisSite
        '
        Me.chkJustThisSite.Enabled = False
        Me.chkJustThisSite.Location = New System.Drawing.Point(91, 49)
        Me.chkJustThisSite.Name = "chkJustThisSite"
        Me.chkJustThisSite.Size = New System.Drawing.Size(88, 16)
        Me.chkJustThisSite.TabIndex = 7
        Me.chkJustThisSite.Text = "&Just this site:"
        '
        'chkRightNow
        '
        Me.chkRightNow.Checked = True
        Me.chkRightNow.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRightNow.Location = New System.Drawing.Point(12, 49)
        Me.chkRightNow.Name = "chkRightNow"
        Me.chkRightNow.Size = New System.Drawing.Size(80, 16)
        Me.chkRightNow.TabIndex = 6
        Me.chkRightNow.Text = "Right &now"
        '
        'chkWeekly
        '
        Me.chkWeekly.Checked = True
        Me.chkWeekly.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkWeekly.Location = New System.Drawing.Point(12, 25)
        Me.chkWeekly.Name = "chkWeekly"
        Me.chkWeekly.Size = New System.Drawing.Size(60, 16)
        Me.chkWeekly.TabIndex = 3
        Me.chkWeekly.Text = "&Weekly"
        '
        'chkPerfSMOnRefr
        '
        Me.chkPerfSMOnRefr.Location = New System.Drawing.Point(32, 117)
        Me.chkPerfSMOnRefr.Name = "chkPerfSMOnRefr"
        Me.chkPerfSMOnRefr.Size = New System.Drawing.Size(256, 16)
        Me.chkPerfSMOnRefr.TabIndex = 10
        Me.chkPerfSMOnRefr.Text = "Perform &site maintenance on refresh"
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdOK.Location = New System.Drawing.Point(247, 165)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(74, 23)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "&OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(328, 165)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(74, 23)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "&Cancel"
        '
        'chkVerifyDRB
        '
        Me.chkVerifyDRB.Location = New System.Drawing.Point(32, 141)
        Me.chkVerifyDRB.Name = "chkVerifyDRB"
        Me.chkVerifyDRB.Size = New System.Drawing.Size(344, 16)
        Me.chkVerifyDRB.TabIndex = 11
        Me.chkVerifyDRB.Text = "Verify distribution information when processing packets"
        '
        'frmABMaint
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(411, 199)
        Me.ControlBox = False
        Me.Controls.Add(Me.chkVerifyDRB)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.chkPerfSMOnRefr)
        Me.Controls.Add(Me.fraMaintSched)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmABMaint"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Address Book Maintenance"
        Me.fraMaintSched.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
