''' <summary>
''' Runs one export task and reports its progress through TaskRunnerEventSource.
''' </summary>
Public Interface ITaskRunner
    Function RunTask(ByVal taskName As String) As RunTaskResult
    ReadOnly Property TaskRunnerEventSource() As TaskRunnerStatusUpdateEventSource
    ''' <summary>Prepares the activity log folder and base file of a run.</summary>
    Function CreateTaskActivityPersistance(ByVal activityLogPath As String, ByVal activityLogBaseFile As String) As Boolean
    Function CloseTaskActivityPersistance() As Boolean
    Function CancelTask() As Boolean
End Interface
