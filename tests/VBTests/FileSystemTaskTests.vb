Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports AxVSFlex7U
Imports Pelvera.Application.Data
Imports Pelvera.Application.Logging
Imports Pelvera.SharePoint.Browsing
Imports Pelvera.Windows.Stubs
Imports Pelvera.XPlica
Imports Pelvera.XPlica.FileSystem.Exporting
Imports Pelvera.XPlica.FileSystem.LibraryExportWizard
Imports Xunit

' Part 007's file-system tasks, worked from the main window the way a person does, with a licence
' granted, against a copy of the sample farm whose virtual server answers on port 47111 (its
' folder renamed, so that other test processes on 47101 are not disturbed).
<Collection("Process-wide state")>
Public Class FileSystemTaskTests
    Inherits FormScript
    Implements IDisposable

    ''' <summary>
    ''' Every URL below is built from this site root. Its port matches the renamed server folder
    ''' made in the constructor.
    ''' </summary>
    Private Const Site As String = "http://localhost:47111"
    Private Const Docs As String = Site & "/Shared Documents"
    Private Const Pictures As String = Site & "/Pictures"

    ''' <summary>
    ''' Everything a test creates (farm copy, export folder, error log, settings database) lives
    ''' under this per-instance folder, which Dispose deletes.
    ''' </summary>
    Private ReadOnly root As String = Path.Combine(Path.GetTempPath(), "FileSystemTaskTests-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly export As String = Path.Combine(root, "export")
    ''' <summary>
    ''' Six hex characters from a GUID keep the task name short and unlikely to clash with another
    ''' task.
    ''' </summary>
    Private ReadOnly taskName As String = "Archive " & Guid.NewGuid().ToString("N").Substring(0, 6)
    ''' <summary>
    ''' The farm variable, current directory and error-log writer are captured when the instance is
    ''' built, so Dispose can put each one back.
    ''' </summary>
    Private ReadOnly previousFarm As String = Environment.GetEnvironmentVariable("XPLICA_SHAREPOINT_FARM")
    Private ReadOnly previousDirectory As String = Environment.CurrentDirectory
    Private ReadOnly previousLog As IErrorLogWriter = ErrorLogger.ActiveErrorLogWriter
    Private ReadOnly log As IErrorLogWriter
    ''' <summary>
    ''' Set only by tests that open the main window, so Dispose checks it for Nothing.
    ''' </summary>
    Private window As XPlica.MainWindow


    Public Sub New()
        ' Walks up from the test assembly's folder until one containing
        ' stubs/SharePoint/SampleFarm is found. There is no other exit: if the walk passes the
        ' root, the path becomes Nothing and Path.Combine throws.
        Dim dir As String = Path.GetDirectoryName(New Uri(GetType(FileSystemTaskTests).Assembly.CodeBase).LocalPath)
        Do Until Directory.Exists(Path.Combine(dir, "stubs", "SharePoint", "SampleFarm"))
            dir = Path.GetDirectoryName(dir)
        Loop
        ' Tests work on a copy of the farm, so one of them can delete a folder from it without
        ' touching the sample.
        CopyFolder(Path.Combine(dir, "stubs", "SharePoint", "SampleFarm"), Path.Combine(root, "farm"))
        ' Renaming the server folder changes the port the copy answers on, to match the Site
        ' constant.
        Directory.Move(Path.Combine(root, "farm", "47101"), Path.Combine(root, "farm", "47111"))
        ' Points the program at this copy instead of the shared sample farm.
        Environment.SetEnvironmentVariable("XPLICA_SHAREPOINT_FARM", Path.Combine(root, "farm"))
        ' The settings database is created in, and later looked up in, the current directory, so
        ' it ends up under root.
        Environment.CurrentDirectory = root
        ' LogText reads root/Log/TestsErrorLog.txt, which follows from this log path and product
        ' name.
        log = ErrorLogger.CreateErrorLogWriter()
        log.ErrorLogPath = Path.Combine(root, "Log")
        log.ProductName = "Tests"
        XPlica.modStartup.CreateSettingsDatabase()
        LicenseStore.GrantLicenseForTests("Single License", "Single License", "Test licence.", "Tester", Today, 0, -1)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The order matters. TaskManagerBase.DeleteTask works on the settings database in the
        ' current directory, so it runs before that directory is restored. In tests that never
        ' saved the task, it just returns False. The log writer is closed, and the earlier one
        ' restored, before root (which holds the log) is deleted.
        If window IsNot Nothing Then window.Dispose()
        LicenseStore.RevokeLicenseForTests()
        TaskManagerBase.DeleteTask(taskName)
        ErrorLogger.CloseErrorLogWriter(log)
        ErrorLogger.ActiveErrorLogWriter = previousLog
        Environment.CurrentDirectory = previousDirectory
        Environment.SetEnvironmentVariable("XPLICA_SHAREPOINT_FARM", previousFarm)
        Directory.Delete(root, True)
    End Sub

#Region " Driving "

    ''' <summary>Selects the grid row whose RowData is the URL.</summary>
    Private Shared Sub SelectRow(ByVal form As Control, ByVal url As String)
        ' Searches only rows below the fixed header rows, and compares only RowData that is a
        ' String. A missing URL throws at once, so the test fails at the step that needed the row.
        Dim grid As AxVSFlexGrid = Find(Of AxVSFlexGrid)(form, "ContentGrid")
        For row As Integer = grid.FixedRows To grid.Rows - 1
            If TypeOf grid.RowData(row) Is String AndAlso CStr(grid.RowData(row)) = url Then
                grid.Row = row
                Return
            End If
        Next
        Throw New Exception("No row for " & url)
    End Sub

    ''' <summary>The grid's rows below the header, their cells joined by "|".</summary>
    Private Shared Function Rows(ByVal grid As AxVSFlexGrid) As String()
        ' For each row below the header, joins every column's text with "|" and trims "|" from
        ' both ends. For example, cells "", "/Reports", "", "0" become "/Reports||0".
        Return Enumerable.Range(grid.FixedRows, grid.Rows - grid.FixedRows).Select(Function(r) String.Join("|", Enumerable.Range(0, grid.Cols).Select(Function(c) grid.TextMatrix(r, c)).ToArray()).Trim("|"c)).ToArray()
    End Function

    ''' <summary>Selects in the tree the node down this path of texts from the root, reading each level.</summary>
    Private Shared Function Pick(ByVal tree As SPTreeView, ByVal ParamArray texts As String()) As SPTreeNode
        ' Starts at the first root node and selects each level before looking for the next child.
        ' Children appear only once their level has been read, hence the wait at each level.
        Dim node As TreeNode = tree.Nodes(0)
        tree.SelectedNode = node
        For Each text As String In texts
            ' A fresh variable for each pass lets the lambda given to WaitUntil refer to this
            ' level's node.
            Dim parent As TreeNode = node
            FormDriver.WaitUntil(Function() parent.Nodes.Cast(Of TreeNode)().Any(Function(n) n.Text = text), 10)
            node = parent.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = text)
            tree.SelectedNode = node
        Next
        ' The cast assumes every node in this tree is an SPTreeNode.
        Return CType(node, SPTreeNode)
    End Function

    Private Shared Sub ChooseFileSystemTask(ByVal selector As Form)
        Dim view As ListView = Find(Of ListView)(selector, "TaskView")
        ' Index 1, the second kind listed, is the file-system export that these tests use. It is
        ' focused and selected before OK is clicked.
        view.FocusedItem = view.Items(1)
        view.Items(1).Selected = True
        Click(selector, "cmdOK")
    End Sub

    Private Sub ShowWindow()
        window = New XPlica.MainWindow
        window.Show()
    End Sub

    Private Sub Command(ByVal text As String)
        ' Looks through the items of every top-level menu for exactly one with this text,
        ' including its "&" mnemonic. Single throws if the text is missing or appears twice.
        window.Menu.MenuItems.Cast(Of MenuItem)().SelectMany(Function(m) m.MenuItems.Cast(Of MenuItem)()).Single(Function(m) m.Text = text).PerformClick()
    End Sub

    Private Sub SelectTask(ByVal name As String)
        Dim list As ListView = Find(Of ListView)(window, "lvwTasks")
        For Each item As ListViewItem In list.Items
            ' Selects only the item with exactly this name and clears every other selection.
            item.Selected = (item.Text = name)
        Next
    End Sub

    Private Function TaskNames() As String()
        Return Find(Of ListView)(window, "lvwTasks").Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray()
    End Function

    ''' <summary>Clicks Next until the wizard offers Finish, then clicks Finish; "Run later" on the way if asked.</summary>
    Private Shared Sub NextToFinish(ByVal wizard As Form, Optional ByVal runLater As Boolean = False)
        ' At most seven Next clicks, stopping as soon as Finish is enabled. When runLater is True,
        ' optRunLater is checked on any page that has it, so Finish does not run the task.
        For i As Integer = 1 To 7
            If Find(Of Button)(wizard, "btnFinish").Enabled Then Exit For
            If runLater AndAlso wizard.Controls.Find("optRunLater", True).Length > 0 Then Find(Of RadioButton)(wizard, "optRunLater").Checked = True
            Click(wizard, "btnNext")
        Next
        Click(wizard, "btnFinish")
    End Sub

    ''' <summary>
    ''' A task saved through the wizard's model: the whole Pictures library, the folder Reports of
    ''' Shared Documents and its file Welcome.txt with all versions into "Old", metadata of all
    ''' columns in CSV files, everything below export/ in folders named after the libraries;
    ''' scheduled daily if asked.
    ''' </summary>
    Private Sub SaveTask(Optional ByVal scheduled As Boolean = False)
        ' Builds the task straight through WizardModel, without the UI, so most tests start from
        ' the same known saved task.
        Dim model As New WizardModel(XPlica.modStartup.GlobalSettingsFile)
        model.ExportTaskName = taskName
        If scheduled Then
            model.ScheduleSettings.EnableSchedule = True
            model.ScheduleSettings.UserName = "HOST\tester"
            model.ScheduleSettings.Password = "secret"
            model.ScheduleSettings.ScheduleRunType = ScheduleTaskRunType.Daily
            model.ScheduleSettings.StartTime = "06:30"
        End If
        ' Each pair is the library URL followed by the source URL. For Pictures the two are equal,
        ' which stands for the whole library.
        For Each source As String() In {New String() {Pictures, Pictures}, New String() {Docs, Docs & "/Reports"}, New String() {Docs, Docs & "/Welcome.txt"}}
            model.ExportSources.Add(New ExportSource(source(0), source(1)))
            Dim item As New LibrarySourceListItem With {.LibraryUrl = source(0), .SourceUrl = source(1), .VersionType = ExportVersionType.LatestVersion, .VersionFolderName = ""}
            ' Only the .txt source exports all versions into folders named Old; the other sources
            ' keep the latest version.
            If source(1).EndsWith(".txt") Then
                item.VersionType = ExportVersionType.AllVersions
                item.VersionFolderName = "Old"
            End If
            ' Items are keyed by source URL and libraries by library URL. The two Shared Documents
            ' sources therefore share one library entry, which the second pass overwrites with the
            ' same settings.
            model.ExportSourceItems(source(1)) = item
            model.ExportSourceLists(source(0)) = New LibrarySourceList With {.LibraryUrl = source(0), .MetadataFileType = MetadataFileType.CSV, .MetadataColumnType = MetadataColumnType.AllColumns, .DestinationPath = export, .CreateParentFolder = True}
        Next
        model.SaveExportSources()
    End Sub

    ''' <summary>One value of the settings database, or Nothing.</summary>
    Private Shared Function Value(ByVal sql As String) As Object
        ' Opens a separate connection for each query, and the Finally closes it even when the
        ' query throws.
        Dim connection As New AdoConnection(XPlica.modStartup.GlobalSettingsFile)
        connection.Open()
        Try
            Dim rs As New AdoRecordset(connection)
            rs.Open(sql)
            ' Gives the first column of the first row, or Nothing when there is no row.
            ' DeletingATaskRemovesItWithItsSettings uses that to check the tables are empty.
            Value = If(rs.EOF, Nothing, rs.Fields(0))
            rs.Close()
        Finally
            connection.Close()
        End Try
    End Function

    ''' <summary>What the program wrote to its error log.</summary>
    Private Function LogText() As String
        Dim file As String = Path.Combine(root, "Log", "TestsErrorLog.txt")
        ' A missing log file reads as "", so a test can assert "" to mean that nothing was logged.
        Return If(System.IO.File.Exists(file), System.IO.File.ReadAllText(file), "")
    End Function

#End Region

    <Fact>
    Public Sub CreatingATaskTakesItThroughTheSevenWizardStepsIntoTheList()
        ShowWindow()
        ' handlers, keyed by form name, say what to do with each form the command opens. Each
        ' lambda drives that form like a user would.
        handlers("TaskSelector") = AddressOf ChooseFileSystemTask
        handlers("SourceEntryDialog") = Sub(dialog)
                                            Dim tree As SPTreeView = Find(Of SPTreeView)(dialog, "ExplorerView")
                                            tree.Focus()
                                            ' The sources picked are the whole Pictures library,
                                            ' the Reports folder, and Welcome.txt selected in the
                                            ' file list of Shared Documents.
                                            Pick(tree, Site & "/", "Team Site", "Pictures")
                                            ClickTool(dialog, "EntryViewTools", "Add Source")
                                            Pick(tree, Site & "/", "Team Site", "Shared Documents", "Reports")
                                            ClickTool(dialog, "EntryViewTools", "Add Source")
                                            Pick(tree, Site & "/", "Team Site", "Shared Documents")
                                            Dim files As SPListView = Find(Of SPListView)(dialog, "ContentView")
                                            files.Focus()
                                            files.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = "Welcome.txt").Selected = True
                                            ClickTool(dialog, "EntryViewTools", "Add Source")
                                            Click(dialog, "cmdOK")
                                        End Sub
        handlers("VersionEntryDialog") = Sub(dialog)
                                             ' Applies to the row selected before ActionButton,
                                             ' Welcome.txt: all versions into folders named Old.
                                             Find(Of RadioButton)(dialog, "optAllVersions").Checked = True
                                             Find(Of TextBox)(dialog, "txtVersionFolderName").Text = "Old"
                                             Click(dialog, "cmdOK")
                                         End Sub
        handlers("MetadataEntryDialog") = Sub(dialog)
                                              ' Waits for the column list to fill before choosing
                                              ' XLS and custom columns. The synchronise box is
                                              ' later read back as SynchronizeModifiedDate.
                                              FormDriver.WaitUntil(Function() Find(Of CheckedListBox)(dialog, "lstMetadataColumns").Items.Count > 0, 10)
                                              Find(Of RadioButton)(dialog, "optXLS").Checked = True
                                              Find(Of RadioButton)(dialog, "optCustomColumns").Checked = True
                                              Find(Of CheckBox)(dialog, "chkSynchronizeModified").Checked = True
                                              Click(dialog, "cmdOK")
                                          End Sub
        handlers("ApplyOptionDialog") = Sub(dialog)
                                            ' Opened by cmdApplyTo in the destination dialog
                                            ' below. Checking all applies the destination to the
                                            ' other library as well, which is asserted later.
                                            Find(Of CheckBox)(dialog, "chkSelectAll").Checked = True
                                            Click(dialog, "cmdOK")
                                        End Sub
        handlers("DestinationEntryDialog") = Sub(dialog)
                                                 Find(Of TextBox)(dialog, "txtDestinationPath").Text = export
                                                 Find(Of CheckBox)(dialog, "chkCreateParentFolder").Checked = True
                                                 Click(dialog, "cmdApplyTo")
                                                 Click(dialog, "cmdOK")
                                             End Sub
        handlers("SchedulePasswordDialog") = Sub(dialog)
                                                 Find(Of TextBox)(dialog, "txtPassword").Text = "secret"
                                                 Find(Of TextBox)(dialog, "txtConfirmPassword").Text = "secret"
                                                 Click(dialog, "cmdOK")
                                             End Sub
        Dim banners As New List(Of String)
        ' Records the banner after each Next, so banners lists every step reached, in order.
        Dim nextStep As Action(Of Form) = Sub(wizard)
                                              Click(wizard, "btnNext")
                                              banners.Add(Find(Of Label)(wizard, "BannerLabel").Text)
                                          End Sub
        handlers("WizardContainer") = Sub(wizard)
                                          ' Chooses both files and metadata, then works through
                                          ' the steps. Step 1 opens the source dialog with
                                          ' AddButton. ActionButton then opens the version dialog
                                          ' for Welcome.txt, then the metadata and destination
                                          ' dialogs for Shared Documents. Step 5 takes the name
                                          ' and schedule, whose password the
                                          ' SchedulePasswordDialog supplies.
                                          Find(Of RadioButton)(wizard, "optPhysicalAndMetadata").Checked = True
                                          nextStep(wizard)
                                          Click(wizard, "AddButton")
                                          nextStep(wizard)
                                          SelectRow(wizard, Docs & "/Welcome.txt")
                                          Click(wizard, "ActionButton")
                                          nextStep(wizard)
                                          SelectRow(wizard, Docs)
                                          Click(wizard, "ActionButton")
                                          nextStep(wizard)
                                          SelectRow(wizard, Docs)
                                          Click(wizard, "ActionButton")
                                          nextStep(wizard)
                                          Find(Of TextBox)(wizard, "txtExportTaskName").Text = taskName
                                          Find(Of RadioButton)(wizard, "optCreateSchedule").Checked = True
                                          ' Entry 1 of the list, with Monday ticked, is saved as a
                                          ' weekly schedule, as asserted below.
                                          Find(Of ComboBox)(wizard, "cmbScheduledTask").SelectedIndex = 1
                                          Find(Of CheckBox)(wizard, "chkMon").Checked = True
                                          Find(Of TextBox)(wizard, "txtRunAs").Text = "HOST\tester"
                                          nextStep(wizard)
                                          Click(wizard, "btnFinish")
                                      End Sub
        ' Every handler above runs inside this single menu command, answering the forms it opens.
        Work(Sub() Command("&New Task..."))

        ' Six Next clicks produce six banners, the summary page included.
        Assert.Equal({"Step 1 of 6: Select items", "Step 2 of 6: Select file versions", "Step 3 of 6: Specify metadata options", _
                      "Step 4 of 6: Specify destination path", "Step 5 of 6: Enter task name", "Step 6 of 6: View summary"}, banners.ToArray())
        Assert.Equal({taskName}, TaskNames())
        Assert.Equal("Export to File System", Find(Of ListView)(window, "lvwTasks").Items(0).SubItems(1).Text)
        Dim model As New WizardModel(XPlica.modStartup.GlobalSettingsFile)
        model.ExportTaskName = taskName
        model.LoadExportSources()
        ' And on two Booleans is True only when both options were saved.
        Assert.True(model.ExportPhysicalFile And model.CreateMetadataFile)
        ' The keys are sorted ordinally, so the comparison does not depend on the order of the
        ' collection.
        Assert.Equal({Pictures, Docs & "/Reports", Docs & "/Welcome.txt"}, model.ExportSourceItems.Keys.Cast(Of String)().OrderBy(Function(k) k, StringComparer.Ordinal).ToArray())
        Dim welcome As LibrarySourceListItem = CType(model.ExportSourceItems(Docs & "/Welcome.txt"), LibrarySourceListItem)
        Assert.Equal(ExportVersionType.AllVersions, welcome.VersionType)
        Assert.Equal("Old", welcome.VersionFolderName)
        Dim library As LibrarySourceList = CType(model.ExportSourceLists(Docs), LibrarySourceList)
        Assert.Equal(MetadataFileType.XLS, library.MetadataFileType)
        Assert.Equal(MetadataColumnType.CustomColumns, library.MetadataColumnType)
        Assert.True(library.SynchronizeModifiedDate)
        ' The destination was applied to the other library too.
        For Each url As String In {Docs, Pictures}
            Assert.Equal(export, CType(model.ExportSourceLists(url), LibrarySourceList).DestinationPath)
        Next
        Assert.True(model.ScheduleSettings.EnableSchedule)
        Assert.Equal(ScheduleTaskRunType.Weekly, model.ScheduleSettings.ScheduleRunType)
        Assert.Equal("HOST\tester", model.ScheduleSettings.UserName)
        Assert.True(ScheduleTaskSettings.IsTaskExists(taskName, True))
        ' No message box text was collected, so no warning or error was shown along the way.
        Assert.Empty(messages)
    End Sub

    <Fact>
    Public Sub RunningATaskExportsFilesVersionsAndMetadataAndWritesItsHistory()
        ' The task is saved without a schedule and then run from the main window.
        SaveTask()
        ShowWindow()
        SelectTask(taskName)
        Work(Sub()
                 Command("&Run")
                 ' The run is over once RunPanel is hidden; WaitUntil allows it up to 60.
                 FormDriver.WaitUntil(Function() Not Find(Of Panel)(window, "RunPanel").Visible, 60)
             End Sub)

        ' The whole library, the folder with its sub-folder and the file's three versions in
        ' folders named Old<version>; one metadata file per library beside its folder.
        Dim files As String() = Directory.GetFiles(export, "*", SearchOption.AllDirectories).Select(Function(f) f.Substring(export.Length + 1)).OrderBy(Function(f) f, StringComparer.Ordinal).ToArray()
        Assert.Equal({"Pictures.CSV", "Pictures/diagram.svg", "Shared Documents.CSV", "Shared Documents/Old1/Welcome.txt", "Shared Documents/Old2/Welcome.txt", _
                      "Shared Documents/Old3/Welcome.txt", "Shared Documents/Reports/2024/q1.txt", "Shared Documents/Reports/Summary.txt"}, files)
        Dim farmDocs As String = Path.Combine(root, "farm", "47111", "Shared Documents")
        ' The first version is compared with the farm's stored v1 file and the third with the
        ' current file, so Old1 to Old3 run from oldest to newest.
        Assert.Equal(File.ReadAllText(Path.Combine(farmDocs, ".sp", "Welcome.txt.v1")), File.ReadAllText(Path.Combine(export, "Shared Documents", "Old1", "Welcome.txt")))
        Assert.Equal(File.ReadAllText(Path.Combine(farmDocs, "Welcome.txt")), File.ReadAllText(Path.Combine(export, "Shared Documents", "Old3", "Welcome.txt")))
        Dim metadata As String = File.ReadAllText(Path.Combine(export, "Shared Documents.CSV"))
        ' The metadata file begins with quoted column headers and lists both the file in the
        ' Reports sub-folder and Welcome.txt.
        Assert.StartsWith("""Source URL"",""Destination Path"",""Version ID"",""Amount""", metadata)
        Assert.Contains("""" & Docs & "/Reports/2024/q1.txt"",", metadata)
        Assert.Contains("""" & Docs & "/Welcome.txt"",", metadata)

        Assert.Equal("Task '" & taskName & "': Success", Find(Of StatusBar)(window, "sbStatus").Text)
        Assert.Equal("Success", Value("SELECT Remarks FROM TaskHistory WHERE [Task Name] = '" & taskName & "'"))
        ' Backslashes become slashes, so the stored path can be combined and opened on this
        ' platform.
        Dim activityFolder As String = CStr(Value("SELECT [Activity Log Path] FROM TaskHistory")).Replace("\", "/")
        For Each name As String In {"ActivityLog.mdb", "MetadataActivityLog.csv", "ActivityErrors.csv"}
            Assert.True(File.Exists(Path.Combine(activityFolder, name)), name)
        Next
        ' Each exported version is logged with its version ID.
        Dim logged As String() = File.ReadAllLines(Path.Combine(activityFolder, "DetailedActivityLog.csv"))
        ' Field index 5 of each Welcome.txt line, with its quotes trimmed, holds the version ID:
        ' 1, 2 and 3.
        Assert.Equal({"1", "2", "3"}, logged.Where(Function(l) l.Contains("/Welcome.txt")).Select(Function(l) l.Split(","c)(5).Trim(""""c)).ToArray())
        ' An empty error log shows the run wrote no errors there.
        Assert.Equal("", LogText())
    End Sub

    <Fact>
    Public Sub ActivityLogShowsTheRunOnItsSummaryErrorsDetailsAndSettingsPages()
        SaveTask()
        ' The folder went away after the task was made: its item fails, the others are exported.
        Directory.Delete(Path.Combine(root, "farm", "47111", "Shared Documents", "Reports"), True)
        ' Runs the task directly with a TaskRunner on this log, before the window opens, so its
        ' history row exists when the viewer loads.
        XPlica.MainWindow.RunTask(New TaskRunner(log), taskName)
        ShowWindow()

        Dim pages As New Dictionary(Of String, String())
        handlers("TaskHistoryViewer") = Sub(viewer)
                                            Dim grid As AxVSFlexGrid = Find(Of AxVSFlexGrid)(viewer, "TaskHistoryGrid")
                                            ' Waits until the grid has more than two rows, then
                                            ' picks the first row that is not a subtotal, which is
                                            ' a run rather than a grouping line.
                                            FormDriver.WaitUntil(Function() grid.Rows > 2, 10)
                                            grid.Row = Enumerable.Range(grid.FixedRows, grid.Rows - grid.FixedRows).First(Function(r) Not grid.IsSubtotal(r))
                                            ' Opens the activity log for that run; the handler
                                            ' below reads it before this viewer closes.
                                            ClickTool(viewer, "TaskStatusTools", "View Activity Log")
                                            viewer.Close()
                                        End Sub
        handlers("ActivityLogViewer") = Sub(viewer)
                                            Dim tabs As TabControl = Find(Of TabControl)(viewer, "TaskActivityPageContainer")
                                            ' Selects each tab before reading it, and stores its
                                            ' grid rows under the tab's text.
                                            For i As Integer = 0 To tabs.TabPages.Count - 1
                                                tabs.SelectedIndex = i
                                                pages(tabs.TabPages(i).Text) = Rows(CType(tabs.TabPages(i).Controls(0), ActivityGridPageView).ContentGrid)
                                            Next
                                            viewer.Close()
                                        End Sub
        Work(Sub() Command("Task &Status..."))

        Assert.Equal({"Summary", "Errors", "Details", "Task Settings"}, pages.Keys.ToArray())
        Assert.Contains(Pictures & "|" & export & "|Completed", pages("Summary"))
        Assert.Contains("Versions exported|2", pages("Summary"))
        Assert.Contains("Errors|1", pages("Summary"))
        ' The Errors page shows the library and destination, then the failed Reports entry with
        ' its message.
        Assert.Equal({Docs & "|" & export, "/Reports||0|An error occurred while connecting to source library."}, pages("Errors"))
        ' Details lists each library with its destination, then its items. Reports carries the
        ' connection error, while each exported version gets its own line.
        Assert.Equal({Pictures & "|" & export, "\Pictures|||Folder already exists", "/diagram.svg", "Version 1|\Pictures\diagram.svg|1||File exported successfully", _
                      Docs & "|" & export, "/Reports||||An error occurred while connecting to source library.", "/Welcome.txt", _
                      "Version 1|\Shared Documents\Old1\Welcome.txt|1||File exported successfully", "Version 2|\Shared Documents\Old2\Welcome.txt|1||File exported successfully", _
                      "Version 3|\Shared Documents\Old3\Welcome.txt|1||File exported successfully"}, pages("Details"))
        Assert.Contains("/Welcome.txt|All versions|Old", pages("Task Settings"))
        Assert.Contains("Destination Path|" & export, pages("Task Settings"))
    End Sub

    <Fact>
    Public Sub EditingATaskOpensTheWizardOnItsSettingsAndSavesTheChange()
        SaveTask()
        ShowWindow()
        SelectTask(taskName)
        Dim sources As String() = Nothing
        Dim nameLocked As Boolean
        handlers("WizardContainer") = Sub(wizard)
                                          ' Physical files only turns metadata off, so no
                                          ' Pictures.CSV is written and CreateMetadataFile reads
                                          ' back False.
                                          Find(Of RadioButton)(wizard, "optPhysicalOnly").Checked = True
                                          Click(wizard, "btnNext")
                                          ' The item grid on step 1 is read before moving on: each
                                          ' library row is followed by the rows of its items.
                                          sources = Rows(Find(Of AxVSFlexGrid)(wizard, "ContentGrid"))
                                          ' Four more Next clicks reach the task name step, where
                                          ' the name box must be read-only while editing.
                                          For i As Integer = 1 To 4
                                              Click(wizard, "btnNext")
                                          Next
                                          nameLocked = Find(Of TextBox)(wizard, "txtExportTaskName").ReadOnly
                                          ' Without runLater, the option to run on Finish stays as
                                          ' it was, so the edited task runs.
                                          NextToFinish(wizard)
                                      End Sub
        Work(Sub()
                 Command("&Edit...")
                 FormDriver.WaitUntil(Function() Not Find(Of Panel)(window, "RunPanel").Visible, 60)
             End Sub)

        ' "Run task upon clicking Finish button" was left checked: the edited task ran, without metadata.
        Assert.True(File.Exists(Path.Combine(export, "Pictures", "diagram.svg")))
        Assert.False(File.Exists(Path.Combine(export, "Pictures.CSV")))
        Assert.Equal("Success", Value("SELECT Remarks FROM TaskHistory WHERE [Task Name] = '" & taskName & "'"))
        ' The whole library shows as "All files and folders", and the Shared Documents items show
        ' relative to their library.
        Assert.Equal({Pictures, "All files and folders", Docs, "/Reports", "/Welcome.txt"}, sources)
        Assert.True(nameLocked)
        Assert.Equal({taskName}, TaskNames())
        Dim model As New WizardModel(XPlica.modStartup.GlobalSettingsFile)
        model.ExportTaskName = taskName
        model.LoadExportSources()
        Assert.True(model.ExportPhysicalFile)
        Assert.False(model.CreateMetadataFile)
        ' All three sources are still saved after the edit.
        Assert.Equal(3, model.ExportSourceItems.Count)
    End Sub

    <Fact>
    Public Sub CopyingATaskSavesItsSettingsUnderTheNewName()
        SaveTask()
        ShowWindow()
        SelectTask(taskName)
        handlers("ExportTaskCopier") = Sub(copier)
                                           Find(Of TextBox)(copier, "txtDestinationName").Text = taskName & " copy"
                                           Click(copier, "cmdOK")
                                       End Sub
        Work(Sub() Command("&Copy..."))

        Assert.Equal({taskName, taskName & " copy"}, TaskNames())
        ' The new copy is the selected item once the command finishes.
        Assert.Equal(taskName & " copy", Find(Of ListView)(window, "lvwTasks").SelectedItems(0).Text)
        Dim copy As New WizardModel(XPlica.modStartup.GlobalSettingsFile)
        copy.ExportTaskName = taskName & " copy"
        copy.LoadExportSources()
        Assert.Equal({Pictures, Docs & "/Reports", Docs & "/Welcome.txt"}, copy.ExportSourceItems.Keys.Cast(Of String)().OrderBy(Function(k) k, StringComparer.Ordinal).ToArray())
        Assert.Equal("Old", CType(copy.ExportSourceItems(Docs & "/Welcome.txt"), LibrarySourceListItem).VersionFolderName)
        ' The copy keeps the original's version folder and destination.
        Assert.Equal(export, CType(copy.ExportSourceLists(Pictures), LibrarySourceList).DestinationPath)
    End Sub

    <Fact>
    Public Sub SelectingATaskShowsItsSourcesPropertiesAndSummary()
        ' Saved with the daily 06:30 schedule, which the Schedule property then describes.
        SaveTask(True)
        ShowWindow()
        SelectTask(taskName)
        Dim summary As String() = Nothing
        handlers("TaskSummaryViewer") = Sub(viewer)
                                            summary = Rows(Find(Of AxVSFlexGrid)(viewer, "ContentGrid"))
                                            viewer.Close()
                                        End Sub
        Work(Sub() Command("Su&mmary..."))

        ' The details grid of the main window and the summary viewer must show the same rows.
        Dim details As String() = Rows(Find(Of AxVSFlexGrid)(window, "DetailsGrid"))
        Dim properties As String() = Find(Of ListView)(window, "lvwProperties").Items.Cast(Of ListViewItem)().Select(Function(i) i.Text & "=" & i.SubItems(1).Text).ToArray()
        ' First six rows: the library, a header, the whole-library row with latest version only,
        ' the settings heading, another header, and the destination.
        Assert.Equal({Pictures, "Versions|Version Folder", "All files and folders|Latest version only", "Settings", "Property|Value", "Destination Path|" & export}, details.Take(6).ToArray())
        Assert.Contains("/Welcome.txt|All versions|Old", details)
        Assert.Equal(details, summary)
        ' The start date is today in the current culture's short date format.
        Assert.Equal({"Export Option=Export both physical files and metadata", "File Settings=Overwrite files if it already exists in the destination location", _
                      "Schedule=At 06:30 every day, starting " & Today.ToShortDateString()}, properties.Take(3).ToArray())
        ' Only the names of the last three properties are compared, not their values.
        Assert.Equal({"Next Run Time", "Last Run Time", "Last Run Status"}, properties.Skip(3).Select(Function(p) p.Split("="c)(0)).ToArray())
    End Sub

    <Fact>
    Public Sub DeletingATaskRemovesItWithItsSettings()
        SaveTask()
        ShowWindow()
        SelectTask(taskName)
        Work(Sub() Command("&Delete"))

        ' The only message is the confirmation question; the deletion then went ahead.
        Assert.Equal({"Delete the task '" & taskName & "'?"}, messages.ToArray())
        Assert.Empty(TaskNames())
        ' Only one task was saved, so any row left in these four tables would belong to the
        ' deleted task. Value returns Nothing for no row.
        For Each table As String In {"Tasks", "ExportSources_ToFileSystem", "LibrarySourceLists_ToFileSystem", "LibrarySourceItems_ToFileSystem"}
            Assert.Null(Value("SELECT [Task Name] FROM " & table))
        Next
    End Sub

    <Fact>
    Public Sub TaskNameStepRefusesEmptyLongDottedTakenAndInvalidNames()
        ' The saved task supplies an existing name for the wizard to refuse.
        SaveTask()
        ShowWindow()
        handlers("TaskSelector") = AddressOf ChooseFileSystemTask
        handlers("SourceEntryDialog") = Sub(dialog)
                                            Pick(Find(Of SPTreeView)(dialog, "ExplorerView"), Site & "/", "Team Site", "Pictures")
                                            ClickTool(dialog, "EntryViewTools", "Add Source")
                                            Click(dialog, "cmdOK")
                                        End Sub
        Dim refused As New List(Of String)
        handlers("WizardContainer") = Sub(wizard)
                                          ' The first Next leaves the opening page and AddButton
                                          ' adds Pictures. Four more Next clicks reach the name
                                          ' step.
                                          Click(wizard, "btnNext")
                                          Click(wizard, "AddButton")
                                          For i As Integer = 1 To 4
                                              Click(wizard, "btnNext")
                                          Next
                                          Dim name As TextBox = Find(Of TextBox)(wizard, "txtExportTaskName")
                                          ' A blank name only disables Next, with no message, and
                                          ' is recorded as "False".
                                          name.Text = "   "
                                          refused.Add(Find(Of Button)(wizard, "btnNext").Enabled.ToString())
                                          ' Each refused name keeps the wizard on step 5 and shows
                                          ' one message. The upper-cased existing name shows that
                                          ' taken names are compared regardless of case.
                                          For Each text As String In {New String("a"c, 101), "..", ".hidden", taskName.ToUpper(), "a/b"}
                                              name.Text = text
                                              Click(wizard, "btnNext")
                                              refused.Add(Find(Of Label)(wizard, "BannerLabel").Text)
                                          Next
                                          ' Cancel asks for confirmation, which is the last
                                          ' message; the list still holds only the saved task.
                                          Click(wizard, "btnCancel")
                                      End Sub
        Work(Sub() Command("&New Task..."))

        Assert.Equal({"False"}.Concat(Enumerable.Repeat("Step 5 of 6: Enter task name", 5)).ToArray(), refused.ToArray())
        Assert.Equal({"Task name cannot exceed 100 characters.", "Task name cannot be '.' or '..'", "Task name should not start with '.'", _
                      "A task with name '" & taskName.ToUpper() & "' already exists." & vbCrLf & vbCrLf & "Enter a different task name.", _
                      "The task name cannot contain any of the following characters:" & vbCrLf & vbTab & " \ / : * ? "" < > |", _
                      "Are you sure you want to close this wizard?"}, messages.ToArray())
        Assert.Equal({taskName}, TaskNames())
    End Sub

    <Fact>
    Public Sub VersionDialogRefusesZeroOrReversedRangesAndBadFolderNames()
        Using dialog As New Dialogs.VersionEntryDialog
            dialog.Show()
            Find(Of RadioButton)(dialog, "optSpecificVersions").Checked = True
            Dim ok As Button = Find(Of Button)(dialog, "cmdOK")
            ' With specific versions chosen and no folder name typed, OK is disabled.
            Dim okWithoutFolder As Boolean = ok.Enabled
            ' Each case breaks one rule: a start of 0, an end below the start, a 51-character
            ' folder name (50 is the limit), and a colon in the folder name. In every case
            ' DialogResult stays None.
            For Each values As String() In {New String() {"0", "2", "Range"}, New String() {"3", "2", "Range"}, New String() {"1", "2", New String("r"c, 51)}, New String() {"1", "2", "a:b"}}
                Find(Of TextBox)(dialog, "txtVersionNoStart").Text = values(0)
                Find(Of TextBox)(dialog, "txtVersionNoEnd").Text = values(1)
                Find(Of TextBox)(dialog, "txtVersionFolderName").Text = values(2)
                Work(Sub() ok.PerformClick())
                Assert.Equal(DialogResult.None, dialog.DialogResult)
            Next
            Find(Of TextBox)(dialog, "txtVersionFolderName").Text = "Range"
            ' A range of 1 to 2 with the folder "Range" passes, setting DialogResult to OK and the
            ' version type and IDs.
            ok.PerformClick()

            Assert.False(okWithoutFolder)
            Assert.Equal({"Version number cannot be zero", "End version range must be greater than Start version range", "Version folder name cannot exceed 50 characters.", _
                          "The version folder name cannot contain any of the following characters:" & vbCrLf & vbTab & " \ / : * ? "" < > |"}, messages.ToArray())
            Assert.Equal(DialogResult.OK, dialog.DialogResult)
            Assert.Equal(ExportVersionType.SpecificVersions, dialog.VersionType)
            Assert.Equal({1, 2}, {dialog.StartingVersionID, dialog.EndingVersionID})
        End Using
    End Sub

    <Fact>
    Public Sub ApplyToGivesTheEditedVersionSettingToTheCheckedItemsOnly()
        SaveTask()
        ShowWindow()
        SelectTask(taskName)
        Dim offered As String() = Nothing
        handlers("ApplyOptionDialog") = Sub(dialog)
                                            Dim urls As ListView = Find(Of ListView)(dialog, "ContentView")
                                            offered = urls.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).OrderBy(Function(t) t, StringComparer.Ordinal).ToArray()
                                            ' The dialog lists the task's other items; only
                                            ' Pictures is checked.
                                            urls.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = Pictures).Checked = True
                                            Click(dialog, "cmdOK")
                                        End Sub
        handlers("VersionEntryDialog") = Sub(dialog)
                                             Find(Of RadioButton)(dialog, "optSpecificVersions").Checked = True
                                             Find(Of TextBox)(dialog, "txtVersionNoStart").Text = "1"
                                             Find(Of TextBox)(dialog, "txtVersionNoEnd").Text = "2"
                                             Find(Of TextBox)(dialog, "txtVersionFolderName").Text = "Range"
                                             ' cmdApplyTo opens the ApplyOptionDialog before OK
                                             ' closes this dialog.
                                             Click(dialog, "cmdApplyTo")
                                             Click(dialog, "cmdOK")
                                         End Sub
        handlers("WizardContainer") = Sub(wizard)
                                          ' Two Next clicks reach the version step, where
                                          ' ActionButton opens the version dialog for the selected
                                          ' Reports row.
                                          Click(wizard, "btnNext")
                                          Click(wizard, "btnNext")
                                          SelectRow(wizard, Docs & "/Reports")
                                          Click(wizard, "ActionButton")
                                          ' runLater keeps the edited task from running when
                                          ' Finish is clicked.
                                          NextToFinish(wizard, True)
                                      End Sub
        Work(Sub() Command("&Edit..."))

        ' Offered: the task's other items.
        Assert.Equal({Pictures, Docs & "/Welcome.txt"}, offered)
        Dim model As New WizardModel(XPlica.modStartup.GlobalSettingsFile)
        model.ExportTaskName = taskName
        model.LoadExportSources()
        For Each url As String In {Pictures, Docs & "/Reports"}
            Dim item As LibrarySourceListItem = CType(model.ExportSourceItems(url), LibrarySourceListItem)
            ' Reports and the checked Pictures both get versions 1 to 2 into Range. Welcome.txt
            ' was not checked, so it keeps all versions in Old.
            Assert.Equal("SpecificVersions 1 2 Range", String.Join(" ", item.VersionType, item.StartingVersionID, item.EndingVersionID, item.VersionFolderName))
        Next
        Dim welcome As LibrarySourceListItem = CType(model.ExportSourceItems(Docs & "/Welcome.txt"), LibrarySourceListItem)
        Assert.Equal("AllVersions Old", String.Join(" ", welcome.VersionType, welcome.VersionFolderName))
    End Sub

    <Fact>
    Public Sub SourceDialogSwapsFolderAndWholeLibraryEntriesWhenTheUserAgrees()
        Dim entries As New List(Of String)
        ' The test shows this dialog itself, so its handler only refreshes it.
        handlers("SourceEntryDialog") = Sub(dialog) dialog.Refresh()
        Using dialog As New Dialogs.SourceEntryDialog
            Work(Sub()
                     dialog.Show()
                     Dim tree As SPTreeView = Find(Of SPTreeView)(dialog, "ExplorerView")
                     ' Adds Reports, then the whole library, then Reports again. Each addition
                     ' replaces the other kind of entry, leaving one entry each time and one
                     ' message per swap.
                     For Each path As String() In {New String() {"Shared Documents", "Reports"}, New String() {"Shared Documents"}, New String() {"Shared Documents", "Reports"}}
                         Pick(tree, {Site & "/", "Team Site"}.Concat(path).ToArray())
                         ClickTool(dialog, "EntryViewTools", "Add Source")
                         entries.Add(String.Join(", ", dialog.ExportSourceEntryList.Cast(Of ExportSource)().Select(Function(e) e.SourceUrl).ToArray()))
                     Next
                 End Sub)
        End Using

        Assert.Equal({Docs & "/Reports", Docs, Docs & "/Reports"}, entries.ToArray())
        Assert.Equal(2, messages.Count)
        Assert.StartsWith("Folders / files added for export from this library will be removed", messages(0))
        Assert.StartsWith("The selected folder / file is already added for export as the entire library", messages(1))
    End Sub

    <Fact>
    Public Sub DestinationAndMetadataDialogsRefuseARelativePathAndNoSelectedColumn()
        Using destination As New Dialogs.DestinationEntryDialog
            destination.Show()
            ' Both an empty path and the relative "export" are refused, giving "Enter export path"
            ' and "Invalid path".
            For Each folder As String In {"", "export"}
                Find(Of TextBox)(destination, "txtDestinationPath").Text = folder
                Work(Sub() Click(destination, "cmdOK"))
            Next
            Assert.Equal(DialogResult.None, destination.DialogResult)
        End Using
        handlers("MetadataEntryDialog") = Sub(dialog) dialog.Refresh()
        ' Opens the metadata dialog for Shared Documents with both files and metadata enabled.
        Using metadata As New Dialogs.MetadataEntryDialog With {.CreateMetadataFile = True, .ExporyPhysicalFile = True, .SourceUrl = Docs}
            Work(Sub()
                     metadata.Show()
                     FormDriver.WaitUntil(Function() Find(Of CheckedListBox)(metadata, "lstMetadataColumns").Items.Count > 0, 10)
                     ' Choosing specific columns and then unchecking every one leaves no column
                     ' selected, which OK refuses.
                     Find(Of RadioButton)(metadata, "optSpecificColumns").Checked = True
                     Dim columns As CheckedListBox = Find(Of CheckedListBox)(metadata, "lstMetadataColumns")
                     For i As Integer = 0 To columns.Items.Count - 1
                         columns.SetItemChecked(i, False)
                     Next
                     Click(metadata, "cmdOK")
                 End Sub)
            Assert.Equal(DialogResult.None, metadata.DialogResult)
        End Using

        Assert.Equal({"Enter export path", "Invalid path", "Select atleast one column"}, messages.ToArray())
    End Sub

End Class
