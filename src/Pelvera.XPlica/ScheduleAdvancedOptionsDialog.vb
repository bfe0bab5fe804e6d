''' <summary>
''' The advanced options of a schedule: the date it starts, an optional end date, and whether a
''' run day repeats the task every so many minutes or hours for a while. DoDataExchange(True)
''' loads the settings into the dialog; DoDataExchange(False) writes StartDate, HasEndDate,
''' EndDate, IsRepeated, RepeatedCount and RepeatedDuration (both in minutes) back.
''' </summary>
Public Class ScheduleAdvancedOptionsDialog
    Inherits System.Windows.Forms.Form

    Private Const UnitMinutes As Integer = 0
    Private Const UnitHours As Integer = 1

    Private _settings As ScheduleTaskSettings

    Public Sub New(ByVal settings As ScheduleTaskSettings)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        If settings Is Nothing Then
            Throw New ArgumentNullException("settings")
        End If
        _settings = settings
        ' The callers drop the dialog without Dispose. Under Mono a form's finalizer detaches
        ' it from its owner and lays the owner out on the finalizer thread, where fonts may
        ' already be gone; ShowDialog has destroyed the window, so nothing is left to finalize.
        GC.SuppressFinalize(Me)
        cmbRepeatUnit.SelectedIndex = UnitMinutes
        InvalidateControls()
    End Sub

    ''' <summary>
    ''' True loads the settings into the controls; False writes the controls into the settings.
    ''' </summary>
    Public Sub DoDataExchange(ByVal toDialog As Boolean)
        If toDialog Then
            Dim startDate As Date = Today
            If IsDate(_settings.StartDate) Then
                startDate = CDate(_settings.StartDate).Date
            End If
            dtpStartDate.Value = startDate
            ' Without a stored end date the picker offers the start date.
            If IsDate(_settings.EndDate) Then
                dtpEndDate.Value = CDate(_settings.EndDate).Date
            Else
                dtpEndDate.Value = startDate
            End If
            chkEndDate.Checked = _settings.HasEndDate

            chkRepeatTask.Checked = _settings.IsRepeated
            ' An interval of whole hours shows in hours, any other in minutes.
            If _settings.RepeatedCount >= 60 AndAlso _settings.RepeatedCount Mod 60 = 0 Then
                cmbRepeatUnit.SelectedIndex = UnitHours
                nudRepeatEvery.Value = Clamp(_settings.RepeatedCount \ 60, nudRepeatEvery)
            Else
                cmbRepeatUnit.SelectedIndex = UnitMinutes
                nudRepeatEvery.Value = Clamp(_settings.RepeatedCount, nudRepeatEvery)
            End If
            nudDurationHours.Value = Clamp(Math.Max(0, _settings.RepeatedDuration) \ 60, nudDurationHours)
            nudDurationMinutes.Value = Clamp(Math.Max(0, _settings.RepeatedDuration) Mod 60, nudDurationMinutes)
            InvalidateControls()
        Else
            _settings.StartDate = dtpStartDate.Value.Date.ToShortDateString()
            _settings.HasEndDate = chkEndDate.Checked
            If chkEndDate.Checked Then
                _settings.EndDate = dtpEndDate.Value.Date.ToShortDateString()
            Else
                _settings.EndDate = String.Empty
            End If
            _settings.IsRepeated = chkRepeatTask.Checked
            _settings.RepeatedCount = RepeatInterval()
            _settings.RepeatedDuration = RepeatDuration()
        End If
    End Sub

    ''' <summary>
    ''' Shows a warning over the dialog; the tests replace it.
    ''' </summary>
    Protected Overridable Sub ShowWarning(ByVal message As String)
        MessageBox.Show(Me, message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ' Mono leaves the closed message box owned by the dialog; detached here, its finalizer
        ' does not lay the dialog out on the finalizer thread.
        For Each ownedForm As Form In Me.OwnedForms
            ownedForm.Owner = Nothing
        Next
    End Sub

    ''' <summary>The repeat interval in minutes.</summary>
    Private Function RepeatInterval() As Integer
        If cmbRepeatUnit.SelectedIndex = UnitHours Then
            Return CInt(nudRepeatEvery.Value) * 60
        End If
        Return CInt(nudRepeatEvery.Value)
    End Function

    ''' <summary>How long a run day repeats the task, in minutes.</summary>
    Private Function RepeatDuration() As Integer
        Return CInt(nudDurationHours.Value) * 60 + CInt(nudDurationMinutes.Value)
    End Function

    Private Shared Function Clamp(ByVal value As Integer, ByVal box As NumericUpDown) As Decimal
        Return Math.Min(box.Maximum, Math.Max(box.Minimum, CDec(value)))
    End Function

    ''' <summary>
    ''' The end date is edited only when the schedule has one, and the repetition only when the
    ''' task repeats.
    ''' </summary>
    Private Sub InvalidateControls()
        dtpEndDate.Enabled = chkEndDate.Checked
        grpRepeat.Enabled = chkRepeatTask.Checked
    End Sub

    Private Sub Options_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles chkEndDate.CheckedChanged, chkRepeatTask.CheckedChanged
        InvalidateControls()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' The dialog closes with OK only when the end date does not come before the start date
        ' and a repeating task repeats for longer than its interval.
        If chkEndDate.Checked AndAlso dtpEndDate.Value.Date < dtpStartDate.Value.Date Then
            ShowWarning("The end date must not be earlier than the start date.")
            dtpEndDate.Select()
            Return
        End If
        If chkRepeatTask.Checked AndAlso RepeatDuration() <= RepeatInterval() Then
            ShowWarning("The duration must be longer than the time between repeats.")
            nudDurationHours.Select()
            Return
        End If
        ' Setting the result closes the modal dialog; the caller reads the controls after it.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

End Class
