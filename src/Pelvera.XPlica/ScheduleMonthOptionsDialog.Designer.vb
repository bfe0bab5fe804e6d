Partial Class ScheduleMonthOptionsDialog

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
		Me.chkJanuary = New System.Windows.Forms.CheckBox
		Me.chkFebruary = New System.Windows.Forms.CheckBox
		Me.chkMarch = New System.Windows.Forms.CheckBox
		Me.chkApril = New System.Windows.Forms.CheckBox
		Me.chkMay = New System.Windows.Forms.CheckBox
		Me.chkJune = New System.Windows.Forms.CheckBox
		Me.chkJuly = New System.Windows.Forms.CheckBox
		Me.chkAugust = New System.Windows.Forms.CheckBox
		Me.chkSeptember = New System.Windows.Forms.CheckBox
		Me.chkOctober = New System.Windows.Forms.CheckBox
		Me.chkNovember = New System.Windows.Forms.CheckBox
		Me.chkDecember = New System.Windows.Forms.CheckBox
		Me.ActionPanel.SuspendLayout()
		Me.SuspendLayout()
		'
		'ActionPanel
		'
		Me.ActionPanel.Controls.Add(Me.Seperator1)
		Me.ActionPanel.Controls.Add(Me.cmdOK)
		Me.ActionPanel.Controls.Add(Me.cmdCancel)
		Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.ActionPanel.Location = New System.Drawing.Point(0, 156)
		Me.ActionPanel.Name = "ActionPanel"
		Me.ActionPanel.Size = New System.Drawing.Size(324, 36)
		Me.ActionPanel.TabIndex = 12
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
		Me.BannerLabel.TabIndex = 13
		Me.BannerLabel.Text = "Check the months in which the task runs."
		'
		'Seperator2
		'
		Me.Seperator2.Location = New System.Drawing.Point(0, 40)
		Me.Seperator2.Name = "Seperator2"
		Me.Seperator2.Size = New System.Drawing.Size(324, 4)
		Me.Seperator2.TabIndex = 14
		Me.Seperator2.TabStop = False
		'
		'chkJanuary
		'
		Me.chkJanuary.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkJanuary.Location = New System.Drawing.Point(16, 52)
		Me.chkJanuary.Name = "chkJanuary"
		Me.chkJanuary.Size = New System.Drawing.Size(96, 20)
		Me.chkJanuary.TabIndex = 0
		Me.chkJanuary.Text = "January"
		'
		'chkFebruary
		'
		Me.chkFebruary.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkFebruary.Location = New System.Drawing.Point(120, 52)
		Me.chkFebruary.Name = "chkFebruary"
		Me.chkFebruary.Size = New System.Drawing.Size(96, 20)
		Me.chkFebruary.TabIndex = 1
		Me.chkFebruary.Text = "February"
		'
		'chkMarch
		'
		Me.chkMarch.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkMarch.Location = New System.Drawing.Point(224, 52)
		Me.chkMarch.Name = "chkMarch"
		Me.chkMarch.Size = New System.Drawing.Size(96, 20)
		Me.chkMarch.TabIndex = 2
		Me.chkMarch.Text = "March"
		'
		'chkApril
		'
		Me.chkApril.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkApril.Location = New System.Drawing.Point(16, 76)
		Me.chkApril.Name = "chkApril"
		Me.chkApril.Size = New System.Drawing.Size(96, 20)
		Me.chkApril.TabIndex = 3
		Me.chkApril.Text = "April"
		'
		'chkMay
		'
		Me.chkMay.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkMay.Location = New System.Drawing.Point(120, 76)
		Me.chkMay.Name = "chkMay"
		Me.chkMay.Size = New System.Drawing.Size(96, 20)
		Me.chkMay.TabIndex = 4
		Me.chkMay.Text = "May"
		'
		'chkJune
		'
		Me.chkJune.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkJune.Location = New System.Drawing.Point(224, 76)
		Me.chkJune.Name = "chkJune"
		Me.chkJune.Size = New System.Drawing.Size(96, 20)
		Me.chkJune.TabIndex = 5
		Me.chkJune.Text = "June"
		'
		'chkJuly
		'
		Me.chkJuly.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkJuly.Location = New System.Drawing.Point(16, 100)
		Me.chkJuly.Name = "chkJuly"
		Me.chkJuly.Size = New System.Drawing.Size(96, 20)
		Me.chkJuly.TabIndex = 6
		Me.chkJuly.Text = "July"
		'
		'chkAugust
		'
		Me.chkAugust.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkAugust.Location = New System.Drawing.Point(120, 100)
		Me.chkAugust.Name = "chkAugust"
		Me.chkAugust.Size = New System.Drawing.Size(96, 20)
		Me.chkAugust.TabIndex = 7
		Me.chkAugust.Text = "August"
		'
		'chkSeptember
		'
		Me.chkSeptember.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkSeptember.Location = New System.Drawing.Point(224, 100)
		Me.chkSeptember.Name = "chkSeptember"
		Me.chkSeptember.Size = New System.Drawing.Size(96, 20)
		Me.chkSeptember.TabIndex = 8
		Me.chkSeptember.Text = "September"
		'
		'chkOctober
		'
		Me.chkOctober.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkOctober.Location = New System.Drawing.Point(16, 124)
		Me.chkOctober.Name = "chkOctober"
		Me.chkOctober.Size = New System.Drawing.Size(96, 20)
		Me.chkOctober.TabIndex = 9
		Me.chkOctober.Text = "October"
		'
		'chkNovember
		'
		Me.chkNovember.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkNovember.Location = New System.Drawing.Point(120, 124)
		Me.chkNovember.Name = "chkNovember"
		Me.chkNovember.Size = New System.Drawing.Size(96, 20)
		Me.chkNovember.TabIndex = 10
		Me.chkNovember.Text = "November"
		'
		'chkDecember
		'
		Me.chkDecember.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkDecember.Location = New System.Drawing.Point(224, 124)
		Me.chkDecember.Name = "chkDecember"
		Me.chkDecember.Size = New System.Drawing.Size(96, 20)
		Me.chkDecember.TabIndex = 11
		Me.chkDecember.Text = "December"
		'
		'ScheduleMonthOptionsDialog
		'
		Me.AcceptButton = Me.cmdOK
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(324, 192)
		Me.Controls.Add(Me.chkDecember)
		Me.Controls.Add(Me.chkNovember)
		Me.Controls.Add(Me.chkOctober)
		Me.Controls.Add(Me.chkSeptember)
		Me.Controls.Add(Me.chkAugust)
		Me.Controls.Add(Me.chkJuly)
		Me.Controls.Add(Me.chkJune)
		Me.Controls.Add(Me.chkMay)
		Me.Controls.Add(Me.chkApril)
		Me.Controls.Add(Me.chkMarch)
		Me.Controls.Add(Me.chkFebruary)
		Me.Controls.Add(Me.chkJanuary)
		Me.Controls.Add(Me.Seperator2)
		Me.Controls.Add(Me.BannerLabel)
		Me.Controls.Add(Me.ActionPanel)
		Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "ScheduleMonthOptionsDialog"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Select Months"
		Me.ActionPanel.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub

	Friend WithEvents ActionPanel As System.Windows.Forms.Panel
	Friend WithEvents Seperator1 As System.Windows.Forms.GroupBox
	Friend WithEvents cmdOK As System.Windows.Forms.Button
	Friend WithEvents cmdCancel As System.Windows.Forms.Button
	Friend WithEvents BannerLabel As System.Windows.Forms.Label
	Friend WithEvents Seperator2 As System.Windows.Forms.GroupBox
	Friend WithEvents chkJanuary As System.Windows.Forms.CheckBox
	Friend WithEvents chkFebruary As System.Windows.Forms.CheckBox
	Friend WithEvents chkMarch As System.Windows.Forms.CheckBox
	Friend WithEvents chkApril As System.Windows.Forms.CheckBox
	Friend WithEvents chkMay As System.Windows.Forms.CheckBox
	Friend WithEvents chkJune As System.Windows.Forms.CheckBox
	Friend WithEvents chkJuly As System.Windows.Forms.CheckBox
	Friend WithEvents chkAugust As System.Windows.Forms.CheckBox
	Friend WithEvents chkSeptember As System.Windows.Forms.CheckBox
	Friend WithEvents chkOctober As System.Windows.Forms.CheckBox
	Friend WithEvents chkNovember As System.Windows.Forms.CheckBox
	Friend WithEvents chkDecember As System.Windows.Forms.CheckBox

End Class
