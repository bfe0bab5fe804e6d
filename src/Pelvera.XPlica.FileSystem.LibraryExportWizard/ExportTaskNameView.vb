' Wizard page that collects the export task's name and optionally sets up a Windows scheduled task
' to run it, with the account, recurrence and start time. Initialize fills the controls with
' defaults and then overwrites them from the shared model's ScheduleSettings. Control events mark
' the page dirty and rebuild a plain-language description of the schedule. DoNext validates the
' name and the schedule, may prompt for the account password, and then calls Save, which writes
' the name, run option and schedule settings back into the model and marks the navigator dirty.
' The schedule combo's positions (0 to 6) decide which group box is visible, which controls are
' enabled, how the description is built and how the run type is stored.
Partial Public Class ExportTaskNameView

    Inherits FormView

    Implements IWizardViewTransition

    ''' <summary>
    ''' Group box shown for the selected schedule type. The combo handler hides it before switching,
    ''' and leaves it Nothing for the two entries that have no settings group of their own.
    ''' </summary>
    Private currentGroup As GroupBox = grpScheduleDaily
    ''' <summary>
    ''' Account name as it stood when the page was loaded, first from the environment and then from
    ''' the model. DoNext compares the Run As text with it to decide whether a password must be
    ''' asked for.
    ''' </summary>
    Private _userName As String

#Region " Standard Code "

    Public Sub New(ByVal viewName As String, ByRef sourceModel As WizardModel, ByVal navigator As INavigator)


        MyBase.New(viewName, "Enter task name", "Enter a unique name for the export task.", _
                    navigator)

        Me.Model = sourceModel
        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region


    ''' <summary>
    ''' Defaults must be applied first. InitializeScheduleSettings then loads only the fields of the
    ''' stored run type, so every other control keeps its default.
    ''' </summary>
    Public Overloads Overrides Sub Initialize()

        'Initializes the scheduling information to default
        InitializeDefaultScheduleSettings()

        'Populates the view with existing values
        If InternalModel.ExportTaskName <> String.Empty Then

            'Populates the view with existing values
            txtExportTaskName.Text = InternalModel.ExportTaskName
            ' Once the model has a name, the box is locked. A read-only name also makes DoNext
            ' skip all of its name checks.
            txtExportTaskName.ReadOnly = True

        Else

            'This is first call to the view
            txtExportTaskName.Text = String.Empty

        End If

        ' Also sets HasPasswordChanged from EnableSchedule, which DoNext reads when it decides
        ' whether to prompt for a password.
        InitializeScheduleSettings()


    End Sub

    ''' <summary>
    ''' Writes only when something changed. ExportTaskName must be stored before
    ''' SaveScheduleSettings, because that method copies it into ScheduleSettings.ScheduleTaskName.
    ''' </summary>
    Public Overloads Overrides Sub Save()

        If IsDirty Then

            InternalModel.ExportTaskName = txtExportTaskName.Text.Trim
            InternalModel.RunNow = optRunNow.Checked

            IsDirty = False
            ' The page is clean again, but the navigator is told the wizard holds changed data.
            Navigator.IsDirty = True

            SaveScheduleSettings()


        End If

    End Sub

    Public ReadOnly Property SupportsCancel() As Boolean Implements _
                                        IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements _
                                        IWizardViewTransition.SupportsFinish
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Clears the dirty flag without calling Save, so a later Save writes nothing until the page is
    ''' edited again.
    ''' </summary>
    Public Function DoBack() As Boolean Implements _
                                        IWizardViewTransition.DoBack

        IsDirty = False

        Return True
    End Function

    Public Function DoCancel() As Boolean Implements _
                                        IWizardViewTransition.DoCancel
        Return False
    End Function

    Public Function DoFinish() As Boolean Implements _
                                        IWizardViewTransition.DoFinish
        Return False
    End Function

    ''' <summary>
    ''' The navigator also calls this to set button state. When CalledByButtonVisibilityRequest is
    ''' True, only the empty-name test runs and nothing is shown or saved. Otherwise it checks the
    ''' name if it is editable, then the schedule, and saves on success.
    ''' </summary>
    Public Function DoNext() As Boolean Implements _
                                        IWizardViewTransition.DoNext


        ' Forcing the dirty flag makes the final Save write the current controls even if no change
        ' event fired.
        IsDirty = True

        ' A blank or whitespace-only name returns False silently, so this is the only test that
        ' applies to button visibility requests.
        If txtExportTaskName.Text.Trim.Length = 0 Then
            Return False
        End If

        If Navigator IsNot Nothing AndAlso Navigator.CalledByButtonVisibilityRequest = False Then

            ' Name rules apply only to an editable name. A locked name from the model is taken as
            ' is.
            If Not txtExportTaskName.ReadOnly Then

                ' All checks use the trimmed text, so " abc " counts as three characters.
                If txtExportTaskName.Text.Trim.Length > 100 Then
                    MessageBox.Show("Task name cannot exceed 100 characters.", _
                                        "Export Task Wizard (To File System)", _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Warning)
                    Return False
                End If
                ' '.' and '..' are caught before the broader leading-dot check, so they get their
                ' own message.
                If txtExportTaskName.Text.Trim = "." Or txtExportTaskName.Text.Trim = ".." Then
                    MessageBox.Show("Task name cannot be '.' or '..'", _
                                        "Export Task Wizard (To File System)", _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Warning)
                    Return False
                End If
                If txtExportTaskName.Text.Trim.StartsWith(".") Then
                    MessageBox.Show("Task name should not start with '.'", _
                                        "Export Task Wizard (To File System)", _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Warning)
                    Return False
                End If

                ' Any non-zero result from IsTaskExists is treated as an existing task with this
                ' name.
                If TaskManagerBase.IsTaskExists(txtExportTaskName.Text.Trim) <> 0 Then
                    MessageBox.Show("A task with name '" & txtExportTaskName.Text.Trim & "' already exists." & _
                                    vbCrLf & vbCrLf & "Enter a different task name.", _
                                    "Export Task Wizard (To File System)", _
                                    MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    txtExportTaskName.Select()
                    Return False
                End If

                'Check whether input task name is valid
                If Not Common.IsValidFileName(txtExportTaskName.Text.Trim) Then
                    ' The characters listed are only the message text. The actual test is
                    ' Common.IsValidFileName.
                    MessageBox.Show(Me, _
                                    String.Format("The {0} cannot contain any of the following characters:" & vbCrLf & _
                                                  vbTab & " \ / : * ? "" < > |", "task name"), _
                                    "Export Task Wizard (To File System)", _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Warning)
                    txtExportTaskName.Select()
                    Return False
                End If
            End If

            ' Schedule checks run only when a schedule is being created, in this order: name
            ' clash, account, weekly days, monthly day, then password. The first failure stops
            ' Next.
            If optCreateSchedule.Checked Then


                ' Rejects the name when the lookup with True does not find it but the lookup with
                ' False does. A locked name cannot be changed, so that branch only explains why no
                ' schedule can be made.
                If ScheduleTaskSettings.IsTaskExists(txtExportTaskName.Text.Trim, True) = False AndAlso _
                    ScheduleTaskSettings.IsTaskExists(txtExportTaskName.Text.Trim, False) = True Then
                    If txtExportTaskName.ReadOnly Then
                        MessageBox.Show("A scheduled task with name '" & txtExportTaskName.Text.Trim & _
                                        "' already exists in Windows Scheduled Task." & vbCrLf & vbCrLf & _
                                        "Could not create scheduled task for this task name.", _
                                        "Export Task Wizard (To File System)", _
                                        MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Else
                        MessageBox.Show("A scheduled task with name '" & txtExportTaskName.Text.Trim & _
                                        "' already exists in Windows Scheduled Task." & vbCrLf & vbCrLf & _
                                        "Enter a different task name.", _
                                        "Export Task Wizard (To File System)", _
                                        MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        txtExportTaskName.Select()
                    End If
                    Return False
                ElseIf txtRunAs.Text.Trim.Length = 0 Then
                    MessageBox.Show("No Account Name specified. Specify an Account Name", _
                                    "Export Task Wizard (To File System)", _
                                    MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                ElseIf ValidateWeeklySettings() = 0 Then
                    MessageBox.Show("Invalid weekly task. Ensure one or more days are checked.", _
                                    "Export Task Wizard (To File System)", _
                                    MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                ElseIf ValidateMonthlySettings() = 0 Then
                    MessageBox.Show("The day of the month specified does not occur in any of the months specified.", _
                                    "Export Task Wizard (To File System)", _
                                    MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                ElseIf (txtRunAs.Text.Trim() <> _userName Or _
                        InternalModel.ScheduleSettings.UserName <> _userName Or _
                        InternalModel.ScheduleSettings.HasPasswordChanged) AndAlso _
                        (InternalModel.ScheduleSettings.Password = "." Or _
                        InternalModel.ScheduleSettings.Password.Trim.Length = 0) Then

                    ' Same dialog as the Password button, bound to the same ScheduleSettings.
                    Dim passwordDialog As SchedulePasswordDialog = _
                                        New SchedulePasswordDialog(InternalModel.ScheduleSettings)

                    ' On OK, the changed flag is reset, DoDataExchange(False) is called, and Save
                    ' runs with IsDirty set, so the whole page is written. Cancel saves nothing
                    ' and blocks Next.
                    If passwordDialog.ShowDialog(FindForm()) = System.Windows.Forms.DialogResult.OK Then
                        IsDirty = True
                        InternalModel.ScheduleSettings.HasPasswordChanged = False
                        passwordDialog.DoDataExchange(False)
                        passwordDialog = Nothing
                        Save()
                        Return True
                    End If
                    passwordDialog = Nothing
                    Return False
                End If
            End If

            ' Reached when no schedule is requested or every schedule check passed.
            Save()
        End If
        Return True
    End Function

    ''' <summary>
    ''' Refreshes the navigator's buttons on each text change, so the Next button follows the
    ''' empty-name test in DoNext.
    ''' </summary>
    Private Sub txtExportTaskName_TextChanged(ByVal sender As Object, _
                                                ByVal e As System.EventArgs) Handles txtExportTaskName.TextChanged
        IsDirty = True
        If Navigator IsNot Nothing Then
            Navigator.SetButtonVisibility(Me)
        End If
    End Sub

    ''' <summary>
    ''' Hides the old group and picks the new one by combo position. Start time and Advanced are
    ''' enabled only for positions 0 to 3, and only while a schedule is being created. Example:
    ''' position 4 leaves no group visible and disables the start time.
    ''' </summary>
    Private Sub cmbScheduledTask_SelectedIndexChanged(ByVal sender As Object, _
                                                    ByVal e As System.EventArgs) _
                                             Handles cmbScheduledTask.SelectedIndexChanged

        Dim controlStatus As Boolean = True
        IsDirty = True

        If currentGroup IsNot Nothing Then
            currentGroup.Visible = False
        End If
        Select Case cmbScheduledTask.SelectedIndex
            Case 0
                currentGroup = grpScheduleDaily     'daily
            Case 1
                currentGroup = grpScheduleWeekly    'weekly
            Case 2
                currentGroup = grpScheduleMonthly  'monthly
            Case 3
                currentGroup = grpScheduleOnce     'once
            Case 4, 5
                currentGroup = Nothing
            Case 6
                currentGroup = grpScheduleIdle
        End Select
        Select Case cmbScheduledTask.SelectedIndex
            Case 0, 1, 2, 3
                controlStatus = True
            Case 4, 5, 6
                controlStatus = False

        End Select
        lblStartTime.Enabled = (optCreateSchedule.Checked And controlStatus)
        dtpStartTime.Enabled = (optCreateSchedule.Checked And controlStatus)
        cmdAdvanced.Enabled = (optCreateSchedule.Checked And controlStatus)
        If Not currentGroup Is Nothing Then
            currentGroup.Visible = True
            currentGroup.BringToFront()
            currentGroup.Enabled = optCreateSchedule.Checked
        End If
        DisplayScheduleDescription()

    End Sub

    ''' <summary>
    ''' Shared by all three run options. Only optCreateSchedule decides the enabled state, so Run
    ''' Now and Run Later both disable every schedule control.
    ''' </summary>
    Private Sub RunOption_CheckedChanged(ByVal sender As Object, _
                                                ByVal e As System.EventArgs) _
                                                Handles optCreateSchedule.CheckedChanged, optRunNow.CheckedChanged, optRunLater.CheckedChanged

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
        ' currentGroup is Nothing after choosing an entry without a group. Falling back to the
        ' daily group avoids a null reference on the next line.
        If currentGroup Is Nothing Then
            currentGroup = grpScheduleDaily
        End If
        currentGroup.Enabled = scheduleEnabled
        lblScheduleDescription.Enabled = scheduleEnabled
    End Sub

    ''' <summary>
    ''' Sets HasPasswordChanged to True on OK, which by itself makes DoNext prompt again while the
    ''' stored password is still '.' or blank.
    ''' </summary>
    Private Sub cmdPassword_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) Handles cmdPassword.Click

        Dim passwordDialog As SchedulePasswordDialog = _
                            New SchedulePasswordDialog(InternalModel.ScheduleSettings)

        If passwordDialog.ShowDialog(FindForm()) = System.Windows.Forms.DialogResult.OK Then
            Me.Refresh()
            IsDirty = True
            InternalModel.ScheduleSettings.HasPasswordChanged = True
            passwordDialog.DoDataExchange(False)

        End If
        passwordDialog = Nothing

    End Sub

    ''' <summary>
    ''' Calls DoDataExchange(True) before showing the dialog and DoDataExchange(False) only after
    ''' OK. The description is rebuilt because its repetition text and start and end dates come from
    ''' ScheduleSettings.
    ''' </summary>
    Private Sub cmdAdvanced_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles cmdAdvanced.Click

        Dim scheduleAdvanceOptionsDialog As ScheduleAdvancedOptionsDialog = _
                New ScheduleAdvancedOptionsDialog(InternalModel.ScheduleSettings)

        scheduleAdvanceOptionsDialog.DoDataExchange(True)

        If scheduleAdvanceOptionsDialog.ShowDialog(FindForm()) = System.Windows.Forms.DialogResult.OK Then
            Me.Refresh()
            IsDirty = True
            scheduleAdvanceOptionsDialog.DoDataExchange(False)
            DisplayScheduleDescription()
        End If
        scheduleAdvanceOptionsDialog = Nothing

    End Sub

    ''' <summary>
    ''' Months chosen here feed both the month list in the description and ValidateMonthlySettings.
    ''' </summary>
    Private Sub cmdSelectMonths_Click(ByVal sender As System.Object, _
                                        ByVal e As System.EventArgs) Handles cmdSelectMonths.Click

        Dim monthOptionsDialog As ScheduleMonthOptionsDialog = _
                                    New ScheduleMonthOptionsDialog(InternalModel.ScheduleSettings)

        monthOptionsDialog.DoDataExchange(True)

        If monthOptionsDialog.ShowDialog(FindForm()) = System.Windows.Forms.DialogResult.OK Then
            IsDirty = True
            monthOptionsDialog.DoDataExchange(False)
            DisplayScheduleDescription()
        End If
        monthOptionsDialog = Nothing

    End Sub

    ''' <summary>
    ''' Recurrence controls only mark the page dirty and refresh the description. Nothing reaches
    ''' the model until Save.
    ''' </summary>
    Private Sub WeekDayCheckBox_CheckedChanged(ByVal sender As Object, _
                                                ByVal e As EventArgs) _
                                                Handles chkMon.CheckedChanged, _
                                                    chkTue.CheckedChanged, _
                                                chkWed.CheckedChanged, _
                                                chkThu.CheckedChanged, _
                                                chkFri.CheckedChanged, _
                                                chkSat.CheckedChanged, _
                                                chkSun.CheckedChanged

        IsDirty = True
        DisplayScheduleDescription()

    End Sub

    ''' <summary>
    ''' Same handling for the four numeric boxes.
    ''' </summary>
    Private Sub nudOptions_ValueChanged(ByVal sender As Object, _
                                                ByVal e As EventArgs) _
                                                Handles nudDay.ValueChanged, _
                                                nudWeek.ValueChanged, _
                                                nudMonthDay.ValueChanged, _
                                                nudIdle.ValueChanged
        IsDirty = True
        DisplayScheduleDescription()

    End Sub

    ''' <summary>
    ''' Text and Tag are late-bound. Once the text length equals the control's Tag, further digit
    ''' keys are swallowed, while non-digit keys always pass. Example: with Tag 2 and text "12", a
    ''' third digit is blocked.
    ''' </summary>
    Private Sub nudDay_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles nudIdle.KeyPress, nudWeek.KeyPress, nudMonthDay.KeyPress, nudDay.KeyPress
        IsDirty = True
        If sender.Text.length = sender.tag And System.Char.IsNumber(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub dtpStartTime_ValueChanged(ByVal sender As Object, _
                                                ByVal e As EventArgs) _
                                                Handles dtpStartTime.ValueChanged
        IsDirty = True
        DisplayScheduleDescription()

    End Sub

    ''' <summary>
    ''' KeyUp catches typed edits to the time in addition to ValueChanged.
    ''' </summary>
    Private Sub dtpStartTime_KeyUp(ByVal sender As Object, _
                                               ByVal e As System.Windows.Forms.KeyEventArgs) Handles dtpStartTime.KeyUp

        IsDirty = True
        DisplayScheduleDescription()

    End Sub

    Private Sub cmbWeekPartDay_SelectedIndexChanged(ByVal sender As Object, _
                                                ByVal e As EventArgs) _
                                                Handles cmbWeekPart.SelectedIndexChanged, _
                                                        cmbDayOfWeek.SelectedIndexChanged
        IsDirty = True
        DisplayScheduleDescription()
    End Sub

    ''' <summary>
    ''' Switching between the day-of-month and week-part forms changes which monthly controls can be
    ''' used.
    ''' </summary>
    Private Sub optWeekPartDay_CheckedChanged(ByVal sender As System.Object, _
                                                ByVal e As System.EventArgs) Handles optWeekPart.CheckedChanged, _
                                                                                    optDay.CheckedChanged
        IsDirty = True
        InvalidateScheduleTaskMonthly()
    End Sub


    Private Sub InitializeDefaultScheduleSettings()

        optCreateSchedule.Checked = False

        txtRunAs.Text = Environ("USERDOMAIN") + "\" + Environ("USERNAME")

        _userName = Environ("USERDOMAIN") + "\" + Environ("USERNAME")

        cmbScheduledTask.SelectedIndex = 0

        dtpStartTime.Value = DateAdd(DateInterval.Second, 5 * 60, System.DateTime.Now)
        nudDay.Value = 1

        nudWeek.Value = 1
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

    ''' <summary>
    ''' Builds the text in three parts: a time prefix for positions 0 to 3, a part chosen by the
    ''' combo's text, and a start and end date suffix for positions 0 to 2. Startup, logon and idle
    ''' replace the whole text. Example: daily every 2 days gives "At &lt;short time&gt; every 2
    ''' days".
    ''' </summary>
    Private Sub DisplayScheduleDescription()

        Dim result As String = ""
        Dim tmp As String
        Dim months() As String
        Dim monthText As String

        If cmbScheduledTask.SelectedIndex < 4 Then
            If InternalModel.ScheduleSettings.IsRepeated = True Then
                result = "Every "
                ' The repeat interval in minutes is shown in hours only when it divides by 60. For
                ' example, 120 gives "Every 2 hour(s)" and 90 gives "Every 90 minute(s)".
                If InternalModel.ScheduleSettings.RepeatedCount Mod 60 = 0 Then
                    result &= (InternalModel.ScheduleSettings.RepeatedCount / 60) & " hour(s)"
                Else
                    result &= InternalModel.ScheduleSettings.RepeatedCount & " minute(s)"
                End If
                result &= " from "
                result &= dtpStartTime.Value.ToShortTimeString & " for "
                If InternalModel.ScheduleSettings.RepeatedDuration Mod 60 = 0 Then
                    result &= (InternalModel.ScheduleSettings.RepeatedDuration / 60) & " hour(s)"
                Else
                    result &= InternalModel.ScheduleSettings.RepeatedDuration & " minute(s)"
                End If
            Else
                result = "At "
                result &= dtpStartTime.Value.ToShortTimeString
            End If
        End If
        Select Case cmbScheduledTask.Text
            Case "Daily"
                result &= " every "

                If Val(nudDay.Value) = 1 Then
                    result &= "day"
                Else
                    result &= Val(nudDay.Value) & " days"
                End If
            Case "Weekly"
                tmp = String.Empty
                ' Days are listed from Sunday to Saturday by checkbox caption, separated by
                ' commas. With none checked, the weekly part is left out entirely.
                tmp = IIf(chkSun.Checked, chkSun.Text, "")
                tmp &= IIf(chkMon.Checked, _
                          IIf(tmp <> String.Empty, ", ", "") & chkMon.Text, "")
                tmp &= IIf(chkTue.Checked, _
                          IIf(tmp <> String.Empty, ", ", "") & chkTue.Text, "")
                tmp &= IIf(chkWed.Checked, _
                         IIf(tmp <> String.Empty, ", ", "") & chkWed.Text, "")
                tmp &= IIf(chkThu.Checked, _
                          IIf(tmp <> String.Empty, ", ", "") & chkThu.Text, "")
                tmp &= IIf(chkFri.Checked, _
                          IIf(tmp <> String.Empty, ", ", "") & chkFri.Text, "")
                tmp &= IIf(chkSat.Checked, _
                          IIf(tmp <> String.Empty, ", ", "") & chkSat.Text, "")
                If tmp <> "" Then
                    result &= " every " & tmp & " of " & "every "
                    If Val(nudWeek.Value) = 1 Then
                        result &= "week"
                    Else
                        result &= Val(nudWeek.Value) & " weeks"
                    End If
                End If
            Case "Monthly"
                result &= " on "
                If optDay.Checked Then
                    result &= "day " & Val(nudMonthDay.Value)

                Else
                    ' Lowercased week part plus the first three letters of the day. For example,
                    ' "First" and "Monday" give "the first Mon".
                    If optWeekPart.Checked Then
                        result &= "the " & LCase(cmbWeekPart.Text) & " " & _
                            cmbDayOfWeek.Text.Substring(0, 3)
                    End If
                End If

                tmp = "every month"
                ' SelectedMonths is '|'-separated. Twelve or more entries read as "every month".
                ' Fewer are listed as trimmed three-letter proper-case names, so " MARCH " becomes
                ' "Mar".
                months = InternalModel.ScheduleSettings.SelectedMonths.Split(New Char() {"|"c})
                If months.Length < 12 Then
                    tmp = String.Empty
                    For Each monthText In months
                        tmp &= IIf(tmp <> String.Empty, ", ", "") & _
                            StrConv(monthText.Trim.Substring(0, 3), VbStrConv.ProperCase)
                    Next
                End If
                result &= " of " & tmp

            Case "Once"
                result &= " on " & dtpOnce.Value.ToShortDateString
            Case "At System startup"
                result = "Run at system startup"
            Case "At Logon"
                result = "Run at user logon"
            Case "When idle"
                result = "Run when idle"
        End Select

        ' Start and end dates apply only to daily, weekly and monthly (positions 0 to 2).
        If cmbScheduledTask.SelectedIndex < 3 Then
            If InternalModel.ScheduleSettings.StartDate <> "" Then
                result &= ", starting " & CDate(InternalModel.ScheduleSettings.StartDate).ToShortDateString
            End If

            ' The end date is shown only when it is enabled, not empty, not the "MM/dd/yyyy"
            ' placeholder text, and not earlier than the start date.
            If InternalModel.ScheduleSettings.HasEndDate And _
                Not InternalModel.ScheduleSettings.EndDate = "" And _
                Not InternalModel.ScheduleSettings.EndDate = "MM/dd/yyyy" Then
                If DateDiff(DateInterval.Day, CDate(InternalModel.ScheduleSettings.StartDate), CDate(InternalModel.ScheduleSettings.EndDate)) >= _
                        0 And InternalModel.ScheduleSettings.HasEndDate Then

                    result &= " and ending " & CDate(InternalModel.ScheduleSettings.EndDate).ToShortDateString
                End If

            End If

        End If
        lblScheduleDescription.Text = result
    End Sub

    ''' <summary>
    ''' Refreshes the description, then enables either the day-of-month box or the week-part combos,
    ''' as optDay selects. The disabled combos are greyed with the Control background color.
    ''' </summary>
    Private Sub InvalidateScheduleTaskMonthly()

        Dim isDayChecked As Boolean

        isDayChecked = optDay.Checked
        DisplayScheduleDescription()

        nudMonthDay.Enabled = isDayChecked

        cmbDayOfWeek.Enabled = Not isDayChecked
        cmbDayOfWeek.BackColor = IIf(isDayChecked = False, _
                                     Drawing.SystemColors.Window, System.Drawing.SystemColors.Control)
        cmbWeekPart.Enabled = Not isDayChecked
        cmbWeekPart.BackColor = IIf(isDayChecked = False, _
                                    Drawing.SystemColors.Window, System.Drawing.SystemColors.Control)

    End Sub



    ''' <summary>
    ''' Copies ScheduleSettings into the controls. Any write that changes a value fires its handler,
    ''' which sets IsDirty.
    ''' </summary>
    Private Sub InitializeScheduleSettings()

        Dim weekDays As String

        optCreateSchedule.Checked = InternalModel.ScheduleSettings.EnableSchedule
        ' A schedule that was not enabled counts as a changed password. Enabling one later then
        ' makes DoNext ask for the password if none is stored.
        InternalModel.ScheduleSettings.HasPasswordChanged = Not InternalModel.ScheduleSettings.EnableSchedule
        txtRunAs.Text = InternalModel.ScheduleSettings.UserName
        _userName = InternalModel.ScheduleSettings.UserName

        ' Monthly and MonthlyWeekDay share one combo entry, so run types above Monthly are placed
        ' one position lower. The code treats enum values as combo positions.
        If InternalModel.ScheduleSettings.ScheduleRunType > ScheduleTaskRunType.Monthly Then
            cmbScheduledTask.SelectedIndex = CType(InternalModel.ScheduleSettings.ScheduleRunType - 1, Integer)
        Else
            cmbScheduledTask.SelectedIndex = CType(InternalModel.ScheduleSettings.ScheduleRunType, Integer)
        End If

        ' StartTime is stored as "HH:mm" by SaveScheduleSettings. Mono parses a picker's text
        ' only in the picker's own custom format, so the time goes in as a value of today.
        dtpStartTime.Value = Today + CDate(InternalModel.ScheduleSettings.StartTime).TimeOfDay
        ' Only the fields of the stored run type are loaded. All others keep their defaults.
        Select Case InternalModel.ScheduleSettings.ScheduleRunType
            Case ScheduleTaskRunType.Daily
                nudDay.Value = InternalModel.ScheduleSettings.DaysInterval
            Case ScheduleTaskRunType.Weekly
                nudWeek.Value = InternalModel.ScheduleSettings.WeeksInterval
                weekDays = InternalModel.ScheduleSettings.SelectedWeekDays
                chkMon.Checked = weekDays.IndexOf(chkMon.Text.ToUpper) > -1
                chkTue.Checked = weekDays.IndexOf(chkTue.Text.ToUpper) > -1
                chkWed.Checked = weekDays.IndexOf(chkWed.Text.ToUpper) > -1
                chkThu.Checked = weekDays.IndexOf(chkThu.Text.ToUpper) > -1
                chkFri.Checked = weekDays.IndexOf(chkFri.Text.ToUpper) > -1
                chkSat.Checked = weekDays.IndexOf(chkSat.Text.ToUpper) > -1
                chkSun.Checked = weekDays.IndexOf(chkSun.Text.ToUpper) > -1

            Case ScheduleTaskRunType.Monthly
                ' Selecting the option and calling InvalidateScheduleTaskMonthly before setting
                ' the value enables the matching monthly controls.
                optDay.Checked = True
                InvalidateScheduleTaskMonthly()
                nudMonthDay.Value = InternalModel.ScheduleSettings.DayOfMonth
            Case ScheduleTaskRunType.MonthlyWeekDay
                optWeekPart.Checked = True
                InvalidateScheduleTaskMonthly()
                cmbWeekPart.SelectedIndex = InternalModel.ScheduleSettings.WeekPart
                cmbDayOfWeek.SelectedIndex = InternalModel.ScheduleSettings.WeekDays
            Case ScheduleTaskRunType.Once
                dtpOnce.Value = InternalModel.ScheduleSettings.StartDate
            Case ScheduleTaskRunType.Startup
                'Nothing
            Case ScheduleTaskRunType.Logon
                'Nothing
            Case ScheduleTaskRunType.Idle
                nudIdle.Value = InternalModel.ScheduleSettings.IdleInterval

        End Select

    End Sub

    ''' <summary>
    ''' The run type is chosen by the combo's text, not its index, so these strings must match the
    ''' list items. "Monthly" splits into two run types according to optDay. Fields of other run
    ''' types keep their previous values.
    ''' </summary>
    Private Sub SaveScheduleSettings()
        InternalModel.ScheduleSettings.ScheduleTaskName = InternalModel.ExportTaskName
        InternalModel.ScheduleSettings.EnableSchedule = optCreateSchedule.Checked
        If txtRunAs.Text <> "" Then
            InternalModel.ScheduleSettings.UserName = txtRunAs.Text
        End If

        Select Case cmbScheduledTask.Text
            Case "Daily"
                InternalModel.ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.Daily
                InternalModel.ScheduleSettings.DaysInterval = Val(nudDay.Value)
            Case "Weekly"
                InternalModel.ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.Weekly
                InternalModel.ScheduleSettings.WeeksInterval = nudWeek.Value
                Dim tmp As String
                tmp = String.Empty
                ' Weekdays are stored as WeekdayName results joined by " | " and uppercased.
                ' InitializeScheduleSettings finds each checkbox by searching this string for its
                ' uppercased caption, so each caption must occur within its day's name.
                tmp = IIf(chkSun.Checked, WeekdayName(1), "")
                tmp &= IIf(chkMon.Checked, _
                          IIf(tmp <> String.Empty, " | ", "") & WeekdayName(2), "")
                tmp &= IIf(chkTue.Checked, _
                          IIf(tmp <> String.Empty, " | ", "") & WeekdayName(3), "")
                tmp &= IIf(chkWed.Checked, _
                          IIf(tmp <> String.Empty, " | ", "") & WeekdayName(4), "")
                tmp &= IIf(chkThu.Checked, _
                          IIf(tmp <> String.Empty, " | ", "") & WeekdayName(5), "")
                tmp &= IIf(chkFri.Checked, _
                          IIf(tmp <> String.Empty, " | ", "") & WeekdayName(6), "")
                tmp &= IIf(chkSat.Checked, _
                          IIf(tmp <> String.Empty, " | ", "") & WeekdayName(7), "")

                InternalModel.ScheduleSettings.SelectedWeekDays = tmp.ToUpper
            Case "Monthly"
                If optDay.Checked Then
                    InternalModel.ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.Monthly
                    InternalModel.ScheduleSettings.DayOfMonth = Val(nudMonthDay.Value)
                Else
                    InternalModel.ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.MonthlyWeekDay
                    InternalModel.ScheduleSettings.WeekPart = cmbWeekPart.SelectedIndex
                    InternalModel.ScheduleSettings.WeekDays = cmbDayOfWeek.SelectedIndex
                End If

            Case "Once"
                InternalModel.ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.Once
                InternalModel.ScheduleSettings.StartDate = (dtpOnce.Value)

            Case "At System startup"
                InternalModel.ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.Startup

            Case "At Logon"
                InternalModel.ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.Logon

            Case "When idle"
                InternalModel.ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.Idle
                InternalModel.ScheduleSettings.IdleInterval = nudIdle.Value

        End Select

        ' Daily, weekly and monthly start from today. Once keeps the date from dtpOnce set above
        ' and only takes the time. Other positions change neither value.
        Select Case cmbScheduledTask.SelectedIndex
            Case 0, 1, 2
                InternalModel.ScheduleSettings.StartDate = Date.Today
                InternalModel.ScheduleSettings.StartTime = dtpStartTime.Value.ToString("HH:mm")
            Case 3 ' Once
                InternalModel.ScheduleSettings.StartTime = dtpStartTime.Value.ToString("HH:mm")
        End Select
    End Sub

    ''' <summary>
    ''' Returns 1 when at least one day is checked, 0 when none is, and -1 when the type is not
    ''' weekly, so the "= 0" test in DoNext passes for other types.
    ''' </summary>
    Private Function ValidateWeeklySettings() As Integer
        If cmbScheduledTask.Text = "Weekly" Then
            Dim ct As Boolean = True

            If Not chkMon.Checked AndAlso Not chkTue.Checked AndAlso Not chkWed.Checked _
                        AndAlso Not chkThu.Checked AndAlso Not chkFri.Checked _
                        AndAlso Not chkSat.Checked AndAlso Not chkSun.Checked Then
                ct = False
            End If

            Return IIf(ct = True, 1, 0)
        End If

        Return -1
    End Function

    ''' <summary>
    ''' For monthly-by-day, tries each selected month with the chosen day and the current year as
    ''' "day/month/year" text. It returns 1 as soon as IsDate accepts one, 0 if none does, and -1
    ''' for other types. Example: day 31 with only April and June selected builds no valid date,
    ''' giving 0.
    ''' </summary>
    Private Function ValidateMonthlySettings() As Integer
        If cmbScheduledTask.Text = "Monthly" And optDay.Checked = True Then
            Dim ct As Boolean = True

            Dim months() As String
            Dim thisDateString() As String
            Dim ci As Integer = 0

            months = InternalModel.ScheduleSettings.SelectedMonths.Split(New Char() {"|"c})

            For ci = 0 To months.Length - 1
                thisDateString = New String() {nudMonthDay.Text, "/", Trim(months(ci)), "/", Year(Now)}
                If IsDate(String.Concat(thisDateString)) Then
                    Exit For
                End If
            Next
            ' After a full loop the counter is one past the last index, so only an early Exit For
            ' leaves it in range.
            If ci > months.Length - 1 Then
                ct = False
            End If

            Return IIf(ct = True, 1, 0)
        End If

        Return -1
    End Function

End Class
