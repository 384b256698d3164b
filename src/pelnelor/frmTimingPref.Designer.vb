Partial Class frmTimingPref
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
    Friend WithEvents fraProcAndTransT As System.Windows.Forms.GroupBox
    Friend WithEvents lblHow As System.Windows.Forms.Label
    Friend WithEvents optManual As System.Windows.Forms.RadioButton
    Friend WithEvents optSimult As System.Windows.Forms.RadioButton
    Friend WithEvents optIndependent As System.Windows.Forms.RadioButton
    Friend WithEvents lblFirstProcAt As System.Windows.Forms.Label
    Friend WithEvents txtFirstProcAt As System.Windows.Forms.TextBox
    Friend WithEvents txtProcInterval As System.Windows.Forms.TextBox
    Friend WithEvents lblProcInterval As System.Windows.Forms.Label
    Friend WithEvents cboProcUnit As System.Windows.Forms.ComboBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cboTranspUnit As System.Windows.Forms.ComboBox
    Friend WithEvents txtTranspInterval As System.Windows.Forms.TextBox
    Friend WithEvents lblTranspInterval As System.Windows.Forms.Label
    Friend WithEvents txtFirstTranspAt As System.Windows.Forms.TextBox
    Friend WithEvents lblFirstTranspAt As System.Windows.Forms.Label
    Friend WithEvents dtpFirstProcAt As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpFirstTranspAt As System.Windows.Forms.DateTimePicker
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.fraProcAndTransT = New System.Windows.Forms.GroupBox()
        Me.dtpFirstTranspAt = New System.Windows.Forms.DateTimePicker()
        Me.dtpFirstProcAt = New System.Windows.Forms.DateTimePicker()
        Me.cboTranspUnit = New System.Windows.Forms.ComboBox()
        Me.txtTranspInterval = New System.Windows.Forms.TextBox()
        Me.lblTranspInterval = New System.Windows.Forms.Label()
        Me.txtFirstTranspAt = New System.Windows.Forms.TextBox()
        Me.lblFirstTranspAt = New System.Windows.Forms.Label()
        Me.cboProcUnit = New System.Windows.Forms.ComboBox()
        Me.txtProcInterval = New System.Windows.Forms.TextBox()
        Me.lblProcInterval = New System.Windows.Forms.Label()
        Me.txtFirstProcAt = New System.Windows.Forms.TextBox()
        Me.lblFirstProcAt = New System.Windows.Forms.Label()
        Me.optIndependent = New System.Windows.Forms.RadioButton()
        Me.optSimult = New System.Windows.Forms.RadioButton()
        Me.optManual = New System.Windows.Forms.RadioButton()
        Me.lblHow = New System.Windows.Forms.Label()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.fraProcAndTransT.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraProcAndTransT
        '
        Me.fraProcAndTransT.Controls.Add(Me.dtpFirstTranspAt)
        Me.fraProcAndTransT.Controls.Add(Me.dtpFirstProcAt)
        Me.fraProcAndTransT.Controls.Add(Me.cboTranspUnit)
        Me.fraProcAndTransT.Controls.Add(Me.txtTranspInterval)
        Me.fraProcAndTransT.Controls.Add(Me.lblTranspInterval)
        Me.fraProcAndTransT.Controls.Add(Me.txtFirstTranspAt)
        Me.fraProcAndTransT.Controls.Add(Me.lblFirstTranspAt)
        Me.fraProcAndTransT.Controls.Add(Me.cboProcUnit)
        Me.fraProcAndTransT.Controls.Add(Me.txtProcInterval)
        Me.fraProcAndTransT.Controls.Add(Me.lblProcInterval)
        Me.fraProcAndTransT.Controls.Add(Me.txtFirstProcAt)
        Me.fraProcAndTransT.Controls.Add(Me.lblFirstProcAt)
        Me.fraProcAndTransT.Controls.Add(Me.optIndependent)
        Me.fraProcAndTransT.Controls.Add(Me.optSimult)
        Me.fraProcAndTransT.Controls.Add(Me.optManual)
        Me.fraProcAndTransT.Controls.Add(Me.lblHow)
        Me.fraProcAndTransT.Location = New System.Drawing.Point(7, 6)
        Me.fraProcAndTransT.Name = "fraProcAndTransT"
        Me.fraProcAndTransT.Size = New System.Drawing.Size(524, 250)
        Me.fraProcAndTransT.TabIndex = 2
        Me.fraProcAndTransT.TabStop = False
        Me.fraProcAndTransT.Text = "Processing and transport timing"
        '
        'dtpFirstTranspAt
        '
        Me.dtpFirstTranspAt.CustomFormat = "hh:mm tt"
        Me.dtpFirstTranspAt.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpFirstTranspAt.Location = New System.Drawing.Point(148, 184)
        Me.dtpFirstTranspAt.Name = "dtpFirstTranspAt"
        Me.dtpFirstTranspAt.ShowUpDown = True
        Me.dtpFirstTranspAt.Size = New System.Drawing.Size(76, 20)
        Me.dtpFirstTranspAt.TabIndex = 10
        '
        'dtpFirstProcAt
        '
        Me.dtpFirstProcAt.CustomFormat = "hh:mm tt"
        Me.dtpFirstProcAt.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpFirstProcAt.Location = New System.Drawing.Point(148, 136)
        Me.dtpFirstProcAt.Name = "dtpFirstProcAt"
        Me.dtpFirstProcAt.ShowUpDown = True
        Me.dtpFirstProcAt.Size = New System.Drawing.Size(76, 20)
        Me.dtpFirstProcAt.TabIndex = 5
        '
        'cboTranspUnit
        '
        Me.cboTranspUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTranspUnit.Location = New System.Drawing.Point(231, 208)
        Me.cboTranspUnit.Name = "cboTranspUnit"
        Me.cboTranspUnit.Size = New System.Drawing.Size(80, 21)
        Me.cboTranspUnit.TabIndex = 13
        '
        'txtTranspInterval
        '
        Me.txtTranspInterval.Location = New System.Drawing.Point(148, 208)
        Me.txtTranspInterval.MaxLength = 3
        Me.txtTranspInterval.Name = "txtTranspInterval"
        Me.txtTranspInterval.Size = New System.Drawing.Size(76, 20)
        Me.txtTranspInterval.TabIndex = 12
        Me.txtTranspInterval.Text = "12"
        '
        'lblTranspInterval
        '
        Me.lblTranspInterval.Location = New System.Drawing.Point(53, 208)
        Me.lblTranspInterval.Name = "lblTranspInterval"
        Me.lblTranspInterval.Size = New System.Drawing.Size(96, 16)
        Me.lblTranspInterval.TabIndex = 11
        Me.lblTranspInterval.Text = "&Transport interval:"
        '
        'txtFirstTranspAt
        '
        Me.txtFirstTranspAt.Location = New System.Drawing.Point(148, 184)
        Me.txtFirstTranspAt.MaxLength = 8
        Me.txtFirstTranspAt.Name = "txtFirstTranspAt"
        Me.txtFirstTranspAt.Size = New System.Drawing.Size(65, 20)
        Me.txtFirstTranspAt.TabIndex = 10
        Me.txtFirstTranspAt.TabStop = False
        Me.txtFirstTranspAt.Text = "12:01 AM"
        '
        'lblFirstTranspAt
        '
        Me.lblFirstTranspAt.Location = New System.Drawing.Point(60, 184)
        Me.lblFirstTranspAt.Name = "lblFirstTranspAt"
        Me.lblFirstTranspAt.Size = New System.Drawing.Size(90, 16)
        Me.lblFirstTranspAt.TabIndex = 9
        Me.lblFirstTranspAt.Text = "Fi&rst transport at:"
        '
        'cboProcUnit
        '
        Me.cboProcUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboProcUnit.Location = New System.Drawing.Point(231, 160)
        Me.cboProcUnit.Name = "cboProcUnit"
        Me.cboProcUnit.Size = New System.Drawing.Size(80, 21)
        Me.cboProcUnit.TabIndex = 8
        '
        'txtProcInterval
        '
        Me.txtProcInterval.Location = New System.Drawing.Point(148, 160)
        Me.txtProcInterval.MaxLength = 3
        Me.txtProcInterval.Name = "txtProcInterval"
        Me.txtProcInterval.Size = New System.Drawing.Size(76, 20)
        Me.txtProcInterval.TabIndex = 7
        Me.txtProcInterval.Text = "12"
        '
        'lblProcInterval
        '
        Me.lblProcInterval.Location = New System.Drawing.Point(46, 160)
        Me.lblProcInterval.Name = "lblProcInterval"
        Me.lblProcInterval.Size = New System.Drawing.Size(104, 16)
        Me.lblProcInterval.TabIndex = 6
        Me.lblProcInterval.Text = "&Processing interval:"
        '
        'txtFirstProcAt
        '
        Me.txtFirstProcAt.Location = New System.Drawing.Point(148, 136)
        Me.txtFirstProcAt.MaxLength = 8
        Me.txtFirstProcAt.Name = "txtFirstProcAt"
        Me.txtFirstProcAt.Size = New System.Drawing.Size(65, 20)
        Me.txtFirstProcAt.TabIndex = 5
        Me.txtFirstProcAt.TabStop = False
        Me.txtFirstProcAt.Text = "12:01 AM"
        '
        'lblFirstProcAt
        '
        Me.lblFirstProcAt.Location = New System.Drawing.Point(64, 136)
        Me.lblFirstProcAt.Name = "lblFirstProcAt"
        Me.lblFirstProcAt.Size = New System.Drawing.Size(86, 16)
        Me.lblFirstProcAt.TabIndex = 4
        Me.lblFirstProcAt.Text = "&First process at:"
        '
        'optIndependent
        '
        Me.optIndependent.Location = New System.Drawing.Point(12, 98)
        Me.optIndependent.Name = "optIndependent"
        Me.optIndependent.Size = New System.Drawing.Size(496, 16)
        Me.optIndependent.TabIndex = 3
        Me.optIndependent.Text = "&Independently - Schedule packet transport and transaction processing independent" & _
    "ly"
        '
        'optSimult
        '
        Me.optSimult.Location = New System.Drawing.Point(12, 74)
        Me.optSimult.Name = "optSimult"
        Me.optSimult.Size = New System.Drawing.Size(456, 16)
        Me.optSimult.TabIndex = 2
        Me.optSimult.Text = "&Simultaneously - Transport packets immediately before and/or after data processin" & _
    "g"
        '
        'optManual
        '
        Me.optManual.Location = New System.Drawing.Point(12, 50)
        Me.optManual.Name = "optManual"
        Me.optManual.Size = New System.Drawing.Size(456, 16)
        Me.optManual.TabIndex = 1
        Me.optManual.Text = "&Manually - Manual data processing and transport session"
        '
        'lblHow
        '
        Me.lblHow.Location = New System.Drawing.Point(6, 21)
        Me.lblHow.Name = "lblHow"
        Me.lblHow.Size = New System.Drawing.Size(496, 16)
        Me.lblHow.TabIndex = 0
        Me.lblHow.Text = "How do you want the timing of MaxExchange transaction processing and transport to " & _
    "be handled?"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(366, 266)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 24)
        Me.cmdOK.TabIndex = 14
        Me.cmdOK.Text = "&OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(447, 266)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 24)
        Me.cmdCancel.TabIndex = 15
        Me.cmdCancel.Text = "&Cancel"
        '
        'frmTimingPref
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(536, 297)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.fraProcAndTransT)
        Me.Controls.Add(Me.cmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTimingPref"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Timing Preferences"
        Me.fraProcAndTransT.ResumeLayout(False)
        Me.fraProcAndTransT.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
