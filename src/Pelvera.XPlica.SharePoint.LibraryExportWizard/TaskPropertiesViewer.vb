' Collects name and value pairs describing an export task for display. LoadProperties rebuilds the
' list from the task's file setting. When a scheduled job exists for the task, it also adds the
' schedule, run times and status, read through a late-bound COM scheduler. TaskName must be set
' before LoadProperties, and TaskPropertyList is Nothing until LoadProperties first runs.
Imports Pelvera.Application.Logging
Imports Pelvera.XPlica.FileSystem.Exporting
Imports Pelvera.XPlica.SharePoint.Exporting

Public Class TaskPropertiesViewer
    Implements ITaskProperties

#Region "..Declarations.."

    Private mAListPropertyValues As ArrayList
    Private mstrTaskName As String

#End Region

#Region "ITaskProperties Implementation.."

    Public Sub LoadProperties() Implements ITaskProperties.LoadProperties

        ' This read is outside the Try, so a failure here reaches the caller and the previous list
        ' stays in place.
        Dim fileSetting As Exporting.FileSetting = Exporting.ExportSettings.FileSettings("XPlicaGlobalSettings.mdb", mstrTaskName)

        ' Each call starts a new list, so earlier entries are dropped, and the file setting is
        ' always the first entry.
        mAListPropertyValues = New ArrayList()
        mAListPropertyValues.Add(New PropertyInfo("File setting", fileSetting.ToString))

        fileSetting = Nothing

        Dim scheduler, ObjSchedule, ObjScheduledTask As Object
        Dim ObjNextRunTime As Object

        ' Scheduler errors are logged rather than raised. Entries added before the error stay, so
        ' the list may hold only the file setting or part of the schedule details.
        Try

            scheduler = CreateObject("VSSSCHEDULEMGR.JobScheduler")
            scheduler.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"
            ' And does not short-circuit, so IsTaskExists runs even when the scheduler is
            ' Nothing.
            If Not scheduler Is Nothing And ScheduleTaskSettings.IsTaskExists(mstrTaskName, True) Then
                ObjScheduledTask = scheduler.EditTask(mstrTaskName)
                If Not ObjScheduledTask Is Nothing Then
                    ObjSchedule = ObjScheduledTask.GetSchedules(ObjNextRunTime)
                    ' Only the first schedule in the returned array is listed.
                    mAListPropertyValues.Add(New PropertyInfo("Schedule", ObjSchedule(0)))
                    ObjSchedule = Nothing
                    mAListPropertyValues.Add(New PropertyInfo("Next Run Time", ScheduleTaskSettings.GetNextRunTime(ObjScheduledTask)))
                    mAListPropertyValues.Add(New PropertyInfo("Last Run Time", ScheduleTaskSettings.GetLastRunTime(ObjScheduledTask)))
                    mAListPropertyValues.Add(New PropertyInfo("Last Run Status", ScheduleTaskSettings.GetLastRunStatusDescription(ObjScheduledTask)))
                    ObjScheduledTask = Nothing
                End If
                scheduler = Nothing
            End If

        Catch ex As System.Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("TaskDetailsViewer", "LoadProperties", ex.Message)
        Finally
            ObjScheduledTask = Nothing
            scheduler = Nothing
        End Try

    End Sub

    Public Property TaskName() As String Implements ITaskProperties.TaskName
        Get
            Return mstrTaskName
        End Get

        Set(ByVal Value As String)
            mstrTaskName = Value
        End Set
    End Property

    Public ReadOnly Property TaskPropertyList() As System.Collections.ArrayList Implements Pelvera.XPlica.ITaskProperties.TaskPropertyList
        Get
            Return mAListPropertyValues
        End Get
    End Property


#End Region

End Class
