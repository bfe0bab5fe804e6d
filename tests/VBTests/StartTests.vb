Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports Pelvera.Application.Data
Imports Pelvera.XPlica
Imports Xunit

' The program's start, its main window and the dialogs of part 009 that it opens.
<Collection("Process-wide state")>
Public Class StartTests
    Implements IDisposable

    ''' <summary>
    ''' Captured at construction so that Dispose can put back the process-wide current directory.
    ''' The Collection attribute keeps these tests from running in parallel while they change that
    ''' directory.
    ''' </summary>
    Private ReadOnly _previousFolder As String = Environment.CurrentDirectory
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own GUID-named temp folder
    ''' and relative files such as Readme.txt don't carry over between tests.
    ''' </summary>
    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "StartTests-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(_folder)
        ' From here on, relative paths used by the test and the code it drives resolve inside the
        ' temp folder.
        Environment.CurrentDirectory = _folder
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The old directory is restored before the delete, because Windows may refuse to delete a
        ' folder that is the current directory. True removes its contents too, including the
        ' History folders made by the cleaner test.
        Environment.CurrentDirectory = _previousFolder
        Directory.Delete(_folder, True)
    End Sub

    ''' <summary>
    ''' Inserts one Tasks row through an empty recordset. "where 1=2" matches no rows, so Open gives
    ''' only the column layout that AddNew needs. Created On and Last Modified both get the current
    ''' time.
    ''' </summary>
    Private Shared Sub AddTask(ByVal connection As AdoConnection, ByVal taskName As String, ByVal type As TaskType)
        Dim rs As New AdoRecordset(connection)
        rs.Open("Select * from Tasks where 1=2")
        rs.AddNew()
        rs.Fields("Task Name") = taskName
        rs.Fields("Created On") = Now
        rs.Fields("Last Modified") = Now
        rs.Fields("Task Type") = type
        rs.Update()
        rs.Close()
    End Sub

    ''' <summary>A settings database as the start makes it, with the given tasks.</summary>
    Private Shared Function NewSettings(ByVal ParamArray tasks As String()) As AdoConnection
        ' Builds the settings database the way the program's start does, then opens the file it
        ' names. The caller owns the open connection that is returned and must Close it.
        XPlica.modStartup.CreateSettingsDatabase()
        Dim connection As New AdoConnection(XPlica.modStartup.GlobalSettingsFile)
        connection.Open()
        ' Tasks are added in argument order and all as SharePoint tasks. With no names, the
        ' database holds no tasks.
        For Each taskName As String In tasks
            AddTask(connection, taskName, TaskType.SharePoint)
        Next
        Return connection
    End Function

    <Fact>
    Public Sub StartShowsTheLicenceGateAndEndsWithoutALicence()
        ' This test uses the real program folder, not the temp folder. So a leftover database and
        ' Log folder are removed first; otherwise old files could decide the asserts below.
        Dim programFolder As String = AppDomain.CurrentDomain.BaseDirectory
        File.Delete(Path.Combine(programFolder, "XPlicaGlobalSettings.mdb"))
        If Directory.Exists(Path.Combine(programFolder, "Log")) Then Directory.Delete(Path.Combine(programFolder, "Log"), True)
        Using closer As New FormDriver
            ' Without a licence, the start is expected to open only AboutDialog and then return.
            ' The FormDriver scope records which forms opened.
            XPlica.modStartup.Start({"XPlica.exe"})
            Assert.Equal({"AboutDialog"}, closer.Opened.ToArray())
        End Using
        Try
            ' Even though the start ended without a licence, the database must exist and already
            ' hold its TaskHistory table.
            Dim connection As New AdoConnection(Path.Combine(programFolder, "XPlicaGlobalSettings.mdb"))
            connection.Open()
            Assert.True(connection.IsTableExists("TaskHistory"))
            connection.Close()
            ' The start creates the program's error log, with its whole header, and no other file.
            Assert.Equal({"XPlicaErrorLog.txt"}, Directory.GetFiles(Path.Combine(programFolder, "Log")).Select(Function(f) Path.GetFileName(f)).ToArray())
            Dim header As String = File.ReadAllText(Path.Combine(programFolder, "Log", "XPlicaErrorLog.txt"))
            Assert.Contains("Product Name: XPlica" & Environment.NewLine & "Product Long Name: Pelvera XPlica" & Environment.NewLine & "Version: " & Common.Product.Version, header)
            Assert.Contains("SharePoint Server Language: ", header)
            Assert.True(Application.OpenForms.Count = 0)
        Finally
            ' Deleted in Finally so that a failed assert still leaves no database behind. The Log
            ' folder is cleared at the top of the test instead.
            File.Delete(Path.Combine(programFolder, "XPlicaGlobalSettings.mdb"))
        End Try
    End Sub

    <Fact>
    Public Sub MainWindowListsTheTasksAndOpensEachDialog()
        ' The tasks go in as B, then A, but A is expected first. So the list is ordered by name,
        ' not by insertion, and a SharePoint task shows "Export to a SharePoint Library" in its
        ' second column.
        NewSettings("Task B", "Task A").Close()
        ' The Readme command is expected to open LicenseViewer, so a file by that name is written
        ' in the current folder.
        File.WriteAllText("Readme.txt", "readme")
        Dim window As New XPlica.MainWindow
        Dim list As ListView = FormDriver.Find(Of ListView)(window, "lvwTasks")
        Assert.Equal({"Task A", "Task B"}, list.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())
        Assert.Equal("Export to a SharePoint Library", list.Items(0).SubItems(1).Text)

        window.Show()
        Dim opened As New List(Of String)
        ' Walks every second-level item of every top menu. Separators, Exit (which would close the
        ' window) and disabled commands are skipped.
        For Each command As MenuItem In window.Menu.MenuItems.Cast(Of MenuItem).SelectMany(Function(m) m.MenuItems.Cast(Of MenuItem))
            If command.Text <> "-" AndAlso command.Text <> "E&xit" AndAlso command.Enabled Then
                Using closer As New FormDriver
                    command.PerformClick()
                    ' DoEvents lets forms opened by the click appear before the scope ends. Each
                    ' entry reads "command text:opened forms"; for example, Task Status opens two
                    ' forms.
                    Application.DoEvents()
                    opened.Add(command.Text & ":" & String.Join(",", closer.Opened))
                End Using
            End If
        Next
        window.Close()
        ' With no task selected, the commands on a task ask for one.
        Assert.Equal({"&New Task...:TaskSelector", "&Edit...:MessageBoxForm", "&Delete:MessageBoxForm", "&Copy...:MessageBoxForm", _
                      "&Run:MessageBoxForm", "Task &Status...:TaskHistoryViewer,SPProcessStatusDialog", "Clean&up History...:TaskHistoryCleaner", _
                      "Su&mmary...:MessageBoxForm", "Get User &SID...:UserSidDialog", "&Readme:LicenseViewer", "&About...:AboutDialog"}, opened.ToArray())
    End Sub

    <Fact>
    Public Sub UserSidDialogShowsTheSidOfThisMachinesUserAndRefusesANameWithoutBackslash()
        Dim dialog As New XPlica.Dialogs.UserSidDialog
        dialog.Show()
        FormDriver.Find(Of TextBox)(dialog, "txtUserName").Text = Environment.MachineName & "\" & Environment.UserName
        FormDriver.Find(Of Button)(dialog, "cmdGetUserSid").PerformClick()
        Assert.Matches("^S-1-5-21-\d+-\d+-\d+-\d+$", FormDriver.Find(Of Label)(dialog, "lblUserSidString").Text)

        ' With no backslash, one message box must open and the SID label must end up empty.
        FormDriver.Find(Of TextBox)(dialog, "txtUserName").Text = Environment.UserName
        Using closer As New FormDriver
            FormDriver.Find(Of Button)(dialog, "cmdGetUserSid").PerformClick()
            Assert.Equal({"MessageBoxForm"}, closer.Opened.ToArray())
        End Using
        Assert.Equal("", FormDriver.Find(Of Label)(dialog, "lblUserSidString").Text)
        dialog.Close()
    End Sub

    <Fact>
    Public Sub HistoryCleanerKeepsTheNewestRunsOfEachTaskAndRemovesTheRestWithTheirFolders()
        ' Adds three runs of Task A on days 1, 2 and 3 of one month, each with its own log folder
        ' under the temp folder.
        Dim connection As AdoConnection = NewSettings("Task A")
        Dim history As New AdoRecordset(connection)
        history.Open("SELECT * FROM TaskHistory WHERE 1=2")
        For run As Integer = 1 To 3
            Dim folder As String = Path.Combine(_folder, "History", "Task A", run.ToString())
            Directory.CreateDirectory(folder)
            history.AddNew()
            history.Fields("Task Name") = "Task A"
            history.Fields("Start Time") = New Date(2024, 1, run, 10, 0, 0)
            history.Fields("End Time") = New Date(2024, 1, run, 10, 5, 0)
            history.Fields("Remarks") = "Success"
            history.Fields("Activity Log Path") = folder
            history.Fields("Unread") = True
            history.Fields("Unlock") = True
            history.Update()
        Next
        history.Close()
        connection.Close()

        Dim cleaner As New XPlica.Dialogs.TaskHistoryCleaner
        cleaner.Show()
        ' A pasted negative day count is refused; it would put the cutoff in the future.
        FormDriver.Find(Of CheckBox)(cleaner, "chkRetainByDays").Checked = True
        FormDriver.Find(Of TextBox)(cleaner, "txtRetainByDays").Text = "-1"
        Using closer As New FormDriver
            FormDriver.Find(Of Button)(cleaner, "cmdCleanup").PerformClick()
            Assert.Equal({"MessageBoxForm"}, closer.Opened.ToArray())
        End Using
        ' IsDirty stays False after the refused cleanup, which shows that nothing was changed.
        Assert.False(cleaner.IsDirty)
        FormDriver.Find(Of CheckBox)(cleaner, "chkRetainByRuns").Checked = True
        FormDriver.Find(Of CheckBox)(cleaner, "chkRetainByDays").Checked = False
        ' Keeping 1 run of the start days 1, 2 and 3 leaves only day 3. Runs 1 and 2 lose both
        ' their rows and their folders 1 and 2.
        FormDriver.Find(Of TextBox)(cleaner, "txtRetainByRuns").Text = "1"
        FormDriver.Find(Of Button)(cleaner, "cmdCleanup").PerformClick()
        ' The test treats cmdClose becoming enabled as the end of the cleanup and only then closes
        ' the dialog.
        FormDriver.WaitUntil(Function() FormDriver.Find(Of Button)(cleaner, "cmdClose").Enabled)
        cleaner.Close()

        Assert.True(cleaner.IsDirty)
        Assert.Equal({"3"}, Directory.GetDirectories(Path.Combine(_folder, "History", "Task A")).Select(AddressOf Path.GetFileName).ToArray())
        ' The same connection and recordset objects are reopened to read back what the dialog
        ' wrote.
        connection.Open()
        history.Open("SELECT * FROM TaskHistory")
        Assert.Equal(1, history.RecordCount)
        Assert.Equal(New Date(2024, 1, 3, 10, 0, 0), CDate(history.Fields("Start Time")))
        history.Close()
        connection.Close()
    End Sub

    <Fact>
    Public Sub TaskCopierRefusesAnEmptyNameAndANameThatExists()
        NewSettings("Task A", "Task B").Close()
        Dim copier As New XPlica.ExportTaskCopier("Task A", Nothing)
        copier.Show()
        ' "  " is whitespace only, and "task b" differs from an existing task only in case. Each
        ' name must open one message box and leave DialogResult as None, so the copier stays open.
        For Each name As String In {"  ", "task b"}
            FormDriver.Find(Of TextBox)(copier, "txtDestinationName").Text = name
            Using closer As New FormDriver
                FormDriver.Find(Of Button)(copier, "cmdOK").PerformClick()
                Assert.Equal({"MessageBoxForm"}, closer.Opened.ToArray())
            End Using
            Assert.Equal(DialogResult.None, copier.DialogResult)
        Next
        copier.Close()
    End Sub

End Class
