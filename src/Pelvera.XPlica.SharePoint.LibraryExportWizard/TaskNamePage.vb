' Wizard page where the user names an export task and can set up a Windows scheduled task for it,
' keeping its controls in step with ExportSettings.ScheduleSettings. Both constructors and
' Initialize fill the controls with defaults first and then overwrite them from the stored
' schedule settings. Control event handlers mark the page dirty and rebuild the readable schedule
' summary. CanMoveNext acts as the gate: it validates the name and schedule, may prompt for a
' password, and writes the controls back through SaveScheduleSettings. The combo box index and
' text, the run-type enum and the option group boxes must stay in matching order for these
' mappings to line up.
Imports Pelvera.XPlica.SharePoint.Exporting


Public Class TaskNamePage
    Inherits WizardPage

    ''' <summary>
    ''' Options group now shown for the selected run type. It is Nothing for the startup and logon
    ''' types, which have no options group. Handlers hide it before switching and fall back to the
    ''' daily group when it is Nothing.
    ''' </summary>
    Private currentGroup As GroupBox = grpScheduleDaily
    ''' <summary>
    ''' Run-as account as last loaded into the page. CanMoveNext compares it with the text box and
    ''' the stored user name to decide whether to ask for a password.
    ''' </summary>
    Private _userName As String

    ''' <summary>
    ''' When True, CanMoveNext checks only that a task name is typed, with no dialogs, message boxes
    ''' or saving. Set it False to get the full validation and save.
    ''' </summary>
    Public CalledByButtonVisibilityRequest As Boolean = True

    Public Event StatusChanged()

    Public Sub New()
        InitializeComponent()
        ' Defaults come first and stored values second, so any control the stored run type does
        ' not touch keeps its default.
        InitializeDefaultScheduleSettings()
        InitializeScheduleSettings()
    End Sub

    Public Sub New(ByVal parent As Object, ByVal expSettings As ExportSettings)
        MyBase.New(parent)

        ' ExportSettings must be set before the initializers below, because
        ' InitializeScheduleSettings reads ExportSettings.ScheduleSettings.
        Me.ExportSettings = expSettings
        InitializeComponent()
        InitializeDefaultScheduleSettings()
        InitializeScheduleSettings()
    End Sub

    Public Overrides Function CanMoveBack() As Boolean
        ' Going back clears the dirty flag. Edits made on this page are then written by
        ' CanMoveNext only if they are changed again or the password prompt path runs.
        IsDirty = False
        Return True
    End Function

    Public Overrides Function CanMoveNext() As Boolean
        ' An empty or all-blank name blocks moving on in both modes.
        If txtExportTaskName.Text.Trim.Length = 0 Then Return False
        If Not CalledByButtonVisibilityRequest Then
            ' A read-only name skips the validity check. The duplicate-task messages below also
            ' branch on ReadOnly.
            If Not txtExportTaskName.ReadOnly Then
                If Not Common.IsValidTaskName(txtExportTaskName.Text, True, Me, "Export Task Wizard (To SharePoint Library)") Then
                    Return False
                End If
            End If
            ' The remaining checks run only when a schedule is to be created. Otherwise only the
            ' dirty save at the end can happen.
            If optCreateSchedule.Checked Then
                ' The name is rejected only when IsTaskExists returns False with the True flag and
                ' True with the False flag.
                If Not ScheduleTaskSettings.IsTaskExists(txtExportTaskName.Text.Trim, True) AndAlso _
                ScheduleTaskSettings.IsTaskExists(txtExportTaskName.Text.Trim, False) Then
                    ' A read-only name cannot be edited, so this message reports that the schedule
                    ' cannot be made and leaves focus where it is. The editable case instead asks
                    ' for another name and selects the box.
                    If txtExportTaskName.ReadOnly Then
                        MessageBox.Show("A scheduled task with name '" & txtExportTaskName.Text.Trim & "' already exists in Windows Scheduled Task." & vbCrLf & vbCrLf & "Could not create scheduled task for this task name.", "Export Task Wizard (To SharePoint Library)", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Else
                        MessageBox.Show("A scheduled task with name '" & txtExportTaskName.Text.Trim & "' already exists in Windows Scheduled Task." & vbCrLf & vbCrLf & "Enter a different task name.", "Export Task Wizard (To SharePoint Library)", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        txtExportTaskName.Select()
                    End If
                    Return False
                End If

                If txtRunAs.Text.Trim.Length = 0 Then
                    MessageBox.Show("No Account Name specified. Specify an Account Name", "Export Task Wizard (To SharePoint Library)", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If

                ' The two Validate functions return -1 when their run type does not apply, 0 when
                ' invalid and 1 when valid, so only 0 blocks.
                If ValidateWeeklySettings() = 0 Then
                    MessageBox.Show("Invalid weekly task. Ensure one or more days are checked.", "Export Task Wizard (To SharePoint Library)", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If

                If ValidateMonthlySettings() = 0 Then
                    MessageBox.Show("The day of the month specified does not occur in any of the months specified.", "Export Task Wizard (To SharePoint Library)", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If

                ' Prompts when the account, the stored account or the password flag has changed
                ' and the stored password is blank or a single period. Example: loaded as
                ' DOMAIN\a, the user types DOMAIN\b, and the stored password is '.', so the dialog
                ' opens.
                If ((txtRunAs.Text.Trim <> _userName) Or (ExportSettings.ScheduleSettings.UserName <> _userName) Or _
                ExportSettings.ScheduleSettings.HasPasswordChanged) AndAlso _
                ((ExportSettings.ScheduleSettings.Password = ".") Or _
                (ExportSettings.ScheduleSettings.Password.Trim.Length = 0)) Then
                    Dim sDlg As SchedulePasswordDialog
                    sDlg = New SchedulePasswordDialog(ExportSettings.ScheduleSettings)
                    ' On OK the flag is cleared and the settings are saved here, returning at
                    ' once, so the dirty save below is skipped. Cancel keeps the user on the page.
                    If sDlg.ShowDialog(Me.FindForm) = DialogResult.OK Then
                        IsDirty = True
                        ExportSettings.ScheduleSettings.HasPasswordChanged = False
                        sDlg.DoDataExchange(False)
                        sDlg = Nothing
                        SaveScheduleSettings()
                        Return True
                    Else
                        sDlg = Nothing
                        Return False
                    End If
                End If
            End If
            ' Without a dirty edit nothing is written back, so the stored settings stay exactly as
            ' loaded.
            If IsDirty Then
                SaveScheduleSettings()
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Reloads the controls in the same default-then-stored order as the constructors.
    ''' </summary>
    Public Overrides Sub Initialize()
        InitializeDefaultScheduleSettings()
        InitializeScheduleSettings()
    End Sub

    Private Sub txtExportTaskName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtExportTaskName.TextChanged
        IsDirty = True
        RaiseEvent StatusChanged()
    End Sub

    ''' <summary>
    ''' Public entry point that performs the same reload as Initialize.
    ''' </summary>
    Public Sub InitializeScheduleStep()
        InitializeDefaultScheduleSettings()
        InitializeScheduleSettings()
    End Sub

    Private Sub cmbScheduledTask_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbScheduledTask.SelectedIndexChanged
        Dim timeControlsEnabled As Boolean = True
        IsDirty = True
        ' Hides the old group first, so only the group for the new choice stays visible.
        If Not currentGroup Is Nothing Then currentGroup.Visible = False
        ' Combo index order: 0 Daily, 1 Weekly, 2 Monthly, 3 Once, 4 startup, 5 logon, 6 idle.
        ' Startup and logon have no options group.
        Select Case cmbScheduledTask.SelectedIndex
            Case 0 : currentGroup = grpScheduleDaily
            Case 1 : currentGroup = grpScheduleWeekly
            Case 2 : currentGroup = grpScheduleMonthly
            Case 3 : currentGroup = grpScheduleOnce
            Case 4 : currentGroup = Nothing
            Case 5 : currentGroup = Nothing
            Case 6 : currentGroup = grpScheduleIdle
        End Select
        Select Case cmbScheduledTask.SelectedIndex
            ' Start time and advanced options apply only to the time-based types 0 to 3. Startup,
            ' logon and idle turn them off.
            Case 0, 1, 2, 3 : timeControlsEnabled = True
            Case 4, 5, 6 : timeControlsEnabled = False
        End Select
        ' Each control is enabled only when scheduling is chosen and the type is time-based.
        lblStartTime.Enabled = optCreateSchedule.Checked And timeControlsEnabled
        dtpStartTime.Enabled = optCreateSchedule.Checked And timeControlsEnabled
        cmdAdvanced.Enabled = optCreateSchedule.Checked And timeControlsEnabled
        If Not currentGroup Is Nothing Then
            currentGroup.Visible = True
            currentGroup.BringToFront()
            currentGroup.Enabled = optCreateSchedule.Checked
        End If
        DisplayScheduleDescription()
    End Sub

    ''' <summary>
    ''' Shared by all three run options. Each change is judged only by whether optCreateSchedule is
    ''' checked.
    ''' </summary>
    Private Sub optCreateSchedule_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCreateSchedule.CheckedChanged, optRunLater.CheckedChanged, optRunNow.CheckedChanged
        Dim scheduleEnabled As Boolean = optCreateSchedule.Checked
        IsDirty = True
        lblRunAs.Enabled = scheduleEnabled
        txtRunAs.Enabled = scheduleEnabled
        cmdPassword.Enabled = scheduleEnabled
        lblScheduledTask.Enabled = scheduleEnabled
        cmbScheduledTask.Enabled = scheduleEnabled
        lblStartTime.Enabled = scheduleEnabled
        dtpStartTime.Enabled = scheduleEnabled
        cmdAdvanced.Enabled = scheduleEnabled
        ' When currentGroup is Nothing, as after a startup or logon choice, the daily group is
        ' used so the Enabled assignment below has a control to act on.
        If currentGroup Is Nothing Then
            currentGroup = grpScheduleDaily
        End If
        currentGroup.Enabled = scheduleEnabled
        lblScheduleDescription.Enabled = scheduleEnabled
    End Sub

    Private Sub cmdPassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPassword.Click
        Dim dlg As SchedulePasswordDialog
        dlg = New SchedulePasswordDialog(ExportSettings.ScheduleSettings)
        If dlg.ShowDialog(Me.FindForm) = DialogResult.OK Then
            Me.Refresh()
            IsDirty = True
            ' Marking the password as changed makes the first part of the password condition in
            ' CanMoveNext true.
            ExportSettings.ScheduleSettings.HasPasswordChanged = True
            dlg.DoDataExchange(False)
        End If
        dlg = Nothing
    End Sub

    Private Sub cmdAdvanced_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdvanced.Click
        Dim dlg As ScheduleAdvancedOptionsDialog
        dlg = New ScheduleAdvancedOptionsDialog(ExportSettings.ScheduleSettings)
        ' The current settings are pushed into the dialog before it is shown. On OK,
        ' DoDataExchange(False) brings the values back, and the summary is rebuilt because
        ' repetition, start and end dates feed it.
        dlg.DoDataExchange(True)
        If dlg.ShowDialog(Me.FindForm) = DialogResult.OK Then
            Me.Refresh()
            IsDirty = True
            dlg.DoDataExchange(False)
            DisplayScheduleDescription()
        End If
        dlg = Nothing
    End Sub

    Private Sub cmdSelectMonths_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectMonths.Click
        Dim dlg As ScheduleMonthOptionsDialog
        dlg = New ScheduleMonthOptionsDialog(ExportSettings.ScheduleSettings)
        ' Same exchange pattern as the advanced dialog. The chosen months go into SelectedMonths,
        ' which both the summary and ValidateMonthlySettings read.
        dlg.DoDataExchange(True)
        If dlg.ShowDialog(Me.FindForm) = DialogResult.OK Then
            Me.Refresh()
            IsDirty = True
            dlg.DoDataExchange(False)
            DisplayScheduleDescription()
        End If
        dlg = Nothing
    End Sub

    Private Sub WeekDayCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMon.CheckedChanged, chkTue.CheckedChanged, chkWed.CheckedChanged, chkThu.CheckedChanged, chkFri.CheckedChanged, chkSat.CheckedChanged, chkSun.CheckedChanged
        IsDirty = True
        DisplayScheduleDescription()
    End Sub

    Private Sub nudOptions_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudWeek.ValueChanged, nudDay.ValueChanged, nudMonthDay.ValueChanged, nudIdle.ValueChanged
        IsDirty = True
        DisplayScheduleDescription()
    End Sub

    Private Sub nudDay_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles nudDay.KeyPress, nudIdle.KeyPress, nudMonthDay.KeyPress, nudWeek.KeyPress
        IsDirty = True
        ' Late-bound: Tag holds the digit limit for each spin box. Example: with Tag 2 and text
        ' "12", a typed "3" is swallowed. Non-digit keys such as Backspace still pass.
        If sender.Text.length = sender.tag And Char.IsNumber(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub dtpStartTime_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpStartTime.ValueChanged
        IsDirty = True
        DisplayScheduleDescription()
    End Sub

    Private Sub dtpStartTime_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dtpStartTime.KeyUp
        IsDirty = True
        DisplayScheduleDescription()
    End Sub

    Private Sub cmbWeekPartDay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbWeekPart.SelectedIndexChanged, cmbDayOfWeek.SelectedIndexChanged
        IsDirty = True
        DisplayScheduleDescription()
    End Sub

    Private Sub optWeekPartDay_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optWeekPart.CheckedChanged, optDay.CheckedChanged
        ' Switching between a day number and a week part changes which monthly controls are
        ' enabled.
        IsDirty = True
        InvalidateScheduleTaskMonthly()
    End Sub

    Private Sub InitializeDefaultScheduleSettings()
        optCreateSchedule.Checked = False
        ' Run-as defaults to DOMAIN\USER from the environment. _userName gets the same value, so
        ' no account change is seen until the user edits the box.
        txtRunAs.Text = Environ("USERDOMAIN") & "\" & Environ("USERNAME")
        _userName = Environ("USERDOMAIN") & "\" & Environ("USERNAME")
        cmbScheduledTask.SelectedIndex = 0
        ' The default start time is 300 seconds, that is five minutes, from now.
        dtpStartTime.Value = DateAdd(DateInterval.Second, 300, DateTime.Now)
        nudDay.Value = 1
        nudWeek.Value = 1
        ' Only Monday is checked, so a fresh weekly schedule passes ValidateWeeklySettings.
        chkMon.Checked = True
        chkTue.Checked = False
        chkWed.Checked = False
        chkThu.Checked = False
        chkFri.Checked = False
        chkSat.Checked = False
        chkSun.Checked = False
        optDay.Checked = True
        nudMonthDay.Value = 1
        cmbWeekPart.SelectedIndex = 0
        cmbDayOfWeek.SelectedIndex = 0
        dtpOnce.Value = Now
        nudIdle.Value = 10
    End Sub

#Region " Schedule Data Related Functions "

    ''' <summary>
    ''' Builds the summary in three parts: a time prefix for time-based types, a middle part chosen
    ''' by the combo text, and start/end dates for Daily, Weekly and Monthly. For example, Daily
    ''' with an interval of 1 gives "At 10:05 AM every day".
    ''' </summary>
    Private Sub DisplayScheduleDescription()
        Dim sDesc As String = ""

        If cmbScheduledTask.SelectedIndex < 4 Then
            If ExportSettings.ScheduleSettings.IsRepeated Then
                sDesc = "Every "
                ' RepeatedCount is in minutes and is shown in hours only when it divides evenly by
                ' 60. For example, 120 gives "2 hour(s)" and 90 gives "90 minute(s)".
                ' RepeatedDuration below follows the same rule.
                If ExportSettings.ScheduleSettings.RepeatedCount Mod 60 = 0 Then
                    sDesc += (ExportSettings.ScheduleSettings.RepeatedCount / 60) & " hour(s)"
                Else
                    sDesc += ExportSettings.ScheduleSettings.RepeatedCount & " minute(s)"
                End If
                sDesc += " from "
                sDesc += dtpStartTime.Value.ToShortTimeString & " for "
                If ExportSettings.ScheduleSettings.RepeatedDuration Mod 60 = 0 Then
                    sDesc += (ExportSettings.ScheduleSettings.RepeatedDuration / 60) & " hour(s)"
                Else
                    sDesc += ExportSettings.ScheduleSettings.RepeatedDuration & " minute(s)"
                End If
            Else
                sDesc = "At "
                sDesc += dtpStartTime.Value.ToShortTimeString
            End If
        End If
        ' Matches on the item text, so these strings must equal the combo box items exactly.
        Select Case cmbScheduledTask.Text
            Case "Daily"
                sDesc += " every "
                If Val(nudDay.Value) = 1 Then
                    sDesc += "day"
                Else
                    sDesc += Val(nudDay.Value) & " days"
                End If
            Case "Weekly"
                Dim weekDaysText As String = String.Empty
                ' Days are listed from Sunday to Saturday, with ", " only between names. If no day
                ' is checked, nothing is appended.
                weekDaysText = IIf(chkSun.Checked, chkSun.Text, "")
                weekDaysText += IIf(chkMon.Checked, IIf(weekDaysText <> String.Empty, ", ", "") & chkMon.Text, "")
                weekDaysText += IIf(chkTue.Checked, IIf(weekDaysText <> String.Empty, ", ", "") & chkTue.Text, "")
                weekDaysText += IIf(chkWed.Checked, IIf(weekDaysText <> String.Empty, ", ", "") & chkWed.Text, "")
                weekDaysText += IIf(chkThu.Checked, IIf(weekDaysText <> String.Empty, ", ", "") & chkThu.Text, "")
                weekDaysText += IIf(chkFri.Checked, IIf(weekDaysText <> String.Empty, ", ", "") & chkFri.Text, "")
                weekDaysText += IIf(chkSat.Checked, IIf(weekDaysText <> String.Empty, ", ", "") & chkSat.Text, "")
                If weekDaysText <> "" Then
                    sDesc += " every " & weekDaysText & " of every "
                    If Val(nudWeek.Value) = 1 Then
                        sDesc += "week"
                    Else
                        sDesc += Val(nudWeek.Value) & " weeks"
                    End If
                End If
            Case "Monthly"
                sDesc += " on "
                If optDay.Checked Then
                    sDesc += "day " & Val(nudMonthDay.Value)
                ElseIf optWeekPart.Checked Then
                    ' The week part is lower-cased and the day name is cut to its first three
                    ' characters.
                    sDesc += "the " & LCase(cmbWeekPart.Text) & " " & cmbDayOfWeek.Text.Substring(0, 3)
                End If

                Dim sMon As String = "every month"
                ' SelectedMonths is separated by "|". Twelve entries read as "every month", while
                ' fewer list three-letter names. For example, "JANUARY | MARCH" becomes "Jan,
                ' Mar".
                Dim tmonths() As String = ExportSettings.ScheduleSettings.SelectedMonths.Split("|")
                If tmonths.Length < 12 Then
                    Dim m As String
                    sMon = String.Empty
                    For Each m In tmonths
                        sMon += IIf(sMon <> String.Empty, ", ", "") & StrConv(m.Trim.Substring(0, 3), VbStrConv.ProperCase)
                    Next
                End If
                sDesc += " of " & sMon
            Case "Once"
                sDesc += " on " & dtpOnce.Value.ToShortDateString
            ' These types replace everything built so far with a fixed sentence.
            Case "At System startup"
                sDesc = "Run at system startup"
            Case "At Logon"
                sDesc = "Run at user logon"
            Case "When idle"
                sDesc = "Run when idle"
        End Select
        ' Dates are appended only for Daily, Weekly and Monthly. Once already shows its date in
        ' the middle part.
        If cmbScheduledTask.SelectedIndex < 3 Then
            If ExportSettings.ScheduleSettings.StartDate <> "" Then
                sDesc += ", starting " & CType(ExportSettings.ScheduleSettings.StartDate, Date).ToShortDateString
            End If
            ' The end date is shown only when it is enabled, filled in, not the literal
            ' placeholder "MM/dd/yyyy", and not earlier than the start date.
            If ExportSettings.ScheduleSettings.HasEndDate And _
            ExportSettings.ScheduleSettings.EndDate <> "" And _
            ExportSettings.ScheduleSettings.EndDate <> "MM/dd/yyyy" Then
                If DateDiff(DateInterval.Day, CType(ExportSettings.ScheduleSettings.StartDate, Date), _
                CType(ExportSettings.ScheduleSettings.EndDate, Date)) >= 0 And ExportSettings.ScheduleSettings.HasEndDate Then
                    sDesc += " and ending " & CType(ExportSettings.ScheduleSettings.EndDate, Date).ToShortDateString
                End If
            End If
        End If
        lblScheduleDescription.Text = sDesc
    End Sub

    ''' <summary>
    ''' Keeps the monthly controls consistent with the day or week-part choice. BackColor is set by
    ''' hand so the combos look enabled or disabled to match.
    ''' </summary>
    Private Sub InvalidateScheduleTaskMonthly()
        Dim dayOption As Boolean = optDay.Checked
        DisplayScheduleDescription()
        nudMonthDay.Enabled = dayOption
        cmbDayOfWeek.Enabled = Not dayOption
        cmbDayOfWeek.BackColor = IIf(Not dayOption, SystemColors.Window, SystemColors.Control)
        cmbWeekPart.Enabled = Not dayOption
        cmbWeekPart.BackColor = IIf(Not dayOption, SystemColors.Window, SystemColors.Control)
    End Sub

    Private Sub InitializeScheduleSettings()
        optCreateSchedule.Checked = ExportSettings.ScheduleSettings.EnableSchedule
        ' When the stored schedule was off, the password counts as changed. Turning scheduling on
        ' then makes CanMoveNext ask for a password if none is stored.
        ExportSettings.ScheduleSettings.HasPasswordChanged = Not ExportSettings.ScheduleSettings.EnableSchedule
        txtRunAs.Text = ExportSettings.ScheduleSettings.UserName
        _userName = ExportSettings.ScheduleSettings.UserName
        ' Monthly (2) and MonthlyWeekDay (3) share combo index 2, so types above Monthly shift
        ' down by one. For example, Once (4) maps to index 3 and Idle (7) maps to index 6.
        If ExportSettings.ScheduleSettings.ScheduleRunType > ScheduleTaskRunType.Monthly Then
            cmbScheduledTask.SelectedIndex = CType(ExportSettings.ScheduleSettings.ScheduleRunType, Integer) - 1
        Else
            cmbScheduledTask.SelectedIndex = CType(ExportSettings.ScheduleSettings.ScheduleRunType, Integer)
        End If
        ' DateTime.Parse throws if StartTime is not a readable date/time string.
        dtpStartTime.Value = DateTime.Parse(ExportSettings.ScheduleSettings.StartTime)
        Select Case ExportSettings.ScheduleSettings.ScheduleRunType
            Case ScheduleTaskRunType.Daily '(0)
                nudDay.Value = ExportSettings.ScheduleSettings.DaysInterval
            Case ScheduleTaskRunType.Weekly '(1)
                nudWeek.Value = ExportSettings.ScheduleSettings.WeeksInterval
                Dim selectedWeekDays As String = ExportSettings.ScheduleSettings.SelectedWeekDays
                ' Each box is checked when the stored string contains its upper-cased text
                ' anywhere. This is a substring match against names such as "MONDAY" written by
                ' SaveScheduleSettings.
                chkMon.Checked = selectedWeekDays.IndexOf(chkMon.Text.ToUpper) > -1
                chkTue.Checked = selectedWeekDays.IndexOf(chkTue.Text.ToUpper) > -1
                chkWed.Checked = selectedWeekDays.IndexOf(chkWed.Text.ToUpper) > -1
                chkThu.Checked = selectedWeekDays.IndexOf(chkThu.Text.ToUpper) > -1
                chkFri.Checked = selectedWeekDays.IndexOf(chkFri.Text.ToUpper) > -1
                chkSat.Checked = selectedWeekDays.IndexOf(chkSat.Text.ToUpper) > -1
                chkSun.Checked = selectedWeekDays.IndexOf(chkSun.Text.ToUpper) > -1
            Case ScheduleTaskRunType.Monthly '(2)
                optDay.Checked = True
                ' Called directly because setting Checked raises the change handler only when the
                ' value actually changes.
                InvalidateScheduleTaskMonthly()
                nudMonthDay.Value = ExportSettings.ScheduleSettings.DayOfMonth
            Case ScheduleTaskRunType.MonthlyWeekDay '(3)
                optWeekPart.Checked = True
                InvalidateScheduleTaskMonthly()
                cmbWeekPart.SelectedIndex = ExportSettings.ScheduleSettings.WeekPart
                cmbDayOfWeek.SelectedIndex = ExportSettings.ScheduleSettings.WeekDays
            Case ScheduleTaskRunType.Once '(4)
                dtpOnce.Value = CType(ExportSettings.ScheduleSettings.StartDate, Date)
            Case ScheduleTaskRunType.Startup '(5)
            Case ScheduleTaskRunType.Logon '(6)
            Case ScheduleTaskRunType.Idle '(7)
                nudIdle.Value = ExportSettings.ScheduleSettings.IdleInterval
        End Select
    End Sub


    ''' <summary>
    ''' Copies the controls into ExportSettings.ScheduleSettings. The run type follows the combo
    ''' text, while the start date and time follow the combo index.
    ''' </summary>
    Private Sub SaveScheduleSettings()
        Dim sValue As String
        ExportSettings.ScheduleSettings.ScheduleTaskName = txtExportTaskName.Text.Trim
        ExportSettings.ScheduleSettings.EnableSchedule = optCreateSchedule.Checked
        ' A blank run-as box leaves the stored account unchanged.
        If txtRunAs.Text <> "" Then
            ExportSettings.ScheduleSettings.UserName = txtRunAs.Text
        End If
        Select Case cmbScheduledTask.Text
            Case "Daily"
                ExportSettings.ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.Daily
                ExportSettings.ScheduleSettings.DaysInterval = Val(nudDay.Value)
            Case "Weekly"
                ExportSettings.ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.Weekly
                ExportSettings.ScheduleSettings.WeeksInterval = nudWeek.Value
                sValue = String.Empty
                ' WeekdayName with Sunday as the first day maps 1 to 7 onto Sunday to Saturday.
                ' Names are joined with " | " and upper-cased, so Monday plus Friday becomes
                ' "MONDAY | FRIDAY", the form InitializeScheduleSettings searches.
                sValue = IIf(chkSun.Checked, WeekdayName(1, False, FirstDayOfWeek.Sunday), "")
                sValue += IIf(chkMon.Checked, IIf(sValue <> String.Empty, " | ", "") & WeekdayName(2, False, FirstDayOfWeek.Sunday), "")
                sValue += IIf(chkTue.Checked, IIf(sValue <> String.Empty, " | ", "") & WeekdayName(3, False, FirstDayOfWeek.Sunday), "")
                sValue += IIf(chkWed.Checked, IIf(sValue <> String.Empty, " | ", "") & WeekdayName(4, False, FirstDayOfWeek.Sunday), "")
                sValue += IIf(chkThu.Checked, IIf(sValue <> String.Empty, " | ", "") & WeekdayName(5, False, FirstDayOfWeek.Sunday), "")
                sValue += IIf(chkFri.Checked, IIf(sValue <> String.Empty, " | ", "") & WeekdayName(6, False, FirstDayOfWeek.Sunday), "")
                sValue += IIf(chkSat.Checked, IIf(sValue <> String.Empty, " | ", "") & WeekdayName(7, False, FirstDayOfWeek.Sunday), "")
                ExportSettings.ScheduleSettings.SelectedWeekDays = sValue.ToUpper
            Case "Monthly"
                If optDay.Checked Then
                    ExportSettings.ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.Monthly
                    ExportSettings.ScheduleSettings.DayOfMonth = Val(nudMonthDay.Value)
                Else
                    ExportSettings.ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.MonthlyWeekDay
                    ExportSettings.ScheduleSettings.WeekPart = cmbWeekPart.SelectedIndex
                    ExportSettings.ScheduleSettings.WeekDays = cmbDayOfWeek.SelectedIndex
                End If
            Case "Once"
                ExportSettings.ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.Once
                ExportSettings.ScheduleSettings.StartDate = dtpOnce.Value
            Case "At System startup"
                ExportSettings.ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.Startup
            Case "At Logon"
                ExportSettings.ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.Logon
            Case "When idle"
                ExportSettings.ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.Idle
                ExportSettings.ScheduleSettings.IdleInterval = nudIdle.Value
        End Select

        ' Recurring types always restart from today, while Once keeps the date set above and takes
        ' only the time. Times are stored in 24-hour "HH:mm" form, so 2:05 PM becomes "14:05".
        Select Case cmbScheduledTask.SelectedIndex
            Case 0, 1, 2 ' Daily, Weekly, Monthly
                ExportSettings.ScheduleSettings.StartDate = Today
                ExportSettings.ScheduleSettings.StartTime = dtpStartTime.Value.ToString("HH:mm")
            Case 3 ' Once
                ExportSettings.ScheduleSettings.StartTime = dtpStartTime.Value.ToString("HH:mm")
        End Select
    End Sub

    Private Function ValidateWeeklySettings() As Integer
        If cmbScheduledTask.Text = "Weekly" Then
            ' Returns 1 when any day is checked and 0 when none is; other run types get -1.
            Return IIf(chkMon.Checked Or chkTue.Checked Or chkWed.Checked Or chkThu.Checked Or chkFri.Checked Or chkSat.Checked Or chkSun.Checked, 1, 0)
        Else
            Return -1
        End If
    End Function

    Private Function ValidateMonthlySettings() As Integer
        ' Applies only to Monthly with a day number. The week-part form is not checked here.
        If (cmbScheduledTask.Text = "Monthly") And optDay.Checked Then
            Dim ret As Boolean = True
            Dim months() As String = ExportSettings.ScheduleSettings.SelectedMonths.Split("|")

            Dim i As Integer
            For i = 0 To months.Length - 1
                ' Builds a "day/month name/current year" string and accepts the first month in
                ' which it parses as a date.
                Dim sCheck As String = nudMonthDay.Text & "/" & Trim(months(i)) & "/" & Year(Now())
                If IsDate(sCheck) Then Exit For
            Next
            ' A loop that ends without Exit For leaves i equal to months.Length, meaning no month
            ' holds that day. Example: day 31 with "FEBRUARY | APRIL" fails both months and
            ' returns 0.
            If i > months.Length - 1 Then ret = False
            Return IIf(ret, 1, 0)
        Else
            Return -1
        End If
    End Function

#End Region


End Class
