Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports AxVSFlex7U
Imports Microsoft.SharePoint
Imports Pelvera.Application.Data
Imports Pelvera.Application.Logging
Imports Pelvera.SharePoint.Browsing
Imports Pelvera.Windows.Stubs
Imports Pelvera.XPlica
Imports Pelvera.XPlica.SharePoint.Exporting
Imports Xunit

' Part 008's SharePoint tasks and 009's Task Status, worked from the main window the way a person
' does, with a licence granted in this process, on a copy of the sample farm (port 47101) with a
' library "Archive" added to the sub-web Projects. A run started from the window or the command
' line sets the current directory to the program's folder, so the settings database, History and
' Log live there for these tests and are removed afterwards.
<Collection("Process-wide state")>
Public Class SharePointTaskTests
    Inherits FormScript
    Implements IDisposable

    ''' <summary>
    ''' URLs are as the farm copy serves them; Archive is the library the constructor adds under
    ''' Projects, and FolderTask is the file-system task that SaveFolderTask saves and Dispose
    ''' deletes.
    ''' </summary>
    Private Const Docs As String = "http://localhost:47101/Shared Documents"
    Private Const Archive As String = "http://localhost:47101/Projects/Archive"
    Private Const FolderTask As String = "To folder"

    ''' <summary>
    ''' The settings database, History folder and run folders are all placed under this folder, so
    ''' each test removes them here both before it starts and after it ends.
    ''' </summary>
    Private ReadOnly program As String = AppDomain.CurrentDomain.BaseDirectory
    ''' <summary>
    ''' A fresh folder for each test instance that holds the farm copy and the error log; Dispose
    ''' deletes it with everything in it.
    ''' </summary>
    Private ReadOnly root As String = Path.Combine(Path.GetTempPath(), "SharePointTaskTests-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Six hex characters from a new GUID keep the task name distinct between runs; Dispose deletes
    ''' this name and the name with " copy" added.
    ''' </summary>
    Private ReadOnly taskName As String = "Library " & Guid.NewGuid().ToString("N").Substring(0, 6)
    ''' <summary>
    ''' Field initialisers run before the constructor body, so these three capture the process state
    ''' before the constructor changes it, and Dispose puts them back.
    ''' </summary>
    Private ReadOnly previousFarm As String = Environment.GetEnvironmentVariable("XPLICA_SHAREPOINT_FARM")
    Private ReadOnly previousDirectory As String = Environment.CurrentDirectory
    Private ReadOnly previousLog As IErrorLogWriter = ErrorLogger.ActiveErrorLogWriter
    Private ReadOnly log As IErrorLogWriter
    ''' <summary>
    ''' Set only by ShowWindow, so tests that never open the window leave it Nothing and Dispose
    ''' skips it.
    ''' </summary>
    Private window As XPlica.MainWindow


    Public Sub New()
        ' Walks up from the test assembly's folder until it reaches the folder that holds
        ' stubs/SharePoint/SampleFarm; the loop has no other exit.
        Dim dir As String = Path.GetDirectoryName(New Uri(GetType(SharePointTaskTests).Assembly.CodeBase).LocalPath)
        Do Until Directory.Exists(Path.Combine(dir, "stubs", "SharePoint", "SampleFarm"))
            dir = Path.GetDirectoryName(dir)
        Loop
        ' The tests change the farm (runs copy files into Archive), so they work on a copy under
        ' root and the sample stays unchanged.
        CopyFolder(Path.Combine(dir, "stubs", "SharePoint", "SampleFarm"), Path.Combine(root, "farm"))
        ' Archive is built on disk as a folder with a Forms sub-folder and a _list.txt of
        ' key=value lines separated by LF.
        Dim library As String = Path.Combine(root, "farm", "47101", "Projects", "Archive")
        Directory.CreateDirectory(Path.Combine(library, "Forms"))
        File.WriteAllText(Path.Combine(library, "_list.txt"), "id=1b1d0000-0000-4000-8000-0000000000a2" & vbLf & "title=Archive" & vbLf & "template=101" & vbLf & "versioning=true" & vbLf)
        ' Points the farm at the copy; the previous value is put back in Dispose.
        Environment.SetEnvironmentVariable("XPLICA_SHAREPOINT_FARM", Path.Combine(root, "farm"))
        Environment.CurrentDirectory = program
        ' Removes any settings database or History left in the program folder before a new
        ' database is created, so every test starts with no tasks and no runs.
        Cleanup()
        ' The writer logs into root\Log; Dispose closes it and then makes the earlier writer
        ' active again.
        log = ErrorLogger.CreateErrorLogWriter()
        log.ErrorLogPath = Path.Combine(root, "Log")
        log.ProductName = "Tests"
        XPlica.modStartup.CreateSettingsDatabase()
        LicenseStore.GrantLicenseForTests("Single License", "Single License", "Test licence.", "Tester", Today, 0, -1)
    End Sub

    ''' <summary>
    ''' Steps run in reverse order of setup: the window first, then the licence, the tasks, the log,
    ''' the program-folder files, the directory and the variable, and root last, once the log writer
    ''' is closed.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If window IsNot Nothing Then window.Dispose()
        LicenseStore.RevokeLicenseForTests()
        ' Each test creates only some of these three names; the loop still deletes all of them.
        For Each name As String In {taskName, taskName & " copy", FolderTask}
            TaskManagerBase.DeleteTask(name)
        Next
        ErrorLogger.CloseErrorLogWriter(log)
        ErrorLogger.ActiveErrorLogWriter = previousLog
        ' Runs while the current directory is still the program folder, before it is restored.
        Cleanup()
        Environment.CurrentDirectory = previousDirectory
        Environment.SetEnvironmentVariable("XPLICA_SHAREPOINT_FARM", previousFarm)
        Directory.Delete(root, True)
    End Sub

    Private Sub Cleanup()
        ' File.Delete does not throw when the file is missing, but Directory.Delete does, so only
        ' History needs the Exists check.
        File.Delete(Path.Combine(program, XPlica.modStartup.GlobalSettingsFile))
        If Directory.Exists(Path.Combine(program, "History")) Then Directory.Delete(Path.Combine(program, "History"), True)
    End Sub

#Region " Driving "

    ''' <summary>
    ''' Radio buttons are clicked through PerformClick so their click handlers run and the other
    ''' buttons in the group clear; every other name is cast to CheckBox, so a control of any other
    ''' type throws InvalidCastException.
    ''' </summary>
    Private Shared Sub Check(ByVal form As Control, ByVal ParamArray names As String())
        For Each name As String In names
            Dim box As Control = Find(Of Control)(form, name)
            If TypeOf box Is RadioButton Then CType(box, RadioButton).PerformClick() Else CType(box, CheckBox).Checked = True
        Next
    End Sub

    Private Shared Function Rows(ByVal grid As AxVSFlexGrid) As String()
        ' Joins each non-fixed row's cells with "|" and trims "|" from both ends, so empty leading
        ' cells drop out: cells "", "To folder", "" give "To folder". Callers split on "|" and
        ' take element 0 to read the first non-empty cell.
        Return Enumerable.Range(grid.FixedRows, grid.Rows - grid.FixedRows).Select(Function(r) String.Join("|", Enumerable.Range(0, grid.Cols).Select(Function(c) grid.TextMatrix(r, c)).ToArray()).Trim("|"c)).ToArray()
    End Function

    ''' <summary>Selects in the tree, level by level, the node whose URL leads to this one.</summary>
    Private Shared Sub Pick(ByVal tree As SPTreeView, ByVal url As String)
        ' Starts at the first root node and, on each pass, waits for the children to appear. It
        ' then descends into the child whose URL equals the target or is a folder above it.
        ' Comparison ignores case and trailing "/".
        Dim node As TreeNode = tree.Nodes(0)
        tree.SelectedNode = node
        Do Until String.Equals(CType(node, SPTreeNode).Url.TrimEnd("/"c), url, StringComparison.OrdinalIgnoreCase)
            Dim parent As TreeNode = node
            Dim match As Func(Of TreeNode, Boolean) = Function(n)
                                                          Dim u As String = CType(n, SPTreeNode).Url.TrimEnd("/"c).ToLower()
                                                          ' Matching on u & "/" stops ".../Project" from
                                                          ' matching ".../Projects/Specs". A node with a blank
                                                          ' URL never matches.
                                                          Return u <> "" AndAlso (url.ToLower() = u OrElse url.ToLower().StartsWith(u & "/"))
                                                      End Function
            FormDriver.WaitUntil(Function() parent.Nodes.Cast(Of TreeNode)().Any(match), 10)
            ' First throws if the wait ended without a matching child.
            node = parent.Nodes.Cast(Of TreeNode)().First(match)
            tree.SelectedNode = node
        Loop
    End Sub

    Private Sub ShowWindow()
        ' Kept in the field so Dispose can dispose it even when a test fails part way.
        window = New XPlica.MainWindow
        window.Show()
    End Sub

    Private Sub Command(ByVal text As String)
        ' Looks one level into every top-level menu for an item whose text matches exactly,
        ' including the "&" mnemonic; Single throws unless exactly one such item exists across all
        ' menus.
        window.Menu.MenuItems.Cast(Of MenuItem)().SelectMany(Function(m) m.MenuItems.Cast(Of MenuItem)()).Single(Function(m) m.Text = text).PerformClick()
    End Sub

    Private Sub SelectTask(ByVal name As String)
        ' Each item is set, so any earlier selection is cleared; a name that is not listed leaves
        ' nothing selected.
        For Each item As ListViewItem In Find(Of ListView)(window, "lvwTasks").Items
            item.Selected = (item.Text = name)
        Next
    End Sub

    Private Function TaskNames() As String()
        Return Find(Of ListView)(window, "lvwTasks").Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray()
    End Function

    ''' <summary>A task copying Welcome.txt with all its versions and all columns into the root of Archive.</summary>
    Private Function SaveTask() As ExportSettings
        ' With a task name, this constructor reads a saved task back, as the tests do after
        ' saving; here the name is empty and the task is built in code. The result is one source,
        ' Docs, one destination, Archive, and one location "/" holding /Welcome.txt.
        Dim settings As New ExportSettings(XPlica.modStartup.GlobalSettingsFile, "")
        Dim destination As DestinationLibrary = settings.Items.Add(Docs).DestinationLibraries.Add(Archive)
        destination.ExportAllVersions = True
        destination.ColumnSetting.SetToExportAllColumns()
        destination.Locations.Add("/").Items.Add("/Welcome.txt")
        settings.FileSetting.SetAsNewVersion(FileSetting.CheckedOutBySameUserSetting.CheckInIfCheckedOutBySameUser, False)
        ' SaveAs must report success, or every later step would work on a task that does not
        ' exist.
        Assert.True(settings.SaveAs(taskName))
        Return settings
    End Function

    ''' <summary>The task's sources, destinations, locations and items, one line each.</summary>
    Private Shared Function Describe(ByVal settings As ExportSettings) As String
        ' The first line is always the file setting, so callers can compare everything after the
        ' first LF to see whether anything else changed.
        Dim lines As New List(Of String) From {settings.FileSetting.ToString()}
        For Each source As LibrarySetting In settings.Items
            For Each target As DestinationLibrary In source.DestinationLibraries
                ' A Boolean joined into a String reads "True" or "False".
                lines.Add(source.LibraryURL & " > " & target.DestinationLibraryURL & " all versions " & target.ExportAllVersions & ", " & target.ColumnSetting.ToString())
                For Each location As DestinationLocation In target.Locations
                    ' Each item gets two spaces, the location URL, " < " and the source; for
                    ' SaveTask's location "/" that gives "  / < /Welcome.txt".
                    lines.AddRange(location.Items.Cast(Of LibraryItem)().Select(Function(i) "  " & location.DestinationLocationURL & " < " & i.Source))
                Next
            Next
        Next
        Return String.Join(vbLf, lines)
    End Function

    ''' <summary>One value of the settings database, or Nothing.</summary>
    Private Shared Function Value(ByVal sql As String) As Object
        ' Each call opens its own connection and closes it in Finally, so a failing query does not
        ' leave the database open for the window or the next query.
        Dim connection As New AdoConnection(XPlica.modStartup.GlobalSettingsFile)
        connection.Open()
        Try
            Dim rs As New AdoRecordset(connection)
            rs.Open(sql)
            ' Only the first column of the first row is read; no rows gives Nothing, which tests
            ' use to show that a row is gone.
            Value = If(rs.EOF, Nothing, rs.Fields(0))
            rs.Close()
        Finally
            connection.Close()
        End Try
    End Function

    ''' <summary>The current content and older versions of a file in Archive, oldest first.</summary>
    Private Shared Function ArchiveContents(ByVal file As String) As String()
        ' The file is addressed relative to the web as "Archive/" plus its name; a missing file
        ' gives an empty array, which shows that a run copied nothing.
        Dim copied As SPFile = New SPSite(Archive).OpenWeb().GetFile("Archive/" & file)
        If Not copied.Exists Then Return New String() {}
        ' Older versions come first and the current content is appended last; for example, three
        ' versions give four strings, with the current text at the end.
        Return copied.Versions.Cast(Of SPFileVersion)().Select(Function(v) Text.Encoding.UTF8.GetString(v.OpenBinary())).Concat({Text.Encoding.UTF8.GetString(copied.OpenBinary())}).ToArray()
    End Function

    Private Function SourceText(ByVal file As String) As String
        ' Reads straight from the farm copy on disk; the licence test also reads paths under .sp
        ' here to compare with what was copied.
        Return System.IO.File.ReadAllText(Path.Combine(root, "farm", "47101", "Shared Documents", file))
    End Function

    ''' <summary>Runs of both types as the runs leave them: a TaskHistory row and a run folder each.</summary>
    Private Sub AddRuns(ByVal ParamArray runs As Object())
        ' Arguments come in pairs of task name and remarks, so an odd count throws
        ' IndexOutOfRangeException when the last remark is read.
        Dim connection As New AdoConnection(XPlica.modStartup.GlobalSettingsFile)
        connection.Open()
        Dim history As New AdoRecordset(connection)
        ' WHERE 1=2 returns no rows but still gives the table's columns, which AddNew needs.
        history.Open("SELECT * FROM TaskHistory WHERE 1=2")
        For i As Integer = 0 To runs.Length - 1 Step 2
            ' Pair index i is 0, 2, 4, ..., so runs start at 08:00, 10:00, 12:00 and so on today,
            ' each one later than the last, and each lasts one minute.
            Dim start As Date = Today.AddHours(8 + i)
            ' The run folder is named after i, so with fewer than five pairs every run folder has
            ' a one-character name; the status test counts those names to see which run folders
            ' remain.
            Dim folder As String = Path.Combine(program, "History", CStr(runs(i)), i.ToString())
            Directory.CreateDirectory(folder)
            history.AddNew()
            history.Fields("Task Name") = runs(i)
            history.Fields("Start Time") = start
            history.Fields("End Time") = start.AddMinutes(1)
            history.Fields("Remarks") = runs(i + 1)
            history.Fields("Activity Log Path") = folder
            ' Every run starts unread, so the viewer shows unread counts and the activity-log test
            ' can check that viewing clears them.
            history.Fields("Unread") = True
            history.Fields("Unlock") = True
            history.Update()
        Next
        history.Close()
        connection.Close()
    End Sub

    ''' <summary>A file-system task as 007's wizard saves it.</summary>
    Private Shared Sub SaveFolderTask()
        ' The task has one source, the Reports folder of Docs at its latest version, with CSV
        ' metadata of all columns written under the temp path; it has no Welcome.txt, which the
        ' summary test relies on.
        Dim model As New Pelvera.XPlica.FileSystem.LibraryExportWizard.WizardModel(XPlica.modStartup.GlobalSettingsFile)
        model.ExportTaskName = FolderTask
        model.ExportSources.Add(New Pelvera.XPlica.FileSystem.LibraryExportWizard.ExportSource(Docs, Docs & "/Reports"))
        model.ExportSourceItems(Docs & "/Reports") = New Pelvera.XPlica.FileSystem.LibraryExportWizard.LibrarySourceListItem With {.LibraryUrl = Docs, .SourceUrl = Docs & "/Reports", .VersionType = Pelvera.XPlica.FileSystem.Exporting.ExportVersionType.LatestVersion, .VersionFolderName = ""}
        model.ExportSourceLists(Docs) = New Pelvera.XPlica.FileSystem.LibraryExportWizard.LibrarySourceList With {.LibraryUrl = Docs, .MetadataFileType = Pelvera.XPlica.FileSystem.Exporting.MetadataFileType.CSV, .MetadataColumnType = Pelvera.XPlica.FileSystem.Exporting.MetadataColumnType.AllColumns, .DestinationPath = Path.GetTempPath(), .CreateParentFolder = True}
        model.SaveExportSources()
    End Sub

    Private Function HistoryGrid() As AxVSFlexGrid
        Return Find(Of AxVSFlexGrid)(Application.OpenForms.OfType(Of XPlica.Dialogs.TaskHistoryViewer)().Single(), "TaskHistoryGrid")
    End Function

#End Region

#Region " Jobs "

    <Fact>
    Public Sub CreatingATaskTakesItThroughEveryWizardPageIntoTheList()
        ShowWindow()
        ' The selector is accepted with whatever it shows first.
        handlers("TaskSelector") = Sub(selector) Click(selector, "cmdOK")
        handlers("frmAddItems") = Sub(add)
                                      Dim source As SPTreeView = Find(Of SPTreeView)(add, "tvSource")
                                      Dim destination As SPTreeView = Find(Of SPTreeView)(add, "tvDestination")
                                      ' The folder Reports from the tree into Specs, Welcome.txt by its URL too.
                                      Pick(destination, "http://localhost:47101/Projects/Specs")
                                      ' The destination is picked before the source, so the Add
                                      ' puts Reports into Specs.
                                      Pick(source, Docs & "/Reports")
                                      Click(add, "cmdAdd")
                                      ' Welcome.txt is added by typing its URL rather than from
                                      ' the tree.
                                      Find(Of TextBox)(add, "txtSourceURL").Text = Docs & "/Welcome.txt"
                                      Click(add, "cmdAdd")
                                      ' Both went to the one location: move it to Archive.
                                      Dim grid As AxVSFlexGrid = Find(Of AxVSFlexGrid)(add, "GrdDetails")
                                      ' The first subtotal row at outline level 1 is the location
                                      ' that groups both items, so Copy / Move acts on both.
                                      grid.Row = Enumerable.Range(1, grid.Rows - 1).First(Function(r) grid.IsSubtotal(r) AndAlso grid.RowOutlineLevel(r) = 1)
                                      ClickTool(add, "tlbrMiddle", "Copy / &Move")
                                      Click(add, "cmdOK")
                                  End Sub
        handlers("frmChangeLocation") = Sub(change)
                                            Find(Of TextBox)(change, "txtNewDestination").Text = Archive
                                            ' Move rather than copy, so nothing is left under
                                            ' Specs; the saved task shows only Archive.
                                            Check(change, "optMove")
                                            Click(change, "cmdOK")
                                        End Sub
        handlers("frmVersionSettings") = Sub(versions)
                                             Check(versions, "optVersionAll")
                                             Click(versions, "cmdOK")
                                         End Sub
        handlers("frmColumnSettings") = Sub(columns)
                                            ' These choices are read back below from the saved
                                            ' column setting.
                                            Check(columns, "optColumnsAll", "chkSynchronizeCreated", "chkSynchronizeModified", "chkSynchronizeCreatedBy", "chkSynchronizeModifiedBy", "chkSynchronizeComment", "optCurrentlyLoggedOnUser")
                                            Click(columns, "cmdOK")
                                        End Sub
        ' Asked for because the wizard is told to create a schedule.
        handlers("SchedulePasswordDialog") = Sub(password)
                                                 Find(Of TextBox)(password, "txtPassword").Text = "secret"
                                                 Find(Of TextBox)(password, "txtConfirmPassword").Text = "secret"
                                                 Click(password, "cmdOK")
                                             End Sub
        ' Holds the banner of every page: one before each Next and one on the last page, seven in
        ' all.
        Dim banners As New List(Of String)
        handlers("frmLibraryExportWizard") =
            Sub(wizard)
                Dim nextPage = Sub()
                                   banners.Add(Find(Of Label)(wizard, "BannerLabel").Text)
                                   Click(wizard, "btnNext")
                               End Sub
                nextPage()
                Click(wizard, "AddButton")
                nextPage()
                Click(wizard, "ActionButton")
                nextPage()
                Click(wizard, "ActionButton")
                nextPage()
                ' Read back below as IsNewVersion with the same-user option "CheckIn".
                Check(wizard, "optCreateNewVersion", "optCUCheckIn")
                nextPage()
                Find(Of TextBox)(wizard, "txtExportTaskName").Text = taskName
                Check(wizard, "optCreateSchedule")
                Find(Of ComboBox)(wizard, "cmbScheduledTask").SelectedIndex = 1
                Check(wizard, "chkMon")
                Find(Of TextBox)(wizard, "txtRunAs").Text = Environment.UserDomainName & "\" & Environment.UserName
                nextPage()
                banners.Add(Find(Of Label)(wizard, "BannerLabel").Text)
                Click(wizard, "btnFinish")
            End Sub
        Work(Sub() Command("&New Task..."))

        ' Banners starting with "Step" are cut to 11 characters, the length of "Step 1 of 6", and
        ' any other banner counts as "Welcome", so this checks the order of the pages.
        Assert.Equal({"Welcome", "Step 1 of 6", "Step 2 of 6", "Step 3 of 6", "Step 4 of 6", "Step 5 of 6", "Step 6 of 6"}, banners.Select(Function(b) If(b.StartsWith("Step"), b.Substring(0, 11), "Welcome")).ToArray())
        Assert.Equal({taskName}, TaskNames())
        Dim saved As New ExportSettings(XPlica.modStartup.GlobalSettingsFile, taskName)
        ' The location URL is saved empty, so each item line is two spaces, nothing, then " <
        ' /Reports". The column text comes from the saved task itself, so the column choices are
        ' checked separately below.
        Assert.Equal(String.Join(vbLf, {saved.FileSetting.ToString(),
                                        Docs & " > " & Archive & " all versions True, " & saved.Items(0).DestinationLibraries(0).ColumnSetting.ToString(),
                                        "   < /Reports", "   < /Welcome.txt"}), Describe(saved))
        Dim kept As ColumnSetting = saved.Items(0).DestinationLibraries(0).ColumnSetting
        Assert.True(kept.IsExportAllColumns AndAlso kept.EnableSynchronizeComments AndAlso kept.UserNameFailureCase = ColumnSetting.UserNameFailureCaseOption.CurrentlyLoggedOnUser)
        Assert.True(saved.FileSetting.IsNewVersion AndAlso saved.FileSetting.SameUserOption = "CheckIn")
        Assert.True(ScheduleTaskSettings.IsTaskEnabled(taskName))
    End Sub

    <Fact>
    Public Sub ATaskIsEditedCopiedAndDeletedFromTheWindow()
        ' The description of the task as saved, before the wizard edits it.
        Dim before As String = Describe(SaveTask())
        ShowWindow()
        SelectTask(taskName)
        handlers("frmLibraryExportWizard") = Sub(wizard)
                                                 ' Four Nexts reach the page with the file-version
                                                 ' choices, where Overwrite replaces the version
                                                 ' setting that SaveTask stored.
                                                 For i As Integer = 1 To 4
                                                     Click(wizard, "btnNext")
                                                 Next
                                                 Check(wizard, "optOverwrite")
                                                 Click(wizard, "btnNext")
                                                 Dim name As TextBox = Find(Of TextBox)(wizard, "txtExportTaskName")
                                                 ' In edit mode the name cannot be changed.
                                                 Assert.True(name.ReadOnly AndAlso name.Text = taskName)
                                                 Check(wizard, "optRunLater")
                                                 Click(wizard, "btnFinish")
                                             End Sub
        Work(Sub() Command("&Edit..."))
        Dim edited As String = Describe(New ExportSettings(XPlica.modStartup.GlobalSettingsFile, taskName))
        Assert.NotEqual(before, edited)
        ' Describe's first line is the file setting, so a changed whole with an unchanged rest
        ' shows that the edit changed only the file setting.
        Assert.Equal(before.Substring(before.IndexOf(vbLf)), edited.Substring(edited.IndexOf(vbLf)))

        handlers("ExportTaskCopier") = Sub(copier)
                                           Find(Of TextBox)(copier, "txtDestinationName").Text = taskName & " copy"
                                           Click(copier, "cmdOK")
                                       End Sub
        Work(Sub() Command("&Copy..."))
        ' The copy is listed after the original.
        Assert.Equal({taskName, taskName & " copy"}, TaskNames())
        Assert.Equal(edited, Describe(New ExportSettings(XPlica.modStartup.GlobalSettingsFile, taskName & " copy")))

        ' The copy is selected now: delete it.
        Work(Sub() Command("&Delete"))
        Assert.Equal({taskName}, TaskNames())
        ' Value returns Nothing when no row matches, so this shows the copy's source rows were
        ' removed from the database, not only from the list.
        Assert.Null(Value("SELECT [Task Name] FROM LibrarySourceLists_ToSharePoint WHERE [Task Name] = '" & taskName & " copy'"))
    End Sub

    <Fact>
    Public Sub ARunFromTheWindowHoldsAtTheLicenceAndOneFromTheCommandLineCopiesTheVersions()
        SaveTask()
        ShowWindow()
        SelectTask(taskName)
        Work(Sub()
                 Command("&Run")
                 ' Waits up to 120 for the run to write its TaskHistory row.
                 FormDriver.WaitUntil(Function() Value("SELECT Remarks FROM TaskHistory") IsNot Nothing, 120)
             End Sub)
        Assert.Equal("EvalLimitReached", Value("SELECT Remarks FROM TaskHistory"))
        ' Only a run held at the licence copies nothing, so Archive must not have the file.
        Assert.Empty(ArchiveContents("Welcome.txt"))

        ' Lets the command-line run start more than a second after the first run, because the
        ' query below picks the newer row by ordering on Start Time.
        Threading.Thread.Sleep(1100)
        ' The path and the task name are each wrapped in quotes because both contain spaces.
        Dim start As New ProcessStartInfo("mono", """" & Path.Combine(program, "LicensedStart.exe") & """ """ & taskName & """") With {.UseShellExecute = False}
        Using run As Process = Process.Start(start)
            Assert.True(run.WaitForExit(120000))
        End Using
        Assert.Equal("Success", Value("SELECT Remarks FROM TaskHistory ORDER BY [Start Time] DESC"))
        ' Four versions arrive, oldest first: an empty first version, the two older texts kept
        ' under .sp, and the current file.
        Assert.Equal({"", SourceText(".sp/Welcome.txt.v1"), SourceText(".sp/Welcome.txt.v2"), SourceText("Welcome.txt")}, ArchiveContents("Welcome.txt"))
    End Sub

    <Fact>
    Public Sub TaskStatusListsTheRunsOfBothTypesAndRemovesOneRunAndAllRunsOfATask()
        SaveTask()
        SaveFolderTask()
        ' Two runs of each task, so each group starts with 2 items, 2 unread.
        AddRuns(taskName, "Success", FolderTask, "Success", FolderTask, "Failed", taskName, "EvalLimitReached")
        ShowWindow()
        Dim listed As New List(Of String())
        handlers("TaskHistoryViewer") = Sub(viewer)
                                            Dim grid As AxVSFlexGrid = Find(Of AxVSFlexGrid)(viewer, "TaskHistoryGrid")
                                            ' Waits until the grid holds more than two rows before
                                            ' reading it.
                                            FormDriver.WaitUntil(Function() grid.Rows > 2, 10)
                                            Check(viewer, "chkExpandAll")
                                            ' Records the first non-empty cell of every row: a
                                            ' group header such as "To folder (2 items, 2 unread)"
                                            ' or a run.
                                            listed.Add(Rows(grid).Select(Function(r) r.Split("|"c)(0)).ToArray())
                                            ' The older run of the file-system task, then every run of the SharePoint task.
                                            grid.Row = 5
                                            ClickTool(viewer, "TaskStatusTools", "Remove")
                                            listed.Add(Rows(grid).Select(Function(r) r.Split("|"c)(0)).ToArray())
                                            ' The first row starting with the SharePoint task's
                                            ' name is its group header, so Remove acts on every
                                            ' run of that task.
                                            grid.Row = Enumerable.Range(1, grid.Rows - 1).First(Function(r) grid.TextMatrix(r, 0).StartsWith(taskName))
                                            ClickTool(viewer, "TaskStatusTools", "Remove")
                                            FormDriver.WaitUntil(Function() Not Rows(grid).Any(Function(r) r.StartsWith(taskName)), 10)
                                            listed.Add(Rows(grid).Select(Function(r) r.Split("|"c)(0)).ToArray())
                                            viewer.Close()
                                        End Sub
        Work(Sub() Command("Task &Status..."))

        Assert.Equal(3, listed.Count)
        Assert.Contains(taskName & " (2 items, 2 unread)", listed(0))
        Assert.Contains(FolderTask & " (2 items, 2 unread)", listed(0))
        ' With all groups expanded, two headers and four runs make six rows.
        Assert.Equal(6, listed(0).Length)
        Assert.Contains(FolderTask & " (1 item, 1 unread)", listed(1))
        ' After both removals only the file-system group remains, and it holds one run.
        Assert.Equal({FolderTask & " (1 item, 1 unread)"}, listed(2).Where(Function(r) r.Contains("(")).ToArray())
        Assert.Equal(1, CInt(Value("SELECT COUNT(*) FROM TaskHistory")))
        Assert.Equal(FolderTask, Value("SELECT [Task Name] FROM TaskHistory"))
        ' Only the run folders have one-character names; the task-named parents are longer. One
        ' left means Remove also deleted the run folders of the removed runs.
        Assert.Equal(1, Directory.GetDirectories(Path.Combine(program, "History"), "*", SearchOption.AllDirectories).Count(Function(d) Path.GetFileName(d).Length = 1))
    End Sub

    <Fact>
    Public Sub ActivityLogViewerStepsOverRunsOfBothTypesAndMarksThemRead()
        SaveTask()
        SaveFolderTask()
        ' The SharePoint run starts at 08:00 and the file-system run at 10:00, so they sit in
        ' separate groups.
        AddRuns(taskName, "Success", FolderTask, "Failed")
        ShowWindow()
        Dim shown As New List(Of String)
        handlers("ActivityLogViewer") = Sub(viewer)
                                            Dim name As Control = Find(Of Control)(viewer, "txtTaskName")
                                            shown.Add(name.Text & "|" & Find(Of Control)(viewer, "txtRemarks").Text)
                                            Click(viewer, "cmdPrevious")
                                            shown.Add(name.Text & "|" & Find(Of Control)(viewer, "txtRemarks").Text)
                                            Click(viewer, "cmdNext")
                                            shown.Add(name.Text & "|" & Find(Of Control)(viewer, "txtRemarks").Text)
                                            viewer.Close()
                                        End Sub
        Dim headers As String() = Nothing
        handlers("TaskHistoryViewer") = Sub(viewer)
                                            Dim grid As AxVSFlexGrid = Find(Of AxVSFlexGrid)(viewer, "TaskHistoryGrid")
                                            FormDriver.WaitUntil(Function() grid.Rows > 2, 10)
                                            ' Selects a run row and opens its activity log.
                                            grid.Row = 2
                                            ClickTool(viewer, "TaskStatusTools", "View Activity Log")
                                            ' Group headers are read after viewing, once the log
                                            ' has marked the runs read.
                                            headers = Enumerable.Range(1, grid.Rows - 1).Where(Function(r) grid.IsSubtotal(r)).Select(Function(r) grid.TextMatrix(r, 0)).ToArray()
                                            viewer.Close()
                                        End Sub
        Work(Sub() Command("Task &Status..."))

        Assert.Equal(3, shown.Count)
        ' Previous then Next returns to the first run, while Previous alone shows the other one,
        ' so the viewer steps across tasks of both types.
        Assert.Equal(shown(0), shown(2))
        Assert.NotEqual(shown(0), shown(1))
        ' OrderBy on a Boolean sorts False first, so the file-system run comes before the
        ' SharePoint run whatever order they were shown in.
        Assert.Equal({FolderTask & "|Failed", taskName & "|Success"}, shown.Distinct().OrderBy(Function(s) s.StartsWith(taskName)).ToArray())
        ' Both runs count as read, including the one reached only by stepping.
        Assert.Equal(0, CInt(Value("SELECT COUNT(*) FROM TaskHistory WHERE [Unread] = TRUE")))
        ' With nothing unread, headers show only the item count.
        Assert.Equal({FolderTask & " (1 item)", taskName & " (1 item)"}.OrderBy(Function(h) h), headers.OrderBy(Function(h) h))
    End Sub

    <Fact>
    Public Sub SummaryShowsTasksOfBothTypes()
        SaveTask()
        SaveFolderTask()
        ShowWindow()
        Dim grids As New List(Of String)
        handlers("TaskSummaryViewer") = Sub(viewer)
                                            Dim grid As AxVSFlexGrid = Find(Of AxVSFlexGrid)(viewer, "ContentGrid")
                                            ' Waits until the grid has more than one row.
                                            FormDriver.WaitUntil(Function() grid.Rows > 1, 10)
                                            grids.Add(String.Join(vbLf, Rows(grid)))
                                            viewer.Close()
                                        End Sub
        ' Each task is selected before Summary, so the first grid belongs to the SharePoint task
        ' and the second to the file-system task.
        For Each name As String In {taskName, FolderTask}
            SelectTask(name)
            Work(Sub() Command("Su&mmary..."))
        Next

        Assert.Equal(2, grids.Count)
        Assert.True(grids(0).Contains(Archive), grids(0))
        Assert.Contains("Welcome.txt", grids(0))
        Assert.Contains("Reports", grids(1))
        Assert.DoesNotContain("Welcome.txt", grids(1))
    End Sub

#End Region

#Region " Rules "

    ''' <summary>
    ''' What the add-items dialog refuses: a whole library from the tree, a folder into itself or
    ''' into one of its sub-folders, an item added twice, and a Copy / Move onto the same place.
    ''' </summary>
    <Fact>
    Public Sub AddingItemsRefusesAWholeLibraryAFolderIntoItselfATwiceAddedItemAndAMoveInPlace()
        Dim add As New Pelvera.XPlica.SharePoint.LibraryExportWizard.frmAddItems
        ' The dialog is opened on its own with an empty, unsaved task, so nothing it does reaches
        ' the task list.
        add.ExportSettings = New ExportSettings(XPlica.modStartup.GlobalSettingsFile, "")
        Dim items As String() = Nothing
        handlers("frmAddItems") = Sub(form)
                                      ' Picking the library node itself, with no folder below it,
                                      ' gives the first refusal.
                                      Pick(Find(Of SPTreeView)(form, "tvSource"), Docs)
                                      Find(Of TextBox)(form, "txtDestinationURL").Text = Archive
                                      Click(form, "cmdAdd")
                                      ' In order: Reports into itself, Reports into its own
                                      ' sub-folder, then Welcome.txt into Archive twice, where
                                      ' only the second add is refused.
                                      For Each target As String In {Docs & "/Reports", Docs & "/Reports/2024", Archive, Archive}
                                          Find(Of TextBox)(form, "txtSourceURL").Text = Docs & If(target = Archive, "/Welcome.txt", "/Reports")
                                          Find(Of TextBox)(form, "txtDestinationURL").Text = target
                                          Click(form, "cmdAdd")
                                      Next
                                      Dim grid As AxVSFlexGrid = Find(Of AxVSFlexGrid)(form, "GrdDetails")
                                      items = Rows(grid)
                                      ' The location row of Archive is chosen, and Copy / Move
                                      ' then names Archive as the new destination, which gives the
                                      ' last refusal.
                                      grid.Row = Enumerable.Range(1, grid.Rows - 1).First(Function(r) grid.IsSubtotal(r) AndAlso grid.RowOutlineLevel(r) = 1)
                                      ClickTool(form, "tlbrMiddle", "Copy / &Move")
                                      ' Cancel keeps the refused items out of the task.
                                      Click(form, "cmdCancel")
                                  End Sub
        handlers("frmChangeLocation") = Sub(change)
                                            Find(Of TextBox)(change, "txtNewDestination").Text = Archive
                                            Click(change, "cmdOK")
                                            ' The change dialog is closed explicitly in case it
                                            ' stays open after refusing.
                                            change.Close()
                                        End Sub
        Work(Sub() add.ShowDialog())

        ' The first Welcome.txt add gives no message, so exactly five messages are expected; on
        ' failure the assertion shows all of them.
        Assert.True(messages.Count = 5, String.Join(vbLf, messages))
        Assert.Contains("doesn't support export of an entire library", messages(0))
        Assert.StartsWith("Cannot add 'reports' as source and destination folder are same", messages(1))
        Assert.StartsWith("Cannot add 'reports' as destination folder is a sub-folder of the source folder", messages(2))
        Assert.EndsWith("have been already added for export.", messages(3))
        Assert.StartsWith("The new destination is the selected destination", messages(4))
        ' Only one Welcome.txt row exists, so the second add was refused.
        Assert.Single(items, Function(row) row.StartsWith("/Welcome.txt"))
    End Sub

#End Region

End Class
