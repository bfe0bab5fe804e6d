Partial Class SchedulePasswordDialog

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
		Me.cmdOK = New System.Windows.Forms.Button
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.BannerLabel = New System.Windows.Forms.Label
		Me.Seperator2 = New System.Windows.Forms.GroupBox
		Me.lblPassword = New System.Windows.Forms.Label
		Me.txtPassword = New System.Windows.Forms.TextBox
		Me.lblConfirmPassword = New System.Windows.Forms.Label
		Me.txtConfirmPassword = New System.Windows.Forms.TextBox
		Me.ActionPanel.SuspendLayout()
		Me.SuspendLayout()
		'
		'ActionPanel
		'
		Me.ActionPanel.Controls.Add(Me.Seperator1)
		Me.ActionPanel.Controls.Add(Me.cmdOK)
		Me.ActionPanel.Controls.Add(Me.cmdCancel)
		Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.ActionPanel.Location = New System.Drawing.Point(0, 112)
		Me.ActionPanel.Name = "ActionPanel"
		Me.ActionPanel.Size = New System.Drawing.Size(324, 36)
		Me.ActionPanel.TabIndex = 4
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
		'cmdOK
		'
		Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdOK.Location = New System.Drawing.Point(160, 8)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.Size = New System.Drawing.Size(75, 23)
		Me.cmdOK.TabIndex = 1
		Me.cmdOK.Text = "OK"
		'
		'cmdCancel
		'
		Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdCancel.Location = New System.Drawing.Point(240, 8)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
		Me.cmdCancel.TabIndex = 2
		Me.cmdCancel.Text = "Cancel"
		'
		'BannerLabel
		'
		Me.BannerLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.BannerLabel.Location = New System.Drawing.Point(4, 4)
		Me.BannerLabel.Name = "BannerLabel"
		Me.BannerLabel.Size = New System.Drawing.Size(315, 32)
		Me.BannerLabel.TabIndex = 5
		Me.BannerLabel.Text = "Type the password of the account the scheduled task runs as, then type it again " & _
						  "to confirm it."
		'
		'Seperator2
		'
		Me.Seperator2.Location = New System.Drawing.Point(0, 40)
		Me.Seperator2.Name = "Seperator2"
		Me.Seperator2.Size = New System.Drawing.Size(324, 4)
		Me.Seperator2.TabIndex = 6
		Me.Seperator2.TabStop = False
		'
		'lblPassword
		'
		Me.lblPassword.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.lblPassword.Location = New System.Drawing.Point(8, 55)
		Me.lblPassword.Name = "lblPassword"
		Me.lblPassword.Size = New System.Drawing.Size(108, 16)
		Me.lblPassword.TabIndex = 0
		Me.lblPassword.Text = "&Password:"
		'
		'txtPassword
		'
		Me.txtPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtPassword.Location = New System.Drawing.Point(120, 52)
		Me.txtPassword.Name = "txtPassword"
		Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
		Me.txtPassword.Size = New System.Drawing.Size(196, 21)
		Me.txtPassword.TabIndex = 1
		Me.txtPassword.Text = ""
		'
		'lblConfirmPassword
		'
		Me.lblConfirmPassword.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.lblConfirmPassword.Location = New System.Drawing.Point(8, 83)
		Me.lblConfirmPassword.Name = "lblConfirmPassword"
		Me.lblConfirmPassword.Size = New System.Drawing.Size(108, 16)
		Me.lblConfirmPassword.TabIndex = 2
		Me.lblConfirmPassword.Text = "&Confirm password:"
		'
		'txtConfirmPassword
		'
		Me.txtConfirmPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtConfirmPassword.Location = New System.Drawing.Point(120, 80)
		Me.txtConfirmPassword.Name = "txtConfirmPassword"
		Me.txtConfirmPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
		Me.txtConfirmPassword.Size = New System.Drawing.Size(196, 21)
		Me.txtConfirmPassword.TabIndex = 3
		Me.txtConfirmPassword.Text = ""
		'
		'SchedulePasswordDialog
		'
		Me.AcceptButton = Me.cmdOK
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(324, 148)
		Me.Controls.Add(Me.txtConfirmPassword)
		Me.Controls.Add(Me.lblConfirmPassword)
		Me.Controls.Add(Me.txtPassword)
		Me.Controls.Add(Me.lblPassword)
		Me.Controls.Add(Me.Seperator2)
		Me.Controls.Add(Me.BannerLabel)
		Me.Controls.Add(Me.ActionPanel)
		Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "SchedulePasswordDialog"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Set Password"
		Me.ActionPanel.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub

	Friend WithEvents ActionPanel As System.Windows.Forms.Panel
	Friend WithEvents Seperator1 As System.Windows.Forms.GroupBox
	Friend WithEvents cmdOK As System.Windows.Forms.Button
	Friend WithEvents cmdCancel As System.Windows.Forms.Button
	Friend WithEvents BannerLabel As System.Windows.Forms.Label
	Friend WithEvents Seperator2 As System.Windows.Forms.GroupBox
	Friend WithEvents lblPassword As System.Windows.Forms.Label
	Friend WithEvents txtPassword As System.Windows.Forms.TextBox
	Friend WithEvents lblConfirmPassword As System.Windows.Forms.Label
	Friend WithEvents txtConfirmPassword As System.Windows.Forms.TextBox

End Class
