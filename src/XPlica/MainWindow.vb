Imports System.IO
Imports System.Threading
Imports Pelvera.XPlica
Imports Pelvera.Application.Data
Imports Pelvera.Application.Logging
Imports Pelvera.SharePoint.Browsing

''' <summary>
''' The main window: the tasks of the settings database and the commands that create, edit,
''' delete, copy, run and view them.
''' </summary>
Public Class MainWindow

    ''' <summary>
    ''' The runner of the run in progress, set by StartRun only for non-SharePoint tasks and cleared
    ''' by EndRun; while it is Nothing, Cancel does nothing.
    ''' </summary>
    Private _runner As ITaskRunner
    ''' <summary>
    ''' Because the field is WithEvents, assigning a runner's event source hooks the two Handles
    ''' methods in the run region, and setting it back to Nothing in EndRun unhooks them.
    ''' </summary>
    Private WithEvents _runnerEvents As TaskRunnerStatusUpdateEventSource

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Text = Common.Product.FullName
        ' The handler is added before LoadTasks, so status messages raised while the list loads
        ' already reach the status bar.
        AddHandler TaskManagerBase.ProcessStatusUpdate, AddressOf OnProcessStatusUpdate
        LoadTasks()
    End Sub

#Region " Task types "

    ''' <summary>The task manager of the part that keeps tasks of the type.</summary>
    Friend Shared Function GetTaskManager(ByVal type As TaskType) As ITaskManager
        ' Each call builds a new manager, so the managers keep no state between commands. Any
        ' other type, such as TreeViewPopulateTask, gives Nothing, and IsTypeAvailable turns that
        ' into a message.
        Select Case type
            Case TaskType.SharePoint
                Return New Pelvera.XPlica.SharePoint.LibraryExportWizard.TaskManager
            Case TaskType.FileSystem
                Return New Pelvera.XPlica.FileSystem.LibraryExportWizard.TaskManager
        End Select
        Return Nothing
    End Function

    ''' <summary>The task runner of the part that keeps tasks of the type.</summary>
    Friend Shared Function GetTaskRunner(ByVal type As TaskType) As ITaskRunner
        Select Case type
            Case TaskType.SharePoint
                Return New Pelvera.XPlica.SharePoint.LibraryExportWizard.TaskRunner
            Case TaskType.FileSystem
                ' Only the file-system runner is handed the active error log writer; the
                ' SharePoint runner gets no argument.
                Return New Pelvera.XPlica.FileSystem.LibraryExportWizard.TaskRunner(ErrorLogger.ActiveErrorLogWriter)
        End Select
        Return Nothing
    End Function

    ''' <summary>The type of the task as Tasks keeps it; TreeViewPopulateTask when there is no such task.</summary>
    Friend Shared Function GetTaskType(ByVal taskName As String) As TaskType
        ' TreeViewPopulateTask stands for "no such task": it is returned when the database file is
        ' missing, cannot be opened or has no row of this name. GetTaskRunner has no runner for
        ' it, so the unattended start logs the name and runs nothing.
        Dim connection As New AdoConnection(modStartup.GlobalSettingsFile)
        Dim type As TaskType = TaskType.TreeViewPopulateTask

        If Not File.Exists(modStartup.GlobalSettingsFile) OrElse Not connection.Open() Then Return type
        Try
            Dim tasks As New AdoRecordset(connection)
            tasks.Open("SELECT * FROM Tasks")
            ' The whole table is opened and then filtered in memory; the name is put in quotes, so
            ' "Nightly" gives [Task Name] = "Nightly", and the first matching row decides the
            ' type.
            tasks.Filter = "[Task Name] = " & Pelvera.Application.Text.Quotes(taskName)
            If Not tasks.EOF Then type = CType(tasks.Fields("Task Type"), TaskType)
            tasks.Close()
        Finally
            connection.Close()
        End Try
        Return type
    End Function

    ''' <summary>The viewers of the part that keeps tasks of the type: details, properties and summary.</summary>
    Friend Shared Function GetTaskDetailsViewer(ByVal type As TaskType) As ITaskDetailsViewer
        Select Case type
            Case TaskType.SharePoint
                Return New Pelvera.XPlica.SharePoint.LibraryExportWizard.TaskDetailsViewer(Nothing)
            Case TaskType.FileSystem
                Return New Pelvera.XPlica.FileSystem.LibraryExportWizard.TaskDetailsViewer(Nothing)
        End Select
        Return Nothing
    End Function

    Friend Shared Function GetTaskProperties(ByVal type As TaskType) As ITaskProperties
        Select Case type
            Case TaskType.SharePoint
                Return New Pelvera.XPlica.SharePoint.LibraryExportWizard.TaskPropertiesViewer
            Case TaskType.FileSystem
                Return New Pelvera.XPlica.FileSystem.LibraryExportWizard.TaskPropertiesViewer
        End Select
        Return Nothing
    End Function

    Friend Shared Function GetTaskSummaryViewer(ByVal type As TaskType) As ITaskSummaryViewer
        Select Case type
            Case TaskType.SharePoint
                ' Both summary viewers, the file-system one included, get a new
                ' SPProcessStatusUpdater of their own on each call.
                Return New Pelvera.XPlica.SharePoint.LibraryExportWizard.TaskSummaryViewer(New SPProcessStatusUpdater)
            Case TaskType.FileSystem
                Return New Pelvera.XPlica.FileSystem.LibraryExportWizard.TaskSummaryViewer(New SPProcessStatusUpdater)
        End Select
        Return Nothing
    End Function

    Private Shared Function GetTaskTypeName(ByVal type As TaskType) As String
        Select Case type
            Case TaskType.SharePoint
                Return "Export to a SharePoint Library"
            Case TaskType.FileSystem
                Return "Export to File System"
        End Select
        ' Types without a label show their enum name, so TreeViewPopulateTask appears as
        ' "TreeViewPopulateTask".
        Return type.ToString()
    End Function

    Private Function IsTypeAvailable(ByVal type As TaskType) As Boolean
        ' A type counts as available exactly when GetTaskManager can build a manager for it, so
        ' only SharePoint and FileSystem tasks pass; for all others the user gets a message and
        ' the command stops.
        If GetTaskManager(type) Is Nothing Then
            MessageBox.Show(Me, "Tasks of the type '" & GetTaskTypeName(type) & "' are not available yet.", _
                            Common.Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If
        Return True
    End Function

#End Region

#Region " Task list "

    ''' <summary>Fills the list from the Tasks table of the settings database.</summary>
    Public Sub LoadTasks()
        Dim connection As New AdoConnection(modStartup.GlobalSettingsFile)

        ' The list is emptied before the file check, so a missing or unreadable database leaves an
        ' empty list rather than stale rows.
        lvwTasks.Items.Clear()
        If Not File.Exists(modStartup.GlobalSettingsFile) OrElse Not connection.Open() Then Return
        Try
            ' A new database may not have the Tasks table yet; then the list simply stays empty.
            If connection.IsTableExists("Tasks") Then
                Dim tasks As New AdoRecordset(connection)
                tasks.Open("SELECT * FROM Tasks ORDER BY [Task Name]")
                Do Until tasks.EOF
                    Dim item As ListViewItem = lvwTasks.Items.Add(CStr(tasks.Fields("Task Name")))
                    ' The Tag keeps the TaskType of the row; every command reads the type back
                    ' from it with CType, so it must always hold a TaskType.
                    item.Tag = CType(tasks.Fields("Task Type"), TaskType)
                    item.SubItems.Add(GetTaskTypeName(CType(item.Tag, TaskType)))
                    item.SubItems.Add(CStr(tasks.Fields("Created On")))
                    item.SubItems.Add(CStr(tasks.Fields("Last Modified")))
                    tasks.MoveNext()
                Loop
                tasks.Close()
            End If
        Finally
            connection.Close()
        End Try
    End Sub

    ''' <summary>Shows the details and properties of the selected task below the list.</summary>
    Private Sub lvwTasks_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lvwTasks.SelectedIndexChanged
        ' Both panes are cleared first, so deselecting a task leaves them empty rather than
        ' showing the previous task.
        DetailsGrid.Rows = 0
        lvwProperties.Items.Clear()
        If lvwTasks.SelectedItems.Count = 0 Then Return

        Dim taskName As String = lvwTasks.SelectedItems(0).Text
        Dim type As TaskType = CType(lvwTasks.SelectedItems(0).Tag, TaskType)
        ' A viewer that fails is only logged; the panes keep whatever was filled before the error.
        Try
            Dim details As ITaskDetailsViewer = GetTaskDetailsViewer(type)
            If details IsNot Nothing Then
                details.TaskName = taskName
                details.Initialize(DetailsGrid)
                details.Load()
            End If
            Dim properties As ITaskProperties = GetTaskProperties(type)
            If properties IsNot Nothing Then
                properties.TaskName = taskName
                properties.LoadProperties()
                For Each info As PropertyInfo In properties.TaskPropertyList
                    lvwProperties.Items.Add(info.Name).SubItems.Add(CStr(info.Value))
                Next
            End If
        Catch ex As Exception
            ' A task whose settings cannot be read still stays in the list.
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("MainWindow", "lvwTasks_SelectedIndexChanged", taskName, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the message and returns Nothing when nothing is selected; every caller must test for
    ''' Nothing before using the item.
    ''' </summary>
    Private Function SelectedTask() As ListViewItem
        If lvwTasks.SelectedItems.Count = 0 Then
            MessageBox.Show(Me, "Select a task first.", Common.Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return Nothing
        End If
        Return lvwTasks.SelectedItems(0)
    End Function

    Private Sub SelectTask(ByVal taskName As String)
        For Each item As ListViewItem In lvwTasks.Items
            ' Every item is set, so the previous selection is dropped; the comparison ignores
            ' case, so "nightly" selects the item "Nightly".
            item.Selected = (String.Compare(item.Text, taskName, True) = 0)
        Next
    End Sub

#End Region

#Region " Commands "

    Private Sub mnuNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuNew.Click
        Dim selector As New TaskSelector
        If selector.ShowDialog(Me) <> DialogResult.OK OrElse Not IsTypeAvailable(selector.TaskType) Then Return

        ' RunTaskNow is reset before the dialog so that a True left over from an earlier create or
        ' edit cannot start a run; the manager sets it again when the user asks to run.
        TaskManagerBase.RunTaskNow = False
        Dim taskName As String = GetTaskManager(selector.TaskType).CreateTask()
        ' The list is reloaded before selecting, because the new task is not in it yet; an empty
        ' name means no task was created, and then nothing is selected or run.
        LoadTasks()
        If taskName <> "" Then
            SelectTask(taskName)
            If TaskManagerBase.RunTaskNow Then StartRun(taskName, selector.TaskType)
        End If
    End Sub

    Private Sub mnuEdit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEdit.Click, lvwTasks.DoubleClick
        Dim item As ListViewItem = SelectedTask()
        If item Is Nothing OrElse Not IsTypeAvailable(CType(item.Tag, TaskType)) Then Return

        TaskManagerBase.RunTaskNow = False
        ' The item belongs to the list that LoadTasks clears next, but its Text and Tag are still
        ' read from it afterwards to reselect and run the same task.
        Dim edited As Boolean = GetTaskManager(CType(item.Tag, TaskType)).EditTask(item.Text)
        LoadTasks()
        SelectTask(item.Text)
        If edited AndAlso TaskManagerBase.RunTaskNow Then StartRun(item.Text, CType(item.Tag, TaskType))
    End Sub

    Private Sub mnuDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuDelete.Click
        Dim item As ListViewItem = SelectedTask()
        If item Is Nothing OrElse Not IsTypeAvailable(CType(item.Tag, TaskType)) Then Return

        If MessageBox.Show(Me, "Delete the task '" & item.Text & "'?", Common.Product.ShortName, _
                           MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            ' The list is reloaded only after a confirmed delete; answering No leaves list and
            ' database as they are.
            GetTaskManager(CType(item.Tag, TaskType)).DeleteTask(item.Text)
            LoadTasks()
        End If
    End Sub

    Private Sub mnuCopy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuCopy.Click
        Dim item As ListViewItem = SelectedTask()
        If item Is Nothing OrElse Not IsTypeAvailable(CType(item.Tag, TaskType)) Then Return

        ' The copier works through the manager of the source task's type, so a copy keeps the type
        ' of its original.
        Dim copier As New ExportTaskCopier(item.Text, GetTaskManager(CType(item.Tag, TaskType)))
        If copier.ShowDialog(Me) = DialogResult.OK Then
            LoadTasks()
            SelectTask(copier.DestinationName)
        End If
    End Sub

    Private Sub mnuRun_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuRun.Click
        Dim item As ListViewItem = SelectedTask()
        If item Is Nothing OrElse Not IsTypeAvailable(CType(item.Tag, TaskType)) Then Return
        StartRun(item.Text, CType(item.Tag, TaskType))
    End Sub

    Private Sub mnuCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuCancel.Click
        ' Only runner-based runs can be cancelled; a SharePoint run lives in a separate process
        ' and sets no runner, and its Cancel item is never enabled.
        If _runner IsNot Nothing Then _runner.CancelTask()
    End Sub

    Private Sub mnuCleanupHistory_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuCleanupHistory.Click
        Dim cleaner As New Dialogs.TaskHistoryCleaner
        cleaner.ShowDialog(Me)
        If cleaner.IsDirty Then LoadTasks()
    End Sub

    Private Sub mnuSummary_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSummary.Click
        Dim item As ListViewItem = SelectedTask()
        If item Is Nothing OrElse Not IsTypeAvailable(CType(item.Tag, TaskType)) Then Return

        ' This cannot be Nothing here: IsTypeAvailable lets through only SharePoint and
        ' FileSystem, and both have a summary viewer.
        Dim summary As ITaskSummaryViewer = GetTaskSummaryViewer(CType(item.Tag, TaskType))
        Dim viewer As New TaskSummaryViewer
        summary.TaskName = item.Text
        viewer.SummaryViewer = summary
        viewer.ShowDialog(Me)
    End Sub

    Private Sub mnuTaskStatus_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuTaskStatus.Click
        Dim viewer As New Dialogs.TaskHistoryViewer
        viewer.ShowDialog(Me)
        If viewer.IsDirty Then LoadTasks()
    End Sub

    Private Sub mnuUserSid_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuUserSid.Click
        Dim dialog As New Dialogs.UserSidDialog
        dialog.ShowDialog(Me)
    End Sub

    Private Sub mnuReadme_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuReadme.Click
        Dim viewer As New LicenseViewer
        viewer.LoadReadme()
        viewer.ShowDialog(Me)
    End Sub

    Private Sub mnuAbout_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuAbout.Click
        Dim about As New AboutDialog
        about.ShowDialog(Me)
    End Sub

    Private Sub mnuExit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuExit.Click
        Close()
    End Sub

    Private Sub OnProcessStatusUpdate(ByVal statusText As String)
        ' Refresh paints the new text at once instead of waiting for the next paint message.
        sbStatus.Text = statusText
        sbStatus.Refresh()
    End Sub

#End Region

#Region " Running a task "

    ''' <summary>Runs the task on a worker thread; the window shows its progress and can cancel it.</summary>
    Private Sub StartRun(ByVal taskName As String, ByVal type As TaskType)
        ' The visible run panel doubles as the "a run is going on" flag, which keeps runs to one
        ' at a time.
        If RunPanel.Visible Then
            MessageBox.Show(Me, "A task is running already.", Common.Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        Dim run As Func(Of String)
        If type = TaskType.SharePoint Then
            ' The SharePoint runner reads its task from the command line, so the task runs in a
            ' process of the program's own, which the window waits for.
            lblRunAction.Text = "Running '" & taskName & "'..."
            ' The lambda only captures the name; the process is started later on the worker
            ' thread, so the window stays responsive while it waits.
            run = Function() RunTaskProcess(taskName)
        Else
            ' The runner and its event source are set before the thread starts, so no status or
            ' cancel event is raised before the handlers are hooked.
            _runner = GetTaskRunner(type)
            _runnerEvents = _runner.TaskRunnerEventSource
            mnuCancel.Enabled = True
            ' The result enum becomes the status text, for example "Failed" when the runner threw.
            run = Function() RunTask(_runner, taskName).ToString()
        End If
        mnuRun.Enabled = False
        RunPanel.Visible = True

        ' The worker runs the task and then hands the result back with BeginInvoke, so EndRun runs
        ' on the window's thread. It is an STA thread, and as a background thread it does not keep
        ' the program alive after the window closes.
        Dim worker As New Thread(Sub()
                                     Dim result As String = run()
                                     BeginInvoke(New MethodInvoker(Sub() EndRun(taskName, result)))
                                 End Sub)
        worker.SetApartmentState(ApartmentState.STA)
        worker.IsBackground = True
        worker.Start()
    End Sub

    Private Sub EndRun(ByVal taskName As String, ByVal result As String)
        ' Clearing the WithEvents field first unhooks the handlers, so late events from the
        ' finished runner no longer touch the window.
        _runnerEvents = Nothing
        _runner = Nothing
        mnuRun.Enabled = True
        mnuCancel.Enabled = False
        RunPanel.Visible = False
        ' For example "Task 'Nightly': finished" after a SharePoint process, or the result name
        ' after a runner-based run.
        OnProcessStatusUpdate("Task '" & taskName & "': " & result)
    End Sub

    ''' <summary>Runs XPlica.exe "task name" from the program's folder and waits for it to end.</summary>
    Private Shared Function RunTaskProcess(ByVal taskName As String) As String
        ' The quoted name reaches the new process as one argument, even with spaces, which is the
        ' args(1) that modStartup.Start runs unattended.
        Dim start As New ProcessStartInfo(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "XPlica.exe"), ControlChars.Quote & taskName & ControlChars.Quote)
        start.UseShellExecute = False
        Using program As Process = Process.Start(start)
            program.WaitForExit()
        End Using
        ' The exit code is not read, so every process run reports "finished" whatever happened
        ' inside it.
        Return "finished"
    End Function

    Private Sub _runnerEvents_TaskRunnerStatusUpdate(ByVal action As String, ByVal source As String, ByVal destination As String, ByVal currentPercentage As Integer, ByVal overallPercentage As Integer) Handles _runnerEvents.TaskRunnerStatusUpdate
        ' Runner events come from the worker thread, so the UI update is posted to the window's
        ' thread; the percentage is clamped to the bar's 0..100, so 130 shows as 100 and -5 as 0.
        BeginInvoke(New MethodInvoker(Sub()
                                          lblRunAction.Text = action & " " & source
                                          prgRun.Value = Math.Max(0, Math.Min(100, overallPercentage))
                                      End Sub))
    End Sub

    Private Sub _runnerEvents_TaskRunnerCancel(ByVal canCancel As Boolean) Handles _runnerEvents.TaskRunnerCancel
        ' The runner tells when cancelling is possible, and the Cancel item follows it on the
        ' window's thread.
        BeginInvoke(New MethodInvoker(Sub() mnuCancel.Enabled = canCancel))
    End Sub

    ''' <summary>
    ''' One run of a task: its own History\task\start time\ folder with the activity database,
    ''' and a TaskHistory row when it ends, with the result as remarks.
    ''' </summary>
    Public Shared Function RunTask(ByVal runner As ITaskRunner, ByVal taskName As String) As RunTaskResult
        ' One start time names the run's folder and fills the history row, e.g. History\Nightly\
        ' followed by the 14-digit yyyyMMddHHmmss stamp, under the current directory that startup
        ' sets to the program's folder.
        Dim startTime As Date = Now
        Dim activityLogPath As String = Directory.GetCurrentDirectory() & "\History\" & taskName & "\" & startTime.ToString("yyyyMMddHHmmss")
        Dim activityLogBaseFile As String = activityLogPath & "\ActivityLog.mdb"
        ' The result stays Failed when the runner throws, and that is what the history row then
        ' records.
        Dim result As RunTaskResult = RunTaskResult.Failed

        Directory.CreateDirectory(activityLogPath)
        PersistanceProvider.CreateDatabase(activityLogBaseFile)
        Try
            ' The runners report no result of their own here.
            runner.CreateTaskActivityPersistance(activityLogPath, activityLogBaseFile)
            result = runner.RunTask(taskName)
        Catch ex As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("MainWindow", "RunTask", taskName, ex.Message)
        Finally
            ' The activity database is closed whether the run ended normally or threw.
            runner.CloseTaskActivityPersistance()
        End Try

        ' A history row is written for every run, failed ones included.
        Dim connection As New AdoConnection(modStartup.GlobalSettingsFile)
        connection.Open()
        Try
            Dim history As New AdoRecordset(connection)
            ' WHERE 1=2 matches no row, so the recordset opens empty with the table's columns,
            ' ready for AddNew without reading any history.
            history.Open("SELECT * FROM TaskHistory WHERE 1=2")
            history.AddNew()
            history.Fields("Task Name") = taskName
            history.Fields("Start Time") = startTime
            history.Fields("End Time") = Now
            history.Fields("Remarks") = result.ToString()
            history.Fields("Activity Log Path") = activityLogPath
            history.Fields("Unread") = True
            history.Fields("Unlock") = True
            history.Update()
            history.Close()
        Finally
            connection.Close()
        End Try
        Return result
    End Function

#End Region

End Class
