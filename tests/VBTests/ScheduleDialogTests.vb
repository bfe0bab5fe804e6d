Imports System.Windows.Forms
Imports Pelvera.XPlica
Imports Xunit

' The three schedule dialogs of the export wizards: each test loads settings into a dialog,
' changes its controls as a user would, writes them back, and checks the one mistake the
' dialog refuses on OK. Warnings are recorded instead of shown.
Public Class ScheduleDialogTests

#Region " Dialogs that record their warnings "

    ''' <summary>
    ''' Subclass that overrides ShowWarning so that a refused OK adds its message to Warnings
    ''' instead of opening a message box. The test never blocks on a modal box and can count the
    ''' refusals.
    ''' </summary>
    Private Class PasswordDialog
        Inherits SchedulePasswordDialog
        ''' <summary>
        ''' Messages in the order ShowWarning got them. Tests read the count after each click: a
        ''' count that stays the same after a later click shows that the click raised no new
        ''' warning.
        ''' </summary>
        Public ReadOnly Warnings As New List(Of String)
        Public Sub New(ByVal settings As ScheduleTaskSettings)
            MyBase.New(settings)
        End Sub
        Protected Overrides Sub ShowWarning(ByVal message As String)
            Warnings.Add(message)
        End Sub
    End Class

    ''' <summary>
    ''' Same recording override for the advanced options dialog, whose refusals come from its date
    ''' and duration checks.
    ''' </summary>
    Private Class AdvancedOptionsDialog
        Inherits ScheduleAdvancedOptionsDialog
        Public ReadOnly Warnings As New List(Of String)
        Public Sub New(ByVal settings As ScheduleTaskSettings)
            MyBase.New(settings)
        End Sub
        Protected Overrides Sub ShowWarning(ByVal message As String)
            Warnings.Add(message)
        End Sub
    End Class

    ''' <summary>
    ''' Same recording override for the month dialog, whose one refusal is an empty month selection.
    ''' </summary>
    Private Class MonthOptionsDialog
        Inherits ScheduleMonthOptionsDialog
        Public ReadOnly Warnings As New List(Of String)
        Public Sub New(ByVal settings As ScheduleTaskSettings)
            MyBase.New(settings)
        End Sub
        Protected Overrides Sub ShowWarning(ByVal message As String)
            Warnings.Add(message)
        End Sub
    End Class

#End Region

    ''' <summary>
    ''' Controls.Find with True searches nested containers as well. Assert.Single fails when the
    ''' name is absent or occurs twice, so a renamed control fails here rather than at the cast, and
    ''' DirectCast throws if the control is not a T.
    ''' </summary>
    Private Shared Function FindControl(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        Dim found() As Control = form.Controls.Find(name, True)
        Assert.Single(found)
        Return DirectCast(found(0), T)
    End Function

    ''' <summary>Shows the dialog without a modal loop, clicks OK and returns its result.</summary>
    Private Shared Function ClickOK(ByVal form As Form) As DialogResult
        ' Reset first, so the value returned describes only this click: a refused OK leaves None,
        ' while a result left over from an earlier click would otherwise be read back.
        form.DialogResult = DialogResult.None
        ' Show instead of ShowDialog keeps the test on its own thread with no modal loop. A dialog
        ' already shown by an earlier ClickOK stays open and is reused.
        If Not form.Visible Then form.Show()
        ' Pumps the messages from showing the form before the button is pressed.
        Application.DoEvents()
        FindControl(Of Button)(form, "cmdOK").PerformClick()
        ' Pumps again so that anything the OK handler posted has run before the result is read.
        Application.DoEvents()
        ' OK when the handler accepted the input; None when it warned and kept the dialog open.
        Return form.DialogResult
    End Function

    ''' <summary>
    ''' Each test builds fresh settings, and the month tests rely on their defaults, such as every
    ''' month selected.
    ''' </summary>
    Private Shared Function NewSettings() As ScheduleTaskSettings
        Return New ScheduleTaskSettings("Nightly export", TaskType.FileSystem)
    End Function

    ''' <summary>
    ''' Loads a password, replaces it through both boxes, and checks that OK accepts matching text
    ''' and that the exchange back writes it.
    ''' </summary>
    <Fact>
    Public Sub PasswordDialogShowsAndWritesThePassword()
        Dim settings As ScheduleTaskSettings = NewSettings()
        settings.Password = "old secret"
        settings.HasPasswordChanged = True

        Using dialog As New PasswordDialog(settings)
            ' The callers show it without DoDataExchange(True): the constructor loads it.
            Assert.Equal("old secret", FindControl(Of TextBox)(dialog, "txtPassword").Text)
            Assert.Equal("old secret", FindControl(Of TextBox)(dialog, "txtConfirmPassword").Text)

            ' Both boxes get the same text, so the mismatch check has nothing to refuse.
            FindControl(Of TextBox)(dialog, "txtPassword").Text = "new secret"
            FindControl(Of TextBox)(dialog, "txtConfirmPassword").Text = "new secret"
            Assert.Equal(DialogResult.OK, ClickOK(dialog))
            Assert.Empty(dialog.Warnings)
            ' Copies the controls back into the settings; without this call the password would
            ' stay unchanged, as the refusal test checks at its end.
            dialog.DoDataExchange(False)
        End Using

        Assert.Equal("new secret", settings.Password)
        ' The flag is the caller's to keep.
        Assert.True(settings.HasPasswordChanged)
    End Sub

    ''' <summary>
    ''' For a stored password of ".", the boxes open empty instead of showing the value, and opening
    ''' the dialog leaves the settings as they were.
    ''' </summary>
    <Fact>
    Public Sub PasswordDialogOpensEmptyForAStoredPassword()
        Dim settings As ScheduleTaskSettings = NewSettings()
        settings.Password = "."

        Using dialog As New PasswordDialog(settings)
            Assert.Equal("", FindControl(Of TextBox)(dialog, "txtPassword").Text)
            Assert.Equal("", FindControl(Of TextBox)(dialog, "txtConfirmPassword").Text)
        End Using
        Assert.Equal(".", settings.Password)
    End Sub

    ''' <summary>
    ''' Two different entries are refused once. After the confirmation is retyped, the second click
    ''' is accepted with no further warning.
    ''' </summary>
    <Fact>
    Public Sub PasswordDialogRefusesPasswordsThatDiffer()
        Dim settings As ScheduleTaskSettings = NewSettings()
        settings.Password = "."

        Using dialog As New PasswordDialog(settings)
            FindControl(Of TextBox)(dialog, "txtPassword").Text = "secret"
            ' The two texts differ only by two swapped letters, so the check compares the whole
            ' text.
            FindControl(Of TextBox)(dialog, "txtConfirmPassword").Text = "secert"

            ' None means the OK handler refused; the next asserts show that it warned once and
            ' left the dialog open.
            Assert.Equal(DialogResult.None, ClickOK(dialog))
            Assert.Single(dialog.Warnings)
            Assert.Contains("do not match", dialog.Warnings(0))
            Assert.True(dialog.Visible)
            ' The confirmation is cleared for typing again.
            Assert.Equal("", FindControl(Of TextBox)(dialog, "txtConfirmPassword").Text)

            ' Only the cleared confirmation needs retyping. Warnings stays at one, so the second
            ' click passed the check.
            FindControl(Of TextBox)(dialog, "txtConfirmPassword").Text = "secret"
            Assert.Equal(DialogResult.OK, ClickOK(dialog))
            Assert.Single(dialog.Warnings)
        End Using
        ' Nothing is written without DoDataExchange(False).
        Assert.Equal(".", settings.Password)
    End Sub

    ''' <summary>
    ''' Loads dates and a repetition, checks how the controls show them, writes them back unchanged,
    ''' then changes them as a user would and checks the settings.
    ''' </summary>
    <Fact>
    Public Sub AdvancedOptionsDialogRoundTrip()
        Dim settings As ScheduleTaskSettings = NewSettings()
        ' The settings keep dates as text, so each comparison goes through ToShortDateString in
        ' the current culture.
        Dim startDate As New Date(2026, 3, 1)
        Dim endDate As New Date(2026, 9, 30)
        settings.StartDate = startDate.ToShortDateString()
        settings.HasEndDate = True
        settings.EndDate = endDate.ToShortDateString()
        settings.IsRepeated = True
        ' Both repetition values are in minutes, and the dialog splits them across its number
        ' boxes and unit list on load.
        settings.RepeatedCount = 120
        settings.RepeatedDuration = 390

        Using dialog As New AdvancedOptionsDialog(settings)
            ' Unlike the password dialog, this dialog is loaded by an explicit
            ' DoDataExchange(True).
            dialog.DoDataExchange(True)
            Assert.Equal(startDate, FindControl(Of DateTimePicker)(dialog, "dtpStartDate").Value.Date)
            Assert.True(FindControl(Of CheckBox)(dialog, "chkEndDate").Checked)
            Assert.Equal(endDate, FindControl(Of DateTimePicker)(dialog, "dtpEndDate").Value.Date)
            Assert.True(FindControl(Of CheckBox)(dialog, "chkRepeatTask").Checked)
            ' 120 minutes show as 2 hours; 390 minutes as 6 hours 30 minutes.
            Assert.Equal(2D, FindControl(Of NumericUpDown)(dialog, "nudRepeatEvery").Value)
            Assert.Equal("hours", FindControl(Of ComboBox)(dialog, "cmbRepeatUnit").Text)
            Assert.Equal(6D, FindControl(Of NumericUpDown)(dialog, "nudDurationHours").Value)
            Assert.Equal(30D, FindControl(Of NumericUpDown)(dialog, "nudDurationMinutes").Value)

            ' Unchanged, the exchange back gives the same settings.
            dialog.DoDataExchange(False)
            ' A round trip with no edits must return the same text and numbers.
            Assert.Equal(startDate.ToShortDateString(), settings.StartDate)
            Assert.True(settings.HasEndDate)
            Assert.Equal(endDate.ToShortDateString(), settings.EndDate)
            Assert.True(settings.IsRepeated)
            Assert.Equal(120, settings.RepeatedCount)
            Assert.Equal(390, settings.RepeatedDuration)

            ' A user moves the start, drops the end date and repeats every 15 minutes for 2 hours.
            FindControl(Of DateTimePicker)(dialog, "dtpStartDate").Value = New Date(2026, 4, 2)
            ' Clearing the end-date box disables its picker. The exchange back then writes an
            ' empty EndDate, as the final asserts expect.
            FindControl(Of CheckBox)(dialog, "chkEndDate").Checked = False
            Assert.False(FindControl(Of DateTimePicker)(dialog, "dtpEndDate").Enabled)
            ' Index 0 of the unit list gives minutes: with it, the 15 set next is stored as
            ' RepeatedCount 15.
            FindControl(Of ComboBox)(dialog, "cmbRepeatUnit").SelectedIndex = 0
            FindControl(Of NumericUpDown)(dialog, "nudRepeatEvery").Value = 15
            ' 2 hours and 0 minutes make 2 × 60 + 0 = 120 minutes of RepeatedDuration.
            FindControl(Of NumericUpDown)(dialog, "nudDurationHours").Value = 2
            FindControl(Of NumericUpDown)(dialog, "nudDurationMinutes").Value = 0
            Assert.Equal(DialogResult.OK, ClickOK(dialog))
            Assert.Empty(dialog.Warnings)
            dialog.DoDataExchange(False)
        End Using

        Assert.Equal(New Date(2026, 4, 2).ToShortDateString(), settings.StartDate)
        Assert.False(settings.HasEndDate)
        Assert.Equal("", settings.EndDate)
        Assert.True(settings.IsRepeated)
        Assert.Equal(15, settings.RepeatedCount)
        Assert.Equal(120, settings.RepeatedDuration)
    End Sub

    ''' <summary>
    ''' Two refusals in turn: an end date one day before the start, then a duration no longer than
    ''' the interval. A longer duration is then accepted.
    ''' </summary>
    <Fact>
    Public Sub AdvancedOptionsDialogRefusesAnEndBeforeTheStartAndAShortDuration()
        Dim settings As ScheduleTaskSettings = NewSettings()
        ' The end date is one day before the start date.
        settings.StartDate = New Date(2026, 5, 10).ToShortDateString()
        settings.HasEndDate = True
        settings.EndDate = New Date(2026, 5, 9).ToShortDateString()
        settings.IsRepeated = False

        Using dialog As New AdvancedOptionsDialog(settings)
            dialog.DoDataExchange(True)
            ' With IsRepeated False, loading disables the whole repeat group.
            Assert.False(FindControl(Of GroupBox)(dialog, "grpRepeat").Enabled)

            ' The first OK is refused by the date check alone, since repetition is off.
            Assert.Equal(DialogResult.None, ClickOK(dialog))
            Assert.Single(dialog.Warnings)
            Assert.Contains("end date", dialog.Warnings(0))

            ' The end date moved to the start date is accepted by the date check; a repetition
            ' of 30 minutes for 30 minutes is not.
            FindControl(Of DateTimePicker)(dialog, "dtpEndDate").Value = New Date(2026, 5, 10)
            ' With an interval of 30 minutes, a duration of 0 h 30 min is refused and 45 minutes
            ' is accepted, so the duration must exceed the interval.
            FindControl(Of CheckBox)(dialog, "chkRepeatTask").Checked = True
            FindControl(Of ComboBox)(dialog, "cmbRepeatUnit").SelectedIndex = 0
            FindControl(Of NumericUpDown)(dialog, "nudRepeatEvery").Value = 30
            FindControl(Of NumericUpDown)(dialog, "nudDurationHours").Value = 0
            FindControl(Of NumericUpDown)(dialog, "nudDurationMinutes").Value = 30
            Assert.Equal(DialogResult.None, ClickOK(dialog))
            ' One warning per refused click, so the second message is at index 1.
            Assert.Equal(2, dialog.Warnings.Count)
            Assert.Contains("duration", dialog.Warnings(1))

            FindControl(Of NumericUpDown)(dialog, "nudDurationMinutes").Value = 45
            Assert.Equal(DialogResult.OK, ClickOK(dialog))
            Assert.Equal(2, dialog.Warnings.Count)
        End Using
        ' Nothing is written without DoDataExchange(False).
        Assert.False(settings.IsRepeated)
        ' The refused and accepted clicks changed only the controls, so the old end date is still
        ' in the settings.
        Assert.Equal(New Date(2026, 5, 9).ToShortDateString(), settings.EndDate)
    End Sub

    ''' <summary>
    ''' Loads a month list, checks the boxes, writes it back unchanged, then edits it and checks the
    ''' order of the text written.
    ''' </summary>
    <Fact>
    Public Sub MonthOptionsDialogRoundTrip()
        Dim settings As ScheduleTaskSettings = NewSettings()
        ' A new task runs in every month.
        Assert.Equal(12, settings.SelectedMonths.Split("|"c).Length)
        ' Upper-case names with " | " between them are the form the dialog reads and writes back.
        settings.SelectedMonths = "JANUARY | MARCH | DECEMBER"

        Using dialog As New MonthOptionsDialog(settings)
            dialog.DoDataExchange(True)
            Assert.True(FindControl(Of CheckBox)(dialog, "chkJanuary").Checked)
            Assert.False(FindControl(Of CheckBox)(dialog, "chkFebruary").Checked)
            Assert.True(FindControl(Of CheckBox)(dialog, "chkMarch").Checked)
            Assert.True(FindControl(Of CheckBox)(dialog, "chkDecember").Checked)

            dialog.DoDataExchange(False)
            Assert.Equal("JANUARY | MARCH | DECEMBER", settings.SelectedMonths)

            ' Turning January off and July on should give MARCH, JULY, DECEMBER in calendar order.
            FindControl(Of CheckBox)(dialog, "chkJanuary").Checked = False
            FindControl(Of CheckBox)(dialog, "chkJuly").Checked = True
            Assert.Equal(DialogResult.OK, ClickOK(dialog))
            Assert.Empty(dialog.Warnings)
            dialog.DoDataExchange(False)
        End Using

        ' Calendar order, the form the wizards' descriptions and checks read.
        Assert.Equal("MARCH | JULY | DECEMBER", settings.SelectedMonths)
    End Sub

    ''' <summary>
    ''' Clearing the only checked month is refused once, and nothing is written back.
    ''' </summary>
    <Fact>
    Public Sub MonthOptionsDialogRefusesNoMonth()
        Dim settings As ScheduleTaskSettings = NewSettings()
        ' A single lower-case name still checks chkJune, so the load does not depend on case.
        settings.SelectedMonths = "june"

        Using dialog As New MonthOptionsDialog(settings)
            dialog.DoDataExchange(True)
            Assert.True(FindControl(Of CheckBox)(dialog, "chkJune").Checked)
            FindControl(Of CheckBox)(dialog, "chkJune").Checked = False

            Assert.Equal(DialogResult.None, ClickOK(dialog))
            Assert.Single(dialog.Warnings)
            Assert.Contains("at least one month", dialog.Warnings(0))
        End Using
        ' The refusal happened before any DoDataExchange(False), so the text is unchanged.
        Assert.Equal("june", settings.SelectedMonths)
    End Sub

End Class
