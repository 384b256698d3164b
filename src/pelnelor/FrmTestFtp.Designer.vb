Partial Class FrmTestFtp
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBoxIPAddr As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBoxPort As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBoxPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBoxAddrBkId As System.Windows.Forms.TextBox
    Friend WithEvents RadioButtonPassive As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonActive As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonEither As System.Windows.Forms.RadioButton
    Friend WithEvents ButtonTestFtp As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents ListBoxTestResult As System.Windows.Forms.ListBox
	
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.RadioButtonEither = New System.Windows.Forms.RadioButton
        Me.RadioButtonActive = New System.Windows.Forms.RadioButton
        Me.RadioButtonPassive = New System.Windows.Forms.RadioButton
        Me.TextBoxAddrBkId = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.TextBoxPassword = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.TextBoxPort = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.TextBoxIPAddr = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.ButtonTestFtp = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.ListBoxTestResult = New System.Windows.Forms.ListBox
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioButtonEither)
        Me.GroupBox1.Controls.Add(Me.RadioButtonActive)
        Me.GroupBox1.Controls.Add(Me.RadioButtonPassive)
        Me.GroupBox1.Controls.Add(Me.TextBoxAddrBkId)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.TextBoxPassword)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.TextBoxPort)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.TextBoxIPAddr)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(440, 136)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "FTP Test Setup"
        '
        'RadioButtonEither
        '
        Me.RadioButtonEither.Location = New System.Drawing.Point(328, 96)
        Me.RadioButtonEither.Name = "RadioButtonEither"
        Me.RadioButtonEither.TabIndex = 11
        Me.RadioButtonEither.Text = "&Either Mode"
        '
        'RadioButtonActive
        '
        Me.RadioButtonActive.Location = New System.Drawing.Point(176, 96)
        Me.RadioButtonActive.Name = "RadioButtonActive"
        Me.RadioButtonActive.Size = New System.Drawing.Size(128, 24)
        Me.RadioButtonActive.TabIndex = 10
        Me.RadioButtonActive.Text = "&Active Server Mode"
        '
        'RadioButtonPassive
        '
        Me.RadioButtonPassive.Location = New System.Drawing.Point(24, 96)
        Me.RadioButtonPassive.Name = "RadioButtonPassive"
        Me.RadioButtonPassive.Size = New System.Drawing.Size(144, 24)
        Me.RadioButtonPassive.TabIndex = 9
        Me.RadioButtonPassive.Text = "Passive &Server Mode"
        '
        'TextBoxAddrBkId
        '
        Me.TextBoxAddrBkId.Location = New System.Drawing.Point(304, 56)
        Me.TextBoxAddrBkId.Name = "TextBoxAddrBkId"
        Me.TextBoxAddrBkId.Size = New System.Drawing.Size(120, 20)
        Me.TextBoxAddrBkId.TabIndex = 8
        Me.TextBoxAddrBkId.Text = ""
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(203, 56)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 20)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "A&ddress Book ID:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBoxPassword
        '
        Me.TextBoxPassword.Location = New System.Drawing.Point(79, 56)
        Me.TextBoxPassword.Name = "TextBoxPassword"
        Me.TextBoxPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBoxPassword.Size = New System.Drawing.Size(120, 20)
        Me.TextBoxPassword.TabIndex = 6
        Me.TextBoxPassword.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 56)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(70, 20)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Pass&word:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBoxPort
        '
        Me.TextBoxPort.Location = New System.Drawing.Point(304, 24)
        Me.TextBoxPort.MaxLength = 5
        Me.TextBoxPort.Name = "TextBoxPort"
        Me.TextBoxPort.Size = New System.Drawing.Size(120, 20)
        Me.TextBoxPort.TabIndex = 4
        Me.TextBoxPort.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(203, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 20)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "&Port Number:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBoxIPAddr
        '
        Me.TextBoxIPAddr.Location = New System.Drawing.Point(79, 24)
        Me.TextBoxIPAddr.Name = "TextBoxIPAddr"
        Me.TextBoxIPAddr.Size = New System.Drawing.Size(120, 20)
        Me.TextBoxIPAddr.TabIndex = 2
        Me.TextBoxIPAddr.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(5, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(73, 20)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "&FTP Address:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ButtonTestFtp
        '
        Me.ButtonTestFtp.Location = New System.Drawing.Point(176, 168)
        Me.ButtonTestFtp.Name = "ButtonTestFtp"
        Me.ButtonTestFtp.Size = New System.Drawing.Size(120, 23)
        Me.ButtonTestFtp.TabIndex = 12
        Me.ButtonTestFtp.Text = "Perform FTP &Test"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(200, 328)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 14
        Me.cmdCancel.Text = "&Close"
        '
        'ListBoxTestResult
        '
        Me.ListBoxTestResult.CausesValidation = False
        Me.ListBoxTestResult.HorizontalScrollbar = True
        Me.ListBoxTestResult.Location = New System.Drawing.Point(16, 208)
        Me.ListBoxTestResult.Name = "ListBoxTestResult"
        Me.ListBoxTestResult.Size = New System.Drawing.Size(440, 95)
        Me.ListBoxTestResult.TabIndex = 15
        '
        'FrmTestFtp
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(474, 367)
        Me.Controls.Add(Me.ListBoxTestResult)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.ButtonTestFtp)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmTestFtp"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "FTP Test"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
