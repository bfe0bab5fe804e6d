#Region " Imports "

Imports Pelvera.XPlica
Imports Pelvera.XPlica.TaskManagerBase
Imports Pelvera.Application.Logging

#End Region

Partial Public Class ExportTaskCopier
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the copy dialog for the task named by sourceName, and keeps taskManager to run the
    ''' copy once the OK button's checks pass.
    ''' </summary>
    Public Sub New(ByVal sourceName As String, ByVal taskManager As ITaskManager)
        '
        ' Required for Windows Form Designer support
        '
        InitializeComponent()
        Me.SourceName = sourceName
        Me._taskManager = taskManager
        ' Must run after SourceName is set, because it reads SourceName to decide whether the
        ' run-as fields apply.
        InvalidateScheduleSettings()
    End Sub

    Private _sourceName As String
    ''' <summary>
    ''' Set only in cmdOK_Click, just before the copy, so it stays Nothing until the user confirms a
    ''' name that passes every check.
    ''' </summary>
    Private _destinationName As String
    Private _userName As String
    ''' <summary>
    ''' Like _destinationName, this is written only when the copy is attempted and is exposed
    ''' through a read-only property.
    ''' </summary>
    Private _password As String
    ''' <summary>
    ''' Does the actual copy in cmdOK_Click; this form only gathers and checks the values it passes
    ''' in.
    ''' </summary>
    Private _taskManager As ITaskManager

    Public Property SourceName() As String
        Get
            Return _sourceName
        End Get
        Set(ByVal Value As String)
            _sourceName = Value
            ' Mirrors the value into the read-only box, which the same-name check in cmdOK_Click
            ' reads.
            txtSourceName.Text = Value
        End Set
    End Property

    Public ReadOnly Property DestinationName() As String
        Get
            Return _destinationName
        End Get
    End Property

    Public Property UserName() As String
        Get
            Return _userName
        End Get
        Set(ByVal value As String)
            _userName = value
        End Set
    End Property

    Public ReadOnly Property Password() As String
        Get
            Return _password
        End Get
    End Property

    ''' <summary>
    ''' Runs the checks in order and stops at the first one that fails: it shows one warning, leaves
    ''' isValidTask False and keeps the dialog open so the user can correct the name.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        Dim isValidTask As Boolean = False
        ' The name is trimmed before every check, so a name of only spaces counts as empty and the
        ' 100-character limit applies to the trimmed text.
        Dim taskName As String = txtDestinationName.Text.Trim()

        'Validating Task Name
        If taskName.Length = 0 Then
            MessageBox.Show("Enter a valid task name.", "Copy Task", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf taskName.Length > 100 Then
            MessageBox.Show("Task name cannot exceed 100 characters.", "Copy Task", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf String.Compare(taskName, txtSourceName.Text, True) = 0 Then
            MessageBox.Show("The specified task name is same as task to be copied." & ControlChars.CrLf & ControlChars.CrLf & "Enter a different task name.", "Copy Task", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf (TaskManagerBase.IsTaskExists(taskName)) Then
            MessageBox.Show("A task with name '" & taskName & "' already exists." & ControlChars.CrLf & ControlChars.CrLf & "Enter a different task name.", "Copy Task", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf taskName = "." Or taskName = ".." Then
            MessageBox.Show("Task name cannot be '.' or '..'" & ControlChars.CrLf & ControlChars.CrLf & "Enter a valid task name", "Copy Task", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf taskName.StartsWith(".") Then
            MessageBox.Show("Task name should not start with '.'" & ControlChars.CrLf & ControlChars.CrLf & "Enter a valid task name", "Copy Task", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf Common.IsValidFileName(taskName) = False Then
            MessageBox.Show(Me, String.Format("The {0} cannot contain any of the following characters:" & ControlChars.CrLf & ControlChars.Tab & " \ / : * ? "" < > |", "task name"), "Copy Task", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf ScheduleTaskSettings.IsTaskExists(SourceName, True) Then
            ' The destination name must also be free among the scheduled tasks, not only among the
            ' tasks checked by TaskManagerBase.IsTaskExists.
            If (ScheduleTaskSettings.IsTaskExists(taskName, False)) Then
                MessageBox.Show("A scheduled task with name '" & taskName & "' already exists in Windows Scheduled Task." & ControlChars.CrLf & ControlChars.CrLf & "Enter a different task name.", "Copy Task", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ElseIf (txtRunAs.Text.Trim.Length = 0) Then
                MessageBox.Show("No Account Name specified. Specify an Account Name", "Copy Task", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ElseIf txtPassword.Text = "" Then
                MessageBox.Show("Password should not be empty.", "Copy Task", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                isValidTask = True
            End If
        Else
            isValidTask = True
        End If
        'end of validation

        If isValidTask Then
            Try
                _destinationName = txtDestinationName.Text.Trim()
                ' When the run-as box is disabled it still holds its designer text, because
                ' LoadScheduleRunAsAccountName only ran for an enabled schedule, and that text is
                ' what gets passed on.
                UserName = txtRunAs.Text.Trim()
                ' The password is stored untrimmed while the account name is trimmed, so leading
                ' or trailing spaces stay part of the password.
                _password = txtPassword.Text
                Cursor.Current = Cursors.WaitCursor
                OnProcessStatusUpdate("Coping task settings into " & Pelvera.Application.Text.Quotes(DestinationName) & "...")
                ' The values passed here are the ones just stored, read back through the
                ' properties so callers see what was used.
                Me._taskManager.CopyTask(SourceName, DestinationName, UserName, Password)
                ' Setting DialogResult closes a modal form and returns OK to the ShowDialog
                ' caller; the wait cursor is reset only in the failure path.
                Me.DialogResult = DialogResult.OK
            Catch ex As Exception
                ErrorLogger.ActiveErrorLogWriter.WriteToLog("ExportTaskCopier", "cmdOK_Click", SourceName, ex.Message)
                Cursor.Current = Cursors.Default
                MessageBox.Show(Me, "Unable to copy the task." & ControlChars.CrLf & ControlChars.CrLf & ex.Message, "Copy Task", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Enables or disables the run-as and password controls as one group, from the schedule's
    ''' enabled state.
    ''' </summary>
    Private Sub InvalidateScheduleSettings()
        ' Leaves the run-as and password fields disabled, as the designer set them, unless the
        ' source's schedule is enabled.
        Dim isEnabled As Boolean = ScheduleTaskSettings.IsTaskEnabled(SourceName)
        lblRunAs.Enabled = isEnabled
        txtRunAs.Enabled = isEnabled
        lblPassword.Enabled = isEnabled
        txtPassword.Enabled = isEnabled
        If isEnabled Then
            LoadScheduleRunAsAccountName()
        End If
    End Sub

    ''' <summary>
    ''' Fills the run-as box with the account the source's scheduled job runs under, falling back to
    ''' the current Windows user.
    ''' </summary>
    Private Sub LoadScheduleRunAsAccountName()
        Dim scheduler As Object
        Dim scheduleJob As Object

        Dim accountName As String = Environ("USERDOMAIN") & "\" & Environ("USERNAME")
        Try
            ' Late-bound COM object; its members are resolved only at run time, so a misspelled
            ' member fails here rather than at compile time and lands in the outer Catch.
            scheduler = CreateObject("VSSSCHEDULEMGR.JobScheduler")
            scheduler.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"
            If (ScheduleTaskSettings.IsTaskExists(SourceName, True)) Then
                ' The job is looked up only when the source exists as a scheduled task; otherwise
                ' accountName keeps the current-user default.
                scheduleJob = scheduler.Job(SourceName)
                Try
                    accountName = scheduleJob.account
                Catch ex As Exception
                    ' Resets to the current user in case the job's account cannot be read.
                    accountName = Environ("USERDOMAIN") & "\" & Environ("USERNAME")
                Finally
                    scheduleJob = Nothing
                End Try
            End If
        Catch ex As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("ExportTaskCopier", "LoadScheduleRunAsAccountName", SourceName, ex.Message)
        Finally
            scheduler = Nothing
            ' Runs in Finally so the run-as box always gets a value, even when the scheduler
            ' object cannot be created.
            txtRunAs.Text = accountName
        End Try
    End Sub

End Class
