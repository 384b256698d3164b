<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSynchedFolders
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

    Friend WithEvents ListViewAddrBks As System.Windows.Forms.ListView
    Friend WithEvents ButtonProperties As System.Windows.Forms.Button
    Friend WithEvents ButtonClose As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ListViewAddrBks = New System.Windows.Forms.ListView
        Me.ButtonProperties = New System.Windows.Forms.Button
        Me.ButtonClose = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'ListViewAddrBks
        '
        Me.ListViewAddrBks.FullRowSelect = True
        Me.ListViewAddrBks.Location = New System.Drawing.Point(8, 16)
        Me.ListViewAddrBks.MultiSelect = False
        Me.ListViewAddrBks.Name = "ListViewAddrBks"
        Me.ListViewAddrBks.Size = New System.Drawing.Size(656, 128)
        Me.ListViewAddrBks.TabIndex = 0
        Me.ListViewAddrBks.View = System.Windows.Forms.View.Details
        '
        'ButtonProperties
        '
        Me.ButtonProperties.Enabled = False
        Me.ButtonProperties.Location = New System.Drawing.Point(512, 160)
        Me.ButtonProperties.Name = "ButtonProperties"
        Me.ButtonProperties.TabIndex = 1
        Me.ButtonProperties.Text = "&Properties"
        '
        'ButtonClose
        '
        Me.ButtonClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonClose.Location = New System.Drawing.Point(592, 160)
        Me.ButtonClose.Name = "ButtonClose"
        Me.ButtonClose.TabIndex = 2
        Me.ButtonClose.Text = "&Close"
        '
        'FrmSynchedFolders
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.ButtonClose
        Me.ClientSize = New System.Drawing.Size(674, 191)
        Me.Controls.Add(Me.ButtonClose)
        Me.Controls.Add(Me.ButtonProperties)
        Me.Controls.Add(Me.ListViewAddrBks)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSynchedFolders"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Remote Synchronized Address Book"
        Me.ResumeLayout(False)

    End Sub

End Class
