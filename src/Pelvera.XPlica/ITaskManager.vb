''' <summary>
''' Creates, edits, copies and deletes the export tasks of one kind.
''' </summary>
Public Interface ITaskManager
    ''' <summary>Returns the name of the new task, or "" when none was created.</summary>
    Function CreateTask() As String
    Function DeleteTask(ByVal taskName As String) As Boolean
    Function EditTask(ByVal taskName As String) As Boolean
    Function CopyTask(ByVal sourceTaskName As String, ByVal destinationTaskName As String, ByVal userName As String, ByVal password As String) As Boolean
End Interface
