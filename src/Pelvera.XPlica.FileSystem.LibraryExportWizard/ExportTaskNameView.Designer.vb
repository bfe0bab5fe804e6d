Partial Public Class ExportTaskNameView

    Friend WithEvents lblExportTaskName As System.Windows.Forms.Label
    Friend WithEvents txtExportTaskName As System.Windows.Forms.TextBox
    Friend WithEvents grpScheduleMonthly As System.Windows.Forms.GroupBox
    Friend WithEvents cmdSelectMonths As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmbDayOfWeek As System.Windows.Forms.ComboBox
    Friend WithEvents cmbWeekPart As System.Windows.Forms.ComboBox
    Friend WithEvents optWeekPart As System.Windows.Forms.RadioButton
    Friend WithEvents lblOfTheMonths As System.Windows.Forms.Label
    Friend WithEvents nudMonthDay As System.Windows.Forms.NumericUpDown
    Friend WithEvents optDay As System.Windows.Forms.RadioButton
    Friend WithEvents txtRunAs As System.Windows.Forms.TextBox
    Friend WithEvents lblRunAs As System.Windows.Forms.Label
    Friend WithEvents lblScheduleDescription As System.Windows.Forms.Label
    Friend WithEvents cmdPassword As System.Windows.Forms.Button
    Friend WithEvents grpScheduleWeekly As System.Windows.Forms.GroupBox
    Friend WithEvents chkSun As System.Windows.Forms.CheckBox
    Friend WithEvents chkSat As System.Windows.Forms.CheckBox
    Friend WithEvents chkFri As System.Windows.Forms.CheckBox
    Friend WithEvents chkThu As System.Windows.Forms.CheckBox
    Friend WithEvents chkWed As System.Windows.Forms.CheckBox
    Friend WithEvents chkTue As System.Windows.Forms.CheckBox
    Friend WithEvents chkMon As System.Windows.Forms.CheckBox
    Friend WithEvents lblWeeksOn As System.Windows.Forms.Label
    Friend WithEvents nudWeek As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblEvery As System.Windows.Forms.Label
    Friend WithEvents grpScheduleOnce As System.Windows.Forms.GroupBox
    Friend WithEvents dtpOnce As System.Windows.Forms.DateTimePicker
    Friend WithEvents grpScheduleIdle As System.Windows.Forms.GroupBox
    Friend WithEvents lblMinutes As System.Windows.Forms.Label
    Friend WithEvents nudIdle As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblIdleFor As System.Windows.Forms.Label
    Friend WithEvents grpScheduleDaily As System.Windows.Forms.GroupBox
    Friend WithEvents nudDay As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblEveryDay As System.Windows.Forms.Label
    Friend WithEvents lblDays As System.Windows.Forms.Label
    Friend WithEvents lblStartTime As System.Windows.Forms.Label
    Friend WithEvents lblScheduledTask As System.Windows.Forms.Label
    Friend WithEvents cmdAdvanced As System.Windows.Forms.Button
    Friend WithEvents dtpStartTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents cmbScheduledTask As System.Windows.Forms.ComboBox
    Friend WithEvents lblRunOn As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents optRunLater As System.Windows.Forms.RadioButton
    Friend WithEvents optRunNow As System.Windows.Forms.RadioButton
    Friend WithEvents optCreateSchedule As System.Windows.Forms.RadioButton
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txtExportTaskName = New System.Windows.Forms.TextBox
        Me.lblExportTaskName = New System.Windows.Forms.Label
        Me.grpScheduleMonthly = New System.Windows.Forms.GroupBox
        Me.cmdSelectMonths = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmbDayOfWeek = New System.Windows.Forms.ComboBox
        Me.cmbWeekPart = New System.Windows.Forms.ComboBox
        Me.optWeekPart = New System.Windows.Forms.RadioButton
        Me.lblOfTheMonths = New System.Windows.Forms.Label
        Me.nudMonthDay = New System.Windows.Forms.NumericUpDown
        Me.optDay = New System.Windows.Forms.RadioButton
        Me.txtRunAs = New System.Windows.Forms.TextBox
        Me.lblRunAs = New System.Windows.Forms.Label
        Me.lblScheduleDescription = New System.Windows.Forms.Label
        Me.cmdPassword = New System.Windows.Forms.Button
        Me.grpScheduleWeekly = New System.Windows.Forms.GroupBox
        Me.chkSun = New System.Windows.Forms.CheckBox
        Me.chkSat = New System.Windows.Forms.CheckBox
        Me.chkFri = New System.Windows.Forms.CheckBox
        Me.chkThu = New System.Windows.Forms.CheckBox
        Me.chkWed = New System.Windows.Forms.CheckBox
        Me.chkTue = New System.Windows.Forms.CheckBox
        Me.chkMon = New System.Windows.Forms.CheckBox
        Me.lblWeeksOn = New System.Windows.Forms.Label
        Me.nudWeek = New System.Windows.Forms.NumericUpDown
        Me.lblEvery = New System.Windows.Forms.Label
        Me.grpScheduleOnce = New System.Windows.Forms.GroupBox
        Me.lblRunOn = New System.Windows.Forms.Label
        Me.dtpOnce = New System.Windows.Forms.DateTimePicker
        Me.grpScheduleIdle = New System.Windows.Forms.GroupBox
        Me.lblMinutes = New System.Windows.Forms.Label
        Me.nudIdle = New System.Windows.Forms.NumericUpDown
        Me.lblIdleFor = New System.Windows.Forms.Label
        Me.grpScheduleDaily = New System.Windows.Forms.GroupBox
        Me.nudDay = New System.Windows.Forms.NumericUpDown
        Me.lblEveryDay = New System.Windows.Forms.Label
        Me.lblDays = New System.Windows.Forms.Label
        Me.lblStartTime = New System.Windows.Forms.Label
        Me.lblScheduledTask = New System.Windows.Forms.Label
        Me.cmdAdvanced = New System.Windows.Forms.Button
        Me.dtpStartTime = New System.Windows.Forms.DateTimePicker
        Me.cmbScheduledTask = New System.Windows.Forms.ComboBox
        Me.optRunLater = New System.Windows.Forms.RadioButton
        Me.optRunNow = New System.Windows.Forms.RadioButton
        Me.optCreateSchedule = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.grpScheduleMonthly.SuspendLayout()
        CType(Me.nudMonthDay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpScheduleWeekly.SuspendLayout()
        CType(Me.nudWeek, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpScheduleOnce.SuspendLayout()
        Me.grpScheduleIdle.SuspendLayout()
        CType(Me.nudIdle, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpScheduleDaily.SuspendLayout()
        CType(Me.nudDay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtExportTaskName
        '
        Me.txtExportTaskName.Location = New System.Drawing.Point(92, 0)
        Me.txtExportTaskName.Name = "txtExportTaskName"
        Me.txtExportTaskName.Size = New System.Drawing.Size(307, 21)
        Me.txtExportTaskName.TabIndex = 2
        Me.txtExportTaskName.Text = ""
        '
        'lblExportTaskName
        '
        Me.lblExportTaskName.AutoSize = True
        Me.lblExportTaskName.Location = New System.Drawing.Point(8, 0)
        Me.lblExportTaskName.Name = "lblExportTaskName"
        Me.lblExportTaskName.Size = New System.Drawing.Size(64, 17)
        Me.lblExportTaskName.TabIndex = 1
        Me.lblExportTaskName.Text = "&Task Name:"
        Me.lblExportTaskName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'grpScheduleMonthly
        '
        Me.grpScheduleMonthly.Controls.Add(Me.cmdSelectMonths)
        Me.grpScheduleMonthly.Controls.Add(Me.Label3)
        Me.grpScheduleMonthly.Controls.Add(Me.cmbDayOfWeek)
        Me.grpScheduleMonthly.Controls.Add(Me.cmbWeekPart)
        Me.grpScheduleMonthly.Controls.Add(Me.optWeekPart)
        Me.grpScheduleMonthly.Controls.Add(Me.lblOfTheMonths)
        Me.grpScheduleMonthly.Controls.Add(Me.nudMonthDay)
        Me.grpScheduleMonthly.Controls.Add(Me.optDay)
        Me.grpScheduleMonthly.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpScheduleMonthly.Location = New System.Drawing.Point(28, 105)
        Me.grpScheduleMonthly.Name = "grpScheduleMonthly"
        Me.grpScheduleMonthly.Size = New System.Drawing.Size(492, 80)
        Me.grpScheduleMonthly.TabIndex = 18
        Me.grpScheduleMonthly.TabStop = False
        Me.grpScheduleMonthly.Text = "Schedule Task Monthly"
        Me.grpScheduleMonthly.Visible = False
        '
        'cmdSelectMonths
        '
        Me.cmdSelectMonths.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdSelectMonths.Location = New System.Drawing.Point(380, 48)
        Me.cmdSelectMonths.Name = "cmdSelectMonths"
        Me.cmdSelectMonths.Size = New System.Drawing.Size(100, 23)
        Me.cmdSelectMonths.TabIndex = 7
        Me.cmdSelectMonths.Text = "&Select Months..."
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Location = New System.Drawing.Point(292, 52)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(83, 17)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "of the month(s)"
        '
        'cmbDayOfWeek
        '
        Me.cmbDayOfWeek.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDayOfWeek.Items.AddRange(New Object() {"Monday", "Tuesday", "Wednesday", "Thursday", "Friday", "Saturday", "Sunday"})
        Me.cmbDayOfWeek.Location = New System.Drawing.Point(172, 48)
        Me.cmbDayOfWeek.Name = "cmbDayOfWeek"
        Me.cmbDayOfWeek.Size = New System.Drawing.Size(116, 21)
        Me.cmbDayOfWeek.TabIndex = 5
        '
        'cmbWeekPart
        '
        Me.cmbWeekPart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbWeekPart.Items.AddRange(New Object() {"first", "second", "third", "fourth", "last"})
        Me.cmbWeekPart.Location = New System.Drawing.Point(64, 48)
        Me.cmbWeekPart.Name = "cmbWeekPart"
        Me.cmbWeekPart.Size = New System.Drawing.Size(104, 21)
        Me.cmbWeekPart.TabIndex = 4
        '
        'optWeekPart
        '
        Me.optWeekPart.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optWeekPart.Location = New System.Drawing.Point(20, 48)
        Me.optWeekPart.Name = "optWeekPart"
        Me.optWeekPart.Size = New System.Drawing.Size(48, 24)
        Me.optWeekPart.TabIndex = 3
        Me.optWeekPart.Text = "The"
        '
        'lblOfTheMonths
        '
        Me.lblOfTheMonths.AutoSize = True
        Me.lblOfTheMonths.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblOfTheMonths.Location = New System.Drawing.Point(128, 24)
        Me.lblOfTheMonths.Name = "lblOfTheMonths"
        Me.lblOfTheMonths.Size = New System.Drawing.Size(83, 17)
        Me.lblOfTheMonths.TabIndex = 2
        Me.lblOfTheMonths.Text = "of the month(s)"
        '
        'nudMonthDay
        '
        Me.nudMonthDay.Location = New System.Drawing.Point(64, 24)
        Me.nudMonthDay.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.nudMonthDay.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudMonthDay.Name = "nudMonthDay"
        Me.nudMonthDay.Size = New System.Drawing.Size(56, 21)
        Me.nudMonthDay.TabIndex = 1
        Me.nudMonthDay.Tag = "2"
        Me.nudMonthDay.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'optDay
        '
        Me.optDay.Checked = True
        Me.optDay.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optDay.Location = New System.Drawing.Point(20, 24)
        Me.optDay.Name = "optDay"
        Me.optDay.Size = New System.Drawing.Size(48, 15)
        Me.optDay.TabIndex = 0
        Me.optDay.TabStop = True
        Me.optDay.Text = "&Day"
        '
        'txtRunAs
        '
        Me.txtRunAs.Location = New System.Drawing.Point(91, 51)
        Me.txtRunAs.Name = "txtRunAs"
        Me.txtRunAs.Size = New System.Drawing.Size(307, 21)
        Me.txtRunAs.TabIndex = 8
        Me.txtRunAs.Text = ""
        '
        'lblRunAs
        '
        Me.lblRunAs.AutoSize = True
        Me.lblRunAs.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblRunAs.Location = New System.Drawing.Point(28, 51)
        Me.lblRunAs.Name = "lblRunAs"
        Me.lblRunAs.Size = New System.Drawing.Size(43, 17)
        Me.lblRunAs.TabIndex = 7
        Me.lblRunAs.Text = "Run &As:"
        Me.lblRunAs.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblScheduleDescription
        '
        Me.lblScheduleDescription.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblScheduleDescription.Location = New System.Drawing.Point(28, 189)
        Me.lblScheduleDescription.Name = "lblScheduleDescription"
        Me.lblScheduleDescription.Size = New System.Drawing.Size(504, 33)
        Me.lblScheduleDescription.TabIndex = 15
        Me.lblScheduleDescription.Text = "At 11:26 AM on day 1 of Jan, Feb, Mar, Apr, May, Jun, Jul, Aug, Sep, Oct, Nov, st" & _
            "arting 8/8/2006"
        '
        'cmdPassword
        '
        Me.cmdPassword.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdPassword.Location = New System.Drawing.Point(409, 51)
        Me.cmdPassword.Name = "cmdPassword"
        Me.cmdPassword.Size = New System.Drawing.Size(96, 23)
        Me.cmdPassword.TabIndex = 9
        Me.cmdPassword.Text = "&Set Password..."
        '
        'grpScheduleWeekly
        '
        Me.grpScheduleWeekly.Controls.Add(Me.chkSun)
        Me.grpScheduleWeekly.Controls.Add(Me.chkSat)
        Me.grpScheduleWeekly.Controls.Add(Me.chkFri)
        Me.grpScheduleWeekly.Controls.Add(Me.chkThu)
        Me.grpScheduleWeekly.Controls.Add(Me.chkWed)
        Me.grpScheduleWeekly.Controls.Add(Me.chkTue)
        Me.grpScheduleWeekly.Controls.Add(Me.chkMon)
        Me.grpScheduleWeekly.Controls.Add(Me.lblWeeksOn)
        Me.grpScheduleWeekly.Controls.Add(Me.nudWeek)
        Me.grpScheduleWeekly.Controls.Add(Me.lblEvery)
        Me.grpScheduleWeekly.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpScheduleWeekly.Location = New System.Drawing.Point(28, 105)
        Me.grpScheduleWeekly.Name = "grpScheduleWeekly"
        Me.grpScheduleWeekly.Size = New System.Drawing.Size(492, 80)
        Me.grpScheduleWeekly.TabIndex = 17
        Me.grpScheduleWeekly.TabStop = False
        Me.grpScheduleWeekly.Text = "Schedule Task Weekly"
        Me.grpScheduleWeekly.Visible = False
        '
        'chkSun
        '
        Me.chkSun.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSun.Location = New System.Drawing.Point(328, 44)
        Me.chkSun.Name = "chkSun"
        Me.chkSun.Size = New System.Drawing.Size(44, 16)
        Me.chkSun.TabIndex = 9
        Me.chkSun.Text = "Sun"
        '
        'chkSat
        '
        Me.chkSat.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSat.Location = New System.Drawing.Point(276, 44)
        Me.chkSat.Name = "chkSat"
        Me.chkSat.Size = New System.Drawing.Size(44, 16)
        Me.chkSat.TabIndex = 8
        Me.chkSat.Text = "Sat"
        '
        'chkFri
        '
        Me.chkFri.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkFri.Location = New System.Drawing.Point(220, 44)
        Me.chkFri.Name = "chkFri"
        Me.chkFri.Size = New System.Drawing.Size(44, 16)
        Me.chkFri.TabIndex = 7
        Me.chkFri.Text = "Fri"
        '
        'chkThu
        '
        Me.chkThu.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkThu.Location = New System.Drawing.Point(376, 24)
        Me.chkThu.Name = "chkThu"
        Me.chkThu.Size = New System.Drawing.Size(44, 16)
        Me.chkThu.TabIndex = 6
        Me.chkThu.Text = "Thu"
        '
        'chkWed
        '
        Me.chkWed.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkWed.Location = New System.Drawing.Point(328, 24)
        Me.chkWed.Name = "chkWed"
        Me.chkWed.Size = New System.Drawing.Size(48, 16)
        Me.chkWed.TabIndex = 5
        Me.chkWed.Text = "Wed"
        '
        'chkTue
        '
        Me.chkTue.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTue.Location = New System.Drawing.Point(276, 24)
        Me.chkTue.Name = "chkTue"
        Me.chkTue.Size = New System.Drawing.Size(44, 16)
        Me.chkTue.TabIndex = 4
        Me.chkTue.Text = "Tue"
        '
        'chkMon
        '
        Me.chkMon.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkMon.Location = New System.Drawing.Point(220, 24)
        Me.chkMon.Name = "chkMon"
        Me.chkMon.Size = New System.Drawing.Size(44, 16)
        Me.chkMon.TabIndex = 3
        Me.chkMon.Text = "Mon"
        '
        'lblWeeksOn
        '
        Me.lblWeeksOn.AutoSize = True
        Me.lblWeeksOn.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblWeeksOn.Location = New System.Drawing.Point(145, 24)
        Me.lblWeeksOn.Name = "lblWeeksOn"
        Me.lblWeeksOn.Size = New System.Drawing.Size(60, 17)
        Me.lblWeeksOn.TabIndex = 2
        Me.lblWeeksOn.Text = "week(s) on"
        '
        'nudWeek
        '
        Me.nudWeek.Location = New System.Drawing.Point(65, 24)
        Me.nudWeek.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.nudWeek.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudWeek.Name = "nudWeek"
        Me.nudWeek.Size = New System.Drawing.Size(76, 21)
        Me.nudWeek.TabIndex = 1
        Me.nudWeek.Tag = "4"
        Me.nudWeek.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblEvery
        '
        Me.lblEvery.AutoSize = True
        Me.lblEvery.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblEvery.Location = New System.Drawing.Point(20, 24)
        Me.lblEvery.Name = "lblEvery"
        Me.lblEvery.Size = New System.Drawing.Size(32, 17)
        Me.lblEvery.TabIndex = 0
        Me.lblEvery.Text = "&Every"
        '
        'grpScheduleOnce
        '
        Me.grpScheduleOnce.Controls.Add(Me.lblRunOn)
        Me.grpScheduleOnce.Controls.Add(Me.dtpOnce)
        Me.grpScheduleOnce.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpScheduleOnce.Location = New System.Drawing.Point(28, 105)
        Me.grpScheduleOnce.Name = "grpScheduleOnce"
        Me.grpScheduleOnce.Size = New System.Drawing.Size(316, 80)
        Me.grpScheduleOnce.TabIndex = 19
        Me.grpScheduleOnce.TabStop = False
        Me.grpScheduleOnce.Text = "Schedule Task Once"
        Me.grpScheduleOnce.Visible = False
        '
        'lblRunOn
        '
        Me.lblRunOn.AutoSize = True
        Me.lblRunOn.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblRunOn.Location = New System.Drawing.Point(20, 24)
        Me.lblRunOn.Name = "lblRunOn"
        Me.lblRunOn.Size = New System.Drawing.Size(44, 17)
        Me.lblRunOn.TabIndex = 0
        Me.lblRunOn.Text = "&Run on:"
        '
        'dtpOnce
        '
        Me.dtpOnce.Location = New System.Drawing.Point(64, 24)
        Me.dtpOnce.Name = "dtpOnce"
        Me.dtpOnce.Size = New System.Drawing.Size(192, 21)
        Me.dtpOnce.TabIndex = 1
        '
        'grpScheduleIdle
        '
        Me.grpScheduleIdle.Controls.Add(Me.lblMinutes)
        Me.grpScheduleIdle.Controls.Add(Me.nudIdle)
        Me.grpScheduleIdle.Controls.Add(Me.lblIdleFor)
        Me.grpScheduleIdle.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpScheduleIdle.Location = New System.Drawing.Point(28, 105)
        Me.grpScheduleIdle.Name = "grpScheduleIdle"
        Me.grpScheduleIdle.Size = New System.Drawing.Size(352, 80)
        Me.grpScheduleIdle.TabIndex = 20
        Me.grpScheduleIdle.TabStop = False
        Me.grpScheduleIdle.Text = "Schedule Task When Idle"
        Me.grpScheduleIdle.Visible = False
        '
        'lblMinutes
        '
        Me.lblMinutes.AutoSize = True
        Me.lblMinutes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblMinutes.Location = New System.Drawing.Point(276, 24)
        Me.lblMinutes.Name = "lblMinutes"
        Me.lblMinutes.Size = New System.Drawing.Size(52, 17)
        Me.lblMinutes.TabIndex = 2
        Me.lblMinutes.Text = "minute(s)"
        '
        'nudIdle
        '
        Me.nudIdle.Location = New System.Drawing.Point(212, 24)
        Me.nudIdle.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.nudIdle.Name = "nudIdle"
        Me.nudIdle.Size = New System.Drawing.Size(56, 21)
        Me.nudIdle.TabIndex = 1
        Me.nudIdle.Tag = "3"
        '
        'lblIdleFor
        '
        Me.lblIdleFor.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblIdleFor.Location = New System.Drawing.Point(20, 24)
        Me.lblIdleFor.Name = "lblIdleFor"
        Me.lblIdleFor.Size = New System.Drawing.Size(208, 23)
        Me.lblIdleFor.TabIndex = 0
        Me.lblIdleFor.Text = "&When the computer has been idle for:"
        '
        'grpScheduleDaily
        '
        Me.grpScheduleDaily.Controls.Add(Me.nudDay)
        Me.grpScheduleDaily.Controls.Add(Me.lblEveryDay)
        Me.grpScheduleDaily.Controls.Add(Me.lblDays)
        Me.grpScheduleDaily.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpScheduleDaily.ForeColor = System.Drawing.SystemColors.ControlText
        Me.grpScheduleDaily.Location = New System.Drawing.Point(28, 105)
        Me.grpScheduleDaily.Name = "grpScheduleDaily"
        Me.grpScheduleDaily.Size = New System.Drawing.Size(292, 80)
        Me.grpScheduleDaily.TabIndex = 16
        Me.grpScheduleDaily.TabStop = False
        Me.grpScheduleDaily.Text = "Schedule Task Daily"
        Me.grpScheduleDaily.Visible = False
        '
        'nudDay
        '
        Me.nudDay.Location = New System.Drawing.Point(65, 24)
        Me.nudDay.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.nudDay.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudDay.Name = "nudDay"
        Me.nudDay.Size = New System.Drawing.Size(64, 21)
        Me.nudDay.TabIndex = 1
        Me.nudDay.Tag = "4"
        Me.nudDay.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblEveryDay
        '
        Me.lblEveryDay.AutoSize = True
        Me.lblEveryDay.BackColor = System.Drawing.SystemColors.Control
        Me.lblEveryDay.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblEveryDay.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblEveryDay.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEveryDay.Location = New System.Drawing.Point(20, 24)
        Me.lblEveryDay.Name = "lblEveryDay"
        Me.lblEveryDay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblEveryDay.Size = New System.Drawing.Size(32, 17)
        Me.lblEveryDay.TabIndex = 0
        Me.lblEveryDay.Text = "&Every"
        '
        'lblDays
        '
        Me.lblDays.AutoSize = True
        Me.lblDays.BackColor = System.Drawing.SystemColors.Control
        Me.lblDays.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDays.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblDays.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDays.Location = New System.Drawing.Point(137, 24)
        Me.lblDays.Name = "lblDays"
        Me.lblDays.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDays.Size = New System.Drawing.Size(36, 17)
        Me.lblDays.TabIndex = 2
        Me.lblDays.Text = "day(s)"
        '
        'lblStartTime
        '
        Me.lblStartTime.AutoSize = True
        Me.lblStartTime.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblStartTime.Location = New System.Drawing.Point(237, 78)
        Me.lblStartTime.Name = "lblStartTime"
        Me.lblStartTime.Size = New System.Drawing.Size(57, 17)
        Me.lblStartTime.TabIndex = 12
        Me.lblStartTime.Text = "&Start time:"
        Me.lblStartTime.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblScheduledTask
        '
        Me.lblScheduledTask.AutoSize = True
        Me.lblScheduledTask.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblScheduledTask.Location = New System.Drawing.Point(28, 78)
        Me.lblScheduledTask.Name = "lblScheduledTask"
        Me.lblScheduledTask.Size = New System.Drawing.Size(53, 17)
        Me.lblScheduledTask.TabIndex = 10
        Me.lblScheduledTask.Text = "&Schedule:"
        Me.lblScheduledTask.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmdAdvanced
        '
        Me.cmdAdvanced.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdAdvanced.Location = New System.Drawing.Point(409, 78)
        Me.cmdAdvanced.Name = "cmdAdvanced"
        Me.cmdAdvanced.Size = New System.Drawing.Size(96, 23)
        Me.cmdAdvanced.TabIndex = 14
        Me.cmdAdvanced.Text = "&Advanced..."
        '
        'dtpStartTime
        '
        Me.dtpStartTime.CustomFormat = "hh:mm tt"
        Me.dtpStartTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpStartTime.Location = New System.Drawing.Point(298, 78)
        Me.dtpStartTime.Name = "dtpStartTime"
        Me.dtpStartTime.ShowUpDown = True
        Me.dtpStartTime.Size = New System.Drawing.Size(100, 21)
        Me.dtpStartTime.TabIndex = 13
        Me.dtpStartTime.Value = New Date(2006, 8, 8, 11, 32, 0, 0)
        '
        'cmbScheduledTask
        '
        Me.cmbScheduledTask.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbScheduledTask.Items.AddRange(New Object() {"Daily", "Weekly", "Monthly", "Once", "At System startup", "At Logon", "When idle"})
        Me.cmbScheduledTask.Location = New System.Drawing.Point(91, 78)
        Me.cmbScheduledTask.Name = "cmbScheduledTask"
        Me.cmbScheduledTask.Size = New System.Drawing.Size(140, 21)
        Me.cmbScheduledTask.TabIndex = 11
        '
        'optRunLater
        '
        Me.optRunLater.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optRunLater.Location = New System.Drawing.Point(291, 24)
        Me.optRunLater.Name = "optRunLater"
        Me.optRunLater.Size = New System.Drawing.Size(69, 24)
        Me.optRunLater.TabIndex = 5
        Me.optRunLater.Text = "Run later"
        '
        'optRunNow
        '
        Me.optRunNow.Checked = True
        Me.optRunNow.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optRunNow.Location = New System.Drawing.Point(92, 24)
        Me.optRunNow.Name = "optRunNow"
        Me.optRunNow.Size = New System.Drawing.Size(207, 24)
        Me.optRunNow.TabIndex = 4
        Me.optRunNow.TabStop = True
        Me.optRunNow.Text = "Run task upon clicking Finish button"
        '
        'optCreateSchedule
        '
        Me.optCreateSchedule.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optCreateSchedule.Location = New System.Drawing.Point(361, 24)
        Me.optCreateSchedule.Name = "optCreateSchedule"
        Me.optCreateSchedule.Size = New System.Drawing.Size(135, 24)
        Me.optCreateSchedule.TabIndex = 6
        Me.optCreateSchedule.Text = "Create Schedule Task"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(9, 27)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(78, 23)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Task Option:"
        '
        'ExportTaskNameView
        '
        Me.Controls.Add(Me.grpScheduleMonthly)
        Me.Controls.Add(Me.grpScheduleIdle)
        Me.Controls.Add(Me.grpScheduleOnce)
        Me.Controls.Add(Me.grpScheduleWeekly)
        Me.Controls.Add(Me.grpScheduleDaily)
        Me.Controls.Add(Me.optRunLater)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.optCreateSchedule)
        Me.Controls.Add(Me.optRunNow)
        Me.Controls.Add(Me.txtExportTaskName)
        Me.Controls.Add(Me.txtRunAs)
        Me.Controls.Add(Me.lblRunAs)
        Me.Controls.Add(Me.lblScheduleDescription)
        Me.Controls.Add(Me.cmdPassword)
        Me.Controls.Add(Me.lblStartTime)
        Me.Controls.Add(Me.lblScheduledTask)
        Me.Controls.Add(Me.cmdAdvanced)
        Me.Controls.Add(Me.dtpStartTime)
        Me.Controls.Add(Me.cmbScheduledTask)
        Me.Controls.Add(Me.lblExportTaskName)
        Me.Name = "ExportTaskNameView"
        Me.grpScheduleMonthly.ResumeLayout(False)
        CType(Me.nudMonthDay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpScheduleWeekly.ResumeLayout(False)
        CType(Me.nudWeek, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpScheduleOnce.ResumeLayout(False)
        Me.grpScheduleIdle.ResumeLayout(False)
        CType(Me.nudIdle, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpScheduleDaily.ResumeLayout(False)
        CType(Me.nudDay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
