Imports System.Collections
Imports System.IO
Imports System.Linq
Imports System.Text
Imports Microsoft.SharePoint
Imports Pelvera.Application.Data
Imports Pelvera.Application.Logging
Imports Pelvera.Windows.Stubs
Imports Pelvera.XPlica
Imports Pelvera.XPlica.SharePoint.Exporting
Imports Xunit

' Part 002's export from one SharePoint library to another, run the way 008's TaskRunner runs a
' task, on a copy of the stand-in's sample farm. The source is "Shared Documents" of the root web
' (http://localhost:47101/); the destination is a library "Archive" that each test adds to the
' sub-web "Projects", so the uploads go to the RPC endpoint of that web's own URL. The farm folder,
' the current directory and the licence are process-wide, so these tests run alone.
<Collection("Process-wide state")>
Public Class SharePointExportTests
    Implements IDisposable

    ''' <summary>
    ''' The one source library that NewSettings adds; SourceText reads the same library's files
    ''' straight from the farm folder.
    ''' </summary>
    Private Const SourceLibraryUrl As String = "http://localhost:47101/Shared Documents"
    Private Const DestinationWebUrl As String = "http://localhost:47101/Projects"
    ''' <summary>
    ''' The Archive library exists only as the folders and files that the constructor writes under
    ''' the copied farm.
    ''' </summary>
    Private Const DestinationLibraryUrl As String = DestinationWebUrl & "/Archive"
    ''' <summary>
    ''' Written into the library's _list.txt, so a test can open the list by this id.
    ''' </summary>
    Private Shared ReadOnly ArchiveId As New Guid("1b1d0000-0000-4000-8000-0000000000a1")
    Private Const TaskName As String = "Copy to archive"

    ''' <summary>
    ''' A new folder per test instance, holding the farm copy, the settings database and each run's
    ''' history. Dispose deletes all of it.
    ''' </summary>
    Private ReadOnly root As String = Path.Combine(Path.GetTempPath(), "SharePointExportTests-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly farm As String = Path.Combine(root, "farm")
    ''' <summary>
    ''' The library's disk folder follows its URL: port, then web, then library.
    ''' </summary>
    Private ReadOnly archive As String = Path.Combine(root, "farm", "47101", "Projects", "Archive")
    Private ReadOnly settingsDatabase As String = Path.Combine(root, "XPlicaGlobalSettings.mdb")
    ' Each run gets its own activity folder and base file; these name the last run's.
    Private activityLogPath As String
    ''' <summary>
    ''' Set by RunTask, so Counters, Rows and CsvLines may only be called after a run, and they read
    ''' the latest one.
    ''' </summary>
    Private activityLogBaseFile As String
    ''' <summary>
    ''' Field initializers run before the constructor body, so these three hold the values from
    ''' before the test. Dispose puts them back.
    ''' </summary>
    Private ReadOnly previousFarm As String = Environment.GetEnvironmentVariable("XPLICA_SHAREPOINT_FARM")
    Private ReadOnly previousLog As IErrorLogWriter = ErrorLogger.ActiveErrorLogWriter
    Private ReadOnly previousDirectory As String = Environment.CurrentDirectory
    ''' <summary>
    ''' Becomes the active error log writer, and AssertRun shows what it kept when a run ends
    ''' otherwise than expected.
    ''' </summary>
    Private ReadOnly log As New RecordingLog()

    ' The tables of the settings database and of a run's activity base file, as 008's
    ' ExportManager.VerifyDatabase creates them.
    Private Shared ReadOnly SettingsTables() As String = {
        "Create Table Tasks ([Task Name] TEXT(255) Constraint Tasks_TaskName_PK Primary Key, [Created On] DATETIME Constraint Tasks_CreatedOn_NN Not NULL, [Last Modified] DATETIME Constraint Tasks_LastModified_NN Not NULL,[Task Type] BYTE)",
        "Create Table ExportSources_ToSharePoint ([Task Name] TEXT(255) Constraint LToSPEs_TaskName_RK References Tasks([Task Name]) On Delete Cascade, [File Setting] BYTE NOT NULL, [Same User Setting] BYTE NOT NULL, [Different User Setting] BYTE NOT NULL)",
        "Create table LibrarySourceLists_ToSharePoint ([Task Name] TEXT(255) Constraint LToSP_TaskName_RK References Tasks([Task Name]) On Delete Cascade, [SNo] NUMBER NOT NULL, [Library URL] TEXT(255) NOT NULL, Constraint LToSP_PK Primary Key ([Task Name], [Sno]))",
        "Create table LibraryDestinationLists_ToSharePoint ([Task Name] TEXT(255), [SNo] NUMBER, [Source SNo] NUMBER, [Destination URL] TEXT(255), [Version Setting] BYTE NOT NULL, [Column Setting] BYTE NOT NULL, [Synchronize Created By] YESNO, [Synchronize Last Modified By] YESNO, [Synchronize Created Date] YESNO, [Synchronize Last Modified Date] YESNO, [Synchronize Comments] YESNO, [User Name Failure Case] NUMBER, Constraint LDToSP_RK Foreign Key ([Task Name], [Source SNo]) References LibrarySourceLists_ToSharePoint([Task Name], [Sno]) On Delete Cascade, Constraint LDToSP_PK Primary Key ([Task Name], [Source SNo], [SNo]))",
        "Create table MetadataColumns_ToSharePoint ([Task Name] TEXT(255), [Source SNo] NUMBER, [Destination SNo] NUMBER, [Column Internal Name] TEXT(255), [Column Display Name] TEXT(255), Constraint LCToSP_FK Foreign Key ([Task Name], [Source SNo], [Destination SNO]) References LibraryDestinationLists_ToSharePoint([Task Name], [Source Sno], [SNo]) On Delete Cascade)",
        "Create table LibraryDestinationLocationLists_ToSharePoint ([Task Name] TEXT(255), [SNo] NUMBER, [Source SNo] NUMBER, [Destination SNo] Number, [Destination Location] TEXT(255), Constraint LDLocToSP_RK Foreign Key ([Task Name], [Source SNo], [Destination SNo]) References LibraryDestinationLists_ToSharePoint([Task Name], [Source Sno], [SNo]) On Delete Cascade, Constraint LDLocToSP_PK Primary Key ([Task Name], [Source SNo], [Destination SNo], [SNo]))",
        "Create table LibraryListItems_ToSharePoint ([Task Name] TEXT(255), [SNo] Number, [Source SNo] Number, [Destination SNo] NUMBER, [DestinationLocation SNo] Number, [Source Path] TEXT(255), Constraint LLToSP_RK Foreign Key ([Task Name], [Source SNo], [Destination SNo], [DestinationLocation SNo]) References LibraryDestinationLocationLists_ToSharePoint([Task Name], [Source SNo], [Destination SNo], [SNo]) On Delete Cascade)"}

    ' What 008's TaskRunner.CreateTaskActivityPersistance adds to the activity base file.
    Private Shared ReadOnly ActivityTables() As String = {
        "Alter table LibrarySourceLists_ToSharePoint Add Remarks Memo",
        "Alter table LibraryDestinationLists_ToSharePoint Add Remarks Memo, [Total Folders] Number, [Total Files] Number, [Total Versions] Number, [Total Size] Number, [Files Created] Number, [Versions Created] Number, [Files Ignored] Number, [Errors] Number, [Uploaded Size] Number",
        "Create Table tblColumnLog ([Source Index] Integer, [Dest Index] Integer, [Column Name] Text(255), [Data Type] Text(255), Remarks Memo)",
        "Create Table tblStatusLog ([Source Index] Integer, [Dest Index] Integer, [Remarks] Text(255))"}

    ''' <summary>
    ''' Sets up the farm copy, the environment, the log, the settings database and a licence.
    ''' Dispose undoes each step.
    ''' </summary>
    Public Sub New()
        ' Starts at the test assembly's folder and climbs parent folders until one holds the
        ' sample farm.
        Dim dir As String = Path.GetDirectoryName(New Uri(GetType(SharePointExportTests).Assembly.CodeBase).LocalPath)
        Do Until Directory.Exists(Path.Combine(dir, "stubs", "SharePoint", "SampleFarm"))
            dir = Path.GetDirectoryName(dir)
        Loop
        ' Each test gets its own copy, so uploads and edits never touch the sample or other tests.
        CopyFolder(Path.Combine(dir, "stubs", "SharePoint", "SampleFarm"), farm)
        ' The destination library: versioning on, a choice column that lacks "Final".
        Directory.CreateDirectory(Path.Combine(archive, "Forms"))
        ' versioning=true lets the library keep the uploaded versions that the tests read back
        ' through Contents.
        File.WriteAllText(Path.Combine(archive, "_list.txt"), "id=" & ArchiveId.ToString() & vbLf & "title=Archive" & vbLf & "template=101" & vbLf & "versioning=true" & vbLf & "nextid=1" & vbLf)
        ' The Status values are checked after export to gain a value, and Amount and Department
        ' receive the source item's values.
        File.WriteAllText(Path.Combine(archive, "_fields.txt"), "Status|Status|Choice|Draft|Review" & vbLf & "Amount|Amount|Number" & vbLf & "Department|Department|Text" & vbLf)
        ' Points the SharePoint objects at the copied farm rather than the sample.
        Environment.SetEnvironmentVariable("XPLICA_SHAREPOINT_FARM", farm)
        ' Relative paths now resolve inside root, so files written there go with Dispose.
        Environment.CurrentDirectory = root
        ErrorLogger.ActiveErrorLogWriter = log
        ' Creates the settings database with the task tables once per test. Each RunTask creates
        ' its own activity base file.
        CreateDatabase(settingsDatabase, SettingsTables)
        ' Without this licence a run stops at the evaluation limit, as the last test shows by
        ' revoking it.
        LicenseStore.GrantLicenseForTests("Single License", "Single License", "Test licence.", "Tester", Today, 0, -1)
    End Sub

    ''' <summary>
    ''' The current directory is restored before root is deleted, so the process is no longer using
    ''' the folder when it goes.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        LicenseStore.RevokeLicenseForTests()
        ErrorLogger.ActiveErrorLogWriter = previousLog
        Environment.CurrentDirectory = previousDirectory
        Environment.SetEnvironmentVariable("XPLICA_SHAREPOINT_FARM", previousFarm)
        Directory.Delete(root, True)
    End Sub

#Region " Helpers "

    ''' <summary>
    ''' Creates the file only if absent, then runs every statement of every group in order. Tables
    ''' must come before the ALTERs and before the tables that reference them.
    ''' </summary>
    Private Shared Sub CreateDatabase(ByVal path As String, ByVal ParamArray sqlGroups()() As String)
        If Not File.Exists(path) Then PersistanceProvider.CreateDatabase(path)
        Dim connection As New AdoConnection(path)
        connection.Open()
        Try
            For Each sqlGroup As String() In sqlGroups
                For Each sql As String In sqlGroup
                    connection.Execute(sql)
                Next
            Next
        Finally
            ' Closing in Finally means a failing statement still frees the file before the test or
            ' Dispose touches it.
            connection.Close()
        End Try
    End Sub

    ''' <summary>
    ''' A task copying the given source items into the root of the archive, with every version,
    ''' all columns, and created/modified by, dates and comments kept.
    ''' </summary>
    Private Function NewSettings(ByVal ParamArray items() As String) As ExportSettings
        ' An empty task name gives a new task that is not yet saved.
        Dim settings As New ExportSettings(settingsDatabase, "")
        ' One source with one destination, the pair that Destination and Counters expect.
        Dim destination As DestinationLibrary = settings.Items.Add(SourceLibraryUrl).DestinationLibraries.Add(DestinationLibraryUrl)
        destination.ExportAllVersions = True
        destination.ColumnSetting.SetToExportAllColumns()
        destination.ColumnSetting.EnableSynchronizeCreatedBy = True
        destination.ColumnSetting.EnableSynchronizeLastModifiedBy = True
        destination.ColumnSetting.EnableSynchronizeCreatedDate = True
        destination.ColumnSetting.EnableSynchronizeLastModifiedDate = True
        destination.ColumnSetting.EnableSynchronizeComments = True
        ' "/" is the root of the archive library. Each item is a path inside the source library,
        ' such as "/Welcome.txt".
        Dim location As DestinationLocation = destination.Locations.Add("/")
        For Each item As String In items
            location.Items.Add(item)
        Next
        Return settings
    End Function

    Private Shared Function Destination(ByVal settings As ExportSettings) As DestinationLibrary
        Return settings.Items(0).DestinationLibraries(0)
    End Function

    ''' <summary>
    ''' Saves the task, then runs it as 008's TaskRunner does: CreateTaskActivityPersistance,
    ''' the settings snapshot into the activity base file, and ExportController.BeginExport.
    ''' </summary>
    Private Function RunTask(ByVal settings As ExportSettings) As RunTaskResult
        ' Saves the task's rows under TaskName in the settings database, which the controller
        ' loads from.
        settings.SaveAs(TaskName)

        ' A new folder per run, so a second run in the same test does not mix with the first.
        activityLogPath = Path.Combine(root, "History", Guid.NewGuid().ToString("N"))
        activityLogBaseFile = Path.Combine(activityLogPath, "Activity.mdb")
        Directory.CreateDirectory(activityLogPath)
        ' The activity base file needs both groups: the task tables, then the remark and counter
        ' columns and the log tables.
        CreateDatabase(activityLogBaseFile, SettingsTables, ActivityTables)
        ' The export appends data lines under these headers; CsvLines skips the first line.
        File.WriteAllText(Path.Combine(activityLogPath, "DetailedActivityLog.CSV"), """Source Index"", ""Dest Index"", ""Dest Location Index"", ""Item Index"", ""SNo"", ""Version No"", ""Source Path"", ""Destination Path"", ""Size"",  ""Destination Version"", ""Remarks""" & vbCrLf)
        File.WriteAllText(Path.Combine(activityLogPath, "ActivityErrors.CSV"), """Source Index"", ""Dest Index"", ""Dest Location Index"", ""Item Index"", ""SNo"", ""Version No"", ""Source Path"", ""Destination Path"", ""Size"",  ""Destination Version"", ""Error Description""" & vbCrLf)

        ' Loads the saved task, points it at the activity base file and saves it there. This gives
        ' the run rows whose added columns the export fills.
        Dim snapshot As New ExportSettings(settingsDatabase, TaskName)
        snapshot.DatabasePath = activityLogBaseFile
        snapshot.SaveAs(TaskName)
        ' Released before the controller opens the same file.
        snapshot.Dispose()

        ' The controller gets its own copy of the task, loaded from the settings database.
        Dim controller As New ExportController(New ExportSettings(settingsDatabase, TaskName), activityLogPath, activityLogBaseFile)
        Return controller.BeginExport()
    End Function

    Private Sub AssertRun(ByVal expected As RunTaskResult, ByVal actual As RunTaskResult)
        ' Compares the results, and on failure puts the recorded log into the message.
        Assert.True(expected = actual, "Expected " & expected.ToString() & ", got " & actual.ToString() & vbLf & log.Text)
    End Sub

    Private Shared Function OpenDestinationWeb() As SPWeb
        ' GetFile and GetFolder paths are relative to this web, so "Archive/..." names the
        ' destination library.
        Return New SPSite(DestinationWebUrl).OpenWeb()
    End Function

    Private Shared Function Text(ByVal bytes() As Byte) As String
        Return Encoding.UTF8.GetString(bytes)
    End Function

    ''' <summary>The contents of a destination file: its older versions, oldest first, then its current content.</summary>
    Private Shared Function Contents(ByVal file As SPFile) As String()
        ' Versions holds the older versions in order; the current content is added last.
        Dim result As New List(Of String)
        For Each version As SPFileVersion In file.Versions
            result.Add(Text(version.OpenBinary()))
        Next
        result.Add(Text(file.OpenBinary()))
        Return result.ToArray()
    End Function

    ''' <summary>
    ''' Reads the source file from the farm folder, so its text is what the destination must hold.
    ''' </summary>
    Private Function SourceText(ByVal relativePath As String) As String
        Return File.ReadAllText(Path.Combine(farm, "47101", "Shared Documents", relativePath))
    End Function

    ''' <summary>Puts a file "Welcome.txt" with the text "old content" into the archive, checked out to the given login ("" for none).</summary>
    Private Sub PutExistingFile(ByVal checkedOutBy As String)
        ' The ".sp" folder keeps each file's properties in a file named after it with ".txt"
        ' added.
        Directory.CreateDirectory(Path.Combine(archive, ".sp"))
        File.WriteAllText(Path.Combine(archive, "Welcome.txt"), "old content")
        ' An empty checkedoutby gives a file checked out to nobody, as the rows with "" in the
        ' Theory expect.
        File.WriteAllText(Path.Combine(archive, ".sp", "Welcome.txt.txt"), String.Join(vbLf, New String() {
            "id=1", "uiversion=1", "author=DEMO\carol", "created=2023-05-01T08:00:00Z", "modifiedby=DEMO\carol",
            "modified=2023-05-01T08:00:00Z", "comment=Old", "checkedoutby=" & checkedOutBy}) & vbLf)
    End Sub

    ''' <summary>The one counters row of the destination in the activity base file.</summary>
    Private Function Counters() As Dictionary(Of String, Double)
        ' Reads the counter columns of the destination's row; Assert.Equal(1) holds because
        ' NewSettings adds a single destination.
        Dim result As New Dictionary(Of String, Double)
        Dim connection As New AdoConnection(activityLogBaseFile)
        connection.Open()
        Try
            Dim rs As New AdoRecordset(connection)
            rs.Open("Select * from LibraryDestinationLists_ToSharePoint")
            Assert.Equal(1, rs.RecordCount)
            For Each name As String In New String() {"Total Folders", "Total Files", "Total Versions", "Total Size", "Files Created", "Versions Created", "Files Ignored", "Errors", "Uploaded Size"}
                ' CDbl turns each Number field into a Double for comparison with the asserted
                ' values.
                result(name) = CDbl(rs.Fields(name))
            Next
            rs.Close()
        Finally
            connection.Close()
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Runs the query and returns the field of every row in order, or an empty array when none
    ''' match.
    ''' </summary>
    Private Function Rows(ByVal sql As String, ByVal field As String) As String()
        Dim result As New List(Of String)
        Dim connection As New AdoConnection(activityLogBaseFile)
        connection.Open()
        Try
            Dim rs As New AdoRecordset(connection)
            rs.Open(sql)
            Do Until rs.EOF
                result.Add(CStr(rs.Fields(field)))
                rs.MoveNext()
            Loop
            rs.Close()
        Finally
            connection.Close()
        End Try
        Return result.ToArray()
    End Function

    ''' <summary>The data lines of an activity CSV (the header left out).</summary>
    Private Function CsvLines(ByVal fileName As String) As String()
        ' Skip(1) leaves out the header that RunTask wrote.
        Return File.ReadAllLines(Path.Combine(activityLogPath, fileName)).Skip(1).ToArray()
    End Function

    ''' <summary>Everything a task's settings hold, as text to compare.</summary>
    Private Shared Function Describe(ByVal settings As ExportSettings) As String
        ' Flattens the task into lines indented by depth, so two settings compare as one string
        ' and a difference shows its place in the tree.
        Dim result As New StringBuilder()
        result.AppendLine(settings.TaskName & ": " & settings.FileSetting.ToString())
        For Each source As LibrarySetting In settings.Items
            result.AppendLine("source " & source.LibraryURL)
            For Each target As DestinationLibrary In source.DestinationLibraries
                result.AppendLine(" destination " & target.DestinationLibraryURL & ", all versions " & target.ExportAllVersions &
                                  ", columns " & target.ColumnSetting.ToString() & ", user not found " & target.ColumnSetting.UserNameFailureCase.ToString())
                For Each location As DestinationLocation In target.Locations
                    result.AppendLine("  location " & location.DestinationLocationURL)
                    For Each item As LibraryItem In location.Items
                        result.AppendLine("   item " & item.Source)
                    Next
                Next
            Next
        Next
        Return result.ToString()
    End Function

#End Region

#Region " Jobs "

    ''' <summary>
    ''' Copies one file with all its versions and checks the contents, comments, authors and dates
    ''' of each.
    ''' </summary>
    <Fact>
    Public Sub FileArrivesWithItsVersionsCommentsAuthorsAndDates()
        ' A comment holding "+" and "&" must reach the server as written.
        Dim current As String = Path.Combine(farm, "47101", "Shared Documents", ".sp", "Welcome.txt.txt")
        ' Edits the source's property file before the run, so the new comment is what the
        ' destination must show.
        File.WriteAllText(current, File.ReadAllText(current).Replace("comment=Final wording", "comment=Final + wording & more"))
        AssertRun(RunTaskResult.Success, RunTask(NewSettings("/Welcome.txt")))

        Dim copied As SPFile = OpenDestinationWeb().GetFile("Archive/Welcome.txt")
        Assert.True(copied.Exists)
        ' The empty file that the export puts first is the oldest version; the source's versions
        ' follow in order, and the current content comes last.
        Dim versions As SPFileVersion() = copied.Versions.Cast(Of SPFileVersion)().ToArray()
        ' Four states: the empty first version, the source's two older versions, then the current
        ' file.
        Assert.Equal(New String() {"", SourceText(".sp/Welcome.txt.v1"), SourceText(".sp/Welcome.txt.v2"), SourceText("Welcome.txt")},
                     Contents(copied))
        ' Skip(1) leaves out the empty first version, which has no source comment or author.
        Assert.Equal(New String() {"First draft", "Review changes"}, versions.Skip(1).Select(Function(v) v.CheckInComment).ToArray())
        Assert.Equal(New String() {"DEMO\alice", "DEMO\bob"}, versions.Skip(1).Select(Function(v) v.CreatedBy.LoginName).ToArray())
        ' Index 2 is the source's second older version, whose date must survive the upload.
        Assert.Equal(New Date(2024, 2, 20, 11, 30, 0), versions(2).Created)
        Assert.Equal("Final + wording & more", copied.CheckInComment)
        Assert.Equal("DEMO\alice", copied.Author.LoginName)
        Assert.Equal("DEMO\bob", copied.ModifiedBy.LoginName)
        Assert.Equal(New Date(2024, 1, 10, 9, 0, 0), copied.TimeCreated)
        Assert.Equal(New Date(2024, 3, 5, 16, 45, 0), copied.TimeLastModified)
    End Sub

    ''' <summary>
    ''' Copies a folder and checks that its subfolder and both files arrive under the same relative
    ''' paths.
    ''' </summary>
    <Fact>
    Public Sub FolderArrivesWithItsFilesAndSubfolders()
        ' The folder holds q1.txt, whose author is missing from the farm; without the setting
        ' below the run would fail.
        Dim settings As ExportSettings = NewSettings("/Reports")
        ' q1.txt's author is no farm user; the current user takes that place.
        Destination(settings).ColumnSetting.UserNameFailureCase = ColumnSetting.UserNameFailureCaseOption.CurrentlyLoggedOnUser
        AssertRun(RunTaskResult.Success, RunTask(settings))

        Dim web As SPWeb = OpenDestinationWeb()
        Assert.True(web.GetFolder("Archive/Reports").Exists)
        Assert.True(web.GetFolder("Archive/Reports/2024").Exists)
        Assert.Equal(SourceText("Reports/Summary.txt"), Text(web.GetFile("Archive/Reports/Summary.txt").OpenBinary()))
        Assert.Equal(SourceText("Reports/2024/q1.txt"), Text(web.GetFile("Archive/Reports/2024/q1.txt").OpenBinary()))
    End Sub

    ''' <summary>
    ''' Three items: the file and the folder succeed, and the missing one gives the single error
    ''' that makes the run end Failed.
    ''' </summary>
    <Fact>
    Public Sub ActivityBaseFileAndCsvsHoldTheCounts()
        Dim settings As ExportSettings = NewSettings("/Welcome.txt", "/Reports", "/Missing.txt")
        Destination(settings).ColumnSetting.UserNameFailureCase = ColumnSetting.UserNameFailureCaseOption.CurrentlyLoggedOnUser
        AssertRun(RunTaskResult.Failed, RunTask(settings))

        ' Files: Welcome.txt, Summary.txt and q1.txt with 2 + 0 + 1 older versions; folders:
        ' Reports and 2024. Each file and version uploaded counts once; the missing item is
        ' the one error.
        Dim count As Dictionary(Of String, Double) = Counters()
        Assert.Equal(2.0, count("Total Folders"))
        Assert.Equal(3.0, count("Total Files"))
        Assert.Equal(3.0, count("Total Versions"))
        Assert.Equal(3.0, count("Files Created"))
        Assert.Equal(3.0, count("Versions Created"))
        Assert.Equal(0.0, count("Files Ignored"))
        Assert.Equal(1.0, count("Errors"))
        Assert.True(count("Uploaded Size") > 0)
        ' The status row names the failure, and tblColumnLog shows that Status already exists in
        ' the destination.
        Assert.Equal(New String() {"Some errors occurred while export"}, Rows("Select * from tblStatusLog", "Remarks"))
        Assert.Contains("Available in destination", Rows("Select * from tblColumnLog Where [Column Name] = 'Status'", "Remarks"))
        Assert.Equal(New String() {"Versioning ENABLED"}, Rows("Select * from LibrarySourceLists_ToSharePoint", "Remarks"))

        ' One line per folder, per file entry and per upload; the error in both files.
        Dim detailed As String() = CsvLines("DetailedActivityLog.CSV")
        ' Two folders, Reports and 2024.
        Assert.Equal(2, detailed.Count(Function(line) line.Contains("""Folder created successfully""")))
        ' Six lines: three files created plus three older versions uploaded.
        Assert.Equal(6, detailed.Count(Function(line) line.Contains("""File created") OrElse line.Contains("""File version updated")))
        Assert.Single(CsvLines("ActivityErrors.CSV"))
        Assert.Contains("No such folder / file found in source", CsvLines("ActivityErrors.CSV")(0))
    End Sub

    ''' <summary>
    ''' Builds a task with two sources, several destinations and locations, and checks that save,
    ''' reload, re-save and clone keep the same Describe text.
    ''' </summary>
    <Fact>
    Public Sub SettingsSavedAndLoadedBackAreEqual()
        Dim settings As ExportSettings = NewSettings("/Welcome.txt", "/Reports")
        settings.FileSetting.SetAsNewVersion(FileSetting.CheckedOutBySameUserSetting.CheckInIfCheckedOutBySameUser, True)
        ' A second destination in another library of the same web.
        Dim second As DestinationLibrary = settings.Items(0).DestinationLibraries.Add(DestinationWebUrl & "/Specs")
        second.ColumnSetting.SetToExportSepcifiedColumns()
        second.ColumnSetting.ColumnList.Add("Status", "Status")
        ' The internal name encodes the space as _x0020_, as SharePoint does.
        second.ColumnSetting.ColumnList.Add("Due_x0020_Date", "Due Date")
        second.ColumnSetting.UserNameFailureCase = ColumnSetting.UserNameFailureCaseOption.CurrentlyLoggedOnUser
        second.Locations.Add("/Inbox/").Items.Add("/Reports/Summary.txt")
        second.Locations.Add("/").Items.Add("/Welcome.txt")
        ' A second source with its own destination, so the saved rows use more than one source
        ' number.
        settings.Items.Add("http://localhost:47101/Pictures").DestinationLibraries.Add(DestinationLibraryUrl).Locations.Add("/").Items.Add("/diagram.svg")

        Assert.True(settings.SaveAs(TaskName))
        Dim loaded As New ExportSettings(settingsDatabase, TaskName)
        Assert.Equal(Describe(settings), Describe(loaded))
        ' FileSettings reads only the file setting of a saved task, and it must match what was
        ' set.
        Assert.Equal(settings.FileSetting.ToString(), ExportSettings.FileSettings(settingsDatabase, TaskName).ToString())

        ' Saving again replaces the rows; a clone saved under another name loads back the same.
        Assert.True(loaded.Save())
        Assert.Equal(Describe(settings), Describe(New ExportSettings(settingsDatabase, TaskName)))
        Dim copy As ExportSettings = CType(loaded.Clone(), ExportSettings)
        Assert.Equal(Describe(loaded), Describe(copy))
        ' Saving the clone under another name leaves the original task's rows unchanged, as the
        ' last assert checks.
        copy.SaveAs("Copy")
        Assert.Equal(Describe(settings).Replace(TaskName & ":", "Copy:"), Describe(New ExportSettings(settingsDatabase, "Copy")))
        Assert.Equal(Describe(settings), Describe(New ExportSettings(settingsDatabase, TaskName)))
    End Sub

#End Region

#Region " Rules "

    ''' <summary>
    ''' A file onto an existing one: fileSetting 0 leave, 1 overwrite, 2 new version (with the
    ''' same-user and different-user choices); the existing file checked out to nobody, the
    ''' running account or another user.
    ''' </summary>
    <Theory>
    <InlineData(0, 0, False, "", False, "")>
    <InlineData(1, 0, False, "", True, "")>
    <InlineData(2, 0, False, "", True, "")>
    <InlineData(2, FileSetting.CheckedOutBySameUserSetting.LeaveAsIsIfCheckedOutBySameUser, False, "%CURRENTUSER%", False, "%CURRENTUSER%")>
    <InlineData(2, FileSetting.CheckedOutBySameUserSetting.CheckInIfCheckedOutBySameUser, False, "%CURRENTUSER%", True, "")>
    <InlineData(2, FileSetting.CheckedOutBySameUserSetting.CancelCheckOutIfCheckedOutBySameUser, False, "%CURRENTUSER%", True, "")>
    <InlineData(2, FileSetting.CheckedOutBySameUserSetting.CheckInIfCheckedOutBySameUser, False, "DEMO\bob", False, "DEMO\bob")>
    <InlineData(2, FileSetting.CheckedOutBySameUserSetting.LeaveAsIsIfCheckedOutBySameUser, True, "DEMO\bob", True, "")>
    Public Sub FileOntoAnExistingFileFollowsTheFileSetting(ByVal existingFileOption As Integer, ByVal sameUser As FileSetting.CheckedOutBySameUserSetting, ByVal cancelDifferentUser As Boolean,
                                                         ByVal checkedOutBy As String, ByVal uploaded As Boolean, ByVal checkedOutAfter As String)
        ' The existing file is written before the run, so the file setting decides whether the
        ' upload replaces it, adds a version or is skipped.
        PutExistingFile(checkedOutBy)
        Dim settings As ExportSettings = NewSettings("/Welcome.txt")
        ' With one version per file, a new version gives exactly the old content followed by the
        ' source's current content.
        Destination(settings).ExportAllVersions = False
        ' 0, 1 and 2 pick leave, overwrite and new version; only 2 uses the same-user and
        ' different-user choices.
        Select Case existingFileOption
            Case 0 : settings.FileSetting.SetAsLeaveAsIS()
            Case 1 : settings.FileSetting.SetAsOverwite()
            Case 2 : settings.FileSetting.SetAsNewVersion(sameUser, cancelDifferentUser)
        End Select
        AssertRun(RunTaskResult.Success, RunTask(settings))

        Dim copied As SPFile = OpenDestinationWeb().GetFile("Archive/Welcome.txt")
        Dim states As String() = Contents(copied)
        If Not uploaded Then
            Assert.Equal(New String() {"old content"}, states)
            Assert.Equal(1.0, Counters()("Files Ignored"))
        ElseIf existingFileOption = 1 Then
            ' Overwritten: the old file and its history are gone.
            Assert.DoesNotContain("old content", states)
            Assert.Equal(SourceText("Welcome.txt"), states.Last())
        Else
            ' A new version on top of the old content.
            Assert.Equal("old content", states(0))
            Assert.Equal(SourceText("Welcome.txt"), states.Last())
        End If
        ' %CURRENTUSER% becomes the running account as domain\name, the login the farm records for
        ' checkouts by this process.
        Dim login As String = checkedOutAfter.Replace("%CURRENTUSER%", Environment.UserDomainName & "\" & Environment.UserName)
        If login = "" Then
            Assert.Equal(SPFile.SPCheckOutStatus.None, copied.CheckOutStatus)
        Else
            ' Logins are compared case-insensitively, since the domain and user names may differ
            ' in case.
            Assert.Equal(login.ToLower(), copied.CheckedOutBy.LoginName.ToLower())
        End If
    End Sub

    ''' <summary>
    ''' One file's metadata reaches the destination, and the choice value it lacks is added to the
    ''' column.
    ''' </summary>
    <Fact>
    Public Sub MetadataArrivesAndANewChoiceValueIsAddedToTheDestinationColumn()
        AssertRun(RunTaskResult.Success, RunTask(NewSettings("/Welcome.txt")))

        Dim web As SPWeb = OpenDestinationWeb()
        Dim status As SPField = web.Lists.GetList(ArchiveId, False).Fields.GetFieldByInternalName("Status")
        ' Existing choices keep their order, and the new value is added at the end.
        Assert.Equal(New String() {"Draft", "Review", "Final"}, status.Choices.Cast(Of String)().ToArray())
        Dim item As SPListItem = web.GetFile("Archive/Welcome.txt").Item
        Assert.Equal("Final", CStr(item("Status")))
        Assert.Equal("Sales", CStr(item("Department")))
        Assert.Equal(12.5, CDbl(item("Amount")))
        Assert.Equal("Welcome", CStr(item("Title")))
    End Sub

    ''' <summary>q1.txt's author DEMO\dave is no farm user (its modifier and version are).</summary>
    <Theory>
    <InlineData(ColumnSetting.UserNameFailureCaseOption.DoNotExportFile)>
    <InlineData(ColumnSetting.UserNameFailureCaseOption.CurrentlyLoggedOnUser)>
    Public Sub MissingUserFollowsTheUserNameFailureCase(ByVal failureCase As ColumnSetting.UserNameFailureCaseOption)
        ' Only the file, with no folder, so it lands as Archive/q1.txt.
        Dim settings As ExportSettings = NewSettings("/Reports/2024/q1.txt")
        Destination(settings).ColumnSetting.UserNameFailureCase = failureCase
        Dim result As RunTaskResult = RunTask(settings)

        Dim copied As SPFile = OpenDestinationWeb().GetFile("Archive/q1.txt")
        If failureCase = ColumnSetting.UserNameFailureCaseOption.DoNotExportFile Then
            AssertRun(RunTaskResult.Failed, result)
            ' The file may not exist at all, so an empty array stands in for its contents.
            Assert.DoesNotContain(SourceText("Reports/2024/q1.txt"), If(copied.Exists, Contents(copied), New String() {}))
            Assert.Contains(CsvLines("ActivityErrors.CSV"), Function(line) line.Contains("User cannot be found"))
        Else
            AssertRun(RunTaskResult.Success, result)
            Assert.Equal(SourceText("Reports/2024/q1.txt"), Text(copied.OpenBinary()))
            ' The running account replaces the missing author.
            Assert.Equal((Environment.UserDomainName & "\" & Environment.UserName).ToLower(), copied.Author.LoginName.ToLower())
            ' The modifier is a farm user and is kept as in the source.
            Assert.Equal("DEMO\alice", copied.ModifiedBy.LoginName)
        End If
    End Sub

    ''' <summary>
    ''' Revokes the licence for one run, then grants it again for a second run in a new activity
    ''' folder.
    ''' </summary>
    <Fact>
    Public Sub WithoutALicenceTheRunStopsAtTheEvaluationLimit()
        LicenseStore.RevokeLicenseForTests()
        ' The evaluation limit stops the run before the file is uploaded.
        AssertRun(RunTaskResult.EvalLimitReached, RunTask(NewSettings("/Welcome.txt")))
        Assert.False(OpenDestinationWeb().GetFile("Archive/Welcome.txt").Exists)
        Assert.Equal(New String() {"Eval limit reached"}, Rows("Select * from tblStatusLog", "Remarks"))

        ' Grants the same licence as the constructor, so the run that follows succeeds.
        LicenseStore.GrantLicenseForTests("Single License", "Single License", "Test licence.", "Tester", Today, 0, -1)
        AssertRun(RunTaskResult.Success, RunTask(NewSettings("/Welcome.txt")))
        Assert.True(OpenDestinationWeb().GetFile("Archive/Welcome.txt").Exists)
    End Sub

#End Region

    ''' <summary>Keeps what the export logs, to show it when a run ends otherwise than expected.</summary>
    Private NotInheritable Class RecordingLog
        Implements IErrorLogWriter

        ''' <summary>
        ''' Both Add and Text take a lock on this list, so a write and a read of Text never run at
        ''' the same time.
        ''' </summary>
        Private ReadOnly entries As New List(Of String)

        Public ReadOnly Property Text As String
            Get
                SyncLock entries
                    ' Leaves out entries containing "CUSTOM" from the text shown on failure.
                    Return String.Join(vbLf, entries.Where(Function(entry) Not entry.Contains("CUSTOM")))
                End SyncLock
            End Get
        End Property

        Public Property ErrorLogPath As String Implements IErrorLogWriter.ErrorLogPath
        Public ReadOnly Property ErrorLogFile As String Implements IErrorLogWriter.ErrorLogFile
            Get
                ' No log file is written; everything stays in memory.
                Return ""
            End Get
        End Property
        Public Property ProductName As String = "SharePointExportTests" Implements IErrorLogWriter.ProductName
        Public Property ProductLongName As String Implements IErrorLogWriter.ProductLongName
        Public Property Version As String Implements IErrorLogWriter.Version
        Public Property LogHeaders As ArrayList Implements IErrorLogWriter.LogHeaders

        ''' <summary>
        ''' Each WriteToLog overload joins its parts into one message and passes it to Add with the
        ''' module and function names.
        ''' </summary>
        Public Function WriteToLog(ByVal moduleName As String, ByVal functionName As String, ByVal errorLineNo As String, ByVal errorNo As String, ByVal description As String, ByVal ParamArray errorMessages() As Object) As Boolean Implements IErrorLogWriter.WriteToLog
            Return Add(moduleName, functionName, errorLineNo & " " & description & " " & String.Join(" ", errorMessages))
        End Function

        Public Function WriteToLog(ByVal moduleName As String, ByVal functionName As String, ByVal ParamArray errorMessages() As Object) As Boolean Implements IErrorLogWriter.WriteToLog
            Return Add(moduleName, functionName, String.Join(" ", errorMessages))
        End Function

        Public Function WriteToLog(ByVal moduleName As String, ByVal functionName As String, ByVal ex As Exception) As Boolean Implements IErrorLogWriter.WriteToLog
            Return Add(moduleName, functionName, ex.Message)
        End Function

        Public Function WriteToLog(ByVal moduleName As String, ByVal functionName As String, ByVal errorMessage As String) As Boolean Implements IErrorLogWriter.WriteToLog
            Return Add(moduleName, functionName, errorMessage)
        End Function

        ''' <summary>
        ''' Prefixes the message with module and function, so AssertRun's output shows where each
        ''' entry came from.
        ''' </summary>
        Private Function Add(ByVal moduleName As String, ByVal functionName As String, ByVal message As String) As Boolean
            SyncLock entries
                entries.Add(moduleName & "." & functionName & ": " & message)
            End SyncLock
            Return True
        End Function
    End Class

End Class
