Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports Pelvera.Application.Data
Imports Pelvera.Windows.Stubs
Imports Pelvera.XPlica
Imports Xunit

' Test classes share process-wide state (the current directory, XPLICA_SHAREPOINT_FARM, the licence).
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' These tests change the current directory (where XPlicaGlobalSettings.mdb is looked for) and the
' process's licence, so they run alone, not beside other test classes.
<CollectionDefinition("Process-wide state", DisableParallelization:=True)>
Public Class ProcessWideStateCollection
End Class

''' <summary>
''' Joins the collection defined above, so these tests never run beside other classes that change
''' the current directory, the farm variable or the licence.
''' </summary>
<Collection("Process-wide state")>
Public Class CoreTests

    ' The Tasks table and one of its dependent tables, as 008's ExportManager and 007's
    ' WizardModel create them.
    Private Const CreateTasks As String = "Create Table Tasks ([Task Name] TEXT(255) Constraint Tasks_TaskName_PK Primary Key, [Created On] DATETIME Constraint Tasks_CreatedOn_NN Not NULL, [Last Modified] DATETIME Constraint Tasks_LastModified_NN Not NULL,[Task Type] BYTE)"
    ''' <summary>
    ''' ON DELETE CASCADE makes deleting a Tasks row also remove that task's
    ''' ExportSources_ToFileSystem rows. DeleteTaskRemovesTheTaskItsSettingsAndItsJob depends on
    ''' this.
    ''' </summary>
    Private Const CreateExportSources As String = "CREATE TABLE ExportSources_ToFileSystem([Task Name] TEXT(255) CONSTRAINT ExportSources_FS_TaskName_FK REFERENCES Tasks([Task Name]) ON DELETE CASCADE, [Export Physical File] YESNO, [Overwrite Existing] YESNO, [Create Metadata File] YESNO)"

    ''' <summary>Runs the action with a new empty settings database in the current directory.</summary>
    Private Shared Sub InSettingsFolder(ByVal action As Action(Of AdoConnection))
        ' The previous directory is kept so the outer Finally can restore it even when the action
        ' or the set-up throws.
        Dim previous As String = Environment.CurrentDirectory
        Dim folder As String = Path.Combine(Path.GetTempPath(), "CoreTests-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        ' The settings database is opened by a relative name, so pointing the current directory
        ' here makes the code under test use the empty database created below.
        Environment.CurrentDirectory = folder
        Try
            PersistanceProvider.CreateDatabase("XPlicaGlobalSettings.mdb")
            Dim connection As New AdoConnection("XPlicaGlobalSettings.mdb")
            connection.Open()
            ' The inner Try closes the connection before the outer Finally deletes the folder, so
            ' the database is no longer open when its folder is removed.
            Try
                ' Both tables exist before the action runs, because the tested code reads from
                ' them and deletes from them.
                connection.Execute(CreateTasks)
                connection.Execute(CreateExportSources)
                action(connection)
            Finally
                connection.Close()
            End Try
        Finally
            Environment.CurrentDirectory = previous
            Directory.Delete(folder, True)
        End Try
    End Sub

    ''' <summary>Adds a Tasks row the way 002's ExportSettings.UpdateTasks does.</summary>
    Private Shared Sub SaveTaskRow(ByVal connection As AdoConnection, ByVal taskName As String, ByVal type As TaskType)
        ' Works as an upsert. If no row has this name, a new row gets its creation time, name and
        ' type. Otherwise only Last Modified changes on the existing row, so calling it twice with
        ' one name still leaves one row.
        Dim rs As New AdoRecordset(connection)
        rs.Open("Select * from Tasks where [Task Name]=" & Pelvera.Application.Text.Quotes(taskName))
        If rs.EOF = True Then
            rs.AddNew()
            rs.Fields("Created On") = Now
            rs.Fields("Task Name") = taskName
            ' The enum is stored in the BYTE column. The test below reads it back through Integer
            ' into TaskType.
            rs.Fields("Task Type") = type
        End If
        rs.Fields("Last Modified") = Now
        rs.Update()
        rs.Close()
    End Sub

    ''' <summary>
    ''' Counts one task's rows in the given table. The table name is pasted straight into the SQL,
    ''' so only the fixed table names used in these tests are passed.
    ''' </summary>
    Private Shared Function CountRows(ByVal connection As AdoConnection, ByVal table As String, ByVal taskName As String) As Integer
        Dim rs As New AdoRecordset(connection)
        rs.Open("SELECT * FROM " & table & " WHERE [Task Name] = " & Pelvera.Application.Text.Quotes(taskName))
        CountRows = rs.RecordCount
        rs.Close()
    End Function

    <Fact>
    Public Sub TaskTypeWrittenToTasksIsReadBackAsTheSameKind()
        InSettingsFolder(
            Sub(connection)
                SaveTaskRow(connection, "To library", TaskType.SharePoint)
                SaveTaskRow(connection, "To folder", TaskType.FileSystem)

                ' Read back as 009's TaskHistoryViewer reads it.
                Dim read As New Dictionary(Of String, TaskType)
                Dim rs As New AdoRecordset(connection)
                rs.Open("SELECT * FROM Tasks")
                Do Until rs.EOF
                    ' The field is converted to Integer before the enum cast. Keying the
                    ' dictionary by task name makes the order of the rows irrelevant.
                    read(CStr(rs.Fields("Task Name"))) = CType(CInt(rs.Fields("Task Type")), TaskType)
                    rs.MoveNext()
                Loop
                rs.Close()

                Assert.Equal(TaskType.SharePoint, read("To library"))
                Assert.Equal(TaskType.FileSystem, read("To folder"))
            End Sub)
    End Sub

    <Fact>
    Public Sub TaskNameAndFileNameRules()
        ' A random name cannot belong to an existing task, so only the naming rules decide the
        ' result.
        Dim unused As String = "Task " & Guid.NewGuid().ToString("N")
        Assert.True(Common.IsValidTaskName(unused, False, Nothing, ""))
        ' 100 characters is the longest name accepted; the 101-character name below is refused.
        Assert.True(Common.IsValidTaskName(New String("a"c, 100), False, Nothing, ""))

        ' Refused names: empty, blank, longer than 100 characters, "." and "..", and any name that
        ' starts with a dot.
        For Each name As String In New String() {"", "   ", New String("a"c, 101), ".", "..", ".hidden"}
            Assert.False(Common.IsValidTaskName(name, False, Nothing, ""), "task name '" & name & "'")
        Next

        Assert.True(Common.IsValidFileName("Version 1.0 (final)"))
        Assert.False(Common.IsValidFileName(""))
        ' Each of the nine characters is refused in both file names and task names.
        ' GetValidFileName replaces it with an underscore, so "a?b" becomes "a_b".
        For Each character As Char In "\/:*?""<>|"
            Assert.False(Common.IsValidFileName("a" & character & "b"), "file name with " & character)
            Assert.False(Common.IsValidTaskName("a" & character & "b", False, Nothing, ""), "task name with " & character)
            Assert.Equal("a_b", Common.GetValidFileName("a" & character & "b"))
        Next
    End Sub

    <Fact>
    Public Sub GetSizeinUnitsStepsUpAt1024()
        ' The expected strings are built with Format, so they follow the current culture's decimal
        ' separator. The input is in KB: 1023 stays in KB, 1024 becomes 1.00 MB, 1536 becomes 1.50
        ' MB, and each further factor of 1024 moves up one unit, as far as TB.
        Assert.Equal(Format(0.5, "0.00") & " KB", Common.GetSizeinUnits(0.5))
        Assert.Equal(Format(1023, "0.00") & " KB", Common.GetSizeinUnits(1023))
        Assert.Equal(Format(1, "0.00") & " MB", Common.GetSizeinUnits(1024))
        Assert.Equal(Format(1.5, "0.00") & " MB", Common.GetSizeinUnits(1536))
        Assert.Equal(Format(2, "0.00") & " GB", Common.GetSizeinUnits(2.0 * 1024 * 1024))
        Assert.Equal(Format(3, "0.00") & " TB", Common.GetSizeinUnits(3.0 * 1024 * 1024 * 1024))
    End Sub

    <Fact>
    Public Sub ScheduleIsSavedLoadedAndFoundByName()
        ' Unique names keep jobs left over from an earlier failed run from affecting this one. The
        ' Finally block deletes both jobs whatever happens.
        Dim taskName As String = "Schedule " & Guid.NewGuid().ToString("N")
        Dim foreignName As String = "Other " & Guid.NewGuid().ToString("N")
        Dim saved As New ScheduleTaskSettings(taskName, TaskType.FileSystem)
        saved.EnableSchedule = True
        saved.UserName = "HOST\someone"
        saved.Password = "secret"
        saved.ScheduleRunType = ScheduleTaskRunType.Weekly
        saved.WeeksInterval = 2
        saved.SelectedWeekDays = "MONDAY | FRIDAY"
        saved.StartTime = "06:30"
        saved.IsRepeated = True
        saved.RepeatedCount = 15
        saved.RepeatedDuration = 120
        Try
            ' Saving with EnableSchedule True creates a scheduler job. IsTaskExists and EditTask
            ' find that job below.
            saved.SaveScheduleSettings()

            Dim loaded As New ScheduleTaskSettings(taskName, TaskType.FileSystem)
            loaded.LoadScheduleSettings()
            Assert.True(loaded.EnableSchedule)
            Assert.Equal("HOST\someone", loaded.UserName)
            ' The password is not read back; the loaded settings hold "." in its place.
            Assert.Equal(".", loaded.Password)
            Assert.Equal(ScheduleTaskRunType.Weekly, loaded.ScheduleRunType)
            Assert.Equal(2, loaded.WeeksInterval)
            Assert.Equal("MONDAY | FRIDAY", loaded.SelectedWeekDays)
            Assert.Equal("06:30", loaded.StartTime)
            Assert.True(loaded.IsRepeated)
            Assert.Equal(15, loaded.RepeatedCount)
            Assert.Equal(120, loaded.RepeatedDuration)

            ' With True, only jobs this program created count; with False, any job counts. The
            ' upper-cased lookup with False shows that the name match ignores case.
            Assert.True(ScheduleTaskSettings.IsTaskExists(taskName, True))
            Assert.True(ScheduleTaskSettings.IsTaskExists(taskName.ToUpper(), False))
            Assert.True(ScheduleTaskSettings.IsTaskEnabled(taskName))
            Dim handle As Object = New JobScheduler().EditTask(taskName)
            ' A freshly created job has a next run time but has never run, so its last run time
            ' reads "Never".
            Assert.NotEqual("Never", ScheduleTaskSettings.GetNextRunTime(handle))
            Assert.Equal("Never", ScheduleTaskSettings.GetLastRunTime(handle))

            ' A job of that name made by another program is found only when any job counts.
            Dim foreign As ScheduledJob = New JobScheduler().AddTask(foreignName)
            ' Giving the job another Creator is what makes it foreign to this program.
            foreign.Creator = "Someone else"
            foreign.Save()
            Assert.False(ScheduleTaskSettings.IsTaskExists(foreignName, True))
            Assert.True(ScheduleTaskSettings.IsTaskExists(foreignName, False))
            ' A job made by another program counts as not enabled, even though it exists.
            Assert.False(ScheduleTaskSettings.IsTaskEnabled(foreignName))

            ' Saving with the schedule off removes the job.
            loaded.EnableSchedule = False
            loaded.SaveScheduleSettings()
            Assert.False(ScheduleTaskSettings.IsTaskExists(taskName, False))
        Finally
            ' Call lets a New expression stand as a statement. This deletes the job even if an
            ' assertion failed before the job was removed.
            Call New JobScheduler().DeleteTask(taskName)
            Call New JobScheduler().DeleteTask(foreignName)
        End Try
    End Sub

    <Fact>
    Public Sub DeleteTaskRemovesTheTaskItsSettingsAndItsJob()
        Dim taskName As String = "Delete " & Guid.NewGuid().ToString("N")
        InSettingsFolder(
            Sub(connection)
                SaveTaskRow(connection, taskName, TaskType.FileSystem)
                SaveTaskRow(connection, "Kept", TaskType.SharePoint)
                ' @p0 is bound to taskName. This gives the task a row in the dependent table for
                ' the cascade to remove.
                connection.Execute("INSERT INTO ExportSources_ToFileSystem ([Task Name], [Export Physical File], [Overwrite Existing], [Create Metadata File]) VALUES (@p0, TRUE, FALSE, TRUE)", taskName)
                Dim schedule As New ScheduleTaskSettings(taskName, TaskType.FileSystem)
                schedule.EnableSchedule = True
                ' The job is created so that DeleteTask can be seen removing it too.
                schedule.SaveScheduleSettings()
                Try
                    ' The lower-cased name is still found, so TaskManagerBase matches task names
                    ' regardless of case.
                    Assert.True(TaskManagerBase.IsTaskExists(taskName.ToLower()))

                    Assert.True(TaskManagerBase.DeleteTask(taskName))

                    ' The deleted task's rows are gone from both tables while the other task's row
                    ' stays, so deletion touches only the named task.
                    Assert.Equal(0, CountRows(connection, "Tasks", taskName))
                    Assert.Equal(0, CountRows(connection, "ExportSources_ToFileSystem", taskName))
                    Assert.Equal(1, CountRows(connection, "Tasks", "Kept"))
                    Assert.False(TaskManagerBase.IsTaskExists(taskName))
                    Assert.False(ScheduleTaskSettings.IsTaskExists(taskName, False))
                    ' A second delete of the same task returns False because nothing is left to
                    ' remove.
                    Assert.False(TaskManagerBase.DeleteTask(taskName))
                Finally
                    Call New JobScheduler().DeleteTask(taskName)
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub DeleteTaskHistoryRemovesOneRunAndItsFolder()
        InSettingsFolder(
            Sub(connection)
                ' Two runs of one task, five minutes apart, share one log folder, so only Start
                ' Time tells their rows apart.
                Dim firstRun As New Date(2026, 3, 4, 10, 15, 30)
                Dim secondRun As Date = firstRun.AddMinutes(5)
                Dim logFolder As String = Path.Combine(Environment.CurrentDirectory, "History", "Run 1")
                Directory.CreateDirectory(logFolder)
                File.WriteAllText(Path.Combine(logFolder, "ActivityLog.csv"), "")
                ' InSettingsFolder does not create TaskHistory, so it is created here with the
                ' columns that the rows below fill.
                connection.Execute("CREATE TABLE TaskHistory ([Task Name] TEXT(255), [Start Time] DATETIME, [End Time] DATETIME, [Remarks] TEXT(255), [Activity Log Path] MEMO, [Unread] YESNO, [Unlock] YESNO)")
                For Each run As Date In New Date() {firstRun, secondRun}
                    Dim rs As New AdoRecordset(connection)
                    ' "WHERE 1=2" opens an empty recordset on the table, used only to add a row
                    ' through it.
                    rs.Open("SELECT * FROM TaskHistory WHERE 1=2")
                    rs.AddNew()
                    rs.Fields("Task Name") = "Nightly"
                    rs.Fields("Start Time") = run
                    rs.Fields("Activity Log Path") = logFolder
                    rs.Fields("Unlock") = True
                    rs.Update()
                    rs.Close()
                Next

                ' Removes the run's folder together with its file; the database rows are handled
                ' by the separate call below.
                Assert.True(Common.DeleteTaskHistoryFolder(logFolder, False))
                Assert.False(Directory.Exists(logFolder))
                ' Only the row whose Start Time is the first run is removed; the second run's row,
                ' with the same task name, stays.
                Assert.True(Common.DeleteTaskHistory("Nightly", firstRun, connection))

                Dim left As New AdoRecordset(connection)
                left.Open("SELECT * FROM TaskHistory")
                Assert.Equal(1, left.RecordCount)
                Assert.Equal(secondRun, CDate(left.Fields("Start Time")))
                left.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub EvalRestrictorRefusesWithoutLicenceAndCountsDownWithOne()
        ' With no licence, the licence type is empty, the period counts as expired and nothing may
        ' be exported. Incrementing does not push the allowed count below zero.
        LicenseStore.RevokeLicenseForTests()
        Assert.Equal("", Common.Product.LicenseType)
        Assert.True(Common.Product.IsEvalPeriodExpired)
        Assert.False(EvalRestrictor.CanAllowFileExport(TaskType.SharePoint))
        Assert.Equal(0, EvalRestrictor.GetAllowedFilesCount(TaskType.FileSystem))
        EvalRestrictor.IncrementExportedFilesCount(TaskType.FileSystem)
        Assert.Equal(0, EvalRestrictor.GetAllowedFilesCount(TaskType.FileSystem))

        ' A grant dated two days back with 30 gives day "3" of an unexpired period and a maximum
        ' of 2 files. With the date thirty days back, the same 30 makes the period count as
        ' expired.
        LicenseStore.GrantLicenseForTests("Evaluation Copy", "Evaluation License", "Test licence.", "", Today.AddDays(-2), 30, 2)
        Try
            Assert.Equal("Evaluation Copy", Common.Product.LicenseType)
            Assert.Equal("3", Common.Product.EvalNthDay)
            Assert.False(Common.Product.IsEvalPeriodExpired)
            Assert.Equal(2, EvalRestrictor.GetMaxAllowedFilesCount(TaskType.SharePoint))

            Assert.Equal(2, EvalRestrictor.GetAllowedFilesCount(TaskType.SharePoint))
            ' Each increment takes one from the remaining count: 2, then 1, then 0. At 0,
            ' CanAllowFileExport turns False.
            EvalRestrictor.IncrementExportedFilesCount(TaskType.SharePoint)
            Assert.Equal(1, EvalRestrictor.GetAllowedFilesCount(TaskType.SharePoint))
            Assert.True(EvalRestrictor.CanAllowFileExport(TaskType.SharePoint))
            EvalRestrictor.IncrementExportedFilesCount(TaskType.SharePoint)
            Assert.Equal(0, EvalRestrictor.GetAllowedFilesCount(TaskType.SharePoint))
            Assert.False(EvalRestrictor.CanAllowFileExport(TaskType.SharePoint))
            ' Each kind of task has its own count.
            Assert.Equal(2, EvalRestrictor.GetAllowedFilesCount(TaskType.FileSystem))

            ' An expired period allows nothing.
            LicenseStore.GrantLicenseForTests("Evaluation Copy", "Evaluation License", "Test licence.", "", Today.AddDays(-30), 30, 2)
            Assert.True(Common.Product.IsEvalPeriodExpired)
            Assert.False(EvalRestrictor.CanAllowFileExport(TaskType.FileSystem))
        Finally
            ' Revoking in Finally keeps the licence from outliving this test, even when an
            ' assertion fails.
            LicenseStore.RevokeLicenseForTests()
        End Try
    End Sub

    <Fact>
    Public Sub SidOfThisMachinesUser()
        ' Uses the account running the tests, qualified with its domain.
        Dim account As String = Environment.UserDomainName & "\" & Environment.UserName
        Dim sid() As Byte = Nothing
        Dim cbSid As UInteger
        Dim domain As New StringBuilder()
        ' cchDomain starts at the builder's capacity; the sizing call writes the required length
        ' back into it.
        Dim cchDomain As UInteger = CType(domain.Capacity, UInteger)
        Dim use As Common.SID_NAME_USE
        Dim stringSid As IntPtr

        ' The sizing call, as 009's UserSidDialog makes it.
        Assert.False(Common.LookupAccountName(Nothing, account, sid, cbSid, domain, cchDomain, use))
        ' 122 is the Win32 error for a buffer that is too small, which is the expected result of a
        ' sizing call.
        Assert.Equal(122, Marshal.GetLastWin32Error())

        ' ReDim sid(n) gives n + 1 bytes, one more than the size the sizing call reported.
        ReDim sid(CInt(cbSid))
        ' The domain buffer grows to the reported length before the real lookup.
        domain.EnsureCapacity(CInt(cchDomain))
        Assert.True(Common.LookupAccountName(Nothing, account, sid, cbSid, domain, cchDomain, use))
        Assert.Equal(Common.SID_NAME_USE.SidTypeUser, use)
        ' ConvertSidToStringSid allocates the string in unmanaged memory. It is copied into a
        ' managed string first and then released with LocalFree.
        Assert.True(Common.ConvertSidToStringSid(sid, stringSid))
        Dim text As String = Marshal.PtrToStringAuto(stringSid)
        Common.LocalFree(stringSid)

        Dim uid As String
        ' Runs id -u to get the numeric user id of this account.
        Using id As Process = Process.Start(New ProcessStartInfo("id", "-u") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            uid = id.StandardOutput.ReadToEnd().Trim()
            id.WaitForExit()
        End Using
        ' The SID must be S-1-5-21, then three numbers, then the account's numeric uid as its last
        ' part.
        Assert.Matches("^S-1-5-21-\d+-\d+-\d+-" & uid & "$", text)

        ' The same user gets the same SID every time; an unknown user gets none.
        Dim again(CInt(cbSid)) As Byte
        cchDomain = CType(domain.Capacity, UInteger)
        ' The return values here are not asserted; the test relies on the string comparison below.
        Common.LookupAccountName(Nothing, Environment.UserName, again, cbSid, domain, cchDomain, use)
        Common.ConvertSidToStringSid(again, stringSid)
        Assert.Equal(text, Marshal.PtrToStringAuto(stringSid))
        Common.LocalFree(stringSid)
        ' A random name matches no account, so the lookup fails with 1332, the Win32 error for an
        ' account name that maps to no SID.
        Assert.False(Common.LookupAccountName(Nothing, "no-such-user-" & Guid.NewGuid().ToString("N"), again, cbSid, domain, cchDomain, use))
        Assert.Equal(1332, Marshal.GetLastWin32Error())
    End Sub

End Class
