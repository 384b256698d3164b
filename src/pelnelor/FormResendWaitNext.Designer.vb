Partial Class FormResendWaitNext
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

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

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ButtonResend As System.Windows.Forms.Button
    Friend WithEvents ButtonWait As System.Windows.Forms.Button
    Friend WithEvents ButtonNext As System.Windows.Forms.Button
    Friend WithEvents LabelMissingPacketInfo As System.Windows.Forms.Label
    Friend WithEvents LabelProcessNextInfo As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.LabelMissingPacketInfo = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.LabelProcessNextInfo = New System.Windows.Forms.Label
        Me.ButtonNext = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.ButtonWait = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.ButtonResend = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.LabelMissingPacketInfo)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(432, 112)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Tag = ""
        Me.GroupBox1.Text = "Missing packet information"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(14, 80)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(332, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Please specify how to proceed by choosing an option below."
        '
        'LabelMissingPacketInfo
        '
        Me.LabelMissingPacketInfo.Location = New System.Drawing.Point(14, 24)
        Me.LabelMissingPacketInfo.Name = "LabelMissingPacketInfo"
        Me.LabelMissingPacketInfo.Size = New System.Drawing.Size(330, 40)
        Me.LabelMissingPacketInfo.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.LabelProcessNextInfo)
        Me.GroupBox2.Controls.Add(Me.ButtonNext)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.ButtonWait)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.ButtonResend)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 128)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(432, 184)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Missing packet options"
        '
        'LabelProcessNextInfo
        '
        Me.LabelProcessNextInfo.Location = New System.Drawing.Point(136, 136)
        Me.LabelProcessNextInfo.Name = "LabelProcessNextInfo"
        Me.LabelProcessNextInfo.Size = New System.Drawing.Size(275, 26)
        Me.LabelProcessNextInfo.TabIndex = 5
        '
        'ButtonNext
        '
        Me.ButtonNext.Location = New System.Drawing.Point(16, 136)
        Me.ButtonNext.Name = "ButtonNext"
        Me.ButtonNext.Size = New System.Drawing.Size(100, 23)
        Me.ButtonNext.TabIndex = 4
        Me.ButtonNext.Text = "&Process Next"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(136, 80)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(275, 40)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Choose 'Wait For Packet' to wait for the missing data packet. Later data packets " & _
        "will not be processed at this time."
        '
        'ButtonWait
        '
        Me.ButtonWait.Location = New System.Drawing.Point(16, 88)
        Me.ButtonWait.Name = "ButtonWait"
        Me.ButtonWait.Size = New System.Drawing.Size(100, 23)
        Me.ButtonWait.TabIndex = 2
        Me.ButtonWait.Text = "&Wait For Packet"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(136, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(275, 40)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Choose 'Resend Packet' to send a request to resend the missing data packet. Late" & _
        "r data packets will not be processed at this time."
        '
        'ButtonResend
        '
        Me.ButtonResend.Location = New System.Drawing.Point(16, 32)
        Me.ButtonResend.Name = "ButtonResend"
        Me.ButtonResend.Size = New System.Drawing.Size(100, 23)
        Me.ButtonResend.TabIndex = 0
        Me.ButtonResend.Text = "&Resend Packet"
        '
        'FormResendWaitNext
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(456, 325)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormResendWaitNext"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Missing Data Packet Warning"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region
End Class
