Partial Class ScheduleAdvancedOptionsDialog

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
		Me.lblStartDate = New System.Windows.Forms.Label
		Me.dtpStartDate = New System.Windows.Forms.DateTimePicker
		Me.chkEndDate = New System.Windows.Forms.CheckBox
		Me.dtpEndDate = New System.Windows.Forms.DateTimePicker
		Me.chkRepeatTask = New System.Windows.Forms.CheckBox
		Me.grpRepeat = New System.Windows.Forms.GroupBox
		Me.lblEvery = New System.Windows.Forms.Label
		Me.nudRepeatEvery = New System.Windows.Forms.NumericUpDown
		Me.cmbRepeatUnit = New System.Windows.Forms.ComboBox
		Me.lblDuration = New System.Windows.Forms.Label
		Me.nudDurationHours = New System.Windows.Forms.NumericUpDown
		Me.lblHours = New System.Windows.Forms.Label
		Me.nudDurationMinutes = New System.Windows.Forms.NumericUpDown
		Me.lblMinutes = New System.Windows.Forms.Label
		Me.ActionPanel.SuspendLayout()
		Me.grpRepeat.SuspendLayout()
		CType(Me.nudRepeatEvery, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.nudDurationHours, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.nudDurationMinutes, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'ActionPanel
		'
		Me.ActionPanel.Controls.Add(Me.Seperator1)
		Me.ActionPanel.Controls.Add(Me.cmdOK)
		Me.ActionPanel.Controls.Add(Me.cmdCancel)
		Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.ActionPanel.Location = New System.Drawing.Point(0, 220)
		Me.ActionPanel.Name = "ActionPanel"
		Me.ActionPanel.Size = New System.Drawing.Size(324, 36)
		Me.ActionPanel.TabIndex = 6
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
		Me.BannerLabel.TabIndex = 7
		Me.BannerLabel.Text = "Choose the dates the schedule runs between, and whether the task repeats on the " & _
						  "days it runs."
		'
		'Seperator2
		'
		Me.Seperator2.Location = New System.Drawing.Point(0, 40)
		Me.Seperator2.Name = "Seperator2"
		Me.Seperator2.Size = New System.Drawing.Size(324, 4)
		Me.Seperator2.TabIndex = 8
		Me.Seperator2.TabStop = False
		'
		'lblStartDate
		'
		Me.lblStartDate.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.lblStartDate.Location = New System.Drawing.Point(8, 55)
		Me.lblStartDate.Name = "lblStartDate"
		Me.lblStartDate.Size = New System.Drawing.Size(84, 16)
		Me.lblStartDate.TabIndex = 0
		Me.lblStartDate.Text = "&Start Date:"
		'
		'dtpStartDate
		'
		Me.dtpStartDate.Format = System.Windows.Forms.DateTimePickerFormat.Short
		Me.dtpStartDate.Location = New System.Drawing.Point(96, 52)
		Me.dtpStartDate.Name = "dtpStartDate"
		Me.dtpStartDate.Size = New System.Drawing.Size(120, 21)
		Me.dtpStartDate.TabIndex = 1
		'
		'chkEndDate
		'
		Me.chkEndDate.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkEndDate.Location = New System.Drawing.Point(8, 80)
		Me.chkEndDate.Name = "chkEndDate"
		Me.chkEndDate.Size = New System.Drawing.Size(84, 20)
		Me.chkEndDate.TabIndex = 2
		Me.chkEndDate.Text = "&End Date:"
		'
		'dtpEndDate
		'
		Me.dtpEndDate.Format = System.Windows.Forms.DateTimePickerFormat.Short
		Me.dtpEndDate.Location = New System.Drawing.Point(96, 80)
		Me.dtpEndDate.Name = "dtpEndDate"
		Me.dtpEndDate.Size = New System.Drawing.Size(120, 21)
		Me.dtpEndDate.TabIndex = 3
		'
		'chkRepeatTask
		'
		Me.chkRepeatTask.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkRepeatTask.Location = New System.Drawing.Point(8, 112)
		Me.chkRepeatTask.Name = "chkRepeatTask"
		Me.chkRepeatTask.Size = New System.Drawing.Size(200, 20)
		Me.chkRepeatTask.TabIndex = 4
		Me.chkRepeatTask.Text = "&Repeat task"
		'
		'grpRepeat
		'
		Me.grpRepeat.Controls.Add(Me.lblEvery)
		Me.grpRepeat.Controls.Add(Me.nudRepeatEvery)
		Me.grpRepeat.Controls.Add(Me.cmbRepeatUnit)
		Me.grpRepeat.Controls.Add(Me.lblDuration)
		Me.grpRepeat.Controls.Add(Me.nudDurationHours)
		Me.grpRepeat.Controls.Add(Me.lblHours)
		Me.grpRepeat.Controls.Add(Me.nudDurationMinutes)
		Me.grpRepeat.Controls.Add(Me.lblMinutes)
		Me.grpRepeat.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.grpRepeat.Location = New System.Drawing.Point(8, 134)
		Me.grpRepeat.Name = "grpRepeat"
		Me.grpRepeat.Size = New System.Drawing.Size(308, 78)
		Me.grpRepeat.TabIndex = 5
		Me.grpRepeat.TabStop = False
		'
		'lblEvery
		'
		Me.lblEvery.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.lblEvery.Location = New System.Drawing.Point(10, 21)
		Me.lblEvery.Name = "lblEvery"
		Me.lblEvery.Size = New System.Drawing.Size(62, 16)
		Me.lblEvery.TabIndex = 0
		Me.lblEvery.Text = "E&very:"
		'
		'nudRepeatEvery
		'
		Me.nudRepeatEvery.Location = New System.Drawing.Point(76, 18)
		Me.nudRepeatEvery.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
		Me.nudRepeatEvery.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
		Me.nudRepeatEvery.Name = "nudRepeatEvery"
		Me.nudRepeatEvery.Size = New System.Drawing.Size(56, 21)
		Me.nudRepeatEvery.TabIndex = 1
		Me.nudRepeatEvery.Value = New Decimal(New Integer() {10, 0, 0, 0})
		'
		'cmbRepeatUnit
		'
		Me.cmbRepeatUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbRepeatUnit.Items.AddRange(New Object() {"minutes", "hours"})
		Me.cmbRepeatUnit.Location = New System.Drawing.Point(138, 18)
		Me.cmbRepeatUnit.Name = "cmbRepeatUnit"
		Me.cmbRepeatUnit.Size = New System.Drawing.Size(84, 21)
		Me.cmbRepeatUnit.TabIndex = 2
		'
		'lblDuration
		'
		Me.lblDuration.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.lblDuration.Location = New System.Drawing.Point(10, 49)
		Me.lblDuration.Name = "lblDuration"
		Me.lblDuration.Size = New System.Drawing.Size(62, 16)
		Me.lblDuration.TabIndex = 3
		Me.lblDuration.Text = "&Duration:"
		'
		'nudDurationHours
		'
		Me.nudDurationHours.Location = New System.Drawing.Point(76, 46)
		Me.nudDurationHours.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
		Me.nudDurationHours.Name = "nudDurationHours"
		Me.nudDurationHours.Size = New System.Drawing.Size(56, 21)
		Me.nudDurationHours.TabIndex = 4
		Me.nudDurationHours.Value = New Decimal(New Integer() {1, 0, 0, 0})
		'
		'lblHours
		'
		Me.lblHours.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.lblHours.Location = New System.Drawing.Point(136, 49)
		Me.lblHours.Name = "lblHours"
		Me.lblHours.Size = New System.Drawing.Size(48, 16)
		Me.lblHours.TabIndex = 5
		Me.lblHours.Text = "hour(s)"
		'
		'nudDurationMinutes
		'
		Me.nudDurationMinutes.Location = New System.Drawing.Point(186, 46)
		Me.nudDurationMinutes.Maximum = New Decimal(New Integer() {59, 0, 0, 0})
		Me.nudDurationMinutes.Name = "nudDurationMinutes"
		Me.nudDurationMinutes.Size = New System.Drawing.Size(48, 21)
		Me.nudDurationMinutes.TabIndex = 6
		'
		'lblMinutes
		'
		Me.lblMinutes.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.lblMinutes.Location = New System.Drawing.Point(238, 49)
		Me.lblMinutes.Name = "lblMinutes"
		Me.lblMinutes.Size = New System.Drawing.Size(62, 16)
		Me.lblMinutes.TabIndex = 7
		Me.lblMinutes.Text = "minute(s)"
		'
		'ScheduleAdvancedOptionsDialog
		'
		Me.AcceptButton = Me.cmdOK
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(324, 256)
		Me.Controls.Add(Me.grpRepeat)
		Me.Controls.Add(Me.chkRepeatTask)
		Me.Controls.Add(Me.dtpEndDate)
		Me.Controls.Add(Me.chkEndDate)
		Me.Controls.Add(Me.dtpStartDate)
		Me.Controls.Add(Me.lblStartDate)
		Me.Controls.Add(Me.Seperator2)
		Me.Controls.Add(Me.BannerLabel)
		Me.Controls.Add(Me.ActionPanel)
		Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "ScheduleAdvancedOptionsDialog"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Advanced Schedule Options"
		Me.ActionPanel.ResumeLayout(False)
		Me.grpRepeat.ResumeLayout(False)
		CType(Me.nudRepeatEvery, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.nudDurationHours, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.nudDurationMinutes, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub

	Friend WithEvents ActionPanel As System.Windows.Forms.Panel
	Friend WithEvents Seperator1 As System.Windows.Forms.GroupBox
	Friend WithEvents cmdOK As System.Windows.Forms.Button
	Friend WithEvents cmdCancel As System.Windows.Forms.Button
	Friend WithEvents BannerLabel As System.Windows.Forms.Label
	Friend WithEvents Seperator2 As System.Windows.Forms.GroupBox
	Friend WithEvents lblStartDate As System.Windows.Forms.Label
	Friend WithEvents dtpStartDate As System.Windows.Forms.DateTimePicker
	Friend WithEvents chkEndDate As System.Windows.Forms.CheckBox
	Friend WithEvents dtpEndDate As System.Windows.Forms.DateTimePicker
	Friend WithEvents chkRepeatTask As System.Windows.Forms.CheckBox
	Friend WithEvents grpRepeat As System.Windows.Forms.GroupBox
	Friend WithEvents lblEvery As System.Windows.Forms.Label
	Friend WithEvents nudRepeatEvery As System.Windows.Forms.NumericUpDown
	Friend WithEvents cmbRepeatUnit As System.Windows.Forms.ComboBox
	Friend WithEvents lblDuration As System.Windows.Forms.Label
	Friend WithEvents nudDurationHours As System.Windows.Forms.NumericUpDown
	Friend WithEvents lblHours As System.Windows.Forms.Label
	Friend WithEvents nudDurationMinutes As System.Windows.Forms.NumericUpDown
	Friend WithEvents lblMinutes As System.Windows.Forms.Label

End Class
