<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmFtpConnect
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

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents TextBoxSvrAddr As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxPwd As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxAddrBkId As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBoxSvrAddr2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxMainPort As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxSecondaryPort As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.TextBoxSecondaryPort = New System.Windows.Forms.TextBox
        Me.TextBoxSvrAddr2 = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.TextBoxMainPort = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.TextBoxAddrBkId = New System.Windows.Forms.TextBox
        Me.TextBoxPwd = New System.Windows.Forms.TextBox
        Me.TextBoxSvrAddr = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(240, 176)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.TabIndex = 14
        Me.cmdOK.Text = "&OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(320, 176)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 15
        Me.cmdCancel.Text = "&Cancel"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.TextBoxSecondaryPort)
        Me.GroupBox1.Controls.Add(Me.TextBoxSvrAddr2)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.TextBoxMainPort)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.TextBoxAddrBkId)
        Me.GroupBox1.Controls.Add(Me.TextBoxPwd)
        Me.GroupBox1.Controls.Add(Me.TextBoxSvrAddr)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(384, 160)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "FTP server details"
        '
        'Label6
        '
        Me.Label6.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label6.Location = New System.Drawing.Point(280, 64)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(32, 20)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Por&t:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBoxSecondaryPort
        '
        Me.TextBoxSecondaryPort.Location = New System.Drawing.Point(314, 64)
        Me.TextBoxSecondaryPort.Name = "TextBoxSecondaryPort"
        Me.TextBoxSecondaryPort.Size = New System.Drawing.Size(50, 20)
        Me.TextBoxSecondaryPort.TabIndex = 9
        Me.TextBoxSecondaryPort.Text = ""
        '
        'TextBoxSvrAddr2
        '
        Me.TextBoxSvrAddr2.Location = New System.Drawing.Point(140, 64)
        Me.TextBoxSvrAddr2.Name = "TextBoxSvrAddr2"
        Me.TextBoxSvrAddr2.Size = New System.Drawing.Size(126, 20)
        Me.TextBoxSvrAddr2.TabIndex = 7
        Me.TextBoxSvrAddr2.Text = ""
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 64)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(130, 23)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "&Secondary FTP address:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBoxMainPort
        '
        Me.TextBoxMainPort.Location = New System.Drawing.Point(314, 32)
        Me.TextBoxMainPort.MaxLength = 5
        Me.TextBoxMainPort.Name = "TextBoxMainPort"
        Me.TextBoxMainPort.Size = New System.Drawing.Size(50, 20)
        Me.TextBoxMainPort.TabIndex = 5
        Me.TextBoxMainPort.Text = ""
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(280, 32)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(32, 20)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Po&rt:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBoxAddrBkId
        '
        Me.TextBoxAddrBkId.Location = New System.Drawing.Point(140, 126)
        Me.TextBoxAddrBkId.Name = "TextBoxAddrBkId"
        Me.TextBoxAddrBkId.Size = New System.Drawing.Size(126, 20)
        Me.TextBoxAddrBkId.TabIndex = 13
        Me.TextBoxAddrBkId.Text = ""
        '
        'TextBoxPwd
        '
        Me.TextBoxPwd.Location = New System.Drawing.Point(140, 96)
        Me.TextBoxPwd.Name = "TextBoxPwd"
        Me.TextBoxPwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBoxPwd.Size = New System.Drawing.Size(126, 20)
        Me.TextBoxPwd.TabIndex = 11
        Me.TextBoxPwd.Text = ""
        '
        'TextBoxSvrAddr
        '
        Me.TextBoxSvrAddr.Location = New System.Drawing.Point(140, 32)
        Me.TextBoxSvrAddr.Name = "TextBoxSvrAddr"
        Me.TextBoxSvrAddr.Size = New System.Drawing.Size(126, 20)
        Me.TextBoxSvrAddr.TabIndex = 3
        Me.TextBoxSvrAddr.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 126)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(130, 20)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "A&ddress Book ID:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 96)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(130, 20)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "P&assword:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(130, 20)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "&Primary FTP address:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FrmFtpConnect
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(400, 205)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmFtpConnect"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "FTP Server Connect"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
