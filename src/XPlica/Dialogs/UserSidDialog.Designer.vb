Namespace Dialogs
Partial Class UserSidDialog

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'This method is required by the Windows Form Designer
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.ActionPanel = New System.Windows.Forms.Panel
		Me.Seperator1 = New System.Windows.Forms.GroupBox
		Me.cmdClose = New System.Windows.Forms.Button
		Me.Seperator2 = New System.Windows.Forms.GroupBox
		Me.BannerLabel = New System.Windows.Forms.Label
		Me.lblUserName = New System.Windows.Forms.Label
		Me.txtUserName = New System.Windows.Forms.TextBox
		Me.lblUserNameExample = New System.Windows.Forms.Label
		Me.cmdGetUserSid = New System.Windows.Forms.Button
		Me.cmdCopySidIntoClipboard = New System.Windows.Forms.Button
		Me.lblUserSidString = New System.Windows.Forms.Label
		Me.ActionPanel.SuspendLayout()
		Me.SuspendLayout()
		'
		'ActionPanel
		'
		Me.ActionPanel.Controls.Add(Me.Seperator1)
		Me.ActionPanel.Controls.Add(Me.cmdClose)
		Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.ActionPanel.Location = New System.Drawing.Point(0, 152)
		Me.ActionPanel.Name = "ActionPanel"
		Me.ActionPanel.Size = New System.Drawing.Size(324, 36)
		Me.ActionPanel.TabIndex = 10
		'
		'Seperator1
		'
		Me.Seperator1.Dock = System.Windows.Forms.DockStyle.Top
		Me.Seperator1.Location = New System.Drawing.Point(0, 0)
		Me.Seperator1.Name = "Seperator1"
		Me.Seperator1.Size = New System.Drawing.Size(324, 4)
		Me.Seperator1.TabIndex = 0
		Me.Seperator1.TabStop = False
		'
		'cmdClose
		'
		Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.cmdClose.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdClose.Location = New System.Drawing.Point(244, 8)
		Me.cmdClose.Name = "cmdClose"
		Me.cmdClose.TabIndex = 2
		Me.cmdClose.Text = "C&lose"
		'
		'Seperator2
		'
		Me.Seperator2.Location = New System.Drawing.Point(0, 40)
		Me.Seperator2.Name = "Seperator2"
		Me.Seperator2.Size = New System.Drawing.Size(324, 4)
		Me.Seperator2.TabIndex = 12
		Me.Seperator2.TabStop = False
		'
		'BannerLabel
		'
		Me.BannerLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.BannerLabel.Location = New System.Drawing.Point(4, 4)
		Me.BannerLabel.Name = "BannerLabel"
		Me.BannerLabel.Size = New System.Drawing.Size(315, 40)
		Me.BannerLabel.TabIndex = 11
		Me.BannerLabel.Text = "This utility will display the SID of the specified user. Specify the user name an" & _
						  "d click 'Get User SID' button."
		'
		'lblUserName
		'
		Me.lblUserName.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.lblUserName.Location = New System.Drawing.Point(5, 52)
		Me.lblUserName.Name = "lblUserName"
		Me.lblUserName.Size = New System.Drawing.Size(63, 20)
		Me.lblUserName.TabIndex = 13
		Me.lblUserName.Text = "&User Name:"
		'
		'txtUserName
		'
		Me.txtUserName.Location = New System.Drawing.Point(72, 52)
		Me.txtUserName.Name = "txtUserName"
		Me.txtUserName.Size = New System.Drawing.Size(168, 21)
		Me.txtUserName.TabIndex = 14
		Me.txtUserName.Text = ""
		'
		'lblUserNameExample
		'
		Me.lblUserNameExample.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.lblUserNameExample.Location = New System.Drawing.Point(76, 76)
		Me.lblUserNameExample.Name = "lblUserNameExample"
		Me.lblUserNameExample.Size = New System.Drawing.Size(152, 16)
		Me.lblUserNameExample.TabIndex = 17
		Me.lblUserNameExample.Text = "ex: DomainName\UserName"
		'
		'cmdGetUserSid
		'
		Me.cmdGetUserSid.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdGetUserSid.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdGetUserSid.Location = New System.Drawing.Point(244, 52)
		Me.cmdGetUserSid.Name = "cmdGetUserSid"
		Me.cmdGetUserSid.TabIndex = 18
		Me.cmdGetUserSid.Text = "&Get User SID"
		'
		'cmdCopySidIntoClipboard
		'
		Me.cmdCopySidIntoClipboard.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdCopySidIntoClipboard.Enabled = False
		Me.cmdCopySidIntoClipboard.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdCopySidIntoClipboard.Location = New System.Drawing.Point(199, 124)
		Me.cmdCopySidIntoClipboard.Name = "cmdCopySidIntoClipboard"
		Me.cmdCopySidIntoClipboard.Size = New System.Drawing.Size(120, 23)
		Me.cmdCopySidIntoClipboard.TabIndex = 19
		Me.cmdCopySidIntoClipboard.Text = "&Copy SID to Clipboard"
		'
		'lblUserSidString
		'
		Me.lblUserSidString.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.lblUserSidString.Location = New System.Drawing.Point(4, 100)
		Me.lblUserSidString.Name = "lblUserSidString"
		Me.lblUserSidString.Size = New System.Drawing.Size(316, 20)
		Me.lblUserSidString.TabIndex = 20
		'
		'UserSidDialog
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
		Me.CancelButton = Me.cmdClose
		Me.ClientSize = New System.Drawing.Size(324, 188)
		Me.Controls.Add(Me.lblUserSidString)
		Me.Controls.Add(Me.cmdCopySidIntoClipboard)
		Me.Controls.Add(Me.cmdGetUserSid)
		Me.Controls.Add(Me.lblUserNameExample)
		Me.Controls.Add(Me.txtUserName)
		Me.Controls.Add(Me.lblUserName)
		Me.Controls.Add(Me.Seperator2)
		Me.Controls.Add(Me.BannerLabel)
		Me.Controls.Add(Me.ActionPanel)
		Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "UserSidDialog"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Get User SID"
		Me.ActionPanel.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub

	Friend WithEvents lblUserName As System.Windows.Forms.Label
	Friend WithEvents txtUserName As System.Windows.Forms.TextBox
	Friend WithEvents lblUserNameExample As System.Windows.Forms.Label
	Friend WithEvents cmdClose As System.Windows.Forms.Button
	Friend WithEvents cmdGetUserSid As System.Windows.Forms.Button
	Friend WithEvents cmdCopySidIntoClipboard As System.Windows.Forms.Button
	Friend WithEvents ActionPanel As System.Windows.Forms.Panel
	Friend WithEvents lblUserSidString As System.Windows.Forms.Label
	Friend WithEvents Seperator1 As System.Windows.Forms.GroupBox
	Friend WithEvents BannerLabel As System.Windows.Forms.Label
	Friend WithEvents Seperator2 As System.Windows.Forms.GroupBox

End Class
End Namespace
