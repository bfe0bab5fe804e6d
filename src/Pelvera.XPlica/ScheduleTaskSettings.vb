Imports System.Globalization

''' <summary>
''' When a scheduled task runs. The values are the order of the wizards' schedule lists, with
''' the monthly "day of week" form after Monthly.
''' </summary>
Public Enum ScheduleTaskRunType
    Daily = 0
    Weekly = 1
    Monthly = 2
    MonthlyWeekDay = 3
    Once = 4
    Startup = 5
    Logon = 6
    Idle = 7
End Enum

''' <summary>
''' The schedule of an export task, kept as a job of the job scheduler
''' (CreateObject("VSSSCHEDULEMGR.JobScheduler")) under the task's name. The job starts the
''' program with the task name as its argument and records the program as its creator, which tells
''' the program's own jobs from others of the same name.
''' </summary>
Public Class ScheduleTaskSettings

    Private Const SchedulerProgId As String = "VSSSCHEDULEMGR.JobScheduler"
    Private Const SchedulerHandle As String = "VSSSCHEDULEMGRLIB_1286"
    ''' <summary>What Password holds after a load: the scheduler does not give a password back.</summary>
    Private Const StoredPassword As String = "."

    Public ScheduleTaskName As String
    Public ScheduleTaskType As TaskType
    Public ScheduleTaskDescription As String = ""

    Public EnableSchedule As Boolean
    ''' <summary>The account the job runs as, "DOMAIN\user".</summary>
    Public UserName As String
    Public Password As String = ""
    Public HasPasswordChanged As Boolean

    Public ScheduleRunType As ScheduleTaskRunType = ScheduleTaskRunType.Daily
    ''' <summary>Time of day, "HH:mm".</summary>
    Public StartTime As String
    Public StartDate As String
    Public EndDate As String = ""
    Public HasEndDate As Boolean

    ''' <summary>Whether a run day repeats the job every RepeatedCount minutes for RepeatedDuration minutes.</summary>
    Public IsRepeated As Boolean
    Public RepeatedCount As Integer = 10
    Public RepeatedDuration As Integer = 60

    Public DaysInterval As Integer = 1
    Public WeeksInterval As Integer = 1
    ''' <summary>Day names in capitals joined by " | ", e.g. "SUNDAY | MONDAY".</summary>
    Public SelectedWeekDays As String
    Public DayOfMonth As Integer
    ''' <summary>0 to 4: first, second, third, fourth, last.</summary>
    Public WeekPart As Integer
    ''' <summary>0 to 6: Monday to Sunday.</summary>
    Public WeekDays As Integer
    ''' <summary>Month names in capitals joined by " | ".</summary>
    Public SelectedMonths As String
    ''' <summary>Minutes the computer must be idle before the job runs.</summary>
    Public IdleInterval As Integer = 10

    Public Sub New(ByVal taskName As String, ByVal taskType As TaskType)
        Dim months As New ArrayList
        ScheduleTaskName = taskName
        ScheduleTaskType = taskType
        UserName = Environment.UserDomainName & "\" & Environment.UserName
        StartTime = Now.ToString("HH:mm")
        StartDate = Today.ToShortDateString()
        SelectedWeekDays = EnglishDayName(Today.DayOfWeek).ToUpper()
        DayOfMonth = Today.Day
        WeekDays = (CInt(Today.DayOfWeek) + 6) Mod 7
        For month As Integer = 1 To 12
            months.Add(CultureInfo.InvariantCulture.DateTimeFormat.GetMonthName(month).ToUpper())
        Next
        SelectedMonths = String.Join(" | ", CType(months.ToArray(GetType(String)), String()))
    End Sub

#Region " Load and save "

    ''' <summary>
    ''' Reads the schedule from the program's job of that task name. Without such a job the
    ''' schedule is off and the other settings keep their values.
    ''' </summary>
    Public Sub LoadScheduleSettings()
        Dim job As Object = FindOwnJob(CreateScheduler(), ScheduleTaskName)
        If job Is Nothing Then
            EnableSchedule = False
            Return
        End If

        EnableSchedule = True
        UserName = CStr(job.Account)
        Password = StoredPassword
        HasPasswordChanged = False
        If CStr(job.Comment) <> "" Then ScheduleTaskDescription = CStr(job.Comment)
        ScheduleRunType = CType(CInt(job.TriggerType), ScheduleTaskRunType)
        StartTime = CStr(job.StartTime)
        StartDate = CDate(job.StartDate).ToShortDateString()
        HasEndDate = CBool(job.HasEndDate)
        EndDate = IIf(HasEndDate, CDate(job.EndDate).ToShortDateString(), "").ToString()
        DaysInterval = CInt(job.DaysInterval)
        WeeksInterval = CInt(job.WeeksInterval)
        SelectedWeekDays = CStr(job.WeekDays)
        DayOfMonth = CInt(job.DayOfMonth)
        WeekPart = CInt(job.WeekOfMonth)
        WeekDays = CInt(job.DayOfWeek)
        SelectedMonths = CStr(job.Months)
        IdleInterval = CInt(job.IdleMinutes)
        IsRepeated = CInt(job.RepeatMinutes) > 0
        If IsRepeated Then
            RepeatedCount = CInt(job.RepeatMinutes)
            RepeatedDuration = CInt(job.RepeatDurationMinutes)
        End If
    End Sub

    ''' <summary>
    ''' With EnableSchedule, writes the task's job (replacing the program's earlier one);
    ''' otherwise deletes the program's job of that name. A job of that name that the program did
    ''' not make is left alone.
    ''' </summary>
    Public Sub SaveScheduleSettings()
        Dim scheduler As Object = CreateScheduler()
        Dim existing As Object = scheduler.EditTask(ScheduleTaskName)
        Dim job As Object

        If existing IsNot Nothing AndAlso Not IsOwnJob(existing) Then
            If EnableSchedule Then
                Throw New InvalidOperationException("A scheduled task with name '" & ScheduleTaskName & "' already exists.")
            End If
            Return
        End If
        If Not EnableSchedule Then
            If existing IsNot Nothing Then scheduler.DeleteTask(ScheduleTaskName)
            Return
        End If

        job = scheduler.AddTask(ScheduleTaskName)
        job.Creator = Common.Product.ShortName
        job.Comment = ScheduleTaskDescription
        job.ApplicationName = System.Windows.Forms.Application.ExecutablePath
        job.Parameters = """" & ScheduleTaskName & """"
        job.WorkingDirectory = Environment.CurrentDirectory
        job.Enabled = True
        job.SetAccountInformation(UserName, Password)
        job.TriggerType = CInt(ScheduleRunType)
        job.StartDate = IIf(IsDate(StartDate), CDate(StartDate).Date, Today)
        job.StartTime = StartTime
        job.HasEndDate = HasEndDate AndAlso IsDate(EndDate)
        If job.HasEndDate Then job.EndDate = CDate(EndDate).Date
        job.DaysInterval = DaysInterval
        job.WeeksInterval = WeeksInterval
        job.WeekDays = SelectedWeekDays
        job.DayOfMonth = DayOfMonth
        job.WeekOfMonth = WeekPart
        job.DayOfWeek = WeekDays
        job.Months = SelectedMonths
        job.IdleMinutes = IdleInterval
        job.RepeatMinutes = IIf(IsRepeated, RepeatedCount, 0)
        job.RepeatDurationMinutes = IIf(IsRepeated, RepeatedDuration, 0)
        job.Save()
        HasPasswordChanged = False
    End Sub

#End Region

#Region " Jobs "

    ''' <summary>
    ''' With ownTaskOnly, whether the program has a job of that name; otherwise whether the
    ''' scheduler has any job of that name.
    ''' </summary>
    Public Shared Function IsTaskExists(ByVal taskName As String, ByVal ownTaskOnly As Boolean) As Boolean
        Dim job As Object = CreateScheduler().EditTask(taskName)
        If job Is Nothing Then Return False
        Return Not ownTaskOnly OrElse IsOwnJob(job)
    End Function

    ''' <summary>Whether the program's job of that name exists and is enabled.</summary>
    Public Shared Function IsTaskEnabled(ByVal taskName As String) As Boolean
        Dim job As Object = FindOwnJob(CreateScheduler(), taskName)
        Return job IsNot Nothing AndAlso CBool(job.Enabled)
    End Function

    ''' <summary>The next run of a job the scheduler gave (EditTask), as text.</summary>
    Public Shared Function GetNextRunTime(ByVal job As Object) As String
        Return CStr(job.NextRunTime)
    End Function

    Public Shared Function GetLastRunTime(ByVal job As Object) As String
        Return CStr(job.LastRunTime)
    End Function

    Public Shared Function GetLastRunStatusDescription(ByVal job As Object) As String
        Return CStr(job.Status)
    End Function

    ''' <summary>Deletes the program's job of a deleted task; other jobs of that name stay.</summary>
    Friend Shared Function DeleteScheduledJob(ByVal taskName As String) As Boolean
        Dim scheduler As Object = CreateScheduler()
        If FindOwnJob(scheduler, taskName) Is Nothing Then Return False
        Return CBool(scheduler.DeleteTask(taskName))
    End Function

    Private Shared Function CreateScheduler() As Object
        Dim scheduler As Object
        ' The scheduler's class is found by its ProgId among the loaded assemblies, so its
        ' assembly is loaded first.
        Dim schedulerClass As Type = GetType(Pelvera.Windows.Stubs.JobScheduler)
        scheduler = CreateObject(SchedulerProgId)
        scheduler.ScheduleHandle = SchedulerHandle
        Return scheduler
    End Function

    Private Shared Function FindOwnJob(ByVal scheduler As Object, ByVal taskName As String) As Object
        Dim job As Object = scheduler.EditTask(taskName)
        If job Is Nothing OrElse Not IsOwnJob(job) Then Return Nothing
        Return job
    End Function

    Private Shared Function IsOwnJob(ByVal job As Object) As Boolean
        Return String.Compare(CStr(job.Creator), Common.Product.ShortName, True) = 0
    End Function

    Private Shared Function EnglishDayName(ByVal day As DayOfWeek) As String
        Return CultureInfo.InvariantCulture.DateTimeFormat.GetDayName(day)
    End Function

#End Region

End Class
